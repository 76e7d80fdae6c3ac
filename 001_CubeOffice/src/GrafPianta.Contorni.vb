' Draws the document's contours onto an off-screen graphics buffer for the plan view.
' DisegnaContorni reads the layers and the contour list from the active document. It skips
' contours on hidden layers, with Tipo 0 or below, or with no vertex array, and draws each
' remaining one as styled segments converted by RealToScreenX and RealToScreenY. Depending on Tipo
' it then adds a name label at the vertex average or a half-transparent filled polygon. The
' caller's pen and brushes are recolored in place and keep the last settings after return.
Imports CubeDoc
Imports AppShared.GlobalColorTable

Partial Public Class GrafPianta

#Region "Disegni"

    Public Sub DisegnaContorni(ByVal BufferGraphic As Graphics, ByVal BrushGen As SolidBrush, _
        ByVal BrushFaccia As SolidBrush, ByVal Penna As Pen, ByVal PennaSel As Pen)

        Dim activeDocument As CubeDocument = getActiveDocument()
        Dim thisCubeLayers As CubeLayers = activeDocument.GetLayers()
        Dim thisContorni As CubeContorni = activeDocument.GetContorni()

        Dim ZoomFont As Single

        ' Label size grows with CharFact and FattScreen; for example, if their product is 100,
        ' then 0.005 × 100 = 0.5, which the next line raises to 1, the smallest size used.
        ZoomFont = (0.005 * CharFact * FattScreen)
        If ZoomFont < 1 Then ZoomFont = 1

        Dim FontNomi As Font
        ' One font serves every label in this call and is disposed once at the end.
        FontNomi = New Font("Arial", ZoomFont, FontStyle.Regular)

        Dim Cont As CubeDoc.Contorno
        Dim x1, y1, x2, y2 As Single
        Dim cc As Short
        ' Contours are indexed from 1; a count of zero draws nothing.
        For cc = 1 To thisContorni.GetCount

            Cont = thisContorni.ContornoByIndex(cc)

            ' VB's And evaluates all three operands, so LayerByIndex is called even for a contour
            ' whose vertex array is Nothing.
            If thisCubeLayers.LayerByIndex(Cont.layer).visibile And Cont.Tipo > 0 And Not IsNothing(Cont.vertex) Then

                ' Segment n joins vertex n to vertex n + 1, so NumV vertices give NumV − 1
                ' segments, and a contour with one vertex draws no lines.
                For n = 1 To Cont.NumV - 1

                    ' Each segment's style comes from its own ColTl code: 1–3 are solid, 4–6 use
                    ' an 8-on/8-off dash, 7–9 a 3-on/8-off dash, 10 and 11 are solid blue and
                    ' magenta, and any other code falls back to the style of code 1.
                    Select Case Cont.ColTl(n)
                        Case 1
                            Penna.Color = GlobalColorTable.ColorTable(7)
                            Penna.DashStyle = Drawing2D.DashStyle.Solid
                        Case 2
                            Penna.Color = Color.Red
                            Penna.DashStyle = Drawing2D.DashStyle.Solid
                        Case 3
                            Penna.Color = Color.Lime
                            Penna.DashStyle = Drawing2D.DashStyle.Solid
                        Case 4
                            Penna.Color = GlobalColorTable.ColorTable(7)
                            Penna.DashStyle = Drawing2D.DashStyle.Custom
                            Penna.DashPattern = New Single() {8, 8}
                        Case 5
                            Penna.Color = Color.Red
                            Penna.DashStyle = Drawing2D.DashStyle.Custom
                            Penna.DashPattern = New Single() {8, 8}
                        Case 6
                            Penna.Color = Color.Lime
                            Penna.DashStyle = Drawing2D.DashStyle.Custom
                            Penna.DashPattern = New Single() {8, 8}
                        Case 7
                            Penna.Color = GlobalColorTable.ColorTable(7)
                            Penna.DashStyle = Drawing2D.DashStyle.Custom
                            Penna.DashPattern = New Single() {3, 8}
                        Case 8
                            Penna.Color = Color.Red
                            Penna.DashStyle = Drawing2D.DashStyle.Custom
                            Penna.DashPattern = New Single() {3, 8}
                        Case 9
                            Penna.Color = Color.Lime
                            Penna.DashStyle = Drawing2D.DashStyle.Custom
                            Penna.DashPattern = New Single() {3, 8}
                        Case 10
                            Penna.Color = Color.Blue
                            Penna.DashStyle = Drawing2D.DashStyle.Solid
                        Case 11
                            Penna.Color = Color.Magenta
                            Penna.DashStyle = Drawing2D.DashStyle.Solid
                        Case Else
                            Penna.Color = GlobalColorTable.ColorTable(7)
                            Penna.DashStyle = Drawing2D.DashStyle.Solid
                    End Select

                    x1 = RealToScreenX(Cont.vertex(n).x)
                    y1 = RealToScreenY(Cont.vertex(n).y)
                    x2 = RealToScreenX(Cont.vertex(n + 1).x)
                    y2 = RealToScreenY(Cont.vertex(n + 1).y)
                    ' Segments that OutOfScreen rejects are skipped entirely, marker included. The
                    ' 6×6 marker sits on the segment's start vertex only, so the last vertex never
                    ' gets one.
                    If Not OutOfScreen(x1, y1, x2, y2, True) Then
                        'Line
                        BufferGraphic.DrawLine(Penna, x1, y1, x2, y2)
                        'Rectangle x1
                        BufferGraphic.DrawRectangle(Penna, RealToScreenX(Cont.vertex(n).x) - 3, RealToScreenY(Cont.vertex(n).y) - 3, 6, 6)
                        ' A selected contour gets PennaSel drawn over the styled line.
                        If Cont.Sel Then
                            If Not OutOfScreen(x1, y1, x2, y2, True) Then
                                BufferGraphic.DrawLine(PennaSel, x1, y1, x2, y2)
                            End If
                        End If
                    End If
                Next

                If Cont.Tipo = 2 Then
                    Dim xx, yy As Double
                    xx = 0
                    yy = 0
                    ' The last vertex is left out of the average: with NumV = 5, vertices 1–4 are
                    ' summed and divided by 4.
                    For d = 1 To Cont.NumV - 1
                        xx += Cont.vertex(d).x
                        yy += Cont.vertex(d).y
                    Next
                    xx /= Cont.NumV - 1
                    yy /= Cont.NumV - 1
                    'Nome Area
                    If ZoomFont > 0.1 And ZoomFont < 3000 Then
                        ' Because ZoomFont was already raised to at least 1, only the upper limit
                        ' of 3000 can suppress the label here.
                        BrushGen.Color = Color.DarkGreen
                        BufferGraphic.DrawString(Cont.Nome, FontNomi, BrushGen, RealToScreenX(xx), RealToScreenY(yy))
                    End If
                End If

                If Cont.Tipo = 3 Then
                    ' The array holds NumV points; vertex m goes into slot m − 1, and unlike the
                    ' segment loop this uses every vertex, including the last.
                    Dim PointsImprontaFaccia(0 To (Cont.NumV - 1)) As PointF
                    For m = 1 To Cont.NumV
                        PointsImprontaFaccia(m - 1).X = RealToScreenX(Cont.vertex(m).x)
                        PointsImprontaFaccia(m - 1).Y = RealToScreenY(Cont.vertex(m).y)
                    Next m
                    ' Tipo 3 to 6 differ only in fill color, each at alpha 128. The fill is drawn
                    ' after the outline, so it lies over the lines.
                    BrushFaccia.Color = Color.FromArgb(128, Color.Orange)
                    BufferGraphic.FillPolygon(BrushFaccia, PointsImprontaFaccia)
                End If

                If Cont.Tipo = 4 Then
                    Dim PointsImprontaFaccia(0 To (Cont.NumV - 1)) As PointF
                    For m = 1 To Cont.NumV
                        PointsImprontaFaccia(m - 1).X = RealToScreenX(Cont.vertex(m).x)
                        PointsImprontaFaccia(m - 1).Y = RealToScreenY(Cont.vertex(m).y)
                    Next m
                    BrushFaccia.Color = Color.FromArgb(128, Color.White)
                    BufferGraphic.FillPolygon(BrushFaccia, PointsImprontaFaccia)
                End If

                If Cont.Tipo = 5 Then
                    Dim PointsImprontaFaccia(0 To (Cont.NumV - 1)) As PointF
                    For m = 1 To Cont.NumV
                        PointsImprontaFaccia(m - 1).X = RealToScreenX(Cont.vertex(m).x)
                        PointsImprontaFaccia(m - 1).Y = RealToScreenY(Cont.vertex(m).y)
                    Next m
                    BrushFaccia.Color = Color.FromArgb(128, Color.Gray)
                    BufferGraphic.FillPolygon(BrushFaccia, PointsImprontaFaccia)
                End If

                If Cont.Tipo = 6 Then
                    Dim PointsImprontaFaccia(0 To (Cont.NumV - 1)) As PointF
                    For m = 1 To Cont.NumV
                        PointsImprontaFaccia(m - 1).X = RealToScreenX(Cont.vertex(m).x)
                        PointsImprontaFaccia(m - 1).Y = RealToScreenY(Cont.vertex(m).y)
                    Next m
                    BrushFaccia.Color = Color.FromArgb(128, Color.Cyan)
                    BufferGraphic.FillPolygon(BrushFaccia, PointsImprontaFaccia)
                End If

            End If

        Next cc

        ' The font is released here and not kept between calls.
        FontNomi.Dispose()

    End Sub

#End Region

End Class

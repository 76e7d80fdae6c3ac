' Draws a translucent gray preview of the selected plan entities while a second point is being
' picked after a first click. Both routines take the active document from
' var_global.getActiveDocument and walk its entity list by 1-based index. They skip entities that
' are unselected or on a hidden layer, branch on the entity's Tipo code, and turn world
' coordinates into pixels with RealToScreenX and RealToScreenY before drawing into the Graphics
' buffer the caller passes in. The first routine sends every vertex through ThpCAD.Simmetrico
' together with the clicked point and the mouse position. The second multiplies coordinates about
' the clicked point by the click-to-mouse distance. Neither routine assigns to the stored
' entities, and each disposes the pen, brush and fonts it creates.
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports CubeDoc.Types

Partial Public Class GrafPianta

#Region "GRAFICA CAD"
    ''' <summary>
    ''' Takes the target buffer, the mouse position and the first clicked point, all in world units.
    ''' Each vertex goes to Simmetrico with both points, and the point it writes into m1 or mh is
    ''' what gets drawn. Vertex(0) of an entity holds per-type parameters, so geometry starts at
    ''' Vertex(1).
    ''' </summary>
    Public Sub DisegnoDinamicoSpecchioCAD(ByVal BufferGr As System.Drawing.Graphics, ByVal mouseX As Double, ByVal mouseY As Double, ByVal P1ClickX As Double, ByVal P1ClickY As Double)
        Dim docCAD As CubeDoc.CubeDocument = var_global.getActiveDocument
        Dim layers As CubeDoc.CubeLayers = docCAD.GetLayers
        Dim entDisPianta As CubeDoc.CubeEntDisPianta = docCAD.GetEntDisPianta
        ' One-pixel solid gray pen for all outlines; it is disposed at the end together with
        ' SolidBrush.
        Dim PenX As New System.Drawing.Pen(Brushes.Gray)
        PenX.DashStyle = DashStyle.Solid
        PenX.Width = 1
        Dim indice, iV As Integer, xc0, yc0, A As Double
        Dim ShapeMetric As CubeDoc.Types.Disegno
        Dim testoFont As System.Drawing.Font
        Dim App As New ThpCAD
        ' m1 and mh receive from Simmetrico the transformed start and end of the segment being
        ' drawn.
        Dim m1 As CubeDoc.Types.co2d
        Dim mh As CubeDoc.Types.co2d
        ' Alpha 125 out of 255 makes fills and text half-transparent, so the drawing underneath
        ' stays visible through the preview.
        Dim SolidBrush As New SolidBrush(System.Drawing.Color.FromArgb(125, 96, 96, 96))
        Dim arrPoints() As System.Drawing.Point

        ' Entity indices run from 1 to GetCount; only entities that are selected and on a visible
        ' layer are previewed.
        For indice = 1 To entDisPianta.GetCount
            ShapeMetric = entDisPianta.EntDisPiantaByIndex(indice)
            If layers.LayerByIndex(ShapeMetric.Layer).visibile And ShapeMetric.Sel Then
                Select Case ShapeMetric.Tipo
                    ' Types 1 and 8 are open chains: Num vertices give Num − 1 segments from
                    ' vertex iV to iV + 1, and with Num = 1 the loop does not run.
                    Case 1, 8
                        For iV = 1 To ShapeMetric.Num - 1
                            App.Simmetrico(P1ClickX, P1ClickY, mouseX, mouseY, ShapeMetric.Vertex(iV).x, ShapeMetric.Vertex(iV).y, m1.x, m1.y)
                            App.Simmetrico(P1ClickX, P1ClickY, mouseX, mouseY, ShapeMetric.Vertex(iV + 1).x, ShapeMetric.Vertex(iV + 1).y, mh.x, mh.y)
                            BufferGr.DrawLine(PenX, RealToScreenX(m1.x), RealToScreenY(m1.y), RealToScreenX(mh.x), RealToScreenY(mh.y))
                        Next iV
                        'Retangolo
                    Case 9
                        ' Three edges over vertices 1 to 3, with idx wrapping from 4 back to 1 so
                        ' the last edge closes on the first vertex: 1-2, 2-3, 3-1.
                        For iV = 1 To 3
                            Dim idx As Short = iV + 1 : If idx = 4 Then idx = 1
                            App.Simmetrico(P1ClickX, P1ClickY, mouseX, mouseY, ShapeMetric.Vertex(iV).x, ShapeMetric.Vertex(iV).y, m1.x, m1.y)
                            App.Simmetrico(P1ClickX, P1ClickY, mouseX, mouseY, ShapeMetric.Vertex(idx).x, ShapeMetric.Vertex(idx).y, mh.x, mh.y)
                            BufferGr.DrawLine(PenX, RealToScreenX(m1.x), RealToScreenY(m1.y), RealToScreenX(mh.x), RealToScreenY(mh.y))
                        Next iV

                    ' Vertex(1) is the centre and Vertex(2).x the radius; only the centre goes
                    ' through Simmetrico and the radius is reused as is. The bounding square's
                    ' corner is taken in world units as (cx − r, cy + r), and its side 2r is
                    ' turned into pixels with FattScreen.
                    Case 3
                        App.Simmetrico(P1ClickX, P1ClickY, mouseX, mouseY, ShapeMetric.Vertex(1).x, ShapeMetric.Vertex(1).y, m1.x, m1.y)
                        BufferGr.DrawEllipse(PenX, RealToScreenX(m1.x - ShapeMetric.Vertex(2).x), RealToScreenY(m1.y + ShapeMetric.Vertex(2).x), CSng(ShapeMetric.Vertex(2).x * 2 * var_global.FattScreen), CSng(ShapeMetric.Vertex(2).x * 2 * var_global.FattScreen))
                    Case 5
                        App.Simmetrico(P1ClickX, P1ClickY, mouseX, mouseY, ShapeMetric.Vertex(1).x, ShapeMetric.Vertex(1).y, m1.x, m1.y)
                        ' A point is drawn as a one-pixel diagonal line so that it leaves a
                        ' visible dot.
                        BufferGr.DrawLine(PenX, RealToScreenX(m1.x), RealToScreenY(m1.y), RealToScreenX(m1.x) + 1, RealToScreenY(m1.y) + 1)
                    ' Vertices 1 to Num go into the 0-based arrPoints, and Vertex(0).x is the
                    ' tension passed to the curve call.
                    Case 6
                        ReDim arrPoints(0 To ShapeMetric.Num - 1)
                        For iV = 0 To ShapeMetric.Num - 1
                            App.Simmetrico(P1ClickX, P1ClickY, mouseX, mouseY, ShapeMetric.Vertex(iV + 1).x, ShapeMetric.Vertex(iV + 1).y, m1.x, m1.y)
                            arrPoints(iV).X = RealToScreenX(m1.x)
                            arrPoints(iV).Y = RealToScreenY(m1.y)
                        Next iV
                        ' Flag 0 draws an open curve. Otherwise the last point is dropped before
                        ' DrawClosedCurve, which joins the ends by itself. Example: Num = 5 fills
                        ' points 0 to 4, and the closed curve uses points 0 to 3.
                        If ShapeMetric.Flag = CType(0, Short) Then
                            BufferGr.DrawCurve(PenX, arrPoints, ShapeMetric.Vertex(0).x)
                        Else
                            ReDim Preserve arrPoints(0 To arrPoints.GetUpperBound(0) - 1)
                            BufferGr.DrawClosedCurve(PenX, arrPoints, ShapeMetric.Vertex(0).x, Drawing2D.FillMode.Alternate)
                        End If
                    Case 4
                        App.Simmetrico(P1ClickX, P1ClickY, mouseX, mouseY, ShapeMetric.Vertex(1).x, ShapeMetric.Vertex(1).y, m1.x, m1.y)
                        ' The arc's angles are not copied from the entity. A reference point on
                        ' the circle, at angle Vertex(2).y + π/2 with sine giving x and cosine
                        ' giving y, is transformed along with the centre.
                        xc0 = ShapeMetric.Vertex(1).x + ShapeMetric.Vertex(2).x * Math.Sin(ShapeMetric.Vertex(2).y + Math.PI / 2)
                        yc0 = ShapeMetric.Vertex(1).y + ShapeMetric.Vertex(2).x * Math.Cos(ShapeMetric.Vertex(2).y + Math.PI / 2)
                        App.Simmetrico(P1ClickX, P1ClickY, mouseX, mouseY, xc0, yc0, mh.x, mh.y)
                        ' The vector from the transformed centre to the transformed reference
                        ' point yields A through Azimut, and A then passes through AzimutToDirez
                        ' before it is converted to degrees.
                        xc0 = mh.x - m1.x : yc0 = mh.y - m1.y
                        App.Azimut(xc0, yc0, A)
                        App.AzimutToDirez(A)
                        ' The sweep is Vertex(2).z radians and the start is A minus the sweep, so
                        ' the transformed reference direction becomes the far end of the drawn
                        ' arc. Example: A = 90° and a sweep of 30° draw from 60° to 90°.
                        BufferGr.DrawArc(PenX, RealToScreenX(m1.x - ShapeMetric.Vertex(2).x), RealToScreenY(m1.y + ShapeMetric.Vertex(2).x), CSng(ShapeMetric.Vertex(2).x * 2 * var_global.FattScreen), CSng(ShapeMetric.Vertex(2).x * 2 * var_global.FattScreen), CSng(A * 180 / Math.PI - (ShapeMetric.Vertex(2).z * 180 / Math.PI)), CSng(ShapeMetric.Vertex(2).z * 180 / Math.PI))
                    Case 7
                        ' When TipoLin is above 0, segments are stored in pairs after the Num
                        ' outline vertices, from Num + 1 to the array's upper bound, and each pair
                        ' is drawn as one line. The outline itself is not drawn in this branch.
                        If ShapeMetric.TipoLin > CShort(0) Then
                            Dim c1 As Integer = ShapeMetric.Vertex.GetUpperBound(0)
                            For iV = ShapeMetric.Num + 1 To c1 Step 2
                                App.Simmetrico(P1ClickX, P1ClickY, mouseX, mouseY, ShapeMetric.Vertex(iV).x, ShapeMetric.Vertex(iV).y, m1.x, m1.y)
                                App.Simmetrico(P1ClickX, P1ClickY, mouseX, mouseY, ShapeMetric.Vertex(iV + 1).x, ShapeMetric.Vertex(iV + 1).y, mh.x, mh.y)
                                BufferGr.DrawLine(PenX, RealToScreenX(m1.x), RealToScreenY(m1.y), RealToScreenX(mh.x), RealToScreenY(mh.y))
                            Next iV
                        ElseIf ShapeMetric.TipoLin = 0 Or ShapeMetric.TipoLin = -1 Or ShapeMetric.TipoLin = -2 Then
                            ReDim arrPoints(0 To ShapeMetric.Num - 1)
                            For iV = 0 To ShapeMetric.Num - 1
                                App.Simmetrico(P1ClickX, P1ClickY, mouseX, mouseY, ShapeMetric.Vertex(iV + 1).x, ShapeMetric.Vertex(iV + 1).y, m1.x, m1.y)
                                arrPoints(iV).X = RealToScreenX(m1.x)
                                arrPoints(iV).Y = RealToScreenY(m1.y)
                            Next iV
                            BufferGr.FillPolygon(SolidBrush, arrPoints)
                        End If

                    Case 10
                        App.Simmetrico(P1ClickX, P1ClickY, mouseX, mouseY, ShapeMetric.Vertex(1).x, ShapeMetric.Vertex(1).y, m1.x, m1.y)
                        ' The font size multiplies the stored height Vertex(2).x by CharFact and
                        ' by the zoom FattScreen. Sizes outside 0.8 to 3000 are skipped, so no
                        ' font is built for text too small to read or too large to render.
                        Dim sizeTesto As Single = CSng(ShapeMetric.Vertex(2).x * var_global.CharFact * var_global.FattScreen)
                        If sizeTesto > 0.8 And sizeTesto < 3000 Then
                            testoFont = New System.Drawing.Font(ShapeMetric.StriNomi, sizeTesto)
                            ImpostaFont(testoFont, ShapeMetric, sizeTesto) 'Flags
                            ' Only the anchor is transformed; the baseline offset of 1.2 times the
                            ' height and the rotation still use the original angle Vertex(2).y.
                            ' Translating before rotating turns the text about its anchor, and
                            ' ResetTransform afterwards keeps later entities from inheriting the
                            ' transform.
                            BufferGr.TranslateTransform(RealToScreenX(m1.x + ShapeMetric.Vertex(2).x * var_global.CharFact * 1.2 * Math.Sin(ShapeMetric.Vertex(2).y)), RealToScreenY(m1.y + ShapeMetric.Vertex(2).x * var_global.CharFact * 1.2 * Math.Cos(ShapeMetric.Vertex(2).y)))
                            BufferGr.RotateTransform(CSng(ShapeMetric.Vertex(2).y * 180 / Math.PI))
                            BufferGr.DrawString(ShapeMetric.Stri, testoFont, SolidBrush, 0, 0)
                            BufferGr.ResetTransform()
                            testoFont.Dispose()
                        End If

                    ' The dimension is previewed only as its vertex chain, without its label.
                    Case 11
                        For iV = 1 To ShapeMetric.Num - 1
                            App.Simmetrico(P1ClickX, P1ClickY, mouseX, mouseY, ShapeMetric.Vertex(iV).x, ShapeMetric.Vertex(iV).y, m1.x, m1.y)
                            App.Simmetrico(P1ClickX, P1ClickY, mouseX, mouseY, ShapeMetric.Vertex(iV + 1).x, ShapeMetric.Vertex(iV + 1).y, mh.x, mh.y)
                            BufferGr.DrawLine(PenX, RealToScreenX(m1.x), RealToScreenY(m1.y), RealToScreenX(mh.x), RealToScreenY(mh.y))
                        Next iV
                    ' Three separate segments drawn from vertex pairs 1-2, 3-4 and 5-6.
                    Case 12
                        For iV = 1 To 6 Step 2
                            App.Simmetrico(P1ClickX, P1ClickY, mouseX, mouseY, ShapeMetric.Vertex(iV).x, ShapeMetric.Vertex(iV).y, m1.x, m1.y)
                            App.Simmetrico(P1ClickX, P1ClickY, mouseX, mouseY, ShapeMetric.Vertex(iV + 1).x, ShapeMetric.Vertex(iV + 1).y, mh.x, mh.y)
                            BufferGr.DrawLine(PenX, RealToScreenX(m1.x), RealToScreenY(m1.y), RealToScreenX(mh.x), RealToScreenY(mh.y))
                        Next iV
                    ' Types 13 and 15 are previewed as open vertex chains; their labels are left
                    ' out here.
                    Case 13, 15
                        For iV = 1 To ShapeMetric.Num - 1
                            App.Simmetrico(P1ClickX, P1ClickY, mouseX, mouseY, ShapeMetric.Vertex(iV).x, ShapeMetric.Vertex(iV).y, m1.x, m1.y)
                            App.Simmetrico(P1ClickX, P1ClickY, mouseX, mouseY, ShapeMetric.Vertex(iV + 1).x, ShapeMetric.Vertex(iV + 1).y, mh.x, mh.y)
                            BufferGr.DrawLine(PenX, RealToScreenX(m1.x), RealToScreenY(m1.y), RealToScreenX(mh.x), RealToScreenY(mh.y))
                        Next iV

                    Case 14  'Arco freccia

                        ' Only TipoLin above 0 is previewed. The chain is drawn first; TipoLin 1
                        ' or 2 then adds a segment from vertex 2 to vertex 4, and 3 or 4 adds a
                        ' circle around vertex 2.
                        If ShapeMetric.TipoLin > CShort(0) Then
                            For iV = 1 To ShapeMetric.Num - 1
                                App.Simmetrico(P1ClickX, P1ClickY, mouseX, mouseY, ShapeMetric.Vertex(iV).x, ShapeMetric.Vertex(iV).y, m1.x, m1.y)
                                App.Simmetrico(P1ClickX, P1ClickY, mouseX, mouseY, ShapeMetric.Vertex(iV + 1).x, ShapeMetric.Vertex(iV + 1).y, mh.x, mh.y)
                                BufferGr.DrawLine(PenX, RealToScreenX(m1.x), RealToScreenY(m1.y), RealToScreenX(mh.x), RealToScreenY(mh.y))
                            Next iV
                            If ShapeMetric.TipoLin = 1 Or ShapeMetric.TipoLin = 2 Then 'Alto Basso
                                App.Simmetrico(P1ClickX, P1ClickY, mouseX, mouseY, ShapeMetric.Vertex(2).x, ShapeMetric.Vertex(2).y, mh.x, mh.y)
                                App.Simmetrico(P1ClickX, P1ClickY, mouseX, mouseY, ShapeMetric.Vertex(4).x, ShapeMetric.Vertex(4).y, m1.x, m1.y)
                                BufferGr.DrawLine(PenX, RealToScreenX(mh.x), RealToScreenY(mh.y), RealToScreenX(m1.x), RealToScreenY(m1.y))
                            ElseIf ShapeMetric.TipoLin = 3 Or ShapeMetric.TipoLin = 4 Then 'Giu Su
                                App.Simmetrico(P1ClickX, P1ClickY, mouseX, mouseY, ShapeMetric.Vertex(2).x, ShapeMetric.Vertex(2).y, m1.x, m1.y)
                                ' The circle is 1.5 × Vertex(0).y across and is drawn only when
                                ' Vertex(0).y exceeds 3 pixels at the current zoom.
                                If ShapeMetric.Vertex(0).y * var_global.FattScreen > 3 Then
                                    BufferGr.DrawEllipse(PenX, RealToScreenX(m1.x - (ShapeMetric.Vertex(0).y * 0.75)), RealToScreenY(m1.y + (ShapeMetric.Vertex(0).y * 0.75)), Convert.ToSingle(ShapeMetric.Vertex(0).y * 1.5 * var_global.FattScreen), Convert.ToSingle(ShapeMetric.Vertex(0).y * 1.5 * var_global.FattScreen))
                                End If
                            End If
                        End If
                End Select
            End If
        Next indice
        ' Drops the helper and disposes the pen and brush created above; the Graphics object
        ' belongs to the caller and is left untouched.
        App = Nothing
        PenX.Dispose()
        SolidBrush.Dispose()
    End Sub
#End Region
#Region "GRAFICA SCALA CAD"

    ''' <summary>
    ''' Same inputs as the routine above, but each point is scaled about the first click by a factor
    ''' equal to the click-to-mouse distance in world units.
    ''' </summary>
    Public Sub DisegnoDinamicoScalaCAD(ByVal BufferGr As System.Drawing.Graphics, ByVal mouseX As Double, ByVal mouseY As Double, ByVal P1ClickX As Double, ByVal P1ClickY As Double)
        Dim docCAD As CubeDoc.CubeDocument = var_global.getActiveDocument
        Dim layers As CubeDoc.CubeLayers = docCAD.GetLayers
        Dim entDisPianta As CubeDoc.CubeEntDisPianta = docCAD.GetEntDisPianta
        Dim PenX As New System.Drawing.Pen(Brushes.Gray)
        PenX.DashStyle = DashStyle.Solid : PenX.Width = 1
        Dim indice As Integer, dx, dy, FV As Double, pt() As Point
        Dim testoFont As System.Drawing.Font, scalaT As Single
        Dim SolidBrush As New SolidBrush(System.Drawing.Color.FromArgb(125, 96, 96, 96)), A As Double, i As Integer
        Dim App As New ThpCAD

        dx = P1ClickX - mouseX : dy = P1ClickY - mouseY
        ' FV, the distance from the click to the mouse, is used directly as the scale factor, and
        ' nothing is drawn unless it exceeds var_global.Teta.
        FV = Math.Sqrt(dx * dx + dy * dy)
        If FV > var_global.Teta Then
            ' dx and dy become the shift that keeps the click fixed: x·FV − dx = P1x + (x −
            ' P1x)·FV. Example: a click at (10, 0) and the mouse at (13, 4) give FV = 5 and dx =
            ' 40, so vertex (12, 0) maps to 60 − 40 = 20.
            dx = (P1ClickX * FV) - P1ClickX : dy = (P1ClickY * FV) - P1ClickY
            ' Entities are visited from the last index down to the first.
            For indice = entDisPianta.GetCount To 1 Step -1
                Dim ShapeMetric As CubeDoc.Types.Disegno = entDisPianta.EntDisPiantaByIndex(indice)
                If layers.LayerByIndex(ShapeMetric.Layer).visibile And ShapeMetric.Sel Then
                    Select Case ShapeMetric.Tipo
                        Case 1 'Linea 2 vertici
                            ' Type 1 uses only vertices 1 and 2.
                            BufferGr.DrawLine(PenX, RealToScreenX(ShapeMetric.Vertex(1).X * FV - dx), RealToScreenY(ShapeMetric.Vertex(1).Y * FV - dy), RealToScreenX(ShapeMetric.Vertex(2).X * FV - dx), RealToScreenY(ShapeMetric.Vertex(2).Y * FV - dy))

                        Case 3  'circonferenza
                            ' The centre is scaled about the click, and the radius Vertex(2).X is
                            ' multiplied by FV both in the corner offset and in the pixel size.
                            BufferGr.DrawEllipse(PenX, RealToScreenX((ShapeMetric.Vertex(1).X * FV - dx) - (ShapeMetric.Vertex(2).X * FV)), RealToScreenY((ShapeMetric.Vertex(1).Y * FV - dy) + (ShapeMetric.Vertex(2).X * FV)), Convert.ToSingle((ShapeMetric.Vertex(2).X * 2 * var_global.FattScreen) * FV), Convert.ToSingle((ShapeMetric.Vertex(2).X * 2 * var_global.FattScreen) * FV))

                        Case 4   'Arco di circonferenza
                            ' The start angle Vertex(2).y and the sweep Vertex(2).z are radians
                            ' converted to degrees; uniform scaling leaves them unchanged.
                            BufferGr.DrawArc(PenX, RealToScreenX((ShapeMetric.Vertex(1).X * FV - dx) - (ShapeMetric.Vertex(2).X * FV)), RealToScreenY((ShapeMetric.Vertex(1).Y * FV - dy) + (ShapeMetric.Vertex(2).X * FV)), Convert.ToSingle((ShapeMetric.Vertex(2).X * 2 * var_global.FattScreen) * FV), Convert.ToSingle((ShapeMetric.Vertex(2).X * 2 * var_global.FattScreen) * FV), Convert.ToSingle(ShapeMetric.Vertex(2).y * 180 / Math.PI), Convert.ToSingle(ShapeMetric.Vertex(2).z * 180 / Math.PI))

                        Case 5 'Punto
                            BufferGr.DrawLine(PenX, RealToScreenX(ShapeMetric.Vertex(1).X * FV - dx), RealToScreenY(ShapeMetric.Vertex(1).Y * FV - dy), RealToScreenX(ShapeMetric.Vertex(1).X * FV - dx) + 1, RealToScreenY(ShapeMetric.Vertex(1).Y * FV - dy) + 1)

                        Case 6 'parabola
                            ' Points 1 to Num go into the 0-based pt. Flag 0 draws an open curve
                            ' with tension Vertex(0).x; otherwise the last point is dropped and a
                            ' closed curve is drawn.
                            ReDim pt(0 To ShapeMetric.Num - 1)
                            For i = 1 To ShapeMetric.Num
                                pt(i - 1).X = RealToScreenX(ShapeMetric.Vertex(i).X * FV - dx) : pt(i - 1).Y = RealToScreenY(ShapeMetric.Vertex(i).Y * FV - dy)
                            Next i
                            If ShapeMetric.Flag = CType(0, Short) Then BufferGr.DrawCurve(PenX, pt, ShapeMetric.Vertex(0).x) Else ReDim Preserve pt(0 To pt.GetUpperBound(0) - 1) : BufferGr.DrawClosedCurve(PenX, pt, ShapeMetric.Vertex(0).x, Drawing2D.FillMode.Alternate)

                        Case 7
                            If ShapeMetric.TipoLin > CShort(0) Then
                                ' Same split as in the routine above: paired segments after the
                                ' outline when TipoLin is above 0, and a translucent fill for 0,
                                ' −1 and −2.
                                For i = ShapeMetric.Num + 1 To ShapeMetric.Vertex.GetUpperBound(0) Step 2
                                    BufferGr.DrawLine(PenX, RealToScreenX(ShapeMetric.Vertex(i).X * FV - dx), RealToScreenY(ShapeMetric.Vertex(i).Y * FV - dy), RealToScreenX(ShapeMetric.Vertex(i + 1).X * FV - dx), RealToScreenY(ShapeMetric.Vertex(i + 1).Y * FV - dy))
                                Next i
                            ElseIf ShapeMetric.TipoLin = 0 Or ShapeMetric.TipoLin = -1 Or ShapeMetric.TipoLin = -2 Then
                                ReDim pt(0 To ShapeMetric.Num - 1)
                                For i = 1 To ShapeMetric.Num
                                    pt(i - 1).X = RealToScreenX(ShapeMetric.Vertex(i).X * FV - dx) : pt(i - 1).Y = RealToScreenY(ShapeMetric.Vertex(i).Y * FV - dy)
                                Next i
                                BufferGr.FillPolygon(SolidBrush, pt)
                            End If
                        Case 8 'PoliLinea
                            ReDim pt(0 To ShapeMetric.Num - 1)
                            For i = 1 To ShapeMetric.Num
                                pt(i - 1).X = RealToScreenX(ShapeMetric.Vertex(i).X * FV - dx) : pt(i - 1).Y = RealToScreenY(ShapeMetric.Vertex(i).Y * FV - dy)
                            Next i
                            ' DrawLines joins consecutive points without closing the chain.
                            BufferGr.DrawLines(PenX, pt)
                        Case 9 'Rettangolo
                            ReDim pt(0 To 3)
                            For i = 1 To 3
                                pt(i - 1).X = RealToScreenX(ShapeMetric.Vertex(i).X * FV - dx) : pt(i - 1).Y = RealToScreenY(ShapeMetric.Vertex(i).Y * FV - dy)
                            Next i
                            ' Copying the first point into the fourth slot makes DrawLines close
                            ' the three-vertex outline.
                            pt(3) = pt(0) : BufferGr.DrawLines(PenX, pt)

                        Case 10
                            If FV > var_global.Teta Then
                                ' The text height also grows by FV and keeps the same 0.8 to 3000
                                ' bounds. The anchor is the scaled Vertex(1) plus a baseline
                                ' offset of 1.2 times the scaled height along the text angle, and
                                ' the rotation uses the stored angle unchanged.
                                scalaT = CSng(ShapeMetric.Vertex(2).X * var_global.CharFact * var_global.FattScreen * FV)
                                If scalaT > 0.8 And scalaT < 3000 Then
                                    testoFont = New System.Drawing.Font(ShapeMetric.StriNomi, scalaT)
                                    ImpostaFont(testoFont, ShapeMetric, scalaT) 'Flags
                                    BufferGr.TranslateTransform(RealToScreenX(ShapeMetric.Vertex(1).X * FV - dx + ShapeMetric.Vertex(2).X * var_global.CharFact * 1.2 * FV * Math.Sin(ShapeMetric.Vertex(2).Y)), RealToScreenY(ShapeMetric.Vertex(1).Y * FV - dy + ShapeMetric.Vertex(2).X * var_global.CharFact * 1.2 * FV * Math.Cos(ShapeMetric.Vertex(2).Y)))
                                    BufferGr.RotateTransform(Convert.ToSingle(ShapeMetric.Vertex(2).Y * 180 / Math.PI)) : BufferGr.DrawString(ShapeMetric.Stri, testoFont, SolidBrush, 0, 0) : BufferGr.ResetTransform()
                                    testoFont.Dispose()
                                End If
                            End If
                        Case 11 'Dimension
                            BufferGr.DrawLine(PenX, RealToScreenX(ShapeMetric.Vertex(1).X * FV - dx), RealToScreenY(ShapeMetric.Vertex(1).Y * FV - dy), RealToScreenX(ShapeMetric.Vertex(2).X * FV - dx), RealToScreenY(ShapeMetric.Vertex(2).Y * FV - dy))
                            ' The label height comes from Vertex(0).z, while Vertex(0).X and
                            ' Vertex(0).Y hold the label's offset from the dimension's ends.
                            scalaT = CSng(ShapeMetric.Vertex(0).z * var_global.CharFact * var_global.FattScreen * FV)
                            If scalaT > 0.8 And scalaT < 3000 Then
                                testoFont = New System.Drawing.Font(ShapeMetric.StriNomi, scalaT, FontStyle.Regular) : App.Azimut(ShapeMetric.Vertex(2).X - ShapeMetric.Vertex(1).X, ShapeMetric.Vertex(2).Y - ShapeMetric.Vertex(1).Y, A)
                                ' If the azimuth from vertex 1 to vertex 2 lies in [0, π), the
                                ' label sits at vertex 2 plus the offset. Otherwise A is turned
                                ' back by π and the label goes to vertex 1 minus the offset, so
                                ' the text is drawn from the other end. Example: A = 1.5π becomes
                                ' 0.5π.
                                If A >= 0 And A < Math.PI Then BufferGr.TranslateTransform(RealToScreenX((ShapeMetric.Vertex(2).X + ShapeMetric.Vertex(0).X) * FV - dx), RealToScreenY((ShapeMetric.Vertex(2).Y + ShapeMetric.Vertex(0).Y) * FV - dy)) Else A = A - Math.PI : BufferGr.TranslateTransform(RealToScreenX((ShapeMetric.Vertex(1).X - ShapeMetric.Vertex(0).X) * FV - dx), RealToScreenY((ShapeMetric.Vertex(1).Y - ShapeMetric.Vertex(0).Y) * FV - dy))
                                ' A passes through AzimutToDirez, then rotates the text about the
                                ' translated anchor, and ResetTransform clears the transform
                                ' before the next entity.
                                App.AzimutToDirez(A) : BufferGr.RotateTransform(Convert.ToSingle(A * 180 / Math.PI)) : BufferGr.DrawString(ShapeMetric.Stri, testoFont, SolidBrush, 0, 0) : BufferGr.ResetTransform() : testoFont.Dispose()
                            End If
                        Case 12 'DimensionAngolare
                            ' Three separate segments drawn from pairs 1-2, 3-4 and 5-6.
                            For i = 1 To 6 Step 2
                                BufferGr.DrawLine(PenX, RealToScreenX(ShapeMetric.Vertex(i).X * FV - dx), RealToScreenY(ShapeMetric.Vertex(i).Y * FV - dy), RealToScreenX(ShapeMetric.Vertex(i + 1).X * FV - dx), RealToScreenY(ShapeMetric.Vertex(i + 1).Y * FV - dy))
                            Next i
                        Case 13 'Sezione
                            ReDim pt(0 To ShapeMetric.Num - 1)
                            For i = 1 To ShapeMetric.Num
                                pt(i - 1).X = RealToScreenX(ShapeMetric.Vertex(i).X * FV - dx) : pt(i - 1).Y = RealToScreenY(ShapeMetric.Vertex(i).Y * FV - dy)
                            Next i
                            BufferGr.DrawLines(PenX, pt)
                            scalaT = CSng(ShapeMetric.Vertex(0).z * var_global.CharFact * var_global.FattScreen * FV)
                            If scalaT > 0.8 And scalaT < 3000 Then
                                ' The label follows the last segment, from vertex Num − 1 to Num,
                                ' when that azimuth lies in [0, π), and sits at the last vertex
                                ' plus the offset. Otherwise the first segment's azimuth, turned
                                ' back by π, is used and the label moves to vertex 1 minus the
                                ' offset.
                                testoFont = New System.Drawing.Font(ShapeMetric.StriNomi, scalaT, FontStyle.Regular) : App.Azimut(ShapeMetric.Vertex(ShapeMetric.Num).X - ShapeMetric.Vertex(ShapeMetric.Num - 1).X, ShapeMetric.Vertex(ShapeMetric.Num).Y - ShapeMetric.Vertex(ShapeMetric.Num - 1).Y, A)
                                If A >= 0 And A < Math.PI Then BufferGr.TranslateTransform(RealToScreenX((ShapeMetric.Vertex(ShapeMetric.Num).X + ShapeMetric.Vertex(0).X) * FV - dx), RealToScreenY((ShapeMetric.Vertex(ShapeMetric.Num).Y + ShapeMetric.Vertex(0).Y) * FV - dy)) Else App.Azimut(ShapeMetric.Vertex(2).X - ShapeMetric.Vertex(1).X, ShapeMetric.Vertex(2).Y - ShapeMetric.Vertex(1).Y, A) : A = A - Math.PI : BufferGr.TranslateTransform(RealToScreenX((ShapeMetric.Vertex(1).X - ShapeMetric.Vertex(0).X) * FV - dx), RealToScreenY((ShapeMetric.Vertex(1).Y - ShapeMetric.Vertex(0).Y) * FV - dy))
                                App.AzimutToDirez(A) : BufferGr.RotateTransform(Convert.ToSingle(A * 180 / Math.PI)) : BufferGr.DrawString(ShapeMetric.Stri, testoFont, SolidBrush, 0, 0) : BufferGr.ResetTransform() : testoFont.Dispose()
                            End If
                        Case 14 'Arco Freccia 
                            ' Draws a fixed chain of five segments over vertices 1 to 6, whatever
                            ' Num is.
                            For i = 1 To 5
                                BufferGr.DrawLine(PenX, RealToScreenX(ShapeMetric.Vertex(i).X * FV - dx), RealToScreenY(ShapeMetric.Vertex(i).Y * FV - dy), RealToScreenX(ShapeMetric.Vertex(i + 1).X * FV - dx), RealToScreenY(ShapeMetric.Vertex(i + 1).Y * FV - dy))
                            Next i
                            ' TipoLin picks the end symbol: 1 draws a line from vertex 2 to 4, 2 a
                            ' filled triangle on vertices 2, 3 and 4, 3 a circle around vertex 2,
                            ' and 4 the same circle with the 0–90° and 180–270° quadrants filled.
                            If ShapeMetric.TipoLin = 1 Then
                                BufferGr.DrawLine(PenX, RealToScreenX(ShapeMetric.Vertex(2).X * FV - dx), RealToScreenY(ShapeMetric.Vertex(2).Y * FV - dy), RealToScreenX(ShapeMetric.Vertex(4).X * FV - dx), RealToScreenY(ShapeMetric.Vertex(4).Y * FV - dy))
                            ElseIf ShapeMetric.TipoLin = 2 Then
                                ReDim pt(0 To 2) : pt(0).X = RealToScreenX(ShapeMetric.Vertex(2).X * FV - dx) : pt(0).Y = RealToScreenY(ShapeMetric.Vertex(2).Y * FV - dy) : pt(1).X = RealToScreenX(ShapeMetric.Vertex(3).X * FV - dx) : pt(1).Y = RealToScreenY(ShapeMetric.Vertex(3).Y * FV - dy) : pt(2).X = RealToScreenX(ShapeMetric.Vertex(4).X * FV - dx) : pt(2).Y = RealToScreenY(ShapeMetric.Vertex(4).Y * FV - dy) : BufferGr.FillPolygon(SolidBrush, pt)
                            ElseIf ShapeMetric.TipoLin = 3 Then
                                ' The symbol size Vertex(0).Y is not multiplied by FV, so the
                                ' circle keeps its size while the arrow is scaled. It is drawn
                                ' only when that size exceeds 3 pixels.
                                If ShapeMetric.Vertex(0).y * var_global.FattScreen > 3 Then BufferGr.DrawEllipse(PenX, RealToScreenX((ShapeMetric.Vertex(2).X * FV - dx) - (ShapeMetric.Vertex(0).Y * 0.75)), RealToScreenY((ShapeMetric.Vertex(2).Y * FV - dy) + (ShapeMetric.Vertex(0).Y * 0.75)), Convert.ToSingle((ShapeMetric.Vertex(0).Y * 1.5) * var_global.FattScreen), Convert.ToSingle((ShapeMetric.Vertex(0).Y * 1.5) * var_global.FattScreen))
                            ElseIf ShapeMetric.TipoLin = 4 Then
                                If ShapeMetric.Vertex(0).y * var_global.FattScreen > 3 Then BufferGr.DrawEllipse(PenX, RealToScreenX((ShapeMetric.Vertex(2).X * FV - dx) - (ShapeMetric.Vertex(0).Y * 0.75)), RealToScreenY((ShapeMetric.Vertex(2).Y * FV - dy) + (ShapeMetric.Vertex(0).Y * 0.75)), Convert.ToSingle((ShapeMetric.Vertex(0).Y * 1.5) * var_global.FattScreen), Convert.ToSingle((ShapeMetric.Vertex(0).Y * 1.5) * var_global.FattScreen)) : BufferGr.FillPie(SolidBrush, RealToScreenX((ShapeMetric.Vertex(2).X * FV - dx) - (ShapeMetric.Vertex(0).Y * 0.75)), RealToScreenY((ShapeMetric.Vertex(2).Y * FV - dy) + (ShapeMetric.Vertex(0).Y * 0.75)), Convert.ToSingle((ShapeMetric.Vertex(0).Y * 1.5) * var_global.FattScreen), Convert.ToSingle((ShapeMetric.Vertex(0).Y * 1.5) * var_global.FattScreen), 0, 90) : BufferGr.FillPie(SolidBrush, RealToScreenX((ShapeMetric.Vertex(2).X * FV - dx) - (ShapeMetric.Vertex(0).Y * 0.75)), RealToScreenY((ShapeMetric.Vertex(2).Y * FV - dy) + (ShapeMetric.Vertex(0).Y * 0.75)), Convert.ToSingle((ShapeMetric.Vertex(0).Y * 1.5) * var_global.FattScreen), Convert.ToSingle((ShapeMetric.Vertex(0).Y * 1.5) * var_global.FattScreen), 180, 90)
                            End If
                            ' The label at vertex 7 takes its height from Vertex(0).x and is drawn
                            ' without rotation.
                            scalaT = CSng(ShapeMetric.Vertex(0).x * var_global.CharFact * var_global.FattScreen * FV)
                            If scalaT > 0.8 And scalaT < 3000 Then
                                testoFont = New System.Drawing.Font(ShapeMetric.StriNomi, scalaT, FontStyle.Regular) : BufferGr.DrawString(ShapeMetric.Stri, testoFont, SolidBrush, RealToScreenX(ShapeMetric.Vertex(7).X * FV - dx), RealToScreenY(ShapeMetric.Vertex(7).Y * FV - dy)) : testoFont.Dispose()
                            End If
                        Case 15  'Poligono Colorato
                            ReDim pt(0 To ShapeMetric.Num - 1)
                            For i = 1 To ShapeMetric.Num
                                pt(i - 1).X = RealToScreenX(ShapeMetric.Vertex(i).X * FV - dx) : pt(i - 1).Y = RealToScreenY(ShapeMetric.Vertex(i).Y * FV - dy)
                            Next i
                            BufferGr.DrawLines(PenX, pt)
                            ' The label runs along the first edge, from vertex 1 to 2, and is
                            ' anchored at vertex 1 plus the Vertex(0) offset, with no flip for the
                            ' other half-turn.
                            scalaT = CSng(ShapeMetric.Vertex(0).z * var_global.CharFact * var_global.FattScreen * FV)
                            If scalaT > 0.8 And scalaT < 3000 Then
                                testoFont = New System.Drawing.Font(ShapeMetric.StriNomi, scalaT, FontStyle.Regular)
                                App.Azimut(ShapeMetric.Vertex(2).X - ShapeMetric.Vertex(1).X, ShapeMetric.Vertex(2).Y - ShapeMetric.Vertex(1).Y, A)
                                BufferGr.TranslateTransform(RealToScreenX((ShapeMetric.Vertex(1).X + ShapeMetric.Vertex(0).X) * FV - dx), RealToScreenY((ShapeMetric.Vertex(1).Y + ShapeMetric.Vertex(0).Y) * FV - dy))
                                App.AzimutToDirez(A) : BufferGr.RotateTransform(Convert.ToSingle(A * 180 / Math.PI)) : BufferGr.DrawString(ShapeMetric.Stri, testoFont, SolidBrush, 0, 0) : BufferGr.ResetTransform() : testoFont.Dispose()
                            End If

                    End Select
                End If
            Next indice
        End If
        ' Disposes the pen and brush created above, whether or not FV passed the Teta test.
        App = Nothing : PenX.Dispose() : SolidBrush.Dispose()
    End Sub

#End Region


End Class

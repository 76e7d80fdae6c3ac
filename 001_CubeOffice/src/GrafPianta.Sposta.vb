' Draws a rubber-band preview of a move: every selected drawing entity and topographic point on a
' visible layer is redrawn onto the buffer Graphics, shifted by the vector from the first click to
' the current mouse position. Entities from the document's EntDisPianta collection are drawn one
' by one, with the shape chosen by their Tipo code, in a thin gray pen and a translucent gray
' brush. Topographic points are then drawn by DisegnoDinamicoPuntiTopo with their shifted
' positions. The stored geometry is never changed here; only the screen buffer receives output.
Imports CubeDoc
Imports CubeDoc.Types
Imports CubeADriver

Imports System.Drawing.Drawing2D

Partial Public Class GrafPianta

    '############################################################################################
    ' spostamento
    Public Sub DisegnoDinamicoSpostaCAD(ByVal BufferGr As System.Drawing.Graphics, ByVal mouseX As Double, ByVal mouseY As Double, ByVal P1ClickX As Double, ByVal P1ClickY As Double)

        ' The active document supplies three collections, all read by 1-based index below: layers
        ' for visibility, topographic points and plan drawing entities.
        Dim doc As CubeDoc.CubeDocument
        Dim Lyr As CubeDoc.CubeLayers
        doc = getActiveDocument()
        Lyr = doc.GetLayers()
        Dim PuntiTopo As CubeDoc.CubePuntiTopo = doc.GetPuntiTopo()
        Dim EntDisPianta As CubeDoc.CubeEntDisPianta = doc.GetEntDisPianta()

        Dim i As Integer
        Dim dis As Disegno
        Dim penItem As Pen

        Dim deltaX As Double, deltaY As Double

        Dim Carat As Single
        Dim Font As Font
        Dim Vertici() As Point
        Dim Sbaffo As SolidBrush

        Dim valore As Double, valore1 As Double

        Dim minx As Integer, maxx As Integer, miny As Integer, maxy As Integer
        Dim vertNum As Short

        Dim minyLin As Integer, maxyLin As Integer, valOin As Integer, valFin As Integer
        Dim minLin As Integer, maxLin As Integer
        Dim ThpCalc As New ThpCAD

        ' One 1-pixel solid gray pen outlines every entity in the preview, whatever its own line
        ' type or colour.
        penItem = New Drawing.Pen(Drawing.Brushes.Gray)
        penItem.DashStyle = System.Drawing.Drawing2D.DashStyle.Solid
        penItem.Width = 1

        ' Alpha 125 of 255 makes fills and text roughly half transparent, so the drawing
        ' underneath stays visible through the preview.
        Sbaffo = New SolidBrush(System.Drawing.Color.FromArgb(125, 96, 96, 96))

        ' The same offset is added to every vertex in world units before RealToScreenX/Y, e.g.
        ' first click (10,5) and mouse (13,1) give delta (3,-4), so a vertex at (20,20) is
        ' previewed at (23,16).
        deltaX = mouseX - P1ClickX
        deltaY = mouseY - P1ClickY

        'disegno le entita
        maxx = EntDisPianta.GetCount()
        ' Entities are indexed from 1 to GetCount; maxx is reused here only as the loop bound.
        For i = 1 To maxx

            dis = EntDisPianta.EntDisPiantaByIndex(i)

            ' Only selected entities on visible layers are previewed; VB And evaluates both sides,
            ' so LayerByIndex is called even for unselected entities.
            If Lyr.LayerByIndex(dis.Layer).visibile And dis.Sel Then
                'disegno l'entita.....
                vertNum = dis.Tipo
                ' Tipo picks the drawing routine; a value with no Case here, such as 2, draws
                ' nothing.
                Select Case vertNum
                    Case 1      'SEGMENTO
                        BufferGr.DrawLine(penItem, _
                                          RealToScreenX(dis.Vertex(1).x + deltaX), _
                                          RealToScreenY(dis.Vertex(1).y + deltaY), _
                                          RealToScreenX(dis.Vertex(2).x + deltaX), _
                                          RealToScreenY(dis.Vertex(2).y + deltaY))
                    ' Vertex(1) is the centre and Vertex(2).x the radius; the bounding box starts
                    ' at (cx - r, cy + r) in world units and is 2r*FattScreen wide, e.g. r = 2
                    ' with FattScreen = 10 gives a 40-pixel square.
                    Case 3      'CERCHIO
                        BufferGr.DrawEllipse(penItem, RealToScreenX(dis.Vertex(1).x + deltaX - dis.Vertex(2).x), _
                                             RealToScreenY(dis.Vertex(1).y + deltaY + dis.Vertex(2).x), _
                                             CSng(dis.Vertex(2).x * 2 * FattScreen), _
                                             CSng(dis.Vertex(2).x * 2 * FattScreen))
                    ' Same bounding box as the circle; Vertex(2).y and Vertex(2).z are the start
                    ' and sweep angles in radians, converted to the degrees DrawArc expects.
                    Case 4      'ARCO
                        BufferGr.DrawArc(penItem, RealToScreenX(dis.Vertex(1).x + deltaX - dis.Vertex(2).x), _
                                             RealToScreenY(dis.Vertex(1).y + deltaY + dis.Vertex(2).x), _
                                             CSng(dis.Vertex(2).x * 2 * FattScreen), _
                                             CSng(dis.Vertex(2).x * 2 * FattScreen), _
                                             CSng(dis.Vertex(2).y * 180 / Math.PI), _
                                             CSng(dis.Vertex(2).z * 180 / Math.PI))
                    ' A one-pixel diagonal line marks the single vertex as a visible dot.
                    Case 5
                        BufferGr.DrawLine(penItem, RealToScreenX(dis.Vertex(1).x + deltaX), _
                                          RealToScreenY(dis.Vertex(1).y + deltaY), _
                                          RealToScreenX(dis.Vertex(1).x + deltaX) + 1, _
                                          RealToScreenY(dis.Vertex(1).y + deltaY) + 1)
                    Case 6      'CURVA
                        ' Vertex(1..Num) are copied into a 0-based screen array, so index i lands
                        ' in slot i-1.
                        ReDim Vertici(dis.Num - 1)
                        For minyLin = 1 To dis.Num
                            Vertici(minyLin - 1).X = RealToScreenX(dis.Vertex(minyLin).x + deltaX)
                            Vertici(minyLin - 1).Y = RealToScreenY(dis.Vertex(minyLin).y + deltaY)
                        Next
                        If dis.Flag = 0 Then 'Curve aperta
                            ' Vertex(0).x carries the curve tension for DrawCurve.
                            BufferGr.DrawCurve(penItem, Vertici, dis.Vertex(0).x)
                        Else                 'Curve chiusa
                            ' For a closed curve the last screen point is dropped before
                            ' DrawClosedCurve, which joins the ends by itself; with Num = 5 the
                            ' array shrinks from slots 0..4 to 0..3.
                            ReDim Preserve Vertici(Vertici.GetUpperBound(0) - 1)
                            BufferGr.DrawClosedCurve(penItem, Vertici, dis.Vertex(0).x, FillMode.Alternate)
                        End If

                    Case 7      'HATCH
                        ' With TipoLin > 0 only the hatch lines are drawn; the boundary occupies
                        ' Vertex(1..Num) and the lines follow it as start/end pairs.
                        If dis.TipoLin > 0 Then
                            maxyLin = dis.Vertex.GetUpperBound(0)
                            ' Stepping by 2 pairs each start with the next vertex, e.g. Num = 4
                            ' and upper bound 8 give segments 5-6 and 7-8.
                            For minyLin = dis.Num + 1 To maxyLin Step 2
                                BufferGr.DrawLine(penItem, _
                                                  RealToScreenX(dis.Vertex(minyLin).x + deltaX), _
                                                  RealToScreenY(dis.Vertex(minyLin).y + deltaY), _
                                                  RealToScreenX(dis.Vertex(minyLin + 1).x + deltaX), _
                                                  RealToScreenY(dis.Vertex(minyLin + 1).y + deltaY))
                            Next
                        ElseIf dis.TipoLin = 0 Or dis.TipoLin = -1 Or dis.TipoLin = -2 Then   'tipoLin = -1 limite ultima modifica
                            ' TipoLin 0, -1 or -2 fills the boundary polygon with the translucent
                            ' brush instead; other negative values draw nothing.
                            ReDim Vertici(dis.Num - 1)
                            For minyLin = 1 To dis.Num
                                Vertici(minyLin - 1).X = RealToScreenX(dis.Vertex(minyLin).x + deltaX)
                                Vertici(minyLin - 1).Y = RealToScreenY(dis.Vertex(minyLin).y + deltaY)
                            Next
                            BufferGr.FillPolygon(Sbaffo, Vertici)

                        End If

                    Case 8      'UCS/LINEE APERTE?
                        ' Vertex(1..Num) are joined as an open polyline without closing back to
                        ' the first point.
                        ReDim Vertici(dis.Num - 1)
                        For minyLin = 1 To dis.Num
                            Vertici(minyLin - 1).X = RealToScreenX(dis.Vertex(minyLin).x + deltaX)
                            Vertici(minyLin - 1).Y = RealToScreenY(dis.Vertex(minyLin).y + deltaY)
                        Next
                        BufferGr.DrawLines(penItem, Vertici)
                    Case 9
                        'CROCE
                        ReDim Vertici(3)
                        For minyLin = 1 To 3
                            Vertici(minyLin - 1).X = RealToScreenX(dis.Vertex(minyLin).x + deltaX)
                            Vertici(minyLin - 1).Y = RealToScreenY(dis.Vertex(minyLin).y + deltaY)
                        Next
                        ' Repeating the first point as the fourth closes the three-vertex outline
                        ' into a triangle.
                        Vertici(3) = Vertici(0)
                        BufferGr.DrawLines(penItem, Vertici)

                    Case 10
                        ' Text height comes from Vertex(2).x scaled by CharFact and FattScreen;
                        ' text below 0.8 or above 3000 pixels is skipped, which also keeps zero
                        ' and negative sizes away from the Font constructor.
                        Carat = dis.Vertex(2).x * CharFact * FattScreen
                        If Carat > 0.8 And Carat < 3000 Then
                            Font = New System.Drawing.Font(dis.StriNomi, Carat)
                            ImpostaFont(Font, dis, Carat)

                            ' The anchor is pushed from Vertex(1) by 1.2 text heights along the
                            ' angle Vertex(2).y, using Sin for x and Cos for y, before rotating by
                            ' that same angle.
                            BufferGr.TranslateTransform(RealToScreenX(dis.Vertex(1).x + deltaX + dis.Vertex(2).x * CharFact * 1.2 * Math.Sin(dis.Vertex(2).y)), _
                                                        RealToScreenY(dis.Vertex(1).y + deltaY + dis.Vertex(2).x * CharFact * 1.2 * Math.Cos(dis.Vertex(2).y)))


                            BufferGr.RotateTransform(dis.Vertex(2).y * 180 / Math.PI)

                            BufferGr.DrawString(dis.Stri, Font, Sbaffo, 0, 0)
                            ' Resetting the transform after each string is needed because every
                            ' later entity is drawn in untransformed buffer coordinates.
                            BufferGr.ResetTransform()

                            Font.Dispose()
                        End If

                    ' Dimension line from Vertex(1) to Vertex(2); Vertex(0).x/y is the text offset
                    ' and Vertex(0).z the text height.
                    Case 11     'QUOTE CODICE 10 CARATTERE, CODICE 5 COORDINATE PUNTI, CODICE 40 ALTEZZA 41 SCALA 
                        BufferGr.DrawLine(penItem, RealToScreenX(dis.Vertex(1).x + deltaX), RealToScreenY(dis.Vertex(1).y + deltaY), _
                                          RealToScreenX(dis.Vertex(2).x + deltaX), RealToScreenY(dis.Vertex(2).y + deltaY))
                        Carat = dis.Vertex(0).z * CharFact * FattScreen
                        If Carat > 0.8 And Carat < 3000 Then

                            Font = New System.Drawing.Font(dis.StriNomi, Carat, Drawing.FontStyle.Regular)
                            ' The azimuth of the Vertex(1) to Vertex(2) direction is read back
                            ' from valore and decides which end anchors the text.
                            ThpCalc.Azimut(dis.Vertex(2).x - dis.Vertex(1).x, dis.Vertex(2).y - dis.Vertex(1).y, valore)

                            ' Azimuths in [0, π) anchor the text at Vertex(2) plus the offset;
                            ' otherwise the angle is turned back by half a turn and the text is
                            ' anchored at Vertex(1) minus the offset, so the label keeps the
                            ' opposite orientation.
                            If valore >= 0 And valore < Math.PI Then
                                BufferGr.TranslateTransform(RealToScreenX(dis.Vertex(2).x + dis.Vertex(0).x + deltaX), _
                                                            RealToScreenY(dis.Vertex(2).y + dis.Vertex(0).y + deltaY))
                            Else
                                valore -= Math.PI
                                BufferGr.TranslateTransform(RealToScreenX(dis.Vertex(1).x - dis.Vertex(0).x + deltaX), _
                                                            RealToScreenY(dis.Vertex(1).y - dis.Vertex(0).y + deltaY))
                            End If
                            ' The possibly adjusted azimuth goes through ThpCalc.AzimutToDirez
                            ' before conversion to degrees for RotateTransform.
                            ThpCalc.AzimutToDirez(valore)

                            BufferGr.RotateTransform(valore * 180 / Math.PI)

                            BufferGr.DrawString(dis.Stri, Font, Sbaffo, 0, 0)
                            BufferGr.ResetTransform()

                            Font.Dispose()
                        End If

                    Case 12
                        'BERLINA
                        For valOin = 1 To 6 Step 2
                            BufferGr.DrawLine(penItem, _
                                              RealToScreenX(dis.Vertex(valOin).x + deltaX), _
                                              RealToScreenY(dis.Vertex(valOin).y + deltaY), _
                                              RealToScreenX(dis.Vertex(valOin + 1).x + deltaX), _
                                              RealToScreenY(dis.Vertex(valOin + 1).y + deltaY))
                        Next
                        'setto il testo
                        Carat = dis.Vertex(10).x * CharFact * FattScreen
                        If Carat > 0.8 And Carat < 3000 Then
                            Font = New System.Drawing.Font(dis.StriNomi, Carat, Drawing.FontStyle.Regular)

                            BufferGr.TranslateTransform(RealToScreenX(dis.Vertex(9).x + deltaX), _
                                                                RealToScreenY(dis.Vertex(9).y + deltaY))
                            BufferGr.RotateTransform(dis.Vertex(11).x * 180 / Math.PI)

                            BufferGr.DrawString(StringaQuotatura(dis), Font, Sbaffo, 0, 0)
                            BufferGr.ResetTransform()

                            Font.Dispose()
                        End If

                    ' The polyline is drawn first, then its label is placed from its last segment.
                    Case 13     'POLIQUOTA
                        ReDim Vertici(dis.Num - 1)
                        For minyLin = 1 To dis.Num
                            Vertici(minyLin - 1).X = RealToScreenX(dis.Vertex(minyLin).x + deltaX)
                            Vertici(minyLin - 1).Y = RealToScreenY(dis.Vertex(minyLin).y + deltaY)
                        Next
                        BufferGr.DrawLines(penItem, Vertici)
                        'setto il testo
                        Carat = dis.Vertex(0).z * CharFact * FattScreen
                        If Carat > 0.8 And Carat < 3000 Then
                            Font = New System.Drawing.Font(dis.StriNomi, Carat, Drawing.FontStyle.Regular)

                            ' The azimuth of the last segment, Vertex(Num-1) to Vertex(Num), is
                            ' tested first; in [0, π) the text is anchored past the last vertex.
                            ThpCalc.Azimut(dis.Vertex(dis.Num).x - dis.Vertex(dis.Num - 1).x, dis.Vertex(dis.Num).y - dis.Vertex(dis.Num - 1).y, valore)

                            If valore >= 0 And valore < Math.PI Then
                                BufferGr.TranslateTransform(RealToScreenX(dis.Vertex(dis.Num).x + dis.Vertex(0).x + deltaX), _
                                                            RealToScreenY(dis.Vertex(dis.Num).y + dis.Vertex(0).y + deltaY))
                            Else
                                ' Otherwise the azimuth is recomputed from the first segment,
                                ' turned back by π and the text anchored at Vertex(1) minus the
                                ' offset, so the label moves to the start of the line.
                                ThpCalc.Azimut(dis.Vertex(2).x - dis.Vertex(1).x, dis.Vertex(2).y - dis.Vertex(1).y, valore)
                                valore -= Math.PI
                                BufferGr.TranslateTransform(RealToScreenX(dis.Vertex(1).x - dis.Vertex(0).x + deltaX), _
                                                            RealToScreenY(dis.Vertex(1).y - dis.Vertex(0).y + deltaY))
                            End If
                            ThpCalc.AzimutToDirez(valore)
                            BufferGr.RotateTransform(valore * 180 / Math.PI)

                            BufferGr.DrawString(dis.Stri, Font, Sbaffo, 0, 0)
                            BufferGr.ResetTransform()
                            Font.Dispose()
                        End If


                    Case 14
                        'SIMBOLO
                        'Punta 
                        'disegno le linee

                        For valOin = 1 To 5
                            BufferGr.DrawLine(penItem, _
                                              RealToScreenX(dis.Vertex(valOin).x + deltaX), _
                                              RealToScreenY(dis.Vertex(valOin).y + deltaY), _
                                              RealToScreenX(dis.Vertex(valOin + 1).x + deltaX), _
                                              RealToScreenY(dis.Vertex(valOin + 1).y + deltaY))
                        Next
                        If dis.TipoLin = 1 Then         'PUNTO
                            BufferGr.DrawLine(penItem, _
                                                RealToScreenX(dis.Vertex(2).x + deltaX), _
                                                RealToScreenY(dis.Vertex(2).y + deltaY), _
                                                RealToScreenX(dis.Vertex(4).x + deltaX), _
                                                RealToScreenY(dis.Vertex(4).y + deltaY))

                        ElseIf dis.TipoLin = 2 Then     'PUNTA FRECCIA
                            ' The arrow head is the filled triangle Vertex(2), Vertex(3),
                            ' Vertex(4).
                            ReDim Vertici(2)

                            Vertici(0).X = CInt(RealToScreenX(dis.Vertex(2).x + deltaX))
                            Vertici(0).Y = CInt(RealToScreenY(dis.Vertex(2).y + deltaY))
                            Vertici(1).X = CInt(RealToScreenX(dis.Vertex(3).x + deltaX))
                            Vertici(1).Y = CInt(RealToScreenY(dis.Vertex(3).y + deltaY))
                            Vertici(2).X = CInt(RealToScreenX(dis.Vertex(4).x + deltaX))
                            Vertici(2).Y = CInt(RealToScreenY(dis.Vertex(4).y + deltaY))

                            BufferGr.FillPolygon(Sbaffo, Vertici)

                        ElseIf dis.TipoLin = 3 Then    'PUNTO VUOTO
                            ' Circles are drawn only when the symbol size Vertex(0).y exceeds 3
                            ' pixels on screen; the diameter is 1.5 times that size, centred on
                            ' Vertex(2).
                            If dis.Vertex(0).y * FattScreen > 3 Then
                                BufferGr.DrawEllipse(penItem, RealToScreenX(dis.Vertex(2).x + deltaX - dis.Vertex(0).y * 0.75), _
                                                              RealToScreenY(dis.Vertex(2).y + deltaY + dis.Vertex(0).y * 0.75), _
                                                         CSng(dis.Vertex(0).y * 1.5 * FattScreen), _
                                                         CSng(dis.Vertex(0).y * 1.5 * FattScreen))
                            End If
                        ElseIf dis.TipoLin = 4 Then 'PUNTO PIENO
                            If dis.Vertex(0).y * FattScreen > 3 Then
                                BufferGr.DrawEllipse(penItem, RealToScreenX(dis.Vertex(2).x + deltaX - dis.Vertex(0).y * 0.75), _
                                                              RealToScreenY(dis.Vertex(2).y + deltaY + dis.Vertex(0).y * 0.75), _
                                                         CSng(dis.Vertex(0).y * 1.5 * FattScreen), _
                                                         CSng(dis.Vertex(0).y * 1.5 * FattScreen))

                                ' Two filled quarter pies, 0-90 and 180-270 degrees, fill opposite
                                ' quarters of the outlined circle.
                                BufferGr.FillPie(Sbaffo, RealToScreenX(dis.Vertex(2).x + deltaX - dis.Vertex(0).y * 0.75), _
                                                             RealToScreenY(dis.Vertex(2).y + deltaY + dis.Vertex(0).y * 0.75), _
                                                         CSng(dis.Vertex(0).y * 1.5 * FattScreen), _
                                                         CSng(dis.Vertex(0).y * 1.5 * FattScreen), 0.0F, 90.0F)
                                BufferGr.FillPie(Sbaffo, RealToScreenX(dis.Vertex(2).x + deltaX - dis.Vertex(0).y * 0.75), _
                                                             RealToScreenY(dis.Vertex(2).y + deltaY + dis.Vertex(0).y * 0.75), _
                                                         CSng(dis.Vertex(0).y * 1.5 * FattScreen), _
                                                         CSng(dis.Vertex(0).y * 1.5 * FattScreen), 180.0F, 90.0F)

                            End If
                        End If

                        'TESTO
                        Carat = dis.Vertex(0).x * CharFact * FattScreen
                        If Carat > 0.8 And Carat < 3000 Then
                            Font = New System.Drawing.Font(dis.StriNomi, Carat, Drawing.FontStyle.Regular)

                            BufferGr.DrawString(dis.Stri, Font, Sbaffo, RealToScreenX(dis.Vertex(7).x + deltaX), RealToScreenY(dis.Vertex(7).y + deltaY))
                            Font.Dispose()
                        End If
                    Case 15
                        'POLILINEA
                        ReDim Vertici(dis.Num - 1)
                        For minyLin = 1 To dis.Num
                            Vertici(minyLin - 1).X = RealToScreenX(dis.Vertex(minyLin).x + deltaX)
                            Vertici(minyLin - 1).Y = RealToScreenY(dis.Vertex(minyLin).y + deltaY)
                        Next

                        BufferGr.DrawLines(penItem, Vertici)

                        ' The label sits at Vertex(1) plus the Vertex(0) offset and follows the
                        ' first segment's azimuth, with no half-turn flip as in the dimension
                        ' cases.
                        Carat = dis.Vertex(0).z * CharFact * FattScreen
                        If Carat > 0.8 And Carat < 3000 Then
                            Font = New System.Drawing.Font(dis.StriNomi, Carat, Drawing.FontStyle.Regular)
                            ThpCalc.Azimut(dis.Vertex(2).x - dis.Vertex(1).x, dis.Vertex(2).y - dis.Vertex(1).y, valore)

                            BufferGr.TranslateTransform(RealToScreenX(dis.Vertex(1).x + dis.Vertex(0).x + deltaX), _
                                                        RealToScreenY(dis.Vertex(1).y + dis.Vertex(0).y + deltaY))

                            ThpCalc.AzimutToDirez(valore)
                            BufferGr.RotateTransform(valore * 180 / Math.PI)

                            BufferGr.DrawString(dis.Stri, Font, Sbaffo, 0, 0)
                            BufferGr.ResetTransform()

                            Font.Dispose()
                        End If

                End Select

            End If
            'LAYER NON VISIBILE
        Next

        ' The pen and brush are released only after the last entity is drawn; the topographic
        ' points below do not use them.
        penItem.Dispose()

        ' svuoto memoria
        Sbaffo.Dispose()

        ' The topographic points are previewed after all entities, so they appear on top of them.
        ThpCalc = Nothing

        '********************************************************************
        'PUNTI TOPO

        maxx = PuntiTopo.GetCount()
        ' Points are also 1-based; each selected point on a visible layer is passed with its
        ' shifted world position to DisegnoDinamicoPuntiTopo, together with its index, the buffer
        ' and False.
        For miny = 1 To maxx
            'i punti ci sono!!!
            'disegano nell'ordine:
            'graffa e punto, numero, quota, codice
            Dim poin As CubeDoc.CubePuntoTopo
            poin = PuntiTopo.PointByIndex(miny)
            If Lyr.LayerByIndex(poin.Layer).visibile And poin.Sel Then
                DisegnoDinamicoPuntiTopo(miny, poin.Pos.x + deltaX, poin.Pos.y + deltaY, BufferGr, False)
            End If
        Next miny

    End Sub
End Class

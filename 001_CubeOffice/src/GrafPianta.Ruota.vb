' Draws a live gray preview of a rotation of the selected drawing entities and survey points while
' the mouse moves, without changing the document. The first click is the pivot, the second click
' fixes the reference direction, and the mouse gives the current direction. Each point is turned
' into a distance and an azimuth from the pivot, the rotation angle is added, and the point is
' rebuilt and converted with RealToScreenX/RealToScreenY. Only items that are selected and on a
' visible layer are drawn. Survey points are then handed to DisegnoDinamicoPuntiTopo at their
' rotated position.
Imports CubeDoc.Types
Imports System.Math
Partial Public Class GrafPianta

#Region "Disegno oggetti CAD dinamici con rotazione"
    ''' <summary>
    ''' Draws onto BufferGr, a graphics buffer supplied by the caller. mouseX/mouseY and the click
    ''' coordinates are in real drawing units. AngOrig is in radians and is added to the rotation,
    ''' so the preview can start from an angle that is already set.
    ''' </summary>
    Sub DisegnoDinamicoRuotaCAD(ByVal BufferGr As Graphics, ByVal mouseX As Double, ByVal mouseY As Double, ByVal P1ClickX As Double, ByVal P1ClickY As Double, ByVal P2ClickX As Double, ByVal P2ClickY As Double, ByVal AngOrig As Single)
        'Disegno entità grafica CAD con dinamica di ROTAZIONE------------
        Dim Doc As CubeDoc.CubeDocument = getActiveDocument()
        Dim Layers As CubeDoc.CubeLayers = Doc.GetLayers()
        Dim PuntiTopo As CubeDoc.CubePuntiTopo = Doc.GetPuntiTopo()
        Dim EntDisPianta As CubeDoc.CubeEntDisPianta = Doc.GetEntDisPianta()
        Dim pen As Pen
        Dim num_vertex As Integer
        Dim Hx As Double, Hy As Double, Hangle As Double
        Dim PointArr0() As Point
        Dim StriDimensione As String
        Dim i1 As Integer

        ' Th is used only for its Azimut routine, which returns the direction of an (Hx, Hy)
        ' offset in Hangle.
        Dim Th As New ThpCAD
        pen = New Pen(Brushes.Gray)
        pen.DashStyle = Drawing2D.DashStyle.Solid
        pen.Width = 1
        ' Semi-transparent gray brush (alpha 125) used for hatch fills and for all text. The
        ' outlines use the opaque gray pen.
        Dim FontPen As New SolidBrush(Color.FromArgb(125, 96, 96, 96))
        'calcolo angolo base
        Hx = P2ClickX - P1ClickX
        Hy = P2ClickY - P1ClickY
        Th.Azimut(Hx, Hy, Hangle)
        Dim baseAngle As Double = Hangle
        'calcolo angolo corrente
        Hx = mouseX - P1ClickX
        Hy = mouseY - P1ClickY
        Th.Azimut(Hx, Hy, Hangle)
        Dim CurrAngle As Double = Hangle
        ' The rotation is the change of direction plus the starting angle. Example: if Azimut
        ' gives 0 toward the second click and π/2 toward the mouse, with AngOrig = 0, then
        ' CurrAngle = π/2.
        CurrAngle = CurrAngle - baseAngle + AngOrig

        Dim m As Integer
        ' Entities are indexed from 1 to GetCount, so an empty collection skips the loop.
        Dim ne As Integer = EntDisPianta.GetCount()
        Dim ent_obj As CubeDoc.Types.Disegno
        For m = 1 To ne
            ent_obj = EntDisPianta.EntDisPiantaByIndex(m)
            ' Unselected entities and entities on hidden layers are not drawn in the preview.
            If Layers.LayerByIndex(CInt(ent_obj.Layer)).visibile And ent_obj.Sel Then
                'disegno in base al tipo di entità grafica
                Select Case ent_obj.Tipo
                    Case TipoGraf.Linea, TipoGraf.MultiLinea 'linee e polilinee
                        ' Num vertices, stored from Vertex(1), give Num−1 segments from i to i+1.
                        ' Example: Num = 4 draws 1-2, 2-3 and 3-4. With Num ≤ 1 nothing is drawn.
                        num_vertex = ent_obj.Num - 1
                        For i1 = 1 To num_vertex
                            ' Rotation pattern repeated for every point in this method. The offset
                            ' from the pivot gives radius r = Sqrt(Hx²+Hy²) and azimuth Hangle.
                            ' The point is rebuilt as pivot + r·(Sin, Cos) of Hangle+CurrAngle, so
                            ' x uses Sin and y uses Cos. Example: r = 5, Hangle = 0, CurrAngle =
                            ' π/2 gives pivot + (5, 0).
                            Hx = ent_obj.Vertex(i1).x - P1ClickX
                            Hy = ent_obj.Vertex(i1).y - P1ClickY
                            Th.Azimut(Hx, Hy, Hangle)
                            Dim p0 As co2d
                            p0.x = P1ClickX + Sqrt(Hx * Hx + Hy * Hy) * Sin(Hangle + CurrAngle)
                            p0.y = P1ClickY + Sqrt(Hx * Hx + Hy * Hy) * Cos(Hangle + CurrAngle)

                            Hx = ent_obj.Vertex(i1 + 1).x - P1ClickX
                            Hy = ent_obj.Vertex(i1 + 1).y - P1ClickY
                            Th.Azimut(Hx, Hy, Hangle)
                            Dim p1 As co2d
                            p1.x = P1ClickX + Sqrt(Hx * Hx + Hy * Hy) * Sin(Hangle + CurrAngle)
                            p1.y = P1ClickY + Sqrt(Hx * Hx + Hy * Hy) * Cos(Hangle + CurrAngle)

                            ' Each endpoint is rotated in real units and only then converted to
                            ' screen coordinates, so the zoom does not affect the rotation.
                            BufferGr.DrawLine(pen, RealToScreenX(p0.x), RealToScreenY(p0.y), RealToScreenX(p1.x), RealToScreenY(p1.y))
                        Next i1
                    Case TipoGraf.spline 'Splinees' fatte con curve
                        ' One screen point for each of the Num vertices. Vertex(1..Num) goes into
                        ' PointArr0(0..Num−1), because Vertex(0) holds the curve tension and not a
                        ' point.
                        ReDim PointArr0(ent_obj.Num - 1)
                        For i1 = 0 To ent_obj.Num - 1
                            Hx = ent_obj.Vertex(i1 + 1).x - P1ClickX
                            Hy = ent_obj.Vertex(i1 + 1).y - P1ClickY
                            Th.Azimut(Hx, Hy, Hangle)
                            PointArr0(i1).X = RealToScreenX(P1ClickX + Sqrt(Hx * Hx + Hy * Hy) * Sin(Hangle + CurrAngle))
                            PointArr0(i1).Y = RealToScreenY(P1ClickY + Sqrt(Hx * Hx + Hy * Hy) * Cos(Hangle + CurrAngle))
                        Next i1
                        ' Flag 0 means an open curve, drawn with the tension stored in
                        ' Vertex(0).x.
                        If ent_obj.Flag = 0 Then
                            BufferGr.DrawCurve(pen, PointArr0, ent_obj.Vertex(0).x)
                        Else
                            ' For a closed spline the last point is dropped before
                            ' DrawClosedCurve, which joins the end back to the start by itself.
                            ReDim Preserve PointArr0(UBound(PointArr0) - 1)
                            BufferGr.DrawClosedCurve(pen, PointArr0, ent_obj.Vertex(0).x, Drawing2D.FillMode.Alternate)
                        End If
                    Case TipoGraf.rettangolo ' rettangolo
                        ' Draws the segments 1→2, 2→3 and 3→1. arr1 wraps from 4 back to 1, so
                        ' only Vertex(1..3) are read.
                        For i1 = 1 To 3
                            Dim arr1 As Short = i1 + 1
                            If arr1 = 4 Then arr1 = 1
                            Hx = ent_obj.Vertex(i1).x - P1ClickX
                            Hy = ent_obj.Vertex(i1).y - P1ClickY
                            Th.Azimut(Hx, Hy, Hangle)
                            Dim p0 As co2d
                            p0.x = P1ClickX + Sqrt(Hx * Hx + Hy * Hy) * Sin(Hangle + CurrAngle)
                            p0.y = P1ClickY + Sqrt(Hx * Hx + Hy * Hy) * Cos(Hangle + CurrAngle)
                            Hx = ent_obj.Vertex(arr1).x - P1ClickX
                            Hy = ent_obj.Vertex(arr1).y - P1ClickY
                            Th.Azimut(Hx, Hy, Hangle)
                            Dim p1 As co2d
                            p1.x = P1ClickX + Sqrt(Hx * Hx + Hy * Hy) * Sin(Hangle + CurrAngle)
                            p1.y = P1ClickY + Sqrt(Hx * Hx + Hy * Hy) * Cos(Hangle + CurrAngle)
                            BufferGr.DrawLine(pen, RealToScreenX(p0.x), RealToScreenY(p0.y), RealToScreenX(p1.x), RealToScreenY(p1.y))
                        Next i1
                    Case TipoGraf.hatch 'Area tratteggiata
                        ' With TipoLin > 0 the hatch is shown as its hatch lines. Otherwise the
                        ' outline polygon is filled.
                        If ent_obj.TipoLin > 0 Then
                            ' The hatch lines are stored after the Num outline vertices, as pairs
                            ' (start, end) that run up to the upper bound of the array. Each pair
                            ' becomes one segment.
                            Dim nv As Integer = ent_obj.Vertex.GetUpperBound(0)
                            For i1 = ent_obj.Num + 1 To nv Step 2
                                Hx = ent_obj.Vertex(i1).x - P1ClickX
                                Hy = ent_obj.Vertex(i1).y - P1ClickY
                                Th.Azimut(Hx, Hy, Hangle)
                                Dim p0 As co2d
                                p0.x = P1ClickX + Sqrt(Hx * Hx + Hy * Hy) * Sin(Hangle + CurrAngle)
                                p0.y = P1ClickY + Sqrt(Hx * Hx + Hy * Hy) * Cos(Hangle + CurrAngle)
                                Hx = ent_obj.Vertex(i1 + 1).x - P1ClickX
                                Hy = ent_obj.Vertex(i1 + 1).y - P1ClickY
                                Th.Azimut(Hx, Hy, Hangle)
                                Dim p1 As co2d
                                p1.x = P1ClickX + Sqrt(Hx * Hx + Hy * Hy) * Sin(Hangle + CurrAngle)
                                p1.y = P1ClickY + Sqrt(Hx * Hx + Hy * Hy) * Cos(Hangle + CurrAngle)
                                BufferGr.DrawLine(pen, RealToScreenX(p0.x), RealToScreenY(p0.y), RealToScreenX(p1.x), RealToScreenY(p1.y))
                            Next i1
                            'Poligoni con contorno invisibile
                        ElseIf ent_obj.TipoLin = 0 Or ent_obj.TipoLin = -1 Or ent_obj.TipoLin = -2 Then
                            ' The outline vertices Vertex(1..Num) are rotated into a screen
                            ' polygon and filled with the semi-transparent brush.
                            ReDim PointArr0(ent_obj.Num - 1)
                            For i1 = 0 To ent_obj.Num - 1
                                Hx = ent_obj.Vertex(i1 + 1).x - P1ClickX
                                Hy = ent_obj.Vertex(i1 + 1).y - P1ClickY
                                Th.Azimut(Hx, Hy, Hangle)
                                PointArr0(i1).X = RealToScreenX(P1ClickX + Sqrt(Hx * Hx + Hy * Hy) * Sin(Hangle + CurrAngle))
                                PointArr0(i1).Y = RealToScreenY(P1ClickY + Sqrt(Hx * Hx + Hy * Hy) * Cos(Hangle + CurrAngle))
                            Next i1
                            BufferGr.FillPolygon(FontPen, PointArr0)
                        End If
                    Case TipoGraf.puntoInserimento 'punto d'inserimento (fa parte dtipo linea(1) quindi non lo devo mai annotare x primo)
                        ' Insertion point: Vertex(1) is the center and Vertex(2).x is the radius
                        ' in real units.
                        Hx = ent_obj.Vertex(1).x - P1ClickX
                        Hy = ent_obj.Vertex(1).y - P1ClickY
                        Th.Azimut(Hx, Hy, Hangle)
                        Dim p0 As co2d
                        p0.x = P1ClickX + Sqrt(Hx * Hx + Hy * Hy) * Sin(Hangle + CurrAngle)
                        p0.y = P1ClickY + Sqrt(Hx * Hx + Hy * Hy) * Cos(Hangle + CurrAngle)
                        ' The bounding box corner is placed at (x−r, y+r) in real units and
                        ' converted to the screen. The box size 2r is scaled to pixels with
                        ' FattScreen.
                        BufferGr.DrawEllipse(pen, RealToScreenX(p0.x - ent_obj.Vertex(2).x), RealToScreenY(p0.y + ent_obj.Vertex(2).x), CSng(ent_obj.Vertex(2).x * 2 * FattScreen), CSng(ent_obj.Vertex(2).x * 2 * FattScreen))
                    Case TipoGraf.punto 'punto
                        Hx = ent_obj.Vertex(1).x - P1ClickX
                        Hy = ent_obj.Vertex(1).y - P1ClickY
                        Th.Azimut(Hx, Hy, Hangle)
                        Dim p0 As co2d
                        p0.x = P1ClickX + Sqrt(Hx * Hx + Hy * Hy) * Sin(Hangle + CurrAngle)
                        p0.y = P1ClickY + Sqrt(Hx * Hx + Hy * Hy) * Cos(Hangle + CurrAngle)
                        ' A point is drawn as a one-pixel diagonal line, since a zero-length line
                        ' would not be visible.
                        BufferGr.DrawLine(pen, RealToScreenX(p0.x), RealToScreenY(p0.y), RealToScreenX(p0.x) + 1, RealToScreenY(p0.y) + 1)
                    Case TipoGraf.arco 'arco
                        ' Arc: Vertex(1) is the center, Vertex(2).x the radius, Vertex(2).y the
                        ' start angle and Vertex(2).z the sweep, all in radians.
                        Hx = ent_obj.Vertex(1).x - P1ClickX
                        Hy = ent_obj.Vertex(1).y - P1ClickY
                        Th.Azimut(Hx, Hy, Hangle)
                        Dim p0 As co2d
                        p0.x = P1ClickX + Sqrt(Hx * Hx + Hy * Hy) * Sin(Hangle + CurrAngle)
                        p0.y = P1ClickY + Sqrt(Hx * Hx + Hy * Hy) * Cos(Hangle + CurrAngle)
                        ' Only the start angle is rotated; the sweep stays the same. A single wrap
                        ' keeps the angle in [0, 2π], which is enough because both terms come from
                        ' one turn. Example: 5.5 + 1.5 = 7.0 becomes about 0.717.
                        Hangle = ent_obj.Vertex(2).y + CurrAngle
                        If Hangle > 2 * PI Then Hangle -= 2 * PI
                        If Hangle < 0 Then Hangle = 2 * PI + Hangle
                        ' Angles are converted from radians to degrees for DrawArc.
                        BufferGr.DrawArc(pen, RealToScreenX(p0.x - ent_obj.Vertex(2).x), RealToScreenY(p0.y + ent_obj.Vertex(2).x), CSng(ent_obj.Vertex(2).x * 2 * FattScreen), CSng(ent_obj.Vertex(2).x * 2 * FattScreen), CSng(Hangle * 180 / PI), CSng(ent_obj.Vertex(2).z * 180 / PI))
                    Case TipoGraf.testo 'testo
                        ' Text height in pixels is Vertex(2).x scaled by CharFact and FattScreen.
                        ' Text outside the range 0.8–3000 px is skipped, so too small or too large
                        ' fonts are never created.
                        Dim fontsize As Single = CSng(ent_obj.Vertex(2).x * CharFact * FattScreen)
                        If fontsize > 0.8 And fontsize < 3000 Then 'ridimensiono solo i caratteri che non provocano danni al disegno
                            Dim textfont As New Font(ent_obj.StriNomi, fontsize)
                            ' ImpostaFont can replace or adjust textfont for this entity before it
                            ' is used.
                            ImpostaFont(textfont, ent_obj, fontsize)

                            ' Vertex(1) is the text insertion point and Vertex(2).y its own angle.
                            ' Both are rotated with the selection.
                            Hx = ent_obj.Vertex(1).x - P1ClickX
                            Hy = ent_obj.Vertex(1).y - P1ClickY
                            Th.Azimut(Hx, Hy, Hangle)
                            Dim p0 As co2d
                            p0.x = P1ClickX + Sqrt(Hx * Hx + Hy * Hy) * Sin(Hangle + CurrAngle)
                            p0.y = P1ClickY + Sqrt(Hx * Hx + Hy * Hy) * Cos(Hangle + CurrAngle)
                            Hangle = ent_obj.Vertex(2).y + CurrAngle
                            If Hangle > 2 * PI Then Hangle -= 2 * PI
                            If Hangle < 0 Then Hangle = 2 * PI + Hangle
                            ' The origin is moved to the insertion point shifted by 1.2 times the
                            ' text height along the text angle. Then the string is drawn at (0,0)
                            ' in the rotated frame.
                            BufferGr.TranslateTransform(RealToScreenX(p0.x + ent_obj.Vertex(2).x * CharFact * 1.2 * Math.Sin(Hangle)), RealToScreenY(p0.y + ent_obj.Vertex(2).x * CharFact * 1.2 * Math.Cos(Hangle)))
                            ' RotateTransform takes degrees, so the radians are converted.
                            BufferGr.RotateTransform(CSng(Hangle * 180 / PI))
                            BufferGr.DrawString(ent_obj.Stri, textfont, FontPen, 0, 0)
                            ' Resetting the transform is required; otherwise every later entity in
                            ' this loop would be drawn translated and rotated.
                            BufferGr.ResetTransform()
                            textfont.Dispose()
                        End If

                    Case TipoGraf.quotatura
                        ' Dimension line: drawn like a polyline with Num−1 segments, without its
                        ' text.
                        For i1 = 1 To ent_obj.Num - 1
                            Hx = ent_obj.Vertex(i1).x - P1ClickX
                            Hy = ent_obj.Vertex(i1).y - P1ClickY
                            Th.Azimut(Hx, Hy, Hangle)
                            Dim p0 As co2d
                            p0.x = P1ClickX + Sqrt(Hx * Hx + Hy * Hy) * Sin(Hangle + CurrAngle)
                            p0.y = P1ClickY + Sqrt(Hx * Hx + Hy * Hy) * Cos(Hangle + CurrAngle)

                            Hx = ent_obj.Vertex(i1 + 1).x - P1ClickX
                            Hy = ent_obj.Vertex(i1 + 1).y - P1ClickY
                            Th.Azimut(Hx, Hy, Hangle)
                            Dim p1 As co2d
                            p1.x = P1ClickX + Sqrt(Hx * Hx + Hy * Hy) * Sin(Hangle + CurrAngle)
                            p1.y = P1ClickY + Sqrt(Hx * Hx + Hy * Hy) * Cos(Hangle + CurrAngle)

                            BufferGr.DrawLine(pen, RealToScreenX(p0.x), RealToScreenY(p0.y), RealToScreenX(p1.x), RealToScreenY(p1.y))
                        Next i1
                    Case TipoGraf.quotatura2
                        'angolo tra rette
                        For i1 = 1 To 6 Step 2
                            Hx = ent_obj.Vertex(i1).x - P1ClickX
                            Hy = ent_obj.Vertex(i1).y - P1ClickY
                            Th.Azimut(Hx, Hy, Hangle)
                            Dim p0 As co2d
                            p0.x = P1ClickX + Sqrt(Hx * Hx + Hy * Hy) * Sin(Hangle + CurrAngle)
                            p0.y = P1ClickY + Sqrt(Hx * Hx + Hy * Hy) * Cos(Hangle + CurrAngle)

                            Hx = ent_obj.Vertex(i1 + 1).x - P1ClickX
                            Hy = ent_obj.Vertex(i1 + 1).y - P1ClickY
                            Th.Azimut(Hx, Hy, Hangle)
                            Dim p1 As co2d
                            p1.x = P1ClickX + Sqrt(Hx * Hx + Hy * Hy) * Sin(Hangle + CurrAngle)
                            p1.y = P1ClickY + Sqrt(Hx * Hx + Hy * Hy) * Cos(Hangle + CurrAngle)
                            'disegno linee
                            BufferGr.DrawLine(pen, RealToScreenX(p0.x), RealToScreenY(p0.y), RealToScreenX(p1.x), RealToScreenY(p1.y))
                        Next i1
                        'testo superiore
                        Dim fontsize As Single = CSng(ent_obj.Vertex(10).x * CharFact * FattScreen)
                        ' The label height comes from Vertex(10).x, and its position is Vertex(9),
                        ' rotated about the pivot.
                        Dim textfont As New Font(ent_obj.StriNomi, fontsize, FontStyle.Regular) ' disegno la distanza
                        Hx = ent_obj.Vertex(9).x - P1ClickX
                        Hy = ent_obj.Vertex(9).y - P1ClickY
                        Th.Azimut(Hx, Hy, Hangle)
                        Dim pTesto As co2d
                        pTesto.x = P1ClickX + Sqrt(Hx * Hx + Hy * Hy) * Sin(Hangle + CurrAngle)
                        pTesto.y = P1ClickY + Sqrt(Hx * Hx + Hy * Hy) * Cos(Hangle + CurrAngle)

                        ' The label angle is Vertex(11).x plus the rotation, wrapped once into [0,
                        ' 2π] in the same way as for arcs.
                        Hangle = ent_obj.Vertex(11).x + CurrAngle
                        If Hangle > 2 * PI Then Hangle -= 2 * PI
                        If Hangle < 0 Then Hangle = 2 * PI + Hangle
                        BufferGr.TranslateTransform(RealToScreenX(pTesto.x), RealToScreenY(pTesto.y))
                        BufferGr.RotateTransform(CSng(Hangle * 180 / PI))

                        ' The label text is built by StringaQuotatura from the entity, not taken
                        ' from Stri.
                        StriDimensione = StringaQuotatura(ent_obj)

                        BufferGr.DrawString(StriDimensione, textfont, FontPen, 0, 0)
                        ' The transform is reset before the next entity, as for plain text.
                        BufferGr.ResetTransform()
                        textfont.Dispose()
                    Case TipoGraf.riferimento, TipoGraf.vettoreImporta
                        ' Reference and imported vectors are drawn as polylines of Num−1 segments.
                        For i1 = 1 To ent_obj.Num - 1
                            Hx = ent_obj.Vertex(i1).x - P1ClickX
                            Hy = ent_obj.Vertex(i1).y - P1ClickY
                            Th.Azimut(Hx, Hy, Hangle)
                            Dim p0 As co2d
                            p0.x = P1ClickX + Sqrt(Hx * Hx + Hy * Hy) * Sin(Hangle + CurrAngle)
                            p0.y = P1ClickY + Sqrt(Hx * Hx + Hy * Hy) * Cos(Hangle + CurrAngle)

                            Hx = ent_obj.Vertex(i1 + 1).x - P1ClickX
                            Hy = ent_obj.Vertex(i1 + 1).y - P1ClickY
                            Th.Azimut(Hx, Hy, Hangle)
                            Dim p1 As co2d
                            p1.x = P1ClickX + Sqrt(Hx * Hx + Hy * Hy) * Sin(Hangle + CurrAngle)
                            p1.y = P1ClickY + Sqrt(Hx * Hx + Hy * Hy) * Cos(Hangle + CurrAngle)

                            BufferGr.DrawLine(pen, RealToScreenX(p0.x), RealToScreenY(p0.y), RealToScreenX(p1.x), RealToScreenY(p1.y))
                        Next i1
                    Case TipoGraf.FreccGrafica
                        ' Graphic arrow: the body polyline is drawn only when TipoLin > 0. The
                        ' text below is drawn for every TipoLin.
                        If ent_obj.TipoLin > 0 Then
                            For i1 = 1 To ent_obj.Num - 1
                                Hx = ent_obj.Vertex(i1).x - P1ClickX
                                Hy = ent_obj.Vertex(i1).y - P1ClickY
                                Th.Azimut(Hx, Hy, Hangle)
                                Dim p0 As co2d
                                p0.x = P1ClickX + Sqrt(Hx * Hx + Hy * Hy) * Sin(Hangle + CurrAngle)
                                p0.y = P1ClickY + Sqrt(Hx * Hx + Hy * Hy) * Cos(Hangle + CurrAngle)

                                Hx = ent_obj.Vertex(i1 + 1).x - P1ClickX
                                Hy = ent_obj.Vertex(i1 + 1).y - P1ClickY
                                Th.Azimut(Hx, Hy, Hangle)
                                Dim p1 As co2d
                                p1.x = P1ClickX + Sqrt(Hx * Hx + Hy * Hy) * Sin(Hangle + CurrAngle)
                                p1.y = P1ClickY + Sqrt(Hx * Hx + Hy * Hy) * Cos(Hangle + CurrAngle)

                                BufferGr.DrawLine(pen, RealToScreenX(p0.x), RealToScreenY(p0.y), RealToScreenX(p1.x), RealToScreenY(p1.y))
                            Next i1
                            'deve essere lunga alcuni pixel
                            If ent_obj.TipoLin = 1 Or ent_obj.TipoLin = 2 Then
                                ' TipoLin 1 or 2 adds an extra segment from Vertex(2) to
                                ' Vertex(4).
                                Hx = ent_obj.Vertex(2).x - P1ClickX
                                Hy = ent_obj.Vertex(2).y - P1ClickY
                                Th.Azimut(Hx, Hy, Hangle)
                                Dim p0 As co2d
                                p0.x = P1ClickX + Sqrt(Hx * Hx + Hy * Hy) * Sin(Hangle + CurrAngle)
                                p0.y = P1ClickY + Sqrt(Hx * Hx + Hy * Hy) * Cos(Hangle + CurrAngle)

                                Hx = ent_obj.Vertex(4).x - P1ClickX
                                Hy = ent_obj.Vertex(4).y - P1ClickY
                                Th.Azimut(Hx, Hy, Hangle)
                                Dim p1 As co2d
                                p1.x = P1ClickX + Sqrt(Hx * Hx + Hy * Hy) * Sin(Hangle + CurrAngle)
                                p1.y = P1ClickY + Sqrt(Hx * Hx + Hy * Hy) * Cos(Hangle + CurrAngle)
                                'disegno linee
                                BufferGr.DrawLine(pen, RealToScreenX(p0.x), RealToScreenY(p0.y), RealToScreenX(p1.x), RealToScreenY(p1.y))
                            ElseIf ent_obj.TipoLin = 3 Or ent_obj.TipoLin = 4 Then 'cerchio
                                ' TipoLin 3 or 4 adds a circle centered on the rotated Vertex(2),
                                ' with a diameter of 1.5 × Vertex(0).y in real units.
                                Hx = ent_obj.Vertex(2).x - P1ClickX
                                Hy = ent_obj.Vertex(2).y - P1ClickY
                                Th.Azimut(Hx, Hy, Hangle)
                                Dim p0 As co2d
                                p0.x = P1ClickX + Sqrt(Hx * Hx + Hy * Hy) * Sin(Hangle + CurrAngle)
                                p0.y = P1ClickY + Sqrt(Hx * Hx + Hy * Hy) * Cos(Hangle + CurrAngle)
                                ' The circle is skipped when Vertex(0).y is 3 pixels or less on
                                ' screen, which means a diameter of 4.5 px or less.
                                If ent_obj.Vertex(0).y * FattScreen > 3 Then
                                    BufferGr.DrawEllipse(pen, RealToScreenX(p0.x - ent_obj.Vertex(0).y * 0.75), RealToScreenY(p0.y + ent_obj.Vertex(0).y * 0.75), CSng(ent_obj.Vertex(0).y * 1.5 * FattScreen), CSng(ent_obj.Vertex(0).y * 1.5 * FattScreen))
                                End If
                            End If
                        End If
                        ' The arrow label height comes from Vertex(0).x and uses the same 0.8–3000
                        ' px range as plain text.
                        Dim fontsize As Single = CSng(ent_obj.Vertex(0).x * CharFact * FattScreen)
                        If fontsize > 0.8 And fontsize < 3000 Then 'ridimensiono solo i caratteri che non provocano danni al disegno
                            Dim textfont As New Font(ent_obj.StriNomi, fontsize, FontStyle.Regular) ' disegno la distanza
                            ' The label sits at the rotated Vertex(7).
                            Hx = ent_obj.Vertex(7).x - P1ClickX
                            Hy = ent_obj.Vertex(7).y - P1ClickY
                            Th.Azimut(Hx, Hy, Hangle)
                            Dim p0 As co2d
                            p0.x = P1ClickX + Sqrt(Hx * Hx + Hy * Hy) * Sin(Hangle + CurrAngle)
                            p0.y = P1ClickY + Sqrt(Hx * Hx + Hy * Hy) * Cos(Hangle + CurrAngle)

                            ' The arrow label is drawn at its rotated position, but the text
                            ' itself stays horizontal, because no transform is applied.
                            BufferGr.DrawString(ent_obj.Stri, textfont, FontPen, RealToScreenX(p0.x), RealToScreenY(p0.y))
                            textfont.Dispose()
                        End If
                End Select
            End If
        Next m
        ' The pen and brush are created on every call, so they are released here once all entities
        ' are drawn.
        pen.Dispose()
        FontPen.Dispose()

        'Disegno punti topografici in modalità dinamica------------------
        Dim nt As Integer = PuntiTopo.GetCount()
        Dim ppp As CubeDoc.CubePuntoTopo
        ' Survey points use the same filter of selected and visible layer, and the same rotation
        ' about the pivot.
        For m = 1 To nt
            ppp = PuntiTopo.PointByIndex(m)
            If Layers.LayerByIndex(CInt(ppp.Layer)).visibile And ppp.Sel Then
                Hx = ppp.Pos.x - P1ClickX
                Hy = ppp.Pos.y - P1ClickY
                Th.Azimut(Hx, Hy, Hangle)
                Dim p0 As co2d
                p0.x = P1ClickX + Sqrt(Hx * Hx + Hy * Hy) * Sin(Hangle + CurrAngle)
                p0.y = P1ClickY + Sqrt(Hx * Hx + Hy * Hy) * Cos(Hangle + CurrAngle)
                ' Only the rotated position is passed on, together with the point index m.
                ' DisegnoDinamicoPuntiTopo draws the marker.
                DisegnoDinamicoPuntiTopo(m, p0.x, p0.y, BufferGr, False)
            End If
        Next m

        Th = Nothing
    End Sub
#End Region

End Class

' Draws one plan entity of the active document into an off-screen Graphics buffer for the 3D view.
' UpgradeBuffer3D looks up the entity and its layer, skips entities on hidden layers, and builds a
' pen and fill brush from the entity or layer colour, line type and weight. It then branches on
' the entity type. Every vertex goes through the same chain: subtract the view origin OrigVista3D,
' project with From3Dto2DX/Y, then map to the screen with RealToScreenX3D/Y. The view state of the
' partial class and var_global must already describe the current view and document before the
' call. Drawing errors for the entity are caught and shown in a message box, and the GDI objects
' created here are disposed before returning.
Imports CubeDoc.Types
Imports CubeDoc
Imports System.Windows.Forms
Imports ThEditor
Imports System.Drawing
Imports System.Math
Imports AppShared
Imports ThProgetto
Imports System.Drawing.Drawing2D
Imports ThProject.Printing3D

Partial Public Class Graf3D

    ''' <summary>
    ''' Draws entity idxE onto BufferGr. SpessoriVideo switches the pen width from a fixed 1 to the
    ''' entity or layer weight. TriangleFill adds a translucent fill to RETTANGOLO entities. Sfondo
    ''' only seeds BrushSfondo.
    ''' </summary>
    Public Sub UpgradeBuffer3D(ByVal idxE As Integer, ByVal BufferGr As Graphics, ByVal Sfondo As Color, ByVal SpessoriVideo As Boolean, ByVal TriangleFill As Boolean)

        Dim ch As CubeDocument
        Dim a As CubeLayers
        Dim b As CubeLineTable

        Dim Punto() As PointF
        Dim Pens As Pen
        Dim n As Integer
        Dim ndx As Short
        Dim ndxMax As Short
        Dim dLineWeight() As Single

        Dim BrushSfondo As New SolidBrush(Sfondo)


        ' The document, layer table and line-type table are fetched on every call, so each draw
        ' reflects whichever document is active at that moment.
        ch = var_global.getActiveDocument
        a = ch.GetLayers
        b = ch.GetLineTable


        ' PathLineArr is shared by all bulge segments of one polyline and is reset before use.
        Dim PointsArr() As PointF
        Dim PathLineArr As New Drawing2D.GraphicsPath
        ' ScreenPt is reused for every motif position, and only its x and y are set.
        Dim ScreenPt As New Types.co2d
        Dim BrushFill As SolidBrush
        ' BrushObjFill starts as a translucent default (alpha 64). RETTANGOLO and QUOTA replace
        ' it, disposing the old instance first, so only one brush is live when the final Dispose
        ' runs.
        Dim BrushObjFill As New SolidBrush(Color.FromArgb(64, Color.White))
        Dim Sen As Double
        Dim Coseno As Double
        Dim Angolo As Double
        Dim Distanza As Double
        Dim Appo As Double

        Dim Irgb As Integer

        ' ThCad is used only for its Azimut angle computation.
        Dim ThCad As New ThpCAD


        ' This is the highest valid line-type index. With an empty table it is -1, so the searches
        ' below never run and ndx stays 0.
        ndxMax = CShort(b.GetCount - 1)

        With ch.GetEntDisPianta
            ' de.Layer is an index into the layer table, not a layer object.
            Dim de As Disegno = .EntDisPiantaByIndex(idxE)
            Dim l As Layer = a.LayerByIndex(de.Layer)
            If l.visibile Then

                Dim Iter As Integer
                ' The pen and brush are built with palette entry 6 only as a starting value; both
                ' are recoloured just below.
                Pens = New Pen(GlobalColorTable.ColorTable(6))
                BrushFill = New SolidBrush(GlobalColorTable.ColorTable(6))


                ' Colore -1 means the colour comes from the layer. For POLILINEA, the fill alpha
                ' is Vertex(0).y rounded by Convert.ToInt16, and anything outside 0-255 becomes
                ' 255 (opaque). Example: Vertex(0).y = 127.6 gives alpha 128 over the layer's RGB.
                If de.Colore = -1 Then
                    Pens.Color = GlobalColorTable.ColorTable(l.colore)
                    If de.Tipo = TipoElemento.POLILINEA Then
                        Irgb = Convert.ToInt16(de.Vertex(0).y)
                        If Irgb < 0 Or Irgb > 255 Then Irgb = 255
                        BrushFill.Color = Color.FromArgb(Irgb, GlobalColorTable.ColorTable(l.colore).R, GlobalColorTable.ColorTable(l.colore).G, GlobalColorTable.ColorTable(l.colore).B)
                    Else
                        BrushFill.Color = GlobalColorTable.ColorTable(l.colore)
                    End If
                Else
                    ' This is the same rule, using the entity's own palette index instead of the
                    ' layer's.
                    Pens.Color = GlobalColorTable.ColorTable(de.Colore)
                    If de.Tipo = TipoElemento.POLILINEA Then
                        Irgb = Convert.ToInt16(de.Vertex(0).y)
                        If Irgb < 0 Or Irgb > 255 Then Irgb = 255
                        BrushFill.Color = Color.FromArgb(Irgb, GlobalColorTable.ColorTable(de.Colore).R, GlobalColorTable.ColorTable(de.Colore).G, GlobalColorTable.ColorTable(de.Colore).B)
                    Else
                        BrushFill.Color = GlobalColorTable.ColorTable(de.Colore)
                    End If
                End If

                ' SPEZZATA skips the lookup, so ndx stays 0 and that type is always drawn with a
                ' solid pen.
                If Not de.Tipo = TipoElemento.SPEZZATA Then
                    ndx = 0
                    ' TipoLin -1 inherits the layer's line type. The search matches on the Tipo
                    ' code and keeps the first hit. With no match, ndx stays 0, which behaves like
                    ' by-layer solid. For POLILINEA and QUOTA, TipoLin also selects a drawing mode
                    ' further down, but it is still used here as a line-type code.
                    If de.TipoLin = -1 Then
                        For Iter = 0 To CInt(ndxMax)
                            If b.LineTypeByIndex(Iter).Tipo = l.tipo_linea Then
                                ndx = CShort(Iter)
                                Exit For
                            End If
                        Next
                    Else
                        For Iter = 0 To CInt(ndxMax)
                            If b.LineTypeByIndex(Iter).Tipo = de.TipoLin Then
                                ndx = CShort(Iter)
                                Exit For
                            End If
                        Next
                    End If
                End If

                Pens.Width = 1
                ' Index 0 gives a solid pen whether it was actually found or just left at its
                ' default.
                If ndx = 0 Then       ' Se il tipo è "BYLAYER" 
                    Pens.DashStyle = System.Drawing.Drawing2D.DashStyle.Solid
                    Pens.EndCap = Drawing2D.LineCap.Flat
                    Pens.StartCap = Drawing2D.LineCap.Flat
                Else
                    With b.LineTypeByIndex(CInt(ndx))
                        If Not .MultiCaps Then
                            ' The dash lengths are the pattern scaled by the screen factor and the
                            ' layer's LineTypeScale. Example: pattern {4, 2}, FattScreen 1.5 and
                            ' scale 2 give {12, 6}. GDI+ reads DashPattern as multiples of the pen
                            ' width, so a wider pen set below stretches the dashes as well.
                            ReDim dLineWeight(.Pattern.GetUpperBound(0))
                            For Iter = 0 To .Pattern.GetUpperBound(0)
                                dLineWeight(Iter) = CSng(.Pattern(Iter) * var_global.FattScreen * l.LineTypeScale)
                            Next
                            ' If the pen refuses the computed pattern, the line falls back to
                            ' solid instead of abandoning the entity.
                            Try
                                Pens.DashStyle = Drawing2D.DashStyle.Custom
                                Pens.DashCap = Drawing2D.DashCap.Flat
                                Pens.DashPattern = dLineWeight
                                Pens.EndCap = Drawing2D.LineCap.Flat
                                Pens.StartCap = Drawing2D.LineCap.Flat

                            Catch ex As Exception
                                Pens.DashStyle = System.Drawing.Drawing2D.DashStyle.Solid
                                Pens.EndCap = Drawing2D.LineCap.Flat
                                Pens.StartCap = Drawing2D.LineCap.Flat
                            End Try
                        Else
                            ' MultiCaps line types are drawn as repeated motifs through
                            ' DisegnaMotivoLinea further down, so the pen itself stays solid.
                            Pens.DashStyle = System.Drawing.Drawing2D.DashStyle.Solid
                            Pens.EndCap = Drawing2D.LineCap.Flat
                            Pens.StartCap = Drawing2D.LineCap.Flat
                        End If
                    End With
                End If
                ' A weight of -1 on the entity means the layer's weight is used. Without
                ' SpessoriVideo, every line stays 1 pixel wide.
                If SpessoriVideo Then
                    If de.Spessore = -1 Then
                        Pens.Width = CSng(l.spessore)
                    Else
                        Pens.Width = de.Spessore
                    End If
                End If

                ' Any exception while drawing this entity is caught below and shown to the user,
                ' and execution continues to the disposal code.
                Try
                    Select Case de.Tipo

                        Case TipoElemento.LINEA, TipoElemento.LINEA_INFINITA
                            ' Vertex(1) and Vertex(2) are the end points, and both line kinds draw
                            ' only this stored segment.
                            If ndx = 0 OrElse Not b.LineTypeByIndex(ndx).MultiCaps Then
                                BufferGr.DrawLine(Pens, RealToScreenX3D(From3Dto2DX(de.Vertex(1).x - OrigVista3D.x, de.Vertex(1).y - OrigVista3D.y, de.Vertex(1).z - OrigVista3D.z)), RealToScreenY3D(From3Dto2DY(de.Vertex(1).x - OrigVista3D.x, de.Vertex(1).y - OrigVista3D.y, de.Vertex(1).z - OrigVista3D.z)), RealToScreenX3D(From3Dto2DX(de.Vertex(2).x - OrigVista3D.x, de.Vertex(2).y - OrigVista3D.y, de.Vertex(2).z - OrigVista3D.z)), RealToScreenY3D(From3Dto2DY(de.Vertex(2).x - OrigVista3D.x, de.Vertex(2).y - OrigVista3D.y, de.Vertex(2).z - OrigVista3D.z)))
                            Else
                                ' Coseno and Sen are the x and y deltas of the segment in
                                ' projected coordinates, before screen mapping. Azimut turns them
                                ' into Angolo, which is applied with Sin on x and Cos on y, so the
                                ' angle is measured from the y direction.
                                Coseno = From3Dto2DX(de.Vertex(2).x - OrigVista3D.x, de.Vertex(2).y - OrigVista3D.y, de.Vertex(2).z - OrigVista3D.z) - From3Dto2DX(de.Vertex(1).x - OrigVista3D.x, de.Vertex(1).y - OrigVista3D.y, de.Vertex(1).z - OrigVista3D.z)
                                Sen = From3Dto2DY(de.Vertex(2).x - OrigVista3D.x, de.Vertex(2).y - OrigVista3D.y, de.Vertex(2).z - OrigVista3D.z) - From3Dto2DY(de.Vertex(1).x - OrigVista3D.x, de.Vertex(1).y - OrigVista3D.y, de.Vertex(1).z - OrigVista3D.z)

                                ThCad.Azimut(Coseno, Sen, Angolo)
                                ' Motifs are placed every LineTypeScale along the segment,
                                ' starting at Vertex(1) and stopping one step before the end so
                                ' the last motif fits. Example: length 10 and scale 2 give
                                ' Distanza 8 and motifs at 0, 2, 4, 6 and 8. A segment shorter
                                ' than the scale gets no motif.
                                Distanza = Math.Sqrt(Coseno * Coseno + Sen * Sen) - l.LineTypeScale
                                For Appo = 0 To Distanza Step l.LineTypeScale
                                    ' ScreenPt holds projected coordinates, not screen pixels,
                                    ' when it is handed to DisegnaMotivoLinea together with the
                                    ' pen.
                                    ScreenPt.x = From3Dto2DX(de.Vertex(1).x - OrigVista3D.x, de.Vertex(1).y - OrigVista3D.y, de.Vertex(1).z - OrigVista3D.z) + Appo * Sin(Angolo)
                                    ScreenPt.y = From3Dto2DY(de.Vertex(1).x - OrigVista3D.x, de.Vertex(1).y - OrigVista3D.y, de.Vertex(1).z - OrigVista3D.z) + Appo * Cos(Angolo)
                                    DisegnaMotivoLinea(ScreenPt, ndx, l.LineTypeScale, Angolo, BufferGr, Pens)
                                Next Appo
                            End If

                            '' Una circonferenza
                        Case TipoElemento.CIRCONFERENZA
                            ' Curves are not drawn with motifs, so a MultiCaps type is forced back
                            ' to a plain solid pen here.
                            If ndx <> 0 AndAlso b.LineTypeByIndex(ndx).MultiCaps Then
                                Pens.DashStyle = System.Drawing.Drawing2D.DashStyle.Solid
                                Pens.EndCap = Drawing2D.LineCap.Flat
                                Pens.StartCap = Drawing2D.LineCap.Flat
                            End If
                            ' Vertex(1) is the centre and Vertex(2).x the radius. The angle step
                            ' multiplied by 400 equals 2π, so the 401 points go once round,
                            ' starting at centre + (0, r) and staying at the centre's z.
                            ' DrawPolygon closes the outline.
                            ReDim Punto(400)
                            For Iter = 0 To 400
                                Punto(Iter).X = RealToScreenX3D(From3Dto2DX(de.Vertex(1).x - OrigVista3D.x + de.Vertex(2).x * Sin(0.015707963267948967 * Iter), de.Vertex(1).y - OrigVista3D.y + de.Vertex(2).x * Cos(0.015707963267948967 * Iter), de.Vertex(1).z - OrigVista3D.z))
                                Punto(Iter).Y = RealToScreenY3D(From3Dto2DY(de.Vertex(1).x - OrigVista3D.x + de.Vertex(2).x * Sin(0.015707963267948967 * Iter), de.Vertex(1).y - OrigVista3D.y + de.Vertex(2).x * Cos(0.015707963267948967 * Iter), de.Vertex(1).z - OrigVista3D.z))
                            Next
                            BufferGr.DrawPolygon(Pens, Punto)

                            ' Un arco di circonferenza 
                        Case TipoElemento.ARCO
                            If ndx <> 0 AndAlso b.LineTypeByIndex(CInt(ndx)).MultiCaps Then
                                Pens.DashStyle = System.Drawing.Drawing2D.DashStyle.Solid
                                Pens.EndCap = Drawing2D.LineCap.Flat
                                Pens.StartCap = Drawing2D.LineCap.Flat
                            End If
                            ' Vertex(2).y is the start angle and Vertex(2).z the sweep, divided
                            ' into 400 equal steps. Adding π/2 inside Sin and Cos makes the x
                            ' offset r·cos θ and the y offset −r·sin θ. Example: start 0 and sweep
                            ' π give θ = π/2 at Iter 200, i.e. the point centre + (0, −r).
                            ' DrawLines leaves the arc open.
                            ReDim Punto(400)
                            For Iter = 0 To 400
                                Punto(Iter).X = RealToScreenX3D(From3Dto2DX(de.Vertex(1).x - OrigVista3D.x + de.Vertex(2).x * Sin(de.Vertex(2).y + (de.Vertex(2).z / 400 * Iter) + (PI / 2)), de.Vertex(1).y - OrigVista3D.y + de.Vertex(2).x * Cos(de.Vertex(2).y + (de.Vertex(2).z / 400 * Iter) + (PI / 2)), de.Vertex(1).z - OrigVista3D.z))
                                Punto(Iter).Y = RealToScreenY3D(From3Dto2DY(de.Vertex(1).x - OrigVista3D.x + de.Vertex(2).x * Sin(de.Vertex(2).y + (de.Vertex(2).z / 400 * Iter) + (PI / 2)), de.Vertex(1).y - OrigVista3D.y + de.Vertex(2).x * Cos(de.Vertex(2).y + (de.Vertex(2).z / 400 * Iter) + (PI / 2)), de.Vertex(1).z - OrigVista3D.z))
                            Next
                            BufferGr.DrawLines(Pens, Punto)

                        Case TipoElemento.PUNTO
                            ' A point is a 2×2 filled square at its projected position in
                            ' BrushFill's colour. The pen reset above does not affect it.
                            Pens.DashStyle = System.Drawing.Drawing2D.DashStyle.Solid
                            Pens.EndCap = Drawing2D.LineCap.Flat
                            Pens.StartCap = Drawing2D.LineCap.Flat
                            BufferGr.FillRectangle(BrushFill, RealToScreenX3D(From3Dto2DX(de.Vertex(1).x - OrigVista3D.x, de.Vertex(1).y - OrigVista3D.y, de.Vertex(1).z - OrigVista3D.z)), RealToScreenY3D(From3Dto2DY(de.Vertex(1).x - OrigVista3D.x, de.Vertex(1).y - OrigVista3D.y, de.Vertex(1).z - OrigVista3D.z)), 2, 2)

                        Case TipoElemento.POLILINEA
                            ''' Se il TipoLin della polilinea e' maggiore di 0 allora va fatto
                            ''' il controllo ogni 2 del Vertex per disegnare i Bulge
                            If de.TipoLin > 0 Then
                                Pens.DashStyle = System.Drawing.Drawing2D.DashStyle.Solid
                                Pens.EndCap = Drawing2D.LineCap.Flat
                                Pens.StartCap = Drawing2D.LineCap.Flat
                                ' Vertices after the first Num are read in pairs, (Num+1, Num+2),
                                ' (Num+3, Num+4) and so on. The number of vertices from Num+1 to
                                ' the upper bound must be even; otherwise Vertex(Iter + 1) runs
                                ' past the array and the catch below reports it.
                                n = de.Vertex.GetUpperBound(0)
                                ' The path is cleared so it holds only this entity's segments.
                                PathLineArr.Reset()
                                For Iter = de.Num + 1 To n Step 2
                                    PathLineArr.AddLine(RealToScreenX3D(From3Dto2DX(de.Vertex(Iter).x - OrigVista3D.x, de.Vertex(Iter).y - OrigVista3D.y, de.Vertex(Iter).z - OrigVista3D.z)), RealToScreenY3D(From3Dto2DY(de.Vertex(Iter).x - OrigVista3D.x, de.Vertex(Iter).y - OrigVista3D.y, de.Vertex(Iter).z - OrigVista3D.z)), RealToScreenX3D(From3Dto2DX(de.Vertex(Iter + 1).x - OrigVista3D.x, de.Vertex(Iter + 1).y - OrigVista3D.y, de.Vertex(Iter + 1).z - OrigVista3D.z)), RealToScreenY3D(From3Dto2DY(de.Vertex(Iter + 1).x - OrigVista3D.x, de.Vertex(Iter + 1).y - OrigVista3D.y, de.Vertex(Iter + 1).z - OrigVista3D.z)))
                                    ' Closing each two-point figure keeps every pair a separate
                                    ' piece, so consecutive pairs are not joined by connecting
                                    ' lines.
                                    PathLineArr.CloseFigure()
                                Next
                                BufferGr.DrawPath(Pens, PathLineArr)
                            Else

                                ''SE TIPOLIN E' 0 DEVO RIEMPIRE
                                ''SE TIPOLIN è -1 DEVO SFUMARE

                                If de.TipoLin = 0 Then
                                    ' This is a plain fill of the polygon Vertex(1)…Vertex(Num)
                                    ' with BrushFill, whose alpha came from Vertex(0).y.
                                    ReDim PointsArr(de.Num - 1)
                                    For Iter = 1 To de.Num
                                        PointsArr(Iter - 1).X = RealToScreenX3D(From3Dto2DX(de.Vertex(Iter).x - OrigVista3D.x, de.Vertex(Iter).y - OrigVista3D.y, de.Vertex(Iter).z - OrigVista3D.z))
                                        PointsArr(Iter - 1).Y = RealToScreenY3D(From3Dto2DY(de.Vertex(Iter).x - OrigVista3D.x, de.Vertex(Iter).y - OrigVista3D.y, de.Vertex(Iter).z - OrigVista3D.z))
                                    Next
                                    BufferGr.FillPolygon(BrushFill, PointsArr)
                                ElseIf de.TipoLin = -1 Then


                                    ' This is a radial shade. The centre colour is BrushFill's
                                    ' colour; the rim colour is the palette entry at Vertex(0).z,
                                    ' falling back to entry 7 when the value is outside 0-255.
                                    ReDim PointsArr(de.Num - 1)
                                    For Iter = 1 To de.Num
                                        PointsArr(Iter - 1).X = RealToScreenX3D(From3Dto2DX(de.Vertex(Iter).x - OrigVista3D.x, de.Vertex(Iter).y - OrigVista3D.y, de.Vertex(Iter).z - OrigVista3D.z))
                                        PointsArr(Iter - 1).Y = RealToScreenY3D(From3Dto2DY(de.Vertex(Iter).x - OrigVista3D.x, de.Vertex(Iter).y - OrigVista3D.y, de.Vertex(Iter).z - OrigVista3D.z))
                                    Next
                                    ' Failures while building or using the gradient brush are
                                    ' swallowed, so the polygon is simply left unfilled and no
                                    ' message appears.
                                    Try
                                        Dim BrushShade As New PathGradientBrush(PointsArr)
                                        Dim Colore() As Color
                                        Irgb = Convert.ToInt16(de.Vertex(0).z)
                                        If Irgb < 0 Or Irgb > 255 Then Irgb = 7
                                        ReDim Colore(0)
                                        Colore(0) = GlobalColorTable.ColorTable(Irgb)
                                        BrushShade.CenterColor = BrushFill.Color
                                        BrushShade.SurroundColors = Colore
                                        BufferGr.FillPolygon(BrushShade, PointsArr)
                                        BrushShade.Dispose()
                                    Catch ex As Exception
                                    End Try
                                ElseIf de.TipoLin = -2 Then


                                    ' This is a linear shade across the rectangle RettangoloPoli
                                    ' returns for the points. It runs from BrushFill's colour to
                                    ' the Vertex(0).z palette colour, again falling back to entry
                                    ' 7.
                                    ReDim PointsArr(de.Num - 1)
                                    For Iter = 1 To de.Num
                                        PointsArr(Iter - 1).X = RealToScreenX3D(From3Dto2DX(de.Vertex(Iter).x - OrigVista3D.x, de.Vertex(Iter).y - OrigVista3D.y, de.Vertex(Iter).z - OrigVista3D.z))
                                        PointsArr(Iter - 1).Y = RealToScreenY3D(From3Dto2DY(de.Vertex(Iter).x - OrigVista3D.x, de.Vertex(Iter).y - OrigVista3D.y, de.Vertex(Iter).z - OrigVista3D.z))
                                    Next
                                    Dim Colore As Color
                                    Irgb = Convert.ToInt16(de.Vertex(0).z)
                                    If Irgb < 0 Or Irgb > 255 Then Irgb = 7
                                    Colore = GlobalColorTable.ColorTable(Irgb)
                                    Try
                                        ' Vertex(0).x is the gradient angle in degrees, as
                                        ' LinearGradientBrush takes it. Passing False keeps the
                                        ' angle unaffected by the brush transform.
                                        Dim BrushShade As New LinearGradientBrush(RettangoloPoli(PointsArr), BrushFill.Color, Colore, Convert.ToSingle(de.Vertex(0).x), False)
                                        BufferGr.FillPolygon(BrushShade, PointsArr)
                                        BrushShade.Dispose()
                                    Catch ex As Exception
                                    End Try
                                End If
                            End If

                        Case TipoElemento.PLINEA, TipoElemento.COTA_ANGOLARE, TipoElemento.TRIANGLE, TipoElemento.ELLISSE
                            ' Vertex(1) to Vertex(Num) form an open chain, and DrawLines does not
                            ' join the last point back to the first.
                            ReDim PointsArr(de.Num - 1)
                            For Iter = 1 To de.Num
                                PointsArr(Iter - 1).X = RealToScreenX3D(From3Dto2DX(de.Vertex(Iter).x - OrigVista3D.x, de.Vertex(Iter).y - OrigVista3D.y, de.Vertex(Iter).z - OrigVista3D.z))
                                PointsArr(Iter - 1).Y = RealToScreenY3D(From3Dto2DY(de.Vertex(Iter).x - OrigVista3D.x, de.Vertex(Iter).y - OrigVista3D.y, de.Vertex(Iter).z - OrigVista3D.z))
                            Next
                            If ndx = 0 OrElse Not b.LineTypeByIndex(CInt(ndx)).MultiCaps Then
                                BufferGr.DrawLines(Pens, PointsArr)
                            Else
                                ' MultiCaps types draw motifs segment by segment, with the same
                                ' spacing rule as LINEA. Each segment restarts at its own first
                                ' vertex, so the spacing does not carry over across corners.
                                For Iter = 1 To de.Num - 1
                                    Coseno = From3Dto2DX(de.Vertex(Iter + 1).x, de.Vertex(Iter + 1).y, de.Vertex(Iter + 1).z) - From3Dto2DX(de.Vertex(Iter).x, de.Vertex(Iter).y, de.Vertex(Iter).z)
                                    Sen = From3Dto2DY(de.Vertex(Iter + 1).x, de.Vertex(Iter + 1).y, de.Vertex(Iter + 1).z) - From3Dto2DY(de.Vertex(Iter).x, de.Vertex(Iter).y, de.Vertex(Iter).z)

                                    ThCad.Azimut(Coseno, Sen, Angolo)
                                    Distanza = Math.Sqrt(Coseno * Coseno + Sen * Sen) - l.LineTypeScale
                                    For Appo = 0 To Distanza Step l.LineTypeScale
                                        ScreenPt.x = From3Dto2DX(de.Vertex(Iter).x - OrigVista3D.x, de.Vertex(Iter).y - OrigVista3D.y, de.Vertex(Iter).z - OrigVista3D.z) + Appo * Sin(Angolo)
                                        ScreenPt.y = From3Dto2DY(de.Vertex(Iter).x - OrigVista3D.x, de.Vertex(Iter).y - OrigVista3D.y, de.Vertex(Iter).z - OrigVista3D.z) + Appo * Cos(Angolo)
                                        DisegnaMotivoLinea(ScreenPt, ndx, l.LineTypeScale, Angolo, BufferGr, Pens)
                                    Next Appo
                                Next Iter
                            End If

                        Case TipoElemento.RETTANGOLO
                            ' Three stored corners are read, and the first is copied into the
                            ' fourth slot so DrawLines closes the outline.
                            ReDim PointsArr(3)
                            For Iter = 1 To 3
                                PointsArr(Iter - 1).X = RealToScreenX3D(From3Dto2DX(de.Vertex(Iter).x - OrigVista3D.x, de.Vertex(Iter).y - OrigVista3D.y, de.Vertex(Iter).z - OrigVista3D.z))
                                PointsArr(Iter - 1).Y = RealToScreenY3D(From3Dto2DY(de.Vertex(Iter).x - OrigVista3D.x, de.Vertex(Iter).y - OrigVista3D.y, de.Vertex(Iter).z - OrigVista3D.z))
                            Next
                            PointsArr(3) = PointsArr(0)
                            BufferGr.DrawLines(Pens, PointsArr)
                            ' The optional fill uses the pen colour at alpha 64, so anything
                            ' behind it shows through.
                            If TriangleFill Then
                                BrushObjFill.Dispose()
                                BrushObjFill = New SolidBrush(Color.FromArgb(64, Pens.Color))
                                BufferGr.FillPolygon(BrushObjFill, PointsArr)
                            End If

                            '' Una linea spezzata
                        Case TipoElemento.SPEZZATA
                            ' These are three separate segments, (1,2), (3,4) and (5,6), with
                            ' nothing drawn between them, so six vertices are needed.
                            For Iter = 1 To 5 Step 2
                                BufferGr.DrawLine(Pens, RealToScreenX3D(From3Dto2DX(de.Vertex(Iter).x - OrigVista3D.x, de.Vertex(Iter).y - OrigVista3D.y, de.Vertex(Iter).z - OrigVista3D.z)), RealToScreenY3D(From3Dto2DY(de.Vertex(Iter).x - OrigVista3D.x, de.Vertex(Iter).y - OrigVista3D.y, de.Vertex(Iter).z - OrigVista3D.z)), RealToScreenX3D(From3Dto2DX(de.Vertex(Iter + 1).x - OrigVista3D.x, de.Vertex(Iter + 1).y - OrigVista3D.y, de.Vertex(Iter + 1).z - OrigVista3D.z)), RealToScreenY3D(From3Dto2DY(de.Vertex(Iter + 1).x - OrigVista3D.x, de.Vertex(Iter + 1).y - OrigVista3D.y, de.Vertex(Iter + 1).z - OrigVista3D.z)))
                            Next

                        Case TipoElemento.QUOTA
                            ' Only the dash style is reset here; the caps keep whatever the
                            ' line-type setup gave them.
                            Pens.DashStyle = System.Drawing.Drawing2D.DashStyle.Solid

                            ' Any positive TipoLin first draws the chain through
                            ' Vertex(1)…Vertex(6). The value then selects the extra mark added
                            ' below.
                            If de.TipoLin > 0 Then
                                For Iter = 1 To 5
                                    BufferGr.DrawLine(Pens, RealToScreenX3D(From3Dto2DX(de.Vertex(Iter).x - OrigVista3D.x, de.Vertex(Iter).y - OrigVista3D.y, de.Vertex(Iter).z - OrigVista3D.z)), RealToScreenY3D(From3Dto2DY(de.Vertex(Iter).x - OrigVista3D.x, de.Vertex(Iter).y - OrigVista3D.y, de.Vertex(Iter).z - OrigVista3D.z)), RealToScreenX3D(From3Dto2DX(de.Vertex(Iter + 1).x - OrigVista3D.x, de.Vertex(Iter + 1).y - OrigVista3D.y, de.Vertex(Iter + 1).z - OrigVista3D.z)), RealToScreenY3D(From3Dto2DY(de.Vertex(Iter + 1).x - OrigVista3D.x, de.Vertex(Iter + 1).y - OrigVista3D.y, de.Vertex(Iter + 1).z - OrigVista3D.z)))
                                Next
                            End If

                            ' Mode 1 adds a straight line from Vertex(2) to Vertex(4).
                            If de.TipoLin = 1 Then

                                BufferGr.DrawLine(Pens, RealToScreenX3D(From3Dto2DX(de.Vertex(2).x - OrigVista3D.x, de.Vertex(2).y - OrigVista3D.y, de.Vertex(2).z - OrigVista3D.z)), RealToScreenY3D(From3Dto2DY(de.Vertex(2).x - OrigVista3D.x, de.Vertex(2).y - OrigVista3D.y, de.Vertex(2).z - OrigVista3D.z)), RealToScreenX3D(From3Dto2DX(de.Vertex(4).x - OrigVista3D.x, de.Vertex(4).y - OrigVista3D.y, de.Vertex(4).z - OrigVista3D.z)), RealToScreenY3D(From3Dto2DY(de.Vertex(4).x - OrigVista3D.x, de.Vertex(4).y - OrigVista3D.y, de.Vertex(4).z - OrigVista3D.z)))

                            ElseIf de.TipoLin = 2 Then
                                ' Mode 2 fills the triangle Vertex(2), Vertex(3), Vertex(4) in the
                                ' pen colour at full opacity, replacing the previous BrushObjFill.
                                BrushObjFill.Dispose()
                                BrushObjFill = New SolidBrush(Pens.Color)
                                ReDim PointsArr(2)
                                PointsArr(0).X = RealToScreenX3D(From3Dto2DX(de.Vertex(2).x - OrigVista3D.x, de.Vertex(2).y - OrigVista3D.y, de.Vertex(2).z - OrigVista3D.z))
                                PointsArr(0).Y = RealToScreenY3D(From3Dto2DY(de.Vertex(2).x - OrigVista3D.x, de.Vertex(2).y - OrigVista3D.y, de.Vertex(2).z - OrigVista3D.z))
                                PointsArr(1).X = RealToScreenX3D(From3Dto2DX(de.Vertex(3).x - OrigVista3D.x, de.Vertex(3).y - OrigVista3D.y, de.Vertex(3).z - OrigVista3D.z))
                                PointsArr(1).Y = RealToScreenY3D(From3Dto2DY(de.Vertex(3).x - OrigVista3D.x, de.Vertex(3).y - OrigVista3D.y, de.Vertex(3).z - OrigVista3D.z))
                                PointsArr(2).X = RealToScreenX3D(From3Dto2DX(de.Vertex(4).x - OrigVista3D.x, de.Vertex(4).y - OrigVista3D.y, de.Vertex(4).z - OrigVista3D.z))
                                PointsArr(2).Y = RealToScreenY3D(From3Dto2DY(de.Vertex(4).x - OrigVista3D.x, de.Vertex(4).y - OrigVista3D.y, de.Vertex(4).z - OrigVista3D.z))
                                BufferGr.FillPolygon(BrushObjFill, PointsArr)

                            ElseIf de.TipoLin = 3 Then
                                ' Modes 3 and 4 both draw a full circle of radius Vertex(0).y
                                ' around Vertex(2), with the same 400-step sweep as CIRCONFERENZA,
                                ' drawn as an open line.
                                ReDim Punto(400)
                                For Iter = 0 To 400
                                    Punto(Iter).X = RealToScreenX3D(From3Dto2DX(de.Vertex(2).x - OrigVista3D.x + de.Vertex(0).y * Sin(0.015707963267948967 * Iter), de.Vertex(2).y - OrigVista3D.y + de.Vertex(0).y * Cos(0.015707963267948967 * Iter), de.Vertex(2).z - OrigVista3D.z))
                                    Punto(Iter).Y = RealToScreenY3D(From3Dto2DY(de.Vertex(2).x - OrigVista3D.x + de.Vertex(0).y * Sin(0.015707963267948967 * Iter), de.Vertex(2).y - OrigVista3D.y + de.Vertex(0).y * Cos(0.015707963267948967 * Iter), de.Vertex(2).z - OrigVista3D.z))
                                Next
                                ' The circle is drawn only when the radius times FattScreen3D
                                ' exceeds 1. Example: radius 0.5 at factor 1.5 gives 0.75, so
                                ' nothing is drawn.
                                If de.Vertex(0).y * FattScreen3D > 1 Then BufferGr.DrawLines(Pens, Punto)

                            ElseIf de.TipoLin = 4 Then
                                ReDim Punto(400)
                                For Iter = 0 To 400
                                    Punto(Iter).X = RealToScreenX3D(From3Dto2DX(de.Vertex(2).x - OrigVista3D.x + de.Vertex(0).y * Sin(0.015707963267948967 * Iter), de.Vertex(2).y - OrigVista3D.y + de.Vertex(0).y * Cos(0.015707963267948967 * Iter), de.Vertex(2).z - OrigVista3D.z))
                                    Punto(Iter).Y = RealToScreenY3D(From3Dto2DY(de.Vertex(2).x - OrigVista3D.x + de.Vertex(0).y * Sin(0.015707963267948967 * Iter), de.Vertex(2).y - OrigVista3D.y + de.Vertex(0).y * Cos(0.015707963267948967 * Iter), de.Vertex(2).z - OrigVista3D.z))
                                Next
                                If de.Vertex(0).y * FattScreen3D > 1 Then BufferGr.DrawLines(Pens, Punto)

                            End If

                    End Select


                Catch ex As Exception
                    ' The message joins the exception text with MsgLoader text 2434 under title
                    ' 458. It appears once for every entity that fails.
                    MessageBox.Show(ex.Message & vbCrLf & MsgLoader.GetMsg(2434), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try

                ' Every GDI object made in this call is released here, including whatever brush
                ' BrushObjFill was replaced with.
                Pens.Dispose()
                BrushFill.Dispose()
                PathLineArr.Dispose()
                BrushObjFill.Dispose()
                BrushSfondo.Dispose()


            Else
                ' On a hidden layer nothing is drawn, and Pens and BrushFill were never created,
                ' so only the objects made at the top are disposed.
                PathLineArr.Dispose()
                BrushObjFill.Dispose()
                BrushSfondo.Dispose()
            End If
        End With

    End Sub

End Class

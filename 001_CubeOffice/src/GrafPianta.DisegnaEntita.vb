' Draws one plan entity, chosen by index from the active document's plan-entity list, onto a
' Graphics buffer that the caller supplies. It first works out the pen and brush colour, the line
' type and the pen width. Each of these comes from the entity, or from its layer when the entity
' value is -1. It then branches on the entity kind and issues GDI+ calls, mapping every world
' coordinate through RealToScreenX/RealToScreenY and multiplying world lengths by FattScreen to
' get pixels. Vertex(0) carries per-entity parameters such as spline tension, fill alpha, text
' size and label offset, and geometry starts at Vertex(1). Line types flagged MultiCaps are drawn
' by DisegnaLineeConMotivo, and text and dimension kinds rely on RettangoloTesto, StringaQuotatura
' and DisegnaTerminazioniQuotatura.
Imports System.Math

Imports CubeDoc.Types
Imports CubeDoc.Handles
Imports CubeDoc.CubeGeom

Imports CubeDoc.CubeMatrix

Imports System.Drawing.Drawing2D
Imports CubeDoc
Imports AppShared

Partial Public Class GrafPianta

    ''' <summary>
    ''' idxE selects the entity. SpessoriVideo decides whether the stored thickness replaces the
    ''' 1-pixel default. Sfondo is the colour behind boxed text and dimension labels. TriangleFill
    ''' adds a translucent fill to roof (Tetto) triangles.
    ''' </summary>
    Public Sub UpgradeBuffer2D(ByVal idxE As Integer, ByVal BufferGr As System.Drawing.Graphics, ByVal SpessoriVideo As Boolean, ByVal Sfondo As Color, ByVal TriangleFill As Boolean)

        Dim CbDoc As CubeDoc.CubeDocument = getActiveDocument()
        Dim CbLayers As CubeLayers = CbDoc.GetLayers
        Dim CbLineTable As CubeLineTable = CbDoc.GetLineTable()
        Dim CbEntDisPianta As CubeEntDisPianta = CbDoc.GetEntDisPianta()

        Dim Punti() As PointF = Nothing, PennaDisegno As System.Drawing.Pen = Nothing, ColorIndex As Integer = Nothing, IndexLnType As Short = Nothing, IndexFine As Short = Nothing, DashPattern() As Single = Nothing, Font As System.Drawing.Font = Nothing
        ' RettangoloTesto fills Corners, and only indices 1 to 4 are read back. Path is created
        ' once and reset before use, and it is disposed at the end whether or not anything was
        ' drawn.
        Dim BrushDisegno As System.Drawing.SolidBrush = Nothing, StringSize As SizeF = Nothing, Corners(4) As co2d, BrushSfondo As SolidBrush = New Solidbrush(Sfondo), Path As GraphicsPath = New Drawing2D.GraphicsPath()
        ' BrushTriangolo starts as white at alpha 64. Every case that fills a triangle disposes it
        ' and creates a new brush in the pen colour, so only the latest instance is alive when it
        ' is disposed at the end.
        Dim BrushTriangolo As System.Drawing.SolidBrush = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(64, System.Drawing.Color.White)), DimFont As Single = Nothing
        Dim ThpCad As New ThpCAD()

        Dim TipoLineaEnt As CubeDoc.Types.TipoLinea = Nothing

        ' This is the last valid index of the line-type table, used as the upper bound of the
        ' lookups below.
        IndexFine = CbLineTable.GetCount() - 1

        Dim Idx As Integer = 0
        Dim Az As Double = 0.0, DeltaX As Double = 0.0, DeltaY As Double = 0.0

        Dim EntCad As disegno = CbEntDisPianta.EntDisPiantaByIndex(idxE)
        Dim LayerEnt As Layer = CbLayers.LayerByIndex(EntCad.Layer)

        ' An entity on a hidden layer draws nothing. Only the shared Path and brushes are disposed
        ' at the bottom.
        If LayerEnt.visibile = True Then

            ' Colour-table entry 6 is a placeholder; both branches below overwrite the pen and
            ' brush colours.
            PennaDisegno = New Pen(GlobalColorTable.GlobalColorTable.ColorTable(6))
            BrushDisegno = New Solidbrush(GlobalColorTable.GlobalColorTable.ColorTable(6))

            ' A Colore of -1 means the colour is taken from the layer; any other value indexes the
            ' global colour table directly.
            If EntCad.Colore = -1 Then
                PennaDisegno.Color = GlobalColorTable.GlobalColorTable.ColorTable(LayerEnt.colore)

                If EntCad.Tipo = AppShared.TipoEntita.RetangoloRiempito Then
                    ' For filled rectangles, Vertex(0).y holds the fill alpha. CShort rounds it,
                    ' so 127.6 becomes 128, which gives a fill at about half opacity.
                    ColorIndex = CShort(EntCad.Vertex(0).y)

                    ' Any alpha outside 0–255 falls back to 255, which is fully opaque, so
                    ' Color.FromArgb never receives an out-of-range value.
                    If ColorIndex < 0 Or ColorIndex > 255 Then ColorIndex = 255

                    BrushDisegno.Color = System.Drawing.Color.FromArgb(ColorIndex, GlobalColorTable.GlobalColorTable.ColorTable(LayerEnt.colore).R, GlobalColorTable.GlobalColorTable.ColorTable(LayerEnt.colore).G, GlobalColorTable.GlobalColorTable.ColorTable(LayerEnt.colore).B)
                Else
                    BrushDisegno.Color = GlobalColorTable.GlobalColorTable.ColorTable(LayerEnt.colore)
                End If
            Else
                PennaDisegno.Color = GlobalColorTable.GlobalColorTable.ColorTable(EntCad.Colore)

                If EntCad.Tipo = AppShared.TipoEntita.RetangoloRiempito Then
                    ' This is the same alpha rule as the by-layer branch, applied to the entity's
                    ' own colour.
                    ColorIndex = CShort(EntCad.Vertex(0).y)

                    If ColorIndex < 0 Or ColorIndex > 255 Then ColorIndex = 255

                    BrushDisegno.Color = System.Drawing.Color.FromArgb(ColorIndex, GlobalColorTable.GlobalColorTable.ColorTable(EntCad.Colore).R, GlobalColorTable.GlobalColorTable.ColorTable(EntCad.Colore).G, GlobalColorTable.GlobalColorTable.ColorTable(EntCad.Colore).B)
                Else
                    BrushDisegno.Color = GlobalColorTable.GlobalColorTable.ColorTable(EntCad.Colore)
                End If
            End If

            ' Dimension blocks (Quotatura) skip the lookup. IndexLnType then keeps its initial 0,
            ' and they are always drawn with a solid pen.
            If EntCad.Tipo <> AppShared.TipoEntita.Quotatura Then
                IndexLnType = 0
                If EntCad.TipoLin = -1 Then
                    ' The first table entry whose Tipo matches wins. If nothing matches,
                    ' IndexLnType stays 0, and the entity is drawn as a continuous line.
                    For Idx = 0 To IndexFine
                        If CbLineTable.LineTypeByIndex(Idx).Tipo = LayerEnt.tipo_linea Then
                            IndexLnType = Idx
                            Exit For
                        End If
                    Next
                Else
                    For Idx = 0 To IndexFine
                        If CbLineTable.LineTypeByIndex(Idx).Tipo = EntCad.TipoLin Then
                            IndexLnType = Idx
                            Exit For
                        End If
                    Next
                End If
            End If

            ' GDI+ multiplies dash lengths by the pen width, so a wider pen set further down also
            ' stretches the dashes.
            PennaDisegno.Width = 1.0

            If IndexLnType = 0 Then
                PennaDisegno.DashStyle = DashStyle.Solid
                PennaDisegno.EndCap = LineCap.Flat
                PennaDisegno.StartCap = LineCap.Flat
            Else
                TipoLineaEnt = CbLineTable.LineTypeByIndex(IndexLnType)

                If Not TipoLineaEnt.MultiCaps Then
                    ' The dash array gets the same bounds as the stored pattern, so every element
                    ' is converted.
                    ReDim DashPattern(TipoLineaEnt.Pattern.GetUpperBound(0))

                    For Idx = 0 To TipoLineaEnt.Pattern.GetUpperBound(0)
                        ' Pattern units are converted to pixels. For example, a pattern {0.5,
                        ' 0.25} at FattScreen 20 and a layer scale of 1 gives {10, 5}.
                        DashPattern(Idx) = CSng(TipoLineaEnt.Pattern(Idx) * FattScreen * LayerEnt.LineTypeScale)
                    Next

                    ' If the pen rejects the computed pattern, for instance because an element is
                    ' zero, the catch falls back to a solid line instead of failing the whole
                    ' redraw.
                    Try
                        PennaDisegno.DashStyle = DashStyle.Custom
                        PennaDisegno.DashCap = DashCap.Flat
                        PennaDisegno.DashPattern = DashPattern
                        PennaDisegno.EndCap = LineCap.Flat
                        PennaDisegno.StartCap = LineCap.Flat
                    Catch ex As Exception
                        PennaDisegno.DashStyle = DashStyle.Solid
                        PennaDisegno.EndCap = LineCap.Flat
                        PennaDisegno.StartCap = LineCap.Flat
                    End Try
                Else
                    ' MultiCaps line types are not plain dash arrays. The pen stays solid, and the
                    ' open shapes below pass the motif to DisegnaLineeConMotivo.
                    PennaDisegno.DashStyle = DashStyle.Solid
                    PennaDisegno.EndCap = LineCap.Flat
                    PennaDisegno.StartCap = LineCap.Flat
                End If
            End If

            ' When SpessoriVideo is off, every entity keeps the 1-pixel width. When it is on, a
            ' Spessore of -1 takes the layer thickness.
            If SpessoriVideo = True Then
                If EntCad.Spessore = -1 Then
                    PennaDisegno.Width = CSng(LayerEnt.spessore)
                Else
                    PennaDisegno.Width = CSng(EntCad.Spessore)
                End If
            End If

            Select Case EntCad.Tipo

                Case AppShared.TipoEntita.Linea
                    ' A single segment runs from Vertex(1) to Vertex(2). Only MultiCaps types go
                    ' through the motif routine.
                    If IndexLnType = 0 OrElse CbLineTable.LineTypeByIndex(IndexLnType).MultiCaps = False Then
                        BufferGr.DrawLine(PennaDisegno, RealToScreenX(EntCad.Vertex(1).x), RealToScreenY(EntCad.Vertex(1).y),
                                                        RealToScreenX(EntCad.Vertex(2).x), RealToScreenY(EntCad.Vertex(2).y))
                    Else
                        Call DisegnaLineeConMotivo(BufferGr, EntCad, PennaDisegno, IndexLnType)
                    End If

                Case AppShared.TipoEntita.Cerchio
                    ' Circles, arcs, splines and roofs cannot carry a MultiCaps motif, so they are
                    ' drawn solid.
                    If IndexLnType <> 0 AndAlso CbLineTable.LineTypeByIndex(IndexLnType).MultiCaps Then
                        PennaDisegno.DashStyle = DashStyle.Solid
                        PennaDisegno.EndCap = LineCap.Flat
                        PennaDisegno.StartCap = LineCap.Flat
                    End If

                    ' Vertex(1) is the centre and Vertex(2).x is the radius. The bounding square
                    ' starts at world (x − r, y + r), the corner with the larger Y, and has side
                    ' 2r·FattScreen, so r = 2 at FattScreen 20 gives an 80-pixel square.
                    BufferGr.DrawEllipse(PennaDisegno, RealToScreenX(EntCad.Vertex(1).x - EntCad.Vertex(2).x), RealToScreenY(EntCad.Vertex(1).y + EntCad.Vertex(2).x),
                                                       CSng(EntCad.Vertex(2).x * 2.0 * FattScreen), CSng(EntCad.Vertex(2).x * 2.0 * FattScreen))

                Case AppShared.TipoEntita.Arco
                    If IndexLnType <> 0 AndAlso CbLineTable.LineTypeByIndex(IndexLnType).MultiCaps Then
                        PennaDisegno.DashStyle = DashStyle.Solid
                        PennaDisegno.EndCap = LineCap.Flat
                        PennaDisegno.StartCap = LineCap.Flat
                    End If

                    ' The arc uses the same bounding square as the circle. Vertex(2).y is the
                    ' start angle and Vertex(2).z the sweep, both in radians and converted to
                    ' degrees for GDI+; 1.5708 becomes 90°.
                    BufferGr.DrawArc(PennaDisegno, RealToScreenX(EntCad.Vertex(1).x - EntCad.Vertex(2).x), RealToScreenY(EntCad.Vertex(1).y + EntCad.Vertex(2).x),
                                                   CSng(EntCad.Vertex(2).x * 2.0 * FattScreen), CSng(EntCad.Vertex(2).x * 2.0 * FattScreen),
                                                   CSng(EntCad.Vertex(2).y * 180.0 / PI), CSng(EntCad.Vertex(2).z * 180.0 / PI))

                Case AppShared.TipoEntita.Punto
                    PennaDisegno.DashStyle = DashStyle.Solid
                    PennaDisegno.EndCap = LineCap.Flat
                    PennaDisegno.StartCap = LineCap.Flat

                    ' A point is a fixed 2×2 pixel square filled with the brush, so its size does
                    ' not change with zoom.
                    BufferGr.FillRectangle(BrushDisegno, RealToScreenX(EntCad.Vertex(1).x), RealToScreenY(EntCad.Vertex(1).y),
                                                         2.0F, 2.0F)

                Case AppShared.TipoEntita.Spline
                    If IndexLnType <> 0 AndAlso CbLineTable.LineTypeByIndex(IndexLnType).MultiCaps Then
                        PennaDisegno.DashStyle = DashStyle.Solid
                        PennaDisegno.EndCap = LineCap.Flat
                        PennaDisegno.StartCap = LineCap.Flat
                    End If

                    ' This is the usual conversion of Num world vertices (Vertex(1)…Vertex(Num))
                    ' into a zero-based screen array.
                    ReDim Punti(EntCad.Num - 1)
                    For Idx = 1 To EntCad.Num
                        Punti(Idx - 1).X = RealToScreenX(EntCad.Vertex(Idx).x)
                        Punti(Idx - 1).Y = RealToScreenY(EntCad.Vertex(Idx).y)
                    Next

                    If EntCad.Flag = 0 Then
                        ' Vertex(0).x is the curve tension passed straight to GDI+. A tension of 0
                        ' draws straight segments between the points.
                        BufferGr.DrawCurve(PennaDisegno, Punti, CSng(EntCad.Vertex(0).x))
                    Else
                        ' For a closed spline, the last of the Num points is dropped before
                        ' DrawClosedCurve, which joins the final point back to the first on its
                        ' own.
                        ReDim Preserve Punti(Punti.GetUpperBound(0) - 1)
                        BufferGr.DrawClosedCurve(PennaDisegno, Punti, CSng(EntCad.Vertex(0).x), FillMode.Alternate)
                    End If

                Case AppShared.TipoEntita.RetangoloRiempito
                    ' TipoLin selects the fill style: above 0 is hatch segments, 0 is a solid
                    ' colour, -1 is a radial gradient and -2 is a linear gradient.
                    If EntCad.TipoLin > 0 Then
                        ' Disegno rettangolo pieno con motivo di linea selezionata
                        PennaDisegno.DashStyle = DashStyle.Solid
                        PennaDisegno.EndCap = LineCap.Flat
                        PennaDisegno.StartCap = LineCap.Flat

                        Path.Reset()
                        ' Hatch segments are stored after the Num outline vertices, in start/end
                        ' pairs. The count after Num must be even or Vertex(Idx + 1) goes out
                        ' of range. CloseFigure keeps each segment separate, so the segments are
                        ' not chained.
                        For Idx = EntCad.Num + 1 To EntCad.Vertex.GetUpperBound(0) Step 2
                            Path.AddLine(RealToScreenX(EntCad.Vertex(Idx).x), RealToScreenY(EntCad.Vertex(Idx).y),
                                         RealToScreenX(EntCad.Vertex(Idx + 1).x), RealToScreenY(EntCad.Vertex(Idx + 1).y))
                            Path.CloseFigure()
                        Next

                        BufferGr.DrawPath(PennaDisegno, Path)
                    ElseIf EntCad.TipoLin = 0 Then
                        ' Disegno rettangolo pieno a tinta unita
                        ReDim Punti(EntCad.Num - 1)
                        ' The outline uses only the first Num vertices. Hatch segments stored
                        ' after them are ignored by the solid and gradient styles.
                        For Idx = 1 To EntCad.Num
                            Punti(Idx - 1).X = RealToScreenX(EntCad.Vertex(Idx).x)
                            Punti(Idx - 1).Y = RealToScreenY(EntCad.Vertex(Idx).y)
                        Next

                        ' BrushDisegno already carries the alpha read from Vertex(0).y, so
                        ' translucent fills need no extra step here.
                        BufferGr.FillPolygon(BrushDisegno, Punti)
                    ElseIf EntCad.TipoLin = -1 Then
                        ' Disegno rettangolo pieno sfumato colore radiale
                        ReDim Punti(EntCad.Num - 1)
                        For Idx = 1 To EntCad.Num
                            Punti(Idx - 1).X = RealToScreenX(EntCad.Vertex(Idx).x)
                            Punti(Idx - 1).Y = RealToScreenY(EntCad.Vertex(Idx).y)
                        Next

                        ' The radial brush follows the polygon outline. The entity colour sits at
                        ' the centre and fades to a second colour at the edges.
                        Dim PathGradienteRadial As PathGradientBrush = New PathGradientBrush(Punti)
                        ' Vertex(0).z indexes the second gradient colour. Values outside 0–255
                        ' fall back to entry 7.
                        Idx = CShort(EntCad.Vertex(0).z)

                        If Idx < 0 Or Idx > 255 Then Idx = 7

                        Dim GradCols(0) As Color
                        GradCols(0) = GlobalColorTable.GlobalColorTable.ColorTable(Idx)
                        PathGradienteRadial.CenterColor = BrushDisegno.Color
                        PathGradienteRadial.SurroundColors = GradCols

                        BufferGr.FillPolygon(PathGradienteRadial, Punti)
                        PathGradienteRadial.Dispose()
                    ElseIf EntCad.TipoLin = -2 Then
                        ReDim Punti(EntCad.Num - 1)
                        For Idx = 1 To EntCad.Num
                            Punti(Idx - 1).X = RealToScreenX(EntCad.Vertex(Idx).x)
                            Punti(Idx - 1).Y = RealToScreenY(EntCad.Vertex(Idx).y)
                        Next

                        Idx = CShort(EntCad.Vertex(0).z)

                        If Idx < 0 Or Idx > 255 Then Idx = 7

                        Dim GradCol As Color = GlobalColorTable.GlobalColorTable.ColorTable(Idx)
                        ' The linear gradient spans the rectangle RettangoloPoli returns for the
                        ' points. Vertex(0).x is the gradient angle in degrees, and False keeps
                        ' the angle unscaled by the rectangle's proportions.
                        Dim GradLine As LinearGradientBrush = New LinearGradientBrush(RettangoloPoli(Punti), BrushDisegno.Color, GradCol, CSng(EntCad.Vertex(0).x), False)
                        BufferGr.FillPolygon(GradLine, Punti)
                        ' Gradient brushes are created per call and disposed right after the fill.
                        GradLine.Dispose()
                    End If
                Case AppShared.TipoEntita.Polilinea
                    ' The polyline is drawn open: DrawLines does not join the last point back to
                    ' the first.
                    ReDim Punti(EntCad.Num - 1)
                    For Idx = 1 To EntCad.Num
                        Punti(Idx - 1).X = RealToScreenX(EntCad.Vertex(Idx).x)
                        Punti(Idx - 1).Y = RealToScreenY(EntCad.Vertex(Idx).y)
                    Next

                    If IndexLnType = 0 OrElse CbLineTable.LineTypeByIndex(IndexLnType).MultiCaps = False Then
                        BufferGr.DrawLines(PennaDisegno, Punti)
                    Else
                        Call DisegnaLineeConMotivo(BufferGr, EntCad, PennaDisegno, IndexLnType)
                    End If

                Case AppShared.TipoEntita.Tetto
                    If IndexLnType <> 0 AndAlso CbLineTable.LineTypeByIndex(IndexLnType).MultiCaps Then
                        PennaDisegno.DashStyle = DashStyle.Solid
                        PennaDisegno.EndCap = LineCap.Flat
                        PennaDisegno.StartCap = LineCap.Flat
                    End If

                    ' A roof entity is a triangle from Vertex(1) to Vertex(3). Punti(3) repeats
                    ' the first point so DrawLines closes the outline.
                    ReDim Punti(3)
                    For Idx = 1 To 3
                        Punti(Idx - 1).X = RealToScreenX(EntCad.Vertex(Idx).x)
                        Punti(Idx - 1).Y = RealToScreenY(EntCad.Vertex(Idx).y)
                    Next
                    Punti(3) = Punti(0)

                    BufferGr.DrawLines(PennaDisegno, Punti)

                    If TriangleFill Then
                        BrushTriangolo.Dispose()
                        ' The fill reuses the pen colour at alpha 64, so the outline stays visible
                        ' through it.
                        BrushTriangolo = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(64, PennaDisegno.Color))
                        BufferGr.FillPolygon(BrushTriangolo, Punti)
                    End If

                Case AppShared.TipoEntita.Testo
                    ' Vertex(2).x is the text height in world units. CharFact and FattScreen turn
                    ' it into a font size in pixels.
                    DimFont = CSng(EntCad.Vertex(2).x * CharFact * FattScreen)
                    Font = New Font(EntCad.StriNomi, DimFont)
                    ' ImpostaFont receives the font and the computed size after construction,
                    ' before the text is measured.
                    ImpostaFont(Font, EntCad, DimFont)

                    StringSize = BufferGr.MeasureString(EntCad.Stri, Font)
                    ' The measured size is stored back in world units (pixels ÷ FattScreen) before
                    ' EntCad is passed to RettangoloTesto. For example, 120 px at FattScreen 20
                    ' gives 6.
                    EntCad.Vertex(0).x = CDbl(StringSize.Width / FattScreen)
                    EntCad.Vertex(0).y = CDbl(StringSize.Height / FattScreen)

                    ' When Vertex(2).z is 1, a background box in Sfondo is painted first, so the
                    ' text draws over it instead of over the geometry beneath.
                    If EntCad.Vertex(2).z = 1.0 Then
                        'Sfondo = Rietro Polilinea
                        Call RettangoloTesto(EntCad, Corners)

                        ' There are four corners, and Punti(4) repeats the first so the polygon is
                        ' closed.
                        ReDim Punti(4)
                        For Idx = 1 To 4
                            Punti(Idx - 1).X = RealToScreenX(Corners(Idx).x)
                            Punti(Idx - 1).Y = RealToScreenY(Corners(Idx).y)
                        Next
                        Punti(4) = Punti(0)

                        BufferGr.FillPolygon(BrushSfondo, Punti)
                    End If

                    ' The anchor moves 1.2 text heights along the text direction (sin a, cos a),
                    ' where a is Vertex(2).y. At a = 0 the offset is (0, 1.2·h) in world units.
                    BufferGr.TranslateTransform(RealToScreenX(EntCad.Vertex(1).x + EntCad.Vertex(2).x * CharFact * 1.2 * Sin(EntCad.Vertex(2).y)),
                                                RealToScreenY(EntCad.Vertex(1).y + EntCad.Vertex(2).x * CharFact * 1.2 * Cos(EntCad.Vertex(2).y)))
                    ' The rotation is applied after the translation, so the text turns about the
                    ' shifted anchor; radians are converted to degrees for GDI+.
                    BufferGr.RotateTransform(CSng(EntCad.Vertex(2).y * 180 / System.Math.PI))
                    BufferGr.DrawString(EntCad.Stri, Font, BrushDisegno, 0.0, 0.0)
                    ' Resetting to identity keeps later drawing on BufferGr unrotated; it also
                    ' discards any transform the caller had set.
                    BufferGr.ResetTransform()
                    Font.Dispose()

                Case AppShared.TipoEntita.Quota
                    ' The dimension line runs from Vertex(1) to Vertex(2) and follows the same
                    ' MultiCaps rule as Linea.
                    If IndexLnType = 0 OrElse CbLineTable.LineTypeByIndex(IndexLnType).MultiCaps = False Then
                        BufferGr.DrawLine(PennaDisegno, RealToScreenX(EntCad.Vertex(1).x), RealToScreenY(EntCad.Vertex(1).y),
                                                        RealToScreenX(EntCad.Vertex(2).x), RealToScreenY(EntCad.Vertex(2).y))
                    Else
                        Call DisegnaLineeConMotivo(BufferGr, EntCad, PennaDisegno, IndexLnType)
                    End If

                    ' Vertex(0).z is the label height. It also sizes the arrowheads below.
                    DimFont = CSng(EntCad.Vertex(0).z * CharFact * FattScreen)

                    ' Labels are skipped when the pixel size is 0.8 or less, or 3000 or more. This
                    ' keeps zoomed-out labels from going unreadable and avoids invalid or huge
                    ' Font sizes; a non-positive size would make the Font constructor throw.
                    If (DimFont > 0.8) And (DimFont < 3000) Then
                        Font = New Font(EntCad.StriNomi, DimFont, FontStyle.Regular)

                        DeltaX = EntCad.Vertex(2).x - EntCad.Vertex(1).x
                        DeltaY = EntCad.Vertex(2).y - EntCad.Vertex(1).y
                        ' Az is computed from the segment deltas and is used as an angle in
                        ' radians with the (sin, cos) direction convention seen below.
                        ThpCad.Azimut(DeltaX, DeltaY, Az)

                        ' For Az in [0, π), the label sits at the end point plus the offset
                        ' (Vertex(0).x, Vertex(0).y). Otherwise it sits at the start point minus
                        ' the offset and the angle is turned by π, so the text does not read
                        ' upside down.
                        If (Az >= 0.0) And (Az < Math.PI) Then
                            BufferGr.TranslateTransform(RealToScreenX(EntCad.Vertex(2).x + EntCad.Vertex(0).x),
                                                        RealToScreenY(EntCad.Vertex(2).y + EntCad.Vertex(0).y))
                        Else
                            Az = Az - PI

                            BufferGr.TranslateTransform(RealToScreenX(EntCad.Vertex(1).x - EntCad.Vertex(0).x),
                                                        RealToScreenY(EntCad.Vertex(1).y - EntCad.Vertex(0).y))
                        End If

                        ' Az passes through AzimutToDirez before it becomes the GDI+ rotation in
                        ' degrees.
                        ThpCad.AzimutToDirez(Az)
                        BufferGr.RotateTransform(CSng(Az * 180 / PI))
                        BufferGr.DrawString(EntCad.Stri, Font, BrushDisegno, 0.0, 0.0)

                        BufferGr.ResetTransform()
                        Font.Dispose()
                    End If

                    ' Az is recomputed because the label branch may have shifted it by π or
                    ' skipped it entirely, and the arrowheads need the raw segment direction.
                    DeltaX = EntCad.Vertex(2).x - EntCad.Vertex(1).x
                    DeltaY = EntCad.Vertex(2).y - EntCad.Vertex(1).y
                    ThpCad.Azimut(DeltaX, DeltaY, Az)

                    BrushTriangolo.Dispose()
                    BrushTriangolo = New System.Drawing.SolidBrush(PennaDisegno.Color)

                    ReDim Punti(3)
                    ' Arrowhead at the start: with s = 1.5·Vertex(0).z·CharFact, P0 = Vertex(1) +
                    ' s·u(Az), and the other corners are P0 + s·u(Az+60°) and P0 + s·u(Az+120°).
                    ' For Az = 0 and s = 1 the offsets are (0,1), (0.866,1.5) and (0.866,0.5), an
                    ' equilateral triangle beside the line.
                    Punti(0).X = RealToScreenX(EntCad.Vertex(1).x + EntCad.Vertex(0).z * CharFact * 1.5 * Sin(Az))
                    Punti(0).Y = RealToScreenY(EntCad.Vertex(1).y + EntCad.Vertex(0).z * CharFact * 1.5 * Cos(Az))
                    Punti(1).X = RealToScreenX(EntCad.Vertex(1).x + EntCad.Vertex(0).z * CharFact * 1.5 * Sin(Az) + EntCad.Vertex(0).z * CharFact * 1.5 * Sin(Az + (PI / 3)))
                    Punti(1).Y = RealToScreenY(EntCad.Vertex(1).y + EntCad.Vertex(0).z * CharFact * 1.5 * Cos(Az) + EntCad.Vertex(0).z * CharFact * 1.5 * Cos(Az + (PI / 3)))
                    Punti(2).X = RealToScreenX(EntCad.Vertex(1).x + EntCad.Vertex(0).z * CharFact * 1.5 * Sin(Az) + EntCad.Vertex(0).z * CharFact * 1.5 * Sin(Az + (PI * 2 / 3)))
                    Punti(2).Y = RealToScreenY(EntCad.Vertex(1).y + EntCad.Vertex(0).z * CharFact * 1.5 * Cos(Az) + EntCad.Vertex(0).z * CharFact * 1.5 * Cos(Az + (PI * 2 / 3)))
                    Punti(3) = Punti(0)

                    BufferGr.FillPolygon(BrushTriangolo, Punti)

                    ' The end arrowhead uses the reverse direction, wrapped back below 2π.
                    Az = Az + PI
                    If Az > (PI * 2) Then Az = Az - (PI * 2)

                    ' At the end point the angle offsets are −120° and −60°. This mirrors the
                    ' start triangle, so both arrowheads sit on the same side of the line; for Az
                    ' = π and s = 1 the offsets are (0,−1), (0.866,−0.5) and (0.866,−1.5).
                    Punti(0).X = RealToScreenX(EntCad.Vertex(2).x + EntCad.Vertex(0).z * CharFact * 1.5 * Sin(Az))
                    Punti(0).Y = RealToScreenY(EntCad.Vertex(2).y + EntCad.Vertex(0).z * CharFact * 1.5 * Cos(Az))
                    Punti(1).X = RealToScreenX(EntCad.Vertex(2).x + EntCad.Vertex(0).z * CharFact * 1.5 * Sin(Az) + EntCad.Vertex(0).z * CharFact * 1.5 * Sin(Az - (PI * 2 / 3)))
                    Punti(1).Y = RealToScreenY(EntCad.Vertex(2).y + EntCad.Vertex(0).z * CharFact * 1.5 * Cos(Az) + EntCad.Vertex(0).z * CharFact * 1.5 * Cos(Az - (PI * 2 / 3)))
                    Punti(2).X = RealToScreenX(EntCad.Vertex(2).x + EntCad.Vertex(0).z * CharFact * 1.5 * Sin(Az) + EntCad.Vertex(0).z * CharFact * 1.5 * Sin(Az - (PI / 3)))
                    Punti(2).Y = RealToScreenY(EntCad.Vertex(2).y + EntCad.Vertex(0).z * CharFact * 1.5 * Cos(Az) + EntCad.Vertex(0).z * CharFact * 1.5 * Cos(Az - (PI / 3)))
                    Punti(3) = Punti(0)

                    BufferGr.FillPolygon(BrushTriangolo, Punti)

                Case AppShared.TipoEntita.Quotatura
                    ' A dimension block has three segments: Vertex(1)–(2), Vertex(3)–(4) and
                    ' Vertex(5)–(6).
                    For Idx = 1 To 5 Step 2
                        BufferGr.DrawLine(PennaDisegno, RealToScreenX(EntCad.Vertex(Idx).x), RealToScreenY(EntCad.Vertex(Idx).y),
                                                        RealToScreenX(EntCad.Vertex(Idx + 1).x), RealToScreenY(EntCad.Vertex(Idx + 1).y))
                    Next

                    Call DisegnaTerminazioniQuotatura(EntCad, BrushDisegno, PennaDisegno, BufferGr)

                    ' Vertex(10).x is the label height for dimension blocks, and StringaQuotatura
                    ' supplies the text itself.
                    DimFont = CSng(EntCad.Vertex(10).x * CharFact * FattScreen)
                    Font = New Font(EntCad.StriNomi, DimFont, FontStyle.Regular)

                    StringSize = BufferGr.MeasureString(StringaQuotatura(EntCad), Font)
                    ' The measured label size is written to Vertex(12) in world units, where
                    ' RettangoloTesto can use it for the background box.
                    EntCad.Vertex(12).x = CDbl(StringSize.Width / FattScreen)
                    EntCad.Vertex(12).y = CDbl(StringSize.Height / FattScreen)

                    ' Vertex(11).y = 1 turns the background box on, and Vertex(11).x is the label
                    ' rotation in radians.
                    If EntCad.Vertex(11).y = 1.0 Then
                        'Sfondo = Rietro Polilinea
                        Call RettangoloTesto(EntCad, Corners)

                        ReDim Punti(4)
                        For Idx = 1 To 4
                            Punti(Idx - 1).X = RealToScreenX(Corners(Idx).x)
                            Punti(Idx - 1).Y = RealToScreenY(Corners(Idx).y)
                        Next
                        Punti(4) = Punti(0)

                        BufferGr.FillPolygon(BrushSfondo, Punti)
                    End If

                    ' The label is anchored at Vertex(9), with no extra offset.
                    BufferGr.TranslateTransform(RealToScreenX(EntCad.Vertex(9).x), RealToScreenY(EntCad.Vertex(9).y))
                    BufferGr.RotateTransform(CSng(EntCad.Vertex(11).x * 180 / PI))
                    BufferGr.DrawString(StringaQuotatura(EntCad), Font, BrushDisegno, 0.0, 0.0)

                    BufferGr.ResetTransform()
                    Font.Dispose()

                ' The open polyline is drawn like Polilinea, with a label and an arrowhead at each
                ' end. At least two vertices are needed, because the code reads the first and last
                ' segments.
                Case AppShared.TipoEntita.Poligono
                    ReDim Punti(EntCad.Num - 1)
                    For Idx = 1 To EntCad.Num
                        Punti(Idx - 1).X = RealToScreenX(EntCad.Vertex(Idx).x)
                        Punti(Idx - 1).Y = RealToScreenY(EntCad.Vertex(Idx).y)
                    Next

                    If IndexLnType = 0 OrElse CbLineTable.LineTypeByIndex(IndexLnType).MultiCaps = False Then
                        BufferGr.DrawLines(PennaDisegno, Punti)
                    Else
                        Call DisegnaLineeConMotivo(BufferGr, EntCad, PennaDisegno, IndexLnType)
                    End If

                    DimFont = CSng(EntCad.Vertex(0).z * CharFact * FattScreen)

                    If (DimFont > 0.8) And (DimFont < 3000) Then
                        Font = New Font(EntCad.StriNomi, DimFont, FontStyle.Regular)

                        ' The label follows the last segment when its Az is in [0, π) and anchors
                        ' after the last vertex.
                        DeltaX = EntCad.Vertex(EntCad.Num).x - EntCad.Vertex(EntCad.Num - 1).x
                        DeltaY = EntCad.Vertex(EntCad.Num).y - EntCad.Vertex(EntCad.Num - 1).y
                        ThpCad.Azimut(DeltaX, DeltaY, Az)

                        If (Az >= 0.0) And (Az < Math.PI) Then
                            BufferGr.TranslateTransform(RealToScreenX(EntCad.Vertex(EntCad.Num).x + EntCad.Vertex(0).x),
                                                        RealToScreenY(EntCad.Vertex(EntCad.Num).y + EntCad.Vertex(0).y))
                        Else
                            ' Otherwise the first segment is used, turned by π and anchored before
                            ' Vertex(1), so the label stays upright.
                            DeltaX = EntCad.Vertex(2).x - EntCad.Vertex(1).x
                            DeltaY = EntCad.Vertex(2).y - EntCad.Vertex(1).y
                            ThpCad.Azimut(DeltaX, DeltaY, Az)
                            Az = Az - PI

                            BufferGr.TranslateTransform(RealToScreenX(EntCad.Vertex(1).x - EntCad.Vertex(0).x),
                                                        RealToScreenY(EntCad.Vertex(1).y - EntCad.Vertex(0).y))
                        End If

                        ThpCad.AzimutToDirez(Az)
                        BufferGr.RotateTransform(CSng(Az * 180 / PI))
                        BufferGr.DrawString(EntCad.Stri, Font, BrushDisegno, 0.0, 0.0)

                        BufferGr.ResetTransform()
                        Font.Dispose()
                    End If

                    ' The start arrowhead follows the first segment, Vertex(1) to Vertex(2), with
                    ' the same geometry as in Quota.
                    DeltaX = EntCad.Vertex(2).x - EntCad.Vertex(1).x
                    DeltaY = EntCad.Vertex(2).y - EntCad.Vertex(1).y
                    ThpCad.Azimut(DeltaX, DeltaY, Az)

                    BrushTriangolo.Dispose()
                    BrushTriangolo = New Solidbrush(PennaDisegno.Color)

                    ReDim Punti(3)
                    Punti(0).X = RealToScreenX(EntCad.Vertex(1).x + EntCad.Vertex(0).z * CharFact * 1.5 * Sin(Az))
                    Punti(0).Y = RealToScreenY(EntCad.Vertex(1).y + EntCad.Vertex(0).z * CharFact * 1.5 * Cos(Az))
                    Punti(1).X = RealToScreenX(EntCad.Vertex(1).x + EntCad.Vertex(0).z * CharFact * 1.5 * Sin(Az) + EntCad.Vertex(0).z * CharFact * 1.5 * Sin(Az + (PI / 3)))
                    Punti(1).Y = RealToScreenY(EntCad.Vertex(1).y + EntCad.Vertex(0).z * CharFact * 1.5 * Cos(Az) + EntCad.Vertex(0).z * CharFact * 1.5 * Cos(Az + (PI / 3)))
                    Punti(2).X = RealToScreenX(EntCad.Vertex(1).x + EntCad.Vertex(0).z * CharFact * 1.5 * Sin(Az) + EntCad.Vertex(0).z * CharFact * 1.5 * Sin(Az + (PI * 2 / 3)))
                    Punti(2).Y = RealToScreenY(EntCad.Vertex(1).y + EntCad.Vertex(0).z * CharFact * 1.5 * Cos(Az) + EntCad.Vertex(0).z * CharFact * 1.5 * Cos(Az + (PI * 2 / 3)))
                    Punti(3) = Punti(0)

                    BufferGr.FillPolygon(BrushTriangolo, Punti)

                    ' The end arrowhead follows the last segment, Vertex(Num−1) to Vertex(Num),
                    ' reversed with mirrored angles as in Quota.
                    DeltaX = EntCad.Vertex(EntCad.Num).x - EntCad.Vertex(EntCad.Num - 1).x
                    DeltaY = EntCad.Vertex(EntCad.Num).y - EntCad.Vertex(EntCad.Num - 1).y
                    ThpCad.Azimut(DeltaX, DeltaY, Az)

                    Az = Az + PI
                    If Az > (PI * 2) Then Az = Az - (PI * 2)

                    Punti(0).X = RealToScreenX(EntCad.Vertex(EntCad.Num).x + EntCad.Vertex(0).z * CharFact * 1.5 * Sin(Az))
                    Punti(0).Y = RealToScreenY(EntCad.Vertex(EntCad.Num).y + EntCad.Vertex(0).z * CharFact * 1.5 * Cos(Az))
                    Punti(1).X = RealToScreenX(EntCad.Vertex(EntCad.Num).x + EntCad.Vertex(0).z * CharFact * 1.5 * Sin(Az) + EntCad.Vertex(0).z * CharFact * 1.5 * Sin(Az - (PI * 2 / 3)))
                    Punti(1).Y = RealToScreenY(EntCad.Vertex(EntCad.Num).y + EntCad.Vertex(0).z * CharFact * 1.5 * Cos(Az) + EntCad.Vertex(0).z * CharFact * 1.5 * Cos(Az - (PI * 2 / 3)))
                    Punti(2).X = RealToScreenX(EntCad.Vertex(EntCad.Num).x + EntCad.Vertex(0).z * CharFact * 1.5 * Sin(Az) + EntCad.Vertex(0).z * CharFact * 1.5 * Sin(Az - (PI / 3)))
                    Punti(2).Y = RealToScreenY(EntCad.Vertex(EntCad.Num).y + EntCad.Vertex(0).z * CharFact * 1.5 * Cos(Az) + EntCad.Vertex(0).z * CharFact * 1.5 * Cos(Az - (PI / 3)))
                    Punti(3) = Punti(0)

                    BufferGr.FillPolygon(BrushTriangolo, Punti)

                Case AppShared.TipoEntita.Simbolo
                    PennaDisegno.DashStyle = DashStyle.Solid

                    ' Any TipoLin above 0 draws the five-segment outline Vertex(1)…Vertex(6).
                    ' Values 1 to 4 each add their own mark on top.
                    If EntCad.TipoLin > 0 Then
                        For Idx = 1 To 5
                            BufferGr.DrawLine(PennaDisegno, RealToScreenX(EntCad.Vertex(Idx).x), RealToScreenY(EntCad.Vertex(Idx).y),
                                                            RealToScreenX(EntCad.Vertex(Idx + 1).x), RealToScreenY(EntCad.Vertex(Idx + 1).y))
                        Next
                    End If

                    If EntCad.TipoLin = 1 Then
                        ' Style 1 adds a diagonal from Vertex(2) to Vertex(4).
                        BufferGr.DrawLine(PennaDisegno, RealToScreenX(EntCad.Vertex(2).x), RealToScreenY(EntCad.Vertex(2).y),
                                                        RealToScreenX(EntCad.Vertex(4).x), RealToScreenY(EntCad.Vertex(4).y))
                    ElseIf EntCad.TipoLin = 2 Then
                        BrushTriangolo.Dispose()
                        BrushTriangolo = New Solidbrush(PennaDisegno.Color)

                        ' Style 2 fills the triangle Vertex(2)–Vertex(3)–Vertex(4).
                        ReDim Punti(2)
                        Punti(0).X = RealToScreenX(EntCad.Vertex(2).x)
                        Punti(0).Y = RealToScreenY(EntCad.Vertex(2).y)
                        Punti(1).X = RealToScreenX(EntCad.Vertex(3).x)
                        Punti(1).Y = RealToScreenY(EntCad.Vertex(3).y)
                        Punti(2).X = RealToScreenX(EntCad.Vertex(4).x)
                        Punti(2).Y = RealToScreenY(EntCad.Vertex(4).y)
                        BufferGr.FillPolygon(BrushTriangolo, Punti)
                    ElseIf EntCad.TipoLin = 3 Then
                        ' Style 3 draws a circle centred on Vertex(2) with diameter
                        ' 1.5·Vertex(0).y, so the corner offset is 0.75·Vertex(0).y.
                        BufferGr.DrawEllipse(PennaDisegno, RealToScreenX(EntCad.Vertex(2).x - (EntCad.Vertex(0).y * 0.75)),
                                                           RealToScreenY(EntCad.Vertex(2).y + (EntCad.Vertex(0).y * 0.75)),
                                                           CSng(EntCad.Vertex(0).y * 1.5 * FattScreen),
                                                           CSng(EntCad.Vertex(0).y * 1.5 * FattScreen))
                    ElseIf EntCad.TipoLin = 4 Then
                        BufferGr.DrawEllipse(PennaDisegno, RealToScreenX(EntCad.Vertex(2).x - (EntCad.Vertex(0).y * 0.75)),
                                                           RealToScreenY(EntCad.Vertex(2).y + (EntCad.Vertex(0).y * 0.75)),
                                                           CSng(EntCad.Vertex(0).y * 1.5 * FattScreen),
                                                           CSng(EntCad.Vertex(0).y * 1.5 * FattScreen))

                        BrushTriangolo.Dispose()
                        BrushTriangolo = New Solidbrush(PennaDisegno.Color)

                        ' Style 4 adds two filled quarters to the same circle, one at 0–90° and
                        ' one at 180–270°. GDI+ angles run clockwise from the screen +X axis, so
                        ' the filled quarters are opposite each other.
                        BufferGr.FillPie(BrushTriangolo, RealToScreenX(EntCad.Vertex(2).x - (EntCad.Vertex(0).y * 0.75)),
                                                         RealToScreenY(EntCad.Vertex(2).y + (EntCad.Vertex(0).y * 0.75)),
                                                         CSng(EntCad.Vertex(0).y * 1.5 * FattScreen),
                                                         CSng(EntCad.Vertex(0).y * 1.5 * FattScreen), 0.0F, 90.0F)
                        BufferGr.FillPie(BrushTriangolo, RealToScreenX(EntCad.Vertex(2).x - (EntCad.Vertex(0).y * 0.75)),
                                                         RealToScreenY(EntCad.Vertex(2).y + (EntCad.Vertex(0).y * 0.75)),
                                                         CSng(EntCad.Vertex(0).y * 1.5 * FattScreen),
                                                         CSng(EntCad.Vertex(0).y * 1.5 * FattScreen), 180.0F, 90.0F)
                    End If

                    ' The symbol label uses Vertex(0).x as its height, with the same 0.8–3000
                    ' pixel bounds, and is drawn unrotated at Vertex(7).
                    DimFont = CSng(EntCad.Vertex(0).x * CharFact * FattScreen)

                    If (DimFont > 0.8) And (DimFont < 3000) Then
                        Font = New Font(EntCad.StriNomi, DimFont, FontStyle.Regular)
                        BufferGr.DrawString(EntCad.Stri, Font, BrushDisegno, RealToScreenX(EntCad.Vertex(7).x), RealToScreenY(EntCad.Vertex(7).y))
                        Font.Dispose()
                    End If

                Case AppShared.TipoEntita.Freccia
                    ' An arrow is an open polyline with a label and a single arrowhead at
                    ' Vertex(1).
                    ReDim Punti(EntCad.Num - 1)
                    For Idx = 1 To EntCad.Num
                        Punti(Idx - 1).X = RealToScreenX(EntCad.Vertex(Idx).x)
                        Punti(Idx - 1).Y = RealToScreenY(EntCad.Vertex(Idx).y)
                    Next

                    If IndexLnType = 0 OrElse CbLineTable.LineTypeByIndex(IndexLnType).MultiCaps = False Then
                        BufferGr.DrawLines(PennaDisegno, Punti)
                    Else
                        Call DisegnaLineeConMotivo(BufferGr, EntCad, PennaDisegno, IndexLnType)
                    End If

                    DimFont = CSng(EntCad.Vertex(0).z * CharFact * FattScreen)

                    If (DimFont > 0.8) And (DimFont < 3000) Then
                        Font = New Font(EntCad.StriNomi, DimFont, FontStyle.Regular)

                        DeltaX = EntCad.Vertex(2).x - EntCad.Vertex(1).x
                        DeltaY = EntCad.Vertex(2).y - EntCad.Vertex(1).y
                        ThpCad.Azimut(DeltaX, DeltaY, Az)

                        ' The label anchors at Vertex(1) plus the offset (Vertex(0).x,
                        ' Vertex(0).y) and is rotated along the first segment without the
                        ' upside-down flip.
                        BufferGr.TranslateTransform(RealToScreenX(EntCad.Vertex(1).x + EntCad.Vertex(0).x),
                                                    RealToScreenY(EntCad.Vertex(1).y + EntCad.Vertex(0).y))

                        ThpCad.AzimutToDirez(Az)
                        BufferGr.RotateTransform(CSng(Az * 180 / PI))
                        BufferGr.DrawString(EntCad.Stri, Font, BrushDisegno, 0.0, 0.0)

                        BufferGr.ResetTransform()
                        Font.Dispose()
                    End If

                    DeltaX = EntCad.Vertex(2).x - EntCad.Vertex(1).x
                    DeltaY = EntCad.Vertex(2).y - EntCad.Vertex(1).y
                    ThpCad.Azimut(DeltaX, DeltaY, Az)

                    BrushTriangolo.Dispose()
                    BrushTriangolo = New System.Drawing.SolidBrush(PennaDisegno.Color)

                    ReDim Punti(3)
                    ' With s = Vertex(0).z·CharFact, the base corners lie 0.75·s to either side of
                    ' Vertex(1) and the tip lies 1.5·s ahead along the first segment. For Az = 0
                    ' and s = 1 the offsets are (−0.75,0), (0,1.5) and (0.75,0).
                    Punti(0).X = RealToScreenX(EntCad.Vertex(1).x + EntCad.Vertex(0).z * CharFact * 0.75 * Sin(Az - (PI / 2)))
                    Punti(0).Y = RealToScreenY(EntCad.Vertex(1).y + EntCad.Vertex(0).z * CharFact * 0.75 * Cos(Az - (PI / 2)))
                    Punti(1).X = RealToScreenX(EntCad.Vertex(1).x + EntCad.Vertex(0).z * CharFact * 1.5 * Sin(Az))
                    Punti(1).Y = RealToScreenY(EntCad.Vertex(1).y + EntCad.Vertex(0).z * CharFact * 1.5 * Cos(Az))
                    Punti(2).X = RealToScreenX(EntCad.Vertex(1).x + EntCad.Vertex(0).z * CharFact * 0.75 * Sin(Az + (PI / 2)))
                    Punti(2).Y = RealToScreenY(EntCad.Vertex(1).y + EntCad.Vertex(0).z * CharFact * 0.75 * Cos(Az + (PI / 2)))
                    Punti(3) = Punti(0)

                    BufferGr.FillPolygon(BrushTriangolo, Punti)

            End Select

            ' The pen and brush exist only for visible layers, so they are disposed inside the
            ' visibility branch.
            PennaDisegno.Dispose()
            BrushDisegno.Dispose()
        End If
        ' These three objects are created for every call, whether or not the layer is visible, so
        ' they are disposed on both paths.
        Path.Dispose()
        BrushTriangolo.Dispose()
        BrushSfondo.Dispose()
    End Sub

End Class

' Paints the plan view of the active document into the off-screen Graphics passed in, then copies
' the buffer bitmap onto the PicView picture box. Layers are stacked in a fixed order, so later
' ones cover earlier ones: the raster backdrop, elevation grids, map polygons, drawing entities,
' topographic points, contours and a final translucent rectangle. One Pen and one SolidBrush are
' reused for every entity. The last colour and line type are cached so MakePenBrush runs only when
' they change. RealToScreenX, RealToScreenY and FattScreenVP must already describe the current
' viewport, because every coordinate and size passes through them.
Imports CubeDoc
Imports AppShared.GlobalColorTable

Partial Class frm_vistapanor
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' entGrafiche supplies the entities to draw, 1-based. Fast only affects the elevation grids:
    ''' it skips samples on large grids so redraws stay quick.
    ''' </summary>
    Private Sub DisegnaGraficaPianta(ByVal entGrafiche As CubeDoc.CubeEntDisPianta, ByVal BufferGraphic As Graphics, ByVal Fast As Boolean)

        Dim Layers As CubeDoc.CubeLayers
        Dim UnPuntoTopo As CubeDoc.CubePuntiTopo
        Dim UnContorno As CubeDoc.CubeContorni

        Dim LineTable As CubeDoc.CubeLineTable
        Dim I, J, Y As Integer
        Dim Vertici() As PointF

        Dim MyPen As Pen
        ' Tipo is never assigned in this method except through the MakePenBrush calls that receive
        ' it. It then indexes LineTable for the MultiCaps checks.
        Dim Tipo, MaxTipo, CurTyp As Short

        Dim MaxPDraw, StepPl As Integer

        Dim QRilievo As Short
        Dim Delta As Single

        Dim Vect() As Types.co2d

        Dim MyBrush As SolidBrush

        Dim Prec As Short

        Dim PenCol, BrushCol, OldLti As Short

        Dim ax, ay, axp, ayp As Single
        ' non1 and PrecRiemp are cache slots like Prec and OldLti. PrecRiemp tracks the last fill
        ' value seen in Vertex(0).y for filled areas.
        Dim non1, PrecRiemp As Short
        Dim LTyOK As Boolean

        Dim Terr As MappeTerr

        Dim slb As System.Drawing.Drawing2D.LinearGradientBrush

        Dim sfondo As SolidBrush, Velo As SolidBrush
        Dim ChessPath As System.Drawing.Drawing2D.GraphicsPath


        ' A zero-sized picture box has nothing to show, so the method leaves before building the
        ' clip region or touching the document.
        If PicView.Size.Width <= 0 Or PicView.Size.Height <= 0 Then Exit Sub

        Dim UnDoc As CubeDoc.CubeDocument
        UnDoc = getActiveDocument()

        Layers = UnDoc.GetLayers
        UnPuntoTopo = UnDoc.GetPuntiTopo
        UnContorno = UnDoc.GetContorni
        LineTable = UnDoc.GetLineTable

        ReDim Vect(4)

        ' Clipping to FinXVP × FinYVP keeps every later primitive inside the viewport area of the
        ' buffer, even when entities extend past it.
        BufferGraphic.Clip = New Region(New Rectangle(0, 0, FinXVP, FinYVP))
        BufferGraphic.Clear(PicView.BackColor)

        ' The index of the last line type. It is handed to MakePenBrush with each entity.
        MaxTipo = (LineTable.GetCount - 1)

        ' The raster is painted first so that every vector layer drawn afterwards sits on top of
        ' it.
        DisegnaRaster((BufferGraphic))

        sfondo = New SolidBrush(PicView.BackColor)

        Velo = New SolidBrush(Color.FromArgb(64, Color.White))
        ChessPath = New System.Drawing.Drawing2D.GraphicsPath()
        MyPen = New Pen(GlobalColorTable.ColorTable(6))
        MyBrush = New SolidBrush(GlobalColorTable.ColorTable(6))
        MyPen.Width = 1

        ' ThpDEM is walked from index 1, so an upper bound of 0 means no grids are loaded.
        If ThpDEM.GetUpperBound(0) > 0 Then

            Terr = New MappeTerr
            Dim TabColb() As System.Drawing.Color

            For J = 1 To ThpDEM.GetUpperBound(0)

                ' Each grid gets its own colour table built with that grid's transparency. The
                ' table is indexed by the level computed below.
                TabColb = Terr.TabellaColori(1280, ThpDEM(J).Trasp)

                ' Only grids whose layer is visible and that are flagged as loaded are painted.
                If Layers.LayerByIndex(ThpDEM(J).Layer).visibile And ThpDEM(J).Caricato Then

                    If Fast Then

                        ' In fast mode the step doubles for each doubling of the cell count. For
                        ' example, a 250 × 500 grid has 125 000 cells, falls in the 100 000–200
                        ' 000 band, and gets StepPl = 2, so every second column and row is
                        ' sampled.
                        If ThpDEM(J).NRighe * ThpDEM(J).NColonne <= 100000 Then

                            StepPl = 1

                        ElseIf ThpDEM(J).NRighe * ThpDEM(J).NColonne > 100000 And ThpDEM(J).NRighe * ThpDEM(J).NColonne <= 200000 Then
                            StepPl = 2

                        ElseIf ThpDEM(J).NRighe * ThpDEM(J).NColonne > 200000 And ThpDEM(J).NRighe * ThpDEM(J).NColonne <= 400000 Then
                            StepPl = 4

                        ElseIf ThpDEM(J).NRighe * ThpDEM(J).NColonne > 400000 And ThpDEM(J).NRighe * ThpDEM(J).NColonne <= 800000 Then
                            StepPl = 8

                        ElseIf ThpDEM(J).NRighe * ThpDEM(J).NColonne > 800000 And ThpDEM(J).NRighe * ThpDEM(J).NColonne <= 1600000 Then
                            StepPl = 16

                        ElseIf ThpDEM(J).NRighe * ThpDEM(J).NColonne > 1600000 And ThpDEM(J).NRighe * ThpDEM(J).NColonne <= 3200000 Then
                            StepPl = 32

                        ElseIf ThpDEM(J).NRighe * ThpDEM(J).NColonne > 3200000 And ThpDEM(J).NRighe * ThpDEM(J).NColonne <= 6400000 Then
                            StepPl = 64

                        ElseIf ThpDEM(J).NRighe * ThpDEM(J).NColonne > 6400000 Then

                            StepPl = 128

                        End If
                    Else
                        ' Full redraws visit every cell.
                        StepPl = 1
                    End If

                    Delta = ThpDEM(J).quotaMAX - ThpDEM(J).quotaMIN


                    ' A flat grid (max equals min) is skipped entirely, which also avoids dividing
                    ' by zero in the level calculation.
                    If Delta <> 0 Then
                        For I = 1 To ThpDEM(J).NColonne Step StepPl
                            For Y = 1 To ThpDEM(J).NRighe Step StepPl

                                ax = RealToScreenX(ThpDEM(J).Origine.x + (I - 1) * ThpDEM(J).magliaX)
                                ay = RealToScreenY(ThpDEM(J).Origine.y + (Y - 1) * ThpDEM(J).magliaY)
                                axp = RealToScreenX(ThpDEM(J).Origine.x + I * ThpDEM(J).magliaX)
                                ayp = RealToScreenY(ThpDEM(J).Origine.y + Y * ThpDEM(J).magliaY)

                                ' Elevation is mapped linearly onto levels 256–1279. The minimum
                                ' gives 256 and the maximum gives 1279. The midpoint gives 1023 ×
                                ' 0.5 = 511.5, which CShort rounds to 512, so the level is 768.
                                QRilievo = CShort(1023 * (ThpDEM(J).quotaM(I, Y) - ThpDEM(J).quotaMIN) / Delta) + 256

                                MyBrush.Color = TabColb(QRilievo)
                                ' The rectangle's top is ayp and its height is ay − ayp. The fill
                                ' is positive only when the screen Y of the next row lies above
                                ' that of the current row.
                                BufferGraphic.FillRectangle(MyBrush, ax, ayp, axp - ax, ay - ayp)

                            Next Y
                        Next I
                    End If


                End If
            Next J
            ' The colour-table builder is released once all grids are painted.
            Terr = Nothing

        End If

        ' All map polygons share a single visibility switch, the layer LayerMappa, rather than a
        ' layer per polygon.
        If MappaDTM.GetUpperBound(0) > 0 And Layers.LayerByIndex(LayerMappa).visibile Then
            For J = 1 To MappaDTM.GetUpperBound(0)
                ReDim Vertici(MappaDTM(J).NumV - 1)
                For I = 1 To MappaDTM(J).NumV
                    Vertici(I - 1).X = RealToScreenX(MappaDTM(J).Vertex(I).x)
                    Vertici(I - 1).Y = RealToScreenY(MappaDTM(J).Vertex(I).y)
                Next I
                MyBrush.Color = MappaDTM(J).Colore
                BufferGraphic.FillPolygon(MyBrush, Vertici)
            Next J
        End If

        ' NGraf is the number of entities; the loop below visits them from 1 to NGraf.
        Dim NGraf As Integer
        NGraf = entGrafiche.GetCount

        ' The step is reset to 1 so every entity is visited, whatever the grid pass left in
        ' StepPl.
        StepPl = 1
        ' Starting the caches at −2, a value no real colour or line type takes here, forces the
        ' first visible entity to build the pen and brush.
        non1 = -2
        Prec = -2
        OldLti = -2
        PrecRiemp = -2

        For J = 1 To NGraf Step StepPl

            Dim UnDisegno As Types.Disegno = entGrafiche.EntDisPiantaByIndex(J)

            With UnDisegno

                Dim Disegno_uLayer As Types.Layer = Layers.LayerByIndex(.Layer)

                ' Entities with Tipo 0 or below are never drawn, even on visible layers.
                If Disegno_uLayer.visibile And .Tipo > 0 Then

                    PenCol = 1

                    ' A colour or line type of −1 means "inherit from the layer". The resolved
                    ' values are used only to decide whether the cached pen is stale.
                    If .Colore = -1 Then
                        BrushCol = Disegno_uLayer.colore
                    Else
                        BrushCol = .Colore
                    End If

                    If .TipoLin = -1 Then
                        CurTyp = Disegno_uLayer.tipo_linea
                    Else
                        CurTyp = .TipoLin
                    End If
                    ' Each entity is drawn inside its own Try. A failing entity reports an error
                    ' and the loop moves on to the next one.
                    Try
                        Select Case .Tipo

                            Case 1      'LINIA

                                ax = RealToScreenX(.Vertex(1).x)
                                ay = RealToScreenY(.Vertex(1).y)
                                axp = RealToScreenX(.Vertex(2).x)
                                ayp = RealToScreenY(.Vertex(2).y)

                                ' PenCol is always 1 here, so the pen is rebuilt when non1 differs
                                ' from 1, or when the colour or line type differs from the cached
                                ' values.
                                If (non1 <> PenCol Or Prec <> BrushCol Or OldLti <> CurTyp) Then
                                    MakePenBrush(MyPen, MyBrush, UnDisegno, MaxTipo, Tipo, non1, Prec, OldLti)
                                End If

                                BufferGraphic.DrawLine(MyPen, ax, ay, axp, ayp)

                            Case 3      'CERCHIO

                                ' Circles store the radius in Vertex(2).x. Radii not above Teta
                                ' are not drawn.
                                If .Vertex(2).x > Teta Then

                                    If (non1 <> PenCol Or Prec <> BrushCol Or OldLti <> CurTyp) Then
                                        MakePenBrush(MyPen, MyBrush, UnDisegno, MaxTipo, Tipo, non1, Prec, OldLti)
                                    End If

                                    ' Line types flagged MultiCaps are drawn solid. Setting OldLti
                                    ' to 0 records that, so the next entity rebuilds its pen
                                    ' unless its own line type is 0.
                                    If LineTable.LineTypeByIndex(Tipo).MultiCaps Then
                                        MyPen.DashStyle = Drawing2D.DashStyle.Solid
                                        OldLti = 0
                                    End If

                                    ' The circle is drawn only when its on-screen radius is
                                    ' between 1 and 100 000 pixels.
                                    If .Vertex(2).x * FattScreenVP > 1 And .Vertex(2).x * FattScreenVP < 100000 Then

                                        If OldLti = 0 Then
                                            ' The bounding box starts at the real point (cx − r,
                                            ' cy + r), the top-left corner in real coordinates,
                                            ' and is 2r × FattScreenVP pixels square. For centre
                                            ' (10, 20), r = 5 and FattScreenVP = 2, the box starts
                                            ' at real (5, 25) and is 20 px wide.
                                            BufferGraphic.DrawEllipse(MyPen, RealToScreenX(.Vertex(1).x - .Vertex(2).x), RealToScreenY(.Vertex(1).y + .Vertex(2).x), CSng(.Vertex(2).x * 2 * FattScreenVP), CSng(.Vertex(2).x * 2 * FattScreenVP))
                                        Else
                                            BufferGraphic.DrawEllipse(MyPen, RealToScreenX(.Vertex(1).x - .Vertex(2).x), RealToScreenY(.Vertex(1).y + .Vertex(2).x), CSng(.Vertex(2).x * 2 * FattScreenVP), CSng(.Vertex(2).x * 2 * FattScreenVP))
                                        End If

                                    End If

                                End If

                            ' Arcs reuse the circle layout. Vertex(2).y is the start angle and
                            ' Vertex(2).z the sweep, both in radians, converted to the degrees
                            ' DrawArc expects; π/2 becomes 90.
                            Case 4      'ARCO CERCHIO
                                If .Vertex(2).x > Teta Then

                                    If (non1 <> PenCol Or Prec <> BrushCol Or OldLti <> CurTyp) Then
                                        MakePenBrush(MyPen, MyBrush, UnDisegno, MaxTipo, Tipo, non1, Prec, OldLti)
                                    End If

                                    If LineTable.LineTypeByIndex(Tipo).MultiCaps Then
                                        MyPen.DashStyle = Drawing2D.DashStyle.Solid
                                        OldLti = 0
                                    End If

                                    ' Solid arcs are drawn at any size; patterned arcs only once
                                    ' their on-screen radius exceeds one pixel.
                                    If OldLti = 0 Then
                                        BufferGraphic.DrawArc(MyPen, RealToScreenX(.Vertex(1).x - .Vertex(2).x), RealToScreenY(.Vertex(1).y + .Vertex(2).x),
                                                CSng(.Vertex(2).x * 2 * FattScreenVP), CSng(.Vertex(2).x * 2 * FattScreenVP), CSng(.Vertex(2).y * 180 / Math.PI), CSng(.Vertex(2).z * 180 / Math.PI))
                                    ElseIf .Vertex(2).x * FattScreenVP > 1 Then
                                        BufferGraphic.DrawArc(MyPen, RealToScreenX(.Vertex(1).x - .Vertex(2).x), RealToScreenY(.Vertex(1).y + .Vertex(2).x),
                                                CSng(.Vertex(2).x * 2 * FattScreenVP), CSng(.Vertex(2).x * 2 * FattScreenVP), CSng(.Vertex(2).y * 180 / Math.PI), CSng(.Vertex(2).z * 180 / Math.PI))
                                    End If

                                End If

                            ' A point is a 2 × 2 pixel square filled with the brush, anchored at
                            ' its top-left on the point. The pen is forced solid and OldLti set to
                            ' 0, so the next entity rebuilds its pen.
                            Case 5      'PUNTO
                                ax = RealToScreenX(.Vertex(1).x)
                                ay = RealToScreenY(.Vertex(1).y)
                                axp = RealToScreenX(.Vertex(1).x) + 1
                                ayp = RealToScreenY(.Vertex(1).y) + 1

                                If (non1 <> PenCol Or Prec <> BrushCol Or OldLti <> CurTyp) Then
                                    MakePenBrush(MyPen, MyBrush, UnDisegno, MaxTipo, Tipo, non1, Prec, OldLti)
                                End If

                                MyPen.DashStyle = Drawing2D.DashStyle.Solid
                                OldLti = 0

                                BufferGraphic.FillRectangle(MyBrush, ax, ay, 2, 2)

                            ' Open polylines are drawn as cardinal splines. Vertex(0).x carries
                            ' the curve tension.
                            Case 6      'POLILINEA APERTA

                                ReDim Vertici(.Num - 1)

                                For I = 1 To .Num
                                    Vertici(I - 1).X = RealToScreenX(.Vertex(I).x)
                                    Vertici(I - 1).Y = RealToScreenY(.Vertex(I).y)
                                Next I

                                If (non1 <> PenCol Or Prec <> BrushCol Or OldLti <> CurTyp) Then
                                    MakePenBrush(MyPen, MyBrush, UnDisegno, MaxTipo, Tipo, non1, Prec, OldLti)
                                End If

                                If LineTable.LineTypeByIndex(Tipo).MultiCaps Then
                                    MyPen.DashStyle = Drawing2D.DashStyle.Solid
                                    OldLti = 0
                                End If

                                If .Flag = 0 Then
                                    BufferGraphic.DrawCurve(MyPen, Vertici, .Vertex(0).x)
                                Else
                                    ' When Flag is set, the last point is dropped before
                                    ' DrawClosedCurve, since that call joins the last point back
                                    ' to the first by itself.
                                    ReDim Preserve Vertici(Vertici.GetUpperBound(0) - 1)
                                    BufferGraphic.DrawClosedCurve(MyPen, Vertici, .Vertex(0).x, Drawing2D.FillMode.Alternate)
                                End If

                            ' Areas use TipoLin as a fill mode. Above 0 means hatch lines, 0 a
                            ' solid fill, −1 a radial gradient and −2 a linear gradient.
                            Case 7      'AREA RETINATA

                                If (non1 <> PenCol Or Prec <> BrushCol Or OldLti <> CurTyp) Then
                                    MakePenBrush(MyPen, MyBrush, UnDisegno, MaxTipo, Tipo, non1, Prec, OldLti)
                                End If

                                If .TipoLin > 0 Then

                                    MyPen.DashStyle = Drawing2D.DashStyle.Solid
                                    OldLti = 0
                                    ' Hatch segments are stored after the Num outline vertices, as
                                    ' consecutive start/end pairs.
                                    MaxPDraw = .Vertex.GetUpperBound(0)

                                    ' The shared path is cleared so hatch lines from earlier areas
                                    ' are not drawn again.
                                    ChessPath.Reset()

                                    For I = (.Num + 1) To MaxPDraw Step 2
                                        ChessPath.AddLine(RealToScreenX(.Vertex(I).x), RealToScreenY(.Vertex(I).y), RealToScreenX(.Vertex(I + 1).x), RealToScreenY(.Vertex(I + 1).y))
                                        ' Closing each two-point figure keeps the segments
                                        ' separate, so the path never joins the end of one hatch
                                        ' line to the start of the next.
                                        ChessPath.CloseFigure()
                                    Next I
                                    BufferGraphic.DrawPath(MyPen, ChessPath)

                                ElseIf .TipoLin = 0 Then

                                    ' Solid and gradient fills rebuild the brush when Vertex(0).y,
                                    ' the fill value, differs from the previous filled area's.
                                    If PrecRiemp <> .Vertex(0).y Then
                                        MakePenBrush(MyPen, MyBrush, UnDisegno, MaxTipo, Tipo, non1, Prec, OldLti)
                                    End If
                                    PrecRiemp = CShort(.Vertex(0).y)

                                    ReDim Vertici(.Num - 1)

                                    For I = 1 To .Num
                                        Vertici(I - 1).X = RealToScreenX(.Vertex(I).x)
                                        Vertici(I - 1).Y = RealToScreenY(.Vertex(I).y)
                                    Next I

                                    BufferGraphic.FillPolygon(MyBrush, Vertici)

                                ElseIf .TipoLin = -1 Then

                                    If PrecRiemp <> .Vertex(0).y Then
                                        MakePenBrush(MyPen, MyBrush, UnDisegno, MaxTipo, Tipo, non1, Prec, OldLti)
                                    End If
                                    PrecRiemp = CShort(.Vertex(0).y)


                                    ReDim Vertici(.Num - 1)

                                    For I = 1 To .Num
                                        Vertici(I - 1).X = RealToScreenX(.Vertex(I).x)
                                        Vertici(I - 1).Y = RealToScreenY(.Vertex(I).y)
                                    Next I


                                    ' The radial gradient runs from the current brush colour at
                                    ' the polygon's centre to a palette colour at its edge.
                                    Dim pgb As New System.Drawing.Drawing2D.PathGradientBrush(Vertici)
                                    I = CShort(.Vertex(0).z)

                                    ' The edge colour's palette index comes from Vertex(0).z.
                                    ' Values outside 0–255 fall back to palette entry 7.
                                    If I < 0 Or I > 255 Then I = 7
                                    Dim colori() As Color = {GlobalColorTable.ColorTable(I)}
                                    pgb.CenterColor = MyBrush.Color
                                    pgb.SurroundColors = colori
                                    BufferGraphic.FillPolygon(pgb, Vertici)
                                    pgb.Dispose()

                                ElseIf .TipoLin = -2 Then
                                    '' Sfumatura Lineare
                                    If PrecRiemp <> .Vertex(0).y Then
                                        MakePenBrush(MyPen, MyBrush, UnDisegno, MaxTipo, Tipo, non1, Prec, OldLti)
                                    End If
                                    PrecRiemp = CShort(.Vertex(0).y)


                                    ReDim Vertici(.Num - 1)

                                    For I = 1 To .Num
                                        Vertici(I - 1).X = RealToScreenX(.Vertex(I).x)
                                        Vertici(I - 1).Y = RealToScreenY(.Vertex(I).y)
                                    Next I

                                    I = CShort(.Vertex(0).z)

                                    If I < 0 Or I > 255 Then I = 7
                                    Dim clLin As Color = GlobalColorTable.ColorTable(I)

                                    ' The linear gradient spans the rectangle RettangoloPoli
                                    ' returns for the outline. It runs from the brush colour to
                                    ' the palette colour at an angle of Vertex(0).x degrees, and
                                    ' the angle is not scaled with the rectangle's shape.
                                    slb = New System.Drawing.Drawing2D.LinearGradientBrush(RettangoloPoli(Vertici), MyBrush.Color, clLin, CSng(.Vertex(0).x), False)
                                    BufferGraphic.FillPolygon(slb, Vertici)
                                    slb.Dispose()
                                End If


                            Case 8      'LINEA APERTA


                                ReDim Vertici(.Num - 1)
                                ' Drawn when it has at least one segment.
                                LTyOK = .Num > 1
                                For I = 1 To .Num
                                    Vertici(I - 1).X = RealToScreenX(.Vertex(I).x)
                                    Vertici(I - 1).Y = RealToScreenY(.Vertex(I).y)
                                Next I
                                If LTyOK Then

                                    If (non1 <> PenCol Or Prec <> BrushCol Or OldLti <> CurTyp) Then
                                        MakePenBrush(MyPen, MyBrush, UnDisegno, MaxTipo, Tipo, non1, Prec, OldLti)
                                    End If

                                    BufferGraphic.DrawLines(MyPen, Vertici)
                                End If

                            Case 9      'RETTANGOLO
                                ' Only three stored corners are read. The first is repeated as the
                                ' fourth point so DrawLines closes the outline.
                                ReDim Vertici(3)
                                For I = 1 To 3
                                    Vertici(I - 1).X = RealToScreenX(.Vertex(I).x)
                                    Vertici(I - 1).Y = RealToScreenY(.Vertex(I).y)
                                Next I
                                Vertici(3) = Vertici(0)

                                If (non1 <> PenCol Or Prec <> BrushCol Or OldLti <> CurTyp) Then
                                    MakePenBrush(MyPen, MyBrush, UnDisegno, MaxTipo, Tipo, non1, Prec, OldLti)
                                End If


                                If LineTable.LineTypeByIndex(Tipo).MultiCaps Then
                                    MyPen.DashStyle = Drawing2D.DashStyle.Solid
                                    OldLti = 0
                                End If

                                BufferGraphic.DrawLines(MyPen, Vertici)

                            ' Text is shown as a single stroke from the insertion point, not as
                            ' glyphs. Its length is Vertex(0).x and its direction Vertex(2).y +
                            ' π/2 through Sin for x and Cos for y. That gives the end point (x +
                            ' L·cos θ, y − L·sin θ); θ = 0 and L = 10 end 10 units to the right.
                            Case 10      'Testo


                                If (non1 <> PenCol Or Prec <> BrushCol Or OldLti <> CurTyp) Then
                                    MakePenBrush(MyPen, MyBrush, UnDisegno, MaxTipo, Tipo, non1, Prec, OldLti)
                                End If


                                Dim tsz As Single = CSng(.Vertex(2).x * CharFact * FattScreenVP)

                                ax = RealToScreenX(.Vertex(1).x)
                                ay = RealToScreenY(.Vertex(1).y)
                                axp = RealToScreenX(.Vertex(1).x + (.Vertex(0).x) * Math.Sin(.Vertex(2).y + (Math.PI / 2)))
                                ayp = RealToScreenY(.Vertex(1).y + (.Vertex(0).x) * Math.Cos(.Vertex(2).y + (Math.PI / 2)))

                                BufferGraphic.DrawLine(MyPen, RealToScreenX(.Vertex(1).x), RealToScreenY(.Vertex(1).y), RealToScreenX(.Vertex(1).x + (.Vertex(0).x) * Math.Sin(.Vertex(2).y + (Math.PI / 2))), RealToScreenY(.Vertex(1).y + (.Vertex(0).x) * Math.Cos(.Vertex(2).y + (Math.PI / 2))))


                            Case 11     'LINEA QUOTATA

                                ax = RealToScreenX(.Vertex(1).x)
                                ay = RealToScreenY(.Vertex(1).y)
                                axp = RealToScreenX(.Vertex(2).x)
                                ayp = RealToScreenY(.Vertex(2).y)

                                If (non1 <> PenCol Or Prec <> BrushCol Or OldLti <> CurTyp) Then
                                    MakePenBrush(MyPen, MyBrush, UnDisegno, MaxTipo, Tipo, non1, Prec, OldLti)
                                End If

                                BufferGraphic.DrawLine(MyPen, ax, ay, axp, ayp)

                            ' A dimension is drawn as three segments from the vertex pairs 1–2,
                            ' 3–4 and 5–6. It is followed by a stroke from Vertex(9) of length
                            ' Vertex(12).x at angle Vertex(11).x, built the same way as the text
                            ' stroke.
                            Case 12     'QUOTA
                                If (non1 <> PenCol Or Prec <> BrushCol Or OldLti <> CurTyp) Then
                                    MakePenBrush(MyPen, MyBrush, UnDisegno, MaxTipo, Tipo, non1, Prec, OldLti)
                                End If
                                For I = 1 To 6 Step 2
                                    ax = RealToScreenX(.Vertex(I).x)
                                    ay = RealToScreenY(.Vertex(I).y)
                                    axp = RealToScreenX(.Vertex(I + 1).x)
                                    ayp = RealToScreenY(.Vertex(I + 1).y)
                                    BufferGraphic.DrawLine(MyPen, ax, ay, axp, ayp)
                                Next I
                                BufferGraphic.DrawLine(MyPen, RealToScreenX(.Vertex(9).x), RealToScreenY(.Vertex(9).y), RealToScreenX(.Vertex(9).x + (.Vertex(12).x) * Math.Sin(.Vertex(11).x + (Math.PI / 2))), RealToScreenY(.Vertex(9).y + (.Vertex(12).x) * Math.Cos(.Vertex(11).x + (Math.PI / 2))))

                            Case 13     'Poliline Chiuse

                                ReDim Vertici(.Num - 1)

                                For I = 1 To .Num
                                    Vertici(I - 1).X = RealToScreenX(.Vertex(I).x)
                                    Vertici(I - 1).Y = RealToScreenY(.Vertex(I).y)
                                Next I

                                If (non1 <> PenCol Or Prec <> BrushCol Or OldLti <> CurTyp) Then
                                    MakePenBrush(MyPen, MyBrush, UnDisegno, MaxTipo, Tipo, non1, Prec, OldLti)
                                End If

                                BufferGraphic.DrawLines(MyPen, Vertici)

                            Case 14     'PUNTO TOPOGRAFICO
                                ' The pen check here ignores the line type, because the dash style
                                ' is forced solid right after.
                                If (non1 <> PenCol Or Prec <> BrushCol) Then
                                    MakePenBrush(MyPen, MyBrush, UnDisegno, MaxTipo, Tipo, non1, Prec, OldLti)
                                End If

                                MyPen.DashStyle = Drawing2D.DashStyle.Solid
                                ' Any positive style draws the five-segment outline through
                                ' Vertex(1) to Vertex(6); the styles below add to it.
                                If .TipoLin > 0 Then

                                    For I = 1 To 5

                                        ax = RealToScreenX(.Vertex(I).x)
                                        ay = RealToScreenY(.Vertex(I).y)
                                        axp = RealToScreenX(.Vertex(I + 1).x)
                                        ayp = RealToScreenY(.Vertex(I + 1).y)

                                        BufferGraphic.DrawLine(MyPen, ax, ay, axp, ayp)

                                    Next I

                                End If

                                If .TipoLin = 1 Then
                                    BufferGraphic.DrawLine(MyPen, RealToScreenX(.Vertex(2).x), RealToScreenY(.Vertex(2).y),
                                                           RealToScreenX(.Vertex(4).x), RealToScreenY(.Vertex(4).y))

                                ElseIf .TipoLin = 2 Then

                                    ' Velo is disposed before being replaced with a brush in the
                                    ' pen colour, so only one brush is held at a time; the last
                                    ' one is released at the end.
                                    Velo.Dispose()
                                    Velo = New SolidBrush(MyPen.Color)
                                    ReDim Vertici(2)
                                    Vertici(0).X = RealToScreenX(.Vertex(2).x)
                                    Vertici(0).Y = RealToScreenY(.Vertex(2).y)
                                    Vertici(1).X = RealToScreenX(.Vertex(3).x)
                                    Vertici(1).Y = RealToScreenY(.Vertex(3).y)
                                    Vertici(2).X = RealToScreenX(.Vertex(4).x)
                                    Vertici(2).Y = RealToScreenY(.Vertex(4).y)
                                    BufferGraphic.FillPolygon(Velo, Vertici)

                                ElseIf .TipoLin = 3 Then
                                    ' Styles 3 and 4 draw a circle of diameter 1.5 × Vertex(0).y
                                    ' centred on Vertex(2), only when Vertex(0).y spans between 3
                                    ' and 100 000 pixels on screen.
                                    If .Vertex(0).y * FattScreenVP > 3 And .Vertex(0).y * FattScreenVP < 100000 Then
                                        BufferGraphic.DrawEllipse(MyPen, RealToScreenX(.Vertex(2).x - (.Vertex(0).y * 0.75)),
                                                                         RealToScreenY(.Vertex(2).y + (.Vertex(0).y * 0.75)),
                                                                         CSng(.Vertex(0).y * 1.5 * FattScreenVP), CSng(.Vertex(0).y * 1.5 * FattScreenVP))
                                    End If
                                ElseIf .TipoLin = 4 Then
                                    If .Vertex(0).y * FattScreenVP > 3 And .Vertex(0).y * FattScreenVP < 100000 Then
                                        BufferGraphic.DrawEllipse(MyPen, RealToScreenX(.Vertex(2).x - (.Vertex(0).y * 0.75)),
                                                                         RealToScreenY(.Vertex(2).y + (.Vertex(0).y * 0.75)),
                                                                         CSng(.Vertex(0).y * 1.5 * FattScreenVP), CSng(.Vertex(0).y * 1.5 * FattScreenVP))
                                        Velo.Dispose()
                                        Velo = New SolidBrush(MyPen.Color)
                                        ' Two 90° pies starting at 0° and at 180° fill opposite
                                        ' quarters of the circle.
                                        BufferGraphic.FillPie(Velo, RealToScreenX(.Vertex(2).x - (.Vertex(0).y * 0.75)),
                                                               RealToScreenY(.Vertex(2).y + (.Vertex(0).y * 0.75)),
                                                               CSng(.Vertex(0).y * 1.5 * FattScreenVP), CSng(.Vertex(0).y * 1.5 * FattScreenVP), 0, 90)
                                        BufferGraphic.FillPie(Velo, RealToScreenX(.Vertex(2).x - (.Vertex(0).y * 0.75)),
                                                               RealToScreenY(.Vertex(2).y + (.Vertex(0).y * 0.75)),
                                                               CSng(.Vertex(0).y * 1.5 * FattScreenVP), CSng(.Vertex(0).y * 1.5 * FattScreenVP), 180, 90)
                                    End If
                                End If


                            Case 15
                                ReDim Vertici(.Num - 1)

                                For I = 1 To .Num
                                    Vertici(I - 1).X = RealToScreenX(.Vertex(I).x)
                                    Vertici(I - 1).Y = RealToScreenY(.Vertex(I).y)
                                Next I

                                If (non1 <> PenCol Or Prec <> BrushCol Or OldLti <> CurTyp) Then
                                    MakePenBrush(MyPen, MyBrush, UnDisegno, MaxTipo, Tipo, non1, Prec, OldLti)
                                End If

                                BufferGraphic.DrawLines(MyPen, Vertici)

                        End Select
                    Catch ex As Exception
                        ' On failure the error text is shown together with message 471, under
                        ' title 458. TrovaMaxMinVP is then called on ThpFinCAD before the loop
                        ' continues.
                        MessageBox.Show(ex.Message + vbCrLf + GetMsg(471), GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)

                        TrovaMaxMinVP(ThpFinCAD)

                    End Try
                End If
            End With

        Next J

        Dim NumPT As Integer
        NumPT = UnPuntoTopo.GetCount

        ' The pen is reset to solid, flat-capped and at least 1 pixel wide, so the contour
        ' segments below do not inherit an entity's style.
        MyPen.DashStyle = Drawing2D.DashStyle.Solid
        MyPen.EndCap = Drawing2D.LineCap.Flat
        MyPen.StartCap = Drawing2D.LineCap.Flat
        If MyPen.Width = 0 Then MyPen.Width = 1
        OldLti = -2
        Prec = -2
        MyPen.Color = Color.DarkBlue

        ReDim Vertici(0)

        For J = 1 To NumPT
            With UnPuntoTopo.PointByIndex(J)
                Dim PT_uLayer As Types.Layer = Layers.LayerByIndex(.Layer)
                ' Only named points on visible layers are marked.
                If PT_uLayer.visibile And .Nome <> "" Then
                    Vertici(0).X = RealToScreenX(.Pos.x)
                    Vertici(0).Y = RealToScreenY(.Pos.y)
                    BrushCol = PT_uLayer.colore
                    If Prec <> BrushCol Then
                        MyBrush.Color = GlobalColorTable.ColorTable(BrushCol)
                    Else
                        Prec = BrushCol
                    End If
                    ' Each topographic point is a 3 × 3 red square centred on its screen position.
                    BufferGraphic.FillRectangle(Brushes.Red, Vertici(0).X - 1, Vertici(0).Y - 1, 3, 3)

                End If
            End With
        Next J

        NumPT = UnContorno.GetCount
        For J = 1 To NumPT
            With UnContorno.ContornoByIndex(J)
                ' Contours are skipped when their vertex array is Nothing, because every step
                ' below reads from it.
                If Layers.LayerByIndex(.layer).visibile And .Tipo > 0 And Not IsNothing(.vertex) Then

                    For I = 1 To .NumV - 1
                        Select Case .ColTl(I)
                            Case 1
                                '1
                                MyPen.Color = GlobalColorTable.ColorTable(7)
                                MyPen.DashStyle = Drawing2D.DashStyle.Solid
                            Case 2
                                '2
                                MyPen.Color = Color.Red
                                MyPen.DashStyle = Drawing2D.DashStyle.Solid
                            Case 3
                                '3
                                MyPen.Color = Color.Lime
                                MyPen.DashStyle = Drawing2D.DashStyle.Solid
                            Case 4
                                '1n
                                MyPen.Color = GlobalColorTable.ColorTable(7)
                                MyPen.DashStyle = Drawing2D.DashStyle.Custom
                                ' Dash lengths are multiples of the pen width; at width 1 this is
                                ' 8 pixels on and 8 pixels off.
                                MyPen.DashPattern = New Single() {8, 8}
                            Case 5
                                '2n
                                MyPen.Color = Color.Red
                                MyPen.DashStyle = Drawing2D.DashStyle.Custom
                                MyPen.DashPattern = New Single() {8, 8}
                            Case 6
                                '3n
                                MyPen.Color = Color.Lime
                                MyPen.DashStyle = Drawing2D.DashStyle.Custom
                                MyPen.DashPattern = New Single() {8, 8}
                            Case 7
                                '1s
                                MyPen.Color = GlobalColorTable.ColorTable(7)
                                MyPen.DashStyle = Drawing2D.DashStyle.Custom
                                MyPen.DashPattern = New Single() {3, 8}
                            Case 8
                                '2s
                                MyPen.Color = Color.Red
                                MyPen.DashStyle = Drawing2D.DashStyle.Custom
                                MyPen.DashPattern = New Single() {3, 8}
                            Case 9
                                '3s
                                MyPen.Color = Color.Lime
                                MyPen.DashStyle = Drawing2D.DashStyle.Custom
                                MyPen.DashPattern = New Single() {3, 8}
                            Case 10
                                '1r
                                MyPen.Color = Color.Blue
                                MyPen.DashStyle = Drawing2D.DashStyle.Solid
                            Case 11
                                '2r
                                MyPen.Color = Color.Magenta
                                MyPen.DashStyle = Drawing2D.DashStyle.Solid
                            Case Else
                                'Nessuna
                                MyPen.Color = GlobalColorTable.ColorTable(7)
                                MyPen.DashStyle = Drawing2D.DashStyle.Solid
                        End Select


                        ax = RealToScreenX(.vertex(I).x)
                        ay = RealToScreenY(.vertex(I).y)
                        axp = RealToScreenX(.vertex(I + 1).x)
                        ayp = RealToScreenY(.vertex(I + 1).y)
                        BufferGraphic.DrawLine(MyPen, ax, ay, axp, ayp)
                        ' Every vertex except the last gets a 4 × 4 box centred on it, in the same
                        ' colour as its outgoing segment.
                        BufferGraphic.DrawRectangle(MyPen, RealToScreenX(.vertex(I).x) - 2, RealToScreenY(.vertex(I).y) - 2, 4, 4)

                    Next I

                    ' Contour types 3 to 6 also get a half-transparent fill: orange, white, gray
                    ' and cyan respectively.
                    If .Tipo = 3 Then

                        ' Punti del poligono
                        ReDim Vertici(.NumV - 1)
                        For I = 1 To .NumV
                            Vertici(I - 1).X = RealToScreenX(.vertex(I).x)
                            Vertici(I - 1).Y = RealToScreenY(.vertex(I).y)
                        Next I
                        ' Pennello con trasparenza (primo parametro, che va da 0 a 255)
                        Velo.Dispose()
                        Velo = New SolidBrush(Color.FromArgb(128, Color.Orange))
                        ' Disegno del riempimento
                        BufferGraphic.FillPolygon(Velo, Vertici)
                    End If
                    If .Tipo = 4 Then

                        ' Punti del poligono
                        ReDim Vertici(.NumV - 1)
                        For I = 1 To .NumV
                            Vertici(I - 1).X = RealToScreenX(.vertex(I).x)
                            Vertici(I - 1).Y = RealToScreenY(.vertex(I).y)
                        Next I
                        ' Pennello con trasparenza (primo parametro, che va da 0 a 255)
                        Velo.Dispose()
                        Velo = New SolidBrush(Color.FromArgb(128, Color.White))
                        ' Disegno del riempimento
                        BufferGraphic.FillPolygon(Velo, Vertici)
                    End If
                    If .Tipo = 5 Then

                        ' Punti del poligono
                        ReDim Vertici(.NumV - 1)
                        For I = 1 To .NumV
                            Vertici(I - 1).X = RealToScreenX(.vertex(I).x)
                            Vertici(I - 1).Y = RealToScreenY(.vertex(I).y)
                        Next I
                        ' Pennello con trasparenza (primo parametro, che va da 0 a 255)
                        Velo.Dispose()
                        Velo = New SolidBrush(Color.FromArgb(128, Color.Gray))
                        ' Disegno del riempimento
                        BufferGraphic.FillPolygon(Velo, Vertici)
                    End If
                    If .Tipo = 6 Then

                        ' Punti del poligono
                        ReDim Vertici(.NumV - 1)
                        For I = 1 To .NumV
                            Vertici(I - 1).X = RealToScreenX(.vertex(I).x)
                            Vertici(I - 1).Y = RealToScreenY(.vertex(I).y)
                        Next I
                        ' Pennello con trasparenza (primo parametro, che va da 0 a 255)
                        Velo.Dispose()
                        Velo = New SolidBrush(Color.FromArgb(128, Color.Cyan))
                        ' Disegno del riempimento
                        BufferGraphic.FillPolygon(Velo, Vertici)
                    End If
                End If

            End With
        Next J

        ' The final overlay is blue at alpha 192, covering whatever lies beneath it.
        MyBrush.Color = Color.FromArgb(192, 64, 64, 255)

        ' The overlay covers MinRiqX–MaxRiqX by MinRiqY–MaxRiqY. Its top-left uses MaxRiqY because
        ' the higher real Y is the upper edge, as with the circle boxes.
        BufferGraphic.FillRectangle(MyBrush, RealToScreenX(MinRiqX), RealToScreenY(MaxRiqY), CSng((MaxRiqX - MinRiqX) * FattScreenVP), CSng((MaxRiqY - MinRiqY) * FattScreenVP))

        ' Everything this method created is disposed here. Velo is disposed in whichever instance
        ' it last holds.
        MyPen.Dispose()
        MyBrush.Dispose()


        sfondo.Dispose()
        ChessPath.Dispose()
        Velo.Dispose()

        ' The buffer bitmap is copied onto the picture box at its origin, through a temporary
        ' Graphics released by Using. Drawing reaches the screen only through this copy when
        ' BufferGraphic draws into BufferBitmapVP.
        If Not (BufferBitmapVP Is Nothing) Then
            Using g As Graphics = PicView.CreateGraphics
                g.DrawImage(BufferBitmapVP, 0, 0)
            End Using

        End If

    End Sub
End Class

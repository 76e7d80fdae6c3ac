' Renders one printed page of the active drawing by painting in a fixed back-to-front order:
' raster and parameter grid, elevation-model cells, terrain-map polygons, the 2D entities of
' entGrafiche, topographic points with labels, contours, and survey-booklet lines. Every world
' coordinate goes through RealToPrinterX or RealToPrinterY together with the page origin Orig.
' Sizes are scaled by ScalaStampa, FattUniMis and UniMisDist. One pen and one fill brush are
' reused for every item, so each branch sets only the properties it needs and the rest carry over
' from earlier items. When op_stili is checked, per-colour print styles replace entity colours,
' widths, caps and joins.
Imports AppShared.GlobalColorTable
Imports CubeDoc.Types
Imports CubeDoc
Imports CubeOffice.Print
Imports CubeOffice.Dialog
Imports ActivationCube
Imports System.Math
Imports System.Globalization.CultureInfo

Partial Public Class frm_stampa
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Takes the entities to print, the page origin that every RealToPrinterX/Y call is offset by,
    ''' and the print event whose Graphics receives all drawing. ThpDEM, MappaDTM and LineeLibretto
    ''' are read from index 1. Index 0 is left unused, so an upper bound of 0 means there are no
    ''' items.
    ''' </summary>
    Private Sub StampaPagina(ByVal entGrafiche As CubeEntDisPianta, ByVal Orig As PointF, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        ' All collections are taken from the document that is active when the print event fires,
        ' so the page shows that document's current content.
        Dim doc As CubeDocument = var_global.getActiveDocument
        Dim layers As CubeLayers = doc.GetLayers
        Dim puntitopo As CubePuntiTopo = doc.GetPuntiTopo
        Dim Contorni As CubeContorni = doc.GetContorni
        Dim linetable As CubeLineTable = doc.GetLineTable

        Dim vert(4) As co2d
        Dim i, j, n As Integer
        Dim Punti() As PointF
        Dim penna, penna1 As Pen
        Dim riempimento As SolidBrush
        Dim ptrat() As Single
        Dim TipoCap, TipoJoin As Int16
        Dim Font As Font
        Dim H, Diam As Single
        Dim ColoreSimb, ColoreTxt As Int16
        Dim numTL As Int16
        Dim nlinee As Int16
        ' Translucent brush for face fills and marker triangles. Most branches dispose it before
        ' replacing it with a new colour, and it is disposed once more at the end.
        Dim campitura As New SolidBrush(Color.FromArgb(64, Color.White))
        Dim pointd As co3d
        Dim pt As co2d
        Dim Azi, l, dx, dy, jj As Double
        ' thp supplies Azimut and AzimutToDirez for the motif and label geometry; mappett builds
        ' the colour tables for the elevation models.
        Dim thp As New ThpCAD
        Dim mappett As New MappeTerr

        ' Highest valid line-type index. The lookups below scan 0..numTL, and index 0 is what the
        ' code treats as the solid line.
        numTL = linetable.GetCount - 1
        ' Raster images go first so everything printed later lies on top of them. GDI+ paints
        ' strictly in call order, with no depth sorting.
        Me.StampaRaster(Orig, e)

        ' The parameter grid prints only when it is switched on and its ParamLayer is visible.
        ' AndAlso skips the layer lookup entirely when ParamOnOff is false.
        If ParamOnOff AndAlso layers.LayerByIndex(CType(ParamLayer, Integer)).visibile Then
            Me.StampaParametratura(Orig, e)
        End If

        ' The starting pen and brush use colour table entry 7 at width 0.1 with flat caps. The
        ' entity loop later reassigns colour and width for each item.
        penna = New Pen(GlobalColorTable.ColorTable(7))
        riempimento = New SolidBrush(GlobalColorTable.ColorTable(7))
        penna.Width = 0.1
        penna.EndCap = Drawing2D.LineCap.Flat
        penna.StartCap = Drawing2D.LineCap.Flat
        penna1 = New Pen(GlobalColorTable.ColorTable(6))
        penna1.Width = 0.2

        ' Each loaded elevation model is painted as a grid of axis-aligned rectangles, one per
        ' cell, coloured by that cell's height.
        If ThpDEM.GetUpperBound(0) > 0 Then
            ReDim Punti(1)
            For i = 1 To ThpDEM.GetUpperBound(0)
                ' The 1280-colour table is rebuilt for every model using that model's
                ' transparency, even when the model's layer is hidden or the model is not loaded.
                Dim ColoriDEM() As Color = mappett.TabellaColori(1280, ThpDEM(i).Trasp)
                ' Only models that are loaded and sit on a visible layer are painted.
                If layers.LayerByIndex(CType(ThpDEM(i).Layer, Integer)).visibile And ThpDEM(i).Caricato Then
                    ' With dq = 0 (quotaMAX equal to quotaMIN) index 256 is used. A height
                    ' outside the range gives an index outside the 1280-entry table.
                    Dim dq As Single = ThpDEM(i).quotaMAX - ThpDEM(i).quotaMIN
                    ' Cell (j,k) spans world x from Origine.x+(j-1)*magliaX to
                    ' Origine.x+j*magliaX, and y likewise with magliaY. For example, origin x 1000
                    ' with mesh 5 makes column j=3 span 1010 to 1015.
                    For j = 1 To ThpDEM(i).NColonne
                        For k As Integer = 1 To ThpDEM(i).NRighe
                            Punti(0).X = RealToPrinterX(ThpDEM(i).Origine.x + (j - 1) * ThpDEM(i).magliaX, Orig.X)
                            Punti(0).Y = RealToPrinterY(ThpDEM(i).Origine.y + (k - 1) * ThpDEM(i).magliaY, Orig.Y)

                            Punti(1).X = RealToPrinterX(ThpDEM(i).Origine.x + (j) * ThpDEM(i).magliaX, Orig.X)
                            Punti(1).Y = RealToPrinterY(ThpDEM(i).Origine.y + k * ThpDEM(i).magliaY, Orig.Y)

                            '1280 è il numero di colori della rosa, 255 dal 256
                            Dim inds As Int16 = CShort(If(dq = 0, 256, Convert.ToInt16(1023 * (ThpDEM(i).quotaM(j, k) - ThpDEM(i).quotaMIN) / dq) + 256))
                            ' Worked example: quotaMIN 100, quotaMAX 200 and cell height 150 give
                            ' 1023*50/100 = 511.5. Convert.ToInt16 rounds this to the even 512, so
                            ' inds = 768. Height 200 reaches 1279, the table's last entry, and
                            ' height 100 gives 256. In-range heights therefore never use entries
                            ' below 256.
                            riempimento.Color = ColoriDEM(inds)

                            ' FillRectangle needs a top-left corner and a positive size. The upper
                            ' row's Y, Punti(1).Y, serves as the top and the height is Punti(0).Y
                            ' - Punti(1).Y. That height is positive only while RealToPrinterY
                            ' places larger world y higher on the page.
                            e.Graphics.FillRectangle(riempimento, Punti(0).X, Punti(1).Y, Punti(1).X - Punti(0).X, Punti(0).Y - Punti(1).Y)
                        Next
                    Next
                End If
            Next
        End If
        ' Terrain-map polygons print only when the LayerMappa layer is visible. Each polygon's
        ' 1-based vertices are copied into a 0-based PointF array of size NumV.
        If MappaDTM.GetUpperBound(0) > 0 And layers.LayerByIndex(CType(LayerMappa, Integer)).visibile Then
            For i = 1 To MappaDTM.GetUpperBound(0)
                ReDim Punti(MappaDTM(i).NumV - 1)
                For j = 1 To MappaDTM(i).NumV
                    Punti(j - 1).X = RealToPrinterX(MappaDTM(i).Vertex(j).x, Orig.X)
                    Punti(j - 1).Y = RealToPrinterY(MappaDTM(i).Vertex(j).y, Orig.Y)
                Next j
                ' Each terrain polygon carries its own fill colour, so layer colours and print
                ' styles do not change it.
                riempimento.Color = MappaDTM(i).Colore
                e.Graphics.FillPolygon(riempimento, Punti)    'disegna primitiva
            Next i
        End If
        ' RecuperaStili runs once, before the entity loop. When op_stili is checked, that loop
        ' reads ColorPrint, WidthPrint, CapsPrint and JoinPrint indexed by each item's colour
        ' number.
        If op_stili.Checked Then
            RecuperaStili()
        End If


        'stampa la cartografia 2d
        n = entGrafiche.GetCount
        ' Entities print in index order from 1 to GetCount, so a later entity covers an earlier
        ' one where they overlap.
        For i = 1 To n
            Dim entd As Disegno = entGrafiche.EntDisPiantaByIndex(i)
            Dim lay As Layer = layers.LayerByIndex(CType(entd.Layer, Integer))
            ' Entities on a hidden layer, or on a layer flagged no_print, are skipped entirely,
            ' including their text.
            If lay.visibile And lay.no_print = False Then
                If entd.Spessore = -1 Then
                    's'è -1 la linea ha lo spessore del layer
                    penna.Width = lay.spessore / 10
                Else
                    'è la caratteristica della entità
                    penna.Width = entd.Spessore / 10
                End If
                ' Widths are stored in tenths, so a stored 5 prints at 0.5. A result of 0 is
                ' raised to the 0.1 minimum instead of leaving the pen at zero width.
                If penna.Width = 0 Then penna.Width = 0.1
                ' ColoreSimb records which colour number was chosen, layer or entity. The
                ' print-style tables below are keyed by that number, not by the resulting Color.
                If entd.Colore = -1 Then
                    ColoreSimb = lay.colore
                    penna.Color = GlobalColorTable.ColorTable(lay.colore)
                    ' Filled polygons (type 7) keep their fill opacity in Vertex(0).y.
                    ' Convert.ToInt16 rounds it, and anything outside 0..255 becomes fully opaque:
                    ' 128.4 gives alpha 128, while 300 or -5 give 255.
                    If entd.Tipo = 7 Then
                        j = Convert.ToInt16(entd.Vertex(0).y)
                        If j < 0 Or j > 255 Then j = 255
                        riempimento.Color = Color.FromArgb(j, GlobalColorTable.ColorTable(lay.colore).R, GlobalColorTable.ColorTable(lay.colore).G, GlobalColorTable.ColorTable(lay.colore).B)
                    Else
                        riempimento.Color = GlobalColorTable.ColorTable(lay.colore)
                    End If
                Else
                    ColoreSimb = entd.Colore
                    penna.Color = GlobalColorTable.ColorTable(entd.Colore)
                    If entd.Tipo = 7 Then
                        j = Convert.ToInt16(entd.Vertex(0).y)
                        If j < 0 Or j > 255 Then j = 255
                        riempimento.Color = Color.FromArgb(j, GlobalColorTable.ColorTable(entd.Colore).R, GlobalColorTable.ColorTable(entd.Colore).G, GlobalColorTable.ColorTable(entd.Colore).B)
                    Else
                        riempimento.Color = GlobalColorTable.ColorTable(entd.Colore)
                    End If
                End If
                ' Print styles override pen colour and width by colour number. The fill colour is
                ' overridden only for polygons with a line type of 0 or more, for texts and for
                ' dimensions. Gradient polygons (TipoLin -1 and -2) therefore keep the entity fill
                ' colour as their starting colour.
                If op_stili.Checked Then
                    penna.Color = GlobalColorTable.ColorTable(ColorPrint(ColoreSimb))
                    penna.Width = Convert.ToSingle(WidthPrint(ColoreSimb) / 10)
                    If (entd.Tipo = 7 And entd.TipoLin >= 0) Or entd.Tipo = 10 Or entd.Tipo = 12 Then
                        riempimento.Color = GlobalColorTable.ColorTable(ColorPrint(ColoreSimb))
                    End If
                    ' Cap codes 0 to 3 select flat, square, round and triangle caps. Any other
                    ' code leaves the caps from the previous entity on the pen.
                    TipoCap = CapsPrint(ColoreSimb)
                    Select Case TipoCap
                        Case 0
                            penna.EndCap = Drawing2D.LineCap.Flat
                            penna.StartCap = Drawing2D.LineCap.Flat
                        Case 1
                            penna.EndCap = Drawing2D.LineCap.Square
                            penna.StartCap = Drawing2D.LineCap.Square
                        Case 2
                            penna.EndCap = Drawing2D.LineCap.Round
                            penna.StartCap = Drawing2D.LineCap.Round
                        Case 3
                            penna.EndCap = Drawing2D.LineCap.Triangle
                            penna.StartCap = Drawing2D.LineCap.Triangle
                    End Select
                    ' Join codes 0 to 3 select miter, bevel, round and clipped miter joins. Other
                    ' codes keep the join already on the pen, and so does every entity when
                    ' op_stili is off.
                    TipoJoin = JoinPrint(ColoreSimb)
                    Select Case TipoJoin
                        Case 0
                            penna.LineJoin = Drawing2D.LineJoin.Miter
                        Case 1
                            penna.LineJoin = Drawing2D.LineJoin.Bevel
                        Case 2
                            penna.LineJoin = Drawing2D.LineJoin.Round
                        Case 3
                            penna.LineJoin = Drawing2D.LineJoin.MiterClipped
                    End Select
                End If
                'determino il tipo di linea
                Dim tl As Int16 = 0
                ' tl indexes the line table and starts at 0. Dimensions (type 12) skip the lookup
                ' and so always print solid. A code found nowhere in the table also leaves tl at
                ' 0, giving a solid line.
                If entd.Tipo <> 12 Then
                    ' The code to match is the layer's line type when TipoLin is -1, otherwise the
                    ' entity's own TipoLin. The first table entry whose Tipo equals that code
                    ' wins.
                    If entd.TipoLin = -1 Then    'associato al layer
                        For j = 0 To numTL
                            If linetable.LineTypeByIndex(j).Tipo = lay.tipo_linea Then
                                tl = j
                                Exit For
                            End If
                        Next
                    Else    'associato alla primitiva
                        For j = 0 To numTL
                            If linetable.LineTypeByIndex(j).Tipo = entd.TipoLin Then
                                tl = j
                                Exit For
                            End If
                        Next
                    End If
                End If
                'Tipo della linea
                If tl = 0 Then    'linea solida
                    penna.DashStyle = Drawing2D.DashStyle.Solid
                Else
                    ' Ordinary line types become a GDI+ custom dash pattern. Multi-cap types get a
                    ' solid pen here, because in the line-like cases below their motif is drawn
                    ' separately through DisegnaMotivoLinea.
                    Dim ta As TipoLinea = linetable.LineTypeByIndex(tl)
                    If ta.MultiCaps = False Then
                        ReDim ptrat(ta.Pattern.GetUpperBound(0))
                        For j = 0 To ta.Pattern.GetUpperBound(0)
                            ' Each dash length is divided by ScalaStampa and multiplied by
                            ' FattUniMis and the layer's LineTypeScale. GDI+ then treats each
                            ' entry as a multiple of the pen width. For example, a pattern entry
                            ' of 2 with ScalaStampa 500, FattUniMis 100 and scale 1 gives 0.4.
                            ptrat(j) = ta.Pattern(j) / ScalaStampa * FattUniMis * lay.LineTypeScale
                        Next
                        ' GDI+ rejects a DashPattern containing an entry that is not positive. The
                        ' Catch falls back to a solid flat-capped line, so the entity still
                        ' prints.
                        Try
                            penna.DashStyle = Drawing2D.DashStyle.Custom
                            penna.DashCap = Drawing2D.DashCap.Flat
                            penna.DashPattern = ptrat
                            ' Dashed lines always get flat caps, replacing any caps set from the
                            ' print styles above.
                            penna.EndCap = Drawing2D.LineCap.Flat
                            penna.StartCap = Drawing2D.LineCap.Flat
                        Catch ex As Exception
                            penna.DashStyle = Drawing2D.DashStyle.Solid
                            penna.EndCap = Drawing2D.LineCap.Flat
                            penna.StartCap = Drawing2D.LineCap.Flat
                        End Try
                    Else
                        penna.DashStyle = Drawing2D.DashStyle.Solid
                        penna.EndCap = Drawing2D.LineCap.Flat
                        penna.StartCap = Drawing2D.LineCap.Flat
                    End If
                End If
                ' Dispatches on the entity type code. Each case reads its geometry from
                ' entd.Vertex, with index meanings specific to that type. Type codes without a
                ' case print nothing.
                Select Case entd.Tipo
                    Case 1
                        'line
                        Dim ta As TipoLinea = linetable.LineTypeByIndex(tl)
                        ' Solid or dashed types draw the single segment Vertex(1)-Vertex(2).
                        ' Multi-cap types instead repeat the line type's motif along it.
                        If tl = 0 OrElse ta.MultiCaps = False Then
                            e.Graphics.DrawLine(penna, RealToPrinterX(entd.Vertex(1).x, Orig.X), RealToPrinterY(entd.Vertex(1).y, Orig.Y), _
                                            RealToPrinterX(entd.Vertex(2).x, Orig.X), RealToPrinterY(entd.Vertex(2).y, Orig.Y))
                        Else
                            ' Sin(Azi) gives the x step and Cos(Azi) the y step, so Azi is
                            ' measured from the +y axis toward +x. thp.Azimut returns it through
                            ' Azi.
                            dx = entd.Vertex(2).x - entd.Vertex(1).x
                            dy = entd.Vertex(2).y - entd.Vertex(1).y
                            thp.Azimut(dx, dy, Azi)
                            l = Sqrt(dx * dx + dy * dy)    'lunghezza
                            ' The motif repeats every LineTypeScale along the segment. A VB For
                            ' loop on a Double leaves jj one step past its last value. With length
                            ' 10 and scale 3, motifs start at 0, 3 and 6, jj ends at 9, and the
                            ' leftover l - jj is 1.
                            For jj = 0 To l - lay.LineTypeScale Step lay.LineTypeScale
                                pt.x = entd.Vertex(1).x + jj * Sin(Azi)
                                pt.y = entd.Vertex(1).y + jj * Cos(Azi)
                                DisegnaMotivoLinea(pt, tl, lay.LineTypeScale, Azi, e, penna, Orig)
                            Next
                            ' TipoRacc decides how a leftover longer than Teta is finished. With
                            ' the example above, 1 adds a motif ending exactly at the segment end
                            ' (starting at l - scale = 7), 2 draws a plain line from jj to l (9 to
                            ' 10), and 3 adds a motif starting at the end point. Any other value
                            ' leaves the gap empty.
                            Select Case ta.TipoRacc
                                Case 1
                                    If (l - jj) > Teta Then
                                        pt.x = entd.Vertex(1).x + (l - lay.LineTypeScale) * Sin(Azi)
                                        pt.y = entd.Vertex(1).y + (l - lay.LineTypeScale) * Cos(Azi)
                                        DisegnaMotivoLinea(pt, tl, lay.LineTypeScale, Azi, e, penna, Orig)
                                    End If

                                Case 2
                                    If (l - jj) > Teta Then
                                        e.Graphics.DrawLine(penna, RealToPrinterX(entd.Vertex(1).x + jj * Sin(Azi), Orig.X), RealToPrinterY(entd.Vertex(1).y + jj * Cos(Azi), Orig.Y), _
                                                                    RealToPrinterX(entd.Vertex(1).x + l * Sin(Azi), Orig.X), RealToPrinterY(entd.Vertex(1).y + l * Cos(Azi), Orig.Y))
                                    End If
                                Case 3
                                    If (l - jj) > Teta Then
                                        pt.x = entd.Vertex(1).x + l * Sin(Azi)
                                        pt.y = entd.Vertex(1).y + l * Cos(Azi)
                                        DisegnaMotivoLinea(pt, tl, lay.LineTypeScale, Azi, e, penna, Orig)
                                    End If
                            End Select
                        End If
                    ' Circle: Vertex(1) is the centre and Vertex(2).x the radius. The bounding
                    ' box's top-left is the world point (cx - r, cy + r). Its side is the diameter
                    ' scaled directly to page units, so radius 5 with ScalaStampa 1000 and
                    ' FattUniMis 100 gives 1.0. Circles have no motif path, so a multi-cap type
                    ' prints solid.
                    Case 3
                        'cerchio
                        If linetable.LineTypeByIndex(tl).MultiCaps Then
                            penna.DashStyle = Drawing2D.DashStyle.Solid
                        End If
                        Diam = Convert.ToSingle((entd.Vertex(2).x * 2) / ScalaStampa * FattUniMis)
                        e.Graphics.DrawEllipse(penna, RealToPrinterX(entd.Vertex(1).x - entd.Vertex(2).x, Orig.X), RealToPrinterY(entd.Vertex(1).y + entd.Vertex(2).x, Orig.Y), _
                                                                           Diam, Diam)
                    ' Arc: uses the circle's centre and radius, with start angle Vertex(2).y and
                    ' sweep Vertex(2).z. Both are stored in radians and converted to the degrees
                    ' DrawArc expects, so a sweep of π/2 becomes 90.
                    Case 4
                        'arco
                        If linetable.LineTypeByIndex(tl).MultiCaps Then
                            penna.DashStyle = Drawing2D.DashStyle.Solid
                        End If
                        Diam = Convert.ToSingle((entd.Vertex(2).x * 2) / ScalaStampa * FattUniMis)
                        e.Graphics.DrawArc(penna, RealToPrinterX(entd.Vertex(1).x - entd.Vertex(2).x, Orig.X), RealToPrinterY(entd.Vertex(1).y + entd.Vertex(2).x, Orig.Y), _
                                                              Diam, Diam, _
                                                              Convert.ToSingle(entd.Vertex(2).y * 180 / Math.PI), Convert.ToSingle(entd.Vertex(2).z * 180 / Math.PI))
                    ' Point: a solid, flat-capped diagonal stroke one page unit long from the
                    ' projected position. Its printed size depends on the pen width, not on the
                    ' drawing scale.
                    Case 5
                        'punto
                        penna.DashStyle = Drawing2D.DashStyle.Solid
                        penna.EndCap = Drawing2D.LineCap.Flat
                        penna.StartCap = Drawing2D.LineCap.Flat
                        e.Graphics.DrawLine(penna, RealToPrinterX(entd.Vertex(1).x, Orig.X), RealToPrinterY(entd.Vertex(1).y, Orig.Y), _
                                                                       RealToPrinterX(entd.Vertex(1).x, Orig.X) + 1, RealToPrinterY(entd.Vertex(1).y, Orig.Y) + 1)
                    ' Polyline: Flag 0 means open. Vertex(0).x is the cardinal-spline tension
                    ' passed to DrawCurve, where a tension of 0 gives straight segments between
                    ' vertices. Multi-cap types print solid.
                    Case 6
                        'polyline
                        If linetable.LineTypeByIndex(tl).MultiCaps Then
                            penna.DashStyle = Drawing2D.DashStyle.Solid
                        End If
                        ReDim Punti(entd.Num - 1)
                        For j = 1 To entd.Num
                            Punti(j - 1).X = RealToPrinterX(entd.Vertex(j).x, Orig.X)
                            Punti(j - 1).Y = RealToPrinterY(entd.Vertex(j).y, Orig.Y)
                        Next j
                        If entd.Flag = 0 Then    'non chiusa
                            e.Graphics.DrawCurve(penna, Punti, entd.Vertex(0).x)
                        Else
                            ' For a closed polyline, the last stored vertex is dropped before
                            ' DrawClosedCurve, which joins the final point back to the first by
                            ' itself. With Num = 5, four points are drawn.
                            ReDim Preserve Punti(Punti.GetUpperBound(0) - 1)
                            e.Graphics.DrawClosedCurve(penna, Punti, entd.Vertex(0).x, Drawing2D.FillMode.Alternate)    'disegna primitiva
                        End If
                    ' Filled polygon: TipoLin above 0 draws hatch lines only, 0 gives a solid
                    ' fill, -1 a radial gradient and -2 a linear gradient. No branch strokes the
                    ' outline.
                    Case 7
                        'poly
                        If entd.TipoLin > 0 Then
                            penna.DashStyle = Drawing2D.DashStyle.Solid
                            penna.EndCap = Drawing2D.LineCap.Flat
                            penna.StartCap = Drawing2D.LineCap.Flat
                            ' Hatch segments are stored as start/end pairs after the Num outline
                            ' vertices. With Num 4 and an upper bound of 8, the pairs are 5-6 and
                            ' 7-8.
                            For j = entd.Num + 1 To entd.Vertex.GetUpperBound(0) Step 2
                                e.Graphics.DrawLine(penna, RealToPrinterX(entd.Vertex(j).x, Orig.X), RealToPrinterY(entd.Vertex(j).y, Orig.Y), _
                                                              RealToPrinterX(entd.Vertex(j + 1).x, Orig.X), RealToPrinterY(entd.Vertex(j + 1).y, Orig.Y))
                            Next

                        ElseIf entd.TipoLin = 0 Then
                            ReDim Punti(entd.Num - 1)
                            For j = 1 To entd.Num
                                Punti(j - 1).X = RealToPrinterX(entd.Vertex(j).x, Orig.X)
                                Punti(j - 1).Y = RealToPrinterY(entd.Vertex(j).y, Orig.Y)
                            Next j
                            e.Graphics.FillPolygon(riempimento, Punti)    'disegna primitiva
                        ElseIf entd.TipoLin = -1 Then
                            ReDim Punti(entd.Num - 1)
                            For j = 1 To entd.Num
                                Punti(j - 1).X = RealToPrinterX(entd.Vertex(j).x, Orig.X)
                                Punti(j - 1).Y = RealToPrinterY(entd.Vertex(j).y, Orig.Y)
                            Next j
                            ' The path gradient puts the fill colour chosen above, including its
                            ' alpha, at the centre. The boundary gets the colour-table entry named
                            ' by Vertex(0).z, and any value outside 0..255 falls back to entry 7.
                            Dim gBrush As New System.Drawing.Drawing2D.PathGradientBrush(Punti)
                            j = Convert.ToInt16(entd.Vertex(0).z)
                            If j < 0 Or j > 255 Then j = 7
                            Dim SCentric() As Color = New Color() {GlobalColorTable.ColorTable(j)}
                            gBrush.CenterColor = riempimento.Color
                            gBrush.SurroundColors = SCentric
                            e.Graphics.FillPolygon(gBrush, Punti)
                            gBrush.Dispose()
                        ElseIf entd.TipoLin = -2 Then
                            ReDim Punti(entd.Num - 1)
                            For j = 1 To entd.Num
                                Punti(j - 1).X = RealToPrinterX(entd.Vertex(j).x, Orig.X)
                                Punti(j - 1).Y = RealToPrinterY(entd.Vertex(j).y, Orig.Y)
                            Next j
                            j = Convert.ToInt16(entd.Vertex(0).z)
                            If j < 0 Or j > 255 Then j = 7
                            Dim SCentric As Color = GlobalColorTable.ColorTable(j)
                            ' The linear gradient runs across RettangoloPoli's rectangle for the
                            ' points, from the fill colour to the Vertex(0).z colour, at
                            ' Vertex(0).x degrees. The final False keeps the angle from being
                            ' scaled by the rectangle's proportions.
                            Dim gBrush As New System.Drawing.Drawing2D.LinearGradientBrush(RettangoloPoli(Punti), riempimento.Color, SCentric, Convert.ToSingle(entd.Vertex(0).x), False)
                            e.Graphics.FillPolygon(gBrush, Punti)
                            gBrush.Dispose()
                        End If
                    Case 8
                        'spline
                        ReDim Punti(entd.Num - 1)
                        For j = 1 To entd.Num
                            Punti(j - 1).X = RealToPrinterX(entd.Vertex(j).x, Orig.X)
                            Punti(j - 1).Y = RealToPrinterY(entd.Vertex(j).y, Orig.Y)
                        Next j

                        Dim ta As TipoLinea = linetable.LineTypeByIndex(tl)
                        If tl = 0 OrElse ta.MultiCaps = False Then
                            e.Graphics.DrawLines(penna, Punti)
                        Else
                            For j = 1 To entd.Num - 1
                                dx = entd.Vertex(j + 1).x - entd.Vertex(j).x
                                dy = entd.Vertex(j + 1).y - entd.Vertex(j).y
                                thp.Azimut(dx, dy, Azi)
                                l = Sqrt(dx * dx + dy * dy)    'lunghezza
                                For jj = 0 To l - lay.LineTypeScale Step lay.LineTypeScale
                                    pt.x = entd.Vertex(j).x + jj * Sin(Azi)
                                    pt.y = entd.Vertex(j).y + jj * Cos(Azi)
                                    DisegnaMotivoLinea(pt, tl, lay.LineTypeScale, Azi, e, penna, Orig)
                                Next
                                Select Case ta.TipoRacc
                                    Case 1
                                        If (l - jj) > Teta Then
                                            pt.x = entd.Vertex(j).x + (l - lay.LineTypeScale) * Sin(Azi)
                                            pt.y = entd.Vertex(j).y + (l - lay.LineTypeScale) * Cos(Azi)
                                            DisegnaMotivoLinea(pt, tl, lay.LineTypeScale, Azi, e, penna, Orig)
                                        End If

                                    Case 2
                                        If (l - jj) > Teta Then
                                            e.Graphics.DrawLine(penna, RealToPrinterX(entd.Vertex(j).x + jj * Sin(Azi), Orig.X), RealToPrinterY(entd.Vertex(j).y + jj * Cos(Azi), Orig.Y), _
                                                                         RealToPrinterX(entd.Vertex(j).x + l * Sin(Azi), Orig.X), RealToPrinterY(entd.Vertex(j).y + l * Cos(Azi), Orig.Y))
                                        End If
                                    Case 3
                                        If (l - jj) > Teta Then
                                            pt.x = entd.Vertex(j).x + l * Sin(Azi)
                                            pt.y = entd.Vertex(j).y + l * Cos(Azi)
                                            DisegnaMotivoLinea(pt, tl, lay.LineTypeScale, Azi, e, penna, Orig)
                                        End If
                                End Select
                            Next
                        End If
                    ' 3D face: the first three vertices are drawn as a closed triangle, with
                    ' Punti(3) copying Punti(0). It is then filled with the pen colour at alpha
                    ' 64. Multi-cap types are drawn solid.
                    Case 9
                        '3dface --> sostituito da 4 punti che formano una poliline
                        If linetable.LineTypeByIndex(tl).MultiCaps Then
                            penna.DashStyle = Drawing2D.DashStyle.Solid
                        End If
                        ReDim Punti(3)
                        For j = 1 To 3
                            Punti(j - 1).X = RealToPrinterX(entd.Vertex(j).x, Orig.X)
                            Punti(j - 1).Y = RealToPrinterY(entd.Vertex(j).y, Orig.Y)
                        Next j
                        Punti(3) = Punti(0)
                        e.Graphics.DrawLines(penna, Punti)    'disegna primitiva
                        ' The previous translucent brush is disposed before a new one with this
                        ' face's colour replaces it.
                        campitura.Dispose()
                        campitura = New SolidBrush(Color.FromArgb(64, penna.Color))
                        e.Graphics.FillPolygon(campitura, Punti)    'disegna primitiva

                    ' Text: Vertex(1) is the insertion point, Vertex(2).x the height, Vertex(2).y
                    ' the rotation in radians, and Vertex(2).z = 1 asks for a white background
                    ' box. H is the font size in points, the Font default unit. Sizes at or below
                    ' Teta, or at or above 3000, skip the text.
                    Case 10
                        'testo
                        H = CType(entd.Vertex(2).x * FattUniMis * 4 * UniMisDist, Single)
                        If H > Teta And H < 3000 Then
                            Font = New Font(entd.StriNomi, H)
                            ImpostaFont(Font, entd, H)
                            If entd.Vertex(2).z = 1 Then
                                ReDim Punti(3)
                                ' The white box is filled before DrawString so the text lands on
                                ' top of it. RettangoloTestoPrinter supplies the four corners.
                                RettangoloTestoPrinter(Punti, entd, Font, Orig, e)
                                e.Graphics.FillPolygon(Brushes.White, Punti)    'disegna primitiva
                            End If
                            ' The origin moves to the insertion point, shifted by 1.2 ×
                            ' Vertex(2).x × FattUniMis opposite the text's up direction. At angle
                            ' 0 this shift is straight up the page, because DrawString hangs the
                            ' text below its top-left point. Translating before rotating makes the
                            ' text turn about that shifted point.
                            e.Graphics.TranslateTransform(RealToPrinterX(entd.Vertex(1).x, Orig.X) + (entd.Vertex(2).x * FattUniMis * (1.2) * Sin(entd.Vertex(2).y)), _
                               RealToPrinterY(entd.Vertex(1).y, Orig.Y) - (entd.Vertex(2).x * FattUniMis * (1.2) * Cos(entd.Vertex(2).y)))
                            e.Graphics.RotateTransform(Convert.ToSingle(entd.Vertex(2).y * 180 / Math.PI))
                            e.Graphics.DrawString(entd.Stri, Font, riempimento, 0, 0)
                            ' ResetTransform returns the page to the identity matrix so the
                            ' following entities are drawn without this rotation.
                            e.Graphics.ResetTransform()
                            Font.Dispose()
                        End If

                    ' Leader: the segment Vertex(1)-Vertex(2) is drawn like a line. A label of
                    ' height Vertex(0).z is offset by (Vertex(0).x, Vertex(0).y), and a filled
                    ' triangle is added at each end.
                    Case 11
                        'leader
                        Dim ta As TipoLinea = linetable.LineTypeByIndex(tl)
                        If tl = 0 OrElse ta.MultiCaps = False Then
                            e.Graphics.DrawLine(penna, RealToPrinterX(entd.Vertex(1).x, Orig.X), RealToPrinterY(entd.Vertex(1).y, Orig.Y), _
                                                                          RealToPrinterX(entd.Vertex(2).x, Orig.X), RealToPrinterY(entd.Vertex(2).y, Orig.Y))
                        Else
                            dx = entd.Vertex(2).x - entd.Vertex(1).x
                            dy = entd.Vertex(2).y - entd.Vertex(1).y
                            thp.Azimut(dx, dy, Azi)
                            l = Sqrt(dx * dx + dy * dy)    'lunghezza
                            For jj = 0 To l - lay.LineTypeScale Step lay.LineTypeScale
                                pt.x = entd.Vertex(1).x + jj * Sin(Azi)
                                pt.y = entd.Vertex(1).y + jj * Cos(Azi)
                                DisegnaMotivoLinea(pt, tl, lay.LineTypeScale, Azi, e, penna, Orig)
                            Next
                            Select Case ta.TipoRacc
                                Case 1
                                    If (l - jj) > Teta Then
                                        pt.x = entd.Vertex(1).x + (l - lay.LineTypeScale) * Sin(Azi)
                                        pt.y = entd.Vertex(1).y + (l - lay.LineTypeScale) * Cos(Azi)
                                        DisegnaMotivoLinea(pt, tl, lay.LineTypeScale, Azi, e, penna, Orig)
                                    End If

                                Case 2
                                    If (l - jj) > Teta Then
                                        e.Graphics.DrawLine(penna, RealToPrinterX(entd.Vertex(1).x + jj * Sin(Azi), Orig.X), RealToPrinterY(entd.Vertex(1).y + jj * Cos(Azi), Orig.Y), _
                                                                        RealToPrinterX(entd.Vertex(1).x + l * Sin(Azi), Orig.X), RealToPrinterY(entd.Vertex(1).y + l * Cos(Azi), Orig.Y))
                                    End If
                                Case 3
                                    If (l - jj) > Teta Then
                                        pt.x = entd.Vertex(1).x + l * Sin(Azi)
                                        pt.y = entd.Vertex(1).y + l * Cos(Azi)
                                        DisegnaMotivoLinea(pt, tl, lay.LineTypeScale, Azi, e, penna, Orig)
                                    End If
                            End Select
                        End If
                        H = entd.Vertex(0).z * FattUniMis * 4 * UniMisDist
                        Font = New Font(entd.StriNomi, H, FontStyle.Regular)
                        dx = entd.Vertex(2).x - entd.Vertex(1).x
                        dy = entd.Vertex(2).y - entd.Vertex(1).y
                        thp.Azimut(dx, dy, Azi)
                        ' Placement keeps the label upright. An azimuth in [0, π) means the leader
                        ' runs toward +x, so the label anchors at Vertex(2) plus the offset.
                        ' Otherwise the azimuth is turned by π and the label anchors at Vertex(1)
                        ' minus the offset, so the text still reads left to right.
                        If Azi >= 0 And Azi < Math.PI Then
                            e.Graphics.TranslateTransform(RealToPrinterX(entd.Vertex(2).x + entd.Vertex(0).x, Orig.X), RealToPrinterY(entd.Vertex(2).y + entd.Vertex(0).y, Orig.Y))
                        Else
                            Azi -= Math.PI
                            e.Graphics.TranslateTransform(RealToPrinterX(entd.Vertex(1).x - entd.Vertex(0).x, Orig.X), RealToPrinterY(entd.Vertex(1).y - entd.Vertex(0).y, Orig.Y))
                        End If
                        ' Azi passes through thp.AzimutToDirez before it is turned into degrees
                        ' for RotateTransform.
                        thp.AzimutToDirez(Azi)
                        e.Graphics.RotateTransform(Convert.ToSingle(Azi * 180 / Math.PI))
                        e.Graphics.DrawString(entd.Stri, Font, riempimento, 0, 0)
                        e.Graphics.ResetTransform()
                        Font.Dispose()

                        'Cerchietto iniziale
                        dx = entd.Vertex(2).x - entd.Vertex(1).x
                        ' The azimuth is recomputed because the label step may have shifted it by
                        ' π and converted it.
                        dy = entd.Vertex(2).y - entd.Vertex(1).y
                        thp.Azimut(dx, dy, Azi)

                        campitura.Dispose()
                        campitura = New SolidBrush(penna.Color)
                        ReDim Punti(3)
                        ' Start marker with r = Vertex(0).z × CharFact × 1.5. Point A lies r along
                        ' the leader from Vertex(1), and B and C lie r from A at 60° and 120° off
                        ' the leader. Together they form an equilateral triangle of side r, and
                        ' Punti(3) repeats A to close it.
                        Punti(0).X = RealToPrinterX(entd.Vertex(1).x + entd.Vertex(0).z * CharFact * 1.5 * Sin(Azi), Orig.X)
                        Punti(0).Y = RealToPrinterY(entd.Vertex(1).y + entd.Vertex(0).z * CharFact * 1.5 * Cos(Azi), Orig.Y)
                        Punti(1).X = RealToPrinterX(entd.Vertex(1).x + entd.Vertex(0).z * CharFact * 1.5 * Sin(Azi) + entd.Vertex(0).z * CharFact * 1.5 * Sin(Azi + Math.PI / 3), Orig.X)
                        Punti(1).Y = RealToPrinterY(entd.Vertex(1).y + entd.Vertex(0).z * CharFact * 1.5 * Cos(Azi) + entd.Vertex(0).z * CharFact * 1.5 * Cos(Azi + Math.PI / 3), Orig.Y)
                        Punti(2).X = RealToPrinterX(entd.Vertex(1).x + entd.Vertex(0).z * CharFact * 1.5 * Sin(Azi) + entd.Vertex(0).z * CharFact * 1.5 * Sin(Azi + 2 * Math.PI / 3), Orig.X)
                        Punti(2).Y = RealToPrinterY(entd.Vertex(1).y + entd.Vertex(0).z * CharFact * 1.5 * Cos(Azi) + entd.Vertex(0).z * CharFact * 1.5 * Cos(Azi + 2 * Math.PI / 3), Orig.Y)
                        Punti(3) = Punti(0)
                        e.Graphics.FillPolygon(campitura, Punti)    'disegna primitiva
                        'cerchietto finale
                        Azi += Math.PI
                        ' The end marker uses the reversed azimuth, wrapped back below 2π: 4.0 + π
                        ' = 7.14 becomes 0.86. Its offsets of -120° and -60° mirror the start
                        ' marker, with point A r back from Vertex(2) along the leader.
                        If Azi > 2 * Math.PI Then Azi -= 2 * Math.PI
                        Punti(0).X = RealToPrinterX(entd.Vertex(2).x + entd.Vertex(0).z * CharFact * 1.5 * Sin(Azi), Orig.X)
                        Punti(0).Y = RealToPrinterY(entd.Vertex(2).y + entd.Vertex(0).z * CharFact * 1.5 * Cos(Azi), Orig.Y)
                        Punti(1).X = RealToPrinterX(entd.Vertex(2).x + entd.Vertex(0).z * CharFact * 1.5 * Sin(Azi) + entd.Vertex(0).z * CharFact * 1.5 * Sin(Azi - 2 * Math.PI / 3), Orig.X)
                        Punti(1).Y = RealToPrinterY(entd.Vertex(2).y + entd.Vertex(0).z * CharFact * 1.5 * Cos(Azi) + entd.Vertex(0).z * CharFact * 1.5 * Cos(Azi - 2 * Math.PI / 3), Orig.Y)
                        Punti(2).X = RealToPrinterX(entd.Vertex(2).x + entd.Vertex(0).z * CharFact * 1.5 * Sin(Azi) + entd.Vertex(0).z * CharFact * 1.5 * Sin(Azi - Math.PI / 3), Orig.X)
                        Punti(2).Y = RealToPrinterY(entd.Vertex(2).y + entd.Vertex(0).z * CharFact * 1.5 * Cos(Azi) + entd.Vertex(0).z * CharFact * 1.5 * Cos(Azi - Math.PI / 3), Orig.Y)
                        Punti(3) = Punti(0)
                        e.Graphics.FillPolygon(campitura, Punti)    'disegna primitiva

                    ' Dimension: draws three segments from vertex pairs 1-2, 3-4 and 5-6, then the
                    ' end terminations via StampaTerminazioniQuotatura. The text comes from
                    ' StringaQuotaturaPrinter, with height Vertex(10).x, position Vertex(9),
                    ' rotation Vertex(11).x, and a white box when Vertex(11).y is 1.
                    Case 12
                        'quotatura
                        For j = 1 To 6 Step 2
                            e.Graphics.DrawLine(penna, RealToPrinterX(entd.Vertex(j).x, Orig.X), RealToPrinterY(entd.Vertex(j).y, Orig.Y), _
                                                       RealToPrinterX(entd.Vertex(j + 1).x, Orig.X), RealToPrinterY(entd.Vertex(j + 1).y, Orig.Y))
                        Next
                        StampaTerminazioniQuotatura(entd, riempimento, penna, Orig, e, thp)

                        H = CType(entd.Vertex(10).x * FattUniMis * 4 * UniMisDist, Single)
                        If H > Teta And H < 3000 Then
                            Font = New Font(entd.StriNomi, H, FontStyle.Regular)
                            If entd.Vertex(11).y = 1 Then
                                ReDim Punti(3)
                                RettangoloTestoPrinter(Punti, entd, Font, Orig, e)
                                e.Graphics.FillPolygon(Brushes.White, Punti)    'disegna primitiva
                            End If

                            e.Graphics.TranslateTransform(RealToPrinterX(entd.Vertex(9).x, Orig.X), RealToPrinterY(entd.Vertex(9).y, Orig.Y))
                            e.Graphics.RotateTransform(Convert.ToSingle(entd.Vertex(11).x * 180 / Math.PI))
                            e.Graphics.DrawString(StringaQuotaturaPrinter(entd), Font, riempimento, 0, 0)
                            e.Graphics.ResetTransform()
                            Font.Dispose()
                        End If
                    ' Arrow: an open polyline of Num vertices with an optional label and a
                    ' triangle at the first and last vertex. The code reads Vertex(2) and
                    ' Vertex(Num-1), so at least two vertices are needed. Multi-cap types use the
                    ' per-segment motif, as in the spline case.
                    Case 13
                        'freccia
                        ReDim Punti(entd.Num - 1)
                        For j = 1 To entd.Num
                            Punti(j - 1).X = RealToPrinterX(entd.Vertex(j).x, Orig.X)
                            Punti(j - 1).Y = RealToPrinterY(entd.Vertex(j).y, Orig.Y)
                        Next j

                        Dim ta As TipoLinea = linetable.LineTypeByIndex(tl)
                        If tl = 0 OrElse ta.MultiCaps = False Then
                            e.Graphics.DrawLines(penna, Punti)
                        Else
                            For j = 1 To entd.Num - 1
                                dx = entd.Vertex(j + 1).x - entd.Vertex(j).x
                                dy = entd.Vertex(j + 1).y - entd.Vertex(j).y
                                thp.Azimut(dx, dy, Azi)
                                l = Sqrt(dx * dx + dy * dy)    'lunghezza
                                For jj = 0 To l - lay.LineTypeScale Step lay.LineTypeScale
                                    pt.x = entd.Vertex(j).x + jj * Sin(Azi)
                                    pt.y = entd.Vertex(j).y + jj * Cos(Azi)
                                    DisegnaMotivoLinea(pt, tl, lay.LineTypeScale, Azi, e, penna, Orig)
                                Next
                                Select Case ta.TipoRacc
                                    Case 1
                                        If (l - jj) > Teta Then
                                            pt.x = entd.Vertex(j).x + (l - lay.LineTypeScale) * Sin(Azi)
                                            pt.y = entd.Vertex(j).y + (l - lay.LineTypeScale) * Cos(Azi)
                                            DisegnaMotivoLinea(pt, tl, lay.LineTypeScale, Azi, e, penna, Orig)
                                        End If

                                    Case 2
                                        If (l - jj) > Teta Then
                                            e.Graphics.DrawLine(penna, RealToPrinterX(entd.Vertex(j).x + jj * Sin(Azi), Orig.X), RealToPrinterY(entd.Vertex(j).y + jj * Cos(Azi), Orig.Y), _
                                                                                     RealToPrinterX(entd.Vertex(j).x + l * Sin(Azi), Orig.X), RealToPrinterY(entd.Vertex(j).y + l * Cos(Azi), Orig.Y))
                                        End If
                                    Case 3
                                        If (l - jj) > Teta Then
                                            pt.x = entd.Vertex(j).x + l * Sin(Azi)
                                            pt.y = entd.Vertex(j).y + l * Cos(Azi)
                                            DisegnaMotivoLinea(pt, tl, lay.LineTypeScale, Azi, e, penna, Orig)
                                        End If
                                End Select
                            Next
                        End If
                        H = entd.Vertex(0).z * FattUniMis * 4 * UniMisDist
                        If H > Teta And H < 3000 Then
                            Font = New Font(entd.StriNomi, H, FontStyle.Regular)
                            'stampa della aprticella finale della poliline
                            dx = entd.Vertex(entd.Num).x - entd.Vertex(entd.Num - 1).x
                            dy = entd.Vertex(entd.Num).y - entd.Vertex(entd.Num - 1).y
                            thp.Azimut(dx, dy, Azi)
                            ' The label follows the last segment when that segment runs toward +x.
                            ' Otherwise it anchors at the start, using the first segment's azimuth
                            ' turned by π.
                            If Azi >= 0 And Azi < Math.PI Then
                                e.Graphics.TranslateTransform(RealToPrinterX(entd.Vertex(entd.Num).x + entd.Vertex(0).x, Orig.X), RealToPrinterY(entd.Vertex(entd.Num).y + entd.Vertex(0).y, Orig.Y))
                            Else
                                dx = entd.Vertex(2).x - entd.Vertex(1).x
                                dy = entd.Vertex(2).y - entd.Vertex(1).y
                                thp.Azimut(dx, dy, Azi)
                                Azi -= Math.PI
                                e.Graphics.TranslateTransform(RealToPrinterX(entd.Vertex(1).x - entd.Vertex(0).x, Orig.X), RealToPrinterY(entd.Vertex(1).y - entd.Vertex(0).y, Orig.Y))
                            End If
                            thp.AzimutToDirez(Azi)
                            e.Graphics.RotateTransform(Convert.ToSingle(Azi * 180 / Math.PI))
                            e.Graphics.DrawString(entd.Stri, Font, riempimento, 0, 0)
                            e.Graphics.ResetTransform()
                            Font.Dispose()
                        End If

                        'Cerchietto iniziale
                        dx = entd.Vertex(2).x - entd.Vertex(1).x
                        ' The start marker is built as for the leader, oriented along the first
                        ' segment.
                        dy = entd.Vertex(2).y - entd.Vertex(1).y
                        thp.Azimut(dx, dy, Azi)
                        campitura.Dispose()
                        campitura = New SolidBrush(penna.Color)
                        ReDim Punti(3)
                        Punti(0).X = RealToPrinterX(entd.Vertex(1).x + entd.Vertex(0).z * CharFact * 1.5 * Sin(Azi), Orig.X)
                        Punti(0).Y = RealToPrinterY(entd.Vertex(1).y + entd.Vertex(0).z * CharFact * 1.5 * Cos(Azi), Orig.Y)
                        Punti(1).X = RealToPrinterX(entd.Vertex(1).x + entd.Vertex(0).z * CharFact * 1.5 * Sin(Azi) + entd.Vertex(0).z * CharFact * 1.5 * Sin(Azi + Math.PI / 3), Orig.X)
                        Punti(1).Y = RealToPrinterY(entd.Vertex(1).y + entd.Vertex(0).z * CharFact * 1.5 * Cos(Azi) + entd.Vertex(0).z * CharFact * 1.5 * Cos(Azi + Math.PI / 3), Orig.Y)
                        Punti(2).X = RealToPrinterX(entd.Vertex(1).x + entd.Vertex(0).z * CharFact * 1.5 * Sin(Azi) + entd.Vertex(0).z * CharFact * 1.5 * Sin(Azi + 2 * Math.PI / 3), Orig.X)
                        Punti(2).Y = RealToPrinterY(entd.Vertex(1).y + entd.Vertex(0).z * CharFact * 1.5 * Cos(Azi) + entd.Vertex(0).z * CharFact * 1.5 * Cos(Azi + 2 * Math.PI / 3), Orig.Y)
                        Punti(3) = Punti(0)
                        e.Graphics.FillPolygon(campitura, Punti)    'disegna primitiva
                        'cerchietto finale
                        dx = entd.Vertex(entd.Num).x - entd.Vertex(entd.Num - 1).x
                        ' The end marker is oriented by the last segment's reversed azimuth.
                        dy = entd.Vertex(entd.Num).y - entd.Vertex(entd.Num - 1).y
                        thp.Azimut(dx, dy, Azi)
                        Azi += Math.PI
                        If Azi > 2 * Math.PI Then Azi -= 2 * Math.PI
                        Punti(0).X = RealToPrinterX(entd.Vertex(entd.Num).x + entd.Vertex(0).z * CharFact * 1.5 * Sin(Azi), Orig.X)
                        Punti(0).Y = RealToPrinterY(entd.Vertex(entd.Num).y + entd.Vertex(0).z * CharFact * 1.5 * Cos(Azi), Orig.Y)
                        Punti(1).X = RealToPrinterX(entd.Vertex(entd.Num).x + entd.Vertex(0).z * CharFact * 1.5 * Sin(Azi) + entd.Vertex(0).z * CharFact * 1.5 * Sin(Azi - 2 * Math.PI / 3), Orig.X)
                        Punti(1).Y = RealToPrinterY(entd.Vertex(entd.Num).y + entd.Vertex(0).z * CharFact * 1.5 * Cos(Azi) + entd.Vertex(0).z * CharFact * 1.5 * Cos(Azi - 2 * Math.PI / 3), Orig.Y)
                        Punti(2).X = RealToPrinterX(entd.Vertex(entd.Num).x + entd.Vertex(0).z * CharFact * 1.5 * Sin(Azi) + entd.Vertex(0).z * CharFact * 1.5 * Sin(Azi - Math.PI / 3), Orig.X)
                        Punti(2).Y = RealToPrinterY(entd.Vertex(entd.Num).y + entd.Vertex(0).z * CharFact * 1.5 * Cos(Azi) + entd.Vertex(0).z * CharFact * 1.5 * Cos(Azi - Math.PI / 3), Orig.Y)
                        Punti(3) = Punti(0)
                        e.Graphics.FillPolygon(campitura, Punti)    'disegna primitiva
                    ' Type 14 mark: TipoLin above 0 first draws five connected segments through
                    ' vertices 1 to 6. TipoLin then picks a symbol: 1 a line from 2 to 4, 2 a
                    ' filled triangle on 2, 3 and 4, 3 a circle, and 4 a circle with two opposite
                    ' filled quarters. Other values draw no symbol, and the text prints unrotated
                    ' at Vertex(7).
                    Case 14
                        'dimensione
                        penna.DashStyle = Drawing2D.DashStyle.Solid
                        If entd.TipoLin > 0 Then
                            'freccia
                            For j = 1 To 5
                                e.Graphics.DrawLine(penna, RealToPrinterX(entd.Vertex(j).x, Orig.X), RealToPrinterY(entd.Vertex(j).y, Orig.Y), _
                                                                          RealToPrinterX(entd.Vertex(j + 1).x, Orig.X), RealToPrinterY(entd.Vertex(j + 1).y, Orig.Y))
                            Next
                        End If
                        If entd.TipoLin = 1 Then
                            'linea
                            e.Graphics.DrawLine(penna, RealToPrinterX(entd.Vertex(2).x, Orig.X), RealToPrinterY(entd.Vertex(2).y, Orig.Y), _
                                                                          RealToPrinterX(entd.Vertex(4).x, Orig.X), RealToPrinterY(entd.Vertex(4).y, Orig.Y))
                        ElseIf entd.TipoLin = 2 Then
                            'Triangolino
                            campitura.Dispose()
                            campitura = New SolidBrush(penna.Color)
                            ReDim Punti(2)
                            Punti(0).X = RealToPrinterX(entd.Vertex(2).x, Orig.X)
                            Punti(0).Y = RealToPrinterY(entd.Vertex(2).y, Orig.Y)
                            Punti(1).X = RealToPrinterX(entd.Vertex(3).x, Orig.X)
                            Punti(1).Y = RealToPrinterY(entd.Vertex(3).y, Orig.Y)
                            Punti(2).X = RealToPrinterX(entd.Vertex(4).x, Orig.X)
                            Punti(2).Y = RealToPrinterY(entd.Vertex(4).y, Orig.Y)
                            e.Graphics.FillPolygon(campitura, Punti)    'disegna primitiva
                        ElseIf entd.TipoLin = 3 Then
                            'cerchietto
                            If entd.Vertex(0).y * FattScreen > 3 Then
                                e.Graphics.DrawEllipse(penna, RealToPrinterX(entd.Vertex(2).x - entd.Vertex(0).y * 0.75, Orig.X), RealToPrinterY(entd.Vertex(2).y + entd.Vertex(0).y * 0.75, Orig.Y), _
                                                                              Convert.ToSingle(entd.Vertex(0).y * 1.5 / ScalaStampa * FattUniMis), Convert.ToSingle(entd.Vertex(0).y * 1.5 / ScalaStampa * FattUniMis))
                            End If
                        ElseIf entd.TipoLin = 4 Then
                            'cerchio
                            If entd.Vertex(0).y * FattScreen > 3 Then
                                e.Graphics.DrawEllipse(penna, RealToPrinterX(entd.Vertex(2).x - entd.Vertex(0).y * 0.75, Orig.X), RealToPrinterY(entd.Vertex(2).y + entd.Vertex(0).y * 0.75, Orig.Y), _
                                                                              Convert.ToSingle(entd.Vertex(0).y * 1.5 / ScalaStampa * FattUniMis), Convert.ToSingle(entd.Vertex(0).y * 1.5 / ScalaStampa * FattUniMis))
                                campitura.Dispose()
                                campitura = New SolidBrush(penna.Color)
                                ' FillPie angles are in degrees clockwise from the x axis. The two
                                ' pies therefore fill 0-90 and 180-270, which are opposite
                                ' quarters.
                                e.Graphics.FillPie(campitura, RealToPrinterX(entd.Vertex(2).x - entd.Vertex(0).y * 0.75, Orig.X), RealToPrinterY(entd.Vertex(2).y + entd.Vertex(0).y * 0.75, Orig.Y), _
                                                                              Convert.ToSingle(entd.Vertex(0).y * 1.5 / ScalaStampa * FattUniMis), Convert.ToSingle(entd.Vertex(0).y * 1.5 / ScalaStampa * FattUniMis), 0, 90)
                                e.Graphics.FillPie(campitura, RealToPrinterX(entd.Vertex(2).x - entd.Vertex(0).y * 0.75, Orig.X), RealToPrinterY(entd.Vertex(2).y + entd.Vertex(0).y * 0.75, Orig.Y), _
                                                                              Convert.ToSingle(entd.Vertex(0).y * 1.5 / ScalaStampa * FattUniMis), Convert.ToSingle(entd.Vertex(0).y * 1.5 / ScalaStampa * FattUniMis), 180, 90)
                            End If
                        End If
                        ' The text height comes from Vertex(0).x and uses the same Teta..3000
                        ' limits as the other texts.
                        H = CType(entd.Vertex(0).x * FattUniMis * 4 * UniMisDist, Single)
                        If H > Teta And H < 3000 Then
                            Font = New Font(entd.StriNomi, H, FontStyle.Regular)
                            e.Graphics.DrawString(entd.Stri, Font, riempimento, RealToPrinterX(entd.Vertex(7).x, Orig.X), RealToPrinterY(entd.Vertex(7).y, Orig.Y))
                            Font.Dispose()
                        End If

                    ' 2D polyline: drawn as in the spline case. The optional label anchors at
                    ' Vertex(1) plus the offset and is rotated along the first segment, with no
                    ' upright flip. A marker is added at the start only.
                    Case 15
                        'polylinee2D
                        ReDim Punti(entd.Num - 1)
                        For j = 1 To entd.Num
                            Punti(j - 1).X = RealToPrinterX(entd.Vertex(j).x, Orig.X)
                            Punti(j - 1).Y = RealToPrinterY(entd.Vertex(j).y, Orig.Y)
                        Next j

                        Dim ta As TipoLinea = linetable.LineTypeByIndex(tl)
                        If tl = 0 OrElse ta.MultiCaps = False Then
                            e.Graphics.DrawLines(penna, Punti)
                        Else
                            For j = 1 To entd.Num - 1
                                dx = entd.Vertex(j + 1).x - entd.Vertex(j).x
                                dy = entd.Vertex(j + 1).y - entd.Vertex(j).y
                                thp.Azimut(dx, dy, Azi)
                                l = Sqrt(dx * dx + dy * dy)    'lunghezza
                                For jj = 0 To l - lay.LineTypeScale Step lay.LineTypeScale
                                    pt.x = entd.Vertex(j).x + jj * Sin(Azi)
                                    pt.y = entd.Vertex(j).y + jj * Cos(Azi)
                                    DisegnaMotivoLinea(pt, tl, lay.LineTypeScale, Azi, e, penna, Orig)
                                Next
                                Select Case ta.TipoRacc
                                    Case 1
                                        If (l - jj) > Teta Then
                                            pt.x = entd.Vertex(j).x + (l - lay.LineTypeScale) * Sin(Azi)
                                            pt.y = entd.Vertex(j).y + (l - lay.LineTypeScale) * Cos(Azi)
                                            DisegnaMotivoLinea(pt, tl, lay.LineTypeScale, Azi, e, penna, Orig)
                                        End If

                                    Case 2
                                        If (l - jj) > Teta Then
                                            e.Graphics.DrawLine(penna, RealToPrinterX(entd.Vertex(j).x + jj * Sin(Azi), Orig.X), RealToPrinterY(entd.Vertex(j).y + jj * Cos(Azi), Orig.Y), _
                                                                                      RealToPrinterX(entd.Vertex(j).x + l * Sin(Azi), Orig.X), RealToPrinterY(entd.Vertex(j).y + l * Cos(Azi), Orig.Y))
                                        End If
                                    Case 3
                                        If (l - jj) > Teta Then
                                            pt.x = entd.Vertex(j).x + l * Sin(Azi)
                                            pt.y = entd.Vertex(j).y + l * Cos(Azi)
                                            DisegnaMotivoLinea(pt, tl, lay.LineTypeScale, Azi, e, penna, Orig)
                                        End If
                                End Select
                            Next
                        End If
                        H = entd.Vertex(0).z * FattUniMis * 4 * UniMisDist
                        If H > Teta And H < 3000 Then
                            Font = New Font(entd.StriNomi, H, FontStyle.Regular)
                            dx = entd.Vertex(2).x - entd.Vertex(1).x
                            dy = entd.Vertex(2).y - entd.Vertex(1).y
                            thp.Azimut(dx, dy, Azi)
                            e.Graphics.TranslateTransform(RealToPrinterX(entd.Vertex(1).x + entd.Vertex(0).x, Orig.X), RealToPrinterY(entd.Vertex(1).y + entd.Vertex(0).y, Orig.Y))
                            thp.AzimutToDirez(Azi)
                            e.Graphics.RotateTransform(Convert.ToSingle(Azi * 180 / Math.PI))
                            e.Graphics.DrawString(entd.Stri, Font, riempimento, 0, 0)
                            e.Graphics.ResetTransform()
                            Font.Dispose()
                        End If

                        'Cerchietto iniziale
                        dx = entd.Vertex(2).x - entd.Vertex(1).x
                        dy = entd.Vertex(2).y - entd.Vertex(1).y
                        thp.Azimut(dx, dy, Azi)
                        campitura.Dispose()
                        campitura = New SolidBrush(penna.Color)
                        ReDim Punti(3)
                        ' The start marker is an isosceles triangle with r = Vertex(0).z ×
                        ' CharFact. Its two base points sit 0.75r to each side of Vertex(1),
                        ' perpendicular to the first segment, and its tip sits 1.5r ahead, so it
                        ' points along the polyline.
                        Punti(0).X = RealToPrinterX(entd.Vertex(1).x + entd.Vertex(0).z * CharFact * 0.75 * Sin(Azi - Math.PI / 2), Orig.X)
                        Punti(0).Y = RealToPrinterY(entd.Vertex(1).y + entd.Vertex(0).z * CharFact * 0.75 * Cos(Azi - Math.PI / 2), Orig.Y)

                        Punti(1).X = RealToPrinterX(entd.Vertex(1).x + entd.Vertex(0).z * CharFact * 1.5 * Sin(Azi), Orig.X)
                        Punti(1).Y = RealToPrinterY(entd.Vertex(1).y + entd.Vertex(0).z * CharFact * 1.5 * Cos(Azi), Orig.Y)

                        Punti(2).X = RealToPrinterX(entd.Vertex(1).x + entd.Vertex(0).z * CharFact * 0.75 * Sin(Azi + Math.PI / 2), Orig.X)
                        Punti(2).Y = RealToPrinterY(entd.Vertex(1).y + entd.Vertex(0).z * CharFact * 0.75 * Cos(Azi + Math.PI / 2), Orig.Y)

                        Punti(3) = Punti(0)
                        e.Graphics.FillPolygon(campitura, Punti)    'disegna primitiva


                End Select
            End If
            'fine nd stampa
        Next

        'STAMPA I PUNTI TOPO
        n = puntitopo.GetCount
        ' DaStampare holds each point's label text after its placeholders have been replaced.
        Dim DaStampare As String

        For i = 1 To n
            Dim punto As CubeDoc.CubePuntoTopo = puntitopo.PointByIndex(i)
            Dim lay As Layer = layers.LayerByIndex(CType(punto.Layer, Integer))
            ' Only points on a visible layer with a non-empty Nome are printed.
            If lay.visibile And punto.Nome <> "" Then
                ' A zero pen width becomes 1 here, wider than the 0.1 minimum used for entities.
                ' Otherwise the width carries over from the last item printed unless print styles
                ' reset it.
                If penna.Width = 0 Then penna.Width = 1
                ' Text and symbol colours are chosen separately, each falling back to the layer
                ' colour when it is -1. With print styles, the text colour number sets the fill
                ' and the symbol colour number sets the pen.
                If punto.ColoreTxt = -1 Then
                    ColoreTxt = lay.colore
                    riempimento.Color = GlobalColorTable.ColorTable(lay.colore)
                Else
                    ColoreTxt = punto.ColoreTxt
                    riempimento.Color = GlobalColorTable.ColorTable(punto.ColoreTxt)
                End If
                If punto.ColoreSimb = -1 Then
                    ColoreSimb = lay.colore
                    penna.Color = GlobalColorTable.ColorTable(lay.colore)
                Else
                    ColoreSimb = punto.ColoreSimb
                    penna.Color = GlobalColorTable.ColorTable(punto.ColoreSimb)
                End If
                If op_stili.Checked Then
                    penna.Color = GlobalColorTable.ColorTable(ColorPrint(ColoreSimb))
                    penna.Width = Convert.ToSingle(WidthPrint(ColoreSimb) / 10)
                    riempimento.Color = GlobalColorTable.ColorTable(ColorPrint(ColoreTxt))
                    TipoCap = CapsPrint(ColoreSimb)
                    Select Case TipoCap
                        Case 0
                            penna.EndCap = Drawing2D.LineCap.Flat
                            penna.StartCap = Drawing2D.LineCap.Flat
                        Case 1
                            penna.EndCap = Drawing2D.LineCap.Square
                            penna.StartCap = Drawing2D.LineCap.Square
                        Case 2
                            penna.EndCap = Drawing2D.LineCap.Round
                            penna.StartCap = Drawing2D.LineCap.Round
                        Case 3
                            penna.EndCap = Drawing2D.LineCap.Triangle
                            penna.StartCap = Drawing2D.LineCap.Triangle
                    End Select
                    TipoJoin = JoinPrint(ColoreSimb)
                    Select Case TipoJoin
                        Case 0
                            penna.LineJoin = Drawing2D.LineJoin.Miter
                        Case 1
                            penna.LineJoin = Drawing2D.LineJoin.Bevel
                        Case 2
                            penna.LineJoin = Drawing2D.LineJoin.Round
                        Case 3
                            penna.LineJoin = Drawing2D.LineJoin.MiterClipped
                    End Select
                End If

                ' The symbol is drawn at the point's position. The label starts at that position
                ' plus OffsetX/OffsetY in world units.
                Me.DisegnaSimboloPuntoPrinter(punto, penna, punto.Pos.x, punto.Pos.y, Orig, e)
                ReDim Punti(0)
                Punti(0).X = RealToPrinterX(punto.Pos.x + punto.OffsetX, Orig.X)
                Punti(0).Y = RealToPrinterY(punto.Pos.y + punto.OffsetY, Orig.Y)
                ' costruzione della stringa di testo
                H = punto.HFont / 1000 * FattUniMis * 4 * UniMisDist
                Font = New Font(punto.NomeFont, H, FontStyle.Regular)

                ' Placeholders are replaced one after another. Coordinates and height are
                ' formatted to dec_coord decimals and the sqm values to dec_scarti. If an earlier
                ' replacement inserts text containing a later placeholder, that text is replaced
                ' as well.
                DaStampare = punto.Etichetta.Replace("[nome]", punto.Nome)
                DaStampare = DaStampare.Replace("[descrizione]", punto.Descrizione)
                DaStampare = DaStampare.Replace("[codice]", punto.Code)
                DaStampare = DaStampare.Replace("[coordx]", MyOutFormat(punto.Pos.x, dec_coord, 0))
                DaStampare = DaStampare.Replace("[coordy]", MyOutFormat(punto.Pos.y, dec_coord, 0))
                DaStampare = DaStampare.Replace("[quota]", MyOutFormat(punto.Pos.z, dec_coord, 0))
                DaStampare = DaStampare.Replace("[layer]", lay.Nome)
                DaStampare = DaStampare.Replace("[sqmx]", MyOutFormat(punto.sqmX, dec_scarti, 0))
                DaStampare = DaStampare.Replace("[sqmy]", MyOutFormat(punto.sqmY, dec_scarti, 0))
                DaStampare = DaStampare.Replace("[sqmz]", MyOutFormat(punto.sqmZ, dec_scarti, 0))
                ' Surface heights are looked up only when the label asks for them. On success,
                ' pointd.z prints as the design height and the point's z minus it as the
                ' difference, so 105.30 against 104.80 gives 0.50. If the lookup fails, both
                ' placeholders become empty.
                If DaStampare.IndexOf("[qtprogettodtm]") >= 0 Or DaStampare.IndexOf("[qtrossadtm]") >= 0 Then
                    pointd = punto.Pos
                    If QuotaDaFaccia3DSottostante(pointd) Then
                        DaStampare = DaStampare.Replace("[qtprogettodtm]", MyOutFormat(pointd.z, dec_coord, 0))
                        DaStampare = DaStampare.Replace("[qtrossadtm]", MyOutFormat(punto.Pos.z - pointd.z, dec_coord, 0))
                    Else
                        DaStampare = DaStampare.Replace("[qtprogettodtm]", "")
                        DaStampare = DaStampare.Replace("[qtrossadtm]", "")
                    End If
                End If
                ' The active-plane placeholders work the same way through their own lookup,
                ' independently of the DTM ones.
                If DaStampare.IndexOf("[qtprogettopiano]") >= 0 Or DaStampare.IndexOf("[qtrossapiano]") >= 0 Then
                    pointd = punto.Pos
                    If QuotaDaPianoAttivoSottostante(pointd) Then
                        DaStampare = DaStampare.Replace("[qtprogettopiano]", MyOutFormat(pointd.z, dec_coord, 0))
                        DaStampare = DaStampare.Replace("[qtrossapiano]", MyOutFormat(punto.Pos.z - pointd.z, dec_coord, 0))
                    Else
                        DaStampare = DaStampare.Replace("[qtprogettopiano]", "")
                        DaStampare = DaStampare.Replace("[qtrossapiano]", "")
                    End If
                End If

                ' estrai splits the label on CR-LF, returns the number of pieces and leaves them
                ' in var_global.StrEstr starting at index 0.
                nlinee = var_global.estrai(vbCrLf, DaStampare)
                If nlinee >= 1 Then
                    ' The first line prints at full size. A blank line is skipped without moving
                    ' the next line down.
                    If StrEstr(0).Trim <> "" Then
                        e.Graphics.DrawString(var_global.StrEstr(0), Font, riempimento, Punti(0))
                        ' The line advance is H/(UniMisDist×4)×1.35, which equals HFont/1000 ×
                        ' FattUniMis × 1.35. HFont 2000 with FattUniMis 1 advances 2.7 page units.
                        Punti(0).Y += CType(H / (UniMisDist * 4) * 1.35, Single)
                    End If
                End If
                If nlinee > 1 Then
                    ' Lines after the first use HFont reduced by 1, one thousandth of a unit
                    ' smaller. If that size is not positive, the full size is kept.
                    H = (punto.HFont - 1) / 1000 * FattUniMis * 4 * UniMisDist
                    If H <= 0 Then H = punto.HFont / 1000 * FattUniMis * 4 * UniMisDist
                    Font.Dispose()
                    Font = New Font(punto.NomeFont, H, FontStyle.Regular)
                    For j = 2 To nlinee
                        If StrEstr(j - 1).Trim <> "" Then
                            e.Graphics.DrawString(var_global.StrEstr(j - 1), Font, riempimento, Punti(0))
                            Punti(0).Y += CType(H / (UniMisDist * 4) * 1.35, Single)
                        End If
                    Next
                End If
                Font.Dispose()
            End If
        Next

        'stampa dei contorni
        n = Contorni.GetCount
        For i = 1 To n
            Dim cont As Contorno = Contorni.ContornoByIndex(i)
            ' A contour prints when its layer is visible and its Tipo is above 0. Each segment
            ' from j to j+1 takes its own style code, ColTl(j).
            If layers.LayerByIndex(cont.layer).visibile And cont.Tipo > 0 Then
                'Ho un layer visibile
                For j = 1 To cont.NumV - 1
                    ' Codes 1-3 give solid lines in colour 7, red and lime; 4-6 the same colours
                    ' dashed 8-on 8-off; 7-9 dotted 3-on 8-off; 10 blue; 11 magenta; any other
                    ' code solid colour 7. Dash entries are multiples of the pen width, which
                    ' carries over from the last item printed.
                    Select Case cont.ColTl(j)
                        Case 1
                            'Colore linea 
                            penna.Color = GlobalColorTable.ColorTable(7)
                            penna.DashStyle = Drawing2D.DashStyle.Solid
                        Case 2
                            penna.Color = Color.Red
                            penna.DashStyle = Drawing2D.DashStyle.Solid
                        Case 3
                            penna.Color = Color.Lime
                            penna.DashStyle = Drawing2D.DashStyle.Solid
                        Case 4
                            penna.Color = GlobalColorTable.ColorTable(7)
                            penna.DashStyle = Drawing2D.DashStyle.Custom
                            penna.DashPattern = New Single() {8, 8}
                        Case 5
                            penna.Color = Color.Red
                            penna.DashStyle = Drawing2D.DashStyle.Custom
                            penna.DashPattern = New Single() {8, 8}
                        Case 6
                            penna.Color = Color.Lime
                            penna.DashStyle = Drawing2D.DashStyle.Custom
                            penna.DashPattern = New Single() {8, 8}
                        Case 7
                            penna.Color = GlobalColorTable.ColorTable(7)
                            penna.DashStyle = Drawing2D.DashStyle.Custom
                            penna.DashPattern = New Single() {3, 8}
                        Case 8
                            penna.Color = Color.Red
                            penna.DashStyle = Drawing2D.DashStyle.Custom
                            penna.DashPattern = New Single() {3, 8}
                        Case 9
                            penna.Color = Color.Lime
                            penna.DashStyle = Drawing2D.DashStyle.Custom
                            penna.DashPattern = New Single() {3, 8}
                        Case 10
                            penna.Color = Color.Blue
                            penna.DashStyle = Drawing2D.DashStyle.Solid
                        Case 11
                            penna.Color = Color.Magenta
                            penna.DashStyle = Drawing2D.DashStyle.Solid
                        Case Else
                            penna.Color = GlobalColorTable.ColorTable(7)
                            penna.DashStyle = Drawing2D.DashStyle.Solid
                    End Select

                    e.Graphics.DrawLine(penna, RealToPrinterX(cont.vertex(j).x, Orig.X), RealToPrinterY(cont.vertex(j).y, Orig.Y), _
                                                RealToPrinterX(cont.vertex(j + 1).x, Orig.X), RealToPrinterY(cont.vertex(j + 1).y, Orig.Y))
                Next
                ' A Tipo 2 contour gets its name printed at the mean of vertices 1 to NumV-1. The
                ' last vertex is left out of the average.
                If cont.Tipo = 2 Then

                    'stampa del nome
                    dx = 0
                    dy = 0
                    For j = 1 To cont.NumV - 1
                        dx += cont.vertex(j).x
                        dy += cont.vertex(j).y
                    Next
                    dx = dx / (cont.NumV - 1)
                    dy = dy / (cont.NumV - 1)
                    ' The name uses a fixed height of 0.005 drawing units, scaled like other
                    ' texts. It prints only if that size lies between 0.1 and 3000.
                    H = CType(0.005 * FattUniMis * 4 * UniMisDist, Single)

                    Font = New Font("Arial", H, FontStyle.Regular)
                    If H > 0.1 And H < 3000 Then
                        riempimento.Color = Color.DarkGreen
                        e.Graphics.DrawString(cont.Nome, Font, riempimento, RealToPrinterX(dx, Orig.X), RealToPrinterY(dy, Orig.Y))
                    End If
                    Font.Dispose()
                End If
                ' Tipos 3 to 6 also fill the outline with a half-transparent colour at alpha 128:
                ' orange, white, gray and cyan respectively.
                If cont.Tipo = 3 Then
                    'Acquedotto
                    ReDim Punti(cont.NumV - 1)
                    For j = 1 To cont.NumV
                        Punti(j - 1).X = RealToPrinterX(cont.vertex(j).x, Orig.X)
                        Punti(j - 1).Y = RealToPrinterY(cont.vertex(j).y, Orig.Y)
                    Next j
                    campitura = New SolidBrush(Color.FromArgb(128, Color.Orange))
                    e.Graphics.FillPolygon(campitura, Punti)
                End If
                If cont.Tipo = 4 Then
                    'Sorgente
                    ReDim Punti(cont.NumV - 1)
                    For j = 1 To cont.NumV
                        Punti(j - 1).X = RealToPrinterX(cont.vertex(j).x, Orig.X)
                        Punti(j - 1).Y = RealToPrinterY(cont.vertex(j).y, Orig.Y)
                    Next j
                    campitura = New SolidBrush(Color.FromArgb(128, Color.White))
                    e.Graphics.FillPolygon(campitura, Punti)
                End If
                If cont.Tipo = 5 Then
                    'Fognatura
                    ReDim Punti(cont.NumV - 1)
                    For j = 1 To cont.NumV
                        Punti(j - 1).X = RealToPrinterX(cont.vertex(j).x, Orig.X)
                        Punti(j - 1).Y = RealToPrinterY(cont.vertex(j).y, Orig.Y)
                    Next j
                    campitura = New SolidBrush(Color.FromArgb(128, Color.Gray))
                    e.Graphics.FillPolygon(campitura, Punti)
                End If
                If cont.Tipo = 6 Then
                    'elettrico
                    ReDim Punti(cont.NumV - 1)
                    For j = 1 To cont.NumV
                        Punti(j - 1).X = RealToPrinterX(cont.vertex(j).x, Orig.X)
                        Punti(j - 1).Y = RealToPrinterY(cont.vertex(j).y, Orig.Y)
                    Next j
                    campitura = New SolidBrush(Color.FromArgb(128, Color.Cyan))
                    e.Graphics.FillPolygon(campitura, Punti)
                End If
            End If
        Next
        'libretto di misura
        If variabiliSchemaLibretto.StampaGPS Or variabiliSchemaLibretto.StampaPolare Then

            ' Booklet lines come from rito.LineeLibretto, starting at index 1. Each is drawn in
            ' its own colour with the pen width and dash style left by the previous items, and n
            ' is reused as the loop counter.
            Dim LineeLibretto() As LineeLib = rito.LineeLibretto 'LibrettoMisure

            If LineeLibretto.GetUpperBound(0) <> 0 Then
                For n = 1 To LineeLibretto.GetUpperBound(0)
                    penna.Color = GlobalColorTable.ColorTable(LineeLibretto(n).Colore)
                    e.Graphics.DrawLine(penna, RealToPrinterX(LineeLibretto(n).StartL.x, Orig.X), RealToPrinterY(LineeLibretto(n).StartL.y, Orig.Y), RealToPrinterX(LineeLibretto(n).EndL.x, Orig.X), RealToPrinterY(LineeLibretto(n).EndL.y, Orig.Y))
                Next
            End If
        End If
        ' Every pen and brush created here is disposed. thp and mappett are released by clearing
        ' their references.
        penna.Dispose()
        riempimento.Dispose()
        campitura.Dispose()
        penna1.Dispose()
        thp = Nothing
        mappett = Nothing
    End Sub


End Class

' Repaints the plan view into an off-screen Graphics in stacked layers: the raster background
' first, then the DEM when there is one, then the filled DTM map polygons, then the plan entities,
' each layer painted over the one before. DisegnaGrafica gets all its collaborators through one
' DisegnaGraficaParams passed by reference, and reads the active document's layer, line-type and
' entity tables plus shared values in var_global such as FattScreen, CharFact and Teta. For each
' entity on a visible layer it resolves thickness, colour and line type against the layer,
' rebuilds the working pen only when these change, converts real coordinates to screen through
' rito, skips geometry that falls off screen and branches on the entity type to the matching
' drawing code. Selected entities get an overlay and, depending on rito.VarCmdP, their notable
' points drawn by fGraf. The entity count written into ElemVista by a full draw sets how sparsely
' a later fast draw samples the entities.
Option Strict Off
Option Explicit On

Imports AppShared

Module mdl_DisegnaGrafica

    ''' <summary>
    ''' Everything one repaint needs, gathered in a single value; DisegnaGrafica takes it ByRef so
    ''' the ElemVista count it resets and increments is still there in the caller's copy afterwards.
    ''' </summary>
    Public Structure DisegnaGraficaParams
        ''' <summary>
        ''' Draws the raster and DEM layers, the notable points of selected entities and, while the
        ''' "rastergeoallin" command is active, the lengths of selected lines.
        ''' </summary>
        Dim fGraf As GrafPianta
        ''' <summary>
        ''' Target of every drawing call in this module; rotated text ends with ResetTransform, so
        ''' any transform set on it before the call does not survive the repaint.
        ''' </summary>
        Dim BufferGraphic As System.Drawing.Graphics
        ''' <summary>
        ''' True selects a sampled draw whose stride comes from ElemVista, with ElemVista left
        ''' untouched; False visits every entity and recounts ElemVista. It is also forwarded to
        ''' DisegnaRaster and DisegnaDEM.
        ''' </summary>
        Dim Fast As Boolean
        Dim NoVideo As Boolean
        ''' <summary>
        ''' Only its BackColor is read, for the opaque text background brush and for the selection
        ''' pen.
        ''' </summary>
        Dim surface As System.Windows.Forms.PictureBox
        ''' <summary>
        ''' Forwarded unchanged to fGraf.DisegnaRaster together with RasterBordo.
        ''' </summary>
        Dim ZoomRasON As Boolean
        Dim RasterBordo As Boolean
        ''' <summary>
        ''' Supplies the real-to-screen conversions, the off-screen and GDI-range tests, pen and
        ''' brush building, text rectangles, and settings read here such as VarCmdP, DimFontTB,
        ''' CurvePoli, TriangleFill and NascondiFacce3D.
        ''' </summary>
        Dim rito As rito
        ''' <summary>
        ''' Number of entities actually drawn by the last full repaint: set to 0 and counted up when
        ''' Fast is False, only read, to choose the sampling stride, when Fast is True.
        ''' </summary>
        Dim ElemVista As Integer
        ''' <summary>
        ''' When True the pen width is the entity's own Spessore, or the layer's when the entity
        ''' holds -1; when False every entity gets width 1.
        ''' </summary>
        Dim SpessoriVideo As Boolean
        ''' <summary>
        ''' Also supplies Azimut and AzimutToDirez for the leader texts and arrowheads, and is
        ''' passed to LunghezzaLineeGeoref.
        ''' </summary>
        Dim fCAD As ThpCAD 'Serve per l'orientamento del testo

    End Structure

    ''' <summary>
    ''' Draws the whole plan into params.BufferGraphic in one pass: background layers first, then a
    ''' single loop over the entity table with a Select Case on Tipo, each entity wrapped in its own
    ''' Try so one failure costs only that entity. Pen, brush, graphics paths and shared brushes are
    ''' created once up front, reused and re-coloured across entities, and disposed at the end.
    ''' </summary>
    Public Sub DisegnaGrafica(ByRef params As DisegnaGraficaParams)
        ' The layer, line-type and entity tables are taken from the active document once and used
        ' for the whole repaint: l for layer lookup and visibility, lt for line-type lookup, ed
        ' for reading entities by index.
        Dim doc = getActiveDocument()
        Dim l = doc.GetLayers()
        Dim pt = doc.GetPuntiTopo()
        Dim lt = doc.GetLineTable()
        Dim ed = doc.GetEntDisPianta()


        Dim i As Integer
        Dim ii As Integer
        Dim Co(2) As PointF ' definisce il poligono che individua un triangolo
        Dim PenWork As System.Drawing.Pen

        Dim SpCor As Short
        Dim TLiPen As Short
        Dim VertRett(4) As CubeDoc.Types.co2d
        Dim LastPW As Short 'Utilizzato per controllare se la penna deve essere sostituita o meno (impedisce di ricrearla se ha gia le caratteristiche suddette) 
        Dim ColCor As Short
        Dim ColLay As Short
        Dim TLiCor As Short
        Dim TLiLay As Short
        Dim X1, Y1, X2, Y2 As Single
        Dim LastLt As Short
        Dim UbVertici As Integer
        Dim Na As Single
        Dim difX, difY, myAngle As Double
        Dim Visibile As Boolean

        Dim spessPen As Short

        Dim myBoundRect As SizeF
        myBoundRect = New SizeF()

        ' Line-type count narrowed to Short and passed to every MakePenBrush call; a count above
        ' Short.MaxValue makes this CType throw before any entity is drawn, since it sits outside
        ' the per-entity Try.
        SpCor = CType(lt.GetCount, Short)

        ' Raster goes first so that DEM, DTM and entities all paint over it.
        params.fGraf.DisegnaRaster(params.BufferGraphic, params.Fast, params.ZoomRasON, params.RasterBordo)

        ' Paints the surface's own background colour under texts marked opaque (types 10 and 12),
        ' hiding whatever was drawn beneath them.
        Dim BackBrush As New SolidBrush(params.surface.BackColor)
        ' Starts as white at alpha 64, but its Color is reassigned before every use: alpha 64 of
        ' the pen colour for face fills, the full pen colour for arrowheads and symbol fills, so
        ' each user must set the colour first.
        Dim whiteSemiBrush As New SolidBrush(Color.FromArgb(64, Color.White))

        ' myGrPath is reset and refilled for each hatch with pattern lines, and reset again in the
        ' OutOfMemoryException handler so a partly built path is not carried into the next hatch.
        Dim myGrPath As New Drawing2D.GraphicsPath()
        Dim myGrPath1 As New Drawing2D.GraphicsPath()

        ' Wide dotted pen in the background colour: drawn over a selected entity, its
        ' background-coloured dots cut through the stroke beneath, which is how selection is
        ' shown.
        Dim penSel As New Pen(params.surface.BackColor)
        penSel.Width = 5

        penSel.DashStyle = Drawing2D.DashStyle.Dot

        ' Thin grey dotted pen for secondary guides: the control polygon of curves when CurvePoli
        ' is on and the frame around selected texts.
        Dim penRaster As New Pen(Color.Gray)
        penRaster.Width = 1
        penRaster.DashStyle = Drawing2D.DashStyle.Dot
        Dim FontPlot As System.Drawing.Font

        Dim BrushWork As SolidBrush

        ' PenWork and BrushWork start at colour-table entry 6, but the -2 sentinels set before the
        ' entity loop make MakePenBrush rebuild them for the first entity that draws.
        PenWork = New Pen(GlobalColorTable.GlobalColorTable.ColorTable(6))

        PenWork.Width = 1

        BrushWork = New SolidBrush(GlobalColorTable.GlobalColorTable.ColorTable(6))
        Dim myPen As Drawing.Pen = New Pen(GlobalColorTable.GlobalColorTable.ColorTable(6))

        ' ThpDEM slot 0 does not count, so the DEM is drawn only when at least one slot above 0
        ' exists; BrushWork is lent to DisegnaDEM.
        If var_global.ThpDEM.GetUpperBound(0) > 0 Then
            params.fGraf.DisegnaDEM(params.BufferGraphic, BrushWork, params.Fast)
        End If

        ' DISEGNO TUTTI I VERTICI DELLA MAPPA DTM
        '-------------------------------------------
        Dim myLay As CubeDoc.Types.Layer

        Dim myPoly() As PointF
        Dim vettP() As PointF
        Dim vettT() As PointF
        ' MappaDTM is read from index 1, so an upper bound above 0 means at least one polygon; the
        ' whole block is also skipped while the LayerMappa layer is hidden.
        If var_global.MappaDTM.GetUpperBound(0) > 0 And l.IsLayerVisible(var_global.LayerMappa) Then

            For i = 1 To var_global.MappaDTM.GetUpperBound(0)
                ' Vertices 1..NumV are stored at 0..NumV-1; with NumV 0 the array is empty, showIt
                ' stays False and nothing is filled.
                ReDim myPoly(var_global.MappaDTM(i).NumV - 1)
                Dim showIt As Boolean
                showIt = False

                ' stampo tutti i vertici della polilinea
                For j As Integer = 1 To var_global.MappaDTM(i).NumV
                    myPoly(j - 1).X = params.rito.RealToScreenX(var_global.MappaDTM(i).Vertex(j).X)
                    myPoly(j - 1).Y = params.rito.RealToScreenY(var_global.MappaDTM(i).Vertex(j).Y)

                    ' Only the edges between consecutive vertices are tested, not the closing edge
                    ' back to vertex 1: with 4 vertices, edges 1-2, 2-3 and 3-4 decide whether the
                    ' polygon is filled.
                    If j > 1 Then
                        'disegno se almeno 1 segmento
                        If Not params.rito.OutOfScreen(myPoly(j - 2).X, myPoly(j - 2).Y, myPoly(j - 1).X, myPoly(j - 1).Y, False) Then
                            showIt = True
                        End If
                    End If
                Next
                If showIt Then
                    ' BrushWork's colour is overwritten for each polygon; this does not reach the
                    ' entities, because the -2 sentinels below force MakePenBrush to run before
                    ' the first entity fills or draws.
                    BrushWork.Color = var_global.MappaDTM(i).Colore
                    params.BufferGraphic.FillPolygon(BrushWork, myPoly)
                End If
            Next
        End If

        ' DISEGNO LE ENTITA DELLA PIANTA

        Dim IncentiveEntity As Integer = ed.GetCount
        ' Sampling stride for the entity loop: 1 draws everything, larger values visit only every
        ' Incentive-th entity so a crowded drawing repaints quickly in fast mode.
        Dim Incentive As Integer
        ' The stride grows with the count from the last full draw. Example: ElemVista 150000 gives
        ' 4, so the loop visits entities 1, 5, 9 and so on; 3,000,000 gives 60; a count of 0 or
        ' less falls in the first branch and gives 1.
        If params.Fast Then
            If params.ElemVista <= 50000 Then
                Incentive = 1
            ElseIf params.ElemVista > 50000 And params.ElemVista <= 100000 Then
                Incentive = 2
            ElseIf params.ElemVista > 100000 And params.ElemVista <= 200000 Then
                Incentive = 4
            ElseIf params.ElemVista > 200000 And params.ElemVista <= 400000 Then
                Incentive = 8
            ElseIf params.ElemVista > 400000 And params.ElemVista <= 800000 Then
                Incentive = 12
            ElseIf params.ElemVista > 800000 And params.ElemVista <= 1200000 Then
                Incentive = 20
            ElseIf params.ElemVista > 1200000 And params.ElemVista <= 2400000 Then
                Incentive = 40
            ElseIf params.ElemVista > 2400000 Then
                Incentive = 60
            End If
        Else
            ' A full draw visits every entity and restarts the count from 0; each branch below
            ' adds one for every entity it actually draws.
            Incentive = 1
            params.ElemVista = 0
        End If
        ' Pen cache sentinels: LastPW, ColLay and TLiLay hold the width, colour and line type the
        ' current pen was built for, and -2 makes the first comparison differ so the pen is built
        ' fresh. LastLt plays the same part for the filled hatches.
        LastPW = -2
        ColLay = -2
        TLiLay = -2
        LastLt = -2
        ' Entity indices run from 1 to the table count; with a stride of 4 and 10 entities the
        ' loop reads 1, 5 and 9.
        For i = 1 To IncentiveEntity Step Incentive
            Dim ActualTyp As CubeDoc.Types.Disegno = ed.EntDisPiantaByIndex(i)

            ' The entity's Layer value indexes the layer table; entities on hidden layers, and
            ' those whose Tipo is 0 or less, are skipped without drawing or counting.
            myLay = l.LayerByIndex(ActualTyp.Layer)
            If myLay.visibile And ActualTyp.Tipo > 0 Then
                ' The value -1 in the entity's thickness, colour or line type means "take it from
                ' the layer". Example: Colore -1 on a layer whose colour is 3 gives ColCor 3;
                ' Colore 5 gives 5 whatever the layer says.
                If params.SpessoriVideo Then
                    If ActualTyp.Spessore = -1 Then
                        spessPen = myLay.spessore
                    Else
                        spessPen = ActualTyp.Spessore
                    End If
                Else
                    spessPen = 1 'Passo di default dei vettori
                End If
                If ActualTyp.Colore = -1 Then
                    ColCor = myLay.colore
                Else
                    ColCor = ActualTyp.Colore
                End If
                If ActualTyp.TipoLin = -1 Then
                    TLiCor = myLay.tipo_linea
                Else
                    TLiCor = ActualTyp.TipoLin
                End If
                ' One Try per entity: an exception inside any case stops only the current entity
                ' and the loop goes on with the next.
                Try
                    Select Case ActualTyp.Tipo
                        ' Type 1, a two-point line from Vertex(1) to Vertex(2); nothing is drawn
                        ' or counted when OutOfScreen reports the segment off the view.
                        Case 1
                            '--------------------------------------
                            '------          LINEA       ----------
                            '--------------------------------------

                            Dim pX1, pY1, pX2, pY2 As Single

                            pX1 = params.rito.RealToScreenX(ActualTyp.Vertex(1).X)
                            pY1 = params.rito.RealToScreenY(ActualTyp.Vertex(1).Y)
                            pX2 = params.rito.RealToScreenX(ActualTyp.Vertex(2).X)
                            pY2 = params.rito.RealToScreenY(ActualTyp.Vertex(2).Y)

                            If params.rito.OutOfScreen(pX1, pY1, pX2, pY2, True) Then

                            Else

                                ' Counted only in a full draw, and only after the off-screen test,
                                ' so ElemVista reflects what was visible rather than the table
                                ' size.
                                If Not params.Fast Then
                                    params.ElemVista += 1
                                End If
                                ' The pen is rebuilt only when width, colour or line type differ
                                ' from what it was last built for; the cache variables go into
                                ' MakePenBrush together with the entity, and it is their values,
                                ' not spessPen, ColCor and TLiCor directly, that the next
                                ' comparison reads.
                                If LastPW <> spessPen Or ColLay <> ColCor Or TLiLay <> TLiCor Then
                                    'Verifica che serve cambiare le caratteristiche della penna
                                    params.rito.MakePenBrush(PenWork, BrushWork, ActualTyp, SpCor, TLiPen, LastPW, ColLay, TLiLay)
                                End If

                                ' aggiunta 20 aprile 2010
                                ' se non riesce a trovare la linetype nominale lo fa solido

                                If lt.LineTypeByIndex(TLiPen).MultiCaps Then

                                    ' Line types flagged MultiCaps are drawn by
                                    ' DisegnaLineeConMotivo from the entity's own coordinates; the
                                    ' others as one plain DrawLine between the converted
                                    ' endpoints. TLiPen, as last handed through MakePenBrush,
                                    ' picks the line-type entry.
                                    params.rito.DisegnaLineeConMotivo(params.BufferGraphic, ActualTyp, PenWork, TLiPen)
                                Else

                                    params.BufferGraphic.DrawLine(PenWork, pX1, pY1, pX2, pY2)
                                End If
                                ' Selection is drawn on top of the normal stroke with penSel over
                                ' the same endpoints.
                                If ActualTyp.Sel Then
                                    params.BufferGraphic.DrawLine(penSel, pX1, pY1, pX2, pY2)
                                    ' VarCmdP selects the extra for a selected line: empty draws
                                    ' its notable points, "rastergeoallin" draws its length using
                                    ' font size DimFontTB, and any other command value leaves only
                                    ' the dotted overlay.
                                    If params.rito.VarCmdP = "" Then
                                        'HO DUE OGGETTI ACCOMUNATI: GrafPianta E RITO
                                        params.fGraf.PuntiNotevoliEnt(i, params.BufferGraphic)
                                    ElseIf params.rito.VarCmdP = "rastergeoallin" Then
                                        params.fGraf.LunghezzaLineeGeoref(i, params.fCAD, params.rito.DimFontTB, params.BufferGraphic)
                                    End If

                                End If
                            End If

                        ' Type 2 entities match this case and fall through with nothing drawn and
                        ' no ElemVista count.
                        Case 2
                            '--------------------------------------
                            '------          PUNTO       ----------
                            '--------------------------------------

                        Case 3
                            '--------------------------------------
                            '------          CERCHIO     ----------
                            '--------------------------------------
                            If ActualTyp.Vertex(2).X > var_global.Teta Then
                                ' Circle: Vertex(1) is the centre and Vertex(2).X the radius, and
                                ' the outer test draws it only when the radius exceeds
                                ' var_global.Teta. There is no OutOfScreen test; the pixel-size
                                ' bounds below are the only screen check.
                                If Not params.Fast Then
                                    params.ElemVista += 1
                                End If
                                ' Same pen-cache test as for lines; every drawing branch below
                                ' repeats it before using PenWork or BrushWork.
                                If LastPW <> spessPen Or ColLay <> ColCor Or TLiLay <> TLiCor Then
                                    'Verifica che serve cambiare le caratteristiche della penna
                                    params.rito.MakePenBrush(PenWork, BrushWork, ActualTyp, SpCor, TLiPen, LastPW, ColLay, TLiLay)
                                End If

                                'AGGIUNTA 20 APRILE 2010
                                'SE NON RIUSCE A TROVARE LA LINETYPE NOMINALE LO FA SOLIDO
                                '----------------------------------------------------------
                                If lt.LineTypeByIndex(TLiPen).MultiCaps Then
                                    ' A MultiCaps pattern can't follow a curve here, so the pen is
                                    ' made solid; setting TLiLay to 0 makes the cache disagree
                                    ' with the next entity's line type unless that is also 0, so
                                    ' the solid override is rebuilt away instead of leaking into a
                                    ' dashed entity.
                                    PenWork.DashStyle = Drawing2D.DashStyle.Solid
                                    TLiLay = 0
                                End If
                                ' Drawn only when the radius on screen is between 1 and 100000
                                ' pixels. Example: radius 0.05 at FattScreen 10 is 0.5 pixels and
                                ' is skipped; radius 2 at FattScreen 10 is 20 pixels and drawn.
                                If ActualTyp.Vertex(2).X * var_global.FattScreen > 1 And ActualTyp.Vertex(2).X * var_global.FattScreen < 100000 Then
                                    If TLiLay = 0 Then
                                        ' The bounding square's corner comes from the real point
                                        ' (centre X − r, centre Y + r) and its side is the
                                        ' diameter times FattScreen. Example: centre (10,20), r 2,
                                        ' FattScreen 5 gives corner from (8,22) and a 20-pixel
                                        ' square.
                                        params.BufferGraphic.DrawEllipse(PenWork, params.rito.RealToScreenX(ActualTyp.Vertex(1).X - ActualTyp.Vertex(2).X), _
                                        params.rito.RealToScreenY(ActualTyp.Vertex(1).Y + ActualTyp.Vertex(2).X), CType(ActualTyp.Vertex(2).X * 2 * var_global.FattScreen, Single), CType(ActualTyp.Vertex(2).X * 2 * var_global.FattScreen, Single))
                                    Else
                                        params.BufferGraphic.DrawEllipse(PenWork, params.rito.RealToScreenX(ActualTyp.Vertex(1).X - ActualTyp.Vertex(2).X), _
                                        params.rito.RealToScreenY(ActualTyp.Vertex(1).Y + ActualTyp.Vertex(2).X), CType(ActualTyp.Vertex(2).X * 2 * var_global.FattScreen, Single), CType(ActualTyp.Vertex(2).X * 2 * var_global.FattScreen, Single))
                                    End If
                                    ' The selected circle is redrawn with penSel on the same
                                    ' square, within the same pixel-size bounds as the normal
                                    ' stroke.
                                    If ActualTyp.Sel Then

                                        params.BufferGraphic.DrawEllipse(penSel, params.rito.RealToScreenX(ActualTyp.Vertex(1).X - ActualTyp.Vertex(2).X), _
                                          params.rito.RealToScreenY(ActualTyp.Vertex(1).Y + ActualTyp.Vertex(2).X), CType(ActualTyp.Vertex(2).X * 2 * var_global.FattScreen, Single), CType(ActualTyp.Vertex(2).X * 2 * var_global.FattScreen, Single))
                                        If params.rito.VarCmdP = "" Then
                                            params.fGraf.PuntiNotevoliEnt(i, params.BufferGraphic)
                                        End If

                                    End If
                                End If

                            End If
                        ' Type 4, an arc: Vertex(1) is the centre, Vertex(2).X the radius, and
                        ' Vertex(2).Y and Vertex(2).Z the angles in radians; like the circle it is
                        ' gated by Teta, with no OutOfScreen test.
                        Case 4
                            '--------------------------------------
                            '------          ARCO        ----------
                            '--------------------------------------
                            If ActualTyp.Vertex(2).X > var_global.Teta Then
                                If Not params.Fast Then
                                    params.ElemVista += 1
                                End If
                                If LastPW <> spessPen Or ColLay <> ColCor Or TLiLay <> TLiCor Then
                                    'Verifica che serve cambiare le caratteristiche della penna
                                    params.rito.MakePenBrush(PenWork, BrushWork, ActualTyp, SpCor, TLiPen, LastPW, ColLay, TLiLay)
                                End If

                                'AGGIUNTA 20 APRILE 2010
                                'SE NON RIUSCE A TROVARE LA LINETYPE NOMINALE LO FA SOLIDO
                                '----------------------------------------------------------
                                If lt.LineTypeByIndex(TLiPen).MultiCaps Then
                                    ' Same solid override as for circles; TLiLay 0 also selects
                                    ' the first drawing branch below.
                                    PenWork.DashStyle = Drawing2D.DashStyle.Solid
                                    TLiLay = 0
                                End If
                                ' A solid pen always draws the arc; a patterned pen draws it only
                                ' when the radius exceeds 1 pixel. Angles go from radians to
                                ' degrees as the GDI+ start and sweep: Vertex(2).Y = π/2 starts at
                                ' 90°, Vertex(2).Z = π sweeps 180°.
                                If TLiLay = 0 Then

                                    params.BufferGraphic.DrawArc(PenWork, params.rito.RealToScreenX(ActualTyp.Vertex(1).X - ActualTyp.Vertex(2).X), _
                                        params.rito.RealToScreenY(ActualTyp.Vertex(1).Y + ActualTyp.Vertex(2).X), CType(ActualTyp.Vertex(2).X * 2 * var_global.FattScreen, Single), _
                                        CType(ActualTyp.Vertex(2).X * 2 * var_global.FattScreen, Single), CType(ActualTyp.Vertex(2).Y * 180 / Math.PI, Single), CType(ActualTyp.Vertex(2).Z * 180 / Math.PI, Single))
                                ElseIf ActualTyp.Vertex(2).X * var_global.FattScreen > 1 Then
                                    params.BufferGraphic.DrawArc(PenWork, params.rito.RealToScreenX(ActualTyp.Vertex(1).X - ActualTyp.Vertex(2).X), _
                                       params.rito.RealToScreenY(ActualTyp.Vertex(1).Y + ActualTyp.Vertex(2).X), CType(ActualTyp.Vertex(2).X * 2 * var_global.FattScreen, Single), _
                                       CType(ActualTyp.Vertex(2).X * 2 * var_global.FattScreen, Single), CType(ActualTyp.Vertex(2).Y * 180 / Math.PI, Single), CType(ActualTyp.Vertex(2).Z * 180 / Math.PI, Single))
                                End If
                                If ActualTyp.Sel Then
                                    ' The selection overlay needs a radius between 3 and 100000
                                    ' pixels, but the notable points below are drawn for any
                                    ' selected arc.
                                    If ActualTyp.Vertex(2).X * var_global.FattScreen > 3 And ActualTyp.Vertex(2).X * var_global.FattScreen < 100000 Then
                                        params.BufferGraphic.DrawArc(penSel, params.rito.RealToScreenX(ActualTyp.Vertex(1).X - ActualTyp.Vertex(2).X), _
                                         params.rito.RealToScreenY(ActualTyp.Vertex(1).Y + ActualTyp.Vertex(2).X), CType(ActualTyp.Vertex(2).X * 2 * var_global.FattScreen, Single), _
                                         CType(ActualTyp.Vertex(2).X * 2 * var_global.FattScreen, Single), CType(ActualTyp.Vertex(2).Y * 180 / Math.PI, Single), CType(ActualTyp.Vertex(2).Z * 180 / Math.PI, Single))
                                    End If

                                    If params.rito.VarCmdP = "" Then
                                        params.fGraf.PuntiNotevoliEnt(i, params.BufferGraphic)
                                    End If
                                End If


                            End If
                        ' Type 5, a single pixel at Vertex(1), drawn as a 2×2 square filled with
                        ' BrushWork at the converted point.
                        Case 5
                            '--------------------------------------
                            '------          PIXEL       ----------
                            '--------------------------------------
                            X1 = params.rito.RealToScreenX(ActualTyp.Vertex(1).X)
                            Y1 = params.rito.RealToScreenY(ActualTyp.Vertex(1).Y)
                            ' The second corner is one pixel right and below, giving OutOfScreen a
                            ' tiny segment to test instead of a bare point.
                            X2 = params.rito.RealToScreenX(ActualTyp.Vertex(1).X) + 1
                            Y2 = params.rito.RealToScreenY(ActualTyp.Vertex(1).Y) + 1

                            If Not params.rito.OutOfScreen(X1, Y1, X2, Y2, False) Then
                                If Not params.Fast Then
                                    params.ElemVista += 1
                                End If
                                If LastPW <> spessPen Or ColLay <> ColCor Or TLiLay <> TLiCor Then
                                    'Verifica che serve cambiare le caratteristiche della penna
                                    params.rito.MakePenBrush(PenWork, BrushWork, ActualTyp, SpCor, TLiPen, LastPW, ColLay, TLiLay)
                                End If

                                ' The dash style is forced solid and TLiLay reset to 0 for every
                                ' pixel entity, so the next entity with a non-zero line type
                                ' rebuilds its pen.
                                PenWork.DashStyle = Drawing2D.DashStyle.Solid
                                TLiLay = 0
                                params.BufferGraphic.FillRectangle(BrushWork, X1, Y1, 2, 2)
                                If ActualTyp.Sel Then
                                    ' Selection is a one-pixel diagonal stroke with the wide
                                    ' penSel, enough to cover the square.
                                    params.BufferGraphic.DrawLine(penSel, params.rito.RealToScreenX(ActualTyp.Vertex(1).X), params.rito.RealToScreenY(ActualTyp.Vertex(1).Y), _
                                        params.rito.RealToScreenX(ActualTyp.Vertex(1).X) + 1, params.rito.RealToScreenY(ActualTyp.Vertex(1).Y) + 1)
                                    If params.rito.VarCmdP = "" Then
                                        params.fGraf.PuntiNotevoliEnt(i, params.BufferGraphic)
                                    End If
                                End If
                            End If

                        ' Type 6, a spline through Vertex(1)..Vertex(Num); Vertex(0).X holds the
                        ' tension and Flag chooses open or closed.
                        Case 6
                            '--------------------------------------
                            '------          CURVA       ----------
                            '--------------------------------------
                            ReDim vettP(ActualTyp.Num - 1)

                            ' The curve counts as visible when any segment between consecutive
                            ' control points passes OutOfScreen; the spline itself can bulge past
                            ' these segments.
                            Visibile = False
                            For ii = 1 To ActualTyp.Num

                                vettP(ii - 1).X = params.rito.RealToScreenX(ActualTyp.Vertex(ii).X)
                                vettP(ii - 1).Y = params.rito.RealToScreenY(ActualTyp.Vertex(ii).Y)

                                If ii > 1 Then
                                    'disegno se almeno 1 segmento
                                    If Not params.rito.OutOfScreen(vettP(ii - 2).X, vettP(ii - 2).Y, vettP(ii - 1).X, vettP(ii - 1).Y, False) Then
                                        Visibile = True
                                    End If
                                End If

                            Next

                            If Visibile Then
                                If Not params.Fast Then
                                    params.ElemVista += 1
                                End If
                                If LastPW <> spessPen Or ColLay <> ColCor Or TLiLay <> TLiCor Then
                                    'Verifica che serve cambiare le caratteristiche della penna
                                    params.rito.MakePenBrush(PenWork, BrushWork, ActualTyp, SpCor, TLiPen, LastPW, ColLay, TLiLay)
                                End If

                                If lt.LineTypeByIndex(TLiPen).MultiCaps Then
                                    PenWork.DashStyle = Drawing2D.DashStyle.Solid
                                    TLiLay = 0
                                End If

                                ' With CurvePoli on, the control polygon is drawn first in dotted
                                ' grey, under the spline.
                                If params.rito.CurvePoli Then
                                    params.BufferGraphic.DrawLines(penRaster, vettP)
                                End If

                                ' Flag 0 draws an open cardinal spline; any other value draws a
                                ' closed one, after the last control point is removed because
                                ' DrawClosedCurve already joins the last point back to the first.
                                If ActualTyp.Flag = 0 Then
                                    params.BufferGraphic.DrawCurve(PenWork, vettP, CType(ActualTyp.Vertex(0).X, Single))
                                Else
                                    ' Example: Num 5 gives indices 0..4, cut to 0..3; the
                                    ' shortened array stays for the selection overlay below, so
                                    ' both draws use the same points.
                                    ReDim Preserve vettP(vettP.GetUpperBound(0) - 1)
                                    params.BufferGraphic.DrawClosedCurve(PenWork, vettP, CType(ActualTyp.Vertex(0).X, Single), Drawing2D.FillMode.Alternate)
                                End If

                                If ActualTyp.Sel Then
                                    ' An exception while drawing the selection skips straight to
                                    ' the next entity, so the notable points are not drawn and the
                                    ' outer handlers never see it.
                                    Try
                                        If ActualTyp.Flag = 0 Then
                                            params.BufferGraphic.DrawCurve(penSel, vettP, CType(ActualTyp.Vertex(0).X, Single))
                                        Else
                                            params.BufferGraphic.DrawClosedCurve(penSel, vettP, CType(ActualTyp.Vertex(0).X, Single), Drawing2D.FillMode.Alternate)
                                        End If
                                    Catch exCurva As Exception
                                        Continue For
                                    End Try
                                    If params.rito.VarCmdP = "" Then
                                        params.fGraf.PuntiNotevoliEnt(i, params.BufferGraphic)
                                    End If
                                End If
                            End If

                        ' Type 7, a hatch; it is counted in ElemVista before any screen test, and
                        ' TipoLin chooses the mode: above 0 pattern lines, 0 a solid fill, -1 a
                        ' radial gradient, -2 a linear gradient. Other negative values draw
                        ' nothing but are still counted.
                        Case 7
                            '--------------------------------------
                            '------         HATCH        ----------
                            '--------------------------------------
                            If Not params.Fast Then
                                params.ElemVista += 1
                            End If
                            If LastPW <> spessPen Or ColLay <> ColCor Or TLiLay <> TLiCor Then
                                'Verifica che serve cambiare le caratteristiche della penna
                                params.rito.MakePenBrush(PenWork, BrushWork, ActualTyp, SpCor, TLiPen, LastPW, ColLay, TLiLay)
                            End If

                            ' Pattern lines are always drawn solid, with TLiLay 0 forcing a pen
                            ' rebuild for the next patterned entity.
                            If ActualTyp.TipoLin > 0 Then ' A PIACERE
                                PenWork.DashStyle = Drawing2D.DashStyle.Solid
                                TLiLay = 0

                                UbVertici = ActualTyp.Vertex.GetUpperBound(0)

                                ' Emptied first so the segments of earlier hatches do not build up
                                ' in the shared path.
                                myGrPath.Reset()

                                ' The pattern segments follow the first Num vertices as pairs
                                ' (Num+1, Num+2), (Num+3, Num+4) and so on up to the array bound,
                                ' each added as its own closed figure. Example: Num 4 and upper
                                ' bound 10 give segments 5-6, 7-8 and 9-10.
                                For ii = (ActualTyp.Num + 1) To UbVertici Step 2
                                    myGrPath.AddLine(params.rito.RealToScreenX(ActualTyp.Vertex(ii).X), params.rito.RealToScreenY(ActualTyp.Vertex(ii).Y), _
                                    params.rito.RealToScreenX(ActualTyp.Vertex(ii + 1).X), params.rito.RealToScreenY(ActualTyp.Vertex(ii + 1).Y))

                                    myGrPath.CloseFigure()
                                Next

                                params.BufferGraphic.DrawPath(PenWork, myGrPath)

                                If ActualTyp.Sel Then
                                    params.BufferGraphic.DrawPath(penSel, myGrPath)
                                    If params.rito.VarCmdP = "" Then
                                        params.fGraf.PuntiNotevoliEnt(i, params.BufferGraphic)
                                    End If
                                End If

                            ElseIf ActualTyp.TipoLin = 0 Then
                                ' è un trapeh
                                If LastLt <> ActualTyp.Vertex(0).Y Then
                                    ' Filled hatches also rebuild the brush whenever Vertex(0).Y
                                    ' differs from the previous filled hatch's value, held in
                                    ' LastLt, besides the usual pen-cache test.
                                    params.rito.MakePenBrush(PenWork, BrushWork, ActualTyp, SpCor, TLiPen, LastPW, ColLay, TLiLay)
                                End If
                                ' LastLt is a Short, so Vertex(0).Y is converted before it is
                                ' stored; the next filled hatch compares against this converted
                                ' value.
                                LastLt = CType(ActualTyp.Vertex(0).Y, Short)

                                ' The boundary is Vertex(1)..Vertex(Num), converted into vettT in
                                ' order for FillPolygon.
                                ReDim vettT(ActualTyp.Num - 1)
                                For ii = 1 To ActualTyp.Num
                                    vettT(ii - 1).X = params.rito.RealToScreenX(ActualTyp.Vertex(ii).X)
                                    vettT(ii - 1).Y = params.rito.RealToScreenY(ActualTyp.Vertex(ii).Y)
                                Next
                                params.BufferGraphic.FillPolygon(BrushWork, vettT)
                                If ActualTyp.Sel Then
                                    ' Selected fills get a grey cross-hatch over them whose
                                    ' background has alpha 1, so the fill beneath still shows
                                    ' through.
                                    Dim BrushSel As New Drawing2D.HatchBrush(Drawing2D.HatchStyle.Cross, Color.Gray, Color.FromArgb(1, 255, 255, 255))
                                    params.BufferGraphic.FillPolygon(BrushSel, vettT)
                                    If params.rito.VarCmdP = "" Then
                                        params.fGraf.PuntiNotevoliEnt(i, params.BufferGraphic)
                                    End If
                                    BrushSel.Dispose()
                                End If
                            ElseIf ActualTyp.TipoLin = -1 Then
                                ' è un gradient trapeh
                                If LastLt <> ActualTyp.Vertex(0).Y Then
                                    params.rito.MakePenBrush(PenWork, BrushWork, ActualTyp, SpCor, TLiPen, LastPW, ColLay, TLiLay)
                                End If
                                LastLt = CType(ActualTyp.Vertex(0).Y, Short)

                                ReDim vettT(ActualTyp.Num - 1)
                                For ii = 1 To ActualTyp.Num
                                    vettT(ii - 1).X = params.rito.RealToScreenX(ActualTyp.Vertex(ii).X)
                                    vettT(ii - 1).Y = params.rito.RealToScreenY(ActualTyp.Vertex(ii).Y)
                                Next
                                ' Radial gradient over the boundary: BrushWork's colour at the
                                ' centre, and at the edge the table colour whose index is in
                                ' Vertex(0).Z.
                                Dim myGrpB As New System.Drawing.Drawing2D.PathGradientBrush(vettT)
                                Dim myCol(0) As Color
                                ii = CType(ActualTyp.Vertex(0).Z, Short)
                                ' The index is clamped to the table: values outside 0..255 use 7.
                                ' Example: Vertex(0).Z 300 gives index 7, 12 gives 12. ii is free
                                ' here because the boundary loop has finished.
                                If ii < 0 Or ii > 255 Then ii = 7
                                myCol(0) = GlobalColorTable.GlobalColorTable.ColorTable(ii)
                                myGrpB.CenterColor = BrushWork.Color
                                myGrpB.SurroundColors = myCol
                                params.BufferGraphic.FillPolygon(myGrpB, vettT)
                                myGrpB.Dispose()
                                If ActualTyp.Sel Then
                                    Dim BrushSel1 As New Drawing2D.HatchBrush(Drawing2D.HatchStyle.Cross, Color.Gray, Color.FromArgb(1, 255, 255, 255))
                                    params.BufferGraphic.FillPolygon(BrushSel1, vettT)
                                    If params.rito.VarCmdP = "" Then
                                        params.fGraf.PuntiNotevoliEnt(i, params.BufferGraphic)
                                    End If
                                    BrushSel1.Dispose()
                                End If
                            ElseIf ActualTyp.TipoLin = -2 Then
                                ' è un poly trapeh
                                If LastLt <> ActualTyp.Vertex(0).Y Then
                                    ' Same brush rebuild rule as the other filled hatches, keyed
                                    ' on Vertex(0).Y through LastLt.
                                    params.rito.MakePenBrush(PenWork, BrushWork, ActualTyp, SpCor, TLiPen, LastPW, ColLay, TLiLay)
                                End If
                                LastLt = CType(ActualTyp.Vertex(0).Y, Short)

                                ReDim vettT(ActualTyp.Num - 1)
                                For ii = 1 To ActualTyp.Num
                                    vettT(ii - 1).X = params.rito.RealToScreenX(ActualTyp.Vertex(ii).X)
                                    vettT(ii - 1).Y = params.rito.RealToScreenY(ActualTyp.Vertex(ii).Y)
                                Next
                                ii = CType(ActualTyp.Vertex(0).Z, Short)
                                If ii < 0 Or ii > 255 Then ii = 7
                                Dim myCol As Color = GlobalColorTable.GlobalColorTable.ColorTable(ii)
                                ' Linear gradient over the polygon's bounding rectangle from
                                ' RettangoloPoli, from BrushWork's colour to the table colour, at
                                ' the angle in Vertex(0).X taken in degrees, without angle
                                ' scaling.
                                Dim myGrpB As New System.Drawing.Drawing2D.LinearGradientBrush(params.rito.RettangoloPoli(vettT), BrushWork.Color, myCol, CType(ActualTyp.Vertex(0).X, Single), False)
                                params.BufferGraphic.FillPolygon(myGrpB, vettT)
                                myGrpB.Dispose()
                                If ActualTyp.Sel Then
                                    Dim BrushSel2 As New Drawing2D.HatchBrush(Drawing2D.HatchStyle.Cross, Color.Gray, Color.FromArgb(1, 255, 255, 255))
                                    params.BufferGraphic.FillPolygon(BrushSel2, vettT)
                                    If params.rito.VarCmdP = "" Then
                                        params.fGraf.PuntiNotevoliEnt(i, params.BufferGraphic)
                                    End If
                                    BrushSel2.Dispose()
                                End If
                            End If

                        ' Type 8, a polyline through Vertex(1)..Vertex(Num).
                        Case 8
                            '--------------------------------------
                            '-----         POLILINEA       --------
                            '--------------------------------------

                            ReDim vettP(ActualTyp.Num - 1)

                            ' stampo tutti i vertici della polilinea
                            Visibile = False
                            For ii = 1 To ActualTyp.Num

                                vettP(ii - 1).X = params.rito.RealToScreenX(ActualTyp.Vertex(ii).X)
                                vettP(ii - 1).Y = params.rito.RealToScreenY(ActualTyp.Vertex(ii).Y)

                                ' Off-screen segments whose endpoints fall outside the GDI
                                ' coordinate range are collapsed: before any segment is visible
                                ' the earlier point takes the later one's place, afterwards the
                                ' later point takes the earlier one's. Example: A and B far off, C
                                ' and D on screen: the A-B test moves B into slot 0, B-C and C-D
                                ' set Visibile, and DrawLines then gets B, B, C, D.
                                If ii > 1 Then
                                    'disegno se almeno 1 segmento
                                    If Not params.rito.OutOfScreen(vettP(ii - 2).X, vettP(ii - 2).Y, vettP(ii - 1).X, vettP(ii - 1).Y, True) Then
                                        Visibile = True
                                    ElseIf Not Visibile Then
                                        If params.rito.PointOutGDI(vettP(ii - 2)) Or params.rito.PointOutGDI(vettP(ii - 1)) Then
                                            'Nessun punto visibile
                                            vettP(ii - 2) = vettP(ii - 1)

                                        End If
                                    Else
                                        If params.rito.PointOutGDI(vettP(ii - 2)) Or params.rito.PointOutGDI(vettP(ii - 1)) Then
                                            'Nessun punto visibile
                                            vettP(ii - 1) = vettP(ii - 2)

                                        End If
                                    End If
                                End If

                            Next


                            ' Nothing is drawn or counted unless at least one segment was found on
                            ' screen.
                            If Visibile Then
                                If Not params.Fast Then
                                    params.ElemVista += 1
                                End If
                                If LastPW <> spessPen Or ColLay <> ColCor Or TLiLay <> TLiCor Then
                                    'Verifica che serve cambiare le caratteristiche della penna
                                    params.rito.MakePenBrush(PenWork, BrushWork, ActualTyp, SpCor, TLiPen, LastPW, ColLay, TLiLay)
                                End If

                                ' Only the plain DrawLines path uses the collapsed vettP;
                                ' DisegnaLineeConMotivo draws from the entity's own vertices.
                                If lt.LineTypeByIndex(TLiPen).MultiCaps = False Then

                                    params.BufferGraphic.DrawLines(PenWork, vettP)

                                Else
                                    params.rito.DisegnaLineeConMotivo(params.BufferGraphic, ActualTyp, PenWork, TLiPen)

                                End If

                                ' Selection redraws each on-screen segment with penSel and labels
                                ' vertices with their number in a grey font of size DimFontTB, 5
                                ' pixels right and 2 down from the vertex.
                                If ActualTyp.Sel Then
                                    FontPlot = New Font("Arial", params.rito.DimFontTB, FontStyle.Regular)
                                    For j As Integer = 1 To (ActualTyp.Num - 1)

                                        If Not params.rito.OutOfScreen(vettP(j - 1).X, vettP(j - 1).Y, vettP(j).X, vettP(j).Y, True) Then
                                            params.BufferGraphic.DrawLine(penSel, vettP(j - 1).X, vettP(j - 1).Y, vettP(j).X, vettP(j).Y)
                                        End If
                                        ' Labels appear only when the polyline has 500 vertices or
                                        ' fewer; the loop ends at Num − 1, so the last vertex gets
                                        ' no label.
                                        If ActualTyp.Num <= 500 Then
                                            params.BufferGraphic.DrawString(j.ToString.Trim, FontPlot, Brushes.Gray, vettP(j - 1).X + 5, vettP(j - 1).Y + 2)
                                        End If
                                    Next
                                    FontPlot.Dispose()
                                    If params.rito.VarCmdP = "" Then
                                        params.fGraf.PuntiNotevoliEnt(i, params.BufferGraphic)
                                    End If
                                End If

                            End If

                        ' Type 9, a triangular face on Vertex(1)..Vertex(3); nothing at all is
                        ' drawn or counted while NascondiFacce3D is set.
                        Case 9
                            '--------------------------------------
                            '-----              FACCIA       --------
                            '--------------------------------------
                            'Se richiesto nascondi le faccie
                            If Not params.rito.NascondiFacce3D Then

                                ' Co holds the three converted corners.
                                Visibile = False
                                For ii = 1 To 3
                                    Co(ii - 1).X = params.rito.RealToScreenX(ActualTyp.Vertex(ii).X)
                                    Co(ii - 1).Y = params.rito.RealToScreenY(ActualTyp.Vertex(ii).Y)
                                Next
                                ' The face is visible when any of its three edges passes
                                ' OutOfScreen.
                                If Not params.rito.OutOfScreen(Co(0).X, Co(0).Y, Co(1).X, Co(1).Y, False) Or Not params.rito.OutOfScreen(Co(1).X, Co(1).Y, Co(2).X, Co(2).Y, False) Or Not params.rito.OutOfScreen(Co(0).X, Co(0).Y, Co(2).X, Co(2).Y, False) Then
                                    Visibile = True 'Controlla che il triangolo non sia fuori campo
                                End If

                                If Visibile Then
                                    If Not params.Fast Then
                                        params.ElemVista += 1
                                    End If
                                    If LastPW <> spessPen Or ColLay <> ColCor Or TLiLay <> TLiCor Then
                                        'Verifica che serve cambiare le caratteristiche della penna
                                        params.rito.MakePenBrush(PenWork, BrushWork, ActualTyp, SpCor, TLiPen, LastPW, ColLay, TLiLay)
                                    End If


                                    'AGGIUNTA 20 APRILE 2010
                                    'SE NON RIUSCE A TROVARE LA LINETYPE NOMINALE LO FA SOLIDO
                                    '----------------------------------------------------------
                                    If lt.LineTypeByIndex(TLiPen).MultiCaps Then
                                        PenWork.DashStyle = Drawing2D.DashStyle.Solid
                                        TLiLay = 0
                                    End If

                                    ' The outline is always drawn; the fill is optional.
                                    params.BufferGraphic.DrawPolygon(PenWork, Co)
                                    'HO DECISO DI NON DRENARE Più IL Trastullo Apportato per le 3D in quanto le nuove potenti macchine
                                    'supportano riempimenti veloci
                                    If params.rito.TriangleFill Then
                                        ' With TriangleFill the face is filled with the current
                                        ' pen colour at alpha 64, a quarter-opaque wash over what
                                        ' lies beneath.
                                        whiteSemiBrush.Color = Color.FromArgb(64, PenWork.Color)
                                        params.BufferGraphic.FillPolygon(whiteSemiBrush, Co)
                                    End If
                                    If ActualTyp.Sel Then

                                        ' The selection outlines edges 1-2 and 2-3 here; after the
                                        ' loop X2, Y2 still hold vertex 3, so setting X1, Y1 to
                                        ' vertex 1 closes the triangle with edge 1-3.
                                        For ii = 1 To 2
                                            X1 = params.rito.RealToScreenX(ActualTyp.Vertex(ii).X)
                                            Y1 = params.rito.RealToScreenY(ActualTyp.Vertex(ii).Y)
                                            X2 = params.rito.RealToScreenX(ActualTyp.Vertex(ii + 1).X)
                                            Y2 = params.rito.RealToScreenY(ActualTyp.Vertex(ii + 1).Y)
                                            If Not params.rito.OutOfScreen(X1, Y1, X2, Y2, True) Then
                                                params.BufferGraphic.DrawLine(penSel, X1, Y1, X2, Y2)
                                            End If
                                        Next
                                        X1 = params.rito.RealToScreenX(ActualTyp.Vertex(1).X)
                                        Y1 = params.rito.RealToScreenY(ActualTyp.Vertex(1).Y)

                                        If Not params.rito.OutOfScreen(X1, Y1, X2, Y2, True) Then
                                            params.BufferGraphic.DrawLine(penSel, X1, Y1, X2, Y2)
                                        End If
                                        If params.rito.VarCmdP = "" Then
                                            params.fGraf.PuntiNotevoliEnt(i, params.BufferGraphic)
                                        End If

                                    End If
                                End If
                            End If

                        ' Type 10, a text: Vertex(1) is the insertion point, Vertex(2).X the
                        ' height, Vertex(2).Y the angle in radians, Vertex(2).Z the opaque flag,
                        ' Vertex(0) the measured size. It is counted in ElemVista before the
                        ' screen test.
                        Case 10
                            '--------------------------------------
                            '------         ENTITY TEXT     --------
                            '--------------------------------------
                            If Not params.Fast Then
                                params.ElemVista += 1
                            End If
                            If LastPW <> spessPen Or ColLay <> ColCor Or TLiLay <> TLiCor Then
                                'Verifica che serve cambiare le caratteristiche della penna
                                params.rito.MakePenBrush(PenWork, BrushWork, ActualTyp, SpCor, TLiPen, LastPW, ColLay, TLiLay)
                            End If

                            ' Font size is height × CharFact × FattScreen. Example: height 2.5,
                            ' CharFact 1 and FattScreen 4 give 10.
                            Na = CType(ActualTyp.Vertex(2).X * var_global.CharFact * var_global.FattScreen, Single)

                            Dim QX1, QY1, QX2, QY2 As Single

                            ' The screen test uses the baseline from the insertion point with
                            ' length Vertex(0).X, the width stored by the last measurement, toward
                            ' angle Vertex(2).Y + π/2; sine gives the X offset and cosine the Y
                            ' offset.
                            QX1 = params.rito.RealToScreenX(ActualTyp.Vertex(1).X)
                            QY1 = params.rito.RealToScreenY(ActualTyp.Vertex(1).Y)
                            QX2 = params.rito.RealToScreenX(ActualTyp.Vertex(1).X + ActualTyp.Vertex(0).X * Math.Sin(ActualTyp.Vertex(2).Y + Math.PI / 2))
                            QY2 = params.rito.RealToScreenY(ActualTyp.Vertex(1).Y + ActualTyp.Vertex(0).X * Math.Cos(ActualTyp.Vertex(2).Y + Math.PI / 2))


                            If params.rito.OutOfScreen(QX1, QY1, QX2, QY2, False) Then

                            Else

                                ' Sizes of 0.8 or less, or 3000 or more, are not rendered as text;
                                ' the else branch draws the baseline line instead.
                                If Na > 0.8 And Na < 3000 Then ' ridondante : solo per controllo in caso di lettura da condiviso

                                    FontPlot = New Font(ActualTyp.StriNomi, Na)
                                    params.rito.ImpostaFont(FontPlot, ActualTyp, Na)
                                    ' The measured size is written back into Vertex(0) in real
                                    ' units. Example: 120 × 30 pixels at FattScreen 4 gives 30 ×
                                    ' 7.5. This must come before RettangoloTesto, which receives
                                    ' the updated entity.
                                    myBoundRect = params.BufferGraphic.MeasureString(ActualTyp.Stri, FontPlot) ' compensa errori in corretto riconoscimento dimensione testi 095
                                    ActualTyp.Vertex(0).X = myBoundRect.Width / var_global.FattScreen ' lunghezza stringa proiettata su asse-x
                                    ActualTyp.Vertex(0).Y = myBoundRect.Height / var_global.FattScreen

                                    ' Vertex(2).Z = 1 marks an opaque text: its rectangle from
                                    ' RettangoloTesto is filled with the surface colour first,
                                    ' hiding what lies under the text.
                                    If ActualTyp.Vertex(2).Z = 1 Then
                                        params.rito.RettangoloTesto(ActualTyp, VertRett) ' compensa errori in corretto riconoscimento dimensione testi 095
                                        'solo se opaco coprente
                                        ReDim myPoly(4)
                                        For ii = 1 To 4
                                            myPoly(ii - 1).X = params.rito.RealToScreenX(VertRett(ii).X)
                                            myPoly(ii - 1).Y = params.rito.RealToScreenY(VertRett(ii).Y)

                                        Next
                                        ' The fifth point repeats the first so the rectangle is
                                        ' closed.
                                        myPoly(4) = myPoly(0)

                                        params.BufferGraphic.FillPolygon(BackBrush, myPoly)

                                    End If

                                    ' The origin moves to the insertion point shifted by 1.2 ×
                                    ' height × CharFact along the angle, the axes are rotated by
                                    ' the angle in degrees, and the string is drawn at the new
                                    ' origin.
                                    params.BufferGraphic.TranslateTransform(params.rito.RealToScreenX(ActualTyp.Vertex(1).X + ActualTyp.Vertex(2).X * var_global.CharFact * 1.2 * Math.Sin(ActualTyp.Vertex(2).Y)), _
                                                                            params.rito.RealToScreenY(ActualTyp.Vertex(1).Y + ActualTyp.Vertex(2).X * var_global.CharFact * 1.2 * Math.Cos(ActualTyp.Vertex(2).Y)))
                                    params.BufferGraphic.RotateTransform(CType(ActualTyp.Vertex(2).Y * 180 / Math.PI, Single))
                                    params.BufferGraphic.DrawString(ActualTyp.Stri, FontPlot, BrushWork, 0, 0)
                                    ' Resetting right away keeps the rotation from reaching later
                                    ' entities; the same reset is done in the OutOfMemoryException
                                    ' handler.
                                    params.BufferGraphic.ResetTransform()
                                    FontPlot.Dispose()

                                    ' Selected text gets its rectangle outlined with the dotted
                                    ' grey pen rather than penSel.
                                    If ActualTyp.Sel Then
                                        params.rito.RettangoloTesto(ActualTyp, VertRett) ' compensa errori in corretto riconoscimento dimensione testi 095
                                        ReDim myPoly(4)
                                        For ii = 1 To 4
                                            myPoly(ii - 1).X = params.rito.RealToScreenX(VertRett(ii).X)
                                            myPoly(ii - 1).Y = params.rito.RealToScreenY(VertRett(ii).Y)

                                        Next
                                        myPoly(4) = myPoly(0)

                                        params.BufferGraphic.DrawLines(penRaster, myPoly)
                                        If params.rito.VarCmdP = "" Then
                                            params.fGraf.PuntiNotevoliEnt(i, params.BufferGraphic)
                                        End If
                                    End If

                                Else

                                    ' Text too small or too large to render is shown as a line
                                    ' along its baseline with the last stored width, drawn with
                                    ' the entity's pen.
                                    params.BufferGraphic.DrawLine(PenWork, params.rito.RealToScreenX(ActualTyp.Vertex(1).X), params.rito.RealToScreenY(ActualTyp.Vertex(1).Y), params.rito.RealToScreenX(ActualTyp.Vertex(1).X + ActualTyp.Vertex(0).X * _
                                              Math.Sin(ActualTyp.Vertex(2).Y + Math.PI / 2)), params.rito.RealToScreenY(ActualTyp.Vertex(1).Y + ActualTyp.Vertex(0).X * Math.Cos(ActualTyp.Vertex(2).Y + Math.PI / 2)))

                                End If
                            End If


                        ' Type 11, a two-point leader from Vertex(1) to Vertex(2) with text and an
                        ' arrowhead at each end; Vertex(0).X and .Y hold the text offset,
                        ' Vertex(0).Z the text height.
                        Case 11
                            '--------------------------------------
                            '---------- MULTILEADER  --------------
                            '--------------------------------------

                            ' controllo se dentro schermo: errore in caso di stringa MULTILINEA !!!!!!
                            Dim Mtx1, MtY1, MtX2, MtY2 As Single

                            Mtx1 = params.rito.RealToScreenX(ActualTyp.Vertex(1).X)
                            MtY1 = params.rito.RealToScreenY(ActualTyp.Vertex(1).Y)
                            MtX2 = params.rito.RealToScreenX(ActualTyp.Vertex(2).X)
                            MtY2 = params.rito.RealToScreenY(ActualTyp.Vertex(2).Y)

                            ' Nothing is drawn or counted when the leader segment is off screen.
                            If params.rito.OutOfScreen(Mtx1, MtY1, MtX2, MtY2, True) Then

                            Else

                                If Not params.Fast Then
                                    params.ElemVista += 1
                                End If
                                If LastPW <> spessPen Or ColLay <> ColCor Or TLiLay <> TLiCor Then
                                    'Verifica che serve cambiare le caratteristiche della penna
                                    params.rito.MakePenBrush(PenWork, BrushWork, ActualTyp, SpCor, TLiPen, LastPW, ColLay, TLiLay)
                                End If
                                ' aggiunta 20 aprile 2010
                                ' se non riesce a trovare la linetype nominale lo fa solido

                                If lt.LineTypeByIndex(TLiPen).MultiCaps = False Then
                                    params.BufferGraphic.DrawLine(PenWork, Mtx1, MtY1, MtX2, MtY2)
                                Else
                                    params.rito.DisegnaLineeConMotivo(params.BufferGraphic, ActualTyp, PenWork, TLiPen)
                                End If

                                ' The text size comes from Vertex(0).Z, with the same 0.8..3000
                                ' window as plain text, but there is no fallback line here.
                                Na = CType(ActualTyp.Vertex(0).Z * var_global.CharFact * var_global.FattScreen, Single)

                                If Na > 0.8 And Na < 3000 Then

                                    FontPlot = New Font(ActualTyp.StriNomi, Na, FontStyle.Regular)
                                    difX = ActualTyp.Vertex(2).X - ActualTyp.Vertex(1).X
                                    difY = ActualTyp.Vertex(2).Y - ActualTyp.Vertex(1).Y
                                    ' myAngle is read back from Azimut. For azimuths in [0, π) the
                                    ' text starts at Vertex(2) plus the offset; otherwise it
                                    ' starts at Vertex(1) minus the offset and the angle is turned
                                    ' by π, keeping the text direction in the same half-turn
                                    ' whichever way the leader was drawn.
                                    params.fCAD.Azimut(difX, difY, myAngle)
                                    If myAngle >= 0 And myAngle < Math.PI Then
                                        params.BufferGraphic.TranslateTransform(params.rito.RealToScreenX(ActualTyp.Vertex(2).X + ActualTyp.Vertex(0).X), _
                                                                                params.rito.RealToScreenY(ActualTyp.Vertex(2).Y + ActualTyp.Vertex(0).Y))
                                    Else
                                        myAngle = myAngle - Math.PI
                                        params.BufferGraphic.TranslateTransform(params.rito.RealToScreenX(ActualTyp.Vertex(1).X - ActualTyp.Vertex(0).X), _
                                                                                params.rito.RealToScreenY(ActualTyp.Vertex(1).Y - ActualTyp.Vertex(0).Y))
                                    End If

                                    ' The azimuth goes through AzimutToDirez before the
                                    ' radian-to-degree conversion for RotateTransform.
                                    params.fCAD.AzimutToDirez(myAngle)
                                    params.BufferGraphic.RotateTransform(CType(myAngle * 180 / Math.PI, Single))
                                    params.BufferGraphic.DrawString(ActualTyp.Stri, FontPlot, BrushWork, 0, 0)
                                    params.BufferGraphic.ResetTransform()
                                    FontPlot.Dispose()

                                End If


                                ' The azimuth is recomputed because the text branch may have
                                ' turned myAngle by π and passed it through AzimutToDirez.
                                difX = ActualTyp.Vertex(2).X - ActualTyp.Vertex(1).X
                                difY = ActualTyp.Vertex(2).Y - ActualTyp.Vertex(1).Y


                                params.fCAD.Azimut(difX, difY, myAngle)

                                ' Arrowheads are filled with the pen colour at the pen's own
                                ' alpha, using the shared brush.
                                whiteSemiBrush.Color = PenWork.Color
                                ReDim myPoly(3)

                                ' With s = 1.5 × Vertex(0).Z × CharFact, the first point lies s
                                ' from Vertex(1) along the azimuth and the other two lie s from it
                                ' at azimuth + 60° and + 120°, giving an equilateral triangle.
                                ' Example: s 1 and azimuth 0 give (0,1), (0.866,1.5) and
                                ' (0.866,0.5) relative to Vertex(1) in real units.
                                myPoly(0).X = params.rito.RealToScreenX(ActualTyp.Vertex(1).X + ActualTyp.Vertex(0).Z * var_global.CharFact * 1.5 * Math.Sin(myAngle))
                                myPoly(0).Y = params.rito.RealToScreenY(ActualTyp.Vertex(1).Y + ActualTyp.Vertex(0).Z * var_global.CharFact * 1.5 * Math.Cos(myAngle))
                                myPoly(1).X = params.rito.RealToScreenX(ActualTyp.Vertex(1).X + ActualTyp.Vertex(0).Z * var_global.CharFact * 1.5 * Math.Sin(myAngle) + _
                                                                        ActualTyp.Vertex(0).Z * var_global.CharFact * 1.5 * Math.Sin(myAngle + Math.PI / 3))
                                myPoly(1).Y = params.rito.RealToScreenY(ActualTyp.Vertex(1).Y + ActualTyp.Vertex(0).Z * var_global.CharFact * 1.5 * Math.Cos(myAngle) + _
                                                                        ActualTyp.Vertex(0).Z * var_global.CharFact * 1.5 * Math.Cos(myAngle + Math.PI / 3))
                                myPoly(2).X = params.rito.RealToScreenX(ActualTyp.Vertex(1).X + ActualTyp.Vertex(0).Z * var_global.CharFact * 1.5 * Math.Sin(myAngle) + _
                                                     ActualTyp.Vertex(0).Z * var_global.CharFact * 1.5 * Math.Sin(myAngle + Math.PI * 2 / 3))
                                myPoly(2).Y = params.rito.RealToScreenY(ActualTyp.Vertex(1).Y + ActualTyp.Vertex(0).Z * var_global.CharFact * 1.5 * Math.Cos(myAngle) + _
                                                                        ActualTyp.Vertex(0).Z * var_global.CharFact * 1.5 * Math.Cos(myAngle + Math.PI * 2 / 3))
                                myPoly(3) = myPoly(0)
                                params.BufferGraphic.FillPolygon(whiteSemiBrush, myPoly)

                                ' The second arrowhead looks back along the leader: the azimuth is
                                ' turned by π and brought back under 2π. Example: 1.5π becomes
                                ' 2.5π, then 0.5π.
                                myAngle += Math.PI
                                If myAngle > 2 * Math.PI Then
                                    myAngle -= 2 * Math.PI
                                End If
                                ' Same construction mirrored with −120° and −60°; with s 1 and
                                ' original azimuth 0 the points relative to Vertex(2) are (0,−1),
                                ' (0.866,−0.5) and (0.866,−1.5), on the same side as the first
                                ' arrowhead.
                                myPoly(0).X = params.rito.RealToScreenX(ActualTyp.Vertex(2).X + ActualTyp.Vertex(0).Z * var_global.CharFact * 1.5 * Math.Sin(myAngle))
                                myPoly(0).Y = params.rito.RealToScreenY(ActualTyp.Vertex(2).Y + ActualTyp.Vertex(0).Z * var_global.CharFact * 1.5 * Math.Cos(myAngle))
                                myPoly(1).X = params.rito.RealToScreenX(ActualTyp.Vertex(2).X + ActualTyp.Vertex(0).Z * var_global.CharFact * 1.5 * Math.Sin(myAngle) + _
                                                                        ActualTyp.Vertex(0).Z * var_global.CharFact * 1.5 * Math.Sin(myAngle - Math.PI * 2 / 3))
                                myPoly(1).Y = params.rito.RealToScreenY(ActualTyp.Vertex(2).Y + ActualTyp.Vertex(0).Z * var_global.CharFact * 1.5 * Math.Cos(myAngle) + _
                                                                        ActualTyp.Vertex(0).Z * var_global.CharFact * 1.5 * Math.Cos(myAngle - Math.PI * 2 / 3))
                                myPoly(2).X = params.rito.RealToScreenX(ActualTyp.Vertex(2).X + ActualTyp.Vertex(0).Z * var_global.CharFact * 1.5 * Math.Sin(myAngle) + _
                                                     ActualTyp.Vertex(0).Z * var_global.CharFact * 1.5 * Math.Sin(myAngle - Math.PI / 3))
                                myPoly(2).Y = params.rito.RealToScreenY(ActualTyp.Vertex(2).Y + ActualTyp.Vertex(0).Z * var_global.CharFact * 1.5 * Math.Cos(myAngle) + _
                                                                        ActualTyp.Vertex(0).Z * var_global.CharFact * 1.5 * Math.Cos(myAngle - Math.PI / 3))
                                myPoly(3) = myPoly(0)
                                params.BufferGraphic.FillPolygon(whiteSemiBrush, myPoly)


                                ' Selection draws penSel over the leader segment; the arrowheads
                                ' and text get no overlay.
                                If ActualTyp.Sel Then
                                    ' controllo se dentro schermo: errore in caso di stringa MULTILINEA !!!!!!
                                    If Not params.rito.OutOfScreen(Mtx1, MtY1, MtX2, MtY2, True) Then

                                        params.BufferGraphic.DrawLine(penSel, Mtx1, MtY1, MtX2, MtY2)
                                    End If

                                    If params.rito.VarCmdP = "" Then
                                        params.fGraf.PuntiNotevoliEnt(i, params.BufferGraphic)
                                    End If
                                End If
                            End If
                        ' Type 12, a dimension: three segments on vertex pairs 1-2, 3-4 and 5-6,
                        ' end marks, and its measured text at Vertex(9) with angle Vertex(11).X.
                        ' It is counted in ElemVista even when every segment is off screen.
                        Case 12
                            '--------------------------------------
                            '-----              QUOTATURA    --------
                            '--------------------------------------

                            If Not params.Fast Then
                                params.ElemVista += 1
                            End If
                            If LastPW <> spessPen Or ColLay <> ColCor Or TLiLay <> TLiCor Then
                                'Verifica che serve cambiare le caratteristiche della penna
                                params.rito.MakePenBrush(PenWork, BrushWork, ActualTyp, SpCor, TLiPen, LastPW, ColLay, TLiLay)
                            End If

                            ' Each on-screen segment is drawn as it is tested; the end marks and
                            ' text follow only if at least one was drawn.
                            Visibile = False ' serve per rendere visibile solo se almeno uno dei 3 segmenti è visibile

                            For ii = 1 To 6 Step 2

                                X1 = params.rito.RealToScreenX(ActualTyp.Vertex(ii).X)
                                Y1 = params.rito.RealToScreenY(ActualTyp.Vertex(ii).Y)
                                X2 = params.rito.RealToScreenX(ActualTyp.Vertex(ii + 1).X)
                                Y2 = params.rito.RealToScreenY(ActualTyp.Vertex(ii + 1).Y)

                                If params.rito.OutOfScreen(X1, Y1, X2, Y2, False) Then
                                Else
                                    params.BufferGraphic.DrawLine(PenWork, X1, Y1, X2, Y2)
                                    Visibile = True
                                End If
                            Next

                            If Visibile Then

                                params.rito.DisegnaTerminazioniQuotatura(ActualTyp, BrushWork, PenWork, params.BufferGraphic)

                                ' Text size from Vertex(10).X, with the same 0.8..3000 window as
                                ' plain text.
                                Dim Nb As Single = CType(ActualTyp.Vertex(10).X * var_global.CharFact * var_global.FattScreen, Single)

                                If Nb > 0.8 And Nb < 3000 Then ' ridondante : solo per controllo in caso di lettura da condiviso


                                    FontPlot = New Font(ActualTyp.StriNomi, Nb, FontStyle.Regular)
                                    ' The string from StringaQuotatura is measured and its size
                                    ' stored in Vertex(12) in real units, before RettangoloTesto
                                    ' reads the entity, exactly as for plain text.
                                    myBoundRect = params.BufferGraphic.MeasureString(params.rito.StringaQuotatura(ActualTyp), FontPlot) ' compensa errori in corretto riconoscimento dimensione testi 095
                                    ActualTyp.Vertex(12).X = myBoundRect.Width / var_global.FattScreen ' lunghezza stringa proiettata su asse-x
                                    ActualTyp.Vertex(12).Y = myBoundRect.Height / var_global.FattScreen ' lunghezza stringa proiettata su asse-y 

                                    ' Vertex(11).Y = 1 marks the dimension text opaque, filled
                                    ' with the surface colour under its rectangle.
                                    If ActualTyp.Vertex(11).Y = 1 Then
                                        params.rito.RettangoloTesto(ActualTyp, VertRett) ' compensa errori in corretto riconoscimento dimensione testi 095
                                        ReDim myPoly(4)
                                        For ii = 1 To 4
                                            myPoly(ii - 1).X = params.rito.RealToScreenX(VertRett(ii).X)
                                            myPoly(ii - 1).Y = params.rito.RealToScreenY(VertRett(ii).Y)
                                        Next
                                        myPoly(4) = myPoly(0) ' definizione di poly chiuso
                                        'solo se opaco coprente
                                        params.BufferGraphic.FillPolygon(BackBrush, myPoly)
                                    End If

                                    ' Rotated drawing at the anchor, followed by a reset so the
                                    ' transform does not reach later entities.
                                    params.BufferGraphic.TranslateTransform(params.rito.RealToScreenX(ActualTyp.Vertex(9).X), params.rito.RealToScreenY(ActualTyp.Vertex(9).Y))
                                    params.BufferGraphic.RotateTransform(CType(ActualTyp.Vertex(11).X * 180 / Math.PI, Single))
                                    params.BufferGraphic.DrawString(params.rito.StringaQuotatura(ActualTyp), FontPlot, BrushWork, 0, 0)
                                    params.BufferGraphic.ResetTransform()
                                    FontPlot.Dispose()
                                Else

                                    ' Out-of-range sizes draw a line from the anchor with the last
                                    ' stored width, at angle Vertex(11).X + π/2.
                                    params.BufferGraphic.DrawLine(PenWork, params.rito.RealToScreenX(ActualTyp.Vertex(9).X), params.rito.RealToScreenY(ActualTyp.Vertex(9).Y), params.rito.RealToScreenX(ActualTyp.Vertex(9).X + ActualTyp.Vertex(12).X * _
                                              Math.Sin(ActualTyp.Vertex(11).X + Math.PI / 2)), params.rito.RealToScreenY(ActualTyp.Vertex(9).Y + ActualTyp.Vertex(12).X * Math.Cos(ActualTyp.Vertex(11).X + Math.PI / 2)))

                                End If

                                ' The selection overlay redraws all three segments without testing
                                ' them against the screen.
                                If ActualTyp.Sel Then

                                    For ii = 1 To 6 Step 2
                                        params.BufferGraphic.DrawLine(penSel, params.rito.RealToScreenX(ActualTyp.Vertex(ii).X), params.rito.RealToScreenY(ActualTyp.Vertex(ii).Y), _
                                            params.rito.RealToScreenX(ActualTyp.Vertex(ii + 1).X), params.rito.RealToScreenY(ActualTyp.Vertex(ii + 1).Y))

                                    Next
                                    If params.rito.VarCmdP = "" Then
                                        params.fGraf.PuntiNotevoliEnt(i, params.BufferGraphic)
                                    End If

                                End If
                            End If


                        ' Type 13, a leader along a polyline Vertex(1)..Vertex(Num), with text at
                        ' one end and arrowheads at both; Num − 1 is read as a vertex index below,
                        ' so at least two vertices are assumed. Off-range points are collapsed
                        ' exactly as for polylines.
                        Case 13 ' MULTILEADER

                            ' controllo se dentro schermo: errore in caso di stringa MULTILINEA !!!!!!

                            ReDim vettP(ActualTyp.Num - 1) ' viene rallentata la lettura per tutti i vertici anche se la parte finale è senza freccia

                            ' stampo tutti i vertici della LeadeLine
                            Visibile = False
                            For ii = 1 To ActualTyp.Num

                                vettP(ii - 1).X = params.rito.RealToScreenX(ActualTyp.Vertex(ii).X)
                                vettP(ii - 1).Y = params.rito.RealToScreenY(ActualTyp.Vertex(ii).Y)

                                If ii > 1 Then
                                    'disegno se almeno 1 segmento
                                    If Not params.rito.OutOfScreen(vettP(ii - 2).X, vettP(ii - 2).Y, vettP(ii - 1).X, vettP(ii - 1).Y, True) Then
                                        Visibile = True
                                    ElseIf Not Visibile Then
                                        If params.rito.PointOutGDI(vettP(ii - 2)) Or params.rito.PointOutGDI(vettP(ii - 1)) Then
                                            'Nessun punto visibile
                                            vettP(ii - 2) = vettP(ii - 1)

                                        End If
                                    Else
                                        If params.rito.PointOutGDI(vettP(ii - 2)) Or params.rito.PointOutGDI(vettP(ii - 1)) Then
                                            'Nessun punto visibile
                                            vettP(ii - 1) = vettP(ii - 2)

                                        End If
                                    End If
                                End If

                            Next

                            If Visibile Then
                                If Not params.Fast Then
                                    params.ElemVista += 1
                                End If
                                If LastPW <> spessPen Or ColLay <> ColCor Or TLiLay <> TLiCor Then
                                    'Verifica che serve cambiare le caratteristiche della penna
                                    params.rito.MakePenBrush(PenWork, BrushWork, ActualTyp, SpCor, TLiPen, LastPW, ColLay, TLiLay)
                                End If

                                ' aggiunta 20 aprile 2010
                                ' se non riesce a trovare la linetype nominale lo fa solido

                                If lt.LineTypeByIndex(TLiPen).MultiCaps = False Then

                                    params.BufferGraphic.DrawLines(PenWork, vettP)


                                Else

                                    params.rito.DisegnaLineeConMotivo(params.BufferGraphic, ActualTyp, PenWork, TLiPen)


                                End If

                                ' Text size from Vertex(0).Z within the usual 0.8..3000 window.
                                Na = CType(ActualTyp.Vertex(0).Z * var_global.CharFact * var_global.FattScreen, Single)

                                If Na > 0.8 And Na < 3000 Then

                                    FontPlot = New Font(ActualTyp.StriNomi, Na, FontStyle.Regular)
                                    ' The text direction first comes from the last segment; if its
                                    ' azimuth lies in [0, π) the text starts at the last vertex
                                    ' plus the offset, otherwise the first segment's direction is
                                    ' used, turned by π, and the text starts at Vertex(1) minus
                                    ' the offset.
                                    difX = ActualTyp.Vertex(ActualTyp.Num).X - ActualTyp.Vertex(ActualTyp.Num - 1).X ' qui si differenzia la direzione della prima freccia
                                    difY = ActualTyp.Vertex(ActualTyp.Num).Y - ActualTyp.Vertex(ActualTyp.Num - 1).Y
                                    params.fCAD.Azimut(difX, difY, myAngle)
                                    If myAngle >= 0 And myAngle < Math.PI Then
                                        params.BufferGraphic.TranslateTransform(params.rito.RealToScreenX(ActualTyp.Vertex(ActualTyp.Num).X + ActualTyp.Vertex(0).X), _
                                                                                params.rito.RealToScreenY(ActualTyp.Vertex(ActualTyp.Num).Y + ActualTyp.Vertex(0).Y))
                                    Else
                                        ' definisco qui l'orientamento della seconda freccia, diverso dall'altra, che è quella centrale = ActualTyp.Vertex(2)
                                        difX = ActualTyp.Vertex(2).X - ActualTyp.Vertex(1).X
                                        difY = ActualTyp.Vertex(2).Y - ActualTyp.Vertex(1).Y
                                        params.fCAD.Azimut(difX, difY, myAngle)
                                        myAngle = myAngle - Math.PI
                                        params.BufferGraphic.TranslateTransform(params.rito.RealToScreenX(ActualTyp.Vertex(1).X - ActualTyp.Vertex(0).X), _
                                                                                params.rito.RealToScreenY(ActualTyp.Vertex(1).Y - ActualTyp.Vertex(0).Y))
                                    End If

                                    params.fCAD.AzimutToDirez(myAngle)
                                    params.BufferGraphic.RotateTransform(CType(myAngle * 180 / Math.PI, Single))
                                    params.BufferGraphic.DrawString(ActualTyp.Stri, FontPlot, BrushWork, 0, 0)
                                    params.BufferGraphic.ResetTransform()
                                    FontPlot.Dispose()
                                End If


                                ' Selection redraws each on-screen segment between consecutive
                                ' vertices; j = Num is skipped by the inner test since it has no
                                ' next vertex.
                                If ActualTyp.Sel Then

                                    For j As Integer = 1 To (ActualTyp.Num)
                                        If j < ActualTyp.Num Then
                                            X1 = params.rito.RealToScreenX(ActualTyp.Vertex(j).X)
                                            Y1 = params.rito.RealToScreenY(ActualTyp.Vertex(j).Y)
                                            X2 = params.rito.RealToScreenX(ActualTyp.Vertex(j + 1).X)
                                            Y2 = params.rito.RealToScreenY(ActualTyp.Vertex(j + 1).Y)
                                            If Not params.rito.OutOfScreen(X1, Y1, X2, Y2, True) Then
                                                params.BufferGraphic.DrawLine(penSel, X1, Y1, X2, Y2)
                                            End If
                                        End If
                                    Next


                                    If params.rito.VarCmdP = "" Then
                                        params.fGraf.PuntiNotevoliEnt(i, params.BufferGraphic)
                                    End If
                                End If

                                ' The first arrowhead sits at Vertex(1), aimed along the first
                                ' segment and built like the type 11 arrowheads.
                                difX = ActualTyp.Vertex(2).X - ActualTyp.Vertex(1).X
                                difY = ActualTyp.Vertex(2).Y - ActualTyp.Vertex(1).Y


                                params.fCAD.Azimut(difX, difY, myAngle)

                                whiteSemiBrush.Color = PenWork.Color
                                ReDim myPoly(3)

                                myPoly(0).X = params.rito.RealToScreenX(ActualTyp.Vertex(1).X + ActualTyp.Vertex(0).Z * var_global.CharFact * 1.5 * Math.Sin(myAngle))
                                myPoly(0).Y = params.rito.RealToScreenY(ActualTyp.Vertex(1).Y + ActualTyp.Vertex(0).Z * var_global.CharFact * 1.5 * Math.Cos(myAngle))
                                myPoly(1).X = params.rito.RealToScreenX(ActualTyp.Vertex(1).X + ActualTyp.Vertex(0).Z * var_global.CharFact * 1.5 * Math.Sin(myAngle) + _
                                                                        ActualTyp.Vertex(0).Z * var_global.CharFact * 1.5 * Math.Sin(myAngle + Math.PI / 3))
                                myPoly(1).Y = params.rito.RealToScreenY(ActualTyp.Vertex(1).Y + ActualTyp.Vertex(0).Z * var_global.CharFact * 1.5 * Math.Cos(myAngle) + _
                                                                        ActualTyp.Vertex(0).Z * var_global.CharFact * 1.5 * Math.Cos(myAngle + Math.PI / 3))
                                myPoly(2).X = params.rito.RealToScreenX(ActualTyp.Vertex(1).X + ActualTyp.Vertex(0).Z * var_global.CharFact * 1.5 * Math.Sin(myAngle) + _
                                                     ActualTyp.Vertex(0).Z * var_global.CharFact * 1.5 * Math.Sin(myAngle + Math.PI * 2 / 3))
                                myPoly(2).Y = params.rito.RealToScreenY(ActualTyp.Vertex(1).Y + ActualTyp.Vertex(0).Z * var_global.CharFact * 1.5 * Math.Cos(myAngle) + _
                                                                        ActualTyp.Vertex(0).Z * var_global.CharFact * 1.5 * Math.Cos(myAngle + Math.PI * 2 / 3))
                                myPoly(3) = myPoly(0)
                                params.BufferGraphic.FillPolygon(whiteSemiBrush, myPoly)

                                ' qui la seconda freccia

                                difX = ActualTyp.Vertex(ActualTyp.Num).X - ActualTyp.Vertex(ActualTyp.Num - 1).X
                                ' The second arrowhead sits at the last vertex, aimed back along
                                ' the last segment, with its azimuth turned by π and wrapped as
                                ' for type 11.
                                difY = ActualTyp.Vertex(ActualTyp.Num).Y - ActualTyp.Vertex(ActualTyp.Num - 1).Y

                                params.fCAD.Azimut(difX, difY, myAngle)

                                myAngle += Math.PI
                                If myAngle > 2 * Math.PI Then
                                    myAngle -= 2 * Math.PI
                                End If
                                myPoly(0).X = params.rito.RealToScreenX(ActualTyp.Vertex(ActualTyp.Num).X + ActualTyp.Vertex(0).Z * var_global.CharFact * 1.5 * Math.Sin(myAngle))
                                myPoly(0).Y = params.rito.RealToScreenY(ActualTyp.Vertex(ActualTyp.Num).Y + ActualTyp.Vertex(0).Z * var_global.CharFact * 1.5 * Math.Cos(myAngle))
                                myPoly(1).X = params.rito.RealToScreenX(ActualTyp.Vertex(ActualTyp.Num).X + ActualTyp.Vertex(0).Z * var_global.CharFact * 1.5 * Math.Sin(myAngle) + _
                                                                        ActualTyp.Vertex(0).Z * var_global.CharFact * 1.5 * Math.Sin(myAngle - Math.PI * 2 / 3))
                                myPoly(1).Y = params.rito.RealToScreenY(ActualTyp.Vertex(ActualTyp.Num).Y + ActualTyp.Vertex(0).Z * var_global.CharFact * 1.5 * Math.Cos(myAngle) + _
                                                                        ActualTyp.Vertex(0).Z * var_global.CharFact * 1.5 * Math.Cos(myAngle - Math.PI * 2 / 3))
                                myPoly(2).X = params.rito.RealToScreenX(ActualTyp.Vertex(ActualTyp.Num).X + ActualTyp.Vertex(0).Z * var_global.CharFact * 1.5 * Math.Sin(myAngle) + _
                                                     ActualTyp.Vertex(0).Z * var_global.CharFact * 1.5 * Math.Sin(myAngle - Math.PI / 3))
                                myPoly(2).Y = params.rito.RealToScreenY(ActualTyp.Vertex(ActualTyp.Num).Y + ActualTyp.Vertex(0).Z * var_global.CharFact * 1.5 * Math.Cos(myAngle) + _
                                                                        ActualTyp.Vertex(0).Z * var_global.CharFact * 1.5 * Math.Cos(myAngle - Math.PI / 3))
                                myPoly(3) = myPoly(0)
                                params.BufferGraphic.FillPolygon(whiteSemiBrush, myPoly)
                            End If


                        ' Type 14, a symbol block: a frame through Vertex(1)..Vertex(6), a mark
                        ' chosen by TipoLin, and a label at Vertex(7) of height Vertex(0).X. It is
                        ' counted in ElemVista before any screen test.
                        Case 14
                            '--------------------------------------
                            '-----          SIMBOL  BLOCK       --------
                            '--------------------------------------


                            If Not params.Fast Then
                                params.ElemVista += 1
                            End If
                            ' Line type is left out of this test because the pen is forced solid
                            ' just below whatever the entity says.
                            If LastPW <> spessPen Or ColLay <> ColCor Then
                                'Verifica che serve cambiare le caratteristiche della penna
                                params.rito.MakePenBrush(PenWork, BrushWork, ActualTyp, SpCor, TLiPen, LastPW, ColLay, TLiLay)
                            End If

                            Visibile = False
                            ' stampo tutti i vertici della linea di simbol block
                            PenWork.DashStyle = Drawing2D.DashStyle.Solid
                            TLiLay = 0

                            ' The frame exists only for TipoLin above 0, so with TipoLin 0 or less
                            ' Visibile stays False and neither mark nor label is drawn.
                            If ActualTyp.TipoLin > 0 Then
                                For ii = 1 To 5

                                    X1 = params.rito.RealToScreenX(ActualTyp.Vertex(ii).X)
                                    Y1 = params.rito.RealToScreenY(ActualTyp.Vertex(ii).Y)
                                    X2 = params.rito.RealToScreenX(ActualTyp.Vertex(ii + 1).X)
                                    Y2 = params.rito.RealToScreenY(ActualTyp.Vertex(ii + 1).Y)

                                    If params.rito.OutOfScreen(X1, Y1, X2, Y2, False) Then
                                    Else

                                        params.BufferGraphic.DrawLine(PenWork, X1, Y1, X2, Y2)
                                        Visibile = True
                                    End If
                                Next

                            End If

                            If Visibile Then

                                ' TipoLin 1 adds a line from Vertex(2) to Vertex(4); 2 fills the
                                ' triangle Vertex(2)-Vertex(3)-Vertex(4) in the pen colour; 3
                                ' draws a circle on Vertex(2); 4 draws that circle with two filled
                                ' quarters.
                                If ActualTyp.TipoLin = 1 Then
                                    params.BufferGraphic.DrawLine(PenWork, params.rito.RealToScreenX(ActualTyp.Vertex(2).X), params.rito.RealToScreenY(ActualTyp.Vertex(2).Y), params.rito.RealToScreenX(ActualTyp.Vertex(4).X), _
                                                          params.rito.RealToScreenY(ActualTyp.Vertex(4).Y))


                                    ' disegno punta
                                ElseIf ActualTyp.TipoLin = 2 Then

                                    whiteSemiBrush.Color = PenWork.Color
                                    ReDim myPoly(2)
                                    myPoly(0).X = params.rito.RealToScreenX(ActualTyp.Vertex(2).X)
                                    myPoly(0).Y = params.rito.RealToScreenY(ActualTyp.Vertex(2).Y)
                                    myPoly(1).X = params.rito.RealToScreenX(ActualTyp.Vertex(3).X)
                                    myPoly(1).Y = params.rito.RealToScreenY(ActualTyp.Vertex(3).Y)
                                    myPoly(2).X = params.rito.RealToScreenX(ActualTyp.Vertex(4).X)
                                    myPoly(2).Y = params.rito.RealToScreenY(ActualTyp.Vertex(4).Y)
                                    params.BufferGraphic.FillPolygon(whiteSemiBrush, myPoly)

                                    ' disegno bit
                                ElseIf ActualTyp.TipoLin = 3 Then
                                    ' The circle has radius 0.75 × Vertex(0).Y around Vertex(2)
                                    ' and is drawn only when Vertex(0).Y is between 3 and 100000
                                    ' pixels on screen. Example: Vertex(0).Y 2 gives radius 1.5
                                    ' and a 3-unit bounding square, 30 pixels at FattScreen 10.
                                    If ActualTyp.Vertex(0).Y * var_global.FattScreen > 3 And ActualTyp.Vertex(0).Y * var_global.FattScreen < 100000 Then

                                        params.BufferGraphic.DrawEllipse(PenWork, params.rito.RealToScreenX(ActualTyp.Vertex(2).X - ActualTyp.Vertex(0).Y * 0.75), _
                                       params.rito.RealToScreenY(ActualTyp.Vertex(2).Y + ActualTyp.Vertex(0).Y * 0.75), _
                                       CType(ActualTyp.Vertex(0).Y * 1.5 * var_global.FattScreen, Single), CType(ActualTyp.Vertex(0).Y * 1.5 * var_global.FattScreen, Single))

                                    End If
                                    ' disegno pallino
                                ElseIf ActualTyp.TipoLin = 4 Then

                                    ' disegna il bit
                                    If ActualTyp.Vertex(0).Y * var_global.FattScreen > 3 And ActualTyp.Vertex(0).Y * var_global.FattScreen < 100000 Then

                                        params.BufferGraphic.DrawEllipse(PenWork, params.rito.RealToScreenX(ActualTyp.Vertex(2).X - ActualTyp.Vertex(0).Y * 0.75), _
                                        params.rito.RealToScreenY(ActualTyp.Vertex(2).Y + ActualTyp.Vertex(0).Y * 0.75), _
                                        CType(ActualTyp.Vertex(0).Y * 1.5 * var_global.FattScreen, Single), CType(ActualTyp.Vertex(0).Y * 1.5 * var_global.FattScreen, Single))

                                        ' aggiunge bulk
                                        whiteSemiBrush.Color = PenWork.Color
                                        ' Two filled pies in the same square, from 0° sweeping 90°
                                        ' and from 180° sweeping 90°, fill opposite quarters of
                                        ' the circle.
                                        params.BufferGraphic.FillPie(whiteSemiBrush, params.rito.RealToScreenX(ActualTyp.Vertex(2).X - ActualTyp.Vertex(0).Y * 0.75), _
                                        params.rito.RealToScreenY(ActualTyp.Vertex(2).Y + ActualTyp.Vertex(0).Y * 0.75), _
                                        CType(ActualTyp.Vertex(0).Y * 1.5 * var_global.FattScreen, Single), CType(ActualTyp.Vertex(0).Y * 1.5 * var_global.FattScreen, Single), 0, 90)
                                        params.BufferGraphic.FillPie(whiteSemiBrush, params.rito.RealToScreenX(ActualTyp.Vertex(2).X - ActualTyp.Vertex(0).Y * 0.75), _
                                        params.rito.RealToScreenY(ActualTyp.Vertex(2).Y + ActualTyp.Vertex(0).Y * 0.75), _
                                        CType(ActualTyp.Vertex(0).Y * 1.5 * var_global.FattScreen, Single), CType(ActualTyp.Vertex(0).Y * 1.5 * var_global.FattScreen, Single), 180, 90)
                                    End If

                                End If

                                ' The label size comes from Vertex(0).X with the usual 0.8..3000
                                ' window; the text is drawn unrotated at Vertex(7).
                                Na = CType(ActualTyp.Vertex(0).X * var_global.CharFact * var_global.FattScreen, Single)

                                If Na > 0.8 And Na < 3000 Then ' ridondante : solo per controllo in caso di lettura da condiviso

                                    FontPlot = New Font(ActualTyp.StriNomi, Na, FontStyle.Regular)
                                    params.BufferGraphic.DrawString(ActualTyp.Stri, FontPlot, BrushWork, params.rito.RealToScreenX(ActualTyp.Vertex(7).X), params.rito.RealToScreenY(ActualTyp.Vertex(7).Y))

                                    FontPlot.Dispose()

                                End If

                                ' The selection overlay redraws the five frame segments without a
                                ' screen test.
                                If ActualTyp.Sel Then

                                    For ii = 1 To 5

                                        params.BufferGraphic.DrawLine(penSel, params.rito.RealToScreenX(ActualTyp.Vertex(ii).X), params.rito.RealToScreenY(ActualTyp.Vertex(ii).Y), _
                                             params.rito.RealToScreenX(ActualTyp.Vertex(ii + 1).X), params.rito.RealToScreenY(ActualTyp.Vertex(ii + 1).Y))

                                    Next

                                    If params.rito.VarCmdP = "" Then
                                        params.fGraf.PuntiNotevoliEnt(i, params.BufferGraphic)
                                    End If


                                End If

                            End If

                        ' Type 15, a polyline Vertex(1)..Vertex(Num) with text along its first
                        ' segment and one arrowhead at Vertex(1); off-range points are collapsed
                        ' as for polylines.
                        Case 15
                            '--------------------------------------
                            '------         ENTITY PULL     --------
                            '--------------------------------------


                            ReDim vettP(ActualTyp.Num - 1)

                            ' stampo tutti i vertici della polilinea
                            Visibile = False
                            For ii = 1 To ActualTyp.Num

                                vettP(ii - 1).X = params.rito.RealToScreenX(ActualTyp.Vertex(ii).X)
                                vettP(ii - 1).Y = params.rito.RealToScreenY(ActualTyp.Vertex(ii).Y)

                                If ii > 1 Then
                                    'disegno se almeno 1 segmento
                                    If Not params.rito.OutOfScreen(vettP(ii - 2).X, vettP(ii - 2).Y, vettP(ii - 1).X, vettP(ii - 1).Y, True) Then
                                        Visibile = True
                                    ElseIf Not Visibile Then
                                        If params.rito.PointOutGDI(vettP(ii - 2)) Or params.rito.PointOutGDI(vettP(ii - 1)) Then
                                            'Nessun punto visibile
                                            vettP(ii - 2) = vettP(ii - 1)

                                        End If
                                    Else
                                        If params.rito.PointOutGDI(vettP(ii - 2)) Or params.rito.PointOutGDI(vettP(ii - 1)) Then
                                            'Nessun punto visibile
                                            vettP(ii - 1) = vettP(ii - 2)

                                        End If
                                    End If
                                End If

                            Next

                            If Visibile Then

                                If Not params.Fast Then
                                    params.ElemVista += 1
                                End If

                                If LastPW <> spessPen Or ColLay <> ColCor Or TLiLay <> TLiCor Then
                                    'Verifica che serve cambiare le caratteristiche della penna
                                    params.rito.MakePenBrush(PenWork, BrushWork, ActualTyp, SpCor, TLiPen, LastPW, ColLay, TLiLay)
                                End If


                                If lt.LineTypeByIndex(TLiPen).MultiCaps = False Then
                                    params.BufferGraphic.DrawLines(PenWork, vettP)
                                Else
                                    params.rito.DisegnaLineeConMotivo(params.BufferGraphic, ActualTyp, PenWork, TLiPen)
                                End If


                                ' Text size from Vertex(0).Z within the usual 0.8..3000 window.
                                Na = CType(ActualTyp.Vertex(0).Z * var_global.CharFact * var_global.FattScreen, Single)

                                If Na > 0.8 And Na < 3000 Then

                                    FontPlot = New Font(ActualTyp.StriNomi, Na, FontStyle.Regular)
                                    difX = ActualTyp.Vertex(2).X - ActualTyp.Vertex(1).X
                                    difY = ActualTyp.Vertex(2).Y - ActualTyp.Vertex(1).Y
                                    params.fCAD.Azimut(difX, difY, myAngle)
                                    ' Unlike the leaders, the text always starts at Vertex(1) plus
                                    ' the offset and follows the first segment's azimuth with no
                                    ' half-turn flip.
                                    params.BufferGraphic.TranslateTransform(params.rito.RealToScreenX(ActualTyp.Vertex(1).X + ActualTyp.Vertex(0).X), _
                                                                            params.rito.RealToScreenY(ActualTyp.Vertex(1).Y + ActualTyp.Vertex(0).Y)) ' la traslazione è sempre in partenza

                                    params.fCAD.AzimutToDirez(myAngle)
                                    params.BufferGraphic.RotateTransform(CType(myAngle * 180 / Math.PI, Single))
                                    params.BufferGraphic.DrawString(ActualTyp.Stri, FontPlot, BrushWork, 0, 0)
                                    params.BufferGraphic.ResetTransform()
                                    FontPlot.Dispose()

                                End If

                                ' Selected entities of this type get every vertex numbered, the
                                ' last one too, with no 500-vertex limit, and each on-screen
                                ' segment redrawn with penSel.
                                If ActualTyp.Sel Then
                                    FontPlot = New Font("Arial", params.rito.DimFontTB, FontStyle.Regular)
                                    For j As Integer = 1 To (ActualTyp.Num)
                                        If j < ActualTyp.Num Then
                                            X1 = params.rito.RealToScreenX(ActualTyp.Vertex(j).X)
                                            Y1 = params.rito.RealToScreenY(ActualTyp.Vertex(j).Y)
                                            X2 = params.rito.RealToScreenX(ActualTyp.Vertex(j + 1).X)
                                            Y2 = params.rito.RealToScreenY(ActualTyp.Vertex(j + 1).Y)
                                            If Not params.rito.OutOfScreen(X1, Y1, X2, Y2, True) Then
                                                params.BufferGraphic.DrawLine(penSel, X1, Y1, X2, Y2)
                                            End If
                                        End If
                                        params.BufferGraphic.DrawString(j.ToString.Trim, FontPlot, Brushes.Gray, vettP(j - 1).X + 5, vettP(j - 1).Y + 2)
                                    Next
                                    FontPlot.Dispose()
                                    If params.rito.VarCmdP = "" Then
                                        params.fGraf.PuntiNotevoliEnt(i, params.BufferGraphic)
                                    End If
                                End If

                                ' The arrowhead points along the first segment: with s =
                                ' Vertex(0).Z × CharFact, its base corners lie 0.75s to each side
                                ' of Vertex(1) and its tip 1.5s ahead. Example: s 2 and azimuth 0
                                ' give (−1.5,0), (0,3) and (1.5,0) relative to Vertex(1).
                                difX = ActualTyp.Vertex(2).X - ActualTyp.Vertex(1).X
                                difY = ActualTyp.Vertex(2).Y - ActualTyp.Vertex(1).Y
                                params.fCAD.Azimut(difX, difY, myAngle)

                                whiteSemiBrush.Color = PenWork.Color
                                ReDim myPoly(3)

                                myPoly(0).X = params.rito.RealToScreenX(ActualTyp.Vertex(1).X + ActualTyp.Vertex(0).Z * var_global.CharFact * 0.75 * Math.Sin(myAngle - Math.PI / 2))
                                myPoly(0).Y = params.rito.RealToScreenY(ActualTyp.Vertex(1).Y + ActualTyp.Vertex(0).Z * var_global.CharFact * 0.75 * Math.Cos(myAngle - Math.PI / 2))
                                myPoly(1).X = params.rito.RealToScreenX(ActualTyp.Vertex(1).X + ActualTyp.Vertex(0).Z * var_global.CharFact * 1.5 * Math.Sin(myAngle))
                                myPoly(1).Y = params.rito.RealToScreenY(ActualTyp.Vertex(1).Y + ActualTyp.Vertex(0).Z * var_global.CharFact * 1.5 * Math.Cos(myAngle))
                                myPoly(2).X = params.rito.RealToScreenX(ActualTyp.Vertex(1).X + ActualTyp.Vertex(0).Z * var_global.CharFact * 0.75 * Math.Sin(myAngle + Math.PI / 2))
                                myPoly(2).Y = params.rito.RealToScreenY(ActualTyp.Vertex(1).Y + ActualTyp.Vertex(0).Z * var_global.CharFact * 0.75 * Math.Cos(myAngle + Math.PI / 2))
                                myPoly(3) = myPoly(0)
                                params.BufferGraphic.FillPolygon(whiteSemiBrush, myPoly)


                            End If

                    End Select
                Catch exO As System.OutOfMemoryException
                    ' GDI+ raises OutOfMemoryException for many invalid drawing arguments; the
                    ' handler puts the shared drawing state back to a neutral one (solid dash,
                    ' empty paths, no transform, a one-slot vettP) and the loop moves on without a
                    ' message.
                    PenWork.DashStyle = Drawing2D.DashStyle.Solid
                    myGrPath.Reset()
                    myGrPath1.Reset()
                    params.BufferGraphic.ResetTransform()
                    ReDim vettP(0)

                Catch ex As Exception

                    ' Any other failure shows a message for this entity and calls TrovaMaxMin with
                    ' ThpFinCAD, then the loop goes on, so several failing entities each show
                    ' their own message.
                    MessageBox.Show(ex.Message + vbCrLf + MsgLoader.GetMsg(471), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
                    params.rito.TrovaMaxMin(var_global.ThpFinCAD)

                End Try

            End If
        Next

        ' Every GDI object created before the loop is disposed here; fonts are disposed by each
        ' case right after use.
        BackBrush.Dispose()
        whiteSemiBrush.Dispose()
        myGrPath.Dispose()
        myGrPath1.Dispose()
        penSel.Dispose()
        penRaster.Dispose()
        PenWork.Dispose()
        BrushWork.Dispose()
        myPen.Dispose()

    End Sub


End Module

Imports VB = Microsoft.VisualBasic

Imports System.GC
Imports System.Runtime.InteropServices
Imports System.Drawing.Drawing2D
Imports System.Math
Imports CubeOffice.fCAD
Imports CubeDoc.ListaLayers
Imports CubeDoc.ListaColori
Imports CubeDoc.ListaEntDisPianta
Imports CubeDoc.ListaPuntiTopo
Imports CubeDoc.ListaTipiLinea
Imports CubeDoc.ListaContorni
Imports AppShared.Utile
Imports AppShared.GlobalColorTable.GlobalColorTable
Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm

    ''' <summary>
    ''' Live feedback for the plan view, run on every mouse move once ThpFinCAD is 1. The order is
    ''' fixed: pan, status text, instruction tab, window selection, cursor cross, snap search, then
    ''' the preview of the active command or grip. Every drawing goes into BufferGraphicTemp and
    ''' reaches the screen only when BufferBitmapTemp is copied onto PicCADPianta. So a branch that
    ''' exits early must do its own copy, or nothing it drew is shown.
    ''' </summary>
    Private Sub PicCADPianta_MouseMove(ByVal sender As Object, _
                                       ByVal e As System.Windows.Forms.MouseEventArgs) _
                                        Handles PicCADPianta.MouseMove 'PER OUTPUT SU SCHERMO
        'ROUTINE PER LA RAPPRESENTAZIONE DINAMICA ASSOCIATA AI COMANDI

        If ThpFinCAD = CAD_PIANTA Then
            'Controlla se deve smettere la visualizzazione delle misure del mouse
            If MouseStop Then
                ' The measure display stops being held once the mouse moves more than 20 px from
                ' the WZCenter point on either axis. The view is then redrawn.
                If (Abs(RealToScreenX(WZCenterX) - e.X) > 20) Or (Abs(RealToScreenY(WZCenterY) - e.Y) > 20) Then
                    ' Clearing MouseStop means this distance test runs only until the first move
                    ' that leaves the 20 px zone. Later moves skip the test until MouseStop is set
                    ' True again, so the redraw below happens once per stop and not on every move.
                    MouseStop = False
                    ' The plan is redrawn into BufferGraphicPianta with both flags False. The pan
                    ' branch below calls the same routine with its first flag True.
                    DisegnaGrafica(BufferGraphicPianta, False, False)
                End If
            End If

            ' These flags and the counter are cleared on every move, before any preview runs.
            ShiftPress = False
            CtrlPress = False
            ContIntelliList = 0
            'Inizializza la variabile locale Doc
            Dim Doc As CubeDoc.CubeDocument = getActiveDocument()
            ' The six collections are read from the active document on every move, so each frame
            ' works on whatever document is active at that moment. All six are used further down:
            ' layers for pen colours, topographic points and plan entities for snaps and grips,
            ' contours for highlighting, rasters for the image previews and the line table for
            ' dash patterns.
            Dim CADLayers As CubeDoc.CubeLayers = Doc.GetLayers()
            Dim CADPuntiTopo As CubeDoc.CubePuntiTopo = Doc.GetPuntiTopo()
            Dim CADContorni As CubeDoc.CubeContorni = Doc.GetContorni()
            Dim CADEntRaster As CubeDoc.CubeEntRaster = Doc.GetEntRaster()
            Dim CADLineType As CubeDoc.CubeLineTable = Doc.GetLineTable()
            Dim CADEntDisPianta As CubeDoc.CubeEntDisPianta = Doc.GetEntDisPianta()

            'Traccia Pan Dinamico del disegno
            If (PanDin And e.Button = System.Windows.Forms.MouseButtons.Middle) Or _
               (PanDin And VarCmdP = MsgLoader.GetMsg(1095)) Then
                ' Dynamic pan moves the view window by the mouse offset from PZoom, starting from
                ' the window saved at drag start (minX_din and the rest). FattScreen is pixels per
                ' drawing unit, so the offset is divided by it. X is subtracted but Y is added
                ' because screen Y grows downward while drawing Y grows upward. Example: with
                ' FattScreen 2, a drag of 10 px right and 10 px down lowers MinX and MaxX by 5 and
                ' raises MinY and MaxY by 5, so the drawing follows the hand.
                MinX = minX_din - (e.X - PZoom.x) / FattScreen
                MaxX = maxX_din - (e.X - PZoom.x) / FattScreen
                MinY = minY_din + (e.Y - PZoom.y) / FattScreen
                MaxY = maxY_din + (e.Y - PZoom.y) / FattScreen
                ' The pan redraw passes True as the second argument, while the MouseStop redraw
                ' above passes False. minX_din and the other saved bounds are not changed here.
                ' Each frame therefore measures its offset from the same drag start instead of
                ' adding small steps. Example: moving 10 px and then 10 px more gives a 20 px
                ' total offset on the second frame.
                DisegnaGrafica(BufferGraphicPianta, True, False)
                ' A pan frame draws nothing else: no cursor, snap or command preview. The pens and
                ' font below are not yet created, so there is nothing to dispose here.
                Exit Sub
            End If

            ' Dimensioni is the single font for the instruction tab and for every measurement
            ' label in this handler. It is created after the pan check, so it must be disposed on
            ' each of the three later exits: the RefreshScreen exit, the window-selection exit and
            ' the end of the handler.
            Dim Dimensioni As System.Drawing.Font

            ' Pens is the entity pen. After the snap search it takes the active layer's colour and
            ' line type, and the previews of new geometry draw with it. The contour cases override
            ' its colour and dashes side by side, and the triangle drawing sets its width to 2.
            Dim Pens As System.Drawing.Pen
            ' il_Pens draws the previewed shape of a grabbed grip. With no command running, it
            ' takes the colour of the entity or topographic point named by MemIdSel, or the colour
            ' of that owner's layer when the owner's own colour is -1.
            Dim il_Pens As System.Drawing.Pen
            ' PensG stays gray for the whole handler and draws construction lines: rubber bands,
            ' radius lines, angle arcs and outlines. Only its DashStyle is switched. A new Pen
            ' draws solid, so a branch that uses PensG without setting DashStyle gets a solid
            ' line.
            Dim PensG As System.Drawing.Pen

            ' Brush is the fill for translucent areas: the selection window, the zoom window, the
            ' box commands, raster outlines and the area polygon. Each branch sets its colour
            ' before filling, so the opaque red it starts with is never what a preview relies on.
            ' Alpha below 255 keeps the drawing visible under the fill.
            Dim Brush As System.Drawing.SolidBrush

            ' stringa1 holds the X and Y part of the status text and stringa2 the elevation part.
            ' Every exit after the pan check joins them into LblCoord, so the status line is
            ' updated even when no preview is drawn.
            Dim stringa1 As String
            Dim stringa2 As String

            ' mPolygon is a scratch point array shared by the spline, line, area, symbol, raster
            ' and triangle previews. Each of them ReDims it to its own size before filling it, so
            ' no branch depends on a size left by another.
            Dim mPolygon() As Point

            ' ax and ay first hold the Sin and Cos of RotazAssi for the red cross arms. The
            ' point-pair drawing reuses them as screen coordinates. That is harmless, because the
            ' cross has already been drawn by the time those cases run.
            Dim ax As Single
            Dim ay As Single

            ' xx and yy are scratch offsets in drawing units, usually the cursor minus an anchor
            ' point. Almost every preview overwrites them, some more than once, so a value is
            ' valid only right after the lines that set it.
            Dim xx As Double
            Dim yy As Double
            ' xv and yv give the direction of the green cross arms, 90° from the red ones. Like ax
            ' and ay, the pair drawing reuses them as screen coordinates, there for the second
            ' point of each pair.
            Dim xv As Single
            Dim yv As Single

            ' CursoreC and CursoreR are the cross centre in screen pixels. They are Single, so
            ' DrawLine and ScreenToRealX take them without conversion.
            Dim CursoreC As Single
            Dim CursoreR As Single
            ' CoordC, CoordR and CoordA are scratch Doubles whose meaning depends on the branch.
            ' They can be a projection foot (CoordC, CoordR), a clamped arc radius with its pixel
            ' diameter, an ellipse half-axis, or an area with the drawing position of its text.
            Dim CoordC As Double
            Dim CoordR As Double
            Dim CoordA As Double

            ' ApA, ApL and Ang are angles in radians. In most previews ApA is the bearing of a
            ' direction, and ApL is either a copy of a raw bearing or a sweep measured from ApA.
            ' Ang is a further bearing used for segment moves, text rotation and the arc side
            ' tests.
            Dim Ang As Double
            Dim ApA As Double
            Dim ApL As Double

            ' r is reused with several meanings: the plane constant from Piano3Pti, a circle
            ' radius, half a segment length, a dimension offset or a font height in pixels. Each
            ' branch sets it before reading it, so no meaning carries from one branch into the
            ' next.
            Dim r As Double

            ' vsen and vcose are set only by Piano3Pti, for the plane elevation shown in the
            ' status text. No preview reads them.
            Dim vsen As Double
            Dim vcose As Double

            ' VertiXG and VertiYG hold a circle centre in drawing units. They are filled either by
            ' CerchioPer3Pti or, for the two-point circle, by the midpoint of the diameter.
            Dim VertiXG As Double
            Dim VertiYG As Double

            ' Indice is the position in the line table of the line type chosen for Pens. Position
            ' 0 is also the result when no entry matches, so a layer with an unknown line type
            ' draws solid.
            Dim Indice As Integer

            ' PuntoLatente is the point the previews work with. It starts as the cross centre in
            ' drawing units at elevation Elevazione, and a snap may replace it. Every rubber band,
            ' radius and grip preview below draws to it rather than to e.X and e.Y.
            Dim PuntoLatente As CubeDoc.Types.co3d

            ' IdEntSnap receives the id found by each search in turn, and 0 means nothing was
            ' found. IdEntSel is filled by SelezioneCAD and SelezionaContorno and passed on to
            ' CoordByOsnap, but only IdEntSnap decides which branch runs.
            Dim IdEntSnap As Integer
            Dim IdEntSel As Integer
            ' TipoSnap is a local Short, so it starts at 0 on every move. A value above 0 means a
            ' snap was applied. The contour branch never sets it, so over a contour it stays 0 and
            ' the direction handling stays active.
            Dim TipoSnap As Short

            ' The Font constructor without a GraphicsUnit takes DimFontTB in points, so the label
            ' size follows the screen's DPI.
            Dimensioni = New System.Drawing.Font("Arial", DimFontTB, System.Drawing.FontStyle.Regular)

            'Definisce i Pens
            Pens = New Pen(Color.Gray)
            ' All three pens start gray with width 1. Pens is recoloured for the layer below,
            ' il_Pens only in the grip branch, and PensG keeps its gray.
            PensG = New Pen(Color.Gray)
            il_Pens = New Pen(Color.Gray)

            'Definisce i Brushes
            Brush = New SolidBrush(Color.FromArgb(255, 250, 0, 0))

            'Dimensione cursore e info barra stato
            Dim DimCurs As Integer
            ' The cursor arm length is DimCursore percent of 70% of the panel width, rounded to
            ' whole pixels. Example: a 1000 px panel with DimCursore 5 gives 35 px.
            DimCurs = ToolStripContainer1.ContentPanel.Width * 0.7 * DimCursore / 100

            ' SistCat picks between two sets of localized labels for the status text. The values
            ' are the same in both branches. X and Y come from the raw mouse position e.X and e.Y,
            ' not from PuntoLatente, so the status shows where the mouse is even when a snap moves
            ' the preview point.
            If SistCat Then
                ' MyOutFormat formats each value with dec_coord decimals. The elevation in
                ' stringa2 is the global Elevazione unless the plane branch further down replaces
                ' it.
                stringa1 = MsgLoader.GetMsg(1881) & " " & MyOutFormat(ScreenToRealX(e.X), dec_coord, 0) & " ; " & MsgLoader.GetMsg(1882) & MyOutFormat(ScreenToRealY(e.Y), dec_coord, 0)
                stringa2 = " ; " & MsgLoader.GetMsg(1883) & " " & MyOutFormat(Elevazione, dec_coord, 0)
            Else
                stringa1 = MsgLoader.GetMsg(1884) & " " & MyOutFormat(ScreenToRealX(e.X), dec_coord, 0) & " ; " & MsgLoader.GetMsg(1885) & " " & MyOutFormat(ScreenToRealY(e.Y), dec_coord, 0)
                stringa2 = " ; " & MsgLoader.GetMsg(1886) & " " & MyOutFormat(Elevazione, dec_coord, 0)
            End If

            ' When RefreshScreen returns False only the coordinates are shown. The font, brush and
            ' pens created above must be disposed here because this path exits early.
            If Not RefreshScreen() Then 'Se non è possibilitato a fare un grafica delle entità
                Dimensioni.Dispose()
                Brush.Dispose()
                Pens.Dispose()
                il_Pens.Dispose()
                PensG.Dispose()
                LblCoord.Text = stringa1 & stringa2
                Exit Sub
            End If

            'VISUALIZZAZIONE ISTRUZIONE NEL RIQUADRO
            If (InfoCursore = 3 Or InfoCursore = 4 Or InfoCursore = 6 Or InfoCursore = 7) _
                        AndAlso LblIstruz.Text <> MsgLoader.GetMsg(124) Then 'Bacchetta magica
                ' Alpha 200 lets a little of the drawing show through the gray tab. This brush
                ' belongs to the tab only and is disposed at the end of this block.
                Dim mSolidBrush As New SolidBrush(Color.FromArgb(200, 128, 128, 128))

                ' Pens is borrowed here for the tab frame. Its colour, dash style and width are
                ' set again from the layer before any preview uses it, so this setting does not
                ' reach the previews.
                Pens.Color = Color.LightGray
                Pens.Width = 1

                ' MeasureString uses the same Dimensioni font that DrawString uses below, so the
                ' tab's size matches the text it holds.
                Dim mSizeString As SizeF = BufferGraphicTemp.MeasureString(LblIstruz.Text, Dimensioni)
                ' The extra 3 px leave room after the last character of the instruction text.
                mSizeString.Width = mSizeString.Width + 3 'Aggiunge un po' di spazio per la X finale
                ' TabletMode decides between a tab that follows the pointer and one fixed near the
                ' left edge. The fixed one does not move with the mouse.
                If Not TabletMode Then
                    ' A tab that would pass FinX is drawn left of the cursor. Otherwise it goes 10
                    ' px right and below. In tablet mode it sits at a fixed left position,
                    ' FD_IntGPS rows of 26 px down.
                    If e.X + 10 + mSizeString.Width > FinX Then 'Esce dallo schermo disegna la linguetta sulla sx
                        ' Example: with text 100 px wide, e.X 950 and FinX 1000, the sum 950 + 10
                        ' + 100 passes FinX. The tab then spans x 840 to 940 and ends 10 px left
                        ' of the pointer.
                        BufferGraphicTemp.FillRectangle(mSolidBrush, e.X - mSizeString.Width - 10, e.Y + 10, mSizeString.Width, mSizeString.Height)
                        BufferGraphicTemp.DrawRectangle(Pens, e.X - mSizeString.Width - 10, e.Y + 10, mSizeString.Width, mSizeString.Height)
                        ' The text starts 3 px inside the tab's left edge and 1 px below its top.
                        ' The right-hand placement below keeps the same insets.
                        BufferGraphicTemp.DrawString(LblIstruz.Text, Dimensioni, Brushes.White, e.X - mSizeString.Width - 7, e.Y + 11)
                    Else  'dx
                        ' Example: with e.X 200 and e.Y 100, the tab's top-left corner is (210,
                        ' 110) and the text starts at (213, 111).
                        BufferGraphicTemp.FillRectangle(mSolidBrush, e.X + 10, e.Y + 10, mSizeString.Width, mSizeString.Height)
                        BufferGraphicTemp.DrawRectangle(Pens, e.X + 10, e.Y + 10, mSizeString.Width, mSizeString.Height)
                        BufferGraphicTemp.DrawString(LblIstruz.Text, Dimensioni, Brushes.White, e.X + 13, e.Y + 11)
                    End If
                Else
                    ' Example: FD_IntGPS 2 puts the tab's top at y 52, with its left edge at x 10
                    ' and the text at x 13.
                    BufferGraphicTemp.FillRectangle(mSolidBrush, 10, FD_IntGPS * 26 _
                        , mSizeString.Width, mSizeString.Height)
                    BufferGraphicTemp.DrawRectangle(Pens, 10, FD_IntGPS * 26 _
                        , mSizeString.Width, mSizeString.Height)
                    BufferGraphicTemp.DrawString(LblIstruz.Text, Dimensioni, Brushes.White _
                        , 13, FD_IntGPS * 26)
                End If
                ' Only the brush made for this tab is disposed. The stock Brushes.White used for
                ' the text is shared and is not.
                mSolidBrush.Dispose()
            End If

            'Se sta selezionando una finestra...
            If SelFin Then
                ' The frame colour is set once for both drag directions. Only the fill colour and
                ' dash style differ between them.
                Pens.Color = Color.Gray
                ' The drag direction picks the selection style. Dragging right to left gives a
                ' dashed rectangle with a green tint, and left to right a solid one with a blue
                ' tint. Alpha 128 keeps the drawing visible under the fill.
                If (e.X - RealToScreenX(P1Click.x)) < 0 Then 'Seleziona (dal basso a Dx verso l'alto a sx...)
                    Brush.Color = Color.FromArgb(128, 0, 128, 0)
                    Pens.DashStyle = Drawing2D.DashStyle.Dash
                    ' Min and Abs turn the click point and the pointer into a top-left corner and
                    ' non-negative sizes, which is the form FillRectangle and DrawRectangle take.
                    ' Example: P1Click at screen (300, 200) and the pointer at (100, 50) give a
                    ' rectangle at (100, 50), 200 wide and 150 high.
                    BufferGraphicTemp.FillRectangle(Brush, Min(RealToScreenX(P1Click.x), e.X) _
                        , Min(RealToScreenY(P1Click.y), e.Y), Abs(e.X - RealToScreenX(P1Click.x)), _
                            Abs(e.Y - RealToScreenY(P1Click.y)))
                    BufferGraphicTemp.DrawRectangle(Pens, Min(RealToScreenX(P1Click.x), e.X) _
                            , Min(RealToScreenY(P1Click.y), e.Y), Abs(e.X - RealToScreenX(P1Click.x)), _
                            Abs(e.Y - RealToScreenY(P1Click.y)))
                Else 'Seleziona (dall'alto a sx verso basso a dx)
                    ' Left-to-right drags get a blue tint at the same alpha 128. The rectangle is
                    ' computed the same way, so only the colour and dash style show the mode.
                    Brush.Color = Color.FromArgb(128, 0, 0, 128)
                    Pens.DashStyle = Drawing2D.DashStyle.Solid
                    BufferGraphicTemp.FillRectangle(Brush, Min(RealToScreenX(P1Click.x), e.X) _
                            , Min(RealToScreenY(P1Click.y), e.Y), Abs(e.X - RealToScreenX(P1Click.x)), _
                            Abs(e.Y - RealToScreenY(P1Click.y)))
                    BufferGraphicTemp.DrawRectangle(Pens, Min(RealToScreenX(P1Click.x), e.X) _
                            , Min(RealToScreenY(P1Click.y), e.Y), Abs(e.X - RealToScreenX(P1Click.x)), _
                            Abs(e.Y - RealToScreenY(P1Click.y)))
                End If

                ' When BufferBitmapTemp is Nothing this frame is not shown. The resources below
                ' are still disposed and the status text is still updated.
                If Not (BufferBitmapTemp Is Nothing) Then
                    ' A window selection draws nothing else. It copies the buffer to the screen
                    ' and disposes its resources itself before leaving.
                    Using gSel As System.Drawing.Graphics = PicCADPianta.CreateGraphics()
                        ' A Graphics from CreateGraphics draws straight onto the control, and the
                        ' Using block disposes it as soon as the copy is done.
                        gSel.DrawImage(BufferBitmapTemp, 0, 0)
                    End Using
                End If

                Dimensioni.Dispose()
                Brush.Dispose()
                Pens.Dispose()
                il_Pens.Dispose()
                PensG.Dispose()
                LblCoord.Text = stringa1 & stringa2
                Exit Sub
            End If

            'Evidenzia il cursore della posizione attuale del mouse 
            '*************************************************************************
            ax = Sin(RotazAssi)
            ' The red arms follow the direction (Sin, Cos) of RotazAssi, and the green ones that
            ' direction turned by 90°. Example: RotazAssi 0 gives ax 0 and ay 1, so the red arms
            ' run up and down on screen, and xv 1, yv 0, so the green arms run left and right.
            ay = Cos(RotazAssi)
            xv = Sin(RotazAssi + PI / 2)
            yv = Cos(RotazAssi + PI / 2)

            ' The cross is centred one pixel right of and below the mouse hot spot. The snap
            ' search and PuntoLatente use this same shifted point.
            CursoreC = e.X + 1
            CursoreR = e.Y + 1

            ' Each colour is drawn as two arms from the centre in opposite directions, so the
            ' cross reaches DimCurs pixels on each side of its centre in both colours.
            BufferGraphicTemp.DrawLine(System.Drawing.Pens.Red, CursoreC, CursoreR, _
                                             CursoreC + DimCurs * ax, CursoreR + DimCurs * ay)

            BufferGraphicTemp.DrawLine(System.Drawing.Pens.Red, CursoreC, CursoreR, _
                                             CursoreC + DimCurs * (-ax), CursoreR + DimCurs * (-ay))

            ' The green arms use the stock System.Drawing.Pens.Green, so they are unaffected by
            ' any setting later made to the handler's own pens.
            BufferGraphicTemp.DrawLine(System.Drawing.Pens.Green, CursoreC, CursoreR, _
                                             CursoreC + DimCurs * xv, CursoreR + DimCurs * yv)

            BufferGraphicTemp.DrawLine(System.Drawing.Pens.Green, CursoreC, CursoreR, _
                                             CursoreC + DimCurs * (-xv), CursoreR + DimCurs * (-yv))

            'Evidenzia la posizione dello snap del cursore. nella posizione del cursore latente
            PuntoLatente.x = ScreenToRealX(CursoreC)
            ' ScreenToRealX and ScreenToRealY turn the shifted cross centre back into drawing
            ' units. The screen has no z, so the current Elevazione is used until a snap supplies
            ' one.
            PuntoLatente.y = ScreenToRealY(CursoreR)
            PuntoLatente.z = Elevazione

            ' GP is a new GrafPianta for each move. It serves the notable-point highlights and
            ' several dynamic drawing helpers, and it is set to Nothing after the previews.
            Dim GP As New GrafPianta

            'DISEGNO DI OGGETTI DINAMICI 
            'Evidenziamento dei Punti Topografici 2D________________________________________
            RicercaPuntiTopo2D(e.X, e.Y, IdEntSnap)
            If IdEntSnap > 0 Then 'Trovata
                ' The point is fetched once and serves both the choice of highlight and the snap
                ' position.
                Dim PuntoTp As CubeDoc.CubePuntoTopo = CADPuntiTopo.PointByIndex(IdEntSnap)

                ' An unselected point gets the plain hover highlight. A selected one shows its
                ' notable points instead, but only under the condition below.
                If Not PuntoTp.Sel Then 'Se non è selezionato
                    EvidenziaPuntoTopo2D(IdEntSnap, BufferGraphicTemp)
                Else
                    ' Notable points of a selected object are shown only when no command is
                    ' running and no grip is active.
                    If VarCmdP = "" And TipoGrips = 0 Then
                        ' EvidenziaPuntiNotevoliTopo receives the raw pointer position rather than
                        ' the shifted cross centre, together with PtModoRil.
                        GP.EvidenziaPuntiNotevoliTopo(IdEntSnap, e.X, _
                                                e.Y, BufferGraphicTemp, PtModoRil)
                    End If
                End If

                ' A point snap (Osnap(2)) takes the full 3D position of the topographic point, z
                ' included.
                If SnapOggetto And Osnap(2) Then
                    PuntoLatente.x = PuntoTp.Pos.x
                    PuntoLatente.y = PuntoTp.Pos.y
                    PuntoLatente.z = PuntoTp.Pos.z
                    ' TipoSnap takes 2, the same index as the Osnap(2) switch that allowed this
                    ' snap. Later code only checks that it is above 0.
                    TipoSnap = 2 'Punto
                    If TipoSnap > 0 Then
                        ' SiSimboloOsnap decides whether snap symbols are shown at all. When it
                        ' returns False the snap still moves PuntoLatente, but nothing on screen
                        ' marks it.
                        If SiSimboloOsnap() Then
                            ' The symbol is placed at the snapped position in drawing units, not
                            ' at the pointer.
                            DisegnaSimboloSnap(TipoSnap, PuntoLatente.x, PuntoLatente.y, BufferGraphicTemp)
                        End If
                    End If
                Else
                    ' Assigning False to the Short TipoSnap stores 0. Later tests of TipoSnap = 0
                    ' therefore treat this as "no snap".
                    TipoSnap = False
                End If

                ' A topographic point under the cursor wins outright. The jump skips the entity,
                ' contour, raster and grid searches and goes straight to the status line.
                GoTo 300
            End If

            'Evidenziazione oggetto con OSSNAP
            SelezioneCAD(e.X, e.Y, IdEntSnap, IdEntSel, 0)
            ' This is reached only when no topographic point was found. SelezioneCAD fills
            ' IdEntSnap with the entity for snapping and IdEntSel for selection. Only IdEntSnap
            ' decides this branch.
            If IdEntSnap > 0 Then 'Se è stato trovato un oggetto........vale per OSNAP                
                ' Entita is read once and serves the plane elevation test and the Sel check below.
                Dim Entita As CubeDoc.Types.Disegno = CADEntDisPianta.EntDisPiantaByIndex(IdEntSnap)
                ' For an entity of Tipo 9 with ModoQuota 1, the status elevation is not
                ' Elevazione. It is read from the plane through vertices 1 to 3 as z = x*vcose +
                ' y*vsen + r at the mouse position. Example: vcose 0.1, vsen 0 and r 100 give z
                ' 105 at x 50. r is reused later as a radius, so this value does not carry into
                ' the previews.
                If Entita.Tipo = 9 And ModoQuota = 1 Then
                    Piano3Pti(Entita.Vertex(1), _
                        Entita.Vertex(2), Entita.Vertex(3), vcose, vsen, r)
                    ' Only stringa2 changes, so stringa1 keeps the raw X and Y while the elevation
                    ' comes from the entity's plane.
                    If SistCat Then
                        stringa2 = " ; " & MsgLoader.GetMsg(1883) & " " & MyOutFormat((ScreenToRealX(e.X) * vcose + ScreenToRealY(e.Y) * vsen + r), dec_coord, 0)
                    Else
                        stringa2 = " ; " & MsgLoader.GetMsg(1886) & " " & MyOutFormat((ScreenToRealX(e.X) * vcose + ScreenToRealY(e.Y) * vsen + r), dec_coord, 0)
                    End If
                End If

                ' An unselected entity is highlighted by EvidenziaDin, which receives only the id.
                ' A selected one shows its notable points under the same no-command, no-grip rule
                ' as topographic points.
                If Not Entita.Sel Then
                    EvidenziaDin(IdEntSnap)
                Else
                    If VarCmdP = "" And TipoGrips = 0 Then
                        GP.EvidenziaPuntoNotevoliEnt(IdEntSnap, e.X, e.Y, BufferGraphicTemp)
                    End If
                End If

                ' CoordByOsnap may replace PuntoLatente and sets TipoSnap. A TipoSnap above 0 both
                ' draws the snap symbol and later stops the direction handling applied to
                ' unsnapped points.
                If SnapOggetto = True Then

                    ' CoordByOsnap receives both ids, PuntoLatente to update, TipoSnap to set, and
                    ' the raw pointer location. Every call in this handler passes False as the
                    ' fifth argument.
                    CoordByOsnap(IdEntSnap, IdEntSel, PuntoLatente, TipoSnap, False, e.Location) 'Coordinate punto snap...

                    ' The symbol test repeats the topographic-point pattern: TipoSnap above 0,
                    ' then SiSimboloOsnap, then the symbol at the snapped point.
                    If TipoSnap > 0 Then
                        If SiSimboloOsnap() Then
                            DisegnaSimboloSnap(TipoSnap, PuntoLatente.x, PuntoLatente.y, BufferGraphicTemp)
                        End If
                    End If

                Else 'ne' il cursore e' uno snap ne' l'oggetto e' da snappare
                    TipoSnap = False
                End If
            Else
                'Si mette in ascolto anche di elementi Contorni Estremi ________________________________________
                SelezionaContorno(e.X, e.Y, IdEntSnap, IdEntSel)

                ' Contours are searched only when no entity was found. Finding one highlights it
                ' but sets no snap, so TipoSnap stays at its starting 0 and PuntoLatente stays at
                ' the cross centre.
                If IdEntSnap > 0 Then 'Cerco di selezionare Contorni
                    ' A selected contour is not highlighted again, and nothing else is drawn for
                    ' it here.
                    If Not (CADContorni.ContornoByIndex(IdEntSnap).Sel) Then 'Se non è Sel allora lo evidenzio
                        EvidenziaContorno2D(IdEntSnap, BufferGraphicTemp)
                    End If
                Else
                    'Ricerca Immagine Raster
                    IdEntSnap = IndiceImmagine(e.X, e.Y)
                    If IdEntSnap > 0 Then
                        ' The image is highlighted whether object snap is on or off. Only the snap
                        ' call depends on SnapOggetto.
                        EvidenziaRaster(IdEntSnap, BufferGraphicTemp)
                        If SnapOggetto Then
                            ' Over a raster image the search passes 0 as the entity id.
                            ' CoordByOsnap then gets no entity from the image to snap to.
                            IdEntSnap = 0
                            CoordByOsnap(IdEntSnap, IdEntSel, PuntoLatente, TipoSnap, False, e.Location) 'Coordinate punto snap...
                            If TipoSnap > 0 Then
                                If SiSimboloOsnap() Then
                                    DisegnaSimboloSnap(TipoSnap, PuntoLatente.x, PuntoLatente.y, BufferGraphicTemp)
                                End If
                            End If
                        Else
                            TipoSnap = False
                        End If
                    Else
                        'Reattivato 29/11/10
                        'OsnapGriglia con passo Griglia per Coistr.Geometriche____________________________________
                        If SnapOggetto And ParamOnOff And Osnap(13) Then
                            ' Grid snap is the last search. It runs only when no topographic
                            ' point, entity, contour or image lies under the pointer and all three
                            ' switches are on. Like the raster case, it passes 0 as the entity id.
                            IdEntSnap = 0
                            CoordByOsnap(IdEntSnap, IdEntSel, PuntoLatente, TipoSnap, False, e.Location) 'Coordinate punto snap...
                            If TipoSnap > 0 Then
                                If SiSimboloOsnap() Then
                                    DisegnaSimboloSnap(TipoSnap, PuntoLatente.x, PuntoLatente.y, BufferGraphicTemp)
                                End If
                            End If
                        Else
                            TipoSnap = False
                        End If
                    End If
                End If
            End If

            'LblCoord
300:        LblCoord.Text = stringa1 & stringa2 'Visualizzo le coordinate del Mouse del punto snap se ci sono

            'Cursore 3D
            If LayoutFin = 4 Or LayoutFin = 5 Then
                ' The 3D cursor receives both the raw pointer position in drawing units and the
                ' possibly snapped PuntoLatente with its TipoSnap. It is drawn only for LayoutFin
                ' 4 and 5.
                DisegnaCursore3D(ScreenToRealX(e.X), ScreenToRealY(e.Y), PuntoLatente, TipoSnap)
            End If

            'Sistema il colore dell'entità/elementi in esame __________________________________________
            With CADLayers.LayerByIndex(LayerActive) 'Per determinare il colore.
                ' An ImpostDis value of -1 means "take it from the active layer". ImpostDis(1)
                ' does this for the colour and ImpostDis(2) for the line type. Any other value is
                ' used directly as the colour index or line-type code.
                If ImpostDis(1) = -1 Then
                    ' Pens starts each frame with the colour of the active layer, or of the fixed
                    ' index ImpostDis(1). The contour and pair cases below may recolour it again.
                    Pens.Color = ColorTable(.colore)
                Else
                    Pens.Color = ColorTable(ImpostDis(1))
                End If
                ' Indice is reset before the search, so a search that finds nothing leaves
                ' position 0 and the solid style below.
                Indice = 0
                Dim ci As Short
                If ImpostDis(2) = -1 Then
                    'Sistema il Tipo di linea ______________________________________________________
                    For ci = 0 To (CADLineType.GetCount() - 1)
                        ' Each entry of the line table is checked in order. The first one whose
                        ' Tipo matches the layer's tipo_linea is kept, and the loop stops, so a
                        ' duplicate Tipo further down is never reached.
                        Dim tl As CubeDoc.Types.TipoLinea = CADLineType.LineTypeByIndex(ci)
                        If tl.Tipo = .tipo_linea Then
                            Indice = ci
                            Exit For
                        End If
                    Next
                Else
                    ' This is the same search, matched against the fixed code ImpostDis(2) instead
                    ' of the layer's line type.
                    For ci = 0 To (CADLineType.GetCount() - 1)
                        Dim tl As CubeDoc.Types.TipoLinea = CADLineType.LineTypeByIndex(ci)
                        If tl.Tipo = ImpostDis(2) Then
                            Indice = ci
                            Exit For
                        End If
                    Next
                End If

                ' Indice stays 0 when no line type matches. Entry 0 is always drawn solid without
                ' reading its pattern.
                If Indice = 0 Then 'Solid
                    Pens.DashStyle = Drawing2D.DashStyle.Solid
                    Pens.EndCap = LineCap.Flat
                    Pens.StartCap = LineCap.Flat
                Else
                    ' Line types after position 0 come in two forms. One is a dash pattern scaled
                    ' to the screen. The other is MultiCaps, which the preview shows only as a
                    ' DashDotDot line.
                    Dim tl As CubeDoc.Types.TipoLinea = CADLineType.LineTypeByIndex(Indice)
                    If Not tl.MultiCaps Then
                        ' The line-type pattern is in drawing units, so it is scaled to pixels by
                        ' FattScreen and the layer LineTypeScale. Example: a 0.5 dash with
                        ' FattScreen 4 and scale 2 becomes 4 px. If assigning the pattern throws
                        ' for any reason, the pen falls back to a solid line.
                        Dim PattSng(tl.Pattern.GetUpperBound(0)) As Single
                        ' An empty Pattern array has an upper bound of -1, so PattSng is empty as
                        ' well and the loop does not run.
                        For ci = 0 To tl.Pattern.GetUpperBound(0)
                            PattSng(ci) = tl.Pattern(ci) * FattScreen * .LineTypeScale
                        Next
                        'Disegna la linea con pattern definito dall'utente...
                        Try
                            ' DashStyle Custom must be in effect for DashPattern to take effect.
                            ' Flat caps on both ends and on the dashes keep the drawn lengths
                            ' equal to the scaled pattern.
                            Pens.DashStyle = Drawing2D.DashStyle.Custom
                            Pens.DashCap = Drawing2D.DashCap.Flat
                            Pens.DashPattern = PattSng
                            Pens.EndCap = LineCap.Flat
                            Pens.StartCap = LineCap.Flat
                        Catch ex As Exception
                            Pens.DashStyle = Drawing2D.DashStyle.Solid
                            Pens.EndCap = LineCap.Flat
                            Pens.StartCap = LineCap.Flat
                        End Try
                    Else
                        'Stampa le linee multiCaps
                        Pens.DashStyle = Drawing2D.DashStyle.DashDotDot
                    End If
                End If
                ' The width is set back to 1 after the line type is chosen, whatever branch ran.
                Pens.Width = 1
            End With
            'Disegna lo snap centro della croce quando la funzione disegno non è attiva e fa il piccolo rombo Bianco
            Try
                Select Case VarCmdP
                    Case ""
                        il_Pens.Width = 1
                        ' il_Pens is reset here because the grip previews draw with it. Outside
                        ' this case it keeps its constructor settings, gray and solid.
                        il_Pens.DashStyle = Drawing2D.DashStyle.Solid 'Reimposta la linea per l'evidenziazione della figura
                        il_Pens.EndCap = LineCap.Flat
                        il_Pens.StartCap = LineCap.Flat

                        ' TipoGrips 1 to 100 are entity grips and 101 to 200 are topographic point
                        ' grips. The highlight pen takes the owner's colour, or its layer colour
                        ' when the colour is -1.
                        If TipoGrips > 0 And TipoGrips <= 100 Then 'Grips Entità
                            ' MemIdSel names the grabbed entity. A colour of -1 means "take the
                            ' layer's colour", the same convention ImpostDis uses above.
                            With CADEntDisPianta.EntDisPiantaByIndex(MemIdSel)
                                If .Colore = -1 Then
                                    With CADLayers.LayerByIndex(.Layer)
                                        il_Pens.Color = ColorTable(.colore)
                                    End With
                                Else
                                    il_Pens.Color = ColorTable(.Colore)
                                End If
                            End With
                        ElseIf TipoGrips > 100 And TipoGrips <= 200 Then 'Punti topografici
                            ' For grips above 100, MemIdSel indexes the topographic points
                            ' instead. The symbol colour ColoreSimb decides the pen, with -1
                            ' meaning "take the point's layer colour".
                            With CADPuntiTopo.PointByIndex(MemIdSel)
                                'Sistema i colori dell'entita da selezionare________________________________
                                Dim LayerPuntoTopo As CubeDoc.Types.Layer = CADLayers.LayerByIndex(.Layer)
                                If .ColoreSimb = -1 Then
                                    il_Pens.Color = ColorTable(LayerPuntoTopo.colore)
                                Else
                                    il_Pens.Color = ColorTable(.ColoreSimb)
                                End If
                            End With
                        End If

                        ' With no grips active, a gray pickbox 2*dim_sa wide is drawn. Its +1
                        ' offset centres it on the shifted cross centre. Example: dim_sa 4 spans
                        ' e.X-3 to e.X+5.
                        If TipoGrips = 0 Then 'Grips non attivati
                            BufferGraphicTemp.DrawRectangle(System.Drawing.Pens.Gray _
                                    , e.X - dim_sa + 1, e.Y - dim_sa + 1, dim_sa * 2, dim_sa * 2)
                        Else
                            ' Grips 1, 2, 34 and 35 show only a straight line from P1Click to
                            ' PuntoLatente, drawn with il_Pens in the owner's colour. They draw
                            ' nothing unless MemIdSel is above 0.
                            If (TipoGrips = 1 Or TipoGrips = 2 _
                               Or TipoGrips = 34 Or TipoGrips = 35) _
                                             And MemIdSel > 0 Then 'Grips di Linee PLine
                                ' ControlloDirezione runs only when TipoSnap is 0. A point found
                                ' by a snap reaches the preview as CoordByOsnap left it. Every
                                ' preview below repeats this guard before using PuntoLatente.
                                If TipoSnap = 0 Then
                                    ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, _
                                        PuntoLatente.x, PuntoLatente.y, PuntoLatente.z, 0)
                                End If
                                '___________________________________________________________________________________________
                                BufferGraphicTemp.DrawLine(il_Pens, RealToScreenX(P1Click.x), _
                                    RealToScreenY(P1Click.y), RealToScreenX(PuntoLatente.x), _
                                    RealToScreenY(PuntoLatente.y))
                            ElseIf (TipoGrips = 10) _
                                        Or (TipoGrips = 11) _
                                        Or (TipoGrips = 12) Then  'Grips Cerchio

                                If TipoGrips = 10 Then 'Cerchio...primo grip (0)
                                    ' The grabbed grip is replaced by the cursor among the three
                                    ' defining points, and the circle is rebuilt through them. The
                                    ' arc runs from the first point's direction (ApA) for a sweep
                                    ' ApL wrapped into 0 to 2π. Example: directions 350° and 20°
                                    ' give a 30° sweep.
                                    CerchioPer3Pti(PuntoLatente.x, PuntoLatente.y, P2Click.x, P2Click.y, _
                                                    P1Click.x, P1Click.y, VertiXG, VertiYG, r)
                                    If r > 0 Then
                                        xx = PuntoLatente.x - VertiXG
                                        yy = PuntoLatente.y - VertiYG
                                        Azimut(xx, yy, ApA)
                                        AzimutToDirez(ApA)

                                        xx = P1Click.x - VertiXG
                                        yy = P1Click.y - VertiYG
                                        Azimut(xx, yy, ApL)
                                        AzimutToDirez(ApL)
                                        ApL = ApL - ApA
                                        If ApL < 0 Then ApL = 2 * PI + ApL
                                    End If
                                End If

                                ' Grip 11 puts the cursor third among the three points, after
                                ' P1Click and P2Click. The arc then runs from P1Click's direction
                                ' to the cursor's.
                                If TipoGrips = 11 Then 'Cerchio...secondo grip (1)
                                    CerchioPer3Pti(P1Click.x, P1Click.y, P2Click.x, P2Click.y, _
                                                    PuntoLatente.x, PuntoLatente.y, VertiXG, VertiYG, r)
                                    If r > 0 Then
                                        xx = P1Click.x - VertiXG
                                        yy = P1Click.y - VertiYG
                                        Azimut(xx, yy, ApA)
                                        AzimutToDirez(ApA)
                                        xx = PuntoLatente.x - VertiXG
                                        yy = PuntoLatente.y - VertiYG
                                        Azimut(xx, yy, ApL)
                                        AzimutToDirez(ApL)
                                        ApL = ApL - ApA
                                        If ApL < 0 Then ApL = 2 * PI + ApL
                                    End If
                                End If

                                ' Grip 12 puts the cursor between P1Click and P2Click. The arc
                                ' runs from P1Click's direction to P2Click's, and the cursor only
                                ' changes its curvature.
                                If TipoGrips = 12 Then 'Cerchio...terzo grip (2)
                                    CerchioPer3Pti(P1Click.x, P1Click.y, PuntoLatente.x, PuntoLatente.y, _
                                            P2Click.x, P2Click.y, VertiXG, VertiYG, r)
                                    If r > 0 Then
                                        xx = P1Click.x - VertiXG
                                        yy = P1Click.y - VertiYG
                                        Azimut(xx, yy, ApA)
                                        AzimutToDirez(ApA)
                                        xx = P2Click.x - VertiXG
                                        yy = P2Click.y - VertiYG
                                        Azimut(xx, yy, ApL)
                                        AzimutToDirez(ApL)
                                        ApL = ApL - ApA
                                        If ApL < 0 Then ApL = 2 * PI + ApL
                                    End If
                                End If

                                ' Nothing is drawn when r is not positive.
                                If r > 0 Then 'Rappresenta il cerchio da modificare
                                    ' DashStyle is set on PensG for the radius line below. The arc
                                    ' itself uses il_Pens, so it keeps the owner's colour and a
                                    ' solid line.
                                    PensG.DashStyle = Drawing2D.DashStyle.Dash
                                    ' DrawArc takes the top-left corner of the bounding square in
                                    ' pixels. In drawing units that corner is the centre minus r
                                    ' in X and plus r in Y, because drawing Y grows upward.
                                    ' Example: centre (10, 10), r 5 and FattScreen 2 give the
                                    ' corner at drawing (5, 15) and a 20 px side.
                                    BufferGraphicTemp.DrawArc( _
                                            il_Pens _
                                            , RealToScreenX(VertiXG - r), RealToScreenY(VertiYG + r) _
                                            , CType(r * 2 * FattScreen, Single), CType(r * 2 * FattScreen, Single) _
                                            , CType(ApA * 180 / PI, Single), CType(ApL * 180 / PI, Single))
                                    ' The dashed line from the centre to the cursor shows the
                                    ' radius being dragged. It uses the same cursor point
                                    ' whichever of the three grips is held.
                                    BufferGraphicTemp.DrawLine(PensG, RealToScreenX(VertiXG), RealToScreenY(VertiYG) _
                                                                     , RealToScreenX(PuntoLatente.x), RealToScreenY(PuntoLatente.y))

                                    'Dimensione e posizionamento del raggio
                                    If InfoCursore = 1 Or InfoCursore = 4 Or _
                                        InfoCursore = 5 Or InfoCursore = 6 Then
                                        ' xx, yy and ApA are recomputed from the centre to the
                                        ' cursor, because the arc code above left them pointing at
                                        ' other points.
                                        xx = PuntoLatente.x - VertiXG
                                        yy = PuntoLatente.y - VertiYG
                                        Azimut(xx, yy, ApA)
                                        AzimutToDirez(ApA)
                                        ' The label is drawn at the origin of a transform moved to
                                        ' the midpoint of the radius and rotated along it.
                                        ' ResetTransform afterwards is required, or every later
                                        ' drawing in this frame would inherit the shift and
                                        ' rotation.
                                        BufferGraphicTemp.TranslateTransform(RealToScreenX(VertiXG + xx / 2), RealToScreenY(VertiYG + yy / 2))
                                        ' When the direction lies between 90° and 270° (ends
                                        ' included), the text is turned a further 180° so it never
                                        ' reads upside down. Example: 200° is drawn at 20°, while
                                        ' 80° stays at 80°.
                                        If ApA >= PI / 2 And ApA <= (PI / 2 + PI) Then
                                            BufferGraphicTemp.RotateTransform(CType((ApA - PI) * 180 / PI, Single))
                                        Else
                                            BufferGraphicTemp.RotateTransform(CType(ApA * 180 / PI, Single))
                                        End If
                                        ' The label is GetMsg(1887) followed by the
                                        ' centre-to-cursor length with dec_mis decimals. It is
                                        ' drawn at (0, 0), which the transform places at the
                                        ' midpoint of the radius.
                                        BufferGraphicTemp.DrawString(MsgLoader.GetMsg(1887) & " " & MyOutFormat(Sqrt(xx * xx + yy * yy), dec_mis, 0), Dimensioni, Brushes.Gray, 0, 0)
                                        BufferGraphicTemp.ResetTransform()
                                    End If

                                End If
                            ElseIf TipoGrips = 7 Then 'Grips di SchizzoEllisse 
                                If TipoSnap = 0 Then
                                    ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, _
                                        PuntoLatente.x, PuntoLatente.y, PuntoLatente.z, 0)
                                End If

                                ' Grip 7 treats P1Click as the centre and takes the radius as the
                                ' straight distance to the cursor. Example: P1Click (0, 0) and the
                                ' cursor at (3, 4) give r 5.
                                r = Sqrt((P1Click.x - PuntoLatente.x) ^ 2 + (P1Click.y - PuntoLatente.y) ^ 2)
                                PensG.DashStyle = Drawing2D.DashStyle.Dash
                                ' DrawEllipse with equal width and height draws a circle in the
                                ' owner's colour. Its corner uses the same "centre minus r, plus
                                ' r" form as DrawArc.
                                BufferGraphicTemp.DrawEllipse(il_Pens, RealToScreenX(P1Click.x - r), _
                                        RealToScreenY(P1Click.y + r), CType(r * 2 * FattScreen, Single), _
                                        CType(r * 2 * FattScreen, Single))

                                BufferGraphicTemp.DrawLine(PensG, RealToScreenX(P1Click.x), _
                                        RealToScreenY(P1Click.y), RealToScreenX(PuntoLatente.x), _
                                        RealToScreenY(PuntoLatente.y))
                                'Dimensione e posizionamento del raggio
                                If InfoCursore = 1 Or InfoCursore = 4 Or _
                                    InfoCursore = 5 Or InfoCursore = 6 Then
                                    ' The radius label uses the same translate, rotate and
                                    ' ResetTransform sequence as the circle grips, centred between
                                    ' P1Click and the cursor.
                                    xx = PuntoLatente.x - P1Click.x
                                    yy = PuntoLatente.y - P1Click.y
                                    Azimut(xx, yy, ApA)
                                    AzimutToDirez(ApA)
                                    BufferGraphicTemp.TranslateTransform(RealToScreenX(P1Click.x + xx / 2), RealToScreenY(P1Click.y + yy / 2))
                                    If ApA >= PI / 2 And ApA <= (PI / 2 + PI) Then
                                        BufferGraphicTemp.RotateTransform(CType((ApA - PI) * 180 / PI, Single))
                                    Else
                                        BufferGraphicTemp.RotateTransform(CType(ApA * 180 / PI, Single))
                                    End If
                                    BufferGraphicTemp.DrawString(MsgLoader.GetMsg(1887) & " " & MyOutFormat(Sqrt(xx * xx + yy * yy), dec_mis, 0), Dimensioni, Brushes.Gray, 0, 0)
                                    BufferGraphicTemp.ResetTransform()
                                End If
                            ElseIf (TipoGrips = 13) Or (TipoGrips = 18) _
                                 Or (TipoGrips = 39) Or (TipoGrips = 45) Then 'Grips Polilinea e rettangolo

                                ' For these grips the grabbed vertex is MemIdSub_i of entity
                                ' MemIdSel. The preview shows a dashed guide from P1Click to the
                                ' cursor and rejoins the neighbouring vertices to the cursor in
                                ' the owner's colour.
                                With CADEntDisPianta.EntDisPiantaByIndex(MemIdSel)
                                    PensG.DashStyle = Drawing2D.DashStyle.Dash
                                    If TipoSnap = 0 Then
                                        ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, _
                                            PuntoLatente.x, PuntoLatente.y, PuntoLatente.z, 0)
                                    End If
                                    ' The dashed guide goes from P1Click to the cursor, showing
                                    ' how far the vertex is being dragged.
                                    BufferGraphicTemp.DrawLine(PensG, RealToScreenX(P1Click.x), _
                                    RealToScreenY(P1Click.y), RealToScreenX(PuntoLatente.x), _
                                    RealToScreenY(PuntoLatente.y))

                                    ' Only the segments touching the grabbed vertex are drawn. The
                                    ' previous one exists only when MemIdSub_i > 1 and the next
                                    ' only when MemIdSub_i < Num.
                                    If MemIdSub_i > 1 Then
                                        BufferGraphicTemp.DrawLine(il_Pens, RealToScreenX(.Vertex(MemIdSub_i - 1).x), _
                                        RealToScreenY(.Vertex(MemIdSub_i - 1).y), RealToScreenX(PuntoLatente.x), _
                                        RealToScreenY(PuntoLatente.y))
                                    End If
                                    If MemIdSub_i < .Num Then
                                        BufferGraphicTemp.DrawLine(il_Pens, RealToScreenX(.Vertex(MemIdSub_i + 1).x), _
                                        RealToScreenY(.Vertex(MemIdSub_i + 1).y), RealToScreenX(PuntoLatente.x), _
                                        RealToScreenY(PuntoLatente.y))
                                    End If
                                End With
                            ElseIf (TipoGrips = 57) Or (TipoGrips = 58) Then 'Grip di spostamento segmento
                                With CADEntDisPianta.EntDisPiantaByIndex(MemIdSel)
                                    ' PensG is set to Dash for the moved segment drawn below. The
                                    ' neighbour links use il_Pens and so stay solid in the owner's
                                    ' colour.
                                    PensG.DashStyle = Drawing2D.DashStyle.Dash
                                    ' Moving a segment keeps its length and direction and centres
                                    ' it on the cursor. r is half its length and Ang its bearing,
                                    ' with Sin giving x and Cos giving y. Example: a segment from
                                    ' (0,0) to (6,8) dragged to (100,100) is drawn from (97,96) to
                                    ' (103,104).
                                    xx = .Vertex(MemIdSub_i + 1).x - .Vertex(MemIdSub_i).x
                                    yy = .Vertex(MemIdSub_i + 1).y - .Vertex(MemIdSub_i).y
                                    r = Sqrt(xx * xx + yy * yy) / 2
                                    ' Ang is the bearing of the segment from vertex MemIdSub_i to
                                    ' MemIdSub_i + 1. It is not converted by AzimutToDirez,
                                    ' because it is used only through Sin and Cos.
                                    Azimut(xx, yy, Ang)
                                    If TipoSnap = 0 Then
                                        ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, _
                                            PuntoLatente.x, PuntoLatente.y, PuntoLatente.z, 0)
                                    End If
                                    ' The moved segment is drawn dashed, from PuntoLatente minus r
                                    ' along Ang to PuntoLatente plus r along Ang. Only its centre
                                    ' follows the cursor.
                                    BufferGraphicTemp.DrawLine(PensG, RealToScreenX(PuntoLatente.x - r * Math.Sin(Ang)), _
                                    RealToScreenY(PuntoLatente.y - r * Math.Cos(Ang)), RealToScreenX(PuntoLatente.x + r * Math.Sin(Ang)), _
                                    RealToScreenY(PuntoLatente.y + r * Math.Cos(Ang)))

                                    ' The neighbour before the segment exists only from the second
                                    ' vertex on, and it joins the segment's first end. The one
                                    ' after is vertex MemIdSub_i + 2, and it joins the second end.
                                    ' It exists only while the segment is not the last one, hence
                                    ' MemIdSub_i < .Num - 1.
                                    If MemIdSub_i > 1 Then
                                        BufferGraphicTemp.DrawLine(il_Pens, RealToScreenX(.Vertex(MemIdSub_i - 1).x), _
                                        RealToScreenY(.Vertex(MemIdSub_i - 1).y), RealToScreenX(PuntoLatente.x - r * Math.Sin(Ang)), _
                                        RealToScreenY(PuntoLatente.y - r * Math.Cos(Ang)))
                                    End If
                                    If MemIdSub_i < .Num - 1 Then
                                        BufferGraphicTemp.DrawLine(il_Pens, RealToScreenX(.Vertex(MemIdSub_i + 2).x), _
                                        RealToScreenY(.Vertex(MemIdSub_i + 2).y), RealToScreenX(PuntoLatente.x + r * Math.Sin(Ang)), _
                                        RealToScreenY(PuntoLatente.y + r * Math.Cos(Ang)))
                                    End If
                                End With
                            Else

                                ' Grid grips have three vertices. Whichever one MemIdSub_i names
                                ' is replaced by the cursor, and lines run from the other two to
                                ' it. Any other MemIdSub_i value draws nothing.
                                If TipoGrips = 28 Then 'Grips di griglia
                                    With CADEntDisPianta.EntDisPiantaByIndex(MemIdSel)
                                        If TipoSnap = 0 Then
                                            ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, _
                                                PuntoLatente.x, PuntoLatente.y, PuntoLatente.z, 0)
                                        End If
                                        Select Case MemIdSub_i
                                            Case 1
                                                BufferGraphicTemp.DrawLine(il_Pens, RealToScreenX(.Vertex(2).x), _
                                                RealToScreenY(.Vertex(2).y), RealToScreenX(PuntoLatente.x), _
                                                RealToScreenY(PuntoLatente.y))
                                                BufferGraphicTemp.DrawLine(il_Pens, RealToScreenX(.Vertex(3).x), _
                                                RealToScreenY(.Vertex(3).y), RealToScreenX(PuntoLatente.x), _
                                                RealToScreenY(PuntoLatente.y))
                                            Case 2
                                                BufferGraphicTemp.DrawLine(il_Pens, RealToScreenX(.Vertex(1).x), _
                                                RealToScreenY(.Vertex(1).y), RealToScreenX(PuntoLatente.x), _
                                                RealToScreenY(PuntoLatente.y))
                                                BufferGraphicTemp.DrawLine(il_Pens, RealToScreenX(.Vertex(3).x), _
                                                RealToScreenY(.Vertex(3).y), RealToScreenX(PuntoLatente.x), _
                                                RealToScreenY(PuntoLatente.y))
                                            Case 3
                                                BufferGraphicTemp.DrawLine(il_Pens, RealToScreenX(.Vertex(1).x), _
                                                RealToScreenY(.Vertex(1).y), RealToScreenX(PuntoLatente.x), _
                                                RealToScreenY(PuntoLatente.y))
                                                BufferGraphicTemp.DrawLine(il_Pens, RealToScreenX(.Vertex(2).x), _
                                                RealToScreenY(.Vertex(2).y), RealToScreenX(PuntoLatente.x), _
                                                RealToScreenY(PuntoLatente.y))
                                        End Select
                                    End With
                                ElseIf TipoGrips = 31 Then 'Grips TESTO
                                    ' The text grip works on a copy. DimCad is cloned without
                                    ' being added to the entity list, so the stored text keeps its
                                    ' rotation while the preview shows the new one.
                                    Dim EntTesto As CubeDoc.Types.Disegno = CADEntDisPianta.EntDisPiantaByIndex(MemIdSel)
                                    If TipoSnap = 0 Then
                                        ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, _
                                            PuntoLatente.x, PuntoLatente.y, PuntoLatente.z, 0)
                                    End If
                                    Dim DimCad As CubeDoc.Types.Disegno = EntTesto.CloneExNoAddToEntityList(EntTesto.EntityType)
                                    ' DimCad gets a one-element Vertex array and empty strings
                                    ' before the copy is made.
                                    ReDim DimCad.Vertex(0)
                                    DimCad.Stri = ""
                                    DimCad.StriNomi = ""
                                    CreaCopiaEntCAD(EntTesto, DimCad)
                                    '....coordinate verso del cursore evidenziato,punto finale, punto base
                                    xx = PuntoLatente.x - DimCad.Vertex(1).x
                                    yy = PuntoLatente.y - DimCad.Vertex(1).y
                                    Azimut(xx, yy, Ang)
                                    AzimutToDirez(Ang)
                                    ' The new angle is written into the copy DimCad only. EntTesto
                                    ' is not changed by this preview.
                                    DimCad.Vertex(2).y = Ang
                                    'Disegna il cursore con linetta di rif. e testo di con dimensioni variabili
                                    Call DisegnoDinamicoSingolaEnt(DimCad, BufferGraphicTemp, P1Click.x, P1Click.y)
                                ElseIf (TipoGrips = 3 Or TipoGrips = 4 Or _
                                       TipoGrips = 5 Or TipoGrips = 6 Or _
                                       TipoGrips = 8 Or TipoGrips = 9 Or _
                                       TipoGrips = 14 Or TipoGrips = 15 Or TipoGrips = 16 Or _
                                       TipoGrips = 17 Or TipoGrips = 19 Or _
                                       TipoGrips = 20 Or TipoGrips = 21 Or TipoGrips = 22 Or _
                                       TipoGrips = 29 Or TipoGrips = 30 Or _
                                       TipoGrips = 33 Or TipoGrips = 36 Or TipoGrips = 37 Or TipoGrips = 40 Or _
                                       TipoGrips = 41 Or TipoGrips = 43 Or _
                                       TipoGrips = 46 Or TipoGrips = 47) _
                                             And _
                                             MemIdSel > 0 Then
                                    'Grips _Disegna______________________________________________________________________________
                                    Dim EntGrip As CubeDoc.Types.Disegno = CADEntDisPianta.EntDisPiantaByIndex(MemIdSel)
                                    ' These grips preview the whole entity. A dashed guide runs
                                    ' from P1Click to the cursor, then DisegnoDinamicoSingolaEnt
                                    ' draws EntGrip with the cursor position passed in. Nothing is
                                    ' drawn unless MemIdSel is above 0.
                                    PensG.DashStyle = Drawing2D.DashStyle.Dash

                                    If TipoSnap = 0 Then
                                        ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, _
                                            PuntoLatente.x, PuntoLatente.y, PuntoLatente.z, 0)
                                    End If

                                    BufferGraphicTemp.DrawLine(PensG, RealToScreenX(P1Click.x), _
                                    RealToScreenY(P1Click.y), RealToScreenX(PuntoLatente.x), _
                                    RealToScreenY(PuntoLatente.y))
                                    Call DisegnoDinamicoSingolaEnt(EntGrip, BufferGraphicTemp, _
                                            PuntoLatente.x, PuntoLatente.y)
                                ElseIf TipoGrips = 32 Then 'Grips spline
                                    ' The spline grip draws dashed guides from P1Click and from
                                    ' both neighbours to the cursor. It then draws the spline
                                    ' itself, in the owner's colour, with the cursor in place of
                                    ' the grabbed vertex.
                                    With CADEntDisPianta.EntDisPiantaByIndex(MemIdSel) 'Modificati comandi 21/01/09
                                        PensG.DashStyle = Drawing2D.DashStyle.Dash
                                        If TipoSnap = 0 Then
                                            ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, _
                                                PuntoLatente.x, PuntoLatente.y, PuntoLatente.z, 0)
                                        End If

                                        BufferGraphicTemp.DrawLine(PensG, RealToScreenX(P1Click.x), _
                                        RealToScreenY(P1Click.y), RealToScreenX(PuntoLatente.x), _
                                        RealToScreenY(PuntoLatente.y))
                                        ' The neighbour guides follow the same bounds as the
                                        ' polyline grips: the previous vertex from MemIdSub_i 2
                                        ' on, and the next one up to Num - 1.
                                        If MemIdSub_i > 1 Then
                                            BufferGraphicTemp.DrawLine(PensG, RealToScreenX(.Vertex(MemIdSub_i - 1).x), _
                                            RealToScreenY(.Vertex(MemIdSub_i - 1).y), RealToScreenX(PuntoLatente.x), _
                                            RealToScreenY(PuntoLatente.y))
                                        End If
                                        If MemIdSub_i < .Num Then
                                            BufferGraphicTemp.DrawLine(PensG, RealToScreenX(.Vertex(MemIdSub_i + 1).x), _
                                            RealToScreenY(.Vertex(MemIdSub_i + 1).y), RealToScreenX(PuntoLatente.x), _
                                            RealToScreenY(PuntoLatente.y))
                                        End If
                                        PensG.DashStyle = Drawing2D.DashStyle.Solid
                                        ' The preview spline replaces the grabbed vertex
                                        ' MemIdSub_i by the cursor. Vertices are 1-based (1 to
                                        ' Num) and points 0-based, hence hi-1. Vertex(0).x is read
                                        ' as the curve tension, not as a vertex.
                                        ReDim mPolygon(.Num - 1)
                                        Dim hi As Integer
                                        For hi = 1 To .Num
                                            ' Example: Num 4 with MemIdSub_i 2 gives points from
                                            ' vertex 1, the cursor, vertex 3 and vertex 4, in that
                                            ' order.
                                            If hi <> MemIdSub_i Then
                                                mPolygon(hi - 1).X = RealToScreenX(.Vertex(hi).x)
                                                mPolygon(hi - 1).Y = RealToScreenY(.Vertex(hi).y)
                                            Else
                                                mPolygon(hi - 1).X = RealToScreenX(PuntoLatente.x)
                                                mPolygon(hi - 1).Y = RealToScreenY(PuntoLatente.y)
                                            End If
                                        Next
                                        ' An open spline (Flag 0) is drawn with DrawCurve through
                                        ' all Num points. The curve passes through every point,
                                        ' the cursor included.
                                        If .Flag = 0 Then
                                            BufferGraphicTemp.DrawCurve(il_Pens, mPolygon _
                                                        , .Vertex(0).x)
                                        Else
                                            ' A closed spline (Flag not 0) drops the last point
                                            ' before DrawClosedCurve. Example: Num 5 gives 5
                                            ' points for an open curve and 4 for a closed one.
                                            ReDim Preserve mPolygon(mPolygon.GetUpperBound(0) - 1)
                                            BufferGraphicTemp.DrawClosedCurve(il_Pens, mPolygon _
                                                        , .Vertex(0).x, FillMode.Alternate)
                                        End If
                                    End With

                                ElseIf TipoGrips = 23 Or TipoGrips = 24 Then
                                    'Grips Statistiche quotatura lineare___________________________________________________
                                    With CADEntDisPianta.EntDisPiantaByIndex(MemIdSel)
                                        ' These linear dimension grips move the dimension line.
                                        ' P1Click and P2Click are the measured points, and the
                                        ' cursor sets where the dimension line lies.
                                        If TipoSnap = 0 Then
                                            ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, _
                                                PuntoLatente.x, PuntoLatente.y, PuntoLatente.z, 0)
                                        End If
                                        ' The cursor is projected onto line P1 to P2. (xx, yy) is
                                        ' then the offset of the dimension line from the measured
                                        ' points, and r its length. Example: P1 (0,0), P2 (10,0)
                                        ' and cursor (4,3) give foot (4,0), r 3, and the dimension
                                        ' line from (0,3) to (10,3).
                                        ProiectionPointOnLine(P1Click.x, P1Click.y, _
                                            P2Click.x, P2Click.y, PuntoLatente.x, PuntoLatente.y, _
                                            CoordC, CoordR)
                                        xx = PuntoLatente.x - CoordC
                                        yy = PuntoLatente.y - CoordR
                                        Azimut(xx, yy, ApA)
                                        r = Sqrt(xx * xx + yy * yy) 'Distanza

                                        PensG.DashStyle = Drawing2D.DashStyle.Dash
                                        ' With Flag 1 the extension lines run vertically to the
                                        ' cursor's Y, and the dimension line is horizontal at that
                                        ' Y. With Flag 2 they run horizontally to the cursor's X,
                                        ' with a vertical dimension line.
                                        If .Flag = 1 Then 'Quota vert
                                            ' Example for Flag 1: P1 (0, 0), P2 (10, 2) and the
                                            ' cursor at y 5 give extension lines up to y 5 and a
                                            ' dimension line from (0, 5) to (10, 5).
                                            BufferGraphicTemp.DrawLine(PensG, RealToScreenX(P1Click.x), _
                                            RealToScreenY(P1Click.y), RealToScreenX(P1Click.x), _
                                            RealToScreenY(PuntoLatente.y))
                                            BufferGraphicTemp.DrawLine(PensG, RealToScreenX(P2Click.x), _
                                            RealToScreenY(P2Click.y), RealToScreenX(P2Click.x), _
                                            RealToScreenY(PuntoLatente.y))
                                            BufferGraphicTemp.DrawLine(PensG, RealToScreenX(P1Click.x), _
                                            RealToScreenY(PuntoLatente.y), RealToScreenX(P2Click.x), _
                                            RealToScreenY(PuntoLatente.y))
                                        ElseIf .Flag = 2 Then 'Quota oriz
                                            ' Example for Flag 2: P1 (0, 0), P2 (2, 10) and the
                                            ' cursor at x 5 give a vertical dimension line at x 5,
                                            ' running from y 0 to y 10.
                                            BufferGraphicTemp.DrawLine(PensG, RealToScreenX(P1Click.x), _
                                            RealToScreenY(P1Click.y), RealToScreenX(PuntoLatente.x), _
                                            RealToScreenY(P1Click.y))
                                            BufferGraphicTemp.DrawLine(PensG, RealToScreenX(P2Click.x), _
                                            RealToScreenY(P2Click.y), RealToScreenX(PuntoLatente.x), _
                                            RealToScreenY(P2Click.y))
                                            BufferGraphicTemp.DrawLine(PensG, RealToScreenX(PuntoLatente.x), _
                                            RealToScreenY(P1Click.y), RealToScreenX(PuntoLatente.x), _
                                            RealToScreenY(P2Click.y))
                                        Else 'Quota parallela
                                            ' Any other Flag gives a parallel dimension. Both
                                            ' points move by r along ApA, the bearing from the
                                            ' projection foot to the cursor. With the example
                                            ' above, ApA is 0, so (Sin, Cos) is (0, 1) and both
                                            ' ends rise by 3.
                                            BufferGraphicTemp.DrawLine(PensG, RealToScreenX(P1Click.x), _
                                            RealToScreenY(P1Click.y), RealToScreenX(P1Click.x + r * Sin(ApA)), _
                                            RealToScreenY(P1Click.y + r * Cos(ApA)))
                                            BufferGraphicTemp.DrawLine(PensG, RealToScreenX(P2Click.x), _
                                            RealToScreenY(P2Click.y), RealToScreenX(P2Click.x + r * Sin(ApA)), _
                                            RealToScreenY(P2Click.y + r * Cos(ApA)))
                                            BufferGraphicTemp.DrawLine(PensG, RealToScreenX(P1Click.x + r * Sin(ApA)), _
                                            RealToScreenY(P1Click.y + r * Cos(ApA)), RealToScreenX(P2Click.x + r * Sin(ApA)), _
                                            RealToScreenY(P2Click.y + r * Cos(ApA)))
                                        End If
                                    End With
                                ElseIf TipoGrips = 25 Or TipoGrips = 26 Then
                                    'Grips Statistiche di Quotatura________________________________________________________
                                    PensG.DashStyle = Drawing2D.DashStyle.Dash
                                    ' Grips 25 and 26 show only the dashed guide from P1Click to
                                    ' the cursor.
                                    If TipoSnap = 0 Then
                                        ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, _
                                            PuntoLatente.x, PuntoLatente.y, PuntoLatente.z, 0)
                                    End If
                                    BufferGraphicTemp.DrawLine(PensG, RealToScreenX(P1Click.x), _
                                    RealToScreenY(P1Click.y), RealToScreenX(PuntoLatente.x), _
                                    RealToScreenY(PuntoLatente.y))
                                ElseIf TipoGrips = 27 And MemIdSel > 0 Then
                                    'Grips __________________________________QUOTATURA ANGOLARE
                                    Dim EntQuota As CubeDoc.Types.Disegno = CADEntDisPianta.EntDisPiantaByIndex(MemIdSel)
                                    ' The angular dimension grip shows the guide, then the
                                    ' dimension's own text at the cursor, rotated by the stored
                                    ' angle.
                                    With EntQuota
                                        PensG.DashStyle = Drawing2D.DashStyle.Dash
                                        If TipoSnap = 0 Then
                                            ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, _
                                                PuntoLatente.x, PuntoLatente.y, PuntoLatente.z, 0)
                                        End If
                                        BufferGraphicTemp.DrawLine(PensG, RealToScreenX(P1Click.x), _
                                        RealToScreenY(P1Click.y), RealToScreenX(PuntoLatente.x), _
                                        RealToScreenY(PuntoLatente.y))

                                        ' The font height is the stored text height (Vertex(10).x)
                                        ' turned into pixels by CharFact and FattScreen. The font
                                        ' family comes from StriNomi. Vertex(11).x is the text
                                        ' rotation in radians. A height of 0 makes the Font
                                        ' constructor throw, which the outer Catch reports in a
                                        ' message box.
                                        r = .Vertex(10).x * CharFact * FattScreen
                                        Dim dimensioniLocale As New System.Drawing.Font(.StriNomi, CType(r, Single), System.Drawing.FontStyle.Regular)
                                        ' The transform puts the text origin at the cursor and
                                        ' turns it by Vertex(11).x in degrees. ResetTransform
                                        ' afterwards keeps later drawing unturned.
                                        BufferGraphicTemp.TranslateTransform(RealToScreenX(PuntoLatente.x), RealToScreenY(PuntoLatente.y))
                                        BufferGraphicTemp.RotateTransform(CType(.Vertex(11).x * 180 / PI, Single))
                                        ' StringaQuotatura builds the text from the stored entity
                                        ' EntQuota, so the preview shows the current value and not
                                        ' one computed from the cursor.
                                        BufferGraphicTemp.DrawString(StringaQuotatura(EntQuota), dimensioniLocale, Brushes.Gray, 0, 0)
                                        BufferGraphicTemp.ResetTransform()
                                        ' The local font is disposed right after use. Only
                                        ' Dimensioni lives for the whole handler.
                                        dimensioniLocale.Dispose()
                                    End With
                                ElseIf TipoGrips = 38 And MemIdSel > 0 Then
                                    'Grips __________________________________AREA
                                    With CADEntDisPianta.EntDisPiantaByIndex(MemIdSel)
                                        ' The area grip previews the stored label .Stri at the
                                        ' cursor. Its height comes from Vertex(0).z through
                                        ' CharFact and FattScreen.
                                        PensG.DashStyle = Drawing2D.DashStyle.Dash
                                        If TipoSnap = 0 Then
                                            ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, _
                                                PuntoLatente.x, PuntoLatente.y, PuntoLatente.z, 0)
                                        End If
                                        BufferGraphicTemp.DrawLine(PensG, RealToScreenX(P1Click.x), _
                                        RealToScreenY(P1Click.y), RealToScreenX(PuntoLatente.x), _
                                        RealToScreenY(PuntoLatente.y))
                                        r = .Vertex(0).z * CharFact * FattScreen
                                        Dim dimensioniLocale As New System.Drawing.Font(.StriNomi, CType(r, Single), System.Drawing.FontStyle.Regular)

                                        BufferGraphicTemp.TranslateTransform(RealToScreenX(PuntoLatente.x), RealToScreenY(PuntoLatente.y))
                                        ' The text follows the bearing of the first side, from
                                        ' Vertex(1) to Vertex(2).
                                        xx = .Vertex(2).x - .Vertex(1).x
                                        yy = .Vertex(2).y - .Vertex(1).y
                                        Azimut(xx, yy, Ang)
                                        ' A label along the first side whose bearing is 180° or
                                        ' more is turned back by 180° so it reads left to right.
                                        ' Example: 250° becomes 70°.
                                        If Ang >= PI And Ang < (PI * 2) Then Ang = Ang - PI
                                        AzimutToDirez(Ang)
                                        BufferGraphicTemp.RotateTransform(CType((Ang * 180 / PI), Single))
                                        BufferGraphicTemp.DrawString(.Stri, dimensioniLocale, Brushes.Gray, 0, 0)
                                        BufferGraphicTemp.ResetTransform()
                                        dimensioniLocale.Dispose()
                                    End With
                                ElseIf TipoGrips = 42 And MemIdSel > 0 Then
                                    'Grips __________________________________ PERIMETRO
                                    With CADEntDisPianta.EntDisPiantaByIndex(MemIdSel)
                                        ' The perimeter grip uses the same guide, font and
                                        ' placement as the area grip. Only the rule for the text
                                        ' direction differs.
                                        PensG.DashStyle = Drawing2D.DashStyle.Dash
                                        If TipoSnap = 0 Then
                                            ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, _
                                                PuntoLatente.x, PuntoLatente.y, PuntoLatente.z, 0)
                                        End If
                                        BufferGraphicTemp.DrawLine(PensG, RealToScreenX(P1Click.x), _
                                        RealToScreenY(P1Click.y), RealToScreenX(PuntoLatente.x), _
                                        RealToScreenY(PuntoLatente.y))
                                        r = .Vertex(0).z * CharFact * FattScreen
                                        Dim dimensioniLocale As New System.Drawing.Font(.StriNomi, CType(r, Single), System.Drawing.FontStyle.Regular)

                                        BufferGraphicTemp.TranslateTransform(RealToScreenX(PuntoLatente.x), RealToScreenY(PuntoLatente.y))
                                        ' The perimeter label follows the last side. If that
                                        ' side's bearing is 180° or more, it uses the first side's
                                        ' bearing less 180° instead.
                                        xx = .Vertex(.Num).x - .Vertex(.Num - 1).x
                                        yy = .Vertex(.Num).y - .Vertex(.Num - 1).y
                                        Azimut(xx, yy, Ang)
                                        If Ang >= PI And Ang < (PI * 2) Then
                                            xx = .Vertex(2).x - .Vertex(1).x
                                            yy = .Vertex(2).y - .Vertex(1).y
                                            Azimut(xx, yy, Ang)
                                            ' The fallback bearing has π subtracted
                                            ' unconditionally. The first side's bearing is not
                                            ' checked first, so a first side below 180° gives a
                                            ' negative angle, which RotateTransform still accepts.
                                            Ang = Ang - PI
                                        End If
                                        AzimutToDirez(Ang)
                                        BufferGraphicTemp.RotateTransform(CType((Ang * 180 / PI), Single))
                                        BufferGraphicTemp.DrawString(.Stri, dimensioniLocale, Brushes.Gray, 0, 0)
                                        BufferGraphicTemp.ResetTransform()
                                        dimensioniLocale.Dispose()
                                    End With
                                ElseIf TipoGrips = 44 And MemIdSel > 0 Then
                                    'Grips __________________________________ TESTO rif. su verso
                                    With CADEntDisPianta.EntDisPiantaByIndex(MemIdSel)
                                        PensG.DashStyle = Drawing2D.DashStyle.Dash
                                        If TipoSnap = 0 Then
                                            ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, _
                                                PuntoLatente.x, PuntoLatente.y, PuntoLatente.z, 0)
                                        End If
                                        BufferGraphicTemp.DrawLine(PensG, RealToScreenX(P1Click.x), _
                                        RealToScreenY(P1Click.y), RealToScreenX(PuntoLatente.x), _
                                        RealToScreenY(PuntoLatente.y))
                                        ' This text grip takes its height from Vertex(0).x, not
                                        ' .z, and draws .Stri unrotated at the cursor's screen
                                        ' position. No transform was set, so the ResetTransform
                                        ' below changes nothing.
                                        r = .Vertex(0).x * CharFact * FattScreen
                                        Dim dimensioniLocale As New System.Drawing.Font(.StriNomi, CType(r, Single), System.Drawing.FontStyle.Regular)

                                        BufferGraphicTemp.DrawString(.Stri, dimensioniLocale, Brushes.Gray, RealToScreenX(PuntoLatente.x), RealToScreenY(PuntoLatente.y))
                                        BufferGraphicTemp.ResetTransform()
                                        dimensioniLocale.Dispose()
                                    End With
                                ElseIf TipoGrips = 48 And MemIdSel > 0 Then
                                    'Grips __Disegna____________________________box testo_______TESTO rif. su verso_________
                                    With CADEntDisPianta.EntDisPiantaByIndex(MemIdSel)
                                        PensG.DashStyle = Drawing2D.DashStyle.Dash
                                        If TipoSnap = 0 Then
                                            ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, _
                                                PuntoLatente.x, PuntoLatente.y, PuntoLatente.z, 0)
                                        End If
                                        BufferGraphicTemp.DrawLine(PensG, RealToScreenX(P1Click.x), _
                                        RealToScreenY(P1Click.y), RealToScreenX(PuntoLatente.x), _
                                        RealToScreenY(PuntoLatente.y))
                                        ' The box-text grip rotates .Stri along the first side.
                                        ' Unlike the area grip, it does not flip bearings of 180°
                                        ' or more.
                                        r = .Vertex(0).z * CharFact * FattScreen
                                        Dim dimensioniLocale As New System.Drawing.Font(.StriNomi, CType(r, Single), System.Drawing.FontStyle.Regular)

                                        BufferGraphicTemp.TranslateTransform(RealToScreenX(PuntoLatente.x), RealToScreenY(PuntoLatente.y))
                                        xx = .Vertex(2).x - .Vertex(1).x
                                        yy = .Vertex(2).y - .Vertex(1).y
                                        Azimut(xx, yy, Ang)
                                        AzimutToDirez(Ang)
                                        BufferGraphicTemp.RotateTransform(CType((Ang * 180 / PI), Single))
                                        BufferGraphicTemp.DrawString(.Stri, dimensioniLocale, Brushes.Gray, 0, 0)
                                        BufferGraphicTemp.ResetTransform()
                                        dimensioniLocale.Dispose()
                                    End With
                                ElseIf (TipoGrips = 49 Or TipoGrips = 51 Or TipoGrips = 53) _
                                            And MemIdSel > 0 Then
                                    'Grips Statistiche di Quotatura angolare (AngoloEst,AngoloInt,ArcoEst,ArcoInt)___________
                                    With CADEntDisPianta.EntDisPiantaByIndex(MemIdSel)
                                        ' These grips take the bearing ApA of the first side, from
                                        ' Vertex(1) to Vertex(2).
                                        xx = .Vertex(2).x - .Vertex(1).x
                                        yy = .Vertex(2).y - .Vertex(1).y
                                        Azimut(xx, yy, ApA)
                                        ' A second point 100 units away along the bearing ApA -
                                        ' 90° gives a line through the cursor perpendicular to the
                                        ' first side. Its intersection with that side (CoordC,
                                        ' CoordR) is the foot the two dashed lines meet at.
                                        xx = PuntoLatente.x + 100 * Sin(ApA - PI / 2)
                                        ' Example: a first side due east (ApA 90°) gives ApA - 90°
                                        ' = 0, so the second point lies 100 units due north of the
                                        ' cursor and the helper line is vertical.
                                        yy = PuntoLatente.y + 100 * Cos(ApA - PI / 2)
                                        ' intersection receives the side and the helper line and
                                        ' returns the crossing point in CoordC and CoordR.
                                        intersection(.Vertex(1).x, .Vertex(1).y, .Vertex(2).x, _
                                            .Vertex(2).y, PuntoLatente.x, PuntoLatente.y, _
                                            xx, yy, CoordC, CoordR)

                                        PensG.DashStyle = Drawing2D.DashStyle.Dash
                                        ' Two dashed lines meet at the foot, one from P1Click and
                                        ' one from the cursor.
                                        BufferGraphicTemp.DrawLine(PensG, RealToScreenX(P1Click.x), _
                                        RealToScreenY(P1Click.y), RealToScreenX(CoordC), RealToScreenY(CoordR))
                                        BufferGraphicTemp.DrawLine(PensG, RealToScreenX(PuntoLatente.x), _
                                        RealToScreenY(PuntoLatente.y), RealToScreenX(CoordC), RealToScreenY(CoordR))
                                    End With
                                ElseIf (TipoGrips = 50 Or TipoGrips = 52 Or TipoGrips = 54) _
                                            And MemIdSel > 0 Then
                                    'Grips Statistiche di Quotatura angolare (AngoloEst,AngoloInt,ArcoEst,ArcoInt)___________
                                    With CADEntDisPianta.EntDisPiantaByIndex(MemIdSel)
                                        ' Same construction as above, but against the last side of
                                        ' the entity, between vertices Num-1 and Num.
                                        xx = .Vertex(.Num).x - .Vertex(.Num - 1).x
                                        ' Example: with Num 4 the side runs from vertex 3 to
                                        ' vertex 4.
                                        yy = .Vertex(.Num).y - .Vertex(.Num - 1).y
                                        Azimut(xx, yy, ApA)
                                        xx = PuntoLatente.x + 100 * Sin(ApA - PI / 2)
                                        yy = PuntoLatente.y + 100 * Cos(ApA - PI / 2)
                                        intersection(.Vertex(.Num - 1).x, .Vertex(.Num - 1).y, _
                                            .Vertex(.Num).x, .Vertex(.Num).y, PuntoLatente.x, _
                                            PuntoLatente.y, xx, yy, CoordC, CoordR)

                                        PensG.DashStyle = Drawing2D.DashStyle.Dash
                                        BufferGraphicTemp.DrawLine(PensG, RealToScreenX(P1Click.x), _
                                        RealToScreenY(P1Click.y), RealToScreenX(CoordC), RealToScreenY(CoordR))
                                        BufferGraphicTemp.DrawLine(PensG, RealToScreenX(PuntoLatente.x), _
                                        RealToScreenY(PuntoLatente.y), RealToScreenX(CoordC), RealToScreenY(CoordR))
                                    End With
                                ElseIf (TipoGrips = 55 Or TipoGrips = 56) _
                                                And MemIdSel > 0 Then
                                    'Grips Statistiche di Quotatura angolare (AngoloRetta,ArcoRetta)___________
                                    With CADEntDisPianta.EntDisPiantaByIndex(MemIdSel)
                                        ' Grips 55 and 56 use the first side, the same
                                        ' construction as grips 49, 51 and 53.
                                        xx = .Vertex(2).x - .Vertex(1).x
                                        yy = .Vertex(2).y - .Vertex(1).y
                                        Azimut(xx, yy, ApA)
                                        xx = PuntoLatente.x + 100 * Sin(ApA - PI / 2)
                                        yy = PuntoLatente.y + 100 * Cos(ApA - PI / 2)
                                        intersection(.Vertex(1).x, .Vertex(1).y, .Vertex(2).x, _
                                            .Vertex(2).y, PuntoLatente.x, PuntoLatente.y, _
                                            xx, yy, CoordC, CoordR)

                                        PensG.DashStyle = Drawing2D.DashStyle.Dash
                                        BufferGraphicTemp.DrawLine(PensG, RealToScreenX(P1Click.x), _
                                        RealToScreenY(P1Click.y), RealToScreenX(CoordC), RealToScreenY(CoordR))
                                        BufferGraphicTemp.DrawLine(PensG, RealToScreenX(PuntoLatente.x), _
                                        RealToScreenY(PuntoLatente.y), RealToScreenX(CoordC), RealToScreenY(CoordR))
                                    End With

                                ElseIf TipoGrips = 101 Then
                                    'Disegna________________GRIP DI PUNTO TOPOGRAFICO PER SPOSTAMENTO IN 2D________________________
                                    If TipoSnap = 0 Then
                                        ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, _
                                                PuntoLatente.x, PuntoLatente.y, PuntoLatente.z, 0)
                                    End If
                                    PensG.DashStyle = Drawing2D.DashStyle.Dash
                                    BufferGraphicTemp.DrawLine(PensG, RealToScreenX(P1Click.x), _
                                    RealToScreenY(P1Click.y), RealToScreenX(PuntoLatente.x), _
                                    RealToScreenY(PuntoLatente.y))

                                    If InfoCursore = 1 Or InfoCursore = 4 Or _
                                        InfoCursore = 5 Or InfoCursore = 6 Then
                                        ' The label gives the signed X and Y shift from P1Click to
                                        ' the cursor, not a length. Example: a move from (10, 10)
                                        ' to (7, 14) reads -3 and 4.
                                        xx = PuntoLatente.x - P1Click.x
                                        yy = PuntoLatente.y - P1Click.y
                                        Azimut(xx, yy, ApA)
                                        ApL = ApA
                                        AzimutToDirez(ApA)
                                        BufferGraphicTemp.TranslateTransform(RealToScreenX(P1Click.x + xx / 2), RealToScreenY(P1Click.y + yy / 2))
                                        If ApA >= PI / 2 And ApA <= (PI / 2 + PI) Then
                                            BufferGraphicTemp.RotateTransform(CType((ApA - PI) * 180 / PI, Single))
                                        Else
                                            BufferGraphicTemp.RotateTransform(CType(ApA * 180 / PI, Single))
                                        End If
                                        BufferGraphicTemp.DrawString(MsgLoader.GetMsg(1876) & " " & MyOutFormat(xx, dec_mis, 0) & "; " & MsgLoader.GetMsg(1877) & " " & MyOutFormat(yy, dec_mis, 0), _
                                                            Dimensioni, Brushes.Gray, 0, 0)
                                        BufferGraphicTemp.ResetTransform()
                                    End If
                                    ' DisegnoDinamicoPuntiTopo draws point MemIdSel at the cursor.
                                    ' The last argument is False here and True for grip 102, the
                                    ' only difference between the two calls.
                                    GP.DisegnoDinamicoPuntiTopo(MemIdSel, PuntoLatente.x, PuntoLatente.y, BufferGraphicTemp, False)
                                ElseIf TipoGrips = 102 Then
                                    'Disegna________________GRIP DI PUNTO TOPOGRAFICO PER SPOSTAMENTO Di testo e simbolo 3D________________________
                                    If TipoSnap = 0 Then
                                        ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, _
                                                PuntoLatente.x, PuntoLatente.y, PuntoLatente.z, 0)
                                    End If
                                    PensG.DashStyle = Drawing2D.DashStyle.Dash
                                    BufferGraphicTemp.DrawLine(PensG, RealToScreenX(P1Click.x), _
                                    RealToScreenY(P1Click.y), RealToScreenX(PuntoLatente.x), _
                                    RealToScreenY(PuntoLatente.y))
                                    If InfoCursore = 1 Or InfoCursore = 4 Or _
                                        InfoCursore = 5 Or InfoCursore = 6 Then
                                        xx = PuntoLatente.x - P1Click.x
                                        yy = PuntoLatente.y - P1Click.y
                                        Azimut(xx, yy, ApA)
                                        ApL = ApA
                                        AzimutToDirez(ApA)
                                        BufferGraphicTemp.TranslateTransform(RealToScreenX(P1Click.x + xx / 2), RealToScreenY(P1Click.y + yy / 2))
                                        If ApA >= PI / 2 And ApA <= (PI / 2 + PI) Then
                                            BufferGraphicTemp.RotateTransform(CType((ApA - PI) * 180 / PI, Single))
                                        Else
                                            BufferGraphicTemp.RotateTransform(CType(ApA * 180 / PI, Single))
                                        End If
                                        ' The labels come from GetMsg(1888) and GetMsg(1889)
                                        ' instead of the 1876 and 1877 pair used by grip 101. The
                                        ' offsets are computed the same way.
                                        BufferGraphicTemp.DrawString(MsgLoader.GetMsg(1888) & " " & MyOutFormat(xx, dec_mis, 0) & "; " & MsgLoader.GetMsg(1889) & " " & MyOutFormat(yy, dec_mis, 0), _
                                                            Dimensioni, Brushes.Gray, 0, 0)
                                        BufferGraphicTemp.ResetTransform()
                                    End If
                                    GP.DisegnoDinamicoPuntiTopo(MemIdSel, PuntoLatente.x, PuntoLatente.y, BufferGraphicTemp, True)
                                ElseIf TipoGrips = 103 Then
                                    'Disegna________________GRIP DI PUNTO TOPOGRAFICO PER SPOSTAMENTO Di Simbolo 2D________________________
                                    If TipoSnap = 0 Then
                                        ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, _
                                                PuntoLatente.x, PuntoLatente.y, PuntoLatente.z, 0)
                                    End If
                                    PensG.DashStyle = Drawing2D.DashStyle.Dash
                                    BufferGraphicTemp.DrawLine(PensG, RealToScreenX(P1Click.x), _
                                    RealToScreenY(P1Click.y), RealToScreenX(PuntoLatente.x), _
                                    RealToScreenY(PuntoLatente.y))
                                    ' The preview of a topographic point symbol has five points so
                                    ' that the outline closes.
                                    ReDim mPolygon(4)
                                    ' ApA is the bearing of the move from P1Click to the cursor,
                                    ' and it sets how far the square is turned.
                                    xx = PuntoLatente.x - P1Click.x
                                    yy = PuntoLatente.y - P1Click.y
                                    Azimut(xx, yy, ApA)
                                    With CADPuntiTopo.PointByIndex(MemIdSel)
                                        ' The symbol outline is a square centred on the point's
                                        ' stored position, not on the cursor, and turned by the
                                        ' move bearing ApA. Example: with DimSimb 2 each corner
                                        ' lies about 1.414 from Pos, so adjacent corners are 2
                                        ' apart.
                                        mPolygon(0).X = RealToScreenX(.Pos.x - .DimSimb * 0.7071068F * Sin(PI / 4 + ApA))
                                        ' Each corner uses the same form: Pos minus DimSimb times
                                        ' 0.7071068 along bearing ApA plus an odd multiple of 45°.
                                        ' The four corners are therefore 90° apart around Pos.
                                        mPolygon(0).Y = RealToScreenY(.Pos.y - .DimSimb * 0.7071068F * Cos(PI / 4 + ApA))
                                        mPolygon(1).X = RealToScreenX(.Pos.x - .DimSimb * 0.7071068F * Sin(3 * PI / 4 + ApA))
                                        mPolygon(1).Y = RealToScreenY(.Pos.y - .DimSimb * 0.7071068F * Cos(3 * PI / 4 + ApA))
                                        mPolygon(2).X = RealToScreenX(.Pos.x - .DimSimb * 0.7071068F * Sin(5 * PI / 4 + ApA))
                                        mPolygon(2).Y = RealToScreenY(.Pos.y - .DimSimb * 0.7071068F * Cos(5 * PI / 4 + ApA))
                                        mPolygon(3).X = RealToScreenX(.Pos.x - .DimSimb * 0.7071068F * Sin(7 * PI / 4 + ApA))
                                        mPolygon(3).Y = RealToScreenY(.Pos.y - .DimSimb * 0.7071068F * Cos(7 * PI / 4 + ApA))
                                        ' Repeating the first corner closes the square, because
                                        ' DrawLines does not join its ends.
                                        mPolygon(4) = mPolygon(0)
                                    End With
                                    ' The symbol square is drawn dashed with PensG, not in the
                                    ' point's colour.
                                    BufferGraphicTemp.DrawLines(PensG, mPolygon)
                                End If
                            End If
                        End If
                    Case MsgLoader.GetMsg(1104) 'QSelezionaGrips
                        ' This pickbox has no +1 shift, so it sits one pixel up and left of the
                        ' one drawn when no grips are active.
                        BufferGraphicTemp.DrawRectangle(System.Drawing.Pens.Gray, e.X - dim_sa _
                        , e.Y - dim_sa, dim_sa * 2, dim_sa * 2)
                    ' The zoom window is drawn only at step 2, from PZoom to the mouse, with a
                    ' light cyan tint.
                    Case MsgLoader.GetMsg(1089) 'Zoom Finestra disegno attivo
                        ' The zoom rectangle is normalized with Min and Abs, like the window
                        ' selection, so it can be dragged in any direction.
                        If VarCmdS = 2 Then
                            'Definisce il BRUSH (colore di sfondo di una figura chiusa)
                            Brush.Color = Color.FromArgb(64, 0, 255, 255)
                            ' The zoom frame uses PensG set to Solid, and the fill has alpha 64,
                            ' lighter than the selection window's 128.
                            PensG.DashStyle = Drawing2D.DashStyle.Solid
                            BufferGraphicTemp.FillRectangle(Brush, Min(RealToScreenX(PZoom.x), e.X) _
                            , Min(RealToScreenY(PZoom.y), e.Y), Abs(e.X - RealToScreenX(PZoom.x)), _
                            Abs(e.Y - RealToScreenY(PZoom.y)))

                            BufferGraphicTemp.DrawRectangle(PensG, Min(RealToScreenX(PZoom.x), e.X) _
                            , Min(RealToScreenY(PZoom.y), e.Y), Abs(e.X - RealToScreenX(PZoom.x)), _
                            Abs(e.Y - RealToScreenY(PZoom.y)))
                        End If

                        'Nuovo Parallelepipedo
                    Case MsgLoader.GetMsg(491), "dtmpp", MsgLoader.GetMsg(1288), "dtmpiatto"
                        ' The box for these four names is drawn from P1Click to the raw pointer
                        ' e.X, e.Y, not to PuntoLatente, so snaps do not move its corner.
                        If VarCmdS = 2 Then
                            'Definisce il BRUSH (colore di sfondo di una figura chiusa)
                            Brush.Color = Color.FromArgb(64, 255, 0, 255)
                            PensG.DashStyle = Drawing2D.DashStyle.Solid
                            'trova il Punto iniziale per una X piu' bassa 
                            BufferGraphicTemp.FillRectangle(Brush, Min(RealToScreenX(P1Click.x) _
                                    , e.X), Min(RealToScreenY(P1Click.y), e.Y), Abs(e.X - RealToScreenX(P1Click.x)), _
                                    Abs(e.Y - RealToScreenY(P1Click.y)))
                            'Disegna il rettangolo
                            BufferGraphicTemp.DrawRectangle(PensG, Min(RealToScreenX(P1Click.x) _
                                    , e.X), Min(RealToScreenY(P1Click.y), e.Y), Abs(e.X - RealToScreenX(P1Click.x)), _
                                    Abs(e.Y - RealToScreenY(P1Click.y)))
                            ' For dtmpiatto both diagonals of the rectangle are added.
                            If VarCmdP = "dtmpiatto" Then
                                BufferGraphicTemp.DrawLine(PensG, RealToScreenX(P1Click.x), RealToScreenY(P1Click.y), e.X, e.Y)
                                ' The second diagonal joins the other two corners: P1Click's X
                                ' with the pointer's Y, and the pointer's X with P1Click's Y.
                                BufferGraphicTemp.DrawLine(PensG, RealToScreenX(P1Click.x), e.Y, e.X, RealToScreenY(P1Click.y))
                            End If
                        End If

                        'Rettangolo 
                    Case MsgLoader.GetMsg(24)
                        ' At step 2 this command shows a rubber band in the layer pen from
                        ' P1Click. When InfoCursore allows, it also shows the length label and an
                        ' angle arc with its text.
                        If VarCmdS = 2 Then
                            If TipoSnap = 0 Then
                                ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, _
                                        PuntoLatente.x, PuntoLatente.y, PuntoLatente.z, 0)
                            End If
                            BufferGraphicTemp.DrawLine(Pens, RealToScreenX(P1Click.x), RealToScreenY(P1Click.y), _
                                                    RealToScreenX(PuntoLatente.x), RealToScreenY(PuntoLatente.y))
                            If InfoCursore = 1 Or InfoCursore = 4 Or _
                                InfoCursore = 5 Or InfoCursore = 6 Then
                                xx = PuntoLatente.x - P1Click.x
                                yy = PuntoLatente.y - P1Click.y
                                Azimut(xx, yy, ApA)
                                ' ApL keeps the bearing as it was before AzimutToDirez changed
                                ' ApA. The arc and angle text below need that raw bearing, while
                                ' ApA drives the label rotation.
                                ApL = ApA
                                AzimutToDirez(ApA)
                                'Dimensione e posizionamento del raggio
                                BufferGraphicTemp.TranslateTransform(RealToScreenX(P1Click.x + xx / 2), RealToScreenY(P1Click.y + yy / 2))
                                If ApA >= PI / 2 And ApA <= (PI / 2 + PI) Then
                                    BufferGraphicTemp.RotateTransform(CType((ApA - PI) * 180 / PI, Single))
                                Else
                                    BufferGraphicTemp.RotateTransform(CType(ApA * 180 / PI, Single))
                                End If
                                ' The length label sits 3 px below the rubber band's midpoint in
                                ' the rotated frame.
                                BufferGraphicTemp.DrawString(MsgLoader.GetMsg(1873) & " " & MyOutFormat(Sqrt(xx * xx + yy * yy), dec_mis, 0), _
                                                    Dimensioni, Brushes.Gray, 0, 3)
                                BufferGraphicTemp.ResetTransform()
                                '*******************
                                PensG.DashStyle = Drawing2D.DashStyle.Dash
                                ' The angle arc uses the rubber-band length as radius, then clamps
                                ' it so the circle fits vertically on screen. First it is cut to
                                ' the distance from P1 to the top edge if the top would rise above
                                ' screen y 0. Then it is cut to the distance from P1 down to FinY.
                                ' Example: a 30-unit length with P1 12 units above FinY gives a
                                ' radius of 12.
                                CoordC = Sqrt(xx * xx + yy * yy) 'Raggio

                                'Testa di sopra
                                If RealToScreenY(P1Click.y + CoordC) < 0 _
                                            Then CoordC = ScreenToRealY(0) - P1Click.y
                                'Stabilisce la Y massima del cerchio raggio
                                If (P1Click.y - ScreenToRealY(FinY)) < CoordC Then _
                                            CoordC = P1Click.y - ScreenToRealY(FinY)
                                ' CoordR is the side of the arc's bounding square in pixels: twice
                                ' the clamped radius times FattScreen.
                                CoordR = CoordC * FattScreen * 2
                                ' Below the teta threshold no arc or angle text is drawn. This
                                ' also covers a radius clamped to zero or less when P1 is off
                                ' screen.
                                If CoordC > teta Then 'RCir_Centro
                                    ' The vertical line from P1 upward is the zero reference of
                                    ' the bearing arc.
                                    BufferGraphicTemp.DrawLine(PensG, RealToScreenX(P1Click.x), RealToScreenY(P1Click.y), RealToScreenX(P1Click.x), RealToScreenY(P1Click.y + CoordC))
                                    ' GDI+ measures angles clockwise from +X, so a start of 270°
                                    ' points straight up on screen. The sweep is the raw bearing
                                    ' ApL taken before AzimutToDirez, which draws the bearing from
                                    ' north clockwise.
                                    BufferGraphicTemp.DrawArc(PensG, RealToScreenX(P1Click.x - CoordC) _
                                        , RealToScreenY(P1Click.y + CoordC), CType(CoordR, Single), CType(CoordR, Single), 270, _
                                                            CType(ApL * 180 / PI, Single))
                                    ' The angle text sits at the mid-angle point of the arc,
                                    ' CoordC*(Sin, Cos)(ApL/2) from P1. Example: radius 10 and
                                    ' bearing 90° put it at about (7.07, 7.07). If that point
                                    ' would fall below FinY-18, the text is pinned 18 px above the
                                    ' bottom so it stays visible.
                                    If RealToScreenY(P1Click.y + CoordC * Cos(ApL / 2)) > _
                                         FinY - 18 Then
                                        ' RadToUAng turns the bearing into the user's angle unit,
                                        ' shown with dec_ang decimals.
                                        BufferGraphicTemp.DrawString(MsgLoader.GetMsg(1890) & " " & MyOutFormat(RadToUAng(ApL), dec_ang, 0), _
                                                Dimensioni, Brushes.Gray, RealToScreenX(P1Click.x + CoordC * Sin(ApL / 2)), FinY - 18)
                                    Else
                                        BufferGraphicTemp.DrawString(MsgLoader.GetMsg(1890) & " " & MyOutFormat(RadToUAng(ApL), dec_ang, 0), _
                                                Dimensioni, Brushes.Gray, RealToScreenX(P1Click.x + CoordC * Sin(ApL / 2)), RealToScreenY(P1Click.y + CoordC * Cos(ApL / 2)))
                                    End If
                                End If
                            End If
                        End If

                        'Segmento
                    Case MsgLoader.GetMsg(27)
                        ' At step 2 the preview draws the box spanned by P1Click and the cursor in
                        ' the layer pen, the dashed diagonal in gray, and a label of the X and Y
                        ' offsets. Nothing at all is drawn unless InfoCursore is 1, 4, 5 or 6.
                        If VarCmdS = 2 Then
                            If TipoSnap = 0 Then
                                ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, _
                                        PuntoLatente.x, PuntoLatente.y, PuntoLatente.z, 0)
                            End If
                            PensG.DashStyle = Drawing2D.DashStyle.Dash
                            If InfoCursore = 1 Or InfoCursore = 4 Or _
                                InfoCursore = 5 Or InfoCursore = 6 Then
                                xx = PuntoLatente.x - P1Click.x
                                yy = PuntoLatente.y - P1Click.y
                                Azimut(xx, yy, ApA)
                                ApL = ApA
                                AzimutToDirez(ApA)
                                ' The bounding box of the rubber band has its sides equal to the X
                                ' and Y offsets in pixels. The label shows those two offsets.
                                BufferGraphicTemp.DrawRectangle(Pens, Min(RealToScreenX(P1Click.x), RealToScreenX(PuntoLatente.x)), Min(RealToScreenY(P1Click.y), RealToScreenY(PuntoLatente.y)), _
                                                                        Abs(CType(xx * FattScreen, Single)), Abs(CType(yy * FattScreen, Single)))
                                BufferGraphicTemp.DrawLine(PensG, RealToScreenX(P1Click.x), RealToScreenY(P1Click.y), RealToScreenX(PuntoLatente.x), RealToScreenY(PuntoLatente.y))

                                'Dimensione e posizionamento del raggio
                                BufferGraphicTemp.TranslateTransform(RealToScreenX(P1Click.x + xx / 2), RealToScreenY(P1Click.y + yy / 2))
                                If ApA >= PI / 2 And ApA <= (PI / 2 + PI) Then
                                    BufferGraphicTemp.RotateTransform(CType((ApA - PI) * 180 / PI, Single))
                                Else
                                    BufferGraphicTemp.RotateTransform(CType(ApA * 180 / PI, Single))
                                End If
                                BufferGraphicTemp.DrawString(MsgLoader.GetMsg(1876) & " " & MyOutFormat(xx, dec_mis, 0) & "; " & MsgLoader.GetMsg(1877) & " " & MyOutFormat(yy, dec_mis, 0), _
                                                    Dimensioni, Brushes.Gray, 0, 0)
                                BufferGraphicTemp.ResetTransform()
                            End If
                        End If

                        'Polilinee
                    Case MsgLoader.GetMsg(1101), MsgLoader.GetMsg(492)
                        ' These two command names share one preview: the dashed rubber band, then
                        ' the bearing arc and angle text. Unlike the command above, there is no
                        ' length label.
                        If VarCmdS = 2 Then
                            If TipoSnap = 0 Then
                                ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, _
                                        PuntoLatente.x, PuntoLatente.y, PuntoLatente.z, 0)
                            End If

                            PensG.DashStyle = Drawing2D.DashStyle.Dash
                            BufferGraphicTemp.DrawLine(PensG, RealToScreenX(P1Click.x), RealToScreenY(P1Click.y), _
                                                            RealToScreenX(PuntoLatente.x), RealToScreenY(PuntoLatente.y))

                            If InfoCursore = 1 Or InfoCursore = 4 Or _
                                InfoCursore = 5 Or InfoCursore = 6 Then
                                xx = PuntoLatente.x - P1Click.x
                                yy = PuntoLatente.y - P1Click.y
                                Azimut(xx, yy, ApA)
                                ApL = ApA
                                AzimutToDirez(ApA)
                                '*******************
                                CoordC = Sqrt(xx * xx + yy * yy) 'Raggio

                                'Testa di sopra
                                If RealToScreenY(P1Click.y + CoordC) < 0 _
                                            Then CoordC = ScreenToRealY(0) - P1Click.y
                                'Stabilisce la Y massima del cerchio raggio
                                If (P1Click.y - ScreenToRealY(FinY)) < CoordC Then _
                                            CoordC = P1Click.y - ScreenToRealY(FinY)
                                CoordR = CoordC * FattScreen * 2
                                If CoordC > teta Then 'RCir_Centro
                                    BufferGraphicTemp.DrawLine(PensG, RealToScreenX(P1Click.x), RealToScreenY(P1Click.y), RealToScreenX(P1Click.x), RealToScreenY(P1Click.y + CoordC))
                                    BufferGraphicTemp.DrawArc(PensG, RealToScreenX(P1Click.x - CoordC) _
                                        , RealToScreenY(P1Click.y + CoordC), CType(CoordR, Single), CType(CoordR, Single), 270, _
                                                            CType(ApL * 180 / PI, Single))
                                    If RealToScreenY(P1Click.y + CoordC * Cos(ApL / 2)) > _
                                         FinY - 18 Then
                                        'Dimensione e posizionamento del raggio
                                        BufferGraphicTemp.DrawString(MsgLoader.GetMsg(1890) & " " & MyOutFormat(RadToUAng(ApL), dec_ang, 0), _
                                                Dimensioni, Brushes.Gray, RealToScreenX(P1Click.x + CoordC * Sin(ApL / 2)), FinY - 18)
                                    Else
                                        BufferGraphicTemp.DrawString(MsgLoader.GetMsg(1890) & " " & MyOutFormat(RadToUAng(ApL), dec_ang, 0), _
                                                Dimensioni, Brushes.Gray, RealToScreenX(P1Click.x + CoordC * Sin(ApL / 2)), RealToScreenY(P1Click.y + CoordC * Cos(ApL / 2)))
                                    End If
                                End If
                            End If
                        End If

                        'Ellisse
                    Case MsgLoader.GetMsg(28)
                        ' The ellipse takes two steps. At step 2 the horizontal half-axis follows
                        ' the cursor's X offset, shown as a circle of that radius. At step 3 the
                        ' stored half-axis is combined with the cursor's Y offset.
                        If VarCmdS = 2 Or VarCmdS = 3 Then
                            If TipoSnap = 0 Then
                                ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, _
                                        PuntoLatente.x, PuntoLatente.y, PuntoLatente.z, 0)
                            End If
                            PensG.DashStyle = Drawing2D.DashStyle.Dash
                            If VarCmdS = 2 Then
                                ' Example: P1Click (0, 0) and the cursor at (4, 1) give CoordC 4,
                                ' a circle 8 units wide centred on P1Click.
                                CoordC = Abs((P1Click.x - PuntoLatente.x)) 'Diametro
                                BufferGraphicTemp.DrawEllipse(Pens, RealToScreenX(P1Click.x - CoordC) _
                                        , RealToScreenY(P1Click.y + CoordC), CType(CoordC * 2 * FattScreen, Single), CType(CoordC * 2 * FattScreen, Single))
                            End If

                            If VarCmdS = 3 Then 'Verso 2
                                CoordC = Abs((P1Click.y - PuntoLatente.y)) 'Diametro
                                ' In the second step of the ellipse, the horizontal half-axis from
                                ' the first step is kept in LocalVarDouble(0). The vertical one
                                ' follows the cursor's Y offset.
                                BufferGraphicTemp.DrawEllipse(Pens, RealToScreenX(P1Click.x - LocalVarDouble(0)) _
                                , RealToScreenY(P1Click.y + CoordC), CType(LocalVarDouble(0) * 2 * FattScreen, Single), CType(CoordC * 2 * FattScreen, Single))
                            End If

                            BufferGraphicTemp.DrawLine(PensG, RealToScreenX(P1Click.x), RealToScreenY(P1Click.y), _
                                                                        RealToScreenX(PuntoLatente.x), RealToScreenY(PuntoLatente.y))
                            'Posizionamento del simbolo diametro
                            If InfoCursore = 1 Or InfoCursore = 4 Or _
                                InfoCursore = 5 Or InfoCursore = 6 Then
                                xx = PuntoLatente.x - P1Click.x
                                yy = PuntoLatente.y - P1Click.y
                                Azimut(xx, yy, ApA)
                                AzimutToDirez(ApA)
                                BufferGraphicTemp.TranslateTransform(RealToScreenX(P1Click.x + xx / 2), RealToScreenY(P1Click.y + yy / 2))
                                If ApA >= PI / 2 And ApA <= (PI / 2 + PI) Then
                                    BufferGraphicTemp.RotateTransform(CType((ApA - PI) * 180 / PI, Single))
                                Else
                                    BufferGraphicTemp.RotateTransform(CType(ApA * 180 / PI, Single))
                                End If
                                'Dimensione e posizionamento del raggio
                                If VarCmdS = 2 Then
                                    ' Step 2 labels the X offset and step 3 the Y offset, each as
                                    ' an absolute value, so the label never shows a sign.
                                    BufferGraphicTemp.DrawString(MsgLoader.GetMsg(1891) & " " & MyOutFormat(Abs(xx), dec_mis, 0), _
                                                                    Dimensioni, Brushes.Gray, 0, 0)
                                Else
                                    BufferGraphicTemp.DrawString(MsgLoader.GetMsg(1892) & " " & MyOutFormat(Abs(yy), dec_mis, 0), _
                                                                    Dimensioni, Brushes.Gray, 0, 0)
                                End If
                                BufferGraphicTemp.ResetTransform()
                            End If
                        End If

                        'Cerchio
                    Case MsgLoader.GetMsg(23), MsgLoader.GetMsg(1099)
                        If VarCmdS = 2 Then
                            If TipoSnap = 0 Then
                                ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, _
                                        PuntoLatente.x, PuntoLatente.y, PuntoLatente.z, 0)
                            End If
                            ' The circle command centres the circle on P1Click with the cursor on
                            ' its rim. Example: P1Click (0, 0) and the cursor at (3, 4) give a
                            ' radius of 5.
                            CoordC = Sqrt((P1Click.x - PuntoLatente.x) ^ 2 + (P1Click.y - PuntoLatente.y) ^ 2) 'Raggio
                            PensG.DashStyle = Drawing2D.DashStyle.Dash
                            BufferGraphicTemp.DrawEllipse(Pens, RealToScreenX(P1Click.x - CoordC) _
                                        , RealToScreenY(P1Click.y + CoordC), CType(CoordC * 2 * FattScreen, Single), CType(CoordC * 2 * FattScreen, Single))

                            ' The dashed radius line and its label use the same placement as the
                            ' circle grips, with P1Click as the centre.
                            BufferGraphicTemp.DrawLine(PensG, RealToScreenX(P1Click.x), RealToScreenY(P1Click.y), _
                                                                        RealToScreenX(PuntoLatente.x), RealToScreenY(PuntoLatente.y))

                            'Posizionamento del simbolo diametro
                            If InfoCursore = 1 Or InfoCursore = 4 Or _
                                InfoCursore = 5 Or InfoCursore = 6 Then
                                xx = PuntoLatente.x - P1Click.x
                                yy = PuntoLatente.y - P1Click.y
                                Azimut(xx, yy, ApA)
                                AzimutToDirez(ApA)
                                'Dimensione e posizionamento del raggio
                                BufferGraphicTemp.TranslateTransform(RealToScreenX(P1Click.x + xx / 2), RealToScreenY(P1Click.y + yy / 2))
                                If ApA >= PI / 2 And ApA <= (PI / 2 + PI) Then
                                    BufferGraphicTemp.RotateTransform(CType((ApA - PI) * 180 / PI, Single))
                                Else
                                    BufferGraphicTemp.RotateTransform(CType(ApA * 180 / PI, Single))
                                End If
                                BufferGraphicTemp.DrawString(MsgLoader.GetMsg(1887) & " " & MyOutFormat(Sqrt(xx * xx + yy * yy), dec_mis, 0), _
                                                                    Dimensioni, Brushes.Gray, 0, 0)
                                BufferGraphicTemp.ResetTransform()
                            End If
                        End If

                        'Punto Punto Raggio
                    Case MsgLoader.GetMsg(1232)
                        If VarCmdS = 2 Then
                            If TipoSnap = 0 Then
                                ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, _
                                        PuntoLatente.x, PuntoLatente.y, PuntoLatente.z, 0)
                            End If
                            ' The two picked points are the ends of a diameter. Example: P1 (0,0)
                            ' and cursor (6,8) give centre (3,4) and radius 5. Coinciding points
                            ' give r 0 and no drawing.
                            VertiXG = (PuntoLatente.x + P1Click.x) / 2
                            VertiYG = (PuntoLatente.y + P1Click.y) / 2
                            r = Sqrt((VertiXG - P1Click.x) ^ 2 + (VertiYG - P1Click.y) ^ 2)
                            If r > 0 Then
                                PensG.DashStyle = Drawing2D.DashStyle.Dash
                                BufferGraphicTemp.DrawEllipse(Pens _
                                        , RealToScreenX(VertiXG - r), RealToScreenY(VertiYG + r) _
                                        , CType(r * 2 * FattScreen, Single), CType(r * 2 * FattScreen, Single))


                                ' The radius line starts at the midpoint, not at P1Click, so it
                                ' shows half of the diameter being dragged.
                                BufferGraphicTemp.DrawLine(PensG, RealToScreenX(VertiXG), RealToScreenY(VertiYG) _
                                                                 , RealToScreenX(PuntoLatente.x), RealToScreenY(PuntoLatente.y))

                                'Dimensione e posizionamento del raggio
                                If InfoCursore = 1 Or InfoCursore = 4 Or _
                                    InfoCursore = 5 Or InfoCursore = 6 Then
                                    xx = PuntoLatente.x - VertiXG
                                    yy = PuntoLatente.y - VertiYG
                                    Azimut(xx, yy, ApA)
                                    AzimutToDirez(ApA)
                                    BufferGraphicTemp.TranslateTransform(RealToScreenX(VertiXG + xx / 2) _
                                            , RealToScreenY(VertiYG + yy / 2))
                                    If ApA >= PI / 2 And ApA <= (PI / 2 + PI) Then
                                        BufferGraphicTemp.RotateTransform(CType((ApA - PI) * 180 / PI, Single))
                                    Else
                                        BufferGraphicTemp.RotateTransform(CType(ApA * 180 / PI, Single))
                                    End If
                                    BufferGraphicTemp.DrawString(MsgLoader.GetMsg(1887) & " " & MyOutFormat(Sqrt(xx * xx + yy * yy), dec_mis, 0), _
                                                                        Dimensioni, Brushes.Gray, 0, 0)
                                    BufferGraphicTemp.ResetTransform()
                                End If

                            End If
                        End If

                        'Linee Spline
                    Case MsgLoader.GetMsg(1098)
                        ' This command draws a straight rubber band at step 2. At step 3,
                        ' CerchioPer3Pti fits a full circle through P1Click, P2Click and the
                        ' cursor, and nothing is drawn when r is not positive.
                        If VarCmdS = 2 Then
                            If TipoSnap = 0 Then
                                ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, _
                                        PuntoLatente.x, PuntoLatente.y, PuntoLatente.z, 0)
                            End If
                            BufferGraphicTemp.DrawLine(Pens, RealToScreenX(P1Click.x), RealToScreenY(P1Click.y), _
                                                                        RealToScreenX(PuntoLatente.x), RealToScreenY(PuntoLatente.y))
                        End If
                        If VarCmdS = 3 Then 'Verso 2 cerchio
                            If TipoSnap = 0 Then
                                ' At step 3 the direction check is anchored at P2Click, the last
                                ' point entered, instead of P1Click.
                                ControlloDirezione(P2Click.x, P2Click.y, P2Click.z, _
                                        PuntoLatente.x, PuntoLatente.y, PuntoLatente.z, 0)
                            End If
                            CerchioPer3Pti(P1Click.x, P1Click.y, P2Click.x, P2Click.y, PuntoLatente.x _
                                                , PuntoLatente.y, VertiXG, VertiYG, r)
                            If r > 0 Then
                                PensG.DashStyle = Drawing2D.DashStyle.Dash
                                BufferGraphicTemp.DrawEllipse(Pens _
                                                , RealToScreenX(VertiXG - r), RealToScreenY(VertiYG + r) _
                                                , CType(r * 2 * FattScreen, Single), CType(r * 2 * FattScreen, Single))
                                BufferGraphicTemp.DrawLine(PensG, RealToScreenX(VertiXG), RealToScreenY(VertiYG) _
                                                                 , RealToScreenX(PuntoLatente.x), RealToScreenY(PuntoLatente.y))

                                'Testo Dimensione
                                If InfoCursore = 1 Or InfoCursore = 4 Or _
                                InfoCursore = 5 Or InfoCursore = 6 Then
                                    xx = PuntoLatente.x - VertiXG
                                    yy = PuntoLatente.y - VertiYG
                                    Azimut(xx, yy, ApA)
                                    AzimutToDirez(ApA)

                                    BufferGraphicTemp.TranslateTransform(RealToScreenX(VertiXG + xx / 2) _
                                            , RealToScreenY(VertiYG + yy / 2))
                                    If ApA >= PI / 2 And ApA <= (PI / 2 + PI) Then
                                        BufferGraphicTemp.RotateTransform(CType((ApA - PI) * 180 / PI, Single))
                                    Else
                                        BufferGraphicTemp.RotateTransform(CType(ApA * 180 / PI, Single))
                                    End If
                                    BufferGraphicTemp.DrawString(MsgLoader.GetMsg(1887) & " " & MyOutFormat(Sqrt(xx * xx + yy * yy), dec_mis, 0), _
                                                                        Dimensioni, Brushes.Gray, 0, 0)
                                    BufferGraphicTemp.ResetTransform()
                                End If
                            End If
                        End If

                        'Ellisse rotazione
                    Case MsgLoader.GetMsg(1233)
                        ' Only step 4 draws here. The direction check is anchored at P2Click, but
                        ' the dashed line runs from P1Click.
                        If VarCmdS = 4 Then 'Terzo punto ellisse
                            If TipoSnap = 0 Then
                                ControlloDirezione(P2Click.x, P2Click.y, P2Click.z, _
                                        PuntoLatente.x, PuntoLatente.y, PuntoLatente.z, 0)
                            End If
                            PensG.DashStyle = Drawing2D.DashStyle.Dash
                            BufferGraphicTemp.DrawLine(PensG, RealToScreenX(P1Click.x), RealToScreenY(P1Click.y), _
                                                                        RealToScreenX(PuntoLatente.x), RealToScreenY(PuntoLatente.y))

                        End If

                        'Linee a disegno Libero
                    Case MsgLoader.GetMsg(26)
                        ' Step 2 draws a straight rubber band. Step 3 draws the arc through
                        ' P1Click, P2Click and the cursor.
                        If VarCmdS = 2 Then
                            If TipoSnap = 0 Then
                                ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, _
                                        PuntoLatente.x, PuntoLatente.y, PuntoLatente.z, 0)
                            End If
                            BufferGraphicTemp.DrawLine(Pens, RealToScreenX(P1Click.x), RealToScreenY(P1Click.y), _
                                                            RealToScreenX(PuntoLatente.x), RealToScreenY(PuntoLatente.y))
                        End If

                        If VarCmdS = 3 Then 'Verso 2 cerchio
                            If TipoSnap = 0 Then
                                ControlloDirezione(P2Click.x, P2Click.y, P2Click.z, _
                                        PuntoLatente.x, PuntoLatente.y, PuntoLatente.z, 0)
                            End If
                            CerchioPer3Pti(P1Click.x, P1Click.y, P2Click.x, P2Click.y, PuntoLatente.x _
                                                , PuntoLatente.y, VertiXG, VertiYG, r)
                            If r > 0 Then


                                ' ApA is the start direction at P1Click, and ApL the sweep to the
                                ' cursor, wrapped into 0 to 2π.
                                xx = P1Click.x - VertiXG
                                yy = P1Click.y - VertiYG
                                Azimut(xx, yy, ApA)
                                AzimutToDirez(ApA)

                                xx = PuntoLatente.x - VertiXG
                                yy = PuntoLatente.y - VertiYG
                                Azimut(xx, yy, ApL)
                                AzimutToDirez(ApL)
                                ApL = ApL - ApA
                                If ApL < 0 Then ApL = 2 * PI + ApL
                                ' When P2 lies outside the sweep from P1, the arc through it
                                ' starts at the cursor and takes the rest of the circle.
                                Azimut(P2Click.x - VertiXG, P2Click.y - VertiYG, Ang)
                                AzimutToDirez(Ang)
                                ' Ang is raised by 2π when below ApA so both angles are compared
                                ' within the same turn. Example in degrees: ApA 300, ApL 90 and
                                ' P2Click at 100 give Ang 460. Since 160 > 90, the arc becomes a
                                ' start of 390 with a sweep of 270.
                                If Ang < ApA Then Ang = Ang + 2 * PI
                                If Ang - ApA > ApL Then
                                    ApA = ApA + ApL
                                    ApL = 2 * PI - ApL
                                End If

                                PensG.DashStyle = Drawing2D.DashStyle.Dash
                                ' The arc uses the layer pen Pens, so it shows in the colour and
                                ' line type the new entity will have. The radius line uses the
                                ' gray PensG.
                                BufferGraphicTemp.DrawArc( _
                                        Pens, RealToScreenX(VertiXG - r), RealToScreenY(VertiYG + r) _
                                        , CType(r * 2 * FattScreen, Single), CType(r * 2 * FattScreen, Single) _
                                        , CType(ApA * 180 / PI, Single), CType(ApL * 180 / PI, Single))
                                BufferGraphicTemp.DrawLine(PensG, RealToScreenX(VertiXG), RealToScreenY(VertiYG) _
                                    , RealToScreenX(PuntoLatente.x), RealToScreenY(PuntoLatente.y))

                                'Testo Dimensione
                                If InfoCursore = 1 Or InfoCursore = 4 Or _
                                InfoCursore = 5 Or InfoCursore = 6 Then
                                    xx = PuntoLatente.x - VertiXG
                                    yy = PuntoLatente.y - VertiYG
                                    Azimut(xx, yy, ApA)
                                    AzimutToDirez(ApA)
                                    BufferGraphicTemp.TranslateTransform(RealToScreenX(VertiXG + xx / 2) _
                                                            , RealToScreenY(VertiYG + yy / 2))
                                    If ApA >= PI / 2 And ApA <= (PI / 2 + PI) Then
                                        BufferGraphicTemp.RotateTransform(CType((ApA - PI) * 180 / PI, Single))
                                    Else
                                        BufferGraphicTemp.RotateTransform(CType(ApA * 180 / PI, Single))
                                    End If
                                    BufferGraphicTemp.DrawString(MsgLoader.GetMsg(1887) & " " & MyOutFormat(Sqrt(xx * xx + yy * yy), dec_mis, 0), _
                                                                        Dimensioni, Brushes.Gray, 0, 0)
                                    BufferGraphicTemp.ResetTransform()
                                End If
                            End If
                        End If

                        'ARCO Di Cerchio 
                    Case MsgLoader.GetMsg(1237)
                        ' At steps 2 and 3 only the dashed line from P1Click is shown. Step 2 adds
                        ' its length label.
                        If VarCmdS = 2 Or VarCmdS = 3 Then
                            If TipoSnap = 0 Then
                                ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, _
                                        PuntoLatente.x, PuntoLatente.y, PuntoLatente.z, 0)
                            End If
                            xx = PuntoLatente.x - P1Click.x
                            yy = PuntoLatente.y - P1Click.y
                            Azimut(xx, yy, ApA)
                            ApL = ApA
                            AzimutToDirez(ApA)

                            PensG.DashStyle = Drawing2D.DashStyle.Dash
                            BufferGraphicTemp.DrawLine(PensG, RealToScreenX(P1Click.x), RealToScreenY(P1Click.y), _
                                                                        RealToScreenX(PuntoLatente.x), RealToScreenY(PuntoLatente.y))
                            'Posizionamento del simbolo Apertura
                            If VarCmdS = 2 Then
                                If InfoCursore = 1 Or InfoCursore = 4 Or _
                                InfoCursore = 5 Or InfoCursore = 6 Then
                                    BufferGraphicTemp.TranslateTransform(RealToScreenX(P1Click.x + xx / 2), RealToScreenY(P1Click.y + yy / 2))
                                    If ApA >= PI / 2 And ApA <= (PI / 2 + PI) Then
                                        BufferGraphicTemp.RotateTransform(CType((ApA - PI) * 180 / PI, Single))
                                    Else
                                        BufferGraphicTemp.RotateTransform(CType(ApA * 180 / PI, Single))
                                    End If
                                    BufferGraphicTemp.DrawString(MsgLoader.GetMsg(1874) & " " & MyOutFormat(Sqrt(xx * xx + yy * yy), dec_mis, 0), _
                                                                            Dimensioni, Brushes.Gray, 0, 0)
                                    BufferGraphicTemp.ResetTransform()
                                End If
                            End If
                        End If

                        ' At step 4 the arc starts in the direction of P2Click as seen from
                        ' P1Click.
                        If VarCmdS = 4 Then
                            If TipoSnap = 0 Then
                                ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, _
                                        PuntoLatente.x, PuntoLatente.y, PuntoLatente.z, 0)
                            End If
                            xx = P2Click.x - P1Click.x
                            yy = P2Click.y - P1Click.y
                            Azimut(xx, yy, ApA)
                            AzimutToDirez(ApA)

                            ' The arc is drawn only once a radius has been stored in
                            ' LocalVarDouble(0). It is centred on P1 and runs from the direction
                            ' of P2 to the cursor's direction.
                            If LocalVarDouble(0) > 0 Then 'R=Raggio
                                xx = PuntoLatente.x - P1Click.x
                                yy = PuntoLatente.y - P1Click.y
                                Azimut(xx, yy, ApL)
                                ' The sweep runs from P2Click's direction to the cursor's, wrapped
                                ' into 0 to 2π, and it is the angle shown in the label.
                                AzimutToDirez(ApL)
                                ApL = ApL - ApA
                                If ApL < 0 Then ApL = 2 * PI + ApL

                                PensG.DashStyle = Drawing2D.DashStyle.Dash
                                ' The arc is centred on P1Click with the stored radius. The cursor
                                ' sets only where it ends, not its size.
                                BufferGraphicTemp.DrawArc( _
                                        Pens, RealToScreenX(P1Click.x - LocalVarDouble(0)) _
                                        , RealToScreenY(P1Click.y + LocalVarDouble(0)) _
                                        , CType(LocalVarDouble(0) * 2 * FattScreen, Single), CType(LocalVarDouble(0) * 2 * FattScreen, Single) _
                                        , CType(ApA * 180 / PI, Single), CType(ApL * 180 / PI, Single))
                                BufferGraphicTemp.DrawLine(PensG, RealToScreenX(P1Click.x), RealToScreenY(P1Click.y), RealToScreenX(PuntoLatente.x), _
                                RealToScreenY(PuntoLatente.y))

                                'Testo Dimensione
                                If InfoCursore = 1 Or InfoCursore = 4 Or _
                                InfoCursore = 5 Or InfoCursore = 6 Then
                                    xx = PuntoLatente.x - P1Click.x
                                    yy = PuntoLatente.y - P1Click.y
                                    Azimut(xx, yy, ApA)
                                    AzimutToDirez(ApA)
                                    BufferGraphicTemp.TranslateTransform(RealToScreenX(P1Click.x + xx / 2) _
                                                                    , RealToScreenY(P1Click.y + yy / 2))
                                    If ApA >= PI / 2 And ApA <= (PI / 2 + PI) Then
                                        BufferGraphicTemp.RotateTransform(CType((ApA - PI) * 180 / PI, Single))
                                    Else
                                        BufferGraphicTemp.RotateTransform(CType(ApA * 180 / PI, Single))
                                    End If
                                    ' The label shows the sweep ApL in the user's angle unit, not
                                    ' a length.
                                    BufferGraphicTemp.DrawString(MsgLoader.GetMsg(1893) & " " & MyOutFormat(RadToUAng(ApL), dec_ang, 0), _
                                                                        Dimensioni, Brushes.Gray, 0, 0)
                                    BufferGraphicTemp.ResetTransform()
                                End If
                            End If
                        End If

                        'Ellisse Di Cerchio 
                    Case MsgLoader.GetMsg(1239)
                        If VarCmdS = 2 Then
                            If TipoSnap = 0 Then
                                ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, _
                                        PuntoLatente.x, PuntoLatente.y, PuntoLatente.z, 0)
                            End If
                            PensG.DashStyle = Drawing2D.DashStyle.Dash
                            BufferGraphicTemp.DrawLine(PensG, RealToScreenX(P1Click.x), RealToScreenY(P1Click.y), _
                                                                        RealToScreenX(PuntoLatente.x), RealToScreenY(PuntoLatente.y))
                        End If
                        If VarCmdS = 3 Then 'Verso 2 cerchio
                            ' Here the cursor is the middle point of the three-point arc, and P1
                            ' and P2 are its ends.
                            CerchioPer3Pti(P1Click.x, P1Click.y, PuntoLatente.x, PuntoLatente.y, P2Click.x, P2Click.y _
                                                , VertiXG, VertiYG, r)
                            ' The start ApA is P1Click's direction, and the sweep ApL runs to
                            ' P2Click's direction, so the arc before any swap ends at P2Click.
                            If r > 0 Then
                                xx = P1Click.x - VertiXG
                                yy = P1Click.y - VertiYG
                                Azimut(xx, yy, ApA)
                                AzimutToDirez(ApA)

                                xx = P2Click.x - VertiXG
                                yy = P2Click.y - VertiYG
                                Azimut(xx, yy, ApL)
                                AzimutToDirez(ApL)
                                ApL = ApL - ApA
                                If ApL < 0 Then ApL = 2 * PI + ApL
                                ' When the cursor lies outside the sweep from P1, the arc
                                ' through it starts at P2 and takes the rest of the circle.
                                Azimut(PuntoLatente.x - VertiXG, PuntoLatente.y - VertiYG, Ang)
                                AzimutToDirez(Ang)
                                If Ang < ApA Then Ang = Ang + 2 * PI
                                If Ang - ApA > ApL Then
                                    ApA = ApA + ApL
                                    ApL = 2 * PI - ApL
                                End If

                                PensG.DashStyle = Drawing2D.DashStyle.Dash
                                BufferGraphicTemp.DrawArc( _
                                        Pens, RealToScreenX(VertiXG - r), RealToScreenY(VertiYG + r) _
                                        , CType(r * 2 * FattScreen, Single), CType(r * 2 * FattScreen, Single) _
                                        , CType(ApA * 180 / PI, Single), CType(ApL * 180 / PI, Single))
                                BufferGraphicTemp.DrawLine(PensG, RealToScreenX(VertiXG), RealToScreenY(VertiYG) _
                                    , RealToScreenX(PuntoLatente.x), RealToScreenY(PuntoLatente.y))

                                'Testo Dimensione
                                If InfoCursore = 1 Or InfoCursore = 4 Or _
                                    InfoCursore = 5 Or InfoCursore = 6 Then
                                    xx = PuntoLatente.x - VertiXG
                                    yy = PuntoLatente.y - VertiYG
                                    Azimut(xx, yy, ApA)
                                    AzimutToDirez(ApA)
                                    BufferGraphicTemp.TranslateTransform(RealToScreenX(VertiXG + xx / 2) _
                                                            , RealToScreenY(VertiYG + yy / 2))
                                    If ApA >= PI / 2 And ApA <= (PI / 2 + PI) Then
                                        BufferGraphicTemp.RotateTransform(CType((ApA - PI) * 180 / PI, Single))
                                    Else
                                        BufferGraphicTemp.RotateTransform(CType(ApA * 180 / PI, Single))
                                    End If
                                    BufferGraphicTemp.DrawString(MsgLoader.GetMsg(1887) & " " & MyOutFormat(Sqrt(xx * xx + yy * yy), dec_mis, 0), _
                                                                        Dimensioni, Brushes.Gray, 0, 0)
                                    BufferGraphicTemp.ResetTransform()
                                End If
                            End If
                        End If

                        'Linea
                    Case MsgLoader.GetMsg(25) 'linee
                        'Disegna gli 1_vertici inseriti___________________________________________
                        If NumVC >= 2 Then
                            ' Points are drawn only when NumVC >= 2, because DrawLines needs at
                            ' least two points. VettCoord is 1-based.
                            ReDim mPolygon(NumVC - 1)
                            Dim hi As Integer
                            ' Example: NumVC 3 fills mPolygon(0) to mPolygon(2) from VettCoord(1)
                            ' to VettCoord(3).
                            For hi = 1 To NumVC
                                mPolygon(hi - 1).X = RealToScreenX(VettCoord(hi).x)
                                mPolygon(hi - 1).Y = RealToScreenY(VettCoord(hi).y)
                            Next
                            ' DrawLines joins the entered vertices in order without closing the
                            ' chain. The rubber band from P1Click is added below.
                            BufferGraphicTemp.DrawLines(Pens, mPolygon)
                        End If

                        ' Step 2 adds the layer-pen rubber band, its length label and the bearing
                        ' arc, built as in the GetMsg(24) case.
                        If VarCmdS = 2 Then
                            If TipoSnap = 0 Then
                                ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, _
                                        PuntoLatente.x, PuntoLatente.y, PuntoLatente.z, 0)
                            End If
                            BufferGraphicTemp.DrawLine(Pens, RealToScreenX(P1Click.x), RealToScreenY(P1Click.y), _
                                                            RealToScreenX(PuntoLatente.x), RealToScreenY(PuntoLatente.y))
                            If InfoCursore = 1 Or InfoCursore = 4 Or _
                                InfoCursore = 5 Or InfoCursore = 6 Then
                                xx = PuntoLatente.x - P1Click.x
                                yy = PuntoLatente.y - P1Click.y
                                Azimut(xx, yy, ApA)
                                ApL = ApA
                                AzimutToDirez(ApA)

                                'Dimensione e posizionamento del raggio
                                BufferGraphicTemp.TranslateTransform(RealToScreenX(P1Click.x + xx / 2), RealToScreenY(P1Click.y + yy / 2))
                                If ApA >= PI / 2 And ApA <= (PI / 2 + PI) Then
                                    BufferGraphicTemp.RotateTransform(CType((ApA - PI) * 180 / PI, Single))
                                Else
                                    BufferGraphicTemp.RotateTransform(CType(ApA * 180 / PI, Single))
                                End If
                                BufferGraphicTemp.DrawString(MsgLoader.GetMsg(1873) & " " & MyOutFormat(Sqrt(xx * xx + yy * yy), dec_mis, 0), _
                                                    Dimensioni, Brushes.Gray, 0, 0)
                                BufferGraphicTemp.ResetTransform()
                                '*******************
                                PensG.DashStyle = Drawing2D.DashStyle.Dash
                                CoordC = Sqrt(xx * xx + yy * yy) 'Raggio

                                'Testa di sopra
                                If RealToScreenY(P1Click.y + CoordC) < 0 _
                                            Then CoordC = ScreenToRealY(0) - P1Click.y
                                'Stabilisce la Y massima del cerchio raggio
                                If (P1Click.y - ScreenToRealY(FinY)) < CoordC Then _
                                            CoordC = P1Click.y - ScreenToRealY(FinY)
                                CoordR = CoordC * FattScreen * 2
                                If CoordC > teta Then 'RCir_Centro
                                    BufferGraphicTemp.DrawLine(PensG, RealToScreenX(P1Click.x), RealToScreenY(P1Click.y), RealToScreenX(P1Click.x), RealToScreenY(P1Click.y + CoordC))
                                    BufferGraphicTemp.DrawArc(PensG, RealToScreenX(P1Click.x - CoordC) _
                                        , RealToScreenY(P1Click.y + CoordC), CType(CoordR, Single), CType(CoordR, Single), 270, _
                                                            CType(ApL * 180 / PI, Single))
                                    If RealToScreenY(P1Click.y + CoordC * Cos(ApL / 2)) > _
                                         FinY - 18 Then
                                        BufferGraphicTemp.DrawString(MsgLoader.GetMsg(1890) & " " & MyOutFormat(RadToUAng(ApL), dec_ang, 0), _
                                                Dimensioni, Brushes.Gray, RealToScreenX(P1Click.x + CoordC * Sin(ApL / 2)), FinY - 18)
                                    Else
                                        BufferGraphicTemp.DrawString(MsgLoader.GetMsg(1890) & " " & MyOutFormat(RadToUAng(ApL), dec_ang, 0), _
                                                Dimensioni, Brushes.Gray, RealToScreenX(P1Click.x + CoordC * Sin(ApL / 2)), RealToScreenY(P1Click.y + CoordC * Cos(ApL / 2)))
                                    End If
                                End If
                            End If
                        End If

                        'Spline 
                    Case MsgLoader.GetMsg(2364)
                        ' The dashed style is set before the vertex chain, so both the chain and
                        ' the rubber band are dashed.
                        PensG.DashStyle = Drawing2D.DashStyle.Dash
                        'Disegna gli 1_vertici inseriti___________________________________________
                        If NumVC >= 2 Then
                            ReDim mPolygon(NumVC - 1)
                            Dim hi As Integer
                            For hi = 1 To NumVC
                                mPolygon(hi - 1).X = RealToScreenX(VettCoord(hi).x)
                                mPolygon(hi - 1).Y = RealToScreenY(VettCoord(hi).y)
                            Next
                            BufferGraphicTemp.DrawLines(PensG, mPolygon)
                        End If

                        If VarCmdS = 2 Then
                            If TipoSnap = 0 Then
                                ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, _
                                        PuntoLatente.x, PuntoLatente.y, PuntoLatente.z, 0)
                            End If
                            PensG.DashStyle = Drawing2D.DashStyle.Dash
                            BufferGraphicTemp.DrawLine(PensG, RealToScreenX(P1Click.x), RealToScreenY(P1Click.y), _
                                                            RealToScreenX(PuntoLatente.x), RealToScreenY(PuntoLatente.y))
                        End If

                        'Linee Doppie Vettoriali
                    Case MsgLoader.GetMsg(1127)
                        ' At step 2 the rubber band uses the layer pen, with no direction check.
                        ' From step 3 on, three sides of a box are shown.
                        If VarCmdS = 2 Then
                            BufferGraphicTemp.DrawLine(Pens, RealToScreenX(P1Click.x), RealToScreenY(P1Click.y), _
                                                                        RealToScreenX(PuntoLatente.x), RealToScreenY(PuntoLatente.y))
                        End If
                        If VarCmdS = 3 Then 'Verso 2 Parallelogramma
                            If TipoSnap = 0 Then
                                ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, _
                                        PuntoLatente.x, PuntoLatente.y, PuntoLatente.z, 0)
                            End If
                            ' The parallelogram preview keeps the P1 to P2 base and moves the
                            ' opposite side to the cursor's Y. The similar branch below moves it
                            ' to the cursor's X.
                            BufferGraphicTemp.DrawLine(Pens, RealToScreenX(P1Click.x), RealToScreenY(P1Click.y), _
                                                                        RealToScreenX(P1Click.x), RealToScreenY(PuntoLatente.y))

                            ' Example: P1 (0, 0), P2 (10, 0) and the cursor at y 4 give sides
                            ' (0,0)-(0,4), (10,0)-(10,4) and (0,4)-(10,4).
                            BufferGraphicTemp.DrawLine(Pens, RealToScreenX(P2Click.x), RealToScreenY(P2Click.y), _
                                                                        RealToScreenX(P2Click.x), RealToScreenY(PuntoLatente.y))

                            BufferGraphicTemp.DrawLine(Pens, RealToScreenX(P1Click.x), RealToScreenY(PuntoLatente.y), _
                                                                        RealToScreenX(P2Click.x), RealToScreenY(PuntoLatente.y))
                        End If

                        'Linea Tratteggiata
                    Case MsgLoader.GetMsg(1128)
                        ' This has the same shape as the previous case, but the two short sides
                        ' run horizontally to the cursor's X and the far side is vertical.
                        If VarCmdS = 2 Then
                            BufferGraphicTemp.DrawLine(Pens, RealToScreenX(P1Click.x), RealToScreenY(P1Click.y), _
                                                                        RealToScreenX(PuntoLatente.x), RealToScreenY(PuntoLatente.y))
                        End If
                        If VarCmdS = 3 Then 'Verso 2 Parallelogramma
                            If TipoSnap = 0 Then
                                ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, _
                                        PuntoLatente.x, PuntoLatente.y, PuntoLatente.z, 0)
                            End If
                            BufferGraphicTemp.DrawLine(Pens, RealToScreenX(P1Click.x), RealToScreenY(P1Click.y), _
                                                                        RealToScreenX(PuntoLatente.x), RealToScreenY(P1Click.y))

                            BufferGraphicTemp.DrawLine(Pens, RealToScreenX(P2Click.x), RealToScreenY(P2Click.y), _
                                                                        RealToScreenX(PuntoLatente.x), RealToScreenY(P2Click.y))

                            BufferGraphicTemp.DrawLine(Pens, RealToScreenX(PuntoLatente.x), RealToScreenY(P1Click.y), _
                                                                        RealToScreenX(PuntoLatente.x), RealToScreenY(P2Click.y))
                        End If

                        'QUOTATURA LINEARE
                    Case MsgLoader.GetMsg(1129) 'Quotatura Lin Paral
                        ' At step 3 the box follows the true direction from P1Click to P2Click.
                        ' Both points are offset by r along ApA, the bearing from the projection
                        ' foot to the cursor.
                        If VarCmdS = 2 Then
                            BufferGraphicTemp.DrawLine(Pens, RealToScreenX(P1Click.x), RealToScreenY(P1Click.y), _
                                                                        RealToScreenX(PuntoLatente.x), RealToScreenY(PuntoLatente.y))
                        End If
                        If VarCmdS = 3 Then 'Verso 2 Parallelogramma
                            If TipoSnap = 0 Then
                                ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, _
                                        PuntoLatente.x, PuntoLatente.y, PuntoLatente.z, 0)
                            End If
                            ProiectionPointOnLine(P1Click.x, P1Click.y, _
                                    P2Click.x, P2Click.y, PuntoLatente.x, PuntoLatente.y, _
                                    CoordC, CoordR)
                            xx = PuntoLatente.x - CoordC
                            yy = PuntoLatente.y - CoordR
                            Azimut(xx, yy, ApA)
                            ' Example: P1 (0, 0), P2 (10, 10) and the cursor at (0, 10) give the
                            ' foot (5, 5) and r of about 7.07 at a bearing of 315°.
                            r = Sqrt(xx * xx + yy * yy) 'Distanza dalla linea

                            'Disegna il riquadro Parallelogramma
                            BufferGraphicTemp.DrawLine(Pens, RealToScreenX(P1Click.x), RealToScreenY(P1Click.y), _
                                                                        RealToScreenX(P1Click.x + r * Sin(ApA)), RealToScreenY(P1Click.y + r * Cos(ApA)))
                            BufferGraphicTemp.DrawLine(Pens, RealToScreenX(P2Click.x), RealToScreenY(P2Click.y), _
                                                                        RealToScreenX(P2Click.x + r * Sin(ApA)), RealToScreenY(P2Click.y + r * Cos(ApA)))
                            BufferGraphicTemp.DrawLine(Pens, RealToScreenX(P1Click.x + r * Sin(ApA)) _
                                    , RealToScreenY(P1Click.y + r * Cos(ApA)), RealToScreenX(P2Click.x + r * Sin(ApA)) _
                                    , RealToScreenY(P2Click.y + r * Cos(ApA)))
                        End If

                        'Quotatura ad Arco
                    Case MsgLoader.GetMsg(29)
                        ' At step 3 the preview is a triangle: the fixed side from P1Click to
                        ' P2Click and two sides to the cursor. The direction check is anchored at
                        ' P2Click.
                        If VarCmdS = 2 Then
                            BufferGraphicTemp.DrawLine(Pens, RealToScreenX(P1Click.x), RealToScreenY(P1Click.y), _
                                                                        RealToScreenX(PuntoLatente.x), RealToScreenY(PuntoLatente.y))
                        End If
                        If VarCmdS = 3 Then 'Verso 2 Arco di cerchio
                            BufferGraphicTemp.DrawLine(Pens, RealToScreenX(P1Click.x), RealToScreenY(P1Click.y), _
                                                                        RealToScreenX(P2Click.x), RealToScreenY(P2Click.y))

                            If TipoSnap = 0 Then
                                ControlloDirezione(P2Click.x, P2Click.y, P2Click.z, _
                                        PuntoLatente.x, PuntoLatente.y, PuntoLatente.z, 0)
                            End If
                            BufferGraphicTemp.DrawLine(Pens, RealToScreenX(P2Click.x), RealToScreenY(P2Click.y), _
                                                                        RealToScreenX(PuntoLatente.x), RealToScreenY(PuntoLatente.y))
                            BufferGraphicTemp.DrawLine(Pens, RealToScreenX(P1Click.x), RealToScreenY(P1Click.y), _
                                                                        RealToScreenX(PuntoLatente.x), RealToScreenY(PuntoLatente.y))
                        End If

                        'Contorno Di Base sul lato Est
                    Case "contornonc", "contornorc", "contornovc", "contornont", _
                        "contornort", "contornovt", "contornonp", "contornorp", _
                        "contornovp", "contornopart", "contornofabb", "contornocorte", _
                        "contornostrad", "contornoh2o", _
                        MsgLoader.GetMsg(2479), MsgLoader.GetMsg(2502)
                        ' The entered sides, VettCoord(1) to VettCoord(NumVC), are drawn one by
                        ' one because each can have its own style. Example: NumVC 4 gives three
                        ' sides, 1-2, 2-3 and 3-4.
                        If NumVC >= 2 Then
                            Dim hi As Integer
                            For hi = 1 To NumVC - 1
                                ' Each entered side keeps its own style code from VettColTl. Codes
                                ' 1 to 9 combine three colours with solid, 8-on/8-off or
                                ' 2-on/8-off dashes in pixels. Codes 10 and 11 are solid blue and
                                ' magenta. Any other code leaves the pen as the previous side or
                                ' the layer set it.
                                Select Case VettColTl(hi)
                                    Case 1
                                        Pens.Color = ColorTable(7)
                                        Pens.DashStyle = Drawing2D.DashStyle.Solid
                                    Case 2
                                        Pens.Color = Color.Red
                                        Pens.DashStyle = Drawing2D.DashStyle.Solid
                                    Case 3
                                        Pens.Color = Color.Lime
                                        Pens.DashStyle = Drawing2D.DashStyle.Solid
                                    Case 4
                                        Pens.Color = ColorTable(7)
                                        Pens.DashStyle = Drawing2D.DashStyle.Custom
                                        ' Each Case is its own block in VB, so VetPtt can be
                                        ' declared again in every case. The values are in pixels,
                                        ' because the pen width is 1 and nothing scales them by
                                        ' FattScreen, so the dashes look the same at every zoom.
                                        Dim VetPtt(1) As Single
                                        VetPtt(0) = 8
                                        VetPtt(1) = 8
                                        Pens.DashPattern = VetPtt
                                    Case 5
                                        Pens.Color = Color.Red
                                        Pens.DashStyle = Drawing2D.DashStyle.Custom
                                        Dim VetPtt(1) As Single
                                        VetPtt(0) = 8
                                        VetPtt(1) = 8
                                        Pens.DashPattern = VetPtt
                                    Case 6
                                        Pens.Color = Color.Lime
                                        Pens.DashStyle = Drawing2D.DashStyle.Custom
                                        Dim VetPtt(1) As Single
                                        VetPtt(0) = 8
                                        VetPtt(1) = 8
                                        Pens.DashPattern = VetPtt
                                    Case 7
                                        Pens.Color = ColorTable(7)
                                        Pens.DashStyle = Drawing2D.DashStyle.Custom
                                        Dim VetPtt(1) As Single
                                        VetPtt(0) = 2
                                        VetPtt(1) = 8
                                        Pens.DashPattern = VetPtt
                                    Case 8
                                        Pens.Color = Color.Red
                                        Pens.DashStyle = Drawing2D.DashStyle.Custom
                                        Dim VetPtt(1) As Single
                                        VetPtt(0) = 2
                                        VetPtt(1) = 8
                                        Pens.DashPattern = VetPtt
                                    Case 9
                                        Pens.Color = Color.Lime
                                        Pens.DashStyle = Drawing2D.DashStyle.Custom
                                        Dim VetPtt(1) As Single
                                        VetPtt(0) = 2
                                        VetPtt(1) = 8
                                        Pens.DashPattern = VetPtt
                                    Case 10 'Caricato come Blu su Schermo
                                        Pens.Color = Color.Blue
                                        Pens.DashStyle = Drawing2D.DashStyle.Solid
                                    Case 11 'Caricato come Magenta su Schermo
                                        Pens.Color = Color.Magenta
                                        Pens.DashStyle = Drawing2D.DashStyle.Solid
                                End Select
                                ' Each side is drawn with the pen as its style code left it.
                                BufferGraphicTemp.DrawLine(Pens, RealToScreenX(VettCoord(hi).x), RealToScreenY(VettCoord(hi).y), RealToScreenX(VettCoord(hi + 1).x), RealToScreenY(VettCoord(hi + 1).y))
                            Next
                        End If

                        If VarCmdS = 3 Then 'Il lato da disegnare
                            ' The side under construction uses the style code in
                            ' LocalVarInteger(0), with the same table as the sides already
                            ' entered.
                            Select Case LocalVarInteger(0)
                                Case 1
                                    Pens.Color = ColorTable(7)
                                    Pens.DashStyle = Drawing2D.DashStyle.Solid
                                Case 2
                                    Pens.Color = Color.Red
                                    Pens.DashStyle = Drawing2D.DashStyle.Solid
                                Case 3
                                    Pens.Color = Color.Lime
                                    Pens.DashStyle = Drawing2D.DashStyle.Solid
                                Case 4
                                    Pens.Color = ColorTable(7)
                                    Pens.DashStyle = Drawing2D.DashStyle.Custom
                                    Dim VetPtt(1) As Single
                                    VetPtt(0) = 8
                                    VetPtt(1) = 8
                                    Pens.DashPattern = VetPtt
                                Case 5
                                    Pens.Color = Color.Red
                                    Pens.DashStyle = Drawing2D.DashStyle.Custom
                                    Dim VetPtt(1) As Single
                                    VetPtt(0) = 8
                                    VetPtt(1) = 8
                                    Pens.DashPattern = VetPtt
                                Case 6
                                    Pens.Color = Color.Lime
                                    Pens.DashStyle = Drawing2D.DashStyle.Custom
                                    Dim VetPtt(1) As Single
                                    VetPtt(0) = 8
                                    VetPtt(1) = 8
                                    Pens.DashPattern = VetPtt
                                Case 7
                                    Pens.Color = ColorTable(7)
                                    Pens.DashStyle = Drawing2D.DashStyle.Custom
                                    Dim VetPtt(1) As Single
                                    VetPtt(0) = 2
                                    VetPtt(1) = 8
                                    Pens.DashPattern = VetPtt
                                Case 8
                                    Pens.Color = Color.Red
                                    Pens.DashStyle = Drawing2D.DashStyle.Custom
                                    Dim VetPtt(1) As Single
                                    VetPtt(0) = 2
                                    VetPtt(1) = 8
                                    Pens.DashPattern = VetPtt
                                Case 9
                                    Pens.Color = Color.Lime
                                    Pens.DashStyle = Drawing2D.DashStyle.Custom
                                    Dim VetPtt(1) As Single
                                    VetPtt(0) = 2
                                    VetPtt(1) = 8
                                    Pens.DashPattern = VetPtt
                                Case 10 'Caricato come Blu su Schermo
                                    Pens.Color = Color.Blue
                                    Pens.DashStyle = Drawing2D.DashStyle.Solid
                                Case 11 'Caricato come Magenta su Schermo
                                    Pens.Color = Color.Magenta
                                    Pens.DashStyle = Drawing2D.DashStyle.Solid
                            End Select
                            ' The side being entered runs from P1Click to PuntoLatente, so it
                            ' follows a snap.
                            BufferGraphicTemp.DrawLine(Pens, RealToScreenX(P1Click.x), RealToScreenY(P1Click.y), _
                             RealToScreenX(PuntoLatente.x), RealToScreenY(PuntoLatente.y))

                        End If
                    ' All entered sides are solid in ColorTable(7). At step 1, with at least one
                    ' point entered, a rubber band also runs from P1Click to the cursor.
                    Case "contaggpti" 'QPuntiGPS_______________________________________________
                        If NumVC >= 2 Then
                            Dim hi As Integer
                            For hi = 1 To NumVC - 1
                                Pens.Color = ColorTable(7)
                                Pens.DashStyle = Drawing2D.DashStyle.Solid
                                BufferGraphicTemp.DrawLine(Pens, RealToScreenX(VettCoord(hi).x), RealToScreenY(VettCoord(hi).y), RealToScreenX(VettCoord(hi + 1).x), RealToScreenY(VettCoord(hi + 1).y))
                            Next
                        End If
                        If VarCmdS = 1 And NumVC >= 1 Then
                            Pens.Color = ColorTable(7)
                            Pens.DashStyle = Drawing2D.DashStyle.Solid
                            BufferGraphicTemp.DrawLine(Pens, RealToScreenX(P1Click.x), RealToScreenY(P1Click.y), _
                                                                        RealToScreenX(PuntoLatente.x), RealToScreenY(PuntoLatente.y))
                        End If


                        'Punto Rotazione QRotatext_________________________________________________
                    Case MsgLoader.GetMsg(803)
                        ' At step 2 only the dashed rubber band from P1Click is shown, after the
                        ' direction check.
                        If VarCmdS = 2 Then
                            If TipoSnap = 0 Then
                                ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, _
                                        PuntoLatente.x, PuntoLatente.y, PuntoLatente.z, 0)
                            End If
                            PensG.DashStyle = Drawing2D.DashStyle.Dash
                            BufferGraphicTemp.DrawLine(PensG, RealToScreenX(P1Click.x), RealToScreenY(P1Click.y), _
                                                    RealToScreenX(PuntoLatente.x), RealToScreenY(PuntoLatente.y))
                        End If

                        'QpSposta.Area sim.pt.Sp.Rt.Ri._
                    Case MsgLoader.GetMsg(1105), MsgLoader.GetMsg(1106)
                        ' At step 1 the plain pickbox is shown. At step 4 the selected objects are
                        ' drawn moved.
                        If VarCmdS = 1 Then
                            BufferGraphicTemp.DrawRectangle(System.Drawing.Pens.Gray, e.X - dim_sa _
                                            , e.Y - dim_sa, dim_sa * 2, dim_sa * 2)
                        End If
                        'Traccia il segmento da spostare
                        If VarCmdS = 4 Then
                            PensG.DashStyle = Drawing2D.DashStyle.Dash
                            If TipoSnap = 0 Then
                                ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, _
                                        PuntoLatente.x, PuntoLatente.y, PuntoLatente.z, 0)
                            End If
                            ' DisegnoDinamicoSpostaCAD receives the cursor and P1Click, the two
                            ' ends of the move.
                            GP.DisegnoDinamicoSpostaCAD(BufferGraphicTemp, PuntoLatente.x, PuntoLatente.y, P1Click.x, P1Click.y)
                            BufferGraphicTemp.DrawLine(PensG, RealToScreenX(P1Click.x), RealToScreenY(P1Click.y), _
                                                                        RealToScreenX(PuntoLatente.x), RealToScreenY(PuntoLatente.y))
                            If InfoCursore = 1 Or InfoCursore = 4 Or _
                                InfoCursore = 5 Or InfoCursore = 6 Then
                                xx = PuntoLatente.x - P1Click.x
                                yy = PuntoLatente.y - P1Click.y
                                Azimut(xx, yy, ApA)
                                AzimutToDirez(ApA)
                                BufferGraphicTemp.TranslateTransform(RealToScreenX(P1Click.x + xx / 2), RealToScreenY(P1Click.y + yy / 2))
                                If ApA >= PI / 2 And ApA <= (PI / 2 + PI) Then
                                    BufferGraphicTemp.RotateTransform(CType((ApA - PI) * 180 / PI, Single))
                                Else
                                    BufferGraphicTemp.RotateTransform(CType(ApA * 180 / PI, Single))
                                End If
                                BufferGraphicTemp.DrawString(MsgLoader.GetMsg(1876) & MyOutFormat(xx, dec_mis, 0) & " ; " & _
                                        MsgLoader.GetMsg(1877) & MyOutFormat(yy, dec_mis, 0), Dimensioni, Brushes.Gray, 0, 0)
                                BufferGraphicTemp.ResetTransform()

                            End If

                        End If

                    ' At step 3 this shows the same preview as the case above: moved objects, the
                    ' dashed guide and a label of the X and Y shift.
                    Case MsgLoader.GetMsg(8) 'Sposta
                        If VarCmdS = 3 Then
                            PensG.DashStyle = Drawing2D.DashStyle.Dash
                            If TipoSnap = 0 Then
                                ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, _
                                        PuntoLatente.x, PuntoLatente.y, PuntoLatente.z, 0)
                            End If
                            GP.DisegnoDinamicoSpostaCAD(BufferGraphicTemp, PuntoLatente.x, _
                                                        PuntoLatente.y, P1Click.x, P1Click.y)
                            BufferGraphicTemp.DrawLine(PensG, RealToScreenX(P1Click.x), RealToScreenY(P1Click.y), _
                                                                        RealToScreenX(PuntoLatente.x), RealToScreenY(PuntoLatente.y))
                            If InfoCursore = 1 Or InfoCursore = 4 Or _
                                InfoCursore = 5 Or InfoCursore = 6 Then
                                xx = PuntoLatente.x - P1Click.x
                                yy = PuntoLatente.y - P1Click.y
                                Azimut(xx, yy, ApA)
                                AzimutToDirez(ApA)
                                BufferGraphicTemp.TranslateTransform(RealToScreenX(P1Click.x + xx / 2), RealToScreenY(P1Click.y + yy / 2))
                                If ApA >= PI / 2 And ApA <= (PI / 2 + PI) Then
                                    BufferGraphicTemp.RotateTransform(CType((ApA - PI) * 180 / PI, Single))
                                Else
                                    BufferGraphicTemp.RotateTransform(CType(ApA * 180 / PI, Single))
                                End If
                                BufferGraphicTemp.DrawString(MsgLoader.GetMsg(1876) & " " & MyOutFormat(xx, dec_mis, 0) & "; " & _
                                        MsgLoader.GetMsg(1877) & " " & MyOutFormat(yy, dec_mis, 0), _
                                                Dimensioni, Brushes.Gray, 0, 0)
                                BufferGraphicTemp.ResetTransform()
                            End If

                        End If

                        'QpRuota J._________________________
                    Case MsgLoader.GetMsg(1107)
                        If VarCmdS = 1 Then
                            BufferGraphicTemp.DrawRectangle(System.Drawing.Pens.Gray, e.X - dim_sa _
                                            , e.Y - dim_sa, dim_sa * 2, dim_sa * 2)
                        End If

                        'Traccia il segmento da Ruotare
                        If VarCmdS = 5 Then
                            PensG.DashStyle = Drawing2D.DashStyle.Dash
                            If TipoSnap = 0 Then
                                ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, _
                                        PuntoLatente.x, PuntoLatente.y, PuntoLatente.z, 0)
                            End If

                            ' At step 5 the rotation preview receives the cursor, P1Click, P2Click
                            ' and the angle stored in LocalVarSingle(0).
                            GP.DisegnoDinamicoRuotaCAD(BufferGraphicTemp, PuntoLatente.x, PuntoLatente.y, P1Click.x, P1Click.y, _
                                    P2Click.x, P2Click.y, LocalVarSingle(0))
                            BufferGraphicTemp.DrawLine(PensG, RealToScreenX(P1Click.x), RealToScreenY(P1Click.y), _
                                                                        RealToScreenX(PuntoLatente.x), RealToScreenY(PuntoLatente.y))
                            If InfoCursore = 1 Or InfoCursore = 4 Or _
                                InfoCursore = 5 Or InfoCursore = 6 Then
                                xx = PuntoLatente.x - P1Click.x
                                yy = PuntoLatente.y - P1Click.y
                                Azimut(xx, yy, ApA)
                                ' The angle shown is the cursor bearing from P1 plus
                                ' LocalVarSingle(0), not the bearing alone.
                                ApL = ApA + LocalVarSingle(0)
                                'Dimensione e posizionamento del raggio
                                '*******************
                                CoordC = Sqrt(xx * xx + yy * yy) 'Raggio

                                'Testa di sopra
                                If RealToScreenY(P1Click.y + CoordC) < 0 _
                                            Then CoordC = ScreenToRealY(0) - P1Click.y
                                'Stabilisce la Y massima del cerchio raggio
                                If (P1Click.y - ScreenToRealY(FinY)) < CoordC Then _
                                            CoordC = P1Click.y - ScreenToRealY(FinY)
                                CoordR = CoordC * FattScreen * 2
                                If CoordC > teta Then 'RCir_Centro
                                    BufferGraphicTemp.DrawLine(PensG, RealToScreenX(P1Click.x), RealToScreenY(P1Click.y), RealToScreenX(P1Click.x), RealToScreenY(P1Click.y + CoordC))
                                    BufferGraphicTemp.DrawArc(PensG, RealToScreenX(P1Click.x - CoordC) _
                                        , RealToScreenY(P1Click.y + CoordC), CType(CoordR, Single), CType(CoordR, Single), 270, _
                                                            CType(ApL * 180 / PI, Single))

                                    ' The angle text is placed at the arc's mid-angle point and is
                                    ' not rotated. Unlike the other angle labels, it is not pinned
                                    ' above FinY-18.
                                    BufferGraphicTemp.TranslateTransform(RealToScreenX(P1Click.x + CoordC * Sin(ApL / 2)), RealToScreenY(P1Click.y + CoordC * Cos(ApL / 2)))
                                    BufferGraphicTemp.DrawString(MsgLoader.GetMsg(1890) & " " & MyOutFormat(RadToUAng(ApL), dec_ang, 0), _
                                            Dimensioni, Brushes.Gray, 0, 0)
                                    BufferGraphicTemp.ResetTransform()
                                End If
                            End If
                        End If

                        'QpSpecchia M.
                    Case MsgLoader.GetMsg(1108)
                        If VarCmdS = 1 Then
                            BufferGraphicTemp.DrawRectangle(System.Drawing.Pens.Gray, e.X - dim_sa _
                                            , e.Y - dim_sa, dim_sa * 2, dim_sa * 2)
                        End If
                        'traccia il segment da ridimensionare
                        If VarCmdS = 4 Then 'Secondo punto
                            PensG.DashStyle = Drawing2D.DashStyle.Dash
                            If TipoSnap = 0 Then
                                ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, _
                                        PuntoLatente.x, PuntoLatente.y, PuntoLatente.z, 0)
                            End If
                            ' The mirror preview receives the cursor and P1Click, and the dashed
                            ' line is drawn between the same two points.
                            GP.DisegnoDinamicoSpecchioCAD(BufferGraphicTemp, PuntoLatente.x, _
                                    PuntoLatente.y, P1Click.x, P1Click.y)
                            BufferGraphicTemp.DrawLine(PensG, RealToScreenX(P1Click.x), RealToScreenY(P1Click.y), _
                                                                        RealToScreenX(PuntoLatente.x), RealToScreenY(PuntoLatente.y))
                        End If

                        'QpScala L.
                    Case MsgLoader.GetMsg(1109)
                        If VarCmdS = 1 Then
                            BufferGraphicTemp.DrawRectangle(System.Drawing.Pens.Gray, e.X - dim_sa _
                                            , e.Y - dim_sa, dim_sa * 2, dim_sa * 2)
                        End If
                        'Traccia il segmento da scalare
                        If VarCmdS = 4 Then 'Secondo punto
                            PensG.DashStyle = Drawing2D.DashStyle.Dash
                            If TipoSnap = 0 Then
                                ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, _
                                        PuntoLatente.x, PuntoLatente.y, PuntoLatente.z, 0)
                            End If
                            ' The scale preview receives the cursor and P1Click in the same order
                            ' as the move and mirror previews.
                            GP.DisegnoDinamicoScalaCAD(BufferGraphicTemp, PuntoLatente.x, PuntoLatente.y, _
                                                       P1Click.x, P1Click.y)
                            BufferGraphicTemp.DrawLine(PensG, RealToScreenX(P1Click.x), RealToScreenY(P1Click.y), _
                                                                        RealToScreenX(PuntoLatente.x), RealToScreenY(PuntoLatente.y))
                        End If

                        'QpEstendi Z.OffSet W
                    Case MsgLoader.GetMsg(1110), MsgLoader.GetMsg(896)
                        If VarCmdS = 1 Then
                            BufferGraphicTemp.DrawRectangle(System.Drawing.Pens.Gray, e.X - dim_sa _
                                            , e.Y - dim_sa, dim_sa * 2, dim_sa * 2)
                        End If
                        PensG.DashStyle = Drawing2D.DashStyle.Dash
                        ' Step 6 shows both lines: the rubber band from P1Click and the stored
                        ' line from VettCoord(1) to VettCoord(2).
                        If VarCmdS = 4 Or VarCmdS = 6 Then 'Primo Secondo Punto
                            BufferGraphicTemp.DrawLine(PensG, RealToScreenX(P1Click.x), RealToScreenY(P1Click.y), _
                                                                RealToScreenX(PuntoLatente.x), RealToScreenY(PuntoLatente.y))
                        End If
                        If VarCmdS = 5 Or VarCmdS = 6 Then 'linea da allinare
                            ' Steps 5 and 6 read VettCoord(1) and VettCoord(2), so two reference
                            ' points must already be stored.
                            BufferGraphicTemp.DrawLine(PensG, RealToScreenX(VettCoord(1).x), RealToScreenY(VettCoord(1).y), RealToScreenX(VettCoord(2).x), RealToScreenY(VettCoord(2).y))
                        End If

                        'Traccia il segmento di riferimento _ allineo pto-seg.
                    Case "orientalib", "gpsptinq" 'Traccia il segmento di riferimento_____________by GPS ptinq _gpsptinq
                        ' This follows the same pattern with steps 2 to 4. Step 4 shows both the
                        ' rubber band and the stored line.
                        PensG.DashStyle = Drawing2D.DashStyle.Dash
                        If VarCmdS = 2 Or VarCmdS = 4 Then 'Primo Secondo Punto
                            BufferGraphicTemp.DrawLine(PensG, RealToScreenX(P1Click.x), RealToScreenY(P1Click.y), _
                                                                        RealToScreenX(PuntoLatente.x), RealToScreenY(PuntoLatente.y))
                        End If
                        If VarCmdS = 3 Or VarCmdS = 4 Then 'Primo Secondo Punto
                            BufferGraphicTemp.DrawLine(PensG, RealToScreenX(VettCoord(1).x), RealToScreenY(VettCoord(1).y), RealToScreenX(VettCoord(2).x), RealToScreenY(VettCoord(2).y))
                        End If

                        'QpDistinta quadro_________________________________________________________
                    Case MsgLoader.GetMsg(2037)
                        ' At step 3 only the dashed rubber band is shown, without a direction
                        ' check or labels.
                        If VarCmdS = 3 Then
                            PensG.DashStyle = Drawing2D.DashStyle.Dash
                            BufferGraphicTemp.DrawLine(PensG, RealToScreenX(P1Click.x), RealToScreenY(P1Click.y), _
                                RealToScreenX(PuntoLatente.x), RealToScreenY(PuntoLatente.y))
                        End If


                    ' At step 3 the raster outline moves with the cursor. LocalVarInteger(0) names
                    ' the image in CADEntRaster.
                    Case MsgLoader.GetMsg(890)
                        If VarCmdS = 3 Then
                            If TipoSnap = 0 Then
                                ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, _
                                        PuntoLatente.x, PuntoLatente.y, PuntoLatente.z, 0)
                            End If
                            Brush.Color = Color.FromArgb(64, 160, 160, 160)
                            PensG.DashStyle = Drawing2D.DashStyle.Solid
                            With CADEntRaster.EntRasterByIndex(LocalVarInteger(0))
                                ' The moved image outline starts at Origine plus the displacement
                                ' P1 to cursor. Its top edge is Origine.y plus the scaled height,
                                ' because screen rectangles are given by their top-left corner
                                ' while drawing Y grows upward. Example: Bmp 200 x 100 with both
                                ' scales 0.5 is 100 x 50 units, times FattScreen in pixels.
                                BufferGraphicTemp.FillRectangle(Brush, RealToScreenX(.Origine.x _
                                            + PuntoLatente.x - P1Click.x), RealToScreenY(.Origine.y _
                                            + PuntoLatente.y - P1Click.y + .Bmp.Height * .FattScalaY), _
                                            CType(.Bmp.Width * .FattScalaX * FattScreen, Single), CType(.Bmp.Height _
                                            * .FattScalaY * FattScreen, Single))
                                BufferGraphicTemp.DrawRectangle(PensG, RealToScreenX(.Origine.x _
                                            + PuntoLatente.x - P1Click.x), RealToScreenY(.Origine.y _
                                            + PuntoLatente.y - P1Click.y + .Bmp.Height * .FattScalaY), _
                                            CType(.Bmp.Width * .FattScalaX * FattScreen, Single), CType(.Bmp.Height _
                                            * .FattScalaY * FattScreen, Single))
                            End With

                            ' The dashed guide and the X and Y label show the same displacement
                            ' that moves the outline.
                            BufferGraphicTemp.DrawLine(PensG, RealToScreenX(P1Click.x), RealToScreenY(P1Click.y), _
                                                                               RealToScreenX(PuntoLatente.x), RealToScreenY(PuntoLatente.y))
                            If InfoCursore = 1 Or InfoCursore = 4 Or _
                                InfoCursore = 5 Or InfoCursore = 6 Then
                                xx = PuntoLatente.x - P1Click.x
                                yy = PuntoLatente.y - P1Click.y
                                Azimut(xx, yy, ApA)
                                AzimutToDirez(ApA)
                                BufferGraphicTemp.TranslateTransform(RealToScreenX(P1Click.x + xx / 2), RealToScreenY(P1Click.y + yy / 2))
                                If ApA >= PI / 2 And ApA <= (PI / 2 + PI) Then
                                    BufferGraphicTemp.RotateTransform(CType((ApA - PI) * 180 / PI, Single))
                                Else
                                    BufferGraphicTemp.RotateTransform(CType(ApA * 180 / PI, Single))
                                End If
                                BufferGraphicTemp.DrawString(MsgLoader.GetMsg(1876) & " " & MyOutFormat(xx, dec_mis, 0) & "; " & _
                                        MsgLoader.GetMsg(1877) & " " & MyOutFormat(yy, dec_mis, 0), Dimensioni, Brushes.Gray, 0, 0)
                                BufferGraphicTemp.ResetTransform()
                            End If
                        End If

                        'QpRuota immagine raster__________________________________________________
                    Case MsgLoader.GetMsg(893)
                        ' The raster rotation preview turns the image outline about P1Click by the
                        ' cursor bearing.
                        If VarCmdS = 3 Then
                            If TipoSnap = 0 Then
                                ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, _
                                        PuntoLatente.x, PuntoLatente.y, PuntoLatente.z, 0)
                            End If
                            Brush.Color = Color.FromArgb(64, 160, 160, 160)
                            PensG.DashStyle = Drawing2D.DashStyle.Solid

                            xx = PuntoLatente.x - P1Click.x
                            yy = PuntoLatente.y - P1Click.y
                            Azimut(xx, yy, ApA)

                            With CADEntRaster.EntRasterByIndex(LocalVarInteger(0))
                                ReDim mPolygon(3)
                                ' The first corner is the image's Origine. Its offset from P1Click
                                ' gives both its distance r and its own bearing ApL.
                                xx = .Origine.x - P1Click.x
                                yy = .Origine.y - P1Click.y
                                Azimut(xx, yy, ApL)

                                ' Each corner of the image is rotated about P1 by the cursor
                                ' bearing ApA. It keeps its distance r from P1 and adds ApA to its
                                ' own bearing ApL. Example: a corner 10 units due north of P1,
                                ' with the cursor due east, lands 10 units east of P1.
                                r = Sqrt(xx * xx + yy * yy)
                                ' Sin and Cos of ApA + ApL place the corner at distance r from
                                ' P1Click, turned by the cursor bearing.
                                mPolygon(0).X = RealToScreenX(P1Click.x + r * Sin(ApA + ApL))
                                mPolygon(0).Y = RealToScreenY(P1Click.y + r * Cos(ApA + ApL))
                                xx = .Origine.x - P1Click.x
                                ' Origine is the lower-left corner in drawing units, and the image
                                ' spans Bmp pixels times FattScalaX and FattScalaY. The corners go
                                ' origin, top-left, top-right, bottom-right, which gives a closed
                                ' outline for FillPolygon.
                                yy = .Origine.y + .Bmp.Height * .FattScalaY - P1Click.y
                                Azimut(xx, yy, ApL)
                                r = Sqrt(xx * xx + yy * yy)
                                mPolygon(1).X = RealToScreenX(P1Click.x + r * Sin(ApA + ApL))
                                mPolygon(1).Y = RealToScreenY(P1Click.y + r * Cos(ApA + ApL))
                                xx = .Origine.x + .Bmp.Width * .FattScalaX - P1Click.x
                                yy = .Origine.y + .Bmp.Height * .FattScalaY - P1Click.y
                                Azimut(xx, yy, ApL)
                                r = Sqrt(xx * xx + yy * yy)
                                mPolygon(2).X = RealToScreenX(P1Click.x + r * Sin(ApA + ApL))
                                mPolygon(2).Y = RealToScreenY(P1Click.y + r * Cos(ApA + ApL))
                                xx = .Origine.x + .Bmp.Width * .FattScalaX - P1Click.x
                                yy = .Origine.y - P1Click.y
                                Azimut(xx, yy, ApL)
                                r = Sqrt(xx * xx + yy * yy)
                                mPolygon(3).X = RealToScreenX(P1Click.x + r * Sin(ApA + ApL))
                                mPolygon(3).Y = RealToScreenY(P1Click.y + r * Cos(ApA + ApL))
                                'Disegna l'immagine
                                BufferGraphicTemp.FillPolygon(Brush, mPolygon)
                                ' The outline is drawn over the translucent fill in solid gray.
                                BufferGraphicTemp.DrawPolygon(PensG, mPolygon)
                            End With

                            ' xx and yy were overwritten by the corner loop, so the cursor offset
                            ' is computed again for the guide line and the angle arc.
                            xx = PuntoLatente.x - P1Click.x
                            yy = PuntoLatente.y - P1Click.y
                            Azimut(xx, yy, ApA)
                            ' The angle shown is the raw bearing, drawn with the same arc
                            ' construction as the rectangle and line previews.
                            ApL = ApA
                            BufferGraphicTemp.DrawLine(PensG, RealToScreenX(P1Click.x), RealToScreenY(P1Click.y), _
                                                                       RealToScreenX(PuntoLatente.x), RealToScreenY(PuntoLatente.y))
                            'Posizionamento del simbolo angolo
                            If InfoCursore = 1 Or InfoCursore = 4 Or _
                                InfoCursore = 5 Or InfoCursore = 6 Then
                                '*******************
                                CoordC = Sqrt(xx * xx + yy * yy) 'Raggio

                                'Testa di sopra
                                If RealToScreenY(P1Click.y + CoordC) < 0 _
                                            Then CoordC = ScreenToRealY(0) - P1Click.y
                                'Stabilisce la Y massima del cerchio raggio
                                If (P1Click.y - ScreenToRealY(FinY)) < CoordC Then _
                                            CoordC = P1Click.y - ScreenToRealY(FinY)
                                CoordR = CoordC * FattScreen * 2
                                If CoordC > teta Then 'RCir_Centro
                                    BufferGraphicTemp.DrawLine(PensG, RealToScreenX(P1Click.x), RealToScreenY(P1Click.y), RealToScreenX(P1Click.x), RealToScreenY(P1Click.y + CoordC))
                                    BufferGraphicTemp.DrawArc(PensG, RealToScreenX(P1Click.x - CoordC) _
                                        , RealToScreenY(P1Click.y + CoordC), CType(CoordR, Single), CType(CoordR, Single), 270, _
                                                                CType(ApL * 180 / PI, Single))
                                    BufferGraphicTemp.TranslateTransform(RealToScreenX(P1Click.x + CoordC * Sin(ApL / 2)) _
                                            , RealToScreenY(P1Click.y + CoordC * Cos(ApL / 2)))
                                    ' The angle text is placed at the arc's mid-angle point,
                                    ' unrotated and without the FinY-18 pin.
                                    BufferGraphicTemp.DrawString(MsgLoader.GetMsg(1890) & MyOutFormat(RadToUAng(ApL), dec_ang, 0), _
                                                             Dimensioni, Brushes.Gray, 0, 0)
                                    BufferGraphicTemp.ResetTransform()
                                End If
                            End If
                        End If

                        'QpScopri._________________________________________________________
                    Case MsgLoader.GetMsg(900)
                        If VarCmdS = 3 Then
                            Brush.Color = Color.FromArgb(64, 160, 160, 160)
                            PensG.DashStyle = Drawing2D.DashStyle.Solid
                            ' At step 3 the rectangle spans P1Click and PuntoLatente, both
                            ' converted to screen coordinates, so a snapped corner is used.
                            BufferGraphicTemp.FillRectangle(Brush, Min(RealToScreenX(P1Click.x), RealToScreenX(PuntoLatente.x)), _
                                   Min(RealToScreenY(P1Click.y), RealToScreenY(PuntoLatente.y)), _
                                   Abs(RealToScreenX(PuntoLatente.x) - RealToScreenX(P1Click.x)), _
                                   Abs(RealToScreenY(PuntoLatente.y) - RealToScreenY(P1Click.y)))
                            BufferGraphicTemp.DrawRectangle(PensG, Min(RealToScreenX(P1Click.x), RealToScreenX(PuntoLatente.x)), _
                                   Min(RealToScreenY(P1Click.y), RealToScreenY(PuntoLatente.y)), _
                                   Abs(RealToScreenX(PuntoLatente.x) - RealToScreenX(P1Click.x)), _
                                   Abs(RealToScreenY(PuntoLatente.y) - RealToScreenY(P1Click.y)))
                        End If
                    ' At step 3 the dashed rubber band and its length label are shown. There is no
                    ' direction check in this case.
                    Case MsgLoader.GetMsg(2369) 'qdtq pto med
                        If VarCmdS = 3 Then 'Verso 2
                            PensG.DashStyle = Drawing2D.DashStyle.Dash
                            BufferGraphicTemp.DrawLine(PensG, RealToScreenX(P1Click.x), RealToScreenY(P1Click.y), _
                                                            RealToScreenX(PuntoLatente.x), RealToScreenY(PuntoLatente.y))
                            If InfoCursore = 1 Or InfoCursore = 4 Or _
                            InfoCursore = 5 Or InfoCursore = 6 Then
                                xx = PuntoLatente.x - P1Click.x
                                yy = PuntoLatente.y - P1Click.y
                                Azimut(xx, yy, ApA)
                                ApL = ApA
                                AzimutToDirez(ApA)
                                BufferGraphicTemp.TranslateTransform(RealToScreenX(P1Click.x + xx / 2), RealToScreenY(P1Click.y + yy / 2))
                                If ApA >= PI / 2 And ApA <= (PI / 2 + PI) Then
                                    BufferGraphicTemp.RotateTransform(CType((ApA - PI) * 180 / PI, Single))
                                Else
                                    BufferGraphicTemp.RotateTransform(CType(ApA * 180 / PI, Single))
                                End If
                                BufferGraphicTemp.DrawString(MsgLoader.GetMsg(1873) & " " & MyOutFormat(Sqrt(xx * xx + yy * yy), dec_mis, 0), _
                                                        Dimensioni, Brushes.Gray, 0, 0)
                                BufferGraphicTemp.ResetTransform()
                            End If

                        End If

                        'Quota SinVertic _ QPROF asse _ distanza
                    Case MsgLoader.GetMsg(1122), "distpfmis", "distpftaf", "misconf"
                        ' At step 2 these names share the dashed rubber band with its length
                        ' label. None of them calls ControlloDirezione.
                        If VarCmdS = 2 Then
                            PensG.DashStyle = Drawing2D.DashStyle.Dash
                            BufferGraphicTemp.DrawLine(PensG, RealToScreenX(P1Click.x), RealToScreenY(P1Click.y), _
                                                            RealToScreenX(PuntoLatente.x), RealToScreenY(PuntoLatente.y))

                            If InfoCursore = 1 Or InfoCursore = 4 Or _
                                InfoCursore = 5 Or InfoCursore = 6 Then
                                xx = PuntoLatente.x - P1Click.x
                                yy = PuntoLatente.y - P1Click.y
                                Azimut(xx, yy, ApA)
                                ApL = ApA
                                AzimutToDirez(ApA)
                                BufferGraphicTemp.TranslateTransform(RealToScreenX(P1Click.x + xx / 2), RealToScreenY(P1Click.y + yy / 2))
                                If ApA >= PI / 2 And ApA <= (PI / 2 + PI) Then
                                    BufferGraphicTemp.RotateTransform(CType((ApA - PI) * 180 / PI, Single))
                                Else
                                    BufferGraphicTemp.RotateTransform(CType(ApA * 180 / PI, Single))
                                End If
                                BufferGraphicTemp.DrawString(MsgLoader.GetMsg(1873) & MyOutFormat(Sqrt(xx * xx + yy * yy), dec_mis, 0), _
                                                             Dimensioni, Brushes.Gray, 0, 0)
                                BufferGraphicTemp.ResetTransform()
                            End If
                        End If

                        'Quota altezza lin
                    Case MsgLoader.GetMsg(1123)
                        ' Step 2 draws the first line. Step 3 draws the chain P1Click, P2Click,
                        ' cursor and the angle at P2Click.
                        If VarCmdS = 2 Then
                            'Traccia l'altezza
                            PensG.DashStyle = Drawing2D.DashStyle.Dash
                            BufferGraphicTemp.DrawLine(PensG, RealToScreenX(P1Click.x), RealToScreenY(P1Click.y), _
                                                                        RealToScreenX(PuntoLatente.x), RealToScreenY(PuntoLatente.y))
                        End If

                        If VarCmdS = 3 Then 'Primo Secondo Punto
                            PensG.DashStyle = Drawing2D.DashStyle.Dash
                            BufferGraphicTemp.DrawLine(PensG, RealToScreenX(P1Click.x), RealToScreenY(P1Click.y), _
                                                                        RealToScreenX(P2Click.x), RealToScreenY(P2Click.y))
                            BufferGraphicTemp.DrawLine(PensG, RealToScreenX(P2Click.x), RealToScreenY(P2Click.y), _
                                                                                RealToScreenX(PuntoLatente.x), RealToScreenY(PuntoLatente.y))

                            If InfoCursore = 1 Or InfoCursore = 4 Or _
                                InfoCursore = 5 Or InfoCursore = 6 Then
                                ' The angle is measured at P2, from the direction P2 to P1 (ApA)
                                ' to the direction P2 to cursor. It is wrapped into 0 to 2π.
                                ' Example: bearings 30° and 10° give 340°, not -20°.
                                xx = P1Click.x - P2Click.x
                                yy = P1Click.y - P2Click.y

                                Azimut(xx, yy, ApA)
                                '*******************
                                xx = PuntoLatente.x - P2Click.x
                                yy = PuntoLatente.y - P2Click.y
                                Azimut(xx, yy, ApL)
                                ApL = ApL - ApA
                                If ApL < 0 Then ApL = 2 * PI + ApL
                                ' Ang is the bisector bearing, halfway through the sweep, where
                                ' the angle text is placed.
                                Ang = ApA + ApL / 2
                                ' Only ApA is converted by AzimutToDirez, because it becomes the
                                ' GDI+ start angle. ApL stays a sweep.
                                AzimutToDirez(ApA)

                                ' The arc radius is the distance from P2Click to the cursor,
                                ' clamped like the other angle arcs but measured about P2Click.
                                CoordC = Sqrt(xx * xx + yy * yy) 'Raggio

                                'Testa di sopra
                                If RealToScreenY(P2Click.y + CoordC) < 0 _
                                            Then CoordC = ScreenToRealY(0) - P2Click.y
                                'Stabilisce la Y massima del cerchio raggio
                                If (P2Click.y - ScreenToRealY(FinY)) < CoordC Then _
                                            CoordC = P2Click.y - ScreenToRealY(FinY)
                                CoordR = CoordC * FattScreen * 2
                                If CoordC > teta Then 'RCir_Centro
                                    ' The arc starts at ApA after conversion and sweeps by ApL, so
                                    ' it spans the angle between the two lines.
                                    BufferGraphicTemp.DrawArc(PensG, RealToScreenX(P2Click.x - CoordC) _
                                    , RealToScreenY(P2Click.y + CoordC), CType(CoordR, Single), CType(CoordR, Single), CType(ApA * 180 / PI, Single), CType(ApL * 180 / PI, Single))

                                    'Testo Angolo
                                    If RealToScreenY(P2Click.y + CoordC * Cos(Ang)) > _
                                     FinY - 18 Then
                                        BufferGraphicTemp.DrawString(MsgLoader.GetMsg(1890) & " " & MyOutFormat(RadToUAng(ApL), dec_ang, 0), _
                                        Dimensioni, Brushes.Gray, RealToScreenX(P2Click.x + CoordC * Sin(Ang)), FinY - 18)
                                    Else
                                        BufferGraphicTemp.DrawString(MsgLoader.GetMsg(1890) & " " & MyOutFormat(RadToUAng(ApL), dec_ang, 0), Dimensioni _
                                        , Brushes.Gray, RealToScreenX(P2Click.x + CoordC * Sin(Ang)), RealToScreenY(P2Click.y + CoordC * Cos(Ang)))
                                    End If
                                End If

                            End If
                        End If

                        'Quota Area
                    Case MsgLoader.GetMsg(1124)
                        If VarCmdS = 2 Then 'Linea di area
                            PensG.DashStyle = Drawing2D.DashStyle.Dash
                            Brush.Color = Color.FromArgb(64, 160, 160, 160)
                            ' The area preview holds NumVC+1 points: the entered vertices plus the
                            ' cursor as the last one. The fill therefore closes through the
                            ' cursor. Example: 3 vertices give a 4-point polygon.
                            If NumVC >= 2 Then
                                ReDim mPolygon(NumVC)
                                Dim hi As Integer
                                For hi = 1 To NumVC
                                    mPolygon(hi - 1).X = RealToScreenX(VettCoord(hi).x)
                                    mPolygon(hi - 1).Y = RealToScreenY(VettCoord(hi).y)
                                Next
                                mPolygon(NumVC).X = RealToScreenX(PuntoLatente.x)
                                mPolygon(NumVC).Y = RealToScreenY(PuntoLatente.y)
                                ' FillPolygon closes the shape by itself. DrawLines leaves the
                                ' last edge, from the cursor back to the first vertex, undrawn.
                                BufferGraphicTemp.FillPolygon(Brush, mPolygon)
                                BufferGraphicTemp.DrawLines(PensG, mPolygon)
                            End If
                            If TipoSnap = 0 Then
                                ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, _
                                        PuntoLatente.x, PuntoLatente.y, PuntoLatente.z, 0)
                            End If
                            ' The rubber band from P1Click is drawn in the layer pen on top of the
                            ' outline.
                            BufferGraphicTemp.DrawLine(Pens, RealToScreenX(P1Click.x), RealToScreenY(P1Click.y), _
                                                                        RealToScreenX(PuntoLatente.x), RealToScreenY(PuntoLatente.y))
                            If InfoCursore = 1 Or InfoCursore = 4 Or _
                                InfoCursore = 5 Or InfoCursore = 6 Then
                                If NumVC >= 2 Then 'Dati necessari alle quotature
                                    ' DCoordC starts at 0 and is passed into AreaPoligono. Its
                                    ' value after the call is not read here.
                                    Dim DCoordC As Double = 0
                                    ' AreaPoligono takes the vertices plus the cursor and returns
                                    ' the area. It also returns in CoordR and CoordA the drawing
                                    ' position where the text is placed. The area is shown with
                                    ' Abs, so it is never negative whatever the winding.
                                    CoordC = AreaPoligono(NumVC, VettCoord, DCoordC, PuntoLatente.x, PuntoLatente.y, CoordR, CoordA)
                                    BufferGraphicTemp.DrawString(MsgLoader.GetMsg(342) & "= " & MyOutFormat(Abs(CoordC), dec_mis, 0), _
                                            Dimensioni, Brushes.Gray, RealToScreenX(CoordR), RealToScreenY(CoordA))
                                End If
                            End If

                        End If

                    ' At step 4 a dashed line runs from P1Click to the cursor, and
                    ' DisegnoDinamicoOffSetToponimi is given the cursor position.
                    Case MsgLoader.GetMsg(1249) 'Prospettiva _________________________________
                        If VarCmdS = 4 Then 'Verso 2
                            PensG.DashStyle = Drawing2D.DashStyle.Dash
                            If TipoSnap = 0 Then
                                ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, _
                                        PuntoLatente.x, PuntoLatente.y, PuntoLatente.z, 0)
                            End If
                            BufferGraphicTemp.DrawLine(PensG, RealToScreenX(P1Click.x), RealToScreenY(P1Click.y), RealToScreenX(PuntoLatente.x), RealToScreenY(PuntoLatente.y))

                            'Testo dell'Offset
                            DisegnoDinamicoOffSetToponimi(BufferGraphicTemp, PuntoLatente.x, PuntoLatente.y)
                        End If

                    ' All these names share the dashed rubber band from P1Click, with no direction
                    ' check.
                    Case "continspto", MsgLoader.GetMsg(1189), "nuovoallin", "misdistsq", "misinterall", "nuovalivell", "ptosucont", MsgLoader.GetMsg(1130) 'Allineamento di punto Su Circonferenza
                        ' VB evaluates And before Or. This reads as step 2 for any of these
                        ' commands, or step 3 for misdistsq, misinterall or nuovalivell only.
                        If VarCmdS = 2 Or VarCmdP = "misdistsq" And VarCmdS = 3 Or _
                            VarCmdP = "misinterall" And VarCmdS = 3 Or VarCmdP = "nuovalivell" _
                                        And VarCmdS = 3 Then
                            PensG.DashStyle = Drawing2D.DashStyle.Dash
                            BufferGraphicTemp.DrawLine(PensG, RealToScreenX(P1Click.x), RealToScreenY(P1Click.y), _
                                                           RealToScreenX(PuntoLatente.x), RealToScreenY(PuntoLatente.y))
                        End If

                    ' At step 3 all these names show the dashed rubber band. Only nuvsezpoli also
                    ' applies the direction check.
                    Case MsgLoader.GetMsg(2037), "nuvsposta", "nuvscala", "dislincostr", "nuvsezpoli"
                        '*********************************NUOVOVARCMP° 30/07/2010*************************
                        If VarCmdS = 3 Then  'Ponteggio Prospettiva Piedi
                            PensG.DashStyle = Drawing2D.DashStyle.Dash
                            If TipoSnap = 0 And VarCmdP = "nuvsezpoli" Then
                                ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, _
                                        PuntoLatente.x, PuntoLatente.y, PuntoLatente.z, 0)
                            End If
                            BufferGraphicTemp.DrawLine(PensG, RealToScreenX(P1Click.x), RealToScreenY(P1Click.y), _
                                                            RealToScreenX(PuntoLatente.x), RealToScreenY(PuntoLatente.y))
                        End If

                    ' At step 4 only the dashed line from P1Click to the cursor is drawn.
                    Case "droneruota"
                        If VarCmdS = 4 Then 'Secondo punto
                            PensG.DashStyle = Drawing2D.DashStyle.Dash
                            BufferGraphicTemp.DrawLine(PensG, RealToScreenX(P1Click.x), RealToScreenY(P1Click.y), _
                                                                RealToScreenX(PuntoLatente.x), RealToScreenY(PuntoLatente.y))
                        End If

                    ' These names show stored pairs of points. Each pair joins the point at
                    ' CoordRelX, CoordRelY to the one at CoordAssX, CoordAssY with a red 8-on,
                    ' 8-off line. It has a red number at the first end and an orange 6 px dot at
                    ' the second.
                    Case MsgLoader.GetMsg(2010), MsgLoader.GetMsg(1262), "rasterradd", "inqlib"
                        'I punti del poligono 
                        If NumVC > 0 Then
                            'Disegna le coppie di punti............................................
                            Pens.Color = Color.Red
                            Pens.DashStyle = Drawing2D.DashStyle.Custom
                            Dim VetPtt(1) As Single
                            VetPtt(0) = 8
                            VetPtt(1) = 8
                            Pens.DashPattern = VetPtt
                            Dim hi As Integer
                            ' In step 4 the last pair (still being entered) is left out. Steps 3,
                            ' 5 and 6 draw all NumVC pairs.
                            If VarCmdS = 4 Then
                                For hi = 1 To NumVC - 1
                                    ' Both ends of a pair are converted to pixels before
                                    ' DrawClipLine tests them.
                                    ax = RealToScreenX(CoordRelX(hi))
                                    ay = RealToScreenY(CoordRelY(hi))
                                    xv = RealToScreenX(CoordAssX(hi))
                                    yv = RealToScreenY(CoordAssY(hi))
                                    ' A pair is drawn, numbered and marked only when DrawClipLine
                                    ' returns True for its screen coordinates.
                                    If DrawClipLine(ax, ay, xv, yv) Then
                                        BufferGraphicTemp.DrawLine(Pens, ax, ay, xv, yv)
                                        BufferGraphicTemp.DrawString(hi.ToString.Trim, Dimensioni, Brushes.Red, ax + 5, ay + 2)
                                        BufferGraphicTemp.FillEllipse(Brushes.Orange, xv - 3, yv - 3, 6, 6)
                                    End If
                                Next
                            ElseIf VarCmdS = 3 Or VarCmdS = 5 Or VarCmdS = 6 Then
                                For hi = 1 To NumVC
                                    ax = RealToScreenX(CoordRelX(hi))
                                    ay = RealToScreenY(CoordRelY(hi))
                                    xv = RealToScreenX(CoordAssX(hi))
                                    yv = RealToScreenY(CoordAssY(hi))
                                    If DrawClipLine(ax, ay, xv, yv) Then
                                        BufferGraphicTemp.DrawLine(Pens, ax, ay, xv, yv)
                                        BufferGraphicTemp.DrawString(hi.ToString.Trim, Dimensioni, Brushes.Red, ax + 5, ay + 2)
                                        BufferGraphicTemp.FillEllipse(Brushes.Orange, xv - 3, yv - 3, 6, 6)
                                    End If
                                Next
                            End If

                            'Disegna le triangolazioni ottenute con Delaunay
                            If NZTri > 0 Then
                                ' Each triangle needs three points, so mPolygon is sized once and
                                ' refilled for every triangle.
                                ReDim mPolygon(2)
                                Pens.Color = Color.Blue
                                Pens.DashStyle = Drawing2D.DashStyle.Solid
                                ' The triangles are drawn with a 2 px pen. Pens is not reused
                                ' after this case, so the width does not leak.
                                Pens.Width = 2

                                ' NZTri triangles need 3 * NZTri entries in VettCoord, starting
                                ' from index 1.
                                For hi = 1 To NZTri
                                    ' Triangles are stored as consecutive triplets in VettCoord:
                                    ' triangle hi uses entries 3*hi-2, 3*hi-1 and 3*hi. Example:
                                    ' hi 2 uses 4, 5 and 6. Its number is written at the average
                                    ' of the three screen corners.
                                    mPolygon(0).X = RealToScreenX(VettCoord(hi * 3 - 2).x)
                                    mPolygon(0).Y = RealToScreenY(VettCoord(hi * 3 - 2).y)
                                    mPolygon(1).X = RealToScreenX(VettCoord(hi * 3 - 1).x)
                                    mPolygon(1).Y = RealToScreenY(VettCoord(hi * 3 - 1).y)
                                    mPolygon(2).X = RealToScreenX(VettCoord(hi * 3).x)
                                    mPolygon(2).Y = RealToScreenY(VettCoord(hi * 3).y)

                                    BufferGraphicTemp.DrawPolygon(Pens, mPolygon)

                                    ' Example: corners at x 0, 30 and 60 put the number at x 30.
                                    BufferGraphicTemp.DrawString("(" & hi.ToString.Trim & ")", Dimensioni, Brushes.Blue, (mPolygon(0).X + mPolygon(1).X + mPolygon(2).X) / 3, (mPolygon(0).Y + mPolygon(1).Y + mPolygon(2).Y) / 3)
                                Next
                            End If
                        End If
                        'Fine camino
                        If VarCmdS = 4 Then
                            ' Step 4 also shows a dashed rubber band from P1Click, whether or not
                            ' any pairs exist.
                            PensG.DashStyle = Drawing2D.DashStyle.Dash
                            BufferGraphicTemp.DrawLine(PensG, RealToScreenX(P1Click.x), RealToScreenY(P1Click.y), RealToScreenX(PuntoLatente.x), RealToScreenY(PuntoLatente.y))
                        End If
                    ' This uses the same pair drawing, but step 3 leaves out the last pair and
                    ' step 2 shows all of them. A target image is also drawn 8 px up and left of
                    ' the first end of each pair.
                    Case "nuvgeoref"
                        'I punti del poligono 
                        If NumVC > 0 Then
                            'Disegna le coppie di punti............................................
                            Pens.Color = Color.Red
                            Pens.DashStyle = Drawing2D.DashStyle.Custom
                            Dim VetPtt(1) As Single
                            VetPtt(0) = 8
                            VetPtt(1) = 8
                            Pens.DashPattern = VetPtt
                            Dim hi As Integer
                            If VarCmdS = 3 Then
                                For hi = 1 To NumVC - 1
                                    ax = RealToScreenX(CoordRelX(hi))
                                    ay = RealToScreenY(CoordRelY(hi))
                                    xv = RealToScreenX(CoordAssX(hi))
                                    yv = RealToScreenY(CoordAssY(hi))
                                    If DrawClipLine(ax, ay, xv, yv) Then
                                        BufferGraphicTemp.DrawLine(Pens, ax, ay, xv, yv)
                                        BufferGraphicTemp.DrawString(hi.ToString.Trim, Dimensioni, Brushes.Red, ax + 5, ay + 2)
                                        BufferGraphicTemp.FillEllipse(Brushes.Orange, xv - 3, yv - 3, 6, 6)
                                    End If
                                    ' The target image is drawn for every pair, even when
                                    ' DrawClipLine rejects the line.
                                    Using tgt As System.Drawing.Image = My.Resources.targhet
                                        ' The Using block disposes each image taken from
                                        ' My.Resources right after drawing it.
                                        BufferGraphicTemp.DrawImage(tgt, ax - 8, ay - 8)
                                    End Using
                                Next
                            ElseIf VarCmdS = 2 Then
                                For hi = 1 To NumVC
                                    ax = RealToScreenX(CoordRelX(hi))
                                    ay = RealToScreenY(CoordRelY(hi))
                                    xv = RealToScreenX(CoordAssX(hi))
                                    yv = RealToScreenY(CoordAssY(hi))
                                    If DrawClipLine(ax, ay, xv, yv) Then
                                        BufferGraphicTemp.DrawLine(Pens, ax, ay, xv, yv)
                                        BufferGraphicTemp.DrawString(hi.ToString.Trim, Dimensioni, Brushes.Red, ax + 5, ay + 2)
                                        BufferGraphicTemp.FillEllipse(Brushes.Orange, xv - 3, yv - 3, 6, 6)
                                    End If
                                    Using tgt As System.Drawing.Image = My.Resources.targhet
                                        BufferGraphicTemp.DrawImage(tgt, ax - 8, ay - 8)
                                    End Using
                                Next
                            End If
                        End If
                        'Fine camino
                        If VarCmdS = 3 Then
                            PensG.DashStyle = Drawing2D.DashStyle.Dash
                            BufferGraphicTemp.DrawLine(PensG, RealToScreenX(P1Click.x), RealToScreenY(P1Click.y), RealToScreenX(PuntoLatente.x), RealToScreenY(PuntoLatente.y))
                        End If
                    ' The entered vertices are drawn dashed, and at step 3 so is the rubber band
                    ' from P1Click.
                    Case MsgLoader.GetMsg(2013) 'Camino vincolistico
                        PensG.DashStyle = Drawing2D.DashStyle.Dash 'Disegna gli 1_vertici inseriti___________________________________________
                        If NumVC >= 2 Then
                            ReDim mPolygon(NumVC - 1)
                            Dim hi As Integer
                            For hi = 1 To NumVC
                                mPolygon(hi - 1).X = RealToScreenX(VettCoord(hi).x)
                                mPolygon(hi - 1).Y = RealToScreenY(VettCoord(hi).y)
                            Next
                            BufferGraphicTemp.DrawLines(PensG, mPolygon)
                        End If

                        If VarCmdS = 3 Then
                            BufferGraphicTemp.DrawLine(PensG, RealToScreenX(P1Click.x), RealToScreenY(P1Click.y), _
                                                                        RealToScreenX(PuntoLatente.x), RealToScreenY(PuntoLatente.y))
                        End If
                    ' At step 5 this shows the layer-pen rubber band, its length label and the
                    ' bearing arc, as in the GetMsg(24) case at step 2.
                    Case "dissez" 'Distanza e Sezione
                        If VarCmdS = 5 Then
                            If TipoSnap = 0 Then
                                ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, _
                                        PuntoLatente.x, PuntoLatente.y, PuntoLatente.z, 0)
                            End If
                            BufferGraphicTemp.DrawLine(Pens, RealToScreenX(P1Click.x), RealToScreenY(P1Click.y), _
                                                                        RealToScreenX(PuntoLatente.x), RealToScreenY(PuntoLatente.y))
                            If InfoCursore = 1 Or InfoCursore = 4 Or _
                                InfoCursore = 5 Or InfoCursore = 6 Then
                                xx = PuntoLatente.x - P1Click.x
                                yy = PuntoLatente.y - P1Click.y
                                Azimut(xx, yy, ApA)
                                ApL = ApA
                                AzimutToDirez(ApA)
                                BufferGraphicTemp.TranslateTransform(RealToScreenX(P1Click.x + xx / 2), RealToScreenY(P1Click.y + yy / 2))
                                If ApA >= PI / 2 And ApA <= (PI / 2 + PI) Then
                                    BufferGraphicTemp.RotateTransform(CType((ApA - PI) * 180 / PI, Single))
                                Else
                                    BufferGraphicTemp.RotateTransform(CType(ApA * 180 / PI, Single))
                                End If
                                BufferGraphicTemp.DrawString(MsgLoader.GetMsg(1873) & " " & MyOutFormat(Sqrt(xx * xx + yy * yy), dec_mis, 0), _
                                    Dimensioni, Brushes.Gray, 0, 3)
                                BufferGraphicTemp.ResetTransform()
                                '_______________________allora traccia
                                PensG.DashStyle = Drawing2D.DashStyle.Dash
                                CoordC = Sqrt(xx * xx + yy * yy) 'Raggio

                                'Testa di sopra
                                If RealToScreenY(P1Click.y + CoordC) < 0 _
                                            Then CoordC = ScreenToRealY(0) - P1Click.y
                                'Stabilisce la Y massima del cerchio raggio
                                If (P1Click.y - ScreenToRealY(FinY)) < CoordC Then _
                                            CoordC = P1Click.y - ScreenToRealY(FinY)
                                CoordR = CoordC * FattScreen * 2
                                If CoordC > teta Then 'RCir_Centro
                                    BufferGraphicTemp.DrawLine(PensG, RealToScreenX(P1Click.x), RealToScreenY(P1Click.y), RealToScreenX(P1Click.x), RealToScreenY(P1Click.y + CoordC))
                                    BufferGraphicTemp.DrawArc(PensG, RealToScreenX(P1Click.x - CoordC) _
                                        , RealToScreenY(P1Click.y + CoordC), CType(CoordR, Single), CType(CoordR, Single), 270, _
                                                            CType(ApL * 180 / PI, Single))
                                    If RealToScreenY(P1Click.y + CoordC * Cos(ApL / 2)) > _
                                         FinY - 18 Then
                                        BufferGraphicTemp.DrawString(MsgLoader.GetMsg(1890) & " " & MyOutFormat(RadToUAng(ApL), dec_ang, 0), _
                                                Dimensioni, Brushes.Gray, RealToScreenX(P1Click.x + CoordC * Sin(ApL / 2)), FinY - 18)
                                    Else
                                        BufferGraphicTemp.DrawString(MsgLoader.GetMsg(1890) & " " & MyOutFormat(RadToUAng(ApL), dec_ang, 0), _
                                                Dimensioni, Brushes.Gray, RealToScreenX(P1Click.x + CoordC * Sin(ApL / 2)), RealToScreenY(P1Click.y + CoordC * Cos(ApL / 2)))
                                    End If
                                End If
                            End If
                        End If
                    ' The entered vertices are drawn in the layer pen. Step 5 then adds the same
                    ' rubber band, length label and bearing arc as the previous case.
                    Case "dissezmul", "disprof"
                        If NumVC >= 2 Then
                            ReDim mPolygon(NumVC - 1)
                            Dim hi As Integer
                            For hi = 1 To NumVC
                                mPolygon(hi - 1).X = RealToScreenX(VettCoord(hi).x)
                                mPolygon(hi - 1).Y = RealToScreenY(VettCoord(hi).y)
                            Next
                            BufferGraphicTemp.DrawLines(Pens, mPolygon)
                        End If
                        If VarCmdS = 5 Then
                            If TipoSnap = 0 Then
                                ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, _
                                        PuntoLatente.x, PuntoLatente.y, PuntoLatente.z, 0)
                            End If
                            BufferGraphicTemp.DrawLine(Pens, RealToScreenX(P1Click.x), RealToScreenY(P1Click.y), _
                                                                        RealToScreenX(PuntoLatente.x), RealToScreenY(PuntoLatente.y))
                            If InfoCursore = 1 Or InfoCursore = 4 Or _
                                InfoCursore = 5 Or InfoCursore = 6 Then
                                xx = PuntoLatente.x - P1Click.x
                                yy = PuntoLatente.y - P1Click.y
                                Azimut(xx, yy, ApA)
                                ApL = ApA
                                AzimutToDirez(ApA)
                                BufferGraphicTemp.TranslateTransform(RealToScreenX(P1Click.x + xx / 2), RealToScreenY(P1Click.y + yy / 2))
                                If ApA >= PI / 2 And ApA <= (PI / 2 + PI) Then
                                    BufferGraphicTemp.RotateTransform(CType((ApA - PI) * 180 / PI, Single))
                                Else
                                    BufferGraphicTemp.RotateTransform(CType(ApA * 180 / PI, Single))
                                End If
                                BufferGraphicTemp.DrawString(MsgLoader.GetMsg(1873) & " " & MyOutFormat(Sqrt(xx * xx + yy * yy), dec_mis, 0), _
                                    Dimensioni, Brushes.Gray, 0, 0)
                                BufferGraphicTemp.ResetTransform()
                                '_______________________allora traccia
                                PensG.DashStyle = Drawing2D.DashStyle.Dash
                                CoordC = Sqrt(xx * xx + yy * yy) 'Raggio

                                'Testa di sopra
                                If RealToScreenY(P1Click.y + CoordC) < 0 _
                                            Then CoordC = ScreenToRealY(0) - P1Click.y
                                'Stabilisce la Y massima del cerchio raggio
                                If (P1Click.y - ScreenToRealY(FinY)) < CoordC Then _
                                            CoordC = P1Click.y - ScreenToRealY(FinY)
                                CoordR = CoordC * FattScreen * 2
                                If CoordC > teta Then 'RCir_Centro
                                    BufferGraphicTemp.DrawLine(PensG, RealToScreenX(P1Click.x), RealToScreenY(P1Click.y), RealToScreenX(P1Click.x), RealToScreenY(P1Click.y + CoordC))
                                    BufferGraphicTemp.DrawArc(PensG, RealToScreenX(P1Click.x - CoordC) _
                                        , RealToScreenY(P1Click.y + CoordC), CType(CoordR, Single), CType(CoordR, Single), 270, _
                                                            CType(ApL * 180 / PI, Single))
                                    If RealToScreenY(P1Click.y + CoordC * Cos(ApL / 2)) > _
                                         FinY - 18 Then
                                        BufferGraphicTemp.DrawString(MsgLoader.GetMsg(1890) & " " & MyOutFormat(RadToUAng(ApL), dec_ang, 0), _
                                                Dimensioni, Brushes.Gray, RealToScreenX(P1Click.x + CoordC * Sin(ApL / 2)), FinY - 18)
                                    Else
                                        BufferGraphicTemp.DrawString(MsgLoader.GetMsg(1890) & " " & MyOutFormat(RadToUAng(ApL), dec_ang, 0), _
                                                Dimensioni, Brushes.Gray, RealToScreenX(P1Click.x + CoordC * Sin(ApL / 2)), RealToScreenY(P1Click.y + CoordC * Cos(ApL / 2)))
                                    End If
                                End If
                            End If
                        End If

                        'Puntamento impiatit_O_Z_X _______________________________________
                    Case MsgLoader.GetMsg(1306), MsgLoader.GetMsg(1307), _
                        MsgLoader.GetMsg(1308), MsgLoader.GetMsg(1309), _
                        MsgLoader.GetMsg(1310), MsgLoader.GetMsg(1345), _
                        MsgLoader.GetMsg(1346), MsgLoader.GetMsg(1347), _
                        MsgLoader.GetMsg(1348), MsgLoader.GetMsg(1349)
                        ' From step 2 on, every entered point is marked, VettCoord(1) to
                        ' VettCoord(NumVC).
                        If VarCmdS > 1 Then
                            Dim h As Integer
                            For h = 1 To NumVC
                                ' Every entered point gets a 10 px blue dot centred on it. At step
                                ' 10, P1 also gets a larger coral dot.
                                BufferGraphicTemp.FillEllipse(Brushes.Blue, RealToScreenX(VettCoord(h).x) - 5, RealToScreenY(VettCoord(h).y) - 5, 10, 10)
                            Next
                        End If
                        If VarCmdS = 10 Then
                            BufferGraphicTemp.FillEllipse(Brushes.Coral, RealToScreenX(P1Click.x) - 6, _
                            RealToScreenY(P1Click.y) - 6, 12, 12)
                        End If

                        'QpSeleziona Rettang.
                    Case MsgLoader.GetMsg(1103)
                        If VarCmdS = 1 Then
                            ' At step 1 the plain pickbox is shown, without the +1 shift.
                            BufferGraphicTemp.DrawRectangle(System.Drawing.Pens.Gray, e.X - dim_sa _
                                            , e.Y - dim_sa, dim_sa * 2, dim_sa * 2)
                        End If

                End Select

            Catch ex1 As OverflowException
                ' An OverflowException is ignored quietly with no message. The code after the Try
                ' still copies the buffer and disposes the pens.
            Catch ex As Exception
                ' Any other error is reported. The code after the Try still copies the buffer and
                ' disposes the pens.
                MessageBox.Show(MsgLoader.GetMsg(1894) & vbCrLf & ex.Message, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

            ' GP is released after the Try, whether or not a preview threw.
            GP = Nothing
            'disegna il rettangolo di zoom in modo dinamico
            'Li aggiorna ogni volta
            If Not (BufferBitmapTemp Is Nothing) Then
                ' The buffer holds the base drawing plus this frame's previews, so copying it
                ' replaces the previous frame on screen.
                Using gScr As System.Drawing.Graphics = PicCADPianta.CreateGraphics()
                    ' The copy is made even if the Try reported an error, so whatever was drawn
                    ' before the error still appears.
                    gScr.DrawImage(BufferBitmapTemp, 0, 0)
                End Using
            End If

            'Stampa la finestra di zoom"
            If FinestraZoom Then FinestraDiZoom(e.X, e.Y)

            ' Only the pens, brush and font created in this handler are disposed. The stock
            ' System.Drawing.Pens and Brushes are shared and must not be.
            Pens.Dispose()
            PensG.Dispose()
            il_Pens.Dispose()

            Dimensioni.Dispose()
            Brush.Dispose()
            ' The picture box takes focus on every move, so keyboard and wheel input go to it
            ' while the mouse is over the drawing.
            PicCADPianta.Focus()
        End If

    End Sub

End Class

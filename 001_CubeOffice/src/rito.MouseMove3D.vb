' Handles pointer movement over the 3D CAD view. During an orbit it turns camera angles, and
' during a pan it shifts the view bounds; both redraw and stop there. Otherwise it finds the 3D
' point under the pointer and looks, in order, for a topographic point, an entity or a contour to
' highlight and snap to. It then draws overlays into BufferGraphicTemp and copies BufferBitmapTemp
' onto the control: an instruction tooltip, the selection window, an axis cross and a rubber-band
' preview chosen by VarCmdP, VarCmdS and TipoGrips. Click handlers set the shared fields it reads,
' such as PZoom, P1Click, P2Click, VettCoord, NumVC and MemIdSel; this code only reads them.
Option Strict Off
Option Explicit On

Imports System.Windows.Forms
Imports System.Resources
Imports CubeDoc
Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm


    ''' <summary>
    ''' Runs on every MouseMove of PicCAD3D. It can leave early at several points: when the view is
    ''' not 3D, on an orbit edge wrap, after an orbit or pan step, when RefreshScreen returns False,
    ''' after drawing a selection window, or on an OverflowException while drawing previews. Pc is
    ''' computed before snapping and may then be replaced by a snapped position. The previews below
    ''' use that final Pc, while the coordinate text uses the position computed before snapping.
    ''' </summary>
    Private Sub PicCAD3D_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PicCAD3D.MouseMove
        ' A single variable receives the index found by each of the three searches: topographic
        ' point, entity and contour. A value above 0 means a hit. Each later search overwrites it,
        ' so after the entity search it no longer refers to a point.
        Dim PuntoTrovato As Integer
        Dim IndexPeso As Integer
        Dim Pc As CubeDoc.Types.co3d 'punto selezionato
        ' A local Short that starts at 0 on every call. It stays 0 unless a snap sets it. Every
        ' rubber band below calls ControlloDirezione only while it is still 0.
        Dim SimboloSnapTrovato As Short
        ' These three are reused. First they hold the plane coefficients of a type 9 entity. Later
        ' az and bd hold on-screen segment deltas and be the label angle.
        Dim az, bd, be As Double

        ' The handler only works when the 3D window is the active CAD view. In any other view mode
        ' it does nothing, so no GDI objects are created yet.
        If var_global.ThpFinCAD <> CAD_3D Then
            Exit Sub
        End If

        Dim MyDoc As CubeDocument = var_global.getActiveDocument()
        Dim MyLayers As CubeLayers = MyDoc.GetLayers()
        Dim MyPuntiTopo As CubePuntiTopo = MyDoc.GetPuntiTopo()
        Dim MyContorni As CubeContorni = MyDoc.GetContorni()
        Dim MyEntDisPianta As CubeEntDisPianta = MyDoc.GetEntDisPianta()

        ' The cursor is only changed while neither orbit nor pan is running, so the cursor set for
        ' those modes stays in place during the drag.
        If Orbita3D = False And PanDin = False Then
            ' When IconaAssi is on, a zone 100 pixels wide at the right edge and 100 pixels high
            ' at the top shows the orbit cursor. Both cursors are Static locals, so they persist
            ' across calls for this form instance and are built only once.
            If IconaAssi = True And e.X > FinX3D - 100 And e.Y < 100 Then
                'Icona per l'orbita
                Static CurOrbita As Cursor
                If CurOrbita Is Nothing Then CurOrbita = New Cursor(New System.IO.MemoryStream(My.Resources.Resources.orbita))
                PicCAD3D.Cursor = CurOrbita
            Else
                ' The cursor is built once from the resource bytes and reused on later moves.
                Static CurSelNorm As Cursor
                If CurSelNorm Is Nothing Then CurSelNorm = New Cursor(New System.IO.MemoryStream(My.Resources.Resources.sel_norm))
                PicCAD3D.Cursor = CurSelNorm
            End If
        End If



        'verifico lo stazionamento del PP
        If MouseStop Then
            ' MouseStop is cleared once the pointer is more than 20 pixels away from the screen
            ' position of WZCenterX/WZCenterY on either axis, followed by a full redraw without
            ' the first two options. Example: with the center at (400, 300) and the pointer at
            ' (415, 322), dx is 15 but dy is 22, so the flag is cleared.
            If Math.Abs(RealToScreenX3D(WZCenterX) - e.X) > 20 Or Math.Abs(RealToScreenY3D(WZCenterY) - e.Y) > 20 Then
                MouseStop = False
                DisegnaGrafica3D(BufferGraphic3D, False, False)
            End If
        End If

        'azzero
        ShiftPress = False
        ' The Shift and Ctrl flags and ContIntelliList are cleared on every move, whatever mode
        ' follows, so any state they carried from an earlier event is gone before the orbit, pan
        ' or drawing code runs.
        CtrlPress = False
        ContIntelliList = 0

        ' Orbit mode: the pointer offset from PZoom is turned into camera angles, measured from
        ' AngOrizMem and AngVertMem. Those references are not changed here, so each move computes
        ' the angle from the drag start instead of adding small steps.
        If Orbita3D Then
            'Movimento della telecamera nello spazio
            'sposto il puntatore al lato oppisto se esce dall'area grafica
            If e.X >= FinX3D Then
                ' When the pointer reaches an edge it is moved to the opposite edge, and PZoom is
                ' shifted by the view size so the offset stays continuous. Example: FinX3D 800,
                ' PZoom.x 300, pointer at 800. PZoom.x becomes -500 and the pointer goes to x = 1.
                ' The next offset PZoom.x - e.X is -501, against -500 before, so the angle does
                ' not jump. The event exits without redrawing.
                PZoom.x = PZoom.x - FinX3D
                Cursor.Position = PicCAD3D.PointToScreen(New Point(1, e.Y))
                Exit Sub
            ElseIf e.X <= 0 Then
                PZoom.x = FinX3D + PZoom.x
                Cursor.Position = PicCAD3D.PointToScreen(New Point(FinX3D - 1, e.Y))
                Exit Sub
            ElseIf e.Y >= FinY3D Then
                PZoom.y = PZoom.y - FinY3D
                Cursor.Position = PicCAD3D.PointToScreen(New Point(e.X, 1))
                Exit Sub
            ElseIf e.Y <= 0 Then
                PZoom.y = FinY3D + PZoom.y
                Cursor.Position = PicCAD3D.PointToScreen(New Point(e.X, FinY3D - 1))

                Exit Sub
            End If
            'le coordinate del mouse sono il centro dell'orbita
            AngOriz = AngOrizMem - CShort((PZoom.x - e.X) * 0.8)
            ' Each pixel of drag changes the angle by 0.8 units, and CShort rounds the result to a
            ' whole number. Example: AngOrizMem 100, PZoom.x 500, e.X 450 gives 100 - CShort(40) =
            ' 60. AngVertMem 50, PZoom.y 300, e.Y 400 gives 50 - CShort(-80) = 130.
            AngVert = AngVertMem - CShort((PZoom.y - e.Y) * 0.8)
            'verifica valori limite
            If AngVert <= 0 Then
                AngVert = 0
            End If
            ' The angles are in units where 200 is half a turn (see the conversion with Math.PI /
            ' 200 below). The vertical angle is held between 0 and half a turn.
            If AngVert >= 200 Then
                AngVert = 200
            End If

            ' The horizontal angle is limited to one full turn either way, -400 to 400. Dragging
            ' past these limits has no further effect until the pointer comes back.
            If AngOriz <= -400 Then
                AngOriz = -400
            End If
            If AngOriz >= 400 Then
                AngOriz = 400
            End If
            ' The orbit step redraws the whole view from the new angles and returns. No hit
            ' testing or overlay drawing happens while orbiting.
            DisegnaGrafica3D(BufferGraphic3D, True, False)
            Exit Sub
        End If

        If PanDin Then
            ' Pan mode: the pixel offset from PZoom is divided by FattScreen3D and applied to
            ' bounds captured in the _din fields, which are not changed here. Example:
            ' FattScreen3D 2 and a drag of 100 pixels to the right give MinX3D = minX_din - 50.
            ' The view window moves left, so the drawing follows the pointer.
            MinX3D = minX_din - ((e.X - PZoom.x) / FattScreen3D)
            MaxX3D = maxX_din - ((e.X - PZoom.x) / FattScreen3D)
            ' Y uses the opposite sign because screen Y grows downward. Dragging down by 100
            ' pixels with FattScreen3D 2 raises both Y bounds by 50.
            MinY3D = minY_din + ((e.Y - PZoom.y) / FattScreen3D)
            MaxY3D = maxY_din + ((e.Y - PZoom.y) / FattScreen3D)
            DisegnaGrafica3D(BufferGraphic3D, True, False)
            Exit Sub
        End If

        ' These GDI objects are created on each move that reaches this point. Every later exit
        ' path releases them: the RefreshScreen failure, the selection window, the
        ' OverflowException handler and the normal end. Any new exit added below must do the same.
        Dim myfont As New Font("Arial", DimFontTB, FontStyle.Regular)
        Dim myPen As New Pen(Color.Gray)
        Dim myPenSel As New Pen(Color.Gray)
        Dim myPenGrips As New Pen(Color.Gray)
        Dim coordinate As String
        Dim quota As String
        ' The initial colour is never drawn with: each branch that fills with myBrushSel sets its
        ' colour first.
        Dim myBrushSel As New SolidBrush(Color.FromArgb(255, 250, 0, 0)) '250 in teoria...

        Dim D As Integer
        ' D is the half length of the axis cross in pixels, a DimCursore percentage of 70% of the
        ' panel width. Example: width 1000 and DimCursore 10 give 1000 * 0.7 * 10 / 100 = 70,
        ' stored as an Integer. Below it is divided by FattScreen3D to get an offset in drawing
        ' coordinates.
        D = ToolStripContainer1.ContentPanel.Width * 0.7 * DimCursore / 100


        myPen.Width = 1

        Dim seno, coseno As Double

        ' Angles convert to radians with PI / 200, so 400 units make a full turn. Example: AngOriz
        ' 100 gives PI / 2, so seno 1 and coseno about 0. Only these sines and cosines reach the
        ' projection functions, never the raw angles.
        seno = Math.Sin(AngOriz * Math.PI / 200)
        coseno = Math.Cos(AngOriz * Math.PI / 200)

        ' nuova prospettiva
        Dim vsen, vcos As Double
        vsen = Math.Sin(AngVert * Math.PI / 200)
        vcos = Math.Cos(AngVert * Math.PI / 200)

        ' When RefreshScreen returns False, the objects just created are released and the handler
        ' stops before any projection or overlay work.
        If RefreshScreen() = False Then

            myfont.Dispose()
            myBrushSel.Dispose()
            myPen.Dispose()
            myPenSel.Dispose()
            myPenGrips.Dispose()

            Exit Sub

        End If


        ' The pointer pixel is mapped to view coordinates and lifted into 3D at height Elevazione
        ' using the current view angles and DistPtoVis. Pc.x, Pc.y and Pc.z are passed as the last
        ' three arguments, and the code below reads Pc straight afterwards.
        From2Dto3D(DistPtoVis, seno, vsen, coseno, vcos, ScreenToRealX3D(e.X), ScreenToRealY3D(e.Y), Elevazione, Pc.x, Pc.y, Pc.z)

        ' All hit testing, snapping and overlay drawing depend on btnSelezione3D being checked.
        ' When it is not checked, execution goes straight to the final copy to the control, the
        ' zoom window and disposal.
        If btnSelezione3D.Checked Then
            If SistCat Then
                ' The status-bar text is built here, before snapping, so LblCoord shows the
                ' position under the pointer rather than a snapped one. The only exception is the
                ' height text, which is replaced for type 9 entities. SistCat picks between two
                ' sets of label messages, 1881–1883 and 1884–1886.
                coordinate = MsgLoader.GetMsg(1881) & " " & MyOutFormat((Pc.x), dec_coord, 0) & " ; " & MsgLoader.GetMsg(1882) & " " & _
                            MyOutFormat((Pc.y), dec_coord, 0)
                quota = " ; " & MsgLoader.GetMsg(1883) & " " & MyOutFormat((Pc.z), dec_coord, 0)
            Else
                coordinate = MsgLoader.GetMsg(1884) & " " & MyOutFormat((Pc.x), dec_coord, 0) & " ; " & MsgLoader.GetMsg(1885) & " " & _
                            MyOutFormat((Pc.y), dec_coord, 0)
                quota = " ; " & MsgLoader.GetMsg(1886) & " " & MyOutFormat((Pc.z), dec_coord, 0)
            End If

            ' For InfoCursore 3, 4, 6 or 7 the instruction text in LblIstruz is repeated in a
            ' translucent gray box near the pointer. This is skipped when the label shows message
            ' 124.
            If (InfoCursore = 3 Or InfoCursore = 4 Or InfoCursore = 6 Or InfoCursore = 7) Then
                If LblIstruz.Text <> MsgLoader.GetMsg(124) Then

                    Dim myBrush_3D As New SolidBrush(Color.FromArgb(200, 128, 128, 128))
                    Dim StringText As SizeF
                    Dim MyWidthLblIstruz As Single

                    myPen.Color = Color.LightGray
                    myPen.Width = 1

                    ' The box is sized from the measured text, plus 3 pixels of width so the
                    ' outline does not touch the text.
                    StringText = BufferGraphicTemp.MeasureString(LblIstruz.Text, myfont)
                    MyWidthLblIstruz = StringText.Width + 3

                    If TabletMode = False Then

                        ' The box goes to the right of the pointer unless it would pass the right
                        ' edge; then it is mirrored to the left. Example: FinX3D 800, e.X 700,
                        ' width 150. 700 + 10 + 150 = 860 > 800, so the box starts at 700 - 150 -
                        ' 10 = 540 and ends 10 pixels left of the pointer.
                        If e.X + 10 + MyWidthLblIstruz > FinX3D Then

                            BufferGraphicTemp.FillRectangle(myBrush_3D, e.X - MyWidthLblIstruz - 10, e.Y + 10, MyWidthLblIstruz, StringText.Height)
                            BufferGraphicTemp.DrawRectangle(myPen, e.X - MyWidthLblIstruz - 10, e.Y + 10, MyWidthLblIstruz, StringText.Height)
                            BufferGraphicTemp.DrawString(LblIstruz.Text, myfont, Brushes.White, e.X - MyWidthLblIstruz - 7, e.Y + 11)

                        Else

                            BufferGraphicTemp.FillRectangle(myBrush_3D, e.X + 10, e.Y + 10, MyWidthLblIstruz, StringText.Height)
                            BufferGraphicTemp.DrawRectangle(myPen, e.X + 10, e.Y + 10, MyWidthLblIstruz, StringText.Height)
                            BufferGraphicTemp.DrawString(LblIstruz.Text, myfont, Brushes.White, e.X + 13, e.Y + 11)

                        End If

                    Else
                        ' In tablet mode the box is fixed near the top left, at x 10 and y 26 *
                        ' FD_IntGPS, instead of following the pointer.
                        BufferGraphicTemp.FillRectangle(myBrush_3D, 10, 26 * FD_IntGPS, MyWidthLblIstruz, StringText.Height)
                        BufferGraphicTemp.DrawRectangle(myPen, 10, 26 * FD_IntGPS, MyWidthLblIstruz, StringText.Height)
                        BufferGraphicTemp.DrawString(LblIstruz.Text, myfont, Brushes.White, 13, 26 * FD_IntGPS)
                    End If

                    myBrush_3D.Dispose()

                End If
            End If

            ' While a selection window is being dragged, only the rectangle from P1Click to the
            ' pointer is drawn. The handler then copies the buffer, updates the status bar and
            ' exits, skipping hit testing, snapping, rubber bands, the zoom window and the focus
            ' call.
            If SelFin Then

                myPen.Color = Color.Gray

                ' The drag direction is taken from the screen X of P1Click. Dragging left gives a
                ' green dashed window, dragging right a blue solid one. Min and Abs give a
                ' positive size either way. Example: P1Click at (400, 300) and pointer at (250,
                ' 350) give x 250, y 300, width 150, height 50.
                If e.X < RealToScreenX3D(P1Click.x) Then
                    myBrushSel.Color = Color.FromArgb(128, 0, 128, 0)
                    myPen.DashStyle = Drawing2D.DashStyle.Dash
                    BufferGraphicTemp.FillRectangle(myBrushSel, Math.Min(RealToScreenX3D(P1Click.x), e.X), Math.Min(RealToScreenY3D(P1Click.y), e.Y), Math.Abs(e.X - RealToScreenX3D(P1Click.x)), Math.Abs(e.Y - RealToScreenY3D(P1Click.y)))
                    BufferGraphicTemp.DrawRectangle(myPen, Math.Min(RealToScreenX3D(P1Click.x), e.X), Math.Min(RealToScreenY3D(P1Click.y), e.Y), Math.Abs(e.X - RealToScreenX3D(P1Click.x)), Math.Abs(e.Y - RealToScreenY3D(P1Click.y)))
                Else
                    myBrushSel.Color = Color.FromArgb(128, 0, 0, 128)
                    myPen.DashStyle = Drawing2D.DashStyle.Solid
                    BufferGraphicTemp.FillRectangle(myBrushSel, Math.Min(RealToScreenX3D(P1Click.x), e.X), Math.Min(RealToScreenY3D(P1Click.y), e.Y), Math.Abs(e.X - RealToScreenX3D(P1Click.x)), Math.Abs(e.Y - RealToScreenY3D(P1Click.y)))
                    BufferGraphicTemp.DrawRectangle(myPen, Math.Min(RealToScreenX3D(P1Click.x), e.X), Math.Min(RealToScreenY3D(P1Click.y), e.Y), Math.Abs(e.X - RealToScreenX3D(P1Click.x)), Math.Abs(e.Y - RealToScreenY3D(P1Click.y)))
                End If

                ' This early path copies BufferBitmapTemp onto the control itself, because it
                ' returns before the shared copy at the end of the handler.
                If Not BufferBitmapTemp Is Nothing Then
                    Using GrPic As Graphics = PicCAD3D.CreateGraphics()
                        GrPic.DrawImage(BufferBitmapTemp, 0, 0)
                    End Using
                End If

                myfont.Dispose()
                myBrushSel.Dispose()
                myPen.Dispose()
                myPenSel.Dispose()
                myPenGrips.Dispose()


                'visuo le coordinate nella statusbar anche in fase di selezione finestra
                LblCoord.Text = coordinate & quota
                Exit Sub

            Else
                ' The axis cross is centred on Pc before any snapping. Each arm runs D /
                ' FattScreen3D drawing units either side of Pc along one world axis, and both ends
                ' go through the 3D projection. The arms therefore shorten or tilt on screen as
                ' the view angles change.
                myPen.Color = Color.Green
                'asse X asse per la rotazione sfera
                BufferGraphicTemp.DrawLine(myPen, RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, Pc.x - OrigineVista3D.x - (D / FattScreen3D), Pc.y - OrigineVista3D.y, Pc.z - OrigineVista3D.z)), _
                                           RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, Pc.x - OrigineVista3D.x - (D / FattScreen3D), Pc.y - OrigineVista3D.y, Pc.z - OrigineVista3D.z)), _
                                           RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, Pc.x - OrigineVista3D.x + (D / FattScreen3D), Pc.y - OrigineVista3D.y, Pc.z - OrigineVista3D.z)), _
                                           RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, Pc.x - OrigineVista3D.x + (D / FattScreen3D), Pc.y - OrigineVista3D.y, Pc.z - OrigineVista3D.z)))
                myPen.Color = Color.Red
                'asse Y asse per la rotazione sfera
                BufferGraphicTemp.DrawLine(myPen, RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, Pc.x - OrigineVista3D.x, Pc.y - OrigineVista3D.y - (D / FattScreen3D), Pc.z - OrigineVista3D.z)), _
                                           RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, Pc.x - OrigineVista3D.x, Pc.y - OrigineVista3D.y - (D / FattScreen3D), Pc.z - OrigineVista3D.z)), _
                                           RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, Pc.x - OrigineVista3D.x, Pc.y - OrigineVista3D.y + (D / FattScreen3D), Pc.z - OrigineVista3D.z)), _
                                           RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, Pc.x - OrigineVista3D.x, Pc.y - OrigineVista3D.y + (D / FattScreen3D), Pc.z - OrigineVista3D.z)))
                myPen.Color = Color.Cyan
                'asse Z asse per la rotazione sfera
                BufferGraphicTemp.DrawLine(myPen, RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, Pc.x - OrigineVista3D.x, Pc.y - OrigineVista3D.y, Pc.z - OrigineVista3D.z - (D / FattScreen3D))), _
                                           RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, Pc.x - OrigineVista3D.x, Pc.y - OrigineVista3D.y, Pc.z - OrigineVista3D.z - (D / FattScreen3D))), _
                                           RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, Pc.x - OrigineVista3D.x, Pc.y - OrigineVista3D.y, Pc.z - OrigineVista3D.z + (D / FattScreen3D))), _
                                           RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, Pc.x - OrigineVista3D.x, Pc.y - OrigineVista3D.y, Pc.z - OrigineVista3D.z + (D / FattScreen3D))))
            End If


            ' Gr3D captures the current view origin, angles, distance, scale, size and bounds. The
            ' highlight and preview helpers called on it below use that snapshot, taken after any
            ' orbit or pan of this event.
            Dim Gr3D As New Graf3D(OrigineVista3D.x, OrigineVista3D.y, OrigineVista3D.z, AngOriz, AngVert, DistPtoVis, FattScreen3D, FinX3D, FinY3D, MinX3D, MinY3D)

            ' The searches are tried in a fixed order: topographic points first, entities only
            ' when no point is hit, and contours only when neither is. A point lying over an
            ' entity therefore wins. Each search reports its hit through PuntoTrovato.
            RicercaPuntiTopo3D(e.X, e.Y, PuntoTrovato)

            If PuntoTrovato > 0 Then

                Dim Pt As CubeDoc.CubePuntoTopo = MyPuntiTopo.PointByIndex(PuntoTrovato)
                ' An unselected point is highlighted. A selected point shows its notable points
                ' only when VarCmdP is "" and TipoGrips is 0, so notable points are not offered
                ' while a command or grip edit is active.
                If Pt.Sel = False Then
                    EvidenziaPuntoTopo3D(PuntoTrovato, BufferGraphicTemp)
                ElseIf VarCmdP = "" And TipoGrips = 0 Then
                    'evidenzio i punti notevoli
                    Gr3D.EvidenziaPuntiNotevoliTopo3D(PuntoTrovato, e.X, e.Y, BufferGraphicTemp)

                End If

                'disegno cursore nel punto coordinate uguali al sim di sinapp
                If SnapOggetto And Osnap(2) Then
                    ' With object snap on and Osnap(2) enabled, Pc jumps to the stored position of
                    ' the point and the snap symbol becomes 2. Otherwise the symbol stays 0 and Pc
                    ' is computed again from the pointer.
                    Pc.x = Pt.Pos.x
                    Pc.y = Pt.Pos.y
                    Pc.z = Pt.Pos.z
                    SimboloSnapTrovato = 2
                    If SimboloSnapTrovato > 0 Then
                        If SiSimboloOsnap() = True Then
                            DisegnaSimboloSnap3D(SimboloSnapTrovato, Pc, BufferGraphicTemp)
                        End If
                    Else
                        From2Dto3D(DistPtoVis, seno, vsen, coseno, vcos, ScreenToRealX3D(e.X), ScreenToRealY3D(e.Y), Elevazione, Pc.x, Pc.y, Pc.z)
                    End If
                Else
                    SimboloSnapTrovato = 0
                    From2Dto3D(DistPtoVis, seno, vsen, coseno, vcos, ScreenToRealX3D(e.X), ScreenToRealY3D(e.Y), Elevazione, Pc.x, Pc.y, Pc.z)
                End If
            Else
                ' Entity search at the pointer. Besides the index it returns IndexPeso, which the
                ' object-snap call below needs.
                SelezioneCAD3D(e.X, e.Y, PuntoTrovato, IndexPeso, 0)
                ''In funzione dell'entità trovata evidenzio

                If PuntoTrovato > 0 Then
                    Dim Ent As CubeDoc.Types.Disegno = MyEntDisPianta.EntDisPiantaByIndex(PuntoTrovato)
                    ' For entity type 9 with ModoQuota 1, the shown height is taken from the plane
                    ' through its first three vertices, z = az * x + bd * y + be. Example: az =
                    ' 0.1, bd = 0, be = 100 at x = 50 gives 105. The x and y are those of Pc,
                    ' the pointer position in the 3D view. Only the height text changes.
                    If Ent.Tipo = 9 And ModoQuota = 1 Then
                        Piano3Pti(Ent.Vertex(1), Ent.Vertex(2), Ent.Vertex(3), az, bd, be)
                        If SistCat Then
                            quota = " ; " & MsgLoader.GetMsg(1883) & " " & MyOutFormat((Pc.x * az + Pc.y * bd + be), dec_coord, 0)
                        Else
                            quota = " ; " & MsgLoader.GetMsg(1886) & " " & MyOutFormat((Pc.x * az + Pc.y * bd + be), dec_coord, 0)
                        End If
                    End If
                    ' The same highlight rule as for points: an unselected entity is highlighted
                    ' dynamically, and a selected one shows notable points only when no command or
                    ' grip edit is active.
                    If Ent.Sel = False Then
                        EvidenziaDin3D(PuntoTrovato)
                    ElseIf VarCmdP = "" And TipoGrips = 0 Then
                        Gr3D.EvidenziaPuntoNotevoliEnt(PuntoTrovato, e.X, e.Y, BufferGraphicTemp)
                    End If
                    ' CoordByOsnap3D gets the entity index, IndexPeso, Pc and the pointer
                    ' location, and reports a snap symbol. With a symbol above 0, Pc keeps the
                    ' snapped result, and SiSimboloOsnap only decides whether the marker is drawn.
                    ' With 0, Pc is computed again from the pointer, so the raw position is used.
                    If SnapOggetto Then
                        CoordByOsnap3D(PuntoTrovato, IndexPeso, Pc, SimboloSnapTrovato, False, e.Location)
                        If SimboloSnapTrovato > 0 Then
                            If SiSimboloOsnap() = True Then
                                DisegnaSimboloSnap3D(SimboloSnapTrovato, Pc, BufferGraphicTemp)
                            End If
                        Else
                            From2Dto3D(DistPtoVis, seno, vsen, coseno, vcos, ScreenToRealX3D(e.X), ScreenToRealY3D(e.Y), Elevazione, Pc.x, Pc.y, Pc.z)

                        End If
                    Else
                        SimboloSnapTrovato = 0
                        From2Dto3D(DistPtoVis, seno, vsen, coseno, vcos, ScreenToRealX3D(e.X), ScreenToRealY3D(e.Y), Elevazione, Pc.x, Pc.y, Pc.z)

                    End If

                Else
                    ' Contours are searched only when no point or entity was hit. A hit is
                    ' highlighted if not selected, but it never snaps: the symbol is set to 0 and
                    ' Pc stays on the pointer.
                    SelezionaContorno3D(e.X, e.Y, PuntoTrovato, IndexPeso)

                    If PuntoTrovato > 0 Then

                        If MyContorni.ContornoByIndex(PuntoTrovato).Sel = False Then
                            EvidenziaContorno3D(PuntoTrovato, BufferGraphicTemp)
                        End If

                        SimboloSnapTrovato = 0
                        From2Dto3D(DistPtoVis, seno, vsen, coseno, vcos, ScreenToRealX3D(e.X), ScreenToRealY3D(e.Y), Elevazione, Pc.x, Pc.y, Pc.z)

                    Else
                        ' Nothing under the pointer, so Pc is the raw pointer position and the
                        ' snap symbol stays at its initial 0.
                        From2Dto3D(DistPtoVis, seno, vsen, coseno, vcos, ScreenToRealX3D(e.X), ScreenToRealY3D(e.Y), Elevazione, Pc.x, Pc.y, Pc.z)
                    End If

                End If
            End If

            ' In layouts 4 and 5 the cursor is also drawn by DisegnaCursore2D, using the final Pc
            ' (snapped if a snap was found) and the snap symbol.
            If LayoutFin = 4 Or LayoutFin = 5 Then
                DisegnaCursore2D(seno, vsen, coseno, vcos, e.X, e.Y, Pc, SimboloSnapTrovato)
            End If

            ' myPen was recoloured above (tooltip outline, axis arms), so it is reset to gray,
            ' width 1, before the rubber bands that draw with it.
            myPen.Width = 1
            myPen.Color = Color.Gray

            ' The status bar is written here, after the type 9 height override, and never uses the
            ' snapped Pc.
            LblCoord.Text = coordinate & quota
            'disegna rubberbond
            Try
                ' Select Case compares VarCmdP by string equality with each label in turn, and the
                ' first match wins. Labels built from MsgLoader.GetMsg match only when VarCmdP
                ' holds that exact message text; the other labels are fixed command strings. The
                ' first case draws grip edits driven by TipoGrips and MemIdSel.
                Select Case VarCmdP
                    Case ""
                        myPenSel.Width = 1
                        myPenSel.DashStyle = Drawing2D.DashStyle.Solid
                        myPenSel.EndCap = Drawing2D.LineCap.Flat
                        myPenSel.StartCap = Drawing2D.LineCap.Flat

                        ' For TipoGrips 1 to 100, myPenSel takes the colour of entity MemIdSel. A
                        ' colour of -1 means the colour of the entity's layer is used instead. Any
                        ' other TipoGrips value leaves the pen gray.
                        If TipoGrips > 0 And TipoGrips <= 100 Then
                            Dim MyEnt As CubeDoc.Types.Disegno = MyEntDisPianta.EntDisPiantaByIndex(MemIdSel)

                            If MyEnt.Colore = -1 Then
                                Dim MyLayer As CubeDoc.Types.Layer = MyLayers.LayerByIndex(MyEnt.Layer)
                                myPenSel.Color = AppShared.GlobalColorTable.GlobalColorTable.ColorTable(MyLayer.colore)
                            Else
                                myPenSel.Color = AppShared.GlobalColorTable.GlobalColorTable.ColorTable(MyEnt.Colore)
                            End If

                        ElseIf TipoGrips > 100 And TipoGrips <= 200 Then
                            ' For TipoGrips 101 to 200 the colour comes from topographic point
                            ' MemIdSel. Its symbol colour follows the same -1 layer rule.
                            Dim MyPunto As CubeDoc.CubePuntoTopo = MyPuntiTopo.PointByIndex(MemIdSel)

                            If MyPunto.ColoreSimb = -1 Then
                                Dim MyLayer As CubeDoc.Types.Layer = MyLayers.LayerByIndex(MyPunto.Layer)
                                myPenSel.Color = AppShared.GlobalColorTable.GlobalColorTable.ColorTable(MyLayer.colore)
                            Else
                                myPenSel.Color = AppShared.GlobalColorTable.GlobalColorTable.ColorTable(MyPunto.ColoreSimb)
                            End If

                        End If

                        'elimino al possibilita di modificare i punti dell'immagine raster
                        If (TipoGrips = 1 Or TipoGrips = 2 _
                        Or TipoGrips = 34 Or TipoGrips = 35) And MemIdSel > 0 Then

                            'disegno rubberband da orig a mouse
                            If SimboloSnapTrovato = 0 Then
                                ' ControlloDirezione gets P1Click and Pc and is called only when
                                ' nothing snapped. A snapped Pc therefore reaches the drawing
                                ' without passing through it. Every rubber band below repeats this
                                ' pattern.
                                ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, Pc.x, Pc.y, Pc.z, 0)
                            End If
                            ' Each 3D endpoint goes through the same steps: subtract
                            ' OrigineVista3D, project with From3Dto2DX or From3Dto2DY using the
                            ' view trig values and DistPtoVis, then convert to pixels with
                            ' RealToScreenX3D or RealToScreenY3D. Here this draws one segment from
                            ' P1Click to Pc in the entity colour.
                            BufferGraphicTemp.DrawLine(myPenSel, RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, P1Click.x - OrigineVista3D.x, P1Click.y - OrigineVista3D.y, P1Click.z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, P1Click.x - OrigineVista3D.x, P1Click.y - OrigineVista3D.y, P1Click.z - OrigineVista3D.z)), _
                                                       RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, Pc.x - OrigineVista3D.x, Pc.y - OrigineVista3D.y, Pc.z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, Pc.x - OrigineVista3D.x, Pc.y - OrigineVista3D.y, Pc.z - OrigineVista3D.z)))
                        ElseIf (TipoGrips = 13 Or TipoGrips = 18 _
                        Or TipoGrips = 32 Or TipoGrips = 39 Or TipoGrips = 45) And MemIdSel > 0 Then

                            'Vado ad evidenziare il vertice nuovo e i 2 segmenti
                            Dim MyEnt As CubeDoc.Types.Disegno = MyEntDisPianta.EntDisPiantaByIndex(MemIdSel)
                            ' When a vertex is moved, a dashed line links its start P1Click to Pc.
                            ' Solid lines in the entity colour join Pc to the vertex's neighbours,
                            ' so the two edges that will change are previewed.
                            myPenGrips.DashStyle = Drawing2D.DashStyle.Dash
                            If SimboloSnapTrovato = 0 Then
                                ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, Pc.x, Pc.y, Pc.z, 0)
                            End If
                            BufferGraphicTemp.DrawLine(myPenGrips, RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, P1Click.x - OrigineVista3D.x, P1Click.y - OrigineVista3D.y, P1Click.z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, P1Click.x - OrigineVista3D.x, P1Click.y - OrigineVista3D.y, P1Click.z - OrigineVista3D.z)), _
                                                       RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, Pc.x - OrigineVista3D.x, Pc.y - OrigineVista3D.y, Pc.z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, Pc.x - OrigineVista3D.x, Pc.y - OrigineVista3D.y, Pc.z - OrigineVista3D.z)))
                            ' Neighbours are drawn only when they exist, using 1-based vertex
                            ' numbers. Example: with Num 5, vertex 1 shows only the edge from
                            ' vertex 2, vertex 5 only the edge from vertex 4, and vertex 3 shows
                            ' both.
                            If MemIdSub_i > 1 Then
                                BufferGraphicTemp.DrawLine(myPenSel, RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, MyEnt.Vertex(MemIdSub_i - 1).x - OrigineVista3D.x, MyEnt.Vertex(MemIdSub_i - 1).y - OrigineVista3D.y, MyEnt.Vertex(MemIdSub_i - 1).z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, MyEnt.Vertex(MemIdSub_i - 1).x - OrigineVista3D.x, MyEnt.Vertex(MemIdSub_i - 1).y - OrigineVista3D.y, MyEnt.Vertex(MemIdSub_i - 1).z - OrigineVista3D.z)), _
                                                             RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, Pc.x - OrigineVista3D.x, Pc.y - OrigineVista3D.y, Pc.z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, Pc.x - OrigineVista3D.x, Pc.y - OrigineVista3D.y, Pc.z - OrigineVista3D.z)))
                            End If
                            If MemIdSub_i < MyEnt.Num Then
                                BufferGraphicTemp.DrawLine(myPenSel, RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, MyEnt.Vertex(MemIdSub_i + 1).x - OrigineVista3D.x, MyEnt.Vertex(MemIdSub_i + 1).y - OrigineVista3D.y, MyEnt.Vertex(MemIdSub_i + 1).z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, MyEnt.Vertex(MemIdSub_i + 1).x - OrigineVista3D.x, MyEnt.Vertex(MemIdSub_i + 1).y - OrigineVista3D.y, MyEnt.Vertex(MemIdSub_i + 1).z - OrigineVista3D.z)), _
                                                            RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, Pc.x - OrigineVista3D.x, Pc.y - OrigineVista3D.y, Pc.z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, Pc.x - OrigineVista3D.x, Pc.y - OrigineVista3D.y, Pc.z - OrigineVista3D.z)))
                            End If
                        ElseIf TipoGrips = 28 Then
                            'Griglia
                            Dim Ent As CubeDoc.Types.Disegno = MyEntDisPianta.EntDisPiantaByIndex(MemIdSel)
                            If SimboloSnapTrovato = 0 Then
                                ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, Pc.x, Pc.y, Pc.z, 0)
                            End If
                            ' Grid grips use the entity's first three vertices. Dragging vertex k
                            ' draws lines from the other two vertices to Pc, so the triangle is
                            ' previewed with its new corner. A MemIdSub_i outside 1 to 3 draws
                            ' only nothing beyond the direction check.
                            Select Case MemIdSub_i
                                Case 1
                                    BufferGraphicTemp.DrawLine(myPenSel, RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, Ent.Vertex(2).x - OrigineVista3D.x, Ent.Vertex(2).y - OrigineVista3D.y, Ent.Vertex(2).z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, Ent.Vertex(2).x - OrigineVista3D.x, Ent.Vertex(2).y - OrigineVista3D.y, Ent.Vertex(2).z - OrigineVista3D.z)), _
                                                            RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, Pc.x - OrigineVista3D.x, Pc.y - OrigineVista3D.y, Pc.z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, Pc.x - OrigineVista3D.x, Pc.y - OrigineVista3D.y, Pc.z - OrigineVista3D.z)))
                                    BufferGraphicTemp.DrawLine(myPenSel, RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, Ent.Vertex(3).x - OrigineVista3D.x, Ent.Vertex(3).y - OrigineVista3D.y, Ent.Vertex(3).z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, Ent.Vertex(3).x - OrigineVista3D.x, Ent.Vertex(3).y - OrigineVista3D.y, Ent.Vertex(3).z - OrigineVista3D.z)), _
                                                                RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, Pc.x - OrigineVista3D.x, Pc.y - OrigineVista3D.y, Pc.z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, Pc.x - OrigineVista3D.x, Pc.y - OrigineVista3D.y, Pc.z - OrigineVista3D.z)))
                                Case 2
                                    BufferGraphicTemp.DrawLine(myPenSel, RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, Ent.Vertex(1).x - OrigineVista3D.x, Ent.Vertex(1).y - OrigineVista3D.y, Ent.Vertex(1).z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, Ent.Vertex(1).x - OrigineVista3D.x, Ent.Vertex(1).y - OrigineVista3D.y, Ent.Vertex(1).z - OrigineVista3D.z)), _
                                                            RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, Pc.x - OrigineVista3D.x, Pc.y - OrigineVista3D.y, Pc.z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, Pc.x - OrigineVista3D.x, Pc.y - OrigineVista3D.y, Pc.z - OrigineVista3D.z)))
                                    BufferGraphicTemp.DrawLine(myPenSel, RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, Ent.Vertex(3).x - OrigineVista3D.x, Ent.Vertex(3).y - OrigineVista3D.y, Ent.Vertex(3).z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, Ent.Vertex(3).x - OrigineVista3D.x, Ent.Vertex(3).y - OrigineVista3D.y, Ent.Vertex(3).z - OrigineVista3D.z)), _
                                                                RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, Pc.x - OrigineVista3D.x, Pc.y - OrigineVista3D.y, Pc.z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, Pc.x - OrigineVista3D.x, Pc.y - OrigineVista3D.y, Pc.z - OrigineVista3D.z)))
                                Case 3
                                    BufferGraphicTemp.DrawLine(myPenSel, RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, Ent.Vertex(1).x - OrigineVista3D.x, Ent.Vertex(1).y - OrigineVista3D.y, Ent.Vertex(1).z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, Ent.Vertex(1).x - OrigineVista3D.x, Ent.Vertex(1).y - OrigineVista3D.y, Ent.Vertex(1).z - OrigineVista3D.z)), _
                                                            RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, Pc.x - OrigineVista3D.x, Pc.y - OrigineVista3D.y, Pc.z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, Pc.x - OrigineVista3D.x, Pc.y - OrigineVista3D.y, Pc.z - OrigineVista3D.z)))
                                    BufferGraphicTemp.DrawLine(myPenSel, RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, Ent.Vertex(2).x - OrigineVista3D.x, Ent.Vertex(2).y - OrigineVista3D.y, Ent.Vertex(2).z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, Ent.Vertex(2).x - OrigineVista3D.x, Ent.Vertex(2).y - OrigineVista3D.y, Ent.Vertex(2).z - OrigineVista3D.z)), _
                                                                RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, Pc.x - OrigineVista3D.x, Pc.y - OrigineVista3D.y, Pc.z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, Pc.x - OrigineVista3D.x, Pc.y - OrigineVista3D.y, Pc.z - OrigineVista3D.z)))
                            End Select
                        ElseIf (TipoGrips = 3 Or TipoGrips = 4 _
                        Or TipoGrips = 5 Or TipoGrips = 6 Or TipoGrips = 8 _
                        Or TipoGrips = 9 Or TipoGrips = 14 Or TipoGrips = 15 _
                        Or TipoGrips = 16 Or TipoGrips = 17 Or TipoGrips = 19 _
                        Or TipoGrips = 20 Or TipoGrips = 21 Or TipoGrips = 22 _
                        Or TipoGrips = 29 Or TipoGrips = 30 Or TipoGrips = 33 _
                        Or TipoGrips = 36 Or TipoGrips = 37 Or TipoGrips = 40 _
                        Or TipoGrips = 41 Or TipoGrips = 43 Or TipoGrips = 46 _
                        Or TipoGrips = 47) And MemIdSel > 0 Then
                            'disegno rubberband da orig a mouse
                            Dim MyEnt As CubeDoc.Types.Disegno = MyEntDisPianta.EntDisPiantaByIndex(MemIdSel)
                            ' For these grip types a dashed line shows the move from P1Click to
                            ' Pc, and DisegnoDinamicoSingolaEnt3D draws entity MemIdSel as it
                            ' would look with Pc applied.
                            myPenGrips.DashStyle = Drawing2D.DashStyle.Dash
                            If SimboloSnapTrovato = 0 Then
                                ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, Pc.x, Pc.y, Pc.z, 0)
                            End If
                            BufferGraphicTemp.DrawLine(myPenGrips, RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, P1Click.x - OrigineVista3D.x, P1Click.y - OrigineVista3D.y, P1Click.z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, P1Click.x - OrigineVista3D.x, P1Click.y - OrigineVista3D.y, P1Click.z - OrigineVista3D.z)), _
                                                       RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, Pc.x - OrigineVista3D.x, Pc.y - OrigineVista3D.y, Pc.z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, Pc.x - OrigineVista3D.x, Pc.y - OrigineVista3D.y, Pc.z - OrigineVista3D.z)))
                            DisegnoDinamicoSingolaEnt3D(MyEnt, BufferGraphicTemp, Pc.x, Pc.y, Pc.z)
                        ElseIf TipoGrips = 101 Then
                            If SimboloSnapTrovato = 0 Then
                                ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, Pc.x, Pc.y, Pc.z, 0)
                            End If
                            myPenGrips.DashStyle = Drawing2D.DashStyle.Dash
                            BufferGraphicTemp.DrawLine(myPenGrips, RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, P1Click.x - OrigineVista3D.x, P1Click.y - OrigineVista3D.y, P1Click.z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, P1Click.x - OrigineVista3D.x, P1Click.y - OrigineVista3D.y, P1Click.z - OrigineVista3D.z)), _
                                                       RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, Pc.x - OrigineVista3D.x, Pc.y - OrigineVista3D.y, Pc.z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, Pc.x - OrigineVista3D.x, Pc.y - OrigineVista3D.y, Pc.z - OrigineVista3D.z)))
                            ' Grip 101 moves a topographic point. After the dashed move line, Gr3D
                            ' draws point MemIdSel at Pc.
                            Gr3D.DisegnoDinamicoPuntoTopo3D(MemIdSel, Pc.x, Pc.y, Pc.z, BufferGraphicTemp, False)
                        End If
                    Case MsgLoader.GetMsg(1089) 'Window
                        If VarCmdS = 2 Then

                            Dim P1cadS As Double
                            Dim P1cadF As Double
                            ' The window corner is PZoom minus the view origin on X and Y. It is
                            ' passed straight to RealToScreenX3D/Y3D without the 3D projection the
                            ' other rubber bands use. The fill is cyan at alpha 64, and the
                            ' outline uses myPen, gray after the reset above.
                            P1cadS = PZoom.x - OrigineVista3D.x
                            P1cadF = PZoom.y - OrigineVista3D.y

                            myBrushSel.Color = Color.FromArgb(64, 0, 255, 255)
                            BufferGraphicTemp.FillRectangle(myBrushSel, Math.Min(RealToScreenX3D(P1cadS), e.X), Math.Min(RealToScreenY3D(P1cadF), e.Y), Math.Abs(e.X - RealToScreenX3D(P1cadS)), Math.Abs(e.Y - RealToScreenY3D(P1cadF)))
                            BufferGraphicTemp.DrawRectangle(myPen, Math.Min(RealToScreenX3D(P1cadS), e.X), Math.Min(RealToScreenY3D(P1cadF), e.Y), Math.Abs(e.X - RealToScreenX3D(P1cadS)), Math.Abs(e.Y - RealToScreenY3D(P1cadF)))
                        End If
                    Case MsgLoader.GetMsg(24), MsgLoader.GetMsg(27) 'Linea o Polilinea
                        If VarCmdS = 2 Then
                            If SimboloSnapTrovato = 0 Then
                                ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, Pc.x, Pc.y, Pc.z, 0)
                            End If
                            ' This is the rubber band for the pending segment. When InfoCursore is
                            ' 1, 4, 5 or 6, its length is also written along it.
                            BufferGraphicTemp.DrawLine(myPen, RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, P1Click.x - OrigineVista3D.x, P1Click.y - OrigineVista3D.y, P1Click.z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, P1Click.x - OrigineVista3D.x, P1Click.y - OrigineVista3D.y, P1Click.z - OrigineVista3D.z)), _
                                                       RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, Pc.x - OrigineVista3D.x, Pc.y - OrigineVista3D.y, Pc.z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, Pc.x - OrigineVista3D.x, Pc.y - OrigineVista3D.y, Pc.z - OrigineVista3D.z)))
                            If InfoCursore = 1 Or InfoCursore = 4 Or InfoCursore = 5 Or InfoCursore = 6 Then
                                ' The drawing origin moves to the projected midpoint of
                                ' P1Click–Pc, taken coordinate by coordinate as P1 + (Pc - P1) /
                                ' 2. Example: P1Click (0, 0, 0) and Pc (10, 4, 2) give a midpoint
                                ' of (5, 2, 1). The text is then drawn at (0, 0) of the moved
                                ' origin.
                                BufferGraphicTemp.TranslateTransform(RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, P1Click.x - OrigineVista3D.x + ((Pc.x - P1Click.x) / 2), P1Click.y - OrigineVista3D.y + ((Pc.y - P1Click.y) / 2), P1Click.z - OrigineVista3D.z + ((Pc.z - P1Click.z) / 2))), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, P1Click.x - OrigineVista3D.x + ((Pc.x - P1Click.x) / 2), P1Click.y - OrigineVista3D.y + ((Pc.y - P1Click.y) / 2), P1Click.z - OrigineVista3D.z + ((Pc.z - P1Click.z) / 2))))
                                az = From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, Pc.x - OrigineVista3D.x, Pc.y - OrigineVista3D.y, Pc.z - OrigineVista3D.z) - From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, P1Click.x - OrigineVista3D.x, P1Click.y - OrigineVista3D.y, P1Click.z - OrigineVista3D.z)
                                bd = From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, Pc.x - OrigineVista3D.x, Pc.y - OrigineVista3D.y, Pc.z - OrigineVista3D.z) - From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, P1Click.x - OrigineVista3D.x, P1Click.y - OrigineVista3D.y, P1Click.z - OrigineVista3D.z)
                                ' az and bd now hold the difference of the projected coordinates
                                ' of Pc and P1Click, which is the segment's direction on screen.
                                ' Azimut writes an angle into be and AzimutToDirez converts it. be
                                ' is then used in radians for the text rotation.
                                Azimut(az, bd, be)
                                AzimutToDirez(be)
                                ' Angles between PI / 2 and 1.5 * PI are turned by half a turn so
                                ' the label never reads upside down. Example: be = 0.75 * PI
                                ' rotates by (0.75 - 1) * 180 = -45 degrees, while be = 0.25 * PI
                                ' rotates by 45.
                                If be >= (Math.PI / 2) And be <= (Math.PI * 1.5) Then
                                    BufferGraphicTemp.RotateTransform(CSng((be - Math.PI) * 180 / Math.PI))
                                Else
                                    BufferGraphicTemp.RotateTransform(CSng(be * 180 / Math.PI))
                                End If
                                ' The label shows the full 3D distance. Example: P1Click (0, 0, 0)
                                ' and Pc (3, 4, 12) give sqrt(9 + 16 + 144) = 13, formatted with
                                ' dec_mis decimals.
                                BufferGraphicTemp.DrawString(MsgLoader.GetMsg(1873) & MyOutFormat(Math.Sqrt((Pc.x - P1Click.x) ^ 2 + (Pc.y - P1Click.y) ^ 2 + (Pc.z - P1Click.z) ^ 2), dec_mis, 0), myfont, Brushes.Gray, 0, 0)
                                ' This clears the translation and rotation. Without it, every
                                ' later drawing on BufferGraphicTemp in this or later events would
                                ' be offset and turned. Each label block below ends the same way.
                                BufferGraphicTemp.ResetTransform()
                            End If
                        End If
                    Case "dtmpiatto", "dtmpp"
                        If VarCmdS = 2 Then
                            Dim Punti(4) As Point
                            'Calcolo e visualizzo il rettangolo selezione
                            Punti.SetValue(New Point(RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, P1Click.x - OrigineVista3D.x, P1Click.y - OrigineVista3D.y, P1Click.z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, P1Click.x - OrigineVista3D.x, P1Click.y - OrigineVista3D.y, P1Click.z - OrigineVista3D.z))), 0)
                            Punti.SetValue(New Point(RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, P1Click.x - OrigineVista3D.x, Pc.y - OrigineVista3D.y, Pc.z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, P1Click.x - OrigineVista3D.x, Pc.y - OrigineVista3D.y, Pc.z - OrigineVista3D.z))), 1)
                            Punti.SetValue(New Point(RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, Pc.x - OrigineVista3D.x, Pc.y - OrigineVista3D.y, Pc.z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, Pc.x - OrigineVista3D.x, Pc.y - OrigineVista3D.y, Pc.z - OrigineVista3D.z))), 2)
                            Punti.SetValue(New Point(RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, Pc.x - OrigineVista3D.x, P1Click.y - OrigineVista3D.y, P1Click.z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, Pc.x - OrigineVista3D.x, P1Click.y - OrigineVista3D.y, P1Click.z - OrigineVista3D.z))), 3)
                            Punti.SetValue(Punti.GetValue(0), 4)
                            myBrushSel.Color = Color.FromArgb(64, 255, 0, 255)
                            myPenGrips.DashStyle = Drawing2D.DashStyle.Solid
                            BufferGraphicTemp.FillPolygon(myBrushSel, Punti)
                            BufferGraphicTemp.DrawPolygon(myPenGrips, Punti)
                            ' Only "dtmpiatto" adds the two diagonals, 0–2 and 1–3. "dtmpp" shows
                            ' the plain quadrilateral.
                            If VarCmdP = "dtmpiatto" Then
                                BufferGraphicTemp.DrawLine(myPenGrips, Punti(0), Punti(2))
                                BufferGraphicTemp.DrawLine(myPenGrips, Punti(1), Punti(3))
                            End If
                        End If
                    Case MsgLoader.GetMsg(23), MsgLoader.GetMsg(1099), MsgLoader.GetMsg(1237) 'Cerchio e Cerchio2P
                        If VarCmdS = 2 Then
                            If SimboloSnapTrovato = 0 Then
                                ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, Pc.x, Pc.y, Pc.z, 0)
                            End If
                            BufferGraphicTemp.DrawLine(myPen, RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, P1Click.x - OrigineVista3D.x, P1Click.y - OrigineVista3D.y, P1Click.z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, P1Click.x - OrigineVista3D.x, P1Click.y - OrigineVista3D.y, P1Click.z - OrigineVista3D.z)), _
                                                                 RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, Pc.x - OrigineVista3D.x, Pc.y - OrigineVista3D.y, Pc.z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, Pc.x - OrigineVista3D.x, Pc.y - OrigineVista3D.y, Pc.z - OrigineVista3D.z)))
                            ' The last argument of DisegnaCerchio3D selects the construction. This
                            ' group passes 0, radius by value passes 1 and three-point passes 2,
                            ' each with Pc, P1Click and P2Click.
                            Gr3D.DisegnaCerchio3D(BufferGraphicTemp, Pc.x, Pc.y, Pc.z, P1Click.x, P1Click.y, P1Click.z, P2Click.x, P2Click.y, P2Click.z, 0)
                            If InfoCursore = 1 Or InfoCursore = 4 Or InfoCursore = 5 Or InfoCursore = 6 Then
                                BufferGraphicTemp.TranslateTransform(RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, P1Click.x - OrigineVista3D.x + ((Pc.x - P1Click.x) / 2), P1Click.y - OrigineVista3D.y + ((Pc.y - P1Click.y) / 2), P1Click.z - OrigineVista3D.z + ((Pc.z - P1Click.z) / 2))), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, P1Click.x - OrigineVista3D.x + ((Pc.x - P1Click.x) / 2), P1Click.y - OrigineVista3D.y + ((Pc.y - P1Click.y) / 2), P1Click.z - OrigineVista3D.z + ((Pc.z - P1Click.z) / 2))))
                                az = From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, Pc.x - OrigineVista3D.x, Pc.y - OrigineVista3D.y, Pc.z - OrigineVista3D.z) - From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, P1Click.x - OrigineVista3D.x, P1Click.y - OrigineVista3D.y, P1Click.z - OrigineVista3D.z)
                                bd = From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, Pc.x - OrigineVista3D.x, Pc.y - OrigineVista3D.y, Pc.z - OrigineVista3D.z) - From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, P1Click.x - OrigineVista3D.x, P1Click.y - OrigineVista3D.y, P1Click.z - OrigineVista3D.z)
                                Azimut(az, bd, be)
                                AzimutToDirez(be)
                                If be >= (Math.PI / 2) And be <= (Math.PI * 1.5) Then
                                    BufferGraphicTemp.RotateTransform(CSng((be - Math.PI) * 180 / Math.PI))
                                Else
                                    BufferGraphicTemp.RotateTransform(CSng(be * 180 / Math.PI))
                                End If
                                ' This label uses only X and Y, so height is ignored. Example:
                                ' P1Click (0, 0, 0) and Pc (3, 4, 12) give 5 here, where the line
                                ' label gives 13.
                                BufferGraphicTemp.DrawString(MsgLoader.GetMsg(1874) & MyOutFormat(Math.Sqrt((Pc.x - P1Click.x) ^ 2 + (Pc.y - P1Click.y) ^ 2), dec_mis, 0), myfont, Brushes.Gray, 0, 0)
                                BufferGraphicTemp.ResetTransform()
                            End If
                        End If
                        ' In steps 3 and 4 of these circle commands only the line from P1Click to
                        ' Pc is drawn, without the circle preview or label.
                        If VarCmdS = 3 Or VarCmdS = 4 Then
                            BufferGraphicTemp.DrawLine(myPen, RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, P1Click.x - OrigineVista3D.x, P1Click.y - OrigineVista3D.y, P1Click.z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, P1Click.x - OrigineVista3D.x, P1Click.y - OrigineVista3D.y, P1Click.z - OrigineVista3D.z)), _
                                                                 RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, Pc.x - OrigineVista3D.x, Pc.y - OrigineVista3D.y, Pc.z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, Pc.x - OrigineVista3D.x, Pc.y - OrigineVista3D.y, Pc.z - OrigineVista3D.z)))
                        End If
                    Case MsgLoader.GetMsg(1232) 'Cerchio per raggio
                        If VarCmdS = 2 Then
                            If SimboloSnapTrovato = 0 Then
                                ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, Pc.x, Pc.y, Pc.z, 0)
                            End If
                            BufferGraphicTemp.DrawLine(myPen, RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, P1Click.x - OrigineVista3D.x, P1Click.y - OrigineVista3D.y, P1Click.z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, P1Click.x - OrigineVista3D.x, P1Click.y - OrigineVista3D.y, P1Click.z - OrigineVista3D.z)), _
                                                                 RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, Pc.x - OrigineVista3D.x, Pc.y - OrigineVista3D.y, Pc.z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, Pc.x - OrigineVista3D.x, Pc.y - OrigineVista3D.y, Pc.z - OrigineVista3D.z)))
                            Gr3D.DisegnaCerchio3D(BufferGraphicTemp, Pc.x, Pc.y, Pc.z, P1Click.x, P1Click.y, P1Click.z, P2Click.x, P2Click.y, P2Click.z, 1)
                            If InfoCursore = 1 Or InfoCursore = 4 Or InfoCursore = 5 Or InfoCursore = 6 Then
                                BufferGraphicTemp.TranslateTransform(RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, P1Click.x - OrigineVista3D.x + ((Pc.x - P1Click.x) / 2), P1Click.y - OrigineVista3D.y + ((Pc.y - P1Click.y) / 2), P1Click.z - OrigineVista3D.z + ((Pc.z - P1Click.z) / 2))), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, P1Click.x - OrigineVista3D.x + ((Pc.x - P1Click.x) / 2), P1Click.y - OrigineVista3D.y + ((Pc.y - P1Click.y) / 2), P1Click.z - OrigineVista3D.z + ((Pc.z - P1Click.z) / 2))))
                                az = From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, Pc.x - OrigineVista3D.x, Pc.y - OrigineVista3D.y, Pc.z - OrigineVista3D.z) - From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, P1Click.x - OrigineVista3D.x, P1Click.y - OrigineVista3D.y, P1Click.z - OrigineVista3D.z)
                                bd = From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, Pc.x - OrigineVista3D.x, Pc.y - OrigineVista3D.y, Pc.z - OrigineVista3D.z) - From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, P1Click.x - OrigineVista3D.x, P1Click.y - OrigineVista3D.y, P1Click.z - OrigineVista3D.z)
                                Azimut(az, bd, be)
                                AzimutToDirez(be)
                                If be >= (Math.PI / 2) And be <= (Math.PI * 1.5) Then
                                    BufferGraphicTemp.RotateTransform(CSng((be - Math.PI) * 180 / Math.PI))
                                Else
                                    BufferGraphicTemp.RotateTransform(CSng(be * 180 / Math.PI))
                                End If
                                BufferGraphicTemp.DrawString(MsgLoader.GetMsg(1875) & MyOutFormat(Math.Sqrt((Pc.x - P1Click.x) ^ 2 + (Pc.y - P1Click.y) ^ 2), dec_mis, 0), myfont, Brushes.Gray, 0, 0)
                                BufferGraphicTemp.ResetTransform()
                            End If
                        End If
                    Case MsgLoader.GetMsg(26) 'Arco
                        If VarCmdS = 2 Then
                            If SimboloSnapTrovato = 0 Then
                                ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, Pc.x, Pc.y, Pc.z, 0)
                            End If
                            BufferGraphicTemp.DrawLine(myPen, RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, P1Click.x - OrigineVista3D.x, P1Click.y - OrigineVista3D.y, P1Click.z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, P1Click.x - OrigineVista3D.x, P1Click.y - OrigineVista3D.y, P1Click.z - OrigineVista3D.z)), _
                                                       RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, Pc.x - OrigineVista3D.x, Pc.y - OrigineVista3D.y, Pc.z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, Pc.x - OrigineVista3D.x, Pc.y - OrigineVista3D.y, Pc.z - OrigineVista3D.z)))
                        ElseIf VarCmdS = 3 Then

                            ' In the arc's third step the direction check is made from P2Click,
                            ' not P1Click. Lines P1Click–P2Click and P2Click–Pc outline the arc
                            ' before DisegnaArco3D previews it.
                            If SimboloSnapTrovato = 0 Then
                                ControlloDirezione(P2Click.x, P2Click.y, P2Click.z, Pc.x, Pc.y, Pc.z, 0)
                            End If
                            BufferGraphicTemp.DrawLine(myPen, RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, P1Click.x - OrigineVista3D.x, P1Click.y - OrigineVista3D.y, P1Click.z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, P1Click.x - OrigineVista3D.x, P1Click.y - OrigineVista3D.y, P1Click.z - OrigineVista3D.z)), _
                                                       RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, P2Click.x - OrigineVista3D.x, P2Click.y - OrigineVista3D.y, P2Click.z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, P2Click.x - OrigineVista3D.x, P2Click.y - OrigineVista3D.y, P2Click.z - OrigineVista3D.z)))
                            BufferGraphicTemp.DrawLine(myPen, RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, P2Click.x - OrigineVista3D.x, P2Click.y - OrigineVista3D.y, P2Click.z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, P2Click.x - OrigineVista3D.x, P2Click.y - OrigineVista3D.y, P2Click.z - OrigineVista3D.z)), _
                                                       RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, Pc.x - OrigineVista3D.x, Pc.y - OrigineVista3D.y, Pc.z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, Pc.x - OrigineVista3D.x, Pc.y - OrigineVista3D.y, Pc.z - OrigineVista3D.z)))
                            Gr3D.DisegnaArco3D(BufferGraphicTemp, Pc.x, Pc.y, Pc.z, P1Click.x, P1Click.y, P1Click.z, P2Click.x, P2Click.y, P2Click.z, 0)
                        End If
                    Case MsgLoader.GetMsg(1098) '3 Punti
                        If VarCmdS = 2 Or VarCmdS = 3 Then
                            If SimboloSnapTrovato = 0 Then
                                ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, Pc.x, Pc.y, Pc.z, 0)
                            End If
                            BufferGraphicTemp.DrawLine(myPen, RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, P1Click.x - OrigineVista3D.x, P1Click.y - OrigineVista3D.y, P1Click.z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, P1Click.x - OrigineVista3D.x, P1Click.y - OrigineVista3D.y, P1Click.z - OrigineVista3D.z)), _
                                                       RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, Pc.x - OrigineVista3D.x, Pc.y - OrigineVista3D.y, Pc.z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, Pc.x - OrigineVista3D.x, Pc.y - OrigineVista3D.y, Pc.z - OrigineVista3D.z)))
                            If VarCmdS = 3 Then
                                BufferGraphicTemp.DrawLine(myPen, RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, P2Click.x - OrigineVista3D.x, P2Click.y - OrigineVista3D.y, P2Click.z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, P2Click.x - OrigineVista3D.x, P2Click.y - OrigineVista3D.y, P2Click.z - OrigineVista3D.z)), _
                                                           RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, Pc.x - OrigineVista3D.x, Pc.y - OrigineVista3D.y, Pc.z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, Pc.x - OrigineVista3D.x, Pc.y - OrigineVista3D.y, Pc.z - OrigineVista3D.z)))
                                ' In step 3 the three-point circle is previewed through P1Click,
                                ' P2Click and Pc, after lines from both clicks to the pointer.
                                Gr3D.DisegnaCerchio3D(BufferGraphicTemp, Pc.x, Pc.y, Pc.z, P1Click.x, P1Click.y, P1Click.z, P2Click.x, P2Click.y, P2Click.z, 2)
                            End If
                        End If
                    Case MsgLoader.GetMsg(1239) '3 punti arco
                        If VarCmdS = 2 Or VarCmdS = 3 Then
                            If SimboloSnapTrovato = 0 Then
                                ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, Pc.x, Pc.y, Pc.z, 0)
                            End If
                            BufferGraphicTemp.DrawLine(myPen, RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, P1Click.x - OrigineVista3D.x, P1Click.y - OrigineVista3D.y, P1Click.z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, P1Click.x - OrigineVista3D.x, P1Click.y - OrigineVista3D.y, P1Click.z - OrigineVista3D.z)), _
                                                       RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, Pc.x - OrigineVista3D.x, Pc.y - OrigineVista3D.y, Pc.z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, Pc.x - OrigineVista3D.x, Pc.y - OrigineVista3D.y, Pc.z - OrigineVista3D.z)))
                            If VarCmdS = 3 Then
                                BufferGraphicTemp.DrawLine(myPen, RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, P2Click.x - OrigineVista3D.x, P2Click.y - OrigineVista3D.y, P2Click.z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, P2Click.x - OrigineVista3D.x, P2Click.y - OrigineVista3D.y, P2Click.z - OrigineVista3D.z)), _
                                                           RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, Pc.x - OrigineVista3D.x, Pc.y - OrigineVista3D.y, Pc.z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, Pc.x - OrigineVista3D.x, Pc.y - OrigineVista3D.y, Pc.z - OrigineVista3D.z)))
                                Gr3D.DisegnaArco3D(BufferGraphicTemp, Pc.x, Pc.y, Pc.z, P1Click.x, P1Click.y, P1Click.z, P2Click.x, P2Click.y, P2Click.z, 1)
                            End If
                        End If
                    Case MsgLoader.GetMsg(25) '"Disegno irregolare" 'Polilinea
                        'disegno le entità già input
                        If NumVC >= 2 Then
                            ' Punti has NumVC entries. VettCoord, which starts at 1, is copied to
                            ' Punti, which starts at 0. Example: NumVC 3 fills Punti(0..2) from
                            ' VettCoord(1..3). The NumVC >= 2 test ensures DrawLines gets at least
                            ' two points.
                            Dim Punti(NumVC - 1) As Point
                            For contapunti = 1 To NumVC
                                Punti.SetValue(New Point(RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, VettCoord(contapunti).x - OrigineVista3D.x, VettCoord(contapunti).y - OrigineVista3D.y, VettCoord(contapunti).z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, VettCoord(contapunti).x - OrigineVista3D.x, VettCoord(contapunti).y - OrigineVista3D.y, VettCoord(contapunti).z - OrigineVista3D.z))), contapunti - 1)
                            Next
                            BufferGraphicTemp.DrawLines(myPen, Punti)
                        End If
                        If VarCmdS = 2 Then
                            If SimboloSnapTrovato = 0 Then
                                ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, Pc.x, Pc.y, Pc.z, 0)
                            End If
                            BufferGraphicTemp.DrawLine(myPen, RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, P1Click.x - OrigineVista3D.x, P1Click.y - OrigineVista3D.y, P1Click.z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, P1Click.x - OrigineVista3D.x, P1Click.y - OrigineVista3D.y, P1Click.z - OrigineVista3D.z)), _
                                                       RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, Pc.x - OrigineVista3D.x, Pc.y - OrigineVista3D.y, Pc.z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, Pc.x - OrigineVista3D.x, Pc.y - OrigineVista3D.y, Pc.z - OrigineVista3D.z)))

                            If InfoCursore = 1 Or InfoCursore = 4 Or InfoCursore = 5 Or InfoCursore = 6 Then
                                BufferGraphicTemp.TranslateTransform(RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, P1Click.x - OrigineVista3D.x + ((Pc.x - P1Click.x) / 2), P1Click.y - OrigineVista3D.y + ((Pc.y - P1Click.y) / 2), P1Click.z - OrigineVista3D.z + ((Pc.z - P1Click.z) / 2))), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, P1Click.x - OrigineVista3D.x + ((Pc.x - P1Click.x) / 2), P1Click.y - OrigineVista3D.y + ((Pc.y - P1Click.y) / 2), P1Click.z - OrigineVista3D.z + ((Pc.z - P1Click.z) / 2))))
                                az = From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, Pc.x - OrigineVista3D.x, Pc.y - OrigineVista3D.y, Pc.z - OrigineVista3D.z) - From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, P1Click.x - OrigineVista3D.x, P1Click.y - OrigineVista3D.y, P1Click.z - OrigineVista3D.z)
                                bd = From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, Pc.x - OrigineVista3D.x, Pc.y - OrigineVista3D.y, Pc.z - OrigineVista3D.z) - From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, P1Click.x - OrigineVista3D.x, P1Click.y - OrigineVista3D.y, P1Click.z - OrigineVista3D.z)
                                Azimut(az, bd, be)
                                AzimutToDirez(be)
                                If be >= (Math.PI / 2) And be <= (Math.PI * 1.5) Then
                                    BufferGraphicTemp.RotateTransform(CSng((be - Math.PI) * 180 / Math.PI))
                                Else
                                    BufferGraphicTemp.RotateTransform(CSng(be * 180 / Math.PI))
                                End If
                                BufferGraphicTemp.DrawString(MsgLoader.GetMsg(1873) & MyOutFormat(Math.Sqrt((Pc.x - P1Click.x) ^ 2 + (Pc.y - P1Click.y) ^ 2 + (Pc.z - P1Click.z) ^ 2), dec_mis, 0), myfont, Brushes.Gray, 0, 0)
                                BufferGraphicTemp.ResetTransform()
                            End If
                        End If
                    Case "dissezmul", "disprof" 'Sezione multipla - Sezione profilo
                        'disegno le entità già input
                        If NumVC >= 2 Then
                            Dim Punti(NumVC - 1) As Point
                            For contapunti = 1 To NumVC
                                Punti.SetValue(New Point(RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, VettCoord(contapunti).x - OrigineVista3D.x, VettCoord(contapunti).y - OrigineVista3D.y, VettCoord(contapunti).z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, VettCoord(contapunti).x - OrigineVista3D.x, VettCoord(contapunti).y - OrigineVista3D.y, VettCoord(contapunti).z - OrigineVista3D.z))), contapunti - 1)
                            Next
                            BufferGraphicTemp.DrawLines(myPen, Punti)
                        End If
                        ' For these section commands the rubber band and its length label appear
                        ' in step 5, and the vertices already entered are drawn in every step.
                        If VarCmdS = 5 Then
                            'secondo punto
                            If SimboloSnapTrovato = 0 Then
                                ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, Pc.x, Pc.y, Pc.z, 0)
                            End If
                            BufferGraphicTemp.DrawLine(myPen, RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, P1Click.x - OrigineVista3D.x, P1Click.y - OrigineVista3D.y, P1Click.z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, P1Click.x - OrigineVista3D.x, P1Click.y - OrigineVista3D.y, P1Click.z - OrigineVista3D.z)), _
                                                       RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, Pc.x - OrigineVista3D.x, Pc.y - OrigineVista3D.y, Pc.z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, Pc.x - OrigineVista3D.x, Pc.y - OrigineVista3D.y, Pc.z - OrigineVista3D.z)))
                            If InfoCursore = 1 Or InfoCursore = 4 Or InfoCursore = 5 Or InfoCursore = 6 Then
                                'dissegno quota
                                BufferGraphicTemp.TranslateTransform(RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, P1Click.x - OrigineVista3D.x + ((Pc.x - P1Click.x) / 2), P1Click.y - OrigineVista3D.y + ((Pc.y - P1Click.y) / 2), P1Click.z - OrigineVista3D.z + ((Pc.z - P1Click.z) / 2))), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, P1Click.x - OrigineVista3D.x + ((Pc.x - P1Click.x) / 2), P1Click.y - OrigineVista3D.y + ((Pc.y - P1Click.y) / 2), P1Click.z - OrigineVista3D.z + ((Pc.z - P1Click.z) / 2))))
                                az = From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, Pc.x - OrigineVista3D.x, Pc.y - OrigineVista3D.y, Pc.z - OrigineVista3D.z) - From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, P1Click.x - OrigineVista3D.x, P1Click.y - OrigineVista3D.y, P1Click.z - OrigineVista3D.z)
                                bd = From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, Pc.x - OrigineVista3D.x, Pc.y - OrigineVista3D.y, Pc.z - OrigineVista3D.z) - From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, P1Click.x - OrigineVista3D.x, P1Click.y - OrigineVista3D.y, P1Click.z - OrigineVista3D.z)
                                Azimut(az, bd, be)
                                AzimutToDirez(be)
                                If be >= (Math.PI / 2) And be <= (Math.PI * 1.5) Then
                                    BufferGraphicTemp.RotateTransform(CSng((be - Math.PI) * 180 / Math.PI))
                                Else
                                    BufferGraphicTemp.RotateTransform(CSng(be * 180 / Math.PI))
                                End If
                                BufferGraphicTemp.DrawString(MsgLoader.GetMsg(1873) & MyOutFormat(Math.Sqrt((Pc.x - P1Click.x) ^ 2 + (Pc.y - P1Click.y) ^ 2 + (Pc.z - P1Click.z) ^ 2), dec_mis, 0), myfont, Brushes.Gray, 0, 0)
                                BufferGraphicTemp.ResetTransform()
                            End If

                        End If
                    Case MsgLoader.GetMsg(29) '"Spessore entità"
                        If VarCmdS = 2 Then
                            If SimboloSnapTrovato = 0 Then
                                ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, Pc.x, Pc.y, Pc.z, 0)
                            End If
                            BufferGraphicTemp.DrawLine(myPen, RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, P1Click.x - OrigineVista3D.x, P1Click.y - OrigineVista3D.y, P1Click.z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, P1Click.x - OrigineVista3D.x, P1Click.y - OrigineVista3D.y, P1Click.z - OrigineVista3D.z)), _
                                                       RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, Pc.x - OrigineVista3D.x, Pc.y - OrigineVista3D.y, Pc.z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, Pc.x - OrigineVista3D.x, Pc.y - OrigineVista3D.y, Pc.z - OrigineVista3D.z)))
                        End If
                        If VarCmdS = 3 Then
                            ' In step 3 all three sides of the triangle P1Click, P2Click, Pc are
                            ' drawn.
                            BufferGraphicTemp.DrawLine(myPen, RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, P1Click.x - OrigineVista3D.x, P1Click.y - OrigineVista3D.y, P1Click.z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, P1Click.x - OrigineVista3D.x, P1Click.y - OrigineVista3D.y, P1Click.z - OrigineVista3D.z)), _
                                                        RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, P2Click.x - OrigineVista3D.x, P2Click.y - OrigineVista3D.y, P2Click.z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, P2Click.x - OrigineVista3D.x, P2Click.y - OrigineVista3D.y, P2Click.z - OrigineVista3D.z)))
                            BufferGraphicTemp.DrawLine(myPen, RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, P1Click.x - OrigineVista3D.x, P1Click.y - OrigineVista3D.y, P1Click.z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, P1Click.x - OrigineVista3D.x, P1Click.y - OrigineVista3D.y, P1Click.z - OrigineVista3D.z)), _
                                                        RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, Pc.x - OrigineVista3D.x, Pc.y - OrigineVista3D.y, Pc.z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, Pc.x - OrigineVista3D.x, Pc.y - OrigineVista3D.y, Pc.z - OrigineVista3D.z)))
                            BufferGraphicTemp.DrawLine(myPen, RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, P2Click.x - OrigineVista3D.x, P2Click.y - OrigineVista3D.y, P2Click.z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, P2Click.x - OrigineVista3D.x, P2Click.y - OrigineVista3D.y, P2Click.z - OrigineVista3D.z)), _
                                                        RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, Pc.x - OrigineVista3D.x, Pc.y - OrigineVista3D.y, Pc.z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, Pc.x - OrigineVista3D.x, Pc.y - OrigineVista3D.y, Pc.z - OrigineVista3D.z)))
                        End If
                    Case MsgLoader.GetMsg(28) 'Entità NP
                        If VarCmdS = 2 Then
                            If SimboloSnapTrovato = 0 Then
                                ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, Pc.x, Pc.y, Pc.z, 0)
                            End If
                            BufferGraphicTemp.DrawLine(myPen, RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, P1Click.x - OrigineVista3D.x, P1Click.y - OrigineVista3D.y, P1Click.z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, P1Click.x - OrigineVista3D.x, P1Click.y - OrigineVista3D.y, P1Click.z - OrigineVista3D.z)), _
                                                       RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, Pc.x - OrigineVista3D.x, Pc.y - OrigineVista3D.y, Pc.z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, Pc.x - OrigineVista3D.x, Pc.y - OrigineVista3D.y, Pc.z - OrigineVista3D.z)))
                        ElseIf VarCmdS = 3 Then
                            If SimboloSnapTrovato = 0 Then
                                ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, Pc.x, Pc.y, Pc.z, 0)
                            End If
                            ' In step 3 lines are drawn from P1Click to P2Click and from P1Click
                            ' to Pc. There is no line from P2Click to Pc.
                            BufferGraphicTemp.DrawLine(myPen, RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, P1Click.x - OrigineVista3D.x, P1Click.y - OrigineVista3D.y, P1Click.z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, P1Click.x - OrigineVista3D.x, P1Click.y - OrigineVista3D.y, P1Click.z - OrigineVista3D.z)), _
                                                       RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, P2Click.x - OrigineVista3D.x, P2Click.y - OrigineVista3D.y, P2Click.z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, P2Click.x - OrigineVista3D.x, P2Click.y - OrigineVista3D.y, P2Click.z - OrigineVista3D.z)))
                            BufferGraphicTemp.DrawLine(myPen, RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, P1Click.x - OrigineVista3D.x, P1Click.y - OrigineVista3D.y, P1Click.z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, P1Click.x - OrigineVista3D.x, P1Click.y - OrigineVista3D.y, P1Click.z - OrigineVista3D.z)), _
                                                       RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, Pc.x - OrigineVista3D.x, Pc.y - OrigineVista3D.y, Pc.z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, Pc.x - OrigineVista3D.x, Pc.y - OrigineVista3D.y, Pc.z - OrigineVista3D.z)))
                        End If
                    Case MsgLoader.GetMsg(1105), MsgLoader.GetMsg(1106) 'Sposta 1 & 2 punti
                        If VarCmdS = 4 Then

                            If SimboloSnapTrovato = 0 Then
                                ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, Pc.x, Pc.y, Pc.z, 0)
                            End If


                            ' Step 4 of the move commands: Gr3D previews the displacement from
                            ' P1Click to Pc before the rubber band and label are drawn.
                            Gr3D.DisegnoDinamicoSpostaCAD3D(BufferGraphicTemp, Pc.x, Pc.y, Pc.z, P1Click.x, P1Click.y, P1Click.z)
                            BufferGraphicTemp.DrawLine(myPen, RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, P1Click.x - OrigineVista3D.x, P1Click.y - OrigineVista3D.y, P1Click.z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, P1Click.x - OrigineVista3D.x, P1Click.y - OrigineVista3D.y, P1Click.z - OrigineVista3D.z)), _
                                                       RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, Pc.x - OrigineVista3D.x, Pc.y - OrigineVista3D.y, Pc.z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, Pc.x - OrigineVista3D.x, Pc.y - OrigineVista3D.y, Pc.z - OrigineVista3D.z)))
                            If InfoCursore = 1 Or InfoCursore = 4 Or InfoCursore = 5 Or InfoCursore = 6 Then

                                BufferGraphicTemp.TranslateTransform(RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, P1Click.x - OrigineVista3D.x + ((Pc.x - P1Click.x) / 2), P1Click.y - OrigineVista3D.y + ((Pc.y - P1Click.y) / 2), P1Click.z - OrigineVista3D.z + ((Pc.z - P1Click.z) / 2))), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, P1Click.x - OrigineVista3D.x + ((Pc.x - P1Click.x) / 2), P1Click.y - OrigineVista3D.y + ((Pc.y - P1Click.y) / 2), P1Click.z - OrigineVista3D.z + ((Pc.z - P1Click.z) / 2))))
                                az = From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, Pc.x - OrigineVista3D.x, Pc.y - OrigineVista3D.y, Pc.z - OrigineVista3D.z) - From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, P1Click.x - OrigineVista3D.x, P1Click.y - OrigineVista3D.y, P1Click.z - OrigineVista3D.z)
                                bd = From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, Pc.x - OrigineVista3D.x, Pc.y - OrigineVista3D.y, Pc.z - OrigineVista3D.z) - From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, P1Click.x - OrigineVista3D.x, P1Click.y - OrigineVista3D.y, P1Click.z - OrigineVista3D.z)
                                Azimut(az, bd, be)
                                AzimutToDirez(be)
                                If be >= (Math.PI / 2) And be <= (Math.PI * 1.5) Then
                                    BufferGraphicTemp.RotateTransform(CSng((be - Math.PI) * 180 / Math.PI))
                                Else
                                    BufferGraphicTemp.RotateTransform(CSng(be * 180 / Math.PI))
                                End If
                                ' This label shows the displacement per axis, not a distance.
                                ' Example: P1Click (10, 10, 0) and Pc (13, 6, 2) give 3 ; -4 ; 2,
                                ' each after its own message label.
                                BufferGraphicTemp.DrawString(MsgLoader.GetMsg(1876) & MyOutFormat((Pc.x - P1Click.x), dec_mis, 0) & " ; " & MsgLoader.GetMsg(1877) & MyOutFormat((Pc.y - P1Click.y), dec_mis, 0) & " ; " & MsgLoader.GetMsg(1878) & MyOutFormat((Pc.z - P1Click.z), dec_mis, 0), myfont, Brushes.Gray, 0, 0)
                                BufferGraphicTemp.ResetTransform()
                            End If
                        End If

                    Case "contornonc", "contornorc", "contornovc" _
                    , "contornont", "contornort", "contornovt" _
                    , "contornonp", "contornorp", "contornovp", "contornopart", "contornofabb" _
                    , "contornocorte", "contornostrad", "contornoh2o", MsgLoader.GetMsg(2479), MsgLoader.GetMsg(2502) 'Contorno entità generica
                        ' Segment i joins VettCoord(i) and VettCoord(i + 1) and is styled by
                        ' VettColTl(i). Example: NumVC 4 draws 3 segments with codes VettColTl(1)
                        ' to VettColTl(3).
                        If NumVC >= 2 Then
                            For contapunti = 1 To NumVC - 1
                                ' Codes 1 to 3 are solid lines in ColorTable(7), red and lime.
                                ' Codes 4 to 6 use the same colours with a dash pattern of 8 on, 8
                                ' off. Codes 7 to 9 use 2 on, 8 off. Code 10 is solid blue and
                                ' code 11 solid magenta. With pen width 1 the pattern is in
                                ' pixels. A code outside 1 to 11 keeps the pen from the previous
                                ' segment.
                                Select Case VettColTl(contapunti)
                                    Case 1
                                        myPen.Color = AppShared.GlobalColorTable.GlobalColorTable.ColorTable(7)
                                        myPen.DashStyle = Drawing2D.DashStyle.Solid
                                    Case 2
                                        myPen.Color = Color.Red
                                        myPen.DashStyle = Drawing2D.DashStyle.Solid
                                    Case 3
                                        myPen.Color = Color.Lime
                                        myPen.DashStyle = Drawing2D.DashStyle.Solid
                                    Case 4
                                        myPen.Color = AppShared.GlobalColorTable.GlobalColorTable.ColorTable(7)
                                        myPen.DashStyle = Drawing2D.DashStyle.Custom
                                        myPen.DashPattern = New Single() {8, 8}
                                    Case 5
                                        myPen.Color = Color.Red
                                        myPen.DashStyle = Drawing2D.DashStyle.Custom
                                        myPen.DashPattern = New Single() {8, 8}
                                    Case 6
                                        myPen.Color = Color.Lime
                                        myPen.DashStyle = Drawing2D.DashStyle.Custom
                                        myPen.DashPattern = New Single() {8, 8}
                                    Case 7
                                        myPen.Color = AppShared.GlobalColorTable.GlobalColorTable.ColorTable(7)
                                        myPen.DashStyle = Drawing2D.DashStyle.Custom
                                        myPen.DashPattern = New Single() {2, 8}
                                    Case 8
                                        myPen.Color = Color.Red
                                        myPen.DashStyle = Drawing2D.DashStyle.Custom
                                        myPen.DashPattern = New Single() {2, 8}
                                    Case 9
                                        myPen.Color = Color.Lime
                                        myPen.DashStyle = Drawing2D.DashStyle.Custom
                                        myPen.DashPattern = New Single() {2, 8}
                                    Case 10
                                        myPen.Color = Color.Blue
                                        myPen.DashStyle = Drawing2D.DashStyle.Solid
                                    Case 11
                                        myPen.Color = Color.Magenta
                                        myPen.DashStyle = Drawing2D.DashStyle.Solid
                                End Select
                                BufferGraphicTemp.DrawLine(myPen, RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, VettCoord(contapunti).x - OrigineVista3D.x, VettCoord(contapunti).y - OrigineVista3D.y, VettCoord(contapunti).z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, VettCoord(contapunti).x - OrigineVista3D.x, VettCoord(contapunti).y - OrigineVista3D.y, VettCoord(contapunti).z - OrigineVista3D.z)), _
                                                            RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, VettCoord(contapunti + 1).x - OrigineVista3D.x, VettCoord(contapunti + 1).y - OrigineVista3D.y, VettCoord(contapunti + 1).z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, VettCoord(contapunti + 1).x - OrigineVista3D.x, VettCoord(contapunti + 1).y - OrigineVista3D.y, VettCoord(contapunti + 1).z - OrigineVista3D.z)))
                            Next
                        End If
                        If VarCmdS = 3 Then
                            ' The pending segment from P1Click to Pc uses the same code table,
                            ' keyed by LocalVarInteger(0).
                            Select Case LocalVarInteger(0)
                                Case 1
                                    myPen.Color = AppShared.GlobalColorTable.GlobalColorTable.ColorTable(7)
                                    myPen.DashStyle = Drawing2D.DashStyle.Solid
                                Case 2
                                    myPen.Color = Color.Red
                                    myPen.DashStyle = Drawing2D.DashStyle.Solid
                                Case 3
                                    myPen.Color = Color.Lime
                                    myPen.DashStyle = Drawing2D.DashStyle.Solid
                                Case 4
                                    myPen.Color = AppShared.GlobalColorTable.GlobalColorTable.ColorTable(7)
                                    myPen.DashStyle = Drawing2D.DashStyle.Custom
                                    myPen.DashPattern = New Single() {8, 8}
                                Case 5
                                    myPen.Color = Color.Red
                                    myPen.DashStyle = Drawing2D.DashStyle.Custom
                                    myPen.DashPattern = New Single() {8, 8}
                                Case 6
                                    myPen.Color = Color.Lime
                                    myPen.DashStyle = Drawing2D.DashStyle.Custom
                                    myPen.DashPattern = New Single() {8, 8}
                                Case 7
                                    myPen.Color = AppShared.GlobalColorTable.GlobalColorTable.ColorTable(7)
                                    myPen.DashStyle = Drawing2D.DashStyle.Custom
                                    myPen.DashPattern = New Single() {2, 8}
                                Case 8
                                    myPen.Color = Color.Red
                                    myPen.DashStyle = Drawing2D.DashStyle.Custom
                                    myPen.DashPattern = New Single() {2, 8}
                                Case 9
                                    myPen.Color = Color.Lime
                                    myPen.DashStyle = Drawing2D.DashStyle.Custom
                                    myPen.DashPattern = New Single() {2, 8}
                                Case 10
                                    myPen.Color = Color.Blue
                                    myPen.DashStyle = Drawing2D.DashStyle.Solid
                                Case 11
                                    myPen.Color = Color.Magenta
                                    myPen.DashStyle = Drawing2D.DashStyle.Solid
                            End Select
                            BufferGraphicTemp.DrawLine(myPen, RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, P1Click.x - OrigineVista3D.x, P1Click.y - OrigineVista3D.y, P1Click.z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, P1Click.x - OrigineVista3D.x, P1Click.y - OrigineVista3D.y, P1Click.z - OrigineVista3D.z)), _
                                                       RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, Pc.x - OrigineVista3D.x, Pc.y - OrigineVista3D.y, Pc.z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, Pc.x - OrigineVista3D.x, Pc.y - OrigineVista3D.y, Pc.z - OrigineVista3D.z)))
                        End If
                    Case MsgLoader.GetMsg(1107) 'Ruota
                        If VarCmdS = 5 Then
                            myPenGrips.DashStyle = Drawing2D.DashStyle.Dash
                            If SimboloSnapTrovato = 0 Then
                                ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, Pc.x, Pc.y, Pc.z, 0)
                            End If
                            ' In step 5 DisegnoDinamicoRuotaCAD3D gets the two clicks, Pc and
                            ' LocalVarSingle(0), and a dashed line links P1Click to Pc.
                            Gr3D.DisegnoDinamicoRuotaCAD3D(BufferGraphicTemp, Pc.x, Pc.y, Pc.z, P1Click.x, P1Click.y, P1Click.z, P2Click.x, P2Click.y, P2Click.z, LocalVarSingle(0))
                            BufferGraphicTemp.DrawLine(myPenGrips, RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, P1Click.x - OrigineVista3D.x, P1Click.y - OrigineVista3D.y, P1Click.z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, P1Click.x - OrigineVista3D.x, P1Click.y - OrigineVista3D.y, P1Click.z - OrigineVista3D.z)), _
                                                            RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, Pc.x - OrigineVista3D.x, Pc.y - OrigineVista3D.y, Pc.z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, Pc.x - OrigineVista3D.x, Pc.y - OrigineVista3D.y, Pc.z - OrigineVista3D.z)))
                        End If
                    Case MsgLoader.GetMsg(1108) 'Specchia
                        If VarCmdS = 4 Then
                            myPenGrips.DashStyle = Drawing2D.DashStyle.Dash
                            If SimboloSnapTrovato = 0 Then
                                ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, Pc.x, Pc.y, Pc.z, 0)
                            End If
                            Gr3D.DisegnoDinamicoSpecchioCAD3D(BufferGraphicTemp, Pc.x, Pc.y, Pc.z, P1Click.x, P1Click.y, P1Click.z)
                            BufferGraphicTemp.DrawLine(myPenGrips, RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, P1Click.x - OrigineVista3D.x, P1Click.y - OrigineVista3D.y, P1Click.z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, P1Click.x - OrigineVista3D.x, P1Click.y - OrigineVista3D.y, P1Click.z - OrigineVista3D.z)), _
                                                       RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, Pc.x - OrigineVista3D.x, Pc.y - OrigineVista3D.y, Pc.z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, Pc.x - OrigineVista3D.x, Pc.y - OrigineVista3D.y, Pc.z - OrigineVista3D.z)))
                        End If
                    Case MsgLoader.GetMsg(1110), MsgLoader.GetMsg(896) 'Simmetria e traslazione
                        myPenGrips.DashStyle = Drawing2D.DashStyle.Dash
                        ' Steps 4 and 6 draw the dashed P1Click–Pc line. Steps 5 and 6 draw the
                        ' line VettCoord(1)–VettCoord(2), so step 6 shows both.
                        If VarCmdS = 4 Or VarCmdS = 6 Then
                            BufferGraphicTemp.DrawLine(myPenGrips, RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, P1Click.x - OrigineVista3D.x, P1Click.y - OrigineVista3D.y, P1Click.z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, P1Click.x - OrigineVista3D.x, P1Click.y - OrigineVista3D.y, P1Click.z - OrigineVista3D.z)), _
                                                       RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, Pc.x - OrigineVista3D.x, Pc.y - OrigineVista3D.y, Pc.z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, Pc.x - OrigineVista3D.x, Pc.y - OrigineVista3D.y, Pc.z - OrigineVista3D.z)))
                        End If
                        'eseguo e visualizzo
                        If VarCmdS = 5 Or VarCmdS = 6 Then
                            BufferGraphicTemp.DrawLine(myPenGrips, RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, VettCoord(1).x - OrigineVista3D.x, VettCoord(1).y - OrigineVista3D.y, VettCoord(1).z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, VettCoord(1).x - OrigineVista3D.x, VettCoord(1).y - OrigineVista3D.y, VettCoord(1).z - OrigineVista3D.z)), _
                                                       RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, VettCoord(2).x - OrigineVista3D.x, VettCoord(2).y - OrigineVista3D.y, VettCoord(2).z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, VettCoord(2).x - OrigineVista3D.x, VettCoord(2).y - OrigineVista3D.y, VettCoord(2).z - OrigineVista3D.z)))
                        End If
                    Case MsgLoader.GetMsg(2010), MsgLoader.GetMsg(1262), "rasterradd" 'Raddrizza immagine raster
                        If NumVC > 0 Then
                            myPen.Color = Color.Red
                            myPen.DashStyle = Drawing2D.DashStyle.Custom
                            myPen.DashPattern = New Single() {8, 8}
                            ' Each pair i is drawn as a red dashed line from CoordRelX/Y/Z(i) to
                            ' CoordAssX/Y/Z(i), with number i next to the first end and an orange
                            ' dot on the second. Step 4 draws pairs 1 to NumVC - 1, and steps 3, 5
                            ' and 6 draw all of them. Example: NumVC 3 in step 4 draws pairs 1 and
                            ' 2.
                            If VarCmdS = 4 Then
                                For contapunti = 1 To NumVC - 1
                                    BufferGraphicTemp.DrawLine(myPen, RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, CoordRelX(contapunti) - OrigineVista3D.x, CoordRelY(contapunti) - OrigineVista3D.y, CoordRelZ(contapunti) - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, CoordRelX(contapunti) - OrigineVista3D.x, CoordRelY(contapunti) - OrigineVista3D.y, CoordRelZ(contapunti) - OrigineVista3D.z)), _
                                                 RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, CoordAssX(contapunti) - OrigineVista3D.x, CoordAssY(contapunti) - OrigineVista3D.y, CoordAssZ(contapunti) - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, CoordAssX(contapunti) - OrigineVista3D.x, CoordAssY(contapunti) - OrigineVista3D.y, CoordAssZ(contapunti) - OrigineVista3D.z)))
                                    BufferGraphicTemp.DrawString(contapunti.ToString.Trim, myfont, Brushes.Red, RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, CoordRelX(contapunti) - OrigineVista3D.x, CoordRelY(contapunti) - OrigineVista3D.y, CoordRelZ(contapunti) - OrigineVista3D.z)) + 5, RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, CoordRelX(contapunti) - OrigineVista3D.x, CoordRelY(contapunti) - OrigineVista3D.y, CoordRelZ(contapunti) - OrigineVista3D.z)) + 2)
                                    ' The dot is 6 by 6 pixels, offset by 3 so it is centred on
                                    ' the projected point. The number label above sits 5 pixels
                                    ' right and 2 down.
                                    BufferGraphicTemp.FillEllipse(Brushes.Orange, RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, CoordAssX(contapunti) - OrigineVista3D.x, CoordAssY(contapunti) - OrigineVista3D.y, CoordAssZ(contapunti) - OrigineVista3D.z)) - 3, RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, CoordAssX(contapunti) - OrigineVista3D.x, CoordAssY(contapunti) - OrigineVista3D.y, CoordAssZ(contapunti) - OrigineVista3D.z)) - 3, 6, 6)
                                Next
                            ElseIf VarCmdS = 3 Or VarCmdS = 5 Or VarCmdS = 6 Then
                                For contapunti = 1 To NumVC
                                    BufferGraphicTemp.DrawLine(myPen, RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, CoordRelX(contapunti) - OrigineVista3D.x, CoordRelY(contapunti) - OrigineVista3D.y, CoordRelZ(contapunti) - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, CoordRelX(contapunti) - OrigineVista3D.x, CoordRelY(contapunti) - OrigineVista3D.y, CoordRelZ(contapunti) - OrigineVista3D.z)), _
                                                 RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, CoordAssX(contapunti) - OrigineVista3D.x, CoordAssY(contapunti) - OrigineVista3D.y, CoordAssZ(contapunti) - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, CoordAssX(contapunti) - OrigineVista3D.x, CoordAssY(contapunti) - OrigineVista3D.y, CoordAssZ(contapunti) - OrigineVista3D.z)))
                                    BufferGraphicTemp.DrawString(contapunti.ToString.Trim, myfont, Brushes.Red, RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, CoordRelX(contapunti) - OrigineVista3D.x, CoordRelY(contapunti) - OrigineVista3D.y, CoordRelZ(contapunti) - OrigineVista3D.z)) + 5, RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, CoordRelX(contapunti) - OrigineVista3D.x, CoordRelY(contapunti) - OrigineVista3D.y, CoordRelZ(contapunti) - OrigineVista3D.z)) + 2)
                                    BufferGraphicTemp.FillEllipse(Brushes.Orange, RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, CoordAssX(contapunti) - OrigineVista3D.x, CoordAssY(contapunti) - OrigineVista3D.y, CoordAssZ(contapunti) - OrigineVista3D.z)) - 3, RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, CoordAssX(contapunti) - OrigineVista3D.x, CoordAssY(contapunti) - OrigineVista3D.y, CoordAssZ(contapunti) - OrigineVista3D.z)) - 3, 6, 6)
                                Next
                            End If
                        End If
                        If VarCmdS = 4 Then
                            myPenGrips.DashStyle = Drawing2D.DashStyle.Dash
                            BufferGraphicTemp.DrawLine(myPenGrips, RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, P1Click.x - OrigineVista3D.x, P1Click.y - OrigineVista3D.y, P1Click.z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, P1Click.x - OrigineVista3D.x, P1Click.y - OrigineVista3D.y, P1Click.z - OrigineVista3D.z)), _
                                                       RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, Pc.x - OrigineVista3D.x, Pc.y - OrigineVista3D.y, Pc.z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, Pc.x - OrigineVista3D.x, Pc.y - OrigineVista3D.y, Pc.z - OrigineVista3D.z)))
                        End If
                    Case "nuvgeoref"
                        If NumVC > 0 Then
                            ' The resource bitmap is fetched each time this case runs and released
                            ' by Using when the block ends, so it is not kept between moves. Here
                            ' step 3 draws pairs 1 to NumVC - 1 and step 2 draws all of them.
                            Using ImgTarghet As Bitmap = My.Resources.targhet
                            myPen.Color = Color.Red
                            myPen.DashStyle = Drawing2D.DashStyle.Custom
                            myPen.DashPattern = New Single() {8, 8}
                            If VarCmdS = 3 Then
                                For contapunti = 1 To NumVC - 1
                                    BufferGraphicTemp.DrawLine(myPen, RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, CoordRelX(contapunti) - OrigineVista3D.x, CoordRelY(contapunti) - OrigineVista3D.y, CoordRelZ(contapunti) - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, CoordRelX(contapunti) - OrigineVista3D.x, CoordRelY(contapunti) - OrigineVista3D.y, CoordRelZ(contapunti) - OrigineVista3D.z)), _
                                                 RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, CoordAssX(contapunti) - OrigineVista3D.x, CoordAssY(contapunti) - OrigineVista3D.y, CoordAssZ(contapunti) - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, CoordAssX(contapunti) - OrigineVista3D.x, CoordAssY(contapunti) - OrigineVista3D.y, CoordAssZ(contapunti) - OrigineVista3D.z)))
                                    BufferGraphicTemp.DrawString(contapunti.ToString.Trim, myfont, Brushes.Red, RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, CoordRelX(contapunti) - OrigineVista3D.x, CoordRelY(contapunti) - OrigineVista3D.y, CoordRelZ(contapunti) - OrigineVista3D.z)) + 5, RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, CoordRelX(contapunti) - OrigineVista3D.x, CoordRelY(contapunti) - OrigineVista3D.y, CoordRelZ(contapunti) - OrigineVista3D.z)) + 2)
                                    BufferGraphicTemp.FillEllipse(Brushes.Orange, RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, CoordAssX(contapunti) - OrigineVista3D.x, CoordAssY(contapunti) - OrigineVista3D.y, CoordAssZ(contapunti) - OrigineVista3D.z)) - 3, RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, CoordAssX(contapunti) - OrigineVista3D.x, CoordAssY(contapunti) - OrigineVista3D.y, CoordAssZ(contapunti) - OrigineVista3D.z)) - 3, 6, 6)
                                    ' The image is placed 8 pixels up and to the left of the
                                    ' projected first point of each pair.
                                    BufferGraphicTemp.DrawImage(ImgTarghet, RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, CoordRelX(contapunti) - OrigineVista3D.x, CoordRelY(contapunti) - OrigineVista3D.y, CoordRelZ(contapunti) - OrigineVista3D.z)) - 8, RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, CoordRelX(contapunti) - OrigineVista3D.x, CoordRelY(contapunti) - OrigineVista3D.y, CoordRelZ(contapunti) - OrigineVista3D.z)) - 8)
                                Next
                            ElseIf VarCmdS = 2 Then
                                For contapunti = 1 To NumVC
                                    BufferGraphicTemp.DrawLine(myPen, RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, CoordRelX(contapunti) - OrigineVista3D.x, CoordRelY(contapunti) - OrigineVista3D.y, CoordRelZ(contapunti) - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, CoordRelX(contapunti) - OrigineVista3D.x, CoordRelY(contapunti) - OrigineVista3D.y, CoordRelZ(contapunti) - OrigineVista3D.z)), _
                                                 RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, CoordAssX(contapunti) - OrigineVista3D.x, CoordAssY(contapunti) - OrigineVista3D.y, CoordAssZ(contapunti) - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, CoordAssX(contapunti) - OrigineVista3D.x, CoordAssY(contapunti) - OrigineVista3D.y, CoordAssZ(contapunti) - OrigineVista3D.z)))
                                    BufferGraphicTemp.DrawString(contapunti.ToString.Trim, myfont, Brushes.Red, RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, CoordRelX(contapunti) - OrigineVista3D.x, CoordRelY(contapunti) - OrigineVista3D.y, CoordRelZ(contapunti) - OrigineVista3D.z)) + 5, RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, CoordRelX(contapunti) - OrigineVista3D.x, CoordRelY(contapunti) - OrigineVista3D.y, CoordRelZ(contapunti) - OrigineVista3D.z)) + 2)
                                    BufferGraphicTemp.FillEllipse(Brushes.Orange, RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, CoordAssX(contapunti) - OrigineVista3D.x, CoordAssY(contapunti) - OrigineVista3D.y, CoordAssZ(contapunti) - OrigineVista3D.z)) - 3, RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, CoordAssX(contapunti) - OrigineVista3D.x, CoordAssY(contapunti) - OrigineVista3D.y, CoordAssZ(contapunti) - OrigineVista3D.z)) - 3, 6, 6)
                                    BufferGraphicTemp.DrawImage(ImgTarghet, RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, CoordRelX(contapunti) - OrigineVista3D.x, CoordRelY(contapunti) - OrigineVista3D.y, CoordRelZ(contapunti) - OrigineVista3D.z)) - 8, RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, CoordRelX(contapunti) - OrigineVista3D.x, CoordRelY(contapunti) - OrigineVista3D.y, CoordRelZ(contapunti) - OrigineVista3D.z)) - 8)
                                Next
                            End If
                            End Using
                        End If
                        If VarCmdS = 3 Then
                            myPenGrips.DashStyle = Drawing2D.DashStyle.Dash
                            BufferGraphicTemp.DrawLine(myPenGrips, RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, P1Click.x - OrigineVista3D.x, P1Click.y - OrigineVista3D.y, P1Click.z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, P1Click.x - OrigineVista3D.x, P1Click.y - OrigineVista3D.y, P1Click.z - OrigineVista3D.z)), _
                                                       RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, Pc.x - OrigineVista3D.x, Pc.y - OrigineVista3D.y, Pc.z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, Pc.x - OrigineVista3D.x, Pc.y - OrigineVista3D.y, Pc.z - OrigineVista3D.z)))
                        End If
                    Case "nuvsposta", "dislincostr" 'Sposta punto
                        ' In step 3 only a dashed line from P1Click to the pointer is drawn.
                        If VarCmdS = 3 Then
                            myPenGrips.DashStyle = Drawing2D.DashStyle.Dash
                            BufferGraphicTemp.DrawLine(myPenGrips, RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, P1Click.x - OrigineVista3D.x, P1Click.y - OrigineVista3D.y, P1Click.z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, P1Click.x - OrigineVista3D.x, P1Click.y - OrigineVista3D.y, P1Click.z - OrigineVista3D.z)), _
                                                       RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, Pc.x - OrigineVista3D.x, Pc.y - OrigineVista3D.y, Pc.z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, Pc.x - OrigineVista3D.x, Pc.y - OrigineVista3D.y, Pc.z - OrigineVista3D.z)))
                        End If
                    Case MsgLoader.GetMsg(1122), "distpfmis", "distpftaf" 'Distanza e Distanza Punti Fissi
                        If VarCmdS = 2 Then
                            myPenGrips.DashStyle = Drawing2D.DashStyle.Dash
                            BufferGraphicTemp.DrawLine(myPenGrips, RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, P1Click.x - OrigineVista3D.x, P1Click.y - OrigineVista3D.y, P1Click.z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, P1Click.x - OrigineVista3D.x, P1Click.y - OrigineVista3D.y, P1Click.z - OrigineVista3D.z)), _
                                                       RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, Pc.x - OrigineVista3D.x, Pc.y - OrigineVista3D.y, Pc.z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, Pc.x - OrigineVista3D.x, Pc.y - OrigineVista3D.y, Pc.z - OrigineVista3D.z)))
                            If InfoCursore = 1 Or InfoCursore = 4 Or InfoCursore = 5 Or InfoCursore = 6 Then

                                BufferGraphicTemp.TranslateTransform(RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, P1Click.x - OrigineVista3D.x + ((Pc.x - P1Click.x) / 2), P1Click.y - OrigineVista3D.y + ((Pc.y - P1Click.y) / 2), P1Click.z - OrigineVista3D.z + ((Pc.z - P1Click.z) / 2))), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, P1Click.x - OrigineVista3D.x + ((Pc.x - P1Click.x) / 2), P1Click.y - OrigineVista3D.y + ((Pc.y - P1Click.y) / 2), P1Click.z - OrigineVista3D.z + ((Pc.z - P1Click.z) / 2))))
                                az = From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, Pc.x - OrigineVista3D.x, Pc.y - OrigineVista3D.y, Pc.z - OrigineVista3D.z) - From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, P1Click.x - OrigineVista3D.x, P1Click.y - OrigineVista3D.y, P1Click.z - OrigineVista3D.z)
                                bd = From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, Pc.x - OrigineVista3D.x, Pc.y - OrigineVista3D.y, Pc.z - OrigineVista3D.z) - From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, P1Click.x - OrigineVista3D.x, P1Click.y - OrigineVista3D.y, P1Click.z - OrigineVista3D.z)
                                Azimut(az, bd, be)
                                AzimutToDirez(be)
                                If be >= (Math.PI / 2) And be <= (Math.PI * 1.5) Then
                                    BufferGraphicTemp.RotateTransform(CSng((be - Math.PI) * 180 / Math.PI))
                                Else
                                    BufferGraphicTemp.RotateTransform(CSng(be * 180 / Math.PI))
                                End If
                                ' The distance label uses the full 3D length, like the line
                                ' commands.
                                BufferGraphicTemp.DrawString(MsgLoader.GetMsg(1873) & MyOutFormat(Math.Sqrt((Pc.x - P1Click.x) ^ 2 + (Pc.y - P1Click.y) ^ 2 + (Pc.z - P1Click.z) ^ 2), dec_mis, 0), myfont, Brushes.Gray, 0, 0)
                                BufferGraphicTemp.ResetTransform()
                            End If
                        End If
                    Case MsgLoader.GetMsg(1123) 'Distanza Punto-Entità
                        If VarCmdS = 2 Then
                            myPenGrips.DashStyle = Drawing2D.DashStyle.Dash
                            BufferGraphicTemp.DrawLine(myPenGrips, RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, P1Click.x - OrigineVista3D.x, P1Click.y - OrigineVista3D.y, P1Click.z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, P1Click.x - OrigineVista3D.x, P1Click.y - OrigineVista3D.y, P1Click.z - OrigineVista3D.z)), _
                                                       RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, Pc.x - OrigineVista3D.x, Pc.y - OrigineVista3D.y, Pc.z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, Pc.x - OrigineVista3D.x, Pc.y - OrigineVista3D.y, Pc.z - OrigineVista3D.z)))
                        End If
                        If VarCmdS = 3 Then
                            myPenGrips.DashStyle = Drawing2D.DashStyle.Dash
                            BufferGraphicTemp.DrawLine(myPenGrips, RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, P1Click.x - OrigineVista3D.x, P1Click.y - OrigineVista3D.y, P1Click.z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, P1Click.x - OrigineVista3D.x, P1Click.y - OrigineVista3D.y, P1Click.z - OrigineVista3D.z)), _
                                                       RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, P2Click.x - OrigineVista3D.x, P2Click.y - OrigineVista3D.y, P2Click.z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, P2Click.x - OrigineVista3D.x, P2Click.y - OrigineVista3D.y, P2Click.z - OrigineVista3D.z)))
                            BufferGraphicTemp.DrawLine(myPenGrips, RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, P2Click.x - OrigineVista3D.x, P2Click.y - OrigineVista3D.y, P2Click.z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, P2Click.x - OrigineVista3D.x, P2Click.y - OrigineVista3D.y, P2Click.z - OrigineVista3D.z)), _
                                                       RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, Pc.x - OrigineVista3D.x, Pc.y - OrigineVista3D.y, Pc.z - OrigineVista3D.z)), RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, Pc.x - OrigineVista3D.x, Pc.y - OrigineVista3D.y, Pc.z - OrigineVista3D.z)))
                        End If
                    Case MsgLoader.GetMsg(1306), MsgLoader.GetMsg(1307), MsgLoader.GetMsg(1308) _
                    , MsgLoader.GetMsg(1309), MsgLoader.GetMsg(1310), MsgLoader.GetMsg(1345) _
                    , MsgLoader.GetMsg(1346), MsgLoader.GetMsg(1347), MsgLoader.GetMsg(1348) _
                    , MsgLoader.GetMsg(1349)
                        ' From step 2 on, every point collected in VettCoord is marked with a blue
                        ' dot 10 pixels wide, centred by the 5-pixel offset.
                        If VarCmdS > 1 Then
                            'segno punti acquisiti
                            For contapunti = 1 To NumVC
                                BufferGraphicTemp.FillEllipse(Brushes.Blue, RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, VettCoord(contapunti).x - OrigineVista3D.x, VettCoord(contapunti).y - OrigineVista3D.y, VettCoord(contapunti).z - OrigineVista3D.z)) - 5, RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, VettCoord(contapunti).x - OrigineVista3D.x, VettCoord(contapunti).y - OrigineVista3D.y, VettCoord(contapunti).z - OrigineVista3D.z)) - 5, 10, 10)
                            Next
                        End If
                        If VarCmdS = 10 Then 'modifica coordinate puntuali
                            ' In step 10 P1Click is marked with a 12-pixel coral dot.
                            BufferGraphicTemp.FillEllipse(Brushes.Coral, RealToScreenX3D(From3Dto2DX(DistPtoVis, seno, vsen, coseno, vcos, P1Click.x - OrigineVista3D.x, P1Click.y - OrigineVista3D.y, P1Click.z - OrigineVista3D.z)) - 6, RealToScreenY3D(From3Dto2DY(DistPtoVis, seno, vsen, coseno, vcos, P1Click.x - OrigineVista3D.x, P1Click.y - OrigineVista3D.y, P1Click.z - OrigineVista3D.z)) - 6, 12, 12)
                        End If
                End Select
            Catch ex As OverflowException
                ' An OverflowException anywhere in the previews ends the event without a message.
                ' The objects are released and no new frame is copied to the control, and the zoom
                ' window and focus steps are skipped too.
                myPen.Dispose()
                myfont.Dispose()
                myBrushSel.Dispose()
                myPenSel.Dispose()
                myPenGrips.Dispose()
                Gr3D = Nothing
                Exit Sub
            Catch ex As Exception
                ' Any other exception is reported with messages 1879 and 458 plus its text. The
                ' handler then continues with the copy, zoom window and disposal, so a repeated
                ' failure shows a box on each move that raises it.
                MessageBox.Show(MsgLoader.GetMsg(1879) & vbCrLf & ex.Message, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
            Gr3D = Nothing

        End If

        ' This copies BufferBitmapTemp onto the control through a Graphics created for this call
        ' only. It is skipped when the bitmap is Nothing.
        If Not BufferBitmapTemp Is Nothing Then
            Using GrPic As Graphics = PicCAD3D.CreateGraphics()
                GrPic.DrawImage(BufferBitmapTemp, 0, 0)
            End Using
        End If

        ' When FinestraZoom is set, the zoom window is updated at the pointer after the main copy.
        If FinestraZoom Then
            FinestraDiZoom(e.X, e.Y)
        End If

        ' Release of the objects created after RefreshScreen on the normal path. Every other exit
        ' path has its own release above.
        myPen.Dispose()
        myfont.Dispose()
        myBrushSel.Dispose()
        myPenSel.Dispose()
        myPenGrips.Dispose()

        ' Keyboard focus is given back to the 3D view on every move that reaches the end.
        PicCAD3D.Focus()

    End Sub


End Class

' Handles commands that reach the main form from outside its normal command line, working on the
' view and command state that the form's other code shares: the MinX/MaxX/MinY/MaxY extents, their
' 3D counterparts, the VarCmdS step counter and the prompt label. Print limits are collected over
' two successive entries, each passed through EstraiCoordinate, and the result is written into the
' print dialog. A magnified square of the off-screen bitmap is copied into a zoom box, and an
' overview window is opened or closed using the current view extents. Numeric command codes either
' act at once or only set VarCmdS so that the next entry is handled as that step, and most changes
' to the extents end with RigeneraGrafica.
Imports stdole
Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports System.Math
Imports System.Drawing.Drawing2D
Imports System.Data.OleDb
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports System.Data.SqlClient

Partial Public Class rito
    Inherits RibbonForm

    ''' <summary>
    ''' Runs on each entry while the print-limit command is active; VarCmdS 1 waits for the first
    ''' corner and VarCmdS 2 waits for the opposite corner.
    ''' </summary>
    Private Sub LimitiStampa(ByVal StriCmd As String)

        Dim Pnt As CubeDoc.Types.co3d
        Dim TipoPnt As Short
        Dim Lunghez As Double
        Dim Ang As String

        'DEFINISCE I LIMITI DI STAMPA
        If VarCmdS = 1 Then
            ' A valid first point is kept in P1Click and the step moves to 2; invalid input leaves
            ' the step unchanged, so the user can simply retry.
            If EstraiCoordinate(StriCmd, Pnt, TipoPnt, 0, "") = True Then
                P1Click = Pnt
                VarCmdS = 2
                LblIstruz.Text = MsgLoader.GetMsg(431)
            End If
        ElseIf VarCmdS = 2 Then
            If EstraiCoordinate(StriCmd, Pnt, TipoPnt, 0, "") = True Then
                If TipoPnt = 0 Then
                    ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, Pnt.x, Pnt.y, Pnt.z, 0)
                End If
                ' Coincident corners would give a zero-size area, so a warning is shown and the
                ' step stays at 2 to wait for another point.
                If fCAD.PuntiCoincidenti(P1Click.x, P1Click.y, Pnt.x, Pnt.y) = True Then
                    MessageBox.Show(MsgLoader.GetMsg(490), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Else
                    ' Corners are sorted so that the minimum is never above the maximum, whatever
                    ' order they were picked in; for example, first (10,5) and second (2,8) give
                    ' MinX 2, MaxX 10, MinY 5, MaxY 8.
                    If Pnt.x < P1Click.x Then
                        MinX = Pnt.x
                        MaxX = P1Click.x
                    Else
                        MaxX = Pnt.x
                        MinX = P1Click.x
                    End If
                    If Pnt.y < P1Click.y Then
                        MinY = Pnt.y
                        MaxY = P1Click.y
                    Else
                        MaxY = Pnt.y
                        MinY = P1Click.y
                    End If
                    ' The command ends here, so both the active command and its remembered copy
                    ' are cleared and the next entry starts with no command.
                    VarCmdP = ""
                    VarCmdS = 0
                    VarCmdOpDef = ""
                    LblIstruz.Text = MsgLoader.GetMsg(124)
                    RigaComando.Text = ""
                    VarCmdPMem = ""
                    VarCmdSMem = 0
                    IstruzMem = ""
                    VarCmdOpDefMem = 0
                    CmdTrasp = False
                    TipoGrips = 0
                    MemIdSel = 0
                    ' The limits are formatted with dec_coord decimals into the print form, which
                    ' is then shown modally.
                    frm_stampa.txt_maxX.Text = MyOutFormat(MaxX, dec_coord, 0)
                    frm_stampa.txt_minX.Text = MyOutFormat(MinX, dec_coord, 0)
                    frm_stampa.txt_maxY.Text = MyOutFormat(MaxY, dec_coord, 0)
                    frm_stampa.txt_minY.Text = MyOutFormat(MinY, dec_coord, 0)
                    frm_stampa.ShowDialog()
                End If
            End If
        End If

    End Sub

    Private Sub FinestraDiZoom(ByVal PosMouseX As Single, ByVal PosMouseY As Single)

        Dim DestZoomRect As Rectangle
        Dim SourceZoomRect As Rectangle
        Dim ZinXY As Short

        ' ZinXY is half the side of the source square, taken from the zoom window's trackbar.
        ZinXY = frm_ZoomFin.TrakZoom.Value

        ' These four checks keep the source square inside the bitmap; for example, with ZinXY 20 a
        ' mouse X of 5 becomes 20, so the source covers pixels 0 to 40.
        If PosMouseX < ZinXY Then
            PosMouseX = ZinXY
        End If

        If PosMouseY < ZinXY Then
            PosMouseY = ZinXY
        End If

        If PosMouseX > BufferBitmapTemp.Width - ZinXY Then
            PosMouseX = BufferBitmapTemp.Width - ZinXY
        End If

        If PosMouseY > BufferBitmapTemp.Height - ZinXY Then
            PosMouseY = BufferBitmapTemp.Height - ZinXY
        End If

        SourceZoomRect.X = PosMouseX - ZinXY
        SourceZoomRect.Y = PosMouseY - ZinXY
        ' The square of side 2*ZinXY is stretched to 200x200, so the magnification is 100/ZinXY;
        ' ZinXY 20 gives 5x.
        SourceZoomRect.Width = ZinXY * 2
        SourceZoomRect.Height = ZinXY * 2

        DestZoomRect.X = 0
        DestZoomRect.Y = 0
        DestZoomRect.Width = 200
        DestZoomRect.Height = 200

        Using GrZoom As Graphics = frm_ZoomFin.PicZoom.CreateGraphics()
            GrZoom.DrawImage(BufferBitmapTemp, DestZoomRect, SourceZoomRect, GraphicsUnit.Pixel)
        End Using

    End Sub

    Private Sub AttivaVistaPanoramica()

        ' An open overview is closed and disposed; otherwise it is sized, placed and seeded with
        ' the current view before being shown.
        If VistaPanoramica Then
            frm_vistapanor.Close()
            frm_vistapanor.Dispose()
        Else
            frm_vistapanor.Size = My.Settings.VPanorSize
            ' A saved location of (0,0) counts as unset, and the window is then placed at the
            ' top-right corner of the plan canvas.
            If My.Settings.VPanorLocation.X = 0 And My.Settings.VPanorLocation.Y = 0 Then
                frm_vistapanor.Location = PicCADPiantaCont.PointToScreen(New Point(PicCADPiantaCont.Width - frm_vistapanor.Width, 0))
            Else
                frm_vistapanor.Location = My.Settings.VPanorLocation
            End If
            If ThpFinCAD = CAD_PIANTA Then
                'Vista in Pianta
                frm_vistapanor.MinRiqX = ScreenToRealX(0)
                frm_vistapanor.MinRiqY = ScreenToRealY(FinY)
                frm_vistapanor.MaxRiqX = ScreenToRealX(FinX)
                frm_vistapanor.MaxRiqY = ScreenToRealY(0)
                frm_vistapanor.Show(Me)
                ' DoEvents lets the newly shown window process its pending messages before
                ' DisegnaVistaPanoramica draws into it.
                Application.DoEvents()
                frm_vistapanor.DisegnaVistaPanoramica(True)
            ElseIf ThpFinCAD = CAD_3D Then
                frm_vistapanor.MinRiqX = ScreenToRealX3D(0)
                frm_vistapanor.MinRiqY = ScreenToRealY3D(FinY3D)
                frm_vistapanor.MaxRiqX = ScreenToRealX3D(FinX3D)
                frm_vistapanor.MaxRiqY = ScreenToRealY3D(0)
                ' In 3D the camera distance, angles, origin and elevation are copied as well, so
                ' the overview can project the same view.
                frm_vistapanor.DistPtoVis = DistPtoVis
                frm_vistapanor.AngOriz = AngOriz
                frm_vistapanor.AngVert = AngVert
                frm_vistapanor.OrigineVista3DX = OrigineVista3D.x
                frm_vistapanor.OrigineVista3DY = OrigineVista3D.y
                frm_vistapanor.OrigineVista3DZ = OrigineVista3D.z
                frm_vistapanor.Elevazione = Elevazione
                frm_vistapanor.Show(Me)
                Application.DoEvents()
                frm_vistapanor.DisegnaVistaPanoramica(True)
            Else
                ' Any other view type has no overview, so only a warning is shown.
                MessageBox.Show(MsgLoader.GetMsg(2362), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End If

    End Sub

    ''' <summary>
    ''' idEnt carries the numeric argument for the codes that need one: the scale for 23 and the
    ''' buffer for 25.
    ''' </summary>
    Public Sub ExternalCommand(ByVal Comando As Short, Optional ByVal idEnt As Integer = Nothing)

        Dim DeltaX As Double
        Dim DeltaY As Double

        'Attenzione: i comandi dall'1 al 7 vengono utilizzati in METRICA VECCHIA come subcomandi
        '            utilizzare il range 8-17

        Select Case Comando

            Case 1  'STAMPA DA METRICA VECCHIA
                InviaComando(MsgLoader.GetMsg(491), True)

            Case 2  'Listlayr
                PopolaListaLayer()

            Case 3  'IMPORTA DXF
                InviaComando(MsgLoader.GetMsg(1096), True)

            Case 4  'ElabDB
                ElaboraTuttiContorni()

            Case 5  'ResetDB
                AggiornaAutoGestioneProgetto()

            Case 6  'LISTA LAYER DA METRICA VECCHIA

            Case 7  'RIGENERA
                RigeneraGrafica(False)

            Case 8  'TP
                ' Codes 8 to 17 only set VarCmdS to 2 through 11 and show prompt 432; the work is
                ' done when the next entry is processed at that step.
                VarCmdS = 2
                LblIstruz.Text = MsgLoader.GetMsg(432)

            Case 9  'QU
                VarCmdS = 3
                LblIstruz.Text = MsgLoader.GetMsg(432)

            Case 10  'X2
                VarCmdS = 4
                LblIstruz.Text = MsgLoader.GetMsg(432)

            Case 11  'X1
                VarCmdS = 5
                LblIstruz.Text = MsgLoader.GetMsg(432)

            Case 12  'RO
                VarCmdS = 6
                LblIstruz.Text = MsgLoader.GetMsg(432)

            Case 13  'LA
                VarCmdS = 7
                LblIstruz.Text = MsgLoader.GetMsg(432)

            Case 14  'RT
                VarCmdS = 8
                LblIstruz.Text = MsgLoader.GetMsg(432)

            Case 15  'LR
                VarCmdS = 9
                LblIstruz.Text = MsgLoader.GetMsg(432)

            Case 16  'AP
                VarCmdS = 10
                LblIstruz.Text = MsgLoader.GetMsg(432)

            Case 17  'DE
                VarCmdS = 11
                LblIstruz.Text = MsgLoader.GetMsg(432)

            Case 21 'CANCELLA
                ' The current command is reset before the graphics are regenerated, so the redraw
                ' shows no command in progress.
                ResettaComandi()
                RigeneraGrafica(False)

            Case 22  'RIPRISTINA OGGETTI CANCELLATI

            Case 23  'SCALA
                ' idEnt is the scale denominator; 100 shows "1:100" and sets CharFact to
                ' 100*UniMisDist before the redraw.
                ScalaPianta = Val(idEnt)
                ListScale.Text = "1:" & ScalaPianta.ToString.Trim
                CharFact = ScalaPianta * UniMisDist
                RigeneraGrafica(False)

            Case 24  'ELIMINA OGGETTI DEL LAYER CORRENTE

            Case 25  'SALVA PIANO
                UpgradeBuffer(idEnt)

            Case 26  'RIPRISTINA PIANO

            Case 27  'ELIMINA ENTITA' SELEZIONATA

            Case 28 'PAN VISTA PANORAMICA
                ' Panning moves both edges by the same delta, so the window size stays the same;
                ' for example, dxVP 5 turns MinX 0 and MaxX 100 into -5 and 95.
                MinX = MinX - frm_vistapanor.dxVP
                MaxX = MaxX - frm_vistapanor.dxVP
                MinY = MinY - frm_vistapanor.dyVP
                MaxY = MaxY - frm_vistapanor.dyVP
                RigeneraGrafica(False)

            Case 29 'ZOOM VISTA PANORAMICA
                ' Zooming replaces the extents, so FattoreGraficaPianta recomputes the drawing
                ' factor before the redraw; panning leaves the size unchanged and skips this step.
                MinX = frm_vistapanor.MinXZoom
                MaxX = frm_vistapanor.MaxXZoom
                MinY = frm_vistapanor.MinYZoom
                MaxY = frm_vistapanor.MaxYZoom
                FattoreGraficaPianta()
                RigeneraGrafica(False)

            Case 30 'PAN VISTA PANORMICA 3D
                ' The same pan as code 28, applied to the 3D extents.
                MinX3D = MinX3D - frm_vistapanor.dxVP
                MaxX3D = MaxX3D - frm_vistapanor.dxVP
                MinY3D = MinY3D - frm_vistapanor.dyVP
                MaxY3D = MaxY3D - frm_vistapanor.dyVP
                RigeneraGrafica(False)

            Case 31 'ZOOM VISTA PANORMICA 3D
                ' The same zoom as code 29 for the 3D extents, with FattoreGraficaVista3D
                ' recomputing the 3D factor.
                MinX3D = frm_vistapanor.MinXZoom
                MaxX3D = frm_vistapanor.MaxXZoom
                MinY3D = frm_vistapanor.MinYZoom
                MaxY3D = frm_vistapanor.MaxYZoom
                FattoreGraficaVista3D()
                RigeneraGrafica(False)

        End Select

    End Sub

End Class

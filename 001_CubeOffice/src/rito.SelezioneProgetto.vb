' Drives the rito form's project tree: a click on a node either selects the matching drawing item
' or zooms the view to it, depending on which of two toolbar toggles is checked, and a
' double-click on a point node makes it the only selected point. Node names hold a leading type
' prefix such as "pts", "cpprc" or "dem;" followed by semicolon-separated indexes. Each handler
' splits the name with estrai and reads the indexes back from StrEstr. Selection, zoom and DEM
' actions all change shared form state (the active document, VarCmdP, view bounds, scale factors
' and the ThpDEM array) and finish by redrawing through UpgradeWindowsBitmap or RigeneraGrafica.
' The file also holds the EMP preview, whose path is kept in a temp file, the re-docking of the
' project toolbars on double-click and the custom header painting of the tools tab.
Imports CubeDoc
Imports CubeDoc.Types
Imports AppShared
Imports System.IO
Imports System.Text
Imports CubeDoc.Shared
Imports Pregeo1060

Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm

    ''' <summary>
    ''' The two toggles are tested separately, so with both checked a single click first selects the
    ''' item and then zooms to it, in that order.
    ''' </summary>
    Private Sub TreeProject_NodeMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles TreeProject.NodeMouseClick
        If tbSelGestProgetto.Checked = True Then SelezioneDaGestioneProgetto(e)
        If tbZoomGestProgetto.Checked = True Then ZoomDaGestioneProgetto(e)
    End Sub

    ''' <summary>
    ''' Only point nodes react here: the name must start with "pts" and split into exactly two
    ''' fields. With no active document, another node type or a point on a hidden layer, nothing
    ''' changes and no command is sent.
    ''' </summary>
    Private Sub TreeProject_NodeMouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles TreeProject.NodeMouseDoubleClick
        Dim myDoc As CubeDocument = getActiveDocument()
        If Not IsNothing(myDoc) Then
            Dim Strati As CubeLayers = myDoc.GetLayers
            Dim PtiTopo As CubePuntiTopo = myDoc.GetPuntiTopo
            If e.Node.Name.StartsWith("pts") Then
                ' estrai returns the number of ";"-separated fields, and the fields are then read
                ' from StrEstr, so a count of 2 means the point index sits in StrEstr(1).
                Dim n As Integer = estrai(";", e.Node.Name)
                If n = 2 Then
                    'punto topografico
                    Dim IndPto As Integer = Convert.ToInt32(StrEstr(1))
                    Dim pt As CubeDoc.CubePuntoTopo = PtiTopo.PointByIndex(IndPto)
                    If Strati.LayerByIndex(pt.Layer).visibile = True Then
                        ' Unlike the single-click path, which only adds to the selection, this
                        ' clears every other point first, so the double-clicked point ends up as
                        ' the only selected one.
                        PtiTopo.UnselectAll()
                        pt.Sel = True
                        EvidenziaPuntoTopo(IndPto)
                        ' The bitmap is refreshed before the command is sent, so the highlight is
                        ' already on screen when the command runs.
                        UpgradeWindowsBitmap()
                        InviaComando(MsgLoader.GetMsg(1248), True)
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Tests the node name against each prefix group in turn. Every case that acts ends with Exit
    ''' Sub, so at most one group runs. A point or contour whose layer is hidden falls through the
    ''' remaining tests, and none of their prefixes match, so nothing is selected. Selection here
    ''' adds to any existing selection, because nothing is unselected first.
    ''' </summary>
    Private Sub SelezioneDaGestioneProgetto(ByRef e As System.Windows.Forms.TreeNodeMouseClickEventArgs)
        Dim myDoc As CubeDocument = getActiveDocument()
        Dim Strati As CubeLayers = myDoc.GetLayers
        Dim PtiTopo As CubePuntiTopo = myDoc.GetPuntiTopo
        Dim Contorni As CubeContorni = myDoc.GetContorni
        ' Resets the tree's selected-node image to the first entry of its image list before any
        ' branch runs.
        TreeProject.SelectedImageIndex = 0
        If e.Node.Name.StartsWith("pts") Then
            Dim n As Integer = estrai(";", e.Node.Name)
            ' A "pts" name with two fields holds the point index in its second field.
            If n = 2 Then
                'punto topografico
                Dim IndPto As Integer = Convert.ToInt32(StrEstr(1))
                Dim pt As CubeDoc.CubePuntoTopo = PtiTopo.PointByIndex(IndPto)
                ' Points on hidden layers are left alone, so a click cannot select something that
                ' is not drawn.
                If Strati.LayerByIndex(pt.Layer).visibile = True Then
                    pt.Sel = True
                    EvidenziaPuntoTopo(IndPto)
                    ' The extra PuntiNotevoliPuntoTopo pass on BufferGraphicPianta runs only while
                    ' VarCmdP is empty. When VarCmdP holds a value, the point is still selected
                    ' and highlighted but this step is skipped.
                    If VarCmdP = "" Then
                        PuntiNotevoliPuntoTopo(IndPto, BufferGraphicPianta)
                    End If
                    UpgradeWindowsBitmap()
                    Exit Sub
                End If
            End If
        End If
        ' "cpprc" names come in two shapes. Two fields select a contour whose index is in
        ' StrEstr(1). Three fields select a point whose index is in StrEstr(2), which is then
        ' handled the same way as a "pts" node.
        If e.Node.Name.StartsWith("cpprc") Then
            Dim n As Integer = estrai(";", e.Node.Name)
            If n = 2 Then
                'contorno
                Dim ind As Integer = Convert.ToInt32(StrEstr(1))
                Dim pt As CubeDoc.CubePuntoTopo = PtiTopo.PointByIndex(ind)
                If Strati.LayerByIndex(pt.Layer).visibile = True Then
                    Contorni.ContornoByIndex(ind).Sel = True
                    EvidenziaContorno(ind)
                    UpgradeWindowsBitmap()
                    Exit Sub
                End If
            ElseIf n = 3 Then
                'punto topografico
                Dim IndPto As Integer = Convert.ToInt32(StrEstr(2))
                Dim pt As CubeDoc.CubePuntoTopo = PtiTopo.PointByIndex(IndPto)
                If Strati.LayerByIndex(pt.Layer).visibile = True Then
                    pt.Sel = True
                    EvidenziaPuntoTopo(IndPto)
                    If VarCmdP = "" Then
                        PuntiNotevoliPuntoTopo(IndPto, BufferGraphicPianta)
                    End If
                    UpgradeWindowsBitmap()
                    Exit Sub
                End If
            End If
        End If
        ' All six "cped…" prefixes share one handler with the same two-field contour and
        ' three-field point layout as "cpprc".
        If e.Node.Name.StartsWith("cpedp") Or e.Node.Name.StartsWith("cpedf") Or _
            e.Node.Name.StartsWith("cpedi") Or e.Node.Name.StartsWith("cpeda") Or _
            e.Node.Name.StartsWith("cpeds") Or e.Node.Name.StartsWith("cpedl") Then
            Dim n As Integer = estrai(";", e.Node.Name)
            If n = 2 Then
                'contorno
                Dim ind As Integer = Convert.ToInt32(StrEstr(1))
                Dim pt As CubeDoc.CubePuntoTopo = PtiTopo.PointByIndex(ind)
                If Strati.LayerByIndex(pt.Layer).visibile = True Then
                    Contorni.ContornoByIndex(ind).Sel = True
                    EvidenziaContorno(ind)
                    UpgradeWindowsBitmap()
                    Exit Sub
                End If
            ElseIf n = 3 Then
                'punto topografico
                Dim IndPto As Integer = Convert.ToInt32(StrEstr(2))
                Dim pt As CubeDoc.CubePuntoTopo = PtiTopo.PointByIndex(IndPto)
                If Strati.LayerByIndex(pt.Layer).visibile = True Then
                    pt.Sel = True
                    EvidenziaPuntoTopo(IndPto)
                    If VarCmdP = "" Then
                        PuntiNotevoliPuntoTopo(IndPto, BufferGraphicPianta)
                    End If
                    UpgradeWindowsBitmap()
                    Exit Sub
                End If
            End If
        End If
        ' "cpdtv" and "cpdte" follow the same two- or three-field layout as the groups above.
        If e.Node.Name.StartsWith("cpdtv") Or e.Node.Name.StartsWith("cpdte") Then
            Dim n As Integer = estrai(";", e.Node.Name)
            If n = 2 Then
                'contorno
                Dim ind As Integer = Convert.ToInt32(StrEstr(1))
                Dim pt As CubeDoc.CubePuntoTopo = PtiTopo.PointByIndex(ind)
                If Strati.LayerByIndex(pt.Layer).visibile = True Then
                    Contorni.ContornoByIndex(ind).Sel = True
                    EvidenziaContorno(ind)
                    UpgradeWindowsBitmap()
                    Exit Sub
                End If
            ElseIf n = 3 Then
                'punto topografico
                Dim IndPto As Integer = Convert.ToInt32(StrEstr(2))
                Dim pt As CubeDoc.CubePuntoTopo = PtiTopo.PointByIndex(IndPto)
                If Strati.LayerByIndex(pt.Layer).visibile = True Then
                    pt.Sel = True
                    EvidenziaPuntoTopo(IndPto)
                    If VarCmdP = "" Then
                        PuntiNotevoliPuntoTopo(IndPto, BufferGraphicPianta)
                    End If
                    UpgradeWindowsBitmap()
                    Exit Sub
                End If
            End If
        End If
        ' These three nodes are matched by their whole name and carry no index. Each one starts
        ' its own action: a command, the VisionaDittaEDM view or the EMP preview.
        If e.Node.Name = "dpreltec" Then
            InviaComando("pregeorel", True)
        End If
        If e.Node.Name = "dpditta" Then
            VisionaDittaEDM()
        End If
        If e.Node.Name = "dpemp" Then
            AnteprimaEMP()
        End If
        ' DEM nodes carry the index into the ThpDEM array in their second field.
        If e.Node.Name.StartsWith("dem;") Then
            Dim n As Integer = estrai(";", e.Node.Name)
            If n = 2 Then
                'DEM
                Dim ind As Integer = Val(StrEstr(1))
                If ThpDEM(ind).Caricato = False Then
                    ' For a DEM that is not loaded, the user must first confirm. Any answer other
                    ' than Yes leaves the method with nothing changed.
                    If MessageBox.Show(MsgLoader.GetMsg(2466), MsgLoader.GetMsg(2467), MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> Windows.Forms.DialogResult.Yes Then Exit Sub
                    ' If the file recorded in FileTDE still exists, it is reloaded from there.
                    ' Otherwise the user is asked whether to browse for a replacement.
                    If IO.File.Exists(ThpDEM(ind).FileTDE) Then
                        Cursor.Current = Cursors.WaitCursor
                        Dim myInOutData As New InOutData
                        myInOutData.CaricaDEM(ind, ThpDEM(ind).FileTDE)
                        InviaComando(MsgLoader.GetMsg(1088), True)
                        Cursor.Current = Cursors.Default
                    Else
                        If MessageBox.Show(MsgLoader.GetMsg(2468), MsgLoader.GetMsg(458), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                            Dim NomeFileDEM As String
                            Dim myOFD As New OpenFileDialog
                            myOFD.FileName = ""
                            ' The filter shows a message text plus the product name, read from the
                            ' registry key "nomeprg" under section "generale" with NomeProdotto as
                            ' the fallback, and accepts only *.tde files.
                            myOFD.Filter = MsgLoader.GetMsg(1864) & " " & GetSetting(ChiaveRegistroN, "generale", "nomeprg", NomeProdotto) & " (tde)|*.tde"
                            If myOFD.ShowDialog() = Windows.Forms.DialogResult.OK Then
                                NomeFileDEM = myOFD.FileName
                                Cursor.Current = Cursors.WaitCursor
                                Dim myInOutData As New InOutData
                                myInOutData.CaricaDEM(ind, NomeFileDEM)
                                ' FileTDE is updated only after CaricaDEM returns, so the entry
                                ' points at the file just loaded.
                                ThpDEM(ind).FileTDE = NomeFileDEM
                                Cursor.Current = Cursors.Default
                            End If
                            ' The dialog is disposed whether the user pressed OK or cancelled.
                            myOFD.Dispose()
                        Else
                            ' Declining to browse clears the DEM entry. The name is emptied, the
                            ' height matrix is shrunk to a single cell, and the project tree is
                            ' rebuilt so the entry no longer shows as loaded.
                            ThpDEM(ind).Caricato = False
                            ThpDEM(ind).Nome = ""
                            ReDim ThpDEM(ind).quotaM(0, 0) 'svuoto la matrice dei punti
                            MessageBox.Show(MsgLoader.GetMsg(2469), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Information)
                            AggiornaAutoGestioneProgetto()
                        End If
                    End If
                    ' If Caricato is still False after the load attempt (cancelled dialog or
                    ' declined browse), the command branches below are skipped.
                    If ThpDEM(ind).Caricato = False Then Exit Sub
                End If
                ' The pending command in VarCmdP is matched against message texts. A value that
                ' matches none of the four leaves the DEM untouched.
                If VarCmdP = MsgLoader.GetMsg(1298) Then
                    ' menu contestuale
                    If OpzioniDiCalcolo(11, MsgLoader.GetMsg(2470), MsgLoader.GetMsg(2471), ind, Nothing) = True Then
                        Cursor.Current = Cursors.WaitCursor
                        ' The layer, name and transparency are read from frm_OpCalc's controls
                        ' before the form is closed and disposed, because they would be lost
                        ' afterwards.
                        ThpDEM(ind).Layer = LayerByName(frm_OpCalc.LblLayerDEM.Text, False)
                        ' Every "|" and double quote in the typed name becomes "_", so the stored
                        ' name contains neither character.
                        ThpDEM(ind).Nome = frm_OpCalc.TxtNomeDEM.Text.Replace("|", "_").Replace("""", "_")
                        ' The transparency is taken from the list's text and parsed as a Short, so
                        ' the list must hold numeric text.
                        Dim ptr As Short = Convert.ToInt16(frm_OpCalc.ListTraspDEM.Text)
                        ThpDEM(ind).Trasp = ptr
                        frm_OpCalc.Close()
                        frm_OpCalc.Dispose()
                        AggiornaAutoGestioneProgetto()
                        RigeneraGrafica(False)
                        Cursor.Current = Cursors.Default
                    End If
                ElseIf VarCmdP = MsgLoader.GetMsg(1302) Then
                    'salva DEM su file binario
                    Dim NomeFileDEM As String
                    Dim mySFD As New SaveFileDialog
                    mySFD.FileName = ""
                    mySFD.Filter = MsgLoader.GetMsg(1864) & " " & GetSetting(ChiaveRegistroN, "generale", "nomeprg", NomeProdotto) & " (tde)|*.tde"
                    If mySFD.ShowDialog() = Windows.Forms.DialogResult.OK Then
                        NomeFileDEM = mySFD.FileName
                        Cursor.Current = Cursors.WaitCursor
                        ' If SalvaDEMbin throws, the error text is shown as a warning and FileTDE
                        ' keeps its old path. The Finally block restores the cursor either way.
                        Try
                            Dim myInOutData As New InOutData
                            myInOutData.SalvaDEMbin(ind, NomeFileDEM)
                            ThpDEM(ind).FileTDE = NomeFileDEM
                        Catch ex As Exception
                            MessageBox.Show(ex.Message, MsgLoader.GetMsg(20051), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Finally
                            Cursor.Current = Cursors.Default
                        End Try
                    End If
                    mySFD.Dispose()
                    ' ResettaComandi runs after the dialog closes whether the DEM was saved, the
                    ' user cancelled or the save failed.
                    ResettaComandi()
                ElseIf VarCmdP = MsgLoader.GetMsg(1304) Then
                    'debug proprietà
                    If VarCmdS = 1 Then
                        LocalVarInteger(0) = ind
                        MessageBox.Show(MsgLoader.GetMsg(2472), MsgLoader.GetMsg(2473), MessageBoxButtons.OK, MessageBoxIcon.Information)
                        VarCmdS = 2
                        LblIstruz.Text = MsgLoader.GetMsg(1193)
                        VarCmdOpDef = ""
                    End If
                ElseIf VarCmdP = MsgLoader.GetMsg(1300) Then
                    'rimuovi DEM
                    If MessageBox.Show(MsgLoader.GetMsg(2474) & " " & ThpDEM(ind).Nome & "? " & MsgLoader.GetMsg(2275), MsgLoader.GetMsg(2475), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                        ' Removal only resets the ThpDEM entry (loaded flag, name and a 1×1 height
                        ' matrix) and does not delete the .tde file. The graphics are regenerated
                        ' before the tree is refreshed.
                        ThpDEM(ind).Caricato = False
                        ThpDEM(ind).Nome = ""
                        ReDim ThpDEM(ind).quotaM(0, 0) 'svuoto la matrice dei punti
                        RigeneraGrafica(False)
                        AggiornaAutoGestioneProgetto()
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Zooms the view to a point node. In plan view it sets MinX/MaxX/MinY/MaxY and FattScreen; in
    ''' the 3D view it sets the projected bounds and FattScreen3D; then it redraws. Contour nodes
    ''' read their index but exit without zooming, and node types without a handler here leave the
    ''' view unchanged.
    ''' </summary>
    Private Sub ZoomDaGestioneProgetto(ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs)
        ' When ThpFinCAD is 2 or 4, a message is shown and the view is not touched.
        If (ThpFinCAD = 2 Or ThpFinCAD = 4) Then
            MessageBox.Show(MsgLoader.GetMsg(1994), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If
        Dim myDoc As CubeDocument = getActiveDocument()
        Dim Strati As CubeLayers = myDoc.GetLayers
        Dim PtiTopo As CubePuntiTopo = myDoc.GetPuntiTopo
        ' Resets the tree's selected-node image to the first entry, as the selection path does.
        TreeProject.SelectedImageIndex = 0
        If e.Node.Name.StartsWith("pts") Then
            Dim n As Integer = estrai(";", e.Node.Name)
            If n = 2 Then
                'punto topografico
                Dim IndPto As Integer = Convert.ToInt32(StrEstr(1))
                ' The plan-view box extends three symbol sizes plus one unit on each side of the
                ' point. For example, a point at (100, 50) with DimSimb 2 gives X 93..107 and Y
                ' 43..57, a 14×14 box. The extra unit keeps the box at least 2 units wide even
                ' when DimSimb is 0.
                If ThpFinCAD = CAD_PIANTA Then
                    Dim pt As CubeDoc.CubePuntoTopo = PtiTopo.PointByIndex(IndPto)
                    MinX = pt.Pos.x - (pt.DimSimb * 3) - 1
                    MaxX = pt.Pos.x + (pt.DimSimb * 3) + 1
                    MinY = pt.Pos.y - (pt.DimSimb * 3) - 1
                    MaxY = pt.Pos.y + (pt.DimSimb * 3) + 1
                    ' The smaller of the two ratios is kept so the whole box fits, with 10 pixels
                    ' taken off each window size. With FinX 810 and FinY 610 and the 14×14 box
                    ' above, 800/14 ≈ 57.1 ≥ 600/14 ≈ 42.9, so FattScreen becomes ≈ 42.9.
                    If (FinX - 10) / (MaxX - MinX) >= (FinY - 10) / (MaxY - MinY) Then
                        FattScreen = (FinY - 10) / (MaxY - MinY)
                    Else
                        FattScreen = (FinX - 10) / (MaxX - MinX)
                    End If
                ElseIf ThpFinCAD = CAD_3D Then
                    ' AngOriz and AngVert are treated as gradians, with 200 equal to π radians.
                    ' For example, AngOriz 100 gives π/2, so SenOri is 1 and CosOri is 0.
                    Dim SenOri As Double = Math.Sin(AngOriz * Math.PI / 200)
                    Dim CosOri As Double = Math.Cos(AngOriz * Math.PI / 200)
                    Dim SenVer As Double = Math.Sin(AngVert * Math.PI / 200)
                    Dim CosVer As Double = Math.Cos(AngVert * Math.PI / 200)
                    Dim pt As CubeDoc.CubePuntoTopo = PtiTopo.PointByIndex(IndPto)
                    ' The point is shifted by OrigineVista3D and projected once per bound. The 3D
                    ' box is the projected position ± DimSimb, so it is 2·DimSimb wide, unlike the
                    ' ±(3·DimSimb+1) used in plan view.
                    MinX3D = From3Dto2DX(DistPtoVis, SenOri, SenVer, CosOri, CosVer, pt.Pos.x - OrigineVista3D.x, pt.Pos.y - OrigineVista3D.y, pt.Pos.z - OrigineVista3D.z) - (pt.DimSimb)
                    MaxX3D = From3Dto2DX(DistPtoVis, SenOri, SenVer, CosOri, CosVer, pt.Pos.x - OrigineVista3D.x, pt.Pos.y - OrigineVista3D.y, pt.Pos.z - OrigineVista3D.z) + (pt.DimSimb)
                    MinY3D = From3Dto2DY(DistPtoVis, SenOri, SenVer, CosOri, CosVer, pt.Pos.x - OrigineVista3D.x, pt.Pos.y - OrigineVista3D.y, pt.Pos.z - OrigineVista3D.z) - (pt.DimSimb)
                    MaxY3D = From3Dto2DY(DistPtoVis, SenOri, SenVer, CosOri, CosVer, pt.Pos.x - OrigineVista3D.x, pt.Pos.y - OrigineVista3D.y, pt.Pos.z - OrigineVista3D.z) + (pt.DimSimb)
                    ' Uses the same fit rule as plan view, keeping the smaller ratio, but with the
                    ' 3D window sizes and bounds.
                    If (FinX3D - 10) / (MaxX3D - MinX3D) >= (FinY3D - 10) / (MaxY3D - MinY3D) Then
                        FattScreen3D = (FinY3D - 10) / (MaxY3D - MinY3D)
                    Else
                        FattScreen3D = (FinX3D - 10) / (MaxX3D - MinX3D)
                    End If
                End If
                ' For ThpFinCAD values other than plan or 3D, no bounds are changed and the view
                ' is only regenerated.
                RigeneraGrafica(False)
                Exit Sub
            End If
        End If
        If e.Node.Name.StartsWith("cpprc") Then
            Dim n As Integer = estrai(";", e.Node.Name)
            Dim ind As Integer
            ' Contour nodes read their index but leave without zooming or redrawing.
            If n = 2 Then
                'contorno
                ind = Convert.ToInt32(StrEstr(1))
                Exit Sub
            ElseIf n = 3 Then
                'punto topografico
                Dim IndPto As Integer = Convert.ToInt32(StrEstr(2))
                If ThpFinCAD = CAD_PIANTA Then
                    Dim pt As CubeDoc.CubePuntoTopo = PtiTopo.PointByIndex(IndPto)
                    MinX = pt.Pos.x - (pt.DimSimb * 3) - 1
                    MaxX = pt.Pos.x + (pt.DimSimb * 3) + 1
                    MinY = pt.Pos.y - (pt.DimSimb * 3) - 1
                    MaxY = pt.Pos.y + (pt.DimSimb * 3) + 1
                    If (FinX - 10) / (MaxX - MinX) >= (FinY - 10) / (MaxY - MinY) Then
                        FattScreen = (FinY - 10) / (MaxY - MinY)
                    Else
                        FattScreen = (FinX - 10) / (MaxX - MinX)
                    End If
                ElseIf ThpFinCAD = CAD_3D Then
                    Dim SenOri As Double = Math.Sin(AngOriz * Math.PI / 200)
                    Dim CosOri As Double = Math.Cos(AngOriz * Math.PI / 200)
                    Dim SenVer As Double = Math.Sin(AngVert * Math.PI / 200)
                    Dim CosVer As Double = Math.Cos(AngVert * Math.PI / 200)
                    Dim pt As CubeDoc.CubePuntoTopo = PtiTopo.PointByIndex(IndPto)
                    MinX3D = From3Dto2DX(DistPtoVis, SenOri, SenVer, CosOri, CosVer, pt.Pos.x - OrigineVista3D.x, pt.Pos.y - OrigineVista3D.y, pt.Pos.z - OrigineVista3D.z) - (pt.DimSimb)
                    MaxX3D = From3Dto2DX(DistPtoVis, SenOri, SenVer, CosOri, CosVer, pt.Pos.x - OrigineVista3D.x, pt.Pos.y - OrigineVista3D.y, pt.Pos.z - OrigineVista3D.z) + (pt.DimSimb)
                    MinY3D = From3Dto2DY(DistPtoVis, SenOri, SenVer, CosOri, CosVer, pt.Pos.x - OrigineVista3D.x, pt.Pos.y - OrigineVista3D.y, pt.Pos.z - OrigineVista3D.z) - (pt.DimSimb)
                    MaxY3D = From3Dto2DY(DistPtoVis, SenOri, SenVer, CosOri, CosVer, pt.Pos.x - OrigineVista3D.x, pt.Pos.y - OrigineVista3D.y, pt.Pos.z - OrigineVista3D.z) + (pt.DimSimb)
                    If (FinX3D - 10) / (MaxX3D - MinX3D) >= (FinY3D - 10) / (MaxY3D - MinY3D) Then
                        FattScreen3D = (FinY3D - 10) / (MaxY3D - MinY3D)
                    Else
                        FattScreen3D = (FinX3D - 10) / (MaxX3D - MinX3D)
                    End If
                End If
                RigeneraGrafica(False)
                Exit Sub
            End If
        End If
        ' The six "cped…" prefixes zoom exactly like "cpprc": no action for contours, point zoom
        ' for three-field names.
        If e.Node.Name.StartsWith("cpedp") Or e.Node.Name.StartsWith("cpedf") Or _
            e.Node.Name.StartsWith("cpedi") Or e.Node.Name.StartsWith("cpeda") Or _
            e.Node.Name.StartsWith("cpeds") Or e.Node.Name.StartsWith("cpedl") Then
            Dim n As Integer = estrai(";", e.Node.Name)
            Dim ind As Integer
            If n = 2 Then
                'contorno
                ind = Convert.ToInt32(StrEstr(1))
                Exit Sub
            ElseIf n = 3 Then
                'punto topografico
                Dim IndPto As Integer = Convert.ToInt32(StrEstr(2))
                If ThpFinCAD = CAD_PIANTA Then
                    Dim pt As CubeDoc.CubePuntoTopo = PtiTopo.PointByIndex(IndPto)
                    MinX = pt.Pos.x - (pt.DimSimb * 3) - 1
                    MaxX = pt.Pos.x + (pt.DimSimb * 3) + 1
                    MinY = pt.Pos.y - (pt.DimSimb * 3) - 1
                    MaxY = pt.Pos.y + (pt.DimSimb * 3) + 1
                    If (FinX - 10) / (MaxX - MinX) >= (FinY - 10) / (MaxY - MinY) Then
                        FattScreen = (FinY - 10) / (MaxY - MinY)
                    Else
                        FattScreen = (FinX - 10) / (MaxX - MinX)
                    End If
                ElseIf ThpFinCAD = CAD_3D Then
                    Dim SenOri As Double = Math.Sin(AngOriz * Math.PI / 200)
                    Dim CosOri As Double = Math.Cos(AngOriz * Math.PI / 200)
                    Dim SenVer As Double = Math.Sin(AngVert * Math.PI / 200)
                    Dim CosVer As Double = Math.Cos(AngVert * Math.PI / 200)
                    Dim pt As CubeDoc.CubePuntoTopo = PtiTopo.PointByIndex(IndPto)
                    MinX3D = From3Dto2DX(DistPtoVis, SenOri, SenVer, CosOri, CosVer, pt.Pos.x - OrigineVista3D.x, pt.Pos.y - OrigineVista3D.y, pt.Pos.z - OrigineVista3D.z) - (pt.DimSimb)
                    MaxX3D = From3Dto2DX(DistPtoVis, SenOri, SenVer, CosOri, CosVer, pt.Pos.x - OrigineVista3D.x, pt.Pos.y - OrigineVista3D.y, pt.Pos.z - OrigineVista3D.z) + (pt.DimSimb)
                    MinY3D = From3Dto2DY(DistPtoVis, SenOri, SenVer, CosOri, CosVer, pt.Pos.x - OrigineVista3D.x, pt.Pos.y - OrigineVista3D.y, pt.Pos.z - OrigineVista3D.z) - (pt.DimSimb)
                    MaxY3D = From3Dto2DY(DistPtoVis, SenOri, SenVer, CosOri, CosVer, pt.Pos.x - OrigineVista3D.x, pt.Pos.y - OrigineVista3D.y, pt.Pos.z - OrigineVista3D.z) + (pt.DimSimb)
                    If (FinX3D - 10) / (MaxX3D - MinX3D) >= (FinY3D - 10) / (MaxY3D - MinY3D) Then
                        FattScreen3D = (FinY3D - 10) / (MaxY3D - MinY3D)
                    Else
                        FattScreen3D = (FinX3D - 10) / (MaxX3D - MinX3D)
                    End If
                End If
                RigeneraGrafica(False)
                Exit Sub
            End If
        End If
        ' "cpdtv" and "cpdte" share the same contour and point handling as the groups above.
        If e.Node.Name.StartsWith("cpdtv") Or e.Node.Name.StartsWith("cpdte") Then
            Dim n As Integer = estrai(";", e.Node.Name)
            Dim ind As Integer
            If n = 2 Then
                'contorno
                ind = Convert.ToInt32(StrEstr(1))
                Exit Sub
            ElseIf n = 3 Then
                'punto topografico
                Dim IndPto As Integer = Convert.ToInt32(StrEstr(2))
                If ThpFinCAD = CAD_PIANTA Then
                    Dim pt As CubeDoc.CubePuntoTopo = PtiTopo.PointByIndex(IndPto)
                    MinX = pt.Pos.x - (pt.DimSimb * 3) - 1
                    MaxX = pt.Pos.x + (pt.DimSimb * 3) + 1
                    MinY = pt.Pos.y - (pt.DimSimb * 3) - 1
                    MaxY = pt.Pos.y + (pt.DimSimb * 3) + 1
                    If (FinX - 10) / (MaxX - MinX) >= (FinY - 10) / (MaxY - MinY) Then
                        FattScreen = (FinY - 10) / (MaxY - MinY)
                    Else
                        FattScreen = (FinX - 10) / (MaxX - MinX)
                    End If
                ElseIf ThpFinCAD = CAD_3D Then
                    Dim SenOri As Double = Math.Sin(AngOriz * Math.PI / 200)
                    Dim CosOri As Double = Math.Cos(AngOriz * Math.PI / 200)
                    Dim SenVer As Double = Math.Sin(AngVert * Math.PI / 200)
                    Dim CosVer As Double = Math.Cos(AngVert * Math.PI / 200)
                    Dim pt As CubeDoc.CubePuntoTopo = PtiTopo.PointByIndex(IndPto)
                    MinX3D = From3Dto2DX(DistPtoVis, SenOri, SenVer, CosOri, CosVer, pt.Pos.x - OrigineVista3D.x, pt.Pos.y - OrigineVista3D.y, pt.Pos.z - OrigineVista3D.z) - (pt.DimSimb)
                    MaxX3D = From3Dto2DX(DistPtoVis, SenOri, SenVer, CosOri, CosVer, pt.Pos.x - OrigineVista3D.x, pt.Pos.y - OrigineVista3D.y, pt.Pos.z - OrigineVista3D.z) + (pt.DimSimb)
                    MinY3D = From3Dto2DY(DistPtoVis, SenOri, SenVer, CosOri, CosVer, pt.Pos.x - OrigineVista3D.x, pt.Pos.y - OrigineVista3D.y, pt.Pos.z - OrigineVista3D.z) - (pt.DimSimb)
                    MaxY3D = From3Dto2DY(DistPtoVis, SenOri, SenVer, CosOri, CosVer, pt.Pos.x - OrigineVista3D.x, pt.Pos.y - OrigineVista3D.y, pt.Pos.z - OrigineVista3D.z) + (pt.DimSimb)
                    If (FinX3D - 10) / (MaxX3D - MinX3D) >= (FinY3D - 10) / (MaxY3D - MinY3D) Then
                        FattScreen3D = (FinY3D - 10) / (MaxY3D - MinY3D)
                    Else
                        FattScreen3D = (FinX3D - 10) / (MaxX3D - MinX3D)
                    End If
                End If
                RigeneraGrafica(False)
                Exit Sub
            End If
        End If
    End Sub

    ''' <summary>
    ''' Double-clicking the tree toolbar moves tbProject into the left panel of ToolStripContainer1.
    ''' Setting Parent takes it out of its previous container.
    ''' </summary>
    Private Sub tbTree_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbTree.DoubleClick
        tbProject.Parent = ToolStripContainer1.LeftToolStripPanel
    End Sub

    ''' <summary>
    ''' Docks tbProject in the left panel and moves tbTree back into the project tab, making it
    ''' visible again.
    ''' </summary>
    Private Sub TabProgetto_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabProgetto.DoubleClick
        tbProject.Parent = ToolStripContainer1.LeftToolStripPanel
        tbTree.Parent = TabProgetto
        tbTree.Visible = True
    End Sub

    Private Sub TabProgetto_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles TabProgetto.Paint
    End Sub

    ''' <summary>
    ''' Reads the EMP path from the first line of fileemp.tdl in ThpTempDir and previews that file.
    ''' If the file has gone, it offers to browse for another one and then records the new choice.
    ''' When fileemp.tdl itself is missing, nothing happens.
    ''' </summary>
    Private Sub AnteprimaEMP()
        If IO.File.Exists(ThpTempDir & "\fileemp.tdl") Then
            Using myStreamReaderTDL As StreamReader = New StreamReader(ThpTempDir & "\fileemp.tdl", Encoding.Default)
                Dim ValueEMP As String = myStreamReaderTDL.ReadLine
                ' The reader is closed before the later StreamWriter reopens the same file for
                ' writing.
                myStreamReaderTDL.Close()
                ' An empty fileemp.tdl makes ReadLine return Nothing, and File.Exists returns
                ' False for that, so the user is offered the search dialog.
                If IO.File.Exists(ValueEMP) Then
                    Dim myfrm As New frmAnteEDM
                    myfrm.FileEMP = ValueEMP
                    myfrm.ShowDialog()
                    myfrm.Dispose()
                    Exit Sub
                Else
                    If MessageBox.Show( _
                       "L'estratto di mappa digitale EMP associato al libretto attivo" & vbCrLf & _
                       ValueEMP & vbCrLf & _
                       "non è più presente nel disco sul percorso indicato. Ricercare il file manualmente?" _
                       , "Estratto EMP" _
                       , MessageBoxButtons.YesNo _
                       , MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                        Using myOFD As New OpenFileDialog
                            myOFD.FileName = ""
                            myOFD.Filter = "Estratto di mappa digitale (emp)|*.emp"
                            If myOFD.ShowDialog() = Windows.Forms.DialogResult.OK Then
                                Dim myfrm As New frmAnteEDM
                                ValueEMP = myOFD.FileName
                                myfrm.FileEMP = ValueEMP
                                myfrm.ShowDialog()
                                myfrm.Dispose()
                                ' The chosen path overwrites fileemp.tdl (append is False). It
                                ' uses the same Encoding.Default as the reader, so the path is
                                ' read back the same way next time.
                                Using myStreamWriter As StreamWriter = New StreamWriter(ThpTempDir & "\fileemp.tdl", False, Encoding.Default)
                                    myStreamWriter.WriteLine(ValueEMP)
                                    myStreamWriter.Close()
                                End Using
                                ' Salvato is cleared only on this branch, after the stored path
                                ' has changed. Previewing an existing file leaves it as it was.
                                Salvato = False
                            End If
                        End Using
                    End If
                End If
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Paints a 16-pixel title strip across the top of the tools tab: two 8-pixel gradient bands, a
    ''' one-pixel border around both, and a message text on top.
    ''' </summary>
    Private Sub TabStrumenti_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles TabStrumenti.Paint
        Dim RectDraw As Rectangle
        Dim mypen As Pen
        RectDraw.Height = 8 'altezza
        RectDraw.Width = TabStrumenti.Width 'larghezza
        RectDraw.X = 0 'origine
        RectDraw.Y = 0 'origine
        ' A 90-degree angle makes the gradient run top to bottom. The first band goes from
        ' ControlDark to ControlDarkDark.
        Dim myBrush As New Drawing2D.LinearGradientBrush(RectDraw, SystemColors.ControlDark, SystemColors.ControlDarkDark, 90, False)
        e.Graphics.FillRectangle(myBrush, RectDraw)
        RectDraw.Height = 8 'altezza
        RectDraw.Width = TabStrumenti.Width 'larghezza
        RectDraw.X = 0 'origine
        RectDraw.Y = 8 'origine
        ' The second band, at Y 8, reverses the colours, so the darkest line falls at the middle
        ' of the strip.
        myBrush = New Drawing2D.LinearGradientBrush(RectDraw, SystemColors.ControlDarkDark, SystemColors.ControlDark, 90, False)
        e.Graphics.FillRectangle(myBrush, RectDraw)
        RectDraw.Height = 16  'altezza
        RectDraw.Width = TabStrumenti.Width  'larghezza
        RectDraw.X = 0
        RectDraw.Y = 0
        ' The border covers both bands (height 16) and uses the system ActiveBorder colour.
        mypen = New Pen(SystemColors.ActiveBorder)
        mypen.Width = 1
        e.Graphics.DrawRectangle(mypen, RectDraw)
        ' The text is drawn at (3, 0) in 9-point Microsoft Sans Serif using the ControlLightLight
        ' colour, so it sits inside the strip.
        e.Graphics.DrawString(MsgLoader.GetMsg(588), New Font("Microsoft Sans Serif", 9, FontStyle.Regular), New SolidBrush(SystemColors.ControlLightLight), 3, 0)
        mypen.Dispose()
        myBrush.Dispose()
    End Sub

End Class

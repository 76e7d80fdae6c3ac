''' <summary>
''' Collects options for several calculation operations, each laid out on its own panel, and
''' validates them before the form is dismissed. VerificaInput checks only the first visible panel
''' among five, in the order 5, 6, 7, 15, 19, and it blocks OK until that panel's fields pass. Both
''' OK and Cancel hide the form instead of closing it, so its controls, Annulla and EstGeografiche
''' stay readable afterwards. Five layer buttons ask ThpCAD for a layer index and copy that layer's
''' name into a label. The DEM button saves the DEM selected by idEnt to a file, and the three
''' contour fields recompute a line count as they change.
''' </summary>
Public Class frm_OpCalc

    ''' <summary>
    ''' Index into ThpDEM used by BtnModifFileDEM_Click. It must hold a valid entry before that
    ''' button is pressed.
    ''' </summary>
    Property idEnt As Integer

    ''' <summary>
    ''' Becomes True during validation of Pannello7 when any item after the fourth in
    ''' CheckedListBoxSelezione is checked.
    ''' </summary>
    Public EstGeografiche As Boolean
    ''' <summary>
    ''' Set to True only by the Cancel button, so code that reads the form after it hides can tell
    ''' Cancel from a validated OK.
    ''' </summary>
    Public Annulla As Boolean

    ''' <summary>
    ''' ApplicaMessaggi must follow InitializeComponent because it writes into controls that only
    ''' exist after that call.
    ''' </summary>
    Public Sub New()
        ' Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()
        '
        ApplicaMessaggi()
        '
        ListTraspDEM.Items.Clear()
        ' Fills 256 entries, 0 to 255, so each entry's index equals its numeric value.
        For tmpi = 0 To 255
            ListTraspDEM.Items.Add(tmpi.ToString.Trim)
        Next

        '
        ' Lasciare la chiamata seguente.
        ' Inserire qualsiasi codice di inizializzazione aggiuntivo dopo la chiamata InitializeComponent().

    End Sub

    Private Sub btn_sel_Click(sender As System.Object, e As System.EventArgs) Handles btn_sel.Click
        ' Failed validation leaves the form visible with the warning shown, so the user can
        ' correct the field and press OK again.
        If VerificaInput() Then
            SalvaUltimeOpzioni()
            '
            Me.Hide()

        End If
    End Sub

    Private Sub btn_annulla_Click(sender As System.Object, e As System.EventArgs) Handles btn_annulla.Click
        ' Hiding instead of closing keeps the form object and its controls alive for the code that
        ' showed it.
        Annulla = True
        '
        Me.Hide()
    End Sub

    Private Sub frm_OpCalc_Paint(sender As System.Object, e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        'sfondo trasparente per label

        Dim Sfondo As New SolidBrush(Color.White)
        ' Paints a white strip 60 pixels high across the top, and the instruction label gets the
        ' same colour so it blends into the strip.
        e.Graphics.FillRectangle(Sfondo, 0, 0, Me.ClientRectangle.Width, 60)
        lbl_istruz.BackColor = Sfondo.Color
        'disegna immagine per form
        Using tmpImg As Image = My.Resources.opz_calcolo
            ' The image is drawn at (10, 4) inside the white strip and disposed when the Using
            ' block ends.
            e.Graphics.DrawImage(tmpImg, 10, 4)
        End Using
        'cancello pennello
        Sfondo.Dispose()
    End Sub

    ''' <summary>
    ''' Returns False right after showing the first warning it meets. Panels other than 5, 6, 7, 15
    ''' and 19 get no checks, and when none of these is visible the result is True.
    ''' </summary>
    Private Function VerificaInput() As Boolean
        If Pannello5.Visible Then
            'importazione file dxf
            If op_dxf_ptitopo.Checked Then
                ' Only checked while the topographic-points option is on, matching
                ' op_dxf_ptitopo_CheckedChanged, which disables these fields otherwise.
                If txt_dxf_descr.Text.Trim = "" Then
                    MessageBox.Show(MsgLoader.GetMsg(20050), MsgLoader.GetMsg(20051), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return False
                End If
                If op_dxf_nome_seq.Checked Then
                    ' Val returns 0 for non-numeric text such as "abc", so blank or non-numeric
                    ' starts are rejected along with zero and negative values.
                    If Val(txt_dxf_nomestart.Text) <= 0.0# Then
                        MessageBox.Show(MsgLoader.GetMsg(20052), MsgLoader.GetMsg(20051), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Return False
                    End If
                End If
            End If
            'rinomina punti topografici
        ElseIf Pannello6.Visible Then
            ' Each renaming option that is checked needs its own non-blank text; unchecked options
            ' are ignored.
            If OpRinomAnte.Checked Then
                If TxtRinomAnte.Text.Trim = "" Then
                    MessageBox.Show(MsgLoader.GetMsg(20053), MsgLoader.GetMsg(20051), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return False
                End If
            End If
            If OpRinomPoste.Checked Then
                If TxtRinomPoste.Text.Trim = "" Then
                    MessageBox.Show(MsgLoader.GetMsg(20054), MsgLoader.GetMsg(20051), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return False
                End If
            End If
            If OpRinomSeq.Checked Then
                If TxtRinomSeq.Text.Trim = "" Then
                    MessageBox.Show(MsgLoader.GetMsg(20055), MsgLoader.GetMsg(20051), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return False
                End If
                ' Runs after the blank test, so this message appears only for text that is present
                ' but parses to 0 or less, e.g. "0" or "-3".
                If Val(TxtRinomSeq.Text.Trim) <= 0.0# Then
                    MessageBox.Show(MsgLoader.GetMsg(20056), MsgLoader.GetMsg(20051), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return False
                End If
            End If
            'creazione file ascii
        ElseIf Pannello7.Visible Then
            Dim tmpb As Boolean
            tmpb = False
            EstGeografiche = False
            ' Loop indices are 1-based while GetItemChecked is 0-based, hence tmpi - 1. For
            ' example, with items 2 and 6 checked, item 2 sets tmpb, and item 6 sets
            ' EstGeografiche and ends the loop.
            For tmpi = 1 To CheckedListBoxSelezione.Items.Count
                If CheckedListBoxSelezione.GetItemChecked(tmpi - 1) Then
                    tmpb = True
                    If tmpi > 4 Then
                        ' The flag is cleared before the loop and set here when needed.
                        EstGeografiche = True
                        Exit For
                    End If
                End If
            Next
            ' At least one item must be checked, whatever its position.
            If Not tmpb Then
                MessageBox.Show(MsgLoader.GetMsg(20057), MsgLoader.GetMsg(20051), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            End If
            ' A separator is required unless the tab option is chosen. The text is not trimmed, so
            ' a single space counts as a separator.
            If TxtSepASCII.Text = "" And Not (OpTabASCII.Checked) Then
                MessageBox.Show(MsgLoader.GetMsg(20058), MsgLoader.GetMsg(20051), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            End If
        ElseIf Pannello15.Visible Then
            ' The search radius must parse to a positive number, since Val gives 0 for empty or
            ' non-numeric text.
            If Val(TxtRaggRicTxt.Text) <= 0.0# Then
                MessageBox.Show(MsgLoader.GetMsg(20059), MsgLoader.GetMsg(20051), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            End If
            'punti topografici caratteristici
        ElseIf Pannello19.Visible Then
            If TxtStartPtiCar.Text.Trim = "" Then
                MessageBox.Show(MsgLoader.GetMsg(20060), MsgLoader.GetMsg(20051), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return False
            End If
        End If

        '
        Return True
    End Function

    Private Sub SalvaUltimeOpzioni()


    End Sub


    Private Sub MostraTastiera()
        Try
            ' Starts the touch-keyboard executable at a fixed path. Any failure, such as a missing
            ' file, is shown as a warning that includes the exception text.
            Process.Start("C:\Program Files\Common Files\Microsoft Shared\ink\TabTip.exe")
        Catch ex As Exception
            MessageBox.Show(MsgLoader.GetMsg(20061) & vbNewLine & ex.Message, MsgLoader.GetMsg(20051), MessageBoxButtons.OK, MessageBoxIcon.Warning)

        End Try
    End Sub

    Private Sub btn_sel_folder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_sel_folder.Click

        Dim frmSelFolder As New FolderBrowserDialog
        frmSelFolder.Description = MsgLoader.GetMsg(20062)
        Dim tmps As String = ""
        If frmSelFolder.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' Keeps the file name after the last backslash and moves it into the chosen folder. If
            ' the label has no backslash, LastIndexOf gives -1, so the whole label text is kept as
            ' the name.
            tmps = lbl_file_img.Text.Substring(lbl_file_img.Text.LastIndexOf("\") + 1)
            lbl_file_img.Text = frmSelFolder.SelectedPath + "\" + tmps
        End If
        frmSelFolder.Dispose()
    End Sub

    Private Sub btn_sel_layer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_sel_layer.Click
        Dim Layers As CubeDoc.CubeLayers
        Dim tmpL As Short

        ' The layer list is fetched before the selection so the returned index can be resolved
        ' against the active document's layers.
        Layers = getActiveDocument().GetLayers
        Dim tmpCAD As New ThpCAD
        tmpL = tmpCAD.IndexLayerSel
        ' An index of -1 leaves the label unchanged; this pattern is repeated by the other layer
        ' buttons.
        If tmpL = -1 Then
            Exit Sub
        End If
        lbl_layer_ras.Text = Layers.LayerByIndex(tmpL).Nome
    End Sub

    Private Sub frm_OpCalc_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Per Tablet
        If TabletMode Then
            Me.Top = 0
        End If
        '
        If CubeDoc.ModuleAppID.isCubeLink() Then
            OpPtiCarVC.Enabled = False
        End If

        If CubeDoc.ModuleAppID.isCubeLink() Then
            OpPtiCarVF.Enabled = False
        End If

        If CubeDoc.ModuleAppID.isCubeLink() Then
            OpPtiCarIT.Enabled = False
        End If
    End Sub

    Private Sub BtnLayerPtiCar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnLayerPtiCar.Click
        Dim Layers As CubeDoc.CubeLayers
        Dim tmpL As Short

        Layers = getActiveDocument().GetLayers
        Dim tmpCAD As New ThpCAD
        tmpL = tmpCAD.IndexLayerSel
        If tmpL = -1 Then
            Exit Sub
        End If
        LblLayerPtiCar.Text = Layers.LayerByIndex(tmpL).Nome
    End Sub

    Private Sub op_dxf_ptitopo_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles op_dxf_ptitopo.CheckedChanged
        ' Enables or disables every topographic-point sub-option as a group, following the radio
        ' button's state.
        If op_dxf_ptitopo.Checked Then
            op_dxf_nome_seq.Enabled = True
            op_dxf_nome_attrib.Enabled = True
            op_dxf_caratt_attrib.Enabled = True
            TxtAttribNome.Enabled = True
            TxtAttribDescriz.Enabled = True
            TxtAttribCode.Enabled = True
            txt_dxf_descr.Enabled = True
            txt_dxf_nomestart.Enabled = True
        Else
            op_dxf_nome_seq.Enabled = False
            op_dxf_nome_attrib.Enabled = False
            op_dxf_caratt_attrib.Enabled = False
            TxtAttribNome.Enabled = False
            TxtAttribDescriz.Enabled = False
            TxtAttribCode.Enabled = False
            txt_dxf_descr.Enabled = False
            txt_dxf_nomestart.Enabled = False
        End If
    End Sub

    Private Sub btn_sel_layer_curve_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_sel_layer_curve.Click
        Dim Layers As CubeDoc.CubeLayers
        Dim tmpL As Short

        Layers = getActiveDocument().GetLayers
        Dim tmpCAD As New ThpCAD
        tmpL = tmpCAD.IndexLayerSel
        If tmpL = -1 Then
            Exit Sub
        End If
        lbl_layer_curve.Text = Layers.LayerByIndex(tmpL).Nome

    End Sub

    Private Sub btn_sel_layer_curve_pr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_sel_layer_curve_pr.Click
        Dim Layers As CubeDoc.CubeLayers
        Dim tmpL As Short

        Layers = getActiveDocument().GetLayers
        Dim tmpCAD As New ThpCAD
        tmpL = tmpCAD.IndexLayerSel
        If tmpL = -1 Then
            Exit Sub
        End If
        lbl_layer_curve_pr.Text = Layers.LayerByIndex(tmpL).Nome

    End Sub

    Private Sub txt_qmin_curve_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_qmin_curve.TextChanged
        ' Val only accepts a period as the decimal separator, so commas are swapped. Setting Text
        ' raises this event again, but the second pass finds no comma and stops. SelectionStart
        ' then puts the caret back at the end.
        If txt_qmin_curve.Text.IndexOf(",") >= 0 Then
            txt_qmin_curve.Text = txt_qmin_curve.Text.Replace(",", ".")
            txt_qmin_curve.SelectionStart = txt_qmin_curve.Text.Length
        End If
        ' The count is Int((max - min) / step + 1); for example, min 100, max 150 and step 10 give
        ' 6. Skipping a step of 0 or less avoids a division by zero or a negative step.
        If Val(txt_disl_curve.Text) > 0.0# Then lbl_n_curve.Text = MsgLoader.GetMsg(20063) & " " & Int((Val(txt_qmax_curve.Text) - Val(txt_qmin_curve.Text)) / Val(txt_disl_curve.Text) + 1).ToString.Trim

    End Sub

    Private Sub txt_qmax_curve_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_qmax_curve.TextChanged
        If txt_qmax_curve.Text.IndexOf(",") >= 0 Then
            txt_qmax_curve.Text = txt_qmax_curve.Text.Replace(",", ".")
            txt_qmax_curve.SelectionStart = txt_qmax_curve.Text.Length
        End If
        ' Same count as in the minimum-field handler, so any of the three fields refreshes the
        ' label.
        If Val(txt_disl_curve.Text) > 0.0# Then lbl_n_curve.Text = MsgLoader.GetMsg(20063) & " " & Int((Val(txt_qmax_curve.Text) - Val(txt_qmin_curve.Text)) / Val(txt_disl_curve.Text) + 1).ToString.Trim


    End Sub

    Private Sub txt_disl_curve_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_disl_curve.TextChanged
        If txt_disl_curve.Text.IndexOf(",") >= 0 Then
            txt_disl_curve.Text = txt_disl_curve.Text.Replace(",", ".")
            txt_disl_curve.SelectionStart = txt_disl_curve.Text.Length
        End If
        ' A step typed as "2,5" becomes "2.5" first, and the count is then computed on 2.5 instead
        ' of Val's 2.
        If Val(txt_disl_curve.Text) > 0.0# Then lbl_n_curve.Text = MsgLoader.GetMsg(20063) & " " & Int((Val(txt_qmax_curve.Text) - Val(txt_qmin_curve.Text)) / Val(txt_disl_curve.Text) + 1).ToString.Trim

    End Sub

    Private Sub BtnSelLayerDEM_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSelLayerDEM.Click
        Dim Layers As CubeDoc.CubeLayers
        Dim tmpL As Short

        Layers = getActiveDocument().GetLayers
        Dim tmpCAD As New ThpCAD
        tmpL = tmpCAD.IndexLayerSel
        If tmpL = -1 Then
            Exit Sub
        End If
        LblLayerDEM.Text = Layers.LayerByIndex(tmpL).Nome
    End Sub

    Private Sub BtnModifFileDEM_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnModifFileDEM.Click
        Dim dlgFile As New SaveFileDialog
        dlgFile.FileName = ""
        ' The filter text is message 1864 followed by the program name, read from the "generale"
        ' settings with NomeProdotto as the fallback, and it lists only *.tde files.
        dlgFile.Filter = MsgLoader.GetMsg(1864) & " " & GetSetting(ChiaveRegistroN, "generale", "nomeprg", NomeProdotto) & " (tde)|*.tde"
        If dlgFile.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim tmpName As String
            tmpName = dlgFile.FileName
            ' The wait cursor is restored in Finally, so it resets even when saving throws.
            Cursor.Current = Cursors.WaitCursor
            Try
                Dim tmpIO As New InOutData
                ' FileTDE and the label are updated only after SalvaDEMbin returns. A failed save
                ' leaves both pointing at the previous file and shows the exception message.
                tmpIO.SalvaDEMbin(idEnt, tmpName)
                ThpDEM(idEnt).FileTDE = tmpName
                LblFileDEM.Text = tmpName
            Catch ex As Exception
                MessageBox.Show(ex.Message, MsgLoader.GetMsg(20051), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Finally
                Cursor.Current = Cursors.Default
            End Try
        End If
        dlgFile.Dispose()

    End Sub

    Private Sub btn_sel_layer_vettras_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_sel_layer_vettras.Click
        Dim Layers As CubeDoc.CubeLayers
        Dim tmpL As Short

        Layers = getActiveDocument().GetLayers
        Dim tmpCAD As New ThpCAD
        tmpL = tmpCAD.IndexLayerSel
        If tmpL = -1 Then
            Exit Sub
        End If
        lbl_layer_vettras.Text = Layers.LayerByIndex(tmpL).Nome

    End Sub

    ''' <summary>
    ''' Sets every caption from MsgLoader by message number. This also overwrites the initial
    ''' contents of several text boxes and of the layer and file labels with default messages.
    ''' </summary>
    Private Sub ApplicaMessaggi()
        '
        Me.btn_annulla.Text = MsgLoader.GetMsg(10454)
        Me.btn_sel.Text = MsgLoader.GetMsg(10455)
        Me.Pannello1.Text = MsgLoader.GetMsg(10456)
        Me.lbl_istruz.Text = MsgLoader.GetMsg(10457)
        Me.Pannello2.Text = MsgLoader.GetMsg(10458)
        Me.RasLblInfoGen.Text = MsgLoader.GetMsg(10459) & vbNewLine & MsgLoader.GetMsg(10460)
        Me.Label41.Text = MsgLoader.GetMsg(10461)
        Me.Label5.Text = MsgLoader.GetMsg(10462)
        Me.Label4.Text = MsgLoader.GetMsg(10463)
        Me.Label3.Text = MsgLoader.GetMsg(10464)
        ' This default text is what btn_sel_folder_Click later splits at the last backslash to
        ' keep a file name.
        Me.lbl_file_img.Text = MsgLoader.GetMsg(10465)
        Me.Label1.Text = MsgLoader.GetMsg(10466)
        Me.Pannello6.Text = MsgLoader.GetMsg(10470)
        Me.OpRinomSeq.Text = MsgLoader.GetMsg(10471)
        Me.OpRinomPoste.Text = MsgLoader.GetMsg(10472)
        Me.OpRinomAnte.Text = MsgLoader.GetMsg(10473)
        Me.OpRinomNessuna.Text = MsgLoader.GetMsg(10474)
        Me.Label17.Text = MsgLoader.GetMsg(10475)
        Me.Pannello7.Text = MsgLoader.GetMsg(10476)
        Me.OpInvertiASCII.Text = MsgLoader.GetMsg(10478)
        Me.Label22.Text = MsgLoader.GetMsg(10479)
        Me.OpTabASCII.Text = MsgLoader.GetMsg(10480)
        Me.Label21.Text = MsgLoader.GetMsg(10481)
        Me.Label20.Text = MsgLoader.GetMsg(10482)
        Me.Label19.Text = MsgLoader.GetMsg(10483)
        Me.Label18.Text = MsgLoader.GetMsg(10489)
        Me.Pannello15.Text = MsgLoader.GetMsg(10491)
        Me.OpPtTxt_Code.Text = MsgLoader.GetMsg(10492)
        Me.OpPtTxt_Descriz.Text = MsgLoader.GetMsg(10493)
        Me.OpPtTxt_Quota.Text = MsgLoader.GetMsg(10494)
        Me.OpPtTxt_Nome.Text = MsgLoader.GetMsg(10495)
        Me.Label48.Text = MsgLoader.GetMsg(10496)
        Me.Pannello19.Text = MsgLoader.GetMsg(10497)
        Me.OpPtiCarNoDoppi.Text = MsgLoader.GetMsg(10498)
        Me.OpPtiCarIT.Text = MsgLoader.GetMsg(10499)
        Me.OpPtiCarCA.Text = MsgLoader.GetMsg(10500)
        Me.OpPtiCarCC.Text = MsgLoader.GetMsg(10501)
        Me.OpPtiCacPC.Text = MsgLoader.GetMsg(20000)
        Me.OpPtiCarVF.Text = MsgLoader.GetMsg(20001)
        Me.OpPtiCarVC.Text = MsgLoader.GetMsg(20002)
        Me.OpPtiCarVP.Text = MsgLoader.GetMsg(20003)
        Me.OpPtiCarML.Text = MsgLoader.GetMsg(20004)
        Me.Label71.Text = MsgLoader.GetMsg(20005)
        Me.OpPtiCarEL.Text = MsgLoader.GetMsg(20006)
        Me.Label70.Text = MsgLoader.GetMsg(20007)
        Me.Pannello5.Text = MsgLoader.GetMsg(20008)
        Me.Label143.Text = MsgLoader.GetMsg(20009)
        Me.TxtAttribCode.Text = MsgLoader.GetMsg(20010)
        Me.TxtAttribDescriz.Text = MsgLoader.GetMsg(20011)
        Me.Label142.Text = MsgLoader.GetMsg(20012)
        Me.Label141.Text = MsgLoader.GetMsg(20013)
        Me.TxtAttribNome.Text = MsgLoader.GetMsg(20014)
        Me.op_dxf_caratt_attrib.Text = MsgLoader.GetMsg(20015)
        Me.txt_dxf_descr.Text = MsgLoader.GetMsg(20016)
        Me.Label16.Text = MsgLoader.GetMsg(20017)
        Me.op_dxf_nome_attrib.Text = MsgLoader.GetMsg(20018)
        Me.op_dxf_nome_seq.Text = MsgLoader.GetMsg(20019)
        Me.op_dxf_ptitopo.Text = MsgLoader.GetMsg(20020)
        Me.op_dxf_unlayer.Text = MsgLoader.GetMsg(20021)
        Me.Pannello4.Text = MsgLoader.GetMsg(20022)
        Me.Label44.Text = MsgLoader.GetMsg(20023)
        Me.op_poli_livello.Text = MsgLoader.GetMsg(20024)
        ' Initial text only; it is replaced by a count once a positive step is entered.
        Me.lbl_n_curve.Text = MsgLoader.GetMsg(20025)
        Me.Label15.Text = MsgLoader.GetMsg(20026)
        Me.Label14.Text = MsgLoader.GetMsg(20027)
        Me.Label13.Text = MsgLoader.GetMsg(20028)
        Me.Label12.Text = MsgLoader.GetMsg(20029)
        Me.Label11.Text = MsgLoader.GetMsg(20030)
        Me.Label10.Text = MsgLoader.GetMsg(20031)
        Me.Label9.Text = MsgLoader.GetMsg(20032)
        Me.Label8.Text = MsgLoader.GetMsg(20033)
        Me.Label7.Text = MsgLoader.GetMsg(20034)
        Me.lbl_layer_curve_pr.Text = MsgLoader.GetMsg(20035)
        ' Both contour layer labels start from the same placeholder until a layer is picked.
        Me.lbl_layer_curve.Text = MsgLoader.GetMsg(20035)
        Me.Pannello11.Text = MsgLoader.GetMsg(20036)
        Me.Label34.Text = MsgLoader.GetMsg(20037)
        Me.Label35.Text = MsgLoader.GetMsg(20038)
        Me.BtnModifFileDEM.Text = MsgLoader.GetMsg(20039)
        Me.LblFileDEM.Text = MsgLoader.GetMsg(20040)
        Me.Label39.Text = MsgLoader.GetMsg(20041)
        Me.LblInfoDEM.Text = MsgLoader.GetMsg(20042)
        Me.Pannello14.Text = MsgLoader.GetMsg(20043)
        Me.Label47.Text = MsgLoader.GetMsg(20044)
        Me.Label46.Text = MsgLoader.GetMsg(20045)
        Me.op_linee_rasvett.Text = MsgLoader.GetMsg(20046)
        Me.op_poli_rasvett.Text = MsgLoader.GetMsg(20047)
        Me.Label45.Text = MsgLoader.GetMsg(20048)
        Me.CheckBoxIntestazione.Text = MsgLoader.GetMsg(1398)
        '
        Me.Text = MsgLoader.GetMsg(20049)

        GroupBoxGeograficge.Text = MsgLoader.GetMsg(20081)

    End Sub

End Class

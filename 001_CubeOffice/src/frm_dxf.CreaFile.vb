' Exports entities of the active document to a DXF file, or to DWG by writing a temporary DXF and
' running a9convert.exe on it. The save button takes the format from the dialog's filter choice.
' CreaFileDXF then writes the file in a fixed order: header and layers, a template that leaves
' BLOCKS open, the optional STXPOINT block, the entities, and then the OBJECTS content, made of
' two more templates around raster references and hatch groups. Handles written here come from
' DxfHandleHEX, which increments the DxfHandle counter that Load sets to 500. The checkbox
' handlers keep the attribute-label mode and the individual label fields mutually exclusive.
Imports CubeDoc
Imports CubeOffice.var_global
Imports CubeOffice.MsgLoader
Imports CubeOffice.var_globalGPS

Partial Public Class frm_dxf
    Inherits System.Windows.Forms.Form

    '######################## numero di gruppi di campiture inseriti 

    'CREAZIONE FILE DXF
    Private Sub btn_dxf_Click(sender As System.Object, e As System.EventArgs) Handles btn_dxf.Click


        Dim FileDxf As String

        Dim dlg_dxf As New SaveFileDialog()
        ' The filter has two entries, so FilterIndex 1 is the DXF choice and 2 is the DWG choice
        ' in the Select Case below. Both descriptions are localized through MsgLoader.
        dlg_dxf.Filter = MsgLoader.GetMsg(11950) & " (*.dxf)|*.dxf|" & _
                MsgLoader.GetMsg(11951) & " (*.dwg)|*.dwg"
        dlg_dxf.FilterIndex = 1
        ' On Cancel nothing is written, but execution still reaches the Dispose and Close at the
        ' end, so the form closes either way.
        If dlg_dxf.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            Cursor.Current = Cursors.WaitCursor
            Cursor.Show()
            Select Case dlg_dxf.FilterIndex
                Case 1
                    'Salva in formato DXF
                    FileDxf = dlg_dxf.FileName
                    ' The extension test ignores case. A name typed without it, such as "survey",
                    ' becomes "survey.dxf".
                    If Not FileDxf.ToLower.EndsWith(".dxf") Then
                        FileDxf = FileDxf & ".dxf"
                    End If
                    CreaFileDXF(FileDxf)
                Case 2
                    'Salva in formato DWG
                    'Conversione dei file

                    Dim FileDWG As String
                    'Nome del file DWG
                    FileDWG = dlg_dxf.FileName
                    'Nome temporaneo del file DXF
                    FileDxf = ThpTempDir & "\" & "dxftemp.dxf"
                    If Not FileDWG.ToLower.EndsWith(".dwg") Then
                        FileDWG = FileDWG & ".dwg"
                    End If
                    ' The DXF goes to the fixed temporary name built above, and the StreamWriter
                    ' replaces any file already there.
                    CreaFileDXF(FileDxf)

                    ' CreaFileDXF shows its own error and deletes a partial file, so a missing
                    ' temporary file here means the export failed. This exit skips Close, so the
                    ' form stays open.
                    If Not System.IO.File.Exists(FileDxf) Then
                        MessageBox.Show(MsgLoader.GetMsg(11900), MsgLoader.GetMsg(11901), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        dlg_dxf.Dispose()
                        Cursor.Current = Cursors.Default
                        Cursor.Show()
                        Exit Sub
                    End If

                    ' The converter is looked for only beside the application executable. If it is
                    ' absent, the Else branch warns and returns without converting, and the
                    ' temporary DXF is left in place.
                    If System.IO.File.Exists(System.Windows.Forms.Application.StartupPath & "\" & "a9convert.exe") Then
                        Dim strf As String
                        ' The command line is the quoted source DXF, the quoted target DWG, the
                        ' literal DWG and a release tag. R2000 stays as the tag when SelectedIndex
                        ' is outside 0 to 7, for example -1 when nothing is selected.
                        strf = System.Windows.Forms.Application.StartupPath & "\" & "a9convert.exe """ & FileDxf & """" & " """ & FileDWG & """ DWG" & " R2000"
                        ' The indexes follow the order in which frm_dxf_Load adds items to
                        ' ver_cad, so index 4 ("AutoCAD 2000") gives R2000, the same tag as the
                        ' fallback.
                        Select Case ver_cad.SelectedIndex
                            Case 0
                                strf = System.Windows.Forms.Application.StartupPath & "\" & "a9convert.exe """ & FileDxf & """" & " """ & FileDWG & """ DWG" & " R10"
                            Case 1
                                strf = System.Windows.Forms.Application.StartupPath & "\" & "a9convert.exe """ & FileDxf & """" & " """ & FileDWG & """ DWG" & " R12"
                            Case 2
                                strf = System.Windows.Forms.Application.StartupPath & "\" & "a9convert.exe """ & FileDxf & """" & " """ & FileDWG & """ DWG" & " R13"
                            Case 3
                                strf = System.Windows.Forms.Application.StartupPath & "\" & "a9convert.exe """ & FileDxf & """" & " """ & FileDWG & """ DWG" & " R14"
                            Case 4
                                strf = System.Windows.Forms.Application.StartupPath & "\" & "a9convert.exe """ & FileDxf & """" & " """ & FileDWG & """ DWG" & " R2000"
                            Case 5
                                strf = System.Windows.Forms.Application.StartupPath & "\" & "a9convert.exe """ & FileDxf & """" & " """ & FileDWG & """ DWG" & " R2004"
                            Case 6
                                strf = System.Windows.Forms.Application.StartupPath & "\" & "a9convert.exe """ & FileDxf & """" & " """ & FileDWG & """ DWG" & " R2007"
                            Case 7
                                strf = System.Windows.Forms.Application.StartupPath & "\" & "a9convert.exe """ & FileDxf & """" & " """ & FileDWG & """ DWG" & " R2010"
                        End Select

                        ' With Wait set to True and a timeout of -1, the call blocks until the
                        ' hidden converter process ends, so the existence check below sees the
                        ' finished result.
                        Shell(strf, AppWinStyle.Hide, True, -1)  '  per lasciare il controllo al programma e aspettare che il file sia stato convertito

                        ' The converter's exit status is not read. Success is judged only by
                        ' whether the DWG file now exists.
                        If Not System.IO.File.Exists(FileDWG) Then
                            MessageBox.Show(MsgLoader.GetMsg(11902), MsgLoader.GetMsg(11901), MessageBoxButtons.OK, MessageBoxIcon.Error)
                            dlg_dxf.Dispose()
                            Cursor.Current = Cursors.Default
                            Cursor.Show()
                            Exit Sub
                        End If
                        ' The temporary DXF is removed only after a DWG was produced.
                        If System.IO.File.Exists(FileDxf) Then
                            System.IO.File.Delete(FileDxf)
                        End If
                    Else
                        MessageBox.Show(MsgLoader.GetMsg(11903), MsgLoader.GetMsg(11901), MessageBoxButtons.OK, MessageBoxIcon.Error)
                        dlg_dxf.Dispose()
                        Cursor.Current = Cursors.Default
                        Cursor.Show()
                        Exit Sub
                    End If
            End Select
            Cursor.Current = Cursors.Default
            Cursor.Show()
        End If

        ' This is reached after success or after Cancel. The early exits above dispose the dialog
        ' themselves.
        dlg_dxf.Dispose()

        ' Closing raises FormClosed, whose handler disposes the form, so this instance is not
        ' shown again.
        Close()

    End Sub
    Private Sub btn_close_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_close.Click
        Me.Close()
    End Sub
    Private Sub frm_dxf_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Disposing here releases the form and its controls as soon as it closes, whichever button
        ' closed it.
        Me.Dispose()
    End Sub
    Private Sub frm_dxf_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim w As Short
        Dim h As Short

        Applicamessaggi()

        ' w and h are the non-client sizes (borders and title bar), taken as the difference
        ' between the outer size and the client area.
        w = Me.Width - Me.ClientRectangle.Width
        h = Me.Height - Me.ClientRectangle.Height

        ' The form is sized so the client area ends 9 pixels right of and below btn_close. For
        ' example, with the button at Left 300, Width 80 and a 16-pixel horizontal border, Width
        ' becomes 300 + 80 + 16 + 9 = 405.
        Me.Width = btn_close.Left + btn_close.Width + w + 3 * 3
        Me.Height = btn_close.Top + btn_close.Height + h + 3 * 3
        ' prec_dec is the format pattern passed to MyOutFormat for most coordinates and text
        ' heights, here six decimals.
        prec_dec = "0.000000"
        ' DxfHandleHEX increments before returning, so the first handle written after this reset
        ' is 501, hex "1F5".
        DxfHandle = 500

        ver_cad.Items.Add("AutoCAD R10")
        ver_cad.Items.Add("AutoCAD R12")
        ver_cad.Items.Add("AutoCAD R13")
        ver_cad.Items.Add("AutoCAD R14")
        ver_cad.Items.Add("AutoCAD 2000")
        ver_cad.Items.Add("AutoCAD 2004")
        ver_cad.Items.Add("AutoCAD 2007")
        ver_cad.Items.Add("AutoCAD 2010")
        ' Index 4 selects AutoCAD 2000, matching the R2000 tag that btn_dxf_Click keeps when no
        ' case matches.
        ver_cad.SelectedIndex = 4
    End Sub
    ''' <summary>
    ''' Turning this option on clears and disables the individual label fields and switches to
    ''' attribute labels. Turning it off disables every dependent option, including the individual
    ''' fields, and leaves their checked state as it is.
    ''' </summary>
    Private Sub op_ptitopo_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles op_ptitopo.CheckedChanged
        If op_ptitopo.Checked = True Then
            op_nome.Checked = False
            op_nome.Enabled = False
            op_descriz.Checked = False
            op_descriz.Enabled = False
            op_code.Checked = False
            op_code.Enabled = False
            op_quota.Checked = False
            op_quota.Enabled = False
            op_coordx.Checked = False
            op_coordx.Enabled = False
            op_coordy.Checked = False
            op_coordy.Enabled = False
            op_layer.Checked = False
            op_layer.Enabled = False
            op_lay_dist.Enabled = True
            OpAttEtichetta.Enabled = True
            ' When OpAttEtichetta was unchecked, setting Checked raises
            ' OpAttEtichetta_CheckedChanged, which clears and disables the same fields again, so
            ' both handlers leave the same state.
            OpAttEtichetta.Checked = True
            op_point.Enabled = True
            op_NomeSep.Enabled = True
            Op_QuotaSep.Enabled = True
            Op_DescrizSep.Enabled = True
        Else
            op_nome.Enabled = False
            op_descriz.Enabled = False
            op_code.Enabled = False
            op_quota.Enabled = False
            op_coordx.Enabled = False
            op_coordy.Enabled = False
            op_layer.Enabled = False
            op_lay_dist.Enabled = False
            OpAttEtichetta.Enabled = False
            op_point.Enabled = False
            op_NomeSep.Enabled = False
            Op_QuotaSep.Enabled = False
            Op_DescrizSep.Enabled = False
        End If

    End Sub
    ''' <summary>
    ''' Checking this clears and disables the individual label fields. Unchecking enables them again
    ''' but leaves them unchecked, so the user must pick them anew.
    ''' </summary>
    Private Sub OpAttEtichetta_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpAttEtichetta.CheckedChanged
        If OpAttEtichetta.Checked = True Then
            op_nome.Checked = False
            op_nome.Enabled = False
            op_descriz.Checked = False
            op_descriz.Enabled = False
            op_code.Checked = False
            op_code.Enabled = False
            op_quota.Checked = False
            op_quota.Enabled = False
            op_coordx.Checked = False
            op_coordx.Enabled = False
            op_coordy.Checked = False
            op_coordy.Enabled = False
            op_layer.Checked = False
            op_layer.Enabled = False
        Else
            op_nome.Enabled = True
            op_descriz.Enabled = True
            op_code.Enabled = True
            op_quota.Enabled = True
            op_coordx.Enabled = True
            op_coordy.Enabled = True
            op_layer.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' Increments DxfHandle first and returns it in hexadecimal, the form that DXF handle group 5
    ''' takes. After Load sets 500, the calls return "1F5", "1F6" and so on, and each call uses up
    ''' one handle.
    ''' </summary>
    Private Function DxfHandleHEX() As String
        DxfHandle = DxfHandle + 1
        DxfHandleHEX = Hex(DxfHandle)
    End Function
    ''' <summary>
    ''' Errors are shown here and not rethrown. Callers can tell that the export failed only because
    ''' the output file is absent afterwards.
    ''' </summary>
    Private Sub CreaFileDXF(ByVal FileDxf As String)
        ' FileCreato becomes True only after the StreamWriter has opened the file, so a failure
        ' while opening never deletes a file this call did not create.
        Dim FileCreato As Boolean = False
        Try
            ' creazione file dxf
            Dim stFile As CubeEntDisPianta = getActiveDocument.GetEntDisPianta
            ' The writes inside must keep their order, because each template file continues a
            ' section that the previous step left open. For example, dxfblk1 follows the layer
            ' table and leaves BLOCKS open for STXPOINT.
            Using MyFile As New IO.StreamWriter(FileDxf)
            FileCreato = True

            ' The hatch group counter restarts at zero for every file, before
            ' AggiungiGruppiCampiture writes the groups.
            NumGroupCampit = 0

            ' creo intestazione
            IntestazioneDXF(MyFile)
            ' creo Layer
            ScriviLayer(MyFile)
            'Creare prima i blocchi che sono linkati in backgroud
            ' dxfblk1.dxf: le tabelle rimaste (STYLE .. BLOCK_RECORD), la fine di TABLES e l'inizio di BLOCKS
            ' con *Model_Space e *Paper_Space
            AggiungiBlocco(MyFile, GetDataFolder() & "Risorse\DXF\dxfblk1.dxf")
            ' Creazione Blocco punto di Stazione Topografica
            If ThpFinCAD = 1 Or ThpFinCAD = 3 Then
                ' ThpFinCAD values 1 and 3 enable this block. The same test gates the entities
                ' below, so with any other value BLOCKS holds only the template content and no
                ' plan entities are written.
                BloccoPuntoTopo(MyFile)
            End If
            'Fine Sezione Blocchi
            MyFile.WriteLine("0")
            ' This ENDSEC closes the BLOCKS section that dxfblk1 opened.
            MyFile.WriteLine("ENDSEC")

            ' elementi della planimetria
            If ThpFinCAD = 1 Or ThpFinCAD = 3 Then
                ScriviEntitaCAD(MyFile, stFile)
            End If

            ' dxfblk2.dxf: l'inizio di OBJECTS con il dizionario radice e quello dei gruppi
            AggiungiBlocco(MyFile, GetDataFolder() & "Risorse\DXF\dxfblk2.dxf")
            ' elemnti Raster
            ScriviRiferimentiRaster(MyFile)
            ' Campiture
            AggiungiGruppiCampiture(MyFile)
            ' dxfblk3.dxf: il dizionario degli stili di stampa con lo stile F dei layer
            AggiungiBlocco(MyFile, GetDataFolder() & "Risorse\DXF\dxfblk3.dxf")
            ' This closes the OBJECTS section begun in dxfblk2, after the raster references, hatch
            ' groups and dxfblk3 content.
            MyFile.WriteLine("0")
            MyFile.WriteLine("ENDSEC")

            ' EOF must be the last group pair, after the final ENDSEC.
            MyFile.WriteLine("0")
            MyFile.WriteLine("EOF")

            MyFile.Close()
            MyFile.Dispose()
            End Using

        Catch ex As Exception
            ' Any exception ends the export. The message is shown and the partly written file is
            ' deleted, so callers find no output.
            MessageBox.Show(ex.Message, MsgLoader.GetMsg(11904), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            If FileCreato AndAlso IO.File.Exists(FileDxf) Then
                IO.File.Delete(FileDxf)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Defines the STXPOINT block: a point at the origin and seven attribute definitions, each one
    ''' text line below the previous. It takes ten handles from DxfHandleHEX (BLOCK, POINT, seven
    ''' ATTDEF, ENDBLK), so writing it moves every later handle up by ten.
    ''' </summary>
    Private Sub BloccoPuntoTopo(ByVal MyFile As IO.StreamWriter)
        Dim y_par As Single
        Dim Fact_Txt As Single

        ' Val gives 0 for empty or non-numeric text, and a zero or negative factor falls back to
        ' 1, so the user factor used below is always positive.
        Fact_Txt = Val(txt_fact_testi.Text)
        If Fact_Txt <= 0 Then
            Fact_Txt = 1
        End If
        y_par = 0

        MyFile.WriteLine("0")
        MyFile.WriteLine("BLOCK")
        MyFile.WriteLine("5")
        MyFile.WriteLine(DxfHandleHEX)
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbEntity")
        MyFile.WriteLine("8")
        MyFile.WriteLine("LAYER_DEFAULT")
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbBlockBegin")
        MyFile.WriteLine("2")
        MyFile.WriteLine("STXPOINT")
        ' Flag 2 marks a block that carries attribute definitions. The base point that follows is
        ' the origin.
        MyFile.WriteLine("70")
        MyFile.WriteLine("2")
        MyFile.WriteLine("10")
        MyFile.WriteLine("0.000000")
        MyFile.WriteLine("20")
        MyFile.WriteLine("0.000000")
        MyFile.WriteLine("30")
        MyFile.WriteLine("0.000000")
        MyFile.WriteLine("3")
        MyFile.WriteLine("STXPOINT")
        MyFile.WriteLine("1")
        MyFile.WriteLine("STXPOINT")
        ' The POINT sits at the block origin, so it lands exactly on the insertion point of each
        ' insert.
        MyFile.WriteLine("0")
        MyFile.WriteLine("POINT")
        MyFile.WriteLine("5")
        MyFile.WriteLine(DxfHandleHEX)
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbEntity")
        MyFile.WriteLine("8")
        MyFile.WriteLine("LAYER_DEFAULT")
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbPoint")
        MyFile.WriteLine("10")
        MyFile.WriteLine("0.000000")
        MyFile.WriteLine("20")
        MyFile.WriteLine("0.000000")
        MyFile.WriteLine("30")
        MyFile.WriteLine("0.000000")

        ' Each attribute moves down by the text height times 1.1. With CharFact * Fact_Txt = 1000,
        ' the height is 0.003 * 1000 = 3, so the seven attributes sit at y = -3.3, -6.6 and so on
        ' down to -23.1.
        y_par = y_par - (0.003F * CharFact * Fact_Txt * 1.1F)
        MyFile.WriteLine("0")
        MyFile.WriteLine("ATTDEF")
        MyFile.WriteLine("5")
        MyFile.WriteLine(DxfHandleHEX)
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbEntity")
        MyFile.WriteLine("8")
        MyFile.WriteLine("LAYER_DEFAULT")
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbText")
        MyFile.WriteLine("10")
        MyFile.WriteLine("0.000000")
        MyFile.WriteLine("20")
        MyFile.WriteLine(MyOutFormat(y_par, prec_dec, 0))
        MyFile.WriteLine("30")
        MyFile.WriteLine("0.000000")
        MyFile.WriteLine("40")
        MyFile.WriteLine(MyOutFormat(0.003F * CharFact * Fact_Txt, prec_dec, 0))
        ' Group 1 is the default value, here "100". The second "100" is the subclass marker code
        ' for AcDbAttributeDefinition, and group 3, the prompt, is left empty.
        MyFile.WriteLine("1")
        MyFile.WriteLine("100")
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbAttributeDefinition")
        MyFile.WriteLine("3")
        MyFile.WriteLine("")
        MyFile.WriteLine("2")
        ' The tags (group 2) of the first four attributes are localized messages, so their names
        ' depend on the loaded language. The last three tags are fixed strings.
        MyFile.WriteLine(MsgLoader.GetMsg(11911))
        MyFile.WriteLine("70")
        MyFile.WriteLine("0")

        y_par = y_par - (0.003F * CharFact * Fact_Txt * 1.1F)
        MyFile.WriteLine("0")
        MyFile.WriteLine("ATTDEF")
        MyFile.WriteLine("5")
        MyFile.WriteLine(DxfHandleHEX)
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbEntity")
        MyFile.WriteLine("8")
        MyFile.WriteLine("LAYER_DEFAULT")
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbText")
        MyFile.WriteLine("10")
        MyFile.WriteLine("0.000000")
        MyFile.WriteLine("20")
        MyFile.WriteLine(MyOutFormat(y_par, prec_dec, 0))
        MyFile.WriteLine("30")
        MyFile.WriteLine("0.000000")
        MyFile.WriteLine("40")
        MyFile.WriteLine(MyOutFormat(0.003F * CharFact * Fact_Txt, prec_dec, 0))
        MyFile.WriteLine("1")
        MyFile.WriteLine(MsgLoader.GetMsg(2443))
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbAttributeDefinition")
        MyFile.WriteLine("3")
        MyFile.WriteLine("")
        MyFile.WriteLine("2")
        MyFile.WriteLine(MsgLoader.GetMsg(11906))
        MyFile.WriteLine("70")
        MyFile.WriteLine("0")

        y_par = y_par - (0.003F * CharFact * Fact_Txt * 1.1F)
        MyFile.WriteLine("0")
        MyFile.WriteLine("ATTDEF")
        MyFile.WriteLine("5")
        MyFile.WriteLine(DxfHandleHEX)
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbEntity")
        MyFile.WriteLine("8")
        MyFile.WriteLine("LAYER_DEFAULT")
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbText")
        MyFile.WriteLine("10")
        MyFile.WriteLine("0.000000")
        MyFile.WriteLine("20")
        MyFile.WriteLine(MyOutFormat(y_par, prec_dec, 0))
        MyFile.WriteLine("30")
        MyFile.WriteLine("0.000000")
        MyFile.WriteLine("40")
        MyFile.WriteLine(MyOutFormat(0.003F * CharFact * Fact_Txt, prec_dec, 0))
        MyFile.WriteLine("1")
        MyFile.WriteLine("NN")
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbAttributeDefinition")
        MyFile.WriteLine("3")
        MyFile.WriteLine("")
        MyFile.WriteLine("2")
        MyFile.WriteLine(MsgLoader.GetMsg(11907))
        MyFile.WriteLine("70")
        MyFile.WriteLine("0")

        y_par = y_par - (0.003F * CharFact * Fact_Txt * 1.1F)
        MyFile.WriteLine("0")
        MyFile.WriteLine("ATTDEF")
        MyFile.WriteLine("5")
        MyFile.WriteLine(DxfHandleHEX)
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbEntity")
        MyFile.WriteLine("8")
        MyFile.WriteLine("LAYER_DEFAULT")
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbText")
        MyFile.WriteLine("10")
        MyFile.WriteLine("0.000000")
        MyFile.WriteLine("20")
        MyFile.WriteLine(MyOutFormat(y_par, dec_coord, 0))
        MyFile.WriteLine("30")
        MyFile.WriteLine("0.000000")
        MyFile.WriteLine("40")
        MyFile.WriteLine(MyOutFormat(0.003F * CharFact * Fact_Txt, prec_dec, 0))
        MyFile.WriteLine("1")
        MyFile.WriteLine("0.00")
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbAttributeDefinition")
        MyFile.WriteLine("3")
        MyFile.WriteLine("")
        MyFile.WriteLine("2")
        MyFile.WriteLine(MsgLoader.GetMsg(11908))
        MyFile.WriteLine("70")
        MyFile.WriteLine("0")

        y_par = y_par - (0.003F * CharFact * Fact_Txt * 1.1F)
        MyFile.WriteLine("0")
        MyFile.WriteLine("ATTDEF")
        MyFile.WriteLine("5")
        MyFile.WriteLine(DxfHandleHEX)
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbEntity")
        MyFile.WriteLine("8")
        MyFile.WriteLine("LAYER_DEFAULT")
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbText")
        MyFile.WriteLine("10")
        MyFile.WriteLine("0.000000")
        MyFile.WriteLine("20")
        MyFile.WriteLine(MyOutFormat(y_par, dec_coord, 0))
        MyFile.WriteLine("30")
        MyFile.WriteLine("0.000000")
        MyFile.WriteLine("40")
        MyFile.WriteLine(MyOutFormat(0.003F * CharFact * Fact_Txt, prec_dec, 0))
        MyFile.WriteLine("1")
        MyFile.WriteLine("0.00")
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbAttributeDefinition")
        MyFile.WriteLine("3")
        MyFile.WriteLine("")
        MyFile.WriteLine("2")
        MyFile.WriteLine("COORD_X")
        MyFile.WriteLine("70")
        MyFile.WriteLine("0")

        y_par = y_par - (0.003F * CharFact * Fact_Txt * 1.1F)
        MyFile.WriteLine("0")
        MyFile.WriteLine("ATTDEF")
        MyFile.WriteLine("5")
        MyFile.WriteLine(DxfHandleHEX)
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbEntity")
        MyFile.WriteLine("8")
        MyFile.WriteLine("LAYER_DEFAULT")
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbText")
        MyFile.WriteLine("10")
        MyFile.WriteLine("0.000000")
        MyFile.WriteLine("20")
        MyFile.WriteLine(MyOutFormat(y_par, dec_coord, 0))
        MyFile.WriteLine("30")
        MyFile.WriteLine("0.000000")
        MyFile.WriteLine("40")
        MyFile.WriteLine(MyOutFormat(0.003F * CharFact * Fact_Txt, prec_dec, 0))
        MyFile.WriteLine("1")
        MyFile.WriteLine("0.00")
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbAttributeDefinition")
        MyFile.WriteLine("3")
        MyFile.WriteLine("")
        MyFile.WriteLine("2")
        MyFile.WriteLine("COORD_Y")
        MyFile.WriteLine("70")
        MyFile.WriteLine("0")

        y_par = y_par - (0.003F * CharFact * Fact_Txt * 1.1F)
        MyFile.WriteLine("0")
        MyFile.WriteLine("ATTDEF")
        MyFile.WriteLine("5")
        MyFile.WriteLine(DxfHandleHEX)
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbEntity")
        MyFile.WriteLine("8")
        MyFile.WriteLine("LAYER_DEFAULT")
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbText")
        MyFile.WriteLine("10")
        MyFile.WriteLine("0.000000")
        MyFile.WriteLine("20")
        MyFile.WriteLine(MyOutFormat(y_par, prec_dec, 0))
        MyFile.WriteLine("30")
        MyFile.WriteLine("0.000000")
        MyFile.WriteLine("40")
        MyFile.WriteLine(MyOutFormat(0.003F * CharFact * Fact_Txt, prec_dec, 0))
        MyFile.WriteLine("1")
        ' The last attribute's default is LAYER_DEFAULT, the same layer on which every entity of
        ' this block is written.
        MyFile.WriteLine("LAYER_DEFAULT")
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbAttributeDefinition")
        MyFile.WriteLine("3")
        MyFile.WriteLine("")
        MyFile.WriteLine("2")
        MyFile.WriteLine("LAYERPT")
        MyFile.WriteLine("70")
        MyFile.WriteLine("0")
        ' ENDBLK ends the definition. The caller then writes the ENDSEC that closes BLOCKS, so
        ' nothing else is written here.
        MyFile.WriteLine("0")
        MyFile.WriteLine("ENDBLK")
        MyFile.WriteLine("5")
        MyFile.WriteLine(DxfHandleHEX)
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbEntity")
        MyFile.WriteLine("100")
        MyFile.WriteLine("AcDbBlockEnd")

    End Sub


End Class

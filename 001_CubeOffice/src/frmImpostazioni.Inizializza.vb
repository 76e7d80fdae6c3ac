Partial Class frmImpostazioni
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills every choice list in a fixed order, then loads the technician slots and the settings
    ''' read by CaricaInfoPregeo. List positions matter, because code elsewhere reads SelectedIndex,
    ''' so the order of the Add calls below is part of their meaning.
    ''' </summary>
    Public Sub New()
        InitializeComponent()

        'Carico qui la lista multiple (dimCursora)
        Dim i As Short
        ' The loop starts at 1, so item index k shows k + 1 percent: index 0 is "1 %" and index
        ' 149 is "150 %".
        For i = 1 To 150
            ListDimCurs.Items.Add(i.ToString.Trim & " %")
        Next

        'Carico la tabella Inizio Dinamico (Vers. 2.09.0.0)
        ListInfoDin.Items.Add(MsgLoader.GetMsg(11701))
        ListInfoDin.Items.Add(MsgLoader.GetMsg(11702))
        ListInfoDin.Items.Add(MsgLoader.GetMsg(11703))
        ListInfoDin.Items.Add(MsgLoader.GetMsg(11704))
        ListInfoDin.Items.Add(MsgLoader.GetMsg(11705))
        ListInfoDin.Items.Add(MsgLoader.GetMsg(11706))
        ListInfoDin.Items.Add(MsgLoader.GetMsg(11707))
        ListInfoDin.Items.Add(MsgLoader.GetMsg(11708))

        'Caricamento liste combo
        ListPrecGen.Items.Add("0.01")
        ' The precision list steps by a factor of ten: index k holds 10^-(k+2), so index 0 is 0.01
        ' and index 5 is 0.0000001.
        ListPrecGen.Items.Add("0.001")
        ListPrecGen.Items.Add("0.0001")
        ListPrecGen.Items.Add("0.00001")
        ListPrecGen.Items.Add("0.000001")
        ListPrecGen.Items.Add("0.0000001")

        ' Each decimal-format list has nine entries, and the index equals the number of decimals
        ' shown: index 0 is "0" and index 8 has eight zeros after the point.
        ListDecMis.Items.Add("0")
        ListDecMis.Items.Add("0.0")
        ListDecMis.Items.Add("0.00")
        ListDecMis.Items.Add("0.000")
        ListDecMis.Items.Add("0.0000")
        ListDecMis.Items.Add("0.00000")
        ListDecMis.Items.Add("0.000000")
        ListDecMis.Items.Add("0.0000000")
        ListDecMis.Items.Add("0.00000000")

        ' The angle, sexagesimal, coordinate, elevation and residual lists repeat the same nine
        ' patterns, so changing one list's range leaves the others as they are.
        ListDecAng.Items.Add("0")
        ListDecAng.Items.Add("0.0")
        ListDecAng.Items.Add("0.00")
        ListDecAng.Items.Add("0.000")
        ListDecAng.Items.Add("0.0000")
        ListDecAng.Items.Add("0.00000")
        ListDecAng.Items.Add("0.000000")
        ListDecAng.Items.Add("0.0000000")
        ListDecAng.Items.Add("0.00000000")

        listDecAngSessag.Items.Add("0")
        listDecAngSessag.Items.Add("0.0")
        listDecAngSessag.Items.Add("0.00")
        listDecAngSessag.Items.Add("0.000")
        listDecAngSessag.Items.Add("0.0000")
        listDecAngSessag.Items.Add("0.00000")
        listDecAngSessag.Items.Add("0.000000")
        listDecAngSessag.Items.Add("0.0000000")
        listDecAngSessag.Items.Add("0.00000000")

        ListDecCoord.Items.Add("0")
        ListDecCoord.Items.Add("0.0")
        ListDecCoord.Items.Add("0.00")
        ListDecCoord.Items.Add("0.000")
        ListDecCoord.Items.Add("0.0000")
        ListDecCoord.Items.Add("0.00000")
        ListDecCoord.Items.Add("0.000000")
        ListDecCoord.Items.Add("0.0000000")
        ListDecCoord.Items.Add("0.00000000")

        ListDecCoordScreen.Items.Add("0")
        ListDecCoordScreen.Items.Add("0.0")
        ListDecCoordScreen.Items.Add("0.00")
        ListDecCoordScreen.Items.Add("0.000")
        ListDecCoordScreen.Items.Add("0.0000")
        ListDecCoordScreen.Items.Add("0.00000")
        ListDecCoordScreen.Items.Add("0.000000")
        ListDecCoordScreen.Items.Add("0.0000000")
        ListDecCoordScreen.Items.Add("0.00000000")

        ListDecQuota.Items.Add("0")
        ListDecQuota.Items.Add("0.0")
        ListDecQuota.Items.Add("0.00")
        ListDecQuota.Items.Add("0.000")
        ListDecQuota.Items.Add("0.0000")
        ListDecQuota.Items.Add("0.00000")
        ListDecQuota.Items.Add("0.000000")
        ListDecQuota.Items.Add("0.0000000")
        ListDecQuota.Items.Add("0.00000000")

        ListDecQuotaScreen.Items.Add("0")
        ListDecQuotaScreen.Items.Add("0.0")
        ListDecQuotaScreen.Items.Add("0.00")
        ListDecQuotaScreen.Items.Add("0.000")
        ListDecQuotaScreen.Items.Add("0.0000")
        ListDecQuotaScreen.Items.Add("0.00000")
        ListDecQuotaScreen.Items.Add("0.000000")
        ListDecQuotaScreen.Items.Add("0.0000000")
        ListDecQuotaScreen.Items.Add("0.00000000")

        ListDecScarti.Items.Add("0")
        ListDecScarti.Items.Add("0.0")
        ListDecScarti.Items.Add("0.00")
        ListDecScarti.Items.Add("0.000")
        ListDecScarti.Items.Add("0.0000")
        ListDecScarti.Items.Add("0.00000")
        ListDecScarti.Items.Add("0.000000")
        ListDecScarti.Items.Add("0.0000000")
        ListDecScarti.Items.Add("0.00000000")

        ' The five units come from IDs 11709 to 11713. The text shown depends on the loaded
        ' message table, but each entry's position stays fixed.
        ListUniMis.Items.Add(MsgLoader.GetMsg(11709))
        ListUniMis.Items.Add(MsgLoader.GetMsg(11710))
        ListUniMis.Items.Add(MsgLoader.GetMsg(11711))
        ListUniMis.Items.Add(MsgLoader.GetMsg(11712))
        ListUniMis.Items.Add(MsgLoader.GetMsg(11713))

        ' The qualification names are fixed uppercase text, not message IDs. TxtListQualifiche
        ' also receives a technician's stored qualification through its Text in
        ' TxtListCognomi_SelectedIndexChanged, which need not match one of these entries.
        TxtListQualifiche.Items.Add("AGROTECNICO")
        TxtListQualifiche.Items.Add("ARCHITETTO")
        TxtListQualifiche.Items.Add("DOTTORE IN AGRARIA")
        TxtListQualifiche.Items.Add("GEOMETRA")
        TxtListQualifiche.Items.Add("INGEGNERE")
        TxtListQualifiche.Items.Add("PERITO AGRARIO")
        TxtListQualifiche.Items.Add("PERITO EDILE")

        ' The first entry uses ID 11714 and the next four jump to 11731 to 11734, so these IDs are
        ' not consecutive.
        ListModoQuota.Items.Add(MsgLoader.GetMsg(11714))
        ListModoQuota.Items.Add(MsgLoader.GetMsg(11731))
        ListModoQuota.Items.Add(MsgLoader.GetMsg(11732))
        ListModoQuota.Items.Add(MsgLoader.GetMsg(11733))
        ListModoQuota.Items.Add(MsgLoader.GetMsg(11734))

        ' ListUniAng_SelectedIndexChanged reads index 0 as gon, 1 as degrees and 2 as radians, so
        ' these three messages must stay in this order.
        ListUniAng.Items.Add(MsgLoader.GetMsg(11715))
        ListUniAng.Items.Add(MsgLoader.GetMsg(11716))
        ListUniAng.Items.Add(MsgLoader.GetMsg(11717))

        ' Clearing first keeps the two items below at indices 0 and 1. The comparison here and
        ' ListRappresentazioneAngolare_SelectedIndexChanged both rely on those positions.
        ListRappresentazioneAngolare.Items.Clear()
        ListRappresentazioneAngolare.Items.Add("Grads (g)")
        ' Chr(&H22) is the double quote, used as the seconds mark.
        ListRappresentazioneAngolare.Items.Add("GG" & "°" & " MM" & "'" & " SS.SSSS" & Chr(&H22))

        ' An empty stored setting falls back to the text of item 0, so a first run starts with the
        ' "Grads (g)" entry.
        var_globalGPS.RappresentazioneAngolare = My.Settings.RappresentazioneAngolare
        If var_globalGPS.RappresentazioneAngolare = "" Then
            var_globalGPS.RappresentazioneAngolare = ListRappresentazioneAngolare.Items(0)
        End If
        ListRappresentazioneAngolare.Text = var_globalGPS.RappresentazioneAngolare
        ' ComeRappresento becomes 0 only when the text equals item 0 exactly. Any other text,
        ' including one that matches neither item, gives 1.
        If var_globalGPS.RappresentazioneAngolare = ListRappresentazioneAngolare.Items(0) Then
            var_globalGPS.ComeRappresento = 0
        Else
            var_globalGPS.ComeRappresento = 1
        End If

        ' The grid and toolbar font lists share the same eight sizes, kept as text with a period
        ' as decimal separator.
        DimFontGrid.Items.Add("8.25")
        DimFontGrid.Items.Add("9.00")
        DimFontGrid.Items.Add("9.75")
        DimFontGrid.Items.Add("11.25")
        DimFontGrid.Items.Add("12.00")
        DimFontGrid.Items.Add("12.75")
        DimFontGrid.Items.Add("14.25")
        DimFontGrid.Items.Add("15.00")

        DimFontTB.Items.Add("8.25")
        DimFontTB.Items.Add("9.00")
        DimFontTB.Items.Add("9.75")
        DimFontTB.Items.Add("11.25")
        DimFontTB.Items.Add("12.00")
        DimFontTB.Items.Add("12.75")
        DimFontTB.Items.Add("14.25")
        DimFontTB.Items.Add("15.00")

        ' Twenty-two whole sizes from 9 to 30, so index k is size k + 9.
        DimFontModoRil.Items.Add("9")
        DimFontModoRil.Items.Add("10")
        DimFontModoRil.Items.Add("11")
        DimFontModoRil.Items.Add("12")
        DimFontModoRil.Items.Add("13")
        DimFontModoRil.Items.Add("14")
        DimFontModoRil.Items.Add("15")
        DimFontModoRil.Items.Add("16")
        DimFontModoRil.Items.Add("17")
        DimFontModoRil.Items.Add("18")
        DimFontModoRil.Items.Add("19")
        DimFontModoRil.Items.Add("20")
        DimFontModoRil.Items.Add("21")
        DimFontModoRil.Items.Add("22")
        DimFontModoRil.Items.Add("23")
        DimFontModoRil.Items.Add("24")
        DimFontModoRil.Items.Add("25")
        DimFontModoRil.Items.Add("26")
        DimFontModoRil.Items.Add("27")
        DimFontModoRil.Items.Add("28")
        DimFontModoRil.Items.Add("29")
        DimFontModoRil.Items.Add("30")

        ' Four quality levels from IDs 11735 to 11738. Load disables this list when isCubeLink is
        ' true.
        ListQualRaster.Items.Add(MsgLoader.GetMsg(11735))
        ListQualRaster.Items.Add(MsgLoader.GetMsg(11736))
        ListQualRaster.Items.Add(MsgLoader.GetMsg(11737))
        ListQualRaster.Items.Add(MsgLoader.GetMsg(11738))

        ' Seventeen fixed entries in a set order. Inserting one shifts the index of every later
        ' entry.
        ListVerAutoCAD.Items.Add("AutoCAD LT")
        ListVerAutoCAD.Items.Add("AutoCAD ver. 13")
        ListVerAutoCAD.Items.Add("AutoCAD ver. 14")
        ListVerAutoCAD.Items.Add("AutoCAD ver. 2000")
        ListVerAutoCAD.Items.Add("AutoCAD ver. 2002")
        ListVerAutoCAD.Items.Add("AutoCAD ver. 2004")
        ListVerAutoCAD.Items.Add("AutoCAD ver. 2005")
        ListVerAutoCAD.Items.Add("AutoCAD ver. 2006")
        ListVerAutoCAD.Items.Add("AutoCAD ver. 2007")
        ListVerAutoCAD.Items.Add("AutoCAD ver. 2008")
        ListVerAutoCAD.Items.Add("AutoCAD ver. 2009")
        ListVerAutoCAD.Items.Add("AutoCAD ver. 2010")
        ListVerAutoCAD.Items.Add("AutoCAD ver. 2011")
        ListVerAutoCAD.Items.Add("AutoCAD ver. 2012")
        ListVerAutoCAD.Items.Add("AutoCAD ver. 2013")
        ListVerAutoCAD.Items.Add("AutoCAD ver. 2014")
        ListVerAutoCAD.Items.Add("AutoCAD ver. 2015")

        'Parametrazione tecnico Pregeo
        CaricaTecnici()

        'Parametrazione Pregeo
        CaricaInfoPregeo()

        'Se in automatico fa la richiesta versione Pregeo-Web
        OpAggAuto.Checked = My.Settings.AggWebAuto

    End Sub
    ''' <summary>
    ''' Gets a layer index from ThpCAD.IndexLayerSel and shows that layer's name from the active
    ''' document's layer table. When the index is -1 the label keeps its previous text.
    ''' </summary>
    Private Sub btn_sel_layer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_sel_layer.Click
        Dim l As CubeDoc.CubeLayers = var_global.getActiveDocument.GetLayers()
        Dim cm As New ThpCAD
        Dim i As Short

        i = cm.IndexLayerSel()
        If i <> -1 Then
            Dim layer As CubeDoc.Types.Layer = l.LayerByIndex(i)
            lbl_layer_param.Text = layer.Nome
        End If
    End Sub

    ''' <summary>
    ''' Only the face name is kept: the label is redrawn in that face at size 10, whatever size or
    ''' style was chosen in the dialog.
    ''' </summary>
    Private Sub btn_sel_font_param_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_sel_font_param.Click
        Dim x As New FontDialog
        If x.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Try
                lbl_font_param.Text = x.Font.Name
                ' The string "10" is implicitly converted to the size argument, so the preview
                ' size never changes. If building the font fails, the label already holds the new
                ' name when message 11739 appears.
                lbl_font_param.Font = New System.Drawing.Font(x.Font.Name, "10")
            Catch ex As Exception
                System.Windows.Forms.MessageBox.Show(MsgLoader.GetMsg(11739), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        End If
        ' The dialog is created on every click, so it is disposed here on both the OK and the
        ' cancel path.
        x.Dispose()
    End Sub

    ''' <summary>
    ''' Switches all parameter controls together. Load repeats the same two lists of controls, so a
    ''' control added here must also be added there.
    ''' </summary>
    Private Sub op_parametratura_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles op_parametratura.CheckedChanged
        If op_parametratura.Checked Then
            op_param_tipo1.Enabled = True
            op_param_tipo2.Enabled = True
            op_param_tipo3.Enabled = True
            op_param_tipo4.Enabled = True
            op_param_tipo5.Enabled = True

            lbl_font_param.Enabled = True
            lbl_layer_param.Enabled = True

            txt_dim_croce_param.Enabled = True
            txt_dim_font_param.Enabled = True

            btn_sel_font_param.Enabled = True
            btn_sel_layer.Enabled = True

            txt_passoX_param.Enabled = True
            txt_passoY_param.Enabled = True
            txt_minX_param.Enabled = True
            txt_minY_param.Enabled = True
            txt_maxX_param.Enabled = True
            txt_maxY_param.Enabled = True
        Else
            op_param_tipo1.Enabled = False
            op_param_tipo2.Enabled = False
            op_param_tipo3.Enabled = False
            op_param_tipo4.Enabled = False
            op_param_tipo5.Enabled = False

            lbl_font_param.Enabled = False
            lbl_layer_param.Enabled = False

            txt_dim_croce_param.Enabled = False
            txt_dim_font_param.Enabled = False

            btn_sel_font_param.Enabled = False
            btn_sel_layer.Enabled = False

            txt_passoX_param.Enabled = False
            txt_passoY_param.Enabled = False
            txt_minX_param.Enabled = False
            txt_minY_param.Enabled = False
            txt_maxX_param.Enabled = False
            txt_maxY_param.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' The order is captions first, then tabs and enabled states, then the size from the cancel
    ''' button's position, and last the parameter controls matched to op_parametratura.
    ''' </summary>
    Private Sub frmImpostazioni_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ApplicaMessaggi()
        '1.2.5.0 Gestione Interfaccia Standard/Tablet
        TabControl.TabPages.Clear()
        ' TabPages is emptied first, so each Load rebuilds the tabs without duplicates. When
        ' isCubeLink is true, TabPregeo and TabTecnici are left out and the raster, 3D, curve,
        ' elevation-mode and three snap options are disabled. Otherwise all seven tabs are added
        ' and those controls are enabled.
        If CubeDoc.ModuleAppID.isCubeLink Then
            TabControl.Controls.Add(TabGenerale)
            TabControl.Controls.Add(TabAspetto)
            TabControl.Controls.Add(TabAiuti)
            TabControl.Controls.Add(TabSistema)
            TabControl.Controls.Add(TabParametratura)

            Label58.Enabled = False
            ListQualRaster.Enabled = False
            opFaccia3D.Enabled = False
            opBordoRaster.Enabled = False
            OpZoomRasON.Enabled = False
            OpRas3D.Enabled = False

            opCurvePoli.Enabled = False
            Label48.Enabled = False
            ListModoQuota.Enabled = False

            opOsnap12.Enabled = False
            opOsnap14.Enabled = False
            opOsnap13.Enabled = False
        Else
            TabControl.Controls.Add(TabGenerale)
            TabControl.Controls.Add(TabAspetto)
            TabControl.Controls.Add(TabAiuti)
            TabControl.Controls.Add(TabSistema)
            TabControl.Controls.Add(TabParametratura)
            TabControl.Controls.Add(TabPregeo)
            TabControl.Controls.Add(TabTecnici)

            Label58.Enabled = True
            ListQualRaster.Enabled = True
            opFaccia3D.Enabled = True
            opBordoRaster.Enabled = True
            OpZoomRasON.Enabled = True
            OpRas3D.Enabled = True

            opCurvePoli.Enabled = True
            Label48.Enabled = True
            ListModoQuota.Enabled = True

            opOsnap12.Enabled = True
            opOsnap14.Enabled = True
            opOsnap13.Enabled = True

        End If

        '1.2.8.3 Gestione risoluzione schermo
        Dim bx, by As Short
        ' bx and by are the border and caption sizes, found as outer size minus client size.
        bx = Me.Width - Me.ClientRectangle.Width
        by = Me.Height - Me.ClientRectangle.Height
        ' The client area ends 12 pixels past btn_annulla. For example, with Left 500, Width 90
        ' and bx 16, the form Width becomes 618. Height is found the same way from Top and Height.
        Me.Width = btn_annulla.Left + btn_annulla.Width + bx + 12
        Me.Height = btn_annulla.Top + btn_annulla.Height + by + 12
        ' In tablet mode the form is moved to the top edge of the screen.
        If var_global.TabletMode Then Me.Top = 0

        ' CheckedChanged fires only when the value changes, so this block applies the state the
        ' box already has when the form opens.
        If op_parametratura.Checked Then
            op_param_tipo1.Enabled = True
            op_param_tipo2.Enabled = True
            op_param_tipo3.Enabled = True
            op_param_tipo4.Enabled = True
            op_param_tipo5.Enabled = True

            lbl_font_param.Enabled = True
            lbl_layer_param.Enabled = True

            txt_dim_croce_param.Enabled = True
            txt_dim_font_param.Enabled = True

            btn_sel_font_param.Enabled = True
            btn_sel_layer.Enabled = True

            txt_passoX_param.Enabled = True
            txt_passoY_param.Enabled = True
            txt_minX_param.Enabled = True
            txt_minY_param.Enabled = True
            txt_maxX_param.Enabled = True
            txt_maxY_param.Enabled = True
        Else
            op_param_tipo1.Enabled = False
            op_param_tipo2.Enabled = False
            op_param_tipo3.Enabled = False
            op_param_tipo4.Enabled = False
            op_param_tipo5.Enabled = False

            lbl_font_param.Enabled = False
            lbl_layer_param.Enabled = False

            txt_dim_croce_param.Enabled = False
            txt_dim_font_param.Enabled = False

            btn_sel_font_param.Enabled = False
            btn_sel_layer.Enabled = False

            txt_passoX_param.Enabled = False
            txt_passoY_param.Enabled = False
            txt_minX_param.Enabled = False
            txt_minY_param.Enabled = False
            txt_maxX_param.Enabled = False
            txt_maxY_param.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' On cancel LblDirPregeo keeps its previous path. The dialog is disposed on both paths.
    ''' </summary>
    Private Sub btnSelDir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelDir.Click
        Dim FolderDialog1 As New FolderBrowserDialog
        FolderDialog1.Description = "Seleziona la cartella di installazione di Pregeo"
        If FolderDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            LblDirPregeo.Text = FolderDialog1.SelectedPath
        End If
        FolderDialog1.Dispose()
    End Sub

    ''' <summary>
    ''' Rebuilds the surname list from the five slots t1 to t5 read with GetSetting, so list index k
    ''' always matches slot t(k+1). Clearing first lets this run again after a save without
    ''' duplicating entries.
    ''' </summary>
    Private Sub CaricaTecnici()

        TxtListCognomi.Items.Clear()
        Dim info As String
        ' A missing slot returns the placeholder default, whose first field is a placeholder
        ' surname such as Cognome1, so the list always gets five entries.
        info = GetSetting(var_globalGPS.ChiaveRegistro, "tecnici", "t1", "Cognome1|Nome1|Qualifica1|Prov1|Num1|Strum1|CF1|PEC1|SISUTE1|SISPWD1|FIRMA1|")
        ' estrai splits the record on "|" into var_global.StrEstr, and only field 0, the surname,
        ' is added here.
        var_global.estrai("|", info)
        TxtListCognomi.Items.Add(var_global.StrEstr(0))

        info = GetSetting(var_globalGPS.ChiaveRegistro, "tecnici", "t2", "Cognome2|Nome2|Qualifica2|Prov2|Num2|Strum2|CF2|PEC2|SISUTE2|SISPWD2|FIRMA2|")
        var_global.estrai("|", info)
        TxtListCognomi.Items.Add(var_global.StrEstr(0))

        info = GetSetting(var_globalGPS.ChiaveRegistro, "tecnici", "t3", "Cognome3|Nome3|Qualifica3|Prov3|Num3|Strum3|CF3|PEC3|SISUTE3|SISPWD3|FIRMA3|")
        var_global.estrai("|", info)
        TxtListCognomi.Items.Add(var_global.StrEstr(0))

        info = GetSetting(var_globalGPS.ChiaveRegistro, "tecnici", "t4", "Cognome4|Nome4|Qualifica4|Prov4|Num4|Strum4|CF4|PEC4|SISUTE4|SISPWD4|FIRMA4|")
        var_global.estrai("|", info)
        TxtListCognomi.Items.Add(var_global.StrEstr(0))

        info = GetSetting(var_globalGPS.ChiaveRegistro, "tecnici", "t5", "Cognome5|Nome5|Qualifica5|Prov5|Num5|Strum5|CF5|PEC5|SISUTE5|SISPWD5|FIRMA5|")
        var_global.estrai("|", info)
        TxtListCognomi.Items.Add(var_global.StrEstr(0))

    End Sub
    Private Sub TxtListCognomi_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtListCognomi.SelectedIndexChanged
        ' TecSel keeps the selected slot for BtnModifTecnico_Click, which writes back to the same
        ' slot.
        TecSel = TxtListCognomi.SelectedIndex
        Dim S As String
        Dim NumCampi As Short
        ' Each case rereads its slot, so the boxes show what is stored, not unsaved edits.
        ' NumCampi takes the count that estrai returns.
        Select Case TxtListCognomi.SelectedIndex
            Case 0
                S = GetSetting(var_globalGPS.ChiaveRegistro, "tecnici", "t1", "Cognome1|Nome1|Qualifica1|Prov1|Num1|Strum1|CF1|PEC1|SISUTE1|SISPWD1|FIRMA1|")
                NumCampi = var_global.estrai("|", S)
            Case 1
                S = GetSetting(var_globalGPS.ChiaveRegistro, "tecnici", "t2", "Cognome2|Nome2|Qualifica2|Prov2|Num2|Strum2|CF2|PEC2|SISUTE2|SISPWD2|FIRMA2|")
                NumCampi = var_global.estrai("|", S)
            Case 2
                S = GetSetting(var_globalGPS.ChiaveRegistro, "tecnici", "t3", "Cognome3|Nome3|Qualifica3|Prov3|Num3|Strum3|CF3|PEC3|SISUTE3|SISPWD3|FIRMA3|")
                NumCampi = var_global.estrai("|", S)
            Case 3
                S = GetSetting(var_globalGPS.ChiaveRegistro, "tecnici", "t4", "Cognome4|Nome4|Qualifica4|Prov4|Num4|Strum4|CF4|PEC4|SISUTE4|SISPWD4|FIRMA4|")
                NumCampi = var_global.estrai("|", S)
            Case 4
                S = GetSetting(var_globalGPS.ChiaveRegistro, "tecnici", "t5", "Cognome5|Nome5|Qualifica5|Prov5|Num5|Strum5|CF5|PEC5|SISUTE5|SISPWD5|FIRMA5|")
                NumCampi = var_global.estrai("|", S)
        End Select
        ' Fields 1 to 5 are filled on every selection, whatever NumCampi is.
        TxtNome.Text = var_global.StrEstr(1)
        TxtListQualifiche.Text = var_global.StrEstr(2)
        TxtProv.Text = var_global.StrEstr(3)
        TxtNumIscr.Text = var_global.StrEstr(4)
        TxtStrum.Text = var_global.StrEstr(5)
        ' The optional boxes are emptied first, so values from the previously shown technician do
        ' not remain when the new record has fewer fields.
        TxtCodFisc.Text = ""
        TxtMailPEC.Text = ""
        TxtUserSister.Text = ""
        TxtPwdSister.Text = ""
        TxtFirma.Text = ""
        ' Each threshold unlocks more fields. Above 7 fills fields 6 and 7, above 8 adds fields 8
        ' and 9, and above 10 adds field 10. Records with fewer fields leave the later boxes
        ' empty.
        If NumCampi > 7 Then
            TxtCodFisc.Text = var_global.StrEstr(6)
            TxtMailPEC.Text = var_global.StrEstr(7)
            If NumCampi > 8 Then
                TxtUserSister.Text = var_global.StrEstr(8)
                TxtPwdSister.Text = var_global.StrEstr(9)
            End If
            If NumCampi > 10 Then
                TxtFirma.Text = var_global.StrEstr(10)
            End If
        End If
    End Sub

    '1.3.5.0 Modifica Tecnico
    Private Sub BtnModifTecnico_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnModifTecnico.Click
        ' Writes eleven fields in the order they are read back, with no trailing separator, unlike
        ' the default strings.
        Dim T As String
        ' Each "|" typed by the user becomes "_", so no value can split into two fields when
        ' estrai reads the record back.
        T = TxtListCognomi.Text.Replace("|", "_") & "|" & _
                    TxtNome.Text.Replace("|", "_") & "|" & _
                    TxtListQualifiche.Text.Replace("|", "_") & "|" & _
                    TxtProv.Text.Replace("|", "_") & "|" & _
                    TxtNumIscr.Text.Replace("|", "_") & "|" & _
                    TxtStrum.Text.Replace("|", "_") & "|" & _
                    TxtCodFisc.Text.Replace("|", "_") & "|" & _
                    TxtMailPEC.Text.Replace("|", "_") & "|" & _
                    TxtUserSister.Text.Replace("|", "_") & "|" & _
                    TxtPwdSister.Text.Replace("|", "_") & "|" & _
                    TxtFirma.Text.Replace("|", "_")

        ' TecSel 0 to 4 maps to keys t1 to t5. Any other value matches no case and nothing is
        ' written.
        Select Case TecSel
            Case 0
                SaveSetting(var_globalGPS.ChiaveRegistro, "tecnici", "t1", T)
            Case 1
                SaveSetting(var_globalGPS.ChiaveRegistro, "tecnici", "t2", T)
            Case 2
                SaveSetting(var_globalGPS.ChiaveRegistro, "tecnici", "t3", T)
            Case 3
                SaveSetting(var_globalGPS.ChiaveRegistro, "tecnici", "t4", T)
            Case 4
                SaveSetting(var_globalGPS.ChiaveRegistro, "tecnici", "t5", T)
        End Select
        ' Reloading rebuilds the surnames from the stored slots, so a surname edited in the combo
        ' text now shows in the list.
        CaricaTecnici()
        MessageBox.Show("Tecnico modificato/aggiunto con successo", "Modifica Tecnico", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    ''' <summary>
    ''' Restores the stored type, folder, version and TxtVerApag text. A missing type key reads as
    ''' "NAZ", and any stored value other than "NAZ" checks OpPregeoRTAA.
    ''' </summary>
    Private Sub CaricaInfoPregeo()

        If GetSetting(var_globalGPS.ChiaveRegistro, "pregeo", "tipo", "NAZ") = "NAZ" Then
            OpPregeoNaz.Checked = True
        Else
            OpPregeoRTAA.Checked = True
        End If
        ' Setting Checked calls CaricaVersioniPregeo through the handler only when the state
        ' actually changes, so this explicit call makes sure the list is filled.
        Call CaricaVersioniPregeo()

        LblDirPregeo.Text = GetSetting(var_globalGPS.ChiaveRegistro, "pregeo", "dir", "c:\pregeo")

        ' This must come after the list reload, because CaricaVersioniPregeo sets SelectedIndex to
        ' 0 and would overwrite a version assigned before it.
        ListVerPregeo.Text = GetSetting(var_globalGPS.ChiaveRegistro, "pregeo", "ver", "10.60-G")
        TxtVerApag.Text = GetSetting(var_globalGPS.ChiaveRegistro, "pregeo", "apag", "APAG 2.03")

    End Sub

    ''' <summary>
    ''' The type key is written only when one of the two options is checked. With neither checked,
    ''' the stored type stays as it was.
    ''' </summary>
    Private Sub SalvaInfoPregeo()
        SaveSetting(var_globalGPS.ChiaveRegistro, "pregeo", "dir", LblDirPregeo.Text)
        SaveSetting(var_globalGPS.ChiaveRegistro, "pregeo", "ver", ListVerPregeo.Text)
        SaveSetting(var_globalGPS.ChiaveRegistro, "pregeo", "apag", TxtVerApag.Text)

        If OpPregeoNaz.Checked Then
            SaveSetting(var_globalGPS.ChiaveRegistro, "pregeo", "tipo", "NAZ")
        ElseIf OpPregeoRTAA.Checked Then
            SaveSetting(var_globalGPS.ChiaveRegistro, "pregeo", "tipo", "RTAA")
        End If

    End Sub

    ''' <summary>
    ''' The list holds one version for each type, and selecting index 0 replaces whatever text
    ''' ListVerPregeo held. Both option handlers call this routine, so switching options reloads it.
    ''' </summary>
    Private Sub CaricaVersioniPregeo()

        If OpPregeoNaz.Checked Then
            ListVerPregeo.Items.Clear()
            ListVerPregeo.Items.Add("10.60-G")
        Else
            ListVerPregeo.Items.Clear()
            ListVerPregeo.Items.Add("9.00-RTA")
        End If
        ListVerPregeo.SelectedIndex = 0
    End Sub

End Class

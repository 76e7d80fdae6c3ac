Partial Class frmImpostazioni
    Inherits System.Windows.Forms.Form

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmImpostazioni))
        Me.TabControl = New System.Windows.Forms.TabControl()
        Me.TabGenerale = New System.Windows.Forms.TabPage()
        Me.ListVerAutoCAD = New System.Windows.Forms.ComboBox()
        Me.Label60 = New System.Windows.Forms.Label()
        Me.Label59 = New System.Windows.Forms.Label()
        Me.DimFontModoRil = New System.Windows.Forms.ComboBox()
        Me.Label57 = New System.Windows.Forms.Label()
        Me.OpTablet = New System.Windows.Forms.CheckBox()
        Me.Label56 = New System.Windows.Forms.Label()
        Me.DimFontGrid = New System.Windows.Forms.ComboBox()
        Me.Label55 = New System.Windows.Forms.Label()
        Me.Label54 = New System.Windows.Forms.Label()
        Me.DimFontTB = New System.Windows.Forms.ComboBox()
        Me.Label53 = New System.Windows.Forms.Label()
        Me.TxtMinAutosave = New System.Windows.Forms.TextBox()
        Me.OpAutosave = New System.Windows.Forms.CheckBox()
        Me.OpAggAuto = New System.Windows.Forms.CheckBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.TabAspetto = New System.Windows.Forms.TabPage()
        Me.ListQualRaster = New System.Windows.Forms.ComboBox()
        Me.Label58 = New System.Windows.Forms.Label()
        Me.OpRas3D = New System.Windows.Forms.CheckBox()
        Me.OpZoomRasON = New System.Windows.Forms.CheckBox()
        Me.opCurvePoli = New System.Windows.Forms.CheckBox()
        Me.opBordoRaster = New System.Windows.Forms.CheckBox()
        Me.opFaccia3D = New System.Windows.Forms.CheckBox()
        Me.opIconaAssi = New System.Windows.Forms.CheckBox()
        Me.opSpessVideo = New System.Windows.Forms.CheckBox()
        Me.opIntelliList = New System.Windows.Forms.CheckBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtFattZoom = New System.Windows.Forms.TextBox()
        Me.ListInfoDin = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TxtRotazAssi = New System.Windows.Forms.TextBox()
        Me.ListDimCurs = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lbl_colore = New System.Windows.Forms.Label()
        Me.btn_sel_colore = New System.Windows.Forms.Button()
        Me.TabAiuti = New System.Windows.Forms.TabPage()
        Me.opOsnap13 = New System.Windows.Forms.CheckBox()
        Me.opOsnap14 = New System.Windows.Forms.CheckBox()
        Me.opOsnap12 = New System.Windows.Forms.CheckBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.txtDimSa = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.txtDimOsnap = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.txtPassoPuntPolar = New System.Windows.Forms.TextBox()
        Me.opPuntPolar = New System.Windows.Forms.CheckBox()
        Me.opOsnap11 = New System.Windows.Forms.CheckBox()
        Me.opOsnap10 = New System.Windows.Forms.CheckBox()
        Me.opOsnap9 = New System.Windows.Forms.CheckBox()
        Me.opOsnap8 = New System.Windows.Forms.CheckBox()
        Me.opOsnap7 = New System.Windows.Forms.CheckBox()
        Me.opOsnap6 = New System.Windows.Forms.CheckBox()
        Me.opOsnap5 = New System.Windows.Forms.CheckBox()
        Me.opOsnap4 = New System.Windows.Forms.CheckBox()
        Me.opOsnap3 = New System.Windows.Forms.CheckBox()
        Me.opOsnap2 = New System.Windows.Forms.CheckBox()
        Me.opOsnap1 = New System.Windows.Forms.CheckBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.opOsnap = New System.Windows.Forms.CheckBox()
        Me.opOrto = New System.Windows.Forms.CheckBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.TabSistema = New System.Windows.Forms.TabPage()
        Me.Label68 = New System.Windows.Forms.Label()
        Me.ListRappresentazioneAngolare = New System.Windows.Forms.ComboBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.listDecAngSessag = New System.Windows.Forms.ComboBox()
        Me.Label67 = New System.Windows.Forms.Label()
        Me.ListDecQuotaScreen = New System.Windows.Forms.ComboBox()
        Me.Label65 = New System.Windows.Forms.Label()
        Me.ListDecQuota = New System.Windows.Forms.ComboBox()
        Me.Label66 = New System.Windows.Forms.Label()
        Me.ListDecCoordScreen = New System.Windows.Forms.ComboBox()
        Me.Label64 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.ListUniAng = New System.Windows.Forms.ComboBox()
        Me.ListModoQuota = New System.Windows.Forms.ComboBox()
        Me.Label48 = New System.Windows.Forms.Label()
        Me.ListUniMis = New System.Windows.Forms.ComboBox()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.ListDecScarti = New System.Windows.Forms.ComboBox()
        Me.ListDecAng = New System.Windows.Forms.ComboBox()
        Me.ListDecCoord = New System.Windows.Forms.ComboBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.ListDecMis = New System.Windows.Forms.ComboBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.ListPrecGen = New System.Windows.Forms.ComboBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.TxtElevazione = New System.Windows.Forms.TextBox()
        Me.OpSistCatasto = New System.Windows.Forms.RadioButton()
        Me.opSistCart = New System.Windows.Forms.RadioButton()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.TabParametratura = New System.Windows.Forms.TabPage()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.txt_maxY_param = New System.Windows.Forms.TextBox()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.txt_minY_param = New System.Windows.Forms.TextBox()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.txt_maxX_param = New System.Windows.Forms.TextBox()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.txt_minX_param = New System.Windows.Forms.TextBox()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.txt_passoY_param = New System.Windows.Forms.TextBox()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.txt_passoX_param = New System.Windows.Forms.TextBox()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.btn_sel_font_param = New System.Windows.Forms.Button()
        Me.lbl_font_param = New System.Windows.Forms.Label()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.txt_dim_croce_param = New System.Windows.Forms.TextBox()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.txt_dim_font_param = New System.Windows.Forms.TextBox()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.lbl_layer_param = New System.Windows.Forms.Label()
        Me.btn_sel_layer = New System.Windows.Forms.Button()
        Me.op_param_tipo5 = New System.Windows.Forms.RadioButton()
        Me.op_param_tipo4 = New System.Windows.Forms.RadioButton()
        Me.op_param_tipo3 = New System.Windows.Forms.RadioButton()
        Me.op_param_tipo2 = New System.Windows.Forms.RadioButton()
        Me.op_param_tipo1 = New System.Windows.Forms.RadioButton()
        Me.op_parametratura = New System.Windows.Forms.CheckBox()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.TabPregeo = New System.Windows.Forms.TabPage()
        Me.ListVerPregeo = New System.Windows.Forms.ComboBox()
        Me.Label52 = New System.Windows.Forms.Label()
        Me.Label51 = New System.Windows.Forms.Label()
        Me.OpPregeoRTAA = New System.Windows.Forms.RadioButton()
        Me.OpPregeoNaz = New System.Windows.Forms.RadioButton()
        Me.Label40 = New System.Windows.Forms.Label()
        Me.TxtVerApag = New System.Windows.Forms.TextBox()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.btnSelDir = New System.Windows.Forms.Button()
        Me.LblDirPregeo = New System.Windows.Forms.Label()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.TabTecnici = New System.Windows.Forms.TabPage()
        Me.BtnSelFirma = New System.Windows.Forms.Button()
        Me.Label63 = New System.Windows.Forms.Label()
        Me.TxtFirma = New System.Windows.Forms.TextBox()
        Me.Label62 = New System.Windows.Forms.Label()
        Me.TxtPwdSister = New System.Windows.Forms.TextBox()
        Me.Label61 = New System.Windows.Forms.Label()
        Me.TxtUserSister = New System.Windows.Forms.TextBox()
        Me.Label50 = New System.Windows.Forms.Label()
        Me.TxtMailPEC = New System.Windows.Forms.TextBox()
        Me.Label49 = New System.Windows.Forms.Label()
        Me.TxtCodFisc = New System.Windows.Forms.TextBox()
        Me.Label47 = New System.Windows.Forms.Label()
        Me.TxtProv = New System.Windows.Forms.TextBox()
        Me.BtnModifTecnico = New System.Windows.Forms.Button()
        Me.Label46 = New System.Windows.Forms.Label()
        Me.Label45 = New System.Windows.Forms.Label()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.TxtStrum = New System.Windows.Forms.TextBox()
        Me.TxtNumIscr = New System.Windows.Forms.TextBox()
        Me.TxtListQualifiche = New System.Windows.Forms.ComboBox()
        Me.TxtNome = New System.Windows.Forms.TextBox()
        Me.Label42 = New System.Windows.Forms.Label()
        Me.TxtListCognomi = New System.Windows.Forms.ComboBox()
        Me.Label41 = New System.Windows.Forms.Label()
        Me.btn_annulla = New System.Windows.Forms.Button()
        Me.BtnClose = New System.Windows.Forms.Button()
        Me.TabControl.SuspendLayout()
        Me.TabGenerale.SuspendLayout()
        Me.TabAspetto.SuspendLayout()
        Me.TabAiuti.SuspendLayout()
        Me.TabSistema.SuspendLayout()
        Me.TabParametratura.SuspendLayout()
        Me.TabPregeo.SuspendLayout()
        Me.TabTecnici.SuspendLayout()
        Me.SuspendLayout()
        'TabControl
        Me.TabControl.Controls.Add(Me.TabGenerale)
        Me.TabControl.Controls.Add(Me.TabAspetto)
        Me.TabControl.Controls.Add(Me.TabAiuti)
        Me.TabControl.Controls.Add(Me.TabSistema)
        Me.TabControl.Controls.Add(Me.TabParametratura)
        Me.TabControl.Controls.Add(Me.TabPregeo)
        Me.TabControl.Controls.Add(Me.TabTecnici)
        Me.TabControl.Location = New System.Drawing.Point(12, 12)
        Me.TabControl.Name = "TabControl"
        Me.TabControl.SelectedIndex = 0
        Me.TabControl.Size = New System.Drawing.Size(466, 426)
        Me.TabControl.TabIndex = 0
        'TabGenerale
        Me.TabGenerale.Controls.Add(Me.ListVerAutoCAD)
        Me.TabGenerale.Controls.Add(Me.Label60)
        Me.TabGenerale.Controls.Add(Me.Label59)
        Me.TabGenerale.Controls.Add(Me.DimFontModoRil)
        Me.TabGenerale.Controls.Add(Me.Label57)
        Me.TabGenerale.Controls.Add(Me.OpTablet)
        Me.TabGenerale.Controls.Add(Me.Label56)
        Me.TabGenerale.Controls.Add(Me.DimFontGrid)
        Me.TabGenerale.Controls.Add(Me.Label55)
        Me.TabGenerale.Controls.Add(Me.Label54)
        Me.TabGenerale.Controls.Add(Me.DimFontTB)
        Me.TabGenerale.Controls.Add(Me.Label53)
        Me.TabGenerale.Controls.Add(Me.TxtMinAutosave)
        Me.TabGenerale.Controls.Add(Me.OpAutosave)
        Me.TabGenerale.Controls.Add(Me.OpAggAuto)
        Me.TabGenerale.Controls.Add(Me.Label11)
        Me.TabGenerale.Location = New System.Drawing.Point(4, 22)
        Me.TabGenerale.Name = "TabGenerale"
        Me.TabGenerale.Padding = New System.Windows.Forms.Padding(3)
        Me.TabGenerale.Size = New System.Drawing.Size(458, 400)
        Me.TabGenerale.TabIndex = 6
        Me.TabGenerale.Text = "Generale"
        Me.TabGenerale.UseVisualStyleBackColor = True
        'ListVerAutoCAD
        Me.ListVerAutoCAD.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ListVerAutoCAD.FormattingEnabled = True
        Me.ListVerAutoCAD.Location = New System.Drawing.Point(9, 278)
        Me.ListVerAutoCAD.Name = "ListVerAutoCAD"
        Me.ListVerAutoCAD.Size = New System.Drawing.Size(267, 21)
        Me.ListVerAutoCAD.TabIndex = 11
        'Label60
        Me.Label60.AutoSize = True
        Me.Label60.Location = New System.Drawing.Point(6, 262)
        Me.Label60.Name = "Label60"
        Me.Label60.Size = New System.Drawing.Size(163, 13)
        Me.Label60.TabIndex = 63
        Me.Label60.Text = "Versione di AutoCAD® utilizzata :"
        'Label59
        Me.Label59.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.Label59.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.Label59.Location = New System.Drawing.Point(3, 232)
        Me.Label59.Name = "Label59"
        Me.Label59.Size = New System.Drawing.Size(452, 15)
        Me.Label59.TabIndex = 62
        Me.Label59.Text = "AutoCAD ®"
        'DimFontModoRil
        Me.DimFontModoRil.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DimFontModoRil.FormattingEnabled = True
        Me.DimFontModoRil.Location = New System.Drawing.Point(202, 192)
        Me.DimFontModoRil.Name = "DimFontModoRil"
        Me.DimFontModoRil.Size = New System.Drawing.Size(74, 21)
        Me.DimFontModoRil.TabIndex = 10
        Me.DimFontModoRil.Visible = False
        'Label57
        Me.Label57.AutoSize = True
        Me.Label57.Location = New System.Drawing.Point(6, 195)
        Me.Label57.Name = "Label57"
        Me.Label57.Size = New System.Drawing.Size(182, 13)
        Me.Label57.TabIndex = 9
        Me.Label57.Text = "Dimensione font per modalità rilievo ="
        Me.Label57.Visible = False
        'OpTablet
        Me.OpTablet.AutoSize = True
        Me.OpTablet.Location = New System.Drawing.Point(9, 168)
        Me.OpTablet.Name = "OpTablet"
        Me.OpTablet.Size = New System.Drawing.Size(232, 17)
        Me.OpTablet.TabIndex = 8
        Me.OpTablet.Text = "Ottimizza interfaccia per utilizzo su tablet PC"
        Me.OpTablet.UseVisualStyleBackColor = True
        Me.OpTablet.Visible = False
        'Label56
        Me.Label56.AutoSize = True
        Me.Label56.Location = New System.Drawing.Point(6, 141)
        Me.Label56.Name = "Label56"
        Me.Label56.Size = New System.Drawing.Size(142, 13)
        Me.Label56.TabIndex = 6
        Me.Label56.Text = "Dimensione font griglie dati ="
        'DimFontGrid
        Me.DimFontGrid.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DimFontGrid.FormattingEnabled = True
        Me.DimFontGrid.Location = New System.Drawing.Point(202, 138)
        Me.DimFontGrid.Name = "DimFontGrid"
        Me.DimFontGrid.Size = New System.Drawing.Size(74, 21)
        Me.DimFontGrid.TabIndex = 7
        'Label55
        Me.Label55.AutoSize = True
        Me.Label55.Location = New System.Drawing.Point(6, 114)
        Me.Label55.Name = "Label55"
        Me.Label55.Size = New System.Drawing.Size(164, 13)
        Me.Label55.TabIndex = 4
        Me.Label55.Text = "Dimensione font barre strumenti ="
        'Label54
        Me.Label54.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.Label54.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.Label54.Location = New System.Drawing.Point(3, 85)
        Me.Label54.Name = "Label54"
        Me.Label54.Size = New System.Drawing.Size(452, 15)
        Me.Label54.TabIndex = 52
        Me.Label54.Text = "Interfaccia grafica"
        'DimFontTB
        Me.DimFontTB.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DimFontTB.FormattingEnabled = True
        Me.DimFontTB.Location = New System.Drawing.Point(202, 111)
        Me.DimFontTB.Name = "DimFontTB"
        Me.DimFontTB.Size = New System.Drawing.Size(74, 21)
        Me.DimFontTB.TabIndex = 5
        'Label53
        Me.Label53.AutoSize = True
        Me.Label53.Location = New System.Drawing.Point(290, 52)
        Me.Label53.Name = "Label53"
        Me.Label53.Size = New System.Drawing.Size(34, 13)
        Me.Label53.TabIndex = 3
        Me.Label53.Text = "minuti"
        'TxtMinAutosave
        Me.TxtMinAutosave.Location = New System.Drawing.Point(202, 49)
        Me.TxtMinAutosave.MaxLength = 4
        Me.TxtMinAutosave.Name = "TxtMinAutosave"
        Me.TxtMinAutosave.Size = New System.Drawing.Size(80, 20)
        Me.TxtMinAutosave.TabIndex = 2
        'OpAutosave
        Me.OpAutosave.AutoSize = True
        Me.OpAutosave.Location = New System.Drawing.Point(9, 51)
        Me.OpAutosave.Name = "OpAutosave"
        Me.OpAutosave.Size = New System.Drawing.Size(189, 17)
        Me.OpAutosave.TabIndex = 1
        Me.OpAutosave.Text = "Abilita salvataggio automatico ogni"
        Me.OpAutosave.UseVisualStyleBackColor = True
        'OpAggAuto
        Me.OpAggAuto.AutoSize = True
        Me.OpAggAuto.Checked = True
        Me.OpAggAuto.CheckState = System.Windows.Forms.CheckState.Checked
        Me.OpAggAuto.Location = New System.Drawing.Point(9, 28)
        Me.OpAggAuto.Name = "OpAggAuto"
        Me.OpAggAuto.Size = New System.Drawing.Size(239, 17)
        Me.OpAggAuto.TabIndex = 0
        Me.OpAggAuto.Text = "Verifica la presenza di aggiornamenti all'avvio"
        Me.OpAggAuto.UseVisualStyleBackColor = True
        'Label11
        Me.Label11.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.Label11.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.Label11.Location = New System.Drawing.Point(3, 3)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(452, 15)
        Me.Label11.TabIndex = 28
        Me.Label11.Text = "Impostazioni generali del programma"
        'TabAspetto
        Me.TabAspetto.Controls.Add(Me.ListQualRaster)
        Me.TabAspetto.Controls.Add(Me.Label58)
        Me.TabAspetto.Controls.Add(Me.OpRas3D)
        Me.TabAspetto.Controls.Add(Me.OpZoomRasON)
        Me.TabAspetto.Controls.Add(Me.opCurvePoli)
        Me.TabAspetto.Controls.Add(Me.opBordoRaster)
        Me.TabAspetto.Controls.Add(Me.opFaccia3D)
        Me.TabAspetto.Controls.Add(Me.opIconaAssi)
        Me.TabAspetto.Controls.Add(Me.opSpessVideo)
        Me.TabAspetto.Controls.Add(Me.opIntelliList)
        Me.TabAspetto.Controls.Add(Me.Label7)
        Me.TabAspetto.Controls.Add(Me.txtFattZoom)
        Me.TabAspetto.Controls.Add(Me.ListInfoDin)
        Me.TabAspetto.Controls.Add(Me.Label6)
        Me.TabAspetto.Controls.Add(Me.Label5)
        Me.TabAspetto.Controls.Add(Me.Label3)
        Me.TabAspetto.Controls.Add(Me.TxtRotazAssi)
        Me.TabAspetto.Controls.Add(Me.ListDimCurs)
        Me.TabAspetto.Controls.Add(Me.Label2)
        Me.TabAspetto.Controls.Add(Me.Label1)
        Me.TabAspetto.Controls.Add(Me.lbl_colore)
        Me.TabAspetto.Controls.Add(Me.btn_sel_colore)
        Me.TabAspetto.Location = New System.Drawing.Point(4, 22)
        Me.TabAspetto.Name = "TabAspetto"
        Me.TabAspetto.Padding = New System.Windows.Forms.Padding(3)
        Me.TabAspetto.Size = New System.Drawing.Size(458, 400)
        Me.TabAspetto.TabIndex = 0
        Me.TabAspetto.Text = "Aspetto"
        Me.TabAspetto.UseVisualStyleBackColor = True
        'ListQualRaster
        Me.ListQualRaster.FormattingEnabled = True
        Me.ListQualRaster.Location = New System.Drawing.Point(190, 159)
        Me.ListQualRaster.Name = "ListQualRaster"
        Me.ListQualRaster.Size = New System.Drawing.Size(150, 21)
        Me.ListQualRaster.TabIndex = 7
        'Label58
        Me.Label58.AutoSize = True
        Me.Label58.Location = New System.Drawing.Point(6, 162)
        Me.Label58.Name = "Label58"
        Me.Label58.Size = New System.Drawing.Size(146, 13)
        Me.Label58.TabIndex = 40
        Me.Label58.Text = "Qualità delle immagini raster ="
        'OpRas3D
        Me.OpRas3D.AutoSize = True
        Me.OpRas3D.Location = New System.Drawing.Point(9, 334)
        Me.OpRas3D.Name = "OpRas3D"
        Me.OpRas3D.Size = New System.Drawing.Size(221, 17)
        Me.OpRas3D.TabIndex = 14
        Me.OpRas3D.Text = "Visualizza immagini raster nella grafica 3D"
        Me.OpRas3D.UseVisualStyleBackColor = True
        'OpZoomRasON
        Me.OpZoomRasON.AutoSize = True
        Me.OpZoomRasON.Location = New System.Drawing.Point(9, 311)
        Me.OpZoomRasON.Name = "OpZoomRasON"
        Me.OpZoomRasON.Size = New System.Drawing.Size(267, 17)
        Me.OpZoomRasON.TabIndex = 13
        Me.OpZoomRasON.Text = "Visualizza immagini raster durante lo zoom dinamico"
        Me.OpZoomRasON.UseVisualStyleBackColor = True
        'opCurvePoli
        Me.opCurvePoli.AutoSize = True
        Me.opCurvePoli.Location = New System.Drawing.Point(9, 357)
        Me.opCurvePoli.Name = "opCurvePoli"
        Me.opCurvePoli.Size = New System.Drawing.Size(270, 17)
        Me.opCurvePoli.TabIndex = 15
        Me.opCurvePoli.Text = "Visualizza spezzata di selezione nelle curve di livello"
        Me.opCurvePoli.UseVisualStyleBackColor = True
        'opBordoRaster
        Me.opBordoRaster.AutoSize = True
        Me.opBordoRaster.Location = New System.Drawing.Point(9, 288)
        Me.opBordoRaster.Name = "opBordoRaster"
        Me.opBordoRaster.Size = New System.Drawing.Size(206, 17)
        Me.opBordoRaster.TabIndex = 12
        Me.opBordoRaster.Text = "Visualizza il bordo delle immagini raster"
        Me.opBordoRaster.UseVisualStyleBackColor = True
        'opFaccia3D
        Me.opFaccia3D.AutoSize = True
        Me.opFaccia3D.Location = New System.Drawing.Point(9, 265)
        Me.opFaccia3D.Name = "opFaccia3D"
        Me.opFaccia3D.Size = New System.Drawing.Size(295, 17)
        Me.opFaccia3D.TabIndex = 11
        Me.opFaccia3D.Text = "Visualizza le facce piene dei triangoli del DTM (facce 3D)"
        Me.opFaccia3D.UseVisualStyleBackColor = True
        'opIconaAssi
        Me.opIconaAssi.AutoSize = True
        Me.opIconaAssi.Location = New System.Drawing.Point(9, 242)
        Me.opIconaAssi.Name = "opIconaAssi"
        Me.opIconaAssi.Size = New System.Drawing.Size(198, 17)
        Me.opIconaAssi.TabIndex = 10
        Me.opIconaAssi.Text = "Attiva/Disattiva Icona assi cartesiani"
        Me.opIconaAssi.UseVisualStyleBackColor = True
        'opSpessVideo
        Me.opSpessVideo.AutoSize = True
        Me.opSpessVideo.Location = New System.Drawing.Point(9, 219)
        Me.opSpessVideo.Name = "opSpessVideo"
        Me.opSpessVideo.Size = New System.Drawing.Size(287, 17)
        Me.opSpessVideo.TabIndex = 9
        Me.opSpessVideo.Text = "Attiva/Disattiva la visualizzazione degli spessori a video"
        Me.opSpessVideo.UseVisualStyleBackColor = True
        'opIntelliList
        Me.opIntelliList.AutoSize = True
        Me.opIntelliList.Location = New System.Drawing.Point(9, 196)
        Me.opIntelliList.Name = "opIntelliList"
        Me.opIntelliList.Size = New System.Drawing.Size(142, 17)
        Me.opIntelliList.TabIndex = 8
        Me.opIntelliList.Text = "Attiva/Disattiva IntelliList"
        Me.opIntelliList.UseVisualStyleBackColor = True
        'Label7
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(6, 109)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(177, 13)
        Me.Label7.TabIndex = 31
        Me.Label7.Text = "Fattore ingrandimento wheel zoom ="
        'txtFattZoom
        Me.txtFattZoom.Location = New System.Drawing.Point(190, 106)
        Me.txtFattZoom.Name = "txtFattZoom"
        Me.txtFattZoom.Size = New System.Drawing.Size(150, 20)
        Me.txtFattZoom.TabIndex = 5
        'ListInfoDin
        Me.ListInfoDin.FormattingEnabled = True
        Me.ListInfoDin.Location = New System.Drawing.Point(190, 132)
        Me.ListInfoDin.Name = "ListInfoDin"
        Me.ListInfoDin.Size = New System.Drawing.Size(150, 21)
        Me.ListInfoDin.TabIndex = 6
        'Label6
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(6, 135)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(175, 13)
        Me.Label6.TabIndex = 28
        Me.Label6.Text = "Informazioni dinamiche su cursore ="
        'Label5
        Me.Label5.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.Label5.Location = New System.Drawing.Point(3, 3)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(452, 15)
        Me.Label5.TabIndex = 27
        Me.Label5.Text = "Aspetto e funzionalità dell'area di lavoro del CAD"
        'Label3
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(6, 83)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(140, 13)
        Me.Label3.TabIndex = 21
        Me.Label3.Text = "Rotazione assi del cursore ="
        'TxtRotazAssi
        Me.TxtRotazAssi.Location = New System.Drawing.Point(190, 80)
        Me.TxtRotazAssi.Name = "TxtRotazAssi"
        Me.TxtRotazAssi.Size = New System.Drawing.Size(150, 20)
        Me.TxtRotazAssi.TabIndex = 4
        'ListDimCurs
        Me.ListDimCurs.FormattingEnabled = True
        Me.ListDimCurs.Location = New System.Drawing.Point(190, 53)
        Me.ListDimCurs.Name = "ListDimCurs"
        Me.ListDimCurs.Size = New System.Drawing.Size(150, 21)
        Me.ListDimCurs.TabIndex = 3
        'Label2
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 57)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(147, 13)
        Me.Label2.TabIndex = 18
        Me.Label2.Text = "Dimensione assi del cursore ="
        'Label1
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 31)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(152, 13)
        Me.Label1.TabIndex = 18
        Me.Label1.Text = "Colore di sfondo della grafica ="
        'lbl_colore
        Me.lbl_colore.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_colore.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_colore.Location = New System.Drawing.Point(190, 29)
        Me.lbl_colore.Name = "lbl_colore"
        Me.lbl_colore.Size = New System.Drawing.Size(119, 18)
        Me.lbl_colore.TabIndex = 1
        Me.lbl_colore.Text = "7"
        Me.lbl_colore.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        'btn_sel_colore
        Me.btn_sel_colore.Location = New System.Drawing.Point(315, 26)
        Me.btn_sel_colore.Name = "btn_sel_colore"
        Me.btn_sel_colore.Size = New System.Drawing.Size(25, 25)
        Me.btn_sel_colore.TabIndex = 2
        Me.btn_sel_colore.Text = "..."
        Me.btn_sel_colore.UseVisualStyleBackColor = True
        'TabAiuti
        Me.TabAiuti.Controls.Add(Me.opOsnap13)
        Me.TabAiuti.Controls.Add(Me.opOsnap14)
        Me.TabAiuti.Controls.Add(Me.opOsnap12)
        Me.TabAiuti.Controls.Add(Me.Label15)
        Me.TabAiuti.Controls.Add(Me.txtDimSa)
        Me.TabAiuti.Controls.Add(Me.Label14)
        Me.TabAiuti.Controls.Add(Me.Label13)
        Me.TabAiuti.Controls.Add(Me.Label12)
        Me.TabAiuti.Controls.Add(Me.txtDimOsnap)
        Me.TabAiuti.Controls.Add(Me.Label10)
        Me.TabAiuti.Controls.Add(Me.txtPassoPuntPolar)
        Me.TabAiuti.Controls.Add(Me.opPuntPolar)
        Me.TabAiuti.Controls.Add(Me.opOsnap11)
        Me.TabAiuti.Controls.Add(Me.opOsnap10)
        Me.TabAiuti.Controls.Add(Me.opOsnap9)
        Me.TabAiuti.Controls.Add(Me.opOsnap8)
        Me.TabAiuti.Controls.Add(Me.opOsnap7)
        Me.TabAiuti.Controls.Add(Me.opOsnap6)
        Me.TabAiuti.Controls.Add(Me.opOsnap5)
        Me.TabAiuti.Controls.Add(Me.opOsnap4)
        Me.TabAiuti.Controls.Add(Me.opOsnap3)
        Me.TabAiuti.Controls.Add(Me.opOsnap2)
        Me.TabAiuti.Controls.Add(Me.opOsnap1)
        Me.TabAiuti.Controls.Add(Me.Label9)
        Me.TabAiuti.Controls.Add(Me.opOsnap)
        Me.TabAiuti.Controls.Add(Me.opOrto)
        Me.TabAiuti.Controls.Add(Me.Label8)
        Me.TabAiuti.Location = New System.Drawing.Point(4, 22)
        Me.TabAiuti.Name = "TabAiuti"
        Me.TabAiuti.Padding = New System.Windows.Forms.Padding(3)
        Me.TabAiuti.Size = New System.Drawing.Size(458, 400)
        Me.TabAiuti.TabIndex = 1
        Me.TabAiuti.Text = "Aiuti"
        Me.TabAiuti.UseVisualStyleBackColor = True
        'opOsnap13
        Me.opOsnap13.Image = CType(resources.GetObject("opOsnap13.Image"), System.Drawing.Image)
        Me.opOsnap13.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.opOsnap13.Location = New System.Drawing.Point(28, 259)
        Me.opOsnap13.Name = "opOsnap13"
        Me.opOsnap13.Size = New System.Drawing.Size(191, 28)
        Me.opOsnap13.TabIndex = 15
        Me.opOsnap13.Text = "Snap su griglia parametrica"
        Me.opOsnap13.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.opOsnap13.UseVisualStyleBackColor = True
        'opOsnap14
        Me.opOsnap14.Image = CType(resources.GetObject("opOsnap14.Image"), System.Drawing.Image)
        Me.opOsnap14.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.opOsnap14.Location = New System.Drawing.Point(225, 259)
        Me.opOsnap14.Name = "opOsnap14"
        Me.opOsnap14.Size = New System.Drawing.Size(211, 28)
        Me.opOsnap14.TabIndex = 16
        Me.opOsnap14.Text = "Snap su punto nuvola"
        Me.opOsnap14.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.opOsnap14.UseVisualStyleBackColor = True
        'opOsnap12
        Me.opOsnap12.Image = CType(resources.GetObject("opOsnap12.Image"), System.Drawing.Image)
        Me.opOsnap12.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.opOsnap12.Location = New System.Drawing.Point(225, 231)
        Me.opOsnap12.Name = "opOsnap12"
        Me.opOsnap12.Size = New System.Drawing.Size(211, 28)
        Me.opOsnap12.TabIndex = 14
        Me.opOsnap12.Text = "Snap ortogonale su faccia 3D"
        Me.opOsnap12.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.opOsnap12.UseVisualStyleBackColor = True
        'Label15
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(233, 320)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(28, 13)
        Me.Label15.TabIndex = 52
        Me.Label15.Text = "pixel"
        'txtDimSa
        Me.txtDimSa.Location = New System.Drawing.Point(172, 317)
        Me.txtDimSa.MaxLength = 3
        Me.txtDimSa.Name = "txtDimSa"
        Me.txtDimSa.Size = New System.Drawing.Size(55, 20)
        Me.txtDimSa.TabIndex = 18
        'Label14
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(25, 320)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(142, 13)
        Me.Label14.TabIndex = 50
        Me.Label14.Text = "Dimensione area selezione ="
        'Label13
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(233, 294)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(28, 13)
        Me.Label13.TabIndex = 49
        Me.Label13.Text = "pixel"
        'Label12
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(25, 294)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(143, 13)
        Me.Label12.TabIndex = 48
        Me.Label12.Text = "Dimensione simbolo Osnap ="
        'txtDimOsnap
        Me.txtDimOsnap.Location = New System.Drawing.Point(172, 291)
        Me.txtDimOsnap.MaxLength = 3
        Me.txtDimOsnap.Name = "txtDimOsnap"
        Me.txtDimOsnap.Size = New System.Drawing.Size(55, 20)
        Me.txtDimOsnap.TabIndex = 17
        'Label10
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(25, 369)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(136, 13)
        Me.Label10.TabIndex = 45
        Me.Label10.Text = "Passo puntamento polare ="
        'txtPassoPuntPolar
        Me.txtPassoPuntPolar.Location = New System.Drawing.Point(172, 366)
        Me.txtPassoPuntPolar.Name = "txtPassoPuntPolar"
        Me.txtPassoPuntPolar.Size = New System.Drawing.Size(55, 20)
        Me.txtPassoPuntPolar.TabIndex = 20
        'opPuntPolar
        Me.opPuntPolar.AutoSize = True
        Me.opPuntPolar.Location = New System.Drawing.Point(9, 343)
        Me.opPuntPolar.Name = "opPuntPolar"
        Me.opPuntPolar.Size = New System.Drawing.Size(190, 17)
        Me.opPuntPolar.TabIndex = 19
        Me.opPuntPolar.Text = "Attiva/Disattiva puntamento polare"
        Me.opPuntPolar.UseVisualStyleBackColor = True
        'opOsnap11
        Me.opOsnap11.Image = CType(resources.GetObject("opOsnap11.Image"), System.Drawing.Image)
        Me.opOsnap11.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.opOsnap11.Location = New System.Drawing.Point(225, 203)
        Me.opOsnap11.Name = "opOsnap11"
        Me.opOsnap11.Size = New System.Drawing.Size(227, 28)
        Me.opOsnap11.TabIndex = 12
        Me.opOsnap11.Text = "Snap su intersezione prolungamento"
        Me.opOsnap11.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.opOsnap11.UseVisualStyleBackColor = True
        'opOsnap10
        Me.opOsnap10.Image = CType(resources.GetObject("opOsnap10.Image"), System.Drawing.Image)
        Me.opOsnap10.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.opOsnap10.Location = New System.Drawing.Point(225, 175)
        Me.opOsnap10.Name = "opOsnap10"
        Me.opOsnap10.Size = New System.Drawing.Size(154, 28)
        Me.opOsnap10.TabIndex = 10
        Me.opOsnap10.Text = "Snap parallelo"
        Me.opOsnap10.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.opOsnap10.UseVisualStyleBackColor = True
        'opOsnap9
        Me.opOsnap9.Image = CType(resources.GetObject("opOsnap9.Image"), System.Drawing.Image)
        Me.opOsnap9.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.opOsnap9.Location = New System.Drawing.Point(225, 147)
        Me.opOsnap9.Name = "opOsnap9"
        Me.opOsnap9.Size = New System.Drawing.Size(154, 28)
        Me.opOsnap9.TabIndex = 8
        Me.opOsnap9.Text = "Snap tangente"
        Me.opOsnap9.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.opOsnap9.UseVisualStyleBackColor = True
        'opOsnap8
        Me.opOsnap8.Image = CType(resources.GetObject("opOsnap8.Image"), System.Drawing.Image)
        Me.opOsnap8.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.opOsnap8.Location = New System.Drawing.Point(225, 119)
        Me.opOsnap8.Name = "opOsnap8"
        Me.opOsnap8.Size = New System.Drawing.Size(154, 28)
        Me.opOsnap8.TabIndex = 6
        Me.opOsnap8.Text = "Snap perpendicolare"
        Me.opOsnap8.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.opOsnap8.UseVisualStyleBackColor = True
        'opOsnap7
        Me.opOsnap7.Image = CType(resources.GetObject("opOsnap7.Image"), System.Drawing.Image)
        Me.opOsnap7.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.opOsnap7.Location = New System.Drawing.Point(225, 91)
        Me.opOsnap7.Name = "opOsnap7"
        Me.opOsnap7.Size = New System.Drawing.Size(171, 28)
        Me.opOsnap7.TabIndex = 4
        Me.opOsnap7.Text = "Snap su posizione vicina"
        Me.opOsnap7.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.opOsnap7.UseVisualStyleBackColor = True
        'opOsnap6
        Me.opOsnap6.Image = CType(resources.GetObject("opOsnap6.Image"), System.Drawing.Image)
        Me.opOsnap6.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.opOsnap6.Location = New System.Drawing.Point(28, 231)
        Me.opOsnap6.Name = "opOsnap6"
        Me.opOsnap6.Size = New System.Drawing.Size(154, 28)
        Me.opOsnap6.TabIndex = 13
        Me.opOsnap6.Text = "Snap su intersezione"
        Me.opOsnap6.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.opOsnap6.UseVisualStyleBackColor = True
        'opOsnap5
        Me.opOsnap5.Image = CType(resources.GetObject("opOsnap5.Image"), System.Drawing.Image)
        Me.opOsnap5.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.opOsnap5.Location = New System.Drawing.Point(28, 203)
        Me.opOsnap5.Name = "opOsnap5"
        Me.opOsnap5.Size = New System.Drawing.Size(154, 28)
        Me.opOsnap5.TabIndex = 11
        Me.opOsnap5.Text = "Snap su quadrante"
        Me.opOsnap5.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.opOsnap5.UseVisualStyleBackColor = True
        'opOsnap4
        Me.opOsnap4.Image = CType(resources.GetObject("opOsnap4.Image"), System.Drawing.Image)
        Me.opOsnap4.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.opOsnap4.Location = New System.Drawing.Point(28, 175)
        Me.opOsnap4.Name = "opOsnap4"
        Me.opOsnap4.Size = New System.Drawing.Size(154, 28)
        Me.opOsnap4.TabIndex = 9
        Me.opOsnap4.Text = "Snap su centro"
        Me.opOsnap4.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.opOsnap4.UseVisualStyleBackColor = True
        'opOsnap3
        Me.opOsnap3.Image = CType(resources.GetObject("opOsnap3.Image"), System.Drawing.Image)
        Me.opOsnap3.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.opOsnap3.Location = New System.Drawing.Point(28, 147)
        Me.opOsnap3.Name = "opOsnap3"
        Me.opOsnap3.Size = New System.Drawing.Size(171, 28)
        Me.opOsnap3.TabIndex = 7
        Me.opOsnap3.Text = "Snap su punto medio"
        Me.opOsnap3.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.opOsnap3.UseVisualStyleBackColor = True
        'opOsnap2
        Me.opOsnap2.Image = CType(resources.GetObject("opOsnap2.Image"), System.Drawing.Image)
        Me.opOsnap2.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.opOsnap2.Location = New System.Drawing.Point(28, 119)
        Me.opOsnap2.Name = "opOsnap2"
        Me.opOsnap2.Size = New System.Drawing.Size(171, 28)
        Me.opOsnap2.TabIndex = 5
        Me.opOsnap2.Text = "Snap su punto topografico"
        Me.opOsnap2.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.opOsnap2.UseVisualStyleBackColor = True
        'opOsnap1
        Me.opOsnap1.Image = CType(resources.GetObject("opOsnap1.Image"), System.Drawing.Image)
        Me.opOsnap1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.opOsnap1.Location = New System.Drawing.Point(28, 91)
        Me.opOsnap1.Name = "opOsnap1"
        Me.opOsnap1.Size = New System.Drawing.Size(126, 28)
        Me.opOsnap1.TabIndex = 3
        Me.opOsnap1.Text = "Snap su estremità"
        Me.opOsnap1.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.opOsnap1.UseVisualStyleBackColor = True
        'Label9
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(25, 75)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(146, 13)
        Me.Label9.TabIndex = 2
        Me.Label9.Text = "Modalità di Snap ad oggetto :"
        'opOsnap
        Me.opOsnap.AutoSize = True
        Me.opOsnap.Location = New System.Drawing.Point(9, 51)
        Me.opOsnap.Name = "opOsnap"
        Me.opOsnap.Size = New System.Drawing.Size(227, 17)
        Me.opOsnap.TabIndex = 1
        Me.opOsnap.Text = "Attiva/Disattiva Snap ad oggetto (OSNAP)"
        Me.opOsnap.UseVisualStyleBackColor = True
        'opOrto
        Me.opOrto.AutoSize = True
        Me.opOrto.Location = New System.Drawing.Point(9, 28)
        Me.opOrto.Name = "opOrto"
        Me.opOrto.Size = New System.Drawing.Size(164, 17)
        Me.opOrto.TabIndex = 0
        Me.opOrto.Text = "Attiva/Disattiva modalità Orto"
        Me.opOrto.UseVisualStyleBackColor = True
        'Label8
        Me.Label8.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.Label8.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.Label8.Location = New System.Drawing.Point(3, 3)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(452, 15)
        Me.Label8.TabIndex = 28
        Me.Label8.Text = "Aiuti nel disegno"
        'TabSistema
        Me.TabSistema.Controls.Add(Me.Label68)
        Me.TabSistema.Controls.Add(Me.ListRappresentazioneAngolare)
        Me.TabSistema.Controls.Add(Me.Label17)
        Me.TabSistema.Controls.Add(Me.listDecAngSessag)
        Me.TabSistema.Controls.Add(Me.Label67)
        Me.TabSistema.Controls.Add(Me.ListDecQuotaScreen)
        Me.TabSistema.Controls.Add(Me.Label65)
        Me.TabSistema.Controls.Add(Me.ListDecQuota)
        Me.TabSistema.Controls.Add(Me.Label66)
        Me.TabSistema.Controls.Add(Me.ListDecCoordScreen)
        Me.TabSistema.Controls.Add(Me.Label64)
        Me.TabSistema.Controls.Add(Me.Label4)
        Me.TabSistema.Controls.Add(Me.ListUniAng)
        Me.TabSistema.Controls.Add(Me.ListModoQuota)
        Me.TabSistema.Controls.Add(Me.Label48)
        Me.TabSistema.Controls.Add(Me.ListUniMis)
        Me.TabSistema.Controls.Add(Me.Label36)
        Me.TabSistema.Controls.Add(Me.ListDecScarti)
        Me.TabSistema.Controls.Add(Me.ListDecAng)
        Me.TabSistema.Controls.Add(Me.ListDecCoord)
        Me.TabSistema.Controls.Add(Me.Label23)
        Me.TabSistema.Controls.Add(Me.Label22)
        Me.TabSistema.Controls.Add(Me.Label21)
        Me.TabSistema.Controls.Add(Me.ListDecMis)
        Me.TabSistema.Controls.Add(Me.Label20)
        Me.TabSistema.Controls.Add(Me.ListPrecGen)
        Me.TabSistema.Controls.Add(Me.Label19)
        Me.TabSistema.Controls.Add(Me.Label18)
        Me.TabSistema.Controls.Add(Me.TxtElevazione)
        Me.TabSistema.Controls.Add(Me.OpSistCatasto)
        Me.TabSistema.Controls.Add(Me.opSistCart)
        Me.TabSistema.Controls.Add(Me.Label16)
        Me.TabSistema.Location = New System.Drawing.Point(4, 22)
        Me.TabSistema.Name = "TabSistema"
        Me.TabSistema.Padding = New System.Windows.Forms.Padding(3)
        Me.TabSistema.Size = New System.Drawing.Size(458, 400)
        Me.TabSistema.TabIndex = 2
        Me.TabSistema.Text = "Sistema"
        Me.TabSistema.UseVisualStyleBackColor = True
        'Label68
        Me.Label68.AutoSize = True
        Me.Label68.Location = New System.Drawing.Point(6, 47)
        Me.Label68.Name = "Label68"
        Me.Label68.Size = New System.Drawing.Size(159, 13)
        Me.Label68.TabIndex = 61
        Me.Label68.Text = "Unità misura angolare topografia"
        'ListRappresentazioneAngolare
        Me.ListRappresentazioneAngolare.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ListRappresentazioneAngolare.FormattingEnabled = True
        Me.ListRappresentazioneAngolare.Location = New System.Drawing.Point(198, 44)
        Me.ListRappresentazioneAngolare.Name = "ListRappresentazioneAngolare"
        Me.ListRappresentazioneAngolare.Size = New System.Drawing.Size(132, 21)
        Me.ListRappresentazioneAngolare.TabIndex = 1
        'Label17
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(6, 233)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(137, 13)
        Me.Label17.TabIndex = 59
        Me.Label17.Text = "Decimali secondi sessages."
        'listDecAngSessag
        Me.listDecAngSessag.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.listDecAngSessag.FormattingEnabled = True
        Me.listDecAngSessag.Location = New System.Drawing.Point(198, 230)
        Me.listDecAngSessag.Name = "listDecAngSessag"
        Me.listDecAngSessag.Size = New System.Drawing.Size(132, 21)
        Me.listDecAngSessag.TabIndex = 9
        'Label67
        Me.Label67.AutoSize = True
        Me.Label67.Location = New System.Drawing.Point(6, 209)
        Me.Label67.Name = "Label67"
        Me.Label67.Size = New System.Drawing.Size(133, 13)
        Me.Label67.TabIndex = 57
        Me.Label67.Text = "Decimali angoli centesimali"
        'ListDecQuotaScreen
        Me.ListDecQuotaScreen.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ListDecQuotaScreen.FormattingEnabled = True
        Me.ListDecQuotaScreen.Location = New System.Drawing.Point(198, 326)
        Me.ListDecQuotaScreen.Name = "ListDecQuotaScreen"
        Me.ListDecQuotaScreen.Size = New System.Drawing.Size(132, 21)
        Me.ListDecQuotaScreen.TabIndex = 13
        'Label65
        Me.Label65.AutoSize = True
        Me.Label65.Location = New System.Drawing.Point(6, 328)
        Me.Label65.Name = "Label65"
        Me.Label65.Size = New System.Drawing.Size(129, 13)
        Me.Label65.TabIndex = 55
        Me.Label65.Text = "Decimali quote schermo ="
        'ListDecQuota
        Me.ListDecQuota.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ListDecQuota.FormattingEnabled = True
        Me.ListDecQuota.Location = New System.Drawing.Point(198, 302)
        Me.ListDecQuota.Name = "ListDecQuota"
        Me.ListDecQuota.Size = New System.Drawing.Size(132, 21)
        Me.ListDecQuota.TabIndex = 12
        'Label66
        Me.Label66.AutoSize = True
        Me.Label66.Location = New System.Drawing.Point(6, 305)
        Me.Label66.Name = "Label66"
        Me.Label66.Size = New System.Drawing.Size(77, 13)
        Me.Label66.TabIndex = 53
        Me.Label66.Text = "Decimali quote"
        'ListDecCoordScreen
        Me.ListDecCoordScreen.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ListDecCoordScreen.FormattingEnabled = True
        Me.ListDecCoordScreen.Location = New System.Drawing.Point(198, 278)
        Me.ListDecCoordScreen.Name = "ListDecCoordScreen"
        Me.ListDecCoordScreen.Size = New System.Drawing.Size(132, 21)
        Me.ListDecCoordScreen.TabIndex = 11
        'Label64
        Me.Label64.AutoSize = True
        Me.Label64.Location = New System.Drawing.Point(6, 280)
        Me.Label64.Name = "Label64"
        Me.Label64.Size = New System.Drawing.Size(152, 13)
        Me.Label64.TabIndex = 51
        Me.Label64.Text = "Decimali coordinate schermo ="
        'Label4
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(6, 71)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(153, 13)
        Me.Label4.TabIndex = 50
        Me.Label4.Text = "Unità misura angolare generica"
        'ListUniAng
        Me.ListUniAng.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ListUniAng.FormattingEnabled = True
        Me.ListUniAng.Location = New System.Drawing.Point(198, 68)
        Me.ListUniAng.Name = "ListUniAng"
        Me.ListUniAng.Size = New System.Drawing.Size(132, 21)
        Me.ListUniAng.TabIndex = 2
        'ListModoQuota
        Me.ListModoQuota.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ListModoQuota.FormattingEnabled = True
        Me.ListModoQuota.Location = New System.Drawing.Point(198, 158)
        Me.ListModoQuota.Name = "ListModoQuota"
        Me.ListModoQuota.Size = New System.Drawing.Size(132, 21)
        Me.ListModoQuota.TabIndex = 6
        'Label48
        Me.Label48.AutoSize = True
        Me.Label48.Location = New System.Drawing.Point(6, 161)
        Me.Label48.Name = "Label48"
        Me.Label48.Size = New System.Drawing.Size(109, 13)
        Me.Label48.TabIndex = 47
        Me.Label48.Text = "Quota Z piano CAD ="
        'ListUniMis
        Me.ListUniMis.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ListUniMis.FormattingEnabled = True
        Me.ListUniMis.Location = New System.Drawing.Point(198, 20)
        Me.ListUniMis.Name = "ListUniMis"
        Me.ListUniMis.Size = New System.Drawing.Size(132, 21)
        Me.ListUniMis.TabIndex = 0
        'Label36
        Me.Label36.AutoSize = True
        Me.Label36.Location = New System.Drawing.Point(6, 23)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(135, 13)
        Me.Label36.TabIndex = 45
        Me.Label36.Text = "Unità di misura topografica "
        'ListDecScarti
        Me.ListDecScarti.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ListDecScarti.FormattingEnabled = True
        Me.ListDecScarti.Location = New System.Drawing.Point(198, 351)
        Me.ListDecScarti.Name = "ListDecScarti"
        Me.ListDecScarti.Size = New System.Drawing.Size(132, 21)
        Me.ListDecScarti.TabIndex = 14
        'ListDecAng
        Me.ListDecAng.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ListDecAng.FormattingEnabled = True
        Me.ListDecAng.Location = New System.Drawing.Point(198, 206)
        Me.ListDecAng.Name = "ListDecAng"
        Me.ListDecAng.Size = New System.Drawing.Size(132, 21)
        Me.ListDecAng.TabIndex = 8
        'ListDecCoord
        Me.ListDecCoord.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ListDecCoord.FormattingEnabled = True
        Me.ListDecCoord.Location = New System.Drawing.Point(198, 254)
        Me.ListDecCoord.Name = "ListDecCoord"
        Me.ListDecCoord.Size = New System.Drawing.Size(132, 21)
        Me.ListDecCoord.TabIndex = 10
        'Label23
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(6, 352)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(84, 13)
        Me.Label23.TabIndex = 41
        Me.Label23.Text = "Decimali scarti ="
        'Label22
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(6, 257)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(109, 13)
        Me.Label22.TabIndex = 40
        Me.Label22.Text = "Decimali coordinate ="
        'Label21
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(-132, 372)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(87, 13)
        Me.Label21.TabIndex = 39
        Me.Label21.Text = "Decimali angoli ="
        'ListDecMis
        Me.ListDecMis.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ListDecMis.FormattingEnabled = True
        Me.ListDecMis.Location = New System.Drawing.Point(198, 182)
        Me.ListDecMis.Name = "ListDecMis"
        Me.ListDecMis.Size = New System.Drawing.Size(132, 21)
        Me.ListDecMis.TabIndex = 7
        'Label20
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(6, 185)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(98, 13)
        Me.Label20.TabIndex = 37
        Me.Label20.Text = "Decimali distanze ="
        'ListPrecGen
        Me.ListPrecGen.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ListPrecGen.FormattingEnabled = True
        Me.ListPrecGen.Location = New System.Drawing.Point(198, 376)
        Me.ListPrecGen.Name = "ListPrecGen"
        Me.ListPrecGen.Size = New System.Drawing.Size(132, 21)
        Me.ListPrecGen.TabIndex = 15
        'Label19
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(6, 379)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(70, 13)
        Me.Label19.TabIndex = 35
        Me.Label19.Text = "Decimali altro"
        'Label18
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(6, 139)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(140, 13)
        Me.Label18.TabIndex = 33
        Me.Label18.Text = "Elevazione piano di lavoro ="
        'TxtElevazione
        Me.TxtElevazione.Location = New System.Drawing.Point(198, 135)
        Me.TxtElevazione.Name = "TxtElevazione"
        Me.TxtElevazione.Size = New System.Drawing.Size(132, 20)
        Me.TxtElevazione.TabIndex = 5
        'OpSistCatasto
        Me.OpSistCatasto.AutoSize = True
        Me.OpSistCatasto.Location = New System.Drawing.Point(9, 114)
        Me.OpSistCatasto.Name = "OpSistCatasto"
        Me.OpSistCatasto.Size = New System.Drawing.Size(222, 17)
        Me.OpSistCatasto.TabIndex = 4
        Me.OpSistCatasto.Text = "Sistema di riferimento Catastale (Nord = X)"
        Me.OpSistCatasto.UseVisualStyleBackColor = True
        'opSistCart
        Me.opSistCart.AutoSize = True
        Me.opSistCart.Checked = True
        Me.opSistCart.Location = New System.Drawing.Point(9, 91)
        Me.opSistCart.Name = "opSistCart"
        Me.opSistCart.Size = New System.Drawing.Size(220, 17)
        Me.opSistCart.TabIndex = 3
        Me.opSistCart.TabStop = True
        Me.opSistCart.Text = "Sistema di riferimento Cartesiano (X = Est)"
        Me.opSistCart.UseVisualStyleBackColor = True
        'Label16
        Me.Label16.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.Label16.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.Label16.Location = New System.Drawing.Point(3, 3)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(452, 15)
        Me.Label16.TabIndex = 29
        Me.Label16.Text = "Unità misure - cifre decimale"
        'TabParametratura
        Me.TabParametratura.Controls.Add(Me.Label35)
        Me.TabParametratura.Controls.Add(Me.txt_maxY_param)
        Me.TabParametratura.Controls.Add(Me.Label34)
        Me.TabParametratura.Controls.Add(Me.txt_minY_param)
        Me.TabParametratura.Controls.Add(Me.Label33)
        Me.TabParametratura.Controls.Add(Me.txt_maxX_param)
        Me.TabParametratura.Controls.Add(Me.Label32)
        Me.TabParametratura.Controls.Add(Me.Label31)
        Me.TabParametratura.Controls.Add(Me.txt_minX_param)
        Me.TabParametratura.Controls.Add(Me.Label30)
        Me.TabParametratura.Controls.Add(Me.txt_passoY_param)
        Me.TabParametratura.Controls.Add(Me.Label29)
        Me.TabParametratura.Controls.Add(Me.txt_passoX_param)
        Me.TabParametratura.Controls.Add(Me.Label28)
        Me.TabParametratura.Controls.Add(Me.btn_sel_font_param)
        Me.TabParametratura.Controls.Add(Me.lbl_font_param)
        Me.TabParametratura.Controls.Add(Me.Label27)
        Me.TabParametratura.Controls.Add(Me.txt_dim_croce_param)
        Me.TabParametratura.Controls.Add(Me.Label26)
        Me.TabParametratura.Controls.Add(Me.txt_dim_font_param)
        Me.TabParametratura.Controls.Add(Me.Label25)
        Me.TabParametratura.Controls.Add(Me.lbl_layer_param)
        Me.TabParametratura.Controls.Add(Me.btn_sel_layer)
        Me.TabParametratura.Controls.Add(Me.op_param_tipo5)
        Me.TabParametratura.Controls.Add(Me.op_param_tipo4)
        Me.TabParametratura.Controls.Add(Me.op_param_tipo3)
        Me.TabParametratura.Controls.Add(Me.op_param_tipo2)
        Me.TabParametratura.Controls.Add(Me.op_param_tipo1)
        Me.TabParametratura.Controls.Add(Me.op_parametratura)
        Me.TabParametratura.Controls.Add(Me.Label24)
        Me.TabParametratura.Location = New System.Drawing.Point(4, 22)
        Me.TabParametratura.Name = "TabParametratura"
        Me.TabParametratura.Padding = New System.Windows.Forms.Padding(3)
        Me.TabParametratura.Size = New System.Drawing.Size(458, 400)
        Me.TabParametratura.TabIndex = 3
        Me.TabParametratura.Text = "Parametratura"
        Me.TabParametratura.UseVisualStyleBackColor = True
        'Label35
        Me.Label35.AutoSize = True
        Me.Label35.Location = New System.Drawing.Point(240, 341)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(46, 13)
        Me.Label35.TabIndex = 59
        Me.Label35.Text = "Max Y ="
        'txt_maxY_param
        Me.txt_maxY_param.Location = New System.Drawing.Point(298, 338)
        Me.txt_maxY_param.Name = "txt_maxY_param"
        Me.txt_maxY_param.Size = New System.Drawing.Size(154, 20)
        Me.txt_maxY_param.TabIndex = 58
        'Label34
        Me.Label34.AutoSize = True
        Me.Label34.Location = New System.Drawing.Point(18, 341)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(43, 13)
        Me.Label34.TabIndex = 57
        Me.Label34.Text = "Min Y ="
        'txt_minY_param
        Me.txt_minY_param.Location = New System.Drawing.Point(76, 338)
        Me.txt_minY_param.Name = "txt_minY_param"
        Me.txt_minY_param.Size = New System.Drawing.Size(154, 20)
        Me.txt_minY_param.TabIndex = 56
        'Label33
        Me.Label33.AutoSize = True
        Me.Label33.Location = New System.Drawing.Point(240, 315)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(46, 13)
        Me.Label33.TabIndex = 55
        Me.Label33.Text = "Max X ="
        'txt_maxX_param
        Me.txt_maxX_param.Location = New System.Drawing.Point(298, 312)
        Me.txt_maxX_param.Name = "txt_maxX_param"
        Me.txt_maxX_param.Size = New System.Drawing.Size(154, 20)
        Me.txt_maxX_param.TabIndex = 54
        'Label32
        Me.Label32.AutoSize = True
        Me.Label32.Location = New System.Drawing.Point(18, 290)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(61, 13)
        Me.Label32.TabIndex = 53
        Me.Label32.Text = "Estensioni :"
        'Label31
        Me.Label31.AutoSize = True
        Me.Label31.Location = New System.Drawing.Point(18, 315)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(43, 13)
        Me.Label31.TabIndex = 52
        Me.Label31.Text = "Min X ="
        'txt_minX_param
        Me.txt_minX_param.Location = New System.Drawing.Point(76, 312)
        Me.txt_minX_param.Name = "txt_minX_param"
        Me.txt_minX_param.Size = New System.Drawing.Size(154, 20)
        Me.txt_minX_param.TabIndex = 51
        'Label30
        Me.Label30.AutoSize = True
        Me.Label30.Location = New System.Drawing.Point(240, 262)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(55, 13)
        Me.Label30.TabIndex = 50
        Me.Label30.Text = "Passo Y ="
        'txt_passoY_param
        Me.txt_passoY_param.Location = New System.Drawing.Point(298, 259)
        Me.txt_passoY_param.Name = "txt_passoY_param"
        Me.txt_passoY_param.Size = New System.Drawing.Size(154, 20)
        Me.txt_passoY_param.TabIndex = 49
        'Label29
        Me.Label29.AutoSize = True
        Me.Label29.Location = New System.Drawing.Point(18, 262)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(55, 13)
        Me.Label29.TabIndex = 48
        Me.Label29.Text = "Passo X ="
        'txt_passoX_param
        Me.txt_passoX_param.Location = New System.Drawing.Point(76, 259)
        Me.txt_passoX_param.Name = "txt_passoX_param"
        Me.txt_passoX_param.Size = New System.Drawing.Size(154, 20)
        Me.txt_passoX_param.TabIndex = 47
        'Label28
        Me.Label28.AutoSize = True
        Me.Label28.Location = New System.Drawing.Point(19, 206)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(92, 13)
        Me.Label28.TabIndex = 46
        Me.Label28.Text = "Carattere ( font ) ="
        'btn_sel_font_param
        Me.btn_sel_font_param.Location = New System.Drawing.Point(427, 200)
        Me.btn_sel_font_param.Name = "btn_sel_font_param"
        Me.btn_sel_font_param.Size = New System.Drawing.Size(25, 25)
        Me.btn_sel_font_param.TabIndex = 45
        Me.btn_sel_font_param.Text = "..."
        Me.btn_sel_font_param.UseVisualStyleBackColor = True
        'lbl_font_param
        Me.lbl_font_param.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_font_param.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_font_param.Location = New System.Drawing.Point(127, 203)
        Me.lbl_font_param.Name = "lbl_font_param"
        Me.lbl_font_param.Size = New System.Drawing.Size(294, 18)
        Me.lbl_font_param.TabIndex = 44
        Me.lbl_font_param.Text = "- - -"
        Me.lbl_font_param.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        'Label27
        Me.Label27.AutoSize = True
        Me.Label27.Location = New System.Drawing.Point(240, 234)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(113, 13)
        Me.Label27.TabIndex = 43
        Me.Label27.Text = "Dimensione crocetta ="
        'txt_dim_croce_param
        Me.txt_dim_croce_param.Location = New System.Drawing.Point(362, 231)
        Me.txt_dim_croce_param.Name = "txt_dim_croce_param"
        Me.txt_dim_croce_param.Size = New System.Drawing.Size(90, 20)
        Me.txt_dim_croce_param.TabIndex = 42
        'Label26
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(19, 234)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(116, 13)
        Me.Label26.TabIndex = 41
        Me.Label26.Text = "Dimensione carattere ="
        'txt_dim_font_param
        Me.txt_dim_font_param.Location = New System.Drawing.Point(140, 231)
        Me.txt_dim_font_param.Name = "txt_dim_font_param"
        Me.txt_dim_font_param.Size = New System.Drawing.Size(90, 20)
        Me.txt_dim_font_param.TabIndex = 40
        'Label25
        Me.Label25.AutoSize = True
        Me.Label25.Location = New System.Drawing.Point(19, 175)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(102, 13)
        Me.Label25.TabIndex = 39
        Me.Label25.Text = "Layer della grafica ="
        'lbl_layer_param
        Me.lbl_layer_param.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_layer_param.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_layer_param.Location = New System.Drawing.Point(127, 172)
        Me.lbl_layer_param.Name = "lbl_layer_param"
        Me.lbl_layer_param.Size = New System.Drawing.Size(294, 18)
        Me.lbl_layer_param.TabIndex = 37
        Me.lbl_layer_param.Text = "Vari"
        Me.lbl_layer_param.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        'btn_sel_layer
        Me.btn_sel_layer.Location = New System.Drawing.Point(427, 169)
        Me.btn_sel_layer.Name = "btn_sel_layer"
        Me.btn_sel_layer.Size = New System.Drawing.Size(25, 25)
        Me.btn_sel_layer.TabIndex = 38
        Me.btn_sel_layer.Text = "..."
        Me.btn_sel_layer.UseVisualStyleBackColor = True
        'op_param_tipo5
        Me.op_param_tipo5.AutoSize = True
        Me.op_param_tipo5.Location = New System.Drawing.Point(21, 143)
        Me.op_param_tipo5.Name = "op_param_tipo5"
        Me.op_param_tipo5.Size = New System.Drawing.Size(169, 17)
        Me.op_param_tipo5.TabIndex = 36
        Me.op_param_tipo5.Text = "Squadratura e crocette interne"
        Me.op_param_tipo5.UseVisualStyleBackColor = True
        'op_param_tipo4
        Me.op_param_tipo4.AutoSize = True
        Me.op_param_tipo4.Location = New System.Drawing.Point(21, 120)
        Me.op_param_tipo4.Name = "op_param_tipo4"
        Me.op_param_tipo4.Size = New System.Drawing.Size(145, 17)
        Me.op_param_tipo4.TabIndex = 35
        Me.op_param_tipo4.Text = "Squadratura e coordinate"
        Me.op_param_tipo4.UseVisualStyleBackColor = True
        'op_param_tipo3
        Me.op_param_tipo3.AutoSize = True
        Me.op_param_tipo3.Location = New System.Drawing.Point(21, 97)
        Me.op_param_tipo3.Name = "op_param_tipo3"
        Me.op_param_tipo3.Size = New System.Drawing.Size(209, 17)
        Me.op_param_tipo3.TabIndex = 34
        Me.op_param_tipo3.Text = "Crocette e coordinate solo su perimetro"
        Me.op_param_tipo3.UseVisualStyleBackColor = True
        'op_param_tipo2
        Me.op_param_tipo2.AutoSize = True
        Me.op_param_tipo2.Location = New System.Drawing.Point(21, 74)
        Me.op_param_tipo2.Name = "op_param_tipo2"
        Me.op_param_tipo2.Size = New System.Drawing.Size(274, 17)
        Me.op_param_tipo2.TabIndex = 33
        Me.op_param_tipo2.Text = "Crocette interne + Crocette e coordinate su perimetro"
        Me.op_param_tipo2.UseVisualStyleBackColor = True
        'op_param_tipo1
        Me.op_param_tipo1.AutoSize = True
        Me.op_param_tipo1.Checked = True
        Me.op_param_tipo1.Location = New System.Drawing.Point(21, 51)
        Me.op_param_tipo1.Name = "op_param_tipo1"
        Me.op_param_tipo1.Size = New System.Drawing.Size(165, 17)
        Me.op_param_tipo1.TabIndex = 32
        Me.op_param_tipo1.TabStop = True
        Me.op_param_tipo1.Text = "Crocette e coordinate su tutto"
        Me.op_param_tipo1.UseVisualStyleBackColor = True
        'op_parametratura
        Me.op_parametratura.AutoSize = True
        Me.op_parametratura.Location = New System.Drawing.Point(9, 28)
        Me.op_parametratura.Name = "op_parametratura"
        Me.op_parametratura.Size = New System.Drawing.Size(208, 17)
        Me.op_parametratura.TabIndex = 31
        Me.op_parametratura.Text = "Attiva/Disattiva griglia di parametratura"
        Me.op_parametratura.UseVisualStyleBackColor = True
        'Label24
        Me.Label24.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.Label24.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.Label24.Location = New System.Drawing.Point(3, 3)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(452, 15)
        Me.Label24.TabIndex = 30
        Me.Label24.Text = "Imposta tipo e caratteristiche della griglia di parametratura"
        'TabPregeo
        Me.TabPregeo.Controls.Add(Me.ListVerPregeo)
        Me.TabPregeo.Controls.Add(Me.Label52)
        Me.TabPregeo.Controls.Add(Me.Label51)
        Me.TabPregeo.Controls.Add(Me.OpPregeoRTAA)
        Me.TabPregeo.Controls.Add(Me.OpPregeoNaz)
        Me.TabPregeo.Controls.Add(Me.Label40)
        Me.TabPregeo.Controls.Add(Me.TxtVerApag)
        Me.TabPregeo.Controls.Add(Me.Label38)
        Me.TabPregeo.Controls.Add(Me.Label39)
        Me.TabPregeo.Controls.Add(Me.btnSelDir)
        Me.TabPregeo.Controls.Add(Me.LblDirPregeo)
        Me.TabPregeo.Controls.Add(Me.Label37)
        Me.TabPregeo.Location = New System.Drawing.Point(4, 22)
        Me.TabPregeo.Name = "TabPregeo"
        Me.TabPregeo.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPregeo.Size = New System.Drawing.Size(458, 400)
        Me.TabPregeo.TabIndex = 4
        Me.TabPregeo.Text = "Pregeo"
        Me.TabPregeo.UseVisualStyleBackColor = True
        'ListVerPregeo
        Me.ListVerPregeo.FormattingEnabled = True
        Me.ListVerPregeo.Location = New System.Drawing.Point(103, 116)
        Me.ListVerPregeo.Name = "ListVerPregeo"
        Me.ListVerPregeo.Size = New System.Drawing.Size(159, 21)
        Me.ListVerPregeo.TabIndex = 58
        'Label52
        Me.Label52.AutoSize = True
        Me.Label52.Location = New System.Drawing.Point(268, 150)
        Me.Label52.Name = "Label52"
        Me.Label52.Size = New System.Drawing.Size(143, 13)
        Me.Label52.TabIndex = 57
        Me.Label52.Text = "( solo per Pregeo Nazionale )"
        'Label51
        Me.Label51.AutoSize = True
        Me.Label51.Location = New System.Drawing.Point(268, 119)
        Me.Label51.Name = "Label51"
        Me.Label51.Size = New System.Drawing.Size(115, 13)
        Me.Label51.TabIndex = 56
        Me.Label51.Text = "( 10.60-G / 9.0-RTAA )"
        'OpPregeoRTAA
        Me.OpPregeoRTAA.AutoSize = True
        Me.OpPregeoRTAA.Location = New System.Drawing.Point(180, 30)
        Me.OpPregeoRTAA.Name = "OpPregeoRTAA"
        Me.OpPregeoRTAA.Size = New System.Drawing.Size(195, 17)
        Me.OpPregeoRTAA.TabIndex = 55
        Me.OpPregeoRTAA.Text = "Pregeo Regione Trentino Alto Adige"
        Me.OpPregeoRTAA.UseVisualStyleBackColor = True
        'OpPregeoNaz
        Me.OpPregeoNaz.AutoSize = True
        Me.OpPregeoNaz.Checked = True
        Me.OpPregeoNaz.Location = New System.Drawing.Point(10, 30)
        Me.OpPregeoNaz.Name = "OpPregeoNaz"
        Me.OpPregeoNaz.Size = New System.Drawing.Size(109, 17)
        Me.OpPregeoNaz.TabIndex = 54
        Me.OpPregeoNaz.TabStop = True
        Me.OpPregeoNaz.Text = "Pregeo Nazionale"
        Me.OpPregeoNaz.UseVisualStyleBackColor = True
        'Label40
        Me.Label40.AutoSize = True
        Me.Label40.Location = New System.Drawing.Point(6, 150)
        Me.Label40.Name = "Label40"
        Me.Label40.Size = New System.Drawing.Size(86, 13)
        Me.Label40.TabIndex = 52
        Me.Label40.Text = "Versione APAG :"
        'TxtVerApag
        Me.TxtVerApag.Location = New System.Drawing.Point(103, 147)
        Me.TxtVerApag.Name = "TxtVerApag"
        Me.TxtVerApag.Size = New System.Drawing.Size(159, 20)
        Me.TxtVerApag.TabIndex = 51
        'Label38
        Me.Label38.AutoSize = True
        Me.Label38.Location = New System.Drawing.Point(6, 119)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(91, 13)
        Me.Label38.TabIndex = 49
        Me.Label38.Text = "Versione Pregeo :"
        'Label39
        Me.Label39.AutoSize = True
        Me.Label39.Location = New System.Drawing.Point(6, 62)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(167, 13)
        Me.Label39.TabIndex = 48
        Me.Label39.Text = "Cartella di installazione di Pregeo :"
        'btnSelDir
        Me.btnSelDir.Location = New System.Drawing.Point(427, 77)
        Me.btnSelDir.Name = "btnSelDir"
        Me.btnSelDir.Size = New System.Drawing.Size(25, 25)
        Me.btnSelDir.TabIndex = 47
        Me.btnSelDir.Text = "..."
        Me.btnSelDir.UseVisualStyleBackColor = True
        'LblDirPregeo
        Me.LblDirPregeo.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.LblDirPregeo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LblDirPregeo.Location = New System.Drawing.Point(6, 81)
        Me.LblDirPregeo.Name = "LblDirPregeo"
        Me.LblDirPregeo.Size = New System.Drawing.Size(415, 18)
        Me.LblDirPregeo.TabIndex = 46
        Me.LblDirPregeo.Text = "c:\pregeo"
        Me.LblDirPregeo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        'Label37
        Me.Label37.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.Label37.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.Label37.Location = New System.Drawing.Point(3, 3)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(452, 15)
        Me.Label37.TabIndex = 31
        Me.Label37.Text = "Impostazioni su Pregeo"
        'TabTecnici
        Me.TabTecnici.Controls.Add(Me.BtnSelFirma)
        Me.TabTecnici.Controls.Add(Me.Label63)
        Me.TabTecnici.Controls.Add(Me.TxtFirma)
        Me.TabTecnici.Controls.Add(Me.Label62)
        Me.TabTecnici.Controls.Add(Me.TxtPwdSister)
        Me.TabTecnici.Controls.Add(Me.Label61)
        Me.TabTecnici.Controls.Add(Me.TxtUserSister)
        Me.TabTecnici.Controls.Add(Me.Label50)
        Me.TabTecnici.Controls.Add(Me.TxtMailPEC)
        Me.TabTecnici.Controls.Add(Me.Label49)
        Me.TabTecnici.Controls.Add(Me.TxtCodFisc)
        Me.TabTecnici.Controls.Add(Me.Label47)
        Me.TabTecnici.Controls.Add(Me.TxtProv)
        Me.TabTecnici.Controls.Add(Me.BtnModifTecnico)
        Me.TabTecnici.Controls.Add(Me.Label46)
        Me.TabTecnici.Controls.Add(Me.Label45)
        Me.TabTecnici.Controls.Add(Me.Label44)
        Me.TabTecnici.Controls.Add(Me.Label43)
        Me.TabTecnici.Controls.Add(Me.TxtStrum)
        Me.TabTecnici.Controls.Add(Me.TxtNumIscr)
        Me.TabTecnici.Controls.Add(Me.TxtListQualifiche)
        Me.TabTecnici.Controls.Add(Me.TxtNome)
        Me.TabTecnici.Controls.Add(Me.Label42)
        Me.TabTecnici.Controls.Add(Me.TxtListCognomi)
        Me.TabTecnici.Controls.Add(Me.Label41)
        Me.TabTecnici.Location = New System.Drawing.Point(4, 22)
        Me.TabTecnici.Name = "TabTecnici"
        Me.TabTecnici.Padding = New System.Windows.Forms.Padding(3)
        Me.TabTecnici.Size = New System.Drawing.Size(458, 400)
        Me.TabTecnici.TabIndex = 5
        Me.TabTecnici.Text = "Tecnico"
        Me.TabTecnici.UseVisualStyleBackColor = True
        'BtnSelFirma
        Me.BtnSelFirma.Location = New System.Drawing.Point(386, 337)
        Me.BtnSelFirma.Margin = New System.Windows.Forms.Padding(2)
        Me.BtnSelFirma.Name = "BtnSelFirma"
        Me.BtnSelFirma.Size = New System.Drawing.Size(34, 21)
        Me.BtnSelFirma.TabIndex = 72
        Me.BtnSelFirma.Text = ". . ."
        Me.BtnSelFirma.UseVisualStyleBackColor = True
        'Label63
        Me.Label63.AutoSize = True
        Me.Label63.Location = New System.Drawing.Point(6, 341)
        Me.Label63.Name = "Label63"
        Me.Label63.Size = New System.Drawing.Size(77, 13)
        Me.Label63.TabIndex = 71
        Me.Label63.Text = "Firma digitale ="
        'TxtFirma
        Me.TxtFirma.Location = New System.Drawing.Point(132, 339)
        Me.TxtFirma.MaxLength = 40
        Me.TxtFirma.Name = "TxtFirma"
        Me.TxtFirma.Size = New System.Drawing.Size(250, 20)
        Me.TxtFirma.TabIndex = 70
        'Label62
        Me.Label62.AutoSize = True
        Me.Label62.Location = New System.Drawing.Point(6, 310)
        Me.Label62.Name = "Label62"
        Me.Label62.Size = New System.Drawing.Size(91, 13)
        Me.Label62.TabIndex = 69
        Me.Label62.Text = "Password Sister ="
        'TxtPwdSister
        Me.TxtPwdSister.Location = New System.Drawing.Point(132, 308)
        Me.TxtPwdSister.MaxLength = 40
        Me.TxtPwdSister.Name = "TxtPwdSister"
        Me.TxtPwdSister.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.TxtPwdSister.Size = New System.Drawing.Size(250, 20)
        Me.TxtPwdSister.TabIndex = 68
        'Label61
        Me.Label61.AutoSize = True
        Me.Label61.Location = New System.Drawing.Point(6, 280)
        Me.Label61.Name = "Label61"
        Me.Label61.Size = New System.Drawing.Size(125, 13)
        Me.Label61.TabIndex = 67
        Me.Label61.Text = "Nome accesso a Sister ="
        'TxtUserSister
        Me.TxtUserSister.Location = New System.Drawing.Point(132, 277)
        Me.TxtUserSister.MaxLength = 40
        Me.TxtUserSister.Name = "TxtUserSister"
        Me.TxtUserSister.Size = New System.Drawing.Size(250, 20)
        Me.TxtUserSister.TabIndex = 66
        'Label50
        Me.Label50.AutoSize = True
        Me.Label50.Location = New System.Drawing.Point(6, 249)
        Me.Label50.Name = "Label50"
        Me.Label50.Size = New System.Drawing.Size(71, 13)
        Me.Label50.TabIndex = 65
        Me.Label50.Text = "E. mail PEC ="
        'TxtMailPEC
        Me.TxtMailPEC.Location = New System.Drawing.Point(132, 246)
        Me.TxtMailPEC.MaxLength = 40
        Me.TxtMailPEC.Name = "TxtMailPEC"
        Me.TxtMailPEC.Size = New System.Drawing.Size(250, 20)
        Me.TxtMailPEC.TabIndex = 64
        'Label49
        Me.Label49.AutoSize = True
        Me.Label49.Location = New System.Drawing.Point(6, 218)
        Me.Label49.Name = "Label49"
        Me.Label49.Size = New System.Drawing.Size(82, 13)
        Me.Label49.TabIndex = 63
        Me.Label49.Text = "Codice fiscale ="
        'TxtCodFisc
        Me.TxtCodFisc.Location = New System.Drawing.Point(132, 215)
        Me.TxtCodFisc.MaxLength = 40
        Me.TxtCodFisc.Name = "TxtCodFisc"
        Me.TxtCodFisc.Size = New System.Drawing.Size(250, 20)
        Me.TxtCodFisc.TabIndex = 62
        'Label47
        Me.Label47.AutoSize = True
        Me.Label47.Location = New System.Drawing.Point(6, 125)
        Me.Label47.Name = "Label47"
        Me.Label47.Size = New System.Drawing.Size(60, 13)
        Me.Label47.TabIndex = 61
        Me.Label47.Text = "Provincia ="
        'TxtProv
        Me.TxtProv.Location = New System.Drawing.Point(132, 122)
        Me.TxtProv.MaxLength = 30
        Me.TxtProv.Name = "TxtProv"
        Me.TxtProv.Size = New System.Drawing.Size(250, 20)
        Me.TxtProv.TabIndex = 60
        'BtnModifTecnico
        Me.BtnModifTecnico.Location = New System.Drawing.Point(256, 363)
        Me.BtnModifTecnico.Name = "BtnModifTecnico"
        Me.BtnModifTecnico.Size = New System.Drawing.Size(125, 30)
        Me.BtnModifTecnico.TabIndex = 59
        Me.BtnModifTecnico.Text = "Modifica Tecnico"
        Me.BtnModifTecnico.UseVisualStyleBackColor = True
        'Label46
        Me.Label46.AutoSize = True
        Me.Label46.Location = New System.Drawing.Point(6, 187)
        Me.Label46.Name = "Label46"
        Me.Label46.Size = New System.Drawing.Size(89, 13)
        Me.Label46.TabIndex = 58
        Me.Label46.Text = "Strumentazione ="
        'Label45
        Me.Label45.AutoSize = True
        Me.Label45.Location = New System.Drawing.Point(6, 156)
        Me.Label45.Name = "Label45"
        Me.Label45.Size = New System.Drawing.Size(100, 13)
        Me.Label45.TabIndex = 57
        Me.Label45.Text = "Numero Iscrizione ="
        'Label44
        Me.Label44.AutoSize = True
        Me.Label44.Location = New System.Drawing.Point(6, 94)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(57, 13)
        Me.Label44.TabIndex = 56
        Me.Label44.Text = "Qualifica ="
        'Label43
        Me.Label43.AutoSize = True
        Me.Label43.Location = New System.Drawing.Point(6, 63)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(44, 13)
        Me.Label43.TabIndex = 55
        Me.Label43.Text = "Nome ="
        'TxtStrum
        Me.TxtStrum.Location = New System.Drawing.Point(132, 184)
        Me.TxtStrum.MaxLength = 40
        Me.TxtStrum.Name = "TxtStrum"
        Me.TxtStrum.Size = New System.Drawing.Size(250, 20)
        Me.TxtStrum.TabIndex = 54
        'TxtNumIscr
        Me.TxtNumIscr.Location = New System.Drawing.Point(132, 153)
        Me.TxtNumIscr.MaxLength = 7
        Me.TxtNumIscr.Name = "TxtNumIscr"
        Me.TxtNumIscr.Size = New System.Drawing.Size(250, 20)
        Me.TxtNumIscr.TabIndex = 53
        'TxtListQualifiche
        Me.TxtListQualifiche.FormattingEnabled = True
        Me.TxtListQualifiche.Location = New System.Drawing.Point(132, 91)
        Me.TxtListQualifiche.Name = "TxtListQualifiche"
        Me.TxtListQualifiche.Size = New System.Drawing.Size(250, 21)
        Me.TxtListQualifiche.TabIndex = 52
        'TxtNome
        Me.TxtNome.Location = New System.Drawing.Point(132, 60)
        Me.TxtNome.MaxLength = 40
        Me.TxtNome.Name = "TxtNome"
        Me.TxtNome.Size = New System.Drawing.Size(250, 20)
        Me.TxtNome.TabIndex = 51
        'Label42
        Me.Label42.AutoSize = True
        Me.Label42.Location = New System.Drawing.Point(6, 31)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(61, 13)
        Me.Label42.TabIndex = 50
        Me.Label42.Text = "Cognome ="
        'TxtListCognomi
        Me.TxtListCognomi.FormattingEnabled = True
        Me.TxtListCognomi.Location = New System.Drawing.Point(132, 28)
        Me.TxtListCognomi.Name = "TxtListCognomi"
        Me.TxtListCognomi.Size = New System.Drawing.Size(250, 21)
        Me.TxtListCognomi.TabIndex = 33
        'Label41
        Me.Label41.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.Label41.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.Label41.Location = New System.Drawing.Point(3, 3)
        Me.Label41.Name = "Label41"
        Me.Label41.Size = New System.Drawing.Size(452, 15)
        Me.Label41.TabIndex = 32
        Me.Label41.Text = "Lista dei tecnici che utilizzano il programma"
        'btn_annulla
        Me.btn_annulla.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btn_annulla.Image = CType(resources.GetObject("btn_annulla.Image"), System.Drawing.Image)
        Me.btn_annulla.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_annulla.Location = New System.Drawing.Point(359, 444)
        Me.btn_annulla.Name = "btn_annulla"
        Me.btn_annulla.Size = New System.Drawing.Size(115, 40)
        Me.btn_annulla.TabIndex = 1
        Me.btn_annulla.Text = "&Annulla"
        Me.btn_annulla.UseVisualStyleBackColor = True
        'BtnClose
        Me.BtnClose.Image = CType(resources.GetObject("BtnClose.Image"), System.Drawing.Image)
        Me.BtnClose.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnClose.Location = New System.Drawing.Point(238, 444)
        Me.BtnClose.Name = "BtnClose"
        Me.BtnClose.Size = New System.Drawing.Size(115, 40)
        Me.BtnClose.TabIndex = 0
        Me.BtnClose.Text = "&Ok"
        Me.BtnClose.UseVisualStyleBackColor = True
        'frmImpostazioni
        Me.AcceptButton = Me.BtnClose
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btn_annulla
        Me.ClientSize = New System.Drawing.Size(485, 493)
        Me.ControlBox = False
        Me.Controls.Add(Me.btn_annulla)
        Me.Controls.Add(Me.BtnClose)
        Me.Controls.Add(Me.TabControl)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmImpostazioni"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Impostazioni programma"
        Me.TabControl.ResumeLayout(False)
        Me.TabGenerale.ResumeLayout(False)
        Me.TabGenerale.PerformLayout()
        Me.TabAspetto.ResumeLayout(False)
        Me.TabAspetto.PerformLayout()
        Me.TabAiuti.ResumeLayout(False)
        Me.TabAiuti.PerformLayout()
        Me.TabSistema.ResumeLayout(False)
        Me.TabSistema.PerformLayout()
        Me.TabParametratura.ResumeLayout(False)
        Me.TabParametratura.PerformLayout()
        Me.TabPregeo.ResumeLayout(False)
        Me.TabPregeo.PerformLayout()
        Me.TabTecnici.ResumeLayout(False)
        Me.TabTecnici.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class

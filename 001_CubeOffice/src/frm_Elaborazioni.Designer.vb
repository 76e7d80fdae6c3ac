<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_Elaborazioni
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificare nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_Elaborazioni))
        Me.lbl_istruz = New System.Windows.Forms.Label()
        Me.btn_annulla = New System.Windows.Forms.Button()
        Me.BtnElabora = New System.Windows.Forms.Button()
        Me.Pannello5 = New System.Windows.Forms.GroupBox()
        Me.Op_code_visibili = New System.Windows.Forms.CheckBox()
        Me.OpPuntiFin = New System.Windows.Forms.CheckBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.TxtNps = New System.Windows.Forms.TextBox()
        Me.P5_DisegnoAutoCode = New System.Windows.Forms.CheckBox()
        Me.P5_OpAggSimb = New System.Windows.Forms.CheckBox()
        Me.P5_OpAggLibMis = New System.Windows.Forms.CheckBox()
        Me.P5_OpAggColoreSimb = New System.Windows.Forms.CheckBox()
        Me.P5_OpAggLayerPti = New System.Windows.Forms.CheckBox()
        Me.P5_OpAggNote = New System.Windows.Forms.CheckBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.P5_ListaCodeLav = New System.Windows.Forms.CheckedListBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.P5_ListCodifiche = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Pannello7 = New System.Windows.Forms.GroupBox()
        Me.LblInfoGSD = New System.Windows.Forms.Label()
        Me.OpLanding = New System.Windows.Forms.CheckBox()
        Me.Label45 = New System.Windows.Forms.Label()
        Me.TxtMPixel = New System.Windows.Forms.TextBox()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.ListOverLoad = New System.Windows.Forms.ComboBox()
        Me.lbl_ds = New System.Windows.Forms.Label()
        Me.lbl_dl = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.LblInfoSup = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.ListAspectFoto = New System.Windows.Forms.ComboBox()
        Me.TxtQuotaVolo = New System.Windows.Forms.TextBox()
        Me.TxtFOV = New System.Windows.Forms.TextBox()
        Me.Pannello9 = New System.Windows.Forms.GroupBox()
        Me.lbl_ds_P = New System.Windows.Forms.Label()
        Me.lbl_dl_P = New System.Windows.Forms.Label()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.Label40 = New System.Windows.Forms.Label()
        Me.Label41 = New System.Windows.Forms.Label()
        Me.ListAspectFoto_P = New System.Windows.Forms.ComboBox()
        Me.TxtQuotaVolo_P = New System.Windows.Forms.TextBox()
        Me.TxtFOV_P = New System.Windows.Forms.TextBox()
        Me.Pannello5.SuspendLayout()
        Me.Pannello7.SuspendLayout()
        Me.Pannello9.SuspendLayout()
        Me.SuspendLayout()
        '
        'lbl_istruz
        '
        Me.lbl_istruz.AutoSize = True
        Me.lbl_istruz.BackColor = System.Drawing.Color.Transparent
        Me.lbl_istruz.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_istruz.ForeColor = System.Drawing.SystemColors.GrayText
        Me.lbl_istruz.Location = New System.Drawing.Point(65, 10)
        Me.lbl_istruz.Name = "lbl_istruz"
        Me.lbl_istruz.Size = New System.Drawing.Size(82, 15)
        Me.lbl_istruz.TabIndex = 62
        Me.lbl_istruz.Text = "Istruzioni ..."
        '
        'btn_annulla
        '
        Me.btn_annulla.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btn_annulla.Image = CType(resources.GetObject("btn_annulla.Image"), System.Drawing.Image)
        Me.btn_annulla.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_annulla.Location = New System.Drawing.Point(310, 378)
        Me.btn_annulla.Name = "btn_annulla"
        Me.btn_annulla.Size = New System.Drawing.Size(120, 40)
        Me.btn_annulla.TabIndex = 61
        Me.btn_annulla.Text = "&Annulla"
        Me.btn_annulla.UseVisualStyleBackColor = True
        '
        'BtnElabora
        '
        Me.BtnElabora.Image = CType(resources.GetObject("BtnElabora.Image"), System.Drawing.Image)
        Me.BtnElabora.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnElabora.Location = New System.Drawing.Point(184, 378)
        Me.BtnElabora.Name = "BtnElabora"
        Me.BtnElabora.Size = New System.Drawing.Size(120, 40)
        Me.BtnElabora.TabIndex = 60
        Me.BtnElabora.Text = "&Elabora"
        Me.BtnElabora.UseVisualStyleBackColor = True
        '
        'Pannello5
        '
        Me.Pannello5.Controls.Add(Me.Op_code_visibili)
        Me.Pannello5.Controls.Add(Me.OpPuntiFin)
        Me.Pannello5.Controls.Add(Me.Label9)
        Me.Pannello5.Controls.Add(Me.TxtNps)
        Me.Pannello5.Controls.Add(Me.P5_DisegnoAutoCode)
        Me.Pannello5.Controls.Add(Me.P5_OpAggSimb)
        Me.Pannello5.Controls.Add(Me.P5_OpAggLibMis)
        Me.Pannello5.Controls.Add(Me.P5_OpAggColoreSimb)
        Me.Pannello5.Controls.Add(Me.P5_OpAggLayerPti)
        Me.Pannello5.Controls.Add(Me.P5_OpAggNote)
        Me.Pannello5.Controls.Add(Me.Label8)
        Me.Pannello5.Controls.Add(Me.P5_ListaCodeLav)
        Me.Pannello5.Controls.Add(Me.Label7)
        Me.Pannello5.Controls.Add(Me.P5_ListCodifiche)
        Me.Pannello5.Controls.Add(Me.Label5)
        Me.Pannello5.Location = New System.Drawing.Point(10, 65)
        Me.Pannello5.Name = "Pannello5"
        Me.Pannello5.Size = New System.Drawing.Size(420, 277)
        Me.Pannello5.TabIndex = 74
        Me.Pannello5.TabStop = False
        Me.Pannello5.Text = "Elaborazione codici di punto"
        Me.Pannello5.Visible = False
        '
        'Op_code_visibili
        '
        Me.Op_code_visibili.AutoSize = True
        Me.Op_code_visibili.Checked = True
        Me.Op_code_visibili.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Op_code_visibili.Location = New System.Drawing.Point(184, 222)
        Me.Op_code_visibili.Name = "Op_code_visibili"
        Me.Op_code_visibili.Size = New System.Drawing.Size(145, 17)
        Me.Op_code_visibili.TabIndex = 55
        Me.Op_code_visibili.Text = "Elabora solo i punti visibili"
        Me.Op_code_visibili.UseVisualStyleBackColor = True
        '
        'OpPuntiFin
        '
        Me.OpPuntiFin.AutoSize = True
        Me.OpPuntiFin.Enabled = False
        Me.OpPuntiFin.Location = New System.Drawing.Point(202, 193)
        Me.OpPuntiFin.Name = "OpPuntiFin"
        Me.OpPuntiFin.Size = New System.Drawing.Size(142, 17)
        Me.OpPuntiFin.TabIndex = 54
        Me.OpPuntiFin.Text = "Possibili punti finali doppi"
        Me.OpPuntiFin.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(201, 174)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(142, 13)
        Me.Label9.TabIndex = 53
        Me.Label9.Text = "Intervallo max ricerca punti ="
        '
        'TxtNps
        '
        Me.TxtNps.Enabled = False
        Me.TxtNps.Location = New System.Drawing.Point(353, 171)
        Me.TxtNps.MaxLength = 4
        Me.TxtNps.Name = "TxtNps"
        Me.TxtNps.Size = New System.Drawing.Size(50, 20)
        Me.TxtNps.TabIndex = 52
        Me.TxtNps.Text = "100"
        '
        'P5_DisegnoAutoCode
        '
        Me.P5_DisegnoAutoCode.AutoSize = True
        Me.P5_DisegnoAutoCode.Location = New System.Drawing.Point(184, 153)
        Me.P5_DisegnoAutoCode.Name = "P5_DisegnoAutoCode"
        Me.P5_DisegnoAutoCode.Size = New System.Drawing.Size(215, 17)
        Me.P5_DisegnoAutoCode.TabIndex = 51
        Me.P5_DisegnoAutoCode.Text = "Disegno automatico con codici controllo"
        Me.P5_DisegnoAutoCode.UseVisualStyleBackColor = True
        '
        'P5_OpAggSimb
        '
        Me.P5_OpAggSimb.AutoSize = True
        Me.P5_OpAggSimb.Location = New System.Drawing.Point(184, 107)
        Me.P5_OpAggSimb.Name = "P5_OpAggSimb"
        Me.P5_OpAggSimb.Size = New System.Drawing.Size(145, 17)
        Me.P5_OpAggSimb.TabIndex = 50
        Me.P5_OpAggSimb.Text = "Aggiorna simboli dei punti"
        Me.P5_OpAggSimb.UseVisualStyleBackColor = True
        '
        'P5_OpAggLibMis
        '
        Me.P5_OpAggLibMis.AutoSize = True
        Me.P5_OpAggLibMis.Enabled = False
        Me.P5_OpAggLibMis.Location = New System.Drawing.Point(200, 61)
        Me.P5_OpAggLibMis.Name = "P5_OpAggLibMis"
        Me.P5_OpAggLibMis.Size = New System.Drawing.Size(201, 17)
        Me.P5_OpAggLibMis.TabIndex = 49
        Me.P5_OpAggLibMis.Text = "Aggiorna descrizioni su libretto misure"
        Me.P5_OpAggLibMis.UseVisualStyleBackColor = True
        '
        'P5_OpAggColoreSimb
        '
        Me.P5_OpAggColoreSimb.AutoSize = True
        Me.P5_OpAggColoreSimb.Location = New System.Drawing.Point(184, 130)
        Me.P5_OpAggColoreSimb.Name = "P5_OpAggColoreSimb"
        Me.P5_OpAggColoreSimb.Size = New System.Drawing.Size(134, 17)
        Me.P5_OpAggColoreSimb.TabIndex = 48
        Me.P5_OpAggColoreSimb.Text = "Aggiorna colore simboli"
        Me.P5_OpAggColoreSimb.UseVisualStyleBackColor = True
        '
        'P5_OpAggLayerPti
        '
        Me.P5_OpAggLayerPti.AutoSize = True
        Me.P5_OpAggLayerPti.Location = New System.Drawing.Point(184, 84)
        Me.P5_OpAggLayerPti.Name = "P5_OpAggLayerPti"
        Me.P5_OpAggLayerPti.Size = New System.Drawing.Size(136, 17)
        Me.P5_OpAggLayerPti.TabIndex = 47
        Me.P5_OpAggLayerPti.Text = "Aggiorna layer dei punti"
        Me.P5_OpAggLayerPti.UseVisualStyleBackColor = True
        '
        'P5_OpAggNote
        '
        Me.P5_OpAggNote.AutoSize = True
        Me.P5_OpAggNote.Location = New System.Drawing.Point(184, 38)
        Me.P5_OpAggNote.Name = "P5_OpAggNote"
        Me.P5_OpAggNote.Size = New System.Drawing.Size(150, 17)
        Me.P5_OpAggNote.TabIndex = 46
        Me.P5_OpAggNote.Text = "Aggiorna descrizione punti"
        Me.P5_OpAggNote.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(173, 18)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(119, 13)
        Me.Label8.TabIndex = 45
        Me.Label8.Text = "Opzioni dielaborazione :"
        '
        'P5_ListaCodeLav
        '
        Me.P5_ListaCodeLav.FormattingEnabled = True
        Me.P5_ListaCodeLav.Location = New System.Drawing.Point(6, 79)
        Me.P5_ListaCodeLav.Name = "P5_ListaCodeLav"
        Me.P5_ListaCodeLav.Size = New System.Drawing.Size(155, 154)
        Me.P5_ListaCodeLav.TabIndex = 44
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(7, 61)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(128, 13)
        Me.Label7.TabIndex = 43
        Me.Label7.Text = "Elabora i seguenti codici :"
        '
        'P5_ListCodifiche
        '
        Me.P5_ListCodifiche.FormattingEnabled = True
        Me.P5_ListCodifiche.Location = New System.Drawing.Point(6, 34)
        Me.P5_ListCodifiche.Name = "P5_ListCodifiche"
        Me.P5_ListCodifiche.Size = New System.Drawing.Size(155, 21)
        Me.P5_ListCodifiche.TabIndex = 42
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(7, 18)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(109, 13)
        Me.Label5.TabIndex = 41
        Me.Label5.Text = "Codifica da utilizzare :"
        '
        'Pannello7
        '
        Me.Pannello7.Controls.Add(Me.LblInfoGSD)
        Me.Pannello7.Controls.Add(Me.OpLanding)
        Me.Pannello7.Controls.Add(Me.Label45)
        Me.Pannello7.Controls.Add(Me.TxtMPixel)
        Me.Pannello7.Controls.Add(Me.Label44)
        Me.Pannello7.Controls.Add(Me.Label22)
        Me.Pannello7.Controls.Add(Me.ListOverLoad)
        Me.Pannello7.Controls.Add(Me.lbl_ds)
        Me.Pannello7.Controls.Add(Me.lbl_dl)
        Me.Pannello7.Controls.Add(Me.Label21)
        Me.Pannello7.Controls.Add(Me.LblInfoSup)
        Me.Pannello7.Controls.Add(Me.Label20)
        Me.Pannello7.Controls.Add(Me.Label19)
        Me.Pannello7.Controls.Add(Me.Label18)
        Me.Pannello7.Controls.Add(Me.Label17)
        Me.Pannello7.Controls.Add(Me.Label14)
        Me.Pannello7.Controls.Add(Me.ListAspectFoto)
        Me.Pannello7.Controls.Add(Me.TxtQuotaVolo)
        Me.Pannello7.Controls.Add(Me.TxtFOV)
        Me.Pannello7.Location = New System.Drawing.Point(10, 65)
        Me.Pannello7.Name = "Pannello7"
        Me.Pannello7.Size = New System.Drawing.Size(420, 305)
        Me.Pannello7.TabIndex = 76
        Me.Pannello7.TabStop = False
        Me.Pannello7.Text = "Calcolo percorso di volo del drone"
        Me.Pannello7.Visible = False
        '
        'LblInfoGSD
        '
        Me.LblInfoGSD.AutoSize = True
        Me.LblInfoGSD.Location = New System.Drawing.Point(6, 205)
        Me.LblInfoGSD.Name = "LblInfoGSD"
        Me.LblInfoGSD.Size = New System.Drawing.Size(42, 13)
        Me.LblInfoGSD.TabIndex = 18
        Me.LblInfoGSD.Text = "GSD ..."
        '
        'OpLanding
        '
        Me.OpLanding.AutoSize = True
        Me.OpLanding.Location = New System.Drawing.Point(6, 158)
        Me.OpLanding.Name = "OpLanding"
        Me.OpLanding.Size = New System.Drawing.Size(203, 17)
        Me.OpLanding.TabIndex = 17
        Me.OpLanding.Text = "Aggiungi punti di decollo e atterraggio"
        Me.OpLanding.UseVisualStyleBackColor = True
        '
        'Label45
        '
        Me.Label45.AutoSize = True
        Me.Label45.Location = New System.Drawing.Point(294, 133)
        Me.Label45.Name = "Label45"
        Me.Label45.Size = New System.Drawing.Size(66, 13)
        Me.Label45.TabIndex = 16
        Me.Label45.Text = "( Opzionale )"
        '
        'TxtMPixel
        '
        Me.TxtMPixel.Location = New System.Drawing.Point(218, 130)
        Me.TxtMPixel.Name = "TxtMPixel"
        Me.TxtMPixel.Size = New System.Drawing.Size(70, 20)
        Me.TxtMPixel.TabIndex = 15
        '
        'Label44
        '
        Me.Label44.AutoSize = True
        Me.Label44.Location = New System.Drawing.Point(3, 133)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(209, 13)
        Me.Label44.TabIndex = 14
        Me.Label44.Text = "Risoluzione sensore fotocamera (M Pixel) ="
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(3, 103)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(194, 13)
        Me.Label22.TabIndex = 13
        Me.Label22.Text = "Sovrapposizione strisciate ( overload ) ="
        '
        'ListOverLoad
        '
        Me.ListOverLoad.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ListOverLoad.FormattingEnabled = True
        Me.ListOverLoad.Location = New System.Drawing.Point(218, 101)
        Me.ListOverLoad.Name = "ListOverLoad"
        Me.ListOverLoad.Size = New System.Drawing.Size(70, 21)
        Me.ListOverLoad.TabIndex = 12
        '
        'lbl_ds
        '
        Me.lbl_ds.AutoSize = True
        Me.lbl_ds.Location = New System.Drawing.Point(278, 280)
        Me.lbl_ds.Name = "lbl_ds"
        Me.lbl_ds.Size = New System.Drawing.Size(22, 13)
        Me.lbl_ds.TabIndex = 11
        Me.lbl_ds.Text = "- - -"
        '
        'lbl_dl
        '
        Me.lbl_dl.AutoSize = True
        Me.lbl_dl.Location = New System.Drawing.Point(198, 236)
        Me.lbl_dl.Name = "lbl_dl"
        Me.lbl_dl.Size = New System.Drawing.Size(22, 13)
        Me.lbl_dl.TabIndex = 10
        Me.lbl_dl.Text = "- - -"
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(226, 184)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(159, 13)
        Me.Label21.TabIndex = 9
        Me.Label21.Text = "Dimensione fotogramma a terra :"
        '
        'LblInfoSup
        '
        Me.LblInfoSup.AutoSize = True
        Me.LblInfoSup.Location = New System.Drawing.Point(6, 184)
        Me.LblInfoSup.Name = "LblInfoSup"
        Me.LblInfoSup.Size = New System.Drawing.Size(127, 13)
        Me.LblInfoSup.TabIndex = 8
        Me.LblInfoSup.Text = "Superficie da rilevare = ..."
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(294, 51)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(42, 13)
        Me.Label20.TabIndex = 7
        Me.Label20.Text = "( Metri )"
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(294, 25)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(85, 13)
        Me.Label19.TabIndex = 6
        Me.Label19.Text = "( Sessagesimali )"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(3, 76)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(177, 13)
        Me.Label18.TabIndex = 5
        Me.Label18.Text = "Aspetto ( rapporto ) dei fotogrammi ="
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(3, 51)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(118, 13)
        Me.Label17.TabIndex = 4
        Me.Label17.Text = "Quota di volo imposta ="
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(3, 25)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(206, 13)
        Me.Label14.TabIndex = 3
        Me.Label14.Text = "Angolo di campo della fotocamera (FOV) ="
        '
        'ListAspectFoto
        '
        Me.ListAspectFoto.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ListAspectFoto.FormattingEnabled = True
        Me.ListAspectFoto.Location = New System.Drawing.Point(218, 74)
        Me.ListAspectFoto.Name = "ListAspectFoto"
        Me.ListAspectFoto.Size = New System.Drawing.Size(70, 21)
        Me.ListAspectFoto.TabIndex = 2
        '
        'TxtQuotaVolo
        '
        Me.TxtQuotaVolo.Location = New System.Drawing.Point(218, 48)
        Me.TxtQuotaVolo.Name = "TxtQuotaVolo"
        Me.TxtQuotaVolo.Size = New System.Drawing.Size(70, 20)
        Me.TxtQuotaVolo.TabIndex = 1
        '
        'TxtFOV
        '
        Me.TxtFOV.Location = New System.Drawing.Point(218, 21)
        Me.TxtFOV.Name = "TxtFOV"
        Me.TxtFOV.Size = New System.Drawing.Size(70, 20)
        Me.TxtFOV.TabIndex = 0
        '
        'Pannello9
        '
        Me.Pannello9.Controls.Add(Me.lbl_ds_P)
        Me.Pannello9.Controls.Add(Me.lbl_dl_P)
        Me.Pannello9.Controls.Add(Me.Label35)
        Me.Pannello9.Controls.Add(Me.Label37)
        Me.Pannello9.Controls.Add(Me.Label38)
        Me.Pannello9.Controls.Add(Me.Label39)
        Me.Pannello9.Controls.Add(Me.Label40)
        Me.Pannello9.Controls.Add(Me.Label41)
        Me.Pannello9.Controls.Add(Me.ListAspectFoto_P)
        Me.Pannello9.Controls.Add(Me.TxtQuotaVolo_P)
        Me.Pannello9.Controls.Add(Me.TxtFOV_P)
        Me.Pannello9.Location = New System.Drawing.Point(10, 65)
        Me.Pannello9.Name = "Pannello9"
        Me.Pannello9.Size = New System.Drawing.Size(420, 245)
        Me.Pannello9.TabIndex = 78
        Me.Pannello9.TabStop = False
        Me.Pannello9.Text = "Missione drone lungo polilinea"
        Me.Pannello9.Visible = False
        '
        'lbl_ds_P
        '
        Me.lbl_ds_P.AutoSize = True
        Me.lbl_ds_P.Location = New System.Drawing.Point(275, 224)
        Me.lbl_ds_P.Name = "lbl_ds_P"
        Me.lbl_ds_P.Size = New System.Drawing.Size(22, 13)
        Me.lbl_ds_P.TabIndex = 11
        Me.lbl_ds_P.Text = "- - -"
        '
        'lbl_dl_P
        '
        Me.lbl_dl_P.AutoSize = True
        Me.lbl_dl_P.Location = New System.Drawing.Point(195, 180)
        Me.lbl_dl_P.Name = "lbl_dl_P"
        Me.lbl_dl_P.Size = New System.Drawing.Size(22, 13)
        Me.lbl_dl_P.TabIndex = 10
        Me.lbl_dl_P.Text = "- - -"
        '
        'Label35
        '
        Me.Label35.AutoSize = True
        Me.Label35.Location = New System.Drawing.Point(223, 128)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(159, 13)
        Me.Label35.TabIndex = 9
        Me.Label35.Text = "Dimensione fotogramma a terra :"
        '
        'Label37
        '
        Me.Label37.AutoSize = True
        Me.Label37.Location = New System.Drawing.Point(294, 51)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(42, 13)
        Me.Label37.TabIndex = 7
        Me.Label37.Text = "( Metri )"
        '
        'Label38
        '
        Me.Label38.AutoSize = True
        Me.Label38.Location = New System.Drawing.Point(294, 25)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(85, 13)
        Me.Label38.TabIndex = 6
        Me.Label38.Text = "( Sessagesimali )"
        '
        'Label39
        '
        Me.Label39.AutoSize = True
        Me.Label39.Location = New System.Drawing.Point(3, 76)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(177, 13)
        Me.Label39.TabIndex = 5
        Me.Label39.Text = "Aspetto ( rapporto ) dei fotogrammi ="
        '
        'Label40
        '
        Me.Label40.AutoSize = True
        Me.Label40.Location = New System.Drawing.Point(3, 51)
        Me.Label40.Name = "Label40"
        Me.Label40.Size = New System.Drawing.Size(149, 13)
        Me.Label40.TabIndex = 4
        Me.Label40.Text = "Quota di volo media imposta ="
        '
        'Label41
        '
        Me.Label41.AutoSize = True
        Me.Label41.Location = New System.Drawing.Point(3, 25)
        Me.Label41.Name = "Label41"
        Me.Label41.Size = New System.Drawing.Size(206, 13)
        Me.Label41.TabIndex = 3
        Me.Label41.Text = "Angolo di campo della fotocamera (FOV) ="
        '
        'ListAspectFoto_P
        '
        Me.ListAspectFoto_P.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ListAspectFoto_P.FormattingEnabled = True
        Me.ListAspectFoto_P.Location = New System.Drawing.Point(218, 74)
        Me.ListAspectFoto_P.Name = "ListAspectFoto_P"
        Me.ListAspectFoto_P.Size = New System.Drawing.Size(70, 21)
        Me.ListAspectFoto_P.TabIndex = 2
        '
        'TxtQuotaVolo_P
        '
        Me.TxtQuotaVolo_P.Location = New System.Drawing.Point(218, 48)
        Me.TxtQuotaVolo_P.Name = "TxtQuotaVolo_P"
        Me.TxtQuotaVolo_P.Size = New System.Drawing.Size(70, 20)
        Me.TxtQuotaVolo_P.TabIndex = 1
        '
        'TxtFOV_P
        '
        Me.TxtFOV_P.Location = New System.Drawing.Point(218, 21)
        Me.TxtFOV_P.Name = "TxtFOV_P"
        Me.TxtFOV_P.Size = New System.Drawing.Size(70, 20)
        Me.TxtFOV_P.TabIndex = 0
        '
        'frm_Elaborazioni
        '
        Me.AcceptButton = Me.BtnElabora
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.CancelButton = Me.btn_annulla
        Me.ClientSize = New System.Drawing.Size(442, 425)
        Me.ControlBox = False
        Me.Controls.Add(Me.btn_annulla)
        Me.Controls.Add(Me.lbl_istruz)
        Me.Controls.Add(Me.BtnElabora)
        Me.Controls.Add(Me.Pannello7)
        Me.Controls.Add(Me.Pannello5)
        Me.Controls.Add(Me.Pannello9)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frm_Elaborazioni"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Elaborazioni"
        Me.Pannello5.ResumeLayout(False)
        Me.Pannello5.PerformLayout()
        Me.Pannello7.ResumeLayout(False)
        Me.Pannello7.PerformLayout()
        Me.Pannello9.ResumeLayout(False)
        Me.Pannello9.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btn_annulla As System.Windows.Forms.Button
    Friend WithEvents lbl_istruz As System.Windows.Forms.Label
    Friend WithEvents BtnElabora As System.Windows.Forms.Button
    Friend WithEvents Pannello5 As System.Windows.Forms.GroupBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents P5_ListCodifiche As System.Windows.Forms.ComboBox
    Friend WithEvents P5_ListaCodeLav As System.Windows.Forms.CheckedListBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents P5_OpAggColoreSimb As System.Windows.Forms.CheckBox
    Friend WithEvents P5_OpAggLayerPti As System.Windows.Forms.CheckBox
    Friend WithEvents P5_OpAggNote As System.Windows.Forms.CheckBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents P5_OpAggLibMis As System.Windows.Forms.CheckBox
    Friend WithEvents P5_OpAggSimb As System.Windows.Forms.CheckBox
    Friend WithEvents P5_DisegnoAutoCode As System.Windows.Forms.CheckBox
    Friend WithEvents TxtNps As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents OpPuntiFin As System.Windows.Forms.CheckBox
    Friend WithEvents Op_code_visibili As System.Windows.Forms.CheckBox
    Friend WithEvents Pannello7 As System.Windows.Forms.GroupBox
    Friend WithEvents ListAspectFoto As System.Windows.Forms.ComboBox
    Friend WithEvents TxtQuotaVolo As System.Windows.Forms.TextBox
    Friend WithEvents TxtFOV As System.Windows.Forms.TextBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents LblInfoSup As System.Windows.Forms.Label
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents lbl_ds As System.Windows.Forms.Label
    Friend WithEvents lbl_dl As System.Windows.Forms.Label
    Friend WithEvents ListOverLoad As System.Windows.Forms.ComboBox
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents Pannello9 As System.Windows.Forms.GroupBox
    Friend WithEvents lbl_ds_P As System.Windows.Forms.Label
    Friend WithEvents lbl_dl_P As System.Windows.Forms.Label
    Friend WithEvents Label35 As System.Windows.Forms.Label
    Friend WithEvents Label37 As System.Windows.Forms.Label
    Friend WithEvents Label38 As System.Windows.Forms.Label
    Friend WithEvents Label39 As System.Windows.Forms.Label
    Friend WithEvents Label40 As System.Windows.Forms.Label
    Friend WithEvents Label41 As System.Windows.Forms.Label
    Friend WithEvents ListAspectFoto_P As System.Windows.Forms.ComboBox
    Friend WithEvents TxtQuotaVolo_P As System.Windows.Forms.TextBox
    Friend WithEvents TxtFOV_P As System.Windows.Forms.TextBox
    Friend WithEvents OpLanding As System.Windows.Forms.CheckBox
    Friend WithEvents Label45 As System.Windows.Forms.Label
    Friend WithEvents TxtMPixel As System.Windows.Forms.TextBox
    Friend WithEvents Label44 As System.Windows.Forms.Label
    Friend WithEvents LblInfoGSD As System.Windows.Forms.Label
End Class

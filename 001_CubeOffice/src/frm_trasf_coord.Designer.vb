Partial Public Class frm_trasf_coord
	Inherits System.Windows.Forms.Form

	'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
	'Può essere modificata in Progettazione Windows Form.  
	'Non modificarla nell'editor del codice.
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_trasf_coord))
        Me.LabelTit = New System.Windows.Forms.Label()
        Me.ListaPunti = New System.Windows.Forms.ListView()
        Me.TabTrasf = New System.Windows.Forms.TabControl()
        Me.TabBaric = New System.Windows.Forms.TabPage()
        Me.TxtFattResBar = New System.Windows.Forms.TextBox()
        Me.OpResiduiBar = New System.Windows.Forms.CheckBox()
        Me.OpCatastale = New System.Windows.Forms.CheckBox()
        Me.BtnRappBaric = New System.Windows.Forms.Button()
        Me.LblScala = New System.Windows.Forms.Label()
        Me.LblRotaz = New System.Windows.Forms.Label()
        Me.LblDY = New System.Windows.Forms.Label()
        Me.LblDX = New System.Windows.Forms.Label()
        Me.Label54 = New System.Windows.Forms.Label()
        Me.Label53 = New System.Windows.Forms.Label()
        Me.Label52 = New System.Windows.Forms.Label()
        Me.Label51 = New System.Windows.Forms.Label()
        Me.OpPondBaric = New System.Windows.Forms.CheckBox()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.BtnRisolviGeoBaric = New System.Windows.Forms.Button()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.ListCoefGeoBaric = New System.Windows.Forms.ListBox()
        Me.ListScartiGeoBaric = New System.Windows.Forms.ListBox()
        Me.Label40 = New System.Windows.Forms.Label()
        Me.TabAffine = New System.Windows.Forms.TabPage()
        Me.TxtFattResAff = New System.Windows.Forms.TextBox()
        Me.OpResiduiAff = New System.Windows.Forms.CheckBox()
        Me.BtnRappAffine = New System.Windows.Forms.Button()
        Me.op_pond_affine = New System.Windows.Forms.CheckBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.BtnRisolviAffine = New System.Windows.Forms.Button()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.List_coef_affine = New System.Windows.Forms.ListBox()
        Me.List_scarti_affine = New System.Windows.Forms.ListBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.TabPoli = New System.Windows.Forms.TabPage()
        Me.OpPoli5G = New System.Windows.Forms.RadioButton()
        Me.OpPoli4G = New System.Windows.Forms.RadioButton()
        Me.TxtFattResPoli = New System.Windows.Forms.TextBox()
        Me.OpResiduiPoli = New System.Windows.Forms.CheckBox()
        Me.OpPoli3G = New System.Windows.Forms.RadioButton()
        Me.OpPoli2G = New System.Windows.Forms.RadioButton()
        Me.BtnRappPoli = New System.Windows.Forms.Button()
        Me.OpPondPoli = New System.Windows.Forms.CheckBox()
        Me.Label59 = New System.Windows.Forms.Label()
        Me.BtnCalcPoli = New System.Windows.Forms.Button()
        Me.Label60 = New System.Windows.Forms.Label()
        Me.ListCoefPoli = New System.Windows.Forms.ListBox()
        Me.ListScartiPoli = New System.Windows.Forms.ListBox()
        Me.Label61 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.BtnAnnulla = New System.Windows.Forms.Button()
        Me.BtnGeoref = New System.Windows.Forms.Button()
        Me.ProgBar = New System.Windows.Forms.ProgressBar()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ToolStripPunti = New System.Windows.Forms.ToolStrip()
        Me.BtnSelRelative = New System.Windows.Forms.ToolStripButton()
        Me.BtnSelAssolute = New System.Windows.Forms.ToolStripButton()
        Me.BtnAggPti = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.BtnModifPeso = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ListTrasfSave = New System.Windows.Forms.ToolStripComboBox()
        Me.BtnOpenTrasf = New System.Windows.Forms.ToolStripButton()
        Me.BtnSaveTrasf = New System.Windows.Forms.ToolStripButton()
        Me.BtnCancTrasf = New System.Windows.Forms.ToolStripButton()
        Me.LblInfo = New System.Windows.Forms.Label()
        Me.BtnInterrompi = New System.Windows.Forms.Button()
        Me.TabTrasf.SuspendLayout()
        Me.TabBaric.SuspendLayout()
        Me.TabAffine.SuspendLayout()
        Me.TabPoli.SuspendLayout()
        Me.ToolStripPunti.SuspendLayout()
        Me.SuspendLayout()
        '
        'LabelTit
        '
        Me.LabelTit.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.LabelTit.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.LabelTit.Location = New System.Drawing.Point(9, 9)
        Me.LabelTit.Name = "LabelTit"
        Me.LabelTit.Size = New System.Drawing.Size(720, 15)
        Me.LabelTit.TabIndex = 8
        Me.LabelTit.Text = "Lista dei punti omologhi utilizzati : "
        '
        'ListaPunti
        '
        Me.ListaPunti.BackColor = System.Drawing.SystemColors.Window
        Me.ListaPunti.Location = New System.Drawing.Point(9, 27)
        Me.ListaPunti.Name = "ListaPunti"
        Me.ListaPunti.Size = New System.Drawing.Size(720, 165)
        Me.ListaPunti.TabIndex = 9
        Me.ListaPunti.UseCompatibleStateImageBehavior = False
        '
        'TabTrasf
        '
        Me.TabTrasf.Controls.Add(Me.TabBaric)
        Me.TabTrasf.Controls.Add(Me.TabAffine)
        Me.TabTrasf.Controls.Add(Me.TabPoli)
        Me.TabTrasf.Location = New System.Drawing.Point(9, 258)
        Me.TabTrasf.Name = "TabTrasf"
        Me.TabTrasf.SelectedIndex = 0
        Me.TabTrasf.Size = New System.Drawing.Size(720, 212)
        Me.TabTrasf.TabIndex = 10
        '
        'TabBaric
        '
        Me.TabBaric.Controls.Add(Me.TxtFattResBar)
        Me.TabBaric.Controls.Add(Me.OpResiduiBar)
        Me.TabBaric.Controls.Add(Me.OpCatastale)
        Me.TabBaric.Controls.Add(Me.BtnRappBaric)
        Me.TabBaric.Controls.Add(Me.LblScala)
        Me.TabBaric.Controls.Add(Me.LblRotaz)
        Me.TabBaric.Controls.Add(Me.LblDY)
        Me.TabBaric.Controls.Add(Me.LblDX)
        Me.TabBaric.Controls.Add(Me.Label54)
        Me.TabBaric.Controls.Add(Me.Label53)
        Me.TabBaric.Controls.Add(Me.Label52)
        Me.TabBaric.Controls.Add(Me.Label51)
        Me.TabBaric.Controls.Add(Me.OpPondBaric)
        Me.TabBaric.Controls.Add(Me.Label36)
        Me.TabBaric.Controls.Add(Me.BtnRisolviGeoBaric)
        Me.TabBaric.Controls.Add(Me.Label38)
        Me.TabBaric.Controls.Add(Me.ListCoefGeoBaric)
        Me.TabBaric.Controls.Add(Me.ListScartiGeoBaric)
        Me.TabBaric.Controls.Add(Me.Label40)
        Me.TabBaric.Location = New System.Drawing.Point(4, 22)
        Me.TabBaric.Name = "TabBaric"
        Me.TabBaric.Size = New System.Drawing.Size(712, 186)
        Me.TabBaric.TabIndex = 7
        Me.TabBaric.Text = "Baricentrica"
        Me.TabBaric.UseVisualStyleBackColor = True
        '
        'TxtFattResBar
        '
        Me.TxtFattResBar.Location = New System.Drawing.Point(385, 160)
        Me.TxtFattResBar.Name = "TxtFattResBar"
        Me.TxtFattResBar.Size = New System.Drawing.Size(48, 20)
        Me.TxtFattResBar.TabIndex = 82
        Me.TxtFattResBar.Text = "100"
        '
        'OpResiduiBar
        '
        Me.OpResiduiBar.AutoSize = True
        Me.OpResiduiBar.Checked = True
        Me.OpResiduiBar.CheckState = System.Windows.Forms.CheckState.Checked
        Me.OpResiduiBar.Location = New System.Drawing.Point(223, 163)
        Me.OpResiduiBar.Name = "OpResiduiBar"
        Me.OpResiduiBar.Size = New System.Drawing.Size(157, 17)
        Me.OpResiduiBar.TabIndex = 81
        Me.OpResiduiBar.Text = "Disegna residui moltiplicati x"
        Me.OpResiduiBar.UseVisualStyleBackColor = True
        '
        'OpCatastale
        '
        Me.OpCatastale.AutoSize = True
        Me.OpCatastale.Location = New System.Drawing.Point(459, 45)
        Me.OpCatastale.Name = "OpCatastale"
        Me.OpCatastale.Size = New System.Drawing.Size(164, 17)
        Me.OpCatastale.TabIndex = 68
        Me.OpCatastale.Text = "Georeferenziazione Catastale"
        Me.OpCatastale.UseVisualStyleBackColor = True
        '
        'BtnRappBaric
        '
        Me.BtnRappBaric.Image = CType(resources.GetObject("BtnRappBaric.Image"), System.Drawing.Image)
        Me.BtnRappBaric.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnRappBaric.Location = New System.Drawing.Point(500, 150)
        Me.BtnRappBaric.Name = "BtnRappBaric"
        Me.BtnRappBaric.Size = New System.Drawing.Size(100, 30)
        Me.BtnRappBaric.TabIndex = 67
        Me.BtnRappBaric.Text = "&Rapporto"
        Me.BtnRappBaric.UseVisualStyleBackColor = True
        '
        'LblScala
        '
        Me.LblScala.BackColor = System.Drawing.SystemColors.Info
        Me.LblScala.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LblScala.Location = New System.Drawing.Point(528, 120)
        Me.LblScala.Name = "LblScala"
        Me.LblScala.Size = New System.Drawing.Size(169, 16)
        Me.LblScala.TabIndex = 66
        Me.LblScala.Text = "- - -"
        '
        'LblRotaz
        '
        Me.LblRotaz.BackColor = System.Drawing.SystemColors.Info
        Me.LblRotaz.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LblRotaz.Location = New System.Drawing.Point(528, 102)
        Me.LblRotaz.Name = "LblRotaz"
        Me.LblRotaz.Size = New System.Drawing.Size(169, 16)
        Me.LblRotaz.TabIndex = 65
        Me.LblRotaz.Text = "- - -"
        '
        'LblDY
        '
        Me.LblDY.BackColor = System.Drawing.SystemColors.Info
        Me.LblDY.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LblDY.Location = New System.Drawing.Point(528, 84)
        Me.LblDY.Name = "LblDY"
        Me.LblDY.Size = New System.Drawing.Size(169, 16)
        Me.LblDY.TabIndex = 64
        Me.LblDY.Text = "- - -"
        '
        'LblDX
        '
        Me.LblDX.BackColor = System.Drawing.SystemColors.Info
        Me.LblDX.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LblDX.Location = New System.Drawing.Point(528, 67)
        Me.LblDX.Name = "LblDX"
        Me.LblDX.Size = New System.Drawing.Size(169, 16)
        Me.LblDX.TabIndex = 63
        Me.LblDX.Text = "- - -"
        '
        'Label54
        '
        Me.Label54.AutoSize = True
        Me.Label54.Location = New System.Drawing.Point(456, 121)
        Me.Label54.Name = "Label54"
        Me.Label54.Size = New System.Drawing.Size(43, 13)
        Me.Label54.TabIndex = 62
        Me.Label54.Text = "Scala ="
        '
        'Label53
        '
        Me.Label53.AutoSize = True
        Me.Label53.Location = New System.Drawing.Point(456, 103)
        Me.Label53.Name = "Label53"
        Me.Label53.Size = New System.Drawing.Size(64, 13)
        Me.Label53.TabIndex = 61
        Me.Label53.Text = "Rotazione ="
        '
        'Label52
        '
        Me.Label52.AutoSize = True
        Me.Label52.Location = New System.Drawing.Point(456, 85)
        Me.Label52.Name = "Label52"
        Me.Label52.Size = New System.Drawing.Size(51, 13)
        Me.Label52.TabIndex = 60
        Me.Label52.Text = "Delta Y ="
        '
        'Label51
        '
        Me.Label51.AutoSize = True
        Me.Label51.Location = New System.Drawing.Point(456, 67)
        Me.Label51.Name = "Label51"
        Me.Label51.Size = New System.Drawing.Size(51, 13)
        Me.Label51.TabIndex = 59
        Me.Label51.Text = "Delta X ="
        '
        'OpPondBaric
        '
        Me.OpPondBaric.AutoSize = True
        Me.OpPondBaric.Location = New System.Drawing.Point(459, 26)
        Me.OpPondBaric.Name = "OpPondBaric"
        Me.OpPondBaric.Size = New System.Drawing.Size(149, 17)
        Me.OpPondBaric.TabIndex = 58
        Me.OpPondBaric.Text = "Trasformazione ponderata"
        Me.OpPondBaric.UseVisualStyleBackColor = True
        '
        'Label36
        '
        Me.Label36.AutoSize = True
        Me.Label36.Location = New System.Drawing.Point(227, 20)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(136, 13)
        Me.Label36.TabIndex = 57
        Me.Label36.Text = "Coefficienti trasformazione :"
        '
        'BtnRisolviGeoBaric
        '
        Me.BtnRisolviGeoBaric.Image = CType(resources.GetObject("BtnRisolviGeoBaric.Image"), System.Drawing.Image)
        Me.BtnRisolviGeoBaric.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnRisolviGeoBaric.Location = New System.Drawing.Point(606, 150)
        Me.BtnRisolviGeoBaric.Name = "BtnRisolviGeoBaric"
        Me.BtnRisolviGeoBaric.Size = New System.Drawing.Size(100, 30)
        Me.BtnRisolviGeoBaric.TabIndex = 56
        Me.BtnRisolviGeoBaric.Text = "&Calcola"
        Me.BtnRisolviGeoBaric.UseVisualStyleBackColor = True
        '
        'Label38
        '
        Me.Label38.AutoSize = True
        Me.Label38.Location = New System.Drawing.Point(6, 20)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(111, 13)
        Me.Label38.TabIndex = 55
        Me.Label38.Text = "Scarti trasformazione :"
        '
        'ListCoefGeoBaric
        '
        Me.ListCoefGeoBaric.FormattingEnabled = True
        Me.ListCoefGeoBaric.Location = New System.Drawing.Point(223, 34)
        Me.ListCoefGeoBaric.Name = "ListCoefGeoBaric"
        Me.ListCoefGeoBaric.Size = New System.Drawing.Size(210, 121)
        Me.ListCoefGeoBaric.TabIndex = 54
        '
        'ListScartiGeoBaric
        '
        Me.ListScartiGeoBaric.FormattingEnabled = True
        Me.ListScartiGeoBaric.Location = New System.Drawing.Point(6, 34)
        Me.ListScartiGeoBaric.Name = "ListScartiGeoBaric"
        Me.ListScartiGeoBaric.Size = New System.Drawing.Size(210, 147)
        Me.ListScartiGeoBaric.TabIndex = 53
        '
        'Label40
        '
        Me.Label40.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.Label40.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.Label40.Location = New System.Drawing.Point(3, 3)
        Me.Label40.Name = "Label40"
        Me.Label40.Size = New System.Drawing.Size(706, 15)
        Me.Label40.TabIndex = 52
        Me.Label40.Text = "Rototraslazione con variazione di scala isotropa  (4 parametri) :"
        '
        'TabAffine
        '
        Me.TabAffine.Controls.Add(Me.TxtFattResAff)
        Me.TabAffine.Controls.Add(Me.OpResiduiAff)
        Me.TabAffine.Controls.Add(Me.BtnRappAffine)
        Me.TabAffine.Controls.Add(Me.op_pond_affine)
        Me.TabAffine.Controls.Add(Me.Label13)
        Me.TabAffine.Controls.Add(Me.BtnRisolviAffine)
        Me.TabAffine.Controls.Add(Me.Label12)
        Me.TabAffine.Controls.Add(Me.List_coef_affine)
        Me.TabAffine.Controls.Add(Me.List_scarti_affine)
        Me.TabAffine.Controls.Add(Me.Label11)
        Me.TabAffine.Location = New System.Drawing.Point(4, 22)
        Me.TabAffine.Name = "TabAffine"
        Me.TabAffine.Padding = New System.Windows.Forms.Padding(3)
        Me.TabAffine.Size = New System.Drawing.Size(712, 186)
        Me.TabAffine.TabIndex = 1
        Me.TabAffine.Text = "Affine"
        Me.TabAffine.UseVisualStyleBackColor = True
        '
        'TxtFattResAff
        '
        Me.TxtFattResAff.Location = New System.Drawing.Point(637, 54)
        Me.TxtFattResAff.Name = "TxtFattResAff"
        Me.TxtFattResAff.Size = New System.Drawing.Size(50, 20)
        Me.TxtFattResAff.TabIndex = 82
        Me.TxtFattResAff.Text = "100"
        '
        'OpResiduiAff
        '
        Me.OpResiduiAff.AutoSize = True
        Me.OpResiduiAff.Checked = True
        Me.OpResiduiAff.CheckState = System.Windows.Forms.CheckState.Checked
        Me.OpResiduiAff.Location = New System.Drawing.Point(480, 57)
        Me.OpResiduiAff.Name = "OpResiduiAff"
        Me.OpResiduiAff.Size = New System.Drawing.Size(157, 17)
        Me.OpResiduiAff.TabIndex = 81
        Me.OpResiduiAff.Text = "Disegna residui moltiplicati x"
        Me.OpResiduiAff.UseVisualStyleBackColor = True
        '
        'BtnRappAffine
        '
        Me.BtnRappAffine.Image = CType(resources.GetObject("BtnRappAffine.Image"), System.Drawing.Image)
        Me.BtnRappAffine.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnRappAffine.Location = New System.Drawing.Point(500, 150)
        Me.BtnRappAffine.Name = "BtnRappAffine"
        Me.BtnRappAffine.Size = New System.Drawing.Size(100, 30)
        Me.BtnRappAffine.TabIndex = 68
        Me.BtnRappAffine.Text = "&Rapporto"
        Me.BtnRappAffine.UseVisualStyleBackColor = True
        '
        'op_pond_affine
        '
        Me.op_pond_affine.AutoSize = True
        Me.op_pond_affine.Location = New System.Drawing.Point(480, 34)
        Me.op_pond_affine.Name = "op_pond_affine"
        Me.op_pond_affine.Size = New System.Drawing.Size(149, 17)
        Me.op_pond_affine.TabIndex = 52
        Me.op_pond_affine.Text = "Trasformazione ponderata"
        Me.op_pond_affine.UseVisualStyleBackColor = True
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(246, 20)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(136, 13)
        Me.Label13.TabIndex = 51
        Me.Label13.Text = "Coefficienti trasformazione :"
        '
        'BtnRisolviAffine
        '
        Me.BtnRisolviAffine.Image = CType(resources.GetObject("BtnRisolviAffine.Image"), System.Drawing.Image)
        Me.BtnRisolviAffine.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnRisolviAffine.Location = New System.Drawing.Point(606, 150)
        Me.BtnRisolviAffine.Name = "BtnRisolviAffine"
        Me.BtnRisolviAffine.Size = New System.Drawing.Size(100, 30)
        Me.BtnRisolviAffine.TabIndex = 50
        Me.BtnRisolviAffine.Text = "&Calcola"
        Me.BtnRisolviAffine.UseVisualStyleBackColor = True
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(6, 20)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(111, 13)
        Me.Label12.TabIndex = 49
        Me.Label12.Text = "Scarti trasformazione :"
        '
        'List_coef_affine
        '
        Me.List_coef_affine.FormattingEnabled = True
        Me.List_coef_affine.Location = New System.Drawing.Point(242, 34)
        Me.List_coef_affine.Name = "List_coef_affine"
        Me.List_coef_affine.Size = New System.Drawing.Size(215, 147)
        Me.List_coef_affine.TabIndex = 36
        '
        'List_scarti_affine
        '
        Me.List_scarti_affine.FormattingEnabled = True
        Me.List_scarti_affine.Location = New System.Drawing.Point(6, 34)
        Me.List_scarti_affine.Name = "List_scarti_affine"
        Me.List_scarti_affine.Size = New System.Drawing.Size(215, 147)
        Me.List_scarti_affine.TabIndex = 35
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.Label11.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.Label11.Location = New System.Drawing.Point(3, 3)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(706, 15)
        Me.Label11.TabIndex = 34
        Me.Label11.Text = "Trasformazione affine nel piano (anisotropa con scorrimento angolare ; 6 parametri" & _
    ") :"
        '
        'TabPoli
        '
        Me.TabPoli.Controls.Add(Me.OpPoli5G)
        Me.TabPoli.Controls.Add(Me.OpPoli4G)
        Me.TabPoli.Controls.Add(Me.TxtFattResPoli)
        Me.TabPoli.Controls.Add(Me.OpResiduiPoli)
        Me.TabPoli.Controls.Add(Me.OpPoli3G)
        Me.TabPoli.Controls.Add(Me.OpPoli2G)
        Me.TabPoli.Controls.Add(Me.BtnRappPoli)
        Me.TabPoli.Controls.Add(Me.OpPondPoli)
        Me.TabPoli.Controls.Add(Me.Label59)
        Me.TabPoli.Controls.Add(Me.BtnCalcPoli)
        Me.TabPoli.Controls.Add(Me.Label60)
        Me.TabPoli.Controls.Add(Me.ListCoefPoli)
        Me.TabPoli.Controls.Add(Me.ListScartiPoli)
        Me.TabPoli.Controls.Add(Me.Label61)
        Me.TabPoli.Location = New System.Drawing.Point(4, 22)
        Me.TabPoli.Name = "TabPoli"
        Me.TabPoli.Size = New System.Drawing.Size(712, 186)
        Me.TabPoli.TabIndex = 9
        Me.TabPoli.Text = "Polinomiale"
        Me.TabPoli.UseVisualStyleBackColor = True
        '
        'OpPoli5G
        '
        Me.OpPoli5G.AutoSize = True
        Me.OpPoli5G.Location = New System.Drawing.Point(471, 105)
        Me.OpPoli5G.Name = "OpPoli5G"
        Me.OpPoli5G.Size = New System.Drawing.Size(178, 17)
        Me.OpPoli5G.TabIndex = 82
        Me.OpPoli5G.Text = "Utilizza polinomio di quinto grado"
        Me.OpPoli5G.UseVisualStyleBackColor = True
        '
        'OpPoli4G
        '
        Me.OpPoli4G.AutoSize = True
        Me.OpPoli4G.Location = New System.Drawing.Point(471, 85)
        Me.OpPoli4G.Name = "OpPoli4G"
        Me.OpPoli4G.Size = New System.Drawing.Size(179, 17)
        Me.OpPoli4G.TabIndex = 81
        Me.OpPoli4G.Text = "Utilizza polinomio di quarto grado"
        Me.OpPoli4G.UseVisualStyleBackColor = True
        '
        'TxtFattResPoli
        '
        Me.TxtFattResPoli.Location = New System.Drawing.Point(623, 125)
        Me.TxtFattResPoli.Name = "TxtFattResPoli"
        Me.TxtFattResPoli.Size = New System.Drawing.Size(50, 20)
        Me.TxtFattResPoli.TabIndex = 80
        Me.TxtFattResPoli.Text = "100"
        '
        'OpResiduiPoli
        '
        Me.OpResiduiPoli.AutoSize = True
        Me.OpResiduiPoli.Checked = True
        Me.OpResiduiPoli.CheckState = System.Windows.Forms.CheckState.Checked
        Me.OpResiduiPoli.Location = New System.Drawing.Point(470, 127)
        Me.OpResiduiPoli.Name = "OpResiduiPoli"
        Me.OpResiduiPoli.Size = New System.Drawing.Size(157, 17)
        Me.OpResiduiPoli.TabIndex = 79
        Me.OpResiduiPoli.Text = "Disegna residui moltiplicati x"
        Me.OpResiduiPoli.UseVisualStyleBackColor = True
        '
        'OpPoli3G
        '
        Me.OpPoli3G.AutoSize = True
        Me.OpPoli3G.Location = New System.Drawing.Point(471, 65)
        Me.OpPoli3G.Name = "OpPoli3G"
        Me.OpPoli3G.Size = New System.Drawing.Size(172, 17)
        Me.OpPoli3G.TabIndex = 78
        Me.OpPoli3G.Text = "Utilizza polinomio di terzo grado"
        Me.OpPoli3G.UseVisualStyleBackColor = True
        '
        'OpPoli2G
        '
        Me.OpPoli2G.AutoSize = True
        Me.OpPoli2G.Checked = True
        Me.OpPoli2G.Location = New System.Drawing.Point(470, 45)
        Me.OpPoli2G.Name = "OpPoli2G"
        Me.OpPoli2G.Size = New System.Drawing.Size(190, 17)
        Me.OpPoli2G.TabIndex = 77
        Me.OpPoli2G.TabStop = True
        Me.OpPoli2G.Text = "Utilizza polinomio di secondo grado"
        Me.OpPoli2G.UseVisualStyleBackColor = True
        '
        'BtnRappPoli
        '
        Me.BtnRappPoli.Image = CType(resources.GetObject("BtnRappPoli.Image"), System.Drawing.Image)
        Me.BtnRappPoli.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnRappPoli.Location = New System.Drawing.Point(500, 150)
        Me.BtnRappPoli.Name = "BtnRappPoli"
        Me.BtnRappPoli.Size = New System.Drawing.Size(100, 30)
        Me.BtnRappPoli.TabIndex = 76
        Me.BtnRappPoli.Text = "&Rapporto"
        Me.BtnRappPoli.UseVisualStyleBackColor = True
        '
        'OpPondPoli
        '
        Me.OpPondPoli.AutoSize = True
        Me.OpPondPoli.Location = New System.Drawing.Point(470, 25)
        Me.OpPondPoli.Name = "OpPondPoli"
        Me.OpPondPoli.Size = New System.Drawing.Size(149, 17)
        Me.OpPondPoli.TabIndex = 75
        Me.OpPondPoli.Text = "Trasformazione ponderata"
        Me.OpPondPoli.UseVisualStyleBackColor = True
        '
        'Label59
        '
        Me.Label59.AutoSize = True
        Me.Label59.Location = New System.Drawing.Point(246, 20)
        Me.Label59.Name = "Label59"
        Me.Label59.Size = New System.Drawing.Size(136, 13)
        Me.Label59.TabIndex = 74
        Me.Label59.Text = "Coefficienti trasformazione :"
        '
        'BtnCalcPoli
        '
        Me.BtnCalcPoli.Image = CType(resources.GetObject("BtnCalcPoli.Image"), System.Drawing.Image)
        Me.BtnCalcPoli.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnCalcPoli.Location = New System.Drawing.Point(606, 150)
        Me.BtnCalcPoli.Name = "BtnCalcPoli"
        Me.BtnCalcPoli.Size = New System.Drawing.Size(100, 30)
        Me.BtnCalcPoli.TabIndex = 73
        Me.BtnCalcPoli.Text = "&Calcola"
        Me.BtnCalcPoli.UseVisualStyleBackColor = True
        '
        'Label60
        '
        Me.Label60.AutoSize = True
        Me.Label60.Location = New System.Drawing.Point(6, 20)
        Me.Label60.Name = "Label60"
        Me.Label60.Size = New System.Drawing.Size(111, 13)
        Me.Label60.TabIndex = 72
        Me.Label60.Text = "Scarti trasformazione :"
        '
        'ListCoefPoli
        '
        Me.ListCoefPoli.FormattingEnabled = True
        Me.ListCoefPoli.Location = New System.Drawing.Point(242, 34)
        Me.ListCoefPoli.Name = "ListCoefPoli"
        Me.ListCoefPoli.Size = New System.Drawing.Size(215, 147)
        Me.ListCoefPoli.TabIndex = 71
        '
        'ListScartiPoli
        '
        Me.ListScartiPoli.FormattingEnabled = True
        Me.ListScartiPoli.Location = New System.Drawing.Point(6, 34)
        Me.ListScartiPoli.Name = "ListScartiPoli"
        Me.ListScartiPoli.Size = New System.Drawing.Size(215, 147)
        Me.ListScartiPoli.TabIndex = 70
        '
        'Label61
        '
        Me.Label61.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.Label61.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.Label61.Location = New System.Drawing.Point(3, 3)
        Me.Label61.Name = "Label61"
        Me.Label61.Size = New System.Drawing.Size(706, 15)
        Me.Label61.TabIndex = 69
        Me.Label61.Text = "Trasformazione polinomiale a 12, 20, 36 o 54 parametri ( polinomio di secondo, te" & _
    "rzo, quarto o quinto grado )"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.Label2.Location = New System.Drawing.Point(9, 238)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(720, 15)
        Me.Label2.TabIndex = 11
        Me.Label2.Text = "Tipo di trasformazione :"
        '
        'BtnAnnulla
        '
        Me.BtnAnnulla.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BtnAnnulla.Image = CType(resources.GetObject("BtnAnnulla.Image"), System.Drawing.Image)
        Me.BtnAnnulla.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnAnnulla.Location = New System.Drawing.Point(602, 478)
        Me.BtnAnnulla.Name = "BtnAnnulla"
        Me.BtnAnnulla.Size = New System.Drawing.Size(120, 40)
        Me.BtnAnnulla.TabIndex = 13
        Me.BtnAnnulla.Text = "Ann&ulla"
        Me.BtnAnnulla.UseVisualStyleBackColor = True
        '
        'BtnGeoref
        '
        Me.BtnGeoref.Image = CType(resources.GetObject("BtnGeoref.Image"), System.Drawing.Image)
        Me.BtnGeoref.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnGeoref.Location = New System.Drawing.Point(477, 478)
        Me.BtnGeoref.Name = "BtnGeoref"
        Me.BtnGeoref.Size = New System.Drawing.Size(120, 40)
        Me.BtnGeoref.TabIndex = 15
        Me.BtnGeoref.Text = "Georeferenzia"
        Me.BtnGeoref.UseVisualStyleBackColor = True
        Me.BtnGeoref.Visible = False
        '
        'ProgBar
        '
        Me.ProgBar.Location = New System.Drawing.Point(9, 497)
        Me.ProgBar.Name = "ProgBar"
        Me.ProgBar.Size = New System.Drawing.Size(461, 21)
        Me.ProgBar.TabIndex = 16
        Me.ProgBar.Visible = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.Label1.Location = New System.Drawing.Point(238, 91)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(243, 25)
        Me.Label1.TabIndex = 19
        Me.Label1.Text = "Rototraslazione libera"
        '
        'ToolStripPunti
        '
        Me.ToolStripPunti.BackColor = System.Drawing.Color.Transparent
        Me.ToolStripPunti.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStripPunti.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStripPunti.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ToolStripPunti.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BtnSelRelative, Me.BtnSelAssolute, Me.BtnAggPti, Me.ToolStripSeparator2, Me.BtnModifPeso, Me.ToolStripSeparator1, Me.ListTrasfSave, Me.BtnOpenTrasf, Me.BtnSaveTrasf, Me.BtnCancTrasf})
        Me.ToolStripPunti.Location = New System.Drawing.Point(9, 195)
        Me.ToolStripPunti.Name = "ToolStripPunti"
        Me.ToolStripPunti.Size = New System.Drawing.Size(469, 39)
        Me.ToolStripPunti.TabIndex = 48
        Me.ToolStripPunti.Text = "ToolStripPunti"
        '
        'BtnSelRelative
        '
        Me.BtnSelRelative.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BtnSelRelative.Image = CType(resources.GetObject("BtnSelRelative.Image"), System.Drawing.Image)
        Me.BtnSelRelative.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnSelRelative.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.BtnSelRelative.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BtnSelRelative.Name = "BtnSelRelative"
        Me.BtnSelRelative.Size = New System.Drawing.Size(36, 36)
        Me.BtnSelRelative.Text = "Relative"
        Me.BtnSelRelative.ToolTipText = "Modifica coordinate relative del punto selezionato"
        '
        'BtnSelAssolute
        '
        Me.BtnSelAssolute.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BtnSelAssolute.Image = CType(resources.GetObject("BtnSelAssolute.Image"), System.Drawing.Image)
        Me.BtnSelAssolute.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnSelAssolute.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.BtnSelAssolute.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BtnSelAssolute.Name = "BtnSelAssolute"
        Me.BtnSelAssolute.Size = New System.Drawing.Size(36, 36)
        Me.BtnSelAssolute.Text = "Assolute"
        Me.BtnSelAssolute.ToolTipText = "Modifica coordinate assolute del punto selezionato"
        '
        'BtnAggPti
        '
        Me.BtnAggPti.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BtnAggPti.Image = CType(resources.GetObject("BtnAggPti.Image"), System.Drawing.Image)
        Me.BtnAggPti.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.BtnAggPti.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BtnAggPti.Name = "BtnAggPti"
        Me.BtnAggPti.Size = New System.Drawing.Size(36, 36)
        Me.BtnAggPti.Text = "ToolStripButton1"
        Me.BtnAggPti.ToolTipText = "Aggiungi nuovi punti alla lista"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 39)
        '
        'BtnModifPeso
        '
        Me.BtnModifPeso.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BtnModifPeso.Image = CType(resources.GetObject("BtnModifPeso.Image"), System.Drawing.Image)
        Me.BtnModifPeso.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.BtnModifPeso.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BtnModifPeso.Name = "BtnModifPeso"
        Me.BtnModifPeso.Size = New System.Drawing.Size(36, 36)
        Me.BtnModifPeso.Text = "Peso"
        Me.BtnModifPeso.ToolTipText = "Modifica il peso del punto selezionato"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 39)
        '
        'ListTrasfSave
        '
        Me.ListTrasfSave.Name = "ListTrasfSave"
        Me.ListTrasfSave.Size = New System.Drawing.Size(200, 39)
        '
        'BtnOpenTrasf
        '
        Me.BtnOpenTrasf.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BtnOpenTrasf.Image = CType(resources.GetObject("BtnOpenTrasf.Image"), System.Drawing.Image)
        Me.BtnOpenTrasf.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.BtnOpenTrasf.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BtnOpenTrasf.Name = "BtnOpenTrasf"
        Me.BtnOpenTrasf.Size = New System.Drawing.Size(36, 36)
        Me.BtnOpenTrasf.Text = "ToolStripButton1"
        Me.BtnOpenTrasf.ToolTipText = "Carica i punti della trasformazione selezionata"
        '
        'BtnSaveTrasf
        '
        Me.BtnSaveTrasf.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BtnSaveTrasf.Image = CType(resources.GetObject("BtnSaveTrasf.Image"), System.Drawing.Image)
        Me.BtnSaveTrasf.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.BtnSaveTrasf.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BtnSaveTrasf.Name = "BtnSaveTrasf"
        Me.BtnSaveTrasf.Size = New System.Drawing.Size(36, 36)
        Me.BtnSaveTrasf.Text = "ToolStripButton2"
        Me.BtnSaveTrasf.ToolTipText = "Salva i punti della trasformazione"
        '
        'BtnCancTrasf
        '
        Me.BtnCancTrasf.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BtnCancTrasf.Image = CType(resources.GetObject("BtnCancTrasf.Image"), System.Drawing.Image)
        Me.BtnCancTrasf.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.BtnCancTrasf.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BtnCancTrasf.Name = "BtnCancTrasf"
        Me.BtnCancTrasf.Size = New System.Drawing.Size(36, 36)
        Me.BtnCancTrasf.Text = "ToolStripButton3"
        Me.BtnCancTrasf.ToolTipText = "Elimina la trasformazione selezionata"
        '
        'LblInfo
        '
        Me.LblInfo.AutoSize = True
        Me.LblInfo.BackColor = System.Drawing.SystemColors.Info
        Me.LblInfo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LblInfo.Location = New System.Drawing.Point(13, 478)
        Me.LblInfo.Name = "LblInfo"
        Me.LblInfo.Size = New System.Drawing.Size(74, 15)
        Me.LblInfo.TabIndex = 49
        Me.LblInfo.Text = "Informazioni..."
        Me.LblInfo.Visible = False
        '
        'BtnInterrompi
        '
        Me.BtnInterrompi.Image = CType(resources.GetObject("BtnInterrompi.Image"), System.Drawing.Image)
        Me.BtnInterrompi.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnInterrompi.Location = New System.Drawing.Point(603, 478)
        Me.BtnInterrompi.Name = "BtnInterrompi"
        Me.BtnInterrompi.Size = New System.Drawing.Size(120, 40)
        Me.BtnInterrompi.TabIndex = 50
        Me.BtnInterrompi.Text = "Interrompi"
        Me.BtnInterrompi.UseVisualStyleBackColor = True
        Me.BtnInterrompi.Visible = False
        '
        'frm_trasf_coord
        '
        Me.AcceptButton = Me.BtnGeoref
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.CancelButton = Me.BtnAnnulla
        Me.ClientSize = New System.Drawing.Size(735, 523)
        Me.ControlBox = False
        Me.Controls.Add(Me.BtnInterrompi)
        Me.Controls.Add(Me.LblInfo)
        Me.Controls.Add(Me.ToolStripPunti)
        Me.Controls.Add(Me.ProgBar)
        Me.Controls.Add(Me.BtnAnnulla)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.TabTrasf)
        Me.Controls.Add(Me.ListaPunti)
        Me.Controls.Add(Me.LabelTit)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.BtnGeoref)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "frm_trasf_coord"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Trasformazione di coordinate"
        Me.TabTrasf.ResumeLayout(False)
        Me.TabBaric.ResumeLayout(False)
        Me.TabBaric.PerformLayout()
        Me.TabAffine.ResumeLayout(False)
        Me.TabAffine.PerformLayout()
        Me.TabPoli.ResumeLayout(False)
        Me.TabPoli.PerformLayout()
        Me.ToolStripPunti.ResumeLayout(False)
        Me.ToolStripPunti.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class

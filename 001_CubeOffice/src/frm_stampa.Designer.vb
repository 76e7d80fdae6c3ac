Partial Class frm_stampa
    Inherits System.Windows.Forms.Form

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_stampa))
        Me.dlgPrint = New System.Windows.Forms.PrintDialog
        Me.BtnStampa = New System.Windows.Forms.Button
        Me.BtnClose = New System.Windows.Forms.Button
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.OpLimitFin = New System.Windows.Forms.CheckBox
        Me.btn_sel_area = New System.Windows.Forms.Button
        Me.Label12 = New System.Windows.Forms.Label
        Me.lbl_maxX = New System.Windows.Forms.Label
        Me.txt_maxY = New System.Windows.Forms.TextBox
        Me.txt_maxX = New System.Windows.Forms.TextBox
        Me.lbl_maxY = New System.Windows.Forms.Label
        Me.txt_minY = New System.Windows.Forms.TextBox
        Me.lbl_minx = New System.Windows.Forms.Label
        Me.txt_minX = New System.Windows.Forms.TextBox
        Me.op_finestra = New System.Windows.Forms.RadioButton
        Me.op_limiti = New System.Windows.Forms.RadioButton
        Me.Label10 = New System.Windows.Forms.Label
        Me.btn_center = New System.Windows.Forms.Button
        Me.Label9 = New System.Windows.Forms.Label
        Me.txt_orY = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.txt_orX = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.PicPagina = New System.Windows.Forms.PictureBox
        Me.LblPaperOrient = New System.Windows.Forms.Label
        Me.ListScale = New System.Windows.Forms.ComboBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.LblPaperName = New System.Windows.Forms.Label
        Me.BtnSetupPrinter = New System.Windows.Forms.Button
        Me.BtnPagina = New System.Windows.Forms.Button
        Me.ListPrinter = New System.Windows.Forms.ComboBox
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.btn_save = New System.Windows.Forms.Button
        Me.btn_open = New System.Windows.Forms.Button
        Me.Label11 = New System.Windows.Forms.Label
        Me.btn_layer = New System.Windows.Forms.Button
        Me.GridStili = New System.Windows.Forms.DataGridView
        Me.op_stili = New System.Windows.Forms.RadioButton
        Me.op_layer = New System.Windows.Forms.RadioButton
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me.BtnLoadTavola = New System.Windows.Forms.Button
        Me.BtnCancTav = New System.Windows.Forms.Button
        Me.BtnSalva = New System.Windows.Forms.Button
        Me.Label14 = New System.Windows.Forms.Label
        Me.TxtNomeTav = New System.Windows.Forms.TextBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.ListTavole = New System.Windows.Forms.ListView
        Me.PageSetupDialog = New System.Windows.Forms.PageSetupDialog
        Me.ImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        CType(Me.PicPagina, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        CType(Me.GridStili, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage3.SuspendLayout()
        Me.SuspendLayout()
        '
        'dlgPrint
        '
        Me.dlgPrint.UseEXDialog = True
        '
        'BtnStampa
        '
        Me.BtnStampa.Image = CType(resources.GetObject("BtnStampa.Image"), System.Drawing.Image)
        Me.BtnStampa.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnStampa.Location = New System.Drawing.Point(354, 468)
        Me.BtnStampa.Name = "BtnStampa"
        Me.BtnStampa.Size = New System.Drawing.Size(170, 40)
        Me.BtnStampa.TabIndex = 0
        Me.BtnStampa.Text = "Anteprima e &stampa"
        Me.BtnStampa.UseVisualStyleBackColor = True
        '
        'BtnClose
        '
        Me.BtnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BtnClose.Image = CType(resources.GetObject("BtnClose.Image"), System.Drawing.Image)
        Me.BtnClose.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnClose.Location = New System.Drawing.Point(530, 468)
        Me.BtnClose.Name = "BtnClose"
        Me.BtnClose.Size = New System.Drawing.Size(170, 40)
        Me.BtnClose.TabIndex = 1
        Me.BtnClose.TabStop = False
        Me.BtnClose.Text = "&Annulla"
        Me.BtnClose.UseVisualStyleBackColor = True
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Location = New System.Drawing.Point(12, 12)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(692, 449)
        Me.TabControl1.TabIndex = 2
        '
        'TabPage1
        '
        Me.TabPage1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TabPage1.Controls.Add(Me.OpLimitFin)
        Me.TabPage1.Controls.Add(Me.btn_sel_area)
        Me.TabPage1.Controls.Add(Me.Label12)
        Me.TabPage1.Controls.Add(Me.lbl_maxX)
        Me.TabPage1.Controls.Add(Me.txt_maxY)
        Me.TabPage1.Controls.Add(Me.txt_maxX)
        Me.TabPage1.Controls.Add(Me.lbl_maxY)
        Me.TabPage1.Controls.Add(Me.txt_minY)
        Me.TabPage1.Controls.Add(Me.lbl_minx)
        Me.TabPage1.Controls.Add(Me.txt_minX)
        Me.TabPage1.Controls.Add(Me.op_finestra)
        Me.TabPage1.Controls.Add(Me.op_limiti)
        Me.TabPage1.Controls.Add(Me.Label10)
        Me.TabPage1.Controls.Add(Me.btn_center)
        Me.TabPage1.Controls.Add(Me.Label9)
        Me.TabPage1.Controls.Add(Me.txt_orY)
        Me.TabPage1.Controls.Add(Me.Label8)
        Me.TabPage1.Controls.Add(Me.txt_orX)
        Me.TabPage1.Controls.Add(Me.Label7)
        Me.TabPage1.Controls.Add(Me.Label6)
        Me.TabPage1.Controls.Add(Me.Label5)
        Me.TabPage1.Controls.Add(Me.PicPagina)
        Me.TabPage1.Controls.Add(Me.LblPaperOrient)
        Me.TabPage1.Controls.Add(Me.ListScale)
        Me.TabPage1.Controls.Add(Me.Label4)
        Me.TabPage1.Controls.Add(Me.Label3)
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Controls.Add(Me.LblPaperName)
        Me.TabPage1.Controls.Add(Me.BtnSetupPrinter)
        Me.TabPage1.Controls.Add(Me.BtnPagina)
        Me.TabPage1.Controls.Add(Me.ListPrinter)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(684, 423)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Impostazioni stampa"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'OpLimitFin
        '
        Me.OpLimitFin.AutoSize = True
        Me.OpLimitFin.Enabled = False
        Me.OpLimitFin.Location = New System.Drawing.Point(454, 255)
        Me.OpLimitFin.Name = "OpLimitFin"
        Me.OpLimitFin.Size = New System.Drawing.Size(168, 17)
        Me.OpLimitFin.TabIndex = 33
        Me.OpLimitFin.Text = "Limita stampa alla sola finestra"
        Me.OpLimitFin.UseVisualStyleBackColor = True
        '
        'btn_sel_area
        '
        Me.btn_sel_area.Enabled = False
        Me.btn_sel_area.Location = New System.Drawing.Point(556, 64)
        Me.btn_sel_area.Name = "btn_sel_area"
        Me.btn_sel_area.Size = New System.Drawing.Size(120, 30)
        Me.btn_sel_area.TabIndex = 32
        Me.btn_sel_area.Text = "&Seleziona finestra"
        Me.btn_sel_area.UseVisualStyleBackColor = True
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(544, 153)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(49, 13)
        Me.Label12.TabIndex = 30
        Me.Label12.Text = "Max. Y ="
        '
        'lbl_maxX
        '
        Me.lbl_maxX.AutoSize = True
        Me.lbl_maxX.Location = New System.Drawing.Point(544, 129)
        Me.lbl_maxX.Name = "lbl_maxX"
        Me.lbl_maxX.Size = New System.Drawing.Size(49, 13)
        Me.lbl_maxX.TabIndex = 29
        Me.lbl_maxX.Text = "Max. X ="
        '
        'txt_maxY
        '
        Me.txt_maxY.Enabled = False
        Me.txt_maxY.Location = New System.Drawing.Point(596, 150)
        Me.txt_maxY.Name = "txt_maxY"
        Me.txt_maxY.Size = New System.Drawing.Size(80, 20)
        Me.txt_maxY.TabIndex = 28
        '
        'txt_maxX
        '
        Me.txt_maxX.Enabled = False
        Me.txt_maxX.Location = New System.Drawing.Point(596, 122)
        Me.txt_maxX.Name = "txt_maxX"
        Me.txt_maxX.Size = New System.Drawing.Size(80, 20)
        Me.txt_maxX.TabIndex = 27
        '
        'lbl_maxY
        '
        Me.lbl_maxY.AutoSize = True
        Me.lbl_maxY.Location = New System.Drawing.Point(451, 208)
        Me.lbl_maxY.Name = "lbl_maxY"
        Me.lbl_maxY.Size = New System.Drawing.Size(46, 13)
        Me.lbl_maxY.TabIndex = 26
        Me.lbl_maxY.Text = "Min. Y ="
        '
        'txt_minY
        '
        Me.txt_minY.Enabled = False
        Me.txt_minY.Location = New System.Drawing.Point(503, 205)
        Me.txt_minY.Name = "txt_minY"
        Me.txt_minY.Size = New System.Drawing.Size(80, 20)
        Me.txt_minY.TabIndex = 25
        '
        'lbl_minx
        '
        Me.lbl_minx.AutoSize = True
        Me.lbl_minx.Location = New System.Drawing.Point(451, 182)
        Me.lbl_minx.Name = "lbl_minx"
        Me.lbl_minx.Size = New System.Drawing.Size(46, 13)
        Me.lbl_minx.TabIndex = 24
        Me.lbl_minx.Text = "Min. X ="
        '
        'txt_minX
        '
        Me.txt_minX.Enabled = False
        Me.txt_minX.Location = New System.Drawing.Point(503, 179)
        Me.txt_minX.Name = "txt_minX"
        Me.txt_minX.Size = New System.Drawing.Size(80, 20)
        Me.txt_minX.TabIndex = 23
        '
        'op_finestra
        '
        Me.op_finestra.AutoSize = True
        Me.op_finestra.Location = New System.Drawing.Point(454, 70)
        Me.op_finestra.Name = "op_finestra"
        Me.op_finestra.Size = New System.Drawing.Size(98, 17)
        Me.op_finestra.TabIndex = 22
        Me.op_finestra.Text = "Stampa finestra"
        Me.op_finestra.UseVisualStyleBackColor = True
        '
        'op_limiti
        '
        Me.op_limiti.AutoSize = True
        Me.op_limiti.Checked = True
        Me.op_limiti.Location = New System.Drawing.Point(454, 36)
        Me.op_limiti.Name = "op_limiti"
        Me.op_limiti.Size = New System.Drawing.Size(155, 17)
        Me.op_limiti.TabIndex = 21
        Me.op_limiti.TabStop = True
        Me.op_limiti.Text = "Stampa estensione disegno"
        Me.op_limiti.UseVisualStyleBackColor = True
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.Label10.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.Label10.Location = New System.Drawing.Point(451, 14)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(225, 15)
        Me.Label10.TabIndex = 20
        Me.Label10.Text = "Area di stampa :"
        '
        'btn_center
        '
        Me.btn_center.Location = New System.Drawing.Point(247, 248)
        Me.btn_center.Name = "btn_center"
        Me.btn_center.Size = New System.Drawing.Size(132, 30)
        Me.btn_center.TabIndex = 19
        Me.btn_center.Text = "&Centra nel fogllio"
        Me.btn_center.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(385, 225)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(23, 13)
        Me.Label9.TabIndex = 18
        Me.Label9.Text = "mm"
        '
        'txt_orY
        '
        Me.txt_orY.Location = New System.Drawing.Point(306, 222)
        Me.txt_orY.MaxLength = 5
        Me.txt_orY.Name = "txt_orY"
        Me.txt_orY.Size = New System.Drawing.Size(73, 20)
        Me.txt_orY.TabIndex = 17
        Me.txt_orY.Text = "0"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(385, 195)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(23, 13)
        Me.Label8.TabIndex = 16
        Me.Label8.Text = "mm"
        '
        'txt_orX
        '
        Me.txt_orX.Location = New System.Drawing.Point(306, 192)
        Me.txt_orX.MaxLength = 5
        Me.txt_orX.Name = "txt_orX"
        Me.txt_orX.Size = New System.Drawing.Size(73, 20)
        Me.txt_orX.TabIndex = 15
        Me.txt_orX.Text = "0"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(244, 225)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(56, 13)
        Me.Label7.TabIndex = 14
        Me.Label7.Text = "Lungo Y ="
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(244, 195)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(56, 13)
        Me.Label6.TabIndex = 13
        Me.Label6.Text = "Lungo X ="
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(244, 171)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(84, 13)
        Me.Label5.TabIndex = 12
        Me.Label5.Text = "Imposta origine :"
        '
        'PicPagina
        '
        Me.PicPagina.Location = New System.Drawing.Point(6, 195)
        Me.PicPagina.Name = "PicPagina"
        Me.PicPagina.Size = New System.Drawing.Size(220, 220)
        Me.PicPagina.TabIndex = 11
        Me.PicPagina.TabStop = False
        '
        'LblPaperOrient
        '
        Me.LblPaperOrient.AutoSize = True
        Me.LblPaperOrient.BackColor = System.Drawing.SystemColors.Info
        Me.LblPaperOrient.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LblPaperOrient.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblPaperOrient.Location = New System.Drawing.Point(232, 106)
        Me.LblPaperOrient.Name = "LblPaperOrient"
        Me.LblPaperOrient.Size = New System.Drawing.Size(51, 18)
        Me.LblPaperOrient.TabIndex = 10
        Me.LblPaperOrient.Text = "Label1"
        '
        'ListScale
        '
        Me.ListScale.FormattingEnabled = True
        Me.ListScale.Location = New System.Drawing.Point(100, 168)
        Me.ListScale.Name = "ListScale"
        Me.ListScale.Size = New System.Drawing.Size(126, 21)
        Me.ListScale.TabIndex = 9
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(6, 171)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(88, 13)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "Scala di stampa :"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.Label3.Location = New System.Drawing.Point(6, 145)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(402, 15)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "Scala, origine e dimensioni della stampa :"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(229, 66)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(99, 13)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Formato impostato :"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.Label1.Location = New System.Drawing.Point(6, 14)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(402, 15)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "Imposta stampante e pagina :"
        '
        'LblPaperName
        '
        Me.LblPaperName.AutoSize = True
        Me.LblPaperName.BackColor = System.Drawing.SystemColors.Info
        Me.LblPaperName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LblPaperName.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblPaperName.Location = New System.Drawing.Point(232, 82)
        Me.LblPaperName.Name = "LblPaperName"
        Me.LblPaperName.Size = New System.Drawing.Size(51, 18)
        Me.LblPaperName.TabIndex = 4
        Me.LblPaperName.Text = "Label1"
        '
        'BtnSetupPrinter
        '
        Me.BtnSetupPrinter.Location = New System.Drawing.Point(6, 103)
        Me.BtnSetupPrinter.Name = "BtnSetupPrinter"
        Me.BtnSetupPrinter.Size = New System.Drawing.Size(220, 30)
        Me.BtnSetupPrinter.TabIndex = 3
        Me.BtnSetupPrinter.Text = "Impostazioni avanzate stampante"
        Me.BtnSetupPrinter.UseVisualStyleBackColor = True
        '
        'BtnPagina
        '
        Me.BtnPagina.Location = New System.Drawing.Point(6, 67)
        Me.BtnPagina.Name = "BtnPagina"
        Me.BtnPagina.Size = New System.Drawing.Size(220, 30)
        Me.BtnPagina.TabIndex = 2
        Me.BtnPagina.Text = "Imposta pagina"
        Me.BtnPagina.UseVisualStyleBackColor = True
        '
        'ListPrinter
        '
        Me.ListPrinter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ListPrinter.FormattingEnabled = True
        Me.ListPrinter.Location = New System.Drawing.Point(6, 32)
        Me.ListPrinter.Name = "ListPrinter"
        Me.ListPrinter.Size = New System.Drawing.Size(402, 21)
        Me.ListPrinter.TabIndex = 0
        '
        'TabPage2
        '
        Me.TabPage2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TabPage2.Controls.Add(Me.btn_save)
        Me.TabPage2.Controls.Add(Me.btn_open)
        Me.TabPage2.Controls.Add(Me.Label11)
        Me.TabPage2.Controls.Add(Me.btn_layer)
        Me.TabPage2.Controls.Add(Me.GridStili)
        Me.TabPage2.Controls.Add(Me.op_stili)
        Me.TabPage2.Controls.Add(Me.op_layer)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(684, 423)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Stili di stampa"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'btn_save
        '
        Me.btn_save.Image = CType(resources.GetObject("btn_save.Image"), System.Drawing.Image)
        Me.btn_save.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_save.Location = New System.Drawing.Point(548, 166)
        Me.btn_save.Name = "btn_save"
        Me.btn_save.Size = New System.Drawing.Size(120, 40)
        Me.btn_save.TabIndex = 10
        Me.btn_save.Text = "&Salva stile"
        Me.btn_save.UseVisualStyleBackColor = True
        '
        'btn_open
        '
        Me.btn_open.Image = CType(resources.GetObject("btn_open.Image"), System.Drawing.Image)
        Me.btn_open.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_open.Location = New System.Drawing.Point(548, 110)
        Me.btn_open.Name = "btn_open"
        Me.btn_open.Size = New System.Drawing.Size(120, 40)
        Me.btn_open.TabIndex = 9
        Me.btn_open.Text = "&Apri stile"
        Me.btn_open.UseVisualStyleBackColor = True
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.Label11.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.Label11.Location = New System.Drawing.Point(26, 92)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(505, 15)
        Me.Label11.TabIndex = 8
        Me.Label11.Text = "Tabella impostazioni stile di stampa"
        '
        'btn_layer
        '
        Me.btn_layer.Image = CType(resources.GetObject("btn_layer.Image"), System.Drawing.Image)
        Me.btn_layer.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_layer.Location = New System.Drawing.Point(411, 14)
        Me.btn_layer.Name = "btn_layer"
        Me.btn_layer.Size = New System.Drawing.Size(120, 40)
        Me.btn_layer.TabIndex = 3
        Me.btn_layer.Text = "Gestione layer"
        Me.btn_layer.UseVisualStyleBackColor = True
        '
        'GridStili
        '
        Me.GridStili.AllowUserToAddRows = False
        Me.GridStili.AllowUserToDeleteRows = False
        Me.GridStili.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.GridStili.Location = New System.Drawing.Point(26, 110)
        Me.GridStili.Name = "GridStili"
        Me.GridStili.Size = New System.Drawing.Size(505, 289)
        Me.GridStili.TabIndex = 2
        '
        'op_stili
        '
        Me.op_stili.AutoSize = True
        Me.op_stili.Location = New System.Drawing.Point(26, 62)
        Me.op_stili.Name = "op_stili"
        Me.op_stili.Size = New System.Drawing.Size(136, 17)
        Me.op_stili.TabIndex = 1
        Me.op_stili.Text = "Utilizza gli stili di stampa"
        Me.op_stili.UseVisualStyleBackColor = True
        '
        'op_layer
        '
        Me.op_layer.AutoSize = True
        Me.op_layer.Checked = True
        Me.op_layer.Location = New System.Drawing.Point(26, 22)
        Me.op_layer.Name = "op_layer"
        Me.op_layer.Size = New System.Drawing.Size(171, 17)
        Me.op_layer.TabIndex = 0
        Me.op_layer.TabStop = True
        Me.op_layer.Text = "Utilizza le impostazioni dei layer"
        Me.op_layer.UseVisualStyleBackColor = True
        '
        'TabPage3
        '
        Me.TabPage3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TabPage3.Controls.Add(Me.BtnLoadTavola)
        Me.TabPage3.Controls.Add(Me.BtnCancTav)
        Me.TabPage3.Controls.Add(Me.BtnSalva)
        Me.TabPage3.Controls.Add(Me.Label14)
        Me.TabPage3.Controls.Add(Me.TxtNomeTav)
        Me.TabPage3.Controls.Add(Me.Label13)
        Me.TabPage3.Controls.Add(Me.ListTavole)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(684, 423)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Tavole di stampa"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'BtnLoadTavola
        '
        Me.BtnLoadTavola.Image = CType(resources.GetObject("BtnLoadTavola.Image"), System.Drawing.Image)
        Me.BtnLoadTavola.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnLoadTavola.Location = New System.Drawing.Point(496, 149)
        Me.BtnLoadTavola.Name = "BtnLoadTavola"
        Me.BtnLoadTavola.Size = New System.Drawing.Size(130, 40)
        Me.BtnLoadTavola.TabIndex = 14
        Me.BtnLoadTavola.Text = "Carica tavola"
        Me.BtnLoadTavola.UseVisualStyleBackColor = True
        '
        'BtnCancTav
        '
        Me.BtnCancTav.Image = CType(resources.GetObject("BtnCancTav.Image"), System.Drawing.Image)
        Me.BtnCancTav.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnCancTav.Location = New System.Drawing.Point(496, 93)
        Me.BtnCancTav.Name = "BtnCancTav"
        Me.BtnCancTav.Size = New System.Drawing.Size(130, 40)
        Me.BtnCancTav.TabIndex = 13
        Me.BtnCancTav.Text = "Cancella tavola"
        Me.BtnCancTav.UseVisualStyleBackColor = True
        '
        'BtnSalva
        '
        Me.BtnSalva.Image = CType(resources.GetObject("BtnSalva.Image"), System.Drawing.Image)
        Me.BtnSalva.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnSalva.Location = New System.Drawing.Point(496, 37)
        Me.BtnSalva.Name = "BtnSalva"
        Me.BtnSalva.Size = New System.Drawing.Size(130, 40)
        Me.BtnSalva.TabIndex = 12
        Me.BtnSalva.Text = "Salva tavola"
        Me.BtnSalva.UseVisualStyleBackColor = True
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(26, 381)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(76, 13)
        Me.Label14.TabIndex = 11
        Me.Label14.Text = "Nome tavola ="
        '
        'TxtNomeTav
        '
        Me.TxtNomeTav.Location = New System.Drawing.Point(108, 378)
        Me.TxtNomeTav.Name = "TxtNomeTav"
        Me.TxtNomeTav.Size = New System.Drawing.Size(328, 20)
        Me.TxtNomeTav.TabIndex = 10
        '
        'Label13
        '
        Me.Label13.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.Label13.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.Label13.Location = New System.Drawing.Point(26, 19)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(410, 15)
        Me.Label13.TabIndex = 9
        Me.Label13.Text = " Lista delle tavole di stampa salvate"
        '
        'ListTavole
        '
        Me.ListTavole.Location = New System.Drawing.Point(26, 37)
        Me.ListTavole.Name = "ListTavole"
        Me.ListTavole.Size = New System.Drawing.Size(410, 335)
        Me.ListTavole.TabIndex = 0
        Me.ListTavole.UseCompatibleStateImageBehavior = False
        '
        'ImageList
        '
        Me.ImageList.ImageStream = CType(resources.GetObject("ImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList.Images.SetKeyName(0, "tav_stampa.png")
        '
        'frm_stampa
        '
        Me.AcceptButton = Me.BtnStampa
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.CancelButton = Me.BtnClose
        Me.ClientSize = New System.Drawing.Size(714, 514)
        Me.ControlBox = False
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.BtnClose)
        Me.Controls.Add(Me.BtnStampa)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frm_stampa"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Stampa"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        CType(Me.PicPagina, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        CType(Me.GridStili, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents dlgPrint As System.Windows.Forms.PrintDialog
    Friend WithEvents BtnStampa As System.Windows.Forms.Button
    Friend WithEvents BtnClose As System.Windows.Forms.Button
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
End Class

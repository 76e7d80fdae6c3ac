Partial Class frm_prop
    Inherits System.Windows.Forms.Form

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_prop))
        Me.lbl_info = New System.Windows.Forms.Label()
        Me.PanProp = New System.Windows.Forms.Panel()
        Me.lbl_coordinate = New System.Windows.Forms.Label()
        Me.list_pos_txt = New System.Windows.Forms.ComboBox()
        Me.lbl_pos_txt_qt = New System.Windows.Forms.Label()
        Me.txt_rotaz_qt = New System.Windows.Forms.TextBox()
        Me.lbl_rotaz_qt = New System.Windows.Forms.Label()
        Me.lbl_off1 = New System.Windows.Forms.Label()
        Me.lbl_h_testo_qt = New System.Windows.Forms.Label()
        Me.DataGridCoord = New System.Windows.Forms.DataGridView()
        Me.txt_suffisso_qt = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txt_prefisso_qt = New System.Windows.Forms.TextBox()
        Me.lbl_layer = New System.Windows.Forms.Label()
        Me.lbl_suffisso_qt = New System.Windows.Forms.Label()
        Me.btn_sel_layer = New System.Windows.Forms.Button()
        Me.lbl_prefisso_qt = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lbl_decimali_qt = New System.Windows.Forms.Label()
        Me.lbl_colore = New System.Windows.Forms.Label()
        Me.txt_decimali_qt = New System.Windows.Forms.TextBox()
        Me.btn_sel_colore = New System.Windows.Forms.Button()
        Me.txt_dim_testo_qt = New System.Windows.Forms.TextBox()
        Me.lbl_tl_title = New System.Windows.Forms.Label()
        Me.txt_off2 = New System.Windows.Forms.TextBox()
        Me.ListLinee = New System.Windows.Forms.ComboBox()
        Me.txt_off1 = New System.Windows.Forms.TextBox()
        Me.lbl_spess_title = New System.Windows.Forms.Label()
        Me.lbl_off2 = New System.Windows.Forms.Label()
        Me.list_spess = New System.Windows.Forms.ComboBox()
        Me.lbl_flag = New System.Windows.Forms.Label()
        Me.list_flag = New System.Windows.Forms.ComboBox()
        Me.txt_dim_font = New System.Windows.Forms.TextBox()
        Me.lbl_scala_campit = New System.Windows.Forms.Label()
        Me.lbl_dim_font = New System.Windows.Forms.Label()
        Me.txt_scala_campit = New System.Windows.Forms.TextBox()
        Me.btn_sel_font = New System.Windows.Forms.Button()
        Me.lbl_trasp_campit = New System.Windows.Forms.Label()
        Me.lbl_font = New System.Windows.Forms.Label()
        Me.list_trasp = New System.Windows.Forms.ComboBox()
        Me.lbl_tit_font = New System.Windows.Forms.Label()
        Me.lbl_sfum_grad = New System.Windows.Forms.Label()
        Me.txt_testo = New System.Windows.Forms.TextBox()
        Me.lbl_colore_grad = New System.Windows.Forms.Label()
        Me.lbl_testo = New System.Windows.Forms.Label()
        Me.btn_sel_colore_grad = New System.Windows.Forms.Button()
        Me.PanelCont = New System.Windows.Forms.Panel()
        Me.btn_annulla = New System.Windows.Forms.Button()
        Me.btn_sel = New System.Windows.Forms.Button()
        Me.PanProp.SuspendLayout()
        CType(Me.DataGridCoord, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelCont.SuspendLayout()
        Me.SuspendLayout()
        '
        'lbl_info
        '
        Me.lbl_info.AutoSize = True
        Me.lbl_info.Location = New System.Drawing.Point(6, 414)
        Me.lbl_info.Name = "lbl_info"
        Me.lbl_info.Size = New System.Drawing.Size(66, 13)
        Me.lbl_info.TabIndex = 38
        Me.lbl_info.Text = "Informazioni:"
        '
        'PanProp
        '
        Me.PanProp.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.PanProp.Controls.Add(Me.lbl_coordinate)
        Me.PanProp.Controls.Add(Me.list_pos_txt)
        Me.PanProp.Controls.Add(Me.lbl_pos_txt_qt)
        Me.PanProp.Controls.Add(Me.txt_rotaz_qt)
        Me.PanProp.Controls.Add(Me.lbl_rotaz_qt)
        Me.PanProp.Controls.Add(Me.lbl_off1)
        Me.PanProp.Controls.Add(Me.lbl_h_testo_qt)
        Me.PanProp.Controls.Add(Me.DataGridCoord)
        Me.PanProp.Controls.Add(Me.txt_suffisso_qt)
        Me.PanProp.Controls.Add(Me.Label2)
        Me.PanProp.Controls.Add(Me.txt_prefisso_qt)
        Me.PanProp.Controls.Add(Me.lbl_layer)
        Me.PanProp.Controls.Add(Me.lbl_suffisso_qt)
        Me.PanProp.Controls.Add(Me.btn_sel_layer)
        Me.PanProp.Controls.Add(Me.lbl_prefisso_qt)
        Me.PanProp.Controls.Add(Me.Label1)
        Me.PanProp.Controls.Add(Me.lbl_decimali_qt)
        Me.PanProp.Controls.Add(Me.lbl_colore)
        Me.PanProp.Controls.Add(Me.txt_decimali_qt)
        Me.PanProp.Controls.Add(Me.btn_sel_colore)
        Me.PanProp.Controls.Add(Me.txt_dim_testo_qt)
        Me.PanProp.Controls.Add(Me.lbl_tl_title)
        Me.PanProp.Controls.Add(Me.txt_off2)
        Me.PanProp.Controls.Add(Me.ListLinee)
        Me.PanProp.Controls.Add(Me.txt_off1)
        Me.PanProp.Controls.Add(Me.lbl_spess_title)
        Me.PanProp.Controls.Add(Me.lbl_off2)
        Me.PanProp.Controls.Add(Me.list_spess)
        Me.PanProp.Controls.Add(Me.lbl_flag)
        Me.PanProp.Controls.Add(Me.list_flag)
        Me.PanProp.Controls.Add(Me.txt_dim_font)
        Me.PanProp.Controls.Add(Me.lbl_scala_campit)
        Me.PanProp.Controls.Add(Me.lbl_dim_font)
        Me.PanProp.Controls.Add(Me.txt_scala_campit)
        Me.PanProp.Controls.Add(Me.btn_sel_font)
        Me.PanProp.Controls.Add(Me.lbl_trasp_campit)
        Me.PanProp.Controls.Add(Me.lbl_font)
        Me.PanProp.Controls.Add(Me.list_trasp)
        Me.PanProp.Controls.Add(Me.lbl_tit_font)
        Me.PanProp.Controls.Add(Me.lbl_sfum_grad)
        Me.PanProp.Controls.Add(Me.txt_testo)
        Me.PanProp.Controls.Add(Me.lbl_colore_grad)
        Me.PanProp.Controls.Add(Me.lbl_testo)
        Me.PanProp.Controls.Add(Me.btn_sel_colore_grad)
        Me.PanProp.Location = New System.Drawing.Point(3, 3)
        Me.PanProp.Name = "PanProp"
        Me.PanProp.Size = New System.Drawing.Size(456, 665)
        Me.PanProp.TabIndex = 49
        '
        'lbl_coordinate
        '
        Me.lbl_coordinate.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_coordinate.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_coordinate.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_coordinate.Location = New System.Drawing.Point(3, 478)
        Me.lbl_coordinate.Name = "lbl_coordinate"
        Me.lbl_coordinate.Size = New System.Drawing.Size(160, 18)
        Me.lbl_coordinate.TabIndex = 55
        Me.lbl_coordinate.Text = "Coordinate :"
        Me.lbl_coordinate.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'list_pos_txt
        '
        Me.list_pos_txt.FormattingEnabled = True
        Me.list_pos_txt.Location = New System.Drawing.Point(169, 325)
        Me.list_pos_txt.Name = "list_pos_txt"
        Me.list_pos_txt.Size = New System.Drawing.Size(284, 21)
        Me.list_pos_txt.TabIndex = 54
        '
        'lbl_pos_txt_qt
        '
        Me.lbl_pos_txt_qt.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_pos_txt_qt.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_pos_txt_qt.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_pos_txt_qt.Location = New System.Drawing.Point(3, 328)
        Me.lbl_pos_txt_qt.Name = "lbl_pos_txt_qt"
        Me.lbl_pos_txt_qt.Size = New System.Drawing.Size(160, 18)
        Me.lbl_pos_txt_qt.TabIndex = 53
        Me.lbl_pos_txt_qt.Text = "Posizione testo quota"
        Me.lbl_pos_txt_qt.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txt_rotaz_qt
        '
        Me.txt_rotaz_qt.Location = New System.Drawing.Point(169, 301)
        Me.txt_rotaz_qt.Name = "txt_rotaz_qt"
        Me.txt_rotaz_qt.Size = New System.Drawing.Size(284, 20)
        Me.txt_rotaz_qt.TabIndex = 52
        '
        'lbl_rotaz_qt
        '
        Me.lbl_rotaz_qt.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_rotaz_qt.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_rotaz_qt.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_rotaz_qt.Location = New System.Drawing.Point(3, 303)
        Me.lbl_rotaz_qt.Name = "lbl_rotaz_qt"
        Me.lbl_rotaz_qt.Size = New System.Drawing.Size(160, 18)
        Me.lbl_rotaz_qt.TabIndex = 51
        Me.lbl_rotaz_qt.Text = "Rotazione testo quota gon"
        Me.lbl_rotaz_qt.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_off1
        '
        Me.lbl_off1.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_off1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_off1.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_off1.Location = New System.Drawing.Point(3, 428)
        Me.lbl_off1.Name = "lbl_off1"
        Me.lbl_off1.Size = New System.Drawing.Size(160, 18)
        Me.lbl_off1.TabIndex = 50
        Me.lbl_off1.Text = "Offset inizio linea quota"
        Me.lbl_off1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_h_testo_qt
        '
        Me.lbl_h_testo_qt.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_h_testo_qt.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_h_testo_qt.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_h_testo_qt.Location = New System.Drawing.Point(3, 278)
        Me.lbl_h_testo_qt.Name = "lbl_h_testo_qt"
        Me.lbl_h_testo_qt.Size = New System.Drawing.Size(160, 18)
        Me.lbl_h_testo_qt.TabIndex = 49
        Me.lbl_h_testo_qt.Text = "Altezza testo quota (mm)"
        Me.lbl_h_testo_qt.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'DataGridCoord
        '
        Me.DataGridCoord.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridCoord.Location = New System.Drawing.Point(3, 499)
        Me.DataGridCoord.Name = "DataGridCoord"
        Me.DataGridCoord.Size = New System.Drawing.Size(450, 159)
        Me.DataGridCoord.TabIndex = 37
        '
        'txt_suffisso_qt
        '
        Me.txt_suffisso_qt.Location = New System.Drawing.Point(169, 401)
        Me.txt_suffisso_qt.Name = "txt_suffisso_qt"
        Me.txt_suffisso_qt.Size = New System.Drawing.Size(284, 20)
        Me.txt_suffisso_qt.TabIndex = 48
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.Label2.Location = New System.Drawing.Point(3, 3)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(160, 18)
        Me.Label2.TabIndex = 9
        Me.Label2.Text = "Layer della grafica"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txt_prefisso_qt
        '
        Me.txt_prefisso_qt.Location = New System.Drawing.Point(169, 376)
        Me.txt_prefisso_qt.Name = "txt_prefisso_qt"
        Me.txt_prefisso_qt.Size = New System.Drawing.Size(284, 20)
        Me.txt_prefisso_qt.TabIndex = 47
        '
        'lbl_layer
        '
        Me.lbl_layer.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_layer.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_layer.Location = New System.Drawing.Point(169, 3)
        Me.lbl_layer.Name = "lbl_layer"
        Me.lbl_layer.Size = New System.Drawing.Size(253, 18)
        Me.lbl_layer.TabIndex = 10
        Me.lbl_layer.Text = "Vari"
        Me.lbl_layer.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_suffisso_qt
        '
        Me.lbl_suffisso_qt.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_suffisso_qt.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_suffisso_qt.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_suffisso_qt.Location = New System.Drawing.Point(3, 403)
        Me.lbl_suffisso_qt.Name = "lbl_suffisso_qt"
        Me.lbl_suffisso_qt.Size = New System.Drawing.Size(160, 18)
        Me.lbl_suffisso_qt.TabIndex = 46
        Me.lbl_suffisso_qt.Text = "Suffisso testo quota"
        Me.lbl_suffisso_qt.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btn_sel_layer
        '
        Me.btn_sel_layer.Location = New System.Drawing.Point(428, 0)
        Me.btn_sel_layer.Name = "btn_sel_layer"
        Me.btn_sel_layer.Size = New System.Drawing.Size(25, 25)
        Me.btn_sel_layer.TabIndex = 11
        Me.btn_sel_layer.Text = "..."
        Me.btn_sel_layer.UseVisualStyleBackColor = True
        '
        'lbl_prefisso_qt
        '
        Me.lbl_prefisso_qt.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_prefisso_qt.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_prefisso_qt.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_prefisso_qt.Location = New System.Drawing.Point(3, 378)
        Me.lbl_prefisso_qt.Name = "lbl_prefisso_qt"
        Me.lbl_prefisso_qt.Size = New System.Drawing.Size(160, 18)
        Me.lbl_prefisso_qt.TabIndex = 45
        Me.lbl_prefisso_qt.Text = "Prefisso testo quota"
        Me.lbl_prefisso_qt.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.Label1.Location = New System.Drawing.Point(3, 28)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(160, 18)
        Me.Label1.TabIndex = 12
        Me.Label1.Text = "Colore"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_decimali_qt
        '
        Me.lbl_decimali_qt.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_decimali_qt.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_decimali_qt.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_decimali_qt.Location = New System.Drawing.Point(3, 353)
        Me.lbl_decimali_qt.Name = "lbl_decimali_qt"
        Me.lbl_decimali_qt.Size = New System.Drawing.Size(160, 18)
        Me.lbl_decimali_qt.TabIndex = 44
        Me.lbl_decimali_qt.Text = "Precisione (num. decimali)"
        Me.lbl_decimali_qt.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_colore
        '
        Me.lbl_colore.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_colore.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_colore.Location = New System.Drawing.Point(169, 28)
        Me.lbl_colore.Name = "lbl_colore"
        Me.lbl_colore.Size = New System.Drawing.Size(253, 18)
        Me.lbl_colore.TabIndex = 13
        Me.lbl_colore.Text = "Vari"
        Me.lbl_colore.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txt_decimali_qt
        '
        Me.txt_decimali_qt.Location = New System.Drawing.Point(169, 351)
        Me.txt_decimali_qt.MaxLength = 2
        Me.txt_decimali_qt.Name = "txt_decimali_qt"
        Me.txt_decimali_qt.Size = New System.Drawing.Size(284, 20)
        Me.txt_decimali_qt.TabIndex = 43
        '
        'btn_sel_colore
        '
        Me.btn_sel_colore.Location = New System.Drawing.Point(428, 24)
        Me.btn_sel_colore.Name = "btn_sel_colore"
        Me.btn_sel_colore.Size = New System.Drawing.Size(25, 25)
        Me.btn_sel_colore.TabIndex = 14
        Me.btn_sel_colore.Text = "..."
        Me.btn_sel_colore.UseVisualStyleBackColor = True
        '
        'txt_dim_testo_qt
        '
        Me.txt_dim_testo_qt.Location = New System.Drawing.Point(169, 276)
        Me.txt_dim_testo_qt.Name = "txt_dim_testo_qt"
        Me.txt_dim_testo_qt.Size = New System.Drawing.Size(284, 20)
        Me.txt_dim_testo_qt.TabIndex = 42
        '
        'lbl_tl_title
        '
        Me.lbl_tl_title.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_tl_title.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_tl_title.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_tl_title.Location = New System.Drawing.Point(3, 53)
        Me.lbl_tl_title.Name = "lbl_tl_title"
        Me.lbl_tl_title.Size = New System.Drawing.Size(160, 18)
        Me.lbl_tl_title.TabIndex = 15
        Me.lbl_tl_title.Text = "Tipo linea"
        Me.lbl_tl_title.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txt_off2
        '
        Me.txt_off2.Location = New System.Drawing.Point(169, 451)
        Me.txt_off2.Name = "txt_off2"
        Me.txt_off2.Size = New System.Drawing.Size(284, 20)
        Me.txt_off2.TabIndex = 41
        '
        'ListLinee
        '
        Me.ListLinee.Font = New System.Drawing.Font("Courier New", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListLinee.FormattingEnabled = True
        Me.ListLinee.Location = New System.Drawing.Point(169, 50)
        Me.ListLinee.Name = "ListLinee"
        Me.ListLinee.Size = New System.Drawing.Size(284, 23)
        Me.ListLinee.TabIndex = 16
        '
        'txt_off1
        '
        Me.txt_off1.Location = New System.Drawing.Point(169, 426)
        Me.txt_off1.Name = "txt_off1"
        Me.txt_off1.Size = New System.Drawing.Size(284, 20)
        Me.txt_off1.TabIndex = 40
        '
        'lbl_spess_title
        '
        Me.lbl_spess_title.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_spess_title.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_spess_title.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_spess_title.Location = New System.Drawing.Point(3, 78)
        Me.lbl_spess_title.Name = "lbl_spess_title"
        Me.lbl_spess_title.Size = New System.Drawing.Size(160, 18)
        Me.lbl_spess_title.TabIndex = 17
        Me.lbl_spess_title.Text = "Spessore"
        Me.lbl_spess_title.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_off2
        '
        Me.lbl_off2.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_off2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_off2.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_off2.Location = New System.Drawing.Point(3, 453)
        Me.lbl_off2.Name = "lbl_off2"
        Me.lbl_off2.Size = New System.Drawing.Size(160, 18)
        Me.lbl_off2.TabIndex = 39
        Me.lbl_off2.Text = "Prolung. linea di quota"
        Me.lbl_off2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'list_spess
        '
        Me.list_spess.FormattingEnabled = True
        Me.list_spess.Location = New System.Drawing.Point(169, 75)
        Me.list_spess.Name = "list_spess"
        Me.list_spess.Size = New System.Drawing.Size(284, 21)
        Me.list_spess.TabIndex = 18
        '
        'lbl_flag
        '
        Me.lbl_flag.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_flag.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_flag.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_flag.Location = New System.Drawing.Point(3, 103)
        Me.lbl_flag.Name = "lbl_flag"
        Me.lbl_flag.Size = New System.Drawing.Size(160, 18)
        Me.lbl_flag.TabIndex = 19
        Me.lbl_flag.Text = "Polilinea chiusa"
        Me.lbl_flag.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'list_flag
        '
        Me.list_flag.FormattingEnabled = True
        Me.list_flag.Location = New System.Drawing.Point(169, 100)
        Me.list_flag.Name = "list_flag"
        Me.list_flag.Size = New System.Drawing.Size(284, 21)
        Me.list_flag.TabIndex = 20
        '
        'txt_dim_font
        '
        Me.txt_dim_font.Location = New System.Drawing.Point(169, 251)
        Me.txt_dim_font.Name = "txt_dim_font"
        Me.txt_dim_font.Size = New System.Drawing.Size(284, 20)
        Me.txt_dim_font.TabIndex = 36
        '
        'lbl_scala_campit
        '
        Me.lbl_scala_campit.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_scala_campit.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_scala_campit.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_scala_campit.Location = New System.Drawing.Point(3, 128)
        Me.lbl_scala_campit.Name = "lbl_scala_campit"
        Me.lbl_scala_campit.Size = New System.Drawing.Size(160, 18)
        Me.lbl_scala_campit.TabIndex = 23
        Me.lbl_scala_campit.Text = "Fattore scala campitura"
        Me.lbl_scala_campit.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_dim_font
        '
        Me.lbl_dim_font.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_dim_font.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_dim_font.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_dim_font.Location = New System.Drawing.Point(3, 253)
        Me.lbl_dim_font.Name = "lbl_dim_font"
        Me.lbl_dim_font.Size = New System.Drawing.Size(160, 18)
        Me.lbl_dim_font.TabIndex = 35
        Me.lbl_dim_font.Text = "Altezza testo (in mm)"
        Me.lbl_dim_font.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txt_scala_campit
        '
        Me.txt_scala_campit.Location = New System.Drawing.Point(169, 126)
        Me.txt_scala_campit.Name = "txt_scala_campit"
        Me.txt_scala_campit.Size = New System.Drawing.Size(284, 20)
        Me.txt_scala_campit.TabIndex = 24
        '
        'btn_sel_font
        '
        Me.btn_sel_font.Location = New System.Drawing.Point(428, 225)
        Me.btn_sel_font.Name = "btn_sel_font"
        Me.btn_sel_font.Size = New System.Drawing.Size(25, 25)
        Me.btn_sel_font.TabIndex = 34
        Me.btn_sel_font.Text = "..."
        Me.btn_sel_font.UseVisualStyleBackColor = True
        '
        'lbl_trasp_campit
        '
        Me.lbl_trasp_campit.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_trasp_campit.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_trasp_campit.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_trasp_campit.Location = New System.Drawing.Point(3, 153)
        Me.lbl_trasp_campit.Name = "lbl_trasp_campit"
        Me.lbl_trasp_campit.Size = New System.Drawing.Size(160, 18)
        Me.lbl_trasp_campit.TabIndex = 25
        Me.lbl_trasp_campit.Text = "Livello trasparenza campitura"
        Me.lbl_trasp_campit.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_font
        '
        Me.lbl_font.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_font.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_font.Location = New System.Drawing.Point(170, 228)
        Me.lbl_font.Name = "lbl_font"
        Me.lbl_font.Size = New System.Drawing.Size(252, 18)
        Me.lbl_font.TabIndex = 33
        Me.lbl_font.Text = "- - -"
        Me.lbl_font.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'list_trasp
        '
        Me.list_trasp.FormattingEnabled = True
        Me.list_trasp.Location = New System.Drawing.Point(169, 150)
        Me.list_trasp.Name = "list_trasp"
        Me.list_trasp.Size = New System.Drawing.Size(284, 21)
        Me.list_trasp.TabIndex = 26
        '
        'lbl_tit_font
        '
        Me.lbl_tit_font.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_tit_font.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_tit_font.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_tit_font.Location = New System.Drawing.Point(3, 228)
        Me.lbl_tit_font.Name = "lbl_tit_font"
        Me.lbl_tit_font.Size = New System.Drawing.Size(160, 18)
        Me.lbl_tit_font.TabIndex = 32
        Me.lbl_tit_font.Text = "Tipo di font"
        Me.lbl_tit_font.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_sfum_grad
        '
        Me.lbl_sfum_grad.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_sfum_grad.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_sfum_grad.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_sfum_grad.Location = New System.Drawing.Point(3, 178)
        Me.lbl_sfum_grad.Name = "lbl_sfum_grad"
        Me.lbl_sfum_grad.Size = New System.Drawing.Size(160, 18)
        Me.lbl_sfum_grad.TabIndex = 27
        Me.lbl_sfum_grad.Text = "Sfumatura gradiente"
        Me.lbl_sfum_grad.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txt_testo
        '
        Me.txt_testo.Location = New System.Drawing.Point(170, 201)
        Me.txt_testo.Name = "txt_testo"
        Me.txt_testo.Size = New System.Drawing.Size(283, 20)
        Me.txt_testo.TabIndex = 31
        '
        'lbl_colore_grad
        '
        Me.lbl_colore_grad.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_colore_grad.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_colore_grad.Location = New System.Drawing.Point(169, 178)
        Me.lbl_colore_grad.Name = "lbl_colore_grad"
        Me.lbl_colore_grad.Size = New System.Drawing.Size(253, 18)
        Me.lbl_colore_grad.TabIndex = 28
        Me.lbl_colore_grad.Text = "- - -"
        Me.lbl_colore_grad.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbl_testo
        '
        Me.lbl_testo.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_testo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_testo.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_testo.Location = New System.Drawing.Point(3, 203)
        Me.lbl_testo.Name = "lbl_testo"
        Me.lbl_testo.Size = New System.Drawing.Size(160, 18)
        Me.lbl_testo.TabIndex = 30
        Me.lbl_testo.Text = "Testo"
        Me.lbl_testo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btn_sel_colore_grad
        '
        Me.btn_sel_colore_grad.Location = New System.Drawing.Point(428, 175)
        Me.btn_sel_colore_grad.Name = "btn_sel_colore_grad"
        Me.btn_sel_colore_grad.Size = New System.Drawing.Size(25, 25)
        Me.btn_sel_colore_grad.TabIndex = 29
        Me.btn_sel_colore_grad.Text = "..."
        Me.btn_sel_colore_grad.UseVisualStyleBackColor = True
        '
        'PanelCont
        '
        Me.PanelCont.AutoScroll = True
        Me.PanelCont.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelCont.Controls.Add(Me.PanProp)
        Me.PanelCont.Location = New System.Drawing.Point(2, 3)
        Me.PanelCont.Name = "PanelCont"
        Me.PanelCont.Size = New System.Drawing.Size(482, 407)
        Me.PanelCont.TabIndex = 50
        '
        'btn_annulla
        '
        Me.btn_annulla.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btn_annulla.Image = CType(resources.GetObject("btn_annulla.Image"), System.Drawing.Image)
        Me.btn_annulla.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_annulla.Location = New System.Drawing.Point(364, 414)
        Me.btn_annulla.Name = "btn_annulla"
        Me.btn_annulla.Size = New System.Drawing.Size(120, 40)
        Me.btn_annulla.TabIndex = 22
        Me.btn_annulla.Text = "&Annulla"
        Me.btn_annulla.UseVisualStyleBackColor = True
        '
        'btn_sel
        '
        Me.btn_sel.Image = CType(resources.GetObject("btn_sel.Image"), System.Drawing.Image)
        Me.btn_sel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_sel.Location = New System.Drawing.Point(238, 414)
        Me.btn_sel.Name = "btn_sel"
        Me.btn_sel.Size = New System.Drawing.Size(120, 40)
        Me.btn_sel.TabIndex = 21
        Me.btn_sel.Text = "&Conferma"
        Me.btn_sel.UseVisualStyleBackColor = True
        '
        'frm_prop
        '
        Me.AcceptButton = Me.btn_sel
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btn_annulla
        Me.ClientSize = New System.Drawing.Size(490, 461)
        Me.ControlBox = False
        Me.Controls.Add(Me.PanelCont)
        Me.Controls.Add(Me.lbl_info)
        Me.Controls.Add(Me.btn_annulla)
        Me.Controls.Add(Me.btn_sel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frm_prop"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Proprietà entità CAD"
        Me.PanProp.ResumeLayout(False)
        Me.PanProp.PerformLayout()
        CType(Me.DataGridCoord, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelCont.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_propPto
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
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_propPto))
        Me.PanelCont = New System.Windows.Forms.Panel
        Me.PanProp = New System.Windows.Forms.Panel
        Me.PictureBoxCancellaLista = New System.Windows.Forms.PictureBox
        Me.lbl_libretto = New System.Windows.Forms.Label
        Me.lbl_libretto_tit = New System.Windows.Forms.Label
        Me.btnEditRisorsa = New System.Windows.Forms.Button
        Me.btnCancRisorsa = New System.Windows.Forms.Button
        Me.txt_sqmz = New System.Windows.Forms.TextBox
        Me.txt_sqmy = New System.Windows.Forms.TextBox
        Me.lbl_sqmZ = New System.Windows.Forms.Label
        Me.lbl_sqmY = New System.Windows.Forms.Label
        Me.list_code = New System.Windows.Forms.ComboBox
        Me.lbl_code = New System.Windows.Forms.Label
        Me.lbl_descrizione = New System.Windows.Forms.Label
        Me.txt_coord_z = New System.Windows.Forms.TextBox
        Me.btn_sel_risorsa = New System.Windows.Forms.Button
        Me.lbl_risorsa = New System.Windows.Forms.Label
        Me.btn_ins_etichetta = New System.Windows.Forms.Button
        Me.lbl_coordx = New System.Windows.Forms.Label
        Me.list_etichette = New System.Windows.Forms.ComboBox
        Me.lbl_offsetx = New System.Windows.Forms.Label
        Me.txt_offsetx = New System.Windows.Forms.TextBox
        Me.lbl_rotaz_simb = New System.Windows.Forms.Label
        Me.lbl_coordz = New System.Windows.Forms.Label
        Me.lbl_dim_simb = New System.Windows.Forms.Label
        Me.txt_sqmx = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.txt_etichetta = New System.Windows.Forms.TextBox
        Me.lbl_layer = New System.Windows.Forms.Label
        Me.lbl_risorsa_tit = New System.Windows.Forms.Label
        Me.btn_sel_layer = New System.Windows.Forms.Button
        Me.lbl_prefisso_qt = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.lbl_sqmx = New System.Windows.Forms.Label
        Me.lbl_colore = New System.Windows.Forms.Label
        Me.txt_rotaz_simb = New System.Windows.Forms.TextBox
        Me.btn_sel_colore = New System.Windows.Forms.Button
        Me.txt_dim_simb = New System.Windows.Forms.TextBox
        Me.lbl_simbolo = New System.Windows.Forms.Label
        Me.txt_coord_y = New System.Windows.Forms.TextBox
        Me.ListSimboli = New System.Windows.Forms.ComboBox
        Me.txt_coord_x = New System.Windows.Forms.TextBox
        Me.txt_dim_font = New System.Windows.Forms.TextBox
        Me.lbl_nome_pto = New System.Windows.Forms.Label
        Me.lbl_dim_font = New System.Windows.Forms.Label
        Me.txt_nome_punto = New System.Windows.Forms.TextBox
        Me.btn_sel_font = New System.Windows.Forms.Button
        Me.lbl_coordy = New System.Windows.Forms.Label
        Me.lbl_font = New System.Windows.Forms.Label
        Me.lbl_tit_font = New System.Windows.Forms.Label
        Me.lbl_color_simb_tit = New System.Windows.Forms.Label
        Me.txt_offsety = New System.Windows.Forms.TextBox
        Me.lbl_colore_simb = New System.Windows.Forms.Label
        Me.lbl_etichetta = New System.Windows.Forms.Label
        Me.btn_sel_colore_simb = New System.Windows.Forms.Button
        Me.lbl_info = New System.Windows.Forms.Label
        Me.btn_annulla = New System.Windows.Forms.Button
        Me.btn_sel = New System.Windows.Forms.Button
        Me.txt_informazione = New System.Windows.Forms.TextBox
        Me.pct_infoPunto = New System.Windows.Forms.PictureBox
        Me.PanelCont.SuspendLayout()
        Me.PanProp.SuspendLayout()
        CType(Me.PictureBoxCancellaLista, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pct_infoPunto, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PanelCont
        '
        Me.PanelCont.AutoScroll = True
        Me.PanelCont.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelCont.Controls.Add(Me.PanProp)
        Me.PanelCont.Location = New System.Drawing.Point(2, 3)
        Me.PanelCont.Name = "PanelCont"
        Me.PanelCont.Size = New System.Drawing.Size(482, 407)
        Me.PanelCont.TabIndex = 54
        '
        'PanProp
        '
        Me.PanProp.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.PanProp.Controls.Add(Me.pct_infoPunto)
        Me.PanProp.Controls.Add(Me.txt_informazione)
        Me.PanProp.Controls.Add(Me.PictureBoxCancellaLista)
        Me.PanProp.Controls.Add(Me.lbl_libretto)
        Me.PanProp.Controls.Add(Me.lbl_libretto_tit)
        Me.PanProp.Controls.Add(Me.btnEditRisorsa)
        Me.PanProp.Controls.Add(Me.btnCancRisorsa)
        Me.PanProp.Controls.Add(Me.txt_sqmz)
        Me.PanProp.Controls.Add(Me.txt_sqmy)
        Me.PanProp.Controls.Add(Me.lbl_sqmZ)
        Me.PanProp.Controls.Add(Me.lbl_sqmY)
        Me.PanProp.Controls.Add(Me.list_code)
        Me.PanProp.Controls.Add(Me.lbl_code)
        Me.PanProp.Controls.Add(Me.lbl_descrizione)
        Me.PanProp.Controls.Add(Me.txt_coord_z)
        Me.PanProp.Controls.Add(Me.btn_sel_risorsa)
        Me.PanProp.Controls.Add(Me.lbl_risorsa)
        Me.PanProp.Controls.Add(Me.btn_ins_etichetta)
        Me.PanProp.Controls.Add(Me.lbl_coordx)
        Me.PanProp.Controls.Add(Me.list_etichette)
        Me.PanProp.Controls.Add(Me.lbl_offsetx)
        Me.PanProp.Controls.Add(Me.txt_offsetx)
        Me.PanProp.Controls.Add(Me.lbl_rotaz_simb)
        Me.PanProp.Controls.Add(Me.lbl_coordz)
        Me.PanProp.Controls.Add(Me.lbl_dim_simb)
        Me.PanProp.Controls.Add(Me.txt_sqmx)
        Me.PanProp.Controls.Add(Me.Label2)
        Me.PanProp.Controls.Add(Me.txt_etichetta)
        Me.PanProp.Controls.Add(Me.lbl_layer)
        Me.PanProp.Controls.Add(Me.lbl_risorsa_tit)
        Me.PanProp.Controls.Add(Me.btn_sel_layer)
        Me.PanProp.Controls.Add(Me.lbl_prefisso_qt)
        Me.PanProp.Controls.Add(Me.Label1)
        Me.PanProp.Controls.Add(Me.lbl_sqmx)
        Me.PanProp.Controls.Add(Me.lbl_colore)
        Me.PanProp.Controls.Add(Me.txt_rotaz_simb)
        Me.PanProp.Controls.Add(Me.btn_sel_colore)
        Me.PanProp.Controls.Add(Me.txt_dim_simb)
        Me.PanProp.Controls.Add(Me.lbl_simbolo)
        Me.PanProp.Controls.Add(Me.txt_coord_y)
        Me.PanProp.Controls.Add(Me.ListSimboli)
        Me.PanProp.Controls.Add(Me.txt_coord_x)
        Me.PanProp.Controls.Add(Me.txt_dim_font)
        Me.PanProp.Controls.Add(Me.lbl_nome_pto)
        Me.PanProp.Controls.Add(Me.lbl_dim_font)
        Me.PanProp.Controls.Add(Me.txt_nome_punto)
        Me.PanProp.Controls.Add(Me.btn_sel_font)
        Me.PanProp.Controls.Add(Me.lbl_coordy)
        Me.PanProp.Controls.Add(Me.lbl_font)
        Me.PanProp.Controls.Add(Me.lbl_tit_font)
        Me.PanProp.Controls.Add(Me.lbl_color_simb_tit)
        Me.PanProp.Controls.Add(Me.txt_offsety)
        Me.PanProp.Controls.Add(Me.lbl_colore_simb)
        Me.PanProp.Controls.Add(Me.lbl_etichetta)
        Me.PanProp.Controls.Add(Me.btn_sel_colore_simb)
        Me.PanProp.Location = New System.Drawing.Point(3, 3)
        Me.PanProp.Name = "PanProp"
        Me.PanProp.Size = New System.Drawing.Size(456, 625)
        Me.PanProp.TabIndex = 49
        '
        'PictureBoxCancellaLista
        '
        Me.PictureBoxCancellaLista.Image = CType(resources.GetObject("PictureBoxCancellaLista.Image"), System.Drawing.Image)
        Me.PictureBoxCancellaLista.Location = New System.Drawing.Point(141, 348)
        Me.PictureBoxCancellaLista.Name = "PictureBoxCancellaLista"
        Me.PictureBoxCancellaLista.Size = New System.Drawing.Size(21, 21)
        Me.PictureBoxCancellaLista.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBoxCancellaLista.TabIndex = 72
        Me.PictureBoxCancellaLista.TabStop = False
        '
        'lbl_libretto
        '
        Me.lbl_libretto.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_libretto.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_libretto.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.lbl_libretto.Location = New System.Drawing.Point(169, 601)
        Me.lbl_libretto.Name = "lbl_libretto"
        Me.lbl_libretto.Size = New System.Drawing.Size(283, 18)
        Me.lbl_libretto.TabIndex = 71
        Me.lbl_libretto.Text = "- - -"
        Me.lbl_libretto.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_libretto_tit
        '
        Me.lbl_libretto_tit.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_libretto_tit.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_libretto_tit.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_libretto_tit.Location = New System.Drawing.Point(3, 602)
        Me.lbl_libretto_tit.Name = "lbl_libretto_tit"
        Me.lbl_libretto_tit.Size = New System.Drawing.Size(160, 18)
        Me.lbl_libretto_tit.TabIndex = 70
        Me.lbl_libretto_tit.Text = "Libretto delle misure"
        Me.lbl_libretto_tit.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnEditRisorsa
        '
        Me.btnEditRisorsa.Image = CType(resources.GetObject("btnEditRisorsa.Image"), System.Drawing.Image)
        Me.btnEditRisorsa.Location = New System.Drawing.Point(427, 421)
        Me.btnEditRisorsa.Name = "btnEditRisorsa"
        Me.btnEditRisorsa.Size = New System.Drawing.Size(25, 25)
        Me.btnEditRisorsa.TabIndex = 69
        Me.btnEditRisorsa.UseVisualStyleBackColor = True
        '
        'btnCancRisorsa
        '
        Me.btnCancRisorsa.Image = CType(resources.GetObject("btnCancRisorsa.Image"), System.Drawing.Image)
        Me.btnCancRisorsa.Location = New System.Drawing.Point(404, 421)
        Me.btnCancRisorsa.Name = "btnCancRisorsa"
        Me.btnCancRisorsa.Size = New System.Drawing.Size(25, 25)
        Me.btnCancRisorsa.TabIndex = 68
        Me.btnCancRisorsa.UseVisualStyleBackColor = True
        '
        'txt_sqmz
        '
        Me.txt_sqmz.Location = New System.Drawing.Point(168, 501)
        Me.txt_sqmz.Name = "txt_sqmz"
        Me.txt_sqmz.Size = New System.Drawing.Size(284, 20)
        Me.txt_sqmz.TabIndex = 67
        '
        'txt_sqmy
        '
        Me.txt_sqmy.Location = New System.Drawing.Point(168, 474)
        Me.txt_sqmy.Name = "txt_sqmy"
        Me.txt_sqmy.Size = New System.Drawing.Size(284, 20)
        Me.txt_sqmy.TabIndex = 66
        '
        'lbl_sqmZ
        '
        Me.lbl_sqmZ.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_sqmZ.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_sqmZ.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_sqmZ.Location = New System.Drawing.Point(3, 502)
        Me.lbl_sqmZ.Name = "lbl_sqmZ"
        Me.lbl_sqmZ.Size = New System.Drawing.Size(160, 18)
        Me.lbl_sqmZ.TabIndex = 65
        Me.lbl_sqmZ.Text = "s.q.m. Z"
        Me.lbl_sqmZ.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_sqmY
        '
        Me.lbl_sqmY.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_sqmY.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_sqmY.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_sqmY.Location = New System.Drawing.Point(3, 477)
        Me.lbl_sqmY.Name = "lbl_sqmY"
        Me.lbl_sqmY.Size = New System.Drawing.Size(160, 18)
        Me.lbl_sqmY.TabIndex = 64
        Me.lbl_sqmY.Text = "s.q.m. Y"
        Me.lbl_sqmY.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'list_code
        '
        Me.list_code.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.list_code.FormattingEnabled = True
        Me.list_code.Location = New System.Drawing.Point(168, 250)
        Me.list_code.Name = "list_code"
        Me.list_code.Size = New System.Drawing.Size(284, 21)
        Me.list_code.TabIndex = 63
        '
        'lbl_code
        '
        Me.lbl_code.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_code.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_code.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_code.Location = New System.Drawing.Point(3, 253)
        Me.lbl_code.Name = "lbl_code"
        Me.lbl_code.Size = New System.Drawing.Size(160, 18)
        Me.lbl_code.TabIndex = 62
        Me.lbl_code.Text = "Codice di punto"
        Me.lbl_code.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_descrizione
        '
        Me.lbl_descrizione.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_descrizione.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_descrizione.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_descrizione.Location = New System.Drawing.Point(3, 228)
        Me.lbl_descrizione.Name = "lbl_descrizione"
        Me.lbl_descrizione.Size = New System.Drawing.Size(160, 18)
        Me.lbl_descrizione.TabIndex = 60
        Me.lbl_descrizione.Text = "Descrizione"
        Me.lbl_descrizione.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txt_coord_z
        '
        Me.txt_coord_z.Location = New System.Drawing.Point(168, 575)
        Me.txt_coord_z.Name = "txt_coord_z"
        Me.txt_coord_z.Size = New System.Drawing.Size(284, 20)
        Me.txt_coord_z.TabIndex = 59
        '
        'btn_sel_risorsa
        '
        Me.btn_sel_risorsa.Location = New System.Drawing.Point(381, 421)
        Me.btn_sel_risorsa.Name = "btn_sel_risorsa"
        Me.btn_sel_risorsa.Size = New System.Drawing.Size(25, 25)
        Me.btn_sel_risorsa.TabIndex = 58
        Me.btn_sel_risorsa.Text = "..."
        Me.btn_sel_risorsa.UseVisualStyleBackColor = True
        '
        'lbl_risorsa
        '
        Me.lbl_risorsa.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_risorsa.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_risorsa.Location = New System.Drawing.Point(168, 426)
        Me.lbl_risorsa.Name = "lbl_risorsa"
        Me.lbl_risorsa.Size = New System.Drawing.Size(210, 18)
        Me.lbl_risorsa.TabIndex = 57
        Me.lbl_risorsa.Text = "- - -"
        Me.lbl_risorsa.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btn_ins_etichetta
        '
        Me.btn_ins_etichetta.Image = CType(resources.GetObject("btn_ins_etichetta.Image"), System.Drawing.Image)
        Me.btn_ins_etichetta.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btn_ins_etichetta.Location = New System.Drawing.Point(3, 322)
        Me.btn_ins_etichetta.Name = "btn_ins_etichetta"
        Me.btn_ins_etichetta.Size = New System.Drawing.Size(160, 25)
        Me.btn_ins_etichetta.TabIndex = 56
        Me.btn_ins_etichetta.Text = "Inserisci"
        Me.btn_ins_etichetta.UseVisualStyleBackColor = True
        '
        'lbl_coordx
        '
        Me.lbl_coordx.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_coordx.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_coordx.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_coordx.Location = New System.Drawing.Point(3, 527)
        Me.lbl_coordx.Name = "lbl_coordx"
        Me.lbl_coordx.Size = New System.Drawing.Size(160, 18)
        Me.lbl_coordx.TabIndex = 55
        Me.lbl_coordx.Text = "Coordinata X"
        Me.lbl_coordx.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'list_etichette
        '
        Me.list_etichette.FormattingEnabled = True
        Me.list_etichette.Location = New System.Drawing.Point(3, 299)
        Me.list_etichette.Name = "list_etichette"
        Me.list_etichette.Size = New System.Drawing.Size(160, 21)
        Me.list_etichette.TabIndex = 54
        '
        'lbl_offsetx
        '
        Me.lbl_offsetx.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_offsetx.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_offsetx.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_offsetx.Location = New System.Drawing.Point(3, 375)
        Me.lbl_offsetx.Name = "lbl_offsetx"
        Me.lbl_offsetx.Size = New System.Drawing.Size(160, 18)
        Me.lbl_offsetx.TabIndex = 53
        Me.lbl_offsetx.Text = "Offset X punto - testo"
        Me.lbl_offsetx.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txt_offsetx
        '
        Me.txt_offsetx.Location = New System.Drawing.Point(168, 374)
        Me.txt_offsetx.Name = "txt_offsetx"
        Me.txt_offsetx.Size = New System.Drawing.Size(284, 20)
        Me.txt_offsetx.TabIndex = 52
        '
        'lbl_rotaz_simb
        '
        Me.lbl_rotaz_simb.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_rotaz_simb.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_rotaz_simb.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_rotaz_simb.Location = New System.Drawing.Point(3, 203)
        Me.lbl_rotaz_simb.Name = "lbl_rotaz_simb"
        Me.lbl_rotaz_simb.Size = New System.Drawing.Size(160, 18)
        Me.lbl_rotaz_simb.TabIndex = 51
        Me.lbl_rotaz_simb.Text = "Rotazione del simbolo (gon)"
        Me.lbl_rotaz_simb.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_coordz
        '
        Me.lbl_coordz.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_coordz.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_coordz.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_coordz.Location = New System.Drawing.Point(3, 577)
        Me.lbl_coordz.Name = "lbl_coordz"
        Me.lbl_coordz.Size = New System.Drawing.Size(160, 18)
        Me.lbl_coordz.TabIndex = 50
        Me.lbl_coordz.Text = "Coordinata Z (Quota)"
        Me.lbl_coordz.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_dim_simb
        '
        Me.lbl_dim_simb.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_dim_simb.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_dim_simb.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_dim_simb.Location = New System.Drawing.Point(3, 153)
        Me.lbl_dim_simb.Name = "lbl_dim_simb"
        Me.lbl_dim_simb.Size = New System.Drawing.Size(160, 18)
        Me.lbl_dim_simb.TabIndex = 49
        Me.lbl_dim_simb.Text = "Dimensione simbolo"
        Me.lbl_dim_simb.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txt_sqmx
        '
        Me.txt_sqmx.Location = New System.Drawing.Point(168, 448)
        Me.txt_sqmx.Name = "txt_sqmx"
        Me.txt_sqmx.Size = New System.Drawing.Size(284, 20)
        Me.txt_sqmx.TabIndex = 48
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
        'txt_etichetta
        '
        Me.txt_etichetta.Location = New System.Drawing.Point(168, 277)
        Me.txt_etichetta.Multiline = True
        Me.txt_etichetta.Name = "txt_etichetta"
        Me.txt_etichetta.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txt_etichetta.Size = New System.Drawing.Size(284, 91)
        Me.txt_etichetta.TabIndex = 47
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
        'lbl_risorsa_tit
        '
        Me.lbl_risorsa_tit.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_risorsa_tit.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_risorsa_tit.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_risorsa_tit.Location = New System.Drawing.Point(3, 426)
        Me.lbl_risorsa_tit.Name = "lbl_risorsa_tit"
        Me.lbl_risorsa_tit.Size = New System.Drawing.Size(160, 18)
        Me.lbl_risorsa_tit.TabIndex = 46
        Me.lbl_risorsa_tit.Text = "Immagine associata"
        Me.lbl_risorsa_tit.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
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
        Me.lbl_prefisso_qt.Location = New System.Drawing.Point(3, 401)
        Me.lbl_prefisso_qt.Name = "lbl_prefisso_qt"
        Me.lbl_prefisso_qt.Size = New System.Drawing.Size(160, 18)
        Me.lbl_prefisso_qt.TabIndex = 45
        Me.lbl_prefisso_qt.Text = "Offset Y punto - testo"
        Me.lbl_prefisso_qt.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.Label1.Location = New System.Drawing.Point(3, 103)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(160, 18)
        Me.Label1.TabIndex = 12
        Me.Label1.Text = "Colore del testo"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_sqmx
        '
        Me.lbl_sqmx.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_sqmx.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_sqmx.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_sqmx.Location = New System.Drawing.Point(3, 451)
        Me.lbl_sqmx.Name = "lbl_sqmx"
        Me.lbl_sqmx.Size = New System.Drawing.Size(160, 18)
        Me.lbl_sqmx.TabIndex = 44
        Me.lbl_sqmx.Text = "s.q.m. X"
        Me.lbl_sqmx.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_colore
        '
        Me.lbl_colore.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_colore.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_colore.Location = New System.Drawing.Point(168, 102)
        Me.lbl_colore.Name = "lbl_colore"
        Me.lbl_colore.Size = New System.Drawing.Size(253, 18)
        Me.lbl_colore.TabIndex = 13
        Me.lbl_colore.Text = "Vari"
        Me.lbl_colore.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txt_rotaz_simb
        '
        Me.txt_rotaz_simb.Location = New System.Drawing.Point(168, 201)
        Me.txt_rotaz_simb.MaxLength = 5
        Me.txt_rotaz_simb.Name = "txt_rotaz_simb"
        Me.txt_rotaz_simb.Size = New System.Drawing.Size(284, 20)
        Me.txt_rotaz_simb.TabIndex = 43
        '
        'btn_sel_colore
        '
        Me.btn_sel_colore.Location = New System.Drawing.Point(427, 97)
        Me.btn_sel_colore.Name = "btn_sel_colore"
        Me.btn_sel_colore.Size = New System.Drawing.Size(25, 25)
        Me.btn_sel_colore.TabIndex = 14
        Me.btn_sel_colore.Text = "..."
        Me.btn_sel_colore.UseVisualStyleBackColor = True
        '
        'txt_dim_simb
        '
        Me.txt_dim_simb.Location = New System.Drawing.Point(168, 151)
        Me.txt_dim_simb.MaxLength = 8
        Me.txt_dim_simb.Name = "txt_dim_simb"
        Me.txt_dim_simb.Size = New System.Drawing.Size(284, 20)
        Me.txt_dim_simb.TabIndex = 42
        '
        'lbl_simbolo
        '
        Me.lbl_simbolo.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_simbolo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_simbolo.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_simbolo.Location = New System.Drawing.Point(3, 128)
        Me.lbl_simbolo.Name = "lbl_simbolo"
        Me.lbl_simbolo.Size = New System.Drawing.Size(160, 18)
        Me.lbl_simbolo.TabIndex = 15
        Me.lbl_simbolo.Text = "Simbolo del punto"
        Me.lbl_simbolo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txt_coord_y
        '
        Me.txt_coord_y.Location = New System.Drawing.Point(168, 550)
        Me.txt_coord_y.Name = "txt_coord_y"
        Me.txt_coord_y.Size = New System.Drawing.Size(284, 20)
        Me.txt_coord_y.TabIndex = 41
        '
        'ListSimboli
        '
        Me.ListSimboli.Font = New System.Drawing.Font("Arial", 10.0!)
        Me.ListSimboli.FormattingEnabled = True
        Me.ListSimboli.Location = New System.Drawing.Point(168, 125)
        Me.ListSimboli.Name = "ListSimboli"
        Me.ListSimboli.Size = New System.Drawing.Size(284, 24)
        Me.ListSimboli.TabIndex = 16
        '
        'txt_coord_x
        '
        Me.txt_coord_x.Location = New System.Drawing.Point(168, 526)
        Me.txt_coord_x.Name = "txt_coord_x"
        Me.txt_coord_x.Size = New System.Drawing.Size(284, 20)
        Me.txt_coord_x.TabIndex = 40
        '
        'txt_dim_font
        '
        Me.txt_dim_font.Location = New System.Drawing.Point(168, 76)
        Me.txt_dim_font.MaxLength = 8
        Me.txt_dim_font.Name = "txt_dim_font"
        Me.txt_dim_font.Size = New System.Drawing.Size(284, 20)
        Me.txt_dim_font.TabIndex = 36
        '
        'lbl_nome_pto
        '
        Me.lbl_nome_pto.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_nome_pto.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_nome_pto.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_nome_pto.Location = New System.Drawing.Point(3, 28)
        Me.lbl_nome_pto.Name = "lbl_nome_pto"
        Me.lbl_nome_pto.Size = New System.Drawing.Size(160, 18)
        Me.lbl_nome_pto.TabIndex = 23
        Me.lbl_nome_pto.Text = "Nome del punto"
        Me.lbl_nome_pto.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_dim_font
        '
        Me.lbl_dim_font.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_dim_font.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_dim_font.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_dim_font.Location = New System.Drawing.Point(3, 78)
        Me.lbl_dim_font.Name = "lbl_dim_font"
        Me.lbl_dim_font.Size = New System.Drawing.Size(160, 18)
        Me.lbl_dim_font.TabIndex = 35
        Me.lbl_dim_font.Text = "Altezza testo (in mm)"
        Me.lbl_dim_font.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txt_nome_punto
        '
        Me.txt_nome_punto.Location = New System.Drawing.Point(169, 27)
        Me.txt_nome_punto.Name = "txt_nome_punto"
        Me.txt_nome_punto.Size = New System.Drawing.Size(284, 20)
        Me.txt_nome_punto.TabIndex = 24
        '
        'btn_sel_font
        '
        Me.btn_sel_font.Location = New System.Drawing.Point(427, 50)
        Me.btn_sel_font.Name = "btn_sel_font"
        Me.btn_sel_font.Size = New System.Drawing.Size(25, 25)
        Me.btn_sel_font.TabIndex = 34
        Me.btn_sel_font.Text = "..."
        Me.btn_sel_font.UseVisualStyleBackColor = True
        '
        'lbl_coordy
        '
        Me.lbl_coordy.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_coordy.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_coordy.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_coordy.Location = New System.Drawing.Point(3, 552)
        Me.lbl_coordy.Name = "lbl_coordy"
        Me.lbl_coordy.Size = New System.Drawing.Size(160, 18)
        Me.lbl_coordy.TabIndex = 25
        Me.lbl_coordy.Text = "Coordinata Y"
        Me.lbl_coordy.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_font
        '
        Me.lbl_font.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_font.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_font.Location = New System.Drawing.Point(169, 53)
        Me.lbl_font.Name = "lbl_font"
        Me.lbl_font.Size = New System.Drawing.Size(252, 18)
        Me.lbl_font.TabIndex = 33
        Me.lbl_font.Text = "- - -"
        Me.lbl_font.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_tit_font
        '
        Me.lbl_tit_font.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_tit_font.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_tit_font.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_tit_font.Location = New System.Drawing.Point(3, 53)
        Me.lbl_tit_font.Name = "lbl_tit_font"
        Me.lbl_tit_font.Size = New System.Drawing.Size(160, 18)
        Me.lbl_tit_font.TabIndex = 32
        Me.lbl_tit_font.Text = "Tipo di font"
        Me.lbl_tit_font.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_color_simb_tit
        '
        Me.lbl_color_simb_tit.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_color_simb_tit.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_color_simb_tit.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_color_simb_tit.Location = New System.Drawing.Point(3, 178)
        Me.lbl_color_simb_tit.Name = "lbl_color_simb_tit"
        Me.lbl_color_simb_tit.Size = New System.Drawing.Size(160, 18)
        Me.lbl_color_simb_tit.TabIndex = 27
        Me.lbl_color_simb_tit.Text = "Colore del simbolo"
        Me.lbl_color_simb_tit.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txt_offsety
        '
        Me.txt_offsety.Location = New System.Drawing.Point(168, 399)
        Me.txt_offsety.Name = "txt_offsety"
        Me.txt_offsety.Size = New System.Drawing.Size(284, 20)
        Me.txt_offsety.TabIndex = 31
        '
        'lbl_colore_simb
        '
        Me.lbl_colore_simb.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_colore_simb.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_colore_simb.Location = New System.Drawing.Point(168, 178)
        Me.lbl_colore_simb.Name = "lbl_colore_simb"
        Me.lbl_colore_simb.Size = New System.Drawing.Size(253, 18)
        Me.lbl_colore_simb.TabIndex = 28
        Me.lbl_colore_simb.Text = "- - -"
        Me.lbl_colore_simb.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbl_etichetta
        '
        Me.lbl_etichetta.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_etichetta.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_etichetta.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_etichetta.Location = New System.Drawing.Point(3, 278)
        Me.lbl_etichetta.Name = "lbl_etichetta"
        Me.lbl_etichetta.Size = New System.Drawing.Size(160, 18)
        Me.lbl_etichetta.TabIndex = 30
        Me.lbl_etichetta.Text = "Testo del punto"
        Me.lbl_etichetta.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btn_sel_colore_simb
        '
        Me.btn_sel_colore_simb.Location = New System.Drawing.Point(427, 174)
        Me.btn_sel_colore_simb.Name = "btn_sel_colore_simb"
        Me.btn_sel_colore_simb.Size = New System.Drawing.Size(25, 25)
        Me.btn_sel_colore_simb.TabIndex = 29
        Me.btn_sel_colore_simb.Text = "..."
        Me.btn_sel_colore_simb.UseVisualStyleBackColor = True
        '
        'lbl_info
        '
        Me.lbl_info.AutoSize = True
        Me.lbl_info.Location = New System.Drawing.Point(6, 414)
        Me.lbl_info.Name = "lbl_info"
        Me.lbl_info.Size = New System.Drawing.Size(66, 13)
        Me.lbl_info.TabIndex = 53
        Me.lbl_info.Text = "Informazioni:"
        '
        'btn_annulla
        '
        Me.btn_annulla.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btn_annulla.Image = CType(resources.GetObject("btn_annulla.Image"), System.Drawing.Image)
        Me.btn_annulla.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_annulla.Location = New System.Drawing.Point(364, 414)
        Me.btn_annulla.Name = "btn_annulla"
        Me.btn_annulla.Size = New System.Drawing.Size(120, 40)
        Me.btn_annulla.TabIndex = 52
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
        Me.btn_sel.TabIndex = 51
        Me.btn_sel.Text = "&Conferma"
        Me.btn_sel.UseVisualStyleBackColor = True
        '
        'txt_informazione
        '
        Me.txt_informazione.Location = New System.Drawing.Point(168, 226)
        Me.txt_informazione.Name = "txt_informazione"
        Me.txt_informazione.Size = New System.Drawing.Size(254, 20)
        Me.txt_informazione.TabIndex = 73
        '
        'pct_infoPunto
        '
        Me.pct_infoPunto.Image = CType(resources.GetObject("pct_infoPunto.Image"), System.Drawing.Image)
        Me.pct_infoPunto.Location = New System.Drawing.Point(423, 222)
        Me.pct_infoPunto.Name = "pct_infoPunto"
        Me.pct_infoPunto.Size = New System.Drawing.Size(28, 28)
        Me.pct_infoPunto.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pct_infoPunto.TabIndex = 321
        Me.pct_infoPunto.TabStop = False
        '
        'frm_propPto
        '
        Me.AcceptButton = Me.btn_sel
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btn_annulla
        Me.ClientSize = New System.Drawing.Size(490, 459)
        Me.ControlBox = False
        Me.Controls.Add(Me.PanelCont)
        Me.Controls.Add(Me.lbl_info)
        Me.Controls.Add(Me.btn_annulla)
        Me.Controls.Add(Me.btn_sel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "frm_propPto"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Proprietà punti topografici"
        Me.PanelCont.ResumeLayout(False)
        Me.PanProp.ResumeLayout(False)
        Me.PanProp.PerformLayout()
        CType(Me.PictureBoxCancellaLista, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pct_infoPunto, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PanelCont As System.Windows.Forms.Panel
    Friend WithEvents PanProp As System.Windows.Forms.Panel
    Friend WithEvents lbl_coordx As System.Windows.Forms.Label
    Friend WithEvents list_etichette As System.Windows.Forms.ComboBox
    Friend WithEvents lbl_offsetx As System.Windows.Forms.Label
    Friend WithEvents txt_offsetx As System.Windows.Forms.TextBox
    Friend WithEvents lbl_rotaz_simb As System.Windows.Forms.Label
    Friend WithEvents lbl_coordz As System.Windows.Forms.Label
    Friend WithEvents lbl_dim_simb As System.Windows.Forms.Label
    Friend WithEvents txt_sqmx As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txt_etichetta As System.Windows.Forms.TextBox
    Friend WithEvents lbl_layer As System.Windows.Forms.Label
    Friend WithEvents lbl_risorsa_tit As System.Windows.Forms.Label
    Friend WithEvents btn_sel_layer As System.Windows.Forms.Button
    Friend WithEvents lbl_prefisso_qt As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lbl_sqmx As System.Windows.Forms.Label
    Friend WithEvents lbl_colore As System.Windows.Forms.Label
    Friend WithEvents txt_rotaz_simb As System.Windows.Forms.TextBox
    Friend WithEvents btn_sel_colore As System.Windows.Forms.Button
    Friend WithEvents txt_dim_simb As System.Windows.Forms.TextBox
    Friend WithEvents lbl_simbolo As System.Windows.Forms.Label
    Friend WithEvents txt_coord_y As System.Windows.Forms.TextBox
    Friend WithEvents ListSimboli As System.Windows.Forms.ComboBox
    Friend WithEvents txt_coord_x As System.Windows.Forms.TextBox
    Friend WithEvents txt_dim_font As System.Windows.Forms.TextBox
    Friend WithEvents lbl_nome_pto As System.Windows.Forms.Label
    Friend WithEvents lbl_dim_font As System.Windows.Forms.Label
    Friend WithEvents txt_nome_punto As System.Windows.Forms.TextBox
    Friend WithEvents btn_sel_font As System.Windows.Forms.Button
    Friend WithEvents lbl_coordy As System.Windows.Forms.Label
    Friend WithEvents lbl_font As System.Windows.Forms.Label
    Friend WithEvents lbl_tit_font As System.Windows.Forms.Label
    Friend WithEvents lbl_color_simb_tit As System.Windows.Forms.Label
    Friend WithEvents txt_offsety As System.Windows.Forms.TextBox
    Friend WithEvents lbl_colore_simb As System.Windows.Forms.Label
    Friend WithEvents lbl_etichetta As System.Windows.Forms.Label
    Friend WithEvents btn_sel_colore_simb As System.Windows.Forms.Button
    Friend WithEvents lbl_info As System.Windows.Forms.Label
    Friend WithEvents btn_annulla As System.Windows.Forms.Button
    Friend WithEvents btn_sel As System.Windows.Forms.Button
    Friend WithEvents btn_ins_etichetta As System.Windows.Forms.Button
    Friend WithEvents btn_sel_risorsa As System.Windows.Forms.Button
    Friend WithEvents lbl_risorsa As System.Windows.Forms.Label
    Friend WithEvents txt_coord_z As System.Windows.Forms.TextBox
    Friend WithEvents list_code As System.Windows.Forms.ComboBox
    Friend WithEvents lbl_code As System.Windows.Forms.Label
    Friend WithEvents lbl_descrizione As System.Windows.Forms.Label
    Friend WithEvents txt_sqmz As System.Windows.Forms.TextBox
    Friend WithEvents txt_sqmy As System.Windows.Forms.TextBox
    Friend WithEvents lbl_sqmZ As System.Windows.Forms.Label
    Friend WithEvents lbl_sqmY As System.Windows.Forms.Label
    Friend WithEvents btnEditRisorsa As System.Windows.Forms.Button
    Friend WithEvents btnCancRisorsa As System.Windows.Forms.Button
    Friend WithEvents lbl_libretto_tit As System.Windows.Forms.Label
    Friend WithEvents lbl_libretto As System.Windows.Forms.Label
    Friend WithEvents PictureBoxCancellaLista As System.Windows.Forms.PictureBox
    Friend WithEvents txt_informazione As System.Windows.Forms.TextBox
    Friend WithEvents pct_infoPunto As System.Windows.Forms.PictureBox
End Class

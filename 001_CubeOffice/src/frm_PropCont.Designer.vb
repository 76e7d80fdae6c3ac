<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_PropCont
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_PropCont))
        Me.PanelCont = New System.Windows.Forms.Panel()
        Me.PanProp = New System.Windows.Forms.Panel()
        Me.pnl_Italia = New System.Windows.Forms.Panel()
        Me.lbl_part_madre = New System.Windows.Forms.Label()
        Me.ListLib = New System.Windows.Forms.ComboBox()
        Me.TxtMadre = New System.Windows.Forms.TextBox()
        Me.txt_sup_cens = New System.Windows.Forms.TextBox()
        Me.txt_nome_cont = New System.Windows.Forms.TextBox()
        Me.lbl_libmis_tit = New System.Windows.Forms.Label()
        Me.lbl_qualita = New System.Windows.Forms.Label()
        Me.ListTipo = New System.Windows.Forms.ComboBox()
        Me.lbl_nome_cont = New System.Windows.Forms.Label()
        Me.lbl_tipo = New System.Windows.Forms.Label()
        Me.txt_qualita = New System.Windows.Forms.TextBox()
        Me.txt_classe = New System.Windows.Forms.TextBox()
        Me.btn_sel_ditta = New System.Windows.Forms.Button()
        Me.txt_rd = New System.Windows.Forms.TextBox()
        Me.lbl_ditta = New System.Windows.Forms.Label()
        Me.lbl_sup_cens = New System.Windows.Forms.Label()
        Me.lbl_ra = New System.Windows.Forms.Label()
        Me.btn_sel_layer = New System.Windows.Forms.Button()
        Me.txt_ra = New System.Windows.Forms.TextBox()
        Me.lbl_ditta_tit = New System.Windows.Forms.Label()
        Me.lbl_rd = New System.Windows.Forms.Label()
        Me.lbl_layer = New System.Windows.Forms.Label()
        Me.lbl_classe = New System.Windows.Forms.Label()
        Me.lbl_lay = New System.Windows.Forms.Label()
        Me.GridPunti = New System.Windows.Forms.DataGridView()
        Me.lbl_vertici = New System.Windows.Forms.Label()
        Me.lbl_info = New System.Windows.Forms.Label()
        Me.btn_annulla = New System.Windows.Forms.Button()
        Me.btn_sel = New System.Windows.Forms.Button()
        Me.pnl_Generico = New System.Windows.Forms.Panel()
        Me.lbl_layer_g = New System.Windows.Forms.Label()
        Me.txt_nota2 = New System.Windows.Forms.TextBox()
        Me.txt_nota1 = New System.Windows.Forms.TextBox()
        Me.lbl_perimetro_inclinato = New System.Windows.Forms.Label()
        Me.txt_perimetro_inclinato = New System.Windows.Forms.TextBox()
        Me.txt_perimetro = New System.Windows.Forms.TextBox()
        Me.txt_nome_cont_g = New System.Windows.Forms.TextBox()
        Me.lbl_nota2 = New System.Windows.Forms.Label()
        Me.lbl_proprietario = New System.Windows.Forms.Label()
        Me.listTipo_g = New System.Windows.Forms.ComboBox()
        Me.lbl_nome_g = New System.Windows.Forms.Label()
        Me.lbl_tipo_g = New System.Windows.Forms.Label()
        Me.txt_proprietario = New System.Windows.Forms.TextBox()
        Me.txt_località = New System.Windows.Forms.TextBox()
        Me.txt_area = New System.Windows.Forms.TextBox()
        Me.lbl_perimetro = New System.Windows.Forms.Label()
        Me.lbl_area_inclinata = New System.Windows.Forms.Label()
        Me.btn_sel_layer_g = New System.Windows.Forms.Button()
        Me.txt_area_inclinata = New System.Windows.Forms.TextBox()
        Me.lbl_nota1 = New System.Windows.Forms.Label()
        Me.lbl_area = New System.Windows.Forms.Label()
        Me.lbl_località = New System.Windows.Forms.Label()
        Me.lbl_lay_g = New System.Windows.Forms.Label()
        Me.PanelCont.SuspendLayout()
        Me.PanProp.SuspendLayout()
        Me.pnl_Italia.SuspendLayout()
        CType(Me.GridPunti, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnl_Generico.SuspendLayout()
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
        Me.PanelCont.TabIndex = 58
        '
        'PanProp
        '
        Me.PanProp.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.PanProp.Controls.Add(Me.pnl_Italia)
        Me.PanProp.Controls.Add(Me.GridPunti)
        Me.PanProp.Controls.Add(Me.lbl_vertici)
        Me.PanProp.Location = New System.Drawing.Point(3, 3)
        Me.PanProp.Name = "PanProp"
        Me.PanProp.Size = New System.Drawing.Size(456, 569)
        Me.PanProp.TabIndex = 49
        '
        'pnl_Italia
        '
        Me.pnl_Italia.Controls.Add(Me.lbl_part_madre)
        Me.pnl_Italia.Controls.Add(Me.ListLib)
        Me.pnl_Italia.Controls.Add(Me.TxtMadre)
        Me.pnl_Italia.Controls.Add(Me.txt_sup_cens)
        Me.pnl_Italia.Controls.Add(Me.txt_nome_cont)
        Me.pnl_Italia.Controls.Add(Me.lbl_libmis_tit)
        Me.pnl_Italia.Controls.Add(Me.lbl_qualita)
        Me.pnl_Italia.Controls.Add(Me.ListTipo)
        Me.pnl_Italia.Controls.Add(Me.lbl_nome_cont)
        Me.pnl_Italia.Controls.Add(Me.lbl_tipo)
        Me.pnl_Italia.Controls.Add(Me.txt_qualita)
        Me.pnl_Italia.Controls.Add(Me.txt_classe)
        Me.pnl_Italia.Controls.Add(Me.btn_sel_ditta)
        Me.pnl_Italia.Controls.Add(Me.txt_rd)
        Me.pnl_Italia.Controls.Add(Me.lbl_ditta)
        Me.pnl_Italia.Controls.Add(Me.lbl_sup_cens)
        Me.pnl_Italia.Controls.Add(Me.lbl_ra)
        Me.pnl_Italia.Controls.Add(Me.btn_sel_layer)
        Me.pnl_Italia.Controls.Add(Me.txt_ra)
        Me.pnl_Italia.Controls.Add(Me.lbl_ditta_tit)
        Me.pnl_Italia.Controls.Add(Me.lbl_rd)
        Me.pnl_Italia.Controls.Add(Me.lbl_layer)
        Me.pnl_Italia.Controls.Add(Me.lbl_classe)
        Me.pnl_Italia.Controls.Add(Me.lbl_lay)
        Me.pnl_Italia.Location = New System.Drawing.Point(0, 2)
        Me.pnl_Italia.Name = "pnl_Italia"
        Me.pnl_Italia.Size = New System.Drawing.Size(456, 271)
        Me.pnl_Italia.TabIndex = 67
        '
        'lbl_part_madre
        '
        Me.lbl_part_madre.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_part_madre.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_part_madre.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_part_madre.Location = New System.Drawing.Point(2, 175)
        Me.lbl_part_madre.Name = "lbl_part_madre"
        Me.lbl_part_madre.Size = New System.Drawing.Size(160, 18)
        Me.lbl_part_madre.TabIndex = 66
        Me.lbl_part_madre.Text = "Particella madre"
        Me.lbl_part_madre.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ListLib
        '
        Me.ListLib.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ListLib.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ListLib.FormattingEnabled = True
        Me.ListLib.Location = New System.Drawing.Point(167, 248)
        Me.ListLib.Name = "ListLib"
        Me.ListLib.Size = New System.Drawing.Size(284, 21)
        Me.ListLib.TabIndex = 64
        '
        'TxtMadre
        '
        Me.TxtMadre.Location = New System.Drawing.Point(168, 174)
        Me.TxtMadre.Name = "TxtMadre"
        Me.TxtMadre.Size = New System.Drawing.Size(284, 20)
        Me.TxtMadre.TabIndex = 65
        '
        'txt_sup_cens
        '
        Me.txt_sup_cens.Location = New System.Drawing.Point(168, 149)
        Me.txt_sup_cens.Name = "txt_sup_cens"
        Me.txt_sup_cens.Size = New System.Drawing.Size(284, 20)
        Me.txt_sup_cens.TabIndex = 31
        '
        'txt_nome_cont
        '
        Me.txt_nome_cont.Location = New System.Drawing.Point(167, 24)
        Me.txt_nome_cont.Name = "txt_nome_cont"
        Me.txt_nome_cont.Size = New System.Drawing.Size(284, 20)
        Me.txt_nome_cont.TabIndex = 24
        '
        'lbl_libmis_tit
        '
        Me.lbl_libmis_tit.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_libmis_tit.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_libmis_tit.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_libmis_tit.Location = New System.Drawing.Point(2, 250)
        Me.lbl_libmis_tit.Name = "lbl_libmis_tit"
        Me.lbl_libmis_tit.Size = New System.Drawing.Size(160, 18)
        Me.lbl_libmis_tit.TabIndex = 62
        Me.lbl_libmis_tit.Text = "Libretto delle misure"
        Me.lbl_libmis_tit.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_qualita
        '
        Me.lbl_qualita.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_qualita.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_qualita.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_qualita.Location = New System.Drawing.Point(2, 50)
        Me.lbl_qualita.Name = "lbl_qualita"
        Me.lbl_qualita.Size = New System.Drawing.Size(160, 18)
        Me.lbl_qualita.TabIndex = 35
        Me.lbl_qualita.Text = "Qualità"
        Me.lbl_qualita.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ListTipo
        '
        Me.ListTipo.FormattingEnabled = True
        Me.ListTipo.Location = New System.Drawing.Point(168, 198)
        Me.ListTipo.Name = "ListTipo"
        Me.ListTipo.Size = New System.Drawing.Size(284, 21)
        Me.ListTipo.TabIndex = 61
        '
        'lbl_nome_cont
        '
        Me.lbl_nome_cont.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_nome_cont.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_nome_cont.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_nome_cont.Location = New System.Drawing.Point(2, 25)
        Me.lbl_nome_cont.Name = "lbl_nome_cont"
        Me.lbl_nome_cont.Size = New System.Drawing.Size(160, 18)
        Me.lbl_nome_cont.TabIndex = 23
        Me.lbl_nome_cont.Text = "Nome Contorno/Particella"
        Me.lbl_nome_cont.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_tipo
        '
        Me.lbl_tipo.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_tipo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_tipo.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_tipo.Location = New System.Drawing.Point(2, 200)
        Me.lbl_tipo.Name = "lbl_tipo"
        Me.lbl_tipo.Size = New System.Drawing.Size(160, 18)
        Me.lbl_tipo.TabIndex = 60
        Me.lbl_tipo.Text = "Tipologia"
        Me.lbl_tipo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txt_qualita
        '
        Me.txt_qualita.Location = New System.Drawing.Point(167, 49)
        Me.txt_qualita.MaxLength = 8
        Me.txt_qualita.Name = "txt_qualita"
        Me.txt_qualita.Size = New System.Drawing.Size(284, 20)
        Me.txt_qualita.TabIndex = 36
        '
        'txt_classe
        '
        Me.txt_classe.Location = New System.Drawing.Point(167, 74)
        Me.txt_classe.MaxLength = 8
        Me.txt_classe.Name = "txt_classe"
        Me.txt_classe.Size = New System.Drawing.Size(284, 20)
        Me.txt_classe.TabIndex = 42
        '
        'btn_sel_ditta
        '
        Me.btn_sel_ditta.Location = New System.Drawing.Point(427, 222)
        Me.btn_sel_ditta.Name = "btn_sel_ditta"
        Me.btn_sel_ditta.Size = New System.Drawing.Size(25, 25)
        Me.btn_sel_ditta.TabIndex = 58
        Me.btn_sel_ditta.Text = "..."
        Me.btn_sel_ditta.UseVisualStyleBackColor = True
        '
        'txt_rd
        '
        Me.txt_rd.Location = New System.Drawing.Point(167, 99)
        Me.txt_rd.MaxLength = 5
        Me.txt_rd.Name = "txt_rd"
        Me.txt_rd.Size = New System.Drawing.Size(284, 20)
        Me.txt_rd.TabIndex = 43
        '
        'lbl_ditta
        '
        Me.lbl_ditta.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_ditta.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_ditta.Location = New System.Drawing.Point(168, 225)
        Me.lbl_ditta.Name = "lbl_ditta"
        Me.lbl_ditta.Size = New System.Drawing.Size(253, 18)
        Me.lbl_ditta.TabIndex = 57
        Me.lbl_ditta.Text = "- - -"
        Me.lbl_ditta.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_sup_cens
        '
        Me.lbl_sup_cens.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_sup_cens.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_sup_cens.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_sup_cens.Location = New System.Drawing.Point(2, 150)
        Me.lbl_sup_cens.Name = "lbl_sup_cens"
        Me.lbl_sup_cens.Size = New System.Drawing.Size(160, 18)
        Me.lbl_sup_cens.TabIndex = 45
        Me.lbl_sup_cens.Text = "Superficie censuaria"
        Me.lbl_sup_cens.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_ra
        '
        Me.lbl_ra.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_ra.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_ra.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_ra.Location = New System.Drawing.Point(2, 125)
        Me.lbl_ra.Name = "lbl_ra"
        Me.lbl_ra.Size = New System.Drawing.Size(160, 18)
        Me.lbl_ra.TabIndex = 53
        Me.lbl_ra.Text = "Reddito Agrario"
        Me.lbl_ra.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btn_sel_layer
        '
        Me.btn_sel_layer.Location = New System.Drawing.Point(427, -3)
        Me.btn_sel_layer.Name = "btn_sel_layer"
        Me.btn_sel_layer.Size = New System.Drawing.Size(25, 25)
        Me.btn_sel_layer.TabIndex = 11
        Me.btn_sel_layer.Text = "..."
        Me.btn_sel_layer.UseVisualStyleBackColor = True
        '
        'txt_ra
        '
        Me.txt_ra.Location = New System.Drawing.Point(167, 124)
        Me.txt_ra.Name = "txt_ra"
        Me.txt_ra.Size = New System.Drawing.Size(284, 20)
        Me.txt_ra.TabIndex = 52
        '
        'lbl_ditta_tit
        '
        Me.lbl_ditta_tit.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_ditta_tit.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_ditta_tit.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_ditta_tit.Location = New System.Drawing.Point(2, 225)
        Me.lbl_ditta_tit.Name = "lbl_ditta_tit"
        Me.lbl_ditta_tit.Size = New System.Drawing.Size(160, 18)
        Me.lbl_ditta_tit.TabIndex = 46
        Me.lbl_ditta_tit.Text = "Ditta intestataria"
        Me.lbl_ditta_tit.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_rd
        '
        Me.lbl_rd.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_rd.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_rd.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_rd.Location = New System.Drawing.Point(2, 100)
        Me.lbl_rd.Name = "lbl_rd"
        Me.lbl_rd.Size = New System.Drawing.Size(160, 18)
        Me.lbl_rd.TabIndex = 51
        Me.lbl_rd.Text = "Reddito Dominicale"
        Me.lbl_rd.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_layer
        '
        Me.lbl_layer.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_layer.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_layer.Location = New System.Drawing.Point(168, 0)
        Me.lbl_layer.Name = "lbl_layer"
        Me.lbl_layer.Size = New System.Drawing.Size(253, 18)
        Me.lbl_layer.TabIndex = 10
        Me.lbl_layer.Text = "Vari"
        Me.lbl_layer.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_classe
        '
        Me.lbl_classe.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_classe.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_classe.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_classe.Location = New System.Drawing.Point(2, 75)
        Me.lbl_classe.Name = "lbl_classe"
        Me.lbl_classe.Size = New System.Drawing.Size(160, 18)
        Me.lbl_classe.TabIndex = 49
        Me.lbl_classe.Text = "Classe"
        Me.lbl_classe.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_lay
        '
        Me.lbl_lay.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_lay.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_lay.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_lay.Location = New System.Drawing.Point(2, 0)
        Me.lbl_lay.Name = "lbl_lay"
        Me.lbl_lay.Size = New System.Drawing.Size(160, 18)
        Me.lbl_lay.TabIndex = 9
        Me.lbl_lay.Text = "Layer della grafica"
        Me.lbl_lay.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'GridPunti
        '
        Me.GridPunti.AllowUserToAddRows = False
        Me.GridPunti.AllowUserToDeleteRows = False
        Me.GridPunti.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.GridPunti.Location = New System.Drawing.Point(3, 300)
        Me.GridPunti.Name = "GridPunti"
        Me.GridPunti.Size = New System.Drawing.Size(449, 263)
        Me.GridPunti.TabIndex = 59
        '
        'lbl_vertici
        '
        Me.lbl_vertici.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_vertici.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_vertici.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_vertici.Location = New System.Drawing.Point(3, 278)
        Me.lbl_vertici.Name = "lbl_vertici"
        Me.lbl_vertici.Size = New System.Drawing.Size(160, 18)
        Me.lbl_vertici.TabIndex = 44
        Me.lbl_vertici.Text = "Caratteristiche grafiche :"
        Me.lbl_vertici.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_info
        '
        Me.lbl_info.AutoSize = True
        Me.lbl_info.Location = New System.Drawing.Point(6, 414)
        Me.lbl_info.Name = "lbl_info"
        Me.lbl_info.Size = New System.Drawing.Size(66, 13)
        Me.lbl_info.TabIndex = 57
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
        Me.btn_annulla.TabIndex = 56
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
        Me.btn_sel.TabIndex = 55
        Me.btn_sel.Text = "&Conferma"
        Me.btn_sel.UseVisualStyleBackColor = True
        '
        'pnl_Generico
        '
        Me.pnl_Generico.Controls.Add(Me.lbl_layer_g)
        Me.pnl_Generico.Controls.Add(Me.txt_nota2)
        Me.pnl_Generico.Controls.Add(Me.txt_nota1)
        Me.pnl_Generico.Controls.Add(Me.lbl_perimetro_inclinato)
        Me.pnl_Generico.Controls.Add(Me.txt_perimetro_inclinato)
        Me.pnl_Generico.Controls.Add(Me.txt_perimetro)
        Me.pnl_Generico.Controls.Add(Me.txt_nome_cont_g)
        Me.pnl_Generico.Controls.Add(Me.lbl_nota2)
        Me.pnl_Generico.Controls.Add(Me.lbl_proprietario)
        Me.pnl_Generico.Controls.Add(Me.listTipo_g)
        Me.pnl_Generico.Controls.Add(Me.lbl_nome_g)
        Me.pnl_Generico.Controls.Add(Me.lbl_tipo_g)
        Me.pnl_Generico.Controls.Add(Me.txt_proprietario)
        Me.pnl_Generico.Controls.Add(Me.txt_località)
        Me.pnl_Generico.Controls.Add(Me.txt_area)
        Me.pnl_Generico.Controls.Add(Me.lbl_perimetro)
        Me.pnl_Generico.Controls.Add(Me.lbl_area_inclinata)
        Me.pnl_Generico.Controls.Add(Me.btn_sel_layer_g)
        Me.pnl_Generico.Controls.Add(Me.txt_area_inclinata)
        Me.pnl_Generico.Controls.Add(Me.lbl_nota1)
        Me.pnl_Generico.Controls.Add(Me.lbl_area)
        Me.pnl_Generico.Controls.Add(Me.lbl_località)
        Me.pnl_Generico.Controls.Add(Me.lbl_lay_g)
        Me.pnl_Generico.Location = New System.Drawing.Point(558, 22)
        Me.pnl_Generico.Name = "pnl_Generico"
        Me.pnl_Generico.Size = New System.Drawing.Size(456, 271)
        Me.pnl_Generico.TabIndex = 68
        '
        'lbl_layer_g
        '
        Me.lbl_layer_g.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_layer_g.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_layer_g.Location = New System.Drawing.Point(168, 2)
        Me.lbl_layer_g.Name = "lbl_layer_g"
        Me.lbl_layer_g.Size = New System.Drawing.Size(253, 18)
        Me.lbl_layer_g.TabIndex = 69
        Me.lbl_layer_g.Text = "Vari"
        Me.lbl_layer_g.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txt_nota2
        '
        Me.txt_nota2.Location = New System.Drawing.Point(167, 249)
        Me.txt_nota2.Name = "txt_nota2"
        Me.txt_nota2.Size = New System.Drawing.Size(284, 20)
        Me.txt_nota2.TabIndex = 68
        '
        'txt_nota1
        '
        Me.txt_nota1.Location = New System.Drawing.Point(167, 224)
        Me.txt_nota1.Name = "txt_nota1"
        Me.txt_nota1.Size = New System.Drawing.Size(284, 20)
        Me.txt_nota1.TabIndex = 67
        '
        'lbl_perimetro_inclinato
        '
        Me.lbl_perimetro_inclinato.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_perimetro_inclinato.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_perimetro_inclinato.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_perimetro_inclinato.Location = New System.Drawing.Point(2, 176)
        Me.lbl_perimetro_inclinato.Name = "lbl_perimetro_inclinato"
        Me.lbl_perimetro_inclinato.Size = New System.Drawing.Size(160, 18)
        Me.lbl_perimetro_inclinato.TabIndex = 66
        Me.lbl_perimetro_inclinato.Text = "Perimetro inclinato"
        Me.lbl_perimetro_inclinato.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txt_perimetro_inclinato
        '
        Me.txt_perimetro_inclinato.Location = New System.Drawing.Point(168, 175)
        Me.txt_perimetro_inclinato.Name = "txt_perimetro_inclinato"
        Me.txt_perimetro_inclinato.Size = New System.Drawing.Size(284, 20)
        Me.txt_perimetro_inclinato.TabIndex = 65
        '
        'txt_perimetro
        '
        Me.txt_perimetro.Location = New System.Drawing.Point(168, 150)
        Me.txt_perimetro.Name = "txt_perimetro"
        Me.txt_perimetro.Size = New System.Drawing.Size(284, 20)
        Me.txt_perimetro.TabIndex = 31
        '
        'txt_nome_cont_g
        '
        Me.txt_nome_cont_g.Location = New System.Drawing.Point(167, 25)
        Me.txt_nome_cont_g.Name = "txt_nome_cont_g"
        Me.txt_nome_cont_g.Size = New System.Drawing.Size(284, 20)
        Me.txt_nome_cont_g.TabIndex = 24
        '
        'lbl_nota2
        '
        Me.lbl_nota2.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_nota2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_nota2.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_nota2.Location = New System.Drawing.Point(2, 251)
        Me.lbl_nota2.Name = "lbl_nota2"
        Me.lbl_nota2.Size = New System.Drawing.Size(160, 18)
        Me.lbl_nota2.TabIndex = 62
        Me.lbl_nota2.Text = "Nota2"
        Me.lbl_nota2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_proprietario
        '
        Me.lbl_proprietario.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_proprietario.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_proprietario.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_proprietario.Location = New System.Drawing.Point(2, 51)
        Me.lbl_proprietario.Name = "lbl_proprietario"
        Me.lbl_proprietario.Size = New System.Drawing.Size(160, 18)
        Me.lbl_proprietario.TabIndex = 35
        Me.lbl_proprietario.Text = "Proprietario"
        Me.lbl_proprietario.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'listTipo_g
        '
        Me.listTipo_g.FormattingEnabled = True
        Me.listTipo_g.Location = New System.Drawing.Point(168, 199)
        Me.listTipo_g.Name = "listTipo_g"
        Me.listTipo_g.Size = New System.Drawing.Size(284, 21)
        Me.listTipo_g.TabIndex = 61
        '
        'lbl_nome_g
        '
        Me.lbl_nome_g.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_nome_g.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_nome_g.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_nome_g.Location = New System.Drawing.Point(2, 26)
        Me.lbl_nome_g.Name = "lbl_nome_g"
        Me.lbl_nome_g.Size = New System.Drawing.Size(160, 18)
        Me.lbl_nome_g.TabIndex = 23
        Me.lbl_nome_g.Text = "Nome Contorno"
        Me.lbl_nome_g.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_tipo_g
        '
        Me.lbl_tipo_g.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_tipo_g.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_tipo_g.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_tipo_g.Location = New System.Drawing.Point(2, 201)
        Me.lbl_tipo_g.Name = "lbl_tipo_g"
        Me.lbl_tipo_g.Size = New System.Drawing.Size(160, 18)
        Me.lbl_tipo_g.TabIndex = 60
        Me.lbl_tipo_g.Text = "Tipologia"
        Me.lbl_tipo_g.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txt_proprietario
        '
        Me.txt_proprietario.Location = New System.Drawing.Point(167, 50)
        Me.txt_proprietario.MaxLength = 8
        Me.txt_proprietario.Name = "txt_proprietario"
        Me.txt_proprietario.Size = New System.Drawing.Size(284, 20)
        Me.txt_proprietario.TabIndex = 36
        '
        'txt_località
        '
        Me.txt_località.Location = New System.Drawing.Point(167, 75)
        Me.txt_località.MaxLength = 8
        Me.txt_località.Name = "txt_località"
        Me.txt_località.Size = New System.Drawing.Size(284, 20)
        Me.txt_località.TabIndex = 42
        '
        'txt_area
        '
        Me.txt_area.Location = New System.Drawing.Point(167, 100)
        Me.txt_area.MaxLength = 5
        Me.txt_area.Name = "txt_area"
        Me.txt_area.Size = New System.Drawing.Size(284, 20)
        Me.txt_area.TabIndex = 43
        '
        'lbl_perimetro
        '
        Me.lbl_perimetro.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_perimetro.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_perimetro.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_perimetro.Location = New System.Drawing.Point(2, 151)
        Me.lbl_perimetro.Name = "lbl_perimetro"
        Me.lbl_perimetro.Size = New System.Drawing.Size(160, 18)
        Me.lbl_perimetro.TabIndex = 45
        Me.lbl_perimetro.Text = "Perimetro"
        Me.lbl_perimetro.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_area_inclinata
        '
        Me.lbl_area_inclinata.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_area_inclinata.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_area_inclinata.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_area_inclinata.Location = New System.Drawing.Point(2, 126)
        Me.lbl_area_inclinata.Name = "lbl_area_inclinata"
        Me.lbl_area_inclinata.Size = New System.Drawing.Size(160, 18)
        Me.lbl_area_inclinata.TabIndex = 53
        Me.lbl_area_inclinata.Text = "Area esposta"
        Me.lbl_area_inclinata.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btn_sel_layer_g
        '
        Me.btn_sel_layer_g.Location = New System.Drawing.Point(427, -2)
        Me.btn_sel_layer_g.Name = "btn_sel_layer_g"
        Me.btn_sel_layer_g.Size = New System.Drawing.Size(25, 25)
        Me.btn_sel_layer_g.TabIndex = 11
        Me.btn_sel_layer_g.Text = "..."
        Me.btn_sel_layer_g.UseVisualStyleBackColor = True
        '
        'txt_area_inclinata
        '
        Me.txt_area_inclinata.Location = New System.Drawing.Point(167, 125)
        Me.txt_area_inclinata.Name = "txt_area_inclinata"
        Me.txt_area_inclinata.Size = New System.Drawing.Size(284, 20)
        Me.txt_area_inclinata.TabIndex = 52
        '
        'lbl_nota1
        '
        Me.lbl_nota1.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_nota1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_nota1.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_nota1.Location = New System.Drawing.Point(2, 226)
        Me.lbl_nota1.Name = "lbl_nota1"
        Me.lbl_nota1.Size = New System.Drawing.Size(160, 18)
        Me.lbl_nota1.TabIndex = 46
        Me.lbl_nota1.Text = "Nota1"
        Me.lbl_nota1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_area
        '
        Me.lbl_area.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_area.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_area.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_area.Location = New System.Drawing.Point(2, 101)
        Me.lbl_area.Name = "lbl_area"
        Me.lbl_area.Size = New System.Drawing.Size(160, 18)
        Me.lbl_area.TabIndex = 51
        Me.lbl_area.Text = "Area"
        Me.lbl_area.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_località
        '
        Me.lbl_località.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_località.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_località.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_località.Location = New System.Drawing.Point(2, 76)
        Me.lbl_località.Name = "lbl_località"
        Me.lbl_località.Size = New System.Drawing.Size(160, 18)
        Me.lbl_località.TabIndex = 49
        Me.lbl_località.Text = "Località"
        Me.lbl_località.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_lay_g
        '
        Me.lbl_lay_g.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_lay_g.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_lay_g.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_lay_g.Location = New System.Drawing.Point(2, 1)
        Me.lbl_lay_g.Name = "lbl_lay_g"
        Me.lbl_lay_g.Size = New System.Drawing.Size(160, 18)
        Me.lbl_lay_g.TabIndex = 9
        Me.lbl_lay_g.Text = "Layer della grafica"
        Me.lbl_lay_g.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'frm_PropCont
        '
        Me.AcceptButton = Me.btn_sel
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btn_annulla
        Me.ClientSize = New System.Drawing.Size(488, 461)
        Me.ControlBox = False
        Me.Controls.Add(Me.pnl_Generico)
        Me.Controls.Add(Me.PanelCont)
        Me.Controls.Add(Me.lbl_info)
        Me.Controls.Add(Me.btn_annulla)
        Me.Controls.Add(Me.btn_sel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frm_PropCont"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Proprietà Contorni & Particelle"
        Me.PanelCont.ResumeLayout(False)
        Me.PanProp.ResumeLayout(False)
        Me.pnl_Italia.ResumeLayout(False)
        Me.pnl_Italia.PerformLayout()
        CType(Me.GridPunti, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnl_Generico.ResumeLayout(False)
        Me.pnl_Generico.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PanelCont As System.Windows.Forms.Panel
    Friend WithEvents PanProp As System.Windows.Forms.Panel
    Friend WithEvents btn_sel_ditta As System.Windows.Forms.Button
    Friend WithEvents lbl_ditta As System.Windows.Forms.Label
    Friend WithEvents lbl_ra As System.Windows.Forms.Label
    Friend WithEvents txt_ra As System.Windows.Forms.TextBox
    Friend WithEvents lbl_rd As System.Windows.Forms.Label
    Friend WithEvents lbl_classe As System.Windows.Forms.Label
    Friend WithEvents lbl_lay As System.Windows.Forms.Label
    Friend WithEvents lbl_layer As System.Windows.Forms.Label
    Friend WithEvents lbl_ditta_tit As System.Windows.Forms.Label
    Friend WithEvents btn_sel_layer As System.Windows.Forms.Button
    Friend WithEvents lbl_sup_cens As System.Windows.Forms.Label
    Friend WithEvents lbl_vertici As System.Windows.Forms.Label
    Friend WithEvents txt_rd As System.Windows.Forms.TextBox
    Friend WithEvents txt_classe As System.Windows.Forms.TextBox
    Friend WithEvents txt_qualita As System.Windows.Forms.TextBox
    Friend WithEvents lbl_nome_cont As System.Windows.Forms.Label
    Friend WithEvents lbl_qualita As System.Windows.Forms.Label
    Friend WithEvents txt_nome_cont As System.Windows.Forms.TextBox
    Friend WithEvents txt_sup_cens As System.Windows.Forms.TextBox
    Friend WithEvents lbl_info As System.Windows.Forms.Label
    Friend WithEvents btn_annulla As System.Windows.Forms.Button
    Friend WithEvents btn_sel As System.Windows.Forms.Button
    Friend WithEvents GridPunti As System.Windows.Forms.DataGridView
    Friend WithEvents ListTipo As System.Windows.Forms.ComboBox
    Friend WithEvents lbl_tipo As System.Windows.Forms.Label
    Friend WithEvents lbl_libmis_tit As System.Windows.Forms.Label
    Friend WithEvents ListLib As System.Windows.Forms.ComboBox
    Friend WithEvents lbl_part_madre As System.Windows.Forms.Label
    Friend WithEvents TxtMadre As System.Windows.Forms.TextBox
    Friend WithEvents pnl_Italia As System.Windows.Forms.Panel
    Friend WithEvents pnl_Generico As System.Windows.Forms.Panel
    Friend WithEvents txt_nota2 As System.Windows.Forms.TextBox
    Friend WithEvents txt_nota1 As System.Windows.Forms.TextBox
    Friend WithEvents lbl_perimetro_inclinato As System.Windows.Forms.Label
    Friend WithEvents txt_perimetro_inclinato As System.Windows.Forms.TextBox
    Friend WithEvents txt_perimetro As System.Windows.Forms.TextBox
    Friend WithEvents txt_nome_cont_g As System.Windows.Forms.TextBox
    Friend WithEvents lbl_nota2 As System.Windows.Forms.Label
    Friend WithEvents lbl_proprietario As System.Windows.Forms.Label
    Friend WithEvents listTipo_g As System.Windows.Forms.ComboBox
    Friend WithEvents lbl_nome_g As System.Windows.Forms.Label
    Friend WithEvents lbl_tipo_g As System.Windows.Forms.Label
    Friend WithEvents txt_proprietario As System.Windows.Forms.TextBox
    Friend WithEvents txt_località As System.Windows.Forms.TextBox
    Friend WithEvents txt_area As System.Windows.Forms.TextBox
    Friend WithEvents lbl_perimetro As System.Windows.Forms.Label
    Friend WithEvents lbl_area_inclinata As System.Windows.Forms.Label
    Friend WithEvents btn_sel_layer_g As System.Windows.Forms.Button
    Friend WithEvents txt_area_inclinata As System.Windows.Forms.TextBox
    Friend WithEvents lbl_nota1 As System.Windows.Forms.Label
    Friend WithEvents lbl_area As System.Windows.Forms.Label
    Friend WithEvents lbl_località As System.Windows.Forms.Label
    Friend WithEvents lbl_lay_g As System.Windows.Forms.Label
    Friend WithEvents lbl_layer_g As System.Windows.Forms.Label
End Class

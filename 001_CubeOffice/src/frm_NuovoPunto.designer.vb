<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_NuovoPunto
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
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_NuovoPunto))
        Me.PanelCont = New System.Windows.Forms.Panel()
        Me.PanProp = New System.Windows.Forms.Panel()
        Me.list_code = New System.Windows.Forms.ComboBox()
        Me.lbl_code = New System.Windows.Forms.Label()
        Me.lbl_descrizione = New System.Windows.Forms.Label()
        Me.lbl_offsetx = New System.Windows.Forms.Label()
        Me.txt_offsetx = New System.Windows.Forms.TextBox()
        Me.lbl_rotaz_simb = New System.Windows.Forms.Label()
        Me.lbl_dim_simb = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lbl_layer = New System.Windows.Forms.Label()
        Me.btn_sel_layer = New System.Windows.Forms.Button()
        Me.lbl_prefisso_qt = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lbl_colore = New System.Windows.Forms.Label()
        Me.txt_rotaz_simb = New System.Windows.Forms.TextBox()
        Me.btn_sel_colore = New System.Windows.Forms.Button()
        Me.txt_dim_simb = New System.Windows.Forms.TextBox()
        Me.lbl_simbolo = New System.Windows.Forms.Label()
        Me.ListSimboli = New System.Windows.Forms.ComboBox()
        Me.txt_dim_font = New System.Windows.Forms.TextBox()
        Me.lbl_nome_pto = New System.Windows.Forms.Label()
        Me.lbl_dim_font = New System.Windows.Forms.Label()
        Me.txt_nome_punto = New System.Windows.Forms.TextBox()
        Me.btn_sel_font = New System.Windows.Forms.Button()
        Me.lbl_font = New System.Windows.Forms.Label()
        Me.lbl_tit_font = New System.Windows.Forms.Label()
        Me.lbl_color_simb_tit = New System.Windows.Forms.Label()
        Me.txt_offsety = New System.Windows.Forms.TextBox()
        Me.lbl_colore_simb = New System.Windows.Forms.Label()
        Me.btn_sel_colore_simb = New System.Windows.Forms.Button()
        Me.btn_annulla = New System.Windows.Forms.Button()
        Me.btn_sel = New System.Windows.Forms.Button()
        Me.txt_informazione = New System.Windows.Forms.TextBox()
        Me.pct_infoPunto = New System.Windows.Forms.PictureBox()
        Me.PanelCont.SuspendLayout()
        Me.PanProp.SuspendLayout()
        CType(Me.pct_infoPunto, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PanelCont
        '
        Me.PanelCont.AutoScroll = True
        Me.PanelCont.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelCont.Controls.Add(Me.PanProp)
        Me.PanelCont.Location = New System.Drawing.Point(4, 3)
        Me.PanelCont.Name = "PanelCont"
        Me.PanelCont.Size = New System.Drawing.Size(462, 335)
        Me.PanelCont.TabIndex = 57
        '
        'PanProp
        '
        Me.PanProp.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.PanProp.Controls.Add(Me.pct_infoPunto)
        Me.PanProp.Controls.Add(Me.txt_informazione)
        Me.PanProp.Controls.Add(Me.list_code)
        Me.PanProp.Controls.Add(Me.lbl_code)
        Me.PanProp.Controls.Add(Me.lbl_descrizione)
        Me.PanProp.Controls.Add(Me.lbl_offsetx)
        Me.PanProp.Controls.Add(Me.txt_offsetx)
        Me.PanProp.Controls.Add(Me.lbl_rotaz_simb)
        Me.PanProp.Controls.Add(Me.lbl_dim_simb)
        Me.PanProp.Controls.Add(Me.Label2)
        Me.PanProp.Controls.Add(Me.lbl_layer)
        Me.PanProp.Controls.Add(Me.btn_sel_layer)
        Me.PanProp.Controls.Add(Me.lbl_prefisso_qt)
        Me.PanProp.Controls.Add(Me.Label1)
        Me.PanProp.Controls.Add(Me.lbl_colore)
        Me.PanProp.Controls.Add(Me.txt_rotaz_simb)
        Me.PanProp.Controls.Add(Me.btn_sel_colore)
        Me.PanProp.Controls.Add(Me.txt_dim_simb)
        Me.PanProp.Controls.Add(Me.lbl_simbolo)
        Me.PanProp.Controls.Add(Me.ListSimboli)
        Me.PanProp.Controls.Add(Me.txt_dim_font)
        Me.PanProp.Controls.Add(Me.lbl_nome_pto)
        Me.PanProp.Controls.Add(Me.lbl_dim_font)
        Me.PanProp.Controls.Add(Me.txt_nome_punto)
        Me.PanProp.Controls.Add(Me.btn_sel_font)
        Me.PanProp.Controls.Add(Me.lbl_font)
        Me.PanProp.Controls.Add(Me.lbl_tit_font)
        Me.PanProp.Controls.Add(Me.lbl_color_simb_tit)
        Me.PanProp.Controls.Add(Me.txt_offsety)
        Me.PanProp.Controls.Add(Me.lbl_colore_simb)
        Me.PanProp.Controls.Add(Me.btn_sel_colore_simb)
        Me.PanProp.Location = New System.Drawing.Point(3, 3)
        Me.PanProp.Name = "PanProp"
        Me.PanProp.Size = New System.Drawing.Size(456, 326)
        Me.PanProp.TabIndex = 49
        '
        'list_code
        '
        Me.list_code.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.list_code.FormattingEnabled = True
        Me.list_code.Location = New System.Drawing.Point(168, 249)
        Me.list_code.Name = "list_code"
        Me.list_code.Size = New System.Drawing.Size(284, 21)
        Me.list_code.TabIndex = 63
        '
        'lbl_code
        '
        Me.lbl_code.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_code.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_code.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_code.Location = New System.Drawing.Point(3, 252)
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
        Me.lbl_descrizione.Location = New System.Drawing.Point(3, 227)
        Me.lbl_descrizione.Name = "lbl_descrizione"
        Me.lbl_descrizione.Size = New System.Drawing.Size(160, 18)
        Me.lbl_descrizione.TabIndex = 60
        Me.lbl_descrizione.Text = "Descrizione"
        Me.lbl_descrizione.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_offsetx
        '
        Me.lbl_offsetx.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_offsetx.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_offsetx.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_offsetx.Location = New System.Drawing.Point(3, 275)
        Me.lbl_offsetx.Name = "lbl_offsetx"
        Me.lbl_offsetx.Size = New System.Drawing.Size(160, 18)
        Me.lbl_offsetx.TabIndex = 53
        Me.lbl_offsetx.Text = "Offset X punto - testo"
        Me.lbl_offsetx.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txt_offsetx
        '
        Me.txt_offsetx.Location = New System.Drawing.Point(168, 274)
        Me.txt_offsetx.Name = "txt_offsetx"
        Me.txt_offsetx.Size = New System.Drawing.Size(284, 20)
        Me.txt_offsetx.TabIndex = 52
        '
        'lbl_rotaz_simb
        '
        Me.lbl_rotaz_simb.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_rotaz_simb.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_rotaz_simb.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_rotaz_simb.Location = New System.Drawing.Point(3, 202)
        Me.lbl_rotaz_simb.Name = "lbl_rotaz_simb"
        Me.lbl_rotaz_simb.Size = New System.Drawing.Size(160, 18)
        Me.lbl_rotaz_simb.TabIndex = 51
        Me.lbl_rotaz_simb.Text = "Rotazione del simbolo (gon)"
        Me.lbl_rotaz_simb.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_dim_simb
        '
        Me.lbl_dim_simb.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_dim_simb.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_dim_simb.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_dim_simb.Location = New System.Drawing.Point(3, 154)
        Me.lbl_dim_simb.Name = "lbl_dim_simb"
        Me.lbl_dim_simb.Size = New System.Drawing.Size(160, 18)
        Me.lbl_dim_simb.TabIndex = 49
        Me.lbl_dim_simb.Text = "Dimensione simbolo"
        Me.lbl_dim_simb.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.Label2.Location = New System.Drawing.Point(3, 28)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(160, 18)
        Me.Label2.TabIndex = 9
        Me.Label2.Text = "Layer della grafica"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_layer
        '
        Me.lbl_layer.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_layer.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_layer.Location = New System.Drawing.Point(169, 28)
        Me.lbl_layer.Name = "lbl_layer"
        Me.lbl_layer.Size = New System.Drawing.Size(253, 18)
        Me.lbl_layer.TabIndex = 10
        Me.lbl_layer.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btn_sel_layer
        '
        Me.btn_sel_layer.Location = New System.Drawing.Point(428, 25)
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
        Me.lbl_prefisso_qt.Location = New System.Drawing.Point(3, 301)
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
        Me.Label1.Location = New System.Drawing.Point(3, 102)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(160, 18)
        Me.Label1.TabIndex = 12
        Me.Label1.Text = "Colore del testo"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_colore
        '
        Me.lbl_colore.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_colore.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_colore.Location = New System.Drawing.Point(168, 101)
        Me.lbl_colore.Name = "lbl_colore"
        Me.lbl_colore.Size = New System.Drawing.Size(253, 18)
        Me.lbl_colore.TabIndex = 13
        Me.lbl_colore.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txt_rotaz_simb
        '
        Me.txt_rotaz_simb.Location = New System.Drawing.Point(168, 200)
        Me.txt_rotaz_simb.MaxLength = 5
        Me.txt_rotaz_simb.Name = "txt_rotaz_simb"
        Me.txt_rotaz_simb.Size = New System.Drawing.Size(284, 20)
        Me.txt_rotaz_simb.TabIndex = 43
        '
        'btn_sel_colore
        '
        Me.btn_sel_colore.Location = New System.Drawing.Point(427, 96)
        Me.btn_sel_colore.Name = "btn_sel_colore"
        Me.btn_sel_colore.Size = New System.Drawing.Size(25, 25)
        Me.btn_sel_colore.TabIndex = 14
        Me.btn_sel_colore.Text = "..."
        Me.btn_sel_colore.UseVisualStyleBackColor = True
        '
        'txt_dim_simb
        '
        Me.txt_dim_simb.Location = New System.Drawing.Point(168, 152)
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
        Me.lbl_simbolo.Location = New System.Drawing.Point(3, 127)
        Me.lbl_simbolo.Name = "lbl_simbolo"
        Me.lbl_simbolo.Size = New System.Drawing.Size(160, 18)
        Me.lbl_simbolo.TabIndex = 15
        Me.lbl_simbolo.Text = "Simbolo del punto"
        Me.lbl_simbolo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ListSimboli
        '
        Me.ListSimboli.Font = New System.Drawing.Font("Arial", 10.0!)
        Me.ListSimboli.FormattingEnabled = True
        Me.ListSimboli.Location = New System.Drawing.Point(168, 124)
        Me.ListSimboli.Name = "ListSimboli"
        Me.ListSimboli.Size = New System.Drawing.Size(284, 24)
        Me.ListSimboli.TabIndex = 16
        '
        'txt_dim_font
        '
        Me.txt_dim_font.Location = New System.Drawing.Point(168, 75)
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
        Me.lbl_nome_pto.Location = New System.Drawing.Point(3, 4)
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
        Me.lbl_dim_font.Location = New System.Drawing.Point(3, 77)
        Me.lbl_dim_font.Name = "lbl_dim_font"
        Me.lbl_dim_font.Size = New System.Drawing.Size(160, 18)
        Me.lbl_dim_font.TabIndex = 35
        Me.lbl_dim_font.Text = "Altezza testo (in mm)"
        Me.lbl_dim_font.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txt_nome_punto
        '
        Me.txt_nome_punto.Location = New System.Drawing.Point(169, 3)
        Me.txt_nome_punto.Name = "txt_nome_punto"
        Me.txt_nome_punto.Size = New System.Drawing.Size(284, 20)
        Me.txt_nome_punto.TabIndex = 24
        '
        'btn_sel_font
        '
        Me.btn_sel_font.Location = New System.Drawing.Point(428, 49)
        Me.btn_sel_font.Name = "btn_sel_font"
        Me.btn_sel_font.Size = New System.Drawing.Size(25, 25)
        Me.btn_sel_font.TabIndex = 34
        Me.btn_sel_font.Text = "..."
        Me.btn_sel_font.UseVisualStyleBackColor = True
        '
        'lbl_font
        '
        Me.lbl_font.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_font.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_font.Location = New System.Drawing.Point(169, 52)
        Me.lbl_font.Name = "lbl_font"
        Me.lbl_font.Size = New System.Drawing.Size(252, 18)
        Me.lbl_font.TabIndex = 33
        Me.lbl_font.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_tit_font
        '
        Me.lbl_tit_font.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_tit_font.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_tit_font.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_tit_font.Location = New System.Drawing.Point(3, 52)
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
        Me.lbl_color_simb_tit.Location = New System.Drawing.Point(3, 177)
        Me.lbl_color_simb_tit.Name = "lbl_color_simb_tit"
        Me.lbl_color_simb_tit.Size = New System.Drawing.Size(160, 18)
        Me.lbl_color_simb_tit.TabIndex = 27
        Me.lbl_color_simb_tit.Text = "Colore del simbolo"
        Me.lbl_color_simb_tit.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txt_offsety
        '
        Me.txt_offsety.Location = New System.Drawing.Point(168, 299)
        Me.txt_offsety.Name = "txt_offsety"
        Me.txt_offsety.Size = New System.Drawing.Size(284, 20)
        Me.txt_offsety.TabIndex = 31
        '
        'lbl_colore_simb
        '
        Me.lbl_colore_simb.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_colore_simb.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_colore_simb.Location = New System.Drawing.Point(168, 177)
        Me.lbl_colore_simb.Name = "lbl_colore_simb"
        Me.lbl_colore_simb.Size = New System.Drawing.Size(253, 18)
        Me.lbl_colore_simb.TabIndex = 28
        Me.lbl_colore_simb.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btn_sel_colore_simb
        '
        Me.btn_sel_colore_simb.Location = New System.Drawing.Point(427, 173)
        Me.btn_sel_colore_simb.Name = "btn_sel_colore_simb"
        Me.btn_sel_colore_simb.Size = New System.Drawing.Size(25, 25)
        Me.btn_sel_colore_simb.TabIndex = 29
        Me.btn_sel_colore_simb.Text = "..."
        Me.btn_sel_colore_simb.UseVisualStyleBackColor = True
        '
        'btn_annulla
        '
        Me.btn_annulla.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btn_annulla.Image = CType(resources.GetObject("btn_annulla.Image"), System.Drawing.Image)
        Me.btn_annulla.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_annulla.Location = New System.Drawing.Point(346, 344)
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
        Me.btn_sel.Location = New System.Drawing.Point(220, 344)
        Me.btn_sel.Name = "btn_sel"
        Me.btn_sel.Size = New System.Drawing.Size(120, 40)
        Me.btn_sel.TabIndex = 55
        Me.btn_sel.Text = "&Conferma"
        Me.btn_sel.UseVisualStyleBackColor = True
        '
        'txt_informazione
        '
        Me.txt_informazione.Location = New System.Drawing.Point(168, 225)
        Me.txt_informazione.Name = "txt_informazione"
        Me.txt_informazione.Size = New System.Drawing.Size(254, 20)
        Me.txt_informazione.TabIndex = 64
        '
        'pct_infoPunto
        '
        Me.pct_infoPunto.Image = CType(resources.GetObject("pct_infoPunto.Image"), System.Drawing.Image)
        Me.pct_infoPunto.Location = New System.Drawing.Point(422, 220)
        Me.pct_infoPunto.Name = "pct_infoPunto"
        Me.pct_infoPunto.Size = New System.Drawing.Size(28, 28)
        Me.pct_infoPunto.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pct_infoPunto.TabIndex = 320
        Me.pct_infoPunto.TabStop = False
        '
        'frm_NuovoPunto
        '
        Me.AcceptButton = Me.btn_sel
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btn_annulla
        Me.ClientSize = New System.Drawing.Size(469, 389)
        Me.ControlBox = False
        Me.Controls.Add(Me.PanelCont)
        Me.Controls.Add(Me.btn_annulla)
        Me.Controls.Add(Me.btn_sel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frm_NuovoPunto"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Nuovo punto"
        Me.PanelCont.ResumeLayout(False)
        Me.PanProp.ResumeLayout(False)
        Me.PanProp.PerformLayout()
        CType(Me.pct_infoPunto, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PanelCont As System.Windows.Forms.Panel
    Friend WithEvents PanProp As System.Windows.Forms.Panel
    Friend WithEvents list_code As System.Windows.Forms.ComboBox
    Friend WithEvents lbl_code As System.Windows.Forms.Label
    Friend WithEvents lbl_descrizione As System.Windows.Forms.Label
    Friend WithEvents lbl_offsetx As System.Windows.Forms.Label
    Friend WithEvents txt_offsetx As System.Windows.Forms.TextBox
    Friend WithEvents lbl_rotaz_simb As System.Windows.Forms.Label
    Friend WithEvents lbl_dim_simb As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lbl_layer As System.Windows.Forms.Label
    Friend WithEvents btn_sel_layer As System.Windows.Forms.Button
    Friend WithEvents lbl_prefisso_qt As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lbl_colore As System.Windows.Forms.Label
    Friend WithEvents txt_rotaz_simb As System.Windows.Forms.TextBox
    Friend WithEvents btn_sel_colore As System.Windows.Forms.Button
    Friend WithEvents txt_dim_simb As System.Windows.Forms.TextBox
    Friend WithEvents lbl_simbolo As System.Windows.Forms.Label
    Friend WithEvents ListSimboli As System.Windows.Forms.ComboBox
    Friend WithEvents txt_dim_font As System.Windows.Forms.TextBox
    Friend WithEvents lbl_nome_pto As System.Windows.Forms.Label
    Friend WithEvents lbl_dim_font As System.Windows.Forms.Label
    Friend WithEvents txt_nome_punto As System.Windows.Forms.TextBox
    Friend WithEvents btn_sel_font As System.Windows.Forms.Button
    Friend WithEvents lbl_font As System.Windows.Forms.Label
    Friend WithEvents lbl_tit_font As System.Windows.Forms.Label
    Friend WithEvents lbl_color_simb_tit As System.Windows.Forms.Label
    Friend WithEvents txt_offsety As System.Windows.Forms.TextBox
    Friend WithEvents lbl_colore_simb As System.Windows.Forms.Label
    Friend WithEvents btn_sel_colore_simb As System.Windows.Forms.Button
    Friend WithEvents btn_annulla As System.Windows.Forms.Button
    Friend WithEvents btn_sel As System.Windows.Forms.Button
    Friend WithEvents txt_informazione As System.Windows.Forms.TextBox
    Friend WithEvents pct_infoPunto As System.Windows.Forms.PictureBox
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_txt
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
    'Può essere modificata nella finestra di progettazione  utilizzando il finestra di progettazione.  
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_txt))
        Me.txt_ins = New System.Windows.Forms.TextBox()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.ListFont = New System.Windows.Forms.ToolStripComboBox()
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel()
        Me.txt_dim = New System.Windows.Forms.ToolStripTextBox()
        Me.ToolStripLabel2 = New System.Windows.Forms.ToolStripLabel()
        Me.txt_angle = New System.Windows.Forms.ToolStripTextBox()
        Me.ToolStripLabel3 = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_bold = New System.Windows.Forms.ToolStripButton()
        Me.btn_italic = New System.Windows.Forms.ToolStripButton()
        Me.btn_underline = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_selvabex_sx = New System.Windows.Forms.ToolStripButton()
        Me.btn_selvabex_center = New System.Windows.Forms.ToolStripButton()
        Me.btn_selvabex_dx = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_sfondo = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_ins_simb = New System.Windows.Forms.ToolStripSplitButton()
        Me.mnu_diametro = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_graffa1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_graffa2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_tilde = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_frecc1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_frecc2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_tratt = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_piu_meno = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_1su4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_1su2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_3su4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_esp2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_esp3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_pto = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.btn_open_txt = New System.Windows.Forms.ToolStripButton()
        Me.btn_annulla = New System.Windows.Forms.Button()
        Me.btn_conf = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'txt_ins
        '
        Me.txt_ins.AcceptsReturn = True
        Me.txt_ins.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txt_ins.Location = New System.Drawing.Point(3, 45)
        Me.txt_ins.Multiline = True
        Me.txt_ins.Name = "txt_ins"
        Me.txt_ins.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txt_ins.Size = New System.Drawing.Size(696, 59)
        Me.txt_ins.TabIndex = 0
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ListFont, Me.ToolStripLabel1, Me.txt_dim, Me.ToolStripLabel2, Me.txt_angle, Me.ToolStripLabel3, Me.ToolStripSeparator1, Me.btn_bold, Me.btn_italic, Me.btn_underline, Me.ToolStripSeparator2, Me.btn_selvabex_sx, Me.btn_selvabex_center, Me.btn_selvabex_dx, Me.ToolStripSeparator3, Me.btn_sfondo, Me.ToolStripSeparator5, Me.btn_ins_simb, Me.ToolStripSeparator4, Me.btn_open_txt})
        Me.ToolStrip1.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.ToolStrip1.Location = New System.Drawing.Point(3, 18)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(698, 25)
        Me.ToolStrip1.TabIndex = 3
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'ListFont
        '
        Me.ListFont.AutoSize = False
        Me.ListFont.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListFont.Name = "ListFont"
        Me.ListFont.Size = New System.Drawing.Size(190, 24)
        Me.ListFont.ToolTipText = "Tipo di carattere"
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        Me.ToolStripLabel1.Size = New System.Drawing.Size(69, 22)
        Me.ToolStripLabel1.Text = "H. (mm) ="
        '
        'txt_dim
        '
        Me.txt_dim.AutoSize = False
        Me.txt_dim.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txt_dim.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_dim.Name = "txt_dim"
        Me.txt_dim.Size = New System.Drawing.Size(30, 23)
        Me.txt_dim.Text = "3"
        Me.txt_dim.ToolTipText = "Altezza in mm del testo"
        '
        'ToolStripLabel2
        '
        Me.ToolStripLabel2.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolStripLabel2.Name = "ToolStripLabel2"
        Me.ToolStripLabel2.Size = New System.Drawing.Size(57, 22)
        Me.ToolStripLabel2.Text = "Rotaz. ="
        '
        'txt_angle
        '
        Me.txt_angle.AutoSize = False
        Me.txt_angle.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txt_angle.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_angle.Name = "txt_angle"
        Me.txt_angle.Size = New System.Drawing.Size(55, 23)
        Me.txt_angle.Text = "100"
        Me.txt_angle.ToolTipText = "Angolo rotazione del testo" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(angolo azimutale)"
        '
        'ToolStripLabel3
        '
        Me.ToolStripLabel3.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolStripLabel3.Name = "ToolStripLabel3"
        Me.ToolStripLabel3.Size = New System.Drawing.Size(33, 22)
        Me.ToolStripLabel3.Text = "gon."
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'btn_bold
        '
        Me.btn_bold.CheckOnClick = True
        Me.btn_bold.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_bold.Image = My.Resources.Resources.bold
        Me.btn_bold.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_bold.Name = "btn_bold"
        Me.btn_bold.Size = New System.Drawing.Size(23, 22)
        Me.btn_bold.ToolTipText = "Testo grasseto"
        '
        'btn_italic
        '
        Me.btn_italic.CheckOnClick = True
        Me.btn_italic.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_italic.Image = My.Resources.Resources.italico
        Me.btn_italic.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_italic.Name = "btn_italic"
        Me.btn_italic.Size = New System.Drawing.Size(23, 22)
        Me.btn_italic.ToolTipText = "Testo corsivo"
        '
        'btn_underline
        '
        Me.btn_underline.CheckOnClick = True
        Me.btn_underline.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_underline.Image = My.Resources.Resources.underline
        Me.btn_underline.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_underline.Name = "btn_underline"
        Me.btn_underline.Size = New System.Drawing.Size(23, 22)
        Me.btn_underline.ToolTipText = "Testo sottolineato"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'btn_selvabex_sx
        '
        Me.btn_selvabex_sx.Checked = True
        Me.btn_selvabex_sx.CheckOnClick = True
        Me.btn_selvabex_sx.CheckState = System.Windows.Forms.CheckState.Checked
        Me.btn_selvabex_sx.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_selvabex_sx.Image = My.Resources.Resources.selvabex_sx
        Me.btn_selvabex_sx.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_selvabex_sx.Name = "btn_selvabex_sx"
        Me.btn_selvabex_sx.Size = New System.Drawing.Size(23, 22)
        Me.btn_selvabex_sx.ToolTipText = "Allineamento a sinistra"
        '
        'btn_selvabex_center
        '
        Me.btn_selvabex_center.CheckOnClick = True
        Me.btn_selvabex_center.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_selvabex_center.Image = My.Resources.Resources.selvabex_center
        Me.btn_selvabex_center.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_selvabex_center.Name = "btn_selvabex_center"
        Me.btn_selvabex_center.Size = New System.Drawing.Size(23, 22)
        Me.btn_selvabex_center.Text = "T"
        Me.btn_selvabex_center.ToolTipText = "Allineamento centrale"
        '
        'btn_selvabex_dx
        '
        Me.btn_selvabex_dx.CheckOnClick = True
        Me.btn_selvabex_dx.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_selvabex_dx.Image = My.Resources.Resources.selvabex_dx
        Me.btn_selvabex_dx.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_selvabex_dx.Name = "btn_selvabex_dx"
        Me.btn_selvabex_dx.Size = New System.Drawing.Size(23, 22)
        Me.btn_selvabex_dx.ToolTipText = "Allineamento a destra"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 25)
        '
        'btn_sfondo
        '
        Me.btn_sfondo.CheckOnClick = True
        Me.btn_sfondo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_sfondo.Image = CType(resources.GetObject("btn_sfondo.Image"), System.Drawing.Image)
        Me.btn_sfondo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_sfondo.Name = "btn_sfondo"
        Me.btn_sfondo.Size = New System.Drawing.Size(23, 22)
        Me.btn_sfondo.ToolTipText = "Sfondo trasparente/opaco"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(6, 25)
        '
        'btn_ins_simb
        '
        Me.btn_ins_simb.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_ins_simb.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_diametro, Me.mnu_graffa1, Me.mnu_graffa2, Me.mnu_tilde, Me.mnu_frecc1, Me.mnu_frecc2, Me.mnu_tratt, Me.mnu_piu_meno, Me.mnu_1su4, Me.mnu_1su2, Me.mnu_3su4, Me.mnu_esp2, Me.mnu_esp3, Me.mnu_pto})
        Me.btn_ins_simb.Image = My.Resources.Resources.simb_
        Me.btn_ins_simb.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_ins_simb.Name = "btn_ins_simb"
        Me.btn_ins_simb.Size = New System.Drawing.Size(32, 22)
        Me.btn_ins_simb.ToolTipText = "Inserisci simbolo"
        '
        'mnu_diametro
        '
        Me.mnu_diametro.Name = "mnu_diametro"
        Me.mnu_diametro.Size = New System.Drawing.Size(85, 22)
        Me.mnu_diametro.Text = "Ø"
        '
        'mnu_graffa1
        '
        Me.mnu_graffa1.Name = "mnu_graffa1"
        Me.mnu_graffa1.Size = New System.Drawing.Size(85, 22)
        Me.mnu_graffa1.Text = "{"
        '
        'mnu_graffa2
        '
        Me.mnu_graffa2.Name = "mnu_graffa2"
        Me.mnu_graffa2.Size = New System.Drawing.Size(85, 22)
        Me.mnu_graffa2.Text = "}"
        '
        'mnu_tilde
        '
        Me.mnu_tilde.Name = "mnu_tilde"
        Me.mnu_tilde.Size = New System.Drawing.Size(85, 22)
        Me.mnu_tilde.Text = "~"
        '
        'mnu_frecc1
        '
        Me.mnu_frecc1.Name = "mnu_frecc1"
        Me.mnu_frecc1.Size = New System.Drawing.Size(85, 22)
        Me.mnu_frecc1.Text = "«"
        '
        'mnu_frecc2
        '
        Me.mnu_frecc2.Name = "mnu_frecc2"
        Me.mnu_frecc2.Size = New System.Drawing.Size(85, 22)
        Me.mnu_frecc2.Text = "»"
        '
        'mnu_tratt
        '
        Me.mnu_tratt.Name = "mnu_tratt"
        Me.mnu_tratt.Size = New System.Drawing.Size(85, 22)
        Me.mnu_tratt.Text = "¯"
        '
        'mnu_piu_meno
        '
        Me.mnu_piu_meno.Name = "mnu_piu_meno"
        Me.mnu_piu_meno.Size = New System.Drawing.Size(85, 22)
        Me.mnu_piu_meno.Text = "±"
        '
        'mnu_1su4
        '
        Me.mnu_1su4.Name = "mnu_1su4"
        Me.mnu_1su4.Size = New System.Drawing.Size(85, 22)
        Me.mnu_1su4.Text = "¼"
        '
        'mnu_1su2
        '
        Me.mnu_1su2.Name = "mnu_1su2"
        Me.mnu_1su2.Size = New System.Drawing.Size(85, 22)
        Me.mnu_1su2.Text = "½"
        '
        'mnu_3su4
        '
        Me.mnu_3su4.Name = "mnu_3su4"
        Me.mnu_3su4.Size = New System.Drawing.Size(85, 22)
        Me.mnu_3su4.Text = "¾"
        '
        'mnu_esp2
        '
        Me.mnu_esp2.Name = "mnu_esp2"
        Me.mnu_esp2.Size = New System.Drawing.Size(85, 22)
        Me.mnu_esp2.Text = "²"
        '
        'mnu_esp3
        '
        Me.mnu_esp3.Name = "mnu_esp3"
        Me.mnu_esp3.Size = New System.Drawing.Size(85, 22)
        Me.mnu_esp3.Text = "³"
        '
        'mnu_pto
        '
        Me.mnu_pto.Name = "mnu_pto"
        Me.mnu_pto.Size = New System.Drawing.Size(85, 22)
        Me.mnu_pto.Text = "·"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 25)
        '
        'btn_open_txt
        '
        Me.btn_open_txt.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_open_txt.Image = CType(resources.GetObject("btn_open_txt.Image"), System.Drawing.Image)
        Me.btn_open_txt.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_open_txt.Name = "btn_open_txt"
        Me.btn_open_txt.Size = New System.Drawing.Size(23, 22)
        Me.btn_open_txt.ToolTipText = "Importa file di testo"
        '
        'btn_annulla
        '
        Me.btn_annulla.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btn_annulla.Image = My.Resources.Resources.annulla
        Me.btn_annulla.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_annulla.Location = New System.Drawing.Point(704, 18)
        Me.btn_annulla.Name = "btn_annulla"
        Me.btn_annulla.Size = New System.Drawing.Size(80, 40)
        Me.btn_annulla.TabIndex = 4
        Me.btn_annulla.Text = "&Annulla"
        Me.btn_annulla.UseVisualStyleBackColor = True
        '
        'btn_conf
        '
        Me.btn_conf.Image = My.Resources.Resources.selezionato
        Me.btn_conf.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_conf.Location = New System.Drawing.Point(704, 64)
        Me.btn_conf.Name = "btn_conf"
        Me.btn_conf.Size = New System.Drawing.Size(80, 40)
        Me.btn_conf.TabIndex = 5
        Me.btn_conf.Text = "&Ok"
        Me.btn_conf.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(786, 15)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "Inserimento testo multilinea"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'frm_txt
        '
        Me.AcceptButton = Me.btn_conf
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btn_annulla
        Me.ClientSize = New System.Drawing.Size(786, 108)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btn_conf)
        Me.Controls.Add(Me.btn_annulla)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.txt_ins)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frm_txt"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Aggiungi testo"
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txt_ins As System.Windows.Forms.TextBox
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents ListFont As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripLabel1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents txt_dim As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents ToolStripLabel2 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents txt_angle As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btn_bold As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_italic As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_underline As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripLabel3 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btn_selvabex_sx As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_selvabex_center As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_selvabex_dx As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btn_annulla As System.Windows.Forms.Button
    Friend WithEvents btn_conf As System.Windows.Forms.Button
    Friend WithEvents btn_ins_simb As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents mnu_diametro As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btn_open_txt As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnu_graffa1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_graffa2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_tilde As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_frecc1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_frecc2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_tratt As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_piu_meno As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_1su4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_1su2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_3su4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_esp2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_esp3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnu_pto As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btn_sfondo As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Label1 As System.Windows.Forms.Label
End Class

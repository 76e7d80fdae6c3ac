<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_campit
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
    'Può essere modificata in Progettazione Windows Form o nel codice sorgente nel seguente modo.
    'Non la modificare nell'editor del codice sorgente.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_campit))
        Me.TabCampit = New System.Windows.Forms.TabControl()
        Me.TabPattern = New System.Windows.Forms.TabPage()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.ListRotaz = New System.Windows.Forms.ComboBox()
        Me.txt_scala = New System.Windows.Forms.TextBox()
        Me.btn_editor = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.PicAnte = New System.Windows.Forms.PictureBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ListPattern = New System.Windows.Forms.ListBox()
        Me.TabSolid = New System.Windows.Forms.TabPage()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.OpGradCenter = New System.Windows.Forms.RadioButton()
        Me.OpGradLin = New System.Windows.Forms.RadioButton()
        Me.BtnColorGrad = New System.Windows.Forms.Button()
        Me.TxtRotazGrad = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.ListTrasp = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.PicAnteGrad = New System.Windows.Forms.PictureBox()
        Me.op_campit_grad = New System.Windows.Forms.RadioButton()
        Me.op_campit_piena = New System.Windows.Forms.RadioButton()
        Me.btn_close = New System.Windows.Forms.Button()
        Me.btn_sel_pti = New System.Windows.Forms.Button()
        Me.btn_sel_ent = New System.Windows.Forms.Button()
        Me.TabCampit.SuspendLayout
        Me.TabPattern.SuspendLayout
        CType(Me.PicAnte,System.ComponentModel.ISupportInitialize).BeginInit
        Me.TabSolid.SuspendLayout
        Me.GroupBox1.SuspendLayout
        CType(Me.PicAnteGrad,System.ComponentModel.ISupportInitialize).BeginInit
        Me.SuspendLayout
        '
        'TabCampit
        '
        Me.TabCampit.Controls.Add(Me.TabPattern)
        Me.TabCampit.Controls.Add(Me.TabSolid)
        Me.TabCampit.Location = New System.Drawing.Point(6, 6)
        Me.TabCampit.Name = "TabCampit"
        Me.TabCampit.SelectedIndex = 0
        Me.TabCampit.Size = New System.Drawing.Size(520, 317)
        Me.TabCampit.TabIndex = 0
        '
        'TabPattern
        '
        Me.TabPattern.Controls.Add(Me.Label9)
        Me.TabPattern.Controls.Add(Me.Label8)
        Me.TabPattern.Controls.Add(Me.ListRotaz)
        Me.TabPattern.Controls.Add(Me.txt_scala)
        Me.TabPattern.Controls.Add(Me.btn_editor)
        Me.TabPattern.Controls.Add(Me.Label2)
        Me.TabPattern.Controls.Add(Me.PicAnte)
        Me.TabPattern.Controls.Add(Me.Label1)
        Me.TabPattern.Controls.Add(Me.ListPattern)
        Me.TabPattern.Location = New System.Drawing.Point(4, 22)
        Me.TabPattern.Name = "TabPattern"
        Me.TabPattern.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPattern.Size = New System.Drawing.Size(512, 291)
        Me.TabPattern.TabIndex = 0
        Me.TabPattern.Tag = "1"
        Me.TabPattern.Text = "Tratteggio"
        Me.TabPattern.UseVisualStyleBackColor = true
        '
        'Label9
        '
        Me.Label9.AutoSize = true
        Me.Label9.Location = New System.Drawing.Point(138, 245)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(64, 13)
        Me.Label9.TabIndex = 22
        Me.Label9.Text = "Rotazione ="
        '
        'Label8
        '
        Me.Label8.AutoSize = true
        Me.Label8.Location = New System.Drawing.Point(6, 245)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(43, 13)
        Me.Label8.TabIndex = 21
        Me.Label8.Text = "Scala ="
        '
        'ListRotaz
        '
        Me.ListRotaz.FormattingEnabled = true
        Me.ListRotaz.Location = New System.Drawing.Point(208, 241)
        Me.ListRotaz.Name = "ListRotaz"
        Me.ListRotaz.Size = New System.Drawing.Size(92, 21)
        Me.ListRotaz.TabIndex = 11
        '
        'txt_scala
        '
        Me.txt_scala.Location = New System.Drawing.Point(55, 242)
        Me.txt_scala.MaxLength = 5
        Me.txt_scala.Name = "txt_scala"
        Me.txt_scala.Size = New System.Drawing.Size(64, 20)
        Me.txt_scala.TabIndex = 10
        Me.txt_scala.Text = "1"
        '
        'btn_editor
        '
        Me.btn_editor.Image = CType(resources.GetObject("btn_editor.Image"),System.Drawing.Image)
        Me.btn_editor.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_editor.Location = New System.Drawing.Point(405, 241)
        Me.btn_editor.Name = "btn_editor"
        Me.btn_editor.Size = New System.Drawing.Size(100, 39)
        Me.btn_editor.TabIndex = 9
        Me.btn_editor.Text = "Editor"&Global.Microsoft.VisualBasic.ChrW(13)&Global.Microsoft.VisualBasic.ChrW(10)&"Campiture"
        Me.btn_editor.UseVisualStyleBackColor = true
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.Label2.Location = New System.Drawing.Point(306, 14)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(200, 15)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = "Anteprima"
        '
        'PicAnte
        '
        Me.PicAnte.BackColor = System.Drawing.Color.Black
        Me.PicAnte.Location = New System.Drawing.Point(306, 32)
        Me.PicAnte.Name = "PicAnte"
        Me.PicAnte.Size = New System.Drawing.Size(200, 200)
        Me.PicAnte.TabIndex = 7
        Me.PicAnte.TabStop = false
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.Label1.Location = New System.Drawing.Point(6, 14)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(294, 15)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "Stile di tratteggio"
        '
        'ListPattern
        '
        Me.ListPattern.FormattingEnabled = true
        Me.ListPattern.Location = New System.Drawing.Point(6, 32)
        Me.ListPattern.Name = "ListPattern"
        Me.ListPattern.Size = New System.Drawing.Size(294, 199)
        Me.ListPattern.TabIndex = 0
        '
        'TabSolid
        '
        Me.TabSolid.Controls.Add(Me.GroupBox1)
        Me.TabSolid.Controls.Add(Me.Label4)
        Me.TabSolid.Controls.Add(Me.ListTrasp)
        Me.TabSolid.Controls.Add(Me.Label3)
        Me.TabSolid.Controls.Add(Me.PicAnteGrad)
        Me.TabSolid.Controls.Add(Me.op_campit_grad)
        Me.TabSolid.Controls.Add(Me.op_campit_piena)
        Me.TabSolid.Location = New System.Drawing.Point(4, 22)
        Me.TabSolid.Name = "TabSolid"
        Me.TabSolid.Padding = New System.Windows.Forms.Padding(3)
        Me.TabSolid.Size = New System.Drawing.Size(512, 291)
        Me.TabSolid.TabIndex = 1
        Me.TabSolid.Tag = "2"
        Me.TabSolid.Text = "Solido/Gradiente"
        Me.TabSolid.UseVisualStyleBackColor = true
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.OpGradCenter)
        Me.GroupBox1.Controls.Add(Me.OpGradLin)
        Me.GroupBox1.Controls.Add(Me.BtnColorGrad)
        Me.GroupBox1.Controls.Add(Me.TxtRotazGrad)
        Me.GroupBox1.Location = New System.Drawing.Point(18, 60)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(270, 172)
        Me.GroupBox1.TabIndex = 15
        Me.GroupBox1.TabStop = false
        Me.GroupBox1.Text = "Opzioni gradiente :"
        '
        'Label7
        '
        Me.Label7.AutoSize = true
        Me.Label7.Location = New System.Drawing.Point(27, 115)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(142, 13)
        Me.Label7.TabIndex = 21
        Me.Label7.Text = "Colore sfumatura gradiente ="
        '
        'Label6
        '
        Me.Label6.AutoSize = true
        Me.Label6.Location = New System.Drawing.Point(213, 48)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(28, 13)
        Me.Label6.TabIndex = 20
        Me.Label6.Text = "gon."
        '
        'Label5
        '
        Me.Label5.AutoSize = true
        Me.Label5.Location = New System.Drawing.Point(27, 48)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(111, 13)
        Me.Label5.TabIndex = 19
        Me.Label5.Text = "Rotazione gradiente ="
        '
        'OpGradCenter
        '
        Me.OpGradCenter.AutoSize = true
        Me.OpGradCenter.Enabled = false
        Me.OpGradCenter.Location = New System.Drawing.Point(11, 73)
        Me.OpGradCenter.Name = "OpGradCenter"
        Me.OpGradCenter.Size = New System.Drawing.Size(121, 17)
        Me.OpGradCenter.TabIndex = 18
        Me.OpGradCenter.Text = "Gradiente dal centro"
        Me.OpGradCenter.UseVisualStyleBackColor = true
        '
        'OpGradLin
        '
        Me.OpGradLin.AutoSize = true
        Me.OpGradLin.Checked = true
        Me.OpGradLin.Enabled = false
        Me.OpGradLin.Location = New System.Drawing.Point(11, 22)
        Me.OpGradLin.Name = "OpGradLin"
        Me.OpGradLin.Size = New System.Drawing.Size(105, 17)
        Me.OpGradLin.TabIndex = 17
        Me.OpGradLin.TabStop = true
        Me.OpGradLin.Text = "Gradiente lineare"
        Me.OpGradLin.UseVisualStyleBackColor = true
        '
        'BtnColorGrad
        '
        Me.BtnColorGrad.BackColor = System.Drawing.Color.Cyan
        Me.BtnColorGrad.Enabled = false
        Me.BtnColorGrad.Location = New System.Drawing.Point(175, 105)
        Me.BtnColorGrad.Name = "BtnColorGrad"
        Me.BtnColorGrad.Size = New System.Drawing.Size(66, 33)
        Me.BtnColorGrad.TabIndex = 16
        Me.BtnColorGrad.Text = "4"
        Me.BtnColorGrad.UseVisualStyleBackColor = false
        '
        'TxtRotazGrad
        '
        Me.TxtRotazGrad.Enabled = false
        Me.TxtRotazGrad.Location = New System.Drawing.Point(144, 45)
        Me.TxtRotazGrad.MaxLength = 5
        Me.TxtRotazGrad.Name = "TxtRotazGrad"
        Me.TxtRotazGrad.Size = New System.Drawing.Size(63, 20)
        Me.TxtRotazGrad.TabIndex = 15
        Me.TxtRotazGrad.Text = "0"
        '
        'Label4
        '
        Me.Label4.AutoSize = true
        Me.Label4.Location = New System.Drawing.Point(303, 255)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(134, 13)
        Me.Label4.TabIndex = 12
        Me.Label4.Text = "Trasparenza riempimento ="
        '
        'ListTrasp
        '
        Me.ListTrasp.FormattingEnabled = true
        Me.ListTrasp.Location = New System.Drawing.Point(440, 252)
        Me.ListTrasp.Name = "ListTrasp"
        Me.ListTrasp.Size = New System.Drawing.Size(66, 21)
        Me.ListTrasp.TabIndex = 11
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.Label3.Location = New System.Drawing.Point(306, 14)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(200, 15)
        Me.Label3.TabIndex = 10
        Me.Label3.Text = "Anteprima"
        '
        'PicAnteGrad
        '
        Me.PicAnteGrad.BackColor = System.Drawing.Color.Black
        Me.PicAnteGrad.Location = New System.Drawing.Point(306, 32)
        Me.PicAnteGrad.Name = "PicAnteGrad"
        Me.PicAnteGrad.Size = New System.Drawing.Size(200, 200)
        Me.PicAnteGrad.TabIndex = 9
        Me.PicAnteGrad.TabStop = false
        '
        'op_campit_grad
        '
        Me.op_campit_grad.AutoSize = true
        Me.op_campit_grad.Location = New System.Drawing.Point(6, 37)
        Me.op_campit_grad.Name = "op_campit_grad"
        Me.op_campit_grad.Size = New System.Drawing.Size(140, 17)
        Me.op_campit_grad.TabIndex = 1
        Me.op_campit_grad.TabStop = true
        Me.op_campit_grad.Text = "Campitura con gradiente"
        Me.op_campit_grad.UseVisualStyleBackColor = true
        '
        'op_campit_piena
        '
        Me.op_campit_piena.AutoSize = true
        Me.op_campit_piena.Checked = true
        Me.op_campit_piena.Location = New System.Drawing.Point(6, 14)
        Me.op_campit_piena.Name = "op_campit_piena"
        Me.op_campit_piena.Size = New System.Drawing.Size(137, 17)
        Me.op_campit_piena.TabIndex = 0
        Me.op_campit_piena.TabStop = true
        Me.op_campit_piena.Text = "Campitura piena (solida)"
        Me.op_campit_piena.UseVisualStyleBackColor = true
        '
        'btn_close
        '
        Me.btn_close.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btn_close.Image = CType(resources.GetObject("btn_close.Image"),System.Drawing.Image)
        Me.btn_close.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_close.Location = New System.Drawing.Point(416, 329)
        Me.btn_close.Name = "btn_close"
        Me.btn_close.Size = New System.Drawing.Size(110, 40)
        Me.btn_close.TabIndex = 1
        Me.btn_close.Text = "&Annulla"
        Me.btn_close.UseVisualStyleBackColor = true
        '
        'btn_sel_pti
        '
        Me.btn_sel_pti.Location = New System.Drawing.Point(182, 329)
        Me.btn_sel_pti.Name = "btn_sel_pti"
        Me.btn_sel_pti.Size = New System.Drawing.Size(110, 40)
        Me.btn_sel_pti.TabIndex = 2
        Me.btn_sel_pti.Text = "Seleziona &Punti"
        Me.btn_sel_pti.UseVisualStyleBackColor = true
        '
        'btn_sel_ent
        '
        Me.btn_sel_ent.Location = New System.Drawing.Point(299, 329)
        Me.btn_sel_ent.Name = "btn_sel_ent"
        Me.btn_sel_ent.Size = New System.Drawing.Size(110, 40)
        Me.btn_sel_ent.TabIndex = 3
        Me.btn_sel_ent.Text = "&Seleziona poligono"
        Me.btn_sel_ent.UseVisualStyleBackColor = true
        '
        'frm_campit
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6!, 13!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.btn_close
        Me.ClientSize = New System.Drawing.Size(542, 389)
        Me.ControlBox = false
        Me.Controls.Add(Me.btn_sel_ent)
        Me.Controls.Add(Me.btn_sel_pti)
        Me.Controls.Add(Me.btn_close)
        Me.Controls.Add(Me.TabCampit)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = false
        Me.MinimizeBox = false
        Me.Name = "frm_campit"
        Me.ShowInTaskbar = false
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Inserimento campiture"
        Me.TabCampit.ResumeLayout(false)
        Me.TabPattern.ResumeLayout(false)
        Me.TabPattern.PerformLayout
        CType(Me.PicAnte,System.ComponentModel.ISupportInitialize).EndInit
        Me.TabSolid.ResumeLayout(false)
        Me.TabSolid.PerformLayout
        Me.GroupBox1.ResumeLayout(false)
        Me.GroupBox1.PerformLayout
        CType(Me.PicAnteGrad,System.ComponentModel.ISupportInitialize).EndInit
        Me.ResumeLayout(false)

End Sub
    Friend WithEvents TabCampit As System.Windows.Forms.TabControl
    Friend WithEvents TabPattern As System.Windows.Forms.TabPage
    Friend WithEvents TabSolid As System.Windows.Forms.TabPage
    Friend WithEvents ListPattern As System.Windows.Forms.ListBox
    Friend WithEvents btn_close As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents PicAnte As System.Windows.Forms.PictureBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btn_editor As System.Windows.Forms.Button
    Friend WithEvents ListRotaz As System.Windows.Forms.ComboBox
    Friend WithEvents txt_scala As System.Windows.Forms.TextBox
    Friend WithEvents btn_sel_pti As System.Windows.Forms.Button
    Friend WithEvents btn_sel_ent As System.Windows.Forms.Button
    Friend WithEvents op_campit_grad As System.Windows.Forms.RadioButton
    Friend WithEvents op_campit_piena As System.Windows.Forms.RadioButton
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents PicAnteGrad As System.Windows.Forms.PictureBox
    Friend WithEvents ListTrasp As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents OpGradCenter As System.Windows.Forms.RadioButton
    Friend WithEvents OpGradLin As System.Windows.Forms.RadioButton
    Friend WithEvents BtnColorGrad As System.Windows.Forms.Button
    Friend WithEvents TxtRotazGrad As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
End Class

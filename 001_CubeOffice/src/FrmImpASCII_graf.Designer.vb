<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmImpASCII_graf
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
        Me.lbl_file = New System.Windows.Forms.Label
        Me.txt_file = New System.Windows.Forms.TextBox
        Me.btn_sfoglia = New System.Windows.Forms.Button
        Me.Pannello1 = New System.Windows.Forms.GroupBox
        Me.CheckBoxIntestazione = New System.Windows.Forms.CheckBox
        Me.OpInvertiASCII = New System.Windows.Forms.CheckBox
        Me.TxtSepASCII = New System.Windows.Forms.TextBox
        Me.lbl_sep = New System.Windows.Forms.Label
        Me.OpTabASCII = New System.Windows.Forms.CheckBox
        Me.Pannello2 = New System.Windows.Forms.GroupBox
        Me.opPuntiCAD = New System.Windows.Forms.RadioButton
        Me.opPuntiTopo = New System.Windows.Forms.RadioButton
        Me.btn_annulla = New System.Windows.Forms.Button
        Me.btn_sel = New System.Windows.Forms.Button
        Me.Pannello1.SuspendLayout()
        Me.Pannello2.SuspendLayout()
        Me.SuspendLayout()
        '
        'lbl_file
        '
        Me.lbl_file.AutoSize = True
        Me.lbl_file.Location = New System.Drawing.Point(12, 15)
        Me.lbl_file.Name = "lbl_file"
        Me.lbl_file.Size = New System.Drawing.Size(254, 13)
        Me.lbl_file.TabIndex = 0
        Me.lbl_file.Text = "File (nome, X, Y, Z, descrizione, codice per riga)"
        '
        'txt_file
        '
        Me.txt_file.Location = New System.Drawing.Point(12, 32)
        Me.txt_file.Name = "txt_file"
        Me.txt_file.Size = New System.Drawing.Size(381, 20)
        Me.txt_file.TabIndex = 1
        '
        'btn_sfoglia
        '
        Me.btn_sfoglia.Location = New System.Drawing.Point(399, 30)
        Me.btn_sfoglia.Name = "btn_sfoglia"
        Me.btn_sfoglia.Size = New System.Drawing.Size(30, 23)
        Me.btn_sfoglia.TabIndex = 2
        Me.btn_sfoglia.Text = "..."
        Me.btn_sfoglia.UseVisualStyleBackColor = True
        '
        'Pannello1
        '
        Me.Pannello1.Controls.Add(Me.CheckBoxIntestazione)
        Me.Pannello1.Controls.Add(Me.OpInvertiASCII)
        Me.Pannello1.Controls.Add(Me.TxtSepASCII)
        Me.Pannello1.Controls.Add(Me.lbl_sep)
        Me.Pannello1.Controls.Add(Me.OpTabASCII)
        Me.Pannello1.Location = New System.Drawing.Point(12, 62)
        Me.Pannello1.Name = "Pannello1"
        Me.Pannello1.Size = New System.Drawing.Size(417, 95)
        Me.Pannello1.TabIndex = 3
        Me.Pannello1.TabStop = False
        Me.Pannello1.Text = "Formato del file"
        '
        'OpTabASCII
        '
        Me.OpTabASCII.AutoSize = True
        Me.OpTabASCII.Location = New System.Drawing.Point(16, 22)
        Me.OpTabASCII.Name = "OpTabASCII"
        Me.OpTabASCII.Size = New System.Drawing.Size(92, 17)
        Me.OpTabASCII.TabIndex = 0
        Me.OpTabASCII.Text = "Tabulazione"
        Me.OpTabASCII.UseVisualStyleBackColor = True
        '
        'lbl_sep
        '
        Me.lbl_sep.AutoSize = True
        Me.lbl_sep.Location = New System.Drawing.Point(160, 23)
        Me.lbl_sep.Name = "lbl_sep"
        Me.lbl_sep.Size = New System.Drawing.Size(59, 13)
        Me.lbl_sep.TabIndex = 1
        Me.lbl_sep.Text = "Separatore"
        '
        'TxtSepASCII
        '
        Me.TxtSepASCII.Location = New System.Drawing.Point(225, 20)
        Me.TxtSepASCII.Name = "TxtSepASCII"
        Me.TxtSepASCII.Size = New System.Drawing.Size(30, 20)
        Me.TxtSepASCII.TabIndex = 2
        Me.TxtSepASCII.Text = ";"
        '
        'OpInvertiASCII
        '
        Me.OpInvertiASCII.AutoSize = True
        Me.OpInvertiASCII.Location = New System.Drawing.Point(16, 45)
        Me.OpInvertiASCII.Name = "OpInvertiASCII"
        Me.OpInvertiASCII.Size = New System.Drawing.Size(160, 17)
        Me.OpInvertiASCII.TabIndex = 3
        Me.OpInvertiASCII.Text = "Y prima di X"
        Me.OpInvertiASCII.UseVisualStyleBackColor = True
        '
        'CheckBoxIntestazione
        '
        Me.CheckBoxIntestazione.AutoSize = True
        Me.CheckBoxIntestazione.Location = New System.Drawing.Point(16, 68)
        Me.CheckBoxIntestazione.Name = "CheckBoxIntestazione"
        Me.CheckBoxIntestazione.Size = New System.Drawing.Size(200, 17)
        Me.CheckBoxIntestazione.TabIndex = 4
        Me.CheckBoxIntestazione.Text = "La prima riga è l'intestazione"
        Me.CheckBoxIntestazione.UseVisualStyleBackColor = True
        '
        'Pannello2
        '
        Me.Pannello2.Controls.Add(Me.opPuntiCAD)
        Me.Pannello2.Controls.Add(Me.opPuntiTopo)
        Me.Pannello2.Location = New System.Drawing.Point(12, 163)
        Me.Pannello2.Name = "Pannello2"
        Me.Pannello2.Size = New System.Drawing.Size(417, 70)
        Me.Pannello2.TabIndex = 4
        Me.Pannello2.TabStop = False
        Me.Pannello2.Text = "Importa come"
        '
        'opPuntiTopo
        '
        Me.opPuntiTopo.AutoSize = True
        Me.opPuntiTopo.Checked = True
        Me.opPuntiTopo.Location = New System.Drawing.Point(16, 20)
        Me.opPuntiTopo.Name = "opPuntiTopo"
        Me.opPuntiTopo.Size = New System.Drawing.Size(125, 17)
        Me.opPuntiTopo.TabIndex = 0
        Me.opPuntiTopo.TabStop = True
        Me.opPuntiTopo.Text = "Punti topografici"
        Me.opPuntiTopo.UseVisualStyleBackColor = True
        '
        'opPuntiCAD
        '
        Me.opPuntiCAD.AutoSize = True
        Me.opPuntiCAD.Location = New System.Drawing.Point(16, 43)
        Me.opPuntiCAD.Name = "opPuntiCAD"
        Me.opPuntiCAD.Size = New System.Drawing.Size(180, 17)
        Me.opPuntiCAD.TabIndex = 1
        Me.opPuntiCAD.Text = "Punti di disegno (solo coordinate)"
        Me.opPuntiCAD.UseVisualStyleBackColor = True
        '
        'btn_annulla
        '
        Me.btn_annulla.Location = New System.Drawing.Point(309, 245)
        Me.btn_annulla.Name = "btn_annulla"
        Me.btn_annulla.Size = New System.Drawing.Size(120, 40)
        Me.btn_annulla.TabIndex = 6
        Me.btn_annulla.Text = "&Annulla"
        Me.btn_annulla.UseVisualStyleBackColor = True
        '
        'btn_sel
        '
        Me.btn_sel.Location = New System.Drawing.Point(183, 245)
        Me.btn_sel.Name = "btn_sel"
        Me.btn_sel.Size = New System.Drawing.Size(120, 40)
        Me.btn_sel.TabIndex = 5
        Me.btn_sel.Text = "&Conferma"
        Me.btn_sel.UseVisualStyleBackColor = True
        '
        'FrmImpASCII_graf
        '
        Me.AcceptButton = Me.btn_sel
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btn_annulla
        Me.ClientSize = New System.Drawing.Size(441, 297)
        Me.Controls.Add(Me.lbl_file)
        Me.Controls.Add(Me.txt_file)
        Me.Controls.Add(Me.btn_sfoglia)
        Me.Controls.Add(Me.Pannello1)
        Me.Controls.Add(Me.Pannello2)
        Me.Controls.Add(Me.btn_annulla)
        Me.Controls.Add(Me.btn_sel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmImpASCII_graf"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Importa coordinate da file ASCII"
        Me.Pannello1.ResumeLayout(False)
        Me.Pannello1.PerformLayout()
        Me.Pannello2.ResumeLayout(False)
        Me.Pannello2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lbl_file As System.Windows.Forms.Label
    Friend WithEvents txt_file As System.Windows.Forms.TextBox
    Friend WithEvents btn_sfoglia As System.Windows.Forms.Button
    Friend WithEvents Pannello1 As System.Windows.Forms.GroupBox
    Friend WithEvents OpTabASCII As System.Windows.Forms.CheckBox
    Friend WithEvents lbl_sep As System.Windows.Forms.Label
    Friend WithEvents TxtSepASCII As System.Windows.Forms.TextBox
    Friend WithEvents OpInvertiASCII As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxIntestazione As System.Windows.Forms.CheckBox
    Friend WithEvents Pannello2 As System.Windows.Forms.GroupBox
    Friend WithEvents opPuntiTopo As System.Windows.Forms.RadioButton
    Friend WithEvents opPuntiCAD As System.Windows.Forms.RadioButton
    Friend WithEvents btn_annulla As System.Windows.Forms.Button
    Friend WithEvents btn_sel As System.Windows.Forms.Button
End Class

Namespace Global.ArchPunti

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmImportUtility
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.txt_file = New System.Windows.Forms.TextBox()
        Me.btnSelFile = New System.Windows.Forms.Button()
        Me.txt_cartella = New System.Windows.Forms.TextBox()
        Me.btnSelCartella = New System.Windows.Forms.Button()
        Me.btnAvanti = New System.Windows.Forms.Button()
        Me.btnAnnulla = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'txt_file
        '
        Me.txt_file.Location = New System.Drawing.Point(12, 14)
        Me.txt_file.Name = "txt_file"
        Me.txt_file.Size = New System.Drawing.Size(380, 20)
        Me.txt_file.TabIndex = 0
        '
        'btnSelFile
        '
        Me.btnSelFile.Location = New System.Drawing.Point(398, 12)
        Me.btnSelFile.Name = "btnSelFile"
        Me.btnSelFile.Size = New System.Drawing.Size(40, 24)
        Me.btnSelFile.TabIndex = 1
        Me.btnSelFile.Text = "..."
        '
        'txt_cartella
        '
        Me.txt_cartella.Location = New System.Drawing.Point(12, 48)
        Me.txt_cartella.Name = "txt_cartella"
        Me.txt_cartella.Size = New System.Drawing.Size(380, 20)
        Me.txt_cartella.TabIndex = 2
        '
        'btnSelCartella
        '
        Me.btnSelCartella.Location = New System.Drawing.Point(398, 46)
        Me.btnSelCartella.Name = "btnSelCartella"
        Me.btnSelCartella.Size = New System.Drawing.Size(40, 24)
        Me.btnSelCartella.TabIndex = 3
        Me.btnSelCartella.Text = "..."
        '
        'btnAvanti
        '
        Me.btnAvanti.Location = New System.Drawing.Point(192, 86)
        Me.btnAvanti.Name = "btnAvanti"
        Me.btnAvanti.Size = New System.Drawing.Size(120, 30)
        Me.btnAvanti.TabIndex = 4
        Me.btnAvanti.Text = "Importa"
        '
        'btnAnnulla
        '
        Me.btnAnnulla.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnAnnulla.Location = New System.Drawing.Point(318, 86)
        Me.btnAnnulla.Name = "btnAnnulla"
        Me.btnAnnulla.Size = New System.Drawing.Size(120, 30)
        Me.btnAnnulla.TabIndex = 5
        Me.btnAnnulla.Text = "Chiudi"
        '
        'frmImportUtility
        '
        Me.CancelButton = Me.btnAnnulla
        Me.ClientSize = New System.Drawing.Size(452, 128)
        Me.Controls.Add(Me.txt_file)
        Me.Controls.Add(Me.btnSelFile)
        Me.Controls.Add(Me.txt_cartella)
        Me.Controls.Add(Me.btnSelCartella)
        Me.Controls.Add(Me.btnAvanti)
        Me.Controls.Add(Me.btnAnnulla)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmImportUtility"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txt_file As System.Windows.Forms.TextBox
    Friend WithEvents btnSelFile As System.Windows.Forms.Button
    Friend WithEvents txt_cartella As System.Windows.Forms.TextBox
    Friend WithEvents btnSelCartella As System.Windows.Forms.Button
    Friend WithEvents btnAvanti As System.Windows.Forms.Button
    Friend WithEvents btnAnnulla As System.Windows.Forms.Button
End Class

End Namespace

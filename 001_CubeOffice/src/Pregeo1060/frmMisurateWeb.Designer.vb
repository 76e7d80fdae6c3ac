Namespace Global.Pregeo1060
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMisurateWeb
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

    'NOTE: The following procedure is required by the Windows Form Designer
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lbl_archivio = New System.Windows.Forms.Label()
        Me.lst_misurate = New System.Windows.Forms.ListBox()
        Me.btn_chiudi = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lbl_archivio
        '
        Me.lbl_archivio.Location = New System.Drawing.Point(12, 12)
        Me.lbl_archivio.Name = "lbl_archivio"
        Me.lbl_archivio.Size = New System.Drawing.Size(396, 20)
        Me.lbl_archivio.Text = ""
        '
        'lst_misurate
        '
        Me.lst_misurate.Location = New System.Drawing.Point(12, 36)
        Me.lst_misurate.Name = "lst_misurate"
        Me.lst_misurate.Size = New System.Drawing.Size(396, 180)
        '
        'btn_chiudi
        '
        Me.btn_chiudi.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btn_chiudi.Location = New System.Drawing.Point(333, 226)
        Me.btn_chiudi.Name = "btn_chiudi"
        Me.btn_chiudi.Size = New System.Drawing.Size(75, 23)
        Me.btn_chiudi.Text = "Chiudi"
        '
        'frmMisurateWeb
        '
        Me.CancelButton = Me.btn_chiudi
        Me.ClientSize = New System.Drawing.Size(420, 260)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.lbl_archivio, Me.lst_misurate, Me.btn_chiudi})
        Me.Name = "frmMisurateWeb"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Archivi misurate"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents lbl_archivio As System.Windows.Forms.Label
    Friend WithEvents lst_misurate As System.Windows.Forms.ListBox
    Friend WithEvents btn_chiudi As System.Windows.Forms.Button
End Class
End Namespace

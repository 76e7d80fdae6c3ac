Namespace Global.Pregeo1060
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_firma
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
        Me.lbl_dispositivo = New System.Windows.Forms.Label()
        Me.btn_chiudi = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lbl_dispositivo
        '
        Me.lbl_dispositivo.Location = New System.Drawing.Point(12, 12)
        Me.lbl_dispositivo.Name = "lbl_dispositivo"
        Me.lbl_dispositivo.Size = New System.Drawing.Size(396, 20)
        Me.lbl_dispositivo.Text = "Nessun dispositivo di firma digitale collegato."
        '
        'btn_chiudi
        '
        Me.btn_chiudi.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btn_chiudi.Location = New System.Drawing.Point(333, 38)
        Me.btn_chiudi.Name = "btn_chiudi"
        Me.btn_chiudi.Size = New System.Drawing.Size(75, 23)
        Me.btn_chiudi.Text = "Chiudi"
        '
        'frm_firma
        '
        Me.CancelButton = Me.btn_chiudi
        Me.ClientSize = New System.Drawing.Size(420, 70)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.lbl_dispositivo, Me.btn_chiudi})
        Me.Name = "frm_firma"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Firma digitale PDF"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents lbl_dispositivo As System.Windows.Forms.Label
    Friend WithEvents btn_chiudi As System.Windows.Forms.Button
End Class
End Namespace

Namespace Global.Pregeo1060
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_sister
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
        Me.lbl_sister = New System.Windows.Forms.Label()
        Me.lnk_sister = New System.Windows.Forms.LinkLabel()
        Me.btn_chiudi = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lbl_sister
        '
        Me.lbl_sister.Location = New System.Drawing.Point(12, 12)
        Me.lbl_sister.Name = "lbl_sister"
        Me.lbl_sister.Size = New System.Drawing.Size(396, 20)
        Me.lbl_sister.Text = "Servizi catastali Sister (si aprono nel browser):"
        '
        'lnk_sister
        '
        Me.lnk_sister.Location = New System.Drawing.Point(12, 36)
        Me.lnk_sister.Name = "lnk_sister"
        Me.lnk_sister.Size = New System.Drawing.Size(396, 20)
        Me.lnk_sister.Text = ""
        '
        'btn_chiudi
        '
        Me.btn_chiudi.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btn_chiudi.Location = New System.Drawing.Point(333, 58)
        Me.btn_chiudi.Name = "btn_chiudi"
        Me.btn_chiudi.Size = New System.Drawing.Size(75, 23)
        Me.btn_chiudi.Text = "Chiudi"
        '
        'frm_sister
        '
        Me.CancelButton = Me.btn_chiudi
        Me.ClientSize = New System.Drawing.Size(420, 90)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.lbl_sister, Me.lnk_sister, Me.btn_chiudi})
        Me.Name = "frm_sister"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Sister"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents lbl_sister As System.Windows.Forms.Label
    Friend WithEvents lnk_sister As System.Windows.Forms.LinkLabel
    Friend WithEvents btn_chiudi As System.Windows.Forms.Button
End Class
End Namespace

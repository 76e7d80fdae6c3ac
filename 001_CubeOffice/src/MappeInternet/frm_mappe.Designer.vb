Namespace Global.MappeInternet
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_mappe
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
        Me.lbl_centro = New System.Windows.Forms.Label()
        Me.lbl_coordinate = New System.Windows.Forms.Label()
        Me.lbl_stato = New System.Windows.Forms.Label()
        Me.btn_chiudi = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lbl_centro
        '
        Me.lbl_centro.Location = New System.Drawing.Point(12, 12)
        Me.lbl_centro.Name = "lbl_centro"
        Me.lbl_centro.Size = New System.Drawing.Size(396, 20)
        Me.lbl_centro.Text = "Centro della mappa:"
        '
        'lbl_coordinate
        '
        Me.lbl_coordinate.Location = New System.Drawing.Point(12, 36)
        Me.lbl_coordinate.Name = "lbl_coordinate"
        Me.lbl_coordinate.Size = New System.Drawing.Size(396, 20)
        Me.lbl_coordinate.Text = ""
        '
        'lbl_stato
        '
        Me.lbl_stato.Location = New System.Drawing.Point(12, 60)
        Me.lbl_stato.Name = "lbl_stato"
        Me.lbl_stato.Size = New System.Drawing.Size(396, 20)
        Me.lbl_stato.Text = "Immagine della mappa non disponibile."
        '
        'btn_chiudi
        '
        Me.btn_chiudi.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btn_chiudi.Location = New System.Drawing.Point(333, 80)
        Me.btn_chiudi.Name = "btn_chiudi"
        Me.btn_chiudi.Size = New System.Drawing.Size(75, 23)
        Me.btn_chiudi.Text = "Chiudi"
        '
        'frm_mappe
        '
        Me.CancelButton = Me.btn_chiudi
        Me.ClientSize = New System.Drawing.Size(420, 110)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.lbl_centro, Me.lbl_coordinate, Me.lbl_stato, Me.btn_chiudi})
        Me.Name = "frm_mappe"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Mappe Internet"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents lbl_centro As System.Windows.Forms.Label
    Friend WithEvents lbl_coordinate As System.Windows.Forms.Label
    Friend WithEvents lbl_stato As System.Windows.Forms.Label
    Friend WithEvents btn_chiudi As System.Windows.Forms.Button
End Class
End Namespace

Namespace Global.Pregeo1060
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_sceltaLavoro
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
        Me.lbl_istruz = New System.Windows.Forms.Label()
        Me.lst_lavori = New System.Windows.Forms.ListBox()
        Me.btn_ok = New System.Windows.Forms.Button()
        Me.btn_annulla = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lbl_istruz
        '
        Me.lbl_istruz.Location = New System.Drawing.Point(12, 12)
        Me.lbl_istruz.Name = "lbl_istruz"
        Me.lbl_istruz.Size = New System.Drawing.Size(396, 20)
        Me.lbl_istruz.Text = "Lavori dell'archivio:"
        '
        'lst_lavori
        '
        Me.lst_lavori.Location = New System.Drawing.Point(12, 36)
        Me.lst_lavori.Name = "lst_lavori"
        Me.lst_lavori.Size = New System.Drawing.Size(396, 180)
        '
        'btn_ok
        '
        Me.btn_ok.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btn_ok.Location = New System.Drawing.Point(248, 226)
        Me.btn_ok.Name = "btn_ok"
        Me.btn_ok.Size = New System.Drawing.Size(75, 23)
        Me.btn_ok.Text = "OK"
        '
        'btn_annulla
        '
        Me.btn_annulla.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btn_annulla.Location = New System.Drawing.Point(333, 226)
        Me.btn_annulla.Name = "btn_annulla"
        Me.btn_annulla.Size = New System.Drawing.Size(75, 23)
        Me.btn_annulla.Text = "Annulla"
        '
        'frm_sceltaLavoro
        '
        Me.AcceptButton = Me.btn_ok
        Me.CancelButton = Me.btn_annulla
        Me.ClientSize = New System.Drawing.Size(420, 260)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.lbl_istruz, Me.lst_lavori, Me.btn_ok, Me.btn_annulla})
        Me.Name = "frm_sceltaLavoro"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Archivio Pregeo"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents lbl_istruz As System.Windows.Forms.Label
    Friend WithEvents lst_lavori As System.Windows.Forms.ListBox
    Friend WithEvents btn_ok As System.Windows.Forms.Button
    Friend WithEvents btn_annulla As System.Windows.Forms.Button
End Class
End Namespace

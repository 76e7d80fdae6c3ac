Namespace Global.ArchPunti

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_Locale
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
        Me.DataGridViewPunti = New System.Windows.Forms.DataGridView()
        Me.ColonnaNome = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColonnaLat = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColonnaLon = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColonnaAlt = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColonnaEst = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColonnaNord = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColonnaQuota = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.btnAvanti = New System.Windows.Forms.Button()
        Me.btnAnnulla = New System.Windows.Forms.Button()
        CType(Me.DataGridViewPunti, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DataGridViewPunti
        '
        Me.DataGridViewPunti.AllowUserToAddRows = False
        Me.DataGridViewPunti.AllowUserToDeleteRows = False
        Me.DataGridViewPunti.AllowUserToResizeRows = False
        Me.DataGridViewPunti.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DataGridViewPunti.BackgroundColor = System.Drawing.Color.White
        Me.DataGridViewPunti.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridViewPunti.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ColonnaNome, Me.ColonnaLat, Me.ColonnaLon, Me.ColonnaAlt, Me.ColonnaEst, Me.ColonnaNord, Me.ColonnaQuota})
        Me.DataGridViewPunti.Location = New System.Drawing.Point(8, 8)
        Me.DataGridViewPunti.Name = "DataGridViewPunti"
        Me.DataGridViewPunti.RowHeadersVisible = False
        Me.DataGridViewPunti.Size = New System.Drawing.Size(720, 330)
        Me.DataGridViewPunti.TabIndex = 0
        '
        'ColonnaNome
        '
        Me.ColonnaNome.HeaderText = "Nome"
        Me.ColonnaNome.Name = "ColonnaNome"
        Me.ColonnaNome.ReadOnly = True
        Me.ColonnaNome.Width = 120
        '
        'ColonnaLat
        '
        Me.ColonnaLat.HeaderText = "Latitudine"
        Me.ColonnaLat.Name = "ColonnaLat"
        Me.ColonnaLat.ReadOnly = True
        '
        'ColonnaLon
        '
        Me.ColonnaLon.HeaderText = "Longitudine"
        Me.ColonnaLon.Name = "ColonnaLon"
        Me.ColonnaLon.ReadOnly = True
        '
        'ColonnaAlt
        '
        Me.ColonnaAlt.HeaderText = "Altitudine"
        Me.ColonnaAlt.Name = "ColonnaAlt"
        Me.ColonnaAlt.ReadOnly = True
        Me.ColonnaAlt.Width = 80
        '
        'ColonnaEst
        '
        Me.ColonnaEst.HeaderText = "Est"
        Me.ColonnaEst.Name = "ColonnaEst"
        '
        'ColonnaNord
        '
        Me.ColonnaNord.HeaderText = "Nord"
        Me.ColonnaNord.Name = "ColonnaNord"
        '
        'ColonnaQuota
        '
        Me.ColonnaQuota.HeaderText = "Quota"
        Me.ColonnaQuota.Name = "ColonnaQuota"
        Me.ColonnaQuota.Width = 80
        '
        'btnAvanti
        '
        Me.btnAvanti.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAvanti.Location = New System.Drawing.Point(482, 348)
        Me.btnAvanti.Name = "btnAvanti"
        Me.btnAvanti.Size = New System.Drawing.Size(120, 30)
        Me.btnAvanti.TabIndex = 1
        Me.btnAvanti.Text = "Ok"
        '
        'btnAnnulla
        '
        Me.btnAnnulla.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAnnulla.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnAnnulla.Location = New System.Drawing.Point(608, 348)
        Me.btnAnnulla.Name = "btnAnnulla"
        Me.btnAnnulla.Size = New System.Drawing.Size(120, 30)
        Me.btnAnnulla.TabIndex = 2
        Me.btnAnnulla.Text = "Annulla"
        '
        'frm_Locale
        '
        Me.CancelButton = Me.btnAnnulla
        Me.ClientSize = New System.Drawing.Size(736, 386)
        Me.Controls.Add(Me.DataGridViewPunti)
        Me.Controls.Add(Me.btnAvanti)
        Me.Controls.Add(Me.btnAnnulla)
        Me.MinimizeBox = False
        Me.Name = "frm_Locale"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Sistema locale"
        CType(Me.DataGridViewPunti, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents DataGridViewPunti As System.Windows.Forms.DataGridView
    Friend WithEvents ColonnaNome As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColonnaLat As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColonnaLon As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColonnaAlt As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColonnaEst As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColonnaNord As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColonnaQuota As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents btnAvanti As System.Windows.Forms.Button
    Friend WithEvents btnAnnulla As System.Windows.Forms.Button
End Class

End Namespace

Namespace Global.ArchPunti

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_arch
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
        Me.lbl_cerca = New System.Windows.Forms.Label()
        Me.txt_cerca = New System.Windows.Forms.TextBox()
        Me.DataGridViewPunti = New System.Windows.Forms.DataGridView()
        Me.ColonnaComune = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColonnaNome = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColonnaX = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColonnaY = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColonnaZ = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColonnaDescrizione = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.btnAvanti = New System.Windows.Forms.Button()
        Me.btnAnnulla = New System.Windows.Forms.Button()
        CType(Me.DataGridViewPunti, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lbl_cerca
        '
        Me.lbl_cerca.AutoSize = True
        Me.lbl_cerca.Location = New System.Drawing.Point(8, 15)
        Me.lbl_cerca.Name = "lbl_cerca"
        Me.lbl_cerca.Size = New System.Drawing.Size(40, 13)
        Me.lbl_cerca.Text = "Cerca"
        '
        'txt_cerca
        '
        Me.txt_cerca.Location = New System.Drawing.Point(80, 12)
        Me.txt_cerca.Name = "txt_cerca"
        Me.txt_cerca.Size = New System.Drawing.Size(250, 20)
        Me.txt_cerca.TabIndex = 0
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
        Me.DataGridViewPunti.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ColonnaComune, Me.ColonnaNome, Me.ColonnaX, Me.ColonnaY, Me.ColonnaZ, Me.ColonnaDescrizione})
        Me.DataGridViewPunti.Location = New System.Drawing.Point(8, 42)
        Me.DataGridViewPunti.Name = "DataGridViewPunti"
        Me.DataGridViewPunti.ReadOnly = True
        Me.DataGridViewPunti.RowHeadersVisible = False
        Me.DataGridViewPunti.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridViewPunti.Size = New System.Drawing.Size(620, 300)
        Me.DataGridViewPunti.TabIndex = 1
        '
        'ColonnaComune
        '
        Me.ColonnaComune.HeaderText = "Comune"
        Me.ColonnaComune.Name = "ColonnaComune"
        Me.ColonnaComune.Width = 60
        '
        'ColonnaNome
        '
        Me.ColonnaNome.HeaderText = "Nome"
        Me.ColonnaNome.Name = "ColonnaNome"
        Me.ColonnaNome.Width = 130
        '
        'ColonnaX
        '
        Me.ColonnaX.HeaderText = "X"
        Me.ColonnaX.Name = "ColonnaX"
        '
        'ColonnaY
        '
        Me.ColonnaY.HeaderText = "Y"
        Me.ColonnaY.Name = "ColonnaY"
        '
        'ColonnaZ
        '
        Me.ColonnaZ.HeaderText = "Z"
        Me.ColonnaZ.Name = "ColonnaZ"
        Me.ColonnaZ.Width = 70
        '
        'ColonnaDescrizione
        '
        Me.ColonnaDescrizione.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.ColonnaDescrizione.HeaderText = "Descrizione"
        Me.ColonnaDescrizione.Name = "ColonnaDescrizione"
        '
        'btnAvanti
        '
        Me.btnAvanti.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAvanti.Location = New System.Drawing.Point(382, 352)
        Me.btnAvanti.Name = "btnAvanti"
        Me.btnAvanti.Size = New System.Drawing.Size(120, 30)
        Me.btnAvanti.TabIndex = 2
        Me.btnAvanti.Text = "Importa"
        '
        'btnAnnulla
        '
        Me.btnAnnulla.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAnnulla.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnAnnulla.Location = New System.Drawing.Point(508, 352)
        Me.btnAnnulla.Name = "btnAnnulla"
        Me.btnAnnulla.Size = New System.Drawing.Size(120, 30)
        Me.btnAnnulla.TabIndex = 3
        Me.btnAnnulla.Text = "Annulla"
        '
        'frm_arch
        '
        Me.AcceptButton = Me.btnAvanti
        Me.CancelButton = Me.btnAnnulla
        Me.ClientSize = New System.Drawing.Size(636, 390)
        Me.Controls.Add(Me.lbl_cerca)
        Me.Controls.Add(Me.txt_cerca)
        Me.Controls.Add(Me.DataGridViewPunti)
        Me.Controls.Add(Me.btnAvanti)
        Me.Controls.Add(Me.btnAnnulla)
        Me.MinimizeBox = False
        Me.Name = "frm_arch"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Archivio TAF"
        CType(Me.DataGridViewPunti, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lbl_cerca As System.Windows.Forms.Label
    Friend WithEvents txt_cerca As System.Windows.Forms.TextBox
    Friend WithEvents DataGridViewPunti As System.Windows.Forms.DataGridView
    Friend WithEvents ColonnaComune As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColonnaNome As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColonnaX As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColonnaY As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColonnaZ As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColonnaDescrizione As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents btnAvanti As System.Windows.Forms.Button
    Friend WithEvents btnAnnulla As System.Windows.Forms.Button
End Class

End Namespace

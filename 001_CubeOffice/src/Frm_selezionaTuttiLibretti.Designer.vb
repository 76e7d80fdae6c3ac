<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_selezionaTuttiLibretti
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
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_selezionaTuttiLibretti))
        Me.DataGridViewLibretti = New System.Windows.Forms.DataGridView()
        Me.ColumnCheck = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.ColonnaStazione = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColonnaHstazione = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.lbl_istruz = New System.Windows.Forms.Label()
        Me.btnAnnulla = New System.Windows.Forms.Button()
        Me.btnAvanti = New System.Windows.Forms.Button()
        CType(Me.DataGridViewLibretti, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DataGridViewLibretti
        '
        Me.DataGridViewLibretti.AllowUserToResizeRows = False
        Me.DataGridViewLibretti.BackgroundColor = System.Drawing.Color.White
        Me.DataGridViewLibretti.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridViewLibretti.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ColumnCheck, Me.ColonnaStazione, Me.ColonnaHstazione})
        Me.DataGridViewLibretti.Location = New System.Drawing.Point(5, 55)
        Me.DataGridViewLibretti.Name = "DataGridViewLibretti"
        Me.DataGridViewLibretti.RowHeadersVisible = False
        Me.DataGridViewLibretti.Size = New System.Drawing.Size(485, 174)
        Me.DataGridViewLibretti.TabIndex = 213
        '
        'ColumnCheck
        '
        Me.ColumnCheck.HeaderText = ""
        Me.ColumnCheck.Name = "ColumnCheck"
        Me.ColumnCheck.Width = 20
        '
        'ColonnaStazione
        '
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.ColonnaStazione.DefaultCellStyle = DataGridViewCellStyle1
        Me.ColonnaStazione.FillWeight = 80.0!
        Me.ColonnaStazione.HeaderText = "Libretto"
        Me.ColonnaStazione.Name = "ColonnaStazione"
        Me.ColonnaStazione.Width = 300
        '
        'ColonnaHstazione
        '
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.ColonnaHstazione.DefaultCellStyle = DataGridViewCellStyle2
        Me.ColonnaHstazione.HeaderText = "Tipo"
        Me.ColonnaHstazione.Name = "ColonnaHstazione"
        Me.ColonnaHstazione.Width = 150
        '
        'lbl_istruz
        '
        Me.lbl_istruz.AutoSize = True
        Me.lbl_istruz.BackColor = System.Drawing.Color.Transparent
        Me.lbl_istruz.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_istruz.ForeColor = System.Drawing.SystemColors.GrayText
        Me.lbl_istruz.Location = New System.Drawing.Point(81, 19)
        Me.lbl_istruz.Name = "lbl_istruz"
        Me.lbl_istruz.Size = New System.Drawing.Size(83, 15)
        Me.lbl_istruz.TabIndex = 212
        Me.lbl_istruz.Text = "Lista libretti"
        '
        'btnAnnulla
        '
        Me.btnAnnulla.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnAnnulla.Image = CType(resources.GetObject("btnAnnulla.Image"), System.Drawing.Image)
        Me.btnAnnulla.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnAnnulla.Location = New System.Drawing.Point(340, 242)
        Me.btnAnnulla.Name = "btnAnnulla"
        Me.btnAnnulla.Size = New System.Drawing.Size(150, 40)
        Me.btnAnnulla.TabIndex = 211
        Me.btnAnnulla.Text = "A&nnulla"
        Me.btnAnnulla.UseVisualStyleBackColor = True
        '
        'btnAvanti
        '
        Me.btnAvanti.Image = CType(resources.GetObject("btnAvanti.Image"), System.Drawing.Image)
        Me.btnAvanti.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnAvanti.Location = New System.Drawing.Point(184, 242)
        Me.btnAvanti.Name = "btnAvanti"
        Me.btnAvanti.Size = New System.Drawing.Size(150, 40)
        Me.btnAvanti.TabIndex = 210
        Me.btnAvanti.Text = "&Procede"
        Me.btnAvanti.UseVisualStyleBackColor = True
        '
        'frm_selezionaTuttiLibretti
        '
        Me.AcceptButton = Me.btnAvanti
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnAnnulla
        Me.ClientSize = New System.Drawing.Size(495, 292)
        Me.ControlBox = False
        Me.Controls.Add(Me.DataGridViewLibretti)
        Me.Controls.Add(Me.lbl_istruz)
        Me.Controls.Add(Me.btnAnnulla)
        Me.Controls.Add(Me.btnAvanti)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frm_selezionaTuttiLibretti"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Seleziona libretto"
        CType(Me.DataGridViewLibretti, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents DataGridViewLibretti As System.Windows.Forms.DataGridView
    Friend WithEvents lbl_istruz As System.Windows.Forms.Label
    Friend WithEvents btnAnnulla As System.Windows.Forms.Button
    Friend WithEvents btnAvanti As System.Windows.Forms.Button
    Friend WithEvents ColumnCheck As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents ColonnaStazione As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColonnaHstazione As System.Windows.Forms.DataGridViewTextBoxColumn
End Class

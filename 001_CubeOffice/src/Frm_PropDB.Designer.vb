<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Frm_PropDB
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
        Me.GridSchede = New System.Windows.Forms.DataGridView
        Me.ColScheda = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.ColCampo = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.ColValore = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.LabelIdj = New System.Windows.Forms.Label
        Me.LabelIdk = New System.Windows.Forms.Label
        Me.btn_chiudi = New System.Windows.Forms.Button
        CType(Me.GridSchede, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GridSchede
        '
        Me.GridSchede.AllowUserToAddRows = False
        Me.GridSchede.AllowUserToDeleteRows = False
        Me.GridSchede.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ColScheda, Me.ColCampo, Me.ColValore})
        Me.GridSchede.Location = New System.Drawing.Point(12, 12)
        Me.GridSchede.Name = "GridSchede"
        Me.GridSchede.ReadOnly = True
        Me.GridSchede.RowHeadersVisible = False
        Me.GridSchede.Size = New System.Drawing.Size(417, 250)
        Me.GridSchede.TabIndex = 0
        '
        'ColScheda
        '
        Me.ColScheda.HeaderText = "Scheda"
        Me.ColScheda.Name = "ColScheda"
        Me.ColScheda.Width = 120
        '
        'ColCampo
        '
        Me.ColCampo.HeaderText = "Campo"
        Me.ColCampo.Name = "ColCampo"
        Me.ColCampo.Width = 120
        '
        'ColValore
        '
        Me.ColValore.HeaderText = "Valore"
        Me.ColValore.Name = "ColValore"
        Me.ColValore.Width = 170
        '
        'LabelIdj
        '
        Me.LabelIdj.AutoSize = True
        Me.LabelIdj.Location = New System.Drawing.Point(12, 280)
        Me.LabelIdj.Name = "LabelIdj"
        Me.LabelIdj.Size = New System.Drawing.Size(13, 13)
        Me.LabelIdj.TabIndex = 1
        Me.LabelIdj.Text = "0"
        '
        'LabelIdk
        '
        Me.LabelIdk.AutoSize = True
        Me.LabelIdk.Location = New System.Drawing.Point(40, 280)
        Me.LabelIdk.Name = "LabelIdk"
        Me.LabelIdk.Size = New System.Drawing.Size(13, 13)
        Me.LabelIdk.TabIndex = 2
        Me.LabelIdk.Text = "0"
        '
        'btn_chiudi
        '
        Me.btn_chiudi.Location = New System.Drawing.Point(309, 270)
        Me.btn_chiudi.Name = "btn_chiudi"
        Me.btn_chiudi.Size = New System.Drawing.Size(120, 40)
        Me.btn_chiudi.TabIndex = 3
        Me.btn_chiudi.Text = "&Chiudi"
        Me.btn_chiudi.UseVisualStyleBackColor = True
        '
        'Frm_PropDB
        '
        Me.AcceptButton = Me.btn_chiudi
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btn_chiudi
        Me.ClientSize = New System.Drawing.Size(441, 322)
        Me.Controls.Add(Me.GridSchede)
        Me.Controls.Add(Me.LabelIdj)
        Me.Controls.Add(Me.LabelIdk)
        Me.Controls.Add(Me.btn_chiudi)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Frm_PropDB"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Schede database del punto"
        CType(Me.GridSchede, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GridSchede As System.Windows.Forms.DataGridView
    Friend WithEvents ColScheda As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColCampo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColValore As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents LabelIdj As System.Windows.Forms.Label
    Friend WithEvents LabelIdk As System.Windows.Forms.Label
    Friend WithEvents btn_chiudi As System.Windows.Forms.Button
End Class

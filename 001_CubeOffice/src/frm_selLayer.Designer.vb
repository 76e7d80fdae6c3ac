<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_selLayer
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
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_selLayer))
        Me.Label1 = New System.Windows.Forms.Label
        Me.btn_sel = New System.Windows.Forms.Button
        Me.GridLayer = New System.Windows.Forms.DataGridView
        Me.lbl_layer_sel = New System.Windows.Forms.Label
        Me.btn_annulla = New System.Windows.Forms.Button
        Me.btn_nuovo = New System.Windows.Forms.Button
        CType(Me.GridLayer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(415, 15)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "Lista dei layers della grafica :"
        '
        'btn_sel
        '
        Me.btn_sel.Image = CType(resources.GetObject("btn_sel.Image"), System.Drawing.Image)
        Me.btn_sel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_sel.Location = New System.Drawing.Point(181, 390)
        Me.btn_sel.Name = "btn_sel"
        Me.btn_sel.Size = New System.Drawing.Size(120, 40)
        Me.btn_sel.TabIndex = 8
        Me.btn_sel.Text = "&Seleziona"
        Me.btn_sel.UseVisualStyleBackColor = True
        '
        'GridLayer
        '
        Me.GridLayer.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.GridLayer.Location = New System.Drawing.Point(12, 27)
        Me.GridLayer.Name = "GridLayer"
        Me.GridLayer.Size = New System.Drawing.Size(415, 359)
        Me.GridLayer.TabIndex = 9
        '
        'lbl_layer_sel
        '
        Me.lbl_layer_sel.Location = New System.Drawing.Point(12, 404)
        Me.lbl_layer_sel.Name = "lbl_layer_sel"
        Me.lbl_layer_sel.Size = New System.Drawing.Size(13, 13)
        Me.lbl_layer_sel.TabIndex = 10
        Me.lbl_layer_sel.Text = "1"
        '
        'btn_annulla
        '
        Me.btn_annulla.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btn_annulla.Image = CType(resources.GetObject("btn_annulla.Image"), System.Drawing.Image)
        Me.btn_annulla.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_annulla.Location = New System.Drawing.Point(307, 391)
        Me.btn_annulla.Name = "btn_annulla"
        Me.btn_annulla.Size = New System.Drawing.Size(120, 40)
        Me.btn_annulla.TabIndex = 11
        Me.btn_annulla.Text = "&Annulla"
        Me.btn_annulla.UseVisualStyleBackColor = True
        '
        'btn_nuovo
        '
        Me.btn_nuovo.Image = CType(resources.GetObject("btn_nuovo.Image"), System.Drawing.Image)
        Me.btn_nuovo.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_nuovo.Location = New System.Drawing.Point(55, 390)
        Me.btn_nuovo.Name = "btn_nuovo"
        Me.btn_nuovo.Size = New System.Drawing.Size(120, 40)
        Me.btn_nuovo.TabIndex = 12
        Me.btn_nuovo.Text = "Aggi&ungi Layer"
        Me.btn_nuovo.UseVisualStyleBackColor = True
        '
        'frm_selLayer
        '
        Me.AcceptButton = Me.btn_sel
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.CancelButton = Me.btn_annulla
        Me.ClientSize = New System.Drawing.Size(446, 449)
        Me.ControlBox = False
        Me.Controls.Add(Me.btn_nuovo)
        Me.Controls.Add(Me.btn_annulla)
        Me.Controls.Add(Me.lbl_layer_sel)
        Me.Controls.Add(Me.GridLayer)
        Me.Controls.Add(Me.btn_sel)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frm_selLayer"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Seleziona layer"
        CType(Me.GridLayer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btn_sel As System.Windows.Forms.Button
    Friend WithEvents GridLayer As System.Windows.Forms.DataGridView
    Friend WithEvents lbl_layer_sel As System.Windows.Forms.Label
    Friend WithEvents btn_annulla As System.Windows.Forms.Button
    Friend WithEvents btn_nuovo As System.Windows.Forms.Button
End Class

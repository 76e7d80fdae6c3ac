<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_controlloLavori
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_controlloLavori))
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.DataGridViewLibretti = New System.Windows.Forms.DataGridView
        Me.Column1 = New System.Windows.Forms.DataGridViewImageColumn
        Me.ColonnaLibretto = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.ColonnaTipo = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.ColonnaStazioni = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.ColonnaPunti = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewImageColumn1 = New System.Windows.Forms.DataGridViewImageColumn
        Me.btnAnnulla = New System.Windows.Forms.Button
        Me.btnAvanti = New System.Windows.Forms.Button
        Me.lbl_cancella = New System.Windows.Forms.Label
        CType(Me.DataGridViewLibretti, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DataGridViewLibretti
        '
        Me.DataGridViewLibretti.AllowUserToAddRows = False
        Me.DataGridViewLibretti.AllowUserToDeleteRows = False
        Me.DataGridViewLibretti.AllowUserToResizeRows = False
        Me.DataGridViewLibretti.BackgroundColor = System.Drawing.Color.White
        Me.DataGridViewLibretti.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridViewLibretti.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1, Me.ColonnaLibretto, Me.ColonnaTipo, Me.ColonnaStazioni, Me.ColonnaPunti})
        Me.DataGridViewLibretti.Location = New System.Drawing.Point(4, 4)
        Me.DataGridViewLibretti.Name = "DataGridViewLibretti"
        Me.DataGridViewLibretti.RowHeadersVisible = False
        Me.DataGridViewLibretti.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.DataGridViewLibretti.Size = New System.Drawing.Size(629, 218)
        Me.DataGridViewLibretti.TabIndex = 209
        '
        'Column1
        '
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.Transparent
        DataGridViewCellStyle1.NullValue = CType(resources.GetObject("DataGridViewCellStyle1.NullValue"), Object)
        DataGridViewCellStyle1.Padding = New System.Windows.Forms.Padding(2)
        Me.Column1.DefaultCellStyle = DataGridViewCellStyle1
        Me.Column1.HeaderText = ""
        Me.Column1.Image = CType(resources.GetObject("Column1.Image"), System.Drawing.Image)
        Me.Column1.ImageLayout = System.Windows.Forms.DataGridViewImageCellLayout.Stretch
        Me.Column1.Name = "Column1"
        Me.Column1.Width = 18
        '
        'ColonnaLibretto
        '
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.ColonnaLibretto.DefaultCellStyle = DataGridViewCellStyle2
        Me.ColonnaLibretto.HeaderText = "Libretto"
        Me.ColonnaLibretto.Name = "ColonnaLibretto"
        Me.ColonnaLibretto.Width = 300
        '
        'ColonnaTipo
        '
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.ColonnaTipo.DefaultCellStyle = DataGridViewCellStyle3
        Me.ColonnaTipo.HeaderText = "Tipo"
        Me.ColonnaTipo.Name = "ColonnaTipo"
        '
        'ColonnaStazioni
        '
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.ColonnaStazioni.DefaultCellStyle = DataGridViewCellStyle4
        Me.ColonnaStazioni.HeaderText = "Stazioni"
        Me.ColonnaStazioni.Name = "ColonnaStazioni"
        '
        'ColonnaPunti
        '
        Me.ColonnaPunti.HeaderText = "Punti"
        Me.ColonnaPunti.Name = "ColonnaPunti"
        '
        'DataGridViewImageColumn1
        '
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle5.BackColor = System.Drawing.Color.Transparent
        DataGridViewCellStyle5.NullValue = CType(resources.GetObject("DataGridViewCellStyle5.NullValue"), Object)
        DataGridViewCellStyle5.Padding = New System.Windows.Forms.Padding(2)
        Me.DataGridViewImageColumn1.DefaultCellStyle = DataGridViewCellStyle5
        Me.DataGridViewImageColumn1.HeaderText = ""
        Me.DataGridViewImageColumn1.Image = CType(resources.GetObject("DataGridViewImageColumn1.Image"), System.Drawing.Image)
        Me.DataGridViewImageColumn1.ImageLayout = System.Windows.Forms.DataGridViewImageCellLayout.Stretch
        Me.DataGridViewImageColumn1.Name = "DataGridViewImageColumn1"
        Me.DataGridViewImageColumn1.Width = 18
        '
        'btnAnnulla
        '
        Me.btnAnnulla.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnAnnulla.Image = CType(resources.GetObject("btnAnnulla.Image"), System.Drawing.Image)
        Me.btnAnnulla.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnAnnulla.Location = New System.Drawing.Point(483, 228)
        Me.btnAnnulla.Name = "btnAnnulla"
        Me.btnAnnulla.Size = New System.Drawing.Size(150, 40)
        Me.btnAnnulla.TabIndex = 216
        Me.btnAnnulla.Text = "A&nnulla"
        Me.btnAnnulla.UseVisualStyleBackColor = True
        '
        'btnAvanti
        '
        Me.btnAvanti.Image = CType(resources.GetObject("btnAvanti.Image"), System.Drawing.Image)
        Me.btnAvanti.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnAvanti.Location = New System.Drawing.Point(327, 228)
        Me.btnAvanti.Name = "btnAvanti"
        Me.btnAvanti.Size = New System.Drawing.Size(150, 40)
        Me.btnAvanti.TabIndex = 215
        Me.btnAvanti.Text = "&Procede"
        Me.btnAvanti.UseVisualStyleBackColor = True
        '
        'lbl_cancella
        '
        Me.lbl_cancella.AutoSize = True
        Me.lbl_cancella.Location = New System.Drawing.Point(8, 238)
        Me.lbl_cancella.Name = "lbl_cancella"
        Me.lbl_cancella.Size = New System.Drawing.Size(143, 13)
        Me.lbl_cancella.TabIndex = 217
        Me.lbl_cancella.Text = "Right mouse button to delete"
        '
        'frm_controlloLavori
        '
        Me.AcceptButton = Me.btnAvanti
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnAnnulla
        Me.ClientSize = New System.Drawing.Size(640, 275)
        Me.ControlBox = False
        Me.Controls.Add(Me.lbl_cancella)
        Me.Controls.Add(Me.btnAnnulla)
        Me.Controls.Add(Me.btnAvanti)
        Me.Controls.Add(Me.DataGridViewLibretti)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frm_controlloLavori"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Composizione del lavoro"
        CType(Me.DataGridViewLibretti, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents DataGridViewLibretti As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridViewImageColumn1 As System.Windows.Forms.DataGridViewImageColumn
    Friend WithEvents btnAnnulla As System.Windows.Forms.Button
    Friend WithEvents btnAvanti As System.Windows.Forms.Button
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewImageColumn
    Friend WithEvents ColonnaLibretto As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColonnaTipo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColonnaStazioni As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColonnaPunti As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents lbl_cancella As System.Windows.Forms.Label
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_SelezionaPuntiTopo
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_SelezionaPuntiTopo))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.DataGridViewLibretti = New System.Windows.Forms.DataGridView()
        Me.chk_tuttipunti = New System.Windows.Forms.CheckBox()
        Me.lbl_libretti = New System.Windows.Forms.Label()
        Me.btnAnnulla = New System.Windows.Forms.Button()
        Me.btnAvanti = New System.Windows.Forms.Button()
        Me.Column1 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.ColonnaLibretto = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColonnaTipo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColonnaStazioni = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColonnaPunti = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.DataGridViewLibretti, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DataGridViewLibretti
        '
        Me.DataGridViewLibretti.AllowUserToResizeRows = False
        Me.DataGridViewLibretti.BackgroundColor = System.Drawing.Color.White
        Me.DataGridViewLibretti.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridViewLibretti.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1, Me.ColonnaLibretto, Me.ColonnaTipo, Me.ColonnaStazioni, Me.ColonnaPunti})
        Me.DataGridViewLibretti.Location = New System.Drawing.Point(12, 72)
        Me.DataGridViewLibretti.Name = "DataGridViewLibretti"
        Me.DataGridViewLibretti.RowHeadersVisible = False
        Me.DataGridViewLibretti.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.DataGridViewLibretti.Size = New System.Drawing.Size(629, 126)
        Me.DataGridViewLibretti.TabIndex = 210
        '
        'chk_tuttipunti
        '
        Me.chk_tuttipunti.AutoSize = True
        Me.chk_tuttipunti.Location = New System.Drawing.Point(11, 17)
        Me.chk_tuttipunti.Name = "chk_tuttipunti"
        Me.chk_tuttipunti.Size = New System.Drawing.Size(123, 17)
        Me.chk_tuttipunti.TabIndex = 211
        Me.chk_tuttipunti.Text = "Seleziona tutti i punti"
        Me.chk_tuttipunti.UseVisualStyleBackColor = True
        '
        'lbl_libretti
        '
        Me.lbl_libretti.AutoSize = True
        Me.lbl_libretti.Location = New System.Drawing.Point(12, 49)
        Me.lbl_libretti.Name = "lbl_libretti"
        Me.lbl_libretti.Size = New System.Drawing.Size(155, 13)
        Me.lbl_libretti.TabIndex = 212
        Me.lbl_libretti.Text = "Selezionare i libretti da trasferire"
        '
        'btnAnnulla
        '
        Me.btnAnnulla.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnAnnulla.Image = CType(resources.GetObject("btnAnnulla.Image"), System.Drawing.Image)
        Me.btnAnnulla.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnAnnulla.Location = New System.Drawing.Point(487, 204)
        Me.btnAnnulla.Name = "btnAnnulla"
        Me.btnAnnulla.Size = New System.Drawing.Size(150, 40)
        Me.btnAnnulla.TabIndex = 218
        Me.btnAnnulla.Text = "A&nnulla"
        Me.btnAnnulla.UseVisualStyleBackColor = True
        '
        'btnAvanti
        '
        Me.btnAvanti.Image = CType(resources.GetObject("btnAvanti.Image"), System.Drawing.Image)
        Me.btnAvanti.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnAvanti.Location = New System.Drawing.Point(331, 204)
        Me.btnAvanti.Name = "btnAvanti"
        Me.btnAvanti.Size = New System.Drawing.Size(150, 40)
        Me.btnAvanti.TabIndex = 217
        Me.btnAvanti.Text = "&Procede"
        Me.btnAvanti.UseVisualStyleBackColor = True
        '
        'Column1
        '
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.White
        DataGridViewCellStyle1.NullValue = False
        DataGridViewCellStyle1.Padding = New System.Windows.Forms.Padding(2)
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Column1.DefaultCellStyle = DataGridViewCellStyle1
        Me.Column1.HeaderText = ""
        Me.Column1.Name = "Column1"
        Me.Column1.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Column1.Width = 22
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
        'frm_SelezionaPuntiTopo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(640, 253)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnAnnulla)
        Me.Controls.Add(Me.btnAvanti)
        Me.Controls.Add(Me.lbl_libretti)
        Me.Controls.Add(Me.chk_tuttipunti)
        Me.Controls.Add(Me.DataGridViewLibretti)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frm_SelezionaPuntiTopo"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Seleziona punti"
        CType(Me.DataGridViewLibretti, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents chk_tuttipunti As System.Windows.Forms.CheckBox
    Friend WithEvents lbl_libretti As System.Windows.Forms.Label
    Friend WithEvents btnAnnulla As System.Windows.Forms.Button
    Friend WithEvents btnAvanti As System.Windows.Forms.Button
    Friend WithEvents DataGridViewLibretti As System.Windows.Forms.DataGridView
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents ColonnaLibretto As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColonnaTipo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColonnaStazioni As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColonnaPunti As System.Windows.Forms.DataGridViewTextBoxColumn
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAnteEDM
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
        Me.lbl_file = New System.Windows.Forms.Label
        Me.PicAnteprima = New System.Windows.Forms.PictureBox
        Me.btn_chiudi = New System.Windows.Forms.Button
        CType(Me.PicAnteprima, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lbl_file
        '
        Me.lbl_file.AutoEllipsis = True
        Me.lbl_file.Location = New System.Drawing.Point(12, 9)
        Me.lbl_file.Name = "lbl_file"
        Me.lbl_file.Size = New System.Drawing.Size(560, 18)
        Me.lbl_file.TabIndex = 0
        '
        'PicAnteprima
        '
        Me.PicAnteprima.BackColor = System.Drawing.Color.White
        Me.PicAnteprima.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PicAnteprima.Location = New System.Drawing.Point(12, 30)
        Me.PicAnteprima.Name = "PicAnteprima"
        Me.PicAnteprima.Size = New System.Drawing.Size(560, 420)
        Me.PicAnteprima.TabIndex = 1
        Me.PicAnteprima.TabStop = False
        '
        'btn_chiudi
        '
        Me.btn_chiudi.Location = New System.Drawing.Point(452, 460)
        Me.btn_chiudi.Name = "btn_chiudi"
        Me.btn_chiudi.Size = New System.Drawing.Size(120, 40)
        Me.btn_chiudi.TabIndex = 2
        Me.btn_chiudi.Text = "&Chiudi"
        Me.btn_chiudi.UseVisualStyleBackColor = True
        '
        'frmAnteEDM
        '
        Me.AcceptButton = Me.btn_chiudi
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btn_chiudi
        Me.ClientSize = New System.Drawing.Size(584, 512)
        Me.Controls.Add(Me.lbl_file)
        Me.Controls.Add(Me.PicAnteprima)
        Me.Controls.Add(Me.btn_chiudi)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAnteEDM"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Anteprima estratto di mappa EMP"
        CType(Me.PicAnteprima, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lbl_file As System.Windows.Forms.Label
    Friend WithEvents PicAnteprima As System.Windows.Forms.PictureBox
    Friend WithEvents btn_chiudi As System.Windows.Forms.Button
End Class

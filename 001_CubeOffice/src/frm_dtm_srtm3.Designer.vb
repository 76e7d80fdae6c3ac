<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_dtm_srtm3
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
        Me.lbl_cella = New System.Windows.Forms.Label
        Me.txt_file = New System.Windows.Forms.TextBox
        Me.btn_sfoglia = New System.Windows.Forms.Button
        Me.lbl_passoX = New System.Windows.Forms.Label
        Me.TxtPassoX = New System.Windows.Forms.TextBox
        Me.lbl_passoY = New System.Windows.Forms.Label
        Me.TxtPassoY = New System.Windows.Forms.TextBox
        Me.btn_annulla = New System.Windows.Forms.Button
        Me.btn_sel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lbl_cella
        '
        Me.lbl_cella.AutoSize = True
        Me.lbl_cella.Location = New System.Drawing.Point(12, 15)
        Me.lbl_cella.Name = "lbl_cella"
        Me.lbl_cella.Size = New System.Drawing.Size(120, 13)
        Me.lbl_cella.TabIndex = 0
        Me.lbl_cella.Text = "Cella SRTM3 richiesta:"
        '
        'txt_file
        '
        Me.txt_file.Location = New System.Drawing.Point(12, 35)
        Me.txt_file.Name = "txt_file"
        Me.txt_file.Size = New System.Drawing.Size(381, 20)
        Me.txt_file.TabIndex = 1
        '
        'btn_sfoglia
        '
        Me.btn_sfoglia.Location = New System.Drawing.Point(399, 33)
        Me.btn_sfoglia.Name = "btn_sfoglia"
        Me.btn_sfoglia.Size = New System.Drawing.Size(30, 23)
        Me.btn_sfoglia.TabIndex = 2
        Me.btn_sfoglia.Text = "..."
        Me.btn_sfoglia.UseVisualStyleBackColor = True
        '
        'lbl_passoX
        '
        Me.lbl_passoX.AutoSize = True
        Me.lbl_passoX.Location = New System.Drawing.Point(12, 72)
        Me.lbl_passoX.Name = "lbl_passoX"
        Me.lbl_passoX.Size = New System.Drawing.Size(100, 13)
        Me.lbl_passoX.TabIndex = 3
        Me.lbl_passoX.Text = "Passo maglia X"
        '
        'TxtPassoX
        '
        Me.TxtPassoX.Location = New System.Drawing.Point(120, 69)
        Me.TxtPassoX.Name = "TxtPassoX"
        Me.TxtPassoX.Size = New System.Drawing.Size(80, 20)
        Me.TxtPassoX.TabIndex = 4
        Me.TxtPassoX.Text = "90"
        '
        'lbl_passoY
        '
        Me.lbl_passoY.AutoSize = True
        Me.lbl_passoY.Location = New System.Drawing.Point(220, 72)
        Me.lbl_passoY.Name = "lbl_passoY"
        Me.lbl_passoY.Size = New System.Drawing.Size(100, 13)
        Me.lbl_passoY.TabIndex = 5
        Me.lbl_passoY.Text = "Passo maglia Y"
        '
        'TxtPassoY
        '
        Me.TxtPassoY.Location = New System.Drawing.Point(328, 69)
        Me.TxtPassoY.Name = "TxtPassoY"
        Me.TxtPassoY.Size = New System.Drawing.Size(80, 20)
        Me.TxtPassoY.TabIndex = 6
        Me.TxtPassoY.Text = "90"
        '
        'btn_annulla
        '
        Me.btn_annulla.Location = New System.Drawing.Point(309, 105)
        Me.btn_annulla.Name = "btn_annulla"
        Me.btn_annulla.Size = New System.Drawing.Size(120, 40)
        Me.btn_annulla.TabIndex = 8
        Me.btn_annulla.Text = "&Annulla"
        Me.btn_annulla.UseVisualStyleBackColor = True
        '
        'btn_sel
        '
        Me.btn_sel.Location = New System.Drawing.Point(183, 105)
        Me.btn_sel.Name = "btn_sel"
        Me.btn_sel.Size = New System.Drawing.Size(120, 40)
        Me.btn_sel.TabIndex = 7
        Me.btn_sel.Text = "&Conferma"
        Me.btn_sel.UseVisualStyleBackColor = True
        '
        'frm_dtm_srtm3
        '
        Me.AcceptButton = Me.btn_sel
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btn_annulla
        Me.ClientSize = New System.Drawing.Size(441, 157)
        Me.Controls.Add(Me.lbl_cella)
        Me.Controls.Add(Me.txt_file)
        Me.Controls.Add(Me.btn_sfoglia)
        Me.Controls.Add(Me.lbl_passoX)
        Me.Controls.Add(Me.TxtPassoX)
        Me.Controls.Add(Me.lbl_passoY)
        Me.Controls.Add(Me.TxtPassoY)
        Me.Controls.Add(Me.btn_annulla)
        Me.Controls.Add(Me.btn_sel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frm_dtm_srtm3"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "DTM da SRTM3"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lbl_cella As System.Windows.Forms.Label
    Friend WithEvents txt_file As System.Windows.Forms.TextBox
    Friend WithEvents btn_sfoglia As System.Windows.Forms.Button
    Friend WithEvents lbl_passoX As System.Windows.Forms.Label
    Friend WithEvents TxtPassoX As System.Windows.Forms.TextBox
    Friend WithEvents lbl_passoY As System.Windows.Forms.Label
    Friend WithEvents TxtPassoY As System.Windows.Forms.TextBox
    Friend WithEvents btn_annulla As System.Windows.Forms.Button
    Friend WithEvents btn_sel As System.Windows.Forms.Button
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_drone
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
        Me.components = New System.ComponentModel.Container
        Me.PicVolo = New System.Windows.Forms.PictureBox
        Me.TrakVolo = New System.Windows.Forms.TrackBar
        Me.lbl_info = New System.Windows.Forms.Label
        Me.lbl_posizione = New System.Windows.Forms.Label
        Me.btn_avvia = New System.Windows.Forms.Button
        Me.btn_chiudi = New System.Windows.Forms.Button
        Me.TimerVolo = New System.Windows.Forms.Timer(Me.components)
        CType(Me.PicVolo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TrakVolo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PicVolo
        '
        Me.PicVolo.BackColor = System.Drawing.Color.White
        Me.PicVolo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PicVolo.Location = New System.Drawing.Point(12, 12)
        Me.PicVolo.Name = "PicVolo"
        Me.PicVolo.Size = New System.Drawing.Size(400, 400)
        Me.PicVolo.TabIndex = 0
        Me.PicVolo.TabStop = False
        '
        'TrakVolo
        '
        Me.TrakVolo.Location = New System.Drawing.Point(12, 418)
        Me.TrakVolo.Maximum = 200
        Me.TrakVolo.Name = "TrakVolo"
        Me.TrakVolo.Size = New System.Drawing.Size(400, 45)
        Me.TrakVolo.TabIndex = 1
        Me.TrakVolo.TickFrequency = 10
        '
        'lbl_info
        '
        Me.lbl_info.Location = New System.Drawing.Point(424, 12)
        Me.lbl_info.Name = "lbl_info"
        Me.lbl_info.Size = New System.Drawing.Size(180, 80)
        Me.lbl_info.TabIndex = 2
        '
        'lbl_posizione
        '
        Me.lbl_posizione.Location = New System.Drawing.Point(424, 100)
        Me.lbl_posizione.Name = "lbl_posizione"
        Me.lbl_posizione.Size = New System.Drawing.Size(180, 20)
        Me.lbl_posizione.TabIndex = 3
        '
        'btn_avvia
        '
        Me.btn_avvia.Location = New System.Drawing.Point(484, 326)
        Me.btn_avvia.Name = "btn_avvia"
        Me.btn_avvia.Size = New System.Drawing.Size(120, 40)
        Me.btn_avvia.TabIndex = 4
        Me.btn_avvia.Text = "&Avvia"
        Me.btn_avvia.UseVisualStyleBackColor = True
        '
        'btn_chiudi
        '
        Me.btn_chiudi.Location = New System.Drawing.Point(484, 372)
        Me.btn_chiudi.Name = "btn_chiudi"
        Me.btn_chiudi.Size = New System.Drawing.Size(120, 40)
        Me.btn_chiudi.TabIndex = 5
        Me.btn_chiudi.Text = "&Chiudi"
        Me.btn_chiudi.UseVisualStyleBackColor = True
        '
        'TimerVolo
        '
        Me.TimerVolo.Interval = 50
        '
        'frm_drone
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btn_chiudi
        Me.ClientSize = New System.Drawing.Size(616, 470)
        Me.Controls.Add(Me.PicVolo)
        Me.Controls.Add(Me.TrakVolo)
        Me.Controls.Add(Me.lbl_info)
        Me.Controls.Add(Me.lbl_posizione)
        Me.Controls.Add(Me.btn_avvia)
        Me.Controls.Add(Me.btn_chiudi)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frm_drone"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Simulazione missione di volo"
        CType(Me.PicVolo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TrakVolo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PicVolo As System.Windows.Forms.PictureBox
    Friend WithEvents TrakVolo As System.Windows.Forms.TrackBar
    Friend WithEvents lbl_info As System.Windows.Forms.Label
    Friend WithEvents lbl_posizione As System.Windows.Forms.Label
    Friend WithEvents btn_avvia As System.Windows.Forms.Button
    Friend WithEvents btn_chiudi As System.Windows.Forms.Button
    Friend WithEvents TimerVolo As System.Windows.Forms.Timer
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmImpCubeA
	Inherits System.Windows.Forms.Form

	'Form sovrascrive il metodo Dispose per pulire l'elenco dei componenti.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmImpCubeA))
        Me.btnAnnulla = New System.Windows.Forms.Button()
        Me.btnAvanti = New System.Windows.Forms.Button()
        Me.lbl_istruz = New System.Windows.Forms.Label()
        Me.Box0 = New System.Windows.Forms.GroupBox()
        Me.RadioButtonSistRefLavoro = New System.Windows.Forms.RadioButton()
        Me.lbl_leapseconds = New System.Windows.Forms.Label()
        Me.txt_LeapSeconds = New System.Windows.Forms.TextBox()
        Me.CheckBoxGeoTif = New System.Windows.Forms.CheckBox()
        Me.RadioButtonDatumProiezione = New System.Windows.Forms.RadioButton()
        Me.RadioButtonCoordinateDefiniteInCampo = New System.Windows.Forms.RadioButton()
        Me.RadioButtonSistemaLocale = New System.Windows.Forms.RadioButton()
        Me.LabelFileSQL = New System.Windows.Forms.Label()
        Me.btnSelFile = New System.Windows.Forms.Button()
        Me.txt_file = New System.Windows.Forms.TextBox()
        Me.Box0.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnAnnulla
        '
        Me.btnAnnulla.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnAnnulla.Image = CType(resources.GetObject("btnAnnulla.Image"), System.Drawing.Image)
        Me.btnAnnulla.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnAnnulla.Location = New System.Drawing.Point(544, 433)
        Me.btnAnnulla.Name = "btnAnnulla"
        Me.btnAnnulla.Size = New System.Drawing.Size(150, 40)
        Me.btnAnnulla.TabIndex = 26
        Me.btnAnnulla.Text = "A&nnulla"
        Me.btnAnnulla.UseVisualStyleBackColor = True
        '
        'btnAvanti
        '
        Me.btnAvanti.Image = CType(resources.GetObject("btnAvanti.Image"), System.Drawing.Image)
        Me.btnAvanti.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnAvanti.Location = New System.Drawing.Point(388, 433)
        Me.btnAvanti.Name = "btnAvanti"
        Me.btnAvanti.Size = New System.Drawing.Size(150, 40)
        Me.btnAvanti.TabIndex = 25
        Me.btnAvanti.Text = "&Procede"
        Me.btnAvanti.UseVisualStyleBackColor = True
        '
        'lbl_istruz
        '
        Me.lbl_istruz.AutoSize = True
        Me.lbl_istruz.BackColor = System.Drawing.Color.Transparent
        Me.lbl_istruz.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_istruz.ForeColor = System.Drawing.SystemColors.GrayText
        Me.lbl_istruz.Location = New System.Drawing.Point(65, 17)
        Me.lbl_istruz.Name = "lbl_istruz"
        Me.lbl_istruz.Size = New System.Drawing.Size(243, 15)
        Me.lbl_istruz.TabIndex = 27
        Me.lbl_istruz.Text = "Seleziona il file Cube-a da importare"
        '
        'Box0
        '
        Me.Box0.Controls.Add(Me.RadioButtonSistRefLavoro)
        Me.Box0.Controls.Add(Me.lbl_leapseconds)
        Me.Box0.Controls.Add(Me.txt_LeapSeconds)
        Me.Box0.Controls.Add(Me.CheckBoxGeoTif)
        Me.Box0.Controls.Add(Me.RadioButtonDatumProiezione)
        Me.Box0.Controls.Add(Me.RadioButtonCoordinateDefiniteInCampo)
        Me.Box0.Controls.Add(Me.RadioButtonSistemaLocale)
        Me.Box0.Controls.Add(Me.LabelFileSQL)
        Me.Box0.Controls.Add(Me.btnSelFile)
        Me.Box0.Controls.Add(Me.txt_file)
        Me.Box0.Location = New System.Drawing.Point(14, 65)
        Me.Box0.Name = "Box0"
        Me.Box0.Size = New System.Drawing.Size(680, 360)
        Me.Box0.TabIndex = 28
        Me.Box0.TabStop = False
        '
        'RadioButtonSistRefLavoro
        '
        Me.RadioButtonSistRefLavoro.AutoSize = True
        Me.RadioButtonSistRefLavoro.Location = New System.Drawing.Point(303, 140)
        Me.RadioButtonSistRefLavoro.Name = "RadioButtonSistRefLavoro"
        Me.RadioButtonSistRefLavoro.Size = New System.Drawing.Size(173, 17)
        Me.RadioButtonSistRefLavoro.TabIndex = 5
        Me.RadioButtonSistRefLavoro.TabStop = True
        Me.RadioButtonSistRefLavoro.Text = "Sistema di riferimento del lavoro"
        Me.RadioButtonSistRefLavoro.UseVisualStyleBackColor = True
        '
        'lbl_leapseconds
        '
        Me.lbl_leapseconds.Location = New System.Drawing.Point(258, 328)
        Me.lbl_leapseconds.Name = "lbl_leapseconds"
        Me.lbl_leapseconds.Size = New System.Drawing.Size(130, 21)
        Me.lbl_leapseconds.TabIndex = 30
        Me.lbl_leapseconds.Text = "LeapSeconds (s)"
        Me.lbl_leapseconds.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txt_LeapSeconds
        '
        Me.txt_LeapSeconds.Location = New System.Drawing.Point(394, 325)
        Me.txt_LeapSeconds.Name = "txt_LeapSeconds"
        Me.txt_LeapSeconds.Size = New System.Drawing.Size(146, 20)
        Me.txt_LeapSeconds.TabIndex = 29
        '
        'CheckBoxGeoTif
        '
        Me.CheckBoxGeoTif.AutoSize = True
        Me.CheckBoxGeoTif.Location = New System.Drawing.Point(303, 93)
        Me.CheckBoxGeoTif.Name = "CheckBoxGeoTif"
        Me.CheckBoxGeoTif.Size = New System.Drawing.Size(156, 17)
        Me.CheckBoxGeoTif.TabIndex = 28
        Me.CheckBoxGeoTif.Text = "Trasforma foto in file GeoTif"
        Me.CheckBoxGeoTif.UseVisualStyleBackColor = True
        '
        'RadioButtonDatumProiezione
        '
        Me.RadioButtonDatumProiezione.AutoSize = True
        Me.RadioButtonDatumProiezione.Location = New System.Drawing.Point(303, 281)
        Me.RadioButtonDatumProiezione.Name = "RadioButtonDatumProiezione"
        Me.RadioButtonDatumProiezione.Size = New System.Drawing.Size(196, 17)
        Me.RadioButtonDatumProiezione.TabIndex = 8
        Me.RadioButtonDatumProiezione.TabStop = True
        Me.RadioButtonDatumProiezione.Text = "Definire Datum - Proiezione - Geoide"
        Me.RadioButtonDatumProiezione.UseVisualStyleBackColor = True
        '
        'RadioButtonCoordinateDefiniteInCampo
        '
        Me.RadioButtonCoordinateDefiniteInCampo.AutoSize = True
        Me.RadioButtonCoordinateDefiniteInCampo.Location = New System.Drawing.Point(303, 234)
        Me.RadioButtonCoordinateDefiniteInCampo.Name = "RadioButtonCoordinateDefiniteInCampo"
        Me.RadioButtonCoordinateDefiniteInCampo.Size = New System.Drawing.Size(159, 17)
        Me.RadioButtonCoordinateDefiniteInCampo.TabIndex = 7
        Me.RadioButtonCoordinateDefiniteInCampo.TabStop = True
        Me.RadioButtonCoordinateDefiniteInCampo.Text = "Coordinate definite in campo"
        Me.RadioButtonCoordinateDefiniteInCampo.UseVisualStyleBackColor = True
        '
        'RadioButtonSistemaLocale
        '
        Me.RadioButtonSistemaLocale.AutoSize = True
        Me.RadioButtonSistemaLocale.Location = New System.Drawing.Point(303, 187)
        Me.RadioButtonSistemaLocale.Name = "RadioButtonSistemaLocale"
        Me.RadioButtonSistemaLocale.Size = New System.Drawing.Size(93, 17)
        Me.RadioButtonSistemaLocale.TabIndex = 6
        Me.RadioButtonSistemaLocale.TabStop = True
        Me.RadioButtonSistemaLocale.Text = "Sistema locale"
        Me.RadioButtonSistemaLocale.UseVisualStyleBackColor = True
        '
        'LabelFileSQL
        '
        Me.LabelFileSQL.AutoSize = True
        Me.LabelFileSQL.Location = New System.Drawing.Point(6, 32)
        Me.LabelFileSQL.Name = "LabelFileSQL"
        Me.LabelFileSQL.Size = New System.Drawing.Size(225, 13)
        Me.LabelFileSQL.TabIndex = 4
        Me.LabelFileSQL.Text = "Nome e percorso del file Cube-a da importare :"
        '
        'btnSelFile
        '
        Me.btnSelFile.Location = New System.Drawing.Point(629, 45)
        Me.btnSelFile.Name = "btnSelFile"
        Me.btnSelFile.Size = New System.Drawing.Size(45, 25)
        Me.btnSelFile.TabIndex = 1
        Me.btnSelFile.Text = ". . ."
        Me.btnSelFile.UseVisualStyleBackColor = True
        '
        'txt_file
        '
        Me.txt_file.Location = New System.Drawing.Point(6, 48)
        Me.txt_file.Name = "txt_file"
        Me.txt_file.ReadOnly = True
        Me.txt_file.Size = New System.Drawing.Size(617, 20)
        Me.txt_file.TabIndex = 0
        '
        'FrmImpCubeA
        '
        Me.AcceptButton = Me.btnAvanti
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnAnnulla
        Me.ClientSize = New System.Drawing.Size(708, 491)
        Me.ControlBox = False
        Me.Controls.Add(Me.Box0)
        Me.Controls.Add(Me.lbl_istruz)
        Me.Controls.Add(Me.btnAnnulla)
        Me.Controls.Add(Me.btnAvanti)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmImpCubeA"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Esporta file Cube-a"
        Me.Box0.ResumeLayout(False)
        Me.Box0.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnAnnulla As System.Windows.Forms.Button
    Friend WithEvents btnAvanti As System.Windows.Forms.Button
    Friend WithEvents lbl_istruz As System.Windows.Forms.Label
    Friend WithEvents Box0 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButtonDatumProiezione As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonCoordinateDefiniteInCampo As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonSistemaLocale As System.Windows.Forms.RadioButton
    Friend WithEvents LabelFileSQL As System.Windows.Forms.Label
    Friend WithEvents btnSelFile As System.Windows.Forms.Button
    Friend WithEvents txt_file As System.Windows.Forms.TextBox
    Friend WithEvents CheckBoxGeoTif As System.Windows.Forms.CheckBox
    Friend WithEvents lbl_leapseconds As System.Windows.Forms.Label
    Friend WithEvents txt_LeapSeconds As System.Windows.Forms.TextBox
    Friend WithEvents RadioButtonSistRefLavoro As RadioButton
End Class

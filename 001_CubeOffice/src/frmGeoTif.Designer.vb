<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmGeoTif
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmGeoTif))
        Me.lbl_istruz = New System.Windows.Forms.Label()
        Me.btnAnnulla = New System.Windows.Forms.Button()
        Me.btnAvanti = New System.Windows.Forms.Button()
        Me.ComboBoxCS = New System.Windows.Forms.ComboBox()
        Me.LabelKeoKey = New System.Windows.Forms.Label()
        Me.GroupBoxCoordinate = New System.Windows.Forms.GroupBox()
        Me.RadioButtonC = New System.Windows.Forms.RadioButton()
        Me.RadioButtonG = New System.Windows.Forms.RadioButton()
        Me.GroupBoxOrigine = New System.Windows.Forms.GroupBox()
        Me.lbl_dove = New System.Windows.Forms.Label()
        Me.RadioButtonBassoDx = New System.Windows.Forms.RadioButton()
        Me.RadioButtonAltoSx = New System.Windows.Forms.RadioButton()
        Me.RadioButtonAltoDx = New System.Windows.Forms.RadioButton()
        Me.RadioButtonBassoSx = New System.Windows.Forms.RadioButton()
        Me.RadioButtonCentro = New System.Windows.Forms.RadioButton()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.TextBoxScala = New System.Windows.Forms.TextBox()
        Me.LabelScala = New System.Windows.Forms.Label()
        Me.lst_listaFoto = New System.Windows.Forms.ListBox()
        Me.lbl_listaFoto = New System.Windows.Forms.Label()
        Me.lbl_ListafotoG = New System.Windows.Forms.Label()
        Me.lst_geotif = New System.Windows.Forms.ListBox()
        Me.lbl_errore = New System.Windows.Forms.Label()
        Me.GroupBoxCoordinate.SuspendLayout()
        Me.GroupBoxOrigine.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lbl_istruz
        '
        Me.lbl_istruz.AutoSize = True
        Me.lbl_istruz.BackColor = System.Drawing.Color.Transparent
        Me.lbl_istruz.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_istruz.ForeColor = System.Drawing.SystemColors.GrayText
        Me.lbl_istruz.Location = New System.Drawing.Point(65, 17)
        Me.lbl_istruz.Name = "lbl_istruz"
        Me.lbl_istruz.Size = New System.Drawing.Size(142, 15)
        Me.lbl_istruz.TabIndex = 30
        Me.lbl_istruz.Text = "Creazione file GeoTif"
        '
        'btnAnnulla
        '
        Me.btnAnnulla.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnAnnulla.Image = CType(resources.GetObject("btnAnnulla.Image"), System.Drawing.Image)
        Me.btnAnnulla.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnAnnulla.Location = New System.Drawing.Point(544, 433)
        Me.btnAnnulla.Name = "btnAnnulla"
        Me.btnAnnulla.Size = New System.Drawing.Size(150, 40)
        Me.btnAnnulla.TabIndex = 29
        Me.btnAnnulla.Text = "E&sce"
        Me.btnAnnulla.UseVisualStyleBackColor = True
        '
        'btnAvanti
        '
        Me.btnAvanti.Image = CType(resources.GetObject("btnAvanti.Image"), System.Drawing.Image)
        Me.btnAvanti.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnAvanti.Location = New System.Drawing.Point(388, 433)
        Me.btnAvanti.Name = "btnAvanti"
        Me.btnAvanti.Size = New System.Drawing.Size(150, 40)
        Me.btnAvanti.TabIndex = 28
        Me.btnAvanti.Text = "&Procede"
        Me.btnAvanti.UseVisualStyleBackColor = True
        '
        'ComboBoxCS
        '
        Me.ComboBoxCS.FormattingEnabled = True
        Me.ComboBoxCS.Location = New System.Drawing.Point(130, 71)
        Me.ComboBoxCS.Name = "ComboBoxCS"
        Me.ComboBoxCS.Size = New System.Drawing.Size(197, 21)
        Me.ComboBoxCS.TabIndex = 81
        '
        'LabelKeoKey
        '
        Me.LabelKeoKey.Location = New System.Drawing.Point(14, 72)
        Me.LabelKeoKey.Name = "LabelKeoKey"
        Me.LabelKeoKey.Size = New System.Drawing.Size(109, 19)
        Me.LabelKeoKey.TabIndex = 80
        Me.LabelKeoKey.Text = "CSTypeGeoKey"
        Me.LabelKeoKey.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'GroupBoxCoordinate
        '
        Me.GroupBoxCoordinate.Controls.Add(Me.RadioButtonC)
        Me.GroupBoxCoordinate.Controls.Add(Me.RadioButtonG)
        Me.GroupBoxCoordinate.Location = New System.Drawing.Point(354, 72)
        Me.GroupBoxCoordinate.Name = "GroupBoxCoordinate"
        Me.GroupBoxCoordinate.Size = New System.Drawing.Size(319, 58)
        Me.GroupBoxCoordinate.TabIndex = 79
        Me.GroupBoxCoordinate.TabStop = False
        '
        'RadioButtonC
        '
        Me.RadioButtonC.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RadioButtonC.Location = New System.Drawing.Point(7, 28)
        Me.RadioButtonC.Name = "RadioButtonC"
        Me.RadioButtonC.Size = New System.Drawing.Size(150, 17)
        Me.RadioButtonC.TabIndex = 0
        Me.RadioButtonC.TabStop = True
        Me.RadioButtonC.Text = "Coordinate cartesiane"
        Me.RadioButtonC.UseVisualStyleBackColor = True
        '
        'RadioButtonG
        '
        Me.RadioButtonG.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RadioButtonG.Location = New System.Drawing.Point(6, 3)
        Me.RadioButtonG.Name = "RadioButtonG"
        Me.RadioButtonG.Size = New System.Drawing.Size(151, 17)
        Me.RadioButtonG.TabIndex = 3
        Me.RadioButtonG.TabStop = True
        Me.RadioButtonG.Text = "Coordinate geografiche"
        Me.RadioButtonG.UseVisualStyleBackColor = True
        '
        'GroupBoxOrigine
        '
        Me.GroupBoxOrigine.Controls.Add(Me.lbl_dove)
        Me.GroupBoxOrigine.Controls.Add(Me.RadioButtonBassoDx)
        Me.GroupBoxOrigine.Controls.Add(Me.RadioButtonAltoSx)
        Me.GroupBoxOrigine.Controls.Add(Me.RadioButtonAltoDx)
        Me.GroupBoxOrigine.Controls.Add(Me.RadioButtonBassoSx)
        Me.GroupBoxOrigine.Controls.Add(Me.RadioButtonCentro)
        Me.GroupBoxOrigine.Controls.Add(Me.PictureBox1)
        Me.GroupBoxOrigine.Location = New System.Drawing.Point(333, 153)
        Me.GroupBoxOrigine.Name = "GroupBoxOrigine"
        Me.GroupBoxOrigine.Size = New System.Drawing.Size(381, 193)
        Me.GroupBoxOrigine.TabIndex = 78
        Me.GroupBoxOrigine.TabStop = False
        Me.GroupBoxOrigine.Text = "Posizione"
        '
        'lbl_dove
        '
        Me.lbl_dove.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_dove.Location = New System.Drawing.Point(7, 83)
        Me.lbl_dove.Name = "lbl_dove"
        Me.lbl_dove.Size = New System.Drawing.Size(91, 19)
        Me.lbl_dove.TabIndex = 81
        Me.lbl_dove.Text = "Center"
        Me.lbl_dove.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'RadioButtonBassoDx
        '
        Me.RadioButtonBassoDx.AutoSize = True
        Me.RadioButtonBassoDx.BackColor = System.Drawing.Color.Red
        Me.RadioButtonBassoDx.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RadioButtonBassoDx.Location = New System.Drawing.Point(353, 168)
        Me.RadioButtonBassoDx.Name = "RadioButtonBassoDx"
        Me.RadioButtonBassoDx.Size = New System.Drawing.Size(14, 13)
        Me.RadioButtonBassoDx.TabIndex = 1
        Me.RadioButtonBassoDx.TabStop = True
        Me.RadioButtonBassoDx.UseVisualStyleBackColor = False
        '
        'RadioButtonAltoSx
        '
        Me.RadioButtonAltoSx.AutoSize = True
        Me.RadioButtonAltoSx.BackColor = System.Drawing.Color.Red
        Me.RadioButtonAltoSx.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RadioButtonAltoSx.Location = New System.Drawing.Point(130, 18)
        Me.RadioButtonAltoSx.Name = "RadioButtonAltoSx"
        Me.RadioButtonAltoSx.Size = New System.Drawing.Size(14, 13)
        Me.RadioButtonAltoSx.TabIndex = 0
        Me.RadioButtonAltoSx.TabStop = True
        Me.RadioButtonAltoSx.UseVisualStyleBackColor = False
        '
        'RadioButtonAltoDx
        '
        Me.RadioButtonAltoDx.AutoSize = True
        Me.RadioButtonAltoDx.BackColor = System.Drawing.Color.Red
        Me.RadioButtonAltoDx.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RadioButtonAltoDx.Location = New System.Drawing.Point(353, 18)
        Me.RadioButtonAltoDx.Name = "RadioButtonAltoDx"
        Me.RadioButtonAltoDx.Size = New System.Drawing.Size(14, 13)
        Me.RadioButtonAltoDx.TabIndex = 4
        Me.RadioButtonAltoDx.TabStop = True
        Me.RadioButtonAltoDx.UseVisualStyleBackColor = False
        '
        'RadioButtonBassoSx
        '
        Me.RadioButtonBassoSx.AutoSize = True
        Me.RadioButtonBassoSx.BackColor = System.Drawing.Color.Red
        Me.RadioButtonBassoSx.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RadioButtonBassoSx.Location = New System.Drawing.Point(130, 168)
        Me.RadioButtonBassoSx.Name = "RadioButtonBassoSx"
        Me.RadioButtonBassoSx.Size = New System.Drawing.Size(14, 13)
        Me.RadioButtonBassoSx.TabIndex = 2
        Me.RadioButtonBassoSx.TabStop = True
        Me.RadioButtonBassoSx.UseVisualStyleBackColor = False
        '
        'RadioButtonCentro
        '
        Me.RadioButtonCentro.AutoSize = True
        Me.RadioButtonCentro.BackColor = System.Drawing.Color.Red
        Me.RadioButtonCentro.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RadioButtonCentro.Location = New System.Drawing.Point(245, 90)
        Me.RadioButtonCentro.Name = "RadioButtonCentro"
        Me.RadioButtonCentro.Size = New System.Drawing.Size(14, 13)
        Me.RadioButtonCentro.TabIndex = 3
        Me.RadioButtonCentro.TabStop = True
        Me.RadioButtonCentro.UseVisualStyleBackColor = False
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.Red
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(135, 23)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(226, 151)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 74
        Me.PictureBox1.TabStop = False
        '
        'TextBoxScala
        '
        Me.TextBoxScala.Location = New System.Drawing.Point(129, 97)
        Me.TextBoxScala.Name = "TextBoxScala"
        Me.TextBoxScala.Size = New System.Drawing.Size(104, 20)
        Me.TextBoxScala.TabIndex = 77
        '
        'LabelScala
        '
        Me.LabelScala.Location = New System.Drawing.Point(50, 98)
        Me.LabelScala.Name = "LabelScala"
        Me.LabelScala.Size = New System.Drawing.Size(73, 19)
        Me.LabelScala.TabIndex = 76
        Me.LabelScala.Text = "Scala 1:"
        Me.LabelScala.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lst_listaFoto
        '
        Me.lst_listaFoto.FormattingEnabled = True
        Me.lst_listaFoto.Location = New System.Drawing.Point(34, 160)
        Me.lst_listaFoto.Name = "lst_listaFoto"
        Me.lst_listaFoto.Size = New System.Drawing.Size(293, 108)
        Me.lst_listaFoto.TabIndex = 82
        '
        'lbl_listaFoto
        '
        Me.lbl_listaFoto.AutoSize = True
        Me.lbl_listaFoto.Location = New System.Drawing.Point(37, 141)
        Me.lbl_listaFoto.Name = "lbl_listaFoto"
        Me.lbl_listaFoto.Size = New System.Drawing.Size(50, 13)
        Me.lbl_listaFoto.TabIndex = 83
        Me.lbl_listaFoto.Text = "Lista foto"
        '
        'lbl_ListafotoG
        '
        Me.lbl_ListafotoG.AutoSize = True
        Me.lbl_ListafotoG.Location = New System.Drawing.Point(37, 278)
        Me.lbl_ListafotoG.Name = "lbl_ListafotoG"
        Me.lbl_ListafotoG.Size = New System.Drawing.Size(85, 13)
        Me.lbl_ListafotoG.TabIndex = 85
        Me.lbl_ListafotoG.Text = "Lista foto GeoTif"
        '
        'lst_geotif
        '
        Me.lst_geotif.FormattingEnabled = True
        Me.lst_geotif.Location = New System.Drawing.Point(34, 297)
        Me.lst_geotif.Name = "lst_geotif"
        Me.lst_geotif.Size = New System.Drawing.Size(293, 108)
        Me.lst_geotif.TabIndex = 84
        '
        'lbl_errore
        '
        Me.lbl_errore.Location = New System.Drawing.Point(31, 433)
        Me.lbl_errore.Name = "lbl_errore"
        Me.lbl_errore.Size = New System.Drawing.Size(296, 19)
        Me.lbl_errore.TabIndex = 86
        '
        'frmGeoTif
        '
        Me.AcceptButton = Me.btnAvanti
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnAnnulla
        Me.ClientSize = New System.Drawing.Size(708, 491)
        Me.ControlBox = False
        Me.Controls.Add(Me.lbl_errore)
        Me.Controls.Add(Me.lbl_ListafotoG)
        Me.Controls.Add(Me.lst_geotif)
        Me.Controls.Add(Me.lbl_listaFoto)
        Me.Controls.Add(Me.lst_listaFoto)
        Me.Controls.Add(Me.ComboBoxCS)
        Me.Controls.Add(Me.LabelKeoKey)
        Me.Controls.Add(Me.GroupBoxCoordinate)
        Me.Controls.Add(Me.GroupBoxOrigine)
        Me.Controls.Add(Me.TextBoxScala)
        Me.Controls.Add(Me.LabelScala)
        Me.Controls.Add(Me.lbl_istruz)
        Me.Controls.Add(Me.btnAnnulla)
        Me.Controls.Add(Me.btnAvanti)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmGeoTif"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "GeoTif"
        Me.GroupBoxCoordinate.ResumeLayout(False)
        Me.GroupBoxOrigine.ResumeLayout(False)
        Me.GroupBoxOrigine.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lbl_istruz As System.Windows.Forms.Label
    Friend WithEvents btnAnnulla As System.Windows.Forms.Button
    Friend WithEvents btnAvanti As System.Windows.Forms.Button
    Friend WithEvents ComboBoxCS As System.Windows.Forms.ComboBox
    Friend WithEvents LabelKeoKey As System.Windows.Forms.Label
    Friend WithEvents GroupBoxCoordinate As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButtonC As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonG As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBoxOrigine As System.Windows.Forms.GroupBox
    Friend WithEvents lbl_dove As System.Windows.Forms.Label
    Friend WithEvents RadioButtonBassoDx As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonAltoSx As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonAltoDx As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonBassoSx As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonCentro As System.Windows.Forms.RadioButton
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents TextBoxScala As System.Windows.Forms.TextBox
    Friend WithEvents LabelScala As System.Windows.Forms.Label
    Public WithEvents lst_listaFoto As System.Windows.Forms.ListBox
    Friend WithEvents lbl_listaFoto As System.Windows.Forms.Label
    Friend WithEvents lbl_ListafotoG As System.Windows.Forms.Label
    Public WithEvents lst_geotif As System.Windows.Forms.ListBox
    Friend WithEvents lbl_errore As System.Windows.Forms.Label
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_colori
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_colori))
        Me.PicColor = New System.Windows.Forms.PictureBox()
        Me.btn_1 = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.btn_2 = New System.Windows.Forms.Button()
        Me.btn_3 = New System.Windows.Forms.Button()
        Me.btn_4 = New System.Windows.Forms.Button()
        Me.btn_5 = New System.Windows.Forms.Button()
        Me.btn_6 = New System.Windows.Forms.Button()
        Me.btn_7 = New System.Windows.Forms.Button()
        Me.btn_8 = New System.Windows.Forms.Button()
        Me.btn_9 = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.btn_250 = New System.Windows.Forms.Button()
        Me.btn_251 = New System.Windows.Forms.Button()
        Me.btn_252 = New System.Windows.Forms.Button()
        Me.btn_253 = New System.Windows.Forms.Button()
        Me.btn_254 = New System.Windows.Forms.Button()
        Me.btn_255 = New System.Windows.Forms.Button()
        Me.BtnOk = New System.Windows.Forms.Button()
        Me.BtnAnnulla = New System.Windows.Forms.Button()
        Me.LblColSel = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.lbl_rgb = New System.Windows.Forms.Label()
        Me.lbl_logici = New System.Windows.Forms.Label()
        Me.btn_da_layer = New System.Windows.Forms.Button()
        Me.LblPregeo = New System.Windows.Forms.Label()
        Me.btn_prg_n = New System.Windows.Forms.Button()
        Me.btn_prg_r = New System.Windows.Forms.Button()
        Me.btn_prg_v = New System.Windows.Forms.Button()
        Me.btn_0 = New System.Windows.Forms.Button()
        Me.btn_256 = New System.Windows.Forms.Button()
        Me.btn_257 = New System.Windows.Forms.Button()
        Me.btn_258 = New System.Windows.Forms.Button()
        Me.btn_259 = New System.Windows.Forms.Button()
        Me.btn_260 = New System.Windows.Forms.Button()
        Me.btn_261 = New System.Windows.Forms.Button()
        Me.lbl_sfondo = New System.Windows.Forms.Label()
        CType(Me.PicColor, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PicColor
        '
        Me.PicColor.BackColor = System.Drawing.Color.White
        Me.PicColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PicColor.Location = New System.Drawing.Point(12, 27)
        Me.PicColor.Name = "PicColor"
        Me.PicColor.Size = New System.Drawing.Size(532, 178)
        Me.PicColor.TabIndex = 0
        Me.PicColor.TabStop = False
        '
        'btn_1
        '
        Me.btn_1.BackColor = System.Drawing.Color.Red
        Me.btn_1.Location = New System.Drawing.Point(17, 238)
        Me.btn_1.Name = "btn_1"
        Me.btn_1.Size = New System.Drawing.Size(30, 30)
        Me.btn_1.TabIndex = 1
        Me.btn_1.UseVisualStyleBackColor = False
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(532, 15)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "Tabella generale dei colori :"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.Label2.Location = New System.Drawing.Point(15, 220)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(356, 15)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "Colori principali :"
        '
        'btn_2
        '
        Me.btn_2.BackColor = System.Drawing.Color.Yellow
        Me.btn_2.Location = New System.Drawing.Point(53, 238)
        Me.btn_2.Name = "btn_2"
        Me.btn_2.Size = New System.Drawing.Size(30, 30)
        Me.btn_2.TabIndex = 8
        Me.btn_2.UseVisualStyleBackColor = False
        '
        'btn_3
        '
        Me.btn_3.BackColor = System.Drawing.Color.Lime
        Me.btn_3.Location = New System.Drawing.Point(89, 238)
        Me.btn_3.Name = "btn_3"
        Me.btn_3.Size = New System.Drawing.Size(30, 30)
        Me.btn_3.TabIndex = 9
        Me.btn_3.UseVisualStyleBackColor = False
        '
        'btn_4
        '
        Me.btn_4.BackColor = System.Drawing.Color.Cyan
        Me.btn_4.Location = New System.Drawing.Point(125, 238)
        Me.btn_4.Name = "btn_4"
        Me.btn_4.Size = New System.Drawing.Size(30, 30)
        Me.btn_4.TabIndex = 10
        Me.btn_4.UseVisualStyleBackColor = False
        '
        'btn_5
        '
        Me.btn_5.BackColor = System.Drawing.Color.Blue
        Me.btn_5.Location = New System.Drawing.Point(161, 238)
        Me.btn_5.Name = "btn_5"
        Me.btn_5.Size = New System.Drawing.Size(30, 30)
        Me.btn_5.TabIndex = 11
        Me.btn_5.UseVisualStyleBackColor = False
        '
        'btn_6
        '
        Me.btn_6.BackColor = System.Drawing.Color.Fuchsia
        Me.btn_6.Location = New System.Drawing.Point(197, 238)
        Me.btn_6.Name = "btn_6"
        Me.btn_6.Size = New System.Drawing.Size(30, 30)
        Me.btn_6.TabIndex = 12
        Me.btn_6.UseVisualStyleBackColor = False
        '
        'btn_7
        '
        Me.btn_7.BackColor = System.Drawing.Color.White
        Me.btn_7.Location = New System.Drawing.Point(233, 238)
        Me.btn_7.Name = "btn_7"
        Me.btn_7.Size = New System.Drawing.Size(30, 30)
        Me.btn_7.TabIndex = 13
        Me.btn_7.UseVisualStyleBackColor = False
        '
        'btn_8
        '
        Me.btn_8.BackColor = System.Drawing.Color.Gray
        Me.btn_8.Location = New System.Drawing.Point(269, 238)
        Me.btn_8.Name = "btn_8"
        Me.btn_8.Size = New System.Drawing.Size(30, 30)
        Me.btn_8.TabIndex = 14
        Me.btn_8.UseVisualStyleBackColor = False
        '
        'btn_9
        '
        Me.btn_9.BackColor = System.Drawing.Color.Silver
        Me.btn_9.Location = New System.Drawing.Point(305, 238)
        Me.btn_9.Name = "btn_9"
        Me.btn_9.Size = New System.Drawing.Size(30, 30)
        Me.btn_9.TabIndex = 15
        Me.btn_9.UseVisualStyleBackColor = False
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.Label3.Location = New System.Drawing.Point(15, 275)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(214, 15)
        Me.Label3.TabIndex = 16
        Me.Label3.Text = "Scala dei grigi :"
        '
        'btn_250
        '
        Me.btn_250.BackColor = System.Drawing.Color.White
        Me.btn_250.Location = New System.Drawing.Point(17, 293)
        Me.btn_250.Name = "btn_250"
        Me.btn_250.Size = New System.Drawing.Size(30, 30)
        Me.btn_250.TabIndex = 17
        Me.btn_250.UseVisualStyleBackColor = False
        '
        'btn_251
        '
        Me.btn_251.BackColor = System.Drawing.Color.White
        Me.btn_251.Location = New System.Drawing.Point(53, 293)
        Me.btn_251.Name = "btn_251"
        Me.btn_251.Size = New System.Drawing.Size(30, 30)
        Me.btn_251.TabIndex = 18
        Me.btn_251.UseVisualStyleBackColor = False
        '
        'btn_252
        '
        Me.btn_252.BackColor = System.Drawing.Color.White
        Me.btn_252.Location = New System.Drawing.Point(89, 293)
        Me.btn_252.Name = "btn_252"
        Me.btn_252.Size = New System.Drawing.Size(30, 30)
        Me.btn_252.TabIndex = 19
        Me.btn_252.UseVisualStyleBackColor = False
        '
        'btn_253
        '
        Me.btn_253.BackColor = System.Drawing.Color.White
        Me.btn_253.Location = New System.Drawing.Point(125, 293)
        Me.btn_253.Name = "btn_253"
        Me.btn_253.Size = New System.Drawing.Size(30, 30)
        Me.btn_253.TabIndex = 20
        Me.btn_253.UseVisualStyleBackColor = False
        '
        'btn_254
        '
        Me.btn_254.BackColor = System.Drawing.Color.White
        Me.btn_254.Location = New System.Drawing.Point(161, 293)
        Me.btn_254.Name = "btn_254"
        Me.btn_254.Size = New System.Drawing.Size(30, 30)
        Me.btn_254.TabIndex = 21
        Me.btn_254.UseVisualStyleBackColor = False
        '
        'btn_255
        '
        Me.btn_255.BackColor = System.Drawing.Color.White
        Me.btn_255.Location = New System.Drawing.Point(197, 293)
        Me.btn_255.Name = "btn_255"
        Me.btn_255.Size = New System.Drawing.Size(30, 30)
        Me.btn_255.TabIndex = 22
        Me.btn_255.UseVisualStyleBackColor = False
        '
        'BtnOk
        '
        Me.BtnOk.Image = CType(resources.GetObject("BtnOk.Image"), System.Drawing.Image)
        Me.BtnOk.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnOk.Location = New System.Drawing.Point(429, 338)
        Me.BtnOk.Name = "BtnOk"
        Me.BtnOk.Size = New System.Drawing.Size(115, 40)
        Me.BtnOk.TabIndex = 23
        Me.BtnOk.Text = "&Seleziona"
        Me.BtnOk.UseVisualStyleBackColor = True
        '
        'BtnAnnulla
        '
        Me.BtnAnnulla.Image = CType(resources.GetObject("BtnAnnulla.Image"), System.Drawing.Image)
        Me.BtnAnnulla.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnAnnulla.Location = New System.Drawing.Point(305, 338)
        Me.BtnAnnulla.Name = "BtnAnnulla"
        Me.BtnAnnulla.Size = New System.Drawing.Size(115, 40)
        Me.BtnAnnulla.TabIndex = 24
        Me.BtnAnnulla.Text = "&Annulla"
        Me.BtnAnnulla.UseVisualStyleBackColor = True
        '
        'LblColSel
        '
        Me.LblColSel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LblColSel.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblColSel.Location = New System.Drawing.Point(394, 238)
        Me.LblColSel.Name = "LblColSel"
        Me.LblColSel.Size = New System.Drawing.Size(150, 52)
        Me.LblColSel.TabIndex = 25
        Me.LblColSel.Text = "Nessuno"
        Me.LblColSel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.Label4.Location = New System.Drawing.Point(394, 220)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(150, 15)
        Me.Label4.TabIndex = 26
        Me.Label4.Text = "Colore selezionato :"
        '
        'lbl_rgb
        '
        Me.lbl_rgb.BackColor = System.Drawing.SystemColors.Info
        Me.lbl_rgb.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_rgb.Location = New System.Drawing.Point(394, 298)
        Me.lbl_rgb.Name = "lbl_rgb"
        Me.lbl_rgb.Size = New System.Drawing.Size(150, 21)
        Me.lbl_rgb.TabIndex = 27
        Me.lbl_rgb.Text = "R=### ; G=### ; B=###"
        Me.lbl_rgb.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbl_logici
        '
        Me.lbl_logici.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_logici.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_logici.Location = New System.Drawing.Point(235, 275)
        Me.lbl_logici.Name = "lbl_logici"
        Me.lbl_logici.Size = New System.Drawing.Size(100, 15)
        Me.lbl_logici.TabIndex = 28
        Me.lbl_logici.Text = "Logici :"
        '
        'btn_da_layer
        '
        Me.btn_da_layer.Location = New System.Drawing.Point(233, 293)
        Me.btn_da_layer.Name = "btn_da_layer"
        Me.btn_da_layer.Size = New System.Drawing.Size(102, 30)
        Me.btn_da_layer.TabIndex = 29
        Me.btn_da_layer.Text = "Da layer"
        Me.btn_da_layer.UseVisualStyleBackColor = True
        '
        'LblPregeo
        '
        Me.LblPregeo.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.LblPregeo.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.LblPregeo.Location = New System.Drawing.Point(15, 330)
        Me.LblPregeo.Name = "LblPregeo"
        Me.LblPregeo.Size = New System.Drawing.Size(108, 15)
        Me.LblPregeo.TabIndex = 30
        Me.LblPregeo.Text = "Pregeo :"
        '
        'btn_prg_n
        '
        Me.btn_prg_n.BackColor = System.Drawing.Color.Black
        Me.btn_prg_n.ForeColor = System.Drawing.Color.White
        Me.btn_prg_n.Location = New System.Drawing.Point(17, 348)
        Me.btn_prg_n.Name = "btn_prg_n"
        Me.btn_prg_n.Size = New System.Drawing.Size(30, 30)
        Me.btn_prg_n.TabIndex = 31
        Me.btn_prg_n.Text = "N"
        Me.btn_prg_n.UseVisualStyleBackColor = False
        '
        'btn_prg_r
        '
        Me.btn_prg_r.BackColor = System.Drawing.Color.Red
        Me.btn_prg_r.Location = New System.Drawing.Point(53, 348)
        Me.btn_prg_r.Name = "btn_prg_r"
        Me.btn_prg_r.Size = New System.Drawing.Size(30, 30)
        Me.btn_prg_r.TabIndex = 32
        Me.btn_prg_r.Text = "R"
        Me.btn_prg_r.UseVisualStyleBackColor = False
        '
        'btn_prg_v
        '
        Me.btn_prg_v.BackColor = System.Drawing.Color.Lime
        Me.btn_prg_v.Location = New System.Drawing.Point(89, 348)
        Me.btn_prg_v.Name = "btn_prg_v"
        Me.btn_prg_v.Size = New System.Drawing.Size(30, 30)
        Me.btn_prg_v.TabIndex = 33
        Me.btn_prg_v.Text = "V"
        Me.btn_prg_v.UseVisualStyleBackColor = False
        '
        'btn_0
        '
        Me.btn_0.BackColor = System.Drawing.Color.Black
        Me.btn_0.ForeColor = System.Drawing.Color.White
        Me.btn_0.Location = New System.Drawing.Point(341, 238)
        Me.btn_0.Name = "btn_0"
        Me.btn_0.Size = New System.Drawing.Size(30, 30)
        Me.btn_0.TabIndex = 34
        Me.btn_0.UseVisualStyleBackColor = False
        '
        'btn_256
        '
        Me.btn_256.BackColor = System.Drawing.Color.White
        Me.btn_256.Location = New System.Drawing.Point(17, 348)
        Me.btn_256.Name = "btn_256"
        Me.btn_256.Size = New System.Drawing.Size(30, 30)
        Me.btn_256.TabIndex = 35
        Me.btn_256.UseVisualStyleBackColor = False
        '
        'btn_257
        '
        Me.btn_257.BackColor = System.Drawing.Color.White
        Me.btn_257.Location = New System.Drawing.Point(53, 348)
        Me.btn_257.Name = "btn_257"
        Me.btn_257.Size = New System.Drawing.Size(30, 30)
        Me.btn_257.TabIndex = 36
        Me.btn_257.UseVisualStyleBackColor = False
        '
        'btn_258
        '
        Me.btn_258.BackColor = System.Drawing.Color.White
        Me.btn_258.Location = New System.Drawing.Point(89, 348)
        Me.btn_258.Name = "btn_258"
        Me.btn_258.Size = New System.Drawing.Size(30, 30)
        Me.btn_258.TabIndex = 37
        Me.btn_258.UseVisualStyleBackColor = False
        '
        'btn_259
        '
        Me.btn_259.BackColor = System.Drawing.Color.White
        Me.btn_259.Location = New System.Drawing.Point(125, 348)
        Me.btn_259.Name = "btn_259"
        Me.btn_259.Size = New System.Drawing.Size(30, 30)
        Me.btn_259.TabIndex = 38
        Me.btn_259.UseVisualStyleBackColor = False
        '
        'btn_260
        '
        Me.btn_260.BackColor = System.Drawing.Color.White
        Me.btn_260.Location = New System.Drawing.Point(161, 348)
        Me.btn_260.Name = "btn_260"
        Me.btn_260.Size = New System.Drawing.Size(30, 30)
        Me.btn_260.TabIndex = 39
        Me.btn_260.UseVisualStyleBackColor = False
        '
        'btn_261
        '
        Me.btn_261.BackColor = System.Drawing.Color.White
        Me.btn_261.Location = New System.Drawing.Point(197, 348)
        Me.btn_261.Name = "btn_261"
        Me.btn_261.Size = New System.Drawing.Size(30, 30)
        Me.btn_261.TabIndex = 40
        Me.btn_261.UseVisualStyleBackColor = False
        '
        'lbl_sfondo
        '
        Me.lbl_sfondo.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_sfondo.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_sfondo.Location = New System.Drawing.Point(15, 330)
        Me.lbl_sfondo.Name = "lbl_sfondo"
        Me.lbl_sfondo.Size = New System.Drawing.Size(214, 15)
        Me.lbl_sfondo.TabIndex = 41
        Me.lbl_sfondo.Text = "Sfondo area di lavoro :"
        '
        'frm_colori
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ClientSize = New System.Drawing.Size(559, 397)
        Me.ControlBox = False
        Me.Controls.Add(Me.lbl_sfondo)
        Me.Controls.Add(Me.btn_261)
        Me.Controls.Add(Me.btn_260)
        Me.Controls.Add(Me.btn_259)
        Me.Controls.Add(Me.btn_258)
        Me.Controls.Add(Me.btn_257)
        Me.Controls.Add(Me.btn_256)
        Me.Controls.Add(Me.btn_0)
        Me.Controls.Add(Me.btn_prg_v)
        Me.Controls.Add(Me.btn_prg_r)
        Me.Controls.Add(Me.btn_prg_n)
        Me.Controls.Add(Me.LblPregeo)
        Me.Controls.Add(Me.btn_da_layer)
        Me.Controls.Add(Me.lbl_logici)
        Me.Controls.Add(Me.lbl_rgb)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.LblColSel)
        Me.Controls.Add(Me.BtnAnnulla)
        Me.Controls.Add(Me.BtnOk)
        Me.Controls.Add(Me.btn_255)
        Me.Controls.Add(Me.btn_254)
        Me.Controls.Add(Me.btn_253)
        Me.Controls.Add(Me.btn_252)
        Me.Controls.Add(Me.btn_251)
        Me.Controls.Add(Me.btn_250)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.btn_9)
        Me.Controls.Add(Me.btn_8)
        Me.Controls.Add(Me.btn_7)
        Me.Controls.Add(Me.btn_6)
        Me.Controls.Add(Me.btn_5)
        Me.Controls.Add(Me.btn_4)
        Me.Controls.Add(Me.btn_3)
        Me.Controls.Add(Me.btn_2)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btn_1)
        Me.Controls.Add(Me.PicColor)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frm_colori"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Seleziona colore"
        CType(Me.PicColor, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PicColor As System.Windows.Forms.PictureBox
    Friend WithEvents btn_1 As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btn_2 As System.Windows.Forms.Button
    Friend WithEvents btn_3 As System.Windows.Forms.Button
    Friend WithEvents btn_4 As System.Windows.Forms.Button
    Friend WithEvents btn_5 As System.Windows.Forms.Button
    Friend WithEvents btn_6 As System.Windows.Forms.Button
    Friend WithEvents btn_7 As System.Windows.Forms.Button
    Friend WithEvents btn_8 As System.Windows.Forms.Button
    Friend WithEvents btn_9 As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents btn_250 As System.Windows.Forms.Button
    Friend WithEvents btn_251 As System.Windows.Forms.Button
    Friend WithEvents btn_252 As System.Windows.Forms.Button
    Friend WithEvents btn_253 As System.Windows.Forms.Button
    Friend WithEvents btn_254 As System.Windows.Forms.Button
    Friend WithEvents btn_255 As System.Windows.Forms.Button
    Friend WithEvents BtnOk As System.Windows.Forms.Button
    Friend WithEvents BtnAnnulla As System.Windows.Forms.Button
    Friend WithEvents LblColSel As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lbl_rgb As System.Windows.Forms.Label
    Friend WithEvents lbl_logici As System.Windows.Forms.Label
    Friend WithEvents btn_da_layer As System.Windows.Forms.Button
    Friend WithEvents LblPregeo As System.Windows.Forms.Label
    Friend WithEvents btn_prg_n As System.Windows.Forms.Button
    Friend WithEvents btn_prg_r As System.Windows.Forms.Button
    Friend WithEvents btn_prg_v As System.Windows.Forms.Button
    Friend WithEvents btn_0 As System.Windows.Forms.Button
    Friend WithEvents btn_256 As System.Windows.Forms.Button
    Friend WithEvents btn_257 As System.Windows.Forms.Button
    Friend WithEvents btn_258 As System.Windows.Forms.Button
    Friend WithEvents btn_259 As System.Windows.Forms.Button
    Friend WithEvents btn_260 As System.Windows.Forms.Button
    Friend WithEvents btn_261 As System.Windows.Forms.Button
    Friend WithEvents lbl_sfondo As System.Windows.Forms.Label
End Class

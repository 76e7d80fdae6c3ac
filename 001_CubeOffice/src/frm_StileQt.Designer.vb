<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_StileQt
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_StileQt))
        Me.PicAnte = New System.Windows.Forms.PictureBox()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabLinee = New System.Windows.Forms.TabPage()
        Me.txt_DimSimb = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.ListSimboli = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ListSopprimi = New System.Windows.Forms.ComboBox()
        Me.txt_offset2 = New System.Windows.Forms.TextBox()
        Me.txt_offset1 = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TabTesto = New System.Windows.Forms.TabPage()
        Me.txt_Suffix = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.txt_Prefix = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.ListPrecDec = New System.Windows.Forms.ComboBox()
        Me.txt_DimFont = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.ListPosiz = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.ListFont = New System.Windows.Forms.ComboBox()
        Me.TabQtAltim = New System.Windows.Forms.TabPage()
        Me.TxtDimSimbAltim = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.OpSimbAlti4 = New System.Windows.Forms.RadioButton()
        Me.OpSimbAlti3 = New System.Windows.Forms.RadioButton()
        Me.OpSimbAlti2 = New System.Windows.Forms.RadioButton()
        Me.OpSimbAlti1 = New System.Windows.Forms.RadioButton()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.OpSimbAlti0 = New System.Windows.Forms.RadioButton()
        Me.btn_annulla = New System.Windows.Forms.Button()
        Me.btn_sel = New System.Windows.Forms.Button()
        CType(Me.PicAnte, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl1.SuspendLayout()
        Me.TabLinee.SuspendLayout()
        Me.TabTesto.SuspendLayout()
        Me.TabQtAltim.SuspendLayout()
        Me.SuspendLayout()
        '
        'PicAnte
        '
        Me.PicAnte.BackColor = System.Drawing.Color.Black
        Me.PicAnte.Location = New System.Drawing.Point(310, 12)
        Me.PicAnte.Name = "PicAnte"
        Me.PicAnte.Size = New System.Drawing.Size(250, 250)
        Me.PicAnte.TabIndex = 0
        Me.PicAnte.TabStop = False
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabLinee)
        Me.TabControl1.Controls.Add(Me.TabTesto)
        Me.TabControl1.Controls.Add(Me.TabQtAltim)
        Me.TabControl1.Location = New System.Drawing.Point(12, 12)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(292, 250)
        Me.TabControl1.TabIndex = 1
        '
        'TabLinee
        '
        Me.TabLinee.Controls.Add(Me.txt_DimSimb)
        Me.TabLinee.Controls.Add(Me.Label5)
        Me.TabLinee.Controls.Add(Me.ListSimboli)
        Me.TabLinee.Controls.Add(Me.Label4)
        Me.TabLinee.Controls.Add(Me.Label1)
        Me.TabLinee.Controls.Add(Me.ListSopprimi)
        Me.TabLinee.Controls.Add(Me.txt_offset2)
        Me.TabLinee.Controls.Add(Me.txt_offset1)
        Me.TabLinee.Controls.Add(Me.Label3)
        Me.TabLinee.Controls.Add(Me.Label2)
        Me.TabLinee.Location = New System.Drawing.Point(4, 22)
        Me.TabLinee.Name = "TabLinee"
        Me.TabLinee.Padding = New System.Windows.Forms.Padding(3)
        Me.TabLinee.Size = New System.Drawing.Size(284, 224)
        Me.TabLinee.TabIndex = 0
        Me.TabLinee.Text = "Linee e frecce"
        Me.TabLinee.UseVisualStyleBackColor = True
        '
        'txt_DimSimb
        '
        Me.txt_DimSimb.Location = New System.Drawing.Point(135, 113)
        Me.txt_DimSimb.Name = "txt_DimSimb"
        Me.txt_DimSimb.Size = New System.Drawing.Size(143, 20)
        Me.txt_DimSimb.TabIndex = 27
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(6, 116)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(109, 13)
        Me.Label5.TabIndex = 26
        Me.Label5.Text = "Dimensione simbolo ="
        '
        'ListSimboli
        '
        Me.ListSimboli.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ListSimboli.FormattingEnabled = True
        Me.ListSimboli.Location = New System.Drawing.Point(135, 86)
        Me.ListSimboli.Name = "ListSimboli"
        Me.ListSimboli.Size = New System.Drawing.Size(143, 21)
        Me.ListSimboli.TabIndex = 25
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(6, 89)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(119, 13)
        Me.Label4.TabIndex = 24
        Me.Label4.Text = "Simbolo linea di quota ="
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 62)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(78, 13)
        Me.Label1.TabIndex = 23
        Me.Label1.Text = "Sopprimi linea :"
        '
        'ListSopprimi
        '
        Me.ListSopprimi.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ListSopprimi.FormattingEnabled = True
        Me.ListSopprimi.Location = New System.Drawing.Point(135, 59)
        Me.ListSopprimi.Name = "ListSopprimi"
        Me.ListSopprimi.Size = New System.Drawing.Size(143, 21)
        Me.ListSopprimi.TabIndex = 22
        '
        'txt_offset2
        '
        Me.txt_offset2.Location = New System.Drawing.Point(135, 33)
        Me.txt_offset2.Name = "txt_offset2"
        Me.txt_offset2.Size = New System.Drawing.Size(143, 20)
        Me.txt_offset2.TabIndex = 21
        '
        'txt_offset1
        '
        Me.txt_offset1.Location = New System.Drawing.Point(135, 7)
        Me.txt_offset1.Name = "txt_offset1"
        Me.txt_offset1.Size = New System.Drawing.Size(143, 20)
        Me.txt_offset1.TabIndex = 20
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(6, 36)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(123, 13)
        Me.Label3.TabIndex = 19
        Me.Label3.Text = "Estensione linea quota ="
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 10)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(97, 13)
        Me.Label2.TabIndex = 18
        Me.Label2.Text = "OffSet inizio linea ="
        '
        'TabTesto
        '
        Me.TabTesto.Controls.Add(Me.txt_Suffix)
        Me.TabTesto.Controls.Add(Me.Label11)
        Me.TabTesto.Controls.Add(Me.txt_Prefix)
        Me.TabTesto.Controls.Add(Me.Label10)
        Me.TabTesto.Controls.Add(Me.Label9)
        Me.TabTesto.Controls.Add(Me.ListPrecDec)
        Me.TabTesto.Controls.Add(Me.txt_DimFont)
        Me.TabTesto.Controls.Add(Me.Label8)
        Me.TabTesto.Controls.Add(Me.Label7)
        Me.TabTesto.Controls.Add(Me.ListPosiz)
        Me.TabTesto.Controls.Add(Me.Label6)
        Me.TabTesto.Controls.Add(Me.ListFont)
        Me.TabTesto.Location = New System.Drawing.Point(4, 22)
        Me.TabTesto.Name = "TabTesto"
        Me.TabTesto.Padding = New System.Windows.Forms.Padding(3)
        Me.TabTesto.Size = New System.Drawing.Size(284, 224)
        Me.TabTesto.TabIndex = 1
        Me.TabTesto.Text = "Testo"
        Me.TabTesto.UseVisualStyleBackColor = True
        '
        'txt_Suffix
        '
        Me.txt_Suffix.Location = New System.Drawing.Point(124, 139)
        Me.txt_Suffix.Name = "txt_Suffix"
        Me.txt_Suffix.Size = New System.Drawing.Size(154, 20)
        Me.txt_Suffix.TabIndex = 29
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(6, 142)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(79, 13)
        Me.Label11.TabIndex = 28
        Me.Label11.Text = "Suffisso testo ="
        '
        'txt_Prefix
        '
        Me.txt_Prefix.Location = New System.Drawing.Point(124, 113)
        Me.txt_Prefix.Name = "txt_Prefix"
        Me.txt_Prefix.Size = New System.Drawing.Size(154, 20)
        Me.txt_Prefix.TabIndex = 27
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(6, 116)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(79, 13)
        Me.Label10.TabIndex = 26
        Me.Label10.Text = "Prefisso testo ="
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(6, 89)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(110, 13)
        Me.Label9.TabIndex = 25
        Me.Label9.Text = "Precisione decimale ="
        '
        'ListPrecDec
        '
        Me.ListPrecDec.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ListPrecDec.FormattingEnabled = True
        Me.ListPrecDec.Location = New System.Drawing.Point(124, 86)
        Me.ListPrecDec.Name = "ListPrecDec"
        Me.ListPrecDec.Size = New System.Drawing.Size(154, 21)
        Me.ListPrecDec.TabIndex = 24
        '
        'txt_DimFont
        '
        Me.txt_DimFont.Location = New System.Drawing.Point(124, 33)
        Me.txt_DimFont.Name = "txt_DimFont"
        Me.txt_DimFont.Size = New System.Drawing.Size(154, 20)
        Me.txt_DimFont.TabIndex = 23
        Me.txt_DimFont.Text = "2"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(6, 36)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(107, 13)
        Me.Label8.TabIndex = 22
        Me.Label8.Text = "Dim. carattere (mm) ="
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(6, 62)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(87, 13)
        Me.Label7.TabIndex = 21
        Me.Label7.Text = "Posizione testo ="
        '
        'ListPosiz
        '
        Me.ListPosiz.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ListPosiz.FormattingEnabled = True
        Me.ListPosiz.Location = New System.Drawing.Point(124, 59)
        Me.ListPosiz.Name = "ListPosiz"
        Me.ListPosiz.Size = New System.Drawing.Size(154, 21)
        Me.ListPosiz.TabIndex = 20
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(6, 10)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(112, 13)
        Me.Label6.TabIndex = 19
        Me.Label6.Text = "Tipo carattere (Font) ="
        '
        'ListFont
        '
        Me.ListFont.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ListFont.FormattingEnabled = True
        Me.ListFont.Location = New System.Drawing.Point(124, 6)
        Me.ListFont.Name = "ListFont"
        Me.ListFont.Size = New System.Drawing.Size(154, 21)
        Me.ListFont.TabIndex = 0
        '
        'TabQtAltim
        '
        Me.TabQtAltim.Controls.Add(Me.TxtDimSimbAltim)
        Me.TabQtAltim.Controls.Add(Me.Label13)
        Me.TabQtAltim.Controls.Add(Me.OpSimbAlti4)
        Me.TabQtAltim.Controls.Add(Me.OpSimbAlti3)
        Me.TabQtAltim.Controls.Add(Me.OpSimbAlti2)
        Me.TabQtAltim.Controls.Add(Me.OpSimbAlti1)
        Me.TabQtAltim.Controls.Add(Me.Label12)
        Me.TabQtAltim.Controls.Add(Me.OpSimbAlti0)
        Me.TabQtAltim.Location = New System.Drawing.Point(4, 22)
        Me.TabQtAltim.Name = "TabQtAltim"
        Me.TabQtAltim.Padding = New System.Windows.Forms.Padding(3)
        Me.TabQtAltim.Size = New System.Drawing.Size(284, 224)
        Me.TabQtAltim.TabIndex = 2
        Me.TabQtAltim.Text = "Quote altimetriche"
        Me.TabQtAltim.UseVisualStyleBackColor = True
        '
        'TxtDimSimbAltim
        '
        Me.TxtDimSimbAltim.Location = New System.Drawing.Point(124, 152)
        Me.TxtDimSimbAltim.Name = "TxtDimSimbAltim"
        Me.TxtDimSimbAltim.Size = New System.Drawing.Size(154, 20)
        Me.TxtDimSimbAltim.TabIndex = 29
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(6, 155)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(109, 13)
        Me.Label13.TabIndex = 28
        Me.Label13.Text = "Dimensione simbolo ="
        '
        'OpSimbAlti4
        '
        Me.OpSimbAlti4.Image = CType(resources.GetObject("OpSimbAlti4.Image"), System.Drawing.Image)
        Me.OpSimbAlti4.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.OpSimbAlti4.Location = New System.Drawing.Point(9, 126)
        Me.OpSimbAlti4.Name = "OpSimbAlti4"
        Me.OpSimbAlti4.Size = New System.Drawing.Size(152, 20)
        Me.OpSimbAlti4.TabIndex = 27
        Me.OpSimbAlti4.Text = "Cerchio con campitura"
        Me.OpSimbAlti4.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.OpSimbAlti4.UseVisualStyleBackColor = True
        '
        'OpSimbAlti3
        '
        Me.OpSimbAlti3.Image = CType(resources.GetObject("OpSimbAlti3.Image"), System.Drawing.Image)
        Me.OpSimbAlti3.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.OpSimbAlti3.Location = New System.Drawing.Point(9, 102)
        Me.OpSimbAlti3.Name = "OpSimbAlti3"
        Me.OpSimbAlti3.Size = New System.Drawing.Size(127, 20)
        Me.OpSimbAlti3.TabIndex = 26
        Me.OpSimbAlti3.Text = "Cerchio semplice"
        Me.OpSimbAlti3.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.OpSimbAlti3.UseVisualStyleBackColor = True
        '
        'OpSimbAlti2
        '
        Me.OpSimbAlti2.Image = CType(resources.GetObject("OpSimbAlti2.Image"), System.Drawing.Image)
        Me.OpSimbAlti2.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.OpSimbAlti2.Location = New System.Drawing.Point(9, 78)
        Me.OpSimbAlti2.Name = "OpSimbAlti2"
        Me.OpSimbAlti2.Size = New System.Drawing.Size(152, 20)
        Me.OpSimbAlti2.TabIndex = 25
        Me.OpSimbAlti2.Text = "Freccia con campitura"
        Me.OpSimbAlti2.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.OpSimbAlti2.UseVisualStyleBackColor = True
        '
        'OpSimbAlti1
        '
        Me.OpSimbAlti1.Checked = True
        Me.OpSimbAlti1.Image = CType(resources.GetObject("OpSimbAlti1.Image"), System.Drawing.Image)
        Me.OpSimbAlti1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.OpSimbAlti1.Location = New System.Drawing.Point(9, 54)
        Me.OpSimbAlti1.Name = "OpSimbAlti1"
        Me.OpSimbAlti1.Size = New System.Drawing.Size(127, 20)
        Me.OpSimbAlti1.TabIndex = 24
        Me.OpSimbAlti1.TabStop = True
        Me.OpSimbAlti1.Text = "Freccia semplice"
        Me.OpSimbAlti1.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.OpSimbAlti1.UseVisualStyleBackColor = True
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(6, 10)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(130, 13)
        Me.Label12.TabIndex = 23
        Me.Label12.Text = "Simbolo quota altimetrica :"
        '
        'OpSimbAlti0
        '
        Me.OpSimbAlti0.Image = CType(resources.GetObject("OpSimbAlti0.Image"), System.Drawing.Image)
        Me.OpSimbAlti0.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.OpSimbAlti0.Location = New System.Drawing.Point(9, 30)
        Me.OpSimbAlti0.Name = "OpSimbAlti0"
        Me.OpSimbAlti0.Size = New System.Drawing.Size(104, 20)
        Me.OpSimbAlti0.TabIndex = 0
        Me.OpSimbAlti0.Text = "Nessuno"
        Me.OpSimbAlti0.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.OpSimbAlti0.UseVisualStyleBackColor = True
        '
        'btn_annulla
        '
        Me.btn_annulla.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btn_annulla.Image = CType(resources.GetObject("btn_annulla.Image"), System.Drawing.Image)
        Me.btn_annulla.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_annulla.Location = New System.Drawing.Point(440, 268)
        Me.btn_annulla.Name = "btn_annulla"
        Me.btn_annulla.Size = New System.Drawing.Size(120, 40)
        Me.btn_annulla.TabIndex = 60
        Me.btn_annulla.Text = "&Annulla"
        Me.btn_annulla.UseVisualStyleBackColor = True
        '
        'btn_sel
        '
        Me.btn_sel.Image = CType(resources.GetObject("btn_sel.Image"), System.Drawing.Image)
        Me.btn_sel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_sel.Location = New System.Drawing.Point(310, 268)
        Me.btn_sel.Name = "btn_sel"
        Me.btn_sel.Size = New System.Drawing.Size(120, 40)
        Me.btn_sel.TabIndex = 59
        Me.btn_sel.Text = "&Conferma"
        Me.btn_sel.UseVisualStyleBackColor = True
        '
        'frm_StileQt
        '
        Me.AcceptButton = Me.btn_sel
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btn_annulla
        Me.ClientSize = New System.Drawing.Size(583, 333)
        Me.ControlBox = False
        Me.Controls.Add(Me.btn_annulla)
        Me.Controls.Add(Me.btn_sel)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.PicAnte)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "frm_StileQt"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Imposta stile di quotatura"
        CType(Me.PicAnte, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl1.ResumeLayout(False)
        Me.TabLinee.ResumeLayout(False)
        Me.TabLinee.PerformLayout()
        Me.TabTesto.ResumeLayout(False)
        Me.TabTesto.PerformLayout()
        Me.TabQtAltim.ResumeLayout(False)
        Me.TabQtAltim.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PicAnte As System.Windows.Forms.PictureBox
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabLinee As System.Windows.Forms.TabPage
    Friend WithEvents TabTesto As System.Windows.Forms.TabPage
    Friend WithEvents txt_offset2 As System.Windows.Forms.TextBox
    Friend WithEvents txt_offset1 As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btn_annulla As System.Windows.Forms.Button
    Friend WithEvents btn_sel As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ListSopprimi As System.Windows.Forms.ComboBox
    Friend WithEvents txt_DimSimb As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents ListSimboli As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txt_DimFont As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents ListPosiz As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents ListFont As System.Windows.Forms.ComboBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents ListPrecDec As System.Windows.Forms.ComboBox
    Friend WithEvents txt_Suffix As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents txt_Prefix As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents TabQtAltim As System.Windows.Forms.TabPage
    Friend WithEvents OpSimbAlti1 As System.Windows.Forms.RadioButton
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents OpSimbAlti0 As System.Windows.Forms.RadioButton
    Friend WithEvents OpSimbAlti3 As System.Windows.Forms.RadioButton
    Friend WithEvents OpSimbAlti2 As System.Windows.Forms.RadioButton
    Friend WithEvents OpSimbAlti4 As System.Windows.Forms.RadioButton
    Friend WithEvents TxtDimSimbAltim As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Frm_EsportaCoordinateLibretto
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_EsportaCoordinateLibretto))
        Me.lbl_istruz = New System.Windows.Forms.Label
        Me.LabelFile = New System.Windows.Forms.Label
        Me.btnSelFile = New System.Windows.Forms.Button
        Me.txt_file = New System.Windows.Forms.TextBox
        Me.lst_coordinate = New System.Windows.Forms.ListBox
        Me.btnAnnulla = New System.Windows.Forms.Button
        Me.btnAvanti = New System.Windows.Forms.Button
        Me.btnCopiaUSB = New System.Windows.Forms.Button
        Me.ListBoxRiserva = New System.Windows.Forms.ListBox
        Me.ListBoxCopia = New System.Windows.Forms.ListBox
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
        Me.lbl_istruz.Size = New System.Drawing.Size(187, 15)
        Me.lbl_istruz.TabIndex = 39
        Me.lbl_istruz.Text = "Esportazione file coordinate"
        '
        'LabelFile
        '
        Me.LabelFile.AutoSize = True
        Me.LabelFile.Location = New System.Drawing.Point(23, 68)
        Me.LabelFile.Name = "LabelFile"
        Me.LabelFile.Size = New System.Drawing.Size(169, 13)
        Me.LabelFile.TabIndex = 51
        Me.LabelFile.Text = "Nome e percorso del file da creare"
        '
        'btnSelFile
        '
        Me.btnSelFile.Location = New System.Drawing.Point(646, 81)
        Me.btnSelFile.Name = "btnSelFile"
        Me.btnSelFile.Size = New System.Drawing.Size(45, 25)
        Me.btnSelFile.TabIndex = 50
        Me.btnSelFile.Text = ". . ."
        Me.btnSelFile.UseVisualStyleBackColor = True
        '
        'txt_file
        '
        Me.txt_file.Location = New System.Drawing.Point(23, 84)
        Me.txt_file.Name = "txt_file"
        Me.txt_file.ReadOnly = True
        Me.txt_file.Size = New System.Drawing.Size(617, 20)
        Me.txt_file.TabIndex = 49
        '
        'lst_coordinate
        '
        Me.lst_coordinate.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lst_coordinate.FormattingEnabled = True
        Me.lst_coordinate.HorizontalScrollbar = True
        Me.lst_coordinate.ItemHeight = 14
        Me.lst_coordinate.Location = New System.Drawing.Point(23, 112)
        Me.lst_coordinate.Name = "lst_coordinate"
        Me.lst_coordinate.Size = New System.Drawing.Size(668, 312)
        Me.lst_coordinate.TabIndex = 52
        '
        'btnAnnulla
        '
        Me.btnAnnulla.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnAnnulla.Image = CType(resources.GetObject("btnAnnulla.Image"), System.Drawing.Image)
        Me.btnAnnulla.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnAnnulla.Location = New System.Drawing.Point(541, 441)
        Me.btnAnnulla.Name = "btnAnnulla"
        Me.btnAnnulla.Size = New System.Drawing.Size(150, 40)
        Me.btnAnnulla.TabIndex = 56
        Me.btnAnnulla.Text = "A&nnulla"
        Me.btnAnnulla.UseVisualStyleBackColor = True
        '
        'btnAvanti
        '
        Me.btnAvanti.Image = CType(resources.GetObject("btnAvanti.Image"), System.Drawing.Image)
        Me.btnAvanti.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnAvanti.Location = New System.Drawing.Point(385, 441)
        Me.btnAvanti.Name = "btnAvanti"
        Me.btnAvanti.Size = New System.Drawing.Size(150, 40)
        Me.btnAvanti.TabIndex = 55
        Me.btnAvanti.Text = "&Conferma"
        Me.btnAvanti.UseVisualStyleBackColor = True
        '
        'btnCopiaUSB
        '
        Me.btnCopiaUSB.Image = CType(resources.GetObject("btnCopiaUSB.Image"), System.Drawing.Image)
        Me.btnCopiaUSB.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnCopiaUSB.Location = New System.Drawing.Point(23, 439)
        Me.btnCopiaUSB.Name = "btnCopiaUSB"
        Me.btnCopiaUSB.Size = New System.Drawing.Size(150, 40)
        Me.btnCopiaUSB.TabIndex = 58
        Me.btnCopiaUSB.Text = "&Copia USB"
        Me.btnCopiaUSB.UseVisualStyleBackColor = True
        '
        'ListBoxRiserva
        '
        Me.ListBoxRiserva.FormattingEnabled = True
        Me.ListBoxRiserva.Location = New System.Drawing.Point(228, 456)
        Me.ListBoxRiserva.Name = "ListBoxRiserva"
        Me.ListBoxRiserva.Size = New System.Drawing.Size(63, 17)
        Me.ListBoxRiserva.TabIndex = 59
        Me.ListBoxRiserva.Visible = False
        '
        'ListBoxCopia
        '
        Me.ListBoxCopia.FormattingEnabled = True
        Me.ListBoxCopia.Location = New System.Drawing.Point(297, 439)
        Me.ListBoxCopia.Name = "ListBoxCopia"
        Me.ListBoxCopia.Size = New System.Drawing.Size(63, 17)
        Me.ListBoxCopia.TabIndex = 60
        Me.ListBoxCopia.Visible = False
        '
        'Frm_EsportaCoordinateLibretto
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(708, 491)
        Me.ControlBox = False
        Me.Controls.Add(Me.ListBoxCopia)
        Me.Controls.Add(Me.ListBoxRiserva)
        Me.Controls.Add(Me.btnCopiaUSB)
        Me.Controls.Add(Me.btnAnnulla)
        Me.Controls.Add(Me.btnAvanti)
        Me.Controls.Add(Me.lst_coordinate)
        Me.Controls.Add(Me.LabelFile)
        Me.Controls.Add(Me.btnSelFile)
        Me.Controls.Add(Me.txt_file)
        Me.Controls.Add(Me.lbl_istruz)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Frm_EsportaCoordinateLibretto"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Esporta coordinate"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lbl_istruz As System.Windows.Forms.Label
    Friend WithEvents LabelFile As System.Windows.Forms.Label
    Friend WithEvents btnSelFile As System.Windows.Forms.Button
    Friend WithEvents txt_file As System.Windows.Forms.TextBox
    Friend WithEvents lst_coordinate As System.Windows.Forms.ListBox
    Friend WithEvents btnAnnulla As System.Windows.Forms.Button
    Friend WithEvents btnAvanti As System.Windows.Forms.Button
    Friend WithEvents btnCopiaUSB As System.Windows.Forms.Button
    Friend WithEvents ListBoxRiserva As System.Windows.Forms.ListBox
    Friend WithEvents ListBoxCopia As System.Windows.Forms.ListBox
End Class

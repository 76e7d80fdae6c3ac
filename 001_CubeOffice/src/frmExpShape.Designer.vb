<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmExpShape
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

    'Richiesto da Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmExpShape))
        Me.lbl_istruz = New System.Windows.Forms.Label()
        Me.Box0 = New System.Windows.Forms.GroupBox()
        Me.CheckBoxLatLon = New System.Windows.Forms.CheckBox()
        Me.GroupBoxShape = New System.Windows.Forms.GroupBox()
        Me.ListaShape = New System.Windows.Forms.ListBox()
        Me.CheckBoxQuote = New System.Windows.Forms.CheckBox()
        Me.GroupBoxDB = New System.Windows.Forms.GroupBox()
        Me.CheckBoxFotografie = New System.Windows.Forms.CheckBox()
        Me.CheckBoxSchede = New System.Windows.Forms.CheckBox()
        Me.CheckBoxDatiMisura = New System.Windows.Forms.CheckBox()
        Me.CheckBoxElementiGrafici = New System.Windows.Forms.CheckBox()
        Me.LabelText = New System.Windows.Forms.Label()
        Me.ButtonFile = New System.Windows.Forms.Button()
        Me.txt_file = New System.Windows.Forms.TextBox()
        Me.btnAvanti = New System.Windows.Forms.Button()
        Me.btnAnnulla = New System.Windows.Forms.Button()
        Me.Box0.SuspendLayout()
        Me.GroupBoxShape.SuspendLayout()
        Me.GroupBoxDB.SuspendLayout()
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
        Me.lbl_istruz.Size = New System.Drawing.Size(180, 15)
        Me.lbl_istruz.TabIndex = 55
        Me.lbl_istruz.Text = "Esportazione in file SHAPE"
        '
        'Box0
        '
        Me.Box0.Controls.Add(Me.CheckBoxLatLon)
        Me.Box0.Controls.Add(Me.GroupBoxShape)
        Me.Box0.Controls.Add(Me.CheckBoxQuote)
        Me.Box0.Controls.Add(Me.GroupBoxDB)
        Me.Box0.Controls.Add(Me.LabelText)
        Me.Box0.Controls.Add(Me.ButtonFile)
        Me.Box0.Controls.Add(Me.txt_file)
        Me.Box0.Location = New System.Drawing.Point(14, 67)
        Me.Box0.Name = "Box0"
        Me.Box0.Size = New System.Drawing.Size(680, 327)
        Me.Box0.TabIndex = 61
        Me.Box0.TabStop = False
        '
        'CheckBoxLatLon
        '
        Me.CheckBoxLatLon.AutoSize = True
        Me.CheckBoxLatLon.Location = New System.Drawing.Point(6, 88)
        Me.CheckBoxLatLon.Name = "CheckBoxLatLon"
        Me.CheckBoxLatLon.Size = New System.Drawing.Size(239, 17)
        Me.CheckBoxLatLon.TabIndex = 31
        Me.CheckBoxLatLon.Text = "Esporta in coordinate geografiche (solo punti)"
        Me.CheckBoxLatLon.UseVisualStyleBackColor = True
        '
        'GroupBoxShape
        '
        Me.GroupBoxShape.Controls.Add(Me.ListaShape)
        Me.GroupBoxShape.Location = New System.Drawing.Point(6, 120)
        Me.GroupBoxShape.Name = "GroupBoxShape"
        Me.GroupBoxShape.Size = New System.Drawing.Size(401, 197)
        Me.GroupBoxShape.TabIndex = 30
        Me.GroupBoxShape.TabStop = False
        Me.GroupBoxShape.Text = "File SHAPE da creare (file con neme uguale saranno sovrascritti)"
        '
        'ListaShape
        '
        Me.ListaShape.FormattingEnabled = True
        Me.ListaShape.Location = New System.Drawing.Point(0, 19)
        Me.ListaShape.Name = "ListaShape"
        Me.ListaShape.Size = New System.Drawing.Size(395, 173)
        Me.ListaShape.TabIndex = 0
        '
        'CheckBoxQuote
        '
        Me.CheckBoxQuote.AutoSize = True
        Me.CheckBoxQuote.Location = New System.Drawing.Point(434, 88)
        Me.CheckBoxQuote.Name = "CheckBoxQuote"
        Me.CheckBoxQuote.Size = New System.Drawing.Size(108, 17)
        Me.CheckBoxQuote.TabIndex = 29
        Me.CheckBoxQuote.Text = "Trasferisce quote"
        Me.CheckBoxQuote.UseVisualStyleBackColor = True
        '
        'GroupBoxDB
        '
        Me.GroupBoxDB.Controls.Add(Me.CheckBoxFotografie)
        Me.GroupBoxDB.Controls.Add(Me.CheckBoxSchede)
        Me.GroupBoxDB.Controls.Add(Me.CheckBoxDatiMisura)
        Me.GroupBoxDB.Controls.Add(Me.CheckBoxElementiGrafici)
        Me.GroupBoxDB.Location = New System.Drawing.Point(413, 122)
        Me.GroupBoxDB.Name = "GroupBoxDB"
        Me.GroupBoxDB.Size = New System.Drawing.Size(261, 199)
        Me.GroupBoxDB.TabIndex = 28
        Me.GroupBoxDB.TabStop = False
        Me.GroupBoxDB.Text = "Elementi da trasferire nel file DBF"
        '
        'CheckBoxFotografie
        '
        Me.CheckBoxFotografie.AutoSize = True
        Me.CheckBoxFotografie.Location = New System.Drawing.Point(21, 151)
        Me.CheckBoxFotografie.Name = "CheckBoxFotografie"
        Me.CheckBoxFotografie.Size = New System.Drawing.Size(73, 17)
        Me.CheckBoxFotografie.TabIndex = 30
        Me.CheckBoxFotografie.Text = "Fotografie"
        Me.CheckBoxFotografie.UseVisualStyleBackColor = True
        '
        'CheckBoxSchede
        '
        Me.CheckBoxSchede.AutoSize = True
        Me.CheckBoxSchede.Location = New System.Drawing.Point(21, 112)
        Me.CheckBoxSchede.Name = "CheckBoxSchede"
        Me.CheckBoxSchede.Size = New System.Drawing.Size(116, 17)
        Me.CheckBoxSchede.TabIndex = 29
        Me.CheckBoxSchede.Text = "Schede Data Base"
        Me.CheckBoxSchede.UseVisualStyleBackColor = True
        '
        'CheckBoxDatiMisura
        '
        Me.CheckBoxDatiMisura.AutoSize = True
        Me.CheckBoxDatiMisura.Location = New System.Drawing.Point(21, 72)
        Me.CheckBoxDatiMisura.Name = "CheckBoxDatiMisura"
        Me.CheckBoxDatiMisura.Size = New System.Drawing.Size(234, 17)
        Me.CheckBoxDatiMisura.TabIndex = 28
        Me.CheckBoxDatiMisura.Text = "Dati misura GPS / Libretto campagna (punti)"
        Me.CheckBoxDatiMisura.UseVisualStyleBackColor = True
        '
        'CheckBoxElementiGrafici
        '
        Me.CheckBoxElementiGrafici.AutoSize = True
        Me.CheckBoxElementiGrafici.Location = New System.Drawing.Point(21, 39)
        Me.CheckBoxElementiGrafici.Name = "CheckBoxElementiGrafici"
        Me.CheckBoxElementiGrafici.Size = New System.Drawing.Size(129, 17)
        Me.CheckBoxElementiGrafici.TabIndex = 27
        Me.CheckBoxElementiGrafici.Text = "Elementi grafici (punti)"
        Me.CheckBoxElementiGrafici.UseVisualStyleBackColor = True
        '
        'LabelText
        '
        Me.LabelText.AutoSize = True
        Me.LabelText.Location = New System.Drawing.Point(6, 32)
        Me.LabelText.Name = "LabelText"
        Me.LabelText.Size = New System.Drawing.Size(208, 13)
        Me.LabelText.TabIndex = 4
        Me.LabelText.Text = "Nome e percorso del file SHAPE da creare"
        '
        'ButtonFile
        '
        Me.ButtonFile.Location = New System.Drawing.Point(629, 45)
        Me.ButtonFile.Name = "ButtonFile"
        Me.ButtonFile.Size = New System.Drawing.Size(45, 25)
        Me.ButtonFile.TabIndex = 1
        Me.ButtonFile.Text = ". . ."
        Me.ButtonFile.UseVisualStyleBackColor = True
        '
        'txt_file
        '
        Me.txt_file.Location = New System.Drawing.Point(6, 48)
        Me.txt_file.Name = "txt_file"
        Me.txt_file.ReadOnly = True
        Me.txt_file.Size = New System.Drawing.Size(617, 20)
        Me.txt_file.TabIndex = 0
        '
        'btnAvanti
        '
        Me.btnAvanti.Image = CType(resources.GetObject("btnAvanti.Image"), System.Drawing.Image)
        Me.btnAvanti.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnAvanti.Location = New System.Drawing.Point(376, 422)
        Me.btnAvanti.Name = "btnAvanti"
        Me.btnAvanti.Size = New System.Drawing.Size(150, 40)
        Me.btnAvanti.TabIndex = 59
        Me.btnAvanti.Text = "&Procede"
        Me.btnAvanti.UseVisualStyleBackColor = True
        '
        'btnAnnulla
        '
        Me.btnAnnulla.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnAnnulla.Image = CType(resources.GetObject("btnAnnulla.Image"), System.Drawing.Image)
        Me.btnAnnulla.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnAnnulla.Location = New System.Drawing.Point(541, 422)
        Me.btnAnnulla.Name = "btnAnnulla"
        Me.btnAnnulla.Size = New System.Drawing.Size(150, 40)
        Me.btnAnnulla.TabIndex = 60
        Me.btnAnnulla.Text = "A&nnulla"
        Me.btnAnnulla.UseVisualStyleBackColor = True
        '
        'frmExpShape
        '
        Me.AcceptButton = Me.btnAvanti
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnAnnulla
        Me.ClientSize = New System.Drawing.Size(708, 491)
        Me.ControlBox = False
        Me.Controls.Add(Me.Box0)
        Me.Controls.Add(Me.btnAnnulla)
        Me.Controls.Add(Me.btnAvanti)
        Me.Controls.Add(Me.lbl_istruz)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmExpShape"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Export Shape"
        Me.Box0.ResumeLayout(False)
        Me.Box0.PerformLayout()
        Me.GroupBoxShape.ResumeLayout(False)
        Me.GroupBoxDB.ResumeLayout(False)
        Me.GroupBoxDB.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lbl_istruz As System.Windows.Forms.Label
    Friend WithEvents Box0 As System.Windows.Forms.GroupBox
    Friend WithEvents CheckBoxElementiGrafici As System.Windows.Forms.CheckBox
    Friend WithEvents LabelText As System.Windows.Forms.Label
    Friend WithEvents ButtonFile As System.Windows.Forms.Button
    Friend WithEvents txt_file As System.Windows.Forms.TextBox
    Friend WithEvents GroupBoxDB As System.Windows.Forms.GroupBox
    Friend WithEvents CheckBoxFotografie As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxSchede As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxDatiMisura As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxQuote As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBoxShape As System.Windows.Forms.GroupBox
    Friend WithEvents ListaShape As System.Windows.Forms.ListBox
    Friend WithEvents CheckBoxLatLon As System.Windows.Forms.CheckBox
    Friend WithEvents btnAvanti As System.Windows.Forms.Button
    Friend WithEvents btnAnnulla As System.Windows.Forms.Button
End Class

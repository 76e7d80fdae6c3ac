<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmExpGoogle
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmExpGoogle))
        Me.lbl_istruz = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.btnSelFile = New System.Windows.Forms.Button()
        Me.txt_file = New System.Windows.Forms.TextBox()
        Me.btnAnnulla = New System.Windows.Forms.Button()
        Me.btnAvanti = New System.Windows.Forms.Button()
        Me.CheckBoxGPS = New System.Windows.Forms.CheckBox()
        Me.CheckBoxFotografie = New System.Windows.Forms.CheckBox()
        Me.CheckBoxDB = New System.Windows.Forms.CheckBox()
        Me.CheckBoxCAD = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'lbl_istruz
        '
        Me.lbl_istruz.BackColor = System.Drawing.Color.Transparent
        Me.lbl_istruz.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_istruz.ForeColor = System.Drawing.SystemColors.GrayText
        Me.lbl_istruz.Location = New System.Drawing.Point(65, 17)
        Me.lbl_istruz.Name = "lbl_istruz"
        Me.lbl_istruz.Size = New System.Drawing.Size(629, 15)
        Me.lbl_istruz.TabIndex = 11
        Me.lbl_istruz.Text = "File exportazione KMZ"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(25, 105)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(195, 13)
        Me.Label4.TabIndex = 14
        Me.Label4.Text = "Nome e percorso del file KMZ da creare"
        '
        'btnSelFile
        '
        Me.btnSelFile.Location = New System.Drawing.Point(648, 118)
        Me.btnSelFile.Name = "btnSelFile"
        Me.btnSelFile.Size = New System.Drawing.Size(45, 25)
        Me.btnSelFile.TabIndex = 13
        Me.btnSelFile.Text = ". . ."
        Me.btnSelFile.UseVisualStyleBackColor = True
        '
        'txt_file
        '
        Me.txt_file.Location = New System.Drawing.Point(25, 121)
        Me.txt_file.Name = "txt_file"
        Me.txt_file.Size = New System.Drawing.Size(617, 20)
        Me.txt_file.TabIndex = 12
        '
        'btnAnnulla
        '
        Me.btnAnnulla.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnAnnulla.Image = CType(resources.GetObject("btnAnnulla.Image"), System.Drawing.Image)
        Me.btnAnnulla.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnAnnulla.Location = New System.Drawing.Point(543, 422)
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
        Me.btnAvanti.Location = New System.Drawing.Point(387, 422)
        Me.btnAvanti.Name = "btnAvanti"
        Me.btnAvanti.Size = New System.Drawing.Size(150, 40)
        Me.btnAvanti.TabIndex = 25
        Me.btnAvanti.Text = "&Procede"
        Me.btnAvanti.UseVisualStyleBackColor = True
        '
        'CheckBoxGPS
        '
        Me.CheckBoxGPS.AutoSize = True
        Me.CheckBoxGPS.Location = New System.Drawing.Point(388, 222)
        Me.CheckBoxGPS.Name = "CheckBoxGPS"
        Me.CheckBoxGPS.Size = New System.Drawing.Size(181, 17)
        Me.CheckBoxGPS.TabIndex = 27
        Me.CheckBoxGPS.Text = "Esporta principali dati rilievo GPS"
        Me.CheckBoxGPS.UseVisualStyleBackColor = True
        '
        'CheckBoxFotografie
        '
        Me.CheckBoxFotografie.AutoSize = True
        Me.CheckBoxFotografie.Location = New System.Drawing.Point(387, 269)
        Me.CheckBoxFotografie.Name = "CheckBoxFotografie"
        Me.CheckBoxFotografie.Size = New System.Drawing.Size(109, 17)
        Me.CheckBoxFotografie.TabIndex = 28
        Me.CheckBoxFotografie.Text = "Esporta fotografie"
        Me.CheckBoxFotografie.UseVisualStyleBackColor = True
        '
        'CheckBoxDB
        '
        Me.CheckBoxDB.AutoSize = True
        Me.CheckBoxDB.Location = New System.Drawing.Point(388, 318)
        Me.CheckBoxDB.Name = "CheckBoxDB"
        Me.CheckBoxDB.Size = New System.Drawing.Size(115, 17)
        Me.CheckBoxDB.TabIndex = 29
        Me.CheckBoxDB.Text = "Esporta Data Base"
        Me.CheckBoxDB.UseVisualStyleBackColor = True
        '
        'CheckBoxCAD
        '
        Me.CheckBoxCAD.AutoSize = True
        Me.CheckBoxCAD.Location = New System.Drawing.Point(388, 178)
        Me.CheckBoxCAD.Name = "CheckBoxCAD"
        Me.CheckBoxCAD.Size = New System.Drawing.Size(161, 17)
        Me.CheckBoxCAD.TabIndex = 30
        Me.CheckBoxCAD.Text = "Esporta Elementi grafici CAD"
        Me.CheckBoxCAD.UseVisualStyleBackColor = True
        '
        'frmExpGoogle
        '
        Me.AcceptButton = Me.btnAvanti
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnAnnulla
        Me.ClientSize = New System.Drawing.Size(708, 491)
        Me.ControlBox = False
        Me.Controls.Add(Me.CheckBoxCAD)
        Me.Controls.Add(Me.CheckBoxDB)
        Me.Controls.Add(Me.CheckBoxFotografie)
        Me.Controls.Add(Me.CheckBoxGPS)
        Me.Controls.Add(Me.btnAnnulla)
        Me.Controls.Add(Me.btnAvanti)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.btnSelFile)
        Me.Controls.Add(Me.txt_file)
        Me.Controls.Add(Me.lbl_istruz)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmExpGoogle"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Esporta in Google"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lbl_istruz As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents btnSelFile As System.Windows.Forms.Button
    Friend WithEvents txt_file As System.Windows.Forms.TextBox
    Friend WithEvents btnAnnulla As System.Windows.Forms.Button
    Friend WithEvents btnAvanti As System.Windows.Forms.Button
    Friend WithEvents CheckBoxGPS As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxFotografie As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxDB As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxCAD As System.Windows.Forms.CheckBox
End Class

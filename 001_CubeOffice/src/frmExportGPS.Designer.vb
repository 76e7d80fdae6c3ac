<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmExportGPS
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmExportGPS))
        Me.PanelTrasferimenti = New System.Windows.Forms.Panel
        Me.rdb_point = New System.Windows.Forms.RadioButton
        Me.rdb_all = New System.Windows.Forms.RadioButton
        Me.LabelEzSurv = New System.Windows.Forms.Label
        Me.btnSelRawData = New System.Windows.Forms.Button
        Me.txt_file_ezSurv = New System.Windows.Forms.TextBox
        Me.LabelNomeFile = New System.Windows.Forms.Label
        Me.btnSelFile = New System.Windows.Forms.Button
        Me.txt_file = New System.Windows.Forms.TextBox
        Me.lbl_istruz = New System.Windows.Forms.Label
        Me.LabelFile = New System.Windows.Forms.Label
        Me.PanelCRD = New System.Windows.Forms.Panel
        Me.CheckBoxCRD = New System.Windows.Forms.CheckBox
        Me.btnAnnulla = New System.Windows.Forms.Button
        Me.btnAvanti = New System.Windows.Forms.Button
        Me.PanelTrasferimenti.SuspendLayout()
        Me.PanelCRD.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelTrasferimenti
        '
        Me.PanelTrasferimenti.Controls.Add(Me.rdb_point)
        Me.PanelTrasferimenti.Controls.Add(Me.rdb_all)
        Me.PanelTrasferimenti.Location = New System.Drawing.Point(23, 249)
        Me.PanelTrasferimenti.Name = "PanelTrasferimenti"
        Me.PanelTrasferimenti.Size = New System.Drawing.Size(272, 108)
        Me.PanelTrasferimenti.TabIndex = 45
        '
        'rdb_point
        '
        Me.rdb_point.AutoSize = True
        Me.rdb_point.Location = New System.Drawing.Point(18, 58)
        Me.rdb_point.Name = "rdb_point"
        Me.rdb_point.Size = New System.Drawing.Size(161, 17)
        Me.rdb_point.TabIndex = 1
        Me.rdb_point.TabStop = True
        Me.rdb_point.Text = "Esporta solo punti topografici"
        Me.rdb_point.UseVisualStyleBackColor = True
        '
        'rdb_all
        '
        Me.rdb_all.AutoSize = True
        Me.rdb_all.Location = New System.Drawing.Point(18, 22)
        Me.rdb_all.Name = "rdb_all"
        Me.rdb_all.Size = New System.Drawing.Size(85, 17)
        Me.rdb_all.TabIndex = 0
        Me.rdb_all.TabStop = True
        Me.rdb_all.Text = "Esporta tutto"
        Me.rdb_all.UseVisualStyleBackColor = True
        '
        'LabelEzSurv
        '
        Me.LabelEzSurv.AutoSize = True
        Me.LabelEzSurv.Location = New System.Drawing.Point(23, 175)
        Me.LabelEzSurv.Name = "LabelEzSurv"
        Me.LabelEzSurv.Size = New System.Drawing.Size(257, 13)
        Me.LabelEzSurv.TabIndex = 44
        Me.LabelEzSurv.Text = "Nome e percorso file RaW Data (EzSurv) - Opzionale"
        '
        'btnSelRawData
        '
        Me.btnSelRawData.Location = New System.Drawing.Point(646, 188)
        Me.btnSelRawData.Name = "btnSelRawData"
        Me.btnSelRawData.Size = New System.Drawing.Size(45, 25)
        Me.btnSelRawData.TabIndex = 43
        Me.btnSelRawData.Text = ". . ."
        Me.btnSelRawData.UseVisualStyleBackColor = True
        '
        'txt_file_ezSurv
        '
        Me.txt_file_ezSurv.Location = New System.Drawing.Point(23, 191)
        Me.txt_file_ezSurv.Name = "txt_file_ezSurv"
        Me.txt_file_ezSurv.ReadOnly = True
        Me.txt_file_ezSurv.Size = New System.Drawing.Size(617, 20)
        Me.txt_file_ezSurv.TabIndex = 42
        '
        'LabelNomeFile
        '
        Me.LabelNomeFile.AutoSize = True
        Me.LabelNomeFile.Location = New System.Drawing.Point(-192, -13)
        Me.LabelNomeFile.Name = "LabelNomeFile"
        Me.LabelNomeFile.Size = New System.Drawing.Size(169, 13)
        Me.LabelNomeFile.TabIndex = 41
        Me.LabelNomeFile.Text = "Nome e percorso del file da creare"
        '
        'btnSelFile
        '
        Me.btnSelFile.Location = New System.Drawing.Point(646, 119)
        Me.btnSelFile.Name = "btnSelFile"
        Me.btnSelFile.Size = New System.Drawing.Size(45, 25)
        Me.btnSelFile.TabIndex = 40
        Me.btnSelFile.Text = ". . ."
        Me.btnSelFile.UseVisualStyleBackColor = True
        '
        'txt_file
        '
        Me.txt_file.Location = New System.Drawing.Point(23, 122)
        Me.txt_file.Name = "txt_file"
        Me.txt_file.ReadOnly = True
        Me.txt_file.Size = New System.Drawing.Size(617, 20)
        Me.txt_file.TabIndex = 39
        '
        'lbl_istruz
        '
        Me.lbl_istruz.AutoSize = True
        Me.lbl_istruz.BackColor = System.Drawing.Color.Transparent
        Me.lbl_istruz.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_istruz.ForeColor = System.Drawing.SystemColors.GrayText
        Me.lbl_istruz.Location = New System.Drawing.Point(65, 17)
        Me.lbl_istruz.Name = "lbl_istruz"
        Me.lbl_istruz.Size = New System.Drawing.Size(147, 15)
        Me.lbl_istruz.TabIndex = 38
        Me.lbl_istruz.Text = "Esportazione file GPS"
        '
        'LabelFile
        '
        Me.LabelFile.AutoSize = True
        Me.LabelFile.Location = New System.Drawing.Point(23, 106)
        Me.LabelFile.Name = "LabelFile"
        Me.LabelFile.Size = New System.Drawing.Size(169, 13)
        Me.LabelFile.TabIndex = 48
        Me.LabelFile.Text = "Nome e percorso del file da creare"
        '
        'PanelCRD
        '
        Me.PanelCRD.Controls.Add(Me.CheckBoxCRD)
        Me.PanelCRD.Location = New System.Drawing.Point(368, 249)
        Me.PanelCRD.Name = "PanelCRD"
        Me.PanelCRD.Size = New System.Drawing.Size(272, 108)
        Me.PanelCRD.TabIndex = 50
        '
        'CheckBoxCRD
        '
        Me.CheckBoxCRD.AutoSize = True
        Me.CheckBoxCRD.Location = New System.Drawing.Point(18, 40)
        Me.CheckBoxCRD.Name = "CheckBoxCRD"
        Me.CheckBoxCRD.Size = New System.Drawing.Size(90, 17)
        Me.CheckBoxCRD.TabIndex = 0
        Me.CheckBoxCRD.Text = "Crea file CRD"
        Me.CheckBoxCRD.UseVisualStyleBackColor = True
        '
        'btnAnnulla
        '
        Me.btnAnnulla.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnAnnulla.Image = CType(resources.GetObject("btnAnnulla.Image"), System.Drawing.Image)
        Me.btnAnnulla.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnAnnulla.Location = New System.Drawing.Point(541, 434)
        Me.btnAnnulla.Name = "btnAnnulla"
        Me.btnAnnulla.Size = New System.Drawing.Size(150, 40)
        Me.btnAnnulla.TabIndex = 47
        Me.btnAnnulla.Text = "A&nnulla"
        Me.btnAnnulla.UseVisualStyleBackColor = True
        '
        'btnAvanti
        '
        Me.btnAvanti.Image = CType(resources.GetObject("btnAvanti.Image"), System.Drawing.Image)
        Me.btnAvanti.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnAvanti.Location = New System.Drawing.Point(385, 434)
        Me.btnAvanti.Name = "btnAvanti"
        Me.btnAvanti.Size = New System.Drawing.Size(150, 40)
        Me.btnAvanti.TabIndex = 46
        Me.btnAvanti.Text = "&Procede"
        Me.btnAvanti.UseVisualStyleBackColor = True
        '
        'frmExportGPS
        '
        Me.AcceptButton = Me.btnAvanti
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnAnnulla
        Me.ClientSize = New System.Drawing.Size(708, 491)
        Me.ControlBox = False
        Me.Controls.Add(Me.PanelCRD)
        Me.Controls.Add(Me.LabelFile)
        Me.Controls.Add(Me.btnAnnulla)
        Me.Controls.Add(Me.btnAvanti)
        Me.Controls.Add(Me.PanelTrasferimenti)
        Me.Controls.Add(Me.LabelEzSurv)
        Me.Controls.Add(Me.btnSelRawData)
        Me.Controls.Add(Me.txt_file_ezSurv)
        Me.Controls.Add(Me.LabelNomeFile)
        Me.Controls.Add(Me.btnSelFile)
        Me.Controls.Add(Me.txt_file)
        Me.Controls.Add(Me.lbl_istruz)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmExportGPS"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Esporta"
        Me.PanelTrasferimenti.ResumeLayout(False)
        Me.PanelTrasferimenti.PerformLayout()
        Me.PanelCRD.ResumeLayout(False)
        Me.PanelCRD.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnAnnulla As System.Windows.Forms.Button
    Friend WithEvents btnAvanti As System.Windows.Forms.Button
    Friend WithEvents PanelTrasferimenti As System.Windows.Forms.Panel
    Friend WithEvents rdb_point As System.Windows.Forms.RadioButton
    Friend WithEvents rdb_all As System.Windows.Forms.RadioButton
    Friend WithEvents LabelEzSurv As System.Windows.Forms.Label
    Friend WithEvents btnSelRawData As System.Windows.Forms.Button
    Friend WithEvents txt_file_ezSurv As System.Windows.Forms.TextBox
    Friend WithEvents LabelNomeFile As System.Windows.Forms.Label
    Friend WithEvents btnSelFile As System.Windows.Forms.Button
    Friend WithEvents txt_file As System.Windows.Forms.TextBox
    Friend WithEvents lbl_istruz As System.Windows.Forms.Label
    Friend WithEvents LabelFile As Label
    Friend WithEvents PanelCRD As Panel
    Friend WithEvents CheckBoxCRD As CheckBox
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Frm_RifDatum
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.LblPaese = New System.Windows.Forms.Label()
        Me.ComboBoxPaese = New System.Windows.Forms.ComboBox()
        Me.LblSistema = New System.Windows.Forms.Label()
        Me.ComboBoxSistema = New System.Windows.Forms.ComboBox()
        Me.LblGeoide = New System.Windows.Forms.Label()
        Me.ComboBoxGeoide = New System.Windows.Forms.ComboBox()
        Me.BtnOk = New System.Windows.Forms.Button()
        Me.BtnAnnulla = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'LblPaese
        '
        Me.LblPaese.AutoSize = True
        Me.LblPaese.Location = New System.Drawing.Point(12, 15)
        Me.LblPaese.Name = "LblPaese"
        Me.LblPaese.Text = "Paese"
        '
        'ComboBoxPaese
        '
        Me.ComboBoxPaese.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxPaese.Location = New System.Drawing.Point(150, 12)
        Me.ComboBoxPaese.Name = "ComboBoxPaese"
        Me.ComboBoxPaese.Size = New System.Drawing.Size(320, 21)
        Me.ComboBoxPaese.TabIndex = 0
        '
        'LblSistema
        '
        Me.LblSistema.AutoSize = True
        Me.LblSistema.Location = New System.Drawing.Point(12, 45)
        Me.LblSistema.Name = "LblSistema"
        Me.LblSistema.Text = "Proiezione / Datum"
        '
        'ComboBoxSistema
        '
        Me.ComboBoxSistema.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxSistema.Location = New System.Drawing.Point(150, 42)
        Me.ComboBoxSistema.Name = "ComboBoxSistema"
        Me.ComboBoxSistema.Size = New System.Drawing.Size(320, 21)
        Me.ComboBoxSistema.TabIndex = 1
        '
        'LblGeoide
        '
        Me.LblGeoide.AutoSize = True
        Me.LblGeoide.Location = New System.Drawing.Point(12, 75)
        Me.LblGeoide.Name = "LblGeoide"
        Me.LblGeoide.Text = "Geoide"
        '
        'ComboBoxGeoide
        '
        Me.ComboBoxGeoide.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxGeoide.Location = New System.Drawing.Point(150, 72)
        Me.ComboBoxGeoide.Name = "ComboBoxGeoide"
        Me.ComboBoxGeoide.Size = New System.Drawing.Size(320, 21)
        Me.ComboBoxGeoide.TabIndex = 2
        '
        'BtnOk
        '
        Me.BtnOk.Location = New System.Drawing.Point(314, 110)
        Me.BtnOk.Name = "BtnOk"
        Me.BtnOk.Size = New System.Drawing.Size(75, 25)
        Me.BtnOk.TabIndex = 3
        Me.BtnOk.Text = "OK"
        '
        'BtnAnnulla
        '
        Me.BtnAnnulla.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BtnAnnulla.Location = New System.Drawing.Point(395, 110)
        Me.BtnAnnulla.Name = "BtnAnnulla"
        Me.BtnAnnulla.Size = New System.Drawing.Size(75, 25)
        Me.BtnAnnulla.TabIndex = 4
        Me.BtnAnnulla.Text = "Annulla"
        '
        'Frm_RifDatum
        '
        Me.AcceptButton = Me.BtnOk
        Me.CancelButton = Me.BtnAnnulla
        Me.ClientSize = New System.Drawing.Size(484, 147)
        Me.Controls.Add(Me.LblPaese)
        Me.Controls.Add(Me.ComboBoxPaese)
        Me.Controls.Add(Me.LblSistema)
        Me.Controls.Add(Me.ComboBoxSistema)
        Me.Controls.Add(Me.LblGeoide)
        Me.Controls.Add(Me.ComboBoxGeoide)
        Me.Controls.Add(Me.BtnOk)
        Me.Controls.Add(Me.BtnAnnulla)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Frm_RifDatum"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Sistema di riferimento"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LblPaese As System.Windows.Forms.Label
    Friend WithEvents ComboBoxPaese As System.Windows.Forms.ComboBox
    Friend WithEvents LblSistema As System.Windows.Forms.Label
    Friend WithEvents ComboBoxSistema As System.Windows.Forms.ComboBox
    Friend WithEvents LblGeoide As System.Windows.Forms.Label
    Friend WithEvents ComboBoxGeoide As System.Windows.Forms.ComboBox
    Friend WithEvents BtnOk As System.Windows.Forms.Button
    Friend WithEvents BtnAnnulla As System.Windows.Forms.Button
End Class

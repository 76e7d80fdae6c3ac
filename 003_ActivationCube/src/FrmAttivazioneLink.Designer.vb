<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmAttivazioneLink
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
        Me.lbl_domanda = New System.Windows.Forms.Label()
        Me.TxtDomanda = New System.Windows.Forms.TextBox()
        Me.lbl_numero = New System.Windows.Forms.Label()
        Me.TxtNumero = New System.Windows.Forms.TextBox()
        Me.btnAnnulla = New System.Windows.Forms.Button()
        Me.btnAvanti = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lbl_domanda
        '
        Me.lbl_domanda.AutoSize = True
        Me.lbl_domanda.Location = New System.Drawing.Point(12, 20)
        Me.lbl_domanda.Name = "lbl_domanda"
        Me.lbl_domanda.Size = New System.Drawing.Size(102, 13)
        Me.lbl_domanda.TabIndex = 0
        Me.lbl_domanda.Text = "Codice di richiesta"
        '
        'TxtDomanda
        '
        Me.TxtDomanda.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtDomanda.Location = New System.Drawing.Point(160, 14)
        Me.TxtDomanda.Name = "TxtDomanda"
        Me.TxtDomanda.ReadOnly = True
        Me.TxtDomanda.Size = New System.Drawing.Size(170, 26)
        Me.TxtDomanda.TabIndex = 1
        Me.TxtDomanda.TabStop = False
        '
        'lbl_numero
        '
        Me.lbl_numero.AutoSize = True
        Me.lbl_numero.Location = New System.Drawing.Point(12, 60)
        Me.lbl_numero.Name = "lbl_numero"
        Me.lbl_numero.Size = New System.Drawing.Size(113, 13)
        Me.lbl_numero.TabIndex = 2
        Me.lbl_numero.Text = "Numero di attivazione"
        '
        'TxtNumero
        '
        Me.TxtNumero.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtNumero.Location = New System.Drawing.Point(160, 54)
        Me.TxtNumero.MaxLength = 20
        Me.TxtNumero.Name = "TxtNumero"
        Me.TxtNumero.Size = New System.Drawing.Size(170, 26)
        Me.TxtNumero.TabIndex = 3
        '
        'btnAnnulla
        '
        Me.btnAnnulla.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnAnnulla.Location = New System.Drawing.Point(180, 100)
        Me.btnAnnulla.Name = "btnAnnulla"
        Me.btnAnnulla.Size = New System.Drawing.Size(150, 40)
        Me.btnAnnulla.TabIndex = 5
        Me.btnAnnulla.Text = "A&nnulla"
        Me.btnAnnulla.UseVisualStyleBackColor = True
        '
        'btnAvanti
        '
        Me.btnAvanti.Location = New System.Drawing.Point(24, 100)
        Me.btnAvanti.Name = "btnAvanti"
        Me.btnAvanti.Size = New System.Drawing.Size(150, 40)
        Me.btnAvanti.TabIndex = 4
        Me.btnAvanti.Text = "&Conferma"
        Me.btnAvanti.UseVisualStyleBackColor = True
        '
        'FrmAttivazioneLink
        '
        Me.AcceptButton = Me.btnAvanti
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnAnnulla
        Me.ClientSize = New System.Drawing.Size(344, 152)
        Me.ControlBox = False
        Me.Controls.Add(Me.lbl_domanda)
        Me.Controls.Add(Me.TxtDomanda)
        Me.Controls.Add(Me.lbl_numero)
        Me.Controls.Add(Me.TxtNumero)
        Me.Controls.Add(Me.btnAvanti)
        Me.Controls.Add(Me.btnAnnulla)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmAttivazioneLink"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Attivazione"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lbl_domanda As System.Windows.Forms.Label
    Friend WithEvents TxtDomanda As System.Windows.Forms.TextBox
    Friend WithEvents lbl_numero As System.Windows.Forms.Label
    Friend WithEvents TxtNumero As System.Windows.Forms.TextBox
    Friend WithEvents btnAnnulla As System.Windows.Forms.Button
    Friend WithEvents btnAvanti As System.Windows.Forms.Button
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_anteTHP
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
        Me.LblAnte = New System.Windows.Forms.Label()
        Me.LblNomeFile = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'LblAnte
        '
        Me.LblAnte.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.LblAnte.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.LblAnte.Location = New System.Drawing.Point(1, 1)
        Me.LblAnte.Name = "LblAnte"
        Me.LblAnte.Size = New System.Drawing.Size(150, 15)
        Me.LblAnte.TabIndex = 15
        Me.LblAnte.Text = "Anteprima"
        Me.LblAnte.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LblNomeFile
        '
        Me.LblNomeFile.BackColor = System.Drawing.SystemColors.Info
        Me.LblNomeFile.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LblNomeFile.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.LblNomeFile.Location = New System.Drawing.Point(1, 210)
        Me.LblNomeFile.Name = "LblNomeFile"
        Me.LblNomeFile.Size = New System.Drawing.Size(150, 20)
        Me.LblNomeFile.TabIndex = 16
        Me.LblNomeFile.Text = "Nome"
        Me.LblNomeFile.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'frm_anteTHP
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.WindowFrame
        Me.ClientSize = New System.Drawing.Size(384, 235)
        Me.ControlBox = False
        Me.Controls.Add(Me.LblNomeFile)
        Me.Controls.Add(Me.LblAnte)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frm_anteTHP"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "frm_anteTHP"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LblAnte As System.Windows.Forms.Label
    Friend WithEvents LblNomeFile As System.Windows.Forms.Label
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_splash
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
        Me.lbl_ver = New System.Windows.Forms.Label()
        Me.lbl_by = New System.Windows.Forms.Label()
        Me.lbl_rev = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'lbl_ver
        '
        Me.lbl_ver.AutoSize = True
        Me.lbl_ver.BackColor = System.Drawing.Color.Transparent
        Me.lbl_ver.Font = New System.Drawing.Font("Verdana", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_ver.ForeColor = System.Drawing.Color.DimGray
        Me.lbl_ver.Location = New System.Drawing.Point(25, 317)
        Me.lbl_ver.Name = "lbl_ver"
        Me.lbl_ver.Size = New System.Drawing.Size(85, 18)
        Me.lbl_ver.TabIndex = 2
        Me.lbl_ver.Text = "Versione"
        Me.lbl_ver.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_by
        '
        Me.lbl_by.BackColor = System.Drawing.Color.Transparent
        Me.lbl_by.ForeColor = System.Drawing.Color.White
        Me.lbl_by.Location = New System.Drawing.Point(95, 358)
        Me.lbl_by.Name = "lbl_by"
        Me.lbl_by.Size = New System.Drawing.Size(91, 15)
        Me.lbl_by.TabIndex = 3
        Me.lbl_by.Text = "2017-18"
        Me.lbl_by.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_rev
        '
        Me.lbl_rev.AutoSize = True
        Me.lbl_rev.BackColor = System.Drawing.Color.Transparent
        Me.lbl_rev.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_rev.Location = New System.Drawing.Point(520, 81)
        Me.lbl_rev.Name = "lbl_rev"
        Me.lbl_rev.Size = New System.Drawing.Size(63, 13)
        Me.lbl_rev.TabIndex = 5
        Me.lbl_rev.Text = "( Rev. 001 )"
        Me.lbl_rev.Visible = False
        '
        'frm_splash
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.BackgroundImage = My.Resources.Cube_Link
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.ClientSize = New System.Drawing.Size(591, 400)
        Me.ControlBox = False
        Me.Controls.Add(Me.lbl_rev)
        Me.Controls.Add(Me.lbl_by)
        Me.Controls.Add(Me.lbl_ver)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frm_splash"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lbl_ver As System.Windows.Forms.Label
    Friend WithEvents lbl_by As System.Windows.Forms.Label
    Friend WithEvents lbl_rev As System.Windows.Forms.Label
End Class

Namespace Global.ThEditor

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEditImg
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lbl_punto = New System.Windows.Forms.Label()
        Me.PicImg = New System.Windows.Forms.PictureBox()
        Me.btnSfoglia = New System.Windows.Forms.Button()
        Me.btnRimuovi = New System.Windows.Forms.Button()
        Me.btnAvanti = New System.Windows.Forms.Button()
        Me.btnAnnulla = New System.Windows.Forms.Button()
        CType(Me.PicImg, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lbl_punto
        '
        Me.lbl_punto.AutoSize = True
        Me.lbl_punto.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_punto.ForeColor = System.Drawing.SystemColors.GrayText
        Me.lbl_punto.Location = New System.Drawing.Point(8, 10)
        Me.lbl_punto.Name = "lbl_punto"
        Me.lbl_punto.Size = New System.Drawing.Size(0, 15)
        '
        'PicImg
        '
        Me.PicImg.BackColor = System.Drawing.Color.White
        Me.PicImg.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PicImg.Location = New System.Drawing.Point(8, 34)
        Me.PicImg.Name = "PicImg"
        Me.PicImg.Size = New System.Drawing.Size(480, 360)
        Me.PicImg.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        '
        'btnSfoglia
        '
        Me.btnSfoglia.Location = New System.Drawing.Point(8, 404)
        Me.btnSfoglia.Name = "btnSfoglia"
        Me.btnSfoglia.Size = New System.Drawing.Size(100, 30)
        Me.btnSfoglia.TabIndex = 0
        Me.btnSfoglia.Text = "..."
        '
        'btnRimuovi
        '
        Me.btnRimuovi.Location = New System.Drawing.Point(114, 404)
        Me.btnRimuovi.Name = "btnRimuovi"
        Me.btnRimuovi.Size = New System.Drawing.Size(100, 30)
        Me.btnRimuovi.TabIndex = 1
        Me.btnRimuovi.Text = "X"
        '
        'btnAvanti
        '
        Me.btnAvanti.Location = New System.Drawing.Point(262, 404)
        Me.btnAvanti.Name = "btnAvanti"
        Me.btnAvanti.Size = New System.Drawing.Size(110, 30)
        Me.btnAvanti.TabIndex = 2
        Me.btnAvanti.Text = "OK"
        '
        'btnAnnulla
        '
        Me.btnAnnulla.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnAnnulla.Location = New System.Drawing.Point(378, 404)
        Me.btnAnnulla.Name = "btnAnnulla"
        Me.btnAnnulla.Size = New System.Drawing.Size(110, 30)
        Me.btnAnnulla.TabIndex = 3
        Me.btnAnnulla.Text = "Annulla"
        '
        'frmEditImg
        '
        Me.CancelButton = Me.btnAnnulla
        Me.ClientSize = New System.Drawing.Size(496, 442)
        Me.Controls.Add(Me.lbl_punto)
        Me.Controls.Add(Me.PicImg)
        Me.Controls.Add(Me.btnSfoglia)
        Me.Controls.Add(Me.btnRimuovi)
        Me.Controls.Add(Me.btnAvanti)
        Me.Controls.Add(Me.btnAnnulla)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmEditImg"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        CType(Me.PicImg, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lbl_punto As System.Windows.Forms.Label
    Friend WithEvents PicImg As System.Windows.Forms.PictureBox
    Friend WithEvents btnSfoglia As System.Windows.Forms.Button
    Friend WithEvents btnRimuovi As System.Windows.Forms.Button
    Friend WithEvents btnAvanti As System.Windows.Forms.Button
    Friend WithEvents btnAnnulla As System.Windows.Forms.Button
End Class

End Namespace

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_ZoomFin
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
        Me.PicZoom = New System.Windows.Forms.PictureBox
        Me.TrakZoom = New System.Windows.Forms.TrackBar
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        CType(Me.PicZoom, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TrakZoom, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PicZoom
        '
        Me.PicZoom.BackColor = System.Drawing.Color.Black
        Me.PicZoom.Location = New System.Drawing.Point(0, 30)
        Me.PicZoom.Name = "PicZoom"
        Me.PicZoom.Size = New System.Drawing.Size(200, 200)
        Me.PicZoom.TabIndex = 0
        Me.PicZoom.TabStop = False
        '
        'TrakZoom
        '
        Me.TrakZoom.AutoSize = False
        Me.TrakZoom.Dock = System.Windows.Forms.DockStyle.Top
        Me.TrakZoom.LargeChange = 20
        Me.TrakZoom.Location = New System.Drawing.Point(0, 0)
        Me.TrakZoom.Maximum = 100
        Me.TrakZoom.Minimum = 10
        Me.TrakZoom.Name = "TrakZoom"
        Me.TrakZoom.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.TrakZoom.Size = New System.Drawing.Size(200, 30)
        Me.TrakZoom.SmallChange = 10
        Me.TrakZoom.TabIndex = 1
        Me.TrakZoom.TickFrequency = 10
        Me.TrakZoom.Value = 50
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Red
        Me.Label1.Location = New System.Drawing.Point(186, 6)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(16, 16)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "+"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(2, 6)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(13, 16)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "-"
        '
        'frm_ZoomFin
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(200, 230)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TrakZoom)
        Me.Controls.Add(Me.PicZoom)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frm_ZoomFin"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Finestra di zoom"
        CType(Me.PicZoom, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TrakZoom, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PicZoom As System.Windows.Forms.PictureBox
    Friend WithEvents TrakZoom As System.Windows.Forms.TrackBar
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
End Class

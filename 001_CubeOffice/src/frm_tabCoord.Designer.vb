<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_tabCoord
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_tabCoord))
        Me.btn_close = New System.Windows.Forms.Button()
        Me.ListPunti = New System.Windows.Forms.ListView()
        Me.ImgList = New System.Windows.Forms.ImageList(Me.components)
        Me.btnSel = New System.Windows.Forms.Button()
        Me.btnAnnulla = New System.Windows.Forms.Button()
        Me.btnStampa = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'btn_close
        '
        Me.btn_close.Image = CType(resources.GetObject("btn_close.Image"), System.Drawing.Image)
        Me.btn_close.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_close.Location = New System.Drawing.Point(509, 445)
        Me.btn_close.Name = "btn_close"
        Me.btn_close.Size = New System.Drawing.Size(120, 40)
        Me.btn_close.TabIndex = 1
        Me.btn_close.Text = "&Chiudi"
        Me.btn_close.UseVisualStyleBackColor = True
        '
        'ListPunti
        '
        Me.ListPunti.LargeImageList = Me.ImgList
        Me.ListPunti.Location = New System.Drawing.Point(12, 12)
        Me.ListPunti.Name = "ListPunti"
        Me.ListPunti.Size = New System.Drawing.Size(743, 427)
        Me.ListPunti.SmallImageList = Me.ImgList
        Me.ListPunti.TabIndex = 2
        Me.ListPunti.UseCompatibleStateImageBehavior = False
        Me.ListPunti.View = System.Windows.Forms.View.Details
        '
        'ImgList
        '
        Me.ImgList.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.ImgList.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImgList.TransparentColor = System.Drawing.Color.Transparent
        '
        'btnSel
        '
        Me.btnSel.Image = CType(resources.GetObject("btnSel.Image"), System.Drawing.Image)
        Me.btnSel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSel.Location = New System.Drawing.Point(509, 445)
        Me.btnSel.Name = "btnSel"
        Me.btnSel.Size = New System.Drawing.Size(120, 40)
        Me.btnSel.TabIndex = 3
        Me.btnSel.Text = "&Seleziona"
        Me.btnSel.UseVisualStyleBackColor = True
        Me.btnSel.Visible = False
        '
        'btnAnnulla
        '
        Me.btnAnnulla.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnAnnulla.Image = CType(resources.GetObject("btnAnnulla.Image"), System.Drawing.Image)
        Me.btnAnnulla.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnAnnulla.Location = New System.Drawing.Point(635, 445)
        Me.btnAnnulla.Name = "btnAnnulla"
        Me.btnAnnulla.Size = New System.Drawing.Size(120, 40)
        Me.btnAnnulla.TabIndex = 4
        Me.btnAnnulla.Text = "&Annulla"
        Me.btnAnnulla.UseVisualStyleBackColor = True
        Me.btnAnnulla.Visible = False
        '
        'btnStampa
        '
        Me.btnStampa.Image = CType(resources.GetObject("btnStampa.Image"), System.Drawing.Image)
        Me.btnStampa.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnStampa.Location = New System.Drawing.Point(383, 445)
        Me.btnStampa.Name = "btnStampa"
        Me.btnStampa.Size = New System.Drawing.Size(120, 40)
        Me.btnStampa.TabIndex = 5
        Me.btnStampa.Text = "S&tampa"
        Me.btnStampa.UseVisualStyleBackColor = True
        '
        'frm_tabCoord
        '
        Me.AcceptButton = Me.btnSel
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.CancelButton = Me.btnAnnulla
        Me.ClientSize = New System.Drawing.Size(767, 493)
        Me.Controls.Add(Me.btnStampa)
        Me.Controls.Add(Me.btnAnnulla)
        Me.Controls.Add(Me.btnSel)
        Me.Controls.Add(Me.ListPunti)
        Me.Controls.Add(Me.btn_close)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimizeBox = False
        Me.Name = "frm_tabCoord"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Tabella coordinate punti topografici"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btn_close As System.Windows.Forms.Button
    Friend WithEvents ListPunti As System.Windows.Forms.ListView
    Friend WithEvents ImgList As System.Windows.Forms.ImageList
    Friend WithEvents btnSel As System.Windows.Forms.Button
    Friend WithEvents btnAnnulla As System.Windows.Forms.Button
    Friend WithEvents btnStampa As System.Windows.Forms.Button
End Class

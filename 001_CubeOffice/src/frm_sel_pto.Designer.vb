<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frm_sel_pto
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_sel_pto))
        Me.LblPtoA = New System.Windows.Forms.Label()
        Me.ListPunti = New System.Windows.Forms.ListView()
        Me.ImgList = New System.Windows.Forms.ImageList(Me.components)
        Me.BtnSel = New System.Windows.Forms.Button()
        Me.BtnAnnulla = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'LblPtoA
        '
        Me.LblPtoA.BackColor = System.Drawing.SystemColors.Info
        Me.LblPtoA.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LblPtoA.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblPtoA.Location = New System.Drawing.Point(6, 6)
        Me.LblPtoA.Name = "LblPtoA"
        Me.LblPtoA.Size = New System.Drawing.Size(750, 25)
        Me.LblPtoA.TabIndex = 1
        Me.LblPtoA.Text = "Seleziona il punto topografico ..."
        Me.LblPtoA.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ListPunti
        '
        Me.ListPunti.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListPunti.Location = New System.Drawing.Point(6, 34)
        Me.ListPunti.Name = "ListPunti"
        Me.ListPunti.Size = New System.Drawing.Size(750, 280)
        Me.ListPunti.TabIndex = 2
        Me.ListPunti.UseCompatibleStateImageBehavior = False
        '
        'ImgList
        '
        Me.ImgList.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.ImgList.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImgList.TransparentColor = System.Drawing.Color.Transparent
        '
        'BtnSel
        '
        Me.BtnSel.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnSel.Image = CType(resources.GetObject("BtnSel.Image"), System.Drawing.Image)
        Me.BtnSel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnSel.Location = New System.Drawing.Point(400, 320)
        Me.BtnSel.Name = "BtnSel"
        Me.BtnSel.Size = New System.Drawing.Size(175, 50)
        Me.BtnSel.TabIndex = 110
        Me.BtnSel.Text = "Seleziona"
        Me.BtnSel.UseVisualStyleBackColor = True
        '
        'BtnAnnulla
        '
        Me.BtnAnnulla.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BtnAnnulla.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnAnnulla.Image = CType(resources.GetObject("BtnAnnulla.Image"), System.Drawing.Image)
        Me.BtnAnnulla.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnAnnulla.Location = New System.Drawing.Point(581, 320)
        Me.BtnAnnulla.Name = "BtnAnnulla"
        Me.BtnAnnulla.Size = New System.Drawing.Size(175, 50)
        Me.BtnAnnulla.TabIndex = 109
        Me.BtnAnnulla.Text = "Annulla"
        Me.BtnAnnulla.UseVisualStyleBackColor = True
        '
        'frm_sel_pto
        '
        Me.AcceptButton = Me.BtnSel
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.BtnAnnulla
        Me.ClientSize = New System.Drawing.Size(763, 378)
        Me.ControlBox = False
        Me.Controls.Add(Me.BtnSel)
        Me.Controls.Add(Me.BtnAnnulla)
        Me.Controls.Add(Me.ListPunti)
        Me.Controls.Add(Me.LblPtoA)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "frm_sel_pto"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Seleziona punto su tabella"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LblPtoA As System.Windows.Forms.Label
    Friend WithEvents ListPunti As System.Windows.Forms.ListView
    Friend WithEvents ImgList As System.Windows.Forms.ImageList
    Friend WithEvents BtnSel As System.Windows.Forms.Button
    Friend WithEvents BtnAnnulla As System.Windows.Forms.Button
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_layer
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_layer))
        Me.GridLayer = New System.Windows.Forms.DataGridView()
        Me.txt_nome_layer = New System.Windows.Forms.TextBox()
        Me.lbl_in_uso = New System.Windows.Forms.Label()
        Me.btn_cerca = New System.Windows.Forms.Button()
        Me.btn_annulla = New System.Windows.Forms.Button()
        Me.btn_elim_layer = New System.Windows.Forms.Button()
        Me.btn_new = New System.Windows.Forms.Button()
        Me.BtnClose = New System.Windows.Forms.Button()
        CType(Me.GridLayer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GridLayer
        '
        Me.GridLayer.AllowUserToAddRows = False
        Me.GridLayer.AllowUserToDeleteRows = False
        Me.GridLayer.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.GridLayer.Location = New System.Drawing.Point(6, 41)
        Me.GridLayer.Name = "GridLayer"
        Me.GridLayer.Size = New System.Drawing.Size(935, 441)
        Me.GridLayer.TabIndex = 3
        '
        'txt_nome_layer
        '
        Me.txt_nome_layer.Location = New System.Drawing.Point(649, 12)
        Me.txt_nome_layer.Name = "txt_nome_layer"
        Me.txt_nome_layer.Size = New System.Drawing.Size(185, 20)
        Me.txt_nome_layer.TabIndex = 8
        '
        'lbl_in_uso
        '
        Me.lbl_in_uso.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_in_uso.Location = New System.Drawing.Point(340, 11)
        Me.lbl_in_uso.Name = "lbl_in_uso"
        Me.lbl_in_uso.Size = New System.Drawing.Size(111, 20)
        Me.lbl_in_uso.TabIndex = 10
        Me.lbl_in_uso.Text = "- - -"
        Me.lbl_in_uso.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btn_cerca
        '
        Me.btn_cerca.Image = CType(resources.GetObject("btn_cerca.Image"), System.Drawing.Image)
        Me.btn_cerca.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_cerca.Location = New System.Drawing.Point(840, 6)
        Me.btn_cerca.Name = "btn_cerca"
        Me.btn_cerca.Size = New System.Drawing.Size(102, 29)
        Me.btn_cerca.TabIndex = 9
        Me.btn_cerca.Text = "Cerca"
        Me.btn_cerca.UseVisualStyleBackColor = True
        '
        'btn_annulla
        '
        Me.btn_annulla.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btn_annulla.Image = CType(resources.GetObject("btn_annulla.Image"), System.Drawing.Image)
        Me.btn_annulla.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_annulla.Location = New System.Drawing.Point(826, 494)
        Me.btn_annulla.Name = "btn_annulla"
        Me.btn_annulla.Size = New System.Drawing.Size(115, 40)
        Me.btn_annulla.TabIndex = 7
        Me.btn_annulla.Text = "&Annulla"
        Me.btn_annulla.UseVisualStyleBackColor = True
        '
        'btn_elim_layer
        '
        Me.btn_elim_layer.Image = CType(resources.GetObject("btn_elim_layer.Image"), System.Drawing.Image)
        Me.btn_elim_layer.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_elim_layer.Location = New System.Drawing.Point(114, 6)
        Me.btn_elim_layer.Name = "btn_elim_layer"
        Me.btn_elim_layer.Size = New System.Drawing.Size(102, 29)
        Me.btn_elim_layer.TabIndex = 6
        Me.btn_elim_layer.Text = "&Elimina"
        Me.btn_elim_layer.UseVisualStyleBackColor = True
        '
        'btn_new
        '
        Me.btn_new.Image = CType(resources.GetObject("btn_new.Image"), System.Drawing.Image)
        Me.btn_new.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_new.Location = New System.Drawing.Point(6, 6)
        Me.btn_new.Name = "btn_new"
        Me.btn_new.Size = New System.Drawing.Size(102, 29)
        Me.btn_new.TabIndex = 5
        Me.btn_new.Text = "&Nuovo"
        Me.btn_new.UseVisualStyleBackColor = True
        '
        'BtnClose
        '
        Me.BtnClose.Image = CType(resources.GetObject("BtnClose.Image"), System.Drawing.Image)
        Me.BtnClose.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnClose.Location = New System.Drawing.Point(705, 494)
        Me.BtnClose.Name = "BtnClose"
        Me.BtnClose.Size = New System.Drawing.Size(115, 40)
        Me.BtnClose.TabIndex = 4
        Me.BtnClose.Text = "&Ok"
        Me.BtnClose.UseVisualStyleBackColor = True
        '
        'frm_layer
        '
        Me.AcceptButton = Me.BtnClose
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.btn_annulla
        Me.ClientSize = New System.Drawing.Size(953, 546)
        Me.ControlBox = False
        Me.Controls.Add(Me.lbl_in_uso)
        Me.Controls.Add(Me.btn_cerca)
        Me.Controls.Add(Me.txt_nome_layer)
        Me.Controls.Add(Me.btn_annulla)
        Me.Controls.Add(Me.btn_elim_layer)
        Me.Controls.Add(Me.btn_new)
        Me.Controls.Add(Me.BtnClose)
        Me.Controls.Add(Me.GridLayer)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frm_layer"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Gestione proprietà layer"
        CType(Me.GridLayer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GridLayer As System.Windows.Forms.DataGridView
    Friend WithEvents BtnClose As System.Windows.Forms.Button
    Friend WithEvents btn_new As System.Windows.Forms.Button
    Friend WithEvents btn_elim_layer As System.Windows.Forms.Button
    Friend WithEvents btn_annulla As System.Windows.Forms.Button
    Friend WithEvents txt_nome_layer As System.Windows.Forms.TextBox
    Friend WithEvents btn_cerca As System.Windows.Forms.Button
    Friend WithEvents lbl_in_uso As System.Windows.Forms.Label
End Class

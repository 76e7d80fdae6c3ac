<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_NewJobOpts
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
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_NewJobOpts))
        Me.btn_annulla = New System.Windows.Forms.Button
        Me.btn_sel = New System.Windows.Forms.Button
        Me.Pannello3 = New System.Windows.Forms.GroupBox
        Me.opNuovoModello = New System.Windows.Forms.RadioButton
        Me.opNuovoVuoto = New System.Windows.Forms.RadioButton
        Me.Pannello3.SuspendLayout()
        Me.SuspendLayout()
        '
        'btn_annulla
        '
        Me.btn_annulla.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btn_annulla.Image = CType(resources.GetObject("btn_annulla.Image"), System.Drawing.Image)
        Me.btn_annulla.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_annulla.Location = New System.Drawing.Point(309, 164)
        Me.btn_annulla.Name = "btn_annulla"
        Me.btn_annulla.Size = New System.Drawing.Size(120, 40)
        Me.btn_annulla.TabIndex = 60
        Me.btn_annulla.Text = "&Annulla"
        Me.btn_annulla.UseVisualStyleBackColor = True
        '
        'btn_sel
        '
        Me.btn_sel.Image = CType(resources.GetObject("btn_sel.Image"), System.Drawing.Image)
        Me.btn_sel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_sel.Location = New System.Drawing.Point(183, 164)
        Me.btn_sel.Name = "btn_sel"
        Me.btn_sel.Size = New System.Drawing.Size(120, 40)
        Me.btn_sel.TabIndex = 59
        Me.btn_sel.Text = "&Conferma"
        Me.btn_sel.UseVisualStyleBackColor = True
        '
        'Pannello3
        '
        Me.Pannello3.Controls.Add(Me.opNuovoModello)
        Me.Pannello3.Controls.Add(Me.opNuovoVuoto)
        Me.Pannello3.Location = New System.Drawing.Point(12, 25)
        Me.Pannello3.Name = "Pannello3"
        Me.Pannello3.Size = New System.Drawing.Size(417, 120)
        Me.Pannello3.TabIndex = 62
        Me.Pannello3.TabStop = False
        Me.Pannello3.Text = "Opzioni nuovo lavoro"
        '
        'opNuovoModello
        '
        Me.opNuovoModello.AutoSize = True
        Me.opNuovoModello.Location = New System.Drawing.Point(16, 70)
        Me.opNuovoModello.Name = "opNuovoModello"
        Me.opNuovoModello.Size = New System.Drawing.Size(269, 17)
        Me.opNuovoModello.TabIndex = 1
        Me.opNuovoModello.Text = "Nuovo lavoro con impostazioni da file modello (.tmd)"
        Me.opNuovoModello.UseVisualStyleBackColor = True
        '
        'opNuovoVuoto
        '
        Me.opNuovoVuoto.AutoSize = True
        Me.opNuovoVuoto.Checked = True
        Me.opNuovoVuoto.Location = New System.Drawing.Point(16, 36)
        Me.opNuovoVuoto.Name = "opNuovoVuoto"
        Me.opNuovoVuoto.Size = New System.Drawing.Size(224, 17)
        Me.opNuovoVuoto.TabIndex = 0
        Me.opNuovoVuoto.TabStop = True
        Me.opNuovoVuoto.Text = "Nuovo lavoro vuoto con variabili di default"
        Me.opNuovoVuoto.UseVisualStyleBackColor = True
        '
        'frm_NewJobOpts
        '
        Me.AcceptButton = Me.btn_sel
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btn_annulla
        Me.ClientSize = New System.Drawing.Size(441, 216)
        Me.Controls.Add(Me.Pannello3)
        Me.Controls.Add(Me.btn_annulla)
        Me.Controls.Add(Me.btn_sel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frm_NewJobOpts"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Nuovo Lavoro"
        Me.Pannello3.ResumeLayout(False)
        Me.Pannello3.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btn_annulla As System.Windows.Forms.Button
    Friend WithEvents btn_sel As System.Windows.Forms.Button
    Friend WithEvents Pannello3 As System.Windows.Forms.GroupBox
    Friend WithEvents opNuovoModello As System.Windows.Forms.RadioButton
    Friend WithEvents opNuovoVuoto As System.Windows.Forms.RadioButton
End Class

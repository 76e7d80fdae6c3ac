<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_traslaPunti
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

    'Richiesto da Progettazione form Windows
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione form Windows
    'Può essere modificata in Progettazione form Windows.  Non modificarla  
    'nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_traslaPunti))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.txt_coord_z = New System.Windows.Forms.TextBox()
        Me.lbl_coordx = New System.Windows.Forms.Label()
        Me.lbl_coordz = New System.Windows.Forms.Label()
        Me.txt_coord_y = New System.Windows.Forms.TextBox()
        Me.txt_coord_x = New System.Windows.Forms.TextBox()
        Me.lbl_coordy = New System.Windows.Forms.Label()
        Me.txt_fats_z = New System.Windows.Forms.TextBox()
        Me.FQ = New System.Windows.Forms.Label()
        Me.txt_fats_y = New System.Windows.Forms.TextBox()
        Me.LabelFY = New System.Windows.Forms.Label()
        Me.txt_fats_x = New System.Windows.Forms.TextBox()
        Me.LabelFX = New System.Windows.Forms.Label()
        Me.GroupBoxCambio = New System.Windows.Forms.GroupBox()
        Me.rdb_qyx = New System.Windows.Forms.RadioButton()
        Me.rdb_qxy = New System.Windows.Forms.RadioButton()
        Me.rdb_yqx = New System.Windows.Forms.RadioButton()
        Me.rdb_xqy = New System.Windows.Forms.RadioButton()
        Me.rdb_yxq = New System.Windows.Forms.RadioButton()
        Me.rdb_xyq = New System.Windows.Forms.RadioButton()
        Me.btnAnnulla = New System.Windows.Forms.Button()
        Me.btnAvanti = New System.Windows.Forms.Button()
        Me.lbl_libretti = New System.Windows.Forms.Label()
        Me.chk_tuttipunti = New System.Windows.Forms.CheckBox()
        Me.DataGridViewLibretti = New System.Windows.Forms.DataGridView()
        Me.Column1 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.ColonnaLibretto = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColonnaTipo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColonnaStazioni = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColonnaPunti = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GroupBoxCambio.SuspendLayout()
        CType(Me.DataGridViewLibretti, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'txt_coord_z
        '
        Me.txt_coord_z.Location = New System.Drawing.Point(177, 213)
        Me.txt_coord_z.Name = "txt_coord_z"
        Me.txt_coord_z.Size = New System.Drawing.Size(162, 20)
        Me.txt_coord_z.TabIndex = 3
        '
        'lbl_coordx
        '
        Me.lbl_coordx.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_coordx.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_coordx.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_coordx.Location = New System.Drawing.Point(12, 160)
        Me.lbl_coordx.Name = "lbl_coordx"
        Me.lbl_coordx.Size = New System.Drawing.Size(160, 18)
        Me.lbl_coordx.TabIndex = 72
        Me.lbl_coordx.Text = "Traslazione Est"
        Me.lbl_coordx.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_coordz
        '
        Me.lbl_coordz.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_coordz.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_coordz.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_coordz.Location = New System.Drawing.Point(11, 216)
        Me.lbl_coordz.Name = "lbl_coordz"
        Me.lbl_coordz.Size = New System.Drawing.Size(160, 18)
        Me.lbl_coordz.TabIndex = 71
        Me.lbl_coordz.Text = "Traslazione Quota"
        Me.lbl_coordz.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txt_coord_y
        '
        Me.txt_coord_y.Location = New System.Drawing.Point(177, 186)
        Me.txt_coord_y.Name = "txt_coord_y"
        Me.txt_coord_y.Size = New System.Drawing.Size(162, 20)
        Me.txt_coord_y.TabIndex = 2
        '
        'txt_coord_x
        '
        Me.txt_coord_x.Location = New System.Drawing.Point(177, 159)
        Me.txt_coord_x.Name = "txt_coord_x"
        Me.txt_coord_x.Size = New System.Drawing.Size(162, 20)
        Me.txt_coord_x.TabIndex = 1
        '
        'lbl_coordy
        '
        Me.lbl_coordy.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_coordy.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_coordy.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_coordy.Location = New System.Drawing.Point(12, 188)
        Me.lbl_coordy.Name = "lbl_coordy"
        Me.lbl_coordy.Size = New System.Drawing.Size(160, 18)
        Me.lbl_coordy.TabIndex = 68
        Me.lbl_coordy.Text = "Traslazione Nord"
        Me.lbl_coordy.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txt_fats_z
        '
        Me.txt_fats_z.Location = New System.Drawing.Point(177, 294)
        Me.txt_fats_z.Name = "txt_fats_z"
        Me.txt_fats_z.Size = New System.Drawing.Size(162, 20)
        Me.txt_fats_z.TabIndex = 6
        '
        'FQ
        '
        Me.FQ.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.FQ.ForeColor = System.Drawing.SystemColors.Control
        Me.FQ.Location = New System.Drawing.Point(11, 296)
        Me.FQ.Name = "FQ"
        Me.FQ.Size = New System.Drawing.Size(160, 16)
        Me.FQ.TabIndex = 19
        Me.FQ.Text = "Fattore scala quota"
        Me.FQ.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txt_fats_y
        '
        Me.txt_fats_y.Location = New System.Drawing.Point(177, 267)
        Me.txt_fats_y.Name = "txt_fats_y"
        Me.txt_fats_y.Size = New System.Drawing.Size(162, 20)
        Me.txt_fats_y.TabIndex = 5
        '
        'LabelFY
        '
        Me.LabelFY.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.LabelFY.ForeColor = System.Drawing.SystemColors.Control
        Me.LabelFY.Location = New System.Drawing.Point(11, 270)
        Me.LabelFY.Name = "LabelFY"
        Me.LabelFY.Size = New System.Drawing.Size(160, 16)
        Me.LabelFY.TabIndex = 18
        Me.LabelFY.Text = "Fattore scala ordinata"
        Me.LabelFY.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txt_fats_x
        '
        Me.txt_fats_x.Location = New System.Drawing.Point(177, 240)
        Me.txt_fats_x.Name = "txt_fats_x"
        Me.txt_fats_x.Size = New System.Drawing.Size(162, 20)
        Me.txt_fats_x.TabIndex = 4
        '
        'LabelFX
        '
        Me.LabelFX.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.LabelFX.ForeColor = System.Drawing.SystemColors.Control
        Me.LabelFX.Location = New System.Drawing.Point(11, 244)
        Me.LabelFX.Name = "LabelFX"
        Me.LabelFX.Size = New System.Drawing.Size(160, 16)
        Me.LabelFX.TabIndex = 17
        Me.LabelFX.Text = "Fattore scala ascissa"
        Me.LabelFX.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'GroupBoxCambio
        '
        Me.GroupBoxCambio.Controls.Add(Me.rdb_qyx)
        Me.GroupBoxCambio.Controls.Add(Me.rdb_qxy)
        Me.GroupBoxCambio.Controls.Add(Me.rdb_yqx)
        Me.GroupBoxCambio.Controls.Add(Me.rdb_xqy)
        Me.GroupBoxCambio.Controls.Add(Me.rdb_yxq)
        Me.GroupBoxCambio.Controls.Add(Me.rdb_xyq)
        Me.GroupBoxCambio.Location = New System.Drawing.Point(357, 160)
        Me.GroupBoxCambio.Name = "GroupBoxCambio"
        Me.GroupBoxCambio.Size = New System.Drawing.Size(280, 156)
        Me.GroupBoxCambio.TabIndex = 77
        Me.GroupBoxCambio.TabStop = False
        Me.GroupBoxCambio.Text = "Cambio di assi"
        '
        'rdb_qyx
        '
        Me.rdb_qyx.AutoSize = True
        Me.rdb_qyx.Location = New System.Drawing.Point(21, 129)
        Me.rdb_qyx.Name = "rdb_qyx"
        Me.rdb_qyx.Size = New System.Drawing.Size(136, 17)
        Me.rdb_qyx.TabIndex = 13
        Me.rdb_qyx.Text = "Quota-Ordinata-Ascissa"
        '
        'rdb_qxy
        '
        Me.rdb_qxy.AutoSize = True
        Me.rdb_qxy.Location = New System.Drawing.Point(21, 107)
        Me.rdb_qxy.Name = "rdb_qxy"
        Me.rdb_qxy.Size = New System.Drawing.Size(136, 17)
        Me.rdb_qxy.TabIndex = 12
        Me.rdb_qxy.Text = "Quota-Ascissa-Ordinata"
        '
        'rdb_yqx
        '
        Me.rdb_yqx.AutoSize = True
        Me.rdb_yqx.Location = New System.Drawing.Point(21, 85)
        Me.rdb_yqx.Name = "rdb_yqx"
        Me.rdb_yqx.Size = New System.Drawing.Size(136, 17)
        Me.rdb_yqx.TabIndex = 11
        Me.rdb_yqx.Text = "Ordinata-Quota-Ascissa"
        '
        'rdb_xqy
        '
        Me.rdb_xqy.AutoSize = True
        Me.rdb_xqy.Location = New System.Drawing.Point(21, 63)
        Me.rdb_xqy.Name = "rdb_xqy"
        Me.rdb_xqy.Size = New System.Drawing.Size(136, 17)
        Me.rdb_xqy.TabIndex = 10
        Me.rdb_xqy.Text = "Ascissa-Quota-Ordinata"
        '
        'rdb_yxq
        '
        Me.rdb_yxq.AutoSize = True
        Me.rdb_yxq.Location = New System.Drawing.Point(21, 41)
        Me.rdb_yxq.Name = "rdb_yxq"
        Me.rdb_yxq.Size = New System.Drawing.Size(136, 17)
        Me.rdb_yxq.TabIndex = 9
        Me.rdb_yxq.Text = "Ordinata-Ascissa-Quota"
        '
        'rdb_xyq
        '
        Me.rdb_xyq.AutoSize = True
        Me.rdb_xyq.Location = New System.Drawing.Point(21, 19)
        Me.rdb_xyq.Name = "rdb_xyq"
        Me.rdb_xyq.Size = New System.Drawing.Size(136, 17)
        Me.rdb_xyq.TabIndex = 8
        Me.rdb_xyq.Text = "Ascissa-Ordinata-Quota"
        '
        'btnAnnulla
        '
        Me.btnAnnulla.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnAnnulla.Image = CType(resources.GetObject("btnAnnulla.Image"), System.Drawing.Image)
        Me.btnAnnulla.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnAnnulla.Location = New System.Drawing.Point(487, 322)
        Me.btnAnnulla.Name = "btnAnnulla"
        Me.btnAnnulla.Size = New System.Drawing.Size(150, 40)
        Me.btnAnnulla.TabIndex = 79
        Me.btnAnnulla.Text = "A&nnulla"
        Me.btnAnnulla.UseVisualStyleBackColor = True
        '
        'btnAvanti
        '
        Me.btnAvanti.Image = CType(resources.GetObject("btnAvanti.Image"), System.Drawing.Image)
        Me.btnAvanti.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnAvanti.Location = New System.Drawing.Point(322, 322)
        Me.btnAvanti.Name = "btnAvanti"
        Me.btnAvanti.Size = New System.Drawing.Size(150, 40)
        Me.btnAvanti.TabIndex = 78
        Me.btnAvanti.Text = "&Procede"
        Me.btnAvanti.UseVisualStyleBackColor = True
        '
        'lbl_libretti
        '
        Me.lbl_libretti.AutoSize = True
        Me.lbl_libretti.Location = New System.Drawing.Point(8, 30)
        Me.lbl_libretti.Name = "lbl_libretti"
        Me.lbl_libretti.Size = New System.Drawing.Size(149, 13)
        Me.lbl_libretti.TabIndex = 215
        Me.lbl_libretti.Text = "Selezionare i libretti da traslare"
        '
        'chk_tuttipunti
        '
        Me.chk_tuttipunti.AutoSize = True
        Me.chk_tuttipunti.Location = New System.Drawing.Point(8, 9)
        Me.chk_tuttipunti.Name = "chk_tuttipunti"
        Me.chk_tuttipunti.Size = New System.Drawing.Size(123, 17)
        Me.chk_tuttipunti.TabIndex = 214
        Me.chk_tuttipunti.Text = "Seleziona tutti i punti"
        Me.chk_tuttipunti.UseVisualStyleBackColor = True
        '
        'DataGridViewLibretti
        '
        Me.DataGridViewLibretti.AllowUserToResizeRows = False
        Me.DataGridViewLibretti.BackgroundColor = System.Drawing.Color.White
        Me.DataGridViewLibretti.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridViewLibretti.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1, Me.ColonnaLibretto, Me.ColonnaTipo, Me.ColonnaStazioni, Me.ColonnaPunti})
        Me.DataGridViewLibretti.Location = New System.Drawing.Point(8, 49)
        Me.DataGridViewLibretti.Name = "DataGridViewLibretti"
        Me.DataGridViewLibretti.RowHeadersVisible = False
        Me.DataGridViewLibretti.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.DataGridViewLibretti.Size = New System.Drawing.Size(629, 104)
        Me.DataGridViewLibretti.TabIndex = 213
        '
        'Column1
        '
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.White
        DataGridViewCellStyle1.NullValue = False
        DataGridViewCellStyle1.Padding = New System.Windows.Forms.Padding(2)
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Column1.DefaultCellStyle = DataGridViewCellStyle1
        Me.Column1.HeaderText = ""
        Me.Column1.Name = "Column1"
        Me.Column1.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Column1.Width = 22
        '
        'ColonnaLibretto
        '
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.ColonnaLibretto.DefaultCellStyle = DataGridViewCellStyle2
        Me.ColonnaLibretto.HeaderText = "Libretto"
        Me.ColonnaLibretto.Name = "ColonnaLibretto"
        Me.ColonnaLibretto.Width = 300
        '
        'ColonnaTipo
        '
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.ColonnaTipo.DefaultCellStyle = DataGridViewCellStyle3
        Me.ColonnaTipo.HeaderText = "Tipo"
        Me.ColonnaTipo.Name = "ColonnaTipo"
        '
        'ColonnaStazioni
        '
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.ColonnaStazioni.DefaultCellStyle = DataGridViewCellStyle4
        Me.ColonnaStazioni.HeaderText = "Stazioni"
        Me.ColonnaStazioni.Name = "ColonnaStazioni"
        '
        'ColonnaPunti
        '
        Me.ColonnaPunti.HeaderText = "Punti"
        Me.ColonnaPunti.Name = "ColonnaPunti"
        '
        'frm_traslaPunti
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(643, 374)
        Me.ControlBox = False
        Me.Controls.Add(Me.lbl_libretti)
        Me.Controls.Add(Me.chk_tuttipunti)
        Me.Controls.Add(Me.DataGridViewLibretti)
        Me.Controls.Add(Me.btnAnnulla)
        Me.Controls.Add(Me.btnAvanti)
        Me.Controls.Add(Me.txt_fats_z)
        Me.Controls.Add(Me.FQ)
        Me.Controls.Add(Me.GroupBoxCambio)
        Me.Controls.Add(Me.txt_fats_y)
        Me.Controls.Add(Me.txt_coord_z)
        Me.Controls.Add(Me.LabelFY)
        Me.Controls.Add(Me.lbl_coordx)
        Me.Controls.Add(Me.txt_fats_x)
        Me.Controls.Add(Me.LabelFX)
        Me.Controls.Add(Me.lbl_coordz)
        Me.Controls.Add(Me.txt_coord_y)
        Me.Controls.Add(Me.txt_coord_x)
        Me.Controls.Add(Me.lbl_coordy)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frm_traslaPunti"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Trasla punti"
        Me.GroupBoxCambio.ResumeLayout(False)
        Me.GroupBoxCambio.PerformLayout()
        CType(Me.DataGridViewLibretti, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents txt_coord_z As System.Windows.Forms.TextBox
    Public WithEvents lbl_coordx As System.Windows.Forms.Label
    Public WithEvents lbl_coordz As System.Windows.Forms.Label
    Public WithEvents txt_coord_y As System.Windows.Forms.TextBox
    Public WithEvents txt_coord_x As System.Windows.Forms.TextBox
    Public WithEvents lbl_coordy As System.Windows.Forms.Label
    Friend WithEvents txt_fats_z As System.Windows.Forms.TextBox
    Friend WithEvents FQ As System.Windows.Forms.Label
    Friend WithEvents txt_fats_y As System.Windows.Forms.TextBox
    Friend WithEvents LabelFY As System.Windows.Forms.Label
    Friend WithEvents txt_fats_x As System.Windows.Forms.TextBox
    Friend WithEvents LabelFX As System.Windows.Forms.Label
    Friend WithEvents GroupBoxCambio As System.Windows.Forms.GroupBox
    Friend WithEvents rdb_qyx As System.Windows.Forms.RadioButton
    Friend WithEvents rdb_qxy As System.Windows.Forms.RadioButton
    Friend WithEvents rdb_yqx As System.Windows.Forms.RadioButton
    Friend WithEvents rdb_xqy As System.Windows.Forms.RadioButton
    Friend WithEvents rdb_yxq As System.Windows.Forms.RadioButton
    Friend WithEvents rdb_xyq As System.Windows.Forms.RadioButton
    Friend WithEvents btnAnnulla As System.Windows.Forms.Button
    Friend WithEvents btnAvanti As System.Windows.Forms.Button
    Friend WithEvents lbl_libretti As System.Windows.Forms.Label
    Friend WithEvents chk_tuttipunti As System.Windows.Forms.CheckBox
    Friend WithEvents DataGridViewLibretti As System.Windows.Forms.DataGridView
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents ColonnaLibretto As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColonnaTipo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColonnaStazioni As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColonnaPunti As System.Windows.Forms.DataGridViewTextBoxColumn

End Class

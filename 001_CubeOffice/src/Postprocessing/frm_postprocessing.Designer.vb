Namespace Global.Postprocessing
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_postprocessing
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.DataGridViewPunti = New System.Windows.Forms.DataGridView()
        Me.DataGridViewRiepilogo = New System.Windows.Forms.DataGridView()
        Me.lbl_punti = New System.Windows.Forms.Label()
        Me.cmb_punti = New System.Windows.Forms.ComboBox()
        Me.lbl_base = New System.Windows.Forms.Label()
        Me.txt_base = New System.Windows.Forms.TextBox()
        Me.lbl_geocentriche = New System.Windows.Forms.Label()
        Me.txt_baseX = New System.Windows.Forms.TextBox()
        Me.txt_baseY = New System.Windows.Forms.TextBox()
        Me.txt_baseZ = New System.Windows.Forms.TextBox()
        Me.chk_sostituire = New System.Windows.Forms.CheckBox()
        Me.lbl_nuovoLibretto = New System.Windows.Forms.Label()
        Me.txt_nuovoLibretto = New System.Windows.Forms.TextBox()
        Me.lbl_estensione = New System.Windows.Forms.Label()
        Me.txt_estensione = New System.Windows.Forms.TextBox()
        Me.lbl_esito = New System.Windows.Forms.Label()
        Me.btn_ok = New System.Windows.Forms.Button()
        Me.btn_annulla = New System.Windows.Forms.Button()
        Me.colSel = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.colLibretto = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colNome = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colHp = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colInizio = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colDurata = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colStato = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colR0 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colR1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colR2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colR3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.DataGridViewPunti, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridViewRiepilogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DataGridViewPunti
        '
        Me.DataGridViewPunti.AllowUserToAddRows = False
        Me.DataGridViewPunti.RowHeadersVisible = False
        Me.DataGridViewPunti.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colSel, Me.colLibretto, Me.colNome, Me.colHp, Me.colInizio, Me.colDurata, Me.colStato})
        Me.DataGridViewPunti.Location = New System.Drawing.Point(12, 12)
        Me.DataGridViewPunti.Name = "DataGridViewPunti"
        Me.DataGridViewPunti.Size = New System.Drawing.Size(620, 260)
        '
        'DataGridViewRiepilogo
        '
        Me.DataGridViewRiepilogo.AllowUserToAddRows = False
        Me.DataGridViewRiepilogo.RowHeadersVisible = False
        Me.DataGridViewRiepilogo.ReadOnly = True
        Me.DataGridViewRiepilogo.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colR0, Me.colR1, Me.colR2, Me.colR3})
        Me.DataGridViewRiepilogo.Location = New System.Drawing.Point(12, 280)
        Me.DataGridViewRiepilogo.Name = "DataGridViewRiepilogo"
        Me.DataGridViewRiepilogo.Size = New System.Drawing.Size(620, 50)
        '
        'lbl_punti
        '
        Me.lbl_punti.Location = New System.Drawing.Point(12, 342)
        Me.lbl_punti.Name = "lbl_punti"
        Me.lbl_punti.Size = New System.Drawing.Size(100, 20)
        Me.lbl_punti.Text = "Punto"
        '
        'cmb_punti
        '
        Me.cmb_punti.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_punti.Location = New System.Drawing.Point(120, 339)
        Me.cmb_punti.Name = "cmb_punti"
        Me.cmb_punti.Size = New System.Drawing.Size(150, 21)
        '
        'lbl_base
        '
        Me.lbl_base.Location = New System.Drawing.Point(12, 370)
        Me.lbl_base.Name = "lbl_base"
        Me.lbl_base.Size = New System.Drawing.Size(100, 20)
        Me.lbl_base.Text = "Base"
        '
        'txt_base
        '
        Me.txt_base.Location = New System.Drawing.Point(120, 367)
        Me.txt_base.Name = "txt_base"
        Me.txt_base.Size = New System.Drawing.Size(150, 20)
        '
        'lbl_geocentriche
        '
        Me.lbl_geocentriche.Location = New System.Drawing.Point(280, 370)
        Me.lbl_geocentriche.Name = "lbl_geocentriche"
        Me.lbl_geocentriche.Size = New System.Drawing.Size(60, 20)
        Me.lbl_geocentriche.Text = "X Y Z"
        '
        'txt_baseX
        '
        Me.txt_baseX.Location = New System.Drawing.Point(340, 367)
        Me.txt_baseX.Name = "txt_baseX"
        Me.txt_baseX.Size = New System.Drawing.Size(95, 20)
        '
        'txt_baseY
        '
        Me.txt_baseY.Location = New System.Drawing.Point(440, 367)
        Me.txt_baseY.Name = "txt_baseY"
        Me.txt_baseY.Size = New System.Drawing.Size(95, 20)
        '
        'txt_baseZ
        '
        Me.txt_baseZ.Location = New System.Drawing.Point(540, 367)
        Me.txt_baseZ.Name = "txt_baseZ"
        Me.txt_baseZ.Size = New System.Drawing.Size(92, 20)
        '
        'chk_sostituire
        '
        Me.chk_sostituire.Location = New System.Drawing.Point(12, 396)
        Me.chk_sostituire.Name = "chk_sostituire"
        Me.chk_sostituire.Size = New System.Drawing.Size(300, 20)
        Me.chk_sostituire.Text = "Sostituire i punti GPS dei libretti"
        '
        'lbl_nuovoLibretto
        '
        Me.lbl_nuovoLibretto.Location = New System.Drawing.Point(12, 424)
        Me.lbl_nuovoLibretto.Name = "lbl_nuovoLibretto"
        Me.lbl_nuovoLibretto.Size = New System.Drawing.Size(100, 20)
        Me.lbl_nuovoLibretto.Text = "Nuovo libretto"
        '
        'txt_nuovoLibretto
        '
        Me.txt_nuovoLibretto.Location = New System.Drawing.Point(120, 421)
        Me.txt_nuovoLibretto.Name = "txt_nuovoLibretto"
        Me.txt_nuovoLibretto.Size = New System.Drawing.Size(150, 20)
        '
        'lbl_estensione
        '
        Me.lbl_estensione.Location = New System.Drawing.Point(280, 424)
        Me.lbl_estensione.Name = "lbl_estensione"
        Me.lbl_estensione.Size = New System.Drawing.Size(150, 20)
        Me.lbl_estensione.Text = "Estensione dei nomi"
        '
        'txt_estensione
        '
        Me.txt_estensione.Location = New System.Drawing.Point(440, 421)
        Me.txt_estensione.Name = "txt_estensione"
        Me.txt_estensione.Size = New System.Drawing.Size(95, 20)
        '
        'lbl_esito
        '
        Me.lbl_esito.Location = New System.Drawing.Point(12, 452)
        Me.lbl_esito.Name = "lbl_esito"
        Me.lbl_esito.Size = New System.Drawing.Size(450, 20)
        Me.lbl_esito.Text = ""
        '
        'btn_ok
        '
        Me.btn_ok.Location = New System.Drawing.Point(472, 480)
        Me.btn_ok.Name = "btn_ok"
        Me.btn_ok.Size = New System.Drawing.Size(75, 23)
        Me.btn_ok.Text = "OK"
        '
        'btn_annulla
        '
        Me.btn_annulla.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btn_annulla.Location = New System.Drawing.Point(557, 480)
        Me.btn_annulla.Name = "btn_annulla"
        Me.btn_annulla.Size = New System.Drawing.Size(75, 23)
        Me.btn_annulla.Text = "Annulla"
        '
        'colSel
        '
        Me.colSel.Width = 30
        Me.colSel.HeaderText = ""
        '
        'colLibretto
        '
        Me.colLibretto.Width = 110
        Me.colLibretto.HeaderText = "Libretto"
        '
        'colNome
        '
        Me.colNome.Width = 90
        Me.colNome.HeaderText = "Punto"
        '
        'colHp
        '
        Me.colHp.Width = 70
        Me.colHp.HeaderText = "H antenna"
        '
        'colInizio
        '
        Me.colInizio.Width = 150
        Me.colInizio.HeaderText = "Inizio"
        '
        'colDurata
        '
        Me.colDurata.Width = 90
        Me.colDurata.HeaderText = "Durata (s)"
        '
        'colStato
        '
        Me.colStato.Width = 60
        Me.colStato.HeaderText = "Stato"
        '
        'colR0
        '
        Me.colR0.Width = 30
        Me.colR0.HeaderText = ""
        '
        'colR1
        '
        Me.colR1.Width = 200
        Me.colR1.HeaderText = ""
        '
        'colR2
        '
        Me.colR2.Width = 170
        Me.colR2.HeaderText = "Inizio"
        '
        'colR3
        '
        Me.colR3.Width = 170
        Me.colR3.HeaderText = "Fine"
        '
        'frm_postprocessing
        '
        Me.CancelButton = Me.btn_annulla
        Me.ClientSize = New System.Drawing.Size(644, 515)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.DataGridViewPunti, Me.DataGridViewRiepilogo, Me.lbl_punti, Me.cmb_punti, Me.lbl_base, Me.txt_base, Me.lbl_geocentriche, Me.txt_baseX, Me.txt_baseY, Me.txt_baseZ, Me.chk_sostituire, Me.lbl_nuovoLibretto, Me.txt_nuovoLibretto, Me.lbl_estensione, Me.txt_estensione, Me.lbl_esito, Me.btn_ok, Me.btn_annulla})
        Me.Name = "frm_postprocessing"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Post elaborazione punti GPS"
        CType(Me.DataGridViewPunti, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridViewRiepilogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents DataGridViewPunti As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridViewRiepilogo As System.Windows.Forms.DataGridView
    Friend WithEvents lbl_punti As System.Windows.Forms.Label
    Friend WithEvents cmb_punti As System.Windows.Forms.ComboBox
    Friend WithEvents lbl_base As System.Windows.Forms.Label
    Friend WithEvents txt_base As System.Windows.Forms.TextBox
    Friend WithEvents lbl_geocentriche As System.Windows.Forms.Label
    Friend WithEvents txt_baseX As System.Windows.Forms.TextBox
    Friend WithEvents txt_baseY As System.Windows.Forms.TextBox
    Friend WithEvents txt_baseZ As System.Windows.Forms.TextBox
    Friend WithEvents chk_sostituire As System.Windows.Forms.CheckBox
    Friend WithEvents lbl_nuovoLibretto As System.Windows.Forms.Label
    Friend WithEvents txt_nuovoLibretto As System.Windows.Forms.TextBox
    Friend WithEvents lbl_estensione As System.Windows.Forms.Label
    Friend WithEvents txt_estensione As System.Windows.Forms.TextBox
    Friend WithEvents lbl_esito As System.Windows.Forms.Label
    Friend WithEvents btn_ok As System.Windows.Forms.Button
    Friend WithEvents btn_annulla As System.Windows.Forms.Button
    Friend WithEvents colSel As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents colLibretto As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colNome As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colHp As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colInizio As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colDurata As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colStato As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colR0 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colR1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colR2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colR3 As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
End Namespace

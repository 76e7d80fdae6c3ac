<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_TabellaPuntiComuni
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_TabellaPuntiComuni))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.lbl_istruz = New System.Windows.Forms.Label()
        Me.btnAnnulla = New System.Windows.Forms.Button()
        Me.btnAvanti = New System.Windows.Forms.Button()
        Me.DataGridViewPunti = New System.Windows.Forms.DataGridView()
        Me.ColonnaStazione = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColonnaHstazione = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColonnaNome = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColonnaHpunto = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColonnaLetturaOrizzontale = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColonnaLetturaVerticale = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColonnaDistanza = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColonnaInformazione = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColonnaQuotamedia = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Dest = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Dy = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CcolonnaDq = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.MenuStrip = New System.Windows.Forms.MenuStrip()
        Me.LibrettoMisureToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MediaTuttoMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MediaLibrettoMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.Rototrasla_1_MenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Rototrasla_2_MenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.RecuperaInizioMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.CambiaNomeMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.EsceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PictureBoxUndo = New System.Windows.Forms.PictureBox()
        Me.Lbl_messaggio = New System.Windows.Forms.Label()
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        CType(Me.DataGridViewPunti, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MenuStrip.SuspendLayout()
        CType(Me.PictureBoxUndo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lbl_istruz
        '
        Me.lbl_istruz.AutoSize = True
        Me.lbl_istruz.BackColor = System.Drawing.Color.Transparent
        Me.lbl_istruz.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_istruz.ForeColor = System.Drawing.SystemColors.GrayText
        Me.lbl_istruz.Location = New System.Drawing.Point(80, 30)
        Me.lbl_istruz.Name = "lbl_istruz"
        Me.lbl_istruz.Size = New System.Drawing.Size(125, 15)
        Me.lbl_istruz.TabIndex = 30
        Me.lbl_istruz.Text = "Lista punti comuni"
        '
        'btnAnnulla
        '
        Me.btnAnnulla.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnAnnulla.Image = CType(resources.GetObject("btnAnnulla.Image"), System.Drawing.Image)
        Me.btnAnnulla.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnAnnulla.Location = New System.Drawing.Point(820, 495)
        Me.btnAnnulla.Name = "btnAnnulla"
        Me.btnAnnulla.Size = New System.Drawing.Size(150, 40)
        Me.btnAnnulla.TabIndex = 29
        Me.btnAnnulla.Text = "A&nnulla"
        Me.btnAnnulla.UseVisualStyleBackColor = True
        '
        'btnAvanti
        '
        Me.btnAvanti.Image = CType(resources.GetObject("btnAvanti.Image"), System.Drawing.Image)
        Me.btnAvanti.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnAvanti.Location = New System.Drawing.Point(664, 495)
        Me.btnAvanti.Name = "btnAvanti"
        Me.btnAvanti.Size = New System.Drawing.Size(150, 40)
        Me.btnAvanti.TabIndex = 28
        Me.btnAvanti.Text = "&Procede"
        Me.btnAvanti.UseVisualStyleBackColor = True
        '
        'DataGridViewPunti
        '
        Me.DataGridViewPunti.AllowUserToResizeRows = False
        Me.DataGridViewPunti.BackgroundColor = System.Drawing.Color.White
        Me.DataGridViewPunti.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridViewPunti.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ColonnaStazione, Me.ColonnaHstazione, Me.ColonnaNome, Me.ColonnaHpunto, Me.ColonnaLetturaOrizzontale, Me.ColonnaLetturaVerticale, Me.ColonnaDistanza, Me.ColonnaInformazione, Me.ColonnaQuotamedia, Me.Dest, Me.Dy, Me.CcolonnaDq})
        Me.DataGridViewPunti.Location = New System.Drawing.Point(4, 66)
        Me.DataGridViewPunti.Name = "DataGridViewPunti"
        Me.DataGridViewPunti.RowHeadersVisible = False
        Me.DataGridViewPunti.Size = New System.Drawing.Size(967, 423)
        Me.DataGridViewPunti.TabIndex = 209
        '
        'ColonnaStazione
        '
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.ColonnaStazione.DefaultCellStyle = DataGridViewCellStyle1
        Me.ColonnaStazione.FillWeight = 80.0!
        Me.ColonnaStazione.HeaderText = "Libretto"
        Me.ColonnaStazione.Name = "ColonnaStazione"
        Me.ColonnaStazione.Width = 120
        '
        'ColonnaHstazione
        '
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.ColonnaHstazione.DefaultCellStyle = DataGridViewCellStyle2
        Me.ColonnaHstazione.HeaderText = "Stazione"
        Me.ColonnaHstazione.Name = "ColonnaHstazione"
        '
        'ColonnaNome
        '
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.ColonnaNome.DefaultCellStyle = DataGridViewCellStyle3
        Me.ColonnaNome.FillWeight = 80.0!
        Me.ColonnaNome.HeaderText = "Nome"
        Me.ColonnaNome.Name = "ColonnaNome"
        Me.ColonnaNome.Width = 80
        '
        'ColonnaHpunto
        '
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.ColonnaHpunto.DefaultCellStyle = DataGridViewCellStyle4
        Me.ColonnaHpunto.HeaderText = "Est misurata"
        Me.ColonnaHpunto.Name = "ColonnaHpunto"
        Me.ColonnaHpunto.Width = 80
        '
        'ColonnaLetturaOrizzontale
        '
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.ColonnaLetturaOrizzontale.DefaultCellStyle = DataGridViewCellStyle5
        Me.ColonnaLetturaOrizzontale.HeaderText = "Nord misurata"
        Me.ColonnaLetturaOrizzontale.Name = "ColonnaLetturaOrizzontale"
        Me.ColonnaLetturaOrizzontale.Width = 80
        '
        'ColonnaLetturaVerticale
        '
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.ColonnaLetturaVerticale.DefaultCellStyle = DataGridViewCellStyle6
        Me.ColonnaLetturaVerticale.FillWeight = 80.0!
        Me.ColonnaLetturaVerticale.HeaderText = "Quota misurata"
        Me.ColonnaLetturaVerticale.Name = "ColonnaLetturaVerticale"
        Me.ColonnaLetturaVerticale.Width = 80
        '
        'ColonnaDistanza
        '
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.ColonnaDistanza.DefaultCellStyle = DataGridViewCellStyle7
        Me.ColonnaDistanza.FillWeight = 80.0!
        Me.ColonnaDistanza.HeaderText = "Est medio"
        Me.ColonnaDistanza.Name = "ColonnaDistanza"
        Me.ColonnaDistanza.Width = 80
        '
        'ColonnaInformazione
        '
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.ColonnaInformazione.DefaultCellStyle = DataGridViewCellStyle8
        Me.ColonnaInformazione.HeaderText = "Nord medio"
        Me.ColonnaInformazione.Name = "ColonnaInformazione"
        Me.ColonnaInformazione.Width = 80
        '
        'ColonnaQuotamedia
        '
        Me.ColonnaQuotamedia.FillWeight = 80.0!
        Me.ColonnaQuotamedia.HeaderText = "Quota media"
        Me.ColonnaQuotamedia.Name = "ColonnaQuotamedia"
        Me.ColonnaQuotamedia.Width = 80
        '
        'Dest
        '
        Me.Dest.HeaderText = "dEst"
        Me.Dest.Name = "Dest"
        Me.Dest.Width = 60
        '
        'Dy
        '
        Me.Dy.HeaderText = "dNord"
        Me.Dy.Name = "Dy"
        Me.Dy.Width = 60
        '
        'CcolonnaDq
        '
        Me.CcolonnaDq.HeaderText = "dQuota"
        Me.CcolonnaDq.Name = "CcolonnaDq"
        Me.CcolonnaDq.Width = 60
        '
        'MenuStrip
        '
        Me.MenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LibrettoMisureToolStripMenuItem})
        Me.MenuStrip.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip.Name = "MenuStrip"
        Me.MenuStrip.Size = New System.Drawing.Size(977, 24)
        Me.MenuStrip.TabIndex = 234
        Me.MenuStrip.Text = "MenuStrip1"
        '
        'LibrettoMisureToolStripMenuItem
        '
        Me.LibrettoMisureToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MediaTuttoMenuItem, Me.MediaLibrettoMenuItem, Me.ToolStripSeparator2, Me.Rototrasla_1_MenuItem, Me.Rototrasla_2_MenuItem, Me.ToolStripSeparator1, Me.RecuperaInizioMenuItem, Me.ToolStripSeparator4, Me.CambiaNomeMenuItem, Me.ToolStripSeparator3, Me.EsceToolStripMenuItem})
        Me.LibrettoMisureToolStripMenuItem.Name = "LibrettoMisureToolStripMenuItem"
        Me.LibrettoMisureToolStripMenuItem.Size = New System.Drawing.Size(129, 20)
        Me.LibrettoMisureToolStripMenuItem.Text = "Menu gestione punti"
        '
        'MediaTuttoMenuItem
        '
        Me.MediaTuttoMenuItem.Name = "MediaTuttoMenuItem"
        Me.MediaTuttoMenuItem.Size = New System.Drawing.Size(240, 22)
        Me.MediaTuttoMenuItem.Text = "Media tutti i punti comuni"
        '
        'MediaLibrettoMenuItem
        '
        Me.MediaLibrettoMenuItem.Name = "MediaLibrettoMenuItem"
        Me.MediaLibrettoMenuItem.Size = New System.Drawing.Size(240, 22)
        Me.MediaLibrettoMenuItem.Text = "4"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(237, 6)
        '
        'Rototrasla_1_MenuItem
        '
        Me.Rototrasla_1_MenuItem.Name = "Rototrasla_1_MenuItem"
        Me.Rototrasla_1_MenuItem.Size = New System.Drawing.Size(240, 22)
        Me.Rototrasla_1_MenuItem.Text = "1"
        '
        'Rototrasla_2_MenuItem
        '
        Me.Rototrasla_2_MenuItem.Name = "Rototrasla_2_MenuItem"
        Me.Rototrasla_2_MenuItem.Size = New System.Drawing.Size(240, 22)
        Me.Rototrasla_2_MenuItem.Text = "2"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(237, 6)
        '
        'RecuperaInizioMenuItem
        '
        Me.RecuperaInizioMenuItem.Name = "RecuperaInizioMenuItem"
        Me.RecuperaInizioMenuItem.Size = New System.Drawing.Size(240, 22)
        Me.RecuperaInizioMenuItem.Text = "Recupera situazione di partenza"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(237, 6)
        '
        'CambiaNomeMenuItem
        '
        Me.CambiaNomeMenuItem.Name = "CambiaNomeMenuItem"
        Me.CambiaNomeMenuItem.Size = New System.Drawing.Size(240, 22)
        Me.CambiaNomeMenuItem.Text = "3"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(237, 6)
        '
        'EsceToolStripMenuItem
        '
        Me.EsceToolStripMenuItem.Name = "EsceToolStripMenuItem"
        Me.EsceToolStripMenuItem.Size = New System.Drawing.Size(240, 22)
        Me.EsceToolStripMenuItem.Text = "Esce"
        '
        'PictureBoxUndo
        '
        Me.PictureBoxUndo.Image = CType(resources.GetObject("PictureBoxUndo.Image"), System.Drawing.Image)
        Me.PictureBoxUndo.Location = New System.Drawing.Point(937, 27)
        Me.PictureBoxUndo.Name = "PictureBoxUndo"
        Me.PictureBoxUndo.Size = New System.Drawing.Size(28, 28)
        Me.PictureBoxUndo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBoxUndo.TabIndex = 235
        Me.PictureBoxUndo.TabStop = False
        Me.ToolTip.SetToolTip(Me.PictureBoxUndo, "Undo")
        '
        'Lbl_messaggio
        '
        Me.Lbl_messaggio.BackColor = System.Drawing.Color.Transparent
        Me.Lbl_messaggio.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_messaggio.ForeColor = System.Drawing.SystemColors.GrayText
        Me.Lbl_messaggio.Location = New System.Drawing.Point(535, 30)
        Me.Lbl_messaggio.Name = "Lbl_messaggio"
        Me.Lbl_messaggio.Size = New System.Drawing.Size(383, 15)
        Me.Lbl_messaggio.TabIndex = 236
        Me.Lbl_messaggio.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'ToolTip
        '
        Me.ToolTip.ToolTipTitle = "Undo"
        '
        'frm_TabellaPuntiComuni
        '
        Me.AcceptButton = Me.btnAvanti
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnAnnulla
        Me.ClientSize = New System.Drawing.Size(977, 542)
        Me.ControlBox = False
        Me.Controls.Add(Me.Lbl_messaggio)
        Me.Controls.Add(Me.PictureBoxUndo)
        Me.Controls.Add(Me.MenuStrip)
        Me.Controls.Add(Me.DataGridViewPunti)
        Me.Controls.Add(Me.lbl_istruz)
        Me.Controls.Add(Me.btnAnnulla)
        Me.Controls.Add(Me.btnAvanti)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frm_TabellaPuntiComuni"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = " "
        CType(Me.DataGridViewPunti, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MenuStrip.ResumeLayout(False)
        Me.MenuStrip.PerformLayout()
        CType(Me.PictureBoxUndo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lbl_istruz As System.Windows.Forms.Label
    Friend WithEvents btnAnnulla As System.Windows.Forms.Button
    Friend WithEvents btnAvanti As System.Windows.Forms.Button
    Friend WithEvents DataGridViewPunti As System.Windows.Forms.DataGridView
    Friend WithEvents MenuStrip As System.Windows.Forms.MenuStrip
    Friend WithEvents LibrettoMisureToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MediaTuttoMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Rototrasla_1_MenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Rototrasla_2_MenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents RecuperaInizioMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents EsceToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CambiaNomeMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MediaLibrettoMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ColonnaStazione As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColonnaHstazione As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColonnaNome As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColonnaHpunto As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColonnaLetturaOrizzontale As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColonnaLetturaVerticale As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColonnaDistanza As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColonnaInformazione As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColonnaQuotamedia As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Dest As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Dy As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CcolonnaDq As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PictureBoxUndo As System.Windows.Forms.PictureBox
    Friend WithEvents Lbl_messaggio As System.Windows.Forms.Label
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
End Class

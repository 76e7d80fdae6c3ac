<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_CalcoliTopografici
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_CalcoliTopografici))
        Me.btnAnnulla = New System.Windows.Forms.Button()
        Me.btnAvanti = New System.Windows.Forms.Button()
        Me.PanelPoligonale = New System.Windows.Forms.Panel()
        Me.btn_trasferisce = New System.Windows.Forms.Button()
        Me.cbx_compensaQuote = New System.Windows.Forms.CheckBox()
        Me.pct_cancellaTutto = New System.Windows.Forms.PictureBox()
        Me.cbx_calcolaQuote = New System.Windows.Forms.CheckBox()
        Me.pct_cancellaselezionato = New System.Windows.Forms.PictureBox()
        Me.PanelTipo = New System.Windows.Forms.Panel()
        Me.lbl_tipo = New System.Windows.Forms.Label()
        Me.pct_trasferisceTutte = New System.Windows.Forms.PictureBox()
        Me.lbl_vertici = New System.Windows.Forms.Label()
        Me.lst_vertici = New System.Windows.Forms.ListBox()
        Me.lbl_stazioni = New System.Windows.Forms.Label()
        Me.lst_stazioni = New System.Windows.Forms.ListBox()
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.PictureBoxParametriLibretto = New System.Windows.Forms.PictureBox()
        Me.lbl_istruz = New System.Windows.Forms.Label()
        Me.PanelCalcoliVari = New System.Windows.Forms.Panel()
        Me.gpb_intersezioneInversa = New System.Windows.Forms.GroupBox()
        Me.CheckBoxQ3 = New System.Windows.Forms.CheckBox()
        Me.btnInversa = New System.Windows.Forms.Button()
        Me.gpb_intersezioneDiretta = New System.Windows.Forms.GroupBox()
        Me.CheckBoxQ2 = New System.Windows.Forms.CheckBox()
        Me.btnDiretta = New System.Windows.Forms.Button()
        Me.gpb_exCentro = New System.Windows.Forms.GroupBox()
        Me.CheckBoxQ1 = New System.Windows.Forms.CheckBox()
        Me.btnCalcolaexCentro = New System.Windows.Forms.Button()
        Me.txt_distanza2 = New System.Windows.Forms.TextBox()
        Me.txt_lo2 = New System.Windows.Forms.TextBox()
        Me.txt_quota2 = New System.Windows.Forms.TextBox()
        Me.txt_nord2x4 = New System.Windows.Forms.TextBox()
        Me.txt_est2 = New System.Windows.Forms.TextBox()
        Me.rdb2 = New System.Windows.Forms.RadioButton()
        Me.lbl_distanz2 = New System.Windows.Forms.Label()
        Me.lbl_lo2 = New System.Windows.Forms.Label()
        Me.lbl_quota2 = New System.Windows.Forms.Label()
        Me.lbl_nord2 = New System.Windows.Forms.Label()
        Me.lbl_est2 = New System.Windows.Forms.Label()
        Me.txt_dt1 = New System.Windows.Forms.TextBox()
        Me.txt_lo1 = New System.Windows.Forms.TextBox()
        Me.txt_quota1 = New System.Windows.Forms.TextBox()
        Me.txt_nord1 = New System.Windows.Forms.TextBox()
        Me.txt_est1 = New System.Windows.Forms.TextBox()
        Me.rdb_1 = New System.Windows.Forms.RadioButton()
        Me.lbl_distanza1 = New System.Windows.Forms.Label()
        Me.lbl_lo1 = New System.Windows.Forms.Label()
        Me.lbl_quota1 = New System.Windows.Forms.Label()
        Me.lbl_nord1 = New System.Windows.Forms.Label()
        Me.lbl_est1 = New System.Windows.Forms.Label()
        Me.PanelDettaglio = New System.Windows.Forms.Panel()
        Me.txt_quota_minmax = New System.Windows.Forms.TextBox()
        Me.lbl_quota_minmax = New System.Windows.Forms.Label()
        Me.txt_nord_minmax = New System.Windows.Forms.TextBox()
        Me.lbl_nord_minmax = New System.Windows.Forms.Label()
        Me.txt_est_minmax = New System.Windows.Forms.TextBox()
        Me.lbl_est_minmax = New System.Windows.Forms.Label()
        Me.btn_ripete = New System.Windows.Forms.Button()
        Me.btn_conferma = New System.Windows.Forms.Button()
        Me.btn_report = New System.Windows.Forms.Button()
        Me.lbl_avvisoOrientamenti = New System.Windows.Forms.Label()
        Me.Lbl_avvisoStazioniNonCalcolate = New System.Windows.Forms.Label()
        Me.lbl_nonCalcolate = New System.Windows.Forms.Label()
        Me.lst_nonCalcolate = New System.Windows.Forms.ListBox()
        Me.PanelRete = New System.Windows.Forms.Panel()
        Me.gpb_simulazione = New System.Windows.Forms.GroupBox()
        Me.lbl_peso = New System.Windows.Forms.Label()
        Me.txt_peso = New System.Windows.Forms.TextBox()
        Me.ckb_simulazione = New System.Windows.Forms.CheckBox()
        Me.ckb_sqm = New System.Windows.Forms.CheckBox()
        Me.lbl_dacalcolare = New System.Windows.Forms.Label()
        Me.lbl_puntinoti = New System.Windows.Forms.Label()
        Me.lst_puntidacalcolare = New System.Windows.Forms.ListBox()
        Me.lst_puntinoti = New System.Windows.Forms.ListBox()
        Me.gpb_precisioni = New System.Windows.Forms.GroupBox()
        Me.txt_angoli = New System.Windows.Forms.TextBox()
        Me.txt_distanzePPM = New System.Windows.Forms.TextBox()
        Me.txt_distanzeK = New System.Windows.Forms.TextBox()
        Me.btn_assegna = New System.Windows.Forms.Button()
        Me.lbl_Angolo = New System.Windows.Forms.Label()
        Me.lbl_distanzePPM = New System.Windows.Forms.Label()
        Me.lbl_DistanzeK = New System.Windows.Forms.Label()
        Me.gpb_assegnate = New System.Windows.Forms.GroupBox()
        Me.btn_annullaValore = New System.Windows.Forms.Button()
        Me.btn_visualizza = New System.Windows.Forms.Button()
        Me.lst_stazioniIndirizzi = New System.Windows.Forms.ListBox()
        Me.lst_verticiIndirizzi = New System.Windows.Forms.ListBox()
        Me.cbx_considetaUTM = New System.Windows.Forms.CheckBox()
        Me.PanelPoligonale.SuspendLayout()
        CType(Me.pct_cancellaTutto, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pct_cancellaselezionato, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelTipo.SuspendLayout()
        CType(Me.pct_trasferisceTutte, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBoxParametriLibretto, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelCalcoliVari.SuspendLayout()
        Me.gpb_intersezioneInversa.SuspendLayout()
        Me.gpb_intersezioneDiretta.SuspendLayout()
        Me.gpb_exCentro.SuspendLayout()
        Me.PanelDettaglio.SuspendLayout()
        Me.PanelRete.SuspendLayout()
        Me.gpb_simulazione.SuspendLayout()
        Me.gpb_precisioni.SuspendLayout()
        Me.gpb_assegnate.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnAnnulla
        '
        Me.btnAnnulla.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnAnnulla.Image = CType(resources.GetObject("btnAnnulla.Image"), System.Drawing.Image)
        Me.btnAnnulla.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnAnnulla.Location = New System.Drawing.Point(734, 509)
        Me.btnAnnulla.Name = "btnAnnulla"
        Me.btnAnnulla.Size = New System.Drawing.Size(150, 40)
        Me.btnAnnulla.TabIndex = 216
        Me.btnAnnulla.Text = "A&nnulla"
        Me.btnAnnulla.UseVisualStyleBackColor = True
        '
        'btnAvanti
        '
        Me.btnAvanti.Image = CType(resources.GetObject("btnAvanti.Image"), System.Drawing.Image)
        Me.btnAvanti.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnAvanti.Location = New System.Drawing.Point(568, 509)
        Me.btnAvanti.Name = "btnAvanti"
        Me.btnAvanti.Size = New System.Drawing.Size(150, 40)
        Me.btnAvanti.TabIndex = 215
        Me.btnAvanti.Text = "&Procede"
        Me.btnAvanti.UseVisualStyleBackColor = True
        '
        'PanelPoligonale
        '
        Me.PanelPoligonale.Controls.Add(Me.cbx_considetaUTM)
        Me.PanelPoligonale.Controls.Add(Me.btn_trasferisce)
        Me.PanelPoligonale.Controls.Add(Me.cbx_compensaQuote)
        Me.PanelPoligonale.Controls.Add(Me.pct_cancellaTutto)
        Me.PanelPoligonale.Controls.Add(Me.cbx_calcolaQuote)
        Me.PanelPoligonale.Controls.Add(Me.pct_cancellaselezionato)
        Me.PanelPoligonale.Controls.Add(Me.PanelTipo)
        Me.PanelPoligonale.Controls.Add(Me.pct_trasferisceTutte)
        Me.PanelPoligonale.Controls.Add(Me.lbl_vertici)
        Me.PanelPoligonale.Controls.Add(Me.lst_vertici)
        Me.PanelPoligonale.Controls.Add(Me.lbl_stazioni)
        Me.PanelPoligonale.Controls.Add(Me.lst_stazioni)
        Me.PanelPoligonale.Location = New System.Drawing.Point(25, 60)
        Me.PanelPoligonale.Name = "PanelPoligonale"
        Me.PanelPoligonale.Size = New System.Drawing.Size(860, 443)
        Me.PanelPoligonale.TabIndex = 217
        '
        'btn_trasferisce
        '
        Me.btn_trasferisce.Image = CType(resources.GetObject("btn_trasferisce.Image"), System.Drawing.Image)
        Me.btn_trasferisce.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btn_trasferisce.Location = New System.Drawing.Point(270, 389)
        Me.btn_trasferisce.Name = "btn_trasferisce"
        Me.btn_trasferisce.Size = New System.Drawing.Size(150, 40)
        Me.btn_trasferisce.TabIndex = 216
        Me.btn_trasferisce.Text = "&Trasferisce tutto"
        Me.btn_trasferisce.UseVisualStyleBackColor = True
        '
        'cbx_compensaQuote
        '
        Me.cbx_compensaQuote.AutoSize = True
        Me.cbx_compensaQuote.Location = New System.Drawing.Point(535, 397)
        Me.cbx_compensaQuote.Name = "cbx_compensaQuote"
        Me.cbx_compensaQuote.Size = New System.Drawing.Size(188, 17)
        Me.cbx_compensaQuote.TabIndex = 9
        Me.cbx_compensaQuote.Text = "Compensa quote in andat e ritorno"
        Me.cbx_compensaQuote.UseVisualStyleBackColor = True
        '
        'pct_cancellaTutto
        '
        Me.pct_cancellaTutto.Image = CType(resources.GetObject("pct_cancellaTutto.Image"), System.Drawing.Image)
        Me.pct_cancellaTutto.Location = New System.Drawing.Point(489, 392)
        Me.pct_cancellaTutto.Name = "pct_cancellaTutto"
        Me.pct_cancellaTutto.Size = New System.Drawing.Size(24, 24)
        Me.pct_cancellaTutto.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pct_cancellaTutto.TabIndex = 8
        Me.pct_cancellaTutto.TabStop = False
        Me.ToolTip.SetToolTip(Me.pct_cancellaTutto, "Cancella tutti i vertici")
        '
        'cbx_calcolaQuote
        '
        Me.cbx_calcolaQuote.AutoSize = True
        Me.cbx_calcolaQuote.Location = New System.Drawing.Point(535, 417)
        Me.cbx_calcolaQuote.Name = "cbx_calcolaQuote"
        Me.cbx_calcolaQuote.Size = New System.Drawing.Size(91, 17)
        Me.cbx_calcolaQuote.TabIndex = 7
        Me.cbx_calcolaQuote.Text = "Calcola quote"
        Me.cbx_calcolaQuote.UseVisualStyleBackColor = True
        '
        'pct_cancellaselezionato
        '
        Me.pct_cancellaselezionato.Image = CType(resources.GetObject("pct_cancellaselezionato.Image"), System.Drawing.Image)
        Me.pct_cancellaselezionato.Location = New System.Drawing.Point(452, 392)
        Me.pct_cancellaselezionato.Name = "pct_cancellaselezionato"
        Me.pct_cancellaselezionato.Size = New System.Drawing.Size(24, 24)
        Me.pct_cancellaselezionato.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pct_cancellaselezionato.TabIndex = 6
        Me.pct_cancellaselezionato.TabStop = False
        Me.ToolTip.SetToolTip(Me.pct_cancellaselezionato, "Cancella veretice selezionato")
        '
        'PanelTipo
        '
        Me.PanelTipo.BackColor = System.Drawing.Color.Gray
        Me.PanelTipo.Controls.Add(Me.lbl_tipo)
        Me.PanelTipo.Location = New System.Drawing.Point(535, 35)
        Me.PanelTipo.Name = "PanelTipo"
        Me.PanelTipo.Size = New System.Drawing.Size(319, 94)
        Me.PanelTipo.TabIndex = 5
        '
        'lbl_tipo
        '
        Me.lbl_tipo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_tipo.Location = New System.Drawing.Point(23, 30)
        Me.lbl_tipo.Name = "lbl_tipo"
        Me.lbl_tipo.Size = New System.Drawing.Size(278, 24)
        Me.lbl_tipo.TabIndex = 0
        Me.lbl_tipo.Text = "POLIGONALE"
        Me.lbl_tipo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pct_trasferisceTutte
        '
        Me.pct_trasferisceTutte.Image = CType(resources.GetObject("pct_trasferisceTutte.Image"), System.Drawing.Image)
        Me.pct_trasferisceTutte.Location = New System.Drawing.Point(231, 10)
        Me.pct_trasferisceTutte.Name = "pct_trasferisceTutte"
        Me.pct_trasferisceTutte.Size = New System.Drawing.Size(24, 24)
        Me.pct_trasferisceTutte.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pct_trasferisceTutte.TabIndex = 4
        Me.pct_trasferisceTutte.TabStop = False
        Me.ToolTip.SetToolTip(Me.pct_trasferisceTutte, "Trasferisce tutte le stazioni")
        '
        'lbl_vertici
        '
        Me.lbl_vertici.AutoSize = True
        Me.lbl_vertici.Location = New System.Drawing.Point(267, 14)
        Me.lbl_vertici.Name = "lbl_vertici"
        Me.lbl_vertici.Size = New System.Drawing.Size(87, 13)
        Me.lbl_vertici.TabIndex = 3
        Me.lbl_vertici.Text = "Vertici poligonale"
        '
        'lst_vertici
        '
        Me.lst_vertici.FormattingEnabled = True
        Me.lst_vertici.Location = New System.Drawing.Point(270, 35)
        Me.lst_vertici.Name = "lst_vertici"
        Me.lst_vertici.Size = New System.Drawing.Size(243, 342)
        Me.lst_vertici.TabIndex = 2
        '
        'lbl_stazioni
        '
        Me.lbl_stazioni.AutoSize = True
        Me.lbl_stazioni.Location = New System.Drawing.Point(9, 14)
        Me.lbl_stazioni.Name = "lbl_stazioni"
        Me.lbl_stazioni.Size = New System.Drawing.Size(67, 13)
        Me.lbl_stazioni.TabIndex = 1
        Me.lbl_stazioni.Text = "Lista stazioni"
        '
        'lst_stazioni
        '
        Me.lst_stazioni.FormattingEnabled = True
        Me.lst_stazioni.Location = New System.Drawing.Point(12, 35)
        Me.lst_stazioni.Name = "lst_stazioni"
        Me.lst_stazioni.Size = New System.Drawing.Size(243, 394)
        Me.lst_stazioni.TabIndex = 0
        '
        'PictureBoxParametriLibretto
        '
        Me.PictureBoxParametriLibretto.Image = CType(resources.GetObject("PictureBoxParametriLibretto.Image"), System.Drawing.Image)
        Me.PictureBoxParametriLibretto.Location = New System.Drawing.Point(514, 509)
        Me.PictureBoxParametriLibretto.Name = "PictureBoxParametriLibretto"
        Me.PictureBoxParametriLibretto.Size = New System.Drawing.Size(30, 30)
        Me.PictureBoxParametriLibretto.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBoxParametriLibretto.TabIndex = 316
        Me.PictureBoxParametriLibretto.TabStop = False
        Me.ToolTip.SetToolTip(Me.PictureBoxParametriLibretto, "Parametri di lavoro")
        '
        'lbl_istruz
        '
        Me.lbl_istruz.AutoSize = True
        Me.lbl_istruz.Location = New System.Drawing.Point(80, 30)
        Me.lbl_istruz.Name = "lbl_istruz"
        Me.lbl_istruz.Size = New System.Drawing.Size(94, 13)
        Me.lbl_istruz.TabIndex = 218
        Me.lbl_istruz.Text = "Tipo di operazione"
        '
        'PanelCalcoliVari
        '
        Me.PanelCalcoliVari.Controls.Add(Me.gpb_intersezioneInversa)
        Me.PanelCalcoliVari.Controls.Add(Me.gpb_intersezioneDiretta)
        Me.PanelCalcoliVari.Controls.Add(Me.gpb_exCentro)
        Me.PanelCalcoliVari.Location = New System.Drawing.Point(183, 540)
        Me.PanelCalcoliVari.Name = "PanelCalcoliVari"
        Me.PanelCalcoliVari.Size = New System.Drawing.Size(860, 443)
        Me.PanelCalcoliVari.TabIndex = 219
        '
        'gpb_intersezioneInversa
        '
        Me.gpb_intersezioneInversa.Controls.Add(Me.CheckBoxQ3)
        Me.gpb_intersezioneInversa.Controls.Add(Me.btnInversa)
        Me.gpb_intersezioneInversa.Location = New System.Drawing.Point(544, 388)
        Me.gpb_intersezioneInversa.Name = "gpb_intersezioneInversa"
        Me.gpb_intersezioneInversa.Size = New System.Drawing.Size(306, 51)
        Me.gpb_intersezioneInversa.TabIndex = 13
        Me.gpb_intersezioneInversa.TabStop = False
        Me.gpb_intersezioneInversa.Text = "Intersezione inversa"
        '
        'CheckBoxQ3
        '
        Me.CheckBoxQ3.AutoSize = True
        Me.CheckBoxQ3.Location = New System.Drawing.Point(13, 23)
        Me.CheckBoxQ3.Name = "CheckBoxQ3"
        Me.CheckBoxQ3.Size = New System.Drawing.Size(91, 17)
        Me.CheckBoxQ3.TabIndex = 286
        Me.CheckBoxQ3.Text = "Calcola quote"
        Me.CheckBoxQ3.UseVisualStyleBackColor = True
        '
        'btnInversa
        '
        Me.btnInversa.Image = CType(resources.GetObject("btnInversa.Image"), System.Drawing.Image)
        Me.btnInversa.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnInversa.Location = New System.Drawing.Point(130, 19)
        Me.btnInversa.Name = "btnInversa"
        Me.btnInversa.Size = New System.Drawing.Size(174, 23)
        Me.btnInversa.TabIndex = 284
        Me.btnInversa.Text = "Calcola inters. inversa"
        Me.btnInversa.UseVisualStyleBackColor = True
        '
        'gpb_intersezioneDiretta
        '
        Me.gpb_intersezioneDiretta.Controls.Add(Me.CheckBoxQ2)
        Me.gpb_intersezioneDiretta.Controls.Add(Me.btnDiretta)
        Me.gpb_intersezioneDiretta.Location = New System.Drawing.Point(543, 335)
        Me.gpb_intersezioneDiretta.Name = "gpb_intersezioneDiretta"
        Me.gpb_intersezioneDiretta.Size = New System.Drawing.Size(306, 51)
        Me.gpb_intersezioneDiretta.TabIndex = 12
        Me.gpb_intersezioneDiretta.TabStop = False
        Me.gpb_intersezioneDiretta.Text = "Intersezione diretta"
        '
        'CheckBoxQ2
        '
        Me.CheckBoxQ2.AutoSize = True
        Me.CheckBoxQ2.Location = New System.Drawing.Point(14, 23)
        Me.CheckBoxQ2.Name = "CheckBoxQ2"
        Me.CheckBoxQ2.Size = New System.Drawing.Size(91, 17)
        Me.CheckBoxQ2.TabIndex = 285
        Me.CheckBoxQ2.Text = "Calcola quote"
        Me.CheckBoxQ2.UseVisualStyleBackColor = True
        '
        'btnDiretta
        '
        Me.btnDiretta.Image = CType(resources.GetObject("btnDiretta.Image"), System.Drawing.Image)
        Me.btnDiretta.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnDiretta.Location = New System.Drawing.Point(131, 19)
        Me.btnDiretta.Name = "btnDiretta"
        Me.btnDiretta.Size = New System.Drawing.Size(173, 23)
        Me.btnDiretta.TabIndex = 284
        Me.btnDiretta.Text = "Calcola inters. diretta"
        Me.btnDiretta.UseVisualStyleBackColor = True
        '
        'gpb_exCentro
        '
        Me.gpb_exCentro.Controls.Add(Me.CheckBoxQ1)
        Me.gpb_exCentro.Controls.Add(Me.btnCalcolaexCentro)
        Me.gpb_exCentro.Controls.Add(Me.txt_distanza2)
        Me.gpb_exCentro.Controls.Add(Me.txt_lo2)
        Me.gpb_exCentro.Controls.Add(Me.txt_quota2)
        Me.gpb_exCentro.Controls.Add(Me.txt_nord2x4)
        Me.gpb_exCentro.Controls.Add(Me.txt_est2)
        Me.gpb_exCentro.Controls.Add(Me.rdb2)
        Me.gpb_exCentro.Controls.Add(Me.lbl_distanz2)
        Me.gpb_exCentro.Controls.Add(Me.lbl_lo2)
        Me.gpb_exCentro.Controls.Add(Me.lbl_quota2)
        Me.gpb_exCentro.Controls.Add(Me.lbl_nord2)
        Me.gpb_exCentro.Controls.Add(Me.lbl_est2)
        Me.gpb_exCentro.Controls.Add(Me.txt_dt1)
        Me.gpb_exCentro.Controls.Add(Me.txt_lo1)
        Me.gpb_exCentro.Controls.Add(Me.txt_quota1)
        Me.gpb_exCentro.Controls.Add(Me.txt_nord1)
        Me.gpb_exCentro.Controls.Add(Me.txt_est1)
        Me.gpb_exCentro.Controls.Add(Me.rdb_1)
        Me.gpb_exCentro.Controls.Add(Me.lbl_distanza1)
        Me.gpb_exCentro.Controls.Add(Me.lbl_lo1)
        Me.gpb_exCentro.Controls.Add(Me.lbl_quota1)
        Me.gpb_exCentro.Controls.Add(Me.lbl_nord1)
        Me.gpb_exCentro.Controls.Add(Me.lbl_est1)
        Me.gpb_exCentro.Location = New System.Drawing.Point(542, 31)
        Me.gpb_exCentro.Name = "gpb_exCentro"
        Me.gpb_exCentro.Size = New System.Drawing.Size(312, 302)
        Me.gpb_exCentro.TabIndex = 11
        Me.gpb_exCentro.TabStop = False
        Me.gpb_exCentro.Text = "Ex centro"
        '
        'CheckBoxQ1
        '
        Me.CheckBoxQ1.AutoSize = True
        Me.CheckBoxQ1.Location = New System.Drawing.Point(15, 269)
        Me.CheckBoxQ1.Name = "CheckBoxQ1"
        Me.CheckBoxQ1.Size = New System.Drawing.Size(91, 17)
        Me.CheckBoxQ1.TabIndex = 284
        Me.CheckBoxQ1.Text = "Calcola quote"
        Me.CheckBoxQ1.UseVisualStyleBackColor = True
        '
        'btnCalcolaexCentro
        '
        Me.btnCalcolaexCentro.Image = CType(resources.GetObject("btnCalcolaexCentro.Image"), System.Drawing.Image)
        Me.btnCalcolaexCentro.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnCalcolaexCentro.Location = New System.Drawing.Point(132, 269)
        Me.btnCalcolaexCentro.Name = "btnCalcolaexCentro"
        Me.btnCalcolaexCentro.Size = New System.Drawing.Size(173, 23)
        Me.btnCalcolaexCentro.TabIndex = 283
        Me.btnCalcolaexCentro.Text = "&Calcola ex centro"
        Me.btnCalcolaexCentro.UseVisualStyleBackColor = True
        '
        'txt_distanza2
        '
        Me.txt_distanza2.Location = New System.Drawing.Point(132, 244)
        Me.txt_distanza2.Name = "txt_distanza2"
        Me.txt_distanza2.Size = New System.Drawing.Size(173, 20)
        Me.txt_distanza2.TabIndex = 282
        '
        'txt_lo2
        '
        Me.txt_lo2.Location = New System.Drawing.Point(132, 223)
        Me.txt_lo2.Name = "txt_lo2"
        Me.txt_lo2.Size = New System.Drawing.Size(173, 20)
        Me.txt_lo2.TabIndex = 281
        '
        'txt_quota2
        '
        Me.txt_quota2.Location = New System.Drawing.Point(132, 202)
        Me.txt_quota2.Name = "txt_quota2"
        Me.txt_quota2.Size = New System.Drawing.Size(173, 20)
        Me.txt_quota2.TabIndex = 280
        '
        'txt_nord2x4
        '
        Me.txt_nord2x4.Location = New System.Drawing.Point(132, 181)
        Me.txt_nord2x4.Name = "txt_nord2x4"
        Me.txt_nord2x4.Size = New System.Drawing.Size(173, 20)
        Me.txt_nord2x4.TabIndex = 279
        '
        'txt_est2
        '
        Me.txt_est2.Location = New System.Drawing.Point(132, 160)
        Me.txt_est2.Name = "txt_est2"
        Me.txt_est2.Size = New System.Drawing.Size(173, 20)
        Me.txt_est2.TabIndex = 278
        '
        'rdb2
        '
        Me.rdb2.AutoSize = True
        Me.rdb2.Location = New System.Drawing.Point(9, 141)
        Me.rdb2.Name = "rdb2"
        Me.rdb2.Size = New System.Drawing.Size(14, 13)
        Me.rdb2.TabIndex = 277
        Me.rdb2.TabStop = True
        Me.rdb2.UseVisualStyleBackColor = True
        '
        'lbl_distanz2
        '
        Me.lbl_distanz2.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_distanz2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_distanz2.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_distanz2.Location = New System.Drawing.Point(10, 243)
        Me.lbl_distanz2.Name = "lbl_distanz2"
        Me.lbl_distanz2.Size = New System.Drawing.Size(116, 18)
        Me.lbl_distanz2.TabIndex = 276
        Me.lbl_distanz2.Text = "Distanza"
        Me.lbl_distanz2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lbl_lo2
        '
        Me.lbl_lo2.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_lo2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_lo2.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_lo2.Location = New System.Drawing.Point(10, 222)
        Me.lbl_lo2.Name = "lbl_lo2"
        Me.lbl_lo2.Size = New System.Drawing.Size(116, 18)
        Me.lbl_lo2.TabIndex = 275
        Me.lbl_lo2.Text = "L. orizzontale"
        Me.lbl_lo2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lbl_quota2
        '
        Me.lbl_quota2.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_quota2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_quota2.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_quota2.Location = New System.Drawing.Point(10, 201)
        Me.lbl_quota2.Name = "lbl_quota2"
        Me.lbl_quota2.Size = New System.Drawing.Size(116, 18)
        Me.lbl_quota2.TabIndex = 274
        Me.lbl_quota2.Text = "Quota"
        Me.lbl_quota2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lbl_nord2
        '
        Me.lbl_nord2.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_nord2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_nord2.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_nord2.Location = New System.Drawing.Point(10, 180)
        Me.lbl_nord2.Name = "lbl_nord2"
        Me.lbl_nord2.Size = New System.Drawing.Size(116, 18)
        Me.lbl_nord2.TabIndex = 273
        Me.lbl_nord2.Text = "Nord"
        Me.lbl_nord2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lbl_est2
        '
        Me.lbl_est2.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_est2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_est2.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_est2.Location = New System.Drawing.Point(10, 160)
        Me.lbl_est2.Name = "lbl_est2"
        Me.lbl_est2.Size = New System.Drawing.Size(116, 18)
        Me.lbl_est2.TabIndex = 272
        Me.lbl_est2.Text = "Est"
        Me.lbl_est2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txt_dt1
        '
        Me.txt_dt1.Location = New System.Drawing.Point(132, 121)
        Me.txt_dt1.Name = "txt_dt1"
        Me.txt_dt1.Size = New System.Drawing.Size(173, 20)
        Me.txt_dt1.TabIndex = 271
        '
        'txt_lo1
        '
        Me.txt_lo1.Location = New System.Drawing.Point(132, 100)
        Me.txt_lo1.Name = "txt_lo1"
        Me.txt_lo1.Size = New System.Drawing.Size(173, 20)
        Me.txt_lo1.TabIndex = 270
        '
        'txt_quota1
        '
        Me.txt_quota1.Location = New System.Drawing.Point(132, 79)
        Me.txt_quota1.Name = "txt_quota1"
        Me.txt_quota1.Size = New System.Drawing.Size(173, 20)
        Me.txt_quota1.TabIndex = 269
        '
        'txt_nord1
        '
        Me.txt_nord1.Location = New System.Drawing.Point(132, 58)
        Me.txt_nord1.Name = "txt_nord1"
        Me.txt_nord1.Size = New System.Drawing.Size(173, 20)
        Me.txt_nord1.TabIndex = 268
        '
        'txt_est1
        '
        Me.txt_est1.Location = New System.Drawing.Point(132, 37)
        Me.txt_est1.Name = "txt_est1"
        Me.txt_est1.Size = New System.Drawing.Size(173, 20)
        Me.txt_est1.TabIndex = 267
        '
        'rdb_1
        '
        Me.rdb_1.AutoSize = True
        Me.rdb_1.Location = New System.Drawing.Point(9, 18)
        Me.rdb_1.Name = "rdb_1"
        Me.rdb_1.Size = New System.Drawing.Size(14, 13)
        Me.rdb_1.TabIndex = 266
        Me.rdb_1.TabStop = True
        Me.rdb_1.UseVisualStyleBackColor = True
        '
        'lbl_distanza1
        '
        Me.lbl_distanza1.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_distanza1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_distanza1.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_distanza1.Location = New System.Drawing.Point(10, 120)
        Me.lbl_distanza1.Name = "lbl_distanza1"
        Me.lbl_distanza1.Size = New System.Drawing.Size(116, 18)
        Me.lbl_distanza1.TabIndex = 265
        Me.lbl_distanza1.Text = "Distanza"
        Me.lbl_distanza1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lbl_lo1
        '
        Me.lbl_lo1.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_lo1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_lo1.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_lo1.Location = New System.Drawing.Point(10, 99)
        Me.lbl_lo1.Name = "lbl_lo1"
        Me.lbl_lo1.Size = New System.Drawing.Size(116, 18)
        Me.lbl_lo1.TabIndex = 264
        Me.lbl_lo1.Text = "L. orizzontale"
        Me.lbl_lo1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lbl_quota1
        '
        Me.lbl_quota1.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_quota1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_quota1.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_quota1.Location = New System.Drawing.Point(10, 78)
        Me.lbl_quota1.Name = "lbl_quota1"
        Me.lbl_quota1.Size = New System.Drawing.Size(116, 18)
        Me.lbl_quota1.TabIndex = 263
        Me.lbl_quota1.Text = "Quota"
        Me.lbl_quota1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lbl_nord1
        '
        Me.lbl_nord1.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_nord1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_nord1.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_nord1.Location = New System.Drawing.Point(10, 57)
        Me.lbl_nord1.Name = "lbl_nord1"
        Me.lbl_nord1.Size = New System.Drawing.Size(116, 18)
        Me.lbl_nord1.TabIndex = 262
        Me.lbl_nord1.Text = "Nord"
        Me.lbl_nord1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lbl_est1
        '
        Me.lbl_est1.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_est1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_est1.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_est1.Location = New System.Drawing.Point(10, 37)
        Me.lbl_est1.Name = "lbl_est1"
        Me.lbl_est1.Size = New System.Drawing.Size(116, 18)
        Me.lbl_est1.TabIndex = 261
        Me.lbl_est1.Text = "Est"
        Me.lbl_est1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PanelDettaglio
        '
        Me.PanelDettaglio.Controls.Add(Me.txt_quota_minmax)
        Me.PanelDettaglio.Controls.Add(Me.lbl_quota_minmax)
        Me.PanelDettaglio.Controls.Add(Me.txt_nord_minmax)
        Me.PanelDettaglio.Controls.Add(Me.lbl_nord_minmax)
        Me.PanelDettaglio.Controls.Add(Me.txt_est_minmax)
        Me.PanelDettaglio.Controls.Add(Me.lbl_est_minmax)
        Me.PanelDettaglio.Controls.Add(Me.btn_ripete)
        Me.PanelDettaglio.Controls.Add(Me.btn_conferma)
        Me.PanelDettaglio.Controls.Add(Me.btn_report)
        Me.PanelDettaglio.Controls.Add(Me.lbl_avvisoOrientamenti)
        Me.PanelDettaglio.Controls.Add(Me.Lbl_avvisoStazioniNonCalcolate)
        Me.PanelDettaglio.Controls.Add(Me.lbl_nonCalcolate)
        Me.PanelDettaglio.Controls.Add(Me.lst_nonCalcolate)
        Me.PanelDettaglio.Location = New System.Drawing.Point(727, 12)
        Me.PanelDettaglio.Name = "PanelDettaglio"
        Me.PanelDettaglio.Size = New System.Drawing.Size(860, 443)
        Me.PanelDettaglio.TabIndex = 220
        '
        'txt_quota_minmax
        '
        Me.txt_quota_minmax.Location = New System.Drawing.Point(710, 338)
        Me.txt_quota_minmax.Name = "txt_quota_minmax"
        Me.txt_quota_minmax.ReadOnly = True
        Me.txt_quota_minmax.Size = New System.Drawing.Size(137, 20)
        Me.txt_quota_minmax.TabIndex = 229
        '
        'lbl_quota_minmax
        '
        Me.lbl_quota_minmax.AutoSize = True
        Me.lbl_quota_minmax.Location = New System.Drawing.Point(708, 322)
        Me.lbl_quota_minmax.Name = "lbl_quota_minmax"
        Me.lbl_quota_minmax.Size = New System.Drawing.Size(97, 13)
        Me.lbl_quota_minmax.TabIndex = 228
        Me.lbl_quota_minmax.Text = "Diff. quota min max"
        '
        'txt_nord_minmax
        '
        Me.txt_nord_minmax.Location = New System.Drawing.Point(710, 294)
        Me.txt_nord_minmax.Name = "txt_nord_minmax"
        Me.txt_nord_minmax.ReadOnly = True
        Me.txt_nord_minmax.Size = New System.Drawing.Size(137, 20)
        Me.txt_nord_minmax.TabIndex = 227
        '
        'lbl_nord_minmax
        '
        Me.lbl_nord_minmax.AutoSize = True
        Me.lbl_nord_minmax.Location = New System.Drawing.Point(708, 278)
        Me.lbl_nord_minmax.Name = "lbl_nord_minmax"
        Me.lbl_nord_minmax.Size = New System.Drawing.Size(93, 13)
        Me.lbl_nord_minmax.TabIndex = 226
        Me.lbl_nord_minmax.Text = "Diff. Nord min max"
        '
        'txt_est_minmax
        '
        Me.txt_est_minmax.Location = New System.Drawing.Point(710, 246)
        Me.txt_est_minmax.Name = "txt_est_minmax"
        Me.txt_est_minmax.ReadOnly = True
        Me.txt_est_minmax.Size = New System.Drawing.Size(137, 20)
        Me.txt_est_minmax.TabIndex = 225
        '
        'lbl_est_minmax
        '
        Me.lbl_est_minmax.AutoSize = True
        Me.lbl_est_minmax.Location = New System.Drawing.Point(708, 230)
        Me.lbl_est_minmax.Name = "lbl_est_minmax"
        Me.lbl_est_minmax.Size = New System.Drawing.Size(85, 13)
        Me.lbl_est_minmax.TabIndex = 224
        Me.lbl_est_minmax.Text = "Diff. Est min max"
        '
        'btn_ripete
        '
        Me.btn_ripete.Image = CType(resources.GetObject("btn_ripete.Image"), System.Drawing.Image)
        Me.btn_ripete.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btn_ripete.Location = New System.Drawing.Point(528, 335)
        Me.btn_ripete.Name = "btn_ripete"
        Me.btn_ripete.Size = New System.Drawing.Size(150, 40)
        Me.btn_ripete.TabIndex = 223
        Me.btn_ripete.Text = "&Ripete calcolo"
        Me.btn_ripete.UseVisualStyleBackColor = True
        '
        'btn_conferma
        '
        Me.btn_conferma.Image = CType(resources.GetObject("btn_conferma.Image"), System.Drawing.Image)
        Me.btn_conferma.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btn_conferma.Location = New System.Drawing.Point(528, 283)
        Me.btn_conferma.Name = "btn_conferma"
        Me.btn_conferma.Size = New System.Drawing.Size(150, 40)
        Me.btn_conferma.TabIndex = 222
        Me.btn_conferma.Text = "&Conferma calcolo"
        Me.btn_conferma.UseVisualStyleBackColor = True
        '
        'btn_report
        '
        Me.btn_report.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btn_report.Location = New System.Drawing.Point(528, 230)
        Me.btn_report.Name = "btn_report"
        Me.btn_report.Size = New System.Drawing.Size(150, 40)
        Me.btn_report.TabIndex = 221
        Me.btn_report.Text = "&Visualizza report"
        Me.btn_report.UseVisualStyleBackColor = True
        '
        'lbl_avvisoOrientamenti
        '
        Me.lbl_avvisoOrientamenti.AutoSize = True
        Me.lbl_avvisoOrientamenti.Location = New System.Drawing.Point(529, 189)
        Me.lbl_avvisoOrientamenti.Name = "lbl_avvisoOrientamenti"
        Me.lbl_avvisoOrientamenti.Size = New System.Drawing.Size(13, 13)
        Me.lbl_avvisoOrientamenti.TabIndex = 220
        Me.lbl_avvisoOrientamenti.Text = "2"
        '
        'Lbl_avvisoStazioniNonCalcolate
        '
        Me.Lbl_avvisoStazioniNonCalcolate.AutoSize = True
        Me.Lbl_avvisoStazioniNonCalcolate.Location = New System.Drawing.Point(529, 146)
        Me.Lbl_avvisoStazioniNonCalcolate.Name = "Lbl_avvisoStazioniNonCalcolate"
        Me.Lbl_avvisoStazioniNonCalcolate.Size = New System.Drawing.Size(13, 13)
        Me.Lbl_avvisoStazioniNonCalcolate.TabIndex = 219
        Me.Lbl_avvisoStazioniNonCalcolate.Text = "1"
        '
        'lbl_nonCalcolate
        '
        Me.lbl_nonCalcolate.AutoSize = True
        Me.lbl_nonCalcolate.Location = New System.Drawing.Point(525, 14)
        Me.lbl_nonCalcolate.Name = "lbl_nonCalcolate"
        Me.lbl_nonCalcolate.Size = New System.Drawing.Size(111, 13)
        Me.lbl_nonCalcolate.TabIndex = 4
        Me.lbl_nonCalcolate.Text = "Stazioni non calcolate"
        '
        'lst_nonCalcolate
        '
        Me.lst_nonCalcolate.FormattingEnabled = True
        Me.lst_nonCalcolate.Location = New System.Drawing.Point(528, 35)
        Me.lst_nonCalcolate.Name = "lst_nonCalcolate"
        Me.lst_nonCalcolate.Size = New System.Drawing.Size(319, 95)
        Me.lst_nonCalcolate.TabIndex = 0
        '
        'PanelRete
        '
        Me.PanelRete.Controls.Add(Me.gpb_simulazione)
        Me.PanelRete.Controls.Add(Me.ckb_sqm)
        Me.PanelRete.Controls.Add(Me.lbl_dacalcolare)
        Me.PanelRete.Controls.Add(Me.lbl_puntinoti)
        Me.PanelRete.Controls.Add(Me.lst_puntidacalcolare)
        Me.PanelRete.Controls.Add(Me.lst_puntinoti)
        Me.PanelRete.Controls.Add(Me.gpb_precisioni)
        Me.PanelRete.Location = New System.Drawing.Point(808, 509)
        Me.PanelRete.Name = "PanelRete"
        Me.PanelRete.Size = New System.Drawing.Size(860, 443)
        Me.PanelRete.TabIndex = 221
        '
        'gpb_simulazione
        '
        Me.gpb_simulazione.Controls.Add(Me.lbl_peso)
        Me.gpb_simulazione.Controls.Add(Me.txt_peso)
        Me.gpb_simulazione.Controls.Add(Me.ckb_simulazione)
        Me.gpb_simulazione.Location = New System.Drawing.Point(15, 326)
        Me.gpb_simulazione.Name = "gpb_simulazione"
        Me.gpb_simulazione.Size = New System.Drawing.Size(264, 96)
        Me.gpb_simulazione.TabIndex = 6
        Me.gpb_simulazione.TabStop = False
        Me.gpb_simulazione.Text = "Simulazione"
        '
        'lbl_peso
        '
        Me.lbl_peso.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_peso.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_peso.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_peso.Location = New System.Drawing.Point(-4, 50)
        Me.lbl_peso.Name = "lbl_peso"
        Me.lbl_peso.Size = New System.Drawing.Size(129, 18)
        Me.lbl_peso.TabIndex = 265
        Me.lbl_peso.Text = "SQM per unità di peso"
        Me.lbl_peso.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txt_peso
        '
        Me.txt_peso.Location = New System.Drawing.Point(125, 50)
        Me.txt_peso.Name = "txt_peso"
        Me.txt_peso.Size = New System.Drawing.Size(131, 20)
        Me.txt_peso.TabIndex = 264
        '
        'ckb_simulazione
        '
        Me.ckb_simulazione.AutoSize = True
        Me.ckb_simulazione.Location = New System.Drawing.Point(6, 25)
        Me.ckb_simulazione.Name = "ckb_simulazione"
        Me.ckb_simulazione.Size = New System.Drawing.Size(119, 17)
        Me.ckb_simulazione.TabIndex = 6
        Me.ckb_simulazione.Text = "Esegue simulazione"
        Me.ckb_simulazione.UseVisualStyleBackColor = True
        '
        'ckb_sqm
        '
        Me.ckb_sqm.AutoSize = True
        Me.ckb_sqm.Location = New System.Drawing.Point(16, 298)
        Me.ckb_sqm.Name = "ckb_sqm"
        Me.ckb_sqm.Size = New System.Drawing.Size(134, 17)
        Me.ckb_sqm.TabIndex = 5
        Me.ckb_sqm.Text = "Calcola e stampa SQM"
        Me.ckb_sqm.UseVisualStyleBackColor = True
        '
        'lbl_dacalcolare
        '
        Me.lbl_dacalcolare.AutoSize = True
        Me.lbl_dacalcolare.Location = New System.Drawing.Point(573, 24)
        Me.lbl_dacalcolare.Name = "lbl_dacalcolare"
        Me.lbl_dacalcolare.Size = New System.Drawing.Size(92, 13)
        Me.lbl_dacalcolare.TabIndex = 4
        Me.lbl_dacalcolare.Text = "Punti da calcolare"
        '
        'lbl_puntinoti
        '
        Me.lbl_puntinoti.AutoSize = True
        Me.lbl_puntinoti.Location = New System.Drawing.Point(298, 24)
        Me.lbl_puntinoti.Name = "lbl_puntinoti"
        Me.lbl_puntinoti.Size = New System.Drawing.Size(51, 13)
        Me.lbl_puntinoti.TabIndex = 3
        Me.lbl_puntinoti.Text = "Punti noti"
        '
        'lst_puntidacalcolare
        '
        Me.lst_puntidacalcolare.FormattingEnabled = True
        Me.lst_puntidacalcolare.Location = New System.Drawing.Point(576, 38)
        Me.lst_puntidacalcolare.Name = "lst_puntidacalcolare"
        Me.lst_puntidacalcolare.Size = New System.Drawing.Size(269, 381)
        Me.lst_puntidacalcolare.TabIndex = 2
        '
        'lst_puntinoti
        '
        Me.lst_puntinoti.FormattingEnabled = True
        Me.lst_puntinoti.Location = New System.Drawing.Point(292, 38)
        Me.lst_puntinoti.Name = "lst_puntinoti"
        Me.lst_puntinoti.Size = New System.Drawing.Size(269, 381)
        Me.lst_puntinoti.TabIndex = 1
        '
        'gpb_precisioni
        '
        Me.gpb_precisioni.Controls.Add(Me.txt_angoli)
        Me.gpb_precisioni.Controls.Add(Me.txt_distanzePPM)
        Me.gpb_precisioni.Controls.Add(Me.txt_distanzeK)
        Me.gpb_precisioni.Controls.Add(Me.btn_assegna)
        Me.gpb_precisioni.Controls.Add(Me.lbl_Angolo)
        Me.gpb_precisioni.Controls.Add(Me.lbl_distanzePPM)
        Me.gpb_precisioni.Controls.Add(Me.lbl_DistanzeK)
        Me.gpb_precisioni.Controls.Add(Me.gpb_assegnate)
        Me.gpb_precisioni.Location = New System.Drawing.Point(8, 17)
        Me.gpb_precisioni.Name = "gpb_precisioni"
        Me.gpb_precisioni.Size = New System.Drawing.Size(272, 265)
        Me.gpb_precisioni.TabIndex = 0
        Me.gpb_precisioni.TabStop = False
        Me.gpb_precisioni.Text = "Precisioni"
        '
        'txt_angoli
        '
        Me.txt_angoli.Location = New System.Drawing.Point(135, 62)
        Me.txt_angoli.Name = "txt_angoli"
        Me.txt_angoli.Size = New System.Drawing.Size(131, 20)
        Me.txt_angoli.TabIndex = 263
        '
        'txt_distanzePPM
        '
        Me.txt_distanzePPM.Location = New System.Drawing.Point(135, 40)
        Me.txt_distanzePPM.Name = "txt_distanzePPM"
        Me.txt_distanzePPM.Size = New System.Drawing.Size(131, 20)
        Me.txt_distanzePPM.TabIndex = 262
        '
        'txt_distanzeK
        '
        Me.txt_distanzeK.Location = New System.Drawing.Point(135, 17)
        Me.txt_distanzeK.Name = "txt_distanzeK"
        Me.txt_distanzeK.Size = New System.Drawing.Size(131, 20)
        Me.txt_distanzeK.TabIndex = 261
        '
        'btn_assegna
        '
        Me.btn_assegna.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btn_assegna.Location = New System.Drawing.Point(0, 89)
        Me.btn_assegna.Name = "btn_assegna"
        Me.btn_assegna.Size = New System.Drawing.Size(263, 28)
        Me.btn_assegna.TabIndex = 260
        Me.btn_assegna.Text = "&Assegna precisione ad ogni misura"
        Me.btn_assegna.UseVisualStyleBackColor = True
        '
        'lbl_Angolo
        '
        Me.lbl_Angolo.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_Angolo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_Angolo.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_Angolo.Location = New System.Drawing.Point(0, 62)
        Me.lbl_Angolo.Name = "lbl_Angolo"
        Me.lbl_Angolo.Size = New System.Drawing.Size(129, 18)
        Me.lbl_Angolo.TabIndex = 259
        Me.lbl_Angolo.Text = "Angoli"
        Me.lbl_Angolo.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lbl_distanzePPM
        '
        Me.lbl_distanzePPM.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_distanzePPM.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_distanzePPM.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_distanzePPM.Location = New System.Drawing.Point(0, 40)
        Me.lbl_distanzePPM.Name = "lbl_distanzePPM"
        Me.lbl_distanzePPM.Size = New System.Drawing.Size(129, 18)
        Me.lbl_distanzePPM.TabIndex = 258
        Me.lbl_distanzePPM.Text = "Distanze (ppn)"
        Me.lbl_distanzePPM.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lbl_DistanzeK
        '
        Me.lbl_DistanzeK.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_DistanzeK.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_DistanzeK.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_DistanzeK.Location = New System.Drawing.Point(0, 18)
        Me.lbl_DistanzeK.Name = "lbl_DistanzeK"
        Me.lbl_DistanzeK.Size = New System.Drawing.Size(129, 18)
        Me.lbl_DistanzeK.TabIndex = 257
        Me.lbl_DistanzeK.Text = "Distanze (costante)"
        Me.lbl_DistanzeK.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'gpb_assegnate
        '
        Me.gpb_assegnate.Controls.Add(Me.btn_annullaValore)
        Me.gpb_assegnate.Controls.Add(Me.btn_visualizza)
        Me.gpb_assegnate.Location = New System.Drawing.Point(6, 130)
        Me.gpb_assegnate.Name = "gpb_assegnate"
        Me.gpb_assegnate.Size = New System.Drawing.Size(266, 127)
        Me.gpb_assegnate.TabIndex = 0
        Me.gpb_assegnate.TabStop = False
        Me.gpb_assegnate.Text = "Precisioni già assegnate"
        '
        'btn_annullaValore
        '
        Me.btn_annullaValore.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btn_annullaValore.Location = New System.Drawing.Point(31, 78)
        Me.btn_annullaValore.Name = "btn_annullaValore"
        Me.btn_annullaValore.Size = New System.Drawing.Size(192, 28)
        Me.btn_annullaValore.TabIndex = 262
        Me.btn_annullaValore.Text = "A&nnulla"
        Me.btn_annullaValore.UseVisualStyleBackColor = True
        '
        'btn_visualizza
        '
        Me.btn_visualizza.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btn_visualizza.Location = New System.Drawing.Point(31, 35)
        Me.btn_visualizza.Name = "btn_visualizza"
        Me.btn_visualizza.Size = New System.Drawing.Size(192, 28)
        Me.btn_visualizza.TabIndex = 261
        Me.btn_visualizza.Text = "&Visualizza"
        Me.btn_visualizza.UseVisualStyleBackColor = True
        '
        'lst_stazioniIndirizzi
        '
        Me.lst_stazioniIndirizzi.FormattingEnabled = True
        Me.lst_stazioniIndirizzi.Location = New System.Drawing.Point(458, 16)
        Me.lst_stazioniIndirizzi.Name = "lst_stazioniIndirizzi"
        Me.lst_stazioniIndirizzi.Size = New System.Drawing.Size(79, 17)
        Me.lst_stazioniIndirizzi.TabIndex = 317
        Me.lst_stazioniIndirizzi.Visible = False
        '
        'lst_verticiIndirizzi
        '
        Me.lst_verticiIndirizzi.FormattingEnabled = True
        Me.lst_verticiIndirizzi.Location = New System.Drawing.Point(351, 16)
        Me.lst_verticiIndirizzi.Name = "lst_verticiIndirizzi"
        Me.lst_verticiIndirizzi.Size = New System.Drawing.Size(79, 17)
        Me.lst_verticiIndirizzi.TabIndex = 318
        Me.lst_verticiIndirizzi.Visible = False
        '
        'cbx_considetaUTM
        '
        Me.cbx_considetaUTM.AutoSize = True
        Me.cbx_considetaUTM.Location = New System.Drawing.Point(535, 379)
        Me.cbx_considetaUTM.Name = "cbx_considetaUTM"
        Me.cbx_considetaUTM.Size = New System.Drawing.Size(223, 17)
        Me.cbx_considetaUTM.TabIndex = 217
        Me.cbx_considetaUTM.Text = "Considera correzioni angoli/distanze UTM"
        Me.cbx_considetaUTM.UseVisualStyleBackColor = True
        '
        'frm_CalcoliTopografici
        '
        Me.AcceptButton = Me.btnAvanti
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnAnnulla
        Me.ClientSize = New System.Drawing.Size(897, 553)
        Me.ControlBox = False
        Me.Controls.Add(Me.lst_verticiIndirizzi)
        Me.Controls.Add(Me.lst_stazioniIndirizzi)
        Me.Controls.Add(Me.PictureBoxParametriLibretto)
        Me.Controls.Add(Me.PanelRete)
        Me.Controls.Add(Me.PanelCalcoliVari)
        Me.Controls.Add(Me.PanelDettaglio)
        Me.Controls.Add(Me.lbl_istruz)
        Me.Controls.Add(Me.PanelPoligonale)
        Me.Controls.Add(Me.btnAnnulla)
        Me.Controls.Add(Me.btnAvanti)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frm_CalcoliTopografici"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Calcoli topograficii"
        Me.PanelPoligonale.ResumeLayout(False)
        Me.PanelPoligonale.PerformLayout()
        CType(Me.pct_cancellaTutto, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pct_cancellaselezionato, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelTipo.ResumeLayout(False)
        CType(Me.pct_trasferisceTutte, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBoxParametriLibretto, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelCalcoliVari.ResumeLayout(False)
        Me.gpb_intersezioneInversa.ResumeLayout(False)
        Me.gpb_intersezioneInversa.PerformLayout()
        Me.gpb_intersezioneDiretta.ResumeLayout(False)
        Me.gpb_intersezioneDiretta.PerformLayout()
        Me.gpb_exCentro.ResumeLayout(False)
        Me.gpb_exCentro.PerformLayout()
        Me.PanelDettaglio.ResumeLayout(False)
        Me.PanelDettaglio.PerformLayout()
        Me.PanelRete.ResumeLayout(False)
        Me.PanelRete.PerformLayout()
        Me.gpb_simulazione.ResumeLayout(False)
        Me.gpb_simulazione.PerformLayout()
        Me.gpb_precisioni.ResumeLayout(False)
        Me.gpb_precisioni.PerformLayout()
        Me.gpb_assegnate.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents btnAnnulla As System.Windows.Forms.Button
    Friend WithEvents btnAvanti As System.Windows.Forms.Button
    Friend WithEvents PanelPoligonale As System.Windows.Forms.Panel
    Friend WithEvents pct_trasferisceTutte As System.Windows.Forms.PictureBox
    Friend WithEvents lbl_vertici As System.Windows.Forms.Label
    Friend WithEvents lst_vertici As System.Windows.Forms.ListBox
    Friend WithEvents lbl_stazioni As System.Windows.Forms.Label
    Friend WithEvents lst_stazioni As System.Windows.Forms.ListBox
    Friend WithEvents PanelTipo As System.Windows.Forms.Panel
    Friend WithEvents lbl_tipo As System.Windows.Forms.Label
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents cbx_calcolaQuote As System.Windows.Forms.CheckBox
    Friend WithEvents pct_cancellaselezionato As System.Windows.Forms.PictureBox
    Friend WithEvents lbl_istruz As System.Windows.Forms.Label
    Friend WithEvents cbx_compensaQuote As System.Windows.Forms.CheckBox
    Friend WithEvents pct_cancellaTutto As System.Windows.Forms.PictureBox
    Friend WithEvents PanelCalcoliVari As System.Windows.Forms.Panel
    Friend WithEvents gpb_exCentro As System.Windows.Forms.GroupBox
    Friend WithEvents gpb_intersezioneInversa As System.Windows.Forms.GroupBox
    Friend WithEvents CheckBoxQ3 As System.Windows.Forms.CheckBox
    Friend WithEvents btnInversa As System.Windows.Forms.Button
    Friend WithEvents gpb_intersezioneDiretta As System.Windows.Forms.GroupBox
    Friend WithEvents CheckBoxQ2 As System.Windows.Forms.CheckBox
    Friend WithEvents btnDiretta As System.Windows.Forms.Button
    Friend WithEvents CheckBoxQ1 As System.Windows.Forms.CheckBox
    Friend WithEvents btnCalcolaexCentro As System.Windows.Forms.Button
    Friend WithEvents txt_distanza2 As System.Windows.Forms.TextBox
    Friend WithEvents txt_lo2 As System.Windows.Forms.TextBox
    Friend WithEvents txt_quota2 As System.Windows.Forms.TextBox
    Friend WithEvents txt_nord2x4 As System.Windows.Forms.TextBox
    Friend WithEvents txt_est2 As System.Windows.Forms.TextBox
    Friend WithEvents rdb2 As System.Windows.Forms.RadioButton
    Friend WithEvents lbl_distanz2 As System.Windows.Forms.Label
    Friend WithEvents lbl_lo2 As System.Windows.Forms.Label
    Friend WithEvents lbl_quota2 As System.Windows.Forms.Label
    Friend WithEvents lbl_nord2 As System.Windows.Forms.Label
    Friend WithEvents lbl_est2 As System.Windows.Forms.Label
    Friend WithEvents txt_dt1 As System.Windows.Forms.TextBox
    Friend WithEvents txt_lo1 As System.Windows.Forms.TextBox
    Friend WithEvents txt_quota1 As System.Windows.Forms.TextBox
    Friend WithEvents txt_nord1 As System.Windows.Forms.TextBox
    Friend WithEvents txt_est1 As System.Windows.Forms.TextBox
    Friend WithEvents rdb_1 As System.Windows.Forms.RadioButton
    Friend WithEvents lbl_distanza1 As System.Windows.Forms.Label
    Friend WithEvents lbl_lo1 As System.Windows.Forms.Label
    Friend WithEvents lbl_quota1 As System.Windows.Forms.Label
    Friend WithEvents lbl_nord1 As System.Windows.Forms.Label
    Friend WithEvents lbl_est1 As System.Windows.Forms.Label
    Friend WithEvents PanelDettaglio As System.Windows.Forms.Panel
    Friend WithEvents lbl_nonCalcolate As System.Windows.Forms.Label
    Friend WithEvents lst_nonCalcolate As System.Windows.Forms.ListBox
    Friend WithEvents PanelRete As System.Windows.Forms.Panel
    Friend WithEvents ckb_sqm As System.Windows.Forms.CheckBox
    Friend WithEvents lbl_dacalcolare As System.Windows.Forms.Label
    Friend WithEvents lbl_puntinoti As System.Windows.Forms.Label
    Friend WithEvents lst_puntidacalcolare As System.Windows.Forms.ListBox
    Friend WithEvents lst_puntinoti As System.Windows.Forms.ListBox
    Friend WithEvents gpb_precisioni As System.Windows.Forms.GroupBox
    Friend WithEvents gpb_assegnate As System.Windows.Forms.GroupBox
    Friend WithEvents gpb_simulazione As System.Windows.Forms.GroupBox
    Friend WithEvents lbl_peso As System.Windows.Forms.Label
    Friend WithEvents txt_peso As System.Windows.Forms.TextBox
    Friend WithEvents ckb_simulazione As System.Windows.Forms.CheckBox
    Friend WithEvents txt_angoli As System.Windows.Forms.TextBox
    Friend WithEvents txt_distanzePPM As System.Windows.Forms.TextBox
    Friend WithEvents txt_distanzeK As System.Windows.Forms.TextBox
    Friend WithEvents btn_assegna As System.Windows.Forms.Button
    Friend WithEvents lbl_Angolo As System.Windows.Forms.Label
    Friend WithEvents lbl_distanzePPM As System.Windows.Forms.Label
    Friend WithEvents lbl_DistanzeK As System.Windows.Forms.Label
    Friend WithEvents btn_annullaValore As System.Windows.Forms.Button
    Friend WithEvents btn_visualizza As System.Windows.Forms.Button
    Friend WithEvents btn_trasferisce As System.Windows.Forms.Button
    Friend WithEvents btn_report As System.Windows.Forms.Button
    Friend WithEvents lbl_avvisoOrientamenti As System.Windows.Forms.Label
    Friend WithEvents Lbl_avvisoStazioniNonCalcolate As System.Windows.Forms.Label
    Friend WithEvents btn_conferma As System.Windows.Forms.Button
    Friend WithEvents PictureBoxParametriLibretto As System.Windows.Forms.PictureBox
    Friend WithEvents btn_ripete As System.Windows.Forms.Button
    Friend WithEvents txt_quota_minmax As System.Windows.Forms.TextBox
    Friend WithEvents lbl_quota_minmax As System.Windows.Forms.Label
    Friend WithEvents txt_nord_minmax As System.Windows.Forms.TextBox
    Friend WithEvents lbl_nord_minmax As System.Windows.Forms.Label
    Friend WithEvents txt_est_minmax As System.Windows.Forms.TextBox
    Friend WithEvents lbl_est_minmax As System.Windows.Forms.Label
    Friend WithEvents lst_stazioniIndirizzi As System.Windows.Forms.ListBox
    Friend WithEvents lst_verticiIndirizzi As System.Windows.Forms.ListBox
    Friend WithEvents cbx_considetaUTM As System.Windows.Forms.CheckBox

End Class

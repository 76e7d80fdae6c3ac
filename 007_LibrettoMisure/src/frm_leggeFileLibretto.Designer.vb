<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_leggeFileLibretto
    Inherits System.Windows.Forms.Form

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.MenuStrip = New System.Windows.Forms.MenuStrip()
        Me.LibrettoMisureToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.VisualizzaTutteLeMisureToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.VisualizzaMisureMediateToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CalcolaMedieToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.VisualizzaReprortToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StampaLibrettoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MemorizzaLibrettoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.InserisciLibrettoNelLavoroToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuIExpGSI = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemExpIDX = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuManuale = New System.Windows.Forms.ToolStripMenuItem()
        Me.EsceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CalcoliToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PoligonaleToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DettaglioToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CalcoliVariToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CalcolaReteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CaricaaPuntiToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AnnullaPuntiNotiToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ParametriDiLavoroToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LeggeDaFileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LeggeDaLavoroPresenteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopMenuColonna = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuInserireOsservazione = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuAggiungeOsservazione = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuModificaValore = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuRinominaPuntiOsservati = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuCancellaRigheSelezionate = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuEasce = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopMenuColonneRighe = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItem11 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem12 = New System.Windows.Forms.ToolStripMenuItem()
        Me.lbl_istruz = New System.Windows.Forms.Label()
        Me.LabelMessaggio = New System.Windows.Forms.Label()
        Me.PanelTesta = New System.Windows.Forms.Panel()
        Me.btn_NuovaStazione = New System.Windows.Forms.Button()
        Me.btn_nuovaOsservazione = New System.Windows.Forms.Button()
        Me.LabelImporta = New System.Windows.Forms.Label()
        Me.rbt_Libretto = New System.Windows.Forms.RadioButton()
        Me.rbt_Punti = New System.Windows.Forms.RadioButton()
        Me.txt_file = New System.Windows.Forms.TextBox()
        Me.btnSelFile = New System.Windows.Forms.Button()
        Me.btnUSB = New System.Windows.Forms.Button()
        Me.DataGridViewMisure = New System.Windows.Forms.DataGridView()
        Me.ColonnaPagina = New System.Windows.Forms.DataGridViewButtonColumn()
        Me.ColonnaStazione = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColonnaHstazione = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColonnaNome = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColonnaHpunto = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColonnaLetturaOrizzontale = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColonnaLetturaVerticale = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColonnaDistanza = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColonnaInformazione = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColonnaNumero = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewPunti = New System.Windows.Forms.DataGridView()
        Me.PanelParametri = New System.Windows.Forms.Panel()
        Me.lblRappresentazioneAngolare = New System.Windows.Forms.Label()
        Me.listRappresentazioneAngolare = New System.Windows.Forms.ComboBox()
        Me.lblDecLO = New System.Windows.Forms.Label()
        Me.ListDecLO = New System.Windows.Forms.ComboBox()
        Me.lblDecLV = New System.Windows.Forms.Label()
        Me.ListDecLV = New System.Windows.Forms.ComboBox()
        Me.lblDecDT = New System.Windows.Forms.Label()
        Me.ListDecDT = New System.Windows.Forms.ComboBox()
        Me.lblDecHP = New System.Windows.Forms.Label()
        Me.ListDecHP = New System.Windows.Forms.ComboBox()
        Me.lblDecECC = New System.Windows.Forms.Label()
        Me.ListDecECC = New System.Windows.Forms.ComboBox()
        Me.lblDecTP = New System.Windows.Forms.Label()
        Me.ListDecTP = New System.Windows.Forms.ComboBox()
        Me.lblDecCoord = New System.Windows.Forms.Label()
        Me.ListDecCoord = New System.Windows.Forms.ComboBox()
        Me.lblDecQuota = New System.Windows.Forms.Label()
        Me.ListDecQuota = New System.Windows.Forms.ComboBox()
        Me.lblDecSecondi = New System.Windows.Forms.Label()
        Me.ListDecSecondi = New System.Windows.Forms.ComboBox()
        Me.lblTollLO = New System.Windows.Forms.Label()
        Me.TextBoxTolleranzaLO = New System.Windows.Forms.TextBox()
        Me.lblTollLV = New System.Windows.Forms.Label()
        Me.TextBoxTolleranzaLV = New System.Windows.Forms.TextBox()
        Me.lblTollDT = New System.Windows.Forms.Label()
        Me.TextBoxTolleranzaDT = New System.Windows.Forms.TextBox()
        Me.lblTollCoordinate = New System.Windows.Forms.Label()
        Me.TextBoxTollCoordinate = New System.Windows.Forms.TextBox()
        Me.lblTollQuota = New System.Windows.Forms.Label()
        Me.TextBoxTollQuota = New System.Windows.Forms.TextBox()
        Me.CheckBoxTemperaturaPressione = New System.Windows.Forms.CheckBox()
        Me.CheckBoxRifrazione = New System.Windows.Forms.CheckBox()
        Me.lblCoefRifAtm = New System.Windows.Forms.Label()
        Me.TextBoxRifrazione = New System.Windows.Forms.TextBox()
        Me.CheckBoxSfericitàDistanze = New System.Windows.Forms.CheckBox()
        Me.CheckBoxSfericitàDislivelli = New System.Windows.Forms.CheckBox()
        Me.RadioButtonLivelloMare = New System.Windows.Forms.RadioButton()
        Me.RadioButtonQuotaMedia = New System.Windows.Forms.RadioButton()
        Me.TextBoxQuotaMedia = New System.Windows.Forms.TextBox()
        Me.lblEllissoide = New System.Windows.Forms.Label()
        Me.ComboBoxEllissoidi = New System.Windows.Forms.ComboBox()
        Me.lblLatitudine = New System.Windows.Forms.Label()
        Me.TextBoxLatitudine = New System.Windows.Forms.TextBox()
        Me.lblSferaLocale = New System.Windows.Forms.Label()
        Me.TextBoxSferaLocale = New System.Windows.Forms.TextBox()
        Me.btnAdvanced = New System.Windows.Forms.Button()
        Me.PanelAdvanced = New System.Windows.Forms.Panel()
        Me.lblSimboli = New System.Windows.Forms.Label()
        Me.lblSimbNoti = New System.Windows.Forms.Label()
        Me.listSimbNoti = New System.Windows.Forms.ComboBox()
        Me.lblStazioni = New System.Windows.Forms.Label()
        Me.listSimbStazionni = New System.Windows.Forms.ComboBox()
        Me.lblSimbPunti = New System.Windows.Forms.Label()
        Me.listSimbDett = New System.Windows.Forms.ComboBox()
        Me.lblColori = New System.Windows.Forms.Label()
        Me.lblColoreNoti = New System.Windows.Forms.Label()
        Me.lbl_colore_puntinoti = New System.Windows.Forms.Label()
        Me.btn_sel_colore_puntinoti = New System.Windows.Forms.Button()
        Me.lblColoriStazioni = New System.Windows.Forms.Label()
        Me.lbl_colore_puntistazione = New System.Windows.Forms.Label()
        Me.btn_sel_colore_puntistazione = New System.Windows.Forms.Button()
        Me.lblColoriPunti = New System.Windows.Forms.Label()
        Me.lbl_colore_puntidettaglio = New System.Windows.Forms.Label()
        Me.btn_sel_colore_puntidettaglio = New System.Windows.Forms.Button()
        Me.lblColoreFonte = New System.Windows.Forms.Label()
        Me.lbl_colore_txt = New System.Windows.Forms.Label()
        Me.btn_sel_colore_txt = New System.Windows.Forms.Button()
        Me.lblLayer = New System.Windows.Forms.Label()
        Me.lblLayerPuntiNoti = New System.Windows.Forms.Label()
        Me.lstLayerNoti = New System.Windows.Forms.ComboBox()
        Me.lblLayerStazionni = New System.Windows.Forms.Label()
        Me.lstLayerStaz = New System.Windows.Forms.ComboBox()
        Me.lblLayerPunti = New System.Windows.Forms.Label()
        Me.lstLayerDett = New System.Windows.Forms.ComboBox()
        Me.lblFonteTesti = New System.Windows.Forms.Label()
        Me.lbl_font = New System.Windows.Forms.Label()
        Me.btn_sel_font = New System.Windows.Forms.Button()
        Me.lblDimTesti = New System.Windows.Forms.Label()
        Me.txtDimFont = New System.Windows.Forms.TextBox()
        Me.lblDimSimb = New System.Windows.Forms.Label()
        Me.txtDimSimbolo = New System.Windows.Forms.TextBox()
        Me.btnIndietro = New System.Windows.Forms.Button()
        Me.PanelStampa = New System.Windows.Forms.Panel()
        Me.lbl_NomeLibretto = New System.Windows.Forms.Label()
        Me.txt_NomeLibretto = New System.Windows.Forms.TextBox()
        Me.lbl_dataStampa = New System.Windows.Forms.Label()
        Me.txt_dataStampa = New System.Windows.Forms.TextBox()
        Me.lbl_Località = New System.Windows.Forms.Label()
        Me.txt_località = New System.Windows.Forms.TextBox()
        Me.lbl_operatore = New System.Windows.Forms.Label()
        Me.txt_operatore = New System.Windows.Forms.TextBox()
        Me.lbl_strumento = New System.Windows.Forms.Label()
        Me.txt_strumento = New System.Windows.Forms.TextBox()
        Me.lbl_serialNumber = New System.Windows.Forms.Label()
        Me.txt_serialnumber = New System.Windows.Forms.TextBox()
        Me.lbl_descrizione = New System.Windows.Forms.Label()
        Me.txt_descrizione = New System.Windows.Forms.TextBox()
        Me.lbl_nota1 = New System.Windows.Forms.Label()
        Me.txt_Nota1 = New System.Windows.Forms.TextBox()
        Me.lbl_nota2 = New System.Windows.Forms.Label()
        Me.txt_nota2 = New System.Windows.Forms.TextBox()
        Me.lbl_nota3 = New System.Windows.Forms.Label()
        Me.txt_nota3 = New System.Windows.Forms.TextBox()
        Me.lbl_nota4 = New System.Windows.Forms.Label()
        Me.txt_nota4 = New System.Windows.Forms.TextBox()
        Me.lbl_nota5 = New System.Windows.Forms.Label()
        Me.txt_nota5 = New System.Windows.Forms.TextBox()
        Me.lbl_nota6 = New System.Windows.Forms.Label()
        Me.txt_nota6 = New System.Windows.Forms.TextBox()
        Me.lbl_nota7 = New System.Windows.Forms.Label()
        Me.txt_nota7 = New System.Windows.Forms.TextBox()
        Me.PanelMisureFuoriTolleranza = New System.Windows.Forms.Panel()
        Me.lbl_FuriTolleranza = New System.Windows.Forms.Label()
        Me.ListBoxElencoFuoritolleranza = New System.Windows.Forms.ListBox()
        Me.btnConfermaRicerca = New System.Windows.Forms.Button()
        Me.btnEsceFT = New System.Windows.Forms.Button()
        Me.ListBoxLayer = New System.Windows.Forms.ListBox()
        Me.ListBoxStazioniDaMediare = New System.Windows.Forms.ListBox()
        Me.ListBoxRiserva = New System.Windows.Forms.ListBox()
        Me.ListBoxCopia = New System.Windows.Forms.ListBox()
        Me.lbl_listaStazioni = New System.Windows.Forms.Label()
        Me.cmb_stazioni = New System.Windows.Forms.ComboBox()
        Me.btn_fuoriTolleranza = New System.Windows.Forms.Button()
        Me.PictureBoxUndo = New System.Windows.Forms.PictureBox()
        Me.btnAnnulla = New System.Windows.Forms.Button()
        Me.btnAvanti = New System.Windows.Forms.Button()
        Me.MenuStrip.SuspendLayout()
        Me.PopMenuColonna.SuspendLayout()
        Me.PopMenuColonneRighe.SuspendLayout()
        Me.PanelTesta.SuspendLayout()
        Me.PanelParametri.SuspendLayout()
        Me.PanelAdvanced.SuspendLayout()
        Me.PanelStampa.SuspendLayout()
        Me.PanelMisureFuoriTolleranza.SuspendLayout()
        CType(Me.DataGridViewMisure, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridViewPunti, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBoxUndo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LibrettoMisureToolStripMenuItem
        '
        Me.LibrettoMisureToolStripMenuItem.Name = "LibrettoMisureToolStripMenuItem"
        Me.LibrettoMisureToolStripMenuItem.Text = "Libretto"
        '
        'VisualizzaTutteLeMisureToolStripMenuItem
        '
        Me.VisualizzaTutteLeMisureToolStripMenuItem.Name = "VisualizzaTutteLeMisureToolStripMenuItem"
        Me.VisualizzaTutteLeMisureToolStripMenuItem.Text = "VisualizzaTutteLeMisure"
        '
        'VisualizzaMisureMediateToolStripMenuItem
        '
        Me.VisualizzaMisureMediateToolStripMenuItem.Name = "VisualizzaMisureMediateToolStripMenuItem"
        Me.VisualizzaMisureMediateToolStripMenuItem.Text = "VisualizzaMisureMediate"
        '
        'CalcolaMedieToolStripMenuItem
        '
        Me.CalcolaMedieToolStripMenuItem.Name = "CalcolaMedieToolStripMenuItem"
        Me.CalcolaMedieToolStripMenuItem.Text = "CalcolaMedie"
        '
        'VisualizzaReprortToolStripMenuItem
        '
        Me.VisualizzaReprortToolStripMenuItem.Name = "VisualizzaReprortToolStripMenuItem"
        Me.VisualizzaReprortToolStripMenuItem.Text = "VisualizzaReprort"
        '
        'StampaLibrettoToolStripMenuItem
        '
        Me.StampaLibrettoToolStripMenuItem.Name = "StampaLibrettoToolStripMenuItem"
        Me.StampaLibrettoToolStripMenuItem.Text = "StampaLibretto"
        '
        'MemorizzaLibrettoToolStripMenuItem
        '
        Me.MemorizzaLibrettoToolStripMenuItem.Name = "MemorizzaLibrettoToolStripMenuItem"
        Me.MemorizzaLibrettoToolStripMenuItem.Text = "MemorizzaLibretto"
        '
        'InserisciLibrettoNelLavoroToolStripMenuItem
        '
        Me.InserisciLibrettoNelLavoroToolStripMenuItem.Name = "InserisciLibrettoNelLavoroToolStripMenuItem"
        Me.InserisciLibrettoNelLavoroToolStripMenuItem.Text = "InserisciLibrettoNelLavoro"
        '
        'ToolStripMenuIExpGSI
        '
        Me.ToolStripMenuIExpGSI.Name = "ToolStripMenuIExpGSI"
        Me.ToolStripMenuIExpGSI.Text = "IExpGSI"
        '
        'ToolStripMenuItemExpIDX
        '
        Me.ToolStripMenuItemExpIDX.Name = "ToolStripMenuItemExpIDX"
        Me.ToolStripMenuItemExpIDX.Text = "ExpIDX"
        '
        'ToolStripMenuManuale
        '
        Me.ToolStripMenuManuale.Name = "ToolStripMenuManuale"
        Me.ToolStripMenuManuale.Text = "Manuale"
        '
        'EsceToolStripMenuItem
        '
        Me.EsceToolStripMenuItem.Name = "EsceToolStripMenuItem"
        Me.EsceToolStripMenuItem.Text = "Esce"
        '
        'CalcoliToolStripMenuItem
        '
        Me.CalcoliToolStripMenuItem.Name = "CalcoliToolStripMenuItem"
        Me.CalcoliToolStripMenuItem.Text = "Calcoli"
        '
        'PoligonaleToolStripMenuItem
        '
        Me.PoligonaleToolStripMenuItem.Name = "PoligonaleToolStripMenuItem"
        Me.PoligonaleToolStripMenuItem.Text = "Poligonale"
        '
        'DettaglioToolStripMenuItem
        '
        Me.DettaglioToolStripMenuItem.Name = "DettaglioToolStripMenuItem"
        Me.DettaglioToolStripMenuItem.Text = "Dettaglio"
        '
        'CalcoliVariToolStripMenuItem
        '
        Me.CalcoliVariToolStripMenuItem.Name = "CalcoliVariToolStripMenuItem"
        Me.CalcoliVariToolStripMenuItem.Text = "CalcoliVari"
        '
        'CalcolaReteToolStripMenuItem
        '
        Me.CalcolaReteToolStripMenuItem.Name = "CalcolaReteToolStripMenuItem"
        Me.CalcolaReteToolStripMenuItem.Text = "CalcolaRete"
        '
        'CaricaaPuntiToolStripMenuItem
        '
        Me.CaricaaPuntiToolStripMenuItem.Name = "CaricaaPuntiToolStripMenuItem"
        Me.CaricaaPuntiToolStripMenuItem.Text = "CaricaaPunti"
        '
        'AnnullaPuntiNotiToolStripMenuItem
        '
        Me.AnnullaPuntiNotiToolStripMenuItem.Name = "AnnullaPuntiNotiToolStripMenuItem"
        Me.AnnullaPuntiNotiToolStripMenuItem.Text = "AnnullaPuntiNoti"
        '
        'ParametriDiLavoroToolStripMenuItem
        '
        Me.ParametriDiLavoroToolStripMenuItem.Name = "ParametriDiLavoroToolStripMenuItem"
        Me.ParametriDiLavoroToolStripMenuItem.Text = "ParametriDiLavoro"
        '
        'LeggeDaFileToolStripMenuItem
        '
        Me.LeggeDaFileToolStripMenuItem.Name = "LeggeDaFileToolStripMenuItem"
        Me.LeggeDaFileToolStripMenuItem.Text = "LeggeDaFile"
        '
        'LeggeDaLavoroPresenteToolStripMenuItem
        '
        Me.LeggeDaLavoroPresenteToolStripMenuItem.Name = "LeggeDaLavoroPresenteToolStripMenuItem"
        Me.LeggeDaLavoroPresenteToolStripMenuItem.Text = "LeggeDaLavoroPresente"
        '
        'MenuStrip
        '
        Me.MenuStrip.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip.Name = "MenuStrip"
        Me.MenuStrip.Size = New System.Drawing.Size(1000, 24)
        '
        'ToolStripMenuInserireOsservazione
        '
        Me.ToolStripMenuInserireOsservazione.Name = "ToolStripMenuInserireOsservazione"
        Me.ToolStripMenuInserireOsservazione.Text = "InserireOsservazione"
        '
        'ToolStripMenuAggiungeOsservazione
        '
        Me.ToolStripMenuAggiungeOsservazione.Name = "ToolStripMenuAggiungeOsservazione"
        Me.ToolStripMenuAggiungeOsservazione.Text = "AggiungeOsservazione"
        '
        'ToolStripMenuModificaValore
        '
        Me.ToolStripMenuModificaValore.Name = "ToolStripMenuModificaValore"
        Me.ToolStripMenuModificaValore.Text = "ModificaValore"
        '
        'ToolStripMenuRinominaPuntiOsservati
        '
        Me.ToolStripMenuRinominaPuntiOsservati.Name = "ToolStripMenuRinominaPuntiOsservati"
        Me.ToolStripMenuRinominaPuntiOsservati.Text = "RinominaPuntiOsservati"
        '
        'ToolStripMenuCancellaRigheSelezionate
        '
        Me.ToolStripMenuCancellaRigheSelezionate.Name = "ToolStripMenuCancellaRigheSelezionate"
        Me.ToolStripMenuCancellaRigheSelezionate.Text = "CancellaRigheSelezionate"
        '
        'ToolStripMenuEasce
        '
        Me.ToolStripMenuEasce.Name = "ToolStripMenuEasce"
        Me.ToolStripMenuEasce.Text = "Easce"
        '
        'PopMenuColonna
        '
        Me.PopMenuColonna.Name = "PopMenuColonna"
        '
        'ToolStripMenuItem11
        '
        Me.ToolStripMenuItem11.Name = "ToolStripMenuItem11"
        Me.ToolStripMenuItem11.Text = "ToolStripMenuItem11"
        '
        'ToolStripMenuItem12
        '
        Me.ToolStripMenuItem12.Name = "ToolStripMenuItem12"
        Me.ToolStripMenuItem12.Text = "ToolStripMenuItem12"
        '
        'PopMenuColonneRighe
        '
        Me.PopMenuColonneRighe.Name = "PopMenuColonneRighe"
        '
        'lbl_istruz
        '
        Me.lbl_istruz.Location = New System.Drawing.Point(50, 26)
        Me.lbl_istruz.Size = New System.Drawing.Size(440, 20)
        Me.lbl_istruz.Name = "lbl_istruz"
        Me.lbl_istruz.Text = "lbl_istruz"
        '
        'LabelMessaggio
        '
        Me.LabelMessaggio.Location = New System.Drawing.Point(500, 26)
        Me.LabelMessaggio.Size = New System.Drawing.Size(490, 20)
        Me.LabelMessaggio.Name = "LabelMessaggio"
        Me.LabelMessaggio.Text = "LabelMessaggio"
        '
        'PanelTesta
        '
        Me.PanelTesta.Location = New System.Drawing.Point(0, 63)
        Me.PanelTesta.Size = New System.Drawing.Size(1000, 40)
        Me.PanelTesta.Name = "PanelTesta"
        '
        'btn_NuovaStazione
        '
        Me.btn_NuovaStazione.Location = New System.Drawing.Point(10, 4)
        Me.btn_NuovaStazione.Size = New System.Drawing.Size(180, 32)
        Me.btn_NuovaStazione.Name = "btn_NuovaStazione"
        Me.btn_NuovaStazione.Text = "btn_NuovaStazione"
        Me.btn_NuovaStazione.UseVisualStyleBackColor = True
        '
        'btn_nuovaOsservazione
        '
        Me.btn_nuovaOsservazione.Location = New System.Drawing.Point(200, 4)
        Me.btn_nuovaOsservazione.Size = New System.Drawing.Size(180, 32)
        Me.btn_nuovaOsservazione.Name = "btn_nuovaOsservazione"
        Me.btn_nuovaOsservazione.Text = "btn_nuovaOsservazione"
        Me.btn_nuovaOsservazione.UseVisualStyleBackColor = True
        '
        'LabelImporta
        '
        Me.LabelImporta.Location = New System.Drawing.Point(5, 72)
        Me.LabelImporta.Size = New System.Drawing.Size(100, 20)
        Me.LabelImporta.Name = "LabelImporta"
        Me.LabelImporta.Text = "LabelImporta"
        '
        'rbt_Libretto
        '
        Me.rbt_Libretto.Location = New System.Drawing.Point(110, 70)
        Me.rbt_Libretto.Size = New System.Drawing.Size(120, 22)
        Me.rbt_Libretto.Name = "rbt_Libretto"
        Me.rbt_Libretto.Text = "rbt_Libretto"
        Me.rbt_Libretto.UseVisualStyleBackColor = True
        '
        'rbt_Punti
        '
        Me.rbt_Punti.Location = New System.Drawing.Point(235, 70)
        Me.rbt_Punti.Size = New System.Drawing.Size(120, 22)
        Me.rbt_Punti.Name = "rbt_Punti"
        Me.rbt_Punti.Text = "rbt_Punti"
        Me.rbt_Punti.UseVisualStyleBackColor = True
        '
        'txt_file
        '
        Me.txt_file.Location = New System.Drawing.Point(360, 71)
        Me.txt_file.Size = New System.Drawing.Size(430, 22)
        Me.txt_file.Name = "txt_file"
        '
        'btnSelFile
        '
        Me.btnSelFile.Location = New System.Drawing.Point(795, 68)
        Me.btnSelFile.Size = New System.Drawing.Size(80, 28)
        Me.btnSelFile.Name = "btnSelFile"
        Me.btnSelFile.Text = "..."
        Me.btnSelFile.UseVisualStyleBackColor = True
        '
        'btnUSB
        '
        Me.btnUSB.Location = New System.Drawing.Point(880, 68)
        Me.btnUSB.Size = New System.Drawing.Size(110, 28)
        Me.btnUSB.Name = "btnUSB"
        Me.btnUSB.Text = "USB"
        Me.btnUSB.UseVisualStyleBackColor = True
        '
        'DataGridViewMisure
        '
        Me.DataGridViewMisure.Location = New System.Drawing.Point(2, 107)
        Me.DataGridViewMisure.Size = New System.Drawing.Size(994, 470)
        Me.DataGridViewMisure.Name = "DataGridViewMisure"
        Me.DataGridViewMisure.AllowUserToAddRows = False
        Me.DataGridViewMisure.AllowUserToDeleteRows = False
        Me.DataGridViewMisure.ReadOnly = True
        Me.DataGridViewMisure.RowHeadersVisible = False
        Me.DataGridViewMisure.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridViewMisure.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ColonnaPagina, Me.ColonnaStazione, Me.ColonnaHstazione, Me.ColonnaNome, Me.ColonnaHpunto, Me.ColonnaLetturaOrizzontale, Me.ColonnaLetturaVerticale, Me.ColonnaDistanza, Me.ColonnaInformazione})
        '
        'ColonnaPagina
        '
        Me.ColonnaPagina.HeaderText = ""
        Me.ColonnaPagina.Name = "ColonnaPagina"
        Me.ColonnaPagina.Width = 30
        Me.ColonnaPagina.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.ColonnaPagina.Text = "..."
        Me.ColonnaPagina.UseColumnTextForButtonValue = True
        '
        'ColonnaStazione
        '
        Me.ColonnaStazione.HeaderText = "ColonnaStazione"
        Me.ColonnaStazione.Name = "ColonnaStazione"
        Me.ColonnaStazione.Width = 110
        Me.ColonnaStazione.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ColonnaHstazione
        '
        Me.ColonnaHstazione.HeaderText = "ColonnaHstazione"
        Me.ColonnaHstazione.Name = "ColonnaHstazione"
        Me.ColonnaHstazione.Width = 80
        Me.ColonnaHstazione.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ColonnaNome
        '
        Me.ColonnaNome.HeaderText = "ColonnaNome"
        Me.ColonnaNome.Name = "ColonnaNome"
        Me.ColonnaNome.Width = 110
        Me.ColonnaNome.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ColonnaHpunto
        '
        Me.ColonnaHpunto.HeaderText = "ColonnaHpunto"
        Me.ColonnaHpunto.Name = "ColonnaHpunto"
        Me.ColonnaHpunto.Width = 80
        Me.ColonnaHpunto.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ColonnaLetturaOrizzontale
        '
        Me.ColonnaLetturaOrizzontale.HeaderText = "ColonnaLetturaOrizzontale"
        Me.ColonnaLetturaOrizzontale.Name = "ColonnaLetturaOrizzontale"
        Me.ColonnaLetturaOrizzontale.Width = 130
        Me.ColonnaLetturaOrizzontale.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ColonnaLetturaVerticale
        '
        Me.ColonnaLetturaVerticale.HeaderText = "ColonnaLetturaVerticale"
        Me.ColonnaLetturaVerticale.Name = "ColonnaLetturaVerticale"
        Me.ColonnaLetturaVerticale.Width = 130
        Me.ColonnaLetturaVerticale.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ColonnaDistanza
        '
        Me.ColonnaDistanza.HeaderText = "ColonnaDistanza"
        Me.ColonnaDistanza.Name = "ColonnaDistanza"
        Me.ColonnaDistanza.Width = 110
        Me.ColonnaDistanza.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ColonnaInformazione
        '
        Me.ColonnaInformazione.HeaderText = "ColonnaInformazione"
        Me.ColonnaInformazione.Name = "ColonnaInformazione"
        Me.ColonnaInformazione.Width = 180
        Me.ColonnaInformazione.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ColonnaNumero
        '
        Me.ColonnaNumero.HeaderText = "ColonnaNumero"
        Me.ColonnaNumero.Name = "ColonnaNumero"
        Me.ColonnaNumero.Width = 50
        Me.ColonnaNumero.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.HeaderText = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.Width = 120
        Me.DataGridViewTextBoxColumn1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.HeaderText = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.Width = 120
        Me.DataGridViewTextBoxColumn2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DataGridViewTextBoxColumn3
        '
        Me.DataGridViewTextBoxColumn3.HeaderText = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn3.Width = 120
        Me.DataGridViewTextBoxColumn3.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DataGridViewTextBoxColumn4
        '
        Me.DataGridViewTextBoxColumn4.HeaderText = "DataGridViewTextBoxColumn4"
        Me.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4"
        Me.DataGridViewTextBoxColumn4.Width = 100
        Me.DataGridViewTextBoxColumn4.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DataGridViewTextBoxColumn5
        '
        Me.DataGridViewTextBoxColumn5.HeaderText = "DataGridViewTextBoxColumn5"
        Me.DataGridViewTextBoxColumn5.Name = "DataGridViewTextBoxColumn5"
        Me.DataGridViewTextBoxColumn5.Width = 80
        Me.DataGridViewTextBoxColumn5.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DataGridViewTextBoxColumn6
        '
        Me.DataGridViewTextBoxColumn6.HeaderText = "DataGridViewTextBoxColumn6"
        Me.DataGridViewTextBoxColumn6.Name = "DataGridViewTextBoxColumn6"
        Me.DataGridViewTextBoxColumn6.Width = 80
        Me.DataGridViewTextBoxColumn6.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DataGridViewTextBoxColumn7
        '
        Me.DataGridViewTextBoxColumn7.HeaderText = "DataGridViewTextBoxColumn7"
        Me.DataGridViewTextBoxColumn7.Name = "DataGridViewTextBoxColumn7"
        Me.DataGridViewTextBoxColumn7.Width = 80
        Me.DataGridViewTextBoxColumn7.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DataGridViewTextBoxColumn8
        '
        Me.DataGridViewTextBoxColumn8.HeaderText = "DataGridViewTextBoxColumn8"
        Me.DataGridViewTextBoxColumn8.Name = "DataGridViewTextBoxColumn8"
        Me.DataGridViewTextBoxColumn8.Width = 180
        Me.DataGridViewTextBoxColumn8.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DataGridViewPunti
        '
        Me.DataGridViewPunti.Location = New System.Drawing.Point(2, 107)
        Me.DataGridViewPunti.Size = New System.Drawing.Size(994, 470)
        Me.DataGridViewPunti.Name = "DataGridViewPunti"
        Me.DataGridViewPunti.AllowUserToAddRows = False
        Me.DataGridViewPunti.AllowUserToDeleteRows = False
        Me.DataGridViewPunti.ReadOnly = True
        Me.DataGridViewPunti.RowHeadersVisible = False
        Me.DataGridViewPunti.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridViewPunti.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ColonnaNumero, Me.DataGridViewTextBoxColumn1, Me.DataGridViewTextBoxColumn2, Me.DataGridViewTextBoxColumn3, Me.DataGridViewTextBoxColumn4, Me.DataGridViewTextBoxColumn5, Me.DataGridViewTextBoxColumn6, Me.DataGridViewTextBoxColumn7, Me.DataGridViewTextBoxColumn8})
        '
        'PanelParametri
        '
        Me.PanelParametri.Location = New System.Drawing.Point(2, 107)
        Me.PanelParametri.Size = New System.Drawing.Size(994, 470)
        Me.PanelParametri.Name = "PanelParametri"
        Me.PanelParametri.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        '
        'lblRappresentazioneAngolare
        '
        Me.lblRappresentazioneAngolare.Location = New System.Drawing.Point(10, 12)
        Me.lblRappresentazioneAngolare.Size = New System.Drawing.Size(185, 20)
        Me.lblRappresentazioneAngolare.Name = "lblRappresentazioneAngolare"
        Me.lblRappresentazioneAngolare.Text = "lblRappresentazioneAngolare"
        '
        'listRappresentazioneAngolare
        '
        Me.listRappresentazioneAngolare.Location = New System.Drawing.Point(200, 10)
        Me.listRappresentazioneAngolare.Size = New System.Drawing.Size(160, 22)
        Me.listRappresentazioneAngolare.Name = "listRappresentazioneAngolare"
        Me.listRappresentazioneAngolare.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.listRappresentazioneAngolare.FormattingEnabled = True
        '
        'lblDecLO
        '
        Me.lblDecLO.Location = New System.Drawing.Point(10, 42)
        Me.lblDecLO.Size = New System.Drawing.Size(185, 20)
        Me.lblDecLO.Name = "lblDecLO"
        Me.lblDecLO.Text = "lblDecLO"
        '
        'ListDecLO
        '
        Me.ListDecLO.Location = New System.Drawing.Point(200, 40)
        Me.ListDecLO.Size = New System.Drawing.Size(120, 22)
        Me.ListDecLO.Name = "ListDecLO"
        Me.ListDecLO.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ListDecLO.FormattingEnabled = True
        '
        'lblDecLV
        '
        Me.lblDecLV.Location = New System.Drawing.Point(10, 69)
        Me.lblDecLV.Size = New System.Drawing.Size(185, 20)
        Me.lblDecLV.Name = "lblDecLV"
        Me.lblDecLV.Text = "lblDecLV"
        '
        'ListDecLV
        '
        Me.ListDecLV.Location = New System.Drawing.Point(200, 67)
        Me.ListDecLV.Size = New System.Drawing.Size(120, 22)
        Me.ListDecLV.Name = "ListDecLV"
        Me.ListDecLV.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ListDecLV.FormattingEnabled = True
        '
        'lblDecDT
        '
        Me.lblDecDT.Location = New System.Drawing.Point(10, 96)
        Me.lblDecDT.Size = New System.Drawing.Size(185, 20)
        Me.lblDecDT.Name = "lblDecDT"
        Me.lblDecDT.Text = "lblDecDT"
        '
        'ListDecDT
        '
        Me.ListDecDT.Location = New System.Drawing.Point(200, 94)
        Me.ListDecDT.Size = New System.Drawing.Size(120, 22)
        Me.ListDecDT.Name = "ListDecDT"
        Me.ListDecDT.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ListDecDT.FormattingEnabled = True
        '
        'lblDecHP
        '
        Me.lblDecHP.Location = New System.Drawing.Point(10, 123)
        Me.lblDecHP.Size = New System.Drawing.Size(185, 20)
        Me.lblDecHP.Name = "lblDecHP"
        Me.lblDecHP.Text = "lblDecHP"
        '
        'ListDecHP
        '
        Me.ListDecHP.Location = New System.Drawing.Point(200, 121)
        Me.ListDecHP.Size = New System.Drawing.Size(120, 22)
        Me.ListDecHP.Name = "ListDecHP"
        Me.ListDecHP.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ListDecHP.FormattingEnabled = True
        '
        'lblDecECC
        '
        Me.lblDecECC.Location = New System.Drawing.Point(10, 150)
        Me.lblDecECC.Size = New System.Drawing.Size(185, 20)
        Me.lblDecECC.Name = "lblDecECC"
        Me.lblDecECC.Text = "lblDecECC"
        '
        'ListDecECC
        '
        Me.ListDecECC.Location = New System.Drawing.Point(200, 148)
        Me.ListDecECC.Size = New System.Drawing.Size(120, 22)
        Me.ListDecECC.Name = "ListDecECC"
        Me.ListDecECC.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ListDecECC.FormattingEnabled = True
        '
        'lblDecTP
        '
        Me.lblDecTP.Location = New System.Drawing.Point(10, 177)
        Me.lblDecTP.Size = New System.Drawing.Size(185, 20)
        Me.lblDecTP.Name = "lblDecTP"
        Me.lblDecTP.Text = "lblDecTP"
        '
        'ListDecTP
        '
        Me.ListDecTP.Location = New System.Drawing.Point(200, 175)
        Me.ListDecTP.Size = New System.Drawing.Size(120, 22)
        Me.ListDecTP.Name = "ListDecTP"
        Me.ListDecTP.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ListDecTP.FormattingEnabled = True
        '
        'lblDecCoord
        '
        Me.lblDecCoord.Location = New System.Drawing.Point(10, 204)
        Me.lblDecCoord.Size = New System.Drawing.Size(185, 20)
        Me.lblDecCoord.Name = "lblDecCoord"
        Me.lblDecCoord.Text = "lblDecCoord"
        '
        'ListDecCoord
        '
        Me.ListDecCoord.Location = New System.Drawing.Point(200, 202)
        Me.ListDecCoord.Size = New System.Drawing.Size(120, 22)
        Me.ListDecCoord.Name = "ListDecCoord"
        Me.ListDecCoord.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ListDecCoord.FormattingEnabled = True
        '
        'lblDecQuota
        '
        Me.lblDecQuota.Location = New System.Drawing.Point(10, 231)
        Me.lblDecQuota.Size = New System.Drawing.Size(185, 20)
        Me.lblDecQuota.Name = "lblDecQuota"
        Me.lblDecQuota.Text = "lblDecQuota"
        '
        'ListDecQuota
        '
        Me.ListDecQuota.Location = New System.Drawing.Point(200, 229)
        Me.ListDecQuota.Size = New System.Drawing.Size(120, 22)
        Me.ListDecQuota.Name = "ListDecQuota"
        Me.ListDecQuota.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ListDecQuota.FormattingEnabled = True
        '
        'lblDecSecondi
        '
        Me.lblDecSecondi.Location = New System.Drawing.Point(10, 258)
        Me.lblDecSecondi.Size = New System.Drawing.Size(185, 20)
        Me.lblDecSecondi.Name = "lblDecSecondi"
        Me.lblDecSecondi.Text = "lblDecSecondi"
        '
        'ListDecSecondi
        '
        Me.ListDecSecondi.Location = New System.Drawing.Point(200, 256)
        Me.ListDecSecondi.Size = New System.Drawing.Size(120, 22)
        Me.ListDecSecondi.Name = "ListDecSecondi"
        Me.ListDecSecondi.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ListDecSecondi.FormattingEnabled = True
        '
        'lblTollLO
        '
        Me.lblTollLO.Location = New System.Drawing.Point(10, 295)
        Me.lblTollLO.Size = New System.Drawing.Size(185, 20)
        Me.lblTollLO.Name = "lblTollLO"
        Me.lblTollLO.Text = "lblTollLO"
        '
        'TextBoxTolleranzaLO
        '
        Me.TextBoxTolleranzaLO.Location = New System.Drawing.Point(200, 293)
        Me.TextBoxTolleranzaLO.Size = New System.Drawing.Size(120, 22)
        Me.TextBoxTolleranzaLO.Name = "TextBoxTolleranzaLO"
        '
        'lblTollLV
        '
        Me.lblTollLV.Location = New System.Drawing.Point(10, 322)
        Me.lblTollLV.Size = New System.Drawing.Size(185, 20)
        Me.lblTollLV.Name = "lblTollLV"
        Me.lblTollLV.Text = "lblTollLV"
        '
        'TextBoxTolleranzaLV
        '
        Me.TextBoxTolleranzaLV.Location = New System.Drawing.Point(200, 320)
        Me.TextBoxTolleranzaLV.Size = New System.Drawing.Size(120, 22)
        Me.TextBoxTolleranzaLV.Name = "TextBoxTolleranzaLV"
        '
        'lblTollDT
        '
        Me.lblTollDT.Location = New System.Drawing.Point(10, 349)
        Me.lblTollDT.Size = New System.Drawing.Size(185, 20)
        Me.lblTollDT.Name = "lblTollDT"
        Me.lblTollDT.Text = "lblTollDT"
        '
        'TextBoxTolleranzaDT
        '
        Me.TextBoxTolleranzaDT.Location = New System.Drawing.Point(200, 347)
        Me.TextBoxTolleranzaDT.Size = New System.Drawing.Size(120, 22)
        Me.TextBoxTolleranzaDT.Name = "TextBoxTolleranzaDT"
        '
        'lblTollCoordinate
        '
        Me.lblTollCoordinate.Location = New System.Drawing.Point(10, 376)
        Me.lblTollCoordinate.Size = New System.Drawing.Size(185, 20)
        Me.lblTollCoordinate.Name = "lblTollCoordinate"
        Me.lblTollCoordinate.Text = "lblTollCoordinate"
        '
        'TextBoxTollCoordinate
        '
        Me.TextBoxTollCoordinate.Location = New System.Drawing.Point(200, 374)
        Me.TextBoxTollCoordinate.Size = New System.Drawing.Size(120, 22)
        Me.TextBoxTollCoordinate.Name = "TextBoxTollCoordinate"
        '
        'lblTollQuota
        '
        Me.lblTollQuota.Location = New System.Drawing.Point(10, 403)
        Me.lblTollQuota.Size = New System.Drawing.Size(185, 20)
        Me.lblTollQuota.Name = "lblTollQuota"
        Me.lblTollQuota.Text = "lblTollQuota"
        '
        'TextBoxTollQuota
        '
        Me.TextBoxTollQuota.Location = New System.Drawing.Point(200, 401)
        Me.TextBoxTollQuota.Size = New System.Drawing.Size(120, 22)
        Me.TextBoxTollQuota.Name = "TextBoxTollQuota"
        '
        'CheckBoxTemperaturaPressione
        '
        Me.CheckBoxTemperaturaPressione.Location = New System.Drawing.Point(360, 10)
        Me.CheckBoxTemperaturaPressione.Size = New System.Drawing.Size(400, 22)
        Me.CheckBoxTemperaturaPressione.Name = "CheckBoxTemperaturaPressione"
        Me.CheckBoxTemperaturaPressione.Text = "CheckBoxTemperaturaPressione"
        Me.CheckBoxTemperaturaPressione.UseVisualStyleBackColor = True
        '
        'CheckBoxRifrazione
        '
        Me.CheckBoxRifrazione.Location = New System.Drawing.Point(360, 37)
        Me.CheckBoxRifrazione.Size = New System.Drawing.Size(400, 22)
        Me.CheckBoxRifrazione.Name = "CheckBoxRifrazione"
        Me.CheckBoxRifrazione.Text = "CheckBoxRifrazione"
        Me.CheckBoxRifrazione.UseVisualStyleBackColor = True
        '
        'lblCoefRifAtm
        '
        Me.lblCoefRifAtm.Location = New System.Drawing.Point(360, 66)
        Me.lblCoefRifAtm.Size = New System.Drawing.Size(200, 20)
        Me.lblCoefRifAtm.Name = "lblCoefRifAtm"
        Me.lblCoefRifAtm.Text = "lblCoefRifAtm"
        '
        'TextBoxRifrazione
        '
        Me.TextBoxRifrazione.Location = New System.Drawing.Point(580, 64)
        Me.TextBoxRifrazione.Size = New System.Drawing.Size(90, 22)
        Me.TextBoxRifrazione.Name = "TextBoxRifrazione"
        '
        'CheckBoxSfericitàDistanze
        '
        Me.CheckBoxSfericitàDistanze.Location = New System.Drawing.Point(360, 95)
        Me.CheckBoxSfericitàDistanze.Size = New System.Drawing.Size(400, 22)
        Me.CheckBoxSfericitàDistanze.Name = "CheckBoxSfericitàDistanze"
        Me.CheckBoxSfericitàDistanze.Text = "CheckBoxSfericitàDistanze"
        Me.CheckBoxSfericitàDistanze.UseVisualStyleBackColor = True
        '
        'CheckBoxSfericitàDislivelli
        '
        Me.CheckBoxSfericitàDislivelli.Location = New System.Drawing.Point(360, 122)
        Me.CheckBoxSfericitàDislivelli.Size = New System.Drawing.Size(400, 22)
        Me.CheckBoxSfericitàDislivelli.Name = "CheckBoxSfericitàDislivelli"
        Me.CheckBoxSfericitàDislivelli.Text = "CheckBoxSfericitàDislivelli"
        Me.CheckBoxSfericitàDislivelli.UseVisualStyleBackColor = True
        '
        'RadioButtonLivelloMare
        '
        Me.RadioButtonLivelloMare.Location = New System.Drawing.Point(380, 149)
        Me.RadioButtonLivelloMare.Size = New System.Drawing.Size(190, 22)
        Me.RadioButtonLivelloMare.Name = "RadioButtonLivelloMare"
        Me.RadioButtonLivelloMare.Text = "RadioButtonLivelloMare"
        Me.RadioButtonLivelloMare.UseVisualStyleBackColor = True
        '
        'RadioButtonQuotaMedia
        '
        Me.RadioButtonQuotaMedia.Location = New System.Drawing.Point(380, 176)
        Me.RadioButtonQuotaMedia.Size = New System.Drawing.Size(190, 22)
        Me.RadioButtonQuotaMedia.Name = "RadioButtonQuotaMedia"
        Me.RadioButtonQuotaMedia.Text = "RadioButtonQuotaMedia"
        Me.RadioButtonQuotaMedia.UseVisualStyleBackColor = True
        '
        'TextBoxQuotaMedia
        '
        Me.TextBoxQuotaMedia.Location = New System.Drawing.Point(580, 176)
        Me.TextBoxQuotaMedia.Size = New System.Drawing.Size(90, 22)
        Me.TextBoxQuotaMedia.Name = "TextBoxQuotaMedia"
        '
        'lblEllissoide
        '
        Me.lblEllissoide.Location = New System.Drawing.Point(360, 214)
        Me.lblEllissoide.Size = New System.Drawing.Size(200, 20)
        Me.lblEllissoide.Name = "lblEllissoide"
        Me.lblEllissoide.Text = "lblEllissoide"
        '
        'ComboBoxEllissoidi
        '
        Me.ComboBoxEllissoidi.Location = New System.Drawing.Point(580, 212)
        Me.ComboBoxEllissoidi.Size = New System.Drawing.Size(200, 22)
        Me.ComboBoxEllissoidi.Name = "ComboBoxEllissoidi"
        Me.ComboBoxEllissoidi.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
        Me.ComboBoxEllissoidi.FormattingEnabled = True
        '
        'lblLatitudine
        '
        Me.lblLatitudine.Location = New System.Drawing.Point(360, 243)
        Me.lblLatitudine.Size = New System.Drawing.Size(200, 20)
        Me.lblLatitudine.Name = "lblLatitudine"
        Me.lblLatitudine.Text = "lblLatitudine"
        '
        'TextBoxLatitudine
        '
        Me.TextBoxLatitudine.Location = New System.Drawing.Point(580, 241)
        Me.TextBoxLatitudine.Size = New System.Drawing.Size(120, 22)
        Me.TextBoxLatitudine.Name = "TextBoxLatitudine"
        '
        'lblSferaLocale
        '
        Me.lblSferaLocale.Location = New System.Drawing.Point(360, 272)
        Me.lblSferaLocale.Size = New System.Drawing.Size(200, 20)
        Me.lblSferaLocale.Name = "lblSferaLocale"
        Me.lblSferaLocale.Text = "lblSferaLocale"
        '
        'TextBoxSferaLocale
        '
        Me.TextBoxSferaLocale.Location = New System.Drawing.Point(580, 270)
        Me.TextBoxSferaLocale.Size = New System.Drawing.Size(120, 22)
        Me.TextBoxSferaLocale.Name = "TextBoxSferaLocale"
        Me.TextBoxSferaLocale.ReadOnly = True
        '
        'btnAdvanced
        '
        Me.btnAdvanced.Location = New System.Drawing.Point(800, 420)
        Me.btnAdvanced.Size = New System.Drawing.Size(180, 36)
        Me.btnAdvanced.Name = "btnAdvanced"
        Me.btnAdvanced.Text = "btnAdvanced"
        Me.btnAdvanced.UseVisualStyleBackColor = True
        '
        'PanelAdvanced
        '
        Me.PanelAdvanced.Location = New System.Drawing.Point(2, 107)
        Me.PanelAdvanced.Size = New System.Drawing.Size(994, 470)
        Me.PanelAdvanced.Name = "PanelAdvanced"
        Me.PanelAdvanced.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        '
        'lblSimboli
        '
        Me.lblSimboli.Location = New System.Drawing.Point(10, 10)
        Me.lblSimboli.Size = New System.Drawing.Size(185, 20)
        Me.lblSimboli.Name = "lblSimboli"
        Me.lblSimboli.Text = "lblSimboli"
        '
        'lblSimbNoti
        '
        Me.lblSimbNoti.Location = New System.Drawing.Point(10, 38)
        Me.lblSimbNoti.Size = New System.Drawing.Size(185, 20)
        Me.lblSimbNoti.Name = "lblSimbNoti"
        Me.lblSimbNoti.Text = "lblSimbNoti"
        '
        'listSimbNoti
        '
        Me.listSimbNoti.Location = New System.Drawing.Point(200, 36)
        Me.listSimbNoti.Size = New System.Drawing.Size(220, 22)
        Me.listSimbNoti.Name = "listSimbNoti"
        Me.listSimbNoti.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.listSimbNoti.FormattingEnabled = True
        '
        'lblStazioni
        '
        Me.lblStazioni.Location = New System.Drawing.Point(10, 66)
        Me.lblStazioni.Size = New System.Drawing.Size(185, 20)
        Me.lblStazioni.Name = "lblStazioni"
        Me.lblStazioni.Text = "lblStazioni"
        '
        'listSimbStazionni
        '
        Me.listSimbStazionni.Location = New System.Drawing.Point(200, 64)
        Me.listSimbStazionni.Size = New System.Drawing.Size(220, 22)
        Me.listSimbStazionni.Name = "listSimbStazionni"
        Me.listSimbStazionni.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.listSimbStazionni.FormattingEnabled = True
        '
        'lblSimbPunti
        '
        Me.lblSimbPunti.Location = New System.Drawing.Point(10, 94)
        Me.lblSimbPunti.Size = New System.Drawing.Size(185, 20)
        Me.lblSimbPunti.Name = "lblSimbPunti"
        Me.lblSimbPunti.Text = "lblSimbPunti"
        '
        'listSimbDett
        '
        Me.listSimbDett.Location = New System.Drawing.Point(200, 92)
        Me.listSimbDett.Size = New System.Drawing.Size(220, 22)
        Me.listSimbDett.Name = "listSimbDett"
        Me.listSimbDett.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.listSimbDett.FormattingEnabled = True
        '
        'lblColori
        '
        Me.lblColori.Location = New System.Drawing.Point(10, 130)
        Me.lblColori.Size = New System.Drawing.Size(185, 20)
        Me.lblColori.Name = "lblColori"
        Me.lblColori.Text = "lblColori"
        '
        'lblColoreNoti
        '
        Me.lblColoreNoti.Location = New System.Drawing.Point(10, 158)
        Me.lblColoreNoti.Size = New System.Drawing.Size(185, 20)
        Me.lblColoreNoti.Name = "lblColoreNoti"
        Me.lblColoreNoti.Text = "lblColoreNoti"
        '
        'lbl_colore_puntinoti
        '
        Me.lbl_colore_puntinoti.Location = New System.Drawing.Point(200, 158)
        Me.lbl_colore_puntinoti.Size = New System.Drawing.Size(60, 20)
        Me.lbl_colore_puntinoti.Name = "lbl_colore_puntinoti"
        Me.lbl_colore_puntinoti.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_colore_puntinoti.Text = "7"
        Me.lbl_colore_puntinoti.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btn_sel_colore_puntinoti
        '
        Me.btn_sel_colore_puntinoti.Location = New System.Drawing.Point(270, 156)
        Me.btn_sel_colore_puntinoti.Size = New System.Drawing.Size(30, 24)
        Me.btn_sel_colore_puntinoti.Name = "btn_sel_colore_puntinoti"
        Me.btn_sel_colore_puntinoti.Text = "..."
        Me.btn_sel_colore_puntinoti.UseVisualStyleBackColor = True
        '
        'lblColoriStazioni
        '
        Me.lblColoriStazioni.Location = New System.Drawing.Point(10, 186)
        Me.lblColoriStazioni.Size = New System.Drawing.Size(185, 20)
        Me.lblColoriStazioni.Name = "lblColoriStazioni"
        Me.lblColoriStazioni.Text = "lblColoriStazioni"
        '
        'lbl_colore_puntistazione
        '
        Me.lbl_colore_puntistazione.Location = New System.Drawing.Point(200, 186)
        Me.lbl_colore_puntistazione.Size = New System.Drawing.Size(60, 20)
        Me.lbl_colore_puntistazione.Name = "lbl_colore_puntistazione"
        Me.lbl_colore_puntistazione.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_colore_puntistazione.Text = "7"
        Me.lbl_colore_puntistazione.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btn_sel_colore_puntistazione
        '
        Me.btn_sel_colore_puntistazione.Location = New System.Drawing.Point(270, 184)
        Me.btn_sel_colore_puntistazione.Size = New System.Drawing.Size(30, 24)
        Me.btn_sel_colore_puntistazione.Name = "btn_sel_colore_puntistazione"
        Me.btn_sel_colore_puntistazione.Text = "..."
        Me.btn_sel_colore_puntistazione.UseVisualStyleBackColor = True
        '
        'lblColoriPunti
        '
        Me.lblColoriPunti.Location = New System.Drawing.Point(10, 214)
        Me.lblColoriPunti.Size = New System.Drawing.Size(185, 20)
        Me.lblColoriPunti.Name = "lblColoriPunti"
        Me.lblColoriPunti.Text = "lblColoriPunti"
        '
        'lbl_colore_puntidettaglio
        '
        Me.lbl_colore_puntidettaglio.Location = New System.Drawing.Point(200, 214)
        Me.lbl_colore_puntidettaglio.Size = New System.Drawing.Size(60, 20)
        Me.lbl_colore_puntidettaglio.Name = "lbl_colore_puntidettaglio"
        Me.lbl_colore_puntidettaglio.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_colore_puntidettaglio.Text = "7"
        Me.lbl_colore_puntidettaglio.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btn_sel_colore_puntidettaglio
        '
        Me.btn_sel_colore_puntidettaglio.Location = New System.Drawing.Point(270, 212)
        Me.btn_sel_colore_puntidettaglio.Size = New System.Drawing.Size(30, 24)
        Me.btn_sel_colore_puntidettaglio.Name = "btn_sel_colore_puntidettaglio"
        Me.btn_sel_colore_puntidettaglio.Text = "..."
        Me.btn_sel_colore_puntidettaglio.UseVisualStyleBackColor = True
        '
        'lblColoreFonte
        '
        Me.lblColoreFonte.Location = New System.Drawing.Point(10, 242)
        Me.lblColoreFonte.Size = New System.Drawing.Size(185, 20)
        Me.lblColoreFonte.Name = "lblColoreFonte"
        Me.lblColoreFonte.Text = "lblColoreFonte"
        '
        'lbl_colore_txt
        '
        Me.lbl_colore_txt.Location = New System.Drawing.Point(200, 242)
        Me.lbl_colore_txt.Size = New System.Drawing.Size(60, 20)
        Me.lbl_colore_txt.Name = "lbl_colore_txt"
        Me.lbl_colore_txt.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_colore_txt.Text = "7"
        Me.lbl_colore_txt.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btn_sel_colore_txt
        '
        Me.btn_sel_colore_txt.Location = New System.Drawing.Point(270, 240)
        Me.btn_sel_colore_txt.Size = New System.Drawing.Size(30, 24)
        Me.btn_sel_colore_txt.Name = "btn_sel_colore_txt"
        Me.btn_sel_colore_txt.Text = "..."
        Me.btn_sel_colore_txt.UseVisualStyleBackColor = True
        '
        'lblLayer
        '
        Me.lblLayer.Location = New System.Drawing.Point(470, 10)
        Me.lblLayer.Size = New System.Drawing.Size(185, 20)
        Me.lblLayer.Name = "lblLayer"
        Me.lblLayer.Text = "lblLayer"
        '
        'lblLayerPuntiNoti
        '
        Me.lblLayerPuntiNoti.Location = New System.Drawing.Point(470, 38)
        Me.lblLayerPuntiNoti.Size = New System.Drawing.Size(185, 20)
        Me.lblLayerPuntiNoti.Name = "lblLayerPuntiNoti"
        Me.lblLayerPuntiNoti.Text = "lblLayerPuntiNoti"
        '
        'lstLayerNoti
        '
        Me.lstLayerNoti.Location = New System.Drawing.Point(660, 36)
        Me.lstLayerNoti.Size = New System.Drawing.Size(220, 22)
        Me.lstLayerNoti.Name = "lstLayerNoti"
        Me.lstLayerNoti.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstLayerNoti.FormattingEnabled = True
        '
        'lblLayerStazionni
        '
        Me.lblLayerStazionni.Location = New System.Drawing.Point(470, 66)
        Me.lblLayerStazionni.Size = New System.Drawing.Size(185, 20)
        Me.lblLayerStazionni.Name = "lblLayerStazionni"
        Me.lblLayerStazionni.Text = "lblLayerStazionni"
        '
        'lstLayerStaz
        '
        Me.lstLayerStaz.Location = New System.Drawing.Point(660, 64)
        Me.lstLayerStaz.Size = New System.Drawing.Size(220, 22)
        Me.lstLayerStaz.Name = "lstLayerStaz"
        Me.lstLayerStaz.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstLayerStaz.FormattingEnabled = True
        '
        'lblLayerPunti
        '
        Me.lblLayerPunti.Location = New System.Drawing.Point(470, 94)
        Me.lblLayerPunti.Size = New System.Drawing.Size(185, 20)
        Me.lblLayerPunti.Name = "lblLayerPunti"
        Me.lblLayerPunti.Text = "lblLayerPunti"
        '
        'lstLayerDett
        '
        Me.lstLayerDett.Location = New System.Drawing.Point(660, 92)
        Me.lstLayerDett.Size = New System.Drawing.Size(220, 22)
        Me.lstLayerDett.Name = "lstLayerDett"
        Me.lstLayerDett.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.lstLayerDett.FormattingEnabled = True
        '
        'lblFonteTesti
        '
        Me.lblFonteTesti.Location = New System.Drawing.Point(470, 130)
        Me.lblFonteTesti.Size = New System.Drawing.Size(185, 20)
        Me.lblFonteTesti.Name = "lblFonteTesti"
        Me.lblFonteTesti.Text = "lblFonteTesti"
        '
        'lbl_font
        '
        Me.lbl_font.Location = New System.Drawing.Point(660, 130)
        Me.lbl_font.Size = New System.Drawing.Size(180, 20)
        Me.lbl_font.Name = "lbl_font"
        Me.lbl_font.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_font.Text = "Arial"
        '
        'btn_sel_font
        '
        Me.btn_sel_font.Location = New System.Drawing.Point(850, 128)
        Me.btn_sel_font.Size = New System.Drawing.Size(30, 24)
        Me.btn_sel_font.Name = "btn_sel_font"
        Me.btn_sel_font.Text = "..."
        Me.btn_sel_font.UseVisualStyleBackColor = True
        '
        'lblDimTesti
        '
        Me.lblDimTesti.Location = New System.Drawing.Point(470, 160)
        Me.lblDimTesti.Size = New System.Drawing.Size(185, 20)
        Me.lblDimTesti.Name = "lblDimTesti"
        Me.lblDimTesti.Text = "lblDimTesti"
        '
        'txtDimFont
        '
        Me.txtDimFont.Location = New System.Drawing.Point(660, 158)
        Me.txtDimFont.Size = New System.Drawing.Size(80, 22)
        Me.txtDimFont.Name = "txtDimFont"
        '
        'lblDimSimb
        '
        Me.lblDimSimb.Location = New System.Drawing.Point(470, 188)
        Me.lblDimSimb.Size = New System.Drawing.Size(185, 20)
        Me.lblDimSimb.Name = "lblDimSimb"
        Me.lblDimSimb.Text = "lblDimSimb"
        '
        'txtDimSimbolo
        '
        Me.txtDimSimbolo.Location = New System.Drawing.Point(660, 186)
        Me.txtDimSimbolo.Size = New System.Drawing.Size(80, 22)
        Me.txtDimSimbolo.Name = "txtDimSimbolo"
        '
        'btnIndietro
        '
        Me.btnIndietro.Location = New System.Drawing.Point(800, 420)
        Me.btnIndietro.Size = New System.Drawing.Size(180, 36)
        Me.btnIndietro.Name = "btnIndietro"
        Me.btnIndietro.Text = "btnIndietro"
        Me.btnIndietro.UseVisualStyleBackColor = True
        '
        'PanelStampa
        '
        Me.PanelStampa.Location = New System.Drawing.Point(2, 107)
        Me.PanelStampa.Size = New System.Drawing.Size(994, 470)
        Me.PanelStampa.Name = "PanelStampa"
        Me.PanelStampa.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        '
        'lbl_NomeLibretto
        '
        Me.lbl_NomeLibretto.Location = New System.Drawing.Point(10, 12)
        Me.lbl_NomeLibretto.Size = New System.Drawing.Size(185, 20)
        Me.lbl_NomeLibretto.Name = "lbl_NomeLibretto"
        Me.lbl_NomeLibretto.Text = "lbl_NomeLibretto"
        '
        'txt_NomeLibretto
        '
        Me.txt_NomeLibretto.Location = New System.Drawing.Point(200, 10)
        Me.txt_NomeLibretto.Size = New System.Drawing.Size(600, 22)
        Me.txt_NomeLibretto.Name = "txt_NomeLibretto"
        '
        'lbl_dataStampa
        '
        Me.lbl_dataStampa.Location = New System.Drawing.Point(10, 40)
        Me.lbl_dataStampa.Size = New System.Drawing.Size(185, 20)
        Me.lbl_dataStampa.Name = "lbl_dataStampa"
        Me.lbl_dataStampa.Text = "lbl_dataStampa"
        '
        'txt_dataStampa
        '
        Me.txt_dataStampa.Location = New System.Drawing.Point(200, 38)
        Me.txt_dataStampa.Size = New System.Drawing.Size(600, 22)
        Me.txt_dataStampa.Name = "txt_dataStampa"
        '
        'lbl_Località
        '
        Me.lbl_Località.Location = New System.Drawing.Point(10, 68)
        Me.lbl_Località.Size = New System.Drawing.Size(185, 20)
        Me.lbl_Località.Name = "lbl_Località"
        Me.lbl_Località.Text = "lbl_Località"
        '
        'txt_località
        '
        Me.txt_località.Location = New System.Drawing.Point(200, 66)
        Me.txt_località.Size = New System.Drawing.Size(600, 22)
        Me.txt_località.Name = "txt_località"
        '
        'lbl_operatore
        '
        Me.lbl_operatore.Location = New System.Drawing.Point(10, 96)
        Me.lbl_operatore.Size = New System.Drawing.Size(185, 20)
        Me.lbl_operatore.Name = "lbl_operatore"
        Me.lbl_operatore.Text = "lbl_operatore"
        '
        'txt_operatore
        '
        Me.txt_operatore.Location = New System.Drawing.Point(200, 94)
        Me.txt_operatore.Size = New System.Drawing.Size(600, 22)
        Me.txt_operatore.Name = "txt_operatore"
        '
        'lbl_strumento
        '
        Me.lbl_strumento.Location = New System.Drawing.Point(10, 124)
        Me.lbl_strumento.Size = New System.Drawing.Size(185, 20)
        Me.lbl_strumento.Name = "lbl_strumento"
        Me.lbl_strumento.Text = "lbl_strumento"
        '
        'txt_strumento
        '
        Me.txt_strumento.Location = New System.Drawing.Point(200, 122)
        Me.txt_strumento.Size = New System.Drawing.Size(600, 22)
        Me.txt_strumento.Name = "txt_strumento"
        '
        'lbl_serialNumber
        '
        Me.lbl_serialNumber.Location = New System.Drawing.Point(10, 152)
        Me.lbl_serialNumber.Size = New System.Drawing.Size(185, 20)
        Me.lbl_serialNumber.Name = "lbl_serialNumber"
        Me.lbl_serialNumber.Text = "lbl_serialNumber"
        '
        'txt_serialnumber
        '
        Me.txt_serialnumber.Location = New System.Drawing.Point(200, 150)
        Me.txt_serialnumber.Size = New System.Drawing.Size(600, 22)
        Me.txt_serialnumber.Name = "txt_serialnumber"
        '
        'lbl_descrizione
        '
        Me.lbl_descrizione.Location = New System.Drawing.Point(10, 180)
        Me.lbl_descrizione.Size = New System.Drawing.Size(185, 20)
        Me.lbl_descrizione.Name = "lbl_descrizione"
        Me.lbl_descrizione.Text = "lbl_descrizione"
        '
        'txt_descrizione
        '
        Me.txt_descrizione.Location = New System.Drawing.Point(200, 178)
        Me.txt_descrizione.Size = New System.Drawing.Size(600, 22)
        Me.txt_descrizione.Name = "txt_descrizione"
        '
        'lbl_nota1
        '
        Me.lbl_nota1.Location = New System.Drawing.Point(10, 208)
        Me.lbl_nota1.Size = New System.Drawing.Size(185, 20)
        Me.lbl_nota1.Name = "lbl_nota1"
        Me.lbl_nota1.Text = "lbl_nota1"
        '
        'txt_Nota1
        '
        Me.txt_Nota1.Location = New System.Drawing.Point(200, 206)
        Me.txt_Nota1.Size = New System.Drawing.Size(600, 22)
        Me.txt_Nota1.Name = "txt_Nota1"
        '
        'lbl_nota2
        '
        Me.lbl_nota2.Location = New System.Drawing.Point(10, 236)
        Me.lbl_nota2.Size = New System.Drawing.Size(185, 20)
        Me.lbl_nota2.Name = "lbl_nota2"
        Me.lbl_nota2.Text = "lbl_nota2"
        '
        'txt_nota2
        '
        Me.txt_nota2.Location = New System.Drawing.Point(200, 234)
        Me.txt_nota2.Size = New System.Drawing.Size(600, 22)
        Me.txt_nota2.Name = "txt_nota2"
        '
        'lbl_nota3
        '
        Me.lbl_nota3.Location = New System.Drawing.Point(10, 264)
        Me.lbl_nota3.Size = New System.Drawing.Size(185, 20)
        Me.lbl_nota3.Name = "lbl_nota3"
        Me.lbl_nota3.Text = "lbl_nota3"
        '
        'txt_nota3
        '
        Me.txt_nota3.Location = New System.Drawing.Point(200, 262)
        Me.txt_nota3.Size = New System.Drawing.Size(600, 22)
        Me.txt_nota3.Name = "txt_nota3"
        '
        'lbl_nota4
        '
        Me.lbl_nota4.Location = New System.Drawing.Point(10, 292)
        Me.lbl_nota4.Size = New System.Drawing.Size(185, 20)
        Me.lbl_nota4.Name = "lbl_nota4"
        Me.lbl_nota4.Text = "lbl_nota4"
        '
        'txt_nota4
        '
        Me.txt_nota4.Location = New System.Drawing.Point(200, 290)
        Me.txt_nota4.Size = New System.Drawing.Size(600, 22)
        Me.txt_nota4.Name = "txt_nota4"
        '
        'lbl_nota5
        '
        Me.lbl_nota5.Location = New System.Drawing.Point(10, 320)
        Me.lbl_nota5.Size = New System.Drawing.Size(185, 20)
        Me.lbl_nota5.Name = "lbl_nota5"
        Me.lbl_nota5.Text = "lbl_nota5"
        '
        'txt_nota5
        '
        Me.txt_nota5.Location = New System.Drawing.Point(200, 318)
        Me.txt_nota5.Size = New System.Drawing.Size(600, 22)
        Me.txt_nota5.Name = "txt_nota5"
        '
        'lbl_nota6
        '
        Me.lbl_nota6.Location = New System.Drawing.Point(10, 348)
        Me.lbl_nota6.Size = New System.Drawing.Size(185, 20)
        Me.lbl_nota6.Name = "lbl_nota6"
        Me.lbl_nota6.Text = "lbl_nota6"
        '
        'txt_nota6
        '
        Me.txt_nota6.Location = New System.Drawing.Point(200, 346)
        Me.txt_nota6.Size = New System.Drawing.Size(600, 22)
        Me.txt_nota6.Name = "txt_nota6"
        '
        'lbl_nota7
        '
        Me.lbl_nota7.Location = New System.Drawing.Point(10, 376)
        Me.lbl_nota7.Size = New System.Drawing.Size(185, 20)
        Me.lbl_nota7.Name = "lbl_nota7"
        Me.lbl_nota7.Text = "lbl_nota7"
        '
        'txt_nota7
        '
        Me.txt_nota7.Location = New System.Drawing.Point(200, 374)
        Me.txt_nota7.Size = New System.Drawing.Size(600, 22)
        Me.txt_nota7.Name = "txt_nota7"
        '
        'PanelMisureFuoriTolleranza
        '
        Me.PanelMisureFuoriTolleranza.Location = New System.Drawing.Point(211, 79)
        Me.PanelMisureFuoriTolleranza.Size = New System.Drawing.Size(560, 330)
        Me.PanelMisureFuoriTolleranza.Name = "PanelMisureFuoriTolleranza"
        Me.PanelMisureFuoriTolleranza.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        '
        'lbl_FuriTolleranza
        '
        Me.lbl_FuriTolleranza.Location = New System.Drawing.Point(10, 10)
        Me.lbl_FuriTolleranza.Size = New System.Drawing.Size(540, 20)
        Me.lbl_FuriTolleranza.Name = "lbl_FuriTolleranza"
        Me.lbl_FuriTolleranza.Text = "lbl_FuriTolleranza"
        '
        'ListBoxElencoFuoritolleranza
        '
        Me.ListBoxElencoFuoritolleranza.Location = New System.Drawing.Point(10, 36)
        Me.ListBoxElencoFuoritolleranza.Size = New System.Drawing.Size(538, 240)
        Me.ListBoxElencoFuoritolleranza.Name = "ListBoxElencoFuoritolleranza"
        Me.ListBoxElencoFuoritolleranza.FormattingEnabled = True
        Me.ListBoxElencoFuoritolleranza.Font = New System.Drawing.Font("Courier New", 9.0!)
        '
        'btnConfermaRicerca
        '
        Me.btnConfermaRicerca.Location = New System.Drawing.Point(250, 285)
        Me.btnConfermaRicerca.Size = New System.Drawing.Size(145, 34)
        Me.btnConfermaRicerca.Name = "btnConfermaRicerca"
        Me.btnConfermaRicerca.Text = "btnConfermaRicerca"
        Me.btnConfermaRicerca.UseVisualStyleBackColor = True
        '
        'btnEsceFT
        '
        Me.btnEsceFT.Location = New System.Drawing.Point(403, 285)
        Me.btnEsceFT.Size = New System.Drawing.Size(145, 34)
        Me.btnEsceFT.Name = "btnEsceFT"
        Me.btnEsceFT.Text = "btnEsceFT"
        Me.btnEsceFT.UseVisualStyleBackColor = True
        '
        'ListBoxLayer
        '
        Me.ListBoxLayer.Location = New System.Drawing.Point(10, 600)
        Me.ListBoxLayer.Size = New System.Drawing.Size(40, 20)
        Me.ListBoxLayer.Name = "ListBoxLayer"
        Me.ListBoxLayer.FormattingEnabled = True
        Me.ListBoxLayer.Visible = False
        '
        'ListBoxStazioniDaMediare
        '
        Me.ListBoxStazioniDaMediare.Location = New System.Drawing.Point(10, 600)
        Me.ListBoxStazioniDaMediare.Size = New System.Drawing.Size(40, 20)
        Me.ListBoxStazioniDaMediare.Name = "ListBoxStazioniDaMediare"
        Me.ListBoxStazioniDaMediare.FormattingEnabled = True
        Me.ListBoxStazioniDaMediare.Visible = False
        '
        'ListBoxRiserva
        '
        Me.ListBoxRiserva.Location = New System.Drawing.Point(10, 600)
        Me.ListBoxRiserva.Size = New System.Drawing.Size(40, 20)
        Me.ListBoxRiserva.Name = "ListBoxRiserva"
        Me.ListBoxRiserva.FormattingEnabled = True
        Me.ListBoxRiserva.Visible = False
        '
        'ListBoxCopia
        '
        Me.ListBoxCopia.Location = New System.Drawing.Point(10, 600)
        Me.ListBoxCopia.Size = New System.Drawing.Size(40, 20)
        Me.ListBoxCopia.Name = "ListBoxCopia"
        Me.ListBoxCopia.FormattingEnabled = True
        Me.ListBoxCopia.Visible = False
        '
        'lbl_listaStazioni
        '
        Me.lbl_listaStazioni.Location = New System.Drawing.Point(5, 597)
        Me.lbl_listaStazioni.Size = New System.Drawing.Size(110, 20)
        Me.lbl_listaStazioni.Name = "lbl_listaStazioni"
        Me.lbl_listaStazioni.Text = "lbl_listaStazioni"
        '
        'cmb_stazioni
        '
        Me.cmb_stazioni.Location = New System.Drawing.Point(120, 594)
        Me.cmb_stazioni.Size = New System.Drawing.Size(160, 22)
        Me.cmb_stazioni.Name = "cmb_stazioni"
        Me.cmb_stazioni.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_stazioni.FormattingEnabled = True
        '
        'btn_fuoriTolleranza
        '
        Me.btn_fuoriTolleranza.Location = New System.Drawing.Point(290, 590)
        Me.btn_fuoriTolleranza.Size = New System.Drawing.Size(180, 34)
        Me.btn_fuoriTolleranza.Name = "btn_fuoriTolleranza"
        Me.btn_fuoriTolleranza.Text = "btn_fuoriTolleranza"
        Me.btn_fuoriTolleranza.UseVisualStyleBackColor = True
        '
        'PictureBoxUndo
        '
        Me.PictureBoxUndo.Location = New System.Drawing.Point(480, 592)
        Me.PictureBoxUndo.Size = New System.Drawing.Size(30, 30)
        Me.PictureBoxUndo.Name = "PictureBoxUndo"
        Me.PictureBoxUndo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBoxUndo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBoxUndo.TabStop = False
        '
        'btnAnnulla
        '
        Me.btnAnnulla.Location = New System.Drawing.Point(696, 588)
        Me.btnAnnulla.Size = New System.Drawing.Size(145, 38)
        Me.btnAnnulla.Name = "btnAnnulla"
        Me.btnAnnulla.Text = "btnAnnulla"
        Me.btnAnnulla.UseVisualStyleBackColor = True
        '
        'btnAvanti
        '
        Me.btnAvanti.Location = New System.Drawing.Point(849, 588)
        Me.btnAvanti.Size = New System.Drawing.Size(145, 38)
        Me.btnAvanti.Name = "btnAvanti"
        Me.btnAvanti.Text = "btnAvanti"
        Me.btnAvanti.UseVisualStyleBackColor = True
        Me.MenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LibrettoMisureToolStripMenuItem, Me.CalcoliToolStripMenuItem})
        Me.LibrettoMisureToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.VisualizzaTutteLeMisureToolStripMenuItem, Me.VisualizzaMisureMediateToolStripMenuItem, Me.CalcolaMedieToolStripMenuItem, Me.VisualizzaReprortToolStripMenuItem, Me.StampaLibrettoToolStripMenuItem, Me.MemorizzaLibrettoToolStripMenuItem, Me.InserisciLibrettoNelLavoroToolStripMenuItem, Me.ToolStripMenuIExpGSI, Me.ToolStripMenuItemExpIDX, Me.ToolStripMenuManuale, Me.EsceToolStripMenuItem})
        Me.CalcoliToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PoligonaleToolStripMenuItem, Me.DettaglioToolStripMenuItem, Me.CalcoliVariToolStripMenuItem, Me.CalcolaReteToolStripMenuItem, Me.CaricaaPuntiToolStripMenuItem, Me.AnnullaPuntiNotiToolStripMenuItem, Me.ParametriDiLavoroToolStripMenuItem})
        Me.CaricaaPuntiToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LeggeDaFileToolStripMenuItem, Me.LeggeDaLavoroPresenteToolStripMenuItem})
        Me.PopMenuColonna.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuInserireOsservazione, Me.ToolStripMenuAggiungeOsservazione, Me.ToolStripMenuModificaValore, Me.ToolStripMenuRinominaPuntiOsservati, Me.ToolStripMenuCancellaRigheSelezionate, Me.ToolStripMenuEasce})
        Me.PopMenuColonneRighe.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem11, Me.ToolStripMenuItem12})
        Me.PanelTesta.Controls.Add(Me.btn_NuovaStazione)
        Me.PanelTesta.Controls.Add(Me.btn_nuovaOsservazione)
        Me.PanelParametri.Controls.Add(Me.lblRappresentazioneAngolare)
        Me.PanelParametri.Controls.Add(Me.listRappresentazioneAngolare)
        Me.PanelParametri.Controls.Add(Me.lblDecLO)
        Me.PanelParametri.Controls.Add(Me.ListDecLO)
        Me.PanelParametri.Controls.Add(Me.lblDecLV)
        Me.PanelParametri.Controls.Add(Me.ListDecLV)
        Me.PanelParametri.Controls.Add(Me.lblDecDT)
        Me.PanelParametri.Controls.Add(Me.ListDecDT)
        Me.PanelParametri.Controls.Add(Me.lblDecHP)
        Me.PanelParametri.Controls.Add(Me.ListDecHP)
        Me.PanelParametri.Controls.Add(Me.lblDecECC)
        Me.PanelParametri.Controls.Add(Me.ListDecECC)
        Me.PanelParametri.Controls.Add(Me.lblDecTP)
        Me.PanelParametri.Controls.Add(Me.ListDecTP)
        Me.PanelParametri.Controls.Add(Me.lblDecCoord)
        Me.PanelParametri.Controls.Add(Me.ListDecCoord)
        Me.PanelParametri.Controls.Add(Me.lblDecQuota)
        Me.PanelParametri.Controls.Add(Me.ListDecQuota)
        Me.PanelParametri.Controls.Add(Me.lblDecSecondi)
        Me.PanelParametri.Controls.Add(Me.ListDecSecondi)
        Me.PanelParametri.Controls.Add(Me.lblTollLO)
        Me.PanelParametri.Controls.Add(Me.TextBoxTolleranzaLO)
        Me.PanelParametri.Controls.Add(Me.lblTollLV)
        Me.PanelParametri.Controls.Add(Me.TextBoxTolleranzaLV)
        Me.PanelParametri.Controls.Add(Me.lblTollDT)
        Me.PanelParametri.Controls.Add(Me.TextBoxTolleranzaDT)
        Me.PanelParametri.Controls.Add(Me.lblTollCoordinate)
        Me.PanelParametri.Controls.Add(Me.TextBoxTollCoordinate)
        Me.PanelParametri.Controls.Add(Me.lblTollQuota)
        Me.PanelParametri.Controls.Add(Me.TextBoxTollQuota)
        Me.PanelParametri.Controls.Add(Me.CheckBoxTemperaturaPressione)
        Me.PanelParametri.Controls.Add(Me.CheckBoxRifrazione)
        Me.PanelParametri.Controls.Add(Me.lblCoefRifAtm)
        Me.PanelParametri.Controls.Add(Me.TextBoxRifrazione)
        Me.PanelParametri.Controls.Add(Me.CheckBoxSfericitàDistanze)
        Me.PanelParametri.Controls.Add(Me.CheckBoxSfericitàDislivelli)
        Me.PanelParametri.Controls.Add(Me.RadioButtonLivelloMare)
        Me.PanelParametri.Controls.Add(Me.RadioButtonQuotaMedia)
        Me.PanelParametri.Controls.Add(Me.TextBoxQuotaMedia)
        Me.PanelParametri.Controls.Add(Me.lblEllissoide)
        Me.PanelParametri.Controls.Add(Me.ComboBoxEllissoidi)
        Me.PanelParametri.Controls.Add(Me.lblLatitudine)
        Me.PanelParametri.Controls.Add(Me.TextBoxLatitudine)
        Me.PanelParametri.Controls.Add(Me.lblSferaLocale)
        Me.PanelParametri.Controls.Add(Me.TextBoxSferaLocale)
        Me.PanelParametri.Controls.Add(Me.btnAdvanced)
        Me.PanelAdvanced.Controls.Add(Me.lblSimboli)
        Me.PanelAdvanced.Controls.Add(Me.lblSimbNoti)
        Me.PanelAdvanced.Controls.Add(Me.listSimbNoti)
        Me.PanelAdvanced.Controls.Add(Me.lblStazioni)
        Me.PanelAdvanced.Controls.Add(Me.listSimbStazionni)
        Me.PanelAdvanced.Controls.Add(Me.lblSimbPunti)
        Me.PanelAdvanced.Controls.Add(Me.listSimbDett)
        Me.PanelAdvanced.Controls.Add(Me.lblColori)
        Me.PanelAdvanced.Controls.Add(Me.lblColoreNoti)
        Me.PanelAdvanced.Controls.Add(Me.lbl_colore_puntinoti)
        Me.PanelAdvanced.Controls.Add(Me.btn_sel_colore_puntinoti)
        Me.PanelAdvanced.Controls.Add(Me.lblColoriStazioni)
        Me.PanelAdvanced.Controls.Add(Me.lbl_colore_puntistazione)
        Me.PanelAdvanced.Controls.Add(Me.btn_sel_colore_puntistazione)
        Me.PanelAdvanced.Controls.Add(Me.lblColoriPunti)
        Me.PanelAdvanced.Controls.Add(Me.lbl_colore_puntidettaglio)
        Me.PanelAdvanced.Controls.Add(Me.btn_sel_colore_puntidettaglio)
        Me.PanelAdvanced.Controls.Add(Me.lblColoreFonte)
        Me.PanelAdvanced.Controls.Add(Me.lbl_colore_txt)
        Me.PanelAdvanced.Controls.Add(Me.btn_sel_colore_txt)
        Me.PanelAdvanced.Controls.Add(Me.lblLayer)
        Me.PanelAdvanced.Controls.Add(Me.lblLayerPuntiNoti)
        Me.PanelAdvanced.Controls.Add(Me.lstLayerNoti)
        Me.PanelAdvanced.Controls.Add(Me.lblLayerStazionni)
        Me.PanelAdvanced.Controls.Add(Me.lstLayerStaz)
        Me.PanelAdvanced.Controls.Add(Me.lblLayerPunti)
        Me.PanelAdvanced.Controls.Add(Me.lstLayerDett)
        Me.PanelAdvanced.Controls.Add(Me.lblFonteTesti)
        Me.PanelAdvanced.Controls.Add(Me.lbl_font)
        Me.PanelAdvanced.Controls.Add(Me.btn_sel_font)
        Me.PanelAdvanced.Controls.Add(Me.lblDimTesti)
        Me.PanelAdvanced.Controls.Add(Me.txtDimFont)
        Me.PanelAdvanced.Controls.Add(Me.lblDimSimb)
        Me.PanelAdvanced.Controls.Add(Me.txtDimSimbolo)
        Me.PanelAdvanced.Controls.Add(Me.btnIndietro)
        Me.PanelStampa.Controls.Add(Me.lbl_NomeLibretto)
        Me.PanelStampa.Controls.Add(Me.txt_NomeLibretto)
        Me.PanelStampa.Controls.Add(Me.lbl_dataStampa)
        Me.PanelStampa.Controls.Add(Me.txt_dataStampa)
        Me.PanelStampa.Controls.Add(Me.lbl_Località)
        Me.PanelStampa.Controls.Add(Me.txt_località)
        Me.PanelStampa.Controls.Add(Me.lbl_operatore)
        Me.PanelStampa.Controls.Add(Me.txt_operatore)
        Me.PanelStampa.Controls.Add(Me.lbl_strumento)
        Me.PanelStampa.Controls.Add(Me.txt_strumento)
        Me.PanelStampa.Controls.Add(Me.lbl_serialNumber)
        Me.PanelStampa.Controls.Add(Me.txt_serialnumber)
        Me.PanelStampa.Controls.Add(Me.lbl_descrizione)
        Me.PanelStampa.Controls.Add(Me.txt_descrizione)
        Me.PanelStampa.Controls.Add(Me.lbl_nota1)
        Me.PanelStampa.Controls.Add(Me.txt_Nota1)
        Me.PanelStampa.Controls.Add(Me.lbl_nota2)
        Me.PanelStampa.Controls.Add(Me.txt_nota2)
        Me.PanelStampa.Controls.Add(Me.lbl_nota3)
        Me.PanelStampa.Controls.Add(Me.txt_nota3)
        Me.PanelStampa.Controls.Add(Me.lbl_nota4)
        Me.PanelStampa.Controls.Add(Me.txt_nota4)
        Me.PanelStampa.Controls.Add(Me.lbl_nota5)
        Me.PanelStampa.Controls.Add(Me.txt_nota5)
        Me.PanelStampa.Controls.Add(Me.lbl_nota6)
        Me.PanelStampa.Controls.Add(Me.txt_nota6)
        Me.PanelStampa.Controls.Add(Me.lbl_nota7)
        Me.PanelStampa.Controls.Add(Me.txt_nota7)
        Me.PanelMisureFuoriTolleranza.Controls.Add(Me.lbl_FuriTolleranza)
        Me.PanelMisureFuoriTolleranza.Controls.Add(Me.ListBoxElencoFuoritolleranza)
        Me.PanelMisureFuoriTolleranza.Controls.Add(Me.btnConfermaRicerca)
        Me.PanelMisureFuoriTolleranza.Controls.Add(Me.btnEsceFT)
        '
        'frm_leggeFileLibretto
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1000, 634)
        Me.Controls.Add(Me.MenuStrip)
        Me.Controls.Add(Me.lbl_istruz)
        Me.Controls.Add(Me.LabelMessaggio)
        Me.Controls.Add(Me.PanelTesta)
        Me.Controls.Add(Me.LabelImporta)
        Me.Controls.Add(Me.rbt_Libretto)
        Me.Controls.Add(Me.rbt_Punti)
        Me.Controls.Add(Me.txt_file)
        Me.Controls.Add(Me.btnSelFile)
        Me.Controls.Add(Me.btnUSB)
        Me.Controls.Add(Me.DataGridViewMisure)
        Me.Controls.Add(Me.DataGridViewPunti)
        Me.Controls.Add(Me.PanelParametri)
        Me.Controls.Add(Me.PanelAdvanced)
        Me.Controls.Add(Me.PanelStampa)
        Me.Controls.Add(Me.PanelMisureFuoriTolleranza)
        Me.Controls.Add(Me.ListBoxLayer)
        Me.Controls.Add(Me.ListBoxStazioniDaMediare)
        Me.Controls.Add(Me.ListBoxRiserva)
        Me.Controls.Add(Me.ListBoxCopia)
        Me.Controls.Add(Me.lbl_listaStazioni)
        Me.Controls.Add(Me.cmb_stazioni)
        Me.Controls.Add(Me.btn_fuoriTolleranza)
        Me.Controls.Add(Me.PictureBoxUndo)
        Me.Controls.Add(Me.btnAnnulla)
        Me.Controls.Add(Me.btnAvanti)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MainMenuStrip = Me.MenuStrip
        Me.MaximizeBox = False
        Me.Name = "frm_leggeFileLibretto"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "frm_leggeFileLibretto"
        ' i gestori degli eventi scritti senza Handles
        AddHandler Me.btnSelFile.Click, AddressOf Me.btnSelFile_Click
        AddHandler Me.btnAnnulla.Click, AddressOf Me.btnAnnulla_Click
        AddHandler Me.DataGridViewMisure.MouseDown, AddressOf Me.DataGridViewMisure_MouseDown
        AddHandler Me.DataGridViewMisure.CellClick, AddressOf Me.DataGridViewMisure_CellClick
        AddHandler Me.listSimbNoti.DrawItem, AddressOf Me.listSimbNoti_DrawItem
        AddHandler Me.listSimbStazionni.DrawItem, AddressOf Me.listSimbStazionni_DrawItem
        AddHandler Me.listSimbDett.DrawItem, AddressOf Me.listSimbDett_DrawItem
        AddHandler Me.btn_sel_colore_puntinoti.Click, AddressOf Me.btn_sel_colore_puntinoti_Click
        AddHandler Me.btn_sel_colore_puntistazione.Click, AddressOf Me.btn_sel_colore_puntistazione_Click
        AddHandler Me.btn_sel_colore_puntidettaglio.Click, AddressOf Me.btn_sel_colore_puntidettaglio_Click
        AddHandler Me.btn_sel_colore_txt.Click, AddressOf Me.btn_sel_colore_txt_Click
        AddHandler Me.PopMenuColonna.Closing, AddressOf Me.PopMenuColonna_Closing
        AddHandler Me.PopMenuColonneRighe.Opening, AddressOf Me.PopMenuColonneRighe_Opening
        AddHandler Me.PopMenuColonneRighe.Closing, AddressOf Me.PopMenuColonneRighe_Closing
        AddHandler Me.StampaLibrettoToolStripMenuItem.Click, AddressOf Me.StampaLibrettoToolStripMenuItem_Click
        AddHandler Me.InserisciLibrettoNelLavoroToolStripMenuItem.Click, AddressOf Me.InserisciLibrettoNrlLavoroToolStripMenuItem_Click
        AddHandler Me.MemorizzaLibrettoToolStripMenuItem.Click, AddressOf Me.MemorizzaLibrettoToolStripMenuItem_Click
        AddHandler Me.VisualizzaTutteLeMisureToolStripMenuItem.Click, AddressOf Me.VisualizzaTutteLeMisureToolStripMenuItem_Click
        AddHandler Me.VisualizzaMisureMediateToolStripMenuItem.Click, AddressOf Me.VisualizzaMisureMediateToolStripMenuItem_Click
        AddHandler Me.VisualizzaReprortToolStripMenuItem.Click, AddressOf Me.VisualizzaReprortToolStripMenuItem_Click
        AddHandler Me.CalcoliToolStripMenuItem.Click, AddressOf Me.CalcoliToolStripMenuItem_Click
        AddHandler Me.ParametriDiLavoroToolStripMenuItem.Click, AddressOf Me.ParametriDiLavoroToolStripMenuItem_Click
        AddHandler Me.ToolStripMenuItem11.Click, AddressOf Me.ToolStripMenuItem11_Click
        AddHandler Me.ToolStripMenuCancellaRigheSelezionate.Click, AddressOf Me.ToolStripMenuItem9_Click
        AddHandler Me.ToolStripMenuModificaValore.Click, AddressOf Me.ToolStripMenuItem8_Click
        AddHandler Me.ToolStripMenuRinominaPuntiOsservati.Click, AddressOf Me.ToolStripMenuItem8_Click
        AddHandler Me.PoligonaleToolStripMenuItem.Click, AddressOf Me.PoligonaleToolStripMenuItem_Click
        AddHandler Me.DettaglioToolStripMenuItem.Click, AddressOf Me.DettaglioToolStripMenuItem_Click
        AddHandler Me.CalcoliVariToolStripMenuItem.Click, AddressOf Me.CalcoliVariToolStripMenuItem_Click
        AddHandler Me.CalcolaReteToolStripMenuItem.Click, AddressOf Me.CalcolaReteToolStripMenuItem_Click
        AddHandler Me.CalcolaMedieToolStripMenuItem.Click, AddressOf Me.CalcolaMedieToolStripMenuItem_Click
        AddHandler Me.PictureBoxUndo.Click, AddressOf Me.PictureBoxUndo_Click
        AddHandler Me.LeggeDaFileToolStripMenuItem.Click, AddressOf Me.LeggeDaFileToolStripMenuItem_Click
        AddHandler Me.LeggeDaLavoroPresenteToolStripMenuItem.Click, AddressOf Me.LeggeDaLavoroPresenteToolStripMenuItem_Click
        AddHandler Me.AnnullaPuntiNotiToolStripMenuItem.Click, AddressOf Me.AnnullaPuntiNotiToolStripMenuItem_Click
        AddHandler Me.DataGridViewPunti.CellClick, AddressOf Me.DataGridViewPunti_CellClick
        AddHandler Me.btn_sel_font.Click, AddressOf Me.btn_sel_font_Click
        AddHandler Me.CheckBoxSfericitàDistanze.CheckedChanged, AddressOf Me.CheckBoxSfericitàDistanze_CheckedChanged
        AddHandler Me.btnIndietro.Click, AddressOf Me.btnIndietro_Click
        AddHandler Me.listRappresentazioneAngolare.SelectedIndexChanged, AddressOf Me.listRappresentazioneAngolare_SelectedIndexChanged
        AddHandler Me.btnEsceFT.Click, AddressOf Me.Button2_Click
        AddHandler Me.btn_fuoriTolleranza.Click, AddressOf Me.btn_fuoriTolleranza_Click
        AddHandler Me.ToolStripMenuItemExpIDX.Click, AddressOf Me.ToolStripMenuItemExpIDX_Click
        AddHandler Me.EsceToolStripMenuItem.Click, AddressOf Me.btnAnnulla_Click
        CType(Me.PictureBoxUndo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridViewPunti, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridViewMisure, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelMisureFuoriTolleranza.ResumeLayout(False)
        Me.PanelMisureFuoriTolleranza.PerformLayout()
        Me.PanelStampa.ResumeLayout(False)
        Me.PanelStampa.PerformLayout()
        Me.PanelAdvanced.ResumeLayout(False)
        Me.PanelAdvanced.PerformLayout()
        Me.PanelParametri.ResumeLayout(False)
        Me.PanelParametri.PerformLayout()
        Me.PanelTesta.ResumeLayout(False)
        Me.PanelTesta.PerformLayout()
        Me.PopMenuColonneRighe.ResumeLayout(False)
        Me.PopMenuColonna.ResumeLayout(False)
        Me.MenuStrip.ResumeLayout(False)
        Me.MenuStrip.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MenuStrip As System.Windows.Forms.MenuStrip
    Friend WithEvents VisualizzaReprortToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StampaLibrettoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MemorizzaLibrettoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents InserisciLibrettoNelLavoroToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuIExpGSI As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemExpIDX As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuManuale As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EsceToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CalcoliToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PoligonaleToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DettaglioToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CalcoliVariToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CalcolaReteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CaricaaPuntiToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AnnullaPuntiNotiToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ParametriDiLavoroToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LeggeDaFileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LeggeDaLavoroPresenteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopMenuColonna As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripMenuInserireOsservazione As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuAggiungeOsservazione As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuModificaValore As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuRinominaPuntiOsservati As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuCancellaRigheSelezionate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuEasce As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopMenuColonneRighe As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripMenuItem11 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem12 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lbl_istruz As System.Windows.Forms.Label
    Friend WithEvents PanelTesta As System.Windows.Forms.Panel
    Friend WithEvents btn_NuovaStazione As System.Windows.Forms.Button
    Friend WithEvents btn_nuovaOsservazione As System.Windows.Forms.Button
    Friend WithEvents LabelImporta As System.Windows.Forms.Label
    Friend WithEvents rbt_Punti As System.Windows.Forms.RadioButton
    Friend WithEvents btnSelFile As System.Windows.Forms.Button
    Friend WithEvents btnUSB As System.Windows.Forms.Button
    Friend WithEvents ColonnaPagina As System.Windows.Forms.DataGridViewButtonColumn
    Friend WithEvents ColonnaStazione As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColonnaHstazione As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColonnaNome As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColonnaHpunto As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColonnaLetturaOrizzontale As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColonnaLetturaVerticale As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColonnaDistanza As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColonnaInformazione As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColonnaNumero As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents lblRappresentazioneAngolare As System.Windows.Forms.Label
    Friend WithEvents listRappresentazioneAngolare As System.Windows.Forms.ComboBox
    Friend WithEvents lblDecLO As System.Windows.Forms.Label
    Friend WithEvents ListDecLO As System.Windows.Forms.ComboBox
    Friend WithEvents lblDecLV As System.Windows.Forms.Label
    Friend WithEvents ListDecLV As System.Windows.Forms.ComboBox
    Friend WithEvents lblDecDT As System.Windows.Forms.Label
    Friend WithEvents ListDecDT As System.Windows.Forms.ComboBox
    Friend WithEvents lblDecHP As System.Windows.Forms.Label
    Friend WithEvents ListDecHP As System.Windows.Forms.ComboBox
    Friend WithEvents lblDecECC As System.Windows.Forms.Label
    Friend WithEvents ListDecECC As System.Windows.Forms.ComboBox
    Friend WithEvents lblDecTP As System.Windows.Forms.Label
    Friend WithEvents ListDecTP As System.Windows.Forms.ComboBox
    Friend WithEvents lblDecCoord As System.Windows.Forms.Label
    Friend WithEvents ListDecCoord As System.Windows.Forms.ComboBox
    Friend WithEvents lblDecQuota As System.Windows.Forms.Label
    Friend WithEvents ListDecQuota As System.Windows.Forms.ComboBox
    Friend WithEvents lblDecSecondi As System.Windows.Forms.Label
    Friend WithEvents ListDecSecondi As System.Windows.Forms.ComboBox
    Friend WithEvents lblTollLO As System.Windows.Forms.Label
    Friend WithEvents TextBoxTolleranzaLO As System.Windows.Forms.TextBox
    Friend WithEvents lblTollLV As System.Windows.Forms.Label
    Friend WithEvents TextBoxTolleranzaLV As System.Windows.Forms.TextBox
    Friend WithEvents lblTollDT As System.Windows.Forms.Label
    Friend WithEvents TextBoxTolleranzaDT As System.Windows.Forms.TextBox
    Friend WithEvents lblTollCoordinate As System.Windows.Forms.Label
    Friend WithEvents TextBoxTollCoordinate As System.Windows.Forms.TextBox
    Friend WithEvents lblTollQuota As System.Windows.Forms.Label
    Friend WithEvents TextBoxTollQuota As System.Windows.Forms.TextBox
    Friend WithEvents CheckBoxTemperaturaPressione As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxRifrazione As System.Windows.Forms.CheckBox
    Friend WithEvents lblCoefRifAtm As System.Windows.Forms.Label
    Friend WithEvents TextBoxRifrazione As System.Windows.Forms.TextBox
    Friend WithEvents CheckBoxSfericitàDistanze As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxSfericitàDislivelli As System.Windows.Forms.CheckBox
    Friend WithEvents RadioButtonLivelloMare As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonQuotaMedia As System.Windows.Forms.RadioButton
    Friend WithEvents lblEllissoide As System.Windows.Forms.Label
    Friend WithEvents ComboBoxEllissoidi As System.Windows.Forms.ComboBox
    Friend WithEvents lblLatitudine As System.Windows.Forms.Label
    Friend WithEvents TextBoxLatitudine As System.Windows.Forms.TextBox
    Friend WithEvents lblSferaLocale As System.Windows.Forms.Label
    Friend WithEvents TextBoxSferaLocale As System.Windows.Forms.TextBox
    Friend WithEvents btnAdvanced As System.Windows.Forms.Button
    Friend WithEvents lblSimboli As System.Windows.Forms.Label
    Friend WithEvents lblSimbNoti As System.Windows.Forms.Label
    Friend WithEvents lblStazioni As System.Windows.Forms.Label
    Friend WithEvents lblSimbPunti As System.Windows.Forms.Label
    Friend WithEvents lblColori As System.Windows.Forms.Label
    Friend WithEvents lblColoreNoti As System.Windows.Forms.Label
    Friend WithEvents btn_sel_colore_puntinoti As System.Windows.Forms.Button
    Friend WithEvents lblColoriStazioni As System.Windows.Forms.Label
    Friend WithEvents btn_sel_colore_puntistazione As System.Windows.Forms.Button
    Friend WithEvents lblColoriPunti As System.Windows.Forms.Label
    Friend WithEvents btn_sel_colore_puntidettaglio As System.Windows.Forms.Button
    Friend WithEvents lblColoreFonte As System.Windows.Forms.Label
    Friend WithEvents btn_sel_colore_txt As System.Windows.Forms.Button
    Friend WithEvents lblLayer As System.Windows.Forms.Label
    Friend WithEvents lblLayerPuntiNoti As System.Windows.Forms.Label
    Friend WithEvents lstLayerNoti As System.Windows.Forms.ComboBox
    Friend WithEvents lblLayerStazionni As System.Windows.Forms.Label
    Friend WithEvents lstLayerStaz As System.Windows.Forms.ComboBox
    Friend WithEvents lblLayerPunti As System.Windows.Forms.Label
    Friend WithEvents lstLayerDett As System.Windows.Forms.ComboBox
    Friend WithEvents lblFonteTesti As System.Windows.Forms.Label
    Friend WithEvents btn_sel_font As System.Windows.Forms.Button
    Friend WithEvents lblDimTesti As System.Windows.Forms.Label
    Friend WithEvents lblDimSimb As System.Windows.Forms.Label
    Friend WithEvents btnIndietro As System.Windows.Forms.Button
    Friend WithEvents lbl_NomeLibretto As System.Windows.Forms.Label
    Friend WithEvents lbl_dataStampa As System.Windows.Forms.Label
    Friend WithEvents lbl_Località As System.Windows.Forms.Label
    Friend WithEvents lbl_operatore As System.Windows.Forms.Label
    Friend WithEvents lbl_strumento As System.Windows.Forms.Label
    Friend WithEvents lbl_serialNumber As System.Windows.Forms.Label
    Friend WithEvents lbl_descrizione As System.Windows.Forms.Label
    Friend WithEvents lbl_nota1 As System.Windows.Forms.Label
    Friend WithEvents lbl_nota2 As System.Windows.Forms.Label
    Friend WithEvents lbl_nota3 As System.Windows.Forms.Label
    Friend WithEvents lbl_nota4 As System.Windows.Forms.Label
    Friend WithEvents lbl_nota5 As System.Windows.Forms.Label
    Friend WithEvents lbl_nota6 As System.Windows.Forms.Label
    Friend WithEvents lbl_nota7 As System.Windows.Forms.Label
    Friend WithEvents PanelMisureFuoriTolleranza As System.Windows.Forms.Panel
    Friend WithEvents lbl_FuriTolleranza As System.Windows.Forms.Label
    Friend WithEvents ListBoxElencoFuoritolleranza As System.Windows.Forms.ListBox
    Friend WithEvents btnConfermaRicerca As System.Windows.Forms.Button
    Friend WithEvents btnEsceFT As System.Windows.Forms.Button
    Public WithEvents ListBoxLayer As System.Windows.Forms.ListBox
    Friend WithEvents ListBoxRiserva As System.Windows.Forms.ListBox
    Friend WithEvents ListBoxCopia As System.Windows.Forms.ListBox
    Friend WithEvents PictureBoxUndo As System.Windows.Forms.PictureBox
    Friend WithEvents btnAnnulla As System.Windows.Forms.Button
    Friend WithEvents btnAvanti As System.Windows.Forms.Button
End Class

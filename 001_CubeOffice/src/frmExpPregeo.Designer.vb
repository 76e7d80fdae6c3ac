<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmExpPregeo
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmExpPregeo))
        Me.TabPregeo = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.CheckBox4_5 = New System.Windows.Forms.CheckBox
        Me.CheckBoxMat = New System.Windows.Forms.CheckBox
        Me.CheckBoxAntenna = New System.Windows.Forms.CheckBox
        Me.LabelFile = New System.Windows.Forms.Label
        Me.GroupBoxTipo = New System.Windows.Forms.GroupBox
        Me.TextBoxNota = New System.Windows.Forms.TextBox
        Me.ComboBoxTipo = New System.Windows.Forms.ComboBox
        Me.LabelNota = New System.Windows.Forms.Label
        Me.LabelTipo = New System.Windows.Forms.Label
        Me.btnSelFile = New System.Windows.Forms.Button
        Me.GroupBoxEst = New System.Windows.Forms.GroupBox
        Me.LabelEst = New System.Windows.Forms.Label
        Me.TextBoxEst = New System.Windows.Forms.TextBox
        Me.txt_file = New System.Windows.Forms.TextBox
        Me.GroupBoxPrecisioni = New System.Windows.Forms.GroupBox
        Me.ComboBoxAngolare = New System.Windows.Forms.ComboBox
        Me.ComboBoxLineare = New System.Windows.Forms.ComboBox
        Me.LabelPrecisioneAngolare = New System.Windows.Forms.Label
        Me.LabelPrecisioneLineare = New System.Windows.Forms.Label
        Me.GroupBoxQuota = New System.Windows.Forms.GroupBox
        Me.LabelQuota = New System.Windows.Forms.Label
        Me.TextBoxQuota = New System.Windows.Forms.TextBox
        Me.GroupBoxIdentificativo = New System.Windows.Forms.GroupBox
        Me.LabelMappali = New System.Windows.Forms.Label
        Me.TextBoxMappali = New System.Windows.Forms.TextBox
        Me.LabelFoglio = New System.Windows.Forms.Label
        Me.TextBoxFoglio = New System.Windows.Forms.TextBox
        Me.LabelComune = New System.Windows.Forms.Label
        Me.TextBoxComune = New System.Windows.Forms.TextBox
        Me.GroupBoxRedattore = New System.Windows.Forms.GroupBox
        Me.ComboBoxProvincia = New System.Windows.Forms.ComboBox
        Me.ComboBoxQualifica = New System.Windows.Forms.ComboBox
        Me.LabelProvincia = New System.Windows.Forms.Label
        Me.LabelQualifica = New System.Windows.Forms.Label
        Me.LabelNome = New System.Windows.Forms.Label
        Me.TextBoxNome = New System.Windows.Forms.TextBox
        Me.LabelCognome = New System.Windows.Forms.Label
        Me.TextBoxCognome = New System.Windows.Forms.TextBox
        Me.GroupBoxArchiviazione = New System.Windows.Forms.GroupBox
        Me.LabelProtocollo = New System.Windows.Forms.Label
        Me.TextBoxProtocollo = New System.Windows.Forms.TextBox
        Me.LabelData = New System.Windows.Forms.Label
        Me.TextBoxData = New System.Windows.Forms.TextBox
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.LabelHantenna = New System.Windows.Forms.Label
        Me.TextBoxHAntenna = New System.Windows.Forms.TextBox
        Me.ListBoxBasi = New System.Windows.Forms.ListBox
        Me.LabelBasiDisponibili = New System.Windows.Forms.Label
        Me.ListBoxPunti = New System.Windows.Forms.ListBox
        Me.LabelLista = New System.Windows.Forms.Label
        Me.TextBoxNotaR = New System.Windows.Forms.TextBox
        Me.LabelNoraR = New System.Windows.Forms.Label
        Me.GroupBoxRicevitore = New System.Windows.Forms.GroupBox
        Me.RadioButtonDoppia = New System.Windows.Forms.RadioButton
        Me.RadioButtonMono = New System.Windows.Forms.RadioButton
        Me.GroupBoxMetodo = New System.Windows.Forms.GroupBox
        Me.RadioButtonRTK = New System.Windows.Forms.RadioButton
        Me.RadioButtonBase = New System.Windows.Forms.RadioButton
        Me.GroupBoxFine = New System.Windows.Forms.GroupBox
        Me.LabelOraFine = New System.Windows.Forms.Label
        Me.TextBoxOraFine = New System.Windows.Forms.TextBox
        Me.LabelDataFine = New System.Windows.Forms.Label
        Me.TextBoxDataFine = New System.Windows.Forms.TextBox
        Me.GroupBoxInizio = New System.Windows.Forms.GroupBox
        Me.LabelOraInizio = New System.Windows.Forms.Label
        Me.TextBoxOraInizio = New System.Windows.Forms.TextBox
        Me.LabelDataInizio = New System.Windows.Forms.Label
        Me.TextBoxDataInizio = New System.Windows.Forms.TextBox
        Me.LabelGz = New System.Windows.Forms.Label
        Me.TextBoxGz = New System.Windows.Forms.TextBox
        Me.LabelGy = New System.Windows.Forms.Label
        Me.TextBoxGy = New System.Windows.Forms.TextBox
        Me.LabelGx = New System.Windows.Forms.Label
        Me.TextBoxGx = New System.Windows.Forms.TextBox
        Me.LabelBase = New System.Windows.Forms.Label
        Me.TextBoxBase = New System.Windows.Forms.TextBox
        Me.ListBoxBasiNote = New System.Windows.Forms.ListBox
        Me.LabelBasiNote = New System.Windows.Forms.Label
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me.ListBoxTesta = New System.Windows.Forms.ListBox
        Me.ListBoxLibretto = New System.Windows.Forms.ListBox
        Me.LabelLibretto = New System.Windows.Forms.Label
        Me.TextBoxLibretto = New System.Windows.Forms.TextBox
        Me.lbl_istruz = New System.Windows.Forms.Label
        Me.btnAnnulla = New System.Windows.Forms.Button
        Me.btnAvanti = New System.Windows.Forms.Button
        Me.ListBoxListaPregeo = New System.Windows.Forms.ListBox
        Me.TabPregeo.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.GroupBoxTipo.SuspendLayout()
        Me.GroupBoxEst.SuspendLayout()
        Me.GroupBoxPrecisioni.SuspendLayout()
        Me.GroupBoxQuota.SuspendLayout()
        Me.GroupBoxIdentificativo.SuspendLayout()
        Me.GroupBoxRedattore.SuspendLayout()
        Me.GroupBoxArchiviazione.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.GroupBoxRicevitore.SuspendLayout()
        Me.GroupBoxMetodo.SuspendLayout()
        Me.GroupBoxFine.SuspendLayout()
        Me.GroupBoxInizio.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabPregeo
        '
        Me.TabPregeo.Controls.Add(Me.TabPage1)
        Me.TabPregeo.Controls.Add(Me.TabPage2)
        Me.TabPregeo.Controls.Add(Me.TabPage3)
        Me.TabPregeo.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.TabPregeo.Location = New System.Drawing.Point(23, 76)
        Me.TabPregeo.Name = "TabPregeo"
        Me.TabPregeo.SelectedIndex = 0
        Me.TabPregeo.Size = New System.Drawing.Size(668, 439)
        Me.TabPregeo.TabIndex = 1
        '
        'TabPage1
        '
        Me.TabPage1.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage1.Controls.Add(Me.CheckBox4_5)
        Me.TabPage1.Controls.Add(Me.CheckBoxMat)
        Me.TabPage1.Controls.Add(Me.CheckBoxAntenna)
        Me.TabPage1.Controls.Add(Me.LabelFile)
        Me.TabPage1.Controls.Add(Me.GroupBoxTipo)
        Me.TabPage1.Controls.Add(Me.btnSelFile)
        Me.TabPage1.Controls.Add(Me.GroupBoxEst)
        Me.TabPage1.Controls.Add(Me.txt_file)
        Me.TabPage1.Controls.Add(Me.GroupBoxPrecisioni)
        Me.TabPage1.Controls.Add(Me.GroupBoxQuota)
        Me.TabPage1.Controls.Add(Me.GroupBoxIdentificativo)
        Me.TabPage1.Controls.Add(Me.GroupBoxRedattore)
        Me.TabPage1.Controls.Add(Me.GroupBoxArchiviazione)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(660, 413)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Intestazioni"
        '
        'CheckBox4_5
        '
        Me.CheckBox4_5.Location = New System.Drawing.Point(377, 312)
        Me.CheckBox4_5.Name = "CheckBox4_5"
        Me.CheckBox4_5.Size = New System.Drawing.Size(203, 17)
        Me.CheckBox4_5.TabIndex = 15
        Me.CheckBox4_5.Text = "Riporta linee 4/5"
        Me.CheckBox4_5.UseVisualStyleBackColor = True
        '
        'CheckBoxMat
        '
        Me.CheckBoxMat.Location = New System.Drawing.Point(377, 294)
        Me.CheckBoxMat.Name = "CheckBoxMat"
        Me.CheckBoxMat.Size = New System.Drawing.Size(203, 17)
        Me.CheckBoxMat.TabIndex = 13
        Me.CheckBoxMat.Text = "Matrice varianza/coovarianza"
        Me.CheckBoxMat.UseVisualStyleBackColor = True
        '
        'CheckBoxAntenna
        '
        Me.CheckBoxAntenna.AutoSize = True
        Me.CheckBoxAntenna.Location = New System.Drawing.Point(197, 293)
        Me.CheckBoxAntenna.Name = "CheckBoxAntenna"
        Me.CheckBoxAntenna.Size = New System.Drawing.Size(157, 17)
        Me.CheckBoxAntenna.TabIndex = 11
        Me.CheckBoxAntenna.Text = "Altezza antenna sempre = 0"
        Me.CheckBoxAntenna.UseVisualStyleBackColor = True
        '
        'LabelFile
        '
        Me.LabelFile.AutoSize = True
        Me.LabelFile.Location = New System.Drawing.Point(9, 13)
        Me.LabelFile.Name = "LabelFile"
        Me.LabelFile.Size = New System.Drawing.Size(169, 13)
        Me.LabelFile.TabIndex = 52
        Me.LabelFile.Text = "Nome e percorso del file da creare"
        '
        'GroupBoxTipo
        '
        Me.GroupBoxTipo.Controls.Add(Me.TextBoxNota)
        Me.GroupBoxTipo.Controls.Add(Me.ComboBoxTipo)
        Me.GroupBoxTipo.Controls.Add(Me.LabelNota)
        Me.GroupBoxTipo.Controls.Add(Me.LabelTipo)
        Me.GroupBoxTipo.Location = New System.Drawing.Point(3, 329)
        Me.GroupBoxTipo.Name = "GroupBoxTipo"
        Me.GroupBoxTipo.Size = New System.Drawing.Size(651, 72)
        Me.GroupBoxTipo.TabIndex = 8
        Me.GroupBoxTipo.TabStop = False
        Me.GroupBoxTipo.Text = "Tipo/Nota"
        '
        'TextBoxNota
        '
        Me.TextBoxNota.Location = New System.Drawing.Point(62, 43)
        Me.TextBoxNota.Name = "TextBoxNota"
        Me.TextBoxNota.Size = New System.Drawing.Size(583, 20)
        Me.TextBoxNota.TabIndex = 9
        '
        'ComboBoxTipo
        '
        Me.ComboBoxTipo.FormattingEnabled = True
        Me.ComboBoxTipo.Items.AddRange(New Object() {"FR=Frazionamento", "MC=Mappale per nuova costruzione", "MA=Mappale per ampliamento", "26=Modello 26 per fabbricato rurale", "PA=Particella"})
        Me.ComboBoxTipo.Location = New System.Drawing.Point(165, 18)
        Me.ComboBoxTipo.Name = "ComboBoxTipo"
        Me.ComboBoxTipo.Size = New System.Drawing.Size(480, 21)
        Me.ComboBoxTipo.TabIndex = 8
        '
        'LabelNota
        '
        Me.LabelNota.Location = New System.Drawing.Point(3, 43)
        Me.LabelNota.Name = "LabelNota"
        Me.LabelNota.Size = New System.Drawing.Size(53, 16)
        Me.LabelNota.TabIndex = 2
        Me.LabelNota.Text = "Nota"
        Me.LabelNota.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'LabelTipo
        '
        Me.LabelTipo.Location = New System.Drawing.Point(6, 21)
        Me.LabelTipo.Name = "LabelTipo"
        Me.LabelTipo.Size = New System.Drawing.Size(151, 16)
        Me.LabelTipo.TabIndex = 0
        Me.LabelTipo.Text = "Tipo di aggiornamento"
        Me.LabelTipo.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'btnSelFile
        '
        Me.btnSelFile.Location = New System.Drawing.Point(603, 24)
        Me.btnSelFile.Name = "btnSelFile"
        Me.btnSelFile.Size = New System.Drawing.Size(45, 25)
        Me.btnSelFile.TabIndex = 51
        Me.btnSelFile.Text = ". . ."
        Me.btnSelFile.UseVisualStyleBackColor = True
        '
        'GroupBoxEst
        '
        Me.GroupBoxEst.Controls.Add(Me.LabelEst)
        Me.GroupBoxEst.Controls.Add(Me.TextBoxEst)
        Me.GroupBoxEst.Location = New System.Drawing.Point(3, 272)
        Me.GroupBoxEst.Name = "GroupBoxEst"
        Me.GroupBoxEst.Size = New System.Drawing.Size(176, 50)
        Me.GroupBoxEst.TabIndex = 7
        Me.GroupBoxEst.TabStop = False
        '
        'LabelEst
        '
        Me.LabelEst.Location = New System.Drawing.Point(6, 21)
        Me.LabelEst.Name = "LabelEst"
        Me.LabelEst.Size = New System.Drawing.Size(78, 16)
        Me.LabelEst.TabIndex = 0
        Me.LabelEst.Text = "Est media (m)"
        Me.LabelEst.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'TextBoxEst
        '
        Me.TextBoxEst.Location = New System.Drawing.Point(89, 19)
        Me.TextBoxEst.Name = "TextBoxEst"
        Me.TextBoxEst.Size = New System.Drawing.Size(83, 20)
        Me.TextBoxEst.TabIndex = 1
        '
        'txt_file
        '
        Me.txt_file.Location = New System.Drawing.Point(12, 29)
        Me.txt_file.Name = "txt_file"
        Me.txt_file.ReadOnly = True
        Me.txt_file.Size = New System.Drawing.Size(585, 20)
        Me.txt_file.TabIndex = 50
        '
        'GroupBoxPrecisioni
        '
        Me.GroupBoxPrecisioni.Controls.Add(Me.ComboBoxAngolare)
        Me.GroupBoxPrecisioni.Controls.Add(Me.ComboBoxLineare)
        Me.GroupBoxPrecisioni.Controls.Add(Me.LabelPrecisioneAngolare)
        Me.GroupBoxPrecisioni.Controls.Add(Me.LabelPrecisioneLineare)
        Me.GroupBoxPrecisioni.Location = New System.Drawing.Point(197, 216)
        Me.GroupBoxPrecisioni.Name = "GroupBoxPrecisioni"
        Me.GroupBoxPrecisioni.Size = New System.Drawing.Size(254, 72)
        Me.GroupBoxPrecisioni.TabIndex = 6
        Me.GroupBoxPrecisioni.TabStop = False
        Me.GroupBoxPrecisioni.Text = "Precisioni"
        '
        'ComboBoxAngolare
        '
        Me.ComboBoxAngolare.FormattingEnabled = True
        Me.ComboBoxAngolare.Items.AddRange(New Object() {"100", "20"})
        Me.ComboBoxAngolare.Location = New System.Drawing.Point(165, 40)
        Me.ComboBoxAngolare.Name = "ComboBoxAngolare"
        Me.ComboBoxAngolare.Size = New System.Drawing.Size(75, 21)
        Me.ComboBoxAngolare.TabIndex = 9
        '
        'ComboBoxLineare
        '
        Me.ComboBoxLineare.FormattingEnabled = True
        Me.ComboBoxLineare.Items.AddRange(New Object() {"10", "100"})
        Me.ComboBoxLineare.Location = New System.Drawing.Point(165, 18)
        Me.ComboBoxLineare.Name = "ComboBoxLineare"
        Me.ComboBoxLineare.Size = New System.Drawing.Size(75, 21)
        Me.ComboBoxLineare.TabIndex = 8
        '
        'LabelPrecisioneAngolare
        '
        Me.LabelPrecisioneAngolare.Location = New System.Drawing.Point(6, 43)
        Me.LabelPrecisioneAngolare.Name = "LabelPrecisioneAngolare"
        Me.LabelPrecisioneAngolare.Size = New System.Drawing.Size(151, 16)
        Me.LabelPrecisioneAngolare.TabIndex = 2
        Me.LabelPrecisioneAngolare.Text = "Precisione angolare (cc)"
        Me.LabelPrecisioneAngolare.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'LabelPrecisioneLineare
        '
        Me.LabelPrecisioneLineare.Location = New System.Drawing.Point(6, 21)
        Me.LabelPrecisioneLineare.Name = "LabelPrecisioneLineare"
        Me.LabelPrecisioneLineare.Size = New System.Drawing.Size(151, 16)
        Me.LabelPrecisioneLineare.TabIndex = 0
        Me.LabelPrecisioneLineare.Text = "Precisione lineare (m)"
        Me.LabelPrecisioneLineare.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'GroupBoxQuota
        '
        Me.GroupBoxQuota.Controls.Add(Me.LabelQuota)
        Me.GroupBoxQuota.Controls.Add(Me.TextBoxQuota)
        Me.GroupBoxQuota.Location = New System.Drawing.Point(3, 216)
        Me.GroupBoxQuota.Name = "GroupBoxQuota"
        Me.GroupBoxQuota.Size = New System.Drawing.Size(176, 50)
        Me.GroupBoxQuota.TabIndex = 5
        Me.GroupBoxQuota.TabStop = False
        Me.GroupBoxQuota.Text = "Quota sul livello del mare"
        '
        'LabelQuota
        '
        Me.LabelQuota.Location = New System.Drawing.Point(6, 21)
        Me.LabelQuota.Name = "LabelQuota"
        Me.LabelQuota.Size = New System.Drawing.Size(78, 16)
        Me.LabelQuota.TabIndex = 0
        Me.LabelQuota.Text = "Quota (m)"
        Me.LabelQuota.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'TextBoxQuota
        '
        Me.TextBoxQuota.Location = New System.Drawing.Point(90, 19)
        Me.TextBoxQuota.Name = "TextBoxQuota"
        Me.TextBoxQuota.Size = New System.Drawing.Size(83, 20)
        Me.TextBoxQuota.TabIndex = 1
        '
        'GroupBoxIdentificativo
        '
        Me.GroupBoxIdentificativo.Controls.Add(Me.LabelMappali)
        Me.GroupBoxIdentificativo.Controls.Add(Me.TextBoxMappali)
        Me.GroupBoxIdentificativo.Controls.Add(Me.LabelFoglio)
        Me.GroupBoxIdentificativo.Controls.Add(Me.TextBoxFoglio)
        Me.GroupBoxIdentificativo.Controls.Add(Me.LabelComune)
        Me.GroupBoxIdentificativo.Controls.Add(Me.TextBoxComune)
        Me.GroupBoxIdentificativo.Location = New System.Drawing.Point(3, 138)
        Me.GroupBoxIdentificativo.Name = "GroupBoxIdentificativo"
        Me.GroupBoxIdentificativo.Size = New System.Drawing.Size(651, 72)
        Me.GroupBoxIdentificativo.TabIndex = 4
        Me.GroupBoxIdentificativo.TabStop = False
        Me.GroupBoxIdentificativo.Text = "Identificativo catastale"
        '
        'LabelMappali
        '
        Me.LabelMappali.Location = New System.Drawing.Point(4, 46)
        Me.LabelMappali.Name = "LabelMappali"
        Me.LabelMappali.Size = New System.Drawing.Size(76, 16)
        Me.LabelMappali.TabIndex = 4
        Me.LabelMappali.Text = "Mappali"
        Me.LabelMappali.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'TextBoxMappali
        '
        Me.TextBoxMappali.Location = New System.Drawing.Point(83, 43)
        Me.TextBoxMappali.Name = "TextBoxMappali"
        Me.TextBoxMappali.Size = New System.Drawing.Size(562, 20)
        Me.TextBoxMappali.TabIndex = 5
        '
        'LabelFoglio
        '
        Me.LabelFoglio.Location = New System.Drawing.Point(362, 20)
        Me.LabelFoglio.Name = "LabelFoglio"
        Me.LabelFoglio.Size = New System.Drawing.Size(71, 16)
        Me.LabelFoglio.TabIndex = 2
        Me.LabelFoglio.Text = "Foglio"
        Me.LabelFoglio.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'TextBoxFoglio
        '
        Me.TextBoxFoglio.Location = New System.Drawing.Point(441, 17)
        Me.TextBoxFoglio.Name = "TextBoxFoglio"
        Me.TextBoxFoglio.Size = New System.Drawing.Size(204, 20)
        Me.TextBoxFoglio.TabIndex = 3
        '
        'LabelComune
        '
        Me.LabelComune.Location = New System.Drawing.Point(6, 21)
        Me.LabelComune.Name = "LabelComune"
        Me.LabelComune.Size = New System.Drawing.Size(73, 16)
        Me.LabelComune.TabIndex = 0
        Me.LabelComune.Text = "Comune"
        Me.LabelComune.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'TextBoxComune
        '
        Me.TextBoxComune.Location = New System.Drawing.Point(83, 19)
        Me.TextBoxComune.Name = "TextBoxComune"
        Me.TextBoxComune.Size = New System.Drawing.Size(273, 20)
        Me.TextBoxComune.TabIndex = 1
        '
        'GroupBoxRedattore
        '
        Me.GroupBoxRedattore.Controls.Add(Me.ComboBoxProvincia)
        Me.GroupBoxRedattore.Controls.Add(Me.ComboBoxQualifica)
        Me.GroupBoxRedattore.Controls.Add(Me.LabelProvincia)
        Me.GroupBoxRedattore.Controls.Add(Me.LabelQualifica)
        Me.GroupBoxRedattore.Controls.Add(Me.LabelNome)
        Me.GroupBoxRedattore.Controls.Add(Me.TextBoxNome)
        Me.GroupBoxRedattore.Controls.Add(Me.LabelCognome)
        Me.GroupBoxRedattore.Controls.Add(Me.TextBoxCognome)
        Me.GroupBoxRedattore.Location = New System.Drawing.Point(188, 60)
        Me.GroupBoxRedattore.Name = "GroupBoxRedattore"
        Me.GroupBoxRedattore.Size = New System.Drawing.Size(466, 72)
        Me.GroupBoxRedattore.TabIndex = 3
        Me.GroupBoxRedattore.TabStop = False
        Me.GroupBoxRedattore.Text = "Tecnico redattore"
        '
        'ComboBoxProvincia
        '
        Me.ComboBoxProvincia.FormattingEnabled = True
        Me.ComboBoxProvincia.Items.AddRange(New Object() {"Agrigento", "Alessandria", "Ancona", "Aosta", "Ascoli Piceno", "Aquila", "Arezzo", "Asti", "Avellino", "Bari", "Bergamo", "Biella", "Belluno", "Benevento", "Bologna", "Brindisi", "Brescia", "Bolzano", "Cagliari", "Campobasso", "Caserta", "Chieti", "Caltanissetta", "Cuneo", "Como", "Cremona", "Cosenza", "Catania", "Catanzaro", "Enna", "Forlì Cesena", "Ferrara", "Foggia", "Firenze", "Frosinone", "Genova", "Gorizia", "Grosseto", "Imperia", "Isernia", "Crotone", "Lecco", "Lecce", "Lodi", "Latina", "Lucca", "Macerata", "Messina", "Milano", "Mantova", "Modena", "Massa Carrara", "Matera", "Napoli", "Novara", "Nuoro", "Oristano", "Palermo", "Piacenza", "Perugia", "Pisa", "Pordenone", "Prato", "Parma", "Pesaro Urbini", "Pavia", "Potenza", "RAvenna", "Reggio Calabria", "Reggio Emilia", "Ragusa", "Rieti", "Rimini", "Rovigo", "Roma", "Salerno", "Siena", "Sondrio", "La Spezia", "Siracusa", "SAssari", "Savona", "Taranto", "Teramo", "Trento", "Torino", "Trapani", "Terni", "Trieste", "Treviso", "Udine", "Varese", "Verbania", "Vercelli", "Venezia", "Verona", "Vicenza", "Viterbo", "Vibo Valenzia"})
        Me.ComboBoxProvincia.Location = New System.Drawing.Point(301, 41)
        Me.ComboBoxProvincia.Name = "ComboBoxProvincia"
        Me.ComboBoxProvincia.Size = New System.Drawing.Size(159, 21)
        Me.ComboBoxProvincia.TabIndex = 7
        '
        'ComboBoxQualifica
        '
        Me.ComboBoxQualifica.FormattingEnabled = True
        Me.ComboBoxQualifica.Items.AddRange(New Object() {"AGROTECNICO", "ARCHITETTO", "DOTTORE IN AGRARIA", "GEOMETRA", "INGEGNERE", "PERITO AGRARIO", "PERITO EDILE"})
        Me.ComboBoxQualifica.Location = New System.Drawing.Point(301, 19)
        Me.ComboBoxQualifica.Name = "ComboBoxQualifica"
        Me.ComboBoxQualifica.Size = New System.Drawing.Size(159, 21)
        Me.ComboBoxQualifica.TabIndex = 6
        '
        'LabelProvincia
        '
        Me.LabelProvincia.Location = New System.Drawing.Point(239, 44)
        Me.LabelProvincia.Name = "LabelProvincia"
        Me.LabelProvincia.Size = New System.Drawing.Size(57, 16)
        Me.LabelProvincia.TabIndex = 5
        Me.LabelProvincia.Text = "Provincia"
        Me.LabelProvincia.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'LabelQualifica
        '
        Me.LabelQualifica.Location = New System.Drawing.Point(239, 21)
        Me.LabelQualifica.Name = "LabelQualifica"
        Me.LabelQualifica.Size = New System.Drawing.Size(57, 16)
        Me.LabelQualifica.TabIndex = 4
        Me.LabelQualifica.Text = "Qualifica"
        Me.LabelQualifica.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'LabelNome
        '
        Me.LabelNome.Location = New System.Drawing.Point(6, 43)
        Me.LabelNome.Name = "LabelNome"
        Me.LabelNome.Size = New System.Drawing.Size(73, 16)
        Me.LabelNome.TabIndex = 2
        Me.LabelNome.Text = "Nome"
        Me.LabelNome.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'TextBoxNome
        '
        Me.TextBoxNome.Location = New System.Drawing.Point(83, 40)
        Me.TextBoxNome.Name = "TextBoxNome"
        Me.TextBoxNome.Size = New System.Drawing.Size(140, 20)
        Me.TextBoxNome.TabIndex = 3
        '
        'LabelCognome
        '
        Me.LabelCognome.Location = New System.Drawing.Point(6, 21)
        Me.LabelCognome.Name = "LabelCognome"
        Me.LabelCognome.Size = New System.Drawing.Size(73, 16)
        Me.LabelCognome.TabIndex = 0
        Me.LabelCognome.Text = "Cognome"
        Me.LabelCognome.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'TextBoxCognome
        '
        Me.TextBoxCognome.Location = New System.Drawing.Point(83, 19)
        Me.TextBoxCognome.Name = "TextBoxCognome"
        Me.TextBoxCognome.Size = New System.Drawing.Size(140, 20)
        Me.TextBoxCognome.TabIndex = 1
        '
        'GroupBoxArchiviazione
        '
        Me.GroupBoxArchiviazione.Controls.Add(Me.LabelProtocollo)
        Me.GroupBoxArchiviazione.Controls.Add(Me.TextBoxProtocollo)
        Me.GroupBoxArchiviazione.Controls.Add(Me.LabelData)
        Me.GroupBoxArchiviazione.Controls.Add(Me.TextBoxData)
        Me.GroupBoxArchiviazione.Location = New System.Drawing.Point(6, 60)
        Me.GroupBoxArchiviazione.Name = "GroupBoxArchiviazione"
        Me.GroupBoxArchiviazione.Size = New System.Drawing.Size(176, 72)
        Me.GroupBoxArchiviazione.TabIndex = 2
        Me.GroupBoxArchiviazione.TabStop = False
        Me.GroupBoxArchiviazione.Text = "Archiviazione"
        '
        'LabelProtocollo
        '
        Me.LabelProtocollo.Location = New System.Drawing.Point(6, 43)
        Me.LabelProtocollo.Name = "LabelProtocollo"
        Me.LabelProtocollo.Size = New System.Drawing.Size(73, 16)
        Me.LabelProtocollo.TabIndex = 2
        Me.LabelProtocollo.Text = "Protocollo"
        Me.LabelProtocollo.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'TextBoxProtocollo
        '
        Me.TextBoxProtocollo.Location = New System.Drawing.Point(83, 40)
        Me.TextBoxProtocollo.Name = "TextBoxProtocollo"
        Me.TextBoxProtocollo.Size = New System.Drawing.Size(83, 20)
        Me.TextBoxProtocollo.TabIndex = 3
        '
        'LabelData
        '
        Me.LabelData.Location = New System.Drawing.Point(6, 21)
        Me.LabelData.Name = "LabelData"
        Me.LabelData.Size = New System.Drawing.Size(73, 16)
        Me.LabelData.TabIndex = 0
        Me.LabelData.Text = "Data"
        Me.LabelData.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'TextBoxData
        '
        Me.TextBoxData.Location = New System.Drawing.Point(83, 19)
        Me.TextBoxData.Name = "TextBoxData"
        Me.TextBoxData.Size = New System.Drawing.Size(83, 20)
        Me.TextBoxData.TabIndex = 1
        '
        'TabPage2
        '
        Me.TabPage2.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage2.Controls.Add(Me.LabelHantenna)
        Me.TabPage2.Controls.Add(Me.TextBoxHAntenna)
        Me.TabPage2.Controls.Add(Me.ListBoxBasi)
        Me.TabPage2.Controls.Add(Me.LabelBasiDisponibili)
        Me.TabPage2.Controls.Add(Me.ListBoxPunti)
        Me.TabPage2.Controls.Add(Me.LabelLista)
        Me.TabPage2.Controls.Add(Me.TextBoxNotaR)
        Me.TabPage2.Controls.Add(Me.LabelNoraR)
        Me.TabPage2.Controls.Add(Me.GroupBoxRicevitore)
        Me.TabPage2.Controls.Add(Me.GroupBoxMetodo)
        Me.TabPage2.Controls.Add(Me.GroupBoxFine)
        Me.TabPage2.Controls.Add(Me.GroupBoxInizio)
        Me.TabPage2.Controls.Add(Me.LabelGz)
        Me.TabPage2.Controls.Add(Me.TextBoxGz)
        Me.TabPage2.Controls.Add(Me.LabelGy)
        Me.TabPage2.Controls.Add(Me.TextBoxGy)
        Me.TabPage2.Controls.Add(Me.LabelGx)
        Me.TabPage2.Controls.Add(Me.TextBoxGx)
        Me.TabPage2.Controls.Add(Me.LabelBase)
        Me.TabPage2.Controls.Add(Me.TextBoxBase)
        Me.TabPage2.Controls.Add(Me.ListBoxBasiNote)
        Me.TabPage2.Controls.Add(Me.LabelBasiNote)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(660, 413)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Base GPS"
        '
        'LabelHantenna
        '
        Me.LabelHantenna.Location = New System.Drawing.Point(8, 101)
        Me.LabelHantenna.Name = "LabelHantenna"
        Me.LabelHantenna.Size = New System.Drawing.Size(129, 16)
        Me.LabelHantenna.TabIndex = 26
        Me.LabelHantenna.Text = "Altezza centro antenna"
        Me.LabelHantenna.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'TextBoxHAntenna
        '
        Me.TextBoxHAntenna.Location = New System.Drawing.Point(143, 101)
        Me.TextBoxHAntenna.Name = "TextBoxHAntenna"
        Me.TextBoxHAntenna.Size = New System.Drawing.Size(172, 20)
        Me.TextBoxHAntenna.TabIndex = 27
        '
        'ListBoxBasi
        '
        Me.ListBoxBasi.FormattingEnabled = True
        Me.ListBoxBasi.Location = New System.Drawing.Point(493, 33)
        Me.ListBoxBasi.Name = "ListBoxBasi"
        Me.ListBoxBasi.Size = New System.Drawing.Size(150, 316)
        Me.ListBoxBasi.TabIndex = 21
        '
        'LabelBasiDisponibili
        '
        Me.LabelBasiDisponibili.Location = New System.Drawing.Point(495, 14)
        Me.LabelBasiDisponibili.Name = "LabelBasiDisponibili"
        Me.LabelBasiDisponibili.Size = New System.Drawing.Size(148, 16)
        Me.LabelBasiDisponibili.TabIndex = 20
        Me.LabelBasiDisponibili.Text = "Basi presenti nel lavoro"
        '
        'ListBoxPunti
        '
        Me.ListBoxPunti.FormattingEnabled = True
        Me.ListBoxPunti.Location = New System.Drawing.Point(332, 33)
        Me.ListBoxPunti.Name = "ListBoxPunti"
        Me.ListBoxPunti.Size = New System.Drawing.Size(150, 316)
        Me.ListBoxPunti.TabIndex = 24
        '
        'LabelLista
        '
        Me.LabelLista.Location = New System.Drawing.Point(333, 12)
        Me.LabelLista.Name = "LabelLista"
        Me.LabelLista.Size = New System.Drawing.Size(149, 16)
        Me.LabelLista.TabIndex = 18
        Me.LabelLista.Text = "Punti rilevati"
        '
        'TextBoxNotaR
        '
        Me.TextBoxNotaR.Location = New System.Drawing.Point(47, 332)
        Me.TextBoxNotaR.Name = "TextBoxNotaR"
        Me.TextBoxNotaR.Size = New System.Drawing.Size(279, 20)
        Me.TextBoxNotaR.TabIndex = 17
        '
        'LabelNoraR
        '
        Me.LabelNoraR.Location = New System.Drawing.Point(3, 333)
        Me.LabelNoraR.Name = "LabelNoraR"
        Me.LabelNoraR.Size = New System.Drawing.Size(38, 16)
        Me.LabelNoraR.TabIndex = 16
        Me.LabelNoraR.Text = "Nota"
        Me.LabelNoraR.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'GroupBoxRicevitore
        '
        Me.GroupBoxRicevitore.Controls.Add(Me.RadioButtonDoppia)
        Me.GroupBoxRicevitore.Controls.Add(Me.RadioButtonMono)
        Me.GroupBoxRicevitore.Location = New System.Drawing.Point(11, 276)
        Me.GroupBoxRicevitore.Name = "GroupBoxRicevitore"
        Me.GroupBoxRicevitore.Size = New System.Drawing.Size(315, 48)
        Me.GroupBoxRicevitore.TabIndex = 15
        Me.GroupBoxRicevitore.TabStop = False
        Me.GroupBoxRicevitore.Text = "Tipo ricevitore"
        '
        'RadioButtonDoppia
        '
        Me.RadioButtonDoppia.AutoSize = True
        Me.RadioButtonDoppia.Location = New System.Drawing.Point(181, 19)
        Me.RadioButtonDoppia.Name = "RadioButtonDoppia"
        Me.RadioButtonDoppia.Size = New System.Drawing.Size(109, 17)
        Me.RadioButtonDoppia.TabIndex = 1
        Me.RadioButtonDoppia.TabStop = True
        Me.RadioButtonDoppia.Text = "Doppia frequenza"
        Me.RadioButtonDoppia.UseVisualStyleBackColor = True
        '
        'RadioButtonMono
        '
        Me.RadioButtonMono.AutoSize = True
        Me.RadioButtonMono.Location = New System.Drawing.Point(6, 19)
        Me.RadioButtonMono.Name = "RadioButtonMono"
        Me.RadioButtonMono.Size = New System.Drawing.Size(99, 17)
        Me.RadioButtonMono.TabIndex = 0
        Me.RadioButtonMono.TabStop = True
        Me.RadioButtonMono.Text = "Monofrequenza"
        Me.RadioButtonMono.UseVisualStyleBackColor = True
        '
        'GroupBoxMetodo
        '
        Me.GroupBoxMetodo.Controls.Add(Me.RadioButtonRTK)
        Me.GroupBoxMetodo.Controls.Add(Me.RadioButtonBase)
        Me.GroupBoxMetodo.Location = New System.Drawing.Point(11, 225)
        Me.GroupBoxMetodo.Name = "GroupBoxMetodo"
        Me.GroupBoxMetodo.Size = New System.Drawing.Size(315, 48)
        Me.GroupBoxMetodo.TabIndex = 14
        Me.GroupBoxMetodo.TabStop = False
        Me.GroupBoxMetodo.Text = "Metodologia di rilievo"
        '
        'RadioButtonRTK
        '
        Me.RadioButtonRTK.AutoSize = True
        Me.RadioButtonRTK.Location = New System.Drawing.Point(181, 19)
        Me.RadioButtonRTK.Name = "RadioButtonRTK"
        Me.RadioButtonRTK.Size = New System.Drawing.Size(47, 17)
        Me.RadioButtonRTK.TabIndex = 1
        Me.RadioButtonRTK.TabStop = True
        Me.RadioButtonRTK.Text = "RTK"
        Me.RadioButtonRTK.UseVisualStyleBackColor = True
        '
        'RadioButtonBase
        '
        Me.RadioButtonBase.AutoSize = True
        Me.RadioButtonBase.Location = New System.Drawing.Point(6, 19)
        Me.RadioButtonBase.Name = "RadioButtonBase"
        Me.RadioButtonBase.Size = New System.Drawing.Size(69, 17)
        Me.RadioButtonBase.TabIndex = 0
        Me.RadioButtonBase.TabStop = True
        Me.RadioButtonBase.Text = "BaseLine"
        Me.RadioButtonBase.UseVisualStyleBackColor = True
        '
        'GroupBoxFine
        '
        Me.GroupBoxFine.Controls.Add(Me.LabelOraFine)
        Me.GroupBoxFine.Controls.Add(Me.TextBoxOraFine)
        Me.GroupBoxFine.Controls.Add(Me.LabelDataFine)
        Me.GroupBoxFine.Controls.Add(Me.TextBoxDataFine)
        Me.GroupBoxFine.Location = New System.Drawing.Point(11, 174)
        Me.GroupBoxFine.Name = "GroupBoxFine"
        Me.GroupBoxFine.Size = New System.Drawing.Size(315, 48)
        Me.GroupBoxFine.TabIndex = 13
        Me.GroupBoxFine.TabStop = False
        Me.GroupBoxFine.Text = "Fine osservazioni"
        '
        'LabelOraFine
        '
        Me.LabelOraFine.Location = New System.Drawing.Point(178, 21)
        Me.LabelOraFine.Name = "LabelOraFine"
        Me.LabelOraFine.Size = New System.Drawing.Size(26, 16)
        Me.LabelOraFine.TabIndex = 2
        Me.LabelOraFine.Text = "Ora"
        Me.LabelOraFine.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'TextBoxOraFine
        '
        Me.TextBoxOraFine.Location = New System.Drawing.Point(210, 17)
        Me.TextBoxOraFine.Name = "TextBoxOraFine"
        Me.TextBoxOraFine.Size = New System.Drawing.Size(94, 20)
        Me.TextBoxOraFine.TabIndex = 3
        '
        'LabelDataFine
        '
        Me.LabelDataFine.Location = New System.Drawing.Point(6, 21)
        Me.LabelDataFine.Name = "LabelDataFine"
        Me.LabelDataFine.Size = New System.Drawing.Size(51, 16)
        Me.LabelDataFine.TabIndex = 0
        Me.LabelDataFine.Text = "Data"
        Me.LabelDataFine.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'TextBoxDataFine
        '
        Me.TextBoxDataFine.Location = New System.Drawing.Point(63, 19)
        Me.TextBoxDataFine.Name = "TextBoxDataFine"
        Me.TextBoxDataFine.Size = New System.Drawing.Size(109, 20)
        Me.TextBoxDataFine.TabIndex = 1
        '
        'GroupBoxInizio
        '
        Me.GroupBoxInizio.Controls.Add(Me.LabelOraInizio)
        Me.GroupBoxInizio.Controls.Add(Me.TextBoxOraInizio)
        Me.GroupBoxInizio.Controls.Add(Me.LabelDataInizio)
        Me.GroupBoxInizio.Controls.Add(Me.TextBoxDataInizio)
        Me.GroupBoxInizio.Location = New System.Drawing.Point(11, 124)
        Me.GroupBoxInizio.Name = "GroupBoxInizio"
        Me.GroupBoxInizio.Size = New System.Drawing.Size(315, 48)
        Me.GroupBoxInizio.TabIndex = 12
        Me.GroupBoxInizio.TabStop = False
        Me.GroupBoxInizio.Text = "Inizio osservazioni"
        '
        'LabelOraInizio
        '
        Me.LabelOraInizio.Location = New System.Drawing.Point(178, 21)
        Me.LabelOraInizio.Name = "LabelOraInizio"
        Me.LabelOraInizio.Size = New System.Drawing.Size(26, 16)
        Me.LabelOraInizio.TabIndex = 2
        Me.LabelOraInizio.Text = "Ora"
        Me.LabelOraInizio.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'TextBoxOraInizio
        '
        Me.TextBoxOraInizio.Location = New System.Drawing.Point(210, 17)
        Me.TextBoxOraInizio.Name = "TextBoxOraInizio"
        Me.TextBoxOraInizio.Size = New System.Drawing.Size(94, 20)
        Me.TextBoxOraInizio.TabIndex = 3
        '
        'LabelDataInizio
        '
        Me.LabelDataInizio.Location = New System.Drawing.Point(6, 21)
        Me.LabelDataInizio.Name = "LabelDataInizio"
        Me.LabelDataInizio.Size = New System.Drawing.Size(51, 16)
        Me.LabelDataInizio.TabIndex = 0
        Me.LabelDataInizio.Text = "Data"
        Me.LabelDataInizio.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'TextBoxDataInizio
        '
        Me.TextBoxDataInizio.Location = New System.Drawing.Point(63, 19)
        Me.TextBoxDataInizio.Name = "TextBoxDataInizio"
        Me.TextBoxDataInizio.Size = New System.Drawing.Size(109, 20)
        Me.TextBoxDataInizio.TabIndex = 1
        '
        'LabelGz
        '
        Me.LabelGz.Location = New System.Drawing.Point(8, 75)
        Me.LabelGz.Name = "LabelGz"
        Me.LabelGz.Size = New System.Drawing.Size(129, 16)
        Me.LabelGz.TabIndex = 10
        Me.LabelGz.Text = "Coord. Z Geocentrica"
        Me.LabelGz.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'TextBoxGz
        '
        Me.TextBoxGz.Location = New System.Drawing.Point(143, 75)
        Me.TextBoxGz.Name = "TextBoxGz"
        Me.TextBoxGz.Size = New System.Drawing.Size(172, 20)
        Me.TextBoxGz.TabIndex = 11
        '
        'LabelGy
        '
        Me.LabelGy.Location = New System.Drawing.Point(8, 52)
        Me.LabelGy.Name = "LabelGy"
        Me.LabelGy.Size = New System.Drawing.Size(129, 16)
        Me.LabelGy.TabIndex = 8
        Me.LabelGy.Text = "Coord. Y Geocentrica"
        Me.LabelGy.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'TextBoxGy
        '
        Me.TextBoxGy.Location = New System.Drawing.Point(143, 52)
        Me.TextBoxGy.Name = "TextBoxGy"
        Me.TextBoxGy.Size = New System.Drawing.Size(172, 20)
        Me.TextBoxGy.TabIndex = 9
        '
        'LabelGx
        '
        Me.LabelGx.Location = New System.Drawing.Point(8, 30)
        Me.LabelGx.Name = "LabelGx"
        Me.LabelGx.Size = New System.Drawing.Size(129, 16)
        Me.LabelGx.TabIndex = 6
        Me.LabelGx.Text = "Coord. X Geocentrica"
        Me.LabelGx.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'TextBoxGx
        '
        Me.TextBoxGx.Location = New System.Drawing.Point(143, 30)
        Me.TextBoxGx.Name = "TextBoxGx"
        Me.TextBoxGx.Size = New System.Drawing.Size(172, 20)
        Me.TextBoxGx.TabIndex = 7
        '
        'LabelBase
        '
        Me.LabelBase.Location = New System.Drawing.Point(8, 8)
        Me.LabelBase.Name = "LabelBase"
        Me.LabelBase.Size = New System.Drawing.Size(129, 16)
        Me.LabelBase.TabIndex = 4
        Me.LabelBase.Text = "Identificativo stazione"
        Me.LabelBase.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'TextBoxBase
        '
        Me.TextBoxBase.Location = New System.Drawing.Point(143, 8)
        Me.TextBoxBase.Name = "TextBoxBase"
        Me.TextBoxBase.Size = New System.Drawing.Size(172, 20)
        Me.TextBoxBase.TabIndex = 5
        '
        'ListBoxBasiNote
        '
        Me.ListBoxBasiNote.FormattingEnabled = True
        Me.ListBoxBasiNote.Location = New System.Drawing.Point(493, 203)
        Me.ListBoxBasiNote.Name = "ListBoxBasiNote"
        Me.ListBoxBasiNote.Size = New System.Drawing.Size(150, 147)
        Me.ListBoxBasiNote.TabIndex = 25
        '
        'LabelBasiNote
        '
        Me.LabelBasiNote.Location = New System.Drawing.Point(490, 183)
        Me.LabelBasiNote.Name = "LabelBasiNote"
        Me.LabelBasiNote.Size = New System.Drawing.Size(148, 16)
        Me.LabelBasiNote.TabIndex = 24
        Me.LabelBasiNote.Text = "Basi note"
        '
        'TabPage3
        '
        Me.TabPage3.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage3.Controls.Add(Me.ListBoxTesta)
        Me.TabPage3.Controls.Add(Me.ListBoxLibretto)
        Me.TabPage3.Controls.Add(Me.LabelLibretto)
        Me.TabPage3.Controls.Add(Me.TextBoxLibretto)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(660, 413)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Libretto"
        '
        'ListBoxTesta
        '
        Me.ListBoxTesta.FormattingEnabled = True
        Me.ListBoxTesta.Location = New System.Drawing.Point(365, 70)
        Me.ListBoxTesta.Name = "ListBoxTesta"
        Me.ListBoxTesta.Size = New System.Drawing.Size(140, 17)
        Me.ListBoxTesta.TabIndex = 9
        '
        'ListBoxLibretto
        '
        Me.ListBoxLibretto.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListBoxLibretto.FormattingEnabled = True
        Me.ListBoxLibretto.ItemHeight = 14
        Me.ListBoxLibretto.Location = New System.Drawing.Point(20, 39)
        Me.ListBoxLibretto.Name = "ListBoxLibretto"
        Me.ListBoxLibretto.Size = New System.Drawing.Size(617, 298)
        Me.ListBoxLibretto.TabIndex = 8
        '
        'LabelLibretto
        '
        Me.LabelLibretto.Location = New System.Drawing.Point(11, 10)
        Me.LabelLibretto.Name = "LabelLibretto"
        Me.LabelLibretto.Size = New System.Drawing.Size(115, 16)
        Me.LabelLibretto.TabIndex = 6
        Me.LabelLibretto.Text = "Libretto di campagna"
        Me.LabelLibretto.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'TextBoxLibretto
        '
        Me.TextBoxLibretto.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.TextBoxLibretto.Location = New System.Drawing.Point(131, 8)
        Me.TextBoxLibretto.Name = "TextBoxLibretto"
        Me.TextBoxLibretto.ReadOnly = True
        Me.TextBoxLibretto.Size = New System.Drawing.Size(506, 20)
        Me.TextBoxLibretto.TabIndex = 7
        '
        'lbl_istruz
        '
        Me.lbl_istruz.AutoSize = True
        Me.lbl_istruz.BackColor = System.Drawing.Color.Transparent
        Me.lbl_istruz.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_istruz.ForeColor = System.Drawing.SystemColors.GrayText
        Me.lbl_istruz.Location = New System.Drawing.Point(65, 17)
        Me.lbl_istruz.Name = "lbl_istruz"
        Me.lbl_istruz.Size = New System.Drawing.Size(181, 15)
        Me.lbl_istruz.TabIndex = 49
        Me.lbl_istruz.Text = "Esportazione in file Pregeo"
        '
        'btnAnnulla
        '
        Me.btnAnnulla.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnAnnulla.Image = CType(resources.GetObject("btnAnnulla.Image"), System.Drawing.Image)
        Me.btnAnnulla.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnAnnulla.Location = New System.Drawing.Point(541, 527)
        Me.btnAnnulla.Name = "btnAnnulla"
        Me.btnAnnulla.Size = New System.Drawing.Size(150, 40)
        Me.btnAnnulla.TabIndex = 54
        Me.btnAnnulla.Text = "A&nnulla"
        Me.btnAnnulla.UseVisualStyleBackColor = True
        '
        'btnAvanti
        '
        Me.btnAvanti.Image = CType(resources.GetObject("btnAvanti.Image"), System.Drawing.Image)
        Me.btnAvanti.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnAvanti.Location = New System.Drawing.Point(385, 527)
        Me.btnAvanti.Name = "btnAvanti"
        Me.btnAvanti.Size = New System.Drawing.Size(150, 40)
        Me.btnAvanti.TabIndex = 53
        Me.btnAvanti.Text = "&Procede"
        Me.btnAvanti.UseVisualStyleBackColor = True
        '
        'ListBoxListaPregeo
        '
        Me.ListBoxListaPregeo.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListBoxListaPregeo.FormattingEnabled = True
        Me.ListBoxListaPregeo.HorizontalScrollbar = True
        Me.ListBoxListaPregeo.ItemHeight = 14
        Me.ListBoxListaPregeo.Location = New System.Drawing.Point(47, 530)
        Me.ListBoxListaPregeo.Name = "ListBoxListaPregeo"
        Me.ListBoxListaPregeo.Size = New System.Drawing.Size(73, 32)
        Me.ListBoxListaPregeo.TabIndex = 55
        '
        'frmExpPregeo
        '
        Me.AcceptButton = Me.btnAvanti
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnAnnulla
        Me.ClientSize = New System.Drawing.Size(708, 581)
        Me.ControlBox = False
        Me.Controls.Add(Me.ListBoxListaPregeo)
        Me.Controls.Add(Me.btnAnnulla)
        Me.Controls.Add(Me.btnAvanti)
        Me.Controls.Add(Me.lbl_istruz)
        Me.Controls.Add(Me.TabPregeo)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmExpPregeo"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Esporta Pregeo"
        Me.TabPregeo.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.GroupBoxTipo.ResumeLayout(False)
        Me.GroupBoxTipo.PerformLayout()
        Me.GroupBoxEst.ResumeLayout(False)
        Me.GroupBoxEst.PerformLayout()
        Me.GroupBoxPrecisioni.ResumeLayout(False)
        Me.GroupBoxQuota.ResumeLayout(False)
        Me.GroupBoxQuota.PerformLayout()
        Me.GroupBoxIdentificativo.ResumeLayout(False)
        Me.GroupBoxIdentificativo.PerformLayout()
        Me.GroupBoxRedattore.ResumeLayout(False)
        Me.GroupBoxRedattore.PerformLayout()
        Me.GroupBoxArchiviazione.ResumeLayout(False)
        Me.GroupBoxArchiviazione.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.GroupBoxRicevitore.ResumeLayout(False)
        Me.GroupBoxRicevitore.PerformLayout()
        Me.GroupBoxMetodo.ResumeLayout(False)
        Me.GroupBoxMetodo.PerformLayout()
        Me.GroupBoxFine.ResumeLayout(False)
        Me.GroupBoxFine.PerformLayout()
        Me.GroupBoxInizio.ResumeLayout(False)
        Me.GroupBoxInizio.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TabPregeo As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents CheckBox4_5 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxMat As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxAntenna As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBoxTipo As System.Windows.Forms.GroupBox
    Friend WithEvents TextBoxNota As System.Windows.Forms.TextBox
    Friend WithEvents ComboBoxTipo As System.Windows.Forms.ComboBox
    Friend WithEvents LabelNota As System.Windows.Forms.Label
    Friend WithEvents LabelTipo As System.Windows.Forms.Label
    Friend WithEvents GroupBoxEst As System.Windows.Forms.GroupBox
    Friend WithEvents LabelEst As System.Windows.Forms.Label
    Friend WithEvents TextBoxEst As System.Windows.Forms.TextBox
    Friend WithEvents GroupBoxPrecisioni As System.Windows.Forms.GroupBox
    Friend WithEvents ComboBoxAngolare As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBoxLineare As System.Windows.Forms.ComboBox
    Friend WithEvents LabelPrecisioneAngolare As System.Windows.Forms.Label
    Friend WithEvents LabelPrecisioneLineare As System.Windows.Forms.Label
    Friend WithEvents GroupBoxQuota As System.Windows.Forms.GroupBox
    Friend WithEvents LabelQuota As System.Windows.Forms.Label
    Friend WithEvents TextBoxQuota As System.Windows.Forms.TextBox
    Friend WithEvents GroupBoxIdentificativo As System.Windows.Forms.GroupBox
    Friend WithEvents LabelMappali As System.Windows.Forms.Label
    Friend WithEvents TextBoxMappali As System.Windows.Forms.TextBox
    Friend WithEvents LabelFoglio As System.Windows.Forms.Label
    Friend WithEvents TextBoxFoglio As System.Windows.Forms.TextBox
    Friend WithEvents LabelComune As System.Windows.Forms.Label
    Friend WithEvents TextBoxComune As System.Windows.Forms.TextBox
    Friend WithEvents GroupBoxRedattore As System.Windows.Forms.GroupBox
    Friend WithEvents ComboBoxProvincia As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBoxQualifica As System.Windows.Forms.ComboBox
    Friend WithEvents LabelProvincia As System.Windows.Forms.Label
    Friend WithEvents LabelQualifica As System.Windows.Forms.Label
    Friend WithEvents LabelNome As System.Windows.Forms.Label
    Friend WithEvents TextBoxNome As System.Windows.Forms.TextBox
    Friend WithEvents LabelCognome As System.Windows.Forms.Label
    Friend WithEvents TextBoxCognome As System.Windows.Forms.TextBox
    Friend WithEvents GroupBoxArchiviazione As System.Windows.Forms.GroupBox
    Friend WithEvents LabelProtocollo As System.Windows.Forms.Label
    Friend WithEvents TextBoxProtocollo As System.Windows.Forms.TextBox
    Friend WithEvents LabelData As System.Windows.Forms.Label
    Friend WithEvents TextBoxData As System.Windows.Forms.TextBox
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents ListBoxBasi As System.Windows.Forms.ListBox
    Friend WithEvents LabelBasiDisponibili As System.Windows.Forms.Label
    Friend WithEvents LabelLista As System.Windows.Forms.Label
    Friend WithEvents TextBoxNotaR As System.Windows.Forms.TextBox
    Friend WithEvents LabelNoraR As System.Windows.Forms.Label
    Friend WithEvents GroupBoxRicevitore As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButtonDoppia As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonMono As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBoxMetodo As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButtonRTK As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonBase As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBoxFine As System.Windows.Forms.GroupBox
    Friend WithEvents LabelOraFine As System.Windows.Forms.Label
    Friend WithEvents TextBoxOraFine As System.Windows.Forms.TextBox
    Friend WithEvents LabelDataFine As System.Windows.Forms.Label
    Friend WithEvents TextBoxDataFine As System.Windows.Forms.TextBox
    Friend WithEvents GroupBoxInizio As System.Windows.Forms.GroupBox
    Friend WithEvents LabelOraInizio As System.Windows.Forms.Label
    Friend WithEvents TextBoxOraInizio As System.Windows.Forms.TextBox
    Friend WithEvents LabelDataInizio As System.Windows.Forms.Label
    Friend WithEvents TextBoxDataInizio As System.Windows.Forms.TextBox
    Friend WithEvents LabelGz As System.Windows.Forms.Label
    Friend WithEvents TextBoxGz As System.Windows.Forms.TextBox
    Friend WithEvents LabelGy As System.Windows.Forms.Label
    Friend WithEvents TextBoxGy As System.Windows.Forms.TextBox
    Friend WithEvents LabelGx As System.Windows.Forms.Label
    Friend WithEvents TextBoxGx As System.Windows.Forms.TextBox
    Friend WithEvents LabelBase As System.Windows.Forms.Label
    Friend WithEvents TextBoxBase As System.Windows.Forms.TextBox
    Friend WithEvents ListBoxBasiNote As System.Windows.Forms.ListBox
    Friend WithEvents LabelBasiNote As System.Windows.Forms.Label
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents ListBoxTesta As System.Windows.Forms.ListBox
    Friend WithEvents ListBoxLibretto As System.Windows.Forms.ListBox
    Friend WithEvents LabelLibretto As System.Windows.Forms.Label
    Friend WithEvents TextBoxLibretto As System.Windows.Forms.TextBox
    Friend WithEvents LabelFile As System.Windows.Forms.Label
    Friend WithEvents btnSelFile As System.Windows.Forms.Button
    Friend WithEvents txt_file As System.Windows.Forms.TextBox
    Friend WithEvents lbl_istruz As System.Windows.Forms.Label
    Friend WithEvents btnAnnulla As System.Windows.Forms.Button
    Friend WithEvents btnAvanti As System.Windows.Forms.Button
    Friend WithEvents ListBoxPunti As System.Windows.Forms.ListBox
    Friend WithEvents ListBoxListaPregeo As System.Windows.Forms.ListBox
    Friend WithEvents LabelHantenna As System.Windows.Forms.Label
    Friend WithEvents TextBoxHAntenna As System.Windows.Forms.TextBox
End Class

Partial Class rito
    Inherits System.Windows.Forms.RibbonForm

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

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(rito))
        Me.ToolStripContainer1 = New System.Windows.Forms.ToolStripContainer()
        Me.TbBarraComando = New System.Windows.Forms.ToolStrip()
        Me.ToolStripButton1 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator17 = New System.Windows.Forms.ToolStripSeparator()
        Me.LblIstruz = New System.Windows.Forms.ToolStripLabel()
        Me.RigaComando = New System.Windows.Forms.ToolStripTextBox()
        Me.btnCalcolatrice = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator24 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnLogComandi = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnOpCAD1 = New System.Windows.Forms.ToolStripButton()
        Me.btnOpCAD2 = New System.Windows.Forms.ToolStripButton()
        Me.btnOpCAD3 = New System.Windows.Forms.ToolStripButton()
        Me.btnOpCAD4 = New System.Windows.Forms.ToolStripButton()
        Me.btnOpCAD5 = New System.Windows.Forms.ToolStripButton()
        Me.LblListDescr = New System.Windows.Forms.ToolStripLabel()
        Me.ListDescrizioni = New System.Windows.Forms.ToolStripComboBox()
        Me.LblListCode = New System.Windows.Forms.ToolStripLabel()
        Me.ListCodici = New System.Windows.Forms.ToolStripComboBox()
        Me.BtnAnnulla = New System.Windows.Forms.ToolStripButton()
        Me.PicCAD3DCont = New System.Windows.Forms.Panel()
        Me.btnFullScreen3D = New System.Windows.Forms.Button()
        Me.tb_vista3d = New System.Windows.Forms.ToolStrip()
        Me.btnOrbita3D = New System.Windows.Forms.ToolStripButton()
        Me.btnPanDinamico3D = New System.Windows.Forms.ToolStripButton()
        Me.btnSelezione3D = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnGrid3D = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnBordo3D = New System.Windows.Forms.ToolStripButton()
        Me.btnOmbreBordo3D = New System.Windows.Forms.ToolStripButton()
        Me.btnOmbre3D = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator()
        Me.BtnViste3D = New System.Windows.Forms.ToolStripDropDownButton()
        Me.AltoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BassoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DestraToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SinistraToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FronteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RetroToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SOAssonometricoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SEAssonometricoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NEAssonometricoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NOAssonometricoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PicCAD3D = New System.Windows.Forms.PictureBox()
        Me.BarraProsp = New System.Windows.Forms.TrackBar()
        Me.tbLayout = New System.Windows.Forms.ToolStrip()
        Me.lbl_scala_tit = New System.Windows.Forms.ToolStripLabel()
        Me.ListScale = New System.Windows.Forms.ToolStripComboBox()
        Me.btnPianta = New System.Windows.Forms.ToolStripButton()
        Me.btnV3D = New System.Windows.Forms.ToolStripButton()
        Me.btnFinVert = New System.Windows.Forms.ToolStripButton()
        Me.btnFinOriz = New System.Windows.Forms.ToolStripButton()
        Me.TbPuntiTopo = New System.Windows.Forms.ToolStrip()
        Me.BtnNuovoPtoTopo = New System.Windows.Forms.ToolStripButton()
        Me.BtnPropPtoTopo = New System.Windows.Forms.ToolStripButton()
        Me.BtnTabellaPuntiTopo = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator14 = New System.Windows.Forms.ToolStripSeparator()
        Me.BtnArchPunti = New System.Windows.Forms.ToolStripButton()
        Me.TabTree = New System.Windows.Forms.TabControl()
        Me.TabProgetto = New System.Windows.Forms.TabPage()
        Me.TreeProject = New System.Windows.Forms.TreeView()
        Me.tbTree = New System.Windows.Forms.ToolStrip()
        Me.tbSelGestProgetto = New System.Windows.Forms.ToolStripButton()
        Me.tbZoomGestProgetto = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton3 = New System.Windows.Forms.ToolStripSeparator()
        Me.tbRegenAutoProject = New System.Windows.Forms.ToolStripButton()
        Me.tbRegenTreeProject = New System.Windows.Forms.ToolStripButton()
        Me.TabStrumenti = New System.Windows.Forms.TabPage()
        Me.BtnStrumAnnulla = New System.Windows.Forms.Button()
        Me.BtnStrumReset = New System.Windows.Forms.Button()
        Me.LblStrumPrinc = New System.Windows.Forms.Label()
        Me.LblStrumSnap = New System.Windows.Forms.Label()
        Me.LblStrumZoom = New System.Windows.Forms.Label()
        Me.OpOsnap8 = New System.Windows.Forms.CheckBox()
        Me.OpOsnap7 = New System.Windows.Forms.CheckBox()
        Me.OpOsnap6 = New System.Windows.Forms.CheckBox()
        Me.OpOsnap5 = New System.Windows.Forms.CheckBox()
        Me.OpOsnap4 = New System.Windows.Forms.CheckBox()
        Me.OpOsnap3 = New System.Windows.Forms.CheckBox()
        Me.OpOsnap2 = New System.Windows.Forms.CheckBox()
        Me.OpOsnap1 = New System.Windows.Forms.CheckBox()
        Me.BtnStrumPanDin = New System.Windows.Forms.Button()
        Me.BtnStrumZoomFin = New System.Windows.Forms.Button()
        Me.BtnStrumZoomLim = New System.Windows.Forms.Button()
        Me.PicCADPiantaCont = New System.Windows.Forms.Panel()
        Me.btnFullScreenPianta = New System.Windows.Forms.Button()
        Me.PicCADPianta = New System.Windows.Forms.PictureBox()
        Me.tbOsnap = New System.Windows.Forms.ToolStrip()
        Me.btnOsnap1 = New System.Windows.Forms.ToolStripButton()
        Me.BtnOsnap2 = New System.Windows.Forms.ToolStripButton()
        Me.BtnOsnap3 = New System.Windows.Forms.ToolStripButton()
        Me.BtnOsnap4 = New System.Windows.Forms.ToolStripButton()
        Me.BtnOsnap5 = New System.Windows.Forms.ToolStripButton()
        Me.BtnOsnap6 = New System.Windows.Forms.ToolStripButton()
        Me.BtnOsnap7 = New System.Windows.Forms.ToolStripButton()
        Me.BtnOsnap8 = New System.Windows.Forms.ToolStripButton()
        Me.BtnOsnap9 = New System.Windows.Forms.ToolStripButton()
        Me.BtnOsnap10 = New System.Windows.Forms.ToolStripButton()
        Me.BtnOsnap11 = New System.Windows.Forms.ToolStripButton()
        Me.BtnOsnap12 = New System.Windows.Forms.ToolStripButton()
        Me.BtnOsnap13 = New System.Windows.Forms.ToolStripButton()
        Me.BtnOsnap14 = New System.Windows.Forms.ToolStripButton()
        Me.tbZoom = New System.Windows.Forms.ToolStrip()
        Me.ToolStripButtonZoomLim = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonZoomFin = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonZoomPto = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonFinZoom = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonZoomPi = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonZoomMe = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton8 = New System.Windows.Forms.ToolStripButton()
        Me.tbDisegno = New System.Windows.Forms.ToolStrip()
        Me.BtnDisLine = New System.Windows.Forms.ToolStripButton()
        Me.BtnDisPoli = New System.Windows.Forms.ToolStripButton()
        Me.btnPoligono = New System.Windows.Forms.ToolStripButton()
        Me.btnRettangolo = New System.Windows.Forms.ToolStripButton()
        Me.btnArco3P = New System.Windows.Forms.ToolStripButton()
        Me.BtnDisCerchCR = New System.Windows.Forms.ToolStripButton()
        Me.btnEllisse = New System.Windows.Forms.ToolStripButton()
        Me.btnPunto = New System.Windows.Forms.ToolStripButton()
        Me.btnCampitura = New System.Windows.Forms.ToolStripButton()
        Me.btnTesto = New System.Windows.Forms.ToolStripButton()
        Me.BtnTestoDin = New System.Windows.Forms.ToolStripButton()
        Me.btnFaccia3D = New System.Windows.Forms.ToolStripButton()
        Me.btnBarbetta = New System.Windows.Forms.ToolStripButton()
        Me.tbMisure = New System.Windows.Forms.ToolStrip()
        Me.ToolStripButtonMisCoord = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonMisDist = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonMisAngle = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonMisArea = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonMisVol = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton6 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButtonListEnt = New System.Windows.Forms.ToolStripButton()
        Me.TbPrinc = New System.Windows.Forms.ToolStrip()
        Me.BtnCopiaClip = New System.Windows.Forms.ToolStripButton()
        Me.BtnIncollaClip = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.BtnPropCAD = New System.Windows.Forms.ToolStripButton()
        Me.BtnCopiaProp = New System.Windows.Forms.ToolStripButton()
        Me.tbLayer = New System.Windows.Forms.ToolStrip()
        Me.btnLayer = New System.Windows.Forms.ToolStripButton()
        Me.btn_cmd_layer = New System.Windows.Forms.ToolStripDropDownButton()
        Me.LayerDaEntToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SpostaSuLayerCorrenteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.IsolaILayerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SpegniILayerSelezionatiToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BloccaILayerSelezionatiToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AttivaTuttiILayerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SbloccaTuttiILayerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnOnOff = New System.Windows.Forms.ToolStripButton()
        Me.tbModifCAD = New System.Windows.Forms.ToolStrip()
        Me.btnCancella = New System.Windows.Forms.ToolStripButton()
        Me.btnSposta = New System.Windows.Forms.ToolStripButton()
        Me.btnCopia = New System.Windows.Forms.ToolStripButton()
        Me.btnRuota = New System.Windows.Forms.ToolStripButton()
        Me.btnSpecchio = New System.Windows.Forms.ToolStripButton()
        Me.btnScala = New System.Windows.Forms.ToolStripButton()
        Me.btnAllinea = New System.Windows.Forms.ToolStripButton()
        Me.btnCima = New System.Windows.Forms.ToolStripButton()
        Me.btnRaccorda = New System.Windows.Forms.ToolStripButton()
        Me.btnOffset = New System.Windows.Forms.ToolStripButton()
        Me.btnTaglia = New System.Windows.Forms.ToolStripButton()
        Me.btnEstendi = New System.Windows.Forms.ToolStripButton()
        Me.btnSpezza = New System.Windows.Forms.ToolStripButton()
        Me.btnEsplodi = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator23 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnPrimoPiano = New System.Windows.Forms.ToolStripButton()
        Me.btnSecondoPiano = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator34 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnRaggruppa = New System.Windows.Forms.ToolStripButton()
        Me.btnSepara = New System.Windows.Forms.ToolStripButton()
        Me.tbProject = New System.Windows.Forms.ToolStrip()
        Me.PopMenuSelez = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ConfermaSelezioneToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator()
        Me.AnnullaSelezioneToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripSeparator()
        Me.InvertiSelezioneToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SelezionaTuttoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator11 = New System.Windows.Forms.ToolStripSeparator()
        Me.SelezioneRapidaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem7 = New System.Windows.Forms.ToolStripSeparator()
        Me.ProprietaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PopMenuContorni = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.LineaNeraContinuaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LineaRossaContinuaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LineaVerdeContinuaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LineaNeraTratteggiataToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LineaRossaTratteggiataToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LineaVerdeTratteggiataToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LineaNeraPunteggiataToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LineaRossaPunteggiataToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LineaVerdePunteggiataToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator12 = New System.Windows.Forms.ToolStripSeparator()
        Me.AnnullaUltimoPuntoSelezionatoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator13 = New System.Windows.Forms.ToolStripSeparator()
        Me.SequenzaPuntiToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator16 = New System.Windows.Forms.ToolStripSeparator()
        Me.FineTracciamentoContornoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TimerIntelliList = New System.Windows.Forms.Timer(Me.components)
        Me.BarraStato = New System.Windows.Forms.StatusStrip()
        Me.LblUniMis = New System.Windows.Forms.ToolStripStatusLabel()
        Me.LblCoord = New System.Windows.Forms.ToolStripStatusLabel()
        Me.LblElev = New System.Windows.Forms.ToolStripStatusLabel()
        Me.LblOrto = New System.Windows.Forms.ToolStripStatusLabel()
        Me.LblPolar = New System.Windows.Forms.ToolStripStatusLabel()
        Me.LblOsnap = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lblSpessVideo = New System.Windows.Forms.ToolStripStatusLabel()
        Me.lblOpParam = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripDropDownButtonBarre = New System.Windows.Forms.ToolStripDropDownButton()
        Me.OsnapToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CadDisToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CadModifToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TbMisToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.VisteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LayerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ZoomToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PrincToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GestioneProgettoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PuntiTopograficiToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ProgBar = New System.Windows.Forms.ToolStripProgressBar()
        Me.Avviso = New System.Windows.Forms.ToolTip(Me.components)
        Me.TimerAutosave = New System.Windows.Forms.Timer(Me.components)
        Me.Ribbon1 = New System.Windows.Forms.Ribbon()
        Me.RibbonOrbMenuItemNuovo = New System.Windows.Forms.RibbonOrbMenuItem()
        Me.RibbonOrbMenuItemApri = New System.Windows.Forms.RibbonOrbMenuItem()
        Me.RibbonOrbMenuItemSalva = New System.Windows.Forms.RibbonOrbMenuItem()
        Me.RibbonOrbMenuItemSalvaNome = New System.Windows.Forms.RibbonOrbMenuItem()
        Me.RibbonOrbMenuItemSalvaCopia = New System.Windows.Forms.RibbonOrbMenuItem()
        Me.RibbonOrbMenuItemRecenti = New System.Windows.Forms.RibbonOrbMenuItem()
        Me.RibbonOrbMenuItemImporta = New System.Windows.Forms.RibbonOrbMenuItem()
        Me.RibbonSeparator2 = New System.Windows.Forms.RibbonSeparator()
        Me.RibbonButtonImportaCubeA = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonImportaRW5 = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonImportaGeoGis = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonImpTHP = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonImpDXF = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonImpEMP = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonImpASCII = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonMappaWWW = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonImpGIS = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonImpShape = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonImpCXF = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonImpPregeo = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonLibrettoElaborato = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonFileDat_1 = New System.Windows.Forms.RibbonButton()
        Me.RibbonOrbMenuItemEsporta = New System.Windows.Forms.RibbonOrbMenuItem()
        Me.RibbonSeparator3 = New System.Windows.Forms.RibbonSeparator()
        Me.RibbonButtonExpCube = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonExpRW5 = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonExpGeoGis = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonExpDXF = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonExpASCII = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonExpBMP = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonExpGoogle = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonExpShape = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonExpPregeo = New System.Windows.Forms.RibbonButton()
        Me.RibbonOrbMenuItemImpostazioni = New System.Windows.Forms.RibbonOrbMenuItem()
        Me.RibbonOrbMenuItemImpostaStili = New System.Windows.Forms.RibbonOrbMenuItem()
        Me.RibbonSeparator4 = New System.Windows.Forms.RibbonSeparator()
        Me.RibbonButtonEditTipoLinea = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonEditCampit = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonEditSimbPto = New System.Windows.Forms.RibbonButton()
        Me.RibbonSeparator6 = New System.Windows.Forms.RibbonSeparator()
        Me.RibbonButtonStileStampa = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonStileQuote = New System.Windows.Forms.RibbonButton()
        Me.RibbonOrbCopiaUtilità = New System.Windows.Forms.RibbonOrbMenuItem()
        Me.RibbonSeparator1 = New System.Windows.Forms.RibbonSeparator()
        Me.RibbonButtonCopiaImmagine = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonCopiaDB = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonCopiaGrigliatiIGM = New System.Windows.Forms.RibbonButton()
        Me.RibbonOrbGestioneLavoro = New System.Windows.Forms.RibbonOrbMenuItem()
        Me.RibbonOrbMenuCheckUpdates = New System.Windows.Forms.RibbonOrbMenuItem()
        Me.RibbonOrbMenuAttivazione = New System.Windows.Forms.RibbonOrbMenuItem()
        Me.RibbonOrbOptionButtonChiudi = New System.Windows.Forms.RibbonOrbOptionButton()
        Me.RibbonOrbOptionButtonConfig = New System.Windows.Forms.RibbonOrbOptionButton()
        Me.RibbonOrbOptionButtonGuida = New System.Windows.Forms.RibbonOrbOptionButton()
        Me.RibbonButtonNuovo = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonApri = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonSalva = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonUndo = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonStampa = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonHelp = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonVideo = New System.Windows.Forms.RibbonButton()
        Me.RibbonTabInizio = New System.Windows.Forms.RibbonTab()
        Me.RibbonPanelInOut = New System.Windows.Forms.RibbonPanel()
        Me.RibbonButtonCubeA = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonRW5 = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonGeoGis = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonNewLib = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonInsMappaWWW = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonToAutoCAD = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonStampa1 = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonDXFIn = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonDxfOut = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonImpPregeo1 = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonPregeoElaborato = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonFileDat = New System.Windows.Forms.RibbonButton()
        Me.RibbonPanelVista = New System.Windows.Forms.RibbonPanel()
        Me.RibbonButtonZoomLim = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonZoomFin = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonZoomPto = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonVistaFinZoom = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonVistaAltro = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonZoomPiu = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonZoomMeno = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonZoomPan = New System.Windows.Forms.RibbonButton()
        Me.RibbonPanelClip = New System.Windows.Forms.RibbonPanel()
        Me.RibbonButtonCopia = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonIncolla = New System.Windows.Forms.RibbonButton()
        Me.RibbonPanelLayer = New System.Windows.Forms.RibbonPanel()
        Me.RibbonButtonGestLayer = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonLayerDaEnt = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonLayerSpostaSu = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonMenuLayer = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonLayerIsola = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonLayerSpegni = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonLayerBlocca = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonLayerOnTutti = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonLayerSblTutti = New System.Windows.Forms.RibbonButton()
        Me.RibbonPanelDB = New System.Windows.Forms.RibbonPanel()
        Me.RibbonButtonDataBase = New System.Windows.Forms.RibbonButton()
        Me.RibbonPostprocessing = New System.Windows.Forms.RibbonPanel()
        Me.RibbonButtonPostprocessing = New System.Windows.Forms.RibbonButton()
        Me.RibbonPanelLingua = New System.Windows.Forms.RibbonPanel()
        Me.RibbonButtonLingua = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonInglese = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonItaliano = New System.Windows.Forms.RibbonButton()
        Me.RibbonTabCAD = New System.Windows.Forms.RibbonTab()
        Me.RibbonPanelCADDisegno = New System.Windows.Forms.RibbonPanel()
        Me.RibbonButtonDisLinea = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonDisPoli = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonDisCerch = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonCerch3P = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonCerch2P = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonCerchTTR = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonDisArco = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonArcoCeRa = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonArcoInFi = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonDisRett = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonDisEllisse = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonDisFaccia = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonDisCampit = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonDisPto = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonDisPoligono = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonDisBarb = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonDisTXTmulti = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonDisTXTdin = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonCreaSerie = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonImpBlocco = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonCreaBlocco = New System.Windows.Forms.RibbonButton()
        Me.RibbonPanelModifCAD = New System.Windows.Forms.RibbonPanel()
        Me.RibbonButtonCanc = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonCADSposta = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonCADCopia = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonCADRuota = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonCADspecchio = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonCADscala = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonCADallinea = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonCADRacc = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonCADCima = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonCADOffset = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonCADTaglia = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonCADEstendi = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonCADSpezza = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonCADEsplodi = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonCADRaggrupa = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonCADSepara = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonCADProp = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonCopiaProp = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonOrdineDis = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonPrimoPiano = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonSecondoPiano = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonEditPoli = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonInsVertPoli = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonRimVertPoli = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonRaccVPoli = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonUniLinee = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonUnisciPoli = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonPerimetra = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonPoliVinc = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonOrtoPoli = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonPoliInQuota = New System.Windows.Forms.RibbonButton()
        Me.RibbonTabMisure = New System.Windows.Forms.RibbonTab()
        Me.RibbonPanelMisura = New System.Windows.Forms.RibbonPanel()
        Me.RibbonButtonMisCoord = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonMisDist = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonMisAng = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonMisArea = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonMisVol = New System.Windows.Forms.RibbonButton()
        Me.RibbonPanelCalcoli = New System.Windows.Forms.RibbonPanel()
        Me.RibbonButtonListEnt = New System.Windows.Forms.RibbonButton()
        Me.RibbonPanelQuotature = New System.Windows.Forms.RibbonPanel()
        Me.RibbonButtonPropQuotatura = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonQTOrizz = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonQTVert = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonQtSelvabex = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonQtCurve = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonQtAltimetrie = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonQtPianoCAD = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonQtAgg = New System.Windows.Forms.RibbonButton()
        Me.RibbonTabTopografia = New System.Windows.Forms.RibbonTab()
        Me.RibbonPanelPuntiTopo = New System.Windows.Forms.RibbonPanel()
        Me.RibbonButtonNewPtoTopo = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonCogoPti = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonCOGO_Medio = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonCOGO_Inter = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonCOGO_Proiez = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonCOGO_4rett = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonCOGO_prolung = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonCOGO_Squadro = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonCOGO_Irraggiam = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonCOGO_SvilArc = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonCOGO_PicchCurva = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonCOGO_IntPend = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonPtiCaratt = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonPropPtiTopo = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonTabPtiTopo = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonEditSimb = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonRinPti = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonPropByTxt = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonOffSetTxtTopo = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonAssocia = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonAssBlocco = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonAssImg = New System.Windows.Forms.RibbonButton()
        Me.RibbonPanelTrasformazioni = New System.Windows.Forms.RibbonPanel()
        Me.RibbonButtonSistemaRiferimento = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonPredefinito = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonSistemaLocale = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonRoto = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtontaslapuntitopo = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonrototrasla2d3d = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonConversione = New System.Windows.Forms.RibbonButton()
        Me.RibbonPanelLibrettoCampagna = New System.Windows.Forms.RibbonPanel()
        Me.RibbonButtonEditaLibretto = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonNuovoLibretto = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonChiamaLibretto = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonCaricaLibretto = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonVedilibretto = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonPregeo = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonAccorpaLibretti = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonImportaFile = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonR1Plus = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonR2Plus = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonR2L = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonR2W = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonFieldGenius = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonSurvCE = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonAntasMobile = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonEsportaFile = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonER1plus = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonER2Plus = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonER2LPlus = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonER2W = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonE_RAW = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonE_RW5 = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonEAntas = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonEGSI = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonEGSI16 = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonEGSI8 = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonCompensazioneAltimetrica = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonLivellazioneTrigonometrica = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonLivellazioneGeometrica = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonSchemaLibretto = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonON = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonOFF = New System.Windows.Forms.RibbonButton()
        Me.RibbonOpzioni = New System.Windows.Forms.RibbonButton()
        Me.RibbonTabContorni = New System.Windows.Forms.RibbonTab()
        Me.RibbonPanelContPregeo = New System.Windows.Forms.RibbonPanel()
        Me.RibbonButtonContNC = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonContRC = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonContVC = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonContNT = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonContRT = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonContVT = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonContNP = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonContRP = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonContVP = New System.Windows.Forms.RibbonButton()
        Me.RibbonPanelContEDM = New System.Windows.Forms.RibbonPanel()
        Me.RibbonButtonContPart = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonContFabb = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonContAI = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonContH2O = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonContStrad = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonContAutomatico = New System.Windows.Forms.RibbonButton()
        Me.RibbonPanelContDTM = New System.Windows.Forms.RibbonPanel()
        Me.RibbonButtonDTMVinc = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonDTMEscl = New System.Windows.Forms.RibbonButton()
        Me.RibbonPanelModifCont = New System.Windows.Forms.RibbonPanel()
        Me.RibbonButtonPropCont = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonCancCont = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonInserPtoCont = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonElimPtoCont = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonAggSeriePtiCont = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonDividiCont = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonModTrattoCont = New System.Windows.Forms.RibbonButton()
        Me.RibbonTabModelli3D = New System.Windows.Forms.RibbonTab()
        Me.RibbonPanelDTMElab = New System.Windows.Forms.RibbonPanel()
        Me.RibbonButtonElabDTM = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonDTMVinc1 = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonDTMEscl1 = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonDTMInvert = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonDTMGoogle = New System.Windows.Forms.RibbonButton()
        Me.RibbonPanelCurveLiv = New System.Windows.Forms.RibbonPanel()
        Me.RibbonButtonPoliCurve = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonCurvePoli = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonCurveSpline = New System.Windows.Forms.RibbonButton()
        Me.RibbonTabRaster = New System.Windows.Forms.RibbonTab()
        Me.RibbonPanelRasterInOut = New System.Windows.Forms.RibbonPanel()
        Me.RibbonButtonRasOpen = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonRasScan = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonRasExport = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonRasterCut = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonRasterPaste = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonRasterCanc = New System.Windows.Forms.RibbonButton()
        Me.RibbonPanelModifRaster = New System.Windows.Forms.RibbonPanel()
        Me.RibbonButtonPropRaster = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonRasMove = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonRasRotate = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonRasSelvabex = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonRasCrop = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonRasRidim = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonUnisci = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonFactScale = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonOrdine = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonRasterPP = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonRasterSP = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonRasCapovolgi = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonRasCapVert = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonRasVapOriz = New System.Windows.Forms.RibbonButton()
        Me.RibbonTabPregeo = New System.Windows.Forms.RibbonTab()
        Me.RibbonPanelPregeoProg = New System.Windows.Forms.RibbonPanel()
        Me.RibbonButtonPregeoStart = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonNormativa = New System.Windows.Forms.RibbonButton()
        Me.RibbonPanelPregeoLib = New System.Windows.Forms.RibbonPanel()
        Me.RibbonButtonGestLibP = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonPregeoIN = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonContOut = New System.Windows.Forms.RibbonButton()
        Me.RibbonPanelTafMis = New System.Windows.Forms.RibbonPanel()
        Me.RibbonButtonVerifMis = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonArchMis = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonVerifTAF = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonArchTAF = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonMonogrPF = New System.Windows.Forms.RibbonButton()
        Me.RibbonPanelPV_PD = New System.Windows.Forms.RibbonPanel()
        Me.RibbonButtonNuovoPV = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonNuovoPD = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonCancPVPD = New System.Windows.Forms.RibbonButton()
        Me.RibbonPanelEDM = New System.Windows.Forms.RibbonPanel()
        Me.RibbonButtonImpEDM = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonPropAgg = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonFirmaPDF = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonSisterOut = New System.Windows.Forms.RibbonButton()
        Me.ImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.miniToolStrip = New System.Windows.Forms.ToolStrip()
        Me.TimeraAttivazione = New System.Windows.Forms.Timer(Me.components)
        Me.TimerGraphicsRedraw = New System.Windows.Forms.Timer(Me.components)
        Me.TimerFieldBooktoRelaborate = New System.Windows.Forms.Timer(Me.components)
        Me.WarningLabel = New System.Windows.Forms.Label()
        Me.RibbonButton1 = New System.Windows.Forms.RibbonButton()
        Me.RibbonButton2 = New System.Windows.Forms.RibbonButton()
        Me.RibbonButton3 = New System.Windows.Forms.RibbonButton()
        Me.ToolStripContainer1.BottomToolStripPanel.SuspendLayout()
        Me.ToolStripContainer1.ContentPanel.SuspendLayout()
        Me.ToolStripContainer1.LeftToolStripPanel.SuspendLayout()
        Me.ToolStripContainer1.SuspendLayout()
        Me.TbBarraComando.SuspendLayout()
        Me.PicCAD3DCont.SuspendLayout()
        Me.tb_vista3d.SuspendLayout()
        CType(Me.PicCAD3D, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BarraProsp, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tbLayout.SuspendLayout()
        Me.TbPuntiTopo.SuspendLayout()
        Me.TabTree.SuspendLayout()
        Me.TabProgetto.SuspendLayout()
        Me.tbTree.SuspendLayout()
        Me.TabStrumenti.SuspendLayout()
        Me.PicCADPiantaCont.SuspendLayout()
        CType(Me.PicCADPianta, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tbOsnap.SuspendLayout()
        Me.tbZoom.SuspendLayout()
        Me.tbDisegno.SuspendLayout()
        Me.tbMisure.SuspendLayout()
        Me.TbPrinc.SuspendLayout()
        Me.tbLayer.SuspendLayout()
        Me.tbModifCAD.SuspendLayout()
        Me.PopMenuSelez.SuspendLayout()
        Me.PopMenuContorni.SuspendLayout()
        Me.BarraStato.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolStripContainer1
        '
        '
        'ToolStripContainer1.BottomToolStripPanel
        '
        Me.ToolStripContainer1.BottomToolStripPanel.AccessibleName = "sotto"
        Me.ToolStripContainer1.BottomToolStripPanel.Controls.Add(Me.TbBarraComando)
        '
        'ToolStripContainer1.ContentPanel
        '
        Me.ToolStripContainer1.ContentPanel.AccessibleName = "SfondoCAD"
        Me.ToolStripContainer1.ContentPanel.Controls.Add(Me.PicCAD3DCont)
        Me.ToolStripContainer1.ContentPanel.Controls.Add(Me.tbLayout)
        Me.ToolStripContainer1.ContentPanel.Controls.Add(Me.TbPuntiTopo)
        Me.ToolStripContainer1.ContentPanel.Controls.Add(Me.TabTree)
        Me.ToolStripContainer1.ContentPanel.Controls.Add(Me.PicCADPiantaCont)
        Me.ToolStripContainer1.ContentPanel.Controls.Add(Me.tbOsnap)
        Me.ToolStripContainer1.ContentPanel.Controls.Add(Me.tbZoom)
        Me.ToolStripContainer1.ContentPanel.Controls.Add(Me.tbDisegno)
        Me.ToolStripContainer1.ContentPanel.Controls.Add(Me.tbMisure)
        Me.ToolStripContainer1.ContentPanel.Controls.Add(Me.TbPrinc)
        Me.ToolStripContainer1.ContentPanel.Controls.Add(Me.tbLayer)
        Me.ToolStripContainer1.ContentPanel.Controls.Add(Me.tbModifCAD)
        Me.ToolStripContainer1.ContentPanel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.ToolStripContainer1.ContentPanel.Size = New System.Drawing.Size(1420, 559)
        '
        'ToolStripContainer1.LeftToolStripPanel
        '
        Me.ToolStripContainer1.LeftToolStripPanel.AccessibleName = "sinistra"
        Me.ToolStripContainer1.LeftToolStripPanel.Controls.Add(Me.tbProject)
        Me.ToolStripContainer1.Location = New System.Drawing.Point(12, 146)
        Me.ToolStripContainer1.Name = "ToolStripContainer1"
        '
        'ToolStripContainer1.RightToolStripPanel
        '
        Me.ToolStripContainer1.RightToolStripPanel.AccessibleName = "destra"
        Me.ToolStripContainer1.Size = New System.Drawing.Size(1421, 615)
        Me.ToolStripContainer1.TabIndex = 0
        Me.ToolStripContainer1.Text = "ToolStripContainer1"
        '
        'ToolStripContainer1.TopToolStripPanel
        '
        Me.ToolStripContainer1.TopToolStripPanel.AccessibleDescription = ""
        Me.ToolStripContainer1.TopToolStripPanel.AccessibleName = "sopra"
        '
        'TbBarraComando
        '
        Me.TbBarraComando.AccessibleName = "tbBarraComando"
        Me.TbBarraComando.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.TbBarraComando.Dock = System.Windows.Forms.DockStyle.None
        Me.TbBarraComando.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TbBarraComando.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.TbBarraComando.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButton1, Me.ToolStripSeparator17, Me.LblIstruz, Me.RigaComando, Me.btnCalcolatrice, Me.ToolStripSeparator24, Me.btnLogComandi, Me.ToolStripSeparator4, Me.btnOpCAD1, Me.btnOpCAD2, Me.btnOpCAD3, Me.btnOpCAD4, Me.btnOpCAD5, Me.LblListDescr, Me.ListDescrizioni, Me.LblListCode, Me.ListCodici, Me.BtnAnnulla})
        Me.TbBarraComando.Location = New System.Drawing.Point(0, 0)
        Me.TbBarraComando.Name = "TbBarraComando"
        Me.TbBarraComando.Size = New System.Drawing.Size(1421, 31)
        Me.TbBarraComando.Stretch = True
        Me.TbBarraComando.TabIndex = 0
        '
        'ToolStripButton1
        '
        Me.ToolStripButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton1.Image = CType(resources.GetObject("ToolStripButton1.Image"), System.Drawing.Image)
        Me.ToolStripButton1.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton1.Name = "ToolStripButton1"
        Me.ToolStripButton1.Size = New System.Drawing.Size(28, 28)
        Me.ToolStripButton1.Text = "ToolStripButtonMostraBarra"
        Me.ToolStripButton1.ToolTipText = "Mostra/Nascondi barra progetto laterale"
        '
        'ToolStripSeparator17
        '
        Me.ToolStripSeparator17.Name = "ToolStripSeparator17"
        Me.ToolStripSeparator17.Size = New System.Drawing.Size(6, 31)
        '
        'LblIstruz
        '
        Me.LblIstruz.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblIstruz.Name = "LblIstruz"
        Me.LblIstruz.Size = New System.Drawing.Size(0, 28)
        '
        'RigaComando
        '
        Me.RigaComando.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.RigaComando.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RigaComando.Name = "RigaComando"
        Me.RigaComando.Size = New System.Drawing.Size(250, 31)
        '
        'btnCalcolatrice
        '
        Me.btnCalcolatrice.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnCalcolatrice.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCalcolatrice.Image = CType(resources.GetObject("btnCalcolatrice.Image"), System.Drawing.Image)
        Me.btnCalcolatrice.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.btnCalcolatrice.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnCalcolatrice.Name = "btnCalcolatrice"
        Me.btnCalcolatrice.Size = New System.Drawing.Size(28, 28)
        Me.btnCalcolatrice.Text = "ToolStripButton1"
        Me.btnCalcolatrice.ToolTipText = "Avvia la calcolatrice di sistema"
        '
        'ToolStripSeparator24
        '
        Me.ToolStripSeparator24.Name = "ToolStripSeparator24"
        Me.ToolStripSeparator24.Size = New System.Drawing.Size(6, 31)
        '
        'btnLogComandi
        '
        Me.btnLogComandi.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnLogComandi.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnLogComandi.Image = CType(resources.GetObject("btnLogComandi.Image"), System.Drawing.Image)
        Me.btnLogComandi.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.btnLogComandi.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnLogComandi.Name = "btnLogComandi"
        Me.btnLogComandi.Size = New System.Drawing.Size(28, 28)
        Me.btnLogComandi.ToolTipText = "Lista comandi e dati inseriti" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "durante la sessione di lavoro"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 31)
        '
        'btnOpCAD1
        '
        Me.btnOpCAD1.BackColor = System.Drawing.SystemColors.Control
        Me.btnOpCAD1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnOpCAD1.Image = CType(resources.GetObject("btnOpCAD1.Image"), System.Drawing.Image)
        Me.btnOpCAD1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnOpCAD1.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.btnOpCAD1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnOpCAD1.Name = "btnOpCAD1"
        Me.btnOpCAD1.Size = New System.Drawing.Size(57, 28)
        Me.btnOpCAD1.Text = "op1"
        '
        'btnOpCAD2
        '
        Me.btnOpCAD2.BackColor = System.Drawing.SystemColors.Control
        Me.btnOpCAD2.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnOpCAD2.Image = CType(resources.GetObject("btnOpCAD2.Image"), System.Drawing.Image)
        Me.btnOpCAD2.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnOpCAD2.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.btnOpCAD2.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnOpCAD2.Name = "btnOpCAD2"
        Me.btnOpCAD2.Size = New System.Drawing.Size(57, 28)
        Me.btnOpCAD2.Text = "op2"
        '
        'btnOpCAD3
        '
        Me.btnOpCAD3.BackColor = System.Drawing.SystemColors.Control
        Me.btnOpCAD3.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnOpCAD3.Image = CType(resources.GetObject("btnOpCAD3.Image"), System.Drawing.Image)
        Me.btnOpCAD3.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnOpCAD3.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.btnOpCAD3.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnOpCAD3.Name = "btnOpCAD3"
        Me.btnOpCAD3.Size = New System.Drawing.Size(57, 28)
        Me.btnOpCAD3.Text = "op3"
        '
        'btnOpCAD4
        '
        Me.btnOpCAD4.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnOpCAD4.Image = CType(resources.GetObject("btnOpCAD4.Image"), System.Drawing.Image)
        Me.btnOpCAD4.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnOpCAD4.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.btnOpCAD4.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnOpCAD4.Name = "btnOpCAD4"
        Me.btnOpCAD4.Size = New System.Drawing.Size(57, 28)
        Me.btnOpCAD4.Text = "op4"
        '
        'btnOpCAD5
        '
        Me.btnOpCAD5.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnOpCAD5.Image = CType(resources.GetObject("btnOpCAD5.Image"), System.Drawing.Image)
        Me.btnOpCAD5.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnOpCAD5.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.btnOpCAD5.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnOpCAD5.Name = "btnOpCAD5"
        Me.btnOpCAD5.Size = New System.Drawing.Size(57, 28)
        Me.btnOpCAD5.Text = "op5"
        '
        'LblListDescr
        '
        Me.LblListDescr.BackColor = System.Drawing.SystemColors.Control
        Me.LblListDescr.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.LblListDescr.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblListDescr.Name = "LblListDescr"
        Me.LblListDescr.Size = New System.Drawing.Size(82, 28)
        Me.LblListDescr.Text = "Descrizione :"
        '
        'ListDescrizioni
        '
        Me.ListDescrizioni.AutoSize = False
        Me.ListDescrizioni.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ListDescrizioni.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListDescrizioni.Name = "ListDescrizioni"
        Me.ListDescrizioni.Size = New System.Drawing.Size(150, 24)
        '
        'LblListCode
        '
        Me.LblListCode.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.LblListCode.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblListCode.Name = "LblListCode"
        Me.LblListCode.Size = New System.Drawing.Size(55, 28)
        Me.LblListCode.Text = "Codice :"
        '
        'ListCodici
        '
        Me.ListCodici.AutoSize = False
        Me.ListCodici.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ListCodici.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListCodici.Name = "ListCodici"
        Me.ListCodici.Size = New System.Drawing.Size(80, 24)
        '
        'BtnAnnulla
        '
        Me.BtnAnnulla.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.BtnAnnulla.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnAnnulla.Image = CType(resources.GetObject("BtnAnnulla.Image"), System.Drawing.Image)
        Me.BtnAnnulla.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BtnAnnulla.Name = "BtnAnnulla"
        Me.BtnAnnulla.Size = New System.Drawing.Size(131, 28)
        Me.BtnAnnulla.Text = "Annulla elaborazione"
        Me.BtnAnnulla.ToolTipText = "Annulla elaborazione in corso"
        '
        'PicCAD3DCont
        '
        Me.PicCAD3DCont.BackColor = System.Drawing.SystemColors.ControlDark
        Me.PicCAD3DCont.Controls.Add(Me.btnFullScreen3D)
        Me.PicCAD3DCont.Controls.Add(Me.tb_vista3d)
        Me.PicCAD3DCont.Controls.Add(Me.PicCAD3D)
        InitializeComponentPart2()
        InitializeComponentPart3()
        InitializeComponentPart4()
        InitializeComponentPart5()
        InitializeComponentPart6()
        InitializeComponentPart7()
    End Sub
End Class

Imports System.ComponentModel
Imports CubeADriver
Imports AppShared
Imports System.IO
Imports System.Drawing.Drawing2D
Imports CaratteristichePuntiGPS
Imports ICSharpCode.SharpZipLib.Zip


Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart4()
        Dim resources As ComponentModel.ComponentResourceManager = New ComponentModel.ComponentResourceManager(GetType(rito))
        Me.RibbonButtonExpCube.Image = CType(resources.GetObject("RibbonButtonExpCube.Image"), System.Drawing.Image)
        Me.RibbonButtonExpCube.SmallImage = CType(resources.GetObject("RibbonButtonExpCube.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonExpCube.Text = "Esporta in Cube-a"
        Me.RibbonButtonExpRW5.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonExpRW5.Image = CType(resources.GetObject("RibbonButtonExpRW5.Image"), System.Drawing.Image)
        Me.RibbonButtonExpRW5.SmallImage = CType(resources.GetObject("RibbonButtonExpRW5.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonExpRW5.Text = "Esporta in RW5"
        Me.RibbonButtonExpGeoGis.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonExpGeoGis.Image = CType(resources.GetObject("RibbonButtonExpGeoGis.Image"), System.Drawing.Image)
        Me.RibbonButtonExpGeoGis.SmallImage = CType(resources.GetObject("RibbonButtonExpGeoGis.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonExpGeoGis.Text = "Esporta in GeoGis"
        Me.RibbonButtonExpDXF.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonExpDXF.Image = CType(resources.GetObject("RibbonButtonExpDXF.Image"), System.Drawing.Image)
        Me.RibbonButtonExpDXF.SmallImage = CType(resources.GetObject("RibbonButtonExpDXF.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonExpDXF.Text = "File DXF/DWG"
        Me.RibbonButtonExpASCII.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonExpASCII.Image = CType(resources.GetObject("RibbonButtonExpASCII.Image"), System.Drawing.Image)
        Me.RibbonButtonExpASCII.SmallImage = CType(resources.GetObject("RibbonButtonExpASCII.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonExpASCII.Text = "Esporta punti su file ASCII"
        Me.RibbonButtonExpBMP.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonExpBMP.Image = CType(resources.GetObject("RibbonButtonExpBMP.Image"), System.Drawing.Image)
        Me.RibbonButtonExpBMP.SmallImage = CType(resources.GetObject("RibbonButtonExpBMP.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonExpBMP.Text = "Esporta su file immagine (Bmp, Jpg, ecc...)"
        Me.RibbonButtonExpGoogle.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonExpGoogle.Image = CType(resources.GetObject("RibbonButtonExpGoogle.Image"), System.Drawing.Image)
        Me.RibbonButtonExpGoogle.SmallImage = CType(resources.GetObject("RibbonButtonExpGoogle.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonExpGoogle.Text = "Esporta in Google (file kmz)"
        Me.RibbonButtonExpShape.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonExpShape.Image = CType(resources.GetObject("RibbonButtonExpShape.Image"), System.Drawing.Image)
        Me.RibbonButtonExpShape.SmallImage = CType(resources.GetObject("RibbonButtonExpShape.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonExpShape.Text = "Fiele ESRI Shape (shp)"
        Me.RibbonButtonExpPregeo.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonExpPregeo.Image = CType(resources.GetObject("RibbonButtonExpPregeo.Image"), System.Drawing.Image)
        Me.RibbonButtonExpPregeo.SmallImage = CType(resources.GetObject("RibbonButtonExpPregeo.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonExpPregeo.Text = "Esporta Pregeo"
        Me.RibbonOrbMenuItemImpostazioni.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonOrbMenuItemImpostazioni.Image = CType(resources.GetObject("RibbonOrbMenuItemImpostazioni.Image"), System.Drawing.Image)
        Me.RibbonOrbMenuItemImpostazioni.SmallImage = CType(resources.GetObject("RibbonOrbMenuItemImpostazioni.SmallImage"), System.Drawing.Image)
        Me.RibbonOrbMenuItemImpostazioni.Text = "Impostazioni programma"
        Me.RibbonOrbMenuItemImpostaStili.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonOrbMenuItemImpostaStili.DropDownItems.Add(Me.RibbonSeparator4)
        Me.RibbonOrbMenuItemImpostaStili.DropDownItems.Add(Me.RibbonButtonEditTipoLinea)
        Me.RibbonOrbMenuItemImpostaStili.DropDownItems.Add(Me.RibbonButtonEditCampit)
        Me.RibbonOrbMenuItemImpostaStili.DropDownItems.Add(Me.RibbonButtonEditSimbPto)
        Me.RibbonOrbMenuItemImpostaStili.DropDownItems.Add(Me.RibbonSeparator6)
        Me.RibbonOrbMenuItemImpostaStili.DropDownItems.Add(Me.RibbonButtonStileStampa)
        Me.RibbonOrbMenuItemImpostaStili.DropDownItems.Add(Me.RibbonButtonStileQuote)
        Me.RibbonOrbMenuItemImpostaStili.Image = CType(resources.GetObject("RibbonOrbMenuItemImpostaStili.Image"), System.Drawing.Image)
        Me.RibbonOrbMenuItemImpostaStili.SmallImage = CType(resources.GetObject("RibbonOrbMenuItemImpostaStili.SmallImage"), System.Drawing.Image)
        Me.RibbonOrbMenuItemImpostaStili.Style = System.Windows.Forms.RibbonButtonStyle.DropDown
        Me.RibbonOrbMenuItemImpostaStili.Text = "Imposta stili grafici"
        Me.RibbonSeparator4.Text = "Imposta stili per le entità grafiche"
        Me.RibbonButtonEditTipoLinea.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonEditTipoLinea.Image = CType(resources.GetObject("RibbonButtonEditTipoLinea.Image"), System.Drawing.Image)
        Me.RibbonButtonEditTipoLinea.SmallImage = CType(resources.GetObject("RibbonButtonEditTipoLinea.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonEditTipoLinea.Text = "Editor dei tipi linea"
        Me.RibbonButtonEditCampit.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonEditCampit.Image = CType(resources.GetObject("RibbonButtonEditCampit.Image"), System.Drawing.Image)
        Me.RibbonButtonEditCampit.SmallImage = CType(resources.GetObject("RibbonButtonEditCampit.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonEditCampit.Text = "Editor delle campiture"
        Me.RibbonButtonEditSimbPto.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonEditSimbPto.Image = CType(resources.GetObject("RibbonButtonEditSimbPto.Image"), System.Drawing.Image)
        Me.RibbonButtonEditSimbPto.SmallImage = CType(resources.GetObject("RibbonButtonEditSimbPto.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonEditSimbPto.Text = "Editor dei simboli di punto"
        Me.RibbonButtonStileStampa.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonStileStampa.Image = CType(resources.GetObject("RibbonButtonStileStampa.Image"), System.Drawing.Image)
        Me.RibbonButtonStileStampa.SmallImage = CType(resources.GetObject("RibbonButtonStileStampa.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonStileStampa.Text = "Stili di stampa"
        Me.RibbonButtonStileQuote.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonStileQuote.Image = CType(resources.GetObject("RibbonButtonStileQuote.Image"), System.Drawing.Image)
        Me.RibbonButtonStileQuote.SmallImage = CType(resources.GetObject("RibbonButtonStileQuote.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonStileQuote.Text = "Stili di quotatura"
        Me.RibbonOrbCopiaUtilità.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonOrbCopiaUtilità.DropDownItems.Add(Me.RibbonSeparator1)
        Me.RibbonOrbCopiaUtilità.DropDownItems.Add(Me.RibbonButtonCopiaImmagine)
        Me.RibbonOrbCopiaUtilità.DropDownItems.Add(Me.RibbonButtonCopiaDB)
        Me.RibbonOrbCopiaUtilità.DropDownItems.Add(Me.RibbonButtonCopiaGrigliatiIGM)
        Me.RibbonOrbCopiaUtilità.Image = CType(resources.GetObject("RibbonOrbCopiaUtilità.Image"), System.Drawing.Image)
        Me.RibbonOrbCopiaUtilità.SmallImage = CType(resources.GetObject("RibbonOrbCopiaUtilità.SmallImage"), System.Drawing.Image)
        Me.RibbonOrbCopiaUtilità.Style = System.Windows.Forms.RibbonButtonStyle.DropDown
        Me.RibbonOrbCopiaUtilità.Text = "Carica file di utilità"
        Me.RibbonSeparator1.Text = "Carica file di utilità"
        Me.RibbonButtonCopiaImmagine.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonCopiaImmagine.Image = CType(resources.GetObject("RibbonButtonCopiaImmagine.Image"), System.Drawing.Image)
        Me.RibbonButtonCopiaImmagine.SmallImage = CType(resources.GetObject("RibbonButtonCopiaImmagine.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonCopiaImmagine.Text = "Carica file di immagine"
        Me.RibbonButtonCopiaDB.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonCopiaDB.Image = CType(resources.GetObject("RibbonButtonCopiaDB.Image"), System.Drawing.Image)
        Me.RibbonButtonCopiaDB.SmallImage = CType(resources.GetObject("RibbonButtonCopiaDB.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonCopiaDB.Text = "Carica file Data Base"
        Me.RibbonButtonCopiaGrigliatiIGM.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonCopiaGrigliatiIGM.Image = CType(resources.GetObject("RibbonButtonCopiaGrigliatiIGM.Image"), System.Drawing.Image)
        Me.RibbonButtonCopiaGrigliatiIGM.SmallImage = CType(resources.GetObject("RibbonButtonCopiaGrigliatiIGM.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonCopiaGrigliatiIGM.Text = "Carica grigliati IGM"
        Me.RibbonOrbGestioneLavoro.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonOrbGestioneLavoro.Image = CType(resources.GetObject("RibbonOrbGestioneLavoro.Image"), System.Drawing.Image)
        Me.RibbonOrbGestioneLavoro.SmallImage = CType(resources.GetObject("RibbonOrbGestioneLavoro.SmallImage"), System.Drawing.Image)
        Me.RibbonOrbGestioneLavoro.Text = "Composizione del lavoro"
        Me.RibbonOrbMenuCheckUpdates.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonOrbMenuCheckUpdates.Image = CType(resources.GetObject("RibbonOrbMenuCheckUpdates.Image"), System.Drawing.Image)
        Me.RibbonOrbMenuCheckUpdates.SmallImage = CType(resources.GetObject("RibbonOrbMenuCheckUpdates.SmallImage"), System.Drawing.Image)
        Me.RibbonOrbMenuCheckUpdates.Text = "Check updates"
        Me.RibbonOrbMenuAttivazione.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonOrbMenuAttivazione.Image = CType(resources.GetObject("RibbonOrbMenuAttivazione.Image"), System.Drawing.Image)
        Me.RibbonOrbMenuAttivazione.SmallImage = CType(resources.GetObject("RibbonOrbMenuAttivazione.SmallImage"), System.Drawing.Image)
        Me.RibbonOrbMenuAttivazione.Text = "Attivazione Cube Manager"
        Me.RibbonOrbOptionButtonChiudi.Image = CType(resources.GetObject("RibbonOrbOptionButtonChiudi.Image"), System.Drawing.Image)
        Me.RibbonOrbOptionButtonChiudi.SmallImage = CType(resources.GetObject("RibbonOrbOptionButtonChiudi.SmallImage"), System.Drawing.Image)
        Me.RibbonOrbOptionButtonChiudi.Text = "Chiudi (Uscita)"
        Me.RibbonOrbOptionButtonChiudi.ToolTip = "Comando: FINE"
        Me.RibbonOrbOptionButtonChiudi.ToolTipTitle = "Fine della sessione di lavoro"
        Me.RibbonOrbOptionButtonConfig.Image = CType(resources.GetObject("RibbonOrbOptionButtonConfig.Image"), System.Drawing.Image)
        Me.RibbonOrbOptionButtonConfig.SmallImage = CType(resources.GetObject("RibbonOrbOptionButtonConfig.SmallImage"), System.Drawing.Image)
        Me.RibbonOrbOptionButtonConfig.Text = "Informazioni"
        Me.RibbonOrbOptionButtonConfig.ToolTip = "Comando: INFOSU"
        Me.RibbonOrbOptionButtonConfig.ToolTipTitle = "Informazioni sul programma e sulla licenza"
        Me.RibbonOrbOptionButtonGuida.Image = CType(resources.GetObject("RibbonOrbOptionButtonGuida.Image"), System.Drawing.Image)
        Me.RibbonOrbOptionButtonGuida.SmallImage = CType(resources.GetObject("RibbonOrbOptionButtonGuida.SmallImage"), System.Drawing.Image)
        Me.RibbonOrbOptionButtonGuida.Text = "Guida in linea"
        Me.RibbonButtonNuovo.Image = CType(resources.GetObject("RibbonButtonNuovo.Image"), System.Drawing.Image)
        Me.RibbonButtonNuovo.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonNuovo.SmallImage = CType(resources.GetObject("RibbonButtonNuovo.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonNuovo.Text = "RibbonButton1"
        Me.RibbonButtonNuovo.ToolTip = "comando: NUOVO"
        Me.RibbonButtonNuovo.ToolTipTitle = "Nuovo lavoro"
        Me.RibbonButtonApri.Image = CType(resources.GetObject("RibbonButtonApri.Image"), System.Drawing.Image)
        Me.RibbonButtonApri.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonApri.SmallImage = CType(resources.GetObject("RibbonButtonApri.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonApri.Text = "RibbonButton2"
        Me.RibbonButtonApri.ToolTip = "comando: APRI"
        Me.RibbonButtonApri.ToolTipTitle = "Apre un lavoro"
        Me.RibbonButtonSalva.Image = CType(resources.GetObject("RibbonButtonSalva.Image"), System.Drawing.Image)
        Me.RibbonButtonSalva.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonSalva.SmallImage = CType(resources.GetObject("RibbonButtonSalva.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonSalva.Text = "RibbonButton3"
        Me.RibbonButtonSalva.ToolTip = "comando: SALVA"
        Me.RibbonButtonSalva.ToolTipTitle = "Salva lavoro corrente"
        Me.RibbonButtonUndo.Image = CType(resources.GetObject("RibbonButtonUndo.Image"), System.Drawing.Image)
        Me.RibbonButtonUndo.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonUndo.SmallImage = CType(resources.GetObject("RibbonButtonUndo.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonUndo.Text = "RibbonButton1"
        Me.RibbonButtonUndo.ToolTip = "Nessuno"
        Me.RibbonButtonUndo.ToolTipTitle = "Annulla ultimo comando"
        Me.RibbonButtonStampa.Image = CType(resources.GetObject("RibbonButtonStampa.Image"), System.Drawing.Image)
        Me.RibbonButtonStampa.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonStampa.SmallImage = CType(resources.GetObject("RibbonButtonStampa.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonStampa.Text = "RibbonButton1"
        Me.RibbonButtonStampa.ToolTip = "Comando: STAMPA"
        Me.RibbonButtonStampa.ToolTipTitle = "Stampa lavoro/libretto"
        Me.RibbonButtonHelp.Image = CType(resources.GetObject("RibbonButtonHelp.Image"), System.Drawing.Image)
        Me.RibbonButtonHelp.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonHelp.SmallImage = CType(resources.GetObject("RibbonButtonHelp.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonHelp.Text = "RibbonButton1"
        Me.RibbonButtonHelp.ToolTip = "Guida in linea"
        Me.RibbonButtonHelp.ToolTipTitle = "Guida"
        Me.RibbonButtonVideo.Image = CType(resources.GetObject("RibbonButtonVideo.Image"), System.Drawing.Image)
        Me.RibbonButtonVideo.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonVideo.SmallImage = CType(resources.GetObject("RibbonButtonVideo.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonVideo.Text = "RibbonButton2"
        Me.RibbonButtonVideo.ToolTip = "Video dimostrativi on-line"
        Me.RibbonButtonVideo.ToolTipTitle = "Tutorial Video"
        Me.RibbonTabInizio.Panels.Add(Me.RibbonPanelInOut)
        Me.RibbonTabInizio.Panels.Add(Me.RibbonPanelVista)
        Me.RibbonTabInizio.Panels.Add(Me.RibbonPanelClip)
        Me.RibbonTabInizio.Panels.Add(Me.RibbonPanelLayer)
        Me.RibbonTabInizio.Panels.Add(Me.RibbonPanelDB)
        Me.RibbonTabInizio.Panels.Add(Me.RibbonPostprocessing)
        Me.RibbonTabInizio.Panels.Add(Me.RibbonPanelLingua)
        Me.RibbonTabInizio.Text = "HOME"
        Me.RibbonTabInizio.ToolTip = "Importa/Esporta, Vista (zoom), operazioni con gli appunti e gestione layer"
        Me.RibbonTabInizio.ToolTipImage = CType(resources.GetObject("RibbonTabInizio.ToolTipImage"), System.Drawing.Image)
        Me.RibbonTabInizio.ToolTipTitle = "Comandi principali e di avvio"
        Me.RibbonPanelInOut.ButtonMoreVisible = False
        Me.RibbonPanelInOut.Items.Add(Me.RibbonButtonCubeA)
        Me.RibbonPanelInOut.Items.Add(Me.RibbonButtonRW5)
        Me.RibbonPanelInOut.Items.Add(Me.RibbonButtonGeoGis)
        Me.RibbonPanelInOut.Items.Add(Me.RibbonButtonNewLib)
        Me.RibbonPanelInOut.Items.Add(Me.RibbonButtonInsMappaWWW)
        Me.RibbonPanelInOut.Items.Add(Me.RibbonButtonToAutoCAD)
        Me.RibbonPanelInOut.Items.Add(Me.RibbonButtonStampa1)
        Me.RibbonPanelInOut.Items.Add(Me.RibbonButtonDXFIn)
        Me.RibbonPanelInOut.Items.Add(Me.RibbonButtonDxfOut)
        Me.RibbonPanelInOut.Items.Add(Me.RibbonButtonImpPregeo1)
        Me.RibbonPanelInOut.Text = "In / Out"
        Me.RibbonButtonCubeA.Image = CType(resources.GetObject("RibbonButtonCubeA.Image"), System.Drawing.Image)
        Me.RibbonButtonCubeA.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonCubeA.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonCubeA.SmallImage = CType(resources.GetObject("RibbonButtonCubeA.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonCubeA.Text = "Importa Cube-a"
        Me.RibbonButtonCubeA.ToolTip = "comando: CUBEAIN"
        Me.RibbonButtonCubeA.ToolTipTitle = "Importa Cube-a"
        Me.RibbonButtonRW5.Image = CType(resources.GetObject("RibbonButtonRW5.Image"), System.Drawing.Image)
        Me.RibbonButtonRW5.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonRW5.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonRW5.SmallImage = CType(resources.GetObject("RibbonButtonRW5.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonRW5.Text = "Importa RW5"
        Me.RibbonButtonRW5.ToolTip = "comando: RW5IN"
        Me.RibbonButtonRW5.ToolTipTitle = "Importa RW5"
        Me.RibbonButtonGeoGis.Image = CType(resources.GetObject("RibbonButtonGeoGis.Image"), System.Drawing.Image)
        Me.RibbonButtonGeoGis.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonGeoGis.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonGeoGis.SmallImage = CType(resources.GetObject("RibbonButtonGeoGis.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonGeoGis.Text = "Importa GeoGis"
        Me.RibbonButtonGeoGis.ToolTip = "comando: GEOGISIN"
        Me.RibbonButtonGeoGis.ToolTipTitle = "Importa GeoGis"
        Me.RibbonButtonNewLib.Image = CType(resources.GetObject("RibbonButtonNewLib.Image"), System.Drawing.Image)
        Me.RibbonButtonNewLib.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonNewLib.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonNewLib.SmallImage = CType(resources.GetObject("RibbonButtonNewLib.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonNewLib.Text = "Importa ASCII"
        Me.RibbonButtonNewLib.ToolTip = "comando: ASCIIIN"
        Me.RibbonButtonNewLib.ToolTipTitle = "Importa punti da file ASCII generico"
        Me.RibbonButtonInsMappaWWW.Image = CType(resources.GetObject("RibbonButtonInsMappaWWW.Image"), System.Drawing.Image)
        Me.RibbonButtonInsMappaWWW.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonInsMappaWWW.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonInsMappaWWW.SmallImage = CType(resources.GetObject("RibbonButtonInsMappaWWW.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonInsMappaWWW.Text = "Crea mappa"
        Me.RibbonButtonInsMappaWWW.ToolTip = "Comando: MAPPAWWW"
        Me.RibbonButtonInsMappaWWW.ToolTipTitle = "Inserisci mappa da Internet"
        Me.RibbonButtonToAutoCAD.Image = CType(resources.GetObject("RibbonButtonToAutoCAD.Image"), System.Drawing.Image)
        Me.RibbonButtonToAutoCAD.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonToAutoCAD.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonToAutoCAD.SmallImage = CType(resources.GetObject("RibbonButtonToAutoCAD.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonToAutoCAD.Text = "Invia a AutoCAD"
        Me.RibbonButtonToAutoCAD.ToolTip = "Comando: INVIACAD"
        Me.RibbonButtonToAutoCAD.ToolTipTitle = "Invia le entità selezionate ad AutoCAD"
        Me.RibbonButtonStampa1.AltKey = ""
        Me.RibbonButtonStampa1.Image = CType(resources.GetObject("RibbonButtonStampa1.Image"), System.Drawing.Image)
        Me.RibbonButtonStampa1.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonStampa1.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonStampa1.SmallImage = CType(resources.GetObject("RibbonButtonStampa1.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonStampa1.Text = "Stampa"
        Me.RibbonButtonStampa1.ToolTip = "Comando: STAMPA"
        Me.RibbonButtonStampa1.ToolTipTitle = "Stampa lavoro/libretto"
        Me.RibbonButtonDXFIn.Image = CType(resources.GetObject("RibbonButtonDXFIn.Image"), System.Drawing.Image)
        Me.RibbonButtonDXFIn.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonDXFIn.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonDXFIn.SmallImage = CType(resources.GetObject("RibbonButtonDXFIn.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonDXFIn.Text = "Dxf/Dwg In"
        Me.RibbonButtonDXFIn.ToolTip = "Comando: DXFIN"
        Me.RibbonButtonDXFIn.ToolTipTitle = "Importa file DXF/DWG"
        Me.RibbonButtonDxfOut.Image = CType(resources.GetObject("RibbonButtonDxfOut.Image"), System.Drawing.Image)
        Me.RibbonButtonDxfOut.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonDxfOut.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonDxfOut.SmallImage = CType(resources.GetObject("RibbonButtonDxfOut.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonDxfOut.Text = "Dxf/Dwg Out"
        Me.RibbonButtonDxfOut.ToolTip = "Comando: DXFOUT"
        Me.RibbonButtonDxfOut.ToolTipTitle = "Crea file DXF/DWG"
        Me.RibbonButtonImpPregeo1.DropDownItems.Add(Me.RibbonButtonPregeoElaborato)
        Me.RibbonButtonImpPregeo1.DropDownItems.Add(Me.RibbonButtonFileDat)
        Me.RibbonButtonImpPregeo1.Image = CType(resources.GetObject("RibbonButtonImpPregeo1.Image"), System.Drawing.Image)
        Me.RibbonButtonImpPregeo1.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonImpPregeo1.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonImpPregeo1.SmallImage = CType(resources.GetObject("RibbonButtonImpPregeo1.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonImpPregeo1.Style = System.Windows.Forms.RibbonButtonStyle.DropDown
        Me.RibbonButtonImpPregeo1.Text = "Pregeo In"
        Me.RibbonButtonImpPregeo1.ToolTip = "comando: PREGEOIN"
        Me.RibbonButtonImpPregeo1.ToolTipTitle = "Importa lavoro Pregeo (libretto elaborato)"
        Me.RibbonButtonPregeoElaborato.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonPregeoElaborato.Image = CType(resources.GetObject("RibbonButtonPregeoElaborato.Image"), System.Drawing.Image)
        Me.RibbonButtonPregeoElaborato.SmallImage = CType(resources.GetObject("RibbonButtonPregeoElaborato.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonPregeoElaborato.Text = "Libretto elaborato"
        Me.RibbonButtonFileDat.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonFileDat.Image = CType(resources.GetObject("RibbonButtonFileDat.Image"), System.Drawing.Image)
        Me.RibbonButtonFileDat.SmallImage = CType(resources.GetObject("RibbonButtonFileDat.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonFileDat.Text = "Importa file DAT"
        Me.RibbonPanelVista.ButtonMoreVisible = False
        Me.RibbonPanelVista.Items.Add(Me.RibbonButtonZoomLim)
        Me.RibbonPanelVista.Items.Add(Me.RibbonButtonZoomFin)
        Me.RibbonPanelVista.Items.Add(Me.RibbonButtonZoomPto)
        Me.RibbonPanelVista.Items.Add(Me.RibbonButtonVistaFinZoom)
        Me.RibbonPanelVista.Items.Add(Me.RibbonButtonVistaAltro)
        Me.RibbonPanelVista.Text = "Zoom"
        Me.RibbonButtonZoomLim.Image = CType(resources.GetObject("RibbonButtonZoomLim.Image"), System.Drawing.Image)
        Me.RibbonButtonZoomLim.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonZoomLim.SmallImage = CType(resources.GetObject("RibbonButtonZoomLim.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonZoomLim.Text = "Limiti"
        Me.RibbonButtonZoomLim.ToolTip = "Comando: ZOOMLI"
        Me.RibbonButtonZoomLim.ToolTipTitle = "Zoom limiti"
        Me.RibbonButtonZoomFin.Image = CType(resources.GetObject("RibbonButtonZoomFin.Image"), System.Drawing.Image)
        Me.RibbonButtonZoomFin.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonZoomFin.SmallImage = CType(resources.GetObject("RibbonButtonZoomFin.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonZoomFin.Text = "Finestra"
        Me.RibbonButtonZoomFin.ToolTip = "Comando: ZOOMFI"
        Me.RibbonButtonZoomFin.ToolTipTitle = "Zoom finestra"
        Me.RibbonButtonZoomPto.Image = CType(resources.GetObject("RibbonButtonZoomPto.Image"), System.Drawing.Image)
        Me.RibbonButtonZoomPto.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonZoomPto.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonZoomPto.SmallImage = CType(resources.GetObject("RibbonButtonZoomPto.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonZoomPto.Text = "Su punto"
        Me.RibbonButtonZoomPto.ToolTip = "Comando ZOOMPT"
        Me.RibbonButtonZoomPto.ToolTipTitle = "Zoom su punto topografico"
        Me.RibbonButtonVistaFinZoom.Image = CType(resources.GetObject("RibbonButtonVistaFinZoom.Image"), System.Drawing.Image)
        Me.RibbonButtonVistaFinZoom.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonVistaFinZoom.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonVistaFinZoom.SmallImage = CType(resources.GetObject("RibbonButtonVistaFinZoom.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonVistaFinZoom.Text = "Lente"
        Me.RibbonButtonVistaFinZoom.ToolTip = "Comando: FINZOOM"
        Me.RibbonButtonVistaFinZoom.ToolTipTitle = "Finestra di zoom"
        Me.RibbonButtonVistaAltro.DrawIconsBar = False
        Me.RibbonButtonVistaAltro.DropDownItems.Add(Me.RibbonButtonZoomPiu)
        Me.RibbonButtonVistaAltro.DropDownItems.Add(Me.RibbonButtonZoomMeno)
        Me.RibbonButtonVistaAltro.DropDownItems.Add(Me.RibbonButtonZoomPan)
        Me.RibbonButtonVistaAltro.Image = CType(resources.GetObject("RibbonButtonVistaAltro.Image"), System.Drawing.Image)
        Me.RibbonButtonVistaAltro.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonVistaAltro.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonVistaAltro.SmallImage = CType(resources.GetObject("RibbonButtonVistaAltro.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonVistaAltro.Style = System.Windows.Forms.RibbonButtonStyle.DropDown
        Me.RibbonButtonVistaAltro.Text = "Zoom ..."
        Me.RibbonButtonZoomPiu.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonZoomPiu.Image = CType(resources.GetObject("RibbonButtonZoomPiu.Image"), System.Drawing.Image)
        Me.RibbonButtonZoomPiu.SmallImage = CType(resources.GetObject("RibbonButtonZoomPiu.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonZoomPiu.Text = "Zoom più"
        Me.RibbonButtonZoomPiu.ToolTip = "Comando: ZOOMPI"
        Me.RibbonButtonZoomPiu.ToolTipTitle = "Zoom più"
        Me.RibbonButtonZoomMeno.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonZoomMeno.Image = CType(resources.GetObject("RibbonButtonZoomMeno.Image"), System.Drawing.Image)
        Me.RibbonButtonZoomMeno.SmallImage = CType(resources.GetObject("RibbonButtonZoomMeno.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonZoomMeno.Text = "Zoom meno"
        Me.RibbonButtonZoomMeno.ToolTip = "Comando: ZOOMME"
        Me.RibbonButtonZoomMeno.ToolTipTitle = "Zoom meno"
        Me.RibbonButtonZoomPan.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonZoomPan.Image = CType(resources.GetObject("RibbonButtonZoomPan.Image"), System.Drawing.Image)
        Me.RibbonButtonZoomPan.SmallImage = CType(resources.GetObject("RibbonButtonZoomPan.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonZoomPan.Text = "Pan dinamico"
        Me.RibbonButtonZoomPan.ToolTip = "Comando: PANDIN"
        Me.RibbonButtonZoomPan.ToolTipTitle = "Pan dinamico"
        Me.RibbonPanelClip.ButtonMoreVisible = False
        Me.RibbonPanelClip.Items.Add(Me.RibbonButtonCopia)
        Me.RibbonPanelClip.Items.Add(Me.RibbonButtonIncolla)
        Me.RibbonPanelClip.Text = "Appunti"
        Me.RibbonButtonCopia.Image = CType(resources.GetObject("RibbonButtonCopia.Image"), System.Drawing.Image)
        Me.RibbonButtonCopia.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonCopia.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonCopia.SmallImage = CType(resources.GetObject("RibbonButtonCopia.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonCopia.Text = "Copia"
        Me.RibbonButtonCopia.ToolTip = "Comando: COPIAAPPUNTI"
        Me.RibbonButtonCopia.ToolTipTitle = "Copia negli appunti"
        Me.RibbonButtonIncolla.Image = CType(resources.GetObject("RibbonButtonIncolla.Image"), System.Drawing.Image)
        Me.RibbonButtonIncolla.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonIncolla.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonIncolla.SmallImage = CType(resources.GetObject("RibbonButtonIncolla.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonIncolla.Text = "Incolla"
        Me.RibbonButtonIncolla.ToolTip = "Comando: INCOLLAAPPUNTI"
        Me.RibbonButtonIncolla.ToolTipTitle = "Incolla dagli appunti"
        Me.RibbonPanelLayer.ButtonMoreVisible = False
        Me.RibbonPanelLayer.Items.Add(Me.RibbonButtonGestLayer)
        Me.RibbonPanelLayer.Items.Add(Me.RibbonButtonLayerDaEnt)
        Me.RibbonPanelLayer.Items.Add(Me.RibbonButtonLayerSpostaSu)
        Me.RibbonPanelLayer.Items.Add(Me.RibbonButtonMenuLayer)
        Me.RibbonPanelLayer.Text = "Layer"
        Me.RibbonButtonGestLayer.Image = CType(resources.GetObject("RibbonButtonGestLayer.Image"), System.Drawing.Image)
        Me.RibbonButtonGestLayer.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonGestLayer.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonGestLayer.SmallImage = CType(resources.GetObject("RibbonButtonGestLayer.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonGestLayer.Text = "Gestione"
        Me.RibbonButtonGestLayer.ToolTip = "Comando: LAYER"
        Me.RibbonButtonGestLayer.ToolTipTitle = "Gestione proprietà layer"
        Me.RibbonButtonLayerDaEnt.Image = CType(resources.GetObject("RibbonButtonLayerDaEnt.Image"), System.Drawing.Image)
        Me.RibbonButtonLayerDaEnt.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonLayerDaEnt.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonLayerDaEnt.SmallImage = CType(resources.GetObject("RibbonButtonLayerDaEnt.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonLayerDaEnt.Text = "Da entità"
        Me.RibbonButtonLayerDaEnt.ToolTip = "Comando: LAYERDAENT"
        Me.RibbonButtonLayerDaEnt.ToolTipTitle = "Layer da entità selezionata"
        Me.RibbonButtonLayerSpostaSu.Image = CType(resources.GetObject("RibbonButtonLayerSpostaSu.Image"), System.Drawing.Image)
        Me.RibbonButtonLayerSpostaSu.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonLayerSpostaSu.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonLayerSpostaSu.SmallImage = CType(resources.GetObject("RibbonButtonLayerSpostaSu.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonLayerSpostaSu.Text = "Sposta su attuale"
        Me.RibbonButtonLayerSpostaSu.ToolTip = "Comando: LAYERCORR"
        Me.RibbonButtonLayerSpostaSu.ToolTipTitle = "Sposta entità su layer corrente"
        Me.RibbonButtonMenuLayer.DrawIconsBar = False
        Me.RibbonButtonMenuLayer.DropDownItems.Add(Me.RibbonButtonLayerIsola)
        Me.RibbonButtonMenuLayer.DropDownItems.Add(Me.RibbonButtonLayerSpegni)
        Me.RibbonButtonMenuLayer.DropDownItems.Add(Me.RibbonButtonLayerBlocca)
        Me.RibbonButtonMenuLayer.DropDownItems.Add(Me.RibbonButtonLayerOnTutti)
        Me.RibbonButtonMenuLayer.DropDownItems.Add(Me.RibbonButtonLayerSblTutti)
        Me.RibbonButtonMenuLayer.Image = CType(resources.GetObject("RibbonButtonMenuLayer.Image"), System.Drawing.Image)
        Me.RibbonButtonMenuLayer.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonMenuLayer.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonMenuLayer.SmallImage = CType(resources.GetObject("RibbonButtonMenuLayer.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonMenuLayer.Style = System.Windows.Forms.RibbonButtonStyle.DropDown
        Me.RibbonButtonMenuLayer.Text = "Modifica ..."
        Me.RibbonButtonLayerIsola.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonLayerIsola.Image = CType(resources.GetObject("RibbonButtonLayerIsola.Image"), System.Drawing.Image)
        Me.RibbonButtonLayerIsola.SmallImage = CType(resources.GetObject("RibbonButtonLayerIsola.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonLayerIsola.Text = "Isola i layer selezionati"
        Me.RibbonButtonLayerIsola.ToolTip = "Comando: LAYERISOLA"
        Me.RibbonButtonLayerIsola.ToolTipTitle = "Isola i layer selezionati"
        Me.RibbonButtonLayerSpegni.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonLayerSpegni.Image = CType(resources.GetObject("RibbonButtonLayerSpegni.Image"), System.Drawing.Image)
        Me.RibbonButtonLayerSpegni.SmallImage = CType(resources.GetObject("RibbonButtonLayerSpegni.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonLayerSpegni.Text = "Spegne i layer selezionati"
        Me.RibbonButtonLayerSpegni.ToolTip = "Comando: LAYERSPEGNI"
        Me.RibbonButtonLayerSpegni.ToolTipTitle = "Spegne i layer selezionati"
        Me.RibbonButtonLayerBlocca.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonLayerBlocca.Image = CType(resources.GetObject("RibbonButtonLayerBlocca.Image"), System.Drawing.Image)
        Me.RibbonButtonLayerBlocca.SmallImage = CType(resources.GetObject("RibbonButtonLayerBlocca.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonLayerBlocca.Text = "Blocca i layer selezionati"
        Me.RibbonButtonLayerBlocca.ToolTip = "Comando: LAYERBLOCCA"
        Me.RibbonButtonLayerBlocca.ToolTipTitle = "Blocca i layer selezionati"
        Me.RibbonButtonLayerOnTutti.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonLayerOnTutti.Image = CType(resources.GetObject("RibbonButtonLayerOnTutti.Image"), System.Drawing.Image)
        Me.RibbonButtonLayerOnTutti.SmallImage = CType(resources.GetObject("RibbonButtonLayerOnTutti.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonLayerOnTutti.Text = "Attiva tutti i layer"
        Me.RibbonButtonLayerOnTutti.ToolTip = "Comando: LAYERONTUTTI"
        Me.RibbonButtonLayerOnTutti.ToolTipTitle = "Attiva tutti i layer"
        Me.RibbonButtonLayerSblTutti.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonLayerSblTutti.Image = CType(resources.GetObject("RibbonButtonLayerSblTutti.Image"), System.Drawing.Image)
        Me.RibbonButtonLayerSblTutti.SmallImage = CType(resources.GetObject("RibbonButtonLayerSblTutti.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonLayerSblTutti.Text = "Sblocca tutti i layer"
        Me.RibbonButtonLayerSblTutti.ToolTip = "Comando: LAYERSBLTUTTI"
        Me.RibbonButtonLayerSblTutti.ToolTipTitle = "Sblocca tutti i layer"
        Me.RibbonPanelDB.ButtonMoreEnabled = False
        Me.RibbonPanelDB.ButtonMoreVisible = False
        Me.RibbonPanelDB.Items.Add(Me.RibbonButtonDataBase)
        Me.RibbonPanelDB.Text = "DB"
        Me.RibbonButtonDataBase.Image = CType(resources.GetObject("RibbonButtonDataBase.Image"), System.Drawing.Image)
        Me.RibbonButtonDataBase.SmallImage = CType(resources.GetObject("RibbonButtonDataBase.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonDataBase.Text = "Crea                         Data Base"
        Me.RibbonPostprocessing.ButtonMoreVisible = False
        Me.RibbonPostprocessing.Items.Add(Me.RibbonButtonPostprocessing)
        Me.RibbonPostprocessing.Text = "GPS"
        Me.RibbonButtonPostprocessing.Image = CType(resources.GetObject("RibbonButtonPostprocessing.Image"), System.Drawing.Image)
        Me.RibbonButtonPostprocessing.SmallImage = CType(resources.GetObject("RibbonButtonPostprocessing.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonPostprocessing.Text = "Post Processing"
        Me.RibbonPanelLingua.ButtonMoreVisible = False
        Me.RibbonPanelLingua.Items.Add(Me.RibbonButtonLingua)
        Me.RibbonPanelLingua.Text = "Lingua"
        Me.RibbonButtonLingua.DropDownItems.Add(Me.RibbonButtonInglese)
        Me.RibbonButtonLingua.DropDownItems.Add(Me.RibbonButtonItaliano)
        Me.RibbonButtonLingua.Image = CType(resources.GetObject("RibbonButtonLingua.Image"), System.Drawing.Image)
        Me.RibbonButtonLingua.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonLingua.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonLingua.SmallImage = CType(resources.GetObject("RibbonButtonLingua.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonLingua.Style = System.Windows.Forms.RibbonButtonStyle.DropDown
        Me.RibbonButtonLingua.Text = "Lingua"
        Me.RibbonButtonInglese.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonInglese.Image = CType(resources.GetObject("RibbonButtonInglese.Image"), System.Drawing.Image)
        Me.RibbonButtonInglese.SmallImage = CType(resources.GetObject("RibbonButtonInglese.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonInglese.Text = "English"
        Me.RibbonButtonItaliano.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonItaliano.Image = CType(resources.GetObject("RibbonButtonItaliano.Image"), System.Drawing.Image)
        Me.RibbonButtonItaliano.SmallImage = CType(resources.GetObject("RibbonButtonItaliano.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonItaliano.Text = "Italiano"
        Me.RibbonTabCAD.Panels.Add(Me.RibbonPanelCADDisegno)
        Me.RibbonTabCAD.Panels.Add(Me.RibbonPanelModifCAD)
        Me.RibbonTabCAD.Text = "CAD"
        Me.RibbonTabCAD.ToolTip = "Comandi di disegno e modifica delle entità CAD"
        Me.RibbonTabCAD.ToolTipImage = CType(resources.GetObject("RibbonTabCAD.ToolTipImage"), System.Drawing.Image)
        Me.RibbonTabCAD.ToolTipTitle = "Comandi CAD"
        Me.RibbonPanelCADDisegno.ButtonMoreVisible = False
        Me.RibbonPanelCADDisegno.Items.Add(Me.RibbonButtonDisLinea)
        Me.RibbonPanelCADDisegno.Items.Add(Me.RibbonButtonDisPoli)
        Me.RibbonPanelCADDisegno.Items.Add(Me.RibbonButtonDisCerch)
        Me.RibbonPanelCADDisegno.Items.Add(Me.RibbonButtonDisArco)
        Me.RibbonPanelCADDisegno.Items.Add(Me.RibbonButtonDisRett)
        Me.RibbonPanelCADDisegno.Items.Add(Me.RibbonButtonDisEllisse)
        Me.RibbonPanelCADDisegno.Items.Add(Me.RibbonButtonDisFaccia)
        Me.RibbonPanelCADDisegno.Items.Add(Me.RibbonButtonDisCampit)
        Me.RibbonPanelCADDisegno.Items.Add(Me.RibbonButtonDisPto)
        Me.RibbonPanelCADDisegno.Items.Add(Me.RibbonButtonDisPoligono)
        Me.RibbonPanelCADDisegno.Items.Add(Me.RibbonButtonDisBarb)
        Me.RibbonPanelCADDisegno.Items.Add(Me.RibbonButtonDisTXTmulti)
        Me.RibbonPanelCADDisegno.Items.Add(Me.RibbonButtonDisTXTdin)
        Me.RibbonPanelCADDisegno.Items.Add(Me.RibbonButtonCreaSerie)
        Me.RibbonPanelCADDisegno.Items.Add(Me.RibbonButtonImpBlocco)
        Me.RibbonPanelCADDisegno.Items.Add(Me.RibbonButtonCreaBlocco)
        Me.RibbonPanelCADDisegno.Text = "Disegna"
        Me.RibbonButtonDisLinea.Image = CType(resources.GetObject("RibbonButtonDisLinea.Image"), System.Drawing.Image)
        Me.RibbonButtonDisLinea.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonDisLinea.SmallImage = CType(resources.GetObject("RibbonButtonDisLinea.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonDisLinea.Text = "Linea"
        Me.RibbonButtonDisLinea.ToolTip = "Comando: LINEA"
        Me.RibbonButtonDisLinea.ToolTipTitle = "Linea tra 2 punti"
        Me.RibbonButtonDisPoli.Image = CType(resources.GetObject("RibbonButtonDisPoli.Image"), System.Drawing.Image)
        Me.RibbonButtonDisPoli.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonDisPoli.SmallImage = CType(resources.GetObject("RibbonButtonDisPoli.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonDisPoli.Text = "Polilinea"
        Me.RibbonButtonDisPoli.ToolTip = "Comando: POLILINEA"
        Me.RibbonButtonDisPoli.ToolTipTitle = "Disegna polilinea"
        Me.RibbonButtonDisCerch.DrawIconsBar = False
        Me.RibbonButtonDisCerch.DropDownItems.Add(Me.RibbonButtonCerch3P)
        Me.RibbonButtonDisCerch.DropDownItems.Add(Me.RibbonButtonCerch2P)
        Me.RibbonButtonDisCerch.DropDownItems.Add(Me.RibbonButtonCerchTTR)
        Me.RibbonButtonDisCerch.Image = CType(resources.GetObject("RibbonButtonDisCerch.Image"), System.Drawing.Image)
        Me.RibbonButtonDisCerch.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonDisCerch.SmallImage = CType(resources.GetObject("RibbonButtonDisCerch.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonDisCerch.Style = System.Windows.Forms.RibbonButtonStyle.SplitDropDown
        Me.RibbonButtonDisCerch.Text = "Cerchio"
        Me.RibbonButtonDisCerch.ToolTip = "Comando: CERCHIOCE"
        Me.RibbonButtonDisCerch.ToolTipTitle = "Cerchio centro e raggio"
        Me.RibbonButtonCerch3P.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonCerch3P.Image = CType(resources.GetObject("RibbonButtonCerch3P.Image"), System.Drawing.Image)
        Me.RibbonButtonCerch3P.SmallImage = CType(resources.GetObject("RibbonButtonCerch3P.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonCerch3P.Text = "Per 3 punti"
        Me.RibbonButtonCerch3P.ToolTip = "Comando: CERCHIO3P"
        Me.RibbonButtonCerch3P.ToolTipTitle = "Cerchio per 3 punti"
        Me.RibbonButtonCerch2P.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonCerch2P.Image = CType(resources.GetObject("RibbonButtonCerch2P.Image"), System.Drawing.Image)
        Me.RibbonButtonCerch2P.SmallImage = CType(resources.GetObject("RibbonButtonCerch2P.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonCerch2P.Text = "Per 2 punti"
        Me.RibbonButtonCerchTTR.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonCerchTTR.Image = CType(resources.GetObject("RibbonButtonCerchTTR.Image"), System.Drawing.Image)
        Me.RibbonButtonCerchTTR.SmallImage = CType(resources.GetObject("RibbonButtonCerchTTR.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonCerchTTR.Text = "Tangente, tangente e raggio"
        Me.RibbonButtonDisArco.DrawIconsBar = False
        Me.RibbonButtonDisArco.DropDownItems.Add(Me.RibbonButtonArcoCeRa)
        Me.RibbonButtonDisArco.DropDownItems.Add(Me.RibbonButtonArcoInFi)
        Me.RibbonButtonDisArco.Image = CType(resources.GetObject("RibbonButtonDisArco.Image"), System.Drawing.Image)
        Me.RibbonButtonDisArco.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonDisArco.SmallImage = CType(resources.GetObject("RibbonButtonDisArco.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonDisArco.Style = System.Windows.Forms.RibbonButtonStyle.SplitDropDown
        Me.RibbonButtonDisArco.Text = "Arco"
        Me.RibbonButtonDisArco.ToolTip = "Comando: ARCO3P"
        Me.RibbonButtonDisArco.ToolTipTitle = "Arco per 3 punti"
    End Sub


End Class

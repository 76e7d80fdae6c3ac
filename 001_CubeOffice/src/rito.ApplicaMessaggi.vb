Imports CubeADriver.CUtility
Imports System.IO
Imports AppShared
Imports LibrettoMisure
Imports DXF
Imports System.Text
Imports TriVinc
Imports Pregeo1060
Imports ThEditor
Imports Postprocessing
Imports CaratteristichePuntiGPS
Imports System.Drawing.Imaging
Imports MappeInternet
Imports ImgStore

Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm

    'traduzione stringhe
    Private Sub ApplicaMessaggi()
        ' This routine gives every ribbon item, orb menu entry, tool strip button and status label
        ' of the form its caption or tooltip from the message catalogue. Each line is one plain
        ' assignment and nothing is guarded, so every control named here must already exist. An
        ' assignment through a control that is still Nothing throws, and every line after it is
        ' skipped. Each text is rebuilt from the catalogue rather than added to the current value,
        ' so calling this again after a language change gives the same result as the first call.
        ' Any caption set elsewhere at run time is replaced. When one property is assigned more
        ' than once, the last assignment in this routine is the one that stays.
        Me.RibbonButtonSistemaRiferimento.Text = MsgLoader.GetMsg(2521)
        Me.RibbonButtonPredefinito.Text = MsgLoader.GetMsg(2522)
        Me.RibbonButtonSistemaLocale.Text = MsgLoader.GetMsg(2523)
        Me.RibbonOpzioni.Text = MsgLoader.GetMsg(40339)
        Me.RibbonButtonON.Text = MsgLoader.GetMsg(40340)
        Me.RibbonButtonOFF.Text = MsgLoader.GetMsg(40341)
        Me.RibbonButtonSchemaLibretto.Text = MsgLoader.GetMsg(40342)
        Me.RibbonButtontaslapuntitopo.Text = MsgLoader.GetMsg(2482)
        Me.RibbonButtonrototrasla2d3d.Text = MsgLoader.GetMsg(2483)
        Me.RibbonButtonEsportaFile.Text = MsgLoader.GetMsg(2428)
        Me.WarningLabel.Text = MsgLoader.GetMsg(2366)

        ' The "..." is appended in code, outside the catalogue, so it is the same in every
        ' language. It follows the Windows convention that an ellipsis marks a command needing
        ' more input before it acts. A catalogue entry for these ids must not carry its own
        ' ellipsis or it shows twice. Example: a catalogue text "Open" becomes "Open...". Because
        ' the suffix is added to a freshly fetched string each time, a second call does not
        ' produce "Open......".
        Me.RibbonOrbMenuItemNuovo.Text = MsgLoader.GetMsg(1) & "..." 'Nuovo
        Me.RibbonOrbMenuItemApri.Text = MsgLoader.GetMsg(2) & "..." 'Apri
        ' Save carries no ellipsis, unlike Save As and Save Copy below, so its catalogue entry is
        ' shown exactly as stored.
        Me.RibbonOrbMenuItemSalva.Text = MsgLoader.GetMsg(3) 'Salva
        Me.RibbonOrbMenuItemSalvaNome.Text = MsgLoader.GetMsg(6) & "..." 'Salva con nome        
        Me.RibbonOrbMenuItemSalvaCopia.Text = MsgLoader.GetMsg(7) & "..." 'Salva copia con nome    
        Me.RibbonOrbMenuItemRecenti.Text = MsgLoader.GetMsg(158) 'Progetti recenti
        Me.RibbonOrbMenuItemImporta.Text = MsgLoader.GetMsg(159)
        Me.RibbonOrbMenuItemEsporta.Text = MsgLoader.GetMsg(160)
        Me.RibbonOrbMenuItemImpostazioni.Text = MsgLoader.GetMsg(161) & "..." 'Impostazioni
        Me.RibbonOrbMenuItemImpostaStili.Text = MsgLoader.GetMsg(414)
        Me.RibbonOrbOptionButtonGuida.Text = MsgLoader.GetMsg(163) 'Guida
        Me.RibbonOrbOptionButtonConfig.Text = MsgLoader.GetMsg(164) 'Informazioni
        Me.RibbonOrbOptionButtonChiudi.Text = MsgLoader.GetMsg(165) 'Esci

        'TAB UNISCI
        'firsts buttons
        Me.RibbonButtonCubeA.Text = MsgLoader.GetMsg(34) 'Cube.A ...
        ' Caption 34, body 806 and title 533 are separate entries, so the caption and the tooltip
        ' heading of this button can be worded independently.
        Me.RibbonButtonCubeA.ToolTip = MsgLoader.GetMsg(806) 'Cube.A ...
        Me.RibbonButtonCubeA.ToolTipTitle = MsgLoader.GetMsg(533) 'cube.a
        Me.RibbonButtonRW5.Text = MsgLoader.GetMsg(35) 'RW5 Store ...
        ' The tooltip body, 36, and the title, 534, come from different runs of ids. The caption
        ' is 35.
        Me.RibbonButtonRW5.ToolTip = MsgLoader.GetMsg(36) 'Visualizza, stampa e converte file RW5
        Me.RibbonButtonRW5.ToolTipTitle = MsgLoader.GetMsg(534) 'RW5 Store

        Me.RibbonButtonGeoGis.Text = MsgLoader.GetMsg(38) 'GeoGIS ...
        Me.RibbonButtonGeoGis.ToolTip = MsgLoader.GetMsg(807) 'Importa i file dei database GeoGis
        Me.RibbonButtonGeoGis.ToolTipTitle = MsgLoader.GetMsg(535) 'GeoGIS

        Me.RibbonButtonNewLib.Text = MsgLoader.GetMsg(39) 'Libretto
        Me.RibbonButtonNewLib.ToolTip = MsgLoader.GetMsg(40) 'Crea un nuovo libretto
        Me.RibbonButtonNewLib.ToolTipTitle = MsgLoader.GetMsg(41) 'Libretto


        Me.RibbonButtonInsMappaWWW.Text = MsgLoader.GetMsg(13) 'Mappa
        Me.RibbonButtonInsMappaWWW.ToolTip = MsgLoader.GetMsg(42) 'Inserisce una mappa scaricata da Internet 
        Me.RibbonButtonInsMappaWWW.ToolTipTitle = MsgLoader.GetMsg(43) 'Mappa

        Me.RibbonButtonToAutoCAD.Text = MsgLoader.GetMsg(44) 'vai a CAD 2D
        Me.RibbonButtonToAutoCAD.ToolTip = MsgLoader.GetMsg(45) 'Vai all'ambiente di gestione contorni in ambiente CAD 2D
        Me.RibbonButtonToAutoCAD.ToolTipTitle = MsgLoader.GetMsg(46) 'Vai a CAD 2D

        Me.RibbonButtonStampa1.Text = MsgLoader.GetMsg(47) 'Vai a stampa
        Me.RibbonButtonStampa1.ToolTip = MsgLoader.GetMsg(48) 'Vai all'interfaccia di stampa
        Me.RibbonButtonStampa1.ToolTipTitle = MsgLoader.GetMsg(49) 'Vai a stampa

        ' The DXF export button's caption is assigned later from id 800, in the Home input/output
        ' group. This line and the next set only its tooltip.
        Me.RibbonButtonDxfOut.ToolTip = MsgLoader.GetMsg(415) 'Esporta il progetto corrente in formato DXF 
        Me.RibbonButtonDxfOut.ToolTipTitle = MsgLoader.GetMsg(416) 'esporta formato dxf

        ' The DXF import caption comes later from id 799. Only the tooltip is written here, with
        ' title 659, which is outside the 50s run of the body.
        Me.RibbonButtonDXFIn.ToolTip = MsgLoader.GetMsg(50) 'Importa un file di disegno CAD (formato DXF) al contorno attivo 
        Me.RibbonButtonDXFIn.ToolTipTitle = MsgLoader.GetMsg(659) 'dxf2d

        Me.RibbonButtonZoomLim.Text = MsgLoader.GetMsg(52) 'imposta area di lavoro
        Me.RibbonButtonZoomLim.ToolTip = MsgLoader.GetMsg(417) 'Imposta le dimensioni dell'area di lavoro attiva nel modello.
        Me.RibbonButtonZoomLim.ToolTipTitle = MsgLoader.GetMsg(418) 'imposta area di lavoro

        Me.RibbonButtonZoomFin.Text = MsgLoader.GetMsg(157) 'finestra zoom
        Me.RibbonButtonZoomFin.ToolTip = MsgLoader.GetMsg(53) 'Ridefinisce la visuale corrente su due screen point che vengono forniti dall'utente.
        Me.RibbonButtonZoomFin.ToolTipTitle = MsgLoader.GetMsg(54) 'zoom finestra

        Me.RibbonButtonZoomPto.Text = MsgLoader.GetMsg(55) 'punto zoom
        Me.RibbonButtonZoomPto.ToolTip = MsgLoader.GetMsg(56) 'Visualizza il modello con lo specificato centro e altezza visuale.
        Me.RibbonButtonZoomPto.ToolTipTitle = MsgLoader.GetMsg(57) 'Punto e zoom

        Me.RibbonButtonVistaFinZoom.Text = MsgLoader.GetMsg(58) 'vista fin zoom
        Me.RibbonButtonVistaFinZoom.ToolTip = MsgLoader.GetMsg(59) 'Visualizza l'intera area di visuale.
        Me.RibbonButtonVistaFinZoom.ToolTipTitle = MsgLoader.GetMsg(60) 'Vista fin zoom

        ' The Pregeo import button's caption is set later from id 801, in the view group. Only its
        ' tooltip is written here.
        Me.RibbonButtonImpPregeo1.ToolTip = MsgLoader.GetMsg(419) 'Importa un file di disegno in formato Pregeo 8.60.12 nel contorno attivo
        Me.RibbonButtonImpPregeo1.ToolTipTitle = MsgLoader.GetMsg(420) 'importa pregeo 8.6

        'TAB VISUALIZZA
        'zoom +
        Me.RibbonButtonZoomPiu.Text = MsgLoader.GetMsg(61) 'Zoom+
        Me.RibbonButtonZoomPiu.ToolTip = MsgLoader.GetMsg(62) 'Aumenta il fattore di zoom centrando nel punto riferimento.
        ' The caption and the tooltip heading share one id, so they cannot differ. The same holds
        ' for zoom minus, pan, isolate, switch off, lock, all on, unlock all and point creation
        ' below.
        Me.RibbonButtonZoomPiu.ToolTipTitle = MsgLoader.GetMsg(61) 'Zoom+

        'zoom -
        Me.RibbonButtonZoomMeno.Text = MsgLoader.GetMsg(64) 'zoom -
        Me.RibbonButtonZoomMeno.ToolTip = MsgLoader.GetMsg(65) 'Riduci il fattore di zoom centrando nel punto di riferimento.
        Me.RibbonButtonZoomMeno.ToolTipTitle = MsgLoader.GetMsg(64) 'zoom -

        'pan
        Me.RibbonButtonZoomPan.Text = MsgLoader.GetMsg(67) 'pan
        Me.RibbonButtonZoomPan.ToolTip = MsgLoader.GetMsg(68) 'Pan verticale/orizzontale
        Me.RibbonButtonZoomPan.ToolTipTitle = MsgLoader.GetMsg(67) 'pan

        'TAB HOME
        'GRUPPO CLIPBOARD    
        'copia
        Me.RibbonButtonCopia.Text = MsgLoader.GetMsg(70) 'copia
        Me.RibbonButtonCopia.ToolTip = MsgLoader.GetMsg(71) 'Copia le geometrie in memoria e vengono utilizzate per incollare a livello spazio carta oppure per altri moduli Cube Offce
        Me.RibbonButtonCopia.ToolTipTitle = MsgLoader.GetMsg(72) 'Copia
        Me.RibbonPanelClip.Text = MsgLoader.GetMsg(69)


        'GRUPPO LAYER
        'gestione
        Me.RibbonButtonGestLayer.Text = MsgLoader.GetMsg(76) 'Gestione
        Me.RibbonButtonGestLayer.ToolTip = MsgLoader.GetMsg(77) 'Apre la finestra gestione Layer
        Me.RibbonButtonGestLayer.ToolTipTitle = MsgLoader.GetMsg(78) 'Gestione Layer

        Me.RibbonButtonIncolla.Text = MsgLoader.GetMsg(73) 'incolla
        Me.RibbonButtonIncolla.ToolTip = MsgLoader.GetMsg(74) 'Incolla da appunti geometrie precedentemente copiate, cut oppure su progetto ambiente carta c2D
        Me.RibbonButtonIncolla.ToolTipTitle = MsgLoader.GetMsg(75) 'Incolla

        'layer da entità selezionata
        Me.RibbonButtonLayerDaEnt.Text = MsgLoader.GetMsg(79) 'riprendi layer su enità selezionata
        Me.RibbonButtonLayerDaEnt.ToolTip = MsgLoader.GetMsg(80) 'Assume il Layer della geometria selezionata nell'area di disegno con il quale ne definisce una corrispondenza
        Me.RibbonButtonLayerDaEnt.ToolTipTitle = MsgLoader.GetMsg(81) 'Riprendi layer su ent

        'sposta su layer corrente
        Me.RibbonButtonLayerSpostaSu.Text = MsgLoader.GetMsg(82) 'sposta su layer corrente
        Me.RibbonButtonLayerSpostaSu.ToolTip = MsgLoader.GetMsg(83) 'Sposta su Layer corrente le geometrie selezionate, annullando la definizione dei rispettivi layer di partenza
        Me.RibbonButtonLayerSpostaSu.ToolTipTitle = MsgLoader.GetMsg(84) 'Sposta su layer corrente

        'menu layer
        Me.RibbonButtonMenuLayer.Text = MsgLoader.GetMsg(85) 'menu layer

        'isola layer
        Me.RibbonButtonLayerIsola.Text = MsgLoader.GetMsg(86) 'Isola
        Me.RibbonButtonLayerIsola.ToolTip = MsgLoader.GetMsg(87) 'Isola solo i Layer delle entità selezionate
        Me.RibbonButtonLayerIsola.ToolTipTitle = MsgLoader.GetMsg(86) 'Isola

        'Spegni 
        Me.RibbonButtonLayerSpegni.Text = MsgLoader.GetMsg(89) 'Spegni
        Me.RibbonButtonLayerSpegni.ToolTip = MsgLoader.GetMsg(90) 'Spegni Layer delle entità selezionate
        Me.RibbonButtonLayerSpegni.ToolTipTitle = MsgLoader.GetMsg(89) 'Spegni

        'Blocca
        Me.RibbonButtonLayerBlocca.Text = MsgLoader.GetMsg(92) 'Blocca
        Me.RibbonButtonLayerBlocca.ToolTip = MsgLoader.GetMsg(93) 'Blocca i Layer delle entità selezionate
        Me.RibbonButtonLayerBlocca.ToolTipTitle = MsgLoader.GetMsg(92) 'Blocca

        'on tutti
        Me.RibbonButtonLayerOnTutti.Text = MsgLoader.GetMsg(95) 'On tutti
        Me.RibbonButtonLayerOnTutti.ToolTip = MsgLoader.GetMsg(96) 'Attiva tutti i Layer
        Me.RibbonButtonLayerOnTutti.ToolTipTitle = MsgLoader.GetMsg(95) 'On tutti

        'Sblocca tutti
        Me.RibbonButtonLayerSblTutti.Text = MsgLoader.GetMsg(98) 'Sblocca tutti
        Me.RibbonButtonLayerSblTutti.ToolTip = MsgLoader.GetMsg(99) 'Sblocca tutti i Layer.
        Me.RibbonButtonLayerSblTutti.ToolTipTitle = MsgLoader.GetMsg(98) 'Sblocca tutti

        'Ribbon Tab Input
        'lingua
        Me.RibbonPanelLingua.Text = MsgLoader.GetMsg(101) 'Lingua
        ' The language panel and the language button share id 101.
        Me.RibbonButtonLingua.Text = MsgLoader.GetMsg(101) 'Lingua

        Me.RibbonTabMisure.Text = MsgLoader.GetMsg(148) 'Misure
        Me.RibbonTabMisure.ToolTip = MsgLoader.GetMsg(153) 'Gestione Misure
        Me.RibbonTabMisure.ToolTipTitle = MsgLoader.GetMsg(88) 'Misure
        Me.RibbonTabTopografia.Text = MsgLoader.GetMsg(149) 'Punti
        Me.RibbonTabTopografia.ToolTip = MsgLoader.GetMsg(154) 'Gestione punti topografici
        Me.RibbonTabTopografia.ToolTipTitle = MsgLoader.GetMsg(63) 'Punti topografici
        Me.RibbonTabContorni.Text = MsgLoader.GetMsg(150) 'Contorni
        Me.RibbonTabContorni.ToolTip = MsgLoader.GetMsg(155) 'Gestione contorni EDM
        Me.RibbonTabContorni.ToolTipTitle = MsgLoader.GetMsg(66) 'Contorni
        Me.RibbonTabModelli3D.Text = MsgLoader.GetMsg(151) 'Modelli 3D
        Me.RibbonTabModelli3D.ToolTip = MsgLoader.GetMsg(156) 'Gestione modelli 3D
        Me.RibbonTabModelli3D.ToolTipTitle = MsgLoader.GetMsg(91) 'Modelli 3D

        ' The raster tab's ToolTip is assigned again in the raster block with id 94, so id 91 set
        ' here never stays. Id 91 is still live as the title of the 3D models tab just above. The
        ' title 97 is written again there with the same id.
        Me.RibbonTabRaster.ToolTip = MsgLoader.GetMsg(91) 'Modelli 3D
        Me.RibbonTabRaster.ToolTipTitle = MsgLoader.GetMsg(97) 'Raster file gestion

        ' The tab's tooltip and title set here are overwritten further down in the Pregeo block
        ' with ids 928 and 929. Only those later texts reach the user, so changing ids 100 or 421
        ' alone has no visible effect on this tab.
        Me.RibbonTabPregeo.ToolTip = MsgLoader.GetMsg(100)
        Me.RibbonTabPregeo.ToolTipTitle = MsgLoader.GetMsg(421) 'Pregeo

        'TAB HOME
        'GRUPPO PROGETTO
        'nuovo
        Me.RibbonButtonNuovo.ToolTip = MsgLoader.GetMsg(206) 'Crea nuovo progetto
        ' The project buttons New, Open, Save, Undo, Print, Help and Video receive only ToolTip
        ' and ToolTipTitle here. No line in this routine writes their Text, so whatever caption
        ' they show is never changed by a language switch.
        Me.RibbonButtonNuovo.ToolTipTitle = MsgLoader.GetMsg(207) 'Nuovo
        'apri
        Me.RibbonButtonApri.ToolTip = MsgLoader.GetMsg(208) 'Apri progetto esistente
        Me.RibbonButtonApri.ToolTipTitle = MsgLoader.GetMsg(209) 'Apri
        'salva
        Me.RibbonButtonSalva.ToolTip = MsgLoader.GetMsg(210) 'Salva progetto in uso
        Me.RibbonButtonSalva.ToolTipTitle = MsgLoader.GetMsg(211) 'Salva
        'undo
        Me.RibbonButtonUndo.ToolTip = MsgLoader.GetMsg(212) 'Ripristina l'ultima azione
        Me.RibbonButtonUndo.ToolTipTitle = MsgLoader.GetMsg(213) 'Undo
        'stampa
        Me.RibbonButtonStampa.ToolTip = MsgLoader.GetMsg(214) 'Stampa in scala
        Me.RibbonButtonStampa.ToolTipTitle = MsgLoader.GetMsg(215) 'Stampa

        'help
        Me.RibbonButtonHelp.ToolTip = MsgLoader.GetMsg(216) 'Apri l'Help di Cube Offce in formato pdf
        Me.RibbonButtonHelp.ToolTipTitle = MsgLoader.GetMsg(217) 'Help

        'video
        Me.RibbonButtonVideo.ToolTip = MsgLoader.GetMsg(218) 'Apri i video dimostrativi
        Me.RibbonButtonVideo.ToolTipTitle = MsgLoader.GetMsg(219) 'Video tutorial

        'VARIE DESTINAZIONI
        'serve per tradurre comando cad automatico e layer e visualizzo ambiente carta 
        Me.TabProgetto.Text = MsgLoader.GetMsg(422)
        Me.TabProgetto.ToolTipText = MsgLoader.GetMsg(423)
        ' The caption of this tab is assigned later from id 797 in the ribbon Home section. Here
        ' only its tooltip is set.
        Me.RibbonTabInizio.ToolTip = MsgLoader.GetMsg(32) 'tab modifica
        Me.RibbonTabInizio.ToolTipTitle = MsgLoader.GetMsg(33) 'Modifica
        ' lase ribbon cad
        Me.RibbonTabCAD.ToolTip = MsgLoader.GetMsg(103) 'Tab gestione contorni in CAD
        Me.RibbonTabCAD.ToolTipTitle = MsgLoader.GetMsg(104) 'CAD 2D


        '--------------------------------------------------------------------------------
        '-----IMPORTA E ESPORTAFILE-----------------------------------------------------
        '--------------------------------------------------------------------------------
        'IMPORTA PUNTI

        Me.RibbonSeparator2.Text = MsgLoader.GetMsg(532) 'import
        '-----------------------CubeA

        Me.RibbonButtonImportaCubeA.Text = MsgLoader.GetMsg(808) 'Importa Cube.A 

        '------------------------------Importa RW5
        Me.RibbonButtonImportaRW5.Text = MsgLoader.GetMsg(809) 'Importa file RW5
        '------------------------------Importa geoGIS
        Me.RibbonButtonImportaGeoGis.Text = MsgLoader.GetMsg(810) 'importa file GEOGIS

        'Punti topografici

        Me.RibbonButtonImpTHP.Text = MsgLoader.GetMsg(536) 'punti topografici
        Me.RibbonButtonImpDXF.Text = MsgLoader.GetMsg(537) 'DXF
        Me.RibbonButtonImpPregeo.Text = MsgLoader.GetMsg(538) 'Pregeo
        Me.RibbonButtonImpEMP.Text = MsgLoader.GetMsg(539) 'empolis
        Me.RibbonButtonImpASCII.Text = MsgLoader.GetMsg(540) 'ASCII
        Me.RibbonButtonMappaWWW.Text = MsgLoader.GetMsg(541) 'MAPPA
        Me.RibbonButtonImpGIS.Text = MsgLoader.GetMsg(542) 'GIS
        ' Id 543 is reused later for the Shape export caption. Import and export Shape always read
        ' the same.
        Me.RibbonButtonImpShape.Text = MsgLoader.GetMsg(543) 'Shape
        Me.RibbonButtonImpCXF.Text = MsgLoader.GetMsg(544) 'cxf
        'ESPORTAFILE            
        Me.RibbonSeparator3.Text = MsgLoader.GetMsg(545) 'ESPORTAFILE 
        ' Import and export DXF share id 537, so one catalogue entry labels both buttons.
        Me.RibbonButtonExpDXF.Text = MsgLoader.GetMsg(537) 'DXF
        Me.RibbonButtonExpASCII.Text = MsgLoader.GetMsg(546) 'ESPORTAFILE 
        Me.RibbonButtonExpBMP.Text = MsgLoader.GetMsg(547) 'Esporta immagine 

        '--------------------------------------------------------------------------------
        '--------------------------------------------------------------------------------

        '------------------------------------------------------------------------------------------------
        'aggiunto 3 bottoni

        Me.RibbonSeparator4.Text = MsgLoader.GetMsg(548) 'Editor
        Me.RibbonButtonEditTipoLinea.Text = MsgLoader.GetMsg(549) 'tipo di linea
        Me.RibbonButtonEditCampit.Text = MsgLoader.GetMsg(550) 'campiture
        Me.RibbonButtonEditSimbPto.Text = MsgLoader.GetMsg(551) 'simboli punto

        '------------------------------------------------------------------------------------------------
        'aggiunto 2 bottoni

        Me.RibbonButtonStileStampa.Text = MsgLoader.GetMsg(552) 'stile stampa
        Me.RibbonButtonStileQuote.Text = MsgLoader.GetMsg(553) 'stile quote
        '-------------------------------------------------------------------------------------------
        'barra disegno
        'linea
        Me.RibbonButtonDisLinea.Text = MsgLoader.GetMsg(168) 'Linea
        Me.RibbonButtonDisLinea.ToolTip = MsgLoader.GetMsg(169) 'Disegna una linea
        Me.RibbonButtonDisLinea.ToolTipTitle = MsgLoader.GetMsg(170) 'Linea

        'polilinea
        Me.RibbonButtonDisPoli.Text = MsgLoader.GetMsg(171) 'Polilinea
        Me.RibbonButtonDisPoli.ToolTip = MsgLoader.GetMsg(172) 'Disegna un oggetto polilinea
        Me.RibbonButtonDisPoli.ToolTipTitle = MsgLoader.GetMsg(173) 'Polilinea

        'cerchio
        Me.RibbonButtonDisCerch.Text = MsgLoader.GetMsg(174) 'Cerchio ...
        ' The same tooltip, id 175, is written again to this button in the drawing bar block. That
        ' later write is the one in effect.
        Me.RibbonButtonDisCerch.ToolTip = MsgLoader.GetMsg(175) 'Crea una circonferenza a seconda del tipo di disegno selezionato
        Me.RibbonButtonDisCerch.ToolTipTitle = MsgLoader.GetMsg(176) 'Cerchio
        'TAB STRUMENTI
        'snap
        Me.LblStrumSnap.Text = MsgLoader.GetMsg(125) 'SNAP
        'PRINC
        Me.LblStrumPrinc.Text = MsgLoader.GetMsg(126) '<<PRINC>>

        Me.BtnStrumReset.Text = MsgLoader.GetMsg(556) 'Reset layer snap
        Me.BtnStrumAnnulla.Text = MsgLoader.GetMsg(127) 'Annulla selezione

        ' The orbit button's caption is set here. Its tooltip is assigned in the 3D bar block
        ' below from ids 106 and 557.
        Me.btnOrbita3D.Text = MsgLoader.GetMsg(105) 'Orbita
        Me.BtnViste3D.Text = MsgLoader.GetMsg(108) 'Viste predefinite


        ' A tool strip item has a single ToolTipText string, so the ribbon's pair of title and
        ' body is rebuilt as two lines joined by vbCrLf. The first id is the heading line and the
        ' second is the description. + joins them as text only while GetMsg returns String. &
        ' would convert any operand and is what the ellipsis suffixes use.
        Me.btnPianta.ToolTipText = MsgLoader.GetMsg(558) + vbCrLf + MsgLoader.GetMsg(559) 'area di ingombro del modello 3D

        Me.LblIstruz.Text = MsgLoader.GetMsg(124) 'finestra input testuale comandi
        ' The ortho label's tooltip is set in the status bar block below from id 239. The caption
        ' id 237 and that id are not adjacent.
        Me.LblOrto.Text = MsgLoader.GetMsg(237)
        ' The tooltip for this label comes later from id 242.
        Me.lblSpessVideo.Text = MsgLoader.GetMsg(243) 'Spessore 
        ' The tooltip for this label comes later from id 245, the entry after this caption's id.
        Me.lblOpParam.Text = MsgLoader.GetMsg(244) 'stile quote

        ' This drop-down's tooltip is set near the end of the status bar block from id 247.
        Me.ToolStripDropDownButtonBarre.Text = MsgLoader.GetMsg(246) 'Quadro comandi
        Me.lbl_scala_tit.Text = MsgLoader.GetMsg(272) 'scala:

        ' The plan button's tooltip was set further up from ids 558 and 559. This line sets only
        ' its caption.
        Me.btnPianta.Text = MsgLoader.GetMsg(560) 'pianta
        Me.btnV3D.Text = MsgLoader.GetMsg(561) 'vista 3D
        ' Id 561 is both the caption and the first tooltip line, so the heading always matches the
        ' button text.
        Me.btnV3D.ToolTipText = MsgLoader.GetMsg(561) + vbCrLf + MsgLoader.GetMsg(562) '562    3D        Abilita o disabilita la modalità assonometrica      
        ' The split-window buttons get only a one-line tooltip. No line in this routine sets their
        ' caption.
        Me.btnFinVert.ToolTipText = MsgLoader.GetMsg(563) '563    Finestra verticale   
        Me.btnFinOriz.ToolTipText = MsgLoader.GetMsg(564) '564    Finestra orizzontale  
        Me.btnSelezione3D.Text = MsgLoader.GetMsg(565) 'Selezione elimina tracce
        '--------------------------------------------------------------------------------
        'labels barra disegno CAD

        Me.RibbonButtonDisArco.Text = MsgLoader.GetMsg(182) 'arco
        Me.RibbonButtonDisRett.Text = MsgLoader.GetMsg(187) 'rettangolo
        Me.RibbonButtonDisEllisse.Text = MsgLoader.GetMsg(190) 'ellisse
        Me.RibbonButtonDisFaccia.Text = MsgLoader.GetMsg(193) 'faccia 3D
        Me.RibbonButtonDisCampit.Text = MsgLoader.GetMsg(197) 'campitura
        Me.RibbonPanelCADDisegno.Text = MsgLoader.GetMsg(196) 'Strumenti
        Me.RibbonButtonDisPto.Text = MsgLoader.GetMsg(200) 'Punto
        Me.RibbonButtonDisPoligono.Text = MsgLoader.GetMsg(203) 'poligono
        Me.RibbonButtonDisTXTdin.Text = MsgLoader.GetMsg(226) 'Testo dinamico
        Me.RibbonButtonDisBarb.Text = MsgLoader.GetMsg(220) 'Simbolo grafico
        Me.RibbonButtonCreaSerie.Text = MsgLoader.GetMsg(229) 'crea serie
        Me.RibbonButtonImpBlocco.Text = MsgLoader.GetMsg(232) 'Inserisci simbolo
        Me.RibbonButtonCreaBlocco.Text = MsgLoader.GetMsg(254) 'Crea simbolo da selezione

        Me.RibbonButtonCanc.Text = MsgLoader.GetMsg(257) 'cancella
        Me.RibbonButtonCADSposta.Text = MsgLoader.GetMsg(260) 'sposta
        Me.RibbonButtonCADCopia.Text = MsgLoader.GetMsg(263) 'copia
        Me.RibbonButtonCADRuota.Text = MsgLoader.GetMsg(266) 'ruota
        Me.RibbonButtonCADspecchio.Text = MsgLoader.GetMsg(269) 'specchia
        Me.RibbonButtonCADscala.Text = MsgLoader.GetMsg(568) 'scala
        Me.RibbonButtonCADallinea.Text = MsgLoader.GetMsg(275) 'allinea
        Me.RibbonButtonCADRacc.Text = MsgLoader.GetMsg(278) 'Raccorda
        Me.RibbonButtonCADCima.Text = MsgLoader.GetMsg(281) 'cima
        Me.RibbonButtonCADTaglia.Text = MsgLoader.GetMsg(287) 'taglia
        ' Id 290 captions three panels: this one, RibbonPanelModifCAD and RibbonPanelModifRaster.
        ' This panel is also set again with it in the contour block. Changing the catalogue entry
        ' for 290 renames all three panels at once.
        Me.RibbonPanelModifCont.Text = MsgLoader.GetMsg(290) 'modifica tracciamento 
        Me.RibbonButtonCADEstendi.Text = MsgLoader.GetMsg(291) 'allunga
        Me.RibbonButtonCADSpezza.Text = MsgLoader.GetMsg(294) 'rompi
        Me.RibbonButtonCADEsplodi.Text = MsgLoader.GetMsg(297) 'disgrega
        Me.RibbonPanelModifCAD.Text = MsgLoader.GetMsg(290) 'modifica tracciamento 
        Me.RibbonButtonCADRaggrupa.Text = MsgLoader.GetMsg(300) 'gruppo
        Me.RibbonButtonCADSepara.Text = MsgLoader.GetMsg(303) 'separa
        Me.RibbonButtonCADProp.Text = MsgLoader.GetMsg(306) 'proprietà
        Me.RibbonButtonCopiaProp.Text = MsgLoader.GetMsg(309) 'copia proprietà

        Me.RibbonButtonOrdineDis.Text = MsgLoader.GetMsg(312) 'Ordine

        '--------------------------------------------------------------------------------
        'MODIFICA POLILINEE CAD

        Me.RibbonButtonEditPoli.Text = MsgLoader.GetMsg(317) 'modifica polilinee 
        ' The distance caption is assigned again with the same id 335 in the measurements block
        ' further down. Only the later write stays, so a change of id has to be made in both
        ' places or this line has no effect.
        Me.RibbonButtonMisDist.Text = MsgLoader.GetMsg(335)
        ' The angle caption is assigned again with id 339 further down. Both writes must agree, or
        ' the later one silently replaces this one.
        Me.RibbonButtonMisAng.Text = MsgLoader.GetMsg(339)

        'MISURE
        Me.RibbonPanelMisura.Text = MsgLoader.GetMsg(329) 'Misure:
        Me.RibbonButtonListEnt.Text = MsgLoader.GetMsg(348) 'lista entità

        Me.RibbonButtonListEnt.ToolTip = MsgLoader.GetMsg(349) 'Lista proprietà
        Me.RibbonButtonListEnt.ToolTipTitle = MsgLoader.GetMsg(350) 'Lista entità
        '--------------------------------------------------------------------------------
        Me.RibbonPanelCalcoli.Text = MsgLoader.GetMsg(330) 'Calcoli:

        'quotature
        Me.RibbonPanelQuotature.Text = MsgLoader.GetMsg(331) 'Quotature:
        Me.RibbonButtonPropQuotatura.Text = MsgLoader.GetMsg(351) 'proprietà quotatura
        Me.RibbonButtonPropQuotatura.ToolTip = MsgLoader.GetMsg(352) 'Proprietà quotature:
        Me.RibbonButtonPropQuotatura.ToolTipTitle = MsgLoader.GetMsg(353) 'proprietà quotatura

        'quota orizzontale
        Me.RibbonButtonQTOrizz.Text = MsgLoader.GetMsg(354) 'Orizzontale
        Me.RibbonButtonQTOrizz.ToolTip = MsgLoader.GetMsg(355) 'Misura la distanza orizzontale fra le proiezioni dei punti scelti, in piano, su un assegnato asse
        Me.RibbonButtonQTOrizz.ToolTipTitle = MsgLoader.GetMsg(356) 'quota orizzontale

        'quota verticale
        Me.RibbonButtonQTVert.Text = MsgLoader.GetMsg(357) 'Verticale
        Me.RibbonButtonQTVert.ToolTip = MsgLoader.GetMsg(358) 'Misura la distanza verticale fra le proiezioni dei punti scelti, in piano, su un asse perpendicolare ad un assegnato
        Me.RibbonButtonQTVert.ToolTipTitle = MsgLoader.GetMsg(359) 'quota verticale

        'quota allineata
        Me.RibbonButtonQtSelvabex.Text = MsgLoader.GetMsg(360) 'Allineata
        Me.RibbonButtonQtSelvabex.ToolTip = MsgLoader.GetMsg(361) 'Misura la distanza fra due punti, in piano, e la visualizza su un asse parallelo.
        Me.RibbonButtonQtSelvabex.ToolTipTitle = MsgLoader.GetMsg(362) 'quota allineata 

        'quota curvimetrica
        Me.RibbonButtonQtCurve.Text = MsgLoader.GetMsg(363) 'Curvimetrica
        Me.RibbonButtonQtCurve.ToolTip = MsgLoader.GetMsg(364) 'Misura la distanza lungo un percorso definito da 3 o più punti scelti in piano 
        Me.RibbonButtonQtCurve.ToolTipTitle = MsgLoader.GetMsg(365) 'quota curvimetrica 

        'quota altimetria
        Me.RibbonButtonQtAltimetrie.Text = MsgLoader.GetMsg(366) 'Altimetria
        Me.RibbonButtonQtAltimetrie.ToolTip = MsgLoader.GetMsg(367) 'Misura e visualizza in quota una catena di punti
        Me.RibbonButtonQtAltimetrie.ToolTipTitle = MsgLoader.GetMsg(368) 'quota altimetria

        'Menu
        'quota aggiunta
        Me.RibbonButtonQtAgg.Text = MsgLoader.GetMsg(370) 'Aggiunta

        '--------------------------------------------------------------------------------
        Me.RibbonButtonNewPtoTopo.Text = MsgLoader.GetMsg(1) 'nuovo
        'cogo punti
        Me.RibbonButtonCogoPti.Text = MsgLoader.GetMsg(375) 'creazione punti
        Me.RibbonButtonCogoPti.ToolTip = MsgLoader.GetMsg(376) 'Creazione punti
        Me.RibbonButtonCogoPti.ToolTipTitle = MsgLoader.GetMsg(375) 'creazione punti
        'punto medio
        Me.RibbonButtonCOGO_Medio.Text = MsgLoader.GetMsg(377) 'mezzeria        
        'punto intersezione
        Me.RibbonButtonCOGO_Inter.Text = MsgLoader.GetMsg(378) 'intersezione
        'punto proiezione
        Me.RibbonButtonCOGO_Proiez.Text = MsgLoader.GetMsg(379) 'proiezione     
        '4  punti a rettangolo
        Me.RibbonButtonCOGO_4rett.Text = MsgLoader.GetMsg(380) 'punto rettangolo        
        'punto prolungamento
        Me.RibbonButtonCOGO_prolung.Text = MsgLoader.GetMsg(381) 'prolungata lineare
        'punto squadro
        Me.RibbonButtonCOGO_Squadro.Text = MsgLoader.GetMsg(382) 'allineato
        'punto irraggiamento
        Me.RibbonButtonCOGO_Irraggiam.Text = MsgLoader.GetMsg(383) 'punti irraggiati      
        'svilippo arco
        Me.RibbonButtonCOGO_SvilArc.Text = MsgLoader.GetMsg(384) 'Arco equidist pendenza    
        'picchetta curva
        Me.RibbonButtonCOGO_PicchCurva.Text = MsgLoader.GetMsg(385) 'Classica/spezzata        
        'intersezione con pendenza
        Me.RibbonButtonCOGO_IntPend.Text = MsgLoader.GetMsg(386) 'Da punto/pendenza        
        'feto creazione punti
        Me.RibbonButtonPtiCaratt.Text = MsgLoader.GetMsg(387) 'Fetó
        Me.RibbonButtonPtiCaratt.ToolTip = MsgLoader.GetMsg(388) ' Feto
        Me.RibbonButtonPtiCaratt.ToolTipTitle = MsgLoader.GetMsg(389) 'Feto

        '-----------------Gruppo punti topografici
        Me.RibbonButtonPropPtiTopo.Text = MsgLoader.GetMsg(390) 'proprietà puntI
        Me.RibbonButtonPropPtiTopo.ToolTip = MsgLoader.GetMsg(391)
        Me.RibbonButtonPropPtiTopo.ToolTipTitle = MsgLoader.GetMsg(392)
        Me.RibbonPanelPuntiTopo.Text = MsgLoader.GetMsg(253)
        'archivio punti
        Me.RibbonButtonTabPtiTopo.Text = MsgLoader.GetMsg(393) 'elenco punti
        Me.RibbonButtonTabPtiTopo.ToolTip = MsgLoader.GetMsg(394)
        Me.RibbonButtonTabPtiTopo.ToolTipTitle = MsgLoader.GetMsg(395)
        'editaa simbolo
        Me.RibbonButtonEditSimb.Text = MsgLoader.GetMsg(396) 'edita simbolo
        Me.RibbonButtonEditSimb.ToolTip = MsgLoader.GetMsg(397)
        Me.RibbonButtonEditSimb.ToolTipTitle = MsgLoader.GetMsg(398)
        'rinumera punti
        Me.RibbonButtonRinPti.Text = MsgLoader.GetMsg(399) 'rinumera punti
        Me.RibbonButtonRinPti.ToolTip = MsgLoader.GetMsg(400)
        Me.RibbonButtonRinPti.ToolTipTitle = MsgLoader.GetMsg(402)
        'propietà per testo
        Me.RibbonButtonPropByTxt.Text = MsgLoader.GetMsg(403) 'proprietà per testo
        Me.RibbonButtonPropByTxt.ToolTip = MsgLoader.GetMsg(404)
        ' The heading id 402 is the same as RibbonButtonRinPti's title just above, so both buttons
        ' show the same tooltip heading.
        Me.RibbonButtonPropByTxt.ToolTipTitle = MsgLoader.GetMsg(402)
        'offsettsore
        Me.RibbonButtonOffSetTxtTopo.Text = MsgLoader.GetMsg(406) 'offset Testi
        Me.RibbonButtonOffSetTxtTopo.ToolTip = MsgLoader.GetMsg(407)
        Me.RibbonButtonOffSetTxtTopo.ToolTipTitle = MsgLoader.GetMsg(408)
        'associa
        Me.RibbonButtonAssocia.Text = MsgLoader.GetMsg(409) 'associa punti
        Me.RibbonButtonAssocia.ToolTip = MsgLoader.GetMsg(410)
        Me.RibbonButtonAssocia.ToolTipTitle = MsgLoader.GetMsg(411)
        'associa ad un simbolo
        Me.RibbonButtonAssBlocco.Text = MsgLoader.GetMsg(412) 'associa ad un simbolo
        'associa img amb
        Me.RibbonButtonAssImg.Text = MsgLoader.GetMsg(413) 'associa img amb
        '--------------------------------------------------------------------------------
        'contorni
        Me.RibbonButtonContPart.Text = MsgLoader.GetMsg(569) 'particellare
        Me.RibbonButtonContPart.ToolTip = MsgLoader.GetMsg(1027) 'particellare
        Me.RibbonButtonContPart.ToolTipTitle = MsgLoader.GetMsg(1029) 'contorni

        Me.RibbonButtonContFabb.Text = MsgLoader.GetMsg(570) 'fabbricati
        Me.RibbonButtonContFabb.ToolTip = MsgLoader.GetMsg(1030) 'fabbricati
        Me.RibbonButtonContFabb.ToolTipTitle = MsgLoader.GetMsg(1032) 'contorni

        Me.RibbonButtonContAI.Text = MsgLoader.GetMsg(571) 'aree intermedie    
        Me.RibbonButtonContAI.ToolTip = MsgLoader.GetMsg(1033) 'aree intermedie
        Me.RibbonButtonContAI.ToolTipTitle = MsgLoader.GetMsg(1034) 'contorni

        '--------------------------------
        Me.RibbonPanelContEDM.Text = MsgLoader.GetMsg(572) 'EDM
        Me.RibbonButtonContH2O.Text = MsgLoader.GetMsg(573) 'idrografico
        Me.RibbonButtonContH2O.ToolTip = MsgLoader.GetMsg(1036) 'idrografico
        Me.RibbonButtonContH2O.ToolTipTitle = MsgLoader.GetMsg(1038) 'contorni

        Me.RibbonButtonContStrad.Text = MsgLoader.GetMsg(574) 'stradale
        Me.RibbonButtonContStrad.ToolTip = MsgLoader.GetMsg(1040) 'stradale
        Me.RibbonButtonContStrad.ToolTipTitle = MsgLoader.GetMsg(1041) 'contorni

        Me.RibbonButtonDTMVinc.Text = MsgLoader.GetMsg(575) 'libero Vincolato   
        ' Id 844 is reused as the tooltip body of RibbonButtonDTMVinc1 in the DTM menu, while the
        ' two titles come from different ids, 2478 and 846.
        Me.RibbonButtonDTMVinc.ToolTip = MsgLoader.GetMsg(844) '2.5D libero Vincolato 
        Me.RibbonButtonDTMVinc.ToolTipTitle = MsgLoader.GetMsg(2478) '2.5D libero Vincolato
        Me.RibbonButtonDTMEscl.Text = MsgLoader.GetMsg(576) 'Escludi punto sorgente:

        '------------------------------------
        'proprieta contorno
        Me.RibbonButtonPropCont.Text = MsgLoader.GetMsg(137) 'proprietà
        Me.RibbonButtonPropCont.ToolTip = MsgLoader.GetMsg(1042) 'proprietà contorno
        Me.RibbonButtonPropCont.ToolTipTitle = MsgLoader.GetMsg(1044) 'contorni

        ' Id 257 also captions the CAD delete button, so the contour and CAD delete buttons always
        ' share wording.
        Me.RibbonButtonCancCont.Text = MsgLoader.GetMsg(257) 'cancella
        Me.RibbonButtonCancCont.ToolTip = MsgLoader.GetMsg(1045) 'cancella contorno
        Me.RibbonButtonCancCont.ToolTipTitle = MsgLoader.GetMsg(1047) 'contorni


        Me.RibbonButtonInserPtoCont.Text = MsgLoader.GetMsg(577) 'inserisci punto 
        Me.RibbonButtonInserPtoCont.ToolTip = MsgLoader.GetMsg(1048) 'inserisci punto
        Me.RibbonButtonInserPtoCont.ToolTipTitle = MsgLoader.GetMsg(1050) 'contorni

        Me.RibbonButtonElimPtoCont.Text = MsgLoader.GetMsg(578) 'elimina punto tracc     
        Me.RibbonButtonElimPtoCont.ToolTip = MsgLoader.GetMsg(1051) 'rimuovi punto
        Me.RibbonButtonElimPtoCont.ToolTipTitle = MsgLoader.GetMsg(1053) 'contorni

        Me.RibbonButtonAggSeriePtiCont.Text = MsgLoader.GetMsg(579) 'aggiungi punti
        Me.RibbonButtonAggSeriePtiCont.ToolTip = MsgLoader.GetMsg(1054) 'aggiungi punti
        Me.RibbonButtonAggSeriePtiCont.ToolTipTitle = MsgLoader.GetMsg(1056) 'contorni

        ' This is the second write of id 290 to this panel. It is the one that stays, so the
        ' earlier write only matters if this line is removed.
        Me.RibbonPanelModifCont.Text = MsgLoader.GetMsg(290) 'modifica tracciamento

        Me.RibbonButtonDividiCont.Text = MsgLoader.GetMsg(580) 'dividi contorno
        Me.RibbonButtonDividiCont.ToolTip = MsgLoader.GetMsg(1057) 'dividi contorno
        Me.RibbonButtonDividiCont.ToolTipTitle = MsgLoader.GetMsg(1059) 'contorni
        'particella finita
        '-------------------------------------------------
        Me.RibbonButtonModTrattoCont.Text = MsgLoader.GetMsg(581) 'Taglia con particella finita:
        'taglia e chiudi
        '------------------------------------------------
        'elabora dtm menu
        Me.RibbonButtonElabDTM.Text = MsgLoader.GetMsg(582) 'Elabora D.T.M.
        Me.RibbonButtonElabDTM.ToolTip = MsgLoader.GetMsg(842) 'Riconostruzine modello digitale del terreno 
        Me.RibbonButtonElabDTM.ToolTipTitle = MsgLoader.GetMsg(843) 'Elabora D.T.M.

        Me.RibbonButtonDTMVinc1.Text = MsgLoader.GetMsg(583) 'Libero Vincolato  
        ' The body repeats id 844 from RibbonButtonDTMVinc above, so both buttons describe
        ' themselves identically.
        Me.RibbonButtonDTMVinc1.ToolTip = MsgLoader.GetMsg(844) 'Libero Vincolato
        Me.RibbonButtonDTMVinc1.ToolTipTitle = MsgLoader.GetMsg(846) 'Elabora D.T.M.

        Me.RibbonButtonDTMEscl1.Text = MsgLoader.GetMsg(584) 'Escludi punto sorgente   
        Me.RibbonButtonDTMEscl1.ToolTip = MsgLoader.GetMsg(847) 'Escludi punto sorgente
        Me.RibbonButtonDTMEscl1.ToolTipTitle = MsgLoader.GetMsg(848) 'Elabora D.T.M.

        Me.RibbonButtonDTMInvert.Text = MsgLoader.GetMsg(585) 'Elimina elaborazione DTM
        Me.RibbonButtonDTMInvert.ToolTip = MsgLoader.GetMsg(850) 'Elimina elaborazione DTM
        Me.RibbonButtonDTMInvert.ToolTipTitle = MsgLoader.GetMsg(851) 'Elabora D.T.M.

        Me.RibbonButtonDTMGoogle.Text = MsgLoader.GetMsg(586) 'Google Earth
        Me.RibbonButtonDTMGoogle.ToolTip = MsgLoader.GetMsg(852) 'Google Earth
        Me.RibbonButtonDTMGoogle.ToolTipTitle = MsgLoader.GetMsg(853) 'Elabora D.T.M.

        'curve livello n
        Me.RibbonPanelCurveLiv.Text = MsgLoader.GetMsg(854) 'Curve di livello
        Me.RibbonButtonPoliCurve.Text = MsgLoader.GetMsg(587) 'Da polilinee       
        Me.RibbonButtonPoliCurve.ToolTip = MsgLoader.GetMsg(855)
        Me.RibbonButtonPoliCurve.ToolTipTitle = MsgLoader.GetMsg(856)

        Me.RibbonButtonCurvePoli.Text = MsgLoader.GetMsg(857) 'Calcola e crea curve     
        Me.RibbonButtonCurvePoli.ToolTip = MsgLoader.GetMsg(922) '(in poll.)
        Me.RibbonButtonCurvePoli.ToolTipTitle = MsgLoader.GetMsg(858)

        Me.RibbonButtonCurveSpline.Text = MsgLoader.GetMsg(859) 'Calcola e crea curve     
        Me.RibbonButtonCurveSpline.ToolTip = MsgLoader.GetMsg(924) '(in polil. splinffate)
        Me.RibbonButtonCurveSpline.ToolTipTitle = MsgLoader.GetMsg(926)

        '-----------------------------------------------------------------------------------------
        'raster
        Me.RibbonTabRaster.Text = MsgLoader.GetMsg(860) 'Raster
        ' This is the last write to the raster tab's tooltip, so id 94 wins over id 91 set
        ' earlier. The title is rewritten with the same id 97, so it does not change.
        Me.RibbonTabRaster.ToolTip = MsgLoader.GetMsg(94) 'Raster Files
        Me.RibbonTabRaster.ToolTipTitle = MsgLoader.GetMsg(97) 'Raster files gestion

        Me.RibbonPanelRasterInOut.Text = MsgLoader.GetMsg(861) 'Immagini raster

        Me.RibbonButtonRasOpen.Text = MsgLoader.GetMsg(862) 'inserisci
        Me.RibbonButtonRasOpen.ToolTip = MsgLoader.GetMsg(863) 'Inserisci immagini raster
        Me.RibbonButtonRasOpen.ToolTipTitle = MsgLoader.GetMsg(864) 'Raster files gestion

        Me.RibbonButtonRasScan.Text = MsgLoader.GetMsg(865) 'acquisisci
        Me.RibbonButtonRasScan.ToolTip = MsgLoader.GetMsg(866) 'Acquisisci da scanner le immagini Raster
        Me.RibbonButtonRasScan.ToolTipTitle = MsgLoader.GetMsg(869) 'Aquisisci immagine

        Me.RibbonButtonRasExport.Text = MsgLoader.GetMsg(870) 'esporta
        Me.RibbonButtonRasExport.ToolTip = MsgLoader.GetMsg(871) 'Esporta le immagini Raster in file
        Me.RibbonButtonRasExport.ToolTipTitle = MsgLoader.GetMsg(873) 'Esporta immagini

        Me.RibbonButtonRasterCut.Text = MsgLoader.GetMsg(874) 'taglia
        Me.RibbonButtonRasterCut.ToolTip = MsgLoader.GetMsg(875) 'Taglia e memorizza il raster selezionato
        Me.RibbonButtonRasterCut.ToolTipTitle = MsgLoader.GetMsg(877) 'taglio immagine

        Me.RibbonButtonRasterPaste.Text = MsgLoader.GetMsg(878) 'incolla
        Me.RibbonButtonRasterPaste.ToolTip = MsgLoader.GetMsg(879) 'Incolla il raster precedentemente tagliato nell'ambiente attivo
        Me.RibbonButtonRasterPaste.ToolTipTitle = MsgLoader.GetMsg(881) 'Incolla immagine

        Me.RibbonButtonRasterCanc.Text = MsgLoader.GetMsg(882) 'cancella
        Me.RibbonButtonRasterCanc.ToolTip = MsgLoader.GetMsg(883) 'Cancella l'immagine raster selezionata
        Me.RibbonButtonRasterCanc.ToolTipTitle = MsgLoader.GetMsg(885) 'cancella raster

        ' This shares id 290 with the two editing panels in the CAD and contour groups. The
        ' catalogue text cannot differ between them without a new id.
        Me.RibbonPanelModifRaster.Text = MsgLoader.GetMsg(290) 'modifica raster
        ' The raster properties, move, rotate and align captions reuse the CAD ids 306, 260, 266
        ' and 275. A wording change there applies to both tabs, while each raster button keeps its
        ' own tooltip ids.
        Me.RibbonButtonPropRaster.Text = MsgLoader.GetMsg(306) 'proprietà

        Me.RibbonButtonPropRaster.ToolTip = MsgLoader.GetMsg(886) 'Apri il dialogo della proprietà dell'immagine raster
        Me.RibbonButtonPropRaster.ToolTipTitle = MsgLoader.GetMsg(888) 'Proprietà raster

        Me.RibbonButtonRasMove.Text = MsgLoader.GetMsg(260) 'sposta
        Me.RibbonButtonRasMove.ToolTip = MsgLoader.GetMsg(889) 'Sposta le immagini Raster selezionate
        Me.RibbonButtonRasMove.ToolTipTitle = MsgLoader.GetMsg(891) 'sposta

        Me.RibbonButtonRasRotate.Text = MsgLoader.GetMsg(266) 'ruota
        Me.RibbonButtonRasRotate.ToolTip = MsgLoader.GetMsg(892) 'Ruota le immagini Raster selezionate
        Me.RibbonButtonRasRotate.ToolTipTitle = MsgLoader.GetMsg(894) 'ruota

        Me.RibbonButtonRasSelvabex.Text = MsgLoader.GetMsg(275) 'allinea
        Me.RibbonButtonRasSelvabex.ToolTip = MsgLoader.GetMsg(895) 'Allinea l'immagine raster in ambiente Raster
        Me.RibbonButtonRasSelvabex.ToolTipTitle = MsgLoader.GetMsg(897) 'allinea

        Me.RibbonButtonRasCrop.Text = MsgLoader.GetMsg(898) 'riquadro
        Me.RibbonButtonRasCrop.ToolTip = MsgLoader.GetMsg(899) 'Crop del buffer Raster
        Me.RibbonButtonRasCrop.ToolTipTitle = MsgLoader.GetMsg(901) 'riquadra

        Me.RibbonButtonRasRidim.Text = MsgLoader.GetMsg(902) 'ridimensiona 
        Me.RibbonButtonRasRidim.ToolTip = MsgLoader.GetMsg(903) 'Ridimensiona il raster selezionato 
        Me.RibbonButtonRasRidim.ToolTipTitle = MsgLoader.GetMsg(905) 'RIDIMENSIONA

        Me.RibbonButtonUnisci.Text = MsgLoader.GetMsg(909) 'unisci
        Me.RibbonButtonUnisci.ToolTip = MsgLoader.GetMsg(906) 'Unisce le immagini selezionate eliminando eventuali overlap
        Me.RibbonButtonUnisci.ToolTipTitle = MsgLoader.GetMsg(908) 'UNISCI

        Me.RibbonButtonFactScale.Text = MsgLoader.GetMsg(910) 'fattore scala
        Me.RibbonButtonFactScale.ToolTip = MsgLoader.GetMsg(911) 'Imposta il fattore di scala per il raster selezionato
        Me.RibbonButtonFactScale.ToolTipTitle = MsgLoader.GetMsg(913) 'FATTORE SCALA

        Me.RibbonButtonOrdine.Text = MsgLoader.GetMsg(914) 'ordine piani
        Me.RibbonButtonOrdine.ToolTip = MsgLoader.GetMsg(915) ' Modifica il piano di visualizzazione dell'immagine raster
        Me.RibbonButtonOrdine.ToolTipTitle = MsgLoader.GetMsg(916) 'ordine piani

        ' Ids 315 and 316 also caption the CAD bring-to-front and send-to-back buttons, written
        ' near the CAD draw-order tooltip.
        Me.RibbonButtonRasterPP.Text = MsgLoader.GetMsg(315) 'primo piano
        Me.RibbonButtonRasterSP.Text = MsgLoader.GetMsg(316) 'secondo piano

        Me.RibbonButtonRasCapovolgi.Text = MsgLoader.GetMsg(917) 'ribalta
        Me.RibbonButtonRasCapovolgi.ToolTip = MsgLoader.GetMsg(918) 'Capovolgi il raster selezionato a video
        Me.RibbonButtonRasCapovolgi.ToolTipTitle = MsgLoader.GetMsg(919) 'Capovolgi

        Me.RibbonButtonRasCapVert.Text = MsgLoader.GetMsg(920) 'Verticale
        Me.RibbonButtonRasVapOriz.Text = MsgLoader.GetMsg(921) 'Orizzontale

        'menu punti topografici
        Me.PuntiTopograficiToolStripMenuItem.Text = MsgLoader.GetMsg(253) 'punti topografici
        Me.ConfermaSelezioneToolStripMenuItem.Text = MsgLoader.GetMsg(129) 'Conferma selezione
        Me.AnnullaSelezioneToolStripMenuItem.Text = MsgLoader.GetMsg(131) 'Annulla selezione
        Me.InvertiSelezioneToolStripMenuItem.Text = MsgLoader.GetMsg(133) 'Inverti selezione
        Me.SelezionaTuttoToolStripMenuItem.Text = MsgLoader.GetMsg(135) 'Selezione tutto
        Me.SelezioneRapidaToolStripMenuItem.Text = MsgLoader.GetMsg(136) 'Selezione rapida
        Me.ProprietaToolStripMenuItem.Text = MsgLoader.GetMsg(137) 'proprietà

        '--------------------------------------------------------------------------------
        '------------------------------------------------------------------------------------------------
        'autocad cube.A rwtore 2012
        Me.RibbonButtonExpCube.Text = MsgLoader.GetMsg(608) 'cube.a
        Me.RibbonButtonExpRW5.Text = MsgLoader.GetMsg(609) 'RW5
        Me.RibbonButtonExpGeoGis.Text = MsgLoader.GetMsg(610) 'geogis

        '----------------------
        Me.RibbonPanelTrasformazioni.Text = MsgLoader.GetMsg(611)
        Me.RibbonButtonRoto.Text = MsgLoader.GetMsg(612) 'rototraslazione

        Me.RibbonButtonConversione.Text = MsgLoader.GetMsg(613) 'formato rwstore
        '==================================================================================================
        '===================Lingua Menu visualizza ==================================================
        Me.OsnapToolStripMenuItem.Text = MsgLoader.GetMsg(125) 'toolbar snap
        Me.CadDisToolStripMenuItem.Text = MsgLoader.GetMsg(248) 'toolbar disegno cad
        Me.CadModifToolStripMenuItem.Text = MsgLoader.GetMsg(249) 'toolbar modifica
        Me.TbMisToolStripMenuItem.Text = MsgLoader.GetMsg(649) 'misure    
        Me.VisteToolStripMenuItem.Text = MsgLoader.GetMsg(250) 'viste     
        Me.PrincToolStripMenuItem.Text = MsgLoader.GetMsg(126) 'toolbar principal
        Me.GestioneProgettoToolStripMenuItem.Text = MsgLoader.GetMsg(252) 'gestione progetti              

        '-------------------------------------------------------------------------------------------------

        'export google
        Me.RibbonButtonExpGoogle.Text = MsgLoader.GetMsg(1074) ''google Earth

        '////////////////////////////////////////////////////////////////////////////////////////////////////
        'ridefinizione barre Comando
        'serve per tradurre comandi barre comandi
        '////////////////////////////////////////////////////////////////////////////////////////////////////

        Me.ToolStripButton1.ToolTipText = MsgLoader.GetMsg(123) 'salva con nome

        Me.btnCalcolatrice.ToolTipText = MsgLoader.GetMsg(660) 'calcolatrice

        Me.btnLogComandi.ToolTipText = MsgLoader.GetMsg(661) + vbCrLf + MsgLoader.GetMsg(662) 'comandi di algebra grafica

        Me.LblListDescr.Text = MsgLoader.GetMsg(663) 'descrizione
        Me.LblListCode.Text = MsgLoader.GetMsg(607) 'codice
        Me.BtnAnnulla.Text = MsgLoader.GetMsg(665) 'esci
        Me.BtnAnnulla.ToolTipText = MsgLoader.GetMsg(666) 'esci

        Me.btnOrbita3D.ToolTipText = MsgLoader.GetMsg(106) + vbCrLf + MsgLoader.GetMsg(557) 'orbita
        Me.btnPanDinamico3D.Text = MsgLoader.GetMsg(107) 'pan dinamico
        Me.btnPanDinamico3D.ToolTipText = MsgLoader.GetMsg(108) + vbCrLf + MsgLoader.GetMsg(667) 'pan dinamico

        Me.btnSelezione3D.ToolTipText = MsgLoader.GetMsg(668) + vbCrLf + MsgLoader.GetMsg(669) 'selezione elimina tracce

        Me.btnGrid3D.ToolTipText = MsgLoader.GetMsg(111) + vbCrLf + MsgLoader.GetMsg(670)
        Me.btnBordo3D.ToolTipText = MsgLoader.GetMsg(112) 'bordo segmentato

        Me.btnOmbreBordo3D.ToolTipText = MsgLoader.GetMsg(113) 'bordo + ombre
        Me.BtnViste3D.ToolTipText = MsgLoader.GetMsg(116) 'viste
        'menu viste


        Me.AltoToolStripMenuItem.Text = MsgLoader.GetMsg(671) 'alto
        Me.BassoToolStripMenuItem.Text = MsgLoader.GetMsg(117) 'basso
        Me.DestraToolStripMenuItem.Text = MsgLoader.GetMsg(118) 'destra
        Me.SinistraToolStripMenuItem.Text = MsgLoader.GetMsg(119) 'sinitsra
        Me.FronteToolStripMenuItem.Text = MsgLoader.GetMsg(120) 'fronte
        Me.RetroToolStripMenuItem.Text = MsgLoader.GetMsg(121) 'retro

        Me.SOAssonometricoToolStripMenuItem.Text = MsgLoader.GetMsg(672) 'so
        Me.SEAssonometricoToolStripMenuItem.Text = MsgLoader.GetMsg(673) 'se
        Me.NEAssonometricoToolStripMenuItem.Text = MsgLoader.GetMsg(674) 'ne
        Me.NOAssonometricoToolStripMenuItem.Text = MsgLoader.GetMsg(675) 'no

        'punti topografici

        Me.BtnNuovoPtoTopo.ToolTipText = MsgLoader.GetMsg(374) + vbCrLf + MsgLoader.GetMsg(373) 'nuovo punto

        ' The ribbon new-point button takes the same pair as the tool strip BtnNuovoPtoTopo just
        ' above. Id 373 is the body and id 374 the heading, matching the tool strip order of
        ' heading first.
        Me.RibbonButtonNewPtoTopo.ToolTip = MsgLoader.GetMsg(373)
        Me.RibbonButtonNewPtoTopo.ToolTipTitle = MsgLoader.GetMsg(374)

        ' The body 391 here and 394 on the next line repeat the ribbon tooltip bodies of the point
        ' properties and point table buttons.
        Me.BtnPropPtoTopo.ToolTipText = MsgLoader.GetMsg(676) + vbCrLf + MsgLoader.GetMsg(391) 'proprietà puntI

        Me.BtnTabellaPuntiTopo.ToolTipText = MsgLoader.GetMsg(677) + vbCrLf + MsgLoader.GetMsg(394) 'tabella punti
        Me.BtnArchPunti.ToolTipText = MsgLoader.GetMsg(678) + vbCrLf + MsgLoader.GetMsg(679) 'archivio punti
        ' This and the following tool strip items are written without Me. They resolve to the same
        ' members of the form as the qualified lines.
        tbSelGestProgetto.ToolTipText = MsgLoader.GetMsg(110) + vbCrLf + MsgLoader.GetMsg(680)
        tbZoomGestProgetto.ToolTipText = MsgLoader.GetMsg(681) + vbCrLf + MsgLoader.GetMsg(680) ' 681	ZOOM CLOSE all

        ' Three catalogue entries become a three-line tooltip in the order written. Swapping the
        ' ids swaps the lines.
        tbRegenAutoProject.ToolTipText = MsgLoader.GetMsg(682) + vbCrLf + MsgLoader.GetMsg(683) + vbCrLf + MsgLoader.GetMsg(684) '684	Attivo  invalidazione automatica (Ctrl+I)

        tbRegenTreeProject.ToolTipText = MsgLoader.GetMsg(685) + vbCrLf + MsgLoader.GetMsg(686) '686 Rigenera elementi invalidati (F9)

        Me.TabStrumenti.Text = MsgLoader.GetMsg(554) 'STRUMENTI
        Me.LblStrumZoom.Text = MsgLoader.GetMsg(687) ' 687	Zoom                   
        ' The tool strip zoom buttons reuse the ribbon zoom ids, title first and body second: 418
        ' and 417 here, then 54 and 53, 57 and 56, 61 and 62, 64 and 65, 67 and 68. The ribbon and
        ' tool strip versions read the same, and one catalogue change alters both. Only the fit
        ' button uses its own heading, 688, with the ribbon body 59.
        Me.ToolStripButtonZoomLim.ToolTipText = MsgLoader.GetMsg(418) + vbCrLf + MsgLoader.GetMsg(417) '417
        Me.ToolStripButtonZoomFin.ToolTipText = MsgLoader.GetMsg(54) + vbCrLf + MsgLoader.GetMsg(53) '53
        Me.ToolStripButtonZoomPto.ToolTipText = MsgLoader.GetMsg(57) + vbCrLf + MsgLoader.GetMsg(56) '56
        Me.ToolStripButtonFinZoom.ToolTipText = MsgLoader.GetMsg(688) + vbCrLf + MsgLoader.GetMsg(59) '59
        Me.ToolStripButtonZoomPi.ToolTipText = MsgLoader.GetMsg(61) + vbCrLf + MsgLoader.GetMsg(62) '62
        ' The trailing vbCrLf leaves a line break after the description, so this tooltip ends with
        ' an empty line, unlike its zoom neighbours.
        Me.ToolStripButtonZoomMe.ToolTipText = MsgLoader.GetMsg(64) + vbCrLf + MsgLoader.GetMsg(65) + vbCrLf '65
        Me.ToolStripButton8.ToolTipText = MsgLoader.GetMsg(67) + vbCrLf + MsgLoader.GetMsg(68) '68	PAN
        Me.btnOsnap1.ToolTipText = MsgLoader.GetMsg(689) 'disattivo
        Me.BtnOsnap2.ToolTipText = MsgLoader.GetMsg(690) 'intersezione
        Me.BtnOsnap3.ToolTipText = MsgLoader.GetMsg(691) 'piu vicino
        Me.BtnOsnap4.ToolTipText = MsgLoader.GetMsg(692) 'quadrante
        Me.BtnOsnap5.ToolTipText = MsgLoader.GetMsg(693) 'centro
        Me.BtnOsnap6.ToolTipText = MsgLoader.GetMsg(694) 'end point
        Me.BtnOsnap7.ToolTipText = MsgLoader.GetMsg(695) 'mid point
        Me.BtnOsnap8.ToolTipText = MsgLoader.GetMsg(696) 'punto
        Me.BtnOsnap9.ToolTipText = MsgLoader.GetMsg(697) 'punto flottante
        Me.BtnOsnap10.ToolTipText = MsgLoader.GetMsg(698) 'pto su oggetto
        Me.BtnOsnap11.ToolTipText = MsgLoader.GetMsg(699) 'extension
        Me.BtnOsnap12.ToolTipText = MsgLoader.GetMsg(700) 'parallelo
        Me.BtnOsnap13.ToolTipText = MsgLoader.GetMsg(701) + vbCrLf + MsgLoader.GetMsg(702) ' pendenza
        Me.BtnOsnap14.ToolTipText = MsgLoader.GetMsg(703) 'tangente

        '//////////////////////////////////////////////////////////////////////////////
        Me.BtnDisLine.ToolTipText = MsgLoader.GetMsg(704) + vbCrLf + MsgLoader.GetMsg(705) '705	linea
        Me.BtnDisPoli.ToolTipText = MsgLoader.GetMsg(173) + vbCrLf + MsgLoader.GetMsg(706) '706	polilinea
        Me.btnPoligono.ToolTipText = MsgLoader.GetMsg(707) + vbCrLf + MsgLoader.GetMsg(708) '708  POLIGONO

        Me.btnRettangolo.ToolTipText = MsgLoader.GetMsg(709) + vbCrLf + MsgLoader.GetMsg(710) ' 710	rettangolo

        Me.btnArco3P.ToolTipText = MsgLoader.GetMsg(711) + vbCrLf + MsgLoader.GetMsg(712) ' 712	arco tre punti

        Me.BtnDisCerchCR.ToolTipText = MsgLoader.GetMsg(713) + vbCrLf + MsgLoader.GetMsg(714) ' 714	cerchio centro e raggio
        Me.btnEllisse.ToolTipText = MsgLoader.GetMsg(192) + vbCrLf + MsgLoader.GetMsg(715) ' 715	ellisse
        Me.btnPunto.ToolTipText = MsgLoader.GetMsg(202) + vbCrLf + MsgLoader.GetMsg(716) '716	punto
        Me.btnCampitura.ToolTipText = MsgLoader.GetMsg(717) + vbCrLf + MsgLoader.GetMsg(718) '718	campitura
        Me.btnTesto.ToolTipText = MsgLoader.GetMsg(719) + vbCrLf + MsgLoader.GetMsg(720) '720	testo multiriga
        Me.BtnTestoDin.ToolTipText = MsgLoader.GetMsg(228) + vbCrLf + MsgLoader.GetMsg(721) '721	testo dinamico
        Me.btnFaccia3D.ToolTipText = MsgLoader.GetMsg(722) + vbCrLf + MsgLoader.GetMsg(723) '723	faccia 3d
        Me.btnBarbetta.ToolTipText = MsgLoader.GetMsg(724) + vbCrLf + MsgLoader.GetMsg(725) '725	segno grafico

        '///////////////////////////////////////////////////////////////////////////////////
        Me.ToolStripButtonMisCoord.ToolTipText = MsgLoader.GetMsg(334) + vbCrLf + MsgLoader.GetMsg(333) '333	coordinata

        Me.ToolStripButtonMisDist.ToolTipText = MsgLoader.GetMsg(338) + vbCrLf + MsgLoader.GetMsg(336) '336	distanza
        Me.ToolStripButtonMisAngle.ToolTipText = MsgLoader.GetMsg(337) + vbCrLf + MsgLoader.GetMsg(340) '340	angolo
        Me.ToolStripButtonMisArea.ToolTipText = MsgLoader.GetMsg(344) + vbCrLf + MsgLoader.GetMsg(343)
        Me.ToolStripButtonMisVol.ToolTipText = MsgLoader.GetMsg(347) + vbCrLf + MsgLoader.GetMsg(346)
        ' As with the zoom-out button, the final vbCrLf leaves an empty last line under the entity
        ' list description. Id 349 is also the ribbon list button's tooltip body.
        Me.ToolStripButtonListEnt.ToolTipText = MsgLoader.GetMsg(726) + vbCrLf + MsgLoader.GetMsg(349) + vbCrLf '349	lista entità

        ' The bodies 71 and 74 on this and the next line are the ribbon copy and paste tooltip
        ' bodies. Editing them changes both the ribbon and tool strip tooltips.
        Me.BtnCopiaClip.ToolTipText = MsgLoader.GetMsg(727) + vbCrLf + MsgLoader.GetMsg(71) '71	copia
        Me.BtnIncollaClip.ToolTipText = MsgLoader.GetMsg(728) + vbCrLf + MsgLoader.GetMsg(74) ' 74	incolla

        Me.BtnPropCAD.ToolTipText = MsgLoader.GetMsg(308) + vbCrLf + MsgLoader.GetMsg(307) ' 307	#### proprietà
        Me.BtnCopiaProp.ToolTipText = MsgLoader.GetMsg(729) + vbCrLf + MsgLoader.GetMsg(310) '310	copia

        ' The heading, 78, is the tooltip title of the ribbon layer manager button. The body, 730,
        ' is specific to this tool strip button.
        Me.btnLayer.ToolTipText = MsgLoader.GetMsg(78) + vbCrLf + MsgLoader.GetMsg(730) '730	gestione layer
        Me.btn_cmd_layer.ToolTipText = MsgLoader.GetMsg(731) '731	comando layer

        Me.LayerDaEntToolStripMenuItem.Text = MsgLoader.GetMsg(81) '81	layer da entità
        ' Id 81 is the caption, the first tooltip line and the ribbon layer-from-entity title. The
        ' body, 80, is the ribbon button's tooltip body.
        Me.LayerDaEntToolStripMenuItem.ToolTipText = MsgLoader.GetMsg(81) + vbCrLf + MsgLoader.GetMsg(80)

        Me.SpostaSuLayerCorrenteToolStripMenuItem.Text = MsgLoader.GetMsg(732) ' 732	sposta su Layer corrente
        Me.SpostaSuLayerCorrenteToolStripMenuItem.ToolTipText = MsgLoader.GetMsg(733) + vbCrLf + MsgLoader.GetMsg(734) ' 734	sposta su layer corrente

        Me.IsolaILayerToolStripMenuItem.Text = MsgLoader.GetMsg(86) ' 86	isola il layer
        Me.IsolaILayerToolStripMenuItem.ToolTipText = MsgLoader.GetMsg(735) + vbCrLf + MsgLoader.GetMsg(736) ' 736	#### isola layer

        ' The coordinate tool strip button's caption repeats its tooltip heading, id 334, set in
        ' the measurements tool strip block. That id is also the title of RibbonButtonMisCoord.
        Me.ToolStripButtonMisCoord.Text = MsgLoader.GetMsg(334)

        Me.SpegniILayerSelezionatiToolStripMenuItem.Text = MsgLoader.GetMsg(737) ' 737	spegni il layer selezionato
        Me.SpegniILayerSelezionatiToolStripMenuItem.ToolTipText = MsgLoader.GetMsg(738) + vbCrLf + MsgLoader.GetMsg(739)

        Me.BloccaILayerSelezionatiToolStripMenuItem.Text = MsgLoader.GetMsg(740) ' 740	blocca il layer selezionato
        Me.BloccaILayerSelezionatiToolStripMenuItem.ToolTipText = MsgLoader.GetMsg(741) + vbCrLf + MsgLoader.GetMsg(742)

        Me.AttivaTuttiILayerToolStripMenuItem.Text = MsgLoader.GetMsg(95) ' 95	attiva tutti i layer
        ' Bodies 96 here and 99 two lines down come from the ribbon all-on and unlock-all
        ' tooltips. Only the heading lines, 743 and 744, belong to these menu items.
        Me.AttivaTuttiILayerToolStripMenuItem.ToolTipText = MsgLoader.GetMsg(743) + vbCrLf + MsgLoader.GetMsg(96)
        Me.SbloccaTuttiILayerToolStripMenuItem.Text = MsgLoader.GetMsg(98) '98	sblocca tutti i layer
        Me.SbloccaTuttiILayerToolStripMenuItem.ToolTipText = MsgLoader.GetMsg(744) + vbCrLf + MsgLoader.GetMsg(99)

        '/////////////////////////////////////////////////////
        Me.btnOnOff.ToolTipText = MsgLoader.GetMsg(745) + vbCrLf + MsgLoader.GetMsg(746)
        ' The heading ids 259, 262 and 265 on this and the next two lines are the ribbon tooltip
        ' titles of delete, move and copy. Each tool strip tooltip then adds its own body id.
        Me.btnCancella.ToolTipText = MsgLoader.GetMsg(259) + vbCrLf + MsgLoader.GetMsg(747) '747   4.1  Cancella le entità selezionate.
        Me.btnSposta.ToolTipText = MsgLoader.GetMsg(262) + vbCrLf + MsgLoader.GetMsg(748) '748	4.2 Sposta le entità selezionate.        
        Me.btnCopia.ToolTipText = MsgLoader.GetMsg(265) + vbCrLf + MsgLoader.GetMsg(749) ' 749	Copia le entità selezionate.        
        Me.btnRuota.ToolTipText = MsgLoader.GetMsg(750) + vbCrLf + MsgLoader.GetMsg(751) '751	Ruota le entità selezionate.        
        Me.btnSpecchio.ToolTipText = MsgLoader.GetMsg(752) + vbCrLf + MsgLoader.GetMsg(753) '753	Specchia le entità selezionate.        
        Me.btnScala.ToolTipText = MsgLoader.GetMsg(754) + vbCrLf + MsgLoader.GetMsg(755) '755	Scala le entità selezionate                        
        ' This tooltip has three lines, one per id, in the order 756, 757, 758. Every other CAD
        ' edit button above uses only two.
        Me.btnAllinea.ToolTipText = MsgLoader.GetMsg(756) + vbCrLf + MsgLoader.GetMsg(757) + vbCrLf + MsgLoader.GetMsg(758) '758	Allinea le entità di selezione


        Me.btnCima.ToolTipText = MsgLoader.GetMsg(759) + vbCrLf + MsgLoader.GetMsg(760) '760	Cima: seleziona due linee e raccorda all'intersezione del loro prolungamento.        

        Me.btnRaccorda.ToolTipText = MsgLoader.GetMsg(804) + vbCrLf + MsgLoader.GetMsg(761) ' 761	Raccorda linee o archi.

        Me.btnOffset.ToolTipText = MsgLoader.GetMsg(762) + vbCrLf + MsgLoader.GetMsg(763) ' 763	Parallela.        
        Me.btnTaglia.ToolTipText = MsgLoader.GetMsg(764) + vbCrLf + MsgLoader.GetMsg(765) '765	Taglia: taglia al primo ostacolo

        Me.btnEstendi.ToolTipText = MsgLoader.GetMsg(766) + vbCrLf + MsgLoader.GetMsg(767) ' 767	Estendi: estendi fino al primo ostacolo.

        Me.btnSpezza.ToolTipText = MsgLoader.GetMsg(768) + vbCrLf + MsgLoader.GetMsg(769) ' 769	Spezza: unisci entità con vertici al comune

        ' Heading 299 is the ribbon tooltip title of the explode button.
        Me.btnEsplodi.ToolTipText = MsgLoader.GetMsg(299) + vbCrLf + MsgLoader.GetMsg(770) '770	Disgrega un'entità.
        Me.btnPrimoPiano.ToolTipText = MsgLoader.GetMsg(771) + vbCrLf + MsgLoader.GetMsg(772) ' 772	Porta al primo piano.        
        Me.btnSecondoPiano.ToolTipText = MsgLoader.GetMsg(773) + vbCrLf + MsgLoader.GetMsg(774) ' 774	Porta al secondo piano.
        Me.btnRaggruppa.ToolTipText = MsgLoader.GetMsg(775) + vbCrLf + MsgLoader.GetMsg(776) ' 776 Un insieme di selezione viene raggruppato in un'unica entità logica.
        Me.btnSepara.ToolTipText = MsgLoader.GetMsg(777) + vbCrLf + MsgLoader.GetMsg(778) ' 778	Separa un raggruppamento.
        '/////////////////////////////////////////////////////////////
        'tipo linea
        Me.LineaNeraContinuaToolStripMenuItem.Text = MsgLoader.GetMsg(779) '779	Linea nera continua
        Me.LineaRossaContinuaToolStripMenuItem.Text = MsgLoader.GetMsg(780) ' 780	Linea rossa continua
        Me.LineaVerdeContinuaToolStripMenuItem.Text = MsgLoader.GetMsg(781) ' 781	Linea verde continua
        Me.LineaNeraTratteggiataToolStripMenuItem.Text = MsgLoader.GetMsg(782) ' 782	Linea Nera tratteggiata
        Me.LineaRossaTratteggiataToolStripMenuItem.Text = MsgLoader.GetMsg(783) ' 783	Linea Rossa tratteggiata
        Me.LineaVerdeTratteggiataToolStripMenuItem.Text = MsgLoader.GetMsg(784) ' 784	Linea verde tratteggiata
        Me.LineaNeraPunteggiataToolStripMenuItem.Text = MsgLoader.GetMsg(785) '785	Linea Nera punteggiata
        Me.LineaRossaPunteggiataToolStripMenuItem.Text = MsgLoader.GetMsg(786) ' 786	Linea Rossa punteggiata        
        Me.LineaVerdePunteggiataToolStripMenuItem.Text = MsgLoader.GetMsg(787) ' 787	Linea verde punteggiata        
        Me.AnnullaUltimoPuntoSelezionatoToolStripMenuItem.Text = MsgLoader.GetMsg(788) '788	Annulla ultimo punto selezionato
        Me.SequenzaPuntiToolStripMenuItem.Text = MsgLoader.GetMsg(789) '789	sequenza di punti                
        Me.FineTracciamentoContornoToolStripMenuItem.Text = MsgLoader.GetMsg(790) ' 790	fine tracciamento contorno            
        '/////////////////////////////////////////////////////////////
        Me.LblElev.Text = MsgLoader.GetMsg(236) & " 0.00" ' elevazione 0.00
        ' The caption set just above is the catalogue text followed by a fixed " 0.00". The number
        ' is literal text, not formatted from a value, so its decimal separator stays a point in
        ' every language. Example: a caption "Elev." gives "Elev. 0.00". This tooltip adds a
        ' second line from id 791 under the heading from 238.
        Me.LblElev.ToolTipText = MsgLoader.GetMsg(238) + vbCrLf + MsgLoader.GetMsg(791) ' 791	Imposta/visualizza impostazione quota Z corrente.
        Me.LblOrto.ToolTipText = MsgLoader.GetMsg(239) 'modo ortogonale
        Me.LblPolar.Text = MsgLoader.GetMsg(792) '792	Polar
        Me.LblPolar.ToolTipText = MsgLoader.GetMsg(240) 'polar
        Me.LblOsnap.Text = MsgLoader.GetMsg(793) 'osnap
        Me.LblOsnap.ToolTipText = MsgLoader.GetMsg(241) ' osnap
        Me.lblSpessVideo.ToolTipText = MsgLoader.GetMsg(242) ' spessore video
        Me.lblOpParam.ToolTipText = MsgLoader.GetMsg(245) 'opzioni stile quote, testo dinamico, proprietà 
        Me.ToolStripDropDownButtonBarre.ToolTipText = MsgLoader.GetMsg(247)
        '/////////////////////////////////////////////////////////////
        Me.LayerToolStripMenuItem.Text = MsgLoader.GetMsg(251)
        Me.ZoomToolStripMenuItem.Text = MsgLoader.GetMsg(687)

        '**************************************************       
        '======================ribbon control
        '*********ORB MENU**************************************

        Ribbon1.OrbText = MsgLoader.GetMsg(794) 'Menu
        ' The close item's caption was set from id 165 in the orb block at the top. Its tooltip
        ' uses 166 and 167 here.
        Me.RibbonOrbOptionButtonChiudi.ToolTip = MsgLoader.GetMsg(166) 'Chiudi il programma
        Me.RibbonOrbOptionButtonChiudi.ToolTipTitle = MsgLoader.GetMsg(167) 'Esci

        ' The information item's caption came from id 164 near the top. Its tooltip ids, 795 and
        ' 796, are outside that run.
        Me.RibbonOrbOptionButtonConfig.ToolTip = MsgLoader.GetMsg(795) 'Informazioni sul programma e sulla licenza
        Me.RibbonOrbOptionButtonConfig.ToolTipTitle = MsgLoader.GetMsg(796) 'Informazioni

        '*********ORB MENU**************************************
        'ribbon Home
        Me.RibbonTabInizio.Text = MsgLoader.GetMsg(797)
        Me.RibbonPanelInOut.Text = MsgLoader.GetMsg(798) 'Input Output

        '---------GRUPPO IP output
        'dxf in
        Me.RibbonButtonDXFIn.Text = MsgLoader.GetMsg(799) 'Importa 
        'Esporta dxf
        Me.RibbonButtonDxfOut.Text = MsgLoader.GetMsg(800) 'Esporta  

        'esportazione cdl
        Me.RibbonButtonExpPregeo.Text = MsgLoader.GetMsg(1075)

        '------------------------------------------------------
        ' Gruppo vista database
        Me.RibbonButtonDataBase.Text = MsgLoader.GetMsg(1076)

        '------------------Gruppo Visualizza---------------
        'vista zoom    
        Me.RibbonButtonImpPregeo1.Text = MsgLoader.GetMsg(801) 'Pregeo 8.06.12

        Me.RibbonPanelVista.Text = MsgLoader.GetMsg(687) '  687	Zoom
        ' The suffix here has a leading space, so the button reads as id 687's text, a space, then
        ' "...". The panel on the line above uses id 687 alone, as do LblStrumZoom and the zoom
        ' menu item.
        Me.RibbonButtonVistaAltro.Text = MsgLoader.GetMsg(687) & " ..." '  687	Zoom

        Me.RibbonPanelDB.Text = MsgLoader.GetMsg(1077)
        'layer
        Me.RibbonPanelLayer.Text = MsgLoader.GetMsg(251)

        'tab cad
        Me.RibbonTabCAD.Text = MsgLoader.GetMsg(802) 'CAD

        '-----------------------------------------------------------
        '    BARRA DISEGNO
        '===========================================================

        'cerchio 3p
        Me.RibbonButtonCerch3P.Text = MsgLoader.GetMsg(177) ' cerchio 3p
        ' This repeats the circle button's tooltip from the earlier drawing block with the same
        ' id. It writes RibbonButtonDisCerch, not the three-point circle button whose caption and
        ' title sit on the neighbouring lines.
        Me.RibbonButtonDisCerch.ToolTip = MsgLoader.GetMsg(175)
        Me.RibbonButtonCerch3P.ToolTipTitle = MsgLoader.GetMsg(179) ' Cerchio 3p

        'cerchio 2p

        Me.RibbonButtonCerch2P.Text = MsgLoader.GetMsg(180) ' cerchio 2p

        'cerchi tre punti tangenti
        Me.RibbonButtonCerchTTR.Text = MsgLoader.GetMsg(181)

        '===========================================================
        'arco
        Me.RibbonButtonDisArco.ToolTip = MsgLoader.GetMsg(183) 'Arco 
        Me.RibbonButtonDisArco.ToolTipTitle = MsgLoader.GetMsg(184)
        Me.RibbonButtonArcoCeRa.Text = MsgLoader.GetMsg(185) 'Arco per centro e raggio
        Me.RibbonButtonArcoInFi.Text = MsgLoader.GetMsg(186) ' Arco in base all'incisore a filo


        'rettangolo
        Me.RibbonButtonDisRett.ToolTip = MsgLoader.GetMsg(188) 'Disegna un poligono rettangolare definito da due punti, immessi alle estremità della sua diagonale
        Me.RibbonButtonDisRett.ToolTipTitle = MsgLoader.GetMsg(189) 'Rettangolo

        'ellisse
        Me.RibbonButtonDisEllisse.ToolTip = MsgLoader.GetMsg(191) 'Crea un'entità ellisse.
        ' This sets the tooltip of the three-point circle button, although it sits among the
        ' ellipse lines. Its caption and title are set in the circle block above. The position
        ' does not matter, since no other line in this routine writes this property.
        Me.RibbonButtonCerch3P.ToolTip = MsgLoader.GetMsg(178) 'crea un'entità cerchio in CAD.

        Me.RibbonButtonDisEllisse.ToolTipTitle = MsgLoader.GetMsg(192) 'Ellisse

        'faccia3D 
        Me.RibbonButtonDisFaccia.ToolTip = MsgLoader.GetMsg(194) 'Crea una Face3d (vertici a scelta) denominata facce 3D in ambiente CAD.
        Me.RibbonButtonDisFaccia.ToolTipTitle = MsgLoader.GetMsg(195) 'Faccia 3D

        'Campitura
        Me.RibbonButtonDisCampit.ToolTip = MsgLoader.GetMsg(198) 'Applica su un'entità grafica chiusa un Hatch (campitura)    
        Me.RibbonButtonDisCampit.ToolTipTitle = MsgLoader.GetMsg(199) 'Disegna campitura

        'Punto
        Me.RibbonButtonDisPto.ToolTip = MsgLoader.GetMsg(201) 'Crea e visualizza un punto.
        Me.RibbonButtonDisPto.ToolTipTitle = MsgLoader.GetMsg(202) 'Punto

        'Poligono
        Me.RibbonButtonDisPoligono.ToolTip = MsgLoader.GetMsg(204) 'Crea un oggetto poligono regolare, immesso specificando un lato o un raggio; il poligono disegnato è basato sulla linea immaginaria centrale alle superfici parallele del poligono.        
        Me.RibbonButtonDisPoligono.ToolTipTitle = MsgLoader.GetMsg(205) 'Poligono 

        'testo dinamico
        Me.RibbonButtonDisBarb.ToolTip = MsgLoader.GetMsg(221) 'Disegna con Cube Offce i simboli grafici accessibili dalla finestra SIMBOLI
        Me.RibbonButtonDisBarb.ToolTipTitle = MsgLoader.GetMsg(222) 'Simbolo grafico
        Me.RibbonButtonDisTXTmulti.Text = MsgLoader.GetMsg(223) 'Testo multiriga
        Me.RibbonButtonDisTXTmulti.ToolTip = MsgLoader.GetMsg(224) ' Disegna testi multiriga.
        Me.RibbonButtonDisTXTmulti.ToolTipTitle = MsgLoader.GetMsg(225) 'Disegna testi multiriga.    

        'inserisce serie di punti
        Me.RibbonButtonCreaSerie.ToolTip = MsgLoader.GetMsg(230) 'Crea una serie di punti
        Me.RibbonButtonCreaSerie.ToolTipTitle = MsgLoader.GetMsg(231) 'Crea serie

        'inserisce un blocco simboli
        Me.RibbonButtonImpBlocco.ToolTip = MsgLoader.GetMsg(233) 'Inserisce un blocco nel disegno corrente.
        Me.RibbonButtonImpBlocco.ToolTipTitle = MsgLoader.GetMsg(234) ' Imposta il simbolo

        'crea un simbolo da gruppo 
        Me.RibbonButtonCreaBlocco.ToolTip = MsgLoader.GetMsg(255) 'Crea forme speciali dalle selezioni correnti. Le forme speciali sono forme complesse che possono essere inserite successivamente all'interno del disegno
        Me.RibbonButtonCreaBlocco.ToolTipTitle = MsgLoader.GetMsg(256) 'Crea simbolo

        'cancella
        Me.RibbonButtonCanc.ToolTip = MsgLoader.GetMsg(258) 'Cancella un'entità dal disegno.
        Me.RibbonButtonCanc.ToolTipTitle = MsgLoader.GetMsg(259) 'Cancella

        'sposta
        Me.RibbonButtonCADSposta.ToolTip = MsgLoader.GetMsg(261) 'Sposta una o più entità selezionate senza modificarne l'orientamento o le dimensioni.
        Me.RibbonButtonCADSposta.ToolTipTitle = MsgLoader.GetMsg(262) 'sposta

        'copia
        Me.RibbonButtonCADCopia.ToolTip = MsgLoader.GetMsg(264) 'Copia una o più entità nell'ambiente di disegno corrente.
        Me.RibbonButtonCADCopia.ToolTipTitle = MsgLoader.GetMsg(265) 'Copia

        'ruota
        Me.RibbonButtonCADRuota.ToolTip = MsgLoader.GetMsg(267) 'ruota entità selezionate
        Me.RibbonButtonCADRuota.ToolTipTitle = MsgLoader.GetMsg(268) ' RUOTA

        'specchia
        Me.RibbonButtonCADspecchio.ToolTip = MsgLoader.GetMsg(270) 'Crea un'immagine specchiata dell'entità selezionata.
        Me.RibbonButtonCADspecchio.ToolTipTitle = MsgLoader.GetMsg(271) 'Specchio
        'allinea
        Me.RibbonButtonCADallinea.ToolTip = MsgLoader.GetMsg(276) 'Conferma la selezione e avvia l'allineamento delle entità selezionate.
        Me.RibbonButtonCADallinea.ToolTipTitle = MsgLoader.GetMsg(277) 'allinea

        'raccorda
        Me.RibbonButtonCADRacc.ToolTip = MsgLoader.GetMsg(279) 'Crea un arco tangente fra due entità
        Me.RibbonButtonCADRacc.ToolTipTitle = MsgLoader.GetMsg(280) 'raccorda

        'cima
        Me.RibbonButtonCADCima.ToolTip = MsgLoader.GetMsg(282) 'Cima: due entità vengono unite con una terza linea costituita dal loro prolungamento fino ad intersezione.
        Me.RibbonButtonCADCima.ToolTipTitle = MsgLoader.GetMsg(283) 'cima

        'modifica tracciamento-------------------------------
        Me.RibbonButtonCADOffset.Text = MsgLoader.GetMsg(284) 'offset
        Me.RibbonButtonCADOffset.ToolTip = MsgLoader.GetMsg(285) 'Crea una nuova entità a distanza specificata dall'entità originaria.
        Me.RibbonButtonCADOffset.ToolTipTitle = MsgLoader.GetMsg(286) 'Offset

        'taglia
        Me.RibbonButtonCADTaglia.ToolTip = MsgLoader.GetMsg(288) 'Taglia le entità.
        Me.RibbonButtonCADTaglia.ToolTipTitle = MsgLoader.GetMsg(289) 'Taglia

        'estendi
        Me.RibbonButtonCADEstendi.ToolTip = MsgLoader.GetMsg(292) 'Estende le entità al contorno
        Me.RibbonButtonCADEstendi.ToolTipTitle = MsgLoader.GetMsg(293) 'Estendi

        'spezza
        Me.RibbonButtonCADSpezza.ToolTip = MsgLoader.GetMsg(295) 'Divide l'entità in due parti.
        Me.RibbonButtonCADSpezza.ToolTipTitle = MsgLoader.GetMsg(296) 'Spezza

        'disgrega < esplodi
        Me.RibbonButtonCADEsplodi.ToolTip = MsgLoader.GetMsg(298) 'Disgrega un'entità.
        Me.RibbonButtonCADEsplodi.ToolTipTitle = MsgLoader.GetMsg(299) 'disgrega

        'raggruppa
        Me.RibbonButtonCADRaggrupa.ToolTip = MsgLoader.GetMsg(301) 'Un insieme di selezione viene raggruppato in un'unica entità logica.
        Me.RibbonButtonCADRaggrupa.ToolTipTitle = MsgLoader.GetMsg(302) 'Raggruppa

        'separa
        Me.RibbonButtonCADSepara.ToolTip = MsgLoader.GetMsg(304) 'Separa un raggruppamento.
        Me.RibbonButtonCADSepara.ToolTipTitle = MsgLoader.GetMsg(305) 'Separa

        'peoprietà
        Me.RibbonButtonCADProp.ToolTip = MsgLoader.GetMsg(307) 'Apri il dialogo della proprietà delle linee.
        Me.RibbonButtonCADProp.ToolTipTitle = MsgLoader.GetMsg(308) 'Proprietà linea

        'copia proprietà
        Me.RibbonButtonCopiaProp.ToolTip = MsgLoader.GetMsg(310) 'Permette di trasferire le proprietà delle entità
        Me.RibbonButtonCopiaProp.ToolTipTitle = MsgLoader.GetMsg(311) ' copia proprietà

        ' The draw-order button's caption was set earlier from id 312. Its tooltip ids 313 and 314
        ' continue that run.
        Me.RibbonButtonOrdineDis.ToolTip = MsgLoader.GetMsg(313)
        Me.RibbonButtonOrdineDis.ToolTipTitle = MsgLoader.GetMsg(314) 'Ordine

        ' These share ids 315 and 316 with the raster front and back buttons in the raster block.
        Me.RibbonButtonPrimoPiano.Text = MsgLoader.GetMsg(315)
        Me.RibbonButtonSecondoPiano.Text = MsgLoader.GetMsg(316)

        'modifica polilinee
        '-----------
        Me.RibbonButtonEditPoli.ToolTip = MsgLoader.GetMsg(318)
        ' The polyline edit button's caption came from id 317 in the CAD polyline block. Its
        ' tooltip body and title, 318 and 319, are set here.
        Me.RibbonButtonEditPoli.ToolTipTitle = MsgLoader.GetMsg(319)
        Me.RibbonButtonInsVertPoli.Text = MsgLoader.GetMsg(320) 'inserisci vertice
        Me.RibbonButtonRimVertPoli.Text = MsgLoader.GetMsg(321) 'rimuovi vertice
        Me.RibbonButtonRaccVPoli.Text = MsgLoader.GetMsg(322) 'raccordo  2D vertice
        Me.RibbonButtonUniLinee.Text = MsgLoader.GetMsg(323) 'unisci linea
        Me.RibbonButtonUnisciPoli.Text = MsgLoader.GetMsg(324) 'giunzione      
        Me.RibbonButtonPerimetra.Text = MsgLoader.GetMsg(325) 'perimetrale
        Me.RibbonButtonPoliVinc.Text = MsgLoader.GetMsg(326)
        Me.RibbonButtonOrtoPoli.Text = MsgLoader.GetMsg(327) 'ortogonalizza
        Me.RibbonButtonPoliInQuota.Text = MsgLoader.GetMsg(328) 'In quota

        '----------------------------------------------------------------------------
        'PREGEO 10

        Me.RibbonTabPregeo.Text = MsgLoader.GetMsg(927)
        ' These replace the tooltip body and title given to this tab near the top of the routine.
        ' Because this runs later, ids 928 and 929 are the ones that stay.
        Me.RibbonTabPregeo.ToolTip = MsgLoader.GetMsg(928)  'ambiente pregeo
        Me.RibbonTabPregeo.ToolTipTitle = MsgLoader.GetMsg(929)

        'progetto
        Me.RibbonPanelPregeoProg.Text = MsgLoader.GetMsg(930)

        Me.RibbonButtonPregeoStart.Text = MsgLoader.GetMsg(931)
        Me.RibbonButtonPregeoStart.ToolTip = MsgLoader.GetMsg(932) 'Inizializza nuovo progetto pregeo
        Me.RibbonButtonPregeoStart.ToolTipTitle = MsgLoader.GetMsg(934)

        Me.RibbonButtonNormativa.Text = MsgLoader.GetMsg(935)
        Me.RibbonButtonNormativa.ToolTip = MsgLoader.GetMsg(936) 'Imposta la normativa da utilizzare
        Me.RibbonButtonNormativa.ToolTipTitle = MsgLoader.GetMsg(937)

        '-----------------librerie
        Me.RibbonPanelPregeoLib.Text = MsgLoader.GetMsg(938)

        Me.RibbonButtonGestLibP.Text = MsgLoader.GetMsg(939)
        Me.RibbonButtonGestLibP.ToolTip = MsgLoader.GetMsg(940) 'Visualizza librerie disponibili
        Me.RibbonButtonGestLibP.ToolTipTitle = MsgLoader.GetMsg(942)

        Me.RibbonButtonPregeoIN.Text = MsgLoader.GetMsg(943)
        Me.RibbonButtonPregeoIN.ToolTip = MsgLoader.GetMsg(944) 'Importa il file in formato PREGEO
        Me.RibbonButtonPregeoIN.ToolTipTitle = MsgLoader.GetMsg(946)

        Me.RibbonButtonContOut.Text = MsgLoader.GetMsg(947)
        Me.RibbonButtonContOut.ToolTip = MsgLoader.GetMsg(948) 'Esporta il progetto in formato PREGEO
        Me.RibbonButtonContOut.ToolTipTitle = MsgLoader.GetMsg(950)

        '-----------Misure
        Me.RibbonPanelTafMis.Text = MsgLoader.GetMsg(951) 'PF/Misure

        Me.RibbonButtonVerifMis.Text = MsgLoader.GetMsg(952)
        Me.RibbonButtonVerifMis.ToolTip = MsgLoader.GetMsg(953)
        Me.RibbonButtonVerifMis.ToolTipTitle = MsgLoader.GetMsg(955)

        Me.RibbonButtonArchMis.Text = MsgLoader.GetMsg(956)
        Me.RibbonButtonArchMis.ToolTip = MsgLoader.GetMsg(958) 'archivio punti
        Me.RibbonButtonArchMis.ToolTipTitle = MsgLoader.GetMsg(959)
        '---------------------------
        Me.RibbonButtonVerifTAF.Text = MsgLoader.GetMsg(960)
        Me.RibbonButtonVerifTAF.ToolTip = MsgLoader.GetMsg(961)
        Me.RibbonButtonVerifTAF.ToolTipTitle = MsgLoader.GetMsg(963)

        Me.RibbonButtonArchTAF.Text = MsgLoader.GetMsg(964)
        Me.RibbonButtonArchTAF.ToolTip = MsgLoader.GetMsg(965)
        Me.RibbonButtonArchTAF.ToolTipTitle = MsgLoader.GetMsg(967)

        '---------------------------------
        Me.RibbonButtonMonogrPF.Text = MsgLoader.GetMsg(968)
        Me.RibbonButtonMonogrPF.ToolTip = MsgLoader.GetMsg(969)
        Me.RibbonButtonMonogrPF.ToolTipTitle = MsgLoader.GetMsg(971)


        '-----------PV
        Me.RibbonPanelPV_PD.Text = MsgLoader.GetMsg(972)

        Me.RibbonButtonNuovoPV.Text = MsgLoader.GetMsg(973)
        Me.RibbonButtonNuovoPV.ToolTip = MsgLoader.GetMsg(974)
        Me.RibbonButtonNuovoPV.ToolTipTitle = MsgLoader.GetMsg(976)

        Me.RibbonButtonNuovoPD.Text = MsgLoader.GetMsg(977)
        Me.RibbonButtonNuovoPD.ToolTip = MsgLoader.GetMsg(978)
        Me.RibbonButtonNuovoPD.ToolTipTitle = MsgLoader.GetMsg(980)

        Me.RibbonButtonCancPVPD.Text = MsgLoader.GetMsg(981)
        Me.RibbonButtonCancPVPD.ToolTip = MsgLoader.GetMsg(982) 'Elimina tutti i punti velivoli e demaniali
        Me.RibbonButtonCancPVPD.ToolTipTitle = MsgLoader.GetMsg(984)

        '--------------------------editor dinamico misure
        Me.RibbonPanelEDM.Text = MsgLoader.GetMsg(985)

        Me.RibbonButtonImpEDM.Text = MsgLoader.GetMsg(986)
        Me.RibbonButtonImpEDM.ToolTip = MsgLoader.GetMsg(987) ' Importa segni grafici da file DXF, adattandoli allo standard Pregeo
        Me.RibbonButtonImpEDM.ToolTipTitle = MsgLoader.GetMsg(988)

        '------------------proprietà agganci
        Me.RibbonButtonPropAgg.Text = MsgLoader.GetMsg(989)
        Me.RibbonButtonPropAgg.ToolTip = MsgLoader.GetMsg(990)
        Me.RibbonButtonPropAgg.ToolTipTitle = MsgLoader.GetMsg(991)

        '-----------------Firma PDF
        Me.RibbonButtonFirmaPDF.Text = MsgLoader.GetMsg(992)
        Me.RibbonButtonFirmaPDF.ToolTip = MsgLoader.GetMsg(993) ' Firma digitalmente un file
        Me.RibbonButtonFirmaPDF.ToolTipTitle = MsgLoader.GetMsg(995)

        Me.RibbonButtonSisterOut.Text = MsgLoader.GetMsg(996)
        Me.RibbonButtonSisterOut.ToolTip = MsgLoader.GetMsg(997)
        Me.RibbonButtonSisterOut.ToolTipTitle = MsgLoader.GetMsg(999)

        '--------------Misure
        Me.RibbonButtonMisCoord.Text = MsgLoader.GetMsg(332)
        Me.RibbonButtonMisCoord.ToolTip = MsgLoader.GetMsg(333)
        Me.RibbonButtonMisCoord.ToolTipTitle = MsgLoader.GetMsg(334)

        ' This repeats the distance caption already set in the CAD polyline block with the same
        ' id. Being later, this is the assignment that stays.
        Me.RibbonButtonMisDist.Text = MsgLoader.GetMsg(335)
        Me.RibbonButtonMisDist.ToolTip = MsgLoader.GetMsg(336) ' Effettua una misura di distanza
        Me.RibbonButtonMisDist.ToolTipTitle = MsgLoader.GetMsg(338)

        Me.RibbonButtonMisAng.Text = MsgLoader.GetMsg(339)
        Me.RibbonButtonMisAng.ToolTip = MsgLoader.GetMsg(340) ' Effettua una misura di angolo e permette di crearvi un libretto.
        Me.RibbonButtonMisAng.ToolTipTitle = MsgLoader.GetMsg(341)

        Me.RibbonButtonMisArea.Text = MsgLoader.GetMsg(342)
        Me.RibbonButtonMisArea.ToolTip = MsgLoader.GetMsg(343) ' Calcola perimetro e area della figura.
        Me.RibbonButtonMisArea.ToolTipTitle = MsgLoader.GetMsg(344)

        Me.RibbonButtonMisVol.Text = MsgLoader.GetMsg(345)
        Me.RibbonButtonMisVol.ToolTip = MsgLoader.GetMsg(346) ' Calcola volume figura tridimensionale
        Me.RibbonButtonMisVol.ToolTipTitle = MsgLoader.GetMsg(347)
        '---------------------------------------------------------------------


        '--------------Quotature
        Me.RibbonButtonQtPianoCAD.Text = MsgLoader.GetMsg(369)

        ' The caption of this button was set earlier from id 370 in the dimensions block. The
        ' tooltip ids 371 and 372 follow it directly.
        Me.RibbonButtonQtAgg.ToolTip = MsgLoader.GetMsg(371) ' 371	Aggiungi una quota
        Me.RibbonButtonQtAgg.ToolTipTitle = MsgLoader.GetMsg(372) ' 372	Aggiungi

        '---------------------------------------------------------------------


        'TAB contorni PF/PD
        '------------
        Me.RibbonButtonContNC.ToolTip = MsgLoader.GetMsg(1000) ' Crea nuova linea di contorno
        ' The PF/PD contour buttons get only tooltips in this routine, never a caption. Each pair
        ' skips one id, for example 1000 then 1002, so the entries in between are not read here.
        Me.RibbonButtonContNC.ToolTipTitle = MsgLoader.GetMsg(1002)

        Me.RibbonButtonContRC.ToolTip = MsgLoader.GetMsg(1003) ' Rimuovi l'ultima linea di contorno creata o aggiunta
        Me.RibbonButtonContRC.ToolTipTitle = MsgLoader.GetMsg(1005)

        Me.RibbonButtonContVC.ToolTip = MsgLoader.GetMsg(1006) ' Visualizza la lista delle linee di contorno create o aggiunte
        Me.RibbonButtonContVC.ToolTipTitle = MsgLoader.GetMsg(1008)

        Me.RibbonButtonContNT.ToolTip = MsgLoader.GetMsg(1009) ' Crea nuovo testo di contorno
        Me.RibbonButtonContNT.ToolTipTitle = MsgLoader.GetMsg(1011)

        Me.RibbonButtonContRT.ToolTip = MsgLoader.GetMsg(1012) ' Rimuove l'ultimo testo di contorno creato o aggiunto
        Me.RibbonButtonContRT.ToolTipTitle = MsgLoader.GetMsg(1014)

        Me.RibbonButtonContVT.ToolTip = MsgLoader.GetMsg(1015) ' Visualizza la lista dei testi di contorno creati o aggiunti
        Me.RibbonButtonContVT.ToolTipTitle = MsgLoader.GetMsg(1017)

        Me.RibbonButtonContNP.ToolTip = MsgLoader.GetMsg(1018) ' Crea nuovo punto
        Me.RibbonButtonContNP.ToolTipTitle = MsgLoader.GetMsg(1020)

        Me.RibbonButtonContRP.ToolTip = MsgLoader.GetMsg(1021) ' Rimuove l'ultimo punto creato o aggiunto a contorno
        Me.RibbonButtonContRP.ToolTipTitle = MsgLoader.GetMsg(1023)

        Me.RibbonButtonContVP.ToolTip = MsgLoader.GetMsg(1024) ' Visualizza la lista dei punti creati, aggiunti o aggregati a contorno
        Me.RibbonButtonContVP.ToolTipTitle = MsgLoader.GetMsg(1026)

        '****************************************************************************

        Me.RibbonButtonExpShape.Text = MsgLoader.GetMsg(543) 'Shape

        ' Same rule as the orb items above: the ellipsis is added here, not stored in the
        ' catalogue entry.
        Me.RibbonOrbMenuCheckUpdates.Text = MsgLoader.GetMsg(1577) & "..."

        Me.RibbonButtonEditaLibretto.Text = MsgLoader.GetMsg(1588)
        Me.RibbonButtonImportaFile.Text = MsgLoader.GetMsg(1589)
        Me.RibbonButtonCompensazioneAltimetrica.Text = MsgLoader.GetMsg(1590)
        Me.RibbonButtonNuovoLibretto.Text = MsgLoader.GetMsg(1591)
        ' This is written without Me., which reaches the same panel. Id 40141 is far outside the
        ' 1588 to 1613 run used by the surrounding field book buttons.
        RibbonPanelLibrettoCampagna.Text = MsgLoader.GetMsg(40141) 'Libretto
        Me.RibbonButtonChiamaLibretto.Text = MsgLoader.GetMsg(1608)
        Me.RibbonButtonCaricaLibretto.Text = MsgLoader.GetMsg(1609)
        Me.RibbonButtonVedilibretto.Text = MsgLoader.GetMsg(1610)
        Me.RibbonButtonAccorpaLibretti.Text = MsgLoader.GetMsg(1611)
        Me.RibbonButtonLivellazioneTrigonometrica.Text = MsgLoader.GetMsg(1612)
        Me.RibbonButtonLivellazioneGeometrica.Text = MsgLoader.GetMsg(1613)
        ' The ellipsis is appended in code as for the other orb items, so entry 11501 must not end
        ' with one.
        Me.RibbonOrbMenuAttivazione.Text = MsgLoader.GetMsg(11501) & "..."

        Me.RibbonOrbCopiaUtilità.Text = MsgLoader.GetMsg(1638)
        ' The ellipsis is added here, while RibbonOrbCopiaUtilità just above takes entry 1638
        ' without one.
        Me.RibbonOrbGestioneLavoro.Text = MsgLoader.GetMsg(1637) & "..."
        ' Id 1638 is also the caption of RibbonOrbCopiaUtilità a few lines up, so the separator
        ' and that orb item always show the same text.
        Me.RibbonSeparator1.Text = MsgLoader.GetMsg(1638)
        Me.RibbonButtonCopiaImmagine.Text = MsgLoader.GetMsg(1639)
        Me.RibbonButtonCopiaDB.Text = MsgLoader.GetMsg(1640)
        Me.RibbonButtonEGSI.Text = MsgLoader.GetMsg(2476)
        Me.RibbonButtonContAutomatico.Text = MsgLoader.GetMsg(2518)
    End Sub


End Class

Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart6()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(rito))
		Me.RibbonButtonCOGO_PicchCurva.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
		Me.RibbonButtonCOGO_PicchCurva.Image = CType(resources.GetObject("RibbonButtonCOGO_PicchCurva.Image"),System.Drawing.Image)
		Me.RibbonButtonCOGO_PicchCurva.SmallImage = CType(resources.GetObject("RibbonButtonCOGO_PicchCurva.SmallImage"),System.Drawing.Image)
		Me.RibbonButtonCOGO_PicchCurva.Text = "Picchetta curva circolare"
		Me.RibbonButtonCOGO_IntPend.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
		Me.RibbonButtonCOGO_IntPend.Image = CType(resources.GetObject("RibbonButtonCOGO_IntPend.Image"),System.Drawing.Image)
		Me.RibbonButtonCOGO_IntPend.SmallImage = CType(resources.GetObject("RibbonButtonCOGO_IntPend.SmallImage"),System.Drawing.Image)
		Me.RibbonButtonCOGO_IntPend.Text = "Intersezione di pendenze"
		Me.RibbonButtonPtiCaratt.Image = CType(resources.GetObject("RibbonButtonPtiCaratt.Image"),System.Drawing.Image)
		Me.RibbonButtonPtiCaratt.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
		Me.RibbonButtonPtiCaratt.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
		Me.RibbonButtonPtiCaratt.SmallImage = CType(resources.GetObject("RibbonButtonPtiCaratt.SmallImage"),System.Drawing.Image)
		Me.RibbonButtonPtiCaratt.Text = "Punti caratt."
		Me.RibbonButtonPtiCaratt.ToolTip = "Comando: PTCARATT"
		Me.RibbonButtonPtiCaratt.ToolTipTitle = "Punti caratteristici delle entità CAD"
		Me.RibbonButtonPropPtiTopo.Image = CType(resources.GetObject("RibbonButtonPropPtiTopo.Image"),System.Drawing.Image)
		Me.RibbonButtonPropPtiTopo.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
		Me.RibbonButtonPropPtiTopo.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
		Me.RibbonButtonPropPtiTopo.SmallImage = CType(resources.GetObject("RibbonButtonPropPtiTopo.SmallImage"),System.Drawing.Image)
		Me.RibbonButtonPropPtiTopo.Text = "Proprietà"
		Me.RibbonButtonPropPtiTopo.ToolTip = "Comando: PTPROP"
		Me.RibbonButtonPropPtiTopo.ToolTipTitle = "Modifica le propietà dei punti topografici"
		Me.RibbonButtonTabPtiTopo.Image = CType(resources.GetObject("RibbonButtonTabPtiTopo.Image"),System.Drawing.Image)
		Me.RibbonButtonTabPtiTopo.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
		Me.RibbonButtonTabPtiTopo.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
		Me.RibbonButtonTabPtiTopo.SmallImage = CType(resources.GetObject("RibbonButtonTabPtiTopo.SmallImage"),System.Drawing.Image)
		Me.RibbonButtonTabPtiTopo.Text = "Tabella punti"
		Me.RibbonButtonTabPtiTopo.ToolTip = "Comando: PTTABELLA"
		Me.RibbonButtonTabPtiTopo.ToolTipTitle = "Visualizza la tabella dei punti topografici"
		Me.RibbonButtonEditSimb.Image = CType(resources.GetObject("RibbonButtonEditSimb.Image"),System.Drawing.Image)
		Me.RibbonButtonEditSimb.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
		Me.RibbonButtonEditSimb.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
		Me.RibbonButtonEditSimb.SmallImage = CType(resources.GetObject("RibbonButtonEditSimb.SmallImage"),System.Drawing.Image)
		Me.RibbonButtonEditSimb.Text = "Editor simboli"
		Me.RibbonButtonEditSimb.ToolTip = "Comando: EDITSIMB"
		Me.RibbonButtonEditSimb.ToolTipTitle = "Editor dei simboli topografici"
		Me.RibbonButtonRinPti.Image = CType(resources.GetObject("RibbonButtonRinPti.Image"),System.Drawing.Image)
		Me.RibbonButtonRinPti.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
		Me.RibbonButtonRinPti.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
		Me.RibbonButtonRinPti.SmallImage = CType(resources.GetObject("RibbonButtonRinPti.SmallImage"),System.Drawing.Image)
		Me.RibbonButtonRinPti.Text = "Rinomia punti"
		Me.RibbonButtonRinPti.ToolTip = "Comando: PTRINSEQ"
		Me.RibbonButtonRinPti.ToolTipTitle = "Rinomina punti in sequenza"
		Me.RibbonButtonPropByTxt.Image = CType(resources.GetObject("RibbonButtonPropByTxt.Image"),System.Drawing.Image)
		Me.RibbonButtonPropByTxt.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
		Me.RibbonButtonPropByTxt.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
		Me.RibbonButtonPropByTxt.SmallImage = CType(resources.GetObject("RibbonButtonPropByTxt.SmallImage"),System.Drawing.Image)
		Me.RibbonButtonPropByTxt.Text = "Proprietà da testo"
		Me.RibbonButtonPropByTxt.ToolTip = "Comando: PTPROPTXT"
		Me.RibbonButtonPropByTxt.ToolTipTitle = "Modifica proprietà da testo vicino"
		Me.RibbonButtonOffSetTxtTopo.Image = CType(resources.GetObject("RibbonButtonOffSetTxtTopo.Image"),System.Drawing.Image)
		Me.RibbonButtonOffSetTxtTopo.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
		Me.RibbonButtonOffSetTxtTopo.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
		Me.RibbonButtonOffSetTxtTopo.SmallImage = CType(resources.GetObject("RibbonButtonOffSetTxtTopo.SmallImage"),System.Drawing.Image)
		Me.RibbonButtonOffSetTxtTopo.Text = "Offset testi"
		Me.RibbonButtonOffSetTxtTopo.ToolTip = "Comando: PTOFFSET"
		Me.RibbonButtonOffSetTxtTopo.ToolTipTitle = "Modifica graficamente l'offset punto-testo"
		Me.RibbonButtonAssocia.DrawIconsBar = False
		Me.RibbonButtonAssocia.DropDownItems.Add(Me.RibbonButtonAssBlocco)
		Me.RibbonButtonAssocia.DropDownItems.Add(Me.RibbonButtonAssImg)
		Me.RibbonButtonAssocia.Image = CType(resources.GetObject("RibbonButtonAssocia.Image"),System.Drawing.Image)
		Me.RibbonButtonAssocia.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
		Me.RibbonButtonAssocia.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
		Me.RibbonButtonAssocia.SmallImage = CType(resources.GetObject("RibbonButtonAssocia.SmallImage"),System.Drawing.Image)
		Me.RibbonButtonAssocia.Style = System.Windows.Forms.RibbonButtonStyle.DropDown
		Me.RibbonButtonAssocia.Text = "Associazioni"
		Me.RibbonButtonAssocia.ToolTip = "Accocia immagini o blocchi ai punti topografici"
		Me.RibbonButtonAssocia.ToolTipTitle = "Associa entità a punto"
		Me.RibbonButtonAssBlocco.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
		Me.RibbonButtonAssBlocco.Image = CType(resources.GetObject("RibbonButtonAssBlocco.Image"),System.Drawing.Image)
		Me.RibbonButtonAssBlocco.SmallImage = CType(resources.GetObject("RibbonButtonAssBlocco.SmallImage"),System.Drawing.Image)
		Me.RibbonButtonAssBlocco.Text = "Associa blocco CAD"
		Me.RibbonButtonAssImg.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
		Me.RibbonButtonAssImg.Image = CType(resources.GetObject("RibbonButtonAssImg.Image"),System.Drawing.Image)
		Me.RibbonButtonAssImg.SmallImage = CType(resources.GetObject("RibbonButtonAssImg.SmallImage"),System.Drawing.Image)
		Me.RibbonButtonAssImg.Text = "Associa immagine a punto"
		Me.RibbonPanelTrasformazioni.ButtonMoreVisible = False
		Me.RibbonPanelTrasformazioni.Items.Add(Me.RibbonButtonSistemaRiferimento)
		Me.RibbonPanelTrasformazioni.Items.Add(Me.RibbonButtonRoto)
		Me.RibbonPanelTrasformazioni.Items.Add(Me.RibbonButtonConversione)
		Me.RibbonPanelTrasformazioni.Text = "Trasformazioni"
		Me.RibbonButtonSistemaRiferimento.DropDownItems.Add(Me.RibbonButtonPredefinito)
		Me.RibbonButtonSistemaRiferimento.DropDownItems.Add(Me.RibbonButtonSistemaLocale)
		Me.RibbonButtonSistemaRiferimento.Image = CType(resources.GetObject("RibbonButtonSistemaRiferimento.Image"),System.Drawing.Image)
		Me.RibbonButtonSistemaRiferimento.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
		Me.RibbonButtonSistemaRiferimento.SmallImage = CType(resources.GetObject("RibbonButtonSistemaRiferimento.SmallImage"),System.Drawing.Image)
		Me.RibbonButtonSistemaRiferimento.Style = System.Windows.Forms.RibbonButtonStyle.DropDown
		Me.RibbonButtonSistemaRiferimento.Text = "Sistema di riferimento"
		Me.RibbonButtonPredefinito.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
		Me.RibbonButtonPredefinito.Image = CType(resources.GetObject("RibbonButtonPredefinito.Image"),System.Drawing.Image)
		Me.RibbonButtonPredefinito.SmallImage = CType(resources.GetObject("RibbonButtonPredefinito.SmallImage"),System.Drawing.Image)
		Me.RibbonButtonPredefinito.Text = "Sistema di riferimento predefinito..."
		Me.RibbonButtonSistemaLocale.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
		Me.RibbonButtonSistemaLocale.Image = CType(resources.GetObject("RibbonButtonSistemaLocale.Image"),System.Drawing.Image)
		Me.RibbonButtonSistemaLocale.SmallImage = CType(resources.GetObject("RibbonButtonSistemaLocale.SmallImage"),System.Drawing.Image)
		Me.RibbonButtonSistemaLocale.Text = "Sistema di riferimento locale..."
		Me.RibbonButtonRoto.DropDownItems.Add(Me.RibbonButtontaslapuntitopo)
		Me.RibbonButtonRoto.DropDownItems.Add(Me.RibbonButtonrototrasla2d3d)
		Me.RibbonButtonRoto.Image = CType(resources.GetObject("RibbonButtonRoto.Image"),System.Drawing.Image)
		Me.RibbonButtonRoto.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
		Me.RibbonButtonRoto.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
		Me.RibbonButtonRoto.SmallImage = CType(resources.GetObject("RibbonButtonRoto.SmallImage"),System.Drawing.Image)
		Me.RibbonButtonRoto.Style = System.Windows.Forms.RibbonButtonStyle.DropDown
		Me.RibbonButtonRoto.Text = "Rototraslazione"
		Me.RibbonButtontaslapuntitopo.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
		Me.RibbonButtontaslapuntitopo.Image = CType(resources.GetObject("RibbonButtontaslapuntitopo.Image"),System.Drawing.Image)
		Me.RibbonButtontaslapuntitopo.SmallImage = CType(resources.GetObject("RibbonButtontaslapuntitopo.SmallImage"),System.Drawing.Image)
		Me.RibbonButtontaslapuntitopo.Text = "Trasla punti"
		Me.RibbonButtonrototrasla2d3d.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
		Me.RibbonButtonrototrasla2d3d.Image = CType(resources.GetObject("RibbonButtonrototrasla2d3d.Image"),System.Drawing.Image)
		Me.RibbonButtonrototrasla2d3d.SmallImage = CType(resources.GetObject("RibbonButtonrototrasla2d3d.SmallImage"),System.Drawing.Image)
		Me.RibbonButtonrototrasla2d3d.Text = "Rototrasla 2D 3D"
		Me.RibbonButtonConversione.Image = CType(resources.GetObject("RibbonButtonConversione.Image"),System.Drawing.Image)
		Me.RibbonButtonConversione.SmallImage = CType(resources.GetObject("RibbonButtonConversione.SmallImage"),System.Drawing.Image)
		Me.RibbonButtonConversione.Text = "Conversione coordinate"
		Me.RibbonPanelLibrettoCampagna.ButtonMoreVisible = False
		Me.RibbonPanelLibrettoCampagna.Items.Add(Me.RibbonButtonEditaLibretto)
		Me.RibbonPanelLibrettoCampagna.Items.Add(Me.RibbonButtonImportaFile)
		Me.RibbonPanelLibrettoCampagna.Items.Add(Me.RibbonButtonEsportaFile)
		Me.RibbonPanelLibrettoCampagna.Items.Add(Me.RibbonButtonCompensazioneAltimetrica)
		Me.RibbonPanelLibrettoCampagna.Items.Add(Me.RibbonButtonSchemaLibretto)
		Me.RibbonPanelLibrettoCampagna.Text = "Libretto di campagna"
		Me.RibbonButtonEditaLibretto.DropDownItems.Add(Me.RibbonButtonNuovoLibretto)
		Me.RibbonButtonEditaLibretto.DropDownItems.Add(Me.RibbonButtonChiamaLibretto)
		Me.RibbonButtonEditaLibretto.DropDownItems.Add(Me.RibbonButtonCaricaLibretto)
		Me.RibbonButtonEditaLibretto.DropDownItems.Add(Me.RibbonButtonVedilibretto)
		Me.RibbonButtonEditaLibretto.DropDownItems.Add(Me.RibbonButtonPregeo)
		Me.RibbonButtonEditaLibretto.DropDownItems.Add(Me.RibbonButtonAccorpaLibretti)
		Me.RibbonButtonEditaLibretto.Image = CType(resources.GetObject("RibbonButtonEditaLibretto.Image"),System.Drawing.Image)
		Me.RibbonButtonEditaLibretto.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
		Me.RibbonButtonEditaLibretto.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
		Me.RibbonButtonEditaLibretto.SmallImage = CType(resources.GetObject("RibbonButtonEditaLibretto.SmallImage"),System.Drawing.Image)
		Me.RibbonButtonEditaLibretto.Style = System.Windows.Forms.RibbonButtonStyle.DropDown
		Me.RibbonButtonEditaLibretto.Text = "Edita libretto"
		Me.RibbonButtonNuovoLibretto.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
		Me.RibbonButtonNuovoLibretto.Image = CType(resources.GetObject("RibbonButtonNuovoLibretto.Image"),System.Drawing.Image)
		Me.RibbonButtonNuovoLibretto.SmallImage = CType(resources.GetObject("RibbonButtonNuovoLibretto.SmallImage"),System.Drawing.Image)
		Me.RibbonButtonNuovoLibretto.Text = "Nuovo libretto (manuale)"
		Me.RibbonButtonChiamaLibretto.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
		Me.RibbonButtonChiamaLibretto.Image = CType(resources.GetObject("RibbonButtonChiamaLibretto.Image"),System.Drawing.Image)
		Me.RibbonButtonChiamaLibretto.SmallImage = CType(resources.GetObject("RibbonButtonChiamaLibretto.SmallImage"),System.Drawing.Image)
		Me.RibbonButtonChiamaLibretto.Text = "Chiama libretto esistente"
		Me.RibbonButtonCaricaLibretto.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
		Me.RibbonButtonCaricaLibretto.Image = CType(resources.GetObject("RibbonButtonCaricaLibretto.Image"),System.Drawing.Image)
		Me.RibbonButtonCaricaLibretto.SmallImage = CType(resources.GetObject("RibbonButtonCaricaLibretto.SmallImage"),System.Drawing.Image)
		Me.RibbonButtonCaricaLibretto.Text = "Crea libretto da file"
		Me.RibbonButtonVedilibretto.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
		Me.RibbonButtonVedilibretto.Image = CType(resources.GetObject("RibbonButtonVedilibretto.Image"),System.Drawing.Image)
		Me.RibbonButtonVedilibretto.SmallImage = CType(resources.GetObject("RibbonButtonVedilibretto.SmallImage"),System.Drawing.Image)
		Me.RibbonButtonVedilibretto.Text = "Libretto da lavoro"
		Me.RibbonButtonPregeo.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
		Me.RibbonButtonPregeo.Image = CType(resources.GetObject("RibbonButtonPregeo.Image"),System.Drawing.Image)
		Me.RibbonButtonPregeo.SmallImage = CType(resources.GetObject("RibbonButtonPregeo.SmallImage"),System.Drawing.Image)
		Me.RibbonButtonPregeo.Text = "Importa file DAT"
		Me.RibbonButtonPregeo.Visible = False
		Me.RibbonButtonAccorpaLibretti.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
		Me.RibbonButtonAccorpaLibretti.Image = CType(resources.GetObject("RibbonButtonAccorpaLibretti.Image"),System.Drawing.Image)
		Me.RibbonButtonAccorpaLibretti.SmallImage = CType(resources.GetObject("RibbonButtonAccorpaLibretti.SmallImage"),System.Drawing.Image)
		Me.RibbonButtonAccorpaLibretti.Text = "Accorpa libretti"
		Me.RibbonButtonImportaFile.DropDownItems.Add(Me.RibbonButtonR1Plus)
		Me.RibbonButtonImportaFile.DropDownItems.Add(Me.RibbonButtonR2Plus)
		Me.RibbonButtonImportaFile.DropDownItems.Add(Me.RibbonButtonR2L)
		Me.RibbonButtonImportaFile.DropDownItems.Add(Me.RibbonButtonR2W)
		Me.RibbonButtonImportaFile.Image = CType(resources.GetObject("RibbonButtonImportaFile.Image"),System.Drawing.Image)
		Me.RibbonButtonImportaFile.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
		Me.RibbonButtonImportaFile.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
		Me.RibbonButtonImportaFile.SmallImage = CType(resources.GetObject("RibbonButtonImportaFile.SmallImage"),System.Drawing.Image)
		Me.RibbonButtonImportaFile.Style = System.Windows.Forms.RibbonButtonStyle.DropDown
		Me.RibbonButtonImportaFile.Text = "Importa    libretto"
		Me.RibbonButtonR1Plus.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
		Me.RibbonButtonR1Plus.Image = CType(resources.GetObject("RibbonButtonR1Plus.Image"),System.Drawing.Image)
		Me.RibbonButtonR1Plus.SmallImage = CType(resources.GetObject("RibbonButtonR1Plus.SmallImage"),System.Drawing.Image)
		Me.RibbonButtonR1Plus.Text = "R1 Plus"
		Me.RibbonButtonR2Plus.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
		Me.RibbonButtonR2Plus.Image = CType(resources.GetObject("RibbonButtonR2Plus.Image"),System.Drawing.Image)
		Me.RibbonButtonR2Plus.SmallImage = CType(resources.GetObject("RibbonButtonR2Plus.SmallImage"),System.Drawing.Image)
		Me.RibbonButtonR2Plus.Text = "R2/R2S Plus"
		Me.RibbonButtonR2L.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
		Me.RibbonButtonR2L.Image = CType(resources.GetObject("RibbonButtonR2L.Image"),System.Drawing.Image)
		Me.RibbonButtonR2L.SmallImage = CType(resources.GetObject("RibbonButtonR2L.SmallImage"),System.Drawing.Image)
		Me.RibbonButtonR2L.Text = "R2L Plus"
		Me.RibbonButtonR2W.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
		Me.RibbonButtonR2W.DropDownItems.Add(Me.RibbonButtonFieldGenius)
		Me.RibbonButtonR2W.DropDownItems.Add(Me.RibbonButtonSurvCE)
		Me.RibbonButtonR2W.DropDownItems.Add(Me.RibbonButtonAntasMobile)
		Me.RibbonButtonR2W.Image = CType(resources.GetObject("RibbonButtonR2W.Image"),System.Drawing.Image)
		Me.RibbonButtonR2W.SmallImage = CType(resources.GetObject("RibbonButtonR2W.SmallImage"),System.Drawing.Image)
		Me.RibbonButtonR2W.Style = System.Windows.Forms.RibbonButtonStyle.DropDown
		Me.RibbonButtonR2W.Text = "R2W"
		Me.RibbonButtonFieldGenius.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
		Me.RibbonButtonFieldGenius.Image = CType(resources.GetObject("RibbonButtonFieldGenius.Image"),System.Drawing.Image)
		Me.RibbonButtonFieldGenius.SmallImage = CType(resources.GetObject("RibbonButtonFieldGenius.SmallImage"),System.Drawing.Image)
		Me.RibbonButtonFieldGenius.Text = "FieldGenius (*.raw)"
		Me.RibbonButtonSurvCE.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
		Me.RibbonButtonSurvCE.Image = CType(resources.GetObject("RibbonButtonSurvCE.Image"),System.Drawing.Image)
		Me.RibbonButtonSurvCE.SmallImage = CType(resources.GetObject("RibbonButtonSurvCE.SmallImage"),System.Drawing.Image)
		Me.RibbonButtonSurvCE.Text = "SurvCE (*.rw5)"
		Me.RibbonButtonAntasMobile.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
		Me.RibbonButtonAntasMobile.Image = CType(resources.GetObject("RibbonButtonAntasMobile.Image"),System.Drawing.Image)
		Me.RibbonButtonAntasMobile.SmallImage = CType(resources.GetObject("RibbonButtonAntasMobile.SmallImage"),System.Drawing.Image)
		Me.RibbonButtonAntasMobile.Text = "AntasMobile (*.csv)"
		Me.RibbonButtonEsportaFile.DropDownItems.Add(Me.RibbonButtonER1plus)
		Me.RibbonButtonEsportaFile.DropDownItems.Add(Me.RibbonButtonER2Plus)
		Me.RibbonButtonEsportaFile.DropDownItems.Add(Me.RibbonButtonER2LPlus)
		Me.RibbonButtonEsportaFile.DropDownItems.Add(Me.RibbonButtonER2W)
		Me.RibbonButtonEsportaFile.DropDownItems.Add(Me.RibbonButtonEGSI)
		Me.RibbonButtonEsportaFile.Image = CType(resources.GetObject("RibbonButtonEsportaFile.Image"),System.Drawing.Image)
		Me.RibbonButtonEsportaFile.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
		Me.RibbonButtonEsportaFile.SmallImage = CType(resources.GetObject("RibbonButtonEsportaFile.SmallImage"),System.Drawing.Image)
		Me.RibbonButtonEsportaFile.Style = System.Windows.Forms.RibbonButtonStyle.DropDown
		Me.RibbonButtonEsportaFile.Text = "Esporta coordinate"
		Me.RibbonButtonER1plus.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
		Me.RibbonButtonER1plus.Image = CType(resources.GetObject("RibbonButtonER1plus.Image"),System.Drawing.Image)
		Me.RibbonButtonER1plus.SmallImage = CType(resources.GetObject("RibbonButtonER1plus.SmallImage"),System.Drawing.Image)
		Me.RibbonButtonER1plus.Text = "R1 Plus"
		Me.RibbonButtonER2Plus.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
		Me.RibbonButtonER2Plus.Image = CType(resources.GetObject("RibbonButtonER2Plus.Image"),System.Drawing.Image)
		Me.RibbonButtonER2Plus.SmallImage = CType(resources.GetObject("RibbonButtonER2Plus.SmallImage"),System.Drawing.Image)
		Me.RibbonButtonER2Plus.Text = "R2/R2S Plus"
		Me.RibbonButtonER2LPlus.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
		Me.RibbonButtonER2LPlus.Image = CType(resources.GetObject("RibbonButtonER2LPlus.Image"),System.Drawing.Image)
		Me.RibbonButtonER2LPlus.SmallImage = CType(resources.GetObject("RibbonButtonER2LPlus.SmallImage"),System.Drawing.Image)
		Me.RibbonButtonER2LPlus.Text = "R2LPlus"
		Me.RibbonButtonER2W.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
		Me.RibbonButtonER2W.DropDownItems.Add(Me.RibbonButtonE_RAW)
		Me.RibbonButtonER2W.DropDownItems.Add(Me.RibbonButtonE_RW5)
		Me.RibbonButtonER2W.DropDownItems.Add(Me.RibbonButtonEAntas)
		Me.RibbonButtonER2W.Image = CType(resources.GetObject("RibbonButtonER2W.Image"),System.Drawing.Image)
		Me.RibbonButtonER2W.SmallImage = CType(resources.GetObject("RibbonButtonER2W.SmallImage"),System.Drawing.Image)
		Me.RibbonButtonER2W.Style = System.Windows.Forms.RibbonButtonStyle.DropDown
		Me.RibbonButtonER2W.Text = "R2W"
		Me.RibbonButtonE_RAW.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
		Me.RibbonButtonE_RAW.Image = CType(resources.GetObject("RibbonButtonE_RAW.Image"),System.Drawing.Image)
		Me.RibbonButtonE_RAW.SmallImage = CType(resources.GetObject("RibbonButtonE_RAW.SmallImage"),System.Drawing.Image)
		Me.RibbonButtonE_RAW.Text = "FieldGenius (*.raw)"
		Me.RibbonButtonE_RW5.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
		Me.RibbonButtonE_RW5.Image = CType(resources.GetObject("RibbonButtonE_RW5.Image"),System.Drawing.Image)
		Me.RibbonButtonE_RW5.SmallImage = CType(resources.GetObject("RibbonButtonE_RW5.SmallImage"),System.Drawing.Image)
		Me.RibbonButtonE_RW5.Text = "SurvCE (*.rw5)"
		Me.RibbonButtonEAntas.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
		Me.RibbonButtonEAntas.Image = CType(resources.GetObject("RibbonButtonEAntas.Image"),System.Drawing.Image)
		Me.RibbonButtonEAntas.SmallImage = CType(resources.GetObject("RibbonButtonEAntas.SmallImage"),System.Drawing.Image)
		Me.RibbonButtonEAntas.Text = "AntasMobile (*.csv)"
		Me.RibbonButtonEGSI.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
		Me.RibbonButtonEGSI.DropDownItems.Add(Me.RibbonButtonEGSI16)
		Me.RibbonButtonEGSI.DropDownItems.Add(Me.RibbonButtonEGSI8)
		Me.RibbonButtonEGSI.Image = CType(resources.GetObject("RibbonButtonEGSI.Image"),System.Drawing.Image)
		Me.RibbonButtonEGSI.SmallImage = CType(resources.GetObject("RibbonButtonEGSI.SmallImage"),System.Drawing.Image)
		Me.RibbonButtonEGSI.Style = System.Windows.Forms.RibbonButtonStyle.DropDown
		Me.RibbonButtonEGSI.Tag = ""
		Me.RibbonButtonEGSI.Text = "File GSI"
		Me.RibbonButtonEGSI16.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
		Me.RibbonButtonEGSI16.Image = CType(resources.GetObject("RibbonButtonEGSI16.Image"),System.Drawing.Image)
		Me.RibbonButtonEGSI16.SmallImage = CType(resources.GetObject("RibbonButtonEGSI16.SmallImage"),System.Drawing.Image)
		Me.RibbonButtonEGSI16.Text = "16 bit"
		Me.RibbonButtonEGSI8.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
		Me.RibbonButtonEGSI8.Image = CType(resources.GetObject("RibbonButtonEGSI8.Image"),System.Drawing.Image)
		Me.RibbonButtonEGSI8.SmallImage = CType(resources.GetObject("RibbonButtonEGSI8.SmallImage"),System.Drawing.Image)
		Me.RibbonButtonEGSI8.Text = "8 bit"
		Me.RibbonButtonCompensazioneAltimetrica.DropDownItems.Add(Me.RibbonButtonLivellazioneTrigonometrica)
		Me.RibbonButtonCompensazioneAltimetrica.DropDownItems.Add(Me.RibbonButtonLivellazioneGeometrica)
		Me.RibbonButtonCompensazioneAltimetrica.Image = CType(resources.GetObject("RibbonButtonCompensazioneAltimetrica.Image"),System.Drawing.Image)
		Me.RibbonButtonCompensazioneAltimetrica.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
		Me.RibbonButtonCompensazioneAltimetrica.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
		Me.RibbonButtonCompensazioneAltimetrica.SmallImage = CType(resources.GetObject("RibbonButtonCompensazioneAltimetrica.SmallImage"),System.Drawing.Image)
		Me.RibbonButtonCompensazioneAltimetrica.Style = System.Windows.Forms.RibbonButtonStyle.DropDown
		Me.RibbonButtonCompensazioneAltimetrica.Text = "Compensazione altimetrica"
		Me.RibbonButtonLivellazioneTrigonometrica.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
		Me.RibbonButtonLivellazioneTrigonometrica.Image = CType(resources.GetObject("RibbonButtonLivellazioneTrigonometrica.Image"),System.Drawing.Image)
		Me.RibbonButtonLivellazioneTrigonometrica.SmallImage = CType(resources.GetObject("RibbonButtonLivellazioneTrigonometrica.SmallImage"),System.Drawing.Image)
		Me.RibbonButtonLivellazioneTrigonometrica.Text = "Livellazione trigonometrica"
		Me.RibbonButtonLivellazioneGeometrica.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
		Me.RibbonButtonLivellazioneGeometrica.Image = CType(resources.GetObject("RibbonButtonLivellazioneGeometrica.Image"),System.Drawing.Image)
		Me.RibbonButtonLivellazioneGeometrica.SmallImage = CType(resources.GetObject("RibbonButtonLivellazioneGeometrica.SmallImage"),System.Drawing.Image)
		Me.RibbonButtonLivellazioneGeometrica.Text = "Livellazione geometrica"
		Me.RibbonButtonSchemaLibretto.DropDownItems.Add(Me.RibbonButtonON)
		Me.RibbonButtonSchemaLibretto.DropDownItems.Add(Me.RibbonButtonOFF)
		Me.RibbonButtonSchemaLibretto.DropDownItems.Add(Me.RibbonOpzioni)
		Me.RibbonButtonSchemaLibretto.Image = CType(resources.GetObject("RibbonButtonSchemaLibretto.Image"),System.Drawing.Image)
		Me.RibbonButtonSchemaLibretto.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
		Me.RibbonButtonSchemaLibretto.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
		Me.RibbonButtonSchemaLibretto.SmallImage = CType(resources.GetObject("RibbonButtonSchemaLibretto.SmallImage"),System.Drawing.Image)
		Me.RibbonButtonSchemaLibretto.Style = System.Windows.Forms.RibbonButtonStyle.DropDown
		Me.RibbonButtonSchemaLibretto.Text = "Schema libretto"
		Me.RibbonButtonON.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
		Me.RibbonButtonON.Image = CType(resources.GetObject("RibbonButtonON.Image"),System.Drawing.Image)
		Me.RibbonButtonON.SmallImage = CType(resources.GetObject("RibbonButtonON.SmallImage"),System.Drawing.Image)
		Me.RibbonButtonON.Text = "On"
		Me.RibbonButtonOFF.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
		Me.RibbonButtonOFF.Image = CType(resources.GetObject("RibbonButtonOFF.Image"),System.Drawing.Image)
		Me.RibbonButtonOFF.SmallImage = CType(resources.GetObject("RibbonButtonOFF.SmallImage"),System.Drawing.Image)
		Me.RibbonButtonOFF.Text = "Off"
		Me.RibbonOpzioni.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
		Me.RibbonOpzioni.Image = CType(resources.GetObject("RibbonOpzioni.Image"),System.Drawing.Image)
		Me.RibbonOpzioni.SmallImage = CType(resources.GetObject("RibbonOpzioni.SmallImage"),System.Drawing.Image)
		Me.RibbonOpzioni.Text = "Opzioni schema libretto"
		Me.RibbonTabContorni.Panels.Add(Me.RibbonPanelContPregeo)
		Me.RibbonTabContorni.Panels.Add(Me.RibbonPanelContEDM)
		Me.RibbonTabContorni.Panels.Add(Me.RibbonPanelContDTM)
		Me.RibbonTabContorni.Panels.Add(Me.RibbonPanelModifCont)
		Me.RibbonTabContorni.Text = "CONTORNI"
		Me.RibbonTabContorni.ToolTip = "Gestione dei contorni Pregeo e DTM e delle particelle catastali"
		Me.RibbonTabContorni.ToolTipImage = CType(resources.GetObject("RibbonTabContorni.ToolTipImage"),System.Drawing.Image)
		Me.RibbonTabContorni.ToolTipTitle = "Contorni e particelle"
		Me.RibbonPanelContPregeo.ButtonMoreVisible = False
		Me.RibbonPanelContPregeo.Items.Add(Me.RibbonButtonContNC)
		Me.RibbonPanelContPregeo.Items.Add(Me.RibbonButtonContRC)
		Me.RibbonPanelContPregeo.Items.Add(Me.RibbonButtonContVC)
		Me.RibbonPanelContPregeo.Items.Add(Me.RibbonButtonContNT)
		Me.RibbonPanelContPregeo.Items.Add(Me.RibbonButtonContRT)
		Me.RibbonPanelContPregeo.Items.Add(Me.RibbonButtonContVT)
		Me.RibbonPanelContPregeo.Items.Add(Me.RibbonButtonContNP)
		Me.RibbonPanelContPregeo.Items.Add(Me.RibbonButtonContRP)
		Me.RibbonPanelContPregeo.Items.Add(Me.RibbonButtonContVP)
		Me.RibbonPanelContPregeo.Text = "Pregeo"
		Me.RibbonButtonContNC.Image = CType(resources.GetObject("RibbonButtonContNC.Image"),System.Drawing.Image)
		Me.RibbonButtonContNC.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
		Me.RibbonButtonContNC.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
		Me.RibbonButtonContNC.SmallImage = CType(resources.GetObject("RibbonButtonContNC.SmallImage"),System.Drawing.Image)
		Me.RibbonButtonContNC.Text = "NC"
		Me.RibbonButtonContNC.ToolTip = "Comando: CONTORNONC"
		Me.RibbonButtonContNC.ToolTipTitle = "Disegna contorno NC"
		Me.RibbonButtonContRC.Image = CType(resources.GetObject("RibbonButtonContRC.Image"),System.Drawing.Image)
		Me.RibbonButtonContRC.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
		Me.RibbonButtonContRC.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
		Me.RibbonButtonContRC.SmallImage = CType(resources.GetObject("RibbonButtonContRC.SmallImage"),System.Drawing.Image)
		Me.RibbonButtonContRC.Text = "RC"
		Me.RibbonButtonContRC.ToolTip = "Comando: CONTORNORC"
		Me.RibbonButtonContRC.ToolTipTitle = "Disegna contorno RC"
		Me.RibbonButtonContVC.Image = CType(resources.GetObject("RibbonButtonContVC.Image"),System.Drawing.Image)
		Me.RibbonButtonContVC.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
		Me.RibbonButtonContVC.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
		Me.RibbonButtonContVC.SmallImage = CType(resources.GetObject("RibbonButtonContVC.SmallImage"),System.Drawing.Image)
		Me.RibbonButtonContVC.Text = "VC"
		Me.RibbonButtonContVC.ToolTip = "Comando: CONTORNOVC"
		Me.RibbonButtonContVC.ToolTipTitle = "Disegna contorno VC"
		Me.RibbonButtonContNT.Image = CType(resources.GetObject("RibbonButtonContNT.Image"),System.Drawing.Image)
		Me.RibbonButtonContNT.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
		Me.RibbonButtonContNT.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
		Me.RibbonButtonContNT.SmallImage = CType(resources.GetObject("RibbonButtonContNT.SmallImage"),System.Drawing.Image)
		Me.RibbonButtonContNT.Text = "NT"
		Me.RibbonButtonContNT.ToolTip = "Comando: CONTORNONT"
		Me.RibbonButtonContNT.ToolTipTitle = "Disegna contorno NT"
		Me.RibbonButtonContRT.Image = CType(resources.GetObject("RibbonButtonContRT.Image"),System.Drawing.Image)
		Me.RibbonButtonContRT.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
		Me.RibbonButtonContRT.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
		Me.RibbonButtonContRT.SmallImage = CType(resources.GetObject("RibbonButtonContRT.SmallImage"),System.Drawing.Image)
		Me.RibbonButtonContRT.Text = "RT"
		Me.RibbonButtonContRT.ToolTip = "Comando: CONTORNORT"
		Me.RibbonButtonContRT.ToolTipTitle = "Disegna contorno RT"
		Me.RibbonButtonContVT.Image = CType(resources.GetObject("RibbonButtonContVT.Image"),System.Drawing.Image)
		Me.RibbonButtonContVT.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
		Me.RibbonButtonContVT.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
		Me.RibbonButtonContVT.SmallImage = CType(resources.GetObject("RibbonButtonContVT.SmallImage"),System.Drawing.Image)
		Me.RibbonButtonContVT.Text = "VT"
		Me.RibbonButtonContVT.ToolTip = "Comando: CONTORNOVT"
		Me.RibbonButtonContVT.ToolTipTitle = "Disegna contorno VT"
		Me.RibbonButtonContNP.Image = CType(resources.GetObject("RibbonButtonContNP.Image"),System.Drawing.Image)
		Me.RibbonButtonContNP.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
		Me.RibbonButtonContNP.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
		Me.RibbonButtonContNP.SmallImage = CType(resources.GetObject("RibbonButtonContNP.SmallImage"),System.Drawing.Image)
		Me.RibbonButtonContNP.Text = "NP"
		Me.RibbonButtonContNP.ToolTip = "Comando: CONTORNONP"
		Me.RibbonButtonContNP.ToolTipTitle = "Disegna contorno NP"
		Me.RibbonButtonContRP.Image = CType(resources.GetObject("RibbonButtonContRP.Image"),System.Drawing.Image)
		Me.RibbonButtonContRP.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
		Me.RibbonButtonContRP.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
		Me.RibbonButtonContRP.SmallImage = CType(resources.GetObject("RibbonButtonContRP.SmallImage"),System.Drawing.Image)
		Me.RibbonButtonContRP.Text = "RP"
		Me.RibbonButtonContRP.ToolTip = "Comando: CONTORNORP"
		Me.RibbonButtonContRP.ToolTipTitle = "Disegna contorno RP"
		Me.RibbonButtonContVP.Image = CType(resources.GetObject("RibbonButtonContVP.Image"),System.Drawing.Image)
		Me.RibbonButtonContVP.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
		Me.RibbonButtonContVP.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
		Me.RibbonButtonContVP.SmallImage = CType(resources.GetObject("RibbonButtonContVP.SmallImage"),System.Drawing.Image)
		Me.RibbonButtonContVP.Text = "VP"
		Me.RibbonButtonContVP.ToolTip = "Comando: CONTORNOVP"
		Me.RibbonButtonContVP.ToolTipTitle = "Disegna contorno VP"
		Me.RibbonPanelContEDM.ButtonMoreVisible = False
		Me.RibbonPanelContEDM.Items.Add(Me.RibbonButtonContPart)
		Me.RibbonPanelContEDM.Items.Add(Me.RibbonButtonContFabb)
		Me.RibbonPanelContEDM.Items.Add(Me.RibbonButtonContAI)
		Me.RibbonPanelContEDM.Items.Add(Me.RibbonButtonContH2O)
		Me.RibbonPanelContEDM.Items.Add(Me.RibbonButtonContStrad)
		Me.RibbonPanelContEDM.Items.Add(Me.RibbonButtonContAutomatico)
		Me.RibbonPanelContEDM.Text = "Estratto EDM"
		Me.RibbonButtonContPart.Image = CType(resources.GetObject("RibbonButtonContPart.Image"),System.Drawing.Image)
		Me.RibbonButtonContPart.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
		Me.RibbonButtonContPart.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
		Me.RibbonButtonContPart.SmallImage = CType(resources.GetObject("RibbonButtonContPart.SmallImage"),System.Drawing.Image)
		Me.RibbonButtonContPart.Text = "Particella"
		Me.RibbonButtonContPart.ToolTip = "Comando: CONTORNOPART"
		Me.RibbonButtonContPart.ToolTipTitle = "Disegna particella catastale"
		Me.RibbonButtonContFabb.Image = CType(resources.GetObject("RibbonButtonContFabb.Image"),System.Drawing.Image)
		Me.RibbonButtonContFabb.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
		Me.RibbonButtonContFabb.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
		Me.RibbonButtonContFabb.SmallImage = CType(resources.GetObject("RibbonButtonContFabb.SmallImage"),System.Drawing.Image)
		Me.RibbonButtonContFabb.Text = "Fabbricato"
		Me.RibbonButtonContFabb.ToolTip = "Comando: DISEGNAFABB"
		Me.RibbonButtonContFabb.ToolTipTitle = "Disegna fabbricato catastale"
		Me.RibbonButtonContAI.Image = CType(resources.GetObject("RibbonButtonContAI.Image"),System.Drawing.Image)
		Me.RibbonButtonContAI.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
		Me.RibbonButtonContAI.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
		Me.RibbonButtonContAI.SmallImage = CType(resources.GetObject("RibbonButtonContAI.SmallImage"),System.Drawing.Image)
		Me.RibbonButtonContAI.Text = "Area interna"
		Me.RibbonButtonContAI.ToolTip = "Comando: CONTORNOCORTE"
		Me.RibbonButtonContAI.ToolTipTitle = "Disegna una corfte interna a particelle o fabbricati"
		Me.RibbonButtonContH2O.Image = CType(resources.GetObject("RibbonButtonContH2O.Image"),System.Drawing.Image)
		Me.RibbonButtonContH2O.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
		Me.RibbonButtonContH2O.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
		Me.RibbonButtonContH2O.SmallImage = CType(resources.GetObject("RibbonButtonContH2O.SmallImage"),System.Drawing.Image)
		Me.RibbonButtonContH2O.Text = "Acque"
		Me.RibbonButtonContH2O.ToolTip = "Comando: CONTORNOH2O"
		Me.RibbonButtonContH2O.ToolTipTitle = "Disegna un corso d'acqua"
		Me.RibbonButtonContStrad.Image = CType(resources.GetObject("RibbonButtonContStrad.Image"),System.Drawing.Image)
		Me.RibbonButtonContStrad.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
		Me.RibbonButtonContStrad.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
		Me.RibbonButtonContStrad.SmallImage = CType(resources.GetObject("RibbonButtonContStrad.SmallImage"),System.Drawing.Image)
		Me.RibbonButtonContStrad.Text = "Strade"
		Me.RibbonButtonContStrad.ToolTip = "Comando: CONTORNOSTRAD"
		Me.RibbonButtonContStrad.ToolTipTitle = "Disegna una strada"
		Me.RibbonButtonContAutomatico.Image = CType(resources.GetObject("RibbonButtonContAutomatico.Image"),System.Drawing.Image)
		Me.RibbonButtonContAutomatico.SmallImage = CType(resources.GetObject("RibbonButtonContAutomatico.SmallImage"),System.Drawing.Image)
		Me.RibbonButtonContAutomatico.Text = "Punto interno"
		Me.RibbonPanelContDTM.ButtonMoreVisible = False
		Me.RibbonPanelContDTM.Items.Add(Me.RibbonButtonDTMVinc)
		Me.RibbonPanelContDTM.Items.Add(Me.RibbonButtonDTMEscl)
		Me.RibbonPanelContDTM.Text = "DTM"
		Me.RibbonButtonDTMVinc.Image = CType(resources.GetObject("RibbonButtonDTMVinc.Image"),System.Drawing.Image)
		Me.RibbonButtonDTMVinc.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
		Me.RibbonButtonDTMVinc.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
		Me.RibbonButtonDTMVinc.SmallImage = CType(resources.GetObject("RibbonButtonDTMVinc.SmallImage"),System.Drawing.Image)
		Me.RibbonButtonDTMVinc.Text = "Vincolo"
		Me.RibbonButtonDTMVinc.ToolTip = "Comando: CONTORNOVI"
		Me.RibbonButtonDTMVinc.ToolTipTitle = "Contorno di vincolo per DTM"
		Me.RibbonButtonDTMEscl.Image = CType(resources.GetObject("RibbonButtonDTMEscl.Image"),System.Drawing.Image)
		Me.RibbonButtonDTMEscl.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
		Me.RibbonButtonDTMEscl.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
		Me.RibbonButtonDTMEscl.SmallImage = CType(resources.GetObject("RibbonButtonDTMEscl.SmallImage"),System.Drawing.Image)
		Me.RibbonButtonDTMEscl.Text = "Esclusione"
		Me.RibbonButtonDTMEscl.ToolTip = "Comando: CONTORNOES"
		Me.RibbonButtonDTMEscl.ToolTipTitle = "Contorno di esclusione per DTM"
		Me.RibbonPanelModifCont.ButtonMoreVisible = False
		Me.RibbonPanelModifCont.Items.Add(Me.RibbonButtonPropCont)
		Me.RibbonPanelModifCont.Items.Add(Me.RibbonButtonCancCont)
		Me.RibbonPanelModifCont.Items.Add(Me.RibbonButtonInserPtoCont)
		Me.RibbonPanelModifCont.Items.Add(Me.RibbonButtonElimPtoCont)
		Me.RibbonPanelModifCont.Items.Add(Me.RibbonButtonAggSeriePtiCont)
		Me.RibbonPanelModifCont.Items.Add(Me.RibbonButtonDividiCont)
		Me.RibbonPanelModifCont.Items.Add(Me.RibbonButtonModTrattoCont)
		Me.RibbonPanelModifCont.Text = "Modifica"
		Me.RibbonButtonPropCont.Image = CType(resources.GetObject("RibbonButtonPropCont.Image"),System.Drawing.Image)
		Me.RibbonButtonPropCont.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
		Me.RibbonButtonPropCont.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
		Me.RibbonButtonPropCont.SmallImage = CType(resources.GetObject("RibbonButtonPropCont.SmallImage"),System.Drawing.Image)
		Me.RibbonButtonPropCont.Text = "Proprietà"
		Me.RibbonButtonPropCont.ToolTip = "Comando: CONTORNOPROP"
		Me.RibbonButtonPropCont.ToolTipTitle = "Proprietà contorni"
		Me.RibbonButtonCancCont.Image = CType(resources.GetObject("RibbonButtonCancCont.Image"),System.Drawing.Image)
		Me.RibbonButtonCancCont.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
		Me.RibbonButtonCancCont.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
		Me.RibbonButtonCancCont.SmallImage = CType(resources.GetObject("RibbonButtonCancCont.SmallImage"),System.Drawing.Image)
		Me.RibbonButtonCancCont.Text = "Cancella"
		Me.RibbonButtonCancCont.ToolTip = "Coamndo: CONTORNOCANC"
		Me.RibbonButtonCancCont.ToolTipTitle = "Cancella contorni/particelle"
		Me.RibbonButtonInserPtoCont.Image = CType(resources.GetObject("RibbonButtonInserPtoCont.Image"),System.Drawing.Image)
		Me.RibbonButtonInserPtoCont.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
		Me.RibbonButtonInserPtoCont.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
		Me.RibbonButtonInserPtoCont.SmallImage = CType(resources.GetObject("RibbonButtonInserPtoCont.SmallImage"),System.Drawing.Image)
		Me.RibbonButtonInserPtoCont.Text = "Inserisci punto"
		Me.RibbonButtonInserPtoCont.ToolTip = "Comando: CONTINSPTO"
		Me.RibbonButtonInserPtoCont.ToolTipTitle = "Inserisce un punto nel contorno"
		Me.RibbonButtonElimPtoCont.Image = CType(resources.GetObject("RibbonButtonElimPtoCont.Image"),System.Drawing.Image)
		Me.RibbonButtonElimPtoCont.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
		Me.RibbonButtonElimPtoCont.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
		Me.RibbonButtonElimPtoCont.SmallImage = CType(resources.GetObject("RibbonButtonElimPtoCont.SmallImage"),System.Drawing.Image)
		Me.RibbonButtonElimPtoCont.Text = "Elimina punto"
		Me.RibbonButtonElimPtoCont.ToolTip = "Comando: CONTELIMPTO"
		Me.RibbonButtonElimPtoCont.ToolTipTitle = "Elimina un punto da un contorno"
		Me.RibbonButtonAggSeriePtiCont.Image = CType(resources.GetObject("RibbonButtonAggSeriePtiCont.Image"),System.Drawing.Image)
		Me.RibbonButtonAggSeriePtiCont.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
		Me.RibbonButtonAggSeriePtiCont.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
		Me.RibbonButtonAggSeriePtiCont.SmallImage = CType(resources.GetObject("RibbonButtonAggSeriePtiCont.SmallImage"),System.Drawing.Image)
		Me.RibbonButtonAggSeriePtiCont.Text = "Nuovi punti"
		Me.RibbonButtonAggSeriePtiCont.ToolTip = "Comando: CONTAGGPTI"
		Me.RibbonButtonAggSeriePtiCont.ToolTipTitle = "Aggiunge nuovi punti ad un cotnrono"
		Me.RibbonButtonDividiCont.Image = CType(resources.GetObject("RibbonButtonDividiCont.Image"),System.Drawing.Image)
		Me.RibbonButtonDividiCont.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
		Me.RibbonButtonDividiCont.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
		Me.RibbonButtonDividiCont.SmallImage = CType(resources.GetObject("RibbonButtonDividiCont.SmallImage"),System.Drawing.Image)
		Me.RibbonButtonDividiCont.Text = "Dividi in due"
		Me.RibbonButtonDividiCont.ToolTip = "Comando: CONTDIV"
		Me.RibbonButtonDividiCont.ToolTipTitle = "Divide in 2 un contorno"
		Me.RibbonButtonModTrattoCont.Image = CType(resources.GetObject("RibbonButtonModTrattoCont.Image"),System.Drawing.Image)
		Me.RibbonButtonModTrattoCont.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
		Me.RibbonButtonModTrattoCont.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
		Me.RibbonButtonModTrattoCont.SmallImage = CType(resources.GetObject("RibbonButtonModTrattoCont.SmallImage"),System.Drawing.Image)
		Me.RibbonButtonModTrattoCont.Text = "Modifica tratto"
		Me.RibbonButtonModTrattoCont.ToolTip = "Comando: CONTMODTR"
		Me.RibbonButtonModTrattoCont.ToolTipTitle = "Modifica un tratto di contorno"
		Me.RibbonTabModelli3D.Panels.Add(Me.RibbonPanelDTMElab)
		Me.RibbonTabModelli3D.Panels.Add(Me.RibbonPanelCurveLiv)
		Me.RibbonTabModelli3D.Text = "MODELLI 3D"
		Me.RibbonTabModelli3D.ToolTip = "Elaborazione DTM e curve di livello"
	End Sub

End Class

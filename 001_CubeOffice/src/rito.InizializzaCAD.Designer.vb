Partial Class rito
    Inherits System.Windows.Forms.RibbonForm

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart5()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(rito))
        Me.RibbonButtonArcoCeRa.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonArcoCeRa.Image = CType(resources.GetObject("RibbonButtonArcoCeRa.Image"), System.Drawing.Image)
        Me.RibbonButtonArcoCeRa.SmallImage = CType(resources.GetObject("RibbonButtonArcoCeRa.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonArcoCeRa.Text = "Centro, raggio, inizio e fine"
        Me.RibbonButtonArcoInFi.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonArcoInFi.Image = CType(resources.GetObject("RibbonButtonArcoInFi.Image"), System.Drawing.Image)
        Me.RibbonButtonArcoInFi.SmallImage = CType(resources.GetObject("RibbonButtonArcoInFi.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonArcoInFi.Text = "Inizio, fine e raggio"
        Me.RibbonButtonDisRett.Image = CType(resources.GetObject("RibbonButtonDisRett.Image"), System.Drawing.Image)
        Me.RibbonButtonDisRett.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonDisRett.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonDisRett.SmallImage = CType(resources.GetObject("RibbonButtonDisRett.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonDisRett.Text = "Rettang."
        Me.RibbonButtonDisRett.ToolTip = "Comando: RETTANGOLO"
        Me.RibbonButtonDisRett.ToolTipTitle = "Disegna rettangolo"
        Me.RibbonButtonDisEllisse.Image = CType(resources.GetObject("RibbonButtonDisEllisse.Image"), System.Drawing.Image)
        Me.RibbonButtonDisEllisse.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonDisEllisse.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonDisEllisse.SmallImage = CType(resources.GetObject("RibbonButtonDisEllisse.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonDisEllisse.Text = "Ellisse"
        Me.RibbonButtonDisEllisse.ToolTip = "Comando: ELLISSE"
        Me.RibbonButtonDisEllisse.ToolTipTitle = "Disegna ellisse"
        Me.RibbonButtonDisFaccia.Image = CType(resources.GetObject("RibbonButtonDisFaccia.Image"), System.Drawing.Image)
        Me.RibbonButtonDisFaccia.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonDisFaccia.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonDisFaccia.SmallImage = CType(resources.GetObject("RibbonButtonDisFaccia.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonDisFaccia.Text = "Faccia 3D"
        Me.RibbonButtonDisFaccia.ToolTip = "Comando: FACCIA3D"
        Me.RibbonButtonDisFaccia.ToolTipTitle = "Disegna faccia 3D (falda triangolare)"
        Me.RibbonButtonDisCampit.Image = CType(resources.GetObject("RibbonButtonDisCampit.Image"), System.Drawing.Image)
        Me.RibbonButtonDisCampit.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonDisCampit.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonDisCampit.SmallImage = CType(resources.GetObject("RibbonButtonDisCampit.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonDisCampit.Text = "Campitura"
        Me.RibbonButtonDisCampit.ToolTip = "Comando: CAMPITURA"
        Me.RibbonButtonDisCampit.ToolTipTitle = "Disegna campitura"
        Me.RibbonButtonDisPto.Image = CType(resources.GetObject("RibbonButtonDisPto.Image"), System.Drawing.Image)
        Me.RibbonButtonDisPto.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonDisPto.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonDisPto.SmallImage = CType(resources.GetObject("RibbonButtonDisPto.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonDisPto.Text = "Punto CAD"
        Me.RibbonButtonDisPto.ToolTip = "Comando: PUNTO"
        Me.RibbonButtonDisPto.ToolTipTitle = "Disegna punto CAD"
        Me.RibbonButtonDisPoligono.Image = CType(resources.GetObject("RibbonButtonDisPoligono.Image"), System.Drawing.Image)
        Me.RibbonButtonDisPoligono.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonDisPoligono.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonDisPoligono.SmallImage = CType(resources.GetObject("RibbonButtonDisPoligono.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonDisPoligono.Text = "Poligono"
        Me.RibbonButtonDisPoligono.ToolTip = "Comando: POLIGONO"
        Me.RibbonButtonDisPoligono.ToolTipTitle = "Disegna poligono regolare"
        Me.RibbonButtonDisBarb.Image = CType(resources.GetObject("RibbonButtonDisBarb.Image"), System.Drawing.Image)
        Me.RibbonButtonDisBarb.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonDisBarb.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonDisBarb.SmallImage = CType(resources.GetObject("RibbonButtonDisBarb.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonDisBarb.Text = "Barbetta"
        Me.RibbonButtonDisBarb.ToolTip = "Comando: BARBETTA"
        Me.RibbonButtonDisBarb.ToolTipTitle = "Disegna barbetta"
        Me.RibbonButtonDisTXTmulti.Image = CType(resources.GetObject("RibbonButtonDisTXTmulti.Image"), System.Drawing.Image)
        Me.RibbonButtonDisTXTmulti.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonDisTXTmulti.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonDisTXTmulti.SmallImage = CType(resources.GetObject("RibbonButtonDisTXTmulti.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonDisTXTmulti.Text = "Multilin."
        Me.RibbonButtonDisTXTmulti.ToolTip = "Comando: TESTO"
        Me.RibbonButtonDisTXTmulti.ToolTipTitle = "Testo multilinea"
        Me.RibbonButtonDisTXTdin.Image = CType(resources.GetObject("RibbonButtonDisTXTdin.Image"), System.Drawing.Image)
        Me.RibbonButtonDisTXTdin.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonDisTXTdin.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonDisTXTdin.SmallImage = CType(resources.GetObject("RibbonButtonDisTXTdin.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonDisTXTdin.Text = "Dinamico"
        Me.RibbonButtonDisTXTdin.ToolTip = "Comando: TESTODIN"
        Me.RibbonButtonDisTXTdin.ToolTipTitle = "Testo dinamico"
        Me.RibbonButtonCreaSerie.Image = CType(resources.GetObject("RibbonButtonCreaSerie.Image"), System.Drawing.Image)
        Me.RibbonButtonCreaSerie.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonCreaSerie.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonCreaSerie.SmallImage = CType(resources.GetObject("RibbonButtonCreaSerie.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonCreaSerie.Text = "Crea serie"
        Me.RibbonButtonCreaSerie.ToolTip = "Comando: COPIASERIE"
        Me.RibbonButtonCreaSerie.ToolTipTitle = "Crea serie rettangolare"
        Me.RibbonButtonImpBlocco.Image = CType(resources.GetObject("RibbonButtonImpBlocco.Image"), System.Drawing.Image)
        Me.RibbonButtonImpBlocco.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonImpBlocco.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonImpBlocco.SmallImage = CType(resources.GetObject("RibbonButtonImpBlocco.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonImpBlocco.Text = "Imp. blocco"
        Me.RibbonButtonImpBlocco.ToolTip = "Comando: IMPBLOCCO"
        Me.RibbonButtonImpBlocco.ToolTipTitle = "Importa blocco THP"
        Me.RibbonButtonCreaBlocco.Image = CType(resources.GetObject("RibbonButtonCreaBlocco.Image"), System.Drawing.Image)
        Me.RibbonButtonCreaBlocco.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonCreaBlocco.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonCreaBlocco.SmallImage = CType(resources.GetObject("RibbonButtonCreaBlocco.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonCreaBlocco.Text = "Crea blocco"
        Me.RibbonButtonCreaBlocco.ToolTip = "Comando: CREABLOCCO"
        Me.RibbonButtonCreaBlocco.ToolTipTitle = "Crea blocco THP"
        Me.RibbonPanelModifCAD.ButtonMoreVisible = False
        Me.RibbonPanelModifCAD.Items.Add(Me.RibbonButtonCanc)
        Me.RibbonPanelModifCAD.Items.Add(Me.RibbonButtonCADSposta)
        Me.RibbonPanelModifCAD.Items.Add(Me.RibbonButtonCADCopia)
        Me.RibbonPanelModifCAD.Items.Add(Me.RibbonButtonCADRuota)
        Me.RibbonPanelModifCAD.Items.Add(Me.RibbonButtonCADspecchio)
        Me.RibbonPanelModifCAD.Items.Add(Me.RibbonButtonCADscala)
        Me.RibbonPanelModifCAD.Items.Add(Me.RibbonButtonCADallinea)
        Me.RibbonPanelModifCAD.Items.Add(Me.RibbonButtonCADRacc)
        Me.RibbonPanelModifCAD.Items.Add(Me.RibbonButtonCADCima)
        Me.RibbonPanelModifCAD.Items.Add(Me.RibbonButtonCADOffset)
        Me.RibbonPanelModifCAD.Items.Add(Me.RibbonButtonCADTaglia)
        Me.RibbonPanelModifCAD.Items.Add(Me.RibbonButtonCADEstendi)
        Me.RibbonPanelModifCAD.Items.Add(Me.RibbonButtonCADSpezza)
        Me.RibbonPanelModifCAD.Items.Add(Me.RibbonButtonCADEsplodi)
        Me.RibbonPanelModifCAD.Items.Add(Me.RibbonButtonCADRaggrupa)
        Me.RibbonPanelModifCAD.Items.Add(Me.RibbonButtonCADSepara)
        Me.RibbonPanelModifCAD.Items.Add(Me.RibbonButtonCADProp)
        Me.RibbonPanelModifCAD.Items.Add(Me.RibbonButtonCopiaProp)
        Me.RibbonPanelModifCAD.Items.Add(Me.RibbonButtonOrdineDis)
        Me.RibbonPanelModifCAD.Items.Add(Me.RibbonButtonEditPoli)
        Me.RibbonPanelModifCAD.Text = "Modifica"
        Me.RibbonButtonCanc.Image = CType(resources.GetObject("RibbonButtonCanc.Image"), System.Drawing.Image)
        Me.RibbonButtonCanc.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonCanc.SmallImage = CType(resources.GetObject("RibbonButtonCanc.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonCanc.Text = "Cancella"
        Me.RibbonButtonCanc.ToolTip = "Comando: CANCELLA"
        Me.RibbonButtonCanc.ToolTipTitle = "Cancella entità CAD e punti topografici"
        Me.RibbonButtonCADSposta.Image = CType(resources.GetObject("RibbonButtonCADSposta.Image"), System.Drawing.Image)
        Me.RibbonButtonCADSposta.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonCADSposta.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonCADSposta.SmallImage = CType(resources.GetObject("RibbonButtonCADSposta.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonCADSposta.Text = "Sposta"
        Me.RibbonButtonCADSposta.ToolTip = "Comando: SPOSTA"
        Me.RibbonButtonCADSposta.ToolTipTitle = "Sposta entità CAD e punti topografici"
        Me.RibbonButtonCADCopia.Image = CType(resources.GetObject("RibbonButtonCADCopia.Image"), System.Drawing.Image)
        Me.RibbonButtonCADCopia.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonCADCopia.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonCADCopia.SmallImage = CType(resources.GetObject("RibbonButtonCADCopia.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonCADCopia.Text = "Copia"
        Me.RibbonButtonCADCopia.ToolTip = "Comando: COPIA"
        Me.RibbonButtonCADCopia.ToolTipTitle = "Copia entità CAD"
        Me.RibbonButtonCADRuota.Image = CType(resources.GetObject("RibbonButtonCADRuota.Image"), System.Drawing.Image)
        Me.RibbonButtonCADRuota.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonCADRuota.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonCADRuota.SmallImage = CType(resources.GetObject("RibbonButtonCADRuota.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonCADRuota.Text = "Ruota"
        Me.RibbonButtonCADRuota.ToolTip = "Comando: RUOTA"
        Me.RibbonButtonCADRuota.ToolTipTitle = "Ruota entità CAD e punti topografici"
        Me.RibbonButtonCADspecchio.Image = CType(resources.GetObject("RibbonButtonCADspecchio.Image"), System.Drawing.Image)
        Me.RibbonButtonCADspecchio.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonCADspecchio.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonCADspecchio.SmallImage = CType(resources.GetObject("RibbonButtonCADspecchio.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonCADspecchio.Text = "Rifletti"
        Me.RibbonButtonCADspecchio.ToolTip = "Comando: SPECCHIO"
        Me.RibbonButtonCADspecchio.ToolTipTitle = "Specchia entità CAD"
        Me.RibbonButtonCADscala.Image = CType(resources.GetObject("RibbonButtonCADscala.Image"), System.Drawing.Image)
        Me.RibbonButtonCADscala.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonCADscala.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonCADscala.SmallImage = CType(resources.GetObject("RibbonButtonCADscala.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonCADscala.Text = "Scala"
        Me.RibbonButtonCADscala.ToolTip = "Comando: SCALA"
        Me.RibbonButtonCADscala.ToolTipTitle = "Scala entità CAD"
        Me.RibbonButtonCADallinea.Image = CType(resources.GetObject("RibbonButtonCADallinea.Image"), System.Drawing.Image)
        Me.RibbonButtonCADallinea.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonCADallinea.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonCADallinea.SmallImage = CType(resources.GetObject("RibbonButtonCADallinea.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonCADallinea.Text = "Allinea"
        Me.RibbonButtonCADallinea.ToolTip = "Comando: ALLINEA"
        Me.RibbonButtonCADallinea.ToolTipTitle = "Allinea entità CAD e punti topografici"
        Me.RibbonButtonCADRacc.Image = CType(resources.GetObject("RibbonButtonCADRacc.Image"), System.Drawing.Image)
        Me.RibbonButtonCADRacc.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonCADRacc.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonCADRacc.SmallImage = CType(resources.GetObject("RibbonButtonCADRacc.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonCADRacc.Text = "Raccorda"
        Me.RibbonButtonCADRacc.ToolTip = "Comando: RACCORDA"
        Me.RibbonButtonCADRacc.ToolTipTitle = "Raccorda con arco"
        Me.RibbonButtonCADCima.Image = CType(resources.GetObject("RibbonButtonCADCima.Image"), System.Drawing.Image)
        Me.RibbonButtonCADCima.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonCADCima.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonCADCima.SmallImage = CType(resources.GetObject("RibbonButtonCADCima.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonCADCima.Text = "Cima"
        Me.RibbonButtonCADCima.ToolTip = "Comando: CIMA"
        Me.RibbonButtonCADCima.ToolTipTitle = "Cima 2 segmenti"
        Me.RibbonButtonCADOffset.Image = CType(resources.GetObject("RibbonButtonCADOffset.Image"), System.Drawing.Image)
        Me.RibbonButtonCADOffset.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonCADOffset.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonCADOffset.SmallImage = CType(resources.GetObject("RibbonButtonCADOffset.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonCADOffset.Text = "OffSet"
        Me.RibbonButtonCADOffset.ToolTip = "Comando: OFFSET"
        Me.RibbonButtonCADOffset.ToolTipTitle = "Offset entità"
        Me.RibbonButtonCADTaglia.Image = CType(resources.GetObject("RibbonButtonCADTaglia.Image"), System.Drawing.Image)
        Me.RibbonButtonCADTaglia.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonCADTaglia.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonCADTaglia.SmallImage = CType(resources.GetObject("RibbonButtonCADTaglia.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonCADTaglia.Text = "Taglia"
        Me.RibbonButtonCADTaglia.ToolTip = "Comando: TAGLIA"
        Me.RibbonButtonCADTaglia.ToolTipTitle = "Taglia entità"
        Me.RibbonButtonCADEstendi.Image = CType(resources.GetObject("RibbonButtonCADEstendi.Image"), System.Drawing.Image)
        Me.RibbonButtonCADEstendi.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonCADEstendi.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonCADEstendi.SmallImage = CType(resources.GetObject("RibbonButtonCADEstendi.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonCADEstendi.Text = "Estendi"
        Me.RibbonButtonCADEstendi.ToolTip = "Comando: ESTENDI"
        Me.RibbonButtonCADEstendi.ToolTipTitle = "Estendi entità"
        Me.RibbonButtonCADSpezza.Image = CType(resources.GetObject("RibbonButtonCADSpezza.Image"), System.Drawing.Image)
        Me.RibbonButtonCADSpezza.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonCADSpezza.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonCADSpezza.SmallImage = CType(resources.GetObject("RibbonButtonCADSpezza.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonCADSpezza.Text = "Spezza"
        Me.RibbonButtonCADSpezza.ToolTip = "Comando: SPEZZA"
        Me.RibbonButtonCADSpezza.ToolTipTitle = "Spezza entità"
        Me.RibbonButtonCADEsplodi.Image = CType(resources.GetObject("RibbonButtonCADEsplodi.Image"), System.Drawing.Image)
        Me.RibbonButtonCADEsplodi.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonCADEsplodi.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonCADEsplodi.SmallImage = CType(resources.GetObject("RibbonButtonCADEsplodi.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonCADEsplodi.Text = "Esplodi"
        Me.RibbonButtonCADEsplodi.ToolTip = "Comando: ESPLODI"
        Me.RibbonButtonCADEsplodi.ToolTipTitle = "Esplodi entità CAD e contorni"
        Me.RibbonButtonCADRaggrupa.Image = CType(resources.GetObject("RibbonButtonCADRaggrupa.Image"), System.Drawing.Image)
        Me.RibbonButtonCADRaggrupa.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonCADRaggrupa.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonCADRaggrupa.SmallImage = CType(resources.GetObject("RibbonButtonCADRaggrupa.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonCADRaggrupa.Text = "Unisci"
        Me.RibbonButtonCADRaggrupa.ToolTip = "Comando: RAGGRUPPA"
        Me.RibbonButtonCADRaggrupa.ToolTipTitle = "Raggruppa entità CAD"
        Me.RibbonButtonCADSepara.Image = CType(resources.GetObject("RibbonButtonCADSepara.Image"), System.Drawing.Image)
        Me.RibbonButtonCADSepara.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonCADSepara.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonCADSepara.SmallImage = CType(resources.GetObject("RibbonButtonCADSepara.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonCADSepara.Text = "Separa"
        Me.RibbonButtonCADSepara.ToolTip = "Comando: SEPARA"
        Me.RibbonButtonCADSepara.ToolTipTitle = "Separa entità CAD"
        Me.RibbonButtonCADProp.Image = CType(resources.GetObject("RibbonButtonCADProp.Image"), System.Drawing.Image)
        Me.RibbonButtonCADProp.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonCADProp.SmallImage = CType(resources.GetObject("RibbonButtonCADProp.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonCADProp.Text = "Proprietà"
        Me.RibbonButtonCADProp.ToolTip = "Comando: PROPRIETA"
        Me.RibbonButtonCADProp.ToolTipTitle = "Proprietà entità CAD"
        Me.RibbonButtonCopiaProp.Image = CType(resources.GetObject("RibbonButtonCopiaProp.Image"), System.Drawing.Image)
        Me.RibbonButtonCopiaProp.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonCopiaProp.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonCopiaProp.SmallImage = CType(resources.GetObject("RibbonButtonCopiaProp.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonCopiaProp.Text = "Copia prop."
        Me.RibbonButtonCopiaProp.ToolTip = "Comando: COPIAPROP"
        Me.RibbonButtonCopiaProp.ToolTipTitle = "Copia proprietà CAD"
        Me.RibbonButtonOrdineDis.DrawIconsBar = False
        Me.RibbonButtonOrdineDis.DropDownItems.Add(Me.RibbonButtonPrimoPiano)
        Me.RibbonButtonOrdineDis.DropDownItems.Add(Me.RibbonButtonSecondoPiano)
        Me.RibbonButtonOrdineDis.Image = CType(resources.GetObject("RibbonButtonOrdineDis.Image"), System.Drawing.Image)
        Me.RibbonButtonOrdineDis.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonOrdineDis.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonOrdineDis.SmallImage = CType(resources.GetObject("RibbonButtonOrdineDis.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonOrdineDis.Style = System.Windows.Forms.RibbonButtonStyle.DropDown
        Me.RibbonButtonOrdineDis.Text = "Ordine dis."
        Me.RibbonButtonOrdineDis.ToolTip = "Modifica l'ordine di visualizzazione del disegno"
        Me.RibbonButtonOrdineDis.ToolTipTitle = "Ordine visualizzazione"
        Me.RibbonButtonPrimoPiano.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonPrimoPiano.Image = CType(resources.GetObject("RibbonButtonPrimoPiano.Image"), System.Drawing.Image)
        Me.RibbonButtonPrimoPiano.SmallImage = CType(resources.GetObject("RibbonButtonPrimoPiano.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonPrimoPiano.Text = "Porta in primo piano"
        Me.RibbonButtonSecondoPiano.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonSecondoPiano.Image = CType(resources.GetObject("RibbonButtonSecondoPiano.Image"), System.Drawing.Image)
        Me.RibbonButtonSecondoPiano.SmallImage = CType(resources.GetObject("RibbonButtonSecondoPiano.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonSecondoPiano.Text = "Porta in secondo piano"
        Me.RibbonButtonEditPoli.DropDownItems.Add(Me.RibbonButtonInsVertPoli)
        Me.RibbonButtonEditPoli.DropDownItems.Add(Me.RibbonButtonRimVertPoli)
        Me.RibbonButtonEditPoli.DropDownItems.Add(Me.RibbonButtonRaccVPoli)
        Me.RibbonButtonEditPoli.DropDownItems.Add(Me.RibbonButtonUniLinee)
        Me.RibbonButtonEditPoli.DropDownItems.Add(Me.RibbonButtonUnisciPoli)
        Me.RibbonButtonEditPoli.DropDownItems.Add(Me.RibbonButtonPerimetra)
        Me.RibbonButtonEditPoli.DropDownItems.Add(Me.RibbonButtonPoliVinc)
        Me.RibbonButtonEditPoli.DropDownItems.Add(Me.RibbonButtonOrtoPoli)
        Me.RibbonButtonEditPoli.DropDownItems.Add(Me.RibbonButtonPoliInQuota)
        Me.RibbonButtonEditPoli.Image = CType(resources.GetObject("RibbonButtonEditPoli.Image"), System.Drawing.Image)
        Me.RibbonButtonEditPoli.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonEditPoli.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonEditPoli.SmallImage = CType(resources.GetObject("RibbonButtonEditPoli.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonEditPoli.Style = System.Windows.Forms.RibbonButtonStyle.DropDown
        Me.RibbonButtonEditPoli.Text = "Edita poli."
        Me.RibbonButtonEditPoli.ToolTip = "Modifica le caratteristiche delle polilinee"
        Me.RibbonButtonEditPoli.ToolTipTitle = "Edita polilinea"
        Me.RibbonButtonInsVertPoli.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonInsVertPoli.Image = CType(resources.GetObject("RibbonButtonInsVertPoli.Image"), System.Drawing.Image)
        Me.RibbonButtonInsVertPoli.SmallImage = CType(resources.GetObject("RibbonButtonInsVertPoli.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonInsVertPoli.Text = "Inserisci vertice"
        Me.RibbonButtonRimVertPoli.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonRimVertPoli.Image = CType(resources.GetObject("RibbonButtonRimVertPoli.Image"), System.Drawing.Image)
        Me.RibbonButtonRimVertPoli.SmallImage = CType(resources.GetObject("RibbonButtonRimVertPoli.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonRimVertPoli.Text = "Rimuovi vertice"
        Me.RibbonButtonRaccVPoli.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonRaccVPoli.Image = CType(resources.GetObject("RibbonButtonRaccVPoli.Image"), System.Drawing.Image)
        Me.RibbonButtonRaccVPoli.SmallImage = CType(resources.GetObject("RibbonButtonRaccVPoli.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonRaccVPoli.Text = "Raccorda vertice interno"
        Me.RibbonButtonUniLinee.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonUniLinee.Image = CType(resources.GetObject("RibbonButtonUniLinee.Image"), System.Drawing.Image)
        Me.RibbonButtonUniLinee.SmallImage = CType(resources.GetObject("RibbonButtonUniLinee.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonUniLinee.Text = "Unisci linee in sequenza"
        Me.RibbonButtonUnisciPoli.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonUnisciPoli.Image = CType(resources.GetObject("RibbonButtonUnisciPoli.Image"), System.Drawing.Image)
        Me.RibbonButtonUnisciPoli.SmallImage = CType(resources.GetObject("RibbonButtonUnisciPoli.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonUnisciPoli.Text = "Unisci 2 polilinee"
        Me.RibbonButtonPerimetra.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonPerimetra.Image = CType(resources.GetObject("RibbonButtonPerimetra.Image"), System.Drawing.Image)
        Me.RibbonButtonPerimetra.SmallImage = CType(resources.GetObject("RibbonButtonPerimetra.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonPerimetra.Text = "Perimetra punti topografici"
        Me.RibbonButtonPoliVinc.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonPoliVinc.Image = CType(resources.GetObject("RibbonButtonPoliVinc.Image"), System.Drawing.Image)
        Me.RibbonButtonPoliVinc.SmallImage = CType(resources.GetObject("RibbonButtonPoliVinc.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonPoliVinc.Text = "Trasforma in vincolo DTM"
        Me.RibbonButtonOrtoPoli.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonOrtoPoli.Image = CType(resources.GetObject("RibbonButtonOrtoPoli.Image"), System.Drawing.Image)
        Me.RibbonButtonOrtoPoli.SmallImage = CType(resources.GetObject("RibbonButtonOrtoPoli.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonOrtoPoli.Text = "Ortogonalizza vertici"
        Me.RibbonButtonPoliInQuota.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonPoliInQuota.Image = CType(resources.GetObject("RibbonButtonPoliInQuota.Image"), System.Drawing.Image)
        Me.RibbonButtonPoliInQuota.SmallImage = CType(resources.GetObject("RibbonButtonPoliInQuota.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonPoliInQuota.Text = "Assegna quota a punti"
        Me.RibbonTabMisure.Panels.Add(Me.RibbonPanelMisura)
        Me.RibbonTabMisure.Panels.Add(Me.RibbonPanelCalcoli)
        Me.RibbonTabMisure.Panels.Add(Me.RibbonPanelQuotature)
        Me.RibbonTabMisure.Text = "MISURE"
        Me.RibbonTabMisure.ToolTip = "Comandi di misura, divisione aree, quotature del disegno e gestione libretto dell"& _ 
    "e misure"
        Me.RibbonTabMisure.ToolTipImage = CType(resources.GetObject("RibbonTabMisure.ToolTipImage"), System.Drawing.Image)
        Me.RibbonTabMisure.ToolTipTitle = "Gestione delle misure"
        Me.RibbonPanelMisura.ButtonMoreVisible = False
        Me.RibbonPanelMisura.Items.Add(Me.RibbonButtonMisCoord)
        Me.RibbonPanelMisura.Items.Add(Me.RibbonButtonMisDist)
        Me.RibbonPanelMisura.Items.Add(Me.RibbonButtonMisAng)
        Me.RibbonPanelMisura.Items.Add(Me.RibbonButtonMisArea)
        Me.RibbonPanelMisura.Items.Add(Me.RibbonButtonMisVol)
        Me.RibbonPanelMisura.Text = "Misura"
        Me.RibbonButtonMisCoord.Image = CType(resources.GetObject("RibbonButtonMisCoord.Image"), System.Drawing.Image)
        Me.RibbonButtonMisCoord.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonMisCoord.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonMisCoord.SmallImage = CType(resources.GetObject("RibbonButtonMisCoord.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonMisCoord.Text = "Coordin."
        Me.RibbonButtonMisCoord.ToolTip = "Comando: INFOCOORD"
        Me.RibbonButtonMisCoord.ToolTipTitle = "Misura coordinate"
        Me.RibbonButtonMisDist.Image = CType(resources.GetObject("RibbonButtonMisDist.Image"), System.Drawing.Image)
        Me.RibbonButtonMisDist.SmallImage = CType(resources.GetObject("RibbonButtonMisDist.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonMisDist.Text = "Distanza"
        Me.RibbonButtonMisDist.ToolTip = "Comando: DISTANZA"
        Me.RibbonButtonMisDist.ToolTipTitle = "Misura distanza"
        Me.RibbonButtonMisAng.Image = CType(resources.GetObject("RibbonButtonMisAng.Image"), System.Drawing.Image)
        Me.RibbonButtonMisAng.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonMisAng.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonMisAng.SmallImage = CType(resources.GetObject("RibbonButtonMisAng.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonMisAng.Text = "Angolo"
        Me.RibbonButtonMisAng.ToolTip = "Comando: ANGOLO"
        Me.RibbonButtonMisAng.ToolTipTitle = "Misura angolo tra 3 punti"
        Me.RibbonButtonMisArea.Image = CType(resources.GetObject("RibbonButtonMisArea.Image"), System.Drawing.Image)
        Me.RibbonButtonMisArea.SmallImage = CType(resources.GetObject("RibbonButtonMisArea.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonMisArea.Text = "Area"
        Me.RibbonButtonMisArea.ToolTip = "Comando: AREA"
        Me.RibbonButtonMisArea.ToolTipTitle = "Misura area"
        Me.RibbonButtonMisVol.Image = CType(resources.GetObject("RibbonButtonMisVol.Image"), System.Drawing.Image)
        Me.RibbonButtonMisVol.SmallImage = CType(resources.GetObject("RibbonButtonMisVol.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonMisVol.Text = "Volume"
        Me.RibbonButtonMisVol.ToolTip = "Comando: VOLUME"
        Me.RibbonButtonMisVol.ToolTipTitle = "Misura volume"
        Me.RibbonPanelCalcoli.ButtonMoreVisible = False
        Me.RibbonPanelCalcoli.Items.Add(Me.RibbonButtonListEnt)
        Me.RibbonPanelCalcoli.Text = "Calcoli"
        Me.RibbonButtonListEnt.Image = CType(resources.GetObject("RibbonButtonListEnt.Image"), System.Drawing.Image)
        Me.RibbonButtonListEnt.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonListEnt.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonListEnt.SmallImage = CType(resources.GetObject("RibbonButtonListEnt.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonListEnt.Text = "Lista entità"
        Me.RibbonButtonListEnt.ToolTip = "Comando: LISTAENT"
        Me.RibbonButtonListEnt.ToolTipTitle = "Lista entità CAD selezionate"
        Me.RibbonPanelQuotature.ButtonMoreVisible = False
        Me.RibbonPanelQuotature.Items.Add(Me.RibbonButtonPropQuotatura)
        Me.RibbonPanelQuotature.Items.Add(Me.RibbonButtonQTOrizz)
        Me.RibbonPanelQuotature.Items.Add(Me.RibbonButtonQTVert)
        Me.RibbonPanelQuotature.Items.Add(Me.RibbonButtonQtSelvabex)
        Me.RibbonPanelQuotature.Items.Add(Me.RibbonButtonQtCurve)
        Me.RibbonPanelQuotature.Items.Add(Me.RibbonButtonQtAltimetrie)
        Me.RibbonPanelQuotature.Items.Add(Me.RibbonButtonQtAgg)
        Me.RibbonPanelQuotature.Text = "Quotature"
        Me.RibbonButtonPropQuotatura.Image = CType(resources.GetObject("RibbonButtonPropQuotatura.Image"), System.Drawing.Image)
        Me.RibbonButtonPropQuotatura.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonPropQuotatura.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonPropQuotatura.SmallImage = CType(resources.GetObject("RibbonButtonPropQuotatura.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonPropQuotatura.Text = "Stile"
        Me.RibbonButtonPropQuotatura.ToolTip = "Comando: QUOTASTILE"
        Me.RibbonButtonPropQuotatura.ToolTipTitle = "Imposta stile quotatura"
        Me.RibbonButtonQTOrizz.Image = CType(resources.GetObject("RibbonButtonQTOrizz.Image"), System.Drawing.Image)
        Me.RibbonButtonQTOrizz.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonQTOrizz.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonQTOrizz.SmallImage = CType(resources.GetObject("RibbonButtonQTOrizz.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonQTOrizz.Text = "Orizzontale"
        Me.RibbonButtonQTOrizz.ToolTip = "Comando: QUOTAORIZ"
        Me.RibbonButtonQTOrizz.ToolTipTitle = "Quotatura orizzontale"
        Me.RibbonButtonQTVert.Image = CType(resources.GetObject("RibbonButtonQTVert.Image"), System.Drawing.Image)
        Me.RibbonButtonQTVert.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonQTVert.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonQTVert.SmallImage = CType(resources.GetObject("RibbonButtonQTVert.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonQTVert.Text = "Verticale"
        Me.RibbonButtonQTVert.ToolTip = "Comando: QUOTAVERT"
        Me.RibbonButtonQTVert.ToolTipTitle = "Quotatura verticale"
        Me.RibbonButtonQtSelvabex.Image = CType(resources.GetObject("RibbonButtonQtSelvabex.Image"), System.Drawing.Image)
        Me.RibbonButtonQtSelvabex.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonQtSelvabex.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonQtSelvabex.SmallImage = CType(resources.GetObject("RibbonButtonQtSelvabex.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonQtSelvabex.Text = "Allineata"
        Me.RibbonButtonQtSelvabex.ToolTip = "Comando: QUOTAALLIN"
        Me.RibbonButtonQtSelvabex.ToolTipTitle = "Quotatura allineata"
        Me.RibbonButtonQtCurve.Image = CType(resources.GetObject("RibbonButtonQtCurve.Image"), System.Drawing.Image)
        Me.RibbonButtonQtCurve.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonQtCurve.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonQtCurve.SmallImage = CType(resources.GetObject("RibbonButtonQtCurve.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonQtCurve.Text = "Curve livello"
        Me.RibbonButtonQtCurve.ToolTip = "Comando: QUOTACURVE"
        Me.RibbonButtonQtCurve.ToolTipTitle = "Quotatura automatica curve di livello"
        Me.RibbonButtonQtAltimetrie.DropDownItems.Add(Me.RibbonButtonQtPianoCAD)
        Me.RibbonButtonQtAltimetrie.Image = CType(resources.GetObject("RibbonButtonQtAltimetrie.Image"), System.Drawing.Image)
        Me.RibbonButtonQtAltimetrie.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonQtAltimetrie.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonQtAltimetrie.SmallImage = CType(resources.GetObject("RibbonButtonQtAltimetrie.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonQtAltimetrie.Style = System.Windows.Forms.RibbonButtonStyle.DropDown
        Me.RibbonButtonQtAltimetrie.Text = "Altimetria"
        Me.RibbonButtonQtAltimetrie.ToolTip = "Lista quote per creazione piano quotato"
        Me.RibbonButtonQtAltimetrie.ToolTipTitle = "Quote altimetriche"
        Me.RibbonButtonQtPianoCAD.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonQtPianoCAD.Image = CType(resources.GetObject("RibbonButtonQtPianoCAD.Image"), System.Drawing.Image)
        Me.RibbonButtonQtPianoCAD.SmallImage = CType(resources.GetObject("RibbonButtonQtPianoCAD.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonQtPianoCAD.Text = "Quota da piano CAD (terreno)"
        Me.RibbonButtonQtAgg.Image = CType(resources.GetObject("RibbonButtonQtAgg.Image"), System.Drawing.Image)
        Me.RibbonButtonQtAgg.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonQtAgg.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonQtAgg.SmallImage = CType(resources.GetObject("RibbonButtonQtAgg.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonQtAgg.Text = "Aggiorna"
        Me.RibbonButtonQtAgg.ToolTip = "Comando: QUOTAAGG"
        Me.RibbonButtonQtAgg.ToolTipTitle = "Aggiorna al nuovo stile"
        Me.RibbonTabTopografia.Panels.Add(Me.RibbonPanelPuntiTopo)
        Me.RibbonTabTopografia.Panels.Add(Me.RibbonPanelTrasformazioni)
        Me.RibbonTabTopografia.Panels.Add(Me.RibbonPanelLibrettoCampagna)
        Me.RibbonTabTopografia.Text = "TOPOGRAFIA"
        Me.RibbonTabTopografia.ToolTip = "Gestione delle entità topografiche e calcoli topografici in genere"
        Me.RibbonTabTopografia.ToolTipImage = CType(resources.GetObject("RibbonTabTopografia.ToolTipImage"), System.Drawing.Image)
        Me.RibbonTabTopografia.ToolTipTitle = "Topografia e calcoli"
        Me.RibbonPanelPuntiTopo.ButtonMoreVisible = False
        Me.RibbonPanelPuntiTopo.Items.Add(Me.RibbonButtonNewPtoTopo)
        Me.RibbonPanelPuntiTopo.Items.Add(Me.RibbonButtonCogoPti)
        Me.RibbonPanelPuntiTopo.Items.Add(Me.RibbonButtonPtiCaratt)
        Me.RibbonPanelPuntiTopo.Items.Add(Me.RibbonButtonPropPtiTopo)
        Me.RibbonPanelPuntiTopo.Items.Add(Me.RibbonButtonTabPtiTopo)
        Me.RibbonPanelPuntiTopo.Items.Add(Me.RibbonButtonEditSimb)
        Me.RibbonPanelPuntiTopo.Items.Add(Me.RibbonButtonRinPti)
        Me.RibbonPanelPuntiTopo.Items.Add(Me.RibbonButtonPropByTxt)
        Me.RibbonPanelPuntiTopo.Items.Add(Me.RibbonButtonOffSetTxtTopo)
        Me.RibbonPanelPuntiTopo.Items.Add(Me.RibbonButtonAssocia)
        Me.RibbonPanelPuntiTopo.Text = "Punti topografici"
        Me.RibbonButtonNewPtoTopo.Image = CType(resources.GetObject("RibbonButtonNewPtoTopo.Image"), System.Drawing.Image)
        Me.RibbonButtonNewPtoTopo.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonNewPtoTopo.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonNewPtoTopo.SmallImage = CType(resources.GetObject("RibbonButtonNewPtoTopo.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonNewPtoTopo.Text = "Nuovo"
        Me.RibbonButtonNewPtoTopo.ToolTip = "Comando: PTNUOVO"
        Me.RibbonButtonNewPtoTopo.ToolTipTitle = "Nuovo punto topografico"
        Me.RibbonButtonCogoPti.DrawIconsBar = False
        Me.RibbonButtonCogoPti.DropDownItems.Add(Me.RibbonButtonCOGO_Medio)
        Me.RibbonButtonCogoPti.DropDownItems.Add(Me.RibbonButtonCOGO_Inter)
        Me.RibbonButtonCogoPti.DropDownItems.Add(Me.RibbonButtonCOGO_Proiez)
        Me.RibbonButtonCogoPti.DropDownItems.Add(Me.RibbonButtonCOGO_4rett)
        Me.RibbonButtonCogoPti.DropDownItems.Add(Me.RibbonButtonCOGO_prolung)
        Me.RibbonButtonCogoPti.DropDownItems.Add(Me.RibbonButtonCOGO_Squadro)
        Me.RibbonButtonCogoPti.DropDownItems.Add(Me.RibbonButtonCOGO_Irraggiam)
        Me.RibbonButtonCogoPti.DropDownItems.Add(Me.RibbonButtonCOGO_SvilArc)
        Me.RibbonButtonCogoPti.DropDownItems.Add(Me.RibbonButtonCOGO_PicchCurva)
        Me.RibbonButtonCogoPti.DropDownItems.Add(Me.RibbonButtonCOGO_IntPend)
        Me.RibbonButtonCogoPti.Image = CType(resources.GetObject("RibbonButtonCogoPti.Image"), System.Drawing.Image)
        Me.RibbonButtonCogoPti.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonCogoPti.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonCogoPti.SmallImage = CType(resources.GetObject("RibbonButtonCogoPti.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonCogoPti.Style = System.Windows.Forms.RibbonButtonStyle.DropDown
        Me.RibbonButtonCogoPti.Text = "Punti COGO"
        Me.RibbonButtonCogoPti.ToolTip = "Nuovi punti calcolati geometricamente"
        Me.RibbonButtonCogoPti.ToolTipTitle = "Punti COGO"
        Me.RibbonButtonCOGO_Medio.DrawIconsBar = False
        Me.RibbonButtonCOGO_Medio.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonCOGO_Medio.Image = CType(resources.GetObject("RibbonButtonCOGO_Medio.Image"), System.Drawing.Image)
        Me.RibbonButtonCOGO_Medio.SmallImage = CType(resources.GetObject("RibbonButtonCOGO_Medio.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonCOGO_Medio.Text = "Punto medio"
        Me.RibbonButtonCOGO_Inter.DrawIconsBar = False
        Me.RibbonButtonCOGO_Inter.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonCOGO_Inter.Image = CType(resources.GetObject("RibbonButtonCOGO_Inter.Image"), System.Drawing.Image)
        Me.RibbonButtonCOGO_Inter.SmallImage = CType(resources.GetObject("RibbonButtonCOGO_Inter.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonCOGO_Inter.Text = "Punto per intersezione"
        Me.RibbonButtonCOGO_Proiez.DrawIconsBar = False
        Me.RibbonButtonCOGO_Proiez.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonCOGO_Proiez.Image = CType(resources.GetObject("RibbonButtonCOGO_Proiez.Image"), System.Drawing.Image)
        Me.RibbonButtonCOGO_Proiez.SmallImage = CType(resources.GetObject("RibbonButtonCOGO_Proiez.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonCOGO_Proiez.Text = "Punto per proiezione"
        Me.RibbonButtonCOGO_4rett.DrawIconsBar = False
        Me.RibbonButtonCOGO_4rett.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonCOGO_4rett.Image = CType(resources.GetObject("RibbonButtonCOGO_4rett.Image"), System.Drawing.Image)
        Me.RibbonButtonCOGO_4rett.SmallImage = CType(resources.GetObject("RibbonButtonCOGO_4rett.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonCOGO_4rett.Text = "Quarto punto rettangolo"
        Me.RibbonButtonCOGO_prolung.DrawIconsBar = False
        Me.RibbonButtonCOGO_prolung.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonCOGO_prolung.Image = CType(resources.GetObject("RibbonButtonCOGO_prolung.Image"), System.Drawing.Image)
        Me.RibbonButtonCOGO_prolung.SmallImage = CType(resources.GetObject("RibbonButtonCOGO_prolung.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonCOGO_prolung.Text = "Punto per prolungamento"
        Me.RibbonButtonCOGO_Squadro.DrawIconsBar = False
        Me.RibbonButtonCOGO_Squadro.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonCOGO_Squadro.Image = CType(resources.GetObject("RibbonButtonCOGO_Squadro.Image"), System.Drawing.Image)
        Me.RibbonButtonCOGO_Squadro.SmallImage = CType(resources.GetObject("RibbonButtonCOGO_Squadro.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonCOGO_Squadro.Text = "Punto a squadro"
        Me.RibbonButtonCOGO_Irraggiam.DrawIconsBar = False
        Me.RibbonButtonCOGO_Irraggiam.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonCOGO_Irraggiam.Image = CType(resources.GetObject("RibbonButtonCOGO_Irraggiam.Image"), System.Drawing.Image)
        Me.RibbonButtonCOGO_Irraggiam.SmallImage = CType(resources.GetObject("RibbonButtonCOGO_Irraggiam.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonCOGO_Irraggiam.Text = "Punto per irraggiamento"
        Me.RibbonButtonCOGO_SvilArc.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonCOGO_SvilArc.Image = CType(resources.GetObject("RibbonButtonCOGO_SvilArc.Image"), System.Drawing.Image)
        Me.RibbonButtonCOGO_SvilArc.SmallImage = CType(resources.GetObject("RibbonButtonCOGO_SvilArc.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonCOGO_SvilArc.Text = "Punto su sviluppo arco"
    End Sub

End Class

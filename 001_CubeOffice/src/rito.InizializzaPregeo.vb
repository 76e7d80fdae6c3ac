Imports System.IO
Imports CubeDoc

Imports MappeInternet
Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Interaction
Imports System.Data.SQLite
Imports ImgStore
Imports CADUtils

Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart7()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(rito))
        Me.RibbonTabModelli3D.ToolTipImage = CType(resources.GetObject("RibbonTabModelli3D.ToolTipImage"), System.Drawing.Image)
        Me.RibbonTabModelli3D.ToolTipTitle = "Modelli 3D del terreno"
        Me.RibbonPanelDTMElab.ButtonMoreVisible = False
        Me.RibbonPanelDTMElab.Items.Add(Me.RibbonButtonElabDTM)
        Me.RibbonPanelDTMElab.Items.Add(Me.RibbonButtonDTMVinc1)
        Me.RibbonPanelDTMElab.Items.Add(Me.RibbonButtonDTMEscl1)
        Me.RibbonPanelDTMElab.Items.Add(Me.RibbonButtonDTMInvert)
        Me.RibbonPanelDTMElab.Items.Add(Me.RibbonButtonDTMGoogle)
        Me.RibbonPanelDTMElab.Text = "DTM"
        Me.RibbonButtonElabDTM.Image = CType(resources.GetObject("RibbonButtonElabDTM.Image"), System.Drawing.Image)
        Me.RibbonButtonElabDTM.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonElabDTM.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonElabDTM.SmallImage = CType(resources.GetObject("RibbonButtonElabDTM.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonElabDTM.Text = "Elabora DTM"
        Me.RibbonButtonElabDTM.ToolTip = "Comando: CREADTM"
        Me.RibbonButtonElabDTM.ToolTipTitle = "Elabora DTM"
        Me.RibbonButtonDTMVinc1.Image = CType(resources.GetObject("RibbonButtonDTMVinc1.Image"), System.Drawing.Image)
        Me.RibbonButtonDTMVinc1.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonDTMVinc1.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonDTMVinc1.SmallImage = CType(resources.GetObject("RibbonButtonDTMVinc1.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonDTMVinc1.Text = "Disegna vincolo"
        Me.RibbonButtonDTMVinc1.ToolTip = "Comando: CONTORNOVI"
        Me.RibbonButtonDTMVinc1.ToolTipTitle = "Traccia contorno di vincolo"
        Me.RibbonButtonDTMEscl1.Image = CType(resources.GetObject("RibbonButtonDTMEscl1.Image"), System.Drawing.Image)
        Me.RibbonButtonDTMEscl1.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonDTMEscl1.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonDTMEscl1.SmallImage = CType(resources.GetObject("RibbonButtonDTMEscl1.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonDTMEscl1.Text = "Disegna esclusione"
        Me.RibbonButtonDTMEscl1.ToolTip = "Comando: CONTORNOES"
        Me.RibbonButtonDTMEscl1.ToolTipTitle = "Traccia contorno di esclusione"
        Me.RibbonButtonDTMInvert.Image = CType(resources.GetObject("RibbonButtonDTMInvert.Image"), System.Drawing.Image)
        Me.RibbonButtonDTMInvert.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonDTMInvert.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonDTMInvert.SmallImage = CType(resources.GetObject("RibbonButtonDTMInvert.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonDTMInvert.Text = "Inverti facce 3D"
        Me.RibbonButtonDTMInvert.ToolTip = "Comando: INVERTIFACCE"
        Me.RibbonButtonDTMInvert.ToolTipTitle = "Inverti facce 3D adiacenti"
        Me.RibbonButtonDTMGoogle.Image = CType(resources.GetObject("RibbonButtonDTMGoogle.Image"), System.Drawing.Image)
        Me.RibbonButtonDTMGoogle.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonDTMGoogle.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonDTMGoogle.SmallImage = CType(resources.GetObject("RibbonButtonDTMGoogle.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonDTMGoogle.Text = "DTM          da Google"
        Me.RibbonButtonDTMGoogle.ToolTip = "Comando: DTMGOOGLE"
        Me.RibbonButtonDTMGoogle.ToolTipTitle = "Crea DTM da Google Earth"
        Me.RibbonPanelCurveLiv.ButtonMoreVisible = False
        Me.RibbonPanelCurveLiv.Items.Add(Me.RibbonButtonPoliCurve)
        Me.RibbonPanelCurveLiv.Items.Add(Me.RibbonButtonCurvePoli)
        Me.RibbonPanelCurveLiv.Items.Add(Me.RibbonButtonCurveSpline)
        Me.RibbonPanelCurveLiv.Text = "Curve di livello"
        Me.RibbonButtonPoliCurve.Image = CType(resources.GetObject("RibbonButtonPoliCurve.Image"), System.Drawing.Image)
        Me.RibbonButtonPoliCurve.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonPoliCurve.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonPoliCurve.SmallImage = CType(resources.GetObject("RibbonButtonPoliCurve.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonPoliCurve.Text = "Polilinee -> Curve livello"
        Me.RibbonButtonPoliCurve.ToolTip = "Comando: POLICURVE"
        Me.RibbonButtonPoliCurve.ToolTipTitle = "Da polilinee a curve di livello"
        Me.RibbonButtonCurvePoli.Image = CType(resources.GetObject("RibbonButtonCurvePoli.Image"), System.Drawing.Image)
        Me.RibbonButtonCurvePoli.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonCurvePoli.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonCurvePoli.SmallImage = CType(resources.GetObject("RibbonButtonCurvePoli.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonCurvePoli.Text = "Curve livello -> Polilinee"
        Me.RibbonButtonCurvePoli.ToolTip = "Comando: CURVEPOLI"
        Me.RibbonButtonCurvePoli.ToolTipTitle = "Da curve di livello a polilinee"
        Me.RibbonButtonCurveSpline.Image = CType(resources.GetObject("RibbonButtonCurveSpline.Image"), System.Drawing.Image)
        Me.RibbonButtonCurveSpline.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonCurveSpline.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonCurveSpline.SmallImage = CType(resources.GetObject("RibbonButtonCurveSpline.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonCurveSpline.Text = "Polilinee -> B-Spline"
        Me.RibbonButtonCurveSpline.ToolTip = "Comando: POLISPLINE"
        Me.RibbonButtonCurveSpline.ToolTipTitle = "Da polilinee a B-Spline"
        Me.RibbonTabRaster.Panels.Add(Me.RibbonPanelRasterInOut)
        Me.RibbonTabRaster.Panels.Add(Me.RibbonPanelModifRaster)
        Me.RibbonTabRaster.Text = "RASTER"
        Me.RibbonTabRaster.ToolTip = "In/Out immagini, modifica e georeferenziazione"
        Me.RibbonTabRaster.ToolTipImage = CType(resources.GetObject("RibbonTabRaster.ToolTipImage"), System.Drawing.Image)
        Me.RibbonTabRaster.ToolTipTitle = "Immagini raster"
        Me.RibbonPanelRasterInOut.ButtonMoreVisible = False
        Me.RibbonPanelRasterInOut.Items.Add(Me.RibbonButtonRasOpen)
        Me.RibbonPanelRasterInOut.Items.Add(Me.RibbonButtonRasScan)
        Me.RibbonPanelRasterInOut.Items.Add(Me.RibbonButtonRasExport)
        Me.RibbonPanelRasterInOut.Items.Add(Me.RibbonButtonRasterCut)
        Me.RibbonPanelRasterInOut.Items.Add(Me.RibbonButtonRasterPaste)
        Me.RibbonPanelRasterInOut.Items.Add(Me.RibbonButtonRasterCanc)
        Me.RibbonPanelRasterInOut.Text = "In/Out"
        Me.RibbonButtonRasOpen.Image = CType(resources.GetObject("RibbonButtonRasOpen.Image"), System.Drawing.Image)
        Me.RibbonButtonRasOpen.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonRasOpen.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonRasOpen.SmallImage = CType(resources.GetObject("RibbonButtonRasOpen.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonRasOpen.Text = "Importa raster"
        Me.RibbonButtonRasOpen.ToolTip = "Comando: RASTERIN"
        Me.RibbonButtonRasOpen.ToolTipTitle = "Carica immagine raster"
        Me.RibbonButtonRasScan.Image = CType(resources.GetObject("RibbonButtonRasScan.Image"), System.Drawing.Image)
        Me.RibbonButtonRasScan.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonRasScan.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonRasScan.SmallImage = CType(resources.GetObject("RibbonButtonRasScan.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonRasScan.Text = "Scansione raster"
        Me.RibbonButtonRasScan.ToolTip = "Comando: RASTERSCAN"
        Me.RibbonButtonRasScan.ToolTipTitle = "Acquisisce immagine raster da scanner"
        Me.RibbonButtonRasExport.Image = CType(resources.GetObject("RibbonButtonRasExport.Image"), System.Drawing.Image)
        Me.RibbonButtonRasExport.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonRasExport.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonRasExport.SmallImage = CType(resources.GetObject("RibbonButtonRasExport.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonRasExport.Text = "Esporta raster"
        Me.RibbonButtonRasExport.ToolTip = "Comando: RASTEROUT"
        Me.RibbonButtonRasExport.ToolTipTitle = "Salva immagine raster su file"
        Me.RibbonButtonRasterCut.Image = CType(resources.GetObject("RibbonButtonRasterCut.Image"), System.Drawing.Image)
        Me.RibbonButtonRasterCut.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonRasterCut.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonRasterCut.SmallImage = CType(resources.GetObject("RibbonButtonRasterCut.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonRasterCut.Text = "Copia su appunti"
        Me.RibbonButtonRasterCut.ToolTip = "Comando: RASCOPIAAPP"
        Me.RibbonButtonRasterCut.ToolTipTitle = "Copia immagine raster negli appunti"
        Me.RibbonButtonRasterPaste.Image = CType(resources.GetObject("RibbonButtonRasterPaste.Image"), System.Drawing.Image)
        Me.RibbonButtonRasterPaste.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonRasterPaste.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonRasterPaste.SmallImage = CType(resources.GetObject("RibbonButtonRasterPaste.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonRasterPaste.Text = "Incolla da appunti"
        Me.RibbonButtonRasterPaste.ToolTip = "Comando: RASINCOLLAAPP"
        Me.RibbonButtonRasterPaste.ToolTipTitle = "Incolla immagine contenuta negli appunti"
        Me.RibbonButtonRasterCanc.Image = CType(resources.GetObject("RibbonButtonRasterCanc.Image"), System.Drawing.Image)
        Me.RibbonButtonRasterCanc.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonRasterCanc.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonRasterCanc.SmallImage = CType(resources.GetObject("RibbonButtonRasterCanc.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonRasterCanc.Text = "Cancella raster"
        Me.RibbonButtonRasterCanc.ToolTip = "Comando: RASTERELIMINA"
        Me.RibbonButtonRasterCanc.ToolTipTitle = "Cancella immagine raster"
        Me.RibbonPanelModifRaster.ButtonMoreVisible = False
        Me.RibbonPanelModifRaster.Items.Add(Me.RibbonButtonPropRaster)
        Me.RibbonPanelModifRaster.Items.Add(Me.RibbonButtonRasMove)
        Me.RibbonPanelModifRaster.Items.Add(Me.RibbonButtonRasRotate)
        Me.RibbonPanelModifRaster.Items.Add(Me.RibbonButtonRasSelvabex)
        Me.RibbonPanelModifRaster.Items.Add(Me.RibbonButtonRasCrop)
        Me.RibbonPanelModifRaster.Items.Add(Me.RibbonButtonRasRidim)
        Me.RibbonPanelModifRaster.Items.Add(Me.RibbonButtonUnisci)
        Me.RibbonPanelModifRaster.Items.Add(Me.RibbonButtonFactScale)
        Me.RibbonPanelModifRaster.Items.Add(Me.RibbonButtonOrdine)
        Me.RibbonPanelModifRaster.Items.Add(Me.RibbonButtonRasCapovolgi)
        Me.RibbonPanelModifRaster.Text = "Modifica"
        Me.RibbonButtonPropRaster.Image = CType(resources.GetObject("RibbonButtonPropRaster.Image"), System.Drawing.Image)
        Me.RibbonButtonPropRaster.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonPropRaster.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonPropRaster.SmallImage = CType(resources.GetObject("RibbonButtonPropRaster.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonPropRaster.Text = "Proprietà"
        Me.RibbonButtonPropRaster.ToolTip = "Comando: RASTERPROP"
        Me.RibbonButtonPropRaster.ToolTipTitle = "Proprietà immagine raster"
        Me.RibbonButtonRasMove.Image = CType(resources.GetObject("RibbonButtonRasMove.Image"), System.Drawing.Image)
        Me.RibbonButtonRasMove.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonRasMove.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonRasMove.SmallImage = CType(resources.GetObject("RibbonButtonRasMove.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonRasMove.Text = "Sposta"
        Me.RibbonButtonRasMove.ToolTip = "Comando: RASTERSPOSTA"
        Me.RibbonButtonRasMove.ToolTipTitle = "Sposta immagine"
        Me.RibbonButtonRasRotate.Image = CType(resources.GetObject("RibbonButtonRasRotate.Image"), System.Drawing.Image)
        Me.RibbonButtonRasRotate.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonRasRotate.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonRasRotate.SmallImage = CType(resources.GetObject("RibbonButtonRasRotate.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonRasRotate.Text = "Ruota"
        Me.RibbonButtonRasRotate.ToolTip = "Comando: RASTERRUOTA"
        Me.RibbonButtonRasRotate.ToolTipTitle = "Ruota immagine"
        Me.RibbonButtonRasSelvabex.Image = CType(resources.GetObject("RibbonButtonRasSelvabex.Image"), System.Drawing.Image)
        Me.RibbonButtonRasSelvabex.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonRasSelvabex.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonRasSelvabex.SmallImage = CType(resources.GetObject("RibbonButtonRasSelvabex.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonRasSelvabex.Text = "Allinea"
        Me.RibbonButtonRasSelvabex.ToolTip = "Comando: RASTERALLIN"
        Me.RibbonButtonRasSelvabex.ToolTipTitle = "Allinea e sposta raster lungo direzione"
        Me.RibbonButtonRasCrop.Image = CType(resources.GetObject("RibbonButtonRasCrop.Image"), System.Drawing.Image)
        Me.RibbonButtonRasCrop.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonRasCrop.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonRasCrop.SmallImage = CType(resources.GetObject("RibbonButtonRasCrop.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonRasCrop.Text = "Ritaglia"
        Me.RibbonButtonRasCrop.ToolTip = "Comando: RASTERTAGLIA"
        Me.RibbonButtonRasCrop.ToolTipTitle = "Ritaglia immagine"
        Me.RibbonButtonRasRidim.Image = CType(resources.GetObject("RibbonButtonRasRidim.Image"), System.Drawing.Image)
        Me.RibbonButtonRasRidim.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonRasRidim.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonRasRidim.SmallImage = CType(resources.GetObject("RibbonButtonRasRidim.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonRasRidim.Text = "Ridimensiona"
        Me.RibbonButtonRasRidim.ToolTip = "Comando: RASTERRIDIM"
        Me.RibbonButtonRasRidim.ToolTipTitle = "Ridimensiona immagine raster"
        Me.RibbonButtonUnisci.Image = CType(resources.GetObject("RibbonButtonUnisci.Image"), System.Drawing.Image)
        Me.RibbonButtonUnisci.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonUnisci.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonUnisci.SmallImage = CType(resources.GetObject("RibbonButtonUnisci.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonUnisci.Text = "Unisci"
        Me.RibbonButtonUnisci.ToolTip = "Comando: RASTERUNI"
        Me.RibbonButtonUnisci.ToolTipTitle = "Unisce 2 immagini raster"
        Me.RibbonButtonFactScale.Image = CType(resources.GetObject("RibbonButtonFactScale.Image"), System.Drawing.Image)
        Me.RibbonButtonFactScale.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonFactScale.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonFactScale.SmallImage = CType(resources.GetObject("RibbonButtonFactScale.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonFactScale.Text = "Fattori di scala"
        Me.RibbonButtonFactScale.ToolTip = "Comando: RASTERSCALA"
        Me.RibbonButtonFactScale.ToolTipTitle = "Modifica fattori di scala"
        Me.RibbonButtonOrdine.DrawIconsBar = False
        Me.RibbonButtonOrdine.DropDownItems.Add(Me.RibbonButtonRasterPP)
        Me.RibbonButtonOrdine.DropDownItems.Add(Me.RibbonButtonRasterSP)
        Me.RibbonButtonOrdine.Image = CType(resources.GetObject("RibbonButtonOrdine.Image"), System.Drawing.Image)
        Me.RibbonButtonOrdine.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonOrdine.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonOrdine.SmallImage = CType(resources.GetObject("RibbonButtonOrdine.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonOrdine.Style = System.Windows.Forms.RibbonButtonStyle.DropDown
        Me.RibbonButtonOrdine.Text = "Ordine"
        Me.RibbonButtonOrdine.ToolTip = "Modifica l'ordine di visualizzazione delle immagini raster"
        Me.RibbonButtonOrdine.ToolTipTitle = "Ordine immagini"
        Me.RibbonButtonRasterPP.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonRasterPP.Image = CType(resources.GetObject("RibbonButtonRasterPP.Image"), System.Drawing.Image)
        Me.RibbonButtonRasterPP.SmallImage = CType(resources.GetObject("RibbonButtonRasterPP.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonRasterPP.Text = "Porta in primo piano"
        Me.RibbonButtonRasterSP.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonRasterSP.Image = CType(resources.GetObject("RibbonButtonRasterSP.Image"), System.Drawing.Image)
        Me.RibbonButtonRasterSP.SmallImage = CType(resources.GetObject("RibbonButtonRasterSP.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonRasterSP.Text = "Porta in secondo piano"
        Me.RibbonButtonRasCapovolgi.DrawIconsBar = False
        Me.RibbonButtonRasCapovolgi.DropDownItems.Add(Me.RibbonButtonRasCapVert)
        Me.RibbonButtonRasCapovolgi.DropDownItems.Add(Me.RibbonButtonRasVapOriz)
        Me.RibbonButtonRasCapovolgi.Image = CType(resources.GetObject("RibbonButtonRasCapovolgi.Image"), System.Drawing.Image)
        Me.RibbonButtonRasCapovolgi.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonRasCapovolgi.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonRasCapovolgi.SmallImage = CType(resources.GetObject("RibbonButtonRasCapovolgi.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonRasCapovolgi.Style = System.Windows.Forms.RibbonButtonStyle.DropDown
        Me.RibbonButtonRasCapovolgi.Text = "Capovolgi"
        Me.RibbonButtonRasCapovolgi.ToolTip = "Capovolge l'immagine in orizzontale e verticale"
        Me.RibbonButtonRasCapovolgi.ToolTipTitle = "Capovolgi immagine"
        Me.RibbonButtonRasCapVert.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonRasCapVert.Image = CType(resources.GetObject("RibbonButtonRasCapVert.Image"), System.Drawing.Image)
        Me.RibbonButtonRasCapVert.SmallImage = CType(resources.GetObject("RibbonButtonRasCapVert.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonRasCapVert.Text = "In verticale"
        Me.RibbonButtonRasVapOriz.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonRasVapOriz.Image = CType(resources.GetObject("RibbonButtonRasVapOriz.Image"), System.Drawing.Image)
        Me.RibbonButtonRasVapOriz.SmallImage = CType(resources.GetObject("RibbonButtonRasVapOriz.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonRasVapOriz.Text = "In orizzontale"
        Me.RibbonTabPregeo.Panels.Add(Me.RibbonPanelPregeoProg)
        Me.RibbonTabPregeo.Panels.Add(Me.RibbonPanelPregeoLib)
        Me.RibbonTabPregeo.Panels.Add(Me.RibbonPanelTafMis)
        Me.RibbonTabPregeo.Panels.Add(Me.RibbonPanelPV_PD)
        Me.RibbonTabPregeo.Panels.Add(Me.RibbonPanelEDM)
        Me.RibbonTabPregeo.Text = "PREGEO"
        Me.RibbonTabPregeo.ToolTip = "Libretto Pregeo, TAF, Misurate, ecc..."
        Me.RibbonTabPregeo.ToolTipImage = CType(resources.GetObject("RibbonTabPregeo.ToolTipImage"), System.Drawing.Image)
        Me.RibbonTabPregeo.ToolTipTitle = "Comandi per Pregeo"
        Me.RibbonPanelPregeoProg.ButtonMoreVisible = False
        Me.RibbonPanelPregeoProg.Items.Add(Me.RibbonButtonPregeoStart)
        Me.RibbonPanelPregeoProg.Items.Add(Me.RibbonButtonNormativa)
        Me.RibbonPanelPregeoProg.Text = "Programma"
        Me.RibbonButtonPregeoStart.Image = CType(resources.GetObject("RibbonButtonPregeoStart.Image"), System.Drawing.Image)
        Me.RibbonButtonPregeoStart.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonPregeoStart.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonPregeoStart.SmallImage = CType(resources.GetObject("RibbonButtonPregeoStart.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonPregeoStart.Text = "Avvia PREGEO"
        Me.RibbonButtonPregeoStart.ToolTip = "Comando: PREGEOSTART"
        Me.RibbonButtonPregeoStart.ToolTipTitle = "Avvia programma Pregeo"
        Me.RibbonButtonNormativa.Image = CType(resources.GetObject("RibbonButtonNormativa.Image"), System.Drawing.Image)
        Me.RibbonButtonNormativa.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonNormativa.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonNormativa.SmallImage = CType(resources.GetObject("RibbonButtonNormativa.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonNormativa.Text = "Normativa OnLine"
        Me.RibbonButtonNormativa.ToolTip = "Pagina con collegamenti alla normativa On Line"
        Me.RibbonButtonNormativa.ToolTipTitle = "Normativa"
        Me.RibbonPanelPregeoLib.ButtonMoreVisible = False
        Me.RibbonPanelPregeoLib.Items.Add(Me.RibbonButtonGestLibP)
        Me.RibbonPanelPregeoLib.Items.Add(Me.RibbonButtonPregeoIN)
        Me.RibbonPanelPregeoLib.Items.Add(Me.RibbonButtonContOut)
        Me.RibbonPanelPregeoLib.Text = "Libretto"
        Me.RibbonButtonGestLibP.Image = CType(resources.GetObject("RibbonButtonGestLibP.Image"), System.Drawing.Image)
        Me.RibbonButtonGestLibP.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonGestLibP.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonGestLibP.SmallImage = CType(resources.GetObject("RibbonButtonGestLibP.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonGestLibP.Text = "Gestione libretti"
        Me.RibbonButtonGestLibP.ToolTip = "Comando: GESTLIBP"
        Me.RibbonButtonGestLibP.ToolTipTitle = "Gestione libretti Pregeo"
        Me.RibbonButtonPregeoIN.Image = CType(resources.GetObject("RibbonButtonPregeoIN.Image"), System.Drawing.Image)
        Me.RibbonButtonPregeoIN.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonPregeoIN.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonPregeoIN.SmallImage = CType(resources.GetObject("RibbonButtonPregeoIN.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonPregeoIN.Text = "Importa"
        Me.RibbonButtonPregeoIN.ToolTip = "Comando: PREGEOIN"
        Me.RibbonButtonPregeoIN.ToolTipTitle = "Importa libretto Pregeo elaborato"
        Me.RibbonButtonContOut.Image = CType(resources.GetObject("RibbonButtonContOut.Image"), System.Drawing.Image)
        Me.RibbonButtonContOut.SmallImage = CType(resources.GetObject("RibbonButtonContOut.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonContOut.Text = "Crea contorni"
        Me.RibbonButtonContOut.ToolTip = "Comando: PRGCONTOUT"
        Me.RibbonButtonContOut.ToolTipTitle = "Crea contorni per Pregeo"
        Me.RibbonPanelTafMis.ButtonMoreVisible = False
        Me.RibbonPanelTafMis.Items.Add(Me.RibbonButtonVerifMis)
        Me.RibbonPanelTafMis.Items.Add(Me.RibbonButtonArchMis)
        Me.RibbonPanelTafMis.Items.Add(Me.RibbonButtonVerifTAF)
        Me.RibbonPanelTafMis.Items.Add(Me.RibbonButtonArchTAF)
        Me.RibbonPanelTafMis.Items.Add(Me.RibbonButtonMonogrPF)
        Me.RibbonPanelTafMis.Text = "TAF e Misurate"
        Me.RibbonButtonVerifMis.Image = CType(resources.GetObject("RibbonButtonVerifMis.Image"), System.Drawing.Image)
        Me.RibbonButtonVerifMis.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonVerifMis.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonVerifMis.SmallImage = CType(resources.GetObject("RibbonButtonVerifMis.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonVerifMis.Text = "Verifica   MIS"
        Me.RibbonButtonVerifMis.ToolTip = "Comando: DISTPFMIS"
        Me.RibbonButtonVerifMis.ToolTipTitle = "Verifica le misurate tra 2 PF"
        Me.RibbonButtonArchMis.Image = CType(resources.GetObject("RibbonButtonArchMis.Image"), System.Drawing.Image)
        Me.RibbonButtonArchMis.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonArchMis.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonArchMis.SmallImage = CType(resources.GetObject("RibbonButtonArchMis.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonArchMis.Text = "Archivio   MIS"
        Me.RibbonButtonArchMis.ToolTip = "Comando: ARCHMISURATE"
        Me.RibbonButtonArchMis.ToolTipTitle = "Gestisce l'archivio delle misurate"
        Me.RibbonButtonVerifTAF.Image = CType(resources.GetObject("RibbonButtonVerifTAF.Image"), System.Drawing.Image)
        Me.RibbonButtonVerifTAF.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonVerifTAF.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonVerifTAF.SmallImage = CType(resources.GetObject("RibbonButtonVerifTAF.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonVerifTAF.Text = "Verifica TAF"
        Me.RibbonButtonVerifTAF.ToolTip = "Comando: DISTPFTAF"
        Me.RibbonButtonVerifTAF.ToolTipTitle = "Verifica la distanza tra 2 PF con la TAF"
        Me.RibbonButtonArchTAF.Image = CType(resources.GetObject("RibbonButtonArchTAF.Image"), System.Drawing.Image)
        Me.RibbonButtonArchTAF.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonArchTAF.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonArchTAF.SmallImage = CType(resources.GetObject("RibbonButtonArchTAF.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonArchTAF.Text = "Archivio TAF"
        Me.RibbonButtonArchTAF.ToolTip = "Comando: ARCHPUNTI"
        Me.RibbonButtonArchTAF.ToolTipTitle = "Archivio punti topografici (TAF)"
        Me.RibbonButtonMonogrPF.Image = CType(resources.GetObject("RibbonButtonMonogrPF.Image"), System.Drawing.Image)
        Me.RibbonButtonMonogrPF.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonMonogrPF.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonMonogrPF.SmallImage = CType(resources.GetObject("RibbonButtonMonogrPF.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonMonogrPF.Text = "Monogr. PF"
        Me.RibbonButtonMonogrPF.ToolTip = "Comando: MONOGRAFIAPF"
        Me.RibbonButtonMonogrPF.ToolTipTitle = "Visualizza la monografia di un PF"
        Me.RibbonPanelPV_PD.ButtonMoreVisible = False
        Me.RibbonPanelPV_PD.Items.Add(Me.RibbonButtonNuovoPV)
        Me.RibbonPanelPV_PD.Items.Add(Me.RibbonButtonNuovoPD)
        Me.RibbonPanelPV_PD.Items.Add(Me.RibbonButtonCancPVPD)
        Me.RibbonPanelPV_PD.Text = "PV e PD"
        Me.RibbonButtonNuovoPV.Image = CType(resources.GetObject("RibbonButtonNuovoPV.Image"), System.Drawing.Image)
        Me.RibbonButtonNuovoPV.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonNuovoPV.SmallImage = CType(resources.GetObject("RibbonButtonNuovoPV.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonNuovoPV.Text = "Nuovo PV"
        Me.RibbonButtonNuovoPV.ToolTip = "Comando: PREGEOPV"
        Me.RibbonButtonNuovoPV.ToolTipTitle = "Crea un punto vertice su un punto esistente"
        Me.RibbonButtonNuovoPD.Image = CType(resources.GetObject("RibbonButtonNuovoPD.Image"), System.Drawing.Image)
        Me.RibbonButtonNuovoPD.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonNuovoPD.SmallImage = CType(resources.GetObject("RibbonButtonNuovoPD.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonNuovoPD.Text = "Nuovo PD"
        Me.RibbonButtonNuovoPD.ToolTip = "Comando: PREGEOPD"
        Me.RibbonButtonNuovoPD.ToolTipTitle = "Crea un punto direzione su un punto esistente"
        Me.RibbonButtonCancPVPD.Image = CType(resources.GetObject("RibbonButtonCancPVPD.Image"), System.Drawing.Image)
        Me.RibbonButtonCancPVPD.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Medium
        Me.RibbonButtonCancPVPD.SmallImage = CType(resources.GetObject("RibbonButtonCancPVPD.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonCancPVPD.Text = "Elimina PV o PD"
        Me.RibbonButtonCancPVPD.ToolTip = "Comando: CANCPVPD"
        Me.RibbonButtonCancPVPD.ToolTipTitle = "Elimina un punto vertice o direzione"
        Me.RibbonPanelEDM.ButtonMoreVisible = False
        Me.RibbonPanelEDM.Items.Add(Me.RibbonButtonImpEDM)
        Me.RibbonPanelEDM.Items.Add(Me.RibbonButtonPropAgg)
        Me.RibbonPanelEDM.Text = "Estratto digitale"
        Me.RibbonButtonImpEDM.Image = CType(resources.GetObject("RibbonButtonImpEDM.Image"), System.Drawing.Image)
        Me.RibbonButtonImpEDM.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonImpEDM.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonImpEDM.SmallImage = CType(resources.GetObject("RibbonButtonImpEDM.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonImpEDM.Text = "Importa EMP"
        Me.RibbonButtonImpEDM.ToolTip = "Comando: EMPIN"
        Me.RibbonButtonImpEDM.ToolTipTitle = "Importa estratto digitale EMP"
        Me.RibbonButtonPropAgg.DrawIconsBar = False
        Me.RibbonButtonPropAgg.DropDownItems.Add(Me.RibbonButtonFirmaPDF)
        Me.RibbonButtonPropAgg.DropDownItems.Add(Me.RibbonButtonSisterOut)
        Me.RibbonButtonPropAgg.Image = CType(resources.GetObject("RibbonButtonPropAgg.Image"), System.Drawing.Image)
        Me.RibbonButtonPropAgg.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Large
        Me.RibbonButtonPropAgg.MinSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButtonPropAgg.SmallImage = CType(resources.GetObject("RibbonButtonPropAgg.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonPropAgg.Style = System.Windows.Forms.RibbonButtonStyle.DropDown
        Me.RibbonButtonPropAgg.Text = "Aggiorna"
        Me.RibbonButtonPropAgg.ToolTip = "Funzioni per la proposta di aggiornamento"
        Me.RibbonButtonPropAgg.ToolTipTitle = "Proposta di aggiornamento"
        Me.RibbonButtonFirmaPDF.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonFirmaPDF.Image = CType(resources.GetObject("RibbonButtonFirmaPDF.Image"), System.Drawing.Image)
        Me.RibbonButtonFirmaPDF.SmallImage = CType(resources.GetObject("RibbonButtonFirmaPDF.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonFirmaPDF.Text = "Apponi firma digitale al documento"
        Me.RibbonButtonFirmaPDF.ToolTip = "Comando: FIRMAPDF"
        Me.RibbonButtonFirmaPDF.ToolTipTitle = "Avvia il programma di firma digitale"
        Me.RibbonButtonSisterOut.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonSisterOut.Image = CType(resources.GetObject("RibbonButtonSisterOut.Image"), System.Drawing.Image)
        Me.RibbonButtonSisterOut.SmallImage = CType(resources.GetObject("RibbonButtonSisterOut.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonSisterOut.Text = "Accesso al portale Sister"
        Me.RibbonButtonSisterOut.ToolTip = "Comando: SISTEROUT"
        Me.RibbonButtonSisterOut.ToolTipTitle = "Connessione a Sister per invio PDF e gestione pratiche"
        Me.ImageList.ImageStream = CType(resources.GetObject("ImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList.Images.SetKeyName(0, "freccia_dx")
        Me.ImageList.Images.SetKeyName(1, "cont_pregeo")
        Me.ImageList.Images.SetKeyName(2, "dim_oriz")
        Me.ImageList.Images.SetKeyName(3, "dim_vert")
        Me.ImageList.Images.SetKeyName(4, "edm")
        Me.ImageList.Images.SetKeyName(5, "fabbricato")
        Me.ImageList.Images.SetKeyName(6, "layer")
        Me.ImageList.Images.SetKeyName(7, "part_e_cont")
        Me.ImageList.Images.SetKeyName(8, "particella")
        Me.ImageList.Images.SetKeyName(9, "raster_list")
        Me.ImageList.Images.SetKeyName(10, "raster_sing")
        Me.ImageList.Images.SetKeyName(11, "list_punti")
        Me.ImageList.Images.SetKeyName(12, "cont_pregeo_sing")
        Me.ImageList.Images.SetKeyName(13, "cont_dtm")
        Me.ImageList.Images.SetKeyName(14, "vincolo")
        Me.ImageList.Images.SetKeyName(15, "esclusione")
        Me.ImageList.Images.SetKeyName(16, "acqua")
        Me.ImageList.Images.SetKeyName(17, "area_interna")
        Me.ImageList.Images.SetKeyName(18, "strada")
        Me.ImageList.Images.SetKeyName(19, "staz_cele")
        Me.ImageList.Images.SetKeyName(20, "staz_gps")
        Me.ImageList.Images.SetKeyName(21, "lista_staz_gps")
        Me.ImageList.Images.SetKeyName(22, "lista_staz_cele")
        Me.ImageList.Images.SetKeyName(23, "libretti_grid")
        Me.ImageList.Images.SetKeyName(24, "libretto_grid")
        Me.ImageList.Images.SetKeyName(25, "allineam")
        Me.ImageList.Images.SetKeyName(26, "pregeo")
        Me.ImageList.Images.SetKeyName(27, "relazione")
        Me.ImageList.Images.SetKeyName(28, "dati_cens")
        Me.ImageList.Images.SetKeyName(29, "ditta")
        Me.ImageList.Images.SetKeyName(30, "tanti_selvabex")
        Me.ImageList.Images.SetKeyName(31, "pti_lat_long")
        Me.ImageList.Images.SetKeyName(32, "pti_xyz")
        Me.ImageList.Images.SetKeyName(33, "livellaz")
        Me.ImageList.Images.SetKeyName(34, "poligonali")
        Me.ImageList.Images.SetKeyName(35, "caposaldo")
        Me.ImageList.Images.SetKeyName(36, "libretto")
        Me.ImageList.Images.SetKeyName(37, "mod_cens")
        Me.ImageList.Images.SetKeyName(38, "information")
        Me.ImageList.Images.SetKeyName(39, "list_sez")
        Me.ImageList.Images.SetKeyName(40, "sez_terr")
        Me.ImageList.Images.SetKeyName(41, "map-icon")
        Me.ImageList.Images.SetKeyName(42, "nuvole_gruppo")
        Me.ImageList.Images.SetKeyName(43, "nuvola_singola")
        Me.ImageList.Images.SetKeyName(44, "dem_multi")
        Me.ImageList.Images.SetKeyName(45, "dem_singolo")
        Me.ImageList.Images.SetKeyName(46, "piani_progetto")
        Me.ImageList.Images.SetKeyName(47, "piano_progetto")
        Me.ImageList.Images.SetKeyName(48, "piano_progetto_attivo")
        Me.ImageList.Images.SetKeyName(49, "sez_terr_multi")
        Me.ImageList.Images.SetKeyName(50, "mdb_info")
        Me.ImageList.Images.SetKeyName(51, "list_prf")
        Me.ImageList.Images.SetKeyName(52, "prf_terr")
        Me.ImageList.Images.SetKeyName(53, "punto")
        Me.miniToolStrip.AutoSize = False
        Me.miniToolStrip.CanOverflow = False
        Me.miniToolStrip.Dock = System.Windows.Forms.DockStyle.None
        Me.miniToolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.miniToolStrip.Location = New System.Drawing.Point(169, 4)
        Me.miniToolStrip.Name = "miniToolStrip"
        Me.miniToolStrip.Size = New System.Drawing.Size(283, 37)
        Me.miniToolStrip.TabIndex = 7
        Me.TimeraAttivazione.Interval = 1000
        Me.TimerGraphicsRedraw.Enabled = True
        Me.TimerGraphicsRedraw.Interval = 150
        Me.TimerFieldBooktoRelaborate.Enabled = True
        Me.TimerFieldBooktoRelaborate.Interval = 150
        Me.WarningLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.WarningLabel.BackColor = System.Drawing.Color.LemonChiffon
        Me.WarningLabel.Cursor = System.Windows.Forms.Cursors.Hand
        Me.WarningLabel.Location = New System.Drawing.Point(1019, 717)
        Me.WarningLabel.Name = "WarningLabel"
        Me.WarningLabel.Size = New System.Drawing.Size(419, 20)
        Me.WarningLabel.TabIndex = 4
        Me.WarningLabel.Text = "LIBRETTI DA RICALCOLARE"
        Me.WarningLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.WarningLabel.Visible = False
        Me.RibbonButton1.Image = CType(resources.GetObject("RibbonButton1.Image"), System.Drawing.Image)
        Me.RibbonButton1.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButton1.SmallImage = CType(resources.GetObject("RibbonButton1.SmallImage"), System.Drawing.Image)
        Me.RibbonButton1.Text = "RibbonButton1"
        Me.RibbonButton2.Image = CType(resources.GetObject("RibbonButton2.Image"), System.Drawing.Image)
        Me.RibbonButton2.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButton2.SmallImage = CType(resources.GetObject("RibbonButton2.SmallImage"), System.Drawing.Image)
        Me.RibbonButton2.Text = "RibbonButton2"
        Me.RibbonButton3.Image = CType(resources.GetObject("RibbonButton3.Image"), System.Drawing.Image)
        Me.RibbonButton3.MaxSizeMode = System.Windows.Forms.RibbonElementSizeMode.Compact
        Me.RibbonButton3.SmallImage = CType(resources.GetObject("RibbonButton3.SmallImage"), System.Drawing.Image)
        Me.RibbonButton3.Text = "RibbonButton3"
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.ClientSize = New System.Drawing.Size(1556, 741)
        Me.Controls.Add(Me.WarningLabel)
        Me.Controls.Add(Me.BarraStato)
        Me.Controls.Add(Me.Ribbon1)
        Me.Controls.Add(Me.ToolStripContainer1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(798, 582)
        Me.Name = "rito"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "CubeOffice"
        Me.ToolStripContainer1.BottomToolStripPanel.ResumeLayout(False)
        Me.ToolStripContainer1.BottomToolStripPanel.PerformLayout()
        Me.ToolStripContainer1.ContentPanel.ResumeLayout(False)
        Me.ToolStripContainer1.ContentPanel.PerformLayout()
        Me.ToolStripContainer1.LeftToolStripPanel.ResumeLayout(False)
        Me.ToolStripContainer1.LeftToolStripPanel.PerformLayout()
        Me.ToolStripContainer1.ResumeLayout(False)
        Me.ToolStripContainer1.PerformLayout()
        Me.TbBarraComando.ResumeLayout(False)
        Me.TbBarraComando.PerformLayout()
        Me.PicCAD3DCont.ResumeLayout(False)
        Me.tb_vista3d.ResumeLayout(False)
        Me.tb_vista3d.PerformLayout()
        CType(Me.PicCAD3D, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BarraProsp, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tbLayout.ResumeLayout(False)
        Me.tbLayout.PerformLayout()
        Me.TbPuntiTopo.ResumeLayout(False)
        Me.TbPuntiTopo.PerformLayout()
        Me.TabTree.ResumeLayout(False)
        Me.TabProgetto.ResumeLayout(False)
        Me.tbTree.ResumeLayout(False)
        Me.tbTree.PerformLayout()
        Me.TabStrumenti.ResumeLayout(False)
        Me.PicCADPiantaCont.ResumeLayout(False)
        CType(Me.PicCADPianta, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tbOsnap.ResumeLayout(False)
        Me.tbOsnap.PerformLayout()
        Me.tbZoom.ResumeLayout(False)
        Me.tbZoom.PerformLayout()
        Me.tbDisegno.ResumeLayout(False)
        Me.tbDisegno.PerformLayout()
        Me.tbMisure.ResumeLayout(False)
        Me.tbMisure.PerformLayout()
        Me.TbPrinc.ResumeLayout(False)
        Me.TbPrinc.PerformLayout()
        Me.tbLayer.ResumeLayout(False)
        Me.tbLayer.PerformLayout()
        Me.tbModifCAD.ResumeLayout(False)
        Me.tbModifCAD.PerformLayout()
        Me.PopMenuSelez.ResumeLayout(False)
        Me.PopMenuContorni.ResumeLayout(False)
        Me.BarraStato.ResumeLayout(False)
        Me.BarraStato.PerformLayout()
        Me.ResumeLayout(False)

    End Sub


End Class

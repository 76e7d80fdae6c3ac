Partial Class rito
    Inherits System.Windows.Forms.RibbonForm

    Friend WithEvents RibbonButtonCADTaglia As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonCADEstendi As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonCADSpezza As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonCADEsplodi As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonCADRaggrupa As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonCADSepara As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonCreaBlocco As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonImpBlocco As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonCADProp As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonCopiaProp As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonOrdineDis As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonEditPoli As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonPrimoPiano As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonSecondoPiano As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonInsVertPoli As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonRimVertPoli As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonUniLinee As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonPerimetra As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonPanelMisura As System.Windows.Forms.RibbonPanel
    Friend WithEvents RibbonButtonMisDist As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonMisArea As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonMisVol As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonInsMappaWWW As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonMappaWWW As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonMisAng As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonPanelCalcoli As System.Windows.Forms.RibbonPanel
    Friend WithEvents RibbonPanelQuotature As System.Windows.Forms.RibbonPanel
    Friend WithEvents RibbonButtonListEnt As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonPropQuotatura As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonQTOrizz As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonQTVert As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonQtSelvabex As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonQtAgg As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonTabTopografia As System.Windows.Forms.RibbonTab
    Friend WithEvents RibbonPanelPuntiTopo As System.Windows.Forms.RibbonPanel
    Friend WithEvents RibbonButtonNewPtoTopo As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonPropPtiTopo As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonOffSetTxtTopo As System.Windows.Forms.RibbonButton
End Class

Partial Class rito
    Inherits System.Windows.Forms.RibbonForm

    Friend WithEvents RibbonButtonAggSeriePtiCont As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonModTrattoCont As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonPanelRasterInOut As System.Windows.Forms.RibbonPanel
    Friend WithEvents RibbonButtonRasOpen As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonRasExport As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonRasterCut As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonRasterPaste As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonRasterCanc As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonPanelModifRaster As System.Windows.Forms.RibbonPanel
    Friend WithEvents RibbonButtonPropRaster As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonRasMove As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonRasRotate As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonRasCrop As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonFactScale As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonPanelDTMElab As System.Windows.Forms.RibbonPanel
    Friend WithEvents RibbonButtonElabDTM As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonDTMVinc1 As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonDTMEscl1 As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonDTMInvert As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonSeparator5 As System.Windows.Forms.RibbonSeparator
    Friend WithEvents RibbonOrbMenuItemImpostazioni As System.Windows.Forms.RibbonOrbMenuItem
    Friend WithEvents RibbonPanelPregeoProg As System.Windows.Forms.RibbonPanel
    Friend WithEvents RibbonButtonPregeoStart As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonPanelPregeoLib As System.Windows.Forms.RibbonPanel
    Friend WithEvents RibbonOrbOptionButtonGuida As System.Windows.Forms.RibbonOrbOptionButton
    Friend WithEvents RibbonButtonPregeoIN As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonPanelTafMis As System.Windows.Forms.RibbonPanel
    Friend WithEvents RibbonButtonVerifMis As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonArchMis As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonMonogrPF As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonPanelPV_PD As System.Windows.Forms.RibbonPanel
    Friend WithEvents RibbonButtonNuovoPV As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonNuovoPD As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonCancPVPD As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonArchTAF As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonVerifTAF As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonPanelEDM As System.Windows.Forms.RibbonPanel
    Friend WithEvents RibbonButtonImpEDM As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonGestLibP As System.Windows.Forms.RibbonButton
End Class

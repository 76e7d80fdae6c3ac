Partial Class rito
    Inherits System.Windows.Forms.RibbonForm

    Friend WithEvents RibbonButtonLayerDaEnt As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonLayerSpostaSu As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonMenuLayer As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonLayerIsola As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonLayerSpegni As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonLayerBlocca As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonPanelCADDisegno As System.Windows.Forms.RibbonPanel
    Friend WithEvents RibbonButtonDisLinea As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonDisPoli As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonDisCerch As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonCerch3P As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonCerch2P As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonCerchTTR As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonDisArco As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonSeparator3 As System.Windows.Forms.RibbonSeparator
    Friend WithEvents RibbonButtonArcoCeRa As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonArcoInFi As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonDisRett As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonDisEllisse As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonDisFaccia As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonDisCampit As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonDisPto As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonDisBarb As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonDisTXTmulti As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonDisTXTdin As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonPanelModifCAD As System.Windows.Forms.RibbonPanel
    Friend WithEvents RibbonButtonCanc As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonCADSposta As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonCADCopia As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonCADRuota As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonCADspecchio As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonCADscala As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonCADallinea As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonTabMisure As System.Windows.Forms.RibbonTab
    Friend WithEvents RibbonButtonCADRacc As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonCADCima As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonCADOffset As System.Windows.Forms.RibbonButton
End Class

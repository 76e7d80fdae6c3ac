Partial Class rito
    Inherits System.Windows.Forms.RibbonForm

    Friend WithEvents RibbonOrbMenuItemApri As System.Windows.Forms.RibbonOrbMenuItem
    Friend WithEvents RibbonOrbOptionButtonChiudi As System.Windows.Forms.RibbonOrbOptionButton
    Friend WithEvents RibbonOrbMenuItemSalva As System.Windows.Forms.RibbonOrbMenuItem
    Friend WithEvents RibbonOrbMenuItemSalvaNome As System.Windows.Forms.RibbonOrbMenuItem
    Friend WithEvents RibbonOrbMenuItemSalvaCopia As System.Windows.Forms.RibbonOrbMenuItem
    Friend WithEvents RibbonOrbMenuItemRecenti As System.Windows.Forms.RibbonOrbMenuItem
    Friend WithEvents RibbonOrbMenuItemImporta As System.Windows.Forms.RibbonOrbMenuItem
    Friend WithEvents RibbonOrbMenuItemEsporta As System.Windows.Forms.RibbonOrbMenuItem
    Friend WithEvents RibbonPanelInOut As System.Windows.Forms.RibbonPanel
    Friend WithEvents RibbonOrbOptionButtonConfig As System.Windows.Forms.RibbonOrbOptionButton
    Friend WithEvents RibbonButtonImpTHP As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonImpDXF As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonImpPregeo As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonImpEMP As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonImpASCII As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonExpDXF As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonImpPregeo1 As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonNewLib As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonDXFIn As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonDxfOut As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonStampa1 As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonStampa As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonHelp As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonTabCAD As System.Windows.Forms.RibbonTab
    Friend WithEvents RibbonSeparator2 As System.Windows.Forms.RibbonSeparator
    Friend WithEvents RibbonPanelVista As System.Windows.Forms.RibbonPanel
    Friend WithEvents RibbonButtonZoomLim As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonZoomFin As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonZoomPto As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonVistaFinZoom As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonVistaAltro As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonZoomPiu As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonZoomMeno As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonZoomPan As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonPanelClip As System.Windows.Forms.RibbonPanel
    Friend WithEvents RibbonButtonCopia As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonIncolla As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonPanelLayer As System.Windows.Forms.RibbonPanel
    Friend WithEvents RibbonButtonGestLayer As System.Windows.Forms.RibbonButton
End Class

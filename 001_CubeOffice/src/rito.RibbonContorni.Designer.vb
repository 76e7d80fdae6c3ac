Partial Class rito
    Inherits System.Windows.Forms.RibbonForm

    Friend WithEvents RibbonButtonAssocia As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonTabPtiTopo As System.Windows.Forms.RibbonButton
    Friend WithEvents LblListDescr As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ListDescrizioni As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents LblListCode As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ListCodici As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents tbZoom As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripButtonZoomLim As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonZoomFin As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonZoomPto As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonFinZoom As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonZoomPi As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonZoomMe As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton8 As System.Windows.Forms.ToolStripButton
    Friend WithEvents RibbonTabContorni As System.Windows.Forms.RibbonTab
    Friend WithEvents RibbonTabModelli3D As System.Windows.Forms.RibbonTab
    Friend WithEvents RibbonTabRaster As System.Windows.Forms.RibbonTab
    Friend WithEvents RibbonTabPregeo As System.Windows.Forms.RibbonTab
    Friend WithEvents RibbonPanelContPregeo As System.Windows.Forms.RibbonPanel
    Friend WithEvents RibbonButtonContNC As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonContRC As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonContVC As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonContNT As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonContRT As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonContVT As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonContNP As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonContRP As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonContVP As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonPanelContEDM As System.Windows.Forms.RibbonPanel
    Friend WithEvents RibbonButtonContPart As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonContFabb As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonContAI As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonContH2O As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonContStrad As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonPanelContDTM As System.Windows.Forms.RibbonPanel
    Friend WithEvents RibbonButtonDTMVinc As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonDTMEscl As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonPanelModifCont As System.Windows.Forms.RibbonPanel
    Friend WithEvents RibbonButtonPropCont As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonCancCont As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonInserPtoCont As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonElimPtoCont As System.Windows.Forms.RibbonButton
End Class

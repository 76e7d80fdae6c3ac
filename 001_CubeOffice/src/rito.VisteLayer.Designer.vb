Partial Class rito
    Inherits System.Windows.Forms.RibbonForm

    Friend WithEvents BtnViste3D As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents AltoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BassoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DestraToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SinistraToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FronteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RetroToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SOAssonometricoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SEAssonometricoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NEAssonometricoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NOAssonometricoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RibbonButtonPoliInQuota As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonUnisci As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonRasSelvabex As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonPtiCaratt As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonCOGO_IntPend As System.Windows.Forms.RibbonButton
    Friend WithEvents ImageList As System.Windows.Forms.ImageList
    Friend WithEvents RibbonButtonEditSimb As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonNormativa As System.Windows.Forms.RibbonButton
    Friend WithEvents btn_cmd_layer As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents LayerDaEntToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SpostaSuLayerCorrenteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents IsolaILayerToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SpegniILayerSelezionatiToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BloccaILayerSelezionatiToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RibbonButtonCreaSerie As System.Windows.Forms.RibbonButton
    Friend WithEvents AttivaTuttiILayerToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SbloccaTuttiILayerToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RibbonButtonLayerOnTutti As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonLayerSblTutti As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonRasScan As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonSisterOut As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonFirmaPDF As System.Windows.Forms.RibbonButton
    Friend WithEvents TabTree As System.Windows.Forms.TabControl
    Friend WithEvents TabProgetto As System.Windows.Forms.TabPage
    Friend WithEvents TreeProject As System.Windows.Forms.TreeView
    Friend WithEvents tbTree As System.Windows.Forms.ToolStrip
    Friend WithEvents tbSelGestProgetto As System.Windows.Forms.ToolStripButton
End Class

Partial Class rito
    Inherits System.Windows.Forms.RibbonForm

    Friend WithEvents RibbonButtonRasterSP As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonRasCapovolgi As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonRasCapVert As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonRasVapOriz As System.Windows.Forms.RibbonButton
    Friend WithEvents Avviso As System.Windows.Forms.ToolTip
    Friend WithEvents RibbonButtonPropAgg As System.Windows.Forms.RibbonButton
    Friend WithEvents TbPuntiTopo As System.Windows.Forms.ToolStrip
    Friend WithEvents BtnNuovoPtoTopo As System.Windows.Forms.ToolStripButton
    Friend WithEvents BtnPropPtoTopo As System.Windows.Forms.ToolStripButton
    Friend WithEvents BtnTabellaPuntiTopo As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator14 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents BtnArchPunti As System.Windows.Forms.ToolStripButton
    Friend WithEvents PuntiTopograficiToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RibbonButtonDisPoligono As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonMisCoord As System.Windows.Forms.RibbonButton
    Friend WithEvents ToolStripButtonMisCoord As System.Windows.Forms.ToolStripButton
    Friend WithEvents TimerAutosave As System.Windows.Forms.Timer
    Friend WithEvents RibbonButtonRinPti As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonCogoPti As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonCOGO_Medio As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonCOGO_Inter As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonCOGO_Proiez As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonCOGO_4rett As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonCOGO_prolung As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonCOGO_Squadro As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonCOGO_Irraggiam As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonOrtoPoli As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonCOGO_SvilArc As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonCOGO_PicchCurva As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonPropByTxt As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonAssBlocco As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonAssImg As System.Windows.Forms.RibbonButton
    Friend WithEvents SequenzaPuntiToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator16 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents RibbonButtonUnisciPoli As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonDividiCont As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonImpCXF As System.Windows.Forms.RibbonButton
    Friend WithEvents ToolStripButton1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator17 As ToolStripSeparator
    Friend WithEvents ToolStripSeparator10 As ToolStripSeparator
End Class

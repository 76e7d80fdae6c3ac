Partial Class rito
    Inherits System.Windows.Forms.RibbonForm

    Friend WithEvents ToolStripButtonListEnt As System.Windows.Forms.ToolStripButton
    Friend WithEvents BtnOsnap12 As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbPrinc As System.Windows.Forms.ToolStrip
    Friend WithEvents BtnCopiaClip As System.Windows.Forms.ToolStripButton
    Friend WithEvents BtnIncollaClip As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents BtnPropCAD As System.Windows.Forms.ToolStripButton
    Friend WithEvents BtnCopiaProp As System.Windows.Forms.ToolStripButton
    Friend WithEvents RibbonButtonRasRidim As System.Windows.Forms.RibbonButton
    Friend WithEvents tbLayer As System.Windows.Forms.ToolStrip
    Friend WithEvents btnLayer As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnOnOff As System.Windows.Forms.ToolStripButton
    Friend WithEvents RibbonButtonPoliVinc As System.Windows.Forms.RibbonButton
    Friend WithEvents BarraStato As System.Windows.Forms.StatusStrip
    Friend WithEvents LblUniMis As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents LblCoord As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents LblElev As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents LblOrto As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents LblPolar As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents LblOsnap As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lblSpessVideo As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lblOpParam As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripDropDownButtonBarre As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents OsnapToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CadDisToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CadModifToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TbMisToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents VisteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LayerToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ZoomToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PrincToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GestioneProgettoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ProgBar As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents BtnAnnulla As System.Windows.Forms.ToolStripButton
    Friend WithEvents BtnOsnap14 As System.Windows.Forms.ToolStripButton
    Friend WithEvents BtnOsnap13 As System.Windows.Forms.ToolStripButton
    Friend WithEvents RibbonButtonRaccVPoli As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonExpBMP As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonQtAltimetrie As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonQtPianoCAD As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonVideo As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonOrdine As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonRasterPP As System.Windows.Forms.RibbonButton
End Class

Partial Class rito
    Inherits System.Windows.Forms.RibbonForm

    Friend WithEvents RibbonButtonExpASCII As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonDTMGoogle As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonImpGIS As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonImpShape As System.Windows.Forms.RibbonButton
    Friend WithEvents tbDisegno As System.Windows.Forms.ToolStrip
    Friend WithEvents BtnDisLine As System.Windows.Forms.ToolStripButton
    Friend WithEvents BtnDisPoli As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnPoligono As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnRettangolo As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnArco3P As System.Windows.Forms.ToolStripButton
    Friend WithEvents BtnDisCerchCR As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnEllisse As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnPunto As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnCampitura As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnTesto As System.Windows.Forms.ToolStripButton
    Friend WithEvents BtnTestoDin As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnFaccia3D As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnBarbetta As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbModifCAD As System.Windows.Forms.ToolStrip
    Friend WithEvents btnCancella As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnSposta As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnCopia As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnRuota As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnSpecchio As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnScala As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnAllinea As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnCima As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnRaccorda As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnOffset As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnTaglia As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnEstendi As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnSpezza As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnEsplodi As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator23 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnPrimoPiano As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnSecondoPiano As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator34 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnRaggruppa As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnSepara As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbMisure As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripButtonMisDist As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonMisAngle As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonMisArea As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonMisVol As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton6 As System.Windows.Forms.ToolStripSeparator

End Class

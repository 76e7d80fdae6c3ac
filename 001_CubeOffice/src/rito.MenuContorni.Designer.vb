Imports System.Windows.Forms

Partial Class rito
    Inherits System.Windows.Forms.RibbonForm

    Friend WithEvents ListScale As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents btnPianta As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnV3D As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnFullScreenPianta As System.Windows.Forms.Button
    Friend WithEvents btnFullScreen3D As System.Windows.Forms.Button
    Friend WithEvents BtnOsnap2 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnGrid3D As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator9 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnBordo3D As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnOmbreBordo3D As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnOmbre3D As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator11 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SelezioneRapidaToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopMenuContorni As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents LineaNeraContinuaToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LineaRossaContinuaToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LineaVerdeContinuaToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LineaNeraTratteggiataToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LineaRossaTratteggiataToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LineaVerdeTratteggiataToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LineaNeraPunteggiataToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LineaRossaPunteggiataToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LineaVerdePunteggiataToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator12 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents AnnullaUltimoPuntoSelezionatoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator13 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents FineTracciamentoContornoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tbProject As System.Windows.Forms.ToolStrip
    Friend WithEvents btnCalcolatrice As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator24 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TimerIntelliList As System.Windows.Forms.Timer
    Friend WithEvents ToolStripMenuItem7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ProprietaToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Ribbon1 As System.Windows.Forms.Ribbon
    Friend WithEvents RibbonTabInizio As System.Windows.Forms.RibbonTab
    Friend WithEvents RibbonButtonNuovo As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonApri As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonSalva As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonUndo As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonOrbMenuItemNuovo As System.Windows.Forms.RibbonOrbMenuItem
End Class

Partial Class rito
    Inherits System.Windows.Forms.RibbonForm

    Friend WithEvents ToolStripContainer1 As System.Windows.Forms.ToolStripContainer
    Friend WithEvents TbBarraComando As System.Windows.Forms.ToolStrip
    Friend WithEvents LblIstruz As System.Windows.Forms.ToolStripLabel
    Friend WithEvents RigaComando As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents PopMenuSelez As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ConfermaSelezioneToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents AnnullaSelezioneToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents InvertiSelezioneToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SelezionaTuttoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tbOsnap As System.Windows.Forms.ToolStrip
    Friend WithEvents btnOsnap1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents BtnOsnap3 As System.Windows.Forms.ToolStripButton
    Friend WithEvents BtnOsnap4 As System.Windows.Forms.ToolStripButton
    Friend WithEvents BtnOsnap5 As System.Windows.Forms.ToolStripButton
    Friend WithEvents BtnOsnap6 As System.Windows.Forms.ToolStripButton
    Friend WithEvents BtnOsnap7 As System.Windows.Forms.ToolStripButton
    Friend WithEvents BtnOsnap8 As System.Windows.Forms.ToolStripButton
    Friend WithEvents BtnOsnap9 As System.Windows.Forms.ToolStripButton
    Friend WithEvents BtnOsnap10 As System.Windows.Forms.ToolStripButton
    Friend WithEvents BtnOsnap11 As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnLogComandi As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnOpCAD1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnOpCAD2 As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnOpCAD3 As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnOpCAD4 As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnOpCAD5 As System.Windows.Forms.ToolStripButton
    Friend WithEvents PicCAD3D As System.Windows.Forms.PictureBox
    Private WithEvents BarraProsp As System.Windows.Forms.TrackBar
    Friend WithEvents PicCADPiantaCont As System.Windows.Forms.Panel
    Friend WithEvents PicCADPianta As System.Windows.Forms.PictureBox
    Friend WithEvents PicCAD3DCont As System.Windows.Forms.Panel
    Friend WithEvents tb_vista3d As System.Windows.Forms.ToolStrip
    Friend WithEvents btnOrbita3D As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnPanDinamico3D As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnSelezione3D As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbLayout As System.Windows.Forms.ToolStrip
    Friend WithEvents lbl_scala_tit As System.Windows.Forms.ToolStripLabel
End Class

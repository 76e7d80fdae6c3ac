Partial Class rito
    Inherits System.Windows.Forms.RibbonForm

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart3()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(rito))
        Me.ToolStripButtonListEnt.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonListEnt.Image = CType(resources.GetObject("ToolStripButtonListEnt.Image"), System.Drawing.Image)
        Me.ToolStripButtonListEnt.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonListEnt.Name = "ToolStripButtonListEnt"
        Me.ToolStripButtonListEnt.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButtonListEnt.Text = "ToolStripButton7"
        Me.ToolStripButtonListEnt.ToolTipText = "Lista entità selezionate" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Comando: LISTAENT" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'TbPrinc
        '
        Me.TbPrinc.Dock = System.Windows.Forms.DockStyle.None
        Me.TbPrinc.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BtnCopiaClip, Me.BtnIncollaClip, Me.ToolStripSeparator2, Me.BtnPropCAD, Me.BtnCopiaProp})
        Me.TbPrinc.Location = New System.Drawing.Point(1020, 0)
        Me.TbPrinc.Name = "TbPrinc"
        Me.TbPrinc.Size = New System.Drawing.Size(110, 25)
        Me.TbPrinc.TabIndex = 10
        Me.TbPrinc.Text = "ToolStrip1"
        Me.TbPrinc.Visible = False
        '
        'BtnCopiaClip
        '
        Me.BtnCopiaClip.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BtnCopiaClip.Image = CType(resources.GetObject("BtnCopiaClip.Image"), System.Drawing.Image)
        Me.BtnCopiaClip.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BtnCopiaClip.Name = "BtnCopiaClip"
        Me.BtnCopiaClip.Size = New System.Drawing.Size(23, 22)
        Me.BtnCopiaClip.Text = "ToolStripButton1"
        Me.BtnCopiaClip.ToolTipText = "Copia su appunti" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Comando: COPIAAPP" & _
            "UNTI"
        '
        'BtnIncollaClip
        '
        Me.BtnIncollaClip.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BtnIncollaClip.Image = CType(resources.GetObject("BtnIncollaClip.Image"), System.Drawing.Image)
        Me.BtnIncollaClip.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BtnIncollaClip.Name = "BtnIncollaClip"
        Me.BtnIncollaClip.Size = New System.Drawing.Size(23, 22)
        Me.BtnIncollaClip.Text = "ToolStripButton2"
        Me.BtnIncollaClip.ToolTipText = "Incolla da appunti" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Comando: INCOLLAAPPUNTI"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'BtnPropCAD
        '
        Me.BtnPropCAD.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BtnPropCAD.Image = CType(resources.GetObject("BtnPropCAD.Image"), System.Drawing.Image)
        Me.BtnPropCAD.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BtnPropCAD.Name = "BtnPropCAD"
        Me.BtnPropCAD.Size = New System.Drawing.Size(23, 22)
        Me.BtnPropCAD.Text = "ToolStripButton4"
        Me.BtnPropCAD.ToolTipText = "Proprietà entità CAD" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Comando: PROPRIETA"
        '
        'BtnCopiaProp
        '
        Me.BtnCopiaProp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BtnCopiaProp.Image = CType(resources.GetObject("BtnCopiaProp.Image"), System.Drawing.Image)
        Me.BtnCopiaProp.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BtnCopiaProp.Name = "BtnCopiaProp"
        Me.BtnCopiaProp.Size = New System.Drawing.Size(23, 22)
        Me.BtnCopiaProp.Text = "ToolStripButton5"
        Me.BtnCopiaProp.ToolTipText = "Copia proprietà" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Comando: COPIAPROP"
        '
        'tbLayer
        '
        Me.tbLayer.AccessibleName = "tbLayer"
        Me.tbLayer.Dock = System.Windows.Forms.DockStyle.None
        Me.tbLayer.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnLayer, Me.btn_cmd_layer, Me.ToolStripSeparator5, Me.btnOnOff})
        Me.tbLayer.Location = New System.Drawing.Point(580, 0)
        Me.tbLayer.Name = "tbLayer"
        Me.tbLayer.Size = New System.Drawing.Size(93, 25)
        Me.tbLayer.TabIndex = 11
        Me.tbLayer.Visible = False
        '
        'btnLayer
        '
        Me.btnLayer.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnLayer.Image = CType(resources.GetObject("btnLayer.Image"), System.Drawing.Image)
        Me.btnLayer.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnLayer.Name = "btnLayer"
        Me.btnLayer.Size = New System.Drawing.Size(23, 22)
        Me.btnLayer.ToolTipText = "Gestione proprietà layer" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "cmd: LAYER"
        '
        'btn_cmd_layer
        '
        Me.btn_cmd_layer.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btn_cmd_layer.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LayerDaEntToolStripMenuItem, Me.SpostaSuLayerCorrenteToolStripMenuItem, Me.IsolaILayerToolStripMenuItem, Me.SpegniILayerSelezionatiToolStripMenuItem, Me.BloccaILayerSelezionatiToolStripMenuItem, Me.AttivaTuttiILayerToolStripMenuItem, Me.SbloccaTuttiILayerToolStripMenuItem})
        Me.btn_cmd_layer.Image = CType(resources.GetObject("btn_cmd_layer.Image"), System.Drawing.Image)
        Me.btn_cmd_layer.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btn_cmd_layer.Name = "btn_cmd_layer"
        Me.btn_cmd_layer.Size = New System.Drawing.Size(29, 22)
        Me.btn_cmd_layer.ToolTipText = "Menu gestione layer"
        '
        'LayerDaEntToolStripMenuItem
        '
        Me.LayerDaEntToolStripMenuItem.Image = CType(resources.GetObject("LayerDaEntToolStripMenuItem.Image"), System.Drawing.Image)
        Me.LayerDaEntToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.LayerDaEntToolStripMenuItem.Name = "LayerDaEntToolStripMenuItem"
        Me.LayerDaEntToolStripMenuItem.Size = New System.Drawing.Size(228, 38)
        Me.LayerDaEntToolStripMenuItem.Text = "Layer da entità selezionata"
        Me.LayerDaEntToolStripMenuItem.ToolTipText = "Layer da entità selezionata" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Comando: LAYERDAENT"
        '
        'SpostaSuLayerCorrenteToolStripMenuItem
        '
        Me.SpostaSuLayerCorrenteToolStripMenuItem.Image = CType(resources.GetObject("SpostaSuLayerCorrenteToolStripMenuItem.Image"), System.Drawing.Image)
        Me.SpostaSuLayerCorrenteToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.SpostaSuLayerCorrenteToolStripMenuItem.Name = "SpostaSuLayerCorrenteToolStripMenuItem"
        Me.SpostaSuLayerCorrenteToolStripMenuItem.Size = New System.Drawing.Size(228, 38)
        Me.SpostaSuLayerCorrenteToolStripMenuItem.Text = "Sposta su layer corrente"
        Me.SpostaSuLayerCorrenteToolStripMenuItem.ToolTipText = "Sposta entità selezionate sul layer corrente" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "cmd: LAYERCORR"
        '
        'IsolaILayerToolStripMenuItem
        '
        Me.IsolaILayerToolStripMenuItem.Image = CType(resources.GetObject("IsolaILayerToolStripMenuItem.Image"), System.Drawing.Image)
        Me.IsolaILayerToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.IsolaILayerToolStripMenuItem.Name = "IsolaILayerToolStripMenuItem"
        Me.IsolaILayerToolStripMenuItem.Size = New System.Drawing.Size(228, 38)
        Me.IsolaILayerToolStripMenuItem.Text = "Isola i layer selezionati"
        Me.IsolaILayerToolStripMenuItem.ToolTipText = "Rende visibili solo i layer delle entità selezionate" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "cmd: LAYERISOLA"
        '
        'SpegniILayerSelezionatiToolStripMenuItem
        '
        Me.SpegniILayerSelezionatiToolStripMenuItem.Image = CType(resources.GetObject("SpegniILayerSelezionatiToolStripMenuItem.Image"), System.Drawing.Image)
        Me.SpegniILayerSelezionatiToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.SpegniILayerSelezionatiToolStripMenuItem.Name = "SpegniILayerSelezionatiToolStripMenuItem"
        Me.SpegniILayerSelezionatiToolStripMenuItem.Size = New System.Drawing.Size(228, 38)
        Me.SpegniILayerSelezionatiToolStripMenuItem.Text = "Spegni i layer selezionati"
        Me.SpegniILayerSelezionatiToolStripMenuItem.ToolTipText = "Spegne i layer delle entità selezionate" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "cmd: LAYERSPEGNI"
        '
        'BloccaILayerSelezionatiToolStripMenuItem
        '
        Me.BloccaILayerSelezionatiToolStripMenuItem.Image = CType(resources.GetObject("BloccaILayerSelezionatiToolStripMenuItem.Image"), System.Drawing.Image)
        Me.BloccaILayerSelezionatiToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.BloccaILayerSelezionatiToolStripMenuItem.Name = "BloccaILayerSelezionatiToolStripMenuItem"
        Me.BloccaILayerSelezionatiToolStripMenuItem.Size = New System.Drawing.Size(228, 38)
        Me.BloccaILayerSelezionatiToolStripMenuItem.Text = "Blocca i layer selezionati"
        Me.BloccaILayerSelezionatiToolStripMenuItem.ToolTipText = "Blocca i layer delle entità selezionate" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "cmd: LAYERBLOCCA"
        '
        'AttivaTuttiILayerToolStripMenuItem
        '
        Me.AttivaTuttiILayerToolStripMenuItem.Image = CType(resources.GetObject("AttivaTuttiILayerToolStripMenuItem.Image"), System.Drawing.Image)
        Me.AttivaTuttiILayerToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.AttivaTuttiILayerToolStripMenuItem.Name = "AttivaTuttiILayerToolStripMenuItem"
        Me.AttivaTuttiILayerToolStripMenuItem.Size = New System.Drawing.Size(228, 38)
        Me.AttivaTuttiILayerToolStripMenuItem.Text = "Attiva tutti i layer"
        Me.AttivaTuttiILayerToolStripMenuItem.ToolTipText = "Rende visibili tutti i layer" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Comando: LAYERONTUTTI"
        '
        'SbloccaTuttiILayerToolStripMenuItem
        '
        Me.SbloccaTuttiILayerToolStripMenuItem.Image = CType(resources.GetObject("SbloccaTuttiILayerToolStripMenuItem.Image"), System.Drawing.Image)
        Me.SbloccaTuttiILayerToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.SbloccaTuttiILayerToolStripMenuItem.Name = "SbloccaTuttiILayerToolStripMenuItem"
        Me.SbloccaTuttiILayerToolStripMenuItem.Size = New System.Drawing.Size(228, 38)
        Me.SbloccaTuttiILayerToolStripMenuItem.Text = "Sblocca tutti i layer"
        Me.SbloccaTuttiILayerToolStripMenuItem.ToolTipText = "Sblocca (selezionabili) tutti i layer" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Comando: LAYERSBLTUTTI"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(6, 25)
        '
        'btnOnOff
        '
        Me.btnOnOff.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnOnOff.Image = CType(resources.GetObject("btnOnOff.Image"), System.Drawing.Image)
        Me.btnOnOff.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnOnOff.Name = "btnOnOff"
        Me.btnOnOff.Size = New System.Drawing.Size(23, 22)
        Me.btnOnOff.ToolTipText = "Accende e spegne il layer corrente" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "cmd: LAYERONOFF"
        '
        'tbModifCAD
        '
        Me.tbModifCAD.AccessibleName = "tbModifCAD"
        Me.tbModifCAD.Dock = System.Windows.Forms.DockStyle.None
        Me.tbModifCAD.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnCancella, Me.btnSposta, Me.btnCopia, Me.btnRuota, Me.btnSpecchio, Me.btnScala, Me.btnAllinea, Me.btnCima, Me.btnRaccorda, Me.btnOffset, Me.btnTaglia, Me.btnEstendi, Me.btnSpezza, Me.btnEsplodi, Me.ToolStripSeparator23, Me.btnPrimoPiano, Me.btnSecondoPiano, Me.ToolStripSeparator34, Me.btnRaggruppa, Me.btnSepara})
        Me.tbModifCAD.Location = New System.Drawing.Point(6, 6)
        Me.tbModifCAD.Name = "tbModifCAD"
        Me.tbModifCAD.Size = New System.Drawing.Size(438, 25)
        Me.tbModifCAD.TabIndex = 6
        Me.tbModifCAD.Text = "ToolStrip1"
        Me.tbModifCAD.Visible = False
        '
        'btnCancella
        '
        Me.btnCancella.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnCancella.Image = CType(resources.GetObject("btnCancella.Image"), System.Drawing.Image)
        Me.btnCancella.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnCancella.Name = "btnCancella"
        Me.btnCancella.Size = New System.Drawing.Size(23, 22)
        Me.btnCancella.Text = "ToolStripButton2"
        Me.btnCancella.ToolTipText = "Cancella entità CAD e punti topografici" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "cmd: CANCELLA"
        '
        'btnSposta
        '
        Me.btnSposta.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnSposta.Image = CType(resources.GetObject("btnSposta.Image"), System.Drawing.Image)
        Me.btnSposta.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnSposta.Name = "btnSposta"
        Me.btnSposta.Size = New System.Drawing.Size(23, 22)
        Me.btnSposta.Text = "ToolStripButton3"
        Me.btnSposta.ToolTipText = "Sposta entità CAD e punti topografici" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "cmd: SPOSTA"
        '
        'btnCopia
        '
        Me.btnCopia.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnCopia.Image = CType(resources.GetObject("btnCopia.Image"), System.Drawing.Image)
        Me.btnCopia.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnCopia.Name = "btnCopia"
        Me.btnCopia.Size = New System.Drawing.Size(23, 22)
        Me.btnCopia.Text = "ToolStripButton1"
        Me.btnCopia.ToolTipText = "Copia entità CAD" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "cmd: COPIA"
        '
        'btnRuota
        '
        Me.btnRuota.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnRuota.Image = CType(resources.GetObject("btnRuota.Image"), System.Drawing.Image)
        Me.btnRuota.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnRuota.Name = "btnRuota"
        Me.btnRuota.Size = New System.Drawing.Size(23, 22)
        Me.btnRuota.Text = "ToolStripButton1"
        Me.btnRuota.ToolTipText = "Ruota entità CAD e punti topografici rispetto ad un punto" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "cmd: RUOTA"
        '
        'btnSpecchio
        '
        Me.btnSpecchio.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnSpecchio.Image = CType(resources.GetObject("btnSpecchio.Image"), System.Drawing.Image)
        Me.btnSpecchio.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnSpecchio.Name = "btnSpecchio"
        Me.btnSpecchio.Size = New System.Drawing.Size(23, 22)
        Me.btnSpecchio.Text = "ToolStripButton1"
        Me.btnSpecchio.ToolTipText = "Riflette entità CAD rispetto un asse di simmetria" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "cmd: SPECCHIO"
        '
        'btnScala
        '
        Me.btnScala.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnScala.Image = CType(resources.GetObject("btnScala.Image"), System.Drawing.Image)
        Me.btnScala.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnScala.Name = "btnScala"
        Me.btnScala.Size = New System.Drawing.Size(23, 22)
        Me.btnScala.Text = "ToolStripButton1"
        Me.btnScala.ToolTipText = "Scala le entità CAD di un fattore" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "cmd: SCALA"
        '
        'btnAllinea
        '
        Me.btnAllinea.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnAllinea.Image = CType(resources.GetObject("btnAllinea.Image"), System.Drawing.Image)
        Me.btnAllinea.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnAllinea.Name = "btnAllinea"
        Me.btnAllinea.Size = New System.Drawing.Size(23, 22)
        Me.btnAllinea.Text = "ToolStripButton1"
        Me.btnAllinea.ToolTipText = "Allinea le entità CAD e i punti topografici" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "lungo una direzione individuata" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "cmd: ALLINEA"
        '
        'btnCima
        '
        Me.btnCima.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnCima.Image = CType(resources.GetObject("btnCima.Image"), System.Drawing.Image)
        Me.btnCima.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnCima.Name = "btnCima"
        Me.btnCima.Size = New System.Drawing.Size(23, 22)
        Me.btnCima.Text = "ToolStripButton1"
        Me.btnCima.ToolTipText = "Cima 2 entità (raccordo con raggio 0)" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "cmd: CIMA"
        '
        'btnRaccorda
        '
        Me.btnRaccorda.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnRaccorda.Image = CType(resources.GetObject("btnRaccorda.Image"), System.Drawing.Image)
        Me.btnRaccorda.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnRaccorda.Name = "btnRaccorda"
        Me.btnRaccorda.Size = New System.Drawing.Size(23, 22)
        Me.btnRaccorda.Text = "ToolStripButton1"
        Me.btnRaccorda.ToolTipText = "Raccordo con arco" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "cmd: RACCORDA"
        '
        'btnOffset
        '
        Me.btnOffset.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnOffset.Image = CType(resources.GetObject("btnOffset.Image"), System.Drawing.Image)
        Me.btnOffset.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnOffset.Name = "btnOffset"
        Me.btnOffset.Size = New System.Drawing.Size(23, 22)
        Me.btnOffset.Text = "ToolStripButton1"
        Me.btnOffset.ToolTipText = "Offset entità CAD" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "cmd: OFFSET"
        '
        'btnTaglia
        '
        Me.btnTaglia.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnTaglia.Image = CType(resources.GetObject("btnTaglia.Image"), System.Drawing.Image)
        Me.btnTaglia.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnTaglia.Name = "btnTaglia"
        Me.btnTaglia.Size = New System.Drawing.Size(23, 22)
        Me.btnTaglia.Text = "ToolStripButton1"
        Me.btnTaglia.ToolTipText = "Taglia entità CAD" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "cmd: TAGLIA"
        '
        'btnEstendi
        '
        Me.btnEstendi.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnEstendi.Image = CType(resources.GetObject("btnEstendi.Image"), System.Drawing.Image)
        Me.btnEstendi.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnEstendi.Name = "btnEstendi"
        Me.btnEstendi.Size = New System.Drawing.Size(23, 22)
        Me.btnEstendi.Text = "ToolStripButton1"
        Me.btnEstendi.ToolTipText = "Estendi entità CAD" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "cmd: ESTENDI"
        '
        'btnSpezza
        '
        Me.btnSpezza.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnSpezza.Image = CType(resources.GetObject("btnSpezza.Image"), System.Drawing.Image)
        Me.btnSpezza.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnSpezza.Name = "btnSpezza"
        Me.btnSpezza.Size = New System.Drawing.Size(23, 22)
        Me.btnSpezza.Text = "ToolStripButton1"
        Me.btnSpezza.ToolTipText = "Spezza entità CAD" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "cmd: SPEZZA"
        '
        'btnEsplodi
        '
        Me.btnEsplodi.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnEsplodi.Image = CType(resources.GetObject("btnEsplodi.Image"), System.Drawing.Image)
        Me.btnEsplodi.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnEsplodi.Name = "btnEsplodi"
        Me.btnEsplodi.Size = New System.Drawing.Size(23, 22)
        Me.btnEsplodi.Text = "ToolStripButton1"
        Me.btnEsplodi.ToolTipText = "Esplodi entità CAD e contorni" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "cmd: ESPLODI"
        '
        'ToolStripSeparator23
        '
        Me.ToolStripSeparator23.Name = "ToolStripSeparator23"
        Me.ToolStripSeparator23.Size = New System.Drawing.Size(6, 25)
        '
        'btnPrimoPiano
        '
        Me.btnPrimoPiano.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnPrimoPiano.Image = CType(resources.GetObject("btnPrimoPiano.Image"), System.Drawing.Image)
        Me.btnPrimoPiano.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnPrimoPiano.Name = "btnPrimoPiano"
        Me.btnPrimoPiano.Size = New System.Drawing.Size(23, 22)
        Me.btnPrimoPiano.Text = "ToolStripButton1"
        Me.btnPrimoPiano.ToolTipText = "Porta entità CAD in primo piano" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "cmd: ORDINEDISPR"
        '
        'btnSecondoPiano
        '
        Me.btnSecondoPiano.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnSecondoPiano.Image = CType(resources.GetObject("btnSecondoPiano.Image"), System.Drawing.Image)
        Me.btnSecondoPiano.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnSecondoPiano.Name = "btnSecondoPiano"
        Me.btnSecondoPiano.Size = New System.Drawing.Size(23, 22)
        Me.btnSecondoPiano.Text = "ToolStripButton2"
        Me.btnSecondoPiano.ToolTipText = "Porta entità CAD in secondo piano" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "cmd: ORDINEDISSE"
        '
        'ToolStripSeparator34
        '
        Me.ToolStripSeparator34.Name = "ToolStripSeparator34"
        Me.ToolStripSeparator34.Size = New System.Drawing.Size(6, 25)
        '
        'btnRaggruppa
        '
        Me.btnRaggruppa.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnRaggruppa.Image = CType(resources.GetObject("btnRaggruppa.Image"), System.Drawing.Image)
        Me.btnRaggruppa.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnRaggruppa.Name = "btnRaggruppa"
        Me.btnRaggruppa.Size = New System.Drawing.Size(23, 22)
        Me.btnRaggruppa.Text = "ToolStripButton1"
        Me.btnRaggruppa.ToolTipText = "Raggruppa entità CAD e crea un blocco" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "cmd: RAGGRUPPA"
        '
        'btnSepara
        '
        Me.btnSepara.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnSepara.Image = CType(resources.GetObject("btnSepara.Image"), System.Drawing.Image)
        Me.btnSepara.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnSepara.Name = "btnSepara"
        Me.btnSepara.Size = New System.Drawing.Size(23, 22)
        Me.btnSepara.Text = "ToolStripButton2"
        Me.btnSepara.ToolTipText = "Separa le entità CAD esplodendo il blocco" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "cmd: SEPARA"
        '
        'tbProject
        '
        Me.tbProject.AccessibleName = "tbProject"
        Me.tbProject.BackColor = System.Drawing.SystemColors.Control
        Me.tbProject.CanOverflow = False
        Me.tbProject.Dock = System.Windows.Forms.DockStyle.None
        Me.tbProject.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.tbProject.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.Flow
        Me.tbProject.Location = New System.Drawing.Point(0, 0)
        Me.tbProject.Name = "tbProject"
        Me.tbProject.Size = New System.Drawing.Size(1, 559)
        Me.tbProject.Stretch = True
        Me.tbProject.TabIndex = 6
        Me.tbProject.Text = "ToolStrip1"
        '
        'PopMenuSelez
        '
        Me.PopMenuSelez.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ConfermaSelezioneToolStripMenuItem, Me.ToolStripMenuItem2, Me.AnnullaSelezioneToolStripMenuItem, Me.ToolStripMenuItem3, Me.InvertiSelezioneToolStripMenuItem, Me.SelezionaTuttoToolStripMenuItem, Me.ToolStripSeparator11, Me.SelezioneRapidaToolStripMenuItem, Me.ToolStripMenuItem7, Me.ProprietaToolStripMenuItem})
        Me.PopMenuSelez.Name = "PopMenuSelez"
        Me.PopMenuSelez.Size = New System.Drawing.Size(179, 160)
        '
        'ConfermaSelezioneToolStripMenuItem
        '
        Me.ConfermaSelezioneToolStripMenuItem.Image = My.Resources.Resources.selezionato
        Me.ConfermaSelezioneToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.ConfermaSelezioneToolStripMenuItem.Name = "ConfermaSelezioneToolStripMenuItem"
        Me.ConfermaSelezioneToolStripMenuItem.Size = New System.Drawing.Size(178, 22)
        Me.ConfermaSelezioneToolStripMenuItem.Text = "Conferma selezione"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(175, 6)
        '
        'AnnullaSelezioneToolStripMenuItem
        '
        Me.AnnullaSelezioneToolStripMenuItem.Name = "AnnullaSelezioneToolStripMenuItem"
        Me.AnnullaSelezioneToolStripMenuItem.Size = New System.Drawing.Size(178, 22)
        Me.AnnullaSelezioneToolStripMenuItem.Text = "Inverti selezione"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(175, 6)
        '
        'InvertiSelezioneToolStripMenuItem
        '
        Me.InvertiSelezioneToolStripMenuItem.Image = My.Resources.Resources.annulla
        Me.InvertiSelezioneToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.Fuchsia
        Me.InvertiSelezioneToolStripMenuItem.Name = "InvertiSelezioneToolStripMenuItem"
        Me.InvertiSelezioneToolStripMenuItem.Size = New System.Drawing.Size(178, 22)
        Me.InvertiSelezioneToolStripMenuItem.Text = "Annulla selezione"
        '
        'SelezionaTuttoToolStripMenuItem
        '
        Me.SelezionaTuttoToolStripMenuItem.Name = "SelezionaTuttoToolStripMenuItem"
        Me.SelezionaTuttoToolStripMenuItem.Size = New System.Drawing.Size(178, 22)
        Me.SelezionaTuttoToolStripMenuItem.Text = "Seleziona tutto"
        '
        'ToolStripSeparator11
        '
        Me.ToolStripSeparator11.Name = "ToolStripSeparator11"
        Me.ToolStripSeparator11.Size = New System.Drawing.Size(175, 6)
        '
        'SelezioneRapidaToolStripMenuItem
        '
        Me.SelezioneRapidaToolStripMenuItem.Image = CType(resources.GetObject("SelezioneRapidaToolStripMenuItem.Image"), System.Drawing.Image)
        Me.SelezioneRapidaToolStripMenuItem.Name = "SelezioneRapidaToolStripMenuItem"
        Me.SelezioneRapidaToolStripMenuItem.Size = New System.Drawing.Size(178, 22)
        Me.SelezioneRapidaToolStripMenuItem.Text = "Selezione rapida"
        '
        'ToolStripMenuItem7
        '
        Me.ToolStripMenuItem7.Name = "ToolStripMenuItem7"
        Me.ToolStripMenuItem7.Size = New System.Drawing.Size(175, 6)
        '
        'ProprietaToolStripMenuItem
        '
        Me.ProprietaToolStripMenuItem.Image = CType(resources.GetObject("ProprietaToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ProprietaToolStripMenuItem.Name = "ProprietaToolStripMenuItem"
        Me.ProprietaToolStripMenuItem.Size = New System.Drawing.Size(178, 22)
        Me.ProprietaToolStripMenuItem.Text = "Proprietà"
        '
        'PopMenuContorni
        '
        Me.PopMenuContorni.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LineaNeraContinuaToolStripMenuItem, Me.LineaRossaContinuaToolStripMenuItem, Me.LineaVerdeContinuaToolStripMenuItem, Me.LineaNeraTratteggiataToolStripMenuItem, Me.LineaRossaTratteggiataToolStripMenuItem, Me.LineaVerdeTratteggiataToolStripMenuItem, Me.LineaNeraPunteggiataToolStripMenuItem, Me.LineaRossaPunteggiataToolStripMenuItem, Me.LineaVerdePunteggiataToolStripMenuItem, Me.ToolStripSeparator12, Me.AnnullaUltimoPuntoSelezionatoToolStripMenuItem, Me.ToolStripSeparator13, Me.SequenzaPuntiToolStripMenuItem, Me.ToolStripSeparator16, Me.FineTracciamentoContornoToolStripMenuItem})
        Me.PopMenuContorni.Name = "PopMenuContorni"
        Me.PopMenuContorni.Size = New System.Drawing.Size(251, 286)
        '
        'LineaNeraContinuaToolStripMenuItem
        '
        Me.LineaNeraContinuaToolStripMenuItem.Image = CType(resources.GetObject("LineaNeraContinuaToolStripMenuItem.Image"), System.Drawing.Image)
        Me.LineaNeraContinuaToolStripMenuItem.Name = "LineaNeraContinuaToolStripMenuItem"
        Me.LineaNeraContinuaToolStripMenuItem.Size = New System.Drawing.Size(250, 22)
        Me.LineaNeraContinuaToolStripMenuItem.Text = "Linea Nera Continua (NC)"
        '
        'LineaRossaContinuaToolStripMenuItem
        '
        Me.LineaRossaContinuaToolStripMenuItem.Image = CType(resources.GetObject("LineaRossaContinuaToolStripMenuItem.Image"), System.Drawing.Image)
        Me.LineaRossaContinuaToolStripMenuItem.Name = "LineaRossaContinuaToolStripMenuItem"
        Me.LineaRossaContinuaToolStripMenuItem.Size = New System.Drawing.Size(250, 22)
        Me.LineaRossaContinuaToolStripMenuItem.Text = "Linea Rossa Continua (RC)"
        '
        'LineaVerdeContinuaToolStripMenuItem
        '
        Me.LineaVerdeContinuaToolStripMenuItem.Image = CType(resources.GetObject("LineaVerdeContinuaToolStripMenuItem.Image"), System.Drawing.Image)
        Me.LineaVerdeContinuaToolStripMenuItem.Name = "LineaVerdeContinuaToolStripMenuItem"
        Me.LineaVerdeContinuaToolStripMenuItem.Size = New System.Drawing.Size(250, 22)
        Me.LineaVerdeContinuaToolStripMenuItem.Text = "Linea Verde Continua (VC)"
        '
        'LineaNeraTratteggiataToolStripMenuItem
        '
        Me.LineaNeraTratteggiataToolStripMenuItem.Image = CType(resources.GetObject("LineaNeraTratteggiataToolStripMenuItem.Image"), System.Drawing.Image)
        Me.LineaNeraTratteggiataToolStripMenuItem.Name = "LineaNeraTratteggiataToolStripMenuItem"
        Me.LineaNeraTratteggiataToolStripMenuItem.Size = New System.Drawing.Size(250, 22)
        Me.LineaNeraTratteggiataToolStripMenuItem.Text = "Linea Nera Tratteggiata (NT)"
        '
        'LineaRossaTratteggiataToolStripMenuItem
        '
        Me.LineaRossaTratteggiataToolStripMenuItem.Image = CType(resources.GetObject("LineaRossaTratteggiataToolStripMenuItem.Image"), System.Drawing.Image)
        Me.LineaRossaTratteggiataToolStripMenuItem.Name = "LineaRossaTratteggiataToolStripMenuItem"
        Me.LineaRossaTratteggiataToolStripMenuItem.Size = New System.Drawing.Size(250, 22)
        Me.LineaRossaTratteggiataToolStripMenuItem.Text = "Linea Rossa Tratteggiata (RT)"
        '
        'LineaVerdeTratteggiataToolStripMenuItem
        '
        Me.LineaVerdeTratteggiataToolStripMenuItem.Image = CType(resources.GetObject("LineaVerdeTratteggiataToolStripMenuItem.Image"), System.Drawing.Image)
        Me.LineaVerdeTratteggiataToolStripMenuItem.Name = "LineaVerdeTratteggiataToolStripMenuItem"
        Me.LineaVerdeTratteggiataToolStripMenuItem.Size = New System.Drawing.Size(250, 22)
        Me.LineaVerdeTratteggiataToolStripMenuItem.Text = "Linea Verde Tratteggiata (VT)"
        '
        'LineaNeraPunteggiataToolStripMenuItem
        '
        Me.LineaNeraPunteggiataToolStripMenuItem.Image = CType(resources.GetObject("LineaNeraPunteggiataToolStripMenuItem.Image"), System.Drawing.Image)
        Me.LineaNeraPunteggiataToolStripMenuItem.Name = "LineaNeraPunteggiataToolStripMenuItem"
        Me.LineaNeraPunteggiataToolStripMenuItem.Size = New System.Drawing.Size(250, 22)
        Me.LineaNeraPunteggiataToolStripMenuItem.Text = "Linea Nera Punteggiata (NP)"
        '
        'LineaRossaPunteggiataToolStripMenuItem
        '
        Me.LineaRossaPunteggiataToolStripMenuItem.Image = CType(resources.GetObject("LineaRossaPunteggiataToolStripMenuItem.Image"), System.Drawing.Image)
        Me.LineaRossaPunteggiataToolStripMenuItem.Name = "LineaRossaPunteggiataToolStripMenuItem"
        Me.LineaRossaPunteggiataToolStripMenuItem.Size = New System.Drawing.Size(250, 22)
        Me.LineaRossaPunteggiataToolStripMenuItem.Text = "Linea Rossa Punteggiata (RP)"
        '
        'LineaVerdePunteggiataToolStripMenuItem
        '
        Me.LineaVerdePunteggiataToolStripMenuItem.Image = CType(resources.GetObject("LineaVerdePunteggiataToolStripMenuItem.Image"), System.Drawing.Image)
        Me.LineaVerdePunteggiataToolStripMenuItem.Name = "LineaVerdePunteggiataToolStripMenuItem"
        Me.LineaVerdePunteggiataToolStripMenuItem.Size = New System.Drawing.Size(250, 22)
        Me.LineaVerdePunteggiataToolStripMenuItem.Text = "Linea Verde Punteggiata (VP)"
        '
        'ToolStripSeparator12
        '
        Me.ToolStripSeparator12.Name = "ToolStripSeparator12"
        Me.ToolStripSeparator12.Size = New System.Drawing.Size(247, 6)
        '
        'AnnullaUltimoPuntoSelezionatoToolStripMenuItem
        '
        Me.AnnullaUltimoPuntoSelezionatoToolStripMenuItem.Image = CType(resources.GetObject("AnnullaUltimoPuntoSelezionatoToolStripMenuItem.Image"), System.Drawing.Image)
        Me.AnnullaUltimoPuntoSelezionatoToolStripMenuItem.Name = "AnnullaUltimoPuntoSelezionatoToolStripMenuItem"
        Me.AnnullaUltimoPuntoSelezionatoToolStripMenuItem.Size = New System.Drawing.Size(250, 22)
        Me.AnnullaUltimoPuntoSelezionatoToolStripMenuItem.Text = "Annulla ultimo punto selezionato"
        '
        'ToolStripSeparator13
        '
        Me.ToolStripSeparator13.Name = "ToolStripSeparator13"
        Me.ToolStripSeparator13.Size = New System.Drawing.Size(247, 6)
        '
        'SequenzaPuntiToolStripMenuItem
        '
        Me.SequenzaPuntiToolStripMenuItem.Image = CType(resources.GetObject("SequenzaPuntiToolStripMenuItem.Image"), System.Drawing.Image)
        Me.SequenzaPuntiToolStripMenuItem.Name = "SequenzaPuntiToolStripMenuItem"
        Me.SequenzaPuntiToolStripMenuItem.Size = New System.Drawing.Size(250, 22)
        Me.SequenzaPuntiToolStripMenuItem.Text = "Inserisci sequenza di punti"
        '
        'ToolStripSeparator16
        '
        Me.ToolStripSeparator16.Name = "ToolStripSeparator16"
        Me.ToolStripSeparator16.Size = New System.Drawing.Size(247, 6)
        '
        'FineTracciamentoContornoToolStripMenuItem
        '
        Me.FineTracciamentoContornoToolStripMenuItem.Image = CType(resources.GetObject("FineTracciamentoContornoToolStripMenuItem.Image"), System.Drawing.Image)
        Me.FineTracciamentoContornoToolStripMenuItem.Name = "FineTracciamentoContornoToolStripMenuItem"
        Me.FineTracciamentoContornoToolStripMenuItem.Size = New System.Drawing.Size(250, 22)
        Me.FineTracciamentoContornoToolStripMenuItem.Text = "Fine tracciamento contorno"
        '
        'TimerIntelliList
        '
        Me.TimerIntelliList.Enabled = True
        Me.TimerIntelliList.Interval = 500
        '
        'BarraStato
        '
        Me.BarraStato.AccessibleName = "BarraStato"
        Me.BarraStato.AutoSize = False
        Me.BarraStato.BackColor = System.Drawing.SystemColors.Control
        Me.BarraStato.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BarraStato.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LblUniMis, Me.LblCoord, Me.LblElev, Me.LblOrto, Me.LblPolar, Me.LblOsnap, Me.lblSpessVideo, Me.lblOpParam, Me.ToolStripDropDownButtonBarre, Me.ProgBar})
        Me.BarraStato.Location = New System.Drawing.Point(0, 713)
        Me.BarraStato.Name = "BarraStato"
        Me.BarraStato.Size = New System.Drawing.Size(1556, 28)
        Me.BarraStato.TabIndex = 3
        '
        'LblUniMis
        '
        Me.LblUniMis.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.LblUniMis.Name = "LblUniMis"
        Me.LblUniMis.Size = New System.Drawing.Size(41, 23)
        Me.LblUniMis.Text = "Metri"
        '
        'LblCoord
        '
        Me.LblCoord.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.LblCoord.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.LblCoord.Name = "LblCoord"
        Me.LblCoord.Size = New System.Drawing.Size(38, 23)
        Me.LblCoord.Text = "0 ; 0"
        '
        'LblElev
        '
        Me.LblElev.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.LblElev.Name = "LblElev"
        Me.LblElev.Size = New System.Drawing.Size(72, 23)
        Me.LblElev.Text = "Elev.=0.00"
        Me.LblElev.ToolTipText = "Imposta elevazione piano di lavoro:" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "cmd: ELEVAZIONE"
        '
        'LblOrto
        '
        Me.LblOrto.AutoSize = False
        Me.LblOrto.BackColor = System.Drawing.SystemColors.Control
        Me.LblOrto.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.LblOrto.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.LblOrto.Name = "LblOrto"
        Me.LblOrto.Size = New System.Drawing.Size(65, 23)
        Me.LblOrto.Text = "Orto"
        Me.LblOrto.ToolTipText = "Attiva/Disattiva modalità Orto"
        '
        'LblPolar
        '
        Me.LblPolar.AutoSize = False
        Me.LblPolar.BackColor = System.Drawing.SystemColors.Control
        Me.LblPolar.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.LblPolar.Name = "LblPolar"
        Me.LblPolar.Size = New System.Drawing.Size(65, 23)
        Me.LblPolar.Text = "Polar"
        Me.LblPolar.ToolTipText = "Attiva/Disattiva puntamento polare"
        '
        'LblOsnap
        '
        Me.LblOsnap.AutoSize = False
        Me.LblOsnap.BackColor = System.Drawing.SystemColors.ButtonShadow
        Me.LblOsnap.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.LblOsnap.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.LblOsnap.Name = "LblOsnap"
        Me.LblOsnap.Size = New System.Drawing.Size(65, 23)
        Me.LblOsnap.Text = "Osnap"
        Me.LblOsnap.ToolTipText = "Attiva/Disattiva Snap ad oggetto"
        '
        'lblSpessVideo
        '
        Me.lblSpessVideo.AutoSize = False
        Me.lblSpessVideo.BackColor = System.Drawing.SystemColors.Control
        Me.lblSpessVideo.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.lblSpessVideo.Name = "lblSpessVideo"
        Me.lblSpessVideo.Size = New System.Drawing.Size(65, 23)
        Me.lblSpessVideo.Text = "Spess"
        Me.lblSpessVideo.ToolTipText = "Attiva/Disattiva gli spessori a video"
        '
        'lblOpParam
        '
        Me.lblOpParam.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.lblOpParam.Image = CType(resources.GetObject("lblOpParam.Image"), System.Drawing.Image)
        Me.lblOpParam.Name = "lblOpParam"
        Me.lblOpParam.Size = New System.Drawing.Size(110, 23)
        Me.lblOpParam.Text = "Parametratura"
        Me.lblOpParam.ToolTipText = "Attiva/Disattiva la visualizzazione della griglia di parametratura"
        '
        'ToolStripDropDownButtonBarre
        '
        Me.ToolStripDropDownButtonBarre.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.ToolStripDropDownButtonBarre.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OsnapToolStripMenuItem, Me.CadDisToolStripMenuItem, Me.CadModifToolStripMenuItem, Me.TbMisToolStripMenuItem, Me.VisteToolStripMenuItem, Me.LayerToolStripMenuItem, Me.ZoomToolStripMenuItem, Me.PrincToolStripMenuItem, Me.GestioneProgettoToolStripMenuItem, Me.PuntiTopograficiToolStripMenuItem})
        Me.ToolStripDropDownButtonBarre.Image = CType(resources.GetObject("ToolStripDropDownButtonBarre.Image"), System.Drawing.Image)
        Me.ToolStripDropDownButtonBarre.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripDropDownButtonBarre.Name = "ToolStripDropDownButtonBarre"
        Me.ToolStripDropDownButtonBarre.Size = New System.Drawing.Size(126, 26)
        Me.ToolStripDropDownButtonBarre.Text = "Barre strumenti"
        Me.ToolStripDropDownButtonBarre.ToolTipText = "Imposta visualizzazione barre strumenti"
        '
        'OsnapToolStripMenuItem
        '
        Me.OsnapToolStripMenuItem.Name = "OsnapToolStripMenuItem"
        Me.OsnapToolStripMenuItem.Size = New System.Drawing.Size(179, 22)
        Me.OsnapToolStripMenuItem.Text = "Snap ad oggetto"
        '
        'CadDisToolStripMenuItem
        '
        Me.CadDisToolStripMenuItem.Name = "CadDisToolStripMenuItem"
        Me.CadDisToolStripMenuItem.Size = New System.Drawing.Size(179, 22)
        Me.CadDisToolStripMenuItem.Text = "CAD Disegno"
        '
        'CadModifToolStripMenuItem
        '
        Me.CadModifToolStripMenuItem.Name = "CadModifToolStripMenuItem"
        Me.CadModifToolStripMenuItem.Size = New System.Drawing.Size(179, 22)
        Me.CadModifToolStripMenuItem.Text = "CAD Modifica"
        '
        'TbMisToolStripMenuItem
        '
        Me.TbMisToolStripMenuItem.Name = "TbMisToolStripMenuItem"
        Me.TbMisToolStripMenuItem.Size = New System.Drawing.Size(179, 22)
        Me.TbMisToolStripMenuItem.Text = "Misure"
        '
        'VisteToolStripMenuItem
        '
        Me.VisteToolStripMenuItem.Name = "VisteToolStripMenuItem"
        Me.VisteToolStripMenuItem.Size = New System.Drawing.Size(179, 22)
        Me.VisteToolStripMenuItem.Text = "Viste"
        '
        'LayerToolStripMenuItem
        '
        Me.LayerToolStripMenuItem.Name = "LayerToolStripMenuItem"
        Me.LayerToolStripMenuItem.Size = New System.Drawing.Size(179, 22)
        Me.LayerToolStripMenuItem.Text = "Layer"
        '
        'ZoomToolStripMenuItem
        '
        Me.ZoomToolStripMenuItem.Name = "ZoomToolStripMenuItem"
        Me.ZoomToolStripMenuItem.Size = New System.Drawing.Size(179, 22)
        Me.ZoomToolStripMenuItem.Text = "Zoom"
        '
        'PrincToolStripMenuItem
        '
        Me.PrincToolStripMenuItem.Name = "PrincToolStripMenuItem"
        Me.PrincToolStripMenuItem.Size = New System.Drawing.Size(179, 22)
        Me.PrincToolStripMenuItem.Text = "Principale"
        '
        'GestioneProgettoToolStripMenuItem
        '
        Me.GestioneProgettoToolStripMenuItem.Name = "GestioneProgettoToolStripMenuItem"
        Me.GestioneProgettoToolStripMenuItem.Size = New System.Drawing.Size(179, 22)
        Me.GestioneProgettoToolStripMenuItem.Text = "Gestione progetto"
        '
        'PuntiTopograficiToolStripMenuItem
        '
        Me.PuntiTopograficiToolStripMenuItem.Name = "PuntiTopograficiToolStripMenuItem"
        Me.PuntiTopograficiToolStripMenuItem.Size = New System.Drawing.Size(179, 22)
        Me.PuntiTopograficiToolStripMenuItem.Text = "Punti topografici"
        '
        'ProgBar
        '
        Me.ProgBar.AutoSize = False
        Me.ProgBar.Maximum = 101
        Me.ProgBar.Name = "ProgBar"
        Me.ProgBar.Size = New System.Drawing.Size(150, 22)
        '
        'TimerAutosave
        '
        Me.TimerAutosave.Interval = 60000
        '
        'Ribbon1
        '
        Me.Ribbon1.BackColor = System.Drawing.SystemColors.Control
        Me.Ribbon1.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Ribbon1.Location = New System.Drawing.Point(0, 0)
        Me.Ribbon1.Minimized = False
        Me.Ribbon1.Name = "Ribbon1"
        Me.Ribbon1.OrbDropDown.BorderRoundness = 8
        Me.Ribbon1.OrbDropDown.Location = New System.Drawing.Point(0, 0)
        Me.Ribbon1.OrbDropDown.MenuItems.Add(Me.RibbonOrbMenuItemNuovo)
        Me.Ribbon1.OrbDropDown.MenuItems.Add(Me.RibbonOrbMenuItemApri)
        Me.Ribbon1.OrbDropDown.MenuItems.Add(Me.RibbonOrbMenuItemSalva)
        Me.Ribbon1.OrbDropDown.MenuItems.Add(Me.RibbonOrbMenuItemSalvaNome)
        Me.Ribbon1.OrbDropDown.MenuItems.Add(Me.RibbonOrbMenuItemSalvaCopia)
        Me.Ribbon1.OrbDropDown.MenuItems.Add(Me.RibbonOrbMenuItemRecenti)
        Me.Ribbon1.OrbDropDown.MenuItems.Add(Me.RibbonOrbMenuItemImporta)
        Me.Ribbon1.OrbDropDown.MenuItems.Add(Me.RibbonOrbMenuItemEsporta)
        Me.Ribbon1.OrbDropDown.MenuItems.Add(Me.RibbonOrbMenuItemImpostazioni)
        Me.Ribbon1.OrbDropDown.MenuItems.Add(Me.RibbonOrbMenuItemImpostaStili)
        Me.Ribbon1.OrbDropDown.MenuItems.Add(Me.RibbonOrbCopiaUtilità)
        Me.Ribbon1.OrbDropDown.MenuItems.Add(Me.RibbonOrbGestioneLavoro)
        Me.Ribbon1.OrbDropDown.MenuItems.Add(Me.RibbonOrbMenuCheckUpdates)
        Me.Ribbon1.OrbDropDown.MenuItems.Add(Me.RibbonOrbMenuAttivazione)
        Me.Ribbon1.OrbDropDown.Name = ""
        Me.Ribbon1.OrbDropDown.OptionItems.Add(Me.RibbonOrbOptionButtonChiudi)
        Me.Ribbon1.OrbDropDown.OptionItems.Add(Me.RibbonOrbOptionButtonConfig)
        Me.Ribbon1.OrbDropDown.OptionItems.Add(Me.RibbonOrbOptionButtonGuida)
        Me.Ribbon1.OrbDropDown.Size = New System.Drawing.Size(527, 688)
        Me.Ribbon1.OrbDropDown.TabIndex = 0
        Me.Ribbon1.OrbImage = Nothing
        Me.Ribbon1.OrbStyle = System.Windows.Forms.RibbonOrbStyle.Office_2013
        Me.Ribbon1.OrbText = "FILE"
        Me.Ribbon1.QuickAcessToolbar.Items.Add(Me.RibbonButtonNuovo)
        Me.Ribbon1.QuickAcessToolbar.Items.Add(Me.RibbonButtonApri)
        Me.Ribbon1.QuickAcessToolbar.Items.Add(Me.RibbonButtonSalva)
        Me.Ribbon1.QuickAcessToolbar.Items.Add(Me.RibbonButtonUndo)
        Me.Ribbon1.QuickAcessToolbar.Items.Add(Me.RibbonButtonStampa)
        Me.Ribbon1.QuickAcessToolbar.Items.Add(Me.RibbonButtonHelp)
        Me.Ribbon1.QuickAcessToolbar.Items.Add(Me.RibbonButtonVideo)
        Me.Ribbon1.RibbonTabFont = New System.Drawing.Font("Trebuchet MS", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Ribbon1.Size = New System.Drawing.Size(1556, 150)
        Me.Ribbon1.TabIndex = 2
        Me.Ribbon1.Tabs.Add(Me.RibbonTabInizio)
        Me.Ribbon1.Tabs.Add(Me.RibbonTabCAD)
        Me.Ribbon1.Tabs.Add(Me.RibbonTabMisure)
        Me.Ribbon1.Tabs.Add(Me.RibbonTabTopografia)
        Me.Ribbon1.Tabs.Add(Me.RibbonTabContorni)
        Me.Ribbon1.Tabs.Add(Me.RibbonTabModelli3D)
        Me.Ribbon1.Tabs.Add(Me.RibbonTabRaster)
        Me.Ribbon1.Tabs.Add(Me.RibbonTabPregeo)
        Me.Ribbon1.TabsMargin = New System.Windows.Forms.Padding(12, 26, 20, 0)
        Me.Ribbon1.Text = "Ribbon"
        Me.Ribbon1.ThemeColor = System.Windows.Forms.RibbonTheme.Blue
        '
        'RibbonOrbMenuItemNuovo
        '
        Me.RibbonOrbMenuItemNuovo.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonOrbMenuItemNuovo.Image = CType(resources.GetObject("RibbonOrbMenuItemNuovo.Image"), System.Drawing.Image)
        Me.RibbonOrbMenuItemNuovo.SmallImage = CType(resources.GetObject("RibbonOrbMenuItemNuovo.SmallImage"), System.Drawing.Image)
        Me.RibbonOrbMenuItemNuovo.Text = "Nuovo"
        '
        'RibbonOrbMenuItemApri
        '
        Me.RibbonOrbMenuItemApri.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonOrbMenuItemApri.Image = CType(resources.GetObject("RibbonOrbMenuItemApri.Image"), System.Drawing.Image)
        Me.RibbonOrbMenuItemApri.SmallImage = CType(resources.GetObject("RibbonOrbMenuItemApri.SmallImage"), System.Drawing.Image)
        Me.RibbonOrbMenuItemApri.Text = "Apri"
        '
        'RibbonOrbMenuItemSalva
        '
        Me.RibbonOrbMenuItemSalva.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonOrbMenuItemSalva.Image = CType(resources.GetObject("RibbonOrbMenuItemSalva.Image"), System.Drawing.Image)
        Me.RibbonOrbMenuItemSalva.SmallImage = CType(resources.GetObject("RibbonOrbMenuItemSalva.SmallImage"), System.Drawing.Image)
        Me.RibbonOrbMenuItemSalva.Text = "Salva"
        '
        'RibbonOrbMenuItemSalvaNome
        '
        Me.RibbonOrbMenuItemSalvaNome.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonOrbMenuItemSalvaNome.Image = CType(resources.GetObject("RibbonOrbMenuItemSalvaNome.Image"), System.Drawing.Image)
        Me.RibbonOrbMenuItemSalvaNome.SmallImage = CType(resources.GetObject("RibbonOrbMenuItemSalvaNome.SmallImage"), System.Drawing.Image)
        Me.RibbonOrbMenuItemSalvaNome.Text = "Salva con nome"
        '
        'RibbonOrbMenuItemSalvaCopia
        '
        Me.RibbonOrbMenuItemSalvaCopia.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonOrbMenuItemSalvaCopia.Image = CType(resources.GetObject("RibbonOrbMenuItemSalvaCopia.Image"), System.Drawing.Image)
        Me.RibbonOrbMenuItemSalvaCopia.SmallImage = CType(resources.GetObject("RibbonOrbMenuItemSalvaCopia.SmallImage"), System.Drawing.Image)
        Me.RibbonOrbMenuItemSalvaCopia.Text = "Salva copia con nome"
        '
        'RibbonOrbMenuItemRecenti
        '
        Me.RibbonOrbMenuItemRecenti.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonOrbMenuItemRecenti.Image = CType(resources.GetObject("RibbonOrbMenuItemRecenti.Image"), System.Drawing.Image)
        Me.RibbonOrbMenuItemRecenti.SmallImage = CType(resources.GetObject("RibbonOrbMenuItemRecenti.SmallImage"), System.Drawing.Image)
        Me.RibbonOrbMenuItemRecenti.Style = System.Windows.Forms.RibbonButtonStyle.DropDown
        Me.RibbonOrbMenuItemRecenti.Text = "Lavori recenti"
        '
        'RibbonOrbMenuItemImporta
        '
        Me.RibbonOrbMenuItemImporta.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonOrbMenuItemImporta.DropDownItems.Add(Me.RibbonSeparator2)
        Me.RibbonOrbMenuItemImporta.DropDownItems.Add(Me.RibbonButtonImportaCubeA)
        Me.RibbonOrbMenuItemImporta.DropDownItems.Add(Me.RibbonButtonImportaRW5)
        Me.RibbonOrbMenuItemImporta.DropDownItems.Add(Me.RibbonButtonImportaGeoGis)
        Me.RibbonOrbMenuItemImporta.DropDownItems.Add(Me.RibbonButtonImpTHP)
        Me.RibbonOrbMenuItemImporta.DropDownItems.Add(Me.RibbonButtonImpDXF)
        Me.RibbonOrbMenuItemImporta.DropDownItems.Add(Me.RibbonButtonImpEMP)
        Me.RibbonOrbMenuItemImporta.DropDownItems.Add(Me.RibbonButtonImpASCII)
        Me.RibbonOrbMenuItemImporta.DropDownItems.Add(Me.RibbonButtonMappaWWW)
        Me.RibbonOrbMenuItemImporta.DropDownItems.Add(Me.RibbonButtonImpGIS)
        Me.RibbonOrbMenuItemImporta.DropDownItems.Add(Me.RibbonButtonImpShape)
        Me.RibbonOrbMenuItemImporta.DropDownItems.Add(Me.RibbonButtonImpCXF)
        Me.RibbonOrbMenuItemImporta.DropDownItems.Add(Me.RibbonButtonImpPregeo)
        Me.RibbonOrbMenuItemImporta.Image = CType(resources.GetObject("RibbonOrbMenuItemImporta.Image"), System.Drawing.Image)
        Me.RibbonOrbMenuItemImporta.SmallImage = CType(resources.GetObject("RibbonOrbMenuItemImporta.SmallImage"), System.Drawing.Image)
        Me.RibbonOrbMenuItemImporta.Style = System.Windows.Forms.RibbonButtonStyle.DropDown
        Me.RibbonOrbMenuItemImporta.Text = "Importa"
        '
        'RibbonSeparator2
        '
        Me.RibbonSeparator2.Text = "Importa nel lavoro vari formati di file"
        '
        'RibbonButtonImportaCubeA
        '
        Me.RibbonButtonImportaCubeA.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonImportaCubeA.Image = CType(resources.GetObject("RibbonButtonImportaCubeA.Image"), System.Drawing.Image)
        Me.RibbonButtonImportaCubeA.SmallImage = CType(resources.GetObject("RibbonButtonImportaCubeA.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonImportaCubeA.Text = "Importa Cube-a"
        '
        'RibbonButtonImportaRW5
        '
        Me.RibbonButtonImportaRW5.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonImportaRW5.Image = CType(resources.GetObject("RibbonButtonImportaRW5.Image"), System.Drawing.Image)
        Me.RibbonButtonImportaRW5.SmallImage = CType(resources.GetObject("RibbonButtonImportaRW5.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonImportaRW5.Text = "Importa RW5"
        '
        'RibbonButtonImportaGeoGis
        '
        Me.RibbonButtonImportaGeoGis.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonImportaGeoGis.Image = CType(resources.GetObject("RibbonButtonImportaGeoGis.Image"), System.Drawing.Image)
        Me.RibbonButtonImportaGeoGis.SmallImage = CType(resources.GetObject("RibbonButtonImportaGeoGis.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonImportaGeoGis.Text = "Importa GeoGis"
        '
        'RibbonButtonImpTHP
        '
        Me.RibbonButtonImpTHP.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonImpTHP.Image = CType(resources.GetObject("RibbonButtonImpTHP.Image"), System.Drawing.Image)
        Me.RibbonButtonImpTHP.SmallImage = CType(resources.GetObject("RibbonButtonImpTHP.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonImpTHP.Text = "File di Thopos (THP)"
        '
        'RibbonButtonImpDXF
        '
        Me.RibbonButtonImpDXF.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonImpDXF.Image = CType(resources.GetObject("RibbonButtonImpDXF.Image"), System.Drawing.Image)
        Me.RibbonButtonImpDXF.SmallImage = CType(resources.GetObject("RibbonButtonImpDXF.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonImpDXF.Text = "File DXF/DWG"
        '
        'RibbonButtonImpEMP
        '
        Me.RibbonButtonImpEMP.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonImpEMP.Image = CType(resources.GetObject("RibbonButtonImpEMP.Image"), System.Drawing.Image)
        Me.RibbonButtonImpEMP.SmallImage = CType(resources.GetObject("RibbonButtonImpEMP.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonImpEMP.Text = "Estratto digitale EMP"
        '
        'RibbonButtonImpASCII
        '
        Me.RibbonButtonImpASCII.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonImpASCII.Image = CType(resources.GetObject("RibbonButtonImpASCII.Image"), System.Drawing.Image)
        Me.RibbonButtonImpASCII.SmallImage = CType(resources.GetObject("RibbonButtonImpASCII.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonImpASCII.Text = "File ASCII generico"
        '
        'RibbonButtonMappaWWW
        '
        Me.RibbonButtonMappaWWW.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonMappaWWW.Image = CType(resources.GetObject("RibbonButtonMappaWWW.Image"), System.Drawing.Image)
        Me.RibbonButtonMappaWWW.SmallImage = CType(resources.GetObject("RibbonButtonMappaWWW.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonMappaWWW.Text = "Mappa da Internet"
        '
        'RibbonButtonImpGIS
        '
        Me.RibbonButtonImpGIS.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonImpGIS.Image = CType(resources.GetObject("RibbonButtonImpGIS.Image"), System.Drawing.Image)
        Me.RibbonButtonImpGIS.SmallImage = CType(resources.GetObject("RibbonButtonImpGIS.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonImpGIS.Text = "File raster GIS georeferenziato (ecw, geotiff, ...)"
        '
        'RibbonButtonImpShape
        '
        Me.RibbonButtonImpShape.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonImpShape.Image = CType(resources.GetObject("RibbonButtonImpShape.Image"), System.Drawing.Image)
        Me.RibbonButtonImpShape.SmallImage = CType(resources.GetObject("RibbonButtonImpShape.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonImpShape.Text = "File ESRI Shape (shp)"
        '
        'RibbonButtonImpCXF
        '
        Me.RibbonButtonImpCXF.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonImpCXF.Image = CType(resources.GetObject("RibbonButtonImpCXF.Image"), System.Drawing.Image)
        Me.RibbonButtonImpCXF.SmallImage = CType(resources.GetObject("RibbonButtonImpCXF.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonImpCXF.Text = "File CXF (mappa catastale)"
        '
        'RibbonButtonImpPregeo
        '
        Me.RibbonButtonImpPregeo.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonImpPregeo.DropDownItems.Add(Me.RibbonButtonLibrettoElaborato)
        Me.RibbonButtonImpPregeo.DropDownItems.Add(Me.RibbonButtonFileDat_1)
        Me.RibbonButtonImpPregeo.Image = CType(resources.GetObject("RibbonButtonImpPregeo.Image"), System.Drawing.Image)
        Me.RibbonButtonImpPregeo.SmallImage = CType(resources.GetObject("RibbonButtonImpPregeo.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonImpPregeo.Style = System.Windows.Forms.RibbonButtonStyle.DropDown
        Me.RibbonButtonImpPregeo.Text = "Lavoro Pregeo"
        '
        'RibbonButtonLibrettoElaborato
        '
        Me.RibbonButtonLibrettoElaborato.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonLibrettoElaborato.Image = CType(resources.GetObject("RibbonButtonLibrettoElaborato.Image"), System.Drawing.Image)
        Me.RibbonButtonLibrettoElaborato.SmallImage = CType(resources.GetObject("RibbonButtonLibrettoElaborato.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonLibrettoElaborato.Text = "Libretto elaborato"
        '
        'RibbonButtonFileDat_1
        '
        Me.RibbonButtonFileDat_1.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonFileDat_1.Image = CType(resources.GetObject("RibbonButtonFileDat_1.Image"), System.Drawing.Image)
        Me.RibbonButtonFileDat_1.SmallImage = CType(resources.GetObject("RibbonButtonFileDat_1.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonFileDat_1.Text = "Importa file DAT"
        '
        'RibbonOrbMenuItemEsporta
        '
        Me.RibbonOrbMenuItemEsporta.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonOrbMenuItemEsporta.DropDownItems.Add(Me.RibbonSeparator3)
        Me.RibbonOrbMenuItemEsporta.DropDownItems.Add(Me.RibbonButtonExpCube)
        Me.RibbonOrbMenuItemEsporta.DropDownItems.Add(Me.RibbonButtonExpRW5)
        Me.RibbonOrbMenuItemEsporta.DropDownItems.Add(Me.RibbonButtonExpGeoGis)
        Me.RibbonOrbMenuItemEsporta.DropDownItems.Add(Me.RibbonButtonExpDXF)
        Me.RibbonOrbMenuItemEsporta.DropDownItems.Add(Me.RibbonButtonExpASCII)
        Me.RibbonOrbMenuItemEsporta.DropDownItems.Add(Me.RibbonButtonExpBMP)
        Me.RibbonOrbMenuItemEsporta.DropDownItems.Add(Me.RibbonButtonExpGoogle)
        Me.RibbonOrbMenuItemEsporta.DropDownItems.Add(Me.RibbonButtonExpShape)
        Me.RibbonOrbMenuItemEsporta.DropDownItems.Add(Me.RibbonButtonExpPregeo)
        Me.RibbonOrbMenuItemEsporta.Image = CType(resources.GetObject("RibbonOrbMenuItemEsporta.Image"), System.Drawing.Image)
        Me.RibbonOrbMenuItemEsporta.SmallImage = CType(resources.GetObject("RibbonOrbMenuItemEsporta.SmallImage"), System.Drawing.Image)
        Me.RibbonOrbMenuItemEsporta.Style = System.Windows.Forms.RibbonButtonStyle.DropDown
        Me.RibbonOrbMenuItemEsporta.Text = "Esporta"
        '
        'RibbonSeparator3
        '
        Me.RibbonSeparator3.Text = "Esporta il lavoro in vari formati"
        '
        'RibbonButtonExpCube
        '
        Me.RibbonButtonExpCube.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
    End Sub

End Class

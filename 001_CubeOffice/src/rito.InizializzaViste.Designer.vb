Partial Class rito
    Inherits System.Windows.Forms.RibbonForm

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
Private Sub InitializeComponentPart2()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(rito))
        Me.PicCAD3DCont.Controls.Add(Me.BarraProsp)
        Me.PicCAD3DCont.Location = New System.Drawing.Point(234, 81)
        Me.PicCAD3DCont.Margin = New System.Windows.Forms.Padding(0)
        Me.PicCAD3DCont.Name = "PicCAD3DCont"
        Me.PicCAD3DCont.Size = New System.Drawing.Size(487, 266)
        Me.PicCAD3DCont.TabIndex = 5
        '
        'btnFullScreen3D
        '
        Me.btnFullScreen3D.BackColor = System.Drawing.Color.Transparent
        Me.btnFullScreen3D.BackgroundImage = CType(resources.GetObject("btnFullScreen3D.BackgroundImage"), System.Drawing.Image)
        Me.btnFullScreen3D.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.btnFullScreen3D.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnFullScreen3D.Location = New System.Drawing.Point(231, 0)
        Me.btnFullScreen3D.Name = "btnFullScreen3D"
        Me.btnFullScreen3D.Size = New System.Drawing.Size(22, 16)
        Me.btnFullScreen3D.TabIndex = 6
        Me.btnFullScreen3D.UseVisualStyleBackColor = False
        '
        'tb_vista3d
        '
        Me.tb_vista3d.AutoSize = False
        Me.tb_vista3d.Dock = System.Windows.Forms.DockStyle.None
        Me.tb_vista3d.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnOrbita3D, Me.btnPanDinamico3D, Me.btnSelezione3D, Me.ToolStripSeparator8, Me.btnGrid3D, Me.ToolStripSeparator9, Me.btnBordo3D, Me.btnOmbreBordo3D, Me.btnOmbre3D, Me.ToolStripSeparator10, Me.BtnViste3D})
        Me.tb_vista3d.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.Flow
        Me.tb_vista3d.Location = New System.Drawing.Point(1, 16)
        Me.tb_vista3d.Name = "tb_vista3d"
        Me.tb_vista3d.Size = New System.Drawing.Size(474, 23)
        Me.tb_vista3d.TabIndex = 4
        Me.tb_vista3d.Text = "ToolStrip1"
        '
        'btnOrbita3D
        '
        Me.btnOrbita3D.CheckOnClick = True
        Me.btnOrbita3D.Image = CType(resources.GetObject("btnOrbita3D.Image"), System.Drawing.Image)
        Me.btnOrbita3D.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnOrbita3D.Name = "btnOrbita3D"
        Me.btnOrbita3D.Size = New System.Drawing.Size(60, 20)
        Me.btnOrbita3D.Text = "Orbita"
        Me.btnOrbita3D.ToolTipText = "Attiva Orbita 3D" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(Con tasto sinistro del mouse)"
        '
        'btnPanDinamico3D
        '
        Me.btnPanDinamico3D.CheckOnClick = True
        Me.btnPanDinamico3D.Image = CType(resources.GetObject("btnPanDinamico3D.Image"), System.Drawing.Image)
        Me.btnPanDinamico3D.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnPanDinamico3D.Name = "btnPanDinamico3D"
        Me.btnPanDinamico3D.Size = New System.Drawing.Size(47, 20)
        Me.btnPanDinamico3D.Text = "Pan"
        Me.btnPanDinamico3D.ToolTipText = "Attiva il PAN dinamico della vista" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(Il PAN s" & _
    "i attiva anche con il tasto centrale del mouse)"
        '
        'btnSelezione3D
        '
        Me.btnSelezione3D.Checked = True
        Me.btnSelezione3D.CheckOnClick = True
        Me.btnSelezione3D.CheckState = System.Windows.Forms.CheckState.Checked
        Me.btnSelezione3D.Image = CType(resources.GetObject("btnSelezione3D.Image"), System.Drawing.Image)
        Me.btnSelezione3D.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnSelezione3D.Name = "btnSelezione3D"
        Me.btnSelezione3D.Size = New System.Drawing.Size(56, 20)
        Me.btnSelezione3D.Text = "Selez."
        Me.btnSelezione3D.ToolTipText = "Attiva la selezione delle entità e dei punti" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "nella vista " & _
    "3D"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(6, 23)
        '
        'btnGrid3D
        '
        Me.btnGrid3D.Checked = True
        Me.btnGrid3D.CheckOnClick = True
        Me.btnGrid3D.CheckState = System.Windows.Forms.CheckState.Checked
        Me.btnGrid3D.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnGrid3D.Image = CType(resources.GetObject("btnGrid3D.Image"), System.Drawing.Image)
        Me.btnGrid3D.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnGrid3D.Name = "btnGrid3D"
        Me.btnGrid3D.Size = New System.Drawing.Size(23, 20)
        Me.btnGrid3D.Text = "ToolStripButton1"
        Me.btnGrid3D.ToolTipText = "Attiva o disattiva la visualizzazione" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "della " & _
    "griglia quadrata sottostante"
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        Me.ToolStripSeparator9.Size = New System.Drawing.Size(6, 23)
        '
        'btnBordo3D
        '
        Me.btnBordo3D.Checked = True
        Me.btnBordo3D.CheckOnClick = True
        Me.btnBordo3D.CheckState = System.Windows.Forms.CheckState.Checked
        Me.btnBordo3D.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnBordo3D.Image = CType(resources.GetObject("btnBordo3D.Image"), System.Drawing.Image)
        Me.btnBordo3D.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnBordo3D.Name = "btnBordo3D"
        Me.btnBordo3D.Size = New System.Drawing.Size(23, 20)
        Me.btnBordo3D.Text = "ToolStripButton5"
        Me.btnBordo3D.ToolTipText = "Vista Wireframe (facce con contorni)"
        '
        'btnOmbreBordo3D
        '
        Me.btnOmbreBordo3D.CheckOnClick = True
        Me.btnOmbreBordo3D.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnOmbreBordo3D.Image = CType(resources.GetObject("btnOmbreBordo3D.Image"), System.Drawing.Image)
        Me.btnOmbreBordo3D.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnOmbreBordo3D.Name = "btnOmbreBordo3D"
        Me.btnOmbreBordo3D.Size = New System.Drawing.Size(23, 20)
        Me.btnOmbreBordo3D.Text = "ToolStripButton6"
        Me.btnOmbreBordo3D.ToolTipText = "Vista ombreggiata con contorni"
        '
        'btnOmbre3D
        '
        Me.btnOmbre3D.CheckOnClick = True
        Me.btnOmbre3D.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnOmbre3D.Image = CType(resources.GetObject("btnOmbre3D.Image"), System.Drawing.Image)
        Me.btnOmbre3D.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnOmbre3D.Name = "btnOmbre3D"
        Me.btnOmbre3D.Size = New System.Drawing.Size(23, 20)
        Me.btnOmbre3D.Text = "ToolStripButton7"
        Me.btnOmbre3D.ToolTipText = "Vista ombreggiata senza contorni"
        '
        'ToolStripSeparator10
        '
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        Me.ToolStripSeparator10.Size = New System.Drawing.Size(6, 23)
        '
        'BtnViste3D
        '
        Me.BtnViste3D.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AltoToolStripMenuItem, Me.BassoToolStripMenuItem, Me.DestraToolStripMenuItem, Me.SinistraToolStripMenuItem, Me.FronteToolStripMenuItem, Me.RetroToolStripMenuItem, Me.SOAssonometricoToolStripMenuItem, Me.SEAssonometricoToolStripMenuItem, Me.NEAssonometricoToolStripMenuItem, Me.NOAssonometricoToolStripMenuItem})
        Me.BtnViste3D.Image = CType(resources.GetObject("BtnViste3D.Image"), System.Drawing.Image)
        Me.BtnViste3D.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BtnViste3D.Name = "BtnViste3D"
        Me.BtnViste3D.Size = New System.Drawing.Size(78, 20)
        Me.BtnViste3D.Text = "Viste 3D"
        Me.BtnViste3D.ToolTipText = "Viste 3D preimpostate"
        '
        'AltoToolStripMenuItem
        '
        Me.AltoToolStripMenuItem.Image = CType(resources.GetObject("AltoToolStripMenuItem.Image"), System.Drawing.Image)
        Me.AltoToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.AltoToolStripMenuItem.Name = "AltoToolStripMenuItem"
        Me.AltoToolStripMenuItem.Size = New System.Drawing.Size(191, 38)
        Me.AltoToolStripMenuItem.Text = "Alto"
        '
        'BassoToolStripMenuItem
        '
        Me.BassoToolStripMenuItem.Image = CType(resources.GetObject("BassoToolStripMenuItem.Image"), System.Drawing.Image)
        Me.BassoToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.BassoToolStripMenuItem.Name = "BassoToolStripMenuItem"
        Me.BassoToolStripMenuItem.Size = New System.Drawing.Size(191, 38)
        Me.BassoToolStripMenuItem.Text = "Basso"
        '
        'DestraToolStripMenuItem
        '
        Me.DestraToolStripMenuItem.Image = CType(resources.GetObject("DestraToolStripMenuItem.Image"), System.Drawing.Image)
        Me.DestraToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.DestraToolStripMenuItem.Name = "DestraToolStripMenuItem"
        Me.DestraToolStripMenuItem.Size = New System.Drawing.Size(191, 38)
        Me.DestraToolStripMenuItem.Text = "Destra"
        '
        'SinistraToolStripMenuItem
        '
        Me.SinistraToolStripMenuItem.Image = CType(resources.GetObject("SinistraToolStripMenuItem.Image"), System.Drawing.Image)
        Me.SinistraToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.SinistraToolStripMenuItem.Name = "SinistraToolStripMenuItem"
        Me.SinistraToolStripMenuItem.Size = New System.Drawing.Size(191, 38)
        Me.SinistraToolStripMenuItem.Text = "Sinistra"
        '
        'FronteToolStripMenuItem
        '
        Me.FronteToolStripMenuItem.Image = CType(resources.GetObject("FronteToolStripMenuItem.Image"), System.Drawing.Image)
        Me.FronteToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.FronteToolStripMenuItem.Name = "FronteToolStripMenuItem"
        Me.FronteToolStripMenuItem.Size = New System.Drawing.Size(191, 38)
        Me.FronteToolStripMenuItem.Text = "Fronte"
        '
        'RetroToolStripMenuItem
        '
        Me.RetroToolStripMenuItem.Image = CType(resources.GetObject("RetroToolStripMenuItem.Image"), System.Drawing.Image)
        Me.RetroToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.RetroToolStripMenuItem.Name = "RetroToolStripMenuItem"
        Me.RetroToolStripMenuItem.Size = New System.Drawing.Size(191, 38)
        Me.RetroToolStripMenuItem.Text = "Retro"
        '
        'SOAssonometricoToolStripMenuItem
        '
        Me.SOAssonometricoToolStripMenuItem.Image = CType(resources.GetObject("SOAssonometricoToolStripMenuItem.Image"), System.Drawing.Image)
        Me.SOAssonometricoToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.SOAssonometricoToolStripMenuItem.Name = "SOAssonometricoToolStripMenuItem"
        Me.SOAssonometricoToolStripMenuItem.Size = New System.Drawing.Size(191, 38)
        Me.SOAssonometricoToolStripMenuItem.Text = "SO Assonometrico"
        '
        'SEAssonometricoToolStripMenuItem
        '
        Me.SEAssonometricoToolStripMenuItem.Image = CType(resources.GetObject("SEAssonometricoToolStripMenuItem.Image"), System.Drawing.Image)
        Me.SEAssonometricoToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.SEAssonometricoToolStripMenuItem.Name = "SEAssonometricoToolStripMenuItem"
        Me.SEAssonometricoToolStripMenuItem.Size = New System.Drawing.Size(191, 38)
        Me.SEAssonometricoToolStripMenuItem.Text = "SE Assonometrico"
        '
        'NEAssonometricoToolStripMenuItem
        '
        Me.NEAssonometricoToolStripMenuItem.Image = CType(resources.GetObject("NEAssonometricoToolStripMenuItem.Image"), System.Drawing.Image)
        Me.NEAssonometricoToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.NEAssonometricoToolStripMenuItem.Name = "NEAssonometricoToolStripMenuItem"
        Me.NEAssonometricoToolStripMenuItem.Size = New System.Drawing.Size(191, 38)
        Me.NEAssonometricoToolStripMenuItem.Text = "NE Assonometrico"
        '
        'NOAssonometricoToolStripMenuItem
        '
        Me.NOAssonometricoToolStripMenuItem.Image = CType(resources.GetObject("NOAssonometricoToolStripMenuItem.Image"), System.Drawing.Image)
        Me.NOAssonometricoToolStripMenuItem.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.NOAssonometricoToolStripMenuItem.Name = "NOAssonometricoToolStripMenuItem"
        Me.NOAssonometricoToolStripMenuItem.Size = New System.Drawing.Size(191, 38)
        Me.NOAssonometricoToolStripMenuItem.Text = "NO Assonometrico"
        '
        'PicCAD3D
        '
        Me.PicCAD3D.BackColor = System.Drawing.Color.Black
        Me.PicCAD3D.Location = New System.Drawing.Point(30, 44)
        Me.PicCAD3D.Name = "PicCAD3D"
        Me.PicCAD3D.Size = New System.Drawing.Size(442, 199)
        Me.PicCAD3D.TabIndex = 1
        Me.PicCAD3D.TabStop = False
        '
        'BarraProsp
        '
        Me.BarraProsp.AutoSize = False
        Me.BarraProsp.BackColor = System.Drawing.SystemColors.Control
        Me.BarraProsp.LargeChange = 10
        Me.BarraProsp.Location = New System.Drawing.Point(1, 60)
        Me.BarraProsp.Maximum = 400
        Me.BarraProsp.Minimum = 100
        Me.BarraProsp.Name = "BarraProsp"
        Me.BarraProsp.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.BarraProsp.Size = New System.Drawing.Size(23, 174)
        Me.BarraProsp.SmallChange = 2
        Me.BarraProsp.TabIndex = 3
        Me.BarraProsp.TickStyle = System.Windows.Forms.TickStyle.None
        Me.BarraProsp.Value = 400
        '
        'tbLayout
        '
        Me.tbLayout.AccessibleName = "tbLayout"
        Me.tbLayout.Dock = System.Windows.Forms.DockStyle.None
        Me.tbLayout.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbLayout.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lbl_scala_tit, Me.ListScale, Me.btnPianta, Me.btnV3D, Me.btnFinVert, Me.btnFinOriz})
        Me.tbLayout.Location = New System.Drawing.Point(322, 31)
        Me.tbLayout.Name = "tbLayout"
        Me.tbLayout.Size = New System.Drawing.Size(359, 25)
        Me.tbLayout.TabIndex = 4
        Me.tbLayout.Visible = False
        '
        'lbl_scala_tit
        '
        Me.lbl_scala_tit.Name = "lbl_scala_tit"
        Me.lbl_scala_tit.Size = New System.Drawing.Size(53, 22)
        Me.lbl_scala_tit.Text = "Scala ="
        '
        'ListScale
        '
        Me.ListScale.Name = "ListScale"
        Me.ListScale.Size = New System.Drawing.Size(75, 25)
        '
        'btnPianta
        '
        Me.btnPianta.Image = CType(resources.GetObject("btnPianta.Image"), System.Drawing.Image)
        Me.btnPianta.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnPianta.Name = "btnPianta"
        Me.btnPianta.Size = New System.Drawing.Size(93, 22)
        Me.btnPianta.Text = "Planimetria"
        Me.btnPianta.ToolTipText = "Vista planimetrica" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "cmd: VISTAPIANTA"
        '
        'btnV3D
        '
        Me.btnV3D.Image = CType(resources.GetObject("btnV3D.Image"), System.Drawing.Image)
        Me.btnV3D.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnV3D.Name = "btnV3D"
        Me.btnV3D.Size = New System.Drawing.Size(78, 22)
        Me.btnV3D.Text = "Vista 3D"
        Me.btnV3D.ToolTipText = "Vista 3D" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "cmd: VISTA3D"
        '
        'btnFinVert
        '
        Me.btnFinVert.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnFinVert.Image = CType(resources.GetObject("btnFinVert.Image"), System.Drawing.Image)
        Me.btnFinVert.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnFinVert.Name = "btnFinVert"
        Me.btnFinVert.Size = New System.Drawing.Size(23, 22)
        Me.btnFinVert.ToolTipText = "Layout finestre in verticale"
        '
        'btnFinOriz
        '
        Me.btnFinOriz.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnFinOriz.Image = CType(resources.GetObject("btnFinOriz.Image"), System.Drawing.Image)
        Me.btnFinOriz.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnFinOriz.Name = "btnFinOriz"
        Me.btnFinOriz.Size = New System.Drawing.Size(23, 22)
        Me.btnFinOriz.Text = "Finestre"
        Me.btnFinOriz.ToolTipText = "Layout finestre in orizzontale"
        '
        'TbPuntiTopo
        '
        Me.TbPuntiTopo.Dock = System.Windows.Forms.DockStyle.None
        Me.TbPuntiTopo.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BtnNuovoPtoTopo, Me.BtnPropPtoTopo, Me.BtnTabellaPuntiTopo, Me.ToolStripSeparator14, Me.BtnArchPunti})
        Me.TbPuntiTopo.Location = New System.Drawing.Point(1196, 0)
        Me.TbPuntiTopo.Name = "TbPuntiTopo"
        Me.TbPuntiTopo.Size = New System.Drawing.Size(141, 25)
        Me.TbPuntiTopo.TabIndex = 14
        Me.TbPuntiTopo.Text = "ToolStrip1"
        Me.TbPuntiTopo.Visible = False
        '
        'BtnNuovoPtoTopo
        '
        Me.BtnNuovoPtoTopo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BtnNuovoPtoTopo.Image = CType(resources.GetObject("BtnNuovoPtoTopo.Image"), System.Drawing.Image)
        Me.BtnNuovoPtoTopo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BtnNuovoPtoTopo.Name = "BtnNuovoPtoTopo"
        Me.BtnNuovoPtoTopo.Size = New System.Drawing.Size(23, 22)
        Me.BtnNuovoPtoTopo.Text = "--"
        Me.BtnNuovoPtoTopo.ToolTipText = "Nuovo punto topografico" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Comando: PTNUOVO"
        '
        'BtnPropPtoTopo
        '
        Me.BtnPropPtoTopo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BtnPropPtoTopo.Image = CType(resources.GetObject("BtnPropPtoTopo.Image"), System.Drawing.Image)
        Me.BtnPropPtoTopo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BtnPropPtoTopo.Name = "BtnPropPtoTopo"
        Me.BtnPropPtoTopo.Size = New System.Drawing.Size(23, 22)
        Me.BtnPropPtoTopo.Text = "ToolStripButton2"
        Me.BtnPropPtoTopo.ToolTipText = "Proprietà punti topografici" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Comando: PTPROP"
        '
        'BtnTabellaPuntiTopo
        '
        Me.BtnTabellaPuntiTopo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BtnTabellaPuntiTopo.Image = CType(resources.GetObject("BtnTabellaPuntiTopo.Image"), System.Drawing.Image)
        Me.BtnTabellaPuntiTopo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BtnTabellaPuntiTopo.Name = "BtnTabellaPuntiTopo"
        Me.BtnTabellaPuntiTopo.Size = New System.Drawing.Size(23, 22)
        Me.BtnTabellaPuntiTopo.Text = "ToolStripButton4"
        Me.BtnTabellaPuntiTopo.ToolTipText = "Tabella punti topografici" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Comando: PTTABELLA"
        '
        'ToolStripSeparator14
        '
        Me.ToolStripSeparator14.Name = "ToolStripSeparator14"
        Me.ToolStripSeparator14.Size = New System.Drawing.Size(6, 25)
        '
        'BtnArchPunti
        '
        Me.BtnArchPunti.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BtnArchPunti.Image = CType(resources.GetObject("BtnArchPunti.Image"), System.Drawing.Image)
        Me.BtnArchPunti.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BtnArchPunti.Name = "BtnArchPunti"
        Me.BtnArchPunti.Size = New System.Drawing.Size(23, 22)
        Me.BtnArchPunti.Text = "ToolStripButton7"
        Me.BtnArchPunti.ToolTipText = "Archivio punti topografici" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Comando: ARCHPUNTI"
        '
        'TabTree
        '
        Me.TabTree.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.TabTree.Controls.Add(Me.TabProgetto)
        Me.TabTree.Controls.Add(Me.TabStrumenti)
        Me.TabTree.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TabTree.Location = New System.Drawing.Point(12, 69)
        Me.TabTree.Name = "TabTree"
        Me.TabTree.SelectedIndex = 0
        Me.TabTree.Size = New System.Drawing.Size(220, 288)
        Me.TabTree.TabIndex = 8
        '
        'TabProgetto
        '
        Me.TabProgetto.Controls.Add(Me.TreeProject)
        Me.TabProgetto.Controls.Add(Me.tbTree)
        Me.TabProgetto.Location = New System.Drawing.Point(4, 25)
        Me.TabProgetto.Name = "TabProgetto"
        Me.TabProgetto.Padding = New System.Windows.Forms.Padding(3)
        Me.TabProgetto.Size = New System.Drawing.Size(212, 259)
        Me.TabProgetto.TabIndex = 1
        Me.TabProgetto.Text = "Progetto"
        Me.TabProgetto.ToolTipText = "Lista e gestione delle entità inserite nel progetto"
        Me.TabProgetto.UseVisualStyleBackColor = True
        '
        'TreeProject
        '
        Me.TreeProject.AccessibleName = "TreeProject"
        Me.TreeProject.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TreeProject.ItemHeight = 22
        Me.TreeProject.Location = New System.Drawing.Point(3, 56)
        Me.TreeProject.Name = "TreeProject"
        Me.TreeProject.Size = New System.Drawing.Size(200, 144)
        Me.TreeProject.TabIndex = 7
        '
        'tbTree
        '
        Me.tbTree.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbTree.AutoSize = False
        Me.tbTree.Dock = System.Windows.Forms.DockStyle.None
        Me.tbTree.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.tbTree.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tbSelGestProgetto, Me.tbZoomGestProgetto, Me.ToolStripButton3, Me.tbRegenAutoProject, Me.tbRegenTreeProject})
        Me.tbTree.Location = New System.Drawing.Point(0, 20)
        Me.tbTree.Name = "tbTree"
        Me.tbTree.Size = New System.Drawing.Size(212, 30)
        Me.tbTree.TabIndex = 7
        Me.tbTree.Text = "ToolStrip1"
        '
        'tbSelGestProgetto
        '
        Me.tbSelGestProgetto.Checked = True
        Me.tbSelGestProgetto.CheckOnClick = True
        Me.tbSelGestProgetto.CheckState = System.Windows.Forms.CheckState.Checked
        Me.tbSelGestProgetto.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbSelGestProgetto.Image = CType(resources.GetObject("tbSelGestProgetto.Image"), System.Drawing.Image)
        Me.tbSelGestProgetto.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbSelGestProgetto.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbSelGestProgetto.Name = "tbSelGestProgetto"
        Me.tbSelGestProgetto.Size = New System.Drawing.Size(28, 27)
        Me.tbSelGestProgetto.Text = "ToolStripButton1"
        Me.tbSelGestProgetto.ToolTipText = "Attiva la selezione delle entità" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "dalla struttura" & _
    " ad albero"
        '
        'tbZoomGestProgetto
        '
        Me.tbZoomGestProgetto.CheckOnClick = True
        Me.tbZoomGestProgetto.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbZoomGestProgetto.Image = CType(resources.GetObject("tbZoomGestProgetto.Image"), System.Drawing.Image)
        Me.tbZoomGestProgetto.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbZoomGestProgetto.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbZoomGestProgetto.Name = "tbZoomGestProgetto"
        Me.tbZoomGestProgetto.Size = New System.Drawing.Size(28, 27)
        Me.tbZoomGestProgetto.Text = "ToolStripButton2"
        Me.tbZoomGestProgetto.ToolTipText = "Attiva lo zoom sulle entità" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "dalla struttura ad" & _
    " albero"
        '
        'ToolStripButton3
        '
        Me.ToolStripButton3.Name = "ToolStripButton3"
        Me.ToolStripButton3.Size = New System.Drawing.Size(6, 30)
        '
        'tbRegenAutoProject
        '
        Me.tbRegenAutoProject.Checked = True
        Me.tbRegenAutoProject.CheckOnClick = True
        Me.tbRegenAutoProject.CheckState = System.Windows.Forms.CheckState.Checked
        Me.tbRegenAutoProject.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbRegenAutoProject.Image = CType(resources.GetObject("tbRegenAutoProject.Image"), System.Drawing.Image)
        Me.tbRegenAutoProject.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbRegenAutoProject.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbRegenAutoProject.Name = "tbRegenAutoProject"
        Me.tbRegenAutoProject.Size = New System.Drawing.Size(28, 27)
        Me.tbRegenAutoProject.Text = "ToolStripButton4"
        Me.tbRegenAutoProject.ToolTipText = "Se premuto (attivato) la struttura" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "ad albero s" & _
    "i aggiorna automaticamente" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "ad ogni modifica"
        '
        'tbRegenTreeProject
        '
        Me.tbRegenTreeProject.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbRegenTreeProject.Image = CType(resources.GetObject("tbRegenTreeProject.Image"), System.Drawing.Image)
        Me.tbRegenTreeProject.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tbRegenTreeProject.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbRegenTreeProject.Name = "tbRegenTreeProject"
        Me.tbRegenTreeProject.Size = New System.Drawing.Size(28, 27)
        Me.tbRegenTreeProject.Text = "ToolStripButton5"
        Me.tbRegenTreeProject.ToolTipText = "Aggiorna manualmente" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "la struttura ad albero"
        '
        'TabStrumenti
        '
        Me.TabStrumenti.Controls.Add(Me.BtnStrumAnnulla)
        Me.TabStrumenti.Controls.Add(Me.BtnStrumReset)
        Me.TabStrumenti.Controls.Add(Me.LblStrumPrinc)
        Me.TabStrumenti.Controls.Add(Me.LblStrumSnap)
        Me.TabStrumenti.Controls.Add(Me.LblStrumZoom)
        Me.TabStrumenti.Controls.Add(Me.OpOsnap8)
        Me.TabStrumenti.Controls.Add(Me.OpOsnap7)
        Me.TabStrumenti.Controls.Add(Me.OpOsnap6)
        Me.TabStrumenti.Controls.Add(Me.OpOsnap5)
        Me.TabStrumenti.Controls.Add(Me.OpOsnap4)
        Me.TabStrumenti.Controls.Add(Me.OpOsnap3)
        Me.TabStrumenti.Controls.Add(Me.OpOsnap2)
        Me.TabStrumenti.Controls.Add(Me.OpOsnap1)
        Me.TabStrumenti.Controls.Add(Me.BtnStrumPanDin)
        Me.TabStrumenti.Controls.Add(Me.BtnStrumZoomFin)
        Me.TabStrumenti.Controls.Add(Me.BtnStrumZoomLim)
        Me.TabStrumenti.Location = New System.Drawing.Point(4, 25)
        Me.TabStrumenti.Name = "TabStrumenti"
        Me.TabStrumenti.Size = New System.Drawing.Size(212, 259)
        Me.TabStrumenti.TabIndex = 2
        Me.TabStrumenti.Text = "Strumenti"
        Me.TabStrumenti.ToolTipText = "Accesso rapido agli strumenti di lavoro principali"
        Me.TabStrumenti.UseVisualStyleBackColor = True
        '
        'BtnStrumAnnulla
        '
        Me.BtnStrumAnnulla.Image = CType(resources.GetObject("BtnStrumAnnulla.Image"), System.Drawing.Image)
        Me.BtnStrumAnnulla.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnStrumAnnulla.Location = New System.Drawing.Point(106, 210)
        Me.BtnStrumAnnulla.Name = "BtnStrumAnnulla"
        Me.BtnStrumAnnulla.Size = New System.Drawing.Size(100, 40)
        Me.BtnStrumAnnulla.TabIndex = 60
        Me.BtnStrumAnnulla.Text = "Annulla"
        Me.BtnStrumAnnulla.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.BtnStrumAnnulla.UseVisualStyleBackColor = True
        '
        'BtnStrumReset
        '
        Me.BtnStrumReset.Image = CType(resources.GetObject("BtnStrumReset.Image"), System.Drawing.Image)
        Me.BtnStrumReset.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnStrumReset.Location = New System.Drawing.Point(0, 210)
        Me.BtnStrumReset.Name = "BtnStrumReset"
        Me.BtnStrumReset.Size = New System.Drawing.Size(100, 40)
        Me.BtnStrumReset.TabIndex = 59
        Me.BtnStrumReset.Text = "Esc"
        Me.BtnStrumReset.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.BtnStrumReset.UseVisualStyleBackColor = True
        '
        'LblStrumPrinc
        '
        Me.LblStrumPrinc.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.LblStrumPrinc.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.LblStrumPrinc.Location = New System.Drawing.Point(0, 189)
        Me.LblStrumPrinc.Name = "LblStrumPrinc"
        Me.LblStrumPrinc.Size = New System.Drawing.Size(175, 18)
        Me.LblStrumPrinc.TabIndex = 58
        Me.LblStrumPrinc.Text = "Principale"
        '
        'LblStrumSnap
        '
        Me.LblStrumSnap.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.LblStrumSnap.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.LblStrumSnap.Location = New System.Drawing.Point(0, 84)
        Me.LblStrumSnap.Name = "LblStrumSnap"
        Me.LblStrumSnap.Size = New System.Drawing.Size(175, 18)
        Me.LblStrumSnap.TabIndex = 22
        Me.LblStrumSnap.Text = "Snap ad oggetto"
        '
        'LblStrumZoom
        '
        Me.LblStrumZoom.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.LblStrumZoom.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.LblStrumZoom.Location = New System.Drawing.Point(0, 21)
        Me.LblStrumZoom.Name = "LblStrumZoom"
        Me.LblStrumZoom.Size = New System.Drawing.Size(175, 18)
        Me.LblStrumZoom.TabIndex = 21
        Me.LblStrumZoom.Text = "Zoom"
        '
        'OpOsnap8
        '
        Me.OpOsnap8.Image = CType(resources.GetObject("OpOsnap8.Image"), System.Drawing.Image)
        Me.OpOsnap8.Location = New System.Drawing.Point(159, 146)
        Me.OpOsnap8.Name = "OpOsnap8"
        Me.OpOsnap8.Size = New System.Drawing.Size(50, 40)
        Me.OpOsnap8.TabIndex = 57
        Me.OpOsnap8.UseVisualStyleBackColor = True
        '
        'OpOsnap7
        '
        Me.OpOsnap7.Image = CType(resources.GetObject("OpOsnap7.Image"), System.Drawing.Image)
        Me.OpOsnap7.Location = New System.Drawing.Point(108, 146)
        Me.OpOsnap7.Name = "OpOsnap7"
        Me.OpOsnap7.Size = New System.Drawing.Size(50, 40)
        Me.OpOsnap7.TabIndex = 56
        Me.OpOsnap7.UseVisualStyleBackColor = True
        '
        'OpOsnap6
        '
        Me.OpOsnap6.Image = CType(resources.GetObject("OpOsnap6.Image"), System.Drawing.Image)
        Me.OpOsnap6.Location = New System.Drawing.Point(55, 146)
        Me.OpOsnap6.Name = "OpOsnap6"
        Me.OpOsnap6.Size = New System.Drawing.Size(50, 40)
        Me.OpOsnap6.TabIndex = 55
        Me.OpOsnap6.UseVisualStyleBackColor = True
        '
        'OpOsnap5
        '
        Me.OpOsnap5.Image = CType(resources.GetObject("OpOsnap5.Image"), System.Drawing.Image)
        Me.OpOsnap5.Location = New System.Drawing.Point(3, 146)
        Me.OpOsnap5.Name = "OpOsnap5"
        Me.OpOsnap5.Size = New System.Drawing.Size(50, 40)
        Me.OpOsnap5.TabIndex = 54
        Me.OpOsnap5.UseVisualStyleBackColor = True
        '
        'OpOsnap4
        '
        Me.OpOsnap4.Image = CType(resources.GetObject("OpOsnap4.Image"), System.Drawing.Image)
        Me.OpOsnap4.Location = New System.Drawing.Point(159, 105)
        Me.OpOsnap4.Name = "OpOsnap4"
        Me.OpOsnap4.Size = New System.Drawing.Size(50, 40)
        Me.OpOsnap4.TabIndex = 53
        Me.OpOsnap4.UseVisualStyleBackColor = True
        '
        'OpOsnap3
        '
        Me.OpOsnap3.Image = CType(resources.GetObject("OpOsnap3.Image"), System.Drawing.Image)
        Me.OpOsnap3.Location = New System.Drawing.Point(108, 105)
        Me.OpOsnap3.Name = "OpOsnap3"
        Me.OpOsnap3.Size = New System.Drawing.Size(50, 40)
        Me.OpOsnap3.TabIndex = 52
        Me.OpOsnap3.UseVisualStyleBackColor = True
        '
        'OpOsnap2
        '
        Me.OpOsnap2.Image = CType(resources.GetObject("OpOsnap2.Image"), System.Drawing.Image)
        Me.OpOsnap2.Location = New System.Drawing.Point(55, 105)
        Me.OpOsnap2.Name = "OpOsnap2"
        Me.OpOsnap2.Size = New System.Drawing.Size(50, 40)
        Me.OpOsnap2.TabIndex = 51
        Me.OpOsnap2.UseVisualStyleBackColor = True
        '
        'OpOsnap1
        '
        Me.OpOsnap1.Image = CType(resources.GetObject("OpOsnap1.Image"), System.Drawing.Image)
        Me.OpOsnap1.Location = New System.Drawing.Point(3, 105)
        Me.OpOsnap1.Name = "OpOsnap1"
        Me.OpOsnap1.Size = New System.Drawing.Size(50, 40)
        Me.OpOsnap1.TabIndex = 50
        Me.OpOsnap1.UseVisualStyleBackColor = True
        '
        'BtnStrumPanDin
        '
        Me.BtnStrumPanDin.Image = CType(resources.GetObject("BtnStrumPanDin.Image"), System.Drawing.Image)
        Me.BtnStrumPanDin.Location = New System.Drawing.Point(139, 42)
        Me.BtnStrumPanDin.Name = "BtnStrumPanDin"
        Me.BtnStrumPanDin.Size = New System.Drawing.Size(65, 40)
        Me.BtnStrumPanDin.TabIndex = 18
        Me.BtnStrumPanDin.UseVisualStyleBackColor = True
        '
        'BtnStrumZoomFin
        '
        Me.BtnStrumZoomFin.Image = CType(resources.GetObject("BtnStrumZoomFin.Image"), System.Drawing.Image)
        Me.BtnStrumZoomFin.Location = New System.Drawing.Point(69, 42)
        Me.BtnStrumZoomFin.Name = "BtnStrumZoomFin"
        Me.BtnStrumZoomFin.Size = New System.Drawing.Size(65, 40)
        Me.BtnStrumZoomFin.TabIndex = 17
        Me.BtnStrumZoomFin.UseVisualStyleBackColor = True
        '
        'BtnStrumZoomLim
        '
        Me.BtnStrumZoomLim.Image = CType(resources.GetObject("BtnStrumZoomLim.Image"), System.Drawing.Image)
        Me.BtnStrumZoomLim.Location = New System.Drawing.Point(0, 42)
        Me.BtnStrumZoomLim.Name = "BtnStrumZoomLim"
        Me.BtnStrumZoomLim.Size = New System.Drawing.Size(65, 40)
        Me.BtnStrumZoomLim.TabIndex = 16
        Me.BtnStrumZoomLim.UseVisualStyleBackColor = True
        '
        'PicCADPiantaCont
        '
        Me.PicCADPiantaCont.BackColor = System.Drawing.SystemColors.ControlDark
        Me.PicCADPiantaCont.Controls.Add(Me.btnFullScreenPianta)
        Me.PicCADPiantaCont.Controls.Add(Me.PicCADPianta)
        Me.PicCADPiantaCont.Location = New System.Drawing.Point(12, 362)
        Me.PicCADPiantaCont.Margin = New System.Windows.Forms.Padding(0)
        Me.PicCADPiantaCont.Name = "PicCADPiantaCont"
        Me.PicCADPiantaCont.Size = New System.Drawing.Size(199, 180)
        Me.PicCADPiantaCont.TabIndex = 4
        '
        'btnFullScreenPianta
        '
        Me.btnFullScreenPianta.BackColor = System.Drawing.Color.Transparent
        Me.btnFullScreenPianta.BackgroundImage = CType(resources.GetObject("btnFullScreenPianta.BackgroundImage"), System.Drawing.Image)
        Me.btnFullScreenPianta.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.btnFullScreenPianta.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnFullScreenPianta.Location = New System.Drawing.Point(170, 0)
        Me.btnFullScreenPianta.Name = "btnFullScreenPianta"
        Me.btnFullScreenPianta.Size = New System.Drawing.Size(22, 16)
        Me.btnFullScreenPianta.TabIndex = 5
        Me.btnFullScreenPianta.UseVisualStyleBackColor = False
        '
        'PicCADPianta
        '
        Me.PicCADPianta.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PicCADPianta.BackColor = System.Drawing.Color.Black
        Me.PicCADPianta.Location = New System.Drawing.Point(2, 16)
        Me.PicCADPianta.Margin = New System.Windows.Forms.Padding(0)
        Me.PicCADPianta.Name = "PicCADPianta"
        Me.PicCADPianta.Size = New System.Drawing.Size(192, 151)
        Me.PicCADPianta.TabIndex = 1
        Me.PicCADPianta.TabStop = False
        '
        'tbOsnap
        '
        Me.tbOsnap.AccessibleName = "tbOsnap"
        Me.tbOsnap.AllowMerge = False
        Me.tbOsnap.Dock = System.Windows.Forms.DockStyle.None
        Me.tbOsnap.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnOsnap1, Me.BtnOsnap2, Me.BtnOsnap3, Me.BtnOsnap4, Me.BtnOsnap5, Me.BtnOsnap6, Me.BtnOsnap7, Me.BtnOsnap8, Me.BtnOsnap9, Me.BtnOsnap10, Me.BtnOsnap11, Me.BtnOsnap12, Me.BtnOsnap13, Me.BtnOsnap14})
        Me.tbOsnap.Location = New System.Drawing.Point(705, 6)
        Me.tbOsnap.Name = "tbOsnap"
        Me.tbOsnap.Size = New System.Drawing.Size(334, 25)
        Me.tbOsnap.TabIndex = 1
        Me.tbOsnap.Text = "ToolStrip1"
        Me.tbOsnap.Visible = False
        '
        'btnOsnap1
        '
        Me.btnOsnap1.CheckOnClick = True
        Me.btnOsnap1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnOsnap1.Image = CType(resources.GetObject("btnOsnap1.Image"), System.Drawing.Image)
        Me.btnOsnap1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnOsnap1.Name = "btnOsnap1"
        Me.btnOsnap1.Size = New System.Drawing.Size(23, 22)
        Me.btnOsnap1.Text = "ToolStripButton2"
        Me.btnOsnap1.ToolTipText = "OSNAP su estremi"
        '
        'BtnOsnap2
        '
        Me.BtnOsnap2.CheckOnClick = True
        Me.BtnOsnap2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BtnOsnap2.Image = CType(resources.GetObject("BtnOsnap2.Image"), System.Drawing.Image)
        Me.BtnOsnap2.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BtnOsnap2.Name = "BtnOsnap2"
        Me.BtnOsnap2.Size = New System.Drawing.Size(23, 22)
        Me.BtnOsnap2.Text = "ToolStripButton1"
        Me.BtnOsnap2.ToolTipText = "OSNAP su punto topografico"
        '
        'BtnOsnap3
        '
        Me.BtnOsnap3.CheckOnClick = True
        Me.BtnOsnap3.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BtnOsnap3.Image = CType(resources.GetObject("BtnOsnap3.Image"), System.Drawing.Image)
        Me.BtnOsnap3.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BtnOsnap3.Name = "BtnOsnap3"
        Me.BtnOsnap3.Size = New System.Drawing.Size(23, 22)
        Me.BtnOsnap3.Text = "ToolStripButton3"
        Me.BtnOsnap3.ToolTipText = "OSNAP su punto medio"
        '
        'BtnOsnap4
        '
        Me.BtnOsnap4.CheckOnClick = True
        Me.BtnOsnap4.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BtnOsnap4.Image = CType(resources.GetObject("BtnOsnap4.Image"), System.Drawing.Image)
        Me.BtnOsnap4.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BtnOsnap4.Name = "BtnOsnap4"
        Me.BtnOsnap4.Size = New System.Drawing.Size(23, 22)
        Me.BtnOsnap4.Text = "ToolStripButton4"
        Me.BtnOsnap4.ToolTipText = "OSNAP su punto centrale"
        '
        'BtnOsnap5
        '
        Me.BtnOsnap5.CheckOnClick = True
        Me.BtnOsnap5.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BtnOsnap5.Image = CType(resources.GetObject("BtnOsnap5.Image"), System.Drawing.Image)
        Me.BtnOsnap5.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BtnOsnap5.Name = "BtnOsnap5"
        Me.BtnOsnap5.Size = New System.Drawing.Size(23, 22)
        Me.BtnOsnap5.Text = "ToolStripButton5"
        Me.BtnOsnap5.ToolTipText = "OSNAP su quadrante"
        '
        'BtnOsnap6
        '
        Me.BtnOsnap6.CheckOnClick = True
        Me.BtnOsnap6.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BtnOsnap6.Image = CType(resources.GetObject("BtnOsnap6.Image"), System.Drawing.Image)
        Me.BtnOsnap6.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BtnOsnap6.Name = "BtnOsnap6"
        Me.BtnOsnap6.Size = New System.Drawing.Size(23, 22)
        Me.BtnOsnap6.Text = "ToolStripButton6"
        Me.BtnOsnap6.ToolTipText = "OSNAP su punto di intersezione"
        '
        'BtnOsnap7
        '
        Me.BtnOsnap7.CheckOnClick = True
        Me.BtnOsnap7.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BtnOsnap7.Image = CType(resources.GetObject("BtnOsnap7.Image"), System.Drawing.Image)
        Me.BtnOsnap7.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BtnOsnap7.Name = "BtnOsnap7"
        Me.BtnOsnap7.Size = New System.Drawing.Size(23, 22)
        Me.BtnOsnap7.Text = "ToolStripButton7"
        Me.BtnOsnap7.ToolTipText = "OSNAP su punto vicino"
        '
        'BtnOsnap8
        '
        Me.BtnOsnap8.CheckOnClick = True
        Me.BtnOsnap8.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BtnOsnap8.Image = CType(resources.GetObject("BtnOsnap8.Image"), System.Drawing.Image)
        Me.BtnOsnap8.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BtnOsnap8.Name = "BtnOsnap8"
        Me.BtnOsnap8.Size = New System.Drawing.Size(23, 22)
        Me.BtnOsnap8.Text = "ToolStripButton8"
        Me.BtnOsnap8.ToolTipText = "OSNAP su punto perpendicolare"
        '
        'BtnOsnap9
        '
        Me.BtnOsnap9.CheckOnClick = True
        Me.BtnOsnap9.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BtnOsnap9.Image = CType(resources.GetObject("BtnOsnap9.Image"), System.Drawing.Image)
        Me.BtnOsnap9.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BtnOsnap9.Name = "BtnOsnap9"
        Me.BtnOsnap9.Size = New System.Drawing.Size(23, 22)
        Me.BtnOsnap9.Text = "ToolStripButton9"
        Me.BtnOsnap9.ToolTipText = "OSNAP su punto tangente"
        '
        'BtnOsnap10
        '
        Me.BtnOsnap10.CheckOnClick = True
        Me.BtnOsnap10.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BtnOsnap10.Image = CType(resources.GetObject("BtnOsnap10.Image"), System.Drawing.Image)
        Me.BtnOsnap10.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BtnOsnap10.Name = "BtnOsnap10"
        Me.BtnOsnap10.Size = New System.Drawing.Size(23, 22)
        Me.BtnOsnap10.Text = "ToolStripButton10"
        Me.BtnOsnap10.ToolTipText = "OSNAP su punto parallelo"
        '
        'BtnOsnap11
        '
        Me.BtnOsnap11.CheckOnClick = True
        Me.BtnOsnap11.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BtnOsnap11.Image = CType(resources.GetObject("BtnOsnap11.Image"), System.Drawing.Image)
        Me.BtnOsnap11.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BtnOsnap11.Name = "BtnOsnap11"
        Me.BtnOsnap11.Size = New System.Drawing.Size(23, 22)
        Me.BtnOsnap11.Text = "ToolStripButton11"
        Me.BtnOsnap11.ToolTipText = "OSNAP su intersezione prolungamento"
        '
        'BtnOsnap12
        '
        Me.BtnOsnap12.CheckOnClick = True
        Me.BtnOsnap12.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BtnOsnap12.Image = CType(resources.GetObject("BtnOsnap12.Image"), System.Drawing.Image)
        Me.BtnOsnap12.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BtnOsnap12.Name = "BtnOsnap12"
        Me.BtnOsnap12.Size = New System.Drawing.Size(23, 22)
        Me.BtnOsnap12.Text = "ToolStripButton1"
        Me.BtnOsnap12.ToolTipText = "OSNAP perpendicolare su faccia 3D"
        '
        'BtnOsnap13
        '
        Me.BtnOsnap13.CheckOnClick = True
        Me.BtnOsnap13.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BtnOsnap13.Image = CType(resources.GetObject("BtnOsnap13.Image"), System.Drawing.Image)
        Me.BtnOsnap13.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BtnOsnap13.Name = "BtnOsnap13"
        Me.BtnOsnap13.Size = New System.Drawing.Size(23, 22)
        Me.BtnOsnap13.Text = "ToolStripButton1"
        Me.BtnOsnap13.ToolTipText = "OSNAP su griglia di parametratura (planimetria)" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "o s" & _
    "u punto passaggio livelletta (sezioni)"
        '
        'BtnOsnap14
        '
        Me.BtnOsnap14.CheckOnClick = True
        Me.BtnOsnap14.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BtnOsnap14.Image = CType(resources.GetObject("BtnOsnap14.Image"), System.Drawing.Image)
        Me.BtnOsnap14.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BtnOsnap14.Name = "BtnOsnap14"
        Me.BtnOsnap14.Size = New System.Drawing.Size(23, 22)
        Me.BtnOsnap14.Text = "ToolStripButton1"
        Me.BtnOsnap14.ToolTipText = "OSNAP su punto nuvola"
        '
        'tbZoom
        '
        Me.tbZoom.AccessibleName = "tbZoom"
        Me.tbZoom.Dock = System.Windows.Forms.DockStyle.None
        Me.tbZoom.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButtonZoomLim, Me.ToolStripButtonZoomFin, Me.ToolStripButtonZoomPto, Me.ToolStripButtonFinZoom, Me.ToolStripButtonZoomPi, Me.ToolStripButtonZoomMe, Me.ToolStripButton8})
        Me.tbZoom.Location = New System.Drawing.Point(844, 31)
        Me.tbZoom.Name = "tbZoom"
        Me.tbZoom.Size = New System.Drawing.Size(173, 25)
        Me.tbZoom.TabIndex = 2
        Me.tbZoom.Visible = False
        '
        'ToolStripButtonZoomLim
        '
        Me.ToolStripButtonZoomLim.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonZoomLim.Image = CType(resources.GetObject("ToolStripButtonZoomLim.Image"), System.Drawing.Image)
        Me.ToolStripButtonZoomLim.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonZoomLim.Name = "ToolStripButtonZoomLim"
        Me.ToolStripButtonZoomLim.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButtonZoomLim.Text = "ToolStripButton1"
        Me.ToolStripButtonZoomLim.ToolTipText = "Zoom limiti" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Comando: ZOOMLI"
        '
        'ToolStripButtonZoomFin
        '
        Me.ToolStripButtonZoomFin.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonZoomFin.Image = CType(resources.GetObject("ToolStripButtonZoomFin.Image"), System.Drawing.Image)
        Me.ToolStripButtonZoomFin.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonZoomFin.Name = "ToolStripButtonZoomFin"
        Me.ToolStripButtonZoomFin.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButtonZoomFin.Text = "ToolStripButton2"
        Me.ToolStripButtonZoomFin.ToolTipText = "Zoom finestra" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Comando: ZOOMFI"
        '
        'ToolStripButtonZoomPto
        '
        Me.ToolStripButtonZoomPto.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonZoomPto.Image = CType(resources.GetObject("ToolStripButtonZoomPto.Image"), System.Drawing.Image)
        Me.ToolStripButtonZoomPto.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonZoomPto.Name = "ToolStripButtonZoomPto"
        Me.ToolStripButtonZoomPto.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButtonZoomPto.Text = "ToolStripButton4"
        Me.ToolStripButtonZoomPto.ToolTipText = "Zoom su punto topografico" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Comando: ZOOMPT"
        '
        'ToolStripButtonFinZoom
        '
        Me.ToolStripButtonFinZoom.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonFinZoom.Image = CType(resources.GetObject("ToolStripButtonFinZoom.Image"), System.Drawing.Image)
        Me.ToolStripButtonFinZoom.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonFinZoom.Name = "ToolStripButtonFinZoom"
        Me.ToolStripButtonFinZoom.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButtonFinZoom.Text = "ToolStripButton5"
        Me.ToolStripButtonFinZoom.ToolTipText = "Finestra di zoom (lente)" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Comando: FINZOOM"
        '
        'ToolStripButtonZoomPi
        '
        Me.ToolStripButtonZoomPi.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonZoomPi.Image = CType(resources.GetObject("ToolStripButtonZoomPi.Image"), System.Drawing.Image)
        Me.ToolStripButtonZoomPi.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonZoomPi.Name = "ToolStripButtonZoomPi"
        Me.ToolStripButtonZoomPi.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButtonZoomPi.Text = "ToolStripButton6"
        Me.ToolStripButtonZoomPi.ToolTipText = "Zoom più" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Comando: ZOOMPI"
        '
        'ToolStripButtonZoomMe
        '
        Me.ToolStripButtonZoomMe.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonZoomMe.Image = CType(resources.GetObject("ToolStripButtonZoomMe.Image"), System.Drawing.Image)
        Me.ToolStripButtonZoomMe.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonZoomMe.Name = "ToolStripButtonZoomMe"
        Me.ToolStripButtonZoomMe.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButtonZoomMe.Text = "ToolStripButton7"
        Me.ToolStripButtonZoomMe.ToolTipText = "Zoom meno" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Comando: ZOOMME" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'ToolStripButton8
        '
        Me.ToolStripButton8.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton8.Image = CType(resources.GetObject("ToolStripButton8.Image"), System.Drawing.Image)
        Me.ToolStripButton8.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton8.Name = "ToolStripButton8"
        Me.ToolStripButton8.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton8.Text = "ToolStripButton8"
        Me.ToolStripButton8.ToolTipText = "Pan dinamico" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Comando: PANDIN"
        '
        'tbDisegno
        '
        Me.tbDisegno.AccessibleName = "tbDisegno"
        Me.tbDisegno.Dock = System.Windows.Forms.DockStyle.None
        Me.tbDisegno.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BtnDisLine, Me.BtnDisPoli, Me.btnPoligono, Me.btnRettangolo, Me.btnArco3P, Me.BtnDisCerchCR, Me.btnEllisse, Me.btnPunto, Me.btnCampitura, Me.btnTesto, Me.BtnTestoDin, Me.btnFaccia3D, Me.btnBarbetta})
        Me.tbDisegno.Location = New System.Drawing.Point(6, 31)
        Me.tbDisegno.Name = "tbDisegno"
        Me.tbDisegno.Size = New System.Drawing.Size(311, 25)
        Me.tbDisegno.TabIndex = 5
        Me.tbDisegno.Visible = False
        '
        'BtnDisLine
        '
        Me.BtnDisLine.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BtnDisLine.Image = CType(resources.GetObject("BtnDisLine.Image"), System.Drawing.Image)
        Me.BtnDisLine.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BtnDisLine.Name = "BtnDisLine"
        Me.BtnDisLine.Size = New System.Drawing.Size(23, 22)
        Me.BtnDisLine.Text = "ToolStripButton1"
        Me.BtnDisLine.ToolTipText = "Disegna linea" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "cmd: LINEA"
        '
        'BtnDisPoli
        '
        Me.BtnDisPoli.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BtnDisPoli.Image = CType(resources.GetObject("BtnDisPoli.Image"), System.Drawing.Image)
        Me.BtnDisPoli.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BtnDisPoli.Name = "BtnDisPoli"
        Me.BtnDisPoli.Size = New System.Drawing.Size(23, 22)
        Me.BtnDisPoli.Text = "ToolStripButton2"
        Me.BtnDisPoli.ToolTipText = "Disegna polilinea" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "cmd: POLILINEA"
        '
        'btnPoligono
        '
        Me.btnPoligono.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnPoligono.Image = CType(resources.GetObject("btnPoligono.Image"), System.Drawing.Image)
        Me.btnPoligono.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnPoligono.Name = "btnPoligono"
        Me.btnPoligono.Size = New System.Drawing.Size(23, 22)
        Me.btnPoligono.Text = "ToolStripButton5"
        Me.btnPoligono.ToolTipText = "Disegna poligono regolare" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "cmd: POLIGONO"
        '
        'btnRettangolo
        '
        Me.btnRettangolo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnRettangolo.Image = CType(resources.GetObject("btnRettangolo.Image"), System.Drawing.Image)
        Me.btnRettangolo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnRettangolo.Name = "btnRettangolo"
        Me.btnRettangolo.Size = New System.Drawing.Size(23, 22)
        Me.btnRettangolo.Text = "ToolStripButton5"
        Me.btnRettangolo.ToolTipText = "Disegna rettangolo" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "cmd: RETTANGOLO"
        '
        'btnArco3P
        '
        Me.btnArco3P.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnArco3P.Image = CType(resources.GetObject("btnArco3P.Image"), System.Drawing.Image)
        Me.btnArco3P.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnArco3P.Name = "btnArco3P"
        Me.btnArco3P.Size = New System.Drawing.Size(23, 22)
        Me.btnArco3P.Text = "ToolStripButton5"
        Me.btnArco3P.ToolTipText = "Disegna arco per 3 punti" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "cmd: ARCO3P"
        '
        'BtnDisCerchCR
        '
        Me.BtnDisCerchCR.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BtnDisCerchCR.Image = CType(resources.GetObject("BtnDisCerchCR.Image"), System.Drawing.Image)
        Me.BtnDisCerchCR.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BtnDisCerchCR.Name = "BtnDisCerchCR"
        Me.BtnDisCerchCR.Size = New System.Drawing.Size(23, 22)
        Me.BtnDisCerchCR.Text = "ToolStripButton3"
        Me.BtnDisCerchCR.ToolTipText = "Circonferenza centro e raggio" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "cmd: CERCHIOCE"
        '
        'btnEllisse
        '
        Me.btnEllisse.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnEllisse.Image = CType(resources.GetObject("btnEllisse.Image"), System.Drawing.Image)
        Me.btnEllisse.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnEllisse.Name = "btnEllisse"
        Me.btnEllisse.Size = New System.Drawing.Size(23, 22)
        Me.btnEllisse.Text = "ToolStripButton5"
        Me.btnEllisse.ToolTipText = "Disegna ellisse" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "cmd: ELLISSE"
        '
        'btnPunto
        '
        Me.btnPunto.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnPunto.Image = CType(resources.GetObject("btnPunto.Image"), System.Drawing.Image)
        Me.btnPunto.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnPunto.Name = "btnPunto"
        Me.btnPunto.Size = New System.Drawing.Size(23, 22)
        Me.btnPunto.Text = "ToolStripButton5"
        Me.btnPunto.ToolTipText = "Disegna punto CAD" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "cmd: PUNTO"
        '
        'btnCampitura
        '
        Me.btnCampitura.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnCampitura.Image = CType(resources.GetObject("btnCampitura.Image"), System.Drawing.Image)
        Me.btnCampitura.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnCampitura.Name = "btnCampitura"
        Me.btnCampitura.Size = New System.Drawing.Size(23, 22)
        Me.btnCampitura.Text = "ToolStripButton1"
        Me.btnCampitura.ToolTipText = "Disegna campitura (tratteggio)" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "cmd: CAMPITURA"
        '
        'btnTesto
        '
        Me.btnTesto.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnTesto.Image = CType(resources.GetObject("btnTesto.Image"), System.Drawing.Image)
        Me.btnTesto.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnTesto.Name = "btnTesto"
        Me.btnTesto.Size = New System.Drawing.Size(23, 22)
        Me.btnTesto.Text = "ToolStripButton5"
        Me.btnTesto.ToolTipText = "Inserisci testo multilinea" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "cmd: TESTO"
        '
        'BtnTestoDin
        '
        Me.BtnTestoDin.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BtnTestoDin.Image = CType(resources.GetObject("BtnTestoDin.Image"), System.Drawing.Image)
        Me.BtnTestoDin.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BtnTestoDin.Name = "BtnTestoDin"
        Me.BtnTestoDin.Size = New System.Drawing.Size(23, 22)
        Me.BtnTestoDin.Text = "ToolStripButton1"
        Me.BtnTestoDin.ToolTipText = "Testo dinamico" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "cmd: TESTODIN"
        '
        'btnFaccia3D
        '
        Me.btnFaccia3D.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnFaccia3D.Image = CType(resources.GetObject("btnFaccia3D.Image"), System.Drawing.Image)
        Me.btnFaccia3D.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnFaccia3D.Name = "btnFaccia3D"
        Me.btnFaccia3D.Size = New System.Drawing.Size(23, 22)
        Me.btnFaccia3D.Text = "ToolStripButton1"
        Me.btnFaccia3D.ToolTipText = "Faccia 3D (falda triangolare)" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "cmd: FACCIA3D"
        '
        'btnBarbetta
        '
        Me.btnBarbetta.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnBarbetta.Image = CType(resources.GetObject("btnBarbetta.Image"), System.Drawing.Image)
        Me.btnBarbetta.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnBarbetta.Name = "btnBarbetta"
        Me.btnBarbetta.Size = New System.Drawing.Size(23, 22)
        Me.btnBarbetta.Text = "ToolStripButton1"
        Me.btnBarbetta.ToolTipText = "Disegna barbetta" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "cmd: BARBETTA"
        '
        'tbMisure
        '
        Me.tbMisure.AccessibleName = "tbMisure"
        Me.tbMisure.Dock = System.Windows.Forms.DockStyle.None
        Me.tbMisure.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButtonMisCoord, Me.ToolStripButtonMisDist, Me.ToolStripButtonMisAngle, Me.ToolStripButtonMisArea, Me.ToolStripButtonMisVol, Me.ToolStripButton6, Me.ToolStripButtonListEnt})
        Me.tbMisure.Location = New System.Drawing.Point(459, 6)
        Me.tbMisure.Name = "tbMisure"
        Me.tbMisure.Size = New System.Drawing.Size(156, 25)
        Me.tbMisure.TabIndex = 9
        Me.tbMisure.Visible = False
        '
        'ToolStripButtonMisCoord
        '
        Me.ToolStripButtonMisCoord.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonMisCoord.Image = CType(resources.GetObject("ToolStripButtonMisCoord.Image"), System.Drawing.Image)
        Me.ToolStripButtonMisCoord.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonMisCoord.Name = "ToolStripButtonMisCoord"
        Me.ToolStripButtonMisCoord.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButtonMisCoord.Text = "Misura Coordinate"
        Me.ToolStripButtonMisCoord.ToolTipText = "Misura coordinate" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Comando: INFOCOORD"
        '
        'ToolStripButtonMisDist
        '
        Me.ToolStripButtonMisDist.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonMisDist.Image = CType(resources.GetObject("ToolStripButtonMisDist.Image"), System.Drawing.Image)
        Me.ToolStripButtonMisDist.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonMisDist.Name = "ToolStripButtonMisDist"
        Me.ToolStripButtonMisDist.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButtonMisDist.Text = "ToolStripButton1"
        Me.ToolStripButtonMisDist.ToolTipText = "Misura distanza" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Comando: DISTANZA"
        '
        'ToolStripButtonMisAngle
        '
        Me.ToolStripButtonMisAngle.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonMisAngle.Image = CType(resources.GetObject("ToolStripButtonMisAngle.Image"), System.Drawing.Image)
        Me.ToolStripButtonMisAngle.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonMisAngle.Name = "ToolStripButtonMisAngle"
        Me.ToolStripButtonMisAngle.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButtonMisAngle.Text = "ToolStripButton2"
        Me.ToolStripButtonMisAngle.ToolTipText = "Misura angolo" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Comando: ANGOLO"
        '
        'ToolStripButtonMisArea
        '
        Me.ToolStripButtonMisArea.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonMisArea.Image = CType(resources.GetObject("ToolStripButtonMisArea.Image"), System.Drawing.Image)
        Me.ToolStripButtonMisArea.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonMisArea.Name = "ToolStripButtonMisArea"
        Me.ToolStripButtonMisArea.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButtonMisArea.Text = "ToolStripButton4"
        Me.ToolStripButtonMisArea.ToolTipText = "Misura area" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Comando: AREA"
        '
        'ToolStripButtonMisVol
        '
        Me.ToolStripButtonMisVol.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonMisVol.Image = CType(resources.GetObject("ToolStripButtonMisVol.Image"), System.Drawing.Image)
        Me.ToolStripButtonMisVol.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonMisVol.Name = "ToolStripButtonMisVol"
        Me.ToolStripButtonMisVol.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButtonMisVol.Text = "ToolStripButton5"
        Me.ToolStripButtonMisVol.ToolTipText = "Misura volume" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Comando: VOLUME"
        '
        'ToolStripButton6
        '
        Me.ToolStripButton6.Name = "ToolStripButton6"
        Me.ToolStripButton6.Size = New System.Drawing.Size(6, 25)
        '
    End Sub
End Class

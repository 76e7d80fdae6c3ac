<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Frm_propPuntoLibretto
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_propPuntoLibretto))
        Me.PanelCont = New System.Windows.Forms.Panel()
        Me.PanProp = New System.Windows.Forms.Panel()
        Me.pct_infoStazione = New System.Windows.Forms.PictureBox()
        Me.txt_coordYstaz = New System.Windows.Forms.TextBox()
        Me.lvl_tipoStazione = New System.Windows.Forms.Label()
        Me.lbl_NomeStazione = New System.Windows.Forms.Label()
        Me.txt_nomStazione = New System.Windows.Forms.TextBox()
        Me.lbl_Zcoord = New System.Windows.Forms.Label()
        Me.txt_tipoStaz = New System.Windows.Forms.TextBox()
        Me.lbl_Ycoord = New System.Windows.Forms.Label()
        Me.txt_coordXstaz = New System.Windows.Forms.TextBox()
        Me.lbl_Xcoord = New System.Windows.Forms.Label()
        Me.txt_codicestaz = New System.Windows.Forms.TextBox()
        Me.lbl_codice = New System.Windows.Forms.Label()
        Me.txt_infostazione = New System.Windows.Forms.TextBox()
        Me.lbl_info = New System.Windows.Forms.Label()
        Me.txt_coordZstaz = New System.Windows.Forms.TextBox()
        Me.lbl_HStazione = New System.Windows.Forms.Label()
        Me.txt_hStazione = New System.Windows.Forms.TextBox()
        Me.PanProp1 = New System.Windows.Forms.Panel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.pct_infopunto = New System.Windows.Forms.PictureBox()
        Me.txt_nomePunto = New System.Windows.Forms.TextBox()
        Me.txt_altezzaStrumento = New System.Windows.Forms.TextBox()
        Me.txt_nomStaz = New System.Windows.Forms.TextBox()
        Me.txt_infoPunto = New System.Windows.Forms.TextBox()
        Me.txt_PTtipo = New System.Windows.Forms.TextBox()
        Me.txt_codicePunto = New System.Windows.Forms.TextBox()
        Me.txt_costPrism = New System.Windows.Forms.TextBox()
        Me.txt_LOmedia = New System.Windows.Forms.TextBox()
        Me.txt_eccOrizz = New System.Windows.Forms.TextBox()
        Me.txt_LVmedia = New System.Windows.Forms.TextBox()
        Me.txt_eccTras = New System.Windows.Forms.TextBox()
        Me.txt_Dtmedia = New System.Windows.Forms.TextBox()
        Me.txt_press = New System.Windows.Forms.TextBox()
        Me.txt_coordx = New System.Windows.Forms.TextBox()
        Me.txt_temp = New System.Windows.Forms.TextBox()
        Me.txt_coordY = New System.Windows.Forms.TextBox()
        Me.txt_coordZ = New System.Windows.Forms.TextBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.lbl_nomStaz = New System.Windows.Forms.Label()
        Me.lbl_TipoPunto = New System.Windows.Forms.Label()
        Me.lbl_costPrisma = New System.Windows.Forms.Label()
        Me.lbl_EccOrizz = New System.Windows.Forms.Label()
        Me.lbl_coordPTZ = New System.Windows.Forms.Label()
        Me.lbl_coordPTY = New System.Windows.Forms.Label()
        Me.lbl_coordPTX = New System.Windows.Forms.Label()
        Me.lbl_EccTrasv = New System.Windows.Forms.Label()
        Me.lbl_Pressione = New System.Windows.Forms.Label()
        Me.lbl_Temp = New System.Windows.Forms.Label()
        Me.lbl_DTmedia = New System.Windows.Forms.Label()
        Me.lbl_LVmedia = New System.Windows.Forms.Label()
        Me.lbl_LOmedia = New System.Windows.Forms.Label()
        Me.lbl_codicePunto = New System.Windows.Forms.Label()
        Me.lbl_infoPunto = New System.Windows.Forms.Label()
        Me.lbl_altezzaStrumento = New System.Windows.Forms.Label()
        Me.lbl_nomePunto = New System.Windows.Forms.Label()
        Me.btn_annulla = New System.Windows.Forms.Button()
        Me.btn_sel = New System.Windows.Forms.Button()
        Me.PanelCont.SuspendLayout()
        Me.PanProp.SuspendLayout()
        CType(Me.pct_infoStazione, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanProp1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        CType(Me.pct_infopunto, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelCont
        '
        Me.PanelCont.AutoSize = True
        Me.PanelCont.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.PanelCont.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.PanelCont.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelCont.Controls.Add(Me.PanProp)
        Me.PanelCont.Location = New System.Drawing.Point(0, 0)
        Me.PanelCont.Name = "PanelCont"
        Me.PanelCont.Size = New System.Drawing.Size(579, 202)
        Me.PanelCont.TabIndex = 55
        '
        'PanProp
        '
        Me.PanProp.AutoScroll = True
        Me.PanProp.AutoSize = True
        Me.PanProp.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.PanProp.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.PanProp.Controls.Add(Me.pct_infoStazione)
        Me.PanProp.Controls.Add(Me.txt_coordYstaz)
        Me.PanProp.Controls.Add(Me.lvl_tipoStazione)
        Me.PanProp.Controls.Add(Me.lbl_NomeStazione)
        Me.PanProp.Controls.Add(Me.txt_nomStazione)
        Me.PanProp.Controls.Add(Me.lbl_Zcoord)
        Me.PanProp.Controls.Add(Me.txt_tipoStaz)
        Me.PanProp.Controls.Add(Me.lbl_Ycoord)
        Me.PanProp.Controls.Add(Me.txt_coordXstaz)
        Me.PanProp.Controls.Add(Me.lbl_Xcoord)
        Me.PanProp.Controls.Add(Me.txt_codicestaz)
        Me.PanProp.Controls.Add(Me.lbl_codice)
        Me.PanProp.Controls.Add(Me.txt_infostazione)
        Me.PanProp.Controls.Add(Me.lbl_info)
        Me.PanProp.Controls.Add(Me.txt_coordZstaz)
        Me.PanProp.Controls.Add(Me.lbl_HStazione)
        Me.PanProp.Controls.Add(Me.txt_hStazione)
        Me.PanProp.Location = New System.Drawing.Point(3, 3)
        Me.PanProp.Name = "PanProp"
        Me.PanProp.Size = New System.Drawing.Size(571, 194)
        Me.PanProp.TabIndex = 49
        '
        'pct_infoStazione
        '
        Me.pct_infoStazione.Image = CType(resources.GetObject("pct_infoStazione.Image"), System.Drawing.Image)
        Me.pct_infoStazione.Location = New System.Drawing.Point(540, 46)
        Me.pct_infoStazione.Name = "pct_infoStazione"
        Me.pct_infoStazione.Size = New System.Drawing.Size(28, 28)
        Me.pct_infoStazione.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pct_infoStazione.TabIndex = 323
        Me.pct_infoStazione.TabStop = False
        '
        'txt_coordYstaz
        '
        Me.txt_coordYstaz.BackColor = System.Drawing.SystemColors.ControlLight
        Me.txt_coordYstaz.Location = New System.Drawing.Point(198, 123)
        Me.txt_coordYstaz.Name = "txt_coordYstaz"
        Me.txt_coordYstaz.ReadOnly = True
        Me.txt_coordYstaz.Size = New System.Drawing.Size(370, 20)
        Me.txt_coordYstaz.TabIndex = 120
        '
        'lvl_tipoStazione
        '
        Me.lvl_tipoStazione.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lvl_tipoStazione.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lvl_tipoStazione.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lvl_tipoStazione.Location = New System.Drawing.Point(2, 172)
        Me.lvl_tipoStazione.Name = "lvl_tipoStazione"
        Me.lvl_tipoStazione.Size = New System.Drawing.Size(190, 20)
        Me.lvl_tipoStazione.TabIndex = 119
        Me.lvl_tipoStazione.Text = "Tipo Stazione"
        Me.lvl_tipoStazione.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_NomeStazione
        '
        Me.lbl_NomeStazione.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_NomeStazione.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_NomeStazione.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_NomeStazione.Location = New System.Drawing.Point(3, 4)
        Me.lbl_NomeStazione.Name = "lbl_NomeStazione"
        Me.lbl_NomeStazione.Size = New System.Drawing.Size(190, 20)
        Me.lbl_NomeStazione.TabIndex = 101
        Me.lbl_NomeStazione.Text = "Nome Stazione"
        Me.lbl_NomeStazione.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txt_nomStazione
        '
        Me.txt_nomStazione.Location = New System.Drawing.Point(199, 3)
        Me.txt_nomStazione.Name = "txt_nomStazione"
        Me.txt_nomStazione.Size = New System.Drawing.Size(369, 20)
        Me.txt_nomStazione.TabIndex = 102
        '
        'lbl_Zcoord
        '
        Me.lbl_Zcoord.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_Zcoord.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_Zcoord.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_Zcoord.Location = New System.Drawing.Point(2, 148)
        Me.lbl_Zcoord.Name = "lbl_Zcoord"
        Me.lbl_Zcoord.Size = New System.Drawing.Size(190, 20)
        Me.lbl_Zcoord.TabIndex = 99
        Me.lbl_Zcoord.Text = "Coordinata Z"
        Me.lbl_Zcoord.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txt_tipoStaz
        '
        Me.txt_tipoStaz.BackColor = System.Drawing.SystemColors.ControlLight
        Me.txt_tipoStaz.Location = New System.Drawing.Point(198, 171)
        Me.txt_tipoStaz.Name = "txt_tipoStaz"
        Me.txt_tipoStaz.ReadOnly = True
        Me.txt_tipoStaz.Size = New System.Drawing.Size(370, 20)
        Me.txt_tipoStaz.TabIndex = 80
        '
        'lbl_Ycoord
        '
        Me.lbl_Ycoord.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_Ycoord.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_Ycoord.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_Ycoord.Location = New System.Drawing.Point(2, 124)
        Me.lbl_Ycoord.Name = "lbl_Ycoord"
        Me.lbl_Ycoord.Size = New System.Drawing.Size(190, 20)
        Me.lbl_Ycoord.TabIndex = 77
        Me.lbl_Ycoord.Text = "Coordinata Y"
        Me.lbl_Ycoord.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txt_coordXstaz
        '
        Me.txt_coordXstaz.BackColor = System.Drawing.SystemColors.ControlLight
        Me.txt_coordXstaz.Location = New System.Drawing.Point(199, 99)
        Me.txt_coordXstaz.Name = "txt_coordXstaz"
        Me.txt_coordXstaz.ReadOnly = True
        Me.txt_coordXstaz.Size = New System.Drawing.Size(369, 20)
        Me.txt_coordXstaz.TabIndex = 78
        '
        'lbl_Xcoord
        '
        Me.lbl_Xcoord.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_Xcoord.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_Xcoord.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_Xcoord.Location = New System.Drawing.Point(2, 100)
        Me.lbl_Xcoord.Name = "lbl_Xcoord"
        Me.lbl_Xcoord.Size = New System.Drawing.Size(190, 20)
        Me.lbl_Xcoord.TabIndex = 75
        Me.lbl_Xcoord.Text = "Coordinata X"
        Me.lbl_Xcoord.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txt_codicestaz
        '
        Me.txt_codicestaz.Location = New System.Drawing.Point(199, 75)
        Me.txt_codicestaz.Name = "txt_codicestaz"
        Me.txt_codicestaz.Size = New System.Drawing.Size(369, 20)
        Me.txt_codicestaz.TabIndex = 76
        '
        'lbl_codice
        '
        Me.lbl_codice.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_codice.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_codice.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_codice.Location = New System.Drawing.Point(3, 76)
        Me.lbl_codice.Name = "lbl_codice"
        Me.lbl_codice.Size = New System.Drawing.Size(190, 20)
        Me.lbl_codice.TabIndex = 73
        Me.lbl_codice.Text = "Codice"
        Me.lbl_codice.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txt_infostazione
        '
        Me.txt_infostazione.Location = New System.Drawing.Point(199, 51)
        Me.txt_infostazione.Name = "txt_infostazione"
        Me.txt_infostazione.Size = New System.Drawing.Size(342, 20)
        Me.txt_infostazione.TabIndex = 74
        '
        'lbl_info
        '
        Me.lbl_info.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_info.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_info.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_info.Location = New System.Drawing.Point(3, 52)
        Me.lbl_info.Name = "lbl_info"
        Me.lbl_info.Size = New System.Drawing.Size(190, 20)
        Me.lbl_info.TabIndex = 60
        Me.lbl_info.Text = "Informazione"
        Me.lbl_info.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txt_coordZstaz
        '
        Me.txt_coordZstaz.BackColor = System.Drawing.SystemColors.ControlLight
        Me.txt_coordZstaz.Location = New System.Drawing.Point(198, 147)
        Me.txt_coordZstaz.Name = "txt_coordZstaz"
        Me.txt_coordZstaz.ReadOnly = True
        Me.txt_coordZstaz.Size = New System.Drawing.Size(370, 20)
        Me.txt_coordZstaz.TabIndex = 48
        '
        'lbl_HStazione
        '
        Me.lbl_HStazione.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_HStazione.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_HStazione.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_HStazione.Location = New System.Drawing.Point(3, 28)
        Me.lbl_HStazione.Name = "lbl_HStazione"
        Me.lbl_HStazione.Size = New System.Drawing.Size(190, 20)
        Me.lbl_HStazione.TabIndex = 23
        Me.lbl_HStazione.Text = "H Stazione"
        Me.lbl_HStazione.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txt_hStazione
        '
        Me.txt_hStazione.Location = New System.Drawing.Point(199, 27)
        Me.txt_hStazione.Name = "txt_hStazione"
        Me.txt_hStazione.Size = New System.Drawing.Size(369, 20)
        Me.txt_hStazione.TabIndex = 24
        '
        'PanProp1
        '
        Me.PanProp1.AutoSize = True
        Me.PanProp1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.PanProp1.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.PanProp1.Controls.Add(Me.Panel2)
        Me.PanProp1.Controls.Add(Me.Panel1)
        Me.PanProp1.Location = New System.Drawing.Point(-10, 214)
        Me.PanProp1.Name = "PanProp1"
        Me.PanProp1.Padding = New System.Windows.Forms.Padding(5)
        Me.PanProp1.Size = New System.Drawing.Size(474, 431)
        Me.PanProp1.TabIndex = 60
        '
        'Panel2
        '
        Me.Panel2.AutoSize = True
        Me.Panel2.Controls.Add(Me.pct_infopunto)
        Me.Panel2.Controls.Add(Me.txt_nomePunto)
        Me.Panel2.Controls.Add(Me.txt_altezzaStrumento)
        Me.Panel2.Controls.Add(Me.txt_nomStaz)
        Me.Panel2.Controls.Add(Me.txt_infoPunto)
        Me.Panel2.Controls.Add(Me.txt_PTtipo)
        Me.Panel2.Controls.Add(Me.txt_codicePunto)
        Me.Panel2.Controls.Add(Me.txt_costPrism)
        Me.Panel2.Controls.Add(Me.txt_LOmedia)
        Me.Panel2.Controls.Add(Me.txt_eccOrizz)
        Me.Panel2.Controls.Add(Me.txt_LVmedia)
        Me.Panel2.Controls.Add(Me.txt_eccTras)
        Me.Panel2.Controls.Add(Me.txt_Dtmedia)
        Me.Panel2.Controls.Add(Me.txt_press)
        Me.Panel2.Controls.Add(Me.txt_coordx)
        Me.Panel2.Controls.Add(Me.txt_temp)
        Me.Panel2.Controls.Add(Me.txt_coordY)
        Me.Panel2.Controls.Add(Me.txt_coordZ)
        Me.Panel2.Location = New System.Drawing.Point(191, 6)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(275, 417)
        Me.Panel2.TabIndex = 158
        '
        'pct_infopunto
        '
        Me.pct_infopunto.Image = CType(resources.GetObject("pct_infopunto.Image"), System.Drawing.Image)
        Me.pct_infopunto.Location = New System.Drawing.Point(242, 54)
        Me.pct_infopunto.Name = "pct_infopunto"
        Me.pct_infopunto.Size = New System.Drawing.Size(28, 28)
        Me.pct_infopunto.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pct_infopunto.TabIndex = 324
        Me.pct_infopunto.TabStop = False
        '
        'txt_nomePunto
        '
        Me.txt_nomePunto.Location = New System.Drawing.Point(3, 8)
        Me.txt_nomePunto.Name = "txt_nomePunto"
        Me.txt_nomePunto.Size = New System.Drawing.Size(269, 20)
        Me.txt_nomePunto.TabIndex = 124
        '
        'txt_altezzaStrumento
        '
        Me.txt_altezzaStrumento.Location = New System.Drawing.Point(3, 32)
        Me.txt_altezzaStrumento.Name = "txt_altezzaStrumento"
        Me.txt_altezzaStrumento.Size = New System.Drawing.Size(269, 20)
        Me.txt_altezzaStrumento.TabIndex = 126
        '
        'txt_nomStaz
        '
        Me.txt_nomStaz.BackColor = System.Drawing.SystemColors.ControlLight
        Me.txt_nomStaz.Location = New System.Drawing.Point(3, 392)
        Me.txt_nomStaz.Name = "txt_nomStaz"
        Me.txt_nomStaz.ReadOnly = True
        Me.txt_nomStaz.Size = New System.Drawing.Size(269, 20)
        Me.txt_nomStaz.TabIndex = 156
        '
        'txt_infoPunto
        '
        Me.txt_infoPunto.Location = New System.Drawing.Point(3, 56)
        Me.txt_infoPunto.Name = "txt_infoPunto"
        Me.txt_infoPunto.Size = New System.Drawing.Size(242, 20)
        Me.txt_infoPunto.TabIndex = 128
        '
        'txt_PTtipo
        '
        Me.txt_PTtipo.BackColor = System.Drawing.SystemColors.ControlLight
        Me.txt_PTtipo.Location = New System.Drawing.Point(3, 368)
        Me.txt_PTtipo.Name = "txt_PTtipo"
        Me.txt_PTtipo.ReadOnly = True
        Me.txt_PTtipo.Size = New System.Drawing.Size(269, 20)
        Me.txt_PTtipo.TabIndex = 155
        '
        'txt_codicePunto
        '
        Me.txt_codicePunto.Location = New System.Drawing.Point(3, 80)
        Me.txt_codicePunto.Name = "txt_codicePunto"
        Me.txt_codicePunto.Size = New System.Drawing.Size(269, 20)
        Me.txt_codicePunto.TabIndex = 130
        '
        'txt_costPrism
        '
        Me.txt_costPrism.BackColor = System.Drawing.SystemColors.ControlLight
        Me.txt_costPrism.Location = New System.Drawing.Point(3, 344)
        Me.txt_costPrism.Name = "txt_costPrism"
        Me.txt_costPrism.ReadOnly = True
        Me.txt_costPrism.Size = New System.Drawing.Size(269, 20)
        Me.txt_costPrism.TabIndex = 154
        '
        'txt_LOmedia
        '
        Me.txt_LOmedia.BackColor = System.Drawing.SystemColors.ControlLight
        Me.txt_LOmedia.Location = New System.Drawing.Point(3, 104)
        Me.txt_LOmedia.Name = "txt_LOmedia"
        Me.txt_LOmedia.ReadOnly = True
        Me.txt_LOmedia.Size = New System.Drawing.Size(269, 20)
        Me.txt_LOmedia.TabIndex = 132
        '
        'txt_eccOrizz
        '
        Me.txt_eccOrizz.BackColor = System.Drawing.SystemColors.ControlLight
        Me.txt_eccOrizz.Location = New System.Drawing.Point(3, 320)
        Me.txt_eccOrizz.Name = "txt_eccOrizz"
        Me.txt_eccOrizz.ReadOnly = True
        Me.txt_eccOrizz.Size = New System.Drawing.Size(269, 20)
        Me.txt_eccOrizz.TabIndex = 153
        '
        'txt_LVmedia
        '
        Me.txt_LVmedia.BackColor = System.Drawing.SystemColors.ControlLight
        Me.txt_LVmedia.Location = New System.Drawing.Point(3, 128)
        Me.txt_LVmedia.Name = "txt_LVmedia"
        Me.txt_LVmedia.ReadOnly = True
        Me.txt_LVmedia.Size = New System.Drawing.Size(269, 20)
        Me.txt_LVmedia.TabIndex = 134
        '
        'txt_eccTras
        '
        Me.txt_eccTras.BackColor = System.Drawing.SystemColors.ControlLight
        Me.txt_eccTras.Location = New System.Drawing.Point(3, 296)
        Me.txt_eccTras.Name = "txt_eccTras"
        Me.txt_eccTras.ReadOnly = True
        Me.txt_eccTras.Size = New System.Drawing.Size(269, 20)
        Me.txt_eccTras.TabIndex = 152
        '
        'txt_Dtmedia
        '
        Me.txt_Dtmedia.BackColor = System.Drawing.SystemColors.ControlLight
        Me.txt_Dtmedia.Location = New System.Drawing.Point(3, 152)
        Me.txt_Dtmedia.Name = "txt_Dtmedia"
        Me.txt_Dtmedia.ReadOnly = True
        Me.txt_Dtmedia.Size = New System.Drawing.Size(269, 20)
        Me.txt_Dtmedia.TabIndex = 136
        '
        'txt_press
        '
        Me.txt_press.BackColor = System.Drawing.SystemColors.ControlLight
        Me.txt_press.Location = New System.Drawing.Point(3, 272)
        Me.txt_press.Name = "txt_press"
        Me.txt_press.ReadOnly = True
        Me.txt_press.Size = New System.Drawing.Size(269, 20)
        Me.txt_press.TabIndex = 151
        '
        'txt_coordx
        '
        Me.txt_coordx.BackColor = System.Drawing.SystemColors.ControlLight
        Me.txt_coordx.Location = New System.Drawing.Point(3, 176)
        Me.txt_coordx.Name = "txt_coordx"
        Me.txt_coordx.ReadOnly = True
        Me.txt_coordx.Size = New System.Drawing.Size(269, 20)
        Me.txt_coordx.TabIndex = 147
        '
        'txt_temp
        '
        Me.txt_temp.BackColor = System.Drawing.SystemColors.ControlLight
        Me.txt_temp.Location = New System.Drawing.Point(3, 248)
        Me.txt_temp.Name = "txt_temp"
        Me.txt_temp.ReadOnly = True
        Me.txt_temp.Size = New System.Drawing.Size(269, 20)
        Me.txt_temp.TabIndex = 150
        '
        'txt_coordY
        '
        Me.txt_coordY.BackColor = System.Drawing.SystemColors.ControlLight
        Me.txt_coordY.Location = New System.Drawing.Point(3, 200)
        Me.txt_coordY.Name = "txt_coordY"
        Me.txt_coordY.ReadOnly = True
        Me.txt_coordY.Size = New System.Drawing.Size(269, 20)
        Me.txt_coordY.TabIndex = 148
        '
        'txt_coordZ
        '
        Me.txt_coordZ.BackColor = System.Drawing.SystemColors.ControlLight
        Me.txt_coordZ.Location = New System.Drawing.Point(3, 224)
        Me.txt_coordZ.Name = "txt_coordZ"
        Me.txt_coordZ.ReadOnly = True
        Me.txt_coordZ.Size = New System.Drawing.Size(269, 20)
        Me.txt_coordZ.TabIndex = 149
        '
        'Panel1
        '
        Me.Panel1.AutoSize = True
        Me.Panel1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Panel1.Controls.Add(Me.lbl_nomStaz)
        Me.Panel1.Controls.Add(Me.lbl_TipoPunto)
        Me.Panel1.Controls.Add(Me.lbl_costPrisma)
        Me.Panel1.Controls.Add(Me.lbl_EccOrizz)
        Me.Panel1.Controls.Add(Me.lbl_coordPTZ)
        Me.Panel1.Controls.Add(Me.lbl_coordPTY)
        Me.Panel1.Controls.Add(Me.lbl_coordPTX)
        Me.Panel1.Controls.Add(Me.lbl_EccTrasv)
        Me.Panel1.Controls.Add(Me.lbl_Pressione)
        Me.Panel1.Controls.Add(Me.lbl_Temp)
        Me.Panel1.Controls.Add(Me.lbl_DTmedia)
        Me.Panel1.Controls.Add(Me.lbl_LVmedia)
        Me.Panel1.Controls.Add(Me.lbl_LOmedia)
        Me.Panel1.Controls.Add(Me.lbl_codicePunto)
        Me.Panel1.Controls.Add(Me.lbl_infoPunto)
        Me.Panel1.Controls.Add(Me.lbl_altezzaStrumento)
        Me.Panel1.Controls.Add(Me.lbl_nomePunto)
        Me.Panel1.Location = New System.Drawing.Point(5, 5)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Padding = New System.Windows.Forms.Padding(5)
        Me.Panel1.Size = New System.Drawing.Size(180, 418)
        Me.Panel1.TabIndex = 157
        '
        'lbl_nomStaz
        '
        Me.lbl_nomStaz.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_nomStaz.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_nomStaz.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_nomStaz.Location = New System.Drawing.Point(10, 393)
        Me.lbl_nomStaz.Name = "lbl_nomStaz"
        Me.lbl_nomStaz.Size = New System.Drawing.Size(162, 20)
        Me.lbl_nomStaz.TabIndex = 163
        Me.lbl_nomStaz.Text = "Nome stazione"
        Me.lbl_nomStaz.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_TipoPunto
        '
        Me.lbl_TipoPunto.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_TipoPunto.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_TipoPunto.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_TipoPunto.Location = New System.Drawing.Point(10, 369)
        Me.lbl_TipoPunto.Name = "lbl_TipoPunto"
        Me.lbl_TipoPunto.Size = New System.Drawing.Size(162, 20)
        Me.lbl_TipoPunto.TabIndex = 162
        Me.lbl_TipoPunto.Text = "Tipo punto"
        Me.lbl_TipoPunto.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_costPrisma
        '
        Me.lbl_costPrisma.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_costPrisma.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_costPrisma.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_costPrisma.Location = New System.Drawing.Point(10, 345)
        Me.lbl_costPrisma.Name = "lbl_costPrisma"
        Me.lbl_costPrisma.Size = New System.Drawing.Size(162, 20)
        Me.lbl_costPrisma.TabIndex = 161
        Me.lbl_costPrisma.Text = "Costante prisma"
        Me.lbl_costPrisma.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_EccOrizz
        '
        Me.lbl_EccOrizz.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_EccOrizz.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_EccOrizz.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_EccOrizz.Location = New System.Drawing.Point(10, 321)
        Me.lbl_EccOrizz.Name = "lbl_EccOrizz"
        Me.lbl_EccOrizz.Size = New System.Drawing.Size(162, 20)
        Me.lbl_EccOrizz.TabIndex = 160
        Me.lbl_EccOrizz.Text = "Ecc. orizzontale"
        Me.lbl_EccOrizz.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_coordPTZ
        '
        Me.lbl_coordPTZ.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_coordPTZ.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_coordPTZ.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_coordPTZ.Location = New System.Drawing.Point(10, 225)
        Me.lbl_coordPTZ.Name = "lbl_coordPTZ"
        Me.lbl_coordPTZ.Size = New System.Drawing.Size(162, 20)
        Me.lbl_coordPTZ.TabIndex = 159
        Me.lbl_coordPTZ.Text = "Coordinata Z"
        Me.lbl_coordPTZ.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_coordPTY
        '
        Me.lbl_coordPTY.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_coordPTY.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_coordPTY.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_coordPTY.Location = New System.Drawing.Point(10, 201)
        Me.lbl_coordPTY.Name = "lbl_coordPTY"
        Me.lbl_coordPTY.Size = New System.Drawing.Size(162, 20)
        Me.lbl_coordPTY.TabIndex = 158
        Me.lbl_coordPTY.Text = "Coordinata Y"
        Me.lbl_coordPTY.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_coordPTX
        '
        Me.lbl_coordPTX.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_coordPTX.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_coordPTX.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_coordPTX.Location = New System.Drawing.Point(10, 177)
        Me.lbl_coordPTX.Name = "lbl_coordPTX"
        Me.lbl_coordPTX.Size = New System.Drawing.Size(162, 20)
        Me.lbl_coordPTX.TabIndex = 157
        Me.lbl_coordPTX.Text = "Coordinata X"
        Me.lbl_coordPTX.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_EccTrasv
        '
        Me.lbl_EccTrasv.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_EccTrasv.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_EccTrasv.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_EccTrasv.Location = New System.Drawing.Point(10, 297)
        Me.lbl_EccTrasv.Name = "lbl_EccTrasv"
        Me.lbl_EccTrasv.Size = New System.Drawing.Size(162, 20)
        Me.lbl_EccTrasv.TabIndex = 156
        Me.lbl_EccTrasv.Text = "Ecc. trasversale"
        Me.lbl_EccTrasv.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_Pressione
        '
        Me.lbl_Pressione.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_Pressione.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_Pressione.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_Pressione.Location = New System.Drawing.Point(10, 273)
        Me.lbl_Pressione.Name = "lbl_Pressione"
        Me.lbl_Pressione.Size = New System.Drawing.Size(162, 20)
        Me.lbl_Pressione.TabIndex = 155
        Me.lbl_Pressione.Text = "Pressione"
        Me.lbl_Pressione.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_Temp
        '
        Me.lbl_Temp.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_Temp.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_Temp.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_Temp.Location = New System.Drawing.Point(10, 249)
        Me.lbl_Temp.Name = "lbl_Temp"
        Me.lbl_Temp.Size = New System.Drawing.Size(162, 20)
        Me.lbl_Temp.TabIndex = 154
        Me.lbl_Temp.Text = "Temperatura"
        Me.lbl_Temp.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_DTmedia
        '
        Me.lbl_DTmedia.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_DTmedia.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_DTmedia.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_DTmedia.Location = New System.Drawing.Point(10, 153)
        Me.lbl_DTmedia.Name = "lbl_DTmedia"
        Me.lbl_DTmedia.Size = New System.Drawing.Size(162, 20)
        Me.lbl_DTmedia.TabIndex = 153
        Me.lbl_DTmedia.Text = "Distanza media"
        Me.lbl_DTmedia.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_LVmedia
        '
        Me.lbl_LVmedia.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_LVmedia.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_LVmedia.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_LVmedia.Location = New System.Drawing.Point(10, 129)
        Me.lbl_LVmedia.Name = "lbl_LVmedia"
        Me.lbl_LVmedia.Size = New System.Drawing.Size(162, 20)
        Me.lbl_LVmedia.TabIndex = 152
        Me.lbl_LVmedia.Text = "Lett. vert. media"
        Me.lbl_LVmedia.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_LOmedia
        '
        Me.lbl_LOmedia.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_LOmedia.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_LOmedia.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_LOmedia.Location = New System.Drawing.Point(10, 105)
        Me.lbl_LOmedia.Name = "lbl_LOmedia"
        Me.lbl_LOmedia.Size = New System.Drawing.Size(162, 20)
        Me.lbl_LOmedia.TabIndex = 151
        Me.lbl_LOmedia.Text = "Lett. orizz. media"
        Me.lbl_LOmedia.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_codicePunto
        '
        Me.lbl_codicePunto.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_codicePunto.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_codicePunto.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_codicePunto.Location = New System.Drawing.Point(10, 81)
        Me.lbl_codicePunto.Name = "lbl_codicePunto"
        Me.lbl_codicePunto.Size = New System.Drawing.Size(162, 20)
        Me.lbl_codicePunto.TabIndex = 150
        Me.lbl_codicePunto.Text = "Codice"
        Me.lbl_codicePunto.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_infoPunto
        '
        Me.lbl_infoPunto.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_infoPunto.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_infoPunto.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_infoPunto.Location = New System.Drawing.Point(10, 57)
        Me.lbl_infoPunto.Name = "lbl_infoPunto"
        Me.lbl_infoPunto.Size = New System.Drawing.Size(162, 20)
        Me.lbl_infoPunto.TabIndex = 149
        Me.lbl_infoPunto.Text = "Informazione"
        Me.lbl_infoPunto.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_altezzaStrumento
        '
        Me.lbl_altezzaStrumento.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_altezzaStrumento.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_altezzaStrumento.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_altezzaStrumento.Location = New System.Drawing.Point(10, 33)
        Me.lbl_altezzaStrumento.Name = "lbl_altezzaStrumento"
        Me.lbl_altezzaStrumento.Size = New System.Drawing.Size(162, 20)
        Me.lbl_altezzaStrumento.TabIndex = 148
        Me.lbl_altezzaStrumento.Text = "Altezza strumento"
        Me.lbl_altezzaStrumento.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_nomePunto
        '
        Me.lbl_nomePunto.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_nomePunto.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_nomePunto.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_nomePunto.Location = New System.Drawing.Point(10, 9)
        Me.lbl_nomePunto.Name = "lbl_nomePunto"
        Me.lbl_nomePunto.Size = New System.Drawing.Size(162, 20)
        Me.lbl_nomePunto.TabIndex = 147
        Me.lbl_nomePunto.Text = "Nome del punto"
        Me.lbl_nomePunto.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btn_annulla
        '
        Me.btn_annulla.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btn_annulla.Image = CType(resources.GetObject("btn_annulla.Image"), System.Drawing.Image)
        Me.btn_annulla.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_annulla.Location = New System.Drawing.Point(344, 651)
        Me.btn_annulla.Name = "btn_annulla"
        Me.btn_annulla.Size = New System.Drawing.Size(120, 40)
        Me.btn_annulla.TabIndex = 57
        Me.btn_annulla.Text = "&Annulla"
        Me.btn_annulla.UseVisualStyleBackColor = True
        '
        'btn_sel
        '
        Me.btn_sel.Image = CType(resources.GetObject("btn_sel.Image"), System.Drawing.Image)
        Me.btn_sel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_sel.Location = New System.Drawing.Point(218, 651)
        Me.btn_sel.Name = "btn_sel"
        Me.btn_sel.Size = New System.Drawing.Size(120, 40)
        Me.btn_sel.TabIndex = 56
        Me.btn_sel.Text = "&Conferma"
        Me.btn_sel.UseVisualStyleBackColor = True
        '
        'Frm_propPuntoLibretto
        '
        Me.AcceptButton = Me.btn_sel
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.CancelButton = Me.btn_annulla
        Me.ClientSize = New System.Drawing.Size(783, 712)
        Me.ControlBox = False
        Me.Controls.Add(Me.PanProp1)
        Me.Controls.Add(Me.btn_sel)
        Me.Controls.Add(Me.PanelCont)
        Me.Controls.Add(Me.btn_annulla)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Frm_propPuntoLibretto"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Proprietà punto GPS"
        Me.PanelCont.ResumeLayout(False)
        Me.PanelCont.PerformLayout()
        Me.PanProp.ResumeLayout(False)
        Me.PanProp.PerformLayout()
        CType(Me.pct_infoStazione, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanProp1.ResumeLayout(False)
        Me.PanProp1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        CType(Me.pct_infopunto, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PanelCont As System.Windows.Forms.Panel
    Friend WithEvents PanProp As System.Windows.Forms.Panel
    Friend WithEvents lbl_info As System.Windows.Forms.Label
    Friend WithEvents txt_coordZstaz As System.Windows.Forms.TextBox
    Friend WithEvents lbl_HStazione As System.Windows.Forms.Label
    Friend WithEvents txt_hStazione As System.Windows.Forms.TextBox
    Friend WithEvents btn_annulla As System.Windows.Forms.Button
    Friend WithEvents btn_sel As System.Windows.Forms.Button
    Friend WithEvents lbl_Ycoord As System.Windows.Forms.Label
    Friend WithEvents txt_coordXstaz As System.Windows.Forms.TextBox
    Friend WithEvents lbl_Xcoord As System.Windows.Forms.Label
    Friend WithEvents txt_codicestaz As System.Windows.Forms.TextBox
    Friend WithEvents lbl_codice As System.Windows.Forms.Label
    Friend WithEvents txt_infostazione As System.Windows.Forms.TextBox
    Friend WithEvents txt_tipoStaz As System.Windows.Forms.TextBox
    Friend WithEvents lbl_NomeStazione As System.Windows.Forms.Label
    Friend WithEvents txt_nomStazione As System.Windows.Forms.TextBox
    Friend WithEvents lbl_Zcoord As System.Windows.Forms.Label
    Friend WithEvents txt_coordYstaz As System.Windows.Forms.TextBox
    Friend WithEvents lvl_tipoStazione As System.Windows.Forms.Label
    Friend WithEvents PanProp1 As System.Windows.Forms.Panel
    Friend WithEvents txt_codicePunto As System.Windows.Forms.TextBox
    Friend WithEvents txt_infoPunto As System.Windows.Forms.TextBox
    Friend WithEvents txt_altezzaStrumento As System.Windows.Forms.TextBox
    Friend WithEvents txt_nomePunto As System.Windows.Forms.TextBox
    Friend WithEvents txt_LVmedia As System.Windows.Forms.TextBox
    Friend WithEvents txt_LOmedia As System.Windows.Forms.TextBox
    Friend WithEvents txt_Dtmedia As System.Windows.Forms.TextBox
    Friend WithEvents txt_nomStaz As System.Windows.Forms.TextBox
    Friend WithEvents txt_PTtipo As System.Windows.Forms.TextBox
    Friend WithEvents txt_costPrism As System.Windows.Forms.TextBox
    Friend WithEvents txt_eccOrizz As System.Windows.Forms.TextBox
    Friend WithEvents txt_eccTras As System.Windows.Forms.TextBox
    Friend WithEvents txt_press As System.Windows.Forms.TextBox
    Friend WithEvents txt_temp As System.Windows.Forms.TextBox
    Friend WithEvents txt_coordZ As System.Windows.Forms.TextBox
    Friend WithEvents txt_coordY As System.Windows.Forms.TextBox
    Friend WithEvents txt_coordx As System.Windows.Forms.TextBox
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents lbl_nomStaz As System.Windows.Forms.Label
    Friend WithEvents lbl_TipoPunto As System.Windows.Forms.Label
    Friend WithEvents lbl_costPrisma As System.Windows.Forms.Label
    Friend WithEvents lbl_EccOrizz As System.Windows.Forms.Label
    Friend WithEvents lbl_coordPTZ As System.Windows.Forms.Label
    Friend WithEvents lbl_coordPTY As System.Windows.Forms.Label
    Friend WithEvents lbl_coordPTX As System.Windows.Forms.Label
    Friend WithEvents lbl_EccTrasv As System.Windows.Forms.Label
    Friend WithEvents lbl_Pressione As System.Windows.Forms.Label
    Friend WithEvents lbl_Temp As System.Windows.Forms.Label
    Friend WithEvents lbl_DTmedia As System.Windows.Forms.Label
    Friend WithEvents lbl_LVmedia As System.Windows.Forms.Label
    Friend WithEvents lbl_LOmedia As System.Windows.Forms.Label
    Friend WithEvents lbl_codicePunto As System.Windows.Forms.Label
    Friend WithEvents lbl_infoPunto As System.Windows.Forms.Label
    Friend WithEvents lbl_altezzaStrumento As System.Windows.Forms.Label
    Friend WithEvents lbl_nomePunto As System.Windows.Forms.Label
    Friend WithEvents pct_infoStazione As System.Windows.Forms.PictureBox
    Friend WithEvents pct_infopunto As System.Windows.Forms.PictureBox
End Class

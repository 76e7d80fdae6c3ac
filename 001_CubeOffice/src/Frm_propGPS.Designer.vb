<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Frm_propGPS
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_propGPS))
        Me.PanelCont = New System.Windows.Forms.Panel()
        Me.PanProp = New System.Windows.Forms.Panel()
        Me.pct_infoPunto = New System.Windows.Forms.PictureBox()
        Me.txt_informazione = New System.Windows.Forms.TextBox()
        Me.lst_Angle = New System.Windows.Forms.ComboBox()
        Me.lst_tipoH = New System.Windows.Forms.ComboBox()
        Me.txt_distanzafase = New System.Windows.Forms.TextBox()
        Me.lvl_distanzafase = New System.Windows.Forms.Label()
        Me.txt_distanza = New System.Windows.Forms.TextBox()
        Me.lbl_distanza = New System.Windows.Forms.Label()
        Me.txt_gcz = New System.Windows.Forms.TextBox()
        Me.lbl_Gcz = New System.Windows.Forms.Label()
        Me.txt_gcy = New System.Windows.Forms.TextBox()
        Me.lbl_gcy = New System.Windows.Forms.Label()
        Me.txt_gcx = New System.Windows.Forms.TextBox()
        Me.lbl_gcx = New System.Windows.Forms.Label()
        Me.txt_Base = New System.Windows.Forms.TextBox()
        Me.lbl_Base = New System.Windows.Forms.Label()
        Me.txt_DeltaQbolla = New System.Windows.Forms.TextBox()
        Me.lbl_DeltaQbolla = New System.Windows.Forms.Label()
        Me.txt_DeltaNordBolla = New System.Windows.Forms.TextBox()
        Me.lbl_DeltaNordBolla = New System.Windows.Forms.Label()
        Me.txt_DeltaEstBolla = New System.Windows.Forms.TextBox()
        Me.lbl_spostaEst = New System.Windows.Forms.Label()
        Me.lbl_Strumento = New System.Windows.Forms.Label()
        Me.txt_strumento = New System.Windows.Forms.TextBox()
        Me.txt_AltezzaAntenna = New System.Windows.Forms.TextBox()
        Me.lbl_Hantenna = New System.Windows.Forms.Label()
        Me.txt_endsecpnds = New System.Windows.Forms.TextBox()
        Me.lbl_endseconds = New System.Windows.Forms.Label()
        Me.txt_endweek = New System.Windows.Forms.TextBox()
        Me.lbl_endweek = New System.Windows.Forms.Label()
        Me.txt_startseconds = New System.Windows.Forms.TextBox()
        Me.lbl_startSeconds = New System.Windows.Forms.Label()
        Me.txt_startweek = New System.Windows.Forms.TextBox()
        Me.lbl_startweek = New System.Windows.Forms.Label()
        Me.txt_LocalTime = New System.Windows.Forms.TextBox()
        Me.lbl_localtime = New System.Windows.Forms.Label()
        Me.txt_covarianza = New System.Windows.Forms.TextBox()
        Me.lbl_covarianza = New System.Windows.Forms.Label()
        Me.txt_Gdop = New System.Windows.Forms.TextBox()
        Me.lbl_Gdop = New System.Windows.Forms.Label()
        Me.txt_Tdop = New System.Windows.Forms.TextBox()
        Me.lbl_Tdop = New System.Windows.Forms.Label()
        Me.txt_Hdop = New System.Windows.Forms.TextBox()
        Me.lbl_Hdop = New System.Windows.Forms.Label()
        Me.txt_vrms = New System.Windows.Forms.TextBox()
        Me.lbl_vrms = New System.Windows.Forms.Label()
        Me.lbl_Altitudine = New System.Windows.Forms.Label()
        Me.txt_Altitudine = New System.Windows.Forms.TextBox()
        Me.lbl_longitudine = New System.Windows.Forms.Label()
        Me.txt_Longitudine = New System.Windows.Forms.TextBox()
        Me.lbl_latitudine = New System.Windows.Forms.Label()
        Me.txt_latitudine = New System.Windows.Forms.TextBox()
        Me.txt_Status = New System.Windows.Forms.TextBox()
        Me.lbl_DataBasetx = New System.Windows.Forms.Label()
        Me.lbl_DataBase = New System.Windows.Forms.Label()
        Me.txt_Vdop = New System.Windows.Forms.TextBox()
        Me.txt_Pdop = New System.Windows.Forms.TextBox()
        Me.lbl_Vdop = New System.Windows.Forms.Label()
        Me.lbl_Pdop = New System.Windows.Forms.Label()
        Me.lbl_status = New System.Windows.Forms.Label()
        Me.lbl_descrizione = New System.Windows.Forms.Label()
        Me.txt_coord_z = New System.Windows.Forms.TextBox()
        Me.lbl_coordx = New System.Windows.Forms.Label()
        Me.lbl_sat = New System.Windows.Forms.Label()
        Me.txt_satelliti = New System.Windows.Forms.TextBox()
        Me.lbl_coordz = New System.Windows.Forms.Label()
        Me.txt_hrms = New System.Windows.Forms.TextBox()
        Me.lbll_epoche = New System.Windows.Forms.Label()
        Me.lbl_hrms = New System.Windows.Forms.Label()
        Me.txt_coord_y = New System.Windows.Forms.TextBox()
        Me.txt_coord_x = New System.Windows.Forms.TextBox()
        Me.lbl_nome_pto = New System.Windows.Forms.Label()
        Me.txt_nome_punto = New System.Windows.Forms.TextBox()
        Me.lbl_coordy = New System.Windows.Forms.Label()
        Me.txt_epoche = New System.Windows.Forms.TextBox()
        Me.btn_annulla = New System.Windows.Forms.Button()
        Me.btn_sel = New System.Windows.Forms.Button()
        Me.LabelIdJ = New System.Windows.Forms.Label()
        Me.LabelIdK = New System.Windows.Forms.Label()
        Me.PanProp1 = New System.Windows.Forms.Panel()
        Me.txt_squadro = New System.Windows.Forms.TextBox()
        Me.lbl_squadro = New System.Windows.Forms.Label()
        Me.txt_angolo = New System.Windows.Forms.TextBox()
        Me.lbl_angolo = New System.Windows.Forms.Label()
        Me.txt_d2 = New System.Windows.Forms.TextBox()
        Me.lbl_d2 = New System.Windows.Forms.Label()
        Me.txt_Pn2 = New System.Windows.Forms.TextBox()
        Me.lbl_Pn2 = New System.Windows.Forms.Label()
        Me.txt_d1 = New System.Windows.Forms.TextBox()
        Me.lbl_d1 = New System.Windows.Forms.Label()
        Me.txt_pn1 = New System.Windows.Forms.TextBox()
        Me.lbl_Pn1 = New System.Windows.Forms.Label()
        Me.PanelCont.SuspendLayout()
        Me.PanProp.SuspendLayout()
        CType(Me.pct_infoPunto, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanProp1.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelCont
        '
        Me.PanelCont.AutoScroll = True
        Me.PanelCont.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.PanelCont.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelCont.Controls.Add(Me.PanProp)
        Me.PanelCont.Location = New System.Drawing.Point(2, 5)
        Me.PanelCont.Name = "PanelCont"
        Me.PanelCont.Size = New System.Drawing.Size(482, 603)
        Me.PanelCont.TabIndex = 55
        '
        'PanProp
        '
        Me.PanProp.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.PanProp.Controls.Add(Me.pct_infoPunto)
        Me.PanProp.Controls.Add(Me.txt_informazione)
        Me.PanProp.Controls.Add(Me.lst_Angle)
        Me.PanProp.Controls.Add(Me.lst_tipoH)
        Me.PanProp.Controls.Add(Me.txt_distanzafase)
        Me.PanProp.Controls.Add(Me.lvl_distanzafase)
        Me.PanProp.Controls.Add(Me.txt_distanza)
        Me.PanProp.Controls.Add(Me.lbl_distanza)
        Me.PanProp.Controls.Add(Me.txt_gcz)
        Me.PanProp.Controls.Add(Me.lbl_Gcz)
        Me.PanProp.Controls.Add(Me.txt_gcy)
        Me.PanProp.Controls.Add(Me.lbl_gcy)
        Me.PanProp.Controls.Add(Me.txt_gcx)
        Me.PanProp.Controls.Add(Me.lbl_gcx)
        Me.PanProp.Controls.Add(Me.txt_Base)
        Me.PanProp.Controls.Add(Me.lbl_Base)
        Me.PanProp.Controls.Add(Me.txt_DeltaQbolla)
        Me.PanProp.Controls.Add(Me.lbl_DeltaQbolla)
        Me.PanProp.Controls.Add(Me.txt_DeltaNordBolla)
        Me.PanProp.Controls.Add(Me.lbl_DeltaNordBolla)
        Me.PanProp.Controls.Add(Me.txt_DeltaEstBolla)
        Me.PanProp.Controls.Add(Me.lbl_spostaEst)
        Me.PanProp.Controls.Add(Me.lbl_Strumento)
        Me.PanProp.Controls.Add(Me.txt_strumento)
        Me.PanProp.Controls.Add(Me.txt_AltezzaAntenna)
        Me.PanProp.Controls.Add(Me.lbl_Hantenna)
        Me.PanProp.Controls.Add(Me.txt_endsecpnds)
        Me.PanProp.Controls.Add(Me.lbl_endseconds)
        Me.PanProp.Controls.Add(Me.txt_endweek)
        Me.PanProp.Controls.Add(Me.lbl_endweek)
        Me.PanProp.Controls.Add(Me.txt_startseconds)
        Me.PanProp.Controls.Add(Me.lbl_startSeconds)
        Me.PanProp.Controls.Add(Me.txt_startweek)
        Me.PanProp.Controls.Add(Me.lbl_startweek)
        Me.PanProp.Controls.Add(Me.txt_LocalTime)
        Me.PanProp.Controls.Add(Me.lbl_localtime)
        Me.PanProp.Controls.Add(Me.txt_covarianza)
        Me.PanProp.Controls.Add(Me.lbl_covarianza)
        Me.PanProp.Controls.Add(Me.txt_Gdop)
        Me.PanProp.Controls.Add(Me.lbl_Gdop)
        Me.PanProp.Controls.Add(Me.txt_Tdop)
        Me.PanProp.Controls.Add(Me.lbl_Tdop)
        Me.PanProp.Controls.Add(Me.txt_Hdop)
        Me.PanProp.Controls.Add(Me.lbl_Hdop)
        Me.PanProp.Controls.Add(Me.txt_vrms)
        Me.PanProp.Controls.Add(Me.lbl_vrms)
        Me.PanProp.Controls.Add(Me.lbl_Altitudine)
        Me.PanProp.Controls.Add(Me.txt_Altitudine)
        Me.PanProp.Controls.Add(Me.lbl_longitudine)
        Me.PanProp.Controls.Add(Me.txt_Longitudine)
        Me.PanProp.Controls.Add(Me.lbl_latitudine)
        Me.PanProp.Controls.Add(Me.txt_latitudine)
        Me.PanProp.Controls.Add(Me.txt_Status)
        Me.PanProp.Controls.Add(Me.lbl_DataBasetx)
        Me.PanProp.Controls.Add(Me.lbl_DataBase)
        Me.PanProp.Controls.Add(Me.txt_Vdop)
        Me.PanProp.Controls.Add(Me.txt_Pdop)
        Me.PanProp.Controls.Add(Me.lbl_Vdop)
        Me.PanProp.Controls.Add(Me.lbl_Pdop)
        Me.PanProp.Controls.Add(Me.lbl_status)
        Me.PanProp.Controls.Add(Me.lbl_descrizione)
        Me.PanProp.Controls.Add(Me.txt_coord_z)
        Me.PanProp.Controls.Add(Me.lbl_coordx)
        Me.PanProp.Controls.Add(Me.lbl_sat)
        Me.PanProp.Controls.Add(Me.txt_satelliti)
        Me.PanProp.Controls.Add(Me.lbl_coordz)
        Me.PanProp.Controls.Add(Me.txt_hrms)
        Me.PanProp.Controls.Add(Me.lbll_epoche)
        Me.PanProp.Controls.Add(Me.lbl_hrms)
        Me.PanProp.Controls.Add(Me.txt_coord_y)
        Me.PanProp.Controls.Add(Me.txt_coord_x)
        Me.PanProp.Controls.Add(Me.lbl_nome_pto)
        Me.PanProp.Controls.Add(Me.txt_nome_punto)
        Me.PanProp.Controls.Add(Me.lbl_coordy)
        Me.PanProp.Controls.Add(Me.txt_epoche)
        Me.PanProp.Location = New System.Drawing.Point(3, 12)
        Me.PanProp.Name = "PanProp"
        Me.PanProp.Size = New System.Drawing.Size(456, 873)
        Me.PanProp.TabIndex = 49
        '
        'pct_infoPunto
        '
        Me.pct_infoPunto.Image = CType(resources.GetObject("pct_infoPunto.Image"), System.Drawing.Image)
        Me.pct_infoPunto.Location = New System.Drawing.Point(423, 47)
        Me.pct_infoPunto.Name = "pct_infoPunto"
        Me.pct_infoPunto.Size = New System.Drawing.Size(28, 28)
        Me.pct_infoPunto.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pct_infoPunto.TabIndex = 322
        Me.pct_infoPunto.TabStop = False
        '
        'txt_informazione
        '
        Me.txt_informazione.Location = New System.Drawing.Point(169, 51)
        Me.txt_informazione.Name = "txt_informazione"
        Me.txt_informazione.Size = New System.Drawing.Size(254, 20)
        Me.txt_informazione.TabIndex = 123
        '
        'lst_Angle
        '
        Me.lst_Angle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lst_Angle.FormattingEnabled = True
        Me.lst_Angle.Location = New System.Drawing.Point(344, 75)
        Me.lst_Angle.Name = "lst_Angle"
        Me.lst_Angle.Size = New System.Drawing.Size(109, 21)
        Me.lst_Angle.TabIndex = 122
        '
        'lst_tipoH
        '
        Me.lst_tipoH.Enabled = False
        Me.lst_tipoH.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lst_tipoH.FormattingEnabled = True
        Me.lst_tipoH.Location = New System.Drawing.Point(344, 220)
        Me.lst_tipoH.Name = "lst_tipoH"
        Me.lst_tipoH.Size = New System.Drawing.Size(109, 21)
        Me.lst_tipoH.TabIndex = 121
        Me.lst_tipoH.Text = "Vertical"
        '
        'txt_distanzafase
        '
        Me.txt_distanzafase.Location = New System.Drawing.Point(169, 244)
        Me.txt_distanzafase.Name = "txt_distanzafase"
        Me.txt_distanzafase.ReadOnly = True
        Me.txt_distanzafase.Size = New System.Drawing.Size(284, 20)
        Me.txt_distanzafase.TabIndex = 120
        '
        'lvl_distanzafase
        '
        Me.lvl_distanzafase.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lvl_distanzafase.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lvl_distanzafase.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lvl_distanzafase.Location = New System.Drawing.Point(3, 245)
        Me.lvl_distanzafase.Name = "lvl_distanzafase"
        Me.lvl_distanzafase.Size = New System.Drawing.Size(160, 18)
        Me.lvl_distanzafase.TabIndex = 119
        Me.lvl_distanzafase.Text = "Distanza di fase"
        Me.lvl_distanzafase.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txt_distanza
        '
        Me.txt_distanza.AcceptsReturn = True
        Me.txt_distanza.Location = New System.Drawing.Point(169, 820)
        Me.txt_distanza.Name = "txt_distanza"
        Me.txt_distanza.ReadOnly = True
        Me.txt_distanza.Size = New System.Drawing.Size(284, 20)
        Me.txt_distanza.TabIndex = 118
        '
        'lbl_distanza
        '
        Me.lbl_distanza.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_distanza.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_distanza.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_distanza.Location = New System.Drawing.Point(3, 821)
        Me.lbl_distanza.Name = "lbl_distanza"
        Me.lbl_distanza.Size = New System.Drawing.Size(160, 18)
        Me.lbl_distanza.TabIndex = 117
        Me.lbl_distanza.Text = "Distanza"
        Me.lbl_distanza.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txt_gcz
        '
        Me.txt_gcz.AcceptsReturn = True
        Me.txt_gcz.Location = New System.Drawing.Point(169, 796)
        Me.txt_gcz.Name = "txt_gcz"
        Me.txt_gcz.ReadOnly = True
        Me.txt_gcz.Size = New System.Drawing.Size(284, 20)
        Me.txt_gcz.TabIndex = 116
        '
        'lbl_Gcz
        '
        Me.lbl_Gcz.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_Gcz.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_Gcz.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_Gcz.Location = New System.Drawing.Point(3, 797)
        Me.lbl_Gcz.Name = "lbl_Gcz"
        Me.lbl_Gcz.Size = New System.Drawing.Size(160, 18)
        Me.lbl_Gcz.TabIndex = 115
        Me.lbl_Gcz.Text = "Geocentrica Z"
        Me.lbl_Gcz.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txt_gcy
        '
        Me.txt_gcy.Location = New System.Drawing.Point(169, 772)
        Me.txt_gcy.Name = "txt_gcy"
        Me.txt_gcy.ReadOnly = True
        Me.txt_gcy.Size = New System.Drawing.Size(284, 20)
        Me.txt_gcy.TabIndex = 114
        '
        'lbl_gcy
        '
        Me.lbl_gcy.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_gcy.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_gcy.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_gcy.Location = New System.Drawing.Point(3, 773)
        Me.lbl_gcy.Name = "lbl_gcy"
        Me.lbl_gcy.Size = New System.Drawing.Size(160, 18)
        Me.lbl_gcy.TabIndex = 113
        Me.lbl_gcy.Text = "Geocentrica Y"
        Me.lbl_gcy.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txt_gcx
        '
        Me.txt_gcx.Location = New System.Drawing.Point(169, 748)
        Me.txt_gcx.Name = "txt_gcx"
        Me.txt_gcx.ReadOnly = True
        Me.txt_gcx.Size = New System.Drawing.Size(284, 20)
        Me.txt_gcx.TabIndex = 112
        '
        'lbl_gcx
        '
        Me.lbl_gcx.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_gcx.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_gcx.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_gcx.Location = New System.Drawing.Point(3, 749)
        Me.lbl_gcx.Name = "lbl_gcx"
        Me.lbl_gcx.Size = New System.Drawing.Size(160, 18)
        Me.lbl_gcx.TabIndex = 111
        Me.lbl_gcx.Text = "Geocentrica X"
        Me.lbl_gcx.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txt_Base
        '
        Me.txt_Base.Location = New System.Drawing.Point(169, 724)
        Me.txt_Base.Name = "txt_Base"
        Me.txt_Base.ReadOnly = True
        Me.txt_Base.Size = New System.Drawing.Size(284, 20)
        Me.txt_Base.TabIndex = 110
        '
        'lbl_Base
        '
        Me.lbl_Base.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_Base.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_Base.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_Base.Location = New System.Drawing.Point(3, 725)
        Me.lbl_Base.Name = "lbl_Base"
        Me.lbl_Base.Size = New System.Drawing.Size(160, 18)
        Me.lbl_Base.TabIndex = 109
        Me.lbl_Base.Text = "Nome Base"
        Me.lbl_Base.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txt_DeltaQbolla
        '
        Me.txt_DeltaQbolla.Location = New System.Drawing.Point(169, 700)
        Me.txt_DeltaQbolla.Name = "txt_DeltaQbolla"
        Me.txt_DeltaQbolla.ReadOnly = True
        Me.txt_DeltaQbolla.Size = New System.Drawing.Size(284, 20)
        Me.txt_DeltaQbolla.TabIndex = 108
        '
        'lbl_DeltaQbolla
        '
        Me.lbl_DeltaQbolla.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_DeltaQbolla.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_DeltaQbolla.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_DeltaQbolla.Location = New System.Drawing.Point(3, 701)
        Me.lbl_DeltaQbolla.Name = "lbl_DeltaQbolla"
        Me.lbl_DeltaQbolla.Size = New System.Drawing.Size(160, 18)
        Me.lbl_DeltaQbolla.TabIndex = 107
        Me.lbl_DeltaQbolla.Text = "Delta Quota bolla"
        Me.lbl_DeltaQbolla.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txt_DeltaNordBolla
        '
        Me.txt_DeltaNordBolla.Location = New System.Drawing.Point(169, 676)
        Me.txt_DeltaNordBolla.Name = "txt_DeltaNordBolla"
        Me.txt_DeltaNordBolla.ReadOnly = True
        Me.txt_DeltaNordBolla.Size = New System.Drawing.Size(284, 20)
        Me.txt_DeltaNordBolla.TabIndex = 106
        '
        'lbl_DeltaNordBolla
        '
        Me.lbl_DeltaNordBolla.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_DeltaNordBolla.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_DeltaNordBolla.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_DeltaNordBolla.Location = New System.Drawing.Point(3, 677)
        Me.lbl_DeltaNordBolla.Name = "lbl_DeltaNordBolla"
        Me.lbl_DeltaNordBolla.Size = New System.Drawing.Size(160, 18)
        Me.lbl_DeltaNordBolla.TabIndex = 105
        Me.lbl_DeltaNordBolla.Text = "Delta Nord bolla"
        Me.lbl_DeltaNordBolla.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txt_DeltaEstBolla
        '
        Me.txt_DeltaEstBolla.Location = New System.Drawing.Point(169, 652)
        Me.txt_DeltaEstBolla.Name = "txt_DeltaEstBolla"
        Me.txt_DeltaEstBolla.ReadOnly = True
        Me.txt_DeltaEstBolla.Size = New System.Drawing.Size(284, 20)
        Me.txt_DeltaEstBolla.TabIndex = 104
        '
        'lbl_spostaEst
        '
        Me.lbl_spostaEst.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_spostaEst.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_spostaEst.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_spostaEst.Location = New System.Drawing.Point(3, 653)
        Me.lbl_spostaEst.Name = "lbl_spostaEst"
        Me.lbl_spostaEst.Size = New System.Drawing.Size(160, 18)
        Me.lbl_spostaEst.TabIndex = 103
        Me.lbl_spostaEst.Text = "Delta Est bolla"
        Me.lbl_spostaEst.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_Strumento
        '
        Me.lbl_Strumento.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_Strumento.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_Strumento.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_Strumento.Location = New System.Drawing.Point(3, 4)
        Me.lbl_Strumento.Name = "lbl_Strumento"
        Me.lbl_Strumento.Size = New System.Drawing.Size(160, 18)
        Me.lbl_Strumento.TabIndex = 101
        Me.lbl_Strumento.Text = "Strumento"
        Me.lbl_Strumento.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txt_strumento
        '
        Me.txt_strumento.Location = New System.Drawing.Point(169, 3)
        Me.txt_strumento.Name = "txt_strumento"
        Me.txt_strumento.ReadOnly = True
        Me.txt_strumento.Size = New System.Drawing.Size(284, 20)
        Me.txt_strumento.TabIndex = 102
        '
        'txt_AltezzaAntenna
        '
        Me.txt_AltezzaAntenna.Location = New System.Drawing.Point(169, 220)
        Me.txt_AltezzaAntenna.Name = "txt_AltezzaAntenna"
        Me.txt_AltezzaAntenna.Size = New System.Drawing.Size(169, 20)
        Me.txt_AltezzaAntenna.TabIndex = 100
        '
        'lbl_Hantenna
        '
        Me.lbl_Hantenna.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_Hantenna.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_Hantenna.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_Hantenna.Location = New System.Drawing.Point(3, 221)
        Me.lbl_Hantenna.Name = "lbl_Hantenna"
        Me.lbl_Hantenna.Size = New System.Drawing.Size(160, 18)
        Me.lbl_Hantenna.TabIndex = 99
        Me.lbl_Hantenna.Text = "Altezza palina"
        Me.lbl_Hantenna.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txt_endsecpnds
        '
        Me.txt_endsecpnds.Location = New System.Drawing.Point(169, 628)
        Me.txt_endsecpnds.Name = "txt_endsecpnds"
        Me.txt_endsecpnds.ReadOnly = True
        Me.txt_endsecpnds.Size = New System.Drawing.Size(284, 20)
        Me.txt_endsecpnds.TabIndex = 98
        '
        'lbl_endseconds
        '
        Me.lbl_endseconds.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_endseconds.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_endseconds.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_endseconds.Location = New System.Drawing.Point(3, 629)
        Me.lbl_endseconds.Name = "lbl_endseconds"
        Me.lbl_endseconds.Size = New System.Drawing.Size(160, 18)
        Me.lbl_endseconds.TabIndex = 97
        Me.lbl_endseconds.Text = "Secondi arrivo"
        Me.lbl_endseconds.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txt_endweek
        '
        Me.txt_endweek.Location = New System.Drawing.Point(169, 604)
        Me.txt_endweek.Name = "txt_endweek"
        Me.txt_endweek.ReadOnly = True
        Me.txt_endweek.Size = New System.Drawing.Size(284, 20)
        Me.txt_endweek.TabIndex = 96
        '
        'lbl_endweek
        '
        Me.lbl_endweek.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_endweek.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_endweek.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_endweek.Location = New System.Drawing.Point(3, 605)
        Me.lbl_endweek.Name = "lbl_endweek"
        Me.lbl_endweek.Size = New System.Drawing.Size(160, 18)
        Me.lbl_endweek.TabIndex = 95
        Me.lbl_endweek.Text = "Settimana arrivo"
        Me.lbl_endweek.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txt_startseconds
        '
        Me.txt_startseconds.Location = New System.Drawing.Point(169, 580)
        Me.txt_startseconds.Name = "txt_startseconds"
        Me.txt_startseconds.ReadOnly = True
        Me.txt_startseconds.Size = New System.Drawing.Size(284, 20)
        Me.txt_startseconds.TabIndex = 94
        '
        'lbl_startSeconds
        '
        Me.lbl_startSeconds.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_startSeconds.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_startSeconds.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_startSeconds.Location = New System.Drawing.Point(3, 581)
        Me.lbl_startSeconds.Name = "lbl_startSeconds"
        Me.lbl_startSeconds.Size = New System.Drawing.Size(160, 18)
        Me.lbl_startSeconds.TabIndex = 93
        Me.lbl_startSeconds.Text = "Secondi partenza"
        Me.lbl_startSeconds.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txt_startweek
        '
        Me.txt_startweek.Location = New System.Drawing.Point(169, 556)
        Me.txt_startweek.Name = "txt_startweek"
        Me.txt_startweek.ReadOnly = True
        Me.txt_startweek.Size = New System.Drawing.Size(284, 20)
        Me.txt_startweek.TabIndex = 92
        '
        'lbl_startweek
        '
        Me.lbl_startweek.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_startweek.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_startweek.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_startweek.Location = New System.Drawing.Point(3, 557)
        Me.lbl_startweek.Name = "lbl_startweek"
        Me.lbl_startweek.Size = New System.Drawing.Size(160, 18)
        Me.lbl_startweek.TabIndex = 91
        Me.lbl_startweek.Text = "Settimana partenza"
        Me.lbl_startweek.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txt_LocalTime
        '
        Me.txt_LocalTime.Location = New System.Drawing.Point(169, 532)
        Me.txt_LocalTime.Name = "txt_LocalTime"
        Me.txt_LocalTime.Size = New System.Drawing.Size(284, 20)
        Me.txt_LocalTime.TabIndex = 90
        '
        'lbl_localtime
        '
        Me.lbl_localtime.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_localtime.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_localtime.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_localtime.Location = New System.Drawing.Point(3, 533)
        Me.lbl_localtime.Name = "lbl_localtime"
        Me.lbl_localtime.Size = New System.Drawing.Size(160, 18)
        Me.lbl_localtime.TabIndex = 89
        Me.lbl_localtime.Text = "Tempo locale"
        Me.lbl_localtime.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txt_covarianza
        '
        Me.txt_covarianza.Location = New System.Drawing.Point(169, 508)
        Me.txt_covarianza.Name = "txt_covarianza"
        Me.txt_covarianza.ReadOnly = True
        Me.txt_covarianza.Size = New System.Drawing.Size(284, 20)
        Me.txt_covarianza.TabIndex = 88
        '
        'lbl_covarianza
        '
        Me.lbl_covarianza.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_covarianza.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_covarianza.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_covarianza.Location = New System.Drawing.Point(3, 509)
        Me.lbl_covarianza.Name = "lbl_covarianza"
        Me.lbl_covarianza.Size = New System.Drawing.Size(160, 18)
        Me.lbl_covarianza.TabIndex = 87
        Me.lbl_covarianza.Text = "Covarianza"
        Me.lbl_covarianza.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txt_Gdop
        '
        Me.txt_Gdop.Location = New System.Drawing.Point(169, 484)
        Me.txt_Gdop.Name = "txt_Gdop"
        Me.txt_Gdop.ReadOnly = True
        Me.txt_Gdop.Size = New System.Drawing.Size(284, 20)
        Me.txt_Gdop.TabIndex = 86
        '
        'lbl_Gdop
        '
        Me.lbl_Gdop.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_Gdop.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_Gdop.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_Gdop.Location = New System.Drawing.Point(3, 484)
        Me.lbl_Gdop.Name = "lbl_Gdop"
        Me.lbl_Gdop.Size = New System.Drawing.Size(160, 18)
        Me.lbl_Gdop.TabIndex = 85
        Me.lbl_Gdop.Text = "GDOP"
        Me.lbl_Gdop.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txt_Tdop
        '
        Me.txt_Tdop.Location = New System.Drawing.Point(169, 460)
        Me.txt_Tdop.Name = "txt_Tdop"
        Me.txt_Tdop.ReadOnly = True
        Me.txt_Tdop.Size = New System.Drawing.Size(284, 20)
        Me.txt_Tdop.TabIndex = 84
        '
        'lbl_Tdop
        '
        Me.lbl_Tdop.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_Tdop.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_Tdop.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_Tdop.Location = New System.Drawing.Point(3, 460)
        Me.lbl_Tdop.Name = "lbl_Tdop"
        Me.lbl_Tdop.Size = New System.Drawing.Size(160, 18)
        Me.lbl_Tdop.TabIndex = 83
        Me.lbl_Tdop.Text = "TDOP"
        Me.lbl_Tdop.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txt_Hdop
        '
        Me.txt_Hdop.Location = New System.Drawing.Point(169, 412)
        Me.txt_Hdop.Name = "txt_Hdop"
        Me.txt_Hdop.ReadOnly = True
        Me.txt_Hdop.Size = New System.Drawing.Size(284, 20)
        Me.txt_Hdop.TabIndex = 82
        '
        'lbl_Hdop
        '
        Me.lbl_Hdop.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_Hdop.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_Hdop.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_Hdop.Location = New System.Drawing.Point(4, 413)
        Me.lbl_Hdop.Name = "lbl_Hdop"
        Me.lbl_Hdop.Size = New System.Drawing.Size(160, 18)
        Me.lbl_Hdop.TabIndex = 81
        Me.lbl_Hdop.Text = "HDOP"
        Me.lbl_Hdop.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txt_vrms
        '
        Me.txt_vrms.Location = New System.Drawing.Point(169, 291)
        Me.txt_vrms.Name = "txt_vrms"
        Me.txt_vrms.ReadOnly = True
        Me.txt_vrms.Size = New System.Drawing.Size(284, 20)
        Me.txt_vrms.TabIndex = 80
        '
        'lbl_vrms
        '
        Me.lbl_vrms.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_vrms.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_vrms.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_vrms.Location = New System.Drawing.Point(3, 293)
        Me.lbl_vrms.Name = "lbl_vrms"
        Me.lbl_vrms.Size = New System.Drawing.Size(160, 18)
        Me.lbl_vrms.TabIndex = 79
        Me.lbl_vrms.Text = "VRMS"
        Me.lbl_vrms.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_Altitudine
        '
        Me.lbl_Altitudine.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_Altitudine.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_Altitudine.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_Altitudine.Location = New System.Drawing.Point(2, 125)
        Me.lbl_Altitudine.Name = "lbl_Altitudine"
        Me.lbl_Altitudine.Size = New System.Drawing.Size(160, 18)
        Me.lbl_Altitudine.TabIndex = 77
        Me.lbl_Altitudine.Text = "Altitudine"
        Me.lbl_Altitudine.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txt_Altitudine
        '
        Me.txt_Altitudine.Location = New System.Drawing.Point(169, 124)
        Me.txt_Altitudine.Name = "txt_Altitudine"
        Me.txt_Altitudine.ReadOnly = True
        Me.txt_Altitudine.Size = New System.Drawing.Size(284, 20)
        Me.txt_Altitudine.TabIndex = 78
        '
        'lbl_longitudine
        '
        Me.lbl_longitudine.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_longitudine.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_longitudine.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_longitudine.Location = New System.Drawing.Point(2, 101)
        Me.lbl_longitudine.Name = "lbl_longitudine"
        Me.lbl_longitudine.Size = New System.Drawing.Size(160, 18)
        Me.lbl_longitudine.TabIndex = 75
        Me.lbl_longitudine.Text = "Longitudine"
        Me.lbl_longitudine.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txt_Longitudine
        '
        Me.txt_Longitudine.Location = New System.Drawing.Point(169, 100)
        Me.txt_Longitudine.Name = "txt_Longitudine"
        Me.txt_Longitudine.ReadOnly = True
        Me.txt_Longitudine.Size = New System.Drawing.Size(169, 20)
        Me.txt_Longitudine.TabIndex = 76
        '
        'lbl_latitudine
        '
        Me.lbl_latitudine.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_latitudine.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_latitudine.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_latitudine.Location = New System.Drawing.Point(3, 77)
        Me.lbl_latitudine.Name = "lbl_latitudine"
        Me.lbl_latitudine.Size = New System.Drawing.Size(160, 18)
        Me.lbl_latitudine.TabIndex = 73
        Me.lbl_latitudine.Text = "Latitudine"
        Me.lbl_latitudine.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txt_latitudine
        '
        Me.txt_latitudine.Location = New System.Drawing.Point(169, 76)
        Me.txt_latitudine.Name = "txt_latitudine"
        Me.txt_latitudine.ReadOnly = True
        Me.txt_latitudine.Size = New System.Drawing.Size(169, 20)
        Me.txt_latitudine.TabIndex = 74
        '
        'txt_Status
        '
        Me.txt_Status.Location = New System.Drawing.Point(169, 315)
        Me.txt_Status.Name = "txt_Status"
        Me.txt_Status.ReadOnly = True
        Me.txt_Status.Size = New System.Drawing.Size(284, 20)
        Me.txt_Status.TabIndex = 72
        '
        'lbl_DataBasetx
        '
        Me.lbl_DataBasetx.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_DataBasetx.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_DataBasetx.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.lbl_DataBasetx.Location = New System.Drawing.Point(170, 844)
        Me.lbl_DataBasetx.Name = "lbl_DataBasetx"
        Me.lbl_DataBasetx.Size = New System.Drawing.Size(283, 18)
        Me.lbl_DataBasetx.TabIndex = 71
        Me.lbl_DataBasetx.Text = "- - -"
        Me.lbl_DataBasetx.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_DataBase
        '
        Me.lbl_DataBase.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_DataBase.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_DataBase.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_DataBase.Location = New System.Drawing.Point(4, 845)
        Me.lbl_DataBase.Name = "lbl_DataBase"
        Me.lbl_DataBase.Size = New System.Drawing.Size(160, 18)
        Me.lbl_DataBase.TabIndex = 70
        Me.lbl_DataBase.Text = "Data Base"
        Me.lbl_DataBase.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txt_Vdop
        '
        Me.txt_Vdop.Location = New System.Drawing.Point(169, 436)
        Me.txt_Vdop.Name = "txt_Vdop"
        Me.txt_Vdop.ReadOnly = True
        Me.txt_Vdop.Size = New System.Drawing.Size(284, 20)
        Me.txt_Vdop.TabIndex = 67
        '
        'txt_Pdop
        '
        Me.txt_Pdop.Location = New System.Drawing.Point(169, 387)
        Me.txt_Pdop.Name = "txt_Pdop"
        Me.txt_Pdop.ReadOnly = True
        Me.txt_Pdop.Size = New System.Drawing.Size(284, 20)
        Me.txt_Pdop.TabIndex = 66
        '
        'lbl_Vdop
        '
        Me.lbl_Vdop.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_Vdop.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_Vdop.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_Vdop.Location = New System.Drawing.Point(3, 437)
        Me.lbl_Vdop.Name = "lbl_Vdop"
        Me.lbl_Vdop.Size = New System.Drawing.Size(160, 18)
        Me.lbl_Vdop.TabIndex = 65
        Me.lbl_Vdop.Text = "VDOP"
        Me.lbl_Vdop.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_Pdop
        '
        Me.lbl_Pdop.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_Pdop.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_Pdop.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_Pdop.Location = New System.Drawing.Point(3, 389)
        Me.lbl_Pdop.Name = "lbl_Pdop"
        Me.lbl_Pdop.Size = New System.Drawing.Size(160, 18)
        Me.lbl_Pdop.TabIndex = 64
        Me.lbl_Pdop.Text = "PDOP"
        Me.lbl_Pdop.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_status
        '
        Me.lbl_status.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_status.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_status.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_status.Location = New System.Drawing.Point(3, 318)
        Me.lbl_status.Name = "lbl_status"
        Me.lbl_status.Size = New System.Drawing.Size(160, 18)
        Me.lbl_status.TabIndex = 62
        Me.lbl_status.Text = "Stato"
        Me.lbl_status.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_descrizione
        '
        Me.lbl_descrizione.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_descrizione.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_descrizione.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_descrizione.Location = New System.Drawing.Point(3, 53)
        Me.lbl_descrizione.Name = "lbl_descrizione"
        Me.lbl_descrizione.Size = New System.Drawing.Size(160, 18)
        Me.lbl_descrizione.TabIndex = 60
        Me.lbl_descrizione.Text = "Informazione"
        Me.lbl_descrizione.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txt_coord_z
        '
        Me.txt_coord_z.Location = New System.Drawing.Point(169, 196)
        Me.txt_coord_z.Name = "txt_coord_z"
        Me.txt_coord_z.Size = New System.Drawing.Size(284, 20)
        Me.txt_coord_z.TabIndex = 59
        '
        'lbl_coordx
        '
        Me.lbl_coordx.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_coordx.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_coordx.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_coordx.Location = New System.Drawing.Point(3, 149)
        Me.lbl_coordx.Name = "lbl_coordx"
        Me.lbl_coordx.Size = New System.Drawing.Size(160, 18)
        Me.lbl_coordx.TabIndex = 55
        Me.lbl_coordx.Text = "Est"
        Me.lbl_coordx.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_sat
        '
        Me.lbl_sat.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_sat.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_sat.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_sat.Location = New System.Drawing.Point(3, 342)
        Me.lbl_sat.Name = "lbl_sat"
        Me.lbl_sat.Size = New System.Drawing.Size(160, 18)
        Me.lbl_sat.TabIndex = 53
        Me.lbl_sat.Text = "Satelliti visti"
        Me.lbl_sat.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txt_satelliti
        '
        Me.txt_satelliti.Location = New System.Drawing.Point(169, 339)
        Me.txt_satelliti.Name = "txt_satelliti"
        Me.txt_satelliti.ReadOnly = True
        Me.txt_satelliti.Size = New System.Drawing.Size(284, 20)
        Me.txt_satelliti.TabIndex = 52
        '
        'lbl_coordz
        '
        Me.lbl_coordz.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_coordz.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_coordz.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_coordz.Location = New System.Drawing.Point(3, 197)
        Me.lbl_coordz.Name = "lbl_coordz"
        Me.lbl_coordz.Size = New System.Drawing.Size(160, 18)
        Me.lbl_coordz.TabIndex = 50
        Me.lbl_coordz.Text = "Quota"
        Me.lbl_coordz.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txt_hrms
        '
        Me.txt_hrms.Location = New System.Drawing.Point(169, 267)
        Me.txt_hrms.Name = "txt_hrms"
        Me.txt_hrms.ReadOnly = True
        Me.txt_hrms.Size = New System.Drawing.Size(284, 20)
        Me.txt_hrms.TabIndex = 48
        '
        'lbll_epoche
        '
        Me.lbll_epoche.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbll_epoche.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbll_epoche.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbll_epoche.Location = New System.Drawing.Point(3, 365)
        Me.lbll_epoche.Name = "lbll_epoche"
        Me.lbll_epoche.Size = New System.Drawing.Size(160, 18)
        Me.lbll_epoche.TabIndex = 45
        Me.lbll_epoche.Text = "Epoche"
        Me.lbll_epoche.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_hrms
        '
        Me.lbl_hrms.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_hrms.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_hrms.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_hrms.Location = New System.Drawing.Point(5, 269)
        Me.lbl_hrms.Name = "lbl_hrms"
        Me.lbl_hrms.Size = New System.Drawing.Size(160, 18)
        Me.lbl_hrms.TabIndex = 44
        Me.lbl_hrms.Text = "HRMS"
        Me.lbl_hrms.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txt_coord_y
        '
        Me.txt_coord_y.Location = New System.Drawing.Point(169, 172)
        Me.txt_coord_y.Name = "txt_coord_y"
        Me.txt_coord_y.Size = New System.Drawing.Size(284, 20)
        Me.txt_coord_y.TabIndex = 41
        '
        'txt_coord_x
        '
        Me.txt_coord_x.Location = New System.Drawing.Point(169, 148)
        Me.txt_coord_x.Name = "txt_coord_x"
        Me.txt_coord_x.Size = New System.Drawing.Size(284, 20)
        Me.txt_coord_x.TabIndex = 40
        '
        'lbl_nome_pto
        '
        Me.lbl_nome_pto.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_nome_pto.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_nome_pto.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_nome_pto.Location = New System.Drawing.Point(3, 28)
        Me.lbl_nome_pto.Name = "lbl_nome_pto"
        Me.lbl_nome_pto.Size = New System.Drawing.Size(160, 18)
        Me.lbl_nome_pto.TabIndex = 23
        Me.lbl_nome_pto.Text = "Nome del punto"
        Me.lbl_nome_pto.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txt_nome_punto
        '
        Me.txt_nome_punto.Location = New System.Drawing.Point(169, 27)
        Me.txt_nome_punto.Name = "txt_nome_punto"
        Me.txt_nome_punto.Size = New System.Drawing.Size(284, 20)
        Me.txt_nome_punto.TabIndex = 24
        '
        'lbl_coordy
        '
        Me.lbl_coordy.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_coordy.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_coordy.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_coordy.Location = New System.Drawing.Point(3, 173)
        Me.lbl_coordy.Name = "lbl_coordy"
        Me.lbl_coordy.Size = New System.Drawing.Size(160, 18)
        Me.lbl_coordy.TabIndex = 25
        Me.lbl_coordy.Text = "Nord"
        Me.lbl_coordy.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txt_epoche
        '
        Me.txt_epoche.Location = New System.Drawing.Point(169, 363)
        Me.txt_epoche.Name = "txt_epoche"
        Me.txt_epoche.ReadOnly = True
        Me.txt_epoche.Size = New System.Drawing.Size(284, 20)
        Me.txt_epoche.TabIndex = 31
        '
        'btn_annulla
        '
        Me.btn_annulla.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btn_annulla.Image = CType(resources.GetObject("btn_annulla.Image"), System.Drawing.Image)
        Me.btn_annulla.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_annulla.Location = New System.Drawing.Point(364, 614)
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
        Me.btn_sel.Location = New System.Drawing.Point(238, 614)
        Me.btn_sel.Name = "btn_sel"
        Me.btn_sel.Size = New System.Drawing.Size(120, 40)
        Me.btn_sel.TabIndex = 56
        Me.btn_sel.Text = "&Conferma"
        Me.btn_sel.UseVisualStyleBackColor = True
        '
        'LabelIdJ
        '
        Me.LabelIdJ.AutoSize = True
        Me.LabelIdJ.Location = New System.Drawing.Point(16, 620)
        Me.LabelIdJ.Name = "LabelIdJ"
        Me.LabelIdJ.Size = New System.Drawing.Size(21, 13)
        Me.LabelIdJ.TabIndex = 58
        Me.LabelIdJ.Text = "IdJ"
        '
        'LabelIdK
        '
        Me.LabelIdK.AutoSize = True
        Me.LabelIdK.Location = New System.Drawing.Point(16, 641)
        Me.LabelIdK.Name = "LabelIdK"
        Me.LabelIdK.Size = New System.Drawing.Size(23, 13)
        Me.LabelIdK.TabIndex = 59
        Me.LabelIdK.Text = "IdK"
        '
        'PanProp1
        '
        Me.PanProp1.BackColor = System.Drawing.SystemColors.AppWorkspace
        Me.PanProp1.Controls.Add(Me.txt_squadro)
        Me.PanProp1.Controls.Add(Me.lbl_squadro)
        Me.PanProp1.Controls.Add(Me.txt_angolo)
        Me.PanProp1.Controls.Add(Me.lbl_angolo)
        Me.PanProp1.Controls.Add(Me.txt_d2)
        Me.PanProp1.Controls.Add(Me.lbl_d2)
        Me.PanProp1.Controls.Add(Me.txt_Pn2)
        Me.PanProp1.Controls.Add(Me.lbl_Pn2)
        Me.PanProp1.Controls.Add(Me.txt_d1)
        Me.PanProp1.Controls.Add(Me.lbl_d1)
        Me.PanProp1.Controls.Add(Me.txt_pn1)
        Me.PanProp1.Controls.Add(Me.lbl_Pn1)
        Me.PanProp1.Location = New System.Drawing.Point(503, 5)
        Me.PanProp1.Name = "PanProp1"
        Me.PanProp1.Size = New System.Drawing.Size(457, 570)
        Me.PanProp1.TabIndex = 60
        '
        'txt_squadro
        '
        Me.txt_squadro.Location = New System.Drawing.Point(169, 349)
        Me.txt_squadro.Name = "txt_squadro"
        Me.txt_squadro.ReadOnly = True
        Me.txt_squadro.Size = New System.Drawing.Size(284, 20)
        Me.txt_squadro.TabIndex = 134
        '
        'lbl_squadro
        '
        Me.lbl_squadro.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_squadro.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_squadro.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_squadro.Location = New System.Drawing.Point(3, 350)
        Me.lbl_squadro.Name = "lbl_squadro"
        Me.lbl_squadro.Size = New System.Drawing.Size(160, 18)
        Me.lbl_squadro.TabIndex = 133
        Me.lbl_squadro.Text = "Squadro"
        Me.lbl_squadro.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txt_angolo
        '
        Me.txt_angolo.Location = New System.Drawing.Point(169, 323)
        Me.txt_angolo.Name = "txt_angolo"
        Me.txt_angolo.Size = New System.Drawing.Size(284, 20)
        Me.txt_angolo.TabIndex = 132
        '
        'lbl_angolo
        '
        Me.lbl_angolo.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_angolo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_angolo.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_angolo.Location = New System.Drawing.Point(3, 324)
        Me.lbl_angolo.Name = "lbl_angolo"
        Me.lbl_angolo.Size = New System.Drawing.Size(160, 18)
        Me.lbl_angolo.TabIndex = 131
        Me.lbl_angolo.Text = "Angolo (g)"
        Me.lbl_angolo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txt_d2
        '
        Me.txt_d2.Location = New System.Drawing.Point(169, 297)
        Me.txt_d2.Name = "txt_d2"
        Me.txt_d2.ReadOnly = True
        Me.txt_d2.Size = New System.Drawing.Size(284, 20)
        Me.txt_d2.TabIndex = 130
        '
        'lbl_d2
        '
        Me.lbl_d2.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_d2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_d2.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_d2.Location = New System.Drawing.Point(3, 298)
        Me.lbl_d2.Name = "lbl_d2"
        Me.lbl_d2.Size = New System.Drawing.Size(160, 18)
        Me.lbl_d2.TabIndex = 129
        Me.lbl_d2.Text = "Distanza_2"
        Me.lbl_d2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txt_Pn2
        '
        Me.txt_Pn2.Location = New System.Drawing.Point(169, 272)
        Me.txt_Pn2.Name = "txt_Pn2"
        Me.txt_Pn2.ReadOnly = True
        Me.txt_Pn2.Size = New System.Drawing.Size(284, 20)
        Me.txt_Pn2.TabIndex = 128
        '
        'lbl_Pn2
        '
        Me.lbl_Pn2.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_Pn2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_Pn2.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_Pn2.Location = New System.Drawing.Point(3, 273)
        Me.lbl_Pn2.Name = "lbl_Pn2"
        Me.lbl_Pn2.Size = New System.Drawing.Size(160, 18)
        Me.lbl_Pn2.TabIndex = 127
        Me.lbl_Pn2.Text = "Punto 2"
        Me.lbl_Pn2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txt_d1
        '
        Me.txt_d1.Location = New System.Drawing.Point(169, 246)
        Me.txt_d1.Name = "txt_d1"
        Me.txt_d1.ReadOnly = True
        Me.txt_d1.Size = New System.Drawing.Size(284, 20)
        Me.txt_d1.TabIndex = 126
        '
        'lbl_d1
        '
        Me.lbl_d1.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_d1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_d1.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_d1.Location = New System.Drawing.Point(3, 247)
        Me.lbl_d1.Name = "lbl_d1"
        Me.lbl_d1.Size = New System.Drawing.Size(160, 18)
        Me.lbl_d1.TabIndex = 125
        Me.lbl_d1.Text = "Distanza 1"
        Me.lbl_d1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txt_pn1
        '
        Me.txt_pn1.Location = New System.Drawing.Point(169, 221)
        Me.txt_pn1.Name = "txt_pn1"
        Me.txt_pn1.ReadOnly = True
        Me.txt_pn1.Size = New System.Drawing.Size(284, 20)
        Me.txt_pn1.TabIndex = 124
        '
        'lbl_Pn1
        '
        Me.lbl_Pn1.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lbl_Pn1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_Pn1.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_Pn1.Location = New System.Drawing.Point(3, 222)
        Me.lbl_Pn1.Name = "lbl_Pn1"
        Me.lbl_Pn1.Size = New System.Drawing.Size(160, 18)
        Me.lbl_Pn1.TabIndex = 123
        Me.lbl_Pn1.Text = "Punto 1"
        Me.lbl_Pn1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Frm_propGPS
        '
        Me.AcceptButton = Me.btn_sel
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btn_annulla
        Me.ClientSize = New System.Drawing.Size(1084, 687)
        Me.ControlBox = False
        Me.Controls.Add(Me.PanProp1)
        Me.Controls.Add(Me.LabelIdK)
        Me.Controls.Add(Me.LabelIdJ)
        Me.Controls.Add(Me.btn_annulla)
        Me.Controls.Add(Me.btn_sel)
        Me.Controls.Add(Me.PanelCont)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Frm_propGPS"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Proprietà punto GPS"
        Me.PanelCont.ResumeLayout(False)
        Me.PanProp.ResumeLayout(False)
        Me.PanProp.PerformLayout()
        CType(Me.pct_infoPunto, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanProp1.ResumeLayout(False)
        Me.PanProp1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PanelCont As System.Windows.Forms.Panel
    Friend WithEvents PanProp As System.Windows.Forms.Panel
    Friend WithEvents lbl_DataBasetx As System.Windows.Forms.Label
    Friend WithEvents lbl_DataBase As System.Windows.Forms.Label
    Friend WithEvents txt_Vdop As System.Windows.Forms.TextBox
    Friend WithEvents txt_Pdop As System.Windows.Forms.TextBox
    Friend WithEvents lbl_Vdop As System.Windows.Forms.Label
    Friend WithEvents lbl_Pdop As System.Windows.Forms.Label
    Friend WithEvents lbl_status As System.Windows.Forms.Label
    Friend WithEvents lbl_descrizione As System.Windows.Forms.Label
    Friend WithEvents txt_coord_z As System.Windows.Forms.TextBox
    Friend WithEvents lbl_coordx As System.Windows.Forms.Label
    Friend WithEvents lbl_sat As System.Windows.Forms.Label
    Friend WithEvents txt_satelliti As System.Windows.Forms.TextBox
    Friend WithEvents lbl_coordz As System.Windows.Forms.Label
    Friend WithEvents txt_hrms As System.Windows.Forms.TextBox
    Friend WithEvents lbll_epoche As System.Windows.Forms.Label
    Friend WithEvents lbl_hrms As System.Windows.Forms.Label
    Friend WithEvents txt_coord_y As System.Windows.Forms.TextBox
    Friend WithEvents txt_coord_x As System.Windows.Forms.TextBox
    Friend WithEvents lbl_nome_pto As System.Windows.Forms.Label
    Friend WithEvents txt_nome_punto As System.Windows.Forms.TextBox
    Friend WithEvents lbl_coordy As System.Windows.Forms.Label
    Friend WithEvents txt_epoche As System.Windows.Forms.TextBox
    Friend WithEvents btn_annulla As System.Windows.Forms.Button
    Friend WithEvents btn_sel As System.Windows.Forms.Button
    Friend WithEvents lbl_Altitudine As System.Windows.Forms.Label
    Friend WithEvents txt_Altitudine As System.Windows.Forms.TextBox
    Friend WithEvents lbl_longitudine As System.Windows.Forms.Label
    Friend WithEvents txt_Longitudine As System.Windows.Forms.TextBox
    Friend WithEvents lbl_latitudine As System.Windows.Forms.Label
    Friend WithEvents txt_latitudine As System.Windows.Forms.TextBox
    Friend WithEvents txt_Status As System.Windows.Forms.TextBox
    Friend WithEvents txt_vrms As System.Windows.Forms.TextBox
    Friend WithEvents lbl_vrms As System.Windows.Forms.Label
    Friend WithEvents txt_Gdop As System.Windows.Forms.TextBox
    Friend WithEvents lbl_Gdop As System.Windows.Forms.Label
    Friend WithEvents txt_Tdop As System.Windows.Forms.TextBox
    Friend WithEvents lbl_Tdop As System.Windows.Forms.Label
    Friend WithEvents txt_Hdop As System.Windows.Forms.TextBox
    Friend WithEvents lbl_Hdop As System.Windows.Forms.Label
    Friend WithEvents txt_endsecpnds As System.Windows.Forms.TextBox
    Friend WithEvents lbl_endseconds As System.Windows.Forms.Label
    Friend WithEvents txt_endweek As System.Windows.Forms.TextBox
    Friend WithEvents lbl_endweek As System.Windows.Forms.Label
    Friend WithEvents txt_startseconds As System.Windows.Forms.TextBox
    Friend WithEvents lbl_startSeconds As System.Windows.Forms.Label
    Friend WithEvents txt_startweek As System.Windows.Forms.TextBox
    Friend WithEvents lbl_startweek As System.Windows.Forms.Label
    Friend WithEvents txt_LocalTime As System.Windows.Forms.TextBox
    Friend WithEvents lbl_localtime As System.Windows.Forms.Label
    Friend WithEvents txt_covarianza As System.Windows.Forms.TextBox
    Friend WithEvents lbl_covarianza As System.Windows.Forms.Label
    Friend WithEvents lbl_Strumento As System.Windows.Forms.Label
    Friend WithEvents txt_strumento As System.Windows.Forms.TextBox
    Friend WithEvents txt_AltezzaAntenna As System.Windows.Forms.TextBox
    Friend WithEvents lbl_Hantenna As System.Windows.Forms.Label
    Friend WithEvents txt_DeltaQbolla As System.Windows.Forms.TextBox
    Friend WithEvents lbl_DeltaQbolla As System.Windows.Forms.Label
    Friend WithEvents txt_DeltaNordBolla As System.Windows.Forms.TextBox
    Friend WithEvents lbl_DeltaNordBolla As System.Windows.Forms.Label
    Friend WithEvents txt_DeltaEstBolla As System.Windows.Forms.TextBox
    Friend WithEvents lbl_spostaEst As System.Windows.Forms.Label
    Friend WithEvents txt_distanza As System.Windows.Forms.TextBox
    Friend WithEvents lbl_distanza As System.Windows.Forms.Label
    Friend WithEvents txt_gcz As System.Windows.Forms.TextBox
    Friend WithEvents lbl_Gcz As System.Windows.Forms.Label
    Friend WithEvents txt_gcy As System.Windows.Forms.TextBox
    Friend WithEvents lbl_gcy As System.Windows.Forms.Label
    Friend WithEvents txt_gcx As System.Windows.Forms.TextBox
    Friend WithEvents lbl_gcx As System.Windows.Forms.Label
    Friend WithEvents txt_Base As System.Windows.Forms.TextBox
    Friend WithEvents lbl_Base As System.Windows.Forms.Label
    Friend WithEvents lst_tipoH As System.Windows.Forms.ComboBox
    Friend WithEvents txt_distanzafase As System.Windows.Forms.TextBox
    Friend WithEvents lvl_distanzafase As System.Windows.Forms.Label
    Friend WithEvents lst_Angle As System.Windows.Forms.ComboBox
    Friend WithEvents LabelIdJ As Label
    Friend WithEvents LabelIdK As Label
    Friend WithEvents PanProp1 As Panel
    Friend WithEvents txt_d2 As TextBox
    Friend WithEvents lbl_d2 As Label
    Friend WithEvents txt_Pn2 As TextBox
    Friend WithEvents lbl_Pn2 As Label
    Friend WithEvents txt_d1 As TextBox
    Friend WithEvents lbl_d1 As Label
    Friend WithEvents txt_pn1 As TextBox
    Friend WithEvents lbl_Pn1 As Label
    Friend WithEvents txt_squadro As TextBox
    Friend WithEvents lbl_squadro As Label
    Friend WithEvents txt_angolo As TextBox
    Friend WithEvents lbl_angolo As Label
    Friend WithEvents txt_informazione As System.Windows.Forms.TextBox
    Friend WithEvents pct_infoPunto As System.Windows.Forms.PictureBox
End Class

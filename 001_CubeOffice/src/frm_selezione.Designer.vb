<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_selezione
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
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

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_selezione))
        Me.TabControl = New System.Windows.Forms.TabControl()
        Me.TabCAD = New System.Windows.Forms.TabPage()
        Me.opTestiSovrap = New System.Windows.Forms.RadioButton()
        Me.ListEnt = New System.Windows.Forms.ComboBox()
        Me.OpTipoEnt = New System.Windows.Forms.RadioButton()
        Me.ListTipiLinea = New System.Windows.Forms.ComboBox()
        Me.opTipoLinCAD = New System.Windows.Forms.RadioButton()
        Me.lbl_colore_ent = New System.Windows.Forms.Label()
        Me.btn_sel_colore_ent = New System.Windows.Forms.Button()
        Me.opColoreCAD = New System.Windows.Forms.RadioButton()
        Me.lbl_layer_cad = New System.Windows.Forms.Label()
        Me.btn_sel_layerCAD = New System.Windows.Forms.Button()
        Me.opLayerCAD = New System.Windows.Forms.RadioButton()
        Me.lbl_index_cad = New System.Windows.Forms.Label()
        Me.TabPuntiTopo = New System.Windows.Forms.TabPage()
        Me.txt_code_tutto = New System.Windows.Forms.TextBox()
        Me.op_codice_tutto = New System.Windows.Forms.RadioButton()
        Me.opRisorsaAssociata = New System.Windows.Forms.RadioButton()
        Me.ListLibretti = New System.Windows.Forms.ComboBox()
        Me.opLibretto = New System.Windows.Forms.RadioButton()
        Me.TxtOpNomi = New System.Windows.Forms.TextBox()
        Me.ListOpNomi = New System.Windows.Forms.ComboBox()
        Me.opOpNomi = New System.Windows.Forms.RadioButton()
        Me.txt_code = New System.Windows.Forms.TextBox()
        Me.txt_descriz = New System.Windows.Forms.TextBox()
        Me.op_codice = New System.Windows.Forms.RadioButton()
        Me.op_descriz = New System.Windows.Forms.RadioButton()
        Me.txt_raggio_ric = New System.Windows.Forms.TextBox()
        Me.op_vicini = New System.Windows.Forms.RadioButton()
        Me.op_tabella = New System.Windows.Forms.RadioButton()
        Me.opTipoSimbolo = New System.Windows.Forms.RadioButton()
        Me.ListSimboli = New System.Windows.Forms.ComboBox()
        Me.lbl_colore_simb = New System.Windows.Forms.Label()
        Me.btnColorSimb = New System.Windows.Forms.Button()
        Me.opColorSimb = New System.Windows.Forms.RadioButton()
        Me.lbl_colore_txt = New System.Windows.Forms.Label()
        Me.btn_sel_colore = New System.Windows.Forms.Button()
        Me.opColorTxt = New System.Windows.Forms.RadioButton()
        Me.lbl_layer_pti = New System.Windows.Forms.Label()
        Me.btn_sel_layer = New System.Windows.Forms.Button()
        Me.opLayerPti = New System.Windows.Forms.RadioButton()
        Me.lbl_Index = New System.Windows.Forms.Label()
        Me.btnSeleziona = New System.Windows.Forms.Button()
        Me.btnAnnulla = New System.Windows.Forms.Button()
        Me.TabControl.SuspendLayout()
        Me.TabCAD.SuspendLayout()
        Me.TabPuntiTopo.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl
        '
        Me.TabControl.Controls.Add(Me.TabCAD)
        Me.TabControl.Controls.Add(Me.TabPuntiTopo)
        Me.TabControl.Location = New System.Drawing.Point(12, 12)
        Me.TabControl.Name = "TabControl"
        Me.TabControl.SelectedIndex = 0
        Me.TabControl.Size = New System.Drawing.Size(474, 401)
        Me.TabControl.TabIndex = 0
        '
        'TabCAD
        '
        Me.TabCAD.Controls.Add(Me.opTestiSovrap)
        Me.TabCAD.Controls.Add(Me.ListEnt)
        Me.TabCAD.Controls.Add(Me.OpTipoEnt)
        Me.TabCAD.Controls.Add(Me.ListTipiLinea)
        Me.TabCAD.Controls.Add(Me.opTipoLinCAD)
        Me.TabCAD.Controls.Add(Me.lbl_colore_ent)
        Me.TabCAD.Controls.Add(Me.btn_sel_colore_ent)
        Me.TabCAD.Controls.Add(Me.opColoreCAD)
        Me.TabCAD.Controls.Add(Me.lbl_layer_cad)
        Me.TabCAD.Controls.Add(Me.btn_sel_layerCAD)
        Me.TabCAD.Controls.Add(Me.opLayerCAD)
        Me.TabCAD.Controls.Add(Me.lbl_index_cad)
        Me.TabCAD.Location = New System.Drawing.Point(4, 22)
        Me.TabCAD.Name = "TabCAD"
        Me.TabCAD.Padding = New System.Windows.Forms.Padding(3)
        Me.TabCAD.Size = New System.Drawing.Size(466, 375)
        Me.TabCAD.TabIndex = 0
        Me.TabCAD.Text = "Entità CAD"
        Me.TabCAD.UseVisualStyleBackColor = True
        '
        'opTestiSovrap
        '
        Me.opTestiSovrap.AutoSize = True
        Me.opTestiSovrap.Location = New System.Drawing.Point(10, 110)
        Me.opTestiSovrap.Name = "opTestiSovrap"
        Me.opTestiSovrap.Size = New System.Drawing.Size(165, 17)
        Me.opTestiSovrap.TabIndex = 34
        Me.opTestiSovrap.Text = "Testi CAD tra loro sovrapposti"
        Me.opTestiSovrap.UseVisualStyleBackColor = True
        '
        'ListEnt
        '
        Me.ListEnt.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ListEnt.FormattingEnabled = True
        Me.ListEnt.Location = New System.Drawing.Point(220, 85)
        Me.ListEnt.Name = "ListEnt"
        Me.ListEnt.Size = New System.Drawing.Size(230, 21)
        Me.ListEnt.TabIndex = 33
        '
        'OpTipoEnt
        '
        Me.OpTipoEnt.AutoSize = True
        Me.OpTipoEnt.Location = New System.Drawing.Point(10, 85)
        Me.OpTipoEnt.Name = "OpTipoEnt"
        Me.OpTipoEnt.Size = New System.Drawing.Size(142, 17)
        Me.OpTipoEnt.TabIndex = 32
        Me.OpTipoEnt.Text = "Entità del seguente tipo :"
        Me.OpTipoEnt.UseVisualStyleBackColor = True
        '
        'ListTipiLinea
        '
        Me.ListTipiLinea.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ListTipiLinea.Font = New System.Drawing.Font("Courier New", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListTipiLinea.FormattingEnabled = True
        Me.ListTipiLinea.Location = New System.Drawing.Point(220, 56)
        Me.ListTipiLinea.Name = "ListTipiLinea"
        Me.ListTipiLinea.Size = New System.Drawing.Size(230, 23)
        Me.ListTipiLinea.TabIndex = 31
        '
        'opTipoLinCAD
        '
        Me.opTipoLinCAD.AutoSize = True
        Me.opTipoLinCAD.Location = New System.Drawing.Point(10, 60)
        Me.opTipoLinCAD.Name = "opTipoLinCAD"
        Me.opTipoLinCAD.Size = New System.Drawing.Size(211, 17)
        Me.opTipoLinCAD.TabIndex = 30
        Me.opTipoLinCAD.Text = "Entità che hanno il seguente tipo linea :"
        Me.opTipoLinCAD.UseVisualStyleBackColor = True
        '
        'lbl_colore_ent
        '
        Me.lbl_colore_ent.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_colore_ent.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_colore_ent.Location = New System.Drawing.Point(220, 33)
        Me.lbl_colore_ent.Name = "lbl_colore_ent"
        Me.lbl_colore_ent.Size = New System.Drawing.Size(194, 18)
        Me.lbl_colore_ent.TabIndex = 28
        Me.lbl_colore_ent.Text = "Seleziona colore ..."
        Me.lbl_colore_ent.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btn_sel_colore_ent
        '
        Me.btn_sel_colore_ent.Location = New System.Drawing.Point(420, 31)
        Me.btn_sel_colore_ent.Name = "btn_sel_colore_ent"
        Me.btn_sel_colore_ent.Size = New System.Drawing.Size(30, 20)
        Me.btn_sel_colore_ent.TabIndex = 29
        Me.btn_sel_colore_ent.Text = "..."
        Me.btn_sel_colore_ent.UseVisualStyleBackColor = True
        '
        'opColoreCAD
        '
        Me.opColoreCAD.AutoSize = True
        Me.opColoreCAD.Location = New System.Drawing.Point(10, 35)
        Me.opColoreCAD.Name = "opColoreCAD"
        Me.opColoreCAD.Size = New System.Drawing.Size(198, 17)
        Me.opColoreCAD.TabIndex = 27
        Me.opColoreCAD.Text = "Entità che hanno il seguente colore :"
        Me.opColoreCAD.UseVisualStyleBackColor = True
        '
        'lbl_layer_cad
        '
        Me.lbl_layer_cad.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_layer_cad.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_layer_cad.Location = New System.Drawing.Point(220, 9)
        Me.lbl_layer_cad.Name = "lbl_layer_cad"
        Me.lbl_layer_cad.Size = New System.Drawing.Size(194, 18)
        Me.lbl_layer_cad.TabIndex = 24
        Me.lbl_layer_cad.Text = "Seleziona layer ..."
        Me.lbl_layer_cad.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btn_sel_layerCAD
        '
        Me.btn_sel_layerCAD.Location = New System.Drawing.Point(420, 8)
        Me.btn_sel_layerCAD.Name = "btn_sel_layerCAD"
        Me.btn_sel_layerCAD.Size = New System.Drawing.Size(30, 20)
        Me.btn_sel_layerCAD.TabIndex = 25
        Me.btn_sel_layerCAD.Text = "..."
        Me.btn_sel_layerCAD.UseVisualStyleBackColor = True
        '
        'opLayerCAD
        '
        Me.opLayerCAD.AutoSize = True
        Me.opLayerCAD.Checked = True
        Me.opLayerCAD.Location = New System.Drawing.Point(10, 10)
        Me.opLayerCAD.Name = "opLayerCAD"
        Me.opLayerCAD.Size = New System.Drawing.Size(156, 17)
        Me.opLayerCAD.TabIndex = 23
        Me.opLayerCAD.TabStop = True
        Me.opLayerCAD.Text = "Entità appartenenti al layer :"
        Me.opLayerCAD.UseVisualStyleBackColor = True
        '
        'lbl_index_cad
        '
        Me.lbl_index_cad.AutoSize = True
        Me.lbl_index_cad.Location = New System.Drawing.Point(446, 12)
        Me.lbl_index_cad.Name = "lbl_index_cad"
        Me.lbl_index_cad.Size = New System.Drawing.Size(19, 13)
        Me.lbl_index_cad.TabIndex = 26
        Me.lbl_index_cad.Text = "13"
        Me.lbl_index_cad.Visible = False
        '
        'TabPuntiTopo
        '
        Me.TabPuntiTopo.Controls.Add(Me.txt_code_tutto)
        Me.TabPuntiTopo.Controls.Add(Me.op_codice_tutto)
        Me.TabPuntiTopo.Controls.Add(Me.opRisorsaAssociata)
        Me.TabPuntiTopo.Controls.Add(Me.ListLibretti)
        Me.TabPuntiTopo.Controls.Add(Me.opLibretto)
        Me.TabPuntiTopo.Controls.Add(Me.TxtOpNomi)
        Me.TabPuntiTopo.Controls.Add(Me.ListOpNomi)
        Me.TabPuntiTopo.Controls.Add(Me.opOpNomi)
        Me.TabPuntiTopo.Controls.Add(Me.txt_code)
        Me.TabPuntiTopo.Controls.Add(Me.txt_descriz)
        Me.TabPuntiTopo.Controls.Add(Me.op_codice)
        Me.TabPuntiTopo.Controls.Add(Me.op_descriz)
        Me.TabPuntiTopo.Controls.Add(Me.txt_raggio_ric)
        Me.TabPuntiTopo.Controls.Add(Me.op_vicini)
        Me.TabPuntiTopo.Controls.Add(Me.op_tabella)
        Me.TabPuntiTopo.Controls.Add(Me.opTipoSimbolo)
        Me.TabPuntiTopo.Controls.Add(Me.ListSimboli)
        Me.TabPuntiTopo.Controls.Add(Me.lbl_colore_simb)
        Me.TabPuntiTopo.Controls.Add(Me.btnColorSimb)
        Me.TabPuntiTopo.Controls.Add(Me.opColorSimb)
        Me.TabPuntiTopo.Controls.Add(Me.lbl_colore_txt)
        Me.TabPuntiTopo.Controls.Add(Me.btn_sel_colore)
        Me.TabPuntiTopo.Controls.Add(Me.opColorTxt)
        Me.TabPuntiTopo.Controls.Add(Me.lbl_layer_pti)
        Me.TabPuntiTopo.Controls.Add(Me.btn_sel_layer)
        Me.TabPuntiTopo.Controls.Add(Me.opLayerPti)
        Me.TabPuntiTopo.Controls.Add(Me.lbl_Index)
        Me.TabPuntiTopo.Location = New System.Drawing.Point(4, 22)
        Me.TabPuntiTopo.Name = "TabPuntiTopo"
        Me.TabPuntiTopo.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPuntiTopo.Size = New System.Drawing.Size(466, 375)
        Me.TabPuntiTopo.TabIndex = 1
        Me.TabPuntiTopo.Text = "Punti topografici"
        Me.TabPuntiTopo.UseVisualStyleBackColor = True
        '
        'txt_code_tutto
        '
        Me.txt_code_tutto.Location = New System.Drawing.Point(199, 193)
        Me.txt_code_tutto.Name = "txt_code_tutto"
        Me.txt_code_tutto.Size = New System.Drawing.Size(251, 20)
        Me.txt_code_tutto.TabIndex = 37
        '
        'op_codice_tutto
        '
        Me.op_codice_tutto.AutoSize = True
        Me.op_codice_tutto.Location = New System.Drawing.Point(10, 194)
        Me.op_codice_tutto.Name = "op_codice_tutto"
        Me.op_codice_tutto.Size = New System.Drawing.Size(181, 17)
        Me.op_codice_tutto.TabIndex = 36
        Me.op_codice_tutto.Text = "Punti il cui codice corrisponde a :"
        Me.op_codice_tutto.UseVisualStyleBackColor = True
        '
        'opRisorsaAssociata
        '
        Me.opRisorsaAssociata.AutoSize = True
        Me.opRisorsaAssociata.Location = New System.Drawing.Point(10, 263)
        Me.opRisorsaAssociata.Name = "opRisorsaAssociata"
        Me.opRisorsaAssociata.Size = New System.Drawing.Size(204, 17)
        Me.opRisorsaAssociata.TabIndex = 35
        Me.opRisorsaAssociata.Text = "Punti con risorsa associata (immagine)"
        Me.opRisorsaAssociata.UseVisualStyleBackColor = True
        '
        'ListLibretti
        '
        Me.ListLibretti.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ListLibretti.FormattingEnabled = True
        Me.ListLibretti.Location = New System.Drawing.Point(178, 239)
        Me.ListLibretti.Name = "ListLibretti"
        Me.ListLibretti.Size = New System.Drawing.Size(272, 21)
        Me.ListLibretti.TabIndex = 34
        '
        'opLibretto
        '
        Me.opLibretto.AutoSize = True
        Me.opLibretto.Location = New System.Drawing.Point(10, 240)
        Me.opLibretto.Name = "opLibretto"
        Me.opLibretto.Size = New System.Drawing.Size(162, 17)
        Me.opLibretto.TabIndex = 33
        Me.opLibretto.Text = "Punti appartenenti al libretto :"
        Me.opLibretto.UseVisualStyleBackColor = True
        '
        'TxtOpNomi
        '
        Me.TxtOpNomi.Location = New System.Drawing.Point(326, 216)
        Me.TxtOpNomi.Name = "TxtOpNomi"
        Me.TxtOpNomi.Size = New System.Drawing.Size(124, 20)
        Me.TxtOpNomi.TabIndex = 32
        '
        'ListOpNomi
        '
        Me.ListOpNomi.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ListOpNomi.FormattingEnabled = True
        Me.ListOpNomi.Location = New System.Drawing.Point(178, 216)
        Me.ListOpNomi.Name = "ListOpNomi"
        Me.ListOpNomi.Size = New System.Drawing.Size(142, 21)
        Me.ListOpNomi.TabIndex = 31
        '
        'opOpNomi
        '
        Me.opOpNomi.AutoSize = True
        Me.opOpNomi.Location = New System.Drawing.Point(10, 217)
        Me.opOpNomi.Name = "opOpNomi"
        Me.opOpNomi.Size = New System.Drawing.Size(114, 17)
        Me.opOpNomi.TabIndex = 30
        Me.opOpNomi.Text = "Punti il cui nome ..."
        Me.opOpNomi.UseVisualStyleBackColor = True
        '
        'txt_code
        '
        Me.txt_code.Location = New System.Drawing.Point(199, 170)
        Me.txt_code.Name = "txt_code"
        Me.txt_code.Size = New System.Drawing.Size(251, 20)
        Me.txt_code.TabIndex = 29
        '
        'txt_descriz
        '
        Me.txt_descriz.Location = New System.Drawing.Point(199, 147)
        Me.txt_descriz.Name = "txt_descriz"
        Me.txt_descriz.Size = New System.Drawing.Size(251, 20)
        Me.txt_descriz.TabIndex = 28
        '
        'op_codice
        '
        Me.op_codice.AutoSize = True
        Me.op_codice.Location = New System.Drawing.Point(10, 171)
        Me.op_codice.Name = "op_codice"
        Me.op_codice.Size = New System.Drawing.Size(158, 17)
        Me.op_codice.TabIndex = 27
        Me.op_codice.Text = "Punti il cui codice contiene :"
        Me.op_codice.UseVisualStyleBackColor = True
        '
        'op_descriz
        '
        Me.op_descriz.AutoSize = True
        Me.op_descriz.Location = New System.Drawing.Point(10, 148)
        Me.op_descriz.Name = "op_descriz"
        Me.op_descriz.Size = New System.Drawing.Size(183, 17)
        Me.op_descriz.TabIndex = 26
        Me.op_descriz.Text = "Punti la cui descrizione contiene :"
        Me.op_descriz.UseVisualStyleBackColor = True
        '
        'txt_raggio_ric
        '
        Me.txt_raggio_ric.Location = New System.Drawing.Point(267, 124)
        Me.txt_raggio_ric.Name = "txt_raggio_ric"
        Me.txt_raggio_ric.Size = New System.Drawing.Size(183, 20)
        Me.txt_raggio_ric.TabIndex = 25
        '
        'op_vicini
        '
        Me.op_vicini.AutoSize = True
        Me.op_vicini.Location = New System.Drawing.Point(10, 125)
        Me.op_vicini.Name = "op_vicini"
        Me.op_vicini.Size = New System.Drawing.Size(251, 17)
        Me.op_vicini.TabIndex = 24
        Me.op_vicini.Text = "Punti vicini e/o sovrapposti - Raggio di ricerca ="
        Me.op_vicini.UseVisualStyleBackColor = True
        '
        'op_tabella
        '
        Me.op_tabella.AutoSize = True
        Me.op_tabella.Location = New System.Drawing.Point(10, 102)
        Me.op_tabella.Name = "op_tabella"
        Me.op_tabella.Size = New System.Drawing.Size(165, 17)
        Me.op_tabella.TabIndex = 23
        Me.op_tabella.Text = "Selezione tramite tabella punti"
        Me.op_tabella.UseVisualStyleBackColor = True
        '
        'opTipoSimbolo
        '
        Me.opTipoSimbolo.AutoSize = True
        Me.opTipoSimbolo.Location = New System.Drawing.Point(10, 79)
        Me.opTipoSimbolo.Name = "opTipoSimbolo"
        Me.opTipoSimbolo.Size = New System.Drawing.Size(126, 17)
        Me.opTipoSimbolo.TabIndex = 21
        Me.opTipoSimbolo.Text = "Punti il cui simbolo è :"
        Me.opTipoSimbolo.UseVisualStyleBackColor = True
        '
        'ListSimboli
        '
        Me.ListSimboli.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListSimboli.Font = New System.Drawing.Font("Arial", 10.0!)
        Me.ListSimboli.FormattingEnabled = True
        Me.ListSimboli.Location = New System.Drawing.Point(238, 76)
        Me.ListSimboli.Name = "ListSimboli"
        Me.ListSimboli.Size = New System.Drawing.Size(212, 24)
        Me.ListSimboli.TabIndex = 20
        '
        'lbl_colore_simb
        '
        Me.lbl_colore_simb.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_colore_simb.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_colore_simb.Location = New System.Drawing.Point(238, 55)
        Me.lbl_colore_simb.Name = "lbl_colore_simb"
        Me.lbl_colore_simb.Size = New System.Drawing.Size(176, 18)
        Me.lbl_colore_simb.TabIndex = 18
        Me.lbl_colore_simb.Text = "Seleziona colore ..."
        Me.lbl_colore_simb.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnColorSimb
        '
        Me.btnColorSimb.Location = New System.Drawing.Point(420, 54)
        Me.btnColorSimb.Name = "btnColorSimb"
        Me.btnColorSimb.Size = New System.Drawing.Size(30, 20)
        Me.btnColorSimb.TabIndex = 19
        Me.btnColorSimb.Text = "..."
        Me.btnColorSimb.UseVisualStyleBackColor = True
        '
        'opColorSimb
        '
        Me.opColorSimb.AutoSize = True
        Me.opColorSimb.Location = New System.Drawing.Point(10, 56)
        Me.opColorSimb.Name = "opColorSimb"
        Me.opColorSimb.Size = New System.Drawing.Size(222, 17)
        Me.opColorSimb.TabIndex = 17
        Me.opColorSimb.Text = "Punti il cui simbolo è del seguente colore :"
        Me.opColorSimb.UseVisualStyleBackColor = True
        '
        'lbl_colore_txt
        '
        Me.lbl_colore_txt.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_colore_txt.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_colore_txt.Location = New System.Drawing.Point(238, 33)
        Me.lbl_colore_txt.Name = "lbl_colore_txt"
        Me.lbl_colore_txt.Size = New System.Drawing.Size(176, 18)
        Me.lbl_colore_txt.TabIndex = 15
        Me.lbl_colore_txt.Text = "Seleziona colore ..."
        Me.lbl_colore_txt.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btn_sel_colore
        '
        Me.btn_sel_colore.Location = New System.Drawing.Point(420, 31)
        Me.btn_sel_colore.Name = "btn_sel_colore"
        Me.btn_sel_colore.Size = New System.Drawing.Size(30, 20)
        Me.btn_sel_colore.TabIndex = 16
        Me.btn_sel_colore.Text = "..."
        Me.btn_sel_colore.UseVisualStyleBackColor = True
        '
        'opColorTxt
        '
        Me.opColorTxt.AutoSize = True
        Me.opColorTxt.Location = New System.Drawing.Point(10, 33)
        Me.opColorTxt.Name = "opColorTxt"
        Me.opColorTxt.Size = New System.Drawing.Size(210, 17)
        Me.opColorTxt.TabIndex = 14
        Me.opColorTxt.Text = "Punti il cui testo è del seguente colore :"
        Me.opColorTxt.UseVisualStyleBackColor = True
        '
        'lbl_layer_pti
        '
        Me.lbl_layer_pti.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_layer_pti.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_layer_pti.Location = New System.Drawing.Point(238, 9)
        Me.lbl_layer_pti.Name = "lbl_layer_pti"
        Me.lbl_layer_pti.Size = New System.Drawing.Size(176, 18)
        Me.lbl_layer_pti.TabIndex = 12
        Me.lbl_layer_pti.Text = "Seleziona layer ..."
        Me.lbl_layer_pti.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btn_sel_layer
        '
        Me.btn_sel_layer.Location = New System.Drawing.Point(420, 8)
        Me.btn_sel_layer.Name = "btn_sel_layer"
        Me.btn_sel_layer.Size = New System.Drawing.Size(30, 20)
        Me.btn_sel_layer.TabIndex = 13
        Me.btn_sel_layer.Text = "..."
        Me.btn_sel_layer.UseVisualStyleBackColor = True
        '
        'opLayerPti
        '
        Me.opLayerPti.AutoSize = True
        Me.opLayerPti.Checked = True
        Me.opLayerPti.Location = New System.Drawing.Point(10, 10)
        Me.opLayerPti.Name = "opLayerPti"
        Me.opLayerPti.Size = New System.Drawing.Size(153, 17)
        Me.opLayerPti.TabIndex = 0
        Me.opLayerPti.TabStop = True
        Me.opLayerPti.Text = "Punti appartenenti al layer :"
        Me.opLayerPti.UseVisualStyleBackColor = True
        '
        'lbl_Index
        '
        Me.lbl_Index.AutoSize = True
        Me.lbl_Index.Location = New System.Drawing.Point(447, 12)
        Me.lbl_Index.Name = "lbl_Index"
        Me.lbl_Index.Size = New System.Drawing.Size(19, 13)
        Me.lbl_Index.TabIndex = 22
        Me.lbl_Index.Text = "13"
        Me.lbl_Index.Visible = False
        '
        'btnSeleziona
        '
        Me.btnSeleziona.Image = CType(resources.GetObject("btnSeleziona.Image"), System.Drawing.Image)
        Me.btnSeleziona.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSeleziona.Location = New System.Drawing.Point(236, 419)
        Me.btnSeleziona.Name = "btnSeleziona"
        Me.btnSeleziona.Size = New System.Drawing.Size(120, 40)
        Me.btnSeleziona.TabIndex = 1
        Me.btnSeleziona.Text = "&Seleziona"
        Me.btnSeleziona.UseVisualStyleBackColor = True
        '
        'btnAnnulla
        '
        Me.btnAnnulla.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnAnnulla.Image = CType(resources.GetObject("btnAnnulla.Image"), System.Drawing.Image)
        Me.btnAnnulla.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnAnnulla.Location = New System.Drawing.Point(362, 419)
        Me.btnAnnulla.Name = "btnAnnulla"
        Me.btnAnnulla.Size = New System.Drawing.Size(120, 40)
        Me.btnAnnulla.TabIndex = 2
        Me.btnAnnulla.Text = "&Annulla"
        Me.btnAnnulla.UseVisualStyleBackColor = True
        '
        'frm_selezione
        '
        Me.AcceptButton = Me.btnSeleziona
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnAnnulla
        Me.ClientSize = New System.Drawing.Size(492, 469)
        Me.Controls.Add(Me.btnAnnulla)
        Me.Controls.Add(Me.btnSeleziona)
        Me.Controls.Add(Me.TabControl)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frm_selezione"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Selezione rapida entità"
        Me.TabControl.ResumeLayout(False)
        Me.TabCAD.ResumeLayout(False)
        Me.TabCAD.PerformLayout()
        Me.TabPuntiTopo.ResumeLayout(False)
        Me.TabPuntiTopo.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TabControl As System.Windows.Forms.TabControl
    Friend WithEvents TabCAD As System.Windows.Forms.TabPage
    Friend WithEvents TabPuntiTopo As System.Windows.Forms.TabPage
    Friend WithEvents opLayerPti As System.Windows.Forms.RadioButton
    Friend WithEvents btnSeleziona As System.Windows.Forms.Button
    Friend WithEvents lbl_layer_pti As System.Windows.Forms.Label
    Friend WithEvents btn_sel_layer As System.Windows.Forms.Button
    Friend WithEvents opColorTxt As System.Windows.Forms.RadioButton
    Friend WithEvents lbl_colore_txt As System.Windows.Forms.Label
    Friend WithEvents btn_sel_colore As System.Windows.Forms.Button
    Friend WithEvents lbl_colore_simb As System.Windows.Forms.Label
    Friend WithEvents btnColorSimb As System.Windows.Forms.Button
    Friend WithEvents opColorSimb As System.Windows.Forms.RadioButton
    Friend WithEvents opTipoSimbolo As System.Windows.Forms.RadioButton
    Friend WithEvents ListSimboli As System.Windows.Forms.ComboBox
    Friend WithEvents btnAnnulla As System.Windows.Forms.Button
    Friend WithEvents lbl_Index As System.Windows.Forms.Label
    Friend WithEvents op_tabella As System.Windows.Forms.RadioButton
    Friend WithEvents lbl_layer_cad As System.Windows.Forms.Label
    Friend WithEvents btn_sel_layerCAD As System.Windows.Forms.Button
    Friend WithEvents opLayerCAD As System.Windows.Forms.RadioButton
    Friend WithEvents lbl_index_cad As System.Windows.Forms.Label
    Friend WithEvents txt_raggio_ric As System.Windows.Forms.TextBox
    Friend WithEvents op_vicini As System.Windows.Forms.RadioButton
    Friend WithEvents txt_code As System.Windows.Forms.TextBox
    Friend WithEvents txt_descriz As System.Windows.Forms.TextBox
    Friend WithEvents op_codice As System.Windows.Forms.RadioButton
    Friend WithEvents op_descriz As System.Windows.Forms.RadioButton
    Friend WithEvents lbl_colore_ent As System.Windows.Forms.Label
    Friend WithEvents btn_sel_colore_ent As System.Windows.Forms.Button
    Friend WithEvents opColoreCAD As System.Windows.Forms.RadioButton
    Friend WithEvents ListTipiLinea As System.Windows.Forms.ComboBox
    Friend WithEvents opTipoLinCAD As System.Windows.Forms.RadioButton
    Friend WithEvents TxtOpNomi As System.Windows.Forms.TextBox
    Friend WithEvents ListOpNomi As System.Windows.Forms.ComboBox
    Friend WithEvents opOpNomi As System.Windows.Forms.RadioButton
    Friend WithEvents ListEnt As System.Windows.Forms.ComboBox
    Friend WithEvents OpTipoEnt As System.Windows.Forms.RadioButton
    Friend WithEvents ListLibretti As System.Windows.Forms.ComboBox
    Friend WithEvents opLibretto As System.Windows.Forms.RadioButton
    Friend WithEvents opRisorsaAssociata As System.Windows.Forms.RadioButton
    Friend WithEvents txt_code_tutto As System.Windows.Forms.TextBox
    Friend WithEvents op_codice_tutto As System.Windows.Forms.RadioButton
    Friend WithEvents opTestiSovrap As System.Windows.Forms.RadioButton
End Class

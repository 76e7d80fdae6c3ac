<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_OpCalc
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_OpCalc))
        Me.Pannello1 = New System.Windows.Forms.GroupBox
        Me.ListDis = New System.Windows.Forms.ListView
        Me.lbl_istruz = New System.Windows.Forms.Label
        Me.Pannello2 = New System.Windows.Forms.GroupBox
        Me.RasLblInfoGen = New System.Windows.Forms.Label
        Me.Label41 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.lbl_layer_ras = New System.Windows.Forms.Label
        Me.btn_sel_layer = New System.Windows.Forms.Button
        Me.txt_ras_scalaY = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.txt_ras_scalaX = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.txt_ras_orig_y = New System.Windows.Forms.TextBox
        Me.txt_ras_orig_x = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.lbl_file_img = New System.Windows.Forms.Label
        Me.btn_sel_folder = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.Pannello6 = New System.Windows.Forms.GroupBox
        Me.TxtRinomSeq = New System.Windows.Forms.TextBox
        Me.OpRinomSeq = New System.Windows.Forms.RadioButton
        Me.TxtRinomPoste = New System.Windows.Forms.TextBox
        Me.OpRinomPoste = New System.Windows.Forms.RadioButton
        Me.TxtRinomAnte = New System.Windows.Forms.TextBox
        Me.OpRinomAnte = New System.Windows.Forms.RadioButton
        Me.OpRinomNessuna = New System.Windows.Forms.RadioButton
        Me.Label17 = New System.Windows.Forms.Label
        Me.Pannello7 = New System.Windows.Forms.GroupBox
        Me.CheckBoxIntestazione = New System.Windows.Forms.CheckBox
        Me.GroupBoxGeograficge = New System.Windows.Forms.GroupBox
        Me.RadioButtonSessaD = New System.Windows.Forms.RadioButton
        Me.RadioButtonSessaG = New System.Windows.Forms.RadioButton
        Me.CheckedListBoxSelezione = New System.Windows.Forms.CheckedListBox
        Me.OpInvertiASCII = New System.Windows.Forms.CheckBox
        Me.Label22 = New System.Windows.Forms.Label
        Me.OpTabASCII = New System.Windows.Forms.CheckBox
        Me.TxtSepASCII = New System.Windows.Forms.TextBox
        Me.Label21 = New System.Windows.Forms.Label
        Me.Label20 = New System.Windows.Forms.Label
        Me.TxtSuffASCII = New System.Windows.Forms.TextBox
        Me.Label19 = New System.Windows.Forms.Label
        Me.TxtPrefASCII = New System.Windows.Forms.TextBox
        Me.Label18 = New System.Windows.Forms.Label
        Me.Pannello15 = New System.Windows.Forms.GroupBox
        Me.OpPtTxt_Code = New System.Windows.Forms.RadioButton
        Me.OpPtTxt_Descriz = New System.Windows.Forms.RadioButton
        Me.OpPtTxt_Quota = New System.Windows.Forms.RadioButton
        Me.OpPtTxt_Nome = New System.Windows.Forms.RadioButton
        Me.Label48 = New System.Windows.Forms.Label
        Me.TxtRaggRicTxt = New System.Windows.Forms.TextBox
        Me.Pannello19 = New System.Windows.Forms.GroupBox
        Me.OpPtiCarNoDoppi = New System.Windows.Forms.CheckBox
        Me.OpPtiCarIT = New System.Windows.Forms.CheckBox
        Me.OpPtiCarCA = New System.Windows.Forms.CheckBox
        Me.OpPtiCarCC = New System.Windows.Forms.CheckBox
        Me.OpPtiCacPC = New System.Windows.Forms.CheckBox
        Me.OpPtiCarVF = New System.Windows.Forms.CheckBox
        Me.OpPtiCarVC = New System.Windows.Forms.CheckBox
        Me.OpPtiCarVP = New System.Windows.Forms.CheckBox
        Me.OpPtiCarML = New System.Windows.Forms.CheckBox
        Me.Label71 = New System.Windows.Forms.Label
        Me.OpPtiCarEL = New System.Windows.Forms.CheckBox
        Me.TxtStartPtiCar = New System.Windows.Forms.TextBox
        Me.Label70 = New System.Windows.Forms.Label
        Me.Label69 = New System.Windows.Forms.Label
        Me.LblLayerPtiCar = New System.Windows.Forms.Label
        Me.BtnLayerPtiCar = New System.Windows.Forms.Button
        Me.Pannello5 = New System.Windows.Forms.GroupBox
        Me.Label143 = New System.Windows.Forms.Label
        Me.TxtAttribCode = New System.Windows.Forms.TextBox
        Me.TxtAttribDescriz = New System.Windows.Forms.TextBox
        Me.Label142 = New System.Windows.Forms.Label
        Me.Label141 = New System.Windows.Forms.Label
        Me.TxtAttribNome = New System.Windows.Forms.TextBox
        Me.op_dxf_caratt_attrib = New System.Windows.Forms.RadioButton
        Me.txt_dxf_descr = New System.Windows.Forms.TextBox
        Me.Label16 = New System.Windows.Forms.Label
        Me.op_dxf_nome_attrib = New System.Windows.Forms.RadioButton
        Me.txt_dxf_nomestart = New System.Windows.Forms.TextBox
        Me.op_dxf_nome_seq = New System.Windows.Forms.RadioButton
        Me.op_dxf_ptitopo = New System.Windows.Forms.CheckBox
        Me.op_dxf_unlayer = New System.Windows.Forms.CheckBox
        Me.Pannello4 = New System.Windows.Forms.GroupBox
        Me.txt_segmin_curve = New System.Windows.Forms.TextBox
        Me.Label44 = New System.Windows.Forms.Label
        Me.op_poli_livello = New System.Windows.Forms.CheckBox
        Me.lbl_n_curve = New System.Windows.Forms.Label
        Me.txt_tens_curve = New System.Windows.Forms.TextBox
        Me.txt_niso_curve = New System.Windows.Forms.TextBox
        Me.txt_disl_curve = New System.Windows.Forms.TextBox
        Me.txt_qmax_curve = New System.Windows.Forms.TextBox
        Me.Label15 = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.txt_qmin_curve = New System.Windows.Forms.TextBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.lbl_qmax_f3d = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.lbl_qmin_f3d = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.lbl_layer_curve_pr = New System.Windows.Forms.Label
        Me.btn_sel_layer_curve_pr = New System.Windows.Forms.Button
        Me.lbl_layer_curve = New System.Windows.Forms.Label
        Me.btn_sel_layer_curve = New System.Windows.Forms.Button
        Me.Pannello11 = New System.Windows.Forms.GroupBox
        Me.ListTraspDEM = New System.Windows.Forms.ComboBox
        Me.Label34 = New System.Windows.Forms.Label
        Me.TxtNomeDEM = New System.Windows.Forms.TextBox
        Me.Label35 = New System.Windows.Forms.Label
        Me.BtnModifFileDEM = New System.Windows.Forms.Button
        Me.Label36 = New System.Windows.Forms.Label
        Me.LblLayerDEM = New System.Windows.Forms.Label
        Me.BtnSelLayerDEM = New System.Windows.Forms.Button
        Me.LblFileDEM = New System.Windows.Forms.Label
        Me.Label39 = New System.Windows.Forms.Label
        Me.LblInfoDEM = New System.Windows.Forms.Label
        Me.Pannello14 = New System.Windows.Forms.GroupBox
        Me.Label47 = New System.Windows.Forms.Label
        Me.txt_aprox_rasvett = New System.Windows.Forms.TextBox
        Me.Label46 = New System.Windows.Forms.Label
        Me.op_linee_rasvett = New System.Windows.Forms.RadioButton
        Me.op_poli_rasvett = New System.Windows.Forms.RadioButton
        Me.Label45 = New System.Windows.Forms.Label
        Me.lbl_layer_vettras = New System.Windows.Forms.Label
        Me.btn_sel_layer_vettras = New System.Windows.Forms.Button
        Me.btn_annulla = New System.Windows.Forms.Button
        Me.btn_sel = New System.Windows.Forms.Button
        Me.Pannello1.SuspendLayout()
        Me.Pannello2.SuspendLayout()
        Me.Pannello6.SuspendLayout()
        Me.Pannello7.SuspendLayout()
        Me.GroupBoxGeograficge.SuspendLayout()
        Me.Pannello15.SuspendLayout()
        Me.Pannello19.SuspendLayout()
        Me.Pannello5.SuspendLayout()
        Me.Pannello4.SuspendLayout()
        Me.Pannello11.SuspendLayout()
        Me.Pannello14.SuspendLayout()
        Me.SuspendLayout()
        '
        'Pannello1
        '
        Me.Pannello1.Controls.Add(Me.ListDis)
        Me.Pannello1.Location = New System.Drawing.Point(10, 65)
        Me.Pannello1.Name = "Pannello1"
        Me.Pannello1.Size = New System.Drawing.Size(420, 325)
        Me.Pannello1.TabIndex = 0
        Me.Pannello1.TabStop = False
        Me.Pannello1.Text = "Lista archivi misurate"
        Me.Pannello1.Visible = False
        '
        'ListDis
        '
        Me.ListDis.Location = New System.Drawing.Point(6, 19)
        Me.ListDis.Name = "ListDis"
        Me.ListDis.Size = New System.Drawing.Size(408, 300)
        Me.ListDis.TabIndex = 32
        Me.ListDis.UseCompatibleStateImageBehavior = False
        '
        'lbl_istruz
        '
        Me.lbl_istruz.AutoSize = True
        Me.lbl_istruz.BackColor = System.Drawing.Color.Transparent
        Me.lbl_istruz.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_istruz.ForeColor = System.Drawing.SystemColors.GrayText
        Me.lbl_istruz.Location = New System.Drawing.Point(65, 10)
        Me.lbl_istruz.Name = "lbl_istruz"
        Me.lbl_istruz.Size = New System.Drawing.Size(82, 15)
        Me.lbl_istruz.TabIndex = 59
        Me.lbl_istruz.Text = "Istruzioni ..."
        '
        'Pannello2
        '
        Me.Pannello2.Controls.Add(Me.RasLblInfoGen)
        Me.Pannello2.Controls.Add(Me.Label41)
        Me.Pannello2.Controls.Add(Me.Label6)
        Me.Pannello2.Controls.Add(Me.lbl_layer_ras)
        Me.Pannello2.Controls.Add(Me.btn_sel_layer)
        Me.Pannello2.Controls.Add(Me.txt_ras_scalaY)
        Me.Pannello2.Controls.Add(Me.Label5)
        Me.Pannello2.Controls.Add(Me.txt_ras_scalaX)
        Me.Pannello2.Controls.Add(Me.Label4)
        Me.Pannello2.Controls.Add(Me.txt_ras_orig_y)
        Me.Pannello2.Controls.Add(Me.txt_ras_orig_x)
        Me.Pannello2.Controls.Add(Me.Label3)
        Me.Pannello2.Controls.Add(Me.Label2)
        Me.Pannello2.Controls.Add(Me.lbl_file_img)
        Me.Pannello2.Controls.Add(Me.btn_sel_folder)
        Me.Pannello2.Controls.Add(Me.Label1)
        Me.Pannello2.Location = New System.Drawing.Point(10, 65)
        Me.Pannello2.Name = "Pannello2"
        Me.Pannello2.Size = New System.Drawing.Size(420, 319)
        Me.Pannello2.TabIndex = 60
        Me.Pannello2.TabStop = False
        Me.Pannello2.Text = "Proprietà immagine raster"
        Me.Pannello2.Visible = False
        '
        'RasLblInfoGen
        '
        Me.RasLblInfoGen.BackColor = System.Drawing.SystemColors.Info
        Me.RasLblInfoGen.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.RasLblInfoGen.Location = New System.Drawing.Point(6, 275)
        Me.RasLblInfoGen.Name = "RasLblInfoGen"
        Me.RasLblInfoGen.Size = New System.Drawing.Size(406, 36)
        Me.RasLblInfoGen.TabIndex = 28
        Me.RasLblInfoGen.Text = "X angolo sup. sx =13,1313 ; Y angolo sup sx = 13.1313" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Larghezza = 13.13 mt ; Altezza = 13.13 mt"
        Me.RasLblInfoGen.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label41
        '
        Me.Label41.AutoSize = True
        Me.Label41.Location = New System.Drawing.Point(15, 258)
        Me.Label41.Name = "Label41"
        Me.Label41.Size = New System.Drawing.Size(92, 13)
        Me.Label41.TabIndex = 27
        Me.Label41.Text = "Altre informazioni :"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(15, 76)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(42, 13)
        Me.Label6.TabIndex = 24
        Me.Label6.Text = "Layer ="
        '
        'lbl_layer_ras
        '
        Me.lbl_layer_ras.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_layer_ras.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_layer_ras.Location = New System.Drawing.Point(63, 73)
        Me.lbl_layer_ras.Name = "lbl_layer_ras"
        Me.lbl_layer_ras.Size = New System.Drawing.Size(320, 18)
        Me.lbl_layer_ras.TabIndex = 22
        Me.lbl_layer_ras.Text = "Layer"
        Me.lbl_layer_ras.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btn_sel_layer
        '
        Me.btn_sel_layer.Location = New System.Drawing.Point(389, 70)
        Me.btn_sel_layer.Name = "btn_sel_layer"
        Me.btn_sel_layer.Size = New System.Drawing.Size(25, 25)
        Me.btn_sel_layer.TabIndex = 23
        Me.btn_sel_layer.Text = "..."
        Me.btn_sel_layer.UseVisualStyleBackColor = True
        '
        'txt_ras_scalaY
        '
        Me.txt_ras_scalaY.Location = New System.Drawing.Point(157, 184)
        Me.txt_ras_scalaY.Name = "txt_ras_scalaY"
        Me.txt_ras_scalaY.Size = New System.Drawing.Size(257, 20)
        Me.txt_ras_scalaY.TabIndex = 21
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(15, 187)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(127, 13)
        Me.Label5.TabIndex = 20
        Me.Label5.Text = "Fattore di scala lungo Y ="
        '
        'txt_ras_scalaX
        '
        Me.txt_ras_scalaX.Location = New System.Drawing.Point(157, 158)
        Me.txt_ras_scalaX.Name = "txt_ras_scalaX"
        Me.txt_ras_scalaX.Size = New System.Drawing.Size(257, 20)
        Me.txt_ras_scalaX.TabIndex = 19
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(15, 161)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(127, 13)
        Me.Label4.TabIndex = 18
        Me.Label4.Text = "Fattore di scala lungo X ="
        '
        'txt_ras_orig_y
        '
        Me.txt_ras_orig_y.Location = New System.Drawing.Point(157, 127)
        Me.txt_ras_orig_y.Name = "txt_ras_orig_y"
        Me.txt_ras_orig_y.Size = New System.Drawing.Size(257, 20)
        Me.txt_ras_orig_y.TabIndex = 17
        '
        'txt_ras_orig_x
        '
        Me.txt_ras_orig_x.Location = New System.Drawing.Point(157, 101)
        Me.txt_ras_orig_x.Name = "txt_ras_orig_x"
        Me.txt_ras_orig_x.Size = New System.Drawing.Size(257, 20)
        Me.txt_ras_orig_x.TabIndex = 16
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(15, 130)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(136, 13)
        Me.Label3.TabIndex = 15
        Me.Label3.Text = "Origine ( angolo inf. sx ) Y ="
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(15, 104)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(136, 13)
        Me.Label2.TabIndex = 14
        Me.Label2.Text = "Origine ( angolo inf. sx ) X ="
        '
        'lbl_file_img
        '
        Me.lbl_file_img.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_file_img.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_file_img.Location = New System.Drawing.Point(6, 42)
        Me.lbl_file_img.Name = "lbl_file_img"
        Me.lbl_file_img.Size = New System.Drawing.Size(377, 18)
        Me.lbl_file_img.TabIndex = 12
        Me.lbl_file_img.Text = "nome e percorso"
        Me.lbl_file_img.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btn_sel_folder
        '
        Me.btn_sel_folder.Location = New System.Drawing.Point(389, 39)
        Me.btn_sel_folder.Name = "btn_sel_folder"
        Me.btn_sel_folder.Size = New System.Drawing.Size(25, 25)
        Me.btn_sel_folder.TabIndex = 13
        Me.btn_sel_folder.Text = "..."
        Me.btn_sel_folder.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(15, 22)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(174, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Nome e percorso del file immagine :"
        '
        'Pannello6
        '
        Me.Pannello6.Controls.Add(Me.TxtRinomSeq)
        Me.Pannello6.Controls.Add(Me.OpRinomSeq)
        Me.Pannello6.Controls.Add(Me.TxtRinomPoste)
        Me.Pannello6.Controls.Add(Me.OpRinomPoste)
        Me.Pannello6.Controls.Add(Me.TxtRinomAnte)
        Me.Pannello6.Controls.Add(Me.OpRinomAnte)
        Me.Pannello6.Controls.Add(Me.OpRinomNessuna)
        Me.Pannello6.Controls.Add(Me.Label17)
        Me.Pannello6.Location = New System.Drawing.Point(10, 65)
        Me.Pannello6.Name = "Pannello6"
        Me.Pannello6.Size = New System.Drawing.Size(420, 147)
        Me.Pannello6.TabIndex = 64
        Me.Pannello6.TabStop = False
        Me.Pannello6.Text = "Opzioni per rinominare i punti topografici :"
        Me.Pannello6.Visible = False
        '
        'TxtRinomSeq
        '
        Me.TxtRinomSeq.Location = New System.Drawing.Point(220, 113)
        Me.TxtRinomSeq.MaxLength = 7
        Me.TxtRinomSeq.Name = "TxtRinomSeq"
        Me.TxtRinomSeq.Size = New System.Drawing.Size(80, 20)
        Me.TxtRinomSeq.TabIndex = 7
        '
        'OpRinomSeq
        '
        Me.OpRinomSeq.AutoSize = True
        Me.OpRinomSeq.Location = New System.Drawing.Point(27, 114)
        Me.OpRinomSeq.Name = "OpRinomSeq"
        Me.OpRinomSeq.Size = New System.Drawing.Size(155, 17)
        Me.OpRinomSeq.TabIndex = 6
        Me.OpRinomSeq.Text = "Rinomina tutti partendo da :"
        Me.OpRinomSeq.UseVisualStyleBackColor = True
        '
        'TxtRinomPoste
        '
        Me.TxtRinomPoste.Location = New System.Drawing.Point(220, 88)
        Me.TxtRinomPoste.MaxLength = 5
        Me.TxtRinomPoste.Name = "TxtRinomPoste"
        Me.TxtRinomPoste.Size = New System.Drawing.Size(80, 20)
        Me.TxtRinomPoste.TabIndex = 5
        '
        'OpRinomPoste
        '
        Me.OpRinomPoste.AutoSize = True
        Me.OpRinomPoste.Location = New System.Drawing.Point(27, 89)
        Me.OpRinomPoste.Name = "OpRinomPoste"
        Me.OpRinomPoste.Size = New System.Drawing.Size(184, 17)
        Me.OpRinomPoste.TabIndex = 4
        Me.OpRinomPoste.Text = "Rinomina posticipando i caratteri :"
        Me.OpRinomPoste.UseVisualStyleBackColor = True
        '
        'TxtRinomAnte
        '
        Me.TxtRinomAnte.Location = New System.Drawing.Point(220, 63)
        Me.TxtRinomAnte.MaxLength = 5
        Me.TxtRinomAnte.Name = "TxtRinomAnte"
        Me.TxtRinomAnte.Size = New System.Drawing.Size(80, 20)
        Me.TxtRinomAnte.TabIndex = 3
        '
        'OpRinomAnte
        '
        Me.OpRinomAnte.AutoSize = True
        Me.OpRinomAnte.Location = New System.Drawing.Point(27, 64)
        Me.OpRinomAnte.Name = "OpRinomAnte"
        Me.OpRinomAnte.Size = New System.Drawing.Size(187, 17)
        Me.OpRinomAnte.TabIndex = 2
        Me.OpRinomAnte.Text = "Rinomina anteponendo i caratteri :"
        Me.OpRinomAnte.UseVisualStyleBackColor = True
        '
        'OpRinomNessuna
        '
        Me.OpRinomNessuna.AutoSize = True
        Me.OpRinomNessuna.Checked = True
        Me.OpRinomNessuna.Location = New System.Drawing.Point(27, 39)
        Me.OpRinomNessuna.Name = "OpRinomNessuna"
        Me.OpRinomNessuna.Size = New System.Drawing.Size(159, 17)
        Me.OpRinomNessuna.TabIndex = 1
        Me.OpRinomNessuna.TabStop = True
        Me.OpRinomNessuna.Text = "Nessun tipo di rinominazione"
        Me.OpRinomNessuna.UseVisualStyleBackColor = True
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(15, 19)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(317, 13)
        Me.Label17.TabIndex = 0
        Me.Label17.Text = "I punti topografici importati saranno rinominati nel seguente modo :"
        '
        'Pannello7
        '
        Me.Pannello7.Controls.Add(Me.CheckBoxIntestazione)
        Me.Pannello7.Controls.Add(Me.GroupBoxGeograficge)
        Me.Pannello7.Controls.Add(Me.CheckedListBoxSelezione)
        Me.Pannello7.Controls.Add(Me.OpInvertiASCII)
        Me.Pannello7.Controls.Add(Me.Label22)
        Me.Pannello7.Controls.Add(Me.OpTabASCII)
        Me.Pannello7.Controls.Add(Me.TxtSepASCII)
        Me.Pannello7.Controls.Add(Me.Label21)
        Me.Pannello7.Controls.Add(Me.Label20)
        Me.Pannello7.Controls.Add(Me.TxtSuffASCII)
        Me.Pannello7.Controls.Add(Me.Label19)
        Me.Pannello7.Controls.Add(Me.TxtPrefASCII)
        Me.Pannello7.Controls.Add(Me.Label18)
        Me.Pannello7.Location = New System.Drawing.Point(10, 65)
        Me.Pannello7.Name = "Pannello7"
        Me.Pannello7.Size = New System.Drawing.Size(420, 319)
        Me.Pannello7.TabIndex = 65
        Me.Pannello7.TabStop = False
        Me.Pannello7.Text = "Opzioni creazione file ASCII"
        Me.Pannello7.Visible = False
        '
        'CheckBoxIntestazione
        '
        Me.CheckBoxIntestazione.AutoSize = True
        Me.CheckBoxIntestazione.Location = New System.Drawing.Point(10, 22)
        Me.CheckBoxIntestazione.Name = "CheckBoxIntestazione"
        Me.CheckBoxIntestazione.Size = New System.Drawing.Size(83, 17)
        Me.CheckBoxIntestazione.TabIndex = 20
        Me.CheckBoxIntestazione.Text = "Intestazione"
        Me.CheckBoxIntestazione.UseVisualStyleBackColor = True
        '
        'GroupBoxGeograficge
        '
        Me.GroupBoxGeograficge.Controls.Add(Me.RadioButtonSessaD)
        Me.GroupBoxGeograficge.Controls.Add(Me.RadioButtonSessaG)
        Me.GroupBoxGeograficge.Location = New System.Drawing.Point(231, 105)
        Me.GroupBoxGeograficge.Name = "GroupBoxGeograficge"
        Me.GroupBoxGeograficge.Size = New System.Drawing.Size(180, 96)
        Me.GroupBoxGeograficge.TabIndex = 19
        Me.GroupBoxGeograficge.TabStop = False
        Me.GroupBoxGeograficge.Text = "Coordinate geografiche"
        '
        'RadioButtonSessaD
        '
        Me.RadioButtonSessaD.AutoSize = True
        Me.RadioButtonSessaD.Location = New System.Drawing.Point(13, 52)
        Me.RadioButtonSessaD.Name = "RadioButtonSessaD"
        Me.RadioButtonSessaD.Size = New System.Drawing.Size(112, 17)
        Me.RadioButtonSessaD.TabIndex = 1
        Me.RadioButtonSessaD.TabStop = True
        Me.RadioButtonSessaD.Text = "gg.dddddddddddd"
        Me.RadioButtonSessaD.UseVisualStyleBackColor = True
        '
        'RadioButtonSessaG
        '
        Me.RadioButtonSessaG.AutoSize = True
        Me.RadioButtonSessaG.Location = New System.Drawing.Point(13, 27)
        Me.RadioButtonSessaG.Name = "RadioButtonSessaG"
        Me.RadioButtonSessaG.Size = New System.Drawing.Size(93, 17)
        Me.RadioButtonSessaG.TabIndex = 0
        Me.RadioButtonSessaG.TabStop = True
        Me.RadioButtonSessaG.Text = "gg°pp'ss.ssss"""
        Me.RadioButtonSessaG.UseVisualStyleBackColor = True
        '
        'CheckedListBoxSelezione
        '
        Me.CheckedListBoxSelezione.FormattingEnabled = True
        Me.CheckedListBoxSelezione.Location = New System.Drawing.Point(7, 59)
        Me.CheckedListBoxSelezione.Name = "CheckedListBoxSelezione"
        Me.CheckedListBoxSelezione.Size = New System.Drawing.Size(210, 259)
        Me.CheckedListBoxSelezione.TabIndex = 18
        '
        'OpInvertiASCII
        '
        Me.OpInvertiASCII.AutoSize = True
        Me.OpInvertiASCII.Location = New System.Drawing.Point(232, 77)
        Me.OpInvertiASCII.Name = "OpInvertiASCII"
        Me.OpInvertiASCII.Size = New System.Drawing.Size(96, 17)
        Me.OpInvertiASCII.TabIndex = 16
        Me.OpInvertiASCII.Text = "Inverti X con Y"
        Me.OpInvertiASCII.UseVisualStyleBackColor = True
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(258, 46)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(52, 13)
        Me.Label22.TabIndex = 14
        Me.Label22.Text = "( oppure )"
        '
        'OpTabASCII
        '
        Me.OpTabASCII.AutoSize = True
        Me.OpTabASCII.Location = New System.Drawing.Point(316, 44)
        Me.OpTabASCII.Name = "OpTabASCII"
        Me.OpTabASCII.Size = New System.Drawing.Size(84, 17)
        Me.OpTabASCII.TabIndex = 13
        Me.OpTabASCII.Text = "Tabulazione"
        Me.OpTabASCII.UseVisualStyleBackColor = True
        '
        'TxtSepASCII
        '
        Me.TxtSepASCII.Location = New System.Drawing.Point(232, 43)
        Me.TxtSepASCII.MaxLength = 1
        Me.TxtSepASCII.Name = "TxtSepASCII"
        Me.TxtSepASCII.Size = New System.Drawing.Size(20, 20)
        Me.TxtSepASCII.TabIndex = 12
        Me.TxtSepASCII.Text = ";"
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(231, 22)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(109, 13)
        Me.Label21.TabIndex = 11
        Me.Label21.Text = "Carattere separatore :"
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(231, 249)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(95, 13)
        Me.Label20.TabIndex = 10
        Me.Label20.Text = "Caratteri fine riga ="
        '
        'TxtSuffASCII
        '
        Me.TxtSuffASCII.Location = New System.Drawing.Point(232, 265)
        Me.TxtSuffASCII.Name = "TxtSuffASCII"
        Me.TxtSuffASCII.Size = New System.Drawing.Size(100, 20)
        Me.TxtSuffASCII.TabIndex = 9
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(231, 210)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(101, 13)
        Me.Label19.TabIndex = 8
        Me.Label19.Text = "Caratteri inizio riga ="
        '
        'TxtPrefASCII
        '
        Me.TxtPrefASCII.Location = New System.Drawing.Point(232, 226)
        Me.TxtPrefASCII.Name = "TxtPrefASCII"
        Me.TxtPrefASCII.Size = New System.Drawing.Size(100, 20)
        Me.TxtPrefASCII.TabIndex = 7
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(6, 40)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(125, 13)
        Me.Label18.TabIndex = 1
        Me.Label18.Text = "Includere i seguenti dati :"
        '
        'Pannello15
        '
        Me.Pannello15.Controls.Add(Me.OpPtTxt_Code)
        Me.Pannello15.Controls.Add(Me.OpPtTxt_Descriz)
        Me.Pannello15.Controls.Add(Me.OpPtTxt_Quota)
        Me.Pannello15.Controls.Add(Me.OpPtTxt_Nome)
        Me.Pannello15.Controls.Add(Me.Label48)
        Me.Pannello15.Controls.Add(Me.TxtRaggRicTxt)
        Me.Pannello15.Location = New System.Drawing.Point(10, 65)
        Me.Pannello15.Name = "Pannello15"
        Me.Pannello15.Size = New System.Drawing.Size(420, 155)
        Me.Pannello15.TabIndex = 73
        Me.Pannello15.TabStop = False
        Me.Pannello15.Text = "Proprietà punto da testo vicino"
        Me.Pannello15.Visible = False
        '
        'OpPtTxt_Code
        '
        Me.OpPtTxt_Code.AutoSize = True
        Me.OpPtTxt_Code.Location = New System.Drawing.Point(15, 122)
        Me.OpPtTxt_Code.Name = "OpPtTxt_Code"
        Me.OpPtTxt_Code.Size = New System.Drawing.Size(150, 17)
        Me.OpPtTxt_Code.TabIndex = 13
        Me.OpPtTxt_Code.Text = "Modifica il codice dei punti"
        Me.OpPtTxt_Code.UseVisualStyleBackColor = True
        '
        'OpPtTxt_Descriz
        '
        Me.OpPtTxt_Descriz.AutoSize = True
        Me.OpPtTxt_Descriz.Location = New System.Drawing.Point(15, 99)
        Me.OpPtTxt_Descriz.Name = "OpPtTxt_Descriz"
        Me.OpPtTxt_Descriz.Size = New System.Drawing.Size(175, 17)
        Me.OpPtTxt_Descriz.TabIndex = 12
        Me.OpPtTxt_Descriz.Text = "Modifica la descrizione dei punti"
        Me.OpPtTxt_Descriz.UseVisualStyleBackColor = True
        '
        'OpPtTxt_Quota
        '
        Me.OpPtTxt_Quota.AutoSize = True
        Me.OpPtTxt_Quota.Location = New System.Drawing.Point(15, 76)
        Me.OpPtTxt_Quota.Name = "OpPtTxt_Quota"
        Me.OpPtTxt_Quota.Size = New System.Drawing.Size(149, 17)
        Me.OpPtTxt_Quota.TabIndex = 11
        Me.OpPtTxt_Quota.Text = "Modifica la quota dei punti"
        Me.OpPtTxt_Quota.UseVisualStyleBackColor = True
        '
        'OpPtTxt_Nome
        '
        Me.OpPtTxt_Nome.AutoSize = True
        Me.OpPtTxt_Nome.Checked = True
        Me.OpPtTxt_Nome.Location = New System.Drawing.Point(15, 53)
        Me.OpPtTxt_Nome.Name = "OpPtTxt_Nome"
        Me.OpPtTxt_Nome.Size = New System.Drawing.Size(144, 17)
        Me.OpPtTxt_Nome.TabIndex = 10
        Me.OpPtTxt_Nome.TabStop = True
        Me.OpPtTxt_Nome.Text = "Modifica il nome dei punti"
        Me.OpPtTxt_Nome.UseVisualStyleBackColor = True
        '
        'Label48
        '
        Me.Label48.AutoSize = True
        Me.Label48.Location = New System.Drawing.Point(10, 25)
        Me.Label48.Name = "Label48"
        Me.Label48.Size = New System.Drawing.Size(212, 13)
        Me.Label48.TabIndex = 9
        Me.Label48.Text = "Raggio di ricerca attorno al punto dei testi ="
        '
        'TxtRaggRicTxt
        '
        Me.TxtRaggRicTxt.Location = New System.Drawing.Point(228, 21)
        Me.TxtRaggRicTxt.Name = "TxtRaggRicTxt"
        Me.TxtRaggRicTxt.Size = New System.Drawing.Size(100, 20)
        Me.TxtRaggRicTxt.TabIndex = 0
        Me.TxtRaggRicTxt.Text = "0.5"
        '
        'Pannello19
        '
        Me.Pannello19.Controls.Add(Me.OpPtiCarNoDoppi)
        Me.Pannello19.Controls.Add(Me.OpPtiCarIT)
        Me.Pannello19.Controls.Add(Me.OpPtiCarCA)
        Me.Pannello19.Controls.Add(Me.OpPtiCarCC)
        Me.Pannello19.Controls.Add(Me.OpPtiCacPC)
        Me.Pannello19.Controls.Add(Me.OpPtiCarVF)
        Me.Pannello19.Controls.Add(Me.OpPtiCarVC)
        Me.Pannello19.Controls.Add(Me.OpPtiCarVP)
        Me.Pannello19.Controls.Add(Me.OpPtiCarML)
        Me.Pannello19.Controls.Add(Me.Label71)
        Me.Pannello19.Controls.Add(Me.OpPtiCarEL)
        Me.Pannello19.Controls.Add(Me.TxtStartPtiCar)
        Me.Pannello19.Controls.Add(Me.Label70)
        Me.Pannello19.Controls.Add(Me.Label69)
        Me.Pannello19.Controls.Add(Me.LblLayerPtiCar)
        Me.Pannello19.Controls.Add(Me.BtnLayerPtiCar)
        Me.Pannello19.Location = New System.Drawing.Point(10, 65)
        Me.Pannello19.Name = "Pannello19"
        Me.Pannello19.Size = New System.Drawing.Size(420, 253)
        Me.Pannello19.TabIndex = 77
        Me.Pannello19.TabStop = False
        Me.Pannello19.Text = "Punti caratteristici"
        Me.Pannello19.Visible = False
        '
        'OpPtiCarNoDoppi
        '
        Me.OpPtiCarNoDoppi.AutoSize = True
        Me.OpPtiCarNoDoppi.Checked = True
        Me.OpPtiCarNoDoppi.CheckState = System.Windows.Forms.CheckState.Checked
        Me.OpPtiCarNoDoppi.Location = New System.Drawing.Point(13, 80)
        Me.OpPtiCarNoDoppi.Name = "OpPtiCarNoDoppi"
        Me.OpPtiCarNoDoppi.Size = New System.Drawing.Size(147, 17)
        Me.OpPtiCarNoDoppi.TabIndex = 40
        Me.OpPtiCarNoDoppi.Text = "Elimina i punti sovrapposti"
        Me.OpPtiCarNoDoppi.UseVisualStyleBackColor = True
        '
        'OpPtiCarIT
        '
        Me.OpPtiCarIT.AutoSize = True
        Me.OpPtiCarIT.Location = New System.Drawing.Point(213, 198)
        Me.OpPtiCarIT.Name = "OpPtiCarIT"
        Me.OpPtiCarIT.Size = New System.Drawing.Size(132, 17)
        Me.OpPtiCarIT.TabIndex = 39
        Me.OpPtiCarIT.Text = "Punto inserimento testi"
        Me.OpPtiCarIT.UseVisualStyleBackColor = True
        '
        'OpPtiCarCA
        '
        Me.OpPtiCarCA.AutoSize = True
        Me.OpPtiCarCA.Location = New System.Drawing.Point(213, 176)
        Me.OpPtiCarCA.Name = "OpPtiCarCA"
        Me.OpPtiCarCA.Size = New System.Drawing.Size(108, 17)
        Me.OpPtiCarCA.TabIndex = 38
        Me.OpPtiCarCA.Text = "Centro degli archi"
        Me.OpPtiCarCA.UseVisualStyleBackColor = True
        '
        'OpPtiCarCC
        '
        Me.OpPtiCarCC.AutoSize = True
        Me.OpPtiCarCC.Location = New System.Drawing.Point(213, 154)
        Me.OpPtiCarCC.Name = "OpPtiCarCC"
        Me.OpPtiCarCC.Size = New System.Drawing.Size(149, 17)
        Me.OpPtiCarCC.TabIndex = 37
        Me.OpPtiCarCC.Text = "Centro delle circonferenze"
        Me.OpPtiCarCC.UseVisualStyleBackColor = True
        '
        'OpPtiCacPC
        '
        Me.OpPtiCacPC.AutoSize = True
        Me.OpPtiCacPC.Location = New System.Drawing.Point(213, 132)
        Me.OpPtiCacPC.Name = "OpPtiCacPC"
        Me.OpPtiCacPC.Size = New System.Drawing.Size(75, 17)
        Me.OpPtiCacPC.TabIndex = 36
        Me.OpPtiCacPC.Text = "Punti CAD"
        Me.OpPtiCacPC.UseVisualStyleBackColor = True
        '
        'OpPtiCarVF
        '
        Me.OpPtiCarVF.AutoSize = True
        Me.OpPtiCarVF.Location = New System.Drawing.Point(13, 220)
        Me.OpPtiCarVF.Name = "OpPtiCarVF"
        Me.OpPtiCarVF.Size = New System.Drawing.Size(127, 17)
        Me.OpPtiCarVF.TabIndex = 35
        Me.OpPtiCarVF.Text = "Vertici delle facce 3D"
        Me.OpPtiCarVF.UseVisualStyleBackColor = True
        '
        'OpPtiCarVC
        '
        Me.OpPtiCarVC.AutoSize = True
        Me.OpPtiCarVC.Location = New System.Drawing.Point(13, 198)
        Me.OpPtiCarVC.Name = "OpPtiCarVC"
        Me.OpPtiCarVC.Size = New System.Drawing.Size(129, 17)
        Me.OpPtiCarVC.TabIndex = 34
        Me.OpPtiCarVC.Text = "Vertici delle campiture"
        Me.OpPtiCarVC.UseVisualStyleBackColor = True
        '
        'OpPtiCarVP
        '
        Me.OpPtiCarVP.AutoSize = True
        Me.OpPtiCarVP.Location = New System.Drawing.Point(13, 176)
        Me.OpPtiCarVP.Name = "OpPtiCarVP"
        Me.OpPtiCarVP.Size = New System.Drawing.Size(121, 17)
        Me.OpPtiCarVP.TabIndex = 33
        Me.OpPtiCarVP.Text = "Vertici delle polilinee"
        Me.OpPtiCarVP.UseVisualStyleBackColor = True
        '
        'OpPtiCarML
        '
        Me.OpPtiCarML.AutoSize = True
        Me.OpPtiCarML.Location = New System.Drawing.Point(13, 154)
        Me.OpPtiCarML.Name = "OpPtiCarML"
        Me.OpPtiCarML.Size = New System.Drawing.Size(135, 17)
        Me.OpPtiCarML.TabIndex = 32
        Me.OpPtiCarML.Text = "Punto medio delle linee"
        Me.OpPtiCarML.UseVisualStyleBackColor = True
        '
        'Label71
        '
        Me.Label71.AutoSize = True
        Me.Label71.Location = New System.Drawing.Point(7, 108)
        Me.Label71.Name = "Label71"
        Me.Label71.Size = New System.Drawing.Size(201, 13)
        Me.Label71.TabIndex = 31
        Me.Label71.Text = "Entità CAD da utilizzare per i nuovi punti :"
        '
        'OpPtiCarEL
        '
        Me.OpPtiCarEL.AutoSize = True
        Me.OpPtiCarEL.Location = New System.Drawing.Point(13, 132)
        Me.OpPtiCarEL.Name = "OpPtiCarEL"
        Me.OpPtiCarEL.Size = New System.Drawing.Size(110, 17)
        Me.OpPtiCarEL.TabIndex = 30
        Me.OpPtiCarEL.Text = "Estremi delle linee"
        Me.OpPtiCarEL.UseVisualStyleBackColor = True
        '
        'TxtStartPtiCar
        '
        Me.TxtStartPtiCar.Location = New System.Drawing.Point(165, 46)
        Me.TxtStartPtiCar.MaxLength = 6
        Me.TxtStartPtiCar.Name = "TxtStartPtiCar"
        Me.TxtStartPtiCar.Size = New System.Drawing.Size(100, 20)
        Me.TxtStartPtiCar.TabIndex = 29
        Me.TxtStartPtiCar.Text = "100"
        '
        'Label70
        '
        Me.Label70.AutoSize = True
        Me.Label70.Location = New System.Drawing.Point(9, 50)
        Me.Label70.Name = "Label70"
        Me.Label70.Size = New System.Drawing.Size(148, 13)
        Me.Label70.TabIndex = 28
        Me.Label70.Text = "Nome di partenza per i punti ="
        '
        'Label69
        '
        Me.Label69.AutoSize = True
        Me.Label69.Location = New System.Drawing.Point(9, 24)
        Me.Label69.Name = "Label69"
        Me.Label69.Size = New System.Drawing.Size(36, 13)
        Me.Label69.TabIndex = 27
        Me.Label69.Text = "Layer "
        '
        'LblLayerPtiCar
        '
        Me.LblLayerPtiCar.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.LblLayerPtiCar.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LblLayerPtiCar.Location = New System.Drawing.Point(55, 21)
        Me.LblLayerPtiCar.Name = "LblLayerPtiCar"
        Me.LblLayerPtiCar.Size = New System.Drawing.Size(328, 18)
        Me.LblLayerPtiCar.TabIndex = 25
        Me.LblLayerPtiCar.Text = "Layer"
        Me.LblLayerPtiCar.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'BtnLayerPtiCar
        '
        Me.BtnLayerPtiCar.Location = New System.Drawing.Point(387, 17)
        Me.BtnLayerPtiCar.Name = "BtnLayerPtiCar"
        Me.BtnLayerPtiCar.Size = New System.Drawing.Size(25, 25)
        Me.BtnLayerPtiCar.TabIndex = 26
        Me.BtnLayerPtiCar.Text = "..."
        Me.BtnLayerPtiCar.UseVisualStyleBackColor = True
        '
        'Pannello5
        '
        Me.Pannello5.Controls.Add(Me.Label143)
        Me.Pannello5.Controls.Add(Me.TxtAttribCode)
        Me.Pannello5.Controls.Add(Me.TxtAttribDescriz)
        Me.Pannello5.Controls.Add(Me.Label142)
        Me.Pannello5.Controls.Add(Me.Label141)
        Me.Pannello5.Controls.Add(Me.TxtAttribNome)
        Me.Pannello5.Controls.Add(Me.op_dxf_caratt_attrib)
        Me.Pannello5.Controls.Add(Me.txt_dxf_descr)
        Me.Pannello5.Controls.Add(Me.Label16)
        Me.Pannello5.Controls.Add(Me.op_dxf_nome_attrib)
        Me.Pannello5.Controls.Add(Me.txt_dxf_nomestart)
        Me.Pannello5.Controls.Add(Me.op_dxf_nome_seq)
        Me.Pannello5.Controls.Add(Me.op_dxf_ptitopo)
        Me.Pannello5.Controls.Add(Me.op_dxf_unlayer)
        Me.Pannello5.Location = New System.Drawing.Point(10, 65)
        Me.Pannello5.Name = "Pannello5"
        Me.Pannello5.Size = New System.Drawing.Size(420, 260)
        Me.Pannello5.TabIndex = 78
        Me.Pannello5.TabStop = False
        Me.Pannello5.Text = "Opzioni di importazione file DXF"
        Me.Pannello5.Visible = False
        '
        'Label143
        '
        Me.Label143.AutoSize = True
        Me.Label143.Location = New System.Drawing.Point(45, 193)
        Me.Label143.Name = "Label143"
        Me.Label143.Size = New System.Drawing.Size(108, 13)
        Me.Label143.TabIndex = 13
        Me.Label143.Text = "Attributo per codice ="
        '
        'TxtAttribCode
        '
        Me.TxtAttribCode.Enabled = False
        Me.TxtAttribCode.Location = New System.Drawing.Point(178, 190)
        Me.TxtAttribCode.MaxLength = 100
        Me.TxtAttribCode.Name = "TxtAttribCode"
        Me.TxtAttribCode.Size = New System.Drawing.Size(200, 20)
        Me.TxtAttribCode.TabIndex = 12
        Me.TxtAttribCode.Text = "CODICE"
        '
        'TxtAttribDescriz
        '
        Me.TxtAttribDescriz.Enabled = False
        Me.TxtAttribDescriz.Location = New System.Drawing.Point(178, 166)
        Me.TxtAttribDescriz.MaxLength = 100
        Me.TxtAttribDescriz.Name = "TxtAttribDescriz"
        Me.TxtAttribDescriz.Size = New System.Drawing.Size(200, 20)
        Me.TxtAttribDescriz.TabIndex = 11
        Me.TxtAttribDescriz.Text = "DESCRIZIONE"
        '
        'Label142
        '
        Me.Label142.AutoSize = True
        Me.Label142.Location = New System.Drawing.Point(45, 169)
        Me.Label142.Name = "Label142"
        Me.Label142.Size = New System.Drawing.Size(129, 13)
        Me.Label142.TabIndex = 10
        Me.Label142.Text = "Attributo per descrizione ="
        '
        'Label141
        '
        Me.Label141.AutoSize = True
        Me.Label141.Location = New System.Drawing.Point(45, 145)
        Me.Label141.Name = "Label141"
        Me.Label141.Size = New System.Drawing.Size(102, 13)
        Me.Label141.TabIndex = 9
        Me.Label141.Text = "Attributo per nome ="
        '
        'TxtAttribNome
        '
        Me.TxtAttribNome.Enabled = False
        Me.TxtAttribNome.Location = New System.Drawing.Point(178, 142)
        Me.TxtAttribNome.MaxLength = 100
        Me.TxtAttribNome.Name = "TxtAttribNome"
        Me.TxtAttribNome.Size = New System.Drawing.Size(200, 20)
        Me.TxtAttribNome.TabIndex = 8
        Me.TxtAttribNome.Text = "NOME"
        '
        'op_dxf_caratt_attrib
        '
        Me.op_dxf_caratt_attrib.AutoSize = True
        Me.op_dxf_caratt_attrib.Enabled = False
        Me.op_dxf_caratt_attrib.Location = New System.Drawing.Point(27, 120)
        Me.op_dxf_caratt_attrib.Name = "op_dxf_caratt_attrib"
        Me.op_dxf_caratt_attrib.Size = New System.Drawing.Size(190, 17)
        Me.op_dxf_caratt_attrib.TabIndex = 7
        Me.op_dxf_caratt_attrib.Text = "Proprietà punto da attributi blocco :"
        Me.op_dxf_caratt_attrib.UseVisualStyleBackColor = True
        '
        'txt_dxf_descr
        '
        Me.txt_dxf_descr.Enabled = False
        Me.txt_dxf_descr.Location = New System.Drawing.Point(157, 225)
        Me.txt_dxf_descr.Name = "txt_dxf_descr"
        Me.txt_dxf_descr.Size = New System.Drawing.Size(180, 20)
        Me.txt_dxf_descr.TabIndex = 6
        Me.txt_dxf_descr.Text = "Punto DXF"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(9, 229)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(143, 13)
        Me.Label16.TabIndex = 5
        Me.Label16.Text = "Descrizione punti di default ="
        '
        'op_dxf_nome_attrib
        '
        Me.op_dxf_nome_attrib.AutoSize = True
        Me.op_dxf_nome_attrib.Enabled = False
        Me.op_dxf_nome_attrib.Location = New System.Drawing.Point(27, 95)
        Me.op_dxf_nome_attrib.Name = "op_dxf_nome_attrib"
        Me.op_dxf_nome_attrib.Size = New System.Drawing.Size(202, 17)
        Me.op_dxf_nome_attrib.TabIndex = 4
        Me.op_dxf_nome_attrib.Text = "Nome punto da primo attributo blocco"
        Me.op_dxf_nome_attrib.UseVisualStyleBackColor = True
        '
        'txt_dxf_nomestart
        '
        Me.txt_dxf_nomestart.Enabled = False
        Me.txt_dxf_nomestart.Location = New System.Drawing.Point(241, 69)
        Me.txt_dxf_nomestart.MaxLength = 6
        Me.txt_dxf_nomestart.Name = "txt_dxf_nomestart"
        Me.txt_dxf_nomestart.Size = New System.Drawing.Size(112, 20)
        Me.txt_dxf_nomestart.TabIndex = 3
        Me.txt_dxf_nomestart.Text = "100"
        '
        'op_dxf_nome_seq
        '
        Me.op_dxf_nome_seq.AutoSize = True
        Me.op_dxf_nome_seq.Checked = True
        Me.op_dxf_nome_seq.Enabled = False
        Me.op_dxf_nome_seq.Location = New System.Drawing.Point(27, 70)
        Me.op_dxf_nome_seq.Name = "op_dxf_nome_seq"
        Me.op_dxf_nome_seq.Size = New System.Drawing.Size(208, 17)
        Me.op_dxf_nome_seq.TabIndex = 2
        Me.op_dxf_nome_seq.TabStop = True
        Me.op_dxf_nome_seq.Text = "Nome punto sequenziale partendo da :"
        Me.op_dxf_nome_seq.UseVisualStyleBackColor = True
        '
        'op_dxf_ptitopo
        '
        Me.op_dxf_ptitopo.AutoSize = True
        Me.op_dxf_ptitopo.Location = New System.Drawing.Point(9, 47)
        Me.op_dxf_ptitopo.Name = "op_dxf_ptitopo"
        Me.op_dxf_ptitopo.Size = New System.Drawing.Size(221, 17)
        Me.op_dxf_ptitopo.TabIndex = 1
        Me.op_dxf_ptitopo.Text = "Trasforma entità punto in punti topografici"
        Me.op_dxf_ptitopo.UseVisualStyleBackColor = True
        '
        'op_dxf_unlayer
        '
        Me.op_dxf_unlayer.AutoSize = True
        Me.op_dxf_unlayer.Location = New System.Drawing.Point(9, 24)
        Me.op_dxf_unlayer.Name = "op_dxf_unlayer"
        Me.op_dxf_unlayer.Size = New System.Drawing.Size(201, 17)
        Me.op_dxf_unlayer.TabIndex = 0
        Me.op_dxf_unlayer.Text = "Importa tutto su layer unico (corrente)"
        Me.op_dxf_unlayer.UseVisualStyleBackColor = True
        '
        'Pannello4
        '
        Me.Pannello4.Controls.Add(Me.txt_segmin_curve)
        Me.Pannello4.Controls.Add(Me.Label44)
        Me.Pannello4.Controls.Add(Me.op_poli_livello)
        Me.Pannello4.Controls.Add(Me.lbl_n_curve)
        Me.Pannello4.Controls.Add(Me.txt_tens_curve)
        Me.Pannello4.Controls.Add(Me.txt_niso_curve)
        Me.Pannello4.Controls.Add(Me.txt_disl_curve)
        Me.Pannello4.Controls.Add(Me.txt_qmax_curve)
        Me.Pannello4.Controls.Add(Me.Label15)
        Me.Pannello4.Controls.Add(Me.Label14)
        Me.Pannello4.Controls.Add(Me.Label13)
        Me.Pannello4.Controls.Add(Me.Label12)
        Me.Pannello4.Controls.Add(Me.Label11)
        Me.Pannello4.Controls.Add(Me.txt_qmin_curve)
        Me.Pannello4.Controls.Add(Me.Label10)
        Me.Pannello4.Controls.Add(Me.lbl_qmax_f3d)
        Me.Pannello4.Controls.Add(Me.Label9)
        Me.Pannello4.Controls.Add(Me.lbl_qmin_f3d)
        Me.Pannello4.Controls.Add(Me.Label8)
        Me.Pannello4.Controls.Add(Me.Label7)
        Me.Pannello4.Controls.Add(Me.lbl_layer_curve_pr)
        Me.Pannello4.Controls.Add(Me.btn_sel_layer_curve_pr)
        Me.Pannello4.Controls.Add(Me.lbl_layer_curve)
        Me.Pannello4.Controls.Add(Me.btn_sel_layer_curve)
        Me.Pannello4.Location = New System.Drawing.Point(10, 65)
        Me.Pannello4.Name = "Pannello4"
        Me.Pannello4.Size = New System.Drawing.Size(420, 292)
        Me.Pannello4.TabIndex = 79
        Me.Pannello4.TabStop = False
        Me.Pannello4.Text = "Proprietà curve di livello"
        Me.Pannello4.Visible = False
        '
        'txt_segmin_curve
        '
        Me.txt_segmin_curve.Location = New System.Drawing.Point(157, 235)
        Me.txt_segmin_curve.MaxLength = 5
        Me.txt_segmin_curve.Name = "txt_segmin_curve"
        Me.txt_segmin_curve.Size = New System.Drawing.Size(100, 20)
        Me.txt_segmin_curve.TabIndex = 44
        Me.txt_segmin_curve.Text = "0.2"
        '
        'Label44
        '
        Me.Label44.AutoSize = True
        Me.Label44.Location = New System.Drawing.Point(7, 239)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(144, 13)
        Me.Label44.TabIndex = 43
        Me.Label44.Text = "Segmento minimo spezzata ="
        '
        'op_poli_livello
        '
        Me.op_poli_livello.AutoSize = True
        Me.op_poli_livello.Location = New System.Drawing.Point(10, 264)
        Me.op_poli_livello.Name = "op_poli_livello"
        Me.op_poli_livello.Size = New System.Drawing.Size(254, 17)
        Me.op_poli_livello.TabIndex = 42
        Me.op_poli_livello.Text = "Genera polilinee di livello 3D al posto delle curve"
        Me.op_poli_livello.UseVisualStyleBackColor = True
        '
        'lbl_n_curve
        '
        Me.lbl_n_curve.AutoSize = True
        Me.lbl_n_curve.Location = New System.Drawing.Point(231, 91)
        Me.lbl_n_curve.Name = "lbl_n_curve"
        Me.lbl_n_curve.Size = New System.Drawing.Size(148, 13)
        Me.lbl_n_curve.TabIndex = 41
        Me.lbl_n_curve.Text = "Numero curve elaborate = . . ."
        '
        'txt_tens_curve
        '
        Me.txt_tens_curve.Location = New System.Drawing.Point(157, 209)
        Me.txt_tens_curve.MaxLength = 5
        Me.txt_tens_curve.Name = "txt_tens_curve"
        Me.txt_tens_curve.Size = New System.Drawing.Size(100, 20)
        Me.txt_tens_curve.TabIndex = 40
        Me.txt_tens_curve.Text = "0.5"
        '
        'txt_niso_curve
        '
        Me.txt_niso_curve.Location = New System.Drawing.Point(375, 183)
        Me.txt_niso_curve.MaxLength = 3
        Me.txt_niso_curve.Name = "txt_niso_curve"
        Me.txt_niso_curve.Size = New System.Drawing.Size(37, 20)
        Me.txt_niso_curve.TabIndex = 39
        Me.txt_niso_curve.Text = "0"
        '
        'txt_disl_curve
        '
        Me.txt_disl_curve.Location = New System.Drawing.Point(120, 183)
        Me.txt_disl_curve.Name = "txt_disl_curve"
        Me.txt_disl_curve.Size = New System.Drawing.Size(100, 20)
        Me.txt_disl_curve.TabIndex = 38
        '
        'txt_qmax_curve
        '
        Me.txt_qmax_curve.Location = New System.Drawing.Point(157, 156)
        Me.txt_qmax_curve.Name = "txt_qmax_curve"
        Me.txt_qmax_curve.Size = New System.Drawing.Size(100, 20)
        Me.txt_qmax_curve.TabIndex = 37
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(231, 186)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(138, 13)
        Me.Label15.TabIndex = 36
        Me.Label15.Text = "Intervallo isoipse principali ="
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(6, 186)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(112, 13)
        Me.Label14.TabIndex = 35
        Me.Label14.Text = "Dislivello delle curve ="
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(7, 213)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(148, 13)
        Me.Label13.TabIndex = 34
        Me.Label13.Text = "Fattore elasticità delle curve ="
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(6, 159)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(140, 13)
        Me.Label12.TabIndex = 33
        Me.Label12.Text = "Quota max. curve di livello ="
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(6, 132)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(137, 13)
        Me.Label11.TabIndex = 32
        Me.Label11.Text = "Quota min. curve di livello ="
        '
        'txt_qmin_curve
        '
        Me.txt_qmin_curve.Location = New System.Drawing.Point(157, 127)
        Me.txt_qmin_curve.Name = "txt_qmin_curve"
        Me.txt_qmin_curve.Size = New System.Drawing.Size(100, 20)
        Me.txt_qmin_curve.TabIndex = 31
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(6, 105)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(117, 13)
        Me.Label10.TabIndex = 30
        Me.Label10.Text = "Quota max. facce 3D ="
        '
        'lbl_qmax_f3d
        '
        Me.lbl_qmax_f3d.BackColor = System.Drawing.SystemColors.Info
        Me.lbl_qmax_f3d.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_qmax_f3d.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lbl_qmax_f3d.Location = New System.Drawing.Point(123, 103)
        Me.lbl_qmax_f3d.Name = "lbl_qmax_f3d"
        Me.lbl_qmax_f3d.Size = New System.Drawing.Size(100, 16)
        Me.lbl_qmax_f3d.TabIndex = 29
        Me.lbl_qmax_f3d.Text = "Label9"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(6, 78)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(114, 13)
        Me.Label9.TabIndex = 28
        Me.Label9.Text = "Quota min. facce 3D ="
        '
        'lbl_qmin_f3d
        '
        Me.lbl_qmin_f3d.BackColor = System.Drawing.SystemColors.Info
        Me.lbl_qmin_f3d.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_qmin_f3d.ForeColor = System.Drawing.Color.Blue
        Me.lbl_qmin_f3d.Location = New System.Drawing.Point(123, 75)
        Me.lbl_qmin_f3d.Name = "lbl_qmin_f3d"
        Me.lbl_qmin_f3d.Size = New System.Drawing.Size(100, 16)
        Me.lbl_qmin_f3d.TabIndex = 27
        Me.lbl_qmin_f3d.Text = "Label9"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(6, 51)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(116, 13)
        Me.Label8.TabIndex = 26
        Me.Label8.Text = "Layer curve principali ="
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(6, 24)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(108, 13)
        Me.Label7.TabIndex = 25
        Me.Label7.Text = "Layer curve normali ="
        '
        'lbl_layer_curve_pr
        '
        Me.lbl_layer_curve_pr.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_layer_curve_pr.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_layer_curve_pr.Location = New System.Drawing.Point(123, 48)
        Me.lbl_layer_curve_pr.Name = "lbl_layer_curve_pr"
        Me.lbl_layer_curve_pr.Size = New System.Drawing.Size(260, 18)
        Me.lbl_layer_curve_pr.TabIndex = 14
        Me.lbl_layer_curve_pr.Text = "Vari"
        Me.lbl_layer_curve_pr.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btn_sel_layer_curve_pr
        '
        Me.btn_sel_layer_curve_pr.Location = New System.Drawing.Point(387, 45)
        Me.btn_sel_layer_curve_pr.Name = "btn_sel_layer_curve_pr"
        Me.btn_sel_layer_curve_pr.Size = New System.Drawing.Size(25, 25)
        Me.btn_sel_layer_curve_pr.TabIndex = 15
        Me.btn_sel_layer_curve_pr.Text = "..."
        Me.btn_sel_layer_curve_pr.UseVisualStyleBackColor = True
        '
        'lbl_layer_curve
        '
        Me.lbl_layer_curve.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_layer_curve.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_layer_curve.Location = New System.Drawing.Point(123, 21)
        Me.lbl_layer_curve.Name = "lbl_layer_curve"
        Me.lbl_layer_curve.Size = New System.Drawing.Size(260, 18)
        Me.lbl_layer_curve.TabIndex = 12
        Me.lbl_layer_curve.Text = "Vari"
        Me.lbl_layer_curve.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btn_sel_layer_curve
        '
        Me.btn_sel_layer_curve.Location = New System.Drawing.Point(387, 18)
        Me.btn_sel_layer_curve.Name = "btn_sel_layer_curve"
        Me.btn_sel_layer_curve.Size = New System.Drawing.Size(25, 25)
        Me.btn_sel_layer_curve.TabIndex = 13
        Me.btn_sel_layer_curve.Text = "..."
        Me.btn_sel_layer_curve.UseVisualStyleBackColor = True
        '
        'Pannello11
        '
        Me.Pannello11.Controls.Add(Me.ListTraspDEM)
        Me.Pannello11.Controls.Add(Me.Label34)
        Me.Pannello11.Controls.Add(Me.TxtNomeDEM)
        Me.Pannello11.Controls.Add(Me.Label35)
        Me.Pannello11.Controls.Add(Me.BtnModifFileDEM)
        Me.Pannello11.Controls.Add(Me.Label36)
        Me.Pannello11.Controls.Add(Me.LblLayerDEM)
        Me.Pannello11.Controls.Add(Me.BtnSelLayerDEM)
        Me.Pannello11.Controls.Add(Me.LblFileDEM)
        Me.Pannello11.Controls.Add(Me.Label39)
        Me.Pannello11.Controls.Add(Me.LblInfoDEM)
        Me.Pannello11.Location = New System.Drawing.Point(10, 65)
        Me.Pannello11.Name = "Pannello11"
        Me.Pannello11.Size = New System.Drawing.Size(420, 210)
        Me.Pannello11.TabIndex = 80
        Me.Pannello11.TabStop = False
        Me.Pannello11.Text = "Proprietà DEM (Digital Elevation Model)"
        Me.Pannello11.Visible = False
        '
        'ListTraspDEM
        '
        Me.ListTraspDEM.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ListTraspDEM.FormattingEnabled = True
        Me.ListTraspDEM.Location = New System.Drawing.Point(154, 80)
        Me.ListTraspDEM.Name = "ListTraspDEM"
        Me.ListTraspDEM.Size = New System.Drawing.Size(60, 21)
        Me.ListTraspDEM.TabIndex = 30
        '
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.Location = New System.Drawing.Point(12, 84)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(132, 13)
        Me.Label34.TabIndex = 29
        Me.Label34.Text = "Trasparenza griglia DEM ="
        '
        'TxtNomeDEM
        '
        Me.TxtNomeDEM.Location = New System.Drawing.Point(58, 20)
        Me.TxtNomeDEM.MaxLength = 30
        Me.TxtNomeDEM.Name = "TxtNomeDEM"
        Me.TxtNomeDEM.Size = New System.Drawing.Size(325, 20)
        Me.TxtNomeDEM.TabIndex = 28
        '
        'Label35
        '
        Me.Label35.AutoSize = True
        Me.Label35.Location = New System.Drawing.Point(12, 24)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(44, 13)
        Me.Label35.TabIndex = 27
        Me.Label35.Text = "Nome ="
        '
        'BtnModifFileDEM
        '
        Me.BtnModifFileDEM.Location = New System.Drawing.Point(9, 174)
        Me.BtnModifFileDEM.Name = "BtnModifFileDEM"
        Me.BtnModifFileDEM.Size = New System.Drawing.Size(79, 25)
        Me.BtnModifFileDEM.TabIndex = 26
        Me.BtnModifFileDEM.Text = "Modifica file"
        Me.BtnModifFileDEM.UseVisualStyleBackColor = True
        '
        'Label36
        '
        Me.Label36.AutoSize = True
        Me.Label36.Location = New System.Drawing.Point(12, 49)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(42, 13)
        Me.Label36.TabIndex = 24
        Me.Label36.Text = "Layer ="
        '
        'LblLayerDEM
        '
        Me.LblLayerDEM.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.LblLayerDEM.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LblLayerDEM.Location = New System.Drawing.Point(58, 46)
        Me.LblLayerDEM.Name = "LblLayerDEM"
        Me.LblLayerDEM.Size = New System.Drawing.Size(325, 18)
        Me.LblLayerDEM.TabIndex = 22
        Me.LblLayerDEM.Text = "Layer"
        Me.LblLayerDEM.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'BtnSelLayerDEM
        '
        Me.BtnSelLayerDEM.Location = New System.Drawing.Point(389, 43)
        Me.BtnSelLayerDEM.Name = "BtnSelLayerDEM"
        Me.BtnSelLayerDEM.Size = New System.Drawing.Size(25, 25)
        Me.BtnSelLayerDEM.TabIndex = 23
        Me.BtnSelLayerDEM.Text = "..."
        Me.BtnSelLayerDEM.UseVisualStyleBackColor = True
        '
        'LblFileDEM
        '
        Me.LblFileDEM.BackColor = System.Drawing.SystemColors.Info
        Me.LblFileDEM.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LblFileDEM.Location = New System.Drawing.Point(9, 153)
        Me.LblFileDEM.Name = "LblFileDEM"
        Me.LblFileDEM.Size = New System.Drawing.Size(405, 18)
        Me.LblFileDEM.TabIndex = 18
        Me.LblFileDEM.Text = "File nuvola ..."
        '
        'Label39
        '
        Me.Label39.AutoSize = True
        Me.Label39.Location = New System.Drawing.Point(12, 138)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(117, 13)
        Me.Label39.TabIndex = 15
        Me.Label39.Text = "File di memorizzazione :"
        '
        'LblInfoDEM
        '
        Me.LblInfoDEM.AutoSize = True
        Me.LblInfoDEM.Location = New System.Drawing.Point(12, 113)
        Me.LblInfoDEM.Name = "LblInfoDEM"
        Me.LblInfoDEM.Size = New System.Drawing.Size(140, 13)
        Me.LblInfoDEM.TabIndex = 14
        Me.LblInfoDEM.Text = "Griglia di n colonne x n righe"
        '
        'Pannello14
        '
        Me.Pannello14.Controls.Add(Me.Label47)
        Me.Pannello14.Controls.Add(Me.txt_aprox_rasvett)
        Me.Pannello14.Controls.Add(Me.Label46)
        Me.Pannello14.Controls.Add(Me.op_linee_rasvett)
        Me.Pannello14.Controls.Add(Me.op_poli_rasvett)
        Me.Pannello14.Controls.Add(Me.Label45)
        Me.Pannello14.Controls.Add(Me.lbl_layer_vettras)
        Me.Pannello14.Controls.Add(Me.btn_sel_layer_vettras)
        Me.Pannello14.Location = New System.Drawing.Point(10, 65)
        Me.Pannello14.Name = "Pannello14"
        Me.Pannello14.Size = New System.Drawing.Size(420, 145)
        Me.Pannello14.TabIndex = 81
        Me.Pannello14.TabStop = False
        Me.Pannello14.Text = "Vettorizza immagine raster"
        Me.Pannello14.Visible = False
        '
        'Label47
        '
        Me.Label47.AutoSize = True
        Me.Label47.Location = New System.Drawing.Point(300, 114)
        Me.Label47.Name = "Label47"
        Me.Label47.Size = New System.Drawing.Size(70, 13)
        Me.Label47.TabIndex = 49
        Me.Label47.Text = "( da 1 a 100 )"
        '
        'txt_aprox_rasvett
        '
        Me.txt_aprox_rasvett.Location = New System.Drawing.Point(234, 109)
        Me.txt_aprox_rasvett.MaxLength = 5
        Me.txt_aprox_rasvett.Name = "txt_aprox_rasvett"
        Me.txt_aprox_rasvett.Size = New System.Drawing.Size(60, 20)
        Me.txt_aprox_rasvett.TabIndex = 48
        Me.txt_aprox_rasvett.Text = "14"
        '
        'Label46
        '
        Me.Label46.AutoSize = True
        Me.Label46.Location = New System.Drawing.Point(7, 113)
        Me.Label46.Name = "Label46"
        Me.Label46.Size = New System.Drawing.Size(225, 13)
        Me.Label46.TabIndex = 47
        Me.Label46.Text = "Grado approssimazione riconoscimento linee ="
        '
        'op_linee_rasvett
        '
        Me.op_linee_rasvett.AutoSize = True
        Me.op_linee_rasvett.Location = New System.Drawing.Point(9, 49)
        Me.op_linee_rasvett.Name = "op_linee_rasvett"
        Me.op_linee_rasvett.Size = New System.Drawing.Size(85, 17)
        Me.op_linee_rasvett.TabIndex = 46
        Me.op_linee_rasvett.Text = "Genera linee"
        Me.op_linee_rasvett.UseVisualStyleBackColor = True
        '
        'op_poli_rasvett
        '
        Me.op_poli_rasvett.AutoSize = True
        Me.op_poli_rasvett.Checked = True
        Me.op_poli_rasvett.Location = New System.Drawing.Point(9, 26)
        Me.op_poli_rasvett.Name = "op_poli_rasvett"
        Me.op_poli_rasvett.Size = New System.Drawing.Size(101, 17)
        Me.op_poli_rasvett.TabIndex = 45
        Me.op_poli_rasvett.TabStop = True
        Me.op_poli_rasvett.Text = "Genera polilinee"
        Me.op_poli_rasvett.UseVisualStyleBackColor = True
        '
        'Label45
        '
        Me.Label45.AutoSize = True
        Me.Label45.Location = New System.Drawing.Point(6, 80)
        Me.Label45.Name = "Label45"
        Me.Label45.Size = New System.Drawing.Size(104, 13)
        Me.Label45.TabIndex = 44
        Me.Label45.Text = "Layer nuove entità ="
        '
        'lbl_layer_vettras
        '
        Me.lbl_layer_vettras.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.lbl_layer_vettras.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl_layer_vettras.Location = New System.Drawing.Point(110, 77)
        Me.lbl_layer_vettras.Name = "lbl_layer_vettras"
        Me.lbl_layer_vettras.Size = New System.Drawing.Size(273, 18)
        Me.lbl_layer_vettras.TabIndex = 14
        Me.lbl_layer_vettras.Text = "LAYER_DEFAULT"
        Me.lbl_layer_vettras.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btn_sel_layer_vettras
        '
        Me.btn_sel_layer_vettras.Location = New System.Drawing.Point(387, 74)
        Me.btn_sel_layer_vettras.Name = "btn_sel_layer_vettras"
        Me.btn_sel_layer_vettras.Size = New System.Drawing.Size(25, 25)
        Me.btn_sel_layer_vettras.TabIndex = 15
        Me.btn_sel_layer_vettras.Text = "..."
        Me.btn_sel_layer_vettras.UseVisualStyleBackColor = True
        '
        'btn_annulla
        '
        Me.btn_annulla.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btn_annulla.Image = CType(resources.GetObject("btn_annulla.Image"), System.Drawing.Image)
        Me.btn_annulla.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_annulla.Location = New System.Drawing.Point(309, 396)
        Me.btn_annulla.Name = "btn_annulla"
        Me.btn_annulla.Size = New System.Drawing.Size(120, 40)
        Me.btn_annulla.TabIndex = 58
        Me.btn_annulla.Text = "&Annulla"
        Me.btn_annulla.UseVisualStyleBackColor = True
        '
        'btn_sel
        '
        Me.btn_sel.Image = CType(resources.GetObject("btn_sel.Image"), System.Drawing.Image)
        Me.btn_sel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_sel.Location = New System.Drawing.Point(183, 396)
        Me.btn_sel.Name = "btn_sel"
        Me.btn_sel.Size = New System.Drawing.Size(120, 40)
        Me.btn_sel.TabIndex = 57
        Me.btn_sel.Text = "&Conferma"
        Me.btn_sel.UseVisualStyleBackColor = True
        '
        'frm_OpCalc
        '
        Me.AcceptButton = Me.btn_sel
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btn_annulla
        Me.ClientSize = New System.Drawing.Size(441, 444)
        Me.ControlBox = False
        Me.Controls.Add(Me.Pannello19)
        Me.Controls.Add(Me.Pannello2)
        Me.Controls.Add(Me.Pannello7)
        Me.Controls.Add(Me.Pannello6)
        Me.Controls.Add(Me.Pannello5)
        Me.Controls.Add(Me.Pannello4)
        Me.Controls.Add(Me.Pannello1)
        Me.Controls.Add(Me.Pannello15)
        Me.Controls.Add(Me.Pannello14)
        Me.Controls.Add(Me.Pannello11)
        Me.Controls.Add(Me.btn_annulla)
        Me.Controls.Add(Me.lbl_istruz)
        Me.Controls.Add(Me.btn_sel)
        Me.Name = "frm_OpCalc"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Opzioni di calcolo"
        Me.Pannello1.ResumeLayout(False)
        Me.Pannello2.ResumeLayout(False)
        Me.Pannello2.PerformLayout()
        Me.Pannello6.ResumeLayout(False)
        Me.Pannello6.PerformLayout()
        Me.Pannello7.ResumeLayout(False)
        Me.Pannello7.PerformLayout()
        Me.GroupBoxGeograficge.ResumeLayout(False)
        Me.GroupBoxGeograficge.PerformLayout()
        Me.Pannello15.ResumeLayout(False)
        Me.Pannello15.PerformLayout()
        Me.Pannello19.ResumeLayout(False)
        Me.Pannello19.PerformLayout()
        Me.Pannello5.ResumeLayout(False)
        Me.Pannello5.PerformLayout()
        Me.Pannello4.ResumeLayout(False)
        Me.Pannello4.PerformLayout()
        Me.Pannello11.ResumeLayout(False)
        Me.Pannello11.PerformLayout()
        Me.Pannello14.ResumeLayout(False)
        Me.Pannello14.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Pannello1 As System.Windows.Forms.GroupBox
    Friend WithEvents btn_annulla As System.Windows.Forms.Button
    Friend WithEvents btn_sel As System.Windows.Forms.Button
    Friend WithEvents lbl_istruz As System.Windows.Forms.Label
    Friend WithEvents ListDis As System.Windows.Forms.ListView
    Friend WithEvents Pannello2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lbl_file_img As System.Windows.Forms.Label
    Friend WithEvents btn_sel_folder As System.Windows.Forms.Button
    Friend WithEvents txt_ras_scalaY As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txt_ras_scalaX As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txt_ras_orig_y As System.Windows.Forms.TextBox
    Friend WithEvents txt_ras_orig_x As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents lbl_layer_ras As System.Windows.Forms.Label
    Friend WithEvents btn_sel_layer As System.Windows.Forms.Button
    Friend WithEvents Pannello6 As System.Windows.Forms.GroupBox
    Friend WithEvents TxtRinomSeq As System.Windows.Forms.TextBox
    Friend WithEvents OpRinomSeq As System.Windows.Forms.RadioButton
    Friend WithEvents TxtRinomPoste As System.Windows.Forms.TextBox
    Friend WithEvents OpRinomPoste As System.Windows.Forms.RadioButton
    Friend WithEvents TxtRinomAnte As System.Windows.Forms.TextBox
    Friend WithEvents OpRinomAnte As System.Windows.Forms.RadioButton
    Friend WithEvents OpRinomNessuna As System.Windows.Forms.RadioButton
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Pannello7 As System.Windows.Forms.GroupBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents OpTabASCII As System.Windows.Forms.CheckBox
    Friend WithEvents TxtSepASCII As System.Windows.Forms.TextBox
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents TxtSuffASCII As System.Windows.Forms.TextBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents TxtPrefASCII As System.Windows.Forms.TextBox
    Friend WithEvents OpInvertiASCII As System.Windows.Forms.CheckBox
    Friend WithEvents RasLblInfoGen As System.Windows.Forms.Label
    Friend WithEvents Label41 As System.Windows.Forms.Label
    Friend WithEvents Pannello15 As System.Windows.Forms.GroupBox
    Friend WithEvents Label48 As System.Windows.Forms.Label
    Friend WithEvents TxtRaggRicTxt As System.Windows.Forms.TextBox
    Friend WithEvents OpPtTxt_Code As System.Windows.Forms.RadioButton
    Friend WithEvents OpPtTxt_Descriz As System.Windows.Forms.RadioButton
    Friend WithEvents OpPtTxt_Quota As System.Windows.Forms.RadioButton
    Friend WithEvents OpPtTxt_Nome As System.Windows.Forms.RadioButton
    Friend WithEvents Pannello19 As System.Windows.Forms.GroupBox
    Friend WithEvents Label69 As System.Windows.Forms.Label
    Friend WithEvents LblLayerPtiCar As System.Windows.Forms.Label
    Friend WithEvents BtnLayerPtiCar As System.Windows.Forms.Button
    Friend WithEvents TxtStartPtiCar As System.Windows.Forms.TextBox
    Friend WithEvents Label70 As System.Windows.Forms.Label
    Friend WithEvents OpPtiCarVP As System.Windows.Forms.CheckBox
    Friend WithEvents OpPtiCarML As System.Windows.Forms.CheckBox
    Friend WithEvents Label71 As System.Windows.Forms.Label
    Friend WithEvents OpPtiCarEL As System.Windows.Forms.CheckBox
    Friend WithEvents OpPtiCarVF As System.Windows.Forms.CheckBox
    Friend WithEvents OpPtiCarVC As System.Windows.Forms.CheckBox
    Friend WithEvents OpPtiCarCA As System.Windows.Forms.CheckBox
    Friend WithEvents OpPtiCarCC As System.Windows.Forms.CheckBox
    Friend WithEvents OpPtiCacPC As System.Windows.Forms.CheckBox
    Friend WithEvents OpPtiCarIT As System.Windows.Forms.CheckBox
    Friend WithEvents OpPtiCarNoDoppi As System.Windows.Forms.CheckBox
    Friend WithEvents Pannello5 As System.Windows.Forms.GroupBox
    Friend WithEvents Label143 As System.Windows.Forms.Label
    Friend WithEvents TxtAttribCode As System.Windows.Forms.TextBox
    Friend WithEvents TxtAttribDescriz As System.Windows.Forms.TextBox
    Friend WithEvents Label142 As System.Windows.Forms.Label
    Friend WithEvents Label141 As System.Windows.Forms.Label
    Friend WithEvents TxtAttribNome As System.Windows.Forms.TextBox
    Friend WithEvents op_dxf_caratt_attrib As System.Windows.Forms.RadioButton
    Friend WithEvents txt_dxf_descr As System.Windows.Forms.TextBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents op_dxf_nome_attrib As System.Windows.Forms.RadioButton
    Friend WithEvents txt_dxf_nomestart As System.Windows.Forms.TextBox
    Friend WithEvents op_dxf_nome_seq As System.Windows.Forms.RadioButton
    Friend WithEvents op_dxf_ptitopo As System.Windows.Forms.CheckBox
    Friend WithEvents op_dxf_unlayer As System.Windows.Forms.CheckBox
    Friend WithEvents Pannello4 As System.Windows.Forms.GroupBox
    Friend WithEvents txt_segmin_curve As System.Windows.Forms.TextBox
    Friend WithEvents Label44 As System.Windows.Forms.Label
    Friend WithEvents op_poli_livello As System.Windows.Forms.CheckBox
    Friend WithEvents lbl_n_curve As System.Windows.Forms.Label
    Friend WithEvents txt_tens_curve As System.Windows.Forms.TextBox
    Friend WithEvents txt_niso_curve As System.Windows.Forms.TextBox
    Friend WithEvents txt_disl_curve As System.Windows.Forms.TextBox
    Friend WithEvents txt_qmax_curve As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents txt_qmin_curve As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents lbl_qmax_f3d As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents lbl_qmin_f3d As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents lbl_layer_curve_pr As System.Windows.Forms.Label
    Friend WithEvents btn_sel_layer_curve_pr As System.Windows.Forms.Button
    Friend WithEvents lbl_layer_curve As System.Windows.Forms.Label
    Friend WithEvents btn_sel_layer_curve As System.Windows.Forms.Button
    Friend WithEvents Pannello11 As System.Windows.Forms.GroupBox
    Friend WithEvents ListTraspDEM As System.Windows.Forms.ComboBox
    Friend WithEvents Label34 As System.Windows.Forms.Label
    Friend WithEvents TxtNomeDEM As System.Windows.Forms.TextBox
    Friend WithEvents Label35 As System.Windows.Forms.Label
    Friend WithEvents BtnModifFileDEM As System.Windows.Forms.Button
    Friend WithEvents Label36 As System.Windows.Forms.Label
    Friend WithEvents LblLayerDEM As System.Windows.Forms.Label
    Friend WithEvents BtnSelLayerDEM As System.Windows.Forms.Button
    Friend WithEvents LblFileDEM As System.Windows.Forms.Label
    Friend WithEvents Label39 As System.Windows.Forms.Label
    Friend WithEvents LblInfoDEM As System.Windows.Forms.Label
    Friend WithEvents Pannello14 As System.Windows.Forms.GroupBox
    Friend WithEvents Label47 As System.Windows.Forms.Label
    Friend WithEvents txt_aprox_rasvett As System.Windows.Forms.TextBox
    Friend WithEvents Label46 As System.Windows.Forms.Label
    Friend WithEvents op_linee_rasvett As System.Windows.Forms.RadioButton
    Friend WithEvents op_poli_rasvett As System.Windows.Forms.RadioButton
    Friend WithEvents Label45 As System.Windows.Forms.Label
    Friend WithEvents lbl_layer_vettras As System.Windows.Forms.Label
    Friend WithEvents btn_sel_layer_vettras As System.Windows.Forms.Button
    Friend WithEvents CheckedListBoxSelezione As System.Windows.Forms.CheckedListBox
    Friend WithEvents GroupBoxGeograficge As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButtonSessaD As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonSessaG As System.Windows.Forms.RadioButton
    Friend WithEvents CheckBoxIntestazione As System.Windows.Forms.CheckBox
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_CodiciPto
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
    'Non modificarla mei nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_CodiciPto))
        Me.btn_annulla = New System.Windows.Forms.Button()
        Me.ListSimboli = New System.Windows.Forms.ComboBox()
        Me.TabControlCode = New System.Windows.Forms.TabControl()
        Me.TabPageCodeP = New System.Windows.Forms.TabPage()
        Me.BtnOpen = New System.Windows.Forms.Button()
        Me.BtnSalva = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ListCodifiche = New System.Windows.Forms.ComboBox()
        Me.btn_elim_code = New System.Windows.Forms.Button()
        Me.btn_new = New System.Windows.Forms.Button()
        Me.GridCodici = New System.Windows.Forms.DataGridView()
        Me.TabPageCodeC = New System.Windows.Forms.TabPage()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.TxtFPNP = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.TxtFILNC = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.TxtFIPNC = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.TxtCarSep = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.TxtFIP = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.TxtFP = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.TxtIP = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TxtFIL = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TxtFL = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TxtIL = New System.Windows.Forms.TextBox()
        Me.LabelTit = New System.Windows.Forms.Label()
        Me.TabControlCode.SuspendLayout()
        Me.TabPageCodeP.SuspendLayout()
        CType(Me.GridCodici, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPageCodeC.SuspendLayout()
        Me.SuspendLayout()
        '
        'btn_annulla
        '
        Me.btn_annulla.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btn_annulla.Image = CType(resources.GetObject("btn_annulla.Image"), System.Drawing.Image)
        Me.btn_annulla.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_annulla.Location = New System.Drawing.Point(774, 528)
        Me.btn_annulla.Name = "btn_annulla"
        Me.btn_annulla.Padding = New System.Windows.Forms.Padding(3)
        Me.btn_annulla.Size = New System.Drawing.Size(115, 40)
        Me.btn_annulla.TabIndex = 12
        Me.btn_annulla.Text = "C&hiudi"
        Me.btn_annulla.UseVisualStyleBackColor = True
        '
        'ListSimboli
        '
        Me.ListSimboli.Font = New System.Drawing.Font("Arial", 10.0!)
        Me.ListSimboli.FormattingEnabled = True
        Me.ListSimboli.Location = New System.Drawing.Point(6, 532)
        Me.ListSimboli.Name = "ListSimboli"
        Me.ListSimboli.Size = New System.Drawing.Size(161, 24)
        Me.ListSimboli.TabIndex = 17
        Me.ListSimboli.Visible = False
        '
        'TabControlCode
        '
        Me.TabControlCode.Controls.Add(Me.TabPageCodeP)
        Me.TabControlCode.Controls.Add(Me.TabPageCodeC)
        Me.TabControlCode.Location = New System.Drawing.Point(6, 6)
        Me.TabControlCode.Name = "TabControlCode"
        Me.TabControlCode.SelectedIndex = 0
        Me.TabControlCode.Size = New System.Drawing.Size(883, 515)
        Me.TabControlCode.TabIndex = 20
        '
        'TabPageCodeP
        '
        Me.TabPageCodeP.Controls.Add(Me.BtnOpen)
        Me.TabPageCodeP.Controls.Add(Me.BtnSalva)
        Me.TabPageCodeP.Controls.Add(Me.Label1)
        Me.TabPageCodeP.Controls.Add(Me.ListCodifiche)
        Me.TabPageCodeP.Controls.Add(Me.btn_elim_code)
        Me.TabPageCodeP.Controls.Add(Me.btn_new)
        Me.TabPageCodeP.Controls.Add(Me.GridCodici)
        Me.TabPageCodeP.Location = New System.Drawing.Point(4, 22)
        Me.TabPageCodeP.Name = "TabPageCodeP"
        Me.TabPageCodeP.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageCodeP.Size = New System.Drawing.Size(875, 489)
        Me.TabPageCodeP.TabIndex = 0
        Me.TabPageCodeP.Text = "Codici di punto"
        Me.TabPageCodeP.UseVisualStyleBackColor = True
        '
        'BtnOpen
        '
        Me.BtnOpen.Image = CType(resources.GetObject("BtnOpen.Image"), System.Drawing.Image)
        Me.BtnOpen.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnOpen.Location = New System.Drawing.Point(289, 6)
        Me.BtnOpen.Name = "BtnOpen"
        Me.BtnOpen.Size = New System.Drawing.Size(130, 30)
        Me.BtnOpen.TabIndex = 33
        Me.BtnOpen.Text = "&Apri lista"
        Me.BtnOpen.UseVisualStyleBackColor = True
        '
        'BtnSalva
        '
        Me.BtnSalva.Image = CType(resources.GetObject("BtnSalva.Image"), System.Drawing.Image)
        Me.BtnSalva.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnSalva.Location = New System.Drawing.Point(425, 6)
        Me.BtnSalva.Name = "BtnSalva"
        Me.BtnSalva.Size = New System.Drawing.Size(130, 30)
        Me.BtnSalva.TabIndex = 32
        Me.BtnSalva.Text = "&Salva lista"
        Me.BtnSalva.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(574, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(115, 13)
        Me.Label1.TabIndex = 31
        Me.Label1.Text = "Lista dei codici attiva ="
        '
        'ListCodifiche
        '
        Me.ListCodifiche.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ListCodifiche.FormattingEnabled = True
        Me.ListCodifiche.Location = New System.Drawing.Point(695, 11)
        Me.ListCodifiche.Name = "ListCodifiche"
        Me.ListCodifiche.Size = New System.Drawing.Size(171, 21)
        Me.ListCodifiche.TabIndex = 30
        '
        'btn_elim_code
        '
        Me.btn_elim_code.Image = CType(resources.GetObject("btn_elim_code.Image"), System.Drawing.Image)
        Me.btn_elim_code.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_elim_code.Location = New System.Drawing.Point(142, 6)
        Me.btn_elim_code.Name = "btn_elim_code"
        Me.btn_elim_code.Size = New System.Drawing.Size(130, 30)
        Me.btn_elim_code.TabIndex = 29
        Me.btn_elim_code.Text = "&Elimina codice"
        Me.btn_elim_code.UseVisualStyleBackColor = True
        '
        'btn_new
        '
        Me.btn_new.Image = CType(resources.GetObject("btn_new.Image"), System.Drawing.Image)
        Me.btn_new.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_new.Location = New System.Drawing.Point(6, 6)
        Me.btn_new.Name = "btn_new"
        Me.btn_new.Size = New System.Drawing.Size(130, 30)
        Me.btn_new.TabIndex = 28
        Me.btn_new.Text = "&Nuovo codice"
        Me.btn_new.UseVisualStyleBackColor = True
        '
        'GridCodici
        '
        Me.GridCodici.AllowUserToAddRows = False
        Me.GridCodici.AllowUserToDeleteRows = False
        Me.GridCodici.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.GridCodici.Location = New System.Drawing.Point(6, 41)
        Me.GridCodici.Name = "GridCodici"
        Me.GridCodici.Size = New System.Drawing.Size(860, 441)
        Me.GridCodici.TabIndex = 27
        '
        'TabPageCodeC
        '
        Me.TabPageCodeC.Controls.Add(Me.Label17)
        Me.TabPageCodeC.Controls.Add(Me.Label16)
        Me.TabPageCodeC.Controls.Add(Me.Label15)
        Me.TabPageCodeC.Controls.Add(Me.Label14)
        Me.TabPageCodeC.Controls.Add(Me.TxtFPNP)
        Me.TabPageCodeC.Controls.Add(Me.Label13)
        Me.TabPageCodeC.Controls.Add(Me.TxtFILNC)
        Me.TabPageCodeC.Controls.Add(Me.Label12)
        Me.TabPageCodeC.Controls.Add(Me.TxtFIPNC)
        Me.TabPageCodeC.Controls.Add(Me.Label11)
        Me.TabPageCodeC.Controls.Add(Me.Label10)
        Me.TabPageCodeC.Controls.Add(Me.TxtCarSep)
        Me.TabPageCodeC.Controls.Add(Me.Label6)
        Me.TabPageCodeC.Controls.Add(Me.Label7)
        Me.TabPageCodeC.Controls.Add(Me.TxtFIP)
        Me.TabPageCodeC.Controls.Add(Me.Label8)
        Me.TabPageCodeC.Controls.Add(Me.TxtFP)
        Me.TabPageCodeC.Controls.Add(Me.Label9)
        Me.TabPageCodeC.Controls.Add(Me.TxtIP)
        Me.TabPageCodeC.Controls.Add(Me.Label5)
        Me.TabPageCodeC.Controls.Add(Me.Label4)
        Me.TabPageCodeC.Controls.Add(Me.TxtFIL)
        Me.TabPageCodeC.Controls.Add(Me.Label3)
        Me.TabPageCodeC.Controls.Add(Me.TxtFL)
        Me.TabPageCodeC.Controls.Add(Me.Label2)
        Me.TabPageCodeC.Controls.Add(Me.TxtIL)
        Me.TabPageCodeC.Controls.Add(Me.LabelTit)
        Me.TabPageCodeC.Location = New System.Drawing.Point(4, 22)
        Me.TabPageCodeC.Name = "TabPageCodeC"
        Me.TabPageCodeC.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageCodeC.Size = New System.Drawing.Size(875, 489)
        Me.TabPageCodeC.TabIndex = 1
        Me.TabPageCodeC.Text = "Codici di controllo"
        Me.TabPageCodeC.UseVisualStyleBackColor = True
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(15, 154)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(325, 26)
        Me.Label17.TabIndex = 56
        Me.Label17.Text = "( Con nuovo codice di punto. Inserire il nuovo codice dopo il codice" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & " di co" & _
    "ntrollo separato dal carattere separatore)"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(400, 211)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(307, 26)
        Me.Label16.TabIndex = 55
        Me.Label16.Text = "( Inserire il nome del punto di chiusura dopo il codice di controllo" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "separato dal" & _
    " carattere separatore )"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(400, 154)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(336, 26)
        Me.Label15.TabIndex = 54
        Me.Label15.Text = "( Con nuovo codice di punto. Inserire il nuovo codice dopo il codice di" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & " controllo separato " & _
    "dal carattere separatore)"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(400, 191)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(193, 13)
        Me.Label14.TabIndex = 53
        Me.Label14.Text = "Codice fine polilinea su punto imposto ="
        '
        'TxtFPNP
        '
        Me.TxtFPNP.Location = New System.Drawing.Point(607, 188)
        Me.TxtFPNP.Name = "TxtFPNP"
        Me.TxtFPNP.Size = New System.Drawing.Size(120, 20)
        Me.TxtFPNP.TabIndex = 52
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(15, 134)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(185, 13)
        Me.Label13.TabIndex = 51
        Me.Label13.Text = "Codice fine linea e inizio successiva =" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'TxtFILNC
        '
        Me.TxtFILNC.Location = New System.Drawing.Point(206, 131)
        Me.TxtFILNC.Name = "TxtFILNC"
        Me.TxtFILNC.Size = New System.Drawing.Size(120, 20)
        Me.TxtFILNC.TabIndex = 50
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(400, 134)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(201, 13)
        Me.Label12.TabIndex = 49
        Me.Label12.Text = "Codice fine polilinea e inizio successiva =" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'TxtFIPNC
        '
        Me.TxtFIPNC.Location = New System.Drawing.Point(607, 131)
        Me.TxtFIPNC.Name = "TxtFIPNC"
        Me.TxtFIPNC.Size = New System.Drawing.Size(120, 20)
        Me.TxtFIPNC.TabIndex = 48
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(400, 279)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(300, 13)
        Me.Label11.TabIndex = 47
        Me.Label11.Text = "(carattere che separa il codice di punto dal codice di controllo)"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(236, 279)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(112, 13)
        Me.Label10.TabIndex = 46
        Me.Label10.Text = "Carattere separatore ="
        '
        'TxtCarSep
        '
        Me.TxtCarSep.Location = New System.Drawing.Point(354, 276)
        Me.TxtCarSep.MaxLength = 1
        Me.TxtCarSep.Name = "TxtCarSep"
        Me.TxtCarSep.Size = New System.Drawing.Size(40, 20)
        Me.TxtCarSep.TabIndex = 45
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(400, 30)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(68, 13)
        Me.Label6.TabIndex = 44
        Me.Label6.Text = "POLILINEE :"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(400, 108)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(201, 13)
        Me.Label7.TabIndex = 43
        Me.Label7.Text = "Codice fine polilinea e inizio successiva ="
        '
        'TxtFIP
        '
        Me.TxtFIP.Location = New System.Drawing.Point(607, 105)
        Me.TxtFIP.Name = "TxtFIP"
        Me.TxtFIP.Size = New System.Drawing.Size(120, 20)
        Me.TxtFIP.TabIndex = 42
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(400, 82)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(110, 13)
        Me.Label8.TabIndex = 41
        Me.Label8.Text = "Codice fine polilinea ="
        '
        'TxtFP
        '
        Me.TxtFP.Location = New System.Drawing.Point(607, 79)
        Me.TxtFP.Name = "TxtFP"
        Me.TxtFP.Size = New System.Drawing.Size(120, 20)
        Me.TxtFP.TabIndex = 40
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(400, 56)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(116, 13)
        Me.Label9.TabIndex = 39
        Me.Label9.Text = "Codice inizio polilinea ="
        '
        'TxtIP
        '
        Me.TxtIP.Location = New System.Drawing.Point(607, 53)
        Me.TxtIP.Name = "TxtIP"
        Me.TxtIP.Size = New System.Drawing.Size(120, 20)
        Me.TxtIP.TabIndex = 38
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(15, 30)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(44, 13)
        Me.Label5.TabIndex = 37
        Me.Label5.Text = "LINEE :"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(15, 108)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(185, 13)
        Me.Label4.TabIndex = 36
        Me.Label4.Text = "Codice fine linea e inizio successiva ="
        '
        'TxtFIL
        '
        Me.TxtFIL.Location = New System.Drawing.Point(206, 105)
        Me.TxtFIL.Name = "TxtFIL"
        Me.TxtFIL.Size = New System.Drawing.Size(120, 20)
        Me.TxtFIL.TabIndex = 35
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(15, 82)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(94, 13)
        Me.Label3.TabIndex = 34
        Me.Label3.Text = "Codice fine linea ="
        '
        'TxtFL
        '
        Me.TxtFL.Location = New System.Drawing.Point(206, 79)
        Me.TxtFL.Name = "TxtFL"
        Me.TxtFL.Size = New System.Drawing.Size(120, 20)
        Me.TxtFL.TabIndex = 33
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(15, 56)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(100, 13)
        Me.Label2.TabIndex = 32
        Me.Label2.Text = "Codice inizio linea ="
        '
        'TxtIL
        '
        Me.TxtIL.Location = New System.Drawing.Point(206, 53)
        Me.TxtIL.Name = "TxtIL"
        Me.TxtIL.Size = New System.Drawing.Size(120, 20)
        Me.TxtIL.TabIndex = 10
        '
        'LabelTit
        '
        Me.LabelTit.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.LabelTit.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.LabelTit.Location = New System.Drawing.Point(3, 3)
        Me.LabelTit.Name = "LabelTit"
        Me.LabelTit.Size = New System.Drawing.Size(869, 15)
        Me.LabelTit.TabIndex = 9
        Me.LabelTit.Text = " Codici di controllo per il disegno automatico di linee e polilinee"
        '
        'frm_CodiciPto
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.CancelButton = Me.btn_annulla
        Me.ClientSize = New System.Drawing.Size(898, 575)
        Me.Controls.Add(Me.TabControlCode)
        Me.Controls.Add(Me.ListSimboli)
        Me.Controls.Add(Me.btn_annulla)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frm_CodiciPto"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Gestione codici di punto e codici di controllo"
        Me.TabControlCode.ResumeLayout(False)
        Me.TabPageCodeP.ResumeLayout(False)
        Me.TabPageCodeP.PerformLayout()
        CType(Me.GridCodici, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPageCodeC.ResumeLayout(False)
        Me.TabPageCodeC.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btn_annulla As System.Windows.Forms.Button
    Friend WithEvents ListSimboli As System.Windows.Forms.ComboBox
    Friend WithEvents TabControlCode As System.Windows.Forms.TabControl
    Friend WithEvents TabPageCodeP As System.Windows.Forms.TabPage
    Friend WithEvents BtnOpen As System.Windows.Forms.Button
    Friend WithEvents BtnSalva As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ListCodifiche As System.Windows.Forms.ComboBox
    Friend WithEvents btn_elim_code As System.Windows.Forms.Button
    Friend WithEvents btn_new As System.Windows.Forms.Button
    Friend WithEvents GridCodici As System.Windows.Forms.DataGridView
    Friend WithEvents TabPageCodeC As System.Windows.Forms.TabPage
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents TxtFIP As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents TxtFP As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents TxtIP As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TxtFIL As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TxtFL As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TxtIL As System.Windows.Forms.TextBox
    Friend WithEvents LabelTit As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents TxtCarSep As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents TxtFILNC As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents TxtFIPNC As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents TxtFPNP As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label

End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frm_dxf
    Inherits System.Windows.Forms.Form

    Private prec_dec As String
    ''' <summary>
    ''' Starts at 0 and is not set anywhere in this code.
    ''' </summary>
    Private DxfHandle As Long
    Private NumGroupCampit As Short
    ''' <summary>
    ''' Both arrays are declared without bounds, so they stay Nothing until something sizes them
    ''' with ReDim, and indexing them before that throws.
    ''' </summary>
    Private StartGroupCampit() As Long
    Private NumElemGroupCampit() As Integer

    ''' <summary>
    ''' InitializeComponent creates every control field; until it runs those fields are Nothing, so
    ''' any setup that touches controls must follow it.
    ''' </summary>
    Public Sub New()

        ' Chiamata richiesta dalla finestra di progettazione.
        InitializeComponent()

        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().

    End Sub

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes sure the base form is disposed even if releasing the components throws.
        Try
            ' Components are released only on an explicit Dispose, not from the finalizer. The
            ' field stays Nothing when the designer added none.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_dxf))
        Me.btn_dxf = New System.Windows.Forms.Button()
        Me.btn_close = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ver_cad = New System.Windows.Forms.ComboBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Op_DescrizSep = New System.Windows.Forms.CheckBox()
        Me.Op_QuotaSep = New System.Windows.Forms.CheckBox()
        Me.op_NomeSep = New System.Windows.Forms.CheckBox()
        Me.op_point = New System.Windows.Forms.CheckBox()
        Me.OpAttEtichetta = New System.Windows.Forms.CheckBox()
        Me.op_layer = New System.Windows.Forms.CheckBox()
        Me.op_coordy = New System.Windows.Forms.CheckBox()
        Me.op_coordx = New System.Windows.Forms.CheckBox()
        Me.op_quota = New System.Windows.Forms.CheckBox()
        Me.op_code = New System.Windows.Forms.CheckBox()
        Me.op_descriz = New System.Windows.Forms.CheckBox()
        Me.op_nome = New System.Windows.Forms.CheckBox()
        Me.op_lay_dist = New System.Windows.Forms.CheckBox()
        Me.op_ptitopo = New System.Windows.Forms.CheckBox()
        Me.op_campiture = New System.Windows.Forms.CheckBox()
        Me.op_raster = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txt_fact_testi = New System.Windows.Forms.TextBox()
        Me.Op2D = New System.Windows.Forms.CheckBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.SuspendLayout()
        '
        'btn_dxf
        '
        Me.btn_dxf.Image = CType(resources.GetObject("btn_dxf.Image"), System.Drawing.Image)
        Me.btn_dxf.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_dxf.Location = New System.Drawing.Point(375, 331)
        Me.btn_dxf.Name = "btn_dxf"
        Me.btn_dxf.Size = New System.Drawing.Size(115, 40)
        Me.btn_dxf.TabIndex = 0
        Me.btn_dxf.Text = "Crea dxf/dwg"
        Me.btn_dxf.UseVisualStyleBackColor = True
        '
        'btn_close
        '
        Me.btn_close.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btn_close.Image = CType(resources.GetObject("btn_close.Image"), System.Drawing.Image)
        Me.btn_close.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btn_close.Location = New System.Drawing.Point(375, 377)
        Me.btn_close.Name = "btn_close"
        Me.btn_close.Size = New System.Drawing.Size(115, 40)
        Me.btn_close.TabIndex = 1
        Me.btn_close.Text = "&Annulla"
        Me.btn_close.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.ver_cad)
        Me.GroupBox1.Location = New System.Drawing.Point(313, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(177, 88)
        Me.GroupBox1.TabIndex = 3
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Opzioni DWG"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 25)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(101, 13)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Versione AutoCAD :"
        '
        'ver_cad
        '
        Me.ver_cad.FormattingEnabled = True
        Me.ver_cad.Location = New System.Drawing.Point(6, 44)
        Me.ver_cad.Name = "ver_cad"
        Me.ver_cad.Size = New System.Drawing.Size(163, 21)
        Me.ver_cad.TabIndex = 3
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.GroupBox3)
        Me.GroupBox2.Controls.Add(Me.op_ptitopo)
        Me.GroupBox2.Controls.Add(Me.op_campiture)
        Me.GroupBox2.Controls.Add(Me.op_raster)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(292, 405)
        Me.GroupBox2.TabIndex = 4
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Opzioni sulle emtità"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Op_DescrizSep)
        Me.GroupBox3.Controls.Add(Me.Op_QuotaSep)
        Me.GroupBox3.Controls.Add(Me.op_NomeSep)
        Me.GroupBox3.Controls.Add(Me.op_point)
        Me.GroupBox3.Controls.Add(Me.OpAttEtichetta)
        Me.GroupBox3.Controls.Add(Me.op_layer)
        Me.GroupBox3.Controls.Add(Me.op_coordy)
        Me.GroupBox3.Controls.Add(Me.op_coordx)
        Me.GroupBox3.Controls.Add(Me.op_quota)
        Me.GroupBox3.Controls.Add(Me.op_code)
        Me.GroupBox3.Controls.Add(Me.op_descriz)
        Me.GroupBox3.Controls.Add(Me.op_nome)
        Me.GroupBox3.Controls.Add(Me.op_lay_dist)
        Me.GroupBox3.Location = New System.Drawing.Point(12, 94)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(269, 301)
        Me.GroupBox3.TabIndex = 6
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Attributi da associare ai punti"
        '
        'Op_DescrizSep
        '
        Me.Op_DescrizSep.AutoSize = True
        Me.Op_DescrizSep.Location = New System.Drawing.Point(6, 277)
        Me.Op_DescrizSep.Name = "Op_DescrizSep"
        Me.Op_DescrizSep.Size = New System.Drawing.Size(219, 17)
        Me.Op_DescrizSep.TabIndex = 17
        Me.Op_DescrizSep.Text = "Aggiungi descrizione separata dal blocco"
        Me.Op_DescrizSep.UseVisualStyleBackColor = True
        '
        'Op_QuotaSep
        '
        Me.Op_QuotaSep.AutoSize = True
        Me.Op_QuotaSep.Location = New System.Drawing.Point(6, 256)
        Me.Op_QuotaSep.Name = "Op_QuotaSep"
        Me.Op_QuotaSep.Size = New System.Drawing.Size(193, 17)
        Me.Op_QuotaSep.TabIndex = 16
        Me.Op_QuotaSep.Text = "Aggiungi quota separata dal blocco"
        Me.Op_QuotaSep.UseVisualStyleBackColor = True
        '
        'op_NomeSep
        '
        Me.op_NomeSep.AutoSize = True
        Me.op_NomeSep.Location = New System.Drawing.Point(6, 235)
        Me.op_NomeSep.Name = "op_NomeSep"
        Me.op_NomeSep.Size = New System.Drawing.Size(192, 17)
        Me.op_NomeSep.TabIndex = 15
        Me.op_NomeSep.Text = "Aggiungi nome separato dal blocco"
        Me.op_NomeSep.UseVisualStyleBackColor = True
        '
        'op_point
        '
        Me.op_point.AutoSize = True
        Me.op_point.Location = New System.Drawing.Point(6, 214)
        Me.op_point.Name = "op_point"
        Me.op_point.Size = New System.Drawing.Size(193, 17)
        Me.op_point.TabIndex = 14
        Me.op_point.Text = "Aggiungi punto separato dal blocco"
        Me.op_point.UseVisualStyleBackColor = True
        '
        'OpAttEtichetta
        '
        Me.OpAttEtichetta.AutoSize = True
        Me.OpAttEtichetta.Checked = True
        Me.OpAttEtichetta.CheckState = System.Windows.Forms.CheckState.Checked
        Me.OpAttEtichetta.Location = New System.Drawing.Point(6, 172)
        Me.OpAttEtichetta.Name = "OpAttEtichetta"
        Me.OpAttEtichetta.Size = New System.Drawing.Size(186, 17)
        Me.OpAttEtichetta.TabIndex = 13
        Me.OpAttEtichetta.Text = "Ricava attributi da etichetta punto"
        Me.OpAttEtichetta.UseVisualStyleBackColor = True
        '
        'op_layer
        '
        Me.op_layer.AutoSize = True
        Me.op_layer.Enabled = False
        Me.op_layer.Location = New System.Drawing.Point(6, 145)
        Me.op_layer.Name = "op_layer"
        Me.op_layer.Size = New System.Drawing.Size(131, 17)
        Me.op_layer.TabIndex = 12
        Me.op_layer.Text = "Layer di appartenenza"
        Me.op_layer.UseVisualStyleBackColor = True
        '
        'op_coordy
        '
        Me.op_coordy.AutoSize = True
        Me.op_coordy.Enabled = False
        Me.op_coordy.Location = New System.Drawing.Point(6, 124)
        Me.op_coordy.Name = "op_coordy"
        Me.op_coordy.Size = New System.Drawing.Size(87, 17)
        Me.op_coordy.TabIndex = 11
        Me.op_coordy.Text = "Coordinata Y"
        Me.op_coordy.UseVisualStyleBackColor = True
        '
        'op_coordx
        '
        Me.op_coordx.AutoSize = True
        Me.op_coordx.Enabled = False
        Me.op_coordx.Location = New System.Drawing.Point(6, 103)
        Me.op_coordx.Name = "op_coordx"
        Me.op_coordx.Size = New System.Drawing.Size(87, 17)
        Me.op_coordx.TabIndex = 10
        Me.op_coordx.Text = "Coordinata X"
        Me.op_coordx.UseVisualStyleBackColor = True
        '
        'op_quota
        '
        Me.op_quota.AutoSize = True
        Me.op_quota.Enabled = False
        Me.op_quota.Location = New System.Drawing.Point(6, 82)
        Me.op_quota.Name = "op_quota"
        Me.op_quota.Size = New System.Drawing.Size(105, 17)
        Me.op_quota.TabIndex = 9
        Me.op_quota.Text = "Quota altimetrica"
        Me.op_quota.UseVisualStyleBackColor = True
        '
        'op_code
        '
        Me.op_code.AutoSize = True
        Me.op_code.Enabled = False
        Me.op_code.Location = New System.Drawing.Point(6, 61)
        Me.op_code.Name = "op_code"
        Me.op_code.Size = New System.Drawing.Size(100, 17)
        Me.op_code.TabIndex = 8
        Me.op_code.Text = "Codice di punto"
        Me.op_code.UseVisualStyleBackColor = True
        '
        'op_descriz
        '
        Me.op_descriz.AutoSize = True
        Me.op_descriz.Enabled = False
        Me.op_descriz.Location = New System.Drawing.Point(6, 40)
        Me.op_descriz.Name = "op_descriz"
        Me.op_descriz.Size = New System.Drawing.Size(81, 17)
        Me.op_descriz.TabIndex = 7
        Me.op_descriz.Text = "Descrizione"
        Me.op_descriz.UseVisualStyleBackColor = True
        '
        'op_nome
        '
        Me.op_nome.AutoSize = True
        Me.op_nome.Enabled = False
        Me.op_nome.Location = New System.Drawing.Point(6, 19)
        Me.op_nome.Name = "op_nome"
        Me.op_nome.Size = New System.Drawing.Size(101, 17)
        Me.op_nome.TabIndex = 6
        Me.op_nome.Text = "Nome del punto"
        Me.op_nome.UseVisualStyleBackColor = True
        '
        'op_lay_dist
        '
        Me.op_lay_dist.AutoSize = True
        Me.op_lay_dist.Location = New System.Drawing.Point(6, 193)
        Me.op_lay_dist.Name = "op_lay_dist"
        Me.op_lay_dist.Size = New System.Drawing.Size(132, 17)
        Me.op_lay_dist.TabIndex = 5
        Me.op_lay_dist.Text = "Attributi su layer distinti"
        Me.op_lay_dist.UseVisualStyleBackColor = True
        '
        'op_ptitopo
        '
        Me.op_ptitopo.AutoSize = True
        Me.op_ptitopo.Checked = True
        Me.op_ptitopo.CheckState = System.Windows.Forms.CheckState.Checked
        Me.op_ptitopo.Location = New System.Drawing.Point(12, 71)
        Me.op_ptitopo.Name = "op_ptitopo"
        Me.op_ptitopo.Size = New System.Drawing.Size(135, 17)
        Me.op_ptitopo.TabIndex = 4
        Me.op_ptitopo.Text = "Includi punti topografici"
        Me.op_ptitopo.UseVisualStyleBackColor = True
        '
        'op_campiture
        '
        Me.op_campiture.AutoSize = True
        Me.op_campiture.Checked = True
        Me.op_campiture.CheckState = System.Windows.Forms.CheckState.Checked
        Me.op_campiture.Location = New System.Drawing.Point(12, 48)
        Me.op_campiture.Name = "op_campiture"
        Me.op_campiture.Size = New System.Drawing.Size(106, 17)
        Me.op_campiture.TabIndex = 1
        Me.op_campiture.Text = "Includi campiture"
        Me.op_campiture.UseVisualStyleBackColor = True
        '
        'op_raster
        '
        Me.op_raster.AutoSize = True
        Me.op_raster.Checked = True
        Me.op_raster.CheckState = System.Windows.Forms.CheckState.Checked
        Me.op_raster.Location = New System.Drawing.Point(12, 25)
        Me.op_raster.Name = "op_raster"
        Me.op_raster.Size = New System.Drawing.Size(129, 17)
        Me.op_raster.TabIndex = 0
        Me.op_raster.Text = "Includi immagini raster"
        Me.op_raster.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 25)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(93, 13)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Fattore dim. testi ="
        '
        'txt_fact_testi
        '
        Me.txt_fact_testi.Location = New System.Drawing.Point(105, 22)
        Me.txt_fact_testi.MaxLength = 4
        Me.txt_fact_testi.Name = "txt_fact_testi"
        Me.txt_fact_testi.Size = New System.Drawing.Size(56, 20)
        Me.txt_fact_testi.TabIndex = 2
        Me.txt_fact_testi.Text = "1"
        '
        'Op2D
        '
        Me.Op2D.AutoSize = True
        Me.Op2D.Location = New System.Drawing.Point(9, 58)
        Me.Op2D.Name = "Op2D"
        Me.Op2D.Size = New System.Drawing.Size(154, 30)
        Me.Op2D.TabIndex = 8
        Me.Op2D.Text = "Crea file DXF 2D" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(Porta tutte le quote a zero)"
        Me.Op2D.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.Op2D)
        Me.GroupBox4.Controls.Add(Me.txt_fact_testi)
        Me.GroupBox4.Controls.Add(Me.Label1)
        Me.GroupBox4.Location = New System.Drawing.Point(313, 106)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(177, 105)
        Me.GroupBox4.TabIndex = 9
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Opzioni generali"
        '
        'frm_dxf
        '
        Me.AcceptButton = Me.btn_dxf
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btn_close
        Me.ClientSize = New System.Drawing.Size(500, 428)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btn_close)
        Me.Controls.Add(Me.btn_dxf)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frm_dxf"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Crea file DXF/DWG"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    ''' <summary>
    ''' As the AcceptButton, Enter presses it. It sets no DialogResult, so it does not close the
    ''' form by itself.
    ''' </summary>
    Friend WithEvents btn_dxf As System.Windows.Forms.Button
    ''' <summary>
    ''' With DialogResult Cancel and its role as CancelButton, a click or Esc closes a modal dialog
    ''' as Cancel with no handler.
    ''' </summary>
    Friend WithEvents btn_close As System.Windows.Forms.Button
    ''' <summary>
    ''' Holds Label2 and ver_cad under the DWG options caption.
    ''' </summary>
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    ''' <summary>
    ''' No items are added here, so the list starts empty; with the default DropDown style the user
    ''' can also type free text.
    ''' </summary>
    Friend WithEvents ver_cad As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' Holds GroupBox3 and the three include boxes; moving GroupBox2 moves all of them with it.
    ''' </summary>
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    ''' <summary>
    ''' Starts as "1" and accepts at most four typed characters, but the text is not restricted to
    ''' digits.
    ''' </summary>
    Friend WithEvents txt_fact_testi As System.Windows.Forms.TextBox
    ''' <summary>
    ''' This box, op_raster and op_ptitopo all start checked.
    ''' </summary>
    Friend WithEvents op_campiture As System.Windows.Forms.CheckBox
    Friend WithEvents op_raster As System.Windows.Forms.CheckBox
    Friend WithEvents op_ptitopo As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' Starts enabled and unchecked, unlike the attribute boxes disabled below it.
    ''' </summary>
    Friend WithEvents op_lay_dist As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' This box and the six below it start disabled and unchecked.
    ''' </summary>
    Friend WithEvents op_layer As System.Windows.Forms.CheckBox
    Friend WithEvents op_coordy As System.Windows.Forms.CheckBox
    Friend WithEvents op_coordx As System.Windows.Forms.CheckBox
    Friend WithEvents op_quota As System.Windows.Forms.CheckBox
    Friend WithEvents op_code As System.Windows.Forms.CheckBox
    Friend WithEvents op_descriz As System.Windows.Forms.CheckBox
    Friend WithEvents op_nome As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' Starts checked, so point attributes come from the label unless the user clears it.
    ''' </summary>
    Friend WithEvents OpAttEtichetta As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' This box and the three separate-text boxes that follow start unchecked.
    ''' </summary>
    Friend WithEvents op_point As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' Holds Op2D, txt_fact_testi and Label1 under the general options caption.
    ''' </summary>
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents op_NomeSep As System.Windows.Forms.CheckBox
    Friend WithEvents Op_QuotaSep As System.Windows.Forms.CheckBox
    Friend WithEvents Op_DescrizSep As System.Windows.Forms.CheckBox
End Class

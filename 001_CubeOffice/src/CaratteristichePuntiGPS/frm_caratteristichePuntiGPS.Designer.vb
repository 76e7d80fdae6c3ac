Namespace Global.CaratteristichePuntiGPS
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_caratteristichePuntiGPS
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lbl_font = New System.Windows.Forms.Label()
        Me.cmb_font = New System.Windows.Forms.ComboBox()
        Me.lbl_dim = New System.Windows.Forms.Label()
        Me.num_dimSimboli = New System.Windows.Forms.NumericUpDown()
        Me.num_dimTesti = New System.Windows.Forms.NumericUpDown()
        Me.num_coloreTesti = New System.Windows.Forms.NumericUpDown()
        Me.lbl_intestazione = New System.Windows.Forms.Label()
        Me.lbl_Fixed = New System.Windows.Forms.Label()
        Me.cmb_layerFixed = New System.Windows.Forms.ComboBox()
        Me.num_coloreFixed = New System.Windows.Forms.NumericUpDown()
        Me.num_simboloFixed = New System.Windows.Forms.NumericUpDown()
        Me.lbl_Float = New System.Windows.Forms.Label()
        Me.cmb_layerFloat = New System.Windows.Forms.ComboBox()
        Me.num_coloreFloat = New System.Windows.Forms.NumericUpDown()
        Me.num_simboloFloat = New System.Windows.Forms.NumericUpDown()
        Me.lbl_Sbas = New System.Windows.Forms.Label()
        Me.cmb_layerSbas = New System.Windows.Forms.ComboBox()
        Me.num_coloreSbas = New System.Windows.Forms.NumericUpDown()
        Me.num_simboloSbas = New System.Windows.Forms.NumericUpDown()
        Me.lbl_Dgps = New System.Windows.Forms.Label()
        Me.cmb_layerDgps = New System.Windows.Forms.ComboBox()
        Me.num_coloreDgps = New System.Windows.Forms.NumericUpDown()
        Me.num_simboloDgps = New System.Windows.Forms.NumericUpDown()
        Me.lbl_Single = New System.Windows.Forms.Label()
        Me.cmb_layerSingle = New System.Windows.Forms.ComboBox()
        Me.num_coloreSingle = New System.Windows.Forms.NumericUpDown()
        Me.num_simboloSingle = New System.Windows.Forms.NumericUpDown()
        Me.lbl_PPP = New System.Windows.Forms.Label()
        Me.cmb_layerPPP = New System.Windows.Forms.ComboBox()
        Me.num_colorePPP = New System.Windows.Forms.NumericUpDown()
        Me.num_simboloPPP = New System.Windows.Forms.NumericUpDown()
        Me.chk_prevalenzaFieldBook = New System.Windows.Forms.CheckBox()
        Me.btn_ok = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lbl_font
        '
        Me.lbl_font.Location = New System.Drawing.Point(12, 12)
        Me.lbl_font.Name = "lbl_font"
        Me.lbl_font.Size = New System.Drawing.Size(70, 20)
        Me.lbl_font.Text = "Font"
        '
        'cmb_font
        '
        Me.cmb_font.Location = New System.Drawing.Point(90, 9)
        Me.cmb_font.Name = "cmb_font"
        Me.cmb_font.Size = New System.Drawing.Size(160, 21)
        Me.cmb_font.Text = "Arial"
        '
        'lbl_dim
        '
        Me.lbl_dim.Location = New System.Drawing.Point(260, 12)
        Me.lbl_dim.Name = "lbl_dim"
        Me.lbl_dim.Size = New System.Drawing.Size(130, 20)
        Me.lbl_dim.Text = "Simbolo / Testo / Colore"
        '
        'num_dimSimboli
        '
        Me.num_dimSimboli.DecimalPlaces = 2
        Me.num_dimSimboli.Location = New System.Drawing.Point(260, 36)
        Me.num_dimSimboli.Name = "num_dimSimboli"
        Me.num_dimSimboli.Size = New System.Drawing.Size(60, 20)
        Me.num_dimSimboli.Value = New Decimal(New Integer() {2, 0, 0, 0})
        '
        'num_dimTesti
        '
        Me.num_dimTesti.DecimalPlaces = 2
        Me.num_dimTesti.Location = New System.Drawing.Point(330, 36)
        Me.num_dimTesti.Name = "num_dimTesti"
        Me.num_dimTesti.Size = New System.Drawing.Size(60, 20)
        Me.num_dimTesti.Value = New Decimal(New Integer() {4, 0, 0, 0})
        '
        'num_coloreTesti
        '
        Me.num_coloreTesti.Location = New System.Drawing.Point(400, 36)
        Me.num_coloreTesti.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.num_coloreTesti.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.num_coloreTesti.Name = "num_coloreTesti"
        Me.num_coloreTesti.Size = New System.Drawing.Size(60, 20)
        Me.num_coloreTesti.Value = New Decimal(New Integer() {7, 0, 0, 0})
        '
        'lbl_intestazione
        '
        Me.lbl_intestazione.Location = New System.Drawing.Point(90, 50)
        Me.lbl_intestazione.Name = "lbl_intestazione"
        Me.lbl_intestazione.Size = New System.Drawing.Size(300, 16)
        Me.lbl_intestazione.Text = "Layer                                     Colore     Simbolo"
        '
        'lbl_Fixed
        '
        Me.lbl_Fixed.Location = New System.Drawing.Point(12, 73)
        Me.lbl_Fixed.Name = "lbl_Fixed"
        Me.lbl_Fixed.Size = New System.Drawing.Size(70, 20)
        Me.lbl_Fixed.Text = "Fixed"
        '
        'cmb_layerFixed
        '
        Me.cmb_layerFixed.Location = New System.Drawing.Point(90, 70)
        Me.cmb_layerFixed.Name = "cmb_layerFixed"
        Me.cmb_layerFixed.Size = New System.Drawing.Size(160, 21)
        Me.cmb_layerFixed.Text = "GPS Fixed"
        '
        'num_coloreFixed
        '
        Me.num_coloreFixed.Location = New System.Drawing.Point(260, 70)
        Me.num_coloreFixed.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.num_coloreFixed.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.num_coloreFixed.Name = "num_coloreFixed"
        Me.num_coloreFixed.Size = New System.Drawing.Size(60, 20)
        Me.num_coloreFixed.Value = New Decimal(New Integer() {3, 0, 0, 0})
        '
        'num_simboloFixed
        '
        Me.num_simboloFixed.Location = New System.Drawing.Point(330, 70)
        Me.num_simboloFixed.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me.num_simboloFixed.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.num_simboloFixed.Name = "num_simboloFixed"
        Me.num_simboloFixed.Size = New System.Drawing.Size(60, 20)
        Me.num_simboloFixed.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'lbl_Float
        '
        Me.lbl_Float.Location = New System.Drawing.Point(12, 101)
        Me.lbl_Float.Name = "lbl_Float"
        Me.lbl_Float.Size = New System.Drawing.Size(70, 20)
        Me.lbl_Float.Text = "Float"
        '
        'cmb_layerFloat
        '
        Me.cmb_layerFloat.Location = New System.Drawing.Point(90, 98)
        Me.cmb_layerFloat.Name = "cmb_layerFloat"
        Me.cmb_layerFloat.Size = New System.Drawing.Size(160, 21)
        Me.cmb_layerFloat.Text = "GPS Float"
        '
        'num_coloreFloat
        '
        Me.num_coloreFloat.Location = New System.Drawing.Point(260, 98)
        Me.num_coloreFloat.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.num_coloreFloat.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.num_coloreFloat.Name = "num_coloreFloat"
        Me.num_coloreFloat.Size = New System.Drawing.Size(60, 20)
        Me.num_coloreFloat.Value = New Decimal(New Integer() {2, 0, 0, 0})
        '
        'num_simboloFloat
        '
        Me.num_simboloFloat.Location = New System.Drawing.Point(330, 98)
        Me.num_simboloFloat.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me.num_simboloFloat.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.num_simboloFloat.Name = "num_simboloFloat"
        Me.num_simboloFloat.Size = New System.Drawing.Size(60, 20)
        Me.num_simboloFloat.Value = New Decimal(New Integer() {2, 0, 0, 0})
        '
        'lbl_Sbas
        '
        Me.lbl_Sbas.Location = New System.Drawing.Point(12, 129)
        Me.lbl_Sbas.Name = "lbl_Sbas"
        Me.lbl_Sbas.Size = New System.Drawing.Size(70, 20)
        Me.lbl_Sbas.Text = "Sbas"
        '
        'cmb_layerSbas
        '
        Me.cmb_layerSbas.Location = New System.Drawing.Point(90, 126)
        Me.cmb_layerSbas.Name = "cmb_layerSbas"
        Me.cmb_layerSbas.Size = New System.Drawing.Size(160, 21)
        Me.cmb_layerSbas.Text = "GPS Sbas"
        '
        'num_coloreSbas
        '
        Me.num_coloreSbas.Location = New System.Drawing.Point(260, 126)
        Me.num_coloreSbas.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.num_coloreSbas.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.num_coloreSbas.Name = "num_coloreSbas"
        Me.num_coloreSbas.Size = New System.Drawing.Size(60, 20)
        Me.num_coloreSbas.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'num_simboloSbas
        '
        Me.num_simboloSbas.Location = New System.Drawing.Point(330, 126)
        Me.num_simboloSbas.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me.num_simboloSbas.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.num_simboloSbas.Name = "num_simboloSbas"
        Me.num_simboloSbas.Size = New System.Drawing.Size(60, 20)
        Me.num_simboloSbas.Value = New Decimal(New Integer() {3, 0, 0, 0})
        '
        'lbl_Dgps
        '
        Me.lbl_Dgps.Location = New System.Drawing.Point(12, 157)
        Me.lbl_Dgps.Name = "lbl_Dgps"
        Me.lbl_Dgps.Size = New System.Drawing.Size(70, 20)
        Me.lbl_Dgps.Text = "DGps"
        '
        'cmb_layerDgps
        '
        Me.cmb_layerDgps.Location = New System.Drawing.Point(90, 154)
        Me.cmb_layerDgps.Name = "cmb_layerDgps"
        Me.cmb_layerDgps.Size = New System.Drawing.Size(160, 21)
        Me.cmb_layerDgps.Text = "GPS DGps"
        '
        'num_coloreDgps
        '
        Me.num_coloreDgps.Location = New System.Drawing.Point(260, 154)
        Me.num_coloreDgps.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.num_coloreDgps.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.num_coloreDgps.Name = "num_coloreDgps"
        Me.num_coloreDgps.Size = New System.Drawing.Size(60, 20)
        Me.num_coloreDgps.Value = New Decimal(New Integer() {4, 0, 0, 0})
        '
        'num_simboloDgps
        '
        Me.num_simboloDgps.Location = New System.Drawing.Point(330, 154)
        Me.num_simboloDgps.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me.num_simboloDgps.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.num_simboloDgps.Name = "num_simboloDgps"
        Me.num_simboloDgps.Size = New System.Drawing.Size(60, 20)
        Me.num_simboloDgps.Value = New Decimal(New Integer() {4, 0, 0, 0})
        '
        'lbl_Single
        '
        Me.lbl_Single.Location = New System.Drawing.Point(12, 185)
        Me.lbl_Single.Name = "lbl_Single"
        Me.lbl_Single.Size = New System.Drawing.Size(70, 20)
        Me.lbl_Single.Text = "Single"
        '
        'cmb_layerSingle
        '
        Me.cmb_layerSingle.Location = New System.Drawing.Point(90, 182)
        Me.cmb_layerSingle.Name = "cmb_layerSingle"
        Me.cmb_layerSingle.Size = New System.Drawing.Size(160, 21)
        Me.cmb_layerSingle.Text = "GPS Single"
        '
        'num_coloreSingle
        '
        Me.num_coloreSingle.Location = New System.Drawing.Point(260, 182)
        Me.num_coloreSingle.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.num_coloreSingle.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.num_coloreSingle.Name = "num_coloreSingle"
        Me.num_coloreSingle.Size = New System.Drawing.Size(60, 20)
        Me.num_coloreSingle.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'num_simboloSingle
        '
        Me.num_simboloSingle.Location = New System.Drawing.Point(330, 182)
        Me.num_simboloSingle.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me.num_simboloSingle.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.num_simboloSingle.Name = "num_simboloSingle"
        Me.num_simboloSingle.Size = New System.Drawing.Size(60, 20)
        Me.num_simboloSingle.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'lbl_PPP
        '
        Me.lbl_PPP.Location = New System.Drawing.Point(12, 213)
        Me.lbl_PPP.Name = "lbl_PPP"
        Me.lbl_PPP.Size = New System.Drawing.Size(70, 20)
        Me.lbl_PPP.Text = "PPP"
        '
        'cmb_layerPPP
        '
        Me.cmb_layerPPP.Location = New System.Drawing.Point(90, 210)
        Me.cmb_layerPPP.Name = "cmb_layerPPP"
        Me.cmb_layerPPP.Size = New System.Drawing.Size(160, 21)
        Me.cmb_layerPPP.Text = "GPS PPP"
        '
        'num_colorePPP
        '
        Me.num_colorePPP.Location = New System.Drawing.Point(260, 210)
        Me.num_colorePPP.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.num_colorePPP.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.num_colorePPP.Name = "num_colorePPP"
        Me.num_colorePPP.Size = New System.Drawing.Size(60, 20)
        Me.num_colorePPP.Value = New Decimal(New Integer() {6, 0, 0, 0})
        '
        'num_simboloPPP
        '
        Me.num_simboloPPP.Location = New System.Drawing.Point(330, 210)
        Me.num_simboloPPP.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me.num_simboloPPP.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.num_simboloPPP.Name = "num_simboloPPP"
        Me.num_simboloPPP.Size = New System.Drawing.Size(60, 20)
        Me.num_simboloPPP.Value = New Decimal(New Integer() {6, 0, 0, 0})
        '
        'chk_prevalenzaFieldBook
        '
        Me.chk_prevalenzaFieldBook.Location = New System.Drawing.Point(12, 248)
        Me.chk_prevalenzaFieldBook.Name = "chk_prevalenzaFieldBook"
        Me.chk_prevalenzaFieldBook.Size = New System.Drawing.Size(300, 20)
        Me.chk_prevalenzaFieldBook.Text = "Prevalenza del Field Book"
        '
        'btn_ok
        '
        Me.btn_ok.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btn_ok.Location = New System.Drawing.Point(385, 248)
        Me.btn_ok.Name = "btn_ok"
        Me.btn_ok.Size = New System.Drawing.Size(75, 23)
        Me.btn_ok.Text = "OK"
        '
        'frm_caratteristichePuntiGPS
        '
        Me.AcceptButton = Me.btn_ok
        Me.ClientSize = New System.Drawing.Size(472, 283)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.lbl_font, Me.cmb_font, Me.lbl_dim, Me.num_dimSimboli, Me.num_dimTesti, Me.num_coloreTesti, Me.lbl_intestazione, Me.lbl_Fixed, Me.cmb_layerFixed, Me.num_coloreFixed, Me.num_simboloFixed, Me.lbl_Float, Me.cmb_layerFloat, Me.num_coloreFloat, Me.num_simboloFloat, Me.lbl_Sbas, Me.cmb_layerSbas, Me.num_coloreSbas, Me.num_simboloSbas, Me.lbl_Dgps, Me.cmb_layerDgps, Me.num_coloreDgps, Me.num_simboloDgps, Me.lbl_Single, Me.cmb_layerSingle, Me.num_coloreSingle, Me.num_simboloSingle, Me.lbl_PPP, Me.cmb_layerPPP, Me.num_colorePPP, Me.num_simboloPPP, Me.chk_prevalenzaFieldBook, Me.btn_ok})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frm_caratteristichePuntiGPS"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Caratteristiche punti GPS"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents lbl_font As System.Windows.Forms.Label
    Friend WithEvents cmb_font As System.Windows.Forms.ComboBox
    Friend WithEvents lbl_dim As System.Windows.Forms.Label
    Friend WithEvents num_dimSimboli As System.Windows.Forms.NumericUpDown
    Friend WithEvents num_dimTesti As System.Windows.Forms.NumericUpDown
    Friend WithEvents num_coloreTesti As System.Windows.Forms.NumericUpDown
    Friend WithEvents lbl_intestazione As System.Windows.Forms.Label
    Friend WithEvents lbl_Fixed As System.Windows.Forms.Label
    Friend WithEvents cmb_layerFixed As System.Windows.Forms.ComboBox
    Friend WithEvents num_coloreFixed As System.Windows.Forms.NumericUpDown
    Friend WithEvents num_simboloFixed As System.Windows.Forms.NumericUpDown
    Friend WithEvents lbl_Float As System.Windows.Forms.Label
    Friend WithEvents cmb_layerFloat As System.Windows.Forms.ComboBox
    Friend WithEvents num_coloreFloat As System.Windows.Forms.NumericUpDown
    Friend WithEvents num_simboloFloat As System.Windows.Forms.NumericUpDown
    Friend WithEvents lbl_Sbas As System.Windows.Forms.Label
    Friend WithEvents cmb_layerSbas As System.Windows.Forms.ComboBox
    Friend WithEvents num_coloreSbas As System.Windows.Forms.NumericUpDown
    Friend WithEvents num_simboloSbas As System.Windows.Forms.NumericUpDown
    Friend WithEvents lbl_Dgps As System.Windows.Forms.Label
    Friend WithEvents cmb_layerDgps As System.Windows.Forms.ComboBox
    Friend WithEvents num_coloreDgps As System.Windows.Forms.NumericUpDown
    Friend WithEvents num_simboloDgps As System.Windows.Forms.NumericUpDown
    Friend WithEvents lbl_Single As System.Windows.Forms.Label
    Friend WithEvents cmb_layerSingle As System.Windows.Forms.ComboBox
    Friend WithEvents num_coloreSingle As System.Windows.Forms.NumericUpDown
    Friend WithEvents num_simboloSingle As System.Windows.Forms.NumericUpDown
    Friend WithEvents lbl_PPP As System.Windows.Forms.Label
    Friend WithEvents cmb_layerPPP As System.Windows.Forms.ComboBox
    Friend WithEvents num_colorePPP As System.Windows.Forms.NumericUpDown
    Friend WithEvents num_simboloPPP As System.Windows.Forms.NumericUpDown
    Friend WithEvents chk_prevalenzaFieldBook As System.Windows.Forms.CheckBox
    Friend WithEvents btn_ok As System.Windows.Forms.Button
End Class

End Namespace

Namespace Global.CaratteristichePuntiGPS

    ''' <summary>
    ''' Aspetto dei punti GPS importati: font, dimensioni e colore dei testi e, per ogni stato della
    ''' soluzione (fixed, float, sbas, dgps, single, ppp), layer, colore e simbolo. I layer del
    ''' documento sono proposti nelle liste; un nome nuovo crea il layer all'importazione.
    ''' </summary>
    Public Class frm_caratteristichePuntiGPS

        ''' <summary>
        ''' doc must not be Nothing. Layers are indexed from 1 to GetCount inclusive. Each of the
        ''' six state lists gets the same names, so any state can use any layer. The combo text can
        ''' still be edited, so a name not in the list is returned as typed.
        ''' </summary>
        Public Sub New(ByVal doc As CubeDoc.CubeDocument)
            InitializeComponent()
            ' Every installed font family is offered, but NomeFonteTXT returns whatever text the
            ' combo holds, even if it names no installed font.
            For Each f As FontFamily In FontFamily.Families
                cmb_font.Items.Add(f.Name)
            Next
            Dim layers As CubeDoc.CubeLayers = doc.GetLayers
            For i As Integer = 1 To layers.GetCount
                Dim nome As String = layers.LayerByIndex(i).Nome
                cmb_layerFixed.Items.Add(nome)
                cmb_layerFloat.Items.Add(nome)
                cmb_layerSbas.Items.Add(nome)
                cmb_layerDgps.Items.Add(nome)
                cmb_layerSingle.Items.Add(nome)
                cmb_layerPPP.Items.Add(nome)
            Next
        End Sub

        Private Sub frm_caratteristichePuntiGPS_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
            Text = MsgLoader.GetMsg(10116)
            lbl_dim.Text = MsgLoader.GetMsg(2123) & " / " & MsgLoader.GetMsg(10325) & " / " & MsgLoader.GetMsg(1375)
            ' The heading is built by padding each label to a fixed width (42 and 11 characters).
            ' A longer translation pushes the following labels to the right instead of being cut.
            lbl_intestazione.Text = MsgLoader.GetMsg(251).PadRight(42) & MsgLoader.GetMsg(1375).PadRight(11) & MsgLoader.GetMsg(2123)
            chk_prevalenzaFieldBook.Text = MsgLoader.GetMsg(10117)
        End Sub

        ''' <summary>
        ''' These properties are read by the caller after the dialog closes. Text values come back
        ''' trimmed, and an empty field gives "".
        ''' </summary>
        Public ReadOnly Property NomeFonteTXT As String
            Get
                Return cmb_font.Text.Trim
            End Get
        End Property
        Public ReadOnly Property DimSimboliTopo As Double
            Get
                ' NumericUpDown values are Decimal and are converted to Double without rounding.
                Return CDbl(num_dimSimboli.Value)
            End Get
        End Property
        Public ReadOnly Property DimTestiFonte As Double
            Get
                Return CDbl(num_dimTesti.Value)
            End Get
        End Property
        ''' <summary>
        ''' CShort rounds a fractional Decimal to the nearest integer, with ties to even (2.5 gives
        ''' 2), and raises OverflowException outside the Short range.
        ''' </summary>
        Public ReadOnly Property ColoreTestiFonte As Short
            Get
                Return CShort(num_coloreTesti.Value)
            End Get
        End Property
        Public ReadOnly Property PrevalenzaFieldBook As Boolean
            Get
                Return chk_prevalenzaFieldBook.Checked
            End Get
        End Property

        ''' <summary>
        ''' Each solution state exposes three values, Layer, Colore and NumeroSimbolo, read from its
        ''' own trio of controls. The blocks below repeat this pattern for float, sbas, dgps, single
        ''' and ppp.
        ''' </summary>
        Public ReadOnly Property LayerFixed As String
            Get
                Return cmb_layerFixed.Text.Trim
            End Get
        End Property
        Public ReadOnly Property ColoreFixed As Short
            Get
                Return CShort(num_coloreFixed.Value)
            End Get
        End Property
        Public ReadOnly Property NumeroSimboloFixed As Short
            Get
                Return CShort(num_simboloFixed.Value)
            End Get
        End Property
        Public ReadOnly Property LayerFloat As String
            Get
                Return cmb_layerFloat.Text.Trim
            End Get
        End Property
        Public ReadOnly Property ColoreFloat As Short
            Get
                Return CShort(num_coloreFloat.Value)
            End Get
        End Property
        Public ReadOnly Property NumeroSimboloFloat As Short
            Get
                Return CShort(num_simboloFloat.Value)
            End Get
        End Property
        Public ReadOnly Property LayerSbas As String
            Get
                Return cmb_layerSbas.Text.Trim
            End Get
        End Property
        Public ReadOnly Property ColoreSbas As Short
            Get
                Return CShort(num_coloreSbas.Value)
            End Get
        End Property
        Public ReadOnly Property NumeroSimboloSbas As Short
            Get
                Return CShort(num_simboloSbas.Value)
            End Get
        End Property
        Public ReadOnly Property LayerDgps As String
            Get
                Return cmb_layerDgps.Text.Trim
            End Get
        End Property
        Public ReadOnly Property ColoreDgps As Short
            Get
                Return CShort(num_coloreDgps.Value)
            End Get
        End Property
        Public ReadOnly Property NumeroSimboloDGps As Short
            Get
                Return CShort(num_simboloDgps.Value)
            End Get
        End Property
        Public ReadOnly Property LayerSingle As String
            Get
                Return cmb_layerSingle.Text.Trim
            End Get
        End Property
        Public ReadOnly Property ColoreSingle As Short
            Get
                Return CShort(num_coloreSingle.Value)
            End Get
        End Property
        Public ReadOnly Property NumeroSimboloSingle As Short
            Get
                Return CShort(num_simboloSingle.Value)
            End Get
        End Property
        Public ReadOnly Property LayerPPP As String
            Get
                Return cmb_layerPPP.Text.Trim
            End Get
        End Property
        Public ReadOnly Property ColorePPP As Short
            Get
                Return CShort(num_colorePPP.Value)
            End Get
        End Property
        ''' <summary>
        ''' Last of the per-state trios. Adding a state means new controls, their filling in the
        ''' constructor, and three properties like these.
        ''' </summary>
        Public ReadOnly Property NumeroSimboloPPP As Short
            Get
                Return CShort(num_simboloPPP.Value)
            End Get
        End Property

    End Class

End Namespace

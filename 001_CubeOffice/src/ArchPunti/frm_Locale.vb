Imports CubeOffice

Namespace Global.ArchPunti

''' <summary>
''' Posizionamento dei punti nel sistema locale: per ogni punto della lista (nello stesso ordine,
''' senza toglierne né aggiungerne) mostra le coordinate geografiche e le locali, che si possono
''' correggere. Con Ok le locali tornano nella lista e Annulla è False; altrimenti la lista resta
''' com'era e Annulla è True. SistemaDoc dice che i punti sono quelli del rilievo di Doc.
''' </summary>
Public Class frm_Locale

    Public Annulla As Boolean = True

    Private SistemaDoc As Boolean
    Private Doc As CubeDoc.CubeDocument
    Private Punti As CubeDoc.GeoPlusLocalsPtList

    Public Sub New(ByVal SistemaDoc As Boolean, ByVal Doc As CubeDoc.CubeDocument, ByVal Punti As CubeDoc.GeoPlusLocalsPtList)
        InitializeComponent()
        Me.SistemaDoc = SistemaDoc
        Me.Doc = Doc
        Me.Punti = Punti
    End Sub

    Private Sub frm_Locale_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = MsgLoader.GetMsg(10003)
        ColonnaNome.HeaderText = MsgLoader.GetMsg(1355)
        ColonnaLat.HeaderText = MsgLoader.GetMsg(10155)
        ColonnaAlt.HeaderText = MsgLoader.GetMsg(10156)
        ColonnaEst.HeaderText = MsgLoader.GetMsg(10157)
        ColonnaNord.HeaderText = MsgLoader.GetMsg(10158)
        ColonnaQuota.HeaderText = MsgLoader.GetMsg(10159)
        btnAvanti.Text = MsgLoader.GetMsg(11428)
        btnAnnulla.Text = MsgLoader.GetMsg(1324)
        Annulla = True
        DataGridViewPunti.Rows.Clear()
        For i As Integer = 0 To Punti.GetCount - 1
            Dim p As CubeDoc.GeoPlusLocalsPtList.GeoPlusLocalsPtRec = Punti.GetAt(i, False)
            DataGridViewPunti.Rows.Add(p.name, Testo(p.geo.Lat, 9), Testo(p.geo.Lon, 9), Testo(p.geo.Alt, 3), _
                                       Testo(p.loc.x, 3), Testo(p.loc.y, 3), Testo(p.loc.z, 3))
        Next
    End Sub

    ''' <summary>
    ''' Valore con il punto decimale; vuoto se non è noto (NaN).
    ''' </summary>
    Private Shared Function Testo(ByVal Valore As Double, ByVal Decimali As Integer) As String
        If Double.IsNaN(Valore) Then Return ""
        Return Valore.ToString("F" & Decimali.ToString, Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Valore scritto nella cella; una cella vuota dà NaN.
    ''' </summary>
    Private Shared Function Valore(ByVal Cella As Object) As Double
        Dim s As String = If(Cella Is Nothing, "", Cella.ToString.Trim.Replace(",", "."))
        If s = "" Then Return Double.NaN
        Return Val(s)
    End Function

    Private Sub btnAvanti_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAvanti.Click
        DataGridViewPunti.EndEdit()
        For i As Integer = 0 To Punti.GetCount - 1
            Dim p As CubeDoc.GeoPlusLocalsPtList.GeoPlusLocalsPtRec = Punti.GetAt(i, False)
            Dim r As DataGridViewRow = DataGridViewPunti.Rows(i)
            p.loc = New CubeDoc.Types.co3d(Valore(r.Cells(4).Value), Valore(r.Cells(5).Value), Valore(r.Cells(6).Value))
        Next
        Annulla = False
        DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

End Class

End Namespace

Imports System.IO
Imports System.Linq
Imports Xunit

' Il rapporto della georeferenziazione affine nella finestra dei report: ogni record ADDTEXT
' del file .rep è una riga col suo testo, nell'ordine scritto, e ogni intestazione sta sopra quello che
' nomina. Quattro punti dell'immagine e i loro punti reali, come in RasterSottoMonoTests.
Public Class RapportoGeoreferenziazioneTests

    <Fact>
    Public Sub RapportoAffine_RigheDiTestoSottoLeIntestazioni()
        Dim righe As List(Of String) = RigheRapportoAffine("0,0", "5000,6000", "40,0", "5080,6000", "40,20", "5080,6040", "0,20", "5000,6040")
        Dim dopo = Function(id As Integer) righe(righe.IndexOf(Messaggio(id)) + 1)
        Assert.Equal(Messaggio(2349), righe(0))
        Assert.StartsWith(vbTab & "1)" & vbTab & "0", dopo(2302))
        Assert.StartsWith(vbTab & "1)" & vbTab & "5000", dopo(2303))
        Assert.StartsWith(vbTab & "a1 = ", dopo(2305))
        Assert.StartsWith(vbTab & "s1 = ", dopo(2311))
        Assert.DoesNotContain("ADDTEXT", righe)
    End Sub

    ' i punti reali girati di mezzo giro rispetto a quelli dell'immagine: il rapporto dà la rotazione di
    ' mezzo giro
    <Fact>
    Public Sub RapportoAffine_MezzoGiro()
        Dim righe As List(Of String) = RigheRapportoAffine("0,0", "5040,6020", "40,0", "5000,6020", "40,20", "5000,6000", "0,20", "5040,6000")
        Dim rotazione As String = righe.First(Function(r) r.StartsWith(vbTab & Messaggio(1428) & " ")).Substring(Messaggio(1428).Length + 2)
        Assert.Equal(CDbl(Globali.GetMethod("RadToUAng").Invoke(Nothing, {Math.PI})), Math.Abs(Val(rotazione)), 3)
    End Sub

    ' le righe del rapporto affine (Risolvi, poi Rapporto) dei punti dati: ogni punto dell'immagine seguito
    ' dal suo punto reale
    Private Shared Function RigheRapportoAffine(ByVal ParamArray punti As String()) As List(Of String)
        Dim righe As New List(Of String)
        Dim testi As New List(Of String)
        ' un annullamento lasciato da un test precedente fermerebbe il calcolo
        Globali.GetField("Annulla").SetValue(Nothing, False)
        ConRito(Sub(f)
                    RasterSottoMonoTests.NuovoRaster(Path.Combine(RasterSottoMonoTests.Cartella(), "a.png"), 0, 0)
                    RasterSottoMonoTests.Comandi(f, 1262, {"10,10", "100"}.Concat(punti).Concat({Messaggio(1733)}).ToArray())
                End Sub, Function(d)
                             If d.GetType.Name = "ShowEditor" Then
                                 righe.AddRange(d.Controls.OfType(Of DataGridView).First.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(0).Value)))
                                 Return False
                             End If
                             If d.GetType.Name <> "frm_trasf_coord" Then Return RasterSottoMonoTests.Rispondi(testi, d)
                             If Not d.Visible Then Return Nothing
                             CType(d.Controls.Find("TabTrasf", True)(0), TabControl).SelectedTab = CType(d.Controls.Find("TabAffine", True)(0), TabPage)
                             Pulsante(d, "BtnRisolviAffine").PerformClick()
                             Pulsante(d, "BtnRappAffine").PerformClick()
                             Return False
                         End Function)
        Return righe
    End Function

    ' l'annulla mentre si attende il punto reale del terzo punto, poi fine: la finestra ha i due punti tenuti
    <Fact>
    Public Sub AnnullaAlPuntoReale_LaFinestraHaSoloIPuntiTenuti()
        Dim nomi As String() = Nothing
        Dim testi As New List(Of String)
        Globali.GetField("Annulla").SetValue(Nothing, False)
        ConRito(Sub(f)
                    RasterSottoMonoTests.NuovoRaster(Path.Combine(RasterSottoMonoTests.Cartella(), "a.png"), 0, 0)
                    RasterSottoMonoTests.Comandi(f, 1262, "10,10", "100", "0,0", "5000,6000", "40,0", "5080,6000", "40,20", Messaggio(1064), Messaggio(1733))
                End Sub, Function(d)
                             If d.GetType.Name <> "frm_trasf_coord" Then Return RasterSottoMonoTests.Rispondi(testi, d)
                             If Not d.Visible Then Return Nothing
                             nomi = CType(d.Controls.Find("ListaPunti", True)(0), ListView).Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToArray()
                             Return False
                         End Function)
        Assert.Equal({"GENERICO1", "GENERICO2"}, nomi)
    End Sub

End Class

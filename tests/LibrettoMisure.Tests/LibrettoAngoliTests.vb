Imports System.IO
Imports System.Linq
Imports System.Windows.Forms
Imports Xunit

' Libretti con gli angoli in gradi, primi e secondi (GSI unità 4, FieldGenius .raw con AU0): la
' lettura li porta in gon con TraAngCG. 120°15'00" = 133.611111 gon, 85°30'00" = 95 gon.
Public Class LibrettoAngoliTests

    <Theory>
    <InlineData(".gsi", "110001+000000S1 84..10+01000000 85..10+02000000 86..10+00100000 88..10+00001500|" &
                        "110002+000000P1 21.324+12015000 22.324+08530000 31..00+00100000 87..10+00001600")>
    <InlineData(".raw", "MO,AD0,UN2,SF1.00000000,EC0,EO0.0,AU0|LS,HI1.500,HR1.600|OC,OPS1,N 2000.000,E 1000.000,EL100.000,--|" &
                        "SS,OPS1,FPP1,AR120.1500,ZE85.3000,SD100.000,--")>
    Public Sub AngoliSessagesimali_InGon(ByVal estensione As String, ByVal righe As String)
        Dim cartella As String = NuovaCartella()
        Dim nomeFile As String = Path.Combine(cartella, "rilievo" & estensione)
        File.WriteAllText(nomeFile, righe.Replace("|", vbCrLf) & vbCrLf)
        ' il form come lo apre il programma: file e Avanti
        LeggeLibretto(cartella, nomeFile).Dispose()
        Directory.Delete(cartella, True)

        Assert.Equal("P1", FieldBook(0).NomePunto(0))
        Assert.Equal(133.611111, FieldBook(0).LOmedia(0), 6)
        Assert.Equal(95.0, FieldBook(0).LVmedia(0), 6)
        Assert.Equal(100.0, FieldBook(0).DTmedia(0), 6)
        FieldBook = Nothing
    End Sub

    <Fact>
    Public Sub AngoloScrittoConGliSpazi_InGon()
        ' come lo scrive l'utente nella pagina del libretto: "G° P' S''"
        Dim angolo As Double
        LibrettoMisure.VarGlobal.ConverteInCentesimale("120° 15' 00''", angolo)
        Assert.Equal(133.611111, angolo, 6)
    End Sub

End Class

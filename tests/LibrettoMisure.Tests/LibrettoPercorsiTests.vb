Imports System.IO
Imports System.Linq
Imports System.Windows.Forms
Imports LibrettoMisure
Imports Xunit

' Il titolo del libretto è il nome del file, anche con un percorso "/".
Public Class LibrettoPercorsiTests

    <Fact>
    Public Sub LibrettoGsi_TitoloSenzaCartella()
        Dim cartella As String = NuovaCartella()
        Dim nomeFile As String = Path.Combine(cartella, "rilievo.gsi")
        ' Two GSI lines give station S1 and one reading on point P1. The file only has to be
        ' readable, because the test checks the title and not the measurements.
        File.WriteAllText(nomeFile, "110001+000000S1 84..10+01000000 85..10+02000000 86..10+00100000 88..10+00001500" & vbCrLf &
                                    "110002+000000P1 21.322+10000000 22.322+10000000 31..00+00100000 87..10+00001600" & vbCrLf)
        Using f As frm_leggeFileLibretto = LeggeLibretto(cartella, nomeFile)
            ' The full path built by Path.Combine must reduce to the file name and extension
            ' alone.
            Assert.Equal("rilievo.gsi", f.NomeLibretto)
        End Using
    End Sub

End Class

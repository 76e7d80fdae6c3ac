Imports System.IO
Imports System.Linq
Imports System.Windows.Forms
Imports LibrettoMisure
Imports Xunit

' Il titolo del libretto è il nome del file, anche con un percorso "/" (issue 22).
Public Class LibrettoPercorsiTests

    Shared Sub New()
        ' cartella dei dati, messaggi e simboli come li registra LibrettoTests
        Runtime.CompilerServices.RuntimeHelpers.RunClassConstructor(GetType(LibrettoTests).TypeHandle)
    End Sub

    <Fact>
    Public Sub LibrettoGsi_TitoloSenzaCartella()
        Dim cartella As String = Path.Combine(Path.GetTempPath(), "libretto_" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(cartella)
        Dim nomeFile As String = Path.Combine(cartella, "rilievo.gsi")
        File.WriteAllText(nomeFile, "110001+000000S1 84..10+01000000 85..10+02000000 86..10+00100000 88..10+00001500" & vbCrLf &
                                    "110002+000000P1 21.322+10000000 22.322+10000000 31..00+00100000 87..10+00001600" & vbCrLf)
        Using f As New frm_leggeFileLibretto(New CubeDoc.CubeDocument(New CubeDoc.CubeDocument.CreateCubeDocumentOptions()))
            f.TipoOperazione = "loadfieldbook"
            f.ThpTempDir = cartella
            f.CartellaLavoroAttuale = cartella
            ' le finestre che si aprissero durante la lettura si chiudono; il libretto si chiude dopo 20 s comunque
            Dim scadenza As Date = Now.AddSeconds(20)
            Dim t As New Timer With {.Interval = 100}
            AddHandler t.Tick, Sub()
                                   For Each d As Form In Application.OpenForms.Cast(Of Form).ToList()
                                       If d.Modal AndAlso (d IsNot f OrElse Now > scadenza) Then d.Close()
                                   Next
                               End Sub
            AddHandler f.Shown, Sub()
                                    f.Controls.Find("txt_file", True)(0).Text = nomeFile
                                    CType(f.Controls.Find("btnAvanti", True)(0), Button).PerformClick()
                                    f.Close()
                                End Sub
            t.Start()
            f.ShowDialog()
            t.Dispose()
            Assert.Equal("rilievo.gsi", f.NomeLibretto)
        End Using
    End Sub

End Class

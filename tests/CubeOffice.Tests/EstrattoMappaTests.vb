Imports System.IO
Imports System.Linq
Imports Xunit

' L'estratto di mappa (EMP) dopo un rilievo che ha già il punto A%2: il punto dell'estratto entra come A%2(2)
' e la particella lo trova col nome senza il numero di doppione.
Public Class EstrattoMappaTests

    ' "empin" (comando dell'edizione Cubemanager), il file nel dialogo: la particella 101 chiusa su A%1, A%2,
    ' A%3, A%4.
    <Fact>
    Public Sub EstrattoDopoRilievo_LaParticellaPrendeIlSuoPunto()
        Dim estratto As String = Path.Combine(Path.GetTempPath(), "estratto_" & Guid.NewGuid.ToString("N") & ".emp")
        File.WriteAllText(estratto, String.Join(vbCrLf, "8|A%1|4000|700|", "8|A%2|4000|730|", "8|A%3|4025|730|", "8|A%4|4025|700|",
                                                "7|5|A%1|A%2|A%3|A%4|A%1|NC|0|101|S|") & vbCrLf)
        Dim particella As CubeDoc.Contorno = Nothing
        ConRito(Sub(f)
                    Documento().GetPuntiTopo().AddNewPoint("A%2").idLibretto = 1
                    DaManager(Sub() f.InviaComando("empin", True))
                    particella = Documento().GetContorni().ContornoByIndex(1)
                End Sub,
                Function(d) ScegliFile(d, estratto))
        File.Delete(estratto)

        Assert.Equal("A%1|A%2(2)|A%3|A%4|A%1|", particella.StriPunti)
        Assert.Equal({730.0, 4000}, {particella.vertex(2).x, particella.vertex(2).y})
    End Sub

    ' "empin" due volte, No a "Esistono già layer EDM. Importare i punti con un nuovo prefisso?": il vertice
    ' entrato come B%3(2) è già nel lavoro e non entra di nuovo come B%3(3).
    <Fact>
    Public Sub EstrattoImportatoDueVolte_NonAggiungePunti()
        Dim estratto As String = Path.Combine(Path.GetTempPath(), "estratto_" & Guid.NewGuid.ToString("N") & ".emp")
        File.WriteAllText(estratto, String.Join(vbCrLf, "8|B%1|5100|820|", "8|B%3|5100|860|", "8|B%5|5140|860|") & vbCrLf)
        Dim punti As Integer
        ConRito(Sub(f)
                    Documento().GetPuntiTopo().AddNewPoint("B%3").idLibretto = 1
                    DaManager(Sub() f.InviaComando("empin", True))
                    punti = Documento().GetPuntiTopo().GetCount()
                    DaManager(Sub() f.InviaComando("empin", True))
                End Sub,
                Function(d)
                    If d.GetType.Name <> "MessageBoxForm" Then Return ScegliFile(d, estratto)
                    d.DialogResult = DialogResult.No
                    Return True
                End Function)
        File.Delete(estratto)

        Assert.Equal(4, punti)
        Assert.Equal(punti, Documento().GetPuntiTopo().GetCount())
    End Sub

    ' "empin", la particella 102 ENTE URBANO con la classe vuota: prende qualità e superficie, classe 0.
    <Fact>
    Public Sub ParticellaSenzaClasse_PrendeQualitaESuperficie()
        Dim estratto As String = Path.Combine(Path.GetTempPath(), "estratto_" & Guid.NewGuid.ToString("N") & ".emp")
        File.WriteAllText(estratto, String.Join(vbCrLf, "8|C%1|6000|900|", "8|C%2|6000|930|", "8|C%3|6025|930|",
                                                "7|4|C%1|C%2|C%3|C%1|NC|0|102|S|", "6|PARTICELLA|102||ENTE URBANO|1500|0|0|0|0|") & vbCrLf)
        Dim particella As CubeDoc.Contorno = Nothing
        ConRito(Sub(f)
                    DaManager(Sub() f.InviaComando("empin", True))
                    particella = Documento().GetContorni().ContornoByIndex(1)
                End Sub,
                Function(d) ScegliFile(d, estratto))
        File.Delete(estratto)

        Assert.Equal({"102", "ENTE URBANO", "0", "1500"}, {particella.Nome, particella.Qualita, particella.Classe.ToString, particella.SupCens.ToString})
    End Sub

End Class

Imports Xunit

Partial Public Class TriangolazioneTests

    <Fact>
    Public Sub IlPuntoDentroLAnelloDiEsclusioneRestaFuori()
        ' il contorno di esclusione 5-6-7-8-5 (2502) ha dentro il punto 9: non entra nel TIN
        Dim pti As Double(,) = {{0, 0}, {10, 0}, {10, 10}, {0, 10}, {4, 4}, {6, 4}, {6, 6}, {4, 6}, {5, 5}}
        Dim tris = Triangola(pti, {0, 1, 2, 3, 4, 5, 6, 7, 8, 5}, 4, {0, 5}, {0})
        Assert.Equal(8, tris.Count)
        Assert.DoesNotContain(tris, Function(t) t.Contains("5,5"))
    End Sub

    <Fact>
    Public Sub IlPuntoDentroUnaPolilineaChiusaEntra()
        ' prima l'anello 5-6-7-8-5 con dentro il punto 9, poi la polilinea chiusa 10-11-12-13-10 con
        ' dentro il punto 14: solo l'anello tiene fuori il suo punto, la polilinea non fa buco
        Dim pti As Double(,) = {{0, 0}, {10, 0}, {10, 10}, {0, 10}, {1, 1}, {3, 1}, {3, 3}, {1, 3}, {2, 2},
                                {6, 6}, {8, 6}, {8, 8}, {6, 8}, {7, 7}}
        Dim tris = Triangola(pti, {0, 1, 2, 3, 4, 5, 6, 7, 8, 5, 10, 11, 12, 13, 10}, 4, {0, 5, 5}, {0}, 1)
        Assert.DoesNotContain(tris, Function(t) t.Contains("2,2"))
        Assert.Equal(4, tris.LongCount(Function(t) t.Contains("7,7")))
    End Sub

End Class

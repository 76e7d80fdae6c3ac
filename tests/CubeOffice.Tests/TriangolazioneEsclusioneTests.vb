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

End Class

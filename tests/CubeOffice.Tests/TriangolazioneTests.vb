Imports Xunit

' TIN di rito.TriangolaPunti (TriVinc.ClassTri), con gli array costruiti come li costruisce rito.Triangolazione.vb.
Public Class TriangolazioneTests

    ' Triangoli restituiti, ciascuno come testo "x,y|x,y|x,y" con i vertici in ordine.
    Private Shared Function Triangola(ByVal pti As Double(,), ByVal PTC As Integer(), ByVal nContorno As Integer,
                                      ByVal remove As Integer(), ByVal correct As Integer(),
                                      Optional ByVal anelli As Integer = Integer.MaxValue) As List(Of String)
        Dim n As Integer = pti.GetLength(0)
        Dim VXC(n), VYC(n), VZC(n) As Double
        For i As Integer = 1 To n
            VXC(i) = pti(i - 1, 0) : VYC(i) = pti(i - 1, 1) : VZC(i) = i
        Next
        Dim VX(0), VY(0), VZ(0) As Double
        Dim tri As New TriVinc.ClassTri With {.NumAnelli = anelli}
        Assert.True(tri.TriangolaPunti(VXC, VYC, VZC, PTC, nContorno, remove, correct, VX, VY, VZ, 0))
        Dim lista As New List(Of String)
        For k As Integer = 1 To VX.GetUpperBound(0) \ 3
            Dim v As New List(Of String)
            For j As Integer = 3 * k - 2 To 3 * k
                v.Add(VX(j).ToString & "," & VY(j).ToString)
            Next
            v.Sort(StringComparer.Ordinal)
            lista.Add(String.Join("|", v))
        Next
        lista.Sort(StringComparer.Ordinal)
        Return lista
    End Function

    Private Shared ReadOnly Rombo As Double(,) = {{0, 0}, {5, -1}, {10, 0}, {5, 1}}

    <Fact>
    Public Sub LaLineaDiVincoloDiventaLatoDeiTriangoli()
        ' senza vincolo la diagonale corta 2-4 (Delaunay), con la linea 1-3 la diagonale lunga
        Dim libero = Triangola(Rombo, {0, 1, 2, 3, 4}, 4, {0}, {0})
        Assert.Equal({"0,0|5,-1|5,1", "10,0|5,-1|5,1"}, libero.ToArray)
        Dim vincolato = Triangola(Rombo, {0, 1, 2, 3, 4, 1, 3}, 4, {0}, {0, 2})
        Assert.Equal({"0,0|10,0|5,-1", "0,0|10,0|5,1"}, vincolato.ToArray)
    End Sub

    <Fact>
    Public Sub IlContornoConcavoTieneFuoriLaRientranza()
        ' contorno a L: il triangolo della rientranza (2,1)-(1,1)-(1,2) e' nell'inviluppo ma fuori
        Dim elle As Double(,) = {{0, 0}, {2, 0}, {2, 1}, {1, 1}, {1, 2}, {0, 2}}
        Dim tris = Triangola(elle, {0, 1, 2, 3, 4, 5, 6}, 6, {0}, {0})
        Assert.Equal(4, tris.Count)
        Assert.DoesNotContain("1,1|1,2|2,1", tris)
    End Sub

    <Fact>
    Public Sub LaCatenaDiEsclusioneToglieISuoiTriangoli()
        ' anello chiuso 5-6-7-8-5 dentro il quadrato: spariscono i triangoli con i tre vertici
        ' sull'anello, i suoi lati non sono vincolati
        Dim pti As Double(,) = {{0, 0}, {10, 0}, {10, 10}, {0, 10}, {4, 4}, {6, 4}, {6, 6}, {4, 6}}
        Dim tris = Triangola(pti, {0, 1, 2, 3, 4, 5, 6, 7, 8, 5}, 4, {0, 5}, {0})
        Assert.Equal(8, tris.Count)
        Assert.DoesNotContain(tris, Function(t) Not t.Contains("0,0") AndAlso Not t.Contains("10,0") AndAlso Not t.Contains("10,10") AndAlso Not t.Contains("0,10"))
    End Sub

End Class

Imports Xunit

Partial Public Class ModificheCADTests

    <Fact>
    Public Sub SmussaVertice_LaCurvaFinisceSulPuntoDiTangenza()
        ' lati di pendenza 0 e 0.5, valore 100, 4 segmenti: x = 50, tangenze 25 prima e dopo il vertice
        Using f As CubeOffice.rito = NuovoRito()
            Dim poli As CubeDoc.Types.Disegno = Entita().EntDisPiantaByIndex(Disegna(f, 25, "10,20", "50,20", "90,40"))
            Comando(f, 1200, "30,20", "50,20", "100", "4")
            Assert.Equal(7, poli.Num)
            Assert.Equal({25.0, 20.0, 75.0, 32.5}, {poli.Vertex(2).x, poli.Vertex(2).y, Math.Round(poli.Vertex(6).x, 4), Math.Round(poli.Vertex(6).y, 4)})
        End Using
    End Sub

    <Fact>
    Public Sub Ortogonalizza_AngoloDi91GradiVicinoAgliAssi()
        ' in 10.4,50 il lato che arriva e quello che parte salgono entrambi di 0.01: 91.15 gradi
        Using f As CubeOffice.rito = NuovoRito()
            Dim poli As CubeDoc.Types.Disegno = Entita().EntDisPiantaByIndex(Disegna(f, 25, "10,10", "10.4,50", "50.4,50.4", "50.8,10.4"))
            ' ortogonalizza e' un comando dell'edizione Cubemanager
            DaManager(Sub() Comando(f, 1203, "30,50.2", "0.0001"))
            Dim v = poli.Vertex
            Dim prodotto As Double = (v(2).x - v(1).x) * (v(3).x - v(2).x) + (v(2).y - v(1).y) * (v(3).y - v(2).y)
            Assert.InRange(prodotto, -0.05, 0.05)
        End Using
    End Sub

End Class

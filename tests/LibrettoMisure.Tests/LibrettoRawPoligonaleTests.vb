Imports System.IO
Imports System.Linq
Imports LibrettoMisure
Imports LibrettoMisure.VarGlobal
Imports Xunit

Partial Public Class LibrettoTests

    <Fact>
    Public Sub LibrettoRaw_OgniStazioneHaLAltezzaDelSuoLS()
        ' FieldGenius: l'LS con l'altezza strumentale viene dopo l'OC della sua stazione
        Dim cartella As String = NuovaCartella()
        Dim nomeFile As String = Path.Combine(cartella, "rilievo.raw")
        File.WriteAllLines(nomeFile, {"JB,NMLibretto,DT06-01-2020,TM10:00:00", "MO,AD0,UN2,SF1.00000000,EC0,EO0.0,AU1",
                                      "OC,OPS1,N 2000.000,E 1000.000,EL100.000,--", "LS,HI1.500,HR1.300",
                                      "SS,OPS1,FPP1,AR100.0000,ZE95.0000,SD100.000,--", "SS,OPS1,FPP2,AR150.0000,ZE100.0000,SD50.000,--",
                                      "OC,OPS2,N 2000.000,E 1100.000,EL101.000,--", "LS,HI1.600,HR1.300",
                                      "SS,OPS2,FPP3,AR10.0000,ZE99.0000,SD80.000,--", "SS,OPS2,FPP4,AR60.0000,ZE100.0000,SD30.000,--"})
        LeggeLibretto(cartella, nomeFile).Dispose()
        Assert.Equal({"S1", "S2"}, FieldBook.Select(Function(s) s.NomeStazione).ToArray())
        Assert.Equal({1.5, 1.6}, FieldBook.Select(Function(s) s.HsStazione).ToArray())
        ' nel report da stampare l'altezza segue il nome della stazione (CELLTEXT, riga, colonna 2)
        Dim report As List(Of String) = File.ReadAllLines(Path.Combine(cartella, "reportlib.prt")).ToList()
        Assert.Equal("1.500", report(report.IndexOf("S1") + 4))
        Assert.Equal("1.600", report(report.IndexOf("S2") + 4))
    End Sub

    <Fact>
    Public Sub PoligonaleAperta_IlPrimoLatoSullaLetturaInAvanti()
        ' A-B senza orientamenti: da A la lettura su B e' 100g, quindi B 100 m a est
        FieldBook = Nothing
        Stazione(1, "A", 0, 0, 0, 0) : Punto(1, 1, "B", 100, 100, 1.0)
        Stazione(2, "B", 0, 0, 0, 0) : Punto(2, 1, "A", 0, 100, -1.0)
        Dim f As frm_CalcoliTopografici = Calcola("poligonale", 0, 1)
        Dim lista As Array = CType(GetType(frm_CalcoliTopografici).GetField("ListaStazioniPoliginale", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f), Array)
        f.Dispose()
        Dim b As CubeDoc.Types.co3d = CType(lista.GetValue(1).GetType.GetField("CoorrdinateMisurate").GetValue(lista.GetValue(1)), CubeDoc.Types.co3d)
        Assert.Equal({100.0, 0.0}, {Math.Round(b.x, 6), Math.Round(b.y, 6)})
    End Sub

End Class

Imports System.IO
Imports RefSystemDatum

Module Converti
    ' Roma40 / Gauss-Boaga Fuso Ovest -> ETRF2000 / UTM 32N (Italia), passando per WGS 84
    Sub Main(args As String())
        ' il database dei sistemi di riferimento è accanto a RefSystemDatum.dll nella cartella di build della libreria
        Dim cartella As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../src/bin/Debug")) & "/"
        AppShared.FolderSetter.setExternalGetDataFolder(Function() cartella)
        Dim da As Geodesia.ReferenceSystem, a As Geodesia.ReferenceSystem
        Geodesia.LeggeDatumProiezioni("Italy", "Gauss-Boaga Fuso Ovest", "Roma40", da)
        Geodesia.LeggeDatumProiezioni("Italy", "UTM zone 32N", "ETRF2000", a)
        Dim est As Double = CDbl(args(0)), nord As Double = CDbl(args(1)), quota As Double = CDbl(args(2))
        Dim lat, lon, h As Double
        Geodesia.Da_Cartografiche_a_Geografiche(da, est, nord, quota, lat, lon, h)
        Console.WriteLine("WGS 84:             lat {0:F8}  lon {1:F8}  h {2:F3}", lat * 180 / Math.PI, lon * 180 / Math.PI, h)
        Dim e2, n2, q2 As Double
        Geodesia.Da_Geografiche_a_Cartesiane(a, "Italy", lat, lon, h, e2, n2, q2)
        Console.WriteLine("ETRF2000 / UTM 32N: E {0:F3}  N {1:F3}  h {2:F3}", e2, n2, q2)
    End Sub
End Module

Imports System.Linq
Imports Xunit

' Il comando Vettorizza dal programma come lo usa l'utente, con il sostituto stubs/ras2vec
' (potrace) che la cartella dei dati installa: le polilinee stanno sul contorno della figura del raster.
Public Class VettorizzaRasterTests

    ' un raster in bianco e nero 40 x 20 con un rettangolo nero da x 8 a 24 e da y 4 a 12 (dall'alto),
    ' in (0, 0) a scala 0.5: nel disegno da 4 a 12 in x e da 4 a 8 in y
    Private Shared Function RasterRettangolo() As Bitmap
        Dim b As New Bitmap(40, 20, Imaging.PixelFormat.Format1bppIndexed)
        Dim d As Imaging.BitmapData = b.LockBits(New Rectangle(0, 0, 40, 20), Imaging.ImageLockMode.WriteOnly, b.PixelFormat)
        Dim bit(d.Stride * 20 - 1) As Byte
        For y As Integer = 0 To 19
            For x As Integer = 0 To d.Stride - 1
                If y < 4 Or y >= 12 Or x < 1 Or x > 2 Then bit(y * d.Stride + x) = &HFF
            Next
        Next
        Runtime.InteropServices.Marshal.Copy(bit, 0, d.Scan0, bit.Length)
        b.UnlockBits(d)
        Return b
    End Function

    ' il raster del rettangolo vettorizzato col comando dal programma
    Private Shared Sub Vettorizza(ByVal f As CubeOffice.rito)
        Dim r As CubeDoc.Types.RasterImage = Documento().GetEntRaster().AddNewEntRaster()
        r.Bmp = RasterRettangolo() : r.Layer = 1
        r.FattScalaX = 0.5 : r.FattScalaY = 0.5
        GetType(CubeOffice.rito).GetMethod("RigeneraGrafica", Privato).Invoke(f, {False})
        DaManager(Sub()
                      f.InviaComando(Messaggio(1282), True)
                      f.InviaComando("6,6", False)
                  End Sub)
    End Sub

    Private Shared Function Conferma(ByVal m As Form) As Boolean
        If m.GetType.Name <> "frm_OpCalc" Then Return False
        Pulsante(m, "btn_sel").PerformClick()
        Return True
    End Function

    <Fact>
    Public Sub RasterBiancoNero_DaPolilineeSulContorno()
        ConRito(AddressOf Vettorizza, AddressOf Conferma)

        Dim cad As CubeDoc.CubeEntDisPianta = Documento().GetEntDisPianta()
        Assert.Equal(1, cad.GetCount())
        Dim v As CubeDoc.Types.co3d() = cad.EntDisPiantaByIndex(1).Vertex.Skip(1).ToArray()
        Assert.Equal("LAYER_DEFAULT", Documento().GetLayers().LayerByIndex(cad.EntDisPiantaByIndex(1).Layer).Nome)
        Assert.Equal({4.0, 12.0, 4.0, 8.0}, {v.Min(Function(p) p.x), v.Max(Function(p) p.x), v.Min(Function(p) p.y), v.Max(Function(p) p.y)})
        Assert.All(v, Sub(p) Assert.True(p.x = 4 Or p.x = 12 Or p.y = 4 Or p.y = 8))
    End Sub

    ' l'annulla dopo Vettorizza toglie solo le sue polilinee: la linea già disegnata resta
    <Fact>
    Public Sub AnnullaVettorizza_TieneIlDisegnoDiPrima()
        Dim cad As CubeDoc.CubeEntDisPianta = Nothing
        ConRito(Sub(f)
                    cad = Documento().GetEntDisPianta()
                    cad.AddNewEntityOfType(CubeDoc.Types.EntityTypeEnum.Line).Num = 2
                    Vettorizza(f)
                    Clic(f, "RibbonButtonUndo")
                End Sub, AddressOf Conferma)

        Assert.Equal(1, cad.GetCount())
        Assert.Equal(CubeDoc.Types.EntityTypeEnum.Line, cad.EntDisPiantaByIndex(1).Tipo)
    End Sub

End Class

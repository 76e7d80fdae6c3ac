Imports System.Drawing
Imports System.Linq
Imports System.Reflection
Imports Xunit

' Vista panoramica (frm_vistapanor) e traslazione dei punti (frm_traslaPunti) usando il programma. rito è
' l'istanza predefinita, nuova, non mostrata; le finestre modali le tratta un timer (Programma.ConRito).
Public Class VistaPanoramicaTraslaTests

    ' La vista panoramica come la apre rito, ridisegnata senza il riquadro della vista principale: i pixel
    ' che non hanno il colore dello sfondo.
    Private Shared Function Disegnati(ByVal f As CubeOffice.rito) As Point()
        GetType(CubeOffice.rito).GetMethod("AttivaVistaPanoramica", Privato).Invoke(f, Nothing)
        Using v As CubeOffice.frm_vistapanor = Application.OpenForms.OfType(Of CubeOffice.frm_vistapanor)().First()
            v.MinRiqX = 0 : v.MaxRiqX = 0 : v.MinRiqY = 0 : v.MaxRiqY = 0
            v.DisegnaVistaPanoramica(True)
            Dim b As Bitmap = CType(GetType(CubeOffice.frm_vistapanor).GetField("BufferBitmapVP", Privato).GetValue(v), Bitmap)
            Dim sfondo As Integer = v.Controls.Find("PicView", True)(0).BackColor.ToArgb()
            Return (From x In Enumerable.Range(0, b.Width) From y In Enumerable.Range(0, b.Height)
                    Where b.GetPixel(x, y).ToArgb() <> sfondo Select New Point(x, y)).ToArray()
        End Using
    End Function

    ' una linea aperta (entità di tipo 8) si disegna nella panoramica della pianta
    <Fact>
    Public Sub Panoramica_Pianta_LineaAperta()
        Dim punti As Point() = Nothing
        ConRito(Sub(f)
                    Dim linea As CubeDoc.Types.Disegno = Documento().GetEntDisPianta().AddNewEntityOfType(CType(8, CubeDoc.Types.EntityTypeEnum))
                    linea.Layer = 1 : linea.Colore = 1 : linea.Num = 3
                    ReDim linea.Vertex(3)
                    linea.Vertex(2) = New CubeDoc.Types.co3d(100, 50, 0)
                    linea.Vertex(3) = New CubeDoc.Types.co3d(200, 0, 0)
                    punti = Disegnati(f)
                End Sub)
        Assert.NotEmpty(punti)
    End Sub

    ' nella panoramica della vista 3D i punti del rilievo si segnano dove stanno, non all'origine dello schermo
    <Fact>
    Public Sub Panoramica_3D_PuntiAlLoroPosto()
        Dim punti As Point() = Nothing
        ConRito(Sub(f)
                    For i As Integer = 1 To 2
                        Dim p As CubeDoc.CubePuntoTopo = Documento().GetPuntiTopo().AddNewPoint("P" & i)
                        p.Layer = 1
                        p.Pos = New CubeDoc.Types.co3d(100 * i, 50 * i, 10 * i)
                    Next
                    f.InviaComando(Messaggio(1384), True)
                    punti = Disegnati(f)
                End Sub)
        Assert.Contains(punti, Function(p) p.X > 3 Or p.Y > 3)
    End Sub

    ' due libretti, scelto solo il secondo, X + 10 e scala X 2: si muovono solo i suoi punti, scalati attorno
    ' al primo di essi
    <Fact>
    Public Sub TraslaPunti_SoloLibrettoScelto()
        Dim campo As FieldInfo = Globali.GetField("LibrettiMisure", Privato)
        Dim x As Double() = Nothing
        ConRito(Sub(f)
                    Dim libretti As Array = Array.CreateInstance(campo.FieldType.GetElementType(), 3)
                    For j As Integer = 1 To 2
                        Dim l As ValueType = CType(libretti.GetValue(j), ValueType)
                        l.GetType.GetField("TipoTrasfGPS").SetValue(l, 3S)
                        libretti.SetValue(l, j)
                    Next
                    campo.SetValue(Nothing, libretti)
                    Dim punti As CubeDoc.CubePuntiTopo = Documento().GetPuntiTopo()
                    For i As Integer = 1 To 3
                        Dim p As CubeDoc.CubePuntoTopo = punti.AddNewPoint("P" & i)
                        p.Layer = 1 : p.idLibretto = CShort(If(i = 1, 1, 2))
                        p.Pos = New CubeDoc.Types.co3d(100 * i, 0, 0)
                    Next
                    f.InviaComando(Messaggio(2499), True)
                    x = Enumerable.Range(1, 3).Select(Function(i) punti.PointByIndex(i).Pos.x).ToArray()
                End Sub, Function(d)
                             If d.GetType.Name = "MessageBoxForm" Then d.DialogResult = DialogResult.Yes : Return True
                             If d.GetType.Name <> "frm_traslaPunti" Then Return False
                             CType(d.Controls.Find("chk_tuttipunti", True)(0), CheckBox).Checked = False
                             CType(d.Controls.Find("DataGridViewLibretti", True)(0), DataGridView).Rows(1).Cells(0).Value = True
                             d.Controls.Find("txt_coord_x", True)(0).Text = "10"
                             d.Controls.Find("txt_fats_x", True)(0).Text = "2"
                             Pulsante(d, "btnAvanti").PerformClick()
                             Return True
                         End Function)
        Assert.Equal({100.0, 210.0, 410.0}, x)
    End Sub

End Class

Imports System.Data.SQLite
Imports System.IO
Imports System.Linq
Imports Xunit
Imports CubeADriver

' Un secondo rilievo con nomi già nel lavoro, caricato dal programma come fa l'utente: il punto nuovo entra con
' il numero di doppione, la tabella dei punti comuni si apre e dopo di essa il lavoro tiene ogni punto una volta.
Public Class SecondoRilievoTests

    ' Leica GSI 8: il secondo libretto misura di nuovo la stazione S1 (4 cm più a est) e il punto P1
    Private Shared ReadOnly Libretto1 As String() = {
        "110001+000000S1 84..10+01000000 85..10+02000000 86..10+00100000 88..10+00001500",
        "110002+000000P1 21.322+10000000 22.322+10000000 31..00+00100000 87..10+00001600",
        "110002+000000P1 21.322+30000000 22.322+30000000 31..00+00100000 87..10+00001600",
        "110001+000000S2 84..10+01100000 85..10+02000000 86..10+00101000 88..10+00001400",
        "110002+000000P2 21.322+00000000 22.322+09900000 31..00+00050000 87..10+00001600"}
    Private Shared ReadOnly Libretto2 As String() = {
        "110001+000000S1 84..10+01000040 85..10+02000020 86..10+00100020 88..10+00001500",
        "110002+000000P1 21.322+10000000 22.322+10000000 31..00+00100020 87..10+00001600",
        "110002+000000P1 21.322+30000000 22.322+30000000 31..00+00100020 87..10+00001600",
        "110001+000000S3 84..10+01200000 85..10+02100000 86..10+00102000 88..10+00001400",
        "110002+000000P3 21.322+00000000 22.322+09900000 31..00+00050000 87..10+00001600"}

    Private Shared Function Si(ByVal d As Form) As Boolean
        ' i pulsanti dei messaggi di Mono non portano il DialogResult: Sì al messaggio stesso
        If d.GetType.Name = "MessageBoxForm" Then d.DialogResult = DialogResult.Yes : Return True
        Dim b As Button = d.Controls.OfType(Of Button).FirstOrDefault(Function(x) x.DialogResult = DialogResult.Yes Or x.DialogResult = DialogResult.OK)
        If b Is Nothing Then Return False
        b.PerformClick()
        Return True
    End Function

    Private Shared Sub Voce(ByVal d As Form, ByVal nome As String)
        CType(d.GetType.GetProperty(nome, Privato).GetValue(d, Nothing), ToolStripMenuItem).PerformClick()
    End Sub

    Private Shared Function PuntiVivi() As CubeDoc.CubePuntoTopo()
        Return Documento().GetPuntiTopo().ListOfPoints.Where(Function(p) p.Nome <> "").ToArray()
    End Function

    ' Con sostituito il primo libretto si carica due volte, Sì a "sostituire il libretto?": i suoi punti lasciano
    ' il posto a quelli nuovi, e il secondo libretto trova la stazione comune come senza sostituzione.
    <Theory>
    <InlineData(False)>
    <InlineData(True)>
    Public Sub SecondoLibretto_LaTabellaUnisceLaStazioneComune(ByVal sostituito As Boolean)
        Dim cartella As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "libretti_" & Guid.NewGuid.ToString("N"))).FullName
        Dim file1 As String = Path.Combine(cartella, "libro1.gsi"), file2 As String = Path.Combine(cartella, "libro2.gsi")
        File.WriteAllText(file1, String.Join(vbCrLf, Libretto1) & vbCrLf)
        File.WriteAllText(file2, String.Join(vbCrLf, Libretto2) & vbCrLf)
        Dim inCarico As String = "", tabella As Boolean, punti As CubeDoc.CubePuntoTopo() = Nothing
        ' "Crea libretto da file" due volte: file, Avanti (lettura), Avanti (punti, con la domanda), Avanti
        ' (inserimento); alla tabella dei punti comuni "Media tutti i punti comuni", poi Avanti
        ConRito(Sub(f)
                    For Each inCarico In If(sostituito, {file1, file1, file2}, {file1, file2})
                        Clic(f, "RibbonButtonCaricaLibretto")
                    Next
                    punti = PuntiVivi()
                End Sub,
                Function(d)
                    If TypeOf d Is LibrettoMisure.frm_leggeFileLibretto Then
                        d.Controls.Find("txt_file", True).Cast(Of TextBox).First.Text = inCarico
                        For i As Integer = 1 To 3
                            Pulsante(d, "btnAvanti").PerformClick()
                        Next
                        Return Not d.Visible
                    End If
                    If TypeOf d Is CubeOffice.frm_TabellaPuntiComuni Then
                        tabella = True
                        Voce(d, "MediaTuttoMenuItem")
                        Pulsante(d, "btnAvanti").PerformClick()
                        Return True
                    End If
                    Return Si(d)
                End Function)
        Directory.Delete(cartella, True)

        Assert.True(tabella)
        ' S1 e P1 una volta sola, con la media che la tabella mostra; i punti propri del secondo libretto restano
        Assert.Equal({"S1", "S2", "P1", "P2", "S3", "P3"}, punti.Select(Function(p) p.Nome).ToArray())
        Assert.Equal(1000.02, punti(0).Pos.x, 3)
        Assert.Equal(2000.01, punti(0).Pos.y, 3)
        Assert.Equal(100.01, punti(0).Pos.z, 3)
    End Sub

    ' Cube-a: il secondo rilievo è il libretto 2 con la sua base 1; la foto Photos/Q100.jpg del progetto va al
    ' suo punto Q100, che entra come Q100(2) e resta tale (Avanti senza scelta nella tabella).
    <Fact>
    Public Sub SecondoRilievoCubeA_LaFotoVaAlSuoPunto()
        Dim progetto As String = Path.Combine(Path.GetTempPath(), "cubea_" & Guid.NewGuid.ToString("N"))
        Dim rilievo As String = Path.Combine(Directory.CreateDirectory(Path.Combine(progetto, "Data")).FullName, "rilievo.pd")
        Dim foto As String = Path.Combine(Directory.CreateDirectory(Path.Combine(progetto, "Photos")).FullName, "Q100.jpg")
        Using b As New System.Drawing.Bitmap(8, 8)
            b.Save(foto, System.Drawing.Imaging.ImageFormat.Jpeg)
        End Using
        SQLiteConnection.CreateFile(rilievo)
        Using con As New SQLiteConnection("Data Source=" & rilievo & ";Version=3")
            con.Open()
            For Each sql As String In {Table_Point.TableCreateSQL, Table_GPSCoordinate.TableCreateSQL, Table_GPSBackup.TableCreateSQL}
                Using cmd As SQLiteCommand = con.CreateCommand
                    cmd.CommandText = sql
                    cmd.ExecuteNonQuery()
                End Using
            Next
            Dim punto As New Table_Point.ContentValues
            punto.LoadDefaults(1L)
            punto.Name = "Q100" : punto.GPSID = "g1" : punto.East = 600000 : punto.North = 5000000 : punto.Height = 100
            Table_Point.AddPoint(punto, con)
        End Using

        ' il pulsante Cube.A due volte: file, Avanti, OK alle caratteristiche dei punti, Esci dall'elenco delle foto
        Dim punti As CubeDoc.CubePuntoTopo() = Nothing
        ConRito(Sub(f)
                    Clic(f, "RibbonButtonCubeA")
                    Clic(f, "RibbonButtonCubeA")
                    punti = PuntiVivi()
                End Sub,
                Function(d)
                    Select Case d.Name
                        Case "FrmImpCubeA"
                            d.Controls.Find("txt_file", True).Cast(Of TextBox).First.Text = rilievo
                            Pulsante(d, "btnAvanti").PerformClick()
                        Case "frm_caratteristichePuntiGPS"
                            Pulsante(d, "btn_ok").PerformClick()
                        Case "frmGeoTif"
                            Pulsante(d, "btnAnnulla").PerformClick()
                        Case "frm_TabellaPuntiComuni"
                            Pulsante(d, "btnAvanti").PerformClick()
                        Case Else
                            Return False
                    End Select
                    Return True
                End Function)
        SQLiteConnection.ClearAllPools()
        Directory.Delete(progetto, True)

        Assert.Equal({"Q100", "Q100(2)"}, punti.Select(Function(p) p.Nome).ToArray())
        Assert.Equal({2, 1}, {CInt(punti(1).idLibretto), CInt(punti(1).idStaz)})
        Assert.Equal(foto, punti(1).Risorsa)
    End Sub

End Class

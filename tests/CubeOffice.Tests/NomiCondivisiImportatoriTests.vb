Imports System.Data.SQLite
Imports System.IO
Imports System.Linq
Imports Xunit

' Altri importatori con nomi già nel lavoro: il lavoro Pregeo dall'archivio e la proposta di
' aggiornamento danno al punto nuovo il numero di doppione invece di fermarsi sull'eccezione; Annulla nella
' tabella dei punti comuni dopo Cube.A toglie col libretto anche i suoi punti.
Public Class NomiCondivisiImportatoriTests

    Private Shared Function PuntiVivi() As CubeDoc.CubePuntoTopo()
        Return Documento().GetPuntiTopo().ListOfPoints.Where(Function(p) p.Nome <> "").ToArray()
    End Function

    Private Shared Sub Esegui(ByVal con As SQLiteConnection, ByVal sql As String, ParamArray valori() As Object)
        Using cmd As SQLiteCommand = con.CreateCommand
            cmd.CommandText = sql
            For i As Integer = 0 To valori.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, valori(i))
            Next
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ' Archivio di Pregeo (arch\arch2.db) con i lavori GPS LAV1, LAV2...: per ognuno i punti (nome, X, Y, Z), il primo
    ' la base e gli altri misurati da essa; importati uno dopo l'altro, alla tabella "Media tutti i punti comuni",
    ' poi Avanti. Restituisce i punti del lavoro; tabella dice se la tabella si è aperta.
    Private Shared Function LavoriPregeo(ByVal lavori As Object()()(), ByRef tabella As Boolean) As CubeDoc.CubePuntoTopo()
        Dim cartella As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "pregeo_" & Guid.NewGuid.ToString("N"), "arch")).Parent.FullName
        Dim archivio As String = Path.Combine(cartella, "arch", "arch2.db")
        SQLiteConnection.CreateFile(archivio)
        Using con As New SQLiteConnection("Data Source=" & archivio & ";Version=3")
            con.Open()
            Esegui(con, "CREATE TABLE Lavori (ID INTEGER PRIMARY KEY, Nome TEXT, Libretto TEXT);")
            Esegui(con, "CREATE TABLE Punti (IDLavoro INTEGER, Nome TEXT, X REAL, Y REAL, Z REAL, SqmX REAL, SqmY REAL, SqmZ REAL, Descrizione TEXT, Simbolo INTEGER);")
            Esegui(con, "CREATE TABLE Raster (IDLavoro INTEGER, NomeFile TEXT, ScalaX REAL, ScalaY REAL, OrigineX REAL, OrigineY REAL);")
            For l As Integer = 1 To lavori.Length
                Esegui(con, "INSERT INTO Lavori VALUES (@p0, @p1, @p2);", l, "LAV" & l, "1|" & CStr(lavori(l - 1)(0)(0)) & "|4462041.679,706717.974,4487419.12|0|" & vbCrLf &
                    String.Concat(lavori(l - 1).Skip(1).Select(Function(p) "2|" & CStr(p(0)) & "|10,5,-3|0.0001,0.0000,0.0000,0.0001,0.0000,0.0001|PDOP=1|0|pt|" & vbCrLf)))
                For Each p As Object() In lavori(l - 1)
                    Esegui(con, "INSERT INTO Punti VALUES (@p0, @p1, @p2, @p3, @p4, 0, 0, 0, 'pt', 1);", l, p(0), p(1), p(2), p(3))
                Next
            Next
        End Using
        SQLiteConnection.ClearAllPools()

        Dim chiave As String = Messaggio(657), prima As String = GetSetting(chiave, "pregeo", "dir", "")
        Dim lavoro As String = "", aperta As Boolean, punti As CubeDoc.CubePuntoTopo() = Nothing
        SaveSetting(chiave, "pregeo", "dir", cartella)
        Try
            ConRito(Sub(f)
                        For l As Integer = 1 To lavori.Length
                            lavoro = "LAV" & l
                            f.InviaComando(Messaggio(945), True)
                        Next
                        punti = PuntiVivi()
                    End Sub,
                    Function(d)
                        If d.Name = "frm_sceltaLavoro" Then
                            Dim l As ListBox = d.Controls.Find("lst_lavori", True).Cast(Of ListBox).First
                            l.SelectedIndex = l.Items.IndexOf(lavoro)
                            Pulsante(d, "btn_ok").PerformClick()
                        ElseIf d.Name = "frm_TabellaPuntiComuni" Then
                            aperta = True
                            CType(d.GetType.GetProperty("MediaTuttoMenuItem", Privato).GetValue(d, Nothing), ToolStripMenuItem).PerformClick()
                            Pulsante(d, "btnAvanti").PerformClick()
                        End If
                        Return d.Name = "frm_sceltaLavoro" OrElse d.Name = "frm_TabellaPuntiComuni"
                    End Function)
        Finally
            If prima = "" Then DeleteSetting(chiave, "pregeo", "dir") Else SaveSetting(chiave, "pregeo", "dir", prima)
            Directory.Delete(cartella, True)
        End Try
        tabella = aperta
        Return punti
    End Function

    ' Due lavori che misurano entrambi G1 (2 cm più a est nel secondo).
    <Fact>
    Public Sub LavoroPregeo_IlPuntoComuneVaAllaTabellaEdEUnito()
        Dim tabella As Boolean
        Dim punti As CubeDoc.CubePuntoTopo() = LavoriPregeo({
            New Object()() {New Object() {"BASE1", 1000, 2000, 100}, New Object() {"G1", 1010, 2005, 97}, New Object() {"G2", 981, 2015, 107}},
            New Object()() {New Object() {"BASE2", 1000, 2000, 100}, New Object() {"G1", 1010.02, 2005, 97}, New Object() {"G3", 982, 2015, 107}}}, tabella)

        Assert.True(tabella)
        ' G1 una volta sola, con la media; gli altri punti del secondo lavoro restano col loro nome
        Assert.Equal({"BASE1", "G1", "G2", "BASE2", "G3"}, punti.Select(Function(p) p.Nome).ToArray())
        Assert.Equal({1010.01, 2005, 97}, {Math.Round(punti(1).Pos.x, 3), punti(1).Pos.y, punti(1).Pos.z})
    End Sub

    ' Due lavori con la stessa base B7, 4 cm più a est, 2 cm più a sud e 2 cm più in alto nel secondo: la
    ' tabella unisce la base alla media delle due posizioni, non al valore geocentrico del libretto.
    <Fact>
    Public Sub LavoroPregeo_LaBaseComuneVaAllaMedia()
        Dim tabella As Boolean
        Dim punti As CubeDoc.CubePuntoTopo() = LavoriPregeo({
            New Object()() {New Object() {"B7", 1500, 2500, 50}, New Object() {"G2", 1510, 2505, 51}},
            New Object()() {New Object() {"B7", 1500.04, 2499.98, 50.02}, New Object() {"G3", 1490, 2515, 52}}}, tabella)

        Assert.True(tabella)
        Assert.Equal({"B7", "G2", "G3"}, punti.Select(Function(p) p.Nome).ToArray())
        Assert.Equal({1500.02, 2499.99, 50.01}, {Math.Round(punti(0).Pos.x, 3), Math.Round(punti(0).Pos.y, 3), Math.Round(punti(0).Pos.z, 3)})
    End Sub

    ' Il libretto Pregeo da stazione totale: la lettura a P1 con altezza del prisma 1.60 e codice "spigolo".
    <Fact>
    Public Sub LibrettoPregeoStazioneTotale_CodiceEAltezzaPrisma()
        Dim dat As String = Path.Combine(Path.GetTempPath(), "libretto_" & Guid.NewGuid.ToString("N") & ".dat")
        File.WriteAllText(dat, "1|S1|1.50|st|" & vbCrLf & "2|P1|100.0000|95.0000|50.000|1.60|spigolo|" & vbCrLf)
        Dim stazione As Object = Nothing
        ConRito(Sub(f)
                    Call New CubeOffice.InOutData().ImportaFileDat(dat, False, False)
                    Dim libretti As Array = CType(Globali.GetField("LibrettiMisure", Privato).GetValue(Nothing), Array)
                    Dim libretto As Object = libretti.GetValue(libretti.GetUpperBound(0))
                    stazione = CType(libretto.GetType.GetField("FieldBook").GetValue(libretto), Array).GetValue(1)
                End Sub)
        File.Delete(dat)

        Dim campo = Function(nome As String) CType(stazione.GetType.GetField(nome).GetValue(stazione), Array).GetValue(1)
        Assert.Equal("spigolo", CStr(campo("CodicePunto")))
        Assert.Equal(1.6, CDbl(campo("HpPunto")), 5)
    End Sub

    ' La proposta di aggiornamento (libretto 2) porta il punto 12*, che il libretto 1 ha già.
    <Fact>
    Public Sub PropostaAggiornamento_NomeDiUnAltroLibretto()
        Dim punti As CubeDoc.CubePuntoTopo() = Nothing
        ConRito(Sub(f)
                    Documento().GetPuntiTopo().AddNewPoint("12*").idLibretto = 1
                    Call New CubeOffice.InOutData().ImportaPropostaAgg("6|ESTRATTO DI MAPPA AGGIORNATO|" & vbCrLf & "8|12*|5000.5|1000.25|" & vbCrLf, 2)
                    punti = PuntiVivi()
                End Sub)

        Assert.Equal({"12*", "12*(2)"}, punti.Select(Function(p) p.Nome).ToArray())
        Assert.Equal({1000.25, 5000.5, 2}, {punti(1).Pos.x, punti(1).Pos.y, CDbl(punti(1).idLibretto)})
    End Sub

    ' La tabella ASCII "Q100,600005,5000005,99" due volte in un lavoro dove il libretto 1 ha già Q100: la
    ' seconda trova Q100(2) della prima e lo salta.
    <Fact>
    Public Sub TabellaAscii_NomeDiUnLibretto()
        Dim tabella As String = Path.Combine(Path.GetTempPath(), "tabella_" & Guid.NewGuid.ToString("N") & ".csv")
        File.WriteAllText(tabella, "Q100,600005,5000005,99" & vbCrLf)
        Dim punti As CubeDoc.CubePuntoTopo() = Nothing
        ConRito(Sub(f)
                    Documento().GetPuntiTopo().AddNewPoint("Q100").idLibretto = 1
                    f.InviaComando(Messaggio(1083), True)
                    f.InviaComando(Messaggio(1083), True)
                    punti = PuntiVivi()
                End Sub,
                Function(d)
                    If d.Name <> "FrmImpASCII_graf" Then Return False
                    d.Controls.Find("txt_file", True)(0).Text = tabella
                    d.Controls.Find("TxtSepASCII", True)(0).Text = ","
                    Pulsante(d, "btn_sel").PerformClick()
                    Return True
                End Function)
        File.Delete(tabella)

        Assert.Equal({"Q100", "Q100(2)"}, punti.Select(Function(p) p.Nome).ToArray())
        Assert.Equal({600005, 5000005, 99}, {punti(1).Pos.x, punti(1).Pos.y, punti(1).Pos.z})
    End Sub

    ' Lo stesso rilievo Cube.A due volte; alla tabella dei punti comuni Annulla e Sì: il libretto e il suo
    ' punto Q100(2) se ne vanno, resta il primo.
    <Fact>
    Public Sub CubeA_AnnullaNellaTabellaTogliePuntiELibretto()
        Dim rilievo As String = Path.Combine(Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "cubea_" & Guid.NewGuid.ToString("N"), "Data")).FullName, "rilievo.pd")
        SQLiteConnection.CreateFile(rilievo)
        Using con As New SQLiteConnection("Data Source=" & rilievo & ";Version=3")
            con.Open()
            For Each sql As String In {CubeADriver.Table_Point.TableCreateSQL, CubeADriver.Table_GPSCoordinate.TableCreateSQL, CubeADriver.Table_GPSBackup.TableCreateSQL}
                Esegui(con, sql)
            Next
            Esegui(con, "INSERT INTO Point (ID, Name, GPSID, East, North, Height, DeleteSign) VALUES (1, 'Q100', 'g1', 600000, 5000000, 100, 0);")
        End Using
        SQLiteConnection.ClearAllPools()

        ' il pulsante di ogni finestra: file e Avanti, OK alle caratteristiche dei punti, Annulla nella tabella
        Dim risposte As New Dictionary(Of String, String) From {{"FrmImpCubeA", "btnAvanti"}, {"frm_caratteristichePuntiGPS", "btn_ok"}, {"frm_TabellaPuntiComuni", "btnAnnulla"}}
        Dim punti As Integer, libretti As Integer
        ConRito(Sub(f)
                    Clic(f, "RibbonButtonCubeA")
                    Clic(f, "RibbonButtonCubeA")
                    punti = Documento().GetPuntiTopo().GetCount()
                    libretti = CType(Globali.GetField("LibrettiMisure", Privato).GetValue(Nothing), Array).GetUpperBound(0)
                End Sub,
                Function(d)
                    If d.Name = "FrmImpCubeA" Then d.Controls.Find("txt_file", True)(0).Text = rilievo
                    Dim nome As String = Nothing
                    If risposte.TryGetValue(d.Name, nome) Then
                        Pulsante(d, nome).PerformClick()
                        Return True
                    End If
                    ' la domanda di Annulla: Sì
                    Dim si As Button = d.Controls.OfType(Of Button).FirstOrDefault(Function(b) b.DialogResult = DialogResult.Yes)
                    If si IsNot Nothing Then si.PerformClick()
                    Return si IsNot Nothing
                End Function)
        Directory.Delete(Path.GetDirectoryName(Path.GetDirectoryName(rilievo)), True)

        Assert.Equal({1, 1}, {punti, libretti})
    End Sub

End Class

Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports CubeOffice
Imports Xunit

' Le finestre di Windows Forms sotto Mono non reggono test in parallelo che creano controlli:
' i test di questo assembly girano uno alla volta.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' Dialoghi e letture del programma scritti per i lavori che li chiamano: importazione ASCII
' (InOutData.ImportaASCII_SuGrafica), DTM da SRTM3 (CalcDTM.DTMdaSRTM3), anteprima EMP
' (rito.AnteprimaEMP), simulazione del volo del drone (rito.SimulaMissioneVolo) e lettura del
' file GeoGis (FrmImpGeoGis, "Importa GeoGis").
Public Class ProgramLogicTests

    ''' <summary>
    ''' Writes the lines with Encoding.Default to a temp file whose name is made unique by a GUID.
    ''' Every caller deletes it in its Finally block, so the temp folder does not grow across runs.
    ''' </summary>
    Private Shared Function FileTemp(ByVal righe As String()) As String
        Dim nome As String = Path.Combine(Path.GetTempPath(), "t12_" & Guid.NewGuid().ToString("N") & ".txt")
        File.WriteAllLines(nome, righe, System.Text.Encoding.Default)
        Return nome
    End Function

    ''' <summary>
    ''' Searches the whole control tree and takes the first match. A name that no longer exists
    ''' throws at index 0, so a renamed control fails the test here instead of later in an
    ''' assertion.
    ''' </summary>
    Private Shared Function Controllo(Of T As Control)(ByVal frm As Form, ByVal nome As String) As T
        Return CType(frm.Controls.Find(nome, True)(0), T)
    End Function

    <Fact>
    Public Sub ImportazioneASCII_DalDialogo()
        ' Rows in order: a header, a full row with comma decimals, an empty line, a row with only
        ' X and Y, and a row with no Y. Only P1 and P2 are expected to survive.
        Dim nome As String = FileTemp({"Nome;X;Y;Z;Descrizione;Codice", "P1;100,5;200,25;10;picchetto;PK", "", "P2;101;202", "solo;1"})
        Try
            Dim frm As New FrmImpASCII_graf
            ' The fields are filled in the Shown handler because ShowDialog blocks until the form
            ' closes. The test therefore relies on the btn_sel click ending the dialog; without
            ' that it would hang here.
            AddHandler frm.Shown, Sub()
                                      Controllo(Of TextBox)(frm, "txt_file").Text = nome
                                      Controllo(Of CheckBox)(frm, "CheckBoxIntestazione").Checked = True
                                      Controllo(Of Button)(frm, "btn_sel").PerformClick()
                                  End Sub
            frm.ShowDialog()
            Assert.False(frm.Annulla)
            Assert.Equal(0S, frm.Tipo)
            ' intestazione, riga vuota e riga senza Y saltate; gli array partono da 1
            Assert.Equal(2, frm.NomiP.GetUpperBound(0))
            Assert.Equal("P1", frm.NomiP(1))
            Assert.Equal(100.5, frm.Cx(1))
            Assert.Equal(200.25, frm.Cy(1))
            Assert.Equal(10.0, frm.Cz(1))
            Assert.Equal("picchetto", frm.Descr(1))
            Assert.Equal("PK", frm.CodeP(1))
            ' P2 gave only X and Y, so its Z defaults to 0 and its description to an empty string.
            Assert.Equal(0.0, frm.Cz(2))
            Assert.Equal("", frm.Descr(2))
            frm.Dispose()
        Finally
            File.Delete(nome)
        End Try
    End Sub

    <Fact>
    Public Sub ImportazioneASCII_SeparatoriEInversione()
        ' Tab-separated row with two tabs after the name and comma decimals. Its fields are A,
        ' 5,5, 4,25 and 1.
        Dim nome As String = FileTemp({"A" & vbTab & vbTab & "5,5" & vbTab & "4,25" & vbTab & "1"})
        Dim nome2 As String = FileTemp({"B,1.5,2.5"})
        Try
            Dim frm As New FrmImpASCII_graf
            ' più tabulazioni di seguito valgono una; con l'inversione la seconda colonna è la Y
            Assert.Equal(1, frm.LeggiFileASCII(nome, vbTab, True, False))
            Assert.Equal(4.25, frm.Cx(1))
            Assert.Equal(5.5, frm.Cy(1))
            Assert.Equal(1.0, frm.Cz(1))
            ' con la virgola come separatore i decimali sono col punto
            Assert.Equal(1, frm.LeggiFileASCII(nome2, ",", False, False))
            Assert.Equal(1.5, frm.Cx(1))
            Assert.Equal(2.5, frm.Cy(1))
            frm.Dispose()
        Finally
            File.Delete(nome)
            File.Delete(nome2)
        End Try
    End Sub

    <Fact>
    Public Sub SRTM3_NomeCellaEFileNellaCartellaTemporanea()
        ' The name has latitude with N/S and two digits, then longitude with E/W and three digits.
        ' Negative values give the southern and western letters, so -4, -60 becomes S04W060.
        Assert.Equal("N45E011.hgt", frm_dtm_srtm3.NomeFileSRTM3(45, 11))
        Assert.Equal("S04W060.hgt", frm_dtm_srtm3.NomeFileSRTM3(-4, -60))

        Dim cartella As String = Path.Combine(Path.GetTempPath(), "t12_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(cartella)
        Dim corto As String = Path.Combine(cartella, "corto.hgt")
        Dim giusto As String = Path.Combine(cartella, "scaricato.hgt")
        ' One file is 100 zero bytes. The other has exactly DimensioneFileHGT bytes, since New
        ' Byte(n - 1) allocates n elements.
        File.WriteAllBytes(corto, New Byte(99) {})
        File.WriteAllBytes(giusto, New Byte(CInt(frm_dtm_srtm3.DimensioneFileHGT) - 1) {})
        Try
            Dim frm As New frm_dtm_srtm3
            frm.LatStri = "45" : frm.LonStri = "11" : frm.DrasanexTempDir = cartella
            ' PreparaFileHGT returns an empty string on success and a message otherwise. The first
            ' call fails because the file is too short; the second fails because a step is zero
            ' even though the size is right. FileHGT stays empty after both failures.
            Assert.NotEqual("", frm.PreparaFileHGT(corto, 90, 90))
            Assert.NotEqual("", frm.PreparaFileHGT(giusto, 0, 90))
            Assert.Equal("", frm.FileHGT)
            ' With the right size and non-zero steps it succeeds. The cell file is named from
            ' LatStri and LonStri, placed in DrasanexTempDir, and the steps are stored as PassoX
            ' and PassoY.
            Assert.Equal("", frm.PreparaFileHGT(giusto, 30, 40))
            ' CaricaGrigliaSRTM apre ThpTempDir\FileHGT
            Assert.Equal("N45E011.hgt", frm.FileHGT)
            Assert.True(File.Exists(Path.Combine(cartella, "N45E011.hgt")))
            Assert.Equal(30.0F, frm.PassoX)
            Assert.Equal(40.0F, frm.PassoY)
            frm.Dispose()
        Finally
            ' The recursive delete removes both written files and the one prepared in the folder.
            Directory.Delete(cartella, True)
        End Try
    End Sub

    <Fact>
    Public Sub AnteprimaEMP_PuntiELinee()
        ' Type 8 rows are points, with field 2 as y and field 3 as x. Type 7 rows give a vertex
        ' count, the vertices, then trailing fields. The row with count 0 continues the previous
        ' outline, adding P2 to P3, P1.
        Dim nome As String = FileTemp({"8|P1|1000|2000|0|", "8|P2|1010|2000|0|", "8|P3|1010|2010|0|",
                                       "7|3|P1|P2|P3|NC|",
                                       "7|2|P3|P1|VC|M|A+|0|",
                                       "7|0|P2|NC|"})
        Try
            Dim frm As New frmAnteEDM
            frm.FileEMP = nome
            ' btn_chiudi is clicked as soon as the form is shown. The assertions therefore rely on
            ' the file already being parsed by then.
            AddHandler frm.Shown, Sub() Controllo(Of Button)(frm, "btn_chiudi").PerformClick()
            frm.ShowDialog()
            Assert.Equal(3, frm.Punti.Count)
            ' campo 3 = x, campo 2 = y, come nell'importazione
            Assert.Equal(2000.0, frm.Punti("P1").x)
            Assert.Equal(1000.0, frm.Punti("P1").y)
            Assert.Equal(2, frm.Linee.Count)
            Assert.Equal({"P1", "P2", "P3"}, frm.Linee(0).ToArray)
            ' contorno: codice, madre e nome dopo i punti; la riga con 0 vertici lo continua
            Assert.Equal({"P3", "P1", "P2"}, frm.Linee(1).ToArray)
            frm.Dispose()
        Finally
            File.Delete(nome)
        End Try
    End Sub

    <Fact>
    Public Sub Drone_LunghezzaEPosizioneSulPercorso()
        ' decollo verticale di 100, poi 300 verso est e 400 verso nord in quota
        Dim v(4) As CubeDoc.Types.co3d
        ' Index 0 is unused and vertices 1 to 4 form the path. The legs measure 100 up, 300 east
        ' and 400 north, so the total is 800.
        v(1).z = 0 : v(2).z = 100
        v(3).x = 300 : v(3).z = 100
        v(4).x = 300 : v(4).y = 400 : v(4).z = 100
        Assert.Equal(800.0, frm_drone.LunghezzaPercorso(v, 4), 6)

        Dim pos As CubeDoc.Types.co3d, az As Double
        ' At distance 50 the drone is halfway up the vertical leg, so z is 50.
        frm_drone.PosizioneSulPercorso(v, 4, 50, pos, az)
        Assert.Equal(50.0, pos.z, 6)
        ' Distance 250 is 100 of climb plus 150 along the east leg, giving x = 150 at height 100.
        ' The azimuth of π/2 for an eastward heading shows it is measured from the y axis toward
        ' x.
        frm_drone.PosizioneSulPercorso(v, 4, 250, pos, az)
        Assert.Equal(150.0, pos.x, 6)
        Assert.Equal(0.0, pos.y, 6)
        Assert.Equal(100.0, pos.z, 6)
        Assert.Equal(Math.PI / 2, az, 6)
        ' oltre la fine resta sull'ultimo vertice, diretto a nord
        frm_drone.PosizioneSulPercorso(v, 4, 10000, pos, az)
        Assert.Equal(300.0, pos.x, 6)
        Assert.Equal(400.0, pos.y, 6)
        Assert.Equal(0.0, az, 6)
    End Sub

    ''' <summary>
    ''' BinaryWriter.Write(Char) encodes with the writer's encoding, UTF-8 by default. The Int16
    ''' count equals the byte count only for ASCII text, which is all these tests write.
    ''' </summary>
    Private Shared Sub StringaGeoGis(ByVal w As BinaryWriter, ByVal s As String)
        ' Int16 lunghezza compreso il NUL finale, poi i caratteri (come ScriveStringaGeoGis)
        s &= vbNullChar
        w.Write(CShort(s.Length))
        For Each c As Char In s
            w.Write(c)
        Next
    End Sub

    <Fact>
    Public Sub ImportazioneGeoGis_LibrettoGPSConSchede()
        Dim nome As String = Path.Combine(Path.GetTempPath(), "t12_" & Guid.NewGuid().ToString("N") & ".gps")
        Using w As New BinaryWriter(File.Create(nome))
            ' testata: elementi, versione, ingombro, simboli, layer, disegni
            w.Write(2) : w.Write(15001)
            For i As Integer = 1 To 6 : w.Write(CDbl(i)) : Next
            w.Write(1S) : StringaGeoGis(w, "croce")
            w.Write(1S) : StringaGeoGis(w, "GPS")
            w.Write(0S)
            ' simbolo con blocco esteso (strumento 10 con le letture d'inclinazione)
            w.Write(2S) : w.Write(100.0) : w.Write(200.0) : w.Write(10.0)
            w.Write(4S) : w.Write(10S)
            ' The 2.0 and 0.1 here become the asserted antenna height of 1.9. The nine 1.0 values
            ' fill the inclination readings of the extended block.
            w.Write(45.1) : w.Write(9.2) : w.Write(150.0) : w.Write(2.0) : w.Write(0.1) : w.Write(CByte(1))
            For i As Integer = 1 To 9 : w.Write(1.0) : Next
            ' Mode 4 is the value that later reads back as "FIXED".
            w.Write(4S) : w.Write(12) : w.Write(30)
            ' The base name goes to gpsBase. Only the part of "RTCM3|MP1" before the bar is
            ' expected in gpsRTCM.
            StringaGeoGis(w, "2024-03-12 10:15:00") : StringaGeoGis(w, "2024-03-12 10:15:30") : StringaGeoGis(w, "B1") : StringaGeoGis(w, "RTCM3|MP1")
            w.Write(1.0) : w.Write(2.0) : w.Write(3.0)
            w.Write(2300S) : w.Write(100.5) : w.Write(2300S) : w.Write(130.5)
            ' These are the six covariance terms in the file order xx, yy, zz, xy, xz, yz, so
            ' 0.001 is xx and 0.006 is yz.
            For i As Integer = 1 To 6 : w.Write(CDbl(i) / 1000) : Next
            w.Write(0.01) : w.Write(0.02) : w.Write(0.03)
            w.Write(3S) : w.Write(1500) : w.Write(5S) : w.Write(1S) : w.Write(0S)
            StringaGeoGis(w, "P1") : StringaGeoGis(w, "PICCH")
            w.Write(1S) : StringaGeoGis(w, "Rilievo") : w.Write(2S)
            ' Two question and answer pairs. The empty answer for "Stato" is expected back as a
            ' single space in Risposta.
            StringaGeoGis(w, "Uso") : StringaGeoGis(w, "agricolo") : StringaGeoGis(w, "Stato") : StringaGeoGis(w, "")
            ' simbolo semplice senza base
            w.Write(2S) : w.Write(110.0) : w.Write(190.0) : w.Write(11.0)
            w.Write(1S) : w.Write(1.3) : w.Write(45.2) : w.Write(9.3) : w.Write(151.0) : w.Write(2.0) : StringaGeoGis(w, "t")
            w.Write(1.0) : w.Write(1.0) : w.Write(0.0)
            w.Write(2301S) : w.Write(1.0) : w.Write(2301S) : w.Write(2.0) : w.Write(0.1) : w.Write(0.2) : w.Write(0.3)
            w.Write(1S) : w.Write(1000) : w.Write(0S) : w.Write(1S) : w.Write(0S)
            StringaGeoGis(w, "P2") : StringaGeoGis(w, "") : w.Write(0S)
        End Using
        Try
            Dim frm As New FrmImpGeoGis
            Controllo(Of TextBox)(frm, "txt_file").Text = nome
            ' come btnAvanti dopo le caratteristiche dei punti
            GetType(FrmImpGeoGis).GetMethod("CaricaFileGeoGis", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(frm, Nothing)
            Dim Globali As Type = GetType(FrmImpGeoGis).Assembly.GetType("CubeOffice.var_global")
            Dim Libretti As Object = Globali.GetField("LibrettiMisure").GetValue(Nothing)
            ' The import appends its logbook, so the last element of LibrettiMisure is the one
            ' built from this file. The later member accesses are late-bound.
            Dim Lb As Object = Libretti(Libretti.GetUpperBound(0))
            Assert.Equal(Path.GetFileName(nome), Lb.Titolo)
            ' una stazione per base: B1 e NoBase
            Assert.Equal(2, Lb.PuntiGPS.GetUpperBound(0))
            Dim St As Object = Lb.PuntiGPS(1)
            Assert.Equal("B1", St.gpsBase)
            Assert.Equal("RTCM3", St.gpsRTCM)
            Assert.Equal("P1", St.gpsNomiP(1))
            Assert.Equal("PICCH", St.gpsCodeP(1))
            Assert.Equal(100.0, St.gpsCoord(1).x)
            Assert.Equal(45.1, St.gpsCoordg(1).Lat)
            ' altezza dell'antenna meno il centro di fase; modo 4 = fisso
            Assert.Equal(1.9, CDbl(St.gpsHantenna(1)), 6)
            Assert.Equal("FIXED", St.gpsStatus(1))
            ' nel file xx,yy,zz,xy,xz,yz; nel libretto nell'ordine del programma xx,xy,xz,yy,yz,zz
            Assert.Equal("0.001000,0.004000,0.005000,0.002000,0.006000,0.003000", St.gpsMat(1))
            ' The date is taken from the start timestamp, while the end time comes from the second
            ' timestamp.
            Assert.Equal("2024-03-12", St.gpsDataInizio)
            Assert.Equal("10:15:30", St.gpsOraFine)
            Assert.Equal("NoBase", Lb.PuntiGPS(2).gpsBase)
            Assert.Equal("P2", Lb.PuntiGPS(2).gpsNomiP(1))
            ' la scheda del punto: titoli e risposte separati da "|"
            Dim Schede As Object = Assembly.GetAssembly(GetType(FrmImpGeoGis)).GetType("CubeOffice.var_globalGPS").GetField("GPSDataBase").GetValue(Nothing)
            ' The point's form is expected as the last entry of GPSDataBase, with titles and
            ' answers joined by "|".
            Dim Scheda As Object = Schede(Schede.GetUpperBound(0))
            Assert.Equal("Uso|Stato", Scheda.Titolo)
            Assert.Equal("agricolo| ", Scheda.Risposta)
            Assert.Equal(1, Scheda.IndBase)
            frm.Dispose()
        Finally
            File.Delete(nome)
        End Try
    End Sub

End Class

Imports System.IO
Imports System.Linq
Imports Xunit

' I lavori sulle immagini raster sotto Mono, dal programma come li usa l'utente: il lavoro
' salvato che si riapre, il ribaltamento, l'annulla del ritaglio, la georeferenziazione baricentrica,
' l'esportazione riaperta, le proprietà; poi il GeoTIFF delle foto Cube-a (l'indice .inx della R2Plus in
' una cartella con maiuscole è provato in PercorsiImportazioniTests).
' rito è l'istanza predefinita, non mostrata; i comandi raster sono dell'edizione manager (DaManager).
Public Class RasterSottoMonoTests

    Friend Shared Function Cartella(ByVal ParamArray sotto As String()) As String
        Dim c As String = Path.Combine({Path.GetTempPath(), "Raster_" & Guid.NewGuid.ToString("N")}.Concat(sotto).ToArray())
        Directory.CreateDirectory(c)
        Return c
    End Function

    ' un'immagine a due metà (sinistra rossa, destra blu, l'angolo in basso a destra semitrasparente: il PNG
    ' ha il canale alfa) come raster del lavoro, in (x, y) a scala 1
    Friend Shared Function NuovoRaster(ByVal nomeFile As String, ByVal x As Double, ByVal y As Double) As CubeDoc.Types.RasterImage
        Dim b As New Bitmap(40, 20)
        Using g As Graphics = Graphics.FromImage(b)
            g.Clear(Color.Blue)
            g.FillRectangle(Brushes.Red, 0, 0, 20, 20)
        End Using
        b.SetPixel(39, 19, Color.FromArgb(100, Color.Blue))
        b.Save(nomeFile, If(nomeFile.EndsWith(".jpg"), Imaging.ImageFormat.Jpeg, Imaging.ImageFormat.Png))
        Dim r As CubeDoc.Types.RasterImage = Documento().GetEntRaster().AddNewEntRaster()
        r.Bmp = b : r.FileRaster = nomeFile : r.Layer = 1
        r.FattScalaX = 1 : r.FattScalaY = 1
        r.Origine.x = x : r.Origine.y = y
        Return r
    End Function

    Private Shared Sub Ridisegna(ByVal f As CubeOffice.rito)
        GetType(CubeOffice.rito).GetMethod("RigeneraGrafica", Privato).Invoke(f, {False})
    End Sub

    ' i comandi dati come dal ribbon e dalla riga di comando, con l'edizione manager
    Friend Shared Sub Comandi(ByVal f As CubeOffice.rito, ByVal comando As Integer, ByVal ParamArray righe As String())
        DaManager(Sub()
                      f.InviaComando(Messaggio(comando), True)
                      For Each r As String In righe
                          f.InviaComando(r, False)
                      Next
                  End Sub)
    End Sub

    ' Le finestre non attese: nei messaggi il primo pulsante (Sì) per usare il file di georeferenziazione,
    ' altrimenti l'ultimo (No: non salva la trasformazione; OK), le altre si chiudono; i testi si tengono.
    Friend Shared Function Rispondi(ByVal testi As List(Of String), ByVal d As Form) As Boolean?
        testi.Add(d.GetType.Name & ": " & d.Text)
        Dim pulsanti As List(Of Button) = d.Controls.OfType(Of Button).ToList()
        If pulsanti.Count = 0 Then d.Close() : Return True
        If d.Text = Messaggio(1704) Then pulsanti.First().PerformClick() Else pulsanti.Last().PerformClick()
        Return True
    End Function

    <Fact>
    Public Sub LavoroConDueRaster_SiRiapreEDisegna()
        Dim c As String = Cartella()
        Dim nomeFile As String = Path.Combine(c, "lavoro.thp")
        Dim testi As New List(Of String)
        ConRito(Sub(f)
                    NuovoRaster(Path.Combine(c, "alfa.png"), 0, 0)
                    NuovoRaster(Path.Combine(c, "foto.jpg"), 100, 0)
                    GetType(CubeOffice.rito).GetMethod("SalvaLavoro", Privato).Invoke(f, {nomeFile, False, 1S})
                    Documento().GetEntRaster().DeleteAllEntRasterAfterIndex(0)
                    GetType(CubeOffice.rito).GetMethod("ApriFileRecente", Privato).Invoke(f, {nomeFile})
                    Ridisegna(f)
                    ' il mouse sul primo raster cerca l'immagine sotto il puntatore
                    GetType(CubeOffice.rito).GetMethod("IndiceImmagine", Privato).Invoke(f, {1.0F, 1.0F})
                End Sub, Function(d) Rispondi(testi, d))

        Assert.Empty(testi)
        Dim raster As CubeDoc.CubeEntRaster = Documento().GetEntRaster()
        Assert.Equal({"alfa.png", "foto.jpg"}, Enumerable.Range(1, raster.GetCount()).Select(Function(i) Path.GetFileName(raster.EntRasterByIndex(i).FileRaster)).ToArray())
        Assert.All(Enumerable.Range(1, 2), Sub(i) Assert.Equal(40, raster.EntRasterByIndex(i).Bmp.Width))
    End Sub

    <Fact>
    Public Sub Ribalta_UnRasterGiaDisegnato()
        Dim r As CubeDoc.Types.RasterImage = Nothing
        ConRito(Sub(f)
                    r = NuovoRaster(Path.Combine(Cartella(), "a.png"), 0, 0)
                    Ridisegna(f)
                    Comandi(f, 1276, "10,10")
                End Sub, Function(d) False)

        Assert.Equal(Color.Blue.ToArgb(), r.Bmp.GetPixel(0, 0).ToArgb())
    End Sub

    ' ogni ritaglio tiene la sua immagine per l'annulla: annullati due ritagli torna l'immagine intera
    <Fact>
    Public Sub AnnullaDueRitagli_RiportaLImmagineIntera()
        Dim r As CubeDoc.Types.RasterImage = Nothing
        ConRito(Sub(f)
                    r = NuovoRaster(Path.Combine(Cartella(), "a.png"), 0, 0)
                    Comandi(f, 900, "5,5", "2,2", "30,15")
                    Comandi(f, 900, "5,5", "4,4", "20,10")
                    Clic(f, "RibbonButtonUndo")
                    Clic(f, "RibbonButtonUndo")
                End Sub, Function(d) False)

        r = Documento().GetEntRaster().EntRasterByIndex(1)
        Assert.Equal({40, 20}, {r.Bmp.Width, r.Bmp.Height})
    End Sub

    ' quattro punti dell'immagine e i loro punti reali (scala 2, spostamento 5000, 6000), in italiano e in
    ' inglese (la scheda Baricentrica col suo testo della lingua)
    <Fact>
    Public Sub GeoreferenziaBaricentrica_PortaIPuntiDoveVanno()
        Dim testi As New List(Of String)
        ' un annullamento lasciato acceso da un altro dialogo non ferma il calcolo
        Globali.GetField("Annulla").SetValue(Nothing, True)
        TestiLinguaTests.InDueLingue(Sub(f)
                                         Dim r As CubeDoc.Types.RasterImage = NuovoRaster(Path.Combine(Cartella(), "a.png"), 0, 0)
                                         Comandi(f, 1262, "10,10", "100", "0,0", "5000,6000", "40,0", "5080,6000", "40,20", "5080,6040", "0,20", "5000,6040", Messaggio(1733))
                                         Assert.Equal({5000.0, 6000.0, 2.0}, {Math.Round(r.Origine.x, 6), Math.Round(r.Origine.y, 6), Math.Round(r.FattScalaX, 6)})
                                     End Sub, Function(d)
                                                  If d.GetType.Name <> "frm_trasf_coord" Then Return Rispondi(testi, d)
                                                  ' i pulsanti rispondono a finestra mostrata
                                                  If Not d.Visible Then Return Nothing
                                                  Pulsante(d, "BtnRisolviGeoBaric").PerformClick()
                                                  Pulsante(d, "BtnGeoref").PerformClick()
                                                  Return True
                                              End Function)
    End Sub

    ' la georeferenziazione veloce fermata (Sì alla domanda) lascia al raster la sua immagine
    <Fact>
    Public Sub GeoreferenziaVeloceFermata_IlRasterTieneLImmagine()
        Dim testi As New List(Of String)
        Dim r As CubeDoc.Types.RasterImage = Nothing
        Dim larghezza As Integer
        ConRito(Sub(f)
                    r = NuovoRaster(Path.Combine(Cartella(), "a.png"), 0, 0)
                    Comandi(f, 1262, "10,10", "100", "0,0", "5000,6000", "40,0", "5080,6000", "40,20", "5080,6040", "0,20", "5000,6040", Messaggio(1733))
                End Sub, Function(d)
                             If d.Text = Messaggio(2290) Then d.Controls.OfType(Of Button).First().PerformClick() : Return True
                             If d.GetType.Name <> "frm_trasf_coord" Then Return Rispondi(testi, d)
                             If Not d.Visible Then Return Nothing
                             d.GetType.GetProperty("GeorefFast").SetValue(d, True, Nothing)
                             Pulsante(d, "BtnRisolviGeoBaric").PerformClick()
                             ' nessuna domanda di salvare; lo stop arriva alla prima riga che fa avanzare la barra
                             d.GetType.GetField("TrasfSalvata", Privato).SetValue(d, True)
                             d.BeginInvoke(Sub() Pulsante(d, "BtnInterrompi").PerformClick())
                             Pulsante(d, "BtnGeoref").PerformClick()
                             larghezza = r.Bmp.Width
                             Return False
                         End Function)

        Assert.Equal(40, larghezza)
    End Sub

    ' la baricentrica dei punti reali girati di mezzo giro: la rotazione mostrata è mezzo giro
    <Fact>
    Public Sub BaricentricaMezzoGiro_RotazioneDiMezzoGiro()
        Dim testi As New List(Of String)
        Dim rotazione As String = ""
        ConRito(Sub(f)
                    NuovoRaster(Path.Combine(Cartella(), "a.png"), 0, 0)
                    Comandi(f, 1262, "10,10", "100", "0,0", "5040,6020", "40,0", "5000,6020", "40,20", "5000,6000", "0,20", "5040,6000", Messaggio(1733))
                End Sub, Function(d)
                             If d.GetType.Name <> "frm_trasf_coord" Then Return Rispondi(testi, d)
                             If Not d.Visible Then Return Nothing
                             Pulsante(d, "BtnRisolviGeoBaric").PerformClick()
                             rotazione = d.Controls.Find("LblRotaz", True)(0).Text
                             Return False
                         End Function)

        Assert.Equal(CDbl(Globali.GetMethod("RadToUAng").Invoke(Nothing, {Math.PI})), Math.Abs(Val(rotazione)), 3)
    End Sub

    ' la polinomiale di 2° grado ponderata: sei punti spostati di 5000, 6000, il primo di peso 2; il termine
    ' noto a1 resta lo spostamento
    <Fact>
    Public Sub PolinomialePonderata_TermineNotoDelloSpostamento()
        Dim testi As New List(Of String)
        Dim a1 As String = ""
        ConRito(Sub(f)
                    NuovoRaster(Path.Combine(Cartella(), "a.png"), 0, 0)
                    Comandi(f, 1262, "10,10", "100", "0,0", "5000,6000", "40,0", "5040,6000", "40,20", "5040,6020", "0,20", "5000,6020", "20,10", "5020,6010", "10,2", "5010,6002")
                    CType(GetType(CubeOffice.rito).GetField("PesiPti", Privato).GetValue(f), Single())(1) = 2
                    DaManager(Sub() f.InviaComando(Messaggio(1733), False))
                End Sub, Function(d)
                             If d.GetType.Name <> "frm_trasf_coord" Then Return Rispondi(testi, d)
                             If Not d.Visible Then Return Nothing
                             CType(d.Controls.Find("OpPondBaric", True)(0), CheckBox).Checked = True
                             CType(d.Controls.Find("TabTrasf", True)(0), TabControl).SelectedTab = CType(d.Controls.Find("TabPoli", True)(0), TabPage)
                             Pulsante(d, "BtnCalcPoli").PerformClick()
                             a1 = CStr(CType(d.Controls.Find("ListCoefPoli", True)(0), ListBox).Items(0))
                             Return False
                         End Function)

        Assert.Equal(5000.0, Math.Round(Val(a1.Split("="c)(1)), 3))
    End Sub

    ' cancellare una trasformazione salvata quando nessuna è stata salvata: un avviso, il dialogo resta
    <Fact>
    Public Sub CancellaTrasformazione_SenzaSalvate_Avvisa()
        Dim testi As New List(Of String)
        Dim cancellato As Boolean
        ConRito(Sub(f)
                    NuovoRaster(Path.Combine(Cartella(), "a.png"), 0, 0)
                    Comandi(f, 1262, "10,10", "100", "0,0", "5000,6000", "40,0", "5080,6000", Messaggio(1733))
                End Sub, Function(d)
                             ' Sì alla domanda se cancellare
                             If d.Text = Messaggio(2276) Then d.Controls.OfType(Of Button).First().PerformClick() : Return True
                             If d.GetType.Name <> "frm_trasf_coord" Then Return Rispondi(testi, d)
                             If Not d.Visible Then Return Nothing
                             CType(d.GetType.GetProperty("BtnCancTrasf", Privato).GetValue(d, Nothing), ToolStripButton).PerformClick()
                             cancellato = True
                             Return False
                         End Function)

        Assert.True(cancellato)
    End Sub

    <Fact>
    Public Sub RasterEsportato_SiRiapreAgliStessiAngoli()
        Dim esportato As String = Path.Combine(Cartella(), "esportato.bmp")
        Dim testi As New List(Of String)
        ConRito(Sub(f)
                    Dim r As CubeDoc.Types.RasterImage = NuovoRaster(Path.Combine(Cartella(), "a.png"), 1000, 2000)
                    r.FattScalaX = 0.25 : r.FattScalaY = 0.5
                    Comandi(f, 872, "1005,2005")
                    Comandi(f, 868, "0,0")
                End Sub, Function(d)
                             If d.GetType.Name = "DialogForm" Then Return ScegliFile(d, esportato)
                             Return Rispondi(testi, d)
                         End Function)

        Dim riaperto As CubeDoc.Types.RasterImage = Documento().GetEntRaster().EntRasterByIndex(2)
        Assert.Equal({1000.0, 2000.0, 0.25, 0.5}, {riaperto.Origine.x, riaperto.Origine.y, riaperto.FattScalaX, riaperto.FattScalaY})
    End Sub

    <Fact>
    Public Sub ProprietaRaster_MostraICampiEApplica()
        Dim r As CubeDoc.Types.RasterImage = Nothing
        Dim visibile As Boolean
        ConRito(Sub(f)
                    r = NuovoRaster(Path.Combine(Cartella(), "a.png"), 0, 0)
                    Comandi(f, 887, "5,5")
                End Sub, Function(d)
                             If d.GetType.Name <> "frm_OpCalc" Then Return False
                             If Not d.Visible Then Return Nothing
                             Dim x As Control = d.Controls.Find("txt_ras_orig_x", True)(0)
                             visibile = x.Visible
                             x.Text = "1000"
                             Pulsante(d, "btn_sel").PerformClick()
                             Return True
                         End Function)

        Assert.True(visibile)
        Assert.Equal(1000.0, r.Origine.x)
    End Sub

    ' la foto 400x300 del punto a 45.5 N 9.25 E (Est, Nord dati solo in coordinate cartografiche, RadioButtonC)
    ' passa per la finestra GeoTIFF a scala 0.1 col punto al centro: dà quel che listgeo legge del GeoTIFF
    Private Shared Function ListgeoDellaFoto(ByVal foto As String, ByVal coordinate As String, ByVal est As Double(), ByVal nord As Double()) As String
        Using b As New Bitmap(400, 300)
            b.Save(foto, Imaging.ImageFormat.Jpeg)
        End Using
        ConRito(Sub(f)
                    Using g As New CubeOffice.frmGeoTif
                        g.lst_listaFoto.Items.Add(foto)
                        If est IsNot Nothing Then g.Est = est : g.Nord = nord
                        g.Latitudine = {45.5} : g.Longitudine = {9.25}
                        g.ShowDialog()
                    End Using
                End Sub, Function(d)
                             If d.GetType.Name <> "frmGeoTif" Then Return False
                             If Not d.Visible Then Return Nothing
                             CType(d.Controls.Find(coordinate, True)(0), RadioButton).Checked = True
                             CType(d.Controls.Find("RadioButtonCentro", True)(0), RadioButton).Checked = True
                             d.Controls.Find("ComboBoxCS", True)(0).Text = "None"
                             d.Controls.Find("TextBoxScala", True)(0).Text = "0.10"
                             Pulsante(d, "btnAvanti").PerformClick()
                             Pulsante(d, "btnAnnulla").PerformClick()
                             Return True
                         End Function)

        Dim p As New Process With {.StartInfo = New ProcessStartInfo("listgeo", """" & Path.ChangeExtension(foto, "tif") & """") With {.UseShellExecute = False, .RedirectStandardOutput = True}}
        p.Start()
        Dim uscita As String = p.StandardOutput.ReadToEnd()
        p.WaitForExit()
        Return uscita
    End Function

    ' la foto di un punto Cube-a (in una cartella con maiuscole) diventa un GeoTIFF che listgeo legge,
    ' con l'angolo alto a sinistra a mezza foto dal punto (400x300 pixel a 0.1 m)
    <Fact>
    Public Sub FotoCubeA_DiventaGeoTiff()
        Dim uscita As String = ListgeoDellaFoto(Path.Combine(Cartella("Rilievo", "Photos"), "G1.jpg"), "RadioButtonC", {519500.25}, {5039000.5})
        Assert.Matches("519480\.25\s+5039015\.5\s", uscita)
    End Sub

    ' in coordinate geografiche ogni asse ha il suo pixel in gradi: a 45.5 N 0.1 m sono (su WGS84, a mano)
    ' 1.2794585e-6 gradi di longitudine e 8.9975352e-7 di latitudine, e l'angolo alto a sinistra sta a mezza
    ' foto dal punto
    <Fact>
    Public Sub FotoCubeAGeografica_PixelInGradiPerAsse()
        Dim uscita As String = ListgeoDellaFoto(Path.Combine(Cartella(), "G2.jpg"), "RadioButtonG", Nothing, Nothing)
        Assert.Matches("9\.24974411\s+45\.50013496\s", uscita)
        Assert.Matches("1\.279459e-06\s+8\.99754e-07\s", uscita)
    End Sub

    ' lo snap al punto finale col mouse su un raster e nessuna entità sotto: l'angolo più vicino
    ' dell'immagine; lo snap al punto medio, acceso anch'esso, non prende l'immagine per un'entità
    <Fact>
    Public Sub SnapSulRaster_AngoloPiuVicino()
        Dim testi As New List(Of String)
        Dim args As Object() = Nothing
        ConRito(Sub(f)
                    NuovoRaster(Path.Combine(Cartella(), "alfa.png"), 0, 0)
                    Ridisegna(f)
                    Dim osnap As Boolean() = CType(GetType(CubeOffice.rito).GetField("Osnap", Privato).GetValue(f), Boolean())
                    Array.Clear(osnap, 0, osnap.Length)
                    osnap(1) = True : osnap(3) = True
                    Dim schermo As Func(Of String, Integer) = Function(asse) CInt(GetType(CubeOffice.rito).GetMethod("RealToScreen" & asse, Privato).Invoke(f, {3.0}))
                    args = {0, 0, New CubeDoc.Types.co3d, 0S, False, New Point(schermo("X"), schermo("Y"))}
                    GetType(CubeOffice.rito).GetMethods(Privato).Single(Function(m) m.Name = "CoordByOsnap" AndAlso m.GetParameters().Length = 6).Invoke(f, args)
                End Sub, Function(d) Rispondi(testi, d))

        Assert.Empty(testi)
        Assert.Equal(1S, CShort(args(3)))
        Dim punto As CubeDoc.Types.co3d = CType(args(2), CubeDoc.Types.co3d)
        Assert.Equal({0.0, 0.0}, {punto.x, punto.y})
    End Sub

End Class

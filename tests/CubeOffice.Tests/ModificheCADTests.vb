Imports System.IO
Imports System.Linq
Imports Xunit

' Modifiche CAD dalla riga comando, come le scrive l'utente: le entità si disegnano con coordinate
' scritte e si rileggono dal documento. rito non si mostra: il controllo di attivazione non parte.
' Un messaggio modale inatteso si chiude da un Timer, e il test lo segnala.
Public Class ModificheCADTests

    Private Shared Function Entita() As CubeDoc.CubeEntDisPianta
        Return Documento().GetEntDisPianta()
    End Function

    Private Shared Function Vertici(ByVal ent As CubeDoc.Types.Disegno) As String
        Return String.Join(" ", Enumerable.Range(1, ent.Num).Select(Function(i) ent.Vertex(i).x & "," & ent.Vertex(i).y))
    End Function

    ' un comando (pulsante) seguito dall'input scritto sulla riga comando; ogni modale si chiude
    Private Shared Sub Comando(ByVal f As CubeOffice.rito, ByVal cmd As Integer, ParamArray righe() As String)
        Dim modale As String = Nothing
        Dim t As New Timer With {.Interval = 200}
        AddHandler t.Tick, Sub()
                               For Each d As Form In Application.OpenForms.Cast(Of Form).ToList()
                                   ' solo i modali di questo thread: quelli di altri test non si toccano
                                   If d.Modal AndAlso Not d.InvokeRequired Then modale = d.Text : d.Close()
                               Next
                           End Sub
        t.Start()
        Try
            f.InviaComando(Messaggio(cmd), True)
            For Each r As String In righe
                f.InviaComando(r, False)
            Next
        Finally
            t.Dispose()
        End Try
        Assert.True(modale Is Nothing, "messaggio inatteso: " & modale)
    End Sub

    Private Shared Function NuovoRito() As CubeOffice.rito
        DatiInstallati("initfile.lst")
        Dim f As New CubeOffice.rito
        ' la vista 0..100 (zoom finestra): le entità si scelgono con le coordinate scritte
        Comando(f, 1089, "0,0", "100,100")
        Return f
    End Function

    ' un'entità disegnata con il comando linea o polilinea sui punti scritti, poi esci; dà il suo indice
    Private Shared Function Disegna(ByVal f As CubeOffice.rito, ByVal cmd As Integer, ParamArray punti() As String) As Integer
        Comando(f, cmd, punti.Concat({Messaggio(825)}).ToArray())
        Return Entita().GetCount()
    End Function

    ' due linee disegnate sui punti scritti; dà l'indice della prima
    Private Shared Function DueLinee(ByVal f As CubeOffice.rito, ByVal prima() As String, ByVal seconda() As String) As Integer
        Dim primo As Integer = Disegna(f, 24, prima)
        Disegna(f, 24, seconda)
        Return primo
    End Function

    <Fact>
    Public Sub VerticiPolilinea_InserisciRimuoviUnisci()
        Using f As CubeOffice.rito = NuovoRito()
            Dim primo As Integer = Disegna(f, 25, "10,10", "20,10", "20,20", "30,20")
            Disegna(f, 25, "40,20", "50,20", "50,30")
            Dim poli As CubeDoc.Types.Disegno = Entita().EntDisPiantaByIndex(primo)
            ' insvertice: il nuovo vertice, poi il lato 20,10-20,20 dove va
            Comando(f, 1189, "22,15", "20,16")
            Assert.Equal("10,10 20,10 22,15 20,20 30,20", Vertici(poli))
            ' rimvertice: la polilinea, poi il vertice: due volte
            Comando(f, 1192, "15,10", "22,15", "15,10", "20,20")
            Assert.Equal("10,10 20,10 30,20", Vertici(poli))
            ' giunzione all'inizio della seconda: una polilinea con tutti i vertici in ordine
            Comando(f, 1204, "15,10", "45,20", Messaggio(1067))
            Assert.Equal("10,10 20,10 30,20 40,20 50,20 50,30", Vertici(poli))
        End Using
    End Sub

    <Fact>
    Public Sub Taglia_PolilineaTieneLaParteOltreIlContorno()
        Using f As CubeOffice.rito = NuovoRito()
            Dim primo As Integer = Disegna(f, 25, "10,40", "20,40", "20,50", "30,50", "30,60")
            Disegna(f, 24, "25,35", "25,65")
            ' il contorno, poi la polilinea dal lato del suo inizio: resta la parte dopo l'incrocio
            Comando(f, 1113, "25,38", "15,40")
            Assert.Equal("25,50 30,50 30,60", Vertici(Entita().EntDisPiantaByIndex(primo)))
        End Using
    End Sub

    <Fact>
    Public Sub Spezza_SecondoPezzoNuovaEntita()
        Using f As CubeOffice.rito = NuovoRito()
            Dim primo As Integer = DueLinee(f, {"60,60", "70,60"}, {"10,80", "30,80"})
            ' la linea 10,80-30,80 spezzata a 13 e 17; la prima resta com'era
            Comando(f, 1115, "20,80", "13,80", "17,80")
            Assert.Equal(primo + 2, Entita().GetCount())
            Assert.Equal("60,60 70,60", Vertici(Entita().EntDisPiantaByIndex(primo)))
            Assert.Equal("10,80 13,80", Vertici(Entita().EntDisPiantaByIndex(primo + 1)))
            Assert.Equal("17,80 30,80", Vertici(Entita().EntDisPiantaByIndex(primo + 2)))
            Assert.Equal(CubeDoc.Types.EntityTypeEnum.Line, Entita().EntDisPiantaByIndex(primo + 2).Tipo)
        End Using
    End Sub

    <Fact>
    Public Sub EstendiECopiaProp_ConfermaDopoLaSelezione()
        Using f As CubeOffice.rito = NuovoRito()
            Dim primo As Integer = DueLinee(f, {"90,10", "90,90"}, {"60,50", "70,50"})
            Dim limite As CubeDoc.Types.Disegno = Entita().EntDisPiantaByIndex(primo)
            Dim linea As CubeDoc.Types.Disegno = Entita().EntDisPiantaByIndex(primo + 1)
            ' estendi: il contorno, la linea, conferma
            Comando(f, 1114, "90,30", "65,50", Messaggio(601))
            Assert.Equal("60,50 90,50", Vertici(linea))
            ' copiaprop: l'entità di origine, quella di destinazione, conferma
            Dim strade As Integer = Documento().GetLayers().AddNewLayerAndGetIndex("Strade")
            limite.Colore = 3 : limite.Layer = CShort(strade) : limite.TipoLin = 2 : limite.Spessore = 4
            Comando(f, 1120, "90,70", "75,50", Messaggio(601))
            Assert.Equal({3, strade, 2, 4}, {CInt(linea.Colore), CInt(linea.Layer), CInt(linea.TipoLin), CInt(linea.Spessore)})
        End Using
    End Sub

    <Fact>
    Public Sub CerchioTangente_RaggioScritto()
        Using f As CubeOffice.rito = NuovoRito()
            Dim primo As Integer = DueLinee(f, {"50,40", "50,90"}, {"20,30", "45,30"})
            ' le due linee, poi il raggio 10: il cerchio si disegna subito
            Comando(f, 1233, "50,70", "30,30", "10")
            Assert.Equal(primo + 2, Entita().GetCount())
            Dim cerchio As CubeDoc.Types.Disegno = Entita().EntDisPiantaByIndex(primo + 2)
            Assert.Equal(CubeDoc.Types.EntityTypeEnum.Circle, cerchio.Tipo)
            Assert.Equal(40.0, cerchio.Vertex(1).x, 6)
            Assert.Equal(40.0, cerchio.Vertex(1).y, 6)
            Assert.Equal(10.0, cerchio.Vertex(2).x, 6)
        End Using
    End Sub

    ' quota dal DEM (ModoQuota 3): il punto scritto prende la quota interpolata nella sua cella; qui un
    ' DEM di 2 x 2 celle da 10 sul piano z = x
    <Fact>
    Public Sub Linea_QuotaDalDEM()
        Dim dem As New CubeDoc.Types.DEM With {.Nome = "piano", .Layer = 1, .NColonne = 2, .NRighe = 2, .magliaX = 10, .magliaY = 10, .quotaMAX = 20, .Caricato = True}
        ReDim dem.quotaM(3, 3)
        For c As Integer = 1 To 3
            For r As Integer = 1 To 3
                dem.quotaM(c, r) = (c - 1) * 10
            Next
        Next
        Dim campo As System.Reflection.FieldInfo = Globali.GetField("ThpDEM", Privato)
        Dim salvato As Object = campo.GetValue(Nothing)
        Try
            Using f As CubeOffice.rito = NuovoRito()
                campo.SetValue(Nothing, New CubeDoc.Types.DEM() {Nothing, dem})
                GetType(CubeOffice.rito).GetField("ModoQuota", Privato).SetValue(f, 3S)
                Dim linea As CubeDoc.Types.Disegno = Entita().EntDisPiantaByIndex(Disegna(f, 24, "7,2", "13,18"))
                Assert.Equal(7.0, linea.Vertex(1).z, 3)
                Assert.Equal(13.0, linea.Vertex(2).z, 3)
            End Using
        Finally
            campo.SetValue(Nothing, salvato)
        End Try
    End Sub

    ' le proprietà di due sezioni su layer diversi, col colore del layer: OK le lascia col colore del layer
    <Fact>
    Public Sub Proprieta_SezioniSuLayerDiversiColoreDaLayer()
        Using f As CubeOffice.rito = NuovoRito()
            Dim sezioni As New List(Of CubeDoc.Types.Disegno)
            For Each layer As Integer In {1, Documento().GetLayers().AddNewLayerAndGetIndex("Strade")}
                Dim sezione As CubeDoc.Types.Disegno = Entita().AddNewEntityOfType(CubeDoc.Types.EntityTypeEnum.CrossSection)
                ReDim sezione.Vertex(3)
                sezione.Layer = CShort(layer) : sezione.Colore = -1 : sezione.Sel = True
                sezioni.Add(sezione)
            Next
            Using proprieta As New CubeOffice.frm_prop
                proprieta.Show()
                Pulsante(proprieta, "btn_sel").PerformClick()
            End Using
            Assert.Equal({-1, -1}, sezioni.Select(Function(s) CInt(s.Colore)).ToArray())
        End Using
    End Sub

    ' offset di una polilinea quasi lungo +y, il lato scelto a sinistra di entrambi gli estremi: la copia va a sinistra
    <Fact>
    Public Sub Offset_PolilineaVersoYLatoSinistro()
        Using f As CubeOffice.rito = NuovoRito()
            Dim primo As Integer = Disegna(f, 25, "50,20", "52,60")
            ' offset: la distanza 5, la polilinea, poi il lato
            Comando(f, 803, "5", "51,40", "30,40")
            Assert.Equal(primo + 1, Entita().GetCount())
            Dim copia As CubeDoc.Types.Disegno = Entita().EntDisPiantaByIndex(primo + 1)
            Assert.True(copia.Vertex(1).x < 50 AndAlso copia.Vertex(2).x < 52, "copia a destra: " & Vertici(copia))
        End Using
    End Sub

    ' il menu di selezione: Annulla selezione toglie la selezione, Inverti selezione la rovescia
    <Fact>
    Public Sub MenuSelezione_AnnullaEInverti()
        Using f As CubeOffice.rito = NuovoRito()
            Dim primo As Integer = DueLinee(f, {"10,10", "20,10"}, {"10,30", "20,30"})
            Dim prima As CubeDoc.Types.Disegno = Entita().EntDisPiantaByIndex(primo)
            Dim seconda As CubeDoc.Types.Disegno = Entita().EntDisPiantaByIndex(primo + 1)
            Dim voce = Function(nome As String) CType(GetType(CubeOffice.rito).GetProperty(nome, Privato).GetValue(f, Nothing), ToolStripMenuItem)
            prima.Sel = True
            voce("InvertiSelezioneToolStripMenuItem").PerformClick()
            Assert.Equal({False, True}, {prima.Sel, seconda.Sel})
            voce("AnnullaSelezioneToolStripMenuItem").PerformClick()
            Assert.Equal({False, False}, {prima.Sel, seconda.Sel})
        End Using
    End Sub

    ' rimvertice sul penultimo vertice di una polilinea chiusa: resta chiusa, col vertice di chiusura
    <Fact>
    Public Sub RimuoviVertice_PenultimoDiPolilineaChiusa()
        Using f As CubeOffice.rito = NuovoRito()
            ' polilinea chiusa col comando chiudi
            Comando(f, 25, "10,10", "20,10", "20,20", "10,20", Messaggio(828))
            Dim poli As CubeDoc.Types.Disegno = Entita().EntDisPiantaByIndex(Entita().GetCount())
            Assert.Equal("10,10 20,10 20,20 10,20 10,10", Vertici(poli))
            Comando(f, 1192, "15,10", "10,20")
            Assert.Equal("10,10 20,10 20,20 10,10", Vertici(poli))
            Assert.Equal(1S, poli.Flag)
        End Using
    End Sub

    ' la tabella dei punti annullata al secondo punto del raggio: il cerchio tangente resta al passo, non
    ' prende l'origine come punto (raggio 40,40-0,0); il punto scritto dopo dà il raggio 10. La tabella
    ' vuole il rito dell'avvio.
    <Fact>
    Public Sub CerchioTangente_TabellaAnnullataRestaAlPasso()
        DatiInstallati("initfile.lst")
        ConRito(Sub(f)
                    Comando(f, 1089, "0,0", "100,100")
                    Dim primo As Integer = DueLinee(f, {"50,40", "50,90"}, {"20,30", "45,30"})
                    Comando(f, 1233, "50,70", "30,30", "40,40")
                    ' la tabella si chiude da un Timer: è l'annullamento
                    Dim t As New Timer With {.Interval = 200}
                    AddHandler t.Tick, Sub() Application.OpenForms.OfType(Of CubeOffice.frm_sel_pto).ToList().ForEach(Sub(d) d.Close())
                    t.Start()
                    Try
                        f.InviaComando(Messaggio(1070), False)
                    Finally
                        t.Dispose()
                    End Try
                    Assert.Equal(primo + 1, Entita().GetCount())
                    f.InviaComando("50,40", False)
                    Assert.Equal(primo + 2, Entita().GetCount())
                    Assert.Equal(10.0, Entita().EntDisPiantaByIndex(primo + 2).Vertex(2).x, 6)
                End Sub)
    End Sub

    ' le proprietà di un punto su cui arriva una linea, con la quota nell'etichetta: le nuove coordinate
    ' spostano anche la linea e l'etichetta resta quella del punto
    <Fact>
    Public Sub ProprietaPunto_NuoveCoordinate_SpostanoLaLinea()
        Dim linea As CubeDoc.Types.Disegno = Nothing, punto As CubeDoc.CubePuntoTopo = Nothing
        Dim etichetta As String = "[nome]" & vbCrLf & "[quota]"
        Programma.ConRito(Sub(f)
                              linea = Entita().EntDisPiantaByIndex(Disegna(f, 24, "10,10", "30,10"))
                              punto = Documento().GetPuntiTopo().AddNewPoint("Q1")
                              punto.Pos = New CubeDoc.Types.co3d(10, 10, 0)
                              punto.Layer = 1 : punto.Etichetta = etichetta : punto.Sel = True
                              Globali.GetField("Annulla").SetValue(Nothing, False)
                              f.InviaComando(Messaggio(1248), True)
                          End Sub, Function(d)
                                       If d.Name <> "frm_propPto" Then Return False
                                       d.Controls.Find("txt_coord_x", True)(0).Text = "15"
                                       Pulsante(d, "btn_sel").PerformClick()
                                       Return True
                                   End Function)
        Assert.Equal(15.0, punto.Pos.x, 3)
        Assert.Equal(15.0, linea.Vertex(1).x, 3)
        Assert.Equal(etichetta, punto.Etichetta)
    End Sub

    ' il punto a metà dell'arco memorizzato: centro, raggio, direzione iniziale e ampiezza (in senso orario)
    Private Shared Function MezzoArco(ByVal arco As CubeDoc.Types.Disegno) As String
        Dim a As Double = arco.Vertex(2).y + arco.Vertex(2).z / 2 + Math.PI / 2
        Return Math.Round(arco.Vertex(1).x + arco.Vertex(2).x * Math.Sin(a), 3) & "," & Math.Round(arco.Vertex(1).y + arco.Vertex(2).x * Math.Cos(a), 3)
    End Function

    ' arco per tre punti scelti in senso antiorario (destra, alto, sinistra): passa per il punto di mezzo
    <Fact>
    Public Sub Arco3Punti_AntiorarioPassaPerIlSecondo()
        Using f As CubeOffice.rito = NuovoRito()
            Comando(f, 26, "60,50", "50,60", "40,50")
            Assert.Equal("50,60", MezzoArco(Entita().EntDisPiantaByIndex(Entita().GetCount())))
        End Using
    End Sub

    ' arco da inizio e fine col punto di mezzo al posto del raggio, in senso antiorario: passa per quel punto
    <Fact>
    Public Sub ArcoInizioFine_PuntoDiMezzoAntiorario()
        Using f As CubeOffice.rito = NuovoRito()
            Comando(f, 1239, "60,50", "40,50", "50,60")
            Assert.Equal("50,60", MezzoArco(Entita().EntDisPiantaByIndex(Entita().GetCount())))
        End Using
    End Sub

End Class

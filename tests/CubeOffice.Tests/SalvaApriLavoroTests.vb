Imports System.IO
Imports System.Linq
Imports System.Reflection
Imports Xunit

' Un lavoro salvato si riapre uguale (SalvaLavoro del programma, poi ApriFileRecente, che legge il file
' con ApriFileLavoro come il menu dei lavori recenti); la cancellazione di una linea annullata la riporta
' com'era; un contorno tiene tutti i suoi vertici dopo l'inserimento e la rimozione di un punto.
' rito non si mostra: il controllo di attivazione non parte. Un timer chiude ogni finestra modale
' (messaggi di errore del lettore o dell'annulla) e ne tiene il testo, così il test non si blocca.
Public Class SalvaApriLavoroTests

    ' esegue azione mentre un timer chiude le finestre modali che si aprono (messaggi di errore del lettore o
    ' dell'annulla) e ne tiene i testi: nessuna doveva aprirsi
    Private Shared Sub SenzaModali(ByVal azione As Action)
        Dim testi As New List(Of String)
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               For Each d As Form In Application.OpenForms.Cast(Of Form).ToList()
                                   If d.Modal Then
                                       testi.Add(d.Text & ": " & String.Join(" ", d.Controls.Cast(Of Control).Select(Function(c) c.Text)))
                                       d.Close()
                                   End If
                               Next
                           End Sub
        t.Start()
        Try
            azione()
        Finally
            t.Stop()
            t.Dispose()
        End Try
        Assert.Empty(testi)
    End Sub

    ' ApriFileRecente aggiorna i lavori recenti e ApriFileLavoro salva le impostazioni: si rimettono
    ' com'erano (l'oggetto è legato in ritardo, senza riferimento a System.Configuration)
    Private Shared Function Impostazioni() As Object
        Return GetType(CubeOffice.rito).Assembly.GetType("CubeOffice.My.MySettings").GetProperty("Default", Privato).GetValue(Nothing, Nothing)
    End Function

    Private Shared Function ValoriImpostazioni() As Dictionary(Of String, Object)
        Dim valori As New Dictionary(Of String, Object)
        For Each p As Object In Impostazioni().Properties
            valori(CStr(p.Name)) = Impostazioni().Item(CStr(p.Name))
        Next
        Return valori
    End Function

    Private Shared Sub RipristinaImpostazioni(ByVal valori As Dictionary(Of String, Object))
        Dim cambiate = valori.Where(Function(kv) Not Object.Equals(Impostazioni().Item(kv.Key), kv.Value)).ToList()
        For Each kv In cambiate
            Impostazioni().Item(kv.Key) = kv.Value
        Next
        If cambiate.Count > 0 Then Impostazioni().Save()
    End Sub

    ' salva il lavoro con SalvaLavoro, esegue nuovo (il lavoro cambiato come da un lavoro nuovo) e riapre il file
    ' con ApriFileRecente; nessuna finestra modale doveva aprirsi, e le impostazioni tornano valori
    Private Shared Sub SalvaERiapre(ByVal f As CubeOffice.rito, ByVal valori As Dictionary(Of String, Object), ByVal nuovo As Action)
        Dim nomeFile As String = Path.Combine(Path.GetTempPath(), "lavoro_" & Guid.NewGuid.ToString("N") & ".thp")
        SenzaModali(Sub()
                        Try
                            GetType(CubeOffice.rito).GetMethod("SalvaLavoro", Privato).Invoke(f, {nomeFile, False, 1S})
                            nuovo()
                            GetType(CubeOffice.rito).GetMethod("ApriFileRecente", Privato).Invoke(f, {nomeFile})
                        Finally
                            File.Delete(nomeFile)
                            File.Delete(Path.ChangeExtension(nomeFile, "tbk"))
                            RipristinaImpostazioni(valori)
                        End Try
                    End Sub)
    End Sub

    Private Shared Function NuovaLinea(ByVal ents As CubeDoc.CubeEntDisPianta, ByVal colore As Short, ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double) As CubeDoc.Types.Disegno
        Dim l As CubeDoc.Types.Disegno = ents.AddNewEntityOfType(CubeDoc.Types.EntityTypeEnum.Line)
        l.Colore = colore
        l.Layer = 1
        l.Flag = 0
        l.Num = 2
        l.Vertex(1) = New CubeDoc.Types.co3d(x1, y1, 0)
        l.Vertex(2) = New CubeDoc.Types.co3d(x2, y2, 1.5)
        Return l
    End Function

    Private Shared Function Descrivi(ByVal e As CubeDoc.Types.Disegno) As String
        Return String.Join(";", {e.Tipo.ToString, e.Colore.ToString, e.Layer.ToString, e.Flag.ToString, e.Num.ToString,
                                 String.Join(" ", e.Vertex.Select(Function(v) v.x & "," & v.y & "," & v.z))})
    End Function

    <Fact>
    Public Sub LavoroSalvato_SiRiapreUguale()
        Dim valori As Dictionary(Of String, Object) = ValoriImpostazioni()
        ConRito(Sub(f)
            Dim ents As CubeDoc.CubeEntDisPianta = Documento().GetEntDisPianta()
            Dim punti As CubeDoc.CubePuntiTopo = Documento().GetPuntiTopo()
            ents.DeleteAll()
            punti.DeleteAll()
            NuovaLinea(ents, 3, 0, 0, 10, 0)
            NuovaLinea(ents, 5, 0, 5, 10, 5.5)
            For i As Integer = 1 To 3
                Dim p As CubeDoc.CubePuntoTopo = punti.AddNewPoint()
                p.Nome = "P" & i
                p.Layer = 1
                p.Descrizione = "punto " & i
                p.Pos = New CubeDoc.Types.co3d(i, 2 * i + 0.25, 100 + i)
            Next
            Dim attesi As String() = Enumerable.Range(1, ents.GetCount()).Select(Function(i) Descrivi(ents.EntDisPiantaByIndex(i))).ToArray()

            ' lavoro nuovo, poi il file riaperto
            SalvaERiapre(f, valori, Sub()
                                        ents.DeleteAll()
                                        punti.DeleteAll()
                                    End Sub)

            ents = Documento().GetEntDisPianta()
            punti = Documento().GetPuntiTopo()
            Assert.Equal(attesi, Enumerable.Range(1, ents.GetCount()).Select(Function(i) Descrivi(ents.EntDisPiantaByIndex(i))).ToArray())
            Assert.Equal(3, punti.GetCount())
            For i As Integer = 1 To 3
                Dim p As CubeDoc.CubePuntoTopo = punti.PointByIndex(i)
                Assert.Equal({"P" & i, "pttImported", "punto " & i}, {p.Nome, p.Tipo.ToString, p.Descrizione})
                Assert.Equal({i, 2 * i + 0.25, 100 + i}, {p.Pos.x, p.Pos.y, p.Pos.z})
            Next
        End Sub)
    End Sub

    ' una fotografia GPS senza schede del database (come le porta l'import Cube-a) si riapre col lavoro
    <Fact>
    Public Sub FotoSenzaSchede_SiRiapreColLavoro()
        Dim valori As Dictionary(Of String, Object) = ValoriImpostazioni()
        Dim gps As Type = Globali.Assembly.GetType("CubeOffice.var_globalGPS")
        Dim foto As FieldInfo = gps.GetField("GPSPhoto", Privato)
        ConRito(Sub(f)
            Dim vuoto As Array = Array.CreateInstance(foto.FieldType.GetElementType(), 1)
            Dim una As Array = Array.CreateInstance(foto.FieldType.GetElementType(), 2)
            Dim ph As ValueType = CType(una.GetValue(1), ValueType)
            ph.GetType().GetField("Photo").SetValue(ph, "/foto/P1.jpg")
            una.SetValue(ph, 1)
            gps.GetField("GPSDataBase", Privato).SetValue(Nothing, Array.CreateInstance(gps.GetField("GPSDataBase", Privato).FieldType.GetElementType(), 1))
            foto.SetValue(Nothing, una)
            SalvaERiapre(f, valori, Sub() foto.SetValue(Nothing, vuoto))
            Dim riaperte As Array = CType(foto.GetValue(Nothing), Array)
            foto.SetValue(Nothing, vuoto)
            Assert.Equal(1, riaperte.GetUpperBound(0))
            Assert.Equal("/foto/P1.jpg", riaperte.GetValue(1).GetType().GetField("Photo").GetValue(riaperte.GetValue(1)))
        End Sub)
    End Sub

    ' il layer 1 "non stampare", salvato e riaperto, resta "non stampare"
    <Fact>
    Public Sub LayerNonStampabile_SiRiapreNonStampabile()
        Dim valori As Dictionary(Of String, Object) = ValoriImpostazioni()
        ConRito(Sub(f)
            Documento().GetLayers().LayerByIndex(1).no_print = True
            SalvaERiapre(f, valori, Sub() Documento().GetLayers().LayerByIndex(1).no_print = False)

            Dim nonStampare As Boolean = Documento().GetLayers().LayerByIndex(1).no_print
            Documento().GetLayers().LayerByIndex(1).no_print = False
            Assert.True(nonStampare)
        End Sub)
    End Sub

    <Fact>
    Public Sub LineaCancellata_AnnullaLaRiportaComEra()
        ConRito(Sub(f)
            Dim ents As CubeDoc.CubeEntDisPianta = Documento().GetEntDisPianta()
            ents.DeleteAll()
            NuovaLinea(ents, 3, 0, 0, 10, 0)
            Dim linea As CubeDoc.Types.Disegno = NuovaLinea(ents, -1, 0, 5, 10, 5.5)
            Dim attesa As String = Descrivi(linea)

            SenzaModali(Sub()
                            ' la linea selezionata, i pulsanti Cancella e Annulla del ribbon
                            linea.Sel = True
                            Clic(f, "RibbonButtonCanc")
                            Assert.Equal(CubeDoc.Types.EntityTypeEnum.Deleted, ents.EntDisPiantaByIndex(2).Tipo)
                            Clic(f, "RibbonButtonUndo")
                        End Sub)

            Assert.Equal(attesa, Descrivi(ents.EntDisPiantaByIndex(2)))
        End Sub)
    End Sub

    <Fact>
    Public Sub ContornoConPuntoInseritoERimosso_TieneTuttiIVertici()
        ConRito(Sub(f)
            Dim punti As CubeDoc.CubePuntiTopo = Documento().GetPuntiTopo()
            Dim contorni As CubeDoc.CubeContorni = Documento().GetContorni()
            punti.DeleteAll()
            Dim posizioni(,) As Double = {{1, 2}, {3, 4.25}, {5, 6}, {8, 2}}
            For i As Integer = 0 To 3
                Dim p As CubeDoc.CubePuntoTopo = punti.AddNewPoint()
                p.Nome = "P" & (i + 1)
                p.Layer = 1
                p.Pos = New CubeDoc.Types.co3d(posizioni(i, 0), posizioni(i, 1), 0)
            Next
            ' il contorno P1-P2-P3, come lo legge ApriFileLavoro
            Dim c As CubeDoc.Contorno = contorni.AddNewContorno()
            c.Nome = "C1"
            c.Tipo = 1
            c.layer = 1
            c.NumV = 3
            c.Qualita = ""
            c.StriPunti = "P1|P2|P3|"
            ReDim c.vertex(3)
            ReDim c.ColTl(3)
            For i As Integer = 1 To 3
                c.vertex(i) = punti.PointByIndex(i).Pos
            Next
            Dim indice As Integer = contorni.GetCount()

            ' i comandi dei contorni sono dell'edizione Cubemanager
            SenzaModali(Sub() DaManager(Sub()
                                            ' pulsante "inserisci punto": il punto P4, poi il primo tratto (P1-P2)
                                            Clic(f, "RibbonButtonInserPtoCont")
                                            f.InviaComando("8,2", False)
                                            f.InviaComando("2,3.125", False)
                                            Assert.Equal("P1|P4|P2|P3|", contorni.ContornoByIndex(indice).StriPunti)
                                            Assert.Equal(4, CInt(contorni.ContornoByIndex(indice).NumV))
                                            ' pulsante "elimina punto": il punto P2, poi il contorno
                                            Clic(f, "RibbonButtonElimPtoCont")
                                            f.InviaComando("3,4.25", False)
                                            f.InviaComando("4,5.125", False)
                                        End Sub))

            Assert.Equal("P1|P4|P3|", contorni.ContornoByIndex(indice).StriPunti)
            Assert.Equal(3, CInt(contorni.ContornoByIndex(indice).NumV))
        End Sub)
    End Sub

    ' annullata l'aggiunta di un layer dalla tabella dei layer, il layer corrente di prima (l'ultimo) resta
    ' quello corrente
    <Fact>
    Public Sub LayerAggiuntoAnnullato_TieneIlLayerCorrente()
        Dim prima, dopo, corrente As Integer
        ConRito(Sub(f)
                    Dim layers As CubeDoc.CubeLayers = Documento().GetLayers()
                    layers.AddNewLayer("SECONDO")
                    prima = layers.GetCount()
                    Globali.GetField("LayerActive").SetValue(Nothing, CShort(prima))
                    f.InviaComando(Messaggio(1096), True)
                    Clic(f, "RibbonButtonUndo")
                    dopo = Documento().GetLayers().GetCount()
                    corrente = CShort(Globali.GetField("LayerActive").GetValue(Nothing))
                End Sub, Function(d)
                             If d.GetType.Name <> "frm_layer" Then Return False
                             If Not d.Visible Then Return Nothing
                             Pulsante(d, "btn_new").PerformClick()
                             Pulsante(d, "BtnClose").PerformClick()
                             Return True
                         End Function)

        Assert.Equal(prima, dopo)
        Assert.Equal(prima, corrente)
    End Sub

End Class

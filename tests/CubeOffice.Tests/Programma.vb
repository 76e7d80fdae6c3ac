Imports System.IO
Imports System.Linq
Imports System.Reflection
Imports Xunit

' Il programma come lo usano i test: rito è l'istanza predefinita (My.Forms.rito, MainForm di My.Application),
' nuova come all'avvio e non mostrata (il controllo di attivazione non parte); messaggi, lavoro attivo e
' pulsanti del ribbon si raggiungono per riflessione. Un timer risponde alle finestre modali; passati 20 s
' le chiude tutte, così nessun test resta appeso.
Friend Module Programma

    Public Const Privato As BindingFlags = BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic

    Public ReadOnly Globali As Type = GetType(CubeOffice.rito).Assembly.GetType("CubeOffice.var_global")

    ' il file della cartella dei dati che "001_CubeOffice/start.sh --dati" installa
    Public Sub DatiInstallati(ByVal nome As String)
        Dim dati As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "/Obsato/Cube-link/" & nome
        Assert.True(File.Exists(dati), "dati non installati: 001_CubeOffice/start.sh --dati")
    End Sub

    Public Function Messaggio(ByVal id As Integer) As String
        Return CStr(GetType(CubeOffice.rito).Assembly.GetType("CubeOffice.MsgLoader").GetMethod("GetMsg").Invoke(Nothing, New Object() {id}))
    End Function

    Public Function Documento() As CubeDoc.CubeDocument
        Return CType(Globali.GetMethod("getActiveDocument").Invoke(Nothing, Nothing), CubeDoc.CubeDocument)
    End Function

    ' il clic su un pulsante del ribbon
    Public Sub Clic(ByVal f As CubeOffice.rito, ByVal nome As String)
        Dim pulsante As Object = GetType(CubeOffice.rito).GetProperty(nome, Privato).GetValue(f, Nothing)
        pulsante.GetType.GetMethod("EseguiClick", Privato).Invoke(pulsante, Nothing)
    End Sub

    Public Function Pulsante(ByVal c As Control, ByVal nome As String) As Button
        Return c.Controls.Find(nome, True).OfType(Of Button).FirstOrDefault()
    End Function

    ' Il dialogo dei file di Mono: il nome nella sua casella, poi Apri/Salva.
    Public Function ScegliFile(ByVal d As Form, ByVal nomeFile As String) As Boolean
        Dim dialogo As FileDialog = TryCast(d.GetType.GetField("owner", Privato)?.GetValue(d), FileDialog)
        If dialogo Is Nothing Then Return False
        CType(GetType(FileDialog).GetField("fileNameComboBox", Privato).GetValue(dialogo), ComboBox).Text = nomeFile
        CType(GetType(FileDialog).GetField("openSaveButton", Privato).GetValue(dialogo), Button).PerformClick()
        Return True
    End Function

    ' Una nuova istanza predefinita di rito, come all'avvio: una fatta da un test precedente può avere
    ' perso la cartella temporanea (le cartelle sono condivise in var_global). TogliRito la toglie di nuovo.
    Public Function NuovoRitoPredefinito() As CubeOffice.rito
        TogliRito()
        Return CType(RitoPredefinito().GetValue(Moduli(), Nothing), CubeOffice.rito)
    End Function

    Public Sub TogliRito()
        RitoPredefinito().SetValue(Moduli(), Nothing, Nothing)
    End Sub

    Private Function Moduli() As Object
        Return GetType(CubeOffice.rito).Assembly.GetType("CubeOffice.My.MyProject").GetProperty("Forms", Privato).GetValue(Nothing, Nothing)
    End Function

    Private Function RitoPredefinito() As PropertyInfo
        Return Moduli().GetType.GetProperty("rito", Privato)
    End Function

    ' Esegue azione sul rito dell'avvio, tolto di nuovo alla fine.
    Public Sub ConRito(ByVal azione As Action(Of CubeOffice.rito))
        Try
            Using f As CubeOffice.rito = NuovoRitoPredefinito()
                azione(f)
            End Using
        Finally
            TogliRito()
        End Try
    End Sub

    ' Esegue azione sul rito dell'avvio; risposta(form) tratta una finestra modale e dice se l'ha trattata
    ' (Nothing: non ancora); le altre vanno ad altrimenti, o si chiudono. Ogni finestra si tratta una volta,
    ' fuori dal Tick. Passati 20 s ogni finestra modale si annulla: sotto Mono Close non chiude una finestra
    ' modale disabilitata (sotto un'altra), DialogResult sì.
    Public Sub ConRito(ByVal azione As Action(Of CubeOffice.rito), ByVal risposta As Func(Of Form, Boolean?), Optional ByVal altrimenti As Action(Of Form) = Nothing)
        DatiInstallati("initfile.lst")
        Dim trattate As New HashSet(Of Form)
        Dim scadenza As Date = Now.AddSeconds(20)
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               For Each d As Form In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Modal).ToList()
                                   If Now > scadenza Then d.DialogResult = DialogResult.Cancel : Continue For
                                   If Not trattate.Add(d) Then Continue For
                                   d.BeginInvoke(Sub()
                                                     Dim r As Boolean? = risposta(d)
                                                     If Not r.HasValue Then
                                                         trattate.Remove(d)
                                                     ElseIf Not r.Value Then
                                                         If altrimenti IsNot Nothing Then altrimenti(d) Else If d.Visible Then d.Close()
                                                     End If
                                                 End Sub)
                               Next
                           End Sub
        Try
            ConRito(Sub(f)
                        t.Start()
                        azione(f)
                    End Sub)
        Finally
            t.Stop()
            t.Dispose()
        End Try
    End Sub

    ' azione con l'edizione Cubemanager, per i suoi comandi; a rito già costruito la cartella dei dati resta
    ' quella dell'edizione installata
    Public Sub DaManager(ByVal azione As Action)
        Dim edizione As CubeDoc.ModuleAppID.appIDEnum = CubeDoc.ModuleAppID.appID
        CubeDoc.ModuleAppID.appID = CubeDoc.ModuleAppID.appIDEnum.Cubemanager
        Try
            azione()
        Finally
            CubeDoc.ModuleAppID.appID = edizione
        End Try
    End Sub

End Module

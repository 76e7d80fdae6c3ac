Imports System.IO
Imports System.Windows.Forms
Imports ActivationCube
Imports Xunit

' Il controllo all'avvio (rito Timeraativazione_Tick) chiede l'attivazione con FrmAttivazioneLink.
' Nessun test contiene o digita un numero di attivazione valido.
Public Class AttivazioneTests
    Implements IDisposable

    ''' <summary>
    ''' Each test gets its own folder, because xUnit builds a new instance of the class for every
    ''' test and Dispose removes it.
    ''' </summary>
    Private ReadOnly Cartella As String = Path.Combine(Path.GetTempPath(), "attiv" & Guid.NewGuid().ToString("N"))
    Private ReadOnly Cubetxt As String

    Public Sub New()
        Directory.CreateDirectory(Cartella)
        ' The name depends on the process bitness: a 64-bit run uses "WCubeNumeri.cub", a 32-bit
        ' run uses "WCubeNumeri32.cub".
        Cubetxt = Path.Combine(Cartella, "WCubeNumeri" & IIf(Environment.Is64BitProcess, "", "32") & ".cub")
        ' The lambda adds the trailing separator, so the tests can join the folder with a bare
        ' file name.
        Obsolete_FolderSetter_ActivationCube.FolderSetter.setExternalGetDataFolder(Function() Cartella & Path.DirectorySeparatorChar)
        ' Each message comes back as its id in brackets, so assertions can check which message was
        ' used, for example id 458 gives "(458)".
        Obsolete_MsgLoader_ActivationCube.MsgLoader.setExternalGetMsg(Function(id) "(" & id & ")")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(Cartella, True)
    End Sub

    <Fact>
    Public Sub ComponeDomanda_DaIlCodiceDiRichiestaDelVolume()
        Dim Domanda As String = "", Risposta As String = ""
        globalVariables.ComponeDomanda(Domanda, Risposta)
        Assert.Matches("^[A-J]{8}$", Domanda)
        ' "AAAAAAAA" sarebbe il numero di serie 0: nessun volume letto
        Assert.NotEqual("AAAAAAAA", Domanda)
        Assert.Equal(8, Len(Risposta))
    End Sub

    <Fact>
    Public Sub NumeroErrato_RifiutatoLaFinestraRestaENonScriveNulla()
        Dim Domanda As String = "", Risposta As String = ""
        globalVariables.ComponeDomanda(Domanda, Risposta)
        Dim FR As New FrmAttivazioneLink
        Dim titoloMessaggio As String = Nothing
        ' PerformClick runs synchronously, and any modal window it opens blocks the test until
        ' that window closes. That window's message loop still fires this Windows Forms timer,
        ' which closes every form other than FR.
        Dim chiudiMessaggio As New Timer With {.Interval = 100}
        AddHandler chiudiMessaggio.Tick, Sub()
                                             ' ToList takes a snapshot first, because closing a
                                             ' form changes OpenForms while it is being
                                             ' enumerated.
                                             Dim aperti = Application.OpenForms.Cast(Of Form).Where(Function(f) f IsNot FR).ToList()
                                             For Each f In aperti
                                                 titoloMessaggio = f.Text
                                                 f.Close()
                                             Next
                                         End Sub
        FR.Show()
        Assert.Equal(Domanda, FR.Controls("TxtDomanda").Text)
        ' un numero di attivazione ha 8 caratteri fra 0-9 e A-Z: con il trattino non puo' essere giusto
        FR.Controls("TxtNumero").Text = "1234-567"
        ' The timer runs only around the click, so it cannot close windows the test opens
        ' afterwards.
        chiudiMessaggio.Start()
        CType(FR.Controls("btnAvanti"), Button).PerformClick()
        chiudiMessaggio.Stop()

        Assert.Equal("(458)", titoloMessaggio)
        Assert.True(FR.Visible)
        ' A rejected number does not clear Annulla, so a caller still treats the outcome as not
        ' activated.
        Assert.True(FR.Annulla)
        Assert.False(File.Exists(Cubetxt))
        FR.Close()
    End Sub

    <Fact>
    Public Sub Annulla_ChiudeLaFinestraConAnnullaVero()
        ' The file already has content, so the check can show that cancelling leaves it unchanged.
        File.WriteAllText(Cubetxt, "1234-567" & vbCrLf)
        Dim FR As New FrmAttivazioneLink
        Dim clic As New Timer With {.Interval = 100}
        AddHandler clic.Tick, Sub()
                                  ' Stopping the timer first means the button is clicked only
                                  ' once.
                                  clic.Stop()
                                  CType(FR.Controls("btnAnnulla"), Button).PerformClick()
                              End Sub
        clic.Start()
        ' ShowDialog returns only after btnAnnulla closes the form, and the dialog's own loop
        ' drives the timer.
        FR.ShowDialog()

        Assert.True(FR.Annulla)
        Assert.Equal("1234-567" & vbCrLf, File.ReadAllText(Cubetxt))
    End Sub
End Class

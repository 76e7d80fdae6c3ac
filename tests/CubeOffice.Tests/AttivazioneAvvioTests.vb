Imports System.IO
Imports System.Reflection
Imports Xunit

' Il controllo di attivazione che rito esegue dopo l'avvio (rito.AttivazioneLingua.vb, Timeraativazione_Tick): senza il file
' di attivazione, o con un numero sbagliato, chiede l'attivazione; Annulla chiude la finestra principale.
Public Class AttivazioneAvvioTests

    Private Shared Function EseguiControllo(contenuto As String) As Boolean
        Dim cartella As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "/Obsato/Cube-link/"
        Assert.True(File.Exists(cartella & "initfile.lst"), "dati non installati: 001_CubeOffice/start.sh --dati")
        Dim cub As String = cartella & "WCubeNumeri" & IIf(Environment.Is64BitProcess, "", "32") & ".cub"
        Dim salvato As String = If(File.Exists(cub), File.ReadAllText(cub), Nothing)
        Dim chiesta As Boolean = False
        Dim f As New CubeOffice.rito
        ' il dialogo di attivazione è modale: appena compare si preme Annulla
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               For Each aperta As Form In Application.OpenForms
                                   If TypeOf aperta Is ActivationCube.FrmAttivazioneLink Then
                                       chiesta = True
                                       t.Stop()
                                       CType(aperta.Controls.Find("btnAnnulla", True)(0), Button).PerformClick()
                                       Exit For
                                   End If
                               Next
                           End Sub
        Try
            If contenuto Is Nothing Then File.Delete(cub) Else File.WriteAllText(cub, contenuto & vbCrLf)
            t.Start()
            GetType(CubeOffice.rito).GetMethod("Timeraativazione_Tick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(f, New Object() {Nothing, EventArgs.Empty})
            Assert.True(f.IsDisposed, "Annulla deve chiudere la finestra principale")
        Finally
            t.Dispose()
            If Not f.IsDisposed Then f.Dispose()
            If salvato Is Nothing Then File.Delete(cub) Else File.WriteAllText(cub, salvato)
        End Try
        Return chiesta
    End Function

    <Fact>
    Public Sub SenzaFileONumeroErrato_ChiedeAttivazione()
        Assert.True(EseguiControllo(Nothing))
        ' "1234-567": il trattino esclude che sia una risposta valida
        Assert.True(EseguiControllo("1234-567"))
    End Sub
End Class

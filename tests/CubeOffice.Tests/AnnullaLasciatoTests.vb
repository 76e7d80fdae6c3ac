Imports Xunit

' L'annullamento lasciato acceso da un altro dialogo (var_global.Annulla) non ferma il dialogo
' degli stili di quotatura; la georeferenziazione lo prova in RasterSottoMonoTests.
Public Class AnnullaLasciatoTests

    ''' <summary>
    ''' A leftover cancel flag must not stop the dimension-style dialog. The flag is switched on
    ''' first, then command Messaggio(10) opens frm_StileQt. The handler types 4.5 and confirms. The
    ''' private DMHText must come back as 4.5.
    ''' </summary>
    <Fact>
    Public Sub StileDiQuotatura_ConfermaDopoUnAnnullamento_Applica()
        Dim altezza As Object = Nothing
        ' Annulla is a shared field, so it is set through reflection with no instance.
        Globali.GetField("Annulla").SetValue(Nothing, True)
        ConRito(Sub(f)
                    DaManager(Sub() f.InviaComando(Messaggio(10), True))
                    altezza = GetType(CubeOffice.rito).GetField("DMHText", Privato).GetValue(f)
                End Sub, Function(d)
                             If d.GetType.Name <> "frm_StileQt" Then Return False
                             ' Until the dialog is visible the handler answers Nothing rather than
                             ' True or False, and leaves its controls alone.
                             If Not d.Visible Then Return Nothing
                             d.Controls.Find("txt_DimFont", True)(0).Text = "4.5"
                             Pulsante(d, "btn_sel").PerformClick()
                             Return True
                         End Function)

        ' DMHText is read back as Object, so it is converted with CSng before it is compared with
        ' the single 4.5F.
        Assert.Equal(4.5F, CSng(altezza))
    End Sub

    ' Il dialogo si apre con prefisso e suffisso dello stile: confermato senza toccarli, restano.
    <Fact>
    Public Sub StileDiQuotatura_Conferma_TienePrefissoESuffisso()
        ' The prefix and suffix are written before the dialog opens. Only the font height is
        ' edited, so the fields must still hold "L=" and " m" afterwards.
        Dim prefisso As Object = Nothing, suffisso As Object = Nothing
        ConRito(Sub(f)
                    GetType(CubeOffice.rito).GetField("DMPrefix", Privato).SetValue(f, "L=")
                    GetType(CubeOffice.rito).GetField("DMSuffix", Privato).SetValue(f, " m")
                    DaManager(Sub() f.InviaComando(Messaggio(10), True))
                    prefisso = GetType(CubeOffice.rito).GetField("DMPrefix", Privato).GetValue(f)
                    suffisso = GetType(CubeOffice.rito).GetField("DMSuffix", Privato).GetValue(f)
                End Sub, Function(d)
                             If d.GetType.Name <> "frm_StileQt" Then Return False
                             If Not d.Visible Then Return Nothing
                             d.Controls.Find("txt_DimFont", True)(0).Text = "4.5"
                             Pulsante(d, "btn_sel").PerformClick()
                             Return True
                         End Function)

        Assert.Equal("L=", CStr(prefisso))
        Assert.Equal(" m", CStr(suffisso))
    End Sub

End Class

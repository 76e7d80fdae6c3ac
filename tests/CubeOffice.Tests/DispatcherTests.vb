Imports System.IO
Imports System.Reflection
Imports Xunit

' Il dispatcher dei comandi (rito.InviaComando) su un rito costruito come all'avvio, senza mostrarlo:
' la finestra non si apre, quindi il controllo di attivazione (rito_Activated) non parte.
' Il costruttore legge i dati installati da "001_CubeOffice/start.sh --dati" (initfile.lst e lingue).
Public Class DispatcherTests

    Private Shared Function Valore(ByVal tipo As Type, ByVal oggetto As Object, ByVal nome As String) As Object
        Dim p As PropertyInfo = tipo.GetProperty(nome, Privato)
        If p IsNot Nothing Then Return p.GetValue(oggetto, Nothing)
        Return tipo.GetField(nome, Privato).GetValue(oggetto)
    End Function

    Private Shared Function NuovoRito() As CubeOffice.rito
        ' senza initfile.lst il costruttore chiude il processo (VerificaFileUtente)
        DatiInstallati("initfile.lst")
        Return New CubeOffice.rito
    End Function

    <Fact>
    Public Sub ParolaComando_VariabileEZoomFinestra()
        Using f As CubeOffice.rito = NuovoRito()
            ' "Elevazione" scritta sulla riga comando: variabile, il valore va a InputVariabili
            Assert.True(f.InviaComando(Messaggio(1518), False))
            Assert.Equal("var" & Messaggio(1518), Valore(GetType(CubeOffice.rito), f, "VarCmdP"))
            Assert.True(f.InviaComando("12.5", False))
            Assert.Equal(12.5, CDbl(Valore(GetType(CubeOffice.rito), f, "Elevazione")))
            Assert.True(String.IsNullOrEmpty(CStr(Valore(GetType(CubeOffice.rito), f, "VarCmdP"))))

            ' zoom finestra dal pulsante: primo punto, poi i due angoli come li manda il mouse
            Assert.True(f.InviaComando(Messaggio(1089), True))
            Assert.Equal(Messaggio(435), CType(Valore(GetType(CubeOffice.rito), f, "LblIstruz"), ToolStripLabel).Text)
            f.InviaComando("30,40", False)
            f.InviaComando("10,20", False)
            Assert.Equal(10.0, CDbl(Valore(globali, Nothing, "MinX")))
            Assert.Equal(30.0, CDbl(Valore(globali, Nothing, "MaxX")))
            Assert.Equal(20.0, CDbl(Valore(globali, Nothing, "MinY")))
            Assert.Equal(40.0, CDbl(Valore(globali, Nothing, "MaxY")))
            Assert.Equal(Messaggio(124), CType(Valore(GetType(CubeOffice.rito), f, "LblIstruz"), ToolStripLabel).Text)
        End Using
    End Sub

    <Fact>
    Public Sub ComandoInterattivo_StatoDaEseguiComandoInviato()
        Using f As CubeOffice.rito = NuovoRito()
            ' "linea": EseguiComandoInviato prepara il comando, che resta in attesa del primo punto
            Assert.True(f.InviaComando(Messaggio(24), True))
            Assert.Equal(Messaggio(24), Valore(GetType(CubeOffice.rito), f, "VarCmdP"))
            Assert.Equal(1S, CShort(Valore(GetType(CubeOffice.rito), f, "VarCmdS")))
            ' un pulsante di un altro comando chiude quello in corso
            Assert.True(f.InviaComando(Messaggio(1088), True))
            Assert.Equal(Messaggio(24), Valore(GetType(CubeOffice.rito), f, "VarCmdP"))
            Assert.True(f.InviaComando(Messaggio(1121), True))
            Assert.Equal(Messaggio(1121), Valore(GetType(CubeOffice.rito), f, "VarCmdP"))
        End Using
    End Sub

End Class

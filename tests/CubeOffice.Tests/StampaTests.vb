Imports System.IO
Imports System.Linq
Imports Xunit

' Stampa dal programma sulla stampante che "001_CubeOffice/start.sh --dati" imposta dove non ce n'è
' nessuna: la stampante CUPS PDF (cups-pdf), che scrive ogni stampa in PDF/ nella cartella di casa
' dell'utente (quella di /etc/passwd). rito non si mostra: il controllo di attivazione non parte.
Public Class StampaTests

    Private Shared Function Pdf() As String()
        Dim utente As String = File.ReadAllLines("/etc/passwd").First(Function(r) r.StartsWith(Environment.UserName & ":"))
        Dim cartella As String = Path.Combine(utente.Split(":"c)(5), "PDF")
        Return If(Directory.Exists(cartella), Directory.GetFiles(cartella, "*.pdf"), {})
    End Function

    ' i PDF che non c'erano prima; la stampante li scrive dopo il lavoro, si attendono al più 30 s
    Private Shared Function PdfNuovi(ByVal prima() As String) As String()
        Dim limite As Date = Now.AddSeconds(30)
        Do
            Dim nuovi() As String = Pdf().Except(prima).ToArray()
            If nuovi.Length > 0 OrElse Now > limite Then Return nuovi
            Threading.Thread.Sleep(200)
        Loop
    End Function

    ' stampa (M(9)): la finestra si apre senza avvisi alla scala 1:200, Anteprima e stampa mostra il disegno
    ' e il pulsante di stampa dell'anteprima lo manda alla stampante PDF
    <Fact>
    Public Sub Stampa_IlPulsanteDellAnteprimaScriveIlPdf()
        Dim prima() As String = Pdf()
        Dim scala As String = Nothing
        Dim avvisi As New List(Of String)
        ConRito(Sub(f)
                    f.InviaComando(Messaggio(24), True)
                    For Each r As String In {"0,0", "100,50", "100,0", Messaggio(825)}
                        f.InviaComando(r, False)
                    Next
                    f.InviaComando(Messaggio(9), True)
                End Sub,
                Function(d)
                    If TypeOf d Is CubeOffice.frm_stampa Then
                        scala = d.Controls.Find("ListScale", True)(0).Text
                        Pulsante(d, "BtnStampa").PerformClick()
                        Pulsante(d, "BtnClose").PerformClick()
                    ElseIf TypeOf d Is PrintPreviewDialog Then
                        ' il clic sul primo pulsante della barra (Stampa), come lo passa la barra
                        Dim barra As ToolBar = d.Controls.OfType(Of ToolBar)().First()
                        GetType(ToolBar).GetMethod("OnButtonClick", Privato).Invoke(barra, {New ToolBarButtonClickEventArgs(barra.Buttons(0))})
                        d.Close()
                    Else
                        avvisi.Add(d.Text)
                        Return False
                    End If
                    Return True
                End Function)
        Assert.Empty(avvisi)
        Assert.Equal("1:200", scala)
        Assert.NotEmpty(PdfNuovi(prima))
    End Sub

    ' l'anteprima di stampa di un DEM piatto (quota massima uguale alla minima) fa le sue pagine senza errori
    <Fact>
    Public Sub Anteprima_DEMPiatto()
        Dim nome As String = Path.Combine(Path.GetTempPath(), "dem_" & Guid.NewGuid.ToString("N") & ".asc")
        File.WriteAllLines(nome, {"ncols 3", "nrows 3", "xllcorner 0", "yllcorner 0", "cellsize 10", "NODATA_value -9999",
                                  "100 100 100", "100 100 100", "100 100 100"})
        Dim campo As Reflection.FieldInfo = Globali.GetField("ThpDEM", Privato)
        Dim salvato As Object = campo.GetValue(Nothing)
        Dim anteprima As Boolean = False
        Dim avvisi As New List(Of String)
        Try
            ConRito(Sub(f)
                        campo.SetValue(Nothing, New CubeDoc.Types.DEM(0) {})
                        Call New CubeOffice.InOutData().ImportaDEMascPuglia(nome, "piano", 0S)
                        f.InviaComando(Messaggio(9), True)
                    End Sub,
                    Function(d)
                        If TypeOf d Is CubeOffice.frm_stampa Then
                            Pulsante(d, "BtnStampa").PerformClick()
                            Pulsante(d, "BtnClose").PerformClick()
                        ElseIf TypeOf d Is PrintPreviewDialog Then
                            ' le pagine dell'anteprima, fatte qui perché un errore arrivi al test
                            Try
                                Dim documento As Printing.PrintDocument = CType(d, PrintPreviewDialog).Document
                                documento.PrintController = New Printing.PreviewPrintController
                                documento.Print()
                            Catch ex As Exception
                                avvisi.Add(ex.Message)
                            End Try
                            anteprima = True
                            d.Close()
                        Else
                            avvisi.Add(d.Text)
                            Return False
                        End If
                        Return True
                    End Function)
        Finally
            campo.SetValue(Nothing, salvato)
            File.Delete(nome)
        End Try
        Assert.Empty(avvisi)
        Assert.True(anteprima)
    End Sub

    ' un report (.prt, come lo scrive il libretto) nella finestra dei report: le colonne larghe quanto il
    ' loro testo, e Stampa lo manda alla stampante PDF
    <Fact>
    Public Sub Report_ColonneAlTestoEStampaInPdf()
        Dim report As String = Path.Combine(Path.GetTempPath(), "report_" & Guid.NewGuid.ToString("N") & ".prt")
        Dim celle(,) As String = {{"Libretto: prova.gsi", "", ""}, {"Stazione", "Altezza strumento", "Informazione"}, {"S1", "1.500", "punto di appoggio"}}
        Dim righe As New List(Of String) From {"ADDTABLE", "3", "3", "0", "ROWFORMAT", "1", "0", "0", "0", "1", "0", "0", "0"}
        For r As Integer = 1 To 3
            For c As Integer = 1 To 3
                righe.AddRange({"CELLTEXT", CStr(r), CStr(c), celle(r - 1, c - 1)})
            Next
        Next
        File.WriteAllLines(report, righe)
        Dim prima() As String = Pdf()
        Dim strette As New List(Of String)
        Dim editor As New ThEditor.ShowEditor
        Dim scadenza As Date = Now.AddSeconds(20)
        Using t As New Timer With {.Interval = 100}
            AddHandler t.Tick, Sub()
                                   If Now > scadenza Then editor.DialogResult = DialogResult.Cancel
                                   If Not editor.Visible Then Return
                                   t.Stop()
                                   Dim griglia As DataGridView = editor.Controls.OfType(Of DataGridView)().First()
                                   For Each riga As DataGridViewRow In griglia.Rows
                                       For Each cella As DataGridViewCell In riga.Cells
                                           If cella.OwningColumn.Width < TextRenderer.MeasureText(CStr(cella.Value), If(riga.DefaultCellStyle.Font, griglia.Font)).Width Then strette.Add(CStr(cella.Value))
                                       Next
                                   Next
                                   editor.Controls.Cast(Of Control).SelectMany(Function(c) c.Controls.OfType(Of Button)).First(Function(b) b.Text = "Stampa").PerformClick()
                                   editor.Close()
                               End Sub
            t.Start()
            editor.VisualizzaEditor(report, 2, Nothing, 0, 0)
        End Using
        File.Delete(report)
        Assert.Empty(strette)
        Assert.NotEmpty(PdfNuovi(prima))
    End Sub

    ' lo stile di quota (M(10)) propone Arial, che fontconfig offre (fonts-liberation), e lo salva
    <Fact>
    Public Sub StileQuote_ArialSiSceglieESiSalva()
        Dim proposto As String = Nothing, salvato As String = Nothing
        ConRito(Sub(f)
                    DaManager(Sub() f.InviaComando(Messaggio(10), True))
                    salvato = CStr(GetType(CubeOffice.rito).GetField("DMFont", Privato).GetValue(f))
                End Sub,
                Function(d)
                    If Not TypeOf d Is CubeOffice.frm_StileQt Then Return False
                    proposto = d.Controls.Find("ListFont", True)(0).Text
                    Pulsante(d, "btn_sel").PerformClick()
                    Return True
                End Function)
        Assert.Equal("Arial", proposto)
        Assert.Equal("Arial", salvato)
    End Sub

End Class

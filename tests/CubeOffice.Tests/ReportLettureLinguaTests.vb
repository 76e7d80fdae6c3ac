Imports System.IO
Imports System.Linq
Imports System.Reflection
Imports Xunit

' Il report delle letture che "Crea libretto da file" offre dopo le medie, in italiano e in
' inglese: il titolo è il nome del libretto con 40078, e ogni punto letto nelle due posizioni del
' cannocchiale ha accanto al nome 40082, sopra le colonne diretta / inversa / media / scarto.
Public Class ReportLettureLinguaTests

    ' Leica GSI 8: una stazione, il punto P1 letto due volte nelle due posizioni (così si media)
    Private Shared Function LibrettoGsi() As String
        Dim v = Function(x As Double) "+" & Math.Round(x).ToString("0").PadLeft(8, "0"c)
        Dim lettura = Function(lo As Double, lv As Double) _
            "110002+000000P1 21.322" & v(lo * 100000) & " 22.322" & v(lv * 100000) & " 31..00" & v(100000) & " 87..10" & v(1600)
        Return String.Join(vbCrLf, {"110001+000000S1 84..10+01000000 85..10+02000000 86..10+00100000 88..10+00001500",
            lettura(100, 100), lettura(300.001, 300), lettura(100.0005, 100), lettura(300.0012, 300)}) & vbCrLf
    End Function

    <Fact>
    Public Sub ReportDelleLetture_TitoloEIntestazioniNelleDueLingue()
        Dim nomeFile As String = Path.Combine(Path.GetTempPath(), "letture_" & Guid.NewGuid.ToString("N") & ".gsi")
        File.WriteAllText(nomeFile, LibrettoGsi())
        Dim lingua As MethodInfo = GetType(CubeOffice.rito).Assembly.GetType("CubeOffice.MsgLoader").GetMethod("SelectLanguage")
        Try
            For Each l As Integer In {0, 1}
                Dim righe As New List(Of String())
                ConRito(Sub(f)
                            lingua.Invoke(Nothing, New Object() {l})
                            Clic(f, "RibbonButtonCaricaLibretto")
                        End Sub,
                        Function(d)
                            If TypeOf d Is LibrettoMisure.frm_leggeFileLibretto Then
                                ' file e Avanti: lettura, medie, domanda del report; poi si chiude
                                d.Controls.Find("txt_file", True)(0).Text = nomeFile
                                Pulsante(d, "btnAvanti").PerformClick()
                                d.Close()
                                Return True
                            End If
                            If d.GetType.Name = "ShowEditor" Then
                                For Each r As DataGridViewRow In d.Controls.OfType(Of DataGridView).First.Rows
                                    righe.Add(r.Cells.Cast(Of DataGridViewCell).Select(Function(c) CStr(c.Value)).ToArray())
                                Next
                                Return False
                            End If
                            ' la domanda del report: Sì (il riepilogo si chiude)
                            If d.GetType.Name <> "MessageBoxForm" Then Return False
                            d.DialogResult = DialogResult.Yes
                            Return True
                        End Function)
                Assert.Equal(Path.GetFileName(nomeFile) & ": " & Messaggio(40078), righe(0)(0))
                Dim p1 As Integer = righe.FindIndex(Function(r) r(0) = "P1")
                Assert.Equal(Messaggio(40082), righe(p1)(1))
                Assert.Equal({40083, 40084, 40085, 40086}.Select(Function(id) Messaggio(id)).ToArray(), righe(p1 + 1).Skip(1).Take(4).ToArray())
            Next
        Finally
            lingua.Invoke(Nothing, New Object() {CubeOffice.rito.checkLanguage()})
            File.Delete(nomeFile)
        End Try
    End Sub

End Class

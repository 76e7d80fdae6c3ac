Imports System.IO
Imports System.Linq
Imports System.Reflection
Imports Xunit

' Campiture: campit.cat si installa nella cartella dati e initfile.lst lo copia, all'avvio, nella cartella
' delle risorse (ThpResDir) dove lo leggono l'editor (editcampit), la scelta del tratteggio (frm_campit)
' e il calcolo del tratteggio (fillPolygon.fill_polygon, usato da GeneraCampitura).
Public Class CampitureTests

    ' il programma parte con l'istanza predefinita di rito, che copia i file di initfile.lst
    Private Shared Sub ConRito(ByVal prova As Action(Of CubeOffice.rito))
        DatiInstallati("campit.cat")
        Programma.ConRito(prova)
    End Sub

    <Fact>
    Public Sub EditorCampiture_MostraLeCampitureInstallate()
        Dim testo As String = Nothing
        ConRito(Sub(f)
                    Dim inizio As Date = Date.Now
                    Dim t As New Timer With {.Interval = 100}
                    AddHandler t.Tick, Sub()
                                           For Each d As Form In Application.OpenForms.Cast(Of Form).ToList()
                                               If Not d.Modal Then Continue For
                                               If TypeOf d Is ThEditor.frmEdCampit AndAlso testo Is Nothing Then testo = d.Controls.Find("txt_file", True).First.Text
                                               If testo IsNot Nothing OrElse (Date.Now - inizio).TotalSeconds > 20 Then d.Close()
                                           Next
                                       End Sub
                    t.Start()
                    f.InviaComando("editcampit", True)
                    t.Stop()
                    t.Dispose()
                End Sub)
        Assert.NotNull(testo)
        Assert.Equal({"#1,Pieno", "#2,Linee a 45 gradi", "#3,Linee orizzontali", "#4,Griglia"},
                     testo.Split({vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries).Where(Function(r) r.StartsWith("#")).ToArray())
    End Sub

    <Fact>
    Public Sub SceltaCampitura_OgniCampituraTratteggiaUnPoligono()
        Dim elenco As String() = Nothing
        Dim tratti As New Dictionary(Of Short, Integer)
        ConRito(Sub(f)
                    Using scelta As New CubeOffice.frm_campit
                        scelta.Show()
                        elenco = CType(scelta.Controls.Find("ListPattern", True).First, ListBox).Items.Cast(Of String).ToArray()
                        scelta.Close()
                    End Using
                    ' un rettangolo 10 x 10.5 con cella di tratteggio 1: ogni tratto resta dentro il rettangolo
                    ' (i vertici fuori dalle righe del tratteggio, che partono a un passo di cella)
                    Dim vx As Double() = {0, 0.3, 10.3, 10.3, 0.3}, vy As Double() = {0, 0.2, 0.2, 10.7, 10.7}
                    For Each voce In elenco
                        Dim numero As Short = CShort(voce.Split(")"c)(0))
                        Dim lx As Double() = Nothing, ly As Double() = Nothing, n As Integer
                        Dim riempi As New CubeOffice.fillPolygon With {.scale_pattern = 1, .angle_pattern = 0}
                        Assert.True(riempi.fill_polygon(numero, vx, vy, 4, lx, ly, n), voce)
                        Assert.True(n > 0 And n Mod 2 = 0, voce)
                        For i As Integer = 1 To n
                            Assert.True(lx(i) >= 0.299 And lx(i) <= 10.301 And ly(i) >= 0.199 And ly(i) <= 10.701, voce & " " & lx(i) & "," & ly(i))
                        Next
                        tratti(numero) = n \ 2
                    Next
                End Sub)
        Assert.Equal({"1) Pieno", "2) Linee a 45 gradi", "3) Linee orizzontali", "4) Griglia"}, elenco)
        ' il pieno: 10 righe per cella, contro una delle linee orizzontali
        Assert.True(tratti(1) > 5 * tratti(3), String.Join(" ", tratti))
    End Sub

    ' un pettine di tre denti larghi 0.15 a passo 0.3, percorso da metà: una linea orizzontale della
    ' cella taglia sei lati, e i tratti restano sui denti, nessuno attraversa i vuoti tra un dente e l'altro
    <Fact>
    Public Sub Campitura_PettineDaSeiIntersezioni_TrattiSoloSuiDenti()
        ConRito(Sub(f)
                    Dim vx As Double() = {0, 0.45, 0.45, 0.6, 0.6, 0.75, 0.75, 0, 0, 0.15, 0.15, 0.3, 0.3}
                    Dim vy As Double() = {0, 3, 1, 1, 3, 3, 0, 0, 3, 3, 1, 1, 3}
                    Dim lx As Double() = Nothing, ly As Double() = Nothing, n As Integer
                    Dim riempi As New CubeOffice.fillPolygon With {.scale_pattern = 1, .angle_pattern = 0}
                    Assert.True(riempi.fill_polygon(3, vx, vy, 12, lx, ly, n))
                    For i As Integer = 1 To n - 1 Step 2
                        Dim mezzo As Double = (lx(i) + lx(i + 1)) / 2
                        If ly(i) > 1 Then Assert.True(mezzo Mod 0.3 < 0.15, lx(i) & " - " & lx(i + 1) & " a y " & ly(i))
                    Next
                End Sub)
    End Sub

    ' la rotazione del gradiente lasciata vuota: "seleziona punti" mostra il messaggio dei limiti e la scelta resta aperta
    <Fact>
    Public Sub Gradiente_RotazioneVuota_MessaggioDeiLimiti()
        Dim finestre As New List(Of String)
        Programma.ConRito(Sub(f)
                              Using scelta As New CubeOffice.frm_campit
                                  scelta.Show()
                                  CType(scelta.Controls.Find("TabCampit", True).First, TabControl).SelectedIndex = 1
                                  CType(scelta.Controls.Find("op_campit_grad", True).First, RadioButton).PerformClick()
                                  scelta.Controls.Find("TxtRotazGrad", True).First.Text = ""
                                  Pulsante(scelta, "btn_sel_pti").PerformClick()
                                  Assert.True(scelta.Visible)
                              End Using
                          End Sub,
                          Function(d)
                              finestre.Add(d.GetType.Name)
                              Return False
                          End Function)
        Assert.Equal({"MessageBoxForm"}, finestre.ToArray())
    End Sub

    ' il disegno di una campitura col tratteggio 4 (Griglia), numero che non è un tipo di linea: la
    ' ricerca del tipo di linea si ferma all'ultimo della tabella e la penna resta continua
    <Fact>
    Public Sub CampituraGriglia_PennaContinua()
        ConRito(Sub(f)
                    Dim campitura As CubeDoc.Types.Disegno = Documento().GetEntDisPianta().AddNewEntityOfType(CubeDoc.Types.EntityTypeEnum.Hatch)
                    campitura.Num = 4
                    campitura.TipoLin = 4
                    Dim penna As New Drawing.Pen(Drawing.Color.Black), pennello As New Drawing.SolidBrush(Drawing.Color.Black)
                    Dim idLinea, spessore, colore, tipoLinea As Short
                    f.MakePenBrush(penna, pennello, campitura, CShort(Documento().GetLineTable().GetCount()), idLinea, spessore, colore, tipoLinea)
                    Assert.Equal(0S, idLinea)
                    Assert.Equal(Drawing.Drawing2D.DashStyle.Solid, penna.DashStyle)
                End Sub)
    End Sub

End Class

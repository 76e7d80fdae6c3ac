Imports System.IO
Imports System.Linq
Imports System.Reflection
Imports Xunit

' Pulsanti e parole che arrivano alla loro procedura, dal rito dell'avvio: istanza
' predefinita, nuova, non mostrata (il controllo di attivazione non parte). I comandi dell'edizione
' manager passano il controllo dell'edizione solo durante il test. Un timer risponde alle finestre
' modali; passati 20 s le chiude tutte, così nessun test resta appeso.
Public Class ComandiRaggiuntiTests

    ''' <summary>
    ''' Looks up a private member by name, trying a property first and then a field. A name that
    ''' matches neither makes GetField return Nothing, and the call throws.
    ''' </summary>
    Private Shared Function Valore(ByVal f As CubeOffice.rito, ByVal nome As String) As Object
        Dim p As PropertyInfo = GetType(CubeOffice.rito).GetProperty(nome, Privato)
        If p IsNot Nothing Then Return p.GetValue(f, Nothing)
        Return GetType(CubeOffice.rito).GetField(nome, Privato).GetValue(f)
    End Function

    ' Esegue azione sul rito dell'avvio con l'edizione manager; risposta(form) tratta una finestra modale
    ' e dice se l'ha trattata, le altre si chiudono (Programma.ConRito).
    Private Shared Sub ConRito(ByVal azione As Action(Of CubeOffice.rito), ByVal risposta As Func(Of Form, Boolean?))
        ' Only azione runs inside DaManager. The dialog answers from risposta are passed to
        ' Programma.ConRito unchanged.
        Programma.ConRito(Sub(f) DaManager(Sub() azione(f)), risposta)
    End Sub

    ' tre punti del rilievo, e la vista su di loro (la selezione di un punto cerca sullo schermo)
    Private Shared Sub TrePunti(ByVal f As CubeOffice.rito, ByVal nomi() As String)
        ' Gives the points (5000,5000), (5010,5000) and (5010,5010). Command Messaggio(1089) then
        ' takes the two corners 4990,4990 and 5020,5020, which frame all three points on screen.
        For i As Integer = 0 To 2
            Dim p As CubeDoc.CubePuntoTopo = Documento().GetPuntiTopo().AddNewPoint(nomi(i))
            p.Pos = New CubeDoc.Types.co3d(5000 + If(i > 0, 10, 0), 5000 + If(i > 1, 10, 0), 0)
        Next
        f.InviaComando(Messaggio(1089), True)
        f.InviaComando("4990,4990", False)
        f.InviaComando("5020,5020", False)
    End Sub

    ''' <summary>
    ''' Clicking the ribbon button opens frm_campit. The handler picks tab 1, the solid fill and
    ''' contour by points. The command then takes four corners and Messaggio(825) to close the
    ''' square.
    ''' </summary>
    <Fact>
    Public Sub Campitura_DalPulsante_QuadratoCampito()
        Dim entita As CubeDoc.CubeEntDisPianta = Nothing, prima As Integer
        Dim scelta As Boolean
        ConRito(Sub(f)
                    entita = Documento().GetEntDisPianta()
                    prima = entita.GetCount()
                    Clic(f, "RibbonButtonDisCampit")
                    ' scelta is set only by the dialog handler, so it being True shows frm_campit
                    ' appeared during the click.
                    Assert.True(scelta)
                    Assert.Equal(Messaggio(2364), Valore(f, "VarCmdP"))
                    For Each p As String In {"0,0", "10,0", "10,10", "0,10", Messaggio(825)}
                        f.InviaComando(p, False)
                    Next
                End Sub, Function(d)
                             ' frm_campit: campitura piena, contorno per punti
                             If d.Name <> "frm_campit" Then Return False
                             CType(d.Controls.Find("TabCampit", True)(0), TabControl).SelectedIndex = 1
                             CType(d.Controls.Find("op_campit_piena", True)(0), RadioButton).Checked = True
                             Pulsante(d, "btn_sel_pti").PerformClick()
                             scelta = True
                             Return True
                         End Function)

        ' Exactly one entity is added. Entity indexes start at 1, so the new one sits at index
        ' GetCount.
        Assert.Equal(prima + 1, entita.GetCount())
        Dim campitura As CubeDoc.Types.Disegno = entita.EntDisPiantaByIndex(entita.GetCount())
        Assert.Equal(CubeDoc.Types.EntityTypeEnum.Hatch, campitura.Tipo)
        Assert.Equal(4, campitura.Num)
        ' All corners are entered in plain units, so y 10 shows the vertex kept the typed
        ' coordinate of 10.
        Assert.Equal(10.0, campitura.Vertex(3).y)
    End Sub

    ''' <summary>
    ''' The contour is named P19 and built by picking the three points and then the first one again.
    ''' Messaggio(825) closes it.
    ''' </summary>
    <Fact>
    Public Sub ContornoParticella_DalPulsante_SuTrePunti()
        Dim contorni As CubeDoc.CubeContorni = Nothing
        ConRito(Sub(f)
                    TrePunti(f, {"C19A", "C19B", "C19C"})
                    contorni = Documento().GetContorni()
                    Clic(f, "RibbonButtonContPart")
                    For Each p As String In {"P19", "5000,5000", "5010,5000", "5010,5010", "5000,5000", Messaggio(825)}
                        f.InviaComando(p, False)
                    Next
                End Sub, Function(d) False)

        Dim c As CubeDoc.Contorno = contorni.ContornoByIndex(contorni.GetCount())
        Assert.Equal("P19", c.Nome)
        Assert.Equal(2, c.Tipo)
        ' Point names are joined with "|" and each one is followed by a separator. The closing
        ' point C19A appears a second time at the end.
        Assert.Equal("C19A|C19B|C19C|C19A|", c.StriPunti)
        Assert.Equal(1, c.ColTl(1))
    End Sub

    ''' <summary>
    ''' The first pick, 5000,5000, gets the name Q7. When the second point is picked, the proposed
    ''' default VarCmdOpDef must be Q8, one more than the name just given. Accepting it renames that
    ''' point too.
    ''' </summary>
    <Fact>
    Public Sub RinominaPunti_PropostaDalNomeDato()
        Dim punti As CubeDoc.CubePuntiTopo = Nothing
        Dim proposta As String = ""
        ConRito(Sub(f)
                    TrePunti(f, {"R19A", "R19B", "R19C"})
                    punti = Documento().GetPuntiTopo()
                    Clic(f, "RibbonButtonRinPti")
                    Assert.Equal(Messaggio(1342), CType(Valore(f, "LblIstruz"), ToolStripLabel).Text)
                    f.InviaComando("5000,5000", False)
                    f.InviaComando("Q7", False)
                    f.InviaComando("5010,5000", False)
                    proposta = CStr(Valore(f, "VarCmdOpDef"))
                    f.InviaComando(proposta, False)
                End Sub, Function(d) False)

        Assert.Equal("Q8", proposta)
        Dim nomi = Enumerable.Range(1, punti.GetCount()).Select(Function(i) punti.PointByIndex(i).Nome).ToList()
        Assert.Contains("Q7", nomi)
        Assert.Contains("Q8", nomi)
        ' R19A was renamed to Q7, so its old name must be gone. R19C was never picked.
        Assert.DoesNotContain("R19A", nomi)
    End Sub

    <Fact>
    Public Sub InserisciBlocco_DaFileDelBlocco()
        ' il blocco come lo scrive creablocco: origine (20,0,0), una polilinea quadrata sul layer "0"
        Dim nomeFile As String = Path.Combine(Path.GetTempPath(), "blocco_" & Guid.NewGuid.ToString("N") & ".thp")
        ' ChrW(1) separates the fields inside one line of the block file.
        Dim s As String = ChrW(1)
        Dim righe As New List(Of String) From {"[variabili]", "VersioneFile" & s & "1003", "OrigineBlocco" & s & "20" & s & "0" & s & "0", "eob" & s & "0",
            "[layer]", "dm" & s & "1", String.Join(s, {"False", "7", "1", "False", "0", "1", "0", "True", "False", "False"}), "eob" & s & "0",
            "[entcad]", "dm" & s & "1", String.Join(s, {"ec", "8", "-1", "1", "1", "5", "0", "-1", "", "", "-1", "5", "0"})}
        ' Each x,y pair is written as three lines, with z set to 0. After the first pair, the
        ' points trace the square from (20,0) through (30,10) and back to (20,0).
        Dim xy() As Integer = {0, 0, 20, 0, 30, 0, 30, 10, 20, 10, 20, 0}
        For i As Integer = 0 To xy.Length - 1 Step 2
            righe.AddRange({xy(i).ToString, xy(i + 1).ToString, "0"})
        Next
        ' The puntitopo section declares no points, so the rename dialog that follows has nothing
        ' to rename.
        righe.AddRange({"eob" & s & "0", "[puntitopo]", "dm" & s & "0", "eob" & s & "0"})
        File.WriteAllLines(nomeFile, righe)
        Dim entita As CubeDoc.CubeEntDisPianta = Nothing, prima As Integer
        Try
            ConRito(Sub(f)
                        entita = Documento().GetEntDisPianta()
                        prima = entita.GetCount()
                        Clic(f, "RibbonButtonImpBlocco")
                        Assert.Equal(Messaggio(1132), CType(Valore(f, "LblIstruz"), ToolStripLabel).Text)
                        ' The block origin (20,0) lands on the picked point (60,10), an offset of
                        ' (40,10). So vertex (20,0) becomes (60,10), and (30,10) becomes (70,20),
                        ' the source of the y of 20 checked below.
                        f.InviaComando("60,10", False)
                    End Sub, Function(d)
                                 ' il file del blocco, poi la rinomina dei punti (nessuno)
                                 If d.Name = "frm_OpCalc" Then Pulsante(d, "btn_sel").PerformClick() : Return True
                                 Return ScegliFile(d, nomeFile)
                             End Function)
        Finally
            ' The temporary file is deleted even when a step or assertion inside ConRito fails.
            File.Delete(nomeFile)
        End Try

        Assert.Equal(prima + 1, entita.GetCount())
        Dim blocco As CubeDoc.Types.Disegno = entita.EntDisPiantaByIndex(entita.GetCount())
        Assert.Equal(60.0, blocco.Vertex(1).x)
        Assert.Equal(10.0, blocco.Vertex(1).y)
        Assert.Equal(20.0, blocco.Vertex(3).y)
    End Sub

    ' le proprietà di un contorno generico confermate senza toccarle: proprietario, località, nota e area
    ' inclinata restano
    <Fact>
    Public Sub ProprietaContornoGenerico_ConfermaSenzaModifiche_DatiRestano()
        ' The contornonc command builds a contour of type 1, unlike the type 2 from the ribbon
        ' button. Its owner, locality, note and area are set by hand and the contour is selected.
        ' Then the properties are opened and confirmed without edits.
        Dim c As CubeDoc.Contorno = Nothing, tipo As Integer
        ConRito(Sub(f)
                    TrePunti(f, {"G81A", "G81B", "G81C"})
                    f.InviaComando("contornonc", True)
                    For Each p As String In {"G81", "5000,5000", "5010,5000", "5010,5010", "5000,5000", Messaggio(825)}
                        f.InviaComando(p, False)
                    Next
                    Dim contorni As CubeDoc.CubeContorni = Documento().GetContorni()
                    c = contorni.ContornoByIndex(contorni.GetCount())
                    tipo = c.Tipo
                    c.Proprietario = "Rossi" : c.Località = "Roma" : c.Nota1 = "confine" : c.SupCensEsposta = 12.5 : c.Sel = True
                    ' The shared cancel flag is cleared first, so the result does not depend on a
                    ' value left by earlier code.
                    Globali.GetField("Annulla").SetValue(Nothing, False)
                    f.InviaComando("contornoprop", True)
                    f.InviaComando(Messaggio(601), False)
                End Sub, Function(d)
                             If d.Name <> "frm_PropCont" Then Return False
                             Pulsante(d, "btn_sel").PerformClick()
                             Return True
                         End Function)

        Assert.Equal(1, tipo)
        Assert.Equal("Rossi", c.Proprietario)
        Assert.Equal("Roma", c.Località)
        Assert.Equal("confine", c.Nota1)
        ' The area is a Double, so it is compared to 3 decimal places.
        Assert.Equal(12.5, c.SupCensEsposta, 3)
    End Sub

End Class

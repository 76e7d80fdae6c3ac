' Implements the outline properties command of the main ribbon form as a two-phase routine driven
' by the shared VarCmdS state. In the first phase each pick either marks and highlights one
' outline, or records the click point and sets SelFin when no outline is hit. In the second phase
' it reads the selected outlines' shared attributes through AnalizzaSelezioneContorni, fills the
' frm_PropCont dialog for one outline or for several, and shows it modally. After confirmation it
' writes an undo record, applies the edited values to every selected outline, clears the
' selections, redraws and returns the command to its selection phase.
#Region "Imports"
Imports CubeDoc
Imports CubeDoc.Types
Imports System.IO
Imports System.Math
Imports System.Threading.Thread
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports ThEditor
Imports System.Drawing.Text
Imports System.Runtime.InteropServices
Imports System.Collections.ObjectModel
Imports System.IO.Ports

#End Region

Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm

    ''' <summary>
    ''' StriCmd is the current command text. In the second phase only text equal to message 601
    ''' opens the dialog; any other text leaves the routine with no effect.
    ''' </summary>
    Private Sub ProprietaContorni(ByVal StriCmd As String)

        Dim Pto As Co3d
        ' conte walks every outline during write-back. conte1 and conte2 are filled by
        ' AnalizzaSelezioneContorni: conte1 is used as the count of selected outlines, with 1
        ' choosing the single-outline layout, and conte2 is the index of the outline read when
        ' that count is 1.
        Dim conte As Integer, conte1 As Integer, conte2 As Integer
        ' Starts at zero by default and is passed to MemorizzaDatiUndoContorno for each selected
        ' outline. Its final value is stored in the slot reserved at the head of the undo record.
        Dim contaundo As Integer

        Dim NumC As Short
        Dim NrC As Integer
        Dim Y1 As Integer, X1 As Integer
        ' Holds the value estrai returns for the outline's point string split on "|"; the vertex
        ' grid gets Z - 1 rows.
        Dim Z As Integer

        Dim nrlib As Short
        Dim UBoundLib As Short
        Dim contalibretto As Short

        Dim indexcont As Integer
        Dim contestringa As Integer
        Dim stringaPunti As String
        Dim NomeCont As String = ""
        Dim qualita_cont As String = ""
        Dim Francobollo As String
        Dim Desc As String = ""

        Dim NomeMadre As String = ""

        Dim SelectMappa As Boolean
        Dim BloccoContorno As Boolean
        ' Layer index read from the selection and later from the dialog. The value -10 means
        ' "leave each outline's layer as it is".
        Dim layeroriginecont As Short

        Dim NomeLibrettoContorno As String
        Dim TipoContSel As Short
        Dim ProcessoSingoloCont As Boolean

        Dim ShowMessage As Boolean

        ' A value above zero is looked up as an idLibretto in LibrettiMisure. Zero shows message
        ' 1325, and a negative value shows message 650.
        Dim idLib As Short

        '######### modifiche Gennaio 2017
        Dim codclasse As Short, rd As Single, ra As Single
        Dim nomeclasse As String = ""
        Dim qualita As String = ""
        Dim areaAttributo As Single
        Dim AreaOrizzontale As Double, AreaInclinata As Double, PerimOrizzontale As Double, PerimInclinato As Double

        Dim doc As CubeDocument = var_global.getActiveDocument
        Dim L As CubeLayers = doc.GetLayers
        Dim PT As CubePuntiTopo = doc.GetPuntiTopo
        Dim C As CubeContorni = doc.GetContorni
        Dim EntDis As CubeEntDisPianta = doc.GetEntDisPianta

        Dim nometipo As String = ""
        Dim nota1 As String = ""
        Dim nota2 As String = ""
        Dim località As String = ""
        Dim Proprietario As String = ""

        Dim NomeVal As String = ""
        Dim Madresl As String = ""
        Dim Ditta As String = ""

        ' Set when a type that needs a closed outline is chosen for an open one. The warning is
        ' shown once after the loop, however many outlines were skipped.
        Dim AvvisoPerimetroAperto As Boolean = False

        NomeMadre = ""
        qualita_cont = ""
        NomeVal = ""

        ' First phase: each pick arrives here until selection ends.
        If VarCmdS = 1 Then

            ' On an accepted pick, indexcont holds the index of the outline that was hit, or zero
            ' or less when none was hit, and Pto holds the picked point.
            If SelezionaSingoloContorno(StriCmd, TipoContSel, indexcont, contestringa, Pto) Then

                P1Click = Pto
                ' The hit outline is flagged Sel so that AnalizzaSelezioneContorni and the
                ' write-back loop both find it. The highlight matches the current view, and the
                ' routine exits to wait for further picks.
                If indexcont > 0 Then
                    C.ContornoByIndex(indexcont).Sel = True
                    If ThpFinCAD = CAD_PIANTA Then
                        EvidenziaContorno2D(indexcont, BufferGraphicPianta)
                        Exit Sub
                    ElseIf ThpFinCAD = CAD_3D Then
                        EvidenziaContorno3D(indexcont, BufferGraphic3D)
                        Exit Sub
                    End If
                Else
                    '##################
                    ' Se Qui ...
                    ' si stanno selezionando ENTITA' PUNTUALI O TESTI
                    ' oppure stiamo selezionando un contorno e si stà praticamnete uscendo dalla selezione con INVIO.
                    ' Nel caso di selezione da documento caricato (ThpFinCAD = 2) il contorno è già selezionato.
                    ' Nel caso di selezione di un contorno all'interno di una vista 3D (ThpFinCAD = CAD_3D)
                    '   la selezione rientra in questo blocco e il punto P1click è relativo ad un contorno e quindi vano.
                    '#################
                    If ThpFinCAD = CAD_PIANTA Then
                        P1Click = Pto
                    ElseIf ThpFinCAD = 2 Then
                    ElseIf ThpFinCAD = CAD_3D Then
                        ' Only x and y are shifted; z keeps the value copied from Pto above. For
                        ' example, Pto.x = 120 with OrigineVista3D.x = 20 stores 100.
                        P1Click.x = Pto.x - OrigineVista3D.x
                        P1Click.y = Pto.y - OrigineVista3D.y
                    End If
                    ' Marks the selection as finished for the caller's command loop.
                    SelFin = True
                End If
            End If

        ElseIf VarCmdS = 2 And StriCmd = MsgLoader.GetMsg(601) Then

            ' Without an active selection of kind 4, the user is warned and the command falls back
            ' to its selection phase with message 601 as the default operation.
            If Not SelezioneAttiva(4) Then
                MessageBox.Show(MsgLoader.GetMsg(1952), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                VarCmdS = 1
                VarCmdOpDef = MsgLoader.GetMsg(601)
                Exit Sub
            End If

            ' Fills every ByRef output from the current selection. Below, NomeCont, qualita_cont
            ' and NomeMadre equal to "[xxx]", and TipoContSel or layeroriginecont equal to -10,
            ' are displayed as message 650 instead of a value.
            AnalizzaSelezioneContorni(conte1, conte2, TipoContSel, layeroriginecont, NomeCont, qualita_cont, codclasse, areaAttributo, ra, rd, nrlib, NomeMadre, idLib, AreaInclinata, PerimOrizzontale, PerimInclinato, Proprietario, località, nota1, nota2)

            ' With no outline selected nothing is shown and VarCmdS stays at 2.
            If conte1 <> 0 Then

                Dim Cont As Contorno
                Dim LayerPropCont As Layer
                Dim nomelayer As String
                Dim NroLayer As Short
                Dim NumLib As Short

                If conte1 = 1 Then
                    Cont = C.ContornoByIndex(conte2)
                    ' Z drives both the guard below and the number of grid rows.
                    Z = estrai("|", Cont.StriPunti)

                    ' The form is filled only when Z is above 2. For example, Z = 5 yields grid
                    ' rows V1 to V4.
                    If Z > 2 Then

                        ' Cont.layer is used directly as an index into the document layers.
                        LayerPropCont = L.LayerByIndex(Cont.layer)

                        '#################
                        frm_PropCont.txt_nome_cont.Text = NomeCont
                        ' Name and layer go into both the Italian-panel controls and the generic
                        ' (_g) ones, because which panel is visible is decided further down.
                        frm_PropCont.txt_nome_cont_g.Text = NomeCont

                        frm_PropCont.lbl_layer.Text = LayerPropCont.Nome
                        frm_PropCont.lbl_layer_g.Text = LayerPropCont.Nome

                        '################

                        '**************************** condizione per cercare nella Collection degli Oggetti LibrettoMisure 
                        'se il contorno appartiene ad un libretto (nel resto del programma viene fatto sempre in questo modo)
                        If idLib > 0 Then
                            ' Slots 1 to the upper bound are scanned, and slot 0 is skipped. The
                            ' first slot with a matching idLibretto sets the text; if none
                            ' matches, ListLib keeps whatever text it already had.
                            UBoundLib = var_global.LibrettiMisure.GetUpperBound(0)

                            For contalibretto = 1 To UBoundLib

                                If var_global.LibrettiMisure(contalibretto).idLibretto = idLib Then
                                    frm_PropCont.ListLib.Text = var_global.LibrettiMisure(contalibretto).Titolo
                                    Exit For

                                End If
                            Next

                        ElseIf idLib = 0 Then

                            frm_PropCont.ListLib.Text = MsgLoader.GetMsg(1325)

                        Else
                            ' A negative id appends message 650 as an extra entry and shows it.
                            frm_PropCont.ListLib.Items.Add(MsgLoader.GetMsg(650))
                            frm_PropCont.ListLib.Text = MsgLoader.GetMsg(650)
                        End If


                        ' -10 appends message 650 as an extra ListTipo entry and selects it. On
                        ' confirm, ListTipo.Text equal to message 650 skips the type change.
                        If TipoContSel = -10 Then
                            frm_PropCont.ListTipo.Items.Add(MsgLoader.GetMsg(650))
                            frm_PropCont.ListTipo.SelectedIndex = frm_PropCont.ListTipo.Items.Count - 1
                        Else
                            ' The generic list shows the outline's own type, with the same positions as
                            ' ListTipo (10 and 11 at 7 and 8), so confirming keeps it.
                            Select Case TipoContSel
                                Case 1, 2, 3, 4, 5, 6, 7
                                    frm_PropCont.listTipo_g.SelectedIndex = TipoContSel - 1
                                Case 10
                                    frm_PropCont.listTipo_g.SelectedIndex = 7
                                Case 11
                                    frm_PropCont.listTipo_g.SelectedIndex = 8
                            End Select
                            ' The generic panel always receives owner, locality, notes, areas and
                            ' perimeters; the four measures are formatted with three decimals by
                            ' MyOutFormat.
                            frm_PropCont.txt_proprietario.Text = Proprietario
                            frm_PropCont.txt_località.Text = località
                            frm_PropCont.txt_area.Text = MyOutFormat(areaAttributo, "0.000", 0)
                            frm_PropCont.txt_area_inclinata.Text = MyOutFormat(AreaInclinata, "0.000", 0)
                            frm_PropCont.txt_perimetro.Text = MyOutFormat(PerimOrizzontale, "0.000", 0)
                            frm_PropCont.txt_perimetro_inclinato.Text = MyOutFormat(PerimInclinato, "0.000", 0)

                            frm_PropCont.txt_nota1.Text = nota1
                            frm_PropCont.txt_nota2.Text = nota2

                            ' Type 1 always uses the generic panel. Types 2 to 7, 10 and 11 choose
                            ' a panel from checkLanguage, where 0 picks the Italian one. Any other
                            ' type leaves panel visibility as the form set it.
                            Select Case TipoContSel

                                Case 1 'passa in modalita generica
                                    frm_PropCont.pnl_Italia.Visible = False
                                    frm_PropCont.pnl_Generico.Visible = True
                                    frm_PropCont.pnl_Generico.BringToFront()

                                ' For types 7, 10 and 11 the census fields show "- - -". The
                                ' confirm step skips any field still holding that text, so class,
                                ' ra, rd, quality and parent stay unchanged. txt_sup_cens alone
                                ' gets the formatted area, so SupCens is set from it on confirm.
                                Case 7 '### controlla se modalità italiana o Generica
                                    Dim talIng As Integer
                                    talIng = checkLanguage()
                                    If talIng = 0 Then 'ITALIA
                                        frm_PropCont.pnl_Italia.Visible = True
                                        frm_PropCont.pnl_Generico.Visible = False
                                        frm_PropCont.pnl_Italia.BringToFront()
                                        ' For type 7, ListTipo index 6 maps back to Tipo 7 on
                                        ' confirm.
                                        frm_PropCont.ListTipo.SelectedIndex = TipoContSel - 1
                                        frm_PropCont.txt_classe.Text = "- - -"
                                        frm_PropCont.txt_ra.Text = "- - -"
                                        frm_PropCont.txt_rd.Text = "- - -"
                                        frm_PropCont.txt_sup_cens.Text = MyOutFormat(areaAttributo, "0.000", 0)
                                        frm_PropCont.txt_qualita.Text = "- - -"
                                        frm_PropCont.TxtMadre.Text = "- - -"
                                        frm_PropCont.lbl_ditta.Text = "- - -"

                                    Else  'ESTERO
                                        frm_PropCont.pnl_Italia.Visible = False
                                        frm_PropCont.pnl_Generico.Visible = True
                                        frm_PropCont.pnl_Generico.BringToFront()
                                    End If

                                Case 2, 3, 4, 5, 6
                                    '### controlla se modalità italiana o Generica
                                    Dim talIng As Integer
                                    talIng = checkLanguage()
                                    If talIng = 0 Then 'ITALIA
                                        frm_PropCont.pnl_Italia.Visible = True
                                        frm_PropCont.pnl_Generico.Visible = False
                                        frm_PropCont.pnl_Italia.BringToFront()
                                        frm_PropCont.ListTipo.SelectedIndex = TipoContSel - 1
                                        ' Types 2 to 6 show the outline's actual class, ra, rd,
                                        ' quality and parent, which are written back unchanged
                                        ' unless edited.
                                        frm_PropCont.txt_classe.Text = codclasse.ToString.Trim

                                        '''''### se le misure vengono salvate nella tabella come testo 
                                        frm_PropCont.txt_ra.Text = (ra.ToString.Trim).Replace(",", ".")
                                        frm_PropCont.txt_rd.Text = (rd.ToString.Trim).Replace(",", ".")
                                        '''''### Fine se le misure vengono salvate nella tabella come testo

                                        frm_PropCont.txt_sup_cens.Text = MyOutFormat(areaAttributo, "0.000", 0)
                                        frm_PropCont.txt_qualita.Text = qualita_cont
                                        frm_PropCont.TxtMadre.Text = NomeMadre
                                        frm_PropCont.lbl_ditta.Text = "- - -"
                                    Else 'ESTERO
                                        frm_PropCont.pnl_Italia.Visible = False
                                        frm_PropCont.pnl_Generico.Visible = True
                                        frm_PropCont.pnl_Generico.BringToFront()
                                    End If

                                ' Type 10 sits at ListTipo index 7; on confirm, index 7 (case 8)
                                ' is mapped back to Tipo 10.
                                Case 10 '### controlla se modalità italiana o Generica

                                    Dim talIng As Integer
                                    talIng = checkLanguage()
                                    If talIng = 0 Then 'ITALIA
                                        frm_PropCont.pnl_Italia.Visible = True
                                        frm_PropCont.pnl_Generico.Visible = False
                                        frm_PropCont.pnl_Italia.BringToFront()
                                        frm_PropCont.ListTipo.SelectedIndex = 7
                                        frm_PropCont.txt_classe.Text = "- - -"
                                        frm_PropCont.txt_ra.Text = "- - -"
                                        frm_PropCont.txt_rd.Text = "- - -"
                                        frm_PropCont.txt_sup_cens.Text = MyOutFormat(areaAttributo, "0.000", 0)
                                        frm_PropCont.txt_qualita.Text = "- - -"
                                        frm_PropCont.TxtMadre.Text = "- - -"
                                        frm_PropCont.lbl_ditta.Text = "- - -"

                                    Else  'ESTERO
                                        frm_PropCont.pnl_Italia.Visible = False
                                        frm_PropCont.pnl_Generico.Visible = True
                                        frm_PropCont.pnl_Generico.BringToFront()
                                    End If

                                ' Type 11 sits at index 8; on confirm, case 9 maps back to Tipo
                                ' 11, but only for a closed outline.
                                Case 11 '### controlla se modalità italiana o Generica
                                    Dim talIng As Integer
                                    talIng = checkLanguage()
                                    If talIng = 0 Then 'ITALIA
                                        frm_PropCont.pnl_Italia.Visible = True
                                        frm_PropCont.pnl_Generico.Visible = False
                                        frm_PropCont.pnl_Italia.BringToFront()
                                        frm_PropCont.ListTipo.SelectedIndex = 8
                                        frm_PropCont.txt_classe.Text = "- - -"
                                        frm_PropCont.txt_ra.Text = "- - -"
                                        frm_PropCont.txt_rd.Text = "- - -"
                                        frm_PropCont.txt_sup_cens.Text = MyOutFormat(areaAttributo, "0.000", 0)
                                        frm_PropCont.txt_qualita.Text = "- - -"
                                        frm_PropCont.TxtMadre.Text = "- - -"
                                        frm_PropCont.lbl_ditta.Text = "- - -"

                                    Else  'ESTERO
                                        frm_PropCont.pnl_Italia.Visible = False
                                        frm_PropCont.pnl_Generico.Visible = True
                                        frm_PropCont.pnl_Generico.BringToFront()
                                    End If
                            End Select

                        End If


                        ' One row per vertex. Row contestringa - 1 is headed "V" plus its 1-based
                        ' number, takes its point text from StrEstr at the same zero-based
                        ' position, and shows the segment code Cont.ColTl(contestringa) as a label
                        ' and a colour.
                        For contestringa = 1 To Z - 1

                            frm_PropCont.GridPunti.Rows.Add()
                            frm_PropCont.GridPunti.Rows.Item(contestringa - 1).HeaderCell.Value = "V" & contestringa.ToString.Trim
                            frm_PropCont.GridPunti.Item("pto", contestringa - 1).Value = StrEstr(contestringa - 1)

                            ' The first two letters of each label are the key the confirm step
                            ' parses back into the code, so the labels and that mapping must
                            ' change together. Codes outside 1 to 11 are shown as NC, which parses
                            ' back as 1.
                            Select Case Cont.ColTl(contestringa)

                                Case 1
                                    frm_PropCont.GridPunti.Item("tl", contestringa - 1).Value = "NC ( ——————————————————— )"
                                    frm_PropCont.GridPunti.Item("tl", contestringa - 1).Style.ForeColor = Drawing.Color.Black
                                Case 2
                                    frm_PropCont.GridPunti.Item("tl", contestringa - 1).Value = "RC ( ——————————————————— )"
                                    frm_PropCont.GridPunti.Item("tl", contestringa - 1).Style.ForeColor = Drawing.Color.Red
                                Case 3
                                    frm_PropCont.GridPunti.Item("tl", contestringa - 1).Value = "VC ( ——————————————————— )"
                                    frm_PropCont.GridPunti.Item("tl", contestringa - 1).Style.ForeColor = Drawing.Color.DarkGreen
                                Case 4
                                    frm_PropCont.GridPunti.Item("tl", contestringa - 1).Value = "NT ( —    —    —    —    —    —    — )"
                                    frm_PropCont.GridPunti.Item("tl", contestringa - 1).Style.ForeColor = Drawing.Color.Black
                                Case 5
                                    frm_PropCont.GridPunti.Item("tl", contestringa - 1).Value = "RT ( —    —    —    —    —    —    — )"
                                    frm_PropCont.GridPunti.Item("tl", contestringa - 1).Style.ForeColor = Drawing.Color.Red
                                Case 6
                                    frm_PropCont.GridPunti.Item("tl", contestringa - 1).Value = "VT ( —    —    —    —    —    —    — )"
                                    frm_PropCont.GridPunti.Item("tl", contestringa - 1).Style.ForeColor = Drawing.Color.DarkGreen
                                Case 7
                                    frm_PropCont.GridPunti.Item("tl", contestringa - 1).Value = "NP ( ·   ·   ·   ·   ·   ·   ·   ·   ·   · )"
                                    frm_PropCont.GridPunti.Item("tl", contestringa - 1).Style.ForeColor = Drawing.Color.Black
                                Case 8
                                    frm_PropCont.GridPunti.Item("tl", contestringa - 1).Value = "RP ( ·   ·   ·   ·   ·   ·   ·   ·   ·   · )"
                                    frm_PropCont.GridPunti.Item("tl", contestringa - 1).Style.ForeColor = Drawing.Color.Red
                                Case 9
                                    frm_PropCont.GridPunti.Item("tl", contestringa - 1).Value = "VP ( ·   ·   ·   ·   ·   ·   ·   ·   ·   · )"
                                    frm_PropCont.GridPunti.Item("tl", contestringa - 1).Style.ForeColor = Drawing.Color.DarkGreen
                                Case 10
                                    frm_PropCont.GridPunti.Item("tl", contestringa - 1).Value = "VI ( Vincolo DTM )"
                                    frm_PropCont.GridPunti.Item("tl", contestringa - 1).Style.ForeColor = Drawing.Color.Blue
                                Case 11
                                    frm_PropCont.GridPunti.Item("tl", contestringa - 1).Value = "ES ( Esclusione DTM )"
                                    frm_PropCont.GridPunti.Item("tl", contestringa - 1).Style.ForeColor = Drawing.Color.Magenta
                                Case Else
                                    frm_PropCont.GridPunti.Item("tl", contestringa - 1).Value = "NC ( ——————————————————— )"
                                    frm_PropCont.GridPunti.Item("tl", contestringa - 1).Style.ForeColor = Drawing.Color.Black

                            End Select
                        Next
                        frm_PropCont.lbl_info.Text = MsgLoader.GetMsg(1953)

                    End If
                Else

                    ' Several outlines: values common to all are shown, and "[xxx]" or -10 appear
                    ' as message 650.
                    If NomeCont = "[xxx]" Then
                        frm_PropCont.txt_nome_cont.Text = MsgLoader.GetMsg(650)
                    Else
                        frm_PropCont.txt_nome_cont.Text = NomeCont
                    End If

                    If layeroriginecont = -10 Then
                        frm_PropCont.lbl_layer.Text = MsgLoader.GetMsg(650)
                    Else

                        ' A concrete layer index is resolved to its name. On confirm the name is
                        ' resolved back through LayerByName.
                        LayerPropCont = L.LayerByIndex(layeroriginecont)
                        frm_PropCont.lbl_layer.Text = LayerPropCont.Nome
                    End If

                    If idLib > 0 Then

                        UBoundLib = var_global.LibrettiMisure.GetUpperBound(0)

                        ' Same booklet lookup as in the single-outline branch: the first matching
                        ' slot wins, and no match leaves the text as it was.
                        For contalibretto = 1 To UBoundLib

                            If var_global.LibrettiMisure(contalibretto).idLibretto = idLib Then
                                frm_PropCont.ListLib.Text = var_global.LibrettiMisure(contalibretto).Titolo
                                Exit For
                            End If
                        Next

                    ElseIf idLib = 0 Then

                        frm_PropCont.ListLib.Text = MsgLoader.GetMsg(1325)

                    Else
                        frm_PropCont.ListLib.Items.Add(MsgLoader.GetMsg(650))
                        frm_PropCont.ListLib.Text = MsgLoader.GetMsg(650)
                    End If

                    If TipoContSel = -10 Then
                        frm_PropCont.ListTipo.Items.Add(MsgLoader.GetMsg(650))
                        frm_PropCont.ListTipo.SelectedIndex = frm_PropCont.ListTipo.Items.Count - 1
                    Else

                        ' This list also places type 12 at index 11, and types 10 and 11 at 7 and
                        ' 8. On confirm, index 11 matches no case, so a type 12 outline keeps its
                        ' type.
                        Select Case TipoContSel

                            Case 1, 2, 3, 4, 5, 6, 7, 12
                                frm_PropCont.ListTipo.SelectedIndex = TipoContSel - 1
                            Case 10
                                frm_PropCont.ListTipo.SelectedIndex = 7
                            Case 11
                                frm_PropCont.ListTipo.SelectedIndex = 8

                        End Select
                    End If

                    ' Census values are not collected for several outlines; these boxes show
                    ' message 650 rather than a value.
                    frm_PropCont.txt_classe.Text = MsgLoader.GetMsg(650)
                    frm_PropCont.txt_ra.Text = MsgLoader.GetMsg(650)
                    frm_PropCont.txt_rd.Text = MsgLoader.GetMsg(650)
                    frm_PropCont.txt_sup_cens.Text = MsgLoader.GetMsg(650)

                    If qualita_cont = "[xxx]" Then
                        frm_PropCont.txt_qualita.Text = MsgLoader.GetMsg(650)
                    Else
                        frm_PropCont.txt_qualita.Text = qualita_cont
                    End If
                    If NomeMadre = "[xxx]" Then
                        frm_PropCont.TxtMadre.Text = MsgLoader.GetMsg(650)

                    Else
                        frm_PropCont.TxtMadre.Text = NomeMadre
                    End If
                    frm_PropCont.lbl_ditta.Text = MsgLoader.GetMsg(650)
                    ' Disabling the grid also turns off the per-vertex code write-back after
                    ' confirmation.
                    frm_PropCont.GridPunti.Enabled = False
                    ' For example, three outlines give message 1954, a new line, then "3 "
                    ' followed by message 1955.
                    frm_PropCont.lbl_info.Text = MsgLoader.GetMsg(1954) & vbNewLine & conte1.ToString.Trim & " " & MsgLoader.GetMsg(1955)

                End If


                ' Blocks until the dialog closes; the global Annulla flag then tells a cancel from
                ' a confirm.
                frm_PropCont.ShowDialog()

                ' Cancel path: nothing is written and no undo record is made. The selection is
                ' reset, the dialog is disposed, and the command returns to its selection phase.
                If Annulla Then
                    Annulla = False
                    LblIstruz.Text = MsgLoader.GetMsg(1956)
                    VarCmdS = 1
                    VarCmdOpDef = MsgLoader.GetMsg(601)
                    ResetSelezione()
                    frm_PropCont.Close()
                    frm_PropCont.Dispose()
                    Exit Sub
                End If
                '###############  punto di arrivo dopo l'INVIO

                If frm_PropCont.pnl_Italia.Visible = True Then
                    If frm_PropCont.lbl_layer.Text = MsgLoader.GetMsg(650) Then
                        layeroriginecont = -10
                    Else
                        layeroriginecont = LayerByName(frm_PropCont.lbl_layer.Text, False)
                        If layeroriginecont = -1 Then
                            layeroriginecont = -10
                        End If
                    End If
                Else
                    If frm_PropCont.lbl_layer_g.Text = MsgLoader.GetMsg(650) Then
                        layeroriginecont = -10
                    Else
                        layeroriginecont = LayerByName(frm_PropCont.lbl_layer_g.Text, False)
                        If layeroriginecont = -1 Then
                            layeroriginecont = -10
                        End If
                    End If
                End If


                ' The undo record begins with an Int16 43 and the current ThpFinCAD, then skips
                ' four bytes as a slot. After the loop, the stream seeks to byte offset 4 from the
                ' start and writes contaundo there before closing.
                ReindirFileUndo()

                MemUndo.Write(Convert.ToInt16(43))
                MemUndo.Write(ThpFinCAD)

                MemUndo.Seek(4, SeekOrigin.Current)

                ' Outlines are indexed from 1 to GetCount, so the loop covers every outline and
                ' filters by Sel.
                NrC = C.GetCount

                '###################
                'Se più contorni sono selezionati (quelli il cui NomeVal ha una certa corrispondenza con l'oggetto selezionato)
                'allora si cambiano tutti i nomi di tali contorni
                For conte = 1 To NrC
                    Dim ContornoComune As Contorno
                    ContornoComune = C.ContornoByIndex(conte)
                    ' Only outlines flagged Sel are touched. Each one's undo data is stored before
                    ' any of its properties change.
                    If ContornoComune.Sel = True Then

                        MemorizzaDatiUndoContorno(contaundo, ContornoComune, conte)

                        '###############
                        If layeroriginecont <> -10 Then
                            ContornoComune.layer = layeroriginecont
                        End If

                        '####################################################


                        If frm_PropCont.pnl_Italia.Visible = True Then

                            ' Index + 1 maps to Tipo as follows: 1 to 1, 2 to 6 unchanged, 7 to 7,
                            ' 8 to 10, 9 to 11. Types 2 to 6 and 11 need ContornoChiuso(conte);
                            ' otherwise the outline keeps its type and the warning flag is set.
                            ' For example, index 7 becomes Tipo 10 without a closure check.
                            If frm_PropCont.ListTipo.Text <> MsgLoader.GetMsg(650) Then
                                Select Case frm_PropCont.ListTipo.SelectedIndex + 1
                                    Case 1  'aperto completo
                                        ContornoComune.Tipo = 1
                                    Case 2, 3, 4, 5, 6

                                        If ContornoChiuso(conte) Then
                                            ContornoComune.Tipo = frm_PropCont.ListTipo.SelectedIndex + 1
                                        Else
                                            AvvisoPerimetroAperto = True
                                        End If

                                    Case 7  'vincolo
                                        ContornoComune.Tipo = 7
                                    Case 8
                                        ContornoComune.Tipo = 10
                                    Case 9 ' esclusione
                                        If ContornoChiuso(conte) Then
                                            ContornoComune.Tipo = 11
                                        Else
                                            AvvisoPerimetroAperto = True
                                        End If

                                End Select
                            End If


                            ' A text field is written only when its trimmed, lowercased text
                            ' differs from message 655 and from the "- - -" placeholder, so the
                            ' placeholders filled in above never overwrite outline data.
                            If frm_PropCont.txt_qualita.Text.ToLower.Trim <> MsgLoader.GetMsg(655) And frm_PropCont.txt_qualita.Text.ToLower.Trim <> "- - -" Then
                                ContornoComune.Qualita = frm_PropCont.txt_qualita.Text.Trim
                            End If
                            If frm_PropCont.TxtMadre.Text.ToLower.Trim <> MsgLoader.GetMsg(655) And frm_PropCont.TxtMadre.Text.ToLower.Trim <> "- - -" Then
                                ContornoComune.Madre = frm_PropCont.TxtMadre.Text.Trim
                            End If
                            If frm_PropCont.txt_classe.Text.ToLower.Trim <> MsgLoader.GetMsg(655) And frm_PropCont.txt_classe.Text.ToLower.Trim <> "- - -" Then
                                ' Class, RD and RA are parsed with Val, so non-numeric text
                                ' becomes 0 and parsing stops at the first character that is not
                                ' numeric.
                                ContornoComune.Classe = Val(frm_PropCont.txt_classe.Text.Trim)
                            End If
                            If frm_PropCont.txt_rd.Text.ToLower.Trim <> MsgLoader.GetMsg(655) And frm_PropCont.txt_rd.Text.ToLower.Trim <> "- - -" Then
                                ContornoComune.RD = Val(frm_PropCont.txt_rd.Text.Trim)
                            End If
                            If frm_PropCont.txt_ra.Text.ToLower.Trim <> MsgLoader.GetMsg(655) And frm_PropCont.txt_ra.Text.ToLower.Trim <> "- - -" Then
                                ContornoComune.RA = Val(frm_PropCont.txt_ra.Text.Trim)
                            End If
                        Else
                            ' The generic panel applies the same index-to-type mapping and the
                            ' same closure rule as ListTipo above.
                            If frm_PropCont.listTipo_g.Text <> MsgLoader.GetMsg(650) Then
                                Select Case frm_PropCont.listTipo_g.SelectedIndex + 1
                                    Case 1  'aperto completo
                                        ContornoComune.Tipo = 1
                                    Case 2, 3, 4, 5, 6
                                        If ContornoChiuso(conte) Then
                                            ContornoComune.Tipo = frm_PropCont.listTipo_g.SelectedIndex + 1
                                        Else
                                            AvvisoPerimetroAperto = True
                                        End If
                                    Case 7  'vincolo
                                        ContornoComune.Tipo = 7
                                    Case 8
                                        ContornoComune.Tipo = 10
                                    Case 9 ' esclusione
                                        If ContornoChiuso(conte) Then
                                            ContornoComune.Tipo = 11
                                        Else
                                            AvvisoPerimetroAperto = True
                                        End If
                                End Select

                            End If
                        End If


                        If frm_PropCont.pnl_Italia.Visible = True Then
                            ' In the Italian panel, SupCens is taken from txt_sup_cens under the
                            ' same skip rule as the other fields.
                            If frm_PropCont.txt_sup_cens.Text.ToLower.Trim <> MsgLoader.GetMsg(655) And frm_PropCont.txt_sup_cens.Text.ToLower.Trim <> "- - -" Then
                                ContornoComune.SupCens = Val(frm_PropCont.txt_sup_cens.Text.Trim)
                            End If

                            ' A blank name box leaves each outline's own name. Any other text,
                            ' except message 655, gives every selected outline the same name.
                            If frm_PropCont.txt_nome_cont.Text.ToLower.Trim <> MsgLoader.GetMsg(655) AndAlso frm_PropCont.txt_nome_cont.Text.Trim <> "" Then ContornoComune.Nome = frm_PropCont.txt_nome_cont.Text

                            ' Text equal to message 1325 clears the booklet to 0. Otherwise titles
                            ' are compared case-insensitively, skipping slots with idLibretto of 0
                            ' or less, and the first match wins. No match leaves idLibretto
                            ' unchanged.
                            If frm_PropCont.ListLib.Text.ToLower.Trim <> MsgLoader.GetMsg(655) Then
                                If frm_PropCont.ListLib.Text.ToLower.Trim = MsgLoader.GetMsg(1325) Then
                                    ContornoComune.idLibretto = 0
                                Else
                                    Dim BoundLib As Short
                                    BoundLib = LibrettiMisure.GetUpperBound(0)

                                    For idLibret As Short = 1 To BoundLib
                                        If LibrettiMisure(idLibret).idLibretto > 0 Then
                                            If LibrettiMisure(idLibret).Titolo.ToLower = frm_PropCont.ListLib.Text.ToLower Then
                                                ContornoComune.idLibretto = LibrettiMisure(idLibret).idLibretto
                                                Exit For
                                            End If
                                        End If
                                    Next
                                End If
                            End If


                        Else

                            ' In the generic panel the area is written to SupCens under the skip
                            ' rule.
                            If frm_PropCont.txt_area.Text.ToLower.Trim <> MsgLoader.GetMsg(655) And frm_PropCont.txt_area.Text.ToLower.Trim <> "- - -" Then
                                ContornoComune.SupCens = Val(frm_PropCont.txt_area.Text.Trim)
                            End If
                            If frm_PropCont.txt_nome_cont_g.Text.ToLower.Trim <> MsgLoader.GetMsg(655) AndAlso frm_PropCont.txt_nome_cont_g.Text.Trim <> "" Then ContornoComune.Nome = frm_PropCont.txt_nome_cont_g.Text
                            ' These fields are written unconditionally, so their box contents,
                            ' blanks included, replace the values on every selected outline. Val
                            ' turns empty or non-numeric text into 0.
                            ContornoComune.SupCensEsposta = Val(frm_PropCont.txt_area_inclinata.Text.Trim)
                            ContornoComune.Perimetro = Val(frm_PropCont.txt_perimetro.Text.Trim)
                            ContornoComune.PerimetroInclinato = Val(frm_PropCont.txt_perimetro_inclinato.Text.Trim)


                            ContornoComune.Proprietario = frm_PropCont.txt_proprietario.Text.Trim
                            ContornoComune.Località = frm_PropCont.txt_località.Text.Trim

                            ContornoComune.Nota1 = frm_PropCont.txt_nota1.Text.Trim
                            ContornoComune.Nota2 = frm_PropCont.txt_nota2.Text.Trim

                        End If

                        '####### modifiche Gennaio 2017

                        If frm_PropCont.GridPunti.Enabled = True Then

                            Dim ContornoAct As Contorno

                            Dim NewCarCod As Short, CodCarantecedente As Short
                            ' Reads the outline at conte2, the one shown in the grid, rather than
                            ' the loop's current outline. Codes are applied only when the row
                            ' count equals its NumV.
                            ContornoAct = C.ContornoByIndex(conte2)
                            If frm_PropCont.GridPunti.Rows.Count = ContornoAct.NumV Then
                                For conteof As Short = 0 To frm_PropCont.GridPunti.Rows.Count - 1
                                    ' Column 1 holds the segment label; its first two letters,
                                    ' uppercased, select the code, and unknown text falls back to
                                    ' 1.
                                    Dim stringa As String = frm_PropCont.GridPunti.Item(1, conteof).Value.ToString.Substring(0, 2).ToUpper
                                    Select Case stringa
                                        Case "NC"
                                            NewCarCod = 1
                                        Case "RC"
                                            NewCarCod = 2
                                        Case "VC"
                                            NewCarCod = 3
                                        Case "NT"
                                            NewCarCod = 4
                                        Case "RT"
                                            NewCarCod = 5
                                        Case "VT"
                                            NewCarCod = 6
                                        Case "NP"
                                            NewCarCod = 7
                                        Case "RP"
                                            NewCarCod = 8
                                        Case "VP"
                                            NewCarCod = 9
                                        Case "VI"
                                            NewCarCod = 10
                                        Case "ES"
                                            NewCarCod = 11
                                        Case Else
                                            NewCarCod = 1
                                    End Select
                                    ' Grid rows are zero-based while ColTl is addressed from 1, as
                                    ' in the fill loop, so row 0 updates ColTl(1).
                                    ContornoAct.ColTl(conteof + 1) = NewCarCod

                                Next
                            End If

                        End If

                    End If
                    ' The flag is cleared for every outline reached, so no outline stays selected
                    ' after the command.
                    ContornoComune.Sel = False
                Next conte

                '#############

                MemUndo.Seek(4, SeekOrigin.Begin)
                MemUndo.Write(contaundo)
                MemUndo.Close()

                ' Entity and point selections are cleared only if those kinds of selection were
                ' active.
                If SelezioneAttiva(1) Then
                    EntDis.UnselectAll()
                End If

                If SelezioneAttiva(2) Then
                    PT.UnselectAll()
                End If


                ' Redraws the views with the new types, layers and segment codes, then refreshes
                ' project management.
                RigeneraGrafica(False)
                AggiornaAutoGestioneProgetto()

                ' The command returns to its selection phase with message 601 as the default
                ' operation.
                VarCmdS = 1
                VarCmdOpDef = MsgLoader.GetMsg(601)

                frm_PropCont.Close()
                frm_PropCont.Dispose()

                ' Shown after the dialog is disposed, once for the whole batch of skipped open
                ' outlines.
                If AvvisoPerimetroAperto = True Then
                    MessageBox.Show("Per trasformare un contorno in particella, fabbricato o contorno di esclusione questo deve essere chiuso." &
                                    " I contorni aperti selezionati sono rimasti di tipologia invariata.", "Attenzione", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If

            End If
        End If

    End Sub


End Class

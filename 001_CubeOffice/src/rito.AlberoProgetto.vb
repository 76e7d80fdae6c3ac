' Implements part of the main ribbon form: reopening a recently used work file, converting
' selected CAD entities between entity type 8 and type 6 or into B-splines, labelling level
' curves, and rebuilding the project tree from the active document. Editing commands work as a
' small state machine on VarCmdS. At step 1 SelezionaSoloCAD gathers a selection of one entity
' type. At step 2, with the command string equal to GetMsg(601), the change is applied. Each
' conversion first writes an undo record into MemUndo, and that stream must be reopened by
' ReindirFileUndo before writing and closed afterwards. AggiornaGestioneProgetto clears
' TreeProject and refills it from points, contours, rasters, temporary files and DEM entries,
' giving every node a text key built from branch prefixes and indexes.
Imports Microsoft.Win32
Imports System.IO

Imports CubeOffice.var_global

Imports CubeDoc
Imports CubeDoc.Types

Imports CubeDoc.var_CubeDocModule


Imports RefSystemDatum

Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm

#Region " Variabili di stato di RITO "

#End Region

#Region " Variabili relative a CAD "
#End Region

#Region " Variabili per Ribbon "

#End Region

#Region " Variabili ex_Modulo_3 "

    'variabili locali ----------------------------------
    'variabili per STiledCAP
#End Region

#Region " Variabili per Lista Scale Disegno"

    ''' <summary>
    ''' Opens the work file stored in the LavRec13 setting. If Salvato is True it opens straight
    ''' away. Otherwise the user is asked to confirm: answering No abandons the open, and any other
    ''' answer proceeds. The handlers for slots 14 and 15 below follow the same steps with their own
    ''' settings.
    ''' </summary>
    Private Sub ToolStripMenuRecenti13_Click()
        Dim StrApp As String
        StrApp = My.Settings.LavRec13
        If (Salvato = True) Then
            ApriFileRecente(StrApp)
        Else
            If (MessageBox.Show(MsgLoader.GetMsg(499), MsgLoader.GetMsg(500), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.No) Then
            Else
                ApriFileRecente(StrApp)
            End If
        End If
    End Sub
    Private Sub ToolStripMenuRecenti14_Click()
        Dim StrApp As String
        StrApp = My.Settings.LavRec14
        If (Salvato = True) Then
            ApriFileRecente(StrApp)
        Else
            If (MessageBox.Show(MsgLoader.GetMsg(499), MsgLoader.GetMsg(500), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.No) Then
            Else
                ApriFileRecente(StrApp)
            End If
        End If
    End Sub
    Private Sub ToolStripMenuRecenti15_Click()
        Dim StrApp As String
        StrApp = My.Settings.LavRec15
        If (Salvato = True) Then
            ApriFileRecente(StrApp)
        Else
            If (MessageBox.Show(MsgLoader.GetMsg(499), MsgLoader.GetMsg(500), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.No) Then
            Else
                ApriFileRecente(StrApp)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Loads a .thp work file and refreshes the whole interface. The order matters: temporary files
    ''' are removed and state variables are reset before loading, and the views, layers, commands
    ''' and project tree are rebuilt only after loading. A failed load still runs every refresh
    ''' step, but it leaves the form marked as an unnamed, unsaved work.
    ''' </summary>
    Private Sub ApriFileRecente(ByVal NomeFileThp As String)
        Dim DummyBool As Boolean
        ' Picking the file that is already open does nothing, so a repeated click from the recent
        ' list neither reloads it nor clears work that has not been saved.
        If (FileThpAperto = NomeFileThp) Then Exit Sub
        ' A missing file is reported and the method stops before anything is reset, so the current
        ' work stays untouched.
        If (System.IO.File.Exists(NomeFileThp) = False) Then
            MessageBox.Show(MsgLoader.GetMsg(1992), MsgLoader.GetMsg(1993), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

        Call CancellaFileTemp()

        Call VariabiliDiPartenza()
        Call VariabiliDefault()

        Dim InOutDati As New InOutData
        ' ApriFileLavoro is passed the autosave interval, file version, plan scale and the full
        ' dimension style (offsets, symbols, precision, text height, font, prefix, suffix). Its
        ' Boolean result drives every success and failure branch below.
        DummyBool = InOutDati.ApriFileLavoro(NomeFileThp, MinAutosave, VersioneFile, _
                                   ScalaPianta, SpessoriVideo, DMOffSet1, DMOffSet2, DMTipoSimb, DMPrec, DMSopprimi, _
                       DMSimb, DMHText, DMPosQt, DMFont, DMPrefix, DMSuffix, DMTpSimbQt, DMSimbQt, _
                       Elevazione, ModoQuota, PosFincSez, PtModoRil, PtDimEtic)

        ' The .tbk copy is only made after a successful load, so a reference copy is never taken
        ' from a file that failed to open.
        If DummyBool Then 'creo o aggiorno un file "tbk" identico a "thp" per confronto su quest'ultimo 
            Dim Stri As String
            ' Replaces the last three characters of the path with "tbk". For example,
            ' "D:\lavori\rilievo.thp" becomes "D:\lavori\rilievo.tbk". The rule assumes a
            ' three-letter extension; a longer extension would have its final three letters
            ' replaced.
            Stri = NomeFileThp.Substring(0, (NomeFileThp.Length - 3)) & "tbk"
            ' The third argument True overwrites an existing .tbk, so the copy always matches the
            ' file just opened.
            System.IO.File.Copy(NomeFileThp, Stri, True)
        End If

        ' These refresh calls run whatever the load result, so the layout, views, layer list and
        ' commands always reflect the variables as they stand after loading.
        Call LayoutByVariabili()

        Call GestioneViste(MsgLoader.GetMsg(1383))

        Call InviaComando(MsgLoader.GetMsg(1088), False)

        Call PopolaListaLayer()

        Call ResettaComandi()
        ' The project tree is rebuilt here only when automatic regeneration is switched on in the
        ' toolbar.
        Call AggiornaAutoGestioneProgetto()

        ' On success the file name is recorded and the title bar shows product name and path. On
        ' failure the form becomes an unnamed, unsaved work.
        If DummyBool = True Then
            FileThpAperto = NomeFileThp
            Salvato = True
            Me.Text = var_globalGPS.NomeProdotto & " - [" & FileThpAperto & "]"
        Else
            FileThpAperto = ""
            Salvato = False
            Me.Text = MsgLoader.GetMsg(430)
            ' On failure the scale box is still written from ScalaPianta; for example, a
            ' ScalaPianta of 500 shows "1:500".
            ListScale.Text = "1:" & ScalaPianta.ToString.Trim
            ' CharFact is the plan scale multiplied by the distance unit. For example, ScalaPianta
            ' 500 and UniMisDist 0.001 give 0.5.
            CharFact = ScalaPianta * UniMisDist
        End If
        ' The Limiti3DCalc setting is cleared on every open attempt, whether it succeeds or fails.
        My.Settings.Limiti3DCalc = False
        If DummyBool = True Then
            ' The recent-files list is updated only for a file that actually opened.
            Call AggiornaLavoriRecenti()
        End If

        System.Windows.Forms.Cursor.Current = Cursors.Default

    End Sub


#End Region

#Region " Variabili per funzione Pline into Arco o viceversa - B_Spline "

    ''' <summary>
    ''' Converts selected type 8 entities into type 6. Step 1 restricts selection to type 8. Step 2,
    ''' confirmed with GetMsg(601), stores undo data for each converted entity and then changes it.
    ''' </summary>
    Private Sub PolilineeToCurve(ByVal StriCmd As String, ByVal entGrafiche As CubeEntDisPianta)
        Dim app As Integer
        Dim i As Integer
        Dim Dis As CubeDoc.Types.Disegno

        If VarCmdS = 1 Then
            SelezionaSoloCAD(StriCmd, entGrafiche, 8)
        ElseIf (VarCmdS = 2 And StriCmd = MsgLoader.GetMsg(601)) Then
            If SelezioneAttiva(1) = False Then
                MessageBox.Show(MsgLoader.GetMsg(2463), MsgLoader.GetMsg(458), MessageBoxButtons.OK, _
                                MessageBoxIcon.Exclamation)
                ' When nothing is selected, VarCmdS drops back by one so the next input starts
                ' selecting again instead of repeating the confirmation.
                VarCmdS = VarCmdS - 1
                Exit Sub
            End If

            ' ReindirFileUndo has to run before the writes below, because they go to MemUndo and
            ' the stream is closed at the end of this command.
            ReindirFileUndo()

            ' Undo record header: the Short code 9 followed by ThpFinCAD, the active CAD view. The
            ' later Seek(4, Begin) patches offset 4, so these header writes must end exactly at
            ' byte 4 for the patch to land in the reserved gap.
            MemUndo.Write(CShort(9))
            MemUndo.Write(ThpFinCAD)
            ' Leaves four bytes for a value that is only known after the loop; they are filled in
            ' afterwards rather than written now.
            MemUndo.Seek(4, System.IO.SeekOrigin.Current) 'lascio posto per Utot

            ' app starts at zero and is handed to MemorizzaDatiUndoCAD for each converted entity.
            ' Whatever it holds after the loop is written into the reserved slot.
            app = 0
            With entGrafiche
                ' The entity collection is indexed from 1 to GetCount. Every selected entity is
                ' deselected, whatever its type, but only type 8 entities are stored for undo and
                ' converted.
                For i = 1 To .GetCount
                    Dis = .EntDisPiantaByIndex(i)
                    If (Dis.Sel = True) Then
                        Dis.Sel = False
                        If (Dis.Tipo = 8) Then
                            ' Undo data is stored before Tipo and the vertex are changed, so the
                            ' record holds the entity's original values.
                            Call MemorizzaDatiUndoCAD(app, Dis, i)
                            Dis.Tipo = 6
                            ' The first vertex's x is set to 0.5 together with the type change to
                            ' 6.
                            Dis.Vertex(0).x = 0.5
                        End If
                    End If
                Next i
            End With

            ' Goes back to offset 4 and writes app into the gap reserved after the header.
            MemUndo.Seek(4, System.IO.SeekOrigin.Begin)
            MemUndo.Write(app)

            ' Closing MemUndo ends the undo record; a later command has to reopen the stream
            ' through ReindirFileUndo.
            MemUndo.Close()

            LblIstruz.Text = MsgLoader.GetMsg(1291)
            ' Returns to step 1 and makes GetMsg(601) the default operation again, so the command
            ' can be repeated with a new selection.
            VarCmdS = 1
            VarCmdOpDef = MsgLoader.GetMsg(601)
            RigeneraGrafica(False)
        End If
    End Sub

    ''' <summary>
    ''' Reverse of PolilineeToCurve: selected type 6 entities become type 8. The undo handling is
    ''' the same, but no vertex value is rewritten.
    ''' </summary>
    Private Sub CurveToPolilinee(ByVal StriCmd As String, ByVal entGrafiche As CubeEntDisPianta)
        Dim app As Integer
        Dim i As Integer
        Dim Dis As CubeDoc.Types.Disegno

        If VarCmdS = 1 Then
            ' Step 1 restricts the selection to type 6 entities.
            SelezionaSoloCAD(StriCmd, entGrafiche, 6)
        ElseIf (VarCmdS = 2 And StriCmd = MsgLoader.GetMsg(601)) Then
            If SelezioneAttiva(1) = False Then
                MessageBox.Show(MsgLoader.GetMsg(2463), MsgLoader.GetMsg(458), MessageBoxButtons.OK, _
                                MessageBoxIcon.Exclamation)
                VarCmdS = VarCmdS - 1
                Exit Sub
            End If

            ReindirFileUndo()

            MemUndo.Write(CShort(9))
            MemUndo.Write(ThpFinCAD)
            ' Same reserved four-byte gap as in PolilineeToCurve, patched at offset 4 once the
            ' loop is done.
            MemUndo.Seek(4, System.IO.SeekOrigin.Current) 'lascio posto per Utot

            app = 0
            With entGrafiche
                For i = 1 To .GetCount
                    Dis = .EntDisPiantaByIndex(i)
                    If (Dis.Sel = True) Then
                        Dis.Sel = False
                        If (Dis.Tipo = 6) Then
                            ' Undo data is stored first, so the record keeps Tipo 6 before the
                            ' entity is switched to 8.
                            Call MemorizzaDatiUndoCAD(app, Dis, i)
                            Dis.Tipo = 8
                        End If
                    End If
                Next i
            End With


            ' Writes the final app value into the reserved header slot.
            MemUndo.Seek(4, System.IO.SeekOrigin.Begin)
            MemUndo.Write(app)

            MemUndo.Close()

            LblIstruz.Text = MsgLoader.GetMsg(1292)
            VarCmdS = 1
            VarCmdOpDef = MsgLoader.GetMsg(601)
            RigeneraGrafica(False)
        End If

    End Sub

    ''' <summary>
    ''' Turns selected type 8 entities into B-splines through CalcCurve.PoliToB_Spline, after
    ''' storing undo data for each one. Only entities with more than two vertices are converted.
    ''' </summary>
    Private Sub PolilineeToB_Spline(ByVal StriCmd As String, ByVal entGrafiche As CubeEntDisPianta)
        Dim PosRec As Integer
        Dim i As Integer
        Dim ArcoToBSp As CalcCurve

        If VarCmdS = 1 Then
            SelezionaSoloCAD(StriCmd, entGrafiche, 8)
        ElseIf (VarCmdS = 2 And StriCmd = MsgLoader.GetMsg(601)) Then
            If SelezioneAttiva(1) = False Then
                MessageBox.Show(MsgLoader.GetMsg(2463), MsgLoader.GetMsg(458), MessageBoxButtons.OK, _
                                MessageBoxIcon.Exclamation)
                VarCmdS = VarCmdS - 1
                Exit Sub
            End If
            ' The wait cursor is shown only during step 2, where the conversion may take time. It
            ' is restored before regeneration.
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

            ArcoToBSp = New CalcCurve

            ReindirFileUndo()

            MemUndo.Write(CShort(9))
            MemUndo.Write(ThpFinCAD)
            ' Same reserved four-byte gap as in PolilineeToCurve; here it receives PosRec.
            MemUndo.Seek(4, System.IO.SeekOrigin.Current) 'lascio posto per Utot

            PosRec = 0
            With entGrafiche
                For i = 1 To .GetCount
                    Dim Dis As CubeDoc.Types.Disegno
                    Dis = .EntDisPiantaByIndex(i)
                    If (Dis.Sel = True) Then
                        Dis.Sel = False
                        If (Dis.Tipo = 8) Then
                            ' Undo data is stored for every selected type 8 entity, including
                            ' those with two or fewer vertices that are left unchanged.
                            Call MemorizzaDatiUndoCAD(PosRec, Dis, i)
                            ' PoliToB_Spline receives the entity's index in the collection rather
                            ' than the entity itself. For example, an entity with Num = 2 is
                            ' skipped, and one with Num = 3 is converted.
                            If (Dis.Num > 2) Then Call ArcoToBSp.PoliToB_Spline(i)
                        End If
                    End If
                Next i
            End With

            ' Writes the final PosRec value into the slot reserved at offset 4.
            MemUndo.Seek(4, System.IO.SeekOrigin.Begin)
            MemUndo.Write(PosRec)

            MemUndo.Close()

            ArcoToBSp = Nothing
            LblIstruz.Text = MsgLoader.GetMsg(1293)
            VarCmdS = 1
            VarCmdOpDef = MsgLoader.GetMsg(601)
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            RigeneraGrafica(False)
        End If

    End Sub

    ''' <summary>
    ''' Two-point command for level-curve labels. Step 1 stores the first point in P1Click. Step 2
    ''' reads a second point and passes both plan positions, with the current dimension style, to
    ''' CalcCurve.QuotaCurveLivello.
    ''' </summary>
    Private Sub QuotaCurveLiv(ByVal StriCmd As String)
        Dim Pt2 As co3d
        Dim tipo As Short

        If VarCmdS = 1 Then
            ' Input that EstraiCoordinate cannot turn into a point leaves VarCmdS unchanged, so
            ' the command keeps waiting for the same point.
            If EstraiCoordinate(StriCmd, Pt2, tipo) = True Then
                P1Click = Pt2
                VarCmdS = 2
                LblIstruz.Text = MsgLoader.GetMsg(2464)
                VarCmdOpDef = ""
            End If
        ElseIf VarCmdS = 2 Then
            If EstraiCoordinate(StriCmd, Pt2, tipo) = True Then
                ' tipo 0 marks coordinates typed at the keyboard; only these get
                ' ControlloDirezione relative to the first point.
                If (tipo = 0) Then 'con inserimento alla tastiera eseguo CONTROLLI DIREZIONE 
                    ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, Pt2.x, Pt2.y, Pt2.z, 0)
                End If
                ' The second point is accepted if it differs from the first in plan, or if the
                ' heights differ by at least Teta. For example, (10,5,100) and (10,5,100.5) with
                ' Teta below 0.5 pass on height alone.
                If (fCAD.PuntiCoincidenti(P1Click.x, P1Click.y, Pt2.x, Pt2.y) = False) _
                                Or (Math.Abs(P1Click.z - Pt2.z) >= Teta) Then

                    Dim ArcoQuotaLiv As CalcCurve

                    ArcoQuotaLiv = New CalcCurve

                    ' Only x and y of the two points reach QuotaCurveLivello, so a pair accepted
                    ' only because of its height difference is passed as one plan position twice.
                    Call ArcoQuotaLiv.QuotaCurveLivello(P1Click.x, P1Click.y, Pt2.x, Pt2.y, _
                                                    DMFont, DMHText, DMPrec, DMPrefix, DMSuffix)

                    RigeneraGrafica(False)
                    ' After a label is placed the command returns to step 1 for a new pair. If the
                    ' points are rejected it stays at step 2 and waits for another second point.
                    VarCmdS = 1
                    LblIstruz.Text = MsgLoader.GetMsg(1217)
                    VarCmdOpDef = ""
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Runs the level-curve processing in CalcCurve on a new instance; this method passes it no
    ''' arguments.
    ''' </summary>
    Private Sub ElaboraCurveLivello()

        Dim SpezzArco As CalcCurve

        SpezzArco = New CalcCurve
        Call SpezzArco.ElaboraCurveLivello()
    End Sub
#End Region

#Region " Definizione Comandi Installati dall'esterno "
    ''' <summary>
    ''' Selects type 6 entities and then opens the frm_RegCurve dialog over the active CAD view. The
    ''' entity collection is read from the active document on each call instead of being passed in.
    ''' </summary>
    Private Sub RegolaArrotondamentoCurve(ByVal StriCmd As String)
        Dim entGrafiche As CubeEntDisPianta

        entGrafiche = getActiveDocument.GetEntDisPianta()

        If (VarCmdS = 1) Then
            SelezionaSoloCAD(StriCmd, entGrafiche, 6)
        ElseIf (VarCmdS = 2 And StriCmd = MsgLoader.GetMsg(601)) Then
            If SelezioneAttiva(1) = False Then
                MessageBox.Show(MsgLoader.GetMsg(2465), MsgLoader.GetMsg(458), MessageBoxButtons.OK, _
                                MessageBoxIcon.Exclamation)
                ' With an empty selection the command steps back to selection, as in the
                ' conversion commands.
                VarCmdS = VarCmdS - 1
                Exit Sub
            End If

            ' The dialog opens at the screen position of the top-left corner of the plan or 3D
            ' picture box, whichever ThpFinCAD says is active. For any other value no dialog is
            ' shown.
            If ThpFinCAD = CAD_PIANTA Then
                frm_RegCurve.Location = PicCADPianta.PointToScreen(New Point(0, 0))
                frm_RegCurve.ShowDialog()
            ElseIf ThpFinCAD = CAD_3D Then
                frm_RegCurve.Location = PicCAD3D.PointToScreen(New Point(0, 0))
                frm_RegCurve.ShowDialog()
            End If
            ' Dispose runs even when no dialog was shown, so the form is released on every path
            ' through step 2.
            frm_RegCurve.Dispose()

            VarCmdS = 1
        End If

    End Sub

#End Region

#Region " Albero progetto "
    ''' <summary>
    ''' Rebuilds the project tree only when tbRegenAutoProject is checked. Automatic refreshes such
    ''' as ApriFileRecente call this, while the regenerate button calls AggiornaGestioneProgetto
    ''' directly.
    ''' </summary>
    Private Sub AggiornaAutoGestioneProgetto()
        If (tbRegenAutoProject.Checked) Then AggiornaGestioneProgetto()
    End Sub
    ''' <summary>
    ''' Clears TreeProject and rebuilds it from the active document. Top-level branches are keyed
    ''' "pt", "cp", "ir", "dp" and "dem", and each is added only when it has content. Child keys add
    ''' the branch prefix, a type letter and the item's index, so every key stays unique in its
    ''' branch.
    ''' </summary>
    Private Sub AggiornaGestioneProgetto()
        ' A hidden project toolbar skips the whole rebuild, so the tree is refreshed only while it
        ' can be seen.
        If tbProject.Visible = False Then Exit Sub

        Dim Doc As CubeDoc.CubeDocument
        Dim layers As CubeLayers
        Dim Punti As CubePuntiTopo
        Dim Contorni As CubeContorni
        Dim entRaster As CubeEntRaster
        Dim Stri As String
        Dim StriBase As String
        Dim StriRamo As String
        Dim StriRamo2 As String

        Dim i, k As Integer
        Dim DummyInt As Integer
        Dim IdLib As Integer

        Doc = getActiveDocument()
        layers = Doc.GetLayers()
        Punti = Doc.GetPuntiTopo
        Contorni = Doc.GetContorni
        entRaster = Doc.GetEntRaster()

        ' The tree is emptied first; every branch below is recreated from scratch, so keys are
        ' never duplicated from an earlier build.
        TreeProject.Nodes.Clear()

        StriBase = ""
        Stri = ""
        StriRamo = ""
        StriRamo2 = ""

        If Punti.GetCount > 0 Then
            'disegno list dei punti rilevati
            StriBase = "pt"
            TreeProject.Nodes.Add(StriBase, MsgLoader.GetMsg(253), "list_punti", "list_punti")
            With Punti
                ' Points without a name get no node. Keys use the point's index, for example point
                ' 3 gives "pts;3", and its image child becomes "pts;3;img".
                For i = 1 To .GetCount
                    If .PointByIndex(i).Nome <> "" Then
                        Stri = StriBase & "s;" & i.ToString.Trim
                        TreeProject.Nodes(StriBase).Nodes.Add(Stri, .PointByIndex(i).Nome, "punto", "punto")
                        ' A child node showing the Risorsa text is added only when the point has
                        ' one.
                        If .PointByIndex(i).Risorsa <> "" Then
                            StriRamo = Stri & ";img"
                            TreeProject.Nodes(StriBase).Nodes.Item(Stri).Nodes.Add(StriRamo, .PointByIndex(i).Risorsa, "raster_sing", "raster_sing")

                        End If
                    End If


                Next i
            End With
        End If

        ' Builds the contour branch "cp" with three fixed sub-branches, "cppr", "cped" and "cpdt".
        ' Each contour is then placed under one of them according to its Tipo.
        If Contorni.GetCount > 0 Then
            'disegno list delle coppie di contorni
            StriBase = "cp"
            TreeProject.Nodes.Add(StriBase, MsgLoader.GetMsg(614), "part_e_cont", "part_e_cont")
            Stri = StriBase & "pr"
            TreeProject.Nodes(StriBase).Nodes.Add(Stri, MsgLoader.GetMsg(615), "cont_pregeo", "cont_pregeo")
            'a questo punto aggiungo i sotto-sottoalberi che non son dipendenti dalla selezione della lista
            Stri = StriBase & "ed"
            TreeProject.Nodes(StriBase).Nodes.Add(Stri, MsgLoader.GetMsg(617), "edm", "edm")
            Stri = StriBase & "dt"
            TreeProject.Nodes(StriBase).Nodes.Add(Stri, MsgLoader.GetMsg(618), "cont_dtm", "cont_dtm")

            Dim StriLibretto As String
            With Contorni
                ' Contours whose Tipo is 0 or below are skipped entirely.
                For k = 1 To .GetCount
                    Dim ConCont As CubeDoc.Contorno = .ContornoByIndex(k)
                    If ConCont.Tipo > 0 Then
                        StriLibretto = MsgLoader.GetMsg(10288) ' "Libretto: Scegli"
                        ' Searches LibrettiMisure from index 1 for the first entry whose positive
                        ' idLibretto matches the contour's. If none matches, the default
                        ' GetMsg(10288) text is kept as the label.
                        For DummyInt = 1 To LibrettiMisure.GetUpperBound(0)
                            If (LibrettiMisure(DummyInt).idLibretto > 0 AndAlso ConCont.idLibretto = LibrettiMisure(DummyInt).idLibretto) Then
                                StriLibretto = LibrettiMisure(DummyInt).Titolo
                                Exit For
                            End If
                        Next

                        ' The contour's layer record supplies .Nome for each layer child node
                        ' below.
                        With layers.LayerByIndex(CInt(ConCont.layer))

                            Select Case ConCont.Tipo
                                ' Tipo 1 goes under "cppr". For example, contour 5 gets key
                                ' "cpprc;5", with children "cpprc;5;layer;5", "cpprc;5;titlib;5"
                                ' and one node per resolved point.
                                Case 1 'PREGEO
                                    Stri = StriBase & "pr"
                                    StriRamo = Stri & "c;" & k.ToString.Trim
                                    TreeProject.Nodes(StriBase).Nodes.Item(Stri).Nodes.Add(StriRamo, ConCont.Nome, _
                                                                      "cont_pregeo_sing", "cont_pregeo_sing")

                                    StriRamo2 = StriRamo & ";layer;" & k.ToString.Trim
                                    TreeProject.Nodes(StriBase).Nodes.Item(Stri).Nodes.Item(StriRamo).Nodes.Add(StriRamo2, .Nome, _
                                                                       "layer", "layer")
                                    StriRamo2 = StriRamo & ";titlib;" & k.ToString.Trim
                                    TreeProject.Nodes(StriBase).Nodes.Item(Stri).Nodes.Item(StriRamo).Nodes.Add(StriRamo2, StriLibretto, _
                                                                      "libretto", "libretto")
                                    ' estrai is called with "|" and the contour's point list, and
                                    ' StrEstr is then read by index. The loop runs from 0 to the
                                    ' returned value minus 2; for example, a return of 5 visits
                                    ' indices 0 to 3.
                                    For DummyInt = 0 To estrai("|", ConCont.StriPunti) - 1 - 1
                                        ' Each point name is looked up within the contour's
                                        ' libretto. Only a positive id gets a node, and that id
                                        ' becomes the last part of the key.
                                        IdLib = idPuntoConNome(StrEstr(DummyInt), ConCont.idLibretto)
                                        If IdLib > 0 Then
                                            StriRamo2 = StriRamo & ";" & IdLib.ToString.Trim
                                            TreeProject.Nodes(StriBase).Nodes.Item(Stri).Nodes.Item(StriRamo).Nodes.Add(StriRamo2, StrEstr(DummyInt), _
                                                                               "punto", "punto")
                                        End If
                                    Next DummyInt
                                ' Tipo 2 to 7 all go under "cped" and build the same children.
                                ' They differ only in key letter (p, f, i, s, a, l) and icon.
                                Case 2 'PROPRIETA
                                    Stri = StriBase & "ed"
                                    StriRamo = Stri & "p;" & k.ToString.Trim
                                    TreeProject.Nodes(StriBase).Nodes.Item(Stri).Nodes.Add(StriRamo, ConCont.Nome, _
                                                                      "particella", "particella")
                                    'poi ci metto i rami: layer libretto
                                    StriRamo2 = StriRamo & ";layer;" & k.ToString.Trim
                                    TreeProject.Nodes(StriBase).Nodes.Item(Stri).Nodes.Item(StriRamo).Nodes.Add(StriRamo2, .Nome, _
                                                                       "layer", "layer")
                                    StriRamo2 = StriRamo & ";titlib;" & k.ToString.Trim
                                    TreeProject.Nodes(StriBase).Nodes.Item(Stri).Nodes.Item(StriRamo).Nodes.Add(StriRamo2, StriLibretto, _
                                                                      "libretto", "libretto")
                                    For DummyInt = 0 To estrai("|", ConCont.StriPunti) - 1 - 1
                                        IdLib = idPuntoConNome(StrEstr(DummyInt), ConCont.idLibretto)
                                        If IdLib > 0 Then
                                            StriRamo2 = StriRamo & ";" & IdLib.ToString.Trim
                                            TreeProject.Nodes(StriBase).Nodes.Item(Stri).Nodes.Item(StriRamo).Nodes.Add(StriRamo2, StrEstr(DummyInt), _
                                                                               "punto", "punto")
                                        End If
                                    Next DummyInt
                                Case 3 'FAB
                                    Stri = StriBase & "ed"
                                    StriRamo = Stri & "f;" & k.ToString.Trim
                                    TreeProject.Nodes(StriBase).Nodes.Item(Stri).Nodes.Add(StriRamo, ConCont.Nome, _
                                                                      "fabbricato", "fabbricato")
                                    'poi ci metto i rami: layer libretto
                                    StriRamo2 = StriRamo & ";layer;" & k.ToString.Trim
                                    TreeProject.Nodes(StriBase).Nodes.Item(Stri).Nodes.Item(StriRamo).Nodes.Add(StriRamo2, .Nome, _
                                                                       "layer", "layer")
                                    StriRamo2 = StriRamo & ";titlib;" & k.ToString.Trim
                                    TreeProject.Nodes(StriBase).Nodes.Item(Stri).Nodes.Item(StriRamo).Nodes.Add(StriRamo2, StriLibretto, _
                                                                      "libretto", "libretto")
                                    For DummyInt = 0 To estrai("|", ConCont.StriPunti) - 1 - 1
                                        IdLib = idPuntoConNome(StrEstr(DummyInt), ConCont.idLibretto)
                                        If IdLib > 0 Then
                                            StriRamo2 = StriRamo & ";" & IdLib.ToString.Trim
                                            TreeProject.Nodes(StriBase).Nodes.Item(Stri).Nodes.Item(StriRamo).Nodes.Add(StriRamo2, StrEstr(DummyInt), _
                                                                               "punto", "punto")
                                        End If
                                    Next DummyInt
                                Case 4 'AREA
                                    Stri = StriBase & "ed"
                                    StriRamo = Stri & "i;" & k.ToString.Trim
                                    TreeProject.Nodes(StriBase).Nodes.Item(Stri).Nodes.Add(StriRamo, ConCont.Nome, _
                                                                      "area_interna", "area_interna")
                                    'poi ci metto i rami: layer libretto
                                    StriRamo2 = StriRamo & ";layer;" & k.ToString.Trim
                                    TreeProject.Nodes(StriBase).Nodes.Item(Stri).Nodes.Item(StriRamo).Nodes.Add(StriRamo2, .Nome, _
                                                                       "layer", "layer")
                                    StriRamo2 = StriRamo & ";titlib;" & k.ToString.Trim
                                    TreeProject.Nodes(StriBase).Nodes.Item(Stri).Nodes.Item(StriRamo).Nodes.Add(StriRamo2, StriLibretto, _
                                                                      "libretto", "libretto")
                                    For DummyInt = 0 To estrai("|", ConCont.StriPunti) - 1 - 1
                                        IdLib = idPuntoConNome(StrEstr(DummyInt), ConCont.idLibretto)
                                        If IdLib > 0 Then
                                            StriRamo2 = StriRamo & ";" & IdLib.ToString.Trim
                                            TreeProject.Nodes(StriBase).Nodes.Item(Stri).Nodes.Item(StriRamo).Nodes.Add(StriRamo2, StrEstr(DummyInt), _
                                                                               "punto", "punto")
                                        End If
                                    Next DummyInt
                                Case 5 'STRADA
                                    Stri = StriBase & "ed"
                                    StriRamo = Stri & "s;" & k.ToString.Trim
                                    TreeProject.Nodes(StriBase).Nodes.Item(Stri).Nodes.Add(StriRamo, ConCont.Nome, _
                                                                      "strada", "strada")
                                    'poi ci metto i rami: layer libretto
                                    StriRamo2 = StriRamo & ";layer;" & k.ToString.Trim
                                    TreeProject.Nodes(StriBase).Nodes.Item(Stri).Nodes.Item(StriRamo).Nodes.Add(StriRamo2, .Nome, _
                                                                       "layer", "layer")
                                    StriRamo2 = StriRamo & ";titlib;" & k.ToString.Trim
                                    TreeProject.Nodes(StriBase).Nodes.Item(Stri).Nodes.Item(StriRamo).Nodes.Add(StriRamo2, StriLibretto, _
                                                                      "libretto", "libretto")
                                    For DummyInt = 0 To estrai("|", ConCont.StriPunti) - 1 - 1
                                        IdLib = idPuntoConNome(StrEstr(DummyInt), ConCont.idLibretto)
                                        If IdLib > 0 Then
                                            StriRamo2 = StriRamo & ";" & IdLib.ToString.Trim
                                            TreeProject.Nodes(StriBase).Nodes.Item(Stri).Nodes.Item(StriRamo).Nodes.Add(StriRamo2, StrEstr(DummyInt), _
                                                                               "punto", "punto")
                                        End If
                                    Next DummyInt
                                Case 6 'acqua
                                    Stri = StriBase & "ed"
                                    StriRamo = Stri & "a;" & k.ToString.Trim
                                    TreeProject.Nodes(StriBase).Nodes.Item(Stri).Nodes.Add(StriRamo, ConCont.Nome, _
                                                                      "acqua", "acqua")
                                    'poi ci metto i rami: layer libretto
                                    StriRamo2 = StriRamo & ";layer;" & k.ToString.Trim
                                    TreeProject.Nodes(StriBase).Nodes.Item(Stri).Nodes.Item(StriRamo).Nodes.Add(StriRamo2, .Nome, _
                                                                       "layer", "layer")
                                    StriRamo2 = StriRamo & ";titlib;" & k.ToString.Trim
                                    TreeProject.Nodes(StriBase).Nodes.Item(Stri).Nodes.Item(StriRamo).Nodes.Add(StriRamo2, StriLibretto, _
                                                                      "libretto", "libretto")
                                    For DummyInt = 0 To estrai("|", ConCont.StriPunti) - 1 - 1
                                        IdLib = idPuntoConNome(StrEstr(DummyInt), ConCont.idLibretto)
                                        If IdLib > 0 Then
                                            StriRamo2 = StriRamo & ";" & IdLib.ToString.Trim
                                            TreeProject.Nodes(StriBase).Nodes.Item(Stri).Nodes.Item(StriRamo).Nodes.Add(StriRamo2, StrEstr(DummyInt), _
                                                                               "punto", "punto")
                                        End If
                                    Next DummyInt

                                ' Tipo 7 shares the "particella" icon with Tipo 2. The key letter
                                ' "l" keeps its nodes apart from Tipo 2's "p".
                                Case 7 'particella NON CENSITA
                                    Stri = StriBase & "ed"
                                    StriRamo = Stri & "l;" & k.ToString.Trim
                                    TreeProject.Nodes(StriBase).Nodes.Item(Stri).Nodes.Add(StriRamo, ConCont.Nome, _
                                                                      "particella", "particella")
                                    'poi ci metto i rami: layer libretto
                                    StriRamo2 = StriRamo & ";layer;" & k.ToString.Trim
                                    TreeProject.Nodes(StriBase).Nodes.Item(Stri).Nodes.Item(StriRamo).Nodes.Add(StriRamo2, .Nome, _
                                                                       "layer", "layer")
                                    StriRamo2 = StriRamo & ";titlib;" & k.ToString.Trim
                                    TreeProject.Nodes(StriBase).Nodes.Item(Stri).Nodes.Item(StriRamo).Nodes.Add(StriRamo2, StriLibretto, _
                                                                      "libretto", "libretto")
                                    For DummyInt = 0 To estrai("|", ConCont.StriPunti) - 1 - 1
                                        IdLib = idPuntoConNome(StrEstr(DummyInt), ConCont.idLibretto)
                                        If IdLib > 0 Then
                                            StriRamo2 = StriRamo & ";" & IdLib.ToString.Trim
                                            TreeProject.Nodes(StriBase).Nodes.Item(Stri).Nodes.Item(StriRamo).Nodes.Add(StriRamo2, StrEstr(DummyInt), _
                                                                               "punto", "punto")
                                        End If
                                    Next DummyInt
                                'sotto contorni derivati

                                Case 10 'vincolo
                                    ' Tipo 10 and 11 go under "cpdt", with key letters "v" and
                                    ' "e".
                                    Stri = StriBase & "dt"
                                    StriRamo = Stri & "v;" & k.ToString.Trim
                                    TreeProject.Nodes(StriBase).Nodes.Item(Stri).Nodes.Add(StriRamo, ConCont.Nome, _
                                                                      "vincolo", "vincolo")
                                    'poi ci metto i rami: layer libretto
                                    StriRamo2 = StriRamo & ";layer;" & k.ToString.Trim
                                    TreeProject.Nodes(StriBase).Nodes.Item(Stri).Nodes.Item(StriRamo).Nodes.Add(StriRamo2, .Nome, _
                                                                       "layer", "layer")
                                    StriRamo2 = StriRamo & ";titlib;" & k.ToString.Trim
                                    TreeProject.Nodes(StriBase).Nodes.Item(Stri).Nodes.Item(StriRamo).Nodes.Add(StriRamo2, StriLibretto, _
                                                                      "libretto", "libretto")
                                    For DummyInt = 0 To estrai("|", ConCont.StriPunti) - 1 - 1
                                        IdLib = idPuntoConNome(StrEstr(DummyInt), ConCont.idLibretto)
                                        If IdLib > 0 Then
                                            StriRamo2 = StriRamo & ";" & IdLib.ToString.Trim
                                            TreeProject.Nodes(StriBase).Nodes.Item(Stri).Nodes.Item(StriRamo).Nodes.Add(StriRamo2, StrEstr(DummyInt), _
                                                                               "punto", "punto")
                                        End If
                                    Next DummyInt
                                Case 11 'esclusione
                                    Stri = StriBase & "dt"
                                    StriRamo = Stri & "e;" & k.ToString.Trim
                                    TreeProject.Nodes(StriBase).Nodes.Item(Stri).Nodes.Add(StriRamo, ConCont.Nome, _
                                                                      "esclusione", "esclusione")
                                    'poi ci metto i rami: layer libretto
                                    StriRamo2 = StriRamo & ";layer;" & k.ToString.Trim
                                    TreeProject.Nodes(StriBase).Nodes.Item(Stri).Nodes.Item(StriRamo).Nodes.Add(StriRamo2, .Nome, _
                                                                       "layer", "layer")
                                    StriRamo2 = StriRamo & ";titlib;" & k.ToString.Trim
                                    TreeProject.Nodes(StriBase).Nodes.Item(Stri).Nodes.Item(StriRamo).Nodes.Add(StriRamo2, StriLibretto, _
                                                                   "libretto", "libretto")
                                    For DummyInt = 0 To estrai("|", ConCont.StriPunti) - 1 - 1
                                        IdLib = idPuntoConNome(StrEstr(DummyInt), ConCont.idLibretto)
                                        If IdLib > 0 Then
                                            StriRamo2 = StriRamo & ";" & IdLib.ToString.Trim
                                            TreeProject.Nodes(StriBase).Nodes.Item(Stri).Nodes.Item(StriRamo).Nodes.Add(StriRamo2, StrEstr(DummyInt), _
                                                                               "punto", "punto")
                                        End If
                                    Next DummyInt
                                ' Any other Tipo value gets no node; the contour still uses up its
                                ' index k, so keys of later contours keep their own index.
                                Case Else
                            End Select
                        End With
                    End If
                Next k
            End With
        End If

        ' Clears the key parts so the next branches do not reuse values left from the contour
        ' branch.
        StriBase = ""
        Stri = ""
        StriRamo = ""
        StriRamo2 = ""

        'fatto il ramo del gruppo Infrastrutture e Reti rappresento solo i raster associati a punti
        'mentre raffiguro la gestione delle curve dei vincoli nella parte vincoli del DTM della superficie che li gestisce.
        'la parte raster è generica
        If entRaster.GetCount > 0 Then
            'disegno list dei raster
            StriBase = "ir"
            TreeProject.Nodes.Add(StriBase, MsgLoader.GetMsg(97), "raster_list", "raster_list")
            With entRaster
                For i = 1 To .GetCount
                    'devo raffigurare tutti i raster
                    With .EntRasterByIndex(i)
                        ' Only rasters with a positive Layer are shown, since their layer record
                        ' is read for the layer child node.
                        If .Layer > 0 Then
                            Dim LayerRaster As CubeDoc.Types.Layer = layers.LayerByIndex(CInt(.Layer))
                            ' Raster keys are "ir;" plus the index, with children ";la", ";wi",
                            ' ";wim", ";he" and ";hem".
                            Stri = StriBase & ";" & i.ToString.Trim
                            TreeProject.Nodes(StriBase).Nodes.Add(Stri, .FileRaster, "raster_sing", "raster_sing")
                            'poi ci metto i rami: layer
                            StriRamo = Stri & ";la"
                            TreeProject.Nodes(StriBase).Nodes.Item(Stri).Nodes.Add(StriRamo, LayerRaster.Nome, "layer", "layer")

                            StriRamo = Stri & ";wi"
                            TreeProject.Nodes(StriBase).Nodes.Item(Stri).Nodes.Add(StriRamo, "B = " & MyOutFormat(.Bmp.Width, "0", 0) & " pixel", _
                                                                               "dim_oriz", "dim_oriz")
                            StriRamo = Stri & ";wim"
                            ' Size in metres is the pixel width times FattScalaX. For example,
                            ' 2000 pixels at 0.25 gives 500 mt. The height uses FattScalaY in the
                            ' same way.
                            TreeProject.Nodes(StriBase).Nodes.Item(Stri).Nodes.Add(StriRamo, "B = " & MyOutFormat(.Bmp.Width * .FattScalaX, dec_mis, 0) & " mt", _
                                                                               "dim_oriz", "dim_oriz")
                            StriRamo = Stri & ";he"
                            TreeProject.Nodes(StriBase).Nodes.Item(Stri).Nodes.Add(StriRamo, "H = " & MyOutFormat(.Bmp.Height, "0", 0) & " pixel", _
                                                                               "dim_vert", "dim_vert")
                            StriRamo = Stri & ";hem"
                            TreeProject.Nodes(StriBase).Nodes.Item(Stri).Nodes.Add(StriRamo, "H = " & MyOutFormat(.Bmp.Height * .FattScalaY, dec_mis, 0) & " mt", _
                                                                               "dim_vert", "dim_vert")
                        End If
                    End With
                Next i
            End With
        End If

        ' The Pregeo branch appears if any of the five .tdl files exists in the temporary folder.
        ' Only dittaedm.tdl and fileemp.tdl add child nodes.
        If System.IO.File.Exists(ThpTempDir & "\relpreg.tdl") Or _
           System.IO.File.Exists(ThpTempDir & "\daticens.tdl") Or _
           System.IO.File.Exists(ThpTempDir & "\dittaedm.tdl") Or _
           System.IO.File.Exists(ThpTempDir & "\modcens.tdl") Or _
           System.IO.File.Exists(ThpTempDir & "\fileemp.tdl") Then
            'disegno list del pregeo
            StriBase = "dp"
            TreeProject.Nodes.Add(StriBase, "Pregeo", "pregeo", "pregeo")
            If System.IO.File.Exists(ThpTempDir & "\dittaedm.tdl") Then
                Stri = StriBase & "ditta"
                TreeProject.Nodes(StriBase).Nodes.Add(Stri, "Ditta EDM", "ditta", "ditta")
            End If
            If System.IO.File.Exists(ThpTempDir & "\fileemp.tdl") Then
                Stri = StriBase & "emp"
                TreeProject.Nodes(StriBase).Nodes.Add(Stri, "Estr. EMP associato", "map-icon", "map-icon")
            End If
        End If


        'DEM
        If ThpDEM.GetUpperBound(0) > 0 Then
            ' The DEM branch is added when ThpDEM's upper bound is above 0. Entries are read from
            ' index 1 upward, so index 0 never appears in the tree.
            StriBase = "dem"
            TreeProject.Nodes.Add(StriBase, "DEM", "dem_multi", "dem_multi")

            For i = 1 To ThpDEM.GetUpperBound(0)
                ' DEM entries with an empty name are skipped, but the others keep their array
                ' index in the key.
                If ThpDEM(i).Nome <> "" Then
                    With layers.LayerByIndex(CInt(ThpDEM(i).Layer))
                        Stri = StriBase & ";" & i.ToString.Trim
                        TreeProject.Nodes(StriBase).Nodes.Add(Stri, ThpDEM(i).Nome, "dem_singolo", "dem_singolo")
                        StriRamo = Stri & ";la"
                        TreeProject.Nodes(StriBase).Nodes.Item(Stri).Nodes.Add(StriRamo, .Nome, "layer", "layer")
                        ' The ON/OFF child reflects the visible flag of the DEM's layer at the
                        ' time the tree is built. It does not change on its own when the layer is
                        ' toggled later.
                        If .visibile = True Then
                            StriRamo = Stri & ";onoff"
                            TreeProject.Nodes(StriBase).Nodes.Item(Stri).Nodes.Add(StriRamo, "ON", "layer_on", "layer_on")
                        Else
                            StriRamo = Stri & ";onoff"
                            TreeProject.Nodes(StriBase).Nodes.Item(Stri).Nodes.Add(StriRamo, "OFF", "layer_off", "layer_off")
                        End If
                    End With
                End If
            Next i
        End If

    End Sub

    ''' <summary>
    ''' While the mouse moves over the project toolbar, if its parent panel's AccessibleName is
    ''' "sotto" or "sopra" it is moved to the left panel, so the toolbar is kept on the left side.
    ''' </summary>
    Private Sub tbProject_MouseMove(sender As Object, e As MouseEventArgs) Handles tbProject.MouseMove

        If tbProject.Parent.AccessibleName = "sotto" Or _
            tbProject.Parent.AccessibleName = "sopra" Then

            tbProject.Parent = ToolStripContainer1.LeftToolStripPanel

        End If
    End Sub

    ''' <summary>
    ''' Manual refresh rebuilds the tree even when automatic regeneration is off, then calls
    ''' SistemaLayoutFin so the layout adjusts to the new content.
    ''' </summary>
    Private Sub tbRegenTreeProject_Click(sender As Object, e As EventArgs) Handles tbRegenTreeProject.Click
        AggiornaGestioneProgetto()
        SistemaLayoutFin()
    End Sub
    ''' <summary>
    ''' Selection and zoom modes exclude each other: checking one always unchecks the other.
    ''' </summary>
    Private Sub tbSelGestProgetto_Click(sender As Object, e As EventArgs) Handles tbSelGestProgetto.Click
        tbSelGestProgetto.Checked = True
        tbZoomGestProgetto.Checked = False
    End Sub
    Private Sub tbZoomGestProgetto_Click(sender As Object, e As EventArgs) Handles tbZoomGestProgetto.Click
        tbSelGestProgetto.Checked = False
        tbZoomGestProgetto.Checked = True

    End Sub
#End Region

End Class

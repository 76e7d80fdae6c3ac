' Handles three ribbon-form commands: exporting measurement booklets, saving a drawing block to a
' file, and importing such a block into the active document. EsportaFilePregeo splits
' var_global.LibrettiMisure into two index lists by each booklet's TipoTrasfGPS value. The user
' can narrow those lists in a selection dialog, and both lists then go to frmExpPregeo.
' CreaBloccoTHP and ImportaBloccoTHP are step machines driven by the shared VarCmdS counter: each
' call gets the typed command text, acts on the current step, then advances or resets VarCmdS. The
' import reads layers, entities and points from the file named in LocalVarString(0), shifts them
' from the stored origin to a picked point, then moves everything selected by a second
' displacement. P1Click, P2Click and LocalVarBoolean carry state between these successive calls.
Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm

    ''' <summary>
    ''' Set to False when an import starts and to True whenever a point is skipped because its name
    ''' already exists. The last step of ImportaBloccoTHP reads it to decide whether to warn. It is
    ''' declared As Object, so it holds a boxed Boolean.
    ''' </summary>
    Dim LocalVarBoolean As Object

    ''' <summary>
    ''' Booklet slots start at index 1, so an array whose upper bound is 0 means there are no
    ''' booklets. A Nothing array makes GetUpperBound throw, and the Catch treats that the same way.
    ''' </summary>
    Public Sub EsportaFilePregeo()
        Dim Vuoto As Boolean = False
        Dim NumGPS, NumTopo As Short
        Dim IndGPS(), IndTopo() As Integer
        Dim frm As frmExpPregeo
        Try
            If var_global.LibrettiMisure.GetUpperBound(0) = 0 Then
                Vuoto = True
            End If
        Catch ex As Exception
            Vuoto = True
        End Try
        If Vuoto Then
            ' The warning returns before the cursor is changed, so nothing needs restoring.
            MessageBox.Show(MsgLoader.GetMsg(812), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If
        ' The wait cursor covers only the classification loop and is reset before any dialog
        ' opens.
        Me.Cursor = Cursors.WaitCursor
        NumGPS = 0
        NumTopo = 0
        ' Both lists start as Nothing and grow by one slot per match through ReDim Preserve, so a
        ' list stays Nothing when no booklet matches. The copy loops further down then run zero
        ' times because the count is zero.
        IndGPS = Nothing
        IndTopo = Nothing
        ' Example: TipoTrasfGPS values 2, 1, 0 at indices 1 to 3 give IndGPS = {1, 3} with NumGPS
        ' = 2, and IndTopo = {2} with NumTopo = 1. Values other than 0, 1 and 2 land in neither
        ' list.
        For I As Integer = 1 To var_global.LibrettiMisure.GetUpperBound(0)
            Select Case var_global.LibrettiMisure(I).TipoTrasfGPS
                Case 0, 2
                    NumGPS += 1
                    ReDim Preserve IndGPS(NumGPS - 1)
                    IndGPS(NumGPS - 1) = I
                Case 1
                    NumTopo += 1
                    ReDim Preserve IndTopo(NumTopo - 1)
                    IndTopo(NumTopo - 1) = I
            End Select
        Next
        Me.Cursor = Cursors.Default
        ' The selection dialog appears only when either list has more than one entry; with at most
        ' one booklet of each kind, everything found is exported directly. In the example above,
        ' NumGPS = 2 triggers it.
        If NumTopo > 1 Or NumGPS > 1 Then
            Dim frmSel As New frm_selezionaTuttiLibretti
            frmSel.InputCosa = "pregeo"
            frmSel.ShowDialog()
            ' var_global.Annulla is read as the dialog's cancel signal; on cancel nothing is
            ' exported and the dialog is disposed here.
            If var_global.Annulla Then
                frmSel.Dispose()
                Exit Sub
            End If
            NumGPS = frmSel.NumGPS
            NumTopo = frmSel.NumTopo
            For I As Integer = 1 To NumGPS
                ReDim Preserve IndGPS(I - 1)
                IndGPS(I - 1) = frmSel.indGPS(I - 1)
            Next
            For I As Integer = 1 To NumTopo
                ReDim Preserve IndTopo(I - 1)
                IndTopo(I - 1) = frmSel.indTopo(I - 1)
            Next
            frmSel.Close()
            frmSel.Dispose()
        End If
        ' The export form gets the counts and element-by-element copies of the index arrays, grown
        ' slot by slot the same way, so its arrays end with NumGPS and NumTopo entries.
        frm = New frmExpPregeo
        frm.NumGPS = NumGPS
        frm.NumTopo = NumTopo
        For I As Integer = 1 To NumGPS
            ReDim Preserve frm.indGPS(I - 1)
            frm.indGPS(I - 1) = IndGPS(I - 1)
        Next
        For I As Integer = 1 To NumTopo
            ReDim Preserve frm.indTopo(I - 1)
            frm.indTopo(I - 1) = IndTopo(I - 1)
        Next
        ' ShowDialog blocks until the export form closes, and the form is disposed right after.
        frm.ShowDialog()
        frm.Dispose()
    End Sub

    ''' <summary>
    ''' Three-step command. Step 1 passes the text to the general selection. Step 2 accepts only the
    ''' confirm text from message 601 and requires an active selection. Step 3 parses a base point
    ''' and saves the block file.
    ''' </summary>
    Private Sub CreaBloccoTHP(ByVal StriCmd As String, ByVal entGrafiche As CubeDoc.CubeEntDisPianta)
        If VarCmdS = 1 Then
            SelezioneGenerale(StriCmd)
        ElseIf VarCmdS = 2 And StriCmd = MsgLoader.GetMsg(601) Then
            ' When SelezioneAttiva(3) reports no selection, VarCmdS drops from 2 back to 1, so the
            ' next input resumes general selection.
            If SelezioneAttiva(3) = False Then
                MessageBox.Show(MsgLoader.GetMsg(1416), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                VarCmdS -= 1
                Exit Sub
            End If
            VarCmdS = 3
            LblIstruz.Text = MsgLoader.GetMsg(1417)
        ElseIf VarCmdS = 3 Then
            Dim StrInput As String = StriCmd
            Dim P1 As CubeDoc.Types.co3d
            Dim Deriv As Short
            Dim Raggio As Double = 0.0
            Dim NomePerAngoli As String = ""
            ' EstraiCoordinate parses the typed text into P1 and also outputs Deriv, a radius and
            ' a name, which this step does not read. On a failed parse nothing changes and the
            ' command waits at step 3 for another point.
            Dim RisultatoOK As Boolean = EstraiCoordinate(StrInput, P1, Deriv, Raggio, NomePerAngoli)
            If RisultatoOK Then
                ' The base point is kept in the class-level P1Click, and the save call reads its
                ' coordinates from there.
                P1Click = P1
                Dim dlg As SaveFileDialog
                dlg = New SaveFileDialog
                dlg.FileName = ""
                ' The filter lists only files with the extension in var_globalGPS.fileExtens,
                ' labelled with message 593.
                dlg.Filter = MsgLoader.GetMsg(593) & " (*." & var_globalGPS.fileExtens & ")|*." & var_globalGPS.fileExtens
                dlg.FilterIndex = 0
                If dlg.ShowDialog = Windows.Forms.DialogResult.OK Then
                    Dim NomeFile As String = dlg.FileName
                    ' The name is lower-cased before comparing, so an extension typed in capitals
                    ' still counts as present. For example, with fileExtens "abc", "Block.ABC"
                    ' keeps its name, while "Block" becomes "Block.abc".
                    If NomeFile.ToLower.EndsWith("." & var_globalGPS.fileExtens) = False Then
                        NomeFile = NomeFile & "." & var_globalGPS.fileExtens
                    End If
                    Dim OB As New InOutData
                    ' SalvaBloccoTHP gets the program's VersioneFile and the base point. On the
                    ' import side, a VersioneFile entry is compared with the program's own, and
                    ' OrigineBlocco is read back into P1Click.
                    OB.SalvaBloccoTHP(VersioneFile, NomeFile, P1Click.x, P1Click.y, P1Click.z)
                    Dim CR As CalcRaster
                    CR = New CalcRaster
                    Dim Picture As String = ""
                    ' StringPreview turns the plan's buffer bitmap and background colour into a
                    ' string. The preview is appended to the saved file only when it reports
                    ' success, so a block file can exist without one.
                    If CR.StringPreview(BufferBitmapPianta, PicCADPianta.BackColor, Picture) Then
                        OB.AggiungiAnteprimaTHP(NomeFile, Picture)
                    End If
                    OB = Nothing
                End If
                ' The dialog is disposed whether or not a file was saved. Once a point was parsed,
                ' the command returns to step 1 with the confirm text as its default, so
                ' cancelling the save still ends the command.
                dlg.Dispose()
                LblIstruz.Text = MsgLoader.GetMsg(600)
                VarCmdS = 1
                VarCmdOpDef = MsgLoader.GetMsg(601)
                RigeneraGrafica(False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Two-step import. At step 1 the typed text is the insertion point: an undo record is written,
    ''' the file is parsed section by section, and every imported item is added selected and shifted
    ''' by P2Click minus P1Click. At step 3 a second point moves all selected entities and points by
    ''' their offset from the insertion point, then clears the selection.
    ''' </summary>
    Private Sub ImportaBloccoTHP(ByVal StriCmd As String, ByVal entGrafiche As CubeDoc.CubeEntDisPianta)
        Dim Doc As CubeDoc.CubeDocument = var_global.getActiveDocument()
        Dim CubeLayers As CubeDoc.CubeLayers = Doc.GetLayers
        Dim CubePuntiTopo As CubeDoc.CubePuntiTopo = Doc.GetPuntiTopo
        Dim Deriv As Short
        Dim MyLayer As CubeDoc.Types.Layer
        Dim Stringa As String
        ' Fields on each line are separated by Chr(1). estrai splits a line on it, returns the
        ' field count and leaves the fields in StrEstr. A one-field line is a section header; a
        ' line with more fields is a data record.
        Dim Separatore As String = Chr(1)
        Dim Tipo As Short
        Dim IndexLayer As Integer
        Dim IndexEnt As Integer
        Dim IndexPt As Integer
        Dim NumEntit As Integer
        Dim Flag As Short
        Dim IDPt As Integer
        Dim J, N As Integer
        Dim NumSimb As Integer
        Dim RinomPt As Short
        Dim Contatore As Long
        Dim Prefisso As String

        Dim NumBlocco As Integer
        ' A free block number is requested on every call, including step 3. At step 1 it is
        ' stamped on each imported entity, so they all share one block.
        NumBlocco = fCAD.FreeBlock(var_global.ThpFinCAD, 1)

        If VarCmdS = 1 Then
            ' Reset so the final warning reflects only points skipped by this import.
            LocalVarBoolean = False

            Dim StrInput As String = StriCmd
            Dim P2 As CubeDoc.Types.co3d
            Dim Raggio As Double = 0.0
            Dim NomePerAngoli As String = ""
            Dim RisultatoOK As Boolean = EstraiCoordinate(StrInput, P2, Deriv, Raggio, NomePerAngoli)
            If RisultatoOK Then
                P2Click = P2
                'salva situazione per undo
                var_global.ReindirFileUndo()
                ' The undo record is written before anything changes. It holds code 36, the
                ' current var_global.ThpFinCAD, and the entity, point and layer counts before the
                ' import, which mark where the added items begin. The stream is closed before the
                ' block file is opened.
                var_global.MemUndo.Write(Convert.ToInt16(36)) 'importa blocco thp
                var_global.MemUndo.Write(var_global.ThpFinCAD)
                IndexEnt = entGrafiche.GetCount
                var_global.MemUndo.Write(IndexEnt)
                IndexPt = CubePuntiTopo.GetCount
                var_global.MemUndo.Write(IndexPt)
                IndexLayer = CubeLayers.GetCount
                var_global.MemUndo.Write(IndexLayer)
                var_global.MemUndo.Close()

                ' The path comes from LocalVarString(0). The file is decoded with the system
                ' default encoding, so it must have been written with the same code page.
                Dim FileDaLeggere As New IO.StreamReader(LocalVarString(0), System.Text.Encoding.Default)
                ' VetLayer is used from index 1; slot 0 stays empty, and the layer section's "dm"
                ' line resizes it.
                Dim VetLayer(0) As CubeDoc.Types.Layer
                Dim pref As String = ""
                Try
                    Do Until FileDaLeggere.EndOfStream
                        Stringa = FileDaLeggere.ReadLine()
                        N = estrai(Separatore, Stringa)
                        If N = 1 Then
                            Prefisso = StrEstr(0)
                            ' Every header resets Flag to 0, so each section needs a "dm" line
                            ' before its records. Layer and entity records arriving earlier are
                            ' reported as format errors (1) and (3), while point records are
                            ' silently ignored.
                            If Prefisso = "[variabili]" Then
                                Tipo = 1
                                Flag = 0
                                IndexLayer = 0
                            ElseIf Prefisso = "[layer]" Then
                                Tipo = 2
                                Flag = 0
                                IndexLayer = 0
                            ElseIf Prefisso = "[entcad]" Then
                                Tipo = 3
                                Flag = 0
                                IndexLayer = 0
                            ElseIf Prefisso = "[puntitopo]" Then
                                Tipo = 5
                                Flag = 0
                                IndexLayer = 0
                                ' For the points section, the user picks a renaming mode once. If
                                ' the options dialog returns False, names are kept. Prefix and
                                ' suffix text is trimmed and upper-cased, with spaces, "|" and "."
                                ' turned into "_".
                                If OpzioniDiCalcolo(6, MsgLoader.GetMsg(596) & " " & var_globalGPS.NomeProdotto, MsgLoader.GetMsg(597) & vbCrLf & MsgLoader.GetMsg(598), 0, Nothing) Then
                                    If frm_OpCalc.OpRinomNessuna.Checked Then
                                        RinomPt = 0
                                    ElseIf frm_OpCalc.OpRinomAnte.Checked Then
                                        RinomPt = 1
                                        pref = frm_OpCalc.TxtRinomAnte.Text.Trim.ToUpper
                                        pref = pref.Replace(" ", "_").Replace("|", "_").Replace(".", "_")
                                    ElseIf frm_OpCalc.OpRinomPoste.Checked Then
                                        RinomPt = 2
                                        pref = frm_OpCalc.TxtRinomPoste.Text.Trim.ToUpper
                                        pref = pref.Replace(" ", "_").Replace("|", "_").Replace(".", "_")
                                    ElseIf frm_OpCalc.OpRinomSeq.Checked Then
                                        RinomPt = 3
                                        pref = frm_OpCalc.TxtRinomSeq.Text.Trim.ToUpper
                                        ' Sequential mode starts one below the typed number
                                        ' because each point increments before use: typing 100
                                        ' names the points 100, 101, 102. Text that is not a whole
                                        ' number makes Convert.ToInt64 throw, which the outer
                                        ' Catch reports as error (4).
                                        Contatore = Convert.ToInt64(pref) - 1
                                    End If
                                    frm_OpCalc.Close()
                                    frm_OpCalc.Dispose()
                                Else
                                    RinomPt = 0
                                End If
                            End If
                        ElseIf N > 1 Then
                            Select Case Tipo
                                Case 1
                                    'la prima stringa puo essere solo la versione del file
                                    If StrEstr(0) = "VersioneFile" AndAlso Val(StrEstr(1)) > VersioneFile Then
                                        MessageBox.Show(MsgLoader.GetMsg(1848), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                        FileDaLeggere.Close()
                                        FileDaLeggere.Dispose()
                                        Exit Sub
                                    ElseIf StrEstr(0) = "OrigineBlocco" Then
                                        ' OrigineBlocco sets P1Click to the point the block was
                                        ' saved at. Entity and point sections read later use it as
                                        ' the origin of their shift, so this line must come before
                                        ' them.
                                        P1Click.x = Val(StrEstr(1))
                                        P1Click.y = Val(StrEstr(2))
                                        P1Click.z = Val(StrEstr(3))
                                    End If
                                Case 2
                                    If StrEstr(0) = "dm" Then
                                        ' The "dm" line gives the layer count. Slots 1 to count
                                        ' are prefilled with layers named after their index, then
                                        ' replaced as records arrive. The count must be at least
                                        ' the number of records, or the array index overflows and
                                        ' throws.
                                        ReDim VetLayer(Val(StrEstr(1)))
                                        For J = 1 To VetLayer.GetUpperBound(0)
                                            VetLayer(J) = New CubeDoc.Types.Layer
                                            VetLayer(J).Nome = J
                                        Next
                                        Flag = 1
                                    ElseIf StrEstr(0) = "eob" Then
                                        'aggiungi i layer gia letti e fine import
                                        For J = 1 To IndexLayer
                                            ' At "eob", only the first IndexLayer slots (those
                                            ' filled by records) are used. A clone of each is
                                            ' added only when no layer with that name exists yet.
                                            If CubeLayers.LayerExists(VetLayer(J).Nome) = False Then
                                                CubeLayers.AddThisLayer(VetLayer(J).Clone)
                                            End If
                                        Next
                                        Tipo = 0
                                    Else
                                        If Flag = 1 Then
                                            ' Layer record field order: locked, colour, line type
                                            ' scale, no print, name, thickness, line type,
                                            ' visible, then two further Boolean flags.
                                            ' Convert.ToBoolean accepts only "True" or "False"
                                            ' text; anything else throws and ends the read as
                                            ' error (4).
                                            IndexLayer += 1
                                            MyLayer = New CubeDoc.Types.Layer
                                            VetLayer(IndexLayer) = MyLayer
                                            MyLayer.bloccato = Convert.ToBoolean(StrEstr(0))
                                            MyLayer.colore = Val(StrEstr(1))
                                            MyLayer.LineTypeScale = Val(StrEstr(2))
                                            MyLayer.no_print = Convert.ToBoolean(StrEstr(3))
                                            MyLayer.Nome = StrEstr(4)
                                            MyLayer.spessore = Val(StrEstr(5))
                                            MyLayer.tipo_linea = Val(StrEstr(6))
                                            MyLayer.visibile = Convert.ToBoolean(StrEstr(7))
                                            MyLayer.NomiOFF = Convert.ToBoolean(StrEstr(8))
                                            MyLayer.SimbOFF = Convert.ToBoolean(StrEstr(9))
                                        Else
                                            MessageBox.Show(MsgLoader.GetMsg(1849) & " (1)", MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
                                            FileDaLeggere.Close()
                                            FileDaLeggere.Dispose()
                                            Exit Sub
                                        End If
                                    End If
                                Case 3
                                    If StrEstr(0) = "dm" Then
                                        NumEntit = entGrafiche.GetCount
                                        Flag = 1

                                    ElseIf StrEstr(0) = "eob" Then
                                        Tipo = 0
                                    Else
                                        If Flag = 1 Then
                                            ' Every record in the entity section must start with
                                            ' "ec"; anything else is reported as error (2) and
                                            ' stops the read.
                                            If StrEstr(0) = "ec" Then
                                                IndexEnt = IndexEnt + 1
                                                Dim MyObj As CubeDoc.Types.Disegno
                                                ' Field 1 is the type code for the new entity.
                                                ' Fields 4 and 6 are not read. Field 11 is the last
                                                ' vertex index, and field 12 the layer name.
                                                MyObj = entGrafiche.AddNewEntityOfType(CInt(Val(StrEstr(1))))

                                                MyObj.Colore = Val(StrEstr(2))
                                                MyObj.Flag = Val(StrEstr(3))
                                                MyObj.Num = CInt(Val(StrEstr(5)))
                                                MyObj.NumBlocco = NumBlocco
                                                MyObj.Spessore = Val(StrEstr(7))
                                                MyObj.Stri = StrEstr(8)
                                                MyObj.StriNomi = StrEstr(9)
                                                MyObj.TipoLin = Val(StrEstr(10))
                                                MyObj.Sel = True

                                                N = Val(StrEstr(11))
                                                ' The layer is matched by name, and an unknown name
                                                ' (-1) falls back to layer 1. Layers added at the
                                                ' layer section's "eob" can be matched here.
                                                Dim NomeLayer As Short = var_globalGPS.LayerByName(StrEstr(12), False)
                                                If NomeLayer = -1 Then
                                                    NomeLayer = 1
                                                End If
                                                MyObj.Layer = NomeLayer


                                                ' Vertex is sized 0 to N, and each vertex follows as
                                                ' three lines holding x, y and z. For example, N = 3
                                                ' means 12 more lines are consumed before the next
                                                ' record.
                                                ReDim MyObj.Vertex(N)
                                                For J = 0 To N
                                                    Stringa = FileDaLeggere.ReadLine
                                                    MyObj.Vertex(J).x = Val(Stringa)
                                                    Stringa = FileDaLeggere.ReadLine
                                                    MyObj.Vertex(J).y = Val(Stringa)
                                                    Stringa = FileDaLeggere.ReadLine
                                                    MyObj.Vertex(J).z = Val(Stringa)
                                                Next

                                                'traslazione vertici
                                                Select Case MyObj.Tipo
                                                    ' Which vertices shift depends on the type. Types 1,
                                                    ' 6, 8, 9, 11, 13 and 15 shift vertices 1 to Num,
                                                    ' while types 3, 4, 5 and 10 shift only vertex 1.
                                                    ' Slot 0 is never shifted, and unlisted types keep
                                                    ' their file coordinates. Example: with P1Click
                                                    ' (100, 200, 0) and P2Click (150, 180, 5), vertex
                                                    ' (110, 210, 1) becomes (160, 190, 6).
                                                    Case 1, 6, 8, 9, 11, 13, 15
                                                        For J = 1 To MyObj.Num
                                                            MyObj.Vertex(J).x = MyObj.Vertex(J).x + P2Click.x - P1Click.x
                                                            MyObj.Vertex(J).y = MyObj.Vertex(J).y + P2Click.y - P1Click.y
                                                            MyObj.Vertex(J).z = MyObj.Vertex(J).z + P2Click.z - P1Click.z
                                                        Next
                                                    Case 3, 4, 5, 10
                                                        MyObj.Vertex(1).x = MyObj.Vertex(1).x + P2Click.x - P1Click.x
                                                        MyObj.Vertex(1).y = MyObj.Vertex(1).y + P2Click.y - P1Click.y
                                                        MyObj.Vertex(1).z = MyObj.Vertex(1).z + P2Click.z - P1Click.z
                                                    ' For type 7, TipoLin above 0 shifts every slot
                                                    ' above 0, while TipoLin 0, -1 or -2 shifts 1 to
                                                    ' Num. Other TipoLin values leave the vertices as
                                                    ' read.
                                                    Case 7
                                                        If MyObj.TipoLin > 0 Then
                                                            N = MyObj.Vertex.GetUpperBound(0)
                                                            For J = 1 To N
                                                                MyObj.Vertex(J).x = MyObj.Vertex(J).x + P2Click.x - P1Click.x
                                                                MyObj.Vertex(J).y = MyObj.Vertex(J).y + P2Click.y - P1Click.y
                                                                MyObj.Vertex(J).z = MyObj.Vertex(J).z + P2Click.z - P1Click.z
                                                            Next
                                                        ElseIf MyObj.TipoLin = 0 Or MyObj.TipoLin = -1 Or MyObj.TipoLin = -2 Then
                                                            For J = 1 To MyObj.Num
                                                                MyObj.Vertex(J).x = MyObj.Vertex(J).x + P2Click.x - P1Click.x
                                                                MyObj.Vertex(J).y = MyObj.Vertex(J).y + P2Click.y - P1Click.y
                                                                MyObj.Vertex(J).z = MyObj.Vertex(J).z + P2Click.z - P1Click.z
                                                            Next
                                                        End If
                                                    ' Type 12 shifts exactly vertices 1 to 9, and type
                                                    ' 14 exactly 1 to 7, so the file must supply at
                                                    ' least that many vertices for these types.
                                                    Case 12
                                                        For J = 1 To 9
                                                            MyObj.Vertex(J).x = MyObj.Vertex(J).x + P2Click.x - P1Click.x
                                                            MyObj.Vertex(J).y = MyObj.Vertex(J).y + P2Click.y - P1Click.y
                                                            MyObj.Vertex(J).z = MyObj.Vertex(J).z + P2Click.z - P1Click.z
                                                        Next
                                                    Case 14
                                                        For J = 1 To 7
                                                            MyObj.Vertex(J).x = MyObj.Vertex(J).x + P2Click.x - P1Click.x
                                                            MyObj.Vertex(J).y = MyObj.Vertex(J).y + P2Click.y - P1Click.y
                                                            MyObj.Vertex(J).z = MyObj.Vertex(J).z + P2Click.z - P1Click.z
                                                        Next
                                                End Select

                                            Else
                                                MessageBox.Show(MsgLoader.GetMsg(1849) & " (2)", MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
                                                FileDaLeggere.Close()
                                                FileDaLeggere.Dispose()
                                                Exit Sub
                                            End If
                                        Else
                                            MessageBox.Show(MsgLoader.GetMsg(1849) & " (3)", MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
                                            FileDaLeggere.Close()
                                            FileDaLeggere.Dispose()
                                            Exit Sub
                                        End If
                                    End If
                                Case 5 'punti

                                    ' Here "dm" only arms the section; its count field is not
                                    ' read.
                                    If StrEstr(0) = "dm" Then
                                        IndexPt = CubePuntiTopo.GetCount
                                        Flag = 1

                                    ElseIf StrEstr(0) = "eob" Then
                                        Tipo = 0
                                    Else
                                        Try
                                            If Flag = 1 Then
                                                ' Renaming is applied to field 1 before the
                                                ' existence check, so a renamed point is checked
                                                ' under its new name. Example with suffix "_B": S1
                                                ' is looked up and stored as S1_B.
                                                Select Case RinomPt
                                                    Case 1
                                                        StrEstr(1) = pref & StrEstr(1)
                                                    Case 2
                                                        StrEstr(1) = StrEstr(1) & pref
                                                    Case 3
                                                        Contatore = Contatore + 1
                                                        StrEstr(1) = Contatore.ToString.Trim
                                                End Select
                                                ' idPuntoConNome returns -1 when no point has the
                                                ' name, and only then is the point added. Otherwise
                                                ' its label line is read and discarded, and
                                                ' LocalVarBoolean is set so the final step warns.
                                                IDPt = idPuntoConNome(StrEstr(1), 0)
                                                If IDPt = -1 Then
                                                    IndexPt = IndexPt + 1

                                                    Dim MyObj As CubeDoc.CubePuntoTopo = CubePuntiTopo.AddNewPoint
                                                    ' A name another booklet already holds gets a
                                                    ' duplicate number (S1 becomes S1(2)).
                                                    MyObj.Nome = CubePuntiTopo.FindUniqueDuplicateName(StrEstr(1))
                                                    MyObj.Tipo = 1
                                                    ' Pos receives a new co3d for each axis in turn,
                                                    ' keeping the other two axes from the value just
                                                    ' set. Fields 3 to 5 hold the file coordinates,
                                                    ' shifted the same way as entity vertices.
                                                    MyObj.Pos = New CubeDoc.Types.co3d(Val(StrEstr(3)) + P2Click.x - P1Click.x, MyObj.Pos.y, MyObj.Pos.z)
                                                    MyObj.Pos = New CubeDoc.Types.co3d(MyObj.Pos.x, Val(StrEstr(4)) + P2Click.y - P1Click.y, MyObj.Pos.z)
                                                    MyObj.Pos = New CubeDoc.Types.co3d(MyObj.Pos.x, MyObj.Pos.y, Val(StrEstr(5)) + P2Click.z - P1Click.z)
                                                    MyObj.OffsetX = Val(StrEstr(6))
                                                    MyObj.OffsetY = Val(StrEstr(7))
                                                    MyObj.Simbolo = Convert.ToInt16(StrEstr(8))
                                                    MyObj.DimSimb = Val(StrEstr(9))
                                                    MyObj.RotSimb = Val(StrEstr(10))
                                                    MyObj.HFont = Val(StrEstr(11))
                                                    MyObj.sqmX = Val(StrEstr(12))
                                                    MyObj.sqmY = Val(StrEstr(13))
                                                    MyObj.sqmZ = Val(StrEstr(14))
                                                    MyObj.ColoreTxt = Convert.ToInt16(StrEstr(15))
                                                    MyObj.ColoreSimb = Convert.ToInt16(StrEstr(16))
                                                    ' Field 17 must parse as a short, but the layer is
                                                    ' overwritten below by the lookup of field 23's
                                                    ' name. Fields 2 and 18 are not read, and idLibretto
                                                    ' is forced to 0.
                                                    MyObj.Layer = Convert.ToInt16(StrEstr(17))
                                                    MyObj.idLibretto = 0
                                                    MyObj.Descrizione = StrEstr(19)
                                                    MyObj.Code = StrEstr(20)
                                                    MyObj.Risorsa = StrEstr(21)
                                                    MyObj.NomeFont = StrEstr(22)

                                                    Dim NomeLayer As Short = var_globalGPS.LayerByName(StrEstr(23), False)
                                                    If NomeLayer = -1 Then
                                                        NomeLayer = 1
                                                    End If
                                                    MyObj.Layer = NomeLayer

                                                    ' The line after each point record is its label;
                                                    ' Chr(1) separators in it become line breaks.
                                                    Stringa = FileDaLeggere.ReadLine
                                                    Stringa = Stringa.Replace(Separatore, vbCrLf)
                                                    MyObj.Etichetta = Stringa

                                                    ' Symbol codes above 100 carry their own shape: one
                                                    ' line with the last vertex index, then an X line
                                                    ' and a Y line for each vertex from 0 to that index.
                                                    ' A value of 2 means six more lines. These vertices
                                                    ' are not shifted.
                                                    If MyObj.Simbolo > 100 Then
                                                        Stringa = FileDaLeggere.ReadLine
                                                        NumSimb = Convert.ToInt32(Stringa)
                                                        ReDim MyObj.VertSimb(NumSimb)
                                                        For J = 0 To NumSimb
                                                            Stringa = FileDaLeggere.ReadLine
                                                            MyObj.VertSimb(J).X = Val(Stringa)
                                                            Stringa = FileDaLeggere.ReadLine
                                                            MyObj.VertSimb(J).Y = Val(Stringa)
                                                        Next
                                                    End If
                                                    ' Imported points and entities stay selected so that
                                                    ' step 3 moves them.
                                                    MyObj.Sel = True
                                                Else
                                                    'esistono già punti con questo nome
                                                    Stringa = FileDaLeggere.ReadLine
                                                    LocalVarBoolean = True


                                                End If
                                            End If
                                        Catch ex As Exception
                                            ' Any exception in a point record ends the import as
                                            ' error (6). Layers, entities and points already added
                                            ' remain in the document.
                                            MessageBox.Show(MsgLoader.GetMsg(1850) & " (6)", MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
                                            FileDaLeggere.Close()
                                            FileDaLeggere.Dispose()
                                            Exit Sub
                                        End Try
                                    End If
                            End Select
                        End If
                    Loop
                Catch ex As Exception
                    ' Other read or conversion errors end up here as error (4), shown with the
                    ' exception text.
                    MessageBox.Show(ex.Message & vbCrLf & MsgLoader.GetMsg(1849) & " (4)", MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
                    FileDaLeggere.Close()
                    FileDaLeggere.Dispose()
                    Exit Sub
                End Try
                FileDaLeggere.Close()
                FileDaLeggere.Dispose()
                VetLayer = Nothing

                'fine letture ok
                RigeneraGrafica(False)
                ' After a complete read, the layer list is refreshed. P1Click becomes the
                ' insertion point so that step 3 measures its displacement from there, and VarCmdS
                ' jumps straight to 3.
                PopolaListaLayer()
                LblIstruz.Text = MsgLoader.GetMsg(1851)
                P1Click = P2Click
                VarCmdS = 3
            End If
        ElseIf VarCmdS = 3 Then
            'P2
            Dim StrInput As String = StriCmd
            Dim P3 As CubeDoc.Types.co3d
            Dim Raggio As Double = 0.0
            Dim NomePerAngoli As String = ""
            Dim RisultatoOK As Boolean = EstraiCoordinate(StrInput, P3, Deriv, Raggio, NomePerAngoli)
            If RisultatoOK Then
                ' When EstraiCoordinate reports Deriv = 0, ControlloDirezione receives both points
                ' before the offset is taken.
                If Deriv = 0 Then
                    ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, P3.x, P3.y, P3.z, 0)
                End If
                ' The offset runs from the insertion point to the new point. For example, P1Click
                ' (10, 10, 0) and P3 (12, 15, 0) give Xa = 2, Ya = 5, Za = 0, added to every
                ' selected item.
                Dim Xa As Double = P3.x - P1Click.x
                Dim Ya As Double = P3.y - P1Click.y
                Dim Za As Double = P3.z - P1Click.z

                NumEntit = entGrafiche.GetCount
                ' Every selected entity is moved, whether imported or not, using the same per-type
                ' vertex ranges as the import, and is then deselected.
                For IndexEnt = 1 To NumEntit
                    Dim MyObj As CubeDoc.Types.Disegno = entGrafiche.EntDisPiantaByIndex(IndexEnt)
                    If MyObj.Sel Then
                        Select Case MyObj.Tipo
                            Case 1, 6, 8, 9, 11, 13, 15
                                N = MyObj.Num
                                For J = 1 To N
                                    MyObj.Vertex(J).x = MyObj.Vertex(J).x + Xa
                                    MyObj.Vertex(J).y = MyObj.Vertex(J).y + Ya
                                    MyObj.Vertex(J).z = MyObj.Vertex(J).z + Za
                                Next
                            Case 7
                                If MyObj.TipoLin > 0 Then
                                    'BSpline
                                    N = MyObj.Vertex.GetUpperBound(0)
                                    For J = 1 To N
                                        MyObj.Vertex(J).x = MyObj.Vertex(J).x + Xa
                                        MyObj.Vertex(J).y = MyObj.Vertex(J).y + Ya
                                        MyObj.Vertex(J).z = MyObj.Vertex(J).z + Za
                                    Next
                                ElseIf MyObj.TipoLin = 0 Or MyObj.TipoLin = -1 Or MyObj.TipoLin = -2 Then
                                    N = MyObj.Num
                                    For J = 1 To N
                                        MyObj.Vertex(J).x = MyObj.Vertex(J).x + Xa
                                        MyObj.Vertex(J).y = MyObj.Vertex(J).y + Ya
                                        MyObj.Vertex(J).z = MyObj.Vertex(J).z + Za
                                    Next
                                End If
                            Case 3, 4, 5, 10
                                MyObj.Vertex(1).x = MyObj.Vertex(1).x + Xa
                                MyObj.Vertex(1).y = MyObj.Vertex(1).y + Ya
                                MyObj.Vertex(1).z = MyObj.Vertex(1).z + Za
                            Case 12 'gamma
                                For J = 1 To 9
                                    MyObj.Vertex(J).x = MyObj.Vertex(J).x + Xa
                                    MyObj.Vertex(J).y = MyObj.Vertex(J).y + Ya
                                    MyObj.Vertex(J).z = MyObj.Vertex(J).z + Za
                                Next
                            Case 14 'errori
                                For J = 1 To 7
                                    MyObj.Vertex(J).x = MyObj.Vertex(J).x + Xa
                                    MyObj.Vertex(J).y = MyObj.Vertex(J).y + Ya
                                    MyObj.Vertex(J).z = MyObj.Vertex(J).z + Za
                                Next
                        End Select
                        MyObj.Sel = False
                    End If
                Next
                IndexPt = CubePuntiTopo.GetCount
                ' The loop bound is read from IndexPt once, before IndexPt becomes the counter, so
                ' points 1 to count are all visited.
                For IndexPt = 1 To IndexPt
                    Dim MyObj As CubeDoc.CubePuntoTopo = CubePuntiTopo.PointByIndex(IndexPt)
                    If MyObj.Sel Then
                        MyObj.Pos = New CubeDoc.Types.co3d(MyObj.Pos.x + Xa, MyObj.Pos.y, MyObj.Pos.z)
                        MyObj.Pos = New CubeDoc.Types.co3d(MyObj.Pos.x, MyObj.Pos.y + Ya, MyObj.Pos.z)
                        MyObj.Pos = New CubeDoc.Types.co3d(MyObj.Pos.x, MyObj.Pos.y, MyObj.Pos.z + Za)
                        MyObj.Sel = False
                    End If
                Next

                ' The redraw, command reset and project update run first. The duplicate-name
                ' warning comes last, and only when the import skipped a point.
                RigeneraGrafica(False)
                ResettaComandi()
                AggiornaAutoGestioneProgetto()
                If LocalVarBoolean Then
                    MessageBox.Show(MsgLoader.GetMsg(1852), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If
            End If
        End If

    End Sub

End Class

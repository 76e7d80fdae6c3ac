' Implements three interactive drawing commands on the ribbon form: copying a selection by a
' base-point shift, copying it as a rectangular grid, and offsetting a single line, arc-like
' entity or polyline by a distance. Each command is a step machine: it is called once per user
' input with the command string, reads the shared step counter VarCmdS to decide what that input
' means, then advances or resets the counter and the prompt in LblIstruz. Both copy commands begin
' with SelezionaSoloCAD for picking and SelezioneAttiva(1) for confirming. All three write an undo
' record through ReindirFileUndo and MemUndo before adding entities. Each creates entities with
' AddNewEntityOfType, fills them with CreaCopiaEntCAD, then adjusts their vertices in place.
Imports System.Math

Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm




    ''' <summary>
    ''' Copy-by-displacement command: steps 1–2 select and confirm, step 3 takes the base point into
    ''' P1Click, and step 4 repeats, each point making one more copy of the still-selected
    ''' originals, until the end keyword arrives.
    ''' </summary>
    Private Sub CopiaCAD(ByVal StriCmd As String, ByVal entGrafiche As CubeDoc.CubeEntDisPianta)
        Dim doc As CubeDoc.CubeDocument
        Dim DisRiferim As CubeDoc.CubePianoCalcolo
        Dim LayPunti As CubeDoc.CubeLayers
        Dim PuntiTopo As CubeDoc.CubePuntiTopo
        Dim PuntSing As CubeDoc.CubePuntoTopo
        Dim co_3d As CubeDoc.Types.co3d
        Dim RifPiano As CubeDoc.CubePianoCalcolo
        Dim RifPT As CubeDoc.CubePuntoTopo
        Dim ent As CubeDoc.Types.Disegno
        Dim entCAD As CubeDoc.Types.Disegno
        Dim Flag_dir As Short

        Dim Stri() As Short
        Dim Quanti() As Short

        Dim Shifti As CubeDoc.Types.co3d
        Dim Azi As Double

        doc = getActiveDocument()
        LayPunti = doc.GetLayers
        PuntiTopo = doc.GetPuntiTopo

        ' Step 1 only gathers the selection; moving from step 1 to step 2 is left to
        ' SelezionaSoloCAD.
        If VarCmdS = 1 Then
            '====================================================================================
            SelezionaSoloCAD(StriCmd, entGrafiche, 0)
            '====================================================================================
        ElseIf VarCmdS = 2 And StriCmd = MsgLoader.GetMsg(601) Then
            If SelezioneAttiva(1) = False Then
                MessageBox.Show(MsgLoader.GetMsg(1430), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                ' With nothing selected, the counter drops back to step 1 so that selection starts
                ' again.
                VarCmdS = VarCmdS - 1
            Else
                VarCmdS = 3
                LblIstruz.Text = MsgLoader.GetMsg(1524)
            End If
        ElseIf VarCmdS = 3 Then
            'punto di riferimento
            '****************************************************************************************
            LblIstruz.Text = MsgLoader.GetMsg(1526)
            ' The base point is kept in the shared P1Click, and every later shift in step 4 is
            ' measured from it.
            If EstraiCoordinate(StriCmd, co_3d, Flag_dir, 0, "") Then
                P1Click = co_3d
                VarCmdS = 4
                VarCmdOpDef = ""
            End If

        ElseIf VarCmdS = 4 Then

            ' The end keyword closes the command: every entity is deselected and the counter goes
            ' back to step 1, with the select-confirm keyword as the default input.
            If StriCmd = MsgLoader.GetMsg(1380) Then
                Dim i As Integer
                For i = 1 To entGrafiche.GetCount
                    ent = entGrafiche.EntDisPiantaByIndex(i)
                    If ent.Sel Then
                        ent.Sel = False
                    End If
                Next i

                'selezione blocco
                '******************************************************************************************
                LblIstruz.Text = MsgLoader.GetMsg(1153)
                VarCmdS = 1
                VarCmdOpDef = MsgLoader.GetMsg(601)

                Call AggiornaAutoGestioneProgetto()

                RigeneraGrafica(False)
                Exit Sub
            End If


            'nuovo punto o scostamenti
            '****************************************************************************************
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            ' Any other input in step 4 is read as a target point. Input that fails to parse
            ' changes nothing and leaves the wait cursor set.
            If EstraiCoordinate(StriCmd, co_3d, Flag_dir, 0, "") Then
                ' A Flag_dir of 0 from EstraiCoordinate sends the base point and the target
                ' through ControlloDirezione before the shift is computed.
                If Flag_dir = 0 Then
                    ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, co_3d.x, co_3d.y, co_3d.z, 0)
                End If
                ReDim Stri(0)
                ReDim Quanti(0)

                ' MemoryBlock fills Stri and Quanti from the current drawing, and NewBlockNumber
                ' reads these tables further down.
                MemoryBlock(entGrafiche, Stri, Quanti)

                ' The shift is the target minus the base point; e.g. base (10,5,0) and target
                ' (13,9,0) give Shifti (3,4,0), added to every copied vertex.
                Shifti.x = co_3d.x - P1Click.x
                Shifti.y = co_3d.y - P1Click.y
                Shifti.z = co_3d.z - P1Click.z


                Dim nn As Integer
                Dim Ne As Integer
                Dim k As Integer

                Ne = entGrafiche.GetCount
                Dim triggerSel As Integer = 0
                ' The undo record holds code 4, ThpFinCAD and the entity count taken before any
                ' copy is appended. It is written before the selection is counted, so it is
                ' written even when the count turns out to be zero.
                ReindirFileUndo()
                MemUndo.Write(CShort(4))
                MemUndo.Write(ThpFinCAD)
                MemUndo.Write(Ne)
                MemUndo.Close()

                For nn = 1 To Ne
                    If entGrafiche.EntDisPiantaByIndex(nn).Sel = True Then
                        triggerSel = triggerSel + 1
                    End If
                Next nn

                If triggerSel = 0 Then
                    Exit Sub
                End If


                triggerSel = 0
                ' The upper bound Ne is read once, before copies are appended, so the loop visits
                ' only the entities that existed at the start and never copies a fresh copy.
                For nn = 1 To Ne
                    ent = entGrafiche.EntDisPiantaByIndex(nn)
                    If ent.Sel = True Then
                        triggerSel = triggerSel + 1

                        entCAD = entGrafiche.AddNewEntityOfType(ent.Tipo)

                        CreaCopiaEntCAD(ent, entCAD)

                        Select Case entCAD.Tipo

                            ' For types 1, 6, 8 and 9 the shift is applied to vertices 1 through
                            ' Num; vertex 0 is never moved in any branch.
                            Case 1, 6, 8, 9
                                For k = 1 To entCAD.Num
                                    entCAD.Vertex(k).x += Shifti.x
                                    entCAD.Vertex(k).y += Shifti.y
                                    entCAD.Vertex(k).z += Shifti.z
                                Next


                            Case 7
                                ' For type 7, a positive TipoLin shifts every vertex up to the
                                ' array's upper bound. A TipoLin of 0, -1 or -2 shifts only up to
                                ' Num. Any other TipoLin value leaves the copy where the original
                                ' is.
                                If entCAD.TipoLin > 0 Then
                                    For k = 1 To entCAD.Vertex.GetUpperBound(0)
                                        entCAD.Vertex(k).x += Shifti.x
                                        entCAD.Vertex(k).y += Shifti.y
                                        entCAD.Vertex(k).z += Shifti.z
                                    Next k
                                ElseIf entCAD.TipoLin = 0 Or entCAD.TipoLin = -1 Or entCAD.TipoLin = -2 Then
                                    For k = 1 To entCAD.Num
                                        entCAD.Vertex(k).x += Shifti.x
                                        entCAD.Vertex(k).y += Shifti.y
                                        entCAD.Vertex(k).z += Shifti.z
                                    Next k
                                End If


                            ' These types move only vertex 1. OffSetCAD treats vertex 1 of types 3
                            ' and 4 as a centre and Vertex(2).x as a size, so moving that one
                            ' point moves the whole figure.
                            Case 3, 4, 5, 10

                                entCAD.Vertex(1).x += Shifti.x
                                entCAD.Vertex(1).y += Shifti.y
                                entCAD.Vertex(1).z += Shifti.z
                            ' Types 12 and 14 have fixed vertex counts, 9 and 7, and do not use
                            ' Num. Types with no case at all are copied without being moved.
                            Case 12
                                For k = 1 To 9
                                    entCAD.Vertex(k).x += Shifti.x
                                    entCAD.Vertex(k).y += Shifti.y
                                    entCAD.Vertex(k).z += Shifti.z
                                Next k
                            Case 14
                                For k = 1 To 7
                                    entCAD.Vertex(k).x += Shifti.x
                                    entCAD.Vertex(k).y += Shifti.y
                                    entCAD.Vertex(k).z += Shifti.z
                                Next k
                        End Select

                        ' A copy that belongs to a block gets its block number remapped by
                        ' NewBlockNumber; block number 0 is left as it is.
                        If entCAD.NumBlocco <> 0 Then
                            entCAD.NumBlocco = NewBlockNumber(entCAD.NumBlocco, Stri, Quanti)
                        End If

                    End If     'If ent.Sel = True Then

                Next nn

                ' When topographic points are selected as well, they are not copied: a message is
                ' shown and they are deselected.
                If SelezioneAttiva(2) Then


                    MessageBox.Show(MsgLoader.GetMsg(1815), MsgLoader.GetMsg(1816), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Call PuntiTopo.UnselectAll()

                End If


                LblIstruz.Text = MsgLoader.GetMsg(1527)

                ' StriCmd is parsed again; on success the command stays in step 4 with the end
                ' keyword as the default, so further points make further copies from the same
                ' base.
                If EstraiCoordinate(StriCmd, co_3d, Flag_dir, 0, "") Then
                    VarCmdS = 4
                    VarCmdOpDef = MsgLoader.GetMsg(1380)
                    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                    RigeneraGrafica(False)
                End If
            End If
        End If


    End Sub


    ''' <summary>
    ''' Rectangular-array command: steps 3 and 4 read the two spacings, steps 5 and 6 read the two
    ''' counts, and the last step builds the grid from the selected entities in one pass.
    ''' </summary>
    Private Sub CreaSerieRettangolareCAD(ByVal StriCmd As String, ByVal entGrafiche As CubeDoc.CubeEntDisPianta)
        Dim doc As CubeDoc.CubeDocument
        Dim DisRiferim As CubeDoc.CubePianoCalcolo
        Dim LayPunti As CubeDoc.CubeLayers
        Dim PuntiTopo As CubeDoc.CubePuntiTopo
        Dim PuntSing As CubeDoc.CubePuntoTopo
        Dim co_3d As CubeDoc.Types.co3d
        Dim RifPiano As CubeDoc.CubePianoCalcolo
        Dim RifPT As CubeDoc.CubePuntoTopo
        Dim ent As CubeDoc.Types.Disegno
        Dim EntCopy As CubeDoc.Types.Disegno


        Dim Stri() As Short
        Dim Quanti() As Short

        Dim Shifti As CubeDoc.Types.co3d
        Dim Azi As Double

        Dim ne As Integer
        Dim IndEnt As Integer
        Dim IndRiga As Integer
        Dim Ent_Sel As Integer
        Dim k As Integer

        doc = getActiveDocument()
        LayPunti = doc.GetLayers
        PuntiTopo = doc.GetPuntiTopo

        If VarCmdS = 1 Then
            '====================================================================================
            SelezionaSoloCAD(StriCmd, entGrafiche, 0)
            '====================================================================================
        ElseIf VarCmdS = 2 And StriCmd = MsgLoader.GetMsg(601) Then
            If SelezioneAttiva(1) = False Then
                MessageBox.Show(MsgLoader.GetMsg(1430), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                VarCmdS = VarCmdS - 1
            Else
                VarCmdS = 3
                LblIstruz.Text = MsgLoader.GetMsg(1817)
            End If
        ElseIf VarCmdS = 3 Then
            'lato1
            '****************************************************************************************
            If EstraiCoordinate(StriCmd, co_3d, 0, LocalVarDouble(0), "") Then
                ' The first spacing, kept in LocalVarSingle(0), later becomes the x step between
                ' columns.
                LocalVarSingle(0) = LocalVarDouble(0)
                LblIstruz.Text = MsgLoader.GetMsg(1818)
                VarCmdS = 4
                VarCmdOpDef = ""
            End If
        ElseIf VarCmdS = 4 Then
            'lato2
            '******************************************************************************************
            If EstraiCoordinate(StriCmd, co_3d, 0, LocalVarDouble(0), "") Then
                ' The second spacing, kept in LocalVarSingle(1), later becomes the y step between
                ' rows.
                LocalVarSingle(1) = LocalVarDouble(0)
                LblIstruz.Text = MsgLoader.GetMsg(1819)
                VarCmdS = 5
                VarCmdOpDef = ""
            End If
        ElseIf VarCmdS = 5 Then
            'num elementi 1
            '******************************************************************************************
            If EstraiCoordinate(StriCmd, co_3d, 0, LocalVarDouble(0), "") Then
                ' A count outside 1 to 32500 is dropped silently; the step does not change, so the
                ' next input is read as the count again.
                If Val(LocalVarDouble(0)) < 1 Or Val(LocalVarDouble(0)) > 32500 Then
                    Exit Sub
                End If
                ' CInt rounds half to even, so a typed 2.5 becomes 2 and 3.5 becomes 4.
                LocalVarInteger(0) = CInt(LocalVarDouble(0))
                LblIstruz.Text = MsgLoader.GetMsg(1820)
                VarCmdS = 6
                VarCmdOpDef = ""
            End If
        ElseIf VarCmdS = 6 Then
            'num elementi 2
            '******************************************************************************************
            If EstraiCoordinate(StriCmd, co_3d, 0, LocalVarDouble(0), "") Then
                If Val(LocalVarDouble(0)) < 1 Or Val(LocalVarDouble(0)) > 32500 Then
                    Exit Sub
                End If


                LocalVarInteger(1) = CInt(LocalVarDouble(0))

                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

                Ne = entGrafiche.GetCount
                Ent_Sel = 0
                ' Undo code 4, as in CopiaCAD, with the count taken before the grid is added.
                ReindirFileUndo()
                MemUndo.Write(CShort(4))
                MemUndo.Write(ThpFinCAD)
                MemUndo.Write(Ne)
                MemUndo.Close()

                For IndEnt = 1 To Ne
                    If entGrafiche.EntDisPiantaByIndex(IndEnt).Sel = True Then
                        Ent_Sel = Ent_Sel + 1
                    End If
                Next IndEnt

                If Ent_Sel = 0 Then
                    Exit Sub
                End If

                ' Copies are placed relative to the originals, which stay selected throughout.
                ' Shifti is the offset of the current cell from the original's cell (1,1).
                Shifti.y = 0
                Shifti.z = 0

                For IndRiga = 1 To LocalVarInteger(0)
                    Dim ll As Integer

                    ' Row 1 starts at column 2 with x already one step along, because cell (1,1)
                    ' is the original itself. For example, spacings 5 and 2 with counts 2 and 3
                    ' give copies at x=5 and 10 on y=0, then at x=0, 5 and 10 on y=2: five copies
                    ' plus the original make 2×3.
                    If IndRiga = 1 Then
                        ll = 2
                        Shifti.x = LocalVarSingle(0)
                    Else
                        ll = 1
                        Shifti.x = 0
                    End If

                    ' The start value of ll is read before the loop takes over ll as its counter,
                    ' so the 2-or-1 choice above sets the first column.
                    For ll = ll To LocalVarInteger(1)

                        ' The count is read again for each cell, but only entities that are still
                        ' selected are copied. The copies below are deselected, so only the
                        ' originals are copied each time.
                        Ne = entGrafiche.GetCount

                        ReDim Stri(0)
                        ReDim Quanti(0)

                        ' The block tables are rebuilt for each cell, so each grid cell's copies
                        ' are remapped against the drawing as it stands after the previous cells.
                        MemoryBlock(entGrafiche, Stri, Quanti)

                        Ent_Sel = 0
                        For IndEnt = 1 To Ne
                            ent = entGrafiche.EntDisPiantaByIndex(IndEnt)

                            If ent.Sel = True Then
                                Ent_Sel = Ent_Sel + 1
                                EntCopy = entGrafiche.AddNewEntityOfType(ent.Tipo)
                                CreaCopiaEntCAD(ent, EntCopy)

                                Select Case EntCopy.Tipo

                                    Case 1, 6, 8, 9
                                        For k = 1 To EntCopy.Num
                                            EntCopy.Vertex(k).x += Shifti.x
                                            EntCopy.Vertex(k).y += Shifti.y
                                            EntCopy.Vertex(k).z += Shifti.z
                                        Next

                                    Case 7
                                        If EntCopy.TipoLin > 0 Then
                                            For k = 1 To EntCopy.Vertex.GetUpperBound(0)
                                                EntCopy.Vertex(k).x += Shifti.x
                                                EntCopy.Vertex(k).y += Shifti.y
                                                EntCopy.Vertex(k).z += Shifti.z
                                            Next k
                                        ElseIf EntCopy.TipoLin = 0 Or EntCopy.TipoLin = -1 Or EntCopy.TipoLin = -2 Then
                                            For k = 1 To EntCopy.Num
                                                EntCopy.Vertex(k).x += Shifti.x
                                                EntCopy.Vertex(k).y += Shifti.y
                                                EntCopy.Vertex(k).z += Shifti.z
                                            Next k
                                        End If


                                    Case 3, 4, 5, 10

                                        EntCopy.Vertex(1).x += Shifti.x
                                        EntCopy.Vertex(1).y += Shifti.y
                                        EntCopy.Vertex(1).z += Shifti.z
                                    Case 12
                                        For k = 1 To 9
                                            EntCopy.Vertex(k).x += Shifti.x
                                            EntCopy.Vertex(k).y += Shifti.y
                                            EntCopy.Vertex(k).z += Shifti.z
                                        Next k
                                    Case 14
                                        For k = 1 To 7
                                            EntCopy.Vertex(k).x += Shifti.x
                                            EntCopy.Vertex(k).y += Shifti.y
                                            EntCopy.Vertex(k).z += Shifti.z
                                        Next k
                                End Select


                                If EntCopy.NumBlocco <> 0 Then
                                    EntCopy.NumBlocco = NewBlockNumber(EntCopy.NumBlocco, Stri, Quanti)
                                End If

                                ' The copy is deselected so that later cells do not copy it.
                                EntCopy.Sel = False
                            End If
                        Next IndEnt


                        ' The next column is one x step further along.
                        Shifti.x += LocalVarSingle(0)

                    Next ll
                    ' After a row ends, y moves one step; x was set to 0 at the top of the loop
                    ' for rows after the first.
                    Shifti.y += LocalVarSingle(1)

                Next IndRiga

                If SelezioneAttiva(2) Then

                    MessageBox.Show(MsgLoader.GetMsg(1821), MsgLoader.GetMsg(1816), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Call PuntiTopo.UnselectAll()
                End If

                ' Once the grid is built the originals are deselected too, and the command returns
                ' to step 1 ready for a new selection.
                For IndEnt = 1 To entGrafiche.GetCount()
                    entGrafiche.EntDisPiantaByIndex(IndEnt).Sel = False
                Next IndEnt

                LblIstruz.Text = MsgLoader.GetMsg(1208)

                VarCmdS = 1
                VarCmdOpDef = MsgLoader.GetMsg(601)

                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                RigeneraGrafica(False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Offset command: steps 1–2 set the offset distance, either typed or as the planar distance
    ''' between two points. Step 3 picks one entity and step 4 takes a point on the side where the
    ''' offset copy should go. After each offset the command returns to step 3, keeping the same
    ''' distance.
    ''' </summary>
    Private Sub OffSetCAD(ByVal StriCmd As String, ByVal entGrafiche As CubeDoc.CubeEntDisPianta)
        Dim P As CubeDoc.CubePianoCalcolo
        Dim co_3d As CubeDoc.Types.co3d
        Dim Flag_dir As Short
        Dim distanza As Double

        Dim i As Integer
        Dim j As Integer
        Dim strinew As String
        Dim num As Double
        Dim pend As Double

        Dim az As Double
        Dim Nent As Integer

        Dim DistSt As Double
        Dim AzRif As Double
        Dim Campione(4) As CubeDoc.Types.co2d
        Dim tipoInt As Short

        If VarCmdS = 1 Then
            'punto 1
            If EstraiCoordinate(StriCmd, co_3d, Flag_dir, distanza, "") Then
                ' A typed nonzero distance skips the second point and goes straight to picking.
                If distanza <> 0 Then
                    LocalVarDouble(0) = distanza
                    VarCmdS = 3
                    LblIstruz.Text = MsgLoader.GetMsg(1822) & " (" & MyOutFormat(LocalVarDouble(0), dec_mis, 0) & ")"
                Else
                    P1Click = co_3d
                    VarCmdS = 2
                    LblIstruz.Text = MsgLoader.GetMsg(834)
                End If
            End If
        ElseIf VarCmdS = 2 Then
            'punto 2
            If EstraiCoordinate(StriCmd, co_3d, Flag_dir, distanza, "") Then
                If distanza <> 0 Then
                    LocalVarDouble(0) = distanza
                    VarCmdS = 3
                    LblIstruz.Text = MsgLoader.GetMsg(1822) & " (" & MyOutFormat(LocalVarDouble(0), dec_mis, 0) & ")"
                Else

                    If Flag_dir = 0 Then
                        ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, co_3d.x, co_3d.y, co_3d.z, 0)
                    End If
                    P2Click = co_3d

                    ' Only x and y count, so (0,0,0) and (3,4,9) give a distance of 5.
                    LocalVarDouble(0) = System.Math.Sqrt((P2Click.x - P1Click.x) ^ 2 + (P2Click.y - P1Click.y) ^ 2)
                    VarCmdS = 3
                    LblIstruz.Text = MsgLoader.GetMsg(1822) & " (" & MyOutFormat(LocalVarDouble(0), dec_mis, 0) & ")"
                End If
            End If
        ElseIf VarCmdS = 3 Then

            ' SelezionaSingolaEntCAD returns the entity index in i and, for polylines, the picked
            ' segment in j; both are kept for step 4.
            If SelezionaSingolaEntCAD(entGrafiche, StriCmd, Flag_dir, i, j, co_3d) = True Then
                If i > 0 Then
                    Dim ents As CubeDoc.Types.Disegno
                    'per non far selezionare la polilinea 
                    ents = entGrafiche.EntDisPiantaByIndex(i)
                    ' Type 7 entities are refused with a message, and the command stays in step 3
                    ' for another pick.
                    If ents.Tipo = 7 Then
                        MessageBox.Show(MsgLoader.GetMsg(1823), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Else
                        LocalVarInteger(0) = i
                        LocalVarInteger(1) = j
                        ents.Sel = True
                        EvidenziaSelezione()
                        VarCmdS = 4
                        LblIstruz.Text = MsgLoader.GetMsg(1824)
                    End If
                End If
            End If
        ElseIf VarCmdS = 4 Then
            ' The point sets only which side of the entity the copy goes on; how far is always
            ' LocalVarDouble(0). z values are copied unchanged.
            If EstraiCoordinate(StriCmd, co_3d, Flag_dir, 0, "") Then
                Dim ents As CubeDoc.Types.Disegno
                ents = entGrafiche.EntDisPiantaByIndex(LocalVarInteger(0))
                ents.Sel = False

                Select Case ents.Tipo

                    ' The line's direction is compared with the direction from vertex 1 to the
                    ' side point. The offset runs a quarter turn to one side or the other: a line
                    ' angle of 1.0 and a point angle of 0.5 give DistSt = 1.0 − π/2 ≈ −0.571.
                    Case 1, 11
                        num = ents.Vertex(2).x - ents.Vertex(1).x
                        pend = ents.Vertex(2).y - ents.Vertex(1).y
                        fCAD.Azimut(num, pend, az)

                        DistSt = az
                        AzRif = az
                        num = co_3d.x - ents.Vertex(1).x
                        pend = co_3d.y - ents.Vertex(1).y
                        fCAD.Azimut(num, pend, az)
                        If DistSt >= az Then
                            DistSt = DistSt - (Math.PI / 2)
                        Else
                            DistSt = DistSt + (Math.PI / 2)
                        End If
                        ' The constants are π/4 and 7π/4. When the line angle is near the 0/2π
                        ' seam and the point lies beyond both ends in x, the plain comparison
                        ' picks the wrong side, so the direction is turned by π.
                        If AzRif < 0.7853981633974483 And co_3d.x < ents.Vertex(1).x And co_3d.x < ents.Vertex(2).x Then DistSt = DistSt - Math.PI
                        If AzRif > 5.497787143782138 And co_3d.x > ents.Vertex(1).x And co_3d.x > ents.Vertex(2).x Then DistSt = DistSt + Math.PI

                        Nent = entGrafiche.GetCount

                        ' Undo code 38 is used for all three offset cases, each with the count
                        ' taken before the copy is added.
                        ReindirFileUndo()
                        MemUndo.Write(CShort(38))
                        MemUndo.Write(ThpFinCAD)
                        MemUndo.Write(Nent)
                        MemUndo.Close()

                        ' Nent becomes the count before the copy plus one, and that is the value
                        ' passed to UpgradeBuffer once the copy is filled.
                        Nent = Nent + 1
                        Dim entCAD As CubeDoc.Types.Disegno
                        entCAD = entGrafiche.AddNewEntityOfType(ents.Tipo)
                        CreaCopiaEntCAD(ents, entCAD)
                        ' x moves by d·sin and y by d·cos, so DistSt is an angle from the +y axis.
                        ' With d = 2 and DistSt = π/2, both ends move 2 along +x.
                        entCAD.Vertex(1).x = ents.Vertex(1).x + LocalVarDouble(0) * System.Math.Sin(DistSt)
                        entCAD.Vertex(1).y = ents.Vertex(1).y + LocalVarDouble(0) * System.Math.Cos(DistSt)
                        entCAD.Vertex(2).x = ents.Vertex(2).x + LocalVarDouble(0) * System.Math.Sin(DistSt)
                        entCAD.Vertex(2).y = ents.Vertex(2).y + LocalVarDouble(0) * System.Math.Cos(DistSt)

                        Call UpgradeBuffer(Nent)

                    ' Vertex 1 is the centre and Vertex(2).x the size. A side point farther out
                    ' than the size grows it by d, and a nearer one shrinks it: with size 5 and d
                    ' 2, a point 7 away gives 7 and a point 3 away gives 3.
                    Case 3, 4
                        num = co_3d.x - ents.Vertex(1).x
                        pend = co_3d.y - ents.Vertex(1).y
                        az = Sqrt(num * num + pend * pend)
                        If az > ents.Vertex(2).x Then
                            az = ents.Vertex(2).x + LocalVarDouble(0)
                        Else
                            az = ents.Vertex(2).x - LocalVarDouble(0)
                        End If

                        ' Shrinking to zero or below creates nothing and writes no undo record;
                        ' the command stays in step 4.
                        If az <= 0 Then Exit Sub

                        Nent = entGrafiche.GetCount

                        ReindirFileUndo()
                        MemUndo.Write(CShort(38))
                        MemUndo.Write(ThpFinCAD)
                        MemUndo.Write(Nent)
                        MemUndo.Close()

                        Nent = Nent + 1
                        Dim entCAD As CubeDoc.Types.Disegno
                        entCAD = entGrafiche.AddNewEntityOfType(ents.Tipo)
                        CreaCopiaEntCAD(ents, entCAD)
                        entCAD.Vertex(2).x = az

                        Call UpgradeBuffer(Nent)

                    ' For polylines, only the picked segment decides the side. Every segment is
                    ' then shifted perpendicular by d, and each interior vertex becomes the
                    ' meeting point of the two shifted segments that touch it.
                    Case 8, 13, 15

                        num = ents.Vertex(LocalVarInteger(1) + 1).x - ents.Vertex(LocalVarInteger(1)).x
                        pend = ents.Vertex(LocalVarInteger(1) + 1).y - ents.Vertex(LocalVarInteger(1)).y
                        fCAD.Azimut(num, pend, az)
                        DistSt = az

                        num = co_3d.x - ents.Vertex(LocalVarInteger(1)).x
                        pend = co_3d.y - ents.Vertex(LocalVarInteger(1)).y
                        fCAD.Azimut(num, pend, az)

                        ' Flag_dir is reused here as ±1, turning each segment's angle by +π/2 or
                        ' −π/2 so that all segments shift toward the same side.
                        If DistSt >= az Then
                            Flag_dir = 1
                        Else
                            Flag_dir = -1
                        End If
                        ' The same wrap correction as for a line, applied after the side test
                        ' to the picked segment only, by flipping the side sign.
                        If DistSt < 0.7853981633974483 And co_3d.x < ents.Vertex(LocalVarInteger(1)).x And co_3d.x < ents.Vertex(LocalVarInteger(1) + 1).x Then Flag_dir = -Flag_dir
                        If DistSt > 5.497787143782138 And co_3d.x > ents.Vertex(LocalVarInteger(1)).x And co_3d.x > ents.Vertex(LocalVarInteger(1) + 1).x Then Flag_dir = -Flag_dir

                        Nent = entGrafiche.GetCount

                        ReindirFileUndo()
                        MemUndo.Write(CShort(38))
                        MemUndo.Write(ThpFinCAD)
                        MemUndo.Write(Nent)
                        MemUndo.Close()

                        Nent = Nent + 1
                        Dim entCAD As CubeDoc.Types.Disegno
                        entCAD = entGrafiche.AddNewEntityOfType(ents.Tipo)
                        CreaCopiaEntCAD(ents, entCAD)

                        ' For each interior vertex i, Campione(0–1) is the shifted segment toward
                        ' i−1 and Campione(2–3) the shifted segment toward i+1. Their
                        ' intersection, Campione(4), is the new vertex.
                        For i = 2 To ents.Num - 1
                            num = ents.Vertex(i - 1).x - ents.Vertex(i).x
                            pend = ents.Vertex(i - 1).y - ents.Vertex(i).y
                            fCAD.Azimut(num, pend, az)
                            az = az + (Math.PI / 2) * Flag_dir
                            Campione(0).x = ents.Vertex(i - 1).x + LocalVarDouble(0) * System.Math.Sin(az)
                            Campione(0).y = ents.Vertex(i - 1).y + LocalVarDouble(0) * System.Math.Cos(az)
                            Campione(1).x = ents.Vertex(i).x + LocalVarDouble(0) * System.Math.Sin(az)
                            Campione(1).y = ents.Vertex(i).y + LocalVarDouble(0) * System.Math.Cos(az)
                            num = ents.Vertex(i).x - ents.Vertex(i + 1).x
                            pend = ents.Vertex(i).y - ents.Vertex(i + 1).y
                            fCAD.Azimut(num, pend, az)
                            az = az + (Math.PI / 2) * Flag_dir
                            Campione(2).x = ents.Vertex(i).x + LocalVarDouble(0) * System.Math.Sin(az)
                            Campione(2).y = ents.Vertex(i).y + LocalVarDouble(0) * System.Math.Cos(az)
                            Campione(3).x = ents.Vertex(i + 1).x + LocalVarDouble(0) * System.Math.Sin(az)
                            Campione(3).y = ents.Vertex(i + 1).y + LocalVarDouble(0) * System.Math.Cos(az)
                            fCAD.intersection(Campione(0).x, Campione(0).y, Campione(1).x, Campione(1).y, _
                                            Campione(2).x, Campione(2).y, Campione(3).x, Campione(3).y, _
                                            Campione(4).x, Campione(4).y)
                            ' An intersection of exactly (0,0) is taken as no intersection found.
                            ' The new vertex is then the shifted end of the earlier segment at
                            ' vertex i.
                            If Campione(4).x = 0 And Campione(4).y = 0 Then
                                Campione(4).x = Campione(1).x
                                Campione(4).y = Campione(1).y
                            End If

                            entCAD.Vertex(i).x = Campione(4).x
                            entCAD.Vertex(i).y = Campione(4).y
                        Next i

                        ' The first segment is shifted on its own, to place the start of the copy.
                        num = ents.Vertex(1).x - ents.Vertex(2).x
                        pend = ents.Vertex(1).y - ents.Vertex(2).y
                        fCAD.Azimut(num, pend, az)
                        az = az + (Math.PI / 2) * Flag_dir

                        Campione(0).x = ents.Vertex(1).x + LocalVarDouble(0) * System.Math.Sin(az)
                        Campione(0).y = ents.Vertex(1).y + LocalVarDouble(0) * System.Math.Cos(az)
                        Campione(1).x = ents.Vertex(2).x + LocalVarDouble(0) * System.Math.Sin(az)
                        Campione(1).y = ents.Vertex(2).y + LocalVarDouble(0) * System.Math.Cos(az)

                        ' For type 13, type 15 and type 8 with Flag 0, the first and last vertices
                        ' are simply the shifted ends of the first and last segments.
                        If (ents.Tipo = 8 And ents.Flag = 0) Or ents.Tipo = 13 Or ents.Tipo = 15 Then
                            entCAD.Vertex(1).x = Campione(0).x 'ORIG POLIGONALE
                            entCAD.Vertex(1).y = Campione(0).y
                        End If

                        num = ents.Vertex(ents.Num - 1).x - ents.Vertex(ents.Num).x
                        pend = ents.Vertex(ents.Num - 1).y - ents.Vertex(ents.Num).y
                        fCAD.Azimut(num, pend, az)
                        az = az + (Math.PI / 2) * Flag_dir
                        Campione(2).x = ents.Vertex(ents.Num - 1).x + LocalVarDouble(0) * System.Math.Sin(az)
                        Campione(2).y = ents.Vertex(ents.Num - 1).y + LocalVarDouble(0) * System.Math.Cos(az)
                        Campione(3).x = ents.Vertex(ents.Num).x + LocalVarDouble(0) * System.Math.Sin(az)
                        Campione(3).y = ents.Vertex(ents.Num).y + LocalVarDouble(0) * System.Math.Cos(az)

                        If (ents.Tipo = 8 And ents.Flag = 0) Or ents.Tipo = 13 Or ents.Tipo = 15 Then
                            entCAD.Vertex(ents.Num).x = Campione(3).x 'ORIG POLIGONALE
                            entCAD.Vertex(ents.Num).y = Campione(3).y
                        End If

                        ' For type 8 with Flag 1, the first and last vertices coincide, so both
                        ' are set to the point where the shifted first and last segments meet. The
                        ' same (0,0) fallback applies.
                        If ents.Tipo = 8 And ents.Flag = 1 Then

                            fCAD.intersection(Campione(0).x, Campione(0).y, Campione(1).x, Campione(1).y, _
                                            Campione(2).x, Campione(2).y, Campione(3).x, Campione(3).y, _
                                            Campione(4).x, Campione(4).y)

                            If Campione(4).x = 0 And Campione(4).y = 0 Then
                                Campione(4).x = Campione(1).x
                                Campione(4).y = Campione(1).y
                            End If

                            entCAD.Vertex(1).x = Campione(4).x 'ORIG POLIGONA CHIUSA
                            entCAD.Vertex(1).y = Campione(4).y
                            entCAD.Vertex(ents.Num).x = Campione(4).x
                            entCAD.Vertex(ents.Num).y = Campione(4).y

                        End If

                        Call UpgradeBuffer(Nent)

                End Select

                ' The prompt shows no distance here, but LocalVarDouble(0) still holds it for the
                ' next pick.
                VarCmdS = 3
                LblIstruz.Text = MsgLoader.GetMsg(1822)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fills EntCOPY from EntORIG field by field. The Vertex array is freshly allocated with the
    ''' same upper bound, index 0 included, and x, y and z are copied one by one, so moving the
    ''' copy's vertices leaves the original's array as it was. Sel is not copied.
    ''' </summary>
    Private Sub CreaCopiaEntCAD(ByVal EntORIG As CubeDoc.Types.Disegno, ByRef EntCOPY As CubeDoc.Types.Disegno)

        Dim i As Integer

        EntCOPY.Tipo = EntORIG.Tipo
        EntCOPY.Colore = EntORIG.Colore
        EntCOPY.Layer = EntORIG.Layer
        EntCOPY.Num = EntORIG.Num
        EntCOPY.TipoLin = EntORIG.TipoLin
        EntCOPY.Spessore = EntORIG.Spessore
        EntCOPY.NumBlocco = EntORIG.NumBlocco
        EntCOPY.Stri = EntORIG.Stri
        EntCOPY.StriNomi = EntORIG.StriNomi
        EntCOPY.Flag = EntORIG.Flag

        ReDim EntCOPY.Vertex(EntORIG.Vertex.GetUpperBound(0))
        For i = 0 To EntORIG.Vertex.GetUpperBound(0)
            EntCOPY.Vertex(i).x = EntORIG.Vertex(i).x
            EntCOPY.Vertex(i).y = EntORIG.Vertex(i).y
            EntCOPY.Vertex(i).z = EntORIG.Vertex(i).z
        Next i

    End Sub


End Class

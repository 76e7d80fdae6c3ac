' Implements two interactive drawing commands on the rito form, each advanced one step per call
' through the shared VarCmdS state as the user picks entities: a trim that cuts a type-1 or type-8
' entity back to where it crosses a previously picked edge, and a copy of display properties from
' one source entity onto the currently selected entities. Between calls the first picked entity's
' index waits in LocalVarInteger, while LblIstruz and VarCmdOpDef prompt the next step. Before
' editing, both commands write an undo record through ReindirFileUndo and MemUndo: a command code,
' ThpFinCAD, a count slot filled in afterwards, and one block per entity from
' MemorizzaDatiUndoCAD. RigeneraGrafica redraws after the edits, and System.Math supplies the Sqrt
' used for distances.
Imports System.Math
Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm
    '
    '
    '
    Private Sub TagliaCAD(ByVal StriCmd As String, ByVal entGrafiche As CubeDoc.CubeEntDisPianta)
        '
        'Routine: richiamata da MapMain
        'Funzione: sezione routine di gestione comando
        'Parametri: (I)StriCmd= stringa associata al comando
        '           (I)entGrafiche= oggetto contenente le entita` del disegno
        '
        Dim IndEnt As Integer
        ' Reused for the Boolean result of each intersection and side test below, so its value
        ' only matters right after the call that set it.
        Dim Int1 As Boolean
        ' Crossing point chosen in the circle case: the one of the two line-circle crossings
        ' nearer to the pick point.
        Dim Pa As CubeDoc.Types.co2d
        ' Real distances in the circle case; in the line and multi-vertex cases they only receive
        ' the point filled by the side test, which is never read.
        Dim Dista, Distb As Double
        ' Point returned by the selection call; in step 2 it is the pick point that decides which
        ' part of the entity is cut away.
        Dim appP2 As CubeDoc.Types.co3d
        Dim appSubCommess As Int16
        ' Second index returned by the selection; kept in LocalVarInteger(1) and used in step 2 as
        ' the starting vertex of the picked segment of a multi-vertex edge.
        Dim IndObj, IndObj2 As Integer
        ' Count of entity blocks written into the undo record; MemorizzaDatiUndoCAD increments it.
        Dim LunKp As Integer
        ' Scratch points whose roles change per branch: usually 0 and 1 hold the cutting edge, 2
        ' and 3 the trimmed line, and 4 the crossing found; in the circle case 0 and 1 hold the
        ' trimmed line instead.
        Dim ArrGen(4) As CubeDoc.Types.co2d
        '
        If VarCmdS = 1 Then
            ' Step 1: pick the cutting edge. Nothing changes unless the selection call returns
            ' True.
            If SelezionaSingolaEntCAD(entGrafiche, StriCmd, appSubCommess, IndObj, IndObj2, appP2) = True Then
                P1Click = appP2
                ' Only a positive index goes on; otherwise the command stays in step 1 and waits
                ' for another pick.
                If IndObj > 0 Then
                    Dim CurrEnt As CubeDoc.Types.Disegno = entGrafiche.EntDisPiantaByIndex(IndObj)
                    ' The edge may be of types 1, 3, 4, 7, 8, 11 or 13; any other type shows a
                    ' warning and leaves VarCmdS at 1.
                    If CurrEnt.Tipo <> 1 And CurrEnt.Tipo <> 8 And CurrEnt.Tipo <> 3 And
                    CurrEnt.Tipo <> 4 And CurrEnt.Tipo <> 7 And CurrEnt.Tipo <> 11 And
                    CurrEnt.Tipo <> 13 Then
                        MessageBox.Show(MsgLoader.GetMsg(1760), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Exit Sub
                    End If
                    ' Both indexes are kept across calls because step 2 runs in a later invocation
                    ' with fresh locals.
                    LocalVarInteger(0) = IndObj
                    LocalVarInteger(1) = IndObj2
                    ' The edge stays selected and highlighted for the whole of step 2 so the user
                    ' can see what is cutting.
                    CurrEnt.Sel = True
                    EvidenziaSelezione()
                    VarCmdS = 2
                    LblIstruz.Text = MsgLoader.GetMsg(1761)
                    ' Step 2 compares StriCmd against this same option text and treats a match as
                    ' the request to drop the edge and go back to step 1.
                    VarCmdOpDef = MsgLoader.GetMsg(1380)
                End If
            End If
        ElseIf VarCmdS = 2 Then
            ' Cancel branch: deselects the edge, redraws and restores the step-1 prompt without
            ' touching any geometry.
            If StriCmd = MsgLoader.GetMsg(1380) Then
                VarCmdS = 1
                entGrafiche.EntDisPiantaByIndex(LocalVarInteger(0)).Sel = False
                RigeneraGrafica(False)
                LblIstruz.Text = MsgLoader.GetMsg(1164)
                VarCmdOpDef = ""
            Else
                ' Step 2: pick the entity to trim, using the same selection routine as step 1.
                If SelezionaSingolaEntCAD(entGrafiche, StriCmd, appSubCommess, IndObj, IndObj2, appP2) = True Then
                    If IndObj > 0 Then
                        ' Picking the edge itself again is ignored without a message.
                        If IndObj <> LocalVarInteger(0) Then
                            Dim CurrEnt As CubeDoc.Types.Disegno = entGrafiche.EntDisPiantaByIndex(IndObj)
                            Dim FirstEntSelez As CubeDoc.Types.Disegno = entGrafiche.EntDisPiantaByIndex(LocalVarInteger(0))
                            ' Only types 1 and 8 can be trimmed; the edge types accepted in step 1
                            ' are a wider set.
                            If CurrEnt.Tipo <> 1 And CurrEnt.Tipo <> 8 Then
                                MessageBox.Show(MsgLoader.GetMsg(1762), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                Exit Sub
                            End If
                            'la testa di freccia non puo` essere reidentificata
                            If CurrEnt.Tipo = 8 And CurrEnt.Flag = 1 Then
                                MessageBox.Show(MsgLoader.GetMsg(1763), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                Exit Sub
                            End If
                            'Definizione parametri area memoria UNDO disponibile
                            ReindirFileUndo()
                            ' Code 27 tags the undo record as a trim; the record holds only the
                            ' trimmed entity, since the edge is never modified.
                            MemUndo.Write(System.Convert.ToInt16(27))
                            MemUndo.Write(ThpFinCAD)
                            ' Leaves room for the entity count, which is only known after the
                            ' blocks are written and is filled in at byte offset 4 further down.
                            MemUndo.Seek(4, System.IO.SeekOrigin.Current)     'posizionamento contatore entita` CAD selezionate
                            LunKp = 0
                            ' Stores the entity as it is before trimming, so undo can restore its
                            ' original vertices.
                            MemorizzaDatiUndoCAD(LunKp, CurrEnt, IndObj)
                            ' Jumps back to the count slot and writes LunKp, here 1, then closes
                            ' the record before the geometry is changed.
                            MemUndo.Seek(4, System.IO.SeekOrigin.Begin)
                            MemUndo.Write(LunKp)
                            MemUndo.Close()
                            'tagliacad
                            If CurrEnt.Tipo = 1 Then
                                ' Line trimmed by a line or by a type-11 edge: the edge is taken
                                ' as the single segment from its vertex 1 to vertex 2.
                                If FirstEntSelez.Tipo = 1 Or FirstEntSelez.Tipo = 11 Then
                                    ArrGen(0).x = FirstEntSelez.Vertex(1).x
                                    ArrGen(0).y = FirstEntSelez.Vertex(1).y
                                    ArrGen(1).x = FirstEntSelez.Vertex(2).x
                                    ArrGen(1).y = FirstEntSelez.Vertex(2).y
                                    ArrGen(2).x = CurrEnt.Vertex(1).x
                                    ArrGen(2).y = CurrEnt.Vertex(1).y
                                    ArrGen(3).x = CurrEnt.Vertex(2).x
                                    ArrGen(3).y = CurrEnt.Vertex(2).y
                                    ' Looks for the crossing of the edge segment (ArrGen 0-1) with
                                    ' the trimmed line (ArrGen 2-3); the crossing point lands in
                                    ' ArrGen(4).
                                    Int1 = fCAD.real_intersection(ArrGen(0).x, ArrGen(0).y, ArrGen(1).x, ArrGen(1).y, ArrGen(2).x, ArrGen(2).y, ArrGen(3).x, ArrGen(3).y, ArrGen(4).x, ArrGen(4).y)
                                    If Int1 = True Then
                                        ' A crossing that falls on either end of the line changes
                                        ' nothing, but the routine still reaches the redraw at the
                                        ' end.
                                        If fCAD.PuntiCoincidenti(ArrGen(2).x, ArrGen(2).y, ArrGen(4).x, ArrGen(4).y) = False And
                                           fCAD.PuntiCoincidenti(ArrGen(3).x, ArrGen(3).y, ArrGen(4).x, ArrGen(4).y) = False Then
                                            ' Side test: checks whether the segment from vertex 1
                                            ' to the pick point crosses the edge. Example: edge
                                            ' (5,-10)-(5,10), line (0,0)-(10,0), crossing (5,0),
                                            ' pick (8,1): the segment (0,0)-(8,1) crosses, so
                                            ' vertex 2 moves to (5,0) and the line becomes
                                            ' (0,0)-(5,0), removing the picked part.
                                            Int1 = fCAD.real_intersection(ArrGen(0).x, ArrGen(0).y, ArrGen(1).x, ArrGen(1).y, ArrGen(2).x, ArrGen(2).y, appP2.x, appP2.y, Dista, Distb)
                                            If Int1 = False Then
                                                CurrEnt.Vertex(1).x = ArrGen(4).x
                                                CurrEnt.Vertex(1).y = ArrGen(4).y
                                            Else
                                                CurrEnt.Vertex(2).x = ArrGen(4).x
                                                CurrEnt.Vertex(2).y = ArrGen(4).y
                                            End If
                                        End If
                                    Else
                                        ' No crossing: leaves without redrawing, after the undo
                                        ' record has already been written.
                                        Exit Sub
                                    End If
                                End If
                                ' Multi-vertex edge: its segments are tried in vertex order and
                                ' the first one that crosses the line away from its ends is used.
                                If FirstEntSelez.Tipo = 8 Or FirstEntSelez.Tipo = 7 Or FirstEntSelez.Tipo = 13 Or FirstEntSelez.Tipo = 15 Then
                                    ArrGen(2).x = CurrEnt.Vertex(1).x
                                    ArrGen(2).y = CurrEnt.Vertex(1).y
                                    ArrGen(3).x = CurrEnt.Vertex(2).x
                                    ArrGen(3).y = CurrEnt.Vertex(2).y
                                    ' Runs Num - 1 times, segment i joining vertex i and i + 1;
                                    ' with Num below 2 no segment is tried and nothing changes.
                                    For i = 1 To FirstEntSelez.Num - 1
                                        Int1 = fCAD.real_intersection(FirstEntSelez.Vertex(i).x, FirstEntSelez.Vertex(i).y, FirstEntSelez.Vertex(i + 1).x, FirstEntSelez.Vertex(i + 1).y, ArrGen(2).x, ArrGen(2).y, ArrGen(3).x, ArrGen(3).y, ArrGen(4).x, ArrGen(4).y)
                                        If Int1 = True Then
                                            If fCAD.PuntiCoincidenti(ArrGen(2).x, ArrGen(2).y, ArrGen(4).x, ArrGen(4).y) = False And
                                               fCAD.PuntiCoincidenti(ArrGen(3).x, ArrGen(3).y, ArrGen(4).x, ArrGen(4).y) = False Then
                                                ' The matching segment is copied into ArrGen(0) and
                                                ' ArrGen(1) only now, because the side test below
                                                ' needs it.
                                                ArrGen(0).x = FirstEntSelez.Vertex(i).x
                                                ArrGen(0).y = FirstEntSelez.Vertex(i).y
                                                ArrGen(1).x = FirstEntSelez.Vertex(i + 1).x
                                                ArrGen(1).y = FirstEntSelez.Vertex(i + 1).y
                                                ' Same side test as the single-segment case: vertex
                                                ' 1 moves if it lies on the pick side, otherwise
                                                ' vertex 2 moves.
                                                Int1 = fCAD.real_intersection(ArrGen(0).x, ArrGen(0).y, ArrGen(1).x, ArrGen(1).y, ArrGen(2).x, ArrGen(2).y, appP2.x, appP2.y, Dista, Distb)
                                                If Int1 = False Then
                                                    CurrEnt.Vertex(1).x = ArrGen(4).x
                                                    CurrEnt.Vertex(1).y = ArrGen(4).y
                                                Else
                                                    CurrEnt.Vertex(2).x = ArrGen(4).x
                                                    CurrEnt.Vertex(2).y = ArrGen(4).y
                                                End If
                                                ' Stops at the first matching segment, so later
                                                ' segments that also cross are ignored.
                                                Exit For
                                            End If
                                        End If
                                    Next
                                End If
                                ' Line trimmed by a type-3 or type-4 edge: Vertex(1) of the edge
                                ' is passed as the centre and Vertex(2).x as the radius.
                                If FirstEntSelez.Tipo = 3 Or FirstEntSelez.Tipo = 4 Then
                                    ArrGen(0).x = CurrEnt.Vertex(1).x
                                    ArrGen(0).y = CurrEnt.Vertex(1).y
                                    ArrGen(1).x = CurrEnt.Vertex(2).x
                                    ArrGen(1).y = CurrEnt.Vertex(2).y
                                    ArrGen(2).x = FirstEntSelez.Vertex(1).x
                                    ArrGen(2).y = FirstEntSelez.Vertex(1).y
                                    Dim Circ_radius As Double = FirstEntSelez.Vertex(2).x
                                    ' Returns two crossing points in ArrGen(3) and ArrGen(4); when
                                    ' there is no crossing the routine leaves below without
                                    ' redrawing.
                                    Int1 = fCAD.intersection_line_circle(ArrGen(0).x, ArrGen(0).y, ArrGen(1).x, ArrGen(1).y, ArrGen(2).x, ArrGen(2).y, Circ_radius, ArrGen(3).x, ArrGen(3).y, ArrGen(4).x, ArrGen(4).y)
                                    If Int1 = True Then
                                        ' The crossing nearer to the pick point wins. Example:
                                        ' line (0,0)-(10,0), centre (5,0), radius 2, crossings
                                        ' (3,0) and (7,0), pick (8,0): distances 5 and 1, so Pa is
                                        ' (7,0).
                                        Dista = Sqrt((ArrGen(3).x - appP2.x) ^ 2 + (ArrGen(3).y - appP2.y) ^ 2)
                                        Distb = Sqrt((ArrGen(4).x - appP2.x) ^ 2 + (ArrGen(4).y - appP2.y) ^ 2)
                                        If Dista <= Distb Then
                                            Pa.x = ArrGen(3).x
                                            Pa.y = ArrGen(3).y
                                        Else
                                            Pa.x = ArrGen(4).x
                                            Pa.y = ArrGen(4).y
                                        End If
                                        ' Distances from each end of the line to Pa are taken
                                        ' before the sort below, which would otherwise mix up
                                        ' which vertex is which.
                                        Dista = Sqrt((ArrGen(0).x - Pa.x) ^ 2 + (ArrGen(0).y - Pa.y) ^ 2)
                                        Distb = Sqrt((ArrGen(1).x - Pa.x) ^ 2 + (ArrGen(1).y - Pa.y) ^ 2)
                                        ' Sorts each coordinate of ArrGen(0) and ArrGen(1) into
                                        ' min and max to form the line's bounding box; ArrGen(2)
                                        ' serves as the swap slot, and the centre it held is no
                                        ' longer needed.
                                        If ArrGen(0).x > ArrGen(1).x Then
                                            ArrGen(2).x = ArrGen(0).x
                                            ArrGen(0).x = ArrGen(1).x
                                            ArrGen(1).x = ArrGen(2).x
                                        End If
                                        If ArrGen(0).y > ArrGen(1).y Then
                                            ArrGen(2).y = ArrGen(0).y
                                            ArrGen(0).y = ArrGen(1).y
                                            ArrGen(1).y = ArrGen(2).y
                                        End If
                                        ' A crossing outside the line's box, widened by Teta on
                                        ' every side, lies beyond the line's ends, so nothing is
                                        ' trimmed.
                                        If (Pa.x < ArrGen(0).x - Teta) Or (Pa.x > ArrGen(1).x + Teta) Or (Pa.y < ArrGen(0).y - Teta) Or (Pa.y > ArrGen(1).y + Teta) Then
                                            Exit Sub
                                        Else
                                            ' Moves the end nearer to Pa. In the example above the
                                            ' distances from (0,0) and (10,0) are 7 and 3, so
                                            ' vertex 2 becomes (7,0).
                                            If Dista <= Distb Then
                                                CurrEnt.Vertex(1).x = Pa.x
                                                CurrEnt.Vertex(1).y = Pa.y
                                            Else
                                                CurrEnt.Vertex(2).x = Pa.x
                                                CurrEnt.Vertex(2).y = Pa.y
                                            End If
                                        End If
                                    Else
                                        Exit Sub
                                    End If
                                End If
                            ElseIf CurrEnt.Tipo = 8 Then
                                ' Type-8 entity trimmed by an edge of type 1, 11, 8, 7, 13 or 15;
                                ' for any other edge type nothing changes before the redraw.
                                If FirstEntSelez.Tipo = 1 Or FirstEntSelez.Tipo = 11 Or FirstEntSelez.Tipo = 8 Or FirstEntSelez.Tipo = 7 Or FirstEntSelez.Tipo = 13 Or FirstEntSelez.Tipo = 15 Then
                                    If FirstEntSelez.Tipo = 1 Or FirstEntSelez.Tipo = 11 Then
                                        ArrGen(0).x = FirstEntSelez.Vertex(1).x
                                        ArrGen(0).y = FirstEntSelez.Vertex(1).y
                                        ArrGen(1).x = FirstEntSelez.Vertex(2).x
                                        ArrGen(1).y = FirstEntSelez.Vertex(2).y
                                    Else
                                        ' For a multi-vertex edge, only the segment picked in step
                                        ' 1 (starting at the vertex index in LocalVarInteger(1))
                                        ' is used as the cutting edge.
                                        ArrGen(0).x = FirstEntSelez.Vertex(LocalVarInteger(1)).x
                                        ArrGen(0).y = FirstEntSelez.Vertex(LocalVarInteger(1)).y
                                        ArrGen(1).x = FirstEntSelez.Vertex(LocalVarInteger(1) + 1).x
                                        ArrGen(1).y = FirstEntSelez.Vertex(LocalVarInteger(1) + 1).y
                                    End If
                                    ' Walks the trimmed entity's segments and acts on the first
                                    ' one that crosses the cutting edge.
                                    For IndEnt = 1 To CurrEnt.Num - 1
                                        Int1 = fCAD.real_intersection(ArrGen(0).x, ArrGen(0).y, ArrGen(1).x, ArrGen(1).y, CurrEnt.Vertex(IndEnt).x, CurrEnt.Vertex(IndEnt).y, CurrEnt.Vertex(IndEnt + 1).x, CurrEnt.Vertex(IndEnt + 1).y, ArrGen(4).x, ArrGen(4).y)
                                        If Int1 = True Then
                                            ' Side test from the crossed segment's start vertex to
                                            ' the pick point; the point written to ArrGen(3) is
                                            ' not used.
                                            Int1 = fCAD.real_intersection(ArrGen(0).x, ArrGen(0).y, ArrGen(1).x, ArrGen(1).y, CurrEnt.Vertex(IndEnt).x, CurrEnt.Vertex(IndEnt).y, appP2.x, appP2.y, ArrGen(3).x, ArrGen(3).y)
                                            If Int1 = True Then
                                                ' The pick lies beyond the crossing, so the part
                                                ' before it is kept. Example: Num 5 and a crossing
                                                ' in segment 3 give Num 4, vertices 1 to 3 unchanged
                                                ' and vertex 4 set to the crossing.
                                                CurrEnt.Num = IndEnt + 1
                                                ReDim Preserve CurrEnt.Vertex(IndEnt + 1)
                                                CurrEnt.Vertex(IndEnt + 1).x = ArrGen(4).x
                                                CurrEnt.Vertex(IndEnt + 1).y = ArrGen(4).y
                                                ' The new end takes its height from the start of the
                                                ' crossed segment, since the crossing is found in 2D
                                                ' only.
                                                CurrEnt.Vertex(IndEnt + 1).z = CurrEnt.Vertex(IndEnt).z
                                                ' If the cut leaves two vertices at the same place,
                                                ' the entity's type is set to 0.
                                                If CurrEnt.Num = 2 Then
                                                    If fCAD.PuntiCoincidenti(CurrEnt.Vertex(1).x, CurrEnt.Vertex(1).y, CurrEnt.Vertex(2).x, CurrEnt.Vertex(2).y) Then
                                                        CurrEnt.Tipo = 0
                                                    End If
                                                End If
                                            Else
                                                ' Otherwise the part after the crossing is kept, and
                                                ' the crossing point becomes vertex 1. Example: Num
                                                ' 5, IndEnt 2 gives Num 4. Vertices 3, 4 and 5 go to
                                                ' slots 2 to 4 of ArrTemp, and slot 1 gets the
                                                ' crossing point.
                                                ' ArrTemp gets the new Num + 1 slots because
                                                ' vertices are numbered from 1. Num is the length
                                                ' of Vertex, so it changes only when Vertex takes
                                                ' ArrTemp, slot 0 included.
                                                Dim ArrTemp((CurrEnt.Num - IndEnt + 1)) As CubeDoc.Types.co3d
                                                Array.Copy(CurrEnt.Vertex, IndEnt + 1, ArrTemp, 2, CurrEnt.Num - IndEnt)
                                                ArrTemp(1).x = ArrGen(4).x
                                                ArrTemp(1).y = ArrGen(4).y
                                                ArrTemp(1).z = CurrEnt.Vertex(IndEnt).z
                                                ' ArrTemp(0) is never filled, so after this
                                                ' assignment Vertex(0) holds the default co3d value.
                                                CurrEnt.Vertex = ArrTemp
                                                If CurrEnt.Num = 2 Then
                                                    If fCAD.PuntiCoincidenti(CurrEnt.Vertex(1).x, CurrEnt.Vertex(1).y, CurrEnt.Vertex(2).x, CurrEnt.Vertex(2).y) Then
                                                        CurrEnt.Tipo = 0
                                                    End If
                                                End If
                                            End If
                                            ' Only the first crossed segment is cut, even if the
                                            ' edge crosses later segments too.
                                            Exit For
                                        End If
                                    Next
                                End If
                            End If
                            ' VarCmdS stays 2 and the edge stays selected, so each further pick
                            ' trims another entity against the same edge until the cancel option
                            ' is given.
                            RigeneraGrafica(False)
                        End If
                    End If
                End If
            End If
        End If
        '
    End Sub
    ''' <summary>
    ''' Appends one entity block to the open undo record and increments kk, the count the caller
    ''' writes back into the record header. Field order here is the record format, so any reader
    ''' must read fields in exactly this order.
    ''' </summary>
    Private Sub MemorizzaDatiUndoCAD(ByRef kk As Integer, ByVal EntCAD As CubeDoc.Types.Disegno, ByVal ii As Integer)
        '
        'Routine: richiamata da varie routines
        'Funzione: memorizzazione sul file di UNDO dei dati dell'entita` identificata da uno scostamento
        'Parametri: (IO)kk= scostamento del file
        '           (I)EntCAD= oggetto entita` cad da memorizzare
        '           (I)ii= indice entita` CAD
        '
        Dim IndVertex As Integer
        ' Holds the upper bound of Vertex, not the number of used vertices, so slot 0 and any
        ' slots beyond Num are stored too.
        Dim NumVertex As Integer
        '
        'aggiorna il contatore degli oggetti memorizzati
        kk = kk + 1
        'messaggio principale
        MemUndo.Write(ii)
        MemUndo.Write(EntCAD.Tipo)
        MemUndo.Write(EntCAD.Colore)
        MemUndo.Write(EntCAD.Flag)
        MemUndo.Write(EntCAD.Layer)
        MemUndo.Write(EntCAD.Num)
        MemUndo.Write(EntCAD.NumBlocco)
        MemUndo.Write(EntCAD.Spessore)
        MemUndo.Write(EntCAD.TipoLin)
        ' A missing string is written as empty text, so every block has a string at this position
        ' and the field order stays fixed.
        If IsNothing(EntCAD.Stri) = True Then
            MemUndo.Write("")
        Else
            MemUndo.Write(EntCAD.Stri)
        End If
        If IsNothing(EntCAD.StriNomi) = True Then
            MemUndo.Write("")
        Else
            MemUndo.Write(EntCAD.StriNomi)
        End If
        ' Vertex must be allocated. Example: an array dimensioned 0 to 3 writes 3 here and then
        ' four x, y, z triples.
        NumVertex = EntCAD.Vertex.GetUpperBound(0)
        MemUndo.Write(NumVertex)
        For IndVertex = 0 To NumVertex
            MemUndo.Write(EntCAD.Vertex(IndVertex).x)
            MemUndo.Write(EntCAD.Vertex(IndVertex).y)
            MemUndo.Write(EntCAD.Vertex(IndVertex).z)
        Next
        '
    End Sub
    ''' <summary>
    ''' Three-step command: step 1 picks the source, step 2 passes picks to SelezionaSoloCAD to mark
    ''' the destinations, and step 3 copies properties onto every selected entity when StriCmd is
    ''' the option text 601.
    ''' </summary>
    Private Sub CopiaPropCAD(ByVal StriCmd As String, ByVal entGrafiche As CubeDoc.CubeEntDisPianta)
        '
        'Routine: richiamata da MapMain
        'Funzione: sezione routine di gestione comando aggiornamento propieta` CAD
        'Parametri: (I)StriCmd= stringa associata al comando
        '           (I)entGrafiche= oggetto contenente le entita` del disegno
        '
        Dim appP2 As CubeDoc.Types.co3d
        Dim appSubCommess As Int16
        Dim IndEnt As Integer
        Dim IndObjI As Integer
        Dim TipoEnt As Integer
        '
        Dim CurrDoc As CubeDoc.CubeDocument = getActiveDocument()
        Dim entLayers As CubeDoc.CubeLayers = CurrDoc.GetLayers()
        ' Used only at the end, to clear the topographic point selection after the copy.
        Dim entPuntiTopo As CubeDoc.CubePuntiTopo = CurrDoc.GetPuntiTopo()
        '
        'Scelta entita` sorgente per copiare propieta`
        If VarCmdS = 1 Then
            ' TipoEnt receives the same fifth output that TagliaCAD keeps as a segment index; it
            ' is not read here.
            If SelezionaSingolaEntCAD(entGrafiche, StriCmd, appSubCommess, IndObjI, TipoEnt, appP2) = True Then
                If IndObjI > 0 Then
                    LocalVarInteger(0) = IndObjI
                    ' Marks and highlights the source; step 3 clears this mark again before
                    ' scanning for destinations.
                    entGrafiche.EntDisPiantaByIndex(IndObjI).Sel = True
                    EvidenziaSelezione()
                    VarCmdS = 2
                    LblIstruz.Text = MsgLoader.GetMsg(1764)
                    ' This option text is the command that step 3 waits for to apply the copy.
                    VarCmdOpDef = MsgLoader.GetMsg(601)
                End If
            End If
        Else
            'Scelta outline per selezione entita` destinazione
            If VarCmdS = 2 Then
                ' Every call in step 2 is handed to SelezionaSoloCAD; the copy below runs only
                ' when VarCmdS is 3 and StriCmd matches option 601.
                SelezionaSoloCAD(StriCmd, entGrafiche, 0)
            Else
                'Aggiornamento proprieta` selezioni destinazione
                If VarCmdS = 3 And (StriCmd = MsgLoader.GetMsg(601)) Then
                    Dim LunKp As Integer
                    ' The source comes from the index kept in step 1.
                    Dim CurrEnt As CubeDoc.Types.Disegno = entGrafiche.EntDisPiantaByIndex(LocalVarInteger(0))
                    ' Clearing the source's mark first keeps it out of the destination scan below.
                    CurrEnt.Sel = False
                    'Definizione parametri area memoria UNDO disponibile
                    ReindirFileUndo()
                    ' Code 37 tags the undo record as a property copy; the count slot is filled in
                    ' after the scan.
                    MemUndo.Write(System.Convert.ToInt16(37))
                    MemUndo.Write(ThpFinCAD)
                    MemUndo.Seek(4, System.IO.SeekOrigin.Current)         'posizionamento contatore entita` CAD selezionate
                    LunKp = 0
                    ' Scans every entity, from index 1 to GetCount, and acts only on those whose
                    ' Sel flag is set.
                    For IndEnt = 1 To entGrafiche.GetCount()
                        Dim CurrEntJ As CubeDoc.Types.Disegno = entGrafiche.EntDisPiantaByIndex(IndEnt)
                        If CurrEntJ.Sel = True Then
                            ' Each selected entity is stored for undo before any change, including
                            ' those whose type pair below copies nothing.
                            MemorizzaDatiUndoCAD(LunKp, CurrEntJ, IndEnt)
                            ' The source's type picks the rule, then the destination's type picks
                            ' which fields to copy. Destination types missing from a list, and any
                            ' source type with no case here, leave the entity unchanged apart from
                            ' deselection.
                            Select Case CurrEnt.Tipo
                                Case 1  'linea
                                    Select Case CurrEntJ.Tipo
                                        ' Drawable destination types take layer, colour, thickness
                                        ' and line type.
                                        Case 1, 3, 4, 5, 8, 9, 11, 13, 15 'considera tutto tranne testo e blocchi XREF
                                            CurrEntJ.Layer = CurrEnt.Layer
                                            CurrEntJ.Colore = CurrEnt.Colore
                                            CurrEntJ.Spessore = CurrEnt.Spessore
                                            CurrEntJ.TipoLin = CurrEnt.TipoLin
                                        ' Type-7 destinations take layer, colour and thickness but
                                        ' keep their own line type.
                                        Case 7 'testo
                                            CurrEntJ.Layer = CurrEnt.Layer
                                            CurrEntJ.Colore = CurrEnt.Colore
                                            CurrEntJ.Spessore = CurrEnt.Spessore
                                        ' Type-10 destinations take only layer and colour.
                                        Case 10 'punto
                                            CurrEntJ.Layer = CurrEnt.Layer
                                            CurrEntJ.Colore = CurrEnt.Colore
                                        ' Types 12 and 14 take layer, colour and thickness but
                                        ' keep their own line type.
                                        Case 12, 14 'tabella, pilastro in pianta
                                            CurrEntJ.Layer = CurrEnt.Layer
                                            CurrEntJ.Colore = CurrEnt.Colore
                                            CurrEntJ.Spessore = CurrEnt.Spessore
                                    End Select
                                ' Same copy rules as for a type-1 source.
                                Case 3  'arco
                                    Select Case CurrEntJ.Tipo
                                        Case 1, 3, 4, 5, 8, 9, 11, 13, 15 'considera tutto tranne testo e blocchi XREF
                                            CurrEntJ.Layer = CurrEnt.Layer
                                            CurrEntJ.Colore = CurrEnt.Colore
                                            CurrEntJ.Spessore = CurrEnt.Spessore
                                            CurrEntJ.TipoLin = CurrEnt.TipoLin
                                        Case 7 'testo
                                            CurrEntJ.Layer = CurrEnt.Layer
                                            CurrEntJ.Colore = CurrEnt.Colore
                                            CurrEntJ.Spessore = CurrEnt.Spessore
                                        Case 10 'punto
                                            CurrEntJ.Layer = CurrEnt.Layer
                                            CurrEntJ.Colore = CurrEnt.Colore
                                        Case 12, 14 'tabella, pilastro in pianta
                                            CurrEntJ.Layer = CurrEnt.Layer
                                            CurrEntJ.Colore = CurrEnt.Colore
                                            CurrEntJ.Spessore = CurrEnt.Spessore
                                    End Select
                                ' Same copy rules as for a type-1 source.
                                Case 4  'ellisse
                                    Select Case CurrEntJ.Tipo
                                        Case 1, 3, 4, 5, 8, 9, 11, 13, 15 'considera tutto tranne testo e blocchi XREF
                                            CurrEntJ.Layer = CurrEnt.Layer
                                            CurrEntJ.Colore = CurrEnt.Colore
                                            CurrEntJ.Spessore = CurrEnt.Spessore
                                            CurrEntJ.TipoLin = CurrEnt.TipoLin
                                        Case 7 'testo
                                            CurrEntJ.Layer = CurrEnt.Layer
                                            CurrEntJ.Colore = CurrEnt.Colore
                                            CurrEntJ.Spessore = CurrEnt.Spessore
                                        Case 10 'punto
                                            CurrEntJ.Layer = CurrEnt.Layer
                                            CurrEntJ.Colore = CurrEnt.Colore
                                        Case 12, 14 'tabella, pilastro in pianta
                                            CurrEntJ.Layer = CurrEnt.Layer
                                            CurrEntJ.Colore = CurrEnt.Colore
                                            CurrEntJ.Spessore = CurrEnt.Spessore
                                    End Select
                                ' Same copy rules as for a type-1 source.
                                Case 5  'polilinea
                                    Select Case CurrEntJ.Tipo
                                        Case 1, 3, 4, 5, 8, 9, 11, 13, 15 'considera tutto tranne testo e blocchi XREF
                                            CurrEntJ.Layer = CurrEnt.Layer
                                            CurrEntJ.Colore = CurrEnt.Colore
                                            CurrEntJ.Spessore = CurrEnt.Spessore
                                            CurrEntJ.TipoLin = CurrEnt.TipoLin
                                        Case 7 'testo
                                            CurrEntJ.Layer = CurrEnt.Layer
                                            CurrEntJ.Colore = CurrEnt.Colore
                                            CurrEntJ.Spessore = CurrEnt.Spessore
                                        Case 10 'punto
                                            CurrEntJ.Layer = CurrEnt.Layer
                                            CurrEntJ.Colore = CurrEnt.Colore
                                        Case 12, 14 'tabella, pilastro in pianta
                                            CurrEntJ.Layer = CurrEnt.Layer
                                            CurrEntJ.Colore = CurrEnt.Colore
                                            CurrEntJ.Spessore = CurrEnt.Spessore
                                    End Select
                                ' A type-7 source never passes its line type to other types, and
                                ' type-5 destinations are left untouched.
                                Case 7  'campitura
                                    Select Case CurrEntJ.Tipo
                                            'considera tutto tranne linee, testo e blocchi XREF
                                        Case 1, 3, 4, 8, 9, 11, 13, 15
                                            CurrEntJ.Layer = CurrEnt.Layer
                                            CurrEntJ.Colore = CurrEnt.Colore
                                            CurrEntJ.Spessore = CurrEnt.Spessore
                                        Case 7  'campitura
                                            CurrEntJ.Layer = CurrEnt.Layer
                                            CurrEntJ.Colore = CurrEnt.Colore
                                            CurrEntJ.Spessore = CurrEnt.Spessore
                                            ' Pattern data is copied only when both TipoLin values
                                            ' have the same sign: both positive copies TipoLin,
                                            ' Flag and Vertex(0) and rebuilds the pattern through
                                            ' GeneraCampitura, both zero or negative copies Flag
                                            ' and Vertex(0) only, and a mixed pair copies neither.
                                            If CurrEntJ.TipoLin > 0 And CurrEnt.TipoLin > 0 Then
                                                CurrEntJ.TipoLin = CurrEnt.TipoLin
                                                CurrEntJ.Flag = CurrEnt.Flag
                                                CurrEntJ.Vertex(0) = CurrEnt.Vertex(0)
                                                GeneraCampitura(IndEnt)
                                            End If
                                            If CurrEntJ.TipoLin <= 0 And CurrEnt.TipoLin <= 0 Then
                                                CurrEntJ.Flag = CurrEnt.Flag
                                                CurrEntJ.Vertex(0) = CurrEnt.Vertex(0)
                                            End If
                                        Case 10 'punto
                                            CurrEntJ.Layer = CurrEnt.Layer
                                            CurrEntJ.Colore = CurrEnt.Colore
                                        Case 12, 14 'tabella, pilastro in pianta
                                            CurrEntJ.Layer = CurrEnt.Layer
                                            CurrEntJ.Colore = CurrEnt.Colore
                                            CurrEntJ.Spessore = CurrEnt.Spessore
                                    End Select
                                ' Same copy rules as for a type-1 source.
                                Case 8  'testa freccia
                                    Select Case CurrEntJ.Tipo
                                        Case 1, 3, 4, 5, 8, 9, 11, 13, 15 'considera tutto tranne testo e blocchi XREF
                                            CurrEntJ.Layer = CurrEnt.Layer
                                            CurrEntJ.Colore = CurrEnt.Colore
                                            CurrEntJ.Spessore = CurrEnt.Spessore
                                            CurrEntJ.TipoLin = CurrEnt.TipoLin
                                        Case 7 'testo
                                            CurrEntJ.Layer = CurrEnt.Layer
                                            CurrEntJ.Colore = CurrEnt.Colore
                                            CurrEntJ.Spessore = CurrEnt.Spessore
                                        Case 10 'punto
                                            CurrEntJ.Layer = CurrEnt.Layer
                                            CurrEntJ.Colore = CurrEnt.Colore
                                        Case 12, 14 'tabella, pilastro in pianta
                                            CurrEntJ.Layer = CurrEnt.Layer
                                            CurrEntJ.Colore = CurrEnt.Colore
                                            CurrEntJ.Spessore = CurrEnt.Spessore
                                    End Select
                                ' Same copy rules as for a type-1 source.
                                Case 9  'punto quota
                                    Select Case CurrEntJ.Tipo
                                        Case 1, 3, 4, 5, 8, 9, 11, 13, 15 'considera tutto tranne testo e blocchi XREF
                                            CurrEntJ.Layer = CurrEnt.Layer
                                            CurrEntJ.Colore = CurrEnt.Colore
                                            CurrEntJ.Spessore = CurrEnt.Spessore
                                            CurrEntJ.TipoLin = CurrEnt.TipoLin
                                        Case 7 'testo
                                            CurrEntJ.Layer = CurrEnt.Layer
                                            CurrEntJ.Colore = CurrEnt.Colore
                                            CurrEntJ.Spessore = CurrEnt.Spessore
                                        Case 10 'punto
                                            CurrEntJ.Layer = CurrEnt.Layer
                                            CurrEntJ.Colore = CurrEnt.Colore
                                        Case 12, 14 'tabella, pilastro in pianta
                                            CurrEntJ.Layer = CurrEnt.Layer
                                            CurrEntJ.Colore = CurrEnt.Colore
                                            CurrEntJ.Spessore = CurrEnt.Spessore
                                    End Select
                                ' A type-10 source passes only layer and colour to every other
                                ' type; only another type-10 entity also receives its extra
                                ' fields.
                                Case 10 'punto
                                    Select Case CurrEntJ.Tipo
                                        Case 1, 3, 4, 5, 8, 9, 11, 13, 15 'considera tutto tranne blocchi XREF
                                            CurrEntJ.Layer = CurrEnt.Layer
                                            CurrEntJ.Colore = CurrEnt.Colore
                                        Case 7 'testo
                                            CurrEntJ.Layer = CurrEnt.Layer
                                            CurrEntJ.Colore = CurrEnt.Colore
                                        Case 10 'punto
                                            CurrEntJ.Layer = CurrEnt.Layer
                                            CurrEntJ.Colore = CurrEnt.Colore
                                            ' Vertex(2).x and Vertex(2).z carry type-10 data here;
                                            ' Vertex(2).y is left as it is.
                                            CurrEntJ.Vertex(2).x = CurrEnt.Vertex(2).x
                                            CurrEntJ.Vertex(2).z = CurrEnt.Vertex(2).z
                                            CurrEntJ.Spessore = CurrEnt.Spessore
                                            CurrEntJ.TipoLin = CurrEnt.TipoLin
                                            CurrEntJ.Flag = CurrEnt.Flag
                                            CurrEntJ.StriNomi = CurrEnt.StriNomi
                                        Case 12, 14 'tabella, pilastro in pianta
                                            CurrEntJ.Layer = CurrEnt.Layer
                                            CurrEntJ.Colore = CurrEnt.Colore
                                    End Select
                                ' Types 11 and 13 get their own cases below, so they are left out
                                ' of this general group.
                                Case 11 'rettangolo
                                    Select Case CurrEntJ.Tipo
                                            'considera tutto tranne poliline, testo e blocchi XREF
                                        Case 1, 3, 4, 5, 8, 9, 15
                                            CurrEntJ.Layer = CurrEnt.Layer
                                            CurrEntJ.Colore = CurrEnt.Colore
                                            CurrEntJ.Spessore = CurrEnt.Spessore
                                            CurrEntJ.TipoLin = CurrEnt.TipoLin
                                        Case 7 'testo
                                            CurrEntJ.Layer = CurrEnt.Layer
                                            CurrEntJ.Colore = CurrEnt.Colore
                                            CurrEntJ.Spessore = CurrEnt.Spessore
                                        Case 10 'punto
                                            CurrEntJ.Layer = CurrEnt.Layer
                                            CurrEntJ.Colore = CurrEnt.Colore
                                        Case 11 'rettangolo
                                            CurrEntJ.Layer = CurrEnt.Layer
                                            CurrEntJ.Colore = CurrEnt.Colore
                                            CurrEntJ.Spessore = CurrEnt.Spessore
                                            CurrEntJ.TipoLin = CurrEnt.TipoLin
                                            ' Between two type-11 entities the value kept in
                                            ' Vertex(3).x is copied along with Vertex(0) and
                                            ' StriNomi.
                                            CurrEntJ.Vertex(3).x = CurrEnt.Vertex(3).x
                                            CurrEntJ.Vertex(0) = CurrEnt.Vertex(0)
                                            CurrEntJ.StriNomi = CurrEnt.StriNomi
                                        Case 12, 14 'tabella, pilastro in pianta
                                            CurrEntJ.Layer = CurrEnt.Layer
                                            CurrEntJ.Colore = CurrEnt.Colore
                                            CurrEntJ.Spessore = CurrEnt.Spessore
                                        Case 13 'poliline
                                            CurrEntJ.Layer = CurrEnt.Layer
                                            CurrEntJ.Colore = CurrEnt.Colore
                                            CurrEntJ.Spessore = CurrEnt.Spessore
                                            CurrEntJ.TipoLin = CurrEnt.TipoLin
                                            ' A type-13 destination keeps that value in the slot
                                            ' just past its last vertex, so its Vertex array must
                                            ' reach index Num + 1.
                                            CurrEntJ.Vertex(CurrEntJ.Num + 1).x = CurrEnt.Vertex(3).x
                                            CurrEntJ.Vertex(0) = CurrEnt.Vertex(0)
                                            CurrEntJ.StriNomi = CurrEnt.StriNomi
                                    End Select
                                ' A type-12 source passes thickness but never line type to other
                                ' types.
                                Case 12 'tabella, pilastro in pianta
                                    Select Case CurrEntJ.Tipo
                                        Case 1, 3, 4, 5, 8, 9, 11, 13, 15 'considera tutto tranne blocchi XREF
                                            CurrEntJ.Layer = CurrEnt.Layer
                                            CurrEntJ.Colore = CurrEnt.Colore
                                            CurrEntJ.Spessore = CurrEnt.Spessore
                                        Case 7 'testo
                                            CurrEntJ.Layer = CurrEnt.Layer
                                            CurrEntJ.Colore = CurrEnt.Colore
                                            CurrEntJ.Spessore = CurrEnt.Spessore
                                        Case 10 'punto
                                            CurrEntJ.Layer = CurrEnt.Layer
                                            CurrEntJ.Colore = CurrEnt.Colore
                                        Case 12 'tabella, pilastro in pianta
                                            CurrEntJ.Layer = CurrEnt.Layer
                                            CurrEntJ.Colore = CurrEnt.Colore
                                            CurrEntJ.Spessore = CurrEnt.Spessore
                                            CurrEntJ.TipoLin = CurrEnt.TipoLin
                                            CurrEntJ.StriNomi = CurrEnt.StriNomi
                                            CurrEntJ.Vertex(0) = CurrEnt.Vertex(0)
                                            ' Copies the chosen fields of Vertex(10) and
                                            ' Vertex(11), then CostruisciQuotatura rebuilds the
                                            ' destination from its new settings.
                                            CurrEntJ.Vertex(10).x = CurrEnt.Vertex(10).x
                                            CurrEntJ.Vertex(10).y = CurrEnt.Vertex(10).y
                                            CurrEntJ.Vertex(11).y = CurrEnt.Vertex(11).y
                                            CurrEntJ.Vertex(11).z = CurrEnt.Vertex(11).z
                                            CostruisciQuotatura(CurrEntJ)
                                        Case 14 'pilastro in pianta
                                            CurrEntJ.Layer = CurrEnt.Layer
                                            CurrEntJ.Colore = CurrEnt.Colore
                                            CurrEntJ.Spessore = CurrEnt.Spessore
                                    End Select
                                ' Types 11 and 13 get their own cases below, so they are left out
                                ' of this general group.
                                Case 13 'poliline
                                    Select Case CurrEntJ.Tipo
                                        'considera tutto tranne linee, testo e blocchi XREF
                                        Case 1, 3, 4, 5, 8, 9, 15
                                            CurrEntJ.Layer = CurrEnt.Layer
                                            CurrEntJ.Colore = CurrEnt.Colore
                                            CurrEntJ.Spessore = CurrEnt.Spessore
                                            CurrEntJ.TipoLin = CurrEnt.TipoLin
                                        Case 7 'testo
                                            CurrEntJ.Layer = CurrEnt.Layer
                                            CurrEntJ.Colore = CurrEnt.Colore
                                            CurrEntJ.Spessore = CurrEnt.Spessore
                                        Case 10 'punto
                                            CurrEntJ.Layer = CurrEnt.Layer
                                            CurrEntJ.Colore = CurrEnt.Colore
                                        Case 11 'rettangolo
                                            CurrEntJ.Layer = CurrEnt.Layer
                                            CurrEntJ.Colore = CurrEnt.Colore
                                            CurrEntJ.Spessore = CurrEnt.Spessore
                                            CurrEntJ.TipoLin = CurrEnt.TipoLin
                                            ' Unlike the type-11 to type-13 case, the value after
                                            ' the last vertex is not carried into the rectangle's
                                            ' Vertex(3).x.
                                            CurrEntJ.Vertex(0) = CurrEnt.Vertex(0)
                                            CurrEntJ.StriNomi = CurrEnt.StriNomi
                                        Case 12, 14 'tabella, pilastro in pianta
                                            CurrEntJ.Layer = CurrEnt.Layer
                                            CurrEntJ.Colore = CurrEnt.Colore
                                            CurrEntJ.Spessore = CurrEnt.Spessore
                                        Case 13 'poliline
                                            CurrEntJ.Layer = CurrEnt.Layer
                                            CurrEntJ.Colore = CurrEnt.Colore
                                            CurrEntJ.Spessore = CurrEnt.Spessore
                                            CurrEntJ.TipoLin = CurrEnt.TipoLin
                                            ' Each side is indexed by its own Num, so the slot
                                            ' just past the source's last vertex goes to the slot
                                            ' just past the destination's last vertex.
                                            CurrEntJ.Vertex(CurrEntJ.Num + 1).x = CurrEnt.Vertex(CurrEnt.Num + 1).x
                                            CurrEntJ.Vertex(0) = CurrEnt.Vertex(0)
                                            CurrEntJ.StriNomi = CurrEnt.StriNomi
                                    End Select
                                ' A type-14 source passes thickness but no line type except to
                                ' another type-14 entity.
                                Case 14 'quotatura altimetrica
                                    Select Case CurrEntJ.Tipo
                                        Case 1, 3, 4, 5, 8, 9, 11, 13, 15 'considera tutto tranne testo e blocchi XREF
                                            CurrEntJ.Layer = CurrEnt.Layer
                                            CurrEntJ.Colore = CurrEnt.Colore
                                            CurrEntJ.Spessore = CurrEnt.Spessore
                                        Case 7 'testo
                                            CurrEntJ.Layer = CurrEnt.Layer
                                            CurrEntJ.Colore = CurrEnt.Colore
                                            CurrEntJ.Spessore = CurrEnt.Spessore
                                        Case 10 'punto
                                            CurrEntJ.Layer = CurrEnt.Layer
                                            CurrEntJ.Colore = CurrEnt.Colore
                                        Case 12 'tabella
                                            CurrEntJ.Layer = CurrEnt.Layer
                                            CurrEntJ.Colore = CurrEnt.Colore
                                            CurrEntJ.Spessore = CurrEnt.Spessore
                                        Case 14 'quotatura altimetrica
                                            CurrEntJ.Layer = CurrEnt.Layer
                                            CurrEntJ.Colore = CurrEnt.Colore
                                            CurrEntJ.Spessore = CurrEnt.Spessore
                                            CurrEntJ.TipoLin = CurrEnt.TipoLin
                                            CurrEntJ.StriNomi = CurrEnt.StriNomi
                                            CurrEntJ.Vertex(0) = CurrEnt.Vertex(0)
                                            CurrEntJ.Vertex(0) = CurrEnt.Vertex(0)
                                            ' After copying settings, the entity is rebuilt from
                                            ' its own Stri text through CostruisciQuotaturaAltim.
                                            CostruisciQuotaturaAltim(CurrEntJ, CurrEntJ.Stri)
                                    End Select
                                ' A type-15 source passes its line type to drawable types; only
                                ' another type-15 entity also gets Vertex(0) and StriNomi.
                                Case 15 'blocco XREF
                                    Select Case CurrEntJ.Tipo
                                        'considera tutto tranne testo e blocchi XREF
                                        Case 1, 3, 4, 5, 8, 9, 11, 13
                                            CurrEntJ.Layer = CurrEnt.Layer
                                            CurrEntJ.Colore = CurrEnt.Colore
                                            CurrEntJ.Spessore = CurrEnt.Spessore
                                            CurrEntJ.TipoLin = CurrEnt.TipoLin
                                        Case 7 'testo
                                            CurrEntJ.Layer = CurrEnt.Layer
                                            CurrEntJ.Colore = CurrEnt.Colore
                                            CurrEntJ.Spessore = CurrEnt.Spessore
                                        Case 10 'punto
                                            CurrEntJ.Layer = CurrEnt.Layer
                                            CurrEntJ.Colore = CurrEnt.Colore
                                        Case 12, 14 'tabella, pilastro in pianta
                                            CurrEntJ.Layer = CurrEnt.Layer
                                            CurrEntJ.Colore = CurrEnt.Colore
                                            CurrEntJ.Spessore = CurrEnt.Spessore
                                        Case 15 'blocco XREF
                                            CurrEntJ.Layer = CurrEnt.Layer
                                            CurrEntJ.Colore = CurrEnt.Colore
                                            CurrEntJ.Spessore = CurrEnt.Spessore
                                            CurrEntJ.TipoLin = CurrEnt.TipoLin
                                            CurrEntJ.Vertex(0) = CurrEnt.Vertex(0)
                                            CurrEntJ.StriNomi = CurrEnt.StriNomi
                                    End Select
                            End Select
                            ' Each destination is deselected as it is handled, so when the scan
                            ' ends no entity remains selected.
                            CurrEntJ.Sel = False
                        End If
                    Next IndEnt
                    ' Writes the number of stored blocks into the slot left at offset 4, then
                    ' closes the undo record.
                    MemUndo.Seek(4, System.IO.SeekOrigin.Begin)
                    MemUndo.Write(LunKp)
                    MemUndo.Close()
                    ' Topographic points are cleared separately, and only when SelezioneAttiva(2)
                    ' is set.
                    If SelezioneAttiva(2) Then entPuntiTopo.UnselectAll()
                    RigeneraGrafica(False)
                    LblIstruz.Text = MsgLoader.GetMsg(1172)
                    ' Returns the command to step 1 and clears the option, so a new copy starts
                    ' with a fresh source pick.
                    VarCmdS = 1
                    VarCmdOpDef = ""
                End If
            End If
        End If
        '
    End Sub
End Class

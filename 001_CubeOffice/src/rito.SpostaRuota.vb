' Implements four interactive plan-editing commands: moving the selected drawing entities,
' rotating them, mirroring them as new copies, and shifting the elevation of selected topo points
' so that a reference point takes a typed value. Each command is re-entered once per user input,
' with the typed or clicked text in StriCmd, and the shared field VarCmdS records which step it
' has reached. P1Click, P2Click, LocalVarSingle, LocalVarInteger and VarCmdOpDef carry data from
' one call to the next, while LblIstruz shows the next prompt. Every command writes an undo record
' through ReindirFileUndo and MemUndo before it changes geometry. On completion it sets VarCmdS
' back to 1, restores message 601 as the default option and redraws with RigeneraGrafica.
Imports CubeDoc
Imports CubeDoc.Types

Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm

    ''' <summary>
    ''' Move command. Step 1 selects, step 2 confirms, step 3 takes the base point and step 4 takes
    ''' the destination point. The difference between the two points is then added in x, y and z to
    ''' every selected entity and, if the user agrees, to every selected topo point.
    ''' </summary>
    Private Sub SpostaCAD(ByVal StriCmd As String, ByVal entGrafiche As CubeEntDisPianta)
        ' SPOSTA OGGETTI CAD
        Dim objDocument As CubeDocument = getActiveDocument()
        Dim objLayers As CubeLayers = objDocument.GetLayers()
        Dim objPuntiTopo As CubePuntiTopo = objDocument.GetPuntiTopo()

        ' Seleziona oggetti
        If VarCmdS = 1 Then
            ' While VarCmdS is 1, every input goes to the general selection routine. The step only
            ' advances past 1 outside this method.
            SelezioneGenerale(StriCmd)
            Exit Sub
        End If

        ' Step 2 advances only when the input equals message 601. Any other input at step 2
        ' matches none of the blocks below and is ignored.
        If VarCmdS = 2 And StriCmd = MsgLoader.GetMsg(601) Then
            ' Selection kind 3 is the one checked after SelezioneGenerale. With nothing selected,
            ' the user is warned and returned to step 1 so they can select again.
            If SelezioneAttiva(3) = False Then
                MessageBox.Show(MsgLoader.GetMsg(1416), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                VarCmdS = VarCmdS - 1
                Exit Sub
            End If
            VarCmdS = 3
            LblIstruz.Text = MsgLoader.GetMsg(1524)
            Exit Sub
        End If

        Dim Codice As Short
        ' Primo punto di spostamento
        If VarCmdS = 3 Then
            ' The prompt is updated even when the input is not a valid point. VarCmdS then stays
            ' 3, so the step 4 block below is skipped and the next input is tried as the base
            ' point again.
            LblIstruz.Text = MsgLoader.GetMsg(1526)
            Dim P1Punto As co3d
            If EstraiCoordinate(StriCmd, P1Punto, Codice, 0, "") Then
                ' The base point is stored in the shared field because the destination arrives in
                ' a later call.
                P1Click = P1Punto
                VarCmdS = 4
                Exit Sub
            End If
        End If

        ' Secondo punto di spostamento
        If VarCmdS = 4 Then
            Cursor.Current = Cursors.WaitCursor
            Dim IndiceDisegno As Integer
            Dim P2Punto As co3d

            If EstraiCoordinate(StriCmd, P2Punto, Codice, 0, "") = False Then
                Exit Sub
            End If

            ' ControlloDirezione gets both points only when EstraiCoordinate returns a Codice of
            ' 0.
            If Codice = 0 Then
                ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, P2Punto.x, P2Punto.y, P2Punto.z, 0)
            End If

            ' The offset is destination minus base on all three axes. For example, base (10, 20,
            ' 0) and destination (13, 16, 1) give an offset of (3, -4, 1).
            Dim xSpos As Double = P2Punto.x - P1Click.x
            Dim ySpos As Double = P2Punto.y - P1Click.y
            Dim zSpos As Double = P2Punto.z - P1Click.z


            ' The undo record starts with type code 3 and ThpFinCAD, then skips 4 bytes for the
            ' entity count. The count is not known until the loop has finished.
            ReindirFileUndo()
            MemUndo.Write(Convert.ToInt16(3))
            MemUndo.Write(ThpFinCAD)
            MemUndo.Seek(4, IO.SeekOrigin.Current)
            Dim Num As Integer = 0


            ' ciclo sugli elementi
            Dim i As Integer

            ' Entities are indexed from 1 to GetCount, inclusive.
            Dim NumCont As Integer = entGrafiche.GetCount()

            For i = 1 To NumCont
                Dim enCAD As Disegno = entGrafiche.EntDisPiantaByIndex(i)
                ' Each selected entity is stored for undo before it is changed. Num is handed
                ' along with it, and Num after the loop is the count written back into the header.
                If enCAD.Sel = True Then
                    ' memorizza oggetto in undo
                    MemorizzaDatiUndoCAD(Num, enCAD, i)

                    ' Tipo decides how many vertices carry geometry. Listed types move their first
                    ' Num vertices; a Tipo not listed is still stored for undo and deselected, but
                    ' not moved.
                    Select Case enCAD.Tipo
                        Case 1, 6, 8, 9, 11, 13, 15
                            Dim NumPunti As Integer = enCAD.Num
                            For IndiceDisegno = 1 To NumPunti
                                enCAD.Vertex(IndiceDisegno).x = enCAD.Vertex(IndiceDisegno).x + xSpos
                                enCAD.Vertex(IndiceDisegno).y = enCAD.Vertex(IndiceDisegno).y + ySpos
                                enCAD.Vertex(IndiceDisegno).z = enCAD.Vertex(IndiceDisegno).z + zSpos
                            Next

                        Case 7
                            ' For Tipo 7, a positive TipoLin moves every vertex from 1 to the
                            ' array's upper bound. TipoLin 0, -1 or -2 moves only the first Num
                            ' vertices, and any other negative TipoLin leaves the vertices
                            ' untouched.
                            If enCAD.TipoLin > 0 Then
                                Dim NumPunti As Integer = enCAD.Vertex.GetUpperBound(0)
                                For IndiceDisegno = 1 To NumPunti
                                    enCAD.Vertex(IndiceDisegno).x = enCAD.Vertex(IndiceDisegno).x + xSpos
                                    enCAD.Vertex(IndiceDisegno).y = enCAD.Vertex(IndiceDisegno).y + ySpos
                                    enCAD.Vertex(IndiceDisegno).z = enCAD.Vertex(IndiceDisegno).z + zSpos
                                Next
                            ElseIf enCAD.TipoLin = 0 Or enCAD.TipoLin = -1 Or enCAD.TipoLin = -2 Then
                                Dim NumPunti As Integer = enCAD.Num
                                For IndiceDisegno = 1 To NumPunti
                                    enCAD.Vertex(IndiceDisegno).x = enCAD.Vertex(IndiceDisegno).x + xSpos
                                    enCAD.Vertex(IndiceDisegno).y = enCAD.Vertex(IndiceDisegno).y + ySpos
                                    enCAD.Vertex(IndiceDisegno).z = enCAD.Vertex(IndiceDisegno).z + zSpos
                                Next
                            End If

                        ' These types are positioned by vertex 1 alone, so only that anchor is
                        ' shifted.
                        Case 3, 4, 5, 10
                            enCAD.Vertex(1).x = enCAD.Vertex(1).x + xSpos
                            enCAD.Vertex(1).y = enCAD.Vertex(1).y + ySpos
                            enCAD.Vertex(1).z = enCAD.Vertex(1).z + zSpos

                        ' Tipo 12 always moves exactly vertices 1 to 9, whatever Num holds.
                        Case 12
                            For IndiceDisegno = 1 To 9
                                enCAD.Vertex(IndiceDisegno).x = enCAD.Vertex(IndiceDisegno).x + xSpos
                                enCAD.Vertex(IndiceDisegno).y = enCAD.Vertex(IndiceDisegno).y + ySpos
                                enCAD.Vertex(IndiceDisegno).z = enCAD.Vertex(IndiceDisegno).z + zSpos
                            Next
                        ' Tipo 14 always moves exactly vertices 1 to 7.
                        Case 14
                            For IndiceDisegno = 1 To 7
                                enCAD.Vertex(IndiceDisegno).x = enCAD.Vertex(IndiceDisegno).x + xSpos
                                enCAD.Vertex(IndiceDisegno).y = enCAD.Vertex(IndiceDisegno).y + ySpos
                                enCAD.Vertex(IndiceDisegno).z = enCAD.Vertex(IndiceDisegno).z + zSpos
                            Next
                    End Select
                    ' Clearing the selection flag as each entity is processed leaves nothing
                    ' selected once the loop ends.
                    enCAD.Sel = False

                End If
            Next

            ' Seeks to offset 4 from the start and writes the final Num over the placeholder. This
            ' relies on the type code and ThpFinCAD together filling the first 4 bytes.
            MemUndo.Seek(4, IO.SeekOrigin.Begin)
            MemUndo.Write(Num)
            MemUndo.Close()

            ' Se devo spostare anche i punti topo
            If SelezioneAttiva(2) Then
                ' When topo points are also selected, the user chooses whether they follow the
                ' entities. Yes writes a separate undo record of type 32; No only clears their
                ' selection.
                If MessageBox.Show(MsgLoader.GetMsg(1574), MsgLoader.GetMsg(1575), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    Dim PuntoTopo As CubeDoc.CubePuntoTopo
                    ReindirFileUndo()
                    MemUndo.Write(Convert.ToInt16(32))
                    MemUndo.Write(ThpFinCAD)
                    MemUndo.Seek(4, IO.SeekOrigin.Current)
                    ' Num restarts at 0 because this second record counts topo points only.
                    Num = 0

                    Dim NonSpost As Boolean = False

                    NumCont = objPuntiTopo.GetCount()

                    For i = 1 To NumCont
                        PuntoTopo = objPuntiTopo.PointByIndex(i)
                        If PuntoTopo.Sel Then
                            ' memorizza oggetto in undo
                            MemorizzaDatiUndoPuntiTopo(Num, PuntoTopo, i)

                            ' Each assignment builds a new co3d from the current Pos. Reading back
                            ' the value set on the previous line lets the three lines together add
                            ' the full offset.
                            PuntoTopo.Pos = New CubeDoc.Types.co3d(PuntoTopo.Pos.x + xSpos, PuntoTopo.Pos.y, PuntoTopo.Pos.z)
                            PuntoTopo.Pos = New CubeDoc.Types.co3d(PuntoTopo.Pos.x, PuntoTopo.Pos.y + ySpos, PuntoTopo.Pos.z)
                            PuntoTopo.Pos = New CubeDoc.Types.co3d(PuntoTopo.Pos.x, PuntoTopo.Pos.y, PuntoTopo.Pos.z + zSpos)
                            PuntoTopo.Sel = False
                        End If
                    Next

                    MemUndo.Seek(4, IO.SeekOrigin.Begin)
                    MemUndo.Write(Num)
                    MemUndo.Close()
                    ' Called after the topo points have moved and the undo record is closed.
                    ElaboraTuttiContorni()

                    If NonSpost Then
                        MessageBox.Show(MsgLoader.GetMsg(1801), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If

                Else
                    objPuntiTopo.UnselectAll()
                End If
            End If

            LblIstruz.Text = MsgLoader.GetMsg(1151)
            ' Returns the command to its selection step with message 601 as the default option,
            ' ready for another move.
            VarCmdS = 1
            VarCmdOpDef = MsgLoader.GetMsg(601)
            Cursor.Current = Cursors.Default
            RigeneraGrafica(False)
        End If

    End Sub


    ''' <summary>
    ''' Elevation command for topo points. Step 1 selects points, step 2 confirms, step 3 picks one
    ''' reference point and step 4 reads a target elevation. Every selected point's z is then
    ''' shifted by the same amount, so the reference point would land on the typed value.
    ''' </summary>
    Private Sub ImpostaCaposaldo(ByVal StriCmd As String)
        ' Seleziona Punti Topo
        Dim objDocument As CubeDocument = getActiveDocument()
        Dim objLayers As CubeLayers = objDocument.GetLayers()
        Dim objPuntiTopo As CubePuntiTopo = objDocument.GetPuntiTopo()

        If VarCmdS = 1 Then
            ' Unlike the entity commands, step 1 here uses the topo-point selection routine.
            SelezionePuntiTopo(StriCmd)
            Exit Sub
        End If

        If VarCmdS = 2 And StriCmd = MsgLoader.GetMsg(601) Then
            ' Selection kind 2 is the topo-point check. With none selected, the user is warned and
            ' sent back to step 1.
            If SelezioneAttiva(2) = False Then
                MessageBox.Show(MsgLoader.GetMsg(1396), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                VarCmdS = VarCmdS - 1
                Exit Sub
            End If
            LblIstruz.Text = MsgLoader.GetMsg(1802)
            VarCmdS = 3
            ' Message 1070 becomes the default option while the reference point is being picked.
            VarCmdOpDef = MsgLoader.GetMsg(1070)
            Exit Sub
        End If

        If VarCmdS = 3 Then
            Dim KeyCod As Short
            Dim idxPt As Integer
            Dim ptClick As co3d
            ' Moves on only when a single topo point is hit and its index is positive. Otherwise
            ' VarCmdS stays 3 and the next input is another attempt.
            If SelezionaSingoloPuntoTopo(StriCmd, ptClick, KeyCod, idxPt) Then
                If idxPt > 0 Then
                    ' salva relativa coordinata
                    VarCmdS = 4
                    VarCmdOpDef = ""
                    ' The reference index is kept in LocalVarInteger(0) for step 4. The prompt
                    ' appends that point's Nome.
                    LocalVarInteger(0) = idxPt
                    LblIstruz.Text = MsgLoader.GetMsg(1803) & " (" & objPuntiTopo.PointByIndex(LocalVarInteger(0)).Nome & ")"
                    Exit Sub
                End If
            End If
        End If

        If VarCmdS = 4 Then
            Dim P1 As co3d
            Dim KeyCod As Short
            Dim Quota As Double

            ' The fourth argument receives the typed elevation in Quota. Input that
            ' EstraiCoordinate rejects leaves the command waiting at step 4.
            If EstraiCoordinate(StriCmd, P1, KeyCod, Quota, "") = False Then
                Exit Sub
            End If


            ' Quota becomes the shift, not the target. With the reference at z 102.40 and 100.00
            ' typed, the shift is -2.40, so a selected point at 98.10 moves to 95.70. The
            ' reference reaches 100.00 only if it is itself selected.
            Quota = Quota - objPuntiTopo.PointByIndex(LocalVarInteger(0)).Pos.z

            ' memorizza dati undo
            ReindirFileUndo()
            ' Uses undo type 32, the same layout as the topo-point moves: code, ThpFinCAD, then a
            ' 4-byte count that is back-patched after the loop.
            MemUndo.Write(Convert.ToInt16(32))
            MemUndo.Write(ThpFinCAD)
            MemUndo.Seek(4, IO.SeekOrigin.Current)
            Dim Num As Integer = 0
            Dim NonSpost As Boolean = False

            ' cicla su tutti i punti topo selezionati
            Dim i As Integer
            Dim PuntoTopo As CubeDoc.CubePuntoTopo
            Dim NumCont As Integer = objPuntiTopo.GetCount()

            For i = 1 To NumCont
                PuntoTopo = objPuntiTopo.PointByIndex(i)
                If PuntoTopo.Sel Then
                    MemorizzaDatiUndoPuntiTopo(Num, PuntoTopo, i)
                    ' Only z changes; x and y are copied unchanged into the new co3d.
                    PuntoTopo.Pos = New CubeDoc.Types.co3d(PuntoTopo.Pos.x, PuntoTopo.Pos.y, PuntoTopo.Pos.z + Quota)
                    PuntoTopo.Sel = False
                End If
            Next

            MemUndo.Seek(4, IO.SeekOrigin.Begin)
            MemUndo.Write(Num)
            MemUndo.Close()

            ' Runs after every elevation has changed, as the move and rotate commands do after
            ' editing topo points.
            ElaboraTuttiContorni()

            If NonSpost Then
                MessageBox.Show(MsgLoader.GetMsg(1801), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

            LblIstruz.Text = MsgLoader.GetMsg(1255)
            VarCmdS = 1
            VarCmdOpDef = MsgLoader.GetMsg(601)
            Cursor.Current = Cursors.Default
            RigeneraGrafica(False)
        End If

    End Sub


    ''' <summary>
    ''' Mirror command. Step 1 selects drawing entities only, step 2 confirms, and two picked points
    ''' define the mirror axis. Each selected entity is then copied, and the copy is reflected in x
    ''' and y while the original stays where it was.
    ''' </summary>
    Private Sub SpecchioCAD(ByVal StriCmd As String, ByVal entGrafiche As CubeEntDisPianta)
        ' SPECCHIO
        Dim objDocument As CubeDocument = getActiveDocument()
        Dim objLayers As CubeLayers = objDocument.GetLayers()
        Dim objPuntiTopo As CubePuntiTopo = objDocument.GetPuntiTopo()

        ' Seleziona oggetti
        If VarCmdS = 1 Then
            ' SelezionaSoloCAD restricts the selection to entities of entGrafiche. It is checked
            ' below as selection kind 1.
            SelezionaSoloCAD(StriCmd, entGrafiche, 0)
            Exit Sub
        End If

        If VarCmdS = 2 And StriCmd = MsgLoader.GetMsg(601) Then
            If SelezioneAttiva(1) = False Then
                MessageBox.Show(MsgLoader.GetMsg(1430), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                VarCmdS = VarCmdS - 1
                Exit Sub
            End If
            VarCmdS = 3
            LblIstruz.Text = MsgLoader.GetMsg(1804)
            Exit Sub
        End If

        Dim Codice As Short
        ' Primo punto di spostamento
        If VarCmdS = 3 Then
            LblIstruz.Text = MsgLoader.GetMsg(1805)
            Dim P1Punto As co3d
            ' The first axis point goes into P1Click. The second is copied into P2Click at step 4,
            ' and fCAD.Simmetrico then uses both for every reflection.
            If EstraiCoordinate(StriCmd, P1Punto, Codice, 0, "") Then
                P1Click = P1Punto
                VarCmdS = 4
                Exit Sub
            End If
        End If


        ' Secondo punto di spostamento
        If VarCmdS = 4 Then
            Dim P2Punto As co3d
            Cursor.Current = Cursors.WaitCursor
            Dim SpostAn As Double
            Dim ArrMatPunti() As Short
            Dim ArrMatDiscr() As Short

            ' The input is rejected as a second point before any undo data is written.
            If EstraiCoordinate(StriCmd, P2Punto, Codice, SpostAn, "") = False Then
                Exit Sub
            End If

            If Codice = 0 Then
                ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, P2Punto.x, P2Punto.y, P2Punto.z, 0)
            End If


            ' The two arrays are reset to one element each and filled by MemoryBlock before any
            ' copy exists. NewBlockNumber later reads them to renumber the blocks of the copies.
            ReDim ArrMatPunti(0)
            ReDim ArrMatDiscr(0)
            MemoryBlock(entGrafiche, ArrMatPunti, ArrMatDiscr)

            P2Click = P2Punto

            ' memorizza dati undo
            Dim NumElem As Integer = entGrafiche.GetCount()
            ' This undo record holds type code 8, ThpFinCAD and the entity count taken before any
            ' copy is added. It stores no per-entity data.
            ReindirFileUndo()
            MemUndo.Write(Convert.ToInt16(8))
            MemUndo.Write(ThpFinCAD)
            MemUndo.Write(NumElem)
            MemUndo.Close()

            ' verifica se sono selezionati degli elementi
            Dim NumEleSel As Integer
            Dim i As Integer
            ' First pass: only counts the selected entities. If none are selected, the command
            ' stops before anything is added.
            For i = 1 To NumElem
                Dim enCAD As Disegno = entGrafiche.EntDisPiantaByIndex(i)
                If enCAD.Sel Then
                    NumEleSel = NumEleSel + 1
                End If
            Next

            'Verifica la presenza di elementi selezionati
            If NumEleSel = 0 Then
                Exit Sub
            End If


            ' ciclo sugli elementi
            NumEleSel = 0

            ' NumElem is fixed when the For loop starts, so copies appended inside the loop are
            ' never visited again.
            For i = 1 To NumElem
                Dim enCAD As Disegno = entGrafiche.EntDisPiantaByIndex(i)
                If enCAD.Sel Then
                    ' The original is deselected and left unmoved. A new entity of the same Tipo
                    ' is created and filled by CreaCopiaEntCAD, and only that copy is then
                    ' reflected.
                    enCAD.Sel = False
                    NumEleSel = NumEleSel + 1

                    ' aggiunge un nuovo oggetto
                    Dim enCAD_New As Disegno = entGrafiche.AddNewEntityOfType(CInt(enCAD.Tipo))
                    CreaCopiaEntCAD(enCAD, enCAD_New)


                    ' P5Original is reused as the output of every Simmetrico call. Each vertex is
                    ' read back from it right after its own call.
                    Dim P5Original As co2d

                    Dim punto As Integer
                    ' Only x and y are reflected; z is kept from the copy. The copy's NumBlocco,
                    ' when not 0, is then replaced by NewBlockNumber.
                    Select Case enCAD_New.Tipo
                        Case 1, 6, 8, 9
                            Dim NumPunti As Integer = enCAD_New.Num
                            For punto = 1 To NumPunti
                                Call fCAD.Simmetrico(P1Click.x, P1Click.y, P2Click.x, P2Click.y, enCAD_New.Vertex(punto).x, enCAD_New.Vertex(punto).y, P5Original.x, P5Original.y)
                                enCAD_New.Vertex(punto).x = P5Original.x
                                enCAD_New.Vertex(punto).y = P5Original.y
                            Next

                        Case 3
                            Call fCAD.Simmetrico(P1Click.x, P1Click.y, P2Click.x, P2Click.y, enCAD_New.Vertex(1).x, enCAD_New.Vertex(1).y, P5Original.x, P5Original.y)
                            enCAD_New.Vertex(1).x = P5Original.x
                            enCAD_New.Vertex(1).y = P5Original.y

                        Case 4
                            Dim xtest As Double
                            Dim ytest As Double
                            ' modifica orientamento scritta
                            Call fCAD.Simmetrico(P1Click.x, P1Click.y, P2Click.x, P2Click.y, enCAD_New.Vertex(1).x, enCAD_New.Vertex(1).y, P5Original.x, P5Original.y)

                            ' Builds a helper point at distance Vertex(2).x from the insertion
                            ' point, in direction Vertex(2).y + π/2, with sine for x and cosine
                            ' for y. Reflecting it shows where the text's reading direction points
                            ' after the mirror.
                            xtest = enCAD_New.Vertex(1).x + enCAD_New.Vertex(2).x * Math.Sin(enCAD_New.Vertex(2).y + Math.PI / 2)
                            ytest = enCAD_New.Vertex(1).y + enCAD_New.Vertex(2).x * Math.Cos(enCAD_New.Vertex(2).y + Math.PI / 2)
                            Dim P5Dum As co2d
                            Call fCAD.Simmetrico(P1Click.x, P1Click.y, P2Click.x, P2Click.y, xtest, ytest, P5Dum.x, P5Dum.y)
                            ' The vector from the mirrored insertion point to the mirrored helper
                            ' point gives the new direction. fCAD.Azimut turns it into an angle,
                            ' and AzimutToDirez then converts that angle.
                            xtest = P5Dum.x - P5Original.x
                            ytest = P5Dum.y - P5Original.y

                            Dim ang As Double
                            Call fCAD.Azimut(xtest, ytest, ang)
                            Call fCAD.AzimutToDirez(ang)

                            enCAD_New.Vertex(1).x = P5Original.x
                            enCAD_New.Vertex(1).y = P5Original.y

                            ' The new rotation stored in Vertex(2).y is the converted direction
                            ' minus Vertex(2).z.
                            enCAD_New.Vertex(2).y = ang - enCAD_New.Vertex(2).z ' aggiorna angolo rotazione

                        Case 5
                            Call fCAD.Simmetrico(P1Click.x, P1Click.y, P2Click.x, P2Click.y, enCAD_New.Vertex(1).x, enCAD_New.Vertex(1).y, P5Original.x, P5Original.y)
                            enCAD_New.Vertex(1).x = P5Original.x
                            enCAD_New.Vertex(1).y = P5Original.y

                        Case 7
                            If enCAD_New.TipoLin > 0 Then
                                ' Same TipoLin rule as in the move command: a positive value uses
                                ' all vertices up to the array's upper bound, while 0, -1 and -2
                                ' use only Num.
                                Dim NumPunti As Integer = enCAD_New.Vertex.GetUpperBound(0)
                                For punto = 1 To NumPunti
                                    Call fCAD.Simmetrico(P1Click.x, P1Click.y, P2Click.x, P2Click.y, enCAD_New.Vertex(punto).x, enCAD_New.Vertex(punto).y, P5Original.x, P5Original.y)
                                    enCAD_New.Vertex(punto).x = P5Original.x
                                    enCAD_New.Vertex(punto).y = P5Original.y
                                Next
                            ElseIf enCAD_New.TipoLin = 0 Or enCAD_New.TipoLin = -1 Or enCAD_New.TipoLin = -2 Then
                                Dim NumPunti As Integer = enCAD_New.Num
                                For punto = 1 To NumPunti
                                    Call fCAD.Simmetrico(P1Click.x, P1Click.y, P2Click.x, P2Click.y, enCAD_New.Vertex(punto).x, enCAD_New.Vertex(punto).y, P5Original.x, P5Original.y)
                                    enCAD_New.Vertex(punto).x = P5Original.x
                                    enCAD_New.Vertex(punto).y = P5Original.y
                                Next
                            End If

                        Case 10
                            Call fCAD.Simmetrico(P1Click.x, P1Click.y, P2Click.x, P2Click.y, enCAD_New.Vertex(1).x, enCAD_New.Vertex(1).y, P5Original.x, P5Original.y)
                            enCAD_New.Vertex(1).x = P5Original.x
                            enCAD_New.Vertex(1).y = P5Original.y

                        Case 12
                            For punto = 1 To 9
                                Call fCAD.Simmetrico(P1Click.x, P1Click.y, P2Click.x, P2Click.y, enCAD_New.Vertex(punto).x, enCAD_New.Vertex(punto).y, P5Original.x, P5Original.y)
                                enCAD_New.Vertex(punto).x = P5Original.x
                                enCAD_New.Vertex(punto).y = P5Original.y
                            Next
                        Case 14
                            ' For Tipo 14 only vertex 2 is reflected. CostruisciQuotaturaAltim
                            ' then rebuilds the copy's remaining geometry and text from its Stri.
                            Call fCAD.Simmetrico(P1Click.x, P1Click.y, P2Click.x, P2Click.y, enCAD_New.Vertex(2).x, enCAD_New.Vertex(2).y, P5Original.x, P5Original.y)
                            enCAD_New.Vertex(2).x = P5Original.x
                            enCAD_New.Vertex(2).y = P5Original.y

                            ' Assegna testo
                            CostruisciQuotaturaAltim(enCAD_New, enCAD_New.Stri)
                    End Select

                    ' se appartiene ad un blocco cambia codice blocco
                    If enCAD_New.NumBlocco <> 0 Then enCAD_New.NumBlocco = NewBlockNumber(enCAD_New.NumBlocco, ArrMatPunti, ArrMatDiscr)
                End If
            Next

            ' Se devo spostare anche i punti topo
            If SelezioneAttiva(2) Then
                ' Topo points are not mirrored. The user is warned and the topo selection is
                ' cleared.
                MessageBox.Show(MsgLoader.GetMsg(1806), MsgLoader.GetMsg(1807), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                ' deseleziona punti topo
                objPuntiTopo.UnselectAll()
            End If

            LblIstruz.Text = MsgLoader.GetMsg(1157)
            VarCmdS = 1
            VarCmdOpDef = MsgLoader.GetMsg(601)
            Cursor.Current = Cursors.Default
            ' Only the mirror command calls AggiornaAutoGestioneProgetto, since it adds new
            ' entities.
            AggiornaAutoGestioneProgetto()
            RigeneraGrafica(False)

        End If

    End Sub

    ''' <summary>
    ''' Rotate command. After selecting and confirming, the user picks the pivot, may type an extra
    ''' base angle, then clicks a point or types an angle. Selected entities, and optionally topo
    ''' points, rotate about the pivot in x and y; z is never changed.
    ''' </summary>
    Private Sub RuotaCAD(ByVal StriCmd As String, ByVal entGrafiche As CubeEntDisPianta)
        ' ROTAZIONE OGGETTI CAD
        Dim objDocument As CubeDocument = getActiveDocument()
        Dim objLayers As CubeLayers = objDocument.GetLayers()
        Dim objPuntiTopo As CubePuntiTopo = objDocument.GetPuntiTopo()


        ' Seleziona oggetti
        If VarCmdS = 1 Then
            ' Same selection routine and check, kind 3, as the move command.
            SelezioneGenerale(StriCmd)
            Exit Sub
        End If

        If VarCmdS = 2 And StriCmd = MsgLoader.GetMsg(601) Then
            If SelezioneAttiva(3) = False Then
                MessageBox.Show(MsgLoader.GetMsg(1416), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                VarCmdS = VarCmdS - 1
                Exit Sub
            End If
            VarCmdS = 3
            LblIstruz.Text = MsgLoader.GetMsg(1808)
            Exit Sub
        End If

        Dim Codice As Short
        ' Primo punto di spostamento
        If VarCmdS = 3 Then
            LblIstruz.Text = MsgLoader.GetMsg(1809)
            Dim P1Punto As co3d
            If EstraiCoordinate(StriCmd, P1Punto, Codice, 0, "") Then
                P1Click = P1Punto
                ' The reference direction runs from the pivot to (pivot x, MaxY), straight along
                ' +y when MaxY is above the pivot. A clicked second point is measured against this
                ' direction.
                P2Click.x = P1Click.x
                P2Click.y = MaxY
                P2Click.z = P1Click.z
                ' Goes straight to step 5 and clears the extra angle. Step 4 is reached only
                ' through the option text of message 1810.
                VarCmdS = 5
                VarCmdOpDef = MsgLoader.GetMsg(1810)
                LocalVarSingle(0) = 0
                Exit Sub
            End If
        End If

        If VarCmdS = 4 Then
            Dim P2Punto As co3d
            Dim Angolo As Double
            If EstraiCoordinate(StriCmd, P2Punto, Codice, Angolo, "") Then
                ' The typed extra angle is read as gradians, 200 to a half turn. For example, 100
                ' is stored as π/2.
                LocalVarSingle(0) = Angolo * Math.PI / 200
                LblIstruz.Text = MsgLoader.GetMsg(1809)
                VarCmdS = 5
                VarCmdOpDef = MsgLoader.GetMsg(1810)
                Exit Sub
            End If
            ' Invalid input at step 4 ends the call without falling into step 5.
            Exit Sub
        End If

        ' Secondo punto di spostamento
        If VarCmdS = 5 Then
            ' When the input equals message 1810 (lower-cased and trimmed), step 4 starts. The
            ' prompt shows the current extra angle converted back to gradians.
            If StriCmd.ToLower.Trim = MsgLoader.GetMsg(1810) Then
                LblIstruz.Text = MsgLoader.GetMsg(1811) & " ({0.00} / [" & MyOutFormat(LocalVarSingle(0) * 200 / Math.PI, "0.00", 0) & "])"
                VarCmdS = 4
                VarCmdOpDef = "0.00"
                Exit Sub
            End If
            Dim P2Punto As co3d
            Dim Angolo As Double
            Cursor.Current = Cursors.WaitCursor
            Dim IndiceDisegno As Integer
            Dim xSpos As Double
            Dim ySpos As Double
            Dim AngB As Double
            Dim AngA As Double
            Dim AngRot As Double

            If EstraiCoordinate(StriCmd, P2Punto, Codice, Angolo, "") = False Then
                Exit Sub
            End If

            If Codice = 0 Then
                ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, P2Punto.x, P2Punto.y, P2Punto.z, 0)
            End If

            ' A typed angle of 0 means a point was clicked. The rotation is then the azimuth of
            ' the pivot-to-point direction minus the azimuth of the reference direction, plus the
            ' extra angle.
            If Angolo = 0 Then
                xSpos = P2Click.x - P1Click.x
                ySpos = P2Click.y - P1Click.y
                fCAD.Azimut(xSpos, ySpos, AngB)
                xSpos = P2Punto.x - P1Click.x
                ySpos = P2Punto.y - P1Click.y
                fCAD.Azimut(xSpos, ySpos, AngA)
                ' With the reference along +y, AngB corresponds to straight up. A click straight
                ' to the right of the pivot gives AngA a quarter turn later, so AngRot is a
                ' quarter turn plus LocalVarSingle(0).
                AngRot = AngA - AngB + LocalVarSingle(0)
            Else
                ' A typed non-zero angle is converted by UAngToRad, and the extra angle is still
                ' added on top.
                AngRot = UAngToRad(Angolo) + LocalVarSingle(0)
            End If

            ReindirFileUndo()
            ' Undo type 7, with the same placeholder and back-patch scheme as the move command.
            MemUndo.Write(Convert.ToInt16(7))
            MemUndo.Write(ThpFinCAD)
            MemUndo.Seek(4, IO.SeekOrigin.Current)
            Dim Num As Integer = 0

            ' ciclo sugli elementi
            Dim i As Integer
            Dim NumCont As Integer = entGrafiche.GetCount()
            For i = 1 To NumCont
                Dim enCAD As Disegno = entGrafiche.EntDisPiantaByIndex(i)
                If enCAD.Sel Then
                    ' memorizza oggetto in undo
                    MemorizzaDatiUndoCAD(Num, enCAD, i)

                    Select Case enCAD.Tipo
                        ' Each vertex is rebuilt from its distance to the pivot and its azimuth
                        ' plus AngRot, using sine for x and cosine for y. With AngRot = π/2, a
                        ' point 10 units along +y whose azimuth is 0 lands 10 units along +x.
                        Case 1, 6, 8, 9, 11, 13, 15
                            Dim NumPunti As Integer = enCAD.Num
                            For IndiceDisegno = 1 To NumPunti
                                xSpos = enCAD.Vertex(IndiceDisegno).x - P1Click.x
                                ySpos = enCAD.Vertex(IndiceDisegno).y - P1Click.y
                                fCAD.Azimut(xSpos, ySpos, AngB)
                                enCAD.Vertex(IndiceDisegno).x = P1Click.x + Math.Sqrt(xSpos * xSpos + ySpos * ySpos) * Math.Sin(AngB + AngRot)
                                enCAD.Vertex(IndiceDisegno).y = P1Click.y + Math.Sqrt(xSpos * xSpos + ySpos * ySpos) * Math.Cos(AngB + AngRot)
                            Next
                        Case 3
                            xSpos = enCAD.Vertex(1).x - P1Click.x
                            ySpos = enCAD.Vertex(1).y - P1Click.y
                            fCAD.Azimut(xSpos, ySpos, AngB)
                            enCAD.Vertex(1).x = P1Click.x + Math.Sqrt(xSpos * xSpos + ySpos * ySpos) * Math.Sin(AngB + AngRot)
                            enCAD.Vertex(1).y = P1Click.y + Math.Sqrt(xSpos * xSpos + ySpos * ySpos) * Math.Cos(AngB + AngRot)

                        Case 4
                            xSpos = enCAD.Vertex(1).x - P1Click.x
                            ySpos = enCAD.Vertex(1).y - P1Click.y
                            fCAD.Azimut(xSpos, ySpos, AngB)
                            enCAD.Vertex(1).x = P1Click.x + Math.Sqrt(xSpos * xSpos + ySpos * ySpos) * Math.Sin(AngB + AngRot)
                            enCAD.Vertex(1).y = P1Click.y + Math.Sqrt(xSpos * xSpos + ySpos * ySpos) * Math.Cos(AngB + AngRot)
                            ' Text and Tipo 10 also carry an angle in Vertex(2).y, which is turned
                            ' by AngRot. A single adjustment of 2π keeps it in range: 6.0 + 1.0 =
                            ' 7.0 exceeds 2π and becomes about 0.717.
                            AngB = enCAD.Vertex(2).y + AngRot
                            If AngB > Math.PI * 2 Then AngB = AngB - Math.PI * 2
                            If AngB < 0 Then AngB = Math.PI * 2 + AngB
                            enCAD.Vertex(2).y = AngB

                        Case 5
                            xSpos = enCAD.Vertex(1).x - P1Click.x
                            ySpos = enCAD.Vertex(1).y - P1Click.y
                            fCAD.Azimut(xSpos, ySpos, AngB)
                            enCAD.Vertex(1).x = P1Click.x + Math.Sqrt(xSpos * xSpos + ySpos * ySpos) * Math.Sin(AngB + AngRot)
                            enCAD.Vertex(1).y = P1Click.y + Math.Sqrt(xSpos * xSpos + ySpos * ySpos) * Math.Cos(AngB + AngRot)

                        Case 7
                            If enCAD.TipoLin > 0 Then
                                Dim NumPunti As Integer = enCAD.Vertex.GetUpperBound(0)
                                For IndiceDisegno = 1 To NumPunti
                                    xSpos = enCAD.Vertex(IndiceDisegno).x - P1Click.x
                                    ySpos = enCAD.Vertex(IndiceDisegno).y - P1Click.y
                                    fCAD.Azimut(xSpos, ySpos, AngB)
                                    enCAD.Vertex(IndiceDisegno).x = P1Click.x + Math.Sqrt(xSpos * xSpos + ySpos * ySpos) * Math.Sin(AngB + AngRot)
                                    enCAD.Vertex(IndiceDisegno).y = P1Click.y + Math.Sqrt(xSpos * xSpos + ySpos * ySpos) * Math.Cos(AngB + AngRot)
                                Next
                            ElseIf enCAD.TipoLin = 0 Or enCAD.TipoLin = -1 Or enCAD.TipoLin = -2 Then
                                Dim NumPunti As Integer = enCAD.Num
                                For IndiceDisegno = 1 To NumPunti
                                    xSpos = enCAD.Vertex(IndiceDisegno).x - P1Click.x
                                    ySpos = enCAD.Vertex(IndiceDisegno).y - P1Click.y
                                    fCAD.Azimut(xSpos, ySpos, AngB)
                                    enCAD.Vertex(IndiceDisegno).x = P1Click.x + Math.Sqrt(xSpos * xSpos + ySpos * ySpos) * Math.Sin(AngB + AngRot)
                                    enCAD.Vertex(IndiceDisegno).y = P1Click.y + Math.Sqrt(xSpos * xSpos + ySpos * ySpos) * Math.Cos(AngB + AngRot)
                                Next
                            End If

                        Case 10
                            xSpos = enCAD.Vertex(1).x - P1Click.x
                            ySpos = enCAD.Vertex(1).y - P1Click.y
                            fCAD.Azimut(xSpos, ySpos, AngB)
                            enCAD.Vertex(1).x = P1Click.x + Math.Sqrt(xSpos * xSpos + ySpos * ySpos) * Math.Sin(AngB + AngRot)
                            enCAD.Vertex(1).y = P1Click.y + Math.Sqrt(xSpos * xSpos + ySpos * ySpos) * Math.Cos(AngB + AngRot)
                            AngB = enCAD.Vertex(2).y + AngRot
                            If AngB > Math.PI * 2 Then AngB = AngB - Math.PI * 2
                            If AngB < 0 Then AngB = Math.PI * 2 + AngB
                            enCAD.Vertex(2).y = AngB

                        Case 12
                            For IndiceDisegno = 1 To 9
                                xSpos = enCAD.Vertex(IndiceDisegno).x - P1Click.x
                                ySpos = enCAD.Vertex(IndiceDisegno).y - P1Click.y
                                fCAD.Azimut(xSpos, ySpos, AngB)
                                enCAD.Vertex(IndiceDisegno).x = P1Click.x + Math.Sqrt(xSpos * xSpos + ySpos * ySpos) * Math.Sin(AngB + AngRot)
                                enCAD.Vertex(IndiceDisegno).y = P1Click.y + Math.Sqrt(xSpos * xSpos + ySpos * ySpos) * Math.Cos(AngB + AngRot)
                            Next
                            ' For Tipo 12, nine vertices are rotated and the angle stored in
                            ' Vertex(11).x is turned and wrapped in the same way.
                            AngB = enCAD.Vertex(11).x + AngRot
                            If AngB > Math.PI * 2 Then AngB = AngB - Math.PI * 2
                            If AngB < 0 Then AngB = Math.PI * 2 + AngB
                            enCAD.Vertex(11).x = AngB
                        Case 14
                            ' Tipo 14 rotates only vertex 2, then rebuilds the rest with
                            ' CostruisciQuotaturaAltim, exactly as in the mirror command.
                            xSpos = enCAD.Vertex(2).x - P1Click.x
                            ySpos = enCAD.Vertex(2).y - P1Click.y
                            fCAD.Azimut(xSpos, ySpos, AngB)
                            enCAD.Vertex(2).x = P1Click.x + Math.Sqrt(xSpos * xSpos + ySpos * ySpos) * Math.Sin(AngB + AngRot)
                            enCAD.Vertex(2).y = P1Click.y + Math.Sqrt(xSpos * xSpos + ySpos * ySpos) * Math.Cos(AngB + AngRot)
                            CostruisciQuotaturaAltim(enCAD, enCAD.Stri)

                    End Select
                    enCAD.Sel = False

                End If
            Next

            MemUndo.Seek(4, IO.SeekOrigin.Begin)
            MemUndo.Write(Num)
            MemUndo.Close()

            If SelezioneAttiva(2) Then
                ' The topo points follow only if the user agrees, and they get their own undo
                ' record of type 32. Otherwise they are just deselected.
                If MessageBox.Show(MsgLoader.GetMsg(1812), MsgLoader.GetMsg(1813), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    Dim PuntoTopo As CubeDoc.CubePuntoTopo
                    ReindirFileUndo()
                    MemUndo.Write(Convert.ToInt16(32))
                    MemUndo.Write(ThpFinCAD)
                    MemUndo.Seek(4, IO.SeekOrigin.Current)
                    Num = 0

                    Dim NonSpost As Boolean = False

                    ' ciclo sugli elementi

                    NumCont = objPuntiTopo.GetCount()

                    For i = 1 To NumCont
                        PuntoTopo = objPuntiTopo.PointByIndex(i)
                        If PuntoTopo.Sel Then
                            ' memorizza oggetto in undo
                            MemorizzaDatiUndoPuntiTopo(Num, PuntoTopo, i)

                            ' The offset and azimuth are computed before Pos is written, so the y
                            ' on the following line still uses the original position.
                            xSpos = PuntoTopo.Pos.x - P1Click.x
                            ySpos = PuntoTopo.Pos.y - P1Click.y
                            fCAD.Azimut(xSpos, ySpos, AngB)

                            ' x and y are written by two separate Pos assignments. The second
                            ' keeps the x already stored, and z is always carried over.
                            PuntoTopo.Pos = New CubeDoc.Types.co3d(P1Click.x + Math.Sqrt(xSpos * xSpos + ySpos * ySpos) * Math.Sin(AngB + AngRot), PuntoTopo.Pos.y, PuntoTopo.Pos.z)
                            PuntoTopo.Pos = New CubeDoc.Types.co3d(PuntoTopo.Pos.x, P1Click.y + Math.Sqrt(xSpos * xSpos + ySpos * ySpos) * Math.Cos(AngB + AngRot), PuntoTopo.Pos.z)
                            PuntoTopo.Sel = False
                        End If
                    Next

                    MemUndo.Seek(4, IO.SeekOrigin.Begin)
                    MemUndo.Write(Num)
                    MemUndo.Close()
                    ElaboraTuttiContorni()

                    If NonSpost Then
                        MessageBox.Show(MsgLoader.GetMsg(1814), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                Else
                    ' deseleziona punti topo
                    objPuntiTopo.UnselectAll()
                End If
            End If

            LblIstruz.Text = MsgLoader.GetMsg(1155)
            ' Resets to the selection step with message 601 as the default, as the other commands
            ' do.
            VarCmdS = 1
            VarCmdOpDef = MsgLoader.GetMsg(601)
            Cursor.Current = Cursors.Default
            RigeneraGrafica(False)

        End If

    End Sub


End Class

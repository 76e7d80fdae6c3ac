' Implements three plan-drawing commands, each run as a step-by-step state machine on VarCmdS:
' editing the properties of a selection, breaking one segment, arc, circle or polyline between two
' picked points, and extending selected segments and open polylines up to a reference entity. Each
' call receives the current command string. State 1 picks entities, later states read points or a
' confirming option, and the last step edits the geometry, writes an undo record to MemUndo,
' regenerates the graphics and puts VarCmdS back to 1. Between calls the chosen entity index is
' kept in LocalVarInteger and the picked points in P1Click and P2Click, so the states must run in
' order. A small helper looks up a line type index by its name.
Imports System.IO
Imports System.Math
Imports CubeDoc.Types

Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm

    ''' <summary>
    ''' Property command. In state 1 each command goes to SelezionaSoloCAD to build the selection.
    ''' In state 2 the confirming option GetMsg(601) opens the property dialog for that selection.
    ''' Cancelling the dialog and finishing it both return VarCmdS to 1, with GetMsg(601) offered
    ''' again as the default option.
    ''' </summary>
    Private Sub PropCAD(ByVal StriCmd As String)

        Dim Doc As CubeDoc.CubeDocument = getActiveDocument()
        Doc.GetLayers()
        ' The topographic point collection is used only to clear its selection after a confirmed
        ' dialog.
        Dim PuntiTopo As CubeDoc.CubePuntiTopo = Doc.GetPuntiTopo
        Dim entGrafiche As CubeDoc.CubeEntDisPianta = Doc.GetEntDisPianta

        ' State 1: the command text is handed straight to the general selection routine.
        If VarCmdS = 1 Then
            SelezionaSoloCAD(StriCmd, entGrafiche, 0)
        ElseIf VarCmdS = 2 And StriCmd = GetMsg(601) Then
            ' With no active selection of kind 1, the command steps back one state instead of
            ' opening the dialog, so the user is selecting again. The reset calls at the end are
            ' skipped on this path.
            If Not SelezioneAttiva(1) Then
                MessageBox.Show(GetMsg(1430), GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                VarCmdS -= 1
                Exit Sub
            End If

            ' Modal call: execution resumes only after the dialog closes, and Annulla then tells
            ' whether it was cancelled.
            frm_prop.ShowDialog()
            If Annulla Then
                ' Annulla is shared form state, so it is cleared here before any later dialog can
                ' read a stale value.
                Annulla = False
                frm_prop.Dispose()
                LblIstruz.Text = GetMsg(602)
                VarCmdS = 1
                VarCmdOpDef = GetMsg(601)
                ResettaComandi()
                ResetSelezione()
                Exit Sub
            End If

            ' Only on the confirmed path are selected topographic points deselected, followed by a
            ' redraw and the project update.
            If SelezioneAttiva(2) Then
                PuntiTopo.UnselectAll()
            End If

            RigeneraGrafica(False)
            AggiornaAutoGestioneProgetto()

            LblIstruz.Text = GetMsg(602)
            VarCmdS = 1
            VarCmdOpDef = GetMsg(601)
        End If

        ' Reached after every state-1 selection step, after a confirmed dialog, and in state 2 for
        ' any command other than GetMsg(601). Only the two early exits skip it.
        ResettaComandi()
        ResetSelezione()
    End Sub


    ''' <summary>
    ''' Returns whatever index the document's line table gives for the name. The result for an
    ''' unknown name depends on LineTypeIndexByName.
    ''' </summary>
    Private Function TipolinByName(ByVal NomeTipoLin As String) As Short
        Dim Doc As CubeDoc.CubeDocument = getActiveDocument()
        Dim TabelleLinee As CubeDoc.CubeLineTable = Doc.GetLineTable
        TipolinByName = TabelleLinee.LineTypeIndexByName(NomeTipoLin)
    End Function


    ''' <summary>
    ''' Break command in three states. State 1 picks one entity, state 2 reads the first break
    ''' point, and state 3 reads the second point, or takes the offered option to reuse the first,
    ''' and then splits the geometry. Segments, arcs and polylines end as the original entity
    ''' shortened plus one new entity holding the rest. A circle is turned into an arc in place.
    ''' </summary>
    Private Sub SpezzaCAD(ByVal StriCmd As String, ByVal entGrafiche As CubeDoc.CubeEntDisPianta)

        Dim Ppto As co3d
        Dim Tipo, NumEnt, NumTot, Ibuf As Integer
        Dim P1, Pb2, DisP1Pb1, DisP2Pb2 As Double
        Dim Dx, Dy, Azm As Double
        Dim CodEnt As Short

        If VarCmdS = 1 Then 'Cerco la singola entità grafica
            ' The value returned in Tipo is used as the entity index for EntDisPiantaByIndex. Only
            ' a positive value moves the command on; otherwise the state stays at 1.
            If SelezionaSingolaEntCAD(entGrafiche, StriCmd, CodEnt, Tipo, NumEnt, Ppto) Then
                P1Click = Ppto
                If Tipo > 0 Then
                    Dim myent As Disegno = entGrafiche.EntDisPiantaByIndex(Tipo)

                    ' Entities that belong to a block are refused.
                    If myent.NumBlocco > 0 Then
                        MessageBox.Show(GetMsg(1765), GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Exit Sub
                    End If

                    If Not (myent.Tipo = 1 Or myent.Tipo = 3 Or myent.Tipo = 4 Or myent.Tipo = 8) Then 'è diverso da segmento, cerchio, arco o polilinea
                        MessageBox.Show(GetMsg(1760), GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Exit Sub
                    End If

                    ' Polylines with Flag 1 are refused. The extend command below likewise handles
                    ' only polylines with Flag 0.
                    If myent.Tipo = 8 And myent.Flag = 1 Then
                        MessageBox.Show(GetMsg(1766), GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Exit Sub
                    End If

                    myent.Sel = True
                    ' State 3 runs in a separate call, so the index must outlive this call and is
                    ' kept in LocalVarInteger(0) rather than in a local.
                    LocalVarInteger(0) = Tipo
                    EvidenziaSelezione()
                    VarCmdS = 2
                    LblIstruz.Text = GetMsg(1767)
                    VarCmdOpDef = ""
                End If
            End If
        ElseIf VarCmdS = 2 Then 'Cerco primo punto di distacco
            If EstraiCoordinate(StriCmd, Ppto, CodEnt, 0.0, "") Then
                P1Click = Ppto
                ' The cross marker for the picked point is drawn only in the plan view.
                If ThpFinCAD = CAD_PIANTA Then
                    DisegnaCrocetta(P1Click.x, P1Click.y, BufferGraphicPianta)
                End If
                LblIstruz.Text = GetMsg(1768)
                ' Offers the option that, in state 3, makes the second break point equal to the
                ' first.
                VarCmdOpDef = GetMsg(1769)
                VarCmdS = 3
            End If
        ElseIf VarCmdS = 3 Then 'Cerco secondo punto di distacco
            ' Choosing the offered option breaks at a single point: P2Click takes P1Click's value,
            ' so no gap is left between the two pieces.
            If StriCmd = GetMsg(1769) Then 'A
                P2Click = P1Click 'Do il valore di QP
            Else
                If EstraiCoordinate(StriCmd, Ppto, CodEnt, 0.0, "") Then
                    P2Click = Ppto
                Else
                    ' Unreadable input leaves VarCmdS at 3, so the next command is tried again as
                    ' the second point.
                    Exit Sub
                End If
            End If

            If ThpFinCAD = CAD_PIANTA Then
                DisegnaCrocetta(P2Click.x, P2Click.y, BufferGraphicPianta)
            End If
            Dim myent As Disegno = entGrafiche.EntDisPiantaByIndex(LocalVarInteger(0))
            ' Deselected before editing, so the highlight is gone when the graphics are
            ' regenerated.
            myent.Sel = False

            If myent.Tipo = 1 Then 'SEGMENTO
                ' Both distances are measured from the first vertex. After the possible swap,
                ' P1Click is the break point on the first-vertex side and P2Click the one on the
                ' second-vertex side.
                DisP1Pb1 = Sqrt((P1Click.x - myent.Vertex(1).x) ^ 2.0 + (P1Click.y - myent.Vertex(1).y) ^ 2.0)
                DisP2Pb2 = Sqrt((P2Click.x - myent.Vertex(1).x) ^ 2.0 + (P2Click.y - myent.Vertex(1).y) ^ 2.0)
                'sistemo i punti in modo che P1 sia quello più vicino a Pb1
                If DisP1Pb1 > DisP2Pb2 Then
                    Dx = P1Click.x : P1Click.x = P2Click.x : P2Click.x = Dx
                    Dx = P1Click.y : P1Click.y = P2Click.y : P2Click.y = Dx
                End If

                ' Slope of the segment. The huge default stands for a vertical segment, where dx
                ' is zero, and it sends the code to the Y branch.
                P1 = 9000000000000.0
                If myent.Vertex(2).x - myent.Vertex(1).x <> 0 Then P1 = (myent.Vertex(2).y - myent.Vertex(1).y) / (myent.Vertex(2).x - myent.Vertex(1).x)
                ' Clicks are moved onto the segment's line along one axis, not perpendicularly.
                ' For slopes up to 1, x is kept and y recomputed; otherwise y is kept and x
                ' recomputed from the inverse slope. Example: on the line (0,0)-(10,5) the slope
                ' is 0.5, so a click at (4,3) becomes (4,2).
                If Abs(P1) <= 1 Then 'Mi muovo lungo l'asse X
                    P1Click.y = P1 * (P1Click.x - myent.Vertex(1).x) + myent.Vertex(1).y
                    P2Click.y = P1 * (P2Click.x - myent.Vertex(1).x) + myent.Vertex(1).y
                Else 'Mi muovo lungo l'asse Y
                    If myent.Vertex(2).y - myent.Vertex(1).y <> 0 Then P1 = (myent.Vertex(2).x - myent.Vertex(1).x) / (myent.Vertex(2).y - myent.Vertex(1).y)
                    P1Click.x = P1 * (P1Click.y - myent.Vertex(1).y) + myent.Vertex(1).x
                    P2Click.x = P1 * (P2Click.y - myent.Vertex(1).y) + myent.Vertex(1).x
                End If
                ' The count is read before AddNewEntityOfType, so the NumEnt - 1 written to undo
                ' is the entity count before the break.
                NumEnt = entGrafiche.GetCount
                NumEnt += 1
                Dim lastent As Disegno = entGrafiche.AddNewEntityOfType(myent.Tipo)
                ' Only indices 1 and 2 are used, since vertex arrays here start at 1. ReDim to 2
                ' gives indices 0 to 2.
                ReDim lastent.Vertex(2)
                'Memorizzo i dati per l'undo
                ReindirFileUndo()
                ' Undo record kind 11: the view, the entity count before the break, the index of
                ' the edited entity, its Tipo and Num, then x, y and z of each original vertex. It
                ' is written before any vertex changes, so it holds the unbroken geometry.
                MemUndo.Write(11S)  'TipoUNDO
                MemUndo.Write(ThpFinCAD)
                MemUndo.Write(NumEnt - 1)
                MemUndo.Write(LocalVarInteger(0)) 'La linea che viene modificata
                MemUndo.Write(myent.Tipo)
                MemUndo.Write(myent.Num)
                For Ibuf = 1 To myent.Num
                    MemUndo.Write(myent.Vertex(Ibuf).x)
                    MemUndo.Write(myent.Vertex(Ibuf).y)
                    MemUndo.Write(myent.Vertex(Ibuf).z)
                Next
                MemUndo.Close()

                ' The new segment runs from the second break point to the original end vertex, and
                ' the original keeps its first vertex and ends at the first break point. Example:
                ' segment (0,0)-(10,0) clicked at 7 and then 3 is swapped to 3 and 7, leaving
                ' (0,0)-(3,0) and (7,0)-(10,0).
                lastent.Vertex(1).x = P2Click.x
                lastent.Vertex(1).y = P2Click.y
                lastent.Vertex(2).x = myent.Vertex(2).x
                lastent.Vertex(2).y = myent.Vertex(2).y
                lastent.Colore = myent.Colore
                lastent.TipoLin = myent.TipoLin
                lastent.Spessore = myent.Spessore
                lastent.Layer = myent.Layer
                lastent.Num = myent.Num

                myent.Vertex(2).x = P1Click.x
                myent.Vertex(2).y = P1Click.y

            ElseIf myent.Tipo = 4 Then 'ARCO
                ' For arcs, Vertex(1) is the centre and Vertex(2).x the radius (as the extend
                ' command reads it). Vertex(2).y is the start angle and Vertex(2).z the angular
                ' extent, in radians, since angles wrap at 2π.
                NumEnt = entGrafiche.GetCount
                NumEnt += 1
                Dim lastent As Disegno = entGrafiche.AddNewEntityOfType(myent.Tipo)

                'Memorizzo i dati per l'undo
                ReindirFileUndo()
                MemUndo.Write(11S)  'TipoUNDO
                MemUndo.Write(ThpFinCAD)
                MemUndo.Write(NumEnt - 1)
                MemUndo.Write(LocalVarInteger(0)) 'L'arco che viene modificato
                MemUndo.Write(myent.Tipo)
                MemUndo.Write(myent.Num)
                For Ibuf = 1 To myent.Num
                    MemUndo.Write(myent.Vertex(Ibuf).x)
                    MemUndo.Write(myent.Vertex(Ibuf).y)
                    MemUndo.Write(myent.Vertex(Ibuf).z)
                Next
                MemUndo.Close()

                'Porto il primo angolo in direzione
                Dx = P1Click.x - myent.Vertex(1).x
                Dy = P1Click.y - myent.Vertex(1).y
                fCAD.Azimut(Dx, Dy, Azm)
                fCAD.AzimutToDirez(Azm)
                ' Subtracting the start angle turns the direction to P1Click into an extent
                ' measured from the start. A negative result is wrapped by adding 2π.
                Azm -= myent.Vertex(2).y
                If Azm < 0 Then Azm = (2 * PI) + Azm
                ' The original end angle is saved in Pb2, wrapped back below 2π, before
                ' Vertex(2).z is overwritten.
                Pb2 = myent.Vertex(2).y + myent.Vertex(2).z
                If Pb2 > (2 * PI) Then Pb2 -= (2 * PI)
                ' The original arc now runs from its start to the first break point.
                myent.Vertex(2).z = Azm

                'Porto il secondo angolo in direzione
                Dx = P2Click.x - myent.Vertex(1).x
                Dy = P2Click.y - myent.Vertex(1).y
                fCAD.Azimut(Dx, Dy, Azm)
                fCAD.AzimutToDirez(Azm)

                ' The clicks are not reordered for arcs. The original covers start to P1Click and
                ' the new arc covers P2Click to the old end, so the removed part lies between the
                ' two clicks, counted from the start angle onward.
                lastent.Vertex = New co3d(2) {}
                lastent.Vertex(1).x = myent.Vertex(1).x
                lastent.Vertex(1).y = myent.Vertex(1).y
                lastent.Vertex(1).z = myent.Vertex(1).z
                lastent.Vertex(2).x = myent.Vertex(2).x
                lastent.Vertex(2).y = Azm
                lastent.Colore = myent.Colore
                lastent.TipoLin = myent.TipoLin
                lastent.Spessore = myent.Spessore
                ' Pb2 still holds the old end angle, so the new extent is the end minus the new
                ' start, wrapped. Example: start 0 and extent π give an end of π. P1Click at π/4
                ' and P2Click at π/2 then leave the original with extent π/4 and a new arc from
                ' π/2 with extent π/2.
                Pb2 -= Azm
                If Pb2 < 0 Then Pb2 = (2 * PI) + Pb2
                lastent.Vertex(2).z = Pb2
                lastent.Layer = myent.Layer

            ElseIf myent.Tipo = 3 Then 'CERCHIO
                ' A circle gains no new entity, so the current count is written to undo unchanged.
                NumEnt = entGrafiche.GetCount
                'Memorizzo i dati per l'undo
                ReindirFileUndo()
                MemUndo.Write(11S)  'TipoUNDO
                MemUndo.Write(ThpFinCAD)
                MemUndo.Write(NumEnt)
                MemUndo.Write(LocalVarInteger(0)) 'Il cerchio che viene spezzato
                MemUndo.Write(myent.Tipo)
                MemUndo.Write(myent.Num)
                For Ibuf = 1 To myent.Num
                    MemUndo.Write(myent.Vertex(Ibuf).x)
                    MemUndo.Write(myent.Vertex(Ibuf).y)
                    MemUndo.Write(myent.Vertex(Ibuf).z)
                Next
                MemUndo.Close()

                'Porto il primo angolo in direzione
                Dx = P1Click.x - myent.Vertex(1).x
                Dy = P1Click.y - myent.Vertex(1).y
                fCAD.Azimut(Dx, Dy, Azm)
                fCAD.AzimutToDirez(Azm)
                ' The circle keeps its centre and radius, and its start angle becomes the
                ' direction to P1Click.
                myent.Vertex(2).y = Azm 'Porto l'azimut in direzione

                'Porto il secondo angolo in direzione
                Dx = P2Click.x - myent.Vertex(1).x
                Dy = P2Click.y - myent.Vertex(1).y
                fCAD.Azimut(Dx, Dy, Azm)
                fCAD.AzimutToDirez(Azm)
                ' Extent from P1Click to P2Click, wrapped when negative, so the part kept runs
                ' from the first click to the second. Example: P1Click at 0 and P2Click at π/2
                ' keep a quarter arc starting at 0.
                Azm -= myent.Vertex(2).y
                If Azm < 0 Then Azm = (2 * PI) + Azm
                myent.Vertex(2).z = Azm 'Porto l'azimut in direzione

                ' Changing Tipo in place makes the circle an arc without adding an entity, which
                ' matches the unchanged count in the undo record.
                myent.Tipo = 4 'Lo trasformo in un arco
            ElseIf myent.Tipo = 8 Then 'POLILINEA
                ' The edge nearest the second point is found first. The very large starting
                ' distance lets any finite distance replace it. NumEnt ends as that edge's index
                ' and Ppto as the projected point, with z taken from the edge's start vertex.
                DisP1Pb1 = 1.0E+30
                NumEnt = 1
                Dim myArray As Integer = myent.Num
                myArray -= 1
                For Ibuf = 1 To myArray
                    fCAD.ProiectionPointOnLine(myent.Vertex(Ibuf).x, myent.Vertex(Ibuf).y, myent.Vertex(Ibuf + 1).x, myent.Vertex(Ibuf + 1).y, P2Click.x, P2Click.y, Dx, Dy)
                    Dim Tmpd As Double = Sqrt((P2Click.x - Dx) ^ 2.0 + (P2Click.y - Dy) ^ 2.0)
                    If Tmpd < DisP1Pb1 Then
                        DisP1Pb1 = Tmpd
                        NumEnt = Ibuf
                        Ppto.x = Dx
                        Ppto.y = Dy
                        Ppto.z = myent.Vertex(Ibuf).z
                    End If
                Next

                ' NumEnt already holds the edge index, so the count is taken in NumTot. As for
                ' segments, NumTot - 1 is the count before the add.
                NumTot = entGrafiche.GetCount
                NumTot += 1
                Dim lastent As Disegno = entGrafiche.AddNewEntityOfType(myent.Tipo)

                'Memorizzo i dati per l'undo
                ReindirFileUndo()
                MemUndo.Write(11S)  'TipoUNDO
                MemUndo.Write(ThpFinCAD)
                MemUndo.Write(NumTot - 1)
                MemUndo.Write(LocalVarInteger(0))
                MemUndo.Write(myent.Tipo)
                MemUndo.Write(myent.Num)
                For Ibuf = 1 To myent.Num
                    MemUndo.Write(myent.Vertex(Ibuf).x)
                    MemUndo.Write(myent.Vertex(Ibuf).y)
                    MemUndo.Write(myent.Vertex(Ibuf).z)
                Next
                MemUndo.Close()

                ' The new polyline starts at the projection and takes the vertices that follow the
                ' nearest edge's start. Example: with 5 vertices and nearest edge 2, Num is 4 and
                ' the vertices are the projection, v3, v4 and v5.
                lastent.Num = (myent.Num - NumEnt) + 1 'Guarda lo schema!!

                ' Vertices are used from index 1, so sizing the array to Num leaves index 0
                ' unused.
                ReDim lastent.Vertex(lastent.Num) 'Alza di 1 poiche' cominciano a zero

                lastent.Vertex(1) = Ppto
                For Ibuf = 2 To lastent.Num
                    ' Ibuf 2 to Num maps to original vertices NumEnt+1 to the old Num.
                    lastent.Vertex(Ibuf) = myent.Vertex(NumEnt + Ibuf - 1)
                Next

                lastent.Colore = myent.Colore
                lastent.TipoLin = myent.TipoLin
                lastent.Spessore = myent.Spessore 'Porto le caratteristiche geometriche
                lastent.Layer = myent.Layer
                lastent.Flag = myent.Flag

                'Modifico la polilinea originale
                DisP1Pb1 = 1.0E+30
                NumEnt = 1
                myArray = myent.Num
                myArray -= 1
                For Ibuf = 1 To myArray
                    fCAD.ProiectionPointOnLine(myent.Vertex(Ibuf).x, myent.Vertex(Ibuf).y, myent.Vertex(Ibuf + 1).x, myent.Vertex(Ibuf + 1).y, P1Click.x, P1Click.y, Dx, Dy)
                    Dim tmpd As Double = Sqrt((P1Click.x - Dx) ^ 2.0 + (P1Click.y - Dy) ^ 2.0)
                    If tmpd < DisP1Pb1 Then
                        DisP1Pb1 = tmpd
                        NumEnt = Ibuf
                        Ppto.x = Dx
                        Ppto.y = Dy
                        Ppto.z = myent.Vertex(Ibuf + 1).z
                    End If
                Next

                'La prima parte modificata della polilinea originale
                myent.Num = NumEnt + 1
                ' ReDim Preserve keeps vertices 1 to NumEnt, and the last slot becomes the
                ' projection of P1Click. Example: if edge 1 is nearest, two vertices remain: v1
                ' and the projection.
                ReDim Preserve myent.Vertex(myent.Num)
                myent.Vertex(myent.Num) = Ppto
            End If

            ' All branches meet here. State 1 refuses every other entity type, so no other type
            ' reaches state 3.
            RigeneraGrafica(False)

            LblIstruz.Text = GetMsg(1165)
            VarCmdS = 1
            VarCmdOpDef = ""
        End If

    End Sub


    ''' <summary>
    ''' Extend command. State 1 picks the reference entity and the side of it that was hit, and
    ''' state 2 collects the entities to extend through SelezionaSoloCAD. In state 3, the confirming
    ''' option GetMsg(601) moves one end of each selected segment or open polyline onto the
    ''' reference. Linear references are intersected through one side; arcs and circles are
    ''' intersected through their whole circle, using only centre and radius.
    ''' </summary>
    Private Sub EstendiCAD(ByVal StriCmd As String, ByVal entGrafiche As CubeDoc.CubeEntDisPianta)

        Dim Ppto As co3d
        Dim Tipo, NumEnt, Ibuf As Integer
        Dim PtI, PtJ, Pres, P_Ent As co2d
        Dim P_Prg, P_Int, Pb1, Pb2, rdium As Double
        Dim CodEnt As Short

        If VarCmdS = 1 Then 'Cerco la singola entità grafica
            ' Besides the entity index in Tipo, NumEnt returns a vertex index, which state 3 uses
            ' as the hit side of a multi-vertex reference.
            If SelezionaSingolaEntCAD(entGrafiche, StriCmd, CodEnt, Tipo, NumEnt, Ppto) Then
                P1Click = Ppto
                If Tipo > 0 Then
                    Dim mydis As Disegno = entGrafiche.EntDisPiantaByIndex(Tipo)
                    If Not (mydis.Tipo = 1 Or mydis.Tipo = 8 Or mydis.Tipo = 3 Or mydis.Tipo = 4 Or mydis.Tipo = 7 Or mydis.Tipo = 11 Or mydis.Tipo = 13) Then 'è diverso da segmento, polilinea, cerchio, arco, ellisse
                        MessageBox.Show(GetMsg(1760), GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Exit Sub
                    Else
                        LocalVarInteger(0) = Tipo
                        ' Kept across calls: side k means vertices k and k+1, which form the
                        ' reference line for Tipo 8, 7, 13 and 15.
                        LocalVarInteger(1) = NumEnt
                        mydis.Sel = True
                        EvidenziaSelezione()
                        VarCmdS = 2
                        LblIstruz.Text = GetMsg(1774)
                        VarCmdOpDef = GetMsg(601)
                    End If
                End If
            End If
        ElseIf VarCmdS = 2 Then
            ' In state 2 each command builds the set of entities to extend.
            SelezionaSoloCAD(StriCmd, entGrafiche, 0)
        ElseIf VarCmdS = 3 Then
            If StriCmd = GetMsg(601) Then
                Dim EntRif As Disegno = entGrafiche.EntDisPiantaByIndex(LocalVarInteger(0))
                ' The reference is deselected first, so the loop below, which edits every selected
                ' entity, does not extend it.
                EntRif.Sel = False
                'Memorizzo i dati per l'undo
                ReindirFileUndo()
                ' Undo record kind 7. After the header, four bytes are skipped as a slot for the
                ' number of stored entities, which is filled in at byte offset 4 after the loop.
                MemUndo.Write(7S)  'TipoUNDO
                MemUndo.Write(ThpFinCAD)
                MemUndo.Seek(4, SeekOrigin.Current)
                ' NumEnt now counts stored entities. It is passed to MemorizzaDatiUndoCAD with
                ' each one, and its value after the loop is written into the slot.
                NumEnt = 0
                For Ibuf = 1 To entGrafiche.GetCount
                    Dim mydis As Disegno = entGrafiche.EntDisPiantaByIndex(Ibuf)
                    If mydis.Sel Then
                        If mydis.Tipo = 1 Then 'posso avere solo un segmento dopo LineaSel
                            MemorizzaDatiUndoCAD(NumEnt, mydis, Ibuf)

                            'PRIMO CASO: Prolunga un segmento
                            If EntRif.Tipo = 1 Or EntRif.Tipo = 8 Or EntRif.Tipo = 7 Or EntRif.Tipo = 13 Or EntRif.Tipo = 15 Then

                                ' For multi-vertex references the hit side is used; a segment
                                ' reference uses its two vertices.
                                If EntRif.Tipo = 8 Or EntRif.Tipo = 7 Or EntRif.Tipo = 13 Or EntRif.Tipo = 15 Then
                                    PtI.x = EntRif.Vertex(LocalVarInteger(1)).x
                                    PtI.y = EntRif.Vertex(LocalVarInteger(1)).y
                                    PtJ.x = EntRif.Vertex(LocalVarInteger(1) + 1).x
                                    PtJ.y = EntRif.Vertex(LocalVarInteger(1) + 1).y
                                Else
                                    PtI.x = EntRif.Vertex(1).x
                                    PtI.y = EntRif.Vertex(1).y
                                    PtJ.x = EntRif.Vertex(2).x
                                    PtJ.y = EntRif.Vertex(2).y
                                End If
                                Pb1 = mydis.Vertex(1).x
                                Pb2 = mydis.Vertex(1).y
                                Dim tpx As Double = mydis.Vertex(2).x
                                Dim tpy As Double = mydis.Vertex(2).y
                                ' Intersects the reference line with the line through the segment.
                                ' A result of exactly (0,0) is taken as no intersection, and the
                                ' segment is left unchanged.
                                fCAD.intersection(PtI.x, PtI.y, PtJ.x, PtJ.y, Pb1, Pb2, tpx, tpy, Pres.x, Pres.y)

                                'Se c'è intersezione tra il lato e l'entità da prolungare
                                If Not (Pres.x = 0 And Pres.y = 0) Then
                                    'Estraggo il punto più vicino da tenere tra i due estremi della retta da prolungare
                                    P_Prg = Sqrt((Pb1 - Pres.x) ^ 2.0 + (Pb2 - Pres.y) ^ 2.0)
                                    P_Int = Sqrt((tpx - Pres.x) ^ 2.0 + (tpy - Pres.y) ^ 2.0)

                                    'Metto le coordinate in ordine crescente(x<x+1,y<y+1) perchè
                                    'altrimenti producai gravi incongruenze se il segmento
                                    'da allungare è lungo 3 pixel o meno
                                    If Pb1 > tpx Then
                                        ' Sorting swaps only the local copies, with rdium as a
                                        ' temporary, so the box test below works whatever the
                                        ' segment's direction.
                                        rdium = Pb1 : Pb1 = tpx : tpx = rdium
                                    End If
                                    If Pb2 > tpy Then
                                        rdium = Pb2 : Pb2 = tpy : tpy = rdium
                                    End If

                                    'La Pres non deve essere all'interno del segmento da allungare
                                    If Not (Pres.x > Pb1 - Teta And Pres.x < tpx + Teta And Pres.y > Pb2 - Teta And Pres.y < tpy + Teta) Then
                                        ' P_Prg and P_Int were measured before sorting, so the
                                        ' real endpoint nearer the intersection is moved. If Pres
                                        ' falls inside the box widened by Teta, the reference
                                        ' crosses the segment and nothing changes. Example:
                                        ' segment (0,0)-(5,0) and a boundary at x = 8 give Pres
                                        ' (8,0) and distances 8 and 3, so Vertex(2) moves to
                                        ' (8,0).
                                        If P_Prg <= P_Int Then
                                            mydis.Vertex(1).x = Pres.x
                                            mydis.Vertex(1).y = Pres.y
                                        Else
                                            mydis.Vertex(2).x = Pres.x
                                            mydis.Vertex(2).y = Pres.y
                                        End If
                                    End If
                                End If
                            End If

                            'SECONDO CASO: Incrocio l'arco
                            If EntRif.Tipo = 4 Or EntRif.Tipo = 3 Then
                                PtI.x = mydis.Vertex(1).x
                                PtI.y = mydis.Vertex(1).y
                                PtJ.x = mydis.Vertex(2).x
                                PtJ.y = mydis.Vertex(2).y
                                Pb1 = EntRif.Vertex(1).x
                                Pb2 = EntRif.Vertex(1).y
                                rdium = EntRif.Vertex(2).x
                                ' Centre Vertex(1) and radius Vertex(2).x of the reference are
                                ' used; arc angles are not checked. When the function returns
                                ' False, the segment is left as is.
                                If fCAD.intersection_line_circle(PtI.x, PtI.y, PtJ.x, PtJ.y, Pb1, Pb2, rdium, Pres.x, Pres.y, P_Ent.x, P_Ent.y) Then
                                    'Estraggo l'intersezione più vicina al punto cliccato
                                    P_Prg = Sqrt((Pres.x - P1Click.x) ^ 2.0 + (Pres.y - P1Click.y) ^ 2.0)
                                    P_Int = Sqrt((P_Ent.x - P1Click.x) ^ 2.0 + (P_Ent.y - P1Click.y) ^ 2.0)
                                    ' Of the two crossings, the one nearer P1Click is kept; state
                                    ' 1 sets P1Click to the point that picked the reference.
                                    If P_Prg > P_Int Then
                                        Pres.x = P_Ent.x
                                        Pres.y = P_Ent.y
                                    End If

                                    'Estraggo il punto più vicino da tenere tra i due estremi della retta da prolungare
                                    P_Prg = Sqrt((PtI.x - Pres.x) ^ 2.0 + (PtI.y - Pres.y) ^ 2.0)
                                    P_Int = Sqrt((PtJ.x - Pres.x) ^ 2.0 + (PtJ.y - Pres.y) ^ 2.0)
                                    'Metto le coordinate in ordine crescente(x<x+1,y<y+1) perchè
                                    'altrimenti produai gravi incongruenze se il segmento
                                    'da allungare è lungo 3 pixel o meno
                                    If PtI.x > PtJ.x Then
                                        rdium = PtI.x : PtI.x = PtJ.x : PtJ.x = rdium
                                    End If
                                    If PtI.y > PtJ.y Then
                                        rdium = PtI.y : PtI.y = PtJ.y : PtJ.y = rdium
                                    End If

                                    'La Pres non deve essere all'interno del segmento da allungare
                                    If Not (Pres.x > PtI.x - Teta And Pres.x < PtJ.x + Teta And Pres.y > PtI.y - Teta And Pres.y < PtJ.y + Teta) Then
                                        ' Same endpoint choice and widened-box test as for a
                                        ' linear reference.
                                        If P_Prg <= P_Int Then
                                            mydis.Vertex(1).x = Pres.x
                                            mydis.Vertex(1).y = Pres.y
                                        Else
                                            mydis.Vertex(2).x = Pres.x
                                            mydis.Vertex(2).y = Pres.y
                                        End If
                                    End If
                                End If
                            End If
                        ElseIf mydis.Tipo = 8 And mydis.Flag = 0 Then  'Gestisce le polilinee semplici non chiuse
                            ' Only polylines with Flag 0 reach this branch. Other selected types
                            ' get no undo entry but are still deselected below.
                            MemorizzaDatiUndoCAD(NumEnt, mydis, Ibuf)

                            'PRIMO CASO: Prolunga una polilinea
                            If EntRif.Tipo = 1 Or EntRif.Tipo = 8 Or EntRif.Tipo = 7 Or EntRif.Tipo = 13 Or EntRif.Tipo = 15 Then

                                If EntRif.Tipo = 8 Or EntRif.Tipo = 7 Or EntRif.Tipo = 13 Or EntRif.Tipo = 15 Then
                                    PtI.x = EntRif.Vertex(LocalVarInteger(1)).x
                                    PtI.y = EntRif.Vertex(LocalVarInteger(1)).y
                                    PtJ.x = EntRif.Vertex(LocalVarInteger(1) + 1).x
                                    PtJ.y = EntRif.Vertex(LocalVarInteger(1) + 1).y
                                Else
                                    PtI.x = EntRif.Vertex(1).x
                                    PtI.y = EntRif.Vertex(1).y
                                    PtJ.x = EntRif.Vertex(2).x
                                    PtJ.y = EntRif.Vertex(2).y
                                End If
                                Pb1 = mydis.Vertex(1).x
                                Pb2 = mydis.Vertex(1).y
                                Dim tpx As Double = mydis.Vertex(2).x
                                Dim tpy As Double = mydis.Vertex(2).y
                                ' The first edge, v1-v2, is intersected with the reference here.
                                ' The last edge, v(Num-1)-v(Num), is intersected next, with its
                                ' result placed in tpx2 and tpy2.
                                fCAD.intersection(PtI.x, PtI.y, PtJ.x, PtJ.y, Pb1, Pb2, tpx, tpy, Pres.x, Pres.y) 'Punto di intersezione tra il lato di una polilinea e l'entità da prolungare
                                Pb1 = mydis.Vertex(mydis.Num - 1).x
                                Pb2 = mydis.Vertex(mydis.Num - 1).y
                                tpx = mydis.Vertex(mydis.Num).x
                                tpy = mydis.Vertex(mydis.Num).y
                                ' These are only starting values; the call below replaces them
                                ' with the second intersection.
                                Dim tpx2 As Double = Pb1
                                Dim tpy2 As Double = Pb2
                                'Trova un altra intersezione
                                fCAD.intersection(PtI.x, PtI.y, PtJ.x, PtJ.y, Pb1, Pb2, tpx, tpy, tpx2, tpy2) 'Punto di intersezione tra il lato di una polilinea e l'entità da prolungare

                                'Estraggo il punto più vicino da tenere tra la prima intersezione e l'ultima trovate
                                Dim X1_Prg As Double = Sqrt((mydis.Vertex(1).x - Pres.x) ^ 2.0 + (mydis.Vertex(1).y - Pres.y) ^ 2.0)
                                Dim X1_Int As Double = Sqrt((mydis.Vertex(mydis.Num).x - tpx2) ^ 2.0 + (mydis.Vertex(mydis.Num).y - tpy2) ^ 2.0)

                                ' The end nearer its intersection is moved, unless it lies within
                                ' Teta of it, which means it already sits on the reference; then
                                ' the other end is moved. Example: distances of 2 at v1 and 10 at
                                ' v(Num) move v1, while distances of 0 and 10 move v(Num).
                                If X1_Prg <= X1_Int Then
                                    If X1_Prg > Teta Then
                                        mydis.Vertex(1).x = Pres.x
                                        mydis.Vertex(1).y = Pres.y
                                    Else
                                        mydis.Vertex(mydis.Num).x = tpx2
                                        mydis.Vertex(mydis.Num).y = tpy2
                                    End If
                                Else
                                    If X1_Int > Teta Then
                                        mydis.Vertex(mydis.Num).x = tpx2
                                        mydis.Vertex(mydis.Num).y = tpy2
                                    Else
                                        mydis.Vertex(1).x = Pres.x
                                        mydis.Vertex(1).y = Pres.y
                                    End If
                                End If
                            End If

                            'SECONDO CASO: Incrocio una polilinea
                            If EntRif.Tipo = 4 Or EntRif.Tipo = 3 Then
                                'Conservo
                                Pb1 = EntRif.Vertex(1).x
                                Pb2 = EntRif.Vertex(1).y
                                rdium = EntRif.Vertex(2).x
                                PtI.x = mydis.Vertex(1).x
                                PtI.y = mydis.Vertex(1).y
                                PtJ.x = mydis.Vertex(2).x
                                PtJ.y = mydis.Vertex(2).y
                                ' Of the first edge's two crossings with the circle, the one
                                ' nearer v1 is kept in PtI.
                                If fCAD.intersection_line_circle(PtI.x, PtI.y, PtJ.x, PtJ.y, Pb1, Pb2, rdium, Pres.x, Pres.y, P_Ent.x, P_Ent.y) Then
                                    'Estraggo il punto più vicino da tenere tra l'intersezione e il primo estremo della polilinea
                                    P_Prg = Sqrt((mydis.Vertex(1).x - Pres.x) ^ 2.0 + (mydis.Vertex(1).y - Pres.y) ^ 2.0)
                                    P_Int = Sqrt((mydis.Vertex(1).x - P_Ent.x) ^ 2.0 + (mydis.Vertex(1).y - P_Ent.y) ^ 2.0)
                                    If P_Prg <= P_Int Then
                                        PtI = Pres
                                    Else
                                        PtI = P_Ent
                                    End If
                                Else
                                    ' Without a crossing, this far sentinel makes this end's
                                    ' distance huge, so the other end wins the comparison below.
                                    PtI.x = 1.0E+30
                                    PtI.y = 1.0E+30
                                End If

                                '*******SECONDO PUNTO
                                'Estraggo il punto più vicino da tenere tra l'intersezione e l'ultimo estremo della polilinea
                                PtJ.x = mydis.Vertex(mydis.Num - 1).x
                                PtJ.y = mydis.Vertex(mydis.Num - 1).y
                                Pres.x = mydis.Vertex(mydis.Num).x
                                Pres.y = mydis.Vertex(mydis.Num).y
                                ' The last edge is handled the same way, keeping the crossing
                                ' nearer v(Num) in Pres.
                                If fCAD.intersection_line_circle(PtJ.x, PtJ.y, Pres.x, Pres.y, Pb1, Pb2, rdium, PtJ.x, PtJ.y, P_Ent.x, P_Ent.y) Then
                                    P_Prg = Sqrt((mydis.Vertex(mydis.Num).x - PtJ.x) ^ 2.0 + (mydis.Vertex(mydis.Num).y - PtJ.y) ^ 2.0)
                                    P_Int = Sqrt((mydis.Vertex(mydis.Num).x - P_Ent.x) ^ 2.0 + (mydis.Vertex(mydis.Num).y - P_Ent.y) ^ 2.0)
                                    If P_Prg <= P_Int Then
                                        Pres = PtJ
                                    Else
                                        Pres = P_Ent
                                    End If
                                Else
                                    Pres.x = 1.0E+30
                                    Pres.y = 1.0E+30
                                End If

                                Dim X1_Prg As Double = Sqrt((mydis.Vertex(1).x - PtI.x) ^ 2.0 + (mydis.Vertex(1).y - PtI.y) ^ 2.0)
                                Dim x2_Prg As Double = Sqrt((mydis.Vertex(mydis.Num).x - Pres.x) ^ 2.0 + (mydis.Vertex(mydis.Num).y - Pres.y) ^ 2.0)

                                ' Same end choice and Teta rule as for a linear reference.
                                If X1_Prg <= x2_Prg Then
                                    If X1_Prg > Teta Then
                                        mydis.Vertex(1).x = PtI.x
                                        mydis.Vertex(1).y = PtI.y
                                    Else
                                        mydis.Vertex(mydis.Num).x = Pres.x
                                        mydis.Vertex(mydis.Num).y = Pres.y
                                    End If
                                Else
                                    If x2_Prg > Teta Then
                                        mydis.Vertex(mydis.Num).x = Pres.x
                                        mydis.Vertex(mydis.Num).y = Pres.y
                                    Else
                                        mydis.Vertex(1).x = PtI.x
                                        mydis.Vertex(1).y = PtI.y
                                    End If
                                End If
                            End If
                        End If
                        ' Every selected entity is deselected here, whether it was edited or not.
                        mydis.Sel = False
                    End If
                Next
                'Aggiorno la label iniziale dei dati memorizzati
                MemUndo.Seek(4, SeekOrigin.Begin)
                MemUndo.Write(NumEnt)
                MemUndo.Close()
                RigeneraGrafica(False)

                ' The command returns to state 1, ready to pick a new reference entity.
                LblIstruz.Text = GetMsg(1164)
                VarCmdS = 1
                VarCmdOpDef = ""
            End If
        End If
    End Sub

End Class

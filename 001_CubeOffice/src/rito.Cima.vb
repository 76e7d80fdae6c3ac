' Joins two picked drawing entities at their meeting point by trimming or extending each so that
' it ends there. The method runs once per pick. The class field VarCmdS holds the step: 1 waits
' for the first entity and 2 for the second. LocalVarInteger slots 0 to 3 and P1Click/P2Click
' carry the first pick's index, level and point into the second call. On the second pick the pair
' of Tipo values chooses a geometry case: two lines, two arcs, a line with an arc, or a line or
' vertex chain with a vertex chain. Each case validates the pair, writes an undo record, then
' moves vertices or rewrites arc angles.
Imports CubeDoc.Types

Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm

    '------------------------------------------------
    'VarCmdS = SottoComando (CIMA,ATTACCA,ECC.)
    '------------------------------------------------


    Private Sub CimaCAD(ByVal StriCmd As String, ByVal entGrafiche As CubeDoc.CubeEntDisPianta)

        ' Five scratch points whose roles change per case. In the line and chain cases, 0-1 are
        ' the first segment, 2-3 the second, and 4 the computed meeting point. In the arc-arc
        ' case, 0 and 1 are the two crossing points. In the line-arc case, 2 and 3 first hold the
        ' two line-circle crossings and later the arc's end points.
        Dim PointCimaCAD(4) As CubeDoc.Types.co2d
        ' These doubles are reused for unrelated quantities across the cases: a distance in one
        ' step, an angle or a coordinate difference in the next. Read each one by its most recent
        ' assignment.
        Dim Cima1CAD, Cima2CAD, Cima2, Cima_Seg11CAD, Cima_Seg12CAD, Cima_Teta11CAD, Cima_Teta12CAD, Cima_Seg21CAD, Cima_Seg22CAD As Double
        Dim TroveatoCimaCAD, FlagUpDwnCimaCAD1, FlagUpDwnCimaCAD2 As Boolean '0 up, 1 down
        Dim SottoCmdS As Short
        ' In the mixed-type cases, IndTmp_Evid1 keeps the index of the line and IndTmp_Evid2 that
        ' of the chain or arc, so later code can fetch them without testing types again.
        Dim IndTmp_Ent1, LivelloTmp_Ent, IndTmp_Evid1, IndTmp_Evid2 As Integer
        Dim X1_IntCAD, X2_IntCAD As Double
        Dim P1 As CubeDoc.Types.co3d
        Dim PCentroCAD As CubeDoc.Types.co2d
        Dim ScartoCAD As Double
        Dim ContX As Integer

        ' Step 1 computes nothing. It only records the pick and moves the command to step 2, so
        ' the next call of this method lands in the other branch.
        If VarCmdS = 1 Then
            ' The selection fills IndTmp_Ent1 with the entity index, LivelloTmp_Ent with a level
            ' that the chain cases later use as the picked segment number, and P1 with the pick
            ' point. A failed pick leaves the step unchanged.
            If SelezionaSingolaEntCAD(entGrafiche, StriCmd, SottoCmdS, IndTmp_Ent1, LivelloTmp_Ent, P1) Then
                ' The click point goes to a class field because locals are lost between calls. The
                ' line-line and line-arc cases use it later to decide which part of an entity to
                ' keep.
                P1Click = P1
                ' An index of zero or less means nothing usable was picked, and the call then does
                ' nothing.
                If IndTmp_Ent1 > 0 Then
                    Dim eDsp As CubeDoc.Types.Disegno = entGrafiche.EntDisPiantaByIndex(IndTmp_Ent1)
                    ' These five types are refused by this command. The message is shown and the
                    ' step stays at 1 with nothing selected, so the user can simply pick again.
                    If eDsp.Tipo = 7 Or eDsp.Tipo = 3 Or eDsp.Tipo = 11 Or eDsp.Tipo = 13 Or eDsp.Tipo = 15 Then
                        System.Windows.Forms.MessageBox.Show(MsgLoader.GetMsg(1782), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Exit Sub
                    End If
                    ' Slots 0 and 1 hold the first entity's index and level. Step 2 reads them
                    ' back and stores the second pick in slots 2 and 3.
                    LocalVarInteger(0) = IndTmp_Ent1 : LocalVarInteger(1) = LivelloTmp_Ent
                    eDsp.Sel = True 'Disegno
                    EvidenziaSelezione()
                    ' The step advances only after a valid pick, so the second branch can rely on
                    ' slots 0 and 1 being set.
                    VarCmdS = 2
                    LblIstruz.Text = MsgLoader.GetMsg(1776) 'Indicare entita' secondaria.
                End If
            End If
        ElseIf VarCmdS = 2 Then
            ' Step 2 takes the second pick and computes and applies the whole join in this same
            ' call.
            If SelezionaSingolaEntCAD(entGrafiche, StriCmd, SottoCmdS, IndTmp_Ent1, LivelloTmp_Ent, P1) Then
                ' Kept for the line-line case, where the side of the second segment to keep is
                ' decided from this point.
                P2Click = P1
                If IndTmp_Ent1 > 0 Then
                    Dim eDsp As CubeDoc.Types.Disegno = entGrafiche.EntDisPiantaByIndex(IndTmp_Ent1)
                    ' Same type filter as step 1. On refusal the first entity stays selected and
                    ' the step stays at 2, so only the second pick has to be repeated.
                    If eDsp.Tipo = 7 Or eDsp.Tipo = 3 Or eDsp.Tipo = 11 Or eDsp.Tipo = 13 Or eDsp.Tipo = 15 Then
                        System.Windows.Forms.MessageBox.Show(MsgLoader.GetMsg(1782), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Exit Sub
                    End If
                    LocalVarInteger(2) = IndTmp_Ent1 : LocalVarInteger(3) = LivelloTmp_Ent
                    eDsp.Sel = True 'Disegno
                    EvidenziaSelezione()

                    ' Both entities are fetched again by their stored indexes. The blocks below
                    ' are tested one after another, but each matches a different type pair, so at
                    ' most one of them edits geometry.
                    Dim e1 As CubeDoc.Types.Disegno = entGrafiche.EntDisPiantaByIndex(LocalVarInteger(0))
                    Dim e2 As CubeDoc.Types.Disegno = entGrafiche.EntDisPiantaByIndex(LocalVarInteger(2))
                    ' Arc with arc. Vertex(1) is the centre and Vertex(2).x the radius, as the
                    ' point formulas below show. Both arcs are cut so they run between the two
                    ' points where their circles cross.
                    If e2.Tipo = 4 And e1.Tipo = 4 Then
                        ' Distance d between the two centres.
                        Cima1CAD = Math.Sqrt((e2.Vertex(1).x - e1.Vertex(1).x) ^ 2 + (e2.Vertex(1).y - e1.Vertex(1).y) ^ 2)
                        '----------------------------------
                        If Cima1CAD >= e2.Vertex(2).x + e1.Vertex(2).x Or Cima1CAD <= Math.Abs(e2.Vertex(2).x - e1.Vertex(2).x) Then
                            ' The circles cross in two points only when |r1 - r2| < d < r1 + r2.
                            ' Touching, separate or concentric circles are refused, and the
                            ' command restarts at step 1.
                            System.Windows.Forms.MessageBox.Show(MsgLoader.GetMsg(1783), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            VarCmdS = 1
                            ' Message 1234 is the same prompt set when step 2 finishes normally,
                            ' so the user is back at the first pick.
                            LblIstruz.Text = MsgLoader.GetMsg(1234)
                            e1.Sel = False
                            e2.Sel = False
                            Exit Sub
                        End If
                        ' Heron's formula on the triangle with sides d, r1 and r2: Cima2CAD is the
                        ' half-perimeter and ScartoCAD the area. Example: centres (0,0) and (6,0),
                        ' both radii 5, give s = 8 and area = sqrt(8*2*3*3) = 12.
                        Cima2CAD = (Cima1CAD + e2.Vertex(2).x + e1.Vertex(2).x) / 2
                        ScartoCAD = Math.Sqrt(Cima2CAD * (Cima2CAD - Cima1CAD) * (Cima2CAD - e2.Vertex(2).x) * (Cima2CAD - e1.Vertex(2).x))
                        ' Since area = d*r1*sin(a)/2, the value 2*area/(d*r1) is sin(a), where a
                        ' is the angle at the first centre between the line of centres and a
                        ' radius to a crossing. In the example, 24/30 = 0.8, so a ≈ 0.9273.
                        Cima_Teta11CAD = (2 * ScartoCAD / (Cima1CAD * e1.Vertex(2).x))
                        Cima_Teta11CAD = Math.Asin(Cima_Teta11CAD)
                        X1_IntCAD = e2.Vertex(1).x - e1.Vertex(1).x
                        Cima2CAD = e2.Vertex(1).y - e1.Vertex(1).y
                        ' Cima2 becomes the azimuth from the first centre to the second. Points
                        ' are placed with Sin for x and Cos for y, so in the example the azimuth
                        ' is the direction of +x.
                        fCAD.Azimut(X1_IntCAD, Cima2CAD, Cima2)
                        ' The two crossings lie at this azimuth minus and plus a, seen from the
                        ' first centre. A negative difference is wrapped by adding 2π.
                        Cima_Teta12CAD = Cima2 - Cima_Teta11CAD
                        If Cima_Teta12CAD < 0.0# Then Cima_Teta12CAD = 2 * Math.PI + Cima_Teta12CAD
                        ' In the example, the azimuth of +x minus 0.9273 gives sin 0.6 and cos
                        ' 0.8, so point 0 is (3, 4).
                        PointCimaCAD(0).x = e1.Vertex(1).x + e1.Vertex(2).x * Math.Sin(Cima_Teta12CAD)
                        PointCimaCAD(0).y = e1.Vertex(1).y + e1.Vertex(2).x * Math.Cos(Cima_Teta12CAD)
                        ' Second crossing, brought back below 2π when the sum exceeds it. In the
                        ' example it gives point 1 = (3, -4).
                        Cima_Teta12CAD = Cima2 + Cima_Teta11CAD
                        If Cima_Teta12CAD > 2 * Math.PI Then Cima_Teta12CAD = Cima_Teta12CAD - 2 * Math.PI
                        PointCimaCAD(1).x = e1.Vertex(1).x + e1.Vertex(2).x * Math.Sin(Cima_Teta12CAD)
                        PointCimaCAD(1).y = e1.Vertex(1).y + e1.Vertex(2).x * Math.Cos(Cima_Teta12CAD)
                        '**** UNDO ****
                        ReindirFileUndo()
                        ' The undo record is written only after every check has passed, so a
                        ' refused join leaves none. It holds a record code of 10 and ThpFinCAD,
                        ' then four reserved bytes. MemorizzaDatiUndoCAD then saves each entity
                        ' before it is changed and counts the saved items in ContX.
                        MemUndo.Write(Convert.ToInt16(10))
                        MemUndo.Write(ThpFinCAD)
                        MemUndo.Seek(4, IO.SeekOrigin.Current)
                        ContX = 0
                        MemorizzaDatiUndoCAD(ContX, e1, LocalVarInteger(0))
                        MemorizzaDatiUndoCAD(ContX, e2, LocalVarInteger(2))
                        ' The count is written into the reserved slot at byte offset 4. It lands
                        ' there only while the header written before it fills exactly four bytes.
                        MemUndo.Seek(4, IO.SeekOrigin.Begin)
                        MemUndo.Write(ContX)
                        MemUndo.Close()
                        '**** UNDO ****
                        X1_IntCAD = PointCimaCAD(1).X - e1.Vertex(1).X
                        ' First arc: its start direction becomes the direction of point 1 from its
                        ' centre, converted by AzimutToDirez into the convention stored in
                        ' Vertex(2).y.
                        Cima2CAD = PointCimaCAD(1).Y - e1.Vertex(1).Y
                        fCAD.Azimut(X1_IntCAD, Cima2CAD, Cima_Seg11CAD)
                        fCAD.AzimutToDirez(Cima_Seg11CAD)
                        e1.Vertex(2).y = Cima_Seg11CAD
                        X1_IntCAD = PointCimaCAD(0).X - e1.Vertex(1).X
                        Cima2CAD = PointCimaCAD(0).Y - e1.Vertex(1).Y
                        fCAD.Azimut(X1_IntCAD, Cima2CAD, Cima_Seg12CAD)
                        fCAD.AzimutToDirez(Cima_Seg12CAD)
                        ' Its span runs from point 1 round to point 0. Wrapping a negative
                        ' difference into 0 to 2π keeps the arc ending at point 0.
                        Cima1CAD = Cima_Seg12CAD - Cima_Seg11CAD
                        If Cima1CAD < 0.0# Then Cima1CAD = 2 * Math.PI + Cima1CAD
                        e1.Vertex(2).z = Cima1CAD

                        ' The second arc uses the opposite order, starting at point 0 and ending
                        ' at point 1, so the two arcs share both end points.
                        X1_IntCAD = PointCimaCAD(0).X - e2.Vertex(1).X
                        Cima2CAD = PointCimaCAD(0).Y - e2.Vertex(1).Y
                        fCAD.Azimut(X1_IntCAD, Cima2CAD, Cima_Seg21CAD)
                        fCAD.AzimutToDirez(Cima_Seg21CAD)
                        e2.Vertex(2).y = Cima_Seg21CAD
                        X1_IntCAD = PointCimaCAD(1).X - e2.Vertex(1).X
                        Cima2CAD = PointCimaCAD(1).Y - e2.Vertex(1).Y
                        fCAD.Azimut(X1_IntCAD, Cima2CAD, Cima_Seg22CAD)
                        fCAD.AzimutToDirez(Cima_Seg22CAD)
                        Cima1CAD = Cima_Seg22CAD - Cima_Seg21CAD
                        If Cima1CAD < 0.0# Then Cima1CAD = 2 * Math.PI + Cima1CAD
                        e2.Vertex(2).z = Cima1CAD
                    End If
                    '----------------------------------
                    If e1.Tipo = 1 And e2.Tipo = 1 Then
                        ' Line with line: each segment is trimmed or extended to where the two
                        ' lines cross. Points 0-1 are the first segment's ends and points 2-3 the
                        ' second's.
                        PointCimaCAD(0).x = e1.Vertex(1).x
                        PointCimaCAD(0).y = e1.Vertex(1).y
                        PointCimaCAD(1).x = e1.Vertex(2).x
                        PointCimaCAD(1).y = e1.Vertex(2).y
                        '
                        PointCimaCAD(2).x = e2.Vertex(1).x
                        PointCimaCAD(2).y = e2.Vertex(1).y
                        PointCimaCAD(3).x = e2.Vertex(2).x
                        PointCimaCAD(3).y = e2.Vertex(2).y
                        '---------------------
                        If (PointCimaCAD(1).x = PointCimaCAD(0).x And PointCimaCAD(1).y = PointCimaCAD(0).y) Or (PointCimaCAD(3).x = PointCimaCAD(2).x And PointCimaCAD(3).y = PointCimaCAD(2).y) _
                        Or (LocalVarInteger(0) = LocalVarInteger(2)) Then
                            ' A zero-length segment has no direction, and an entity picked twice
                            ' cannot be joined to itself, so both cases are refused and the
                            ' command restarts.
                            System.Windows.Forms.MessageBox.Show(MsgLoader.GetMsg(1779), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            VarCmdS = 1
                            LblIstruz.Text = MsgLoader.GetMsg(1234)
                            e1.Sel = False
                            e2.Sel = False
                            Exit Sub
                        End If
                        '---------------------
                        fCAD.intersection(PointCimaCAD(0).x, PointCimaCAD(0).y, PointCimaCAD(1).x, PointCimaCAD(1).y, PointCimaCAD(2).x, PointCimaCAD(2).y, PointCimaCAD(3).x, PointCimaCAD(3).y, PointCimaCAD(4).x, PointCimaCAD(4).y)
                        ' fCAD.intersection writes the crossing into point 4. A result of exactly
                        ' (0, 0) is taken to mean that no crossing was found, and the join is
                        ' refused.
                        If PointCimaCAD(4).x = 0.0# And PointCimaCAD(4).y = 0.0# Then
                            System.Windows.Forms.MessageBox.Show(MsgLoader.GetMsg(1780), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            VarCmdS = 1
                            LblIstruz.Text = MsgLoader.GetMsg(1234)
                            e1.Sel = False
                            e2.Sel = False
                            Exit Sub
                        End If
                        '**** UNDO ****
                        ReindirFileUndo()
                        ' Same undo layout as in the arc case, again written before any vertex
                        ' moves.
                        MemUndo.Write(Convert.ToInt16(10))
                        MemUndo.Write(ThpFinCAD)
                        MemUndo.Seek(4, IO.SeekOrigin.Current)
                        ContX = 0
                        MemorizzaDatiUndoCAD(ContX, e1, LocalVarInteger(0))
                        MemorizzaDatiUndoCAD(ContX, e2, LocalVarInteger(2))
                        MemUndo.Seek(4, IO.SeekOrigin.Begin)
                        MemUndo.Write(ContX)
                        MemUndo.Close()
                        '**** UNDO ****
                        FlagUpDwnCimaCAD1 = False : FlagUpDwnCimaCAD2 = False
                        ' First segment: the azimuths from the crossing to each end are compared.
                        ' An end lying within Teta of the crossing in both x and y has no usable
                        ' direction, so it borrows the other end's azimuth.
                        X1_IntCAD = PointCimaCAD(0).X - PointCimaCAD(4).X : Cima2CAD = PointCimaCAD(0).Y - PointCimaCAD(4).Y
                        fCAD.Azimut(X1_IntCAD, Cima2CAD, Cima_Seg11CAD)
                        If Math.Abs(X1_IntCAD) < Teta And Math.Abs(Cima2CAD) < Teta Then FlagUpDwnCimaCAD1 = True
                        X1_IntCAD = PointCimaCAD(1).X - PointCimaCAD(4).X : Cima2CAD = PointCimaCAD(1).Y - PointCimaCAD(4).Y
                        fCAD.Azimut(X1_IntCAD, Cima2CAD, Cima_Seg12CAD)
                        If Math.Abs(X1_IntCAD) < Teta And Math.Abs(Cima2CAD) < Teta Then FlagUpDwnCimaCAD2 = True
                        If FlagUpDwnCimaCAD1 = True Then Cima_Seg11CAD = Cima_Seg12CAD
                        If FlagUpDwnCimaCAD2 = True Then Cima_Seg12CAD = Cima_Seg11CAD
                        ' Equal azimuths mean both ends lie on the same side of the crossing, so
                        ' the nearer end is moved onto it and the segment is extended. An end
                        ' already at the crossing just snaps there. Example: segment (0,0)-(3,0)
                        ' meeting a vertical line at x = 5 gives distances 5 and 2, so Vertex(2)
                        ' moves to (5,0).
                        If Math.Abs(Cima_Seg11CAD - Cima_Seg12CAD) < Teta Then
                            X1_IntCAD = PointCimaCAD(4).X - PointCimaCAD(0).X
                            Cima2CAD = PointCimaCAD(4).Y - PointCimaCAD(0).Y
                            Cima1CAD = Math.Sqrt(X1_IntCAD * X1_IntCAD + Cima2CAD * Cima2CAD)
                            X1_IntCAD = PointCimaCAD(4).X - PointCimaCAD(1).X
                            Cima2CAD = PointCimaCAD(4).Y - PointCimaCAD(1).Y
                            Cima2 = Math.Sqrt(X1_IntCAD * X1_IntCAD + Cima2CAD * Cima2CAD)
                            If Cima1CAD <= Cima2 Then
                                e1.Vertex(1).X = PointCimaCAD(4).X : e1.Vertex(1).Y = PointCimaCAD(4).Y
                            Else
                                e1.Vertex(2).X = PointCimaCAD(4).X : e1.Vertex(2).Y = PointCimaCAD(4).Y
                            End If
                        Else
                            ' Otherwise the crossing splits the segment and the user's pick
                            ' decides which part stays. P1Click is overwritten with its projection
                            ' onto the segment's line, and its azimuth from the crossing is then
                            ' taken.
                            fCAD.ProiectionPointOnLine(PointCimaCAD(0).x, PointCimaCAD(0).y, PointCimaCAD(1).x, PointCimaCAD(1).y, P1Click.x, P1Click.y, P1Click.x, P1Click.y)
                            X1_IntCAD = P1Click.x - PointCimaCAD(4).X : Cima2CAD = P1Click.y - PointCimaCAD(4).Y
                            fCAD.Azimut(X1_IntCAD, Cima2CAD, Cima1CAD)
                            ' A pick inside a fixed angular window around the direction of
                            ' Vertex(1) keeps the Vertex(1) side, so Vertex(2) moves to the
                            ' crossing; otherwise Vertex(1) moves. Example: segment (0,0)-(10,0)
                            ' crossed at (5,0) and picked at (2,1) projects to (2,0), which points
                            ' towards (0,0), so the segment becomes (0,0)-(5,0).
                            If Cima1CAD >= Cima_Seg11CAD - 0.2617993877991494 And Cima1CAD < Cima_Seg11CAD + 0.2617993877991494 Then
                                e1.Vertex(2).X = PointCimaCAD(4).X : e1.Vertex(2).Y = PointCimaCAD(4).Y
                            Else
                                e1.Vertex(1).X = PointCimaCAD(4).X : e1.Vertex(1).Y = PointCimaCAD(4).Y
                            End If
                        End If
                        ' The second segment is handled the same way, using points 2-3 and the
                        ' second pick.
                        FlagUpDwnCimaCAD1 = False : FlagUpDwnCimaCAD2 = False
                        X1_IntCAD = PointCimaCAD(2).X - PointCimaCAD(4).X : Cima2CAD = PointCimaCAD(2).Y - PointCimaCAD(4).Y
                        fCAD.Azimut(X1_IntCAD, Cima2CAD, Cima_Seg11CAD)
                        If Math.Abs(X1_IntCAD) < Teta And Math.Abs(Cima2CAD) < Teta Then FlagUpDwnCimaCAD1 = True
                        X1_IntCAD = PointCimaCAD(3).X - PointCimaCAD(4).X : Cima2CAD = PointCimaCAD(3).Y - PointCimaCAD(4).Y
                        fCAD.Azimut(X1_IntCAD, Cima2CAD, Cima_Seg12CAD)
                        If Math.Abs(X1_IntCAD) < Teta And Math.Abs(Cima2CAD) < Teta Then FlagUpDwnCimaCAD2 = True
                        If FlagUpDwnCimaCAD1 = True Then Cima_Seg11CAD = Cima_Seg12CAD
                        If FlagUpDwnCimaCAD2 = True Then Cima_Seg12CAD = Cima_Seg11CAD
                        If Math.Abs(Cima_Seg11CAD - Cima_Seg12CAD) < Teta Then
                            X1_IntCAD = PointCimaCAD(4).X - PointCimaCAD(2).X
                            Cima2CAD = PointCimaCAD(4).Y - PointCimaCAD(2).Y
                            Cima1CAD = Math.Sqrt(X1_IntCAD * X1_IntCAD + Cima2CAD * Cima2CAD)
                            X1_IntCAD = PointCimaCAD(4).X - PointCimaCAD(3).X
                            Cima2CAD = PointCimaCAD(4).Y - PointCimaCAD(3).Y
                            Cima2 = Math.Sqrt(X1_IntCAD * X1_IntCAD + Cima2CAD * Cima2CAD)
                            If Cima1CAD <= Cima2 Then
                                e2.Vertex(1).X = PointCimaCAD(4).X : e2.Vertex(1).Y = PointCimaCAD(4).Y
                            Else
                                e2.Vertex(2).X = PointCimaCAD(4).X : e2.Vertex(2).Y = PointCimaCAD(4).Y
                            End If
                        Else
                            ' P2Click is replaced by its projection, just as P1Click was above.
                            fCAD.ProiectionPointOnLine(PointCimaCAD(2).x, PointCimaCAD(2).y, PointCimaCAD(3).x, PointCimaCAD(3).y, P2Click.x, P2Click.y, P2Click.x, P2Click.y)
                            X1_IntCAD = P2Click.x - PointCimaCAD(4).X : Cima2CAD = P2Click.y - PointCimaCAD(4).Y
                            fCAD.Azimut(X1_IntCAD, Cima2CAD, Cima1CAD)
                            ' Same window test against the azimuth towards the second segment's
                            ' Vertex(1).
                            If Cima1CAD >= Cima_Seg11CAD - 0.2617993877991494 And Cima1CAD < Cima_Seg11CAD + 0.2617993877991494 Then
                                e2.Vertex(2).X = PointCimaCAD(4).X : e2.Vertex(2).Y = PointCimaCAD(4).Y
                            Else
                                e2.Vertex(1).X = PointCimaCAD(4).X : e2.Vertex(1).Y = PointCimaCAD(4).Y
                            End If
                        End If
                        '----------------------------------
                    End If
                    ' Line with vertex chain (Tipo 8), in either pick order. VB's And binds
                    ' tighter than Or, so the test reads (1 and 8) or (8 and 1).
                    If e1.Tipo = 1 And e2.Tipo = 8 Or (e1.Tipo = 8 And e2.Tipo = 1) Then
                        ' Whichever entity is the line fills points 0-1, and its index goes to
                        ' IndTmp_Evid1.
                        If e1.Tipo = 1 Then
                            PointCimaCAD(0).x = e1.Vertex(1).x
                            PointCimaCAD(0).y = e1.Vertex(1).y
                            PointCimaCAD(1).x = e1.Vertex(2).x
                            PointCimaCAD(1).y = e1.Vertex(2).y
                            IndTmp_Evid1 = LocalVarInteger(0)
                        End If
                        If e2.Tipo = 1 Then
                            PointCimaCAD(0).x = e2.Vertex(1).x
                            PointCimaCAD(0).y = e2.Vertex(1).y
                            PointCimaCAD(1).x = e2.Vertex(2).x
                            PointCimaCAD(1).y = e2.Vertex(2).y
                            IndTmp_Evid1 = LocalVarInteger(2)
                        End If
                        If e1.Tipo = 8 Then
                            ' The stored level is the picked segment number, and only the first
                            ' segment (1) or the last (Num - 1) is accepted. Any inner segment is
                            ' refused.
                            If LocalVarInteger(1) <> 1 And LocalVarInteger(1) <> e1.Num - 1 Then
                                System.Windows.Forms.MessageBox.Show(MsgLoader.GetMsg(1784), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                VarCmdS = 1
                                LblIstruz.Text = MsgLoader.GetMsg(1234)
                                e1.Sel = False
                                e2.Sel = False
                                Exit Sub
                            End If
                            ' The picked segment's ends, Vertex(level) and Vertex(level + 1),
                            ' become points 2-3. With Num vertices, the last segment ends at
                            ' Vertex(Num).
                            PointCimaCAD(2).x = e1.Vertex(LocalVarInteger(1)).x
                            PointCimaCAD(2).y = e1.Vertex(LocalVarInteger(1)).y
                            PointCimaCAD(3).x = e1.Vertex(LocalVarInteger(1) + 1).x
                            PointCimaCAD(3).y = e1.Vertex(LocalVarInteger(1) + 1).y
                            IndTmp_Evid2 = LocalVarInteger(0)
                        End If
                        If e2.Tipo = 8 Then
                            If LocalVarInteger(3) <> 1 And LocalVarInteger(3) <> e2.Num - 1 Then
                                System.Windows.Forms.MessageBox.Show(MsgLoader.GetMsg(1784), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                VarCmdS = 1
                                LblIstruz.Text = MsgLoader.GetMsg(1234)
                                e1.Sel = False
                                e2.Sel = False
                                Exit Sub
                            End If
                            PointCimaCAD(2).x = e2.Vertex(LocalVarInteger(3)).x
                            PointCimaCAD(2).y = e2.Vertex(LocalVarInteger(3)).y
                            PointCimaCAD(3).x = e2.Vertex(LocalVarInteger(3) + 1).x
                            PointCimaCAD(3).y = e2.Vertex(LocalVarInteger(3) + 1).y
                            IndTmp_Evid2 = LocalVarInteger(2)
                        End If
                        ' Only the chain's Flag is tested here, not the line's. A value of 1
                        ' refuses the join before any geometry is computed.
                        If entGrafiche.EntDisPiantaByIndex(IndTmp_Evid2).Flag = 1 Then
                            System.Windows.Forms.MessageBox.Show(MsgLoader.GetMsg(1785), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            VarCmdS = 1
                            LblIstruz.Text = MsgLoader.GetMsg(1234)
                            e1.Sel = False
                            e2.Sel = False
                            Exit Sub
                        End If
                        ' The crossing goes into point 4, and (0, 0) again means none was found.
                        fCAD.intersection(PointCimaCAD(0).x, PointCimaCAD(0).y, PointCimaCAD(1).x, PointCimaCAD(1).y, PointCimaCAD(2).x, PointCimaCAD(2).y, PointCimaCAD(3).x, PointCimaCAD(3).y, PointCimaCAD(4).x, PointCimaCAD(4).y)
                        If PointCimaCAD(4).x = 0.0# And PointCimaCAD(4).y = 0.0# Then
                            System.Windows.Forms.MessageBox.Show(MsgLoader.GetMsg(1786), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            VarCmdS = 1
                            LblIstruz.Text = MsgLoader.GetMsg(1234)
                            e1.Sel = False
                            e2.Sel = False
                            Exit Sub
                        End If
                        '**** UNDO ****
                        ReindirFileUndo()
                        MemUndo.Write(Convert.ToInt16(10))
                        MemUndo.Write(ThpFinCAD)
                        MemUndo.Seek(4, IO.SeekOrigin.Current)
                        ContX = 0
                        MemorizzaDatiUndoCAD(ContX, e1, LocalVarInteger(0))
                        MemorizzaDatiUndoCAD(ContX, e2, LocalVarInteger(2))
                        MemUndo.Seek(4, IO.SeekOrigin.Begin)
                        MemUndo.Write(ContX)
                        MemUndo.Close()
                        '**** UNDO ****
                        If e1.Tipo = 8 Then
                            ' On the first segment the chain's start vertex moves to the crossing;
                            ' on the last segment, Vertex(level + 1) moves. When the chain has
                            ' only two vertices, level 1 counts as both, and the start is moved.
                            If LocalVarInteger(1) = 1 Then
                                e1.Vertex(LocalVarInteger(1)).x = PointCimaCAD(4).x
                                e1.Vertex(LocalVarInteger(1)).y = PointCimaCAD(4).y
                            Else
                                e1.Vertex(LocalVarInteger(1) + 1).x = PointCimaCAD(4).x
                                e1.Vertex(LocalVarInteger(1) + 1).y = PointCimaCAD(4).y
                            End If
                        End If
                        If e2.Tipo = 8 Then
                            If LocalVarInteger(3) = 1 Then
                                e2.Vertex(LocalVarInteger(3)).x = PointCimaCAD(4).x
                                e2.Vertex(LocalVarInteger(3)).y = PointCimaCAD(4).y
                            Else
                                e2.Vertex(LocalVarInteger(3) + 1).x = PointCimaCAD(4).x
                                e2.Vertex(LocalVarInteger(3) + 1).y = PointCimaCAD(4).y
                            End If
                        End If
                        ' The line gets no pick test here: whichever end is nearer the crossing is
                        ' moved onto it, trimming or extending the line.
                        Dim eTmp As CubeDoc.Types.Disegno = entGrafiche.EntDisPiantaByIndex(IndTmp_Evid1)
                        X1_IntCAD = PointCimaCAD(4).X - eTmp.Vertex(1).X
                        Cima2CAD = PointCimaCAD(4).Y - eTmp.Vertex(1).Y
                        Cima1CAD = Math.Sqrt(X1_IntCAD * X1_IntCAD + Cima2CAD * Cima2CAD)
                        X1_IntCAD = PointCimaCAD(4).X - eTmp.Vertex(2).X
                        Cima2CAD = PointCimaCAD(4).Y - eTmp.Vertex(2).Y
                        Cima2 = Math.Sqrt(X1_IntCAD * X1_IntCAD + Cima2CAD * Cima2CAD)
                        If Cima1CAD <= Cima2 Then
                            eTmp.Vertex(1).X = PointCimaCAD(4).X : eTmp.Vertex(1).Y = PointCimaCAD(4).Y
                        Else
                            eTmp.Vertex(2).X = PointCimaCAD(4).X : eTmp.Vertex(2).Y = PointCimaCAD(4).Y
                        End If

                    End If
                    ' Two vertex chains: each picked segment must be a first or last segment, and
                    ' the chain end on that segment moves to the crossing, as in the line-chain
                    ' case.
                    If e1.Tipo = 8 And e2.Tipo = 8 Then
                        If LocalVarInteger(1) <> 1 And LocalVarInteger(1) <> e1.Num - 1 Then
                            System.Windows.Forms.MessageBox.Show(MsgLoader.GetMsg(1784), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            VarCmdS = 1
                            LblIstruz.Text = MsgLoader.GetMsg(1234)
                            e1.Sel = False
                            e2.Sel = False
                            Exit Sub
                        End If
                        PointCimaCAD(0).x = e1.Vertex(LocalVarInteger(1)).x
                        PointCimaCAD(0).y = e1.Vertex(LocalVarInteger(1)).y
                        PointCimaCAD(1).x = e1.Vertex(LocalVarInteger(1) + 1).x
                        PointCimaCAD(1).y = e1.Vertex(LocalVarInteger(1) + 1).y
                        If LocalVarInteger(3) <> 1 And LocalVarInteger(3) <> e2.Num - 1 Then
                            System.Windows.Forms.MessageBox.Show(MsgLoader.GetMsg(1784), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            VarCmdS = 1
                            LblIstruz.Text = MsgLoader.GetMsg(1234)
                            e1.Sel = False
                            e2.Sel = False
                            Exit Sub
                        End If
                        PointCimaCAD(2).x = e2.Vertex(LocalVarInteger(3)).x
                        PointCimaCAD(2).y = e2.Vertex(LocalVarInteger(3)).y
                        PointCimaCAD(3).x = e2.Vertex(LocalVarInteger(3) + 1).x
                        PointCimaCAD(3).y = e2.Vertex(LocalVarInteger(3) + 1).y
                        ' Here the Flag of both chains is checked.
                        If e1.Flag = 1 Or e2.Flag = 1 Then
                            System.Windows.Forms.MessageBox.Show(MsgLoader.GetMsg(1785), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            VarCmdS = 1
                            LblIstruz.Text = MsgLoader.GetMsg(1234)
                            e1.Sel = False
                            e2.Sel = False
                            Exit Sub
                        End If
                        fCAD.intersection(PointCimaCAD(0).x, PointCimaCAD(0).y, PointCimaCAD(1).x, PointCimaCAD(1).y, PointCimaCAD(2).x, PointCimaCAD(2).y, PointCimaCAD(3).x, PointCimaCAD(3).y, PointCimaCAD(4).x, PointCimaCAD(4).y)
                        If PointCimaCAD(4).x = 0.0# And PointCimaCAD(4).y = 0.0# Then
                            System.Windows.Forms.MessageBox.Show(MsgLoader.GetMsg(1787), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            VarCmdS = 1
                            LblIstruz.Text = MsgLoader.GetMsg(1234)
                            e1.Sel = False
                            e2.Sel = False
                            Exit Sub
                        End If
                        '**** UNDO ****
                        ReindirFileUndo()
                        MemUndo.Write(Convert.ToInt16(10))
                        MemUndo.Write(ThpFinCAD)
                        MemUndo.Seek(4, IO.SeekOrigin.Current)
                        ContX = 0
                        MemorizzaDatiUndoCAD(ContX, e1, LocalVarInteger(0))
                        MemorizzaDatiUndoCAD(ContX, e2, LocalVarInteger(2))
                        MemUndo.Seek(4, IO.SeekOrigin.Begin)
                        MemUndo.Write(ContX)
                        MemUndo.Close()
                        '**** UNDO ****
                        If LocalVarInteger(1) = 1 Then
                            ' Same end choice as in the line-chain case: level 1 moves the start
                            ' vertex, any other accepted level moves Vertex(level + 1).
                            e1.Vertex(LocalVarInteger(1)).x = PointCimaCAD(4).x
                            e1.Vertex(LocalVarInteger(1)).y = PointCimaCAD(4).y
                        Else
                            e1.Vertex(LocalVarInteger(1) + 1).x = PointCimaCAD(4).x
                            e1.Vertex(LocalVarInteger(1) + 1).y = PointCimaCAD(4).y
                        End If
                        If LocalVarInteger(3) = 1 Then
                            e2.Vertex(LocalVarInteger(3)).x = PointCimaCAD(4).x
                            e2.Vertex(LocalVarInteger(3)).y = PointCimaCAD(4).y
                        Else
                            e2.Vertex(LocalVarInteger(3) + 1).x = PointCimaCAD(4).x
                            e2.Vertex(LocalVarInteger(3) + 1).y = PointCimaCAD(4).y
                        End If
                    End If
                    '----------------------------------
                    If e1.Tipo = 1 And e2.Tipo = 4 Or (e1.Tipo = 4 And e2.Tipo = 1) Then
                        ' Line with arc, in either pick order: the line is made to end on one of
                        ' the points where it meets the arc's circle, and the arc's nearer end is
                        ' moved there too.
                        If e1.Tipo = 1 Then
                            PointCimaCAD(0).x = e1.Vertex(1).x
                            PointCimaCAD(0).y = e1.Vertex(1).y
                            PointCimaCAD(1).x = e1.Vertex(2).x
                            PointCimaCAD(1).y = e1.Vertex(2).y
                            IndTmp_Evid1 = LocalVarInteger(0)
                        End If
                        If e2.Tipo = 1 Then
                            PointCimaCAD(0).x = e2.Vertex(1).x
                            PointCimaCAD(0).y = e2.Vertex(1).y
                            PointCimaCAD(1).x = e2.Vertex(2).x
                            PointCimaCAD(1).y = e2.Vertex(2).y
                            IndTmp_Evid1 = LocalVarInteger(2)
                        End If
                        ' The arc supplies its centre and, from Vertex(2).x, its radius. Its index
                        ' goes to IndTmp_Evid2.
                        If e1.Tipo = 4 Then
                            PCentroCAD.x = e1.Vertex(1).x
                            PCentroCAD.y = e1.Vertex(1).y
                            X2_IntCAD = e1.Vertex(2).x
                            IndTmp_Evid2 = LocalVarInteger(0)
                        End If
                        If e2.Tipo = 4 Then
                            PCentroCAD.x = e2.Vertex(1).x
                            PCentroCAD.y = e2.Vertex(1).y
                            X2_IntCAD = e2.Vertex(2).x
                            IndTmp_Evid2 = LocalVarInteger(2)
                        End If
                        ' intersection_line_circle reports whether the line meets the circle and
                        ' writes the two crossings into points 2 and 3. A result of False refuses
                        ' the join.
                        TroveatoCimaCAD = fCAD.intersection_line_circle(PointCimaCAD(0).x, PointCimaCAD(0).y, PointCimaCAD(1).x, PointCimaCAD(1).y, PCentroCAD.x, PCentroCAD.y, X2_IntCAD, PointCimaCAD(2).x, PointCimaCAD(2).y, PointCimaCAD(3).x, PointCimaCAD(3).y)
                        If TroveatoCimaCAD = False Then
                            System.Windows.Forms.MessageBox.Show(MsgLoader.GetMsg(1788), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            VarCmdS = 1
                            LblIstruz.Text = MsgLoader.GetMsg(1234)
                            e1.Sel = False
                            e2.Sel = False
                            Exit Sub
                        End If
                        '**** UNDO ****
                        ReindirFileUndo()
                        ' Same undo record as the other cases, written before the line or arc
                        ' changes.
                        MemUndo.Write(Convert.ToInt16(10))
                        MemUndo.Write(ThpFinCAD)
                        MemUndo.Seek(4, IO.SeekOrigin.Current)
                        ContX = 0
                        MemorizzaDatiUndoCAD(ContX, e1, LocalVarInteger(0))
                        MemorizzaDatiUndoCAD(ContX, e2, LocalVarInteger(2))
                        MemUndo.Seek(4, IO.SeekOrigin.Begin)
                        MemUndo.Write(ContX)
                        MemUndo.Close()
                        '**** UNDO ****
                        Cima1CAD = Math.Sqrt((PointCimaCAD(2).x - P1Click.x) ^ 2 + (PointCimaCAD(2).y - P1Click.y) ^ 2)
                        ' Of the two crossings, the one nearer the first pick P1Click becomes
                        ' point 4, whichever entity that pick was on. Example: a circle at (0,0)
                        ' with radius 5 and a line along y = 3 cross at (-4,3) and (4,3); a first
                        ' pick at (3,2) selects (4,3).
                        Cima2 = Math.Sqrt((PointCimaCAD(3).x - P1Click.x) ^ 2 + (PointCimaCAD(3).y - P1Click.y) ^ 2)
                        If Cima1CAD <= Cima2 Then PointCimaCAD(4).x = PointCimaCAD(2).x : PointCimaCAD(4).y = PointCimaCAD(2).y Else PointCimaCAD(4).x = PointCimaCAD(3).x : PointCimaCAD(4).y = PointCimaCAD(3).y
                        Dim eTmp As CubeDoc.Types.Disegno = entGrafiche.EntDisPiantaByIndex(IndTmp_Evid2), eTmp1 As CubeDoc.Types.Disegno = entGrafiche.EntDisPiantaByIndex(IndTmp_Evid1)
                        ' The line's end nearer point 4 moves onto it. On these single-line Ifs,
                        ' each colon-joined pair of assignments belongs wholly to its Then or Else
                        ' branch.
                        Cima1CAD = Math.Sqrt((PointCimaCAD(0).x - PointCimaCAD(4).x) ^ 2 + (PointCimaCAD(0).y - PointCimaCAD(4).y) ^ 2)
                        Cima2 = Math.Sqrt((PointCimaCAD(1).x - PointCimaCAD(4).x) ^ 2 + (PointCimaCAD(1).y - PointCimaCAD(4).y) ^ 2)
                        If Cima1CAD <= Cima2 Then eTmp1.Vertex(1).x = PointCimaCAD(4).x : eTmp1.Vertex(1).y = PointCimaCAD(4).y Else eTmp1.Vertex(2).x = PointCimaCAD(4).x : eTmp1.Vertex(2).y = PointCimaCAD(4).y
                        '----------------------------------
                        PointCimaCAD(2).x = eTmp.Vertex(1).x + eTmp.Vertex(2).x * Math.Sin(eTmp.Vertex(2).y + Math.PI / 2)
                        ' Points 2-3 now take the arc's current start and end, found by placing
                        ' the stored direction Vertex(2).y, and Vertex(2).y plus the span
                        ' Vertex(2).z, each plus π/2, with Sin for x and Cos for y.
                        PointCimaCAD(2).y = eTmp.Vertex(1).y + eTmp.Vertex(2).x * Math.Cos(eTmp.Vertex(2).y + Math.PI / 2)
                        PointCimaCAD(3).x = eTmp.Vertex(1).x + eTmp.Vertex(2).x * Math.Sin(eTmp.Vertex(2).y + eTmp.Vertex(2).z + Math.PI / 2)
                        PointCimaCAD(3).y = eTmp.Vertex(1).y + eTmp.Vertex(2).x * Math.Cos(eTmp.Vertex(2).y + eTmp.Vertex(2).z + Math.PI / 2)

                        Cima1CAD = Math.Sqrt((PointCimaCAD(2).x - PointCimaCAD(4).x) ^ 2 + (PointCimaCAD(2).y - PointCimaCAD(4).y) ^ 2)
                        Cima2 = Math.Sqrt((PointCimaCAD(3).x - PointCimaCAD(4).x) ^ 2 + (PointCimaCAD(3).y - PointCimaCAD(4).y) ^ 2)
                        ' Cima_Seg11CAD is the direction of point 4 from the centre, in the stored
                        ' convention.
                        X1_IntCAD = PointCimaCAD(4).x - eTmp.Vertex(1).x
                        Cima2CAD = PointCimaCAD(4).y - eTmp.Vertex(1).y
                        fCAD.Azimut(X1_IntCAD, Cima2CAD, Cima_Seg11CAD)
                        fCAD.AzimutToDirez(Cima_Seg11CAD)
                        ' If the start is strictly nearer point 4, the start moves there and the
                        ' span is recomputed so the end stays put. Otherwise, including ties, the
                        ' start stays and the span is set to reach point 4. Both spans are wrapped
                        ' into 0 to 2π.
                        If Cima1CAD < Cima2 Then
                            eTmp.Vertex(2).y = Cima_Seg11CAD
                            X1_IntCAD = PointCimaCAD(3).x - eTmp.Vertex(1).x
                            Cima2CAD = PointCimaCAD(3).y - eTmp.Vertex(1).y
                            fCAD.Azimut(X1_IntCAD, Cima2CAD, Cima_Seg12CAD)
                            fCAD.AzimutToDirez(Cima_Seg12CAD)
                            Cima1CAD = Cima_Seg12CAD - Cima_Seg11CAD
                            If Cima1CAD < 0.0# Then Cima1CAD = 2 * Math.PI + Cima1CAD
                            eTmp.Vertex(2).z = Cima1CAD
                        Else
                            X1_IntCAD = PointCimaCAD(2).x - eTmp.Vertex(1).x
                            Cima2CAD = PointCimaCAD(2).y - eTmp.Vertex(1).y
                            fCAD.Azimut(X1_IntCAD, Cima2CAD, Cima_Seg12CAD)
                            fCAD.AzimutToDirez(Cima_Seg12CAD)
                            Cima1CAD = Cima_Seg11CAD - Cima_Seg12CAD
                            If Cima1CAD < 0.0# Then Cima1CAD = 2 * Math.PI + Cima1CAD
                            eTmp.Vertex(2).z = Cima1CAD
                        End If
                    End If
                    '----------------------------------
                    If e1.Tipo = 8 And e2.Tipo = 4 Or (e1.Tipo = 4 And e2.Tipo >= 8) Then
                        ' These pairs are refused: Tipo 8 first with Tipo 4 second, or Tipo 4
                        ' first with any Tipo of 8 or more second. No earlier block matches them,
                        ' so nothing has been changed yet.
                        System.Windows.Forms.MessageBox.Show(MsgLoader.GetMsg(1789), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        VarCmdS = 1
                        LblIstruz.Text = MsgLoader.GetMsg(1234)
                        e1.Sel = False
                        e2.Sel = False
                        Exit Sub
                    End If
                    '----------------------------------
                    e1.Sel = False : e2.Sel = False
                    RigeneraGrafica(False)
                    VarCmdS = 1
                    LblIstruz.Text = MsgLoader.GetMsg(1234)
                End If
            End If
        End If

    End Sub


End Class

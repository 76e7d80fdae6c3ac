' Applies one grip edit to a single entity of the active document's plan. The target point comes
' from a coordinate command and the operation from the form-level TipoGrips. The entity is fetched
' by index and then, depending on TipoGrips, has one vertex set, has its vertices shifted by the
' drag vector Coordinate − P1Click, has an arc rebuilt through three points, has a direction or
' length reset, has an endpoint slid along its own line, or gets an offset copy appended. Every
' branch that writes geometry first writes an undo record through MemUndo. Edit records snapshot
' the entity before it changes, while most copy records store only the entity count taken before
' the copy is added. The caller sets TipoGrips, P1Click and, where used, P2Click and MemIdSub_i
' beforehand; after a parsed point, TipoGrips is cleared and the graphics regenerated.
Imports CubeDoc
Imports CubeDoc.Types
Imports System.Math
Imports System.IO
Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm

    ''' <summary>
    ''' StriCmd carries the target point, idx selects the entity in the plan list, and From3D
    ''' decides whether the drag's z component is applied in the translation branches. Some branches
    ''' that assign a point outright copy Coordinate.z whatever From3D is, and several branches
    ''' touch only x and y.
    ''' </summary>
    Private Sub ModificaByGrips(ByVal StriCmd As String, ByVal idx As Integer, ByVal From3D As Boolean)
        ' Plan entity collection of the active document, used for the index lookup, for the count
        ' stored in copy records and for appending copies.
        Dim EntCAD As CubeEntDisPianta = var_Global.getActiveDocument.GetEntDisPianta
        Dim CalcGeom1 As New CalcGeom
        Dim phi, dx, dy, DirezDiv, DirezCen, Rd, Angolo As Double
        ' Receives the circle centre in the arc branches and the foot of the perpendicular in the
        ' slide branches.
        Dim CoordG As co2d
        Dim Coordinate As co3d
        Dim Valido As Boolean
        Dim TipoQuota As Short
        Dim i, n, NumEnt As Integer
        Dim LunSeg As Double
        Dim altimetro As Double = 0
        Dim err As String = ""
        Dim Disegno As Disegno
        Dim cc As String = StriCmd
        ' EstraiCoordinate parses a copy of the command into Coordinate and the TipoQuota mode. On
        ' failure the method returns before any undo record is written or any entity is touched,
        ' and TipoGrips keeps its value because the reset at the end is skipped.
        Valido = EstraiCoordinate(cc, Coordinate, TipoQuota, altimetro, err)

        If Valido = False Then Exit Sub

        ' ControlloDirezione gets the drag origin P1Click and the parsed point only when TipoQuota
        ' is 0, and it runs before the entity is read or edited.
        If TipoQuota = 0 Then ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, Coordinate.x, Coordinate.y, Coordinate.z, 0)

        ' The entity is read once. The With block makes every unqualified .Vertex, .Num and .Flag
        ' refer to it, while the copy branches open a nested With on the new entity.
        Disegno = EntCAD.EntDisPiantaByIndex(idx)
        With Disegno
            ' TipoGrips picks the operation. A value matched by no Case changes nothing but still
            ' reaches the reset and redraw at the end.
            Select Case TipoGrips
                Case 1
                    ' Edit record layout: a Short kind code (5 here), then ThpFinCAD, then a
                    ' four-byte hole for the snapshot count, then whatever MemorizzaDatiUndoCAD
                    ' writes. Each record starts with ReindirFileUndo and ends with MemUndo.Close.
                    ReindirFileUndo()
                    MemUndo.Write(CType(5, Short))
                    MemUndo.Write(ThpFinCAD)
                    ' Skips the count slot; its four bytes match the Integer i written there
                    ' later.
                    MemUndo.Seek(4, SeekOrigin.Current)
                    i = 0
                    ' The snapshot is taken before any vertex changes, so the record holds the
                    ' pre-drag geometry. i starts at 0 and is the value later patched into the
                    ' slot.
                    MemorizzaDatiUndoCAD(i, Disegno, MemIdSel)
                    ' Vertex 1 takes the point outright, z included, even when From3D is False.
                    .Vertex(1).x = Coordinate.x
                    .Vertex(1).y = Coordinate.y
                    .Vertex(1).z = Coordinate.z

                    ' Back-patches the count at absolute offset 4. This lands on the reserved slot
                    ' only while the kind code and ThpFinCAD together take four bytes.
                    MemUndo.Seek(4, SeekOrigin.Begin)
                    MemUndo.Write(i)
                    ' Closing finishes the record; the vertex writes above went to the entity, not
                    ' to MemUndo.
                    MemUndo.Close()

                ' Same as case 1, but the second vertex takes the point.
                Case 2
                    ReindirFileUndo()
                    MemUndo.Write(CType(5, Short))
                    MemUndo.Write(ThpFinCAD)
                    MemUndo.Seek(4, SeekOrigin.Current)
                    i = 0
                    MemorizzaDatiUndoCAD(i, Disegno, MemIdSel)
                    .Vertex(2).x = Coordinate.x
                    .Vertex(2).y = Coordinate.y
                    .Vertex(2).z = Coordinate.z
                    MemUndo.Seek(4, SeekOrigin.Begin)
                    MemUndo.Write(i)
                    MemUndo.Close()

                Case 3
                    ReindirFileUndo()
                    MemUndo.Write(CType(5, Short))
                    MemUndo.Write(ThpFinCAD)
                    MemUndo.Seek(4, SeekOrigin.Current)
                    i = 0
                    MemorizzaDatiUndoCAD(i, Disegno, MemIdSel)
                    ' Both vertices shift by the same drag vector. For example, P1Click (10,5) and
                    ' Coordinate (13,9) move a vertex at (2,2) to (5,6).
                    .Vertex(1).x = .Vertex(1).x + Coordinate.x - P1Click.x
                    .Vertex(1).y = .Vertex(1).y + Coordinate.y - P1Click.y
                    ' z moves only for a 3D drag; otherwise the vertices keep their heights.
                    If From3D = True Then .Vertex(1).z = .Vertex(1).z + Coordinate.z - P1Click.z
                    .Vertex(2).x = .Vertex(2).x + Coordinate.x - P1Click.x
                    .Vertex(2).y = .Vertex(2).y + Coordinate.y - P1Click.y
                    If From3D = True Then .Vertex(2).z = .Vertex(2).z + Coordinate.z - P1Click.z
                    MemUndo.Seek(4, SeekOrigin.Begin)
                    MemUndo.Write(i)
                    MemUndo.Close()
                Case 4
                    ' Copy branch, run only for CAD_PIANTA or CAD_3D. Otherwise nothing is written
                    ' and control goes straight to the reset and redraw.
                    If ThpFinCAD = CAD_PIANTA Or ThpFinCAD = CAD_3D Then
                        NumEnt = EntCAD.GetCount
                        ReindirFileUndo()
                        MemUndo.Write(CType(4, Short))
                        MemUndo.Write(ThpFinCAD)
                        ' The count is taken and the record closed before AddNewEntityOfType, so
                        ' it holds the number of entities that existed before the copy. No
                        ' snapshot is written because the original is not changed.
                        MemUndo.Write(NumEnt)
                        MemUndo.Close()
                        NumEnt = NumEnt + 1
                        ' The new entity gets the source's Tipo and is filled by CreaCopiaEntCAD.
                        ' The drag vector is then applied to the new entity's own vertices, not to
                        ' Disegno.
                        Dim EntNuova As Disegno = EntCAD.AddNewEntityOfType(Disegno.Tipo)
                        CreaCopiaEntCAD(Disegno, EntNuova)
                        With EntNuova
                            .Vertex(1).x = .Vertex(1).x + Coordinate.x - P1Click.x
                            .Vertex(1).y = .Vertex(1).y + Coordinate.y - P1Click.y
                            If From3D = True Then .Vertex(1).z = .Vertex(1).z + Coordinate.z - P1Click.z
                            .Vertex(2).x = .Vertex(2).x + Coordinate.x - P1Click.x
                            .Vertex(2).y = .Vertex(2).y + Coordinate.y - P1Click.y
                            If From3D = True Then .Vertex(2).z = .Vertex(2).z + Coordinate.z - P1Click.z
                        End With
                    End If
                ' Shifts only vertex 1 by the drag vector; every other vertex stays where it was.
                Case 5, 8
                    ReindirFileUndo()
                    MemUndo.Write(CType(5, Short))
                    MemUndo.Write(ThpFinCAD)
                    MemUndo.Seek(4, SeekOrigin.Current)
                    i = 0
                    MemorizzaDatiUndoCAD(i, Disegno, MemIdSel)
                    .Vertex(1).x = .Vertex(1).x + Coordinate.x - P1Click.x
                    .Vertex(1).y = .Vertex(1).y + Coordinate.y - P1Click.y
                    If From3D = True Then .Vertex(1).z = .Vertex(1).z + Coordinate.z - P1Click.z
                    MemUndo.Seek(4, SeekOrigin.Begin)
                    MemUndo.Write(i)
                    MemUndo.Close()
                Case 6, 9
                    ' This copy branch accepts only ThpFinCAD = CAD_PIANTA, unlike cases 4, 15, 30, 37, 41
                    ' and 47, which also accept 3.
                    If ThpFinCAD = CAD_PIANTA Then
                        NumEnt = EntCAD.GetCount
                        ReindirFileUndo()
                        MemUndo.Write(CType(4, Short))
                        MemUndo.Write(ThpFinCAD)
                        MemUndo.Write(NumEnt)
                        MemUndo.Close()
                        NumEnt = NumEnt + 1

                        ' The copy gets only vertex 1 shifted, matching the edit made by cases 5
                        ' and 8.
                        Dim EntNuova As Disegno = EntCAD.AddNewEntityOfType(Disegno.Tipo)
                        CreaCopiaEntCAD(Disegno, EntNuova)
                        With EntNuova
                            .Vertex(1).x = .Vertex(1).x + Coordinate.x - P1Click.x
                            .Vertex(1).y = .Vertex(1).y + Coordinate.y - P1Click.y
                            If From3D = True Then .Vertex(1).z = .Vertex(1).z + Coordinate.z - P1Click.z
                        End With
                    End If
                Case 7
                    ReindirFileUndo()

                    MemUndo.Write(CType(5, Short))
                    MemUndo.Write(ThpFinCAD)
                    MemUndo.Seek(4, SeekOrigin.Current)
                    i = 0
                    MemorizzaDatiUndoCAD(i, Disegno, MemIdSel)
                    ' LunSeg starts as the squared XY distance from P1Click to the point. For
                    ' example, P1Click (0,0) and Coordinate (3,4) give 25.
                    LunSeg = ((P1Click.x - Coordinate.x) * (P1Click.x - Coordinate.x) + (P1Click.y - Coordinate.y) * (P1Click.y - Coordinate.y))
                    ' Its root (5 in that example) becomes Vertex(2).x; z and the other vertices
                    ' are left as they were.
                    .Vertex(2).x = Sqrt(LunSeg)
                    MemUndo.Seek(4, SeekOrigin.Begin)
                    MemUndo.Write(i)
                    MemUndo.Close()

                Case 10
                    ReindirFileUndo()
                    MemUndo.Write(CType(5, Short))
                    MemUndo.Write(ThpFinCAD)
                    MemUndo.Seek(4, SeekOrigin.Current)
                    i = 0
                    MemorizzaDatiUndoCAD(i, Disegno, MemIdSel)
                    ' Fits a circle through Coordinate, P2Click and P1Click, in that order,
                    ' returning centre CoordG and radius Rd. The new point takes the first
                    ' position.
                    CerchioPer3Pti(Coordinate.x, Coordinate.y, P2Click.x, P2Click.y, P1Click.x, P1Click.y, CoordG.x, CoordG.y, Rd)
                    ' When Rd is not positive no vertex changes, yet the snapshot record is still
                    ' completed and closed below.
                    If Rd > 0 Then
                        dx = Coordinate.x - CoordG.x : dy = Coordinate.y - CoordG.y
                        ' DirezCen is the direction from the centre to the first point, converted
                        ' by AzimutToDirez. DirezDiv below is the converted direction to the last
                        ' point.
                        Azimut(dx, dy, DirezCen) : AzimutToDirez(DirezCen)
                        dx = P1Click.x - CoordG.x : dy = P1Click.y - CoordG.y
                        Azimut(dx, dy, DirezDiv) : AzimutToDirez(DirezDiv)
                        ' The sweep is end direction minus start direction, wrapped into [0, 2π).
                        ' For example, start 5.5 and end 0.5 give −5.0, which becomes 2π − 5.0 ≈
                        ' 1.28.
                        Angolo = DirezDiv - DirezCen
                        If Angolo < 0 Then Angolo = (2 * PI) + Angolo
                        ' Arc layout: Vertex(1) holds the centre with the new point's z,
                        ' Vertex(2).x the radius, Vertex(2).y the start direction and Vertex(2).z
                        ' the sweep.
                        .Vertex(1).x = CoordG.x
                        .Vertex(1).y = CoordG.y
                        .Vertex(1).z = Coordinate.z
                        .Vertex(2).x = Rd
                        .Vertex(2).y = DirezCen
                        .Vertex(2).z = Angolo
                    End If
                    MemUndo.Seek(4, SeekOrigin.Begin)
                    MemUndo.Write(i)
                    MemUndo.Close()


                Case 11
                    ReindirFileUndo()
                    MemUndo.Write(CType(5, Short))
                    MemUndo.Write(ThpFinCAD)
                    MemUndo.Seek(4, SeekOrigin.Current)
                    i = 0
                    MemorizzaDatiUndoCAD(i, Disegno, MemIdSel)
                    ' Same fit with the new point in the last position. P1Click stays the start
                    ' and the sweep now runs to Coordinate.
                    CerchioPer3Pti(P1Click.x, P1Click.y, P2Click.x, P2Click.y, Coordinate.x, Coordinate.y, CoordG.x, CoordG.y, Rd)
                    If Rd > 0 Then
                        dx = P1Click.x - CoordG.x : dy = P1Click.y - CoordG.y
                        Azimut(dx, dy, DirezCen) : AzimutToDirez(DirezCen)
                        dx = Coordinate.x - CoordG.x : dy = Coordinate.y - CoordG.y
                        Azimut(dx, dy, DirezDiv) : AzimutToDirez(DirezDiv)
                        Angolo = DirezDiv - DirezCen
                        If Angolo < 0 Then Angolo = (2 * PI) + Angolo
                        .Vertex(1).x = CoordG.x
                        .Vertex(1).y = CoordG.y
                        .Vertex(1).z = Coordinate.z
                        .Vertex(2).x = Rd
                        .Vertex(2).y = DirezCen
                        .Vertex(2).z = Angolo
                    End If
                    MemUndo.Seek(4, SeekOrigin.Begin)
                    MemUndo.Write(i)
                    MemUndo.Close()

                Case 12
                    ReindirFileUndo()
                    MemUndo.Write(CType(5, Short))
                    MemUndo.Write(ThpFinCAD)
                    MemUndo.Seek(4, SeekOrigin.Current)
                    i = 0
                    MemorizzaDatiUndoCAD(i, Disegno, MemIdSel)
                    ' Here the new point is the middle one. Start and end stay at P1Click and
                    ' P2Click, so only the centre, radius and directions change.
                    CerchioPer3Pti(P1Click.x, P1Click.y, Coordinate.x, Coordinate.y, P2Click.x, P2Click.y, CoordG.x, CoordG.y, Rd)
                    If Rd > 0 Then
                        dx = P1Click.x - CoordG.x : dy = P1Click.y - CoordG.y
                        Azimut(dx, dy, DirezCen) : AzimutToDirez(DirezCen)
                        dx = P2Click.x - CoordG.x : dy = P2Click.y - CoordG.y
                        Azimut(dx, dy, DirezDiv) : AzimutToDirez(DirezDiv)
                        Angolo = DirezDiv - DirezCen
                        If Angolo < 0 Then Angolo = (2 * PI) + Angolo
                        .Vertex(1).x = CoordG.x
                        .Vertex(1).y = CoordG.y
                        .Vertex(1).z = Coordinate.z
                        .Vertex(2).x = Rd
                        .Vertex(2).y = DirezCen
                        .Vertex(2).z = Angolo
                    End If
                    MemUndo.Seek(4, SeekOrigin.Begin)
                    MemUndo.Write(i)
                    MemUndo.Close()
                Case 13

                    ReindirFileUndo()
                    MemUndo.Write(CType(5, Short))
                    MemUndo.Write(ThpFinCAD)
                    MemUndo.Seek(4, SeekOrigin.Current)
                    i = 0
                    MemorizzaDatiUndoCAD(i, Disegno, MemIdSel)
                    ' With Flag 1, vertex 1 and vertex .Num are kept equal: moving either one
                    ' writes the same point into the other.
                    If .Flag = 1 Then
                        Select Case MemIdSub_i
                            Case 1
                                .Vertex(MemIdSub_i).x = Coordinate.x
                                .Vertex(MemIdSub_i).y = Coordinate.y
                                .Vertex(MemIdSub_i).z = Coordinate.z
                                .Vertex(.Num).x = Coordinate.x
                                .Vertex(.Num).y = Coordinate.y
                                .Vertex(.Num).z = Coordinate.z
                            ' Case 1 is tested first, so when MemIdSub_i is 1 this arm is not
                            ' reached even if .Num is also 1.
                            Case .Num
                                .Vertex(MemIdSub_i).x = Coordinate.x
                                .Vertex(MemIdSub_i).y = Coordinate.y
                                .Vertex(MemIdSub_i).z = Coordinate.z
                                .Vertex(1).x = Coordinate.x
                                .Vertex(1).y = Coordinate.y
                                .Vertex(1).z = Coordinate.z
                            Case Else
                                .Vertex(MemIdSub_i).x = Coordinate.x
                                .Vertex(MemIdSub_i).y = Coordinate.y
                                .Vertex(MemIdSub_i).z = Coordinate.z
                        End Select
                    Else
                        ' With any other Flag, only the picked vertex moves.
                        .Vertex(MemIdSub_i).x = Coordinate.x
                        .Vertex(MemIdSub_i).y = Coordinate.y
                        .Vertex(MemIdSub_i).z = Coordinate.z
                    End If

                    MemUndo.Seek(4, SeekOrigin.Begin)
                    MemUndo.Write(i)
                    MemUndo.Close()

                Case 14
                    ReindirFileUndo()
                    MemUndo.Write(CType(5, Short))
                    MemUndo.Write(ThpFinCAD)
                    MemUndo.Seek(4, SeekOrigin.Current)
                    i = 0
                    MemorizzaDatiUndoCAD(i, Disegno, MemIdSel)
                    ' Vertices 1 to .Num shift by the drag vector; index 0 is not touched.
                    For n = 1 To .Num
                        .Vertex(n).x = .Vertex(n).x + Coordinate.x - P1Click.x
                        .Vertex(n).y = .Vertex(n).y + Coordinate.y - P1Click.y
                        If From3D = True Then .Vertex(n).z = .Vertex(n).z + Coordinate.z - P1Click.z
                    Next
                    MemUndo.Seek(4, SeekOrigin.Begin)
                    MemUndo.Write(i)
                    MemUndo.Close()
                Case 15
                    If ThpFinCAD = CAD_PIANTA Or ThpFinCAD = CAD_3D Then
                        NumEnt = EntCAD.GetCount
                        ReindirFileUndo()
                        MemUndo.Write(CType(4, Short))
                        MemUndo.Write(ThpFinCAD)
                        MemUndo.Write(NumEnt)
                        MemUndo.Close()
                        NumEnt = NumEnt + 1

                        Dim EntNuova As Disegno = EntCAD.AddNewEntityOfType(Disegno.Tipo)
                        CreaCopiaEntCAD(Disegno, EntNuova)
                        With EntNuova
                            For n = 1 To .Num
                                ' The offsets are read from the source Disegno, while the loop
                                ' bound .Num is the copy's.
                                .Vertex(n).x = Disegno.Vertex(n).x + Coordinate.x - P1Click.x
                                .Vertex(n).y = Disegno.Vertex(n).y + Coordinate.y - P1Click.y
                                If From3D = True Then .Vertex(n).z = Disegno.Vertex(n).z + Coordinate.z - P1Click.z
                            Next
                        End With

                    End If
                Case 16
                    ReindirFileUndo()
                    MemUndo.Write(CType(5, Short))
                    MemUndo.Write(ThpFinCAD)
                    MemUndo.Seek(4, SeekOrigin.Current)
                    i = 0
                    MemorizzaDatiUndoCAD(i, Disegno, MemIdSel)
                    ' Only x and y of vertex 1 move, even when From3D is True.
                    .Vertex(1).x = .Vertex(1).x + Coordinate.x - P1Click.x
                    .Vertex(1).y = .Vertex(1).y + Coordinate.y - P1Click.y
                    MemUndo.Seek(4, SeekOrigin.Begin)
                    MemUndo.Write(i)
                    MemUndo.Close()
                Case 17
                    ' Plan-only copy that shifts vertex 1 in x and y.
                    If ThpFinCAD = CAD_PIANTA Then
                        NumEnt = EntCAD.GetCount
                        ReindirFileUndo()
                        MemUndo.Write(CType(4, Short))
                        MemUndo.Write(ThpFinCAD)
                        MemUndo.Write(NumEnt)
                        MemUndo.Close()
                        NumEnt = NumEnt + 1
                        Dim EntNuova As Disegno = EntCAD.AddNewEntityOfType(Disegno.Tipo)
                        CreaCopiaEntCAD(Disegno, EntNuova)
                        With EntNuova
                            .Vertex(1).x = .Vertex(1).x + Coordinate.x - P1Click.x
                            .Vertex(1).y = .Vertex(1).y + Coordinate.y - P1Click.y
                        End With
                    End If
                Case 31
                    ReindirFileUndo()
                    MemUndo.Write(CType(5, Short))
                    MemUndo.Write(ThpFinCAD)
                    MemUndo.Seek(4, SeekOrigin.Current)
                    i = 0
                    MemorizzaDatiUndoCAD(i, Disegno, MemIdSel)
                    ' phi is the direction from vertex 1 to the point, and only Vertex(2).y takes
                    ' it. The position and the other stored values stay.
                    dx = Coordinate.x - .Vertex(1).x : dy = Coordinate.y - .Vertex(1).y
                    Azimut(dx, dy, phi) : AzimutToDirez(phi)
                    .Vertex(2).y = phi

                    MemUndo.Seek(4, SeekOrigin.Begin)
                    MemUndo.Write(i)
                    MemUndo.Close()
                Case 18
                    ReindirFileUndo()
                    MemUndo.Write(CType(5, Short))
                    MemUndo.Write(ThpFinCAD)
                    MemUndo.Seek(4, SeekOrigin.Current)
                    i = 0
                    MemorizzaDatiUndoCAD(i, Disegno, MemIdSel)
                    ' Moves the picked vertex in x and y only; its z is kept.
                    .Vertex(MemIdSub_i).x = Coordinate.x
                    .Vertex(MemIdSub_i).y = Coordinate.y
                    MemUndo.Seek(4, SeekOrigin.Begin)
                    MemUndo.Write(i)
                    MemUndo.Close()
                    ' GeneraCampitura runs after the undo record is closed, on the entity at idx,
                    ' which already holds the moved vertex.
                    GeneraCampitura(idx)
                Case 19
                    ReindirFileUndo()
                    MemUndo.Write(CType(5, Short))
                    MemUndo.Write(ThpFinCAD)
                    MemUndo.Seek(4, SeekOrigin.Current)
                    i = 0
                    MemorizzaDatiUndoCAD(i, Disegno, MemIdSel)
                    ' Whole-outline drag; GeneraCampitura then works on the shifted vertices.
                    For n = 1 To .Num
                        .Vertex(n).x = .Vertex(n).x + Coordinate.x - P1Click.x
                        .Vertex(n).y = .Vertex(n).y + Coordinate.y - P1Click.y
                        If From3D = True Then .Vertex(n).z = .Vertex(n).z + Coordinate.z - P1Click.z
                    Next
                    MemUndo.Seek(4, SeekOrigin.Begin)
                    MemUndo.Write(i)
                    MemUndo.Close()
                    GeneraCampitura(idx)
                Case 20
                    ' Plan-only copy with every vertex shifted.
                    If ThpFinCAD = CAD_PIANTA Then
                        NumEnt = EntCAD.GetCount
                        ReindirFileUndo()
                        MemUndo.Write(CType(4, Short))
                        MemUndo.Write(ThpFinCAD)
                        MemUndo.Write(NumEnt)
                        MemUndo.Close()
                        NumEnt = NumEnt + 1
                        Dim EntNuova As Disegno = EntCAD.AddNewEntityOfType(Disegno.Tipo)
                        CreaCopiaEntCAD(Disegno, EntNuova)
                        With EntNuova
                            ' This loop runs to the array's upper bound rather than .Num, so every
                            ' slot from 1 up is shifted.
                            For n = 1 To .Vertex.GetUpperBound(0)
                                .Vertex(n).x = Disegno.Vertex(n).x + Coordinate.x - P1Click.x
                                .Vertex(n).y = Disegno.Vertex(n).y + Coordinate.y - P1Click.y
                                If From3D = True Then .Vertex(n).z = Disegno.Vertex(n).z + Coordinate.z - P1Click.z
                            Next
                        End With
                    End If
                Case 21
                    ReindirFileUndo()
                    MemUndo.Write(CType(5, Short))
                    MemUndo.Write(ThpFinCAD)
                    MemUndo.Seek(4, SeekOrigin.Current)
                    i = 0
                    MemorizzaDatiUndoCAD(i, Disegno, MemIdSel)
                    ' Sets vertex 1 in x and y; its z stays.
                    .Vertex(1).x = Coordinate.x
                    .Vertex(1).y = Coordinate.y
                    MemUndo.Seek(4, SeekOrigin.Begin)
                    MemUndo.Write(i)
                    MemUndo.Close()
                Case 22
                    If ThpFinCAD = CAD_PIANTA Then
                        NumEnt = EntCAD.GetCount
                        ReindirFileUndo()
                        MemUndo.Write(CType(4, Short))
                        MemUndo.Write(ThpFinCAD)
                        MemUndo.Write(NumEnt)
                        MemUndo.Close()
                        NumEnt = NumEnt + 1
                        Dim EntNuova As Disegno = EntCAD.AddNewEntityOfType(Disegno.Tipo)
                        CreaCopiaEntCAD(Disegno, EntNuova)
                        With EntNuova
                            .Vertex(1).x = .Vertex(1).x + Coordinate.x - P1Click.x
                            .Vertex(1).y = .Vertex(1).y + Coordinate.y - P1Click.y
                            If From3D = True Then .Vertex(1).z = .Vertex(1).z + Coordinate.z - P1Click.z
                        End With
                    End If
                Case 23
                    ReindirFileUndo()
                    ' Kind code 26 replaces 5 for this record; the rest of the layout and the
                    ' back-patch are the same.
                    MemUndo.Write(CType(26, Short))
                    MemUndo.Write(ThpFinCAD)
                    MemUndo.Seek(4, SeekOrigin.Current)
                    i = 0
                    MemorizzaDatiUndoCAD(i, Disegno, MemIdSel)
                    .Vertex(1).x = Coordinate.x
                    .Vertex(1).y = Coordinate.y

                    MemUndo.Seek(4, SeekOrigin.Begin)
                    MemUndo.Write(i)
                    MemUndo.Close()
                    ' The edited entity is passed to CostruisciQuotatura only after its undo
                    ' record is complete.
                    CostruisciQuotatura(Disegno)
                Case 24
                    ReindirFileUndo()
                    MemUndo.Write(CType(26, Short))
                    MemUndo.Write(ThpFinCAD)
                    MemUndo.Seek(4, SeekOrigin.Current)
                    i = 0
                    MemorizzaDatiUndoCAD(i, Disegno, MemIdSel)
                    .Vertex(1).x = Coordinate.x
                    .Vertex(1).y = Coordinate.y

                    MemUndo.Seek(4, SeekOrigin.Begin)
                    MemUndo.Write(i)
                    MemUndo.Close()
                    CostruisciQuotatura(Disegno)
                Case 25
                    ReindirFileUndo()
                    MemUndo.Write(CType(26, Short))
                    MemUndo.Write(ThpFinCAD)
                    MemUndo.Seek(4, SeekOrigin.Current)
                    i = 0
                    MemorizzaDatiUndoCAD(i, Disegno, MemIdSel)
                    ' Same record as case 23, but vertex 7 takes the point.
                    .Vertex(7).x = Coordinate.x
                    .Vertex(7).y = Coordinate.y

                    MemUndo.Seek(4, SeekOrigin.Begin)
                    MemUndo.Write(i)
                    MemUndo.Close()
                    CostruisciQuotatura(Disegno)
                Case 26
                    ReindirFileUndo()
                    MemUndo.Write(CType(26, Short))
                    MemUndo.Write(ThpFinCAD)
                    MemUndo.Seek(4, SeekOrigin.Current)
                    i = 0
                    MemorizzaDatiUndoCAD(i, Disegno, MemIdSel)
                    ' Same again for vertex 8.
                    .Vertex(8).x = Coordinate.x
                    .Vertex(8).y = Coordinate.y

                    MemUndo.Seek(4, SeekOrigin.Begin)
                    MemUndo.Write(i)
                    MemUndo.Close()
                    CostruisciQuotatura(Disegno)
                Case 27
                    ReindirFileUndo()
                    MemUndo.Write(CType(26, Short))
                    MemUndo.Write(ThpFinCAD)
                    MemUndo.Seek(4, SeekOrigin.Current)
                    i = 0
                    MemorizzaDatiUndoCAD(i, Disegno, MemIdSel)
                    ' Vertex 9 takes the point; this case does not call CostruisciQuotatura
                    ' afterwards.
                    .Vertex(9).x = Coordinate.x
                    .Vertex(9).y = Coordinate.y

                    MemUndo.Seek(4, SeekOrigin.Begin)
                    MemUndo.Write(i)
                    MemUndo.Close()

                Case 28
                    ReindirFileUndo()
                    MemUndo.Write(CType(5, Short))
                    MemUndo.Write(ThpFinCAD)
                    MemUndo.Seek(4, SeekOrigin.Current)
                    i = 0
                    MemorizzaDatiUndoCAD(i, Disegno, MemIdSel)
                    .Vertex(MemIdSub_i).x = Coordinate.x
                    .Vertex(MemIdSub_i).y = Coordinate.y
                    .Vertex(MemIdSub_i).z = Coordinate.z
                    ' Faccia3DInSensoOrario runs after the move, so it sees the new point, and
                    ' before the count is patched.
                    Faccia3DInSensoOrario(Disegno)
                    MemUndo.Seek(4, SeekOrigin.Begin)
                    MemUndo.Write(i)
                    MemUndo.Close()

                Case 29
                    ReindirFileUndo()
                    MemUndo.Write(CType(5, Short))
                    MemUndo.Write(ThpFinCAD)
                    MemUndo.Seek(4, SeekOrigin.Current)
                    i = 0
                    MemorizzaDatiUndoCAD(i, Disegno, MemIdSel)
                    ' A fixed three vertices shift, whatever .Num holds.
                    For n = 1 To 3
                        .Vertex(n).x = .Vertex(n).x + Coordinate.x - P1Click.x
                        .Vertex(n).y = .Vertex(n).y + Coordinate.y - P1Click.y
                        If From3D = True Then .Vertex(n).z = .Vertex(n).z + Coordinate.z - P1Click.z
                    Next
                    MemUndo.Seek(4, SeekOrigin.Begin)
                    MemUndo.Write(i)
                    MemUndo.Close()
                Case 30
                    If ThpFinCAD = CAD_PIANTA Or ThpFinCAD = CAD_3D Then
                        NumEnt = EntCAD.GetCount
                        ReindirFileUndo()
                        MemUndo.Write(CType(4, Short))
                        MemUndo.Write(ThpFinCAD)
                        MemUndo.Write(NumEnt)
                        MemUndo.Close()
                        NumEnt = NumEnt + 1

                        Dim EntNuova As Disegno = EntCAD.AddNewEntityOfType(Disegno.Tipo)
                        CreaCopiaEntCAD(Disegno, EntNuova)
                        With EntNuova
                            ' Same array-bound loop as case 20, but this copy is also allowed in
                            ' CAD_3D.
                            For n = 1 To .Vertex.GetUpperBound(0)
                                .Vertex(n).x = Disegno.Vertex(n).x + Coordinate.x - P1Click.x
                                .Vertex(n).y = Disegno.Vertex(n).y + Coordinate.y - P1Click.y
                                If From3D = True Then .Vertex(n).z = Disegno.Vertex(n).z + Coordinate.z - P1Click.z
                            Next
                        End With
                    End If

                Case 32
                    ReindirFileUndo()
                    MemUndo.Write(CType(5, Short))
                    MemUndo.Write(ThpFinCAD)
                    MemUndo.Seek(4, SeekOrigin.Current)
                    i = 0
                    MemorizzaDatiUndoCAD(i, Disegno, MemIdSel)
                    ' Same closed-outline rule as case 13, but z is left unchanged.
                    If .Flag = 1 Then
                        Select Case MemIdSub_i
                            Case 1
                                .Vertex(MemIdSub_i).x = Coordinate.x
                                .Vertex(MemIdSub_i).y = Coordinate.y
                                .Vertex(.Num).x = Coordinate.x
                                .Vertex(.Num).y = Coordinate.y

                            Case .Num
                                .Vertex(MemIdSub_i).x = Coordinate.x
                                .Vertex(MemIdSub_i).y = Coordinate.y
                                .Vertex(1).x = Coordinate.x
                                .Vertex(1).y = Coordinate.y

                            Case Else
                                .Vertex(MemIdSub_i).x = Coordinate.x
                                .Vertex(MemIdSub_i).y = Coordinate.y
                        End Select
                    Else
                        .Vertex(MemIdSub_i).x = Coordinate.x
                        .Vertex(MemIdSub_i).y = Coordinate.y
                    End If
                    MemUndo.Seek(4, SeekOrigin.Begin)
                    MemUndo.Write(i)
                    MemUndo.Close()
                Case 33
                    ReindirFileUndo()
                    MemUndo.Write(CType(5, Short))
                    MemUndo.Write(ThpFinCAD)
                    MemUndo.Seek(4, SeekOrigin.Current)
                    i = 0
                    MemorizzaDatiUndoCAD(i, Disegno, MemIdSel)
                    ' Translates vertices 1 to .Num; z only for a 3D drag.
                    For n = 1 To .Num
                        .Vertex(n).x = .Vertex(n).x + Coordinate.x - P1Click.x
                        .Vertex(n).y = .Vertex(n).y + Coordinate.y - P1Click.y
                        If From3D = True Then .Vertex(n).z = .Vertex(n).z + Coordinate.z - P1Click.z
                    Next
                    MemUndo.Seek(4, SeekOrigin.Begin)
                    MemUndo.Write(i)
                    MemUndo.Close()
                Case 34
                    ReindirFileUndo()
                    MemUndo.Write(CType(5, Short))
                    MemUndo.Write(ThpFinCAD)
                    MemUndo.Seek(4, SeekOrigin.Current)
                    i = 0
                    MemorizzaDatiUndoCAD(i, Disegno, MemIdSel)
                    ' Vertex 1 takes the point outright, z included.
                    .Vertex(1).x = Coordinate.x
                    .Vertex(1).y = Coordinate.y
                    .Vertex(1).z = Coordinate.z

                    MemUndo.Seek(4, SeekOrigin.Begin)
                    MemUndo.Write(i)
                    MemUndo.Close()

                Case 35
                    ReindirFileUndo()
                    MemUndo.Write(CType(5, Short))
                    MemUndo.Write(ThpFinCAD)
                    MemUndo.Seek(4, SeekOrigin.Current)
                    i = 0
                    MemorizzaDatiUndoCAD(i, Disegno, MemIdSel)
                    ' Vertex 2 takes the point outright, z included.
                    .Vertex(2).x = Coordinate.x
                    .Vertex(2).y = Coordinate.y
                    .Vertex(2).z = Coordinate.z

                    MemUndo.Seek(4, SeekOrigin.Begin)
                    MemUndo.Write(i)
                    MemUndo.Close()
                Case 36
                    ReindirFileUndo()
                    MemUndo.Write(CType(5, Short))
                    MemUndo.Write(ThpFinCAD)
                    MemUndo.Seek(4, SeekOrigin.Current)
                    i = 0
                    MemorizzaDatiUndoCAD(i, Disegno, MemIdSel)
                    ' Both vertices shift by the drag vector, as in case 3.
                    .Vertex(1).x = .Vertex(1).x + Coordinate.x - P1Click.x
                    .Vertex(1).y = .Vertex(1).y + Coordinate.y - P1Click.y
                    If From3D = True Then .Vertex(1).z = .Vertex(1).z + Coordinate.z - P1Click.z

                    .Vertex(2).x = .Vertex(2).x + Coordinate.x - P1Click.x
                    .Vertex(2).y = .Vertex(2).y + Coordinate.y - P1Click.y
                    If From3D = True Then .Vertex(2).z = .Vertex(2).z + Coordinate.z - P1Click.z
                    MemUndo.Seek(4, SeekOrigin.Begin)
                    MemUndo.Write(i)
                    MemUndo.Close()
                Case 37
                    ' Copy with both vertices shifted, for plan or 3D.
                    If ThpFinCAD = CAD_PIANTA Or ThpFinCAD = CAD_3D Then
                        NumEnt = EntCAD.GetCount
                        ReindirFileUndo()
                        MemUndo.Write(CType(4, Short))
                        MemUndo.Write(ThpFinCAD)
                        MemUndo.Write(NumEnt)
                        MemUndo.Close()
                        NumEnt = NumEnt + 1
                        Dim EntNuova As Disegno = EntCAD.AddNewEntityOfType(Disegno.Tipo)
                        CreaCopiaEntCAD(Disegno, EntNuova)
                        With EntNuova
                            .Vertex(1).x = .Vertex(1).x + Coordinate.x - P1Click.x
                            .Vertex(1).y = .Vertex(1).y + Coordinate.y - P1Click.y
                            If From3D = True Then .Vertex(1).z = .Vertex(1).z + Coordinate.z - P1Click.z

                            .Vertex(2).x = .Vertex(2).x + Coordinate.x - P1Click.x
                            .Vertex(2).y = .Vertex(2).y + Coordinate.y - P1Click.y
                            If From3D = True Then .Vertex(2).z = .Vertex(2).z + Coordinate.z - P1Click.z
                        End With
                    End If
                Case 38
                    ' phi is the bearing of the segment from vertex 1 to vertex 2. It is taken
                    ' before the snapshot and is not passed through AzimutToDirez.
                    dx = .Vertex(2).x - .Vertex(1).x : dy = .Vertex(2).y - .Vertex(1).y
                    Azimut(dx, dy, phi)
                    ReindirFileUndo()
                    MemUndo.Write(CType(5, Short))
                    MemUndo.Write(ThpFinCAD)
                    MemUndo.Seek(4, SeekOrigin.Current)
                    i = 0
                    MemorizzaDatiUndoCAD(i, Disegno, MemIdSel)
                    ' For phi in [0, π), Vertex(0) moves with the drag; otherwise it moves against
                    ' it. For example, a drag of (+2, +1) adds (2, 1) in the first case and
                    ' subtracts it in the second.
                    If phi >= 0 And phi < PI Then
                        .Vertex(0).x = .Vertex(0).x + Coordinate.x - P1Click.x
                        .Vertex(0).y = .Vertex(0).y + Coordinate.y - P1Click.y
                    Else
                        .Vertex(0).x = .Vertex(0).x - Coordinate.x + P1Click.x
                        .Vertex(0).y = .Vertex(0).y - Coordinate.y + P1Click.y
                    End If
                    MemUndo.Seek(4, SeekOrigin.Begin)
                    MemUndo.Write(i)
                    MemUndo.Close()
                Case 39
                    ReindirFileUndo()
                    MemUndo.Write(CType(5, Short))
                    MemUndo.Write(ThpFinCAD)
                    MemUndo.Seek(4, SeekOrigin.Current)
                    i = 0
                    MemorizzaDatiUndoCAD(i, Disegno, MemIdSel)
                    ' The picked vertex takes the point outright, z included.
                    .Vertex(MemIdSub_i).x = Coordinate.x
                    .Vertex(MemIdSub_i).y = Coordinate.y
                    .Vertex(MemIdSub_i).z = Coordinate.z
                    MemUndo.Seek(4, SeekOrigin.Begin)
                    MemUndo.Write(i)
                    MemUndo.Close()
                Case 40
                    ReindirFileUndo()
                    MemUndo.Write(CType(5, Short))
                    MemUndo.Write(ThpFinCAD)
                    MemUndo.Seek(4, SeekOrigin.Current)
                    i = 0
                    MemorizzaDatiUndoCAD(i, Disegno, MemIdSel)
                    ' Translates vertices 1 to .Num; z only for a 3D drag.
                    For n = 1 To .Num
                        .Vertex(n).x = .Vertex(n).x + Coordinate.x - P1Click.x
                        .Vertex(n).y = .Vertex(n).y + Coordinate.y - P1Click.y
                        If From3D = True Then .Vertex(n).z = .Vertex(n).z + Coordinate.z - P1Click.z
                    Next
                    MemUndo.Seek(4, SeekOrigin.Begin)
                    MemUndo.Write(i)
                    MemUndo.Close()

                Case 41

                    If ThpFinCAD = CAD_PIANTA Or ThpFinCAD = CAD_3D Then
                        NumEnt = EntCAD.GetCount
                        ReindirFileUndo()
                        MemUndo.Write(CType(4, Short))
                        MemUndo.Write(ThpFinCAD)
                        MemUndo.Write(NumEnt)
                        MemUndo.Close()
                        NumEnt = NumEnt + 1

                        Dim EntNuova As Disegno = EntCAD.AddNewEntityOfType(Disegno.Tipo)
                        CreaCopiaEntCAD(Disegno, EntNuova)
                        With EntNuova
                            ' Copy whose .Num vertices are offset from the source's, for plan or
                            ' 3D.
                            For n = 1 To .Num
                                .Vertex(n).x = Disegno.Vertex(n).x + Coordinate.x - P1Click.x
                                .Vertex(n).y = Disegno.Vertex(n).y + Coordinate.y - P1Click.y
                                If From3D = True Then .Vertex(n).z = Disegno.Vertex(n).z + Coordinate.z - P1Click.z
                            Next
                        End With
                    End If
                Case 42
                    ' Same rule as case 38, but the bearing is that of the last segment, from
                    ' vertex .Num − 1 to vertex .Num.
                    dx = .Vertex(.Num).x - .Vertex(.Num - 1).x : dy = .Vertex(.Num).y - .Vertex(.Num - 1).y
                    Azimut(dx, dy, phi)
                    ReindirFileUndo()
                    MemUndo.Write(CType(5, Short))
                    MemUndo.Write(ThpFinCAD)
                    MemUndo.Seek(4, SeekOrigin.Current)
                    i = 0
                    MemorizzaDatiUndoCAD(i, Disegno, MemIdSel)
                    If phi >= 0 And phi < PI Then
                        .Vertex(0).x = .Vertex(0).x + Coordinate.x - P1Click.x
                        .Vertex(0).y = .Vertex(0).y + Coordinate.y - P1Click.y
                    Else
                        .Vertex(0).x = .Vertex(0).x - Coordinate.x + P1Click.x
                        .Vertex(0).y = .Vertex(0).y - Coordinate.y + P1Click.y
                    End If
                    MemUndo.Seek(4, SeekOrigin.Begin)
                    MemUndo.Write(i)
                    MemUndo.Close()

                Case 43
                    ReindirFileUndo()
                    MemUndo.Write(CType(5, Short))
                    MemUndo.Write(ThpFinCAD)
                    MemUndo.Seek(4, SeekOrigin.Current)
                    i = 0
                    MemorizzaDatiUndoCAD(i, Disegno, MemIdSel)
                    ' Seven fixed vertices shift, x and y only.
                    For n = 1 To 7
                        .Vertex(n).x = .Vertex(n).x + Coordinate.x - P1Click.x
                        .Vertex(n).y = .Vertex(n).y + Coordinate.y - P1Click.y
                    Next
                    MemUndo.Seek(4, SeekOrigin.Begin)
                    MemUndo.Write(i)
                    MemUndo.Close()
                Case 44
                    ReindirFileUndo()
                    MemUndo.Write(CType(5, Short))
                    MemUndo.Write(ThpFinCAD)
                    MemUndo.Seek(4, SeekOrigin.Current)
                    i = 0
                    MemorizzaDatiUndoCAD(i, Disegno, MemIdSel)
                    ' Only vertex 7 shifts, in x and y.
                    .Vertex(7).x = .Vertex(7).x + Coordinate.x - P1Click.x
                    .Vertex(7).y = .Vertex(7).y + Coordinate.y - P1Click.y

                    MemUndo.Seek(4, SeekOrigin.Begin)
                    MemUndo.Write(i)
                    MemUndo.Close()

                Case 45
                    ReindirFileUndo()
                    MemUndo.Write(CType(5, Short))
                    MemUndo.Write(ThpFinCAD)
                    MemUndo.Seek(4, SeekOrigin.Current)
                    i = 0
                    MemorizzaDatiUndoCAD(i, Disegno, MemIdSel)

                    ' Unlike the count-only copy branches, this one snapshots the original as a
                    ' kind 5 record. It then has CreaCopiaEntCAD fill a new entity before the
                    ' original's picked vertex is moved.
                    NumEnt = EntCAD.GetCount + 1

                    Dim EntNuova As Disegno = EntCAD.AddNewEntityOfType(Disegno.Tipo)
                    CreaCopiaEntCAD(Disegno, EntNuova)
                    .Vertex(MemIdSub_i).x = Coordinate.x
                    .Vertex(MemIdSub_i).y = Coordinate.y
                    .Vertex(MemIdSub_i).z = Coordinate.z

                    MemUndo.Seek(4, SeekOrigin.Begin)
                    MemUndo.Write(i)
                    MemUndo.Close()
                Case 46
                    ReindirFileUndo()
                    MemUndo.Write(CType(5, Short))
                    MemUndo.Write(ThpFinCAD)
                    MemUndo.Seek(4, SeekOrigin.Current)
                    i = 0
                    MemorizzaDatiUndoCAD(i, Disegno, MemIdSel)

                    NumEnt = EntCAD.GetCount + 1

                    Dim EntNuova As Disegno = EntCAD.AddNewEntityOfType(Disegno.Tipo)
                    CreaCopiaEntCAD(Disegno, EntNuova)
                    ' After the new entity is filled, the original's vertices shift; the record is
                    ' an edit snapshot of the original.
                    For n = 1 To .Num
                        .Vertex(n).x = .Vertex(n).x + Coordinate.x - P1Click.x
                        .Vertex(n).y = .Vertex(n).y + Coordinate.y - P1Click.y
                        If From3D = True Then .Vertex(n).z = .Vertex(n).z + Coordinate.z - P1Click.z
                    Next

                    MemUndo.Seek(4, SeekOrigin.Begin)
                    MemUndo.Write(i)
                    MemUndo.Close()

                Case 47
                    If ThpFinCAD = CAD_PIANTA Or ThpFinCAD = CAD_3D Then
                        ' Copy whose .Num vertices are offset from the source's, for plan or 3D.
                        NumEnt = EntCAD.GetCount
                        ReindirFileUndo()
                        MemUndo.Write(CType(4, Short))
                        MemUndo.Write(ThpFinCAD)
                        MemUndo.Write(NumEnt)
                        MemUndo.Close()
                        NumEnt = NumEnt + 1

                        Dim EntNuova As Disegno = EntCAD.AddNewEntityOfType(Disegno.Tipo)
                        CreaCopiaEntCAD(Disegno, EntNuova)
                        With EntNuova
                            For n = 1 To .Num
                                .Vertex(n).x = Disegno.Vertex(n).x + Coordinate.x - P1Click.x
                                .Vertex(n).y = Disegno.Vertex(n).y + Coordinate.y - P1Click.y
                                If From3D = True Then .Vertex(n).z = Disegno.Vertex(n).z + Coordinate.z - P1Click.z
                            Next
                        End With
                    End If
                Case 48
                    ReindirFileUndo()
                    MemUndo.Write(CType(5, Short))
                    MemUndo.Write(ThpFinCAD)
                    MemUndo.Seek(4, SeekOrigin.Current)
                    i = 0
                    MemorizzaDatiUndoCAD(i, Disegno, MemIdSel)
                    ' Only Vertex(0) shifts, in x and y.
                    .Vertex(0).x = .Vertex(0).x + Coordinate.x - P1Click.x
                    .Vertex(0).y = .Vertex(0).y + Coordinate.y - P1Click.y

                    MemUndo.Seek(4, SeekOrigin.Begin)
                    MemUndo.Write(i)
                    MemUndo.Close()
                Case 49, 51, 53
                    ReindirFileUndo()
                    MemUndo.Write(CType(5, Short))
                    MemUndo.Write(ThpFinCAD)
                    MemUndo.Seek(4, SeekOrigin.Current)
                    i = 0
                    MemorizzaDatiUndoCAD(i, Disegno, MemIdSel)
                    ' Case 53 also appends a new entity before the first vertex is moved; cases 49
                    ' and 51 only move it.
                    If TipoGrips = 53 Then
                        NumEnt = EntCAD.GetCount + 1
                        Dim EntNuova As Disegno = EntCAD.AddNewEntityOfType(Disegno.Tipo)
                        CreaCopiaEntCAD(Disegno, EntNuova)
                    End If
                    dx = .Vertex(2).x - .Vertex(1).x
                    dy = .Vertex(2).y - .Vertex(1).y
                    Azimut(dx, dy, phi)
                    ' (dx, dy) is reused as a second point, 100 units from the target along
                    ' bearing phi − π/2. With phi as a bearing whose sine gives x and cosine gives
                    ' y, as case 57 uses it, that point lies on the line through the target
                    ' perpendicular to the segment.
                    dx = Coordinate.x + 100 * Sin(phi - (PI / 2))
                    dy = Coordinate.y + 100 * Cos(phi - (PI / 2))

                    ' Intersecting that perpendicular with the line through vertices 1 and 2 gives
                    ' CoordG, which becomes the new vertex 1. For example, with such bearings,
                    ' vertices (0,0) and (10,0) and a target at (4,3) give (4,0).
                    intersection(.Vertex(1).x, .Vertex(1).y, .Vertex(2).x, .Vertex(2).y, Coordinate.x, Coordinate.y, dx, dy, CoordG.x, CoordG.y)
                    .Vertex(1).x = CoordG.x
                    .Vertex(1).y = CoordG.y
                    MemUndo.Seek(4, SeekOrigin.Begin)
                    MemUndo.Write(i)
                    MemUndo.Close()
                Case 50, 52, 54
                    ReindirFileUndo()
                    MemUndo.Write(CType(5, Short))
                    MemUndo.Write(ThpFinCAD)
                    MemUndo.Seek(4, SeekOrigin.Current)
                    i = 0
                    MemorizzaDatiUndoCAD(i, Disegno, MemIdSel)
                    If TipoGrips = 54 Then
                        NumEnt = EntCAD.GetCount + 1
                        Dim EntNuova As Disegno = EntCAD.AddNewEntityOfType(Disegno.Tipo)
                        CreaCopiaEntCAD(Disegno, EntNuova)
                    End If
                    ' Same slide for the last vertex along the segment from .Num − 1 to .Num. Case
                    ' 54 appends a new entity first.
                    dx = .Vertex(.Num).x - .Vertex(.Num - 1).x : dy = .Vertex(.Num).y - .Vertex(.Num - 1).y
                    Azimut(dx, dy, phi)
                    dx = Coordinate.x + 100 * Sin(phi - (PI / 2))
                    dy = Coordinate.y + 100 * Cos(phi - (PI / 2))
                    intersection(.Vertex(.Num - 1).x, .Vertex(.Num - 1).y, .Vertex(.Num).x, .Vertex(.Num).y, Coordinate.x, Coordinate.y, dx, dy, CoordG.x, CoordG.y)
                    .Vertex(.Num).x = CoordG.x
                    .Vertex(.Num).y = CoordG.y
                    MemUndo.Seek(4, SeekOrigin.Begin)
                    MemUndo.Write(i)
                    MemUndo.Close()
                Case 55
                    ReindirFileUndo()
                    MemUndo.Write(CType(5, Short))
                    MemUndo.Write(ThpFinCAD)
                    MemUndo.Seek(4, SeekOrigin.Current)
                    i = 0
                    MemorizzaDatiUndoCAD(i, Disegno, MemIdSel)
                    dx = .Vertex(2).x - .Vertex(1).x : dy = .Vertex(2).y - .Vertex(1).y
                    Azimut(dx, dy, phi)
                    ' Same computation as case 49, with no copy appended.
                    dx = Coordinate.x + 100 * Sin(phi - (PI / 2))
                    dy = Coordinate.y + 100 * Cos(phi - (PI / 2))
                    intersection(.Vertex(1).x, .Vertex(1).y, .Vertex(2).x, .Vertex(2).y, Coordinate.x, Coordinate.y, dx, dy, CoordG.x, CoordG.y)
                    .Vertex(1).x = CoordG.x
                    .Vertex(1).y = CoordG.y
                    MemUndo.Seek(4, SeekOrigin.Begin)
                    MemUndo.Write(i)
                    MemUndo.Close()

                Case 56
                    ReindirFileUndo()
                    MemUndo.Write(CType(5, Short))
                    MemUndo.Write(ThpFinCAD)
                    MemUndo.Seek(4, SeekOrigin.Current)
                    i = 0
                    MemorizzaDatiUndoCAD(i, Disegno, MemIdSel)
                    ' The bearing is taken from vertex 2 to vertex 1, half a turn from case 55.
                    ' The perpendicular and the line stay the same, and vertex 2 takes the foot
                    ' point.
                    dx = .Vertex(1).x - .Vertex(2).x : dy = .Vertex(1).y - .Vertex(2).y
                    Azimut(dx, dy, phi)
                    dx = Coordinate.x + 100 * Sin(phi - (PI / 2))
                    dy = Coordinate.y + 100 * Cos(phi - (PI / 2))
                    intersection(.Vertex(1).x, .Vertex(1).y, .Vertex(2).x, .Vertex(2).y, Coordinate.x, Coordinate.y, dx, dy, CoordG.x, CoordG.y)
                    .Vertex(2).x = CoordG.x
                    .Vertex(2).y = CoordG.y
                    MemUndo.Seek(4, SeekOrigin.Begin)
                    MemUndo.Write(i)
                    MemUndo.Close()
                Case 57
                    ReindirFileUndo()
                    MemUndo.Write(CType(5, Short))
                    MemUndo.Write(ThpFinCAD)
                    MemUndo.Seek(4, SeekOrigin.Current)
                    i = 0
                    MemorizzaDatiUndoCAD(i, Disegno, MemIdSel)
                    ' The picked segment runs from vertex MemIdSub_i to MemIdSub_i + 1, so
                    ' MemIdSub_i has to be below .Num. phi and LunSeg keep its bearing and length.
                    dx = .Vertex(MemIdSub_i + 1).x - .Vertex(MemIdSub_i).x
                    dy = .Vertex(MemIdSub_i + 1).y - .Vertex(MemIdSub_i).y
                    Azimut(dx, dy, phi)
                    LunSeg = Sqrt(dx * dx + dy * dy)
                    If .Flag = 1 Then
                        ' The segment is re-centred on the point with its bearing and length kept.
                        ' For example, (0,0)–(4,0) has phi π/2 under the sine-x convention, and a
                        ' target at (10,5) gives ends (8,5) and (12,5), both at the target's z.
                        .Vertex(MemIdSub_i).x = Coordinate.x - (LunSeg / 2) * Sin(phi)
                        .Vertex(MemIdSub_i).y = Coordinate.y - (LunSeg / 2) * Cos(phi)
                        .Vertex(MemIdSub_i).z = Coordinate.z
                        .Vertex(MemIdSub_i + 1).x = Coordinate.x + (LunSeg / 2) * Sin(phi)
                        .Vertex(MemIdSub_i + 1).y = Coordinate.y + (LunSeg / 2) * Cos(phi)
                        .Vertex(MemIdSub_i + 1).z = Coordinate.z
                        ' On a closed outline, dragging the first segment copies vertex 1 into
                        ' vertex .Num, and dragging the last copies vertex .Num into vertex 1, so
                        ' the closing point follows.
                        If MemIdSub_i = 1 Then
                            .Vertex(.Num) = .Vertex(1)
                        ElseIf MemIdSub_i = .Num - 1 Then
                            .Vertex(1) = .Vertex(.Num)
                        End If
                    Else
                        .Vertex(MemIdSub_i).x = Coordinate.x - (LunSeg / 2) * Sin(phi)
                        .Vertex(MemIdSub_i).y = Coordinate.y - (LunSeg / 2) * Cos(phi)
                        .Vertex(MemIdSub_i).z = Coordinate.z
                        .Vertex(MemIdSub_i + 1).x = Coordinate.x + (LunSeg / 2) * Sin(phi)
                        .Vertex(MemIdSub_i + 1).y = Coordinate.y + (LunSeg / 2) * Cos(phi)
                        .Vertex(MemIdSub_i + 1).z = Coordinate.z
                    End If
                    MemUndo.Seek(4, SeekOrigin.Begin)
                    MemUndo.Write(i)
                    MemUndo.Close()
                Case 58
                    ' Same re-centring as case 57 for an open entity, with no closure sync.
                    ReindirFileUndo()
                    MemUndo.Write(CType(5, Short))
                    MemUndo.Write(ThpFinCAD)
                    MemUndo.Seek(4, SeekOrigin.Current)
                    i = 0
                    MemorizzaDatiUndoCAD(i, Disegno, MemIdSel)
                    dx = .Vertex(MemIdSub_i + 1).x - .Vertex(MemIdSub_i).x
                    dy = .Vertex(MemIdSub_i + 1).y - .Vertex(MemIdSub_i).y
                    Azimut(dx, dy, phi)
                    LunSeg = Sqrt(dx * dx + dy * dy)
                    .Vertex(MemIdSub_i).x = Coordinate.x - (LunSeg / 2) * Sin(phi)
                    .Vertex(MemIdSub_i).y = Coordinate.y - (LunSeg / 2) * Cos(phi)
                    .Vertex(MemIdSub_i).z = Coordinate.z
                    .Vertex(MemIdSub_i + 1).x = Coordinate.x + (LunSeg / 2) * Sin(phi)
                    .Vertex(MemIdSub_i + 1).y = Coordinate.y + (LunSeg / 2) * Cos(phi)
                    .Vertex(MemIdSub_i + 1).z = Coordinate.z
                    MemUndo.Seek(4, SeekOrigin.Begin)
                    MemUndo.Write(i)
                    MemUndo.Close()
            End Select
            ' Runs for every matched or unmatched value once the point has parsed, so each further
            ' grip edit needs TipoGrips set again.
            TipoGrips = 0
            ' Redraws with argument False once the entity and any copy are in place.
            RigeneraGrafica(False)
        End With
    End Sub
End Class

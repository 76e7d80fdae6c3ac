' Hit-tests the grips of selected drawing entities against a click and handles mouse-down and the
' perspective slider on the 3D view of this form. CercaPuntiNotevoliEnt builds each selected
' entity's characteristic points from its vertices according to its type code. It tests each point
' with SiPuntoSel, and on the first hit it writes the form fields TipoGrips, P1Click and sometimes
' P2Click, along with the ByRef entity and vertex indices. PicCAD3D_MouseDown uses its first click
' only to make the 3D view active. Later clicks start an orbit or a pan by snapshotting the mouse
' position and view state, or turn the click into model coordinates that go to grip handling or to
' the active command as text. BarraProsp_ValueChanged recomputes DistPtoVis from the view extents
' and regenerates the drawing.
Imports System.Drawing.Drawing2D

Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm

    '------------------------------------------------------------------------------------------

    Private Sub CercaPuntiNotevoliEnt(ByVal EntCAD() As CubeDoc.Types.Disegno, ByRef Snap_i As Integer, ByRef Snap_Sub_i As Integer, ByVal cdsx As Single, ByVal cdsy As Single)
        ' Pto is scratch space rebuilt for each entity, and only slots 1 to 5 are filled. A hit
        ' leaves the grip code in TipoGrips and the reference point or points in P1Click and
        ' P2Click. It also sets Snap_i to the entity index and Snap_Sub_i to the vertex index, or
        ' 0 when the grip is not a numbered vertex. When nothing is hit, the ByRef outputs and
        ' those fields keep whatever values they had before.
        Dim Pto(7) As CubeDoc.Types.co3d
        Dim i, k As Integer
        Dim Az As Double

        ' Index 0 is never tested. Entities are scanned in array order and each grip test ends
        ' with Exit Sub, so when grips overlap on screen the lowest-indexed selected entity wins.
        For i = 1 To EntCAD.GetUpperBound(0)
            If EntCAD(i).Sel Then
                Select Case EntCAD(i).Tipo
                    ' Type 1 has two endpoints and their midpoint. An endpoint grip stores the
                    ' opposite endpoint in P1Click, so the other end is available as the fixed
                    ' point. The midpoint gives code 3, or 4 while Ctrl is held.
                    Case 1
                        Pto(1).x = EntCAD(i).Vertex(1).x
                        Pto(1).y = EntCAD(i).Vertex(1).y
                        Pto(1).z = EntCAD(i).Vertex(1).z
                        Pto(2).x = EntCAD(i).Vertex(2).x
                        Pto(2).y = EntCAD(i).Vertex(2).y
                        Pto(2).z = EntCAD(i).Vertex(2).z
                        Pto(3).x = (Pto(1).x + Pto(2).x) / 2
                        Pto(3).y = (Pto(1).y + Pto(2).y) / 2
                        Pto(3).z = (Pto(1).z + Pto(2).z) / 2
                        ' Test order sets priority. If both endpoints coincide, as on a
                        ' zero-length line, the click always resolves to endpoint 1 and code 1.
                        If SiPuntoSel(Pto(1).x, Pto(1).y, cdsx, cdsy) Then
                            TipoGrips = 1
                            P1Click = Pto(2)
                            Snap_i = i
                            Snap_Sub_i = 0
                            Exit Sub
                        End If
                        If SiPuntoSel(Pto(2).x, Pto(2).y, cdsx, cdsy) Then
                            TipoGrips = 2
                            P1Click = Pto(1)
                            Snap_i = i
                            Snap_Sub_i = 0
                            Exit Sub
                        End If
                        If SiPuntoSel(Pto(3).x, Pto(3).y, cdsx, cdsy) Then
                            If Not CtrlPress Then
                                TipoGrips = 3
                            Else
                                TipoGrips = 4
                            End If
                            P1Click = Pto(3)
                            Snap_i = i
                            Snap_Sub_i = 0
                            Exit Sub
                        End If

                    ' Type 3 uses Vertex(1) as centre and Vertex(2).x as radius, placing four
                    ' points on the axes. For example, centre (0,0) and radius 5 give (5,0),
                    ' (-5,0), (0,5) and (0,-5).
                    Case 3
                        Pto(1).x = EntCAD(i).Vertex(1).x
                        Pto(1).y = EntCAD(i).Vertex(1).y
                        Pto(1).z = EntCAD(i).Vertex(1).z
                        Pto(2).x = EntCAD(i).Vertex(1).x + EntCAD(i).Vertex(2).x
                        Pto(2).y = EntCAD(i).Vertex(1).y
                        Pto(2).z = EntCAD(i).Vertex(1).z
                        Pto(3).x = EntCAD(i).Vertex(1).x - EntCAD(i).Vertex(2).x
                        Pto(3).y = EntCAD(i).Vertex(1).y
                        Pto(3).z = EntCAD(i).Vertex(1).z
                        Pto(4).x = EntCAD(i).Vertex(1).x
                        Pto(4).y = EntCAD(i).Vertex(1).y + EntCAD(i).Vertex(2).x
                        Pto(4).z = EntCAD(i).Vertex(1).z
                        Pto(5).x = EntCAD(i).Vertex(1).x
                        Pto(5).y = EntCAD(i).Vertex(1).y - EntCAD(i).Vertex(2).x
                        Pto(5).z = EntCAD(i).Vertex(1).z
                        If SiPuntoSel(Pto(1).x, Pto(1).y, cdsx, cdsy) Then
                            If Not CtrlPress Then
                                TipoGrips = 5
                            Else
                                TipoGrips = 6
                            End If
                            P1Click = Pto(1)
                            Snap_i = i
                            Snap_Sub_i = 0
                            Exit Sub
                        End If
                        ' VB's Or does not short-circuit, so all four points are tested. Any hit
                        ' gives code 7 with the centre in P1Click, so the four points are not told
                        ' apart.
                        If SiPuntoSel(Pto(2).x, Pto(2).y, cdsx, cdsy) Or SiPuntoSel(Pto(3).x, Pto(3).y, cdsx, cdsy) Or SiPuntoSel(Pto(4).x, Pto(4).y, cdsx, cdsy) Or SiPuntoSel(Pto(5).x, Pto(5).y, cdsx, cdsy) Then
                            TipoGrips = 7
                            P1Click = Pto(1)
                            Snap_i = i
                            Snap_Sub_i = 0
                            Exit Sub
                        End If

                    ' Type 4 takes Vertex(1) as centre, Vertex(2).x as radius, Vertex(2).y as
                    ' start angle and Vertex(2).z as sweep, all in radians. Since sin(a+π/2)=cos a
                    ' and cos(a+π/2)=-sin a, each point is (cx + r·cos a, cy - r·sin a). With r =
                    ' 2 and a = π/2, the point lies 2 below the centre.
                    Case 4
                        Pto(1).x = EntCAD(i).Vertex(1).x
                        Pto(1).y = EntCAD(i).Vertex(1).y
                        Pto(1).z = EntCAD(i).Vertex(1).z
                        Pto(2).x = EntCAD(i).Vertex(1).x + EntCAD(i).Vertex(2).x * Math.Sin(EntCAD(i).Vertex(2).y + Math.PI / 2)
                        Pto(2).y = EntCAD(i).Vertex(1).y + EntCAD(i).Vertex(2).x * Math.Cos(EntCAD(i).Vertex(2).y + Math.PI / 2)
                        Pto(2).z = EntCAD(i).Vertex(1).z
                        ' Pto(3) sits at the start angle plus the full sweep, and Pto(4) at half
                        ' the sweep. For example, a start of 0 and a sweep of π put Pto(4) at
                        ' angle π/2.
                        Pto(3).x = EntCAD(i).Vertex(1).x + EntCAD(i).Vertex(2).x * Math.Sin(EntCAD(i).Vertex(2).y + EntCAD(i).Vertex(2).z + Math.PI / 2)
                        Pto(3).y = EntCAD(i).Vertex(1).y + EntCAD(i).Vertex(2).x * Math.Cos(EntCAD(i).Vertex(2).y + EntCAD(i).Vertex(2).z + Math.PI / 2)
                        Pto(3).z = EntCAD(i).Vertex(1).z
                        Pto(4).x = EntCAD(i).Vertex(1).x + EntCAD(i).Vertex(2).x * Math.Sin(EntCAD(i).Vertex(2).y + EntCAD(i).Vertex(2).z / 2 + Math.PI / 2)
                        Pto(4).y = EntCAD(i).Vertex(1).y + EntCAD(i).Vertex(2).x * Math.Cos(EntCAD(i).Vertex(2).y + EntCAD(i).Vertex(2).z / 2 + Math.PI / 2)
                        Pto(4).z = EntCAD(i).Vertex(1).z
                        If SiPuntoSel(Pto(1).x, Pto(1).y, cdsx, cdsy) Then
                            If Not CtrlPress Then
                                TipoGrips = 8
                            Else
                                TipoGrips = 9
                            End If
                            P1Click = Pto(1)
                            Snap_i = i
                            Snap_Sub_i = 0
                            Exit Sub
                        End If
                        ' Each of the three arc-point grips hands over the other two points in
                        ' P1Click and P2Click, so the dragged point can be combined with the two
                        ' that stay.
                        If SiPuntoSel(Pto(2).x, Pto(2).y, cdsx, cdsy) Then
                            TipoGrips = 10
                            P1Click = Pto(3)
                            P2Click = Pto(4)
                            Snap_i = i
                            Snap_Sub_i = 0
                            Exit Sub
                        End If
                        If SiPuntoSel(Pto(3).x, Pto(3).y, cdsx, cdsy) Then
                            TipoGrips = 11
                            P1Click = Pto(2)
                            P2Click = Pto(4)
                            Snap_i = i
                            Snap_Sub_i = 0
                            Exit Sub
                        End If
                        If SiPuntoSel(Pto(4).x, Pto(4).y, cdsx, cdsy) Then
                            TipoGrips = 12
                            P1Click = Pto(2)
                            P2Click = Pto(3)
                            Snap_i = i
                            Snap_Sub_i = 0
                            Exit Sub
                        End If

                    ' Type 5 has a single point at Vertex(1). It gives code 21, or 22 while Ctrl
                    ' is held.
                    Case 5
                        Pto(1).x = EntCAD(i).Vertex(1).x
                        Pto(1).y = EntCAD(i).Vertex(1).y
                        Pto(1).z = EntCAD(i).Vertex(1).z
                        If SiPuntoSel(Pto(1).x, Pto(1).y, cdsx, cdsy) Then
                            If Not CtrlPress Then
                                TipoGrips = 21
                            Else
                                TipoGrips = 22
                            End If
                            P1Click = Pto(1)
                            Snap_i = i
                            Snap_Sub_i = 0
                            Exit Sub
                        End If

                    ' Type 6 tests vertices 1 to Num and reports the matched vertex in Snap_Sub_i.
                    ' With Num at 0 the loop is skipped and only the BaricPoliline point is
                    ' tested.
                    Case 6
                        For k = 1 To EntCAD(i).Num
                            Pto(1).x = EntCAD(i).Vertex(k).x
                            Pto(1).y = EntCAD(i).Vertex(k).y
                            Pto(1).z = EntCAD(i).Vertex(k).z
                            If SiPuntoSel(Pto(1).x, Pto(1).y, cdsx, cdsy) Then
                                TipoGrips = 32
                                P1Click = Pto(1)
                                Snap_i = i
                                Snap_Sub_i = k
                                Exit Sub
                            End If
                        Next
                        ' BaricPoliline receives Pto(1)'s coordinates as arguments, and the point
                        ' left in Pto(1) afterwards is tested. It is reported with Snap_Sub_i = 0,
                        ' which separates it from vertex grips.
                        BaricPoliline(EntCAD(i), Pto(1).x, Pto(1).y, Pto(1).z)
                        If SiPuntoSel(Pto(1).x, Pto(1).y, cdsx, cdsy) Then
                            TipoGrips = 33
                            P1Click = Pto(1)
                            Snap_i = i
                            Snap_Sub_i = 0
                            Exit Sub
                        End If

                    ' Type 8 follows the same vertex-then-BaricPoliline pattern as type 6. It uses
                    ' codes 13 for a vertex and 14 or 15, by Ctrl, for the BaricPoliline point.
                    Case 8
                        For k = 1 To EntCAD(i).Num
                            Pto(1).x = EntCAD(i).Vertex(k).x
                            Pto(1).y = EntCAD(i).Vertex(k).y
                            Pto(1).z = EntCAD(i).Vertex(k).z
                            If SiPuntoSel(Pto(1).x, Pto(1).y, cdsx, cdsy) Then
                                TipoGrips = 13
                                P1Click = Pto(1)
                                Snap_i = i
                                Snap_Sub_i = k
                                Exit Sub
                            End If
                        Next
                        BaricPoliline(EntCAD(i), Pto(1).x, Pto(1).y, Pto(1).z)
                        If SiPuntoSel(Pto(1).x, Pto(1).y, cdsx, cdsy) Then
                            If Not CtrlPress Then
                                TipoGrips = 14
                            Else
                                TipoGrips = 15
                            End If
                            P1Click = Pto(1)
                            Snap_i = i
                            Snap_Sub_i = 0
                            Exit Sub
                        End If

                    ' Type 9 always tests exactly three vertices, whatever Num holds.
                    Case 9
                        For k = 1 To 3
                            Pto(1).x = EntCAD(i).Vertex(k).x
                            Pto(1).y = EntCAD(i).Vertex(k).y
                            Pto(1).z = EntCAD(i).Vertex(k).z
                            If SiPuntoSel(Pto(1).x, Pto(1).y, cdsx, cdsy) Then
                                TipoGrips = 28
                                P1Click = Pto(1)
                                Snap_i = i
                                Snap_Sub_i = k
                                Exit Sub
                            End If
                        Next
                        ' The centre grip is the plain average of the three vertices. For example,
                        ' (0,0), (6,0) and (0,3) give (2,1).
                        Pto(1).x = (EntCAD(i).Vertex(1).x + EntCAD(i).Vertex(2).x + EntCAD(i).Vertex(3).x) / 3
                        Pto(1).y = (EntCAD(i).Vertex(1).y + EntCAD(i).Vertex(2).y + EntCAD(i).Vertex(3).y) / 3
                        Pto(1).z = (EntCAD(i).Vertex(1).z + EntCAD(i).Vertex(2).z + EntCAD(i).Vertex(3).z) / 3
                        If SiPuntoSel(Pto(1).x, Pto(1).y, cdsx, cdsy) Then
                            If Not CtrlPress Then
                                TipoGrips = 29
                            Else
                                TipoGrips = 30
                            End If
                            P1Click = Pto(1)
                            Snap_i = i
                            Snap_Sub_i = k
                            Exit Sub
                        End If

                    ' Type 10 has a base point at Vertex(1) and a second point half of Vertex(0).x
                    ' away from it, in the direction of the angle Vertex(2).y.
                    Case 10
                        Pto(1).x = EntCAD(i).Vertex(1).x
                        Pto(1).y = EntCAD(i).Vertex(1).y
                        Pto(1).z = EntCAD(i).Vertex(1).z
                        ' Using the same sin/cos form as type 4, Vertex(0).x = 10 and an angle of
                        ' 0 place Pto(2) at Vertex(1) + (5, 0).
                        Pto(2).x = EntCAD(i).Vertex(1).x + EntCAD(i).Vertex(0).x * 0.5 * Math.Sin(EntCAD(i).Vertex(2).y + Math.PI / 2)
                        Pto(2).y = EntCAD(i).Vertex(1).y + EntCAD(i).Vertex(0).x * 0.5 * Math.Cos(EntCAD(i).Vertex(2).y + Math.PI / 2)
                        Pto(2).z = EntCAD(i).Vertex(1).z
                        If SiPuntoSel(Pto(1).x, Pto(1).y, cdsx, cdsy) Then
                            If Not CtrlPress Then
                                TipoGrips = 16
                            Else
                                TipoGrips = 17
                            End If
                            P1Click = Pto(1)
                            Snap_i = i
                            Snap_Sub_i = 0
                            Exit Sub
                        End If
                        If SiPuntoSel(Pto(2).x, Pto(2).y, cdsx, cdsy) Then
                            TipoGrips = 31
                            P1Click = Pto(1)
                            Snap_i = i
                            Snap_Sub_i = 0
                            Exit Sub
                        End If

                    ' Type 7 follows the vertex-then-BaricPoliline pattern with codes 18, then 19
                    ' or 20.
                    Case 7
                        For k = 1 To EntCAD(i).Num
                            Pto(1).x = EntCAD(i).Vertex(k).x
                            Pto(1).y = EntCAD(i).Vertex(k).y
                            Pto(1).z = EntCAD(i).Vertex(k).z
                            If SiPuntoSel(Pto(1).x, Pto(1).y, cdsx, cdsy) Then
                                TipoGrips = 18
                                P1Click = Pto(1)
                                Snap_i = i
                                Snap_Sub_i = k
                                Exit Sub
                            End If
                        Next
                        BaricPoliline(EntCAD(i), Pto(1).x, Pto(1).y, Pto(1).z)
                        If SiPuntoSel(Pto(1).x, Pto(1).y, cdsx, cdsy) Then
                            If Not CtrlPress Then
                                TipoGrips = 19
                            Else
                                TipoGrips = 20
                            End If
                            P1Click = Pto(1)
                            Snap_i = i
                            Snap_Sub_i = 0
                            Exit Sub
                        End If

                    ' Type 11 has the endpoints and midpoint as in type 1. It adds a fourth point
                    ' offset by Vertex(0) from one end.
                    Case 11
                        Pto(1).x = EntCAD(i).Vertex(1).x
                        Pto(1).y = EntCAD(i).Vertex(1).y
                        Pto(1).z = EntCAD(i).Vertex(1).z
                        Pto(2).x = EntCAD(i).Vertex(2).x
                        Pto(2).y = EntCAD(i).Vertex(2).y
                        Pto(2).z = EntCAD(i).Vertex(2).z
                        Pto(3).x = (Pto(1).x + Pto(2).x) / 2
                        Pto(3).y = (Pto(1).y + Pto(2).y) / 2
                        Pto(3).z = (Pto(1).z + Pto(2).z) / 2
                        ' fCAD.Azimut returns the direction from Vertex(1) to Vertex(2) in Az. The
                        ' range test below then picks which end carries the offset point.
                        fCAD.Azimut(EntCAD(i).Vertex(2).x - EntCAD(i).Vertex(1).x, EntCAD(i).Vertex(2).y - EntCAD(i).Vertex(1).y, Az)
                        ' When Az is within 0..π inclusive, Vertex(0) is added to endpoint 2.
                        ' Otherwise it is subtracted from endpoint 1. Either way z is copied from
                        ' that endpoint.
                        If Az >= 0 And Az <= Math.PI Then
                            Pto(4).x = Pto(2).x + EntCAD(i).Vertex(0).x
                            Pto(4).y = Pto(2).y + EntCAD(i).Vertex(0).y
                            Pto(4).z = Pto(2).z
                        Else
                            Pto(4).x = Pto(1).x - EntCAD(i).Vertex(0).x
                            Pto(4).y = Pto(1).y - EntCAD(i).Vertex(0).y
                            Pto(4).z = Pto(1).z
                        End If
                        If SiPuntoSel(Pto(1).x, Pto(1).y, cdsx, cdsy) Then
                            TipoGrips = 34
                            P1Click = Pto(2)
                            Snap_i = i
                            Snap_Sub_i = 0
                            Exit Sub
                        End If
                        If SiPuntoSel(Pto(2).x, Pto(2).y, cdsx, cdsy) Then
                            TipoGrips = 35
                            P1Click = Pto(1)
                            Snap_i = i
                            Snap_Sub_i = 0
                            Exit Sub
                        End If
                        If SiPuntoSel(Pto(3).x, Pto(3).y, cdsx, cdsy) Then
                            If Not CtrlPress Then
                                TipoGrips = 36
                            Else
                                TipoGrips = 37
                            End If
                            P1Click = Pto(3)
                            Snap_i = i
                            Snap_Sub_i = 0
                            Exit Sub
                        End If
                        If SiPuntoSel(Pto(4).x, Pto(4).y, cdsx, cdsy) Then
                            TipoGrips = 38
                            P1Click = Pto(4)
                            Snap_i = i
                            Snap_Sub_i = 0
                            Exit Sub
                        End If

                    ' Type 12 reads only x and y from vertices 1, 2, 7, 8 and 9. Where P1Click and
                    ' P2Click are filled field by field, their z keeps the value from before the
                    ' call.
                    Case 12
                        Pto(1).x = EntCAD(i).Vertex(1).x
                        Pto(1).y = EntCAD(i).Vertex(1).y
                        Pto(2).x = EntCAD(i).Vertex(2).x
                        Pto(2).y = EntCAD(i).Vertex(2).y
                        Pto(3).x = EntCAD(i).Vertex(7).x
                        Pto(3).y = EntCAD(i).Vertex(7).y
                        Pto(4).x = EntCAD(i).Vertex(8).x
                        Pto(4).y = EntCAD(i).Vertex(8).y
                        Pto(5).x = EntCAD(i).Vertex(9).x
                        Pto(5).y = EntCAD(i).Vertex(9).y
                        ' Grips on vertex 1 and vertex 2 both carry vertices 7 and 8 as P1Click
                        ' and P2Click, and differ only in their codes 23 and 24.
                        If SiPuntoSel(Pto(1).x, Pto(1).y, cdsx, cdsy) Then
                            TipoGrips = 23
                            P1Click.x = Pto(3).x
                            P1Click.y = Pto(3).y
                            P2Click.x = Pto(4).x
                            P2Click.y = Pto(4).y
                            Snap_i = i
                            Snap_Sub_i = 0
                            Exit Sub
                        End If
                        If SiPuntoSel(Pto(2).x, Pto(2).y, cdsx, cdsy) Then
                            TipoGrips = 24
                            P1Click.x = Pto(3).x
                            P1Click.y = Pto(3).y
                            P2Click.x = Pto(4).x
                            P2Click.y = Pto(4).y
                            Snap_i = i
                            Snap_Sub_i = 0
                            Exit Sub
                        End If
                        If SiPuntoSel(Pto(3).x, Pto(3).y, cdsx, cdsy) Then
                            TipoGrips = 25
                            P1Click.x = Pto(3).x
                            P1Click.y = Pto(3).y
                            Snap_i = i
                            Snap_Sub_i = 0
                            Exit Sub
                        End If
                        If SiPuntoSel(Pto(4).x, Pto(4).y, cdsx, cdsy) Then
                            TipoGrips = 26
                            P1Click.x = Pto(4).x
                            P1Click.y = Pto(4).y
                            Snap_i = i
                            Snap_Sub_i = 0
                            Exit Sub
                        End If
                        If SiPuntoSel(Pto(5).x, Pto(5).y, cdsx, cdsy) Then
                            TipoGrips = 27
                            P1Click.x = Pto(5).x
                            P1Click.y = Pto(5).y
                            Snap_i = i
                            Snap_Sub_i = 0
                            Exit Sub
                        End If

                    ' Type 13 tests vertices, then the BaricPoliline point, then an extra point
                    ' placed from Vertex(0).
                    Case 13
                        For k = 1 To EntCAD(i).Num
                            Pto(1).x = EntCAD(i).Vertex(k).x
                            Pto(1).y = EntCAD(i).Vertex(k).y
                            Pto(1).z = EntCAD(i).Vertex(k).z
                            If SiPuntoSel(Pto(1).x, Pto(1).y, cdsx, cdsy) Then
                                TipoGrips = 39
                                P1Click = Pto(1)
                                Snap_i = i
                                Snap_Sub_i = k
                                Exit Sub
                            End If
                        Next
                        BaricPoliline(EntCAD(i), Pto(1).x, Pto(1).y, Pto(1).z)
                        If SiPuntoSel(Pto(1).x, Pto(1).y, cdsx, cdsy) Then
                            If Not CtrlPress Then
                                TipoGrips = 40
                            Else
                                TipoGrips = 41
                            End If
                            P1Click = Pto(1)
                            Snap_i = i
                            Snap_Sub_i = 0
                            Exit Sub
                        End If
                        ' The azimuth is taken on the last segment, from vertex Num-1 to vertex
                        ' Num. With Num = 1 this reads Vertex(0) as the previous point.
                        fCAD.Azimut(EntCAD(i).Vertex(EntCAD(i).Num).x - EntCAD(i).Vertex(EntCAD(i).Num - 1).x, EntCAD(i).Vertex(EntCAD(i).Num).y - EntCAD(i).Vertex(EntCAD(i).Num - 1).y, Az)
                        ' In the 0..π range the extra point is the last vertex plus Vertex(0).
                        ' Otherwise it is the first vertex minus Vertex(0). Pto(1).z is not
                        ' rewritten, so it keeps the BaricPoliline value.
                        If Az >= 0 And Az <= Math.PI Then
                            Pto(1).x = EntCAD(i).Vertex(EntCAD(i).Num).x + EntCAD(i).Vertex(0).x
                            Pto(1).y = EntCAD(i).Vertex(EntCAD(i).Num).y + EntCAD(i).Vertex(0).y
                        Else
                            Pto(1).x = EntCAD(i).Vertex(1).x - EntCAD(i).Vertex(0).x
                            Pto(1).y = EntCAD(i).Vertex(1).y - EntCAD(i).Vertex(0).y
                        End If
                        If SiPuntoSel(Pto(1).x, Pto(1).y, cdsx, cdsy) Then
                            TipoGrips = 42
                            P1Click = Pto(1)
                            Snap_i = i
                            Snap_Sub_i = 0
                            Exit Sub
                        End If

                    ' Type 14 tests Vertex(2) and Vertex(7) directly, with no derived points.
                    Case 14
                        If SiPuntoSel(EntCAD(i).Vertex(2).x, EntCAD(i).Vertex(2).y, cdsx, cdsy) Then
                            TipoGrips = 43
                            P1Click = EntCAD(i).Vertex(2)
                            Snap_i = i
                            Snap_Sub_i = 0
                            Exit Sub
                        End If
                        If SiPuntoSel(EntCAD(i).Vertex(7).x, EntCAD(i).Vertex(7).y, cdsx, cdsy) Then
                            TipoGrips = 44
                            P1Click = EntCAD(i).Vertex(7)
                            Snap_i = i
                            Snap_Sub_i = 0
                            Exit Sub
                        End If

                    ' Type 15 tests vertices and the BaricPoliline point, then a point offset from
                    ' Vertex(1) by Vertex(0).
                    Case 15
                        For k = 1 To EntCAD(i).Num
                            Pto(1).x = EntCAD(i).Vertex(k).x
                            Pto(1).y = EntCAD(i).Vertex(k).y
                            Pto(1).z = EntCAD(i).Vertex(k).z
                            If SiPuntoSel(Pto(1).x, Pto(1).y, cdsx, cdsy) Then
                                TipoGrips = 45
                                P1Click = Pto(1)
                                Snap_i = i
                                Snap_Sub_i = k
                                Exit Sub
                            End If
                        Next
                        BaricPoliline(EntCAD(i), Pto(1).x, Pto(1).y, Pto(1).z)
                        If SiPuntoSel(Pto(1).x, Pto(1).y, cdsx, cdsy) Then
                            If Not CtrlPress Then
                                TipoGrips = 46
                            Else
                                TipoGrips = 47
                            End If
                            P1Click = Pto(1)
                            Snap_i = i
                            Snap_Sub_i = 0
                            Exit Sub
                        End If
                        ' Only x and y are changed, so the z that goes into P1Click is still the
                        ' one from the BaricPoliline call.
                        Pto(1).x = EntCAD(i).Vertex(1).x + EntCAD(i).Vertex(0).x
                        Pto(1).y = EntCAD(i).Vertex(1).y + EntCAD(i).Vertex(0).y
                        If SiPuntoSel(Pto(1).x, Pto(1).y, cdsx, cdsy) Then
                            TipoGrips = 48
                            P1Click = Pto(1)
                            Snap_i = i
                            Snap_Sub_i = 0
                            Exit Sub
                        End If
                End Select
            End If
        Next
    End Sub

    ''' <summary>
    ''' Projects the model point with RealToScreenX and RealToScreenY, then checks it against a
    ''' square of half-side dim_sa pixels centred on the click. The bounds are inclusive, and z
    ''' plays no part.
    ''' </summary>
    Private Function SiPuntoSel(ByVal RealX As Double, ByVal RealY As Double, ByVal ScreenX As Single, ByVal ScreenY As Single) As Boolean
        ' For example, with dim_sa = 4 and a click at (100,50), a point projected to (104,46) is a
        ' hit, while (105,50) is not.
        If RealToScreenX(RealX) >= ScreenX - dim_sa And RealToScreenX(RealX) <= ScreenX + dim_sa And RealToScreenY(RealY) >= ScreenY - dim_sa And RealToScreenY(RealY) <= ScreenY + dim_sa Then
            SiPuntoSel = True
        Else
            SiPuntoSel = False
        End If
    End Function

    ''' <summary>
    ''' The click is dispatched by the active view, then by mouse button, then by the tool buttons
    ''' and the active command.
    ''' </summary>
    Private Sub PicCAD3D_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PicCAD3D.MouseDown
        ' A click on an inactive 3D view only switches to it and redraws, and the click itself is
        ' not used. Leaving mode 2 first resets any running command.
        If ThpFinCAD <> CAD_3D Then
            If ThpFinCAD = 2 Then ' Se stava lavorando in 2D, resetta i comandi/route
                ResettaComandi()
            End If
            ThpFinCAD = CAD_3D
            FattoreGraficaVista3D()
            InizializzaVista(0)
            DisegnaGrafica3D(BufferGraphic3D, False, False)
        Else
            Dim Pclick As CubeDoc.Types.co3d

            If e.Button = System.Windows.Forms.MouseButtons.Left Then

                ' Orbit starts from the orbit button, or from a click within 100 pixels of the
                ' top-right corner while the axes icon is shown.
                If btnOrbita3D.Checked Or (IconaAssi = True And e.X > FinX3D - 100 And e.Y < 100) Then

                    PZoom.x = e.X
                    PZoom.y = e.Y
                    ' The start pixel and the current angles are stored so that later movement can
                    ' be applied relative to where the drag began.
                    AngVertMem = AngVert
                    AngOrizMem = AngOriz
                    Orbita3D = True
                    ' The orbit cursor is built from the embedded resource bytes, read through a
                    ' memory stream.
                    PicCAD3D.Cursor = New System.Windows.Forms.Cursor(New IO.MemoryStream(My.Resources.Resources.orbita))

                ElseIf btnPanDinamico3D.Checked Then

                    ' Pan copies the current view bounds into the _din fields, so that the drag
                    ' can shift from a fixed starting window.
                    PanDin = True
                    PZoom.x = e.X
                    PZoom.y = e.Y
                    minX_din = MinX3D
                    minY_din = MinY3D
                    maxX_din = MaxX3D
                    maxY_din = MaxY3D
                    PicCAD3D.Cursor = System.Windows.Forms.Cursors.Hand

                Else

                    Dim strcoord As String
                    Dim pix, piy, piz, cosVert As Double

                    ' Angles are in gradians, where 200 equals π. For example, AngOriz = 100
                    ' becomes π/2, giving pix = 1 and piy close to 0.
                    pix = Math.Sin(AngOriz * Math.PI / 200)
                    piy = Math.Cos(AngOriz * Math.PI / 200)
                    piz = Math.Sin(AngVert * Math.PI / 200)
                    cosVert = Math.Cos(AngVert * Math.PI / 200)

                    ' During the UCS command, the click maps straight onto the plan at height
                    ' Elevazione, without the perspective projection.
                    If VarCmdP = MsgLoader.GetMsg(1089) Then ' Se è il comando UCS
                        Pclick.x = ScreenToRealX3D(e.X)
                        Pclick.y = ScreenToRealY3D(e.Y)
                        Pclick.z = Elevazione
                    Else
                        ' Otherwise the screen point is projected into model space through the
                        ' view angles and DistPtoVis, and the results are written to Pclick.
                        From2Dto3D(DistPtoVis, pix, piz, piy, cosVert, ScreenToRealX3D(e.X), ScreenToRealY3D(e.Y), Elevazione, Pclick.x, Pclick.y, Pclick.z)
                    End If

                    strcoord = ""

                    If btnSelezione3D.Checked Then

                        ' With no command running, the click goes to grip handling. With a command
                        ' waiting for input, VarCmdS > 0, the coordinates are sent as text.
                        If VarCmdP = "" Then
                            Call GestioneGrips3D(e)
                        ElseIf VarCmdS > 0 Then
                            If VarCmdP = MsgLoader.GetMsg(1089) Then
                                ' Gestione comando modifica ucs.
                                Dim pUCS As CubeDoc.Types.co3d
                                ' The UCS command expects coordinates that include the
                                ' OrigineVista3D offset in x and y. Pclick itself stays relative.
                                pUCS.x = Pclick.x + OrigineVista3D.x
                                pUCS.y = Pclick.y + OrigineVista3D.y
                                pUCS.z = Pclick.z
                                ' ToString follows the current culture, so a decimal comma is
                                ' turned into a dot, keeping the comma free to separate x from y.
                                ' For example, 12,5 and 3 become "12.5,3". z is not sent.
                                strcoord = pUCS.x.ToString.Replace(",", ".") & "," & pUCS.y.ToString.Replace(",", ".")
                                ScrClick.X = e.X
                                ScrClick.Y = e.Y
                                InviaComando(strcoord, False)
                            Else
                                strcoord = Pclick.x.ToString.Replace(",", ".") & "," & Pclick.y.ToString.Replace(",", ".")
                                ScrClick.X = e.X
                                ScrClick.Y = e.Y
                                InviaComando(strcoord, False)
                            End If
                        End If

                    End If
                End If

            ElseIf e.Button = System.Windows.Forms.MouseButtons.Middle Then

                ' The middle button always pans, with the same snapshot as the pan tool, whatever
                ' tool is checked.
                PanDin = True
                PZoom.x = e.X
                PZoom.y = e.Y
                minX_din = MinX3D
                minY_din = MinY3D
                maxX_din = MaxX3D
                maxY_din = MaxY3D
                PicCAD3D.Cursor = System.Windows.Forms.Cursors.Hand

            ElseIf e.Button = System.Windows.Forms.MouseButtons.Right Then

                ' The right button is handled only in selection mode.
                If btnSelezione3D.Checked Then

                    TastoDestroMouse(e)

                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs only while the 3D view is active. Otherwise moving the slider has no effect.
    ''' </summary>
    Private Sub BarraProsp_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles BarraProsp.ValueChanged
        If ThpFinCAD = CAD_3D Then

            ' The smaller side of the view window scales the distance. For example, width 300,
            ' height 200 and Value 75 give 200 × 75 / 150 = 100.
            If (MaxX_V3D - MinX_V3D) < (MaxY_V3D - MinY_V3D) Then
                DistPtoVis = (MaxX_V3D - MinX_V3D) * BarraProsp.Value / 150
            Else
                DistPtoVis = (MaxY_V3D - MinY_V3D) * BarraProsp.Value / 150
            End If

            ' At the slider's maximum, the computed value is replaced by Cam.MaxDist.
            If BarraProsp.Value = BarraProsp.Maximum Then
                DistPtoVis = Cam.MaxDist
            End If

            ' The drawing is regenerated so that the new DistPtoVis takes effect.
            RigeneraGrafica(False)
        End If
    End Sub

End Class

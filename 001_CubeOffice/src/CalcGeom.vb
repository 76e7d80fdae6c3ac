' Cuts a closed polygon with a straight line placed so the piece on one side has a target area,
' and outlines the visible named topographic points with a convex boundary; each result is added
' to the drawing as a new polyline. DivisioneArea finds the line by bisection, calling
' MemorizzaCoord to build the cut piece and measuring it with the shoelace formula on every try.
' PerimetraPunti walks the outer points by smallest azimuth from the westmost point to the
' eastmost one and back. Both write an undo record before adding the entity and return its index
' through idNewEnt, or -1 when they stop.
Imports CubeDoc.Types
Public Class CalcGeom

#Region "Comando divisione area"

    ''' <summary>
    ''' Vertex arrays are read from index 1, and the last vertex must repeat the first. barx and
    ''' bary return the vertex average of the last cut piece. The new polyline holds only the
    ''' cut-line intersection points.
    ''' </summary>
    Public Sub DivisioneArea(ByVal VettPtiX() As Double, ByVal VettPtiY() As Double, ByVal P1x As Double, ByVal P1y As Double, ByVal P2x As Double, ByVal P2y As Double, ByVal adel As Double, ByVal TipoDivArea As Short, ByVal Toll As Single, ByRef barx As Double, ByRef bary As Double, ByRef idNewEnt As Integer)
        Dim CadDoc As CubeDoc.CubeDocument = var_global.getActiveDocument
        Dim SL As Disegno
        Dim EntList As CubeDoc.CubeEntDisPianta = CadDoc.GetEntDisPianta

        Dim m1, m2, x, y As Double
        Dim m01 As Double
        Dim maxX, minX, maxY, minY As Double
        Dim area, sl_area, m3, barx2, bary2 As Double
        Dim tentativi As Short
        Dim m4 As Double
        Dim n1 As Integer
        Dim N_Pti As Short
        Dim SubSt As Short
        Dim det_pti As Boolean
        Dim tent_bis As Boolean
        Dim num_pti_area, pt1, pt2, pt3, h1 As Short
        ' Up to 50 intersections are kept; id_int(n,1) and id_int(n,2) are the start and end
        ' vertex indices of the edge hit by intersection n.
        Dim id_int(50, 2) As Short
        Dim Vet_Area(50) As co2d
        Dim ParS(0) As co2d
        tent_bis = False
        ' The upper bound is the index of the repeated closing vertex, so the polygon has
        ' num_pti_area-1 distinct vertices.
        num_pti_area = VettPtiX.GetUpperBound(0)
        minX = VettPtiX(1)
        maxY = VettPtiY(1)
        maxX = VettPtiX(1)
        minY = VettPtiY(1)
        For h1 = 2 To num_pti_area
            If VettPtiX(h1) < minX Then minX = VettPtiX(h1)
            If VettPtiY(h1) > maxY Then maxY = VettPtiY(h1)
            If VettPtiX(h1) > maxX Then maxX = VettPtiX(h1)
            If VettPtiY(h1) < minY Then minY = VettPtiY(h1)
        Next
        ' The search box grows by ten times its size on each side, so width 4 gives minX-40 to
        ' maxX+40; y is reused here only as scratch.
        y = maxX - minX
        minX = minX - 10 * y
        maxX = maxX + 10 * y
        y = maxY - minY
        minY = minY - 10 * y
        maxY = maxY + 10 * y

        ' The closing vertex is left out of the average so the first vertex is not counted twice.
        barx = 0
        bary = 0
        For subst = 1 To num_pti_area - 1
            barx += (VettPtiX(subst) / (num_pti_area - 1))
            bary += (VettPtiY(subst) / (num_pti_area - 1))
        Next

        ' Types 1 and 2 start the line at the barycenter, parallel (1) or perpendicular (2) to
        ' P1-P2; vertical directions take the slope 9000000000.0.
        If TipoDivArea = 1 Or TipoDivArea = 2 Then
            m3 = barx
            m4 = bary
            If P2x - P1x <> 0 Then
                m1 = (P2y - P1y) / (P2x - P1x)
            Else
                m1 = 9000000000.0
            End If
            If TipoDivArea = 2 Then
                If m1 <> 0 Then
                    m1 = -1 / m1
                Else
                    m1 = 9000000000.0
                End If
            End If
        End If
        ' Type 3 pivots the line on P1 and aims it at a second point (barx2, bary2) that starts at
        ' the barycenter and is moved by the search.
        If TipoDivArea = 3 Then
            m3 = P1x
            m4 = P1y
            barx2 = barx
            bary2 = bary
            If m3 - barx2 <> 0 Then
                m1 = (m4 - bary2) / (m3 - barx2)
            Else
                m1 = 9000000000.0
            End If
            m01 = m1
            ' det_pti picks whether the line is handled as flat (second point moved in Y) or steep
            ' (moved in X), for both the side test and the search.
            If Math.Abs(m1) <= 1 Then
                det_pti = True
            Else
                det_pti = False
            End If
        End If

        For tentativi = 1 To 200

            ' On the last try, type 3 gets one second round of 200 tries with det_pti flipped;
            ' other types, or type 3 after that round, ask whether to keep the unmatched line.
            If tentativi = 200 Then
                If TipoDivArea = 3 And Not tent_bis Then
                    If det_pti Then
                        det_pti = False
                    Else
                        det_pti = True
                    End If
                    ' Continue For raises tentativi back to 1; m1 is restored, but the search
                    ' bounds and the second point keep their last values.
                    tentativi = 0
                    tent_bis = True
                    m1 = m01
                    Continue For
                Else
                    Dim Risp As DialogResult
                    ' The prompt shows the remaining difference between the target and the current
                    ' piece area.
                    Risp = MessageBox.Show(MsgLoader.GetMsg(2067) & " " & var_global.MyOutFormat(adel - sl_area, "0.000", 0) & " , " & MsgLoader.GetMsg(2068), MsgLoader.GetMsg(2069), MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                    If Risp = DialogResult.No Then
                        MessageBox.Show(MsgLoader.GetMsg(2070), MsgLoader.GetMsg(2069), MessageBoxButtons.OK, MessageBoxIcon.Information)
                        idNewEnt = -1
                        ' Refusing ends the sub with idNewEnt -1 and nothing added.
                        Exit Sub
                    End If
                    Exit For
                End If
            Else

                N_Pti = 0
                SubSt = 0
                For pt1 = 1 To num_pti_area - 1
                    If VettPtiX(pt1 + 1) = VettPtiX(pt1) Then
                        m2 = 9000000000.0
                    Else
                        m2 = (VettPtiY(pt1 + 1) - VettPtiY(pt1)) / (VettPtiX(pt1 + 1) - VettPtiX(pt1))
                    End If
                    If Not (m2 = m1) Then
                        ' Solves m1(x-m3)+m4 = m2(x-x1)+y1 for x, the crossing of the cut line
                        ' through (m3, m4) with the edge's supporting line; parallel edges were
                        ' skipped above.
                        x = (m3 * m1 - m4 - VettPtiX(pt1) * m2 + VettPtiY(pt1)) / (m1 - m2)
                        y = x * m1 - m3 * m1 + m4
                        ' The four cases accept the crossing inside the edge's bounding box,
                        ' widened by Teta, whatever the direction of the edge in X and Y.
                        If (VettPtiX(pt1) - var_global.Teta <= x And VettPtiX(pt1 + 1) + var_global.Teta >= x And VettPtiY(pt1) - var_global.Teta <= y And VettPtiY(pt1 + 1) + var_global.Teta >= y) Or (VettPtiX(pt1) + var_global.Teta >= x And VettPtiX(pt1 + 1) - var_global.Teta <= x And VettPtiY(pt1) - var_global.Teta <= y And VettPtiY(pt1 + 1) + var_global.Teta >= y) Or
                            (VettPtiX(pt1) - var_global.Teta <= x And VettPtiX(pt1 + 1) + var_global.Teta >= x And VettPtiY(pt1) + var_global.Teta >= y And VettPtiY(pt1 + 1) - var_global.Teta <= y) Or (VettPtiX(pt1) + var_global.Teta >= x And VettPtiX(pt1 + 1) - var_global.Teta <= x And VettPtiY(pt1) + var_global.Teta >= y And VettPtiY(pt1 + 1) - var_global.Teta <= y) Then

                            N_Pti = N_Pti + 1
                            ' More than 50 crossings overflow id_int and Vet_Area, so the sub
                            ' warns and stops with -1.
                            If N_Pti > 50 Then
                                MessageBox.Show(MsgLoader.GetMsg(2071), MsgLoader.GetMsg(2069), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                N_Pti = 0
                                idNewEnt = -1
                                Exit Sub
                            End If
                            Vet_Area(N_Pti).x = x
                            Vet_Area(N_Pti).y = y
                            id_int(N_Pti, 1) = pt1
                            id_int(N_Pti, 2) = pt1 + 1
                        End If
                    End If
                Next


                ' A vertex joins the piece when it lies on or below a flat line, or on or left of
                ' a steep line, judged by comparing the line's Y or X at that vertex.
                If TipoDivArea = 1 Or TipoDivArea = 2 Then
                    For pt1 = 1 To num_pti_area
                        If Math.Abs(m1) <= 1 Then
                            If VettPtiX(pt1) * m1 - m3 * m1 + m4 >= VettPtiY(pt1) Then
                                MemorizzaCoord(ParS, SubSt, N_Pti, VettPtiX, VettPtiY, id_int, pt1, Vet_Area)
                            End If
                        Else
                            If VettPtiY(pt1) / m1 + m3 - m4 / m1 >= VettPtiX(pt1) Then
                                MemorizzaCoord(ParS, SubSt, N_Pti, VettPtiX, VettPtiY, id_int, pt1, Vet_Area)
                            End If
                        End If
                    Next
                End If

                If TipoDivArea = 3 Then

                    For pt1 = 1 To num_pti_area
                        If det_pti Then
                            If VettPtiX(pt1) * m1 - m3 * m1 + m4 >= VettPtiY(pt1) Then
                                MemorizzaCoord(ParS, SubSt, N_Pti, VettPtiX, VettPtiY, id_int, pt1, Vet_Area)
                            End If
                        Else
                            ' A zero slope would divide by zero in the steep-side test, so it is
                            ' nudged to 0.00001.
                            If m1 = 0 Then m1 = 0.00001
                            If VettPtiY(pt1) / m1 + m3 - m4 / m1 >= VettPtiX(pt1) Then
                                MemorizzaCoord(ParS, SubSt, N_Pti, VettPtiX, VettPtiY, id_int, pt1, Vet_Area)
                            End If
                        End If
                    Next
                End If

                ' ParS is overwritten from index 1 on every try, since SubSt restarts at 0.
                barx = 0
                bary = 0
                sl_area = 0
                area = 0
                For pt1 = 1 To SubSt
                    pt2 = pt1 + 1
                    If pt1 = SubSt Then pt2 = 1
                    barx += ParS(pt1).x / SubSt
                    bary += (ParS(pt1).y) / SubSt
                    ' Trapezoid form of the shoelace formula; the sign of sl_area depends on the
                    ' vertex order.
                    area = (ParS(pt2).x - ParS(pt1).x) * (ParS(pt2).y + ParS(pt1).y)
                    sl_area += area / 2
                Next pt1

                ' Success needs at least two crossings as well as an area within Toll.
                If Math.Abs(adel - sl_area) <= Toll And N_Pti > 1 Then Exit For
            End If

            ' Reached only when the area matches with fewer than two crossings; the sub returns
            ' without adding an entity and leaves idNewEnt as passed in.
            If Math.Abs(adel - sl_area) <= Toll Then Exit Sub

            ' Bisection: when the piece is too large, the line point moves halfway toward the
            ' lower bound and the old position becomes the upper bound, and the reverse when too
            ' small.
            If TipoDivArea = 1 Or TipoDivArea = 2 Then
                If adel < sl_area Then
                    If Math.Abs(m1) <= 1 Then
                        maxY = m4
                        m4 = (minY + m4) / 2
                    Else
                        maxX = m3
                        m3 = (minX + m3) / 2
                    End If
                Else
                    If Math.Abs(m1) <= 1 Then
                        minY = m4
                        m4 = (maxY + m4) / 2
                    Else
                        minX = m3
                        m3 = (maxX + m3) / 2
                    End If
                End If
            ElseIf TipoDivArea = 3 Then
                ' For type 3 only the second point moves, then the slope through P1 is recomputed
                ' below.
                If adel < sl_area Then
                    If det_pti Then
                        maxY = bary2
                        bary2 = (minY + bary2) / 2
                    Else
                        maxX = barx2
                        barx2 = (minX + barx2) / 2
                    End If
                Else
                    If det_pti Then
                        minY = bary2
                        bary2 = (maxY + bary2) / 2
                    Else
                        minX = barx2
                        barx2 = (maxX + barx2) / 2
                    End If
                End If
                If m3 - barx2 <> 0 Then
                    m1 = (m4 - bary2) / (m3 - barx2)
                Else
                    m1 = 9000000000.0
                End If
            Else
                ' Any other TipoDivArea value ends the sub after the first pass.
                Exit Sub
            End If
        Next tentativi

        MessageBox.Show(MsgLoader.GetMsg(2072), MsgLoader.GetMsg(2069), MessageBoxButtons.OK, MessageBoxIcon.Asterisk)

        n1 = EntList.GetCount

        ' The undo record holds code 52, ThpFinCAD and the entity count before the addition.
        var_global.ReindirFileUndo()
        MemUndo.Write(CShort(52))
        MemUndo.Write(var_global.ThpFinCAD)
        MemUndo.Write(n1)
        MemUndo.Close()
        ' idNewEnt becomes the count plus one, the index the new polyline takes when it is
        ' appended last.
        n1 = n1 + 1

        SL = EntList.AddNewEntityOfType(CubeDoc.Types.EntityTypeEnum.Polyline)

        SL.Num = N_Pti
        SL.Layer = var_global.LayerActive
        SL.Colore = var_global.ImpostDis(1)
        SL.TipoLin = var_global.ImpostDis(2)
        SL.Spessore = var_global.ImpostDis(3)


        ' Vertex arrays are 1-based, so index 0 stays unused.
        ReDim SL.Vertex(N_Pti)

        For pt3 = 1 To N_Pti
            SL.Vertex(pt3).x = Vet_Area(pt3).x
            SL.Vertex(pt3).y = Vet_Area(pt3).y
            SL.Vertex(pt3).z = 0#
        Next
        SL.Flag = 0
        idNewEnt = n1
    End Sub

    ''' <summary>
    ''' Appends vertex i of the polygon to ca and, in walking order, the cut points on the edges
    ''' that meet at i, growing the running count S. Example: with crossing 1 on edge 2-3 and
    ''' crossing 2 on edge 3-4, vertex 3 first matches crossing 1 as an edge end, giving IV(1),
    ''' vertex 3, IV(2).
    ''' </summary>
    Private Sub MemorizzaCoord(ByRef ca() As co2d, ByRef S As Short, ByVal T As Short, ByVal VettPtiX() As Double, ByVal VettPtiY() As Double, ByVal id_int(,) As Short, ByVal i As Integer, ByVal IV() As co2d)
        Dim h, h1, h2 As Short
        ' The first crossing that touches i in either role decides which branch runs; crossings
        ' are stored in edge order.
        For h = 1 To T
            If i = id_int(h, 1) Then
                S = S + 2
                ReDim Preserve ca(S)
                ca(S - 1).x = VettPtiX(i)
                ca(S - 1).y = VettPtiY(i)
                ca(S) = IV(h)
                For h1 = 1 To T
                    If i = id_int(h1, 2) Then
                        S = S + 1
                        ReDim Preserve ca(S)
                        ca(S) = IV(h1)
                    End If
                Next h1
                Exit Sub
            ElseIf i = id_int(h, 2) Then
                S = S + 2
                ReDim Preserve ca(S)
                ca(S - 1) = IV(h)
                ca(S).x = VettPtiX(i)
                ca(S).y = VettPtiY(i)
                For h2 = 1 To T

                    If i = id_int(h2, 1) Then
                        S = S + 1
                        ReDim Preserve ca(S)
                        ca(S) = IV(h2)
                    End If

                Next h2
                Exit Sub
            End If
        Next h

        ' A vertex with no crossing on its edges is appended alone.
        S = S + 1
        ReDim Preserve ca(S)
        ca(S).x = VettPtiX(i)
        ca(S).y = VettPtiY(i)
    End Sub

#End Region

#Region "Comando perimetra punti"

    ''' <summary>
    ''' Gift-wrapping outline: from the current point, the next one is the candidate with the
    ''' smallest azimuth, and after the eastmost point is reached the azimuths are turned by pi so
    ''' the return half goes back west.
    ''' </summary>
    Public Sub PerimetraPunti(ByRef idNewEnt As Integer)
        Dim aDoc As CubeDoc.CubeDocument = var_global.getActiveDocument
        Dim La As CubeDoc.CubeLayers = aDoc.GetLayers
        Dim PL As CubeDoc.CubePuntiTopo = aDoc.GetPuntiTopo
        Dim DP As CubeDoc.CubeEntDisPianta = aDoc.GetEntDisPianta

        Dim estrEst, estrOvest, j, nPtiPol, old_At As Integer
        Dim ang As Double
        Dim TrX, [TrY] As Double
        Dim min_ang As Double
        Dim vett(), num_pti_pol As Integer
        Dim ass, pt2, num_pt As Integer
        Dim trov_estr As Boolean
        Dim gesTr As New ThpCAD
        trov_estr = False

        Dim Xmin As CubeDoc.CubePuntoTopo = Nothing
        Dim Xmax As CubeDoc.CubePuntoTopo = Nothing
        Dim At_j_P As CubeDoc.CubePuntoTopo
        Dim old_At_P As CubeDoc.CubePuntoTopo
        Dim SL As CubeDoc.Types.Disegno

        num_pt = PL.GetCount

        ' Seeds both extremes with the first named point on a visible layer; if none qualifies,
        ' both indices stay 0 and the check below catches it.
        For j = 1 To num_pt
            At_j_P = PL.PointByIndex(j)
            If At_j_P.Nome <> "" And La.IsLayerVisible(At_j_P.Layer) Then
                estrOvest = j
                estrEst = j
                Xmin = At_j_P
                Xmax = At_j_P
                Exit For
            End If
        Next


        num_pt = PL.GetCount

        For j = 1 To num_pt
            At_j_P = PL.PointByIndex(j)
            If At_j_P.Nome <> "" And La.IsLayerVisible(At_j_P.Layer) Then

                ' Strict comparisons keep the lowest index among points with equal X.
                If At_j_P.Pos.x > Xmax.Pos.x Then
                    estrEst = j
                    Xmax = At_j_P
                End If

                If At_j_P.Pos.x < Xmin.Pos.x Then
                    estrOvest = j
                    Xmin = At_j_P
                End If

            End If
        Next

        ' Stops with -1 when no point qualifies or all qualifying points share the westmost and
        ' eastmost choice.
        If estrOvest = estrEst Or estrOvest = 0 Or estrEst = 0 Then
            MessageBox.Show(MsgLoader.GetMsg(2073), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            gesTr = Nothing
            idNewEnt = -1
            Exit Sub
        Else

            old_At = estrOvest
            old_At_P = Xmin
            ReDim vett(1)
            vett(1) = estrOvest
            Do
                min_ang = 1000
                num_pt = PL.GetCount

                For j = 1 To num_pt
                    At_j_P = PL.PointByIndex(j)
                    If At_j_P.Nome <> "" And La.IsLayerVisible(At_j_P.Layer) Then
                        If Not j = old_At Then
                            TrX = At_j_P.Pos.x - old_At_P.Pos.x
                            [TrY] = At_j_P.Pos.y - old_At_P.Pos.y

                            gesTr.Azimut(TrX, [TrY], ang)
                            ' Turning the azimuth by pi and wrapping it below 2pi makes the same
                            ' smallest-angle rule follow the hull back to the start.
                            If trov_estr Then
                                ang += 3.141592653589793
                                If ang >= 6.283185307179586 Then ang -= 6.283185307179586
                            End If

                            If ang < min_ang Then
                                min_ang = ang
                                nPtiPol = j
                            End If
                        End If
                    End If
                Next
                ' vett is 1-based and ends with estrOvest again, so the outline's last vertex
                ' repeats its first.
                ass = UBound(vett)
                ReDim Preserve vett(ass + 1)
                vett(ass + 1) = nPtiPol
                ' Reaching estrOvest closes the outline; reaching estrEst switches to the return
                ' half.
                If nPtiPol = estrOvest Then
                    Exit Do
                ElseIf nPtiPol = estrEst Then
                    trov_estr = True
                End If
                old_At = nPtiPol
                old_At_P = PL.PointByIndex(old_At)
            Loop

            num_pti_pol = vett.GetUpperBound(0)

            ' The count includes the repeated closing index, so two distinct points give west,
            ' east, west and three entries.
            If num_pti_pol <= 2 Then
                MessageBox.Show(MsgLoader.GetMsg(2074), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                gesTr = Nothing
                idNewEnt = -1
                Exit Sub
            End If

            Dim num_ent As Integer
            num_ent = DP.GetCount

            var_global.ReindirFileUndo()
            ' The undo record holds code 1, ThpFinCAD and the entity count before the addition.
            MemUndo.Write(CShort(1))
            MemUndo.Write(var_global.ThpFinCAD)
            MemUndo.Write(num_ent)
            MemUndo.Close()
            num_ent = num_ent + 1

            SL = DP.AddNewEntityOfType(CubeDoc.Types.EntityTypeEnum.Polyline)

            SL.Colore = var_global.ImpostDis(1)
            SL.TipoLin = var_global.ImpostDis(2)
            SL.Spessore = var_global.ImpostDis(3)
            SL.Num = num_pti_pol
            SL.Layer = var_global.LayerActive
            ' Flag 1 is set here, while DivisioneArea sets 0 on its cut line.
            SL.Flag = 1
            ReDim SL.Vertex(num_pti_pol)

            For pt2 = 1 To num_pti_pol
                SL.Vertex(pt2) = PL.PointByIndex(vett(pt2)).Pos
            Next
            ' Count plus one, the index the new polyline takes when it is appended last.
            idNewEnt = num_ent
            gesTr = Nothing

        End If

    End Sub

#End Region

End Class

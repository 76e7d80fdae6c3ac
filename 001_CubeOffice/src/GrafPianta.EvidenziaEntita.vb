' Draws a highlight marker on whichever notable point of a selected plan entity lies under the
' cursor. The single method fetches the entity by index from the active document and builds the
' snap candidates for its type, such as vertices, segment midpoints, centres, barycentres,
' dimension text points and path arrows, all in plan coordinates. It tests each candidate against
' the cursor with SiPuntoSel, using the dim_sa setting as tolerance and a fixed order per type.
' The first hit is converted with RealToScreenX/RealToScreenY and painted into the caller's
' Graphics buffer, and the method returns at once, so each call draws at most one marker.
Imports System.Math
Imports CubeDoc
Imports CubeDoc.Types

Partial Public Class GrafPianta
#Region "Disegno Punti Notevoli (Lenti)"
    ''' <summary>
    ''' cdsx and cdsy are passed to SiPuntoSel next to plan-space points, so they are the cursor in
    ''' the same plan coordinates. BufferGr is only drawn on here, never disposed. idEnt must be an
    ''' index EntDisPiantaByIndex accepts.
    ''' </summary>
    Public Sub EvidenziaPuntoNotevoliEnt(ByVal idEnt As Integer, ByVal cdsx As Single, ByVal cdsy As Single, ByVal BufferGr As Graphics)

        ' Only Sel, Tipo, Num, Flag and Vertex of this entity are read, and the meaning of each
        ' Vertex slot changes with Tipo, as each Case below shows.
        Dim Disegno1 As Types.Disegno = var_global.getActiveDocument.GetEntDisPianta.EntDisPiantaByIndex(idEnt)
        ' Only selected entities get highlighted; when Sel is False no brush or helper is created
        ' and nothing is drawn.
        If Disegno1.Sel Then
            ' Scratch candidate points in plan coordinates. Slots 1 to 5 are used and slot 0 never
            ' is; many cases reuse slot 1 for every candidate in turn.
            Dim PuntoNot(7) As Types.co2d
            ' Opaque red brush shared by all markers. Each hit path disposes it right before Exit
            ' Sub, and the fall-through path disposes it after End Select.
            Dim Pennello As New SolidBrush(Color.FromArgb(255, 250, 0, 0))
            ' Hit tolerance, handed unchanged to every SiPuntoSel call below.
            Dim pDistSa As Short = My.Settings.dim_sa
            ' Used only for Azimut, which returns a segment's direction through its third
            ' argument; the angle is then applied with x = Sin and y = Cos.
            Dim ThpCAD As New ThpCAD

            '****************************************************************************************************
            Select Case Disegno1.Tipo
                ' Segment: endpoints Vertex(1), Vertex(2) and their midpoint, tested in that
                ' order, so an endpoint wins over the midpoint when both are within tolerance.
                ' E.g. (0,0) to (4,2) gives midpoint (2,1).
                Case 1  ' CUBO OFFICE_LINEA (quote sotto riga)
                    PuntoNot(1).x = Disegno1.Vertex(1).x            ' Punto 1 riga
                    PuntoNot(1).y = Disegno1.Vertex(1).y
                    PuntoNot(2).x = Disegno1.Vertex(2).x            ' Punto 2 riga
                    PuntoNot(2).y = Disegno1.Vertex(2).y
                    PuntoNot(3).x = (PuntoNot(1).x + PuntoNot(2).x) / 2     ' Punto centro riga
                    PuntoNot(3).y = (PuntoNot(1).y + PuntoNot(2).y) / 2
                    For i = 1 To 3
                        If SiPuntoSel(PuntoNot(i).x, PuntoNot(i).y, cdsx, cdsy, pDistSa) Then
                            ' Square marker 10 pixels wide; subtracting 5 from the screen position
                            ' centres it on the point. Disposing and exiting here makes the first
                            ' matching candidate the only one highlighted.
                            BufferGr.FillRectangle(Pennello, RealToScreenX(PuntoNot(i).x) - 5, RealToScreenY(PuntoNot(i).y) - 5, 10, 10)
                            Pennello.Dispose()
                            Exit Sub
                        End If
                    Next
                ' Absolute dimension: Vertex(1) is the centre and Vertex(2).x a distance laid off
                ' both ways along each axis, giving a cross of five points. E.g. Vertex(1) =
                ' (10,20) and Vertex(2).x = 2 give (10,20), (12,20), (8,20), (10,22), (10,18).
                Case 3 ' CUBO OFFICE_QUOTA ASSOLUTA
                    PuntoNot(1).x = Disegno1.Vertex(1).x            ' Punto 1 
                    PuntoNot(1).y = Disegno1.Vertex(1).y
                    PuntoNot(2).x = Disegno1.Vertex(1).x + Disegno1.Vertex(2).x
                    PuntoNot(2).y = Disegno1.Vertex(1).y
                    PuntoNot(3).x = Disegno1.Vertex(1).x - Disegno1.Vertex(2).x
                    PuntoNot(3).y = Disegno1.Vertex(1).y
                    PuntoNot(4).x = Disegno1.Vertex(1).x
                    PuntoNot(4).y = Disegno1.Vertex(1).y + Disegno1.Vertex(2).x
                    PuntoNot(5).x = Disegno1.Vertex(1).x
                    PuntoNot(5).y = Disegno1.Vertex(1).y - Disegno1.Vertex(2).x
                    ' The centre comes first, so when the distance is zero all five points
                    ' coincide and only the centre can be marked.
                    For i = 1 To 5
                        If SiPuntoSel(PuntoNot(i).x, PuntoNot(i).y, cdsx, cdsy, pDistSa) Then
                            BufferGr.FillRectangle(Pennello, RealToScreenX(PuntoNot(i).x) - 5, RealToScreenY(PuntoNot(i).y) - 5, 10, 10)
                            Pennello.Dispose()
                            Exit Sub
                        End If
                    Next
                ' Level dimension on an arc: centre Vertex(1), radius Vertex(2).x, start angle
                ' Vertex(2).y and sweep Vertex(2).z in radians, each angle turned a further
                ' quarter turn. E.g. radius 5, start 0 and sweep PI give start (x+5, y), end (x-5,
                ' y) and text point at half sweep (x, y-5).
                Case 4 ' CUBO OFFICE_QUOTA DISLIVELLO      
                    PuntoNot(1).x = Disegno1.Vertex(1).x                    ' Punto ini 
                    PuntoNot(1).y = Disegno1.Vertex(1).y
                    PuntoNot(2).x = Disegno1.Vertex(1).x + Disegno1.Vertex(2).x * Sin(Disegno1.Vertex(2).y + 0.5 * PI) ' Punto centro quota
                    PuntoNot(2).y = Disegno1.Vertex(1).y + Disegno1.Vertex(2).x * Cos(Disegno1.Vertex(2).y + 0.5 * PI)
                    PuntoNot(3).x = Disegno1.Vertex(1).x + Disegno1.Vertex(2).x * Sin(Disegno1.Vertex(2).y + Disegno1.Vertex(2).z + 0.5 * PI)     ' Punto finale quota 
                    PuntoNot(3).y = Disegno1.Vertex(1).y + Disegno1.Vertex(2).x * Cos(Disegno1.Vertex(2).y + Disegno1.Vertex(2).z + 0.5 * PI)
                    PuntoNot(4).x = Disegno1.Vertex(1).x + Disegno1.Vertex(2).x * Sin(Disegno1.Vertex(2).y + (Disegno1.Vertex(2).z / 2) + 0.5 * PI) ' Punto centro testo
                    PuntoNot(4).y = Disegno1.Vertex(1).y + Disegno1.Vertex(2).x * Cos(Disegno1.Vertex(2).y + (Disegno1.Vertex(2).z / 2) + 0.5 * PI)
                    ' Centre first, then start, end and text points; the first one within
                    ' tolerance wins.
                    For i = 1 To 4
                        If SiPuntoSel(PuntoNot(i).x, PuntoNot(i).y, cdsx, cdsy, pDistSa) Then
                            BufferGr.FillRectangle(Pennello, RealToScreenX(PuntoNot(i).x) - 5, RealToScreenY(PuntoNot(i).y) - 5, 10, 10)
                            Pennello.Dispose()
                            Exit Sub
                        End If
                    Next
                ' Text entity: only the insertion point Vertex(1) is offered.
                Case 5 ' TESTO ITALIC CUBO OFFICE (punto inserimento)
                    PuntoNot(1).x = Disegno1.Vertex(1).x            ' Punto iserimento
                    PuntoNot(1).y = Disegno1.Vertex(1).y
                    If SiPuntoSel(PuntoNot(1).x, PuntoNot(1).y, cdsx, cdsy, pDistSa) Then
                        BufferGr.FillRectangle(Pennello, RealToScreenX(PuntoNot(1).x) - 5, RealToScreenY(PuntoNot(1).y) - 5, 10, 10)
                        Pennello.Dispose()
                        Exit Sub
                    End If
                ' Every vertex from 1 to Num is tested, then the barycentre. With Num of 0 the
                ' loop is skipped and only the barycentre test runs.
                Case 6
                    For i = 1 To Disegno1.Num
                        PuntoNot(1).x = Disegno1.Vertex(i).x            ' Punto iserimento
                        PuntoNot(1).y = Disegno1.Vertex(i).y
                        If SiPuntoSel(PuntoNot(1).x, PuntoNot(1).y, cdsx, cdsy, pDistSa) Then
                            BufferGr.FillRectangle(Pennello, RealToScreenX(PuntoNot(1).x) - 5, RealToScreenY(PuntoNot(1).y) - 5, 10, 10)
                            Pennello.Dispose()
                            Exit Sub
                        End If
                    Next i
                    ' The test below reads PuntoNot(1) right after this call, so the barycentre
                    ' must come back through these arguments; otherwise the last vertex is simply
                    ' tested again.
                    BaricPoliline(Disegno1, PuntoNot(1).x, PuntoNot(1).y, 0)
                    If SiPuntoSel(PuntoNot(1).x, PuntoNot(1).y, cdsx, cdsy, pDistSa) Then
                        BufferGr.FillRectangle(Pennello, RealToScreenX(PuntoNot(1).x) - 5, RealToScreenY(PuntoNot(1).y) - 5, 10, 10)
                        Pennello.Dispose()
                        Exit Sub
                    End If

                ' Open polyline: each vertex is followed by the midpoint of the segment to the
                ' next vertex, giving the order V1, M12, V2, M23 and so on, so a vertex beats the
                ' midpoint after it. The barycentre comes next, then, when Flag is 0, the two
                ' direction arrows.
                Case 8
                    For i = 1 To Disegno1.Num
                        PuntoNot(1).x = Disegno1.Vertex(i).x            ' Punto iserimento
                        PuntoNot(1).y = Disegno1.Vertex(i).y
                        If SiPuntoSel(PuntoNot(1).x, PuntoNot(1).y, cdsx, cdsy, pDistSa) Then
                            BufferGr.FillRectangle(Pennello, RealToScreenX(PuntoNot(1).x) - 5, RealToScreenY(PuntoNot(1).y) - 5, 10, 10)
                            Pennello.Dispose()
                            Exit Sub
                        End If
                        ' The last vertex has no following segment; this guard keeps Vertex(i + 1)
                        ' within 1 to Num.
                        If i < Disegno1.Num Then
                            ' Punti medi
                            PuntoNot(1).x = (Disegno1.Vertex(i).x + Disegno1.Vertex(i + 1).x) / 2
                            PuntoNot(1).y = (Disegno1.Vertex(i).y + Disegno1.Vertex(i + 1).y) / 2
                            If SiPuntoSel(PuntoNot(1).x, PuntoNot(1).y, cdsx, cdsy, pDistSa) Then
                                ' Midpoints get a round 12-pixel marker, centred by the -6 offset,
                                ' so they look different from the square vertex markers.
                                BufferGr.FillEllipse(Pennello, RealToScreenX(PuntoNot(1).x) - 6, RealToScreenY(PuntoNot(1).y) - 6, 12, 12)
                                Pennello.Dispose()
                                Exit Sub
                            End If
                        End If
                    Next i
                    BaricPoliline(Disegno1, PuntoNot(1).x, PuntoNot(1).y, 0)
                    If SiPuntoSel(PuntoNot(1).x, PuntoNot(1).y, cdsx, cdsy, pDistSa) Then
                        BufferGr.FillRectangle(Pennello, RealToScreenX(PuntoNot(1).x) - 5, RealToScreenY(PuntoNot(1).y) - 5, 10, 10)
                        Pennello.Dispose()
                        Exit Sub
                    End If
                    ' Arrows are offered only when Flag is 0. They read Vertex(2) and Vertex(Num -
                    ' 1), so the polyline needs at least two vertices here.
                    If Disegno1.Flag = 0 Then
                        Dim az As Double
                        ' Freccia percorso inizio
                        ThpCAD.Azimut(Disegno1.Vertex(2).x - Disegno1.Vertex(1).x, Disegno1.Vertex(2).y - Disegno1.Vertex(1).y, az)
                        ' The arrow's hit point lies 15/FattScreen plan units behind Vertex(1),
                        ' against the first segment's direction az. With az = 0 (Sin 0, Cos 1) it
                        ' is (x1, y1 - 15/FattScreen).
                        PuntoNot(1).x = Disegno1.Vertex(1).x - 15 / FattScreen * Sin(az)
                        PuntoNot(1).y = Disegno1.Vertex(1).y - 15 / FattScreen * Cos(az)
                        If SiPuntoSel(PuntoNot(1).x, PuntoNot(1).y, cdsx, cdsy, pDistSa) Then
                            Dim pointf(3) As PointF
                            ' The drawn arrow is anchored closer to the vertex, at 10/FattScreen,
                            ' while the hit test used 15/FattScreen.
                            PuntoNot(1).x = Disegno1.Vertex(1).x - 10 / FattScreen * Sin(az)
                            PuntoNot(1).y = Disegno1.Vertex(1).y - 10 / FattScreen * Cos(az)
                            ' Triangle built in screen pixels: a 12-pixel base across the
                            ' direction (plus and minus 6 along az + PI/2) and a tip 14 pixels
                            ' along az + PI. Tracing az = 0 from anchor (sx, sy) gives base
                            ' corners (sx+6, sy) and (sx-6, sy) and tip (sx, sy+14).
                            pointf(0).X = CSng(RealToScreenX(PuntoNot(1).x) + 6 * Sin(az + PI / 2))
                            pointf(0).Y = CSng(RealToScreenY(PuntoNot(1).y) - 6 * Cos(az + PI / 2))
                            pointf(1).X = CSng(RealToScreenX(PuntoNot(1).x) + 14 * Sin(az + PI))
                            pointf(1).Y = CSng(RealToScreenY(PuntoNot(1).y) - 14 * Cos(az + PI))
                            pointf(2).X = CSng(RealToScreenX(PuntoNot(1).x) - 6 * Sin(az + PI / 2))
                            pointf(2).Y = CSng(RealToScreenY(PuntoNot(1).y) + 6 * Cos(az + PI / 2))
                            ' The first corner is repeated to close the outline passed to
                            ' FillPolygon.
                            pointf(3) = pointf(0)
                            BufferGr.FillPolygon(Pennello, pointf)
                            Pennello.Dispose()
                            Exit Sub
                        End If
                        ' Freccia percorso fine
                        ThpCAD.Azimut(Disegno1.Vertex(Disegno1.Num).x - Disegno1.Vertex(Disegno1.Num - 1).x, Disegno1.Vertex(Disegno1.Num).y - Disegno1.Vertex(Disegno1.Num - 1).y, az)
                        ' The end arrow uses the last segment's direction, Vertex(Num-1) to
                        ' Vertex(Num), and sits 15/FattScreen beyond the last vertex.
                        PuntoNot(1).x = Disegno1.Vertex(Disegno1.Num).x + 15 / FattScreen * Sin(az)
                        PuntoNot(1).y = Disegno1.Vertex(Disegno1.Num).y + 15 / FattScreen * Cos(az)
                        If SiPuntoSel(PuntoNot(1).x, PuntoNot(1).y, cdsx, cdsy, pDistSa) Then
                            Dim pointF(3) As PointF
                            PuntoNot(1).x = Disegno1.Vertex(Disegno1.Num).x + 10 / FattScreen * Sin(az)
                            PuntoNot(1).y = Disegno1.Vertex(Disegno1.Num).y + 10 / FattScreen * Cos(az)
                            pointF(0).X = CSng(RealToScreenX(PuntoNot(1).x) + 6 * Sin(az + PI / 2))
                            pointF(0).Y = CSng(RealToScreenY(PuntoNot(1).y) - 6 * Cos(az + PI / 2))
                            ' The tip sign is flipped here: -14*Sin(az+PI) equals +14*Sin(az). For
                            ' az = 0 the tip lands at (sx, sy-14), opposite to the start arrow's
                            ' tip at sy+14.
                            pointF(1).X = CSng(RealToScreenX(PuntoNot(1).x) - 14 * Sin(az + PI))
                            pointF(1).Y = CSng(RealToScreenY(PuntoNot(1).y) + 14 * Cos(az + PI))
                            pointF(2).X = CSng(RealToScreenX(PuntoNot(1).x) - 6 * Sin(az + PI / 2))
                            pointF(2).Y = CSng(RealToScreenY(PuntoNot(1).y) + 6 * Cos(az + PI / 2))
                            pointF(3) = pointF(0)
                            BufferGr.FillPolygon(Pennello, pointF)
                            Pennello.Dispose()
                            Exit Sub
                        End If
                    End If
                ' Image frame: three corners Vertex(1) to Vertex(3), then their average. E.g.
                ' (0,0), (6,0) and (0,3) give centre (2,1).
                Case 9 ' PyImages    
                    For i = 1 To 3 ' Punti bordo
                        PuntoNot(1).x = Disegno1.Vertex(i).x
                        PuntoNot(1).y = Disegno1.Vertex(i).y
                        If SiPuntoSel(PuntoNot(1).x, PuntoNot(1).y, cdsx, cdsy, pDistSa) Then
                            BufferGr.FillRectangle(Pennello, RealToScreenX(PuntoNot(1).x) - 5, RealToScreenY(PuntoNot(1).y) - 5, 10, 10)
                            Pennello.Dispose()
                            Exit Sub
                        End If
                    Next

                    ' Punto medio
                    PuntoNot(1).x = (Disegno1.Vertex(1).x + Disegno1.Vertex(2).x + Disegno1.Vertex(3).x) / 3
                    PuntoNot(1).y = (Disegno1.Vertex(1).y + Disegno1.Vertex(2).y + Disegno1.Vertex(3).y) / 3
                    If SiPuntoSel(PuntoNot(1).x, PuntoNot(1).y, cdsx, cdsy, pDistSa) Then
                        BufferGr.FillRectangle(Pennello, RealToScreenX(PuntoNot(1).x) - 5, RealToScreenY(PuntoNot(1).y) - 5, 10, 10)
                        Pennello.Dispose()
                        Exit Sub
                    End If

                ' Dimension text: insertion point Vertex(1), then a point half of Vertex(0).x away
                ' at angle Vertex(2).y plus a quarter turn. With Vertex(0).x = 4 and Vertex(2).y =
                ' 0, Sin(PI/2) = 1 and Cos = 0, so the second point is (x1+2, y1).
                Case 10 'CUBO OFFICE_TESTO QUOTA DISLIVELLO e QUOTA
                    PuntoNot(1).x = Disegno1.Vertex(1).x
                    PuntoNot(1).y = Disegno1.Vertex(1).y
                    If SiPuntoSel(PuntoNot(1).x, PuntoNot(1).y, cdsx, cdsy, pDistSa) Then
                        BufferGr.FillRectangle(Pennello, RealToScreenX(PuntoNot(1).x) - 5, RealToScreenY(PuntoNot(1).y) - 5, 10, 10)
                        Pennello.Dispose()
                        Exit Sub
                    End If
                    ' Vertex(2).y holds the angle here, the same slot the Tipo 4 case reads as its
                    ' start angle.
                    PuntoNot(1).x = Disegno1.Vertex(1).x + (Disegno1.Vertex(0).x * 0.5 * Sin(Disegno1.Vertex(2).y + 0.5 * PI))
                    PuntoNot(1).y = Disegno1.Vertex(1).y + (Disegno1.Vertex(0).x * 0.5 * Cos(Disegno1.Vertex(2).y + 0.5 * PI))
                    If SiPuntoSel(PuntoNot(1).x, PuntoNot(1).y, cdsx, cdsy, pDistSa) Then
                        BufferGr.FillRectangle(Pennello, RealToScreenX(PuntoNot(1).x) - 5, RealToScreenY(PuntoNot(1).y) - 5, 10, 10)
                        Pennello.Dispose()
                        Exit Sub
                    End If
                ' Open polyline: vertices then barycentre, in the same order as the Tipo 6 case,
                ' with no midpoints or arrows.
                Case 7 ' CUBO OFFICE_POLIGONALE APERTA  SCALA
                    For i = 1 To Disegno1.Num
                        PuntoNot(1).x = Disegno1.Vertex(i).x            ' Punti polilinea
                        PuntoNot(1).y = Disegno1.Vertex(i).y
                        If SiPuntoSel(PuntoNot(1).x, PuntoNot(1).y, cdsx, cdsy, pDistSa) Then
                            BufferGr.FillRectangle(Pennello, RealToScreenX(PuntoNot(1).x) - 5, RealToScreenY(PuntoNot(1).y) - 5, 10, 10)
                            Pennello.Dispose()
                            Exit Sub
                        End If
                    Next i
                    ' PuntoNot(1) still holds the last vertex from the loop; the test below
                    ' examines the barycentre only if this call stores it there.
                    BaricPoliline(Disegno1, PuntoNot(1).x, PuntoNot(1).y, 0)
                    If SiPuntoSel(PuntoNot(1).x, PuntoNot(1).y, cdsx, cdsy, pDistSa) Then
                        BufferGr.FillRectangle(Pennello, RealToScreenX(PuntoNot(1).x) - 5, RealToScreenY(PuntoNot(1).y) - 5, 10, 10)
                        Pennello.Dispose()
                        Exit Sub
                    End If
                ' Aligned dimension: both endpoints, their midpoint, and a text point offset by
                ' Vertex(0), whose anchor depends on the segment azimuth.
                Case 11 ' CUBO OFFICE_QUOTA ALLINEATA con quota sotto riga
                    PuntoNot(1).x = Disegno1.Vertex(1).x            ' Punto 1 riga
                    PuntoNot(1).y = Disegno1.Vertex(1).y
                    PuntoNot(2).x = Disegno1.Vertex(2).x            ' Punto 2 riga
                    PuntoNot(2).y = Disegno1.Vertex(2).y
                    PuntoNot(3).x = (PuntoNot(1).x + PuntoNot(2).x) / 2     ' Punto centro riga
                    PuntoNot(3).y = (PuntoNot(1).y + PuntoNot(2).y) / 2
                    Dim Az As Double
                    ThpCAD.Azimut(Disegno1.Vertex(2).x - Disegno1.Vertex(1).x, Disegno1.Vertex(2).y - Disegno1.Vertex(1).y, Az)
                    ' For Az in [0, PI] Vertex(0) is added to the second endpoint, otherwise it is
                    ' subtracted from the first. E.g. with Vertex(0) = (1,1), Az = PI/2 gives end
                    ' + (1,1) and Az = 3*PI/2 gives start - (1,1); Az of exactly 0 or PI takes the
                    ' first branch.
                    If Az >= 0 And Az <= PI Then
                        PuntoNot(4).x = PuntoNot(2).x + Disegno1.Vertex(0).x
                        PuntoNot(4).y = PuntoNot(2).y + Disegno1.Vertex(0).y
                    Else
                        PuntoNot(4).x = PuntoNot(1).x - Disegno1.Vertex(0).x
                        PuntoNot(4).y = PuntoNot(1).y - Disegno1.Vertex(0).y
                    End If
                    ' All four slots are filled before this loop, so the order is endpoints,
                    ' midpoint, then text point.
                    For i = 1 To 4 ' controllo se hit con i punti di quota
                        If SiPuntoSel(PuntoNot(i).x, PuntoNot(i).y, cdsx, cdsy, pDistSa) Then
                            BufferGr.FillRectangle(Pennello, RealToScreenX(PuntoNot(i).x) - 5, RealToScreenY(PuntoNot(i).y) - 5, 10, 10)
                            Pennello.Dispose()
                            Exit Sub
                        End If
                    Next
                    ' Freccia percorso inizio
                    ThpCAD.Azimut(Disegno1.Vertex(2).x - Disegno1.Vertex(1).x, Disegno1.Vertex(2).y - Disegno1.Vertex(1).y, Az)
                    ' Az is recomputed from the same endpoints as above, so its value is
                    ' unchanged; both arrows use this one direction because the dimension has a
                    ' single segment.
                    PuntoNot(1).x = Disegno1.Vertex(1).x - 15 / FattScreen * Sin(Az)
                    PuntoNot(1).y = Disegno1.Vertex(1).y - 15 / FattScreen * Cos(Az)
                    If SiPuntoSel(PuntoNot(1).x, PuntoNot(1).y, cdsx, cdsy, pDistSa) Then
                        Dim pointf(3) As PointF
                        PuntoNot(1).x = Disegno1.Vertex(1).x - 10 / FattScreen * Sin(Az)
                        PuntoNot(1).y = Disegno1.Vertex(1).y - 10 / FattScreen * Cos(Az)
                        pointf(0).X = CSng(RealToScreenX(PuntoNot(1).x) + 6 * Sin(Az + PI / 2))
                        pointf(0).Y = CSng(RealToScreenY(PuntoNot(1).y) - 6 * Cos(Az + PI / 2))
                        pointf(1).X = CSng(RealToScreenX(PuntoNot(1).x) + 14 * Sin(Az + PI))
                        pointf(1).Y = CSng(RealToScreenY(PuntoNot(1).y) - 14 * Cos(Az + PI))
                        pointf(2).X = CSng(RealToScreenX(PuntoNot(1).x) - 6 * Sin(Az + PI / 2))
                        pointf(2).Y = CSng(RealToScreenY(PuntoNot(1).y) + 6 * Cos(Az + PI / 2))
                        pointf(3) = pointf(0)
                        BufferGr.FillPolygon(Pennello, pointf)
                        Pennello.Dispose()
                        Exit Sub
                    End If
                    ' Freccia percorso fine
                    PuntoNot(1).x = Disegno1.Vertex(2).x + 15 / FattScreen * Sin(Az)
                    ' The end arrow sits beyond Vertex(2), the second endpoint, reusing Az with no
                    ' new Azimut call.
                    PuntoNot(1).y = Disegno1.Vertex(2).y + 15 / FattScreen * Cos(Az)
                    If SiPuntoSel(PuntoNot(1).x, PuntoNot(1).y, cdsx, cdsy, pDistSa) Then
                        Dim pointF(3) As PointF
                        PuntoNot(1).x = Disegno1.Vertex(2).x + 10 / FattScreen * Sin(Az)
                        PuntoNot(1).y = Disegno1.Vertex(2).y + 10 / FattScreen * Cos(Az)
                        pointF(0).X = CSng(RealToScreenX(PuntoNot(1).x) + 6 * Sin(Az + PI / 2))
                        pointF(0).Y = CSng(RealToScreenY(PuntoNot(1).y) - 6 * Cos(Az + PI / 2))
                        pointF(1).X = CSng(RealToScreenX(PuntoNot(1).x) - 14 * Sin(Az + PI))
                        pointF(1).Y = CSng(RealToScreenY(PuntoNot(1).y) + 14 * Cos(Az + PI))
                        pointF(2).X = CSng(RealToScreenX(PuntoNot(1).x) - 6 * Sin(Az + PI / 2))
                        pointF(2).Y = CSng(RealToScreenY(PuntoNot(1).y) + 6 * Cos(Az + PI / 2))
                        pointF(3) = pointF(0)
                        BufferGr.FillPolygon(Pennello, pointF)
                        Pennello.Dispose()
                        Exit Sub
                    End If
                ' Section: the candidates are the fixed vertex slots 1, 2, 7, 8 and 9, so Vertex
                ' must reach index 9 for this type.
                Case 12 'CUBO OFFICE SEZIONE
                    PuntoNot(1).x = Disegno1.Vertex(1).x
                    PuntoNot(1).y = Disegno1.Vertex(1).y
                    PuntoNot(2).x = Disegno1.Vertex(2).x
                    PuntoNot(2).y = Disegno1.Vertex(2).y
                    PuntoNot(3).x = Disegno1.Vertex(7).x
                    PuntoNot(3).y = Disegno1.Vertex(7).y
                    PuntoNot(4).x = Disegno1.Vertex(8).x
                    PuntoNot(4).y = Disegno1.Vertex(8).y
                    PuntoNot(5).x = Disegno1.Vertex(9).x
                    PuntoNot(5).y = Disegno1.Vertex(9).y
                    For i = 1 To 5 ' controllo se hit con i punti di quota
                        If SiPuntoSel(PuntoNot(i).x, PuntoNot(i).y, cdsx, cdsy, pDistSa) Then
                            BufferGr.FillRectangle(Pennello, RealToScreenX(PuntoNot(i).x) - 5, RealToScreenY(PuntoNot(i).y) - 5, 10, 10)
                            Pennello.Dispose()
                            Exit Sub
                        End If
                    Next
                ' Closed polyline: vertices interleaved with midpoints as in Tipo 8, but only
                ' between consecutive vertices, so the Num-to-1 edge gets no midpoint. Then come
                ' the barycentre, a text point, and both arrows with no Flag check.
                Case 13 'CUBO OFFICE_POLIGONALE CHIUSA
                    For i = 1 To Disegno1.Num
                        PuntoNot(1).x = Disegno1.Vertex(i).x            ' Punti polilinea
                        PuntoNot(1).y = Disegno1.Vertex(i).y
                        If SiPuntoSel(PuntoNot(1).x, PuntoNot(1).y, cdsx, cdsy, pDistSa) Then
                            BufferGr.FillRectangle(Pennello, RealToScreenX(PuntoNot(1).x) - 5, RealToScreenY(PuntoNot(1).y) - 5, 10, 10)
                            Pennello.Dispose()
                            Exit Sub
                        End If
                        If i < Disegno1.Num Then
                            ' Punti medi
                            PuntoNot(1).x = (Disegno1.Vertex(i).x + Disegno1.Vertex(i + 1).x) / 2
                            PuntoNot(1).y = (Disegno1.Vertex(i).y + Disegno1.Vertex(i + 1).y) / 2
                            If SiPuntoSel(PuntoNot(1).x, PuntoNot(1).y, cdsx, cdsy, pDistSa) Then
                                BufferGr.FillEllipse(Pennello, RealToScreenX(PuntoNot(1).x) - 6, RealToScreenY(PuntoNot(1).y) - 6, 12, 12)
                                Pennello.Dispose()
                                Exit Sub
                            End If
                        End If
                    Next i
                    ' As in the other polyline cases, the test below sees the barycentre only if
                    ' this call writes it into PuntoNot(1).
                    BaricPoliline(Disegno1, PuntoNot(1).x, PuntoNot(1).y, 0)
                    If SiPuntoSel(PuntoNot(1).x, PuntoNot(1).y, cdsx, cdsy, pDistSa) Then
                        BufferGr.FillRectangle(Pennello, RealToScreenX(PuntoNot(1).x) - 5, RealToScreenY(PuntoNot(1).y) - 5, 10, 10)
                        Pennello.Dispose()
                        Exit Sub
                    End If
                    Dim az As Double
                    ThpCAD.Azimut(Disegno1.Vertex(Disegno1.Num).x - Disegno1.Vertex(Disegno1.Num - 1).x, Disegno1.Vertex(Disegno1.Num).y - Disegno1.Vertex(Disegno1.Num - 1).y, az)
                    ' The last segment's azimuth picks the text point: in [0, PI] Vertex(0) is
                    ' added to the last vertex, otherwise it is subtracted from the first,
                    ' following the same rule as the aligned dimension.
                    If az >= 0 And az <= PI Then
                        PuntoNot(1).x = Disegno1.Vertex(Disegno1.Num).x + Disegno1.Vertex(0).x
                        PuntoNot(1).y = Disegno1.Vertex(Disegno1.Num).y + Disegno1.Vertex(0).y
                    Else
                        PuntoNot(1).x = Disegno1.Vertex(1).x - Disegno1.Vertex(0).x
                        PuntoNot(1).y = Disegno1.Vertex(1).y - Disegno1.Vertex(0).y
                    End If
                    If SiPuntoSel(PuntoNot(1).x, PuntoNot(1).y, cdsx, cdsy, pDistSa) Then
                        BufferGr.FillRectangle(Pennello, RealToScreenX(PuntoNot(1).x) - 5, RealToScreenY(PuntoNot(1).y) - 5, 10, 10)
                        Pennello.Dispose()
                        Exit Sub
                    End If
                    ' Freccia percorso inizio
                    ThpCAD.Azimut(Disegno1.Vertex(2).x - Disegno1.Vertex(1).x, Disegno1.Vertex(2).y - Disegno1.Vertex(1).y, az)
                    ' The start arrow needs the first segment's direction, so az from the
                    ' text-point test is replaced just above.
                    PuntoNot(1).x = Disegno1.Vertex(1).x - 15 / FattScreen * Sin(az)
                    PuntoNot(1).y = Disegno1.Vertex(1).y - 15 / FattScreen * Cos(az)
                    If SiPuntoSel(PuntoNot(1).x, PuntoNot(1).y, cdsx, cdsy, pDistSa) Then
                        Dim pointf(3) As PointF
                        PuntoNot(1).x = Disegno1.Vertex(1).x - 10 / FattScreen * Sin(az)
                        PuntoNot(1).y = Disegno1.Vertex(1).y - 10 / FattScreen * Cos(az)
                        pointf(0).X = CSng(RealToScreenX(PuntoNot(1).x) + 6 * Sin(az + PI / 2))
                        pointf(0).Y = CSng(RealToScreenY(PuntoNot(1).y) - 6 * Cos(az + PI / 2))
                        pointf(1).X = CSng(RealToScreenX(PuntoNot(1).x) + 14 * Sin(az + PI))
                        pointf(1).Y = CSng(RealToScreenY(PuntoNot(1).y) - 14 * Cos(az + PI))
                        pointf(2).X = CSng(RealToScreenX(PuntoNot(1).x) - 6 * Sin(az + PI / 2))
                        pointf(2).Y = CSng(RealToScreenY(PuntoNot(1).y) + 6 * Cos(az + PI / 2))
                        pointf(3) = pointf(0)
                        BufferGr.FillPolygon(Pennello, pointf)
                        Pennello.Dispose()
                        Exit Sub
                    End If
                    ' Freccia percorso fine
                    ThpCAD.Azimut(Disegno1.Vertex(Disegno1.Num).x - Disegno1.Vertex(Disegno1.Num - 1).x, Disegno1.Vertex(Disegno1.Num).y - Disegno1.Vertex(Disegno1.Num - 1).y, az)
                    ' az is recomputed for the last segment because the start arrow overwrote it.
                    PuntoNot(1).x = Disegno1.Vertex(Disegno1.Num).x + 15 / FattScreen * Sin(az)
                    PuntoNot(1).y = Disegno1.Vertex(Disegno1.Num).y + 15 / FattScreen * Cos(az)
                    If SiPuntoSel(PuntoNot(1).x, PuntoNot(1).y, cdsx, cdsy, pDistSa) Then
                        Dim pointF(3) As PointF
                        PuntoNot(1).x = Disegno1.Vertex(Disegno1.Num).x + 10 / FattScreen * Sin(az)
                        PuntoNot(1).y = Disegno1.Vertex(Disegno1.Num).y + 10 / FattScreen * Cos(az)
                        pointF(0).X = CSng(RealToScreenX(PuntoNot(1).x) + 6 * Sin(az + PI / 2))
                        pointF(0).Y = CSng(RealToScreenY(PuntoNot(1).y) - 6 * Cos(az + PI / 2))
                        pointF(1).X = CSng(RealToScreenX(PuntoNot(1).x) - 14 * Sin(az + PI))
                        pointF(1).Y = CSng(RealToScreenY(PuntoNot(1).y) + 14 * Cos(az + PI))
                        pointF(2).X = CSng(RealToScreenX(PuntoNot(1).x) - 6 * Sin(az + PI / 2))
                        pointF(2).Y = CSng(RealToScreenY(PuntoNot(1).y) + 6 * Cos(az + PI / 2))
                        pointF(3) = pointF(0)
                        BufferGr.FillPolygon(Pennello, pointF)
                        Pennello.Dispose()
                        Exit Sub
                    End If
                ' Edge symbol: only Vertex(2) and Vertex(7) are candidates, tested in that order.
                Case 14 ' cubo office SIMBOLO BORDO
                    PuntoNot(1).x = Disegno1.Vertex(2).x            ' Punto iserimento
                    PuntoNot(1).y = Disegno1.Vertex(2).y
                    PuntoNot(2).x = Disegno1.Vertex(7).x            ' Punto iserimento
                    PuntoNot(2).y = Disegno1.Vertex(7).y
                    For i = 1 To 2
                        If SiPuntoSel(PuntoNot(i).x, PuntoNot(i).y, cdsx, cdsy, pDistSa) Then
                            BufferGr.FillRectangle(Pennello, RealToScreenX(PuntoNot(i).x) - 5, RealToScreenY(PuntoNot(i).y) - 5, 10, 10)
                            Pennello.Dispose()
                            Exit Sub
                        End If
                    Next i
                ' Closed polyline with circle: vertices, barycentre, the point Vertex(1) +
                ' Vertex(0), then both arrows; no midpoints are offered.
                Case 15 ' CUBO OFFICE_POLIGONALE CHIUSA CERERCHIO
                    For i = 1 To Disegno1.Num
                        PuntoNot(1).x = Disegno1.Vertex(i).x            ' Punti polilinea
                        PuntoNot(1).y = Disegno1.Vertex(i).y
                        If SiPuntoSel(PuntoNot(1).x, PuntoNot(1).y, cdsx, cdsy, pDistSa) Then
                            BufferGr.FillRectangle(Pennello, RealToScreenX(PuntoNot(1).x) - 5, RealToScreenY(PuntoNot(1).y) - 5, 10, 10)
                            Pennello.Dispose()
                            Exit Sub
                        End If
                    Next i
                    BaricPoliline(Disegno1, PuntoNot(1).x, PuntoNot(1).y, 0)
                    If SiPuntoSel(PuntoNot(1).x, PuntoNot(1).y, cdsx, cdsy, pDistSa) Then
                        BufferGr.FillRectangle(Pennello, RealToScreenX(PuntoNot(1).x) - 5, RealToScreenY(PuntoNot(1).y) - 5, 10, 10)
                        Pennello.Dispose()
                        Exit Sub
                    End If
                    ' Cerchio
                    PuntoNot(1).x = Disegno1.Vertex(1).x + Disegno1.Vertex(0).x
                    PuntoNot(1).y = Disegno1.Vertex(1).y + Disegno1.Vertex(0).y
                    ' The circle candidate is Vertex(1) shifted by Vertex(0); e.g. Vertex(1) =
                    ' (3,4) and Vertex(0) = (2,0) test (5,4).
                    If SiPuntoSel(PuntoNot(1).x, PuntoNot(1).y, cdsx, cdsy, pDistSa) Then
                        BufferGr.FillRectangle(Pennello, RealToScreenX(PuntoNot(1).x) - 5, RealToScreenY(PuntoNot(1).y) - 5, 10, 10)
                        Pennello.Dispose()
                        Exit Sub
                    End If
                    ' Az is the first segment's direction for the start arrow and is recomputed
                    ' for the last segment before the end arrow.
                    Dim Az As Double
                    ThpCAD.Azimut(Disegno1.Vertex(2).x - Disegno1.Vertex(1).x, Disegno1.Vertex(2).y - Disegno1.Vertex(1).y, Az)
                    ' Freccia percorso inizio
                    PuntoNot(1).x = Disegno1.Vertex(1).x - 15 / FattScreen * Sin(Az)
                    PuntoNot(1).y = Disegno1.Vertex(1).y - 15 / FattScreen * Cos(Az)
                    If SiPuntoSel(PuntoNot(1).x, PuntoNot(1).y, cdsx, cdsy, pDistSa) Then
                        Dim pointf(3) As PointF
                        PuntoNot(1).x = Disegno1.Vertex(1).x - 10 / FattScreen * Sin(Az)
                        PuntoNot(1).y = Disegno1.Vertex(1).y - 10 / FattScreen * Cos(Az)
                        pointf(0).X = CSng(RealToScreenX(PuntoNot(1).x) + 6 * Sin(Az + PI / 2))
                        pointf(0).Y = CSng(RealToScreenY(PuntoNot(1).y) - 6 * Cos(Az + PI / 2))
                        pointf(1).X = CSng(RealToScreenX(PuntoNot(1).x) + 14 * Sin(Az + PI))
                        pointf(1).Y = CSng(RealToScreenY(PuntoNot(1).y) - 14 * Cos(Az + PI))
                        pointf(2).X = CSng(RealToScreenX(PuntoNot(1).x) - 6 * Sin(Az + PI / 2))
                        pointf(2).Y = CSng(RealToScreenY(PuntoNot(1).y) + 6 * Cos(Az + PI / 2))
                        pointf(3) = pointf(0)
                        BufferGr.FillPolygon(Pennello, pointf)
                        Pennello.Dispose()
                        Exit Sub
                    End If
                    ' Freccia percorso fine
                    ThpCAD.Azimut(Disegno1.Vertex(Disegno1.Num).x - Disegno1.Vertex(Disegno1.Num - 1).x, Disegno1.Vertex(Disegno1.Num).y - Disegno1.Vertex(Disegno1.Num - 1).y, Az)
                    PuntoNot(1).x = Disegno1.Vertex(Disegno1.Num).x + 15 / FattScreen * Sin(Az)
                    PuntoNot(1).y = Disegno1.Vertex(Disegno1.Num).y + 15 / FattScreen * Cos(Az)
                    If SiPuntoSel(PuntoNot(1).x, PuntoNot(1).y, cdsx, cdsy, pDistSa) Then
                        Dim pointF(3) As PointF
                        PuntoNot(1).x = Disegno1.Vertex(Disegno1.Num).x + 10 / FattScreen * Sin(Az)
                        PuntoNot(1).y = Disegno1.Vertex(Disegno1.Num).y + 10 / FattScreen * Cos(Az)
                        pointF(0).X = CSng(RealToScreenX(PuntoNot(1).x) + 6 * Sin(Az + PI / 2))
                        pointF(0).Y = CSng(RealToScreenY(PuntoNot(1).y) - 6 * Cos(Az + PI / 2))
                        pointF(1).X = CSng(RealToScreenX(PuntoNot(1).x) - 14 * Sin(Az + PI))
                        pointF(1).Y = CSng(RealToScreenY(PuntoNot(1).y) + 14 * Cos(Az + PI))
                        pointF(2).X = CSng(RealToScreenX(PuntoNot(1).x) - 6 * Sin(Az + PI / 2))
                        pointF(2).Y = CSng(RealToScreenY(PuntoNot(1).y) + 6 * Cos(Az + PI / 2))
                        pointF(3) = pointF(0)
                        BufferGr.FillPolygon(Pennello, pointF)
                        Pennello.Dispose()
                        Exit Sub
                    End If
            End Select
            ' Reached when Tipo has no case here, for example 2, or when no candidate was within
            ' tolerance; the brush is released without drawing anything.
            Pennello.Dispose()
        End If
    End Sub
#End Region

End Class

' Finds which drawing entity in the perspective 3D view lies under a screen point, and which of
' its segments. It builds a square tolerance window around the point and maps the window's corners
' into projected view coordinates. It then projects each entity's 3D vertices with
' From3Dto2DX/From3Dto2DY, relative to OrigineVista3D and the current view angles, and tests them
' against the window. Entities are scanned from the last index downward, and the first match is
' written to the two ByRef outputs, ending the routine. It relies on form-level view state
' (angles, DistPtoVis, FattScreen3D, FinX3D/FinY3D) being current when it is called.
Imports Microsoft.VisualBasic.FileIO.TextFieldParser
Imports CubeOffice.ArchPunti
Imports CubeOffice.rilievo
Imports CubeDoc

Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm

    ''' <summary>
    ''' Returns the match through Snap_i (the entity index, or 0 when nothing is found) and
    ''' Snap_Sub_i (the segment or edge number, or 0 when the whole entity matched). TipoSel limits
    ''' which entity types are considered, as the filter inside the loop shows.
    ''' </summary>
    Private Sub SelezioneCAD3D(ByVal cdsx As Single, ByVal cdsy As Single, ByRef Snap_i As Integer, ByRef Snap_Sub_i As Integer, Optional ByVal TipoSel As Short = 0)
        Dim doc As CubeDocument = getActiveDocument()
        Dim layer_prj As CubeLayers = doc.GetLayers()
        Dim listaEntita As CubeEntDisPianta = doc.GetEntDisPianta()

        Dim tx, ty, Tx1, ty1, Kx, Ky, Kz As Single
        Dim nd, dim_tol As Short
        Dim Distanza, W_PlgX, W_PlgY, W_PlgZ As Double


        Dim P0, P1 As CubeDoc.Types.co2d
        Dim flag_trovato As Boolean
        Dim Pnt_cds(3) As CubeDoc.Types.co2d
        Dim Pnt_Quadrante(3) As CubeDoc.Types.co2d
        Dim flag_trovato_quadrante As Boolean
        Dim cp01, sp01 As Double
        Dim cf01, sf01 As Double

        Dim i, i_max As Integer
        Dim n As Integer

        ' The view angles are converted with PI/200, so they are in gradians (400 per turn). The
        ' four trig values are computed once and passed to every projection call: cp01/cf01 hold
        ' the sine and cosine of the horizontal angle, and sp01/sf01 those of the vertical angle.
        cp01 = Math.Sin(AngOriz * Math.PI / 200)
        cf01 = Math.Cos(AngOriz * Math.PI / 200)
        sp01 = Math.Sin(AngVert * Math.PI / 200)
        sf01 = Math.Cos(AngVert * Math.PI / 200)

        ' The outputs are cleared first so that every early exit without a hit reports 0. It also
        ' means Snap_Sub_i is still 0 where the Arc and Point cases set only Snap_i.
        Snap_i = 0
        Snap_Sub_i = 0

        dim_tol = dim_sa

        ' (dim_tol*2-1)/FattScreen3D is the window width in projected units, because FattScreen3D
        ' scales real lengths to screen lengths. When zoomed far out that width becomes tiny, so
        ' the half-size grows in steps, and each test uses the value already enlarged. Example:
        ' dim_sa = 3 and FattScreen3D = 2000 give 5/2000 = 0.0025 < 0.005, so dim_tol = 6. Then
        ' 11/2000 = 0.0055 passes the next two tests, and 6 is kept.
        If (dim_tol * 2 - 1) / FattScreen3D < 0.005 Then
            dim_tol = dim_sa * 2
        End If
        If (dim_tol * 2 - 1) / FattScreen3D < 0.0005 Then
            dim_tol = dim_sa * 12
        End If
        If (dim_tol * 2 - 1) / FattScreen3D < 0.00005 Then
            dim_tol = dim_sa * 32
        End If

        ' If even the largest step still leaves the window narrower than 0.00004 projected units,
        ' no hit test is attempted and both outputs stay 0.
        If (dim_tol * 2 - 1) / FattScreen3D < 0.00004 Then
            Snap_i = 0
            Snap_Sub_i = 0
            Exit Sub
        End If

        i_max = listaEntita.GetCount()

        ' These are the corners of the square of half-size dim_tol around the cursor, converted
        ' back to projected view coordinates. Corners 0 and 2 form one diagonal and corners 1 and
        ' 3 the other; the segment tests below check crossings against these diagonals.
        Pnt_Quadrante(0).x = ScreenToRealX3D(cdsx - dim_tol)
        Pnt_Quadrante(0).y = ScreenToRealY3D(cdsy + dim_tol)
        Pnt_Quadrante(1).x = ScreenToRealX3D(cdsx + dim_tol)
        Pnt_Quadrante(1).y = ScreenToRealY3D(cdsy + dim_tol)
        Pnt_Quadrante(2).x = ScreenToRealX3D(cdsx + dim_tol)
        Pnt_Quadrante(2).y = ScreenToRealY3D(cdsy - dim_tol)
        Pnt_Quadrante(3).x = ScreenToRealX3D(cdsx - dim_tol)
        Pnt_Quadrante(3).y = ScreenToRealY3D(cdsy - dim_tol)

        ' Scanning from the highest index down means the entity at the end of the list is tested
        ' first. It wins over earlier entities lying under the same point. Indices are 1-based.
        For i = i_max To 1 Step -1

            Dim ent = listaEntita.EntDisPiantaByIndex(i)
            Dim layer = layer_prj.LayerByIndex(ent.Layer)
            ' Entities on hidden or locked layers cannot be picked.
            If Not layer.visibile Or layer.bloccato Then Continue For

            ' Deleted entities are always skipped. A TipoSel equal to the Deleted value accepts
            ' every other type, a positive TipoSel accepts only that type, and any other value
            ' matches nothing.
            If Not (ent.Tipo <> CubeDoc.Types.EntityTypeEnum.Deleted And (TipoSel = CubeDoc.Types.EntityTypeEnum.Deleted Or (TipoSel > 0 And TipoSel = ent.Tipo))) Then Continue For

            Select Case ent.Tipo
                ' Chained-vertex entities are tested segment by segment, from vertex n to n+1, so
                ' an entity with fewer than two vertices has no segment to hit.
                Case CubeDoc.Types.EntityTypeEnum.Line, CubeDoc.Types.EntityTypeEnum.Polyline, CubeDoc.Types.EntityTypeEnum.Hatch, CubeDoc.Types.EntityTypeEnum.IsoLine, CubeDoc.Types.EntityTypeEnum.MultipleCrossSection, CubeDoc.Types.EntityTypeEnum.ZDimension, CubeDoc.Types.EntityTypeEnum.CrossSection, CubeDoc.Types.EntityTypeEnum.Profile
                    flag_trovato = False
                    For n = 1 To ent.Num - 1

                        ' The screen coordinates of the segment ends serve only to discard
                        ' segments that OutOfScreen3D reports as off the view. The intersection
                        ' test itself works on projected coordinates.
                        tx = RealToScreenX3D(From3Dto2DX(DistPtoVis, cp01, sp01, cf01, sf01, ent.Vertex(n).x - OrigineVista3D.x, ent.Vertex(n).y - OrigineVista3D.y, ent.Vertex(n).z - OrigineVista3D.z))
                        ty = RealToScreenY3D(From3Dto2DY(DistPtoVis, cp01, sp01, cf01, sf01, ent.Vertex(n).x - OrigineVista3D.x, ent.Vertex(n).y - OrigineVista3D.y, ent.Vertex(n).z - OrigineVista3D.z))
                        Tx1 = RealToScreenX3D(From3Dto2DX(DistPtoVis, cp01, sp01, cf01, sf01, ent.Vertex(n + 1).x - OrigineVista3D.x, ent.Vertex(n + 1).y - OrigineVista3D.y, ent.Vertex(n + 1).z - OrigineVista3D.z))
                        ty1 = RealToScreenY3D(From3Dto2DY(DistPtoVis, cp01, sp01, cf01, sf01, ent.Vertex(n + 1).x - OrigineVista3D.x, ent.Vertex(n + 1).y - OrigineVista3D.y, ent.Vertex(n + 1).z - OrigineVista3D.z))

                        If Not OutOfScreen3D(tx, ty, Tx1, ty1, False) Then
                            ' A segment counts as hit when it crosses either diagonal of the
                            ' tolerance square; the second diagonal is tried only when the first
                            ' misses. W_PlgX/W_PlgY merely receive the intersection point here and
                            ' are overwritten later.
                            If Not fCAD.real_intersection(From3Dto2DX(DistPtoVis, cp01, sp01, cf01, sf01, ent.Vertex(n).x - OrigineVista3D.x, ent.Vertex(n).y - OrigineVista3D.y, ent.Vertex(n).z - OrigineVista3D.z),
                                                From3Dto2DY(DistPtoVis, cp01, sp01, cf01, sf01, ent.Vertex(n).x - OrigineVista3D.x, ent.Vertex(n).y - OrigineVista3D.y, ent.Vertex(n).z - OrigineVista3D.z),
                                                From3Dto2DX(DistPtoVis, cp01, sp01, cf01, sf01, ent.Vertex(n + 1).x - OrigineVista3D.x, ent.Vertex(n + 1).y - OrigineVista3D.y, ent.Vertex(n + 1).z - OrigineVista3D.z),
                                                From3Dto2DY(DistPtoVis, cp01, sp01, cf01, sf01, ent.Vertex(n + 1).x - OrigineVista3D.x, ent.Vertex(n + 1).y - OrigineVista3D.y, ent.Vertex(n + 1).z - OrigineVista3D.z),
                                                Pnt_Quadrante(0).x, Pnt_Quadrante(0).y, Pnt_Quadrante(2).x, Pnt_Quadrante(2).y, W_PlgX, W_PlgY) Then
                                If fCAD.real_intersection(From3Dto2DX(DistPtoVis, cp01, sp01, cf01, sf01, ent.Vertex(n).x - OrigineVista3D.x, ent.Vertex(n).y - OrigineVista3D.y, ent.Vertex(n).z - OrigineVista3D.z),
                                                    From3Dto2DY(DistPtoVis, cp01, sp01, cf01, sf01, ent.Vertex(n).x - OrigineVista3D.x, ent.Vertex(n).y - OrigineVista3D.y, ent.Vertex(n).z - OrigineVista3D.z),
                                                    From3Dto2DX(DistPtoVis, cp01, sp01, cf01, sf01, ent.Vertex(n + 1).x - OrigineVista3D.x, ent.Vertex(n + 1).y - OrigineVista3D.y, ent.Vertex(n + 1).z - OrigineVista3D.z),
                                                    From3Dto2DY(DistPtoVis, cp01, sp01, cf01, sf01, ent.Vertex(n + 1).x - OrigineVista3D.x, ent.Vertex(n + 1).y - OrigineVista3D.y, ent.Vertex(n + 1).z - OrigineVista3D.z),
                                                    Pnt_Quadrante(1).x, Pnt_Quadrante(1).y, Pnt_Quadrante(3).x, Pnt_Quadrante(3).y, W_PlgX, W_PlgY) Then
                                    ' Multi-segment types report the segment number n, while Line
                                    ' and CrossSection report 0.
                                    If ent.Tipo = CubeDoc.Types.EntityTypeEnum.Polyline Or ent.Tipo = CubeDoc.Types.EntityTypeEnum.Hatch Or ent.Tipo = CubeDoc.Types.EntityTypeEnum.IsoLine Or ent.Tipo = CubeDoc.Types.EntityTypeEnum.MultipleCrossSection Or ent.Tipo = CubeDoc.Types.EntityTypeEnum.ZDimension Or ent.Tipo = CubeDoc.Types.EntityTypeEnum.Profile Then
                                        Snap_Sub_i = n
                                    Else
                                        Snap_Sub_i = 0
                                    End If
                                    Snap_i = i
                                    Exit Sub
                                End If
                            Else
                                If ent.Tipo = CubeDoc.Types.EntityTypeEnum.Polyline Or ent.Tipo = CubeDoc.Types.EntityTypeEnum.Hatch Or ent.Tipo = CubeDoc.Types.EntityTypeEnum.IsoLine Or ent.Tipo = CubeDoc.Types.EntityTypeEnum.MultipleCrossSection Or ent.Tipo = CubeDoc.Types.EntityTypeEnum.ZDimension Or ent.Tipo = CubeDoc.Types.EntityTypeEnum.Profile Then
                                    Snap_Sub_i = n
                                Else
                                    Snap_Sub_i = 0
                                End If
                                Snap_i = i
                                Exit Sub
                            End If
                            ' This line is reached only for a visible segment that missed, so
                            ' flag_trovato records that some part of the entity is on screen.
                            flag_trovato = True
                        End If

                    Next

                    ' If no segment was hit but the entity is partly visible and VarCmdP is empty,
                    ' the point filled in by BaricPoliline is also tried as a pick target,
                    ' reporting the whole entity with Snap_Sub_i 0. ZDimension is absent from this
                    ' list even though it gets segment numbers above.
                    If flag_trovato AndAlso (ent.Tipo = CubeDoc.Types.EntityTypeEnum.Polyline Or ent.Tipo = CubeDoc.Types.EntityTypeEnum.Hatch Or ent.Tipo = CubeDoc.Types.EntityTypeEnum.IsoLine Or ent.Tipo = CubeDoc.Types.EntityTypeEnum.MultipleCrossSection Or ent.Tipo = CubeDoc.Types.EntityTypeEnum.Profile) And VarCmdP = "" Then
                        BaricPoliline(ent, W_PlgX, W_PlgY, W_PlgZ)
                        P0.x = From3Dto2DX(DistPtoVis, cp01, sp01, cf01, sf01, W_PlgX - OrigineVista3D.x, W_PlgY - OrigineVista3D.y, W_PlgZ - OrigineVista3D.z)
                        P0.y = From3Dto2DY(DistPtoVis, cp01, sp01, cf01, sf01, W_PlgX - OrigineVista3D.x, W_PlgY - OrigineVista3D.y, W_PlgZ - OrigineVista3D.z)
                        If SiPuntoSel3D(P0.x, P0.y, cdsx, cdsy) Then
                            Snap_i = i
                            Snap_Sub_i = 0
                            Exit Sub
                        End If
                    End If

                Case CubeDoc.Types.EntityTypeEnum.Circle
                    ' Vertex(1) is the centre and Vertex(2).x the radius. Circles whose radius is
                    ' 2 screen units or less are skipped.
                    If ent.Vertex(2).x * FattScreen3D <= 2 Then Continue For
                    tx = RealToScreenX3D(From3Dto2DX(DistPtoVis, cp01, sp01, cf01, sf01, ent.Vertex(1).x - OrigineVista3D.x, ent.Vertex(1).y - OrigineVista3D.y, ent.Vertex(1).z - OrigineVista3D.z))
                    ty = RealToScreenY3D(From3Dto2DY(DistPtoVis, cp01, sp01, cf01, sf01, ent.Vertex(1).x - OrigineVista3D.x, ent.Vertex(1).y - OrigineVista3D.y, ent.Vertex(1).z - OrigineVista3D.z))
                    ' Skip the circle when the square of screen radius around the projected centre
                    ' lies wholly outside 0..FinX3D or 0..FinY3D. The radius is scaled by
                    ' FattScreen3D only, not by perspective.
                    If (tx + ent.Vertex(2).x * FattScreen3D < 0 Or tx - ent.Vertex(2).x * FattScreen3D > FinX3D) Or (ty + ent.Vertex(2).x * FattScreen3D < 0 Or ty - ent.Vertex(2).x * FattScreen3D > FinY3D) Then Continue For

                    ' The sample count is the on-screen circumference divided by dim_tol, plus
                    ' one, so neighbouring samples are about one tolerance apart. Example: radius
                    ' 10, FattScreen3D 5 and dim_tol 6 give 314.16/6 + 1 = 53.36, which CInt
                    ' rounds to 53.
                    n = CInt(ent.Vertex(2).x * FattScreen3D * Math.PI * 2 / dim_tol + 1)
                    Dim k As Integer
                    For k = 0 To n
                        ' Samples lie in the horizontal plane at the centre's z, with an x offset
                        ' of r·sin and a y offset of r·cos of the angle. k runs to n inclusive, so
                        ' the last sample repeats the first.
                        P0.x = From3Dto2DX(DistPtoVis, cp01, sp01, cf01, sf01,
                                           ent.Vertex(1).x - OrigineVista3D.x + ent.Vertex(2).x * Math.Sin(Math.PI * 2 / n * k), ent.Vertex(1).y - OrigineVista3D.y + ent.Vertex(2).x * Math.Cos(Math.PI * 2 / n * k), ent.Vertex(1).z - OrigineVista3D.z)
                        P0.y = From3Dto2DY(DistPtoVis, cp01, sp01, cf01, sf01, ent.Vertex(1).x - OrigineVista3D.x + ent.Vertex(2).x * Math.Sin(Math.PI * 2 / n * k), ent.Vertex(1).y - OrigineVista3D.y + ent.Vertex(2).x * Math.Cos(Math.PI * 2 / n * k), ent.Vertex(1).z - OrigineVista3D.z)
                        If SiPuntoSel3D(P0.x, P0.y, cdsx, cdsy) Then
                            Snap_i = i
                            Snap_Sub_i = 0
                            Exit Sub
                        End If
                    Next
                    ' If no rim sample matched, the projected centre itself is tried as a pick
                    ' target.
                    P0.x = From3Dto2DX(DistPtoVis, cp01, sp01, cf01, sf01, ent.Vertex(1).x - OrigineVista3D.x, ent.Vertex(1).y - OrigineVista3D.y, ent.Vertex(1).z - OrigineVista3D.z)
                    P0.y = From3Dto2DY(DistPtoVis, cp01, sp01, cf01, sf01, ent.Vertex(1).x - OrigineVista3D.x, ent.Vertex(1).y - OrigineVista3D.y, ent.Vertex(1).z - OrigineVista3D.z)
                    If Not SiPuntoSel3D(P0.x, P0.y, cdsx, cdsy) Then Continue For
                    Snap_i = i
                    Snap_Sub_i = 0
                    Exit Sub
                Case CubeDoc.Types.EntityTypeEnum.Arc
                    ' Arcs use the same radius threshold as circles but have no off-screen check.
                    If ent.Vertex(2).x * FattScreen3D <= 2 Then Continue For
                    ' The count uses the full circumference, so samples along a partial arc are
                    ' closer together than on a full circle of the same radius.
                    n = CInt(ent.Vertex(2).x * FattScreen3D * Math.PI * 2 / dim_tol + 1)
                    Dim k As Integer
                    For k = 0 To n
                        ' The angle is a = Vertex(2).y + Vertex(2).z·k/n, so Vertex(2).y is the
                        ' start and Vertex(2).z the sweep, in radians. Adding PI/2 turns the sin
                        ' and cos into offsets of r·cos(a) in x and −r·sin(a) in y.
                        P0.x = From3Dto2DX(DistPtoVis, cp01, sp01, cf01, sf01,
                                           ent.Vertex(1).x - OrigineVista3D.x + ent.Vertex(2).x * Math.Sin(ent.Vertex(2).y + ent.Vertex(2).z / n * k + Math.PI / 2),
                                           ent.Vertex(1).y - OrigineVista3D.y + ent.Vertex(2).x * Math.Cos(ent.Vertex(2).y + ent.Vertex(2).z / n * k + Math.PI / 2),
                                           ent.Vertex(1).z - OrigineVista3D.z)
                        P0.y = From3Dto2DY(DistPtoVis, cp01, sp01, cf01, sf01,
                                           ent.Vertex(1).x - OrigineVista3D.x + ent.Vertex(2).x * Math.Sin(ent.Vertex(2).y + ent.Vertex(2).z / n * k + Math.PI / 2),
                                           ent.Vertex(1).y - OrigineVista3D.y + ent.Vertex(2).x * Math.Cos(ent.Vertex(2).y + ent.Vertex(2).z / n * k + Math.PI / 2),
                                           ent.Vertex(1).z - OrigineVista3D.z)
                        ' Only Snap_i is set here; Snap_Sub_i is still 0 because every earlier
                        ' assignment to it is followed by an exit.
                        If SiPuntoSel3D(P0.x, P0.y, cdsx, cdsy) Then
                            Snap_i = i
                            Return
                        End If
                    Next

                    ' The arc centre serves as a fallback pick target, as it does for the circle.
                    P0.x = From3Dto2DX(DistPtoVis, cp01, sp01, cf01, sf01,
                                       ent.Vertex(1).x - OrigineVista3D.x, ent.Vertex(1).y - OrigineVista3D.y, ent.Vertex(1).z - OrigineVista3D.z)
                    P0.y = From3Dto2DY(DistPtoVis, cp01, sp01, cf01, sf01,
                                       ent.Vertex(1).x - OrigineVista3D.x, ent.Vertex(1).y - OrigineVista3D.y, ent.Vertex(1).z - OrigineVista3D.z)
                    If Not SiPuntoSel3D(P0.x, P0.y, cdsx, cdsy) Then Continue For
                    Snap_i = i
                    Snap_Sub_i = 0
                    Exit Sub
                Case CubeDoc.Types.EntityTypeEnum.Point
                    ' A point entity is hit when its projection falls within SiPuntoSel3D's
                    ' tolerance of the cursor.
                    P0.x = From3Dto2DX(DistPtoVis, cp01, sp01, cf01, sf01, ent.Vertex(1).x - OrigineVista3D.x, ent.Vertex(1).y - OrigineVista3D.y, ent.Vertex(1).z - OrigineVista3D.z)
                    P0.y = From3Dto2DY(DistPtoVis, cp01, sp01, cf01, sf01, ent.Vertex(1).x - OrigineVista3D.x, ent.Vertex(1).y - OrigineVista3D.y, ent.Vertex(1).z - OrigineVista3D.z)
                    If Not SiPuntoSel3D(P0.x, P0.y, cdsx, cdsy) Then Continue For
                    Snap_i = i
                    Return
                Case CubeDoc.Types.EntityTypeEnum.Face3D
                    flag_trovato = False
                    ' These are edges 1-2, 2-3 and 3-1 of the triangle; n1 wraps the last edge
                    ' back to vertex 1.
                    For n = 1 To 3
                        Dim n1 As Short
                        n1 = n + 1
                        If n = 3 Then n1 = 1

                        ' Pnt_cds is filled before the visibility check. After the loop, entries 0
                        ' to 2 therefore hold the three projected vertices, with entry 3 repeating
                        ' vertex 1, and the inside-triangle test below relies on this.
                        Pnt_cds(n - 1).x = From3Dto2DX(DistPtoVis, cp01, sp01, cf01, sf01, ent.Vertex(n).x - OrigineVista3D.x, ent.Vertex(n).y - OrigineVista3D.y, ent.Vertex(n).z - OrigineVista3D.z)
                        Pnt_cds(n - 1).y = From3Dto2DY(DistPtoVis, cp01, sp01, cf01, sf01, ent.Vertex(n).x - OrigineVista3D.x, ent.Vertex(n).y - OrigineVista3D.y, ent.Vertex(n).z - OrigineVista3D.z)

                        Pnt_cds(n).x = From3Dto2DX(DistPtoVis, cp01, sp01, cf01, sf01, ent.Vertex(n1).x - OrigineVista3D.x, ent.Vertex(n1).y - OrigineVista3D.y, ent.Vertex(n1).z - OrigineVista3D.z)
                        Pnt_cds(n).y = From3Dto2DY(DistPtoVis, cp01, sp01, cf01, sf01, ent.Vertex(n1).x - OrigineVista3D.x, ent.Vertex(n1).y - OrigineVista3D.y, ent.Vertex(n1).z - OrigineVista3D.z)

                        tx = RealToScreenX3D(Pnt_cds(n - 1).x)
                        ty = RealToScreenY3D(Pnt_cds(n - 1).y)
                        Tx1 = RealToScreenX3D(Pnt_cds(n).x)
                        ty1 = RealToScreenY3D(Pnt_cds(n).y)

                        ' Edges use the same diagonal-crossing test as the polyline case, and a
                        ' hit reports the edge number.
                        If Not OutOfScreen3D(tx, ty, Tx1, ty1, False) Then
                            If Not fCAD.real_intersection(Pnt_cds(n - 1).x, Pnt_cds(n - 1).y, Pnt_cds(n).x, Pnt_cds(n).y, Pnt_Quadrante(0).x, Pnt_Quadrante(0).y, Pnt_Quadrante(2).x, Pnt_Quadrante(2).y, W_PlgX, W_PlgY) Then
                                If fCAD.real_intersection(Pnt_cds(n - 1).x, Pnt_cds(n - 1).y, Pnt_cds(n).x, Pnt_cds(n).y, Pnt_Quadrante(1).x, Pnt_Quadrante(1).y, Pnt_Quadrante(3).x, Pnt_Quadrante(3).y, W_PlgX, W_PlgY) Then
                                    Snap_Sub_i = n
                                    Snap_i = i
                                    Exit Sub
                                End If
                            Else
                                Snap_Sub_i = n
                                Snap_i = i
                                Exit Sub
                            End If
                            flag_trovato = True
                        End If
                    Next

                    ' The average of the three vertices is tried as a pick target, reporting the
                    ' whole face.
                    W_PlgX = (ent.Vertex(1).x + ent.Vertex(2).x + ent.Vertex(3).x) / 3
                    W_PlgY = (ent.Vertex(1).y + ent.Vertex(2).y + ent.Vertex(3).y) / 3
                    W_PlgZ = (ent.Vertex(1).z + ent.Vertex(2).z + ent.Vertex(3).z) / 3
                    P0.x = From3Dto2DX(DistPtoVis, cp01, sp01, cf01, sf01, W_PlgX - OrigineVista3D.x, W_PlgY - OrigineVista3D.y, W_PlgZ - OrigineVista3D.z)
                    P0.y = From3Dto2DY(DistPtoVis, cp01, sp01, cf01, sf01, W_PlgX - OrigineVista3D.x, W_PlgY - OrigineVista3D.y, W_PlgZ - OrigineVista3D.z)
                    If SiPuntoSel3D(P0.x, P0.y, cdsx, cdsy) Then
                        Snap_i = i
                        Snap_Sub_i = 0
                        Exit Sub
                    End If

                    ' As a last check, the face is picked when the cursor, converted to projected
                    ' coordinates, lies inside the projected triangle.
                    If CubeGeomUtils.PointInsideTriangle(Pnt_cds(0).x, Pnt_cds(0).y, Pnt_cds(1).x, Pnt_cds(1).y, Pnt_cds(2).x, Pnt_cds(2).y, ScreenToRealX3D(cdsx), ScreenToRealY3D(cdsy)) Then
                        Snap_i = i
                        Snap_Sub_i = 0
                        Exit Sub
                    End If

                ' Text entities have no test here, so they are never picked by this routine.
                Case CubeDoc.Types.EntityTypeEnum.Text


                Case CubeDoc.Types.EntityTypeEnum.Dimension

                    ' Vertices are taken in pairs 1-2, 3-4 and 5-6 as three separate segments
                    ' rather than a chain, so the entity needs at least six vertices. A hit
                    ' reports the odd index of the pair's first vertex.
                    For n = 1 To 6 Step 2
                        tx = RealToScreenX3D(From3Dto2DX(DistPtoVis, cp01, sp01, cf01, sf01, ent.Vertex(n).x - OrigineVista3D.x, ent.Vertex(n).y - OrigineVista3D.y, ent.Vertex(n).z - OrigineVista3D.z))
                        ty = RealToScreenY3D(From3Dto2DY(DistPtoVis, cp01, sp01, cf01, sf01, ent.Vertex(n).x - OrigineVista3D.x, ent.Vertex(n).y - OrigineVista3D.y, ent.Vertex(n).z - OrigineVista3D.z))
                        Tx1 = RealToScreenX3D(From3Dto2DX(DistPtoVis, cp01, sp01, cf01, sf01, ent.Vertex(n + 1).x - OrigineVista3D.x, ent.Vertex(n + 1).y - OrigineVista3D.y, ent.Vertex(n + 1).z - OrigineVista3D.z))
                        ty1 = RealToScreenY3D(From3Dto2DY(DistPtoVis, cp01, sp01, cf01, sf01, ent.Vertex(n + 1).x - OrigineVista3D.x, ent.Vertex(n + 1).y - OrigineVista3D.y, ent.Vertex(n + 1).z - OrigineVista3D.z))

                        If Not OutOfScreen3D(tx, ty, Tx1, ty1, False) Then
                            If Not fCAD.real_intersection(From3Dto2DX(DistPtoVis, cp01, sp01, cf01, sf01, ent.Vertex(n).x - OrigineVista3D.x, ent.Vertex(n).y - OrigineVista3D.y, ent.Vertex(n).z - OrigineVista3D.z),
                                                        From3Dto2DY(DistPtoVis, cp01, sp01, cf01, sf01, ent.Vertex(n).x - OrigineVista3D.x, ent.Vertex(n).y - OrigineVista3D.y, ent.Vertex(n).z - OrigineVista3D.z),
                                                        From3Dto2DX(DistPtoVis, cp01, sp01, cf01, sf01, ent.Vertex(n + 1).x - OrigineVista3D.x, ent.Vertex(n + 1).y - OrigineVista3D.y, ent.Vertex(n + 1).z - OrigineVista3D.z),
                                                        From3Dto2DY(DistPtoVis, cp01, sp01, cf01, sf01, ent.Vertex(n + 1).x - OrigineVista3D.x, ent.Vertex(n + 1).y - OrigineVista3D.y, ent.Vertex(n + 1).z - OrigineVista3D.z),
                                                        Pnt_Quadrante(0).x, Pnt_Quadrante(0).y, Pnt_Quadrante(2).x, Pnt_Quadrante(2).y, W_PlgX, W_PlgY) Then
                                If fCAD.real_intersection(From3Dto2DX(DistPtoVis, cp01, sp01, cf01, sf01, ent.Vertex(n).x - OrigineVista3D.x, ent.Vertex(n).y - OrigineVista3D.y, ent.Vertex(n).z - OrigineVista3D.z),
                                                        From3Dto2DY(DistPtoVis, cp01, sp01, cf01, sf01, ent.Vertex(n).x - OrigineVista3D.x, ent.Vertex(n).y - OrigineVista3D.y, ent.Vertex(n).z - OrigineVista3D.z),
                                                        From3Dto2DX(DistPtoVis, cp01, sp01, cf01, sf01, ent.Vertex(n + 1).x - OrigineVista3D.x, ent.Vertex(n + 1).y - OrigineVista3D.y, ent.Vertex(n + 1).z - OrigineVista3D.z),
                                                        From3Dto2DY(DistPtoVis, cp01, sp01, cf01, sf01, ent.Vertex(n + 1).x - OrigineVista3D.x, ent.Vertex(n + 1).y - OrigineVista3D.y, ent.Vertex(n + 1).z - OrigineVista3D.z),
                                                        Pnt_Quadrante(1).x, Pnt_Quadrante(1).y, Pnt_Quadrante(3).x, Pnt_Quadrante(3).y, W_PlgX, W_PlgY) Then
                                    Snap_Sub_i = n
                                    Snap_i = i
                                    Exit Sub
                                End If
                            Else
                                Snap_Sub_i = n
                                Snap_i = i
                                Exit Sub
                            End If
                        End If

                    Next


            End Select

        Next

    End Sub


End Class

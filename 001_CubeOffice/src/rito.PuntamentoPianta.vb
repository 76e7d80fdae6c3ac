' Hit-tests the active document's plan drawing at a cursor position given in screen coordinates,
' and reports which entity lies under a small pick box and which segment or handle of it. A single
' routine builds the box around the cursor and converts its corners to drawing units. It then
' walks the entities from last to first, so the topmost one is found first and the first match
' ends the search. For each entity type it combines segment crossings with the box diagonals,
' sampling of circles and arcs, and point checks on grips such as centres, labels and end handles.
Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm
#Region "Selezione CAD"
    ''' <summary>
    ''' cdsx and cdsy are the cursor in screen units. Snap_i returns the 1-based entity index, with
    ''' 0 meaning no hit. Snap_Sub_i returns a segment index or handle code, and is 0 for the whole
    ''' entity. A TipoSel above zero restricts the search to entities of that type.
    ''' </summary>
    Private Sub SelezioneCAD(ByVal cdsx As Single, ByVal cdsy As Single, ByRef Snap_i As Integer, ByRef Snap_Sub_i As Integer, Optional ByVal TipoSel As Short = 0)
        Dim dc As CubeDoc.CubeDocument = var_global.getActiveDocument()
        Dim DefLayers As CubeDoc.CubeLayers = dc.GetLayers()
        Dim disegni As CubeDoc.CubeEntDisPianta = dc.GetEntDisPianta()
        Dim xi, xstp, y1, x1 As Double
        Dim s1x, s1y, s2x, s2y As Single
        Dim Dsel As Short
        Dim Ang As Double
        Dim j, Num As Integer

        ' Filled by RettangoloTesto with the corners of a text entity's rectangle; only the first
        ' four slots are passed to PtoInside.
        Dim quad(4) As CubeDoc.Types.co2d
        Dim SiInt As Boolean
        ' Corners of the pick box in drawing units. vert(0)/vert(2) and vert(1)/vert(3) are the
        ' two diagonals used for the segment crossing tests.
        Dim vert(3) As CubeDoc.Types.co2d

        ' Both outputs are cleared first, so every early exit without a match leaves them as
        ' "nothing hit".
        Snap_i = 0
        Snap_Sub_i = 0

        ' Dsel is the half-width of the pick box in screen pixels. Each check below uses the value
        ' set by the previous one. For example, with dim_sa = 3 and FattScreen = 2000, (5)/2000 =
        ' 0.0025 is below 0.005, so Dsel becomes 6. Then (11)/2000 = 0.0055 is not below 0.0005,
        ' so Dsel stays 6.
        Dsel = dim_sa
        If (Dsel * 2 - 1) / var_global.FattScreen < 0.005 Then Dsel = dim_sa * 2
        If (Dsel * 2 - 1) / var_global.FattScreen < 0.0005 Then Dsel = dim_sa * 8
        If (Dsel * 2 - 1) / var_global.FattScreen < 0.00005 Then Dsel = dim_sa * 16
        ' If even the largest box still spans less than this in drawing units, the search is
        ' abandoned with both outputs at zero.
        If (Dsel * 2 - 1) / var_global.FattScreen < 0.00004 Then
            Snap_i = 0
            Snap_Sub_i = 0
            Exit Sub
        End If
        Dim totalEntity As Integer = disegni.GetCount()

        ' The corners are built from the cursor plus or minus Dsel on each axis. The containment
        ' tests further down treat vert(0) as the lower bound and vert(1)/vert(2) as the upper
        ' bound.
        vert(0).x = ScreenToRealX(cdsx - Dsel) : vert(0).y = ScreenToRealY(cdsy + Dsel)
        vert(1).x = ScreenToRealX(cdsx + Dsel) : vert(1).y = ScreenToRealY(cdsy + Dsel)
        vert(2).x = ScreenToRealX(cdsx + Dsel) : vert(2).y = ScreenToRealY(cdsy - Dsel)
        vert(3).x = ScreenToRealX(cdsx - Dsel) : vert(3).y = ScreenToRealY(cdsy - Dsel)

        ' Reverse order checks the last entity in the list first, and the first hit exits the Sub.
        ' Overlapping entities therefore resolve to the highest index.
        For Num = totalEntity To 1 Step -1
            Dim entity As CubeDoc.Types.Disegno = disegni.EntDisPiantaByIndex(Num)
            Dim Layer As CubeDoc.Types.Layer = DefLayers.LayerByIndex(entity.Layer)
            ' Entities on hidden or locked layers, and entities of type 0, are never selectable.
            If Layer.visibile = True And Layer.bloccato = False And entity.Tipo <> 0 Then
                If ((TipoSel = 0) Or (TipoSel > 0 And TipoSel = entity.Tipo)) Then
                    Select Case entity.Tipo
                        ' Polyline-like types. Vertices run from 1 to entity.Num, so segment j
                        ' joins vertex j to vertex j+1. Vertex(0) is used below only as an offset
                        ' for label positions.
                        Case 1, 6, 7, 8, 11, 13, 14, 15
                            'POLILINEA
                            SiInt = False
                            ' SiInt ends up True when at least one segment is not rejected by
                            ' OutOfScreen. The grip checks after the loop run only in that case.
                            For j = 1 To entity.Num - 1
                                s1x = RealToScreenX(entity.Vertex(j).x) : s1y = RealToScreenY(entity.Vertex(j).y)
                                s2x = RealToScreenX(entity.Vertex(j + 1).x) : s2y = RealToScreenY(entity.Vertex(j + 1).y)

                                If Not OutOfScreen(s1x, s1y, s2x, s2y, False) Then
                                    ' A segment is a hit if it crosses either diagonal of the pick
                                    ' box. x1 and y1 are passed in as outputs and are overwritten
                                    ' by the later grip computations.
                                    If Not fCAD.real_intersection(entity.Vertex(j + 1).x, entity.Vertex(j + 1).y, entity.Vertex(j).x, entity.Vertex(j).y, vert(0).x, vert(0).y, vert(2).x, vert(2).y, x1, y1) Then
                                        If fCAD.real_intersection(entity.Vertex(j + 1).x, entity.Vertex(j + 1).y, entity.Vertex(j).x, entity.Vertex(j).y, vert(1).x, vert(1).y, vert(3).x, vert(3).y, x1, y1) Then
                                            ' Only types 6, 7, 8, 13, 14 and 15 report which
                                            ' segment was hit. Types 1 and 11 report the whole
                                            ' entity with 0.
                                            If entity.Tipo = 8 Or entity.Tipo = 7 Or entity.Tipo = 6 Or entity.Tipo = 13 Or entity.Tipo = 14 Or entity.Tipo = 15 Then Snap_Sub_i = j Else Snap_Sub_i = 0
                                            Snap_i = Num
                                            Exit Sub
                                        End If
                                    Else
                                        If entity.Tipo = 8 Or entity.Tipo = 7 Or entity.Tipo = 6 Or entity.Tipo = 13 Or entity.Tipo = 14 Or entity.Tipo = 15 Then Snap_Sub_i = j Else Snap_Sub_i = 0
                                        Snap_i = Num
                                        Exit Sub
                                    End If
                                    SiInt = True
                                End If
                            Next
                            ' Grip checks follow. The centroid from BaricPoliline is offered only
                            ' when no command is pending, that is, when VarCmdP is empty.
                            If SiInt Then
                                If ((entity.Tipo = 8 Or entity.Tipo = 7 Or entity.Tipo = 6 Or entity.Tipo = 13 Or entity.Tipo = 15)) _
                                And VarCmdP = "" Then
                                    BaricPoliline(entity, x1, y1, 0)
                                    If SiPuntoSel(x1, y1, cdsx, cdsy) = True Then
                                        Snap_i = Num : Snap_Sub_i = 0 : Exit Sub
                                    End If
                                End If
                                ' Type 11: the direction of the first segment decides where its
                                ' label sits. For an azimuth in [0, π) the label is at Vertex(2)
                                ' offset by +Vertex(0); otherwise it is at Vertex(1) offset by
                                ' -Vertex(0).
                                If entity.Tipo = 11 Then
                                    x1 = entity.Vertex(2).x - entity.Vertex(1).x : y1 = entity.Vertex(2).y - entity.Vertex(1).y
                                    fCAD.Azimut(x1, y1, Ang)
                                    If Ang >= 0 And Ang < Math.PI Then
                                        x1 = entity.Vertex(2).x + entity.Vertex(0).x : y1 = entity.Vertex(2).y + entity.Vertex(0).y
                                        If SiPuntoSel(x1, y1, cdsx, cdsy) = True Then
                                            Snap_i = Num : Snap_Sub_i = 0 : Exit Sub
                                        End If
                                    Else
                                        x1 = entity.Vertex(1).x - entity.Vertex(0).x : y1 = entity.Vertex(1).y - entity.Vertex(0).y
                                        If SiPuntoSel(x1, y1, cdsx, cdsy) = True Then
                                            Snap_i = Num : Snap_Sub_i = 0 : Exit Sub
                                        End If
                                    End If
                                    ' End handles lie 15 screen pixels beyond each end, converted
                                    ' to drawing units by dividing by FattScreen. They run along
                                    ' the segment direction, with the azimuth applied as sine to x
                                    ' and cosine to y.
                                    x1 = entity.Vertex(2).x - entity.Vertex(1).x : y1 = entity.Vertex(2).y - entity.Vertex(1).y
                                    fCAD.Azimut(x1, y1, Ang)
                                    ' This start handle is placed backwards from Vertex(1) and
                                    ' reports Snap_Sub_i = 1; the forward handle past Vertex(2)
                                    ' reports 2.
                                    x1 = entity.Vertex(1).x - 15 / var_global.FattScreen * Math.Sin(Ang)
                                    y1 = entity.Vertex(1).y - 15 / var_global.FattScreen * Math.Cos(Ang)
                                    If SiPuntoSel(x1, y1, cdsx, cdsy) Then
                                        Snap_i = Num : Snap_Sub_i = 1 : Exit Sub
                                    End If

                                    x1 = entity.Vertex(2).x + 15 / var_global.FattScreen * Math.Sin(Ang)
                                    y1 = entity.Vertex(2).y + 15 / var_global.FattScreen * Math.Cos(Ang)
                                    If SiPuntoSel(x1, y1, cdsx, cdsy) Then
                                        Snap_i = Num : Snap_Sub_i = 2 : Exit Sub
                                    End If
                                End If

                                ' Type 13 uses the same label rule as type 11, but the direction
                                ' comes from its last segment, Vertex(Num-1) to Vertex(Num).
                                If entity.Tipo = 13 Then
                                    x1 = entity.Vertex(entity.Num).x - entity.Vertex(entity.Num - 1).x : y1 = entity.Vertex(entity.Num).y - entity.Vertex(entity.Num - 1).y
                                    fCAD.Azimut(x1, y1, Ang)
                                    If Ang >= 0 And Ang < Math.PI Then
                                        x1 = entity.Vertex(entity.Num).x + entity.Vertex(0).x : y1 = entity.Vertex(entity.Num).y + entity.Vertex(0).y
                                        If SiPuntoSel(x1, y1, cdsx, cdsy) = True Then
                                            Snap_i = Num : Snap_Sub_i = 0 : Exit Sub
                                        End If
                                    Else
                                        x1 = entity.Vertex(1).x - entity.Vertex(0).x : y1 = entity.Vertex(1).y - entity.Vertex(0).y
                                        If SiPuntoSel(x1, y1, cdsx, cdsy) = True Then
                                            Snap_i = Num : Snap_Sub_i = 0 : Exit Sub
                                        End If
                                    End If
                                End If
                                ' Type 14 exposes vertices 2 and 7 as extra grips. The entity
                                ' needs at least 7 stored vertices.
                                If entity.Tipo = 14 Then
                                    If SiPuntoSel(entity.Vertex(2).x, entity.Vertex(2).y, cdsx, cdsy) Then
                                        Snap_i = Num : Snap_Sub_i = 0 : Exit Sub
                                    End If
                                    If SiPuntoSel(entity.Vertex(7).x, entity.Vertex(7).y, cdsx, cdsy) Then
                                        Snap_i = Num : Snap_Sub_i = 0 : Exit Sub
                                    End If
                                End If
                                ' Type 15's label is at Vertex(1) offset by Vertex(0), with no
                                ' direction test.
                                If entity.Tipo = 15 Then
                                    x1 = entity.Vertex(1).x + entity.Vertex(0).x : y1 = entity.Vertex(1).y + entity.Vertex(0).y
                                    If SiPuntoSel(x1, y1, cdsx, cdsy) Then
                                        Snap_i = Num : Snap_Sub_i = 0 : Exit Sub
                                    End If
                                End If

                                ' VB evaluates And before Or, so this reads (type 8 with Flag = 0)
                                ' or type 13 or type 15.
                                If entity.Tipo = 8 And entity.Flag = 0 Or entity.Tipo = 13 Or entity.Tipo = 15 Then
                                    x1 = entity.Vertex(2).x - entity.Vertex(1).x : y1 = entity.Vertex(2).y - entity.Vertex(1).y
                                    fCAD.Azimut(x1, y1, Ang)
                                    x1 = entity.Vertex(1).x - 15 / var_global.FattScreen * Math.Sin(Ang)
                                    y1 = entity.Vertex(1).y - 15 / var_global.FattScreen * Math.Cos(Ang)
                                    If SiPuntoSel(x1, y1, cdsx, cdsy) Then
                                        Snap_i = Num : Snap_Sub_i = 1 : Exit Sub
                                    End If

                                    ' The end handle follows the last segment and reports that
                                    ' segment's index, entity.Num - 1. For example, a 5-vertex
                                    ' polyline reports 4.
                                    x1 = entity.Vertex(entity.Num).x - entity.Vertex(entity.Num - 1).x : y1 = entity.Vertex(entity.Num).y - entity.Vertex(entity.Num - 1).y
                                    fCAD.Azimut(x1, y1, Ang)
                                    x1 = entity.Vertex(entity.Num).x + 15 / var_global.FattScreen * Math.Sin(Ang)
                                    y1 = entity.Vertex(entity.Num).y + 15 / var_global.FattScreen * Math.Cos(Ang)
                                    If SiPuntoSel(x1, y1, cdsx, cdsy) Then
                                        Snap_i = Num : Snap_Sub_i = entity.Num - 1 : Exit Sub
                                    End If
                                End If
                            End If

                        Case 3
                            'CERCHIO
                            If entity.Vertex(2).x * var_global.FattScreen > 1 Then
                                s1x = RealToScreenX(entity.Vertex(1).x) : s1y = RealToScreenY(entity.Vertex(1).y)

                                ' This rejects circles whose bounding square lies wholly outside
                                ' the screen area from 0 to FinX and from 0 to FinY.
                                If Not (s1x + entity.Vertex(2).x * var_global.FattScreen < 0 Or s1x - entity.Vertex(2).x * var_global.FattScreen > var_global.FinX Or _
                                    s1y + entity.Vertex(2).x * var_global.FattScreen < 0 Or s1y - entity.Vertex(2).x * var_global.FattScreen > var_global.FinY) Then
                                    ' The circle is sampled so that neighbouring samples are about
                                    ' one pick box width apart. For example, with radius 10, Dsel
                                    ' 4 and FattScreen 2, the box is 4 units wide. That gives
                                    ' about 15.7 samples, so the step is about 0.4 rad, or 4 units
                                    ' of arc.
                                    xstp = (2 * Math.PI * entity.Vertex(2).x / ((Dsel * 2) / var_global.FattScreen))
                                    If xstp <> 0 Then xstp = 2 * Math.PI / xstp Else xstp = 1
                                    ' A sample is a hit when it falls inside the axis-aligned pick
                                    ' box, not when it merely crosses it.
                                    For xi = 0 To 2 * Math.PI Step xstp
                                        x1 = entity.Vertex(1).x + entity.Vertex(2).x * Math.Cos(xi)
                                        y1 = entity.Vertex(1).y + entity.Vertex(2).x * Math.Sin(xi)
                                        If y1 <= vert(2).y And y1 >= vert(0).y And x1 <= vert(1).x And x1 >= vert(0).x Then Snap_i = Num : Snap_Sub_i = 0 : Exit Sub
                                    Next
                                    ' The centre is also a grip.
                                    If SiPuntoSel(entity.Vertex(1).x, entity.Vertex(1).y, cdsx, cdsy) Then
                                        Snap_i = Num : Snap_Sub_i = 0 : Exit Sub
                                    End If
                                End If
                            End If

                        Case 4
                            'Arco
                            If entity.Vertex(2).x * var_global.FattScreen > 1 Then
                                s1x = RealToScreenX(entity.Vertex(1).x) : s1y = RealToScreenY(entity.Vertex(1).y)

                                If Not (s1x + entity.Vertex(2).x * var_global.FattScreen < 0 Or s1x - entity.Vertex(2).x * var_global.FattScreen > var_global.FinX Or _
                                    s1y + entity.Vertex(2).x * var_global.FattScreen < 0 Or s1y - entity.Vertex(2).x * var_global.FattScreen > var_global.FinY) Then
                                    ' The angular step that gives about one box width of arc is
                                    ' box width / radius. The fixed fallback covers a zero scale
                                    ' or a zero radius.
                                    If var_global.FattScreen <> 0 And entity.Vertex(2).x > 0 Then xstp = (Dsel * 2) / var_global.FattScreen / entity.Vertex(2).x Else xstp = 0.007853981633974483
                                    For xi = entity.Vertex(2).y To entity.Vertex(2).y + entity.Vertex(2).z Step xstp
                                        ' sin(a + π/2) equals cos(a) and cos(a + π/2) equals
                                        ' −sin(a), so a sample is at centre + r·(cos a, −sin a).
                                        x1 = entity.Vertex(1).x + entity.Vertex(2).x * Math.Sin(xi + Math.PI / 2)
                                        y1 = entity.Vertex(1).y + entity.Vertex(2).x * Math.Cos(xi + Math.PI / 2)
                                        If y1 <= vert(2).y And y1 >= vert(0).y And x1 <= vert(1).x And x1 >= vert(0).x Then Snap_i = Num : Snap_Sub_i = 0 : Exit Sub
                                    Next
                                    If SiPuntoSel(entity.Vertex(1).x, entity.Vertex(1).y, cdsx, cdsy) Then
                                        Snap_i = Num : Snap_Sub_i = 0 : Exit Sub
                                    End If
                                    ' The end point is checked explicitly because the stepped loop
                                    ' may stop short of the full sweep. The start point is the
                                    ' loop's first sample.
                                    x1 = entity.Vertex(1).x + entity.Vertex(2).x * Math.Sin(entity.Vertex(2).y + entity.Vertex(2).z + Math.PI / 2)
                                    y1 = entity.Vertex(1).y + entity.Vertex(2).x * Math.Cos(entity.Vertex(2).y + entity.Vertex(2).z + Math.PI / 2)
                                    If SiPuntoSel(x1, y1, cdsx, cdsy) Then
                                        Snap_i = Num : Snap_Sub_i = 0 : Exit Sub
                                    End If
                                End If
                            End If

                        Case 5
                            'Punto
                            If SiPuntoSel(entity.Vertex(1).x, entity.Vertex(1).y, cdsx, cdsy) Then
                                Snap_i = Num : Snap_Sub_i = 0 : Exit Sub
                            End If

                        Case 9
                            'Triangolo
                            SiInt = False
                            ' Triangle: the edges are 1-2, 2-3 and 3-1. k2 wraps back to vertex 1
                            ' for the closing edge, and a hit reports the edge number.
                            For j = 1 To 3
                                Dim k2 As Short = CShort(j + 1)
                                If j = 3 Then k2 = 1S
                                s1x = RealToScreenX(entity.Vertex(j).x) : s1y = RealToScreenY(entity.Vertex(j).y)
                                s2x = RealToScreenX(entity.Vertex(k2).x) : s2y = RealToScreenY(entity.Vertex(k2).y)

                                If Not OutOfScreen(s1x, s1y, s2x, s2y, False) Then
                                    If Not fCAD.real_intersection(entity.Vertex(j).x, entity.Vertex(j).y, entity.Vertex(k2).x, entity.Vertex(k2).y, vert(0).x, vert(0).y, vert(2).x, vert(2).y, x1, y1) Then
                                        If fCAD.real_intersection(entity.Vertex(j).x, entity.Vertex(j).y, entity.Vertex(k2).x, entity.Vertex(k2).y, vert(1).x, vert(1).y, vert(3).x, vert(3).y, x1, y1) Then
                                            Snap_Sub_i = j : Snap_i = Num : Exit Sub
                                        End If
                                    Else
                                        Snap_Sub_i = j : Snap_i = Num : Exit Sub
                                    End If
                                    SiInt = True
                                End If
                            Next
                            ' With at least one edge on screen, the centroid is a grip. A click
                            ' anywhere inside the triangle also selects it as a whole.
                            If SiInt Then
                                x1 = (entity.Vertex(1).x + entity.Vertex(2).x + entity.Vertex(3).x) / 3
                                y1 = (entity.Vertex(1).y + entity.Vertex(2).y + entity.Vertex(3).y) / 3
                                If SiPuntoSel(x1, y1, cdsx, cdsy) Then
                                    Snap_i = Num : Snap_Sub_i = 0 : Exit Sub
                                End If
                                If CubeDoc.CubeGeomUtils.PointInsideTriangle(entity.Vertex(1).x, entity.Vertex(1).y, entity.Vertex(2).x, entity.Vertex(2).y, entity.Vertex(3).x, entity.Vertex(3).y, ScreenToRealX(cdsx), ScreenToRealY(cdsy)) Then Snap_i = Num : Snap_Sub_i = 0 : Exit Sub
                            End If

                        Case 10
                            'TESTO
                            RettangoloTesto(entity, quad)
                            ' A return value of 4 from PtoInside is treated as the cursor being
                            ' inside the text rectangle, with var_global.Teta passed in. The
                            ' insertion point Vertex(1) is a further grip.
                            If CubeDoc.CubeGeomUtils.PtoInside(quad, 4, ScreenToRealX(cdsx), ScreenToRealY(cdsy), var_global.Teta) = 4 Then
                                Snap_i = Num : Snap_Sub_i = 0 : Exit Sub
                            End If

                            If SiPuntoSel(entity.Vertex(1).x, entity.Vertex(1).y, cdsx, cdsy) = True Then
                                Snap_i = Num : Snap_Sub_i = 0 : Exit Sub
                            End If

                        Case 12

                            SiInt = False
                            j = 1
                            ' Type 12 tests three separate segments, 1-2, 3-4 and 5-6, not a
                            ' connected chain. j therefore advances by 2 and the loop stops after
                            ' j = 5.
                            Do
                                s1x = RealToScreenX(entity.Vertex(j).x) : s1y = RealToScreenY(entity.Vertex(j).y)
                                s2x = RealToScreenX(entity.Vertex(j + 1).x) : s2y = RealToScreenY(entity.Vertex(j + 1).y)

                                If Not OutOfScreen(s1x, s1y, s2x, s2y, False) Then
                                    If Not fCAD.real_intersection(entity.Vertex(j + 1).x, entity.Vertex(j + 1).y, entity.Vertex(j).x, entity.Vertex(j).y, vert(0).x, vert(0).y, vert(2).x, vert(2).y, x1, y1) Then
                                        If fCAD.real_intersection(entity.Vertex(j + 1).x, entity.Vertex(j + 1).y, entity.Vertex(j).x, entity.Vertex(j).y, vert(1).x, vert(1).y, vert(3).x, vert(3).y, x1, y1) Then
                                            Snap_Sub_i = j : Snap_i = Num : Exit Sub
                                        End If
                                    Else
                                        Snap_Sub_i = j : Snap_i = Num : Exit Sub
                                    End If
                                    SiInt = True
                                End If
                                j = j + 2
                            Loop Until j > 6

                            ' Vertices 9, 7 and 8 are grips that all report Snap_Sub_i = 4. They
                            ' are checked only when one of the three segments was on screen.
                            If SiInt Then
                                If SiPuntoSel(entity.Vertex(9).x, entity.Vertex(9).y, cdsx, cdsy) Then
                                    Snap_i = Num : Snap_Sub_i = 4 : Exit Sub
                                End If
                                If SiPuntoSel(entity.Vertex(7).x, entity.Vertex(7).y, cdsx, cdsy) Then
                                    Snap_i = Num : Snap_Sub_i = 4 : Exit Sub
                                End If
                                If SiPuntoSel(entity.Vertex(8).x, entity.Vertex(8).y, cdsx, cdsy) Then
                                    Snap_i = Num : Snap_Sub_i = 4 : Exit Sub
                                End If
                            End If

                    End Select
                End If
            End If
        Next Num

    End Sub
#End Region

End Class

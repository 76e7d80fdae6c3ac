' Works out the object-snap point for a cursor position by collecting one candidate point for each
' enabled entry of Osnap and then keeping the candidate nearest the cursor in X and Y. Each mode
' first gets an entity index from SelezioneCAD, unless an earlier mode or the caller already
' supplied one. It then reads that entity's Tipo and Vertex data from the document's EntDisPianta
' collection; raster images and PuntoTopo points are searched as well. Candidates go into three
' parallel arrays that grow together. Modes 8 to 12 work from the previous click, P1Click, and
' only run when OsnapAttivo allows it.
Imports System.Drawing.Drawing2D
Imports System.Math
Imports System.Drawing.Printing
Imports CubeADriver
Imports System.Globalization.CultureInfo
Imports CubeDoc
Imports ThEditor.My.Resources

Partial Public Class rito
    Inherits RibbonForm

    ''' <summary>
    ''' Snap_i and Snap_Sub_i are both input and output: an entity index above zero that is passed
    ''' in is reused instead of picking again. On return CSnap holds the chosen point and
    ''' ValTipoSnap holds the Osnap index that produced it, or 0 when nothing matched. When nothing
    ''' matches, CSnap is left unchanged.
    ''' </summary>
    Private Sub CoordByOsnap(ByRef Snap_i As Integer, ByRef Snap_Sub_i As Integer, ByRef CSnap As Types.co3d, ByRef ValTipoSnap As Short, ByVal SnapNuvola As Boolean, ByVal CurPos As Point)
        Dim A3 As Double, A4 As Double, A5 As Double, A6 As Double, ColPiano As Short
        Dim i As Short, j As Integer, k As Short, Snap_j As Integer, G As Integer, pl As Short, pr As Short
        Dim X1 As Double, Y1 As Double, SSnap As Integer
        Dim x3 As Double, y3 As Double, z3 As Double

        ' These document collections are fetched once and shared by every snap mode below, so all
        ' candidates come from the same active document.
        Dim actDoc = var_global.getActiveDocument
        Dim layers = actDoc.GetLayers
        Dim pntTopo As CubePuntiTopo = actDoc.GetPuntiTopo
        Dim rast As CubeEntRaster = actDoc.GetEntRaster
        Dim disPianta = actDoc.GetEntDisPianta


        ' CoordScreen is a scratch array. Slot 1 holds the cursor in drawing units for the whole
        ' method, and each mode reuses slots 2 to 10 for its own intermediate points and
        ' distances, so no value in those slots survives from one mode to the next.
        Dim CoordScreen(0 To 10) As Types.co2d

        ' These three arrays run in parallel: ptSnap holds the candidate point, iSnap the index it
        ' came from and iSnap_sub the Osnap number that produced it. k counts the entries.
        Dim iSnap() As Integer, iSnap_sub() As Short, ptSnap() As Types.co3d


        ' Every distance test below compares drawing coordinates, so the cursor pixel is converted
        ' once here and stored in slot 1.
        CoordScreen(1).x = ScreenToRealX(CurPos.X)
        CoordScreen(1).y = ScreenToRealY(CurPos.Y)
        k = 0
        ' Index 0 of each array is never filled. Candidates start at index 1, so k equals the
        ' number of candidates found.
        ReDim ptSnap(0 To 0)
        ReDim iSnap(0 To 0)
        ReDim iSnap_sub(0 To 0)

        ' ValTipoSnap starts at zero so that a call finding no candidate reports 0.
        ValTipoSnap = 0

        ' Endpoint mode adds the entity vertex nearest the cursor. If no entity is under the
        ' cursor, it adds the nearest corner of a raster image instead.
        If Osnap(1) Then      'Snap endpoint (1)

            ' A Tipo 9 entity with sub-index 0 is discarded, both when the caller passes it in and
            ' when SelezioneCAD returns it. The Tipo 9 branches address .Vertex(Snap_Sub_i), which
            ' needs a sub-index of at least 1.
            If Snap_i > 0 AndAlso disPianta.EntDisPiantaByIndex(Snap_i).Tipo = 9 And Snap_Sub_i = 0 Then Snap_i = 0
            ' SelezioneCAD is only called when no entity index is known yet. A pick made here is
            ' then reused by the modes that follow.
            If Snap_i = 0 Then SelezioneCAD(CurPos.X, CurPos.Y, Snap_i, Snap_Sub_i, 0)
            If Snap_i > 0 AndAlso disPianta.EntDisPiantaByIndex(Snap_i).Tipo = 9 And Snap_Sub_i = 0 Then Snap_i = 0

            If Snap_i > 0 Then
                With disPianta.EntDisPiantaByIndex(Snap_i)
                    Select Case .Tipo
                        Case 1, 11
                            ' The distances from the cursor to Vertex(1) and Vertex(2) go into the
                            ' x fields of slots 2 and 3. Only these two vertices are tested for
                            ' Tipo 1 and 11.
                            CoordScreen(2).x = Sqrt((CoordScreen(1).x - .Vertex(1).x) ^ 2 + (CoordScreen(1).y - .Vertex(1).y) ^ 2)
                            CoordScreen(3).x = Sqrt((CoordScreen(1).x - .Vertex(2).x) ^ 2 + (CoordScreen(1).y - .Vertex(2).y) ^ 2)

                            ' When both distances are equal, Vertex(2) wins, because the test uses
                            ' >=.
                            If CoordScreen(2).x >= CoordScreen(3).x Then
                                k = k + 1
                                ReDim Preserve ptSnap(0 To k)
                                ReDim Preserve iSnap(0 To k)
                                ReDim Preserve iSnap_sub(0 To k)
                                iSnap_sub(k) = 1
                                ptSnap(k) = .Vertex(2)
                                iSnap(k) = Snap_i
                            Else
                                k = k + 1
                                ReDim Preserve ptSnap(0 To k)
                                ReDim Preserve iSnap(0 To k)
                                ReDim Preserve iSnap_sub(0 To k)
                                iSnap_sub(k) = 1
                                ptSnap(k) = .Vertex(1)
                                iSnap(k) = Snap_i
                            End If


                        Case 4
                            ' For Tipo 4, Vertex(1) is the centre and Vertex(2).x the radius. The
                            ' two ends lie at angle Vertex(2).y and at Vertex(2).y plus
                            ' Vertex(2).z, each offset by PI/2. x uses Sin and y uses Cos, the
                            ' same convention as the rest of this method.
                            CoordScreen(2).x = .Vertex(1).x + (.Vertex(2).x) * Sin(.Vertex(2).y + PI / 2)
                            CoordScreen(2).y = .Vertex(1).y + (.Vertex(2).x) * Cos(.Vertex(2).y + PI / 2)
                            CoordScreen(3).x = .Vertex(1).x + (.Vertex(2).x) * Sin(.Vertex(2).y + .Vertex(2).z + PI / 2)
                            CoordScreen(3).y = .Vertex(1).y + (.Vertex(2).x) * Cos(.Vertex(2).y + .Vertex(2).z + PI / 2)
                            CoordScreen(4).x = Sqrt((CoordScreen(1).x - CoordScreen(2).x) ^ 2 + (CoordScreen(1).y - CoordScreen(2).y) ^ 2)
                            CoordScreen(5).x = Sqrt((CoordScreen(1).x - CoordScreen(3).x) ^ 2 + (CoordScreen(1).y - CoordScreen(3).y) ^ 2)
                            If CoordScreen(4).x >= CoordScreen(5).x Then
                                k = k + 1
                                ReDim Preserve ptSnap(0 To k)
                                ReDim Preserve iSnap(0 To k)
                                ReDim Preserve iSnap_sub(0 To k)
                                iSnap_sub(k) = 1
                                ptSnap(k).x = CoordScreen(3).x
                                ptSnap(k).y = CoordScreen(3).y
                                ' These computed end points are 2D, so both take their height from
                                ' the centre vertex.
                                ptSnap(k).z = .Vertex(1).z
                                iSnap(k) = Snap_i
                            Else
                                k = k + 1
                                ReDim Preserve ptSnap(0 To k)
                                ReDim Preserve iSnap(0 To k)
                                ReDim Preserve iSnap_sub(0 To k)
                                iSnap_sub(k) = 1
                                ptSnap(k).x = CoordScreen(2).x
                                ptSnap(k).y = CoordScreen(2).y
                                ptSnap(k).z = .Vertex(1).z
                                iSnap(k) = Snap_i
                            End If

                        ' Tipo 5 has a single vertex to snap to, so it needs no distance test.
                        Case 5
                            k = k + 1
                            ReDim Preserve ptSnap(0 To k)
                            ReDim Preserve iSnap(0 To k)
                            ReDim Preserve iSnap_sub(0 To k)
                            iSnap_sub(k) = 1
                            ptSnap(k) = .Vertex(1)
                            iSnap(k) = Snap_i


                        Case 9
                            ' The vertex after Snap_Sub_i wraps from 4 back to 1, so Tipo 9 edges
                            ' run 1-2, 2-3 and 3-1. For example, Snap_Sub_i 3 gives pl 1.
                            pl = Snap_Sub_i + 1
                            If pl = 4 Then pl = 1
                            CoordScreen(2).x = Sqrt((CoordScreen(1).x - .Vertex(Snap_Sub_i).x) ^ 2 + (CoordScreen(1).y - .Vertex(Snap_Sub_i).y) ^ 2)
                            CoordScreen(3).x = Sqrt((CoordScreen(1).x - .Vertex(pl).x) ^ 2 + (CoordScreen(1).y - .Vertex(pl).y) ^ 2)

                            If CoordScreen(2).x >= CoordScreen(3).x Then
                                k = k + 1
                                ReDim Preserve ptSnap(0 To k)
                                ReDim Preserve iSnap(0 To k)
                                ReDim Preserve iSnap_sub(0 To k)
                                iSnap_sub(k) = 1
                                ptSnap(k) = .Vertex(pl)
                                iSnap(k) = Snap_i
                            Else
                                k = k + 1
                                ReDim Preserve ptSnap(0 To k)
                                ReDim Preserve iSnap(0 To k)
                                ReDim Preserve iSnap_sub(0 To k)
                                iSnap_sub(k) = 1
                                ptSnap(k) = .Vertex(Snap_Sub_i)
                                iSnap(k) = Snap_i
                            End If

                        ' For these types Snap_Sub_i picks the segment running from
                        ' Vertex(Snap_Sub_i) to Vertex(Snap_Sub_i + 1), and the nearer end of that
                        ' segment is added. A tie again goes to the second vertex.
                        Case 6, 7, 8, 12, 13, 14, 15   '.Vertex().count >= 2
                            CoordScreen(2).x = Sqrt((CoordScreen(1).x - .Vertex(Snap_Sub_i).x) ^ 2 + (CoordScreen(1).y - .Vertex(Snap_Sub_i).y) ^ 2)
                            CoordScreen(3).x = Sqrt((CoordScreen(1).x - .Vertex(Snap_Sub_i + 1).x) ^ 2 + (CoordScreen(1).y - .Vertex(Snap_Sub_i + 1).y) ^ 2)
                            If CoordScreen(2).x >= CoordScreen(3).x Then
                                k = k + 1
                                ReDim Preserve ptSnap(0 To k)
                                ReDim Preserve iSnap(0 To k)
                                ReDim Preserve iSnap_sub(0 To k)
                                iSnap_sub(k) = 1
                                ptSnap(k) = .Vertex(Snap_Sub_i + 1)
                                iSnap(k) = Snap_i
                            Else
                                k = k + 1
                                ReDim Preserve ptSnap(0 To k)
                                ReDim Preserve iSnap(0 To k)
                                ReDim Preserve iSnap_sub(0 To k)
                                iSnap_sub(k) = 1
                                ptSnap(k) = .Vertex(Snap_Sub_i)
                                iSnap(k) = Snap_i
                            End If

                    End Select
                End With
            Else

                'ricerca endPoint RASTER
                Snap_i = IndiceImmagine(CurPos.X, CurPos.Y)
                If Snap_i > 0 Then
                    ' The four corners are the origin plus the bitmap width and height in pixels,
                    ' each scaled by FattScalaX or FattScalaY. For example, a 100 by 50 bitmap at
                    ' origin (10,20) with both scales 0.5 has corners (10,20), (60,20), (60,45)
                    ' and (10,45).
                    With rast.EntRasterByIndex(Snap_i)
                        CoordScreen(2).x = .Origine.x
                        CoordScreen(2).y = .Origine.y
                        CoordScreen(3).x = .Origine.x + .Bmp.Width * .FattScalaX
                        CoordScreen(3).y = .Origine.y
                        CoordScreen(4).x = .Origine.x + .Bmp.Width * .FattScalaX
                        CoordScreen(4).y = .Origine.y + .Bmp.Height * .FattScalaY
                        CoordScreen(5).x = .Origine.x
                        CoordScreen(5).y = .Origine.y + .Bmp.Height * .FattScalaY

                        ' This finds the corner nearest the cursor, starting from slot 2. The
                        ' strict < keeps the earlier corner on a tie.
                        X1 = Sqrt((CoordScreen(2).x - CoordScreen(1).x) ^ 2 + (CoordScreen(2).y - CoordScreen(1).y) ^ 2)
                        j = 2
                        For i = 3 To 5
                            If Sqrt((CoordScreen(i).x - CoordScreen(1).x) ^ 2 + (CoordScreen(i).y - CoordScreen(1).y) ^ 2) < X1 Then
                                X1 = Sqrt((CoordScreen(i).x - CoordScreen(1).x) ^ 2 + (CoordScreen(i).y - CoordScreen(1).y) ^ 2)
                                j = i
                            End If
                        Next
                        k = k + 1
                        ReDim Preserve ptSnap(0 To k)
                        ReDim Preserve iSnap(0 To k)
                        ReDim Preserve iSnap_sub(0 To k)
                        iSnap_sub(k) = 1
                        ptSnap(k).x = CoordScreen(j).x
                        ptSnap(k).y = CoordScreen(j).y
                        ' A raster corner has no height of its own, so the current Elevazione is
                        ' used.
                        ptSnap(k).z = Elevazione
                        iSnap(k) = Snap_i
                    End With


                End If                'ricerca endPoint RASTER
                ' Snap_i is reset so the raster index is not mistaken for an entity index by the
                ' later modes. A raster candidate still keeps its index in iSnap.
                Snap_i = 0
            End If


        End If


        'ricerca endPoint PuntoTopo
        If Osnap(2) Then
            ' The PuntoTopo search runs only when ThpFinCAD equals CAD_PIANTA.
            If ThpFinCAD = CAD_PIANTA Then
                RicercaPuntiTopo2D(CurPos.X, CurPos.Y, G)
                If G > 0 Then
                    k = k + 1
                    ReDim Preserve ptSnap(0 To k)
                    ReDim Preserve iSnap(0 To k)
                    ReDim Preserve iSnap_sub(0 To k)
                    ' For this candidate iSnap holds the PuntoTopo index G, not an entity index.
                    ' If this candidate wins, Snap_i returns a point index.
                    iSnap_sub(k) = 2
                    With pntTopo.PointByIndex(G)
                        ptSnap(k).x = .Pos.x
                        ptSnap(k).y = .Pos.y
                        ptSnap(k).z = .Pos.z
                    End With
                    iSnap(k) = G

                End If
            End If
        End If

        ' Midpoint mode averages the two ends of the picked segment in all three coordinates.
        If Osnap(3) Then   'Snap midpoint(3)

            If Snap_i > 0 AndAlso disPianta.EntDisPiantaByIndex(Snap_i).Tipo = 9 And Snap_Sub_i = 0 Then Snap_i = 0
            If Snap_i = 0 Then SelezioneCAD(CurPos.X, CurPos.Y, Snap_i, Snap_Sub_i, 0)
            If Snap_i > 0 AndAlso disPianta.EntDisPiantaByIndex(Snap_i).Tipo = 9 And Snap_Sub_i = 0 Then Snap_i = 0

            If Snap_i > 0 Then
                With disPianta.EntDisPiantaByIndex(Snap_i)
                    Select Case .Tipo
                        Case 1, 11
                            k = k + 1
                            ReDim Preserve ptSnap(0 To k)
                            ReDim Preserve iSnap(0 To k)
                            ReDim Preserve iSnap_sub(0 To k)
                            iSnap_sub(k) = 3
                            ' For example, vertices (0,0,0) and (10,4,2) give the midpoint
                            ' (5,2,1).
                            ptSnap(k).x = (.Vertex(1).x + .Vertex(2).x) / 2
                            ptSnap(k).y = (.Vertex(1).y + .Vertex(2).y) / 2
                            ptSnap(k).z = (.Vertex(1).z + .Vertex(2).z) / 2
                            iSnap(k) = Snap_i

                        ' Tipo 6 and 14 appear in the endpoint list but not here, so they produce
                        ' no midpoint.
                        Case 7, 8, 12, 13, 15
                            k = k + 1
                            ReDim Preserve ptSnap(0 To k)
                            ReDim Preserve iSnap(0 To k)
                            ReDim Preserve iSnap_sub(0 To k)
                            iSnap_sub(k) = 3
                            ptSnap(k).x = (.Vertex(Snap_Sub_i).x + .Vertex(Snap_Sub_i + 1).x) / 2
                            ptSnap(k).y = (.Vertex(Snap_Sub_i).y + .Vertex(Snap_Sub_i + 1).y) / 2
                            ptSnap(k).z = (.Vertex(Snap_Sub_i).z + .Vertex(Snap_Sub_i + 1).z) / 2
                            iSnap(k) = Snap_i

                        Case 9
                            ' This uses the same 3-to-1 wrap as the endpoint case, so the midpoint
                            ' of Tipo 9 edge 3 lies between Vertex(3) and Vertex(1).
                            pl = Snap_Sub_i + 1
                            If pl = 4 Then pl = 1
                            k = k + 1
                            ReDim Preserve ptSnap(0 To k)
                            ReDim Preserve iSnap(0 To k)
                            ReDim Preserve iSnap_sub(0 To k)
                            iSnap_sub(k) = 3
                            ptSnap(k).x = (.Vertex(Snap_Sub_i).x + .Vertex(pl).x) / 2
                            ptSnap(k).y = (.Vertex(Snap_Sub_i).y + .Vertex(pl).y) / 2
                            ptSnap(k).z = (.Vertex(Snap_Sub_i).z + .Vertex(pl).z) / 2
                            iSnap(k) = Snap_i

                    End Select
                End With
            End If
        End If

        ' Centre mode applies no Tipo 9 filter and only handles Tipo 3 and 4. It returns Vertex(1)
        ' with its stored height.
        If Osnap(4) Then   'Snap Center(4)
            If Snap_i = 0 Then SelezioneCAD(CurPos.X, CurPos.Y, Snap_i, Snap_Sub_i, 0)
            If Snap_i > 0 Then
                With disPianta.EntDisPiantaByIndex(Snap_i)
                    Select Case .Tipo
                        Case 3, 4
                            k = k + 1
                            ReDim Preserve ptSnap(0 To k)
                            ReDim Preserve iSnap(0 To k)
                            ReDim Preserve iSnap_sub(0 To k)
                            iSnap_sub(k) = 4
                            ptSnap(k) = .Vertex(1)
                            iSnap(k) = Snap_i
                    End Select
                End With
            End If
        End If

        ' Quadrant mode builds four points around the centre Vertex(1) at angles 0, PI/2, PI and
        ' 3PI/2, with radius Vertex(2).x. It adds the one nearest the cursor.
        If Osnap(5) Then  'Snap Quadrant(5)
            If Snap_i = 0 Then SelezioneCAD(CurPos.X, CurPos.Y, Snap_i, Snap_Sub_i, 0)

            If Snap_i > 0 Then
                With disPianta.EntDisPiantaByIndex(Snap_i)
                    If .Tipo = 3 Or .Tipo = 4 Then
                        A3 = 0
                        ' Slots 2 to 5 receive the quadrant points in angle order, and slots 6 to
                        ' 9 receive their distances to the cursor in the same order.
                        For i = 2 To 5
                            CoordScreen(i).x = .Vertex(1).x + (.Vertex(2).x) * Sin(A3)
                            CoordScreen(i).y = .Vertex(1).y + (.Vertex(2).x) * Cos(A3)

                            A3 = A3 + PI / 2
                        Next
                        CoordScreen(6).x = Sqrt((CoordScreen(1).x - CoordScreen(2).x) ^ 2 + (CoordScreen(1).y - CoordScreen(2).y) ^ 2)
                        CoordScreen(7).x = Sqrt((CoordScreen(1).x - CoordScreen(3).x) ^ 2 + (CoordScreen(1).y - CoordScreen(3).y) ^ 2)
                        CoordScreen(8).x = Sqrt((CoordScreen(1).x - CoordScreen(4).x) ^ 2 + (CoordScreen(1).y - CoordScreen(4).y) ^ 2)
                        CoordScreen(9).x = Sqrt((CoordScreen(1).x - CoordScreen(5).x) ^ 2 + (CoordScreen(1).y - CoordScreen(5).y) ^ 2)
                        ' Slot 10 holds the smallest distance so far and Snap_j its slot. A tie
                        ' keeps the lower slot.
                        CoordScreen(10).x = CoordScreen(6).x
                        Snap_j = 6
                        For i = 7 To 9
                            If CoordScreen(i).x < CoordScreen(10).x Then
                                Snap_j = i
                                CoordScreen(10).x = CoordScreen(i).x
                            End If
                        Next
                        k = k + 1
                        ReDim Preserve ptSnap(0 To k)
                        ReDim Preserve iSnap(0 To k)
                        ReDim Preserve iSnap_sub(0 To k)
                        iSnap_sub(k) = 5
                        ' Distance slot Snap_j sits four slots after its point, so subtracting 4
                        ' finds the point. For example, a minimum in slot 8 returns the point in
                        ' slot 4, which was built at angle PI.
                        ptSnap(k).x = CoordScreen(Snap_j - 4).x
                        ptSnap(k).y = CoordScreen(Snap_j - 4).y
                        ptSnap(k).z = .Vertex(1).z
                        iSnap(k) = Snap_i

                    End If
                End With
            End If
        End If

        ' Intersection mode needs two distinct entities: the one already picked and a second one
        ' found under the cursor. The calculation is done by IntersezionePerOSNAP.
        If Osnap(6) Then   'Snap intersection(6)

            If Snap_i > 0 AndAlso disPianta.EntDisPiantaByIndex(Snap_i).Tipo = 9 And Snap_Sub_i = 0 Then Snap_i = 0
            If Snap_i = 0 Then SelezioneCAD(CurPos.X, CurPos.Y, Snap_i, Snap_Sub_i, 0)
            If Snap_i > 0 AndAlso disPianta.EntDisPiantaByIndex(Snap_i).Tipo = 9 And Snap_Sub_i = 0 Then Snap_i = 0

            If Snap_i > 0 Then


                ' The first entity and its sub-index are saved in Snap_j and SSnap. Snap_i is
                ' cleared so that the next SelezioneCAD call has to pick again.
                Snap_j = Snap_i
                SSnap = Snap_Sub_i

                Snap_i = 0

                With disPianta.EntDisPiantaByIndex(Snap_j)
                    ColPiano = .Tipo
                    ' The first entity's Tipo is set to 0 while the second pick runs, and each
                    ' branch below restores it from ColPiano. Any new path added here must restore
                    ' it too, or the entity keeps Tipo 0.
                    .Tipo = 0
                    SelezioneCAD(CurPos.X, CurPos.Y, Snap_i, Snap_Sub_i, 0)
                    If Snap_i > 0 AndAlso disPianta.EntDisPiantaByIndex(Snap_i).Tipo = 9 And Snap_Sub_i = 0 Then Snap_i = 0

                    If Snap_i > 0 Then
                        pr = disPianta.EntDisPiantaByIndex(Snap_i).Tipo
                        ' The original Tipo of both entities is passed in, because the first one
                        ' is still at 0 at this point. x3, y3 and z3 are used only when the
                        ' function returns True.
                        If IntersezionePerOSNAP(x3, y3, z3, disPianta, CoordScreen, ColPiano, pr, Snap_i, Snap_Sub_i, SSnap, Snap_j) Then
                            .Tipo = ColPiano
                            k = k + 1
                            ReDim Preserve ptSnap(0 To k)
                            ReDim Preserve iSnap(0 To k)
                            ReDim Preserve iSnap_sub(0 To k)
                            iSnap_sub(k) = 6
                            ptSnap(k).x = x3
                            ptSnap(k).y = y3
                            ptSnap(k).z = z3
                            ' The candidate records the second entity's index, so a winning
                            ' intersection returns that entity in Snap_i.
                            iSnap(k) = Snap_i
                        Else
                            Snap_i = 0
                            .Tipo = ColPiano
                        End If

                    Else
                        Snap_i = 0
                        .Tipo = ColPiano


                    End If

                End With


            End If

        End If

        ' Nearest mode places a point on the picked entity in the direction of its geometry, at a
        ' distance taken from the cursor.
        If Osnap(7) Then   'Snap Nearest(7)

            If Snap_i > 0 AndAlso disPianta.EntDisPiantaByIndex(Snap_i).Tipo = 9 And Snap_Sub_i = 0 Then Snap_i = 0
            If Snap_i = 0 Then SelezioneCAD(CurPos.X, CurPos.Y, Snap_i, Snap_Sub_i, 0)
            If Snap_i > 0 AndAlso disPianta.EntDisPiantaByIndex(Snap_i).Tipo = 9 And Snap_Sub_i = 0 Then Snap_i = 0

            If Snap_i > 0 Then
                With disPianta.EntDisPiantaByIndex(Snap_i)

                    If .Tipo = 1 Or .Tipo = 11 Then
                        X1 = .Vertex(2).x - .Vertex(1).x
                        Y1 = .Vertex(2).y - .Vertex(1).y
                        CoordScreen(2).x = Sqrt(X1 * X1 + Y1 * Y1)  'Coordinata x della retta
                        ' A3 receives the azimuth of the segment from Vertex(1) to Vertex(2). Slot
                        ' 2 keeps the segment length in x and the cursor's distance from Vertex(1)
                        ' in y.
                        fCAD.Azimut(X1, Y1, A3)
                        X1 = CoordScreen(1).x - .Vertex(1).x
                        Y1 = CoordScreen(1).y - .Vertex(1).y
                        CoordScreen(2).y = Sqrt(X1 * X1 + Y1 * Y1)  'Coordinata y del punto
                        k = k + 1
                        ReDim Preserve ptSnap(0 To k)
                        ReDim Preserve iSnap(0 To k)
                        ReDim Preserve iSnap_sub(0 To k)
                        iSnap_sub(k) = 7
                        ' The point sits along the segment direction at the cursor's straight-line
                        ' distance from Vertex(1). It is not a perpendicular projection.
                        ptSnap(k).x = .Vertex(1).x + CoordScreen(2).y * Sin(A3)
                        ptSnap(k).y = .Vertex(1).y + CoordScreen(2).y * Cos(A3)
                        ' Height is interpolated by the fraction distance/length. For example,
                        ' length 10, distance 4 and vertex heights 0 and 5 give 0 + 5 * 4 / 10 =
                        ' 2. Lengths not above Teta use Vertex(1).z, which avoids dividing by a
                        ' near-zero length.
                        If Abs(CoordScreen(2).x) > Teta Then
                            ptSnap(k).z = .Vertex(1).z + (((.Vertex(2).z - .Vertex(1).z) * CoordScreen(2).y) / CoordScreen(2).x)
                        Else
                            ptSnap(k).z = .Vertex(1).z
                        End If
                        iSnap(k) = Snap_i

                    ' For Tipo 3 and 4, the point lies on the circle of radius Vertex(2).x around
                    ' Vertex(1), in the direction from the centre to the cursor.
                    ElseIf .Tipo = 3 Or .Tipo = 4 Then
                        X1 = CoordScreen(1).x - .Vertex(1).x
                        Y1 = CoordScreen(1).y - .Vertex(1).y
                        fCAD.Azimut(X1, Y1, A3)
                        k = k + 1
                        ReDim Preserve ptSnap(0 To k)
                        ReDim Preserve iSnap(0 To k)
                        ReDim Preserve iSnap_sub(0 To k)
                        iSnap_sub(k) = 7
                        ptSnap(k).x = .Vertex(1).x + (.Vertex(2).x) * Sin(A3)
                        ptSnap(k).y = .Vertex(1).y + (.Vertex(2).x) * Cos(A3)
                        ptSnap(k).z = .Vertex(1).z
                        iSnap(k) = Snap_i

                    ' This is the same construction as Tipo 1 and 11, applied to the segment that
                    ' starts at Vertex(Snap_Sub_i).
                    ElseIf .Tipo = 8 Or .Tipo = 7 Or .Tipo = 12 Or .Tipo = 13 Or .Tipo = 15 Then
                        X1 = .Vertex(Snap_Sub_i + 1).x - .Vertex(Snap_Sub_i).x
                        Y1 = .Vertex(Snap_Sub_i + 1).y - .Vertex(Snap_Sub_i).y
                        CoordScreen(2).x = Sqrt(X1 * X1 + Y1 * Y1)  'Coordinata x della retta
                        fCAD.Azimut(X1, Y1, A3)
                        X1 = CoordScreen(1).x - .Vertex(Snap_Sub_i).x
                        Y1 = CoordScreen(1).y - .Vertex(Snap_Sub_i).y
                        CoordScreen(2).y = Sqrt(X1 * X1 + Y1 * Y1)
                        k = k + 1
                        ReDim Preserve ptSnap(0 To k)
                        ReDim Preserve iSnap(0 To k)
                        ReDim Preserve iSnap_sub(0 To k)
                        iSnap_sub(k) = 7
                        ptSnap(k).x = .Vertex(Snap_Sub_i).x + CoordScreen(2).y * Sin(A3)
                        ptSnap(k).y = .Vertex(Snap_Sub_i).y + CoordScreen(2).y * Cos(A3)
                        If Abs(CoordScreen(2).x) > Teta Then
                            ptSnap(k).z = .Vertex(Snap_Sub_i).z + (((.Vertex(Snap_Sub_i + 1).z - .Vertex(Snap_Sub_i).z) * CoordScreen(2).y) / CoordScreen(2).x)
                        Else
                            ptSnap(k).z = .Vertex(Snap_Sub_i).z
                        End If
                        iSnap(k) = Snap_i

                    ' For Tipo 9 the segment end uses the wrapped index pl, so edge 3 runs from
                    ' Vertex(3) to Vertex(1).
                    ElseIf .Tipo = 9 Then
                        pl = Snap_Sub_i + 1
                        If pl = 4 Then pl = 1
                        X1 = .Vertex(pl).x - .Vertex(Snap_Sub_i).x
                        Y1 = .Vertex(pl).y - .Vertex(Snap_Sub_i).y
                        CoordScreen(2).x = Sqrt(X1 * X1 + Y1 * Y1)  'Coordinata x della retta
                        fCAD.Azimut(X1, Y1, A3)
                        X1 = CoordScreen(1).x - .Vertex(Snap_Sub_i).x
                        Y1 = CoordScreen(1).y - .Vertex(Snap_Sub_i).y
                        CoordScreen(2).y = Sqrt(X1 * X1 + Y1 * Y1)
                        k = k + 1
                        ReDim Preserve ptSnap(0 To k)
                        ReDim Preserve iSnap(0 To k)
                        ReDim Preserve iSnap_sub(0 To k)
                        iSnap_sub(k) = 7
                        ptSnap(k).x = .Vertex(Snap_Sub_i).x + CoordScreen(2).y * Sin(A3)
                        ptSnap(k).y = .Vertex(Snap_Sub_i).y + CoordScreen(2).y * Cos(A3)
                        If Abs(CoordScreen(2).x) > Teta Then
                            ptSnap(k).z = .Vertex(Snap_Sub_i).z + (((.Vertex(pl).z - .Vertex(Snap_Sub_i).z) * CoordScreen(2).y) / CoordScreen(2).x)
                        Else
                            ptSnap(k).z = .Vertex(Snap_Sub_i).z
                        End If
                        iSnap(k) = Snap_i
                    End If

                End With

            End If
        End If

        ' Perpendicular mode projects the previous click P1Click onto the picked segment.
        ' OsnapAttivo must return True for it to run.
        If Osnap(8) Then   'Snap perpendicular(8)

            If OsnapAttivo() Then   'Se almeno un OSNAP su un oggetto è stato attivato il comando è abilitato

                If Snap_i > 0 AndAlso disPianta.EntDisPiantaByIndex(Snap_i).Tipo = 9 And Snap_Sub_i = 0 Then Snap_i = 0
                If Snap_i = 0 Then SelezioneCAD(CurPos.X, CurPos.Y, Snap_i, Snap_Sub_i, 0)
                If Snap_i > 0 AndAlso disPianta.EntDisPiantaByIndex(Snap_i).Tipo = 9 And Snap_Sub_i = 0 Then Snap_i = 0

                If Snap_i > 0 Then
                    With disPianta.EntDisPiantaByIndex(Snap_i)
                        If .Tipo = 1 Or .Tipo = 11 Then
                            ' ProiectionPointOnLine returns the projected point in x3 and y3. The
                            ' height is copied from P1Click rather than taken from the segment.
                            fCAD.ProiectionPointOnLine(.Vertex(1).x, .Vertex(1).y, .Vertex(2).x, .Vertex(2).y, P1Click.x, P1Click.y, x3, y3)
                            k = k + 1
                            ReDim Preserve ptSnap(0 To k)
                            ReDim Preserve iSnap(0 To k)
                            ReDim Preserve iSnap_sub(0 To k)
                            iSnap_sub(k) = 8
                            ptSnap(k).x = x3
                            ptSnap(k).y = y3
                            ptSnap(k).z = P1Click.z
                            iSnap(k) = Snap_i

                        ElseIf .Tipo = 8 Or .Tipo = 7 Or .Tipo = 12 Or .Tipo = 13 Or .Tipo = 15 Then
                            fCAD.ProiectionPointOnLine(.Vertex(Snap_Sub_i).x, .Vertex(Snap_Sub_i).y, .Vertex(Snap_Sub_i + 1).x, .Vertex(Snap_Sub_i + 1).y, P1Click.x, P1Click.y, x3, y3)
                            k = k + 1
                            ReDim Preserve ptSnap(0 To k)
                            ReDim Preserve iSnap(0 To k)
                            ReDim Preserve iSnap_sub(0 To k)
                            iSnap_sub(k) = 8
                            ptSnap(k).x = x3
                            ptSnap(k).y = y3
                            ptSnap(k).z = P1Click.z
                            iSnap(k) = Snap_i

                        ElseIf .Tipo = 9 Then
                            pl = Snap_Sub_i + 1

                            If pl = 4 Then pl = 1
                            fCAD.ProiectionPointOnLine(.Vertex(Snap_Sub_i).x, .Vertex(Snap_Sub_i).y, .Vertex(pl).x, .Vertex(pl).y, P1Click.x, P1Click.y, x3, y3)
                            k = k + 1
                            ReDim Preserve ptSnap(0 To k)
                            ReDim Preserve iSnap(0 To k)
                            ReDim Preserve iSnap_sub(0 To k)
                            iSnap_sub(k) = 8
                            ptSnap(k).x = x3
                            ptSnap(k).y = y3
                            ptSnap(k).z = P1Click.z
                            iSnap(k) = Snap_i
                        End If

                    End With
                End If
            Else
                ' When OsnapAttivo is False, the index is cleared so the later modes pick afresh.
                x3 = 0 : y3 = 0 : Snap_i = 0
            End If
        End If

        ' Tangent mode finds the two points on a Tipo 3 or 4 circle whose tangent lines pass
        ' through P1Click, then keeps the one nearer the cursor.
        If Osnap(9) Then   'Snap tangent(9)

            If OsnapAttivo() Then   'Se almeno un OSNAP su un oggetto è stato attivato il comando è abilitato

                If Snap_i = 0 Then SelezioneCAD(CurPos.X, CurPos.Y, Snap_i, Snap_Sub_i, 0)
                If Snap_i > 0 Then
                    With disPianta.EntDisPiantaByIndex(Snap_i)
                        If .Tipo = 3 Or .Tipo = 4 Then
                            X1 = .Vertex(1).x - P1Click.x
                            Y1 = .Vertex(1).y - P1Click.y
                            fCAD.Azimut(X1, Y1, A3)
                            CoordScreen(2).x = Sqrt(X1 * X1 + Y1 * Y1)
                            ' The tangent length is the square root of d squared minus r squared.
                            ' When P1Click lies on or inside the circle this value is not
                            ' positive, and no candidate is added.
                            CoordScreen(2).y = CoordScreen(2).x ^ 2 - .Vertex(2).x ^ 2
                            If Not (CoordScreen(2).y <= 0) Then
                                ' For example, d = 5 and r = 3 give a tangent length of 4. The two
                                ' points then lie 4 units from P1Click, at azimuth A3 plus or
                                ' minus Atan(3/4).
                                CoordScreen(2).y = Sqrt(CoordScreen(2).y)
                                'Calcolo punti tangenti
                                CoordScreen(3).x = P1Click.x + CoordScreen(2).y * Sin(A3 - Atan((.Vertex(2).x / CoordScreen(2).y)))
                                CoordScreen(3).y = P1Click.y + CoordScreen(2).y * Cos(A3 - Atan((.Vertex(2).x / CoordScreen(2).y)))
                                CoordScreen(4).x = P1Click.x + CoordScreen(2).y * Sin(A3 + Atan((.Vertex(2).x / CoordScreen(2).y)))
                                CoordScreen(4).y = P1Click.y + CoordScreen(2).y * Cos(A3 + Atan((.Vertex(2).x / CoordScreen(2).y)))
                                X1 = Sqrt((CoordScreen(3).x - CoordScreen(1).x) ^ 2 + (CoordScreen(3).y - CoordScreen(1).y) ^ 2)
                                Y1 = Sqrt((CoordScreen(4).x - CoordScreen(1).x) ^ 2 + (CoordScreen(4).y - CoordScreen(1).y) ^ 2)
                                ' A tie between the two tangent points goes to the first one, at
                                ' A3 minus the offset.
                                If X1 <= Y1 Then x3 = CoordScreen(3).x : y3 = CoordScreen(3).y Else x3 = CoordScreen(4).x : y3 = CoordScreen(4).y
                                k = k + 1
                                ReDim Preserve ptSnap(0 To k)
                                ReDim Preserve iSnap(0 To k)
                                ReDim Preserve iSnap_sub(0 To k)
                                iSnap_sub(k) = 9
                                ptSnap(k).x = x3
                                ptSnap(k).y = y3
                                ptSnap(k).z = .Vertex(1).z
                                iSnap(k) = Snap_i
                            End If


                        End If
                    End With
                End If
            Else
                x3 = 0 : y3 = 0 : Snap_i = 0
            End If
        End If


        ' Parallel mode takes the segment end nearest the cursor and shifts it by P1Click minus
        ' the projection of P1Click onto the segment line.
        If Osnap(10) Then   'Snap parallel(10)

            If OsnapAttivo() Then   'Se almeno un OSNAP su un oggetto è stato attivato il comando è abilitato
                If Snap_i = 0 Then SelezioneCAD(CurPos.X, CurPos.Y, Snap_i, Snap_Sub_i, 0)
                If Snap_i > 0 Then
                    With disPianta.EntDisPiantaByIndex(Snap_i)
                        Select Case .Tipo
                            Case 1, 11
                                CoordScreen(2).x = Sqrt((CoordScreen(1).x - .Vertex(1).x) ^ 2 + (CoordScreen(1).y - .Vertex(1).y) ^ 2)
                                CoordScreen(3).x = Sqrt((CoordScreen(1).x - .Vertex(2).x) ^ 2 + (CoordScreen(1).y - .Vertex(2).y) ^ 2)
                                If CoordScreen(2).x >= CoordScreen(3).x Then
                                    CoordScreen(4).x = .Vertex(2).x : CoordScreen(4).y = .Vertex(2).y
                                Else
                                    CoordScreen(4).x = .Vertex(1).x : CoordScreen(4).y = .Vertex(1).y
                                End If
                                fCAD.ProiectionPointOnLine(.Vertex(1).x, .Vertex(1).y, .Vertex(2).x, .Vertex(2).y, P1Click.x, P1Click.y, CoordScreen(5).x, CoordScreen(5).y)
                                k = k + 1
                                ReDim Preserve ptSnap(0 To k)
                                ReDim Preserve iSnap(0 To k)
                                ReDim Preserve iSnap_sub(0 To k)
                                iSnap_sub(k) = 10
                                ' For example, with P1Click (3,4), a returned projection (3,0) and
                                ' chosen end (10,0), the candidate is (3 - 3 + 10, 4 - 0 + 0) =
                                ' (10,4). The height is that of P1Click.
                                ptSnap(k).x = P1Click.x - CoordScreen(5).x + CoordScreen(4).x
                                ptSnap(k).y = P1Click.y - CoordScreen(5).y + CoordScreen(4).y
                                ptSnap(k).z = P1Click.z
                                iSnap(k) = Snap_i

                            Case 7, 8, 12, 13, 15
                                CoordScreen(2).x = Sqrt((CoordScreen(1).x - .Vertex(Snap_Sub_i).x) ^ 2 + (CoordScreen(1).y - .Vertex(Snap_Sub_i).y) ^ 2)
                                CoordScreen(3).x = Sqrt((CoordScreen(1).x - .Vertex(Snap_Sub_i + 1).x) ^ 2 + (CoordScreen(1).y - .Vertex(Snap_Sub_i + 1).y) ^ 2)
                                If CoordScreen(2).x >= CoordScreen(3).x Then
                                    CoordScreen(4).x = .Vertex(Snap_Sub_i + 1).x : CoordScreen(4).y = .Vertex(Snap_Sub_i + 1).y
                                Else
                                    CoordScreen(4).x = .Vertex(Snap_Sub_i).x : CoordScreen(4).y = .Vertex(Snap_Sub_i).y
                                End If
                                fCAD.ProiectionPointOnLine(.Vertex(Snap_Sub_i).x, .Vertex(Snap_Sub_i).y, .Vertex(Snap_Sub_i + 1).x, .Vertex(Snap_Sub_i + 1).y, P1Click.x, P1Click.y, CoordScreen(5).x, CoordScreen(5).y)
                                k = k + 1
                                ReDim Preserve ptSnap(0 To k)
                                ReDim Preserve iSnap(0 To k)
                                ReDim Preserve iSnap_sub(0 To k)
                                iSnap_sub(k) = 10
                                ptSnap(k).x = P1Click.x - CoordScreen(5).x + CoordScreen(4).x
                                ptSnap(k).y = P1Click.y - CoordScreen(5).y + CoordScreen(4).y
                                ptSnap(k).z = P1Click.z
                                iSnap(k) = Snap_i

                        End Select
                    End With
                End If
            Else
                x3 = 0 : y3 = 0 : Snap_i = 0
            End If
        End If

        ' Mode 11 hands the segment, P1Click and the cursor in slot 1 to fCAD.intersection and
        ' uses the point it writes to slot 2. It covers Tipo 1 and 11 and segment types 7, 8, 13
        ' and 15.
        If Osnap(11) Then    'Snap intersection(11)
            If OsnapAttivo() Then   'Se almeno un OSNAP su un oggetto è stato attivato il comando è abilitato
                If Snap_i = 0 Then SelezioneCAD(CurPos.X, CurPos.Y, Snap_i, Snap_Sub_i, 0)
                If Snap_i > 0 Then
                    With disPianta.EntDisPiantaByIndex(Snap_i)
                        Select Case .Tipo
                            Case 1, 11
                                fCAD.intersection(.Vertex(1).x, .Vertex(1).y, .Vertex(2).x, .Vertex(2).y, P1Click.x, P1Click.y, CoordScreen(1).x, CoordScreen(1).y, CoordScreen(2).x, CoordScreen(2).y)
                                k = k + 1
                                ReDim Preserve ptSnap(0 To k)
                                ReDim Preserve iSnap(0 To k)
                                ReDim Preserve iSnap_sub(0 To k)
                                iSnap_sub(k) = 11
                                ptSnap(k).x = CoordScreen(2).x
                                ptSnap(k).y = CoordScreen(2).y
                                ptSnap(k).z = P1Click.z
                                iSnap(k) = Snap_i
                            Case 7, 8, 13, 15
                                fCAD.intersection(.Vertex(Snap_Sub_i).x, .Vertex(Snap_Sub_i).y, .Vertex(Snap_Sub_i + 1).x, .Vertex(Snap_Sub_i + 1).y, P1Click.x, P1Click.y, CoordScreen(1).x, CoordScreen(1).y, CoordScreen(2).x, CoordScreen(2).y)
                                k = k + 1
                                ReDim Preserve ptSnap(0 To k)
                                ReDim Preserve iSnap(0 To k)
                                ReDim Preserve iSnap_sub(0 To k)
                                iSnap_sub(k) = 11
                                ptSnap(k).x = CoordScreen(2).x
                                ptSnap(k).y = CoordScreen(2).y
                                ptSnap(k).z = P1Click.z
                                iSnap(k) = Snap_i
                        End Select
                    End With
                End If
            End If
        End If


        ' Plane mode uses only Tipo 9. It builds a plane from the entity's three vertices and
        ' projects P1Click onto it.
        If Osnap(12) Then    'Snap Plane
            If OsnapAttivo() Then   'Se almeno un OSNAP su un oggetto è stato attivato il comando è abilitato
                If Snap_i = 0 Then SelezioneCAD(CurPos.X, CurPos.Y, Snap_i, Snap_Sub_i, 0)
                If Snap_i > 0 Then
                    With disPianta.EntDisPiantaByIndex(Snap_i)
                        Select Case .Tipo
                            Case 9
                                ' A4, A5 and A6 hold the plane values returned by Piano3Pti. The
                                ' final selection reuses A4 and A5 as distances, but only after
                                ' this point.
                                Piano3Pti(.Vertex(1), .Vertex(2), .Vertex(3), A4, A5, A6) 'Piano degli ultimi 3 punti
                                k = k + 1
                                ReDim Preserve ptSnap(0 To k)
                                ReDim Preserve iSnap(0 To k)
                                ReDim Preserve iSnap_sub(0 To k)
                                iSnap_sub(k) = 12
                                iSnap(k) = Snap_i
                                ' The projection writes straight into the new ptSnap entry, so
                                ' that entry must be allocated before this call.
                                fCAD.ProiectionPointOnPlane(A4, A5, A6, P1Click.x, P1Click.y, P1Click.z, ptSnap(k).x, ptSnap(k).y, ptSnap(k).z)
                        End Select
                    End With
                End If
            End If
        End If


        ' Grid mode adds each node of the parameter grid accepted by SiPuntoSel for the cursor
        ' pixel. Several nodes can be added in one call, and the final step keeps the nearest.
        If Osnap(13) And ParamOnOff Then    'Snap parametro grafico

            ' With Parametratura 4 or 5 the grid extends one step beyond each rounded limit. For
            ' example, ParamMinX 12 with step 5 gives CInt(2.4) = 2, so the scan starts at (2 - 1)
            ' * 5 = 5.
            If (Parametratura = 4 Or Parametratura = 5) Then
                For X1 = (CInt(ParamMinX / ParamPassoX) - 1) * ParamPassoX To (CInt(ParamMaxX / ParamPassoX) + 1) * ParamPassoX Step ParamPassoX
                    For Y1 = (CInt(ParamMinY / ParamPassoY) - 1) * ParamPassoY To (CInt(ParamMaxY / ParamPassoY) + 1) * ParamPassoY Step ParamPassoY
                        If SiPuntoSel(X1, Y1, CurPos.X, CurPos.Y) Then
                            k = k + 1
                            ReDim Preserve ptSnap(0 To k)
                            ReDim Preserve iSnap(0 To k)
                            ReDim Preserve iSnap_sub(0 To k)
                            iSnap_sub(k) = 13
                            ptSnap(k).x = X1
                            ptSnap(k).y = Y1
                            ' Grid nodes carry height 0 and index 0, so a winning grid node
                            ' returns Snap_i 0.
                            ptSnap(k).z = 0
                            iSnap(k) = 0
                        End If
                    Next
                Next
            Else
                ' Here the limits are only rounded to the step. With ParamMinX 12 and step 5 the
                ' scan starts at 2 * 5 = 10. CInt rounds to the nearest integer, with halves going
                ' to even.
                For X1 = CInt(ParamMinX / ParamPassoX) * ParamPassoX To CInt(ParamMaxX / ParamPassoX) * ParamPassoX Step ParamPassoX
                    For Y1 = CInt(ParamMinY / ParamPassoY) * ParamPassoY To CInt(ParamMaxY / ParamPassoY) * ParamPassoY Step ParamPassoY
                        If SiPuntoSel(X1, Y1, CurPos.X, CurPos.Y) Then
                            k = k + 1
                            ReDim Preserve ptSnap(0 To k)
                            ReDim Preserve iSnap(0 To k)
                            ReDim Preserve iSnap_sub(0 To k)
                            iSnap_sub(k) = 13
                            ptSnap(k).x = X1
                            ptSnap(k).y = Y1
                            ptSnap(k).z = 0
                            iSnap(k) = 0
                        End If
                    Next
                Next
            End If
        End If

        ' With no candidates the method returns early. CSnap keeps its old value and Snap_i keeps
        ' whatever the modes left in it.
        If k = 0 Then
            ValTipoSnap = 0
            Exit Sub
        ElseIf k = 1 Then
            CSnap = ptSnap(k)
            Snap_i = iSnap(k)
            ValTipoSnap = iSnap_sub(k)

        ElseIf k > 1 Then
            ' With several candidates the first one is the starting best. Each later one replaces
            ' it only when strictly nearer in X and Y; height is ignored, and a tie keeps the
            ' earlier mode.
            CSnap = ptSnap(1)
            Snap_i = iSnap(1)
            ValTipoSnap = iSnap_sub(1)
            X1 = CoordScreen(1).x - ptSnap(1).x
            Y1 = CoordScreen(1).y - ptSnap(1).y
            A5 = Sqrt(X1 * X1 + Y1 * Y1)
            For i = 2 To k
                X1 = CoordScreen(1).x - ptSnap(i).x
                Y1 = CoordScreen(1).y - ptSnap(i).y
                A4 = Sqrt(X1 * X1 + Y1 * Y1)
                If A4 < A5 Then
                    CSnap = ptSnap(i)
                    Snap_i = iSnap(i)
                    ValTipoSnap = iSnap_sub(i)
                    A5 = A4
                End If
            Next
        End If
        ' The candidate arrays are local to this call, so they are released here.
        Erase ptSnap
        Erase iSnap
        Erase iSnap_sub

    End Sub


End Class

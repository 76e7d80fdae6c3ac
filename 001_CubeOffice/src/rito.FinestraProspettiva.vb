' Implements rectangle selection in the perspective 3D view, plus a hit test that finds the raster
' image under a screen point. The selection routine projects 3D vertices into view coordinates
' using the current view angles, the view distance and the view origin. It then marks drawing
' entities, topographic points and, for some commands, contours that lie wholly inside the
' rectangle P1Click–P2Click or, optionally, cross its edges, and regenerates the graphics. The
' raster hit test converts each image's world extent to screen pixels and returns the first image
' containing the point. Both routines read the active document's layers and rely on form state
' (view origin, angles, click corners, screen factor) being set before they are called.
Imports CubeDoc

Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm

    ''' <summary>
    ''' Marks as selected every eligible entity of entGrafiche, every topographic point and, for
    ''' contour commands, every contour whose projection falls inside the click rectangle; when
    ''' Intersez is True, a shape whose projected segments cross any rectangle edge is selected too.
    ''' </summary>
    Private Sub SelezioneConFinestra3D(ByVal entGrafiche As CubeDoc.CubeEntDisPianta, ByVal Intersez As Boolean)
        ' These receive the intersection point from each real_intersection call; only the Boolean
        ' result of those calls is used here.
        Dim i As Double, j As Double

        Dim doc As CubeDoc.CubeDocument = getActiveDocument()
        Dim cl As CubeDoc.CubeLayers = doc.GetLayers()
        Dim ctp As CubeDoc.CubePuntiTopo = doc.GetPuntiTopo()
        Dim cc As CubeDoc.CubeContorni = doc.GetContorni()

        ' Angles are in gradians (400 per turn), hence π/200; e.g. AngOriz = 100 gives π/2, so cs
        ' = 1 and ccos = 0. The sines and cosines are computed once and passed to every projection
        ' call instead of being recomputed per vertex.
        Dim cs As Double = Math.Sin(AngOriz * Math.PI / 200)
        Dim ccos As Double = Math.Cos(AngOriz * Math.PI / 200)
        Dim csT As Double = Math.Sin(AngVert * Math.PI / 200)
        Dim ccosT As Double = Math.Cos(AngVert * Math.PI / 200)

        Dim DispP1 As CubeDoc.Types.co2d, DispP2 As CubeDoc.Types.co2d

        Dim t As Integer
        Dim j1, k1 As Int32

        ' The wait cursor is restored at the end of the method only when it finishes normally.
        Cursor.Current = Cursors.WaitCursor

        ' Indices are 1-based and the count is read once, so the loop covers exactly the entities
        ' present at the start.
        t = 1 : Dim EDPN = entGrafiche.GetCount() : While t <= EDPN
            Dim ed As CubeDoc.Types.Disegno = entGrafiche.EntDisPiantaByIndex(t)
            Dim lyr As CubeDoc.Types.Layer = cl.LayerByIndex(ed.Layer)
            ' Hidden or locked layers, entities already selected and types of zero or less are
            ' skipped, so selection only ever grows here. Because of Not ed.Sel, the block
            ' propagation below runs only for entities this pass newly selects.
            If lyr.visibile And Not lyr.bloccato And Not ed.Sel And ed.Tipo > 0 Then
                Select Case ed.Tipo
                    Case 1, 6, 7, 8, 11, 13, 14, 15   'segmenti,polilinea,contorno segm.,spline,ellisseno
                        'Congiungimento punto iniziale
                        j1 = ed.Num
                        ' A vertex counts as inside only if P1Click holds the smaller and P2Click
                        ' the larger x and y; with the corners the other way round, no vertex
                        ' passes. The loop exits at the first vertex outside.
                        For k1 = 1 To j1
                            DispP1.x = From3Dto2DX(DistPtoVis, cs, csT, ccos, ccosT, ed.Vertex(k1).x - OrigineVista3D.x, ed.Vertex(k1).y - OrigineVista3D.y, ed.Vertex(k1).z - OrigineVista3D.z)
                            DispP1.y = From3Dto2DY(DistPtoVis, cs, csT, ccos, ccosT, ed.Vertex(k1).x - OrigineVista3D.x, ed.Vertex(k1).y - OrigineVista3D.y, ed.Vertex(k1).z - OrigineVista3D.z)
                            If Not (DispP1.x <= P2Click.x And DispP1.x >= P1Click.x And DispP1.y <= P2Click.y And DispP1.y >= P1Click.y) Then
                                Exit For
                            End If
                        Next
                        ' k1 exceeds j1 only when the loop ran to the end without Exit For, i.e.
                        ' every vertex was inside. With Num = 0 the loop body never runs, k1 stays
                        ' 1 and the entity is selected.
                        If k1 > j1 Then
                            ed.Sel = True
                        End If
                        'Attraversamento
                        If Intersez = True Then
                            ' Crossing checks the Num-1 consecutive segments as an open chain,
                            ' with no closing segment from the last vertex back to the first; a
                            ' single-vertex entity has no segments to test.
                            j1 = ed.Num - 1
                            For k1 = 1 To j1
                                DispP1.x = From3Dto2DX(DistPtoVis, cs, csT, ccos, ccosT, ed.Vertex(k1).x - OrigineVista3D.x, ed.Vertex(k1).y - OrigineVista3D.y, ed.Vertex(k1).z - OrigineVista3D.z)
                                DispP1.y = From3Dto2DY(DistPtoVis, cs, csT, ccos, ccosT, ed.Vertex(k1).x - OrigineVista3D.x, ed.Vertex(k1).y - OrigineVista3D.y, ed.Vertex(k1).z - OrigineVista3D.z)
                                DispP2.x = From3Dto2DX(DistPtoVis, cs, csT, ccos, ccosT, ed.Vertex(k1 + 1).x - OrigineVista3D.x, ed.Vertex(k1 + 1).y - OrigineVista3D.y, ed.Vertex(k1 + 1).z - OrigineVista3D.z)
                                DispP2.y = From3Dto2DY(DistPtoVis, cs, csT, ccos, ccosT, ed.Vertex(k1 + 1).x - OrigineVista3D.x, ed.Vertex(k1 + 1).y - OrigineVista3D.y, ed.Vertex(k1 + 1).z - OrigineVista3D.z)

                                ' Each segment is tested in turn against the left, top, right and
                                ' bottom edges of the rectangle, built from the two click corners.
                                ' The first hit selects the entity and stops the segment loop.
                                If fCAD.real_intersection(DispP1.x, DispP1.y, DispP2.x, DispP2.y, P1Click.x, P1Click.y, P1Click.x, P2Click.y, i, j) Then
                                    ed.Sel = True
                                    Exit For
                                ElseIf fCAD.real_intersection(DispP1.x, DispP1.y, DispP2.x, DispP2.y, P1Click.x, P2Click.y, P2Click.x, P2Click.y, i, j) Then
                                    ed.Sel = True
                                    Exit For
                                ElseIf fCAD.real_intersection(DispP1.x, DispP1.y, DispP2.x, DispP2.y, P2Click.x, P2Click.y, P2Click.x, P1Click.y, i, j) Then
                                    ed.Sel = True
                                    Exit For
                                ElseIf fCAD.real_intersection(DispP1.x, DispP1.y, DispP2.x, DispP2.y, P2Click.x, P1Click.y, P1Click.x, P1Click.y, i, j) Then
                                    ed.Sel = True
                                    Exit For
                                End If
                            Next
                        End If
                    Case 9   'vista bloccata
                        'Congiungimento punto iniziale
                        j1 = ed.Num
                        ' Same all-vertices-inside test as for the line-like types above.
                        For k1 = 1 To j1
                            DispP1.x = From3Dto2DX(DistPtoVis, cs, csT, ccos, ccosT, ed.Vertex(k1).x - OrigineVista3D.x, ed.Vertex(k1).y - OrigineVista3D.y, ed.Vertex(k1).z - OrigineVista3D.z)
                            DispP1.y = From3Dto2DY(DistPtoVis, cs, csT, ccos, ccosT, ed.Vertex(k1).x - OrigineVista3D.x, ed.Vertex(k1).y - OrigineVista3D.y, ed.Vertex(k1).z - OrigineVista3D.z)
                            If Not (DispP1.x <= P2Click.x And DispP1.x >= P1Click.x And DispP1.y <= P2Click.y And DispP1.y >= P1Click.y) Then
                                Exit For
                            End If
                        Next
                        If k1 > j1 Then
                            ed.Sel = True
                        End If
                        'Attraversamento
                        If Intersez = True Then
                            Dim l1 As Short
                            ' Crossing for this type uses only vertices 1–3, treated as a closed
                            ' triangle: edges 1→2, 2→3 and 3→1.
                            For k1 = 1 To 3
                                l1 = k1 + 1
                                ' Wraps vertex 4 back to 1, so the third edge closes the triangle.
                                If l1 = 4 Then l1 = 1
                                DispP1.x = From3Dto2DX(DistPtoVis, cs, csT, ccos, ccosT, ed.Vertex(k1).x - OrigineVista3D.x, ed.Vertex(k1).y - OrigineVista3D.y, ed.Vertex(k1).z - OrigineVista3D.z)
                                DispP1.y = From3Dto2DY(DistPtoVis, cs, csT, ccos, ccosT, ed.Vertex(k1).x - OrigineVista3D.x, ed.Vertex(k1).y - OrigineVista3D.y, ed.Vertex(k1).z - OrigineVista3D.z)
                                DispP2.x = From3Dto2DX(DistPtoVis, cs, csT, ccos, ccosT, ed.Vertex(l1).x - OrigineVista3D.x, ed.Vertex(l1).y - OrigineVista3D.y, ed.Vertex(l1).z - OrigineVista3D.z)
                                DispP2.y = From3Dto2DY(DistPtoVis, cs, csT, ccos, ccosT, ed.Vertex(l1).x - OrigineVista3D.x, ed.Vertex(l1).y - OrigineVista3D.y, ed.Vertex(l1).z - OrigineVista3D.z)

                                If fCAD.real_intersection(DispP1.x, DispP1.y, DispP2.x, DispP2.y, P1Click.x, P1Click.y, P1Click.x, P2Click.y, i, j) Then
                                    ed.Sel = True
                                    Exit For
                                ElseIf fCAD.real_intersection(DispP1.x, DispP1.y, DispP2.x, DispP2.y, P1Click.x, P2Click.y, P2Click.x, P2Click.y, i, j) Then
                                    ed.Sel = True
                                    Exit For
                                ElseIf fCAD.real_intersection(DispP1.x, DispP1.y, DispP2.x, DispP2.y, P2Click.x, P2Click.y, P2Click.x, P1Click.y, i, j) Then
                                    ed.Sel = True
                                    Exit For
                                ElseIf fCAD.real_intersection(DispP1.x, DispP1.y, DispP2.x, DispP2.y, P2Click.x, P1Click.y, P1Click.x, P1Click.y, i, j) Then
                                    ed.Sel = True
                                    Exit For
                                End If
                            Next
                        End If
                    Case 3, 4   'cerchio
                        ' The circle is centred on Vertex(1) with radius Vertex(2).x, in the
                        ' horizontal plane at the centre's z. It is sampled at 201 angles π/100·k1
                        ' from 0 to 2π, so k1 = 200 repeats the k1 = 0 point. x uses sine and y
                        ' uses cosine, so k1 = 0 lies at (cx, cy + r) and k1 = 50 at (cx + r, cy).
                        For k1 = 0 To 200
                            DispP1.x = From3Dto2DX(DistPtoVis, cs, csT, ccos, ccosT, ed.Vertex(1).x - OrigineVista3D.x + ed.Vertex(2).x * Math.Sin(Math.PI / 100 * k1), ed.Vertex(1).y - OrigineVista3D.y + ed.Vertex(2).x * Math.Cos(Math.PI / 100 * k1), ed.Vertex(1).z - OrigineVista3D.z)
                            DispP1.y = From3Dto2DY(DistPtoVis, cs, csT, ccos, ccosT, ed.Vertex(1).x - OrigineVista3D.x + ed.Vertex(2).x * Math.Sin(Math.PI / 100 * k1), ed.Vertex(1).y - OrigineVista3D.y + ed.Vertex(2).x * Math.Cos(Math.PI / 100 * k1), ed.Vertex(1).z - OrigineVista3D.z)
                            If Not (DispP1.x <= P2Click.x And DispP1.x >= P1Click.x And DispP1.y <= P2Click.y And DispP1.y >= P1Click.y) Then
                                Exit For
                            End If
                        Next
                        ' The loop leaves k1 = 201 only if all 201 samples were inside.
                        If k1 > 200 Then
                            ed.Sel = True
                        End If
                        'Attraversamento
                        If Intersez = True Then
                            ' The 200 chords between consecutive samples approximate the outline
                            ' for the crossing test.
                            For k1 = 0 To 200 - 1
                                DispP1.x = From3Dto2DX(DistPtoVis, cs, csT, ccos, ccosT, ed.Vertex(1).x - OrigineVista3D.x + ed.Vertex(2).x * Math.Sin(Math.PI / 100 * k1), ed.Vertex(1).y - OrigineVista3D.y + ed.Vertex(2).x * Math.Cos(Math.PI / 100 * k1), ed.Vertex(1).z - OrigineVista3D.z)
                                DispP1.y = From3Dto2DY(DistPtoVis, cs, csT, ccos, ccosT, ed.Vertex(1).x - OrigineVista3D.x + ed.Vertex(2).x * Math.Sin(Math.PI / 100 * k1), ed.Vertex(1).y - OrigineVista3D.y + ed.Vertex(2).x * Math.Cos(Math.PI / 100 * k1), ed.Vertex(1).z - OrigineVista3D.z)
                                DispP2.x = From3Dto2DX(DistPtoVis, cs, csT, ccos, ccosT, ed.Vertex(1).x - OrigineVista3D.x + ed.Vertex(2).x * Math.Sin(Math.PI / 100 * (k1 + 1)), ed.Vertex(1).y - OrigineVista3D.y + ed.Vertex(2).x * Math.Cos(Math.PI / 100 * (k1 + 1)), ed.Vertex(1).z - OrigineVista3D.z)
                                DispP2.y = From3Dto2DY(DistPtoVis, cs, csT, ccos, ccosT, ed.Vertex(1).x - OrigineVista3D.x + ed.Vertex(2).x * Math.Sin(Math.PI / 100 * (k1 + 1)), ed.Vertex(1).y - OrigineVista3D.y + ed.Vertex(2).x * Math.Cos(Math.PI / 100 * (k1 + 1)), ed.Vertex(1).z - OrigineVista3D.z)
                                If fCAD.real_intersection(DispP1.x, DispP1.y, DispP2.x, DispP2.y, P1Click.x, P1Click.y, P1Click.x, P2Click.y, i, j) Then
                                    ed.Sel = True
                                    Exit For
                                ElseIf fCAD.real_intersection(DispP1.x, DispP1.y, DispP2.x, DispP2.y, P1Click.x, P2Click.y, P2Click.x, P2Click.y, i, j) Then
                                    ed.Sel = True
                                    Exit For
                                ElseIf fCAD.real_intersection(DispP1.x, DispP1.y, DispP2.x, DispP2.y, P2Click.x, P2Click.y, P2Click.x, P1Click.y, i, j) Then
                                    ed.Sel = True
                                    Exit For
                                ElseIf fCAD.real_intersection(DispP1.x, DispP1.y, DispP2.x, DispP2.y, P2Click.x, P1Click.y, P1Click.x, P1Click.y, i, j) Then
                                    ed.Sel = True
                                    Exit For
                                End If

                            Next
                        End If
                    Case 5, 10 'punto,plm
                        ' A point-like entity is selected only if its single projected vertex lies
                        ' inside the rectangle; there is no crossing test.
                        DispP1.x = From3Dto2DX(DistPtoVis, cs, csT, ccos, ccosT, ed.Vertex(1).x - OrigineVista3D.x, ed.Vertex(1).y - OrigineVista3D.y, ed.Vertex(1).z - OrigineVista3D.z)
                        DispP1.y = From3Dto2DY(DistPtoVis, cs, csT, ccos, ccosT, ed.Vertex(1).x - OrigineVista3D.x, ed.Vertex(1).y - OrigineVista3D.y, ed.Vertex(1).z - OrigineVista3D.z)
                        If DispP1.x <= P2Click.x And DispP1.x >= P1Click.x And DispP1.y <= P2Click.y And DispP1.y >= P1Click.y Then
                            ed.Sel = True
                        End If
                    Case 12 'finestra
                        ' All nine vertices must be inside; a completed loop leaves k1 at 10.
                        For k1 = 1 To 9
                            DispP1.x = From3Dto2DX(DistPtoVis, cs, csT, ccos, ccosT, ed.Vertex(k1).x - OrigineVista3D.x, ed.Vertex(k1).y - OrigineVista3D.y, ed.Vertex(k1).z - OrigineVista3D.z)
                            DispP1.y = From3Dto2DY(DistPtoVis, cs, csT, ccos, ccosT, ed.Vertex(k1).x - OrigineVista3D.x, ed.Vertex(k1).y - OrigineVista3D.y, ed.Vertex(k1).z - OrigineVista3D.z)
                            If Not (DispP1.x <= P2Click.x And DispP1.x >= P1Click.x And DispP1.y <= P2Click.y And DispP1.y >= P1Click.y) Then
                                Exit For
                            End If
                        Next
                        If k1 = 10 Then
                            ed.Sel = True
                        End If
                        'Attraversamento
                        If Intersez = True Then
                            ' With Step 2, only segments 1–2, 3–4 and 5–6 are crossing-tested;
                            ' vertices 7–9 count only for containment.
                            For k1 = 1 To 6 Step 2
                                DispP1.x = From3Dto2DX(DistPtoVis, cs, csT, ccos, ccosT, ed.Vertex(k1).x - OrigineVista3D.x, ed.Vertex(k1).y - OrigineVista3D.y, ed.Vertex(k1).z - OrigineVista3D.z)
                                DispP1.y = From3Dto2DY(DistPtoVis, cs, csT, ccos, ccosT, ed.Vertex(k1).x - OrigineVista3D.x, ed.Vertex(k1).y - OrigineVista3D.y, ed.Vertex(k1).z - OrigineVista3D.z)
                                DispP2.x = From3Dto2DX(DistPtoVis, cs, csT, ccos, ccosT, ed.Vertex(k1 + 1).x - OrigineVista3D.x, ed.Vertex(k1 + 1).y - OrigineVista3D.y, ed.Vertex(k1 + 1).z - OrigineVista3D.z)
                                DispP2.y = From3Dto2DY(DistPtoVis, cs, csT, ccos, ccosT, ed.Vertex(k1 + 1).x - OrigineVista3D.x, ed.Vertex(k1 + 1).y - OrigineVista3D.y, ed.Vertex(k1 + 1).z - OrigineVista3D.z)

                                If fCAD.real_intersection(DispP1.x, DispP1.y, DispP2.x, DispP2.y, P1Click.x, P1Click.y, P1Click.x, P2Click.y, i, j) Then
                                    ed.Sel = True
                                    Exit For
                                ElseIf fCAD.real_intersection(DispP1.x, DispP1.y, DispP2.x, DispP2.y, P1Click.x, P2Click.y, P2Click.x, P2Click.y, i, j) Then
                                    ed.Sel = True
                                    Exit For
                                ElseIf fCAD.real_intersection(DispP1.x, DispP1.y, DispP2.x, DispP2.y, P2Click.x, P2Click.y, P2Click.x, P1Click.y, i, j) Then
                                    ed.Sel = True
                                    Exit For
                                ElseIf fCAD.real_intersection(DispP1.x, DispP1.y, DispP2.x, DispP2.y, P2Click.x, P1Click.y, P1Click.x, P1Click.y, i, j) Then
                                    ed.Sel = True
                                    Exit For
                                End If
                            Next
                        End If
                End Select

                'Se selezionato e blocco aggiorno anche gli elementi componenti lo stesso
                If ed.Sel AndAlso ed.NumBlocco > 0 Then
                    ' Once a block member is selected, SelezionaBlocco is given the block number
                    ' so the other entities of the same block follow.
                    SelezionaBlocco(entGrafiche, ed.NumBlocco)
                End If
            End If
            t += 1
        End While


        ' Topographic points are included in every call, whatever the command, and are tested by
        ' containment only.
        t = 1 : Dim PTPN = ctp.GetCount() : While t <= PTPN
            Dim ptp As CubeDoc.CubePuntoTopo = ctp.PointByIndex(t)
            Dim lyr As CubeDoc.Types.Layer = cl.LayerByIndex(ptp.Layer)
            ' Points without a name are never selected here, nor are points on hidden or locked
            ' layers.
            If lyr.visibile And Not lyr.bloccato And Not ptp.Sel And ptp.Nome <> "" AndAlso ptp.Nome <> "" Then
                DispP1.x = From3Dto2DX(DistPtoVis, cs, csT, ccos, ccosT, ptp.Pos.x - OrigineVista3D.x, ptp.Pos.y - OrigineVista3D.y, ptp.Pos.z - OrigineVista3D.z)
                DispP1.y = From3Dto2DY(DistPtoVis, cs, csT, ccos, ccosT, ptp.Pos.x - OrigineVista3D.x, ptp.Pos.y - OrigineVista3D.y, ptp.Pos.z - OrigineVista3D.z)
                If DispP1.x <= P2Click.x And DispP1.x >= P1Click.x And DispP1.y <= P2Click.y And DispP1.y >= P1Click.y Then
                    ptp.Sel = True
                End If
            End If
            t += 1
        End While

        ' Contours are considered only while the current command is one of the two literal names
        ' or the localized text of message 1116.
        If VarCmdP = "contornocanc" Or VarCmdP = "contornoprop" Or VarCmdP = MsgLoader.GetMsg(1116) Then
            t = 1 : Dim CPN = cc.GetCount() : While t <= CPN
                Dim co As CubeDoc.Contorno = cc.ContornoByIndex(t)
                Dim lyr As CubeDoc.Types.Layer = cl.LayerByIndex(co.layer)
                If lyr.visibile And Not lyr.bloccato And Not co.Sel And co.Tipo > 0 Then
                    'Congiungimento punto iniziale
                    j1 = co.NumV
                    ' The contour must have all NumV vertices inside; as above, a contour with
                    ' NumV = 0 passes this test.
                    For k1 = 1 To j1
                        DispP1.x = From3Dto2DX(DistPtoVis, cs, csT, ccos, ccosT, co.vertex(k1).x - OrigineVista3D.x, co.vertex(k1).y - OrigineVista3D.y, co.vertex(k1).z - OrigineVista3D.z)
                        DispP1.y = From3Dto2DY(DistPtoVis, cs, csT, ccos, ccosT, co.vertex(k1).x - OrigineVista3D.x, co.vertex(k1).y - OrigineVista3D.y, co.vertex(k1).z - OrigineVista3D.z)
                        If Not (DispP1.x <= P2Click.x And DispP1.x >= P1Click.x And DispP1.y <= P2Click.y And DispP1.y >= P1Click.y) Then
                            Exit For
                        End If
                    Next
                    If k1 > j1 Then
                        co.Sel = True
                    End If
                    'Attraversamento
                    If Intersez = True Then
                        ' Crossing walks NumV-1 segments as an open chain, using the same four
                        ' edge tests as the entities.
                        j1 = co.NumV - 1
                        For k1 = 1 To j1
                            DispP1.x = From3Dto2DX(DistPtoVis, cs, csT, ccos, ccosT, co.vertex(k1).x - OrigineVista3D.x, co.vertex(k1).y - OrigineVista3D.y, co.vertex(k1).z - OrigineVista3D.z)
                            DispP1.y = From3Dto2DY(DistPtoVis, cs, csT, ccos, ccosT, co.vertex(k1).x - OrigineVista3D.x, co.vertex(k1).y - OrigineVista3D.y, co.vertex(k1).z - OrigineVista3D.z)
                            DispP2.x = From3Dto2DX(DistPtoVis, cs, csT, ccos, ccosT, co.vertex(k1 + 1).x - OrigineVista3D.x, co.vertex(k1 + 1).y - OrigineVista3D.y, co.vertex(k1 + 1).z - OrigineVista3D.z)
                            DispP2.y = From3Dto2DY(DistPtoVis, cs, csT, ccos, ccosT, co.vertex(k1 + 1).x - OrigineVista3D.x, co.vertex(k1 + 1).y - OrigineVista3D.y, co.vertex(k1 + 1).z - OrigineVista3D.z)

                            If fCAD.real_intersection(DispP1.x, DispP1.y, DispP2.x, DispP2.y, P1Click.x, P1Click.y, P1Click.x, P2Click.y, i, j) Then
                                co.Sel = True
                                Exit For
                            ElseIf fCAD.real_intersection(DispP1.x, DispP1.y, DispP2.x, DispP2.y, P1Click.x, P2Click.y, P2Click.x, P2Click.y, i, j) Then
                                co.Sel = True
                                Exit For
                            ElseIf fCAD.real_intersection(DispP1.x, DispP1.y, DispP2.x, DispP2.y, P2Click.x, P2Click.y, P2Click.x, P1Click.y, i, j) Then
                                co.Sel = True
                                Exit For
                            ElseIf fCAD.real_intersection(DispP1.x, DispP1.y, DispP2.x, DispP2.y, P2Click.x, P1Click.y, P1Click.x, P1Click.y, i, j) Then
                                co.Sel = True
                                Exit For
                            End If
                        Next
                    End If
                End If
                t += 1
            End While
        End If

        ' Selection flags change no geometry, but the view must be redrawn to show the new
        ' selection.
        RigeneraGrafica(False)

        Cursor.Current = Cursors.Default

    End Sub

    ''' <summary>
    ''' Returns the 1-based index of the first raster image on a visible layer whose screen
    ''' rectangle contains (cdsx, cdsy), or -1 if none does or if the size check below rejects the
    ''' call.
    ''' </summary>
    Private Function IndiceImmagine(ByVal cdsx As Single, ByVal cdsy As Single) As Short
        Dim doc As CubeDoc.CubeDocument = getActiveDocument()
        Dim cl As CubeDoc.CubeLayers = doc.GetLayers()
        Dim cer As CubeDoc.CubeEntRaster = doc.GetEntRaster()
        Dim i As Int32, j As Int32, k As Int32, m As Int32
        Dim t As Short, dim_saTemp As Short

        ' dim_saTemp is used only in this three-step size check against FattScreen; it is not used
        ' after it. For example, with dim_sa = 1 and FattScreen = 1,000,000: 1/1e6 < 0.006 gives
        ' 8, 15/1e6 < 0.0006 gives 64, and 127/1e6 < 0.0005 returns -1. With FattScreen = 100,000
        ' the last ratio is 0.00127, so the search continues.
        dim_saTemp = dim_sa
        If (dim_saTemp * 2 - 1) / FattScreen < 0.006 Then dim_saTemp = dim_sa * 8
        If (dim_saTemp * 2 - 1) / FattScreen < 0.0006 Then dim_saTemp = dim_sa * 64
        If (dim_saTemp * 2 - 1) / FattScreen < 0.0005 Then Return -1

        ' Images are scanned in index order, so where images overlap the lowest index wins. Layer
        ' 0 and hidden layers are skipped; locked layers are not checked.
        t = 1 : Dim CRAN As Short = cer.GetCount() : While t <= CRAN
            Dim sa As CubeDoc.Types.RasterImage = cer.EntRasterByIndex(t)
            If sa.Layer > 0 AndAlso cl.LayerByIndex(sa.Layer).visibile = True Then

                ' The image's world extent runs from Origine by width and height in bitmap pixels
                ' times the scale factors, converted to screen coordinates and rounded to integers
                ' by CInt.
                i = CInt(RealToScreenX(sa.Origine.x))
                j = CInt(RealToScreenY(sa.Origine.y))
                k = CInt(RealToScreenX(sa.Origine.x + sa.Bmp.Width * sa.FattScalaX))
                m = CInt(RealToScreenY(sa.Origine.y + sa.Bmp.Height * sa.FattScalaY))
                ' The y test is reversed (cdsy <= j and cdsy >= m) because these comparisons
                ' assume screen y decreases as world y increases, making j the bottom edge and m
                ' the top. A negative scale factor would flip the range and nothing would match.
                If cdsx >= i And cdsx <= k And cdsy <= j And cdsy >= m Then
                    Return t
                End If

            End If
            t += 1
        End While
        ' No visible image contains the point.
        Return -1
    End Function


End Class

' Builds window selection and block-number bookkeeping for the plan drawing. MemoryBlock and
' NewBlockNumber share a pair of parallel arrays: the first fills them with each distinct block
' number found among selected entities and a matching replacement number, and the second looks a
' replacement up by the original number. SelezioneConFinestra marks graphic entities, topographic
' points and, for some commands, contours against the rectangle P1Click–P2Click, then redraws. The
' window tests treat P1Click as the minimum corner and P2Click as the maximum corner, so both must
' be set and ordered that way before the call.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports CubeDoc
Imports CubeDoc.Types

Partial Public Class rito
	Inherits System.Windows.Forms.RibbonForm
	
	''' <summary>
	''' Walks every entity and appends the block number of each selected, blocked entity to
	''' OldBlock, once per distinct number, giving NewBlock at the same index the value returned by
	''' FreeFreeBlock for the array built so far. Slot 0 is never written, so entries start at index
	''' 1, and unselected entities or those with NumBlocco 0 add nothing.
	''' </summary>
	Private Sub MemoryBlock(ByVal entGrafiche As CubeDoc.CubeEntDisPianta, ByRef OldBlock() As Short, ByRef NewBlock() As Short)
		
		' Local counter that starts at zero on every call, so appending begins at index 1 whatever
		' OldBlock held on entry.
		Dim LastBlock As Integer
		Dim Ent As CubeDoc.Types.Disegno
		Dim i, j, LastEnt As Integer
		
		
		' Entity indexes run from 1 to GetCount inclusive.
		LastEnt = entGrafiche.GetCount
		For i = 1 To LastEnt
			Ent = entGrafiche.EntDisPiantaByIndex(i)
			
			If Ent.Sel Then
				If Ent.NumBlocco <> 0 Then
					' We check if the block dosen't already exist
					For j = 1 To OldBlock.GetUpperBound(0)
						' A number already recorded skips straight to the next entity, keeping
						' OldBlock free of duplicates; for example, three selected entities in
						' block 7 add only one entry.
						If Ent.NumBlocco = OldBlock(j) Then
							GoTo NextEnt
						End If
					Next j
					
					' Both arrays grow together so that OldBlock(k) and NewBlock(k) always
					' describe the same block.
					LastBlock = LastBlock + 1
					ReDim Preserve OldBlock(LastBlock)
					ReDim Preserve NewBlock(LastBlock)
					
					OldBlock(LastBlock) = Ent.NumBlocco
					
					' NewBlock is passed after the resize, so FreeFreeBlock sees the slot being
					' filled.
					NewBlock(LastBlock) = FreeFreeBlock(NewBlock)
				End If
			End If
NextEnt: 
		Next i
		
	End Sub
	
	''' <summary>
	''' Linear search over the parallel arrays built by MemoryBlock, starting at index 1. For
	''' example, with OldBlock = {_, 4, 9} and NewBlock = {_, 12, 13}, a Block of 9 returns 13.
	''' </summary>
	Private Function NewBlockNumber(ByVal Block As Short, ByVal OldBlock() As Short, ByVal NewBlock() As Short) As Short
		Dim LastBlock As Integer
		
		For LastBlock = 1 To OldBlock.GetUpperBound(0)
			If OldBlock(LastBlock) = Block Then
				NewBlockNumber = NewBlock(LastBlock)
				Exit Function
			End If
		Next LastBlock
		
		' A block number not present in OldBlock yields 0.
		NewBlockNumber = 0
	End Function
	
	''' <summary>
	''' Adds to the current selection everything lying fully inside the window; with Intersez True
	''' it also adds polyline-like entities and contours with a segment crossing a window edge, and
	''' circles the edges cut. Items already selected are skipped, so this never deselects anything.
	''' </summary>
	Private Sub SelezioneConFinestra(ByVal entGrafiche As CubeDoc.CubeEntDisPianta, ByVal Intersez As Boolean)
		Dim xx1, yy1, xImp, yImp As Double
		
		' Layers, topographic points and contours all come from the active document, while
		' entities come from the passed collection.
		Dim document As CubeDoc.CubeDocument = var_global.getActiveDocument()
		
		Dim layers As CubeDoc.CubeLayers = document.GetLayers()
		Dim pdstp As CubeDoc.CubePuntiTopo = document.GetPuntiTopo()
		Dim contorni As CubeDoc.CubeContorni = document.GetContorni()
		
		' The wait cursor stays until the redraw at the end has been requested.
		Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

		Dim i As Integer
		Dim j As Integer
		Dim vertCount As Integer
		Dim layer As CubeDoc.Types.Layer

        ' ****** selezione entita grafiche
        Dim Ent As CubeDoc.Types.Disegno
        ' Only entities on a layer that is visible and not locked can be picked; the same layer
        ' rule is applied to points and contours below.
        For i = 1 To entGrafiche.GetCount()
            Ent = entGrafiche.EntDisPiantaByIndex(i)
            layer = layers.LayerByIndex(Ent.Layer)
            ' Entities already selected or with Tipo 0 or less are left untouched.
            If layer.visibile And Not layer.bloccato Then
                ' If the feature is intercepted by the selection window then
                ' check that it is not already selected and that it is
                ' one of the selected types
                If Not Ent.Sel And Ent.Tipo > 0 Then
                    ' Tipo picks the geometry test; any value not listed here is never selected by
                    ' the window.
                    Select Case Ent.Tipo
                        Case 1, 6, 7, 8, 11, 13, 14, 15
                            ' diverso da cerchio, ellisse
                            ' prelievo elementi con polilinee tutta dentro

                            ' If all defining points lie within the selection
                            ' window then select it
                            vertCount = Ent.Num
                            ' Full containment requires all Num vertices inside, bounds inclusive;
                            ' for example, a vertex at exactly P2Click.x still counts as inside.
                            For j = 1 To vertCount
                                If Ent.Vertex(j).x <= P2Click.x And Ent.Vertex(j).x >= P1Click.x And Ent.Vertex(j).y <= P2Click.y And Ent.Vertex(j).y >= P1Click.y Then

                                Else
                                    ' The first vertex outside jumps past the selection, so only
                                    ' fully enclosed entities are marked here.
                                    GoTo meno
                                End If
                            Next j
                            Ent.Sel = True
meno:
                            ' The crossing test runs even when containment already selected the
                            ' entity, and it is harmless because it only ever sets Sel to True.
                            If Intersez Then
                                ' If any segment is partially within selection
                                ' window then select the feature (polyline, arc, ...)
                                For j = 1 To Ent.Num - 1
                                    ' Each segment from vertex j to j+1 is tested against the four
                                    ' window edges in turn: left, top, right, then bottom; the
                                    ' first hit selects and stops.
                                    If fCAD.real_intersection(Ent.Vertex(j).x, Ent.Vertex(j).y, Ent.Vertex(j + 1).x, Ent.Vertex(j + 1).y, P1Click.x, P1Click.y, P1Click.x, P2Click.y, xImp, yImp) Then
                                        Ent.Sel = True
                                        Exit For
                                    ElseIf fCAD.real_intersection(Ent.Vertex(j).x, Ent.Vertex(j).y, Ent.Vertex(j + 1).x, Ent.Vertex(j + 1).y, P1Click.x, P2Click.y, P2Click.x, P2Click.y, xImp, yImp) Then
                                        Ent.Sel = True
                                        Exit For
                                    ElseIf fCAD.real_intersection(Ent.Vertex(j).x, Ent.Vertex(j).y, Ent.Vertex(j + 1).x, Ent.Vertex(j + 1).y, P2Click.x, P2Click.y, P2Click.x, P1Click.y, xImp, yImp) Then
                                        Ent.Sel = True
                                        Exit For
                                    ElseIf fCAD.real_intersection(Ent.Vertex(j).x, Ent.Vertex(j).y, Ent.Vertex(j + 1).x, Ent.Vertex(j + 1).y, P2Click.x, P1Click.y, P1Click.x, P1Click.y, xImp, yImp) Then
                                        Ent.Sel = True
                                        Exit For
                                    End If
                                Next j
                            End If
                        ' Only vertices 1 to 3 are checked for containment.
                        Case 9
                            ' RETTANGOLO
                            ' If all defining points lie within the selection
                            ' window then select it
                            For j = 1 To 3
                                If Ent.Vertex(j).x <= P2Click.x And Ent.Vertex(j).x >= P1Click.x And Ent.Vertex(j).y <= P2Click.y And Ent.Vertex(j).y >= P1Click.y Then
                                Else
                                    GoTo meno9
                                End If
                            Next j

                            Ent.Sel = True
meno9:

                            If Intersez Then
                                'segmenti
                                For j = 1 To 3
                                    ' The end index wraps 4 to 1, so the segments tested are 1-2,
                                    ' 2-3 and 3-1.
                                    Dim IntScanMax As Short = CShort(j + 1)
                                    If IntScanMax = 4 Then IntScanMax = 1
                                    If fCAD.real_intersection(Ent.Vertex(j).x, Ent.Vertex(j).y, Ent.Vertex(IntScanMax).x, Ent.Vertex(IntScanMax).y, P1Click.x, P1Click.y, P1Click.x, P2Click.y, xImp, yImp) Then
                                        Ent.Sel = True
                                        Exit For
                                    ElseIf fCAD.real_intersection(Ent.Vertex(j).x, Ent.Vertex(j).y, Ent.Vertex(IntScanMax).x, Ent.Vertex(IntScanMax).y, P1Click.x, P2Click.y, P2Click.x, P2Click.y, xImp, yImp) Then
                                        Ent.Sel = True
                                        Exit For
                                    ElseIf fCAD.real_intersection(Ent.Vertex(j).x, Ent.Vertex(j).y, Ent.Vertex(IntScanMax).x, Ent.Vertex(IntScanMax).y, P2Click.x, P2Click.y, P2Click.x, P1Click.y, xImp, yImp) Then
                                        Ent.Sel = True
                                        Exit For
                                    ElseIf fCAD.real_intersection(Ent.Vertex(j).x, Ent.Vertex(j).y, Ent.Vertex(IntScanMax).x, Ent.Vertex(IntScanMax).y, P2Click.x, P1Click.y, P1Click.x, P1Click.y, xImp, yImp) Then
                                        Ent.Sel = True
                                        Exit For
                                    End If
                                Next j
                            End If
                        ' Vertex(1) is the centre and Vertex(2).x serves as the radius, in both
                        ' the containment and the crossing tests.
                        Case 3, 4
                            ' The circle's bounding square must fit in the window; for example,
                            ' centre (5,5) with radius 2 spans 3 to 7 on both axes and fits inside
                            ' (0,0)-(10,10).
                            If Ent.Vertex(1).x - Ent.Vertex(2).x >= P1Click.x And Ent.Vertex(1).x + Ent.Vertex(2).x <= P2Click.x Then
                                If Ent.Vertex(1).y - Ent.Vertex(2).x >= P1Click.y And Ent.Vertex(1).y + Ent.Vertex(2).x <= P2Click.y Then
                                    ' contained entirely
                                    Ent.Sel = True
                                End If
                            End If

                            If Intersez Then

                                ' Each window edge is passed as a line to the circle intersection
                                ' routine, and a return of -1 counts as a hit. The output
                                ' arguments are scratch values that are not read afterwards.
                                If fCAD.RealIntersectionLineCircle(P1Click.x, P1Click.y, P1Click.x, P2Click.y, Ent.Vertex(1).x, Ent.Vertex(1).y, Ent.Vertex(2).x, xImp, yImp, xx1, yy1) = -1 Then
                                    Ent.Sel = True
                                End If
                                If fCAD.RealIntersectionLineCircle(P1Click.x, P2Click.y, P2Click.x, P2Click.y, Ent.Vertex(1).x, Ent.Vertex(1).y, Ent.Vertex(2).x, xImp, yImp, xx1, yy1) = -1 Then
                                    Ent.Sel = True
                                End If
                                If fCAD.RealIntersectionLineCircle(P2Click.x, P2Click.y, P2Click.x, P1Click.y, Ent.Vertex(1).x, Ent.Vertex(1).y, Ent.Vertex(2).x, xImp, yImp, xx1, yy1) = -1 Then
                                    Ent.Sel = True
                                End If
                                If fCAD.RealIntersectionLineCircle(P2Click.x, P1Click.y, P1Click.x, P1Click.y, Ent.Vertex(1).x, Ent.Vertex(1).y, Ent.Vertex(2).x, xImp, yImp, xx1, yy1) = -1 Then
                                    Ent.Sel = True
                                End If
                            End If

                        ' These types are selected only when their single point Vertex(1) lies in
                        ' the window; the crossing mode adds nothing for them.
                        Case 5, 10
                            If Ent.Vertex(1).x >= P1Click.x And Ent.Vertex(1).x <= P2Click.x Then
                                If Ent.Vertex(1).y >= P1Click.y And Ent.Vertex(1).y <= P2Click.y Then
                                    ' contained entirely
                                    Ent.Sel = True
                                End If
                            End If

                        ' All nine stored points must be inside for containment.
                        Case 12
                            ' spline
                            ' If all defining points of the base polyline lie within
                            ' the selection window then select it
                            For j = 1 To 9
                                If Ent.Vertex(j).x <= P2Click.x And Ent.Vertex(j).x >= P1Click.x And Ent.Vertex(j).y <= P2Click.y And Ent.Vertex(j).y >= P1Click.y Then
                                Else
                                    GoTo meno0
                                End If
                            Next j

                            Ent.Sel = True
meno0:
                            If Intersez Then
                                'segmenti
                                For j = 1 To 6 Step 2
                                    ' With Step 2, j takes the values 1, 3 and 5, so only the
                                    ' segments 1-2, 3-4 and 5-6 are tested.
                                    If fCAD.real_intersection(Ent.Vertex(j).x, Ent.Vertex(j).y, Ent.Vertex(j + 1).x, Ent.Vertex(j + 1).y, P1Click.x, P1Click.y, P1Click.x, P2Click.y, xImp, yImp) Then
                                        Ent.Sel = True
                                        Exit For
                                    ElseIf fCAD.real_intersection(Ent.Vertex(j).x, Ent.Vertex(j).y, Ent.Vertex(j + 1).x, Ent.Vertex(j + 1).y, P1Click.x, P2Click.y, P2Click.x, P2Click.y, xImp, yImp) Then
                                        Ent.Sel = True
                                        Exit For
                                    ElseIf fCAD.real_intersection(Ent.Vertex(j).x, Ent.Vertex(j).y, Ent.Vertex(j + 1).x, Ent.Vertex(j + 1).y, P2Click.x, P2Click.y, P2Click.x, P1Click.y, xImp, yImp) Then
                                        Ent.Sel = True
                                        Exit For
                                    ElseIf fCAD.real_intersection(Ent.Vertex(j).x, Ent.Vertex(j).y, Ent.Vertex(j + 1).x, Ent.Vertex(j + 1).y, P2Click.x, P1Click.y, P1Click.x, P1Click.y, xImp, yImp) Then
                                        Ent.Sel = True
                                        Exit For
                                    End If
                                Next j
                            End If


                    End Select
                    'Galileo 10.3.0
                    ' If a block is selected all has to be selected
                    If Ent.Sel Then
                        ' A selected entity that belongs to a block (NumBlocco above 0) makes
                        ' SelezionaBlocco act on the whole block.
                        If Ent.NumBlocco > 0 Then
                            Call SelezionaBlocco(entGrafiche, Ent.NumBlocco)
                        End If
                    End If

                End If
            End If
        Next i

        ' vertCount is reused here as the number of topographic points.
        vertCount = pdstp.GetCount()

        ' ****** selezione punti topografici
        For i = 1 To vertCount
            Dim ptopo As CubeDoc.CubePuntoTopo = pdstp.PointByIndex(i)
            layer = layers.LayerByIndex(ptopo.Layer)
            ' Points without a name are never selected. Points have no crossing mode, because only
            ' their position inside the window counts.
            If layer.visibile And Not layer.bloccato And Not ptopo.Sel And ptopo.Nome <> "" Then
                ' Is the feature present in the selection window ?
                If ptopo.Nome <> "" Then
                    ' The position test uses inclusive bounds, the same as for entity vertices.
                    If ptopo.Pos.x >= P1Click.x And ptopo.Pos.x <= P2Click.x Then
                        If ptopo.Pos.y >= P1Click.y And ptopo.Pos.y <= P2Click.y Then
                            ' punto entirely contained
                            ptopo.Sel = True
                        End If
                    End If
                End If
            End If
        Next i

        ' Galileo 2.7.8 btn contorni
        If VarCmdP = "contornocanc" Or VarCmdP = "contornoprop" Or VarCmdP = MsgLoader.GetMsg(1116) Then
            ' Contours are considered only while one of these commands is active.
            vertCount = contorni.GetCount()

            ' ****** selezione contorni
            For i = 1 To vertCount
                Dim contorno As CubeDoc.Contorno = contorni.ContornoByIndex(i)
                layer = layers.LayerByIndex(contorno.layer)

                ' Contours follow the same rules as entities: visible, unlocked layer, not yet
                ' selected, and Tipo above 0.
                If layer.visibile And Not layer.bloccato And Not contorno.Sel And contorno.Tipo > 0 Then
                    Dim numVerts As Integer = contorno.NumV

                    ' If all defining points lie within the selection
                    ' window then select it
                    For j = 1 To numVerts
                        ' Every one of the NumV vertices must lie inside for containment, and a
                        ' contour with no vertices skips the loop and is selected.
                        If contorno.VERTEX(j).x <= P2Click.x And contorno.VERTEX(j).x >= P1Click.x And contorno.VERTEX(j).y <= P2Click.y And contorno.VERTEX(j).y >= P1Click.y Then

                        Else
                            GoTo meno6
                        End If
                    Next j

                    contorno.Sel = True
meno6:
                    ' Crossing checks consecutive vertex pairs 1 to NumV; no segment from the last
                    ' vertex back to the first is tested.
                    If Intersez Then
                        ' If any segment is partially within selection
                        ' window then select the feature (polyline, arc, ...)
                        For j = 1 To contorno.NumV - 1
                            ' The edges are tried in the order left, top, right, bottom, and the
                            ' first hit marks the contour.
                            If fCAD.real_intersection(contorno.VERTEX(j).x, contorno.VERTEX(j).y, contorno.VERTEX(j + 1).x, contorno.VERTEX(j + 1).y, P1Click.x, P1Click.y, P1Click.x, P2Click.y, xImp, yImp) Then
                                contorno.Sel = True
                                Exit For
                            ElseIf fCAD.real_intersection(contorno.VERTEX(j).x, contorno.VERTEX(j).y, contorno.VERTEX(j + 1).x, contorno.VERTEX(j + 1).y, P1Click.x, P2Click.y, P2Click.x, P2Click.y, xImp, yImp) Then
                                contorno.Sel = True
                                Exit For
                            ElseIf fCAD.real_intersection(contorno.VERTEX(j).x, contorno.VERTEX(j).y, contorno.VERTEX(j + 1).x, contorno.VERTEX(j + 1).y, P2Click.x, P2Click.y, P2Click.x, P1Click.y, xImp, yImp) Then
                                contorno.Sel = True
                                Exit For
                            ElseIf fCAD.real_intersection(contorno.VERTEX(j).x, contorno.VERTEX(j).y, contorno.VERTEX(j + 1).x, contorno.VERTEX(j + 1).y, P2Click.x, P1Click.y, P1Click.x, P1Click.y, xImp, yImp) Then
                                contorno.Sel = True
                                Exit For
                            End If
                        Next j
                    End If


                End If
            Next i
        End If

        ' Redraw once after all three passes so the new selection shows up.
        RigeneraGrafica(False)

        Cursor.Current = Cursors.Default
	End Sub
End Class

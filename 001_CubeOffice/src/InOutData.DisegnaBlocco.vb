' Expands a named block definition, held as records in memBLK, into entities of the active
' CubeDocument. Each record whose Block matches is placed with the insertion origin, rotation
' angle and per-axis scale, and its tipo picks what gets created: a line, circle, arc, point,
' polyline, text, hatch, 3D face, raster, or a nested block insertion. Nested insertions call
' DisegnaBlocco again with the combined angle and scale. BlkInCorso tracks the chain of blocks
' being expanded so that a block reached again through its own contents is skipped.
Imports System.Collections.Generic
Imports CubeDoc.Types
Imports CubeDoc

Partial Public Class InOutData

    ''' <summary>
    ''' Stack of the names of the blocks whose expansion is still in progress above the current
    ''' call. The current block is not in it: it is pushed only just before recursing into a child
    ''' and popped when that child returns.
    ''' </summary>
    Private BlkInCorso As New List(Of String)

    ''' <summary>
    ''' ne and np are ByRef running counters of drawing entities and topographic points, and they
    ''' keep growing across nested calls. PtoStart is passed ByRef to NomePuntoLibero, which names
    ''' new points. AngRot is in radians because it goes straight into Math.Cos and Math.Sin.
    ''' </summary>
    Private Sub DisegnaBlocco(ByRef ne As Integer, ByRef np As Integer, ByRef np_sup As Integer, ByVal nome_blocco As String, _
                          ByVal ori_x As Double, ByVal ori_y As Double, ByVal ori_z As Double, ByVal AngRot As Single, ByVal ft_car As Single, _
                          ByVal UnLayer As Boolean, ByVal LayerBlocco As String, ByVal NewPoint As Boolean, ByRef PtoStart As Integer, _
                          ByVal unp As Long, ByVal BlkScale As co3d, ByVal DescrDef As String, ByVal Text As String, ByVal AttribRead As Short, _
                          ByVal AttNum As Short, ByVal AttName() As String, ByVal AttValue() As String, _
                          ByVal AttribNome As String, ByVal AttribDescr As String, ByVal AttribCode As String)

        Dim loc_doc As CubeDocument
        Dim loc_layers As CubeLayers
        Dim loc_punti As CubeDoc.CubePuntiTopo
        Dim loc_disegni As CubeDoc.CubeEntDisPianta
        Dim pto As Disegno
        Dim verl As Disegno
        Dim verp As Disegno
        Dim verc As Disegno
        Dim verpoly As Disegno
        Dim Loc_Pic As Disegno
        Dim i As Integer, k As Integer
        Dim nb As Short
        Dim loc_BLK As New ThpCAD
        Dim Xp As Double
        Dim Yp As Double
        Dim ang_sup As Single
        Dim LK As Integer
        Dim nnome As String
        Dim bis_scale As co3d
        Dim xP2 As Double
        Dim yP2 As Double
        Dim idx As Integer

        loc_doc = getActiveDocument()
        loc_layers = loc_doc.GetLayers()
        loc_punti = loc_doc.GetPuntiTopo
        loc_disegni = loc_doc.GetEntDisPianta

        ' Every call, including each nested one, takes its own block number from ThpCAD.FreeBlock
        ' starting at BlkStart. It then moves BlkStart past that number so the next call searches
        ' beyond it. Entities of a nested block therefore get a different NumBlocco from their
        ' parent's.
        nb = loc_BLK.FreeBlock(1, BlkStart)
        BlkStart = nb + 1


        ' The scan starts at index 1, so memBLK(0) is never read as a record.
        For idx = 1 To memBLK.GetUpperBound(0)
            If memBLK(idx).Block = nome_blocco Then

                ' A line needs two source vertices, Vert(0) and Vert(1), so it requires Nvrt >= 1
                ' because Nvrt is the last vertex index.
                If memBLK(idx).tipo = 1 Then

                    If memBLK(idx).Nvrt >= 1 Then

                        ne += 1
                        verl = loc_disegni.AddNewEntityOfType(CubeDoc.Types.EntityTypeEnum.Line)

                        verl.Num = 2
                        ' The vertex array is sized 0..2, and only slots 1 and 2 are filled. Each
                        ' vertex is rotated by AngRot and then scaled per axis after rotation. For
                        ' example, with AngRot = π/2 and scale 1, the source point (1,0) lands at
                        ' (ori_x, ori_y - 1).
                        ReDim verl.Vertex(2)


                        'ordinamento vertici
                        verl.Vertex(1).x = ori_x + memBLK(idx).Vert(0).x * Math.Cos(AngRot) * BlkScale.x + memBLK(idx).Vert(0).y * Math.Sin(AngRot) * BlkScale.x
                        verl.Vertex(1).y = ori_y - memBLK(idx).Vert(0).x * Math.Sin(AngRot) * BlkScale.y + memBLK(idx).Vert(0).y * Math.Cos(AngRot) * BlkScale.y
                        ' Z is neither rotated nor affected by the x/y scale: it is only
                        ' multiplied by BlkScale.z and shifted by ori_z.
                        verl.Vertex(1).z = memBLK(idx).Vert(0).z * BlkScale.z + ori_z

                        verl.Vertex(2).x = ori_x + memBLK(idx).Vert(1).x * Math.Cos(AngRot) * BlkScale.x + memBLK(idx).Vert(1).y * Math.Sin(AngRot) * BlkScale.x
                        verl.Vertex(2).y = ori_y - memBLK(idx).Vert(1).x * Math.Sin(AngRot) * BlkScale.y + memBLK(idx).Vert(1).y * Math.Cos(AngRot) * BlkScale.y
                        verl.Vertex(2).z = memBLK(idx).Vert(1).z * BlkScale.z + ori_z

                        verl.Colore = memBLK(idx).Color
                        verl.TipoLin = memBLK(idx).TipoLinea
                        verl.Spessore = -1

                        ' NumBlocco ties the entity to the block number allocated for this call.
                        verl.NumBlocco = nb

                        ' With UnLayer set, everything goes on the active layer. Otherwise
                        ' DeterminaLayer fills the Layer argument from LayerBlocco.
                        If UnLayer Then
                            verl.Layer = LayerActive
                        Else
                            DeterminaLayer(LayerBlocco, verl.Layer)
                        End If
                    End If

                End If

                If memBLK(idx).tipo = 5 Then

                    ' Nvrt >= 0 means the record has at least the one vertex used as the centre.
                    If memBLK(idx).Nvrt >= 0 Then

                        ne += 1
                        verc = loc_disegni.AddNewEntityOfType(CubeDoc.Types.EntityTypeEnum.Circle)

                        verc.Num = 2

                        ReDim verc.Vertex(2)


                        'ordinamento vertici
                        verc.Vertex(1).x = ori_x + memBLK(idx).Vert(0).x * Math.Cos(AngRot) * BlkScale.x + memBLK(idx).Vert(0).y * Math.Sin(AngRot) * BlkScale.x
                        verc.Vertex(1).y = ori_y - memBLK(idx).Vert(0).x * Math.Sin(AngRot) * BlkScale.y + memBLK(idx).Vert(0).y * Math.Cos(AngRot) * BlkScale.y
                        verc.Vertex(1).z = memBLK(idx).Vert(0).z * BlkScale.z + ori_z
                        ' Vertex(2).x holds the radius: TextHeight scaled by the mean of the x and
                        ' y scales. For example, TextHeight 2 with scales 1 and 3 gives 2 × 4 / 2
                        ' = 4.
                        verc.Vertex(2).x = memBLK(idx).TextHeight * (BlkScale.x + BlkScale.y) / 2

                        verc.Colore = memBLK(idx).Color
                        verc.TipoLin = memBLK(idx).TipoLinea
                        verc.Spessore = -1

                        verc.NumBlocco = nb

                        If UnLayer Then
                            verc.Layer = LayerActive
                        Else
                            DeterminaLayer(LayerBlocco, verc.Layer)
                        End If
                    End If

                End If

                If memBLK(idx).tipo = 8 Then

                    If memBLK(idx).Nvrt >= 0 Then

                        ne += 1
                        verc = loc_disegni.AddNewEntityOfType(CubeDoc.Types.EntityTypeEnum.Arc)

                        verc.Num = 2
                        ReDim verc.Vertex(2)


                        'ordinamento vertici
                        verc.Vertex(1).x = ori_x + memBLK(idx).Vert(0).x * Math.Cos(AngRot) * BlkScale.x + memBLK(idx).Vert(0).y * Math.Sin(AngRot) * BlkScale.x
                        verc.Vertex(1).y = ori_y - memBLK(idx).Vert(0).x * Math.Sin(AngRot) * BlkScale.y + memBLK(idx).Vert(0).y * Math.Cos(AngRot) * BlkScale.y
                        verc.Vertex(1).z = memBLK(idx).Vert(0).z * BlkScale.z + ori_z
                        verc.Vertex(2).x = memBLK(idx).TextHeight * (BlkScale.x + BlkScale.y) / 2
                        ' Vertex(2).y is the start angle, ang2 shifted by AngRot.
                        verc.Vertex(2).y = memBLK(idx).ang2 + AngRot
                        ' Vertex(2).z is the sweep, angle minus ang2. A negative sweep is wrapped
                        ' by adding 2π; for example, ang2 = 5 and angle = 1 give -4 + 2π ≈ 2.28.
                        verc.Vertex(2).z = memBLK(idx).angle - memBLK(idx).ang2
                        If verc.Vertex(2).z < 0 Then verc.Vertex(2).z = 2 * Math.PI + verc.Vertex(2).z
                        verc.Colore = memBLK(idx).Color
                        verc.TipoLin = memBLK(idx).TipoLinea
                        verc.Spessore = -1

                        verc.NumBlocco = nb

                        If UnLayer Then
                            verc.Layer = LayerActive
                        Else
                            DeterminaLayer(LayerBlocco, verc.Layer)
                        End If
                    End If

                End If

                If memBLK(idx).tipo = 13 Then

                    ' Without NewPoint, the record becomes a plain drawing point. With NewPoint,
                    ' it becomes a named topographic point in GetPuntiTopo.
                    If Not NewPoint Then

                        If memBLK(idx).Nvrt >= 0 Then

                            ne += 1
                            pto = loc_disegni.AddNewEntityOfType(CubeDoc.Types.EntityTypeEnum.Point)

                            ' Unlike the other drawing entities, this point is not given a
                            ' NumBlocco.
                            pto.Num = 1
                            ReDim pto.Vertex(1)
                            'ordinamento vertici
                            pto.Vertex(1).x = ori_x + memBLK(idx).Vert(0).x * Math.Cos(AngRot) * BlkScale.x + memBLK(idx).Vert(0).y * Math.Sin(AngRot) * BlkScale.x
                            pto.Vertex(1).y = ori_y - memBLK(idx).Vert(0).x * Math.Sin(AngRot) * BlkScale.y + memBLK(idx).Vert(0).y * Math.Cos(AngRot) * BlkScale.y
                            pto.Vertex(1).z = memBLK(idx).Vert(0).z * BlkScale.z + ori_z

                            pto.Colore = memBLK(idx).Color
                            pto.TipoLin = memBLK(idx).TipoLinea
                            pto.Spessore = -1

                            If UnLayer Then
                                pto.Layer = LayerActive
                            Else
                                DeterminaLayer(LayerBlocco, pto.Layer)
                            End If
                        End If

                    Else
                        ' np counts topographic points only. These are not added to ne.
                        np += 1
                        Dim nnp As Integer
                        Dim idr As CubeDoc.CubePuntoTopo = loc_punti.AddNewPointEx(nnp)

                        ' The default name comes from NomePuntoLibero(PtoStart). The AttribRead =
                        ' 1 case below may replace it.
                        idr.Nome = NomePuntoLibero(PtoStart)
                        ' Pos is rebuilt as a new co3d three times, each step replacing one
                        ' coordinate and carrying over the other two. The result is the same
                        ' rotated and scaled position used for drawing entities.
                        idr.Pos = New CubeDoc.Types.co3d(ori_x + memBLK(idx).Vert(0).x * Math.Cos(AngRot) * BlkScale.x + memBLK(idx).Vert(0).y * Math.Sin(AngRot) * BlkScale.x, idr.Pos.y, idr.Pos.z)
                        idr.Pos = New CubeDoc.Types.co3d(idr.Pos.x, ori_y - memBLK(idx).Vert(0).x * Math.Sin(AngRot) * BlkScale.y + memBLK(idx).Vert(0).y * Math.Cos(AngRot) * BlkScale.y, idr.Pos.z)
                        idr.Pos = New CubeDoc.Types.co3d(idr.Pos.x, idr.Pos.y, memBLK(idx).Vert(0).z * BlkScale.z + ori_z)
                        idr.Tipo = 1
                        idr.Etichetta = "[nome]"
                        idr.DimSimb = 2
                        idr.RotSimb = 0
                        idr.HFont = 4
                        idr.OffsetX = 1.1F
                        idr.OffsetY = 2.0F / 3.0F
                        idr.Risorsa = ""
                        idr.NomeFont = "Arial"
                        idr.Simbolo = 1
                        idr.ColoreTxt = memBLK(idx).Color
                        idr.ColoreSimb = memBLK(idx).Color
                        idr.Descrizione = DescrDef
                        idr.Code = "DXF"
                        idr.idLibretto = 0
                        'se leggo Attributi Cube li porto come Etichette
                        Select Case AttribRead
                            Case 1
                                ' Text is ByVal, so this only changes the local copy: "pt 12"
                                ' becomes "PT_12". It is used as the name only if NomeValido
                                ' accepts it; otherwise the free name stays.
                                Text = Text.ToUpper.Replace(" ", "_")
                                If NomeValido(Text) Then
                                    idr.Nome = Text
                                End If
                            Case 2
                                ' With AttribRead = 2, the block's attribute arrays and the
                                ' AttribNome/AttribDescr/AttribCode arguments go to
                                ' VerificaAttributiThopos together with the new point. Any other
                                ' value leaves the attributes unused.
                                VerificaAttributiThopos(idr, AttNum, AttName, AttValue, AttribNome, AttribDescr, AttribCode) ' legge tutti gli attributi di base thopos
                        End Select
                        If UnLayer Then
                            idr.Layer = LayerActive
                        Else
                            'correzione per problemi in acis
                            DeterminaLayer(LayerBlocco, idr.Layer)

                        End If
                    End If
                End If

                If memBLK(idx).tipo = 3 Or memBLK(idx).tipo = 10 Then

                    ' Polylines need at least two vertices (Nvrt >= 1). Their vertex array is
                    ' sized Nvrt+1 so that source index k maps to slot k+1, leaving slot 0
                    ' unfilled.
                    If memBLK(idx).Nvrt >= 1 Then
                        ne += 1

                        verp = loc_disegni.AddNewEntityOfType(CubeDoc.Types.EntityTypeEnum.Polyline)

                        verp.Colore = memBLK(idx).Color
                        verp.TipoLin = memBLK(idx).TipoLinea
                        verp.Spessore = -1

                        verp.NumBlocco = nb

                        If UnLayer Then
                            verp.Layer = LayerActive
                        Else
                            DeterminaLayer(LayerBlocco, verp.Layer)
                        End If

                        ReDim verp.Vertex(memBLK(idx).Nvrt + 1)
                        verp.Num = memBLK(idx).Nvrt + 1
                        'MODIFICA PER LAYER ACIS
                        If (memBLK(idx).flag = 1) Then
                            ' Only a record flag of exactly 1 is carried over to the polyline; any
                            ' other value becomes 0.
                            verp.Flag = 1
                        Else
                            verp.Flag = 0
                        End If
                        'FINE MODIFICA
                        For k = 0 To memBLK(idx).Nvrt

                            'ordinamento vertici
                            verp.Vertex(k + 1).x = ori_x + memBLK(idx).Vert(k).x * Math.Cos(AngRot) * BlkScale.x + memBLK(idx).Vert(k).y * Math.Sin(AngRot) * BlkScale.x
                            verp.Vertex(k + 1).y = ori_y - memBLK(idx).Vert(k).x * Math.Sin(AngRot) * BlkScale.y + memBLK(idx).Vert(k).y * Math.Cos(AngRot) * BlkScale.y
                            verp.Vertex(k + 1).z = memBLK(idx).Vert(k).z * BlkScale.z + ori_z
                        Next
                    End If

                End If

                ' Text records are drawn only if ControlloTesti accepts the record. Tipo 4, 12 and
                ' 14 share this branch and differ only in height and anchor handling.
                If (memBLK(idx).tipo = 4 Or memBLK(idx).tipo = 12 Or memBLK(idx).tipo = 14) And ControlloTesti(memBLK(idx)) Then

                    If memBLK(idx).Nvrt >= 0 Then

                        ne += 1

                        Dim di As Disegno

                        di = loc_disegni.AddNewEntityOfType(CubeDoc.Types.EntityTypeEnum.Text)
                        di.Num = 2
                        ReDim di.Vertex(2)
                        If memBLK(idx).tipo = 4 Then
                            ' Height is TextHeight × CharFact / ft_car. For tipo 12 and 14, 1 is
                            ' subtracted from that.
                            di.Vertex(2).x = memBLK(idx).TextHeight * CharFact / ft_car
                        Else
                            di.Vertex(2).x = memBLK(idx).TextHeight * CharFact / ft_car - 1
                        End If
                        ' A non-positive height is clamped to 0.004. For example, a tipo 12 record
                        ' whose TextHeight × CharFact / ft_car is 0.8 gets 0.8 - 1 = -0.2 and is
                        ' clamped.
                        If di.Vertex(2).x <= 0 Then di.Vertex(2).x = 0.004
                        ' The text angle is taken from the record alone, without adding AngRot.
                        di.Vertex(2).y = memBLK(idx).angle
                        If memBLK(idx).tipo = 12 Then
                            If memBLK(idx).flag = 1 Then
                                ' With tipo 12 and flag 1, the anchor is moved back along the text
                                ' direction by height × CharFact, using the sin/cos of the text
                                ' angle. Flag 4 moves it by half that amount.
                                di.Vertex(1).x = memBLK(idx).Vert(0).x - di.Vertex(2).x * CharFact * System.Math.Sin(di.Vertex(2).y) + ori_x
                                di.Vertex(1).y = memBLK(idx).Vert(0).y - di.Vertex(2).x * CharFact * System.Math.Cos(di.Vertex(2).y) + ori_y
                            ElseIf memBLK(idx).flag = 4 Then 'VERSO CENTRATO
                                di.Vertex(1).x = memBLK(idx).Vert(0).x - di.Vertex(2).x * CharFact * 0.5 * System.Math.Sin(di.Vertex(2).y) + ori_x
                                di.Vertex(1).y = memBLK(idx).Vert(0).y - di.Vertex(2).x * CharFact * 0.5 * System.Math.Cos(di.Vertex(2).y) + ori_y
                            Else
                                di.Vertex(1).x = memBLK(idx).Vert(0).x + ori_x
                                di.Vertex(1).y = memBLK(idx).Vert(0).y + ori_y
                            End If
                        Else
                            ' Text anchors are only translated by the origin. They are neither
                            ' rotated by AngRot nor scaled by BlkScale, and the height ignores
                            ' BlkScale too.
                            di.Vertex(1).x = memBLK(idx).Vert(0).x + ori_x
                            di.Vertex(1).y = memBLK(idx).Vert(0).y + ori_y
                        End If
                        di.Vertex(1).z = memBLK(idx).Vert(0).z + ori_z
                        'Imposta Il testo
                        di.Stri = memBLK(idx).Text.Trim

                        di.Colore = memBLK(idx).Color
                        di.NumBlocco = nb

                        ' An empty font name falls back to Arial.
                        If memBLK(idx).TextFont <> "" Then
                            di.StriNomi = memBLK(idx).TextFont
                        Else
                            di.StriNomi = "Arial"
                        End If

                        If UnLayer Then
                            di.Layer = LayerActive
                        Else
                            DeterminaLayer(LayerBlocco, di.Layer)
                        End If

                    End If

                End If

                If memBLK(idx).tipo = 15 Then

                    ' A hatch needs at least four source vertices (Nvrt >= 3). It uses the same k
                    ' to k+1 slot mapping as polylines, and it gets no NumBlocco.
                    If memBLK(idx).Nvrt >= 3 Then

                        ne += 1
                        verpoly = loc_disegni.AddNewEntityOfType(CubeDoc.Types.EntityTypeEnum.Hatch)
                        verpoly.Colore = memBLK(idx).Color
                        verpoly.TipoLin = 0
                        verpoly.Spessore = -1
                        If UnLayer Then
                            verpoly.Layer = LayerActive
                        Else
                            DeterminaLayer(LayerBlocco, verpoly.Layer)
                        End If

                        ReDim verpoly.Vertex(memBLK(idx).Nvrt + 1)
                        verpoly.Num = memBLK(idx).Nvrt + 1

                        For k = 0 To memBLK(idx).Nvrt
                            'ordinamento vertici
                            verpoly.Vertex(k + 1).x = ori_x + memBLK(idx).Vert(k).x * Math.Cos(AngRot) * BlkScale.x + memBLK(idx).Vert(k).y * Math.Sin(AngRot) * BlkScale.x
                            verpoly.Vertex(k + 1).y = ori_y - memBLK(idx).Vert(k).x * Math.Sin(AngRot) * BlkScale.y + memBLK(idx).Vert(k).y * Math.Cos(AngRot) * BlkScale.y
                            verpoly.Vertex(k + 1).z = memBLK(idx).Vert(k).z * BlkScale.z + ori_z
                        Next

                        ' Slot 0 of the hatch vertices is not a point. Its y stores 255 when the
                        ' record flag is 1 and 128 otherwise.
                        If memBLK(idx).flag = 1 Then
                            verpoly.Vertex(0).y = 255
                        Else
                            verpoly.Vertex(0).y = 128
                        End If
                    End If

                End If

                If memBLK(idx).tipo = 18 Then
                    ' Only the first three source vertices are used, so Nvrt >= 2 is the minimum,
                    ' and any further vertices are ignored.
                    If memBLK(idx).Nvrt >= 2 Then

                        ne += 1
                        verc = loc_disegni.AddNewEntityOfType(CubeDoc.Types.EntityTypeEnum.Face3D)
                        verc.Num = 3
                        ReDim verc.Vertex(3)
                        For k = 0 To 2
                            verc.Vertex(k + 1).x = ori_x + memBLK(idx).Vert(k).x * Math.Cos(AngRot) * BlkScale.x + memBLK(idx).Vert(k).y * Math.Sin(AngRot) * BlkScale.x
                            verc.Vertex(k + 1).y = ori_y - memBLK(idx).Vert(k).x * Math.Sin(AngRot) * BlkScale.y + memBLK(idx).Vert(k).y * Math.Cos(AngRot) * BlkScale.y
                            verc.Vertex(k + 1).z = memBLK(idx).Vert(k).z * BlkScale.z + ori_z
                        Next

                        verc.Colore = memBLK(idx).Color
                        verc.TipoLin = memBLK(idx).TipoLinea
                        verc.Spessore = -1
                        verc.NumBlocco = nb

                        If UnLayer Then
                            verc.Layer = LayerActive
                        Else
                            DeterminaLayer(LayerBlocco, verc.Layer)
                        End If
                        ' Faccia3DInSensoOrario is called last, after all three vertices and the
                        ' layer are set.
                        Faccia3DInSensoOrario(verc)
                    End If
                End If

                If memBLK(idx).tipo = 7 Then

                    If memBLK(idx).Nvrt >= 0 Then

                        ' The nested insertion point is only translated by the parent origin, not
                        ' rotated or scaled by it. The child's angle and scale, however, combine
                        ' with the parent's.
                        xP2 = memBLK(idx).Vert(0).x + ori_x
                        yP2 = memBLK(idx).Vert(0).y + ori_y

                        ' Angles add and scales multiply per axis. For example, parent scale x 2
                        ' with child scale x 3 gives 6.
                        ang_sup = AngRot + memBLK(idx).angle
                        'aggiorno la scala per il blocco inserito
                        bis_scale.x = BlkScale.x * memBLK(idx).BlkScale.x
                        bis_scale.y = BlkScale.y * memBLK(idx).BlkScale.y
                        bis_scale.z = BlkScale.z * memBLK(idx).BlkScale.z

                        'inserzione corretta BLOCCHI
                        If memBLK(idx).TextAttrib <> nome_blocco AndAlso Not BlkInCorso.Contains(memBLK(idx).TextAttrib) Then
                            ' The child is skipped if it is this same block or any block already
                            ' on the BlkInCorso stack. For example, if A inserts B and B inserts
                            ' A, drawing A pushes A and recurses into B, and B's insertion of A is
                            ' then skipped.
                            BlkInCorso.Add(nome_blocco)
                            Try
                                DisegnaBlocco(ne, np, np_sup, memBLK(idx).TextAttrib, xP2, yP2, memBLK(idx).Vert(0).z + ori_z, ang_sup, ft_car, UnLayer, LayerBlocco, NewPoint, PtoStart, unp, bis_scale, DescrDef, Text, AttribRead, memBLK(idx).AttNum, memBLK(idx).AttName, memBLK(idx).AttValue, AttribNome, AttribDescr, AttribCode)
                            Finally
                                ' The Finally block pops the name pushed above even when the
                                ' nested call throws, so the stack depth keeps matching the
                                ' recursion depth.
                                BlkInCorso.RemoveAt(BlkInCorso.Count - 1)
                            End Try
                        End If
                    End If
                End If
            End If

            ' Raster records are handled outside the matching If above, with their own name check.
            ' They need Nvrt >= 2. CaricaRasterBlocco receives only the origin and the record
            ' index, not AngRot or BlkScale.
            If memBLK(idx).Block = nome_blocco And memBLK(idx).tipo = 16 And memBLK(idx).Nvrt >= 2 Then
                CaricaRasterBlocco(UnLayer, idx, ori_x, ori_y)
            End If
        Next

    End Sub

End Class

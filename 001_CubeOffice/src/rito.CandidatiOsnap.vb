' Finds the object-snap point nearest the cursor in the plan view. For each enabled Osnap flag (1
' to 14), it builds a candidate point from whatever is under the cursor: an entity, a raster
' image, a topographic point, a grid node or a cloud point. Each candidate is appended to three
' parallel lists. Snap_i and Snap_Sub_i are shared by all the modes, so once one mode has picked
' an entity the later modes reuse it instead of picking again. Modes 8 to 12 also read P1Click,
' the previous click. At the end the candidate with the smallest plan distance from the cursor is
' returned through CSnap, Snap_i and ValTipoSnap.
Option Strict Off
Option Explicit On
Partial Public Class rito
	Inherits System.Windows.Forms.RibbonForm
	
    ''' <summary>
    ''' coordImpX and coordImpY are the cursor position in world units. Snap_i and Snap_Sub_i come
    ''' in as an entity and edge that may already be picked (0 means none). They go out as the index
    ''' of the winning candidate's source, and what that index refers to depends on ValTipoSnap: an
    ''' EntCAD index for entity modes, a raster index for the image fallback, a topographic point
    ''' index for mode 2, 0 for grid nodes, and a point index within its cloud for mode 14. When
    ''' nothing snaps, ValTipoSnap is 0 and CSnap is left unchanged.
    ''' </summary>
    Private Sub CoordByOsnap(ByVal coordImpX As Double, ByVal coordImpY As Double, ByVal EntCAD() As CubeDoc.Types.Disegno, ByRef Snap_i As Integer, ByRef Snap_Sub_i As Integer, ByRef CSnap As CubeDoc.Types.co3d, ByRef ValTipoSnap As Short, ByVal SnapNuvola As Boolean)
		
        ' These scratch values are reused across modes. Depending on the branch they hold
        ' distances, coordinate differences or angles. In mode 13, d1 and d2 also serve as the
        ' grid loop counters.
        Dim Dist As Double, dist1 As Double, dist2 As Double
        Dim d1 As Double, d2 As Double, d3 As Double
        Dim teta As Double, teta1 As Double
        Dim xe As Double
        Dim ye As Double

        ' Collections of the active document. Only three are read here: the layers (to check cloud
        ' visibility), the topographic points (mode 2) and the rasters (the image fallback of mode
        ' 1).
        Dim CubeDoc As CubeDoc.CubeDocument = var_global.getActiveDocument()
        Dim Cad_Layers As CubeDoc.CubeLayers = CubeDoc.GetLayers
        Dim Cad_PuntiTopo As CubeDoc.CubePuntiTopo = CubeDoc.GetPuntiTopo
        Dim Cad_Immagini As CubeDoc.CubeEntRaster = CubeDoc.GetEntRaster

        Dim i As Short
        Dim EntNImg As Integer
        Dim k As Integer
        Dim JJ As Integer

        Dim P As Integer
        Dim N As Integer

        Dim i4 As Short
        ' The three lists are kept in step: entry k of PSnap, IndEntSnap and TipoSnap together
        ' describe one candidate. They are 1-based; slot 0, created by the initial ReDim, is never
        ' filled, and NEntSnap is always the highest index in use.
        Dim NEntSnap As Short
        Dim IndEntSnap() As Integer
        Dim TipoSnap() As Short
        Dim PSnap() As CubeDoc.Types.co3d

        ' EntCad1 and SubEntCad1 remember the first pick in intersection mode, and i1 holds that
        ' entity's real type while it is masked. i2, i3 and i4 hold either a type or a wrapped
        ' vertex index, depending on the branch.
        Dim i1 As Short
        Dim i2 As Short
        Dim i3 As Short
        Dim EntCad1 As Integer
        Dim SubEntCad1 As Integer
        Dim EntCad2 As Integer

        ' PCAD(1) holds the cursor in world units for the whole method, and the final
        ' nearest-candidate test measures from it. Slots 2 to 10 are scratch whose meaning changes
        ' from mode to mode, and several branches store a distance in a slot's .x field rather
        ' than a coordinate.
        Dim PCAD(10) As CubeDoc.Types.co2d
        PCAD(1).x = coordImpX
        PCAD(1).y = coordImpY
        Dim xs As Single
        Dim ys As Single
        ' SelezioneCAD, IndiceImmagine, RicercaPuntiTopo2D and SiPuntoSel all receive this screen
        ' position. Candidate points and distances stay in world units.
        xs = RealToScreenX(coordImpX)
        ys = RealToScreenY(coordImpY)

        ' Start with an empty list and no snap type, so a call with every mode switched off
        ' returns ValTipoSnap 0.
        NEntSnap = 0
        ReDim PSnap(NEntSnap)
        ReDim IndEntSnap(NEntSnap)
        ReDim TipoSnap(NEntSnap)
        ValTipoSnap = 0
        If Osnap(1) Then 'Osnap=Nodo
            ' A type 9 entity picked without an edge sub-index (Snap_Sub_i = 0) is discarded both
            ' before and after the pick. Its edge-based branches read Vertex(Snap_Sub_i) and need
            ' an edge starting at vertex 1 or above.
            If Snap_i > 0 Then
                If EntCAD(Snap_i).Tipo = 9 And Snap_Sub_i = 0 Then
                    Snap_i = 0
                End If
            End If
            ' SelezioneCAD fills Snap_i and Snap_Sub_i by reference from the screen position. It
            ' runs only when no usable entity is known yet, so an entity picked here is reused by
            ' the later modes that test Snap_i first.
            If Snap_i = 0 Then Call SelezioneCAD(xs, ys, Snap_i, Snap_Sub_i, 0)
            If Snap_i > 0 Then
                If EntCAD(Snap_i).Tipo = 9 And Snap_Sub_i = 0 Then
                    Snap_i = 0
                End If
            End If
            If Snap_i > 0 Then
                Select Case EntCAD(Snap_i).Tipo
                    ' Types 1 and 11 use Vertex(1) and Vertex(2) as endpoints, and the nearer one
                    ' is the node. The distances go in the .x fields of PCAD(2) and PCAD(3).
                    ' Because of >=, an exact tie selects Vertex(2). Example: cursor (2,0) with
                    ' endpoints (0,0) and (10,0) gives distances 2 and 8, so Vertex(1) is taken.
                    Case 1, 11
                        PCAD(2).x = System.Math.Sqrt((PCAD(1).x - EntCAD(Snap_i).Vertex(1).x) ^ 2 + (PCAD(1).y - EntCAD(Snap_i).Vertex(1).y) ^ 2)
                        PCAD(3).x = System.Math.Sqrt((PCAD(1).x - EntCAD(Snap_i).Vertex(2).x) ^ 2 + (PCAD(1).y - EntCAD(Snap_i).Vertex(2).y) ^ 2)
                        If PCAD(2).x >= PCAD(3).x Then
                            NEntSnap = NEntSnap + 1
                            ' ReDim Preserve grows each list by one slot while keeping the earlier
                            ' candidates. All three lists are grown together so that index
                            ' NEntSnap is valid in each.
                            ReDim Preserve PSnap(NEntSnap)
                            ReDim Preserve IndEntSnap(NEntSnap)
                            ReDim Preserve TipoSnap(NEntSnap)
                            TipoSnap(NEntSnap) = 1
                            PSnap(NEntSnap) = EntCAD(Snap_i).Vertex(2)
                            IndEntSnap(NEntSnap) = Snap_i
                        Else
                            NEntSnap = NEntSnap + 1
                            ReDim Preserve PSnap(NEntSnap)
                            ReDim Preserve IndEntSnap(NEntSnap)
                            ReDim Preserve TipoSnap(NEntSnap)
                            TipoSnap(NEntSnap) = 1
                            PSnap(NEntSnap) = EntCAD(Snap_i).Vertex(1)
                            IndEntSnap(NEntSnap) = Snap_i
                        End If
                    ' Type 4 gives two points on the circle of radius Vertex(2).x around
                    ' Vertex(1). They sit at angles Vertex(2).y + π/2 and Vertex(2).y +
                    ' Vertex(2).z + π/2, using the sin-for-x, cos-for-y placement found
                    ' throughout. The point nearer the cursor becomes the candidate, with
                    ' Vertex(1).z as its height; a tie selects the second point, PCAD(3).
                    Case 4
                        'Inserisce il centro
                        PCAD(2).x = EntCAD(Snap_i).Vertex(1).x + EntCAD(Snap_i).Vertex(2).x * System.Math.Sin((EntCAD(Snap_i).Vertex(2).y + System.Math.PI / 2))
                        PCAD(2).y = EntCAD(Snap_i).Vertex(1).y + EntCAD(Snap_i).Vertex(2).x * System.Math.Cos((EntCAD(Snap_i).Vertex(2).y + System.Math.PI / 2))
                        'normale1
                        PCAD(3).x = EntCAD(Snap_i).Vertex(1).x + EntCAD(Snap_i).Vertex(2).x * System.Math.Sin((EntCAD(Snap_i).Vertex(2).y + EntCAD(Snap_i).Vertex(2).z + System.Math.PI / 2))
                        PCAD(3).y = EntCAD(Snap_i).Vertex(1).y + EntCAD(Snap_i).Vertex(2).x * System.Math.Cos((EntCAD(Snap_i).Vertex(2).y + EntCAD(Snap_i).Vertex(2).z + System.Math.PI / 2))
                        'Verifica Distanza dal centro inserimento
                        PCAD(4).x = System.Math.Sqrt((PCAD(1).x - PCAD(2).x) ^ 2 + (PCAD(1).y - PCAD(2).y) ^ 2)
                        PCAD(5).x = System.Math.Sqrt((PCAD(1).x - PCAD(3).x) ^ 2 + (PCAD(1).y - PCAD(3).y) ^ 2)
                        If PCAD(4).x >= PCAD(5).x Then
                            NEntSnap = NEntSnap + 1
                            ReDim Preserve PSnap(NEntSnap)
                            ReDim Preserve IndEntSnap(NEntSnap)
                            ReDim Preserve TipoSnap(NEntSnap)
                            TipoSnap(NEntSnap) = 1
                            PSnap(NEntSnap).x = PCAD(3).x
                            PSnap(NEntSnap).y = PCAD(3).y
                            PSnap(NEntSnap).z = EntCAD(Snap_i).Vertex(1).z
                            IndEntSnap(NEntSnap) = Snap_i
                        Else
                            NEntSnap = NEntSnap + 1
                            ReDim Preserve PSnap(NEntSnap)
                            ReDim Preserve IndEntSnap(NEntSnap)
                            ReDim Preserve TipoSnap(NEntSnap)
                            TipoSnap(NEntSnap) = 1
                            PSnap(NEntSnap).x = PCAD(2).x
                            PSnap(NEntSnap).y = PCAD(2).y
                            PSnap(NEntSnap).z = EntCAD(Snap_i).Vertex(1).z
                            IndEntSnap(NEntSnap) = Snap_i
                        End If
                    ' Type 5 offers Vertex(1) as its only node, whatever the cursor position.
                    Case 5
                        'Se arco
                        NEntSnap = NEntSnap + 1
                        ReDim Preserve PSnap(NEntSnap)
                        ReDim Preserve IndEntSnap(NEntSnap)
                        ReDim Preserve TipoSnap(NEntSnap)
                        TipoSnap(NEntSnap) = 1
                        PSnap(NEntSnap) = EntCAD(Snap_i).Vertex(1)
                        IndEntSnap(NEntSnap) = Snap_i
                    ' Type 9 edges run from Snap_Sub_i to the next vertex, wrapping from 3 back to
                    ' 1, so the shape is treated as a closed loop of three vertices. Example:
                    ' Snap_Sub_i = 3 gives the edge Vertex(3) to Vertex(1).
                    Case 9
                        i4 = Snap_Sub_i + 1
                        If i4 = 4 Then
                            i4 = 1
                        End If
                        PCAD(2).x = System.Math.Sqrt((PCAD(1).x - EntCAD(Snap_i).Vertex(Snap_Sub_i).x) ^ 2 + (PCAD(1).y - EntCAD(Snap_i).Vertex(Snap_Sub_i).y) ^ 2)
                        PCAD(3).x = System.Math.Sqrt((PCAD(1).x - EntCAD(Snap_i).Vertex(i4).x) ^ 2 + (PCAD(1).y - EntCAD(Snap_i).Vertex(i4).y) ^ 2)
                        If PCAD(2).x >= PCAD(3).x Then
                            NEntSnap = NEntSnap + 1
                            ReDim Preserve PSnap(NEntSnap)
                            ReDim Preserve IndEntSnap(NEntSnap)
                            ReDim Preserve TipoSnap(NEntSnap)
                            TipoSnap(NEntSnap) = 1
                            PSnap(NEntSnap) = EntCAD(Snap_i).Vertex(i4)
                            IndEntSnap(NEntSnap) = Snap_i
                        Else
                            NEntSnap = NEntSnap + 1
                            ReDim Preserve PSnap(NEntSnap)
                            ReDim Preserve IndEntSnap(NEntSnap)
                            ReDim Preserve TipoSnap(NEntSnap)
                            TipoSnap(NEntSnap) = 1
                            PSnap(NEntSnap) = EntCAD(Snap_i).Vertex(Snap_Sub_i)
                            IndEntSnap(NEntSnap) = Snap_i
                        End If
                    ' These types are open vertex chains. The edge under the cursor is
                    ' Vertex(Snap_Sub_i) to Vertex(Snap_Sub_i + 1) with no wraparound, so the
                    ' sub-index from SelezioneCAD has to lie below the last vertex.
                    Case 6, 7, 8, 12, 13, 14, 15
                        PCAD(2).x = System.Math.Sqrt((PCAD(1).x - EntCAD(Snap_i).Vertex(Snap_Sub_i).x) ^ 2 + (PCAD(1).y - EntCAD(Snap_i).Vertex(Snap_Sub_i).y) ^ 2)
                        PCAD(3).x = System.Math.Sqrt((PCAD(1).x - EntCAD(Snap_i).Vertex(Snap_Sub_i + 1).x) ^ 2 + (PCAD(1).y - EntCAD(Snap_i).Vertex(Snap_Sub_i + 1).y) ^ 2)
                        If PCAD(2).x >= PCAD(3).x Then
                            NEntSnap = NEntSnap + 1
                            ReDim Preserve PSnap(NEntSnap)
                            ReDim Preserve IndEntSnap(NEntSnap)
                            ReDim Preserve TipoSnap(NEntSnap)
                            TipoSnap(NEntSnap) = 1
                            PSnap(NEntSnap) = EntCAD(Snap_i).Vertex(Snap_Sub_i + 1)
                            IndEntSnap(NEntSnap) = Snap_i
                        Else
                            NEntSnap = NEntSnap + 1
                            ReDim Preserve PSnap(NEntSnap)
                            ReDim Preserve IndEntSnap(NEntSnap)
                            ReDim Preserve TipoSnap(NEntSnap)
                            TipoSnap(NEntSnap) = 1
                            PSnap(NEntSnap) = EntCAD(Snap_i).Vertex(Snap_Sub_i)
                            IndEntSnap(NEntSnap) = Snap_i
                        End If
                End Select
            Else

                ' With no entity under the cursor, node mode falls back to the raster image there
                ' and snaps to its nearest corner. From here on, Snap_i holds a raster index
                ' rather than an EntCAD index.
                Snap_i = IndiceImmagine(xs, ys) 'siamo costretti in quanto se non ha mai selezionato non ha tutti i valori settati
                If Snap_i > 0 Then
                    With Cad_Immagini.EntRasterByIndex(Snap_i)
                        PCAD(2).x = .Origine.x
                        PCAD(2).y = .Origine.y

                        ' The corners are built from the origin: bitmap width and height in pixels
                        ' times the per-axis scale factors give the world extent. Example: origin
                        ' (100,50), a 200 by 100 bitmap and scales of 0.5 give (100,50), (200,50),
                        ' (200,100) and (100,100).
                        PCAD(3).x = .Origine.x + (.Bmp.Width * .FattScalaX)
                        PCAD(3).y = .Origine.y

                        PCAD(4).x = .Origine.x + (.Bmp.Width * .FattScalaX)
                        PCAD(4).y = .Origine.y + (.Bmp.Height * .FattScalaY)

                        PCAD(5).x = .Origine.x
                        PCAD(5).y = .Origine.y + (.Bmp.Height * .FattScalaY)

                        Dist = System.Math.Sqrt((PCAD(2).x - PCAD(1).x) ^ 2 + (PCAD(2).y - PCAD(1).y) ^ 2)

                        ' The origin corner starts as the best. A later corner replaces it only
                        ' when strictly nearer, so ties keep the lower slot.
                        EntNImg = 2

                        'Verifica la distanza minore
                        For k = 3 To 5
                            If System.Math.Sqrt((PCAD(k).x - PCAD(1).x) ^ 2 + (PCAD(k).y - PCAD(1).y) ^ 2) < Dist Then
                                Dist = System.Math.Sqrt((PCAD(k).x - PCAD(1).x) ^ 2 + (PCAD(k).y - PCAD(1).y) ^ 2)
                                EntNImg = k
                            End If
                        Next k

                        NEntSnap = NEntSnap + 1
                        ReDim Preserve PSnap(NEntSnap)
                        ReDim Preserve IndEntSnap(NEntSnap)
                        ReDim Preserve TipoSnap(NEntSnap)
                        TipoSnap(NEntSnap) = 1
                        PSnap(NEntSnap).x = PCAD(EntNImg).x
                        PSnap(NEntSnap).y = PCAD(EntNImg).y
                        ' Rasters have no per-corner height, so the candidate takes the Elevazione
                        ' value.
                        PSnap(NEntSnap).z = Elevazione
                        IndEntSnap(NEntSnap) = Snap_i

                    End With
                End If
                 
            End If
        End If
        ' Topographic point mode runs only in the plan view (ThpFinCAD = CAD_PIANTA).
        ' RicercaPuntiTopo2D returns the point index in JJ, with 0 meaning none, and the candidate
        ' keeps the point's full 3D position.
        If Osnap(2) Then
            If var_global.ThpFinCAD = CAD_PIANTA Then
                Call RicercaPuntiTopo2D(xs, ys, JJ)
                If JJ > 0 Then
                    NEntSnap = NEntSnap + 1
                    ReDim Preserve PSnap(NEntSnap)
                    ReDim Preserve IndEntSnap(NEntSnap)
                    ReDim Preserve TipoSnap(NEntSnap)
                    TipoSnap(NEntSnap) = 2
                    With Cad_PuntiTopo.PointByIndex(JJ)
                        PSnap(NEntSnap).x = .Pos.x
                        PSnap(NEntSnap).y = .Pos.y
                        PSnap(NEntSnap).z = .Pos.z
                        IndEntSnap(NEntSnap) = JJ
                    End With
                End If
            End If
        End If
        If Osnap(3) Then 'Punto Medio
            ' Midpoint mode averages all three coordinates of the edge's end vertices, with the
            ' same type 9 sub-index check and wraparound as node mode. Example: Vertex(1) (0,0,0)
            ' and Vertex(2) (10,4,2) give (5,2,1). Types 6 and 14, which node mode accepts, get no
            ' midpoint here.
            If Snap_i > 0 Then
                If EntCAD(Snap_i).Tipo = 9 And Snap_Sub_i = 0 Then
                    Snap_i = 0
                End If
            End If
            If Snap_i = 0 Then Call SelezioneCAD(xs, ys, Snap_i, Snap_Sub_i, 0)
            If Snap_i > 0 Then
                If EntCAD(Snap_i).Tipo = 9 And Snap_Sub_i = 0 Then
                    Snap_i = 0
                End If
            End If
            If Snap_i > 0 Then
                Select Case EntCAD(Snap_i).Tipo
                    Case 1, 11
                        NEntSnap = NEntSnap + 1
                        ReDim Preserve PSnap(NEntSnap)
                        ReDim Preserve IndEntSnap(NEntSnap)
                        ReDim Preserve TipoSnap(NEntSnap)
                        TipoSnap(NEntSnap) = 3
                        PSnap(NEntSnap).x = (EntCAD(Snap_i).Vertex(1).x + EntCAD(Snap_i).Vertex(2).x) / 2
                        PSnap(NEntSnap).y = (EntCAD(Snap_i).Vertex(1).y + EntCAD(Snap_i).Vertex(2).y) / 2
                        PSnap(NEntSnap).z = (EntCAD(Snap_i).Vertex(1).z + EntCAD(Snap_i).Vertex(2).z) / 2
                        IndEntSnap(NEntSnap) = Snap_i
                    Case 7, 8, 12, 13, 15
                        NEntSnap = NEntSnap + 1
                        ReDim Preserve PSnap(NEntSnap)
                        ReDim Preserve IndEntSnap(NEntSnap)
                        ReDim Preserve TipoSnap(NEntSnap)
                        TipoSnap(NEntSnap) = 3
                        PSnap(NEntSnap).x = (EntCAD(Snap_i).Vertex(Snap_Sub_i).x + EntCAD(Snap_i).Vertex(Snap_Sub_i + 1).x) / 2
                        PSnap(NEntSnap).y = (EntCAD(Snap_i).Vertex(Snap_Sub_i).y + EntCAD(Snap_i).Vertex(Snap_Sub_i + 1).y) / 2
                        PSnap(NEntSnap).z = (EntCAD(Snap_i).Vertex(Snap_Sub_i).z + EntCAD(Snap_i).Vertex(Snap_Sub_i + 1).z) / 2
                        IndEntSnap(NEntSnap) = Snap_i
                    Case 9
                        i4 = Snap_Sub_i + 1
                        If i4 = 4 Then
                            i4 = 1
                        End If
                        NEntSnap = NEntSnap + 1
                        ReDim Preserve PSnap(NEntSnap)
                        ReDim Preserve IndEntSnap(NEntSnap)
                        ReDim Preserve TipoSnap(NEntSnap)
                        TipoSnap(NEntSnap) = 3
                        PSnap(NEntSnap).x = (EntCAD(Snap_i).Vertex(Snap_Sub_i).x + EntCAD(Snap_i).Vertex(i4).x) / 2
                        PSnap(NEntSnap).y = (EntCAD(Snap_i).Vertex(Snap_Sub_i).y + EntCAD(Snap_i).Vertex(i4).y) / 2
                        PSnap(NEntSnap).z = (EntCAD(Snap_i).Vertex(Snap_Sub_i).z + EntCAD(Snap_i).Vertex(i4).z) / 2
                        IndEntSnap(NEntSnap) = Snap_i
                End Select
            End If
        End If
        'Centro
        If Osnap(4) Then
            ' Center mode offers Vertex(1) of types 3 and 4, the point the circle formulas below
            ' use as the centre. It has no type 9 check because it never indexes edges.
            If Snap_i = 0 Then Call SelezioneCAD(xs, ys, Snap_i, Snap_Sub_i, 0)
            If Snap_i > 0 Then
                Select Case EntCAD(Snap_i).Tipo
                    Case 3, 4
                        NEntSnap = NEntSnap + 1
                        ReDim Preserve PSnap(NEntSnap)
                        ReDim Preserve IndEntSnap(NEntSnap)
                        ReDim Preserve TipoSnap(NEntSnap)
                        TipoSnap(NEntSnap) = 4
                        PSnap(NEntSnap) = EntCAD(Snap_i).Vertex(1)
                        IndEntSnap(NEntSnap) = Snap_i
                End Select
            End If
        End If
        'Quadrante
        If Osnap(5) Then
            If Snap_i = 0 Then Call SelezioneCAD(xs, ys, Snap_i, Snap_Sub_i, 0)
            If Snap_i > 0 Then
                ' Quadrant mode builds four points on the circle (centre Vertex(1), radius
                ' Vertex(2).x) at azimuths 0, π/2, π and 3π/2. With sin for x and cos for y, these
                ' are the top, right, bottom and left points.
                If (EntCAD(Snap_i).Tipo = 3) Or (EntCAD(Snap_i).Tipo = 4) Then
                    teta = 0
                    For i = 2 To 5
                        PCAD(i).x = EntCAD(Snap_i).Vertex(1).x + EntCAD(Snap_i).Vertex(2).x * System.Math.Sin(teta)
                        PCAD(i).y = EntCAD(Snap_i).Vertex(1).y + EntCAD(Snap_i).Vertex(2).x * System.Math.Cos(teta)
                        teta = teta + System.Math.PI / 2
                    Next i
                    ' The distances to the four points go in PCAD(6..9).x. N tracks the slot of
                    ' the smallest, and N - 4 maps it back to the point in PCAD(2..5). Example:
                    ' centre (0,0), radius 2, cursor (1.5,0.5) gives distances 2.12, 0.71, 2.92
                    ' and 3.54, so N = 7 and (2,0) is chosen. Strict < means ties keep the earlier
                    ' point.
                    PCAD(6).x = System.Math.Sqrt((PCAD(1).x - PCAD(2).x) ^ 2 + (PCAD(1).y - PCAD(2).y) ^ 2)
                    PCAD(7).x = System.Math.Sqrt((PCAD(1).x - PCAD(3).x) ^ 2 + (PCAD(1).y - PCAD(3).y) ^ 2)
                    PCAD(8).x = System.Math.Sqrt((PCAD(1).x - PCAD(4).x) ^ 2 + (PCAD(1).y - PCAD(4).y) ^ 2)
                    PCAD(9).x = System.Math.Sqrt((PCAD(1).x - PCAD(5).x) ^ 2 + (PCAD(1).y - PCAD(5).y) ^ 2)
                    PCAD(10).x = PCAD(6).x
                    N = 6
                    For i = 7 To 9
                        If PCAD(i).x < PCAD(10).x Then
                            N = i
                            PCAD(10).x = PCAD(i).x
                        End If
                    Next i
                    NEntSnap = NEntSnap + 1
                    ReDim Preserve PSnap(NEntSnap)
                    ReDim Preserve IndEntSnap(NEntSnap)
                    ReDim Preserve TipoSnap(NEntSnap)
                    TipoSnap(NEntSnap) = 5
                    PSnap(NEntSnap).x = PCAD(N - 4).x
                    PSnap(NEntSnap).y = PCAD(N - 4).y
                    PSnap(NEntSnap).z = EntCAD(Snap_i).Vertex(1).z
                    IndEntSnap(NEntSnap) = Snap_i
                End If
            End If
        End If
        'intersezione
        If Osnap(6) Then
            ' Intersection mode needs two entities. The first comes from the usual pick with the
            ' type 9 check; the second is picked under the same cursor afterwards.
            If Snap_i > 0 Then
                If EntCAD(Snap_i).Tipo = 9 And Snap_Sub_i = 0 Then
                    Snap_i = 0
                End If
            End If
            If Snap_i = 0 Then Call SelezioneCAD(xs, ys, Snap_i, Snap_Sub_i, 0)
            If Snap_i > 0 Then
                If EntCAD(Snap_i).Tipo = 9 And Snap_Sub_i = 0 Then
                    Snap_i = 0
                End If
            End If
            If Snap_i > 0 Then
                ' The first pick is remembered before Snap_i is cleared for the second pick. After
                ' a successful intersection, Snap_i holds the second entity, and later modes such
                ' as perpendicular reuse that entity.
                EntCad1 = Snap_i
                SubEntCad1 = Snap_Sub_i
                Snap_i = 0
                i1 = EntCAD(EntCad1).Tipo
                ' The first entity's type is set to 0 while the second SelezioneCAD call runs, and
                ' every branch below restores it from i1. EntCAD is passed ByVal, but arrays are
                ' reference types, so this change is visible in the caller's array until it is
                ' restored. Any new branch must restore it as well.
                EntCAD(EntCad1).Tipo = 0
                Call SelezioneCAD(xs, ys, Snap_i, Snap_Sub_i, 0)
                ' The second pick gets the same type 9 sub-index check. If it fails, control goes
                ' to the outer Else, which restores the type and yields no candidate.
                If Snap_i > 0 Then
                    If EntCAD(Snap_i).Tipo = 9 And Snap_Sub_i = 0 Then
                        Snap_i = 0
                    End If
                End If
                If Snap_i > 0 Then
                    EntCad2 = Snap_i
                    i2 = EntCAD(EntCad2).Tipo
                    ' The pair is dispatched on the first type (i1) and the second type (i2). Each
                    ' branch computes one point in xe and ye and records it under the second
                    ' entity's index. In the segment-only branches, (0,0) returned by intersection
                    ' is read as no crossing, and Snap_i is cleared so that later modes pick
                    ' again.
                    If (i1 = 1 Or i1 = 11) And (i2 = 1 Or i2 = 11) Then
                        'LINEA/LINEA
                        intersection(EntCAD(Snap_i).Vertex(1).x, EntCAD(Snap_i).Vertex(1).y, EntCAD(Snap_i).Vertex(2).x, EntCAD(Snap_i).Vertex(2).y, EntCAD(EntCad1).Vertex(1).x, EntCAD(EntCad1).Vertex(1).y, EntCAD(EntCad1).Vertex(2).x, EntCAD(EntCad1).Vertex(2).y, _
                                     xe, ye)
                        If xe = 0 And ye = 0 Then
                            EntCAD(EntCad1).Tipo = i1
                            Snap_i = 0
                        Else

                            EntCAD(EntCad1).Tipo = i1
                            NEntSnap = NEntSnap + 1
                            ReDim Preserve PSnap(NEntSnap)
                            ReDim Preserve IndEntSnap(NEntSnap)
                            ReDim Preserve TipoSnap(NEntSnap)
                            TipoSnap(NEntSnap) = 6
                            PSnap(NEntSnap).x = xe
                            PSnap(NEntSnap).y = ye
                            ' The height is not interpolated at the crossing. Each branch copies
                            ' the z of one named vertex: here, the second entity's Vertex(1).
                            PSnap(NEntSnap).z = EntCAD(Snap_i).Vertex(1).z
                            IndEntSnap(NEntSnap) = Snap_i
                        End If
                    ElseIf (i1 = 1 Or i1 = 11) And (i2 = 3 Or i2 = 4) Then
                        'LINEA/cerchio
                        If intersection_line_circle(EntCAD(EntCad1).Vertex(1).x, EntCAD(EntCad1).Vertex(1).y, EntCAD(EntCad1).Vertex(2).x, EntCAD(EntCad1).Vertex(2).y, EntCAD(Snap_i).Vertex(1).x, EntCAD(Snap_i).Vertex(1).y, EntCAD(Snap_i).Vertex(2).x, PCAD(2).x, PCAD(2).y, PCAD(3).x, PCAD(3).y) Then
                            ' intersection_line_circle reports through its result whether the line
                            ' meets the circle, and writes two points into PCAD(2) and PCAD(3).
                            ' The one nearer the cursor wins, and on a tie the first point does.
                            d1 = System.Math.Sqrt((PCAD(2).x - PCAD(1).x) ^ 2 + (PCAD(2).y - PCAD(1).y) ^ 2)
                            d2 = System.Math.Sqrt((PCAD(3).x - PCAD(1).x) ^ 2 + (PCAD(3).y - PCAD(1).y) ^ 2)
                            If d1 <= d2 Then
                                xe = PCAD(2).x
                                ye = PCAD(2).y
                            Else
                                xe = PCAD(3).x
                                ye = PCAD(3).y
                            End If
                            EntCAD(EntCad1).Tipo = i1
                            NEntSnap = NEntSnap + 1
                            ReDim Preserve PSnap(NEntSnap)
                            ReDim Preserve IndEntSnap(NEntSnap)
                            ReDim Preserve TipoSnap(NEntSnap)
                            TipoSnap(NEntSnap) = 6
                            PSnap(NEntSnap).x = xe
                            PSnap(NEntSnap).y = ye
                            PSnap(NEntSnap).z = EntCAD(Snap_i).Vertex(1).z
                            IndEntSnap(NEntSnap) = Snap_i

                        Else
                            EntCAD(EntCad1).Tipo = i1
                            Snap_i = 0
                        End If
                    ElseIf (i1 = 3 Or i1 = 4) And (i2 = 1 Or i2 = 11) Then
                        'cerchio/LINEA
                        If intersection_line_circle(EntCAD(Snap_i).Vertex(1).x, EntCAD(Snap_i).Vertex(1).y, EntCAD(Snap_i).Vertex(2).x, EntCAD(Snap_i).Vertex(2).y, EntCAD(EntCad1).Vertex(1).x, EntCAD(EntCad1).Vertex(1).y, EntCAD(EntCad1).Vertex(2).x, PCAD(2).x, PCAD(2).y, PCAD(3).x, PCAD(3).y) Then
                            ' The same test with the roles swapped: the second pick is the line
                            ' and the first is the circle.
                            d1 = System.Math.Sqrt((PCAD(2).x - PCAD(1).x) ^ 2 + (PCAD(2).y - PCAD(1).y) ^ 2)
                            d2 = System.Math.Sqrt((PCAD(3).x - PCAD(1).x) ^ 2 + (PCAD(3).y - PCAD(1).y) ^ 2)
                            If d1 <= d2 Then
                                xe = PCAD(2).x
                                ye = PCAD(2).y
                            Else
                                xe = PCAD(3).x
                                ye = PCAD(3).y
                            End If
                            EntCAD(EntCad1).Tipo = i1
                            NEntSnap = NEntSnap + 1
                            ReDim Preserve PSnap(NEntSnap)
                            ReDim Preserve IndEntSnap(NEntSnap)
                            ReDim Preserve TipoSnap(NEntSnap)
                            TipoSnap(NEntSnap) = 6
                            PSnap(NEntSnap).x = xe
                            PSnap(NEntSnap).y = ye
                            PSnap(NEntSnap).z = EntCAD(Snap_i).Vertex(1).z
                            IndEntSnap(NEntSnap) = Snap_i

                        Else
                            EntCAD(EntCad1).Tipo = i1
                            Snap_i = 0
                        End If
                    ElseIf (i1 = 3 Or i1 = 4) And (i2 = 3 Or i2 = 4) Then
                        'cerchio/cerchio
                        Dist = System.Math.Sqrt((EntCAD(Snap_i).Vertex(1).x - EntCAD(EntCad1).Vertex(1).x) ^ 2 + (EntCAD(Snap_i).Vertex(1).y - EntCAD(EntCad1).Vertex(1).y) ^ 2)
                        ' Dist is the distance between the two centres. No candidate is made when
                        ' the circles are apart or touch externally (Dist ≥ r1 + r2), or when one
                        ' lies inside the other or touches internally (Dist ≤ |r1 − r2|). In the
                        ' touching cases the triangle below would have zero area.
                        If Dist >= EntCAD(Snap_i).Vertex(2).x + EntCAD(EntCad1).Vertex(2).x Or Dist <= System.Math.Abs(EntCAD(Snap_i).Vertex(2).x - EntCAD(EntCad1).Vertex(2).x) Then
                            EntCAD(EntCad1).Tipo = i1
                            Snap_i = 0
                        Else
                            ' The two centres and one crossing point form a triangle with sides
                            ' Dist, r1 (first entity) and r2 (second). dist1 is its semi-perimeter
                            ' and dist2 its area by Heron's formula. Since area =
                            ' ½·a·b·sin(angle), d1, d2 and d3 are the angles at the first centre,
                            ' the second centre and the crossing point. Example: centres (0,0) and
                            ' (8,0), radii 5 and 5: s = 9, area = √(9·1·4·4) = 12, d1 = d2 =
                            ' asin(0.6) ≈ 0.6435, d3 = asin(0.96) ≈ 1.287.
                            dist1 = (Dist + EntCAD(Snap_i).Vertex(2).x + EntCAD(EntCad1).Vertex(2).x) / 2
                            dist2 = System.Math.Sqrt(dist1 * (dist1 - Dist) * (dist1 - EntCAD(Snap_i).Vertex(2).x) * (dist1 - EntCAD(EntCad1).Vertex(2).x))
                            d1 = 2 * dist2 / (Dist * EntCAD(EntCad1).Vertex(2).x)
                            d1 = System.Math.Asin(d1)
                            d2 = 2 * dist2 / (Dist * EntCAD(Snap_i).Vertex(2).x)
                            d2 = System.Math.Asin(d2)
                            d3 = 2 * dist2 / (EntCAD(EntCad1).Vertex(2).x * EntCAD(Snap_i).Vertex(2).x)
                            d3 = System.Math.Asin(d3)
                            ' Asin only returns angles up to π/2. If the three angles do not sum
                            ' to π within var_global.Teta, one of them is obtuse: the one opposite
                            ' the longest side, which is then replaced by π minus itself. In the
                            ' example the sum is about 2.574 and Dist = 8 is the longest side, so
                            ' d3 becomes about 1.8546 and the sum is π.
                            If System.Math.Abs(d1 + d2 + d3 - System.Math.PI) > var_global.Teta Then
                                If Dist > EntCAD(EntCad1).Vertex(2).x And Dist > EntCAD(Snap_i).Vertex(2).x Then
                                    d3 = System.Math.PI - d3
                                End If
                                If EntCAD(Snap_i).Vertex(2).x > EntCAD(EntCad1).Vertex(2).x And EntCAD(Snap_i).Vertex(2).x > Dist Then
                                    d1 = System.Math.PI - d1
                                End If
                                If EntCAD(EntCad1).Vertex(2).x > Dist And EntCAD(EntCad1).Vertex(2).x > EntCAD(Snap_i).Vertex(2).x Then
                                    d2 = System.Math.PI - d2
                                End If
                            End If
                            ' teta is the azimuth from the first centre to the second. The two
                            ' crossing points lie on the first circle at teta − d1 and teta + d1,
                            ' each kept in 0 to 2π. In the example, if Azimut gives π/2 for the
                            ' direction (8,0), the points are (4,3) and (4,−3).
                            Dist = EntCAD(Snap_i).Vertex(1).x - EntCAD(EntCad1).Vertex(1).x
                            dist1 = EntCAD(Snap_i).Vertex(1).y - EntCAD(EntCad1).Vertex(1).y
                            Call Azimut(Dist, dist1, teta)
                            teta1 = teta - d1
                            If teta1 < 0 Then
                                teta1 = System.Math.PI * 2 + teta1
                            End If
                            PCAD(2).x = EntCAD(EntCad1).Vertex(1).x + EntCAD(EntCad1).Vertex(2).x * System.Math.Sin(teta1)
                            PCAD(2).y = EntCAD(EntCad1).Vertex(1).y + EntCAD(EntCad1).Vertex(2).x * System.Math.Cos(teta1)
                            teta1 = teta + d1
                            If teta1 > System.Math.PI * 2 Then
                                teta1 = teta1 - System.Math.PI * 2
                            End If
                            PCAD(3).x = EntCAD(EntCad1).Vertex(1).x + EntCAD(EntCad1).Vertex(2).x * System.Math.Sin(teta1)
                            PCAD(3).y = EntCAD(EntCad1).Vertex(1).y + EntCAD(EntCad1).Vertex(2).x * System.Math.Cos(teta1)
                            dist1 = System.Math.Sqrt((PCAD(2).x - PCAD(1).x) ^ 2 + (PCAD(2).y - PCAD(1).y) ^ 2)
                            dist2 = System.Math.Sqrt((PCAD(3).x - PCAD(1).x) ^ 2 + (PCAD(3).y - PCAD(1).y) ^ 2)
                            ' The crossing nearer the cursor wins; on equal distances, PCAD(2) is
                            ' taken.
                            If dist1 <= dist2 Then
                                xe = PCAD(2).x
                                ye = PCAD(2).y
                            Else
                                xe = PCAD(3).x
                                ye = PCAD(3).y
                            End If
                            EntCAD(EntCad1).Tipo = i1
                            NEntSnap = NEntSnap + 1
                            ReDim Preserve PSnap(NEntSnap)
                            ReDim Preserve IndEntSnap(NEntSnap)
                            ReDim Preserve TipoSnap(NEntSnap)
                            TipoSnap(NEntSnap) = 6
                            PSnap(NEntSnap).x = xe
                            PSnap(NEntSnap).y = ye
                            PSnap(NEntSnap).z = EntCAD(Snap_i).Vertex(1).z
                            IndEntSnap(NEntSnap) = Snap_i
                        End If

                    ElseIf (i1 = 8 Or i1 = 12 Or i1 = 13 Or i1 = 15) And (i2 = 8 Or i2 = 12 Or i2 = 13 Or i2 = 15) Then
                        'CORDA/CORDA
                        intersection(EntCAD(Snap_i).Vertex(Snap_Sub_i).x, EntCAD(Snap_i).Vertex(Snap_Sub_i).y, EntCAD(Snap_i).Vertex(Snap_Sub_i + 1).x, EntCAD(Snap_i).Vertex(Snap_Sub_i + 1).y, EntCAD(EntCad1).Vertex(SubEntCad1).x, EntCAD(EntCad1).Vertex(SubEntCad1).y, EntCAD(EntCad1).Vertex(SubEntCad1 + 1).x, EntCAD(EntCad1).Vertex(SubEntCad1 + 1).y, _
                                     xe, ye)
                        ' For segment types 8, 12, 13 and 15, each entity contributes its edge
                        ' Snap_Sub_i to Snap_Sub_i + 1. The height comes from the second entity's
                        ' edge start.
                        If xe = 0 And ye = 0 Then
                            EntCAD(EntCad1).Tipo = i1
                            Snap_i = 0
                        Else
                            EntCAD(EntCad1).Tipo = i1
                            NEntSnap = NEntSnap + 1
                            ReDim Preserve PSnap(NEntSnap)
                            ReDim Preserve IndEntSnap(NEntSnap)
                            ReDim Preserve TipoSnap(NEntSnap)
                            TipoSnap(NEntSnap) = 6
                            PSnap(NEntSnap).x = xe
                            PSnap(NEntSnap).y = ye
                            PSnap(NEntSnap).z = EntCAD(Snap_i).Vertex(Snap_Sub_i).z
                            IndEntSnap(NEntSnap) = Snap_i
                        End If
                    ElseIf i1 = 9 And i2 = 9 Then
                        'POLI/POLI
                        i2 = Snap_Sub_i + 1
                        ' With two type 9 entities, both edge ends wrap from vertex 3 to 1. From
                        ' here on, i2 holds a vertex index rather than a type; the ElseIf chain is
                        ' already decided, so nothing below reads it as a type.
                        i3 = SubEntCad1 + 1
                        If i2 = 4 Then
                            i2 = 1
                        End If
                        If i3 = 4 Then
                            i3 = 1
                        End If
                        intersection(EntCAD(Snap_i).Vertex(Snap_Sub_i).x, EntCAD(Snap_i).Vertex(Snap_Sub_i).y, EntCAD(Snap_i).Vertex(i2).x, EntCAD(Snap_i).Vertex(i2).y, EntCAD(EntCad1).Vertex(SubEntCad1).x, EntCAD(EntCad1).Vertex(SubEntCad1).y, EntCAD(EntCad1).Vertex(i3).x, EntCAD(EntCad1).Vertex(i3).y, _
                                     xe, ye)
                        If xe = 0 And ye = 0 Then
                            EntCAD(EntCad1).Tipo = i1
                            Snap_i = 0
                        Else
                            EntCAD(EntCad1).Tipo = i1
                            NEntSnap = NEntSnap + 1
                            ReDim Preserve PSnap(NEntSnap)
                            ReDim Preserve IndEntSnap(NEntSnap)
                            ReDim Preserve TipoSnap(NEntSnap)
                            TipoSnap(NEntSnap) = 6
                            PSnap(NEntSnap).x = xe
                            PSnap(NEntSnap).y = ye
                            PSnap(NEntSnap).z = EntCAD(Snap_i).Vertex(Snap_Sub_i).z
                            IndEntSnap(NEntSnap) = Snap_i
                        End If


                    ElseIf (i1 = 1 Or i1 = 11) And (i2 = 9) Then
                        'LINEA/POLI
                        i2 = Snap_Sub_i + 1
                        ' For a line against a type 9 entity, only the second entity's edge wraps,
                        ' while the line uses Vertex(1) to Vertex(2). The height comes from the
                        ' line's Vertex(1).z.
                        If i2 = 4 Then
                            i2 = 1
                        End If

                        intersection(EntCAD(Snap_i).Vertex(Snap_Sub_i).x, EntCAD(Snap_i).Vertex(Snap_Sub_i).y, EntCAD(Snap_i).Vertex(i2).x, EntCAD(Snap_i).Vertex(i2).y, EntCAD(EntCad1).Vertex(1).x, EntCAD(EntCad1).Vertex(1).y, EntCAD(EntCad1).Vertex(2).x, EntCAD(EntCad1).Vertex(2).y, _
                                     xe, ye)
                        If xe = 0 And ye = 0 Then
                            EntCAD(EntCad1).Tipo = i1
                            Snap_i = 0
                        Else
                            EntCAD(EntCad1).Tipo = i1
                            NEntSnap = NEntSnap + 1
                            ReDim Preserve PSnap(NEntSnap)
                            ReDim Preserve IndEntSnap(NEntSnap)
                            ReDim Preserve TipoSnap(NEntSnap)
                            TipoSnap(NEntSnap) = 6
                            PSnap(NEntSnap).x = xe
                            PSnap(NEntSnap).y = ye
                            PSnap(NEntSnap).z = EntCAD(EntCad1).Vertex(1).z
                            IndEntSnap(NEntSnap) = Snap_i
                        End If

                    ElseIf i1 = 9 And (i2 = 1 Or i2 = 11) Then
                        'POLI/LINEA
                        i3 = SubEntCad1 + 1
                        ' With type 9 first and a line second, the first entity's edge end wraps
                        ' through i3. The height comes from the first entity's edge start.
                        If i3 = 4 Then
                            i3 = 1
                        End If
                        intersection(EntCAD(Snap_i).Vertex(1).x, EntCAD(Snap_i).Vertex(1).y, EntCAD(Snap_i).Vertex(2).x, EntCAD(Snap_i).Vertex(2).y, EntCAD(EntCad1).Vertex(SubEntCad1).x, EntCAD(EntCad1).Vertex(SubEntCad1).y, EntCAD(EntCad1).Vertex(i3).x, EntCAD(EntCad1).Vertex(i3).y, _
                                     xe, ye)
                        If xe = 0 And ye = 0 Then
                            EntCAD(EntCad1).Tipo = i1
                            Snap_i = 0
                        Else
                            EntCAD(EntCad1).Tipo = i1
                            NEntSnap = NEntSnap + 1
                            ReDim Preserve PSnap(NEntSnap)
                            ReDim Preserve IndEntSnap(NEntSnap)
                            ReDim Preserve TipoSnap(NEntSnap)
                            TipoSnap(NEntSnap) = 6
                            PSnap(NEntSnap).x = xe
                            PSnap(NEntSnap).y = ye
                            PSnap(NEntSnap).z = EntCAD(EntCad1).Vertex(SubEntCad1).z
                            IndEntSnap(NEntSnap) = Snap_i
                        End If

                    ElseIf (i1 = 8 Or i1 = 13 Or i1 = 15) And (i2 = 9) Then
                        'CORDA/POLI
                        i2 = Snap_Sub_i + 1
                        ' With a segment first and type 9 second, i2 wraps for the type 9 edge. i3
                        ' = SubEntCad1 + 1 is used as it stands, since the first entity is an open
                        ' chain.
                        i3 = SubEntCad1 + 1
                        If i2 = 4 Then
                            i2 = 1
                        End If

                        intersection(EntCAD(Snap_i).Vertex(Snap_Sub_i).x, EntCAD(Snap_i).Vertex(Snap_Sub_i).y, EntCAD(Snap_i).Vertex(i2).x, EntCAD(Snap_i).Vertex(i2).y, EntCAD(EntCad1).Vertex(SubEntCad1).x, EntCAD(EntCad1).Vertex(SubEntCad1).y, EntCAD(EntCad1).Vertex(i3).x, EntCAD(EntCad1).Vertex(i3).y, _
                                     xe, ye)
                        If xe = 0 And ye = 0 Then
                            EntCAD(EntCad1).Tipo = i1
                            Snap_i = 0
                        Else

                            EntCAD(EntCad1).Tipo = i1
                            NEntSnap = NEntSnap + 1
                            ReDim Preserve PSnap(NEntSnap)
                            ReDim Preserve IndEntSnap(NEntSnap)
                            ReDim Preserve TipoSnap(NEntSnap)
                            TipoSnap(NEntSnap) = 6
                            PSnap(NEntSnap).x = xe
                            PSnap(NEntSnap).y = ye
                            PSnap(NEntSnap).z = EntCAD(Snap_i).Vertex(Snap_Sub_i).z
                            IndEntSnap(NEntSnap) = Snap_i

                        End If

                    ElseIf (i1 = 9) And (i2 = 8 Or i2 = 13 Or i2 = 15) Then
                        'POLI/CORDA
                        i2 = Snap_Sub_i + 1
                        ' With type 9 first and a segment second, i3 wraps for the first entity's
                        ' edge. i2 = Snap_Sub_i + 1 is used without wrapping, since the second
                        ' entity is an open chain.
                        i3 = SubEntCad1 + 1
                        If i3 = 4 Then
                            i3 = 1
                        End If

                        intersection(EntCAD(Snap_i).Vertex(Snap_Sub_i).x, EntCAD(Snap_i).Vertex(Snap_Sub_i).y, EntCAD(Snap_i).Vertex(i2).x, EntCAD(Snap_i).Vertex(i2).y, EntCAD(EntCad1).Vertex(SubEntCad1).x, EntCAD(EntCad1).Vertex(SubEntCad1).y, EntCAD(EntCad1).Vertex(i3).x, EntCAD(EntCad1).Vertex(i3).y, _
                                     xe, ye)
                        If xe = 0 And ye = 0 Then
                            EntCAD(EntCad1).Tipo = i1
                            Snap_i = 0
                        Else

                            EntCAD(EntCad1).Tipo = i1
                            NEntSnap = NEntSnap + 1
                            ReDim Preserve PSnap(NEntSnap)
                            ReDim Preserve IndEntSnap(NEntSnap)
                            ReDim Preserve TipoSnap(NEntSnap)
                            TipoSnap(NEntSnap) = 6
                            PSnap(NEntSnap).x = xe
                            PSnap(NEntSnap).y = ye
                            PSnap(NEntSnap).z = EntCAD(Snap_i).Vertex(Snap_Sub_i).z
                            IndEntSnap(NEntSnap) = Snap_i

                        End If
                    ElseIf (i1 = 1 Or i1 = 11) And (i2 = 8 Or i2 = 12 Or i2 = 13 Or i2 = 15) Then
                        'LINEA/CORDA
                        intersection(EntCAD(Snap_i).Vertex(Snap_Sub_i).x, EntCAD(Snap_i).Vertex(Snap_Sub_i).y, EntCAD(Snap_i).Vertex(Snap_Sub_i + 1).x, EntCAD(Snap_i).Vertex(Snap_Sub_i + 1).y, EntCAD(EntCad1).Vertex(1).x, EntCAD(EntCad1).Vertex(1).y, EntCAD(EntCad1).Vertex(2).x, EntCAD(EntCad1).Vertex(2).y, _
                                     xe, ye)
                        ' In both the line/segment and the segment/line pairs, the height comes
                        ' from the first entity's vertex at the start of its edge.
                        If xe = 0 And ye = 0 Then
                            EntCAD(EntCad1).Tipo = i1
                            Snap_i = 0
                        Else
                            EntCAD(EntCad1).Tipo = i1
                            NEntSnap = NEntSnap + 1
                            ReDim Preserve PSnap(NEntSnap)
                            ReDim Preserve IndEntSnap(NEntSnap)
                            ReDim Preserve TipoSnap(NEntSnap)
                            TipoSnap(NEntSnap) = 6
                            PSnap(NEntSnap).x = xe
                            PSnap(NEntSnap).y = ye
                            PSnap(NEntSnap).z = EntCAD(EntCad1).Vertex(1).z
                            IndEntSnap(NEntSnap) = Snap_i
                        End If

                    ElseIf (i1 = 8 Or i1 = 12 Or i1 = 13 Or i1 = 15) And (i2 = 1 Or i2 = 11) Then
                        'CORDA/LINEA
                        intersection(EntCAD(Snap_i).Vertex(1).x, EntCAD(Snap_i).Vertex(1).y, EntCAD(Snap_i).Vertex(2).x, EntCAD(Snap_i).Vertex(2).y, EntCAD(EntCad1).Vertex(SubEntCad1).x, EntCAD(EntCad1).Vertex(SubEntCad1).y, EntCAD(EntCad1).Vertex(SubEntCad1 + 1).x, EntCAD(EntCad1).Vertex(SubEntCad1 + 1).y, _
                                     xe, ye)
                        If xe = 0 And ye = 0 Then
                            EntCAD(EntCad1).Tipo = i1
                            Snap_i = 0
                        Else
                            EntCAD(EntCad1).Tipo = i1
                            NEntSnap = NEntSnap + 1
                            ReDim Preserve PSnap(NEntSnap)
                            ReDim Preserve IndEntSnap(NEntSnap)
                            ReDim Preserve TipoSnap(NEntSnap)
                            TipoSnap(NEntSnap) = 6
                            PSnap(NEntSnap).x = xe
                            PSnap(NEntSnap).y = ye
                            PSnap(NEntSnap).z = EntCAD(EntCad1).Vertex(SubEntCad1).z
                            IndEntSnap(NEntSnap) = Snap_i
                        End If

                    ElseIf (i1 = 8 Or i1 = 12 Or i1 = 13 Or i1 = 15) And (i2 = 3 Or i2 = 4) Then
                        'CORDA/CERCHIO
                        If intersection_line_circle(EntCAD(EntCad1).Vertex(SubEntCad1).x, EntCAD(EntCad1).Vertex(SubEntCad1).y, EntCAD(EntCad1).Vertex(SubEntCad1 + 1).x, EntCAD(EntCad1).Vertex(SubEntCad1 + 1).y, EntCAD(Snap_i).Vertex(1).x, EntCAD(Snap_i).Vertex(1).y, EntCAD(Snap_i).Vertex(2).x, PCAD(2).x, PCAD(2).y, PCAD(3).x, PCAD(3).y) Then
                            ' Segment and circle pairs reuse intersection_line_circle with the
                            ' segment's edge vertices, in either order. The nearer hit wins, as in
                            ' the line cases.
                            d1 = System.Math.Sqrt((PCAD(2).x - PCAD(1).x) ^ 2 + (PCAD(2).y - PCAD(1).y) ^ 2)
                            d2 = System.Math.Sqrt((PCAD(3).x - PCAD(1).x) ^ 2 + (PCAD(3).y - PCAD(1).y) ^ 2)
                            If d1 <= d2 Then
                                xe = PCAD(2).x
                                ye = PCAD(2).y
                            Else
                                xe = PCAD(3).x
                                ye = PCAD(3).y
                            End If
                            EntCAD(EntCad1).Tipo = i1
                            NEntSnap = NEntSnap + 1
                            ReDim Preserve PSnap(NEntSnap)
                            ReDim Preserve IndEntSnap(NEntSnap)
                            ReDim Preserve TipoSnap(NEntSnap)
                            TipoSnap(NEntSnap) = 6
                            PSnap(NEntSnap).x = xe
                            PSnap(NEntSnap).y = ye
                            PSnap(NEntSnap).z = EntCAD(EntCad1).Vertex(SubEntCad1).z
                            IndEntSnap(NEntSnap) = Snap_i
                        Else
                            EntCAD(EntCad1).Tipo = i1
                            Snap_i = 0
                        End If
                    ElseIf (i1 = 3 Or i1 = 4) And (i2 = 8 Or i2 = 12 Or i2 = 13 Or i2 = 15) Then
                        'CERCHIO/CORDA
                        If intersection_line_circle(EntCAD(Snap_i).Vertex(Snap_Sub_i).x, EntCAD(Snap_i).Vertex(Snap_Sub_i).y, EntCAD(Snap_i).Vertex(Snap_Sub_i + 1).x, EntCAD(Snap_i).Vertex(Snap_Sub_i + 1).y, EntCAD(EntCad1).Vertex(1).x, EntCAD(EntCad1).Vertex(1).y, EntCAD(EntCad1).Vertex(2).x, PCAD(2).x, PCAD(2).y, PCAD(3).x, PCAD(3).y) Then
                            d1 = System.Math.Sqrt((PCAD(2).x - PCAD(1).x) ^ 2 + (PCAD(2).y - PCAD(1).y) ^ 2)
                            d2 = System.Math.Sqrt((PCAD(3).x - PCAD(1).x) ^ 2 + (PCAD(3).y - PCAD(1).y) ^ 2)
                            If d1 <= d2 Then
                                xe = PCAD(2).x
                                ye = PCAD(2).y
                            Else
                                xe = PCAD(3).x
                                ye = PCAD(3).y
                            End If
                            EntCAD(EntCad1).Tipo = i1
                            NEntSnap = NEntSnap + 1
                            ReDim Preserve PSnap(NEntSnap)
                            ReDim Preserve IndEntSnap(NEntSnap)
                            ReDim Preserve TipoSnap(NEntSnap)
                            TipoSnap(NEntSnap) = 6
                            PSnap(NEntSnap).x = xe
                            PSnap(NEntSnap).y = ye
                            PSnap(NEntSnap).z = EntCAD(EntCad1).Vertex(1).z
                            IndEntSnap(NEntSnap) = Snap_i
                        Else
                            EntCAD(EntCad1).Tipo = i1
                            Snap_i = 0
                        End If
                    Else
                        ' Type pairs that have no formula here give no candidate. The first
                        ' entity's type is still restored.
                        Snap_i = 0
                        EntCAD(EntCad1).Tipo = i1
                    End If
                Else
                    ' This branch is reached when the second pick found nothing, or found only a
                    ' type 9 entity without an edge.
                    Snap_i = 0
                    EntCAD(EntCad1).Tipo = i1
                End If
            End If
        End If
        'Perpendicolare
        If Osnap(7) Then
            ' Perpendicular mode gets the same type 9 check and pick as the modes above. For lines
            ' and edges, the candidate lies along the segment's direction from its start vertex,
            ' at the cursor's plan distance from that vertex.
            If Snap_i > 0 Then
                If EntCAD(Snap_i).Tipo = 9 And Snap_Sub_i = 0 Then
                    Snap_i = 0
                End If
            End If
            If Snap_i = 0 Then Call SelezioneCAD(xs, ys, Snap_i, Snap_Sub_i, 0)
            If Snap_i > 0 Then
                If EntCAD(Snap_i).Tipo = 9 And Snap_Sub_i = 0 Then
                    Snap_i = 0
                End If
            End If
            If Snap_i > 0 Then
                If EntCAD(Snap_i).Tipo = 1 Or EntCAD(Snap_i).Tipo = 11 Then
                    ' PCAD(2).x is the segment length L, and PCAD(2).y is the cursor's distance r
                    ' from Vertex(1). The point is Vertex(1) + r·(sin teta, cos teta), and its z
                    ' is interpolated by r/L. Example: Vertex(1) (0,0,0), Vertex(2) (10,0,10),
                    ' cursor (3,4): L = 10 and r = 5; with teta = π/2 the point is (5,0) with z =
                    ' 10·5/10 = 5.
                    Dist = EntCAD(Snap_i).Vertex(2).x - EntCAD(Snap_i).Vertex(1).x
                    dist1 = EntCAD(Snap_i).Vertex(2).y - EntCAD(Snap_i).Vertex(1).y
                    PCAD(2).x = System.Math.Sqrt(Dist * Dist + dist1 * dist1)
                    Call Azimut(Dist, dist1, teta)
                    Dist = PCAD(1).x - EntCAD(Snap_i).Vertex(1).x
                    dist1 = PCAD(1).y - EntCAD(Snap_i).Vertex(1).y
                    PCAD(2).y = System.Math.Sqrt(Dist * Dist + dist1 * dist1)
                    NEntSnap = NEntSnap + 1
                    ReDim Preserve PSnap(NEntSnap)
                    ReDim Preserve IndEntSnap(NEntSnap)
                    ReDim Preserve TipoSnap(NEntSnap)
                    TipoSnap(NEntSnap) = 7
                    PSnap(NEntSnap).x = EntCAD(Snap_i).Vertex(1).x + PCAD(2).y * System.Math.Sin(teta)
                    PSnap(NEntSnap).y = EntCAD(Snap_i).Vertex(1).y + PCAD(2).y * System.Math.Cos(teta)
                    ' Segments no longer than var_global.Teta skip the interpolation, so the code
                    ' never divides by a near-zero length; they take the start vertex's height
                    ' instead.
                    If System.Math.Abs(PCAD(2).x) > var_global.Teta Then
                        PSnap(NEntSnap).z = EntCAD(Snap_i).Vertex(1).z + (EntCAD(Snap_i).Vertex(2).z - EntCAD(Snap_i).Vertex(1).z) * PCAD(2).y / PCAD(2).x
                    Else
                        PSnap(NEntSnap).z = EntCAD(Snap_i).Vertex(1).z
                    End If
                    IndEntSnap(NEntSnap) = Snap_i
                ElseIf EntCAD(Snap_i).Tipo = 3 Or EntCAD(Snap_i).Tipo = 4 Then
                    ' For types 3 and 4, the candidate is the point of the circle on the ray from
                    ' the centre toward the cursor. Example: centre (0,0), radius 2, cursor (3,4):
                    ' the direction has length 5, so the point is (1.2,1.6) under the sin/cos
                    ' placement.
                    Dist = PCAD(1).x - EntCAD(Snap_i).Vertex(1).x
                    dist1 = PCAD(1).y - EntCAD(Snap_i).Vertex(1).y
                    Call Azimut(Dist, dist1, teta)
                    NEntSnap = NEntSnap + 1
                    ReDim Preserve PSnap(NEntSnap)
                    ReDim Preserve IndEntSnap(NEntSnap)
                    ReDim Preserve TipoSnap(NEntSnap)
                    TipoSnap(NEntSnap) = 7
                    PSnap(NEntSnap).x = EntCAD(Snap_i).Vertex(1).x + EntCAD(Snap_i).Vertex(2).x * System.Math.Sin(teta)
                    PSnap(NEntSnap).y = EntCAD(Snap_i).Vertex(1).y + EntCAD(Snap_i).Vertex(2).x * System.Math.Cos(teta)
                    PSnap(NEntSnap).z = EntCAD(Snap_i).Vertex(1).z
                    IndEntSnap(NEntSnap) = Snap_i
                ElseIf EntCAD(Snap_i).Tipo = 8 Or EntCAD(Snap_i).Tipo = 7 Or EntCAD(Snap_i).Tipo = 12 Or EntCAD(Snap_i).Tipo = 13 Or EntCAD(Snap_i).Tipo = 15 Then
                    ' Chain types use edge Snap_Sub_i to Snap_Sub_i + 1 with the same
                    ' construction. The type 9 branch below does the same with wraparound from
                    ' vertex 3 to 1.
                    Dist = EntCAD(Snap_i).Vertex(Snap_Sub_i + 1).x - EntCAD(Snap_i).Vertex(Snap_Sub_i).x
                    dist1 = EntCAD(Snap_i).Vertex(Snap_Sub_i + 1).y - EntCAD(Snap_i).Vertex(Snap_Sub_i).y
                    PCAD(2).x = System.Math.Sqrt(Dist * Dist + dist1 * dist1)
                    Call Azimut(Dist, dist1, teta)
                    Dist = PCAD(1).x - EntCAD(Snap_i).Vertex(Snap_Sub_i).x
                    dist1 = PCAD(1).y - EntCAD(Snap_i).Vertex(Snap_Sub_i).y
                    PCAD(2).y = System.Math.Sqrt(Dist * Dist + dist1 * dist1)
                    NEntSnap = NEntSnap + 1
                    ReDim Preserve PSnap(NEntSnap)
                    ReDim Preserve IndEntSnap(NEntSnap)
                    ReDim Preserve TipoSnap(NEntSnap)
                    TipoSnap(NEntSnap) = 7
                    PSnap(NEntSnap).x = EntCAD(Snap_i).Vertex(Snap_Sub_i).x + PCAD(2).y * System.Math.Sin(teta)
                    PSnap(NEntSnap).y = EntCAD(Snap_i).Vertex(Snap_Sub_i).y + PCAD(2).y * System.Math.Cos(teta)
                    If System.Math.Abs(PCAD(2).x) > var_global.Teta Then
                        PSnap(NEntSnap).z = EntCAD(Snap_i).Vertex(Snap_Sub_i).z + (EntCAD(Snap_i).Vertex(Snap_Sub_i + 1).z - EntCAD(Snap_i).Vertex(Snap_Sub_i).z) * PCAD(2).y / PCAD(2).x
                    Else
                        PSnap(NEntSnap).z = EntCAD(Snap_i).Vertex(Snap_Sub_i).z
                    End If
                    IndEntSnap(NEntSnap) = Snap_i
                ElseIf EntCAD(Snap_i).Tipo = 9 Then
                    i4 = Snap_Sub_i + 1
                    If i4 = 4 Then
                        i4 = 1
                    End If
                    Dist = EntCAD(Snap_i).Vertex(i4).x - EntCAD(Snap_i).Vertex(Snap_Sub_i).x
                    dist1 = EntCAD(Snap_i).Vertex(i4).y - EntCAD(Snap_i).Vertex(Snap_Sub_i).y
                    PCAD(2).x = System.Math.Sqrt(Dist * Dist + dist1 * dist1)
                    Call Azimut(Dist, dist1, teta)
                    Dist = PCAD(1).x - EntCAD(Snap_i).Vertex(Snap_Sub_i).x
                    dist1 = PCAD(1).y - EntCAD(Snap_i).Vertex(Snap_Sub_i).y
                    PCAD(2).y = System.Math.Sqrt(Dist * Dist + dist1 * dist1)
                    NEntSnap = NEntSnap + 1
                    ReDim Preserve PSnap(NEntSnap)
                    ReDim Preserve IndEntSnap(NEntSnap)
                    ReDim Preserve TipoSnap(NEntSnap)
                    TipoSnap(NEntSnap) = 7
                    PSnap(NEntSnap).x = EntCAD(Snap_i).Vertex(Snap_Sub_i).x + PCAD(2).y * System.Math.Sin(teta)
                    PSnap(NEntSnap).y = EntCAD(Snap_i).Vertex(Snap_Sub_i).y + PCAD(2).y * System.Math.Cos(teta)
                    If System.Math.Abs(PCAD(2).x) > var_global.Teta Then
                        PSnap(NEntSnap).z = EntCAD(Snap_i).Vertex(Snap_Sub_i).z + (EntCAD(Snap_i).Vertex(i4).z - EntCAD(Snap_i).Vertex(Snap_Sub_i).z) * PCAD(2).y / PCAD(2).x
                    Else
                        PSnap(NEntSnap).z = EntCAD(Snap_i).Vertex(Snap_Sub_i).z
                    End If
                    IndEntSnap(NEntSnap) = Snap_i
                End If
            End If
        End If
        'Estensione
        If Osnap(8) Then
            ' Modes 8 to 12 run only while OsnapAttivo() is true. In modes 8, 9 and 10 a false
            ' result also clears Snap_i, xe and ye, so any later mode has to pick again.
            If OsnapAttivo() Then
                If Snap_i > 0 Then
                    If EntCAD(Snap_i).Tipo = 9 And Snap_Sub_i = 0 Then
                        Snap_i = 0
                    End If
                End If
                If Snap_i = 0 Then Call SelezioneCAD(xs, ys, Snap_i, Snap_Sub_i, 0)
                If Snap_i > 0 Then
                    If EntCAD(Snap_i).Tipo = 9 And Snap_Sub_i = 0 Then
                        Snap_i = 0
                    End If
                End If
                If Snap_i > 0 Then
                    If EntCAD(Snap_i).Tipo = 1 Or EntCAD(Snap_i).Tipo = 11 Then
                        ' Extension projects the previous click, P1Click, onto the line through
                        ' the picked segment and uses the result as the candidate. The candidate's
                        ' z is P1Click.z, not a height taken from the entity.
                        Call ProiectionPointOnLine(EntCAD(Snap_i).Vertex(1).x, EntCAD(Snap_i).Vertex(1).y, EntCAD(Snap_i).Vertex(2).x, EntCAD(Snap_i).Vertex(2).y, P1Click.x, P1Click.y, xe, ye)
                        NEntSnap = NEntSnap + 1
                        ReDim Preserve PSnap(NEntSnap)
                        ReDim Preserve IndEntSnap(NEntSnap)
                        ReDim Preserve TipoSnap(NEntSnap)
                        TipoSnap(NEntSnap) = 8
                        PSnap(NEntSnap).x = xe
                        PSnap(NEntSnap).y = ye
                        PSnap(NEntSnap).z = P1Click.z
                        IndEntSnap(NEntSnap) = Snap_i
                    ElseIf EntCAD(Snap_i).Tipo = 8 Or EntCAD(Snap_i).Tipo = 7 Or EntCAD(Snap_i).Tipo = 12 Or EntCAD(Snap_i).Tipo = 13 Or EntCAD(Snap_i).Tipo = 15 Then
                        Call ProiectionPointOnLine(EntCAD(Snap_i).Vertex(Snap_Sub_i).x, EntCAD(Snap_i).Vertex(Snap_Sub_i).y, EntCAD(Snap_i).Vertex(Snap_Sub_i + 1).x, EntCAD(Snap_i).Vertex(Snap_Sub_i + 1).y, P1Click.x, P1Click.y, xe, ye)
                        NEntSnap = NEntSnap + 1
                        ReDim Preserve PSnap(NEntSnap)
                        ReDim Preserve IndEntSnap(NEntSnap)
                        ReDim Preserve TipoSnap(NEntSnap)
                        TipoSnap(NEntSnap) = 8
                        PSnap(NEntSnap).x = xe
                        PSnap(NEntSnap).y = ye
                        PSnap(NEntSnap).z = P1Click.z
                        IndEntSnap(NEntSnap) = Snap_i
                    ElseIf EntCAD(Snap_i).Tipo = 9 Then
                        i4 = Snap_Sub_i + 1
                        If i4 = 4 Then
                            i4 = 1
                        End If
                        Call ProiectionPointOnLine(EntCAD(Snap_i).Vertex(Snap_Sub_i).x, EntCAD(Snap_i).Vertex(Snap_Sub_i).y, EntCAD(Snap_i).Vertex(i4).x, EntCAD(Snap_i).Vertex(i4).y, P1Click.x, P1Click.y, xe, ye)
                        NEntSnap = NEntSnap + 1
                        ReDim Preserve PSnap(NEntSnap)
                        ReDim Preserve IndEntSnap(NEntSnap)
                        ReDim Preserve TipoSnap(NEntSnap)
                        TipoSnap(NEntSnap) = 8
                        PSnap(NEntSnap).x = xe
                        PSnap(NEntSnap).y = ye
                        PSnap(NEntSnap).z = P1Click.z
                        IndEntSnap(NEntSnap) = Snap_i
                    End If
                End If
            Else
                xe = 0 : ye = 0 : Snap_i = 0
            End If
        End If
        'tangente
        If Osnap(9) Then
            If OsnapAttivo() Then
                If Snap_i = 0 Then Call SelezioneCAD(xs, ys, Snap_i, Snap_Sub_i, 0)
                If Snap_i > 0 Then
                    If EntCAD(Snap_i).Tipo = 3 Or EntCAD(Snap_i).Tipo = 4 Then
                        ' Tangent mode works from P1Click to the circle. d is the distance from
                        ' P1Click to the centre, and t = √(d² − r²) is the tangent length, so only
                        ' a P1Click outside the circle yields points. The two tangent points lie
                        ' at distance t from P1Click, at azimuths teta ± atan(r/t). Example:
                        ' P1Click (0,0), centre (0,10), r = 6: d = 10, t = 8, atan(0.75) ≈ 0.6435,
                        ' which gives (−4.8,6.4) and (4.8,6.4), each 6 from the centre.
                        Dist = EntCAD(Snap_i).Vertex(1).x - P1Click.x
                        dist1 = EntCAD(Snap_i).Vertex(1).y - P1Click.y
                        Call Azimut(Dist, dist1, teta)
                        PCAD(2).x = System.Math.Sqrt(Dist * Dist + dist1 * dist1)
                        PCAD(2).y = (PCAD(2).x ^ 2 - EntCAD(Snap_i).Vertex(2).x ^ 2)
                        If PCAD(2).y > 0 Then
                            PCAD(2).y = System.Math.Sqrt(PCAD(2).y)
                            PCAD(3).x = P1Click.x + PCAD(2).y * System.Math.Sin(teta - System.Math.Atan(EntCAD(Snap_i).Vertex(2).x / PCAD(2).y))
                            PCAD(3).y = P1Click.y + PCAD(2).y * System.Math.Cos(teta - System.Math.Atan(EntCAD(Snap_i).Vertex(2).x / PCAD(2).y))
                            PCAD(4).x = P1Click.x + PCAD(2).y * System.Math.Sin(teta + System.Math.Atan(EntCAD(Snap_i).Vertex(2).x / PCAD(2).y))
                            PCAD(4).y = P1Click.y + PCAD(2).y * System.Math.Cos(teta + System.Math.Atan(EntCAD(Snap_i).Vertex(2).x / PCAD(2).y))
                            'seleziona l'intersezione piu' vicina al punto di incrocio
                            Dist = System.Math.Sqrt((PCAD(3).x - PCAD(1).x) ^ 2 + (PCAD(3).y - PCAD(1).y) ^ 2)
                            dist1 = System.Math.Sqrt((PCAD(4).x - PCAD(1).x) ^ 2 + (PCAD(4).y - PCAD(1).y) ^ 2)
                            ' The tangent point nearer the cursor wins; on equal distances,
                            ' PCAD(3) is taken.
                            If Dist <= dist1 Then
                                xe = PCAD(3).x : ye = PCAD(3).y
                            Else
                                xe = PCAD(4).x : ye = PCAD(4).y
                            End If
                            NEntSnap = NEntSnap + 1
                            ReDim Preserve PSnap(NEntSnap)
                            ReDim Preserve IndEntSnap(NEntSnap)
                            ReDim Preserve TipoSnap(NEntSnap)
                            TipoSnap(NEntSnap) = 9
                            PSnap(NEntSnap).x = xe
                            PSnap(NEntSnap).y = ye
                            PSnap(NEntSnap).z = EntCAD(Snap_i).Vertex(1).z
                            IndEntSnap(NEntSnap) = Snap_i
                        End If
                    End If
                End If
            Else
                xe = 0 : ye = 0 : Snap_i = 0
            End If
        End If
        'Parallela
        If Osnap(10) Then
            If OsnapAttivo() Then
                If Snap_i = 0 Then Call SelezioneCAD(xs, ys, Snap_i, Snap_Sub_i, 0)
                If Snap_i > 0 Then
                    Select Case EntCAD(Snap_i).Tipo
                        Case 9, 10, 14
                            'Non Abilita la costruzione poligoni parallela
                        Case 1, 11
                            ' PCAD(4) is the segment end nearer the cursor (the second end on a
                            ' tie), and PCAD(5) is the projection of P1Click onto the line. The
                            ' candidate is P1Click shifted by PCAD(4) − PCAD(5), so the step from
                            ' P1Click to the candidate runs parallel to the segment. Example:
                            ' segment (0,0)–(10,0), P1Click (3,2), cursor near (10,0): the foot is
                            ' (3,0) and the candidate is (10,2).
                            PCAD(2).x = System.Math.Sqrt((PCAD(1).x - EntCAD(Snap_i).Vertex(1).x) ^ 2 + (PCAD(1).y - EntCAD(Snap_i).Vertex(1).y) ^ 2)
                            PCAD(3).x = System.Math.Sqrt((PCAD(1).x - EntCAD(Snap_i).Vertex(2).x) ^ 2 + (PCAD(1).y - EntCAD(Snap_i).Vertex(2).y) ^ 2)
                            If PCAD(2).x >= PCAD(3).x Then
                                PCAD(4).x = EntCAD(Snap_i).Vertex(2).x
                                PCAD(4).y = EntCAD(Snap_i).Vertex(2).y
                            Else
                                PCAD(4).x = EntCAD(Snap_i).Vertex(1).x
                                PCAD(4).y = EntCAD(Snap_i).Vertex(1).y
                            End If
                            ProiectionPointOnLine(EntCAD(Snap_i).Vertex(1).x, EntCAD(Snap_i).Vertex(1).y, EntCAD(Snap_i).Vertex(2).x, EntCAD(Snap_i).Vertex(2).y, P1Click.x, P1Click.y, PCAD(5).x, PCAD(5).y)
                            NEntSnap = NEntSnap + 1
                            ReDim Preserve PSnap(NEntSnap)
                            ReDim Preserve IndEntSnap(NEntSnap)
                            ReDim Preserve TipoSnap(NEntSnap)
                            TipoSnap(NEntSnap) = 10 'parallelo
                            PSnap(NEntSnap).x = P1Click.x - PCAD(5).x + PCAD(4).x
                            PSnap(NEntSnap).y = P1Click.y - PCAD(5).y + PCAD(4).y
                            PSnap(NEntSnap).z = P1Click.z
                            IndEntSnap(NEntSnap) = Snap_i
                        Case 7, 8, 12, 13, 15
                            ' Chain types do the same using the edge under the cursor, Snap_Sub_i
                            ' to Snap_Sub_i + 1.
                            PCAD(2).x = System.Math.Sqrt((PCAD(1).x - EntCAD(Snap_i).Vertex(Snap_Sub_i).x) ^ 2 + (PCAD(1).y - EntCAD(Snap_i).Vertex(Snap_Sub_i).y) ^ 2)
                            PCAD(3).x = System.Math.Sqrt((PCAD(1).x - EntCAD(Snap_i).Vertex(Snap_Sub_i + 1).x) ^ 2 + (PCAD(1).y - EntCAD(Snap_i).Vertex(Snap_Sub_i + 1).y) ^ 2)
                            If PCAD(2).x >= PCAD(3).x Then
                                PCAD(4).x = EntCAD(Snap_i).Vertex(Snap_Sub_i + 1).x
                                PCAD(4).y = EntCAD(Snap_i).Vertex(Snap_Sub_i + 1).y
                            Else
                                PCAD(4).x = EntCAD(Snap_i).Vertex(Snap_Sub_i).x
                                PCAD(4).y = EntCAD(Snap_i).Vertex(Snap_Sub_i).y
                            End If
                            ProiectionPointOnLine(EntCAD(Snap_i).Vertex(Snap_Sub_i).x, EntCAD(Snap_i).Vertex(Snap_Sub_i).y, EntCAD(Snap_i).Vertex(Snap_Sub_i + 1).x, EntCAD(Snap_i).Vertex(Snap_Sub_i + 1).y, P1Click.x, P1Click.y, PCAD(5).x, PCAD(5).y)
                            NEntSnap = NEntSnap + 1
                            ReDim Preserve PSnap(NEntSnap)
                            ReDim Preserve IndEntSnap(NEntSnap)
                            ReDim Preserve TipoSnap(NEntSnap)
                            TipoSnap(NEntSnap) = 10 'parallelo
                            PSnap(NEntSnap).x = P1Click.x - PCAD(5).x + PCAD(4).x
                            PSnap(NEntSnap).y = P1Click.y - PCAD(5).y + PCAD(4).y
                            PSnap(NEntSnap).z = P1Click.z
                            IndEntSnap(NEntSnap) = Snap_i
                    End Select
                End If
            Else
                xe = 0 : ye = 0 : Snap_i = 0
            End If

        End If
        'intersezione vista
        If Osnap(11) Then
            If OsnapAttivo() Then
                If Snap_i = 0 Then Call SelezioneCAD(xs, ys, Snap_i, Snap_Sub_i, 0)
                If Snap_i > 0 Then
                    Select Case EntCAD(Snap_i).Tipo
                        Case 9, 10, 12, 14
                            'Non Abilita la costruzione poligoni
                        Case 1, 11
                            ' The picked segment is intersected with the line from P1Click to the
                            ' cursor, and the result goes into PCAD(2). A result of (0,0) there
                            ' means no crossing, and Exit Select skips the candidate. The
                            ' candidate's z is taken from P1Click.
                            intersection(EntCAD(Snap_i).Vertex(1).x, EntCAD(Snap_i).Vertex(1).y, EntCAD(Snap_i).Vertex(2).x, EntCAD(Snap_i).Vertex(2).y, P1Click.x, P1Click.y, PCAD(1).x, PCAD(1).y, PCAD(2).x, PCAD(2).y)
                            If PCAD(2).x = 0 And PCAD(2).y = 0 Then Exit Select
                            NEntSnap = NEntSnap + 1
                            ReDim Preserve PSnap(NEntSnap)
                            ReDim Preserve IndEntSnap(NEntSnap)
                            ReDim Preserve TipoSnap(NEntSnap)
                            TipoSnap(NEntSnap) = 11 'interseva
                            PSnap(NEntSnap).x = PCAD(2).x
                            PSnap(NEntSnap).y = PCAD(2).y
                            PSnap(NEntSnap).z = P1Click.z
                            IndEntSnap(NEntSnap) = Snap_i
                        Case 7, 8, 13, 15
                            intersection(EntCAD(Snap_i).Vertex(Snap_Sub_i).x, EntCAD(Snap_i).Vertex(Snap_Sub_i).y, EntCAD(Snap_i).Vertex(Snap_Sub_i + 1).x, EntCAD(Snap_i).Vertex(Snap_Sub_i + 1).y, P1Click.x, P1Click.y, PCAD(1).x, PCAD(1).y, PCAD(2).x, PCAD(2).y)
                            If PCAD(2).x = 0 And PCAD(2).y = 0 Then Exit Select
                            NEntSnap = NEntSnap + 1
                            ReDim Preserve PSnap(NEntSnap)
                            ReDim Preserve IndEntSnap(NEntSnap)
                            ReDim Preserve TipoSnap(NEntSnap)
                            TipoSnap(NEntSnap) = 11 'interseva
                            PSnap(NEntSnap).x = PCAD(2).x
                            PSnap(NEntSnap).y = PCAD(2).y
                            PSnap(NEntSnap).z = P1Click.z
                            IndEntSnap(NEntSnap) = Snap_i
                    End Select
                End If
            End If
        End If
        If Osnap(12) Then
            If OsnapAttivo() Then
                If Snap_i = 0 Then Call SelezioneCAD(xs, ys, Snap_i, Snap_Sub_i, 0)
                If Snap_i > 0 Then
                    ' For type 9 entities, Piano3Pti turns the three vertices into d1, d2 and d3,
                    ' which ProiectionPointOnPlane takes together with P1Click. The projected
                    ' point is written straight into the new PSnap slot, which is why the lists
                    ' are grown before that call.
                    If EntCAD(Snap_i).Tipo = 9 Then
                        Piano3Pti(EntCAD(Snap_i).Vertex(1), EntCAD(Snap_i).Vertex(2), EntCAD(Snap_i).Vertex(3), d1, d2, d3)
                        NEntSnap = NEntSnap + 1
                        ReDim Preserve PSnap(NEntSnap)
                        ReDim Preserve IndEntSnap(NEntSnap)
                        ReDim Preserve TipoSnap(NEntSnap)
                        TipoSnap(NEntSnap) = 12
                        IndEntSnap(NEntSnap) = Snap_i
                        ProiectionPointOnPlane(d1, d2, d3, P1Click.x, P1Click.y, P1Click.z, PSnap(NEntSnap).x, PSnap(NEntSnap).y, PSnap(NEntSnap).z)
                    End If
                End If
            End If
        End If
        ' Grid mode adds every node on the ParamPassoX/ParamPassoY grid that SiPuntoSel accepts
        ' near the screen position. Nodes get z 0 and index 0. The bounds are Min and Max snapped
        ' to whole steps with CInt, which rounds to the nearest integer with halves going to even.
        ' Example: ParamMinX 12, ParamMaxX 38, step 5: CInt(2.4) = 2 and CInt(7.6) = 8, so x runs
        ' from 10 to 40.
        If Osnap(13) And var_global.ParamOnOff Then
            If var_global.Parametratura = 4 Or var_global.Parametratura = 5 Then
                ' Parametratura 4 or 5 widens the range by one step on each side, so in the
                ' example x runs from 5 to 45.
                For d1 = (CInt(var_global.ParamMinX / var_global.ParamPassoX) - 1) * var_global.ParamPassoX To (CInt(var_global.ParamMaxX / var_global.ParamPassoX) + 1) * var_global.ParamPassoX Step var_global.ParamPassoX
                    For d2 = (CInt(var_global.ParamMinY / var_global.ParamPassoY) - 1) * var_global.ParamPassoY To (CInt(var_global.ParamMaxY / var_global.ParamPassoY) + 1) * var_global.ParamPassoY Step var_global.ParamPassoY
                        If SiPuntoSel(d1, d2, xs, ys) Then
                            NEntSnap = NEntSnap + 1
                            ReDim Preserve PSnap(NEntSnap)
                            ReDim Preserve IndEntSnap(NEntSnap)
                            ReDim Preserve TipoSnap(NEntSnap)
                            TipoSnap(NEntSnap) = 13
                            PSnap(NEntSnap).x = d1
                            PSnap(NEntSnap).y = d2
                            PSnap(NEntSnap).z = 0
                            IndEntSnap(NEntSnap) = 0
                        End If
                    Next d2
                Next d1
            Else
                ' Other Parametratura values use the bounds rounded to whole steps, without the
                ' extra step on each side.
                For d1 = CInt(var_global.ParamMinX / var_global.ParamPassoX) * var_global.ParamPassoX To CInt(var_global.ParamMaxX / var_global.ParamPassoX) * var_global.ParamPassoX Step var_global.ParamPassoX
                    For d2 = CInt(var_global.ParamMinY / var_global.ParamPassoY) * var_global.ParamPassoY To CInt(var_global.ParamMaxY / var_global.ParamPassoY) * var_global.ParamPassoY Step var_global.ParamPassoY
                        If SiPuntoSel(d1, d2, xs, ys) Then
                            NEntSnap = NEntSnap + 1
                            ReDim Preserve PSnap(NEntSnap)
                            ReDim Preserve IndEntSnap(NEntSnap)
                            ReDim Preserve TipoSnap(NEntSnap)
                            TipoSnap(NEntSnap) = 13
                            PSnap(NEntSnap).x = d1
                            PSnap(NEntSnap).y = d2
                            PSnap(NEntSnap).z = 0
                            IndEntSnap(NEntSnap) = 0
                        End If
                    Next d2
                Next d1
            End If
        End If
        'Nuvola
        If Osnap(14) And SnapNuvola Then
            ' Clouds are scanned from index 1 up to the array's upper bound, and slot 0 is not
            ' read. Only clouds that are loaded and on a visible layer are tested.
            i1 = Nuvole.GetUpperBound(0)
            For i = 1 To i1
                If Cad_Layers.LayerByIndex(Nuvole(i).Layer).visibile And Nuvole(i).Caricata Then
                    ' NumP is the number of points in the cloud, and Pos is read from 1 to NumP.
                    N = Nuvole(i).NumP
                    For P = 1 To N
                        If SiPuntoSel(Nuvole(i).Pos(P).x, Nuvole(i).Pos(P).y, xs, ys) Then
                            ' A cloud point counts only when no other mode produced a candidate.
                            ' The first point SiPuntoSel accepts wins outright: it is returned,
                            ' the snap symbol is drawn, and the method exits at once, skipping the
                            ' nearest-candidate step and the list release below. Snap_i then holds
                            ' the point's index within its cloud, not the cloud's number.
                            If NEntSnap = 0 Then
                                CSnap.x = Nuvole(i).Pos(P).x
                                CSnap.y = Nuvole(i).Pos(P).y
                                CSnap.z = Nuvole(i).Pos(P).z
                                Snap_i = P
                                ValTipoSnap = 14
                                Call DisegnaSimboloSnap(13, CSnap.x, CSnap.y, BufferGraphicPianta)
                                Exit Sub
                            End If
                        End If
                    Next P
                End If
            Next i
        End If
        ' TipoSnap values 1 to 13 match the Osnap mode that produced each candidate, so
        ' ValTipoSnap tells the caller which mode won. With no candidate, CSnap is unchanged,
        ' while Snap_i keeps whatever the modes left in it.
        If NEntSnap = 0 Then
            ValTipoSnap = 0
        ElseIf NEntSnap = 1 Then
            CSnap = PSnap(NEntSnap)
            Snap_i = IndEntSnap(NEntSnap)
            ValTipoSnap = TipoSnap(NEntSnap)
        ElseIf NEntSnap > 1 Then
            ' With several candidates, the one with the smallest plan (x,y) distance from the
            ' cursor wins, and z plays no part. Strict < keeps the earliest candidate on a tie, so
            ' lower mode numbers take precedence. Example: a node and a midpoint both 0.4 away
            ' give the node.
            CSnap = PSnap(1)
            Snap_i = IndEntSnap(1)
            ValTipoSnap = TipoSnap(1)
            Dist = PCAD(1).x - PSnap(1).x
            dist1 = PCAD(1).y - PSnap(1).y
            dist2 = System.Math.Sqrt(Dist * Dist + dist1 * dist1)
            For i = 2 To NEntSnap
                Dist = PCAD(1).x - PSnap(i).x
                dist1 = PCAD(1).y - PSnap(i).y
                d1 = System.Math.Sqrt(Dist * Dist + dist1 * dist1)
                If d1 < dist2 Then
                    CSnap = PSnap(i)
                    Snap_i = IndEntSnap(i)
                    ValTipoSnap = TipoSnap(i)
                    dist2 = d1
                End If
            Next i
        End If
        ' The three candidate lists are released once the result has been copied out.
        PSnap = Nothing
        IndEntSnap = Nothing
        TipoSnap = Nothing
    End Sub
    End Class

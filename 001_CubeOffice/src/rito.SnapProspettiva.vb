' Finds the object-snap point closest to the cursor in the 3D view. For each mode switched on in
' Osnap, the routine takes an entity under the cursor from SelezioneCAD3D, or a topographic point
' from RicercaPuntiTopo3D. From that source's vertices it builds one 3D candidate and appends it,
' with its source index and mode number, to three parallel arrays. Modes share the picked entity
' through Snap_i and Snap_Sub_i, so a later mode reuses what an earlier one found. Several modes
' also build on P1Click, the previously picked point. At the end each candidate is projected back
' to the view, and the one nearest the cursor wins.
Imports CubeDoc.Types
Imports Microsoft.VisualBasic.FileIO
Imports CubeDoc
Imports CubeOffice.Ribbons
Imports CubeOffice.Ribbons.Rito
Imports ArchPunti
Imports CaratteristichePuntiGPS
Imports CubeOffice.libreria
Imports CubeOffice.ModuleFunzioniTrasformandoTag
Imports CubeOffice.SignTipology
Imports CubeOffice.Map
Imports System.Data.SQLite
Imports CubeOffice.ApplicationDatabase
Imports CubeOffice.Util

Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm

       ''' <summary>
       ''' Snap_i and Snap_Sub_i are read and written: a positive Snap_i on entry is treated as the
       ''' entity already under the cursor, so no new search is made while it stays positive. When a
       ''' candidate is chosen, Snap_i returns its source index (a topographic point index if mode 2
       ''' wins, an entity index otherwise), CSnap its 3D coordinates and ValTipoSnap the number of
       ''' the Osnap mode that produced it. When no candidate is produced, ValTipoSnap is 0 and
       ''' CSnap is left as the caller passed it.
       ''' </summary>
       Private Sub CoordByOsnap3D(ByRef Snap_i As Integer, ByRef Snap_Sub_i As Integer, ByRef CSnap As co3d, ByRef ValTipoSnap As Short, ByVal SnapNuvola As Boolean, ByVal CurPos As Point)

        ' PtiTopo and EntDisPianta are the collections every mode reads; the entity at Snap_i is
        ' looked up afresh in each block because Snap_i may change between blocks.
        Dim doc As CubeDoc.CubeDocument = getActiveDocument()
        doc.GetLayers()
        Dim PtiTopo As CubePuntiTopo = doc.GetPuntiTopo
        Dim EntDisPianta As CubeEntDisPianta = doc.GetEntDisPianta

        Dim Tmp2 As Double, Tmp1 As Double

        ' k1 only receives the last output of From2Dto3D in the perpendicular mode, while k1, k2
        ' and k3 hold the plane coefficients from Piano3Pti in mode 12.
        Dim k1 As Double, k2 As Double, k3 As Double, k4 As Double


        Dim xp As Double
        Dim yp As Double
        Dim zp As Double
        Dim ang1 As Double, ang2 As Double

        Dim cont As Short
        Dim cmin As Integer

        Dim pto1 As Integer
        Dim pto As Integer
        Dim TipoSnap2 As Short

        Dim Pto1D As Short
        Dim TipoSnap As Short

        Dim pto2 As Integer

        ' Slot 1 keeps the cursor position in view coordinates for the whole routine and is the
        ' reference for every "nearest" test; slots 2 to 10 are scratch space that each mode
        ' overwrites freely, so no value in them survives from one mode to the next.
        Dim CoordSnapTmp(0 To 10) As co2d

        Dim Sena1 As Double, Cosa1 As Double, Sena2 As Double, Cosa2 As Double


    ' The view angles are converted as gradians (400 per turn): an AngOriz of 100 gives PI/2, so
    ' Sena1 = 1 and Cosa1 = 0. These four values are passed unchanged to every
    ' From3Dto2DX/From3Dto2DY and From2Dto3D call below, so they must be computed before any mode
    ' runs.
    Sena1 = Math.Sin(AngOriz * Math.PI / 200)
    Cosa1 = Math.Cos(AngOriz * Math.PI / 200)

    Sena2 = Math.Sin(AngVert * Math.PI / 200)
    Cosa2 = Math.Cos(AngVert * Math.PI / 200)
    
    ' The cursor is turned from screen pixels into the same 2D view coordinates that From3Dto2DX
    ' and From3Dto2DY return, so the distances measured against slot 1 compare like with like.
    CoordSnapTmp(1).x = ScreenToRealX3D(CurPos.X)
    CoordSnapTmp(1).y = ScreenToRealY3D(CurPos.Y)

    ' cbis counts the candidates found so far; the arrays are indexed from 1 to cbis and element 0
    ' is never filled, which is why each block increments cbis before growing the arrays.
    Dim cbis As Short
    cbis = 0

    'inizializzazione
    Dim TCSIntersection(cbis) As co3d
    ' The three arrays stay the same length: a candidate's point, its source index and its mode
    ' number always share one index, and every block below grows all three with ReDim Preserve
    ' before writing.
    Dim PtoIntersection(cbis) As Integer
    Dim TipoSnapIntersection(cbis) As Short

    ' Reset first so that the result reads 0 when no block adds a candidate.
    ValTipoSnap = 0

    '1) estremi
    If Osnap(1) Then 'vertice
        ' An entity of Tipo 9 reached with sub-index 0 has no edge to work on, so it is dropped
        ' and a fresh search is made at the cursor instead.
        If Snap_i > 0 Then
            If EntDisPianta.EntDisPiantaByIndex(Snap_i).Tipo = 9 And Snap_Sub_i = 0 Then 'trattino
                Snap_i = 0
            End If
        End If
        ' The search runs only when no entity is known yet; an entity found here stays in Snap_i
        ' and is reused by the later modes.
        If Snap_i = 0 Then
            'cerco il trattino o l'arco sulla posizione di curpos
            'Snap_Sub_i 0 -> Cerca solo le entità senza verteci
            SelezioneCAD3D(CurPos.X, CurPos.Y, Snap_i, Snap_Sub_i, 0)
        End If
        ' The same Tipo 9 test is repeated because the search itself may return such an entity
        ' with sub-index 0.
        If Snap_i > 0 Then
            If EntDisPianta.EntDisPiantaByIndex(Snap_i).Tipo = 9 And Snap_Sub_i = 0 Then 'trattino
                Snap_i = 0
            End If
        End If
        If Snap_i > 0 Then
            With EntDisPianta.EntDisPiantaByIndex(Snap_i)

                ' Vertex snap: for each kind of entity, the two ends of the relevant piece are
                ' projected to the view, and the end nearer the cursor becomes the candidate with
                ' mode number 1.
                Select Case .Tipo
                    Case 1, 11 'segmento
                        ' Slot 2.x and slot 3.x hold the on-screen distances from the cursor to
                        ' vertex 1 and vertex 2; each vertex is first made relative to
                        ' OrigineVista3D, as From3Dto2DX and From3Dto2DY expect.
                        CoordSnapTmp(2).x = Math.Sqrt((CoordSnapTmp(1).x - From3Dto2DX(DistPtoVis, Sena1, Sena2, Cosa1, Cosa2, .Vertex(1).x - OrigineVista3D.x, .Vertex(1).y - OrigineVista3D.y, .Vertex(1).z - OrigineVista3D.z)) ^ 2 + (CoordSnapTmp(1).y - From3Dto2DY(DistPtoVis, Sena1, Sena2, Cosa1, Cosa2, .Vertex(1).x - OrigineVista3D.x, .Vertex(1).y - OrigineVista3D.y, .Vertex(1).z - OrigineVista3D.z)) ^ 2)
                        CoordSnapTmp(3).x = Math.Sqrt((CoordSnapTmp(1).x - From3Dto2DX(DistPtoVis, Sena1, Sena2, Cosa1, Cosa2, .Vertex(2).x - OrigineVista3D.x, .Vertex(2).y - OrigineVista3D.y, .Vertex(2).z - OrigineVista3D.z)) ^ 2 + (CoordSnapTmp(1).y - From3Dto2DY(DistPtoVis, Sena1, Sena2, Cosa1, Cosa2, .Vertex(2).x - OrigineVista3D.x, .Vertex(2).y - OrigineVista3D.y, .Vertex(2).z - OrigineVista3D.z)) ^ 2)

                        ' When vertex 1 is at least as far as vertex 2, vertex 2 is taken, so an
                        ' exact tie goes to vertex 2.
                        If CoordSnapTmp(2).x >= CoordSnapTmp(3).x Then
                            'vertice 2
                            cbis = cbis + 1
                            ReDim Preserve TCSIntersection(cbis)
                            ReDim Preserve PtoIntersection(cbis)
                            ReDim Preserve TipoSnapIntersection(cbis)
                            TipoSnapIntersection(cbis) = 1
                            TCSIntersection(cbis) = .Vertex(2)
                            PtoIntersection(cbis) = Snap_i
                        Else
                            cbis = cbis + 1
                            ReDim Preserve TCSIntersection(cbis)
                            ReDim Preserve PtoIntersection(cbis)
                            ReDim Preserve TipoSnapIntersection(cbis)
                            TipoSnapIntersection(cbis) = 1
                            'vertice 1
                            TCSIntersection(cbis) = .Vertex(1)
                            PtoIntersection(cbis) = Snap_i
                        End If

                    ' For this Tipo, Vertex(1) is a centre and Vertex(2) carries a length in x and
                    ' two angles in y and z. The ends lie at that length along angle y + PI/2 and
                    ' angle y + z + PI/2, at the centre's height. Sin goes to x and Cos to y, so
                    ' angle 0 points along +y and PI/2 along +x.
                    Case 4 'vettore
                        CoordSnapTmp(2).x = From3Dto2DX(DistPtoVis, Sena1, Sena2, Cosa1, Cosa2, .Vertex(1).x + .Vertex(2).x * Math.Sin(.Vertex(2).y + Math.PI / 2) - OrigineVista3D.x, .Vertex(1).y + .Vertex(2).x * Math.Cos(.Vertex(2).y + Math.PI / 2) - OrigineVista3D.y, .Vertex(1).z - OrigineVista3D.z)
                        CoordSnapTmp(2).y = From3Dto2DY(DistPtoVis, Sena1, Sena2, Cosa1, Cosa2, .Vertex(1).x + .Vertex(2).x * Math.Sin(.Vertex(2).y + Math.PI / 2) - OrigineVista3D.x, .Vertex(1).y + .Vertex(2).x * Math.Cos(.Vertex(2).y + Math.PI / 2) - OrigineVista3D.y, .Vertex(1).z - OrigineVista3D.z)

                        CoordSnapTmp(3).x = From3Dto2DX(DistPtoVis, Sena1, Sena2, Cosa1, Cosa2, .Vertex(1).x + .Vertex(2).x * Math.Sin(.Vertex(2).y + .Vertex(2).z + Math.PI / 2) - OrigineVista3D.x, .Vertex(1).y + .Vertex(2).x * Math.Cos(.Vertex(2).y + .Vertex(2).z + Math.PI / 2) - OrigineVista3D.y, .Vertex(1).z - OrigineVista3D.z)
                        CoordSnapTmp(3).y = From3Dto2DY(DistPtoVis, Sena1, Sena2, Cosa1, Cosa2, .Vertex(1).x + .Vertex(2).x * Math.Sin(.Vertex(2).y + .Vertex(2).z + Math.PI / 2) - OrigineVista3D.x, .Vertex(1).y + .Vertex(2).x * Math.Cos(.Vertex(2).y + .Vertex(2).z + Math.PI / 2) - OrigineVista3D.y, .Vertex(1).z - OrigineVista3D.z)

                        CoordSnapTmp(4).x = Math.Sqrt((CoordSnapTmp(1).x - CoordSnapTmp(2).x) ^ 2 + (CoordSnapTmp(1).y - CoordSnapTmp(2).y) ^ 2)
                        CoordSnapTmp(5).x = Math.Sqrt((CoordSnapTmp(1).x - CoordSnapTmp(3).x) ^ 2 + (CoordSnapTmp(1).y - CoordSnapTmp(3).y) ^ 2)

                        ' The 3D candidate is recomputed from the same formula as the projected
                        ' end that won, because only the projected 2D copies were kept in the
                        ' scratch slots.
                        If CoordSnapTmp(4).x >= CoordSnapTmp(5).x Then
                            'vertice 2
                            cbis = cbis + 1
                            ReDim Preserve TCSIntersection(cbis)
                            ReDim Preserve PtoIntersection(cbis)
                            ReDim Preserve TipoSnapIntersection(cbis)
                            TipoSnapIntersection(cbis) = 1
                            TCSIntersection(cbis).x = .Vertex(1).x + .Vertex(2).x * Math.Sin(.Vertex(2).y + .Vertex(2).z + Math.PI / 2)
                            TCSIntersection(cbis).y = .Vertex(1).y + .Vertex(2).x * Math.Cos(.Vertex(2).y + .Vertex(2).z + Math.PI / 2)
                            TCSIntersection(cbis).z = .Vertex(1).z
                            PtoIntersection(cbis) = Snap_i
                        Else
                            cbis = cbis + 1
                            ReDim Preserve TCSIntersection(cbis)
                            ReDim Preserve PtoIntersection(cbis)
                            ReDim Preserve TipoSnapIntersection(cbis)
                            TipoSnapIntersection(cbis) = 1
                            'vertice 1
                            TCSIntersection(cbis).x = .Vertex(1).x + .Vertex(2).x * Math.Sin(.Vertex(2).y + Math.PI / 2)
                            TCSIntersection(cbis).y = .Vertex(1).y + .Vertex(2).x * Math.Cos(.Vertex(2).y + Math.PI / 2)
                            TCSIntersection(cbis).z = .Vertex(1).z
                            PtoIntersection(cbis) = Snap_i
                        End If

                    ' A point entity has one position, so it is added without any distance test.
                    Case 5 'punto

                        cbis = cbis + 1
                        ReDim Preserve TCSIntersection(cbis)
                        ReDim Preserve PtoIntersection(cbis)
                        ReDim Preserve TipoSnapIntersection(cbis)
                        TipoSnapIntersection(cbis) = 1
                        'vertice 1
                        TCSIntersection(cbis) = .Vertex(1)
                        PtoIntersection(cbis) = Snap_i

                    Case 9 'trattino

                        ' The edge runs from vertex Snap_Sub_i to the next vertex, and after
                        ' vertex 3 it wraps back to vertex 1: a sub-index of 3 gives the edge from
                        ' vertex 3 to vertex 1.
                        Pto1D = Snap_Sub_i + 1
                        If Pto1D = 4 Then
                            Pto1D = 1
                        End If
                        CoordSnapTmp(2).x = Math.Sqrt((CoordSnapTmp(1).x - From3Dto2DX(DistPtoVis, Sena1, Sena2, Cosa1, Cosa2, .Vertex(Snap_Sub_i).x - OrigineVista3D.x, .Vertex(Snap_Sub_i).y - OrigineVista3D.y, .Vertex(Snap_Sub_i).z - OrigineVista3D.z)) ^ 2 + (CoordSnapTmp(1).y - From3Dto2DY(DistPtoVis, Sena1, Sena2, Cosa1, Cosa2, .Vertex(Snap_Sub_i).x - OrigineVista3D.x, .Vertex(Snap_Sub_i).y - OrigineVista3D.y, .Vertex(Snap_Sub_i).z - OrigineVista3D.z)) ^ 2)
                        CoordSnapTmp(3).x = Math.Sqrt((CoordSnapTmp(1).x - From3Dto2DX(DistPtoVis, Sena1, Sena2, Cosa1, Cosa2, .Vertex(Pto1D).x - OrigineVista3D.x, .Vertex(Pto1D).y - OrigineVista3D.y, .Vertex(Pto1D).z - OrigineVista3D.z)) ^ 2 + (CoordSnapTmp(1).y - From3Dto2DY(DistPtoVis, Sena1, Sena2, Cosa1, Cosa2, .Vertex(Pto1D).x - OrigineVista3D.x, .Vertex(Pto1D).y - OrigineVista3D.y, .Vertex(Pto1D).z - OrigineVista3D.z)) ^ 2)

                        If CoordSnapTmp(2).x >= CoordSnapTmp(3).x Then
                            'vertice 2
                            cbis = cbis + 1
                            ReDim Preserve TCSIntersection(cbis)
                            ReDim Preserve PtoIntersection(cbis)
                            ReDim Preserve TipoSnapIntersection(cbis)
                            TipoSnapIntersection(cbis) = 1
                            TCSIntersection(cbis) = .Vertex(Pto1D)
                            PtoIntersection(cbis) = Snap_i
                        Else
                            cbis = cbis + 1
                            ReDim Preserve TCSIntersection(cbis)
                            ReDim Preserve PtoIntersection(cbis)
                            ReDim Preserve TipoSnapIntersection(cbis)
                            TipoSnapIntersection(cbis) = 1
                            'vertice 1
                            TCSIntersection(cbis) = .Vertex(Snap_Sub_i)
                            PtoIntersection(cbis) = Snap_i

                        End If

                    ' For these Tipo values Snap_Sub_i picks one piece of the chain, between
                    ' vertex Snap_Sub_i and vertex Snap_Sub_i + 1, and its nearer end is taken.
                    Case 6, 7, 8, 12, 13, 14, 15 'arco

                        CoordSnapTmp(2).x = Math.Sqrt((CoordSnapTmp(1).x - From3Dto2DX(DistPtoVis, Sena1, Sena2, Cosa1, Cosa2, .Vertex(Snap_Sub_i).x - OrigineVista3D.x, .Vertex(Snap_Sub_i).y - OrigineVista3D.y, .Vertex(Snap_Sub_i).z - OrigineVista3D.z)) ^ 2 + (CoordSnapTmp(1).y - From3Dto2DY(DistPtoVis, Sena1, Sena2, Cosa1, Cosa2, .Vertex(Snap_Sub_i).x - OrigineVista3D.x, .Vertex(Snap_Sub_i).y - OrigineVista3D.y, .Vertex(Snap_Sub_i).z - OrigineVista3D.z)) ^ 2)
                        CoordSnapTmp(3).x = Math.Sqrt((CoordSnapTmp(1).x - From3Dto2DX(DistPtoVis, Sena1, Sena2, Cosa1, Cosa2, .Vertex(Snap_Sub_i + 1).x - OrigineVista3D.x, .Vertex(Snap_Sub_i + 1).y - OrigineVista3D.y, .Vertex(Snap_Sub_i + 1).z - OrigineVista3D.z)) ^ 2 + (CoordSnapTmp(1).y - From3Dto2DY(DistPtoVis, Sena1, Sena2, Cosa1, Cosa2, .Vertex(Snap_Sub_i + 1).x - OrigineVista3D.x, .Vertex(Snap_Sub_i + 1).y - OrigineVista3D.y, .Vertex(Snap_Sub_i + 1).z - OrigineVista3D.z)) ^ 2)

                        If CoordSnapTmp(2).x >= CoordSnapTmp(3).x Then
                            'vertice 2
                            cbis = cbis + 1
                            ReDim Preserve TCSIntersection(cbis)
                            ReDim Preserve PtoIntersection(cbis)
                            ReDim Preserve TipoSnapIntersection(cbis)
                            TipoSnapIntersection(cbis) = 1
                            TCSIntersection(cbis) = .Vertex(Snap_Sub_i + 1)
                            PtoIntersection(cbis) = Snap_i
                        Else
                            cbis = cbis + 1
                            ReDim Preserve TCSIntersection(cbis)
                            ReDim Preserve PtoIntersection(cbis)
                            ReDim Preserve TipoSnapIntersection(cbis)
                            TipoSnapIntersection(cbis) = 1
                            'vertice 1
                            TCSIntersection(cbis) = .Vertex(Snap_Sub_i)
                            PtoIntersection(cbis) = Snap_i

                        End If

                End Select

            End With
        End If

    End If

    ' Topographic points are searched only while ThpFinCAD is CAD_PIANTA or CAD_3D; a cmin above 0
    ' from RicercaPuntiTopo3D means a point was found near the cursor.
    If Osnap(2) Then 'punti topografici
        If ThpFinCAD = CAD_PIANTA Or ThpFinCAD = CAD_3D Then
            'ricerca punto topografico nell'intorno del punto
            RicercaPuntiTopo3D(CurPos.X, CurPos.Y, cmin)

            ' The candidate stores the topographic point index, not an entity index, so a mode-2
            ' winner returns a PtiTopo index in Snap_i.
            If cmin > 0 Then
                cbis = cbis + 1
                ReDim Preserve TCSIntersection(cbis)
                ReDim Preserve PtoIntersection(cbis)
                ReDim Preserve TipoSnapIntersection(cbis)
                'c'è
                TipoSnapIntersection(cbis) = 2
                With PtiTopo.PointByIndex(cmin)
                    TCSIntersection(cbis).x = .Pos.x
                    TCSIntersection(cbis).y = .Pos.y
                    TCSIntersection(cbis).z = .Pos.z
                End With
                PtoIntersection(cbis) = cmin

            End If

        End If
    End If


    '2) mezzania
    If Osnap(3) Then 'retta

        ' The entity selection repeats the steps used for the vertex mode, so this mode still
        ' works when the vertex mode is off.
        If Snap_i > 0 Then
            If EntDisPianta.EntDisPiantaByIndex(Snap_i).Tipo = 9 And Snap_Sub_i = 0 Then 'trattino
                Snap_i = 0
            End If
        End If
        If Snap_i = 0 Then
            'cerco il trattino o l'arco sulla posizione di curpos
            'Snap_Sub_i 0 -> Cerca solo le entità senza verteci
            SelezioneCAD3D(CurPos.X, CurPos.Y, Snap_i, Snap_Sub_i, 0)
        End If
        If Snap_i > 0 Then
            If EntDisPianta.EntDisPiantaByIndex(Snap_i).Tipo = 9 And Snap_Sub_i = 0 Then 'trattino
                Snap_i = 0
            End If
        End If
        If Snap_i > 0 Then
            With EntDisPianta.EntDisPiantaByIndex(Snap_i)

                Select Case .Tipo
                    ' The midpoint is the mean of both ends in all three coordinates, so a sloping
                    ' segment snaps at its mid-height too.
                    Case 1, 11 'segmento
                        cbis = cbis + 1
                        ReDim Preserve TCSIntersection(cbis)
                        ReDim Preserve PtoIntersection(cbis)
                        ReDim Preserve TipoSnapIntersection(cbis)
                        TipoSnapIntersection(cbis) = 3
                        TCSIntersection(cbis).x = (.Vertex(1).x + .Vertex(2).x) / 2
                        TCSIntersection(cbis).y = (.Vertex(1).y + .Vertex(2).y) / 2
                        TCSIntersection(cbis).z = (.Vertex(1).z + .Vertex(2).z) / 2
                        PtoIntersection(cbis) = Snap_i

                    ' Tipo 6 and 14, which the vertex mode accepts, give no midpoint here; for the
                    ' others, the midpoint is taken on the piece chosen by Snap_Sub_i.
                    Case 7, 8, 12, 13, 15
                        'arco
                        cbis = cbis + 1
                        ReDim Preserve TCSIntersection(cbis)
                        ReDim Preserve PtoIntersection(cbis)
                        ReDim Preserve TipoSnapIntersection(cbis)
                        TipoSnapIntersection(cbis) = 3
                        TCSIntersection(cbis).x = (.Vertex(Snap_Sub_i).x + .Vertex(Snap_Sub_i + 1).x) / 2
                        TCSIntersection(cbis).y = (.Vertex(Snap_Sub_i).y + .Vertex(Snap_Sub_i + 1).y) / 2
                        TCSIntersection(cbis).z = (.Vertex(Snap_Sub_i).z + .Vertex(Snap_Sub_i + 1).z) / 2
                        PtoIntersection(cbis) = Snap_i

                    ' The same wrap from vertex 3 back to vertex 1 as in the vertex mode picks the
                    ' second end of the edge.
                    Case 9 'trattino
                        Pto1D = Snap_Sub_i + 1
                        If Pto1D = 4 Then
                            Pto1D = 1
                        End If
                        cbis = cbis + 1
                        ReDim Preserve TCSIntersection(cbis)
                        ReDim Preserve PtoIntersection(cbis)
                        ReDim Preserve TipoSnapIntersection(cbis)
                        TipoSnapIntersection(cbis) = 3
                        TCSIntersection(cbis).x = (.Vertex(Snap_Sub_i).x + .Vertex(Pto1D).x) / 2
                        TCSIntersection(cbis).y = (.Vertex(Snap_Sub_i).y + .Vertex(Pto1D).y) / 2
                        TCSIntersection(cbis).z = (.Vertex(Snap_Sub_i).z + .Vertex(Pto1D).z) / 2
                        PtoIntersection(cbis) = Snap_i

                End Select

            End With
        End If

    End If

    ' Centre snap: Vertex(1) of a Tipo 3 or 4 entity is the centre. Unlike the neighbouring modes,
    ' no Tipo 9 sub-index test is made before or after the search.
    If Osnap(4) Then 'centro
        If Snap_i = 0 Then
            'cerco il trattino o l'arco sulla posizione di curpos
            'Snap_Sub_i 0 -> Cerca solo le entità senza verteci
            SelezioneCAD3D(CurPos.X, CurPos.Y, Snap_i, Snap_Sub_i, 0)
        End If
        If Snap_i > 0 Then
            With EntDisPianta.EntDisPiantaByIndex(Snap_i)

                Select Case .Tipo
                    Case 3, 4 'cerchio
                        cbis = cbis + 1
                        ReDim Preserve TCSIntersection(cbis)
                        ReDim Preserve PtoIntersection(cbis)
                        ReDim Preserve TipoSnapIntersection(cbis)
                        TipoSnapIntersection(cbis) = 4
                        TCSIntersection(cbis) = .Vertex(1)
                        PtoIntersection(cbis) = Snap_i

                End Select

            End With
        End If
    End If

    If Osnap(5) Then 'quadrante
        If Snap_i = 0 Then
            'cerco il trattino o l'arco sulla posizione di curpos
            'Snap_Sub_i 0 -> Cerca solo le entità senza verteci
            SelezioneCAD3D(CurPos.X, CurPos.Y, Snap_i, Snap_Sub_i, 0)
        End If

        If Snap_i > 0 Then
            'cerco il punto sulla posizione di curpos
            'Snap_Sub_i 0 -> Cerca solo le entità senza verteci
            With EntDisPianta.EntDisPiantaByIndex(Snap_i)
                ' Quadrant snap: the four points at angles 0, PI/2, PI and 3PI/2 on the circle of
                ' radius Vertex(2).x are projected to the view, and the one nearest the cursor is
                ' kept.
                If .Tipo = 3 Or .Tipo = 4 Then 'cerchio
                    'DistPtoVis utilizzata globale del 3D
                    ang1 = 0
                    ' Slots 2 to 5 receive the projected quadrant points in angle order, so slot n
                    ' holds angle (n - 2) * PI/2.
                    For cont = 2 To 5
                        CoordSnapTmp(cont).x = From3Dto2DX(DistPtoVis, Sena1, Sena2, Cosa1, Cosa2, .Vertex(1).x + .Vertex(2).x * Math.Sin(ang1) - OrigineVista3D.x, .Vertex(1).y + .Vertex(2).x * Math.Cos(ang1) - OrigineVista3D.y, .Vertex(1).z - OrigineVista3D.z)
                        CoordSnapTmp(cont).y = From3Dto2DY(DistPtoVis, Sena1, Sena2, Cosa1, Cosa2, .Vertex(1).x + .Vertex(2).x * Math.Sin(ang1) - OrigineVista3D.x, .Vertex(1).y + .Vertex(2).x * Math.Cos(ang1) - OrigineVista3D.y, .Vertex(1).z - OrigineVista3D.z)
                        ang1 = ang1 + Math.PI / 2
                    Next cont
                    'calcolo distanza tra i due punti
                    CoordSnapTmp(6).x = Math.Sqrt((CoordSnapTmp(1).x - CoordSnapTmp(2).x) ^ 2 + (CoordSnapTmp(1).y - CoordSnapTmp(2).y) ^ 2)
                    ' Slots 6 to 9 hold the distances from the cursor to the quadrant points in
                    ' slots 2 to 5.
                    CoordSnapTmp(7).x = Math.Sqrt((CoordSnapTmp(1).x - CoordSnapTmp(3).x) ^ 2 + (CoordSnapTmp(1).y - CoordSnapTmp(3).y) ^ 2)
                    CoordSnapTmp(8).x = Math.Sqrt((CoordSnapTmp(1).x - CoordSnapTmp(4).x) ^ 2 + (CoordSnapTmp(1).y - CoordSnapTmp(4).y) ^ 2)
                    CoordSnapTmp(9).x = Math.Sqrt((CoordSnapTmp(1).x - CoordSnapTmp(5).x) ^ 2 + (CoordSnapTmp(1).y - CoordSnapTmp(5).y) ^ 2)
                    'calcolo minimo
                    CoordSnapTmp(10).x = CoordSnapTmp(6).x
                    ' The minimum search uses a strict comparison, so on a tie the lower angle
                    ' wins.
                    pto = 6
                    For cont = 7 To 9
                        If CoordSnapTmp(cont).x < CoordSnapTmp(10).x Then
                            pto = cont
                            CoordSnapTmp(10).x = CoordSnapTmp(cont).x
                        End If
                    Next cont
                    cbis = cbis + 1
                    ReDim Preserve TCSIntersection(cbis)
                    ReDim Preserve PtoIntersection(cbis)
                    ReDim Preserve TipoSnapIntersection(cbis)
                    TipoSnapIntersection(cbis) = 5
                    ' pto runs from 6 to 9 and maps back to the angle: pto = 8 gives PI, and since
                    ' Sin(PI) = 0 and Cos(PI) = -1, the point is at centre x, centre y minus the
                    ' radius.
                    ang1 = (pto - 6) * Math.PI / 2
                    TCSIntersection(cbis).x = .Vertex(1).x + .Vertex(2).x * Math.Sin(ang1)
                    TCSIntersection(cbis).y = .Vertex(1).y + .Vertex(2).x * Math.Cos(ang1)
                    TCSIntersection(cbis).z = .Vertex(1).z
                    PtoIntersection(cbis) = Snap_i
                End If
            End With
        End If
    End If

    '3) parallela
    If Osnap(6) Then 'retta

        ' Parallel mode needs two entities under the cursor: the first is found as in the other
        ' modes, then a second search is made at the same position.
        If Snap_i > 0 Then
            If EntDisPianta.EntDisPiantaByIndex(Snap_i).Tipo = 9 And Snap_Sub_i = 0 Then 'trattino
                Snap_i = 0
            End If
        End If
        If Snap_i = 0 Then
            'cerco il trattino o l'arco sulla posizione di curpos
            'Snap_Sub_i 0 -> Cerca solo le entità senza verteci
            SelezioneCAD3D(CurPos.X, CurPos.Y, Snap_i, Snap_Sub_i, 0)
        End If
        If Snap_i > 0 Then
            If EntDisPianta.EntDisPiantaByIndex(Snap_i).Tipo = 9 And Snap_Sub_i = 0 Then 'trattino
                Snap_i = 0
            End If
        End If
        If Snap_i > 0 Then
            ' The first entity and its piece are kept in pto1 and pto2, and Snap_i is cleared so
            ' the second search fills it with another entity.
            pto1 = Snap_i
            pto2 = Snap_Sub_i
            Snap_i = 0
            With EntDisPianta.EntDisPiantaByIndex(pto1)
                TipoSnap2 = .Tipo
                ' The first entity's Tipo is set to 0 while the second search runs, so that search
                ' can report a different entity at the same spot. Each path below puts TipoSnap2
                ' back; any new exit from this block must restore it too.
                .Tipo = 0
                SelezioneCAD3D(CurPos.X, CurPos.Y, Snap_i, Snap_Sub_i, 0)
                If Snap_i > 0 Then
                    If EntDisPianta.EntDisPiantaByIndex(Snap_i).Tipo = 9 And Snap_Sub_i = 0 Then 'trattino
                        Snap_i = 0
                    End If
                End If
                If Snap_i > 0 Then
                    TipoSnap = EntDisPianta.EntDisPiantaByIndex(Snap_i).Tipo
                    'intersoffice per osnap
                    If IntersezionePerOSNAP(xp, yp, zp, EntDisPianta, CoordSnapTmp, TipoSnap2, TipoSnap, Snap_i, Snap_Sub_i, pto2, pto1) Then
                        .Tipo = TipoSnap2
                        ' The candidate records the second entity's index, which also stays in
                        ' Snap_i for the modes that follow.
                        cbis = cbis + 1
                        ReDim Preserve TCSIntersection(cbis)
                        ReDim Preserve PtoIntersection(cbis)
                        ReDim Preserve TipoSnapIntersection(cbis)
                        TipoSnapIntersection(cbis) = 6
                        TCSIntersection(cbis).x = xp
                        TCSIntersection(cbis).y = yp
                        TCSIntersection(cbis).z = zp
                        PtoIntersection(cbis) = Snap_i

                    Else
                        ' On failure Snap_i is cleared, so the later modes run a fresh search
                        ' rather than reusing the second entity.
                        Snap_i = 0
                        .Tipo = TipoSnap2

                    End If

                Else
                    Snap_i = 0
                    .Tipo = TipoSnap2

                End If

            End With

        End If

    End If

    '4) perpendicolare
    If Osnap(7) Then 'retta

        If Snap_i > 0 Then
            If EntDisPianta.EntDisPiantaByIndex(Snap_i).Tipo = 9 And Snap_Sub_i = 0 Then 'trattino
                Snap_i = 0
            End If
        End If
        If Snap_i = 0 Then
            'cerco il trattino o l'arco sulla posizione di curpos
            'Snap_Sub_i 0 -> Cerca solo le entità senza verteci
            SelezioneCAD3D(CurPos.X, CurPos.Y, Snap_i, Snap_Sub_i, 0)
        End If
        If Snap_i > 0 Then
            If EntDisPianta.EntDisPiantaByIndex(Snap_i).Tipo = 9 And Snap_Sub_i = 0 Then 'trattino
                Snap_i = 0
            End If
        End If
        If Snap_i > 0 Then
            With EntDisPianta.EntDisPiantaByIndex(Snap_i)

                Select Case .Tipo
                    ' Segment case: slot 2.x is the plan length of the segment and ang1 its
                    ' direction from vertex 1 towards vertex 2, computed by Azimut.
                    Case 1, 11 'segmento
                        Tmp1 = .Vertex(2).x - .Vertex(1).x
                        Tmp2 = .Vertex(2).y - .Vertex(1).y
                        CoordSnapTmp(2).x = Math.Sqrt(Tmp1 * Tmp1 + Tmp2 * Tmp2)

                        Azimut(Tmp1, Tmp2, ang1)

                        'Calcolo proiezione mouse su piano giacitura segmento
                        From2Dto3D(DistPtoVis, Sena1, Sena2, Cosa1, Cosa2, ScreenToRealX3D(CurPos.X), ScreenToRealY3D(CurPos.Y), (.Vertex(1).z + .Vertex(2).z) / 2, CoordSnapTmp(3).x, CoordSnapTmp(3).y, k1)

                        ' The cursor was projected back to a horizontal plane at the segment's
                        ' mean height, and the result is in slot 3. Slot 2.y is that point's plan
                        ' distance from vertex 1, and the candidate is placed at this distance
                        ' along the segment's direction.
                        Tmp1 = CoordSnapTmp(3).x - .Vertex(1).x
                        Tmp2 = CoordSnapTmp(3).y - .Vertex(1).y
                        CoordSnapTmp(2).y = Math.Sqrt(Tmp1 * Tmp1 + Tmp2 * Tmp2)
                        cbis = cbis + 1
                        ReDim Preserve TCSIntersection(cbis)
                        ReDim Preserve PtoIntersection(cbis)
                        ReDim Preserve TipoSnapIntersection(cbis)
                        TipoSnapIntersection(cbis) = 7
                        'x
                        TCSIntersection(cbis).x = .Vertex(1).x + CoordSnapTmp(2).y * Math.Sin(ang1)
                        'y
                        TCSIntersection(cbis).y = .Vertex(1).y + CoordSnapTmp(2).y * Math.Cos(ang1)
                        ' Height is interpolated along the segment. With vertex 1 at z 0, vertex 2
                        ' at z 5, a plan length of 10 and a distance of 4, z = 0 + 5 * 4 / 10 = 2.
                        ' A length not above Teta would make the ratio unstable, so vertex 1's
                        ' height is used instead.
                        If Math.Abs(CoordSnapTmp(2).x) > Teta Then
                            'z
                            TCSIntersection(cbis).z = .Vertex(1).z + (.Vertex(2).z - .Vertex(1).z) * CoordSnapTmp(2).y / CoordSnapTmp(2).x
                        Else
                            TCSIntersection(cbis).z = .Vertex(1).z
                        End If
                        PtoIntersection(cbis) = Snap_i

                    ' Circle case: the cursor is projected back onto the plane of the centre's
                    ' height, and the candidate is the point on the circle in the direction from
                    ' the centre to that spot.
                    Case 3, 4 'cerchio
                        From2Dto3D(DistPtoVis, Sena1, Sena2, Cosa1, Cosa2, ScreenToRealX3D(CurPos.X), ScreenToRealY3D(CurPos.Y), .Vertex(1).z, CoordSnapTmp(3).x, CoordSnapTmp(3).y, k1)

                        Tmp1 = CoordSnapTmp(3).x - .Vertex(1).x
                        Tmp2 = CoordSnapTmp(3).y - .Vertex(1).y
                        Azimut(Tmp1, Tmp2, ang1)
                        cbis = cbis + 1
                        ReDim Preserve TCSIntersection(cbis)
                        ReDim Preserve PtoIntersection(cbis)
                        ReDim Preserve TipoSnapIntersection(cbis)
                        TipoSnapIntersection(cbis) = 7
                        'x
                        TCSIntersection(cbis).x = .Vertex(1).x + .Vertex(2).x * Math.Sin(ang1)
                        'y
                        TCSIntersection(cbis).y = .Vertex(1).y + .Vertex(2).x * Math.Cos(ang1)

                        TCSIntersection(cbis).z = .Vertex(1).z
                        PtoIntersection(cbis) = Snap_i

                    ' The same construction as the segment case, applied to the piece between
                    ' vertex Snap_Sub_i and vertex Snap_Sub_i + 1.
                    Case 8, 7, 12, 13, 15 ''arco
                        Tmp1 = .Vertex(Snap_Sub_i + 1).x - .Vertex(Snap_Sub_i).x
                        Tmp2 = .Vertex(Snap_Sub_i + 1).y - .Vertex(Snap_Sub_i).y
                        CoordSnapTmp(2).x = Math.Sqrt(Tmp1 * Tmp1 + Tmp2 * Tmp2)

                        Azimut(Tmp1, Tmp2, ang1)

                        'Calcolo proiezione mouse su piano giacitura segmento
                        From2Dto3D(DistPtoVis, Sena1, Sena2, Cosa1, Cosa2, ScreenToRealX3D(CurPos.X), ScreenToRealY3D(CurPos.Y), (.Vertex(Snap_Sub_i).z + .Vertex(Snap_Sub_i + 1).z) / 2, CoordSnapTmp(3).x, CoordSnapTmp(3).y, k1)

                        Tmp1 = CoordSnapTmp(3).x - .Vertex(Snap_Sub_i).x
                        Tmp2 = CoordSnapTmp(3).y - .Vertex(Snap_Sub_i).y
                        CoordSnapTmp(2).y = Math.Sqrt(Tmp1 * Tmp1 + Tmp2 * Tmp2)
                        cbis = cbis + 1
                        ReDim Preserve TCSIntersection(cbis)
                        ReDim Preserve PtoIntersection(cbis)
                        ReDim Preserve TipoSnapIntersection(cbis)
                        TipoSnapIntersection(cbis) = 7
                        'x
                        TCSIntersection(cbis).x = .Vertex(Snap_Sub_i).x + CoordSnapTmp(2).y * Math.Sin(ang1)
                        'y
                        TCSIntersection(cbis).y = .Vertex(Snap_Sub_i).y + CoordSnapTmp(2).y * Math.Cos(ang1)
                        If Math.Abs(CoordSnapTmp(2).x) > Teta Then
                            'z
                            TCSIntersection(cbis).z = .Vertex(Snap_Sub_i).z + (.Vertex(Snap_Sub_i + 1).z - .Vertex(Snap_Sub_i).z) * CoordSnapTmp(2).y / CoordSnapTmp(2).x
                        Else
                            TCSIntersection(cbis).z = .Vertex(Snap_Sub_i).z
                        End If
                        PtoIntersection(cbis) = Snap_i

                    ' The same construction on the Tipo 9 edge, with the wrap from vertex 3 back
                    ' to vertex 1.
                    Case 9 'trattino
                        Pto1D = Snap_Sub_i + 1
                        If Pto1D = 4 Then
                            Pto1D = 1
                        End If

                        Tmp1 = .Vertex(Pto1D).x - .Vertex(Snap_Sub_i).x
                        Tmp2 = .Vertex(Pto1D).y - .Vertex(Snap_Sub_i).y
                        CoordSnapTmp(2).x = Math.Sqrt(Tmp1 * Tmp1 + Tmp2 * Tmp2)

                        Azimut(Tmp1, Tmp2, ang1)

                        'Calcolo proiezione mouse su piano giacitura segmento
                        From2Dto3D(DistPtoVis, Sena1, Sena2, Cosa1, Cosa2, ScreenToRealX3D(CurPos.X), ScreenToRealY3D(CurPos.Y), (.Vertex(Snap_Sub_i).z + .Vertex(Pto1D).z) / 2, CoordSnapTmp(3).x, CoordSnapTmp(3).y, k1)

                        Tmp1 = CoordSnapTmp(3).x - .Vertex(Snap_Sub_i).x
                        Tmp2 = CoordSnapTmp(3).y - .Vertex(Snap_Sub_i).y
                        CoordSnapTmp(2).y = Math.Sqrt(Tmp1 * Tmp1 + Tmp2 * Tmp2)
                        cbis = cbis + 1
                        ReDim Preserve TCSIntersection(cbis)
                        ReDim Preserve PtoIntersection(cbis)
                        ReDim Preserve TipoSnapIntersection(cbis)
                        TipoSnapIntersection(cbis) = 7
                        'x
                        TCSIntersection(cbis).x = .Vertex(Snap_Sub_i).x + CoordSnapTmp(2).y * Math.Sin(ang1)
                        'y
                        TCSIntersection(cbis).y = .Vertex(Snap_Sub_i).y + CoordSnapTmp(2).y * Math.Cos(ang1)
                        If Math.Abs(CoordSnapTmp(2).x) > Teta Then
                            'z
                            TCSIntersection(cbis).z = .Vertex(Snap_Sub_i).z + (.Vertex(Pto1D).z - .Vertex(Snap_Sub_i).z) * CoordSnapTmp(2).y / CoordSnapTmp(2).x
                        Else
                            TCSIntersection(cbis).z = .Vertex(Snap_Sub_i).z
                        End If
                        PtoIntersection(cbis) = Snap_i

                End Select

            End With
        End If

    End If

    '5) nodo
    If Osnap(8) Then

        ' This mode and the next ones build on P1Click, and run only while OsnapAttivo reports
        ' true.
        If OsnapAttivo() Then
            'cerco il segmento sulla posizione di curpos
            'Snap_Sub_i 0 -> Cerca solo le entità senza verteci
            If Snap_i = 0 Then
                SelezioneCAD3D(CurPos.X, CurPos.Y, Snap_i, Snap_Sub_i, 0)
            End If
            If Snap_i > 0 Then
                With EntDisPianta.EntDisPiantaByIndex(Snap_i)

                    Select Case .Tipo
                        Case 1, 11 'segmento
                            ' P1Click is projected in plan onto the line through the segment. xp
                            ' and yp are scratch here: yp receives the foot's x and zp its y.
                            Call ProiectionPointOnLine(.Vertex(1).x, .Vertex(1).y, .Vertex(2).x, .Vertex(2).y, P1Click.x, P1Click.y, yp, zp)
                            cbis = cbis + 1
                            ReDim Preserve TCSIntersection(cbis)
                            ReDim Preserve PtoIntersection(cbis)
                            ReDim Preserve TipoSnapIntersection(cbis)
                            TipoSnapIntersection(cbis) = 8
                            TCSIntersection(cbis).x = yp
                            TCSIntersection(cbis).y = zp
                            'quota punto di partenza
                            TCSIntersection(cbis).z = P1Click.z
                            PtoIntersection(cbis) = Snap_i

                        Case 8, 7, 12, 13, 15
                            Call ProiectionPointOnLine(.Vertex(Snap_Sub_i).x, .Vertex(Snap_Sub_i).y, .Vertex(Snap_Sub_i + 1).x, .Vertex(Snap_Sub_i + 1).y, P1Click.x, P1Click.y, yp, zp)
                            cbis = cbis + 1
                            ReDim Preserve TCSIntersection(cbis)
                            ReDim Preserve PtoIntersection(cbis)
                            ReDim Preserve TipoSnapIntersection(cbis)
                            TipoSnapIntersection(cbis) = 8
                            TCSIntersection(cbis).x = yp
                            TCSIntersection(cbis).y = zp
                            'quota punto di partenza
                            TCSIntersection(cbis).z = P1Click.z
                            PtoIntersection(cbis) = Snap_i

                    End Select

                End With
            End If

        Else
            ' When OsnapAttivo is false, Snap_i is cleared as well, which makes every later mode
            ' search again.
            yp = 0
            zp = 0
            Snap_i = 0

        End If

    End If

    '6) tangente
    If Osnap(9) Then
        'cerco il cerchio sulla posizione di curpos
        'Snap_Sub_i 0 -> Cerca solo le entità senza verteci
        If OsnapAttivo() Then
            If Snap_i = 0 Then
                SelezioneCAD3D(CurPos.X, CurPos.Y, Snap_i, Snap_Sub_i, 0)
            End If
            If Snap_i > 0 Then
                With EntDisPianta.EntDisPiantaByIndex(Snap_i)

                    Select Case .Tipo
                        ' Tangent snap from P1Click: Tmp1 and Tmp2 give the plan vector to the
                        ' centre, ang1 its direction and slot 2.x its length D.
                        Case 3, 4 'cerchio
                            Tmp1 = .Vertex(1).x - P1Click.x
                            Tmp2 = .Vertex(1).y - P1Click.y
                            Azimut(Tmp1, Tmp2, ang1)
                            CoordSnapTmp(2).x = Math.Sqrt(Tmp1 * Tmp1 + Tmp2 * Tmp2)
                            ' Slot 2.y = D² - r². When it is zero or negative, P1Click lies on or
                            ' inside the circle, no tangent exists and no candidate is added.
                            CoordSnapTmp(2).y = CoordSnapTmp(2).x ^ 2 - .Vertex(2).x ^ 2
                            If Not (CoordSnapTmp(2).y <= 0) Then
                                CoordSnapTmp(2).y = Math.Sqrt(CoordSnapTmp(2).y)
                                ' The tangent length is t = √(D² - r²), and the tangent points lie
                                ' at distance t from P1Click, turned by ±atan(r / t) from the
                                ' centre direction. With D = 10 and r = 6, t = 8; if the centre is
                                ' straight along +y, the points are (±4.8, 6.4) from P1Click, both
                                ' 6 from the centre.
                                CoordSnapTmp(3).x = P1Click.x + CoordSnapTmp(2).y * Math.Sin(ang1 - Math.Atan(.Vertex(2).x / CoordSnapTmp(2).y))
                                CoordSnapTmp(3).y = P1Click.y + CoordSnapTmp(2).y * Math.Cos(ang1 - Math.Atan(.Vertex(2).x / CoordSnapTmp(2).y))
                                CoordSnapTmp(4).x = P1Click.x + CoordSnapTmp(2).y * Math.Sin(ang1 + Math.Atan(.Vertex(2).x / CoordSnapTmp(2).y))
                                CoordSnapTmp(4).y = P1Click.y + CoordSnapTmp(2).y * Math.Cos(ang1 + Math.Atan(.Vertex(2).x / CoordSnapTmp(2).y))
                                'determinazione punto più vicino
                                Tmp1 = Math.Sqrt((CoordSnapTmp(3).x - CoordSnapTmp(1).x) ^ 2 + (CoordSnapTmp(3).y - CoordSnapTmp(1).y) ^ 2)
                                Tmp2 = Math.Sqrt((CoordSnapTmp(4).x - CoordSnapTmp(1).x) ^ 2 + (CoordSnapTmp(4).y - CoordSnapTmp(1).y) ^ 2)
                                ' The tangent point nearer slot 1 is kept, and a tie keeps the
                                ' first one.
                                If Tmp1 <= Tmp2 Then
                                    yp = CoordSnapTmp(3).x
                                    zp = CoordSnapTmp(3).y
                                Else
                                    yp = CoordSnapTmp(4).x
                                    zp = CoordSnapTmp(4).y
                                End If
                                cbis = cbis + 1
                                ReDim Preserve TCSIntersection(cbis)
                                ReDim Preserve PtoIntersection(cbis)
                                ReDim Preserve TipoSnapIntersection(cbis)
                                TipoSnapIntersection(cbis) = 9
                                TCSIntersection(cbis).x = yp
                                TCSIntersection(cbis).y = zp
                                'quota punto di partenza
                                TCSIntersection(cbis).z = .Vertex(1).z
                                PtoIntersection(cbis) = Snap_i

                            End If

                    End Select

                End With
            End If

        Else
            yp = 0
            zp = 0
            Snap_i = 0

        End If

    End If

    '7) intersezione
    If Osnap(10) Then

        If OsnapAttivo() Then
            'cerco il segmento sulla posizione di curpos
            'Snap_Sub_i 0 -> Cerca solo le entità senza verteci
            If Snap_i = 0 Then
                SelezioneCAD3D(CurPos.X, CurPos.Y, Snap_i, Snap_Sub_i, 0)
            End If
            If Snap_i > 0 Then
                With EntDisPianta.EntDisPiantaByIndex(Snap_i)

                    Select Case .Tipo
                        Case 1, 11 'segmento
                            'scelta del punto estremo più vicino proiezione punto iniziale
                            CoordSnapTmp(2).x = Math.Sqrt((CoordSnapTmp(1).x - From3Dto2DX(DistPtoVis, Sena1, Sena2, Cosa1, Cosa2, .Vertex(1).x - OrigineVista3D.x, .Vertex(1).y - OrigineVista3D.y, .Vertex(1).z - OrigineVista3D.z)) ^ 2 + (CoordSnapTmp(1).y - From3Dto2DY(DistPtoVis, Sena1, Sena2, Cosa1, Cosa2, .Vertex(1).x - OrigineVista3D.x, .Vertex(1).y - OrigineVista3D.y, .Vertex(1).z - OrigineVista3D.z)) ^ 2)
                            CoordSnapTmp(3).x = Math.Sqrt((CoordSnapTmp(1).x - From3Dto2DX(DistPtoVis, Sena1, Sena2, Cosa1, Cosa2, .Vertex(2).x - OrigineVista3D.x, .Vertex(2).y - OrigineVista3D.y, .Vertex(2).z - OrigineVista3D.z)) ^ 2 + (CoordSnapTmp(1).y - From3Dto2DY(DistPtoVis, Sena1, Sena2, Cosa1, Cosa2, .Vertex(2).x - OrigineVista3D.x, .Vertex(2).y - OrigineVista3D.y, .Vertex(2).z - OrigineVista3D.z)) ^ 2)

                            ' The segment end nearer the cursor on screen goes to slot 4, and a
                            ' tie goes to vertex 2.
                            If CoordSnapTmp(2).x >= CoordSnapTmp(3).x Then
                                CoordSnapTmp(4).x = .Vertex(2).x
                                CoordSnapTmp(4).y = .Vertex(2).y
                            Else
                                CoordSnapTmp(4).x = .Vertex(1).x
                                CoordSnapTmp(4).y = .Vertex(1).y
                            End If
                            ' Slot 5 receives F, the foot of P1Click on the segment's line in
                            ' plan.
                            ProiectionPointOnLine(.Vertex(1).x, .Vertex(1).y, .Vertex(2).x, .Vertex(2).y, P1Click.x, P1Click.y, CoordSnapTmp(5).x, CoordSnapTmp(5).y)
                            cbis = cbis + 1
                            ReDim Preserve TCSIntersection(cbis)
                            ReDim Preserve PtoIntersection(cbis)
                            ReDim Preserve TipoSnapIntersection(cbis)
                            TipoSnapIntersection(cbis) = 10
                            ' The candidate is P1Click moved by the vector from F to the nearer
                            ' end E. With the segment from (0,0) to (10,0), P1Click at (3,4), F =
                            ' (3,0) and E = (10,0), the result is (10,4), on the perpendicular
                            ' through E.
                            TCSIntersection(cbis).x = P1Click.x - CoordSnapTmp(5).x + CoordSnapTmp(4).x
                            TCSIntersection(cbis).y = P1Click.y - CoordSnapTmp(5).y + CoordSnapTmp(4).y
                            'quota punto di partenza
                            TCSIntersection(cbis).z = P1Click.z
                            PtoIntersection(cbis) = Snap_i

                        ' Unlike the segment case, the ends here are compared with slot 1 using
                        ' their plan coordinates directly, with no projection to the view.
                        Case 8, 7, 12, 13, 15
                            'scelta del punto estremo più vicino proiezione punto iniziale
                            CoordSnapTmp(2).x = Math.Sqrt((CoordSnapTmp(1).x - .Vertex(Snap_Sub_i).x) ^ 2 + (CoordSnapTmp(1).y - .Vertex(Snap_Sub_i).y) ^ 2)
                            CoordSnapTmp(3).x = Math.Sqrt((CoordSnapTmp(1).x - .Vertex(Snap_Sub_i + 1).x) ^ 2 + (CoordSnapTmp(1).y - .Vertex(Snap_Sub_i + 1).y) ^ 2)

                            If CoordSnapTmp(2).x >= CoordSnapTmp(3).x Then
                                CoordSnapTmp(4).x = .Vertex(Snap_Sub_i + 1).x
                                CoordSnapTmp(4).y = .Vertex(Snap_Sub_i + 1).y
                            Else
                                CoordSnapTmp(4).x = .Vertex(Snap_Sub_i).x
                                CoordSnapTmp(4).y = .Vertex(Snap_Sub_i).y
                            End If
                            ProiectionPointOnLine(.Vertex(Snap_Sub_i).x, .Vertex(Snap_Sub_i).y, .Vertex(Snap_Sub_i + 1).x, .Vertex(Snap_Sub_i + 1).y, P1Click.x, P1Click.y, CoordSnapTmp(5).x, CoordSnapTmp(5).y)
                            cbis = cbis + 1
                            ReDim Preserve TCSIntersection(cbis)
                            ReDim Preserve PtoIntersection(cbis)
                            ReDim Preserve TipoSnapIntersection(cbis)
                            TipoSnapIntersection(cbis) = 10
                            TCSIntersection(cbis).x = P1Click.x - CoordSnapTmp(5).x + CoordSnapTmp(4).x
                            TCSIntersection(cbis).y = P1Click.y - CoordSnapTmp(5).y + CoordSnapTmp(4).y
                            'quota punto di partenza
                            TCSIntersection(cbis).z = P1Click.z
                            PtoIntersection(cbis) = Snap_i

                    End Select

                End With
            End If

        Else
            yp = 0
            zp = 0
            Snap_i = 0

        End If

    End If

    'intersezione foglio
    If Osnap(11) Then

        If OsnapAttivo() Then
            'cerco il segmento sulla posizione di curpos
            'Snap_Sub_i 0 -> Cerca solo le entità senza verteci
            If Snap_i = 0 Then
                SelezioneCAD3D(CurPos.X, CurPos.Y, Snap_i, Snap_Sub_i, 0)
            End If
            If Snap_i > 0 Then
                With EntDisPianta.EntDisPiantaByIndex(Snap_i)

                    Select Case .Tipo
                        Case 1, 11 'segmento
                            ' Intersection receives the segment's ends, P1Click and the cursor
                            ' point held in slot 1, and its result is read from slot 2; height
                            ' again comes from P1Click.
                            Intersection(.Vertex(1).x, .Vertex(1).y, .Vertex(2).x, .Vertex(2).y, P1Click.x, P1Click.y, CoordSnapTmp(1).x, CoordSnapTmp(1).y, CoordSnapTmp(2).x, CoordSnapTmp(2).y)
                            cbis = cbis + 1
                            ReDim Preserve TCSIntersection(cbis)
                            ReDim Preserve PtoIntersection(cbis)
                            ReDim Preserve TipoSnapIntersection(cbis)
                            TipoSnapIntersection(cbis) = 11
                            TCSIntersection(cbis).x = CoordSnapTmp(2).x
                            TCSIntersection(cbis).y = CoordSnapTmp(2).y
                            'quota punto di partenza
                            TCSIntersection(cbis).z = P1Click.z
                            PtoIntersection(cbis) = Snap_i

                        Case 7, 8, 12, 13, 15
                            Intersection(.Vertex(Snap_Sub_i).x, .Vertex(Snap_Sub_i).y, .Vertex(Snap_Sub_i + 1).x, .Vertex(Snap_Sub_i + 1).y, P1Click.x, P1Click.y, CoordSnapTmp(1).x, CoordSnapTmp(1).y, CoordSnapTmp(2).x, CoordSnapTmp(2).y)
                            cbis = cbis + 1
                            ReDim Preserve TCSIntersection(cbis)
                            ReDim Preserve PtoIntersection(cbis)
                            ReDim Preserve TipoSnapIntersection(cbis)
                            TipoSnapIntersection(cbis) = 11
                            TCSIntersection(cbis).x = CoordSnapTmp(2).x
                            TCSIntersection(cbis).y = CoordSnapTmp(2).y
                            'quota punto di partenza
                            TCSIntersection(cbis).z = P1Click.z
                            PtoIntersection(cbis) = Snap_i

                    End Select

                End With
            End If

        End If
    End If

    If Osnap(12) Then

        If OsnapAttivo() Then
            'cerco il segmento sulla posizione di curpos
            'Snap_Sub_i 0 -> Cerca solo le entità senza verteci
            If Snap_i = 0 Then
                SelezioneCAD3D(CurPos.X, CurPos.Y, Snap_i, Snap_Sub_i, 0)
            End If
            If Snap_i > 0 Then
                With EntDisPianta.EntDisPiantaByIndex(Snap_i)

                    Select Case .Tipo
                        ' For Tipo 9, vertices 1 to 3 define a plane whose coefficients go into
                        ' k1, k2 and k3, and P1Click is projected onto that plane.
                        Case 9 'quadrilatero
                            Piano3Pti(.Vertex(1), .Vertex(2), .Vertex(3), k1, k2, k3)
                            cbis = cbis + 1
                            ReDim Preserve TCSIntersection(cbis)
                            ReDim Preserve PtoIntersection(cbis)
                            ReDim Preserve TipoSnapIntersection(cbis)
                            TipoSnapIntersection(cbis) = 12
                            PtoIntersection(cbis) = Snap_i
                            ' The projection writes straight into the new candidate, so this is
                            ' the only mode whose height comes from the computed plane.
                            ProiectionPointOnPlane(k1, k2, k3, P1Click.x, P1Click.y, P1Click.z, TCSIntersection(cbis).x, TCSIntersection(cbis).y, TCSIntersection(cbis).z)

                    End Select

                End With
            End If

        End If

    End If

    ' Mode 13 adds no candidate.
    If Osnap(13) Then

    End If

    'scelta snap definitivo
    If cbis = 0 Then

        ' With no candidate, only ValTipoSnap is reset; CSnap keeps its value, and Snap_i keeps
        ' whatever the blocks above left in it.
        ValTipoSnap = 0

    ElseIf cbis = 1 Then
        ' A single candidate is returned as it is, with no distance test.
        CSnap = TCSIntersection(cbis)
        Snap_i = PtoIntersection(cbis)
        ValTipoSnap = TipoSnapIntersection(cbis)

    ElseIf cbis > 1 Then

        ' With several candidates, the first one is taken as the current best, and its on-screen
        ' distance from the cursor is kept in Tmp2.
        CSnap = TCSIntersection(1)
        Snap_i = PtoIntersection(1)
        ValTipoSnap = TipoSnapIntersection(1)

        'cerco l'intersezione più vicino
        xp = CoordSnapTmp(1).x - From3Dto2DX(DistPtoVis, Sena1, Sena2, Cosa1, Cosa2, TCSIntersection(1).x - OrigineVista3D.x, TCSIntersection(1).y - OrigineVista3D.y, TCSIntersection(1).z - OrigineVista3D.z)
        yp = CoordSnapTmp(1).y - From3Dto2DY(DistPtoVis, Sena1, Sena2, Cosa1, Cosa2, TCSIntersection(1).x - OrigineVista3D.x, TCSIntersection(1).y - OrigineVista3D.y, TCSIntersection(1).z - OrigineVista3D.z)
        ' xp and yp are reused as the on-screen offset between the cursor and the candidate, so
        ' their earlier values are lost here.
        Tmp2 = Math.Sqrt(xp * xp + yp * yp)

        ' Each later candidate is projected the same way and replaces the best only when strictly
        ' closer. On a tie the earlier one wins, so the order of the blocks above decides it:
        ' vertex first, then topographic point, midpoint and so on.
        For cont = 2 To cbis
            'INTERSEZIONE
            xp = CoordSnapTmp(1).x - From3Dto2DX(DistPtoVis, Sena1, Sena2, Cosa1, Cosa2, TCSIntersection(cont).x - OrigineVista3D.x, TCSIntersection(cont).y - OrigineVista3D.y, TCSIntersection(cont).z - OrigineVista3D.z)
            yp = CoordSnapTmp(1).y - From3Dto2DY(DistPtoVis, Sena1, Sena2, Cosa1, Cosa2, TCSIntersection(cont).x - OrigineVista3D.x, TCSIntersection(cont).y - OrigineVista3D.y, TCSIntersection(cont).z - OrigineVista3D.z)
            Tmp1 = Math.Sqrt(xp * xp + yp * yp)
            If Tmp1 < Tmp2 Then
                CSnap = TCSIntersection(cont)
                Snap_i = PtoIntersection(cont)
                ValTipoSnap = TipoSnapIntersection(cont)
                Tmp2 = Tmp1
            End If
        Next cont

    End If

    ' The three arrays are released because only the chosen values have been copied out to the
    ' ByRef arguments.
    TCSIntersection = Nothing
    PtoIntersection = Nothing
    TipoSnapIntersection = Nothing

End Sub
End Class

' Finds which grip of the selected entities in the active document's plan drawing matches the
' given position, and reports it through the ByRef arguments. CercaPuntiNotevoliEnt walks the
' entities in index order. For each selected one it builds the characteristic points of its type
' (ends, midpoints, centres, vertices, centroids, rotation handles) and checks each with
' SiPuntoSel in a fixed order. The first point for which SiPuntoSel returns True ends the whole
' search. TipoGrips then gets a code for the grip, Snap_i the entity index, Snap_Sub_i a vertex or
' segment index or 0, and the P1Click and P2Click coordinates get the reference points for that
' grip. When nothing matches, every ByRef argument keeps the value the caller passed in, so a miss
' can only be told from a hit by values the caller set beforehand.
#Region "Imports"

Imports CubeDoc
Imports CubeDoc.Types
Imports System.Math

#End Region

Partial Public Class GrafPianta

#Region "Metodi pubblici"

#Region "Cerca punti notevoli entità"

    ''' <summary>
    ''' Snap_i, Snap_Sub_i, TipoGrips and the six P1Click/P2Click coordinates are outputs, written
    ''' only on a hit; cdsx, cdsy and CtrlPress are inputs. Each TipoGrips value from 1 to 58 is
    ''' assigned in exactly one place below, so the code alone tells the caller both the entity type
    ''' and the role of the point hit. CtrlPress only switches the code of centre-like grips, such
    ''' as 3 to 4 or 5 to 6, never of ends, vertices or handles.
    ''' </summary>
    Public Sub CercaPuntiNotevoliEnt(ByRef Snap_i As Integer, _
                               ByRef Snap_Sub_i As Integer, _
                               ByRef TipoGrips As Short, _
                               ByRef P1ClickX As Double, _
                               ByRef P1ClickY As Double, _
                               ByRef P1ClickZ As Double, _
                               ByRef P2ClickX As Double, _
                               ByRef P2ClickY As Double, _
                               ByRef P2ClickZ As Double, _
                               ByVal cdsx As Single, _
                               ByVal cdsy As Single, _
                               ByVal CtrlPress As Boolean)

        '---------------------------------------------------------------------------------------
        ' Routine Name	: CercaPuntiNotevoliEnt	
        ' Date		    : 10/11/2005			
        '---------------------------------------------------------------------------------------
        ' Description	: Cerca i punti notevoli di ogni entità
        '---------------------------------------------------------------------------------------

        '' Variabili --------------------------------------------------------------------------
        Dim disegnoTemp As CubeEntDisPianta = GetActiveDocument.GetEntDisPianta
        ' Scratch points for the current entity, indexed 0 to 7, of which only slots 1 to 5 are
        ' used. The array is shared by all entities in the loop. Each Case writes the slots it
        ' tests before testing them, so leftover values from an earlier entity are not read as
        ' grips. Case 6, 7, 8, 13 and 15 also reuse slot 1 for direction vectors and handle
        ' positions after the vertex loop.
        Dim pt3d(7) As co3d
        ' i is the 1-based entity index that ends up in Snap_i; k is the vertex or segment index
        ' that ends up in Snap_Sub_i for the per-vertex grips.
        Dim i, k As Integer
        ' Receives the direction computed by thp.Azimut. Case 11 relies on it keeping its value
        ' between the rotation handle at vertex 1 and the one at vertex 2.
        Dim Angolo As Double
        ' Used here only for its Azimut method; a new instance is made on every call.
        Dim thp As New ThpCAD
        ' Read once per call from the application settings and passed unchanged to every
        ' SiPuntoSel call, so all grips of all entities are tested with the same value during one
        ' scan.
        Dim Dim_sa As Short = My.Settings.dim_sa
        ' Current entity of the loop; it is also the object handed to BaricPoliline for the
        ' centroid grips.
        Dim entita As Disegno

        '' Operazioni preliminari -------------------------------------------------------------

        '' Codice -----------------------------------------------------------------------------

        For i = 1 To disegnoTemp.GetCount
            '--
            entita = disegnoTemp.EntDisPiantaByIndex(i)
            ' Entities are scanned from index 1 up to GetCount, and the first match returns. Where
            ' grips of two selected entities coincide, the lower index wins. An empty drawing
            ' (GetCount 0) skips the loop and leaves all outputs as passed in.
            With entita
                '--
                If .Sel Then
                    ' Only selected entities offer grips. Inside each Case the points are tested
                    ' in a fixed order, so coinciding points go to the earlier test. For example,
                    ' on a zero-length line the ends and the midpoint overlap and grip 1 wins. A
                    ' Tipo with no Case here, such as 2, gives no grips and the scan goes on to
                    ' the next entity.
                    Select Case .Tipo
                        '---------------------------------------------------------------------------------------
                        '   1 - LINEA
                        '---------------------------------------------------------------------------------------
                    Case 1 'LINEA
                        'punto 1
                        pt3d(1).X = .Vertex(1).X
                        ' Line ends are copied from Vertex(1) and Vertex(2) with their Z values,
                        ' because MemPunto3D receives the full 3D point even though SiPuntoSel
                        ' only takes X and Y.
                        pt3d(1).Y = .Vertex(1).Y
                        pt3d(1).Z = .Vertex(1).Z
                        'punto 2
                        pt3d(2).X = .Vertex(2).X
                        pt3d(2).Y = .Vertex(2).Y
                        pt3d(2).Z = .Vertex(2).Z
                        '----------------------------------------------------
                        'punto 3 - punto medio
                        pt3d(3).X = (pt3d(1).X + pt3d(2).X) / 2
                        ' Midpoint of the two ends, Z included. Example: ends (0,0,0) and (4,2,6)
                        ' give (2,1,3).
                        pt3d(3).Y = (pt3d(1).Y + pt3d(2).Y) / 2
                        pt3d(3).Z = (pt3d(1).Z + pt3d(2).Z) / 2

                        '-----------------------------------------------------------------------------
                        '   VERSION 1.2015.07.08
                        '   GESTIONE MODIFICA QUOTE PER ENTITA' 1,2 E 12
                        '------------------------------------------------------------------------------
                        '   QUOTA PUNTO 1
                        '------------------------------------------------------------------------------
                        If SiPuntoSel(pt3d(1).X, pt3d(1).Y, cdsx, cdsy, Dim_sa) Then
                            ' Picking an end passes the opposite end to MemPunto3D: grip 1 on
                            ' endpoint 1 passes endpoint 2, and grip 2 on endpoint 2 passes
                            ' endpoint 1. The reference is therefore always the end that was not
                            ' picked.
                            TipoGrips = 1
                            Call MemPunto3D(P1ClickX, P1ClickY, P1ClickZ, pt3d(2)) 'Identifica il punto di inserimento
                            Snap_i = i
                            ' Line grips need no vertex index, because TipoGrips 1 or 2 already
                            ' says which end was hit, so Snap_Sub_i is 0.
                            Snap_Sub_i = 0
                            Exit Sub
                            '------------------------------------------------------------------------------
                            '   QUOTA PUNTO 2
                            '------------------------------------------------------------------------------
                        ElseIf SiPuntoSel(pt3d(2).X, pt3d(2).Y, cdsx, cdsy, Dim_sa) Then
                            ' Mirror of grip 1: a hit on endpoint 2 reports endpoint 1 as the
                            ' reference point. It is reached only when endpoint 1 did not match.
                            TipoGrips = 2
                            Call MemPunto3D(P1ClickX, P1ClickY, P1ClickZ, pt3d(1)) 'Identifica il punto di inserimento
                            Snap_i = i
                            Snap_Sub_i = 0
                            Exit Sub
                            '------------------------------------------------------------------------------
                            '   QUOTA PUNTO 3 - PUNTO CENTRALE
                            '------------------------------------------------------------------------------
                        ElseIf SiPuntoSel(pt3d(3).X, pt3d(3).Y, cdsx, cdsy, Dim_sa) Then
                            ' The midpoint is the only line grip whose code depends on CtrlPress,
                            ' giving 3 without and 4 with. Unlike the ends, it passes itself as
                            ' the reference point.
                            If CtrlPress = False Then
                                TipoGrips = 3
                            Else
                                TipoGrips = 4
                            End If

                            Call MemPunto3D(P1ClickX, P1ClickY, P1ClickZ, pt3d(3)) 'Identifica il punto di inserimento
                            Snap_i = i
                            Snap_Sub_i = 0
                            Exit Sub
                        End If

                        '---------------------------------------------------------------------------------------
                        '   3 - CERCHIO 
                        '---------------------------------------------------------------------------------------
                    Case 3 'cerchio
                        'punto centrale
                        pt3d(1).X = .Vertex(1).X
                        pt3d(1).Y = .Vertex(1).Y
                        pt3d(1).Z = .Vertex(1).Z

                        ' Vertex(2).X serves as the distance from the centre Vertex(1) to four
                        ' points placed right, left, above and below. Example: centre (10,5) and
                        ' Vertex(2).X 3 give (13,5), (7,5), (10,8) and (10,2). Vertex(2).Y and Z
                        ' are not used by this Case.
                        pt3d(2).X = .Vertex(1).X + .Vertex(2).X ' punto a destra
                        pt3d(2).Y = .Vertex(1).Y
                        pt3d(2).Z = .Vertex(1).Z

                        pt3d(3).X = .Vertex(1).X - .Vertex(2).X ' punto sinistra
                        pt3d(3).Y = .Vertex(1).Y
                        pt3d(3).Z = .Vertex(1).Z

                        ' The upper and lower points reuse Vertex(2).X as the offset on Y, so the
                        ' four points lie on one circle around Vertex(1).
                        pt3d(4).X = .Vertex(1).X 'punto in alto
                        pt3d(4).Y = .Vertex(1).Y + .Vertex(2).X
                        pt3d(4).Z = .Vertex(1).Z

                        pt3d(5).X = .Vertex(1).X ' punto in basso
                        pt3d(5).Y = .Vertex(1).Y - .Vertex(2).X
                        pt3d(5).Z = .Vertex(1).Z

                        '-----------------------------------------------------------------------------
                        '   QUOTA PUNTO CENTRALE
                        '------------------------------------------------------------------------------
                        If SiPuntoSel(pt3d(1).X, pt3d(1).Y, cdsx, cdsy, Dim_sa) Then
                            ' The centre is tested first, so when Vertex(2).X is near zero and all
                            ' five points coincide, the hit is reported as centre grip 5 or 6,
                            ' never as 7.
                            If CtrlPress = False Then
                                TipoGrips = 5
                            Else
                                TipoGrips = 6
                            End If

                            Call MemPunto3D(P1ClickX, P1ClickY, P1ClickZ, pt3d(1)) 'Identifica il punto di inserimento
                            Snap_i = i
                            Snap_Sub_i = 0
                            Exit Sub

                            'posizione raggio

                        ElseIf SiPuntoSel(pt3d(2).X, pt3d(2).Y, cdsx, cdsy, Dim_sa) Or _
                            SiPuntoSel(pt3d(3).X, pt3d(3).Y, cdsx, cdsy, Dim_sa) Or _
                            SiPuntoSel(pt3d(4).X, pt3d(4).Y, cdsx, cdsy, Dim_sa) Or _
                            SiPuntoSel(pt3d(5).X, pt3d(5).Y, cdsx, cdsy, Dim_sa) Then
                            ' Any of the four rim points gives the same code 7 with the centre as
                            ' reference, so the caller cannot tell which of them was hit. Or in
                            ' Visual Basic does not short-circuit, so all four SiPuntoSel calls
                            ' run even after one returns True.
                            TipoGrips = 7
                            Call MemPunto3D(P1ClickX, P1ClickY, P1ClickZ, pt3d(1)) 'Identifica il punto di inserimento
                            Snap_i = i
                            Snap_Sub_i = 0
                            Exit Sub
                        End If

                        '---------------------------------------------------------------------------------------
                        '   4 - CERCHIO - AREA
                        '---------------------------------------------------------------------------------------
                    Case 4
                        'punto centrale
                        pt3d(1).X = .Vertex(1).X
                        ' Vertex(1) is the centre of the arc. Vertex(2) carries three numbers: X
                        ' as the distance from the centre, Y as a base angle and Z as an angle
                        ' added to it.
                        pt3d(1).Y = .Vertex(1).Y
                        pt3d(1).Z = .Vertex(1).Z

                        ' First rim point, at angle Vertex(2).Y plus PI/2 with Sin for X and Cos
                        ' for Y. This is the same as centre + X * (Cos(Y), -Sin(Y)). Example:
                        ' centre (0,0), X 2, Y 0 gives (2,0).
                        pt3d(2).X = .Vertex(1).X + .Vertex(2).X * Sin(.Vertex(2).Y + PI / 2)
                        pt3d(2).Y = .Vertex(1).Y + .Vertex(2).X * Cos(.Vertex(2).Y + PI / 2)
                        pt3d(2).Z = .Vertex(1).Z

                        ' Second rim point, at base angle plus the full Vertex(2).Z. With the
                        ' example above and Z = PI/2, Sin(PI) is 0 and Cos(PI) is -1, giving
                        ' (0,-2).
                        pt3d(3).X = .Vertex(1).X + .Vertex(2).X * Sin(.Vertex(2).Y + .Vertex(2).Z + PI / 2)
                        pt3d(3).Y = .Vertex(1).Y + .Vertex(2).X * Cos(.Vertex(2).Y + .Vertex(2).Z + PI / 2)
                        pt3d(3).Z = .Vertex(1).Z

                        ' Third rim point, at base angle plus half of Vertex(2).Z. With the same
                        ' example the angle is 3*PI/4 and the point is about (1.414,-1.414),
                        ' halfway along the rim between the other two.
                        pt3d(4).X = .Vertex(1).X + .Vertex(2).X * Sin(.Vertex(2).Y + .Vertex(2).Z / 2 + PI / 2)
                        pt3d(4).Y = .Vertex(1).Y + .Vertex(2).X * Cos(.Vertex(2).Y + .Vertex(2).Z / 2 + PI / 2)
                        pt3d(4).Z = .Vertex(1).Z

                        '-----------------------------------------------------------------------------
                        '   QUOTA PUNTO CENTRALE
                        '------------------------------------------------------------------------------
                        If SiPuntoSel(pt3d(1).X, pt3d(1).Y, cdsx, cdsy, Dim_sa) Then
                            ' The centre is tested before the three rim points and reports itself
                            ' as reference, with code 8 or 9 depending on CtrlPress.
                            If CtrlPress = False Then
                                TipoGrips = 8
                            Else
                                TipoGrips = 9
                            End If

                            Call MemPunto3D(P1ClickX, P1ClickY, P1ClickZ, pt3d(1)) 'Identifica il punto di inserimento
                            Snap_i = i
                            Snap_Sub_i = 0
                            Exit Sub

                            '-----------------------------------------------------------------------------
                            '   POSIZIONE RAGGIO
                            '-----------------------------------------------------------------------------
                        ElseIf SiPuntoSel(pt3d(2).X, pt3d(2).Y, cdsx, cdsy, Dim_sa) Then
                            ' Each rim grip (10, 11, 12) passes the other two rim points, the
                            ' lower slot to P1 and the higher to P2. For grip 10 these are slot 3
                            ' (full angle) and slot 4 (half angle). This is the only Case that
                            ' fills P2 through MemPunto3D.
                            TipoGrips = 10
                            Call MemPunto3D(P1ClickX, P1ClickY, P1ClickZ, pt3d(3)) 'Identifica il punto di inserimento
                            Call MemPunto3D(P2ClickX, P2ClickY, P2ClickZ, pt3d(4)) 'Identifica il punto di inserimento
                            Snap_i = i
                            Snap_Sub_i = 0
                            Exit Sub

                        ElseIf SiPuntoSel(pt3d(3).X, pt3d(3).Y, cdsx, cdsy, Dim_sa) Then
                            ' Grip 11 on the full-angle point passes slot 2 (base angle) to P1 and
                            ' slot 4 (half angle) to P2.
                            TipoGrips = 11
                            Call MemPunto3D(P1ClickX, P1ClickY, P1ClickZ, pt3d(2)) 'Identifica il punto di inserimento
                            Call MemPunto3D(P2ClickX, P2ClickY, P2ClickZ, pt3d(4)) 'Identifica il punto di inserimento
                            Snap_i = i
                            Snap_Sub_i = 0
                            Exit Sub

                        ElseIf SiPuntoSel(pt3d(4).X, pt3d(4).Y, cdsx, cdsy, Dim_sa) Then
                            ' Grip 12 on the half-angle point passes slot 2 to P1 and slot 3 to
                            ' P2, so the caller always gets the two rim points that were not
                            ' picked.
                            TipoGrips = 12
                            Call MemPunto3D(P1ClickX, P1ClickY, P1ClickZ, pt3d(2)) 'Identifica il punto di inserimento
                            Call MemPunto3D(P2ClickX, P2ClickY, P2ClickZ, pt3d(3)) 'Identifica il punto di inserimento
                            Snap_i = i
                            Snap_Sub_i = 0
                            Exit Sub
                        End If

                        '---------------------------------------------------------------------------------------
                        '   5 - TESTO - TESTO MULTILINEA
                        '---------------------------------------------------------------------------------------
                    Case 5 'testo, testo multilinea
                        ' Text has a single grip at Vertex(1), with code 21 or 22 depending on
                        ' CtrlPress; that point is also the reference.
                        pt3d(1).X = .Vertex(1).X
                        pt3d(1).Y = .Vertex(1).Y
                        pt3d(1).Z = .Vertex(1).Z

                        '------------------------------------------------------------------------------
                        '   QUOTA PUNTO CENTRALE
                        '------------------------------------------------------------------------------
                        If SiPuntoSel(pt3d(1).X, pt3d(1).Y, cdsx, cdsy, Dim_sa) Then
                            If CtrlPress = False Then
                                TipoGrips = 21
                            Else
                                TipoGrips = 22
                            End If

                            Call MemPunto3D(P1ClickX, P1ClickY, P1ClickZ, pt3d(1)) 'Identifica il punto di inserimento
                            Snap_i = i
                            Snap_Sub_i = 0
                            Exit Sub
                        End If

                        '---------------------------------------------------------------------------------------
                        '   6 - POLILINEA  
                        '---------------------------------------------------------------------------------------
                    Case 6 'polilinea
                        '-------
                        For k = 1 To .Num
                            ' Vertices 1 to Num are tested in order, and a hit reports code 32
                            ' with k, the 1-based vertex index, in Snap_Sub_i. With Num 0 the loop
                            ' does not run and only the centroid below is tested.
                            pt3d(1).X = .Vertex(k).X
                            pt3d(1).Y = .Vertex(k).Y
                            pt3d(1).Z = .Vertex(k).Z
                            '------------------------------------------------------------------------------
                            '   QUOTA VARI PUNTI
                            '------------------------------------------------------------------------------
                            If SiPuntoSel(pt3d(1).X, pt3d(1).Y, cdsx, cdsy, Dim_sa) Then
                                TipoGrips = 32
                                Call MemPunto3D(P1ClickX, P1ClickY, P1ClickZ, pt3d(1)) 'Identifica il punto di inserimento
                                Snap_i = i
                                ' Snap_Sub_i carries the vertex index so the caller knows which
                                ' vertex of entity Snap_i was picked.
                                Snap_Sub_i = k
                                Exit Sub
                            End If
                        Next k
                        '----------------------------
                        'punto baricentrico
                        BaricPoliline(entita, pt3d(1).X, pt3d(1).Y, pt3d(1).Z)

                        '------------------------------------------------------------------------------
                        '   QUOTA PUNTO CENTRALE BARICENTRO
                        '------------------------------------------------------------------------------
                        If SiPuntoSel(pt3d(1).X, pt3d(1).Y, cdsx, cdsy, Dim_sa) Then
                            ' The centroid is tested only after all vertices, so a vertex lying on
                            ' the centroid wins. This centroid grip always reports 33, with no
                            ' CtrlPress variant.
                            TipoGrips = 33
                            Call MemPunto3D(P1ClickX, P1ClickY, P1ClickZ, pt3d(1)) 'Identifica il punto di inserimento
                            Snap_i = i
                            Snap_Sub_i = 0
                            Exit Sub
                        End If

                        '---------------------------------------------------------------------------------------
                        '   8 - SPL 
                        '---------------------------------------------------------------------------------------
                    Case 8
                        '------------------------------------------
                        For k = 1 To .Num  ' tutti i punti
                            ' The whole vertex is copied at once, Z included, so MemPunto3D
                            ' receives the full 3D vertex on a hit with code 13.
                            pt3d(1) = .Vertex(k)
                            '-----------------------------------------------------------------------------
                            '   QUOTA VARI PUNTI
                            '------------------------------------------------------------------------------
                            If SiPuntoSel(pt3d(1).X, pt3d(1).Y, cdsx, cdsy, Dim_sa) Then
                                TipoGrips = 13
                                Call MemPunto3D(P1ClickX, P1ClickY, P1ClickZ, pt3d(1)) 'Identifica il punto di inserimento
                                Snap_i = i
                                ' Snap_Sub_i is the 1-based vertex index k, the same convention as
                                ' the polyline vertex grips.
                                Snap_Sub_i = k
                                Exit Sub
                            End If
                        Next k
                        '---------------------------------------
                        ' posizione testo
                        BaricPoliline(entita, pt3d(1).X, pt3d(1).Y, pt3d(1).Z) ' punto baricentrico
                        '------------------------------------------------------------------------------
                        '   QUOTA PUNTO CENTRALE BARICENTRO
                        '------------------------------------------------------------------------------
                        If SiPuntoSel(pt3d(1).X, pt3d(1).Y, cdsx, cdsy, Dim_sa) Then
                            ' The centroid grip of this type uses code 14 without CtrlPress and 15
                            ' with it. It is tested only after every vertex has missed.
                            If CtrlPress = False Then
                                TipoGrips = 14
                            Else
                                TipoGrips = 15
                            End If

                            Call MemPunto3D(P1ClickX, P1ClickY, P1ClickZ, pt3d(1)) 'Identifica il punto di inserimento
                            Snap_i = i
                            Snap_Sub_i = 0
                            Exit Sub
                        End If

                        'punto rotazione testo e scala testo
                        pt3d(1).X = .Vertex(2).X - .Vertex(1).X
                        pt3d(1).Y = .Vertex(2).Y - .Vertex(1).Y
                        ' pt3d(1) is reused as scratch: its X and Y now hold the vector from
                        ' vertex 1 to vertex 2, which Azimut turns into Angolo.
                        Call thp.Azimut(pt3d(1).X, pt3d(1).Y, Angolo) 'angolo rotazione
                        ' The handle is 15 / fattscreen away from vertex 1, with components
                        ' -Sin(Angolo) and -Cos(Angolo). This is the Sin-for-X, Cos-for-Y pairing
                        ' also used for the arc points. Example: fattscreen 3 gives an offset of
                        ' length 5.
                        pt3d(1).X = .Vertex(1).X - 15 / fattscreen * Sin(Angolo)
                        pt3d(1).Y = .Vertex(1).Y - 15 / fattscreen * Cos(Angolo)

                        '------------------------------------------------------------------------------
                        '   QUOTA PUNTO ROTAZIONE TESTO
                        '------------------------------------------------------------------------------
                        If SiPuntoSel(pt3d(1).X, pt3d(1).Y, cdsx, cdsy, Dim_sa) Then
                            ' A hit on this handle reports Vertex(1) itself as reference, not the
                            ' handle position, and Snap_Sub_i 1 names that vertex.
                            TipoGrips = 49
                            Call MemPunto3D(P1ClickX, P1ClickY, P1ClickZ, .Vertex(1)) 'Identifica il punto di inserimento
                            Snap_i = i
                            Snap_Sub_i = 1

                            Exit Sub
                        End If

                        ' Direction of the last segment, from vertex Num-1 to vertex Num. This
                        ' step and the handle after it assume Num is at least 2.
                        pt3d(1).X = .Vertex(.Num).X - .Vertex(.Num - 1).X
                        pt3d(1).Y = .Vertex(.Num).Y - .Vertex(.Num - 1).Y
                        Call thp.Azimut(pt3d(1).X, pt3d(1).Y, Angolo) 'angolo rotazione
                        ' Here the offset is added, so the handle sits 15 / fattscreen beyond the
                        ' last vertex, continuing the last segment's direction as given by Azimut.
                        pt3d(1).X = .Vertex(.Num).X + 15 / fattscreen * Sin(Angolo)
                        pt3d(1).Y = .Vertex(.Num).Y + 15 / fattscreen * Cos(Angolo)

                        '------------------------------------------------------------------------------
                        '   QUOTA PUNTO ROTAZIONE TESTO
                        '------------------------------------------------------------------------------
                        If SiPuntoSel(pt3d(1).X, pt3d(1).Y, cdsx, cdsy, Dim_sa) Then
                            ' A hit reports the last vertex as reference and Num as Snap_Sub_i,
                            ' matching grip 49 at the other end.
                            TipoGrips = 50
                            Call MemPunto3D(P1ClickX, P1ClickY, P1ClickZ, .Vertex(.Num)) 'Identifica il punto di inserimento
                            Snap_i = i
                            Snap_Sub_i = .Num

                            Exit Sub
                        End If
                        '-----------------------------------------
                        For k = 1 To .Num - 1
                            ' Midpoint of segment k, between vertex k and k+1. Example: vertices
                            ' (0,0,0) and (6,2,4) give (3,1,2). The loop runs Num-1 times, once
                            ' per segment.
                            pt3d(1).X = (.Vertex(k).X + .Vertex(k + 1).X) / 2
                            pt3d(1).Y = (.Vertex(k).Y + .Vertex(k + 1).Y) / 2
                            pt3d(1).Z = (.Vertex(k).Z + .Vertex(k + 1).Z) / 2

                            '------------------------------------------------------------------------------
                            '   QUOTA PUNTO INSERIMENTO NUOVO VERTICE
                            '------------------------------------------------------------------------------
                            If SiPuntoSel(pt3d(1).X, pt3d(1).Y, cdsx, cdsy, Dim_sa) Then
                                ' Code 57 with Snap_Sub_i k marks a point between vertex k and
                                ' k+1. These midpoints are tested after every vertex, centroid and
                                ' end handle.
                                TipoGrips = 57
                                Call MemPunto3D(P1ClickX, P1ClickY, P1ClickZ, pt3d(1)) 'Identifica il punto di inserimento
                                Snap_i = i
                                Snap_Sub_i = k
                                Exit Sub
                            End If
                        Next k

                        '---------------------------------------------------------------------------------------
                        '   9 - TRIANGOLO
                        '---------------------------------------------------------------------------------------
                    Case 9 'triangolo
                        '---------------------------------
                        ' punti centrali vertici
                        For k = 1 To 3
                            '-----------------------------------------------------------------------------
                            '   PUNTO VERTICE
                            '------------------------------------------------------------------------------
                            pt3d(1).X = .Vertex(k).X
                            pt3d(1).Y = .Vertex(k).Y
                            pt3d(1).Z = .Vertex(k).Z
                            ' The triangle always uses Vertex(1) to Vertex(3), whatever Num holds.
                            ' A vertex hit reports code 28 and k as Snap_Sub_i.
                            If SiPuntoSel(pt3d(1).X, pt3d(1).Y, cdsx, cdsy, Dim_sa) Then
                                TipoGrips = 28
                                Call MemPunto3D(P1ClickX, P1ClickY, P1ClickZ, pt3d(1)) 'Identifica il punto di inserimento
                                Snap_i = i
                                Snap_Sub_i = k
                                Exit Sub
                            End If
                        Next k
                        '-----------
                        pt3d(1).X = (.Vertex(1).X + .Vertex(2).X + .Vertex(3).X) / 3
                        ' The centroid is the plain average of the three vertices. Example: (0,0),
                        ' (3,0) and (0,3) give (1,1).
                        pt3d(1).Y = (.Vertex(1).Y + .Vertex(2).Y + .Vertex(3).Y) / 3
                        pt3d(1).Z = (.Vertex(1).Z + .Vertex(2).Z + .Vertex(3).Z) / 3
                        '------------------------------------------------------------------------------
                        '   QUOTA PUNTO CENTRALE BARICENTRO TRIANGOLO
                        '------------------------------------------------------------------------------
                        If SiPuntoSel(pt3d(1).X, pt3d(1).Y, cdsx, cdsy, Dim_sa) Then
                            ' The centroid grip is tested only after all three vertices miss, with
                            ' code 29 without CtrlPress and 30 with it.
                            If CtrlPress = False Then
                                TipoGrips = 29
                            Else
                                TipoGrips = 30
                            End If

                            Call MemPunto3D(P1ClickX, P1ClickY, P1ClickZ, pt3d(1)) 'Identifica il punto di inserimento
                            Snap_i = i
                            Snap_Sub_i = 0
                            Exit Sub
                        End If

                        '---------------------------------------------------------------------------------------
                        '   10 - FRECCIA
                        '---------------------------------------------------------------------------------------
                    Case 10 'freccia
                        pt3d(1).X = .Vertex(1).X
                        pt3d(1).Y = .Vertex(1).Y
                        pt3d(1).Z = .Vertex(1).Z
                        ' Second arrow grip: half of Vertex(0).X away from Vertex(1), at angle
                        ' Vertex(2).Y plus PI/2. Example: Vertex(0).X 4, Vertex(2).Y 0 and
                        ' Vertex(1) at (1,1) give (3,1).
                        pt3d(2).X = .Vertex(1).X + .Vertex(0).X * 0.5 * Sin(.Vertex(2).Y + PI / 2)
                        pt3d(2).Y = .Vertex(1).Y + .Vertex(0).X * 0.5 * Cos(.Vertex(2).Y + PI / 2)
                        pt3d(2).Z = .Vertex(1).Z
                        '------------------------------------------------------------------------------
                        '   QUOTA PUNTO VERTICE INIZIALE
                        '------------------------------------------------------------------------------
                        If SiPuntoSel(pt3d(1).X, pt3d(1).Y, cdsx, cdsy, Dim_sa) Then
                            ' The start point Vertex(1) is tested first, with code 16 or 17
                            ' depending on CtrlPress.
                            If CtrlPress = False Then
                                TipoGrips = 16
                            Else
                                TipoGrips = 17
                            End If

                            Call MemPunto3D(P1ClickX, P1ClickY, P1ClickZ, pt3d(1)) 'Identifica il punto di inserimento
                            Snap_i = i
                            Snap_Sub_i = 0
                            Exit Sub
                            '------------------------------------------------------------------------------
                            '   QUOTA RAGGIO
                            '------------------------------------------------------------------------------
                        ElseIf SiPuntoSel(pt3d(2).X, pt3d(2).Y, cdsx, cdsy, Dim_sa) Then
                            ' A hit on the second grip gives code 31 but passes the start point,
                            ' not the grip itself, as reference.
                            TipoGrips = 31
                            Call MemPunto3D(P1ClickX, P1ClickY, P1ClickZ, pt3d(1)) 'Identifica il punto di inserimento
                            Snap_i = i
                            Snap_Sub_i = 0
                            Exit Sub
                        End If

                        '------------------------------------------------------------------------------
                        '   7 - AREA
                        '------------------------------------------------------------------------------
                    Case 7 'area
                        '-----------------------------------------
                        For k = 1 To .Num
                            ' Area vertices are tested like polyline vertices, reporting code 18
                            ' and the 1-based vertex index k.
                            pt3d(1).X = .Vertex(k).X
                            pt3d(1).Y = .Vertex(k).Y
                            pt3d(1).Z = .Vertex(k).Z
                            '------------------------------------------------------------------------------
                            '   QUOTA PUNTI VERTICE
                            '------------------------------------------------------------------------------
                            If SiPuntoSel(pt3d(1).X, pt3d(1).Y, cdsx, cdsy, Dim_sa) Then
                                TipoGrips = 18
                                Call MemPunto3D(P1ClickX, P1ClickY, P1ClickZ, pt3d(1)) 'Identifica il punto di inserimento
                                Snap_i = i
                                Snap_Sub_i = k
                                Exit Sub
                            End If
                        Next k

                        '----------------------------
                        'punto baricentrico
                        BaricPoliline(entita, pt3d(1).X, pt3d(1).Y, pt3d(1).Z)
                        '------------------------------------------------------------------------------
                        '   QUOTA PUNTO CENTRALE BARICENTRO
                        '------------------------------------------------------------------------------
                        If SiPuntoSel(pt3d(1).X, pt3d(1).Y, cdsx, cdsy, Dim_sa) Then

                            ' The area centroid uses code 19 without CtrlPress and 20 with it, and
                            ' is reached only after every vertex missed.
                            If CtrlPress = False Then
                                TipoGrips = 19
                            Else
                                TipoGrips = 20
                            End If

                            Call MemPunto3D(P1ClickX, P1ClickY, P1ClickZ, pt3d(1)) 'Identifica il punto di inserimento
                            Snap_i = i
                            Snap_Sub_i = 0
                            Exit Sub
                        End If
                        '---------------------------------------------------------------------------------------
                        '   11 - ARCO DI ELLISSI
                        '---------------------------------------------------------------------------------------
                    Case 11 'arco di ellissi
                        'seleziona l'arco 
                        '--------------------------------------------
                        ' Coordinate punti caratteristici
                        '--------------------------------------------
                        pt3d(1).X = .Vertex(1).X
                        pt3d(1).Y = .Vertex(1).Y
                        pt3d(1).Z = .Vertex(1).Z

                        pt3d(2).X = .Vertex(2).X        ' punto per raggi maggiore
                        pt3d(2).Y = .Vertex(2).Y
                        pt3d(2).Z = .Vertex(2).Z

                        ' Midpoint between Vertex(1) and Vertex(2), which becomes grip 36 or 37.
                        pt3d(3).X = (pt3d(1).X + pt3d(2).X) / 2
                        pt3d(3).Y = (pt3d(1).Y + pt3d(2).Y) / 2
                        pt3d(3).Z = (pt3d(1).Z + pt3d(2).Z) / 2

                        '-------------------------------------------
                        'calcola il raggio medio e il punto del raggio minore
                        Call thp.Azimut(.Vertex(2).X - .Vertex(1).X, .Vertex(2).Y - .Vertex(1).Y, Angolo)
                        ' Both bounds are inclusive: Angolo from 0 to PI puts the fourth point at
                        ' Vertex(2) plus the Vertex(0) offset, any other value puts it at
                        ' Vertex(1) minus that offset.
                        If Angolo >= 0 And Angolo <= PI Then
                            ' Example: Vertex(2) at (10,0) and Vertex(0) at (0,3) give (10,3); in
                            ' the other branch, with Vertex(1) at (0,0), the point is (0,-3).
                            pt3d(4).X = pt3d(2).X + .Vertex(0).X
                            pt3d(4).Y = pt3d(2).Y + .Vertex(0).Y
                            pt3d(4).Z = pt3d(2).Z
                        Else
                            pt3d(4).X = pt3d(1).X - .Vertex(0).X
                            pt3d(4).Y = pt3d(1).Y - .Vertex(0).Y
                            pt3d(4).Z = pt3d(1).Z
                        End If

                        '------------------------------------------------------------------------------
                        '   QUOTA PUNTO RAGGIO PER PUNTI NOTEVOLI
                        '------------------------------------------------------------------------------
                        If SiPuntoSel(pt3d(1).X, pt3d(1).Y, cdsx, cdsy, Dim_sa) Then
                            ' Picking either end passes the other end as reference: code 34 on
                            ' Vertex(1) passes Vertex(2), code 35 on Vertex(2) passes Vertex(1),
                            ' as with the line ends.
                            TipoGrips = 34
                            Call MemPunto3D(P1ClickX, P1ClickY, P1ClickZ, pt3d(2)) 'Identifica il punto di inserimento
                            Snap_i = i
                            Snap_Sub_i = 0
                            Exit Sub
                        ElseIf SiPuntoSel(pt3d(2).X, pt3d(2).Y, cdsx, cdsy, Dim_sa) Then
                            TipoGrips = 35
                            Call MemPunto3D(P1ClickX, P1ClickY, P1ClickZ, pt3d(1)) 'Identifica il punto di inserimento
                            Snap_i = i
                            Snap_Sub_i = 0
                            Exit Sub
                        ElseIf SiPuntoSel(pt3d(3).X, pt3d(3).Y, cdsx, cdsy, Dim_sa) Then
                            ' The midpoint reports itself as reference, with code 36 or 37
                            ' depending on CtrlPress.
                            If CtrlPress = False Then
                                TipoGrips = 36
                            Else
                                TipoGrips = 37
                            End If

                            Call MemPunto3D(P1ClickX, P1ClickY, P1ClickZ, pt3d(3)) 'Identifica il punto di inserimento
                            Snap_i = i
                            Snap_Sub_i = 0
                            Exit Sub
                        ElseIf SiPuntoSel(pt3d(4).X, pt3d(4).Y, cdsx, cdsy, Dim_sa) Then
                            ' The offset point (code 38) reports itself. It is tested after both
                            ' ends and the midpoint, so it loses to them when they coincide.
                            TipoGrips = 38
                            Call MemPunto3D(P1ClickX, P1ClickY, P1ClickZ, pt3d(4)) 'Identifica il punto di inserimento
                            Snap_i = i
                            Snap_Sub_i = 0
                            Exit Sub
                        End If
                        '---------------------------------------
                        ' punto angolo rotazione simbolo
                        'punto rotazione testo e scala testo
                        pt3d(1).X = .Vertex(2).X - .Vertex(1).X
                        pt3d(1).Y = .Vertex(2).Y - .Vertex(1).Y
                        ' Azimut of the vector from Vertex(1) to Vertex(2); this Angolo is used
                        ' for both rotation handles that follow.
                        Call thp.Azimut(pt3d(1).X, pt3d(1).Y, Angolo) 'angolo rotazione
                        ' The first handle sits 15 / fattscreen behind Vertex(1), opposite the
                        ' Sin/Cos direction of Angolo.
                        pt3d(1).X = .Vertex(1).X - 15 / fattscreen * Sin(Angolo)
                        pt3d(1).Y = .Vertex(1).Y - 15 / fattscreen * Cos(Angolo)

                        '------------------------------------------------------------------------------
                        '   QUOTA PUNTO ROTAZIONE FIGURA
                        '------------------------------------------------------------------------------
                        If SiPuntoSel(pt3d(1).X, pt3d(1).Y, cdsx, cdsy, Dim_sa) Then
                            ' Code 55 reports Vertex(1) as reference and 1 in Snap_Sub_i.
                            TipoGrips = 55
                            Call MemPunto3D(P1ClickX, P1ClickY, P1ClickZ, .Vertex(1)) 'Identifica il punto di inserimento
                            Snap_i = i
                            Snap_Sub_i = 1
                            Exit Sub
                        End If
                        ' arco di ellissi ( ultimo punto per scala punto 2 )
                        pt3d(1).X = .Vertex(2).X + 15 / fattscreen * Sin(Angolo)
                        ' Angolo is not recomputed, so this handle lies 15 / fattscreen beyond
                        ' Vertex(2) along the same direction, mirroring the handle behind
                        ' Vertex(1).
                        pt3d(1).Y = .Vertex(2).Y + 15 / fattscreen * Cos(Angolo)

                        '------------------------------------------------------------------------------
                        '   QUOTA PUNTO ROTAZIONE FIGURA
                        '------------------------------------------------------------------------------
                        If SiPuntoSel(pt3d(1).X, pt3d(1).Y, cdsx, cdsy, Dim_sa) Then
                            ' Code 56 reports Vertex(2) and Snap_Sub_i 2.
                            TipoGrips = 56
                            Call MemPunto3D(P1ClickX, P1ClickY, P1ClickZ, .Vertex(2)) 'Identifica il punto di inserimento
                            Snap_i = i
                            Snap_Sub_i = 2
                            Exit Sub
                        End If

                        '------------------------------------------------------------------------------
                        '   12 - QUADRELLO RETTANGOLARE
                        '------------------------------------------------------------------------------
                    Case 12 'quadrello rettangolare
                        'rettangolo
                        pt3d(1).X = .Vertex(1).X 'primo vertice
                        ' Only X and Y are copied for this type, from Vertex(1), 2, 7, 8 and 9.
                        ' The entity must therefore hold at least nine vertices.
                        pt3d(1).Y = .Vertex(1).Y

                        pt3d(2).X = .Vertex(2).X  'diagonale
                        pt3d(2).Y = .Vertex(2).Y

                        pt3d(3).X = .Vertex(7).X 'punto 2di inserimento
                        pt3d(3).Y = .Vertex(7).Y

                        pt3d(4).X = .Vertex(8).X 'toleranza alto
                        pt3d(4).Y = .Vertex(8).Y

                        pt3d(5).X = .Vertex(9).X 'verso con la diretta
                        pt3d(5).Y = .Vertex(9).Y

                        '------------------------------------------------------------------------------
                        '   QUOTA PRIMO VERTICE
                        '------------------------------------------------------------------------------
                        If SiPuntoSel(pt3d(1).X, pt3d(1).Y, cdsx, cdsy, Dim_sa) Then
                            ' These grips write P1ClickX/Y and P2ClickX/Y directly instead of
                            ' calling MemPunto3D. P1ClickZ and P2ClickZ keep whatever the caller
                            ' passed in.
                            TipoGrips = 23
                            P1ClickX = (pt3d(3).X)
                            P1ClickY = (pt3d(3).Y)

                            P2ClickX = (pt3d(4).X)
                            P2ClickY = (pt3d(4).Y)

                            Snap_i = i
                            Snap_Sub_i = 0
                            Exit Sub
                            '------------------------------------------------------------------------------
                            '   QUOTA DIAGONALE
                            '------------------------------------------------------------------------------
                        ElseIf SiPuntoSel(pt3d(2).X, pt3d(2).Y, cdsx, cdsy, Dim_sa) Then
                            ' The diagonal point reports the same pair as the first vertex (slot 3
                            ' in P1, slot 4 in P2); only TipoGrips 24 tells the two apart.
                            TipoGrips = 24
                            P1ClickX = (pt3d(3).X)
                            P1ClickY = (pt3d(3).Y)

                            P2ClickX = (pt3d(4).X)
                            P2ClickY = (pt3d(4).Y)
                            Snap_i = i
                            Snap_Sub_i = 0
                            Exit Sub
                            '------------------------------------------------------------------------------
                            '   QUOTA SECONDO PUNTO INSERIMENTO
                            '------------------------------------------------------------------------------
                        ElseIf SiPuntoSel(pt3d(3).X, pt3d(3).Y, cdsx, cdsy, Dim_sa) Then
                            ' This grip and the two after it write only P1, each using the point
                            ' hit as reference; P2 keeps its incoming values.
                            TipoGrips = 25
                            P1ClickX = (pt3d(3).X)
                            P1ClickY = (pt3d(3).Y)
                            Snap_i = i
                            Snap_Sub_i = 0
                            Exit Sub
                        ElseIf SiPuntoSel(pt3d(4).X, pt3d(4).Y, cdsx, cdsy, Dim_sa) Then
                            '------------------------------------------------------------------------------
                            '   QUOTA PUNTO TOLLERANZA ALTO
                            '------------------------------------------------------------------------------
                            TipoGrips = 26
                            ' The point from Vertex(8) gives code 26 with itself in P1.
                            P1ClickX = (pt3d(4).X)
                            P1ClickY = (pt3d(4).Y)
                            Snap_i = i
                            Snap_Sub_i = 0
                            Exit Sub
                        ElseIf SiPuntoSel(pt3d(5).X, pt3d(5).Y, cdsx, cdsy, Dim_sa) Then
                            '------------------------------------------------------------------------------
                            '   QUOTA PUNTO DIREZIONE DI LETTURA
                            '------------------------------------------------------------------------------
                            TipoGrips = 27
                            ' The point from Vertex(9) gives code 27 with itself in P1.
                            P1ClickX = (pt3d(5).X)
                            P1ClickY = (pt3d(5).Y)
                            Snap_i = i
                            Snap_Sub_i = 0
                            Exit Sub
                        End If

                        '---------------------------------------------------------------------------------------
                        '   13 - SPLINE APERTA
                        '---------------------------------------------------------------------------------------
                    Case 13
                        '------------------------------------------
                        For k = 1 To .Num  ' tutti i punti
                            ' Open spline vertices report code 39 and the 1-based vertex index k.
                            pt3d(1).X = .Vertex(k).X
                            pt3d(1).Y = .Vertex(k).Y
                            pt3d(1).Z = .Vertex(k).Z
                            '------------------------------------------------------------------------------
                            '   QUOTA PUNTI VERTICE
                            '------------------------------------------------------------------------------
                            If SiPuntoSel(pt3d(1).X, pt3d(1).Y, cdsx, cdsy, Dim_sa) Then
                                TipoGrips = 39
                                Call MemPunto3D(P1ClickX, P1ClickY, P1ClickZ, pt3d(1)) 'Identifica il punto di inserimento
                                Snap_i = i
                                Snap_Sub_i = k
                                Exit Sub
                            End If
                        Next k
                        '----------------------------
                        'punto baricentrico
                        BaricPoliline(entita, pt3d(1).X, pt3d(1).Y, pt3d(1).Z)

                        ' The centroid follows all vertex tests, with code 40 or 41 depending on
                        ' CtrlPress.
                        If SiPuntoSel(pt3d(1).X, pt3d(1).Y, cdsx, cdsy, Dim_sa) Then
                            If CtrlPress = False Then
                                TipoGrips = 40
                            Else
                                TipoGrips = 41
                            End If

                            Call MemPunto3D(P1ClickX, P1ClickY, P1ClickZ, pt3d(1)) 'Identifica il punto di inserimento
                            Snap_i = i
                            Snap_Sub_i = 0

                            Exit Sub
                        End If
                        '-----------------------------------
                        ' VERSO DI LETTURA LEGENDA
                        Call thp.Azimut(.Vertex(.Num).X - .Vertex(.Num - 1).X, .Vertex(.Num).Y - .Vertex(.Num - 1).Y, Angolo)
                        ' The choice follows the direction of the last segment. From 0 to PI
                        ' inclusive, the point goes past the last vertex (Vertex(Num) plus
                        ' Vertex(0)); otherwise it goes before the first vertex (Vertex(1) minus
                        ' Vertex(0)). Example: Vertex(0) at (2,1) and last vertex at (5,5) give
                        ' (7,6).
                        If Angolo >= 0 And Angolo <= PI Then
                            pt3d(1).X = .Vertex(.Num).X + .Vertex(0).X
                            pt3d(1).Y = .Vertex(.Num).Y + .Vertex(0).Y
                        Else
                            pt3d(1).X = .Vertex(1).X - .Vertex(0).X
                            pt3d(1).Y = .Vertex(1).Y - .Vertex(0).Y
                        End If
                        '------------------------------------------------------------------------------
                        '   QUOTA PUNTO VERSO LETTURA LEGENDA
                        '------------------------------------------------------------------------------
                        If SiPuntoSel(pt3d(1).X, pt3d(1).Y, cdsx, cdsy, Dim_sa) Then
                            ' Code 42 reports the computed point itself, with Snap_Sub_i 0.
                            TipoGrips = 42
                            Call MemPunto3D(P1ClickX, P1ClickY, P1ClickZ, pt3d(1)) 'Identifica il punto di inserimento
                            Snap_i = i
                            Snap_Sub_i = 0
                            Exit Sub
                        End If

                        '----------------------------------------
                        ' punto angolo rotazione simbolo
                        'punto rotazione testo e scala testo
                        pt3d(1).X = .Vertex(2).X - .Vertex(1).X
                        pt3d(1).Y = .Vertex(2).Y - .Vertex(1).Y
                        ' The direction of the first segment is recomputed here, because Angolo
                        ' still holds the last-segment value from the step above.
                        Call thp.Azimut(pt3d(1).X, pt3d(1).Y, Angolo) 'angolo rotazione
                        ' Handle 15 / fattscreen behind the first vertex, built like the one for
                        ' Case 8.
                        pt3d(1).X = .Vertex(1).X - 15 / fattscreen * Sin(Angolo)
                        pt3d(1).Y = .Vertex(1).Y - 15 / fattscreen * Cos(Angolo)

                        '------------------------------------------------------------------------------
                        '   QUOTA PUNTO ROTAZIONE TESTO
                        '------------------------------------------------------------------------------
                        If SiPuntoSel(pt3d(1).X, pt3d(1).Y, cdsx, cdsy, Dim_sa) Then
                            ' Code 51 reports Vertex(1) and Snap_Sub_i 1.
                            TipoGrips = 51
                            Call MemPunto3D(P1ClickX, P1ClickY, P1ClickZ, .Vertex(1)) 'Identifica il punto di inserimento
                            Snap_i = i
                            Snap_Sub_i = 1
                            Exit Sub
                        End If
                        ' ultimo punto per scala punto 2
                        pt3d(1).X = .Vertex(.Num).X - .Vertex(.Num - 1).X
                        pt3d(1).Y = .Vertex(.Num).Y - .Vertex(.Num - 1).Y
                        ' The last segment direction is computed again from scratch, so this
                        ' handle does not depend on the earlier Angolo values.
                        Call thp.Azimut(pt3d(1).X, pt3d(1).Y, Angolo) 'angolo rotazione
                        pt3d(1).X = .Vertex(.Num).X + 15 / fattscreen * Sin(Angolo)
                        pt3d(1).Y = .Vertex(.Num).Y + 15 / fattscreen * Cos(Angolo)

                        '------------------------------------------------------------------------------
                        '   QUOTA PUNTO ROTAZIONE TESTO
                        '------------------------------------------------------------------------------
                        If SiPuntoSel(pt3d(1).X, pt3d(1).Y, cdsx, cdsy, Dim_sa) Then
                            ' Code 52 reports the last vertex and Num, so the caller gets both the
                            ' point and its index.
                            TipoGrips = 52
                            Call MemPunto3D(P1ClickX, P1ClickY, P1ClickZ, .Vertex(.Num)) 'Identifica il punto di inserimento
                            Snap_i = i
                            Snap_Sub_i = .Num

                            Exit Sub
                        End If
                        ' verifica inserimento nuovo vertice
                        For k = 1 To .Num - 1
                            ' Segment midpoints are tested last. Code 58 with Snap_Sub_i k refers
                            ' to the segment between vertex k and k+1, as code 57 does for Case 8.
                            pt3d(1).X = (.Vertex(k).X + .Vertex(k + 1).X) / 2
                            pt3d(1).Y = (.Vertex(k).Y + .Vertex(k + 1).Y) / 2
                            pt3d(1).Z = (.Vertex(k).Z + .Vertex(k + 1).Z) / 2
                            '------------------------------------------------------------------------------
                            '   QUOTA PUNTO INSERIMENTO NUOVO VERTICE
                            '------------------------------------------------------------------------------
                            If SiPuntoSel(pt3d(1).X, pt3d(1).Y, cdsx, cdsy, Dim_sa) Then
                                TipoGrips = 58
                                Call MemPunto3D(P1ClickX, P1ClickY, P1ClickZ, pt3d(1)) 'Identifica il punto di inserimento
                                Snap_i = i
                                Snap_Sub_i = k
                                Exit Sub
                            End If
                        Next k
                        '------------------------------------------------------------------------------
                        '   14
                        '------------------------------------------------------------------------------
                    Case 14

                        '' punto valori resistenza
                        If SiPuntoSel(.Vertex(2).X, .Vertex(2).Y, cdsx, cdsy, Dim_sa) Then
                            ' This type offers only two grips, at Vertex(2) and Vertex(7). Each is
                            ' tested directly without pt3d and passed as the reference point, so
                            ' the entity needs at least seven vertices.
                            TipoGrips = 43
                            Call MemPunto3D(P1ClickX, P1ClickY, P1ClickZ, .Vertex(2)) 'Identifica il punto di inserimento
                            Snap_i = i
                            Snap_Sub_i = 0
                            Exit Sub


                            '----------------------------------------------
                            'centro testo
                        ElseIf SiPuntoSel(.Vertex(7).X, .Vertex(7).Y, cdsx, cdsy, Dim_sa) Then
                            ' Vertex(7) is tested only when Vertex(2) missed, and gives code 44.
                            TipoGrips = 44
                            Call MemPunto3D(P1ClickX, P1ClickY, P1ClickZ, .Vertex(7)) 'Identifica il punto di inserimento
                            Snap_i = i
                            Snap_Sub_i = 0
                            Exit Sub
                        End If

                        '------------------------------------------------------------------------------
                        '   15 - SPLINE CHIUSA
                        '------------------------------------------------------------------------------
                    Case 15
                        ' vertici
                        '------------------------------------------
                        For k = 1 To .Num  ' tutti i punti
                            ' Closed spline vertices report code 45 and the 1-based vertex index.
                            pt3d(1).X = .Vertex(k).X
                            pt3d(1).Y = .Vertex(k).Y
                            pt3d(1).Z = .Vertex(k).Z
                            '------------------------------------------------------------------------------
                            '   QUOTA PUNTI VERTICE
                            '------------------------------------------------------------------------------
                            If SiPuntoSel(pt3d(1).X, pt3d(1).Y, cdsx, cdsy, Dim_sa) Then
                                TipoGrips = 45
                                Call MemPunto3D(P1ClickX, P1ClickY, P1ClickZ, pt3d(1)) 'Identifica il punto di inserimento
                                Snap_i = i
                                Snap_Sub_i = k
                                Exit Sub
                            End If
                        Next k
                        '------------------------------------------------------------------------------
                        '   QUOTA PUNTO CENTRALE BARICENTRO POLILINEA CHIUSA
                        '------------------------------------------------------------------------------
                        ' punto baricentrico
                        Call BaricPoliline(entita, pt3d(1).X, pt3d(1).Y, pt3d(1).Z)
                        ' The centroid uses code 46 without CtrlPress and 47 with it.
                        If SiPuntoSel(pt3d(1).X, pt3d(1).Y, cdsx, cdsy, Dim_sa) Then
                            If CtrlPress = False Then
                                TipoGrips = 46
                            Else
                                TipoGrips = 47
                            End If

                            Call MemPunto3D(P1ClickX, P1ClickY, P1ClickZ, pt3d(1)) 'Identifica il punto di inserimento
                            Snap_i = i
                            Snap_Sub_i = 0
                            Exit Sub
                        End If

                        '-----------------------------------
                        ' PUNTO ROTAZIONE FIGURA
                        pt3d(1).X = .Vertex(1).X + .Vertex(0).X
                        ' This point is Vertex(1) shifted by the X and Y of Vertex(0). Unlike the
                        ' rotation handles, a hit reports this shifted point itself, with code 48.
                        pt3d(1).Y = .Vertex(1).Y + .Vertex(0).Y
                        '------------------------------------------------------------------------------
                        '   QUOTA PUNTO RADIALE VETTORE NORD
                        '------------------------------------------------------------------------------
                        If SiPuntoSel(pt3d(1).X, pt3d(1).Y, cdsx, cdsy, Dim_sa) Then
                            TipoGrips = 48
                            Call MemPunto3D(P1ClickX, P1ClickY, P1ClickZ, pt3d(1)) 'Identifica il punto di inserimento
                            Snap_i = i
                            Snap_Sub_i = 0
                            Exit Sub
                        End If

                        '----------------------------------------
                        ' punto angolo rotazione simbolo
                        'punto rotazione testo e scala testo
                        pt3d(1).X = .Vertex(2).X - .Vertex(1).X
                        pt3d(1).Y = .Vertex(2).Y - .Vertex(1).Y
                        Call thp.Azimut(pt3d(1).X, pt3d(1).Y, Angolo) 'angolo rotazione
                        ' Handle 15 / fattscreen behind Vertex(1) along the first segment
                        ' direction, as in Case 8 and 13.
                        pt3d(1).X = .Vertex(1).X - 15 / fattscreen * Sin(Angolo)
                        pt3d(1).Y = .Vertex(1).Y - 15 / fattscreen * Cos(Angolo)

                        '------------------------------------------------------------------------------
                        '   QUOTA PUNTO ROTAZIONE TESTO
                        '------------------------------------------------------------------------------
                        If SiPuntoSel(pt3d(1).X, pt3d(1).Y, cdsx, cdsy, Dim_sa) Then
                            ' Code 53 reports Vertex(1) and Snap_Sub_i 1.
                            TipoGrips = 53
                            Call MemPunto3D(P1ClickX, P1ClickY, P1ClickZ, .Vertex(1)) 'Identifica il punto di inserimento
                            Snap_i = i
                            Snap_Sub_i = 1
                            Exit Sub
                        End If

                        ' ultimo punto per scala punto 2
                        pt3d(1).X = .Vertex(.Num).X - .Vertex(.Num - 1).X
                        pt3d(1).Y = .Vertex(.Num).Y - .Vertex(.Num - 1).Y
                        Call thp.Azimut(pt3d(1).X, pt3d(1).Y, Angolo) 'angolo rotazione
                        ' Handle past the last vertex along the last segment direction. As in the
                        ' other spline cases, this assumes Num is at least 2.
                        pt3d(1).X = .Vertex(.Num).X + 15 / fattscreen * Sin(Angolo)
                        pt3d(1).Y = .Vertex(.Num).Y + 15 / fattscreen * Cos(Angolo)

                        '------------------------------------------------------------------------------
                        '   QUOTA PUNTO ROTAZIONE TESTO
                        '------------------------------------------------------------------------------
                        If SiPuntoSel(pt3d(1).X, pt3d(1).Y, cdsx, cdsy, Dim_sa) Then
                            ' Code 54 reports the last vertex and Num. No segment midpoint grips
                            ' follow for this type, so no insertion code is produced here.
                            TipoGrips = 54
                            Call MemPunto3D(P1ClickX, P1ClickY, P1ClickZ, .Vertex(.Num)) 'Identifica il punto di inserimento
                            Snap_i = i
                            Snap_Sub_i = .Num
                            Exit Sub
                        End If
                        '----------------------------------------------
                    End Select
                End If
            End With
        Next i

    End Sub

#End Region


#End Region

End Class

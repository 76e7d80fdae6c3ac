' Holds commands and helpers of the rito form for 3D faces, heights and entity listing. A two-step
' command swaps the shared edge of two triangular faces. Three helpers give a point a Z from a
' loaded grid, from a face under the point or from the active work plane. Others compute face
' areas, cut self-crossing loops out of polylines, send a picked rectangle to CalcDTM.DTMdaSRTM3,
' and list or preview entity data. The interactive commands are step machines driven by VarCmdS:
' each call handles one user input, then advances or resets the step and updates LblIstruz with
' the next prompt, while selection state such as Sel flags and LocalVarInteger(0) persists between
' calls.
Imports CubeOffice
Imports CubeDoc
Imports CubeDoc.Types

Namespace Global.CubeOffice
Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm

#Region " Inverti Facce in 3D"

    ''' <summary>
    ''' Two-step command on type-9 entities. The first call stores the first face's index and marks
    ''' that face selected. The second call compares the second face's vertices with it. When they
    ''' share exactly two vertices and pass the intersection test, both faces are rewritten so the
    ''' shared edge is replaced by the edge joining their unshared vertices; undo data is written
    ''' before any vertex changes.
    ''' </summary>
    Private Sub InvertiFacce3D(ByVal StriCmd As String, ByVal entGrafiche As CubeEntDisPianta)
        Dim Pto3D As co3d, Click1 As Short, Index1 As Integer, Index2 As Integer, Q3 As Short
        Dim XP As Double, YP As Double

        If VarCmdS = 1 Then
            If SelezionaSingolaEntCAD(entGrafiche, StriCmd, Click1, Index1, Index2, Pto3D) = True Then
                If Index1 > 0 Then
                    Dim ent1 = entGrafiche.EntDisPiantaByIndex(Index1)
                    If ent1.Tipo = 9 Then 'Se l'entità trovata è una Faccia3D
                        ' The index survives until step 2, which reads it back to find the first
                        ' face and to reject picking the same face twice.
                        LocalVarInteger(0) = Index1
                        ent1.Sel = True
                        EvidenziaSelezione()
                        VarCmdS = 2
                        LblIstruz.Text = MsgLoader.GetMsg(1963)
                    Else
                        MessageBox.Show(MsgLoader.GetMsg(1962), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End If
                End If
            End If
        ElseIf VarCmdS = 2 Then
            If SelezionaSingolaEntCAD(entGrafiche, StriCmd, Click1, Index1, Index2, Pto3D) = True Then
                If Index1 > 0 Then
                    If LocalVarInteger(0) = Index1 Then
                        MessageBox.Show(MsgLoader.GetMsg(1964), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Else
                        Dim ent1 = entGrafiche.EntDisPiantaByIndex(Index1)
                        If ent1.Tipo = 9 Then 'Se l'entità trovata è una Faccia3D
                            ' Vert(1..4) collects matched vertex pairs two slots at a time, with
                            ' odd slots holding ent1's vertex number and even slots ent2's. Q3
                            ' counts filled slots, so Q3 = 4 means exactly two shared vertices.
                            ' Vert(5) and Vert(6) later get each face's remaining vertex, and any
                            ' slot never set stays 0.
                            Dim Vert(6) As Short, cc As Integer, ent2 = entGrafiche.EntDisPiantaByIndex(LocalVarInteger(0))
                            ' All nine pairings of ent1's and ent2's vertices are tested in turn,
                            ' comparing X and Y only within Teta; Z is ignored. Example: ent1
                            ' vertex 1 on ent2 vertex 3 and ent1 vertex 3 on ent2 vertex 2 give
                            ' Vert(1)=1, Vert(2)=3, Vert(3)=3, Vert(4)=2.
                            If System.Math.Abs(ent1.Vertex(1).x - ent2.Vertex(1).x) < Teta And System.Math.Abs(ent1.Vertex(1).y - ent2.Vertex(1).y) < Teta Then
                                Q3 = Q3 + 2
                                ' A third coinciding vertex pushes Q3 to 6, so the two faces do
                                ' not share just one edge and the command stops with a warning.
                                If Q3 > 4 Then
                                    MessageBox.Show(MsgLoader.GetMsg(1965), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                    Exit Sub
                                End If
                                Vert(Q3 - 1) = 1
                                Vert(Q3) = 1
                            End If
                            If System.Math.Abs(ent1.Vertex(2).x - ent2.Vertex(2).x) < Teta And System.Math.Abs(ent1.Vertex(2).y - ent2.Vertex(2).y) < Teta Then
                                Q3 = Q3 + 2
                                If Q3 > 4 Then
                                    MessageBox.Show(MsgLoader.GetMsg(1965), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                    Exit Sub
                                End If
                                Vert(Q3 - 1) = 2
                                Vert(Q3) = 2
                            End If
                            If System.Math.Abs(ent1.Vertex(3).x - ent2.Vertex(3).x) < Teta And System.Math.Abs(ent1.Vertex(3).y - ent2.Vertex(3).y) < Teta Then
                                Q3 = Q3 + 2
                                If Q3 > 4 Then
                                    MessageBox.Show(MsgLoader.GetMsg(1965), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                    Exit Sub
                                End If
                                Vert(Q3 - 1) = 3
                                Vert(Q3) = 3
                            End If
                            If System.Math.Abs(ent1.Vertex(1).x - ent2.Vertex(2).x) < Teta And System.Math.Abs(ent1.Vertex(1).y - ent2.Vertex(2).y) < Teta Then
                                Q3 = Q3 + 2
                                If Q3 > 4 Then
                                    MessageBox.Show(MsgLoader.GetMsg(1965), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                    Exit Sub
                                End If
                                Vert(Q3 - 1) = 1
                                Vert(Q3) = 2
                            End If
                            If System.Math.Abs(ent1.Vertex(2).x - ent2.Vertex(1).x) < Teta And System.Math.Abs(ent1.Vertex(2).y - ent2.Vertex(1).y) < Teta Then
                                Q3 = Q3 + 2
                                If Q3 > 4 Then
                                    MessageBox.Show(MsgLoader.GetMsg(1965), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                    Exit Sub
                                End If
                                Vert(Q3 - 1) = 2
                                Vert(Q3) = 1
                            End If
                            If System.Math.Abs(ent1.Vertex(1).x - ent2.Vertex(3).x) < Teta And System.Math.Abs(ent1.Vertex(1).y - ent2.Vertex(3).y) < Teta Then
                                Q3 = Q3 + 2
                                If Q3 > 4 Then
                                    MessageBox.Show(MsgLoader.GetMsg(1965), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                    Exit Sub
                                End If
                                Vert(Q3 - 1) = 1
                                Vert(Q3) = 3
                            End If
                            If System.Math.Abs(ent1.Vertex(3).x - ent2.Vertex(1).x) < Teta And System.Math.Abs(ent1.Vertex(3).y - ent2.Vertex(1).y) < Teta Then
                                Q3 = Q3 + 2
                                If Q3 > 4 Then
                                    MessageBox.Show(MsgLoader.GetMsg(1965), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                    Exit Sub
                                End If
                                Vert(Q3 - 1) = 3
                                Vert(Q3) = 1
                            End If
                            If System.Math.Abs(ent1.Vertex(2).x - ent2.Vertex(3).x) < Teta And System.Math.Abs(ent1.Vertex(2).y - ent2.Vertex(3).y) < Teta Then
                                Q3 = Q3 + 2
                                If Q3 > 4 Then
                                    MessageBox.Show(MsgLoader.GetMsg(1965), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                    Exit Sub
                                End If
                                Vert(Q3 - 1) = 2
                                Vert(Q3) = 3
                            End If
                            If System.Math.Abs(ent1.Vertex(3).x - ent2.Vertex(2).x) < Teta And System.Math.Abs(ent1.Vertex(3).y - ent2.Vertex(2).y) < Teta Then
                                Q3 = Q3 + 2
                                If Q3 > 4 Then
                                    MessageBox.Show(MsgLoader.GetMsg(1965), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                    Exit Sub
                                End If
                                Vert(Q3 - 1) = 3
                                Vert(Q3) = 2
                            End If
                            ' The third vertex of ent1 is whichever of 1, 2, 3 is not Vert(1) or
                            ' Vert(3); with the example, 1 and 3 give Vert(5)=2. If fewer than two
                            ' pairs matched, no rule fires and Vert(5) stays 0.
                            If ((Vert(1) = 1) And (Vert(3) = 2)) Or ((Vert(1) = 2) And (Vert(3) = 1)) Then
                                Vert(5) = 3
                            End If
                            If ((Vert(1) = 2) And (Vert(3) = 3)) Or ((Vert(1) = 3) And (Vert(3) = 2)) Then
                                Vert(5) = 1
                            End If
                            If ((Vert(1) = 1) And (Vert(3) = 3)) Or ((Vert(1) = 3) And (Vert(3) = 1)) Then
                                Vert(5) = 2
                            End If
                            ' Same rule for ent2 using its matched numbers Vert(2) and Vert(4);
                            ' with the example, 3 and 2 give Vert(6)=1.
                            If ((Vert(2) = 1) And (Vert(4) = 2)) Or ((Vert(2) = 2) And (Vert(4) = 1)) Then
                                Vert(6) = 3
                            End If
                            If ((Vert(2) = 2) And (Vert(4) = 3)) Or ((Vert(2) = 3) And (Vert(4) = 2)) Then
                                Vert(6) = 1
                            End If
                            If ((Vert(2) = 1) And (Vert(4) = 3)) Or ((Vert(2) = 3) And (Vert(4) = 1)) Then
                                Vert(6) = 2
                            End If
                            ' This passes the shared edge (ent1 Vert(1) to Vert(3)) and the
                            ' segment joining the two unshared vertices. On False, or when the
                            ' faces do not share exactly two vertices, nothing is changed and the
                            ' command goes back to step 1.
                            If Q3 <> 4 OrElse fCAD.real_intersection(ent1.Vertex(Vert(1)).x, ent1.Vertex(Vert(1)).y, ent1.Vertex(Vert(3)).x, ent1.Vertex(Vert(3)).y, ent1.Vertex(Vert(5)).x, ent1.Vertex(Vert(5)).y, ent2.Vertex(Vert(6)).x, ent2.Vertex(Vert(6)).y, XP, YP) = False Then
                                ' The condition above uses OrElse, so when Q3 is not 4 the
                                ' intersection call is skipped and the zero slots in Vert are
                                ' never used as vertex indices.
                                MessageBox.Show(MsgLoader.GetMsg(1966), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                ' Rejection returns to step 1 and clears the first face's
                                ' selection, so a new pair can be picked.
                                VarCmdS = 1
                                ent2.Sel = False
                                LblIstruz.Text = MsgLoader.GetMsg(1287)
                                Exit Sub
                            Else

#Region " Scrittura del file UNDO"

                                ' The undo record is written before any vertex changes, so it
                                ' holds both faces as they were.
                                ReindirFileUndo()
                                MemUndo.Write(Convert.ToInt16(48)) 'codice che identifica il comando
                                MemUndo.Write(ThpFinCAD)
                                ' Four bytes are skipped here as a slot. After both entities are
                                ' stored, the value of cc is written back into it by seeking to
                                ' absolute offset 4, which relies on the two header writes above
                                ' taking four bytes.
                                MemUndo.Seek(4, System.IO.SeekOrigin.Current)
                                cc = 0
                                ' ent1 is stored under Index1 and ent2 under the index kept from
                                ' step 1, with cc threaded through both calls.
                                MemorizzaDatiUndoCAD(cc, ent1, Index1)
                                MemorizzaDatiUndoCAD(cc, ent2, LocalVarInteger(0))
                                MemUndo.Seek(4, IO.SeekOrigin.Begin)
                                MemUndo.Write(cc)
                                MemUndo.Close()

#End Region

                                ' ent3 and ent4 are detached copies holding the original vertices
                                ' of ent1 and ent2. The rebuild below overwrites ent1 first and
                                ' then still needs ent1's old vertices for ent2, so every
                                ' coordinate is read from these copies rather than from the faces
                                ' being changed.
                                Dim ent3 As Disegno = ent1.CloneExNoAddToEntityList(ent1.EntityType)
                                Dim ent4 As Disegno = ent2.CloneExNoAddToEntityList(ent2.EntityType)
                                ent3.Vertex = New co3d(0) {}
                                ent3.StriNomi = ""
                                ent3.Stri = ""
                                CreaCopiaEntCAD(ent1, ent3)
                                ent4.Vertex = New co3d(0) {}
                                ent4.StriNomi = ""
                                ent4.Stri = ""
                                CreaCopiaEntCAD(ent2, ent4)
                                'ridefinizione vertici ent1
                                ent1.Vertex(1) = ent3.Vertex(Vert(1))
                                ' ent1 becomes first shared vertex, ent1's unshared vertex and
                                ' ent2's unshared vertex. ent2 becomes second shared vertex,
                                ' ent2's unshared vertex and ent1's unshared vertex. Together they
                                ' cover the same four points with the diagonal swapped; in the
                                ' example, ent1 gets old ent1 vertices 1 and 2 plus ent2 vertex 1.
                                ent1.Vertex(2) = ent3.Vertex(Vert(5))
                                ent1.Vertex(3) = ent4.Vertex(Vert(6))
                                Faccia3DInSensoOrario(ent1)
                                'ridefinizione vertici ent2
                                ent2.Vertex(1) = ent3.Vertex(Vert(3))
                                ent2.Vertex(2) = ent4.Vertex(Vert(6))
                                ent2.Vertex(3) = ent3.Vertex(Vert(5))
                                Faccia3DInSensoOrario(ent2)
                                ' ent1 was not marked selected in this step, so only ent2 needs
                                ' clearing before the redraw.
                                ent2.Sel = False
                                RigeneraGrafica(False)
                                VarCmdS = 1
                                LblIstruz.Text = MsgLoader.GetMsg(1287)
                            End If
                        Else
                            MessageBox.Show(MsgLoader.GetMsg(1962), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        End If
                    End If
                End If
            End If
        End If

    End Sub

#End Region

#Region " Calcolo area effettive delle faccie 3D"

    ''' <summary>
    ''' Returns two areas for a three-vertex face: AreaProiez from X and Y only, and AreaReal from
    ''' the 3D edge lengths. Only vertices 1 to 3 are read.
    ''' </summary>
    Private Sub AreaFaccia3D(ByVal EntCAd As Disegno, ByRef AreaProiez As Double, ByRef AreaReal As Double)

        Dim CC As Short, CCV As Short

        AreaProiez = 0
        'formula di Gauss-Green
        For CC = 1 To 3
            ' CCV is the next vertex, wrapping 3 back to 1, so the edges 1-2, 2-3 and 3-1 are
            ' summed.
            CCV = CC + 1
            If CCV = 4 Then CCV = 1
            ' Each edge adds the trapezoid term (y1+y2)(x2-x1)/2, and the sum is signed. For
            ' (0,0), (1,0), (0,1) the terms are 0, -0.5 and 0, giving -0.5, so a face running
            ' anticlockwise in XY yields a negative value.
            AreaProiez = AreaProiez + (EntCAd.Vertex(CCV).y + EntCAd.Vertex(CC).y) * (EntCAd.Vertex(CCV).x - EntCAd.Vertex(CC).x) / 2
        Next CC

        'Calcolo area effettiva
        Dim dist1 As Double, dist2 As Double, dist3 As Double
        dist1 = System.Math.Sqrt((EntCAd.Vertex(2).x - EntCAd.Vertex(1).x) ^ 2 + (EntCAd.Vertex(2).y - EntCAd.Vertex(1).y) ^ 2 + (EntCAd.Vertex(2).z - EntCAd.Vertex(1).z) ^ 2)
        dist2 = System.Math.Sqrt((EntCAd.Vertex(3).x - EntCAd.Vertex(2).x) ^ 2 + (EntCAd.Vertex(3).y - EntCAd.Vertex(2).y) ^ 2 + (EntCAd.Vertex(3).z - EntCAd.Vertex(2).z) ^ 2)
        dist3 = System.Math.Sqrt((EntCAd.Vertex(1).x - EntCAd.Vertex(3).x) ^ 2 + (EntCAd.Vertex(1).y - EntCAd.Vertex(3).y) ^ 2 + (EntCAd.Vertex(1).z - EntCAd.Vertex(3).z) ^ 2)
        ' Heron's formula in product form; for edges 3, 4, 5 the product is 12·6·4·2 = 576, whose
        ' root 24 divided by 4 gives 6. For collinear vertices one factor is zero, and rounding
        ' can make the product slightly negative, in which case Math.Sqrt returns NaN.
        AreaReal = (System.Math.Sqrt((dist1 + dist2 + dist3) * (-dist1 + dist2 + dist3) * (dist1 - dist2 + dist3) * (dist1 + dist2 - dist3))) / 4

    End Sub

#End Region

#Region " Generalizzazione calcolo quota tramite DEM attivo"

    ''' <summary>
    ''' Gives Pto3D a Z by bilinear interpolation in the first entry of ThpDEM, counting from 1,
    ''' that is loaded, sits on a visible layer and contains the point. TipoQt is set to 3 on
    ''' success. When no grid contains the point, or ThpFinCAD is not CAD_PIANTA, neither argument
    ''' changes.
    ''' </summary>
    Private Sub QuotaDaDEMAttivo(ByRef Pto3D As co3d, ByRef TipoQt As Short)

        If ThpFinCAD = CAD_PIANTA Then 'se non siamo in CAD03D
            Dim mLayer As CubeLayers
            Dim C1 As Integer, C2 As Integer
            Dim PosX As New Integer
            Dim PosY As New Integer
            Dim RecX As Double
            Dim RecY As Double

            mLayer = getActiveDocument.GetLayers()
            PosX = -1
            PosY = -1
            For C1 = 1 To ThpDEM.GetUpperBound(0)
                If mLayer.LayerByIndex(ThpDEM(C1).Layer).visibile = True And ThpDEM(C1).Caricato = True Then
                    ' Reset for each grid so a column found in an earlier grid that had no
                    ' matching row is not carried over.
                    PosX = -1
                    PosY = -1
                    For C2 = 1 To ThpDEM(C1).NColonne
                        ' Column C2 covers the half-open range from Origine.x + (C2-1)·magliaX up
                        ' to Origine.x + C2·magliaX; for example, origin 100, magliaX 10 and x 125
                        ' give C2 = 3. A point exactly on the far edge of the last column is
                        ' outside.
                        If Pto3D.x >= ThpDEM(C1).Origine.x + ((C2 - 1) * ThpDEM(C1).magliaX) And Pto3D.x < ThpDEM(C1).Origine.x + (C2 * ThpDEM(C1).magliaX) Then
                            PosX = C2
                            Exit For
                        End If
                    Next C2
                    For C2 = 1 To ThpDEM(C1).NRighe
                        If Pto3D.y >= ThpDEM(C1).Origine.y + ((C2 - 1) * ThpDEM(C1).magliaY) And Pto3D.y < ThpDEM(C1).Origine.y + (C2 * ThpDEM(C1).magliaY) Then
                            PosY = C2
                            Exit For
                        End If
                    Next C2
                    If PosX > 0 And PosY > 0 Then
                        ' RecX and RecY are the point's fractional position inside the cell, from
                        ' 0 up to just below 1; with the example, (125 - 120)/10 = 0.5.
                        RecX = (Pto3D.x - (ThpDEM(C1).Origine.x + ((PosX - 1) * ThpDEM(C1).magliaX))) / ThpDEM(C1).magliaX
                        RecY = (Pto3D.y - (ThpDEM(C1).Origine.y + ((PosY - 1) * ThpDEM(C1).magliaY))) / ThpDEM(C1).magliaY
                        ' Blends the four corner heights from (PosX,PosY) to (PosX+1,PosY+1), so
                        ' quotaM must hold one more node than cells in each direction. At RecX =
                        ' 0.5 and RecY = 0 the result is the mean of quotaM(PosX,PosY) and
                        ' quotaM(PosX+1,PosY).
                        Pto3D.z = (1 - RecX) * ((1 - RecY) * ThpDEM(C1).quotaM(PosX, PosY) + RecY * ThpDEM(C1).quotaM(PosX, PosY + 1)) + RecX * ((1 - RecY) * ThpDEM(C1).quotaM(PosX + 1, PosY) + RecY * ThpDEM(C1).quotaM(PosX + 1, PosY + 1))
                        TipoQt = 3
                        ' The first matching grid wins, and later grids are not consulted.
                        Exit Sub
                    End If
                End If
            Next C1
        End If

    End Sub

#End Region

#Region " Generalizzazione calcolo quota tramite Faccia3D trovata"

    ''' <summary>
    ''' Converts the point to screen coordinates and hit-tests there with SelezioneCAD. If the hit
    ''' is a type-9 entity, Z comes from the plane through its first three vertices and TipoQt is
    ''' set to 1. Otherwise Pto3D and TipoQt are left unchanged.
    ''' </summary>
    Private Sub QuotaDaFaccia3D(ByRef Pto3D As co3d, ByRef TipoQt As Short)

        If ThpFinCAD = CAD_PIANTA Then 'se non siamo in CAD03D
            Dim CadEntity As CubeEntDisPianta = getActiveDocument.GetEntDisPianta()
            'cerco se c'è una faccia 3D sotto il puntatore
            Dim Index1 As Integer, Index2 As Integer
            Dim A As Double, b As Double, c As Double
            SelezioneCAD(RealToScreenX(Pto3D.x), RealToScreenY(Pto3D.y), Index1, Index2, 0)
            If Index1 > 0 Then
                Dim ent1 = CadEntity.EntDisPiantaByIndex(Index1)

                If ent1.Tipo = 9 Then 'Se l'entità trovata è una Faccia3D
                    Piano3Pti(ent1.Vertex(1), ent1.Vertex(2), ent1.Vertex(3), A, b, c)
                    ' A, b and c are used as the plane z = A·x + b·y + c; for example, A = 0.1, b
                    ' = 0 and c = 50 at x = 20 give z = 52.
                    Pto3D.z = Pto3D.x * A + Pto3D.y * b + c
                    TipoQt = 1
                End If
            End If
        End If

    End Sub

#End Region

#Region " Generalizzazione calcolo quota tramite piano di lavoro attivo"

    ''' <summary>
    ''' Takes Z from the active project plane z = c1·x + c2·y + c3 and sets TipoQt to 4. Across the
    ''' three height helpers the code records the source: 1 for a face, 3 for a grid, 4 for a plane.
    ''' </summary>
    Private Sub QuotaDaPianoAttivo(ByRef Pto3D As co3d, ByRef TipoQt As Short)

        If ThpFinCAD = CAD_PIANTA Then 'se non siamo in CAD03D
            ' An index of 0 means no plane is applied, and the index must not exceed the array's
            ' upper bound.
            If idPianoAttivo <> 0 And idPianoAttivo <= PianiProgetto.GetUpperBound(0) Then
                ' An entry with an empty Nome is not used.
                If PianiProgetto(idPianoAttivo).Nome <> "" Then
                    Pto3D.z = Pto3D.x * PianiProgetto(idPianoAttivo).c1 + Pto3D.y * PianiProgetto(idPianoAttivo).c2 + PianiProgetto(idPianoAttivo).c3
                    TipoQt = 4
                End If
            End If
        End If

    End Sub

#End Region

#Region " Elimina il Fiocco della Poli"

    ''' <summary>
    ''' Cuts out loops where the polyline crosses itself. For each crossing of segment X1 with a
    ''' later, non-adjacent segment x2, the vertices between the two segments are dropped and the
    ''' crossing point takes their place. Dropped vertices are first set to (0,0,0) and removed in a
    ''' second pass that shrinks the Vertex array, so a vertex that really lies at (0,0,0) is
    ''' treated as dropped.
    ''' </summary>
    Private Sub EliminaFioccoPoli(ByRef PoliLine As Disegno)
        Dim X1 As Short, x2 As Short, CanC As Short, CanC2 As Short, MedQuota As Double, TrovatoFiocco As Boolean
        Dim XP As Double, YP As Double

        ' At least four vertices are needed for two non-adjacent segments to exist.
        If PoliLine.Num >= 4 Then
            TrovatoFiocco = False
            For X1 = 1 To PoliLine.Num - 3
                ' x2 starts at X1 + 2, so adjacent segments, which share a vertex, are not tested.
                For x2 = X1 + 2 To PoliLine.Num - 1
                    ' Segments touching a vertex already zeroed by an earlier cut are skipped, so
                    ' a removed loop is not tested again.
                    If Not (VerticeEliminato(PoliLine, X1) Or VerticeEliminato(PoliLine, X1 + 1) Or VerticeEliminato(PoliLine, x2) Or VerticeEliminato(PoliLine, x2 + 1)) AndAlso fCAD.real_intersection(PoliLine.Vertex(X1).X, PoliLine.Vertex(X1).Y, PoliLine.Vertex(X1 + 1).X, PoliLine.Vertex(X1 + 1).Y, PoliLine.Vertex(x2).X, PoliLine.Vertex(x2).Y, PoliLine.Vertex(x2 + 1).X, PoliLine.Vertex(x2 + 1).Y, XP, YP) = True Then
                        'in questo caso esiste un fiocco
                        If PoliLine.Flag = 1 And X1 = 1 And x2 + 1 = PoliLine.Num Then
                            'contorno chiuso il fiocco sarebbe rappresentato dal contorno stesso
                            Exit For
                        End If
                        ' Example: with six vertices and segments 1-2 and 4-5 crossing at P,
                        ' vertex 2 moves to P and vertices 3 and 4 are zeroed, leaving 1, P, 5, 6
                        ' after compaction. The closed-contour exit above fires only on the last
                        ' x2 value, so it skips just that one cut.
                        PoliLine.Vertex(X1 + 1).X = XP
                        PoliLine.Vertex(X1 + 1).Y = YP
                        MedQuota = 0
                        CanC2 = 0
                        ' The new vertex's Z is the mean Z of vertices X1+1 to x2 that are not
                        ' zeroed, read before they are cleared. Vertex X1+1 contributes its old Z,
                        ' since only its X and Y have changed so far.
                        For CanC = X1 + 1 To x2
                            If PoliLine.Vertex(CanC).X <> 0 Or PoliLine.Vertex(CanC).Y <> 0 Or PoliLine.Vertex(CanC).Z <> 0 Then
                                CanC2 = CanC2 + 1
                                MedQuota = MedQuota + PoliLine.Vertex(CanC).Z
                            End If
                        Next CanC
                        ' If every counted vertex is at (0,0,0), Z is left as it is.
                        If CanC2 > 0 Then
                            PoliLine.Vertex(X1 + 1).Z = MedQuota / CanC2
                        End If
                        'elimino il vertice nel fiocco
                        For CanC = X1 + 2 To x2
                            PoliLine.Vertex(CanC).X = 0
                            PoliLine.Vertex(CanC).Y = 0
                            PoliLine.Vertex(CanC).Z = 0
                        Next CanC
                        TrovatoFiocco = True
                    End If
                Next x2
            Next X1
            If TrovatoFiocco = True Then
                ' Each pass removes the first zeroed vertex found: later vertices shift down one
                ' slot, the array shrinks by one and the scan restarts through GoTo. The Do ends
                ' when a scan finds no zeroed vertex.
                Do
                    For X1 = 1 To PoliLine.Num
                        'elimino il vertice a coordinate 0,0,0 e riorganizzo il vettore
                        If PoliLine.Vertex(X1).X = 0 And PoliLine.Vertex(X1).Y = 0 And PoliLine.Vertex(X1).Z = 0 Then
                            ' The scan stops at the first zeroed vertex, so a zero at the last
                            ' index means none remain before it, and trimming it ends the routine.
                            If X1 = PoliLine.Num Then
                                'cancello l'ultimo
                                ReDim Preserve PoliLine.Vertex(PoliLine.Num - 1)
                                Exit Sub
                            Else
                                System.Array.Copy(PoliLine.Vertex, X1 + 1, PoliLine.Vertex, X1, PoliLine.Num - X1)
                                ReDim Preserve PoliLine.Vertex(PoliLine.Num - 1)
                                GoTo CalcolaDinuovo
                            End If
                        End If
                    Next X1
                    Exit Do
CalcolaDinuovo:
                Loop
            End If
        End If

    End Sub

    ''' <summary>
    ''' True when the vertex is (0,0,0), the marker EliminaFioccoPoli uses for dropped vertices.
    ''' </summary>
    Private Function VerticeEliminato(ByVal PoliLine As Disegno, ByVal Idx As Integer) As Boolean
        Return PoliLine.Vertex(Idx).X = 0 And PoliLine.Vertex(Idx).Y = 0 And PoliLine.Vertex(Idx).Z = 0
    End Function

#End Region

#Region " Import DTM da SRTM3"

    ''' <summary>
    ''' Two-step command that takes two corner points and passes the rectangle they span to
    ''' CalcDTM.DTMdaSRTM3 for IndexLibrettoAttivo, then redraws.
    ''' </summary>
    Private Sub DTMdaSRTM3(ByVal StriCmd As String)

        Dim P1 As co3d
        Dim Q1 As Short
        Dim xMin As Double, xMax As Double, yMin As Double, yMax As Double
        Dim QAusiliario As Double
        Dim StrAusiliario As String

        If VarCmdS = 1 Then
            QAusiliario = 0
            StrAusiliario = ""
            ' The first corner is kept in P1Click across calls, and a failed parse leaves the step
            ' unchanged.
            If EstraiCoordinate(StriCmd, P1, Q1, QAusiliario, StrAusiliario) = True Then
                P1Click = P1
                VarCmdS = 2
                LblIstruz.Text = MsgLoader.GetMsg(431) 'seleziona secondo punto rettangolo esterno del DTM
                VarCmdOpDef = ""
            End If
        ElseIf VarCmdS = 2 Then
            QAusiliario = 0
            StrAusiliario = ""
            If EstraiCoordinate(StriCmd, P1, Q1, QAusiliario, StrAusiliario) = True Then
                'tratto le coordinate inserite
                If Q1 = 0 Then
                    ' When EstraiCoordinate reports Q1 = 0, the second point goes through
                    ' ControlloDirezione, with the first corner as reference, before use.
                    ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, P1.x, P1.y, P1.z, 0)
                End If
                ' Corners coinciding in X and Y are rejected, and the step stays at 2 so another
                ' second corner can be picked.
                If fCAD.PuntiCoincidenti(P1Click.x, P1Click.y, P1.x, P1.y) = True Then
                    MessageBox.Show(MsgLoader.GetMsg(490), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                End If
                ' The corners are sorted so either diagonal order works: a first corner at
                ' (500,200) and a second at (100,300) give xMin 100, xMax 500, yMin 200 and yMax
                ' 300.
                If P1.x < P1Click.x Then
                    xMin = P1.x
                    xMax = P1Click.x
                Else
                    xMax = P1.x
                    xMin = P1Click.x
                End If
                If P1.y < P1Click.y Then
                    yMin = P1.y
                    yMax = P1Click.y
                Else
                    yMax = P1.y
                    yMin = P1Click.y
                End If
                Dim CalcoloDTM As New CalcDTM
                CalcoloDTM.DTMdaSRTM3(IndexLibrettoAttivo, xMin, yMin, xMax, yMax, False) 'importa il DTM da SRTM3
                RigeneraGrafica(False)
                VarCmdS = 1
                LblIstruz.Text = MsgLoader.GetMsg(438)
                VarCmdOpDef = ""
            End If
        End If

    End Sub

#End Region

#Region " Elenco delle coordinate delle entità grafiche piane 2D"

    ''' <summary>
    ''' Two-step command: step 1 runs the general selection. On the OK command in step 2, it writes
    ''' the text of each selected plan entity and point to listaent.txt in the temp directory,
    ''' clears their selection and opens the file in the editor.
    ''' </summary>
    Private Sub ListaEntita(ByVal StriCmd As String, ByVal entGrafiche As CubeEntDisPianta)
        Dim mDoc As CubeDocument = getActiveDocument()
        Dim mLayer As CubeLayers = mDoc.GetLayers()
        Dim entPunti As CubePuntiTopo = mDoc.GetPuntiTopo()

        If VarCmdS = 1 Then 'Selezione Entita da Elencare
            SelezioneGenerale(StriCmd)
        ElseIf VarCmdS = 2 And StriCmd = MsgLoader.GetMsg(601) Then ' OK selezione entità

            ' With nothing selected the step goes back by one, returning to selection; the message
            ' differs when ThpFinCAD is 2.
            If SelezioneAttiva(3) = False Then
                If ThpFinCAD = 2 Then
                    MessageBox.Show(MsgLoader.GetMsg(1430), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Else
                    MessageBox.Show(MsgLoader.GetMsg(1416), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If
                VarCmdS -= 1
                Exit Sub
            End If

            If System.IO.File.Exists(ThpTempDir & "\listaent.txt") = True Then
                System.IO.File.Delete(ThpTempDir & "\listaent.txt")
            End If
            ' The file is rewritten from scratch on each run, in the system default encoding.
            Dim fwrout As New System.IO.StreamWriter(ThpTempDir & "\listaent.txt", False, System.Text.Encoding.Default)
            Dim StriRead As String
            StriRead = MsgLoader.GetMsg(1528) 'Coordinate delle entità grafiche piane 2D selezionate
            fwrout.WriteLine(StriRead)
            fwrout.WriteLine("")

            Dim Num1 As Integer
            ' Kind 2 makes StringaListEntPianta read from the plan entities and kind 1 from the
            ' point collection, the same codes IntelliListCAD2D uses. Each selected item is
            ' deselected even when its text is empty, and empty texts are not written.
            For Num1 = 1 To entGrafiche.GetCount()
                Dim L As Disegno = entGrafiche.EntDisPiantaByIndex(Num1)
                If L.Sel = True Then
                    L.Sel = False
                    StringaListEntPianta(StriRead, 2, Num1)
                    If StriRead <> "" Then
                        'memorizzo le informazioni dell'intellist nel file TXT
                        fwrout.WriteLine(StriRead)
                        fwrout.WriteLine("")
                    End If
                End If
            Next Num1

            Dim TotPTpg = entPunti.GetCount()
            For Num1 = 1 To TotPTpg
                Dim L As CubeDoc.CubePuntoTopo = entPunti.PointByIndex(Num1)
                If L.Sel = True Then
                    L.Sel = False
                    StringaListEntPianta(StriRead, 1, Num1)
                    If StriRead <> "" Then
                        'memorizzo le informazioni dell'intellist nel file TXT
                        fwrout.WriteLine(StriRead)
                        fwrout.WriteLine("")
                    End If
                End If
            Next Num1

            ' The writer is closed before the editor opens, so the editor sees the whole file.
            fwrout.Close()
            fwrout.Dispose()
            'apro il file in editor di testo, TempDir e torna file che e' stato editato
            Using shEd As New ThEditor.ShowEditor
                shEd.VisualizzaEditor(ThpTempDir & "\listaent.txt", 4, Nothing, 0, 0)
            End Using

            ' Redraw after the Sel flags are cleared, so highlights disappear.
            RigeneraGrafica(False)
            'A- Inviamo il comando OK per validare le entità selezionate
            VarCmdS = 1
            VarCmdOpDef = MsgLoader.GetMsg(601)

        End If

    End Sub

#End Region

#Region " Intelli List"

    ''' <summary>
    ''' Shows a pop-up description of whatever lies under the cursor in the plan view. Searches run
    ''' in a fixed priority: points, then plan entities, then contours, then images. The first hit
    ''' ends the search even if its text is empty, and the kind passed to StringaListEntPianta, 1 to
    ''' 4, says which collection Index1 refers to.
    ''' </summary>
    Private Sub IntelliListCAD2D()

        Dim mDoc As CubeDocument = getActiveDocument()
        Dim mLayer As CubeLayers = mDoc.GetLayers()
        Dim entPunti As CubePuntiTopo = mDoc.GetPuntiTopo()

        Dim DBPoint As Point
        DBPoint = PicCADPianta.PointToClient(Cursor.Position())
        Dim strappo As String = ""

        Dim Index1 As Integer, Index2 As Integer

        ' Only a cursor left of or above the view is filtered out here.
        If DBPoint.X < 0 Or DBPoint.Y < 0 Then
            Exit Sub
        End If

        RicercaPuntiTopo2D(DBPoint.X, DBPoint.Y, Index1)
        If Index1 > 0 Then
            'Trovato punto topo
            StringaListEntPianta(strappo, 1, Index1)
            If strappo <> "" Then
                Dim L1 As CubeDoc.CubePuntoTopo = entPunti.PointByIndex(Index1)
                ' Points carry a Risorsa value that is passed to the pop-up when non-empty; the
                ' other kinds pass an empty string.
                If L1.Risorsa <> "" Then
                    PosizionaFormIntelliList(strappo, L1.Risorsa)
                Else
                    PosizionaFormIntelliList(strappo, "")
                End If
            End If
            Exit Sub
        End If

        SelezioneCAD(DBPoint.X, DBPoint.Y, Index1, Index2, 0)
        If Index1 > 0 Then
            'Trovata Entita Grafica Pianta
            StringaListEntPianta(strappo, 2, Index1)
            If strappo <> "" Then
                PosizionaFormIntelliList(strappo, "")
            End If
            Exit Sub
        End If

        SelezionaContorno(DBPoint.X, DBPoint.Y, Index1, Index2)
        If Index1 > 0 Then
            'Trovato contorno in pianta
            StringaListEntPianta(strappo, 3, Index1)
            If strappo <> "" Then
                PosizionaFormIntelliList(strappo, "")
            End If
            Exit Sub
        End If

        Index1 = IndiceImmagine(DBPoint.X, DBPoint.Y)
        If Index1 > 0 Then
            'Trovata immagine
            StringaListEntPianta(strappo, 4, Index1)
            If strappo <> "" Then
                PosizionaFormIntelliList(strappo, "")
            End If
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' 3D-view counterpart of IntelliListCAD2D, using PicCAD3D and the 3D search routines in the
    ''' same priority, but without the image search.
    ''' </summary>
    Private Sub IntelliListCAD3D()

        Dim mDoc As CubeDocument = getActiveDocument()
        Dim mLayer As CubeLayers = mDoc.GetLayers()
        Dim entPunti As CubePuntiTopo = mDoc.GetPuntiTopo()

        Dim DBPoint As Point
        DBPoint = PicCAD3D.PointToClient(Cursor.Position())
        Dim strappo As String = ""

        Dim Index1 As Integer, Index2 As Integer

        If DBPoint.X < 0 Or DBPoint.Y < 0 Then
            Exit Sub
        End If

        RicercaPuntiTopo3D(DBPoint.X, DBPoint.Y, Index1)
        If Index1 > 0 Then
            'Trovato punto topo
            StringaListEntPianta(strappo, 1, Index1)
            If strappo <> "" Then
                Dim L1 As CubeDoc.CubePuntoTopo = entPunti.PointByIndex(Index1)
                If L1.Risorsa <> "" Then
                    PosizionaFormIntelliList(strappo, L1.Risorsa)
                Else
                    PosizionaFormIntelliList(strappo, "")
                End If
            End If
            Exit Sub
        End If

        SelezioneCAD3D(DBPoint.X, DBPoint.Y, Index1, Index2, 0)
        If Index1 > 0 Then
            'Trovata Entita Grafica Pianta
            StringaListEntPianta(strappo, 2, Index1)
            If strappo <> "" Then
                PosizionaFormIntelliList(strappo, "")
            End If
            Exit Sub
        End If

        SelezionaContorno3D(DBPoint.X, DBPoint.Y, Index1, Index2)
        If Index1 > 0 Then
            'Trovato contorno in pianta
            StringaListEntPianta(strappo, 3, Index1)
            If strappo <> "" Then
                PosizionaFormIntelliList(strappo, "")
            End If
            Exit Sub
        End If

    End Sub

#End Region

End Class
End Namespace

' Implements five drawing-editing commands on the selected plan entities: delete, group, ungroup,
' align by two point pairs, and scale about a base point. Each command is a step machine driven by
' the shared VarCmdS counter. Step 1 runs a selection routine. Step 2 needs StriCmd to equal
' message 601 and a non-empty selection, and later steps collect points. Before any entity is
' changed, the command opens the undo stream with ReindirFileUndo and writes a command code,
' ThpFinCAD and a reserved count slot, then one record per changed entity. Finally it back-fills
' the count and closes MemUndo.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Drawing.Printing
Imports System.IO
Imports CubeDoc
Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm


#Region "Variabili collegate a: CONTORNO"
#End Region

    ''' <summary>
    ''' Deletes the selected entities by setting Tipo to 0 rather than removing them, so their
    ''' indexes stay valid. If topographic points are also selected and the user agrees, it deletes
    ''' those too and rebuilds all contours.
    ''' </summary>
    Private Sub CancellaCAD(ByVal StriCmd As String, ByVal entGrafiche As CubeEntDisPianta)
        Dim CubeDoc As CubeDocument = getActiveDocument()
        Dim newlayer As CubeLayers = CubeDoc.GetLayers()
        Dim puntiTopo As CubePuntiTopo = CubeDoc.GetPuntiTopo()
        ' Step 1 uses the general selection, so both plan entities and topographic points can end
        ' up selected.
        If VarCmdS = 1 Then
            SelezioneGenerale(StriCmd)
        ElseIf VarCmdS = 2 And StriCmd = MsgLoader.GetMsg(601) Then
            ' With no selection, VarCmdS goes back to 1 so the user is returned to selecting. The
            ' warning text depends on whether ThpFinCAD is 2.
            If Not SelezioneAttiva(3) Then
                If ThpFinCAD = 2 Then
                    MessageBox.Show(MsgLoader.GetMsg(1430), MsgLoader.GetMsg(458), MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation)
                    VarCmdS = CShort(VarCmdS - 1)
                Else
                    MessageBox.Show(MsgLoader.GetMsg(1416), MsgLoader.GetMsg(458), MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation)
                    VarCmdS = CShort(VarCmdS - 1)
                End If
            Else
                ' Undo record layout: a Short command code (2 for entity delete), then ThpFinCAD,
                ' then a 4-byte gap for the entry count. The count is filled in only once the loop
                ' has finished.
                ReindirFileUndo()
                'numeri per identificare i comandi nel file UNDO
                MemUndo.Write(CType(2, Short))
                MemUndo.Write(ThpFinCAD)
                MemUndo.Seek(4, System.IO.SeekOrigin.Current)
                ' TotScrittoCAD is handed to MemorizzaDatiUndoCAD for each entity, and its final
                ' value is the count back-filled at offset 4.
                Dim TotScrittoCAD As Integer = 0
                Dim TotEntCAD As Integer = entGrafiche.GetCount()
                Dim i As Integer
                For i = 1 To TotEntCAD
                    Dim entGraf As Types.Disegno = entGrafiche.EntDisPiantaByIndex(i)
                    If entGraf.Sel Then
                        ' The undo data is captured before Tipo and Sel are changed, so the record
                        ' holds the entity's original state.
                        MemorizzaDatiUndoCAD(TotScrittoCAD, entGraf, i)
                        ' If a deleted type-11 entity is the active section, idSezAttiva is reset
                        ' to -1 so it no longer points at a deleted entry.
                        If entGraf.Tipo = 11 AndAlso entGraf.Flag = idSezAttiva Then
                            idSezAttiva = -1
                        End If
                        entGraf.Tipo = 0
                        entGraf.Sel = False
                    End If
                Next
                ' Absolute offset 4 is the reserved count slot. This assumes the command code and
                ' ThpFinCAD together take exactly 4 bytes.
                MemUndo.Seek(4, System.IO.SeekOrigin.Begin)
                MemUndo.Write(TotScrittoCAD)
                MemUndo.Close()
                'aggiorna puntiTopo
                If SelezioneAttiva(2) Then
                    ' Topographic points are only touched after confirmation. Answering No clears
                    ' their selection instead of leaving it active.
                    If (MessageBox.Show(MsgLoader.GetMsg(1572), MsgLoader.GetMsg(1573),
                              MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes) Then
                        ' A second, separate undo record (code 34) covers the point deletion, so
                        ' points and entities are undone independently.
                        ReindirFileUndo()
                        MemUndo.Write(CType(34, Short))
                        MemUndo.Write(ThpFinCAD)
                        MemUndo.Seek(4, System.IO.SeekOrigin.Current)
                        TotScrittoCAD = 0
                        Dim TotPuntiTopo As Integer = puntiTopo.GetCount()
                        For i = 1 To TotPuntiTopo
                            Dim puntoTopo As CubeDoc.CubePuntoTopo = puntiTopo.PointByIndex(i)
                            If puntoTopo.Sel Then
                                MemorizzaDatiUndoPuntiTopo(TotScrittoCAD, puntoTopo, i)
                                ' Points are marked as deleted, not removed, so the index i stored
                                ' in the undo record still refers to the same point.
                                puntoTopo.MarkAsDeleted()
                            End If

                        Next
                        MemUndo.Seek(4, System.IO.SeekOrigin.Begin)
                        MemUndo.Write(TotScrittoCAD)
                        MemUndo.Close()
                        ' Contours depend on the topographic points, so they are rebuilt only
                        ' after the point deletion.
                        ElaboraTuttiContorni()
                    Else
                        puntiTopo.UnselectAll()
                    End If
                End If
                RigeneraGrafica(False)
                ' Returns the command to its selection step for the next delete.
                VarCmdS = 1
                AggiornaAutoGestioneProgetto()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Puts every selected CAD entity into one new group by giving each the same block number from
    ''' fCAD.FreeBlock.
    ''' </summary>
    Private Sub RaggruppaCAD(ByVal StriCmd As String, ByVal entGrafiche As CubeEntDisPianta)
        If VarCmdS = 1 Then
            ' SelezionaSoloCAD restricts the selection to drawing entities; topographic points are
            ' not involved in grouping.
            SelezionaSoloCAD(StriCmd, entGrafiche, 0)
        ElseIf VarCmdS = 2 And StriCmd = MsgLoader.GetMsg(601) Then
            If Not SelezioneAttiva(1) Then
                MessageBox.Show(MsgLoader.GetMsg(1430), MsgLoader.GetMsg(458), MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation)
                VarCmdS = CShort(VarCmdS - 1)
            Else
                ReindirFileUndo()
                'numeri per identificare i comandi nel file UNDO
                MemUndo.Write(CType(9, Short))
                MemUndo.Write(ThpFinCAD)
                MemUndo.Seek(4, System.IO.SeekOrigin.Current)
                'riserva un nuovo numero di blocco
                Dim TotScrittoCAD As Integer = 0
                ' The block number is reserved once before the loop, so every selected entity gets
                ' the identical value.
                Dim NBlocco As Short = fCAD.FreeBlock(ThpFinCAD, 1)
                Dim TotEntCAD As Integer = entGrafiche.GetCount()
                Dim i As Integer
                For i = 1 To TotEntCAD
                    Dim entGraf As Types.Disegno = entGrafiche.EntDisPiantaByIndex(i)
                    If entGraf.Sel Then
                        MemorizzaDatiUndoCAD(TotScrittoCAD, entGraf, i)
                        entGraf.Sel = False
                        ' Entities already in another group are moved into the new one. Their
                        ' previous NumBlocco is kept only in the undo record written just above.
                        entGraf.NumBlocco = NBlocco
                    End If
                Next
                ' The confirmation dialog appears while MemUndo is still open and before the count
                ' is back-filled.
                MessageBox.Show(MsgLoader.GetMsg(1790) + " ", MsgLoader.GetMsg(254), MessageBoxButtons.OK, MessageBoxIcon.Information)
                MemUndo.Seek(4, System.IO.SeekOrigin.Begin)
                MemUndo.Write(TotScrittoCAD)
                MemUndo.Close()
                LblIstruz.Text = MsgLoader.GetMsg(1183)
                VarCmdS = 1
                ' Message 601 becomes the default command text, which is the value step 2 checks
                ' for to confirm.
                VarCmdOpDef = MsgLoader.GetMsg(601)
                RigeneraGrafica(False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Ungroups the selected entities by setting their block number to 0, and saves the previous
    ''' numbers under undo code 24.
    ''' </summary>
    Private Sub SeparaCAD(ByVal StriCmd As String, ByVal entGrafiche As CubeEntDisPianta)
        If VarCmdS = 1 Then
            SelezionaSoloCAD(StriCmd, entGrafiche, 0)
        ElseIf VarCmdS = 2 And StriCmd = MsgLoader.GetMsg(601) Then
            If Not SelezioneAttiva(1) Then
                MessageBox.Show(MsgLoader.GetMsg(1430), MsgLoader.GetMsg(458), MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation)
                VarCmdS = CShort(VarCmdS - 1)
            Else
                ReindirFileUndo()
                'numeri per identificare i comandi nel file UNDO
                MemUndo.Write(CType(24, Short))
                MemUndo.Write(ThpFinCAD)
                MemUndo.Seek(4, System.IO.SeekOrigin.Current)

                Dim TotScrittoCAD As Integer = 0
                Dim TotEntCAD As Integer = entGrafiche.GetCount()
                Dim i As Integer
                For i = 1 To TotEntCAD
                    Dim EntGraf As Types.Disegno = entGrafiche.EntDisPiantaByIndex(i)
                    If EntGraf.Sel Then
                        MemorizzaDatiUndoCAD(TotScrittoCAD, EntGraf, i)
                        EntGraf.Sel = False
                        ' A NumBlocco of 0 is the value this code uses for "not in a group"; each
                        ' old value survives only in the undo entry written before this line.
                        EntGraf.NumBlocco = 0
                    End If
                Next
                MemUndo.Seek(4, System.IO.SeekOrigin.Begin)
                MemUndo.Write(TotScrittoCAD)
                MemUndo.Close()
                LblIstruz.Text = MsgLoader.GetMsg(1166)
                VarCmdS = 1
                VarCmdOpDef = MsgLoader.GetMsg(601)
                RigeneraGrafica(False)
            End If
        End If
    End Sub


    ''' <summary>
    ''' Moves and rotates the selection rigidly. Source points 1 and 3 and destination points 2 and
    ''' 4 are clicked alternately: source 1, destination 1, source 2, destination 2. The rotation
    ''' comes from the change in direction between the two pairs, and the translation makes source 1
    ''' land exactly on destination 1.
    ''' </summary>
    Private Sub AllineaCAD(ByVal StriCmd As String, ByVal entGrafiche As CubeEntDisPianta)
        Dim CubeDoc As CubeDocument = getActiveDocument()
        Dim newlayer As CubeLayers = CubeDoc.GetLayers()
        Dim puntiTopo As CubePuntiTopo = CubeDoc.GetPuntiTopo()
        Dim p As Types.co3d
        Dim TipoInput As Short
        If VarCmdS = 1 Then
            SelezioneGenerale(StriCmd)
        ElseIf VarCmdS = 2 And StriCmd = MsgLoader.GetMsg(601) Then
            If Not SelezioneAttiva(3) Then
                MessageBox.Show(MsgLoader.GetMsg(1416), MsgLoader.GetMsg(458), MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation)
                VarCmdS = CShort(VarCmdS - 1)
            Else
                ' Unlike group and scale, this needs a positive SelezioneAttiva(3) check, then
                ' moves to point collection.
                VarCmdS = 3
                LblIstruz.Text = MsgLoader.GetMsg(1791)
            End If
        ElseIf VarCmdS = 3 Then
            ' VettCoord is resized to slots 0..4 on each new alignment; only slots 1..4 are used.
            ReDim VettCoord(4)
            ' If EstraiCoordinate fails to read a point, VarCmdS is unchanged and the same step
            ' asks again on the next input.
            If EstraiCoordinate(StriCmd, p, TipoInput, 0.0, "") Then
                LblIstruz.Text = MsgLoader.GetMsg(1792)
                P1Click = p
                VettCoord(1) = p
                VarCmdS = 4
            End If
        ElseIf VarCmdS = 4 Then
            If EstraiCoordinate(StriCmd, p, TipoInput, 0.0, "") Then
                LblIstruz.Text = MsgLoader.GetMsg(1793)
                VettCoord(2) = p
                VarCmdS = 5
            End If
        ElseIf VarCmdS = 5 Then
            If EstraiCoordinate(StriCmd, p, TipoInput, 0.0, "") Then
                LblIstruz.Text = MsgLoader.GetMsg(1794)
                P1Click = p
                VettCoord(3) = p
                VarCmdS = 6
            End If
        ElseIf VarCmdS = 6 Then
            Dim SpostX, SpostY, AngBase, AngTraslato As Double
            Dim AvvisoCAD As Boolean
            Dim j As Integer
            If EstraiCoordinate(StriCmd, p, TipoInput, 0.0, "") Then
                VettCoord(4) = p
                ' AngBase is the azimuth of the source pair (3 minus 1), and AngTraslato is the
                ' azimuth of the destination pair (4 minus 2).
                SpostX = VettCoord(3).x - VettCoord(1).x
                SpostY = VettCoord(3).y - VettCoord(1).y
                fCAD.Azimut(SpostX, SpostY, AngBase)
                SpostX = VettCoord(4).x - VettCoord(2).x
                SpostY = VettCoord(4).y - VettCoord(2).y
                fCAD.Azimut(SpostX, SpostY, AngTraslato)
                Dim AngR As Double = AngTraslato - AngBase
                ' Normalises the rotation to the range 0 to 2π. For example, AngTraslato 0.5 and
                ' AngBase 1.0 give -0.5, which becomes about 5.783.
                If AngR < 0 Then AngR = (2 * Math.PI) + AngR
                'BASE TEMPO (PER APPLICARE SPOSTAMENTO)
                SpostX = VettCoord(1).x * Math.Cos(AngR) + VettCoord(1).y * Math.Sin(AngR)
                ' This rotates source point 1 with the same formula later applied to every vertex.
                ' That way, subtracting it from destination point 1 gives the offset that maps
                ' source 1 onto destination 1.
                SpostY = (-VettCoord(1).x * Math.Sin(AngR)) + VettCoord(1).y * Math.Cos(AngR)
                'BASE DEFINITIVA (SPOSTAMENTO)
                SpostX = VettCoord(2).x - SpostX
                ' With AngR equal to 0, source 1 at (1,2) and destination 1 at (4,6) give an
                ' offset of (3,4), and every vertex simply shifts by (3,4).
                SpostY = VettCoord(2).y - SpostY
                'SCRITTURA PER UNDO
                ReindirFileUndo()
                'numeri per identificare i comandi nel file UNDO
                MemUndo.Write(CType(25, Short))
                ' Undo code 25 marks an alignment; all selected entities are recorded before being
                ' transformed.
                MemUndo.Write(ThpFinCAD)
                MemUndo.Seek(4, System.IO.SeekOrigin.Current)
                Dim TotScrittoCAD As Integer = 0
                Dim TotEntCAD As Integer = entGrafiche.GetCount()

                Dim i As Integer
                For i = 1 To TotEntCAD
                    Dim entGraf As Types.Disegno = entGrafiche.EntDisPiantaByIndex(i)
                    If entGraf.Sel Then
                        MemorizzaDatiUndoCAD(TotScrittoCAD, entGraf, i)
                        Select Case entGraf.Tipo
                            ' These types keep a vertex list in slots 1..Num, and all of those
                            ' vertices are transformed. Z is left unchanged, as it is for every
                            ' alignment case.
                            Case 1, 6, 8, 9, 11, 13, 15
                                For j = 1 To entGraf.Num
                                    p.x = SpostX + entGraf.Vertex(j).x * Math.Cos(AngR) + entGraf.Vertex(j).y * Math.Sin(AngR)
                                    p.y = SpostY - entGraf.Vertex(j).x * Math.Sin(AngR) + entGraf.Vertex(j).y * Math.Cos(AngR)
                                    entGraf.Vertex(j).x = p.x
                                    entGraf.Vertex(j).y = p.y
                                Next
                            ' Only the first vertex is a position for these types, so only it is
                            ' moved.
                            Case 3, 4, 5
                                p.x = SpostX + entGraf.Vertex(1).x * Math.Cos(AngR) + entGraf.Vertex(1).y * Math.Sin(AngR)
                                p.y = SpostY - entGraf.Vertex(1).x * Math.Sin(AngR) + entGraf.Vertex(1).y * Math.Cos(AngR)
                                entGraf.Vertex(1).x = p.x
                                entGraf.Vertex(1).y = p.y
                            Case 7  'POLILINEE
                                ' A polyline with TipoLin above 0 transforms every slot up to the
                                ' array's upper bound. Otherwise only the first Num slots are
                                ' transformed, and only when TipoLin matches one of the three
                                ' listed kinds. Other TipoLin values leave the vertices unchanged,
                                ' but the entity is still recorded and deselected.
                                If entGraf.TipoLin > 0 Then
                                    For j = 1 To entGraf.Vertex.GetUpperBound(0)
                                        p.x = SpostX + entGraf.Vertex(j).x * Math.Cos(AngR) + entGraf.Vertex(j).y * Math.Sin(AngR)
                                        p.y = SpostY - entGraf.Vertex(j).x * Math.Sin(AngR) + entGraf.Vertex(j).y * Math.Cos(AngR)
                                        entGraf.Vertex(j).x = p.x
                                        entGraf.Vertex(j).y = p.y
                                    Next
                                ElseIf entGraf.TipoLin = TipiLinee.NonDefinito Or entGraf.TipoLin = TipiLinee.Impianto Or entGraf.TipoLin = TipiLinee.Regione Then
                                    For j = 1 To entGraf.Num
                                        p.x = SpostX + entGraf.Vertex(j).x * Math.Cos(AngR) + entGraf.Vertex(j).y * Math.Sin(AngR)
                                        p.y = SpostY - entGraf.Vertex(j).x * Math.Sin(AngR) + entGraf.Vertex(j).y * Math.Cos(AngR)
                                        entGraf.Vertex(j).x = p.x
                                        entGraf.Vertex(j).y = p.y
                                    Next
                                End If
                            ' Type 10 moves its anchor in Vertex(1) and stores an angle in
                            ' Vertex(2).y, which is rotated by AngR.
                            Case 10
                                p.x = SpostX + entGraf.Vertex(1).x * Math.Cos(AngR) + entGraf.Vertex(1).y * Math.Sin(AngR)
                                p.y = SpostY - entGraf.Vertex(1).x * Math.Sin(AngR) + entGraf.Vertex(1).y * Math.Cos(AngR)
                                entGraf.Vertex(1).x = p.x
                                entGraf.Vertex(1).y = p.y
                                entGraf.Vertex(2).y = entGraf.Vertex(2).y + AngR
                                ' Because AngR is below 2π, one wrap is enough for a stored angle
                                ' that was already in range. The second check handles a stored
                                ' angle that was negative.
                                If entGraf.Vertex(2).y > (2 * Math.PI) Then entGraf.Vertex(2).y = entGraf.Vertex(2).y - (2 * Math.PI)
                                If entGraf.Vertex(2).y < 0 Then entGraf.Vertex(2).y = (2 * Math.PI) + entGraf.Vertex(2).y
                            Case 12
                                ' Type 12 always uses a fixed nine vertices, whatever Num holds.
                                For j = 1 To 9
                                    p.x = SpostX + entGraf.Vertex(j).x * Math.Cos(AngR) + entGraf.Vertex(j).y * Math.Sin(AngR)
                                    p.y = SpostY - entGraf.Vertex(j).x * Math.Sin(AngR) + entGraf.Vertex(j).y * Math.Cos(AngR)
                                    entGraf.Vertex(j).x = p.x
                                    entGraf.Vertex(j).y = p.y
                                Next
                            ' For type 14 only Vertex(2) is moved; CostruisciQuotaturaAltim then
                            ' rebuilds the rest of the entity from its text Stri.
                            Case 14
                                p.x = SpostX + entGraf.Vertex(2).x * Math.Cos(AngR) + entGraf.Vertex(2).y * Math.Sin(AngR)
                                p.y = SpostY - entGraf.Vertex(2).x * Math.Sin(AngR) + entGraf.Vertex(2).y * Math.Cos(AngR)
                                entGraf.Vertex(2).x = p.x
                                entGraf.Vertex(2).y = p.y
                                CostruisciQuotaturaAltim(entGraf, entGraf.Stri)
                        End Select
                        ' Deselecting here leaves nothing selected once the command ends.
                        entGraf.Sel = False
                    End If
                Next
                MemUndo.Seek(4, System.IO.SeekOrigin.Begin)
                MemUndo.Write(TotScrittoCAD)
                MemUndo.Close()
                'aggiorna puntiTopo
                If SelezioneAttiva(2) Then
                    ' The point update gets its own undo record (code 33). The loop below records
                    ' and transforms every topographic point, whether or not it is selected.
                    If (MessageBox.Show(MsgLoader.GetMsg(1795), MsgLoader.GetMsg(1796),
                                    MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes) Then
                        ReindirFileUndo()
                        MemUndo.Write(CType(33, Short))
                        MemUndo.Write(ThpFinCAD)
                        MemUndo.Seek(4, System.IO.SeekOrigin.Current)
                        TotScrittoCAD = 0
                        Dim TotEnt As Integer = puntiTopo.GetCount()
                        For j = 1 To TotEnt
                            Dim puntoTopo As CubeDoc.CubePuntoTopo = puntiTopo.PointByIndex(j)
                            ' Each point is recorded before its position changes, so undo restores
                            ' the original coordinates.
                            MemorizzaDatiUndoPuntiTopo(TotScrittoCAD, puntoTopo, j)
                            p.x = SpostX + puntoTopo.Pos.x * Math.Cos(AngR) + puntoTopo.Pos.y * Math.Sin(AngR)
                            p.y = SpostY - puntoTopo.Pos.x * Math.Sin(AngR) + puntoTopo.Pos.y * Math.Cos(AngR)
                            ' p is worked out from the old x and y before either assignment. The
                            ' two assignments together give Pos as (p.x, p.y, old z).
                            puntoTopo.Pos = New CubeDoc.Types.co3d(p.x, puntoTopo.Pos.y, puntoTopo.Pos.z)
                            puntoTopo.Pos = New CubeDoc.Types.co3d(puntoTopo.Pos.x, p.y, puntoTopo.Pos.z)
                            puntoTopo.Sel = False
                        Next j
                        MemUndo.Seek(4, System.IO.SeekOrigin.Begin)
                        MemUndo.Write(TotScrittoCAD)
                        MemUndo.Close()
                        ' Contours are rebuilt because every point position may have changed.
                        ElaboraTuttiContorni()
                        If AvvisoCAD Then
                            MessageBox.Show(MsgLoader.GetMsg(1797), MsgLoader.GetMsg(458), MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
                        End If
                    Else
                        puntiTopo.UnselectAll()
                    End If
                End If
                ' Resets the prompt, returns to step 1 and sets the default confirm text so the
                ' next alignment can start at once.
                LblIstruz.Text = MsgLoader.GetMsg(1170)
                VarCmdS = 1
                VarCmdOpDef = MsgLoader.GetMsg(601)
                RigeneraGrafica(False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Scales the selected entities about a base point. The factor is either typed in or taken as
    ''' the distance from the base point to a second clicked point.
    ''' </summary>
    Private Sub ScalaCAD(ByVal StriCmd As String, ByVal entGrafiche As CubeEntDisPianta)
        Dim p As Types.co3d
        Dim TipoInput As Short
        If VarCmdS = 1 Then
            SelezionaSoloCAD(StriCmd, entGrafiche, 0)
        ElseIf VarCmdS = 2 And StriCmd = MsgLoader.GetMsg(601) Then
            If Not SelezioneAttiva(1) Then
                MessageBox.Show(MsgLoader.GetMsg(1430), MsgLoader.GetMsg(458), MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation)
                VarCmdS = CShort(VarCmdS - 1)
            Else
                VarCmdS = 3
                LblIstruz.Text = MsgLoader.GetMsg(1798)
            End If
        ElseIf VarCmdS = 3 Then
            LblIstruz.Text = MsgLoader.GetMsg(1799) & " {1}"
            ' Sets "1" as the default input for the next step, matching the "{1}" shown in the
            ' prompt.
            VarCmdOpDef = "1"
            If EstraiCoordinate(StriCmd, p, TipoInput, 0.0, "") Then
                P1Click = p
                VarCmdS = 4
            End If
        ElseIf VarCmdS = 4 Then
            Dim EstraiFatoreScala As Double
            Dim fatX, fatY, fatZ As Double
            Dim i As Integer
            ' If the input cannot be read, the sub exits and stays at step 4. A typed number comes
            ' back in EstraiFatoreScala, while a click comes back in p.
            If Not EstraiCoordinate(StriCmd, p, TipoInput, EstraiFatoreScala, "") Then Exit Sub
            If TipoInput = 0 Then
                ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, p.x, p.y, p.z, 0)
            End If
            ' The "Not (> 0)" form sends both 0 and NaN on to the picked-point branch; only a
            ' negative factor is rejected. After rejection the step stays at 4 for another try.
            If Not (EstraiFatoreScala > 0) Then
                If EstraiFatoreScala < 0 Then
                    MessageBox.Show(MsgLoader.GetMsg(1800), MsgLoader.GetMsg(458), MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation)
                    Exit Sub
                End If
                P2Click = p
                fatX = P2Click.x - P1Click.x
                fatY = P2Click.y - P1Click.y
                ' Only the 2D distance is used. For example, base (0,0) and pick (2,0) give a
                ' factor of 2, while a pick on the base point gives 0 and collapses every vertex
                ' onto the base point.
                EstraiFatoreScala = Math.Sqrt((fatX * fatX) + (fatY * fatY))
            End If
            ' fat is P1·(k−1), so v·k − fat equals P1 + k·(v − P1), which is scaling about P1. For
            ' example, P1.x = 10, k = 2 and v.x = 12 give 24 − 10 = 14.
            fatX = P1Click.x * EstraiFatoreScala - P1Click.x
            fatY = P1Click.y * EstraiFatoreScala - P1Click.y
            fatZ = P1Click.z * EstraiFatoreScala - P1Click.z
            ReindirFileUndo()
            'numeri per identificare i comandi nel file UNDO
            MemUndo.Write(CType(16, Short))
            MemUndo.Write(ThpFinCAD)
            MemUndo.Seek(4, System.IO.SeekOrigin.Current)
            Dim TotScrittoCAD As Integer = 0
            Dim TotEntCAD As Integer = entGrafiche.GetCount()
            For i = 1 To TotEntCAD
                Dim entGraf As Types.Disegno = entGrafiche.EntDisPiantaByIndex(i)
                If entGraf.Sel Then
                    ' The entity is recorded before its vertices are scaled, so undo holds the
                    ' unscaled geometry.
                    MemorizzaDatiUndoCAD(TotScrittoCAD, entGraf, i)
                    Select Case entGraf.Tipo
                        Case 1, 6, 8, 9
                            For j As Integer = 1 To entGraf.Num
                                entGraf.Vertex(j).x = (entGraf.Vertex(j).x * EstraiFatoreScala) - fatX
                                entGraf.Vertex(j).y = (entGraf.Vertex(j).y * EstraiFatoreScala) - fatY
                                entGraf.Vertex(j).z = (entGraf.Vertex(j).z * EstraiFatoreScala) - fatZ
                            Next
                        Case 3, 4 'LINEE,CIRCONFERENZE
                            entGraf.Vertex(1).x = (entGraf.Vertex(1).x * EstraiFatoreScala) - fatX
                            entGraf.Vertex(1).y = (entGraf.Vertex(1).y * EstraiFatoreScala) - fatY
                            entGraf.Vertex(1).z = (entGraf.Vertex(1).z * EstraiFatoreScala) - fatZ
                            ' Vertex(2).x is multiplied without the base-point offset, so it is
                            ' treated as a length rather than a position.
                            entGraf.Vertex(2).x = (entGraf.Vertex(2).x * EstraiFatoreScala)
                        Case 5 'PUNTI
                            entGraf.Vertex(1).x = (entGraf.Vertex(1).x * EstraiFatoreScala) - fatX
                            entGraf.Vertex(1).y = (entGraf.Vertex(1).y * EstraiFatoreScala) - fatY
                            entGraf.Vertex(1).z = (entGraf.Vertex(1).z * EstraiFatoreScala) - fatZ
                        Case 7  'POLILINEE
                            ' The polyline branches mirror alignment: every slot up to the upper
                            ' bound when TipoLin is above 0, otherwise Num slots for the three
                            ' listed kinds, and no change for any other value.
                            If entGraf.TipoLin > 0 Then
                                For j As Integer = 1 To entGraf.Vertex.GetUpperBound(0)
                                    entGraf.Vertex(j).x = (entGraf.Vertex(j).x * EstraiFatoreScala) - fatX
                                    entGraf.Vertex(j).y = (entGraf.Vertex(j).y * EstraiFatoreScala) - fatY
                                    entGraf.Vertex(j).z = (entGraf.Vertex(j).z * EstraiFatoreScala) - fatZ
                                Next
                            ElseIf entGraf.TipoLin = TipiLinee.NonDefinito Or entGraf.TipoLin = TipiLinee.Impianto Or entGraf.TipoLin = TipiLinee.Regione Then
                                For j As Integer = 1 To entGraf.Num
                                    entGraf.Vertex(j).x = (entGraf.Vertex(j).x * EstraiFatoreScala) - fatX
                                    entGraf.Vertex(j).y = (entGraf.Vertex(j).y * EstraiFatoreScala) - fatY
                                    entGraf.Vertex(j).z = (entGraf.Vertex(j).z * EstraiFatoreScala) - fatZ
                                Next
                            End If
                        Case 10
                            entGraf.Vertex(1).x = (entGraf.Vertex(1).x * EstraiFatoreScala) - fatX
                            entGraf.Vertex(1).y = (entGraf.Vertex(1).y * EstraiFatoreScala) - fatY
                            entGraf.Vertex(1).z = (entGraf.Vertex(1).z * EstraiFatoreScala) - fatZ
                            ' As with lines, only the length-like Vertex(2).x is scaled; the angle
                            ' in Vertex(2).y is not touched by scaling.
                            entGraf.Vertex(2).x = (entGraf.Vertex(2).x * EstraiFatoreScala)
                        Case 11, 13, 15
                            For j As Integer = 1 To entGraf.Num
                                entGraf.Vertex(j).x = (entGraf.Vertex(j).x * EstraiFatoreScala) - fatX
                                entGraf.Vertex(j).y = (entGraf.Vertex(j).y * EstraiFatoreScala) - fatY
                                entGraf.Vertex(j).z = (entGraf.Vertex(j).z * EstraiFatoreScala) - fatZ
                            Next
                            ' Vertex(0) is multiplied by the factor without the offset, so for
                            ' these types it behaves as a size rather than a point.
                            entGraf.Vertex(0).x = (entGraf.Vertex(0).x * EstraiFatoreScala)
                            entGraf.Vertex(0).y = (entGraf.Vertex(0).y * EstraiFatoreScala)
                            entGraf.Vertex(0).z = (entGraf.Vertex(0).z * EstraiFatoreScala)
                        Case 12
                            For j As Integer = 1 To 9
                                entGraf.Vertex(j).x = (entGraf.Vertex(j).x * EstraiFatoreScala) - fatX
                                entGraf.Vertex(j).y = (entGraf.Vertex(j).y * EstraiFatoreScala) - fatY
                                entGraf.Vertex(j).z = (entGraf.Vertex(j).z * EstraiFatoreScala) - fatZ
                            Next
                            ' After the nine positioned vertices, Vertex(10).x is scaled as a
                            ' plain length.
                            entGraf.Vertex(10).x = (entGraf.Vertex(10).x * EstraiFatoreScala)
                        ' Type 14 scales seven positioned vertices plus Vertex(0).x and .y as
                        ' sizes, and does not rebuild the entity as alignment does.
                        Case 14
                            For j As Integer = 1 To 7
                                entGraf.Vertex(j).x = (entGraf.Vertex(j).x * EstraiFatoreScala) - fatX
                                entGraf.Vertex(j).y = (entGraf.Vertex(j).y * EstraiFatoreScala) - fatY
                                entGraf.Vertex(j).z = (entGraf.Vertex(j).z * EstraiFatoreScala) - fatZ
                            Next
                            entGraf.Vertex(0).y = (entGraf.Vertex(0).y * EstraiFatoreScala)
                            entGraf.Vertex(0).x = (entGraf.Vertex(0).x * EstraiFatoreScala)
                    End Select
                    ' Every processed entity is deselected, including those of a type not listed
                    ' in the Select Case.
                    entGraf.Sel = False
                End If
            Next
            MemUndo.Seek(4, System.IO.SeekOrigin.Begin)
            MemUndo.Write(TotScrittoCAD)
            MemUndo.Close()
            LblIstruz.Text = MsgLoader.GetMsg(1168)
            ' Unlike delete and align, scaling never updates topographic points or rebuilds
            ' contours.
            VarCmdS = 1
            VarCmdOpDef = MsgLoader.GetMsg(601)
            RigeneraGrafica(False)
        End If
    End Sub

End Class

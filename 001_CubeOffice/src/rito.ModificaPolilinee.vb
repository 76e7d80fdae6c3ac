' Implements interactive editing commands for CAD polylines in the plan view: inserting, deleting
' and filleting vertices, chaining lines into a new polyline, joining two open polylines, squaring
' corners, and turning polylines into constraint contours built from the named survey points they
' pass through. Each command is a small state machine that is called once per user input with the
' typed or clicked command string. The current step is kept in VarCmdS, values carried between
' steps in LocalVarInteger and LocalVarDouble, the prompt in LblIstruz and the default answer in
' VarCmdOpDef. Most commands write an undo record through ReindirFileUndo and MemUndo before
' changing any geometry, then call RigeneraGrafica to redraw.
Imports System.IO

Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm

    '========================================================================================
    '======== Polilinee CAD: Inserimento e cancellazione vertici, unificazione ==============
    '========================================================================================

    Private Sub InserisciVerticePolilinea(ByVal StriCmd As String, ByVal entGrafiche As CubeDoc.CubeEntDisPianta)
        ' Works in two clicks. Step 1 takes the position of the new vertex and marks it with a
        ' cross. Step 2 picks the polyline side that receives it. Until both clicks succeed,
        ' VarCmdS stays where it is.
        Dim RCoord As New CubeDoc.Types.co3d
        Dim RCotaInt As Short
        Dim ok As Boolean
        Dim IndexP As Integer
        Dim IndexV As Integer
        Dim ent As CubeDoc.Types.Disegno
        Dim Contlinea As Integer

        If VarCmdS = 1 Then 'Selezione lato a cui aggiungere un vertice
            Dim RCotaReale As Double
            Dim StrCot As String = ""
            If EstraiCoordinate(StriCmd, RCoord, _
                            RCotaInt, RCotaReale, StrCot) Then
                ' The point from this first click is kept in P1Click and is the one inserted in
                ' step 2. The click in step 2 only chooses the entity and the vertex index.
                P1Click = RCoord
                'posizionamento 1a tartaruga
                DisegnaCrocetta(P1Click.x, P1Click.y, BufferGraphicPianta)
                LblIstruz.Text = MsgLoader.GetMsg(1825)
                VarCmdS = 2
                VarCmdOpDef = ""
            End If
        ElseIf VarCmdS = 2 Then
            ' SelezionaSingolaEntCAD reports the picked entity in IndexP and a vertex index in
            ' IndexV. When nothing is hit, IndexP is not positive, so the click is ignored and the
            ' command waits in step 2.
            ok = SelezionaSingolaEntCAD(entGrafiche, StriCmd, RCotaInt, IndexP, IndexV, RCoord)
            If ok AndAlso IndexP > 0 Then
                ent = entGrafiche.EntDisPiantaByIndex(IndexP)
                ' Only entity types 8 and 15 are accepted. Any other type shows a warning and
                ' leaves the step unchanged, so the user can pick again.
                If ent.Tipo <> 8 And _
                    ent.Tipo <> 15 Then
                    MessageBox.Show(MsgLoader.GetMsg(1826), MsgLoader.GetMsg(458), _
                                MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                End If
                'memorizzo la precedente situazione per eventuale UNDO
                ReindirFileUndo()
                ' The undo record is a type code and ThpFinCAD, then a four-byte slot left empty
                ' by the forward Seek. MemorizzaDatiUndoCAD writes the entity data after that slot
                ' and counts what it writes in Contlinea.
                MemUndo.Write(CShort(51))
                MemUndo.Write(var_global.ThpFinCAD)
                MemUndo.Seek(4, SeekOrigin.Current)
                Contlinea = 0
                MemorizzaDatiUndoCAD(Contlinea, ent, IndexP)
                ' Seeking back to byte offset 4 patches the count into the reserved slot. The slot
                ' must therefore start at offset 4, so anything added to the header before it
                ' would shift the patch onto the wrong bytes.
                MemUndo.Seek(4, SeekOrigin.Begin)
                MemUndo.Write(Contlinea)
                MemUndo.Close()

                'aggiungo un vertice
                ReDim Preserve ent.Vertex(ent.Num + 1)
                ' Num is the length of Vertex, so the ReDim has already raised it by one. Shifts
                ' the old vertices IndexV+1..Num-1 one slot right to open a gap after IndexV. With
                ' 4 vertices and IndexV 2, slots 3 and 4 move to 4 and 5 and the new point goes in
                ' slot 3. The ReDim above must come first or the last copy has no destination.
                Array.Copy(ent.Vertex, IndexV + 1, ent.Vertex, IndexV + 2, ent.Num - IndexV - 1)
                ' The new vertex always goes right after IndexV, whatever the exact position of
                ' the second click along the side.
                ent.Vertex(IndexV + 1) = P1Click
                RigeneraGrafica(False)
                LblIstruz.Text = MsgLoader.GetMsg(1190)
                ' Going back to step 1 lets the user insert further vertices without restarting
                ' the command.
                VarCmdS = 1
                VarCmdOpDef = ""
            End If
        End If
    End Sub

    ''' <summary>
    ''' Deletes one vertex in two clicks. The first click picks the polyline and checks that it
    ''' would keep enough vertices. The second click must land on one of its vertices. Open
    ''' polylines need more than 2 vertices, and closed type 8 polylines need more than 4 vertices,
    ''' because the closing vertex repeats the first one.
    ''' </summary>
    Private Sub CancellaVerticePolilinea(ByVal StriCmd As String, ByVal entGrafiche As CubeDoc.CubeEntDisPianta)
        Dim RCoord As New CubeDoc.Types.co3d
        Dim RCotaInt As Short
        Dim IndexP As Integer
        Dim IndexV As Integer
        Dim i As Integer

        If VarCmdS = 1 Then 'Selezione punto vertice da cancellare
            If SelezionaSingolaEntCAD(entGrafiche, StriCmd, RCotaInt, IndexP, IndexV, RCoord) _
            AndAlso IndexP > 0 Then
                Dim ent As CubeDoc.Types.Disegno = entGrafiche.EntDisPiantaByIndex(IndexP)
                If ent.Tipo <> 8 And ent.Tipo <> 15 Then
                    MessageBox.Show(MsgLoader.GetMsg(1826), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                End If
                'se il numero dei vertici della polilinea scende sotto il valore di 2 impedisco la cancellazione
                'o verrebbe cancellata la polilinea (ma usate il cancella invece)
                If ent.Flag = 0 And ent.Num <= 2 Then
                    MessageBox.Show(MsgLoader.GetMsg(1827), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                ElseIf ent.Tipo = 8 AndAlso ent.Flag = 1 And ent.Num <= 4 Then
                    'se il numero dei vertici della polilinea scende sotto il valore di 4 impedisco la cancellazione
                    'o verrebbe cancellato un vertice innaturale
                    MessageBox.Show(MsgLoader.GetMsg(1828), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                End If
                ' The entity index is the only link between the two clicks. Step 2 re-reads the
                ' entity through LocalVarInteger(0), so the index must still point to the same
                ' entity then.
                LocalVarInteger(0) = IndexP
                LocalVarInteger(1) = IndexV
                ent.Sel = True
                EvidenziaSelezione()
                LblIstruz.Text = MsgLoader.GetMsg(1829)
                VarCmdS = 2
                VarCmdOpDef = ""
            End If
        ElseIf VarCmdS = 2 Then
            Dim RCotaReale As Double
            Dim StrCot As String = ""
            'attendo il click sul vertice da cancellare
            If EstraiCoordinate(StriCmd, RCoord, _
                            RCotaInt, RCotaReale, StrCot) Then
                P1Click = RCoord
                Dim ent As CubeDoc.Types.Disegno = entGrafiche.EntDisPiantaByIndex(LocalVarInteger(0))
                ' Vertices are tested in order, and only the first one that SiPuntoSel matches to
                ' the click is deleted. If no vertex matches, the loop finishes and the message
                ' after it is shown, leaving the command in step 2.
                For i = 1 To ent.Num
                    If SiPuntoSel(ent.Vertex(i).x, ent.Vertex(i).y, _
                            RealToScreenX(P1Click.x), RealToScreenY(P1Click.y)) Then
                        'memorizzo la precedente situazione per eventuale UNDO
                        ReindirFileUndo()
                        ' Uses the same undo layout as vertex insertion: type code, ThpFinCAD, a
                        ' count slot at offset 4 filled after MemorizzaDatiUndoCAD, then the
                        ' entity data.
                        MemUndo.Write(CShort(51))
                        MemUndo.Write(var_global.ThpFinCAD)
                        MemUndo.Seek(4, SeekOrigin.Current)
                        Dim contlinea As Integer = 0
                        MemorizzaDatiUndoCAD(contlinea, ent, LocalVarInteger(0))
                        MemUndo.Seek(4, SeekOrigin.Begin)
                        MemUndo.Write(contlinea)
                        MemUndo.Close()
                        'cancello il vertice
                        If i = ent.Num Then
                            ReDim Preserve ent.Vertex(ent.Num - 1)
                        Else
                            ' Shifts vertices i+1..Num one slot left over the deleted one, and the
                            ' ReDim then drops the last slot. With Num 5 and i 2, slots 3, 4 and 5
                            ' move to 2, 3 and 4. When i is the last vertex there is nothing to
                            ' shift, so only the ReDim is done.
                            Array.Copy(ent.Vertex, i + 1, ent.Vertex, i, ent.Num - i)
                            ReDim Preserve ent.Vertex(ent.Num - 1)
                        End If
                        'se la polilinea deve essere aperta e il numero dei suoi vertici è inferiore a 3 devo cambiarle il flag "aperta/chiusa"
                        If ent.Flag = 1 AndAlso (i = 1 Or i = ent.Num + 1) Then ent.Flag = 0
                        ent.Sel = False
                        RigeneraGrafica(False)
                        'ora attendo il click sul vertice da cancellare
                        LblIstruz.Text = MsgLoader.GetMsg(1193)
                        VarCmdS = 1
                        VarCmdOpDef = ""
                        Exit Sub
                    End If
                Next
                ' This is reached only when the click is near none of the polyline's vertices.
                MessageBox.Show(MsgLoader.GetMsg(1830), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds a new polyline by chaining type 1 entities end to end, starting from the picked one.
    ''' The chain grows at its head or its tail whenever a visible, unselected line has an endpoint
    ''' within var_global.Teta of a free end. The undo record holds the entity count before the new
    ''' polyline is appended.
    ''' </summary>
    Private Sub UnisciSequenzaLinee(ByVal StriCmd As String, ByVal entGrafiche As CubeDoc.CubeEntDisPianta)
        Dim ok As Boolean
        Dim RCoord As New CubeDoc.Types.co3d
        Dim RCotaInt As Short
        Dim IndexP As Integer
        Dim IndexV As Integer
        Dim VerticiPoli() As CubeDoc.Types.co3d
        Dim nEntVerticiPoli As Integer

        Dim LayersDoc As CubeDoc.CubeLayers = var_global.getActiveDocument().GetLayers()


        If VarCmdS = 1 Then
            ok = SelezionaSingolaEntCAD(entGrafiche, StriCmd, RCotaInt, IndexP, IndexV, RCoord)
            If ok Then
                P1Click = RCoord
                If IndexP > 0 Then
                    Dim ent As CubeDoc.Types.Disegno = entGrafiche.EntDisPiantaByIndex(IndexP)
                    Dim i As Integer
                    Dim J As Integer
                    Dim lay As CubeDoc.Types.Layer
                    ' Only Vertex(1) and Vertex(2) of each type 1 entity are read, so every
                    ' chained entity is treated as a two-point segment.
                    If ent.Tipo <> 1 Then
                        MessageBox.Show(MsgLoader.GetMsg(1831), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    End If
                    ' Sel marks lines already in the chain, the starting one included. This is
                    ' what stops the scan from joining the same line twice.
                    ent.Sel = True
                    'inizializzo il vettore che conterrà i vertici della nuova polilinea
                    nEntVerticiPoli = 2
                    ReDim VerticiPoli(nEntVerticiPoli)
                    VerticiPoli(1) = ent.Vertex(1)
                    VerticiPoli(2) = ent.Vertex(2)
                    'ricerco adesso le altre
Loopentita:
                    'ricerca della linea il cui estremo coincide con l'estremo libero della polilinea da costruire
                    For J = 1 To entGrafiche.GetCount()
                        ent = entGrafiche.EntDisPiantaByIndex(J)
                        lay = LayersDoc.LayerByIndex(ent.Layer)
                        If ent.Tipo = 1 And lay.visibile And Not ent.Sel Then
                            ' These two tests compare the head, VerticiPoli(1), with each endpoint
                            ' of the candidate. The endpoint that does not touch becomes the new
                            ' head.
                            If Math.Abs(VerticiPoli(1).x - ent.Vertex(1).x) < var_global.Teta And Math.Abs(VerticiPoli(1).y - ent.Vertex(1).y) < var_global.Teta Then
                                'modifico le estensioni della polilinea
                                nEntVerticiPoli = nEntVerticiPoli + 1
                                ReDim Preserve VerticiPoli(nEntVerticiPoli)
                                ' Shifts the existing points one slot right to free slot 1. With
                                ' nEntVerticiPoli raised to 4, points 1..3 move to 2..4.
                                Array.Copy(VerticiPoli, 1, VerticiPoli, 2, VerticiPoli.GetUpperBound(0) - 1)
                                VerticiPoli(1) = ent.Vertex(2)
                                ent.Sel = True
                                'elaboro il prossimo vertice
                                GoTo Loopentita
                            ElseIf Math.Abs(VerticiPoli(1).x - ent.Vertex(2).x) < var_global.Teta And Math.Abs(VerticiPoli(1).y - ent.Vertex(2).y) < var_global.Teta Then
                                nEntVerticiPoli = nEntVerticiPoli + 1
                                ReDim Preserve VerticiPoli(nEntVerticiPoli)
                                Array.Copy(VerticiPoli, 1, VerticiPoli, 2, VerticiPoli.GetUpperBound(0) - 1)
                                VerticiPoli(1) = ent.Vertex(1)
                                ent.Sel = True
                                'elaboro il prossimo vertice
                                GoTo Loopentita
                            End If
                            ' These two tests compare the tail with each endpoint of the
                            ' candidate, and the far endpoint is appended. Example: starting from
                            ' (0,0)-(1,0), the line (1,0)-(1,1) matches the tail, so (1,1) is
                            ' appended.
                            If Math.Abs(VerticiPoli(nEntVerticiPoli).x - ent.Vertex(1).x) < var_global.Teta And Math.Abs(VerticiPoli(nEntVerticiPoli).y - ent.Vertex(1).y) < var_global.Teta Then
                                nEntVerticiPoli = nEntVerticiPoli + 1
                                ReDim Preserve VerticiPoli(nEntVerticiPoli)
                                VerticiPoli(nEntVerticiPoli) = ent.Vertex(2)
                                ent.Sel = True
                                'elaboro il prossimo vertice
                                GoTo Loopentita
                            ElseIf Math.Abs(VerticiPoli(nEntVerticiPoli).x - ent.Vertex(2).x) < var_global.Teta And Math.Abs(VerticiPoli(nEntVerticiPoli).y - ent.Vertex(2).y) < var_global.Teta Then
                                nEntVerticiPoli = nEntVerticiPoli + 1
                                ReDim Preserve VerticiPoli(nEntVerticiPoli)
                                VerticiPoli(nEntVerticiPoli) = ent.Vertex(1)
                                ent.Sel = True
                                'elaboro il prossimo vertice
                                GoTo Loopentita
                            End If
                        End If
                    Next
                    ' A count still at 2 means no other line touched either end, so nothing is
                    ' created. The lines marked Sel stay marked.
                    If nEntVerticiPoli = 2 Then
                        MessageBox.Show(MsgLoader.GetMsg(1832), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    End If
                    'memorizzo la precedente situazione per eventuale UNDO
                    IndexP = entGrafiche.GetCount()
                    ReindirFileUndo()
                    MemUndo.Write(CShort(1))
                    MemUndo.Write(var_global.ThpFinCAD)
                    MemUndo.Write(IndexP)
                    MemUndo.Close()
                    'inserisco la polilinea
                    IndexP = IndexP + 1
                    ' The new polyline takes the active layer and the drawing settings in
                    ' ImpostDis for colour, line type and thickness, not the properties of the
                    ' joined lines.
                    ent = entGrafiche.AddNewEntityOfType(CubeDoc.Types.EntityTypeEnum.Polyline)
                    ent.Num = nEntVerticiPoli
                    ent.Layer = LayerActive
                    ent.Colore = ImpostDis(1)
                    ent.TipoLin = ImpostDis(2)
                    ent.Spessore = ImpostDis(3)
                    ReDim ent.Vertex(nEntVerticiPoli)
                    For i = 1 To nEntVerticiPoli
                        ent.Vertex(i) = VerticiPoli(i)
                    Next
                    ' When the chain's two ends meet within Teta, Flag is set to 1. This is the
                    ' same closed-polyline convention that the vertex commands rely on.
                    If Math.Abs(VerticiPoli(1).x - VerticiPoli(nEntVerticiPoli).x) < var_global.Teta And Math.Abs(VerticiPoli(1).y - VerticiPoli(nEntVerticiPoli).y) < var_global.Teta Then
                        ent.Flag = 1
                    Else
                        ent.Flag = 0
                    End If
                    ' The new polyline is highlighted briefly and then deselected, leaving no
                    ' selection behind.
                    ResetSelezione()
                    ent.Sel = True
                    EvidenziaSelezione()
                    ent.Sel = False
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Turns selected type 8 polylines into constraint contours made of the named survey points
    ''' found at their vertices. Step 1 collects the selection. Step 2 runs only when the command
    ''' equals message 601, which is also the default answer left after completion.
    ''' </summary>
    Private Sub PolilineeToVincolo(ByVal StriCmd As String, ByVal entGrafiche As CubeDoc.CubeEntDisPianta)

        Dim DDC As CubeDoc.CubeDocument = var_global.getActiveDocument()
        Dim LayersDoc As CubeDoc.CubeLayers = DDC.GetLayers()
        Dim puntiTopo As CubeDoc.CubePuntiTopo = DDC.GetPuntiTopo()
        Dim contorni As CubeDoc.CubeContorni = DDC.GetContorni()
        Dim i As Integer
        Dim z As Integer
        Dim Cont As Integer
        Dim StriC As String
        Dim IdLibr As Short

        'Conversione di polilinee in contorni
        If VarCmdS = 1 Then
            SelezionaSoloCAD(StriCmd, entGrafiche, 8)
        ElseIf VarCmdS = 2 And StriCmd = MsgLoader.GetMsg(601) Then
            Dim ent As CubeDoc.Types.Disegno
            Dim ct As CubeDoc.Contorno
            Dim pt As CubeDoc.CubePuntoTopo
            Dim numpoli As Integer
            Dim n As Integer

            ' The contour count before any additions goes into the undo record.
            numpoli = contorni.GetCount()

            ReindirFileUndo()
            MemUndo.Write(CShort(41))
            MemUndo.Write(var_global.ThpFinCAD)
            MemUndo.Write(numpoli)
            MemUndo.Close()

            For i = 1 To entGrafiche.GetCount()
                ent = entGrafiche.EntDisPiantaByIndex(i)
                ' Only selected type 8 entities with at least 2 vertices are converted.
                If ent.Tipo = 8 And ent.Sel And ent.Num >= 2 Then
                    StriC = ""
                    n = 0
                    For z = 1 To ent.Num
                        ' Each vertex is compared with every named point on a visible layer. Every
                        ' point within Teta adds its name followed by "|", so one vertex can
                        ' contribute several names or none.
                        For Cont = 1 To puntiTopo.GetCount()
                            pt = puntiTopo.PointByIndex(Cont)
                            If LayersDoc.LayerByIndex(pt.Layer).visibile And pt.Nome <> "" AndAlso (Math.Abs(pt.Pos.x - ent.Vertex(z).x) < var_global.Teta And Math.Abs(pt.Pos.y - ent.Vertex(z).y) < var_global.Teta) Then
                                StriC = StriC & pt.Nome & "|"
                                n = n + 1
                                ' When several points match, the library id of the last match
                                ' wins.
                                IdLibr = pt.idLibretto
                            End If
                        Next
                    Next
                    ' A contour needs at least two matched names. Example: points P1 at vertex 1
                    ' and P3 at vertex 3, and nothing at vertex 2, give "P1|P3|" with n = 2, so a
                    ' contour is created.
                    If n >= 2 Then
                        numpoli = numpoli + 1
                        ct = contorni.AddNewContorno()
                        ct.Nome = MsgLoader.GetMsg(575) 'Contorno
                        ct.Tipo = 10 'Contorno di vincolo
                        ct.Qualita = ""
                        ct.NumV = n
                        ct.layer = LayerActive ' Layer corrente
                        ct.idLibretto = IdLibr
                        ct.StriPunti = StriC
                        ' Here ct.vertex is only sized to n, while every ColTl entry is set to 10.
                        ReDim ct.vertex(n)
                        ReDim ct.ColTl(n)
                        For Cont = 1 To n
                            ct.ColTl(Cont) = 10
                        Next
                    End If
                    ' The selection is cleared whether or not a contour was created from this
                    ' polyline.
                    ent.Sel = False
                End If
            Next
            'Calcolo cordinate estreme di tutti i contorni.
            ElaboraTuttiContorni()
            RigeneraGrafica(False)
            AggiornaAutoGestioneProgetto()
            LblIstruz.Text = MsgLoader.GetMsg(1198)
            VarCmdS = 1
            ' Leaving message 601 as the default lets the confirmation be repeated after a new
            ' selection.
            VarCmdOpDef = MsgLoader.GetMsg(601)
        End If
    End Sub

    ''' <summary>
    ''' Fillets one vertex in four steps: pick the polyline, pick the vertex, type the radius, then
    ''' type the number of segments. The work is done by cls_raccordi, with TipoR choosing between
    ''' circular (1) and parabolic (2). No undo record is written here.
    ''' </summary>
    Private Sub RaccordaVerticePoli(ByVal StriCmd As String, ByVal entGrafiche As CubeDoc.CubeEntDisPianta, ByVal TipoR As Short)
        Dim RCoord As New CubeDoc.Types.co3d
        Dim RCotaInt As Short
        Dim IndexP As Integer
        Dim IndexV As Integer
        Dim i As Integer
        Dim r As Single
        Dim nline As Short
        Dim ok As Boolean
        If VarCmdS = 1 Then
            ok = SelezionaSingolaEntCAD(entGrafiche, StriCmd, RCotaInt, IndexP, IndexV, RCoord)
            If ok AndAlso IndexP > 0 Then
                Dim ent As CubeDoc.Types.Disegno = entGrafiche.EntDisPiantaByIndex(IndexP)
                If ent.Tipo <> 8 And ent.Tipo <> 15 Then
                    MessageBox.Show(MsgLoader.GetMsg(1826), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                End If
                ' Uses the same minimum vertex counts as vertex deletion: more than 2 for open
                ' polylines and more than 4 for closed type 8.
                If ent.Flag = 0 And ent.Num <= 2 Then
                    MessageBox.Show(MsgLoader.GetMsg(1833), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                ElseIf ent.Tipo = 8 AndAlso ent.Flag = 1 And ent.Num <= 4 Then
                    MessageBox.Show(MsgLoader.GetMsg(1828), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                End If
                ' The polyline index is kept for later steps. The vertex index follows in
                ' LocalVarInteger(1) during step 2.
                LocalVarInteger(0) = IndexP
                ent.Sel = True
                EvidenziaSelezione()
                LblIstruz.Text = MsgLoader.GetMsg(1834)
                VarCmdS = 2
                VarCmdOpDef = ""
            End If
        ElseIf VarCmdS = 2 Then
            Dim RCotaReale As Double
            Dim StrCot As String = ""
            If EstraiCoordinate(StriCmd, RCoord, RCotaInt, RCotaReale, StrCot) Then
                P1Click = RCoord
                Dim ent As CubeDoc.Types.Disegno = entGrafiche.EntDisPiantaByIndex(LocalVarInteger(0))
                For i = 1 To ent.Num
                    If SiPuntoSel(ent.Vertex(i).x, ent.Vertex(i).y, RealToScreenX(P1Click.x), RealToScreenY(P1Click.y)) Then
                        LocalVarInteger(1) = i
                        ' In Visual Basic, And binds tighter than Or, so this reads as (open type
                        ' 8 or any type 15) and an end vertex was picked. Such an end vertex has
                        ' only one side and cannot be filleted.
                        If (ent.Tipo = 8 And ent.Flag = 0 Or ent.Tipo = 15) AndAlso (i = 1 Or i = ent.Num) Then
                            MessageBox.Show(MsgLoader.GetMsg(1835), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            Exit Sub
                        ElseIf ent.Tipo = 8 AndAlso ent.Flag = 1 Then
                            If i = 1 Or i = ent.Num Then
                                ' On a closed polyline the seam vertex is moved inside by rotating
                                ' the list one place. A,B,C,D,A becomes B,C,D,A,B, and the fillet
                                ' index becomes Num - 1, which is where A now sits.
                                Array.Copy(ent.Vertex, 2, ent.Vertex, 1, ent.Num - 1)
                                ent.Vertex(ent.Num) = ent.Vertex(1)
                                LocalVarInteger(1) = ent.Num - 1
                            End If
                        End If
                        LblIstruz.Text = MsgLoader.GetMsg(1836)
                        VarCmdS = 3
                        VarCmdOpDef = ""
                        Exit For
                    End If
                Next
                ' When no vertex matched, the For loop ends with i = Num + 1, so this check is
                ' true only after an unmatched click.
                If i > ent.Num Then
                    MessageBox.Show(MsgLoader.GetMsg(1830), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                End If
            End If
        ElseIf VarCmdS = 3 Then
            'richiesta valore del raggio da fornire
            If Not EstraiCoordinate(StriCmd, RCoord, RCotaInt, LocalVarDouble(0), "") Then Exit Sub
            ' The radius must be strictly positive. Otherwise the command stays in step 3.
            If LocalVarDouble(0) <= 0 Then
                MessageBox.Show(MsgLoader.GetMsg(1837), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If
            LblIstruz.Text = MsgLoader.GetMsg(1838)
            VarCmdS = 4
            VarCmdOpDef = ""
        ElseIf VarCmdS = 4 Then
            ' The radius is saved before LocalVarDouble(0) is reused for the count typed in this
            ' step, and put back when the count is refused.
            r = LocalVarDouble(0)
            If Not EstraiCoordinate(StriCmd, RCoord, RCotaInt, LocalVarDouble(0), "") Then Exit Sub
            ' The segment count must be greater than 2 and at most 32000, so nline still fits in a
            ' Short.
            If Val(LocalVarDouble(0)) <= 2 Or Val(LocalVarDouble(0)) > 32000 Then
                MessageBox.Show(MsgLoader.GetMsg(1839), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                LocalVarDouble(0) = r
                Exit Sub
            End If
            ' CShort rounds to the nearest whole number, with ties going to even. A count of 10
            ' gives nline 11, and 2.6 gives 3 and then nline 4.
            nline = CShort(LocalVarDouble(0)) + 1

            Dim r1 As New cls_raccordi
            ' Any TipoR other than 1 or 2 performs no fillet, but still redraws and returns to
            ' step 1.
            If TipoR = 1 Then
                r1.RaccordoCircolarePlanim(LocalVarInteger(0), LocalVarInteger(1), r, nline)
            ElseIf TipoR = 2 Then
                r1.RaccordoParabolicoVerticalePlanim(LocalVarInteger(0), LocalVarInteger(1), r, nline)
            End If
            r1 = Nothing
            RigeneraGrafica(False)
            LblIstruz.Text = MsgLoader.GetMsg(1201)
            VarCmdS = 1
            VarCmdOpDef = ""
        End If
    End Sub
    ''' <summary>
    ''' Squares the corners of a type 8 polyline in two steps: pick it, then give a positive
    ''' tolerance. The vertices are copied into separate X and Y arrays for
    ''' fCAD.OrtogonalizzaVertici, and they are copied back only when that call reports success.
    ''' </summary>
    Private Sub OrtogonalizzaPolilinea(ByVal StriCmd As String, ByVal entGrafiche As CubeDoc.CubeEntDisPianta)
        Dim RCoord As New CubeDoc.Types.co3d
        Dim RCotaInt As Short
        Dim IndexP As Integer
        Dim IndexV As Integer
        Dim i As Integer
        Dim ok As Boolean
        Dim VertX() As Double
        Dim VertY() As Double
        If VarCmdS = 1 Then
            ok = SelezionaSingolaEntCAD(entGrafiche, StriCmd, RCotaInt, IndexP, IndexV, RCoord)
            If ok AndAlso IndexP > 0 Then
                Dim ent As CubeDoc.Types.Disegno = entGrafiche.EntDisPiantaByIndex(IndexP)
                If ent.Tipo <> 8 Then
                    MessageBox.Show(MsgLoader.GetMsg(1677), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                End If
                LocalVarInteger(0) = IndexP
                ent.Sel = True
                EvidenziaSelezione()
                ' The prompt lists the suggested tolerances, and 0.0001 becomes the default
                ' answer.
                LblIstruz.Text = MsgLoader.GetMsg(1840) & " ({0.0001} / [0.001] / [0.01] / [0.1])"
                VarCmdS = 2
                VarCmdOpDef = "0.0001"
            End If
        ElseIf VarCmdS = 2 Then
            If EstraiCoordinate(StriCmd, RCoord, RCotaInt, LocalVarDouble(0), "") Then
                ' Zero or negative tolerances are refused, and the command waits in step 2.
                If LocalVarDouble(0) <= 0 Then
                    MessageBox.Show(MsgLoader.GetMsg(1841), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                End If

                ' OCCORRE MEMORIZZARE LA SITUAZIONE PRIMA DELLE MODIFICHE:
                Dim ent As CubeDoc.Types.Disegno = entGrafiche.EntDisPiantaByIndex(LocalVarInteger(0))
                ReindirFileUndo()
                MemUndo.Write(CShort(51))
                MemUndo.Write(var_global.ThpFinCAD)
                MemUndo.Seek(4, SeekOrigin.Current)
                Dim contlinea As Integer = 0
                Call MemorizzaDatiUndoCAD(contlinea, ent, LocalVarInteger(0))
                MemUndo.Seek(4, SeekOrigin.Begin)
                MemUndo.Write(contlinea)
                MemUndo.Close()
                ' The arrays follow the 1-based vertex indexing, so slot 0 is not filled.
                ReDim VertX(ent.Num)
                ReDim VertY(ent.Num)
                For i = 1 To ent.Num
                    VertX(i) = ent.Vertex(i).x
                    VertY(i) = ent.Vertex(i).y
                Next
                ent.Sel = False
                ' The closed flag is passed in together with the tolerance. When the call returns
                ' False, the vertices are left as they were and only a message is shown.
                If fCAD.OrtogonalizzaVertici(VertX, VertY, ent.Flag, LocalVarDouble(0)) Then
                    For i = 1 To ent.Num
                        ent.Vertex(i).x = VertX(i)
                        ent.Vertex(i).y = VertY(i)
                    Next
                    RigeneraGrafica(False)
                Else
                    MessageBox.Show(MsgLoader.GetMsg(1842), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
                VarCmdS = 1
                LblIstruz.Text = MsgLoader.GetMsg(1193)
                VarCmdOpDef = ""
            End If
        End If
    End Sub

    ''' <summary>
    ''' Appends the vertices of a second open type 8 polyline to the end of a first one. The user
    ''' picks the two polylines and then answers message 1067 to keep the second polyline's order,
    ''' or message 825 to reverse it. Only the first polyline is saved for undo.
    ''' </summary>
    Private Sub UnisciPolilinee(ByVal StriCmd As String, ByVal entGrafiche As CubeDoc.CubeEntDisPianta)
        Dim RCoord As New CubeDoc.Types.co3d
        Dim RCotaInt As Short
        Dim IndexP As Integer
        Dim IndexV As Integer
        Dim i As Integer
        Dim startpoly As Boolean
        Dim ok As Boolean
        If VarCmdS = 1 Then
            ok = SelezionaSingolaEntCAD(entGrafiche, StriCmd, RCotaInt, IndexP, IndexV, RCoord)
            If ok AndAlso IndexP > 0 Then
                Dim ent As CubeDoc.Types.Disegno = entGrafiche.EntDisPiantaByIndex(IndexP)
                If ent.Tipo <> 8 Then
                    MessageBox.Show(MsgLoader.GetMsg(1677), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                ElseIf ent.Flag = 1 Then
                    MessageBox.Show(MsgLoader.GetMsg(1843), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                End If
                LocalVarInteger(0) = IndexP
                ent.Sel = True
                EvidenziaSelezione()
                LblIstruz.Text = MsgLoader.GetMsg(1844)
                VarCmdS = 2
                VarCmdOpDef = ""
            End If
        ElseIf VarCmdS = 2 Then
            ok = SelezionaSingolaEntCAD(entGrafiche, StriCmd, RCotaInt, IndexP, IndexV, RCoord)
            If ok AndAlso IndexP > 0 Then
                Dim ent As CubeDoc.Types.Disegno = entGrafiche.EntDisPiantaByIndex(IndexP)
                If ent.Tipo <> 8 Then
                    MessageBox.Show(MsgLoader.GetMsg(1677), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                ElseIf ent.Flag = 1 Then
                    MessageBox.Show(MsgLoader.GetMsg(1843), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                ElseIf IndexP = LocalVarInteger(0) Then
                    MessageBox.Show(MsgLoader.GetMsg(1845), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                End If
                LocalVarInteger(1) = IndexP
                ent.Sel = True
                EvidenziaSelezione()
                LblIstruz.Text = MsgLoader.GetMsg(1066)
                VarCmdS = 3
                ' Message 1067, which keeps the second polyline's order, is offered as the default
                ' answer.
                VarCmdOpDef = MsgLoader.GetMsg(1067)
            End If


        ElseIf VarCmdS = 3 AndAlso Not (StriCmd.Trim = "") Then
            ' The input is trimmed and lowercased before comparison, so the loaded messages must
            ' match that form. Any other text shows a warning and stays in step 3.
            If StriCmd.Trim.ToLower = MsgLoader.GetMsg(1067) Then
                startpoly = True
            ElseIf StriCmd.Trim.ToLower = MsgLoader.GetMsg(825) Then
                startpoly = False
            Else
                MessageBox.Show(MsgLoader.GetMsg(1068), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If
            ' Only ent1 receives vertices, and ent2's own vertex array is not changed here.
            Dim ent1 As CubeDoc.Types.Disegno = entGrafiche.EntDisPiantaByIndex(LocalVarInteger(0))
            Dim ent2 As CubeDoc.Types.Disegno = entGrafiche.EntDisPiantaByIndex(LocalVarInteger(1))
            'memorizzo la precedente situazione per eventuale UNDO
            ReindirFileUndo()
            MemUndo.Write(CShort(51))
            MemUndo.Write(var_global.ThpFinCAD)
            MemUndo.Seek(4, SeekOrigin.Current)
            Dim contlinea As Integer = 0
            MemorizzaDatiUndoCAD(contlinea, ent1, LocalVarInteger(0))
            MemUndo.Seek(4, SeekOrigin.Begin)
            MemUndo.Write(contlinea)
            MemUndo.Close()
            ' Num is the length of Vertex, so after the ReDim ent1.Num is n1 + n2 and the old
            ' vertices of ent1 end at ent1.Num - ent2.Num.
            ReDim Preserve ent1.Vertex(ent1.Num + ent2.Num)
            If startpoly Then
                ' Copies in order: with n1 = 3 and n2 = 2, slots 4 and 5 receive ent2 vertices 1
                ' and 2.
                For i = ent1.Num - ent2.Num + 1 To ent1.Num
                    ent1.Vertex(i) = ent2.Vertex(i - ent1.Num + ent2.Num)
                Next
            Else
                ' Copies in reverse: with n1 = 3 and n2 = 2, slot 5 receives ent2 vertex 1 and
                ' slot 4 receives vertex 2.
                For i = ent1.Num To ent1.Num - ent2.Num + 1 Step -1
                    ent1.Vertex(i) = ent2.Vertex(ent1.Num - i + 1)
                Next
            End If
            ' Both polylines are deselected before the redraw, so no highlight is left.
            ent1.Sel = False
            ent2.Sel = False
            RigeneraGrafica(False)
            LblIstruz.Text = MsgLoader.GetMsg(1205)
            VarCmdS = 1
            VarCmdOpDef = ""
        End If
    End Sub

End Class

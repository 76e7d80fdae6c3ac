' Commands on the topographic points of the active document: renaming, summarising a selection,
' moving label offsets, flagging vertex or direction points, attaching blocks and images, loading
' point codes, moving CAD vertices that sit under a point, and proposing new point names. The
' command handlers are called once per user input with the text in StriCmd, and they advance
' through steps kept in the shared VarCmdS, with prompts shown in LblIstruz and the default option
' in VarCmdOpDef. Every edit follows the same order: ReindirFileUndo, then a header and one
' snapshot per changed item written to MemUndo, then the record count patched in, and only then
' the change itself and RigeneraGrafica. P1Click is shared between the offset command and its live
' preview.
Imports CubeDoc.Types
Imports System.IO

Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub RinominaPuntoSuContorni(ByVal idLib As Short, _
                                        ByVal OldName As String, _
                                        ByVal NewName As String)
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        '' Rinomina i punti in topo nei contorni
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Dim cntDoc As CubeDoc.CubeContorni = getActiveDocument.GetContorni
        ' Works through every contour of the active document by its 1-based position and passes
        ' that position to undo.CambiaNomePuntoContorno, which does the actual rename.
        Dim kk As Integer
        Dim SbCtrn As New undo
        Dim punto As CubeDoc.Contorno
        For kk = 1 To cntDoc.GetCount
            punto = cntDoc.ContornoByIndex(kk)
            ' Contours with an empty name are skipped. Only contours whose idLibretto matches
            ' idLib are touched, so a point with the same name in another libretto keeps its name.
            If punto.Nome <> "" Then
                If punto.idLibretto = idLib Then
                    Call SbCtrn.CambiaNomePuntoContorno(kk, OldName, NewName)
                End If
            End If
        Next kk
        SbCtrn = Nothing
    End Sub
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub RinominaPuntoSuImmagini(ByRef Pto As CubeDoc.CubePuntoTopo, _
                                        ByVal OldName As String, _
                                        ByVal NewName As String)
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        'Gestisce il rinominare dei punti in topo alle immagini collegate
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Dim SbtUndo As undo
        ' Nothing is done unless a THP file is open and the point has an image resource.
        If FileThpAperto = "" Then Exit Sub
        If Pto.Risorsa = "" Then Exit Sub
        SbtUndo = New undo
        If Pto.Risorsa <> "" Then
            Dim NewRisorsa As String = ""
            ' NewRisorsa starts empty and is only used if the call fills it in. An empty result
            ' leaves the point unchanged.
            SbtUndo.CambiaNomePuntoSuImmagini(Pto.idLibretto, OldName, NewName, NewRisorsa)
            If NewRisorsa <> "" Then
                ' The stored path is replaced only when the old file no longer exists on disk, and
                ' the properties form label is updated to match. If the old path still exists, the
                ' point keeps it.
                If Not File.Exists(Pto.Risorsa) Then
                    Pto.Risorsa = NewRisorsa
                    frm_propPto.lbl_risorsa.Text = NewRisorsa
                End If
            End If
        End If
        SbtUndo = Nothing
    End Sub
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ''' <summary>
    ''' Seleziona i puntotopo in vettoriale e restituisce le
    ''' caratteristiche dell'ultimo selezionato
    ''' </summary>
    ''' <param name="NumSel">Contiene il numero di punti selezionati</param>
    ''' <param name="IdSel">Identificativo dell'ultimo selezionato</param>
    ''' <param name="NomeFont">Nome del font del toponimo</param>
    ''' <param name="Simbolo">Codice tipo di simbolo abbinato</param>
    ''' <param name="Descrizione">Descrizione del punto</param>
    ''' <param name="Code">Codice associato al punto</param>
    ''' <param name="ColoreSimb">Colore del simbolo</param>
    ''' <param name="ColoreTxt">Colore del toponimo</param>
    ''' <param name="Layer">Numero di layer</param>
    ''' <param name="HFont">Altezza caratteri alfanumerici del toponimo</param>
    ''' <param name="Etichetta">Toponimo associato al punto</param>
    ''' <param name="DimSimb">Dimensione di disegno del simbolo</param>
    ''' <param name="RotSimb">Angolo di rotazione del simbolo</param>
    ''' <param name="idLibretto">Identificativo libretto</param>
    Private Sub AnalizzaSelezionePuntiTopo(ByRef NumSel As Integer, _
                                           ByRef IdSel As Integer, _
                                           ByRef NomeFont As String, _
                                           ByRef Simbolo As Short, _
                                           ByRef Descrizione As String, _
                                           ByRef Code As String, _
                                           ByRef ColoreSimb As Short, _
                                           ByRef ColoreTxt As Short, _
                                           ByRef Layer As Short, _
                                           ByRef HFont As Single, _
                                           ByRef Etichetta As String, _
                                           ByRef DimSimb As Single, _
                                           ByRef RotSimb As Single, _
                                           ByRef idLibretto As Short)
        ' Scans the points in two passes. The first pass stops at the lowest-indexed selected
        ' point and copies its values into the ByRef outputs. The second pass compares each later
        ' selected point against those values and overwrites any field that differs with a "mixed"
        ' marker: "[xxx]" for strings and -10 for numbers. For example, two selected points with
        ' HFont 2.5 and 3 return HFont = -10 and NumSel = 2. If nothing is selected, the outputs
        ' are left exactly as the caller passed them.
        Dim Doc As CubeDoc.CubeDocument = getActiveDocument()
        Dim cls As CubeDoc.CubeLayers = Doc.GetLayers
        Dim cpt As CubeDoc.CubePuntiTopo = Doc.GetPuntiTopo
        Dim Pto As CubeDoc.CubePuntoTopo
        Dim kk As Integer, ii As Integer
        Dim iii As Integer
        iii = 0
        For kk = 1 To cpt.GetCount
            Pto = cpt.PointByIndex(kk)
            ' IdSel receives the index of the first selected point in index order, not the last
            ' one selected.
            If Pto.Sel = True Then
                NumSel = 1
                NomeFont = Pto.NomeFont
                Simbolo = Pto.Simbolo
                If Not IsNothing(Pto.Descrizione) Then
                    Descrizione = Pto.Descrizione
                Else
                    Descrizione = ""
                End If
                If Not IsNothing(Pto.Code) Then
                    Code = Pto.Code
                Else
                    Code = ""
                End If
                ColoreSimb = Pto.ColoreSimb
                ColoreTxt = Pto.ColoreTxt
                Layer = Pto.Layer
                HFont = Pto.HFont
                If Not IsNothing(Pto.Etichetta) Then
                    Etichetta = Pto.Etichetta
                Else
                    Etichetta = ""
                End If
                DimSimb = Pto.DimSimb
                RotSimb = Pto.RotSimb
                idLibretto = Pto.idLibretto
                IdSel = kk
                iii = kk
                ' The globals take the first point's libretto and index, before any later point
                ' can turn idLibretto into -10.
                idLibrettoGlobal = idLibretto
                IdSelGlobal = IdSel
                Exit For
            End If
        Next kk
        ' iii is still 0 only when no point is selected.
        If iii = 0 Then Exit Sub
        For ii = iii + 1 To cpt.GetCount
            Pto = cpt.PointByIndex(ii)
            If Pto.Sel = True Then
                NumSel += 1
                ' Once a field holds a marker it stays a marker, because every later comparison
                ' against it also differs.
                If NomeFont <> Pto.NomeFont Then NomeFont = "[xxx]"
                If Simbolo <> Pto.Simbolo Then Simbolo = -10
                ' A later point whose Descrizione, Code or Etichetta is Nothing does not count as
                ' different, so only points that have a value can mark these fields as mixed.
                If Not IsNothing(Pto.Descrizione) Then
                    If Descrizione <> Pto.Descrizione Then Descrizione = "[xxx]"
                End If
                If Not IsNothing(Pto.Code) Then
                    If Code <> Pto.Code Then Code = "[xxx]"
                End If
                If ColoreSimb <> Pto.ColoreSimb Then ColoreSimb = -10
                If ColoreTxt <> Pto.ColoreTxt Then ColoreTxt = -10
                If Layer <> Pto.Layer Then Layer = -10
                If HFont <> Pto.HFont Then HFont = -10
                If Not IsNothing(Pto.Etichetta) Then
                    If Etichetta <> Pto.Etichetta Then Etichetta = "[xxx]"
                End If
                If DimSimb <> Pto.DimSimb Then DimSimb = -10
                If RotSimb <> Pto.RotSimb Then RotSimb = -10
                If idLibretto <> Pto.idLibretto Then idLibretto = -10
            End If
        Next ii
    End Sub
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub MemorizzaDatiUndoPuntiTopo(ByRef kk As Integer, _
                                           ByVal Punto As CubeDoc.CubePuntoTopo, _
                                           ByVal ii As Integer)
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        '' Ricorda lo stato iniziale dei puntitopo
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        kk += 1
        ' Writes one snapshot of a point to the undo stream and increments the caller's counter
        ' kk. The field order here is the record layout, so any reader must consume fields in
        ' exactly this order. Nothing strings are written as "" because BinaryWriter.Write(String)
        ' throws on null.
        MemUndo.Write(ii)
        MemUndo.Write(Punto.Nome)
        MemUndo.Write(Punto.Tipo)
        MemUndo.Write(Punto.Pos.x)
        MemUndo.Write(Punto.Pos.y)
        MemUndo.Write(Punto.Pos.z)
        MemUndo.Write(Punto.OffsetX)
        MemUndo.Write(Punto.OffsetY)
        If IsNothing(Punto.Descrizione) Then
            MemUndo.Write("")
        Else
            MemUndo.Write(Punto.Descrizione)
        End If


        If IsNothing(Punto.Code) Then
            MemUndo.Write("")
        Else
            MemUndo.Write(Punto.Code)
        End If
        MemUndo.Write(Punto.Simbolo)
        MemUndo.Write(Punto.ColoreSimb)
        MemUndo.Write(Punto.ColoreTxt)
        MemUndo.Write(Punto.DimSimb)
        MemUndo.Write(Punto.RotSimb)
        MemUndo.Write(Punto.HFont)
        MemUndo.Write(Punto.NomeFont)
        MemUndo.Write(Punto.Layer)
        MemUndo.Write(Punto.idLibretto)
        If IsNothing(Punto.Risorsa) Then
            MemUndo.Write("")
        Else
            MemUndo.Write(Punto.Risorsa)
        End If
        MemUndo.Write(Punto.sqmX)
        MemUndo.Write(Punto.sqmY)
        MemUndo.Write(Punto.sqmZ)
        If IsNothing(Punto.Etichetta) Then
            MemUndo.Write("")
        Else
            MemUndo.Write(Punto.Etichetta)
        End If
        ' The vertex list is written only for Simbolo above 100 with a non-Nothing VertSimb, so
        ' the record length varies. Any reader has to apply the same test before expecting the
        ' upper bound and the X/Y pairs.
        If Punto.Simbolo > 100 Then
            If Not IsNothing(Punto.VertSimb) Then
                Dim i As Short, kkk As Short
                ' The upper bound, not the count, is written. An array with 3 vertices writes 2
                ' and then three X/Y pairs.
                kkk = Punto.VertSimb.GetUpperBound(0)
                MemUndo.Write(kkk)
                For i = 0 To kkk
                    MemUndo.Write(Punto.VertSimb(i).X)
                    MemUndo.Write(Punto.VertSimb(i).Y)
                Next i
            End If
        End If
    End Sub
    Private Sub DisegnoDinamicoOffSetToponimi(ByVal gr As System.Drawing.Graphics, _
                                              ByVal mouseX As Double, _
                                              ByVal mouseY As Double)
        ' Live preview for the offset command. Each selected point on a visible layer is drawn
        ' shifted by the mouse displacement from P1Click. P1Click must already hold the reference
        ' picked in step 3 of ModificaOffSetToponimi.
        Dim Doc As CubeDoc.CubeDocument = getActiveDocument()
        Dim cls As CubeDoc.CubeLayers = Doc.GetLayers
        Dim cpt As CubeDoc.CubePuntiTopo = Doc.GetPuntiTopo
        Dim kk As Integer
        Dim dx As Double, dy As Double
        ' With P1Click at (10, 20) and the mouse at (12, 25), every selected point is drawn 2
        ' right and 5 up.
        dx = mouseX - P1Click.x
        dy = mouseY - P1Click.y
        For kk = 1 To cpt.GetCount
            Dim pto As CubeDoc.CubePuntoTopo
            pto = cpt.PointByIndex(kk)
            ' The layer is looked up by the point's Layer value, so a point whose layer number is
            ' not in the layer list would fail here.
            If cls.LayerByIndex((pto.Layer)).visibile And pto.Sel Then
                Call DisegnoDinamicoPuntoTopo(pto, _
                                              pto.Pos.x + dx, _
                                              pto.Pos.y + dy, _
                                              gr, True)
            End If
        Next kk
    End Sub
    Private Sub ModificaOffSetToponimi(ByVal StriCmd As String)
        Dim Doc As CubeDoc.CubeDocument = getActiveDocument()
        Dim cls As CubeDoc.CubeLayers = Doc.GetLayers
        Dim cpt As CubeDoc.CubePuntiTopo = Doc.GetPuntiTopo
        Dim Vet1 As CubeDoc.Types.co3d
        Dim IsLast As Short
        ' Step 1 keeps collecting the selection. Step 2 begins only when the user confirms with
        ' the select command text, and it fails back to step 1 if nothing is selected.
        If VarCmdS = 1 Then
            Call SelezionePuntiTopo(StriCmd)
            Exit Sub
        ElseIf VarCmdS = 2 And StriCmd = MsgLoader.GetMsg(601) Then
            If SelezioneAttiva(2) = False Then
                MessageBox.Show(MsgLoader.GetMsg(1396), _
                                MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                VarCmdS = VarCmdS - 1
                Exit Sub
            End If
            VarCmdS = 3
            LblIstruz.Text = MsgLoader.GetMsg(1901) '"Indicare il punto di riferimento originario in rispetto alla codifica attivata."
            Exit Sub
        End If
        ' Step 3 stores the original reference point. Step 4 takes the new point and applies the
        ' change. Input that EstraiCoordinate rejects leaves the step unchanged, so the user can
        ' type the point again.
        If VarCmdS = 3 Then
            If EstraiCoordinate(StriCmd, Vet1, IsLast, 0, "") = True Then
                P1Click = Vet1
                VarCmdS = 4
                LblIstruz.Text = MsgLoader.GetMsg(1902) '"Indicare il nuovo punto di riferimento grafico ..."
                Exit Sub
            End If
        ElseIf VarCmdS = 4 Then
            If EstraiCoordinate(StriCmd, Vet1, IsLast, 0, "") = True Then
                ' ControlloDirezione is called only when IsLast is 0.
                If IsLast = 0 Then
                    ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, Vet1.x, Vet1.y, Vet1.z, 0)
                End If
                Dim dx As Double, dy As Double
                ' The displacement is assigned to the offsets, not added to them. With reference
                ' (10, 20) and new point (13, 18), every edited point gets OffsetX 3 and OffsetY
                ' -2, whatever offset it had before.
                dx = Vet1.x - P1Click.x
                dy = Vet1.y - P1Click.y
                Call ReindirFileUndo()
                ' Header of an undo record: the operation code and ThpFinCAD, then four bytes
                ' skipped as a slot for the record count. That slot is later filled by seeking to
                ' absolute offset 4, so the code and ThpFinCAD together must occupy exactly four
                ' bytes.
                MemUndo.Write(CShort(54))
                MemUndo.Write(ThpFinCAD)
                MemUndo.Seek(4, SeekOrigin.Current)
                Dim ii As Integer, kk As Integer
                kk = 0
                For ii = 1 To cpt.GetCount
                    Dim Pto As CubeDoc.CubePuntoTopo = cpt.PointByIndex(ii)
                    ' Only selected points that have a name are changed and snapshotted. Each one
                    ' is deselected, so the next selection starts empty.
                    If Pto.Sel = True And Pto.Nome <> "" Then
                        Call MemorizzaDatiUndoPuntiTopo(kk, Pto, ii)
                        Pto.OffsetX = dx
                        Pto.OffsetY = dy
                        Pto.Sel = False
                    End If
                Next ii
                ' Back-patches the reserved slot with the number of snapshots written, then closes
                ' the undo stream before the display is regenerated.
                MemUndo.Seek(4, SeekOrigin.Begin)
                MemUndo.Write(kk)
                MemUndo.Close()
                Call RigeneraGrafica(False)
                LblIstruz.Text = MsgLoader.GetMsg(652)
                ' Returns to step 1 with the select command as the default, ready for a new
                ' selection.
                VarCmdS = 1
                VarCmdOpDef = MsgLoader.GetMsg(601)  '"SeLeziona"
            End If
        End If
    End Sub
    Private Sub ImpostaPuntoVertice(ByVal StriCmd As String)
        Dim Doc As CubeDoc.CubeDocument = getActiveDocument()
        Dim cls As CubeDoc.CubeLayers = Doc.GetLayers
        Dim cpt As CubeDoc.CubePuntiTopo = Doc.GetPuntiTopo
        Dim idPto As Integer
        Dim Punto As CubeDoc.Types.co3d
        Dim IsLast As Short
        ' Marks a single picked point as a vertex point by adding 100 to Tipo. Types below 100 are
        ' ordinary, 101 to 200 are vertex points and 201 to 300 are direction points. For example,
        ' Tipo 5 becomes 105.
        If VarCmdS = 1 Then
            If SelezionaSingoloPuntoTopo(StriCmd, Punto, IsLast, idPto) = True Then
                If idPto > 0 Then
                    Dim Pto As CubeDoc.CubePuntoTopo = cpt.PointByIndex(idPto)
                    ' A point that is already a vertex or a direction point is refused with a
                    ' different warning for each case.
                    If Pto.Tipo > 100 And Pto.Tipo <= 200 Then
                        MessageBox.Show(MsgLoader.GetMsg(1903), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    ElseIf Pto.Tipo > 200 And Pto.Tipo <= 300 Then
                        MessageBox.Show(MsgLoader.GetMsg(1904), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    End If
                    ' Only types below 100 are changed. A Tipo of exactly 100 falls into no band
                    ' and is left alone without a warning.
                    If Pto.Tipo < 100 Then
                        Call ReindirFileUndo()
                        MemUndo.Write(CShort(56))
                        MemUndo.Write(ThpFinCAD)
                        MemUndo.Seek(4, SeekOrigin.Current)
                        Dim kk As Integer
                        kk = 0
                        Call MemorizzaDatiUndoPuntiTopo(kk, Pto, idPto)
                        MemUndo.Seek(4, SeekOrigin.Begin)
                        MemUndo.Write(kk)
                        MemUndo.Close()
                        Pto.Tipo += 100
                        Call RigeneraGrafica(False)
                    End If
                End If
            End If
        End If
    End Sub
    Private Sub ImpostaPuntoDirezione(ByVal StriCmd As String)
        Dim Doc As CubeDoc.CubeDocument = getActiveDocument()
        Dim cls As CubeDoc.CubeLayers = Doc.GetLayers
        Dim cpt As CubeDoc.CubePuntiTopo = Doc.GetPuntiTopo
        Dim idPto As Integer
        Dim Punto As CubeDoc.Types.co3d
        Dim IsLast As Short
        ' Same flow as the vertex command, but adds 200, so Tipo 5 becomes 205. A point already in
        ' either flagged band is refused.
        If VarCmdS = 1 Then
            If SelezionaSingoloPuntoTopo(StriCmd, Punto, IsLast, idPto) = True Then
                If idPto > 0 Then
                    Dim Pto As CubeDoc.CubePuntoTopo = cpt.PointByIndex(idPto)
                    If Pto.Tipo > 200 And Pto.Tipo <= 300 Then
                        MessageBox.Show(MsgLoader.GetMsg(1905), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    ElseIf Pto.Tipo > 100 And Pto.Tipo <= 200 Then
                        MessageBox.Show(MsgLoader.GetMsg(1906), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    End If
                    If Pto.Tipo < 100 Then
                        Call ReindirFileUndo()
                        MemUndo.Write(CShort(56))
                        MemUndo.Write(ThpFinCAD)
                        MemUndo.Seek(4, SeekOrigin.Current)
                        Dim kk As Integer
                        kk = 0
                        Call MemorizzaDatiUndoPuntiTopo(kk, Pto, idPto)
                        MemUndo.Seek(4, SeekOrigin.Begin)
                        MemUndo.Write(kk)
                        MemUndo.Close()
                        Pto.Tipo += 200
                        Call RigeneraGrafica(False)
                    End If
                End If
            End If
        End If
    End Sub
    Private Sub AnnullaPVoPD(ByVal StriCmd As String)
        Dim Doc As CubeDoc.CubeDocument = getActiveDocument()
        Dim cls As CubeDoc.CubeLayers = Doc.GetLayers
        Dim cpt As CubeDoc.CubePuntiTopo = Doc.GetPuntiTopo
        Dim idPto As Integer
        Dim Punto As CubeDoc.Types.co3d
        Dim IsLast As Short
        If VarCmdS = 1 Then
            If SelezionaSingoloPuntoTopo(StriCmd, Punto, IsLast, idPto) = True Then
                If idPto > 0 Then
                    Dim Pto As CubeDoc.CubePuntoTopo = cpt.PointByIndex(idPto)
                    ' Clears either flag from a single picked point. Ordinary points are refused
                    ' with a warning.
                    If Pto.Tipo < 100 Then
                        MessageBox.Show(MsgLoader.GetMsg(1907), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    End If
                    If Pto.Tipo > 100 Then
                        Call ReindirFileUndo()
                        MemUndo.Write(CShort(56))
                        MemUndo.Write(ThpFinCAD)
                        MemUndo.Seek(4, SeekOrigin.Current)
                        Dim kk As Integer
                        kk = 0
                        Call MemorizzaDatiUndoPuntiTopo(kk, Pto, idPto)
                        MemUndo.Seek(4, SeekOrigin.Begin)
                        MemUndo.Write(kk)
                        MemUndo.Close()
                        ' The subtracted amount depends on the band, so 105 and 205 both return to
                        ' 5.
                        If Pto.Tipo > 100 And Pto.Tipo <= 200 Then
                            Pto.Tipo -= 100
                        ElseIf Pto.Tipo > 200 And Pto.Tipo <= 300 Then
                            Pto.Tipo -= 200
                        End If
                        Call RigeneraGrafica(False)
                    End If
                End If
            End If
        End If
    End Sub
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub AssociaBloccoPunto(ByVal StriCmd As String, _
                                   ByVal entGrafiche As CubeDoc.CubeEntDisPianta)
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' Memorizza il blocco entGrafiche al punto topo
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        If VarCmdS = 1 Then
            ' Step 1 adds to the selection. On confirmation with the select command,
            ' PtiTopo.AssociaBloccoPunto works on the current selection, or the user is warned and
            ' sent back a step if nothing is selected.
            Call SelezionePuntiTopo(StriCmd)
        ElseIf VarCmdS = 2 And StriCmd = MsgLoader.GetMsg(601) Then
            If SelezioneAttiva(2) = False Then
                MessageBox.Show(MsgLoader.GetMsg(1396), _
                                MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                VarCmdS = VarCmdS - 1
                Exit Sub
            End If
            Dim Sb As New PtiTopo
            Call Sb.AssociaBloccoPunto()
        End If
        ' Reached after the step-1 selection and after an association, but not after the
        ' no-selection warning. It redraws, refreshes the layer list and resets the command to
        ' step 1.
        Call RigeneraGrafica(False)
        Call PopolaListaLayer()
        LblIstruz.Text = MsgLoader.GetMsg(1251) '"Seleziona i simboli di punto topografico ..."
        VarCmdS = 1
        VarCmdOpDef = MsgLoader.GetMsg(601) '"SeLeziona"
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub CaricaListeCodici()
        ' The codes file name depends on the active coding setting, so changing that setting
        ' switches which list is loaded.
        Dim FileCodici As String
        FileCodici = ThpResDir & "\thcodep" & My.Settings.CodificaAttiva.ToString.Trim & ".dat"
        ''Rimuovo gli eventuali dati dalle liste
        If Not FileReady(FileCodici) Then
            Exit Sub
        End If
        ListCodici.Items.Clear()
        ListDescrizioni.Items.Clear()
        Dim RiCod As String
        Using streamr As StreamReader = New StreamReader(FileCodici, System.Text.Encoding.Default)
            Do While streamr.EndOfStream = False
                RiCod = streamr.ReadLine()
                ' Only lines with more than six "|" separated fields are used. Field 0 goes to the
                ' code list and field 1 to the description list. They are always added in pairs,
                ' so index n in one list matches index n in the other.
                If estrai("|", RiCod) > 6 Then
                    Call ListDescrizioni.Items.Add(StrEstr(1))
                    Call ListCodici.Items.Add(StrEstr(0))
                End If
            Loop
            streamr.Close()
        End Using
    End Sub
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub ListDescrizioni_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListDescrizioni.SelectedIndexChanged
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        If ListDescrizioni.Text.Trim = "" Then
            LblIstruz.Text = MsgLoader.GetMsg(1897) '"Inserisci una descrizione per il punto selezionato o +nn nell'elenco per vvarianti o ? per elenco"
            VarCmdOpDef = ""
        Else
            LblIstruz.Text = MsgLoader.GetMsg(1897) & " {" & ListDescrizioni.Text.Trim & "}" '"Inserisci una descrizione per il punto selezionato o +nn nell'elenco per vvarianti o ? per elenco"
            VarCmdOpDef = ListDescrizioni.Text.Trim
        End If
        LblListDescr.Visible = True
        ListDescrizioni.Visible = True
        LblListCode.Visible = True
        ListCodici.Visible = True
    End Sub
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub ListCodici_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListCodici.SelectedIndexChanged
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        If ListCodici.Text.Trim = "" Then
            LblIstruz.Text = MsgLoader.GetMsg(1899) '"Inserisci un codice per il punto selezionato o ? per elenco codici"
            VarCmdOpDef = ""
        Else
            LblIstruz.Text = MsgLoader.GetMsg(1899) & " {" & ListCodici.Text.Trim & "}" '"Inserisci un codice per il punto selezionato o ? per elenco codici"
            VarCmdOpDef = ListCodici.Text.Trim
        End If
        LblListDescr.Visible = True
        ListDescrizioni.Visible = True
        LblListCode.Visible = True
        ListCodici.Visible = True
    End Sub
    Private Sub CodiciPuntoGestione()
        ' The lists are reloaded after the codes dialog closes, so any edits made there appear
        ' straight away.
        frm_CodiciPto.ShowDialog()
        frm_CodiciPto.Dispose()
        Call CaricaListeCodici()
    End Sub
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub ElaboraCodiciPunto()
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        'Elabora e memorizza i codici di punto associati ai punti topo selezionati
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Dim Doc As CubeDoc.CubeDocument = getActiveDocument()
        Dim cls As CubeDoc.CubeLayers = Doc.GetLayers
        Dim cpt As CubeDoc.CubePuntiTopo = Doc.GetPuntiTopo
        ' An empty point list is refused before any options are shown.
        If cpt.GetCount = 0 Then
            MessageBox.Show(MsgLoader.GetMsg(1908), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If
        ' The display and layer list are refreshed only when OpzioniDiElaborazione returns True.
        If OpzioniDiElaborazione(5, MsgLoader.GetMsg(1909), MsgLoader.GetMsg(1910) & vbCrLf & MsgLoader.GetMsg(1911), 0) Then
            Call RigeneraGrafica(False)
            Call PopolaListaLayer()
        End If
    End Sub
    '''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Function EntCadOnPuntoTopo(ByVal CoordP As CubeDoc.Types.co3d) As Boolean
        '''''''''''''''''''''''''''''''''''''''''''''''''''''
        'Verifica se alla coordinata CoordP esiste un
        'punto topografico
        '''''''''''''''''''''''''''''''''''''''''''''''''''''
        Dim Doc As CubeDoc.CubeDocument = getActiveDocument()
        ' Returns True as soon as a vertex of a visible drawing entity lies within Teta of CoordP
        ' on each of x, y and z separately, which is a box test rather than a distance test.
        ' Entities with Tipo 0, 12 or 14, or with a non-zero NumBlocco, are ignored. For example,
        ' with Teta 0.001, a vertex at (10.0005, 5, 0) matches CoordP (10, 5, 0).
        Dim cls As CubeDoc.CubeLayers = Doc.GetLayers
        Dim cpd As CubeDoc.CubeEntDisPianta = Doc.GetEntDisPianta
        Dim kkk As Integer, i As Integer
        Dim DxpP As Double, DypP As Double, DzpP As Double
        For kkk = 1 To cpd.GetCount
            Dim pdc As CubeDoc.Types.Disegno = cpd.EntDisPiantaByIndex(kkk)
            If cls.LayerByIndex((pdc.Layer)).visibile And pdc.Tipo > 0 And pdc.Tipo <> 12 And pdc.Tipo <> 14 And pdc.NumBlocco = 0 Then
                For i = 1 To pdc.Num
                    DxpP = Math.Abs(pdc.Vertex(i).x - CoordP.x)
                    DypP = Math.Abs(pdc.Vertex(i).y - CoordP.y)
                    DzpP = Math.Abs(pdc.Vertex(i).z - CoordP.z)
                    If DxpP < Teta And DypP < Teta And DzpP < Teta Then
                        EntCadOnPuntoTopo = True
                        Exit Function
                    End If
                Next i
            End If
        Next kkk
        EntCadOnPuntoTopo = False
    End Function
    '''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub ModificaCADonPuntiTopo(ByVal coordP As CubeDoc.Types.co3d, ByVal NewPos As CubeDoc.Types.co3d)
        '''''''''''''''''''''''''''''''''''''''''''''
        ' Modifica i punti CAD sotto punto topografico
        '''''''''''''''''''''''''''''''''''''''''''''
        Dim Doc As CubeDoc.CubeDocument = getActiveDocument()
        Dim cls As CubeDoc.CubeLayers = Doc.GetLayers
        Dim cpd As CubeDoc.CubeEntDisPianta = Doc.GetEntDisPianta
        ' Writes an undo record with operation code 124, holding one CAD snapshot per matching
        ' vertex, then moves the matching vertices to NewPos. Unlike EntCadOnPuntoTopo, this does
        ' not exclude types 12 and 14 or entities that belong to a block.
        Call ReindirFileUndo()
        MemUndo.Write(CShort(124))
        MemUndo.Write(ThpFinCAD)
        MemUndo.Seek(4, SeekOrigin.Current)
        Dim kkk As Integer, i As Integer, kk As Integer
        kk = 0
        For kkk = 1 To cpd.GetCount
            Dim pdc As CubeDoc.Types.Disegno = cpd.EntDisPiantaByIndex(kkk)
            If cls.LayerByIndex((pdc.Layer)).visibile And _
               pdc.Tipo > 0 Then
                For i = 1 To pdc.Num
                    If Math.Abs(pdc.Vertex(i).x - coordP.x) < Teta And _
                       Math.Abs(pdc.Vertex(i).y - coordP.y) < Teta And _
                       Math.Abs(pdc.Vertex(i).z - coordP.z) < Teta Then
                        ' The snapshot is taken before the vertex moves. An entity with two
                        ' matching vertices is saved twice, and kk counts both records.
                        Call MemorizzaDatiUndoCAD(kk, pdc, kkk)
                        Select Case pdc.Tipo
                            Case 1, 6, 8, 9, 11, 13, 15
                                pdc.Vertex(i) = NewPos
                            ' For these types only vertex 1 is moved, whichever vertex matched.
                            Case 3, 4, 5, 10
                                pdc.Vertex(1) = NewPos
                            ' After a hatch boundary vertex moves, GeneraCampitura rebuilds the
                            ' fill for that entity.
                            Case 7
                                pdc.Vertex(i) = NewPos
                                Call GeneraCampitura(kkk)
                            ' Other types are snapshotted into the undo record but not moved.
                            Case Else
                        End Select
                    End If
                Next i
            End If
        Next kkk
        MemUndo.Seek(4, SeekOrigin.Begin)
        MemUndo.Write(kk)
        MemUndo.Close()
    End Sub
    Private Sub EditaImmaginePunto(ByVal StriCmd As String)
        Dim Doc As CubeDoc.CubeDocument = getActiveDocument()
        Dim cls As CubeDoc.CubeLayers = Doc.GetLayers
        Dim cpt As CubeDoc.CubePuntiTopo = Doc.GetPuntiTopo
        Dim idPto As Integer
        Dim Punto As CubeDoc.Types.co3d
        Dim IsLast As Short
        If VarCmdS = 1 Then
            If SelezionaSingoloPuntoTopo(StriCmd, Punto, IsLast, idPto) = True Then
                If idPto > 0 Then
                    ' Images are tied to an open THP file, so the editor is refused without one.
                    If FileThpAperto = "" Then
                        MessageBox.Show(MsgLoader.GetMsg(1912), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    End If
                    Dim Pto As CubeDoc.CubePuntoTopo = cpt.PointByIndex(idPto)
                    Dim RisExist As Boolean
                    ' A stored path that no longer exists triggers a warning, but the editor still
                    ' opens with no image rather than stopping.
                    If Pto.Risorsa <> "" Then
                        If Not System.IO.File.Exists(Pto.Risorsa) Then
                            MessageBox.Show(MsgLoader.GetMsg(1913), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            RisExist = False
                        Else
                            RisExist = True
                        End If
                    Else
                        RisExist = False
                    End If
                    Dim EditImg As New ThEditor.frmEditImg
                    If RisExist Then
                        EditImg.FileImg = Pto.Risorsa
                    Else
                        EditImg.FileImg = ""
                    End If
                    EditImg.idLib = Pto.idLibretto
                    EditImg.FileThp = FileThpAperto
                    EditImg.NomePunto = Pto.Nome
                    EditImg.Annulla = False
                    EditImg.ThpTempDir = ThpTempDir
                    EditImg.ShowDialog()
                    ' The undo snapshot is taken only when the editor was not cancelled, and it
                    ' holds the old Risorsa before the new path is assigned.
                    If Not EditImg.Annulla Then
                        Call ReindirFileUndo()
                        MemUndo.Write(CShort(56))
                        MemUndo.Write(ThpFinCAD)
                        MemUndo.Seek(4, SeekOrigin.Current)
                        Dim kk As Integer
                        kk = 0
                        Call MemorizzaDatiUndoPuntiTopo(kk, Pto, idPto)
                        MemUndo.Seek(4, SeekOrigin.Begin)
                        MemUndo.Write(kk)
                        MemUndo.Close()
                        Pto.Risorsa = EditImg.FileImg
                    End If
                    EditImg.Close()
                    EditImg.Dispose()
                    ' The document is marked unsaved whenever a point was picked, even if the
                    ' editor was cancelled.
                    Salvato = False
                End If
            End If
        End If
    End Sub
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Function NomePuntoProposto(ByVal Tipo As Short, _
                                       ByVal idLib As Short, _
                                       Optional ByRef idPto As Integer = 0) As String
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        'Propone il nome del punto in funzione del tipo e del libretto
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Dim CarProposto As String = ""
        ' Builds a candidate name from a seed that depends on Tipo. Types 1 and 2 take the last
        ' used names from the settings, types 3 and 4 take LocalVarString(0), and any other type
        ' starts from an empty seed.
        Dim RisNomePunto As String
        Dim jji As Short
        Dim DefCodePto As String = ""
        Dim DefNumPto As String = ""
        Dim NumPtoPro As Long
        Select Case Tipo
            Case 1
                CarProposto = My.Settings.LastPtoMis
            Case 2
                CarProposto = My.Settings.LastPtoAux
            Case 3
                CarProposto = LocalVarString(0)
            Case 4
                CarProposto = LocalVarString(0)
        End Select
        ' Every digit in the seed goes to the number part and every other character goes to the
        ' prefix, wherever they appear. For example, "A1B2" gives the prefix "AB" and the number
        ' 12, so the first candidate is "AB13".
        For jji = 0 To CarProposto.Length - 1
            If CarProposto.Substring(jji, 1) = "0" Or CarProposto.Substring(jji, 1) = "1" Or _
               CarProposto.Substring(jji, 1) = "2" Or CarProposto.Substring(jji, 1) = "3" Or _
               CarProposto.Substring(jji, 1) = "4" Or CarProposto.Substring(jji, 1) = "5" Or _
               CarProposto.Substring(jji, 1) = "6" Or CarProposto.Substring(jji, 1) = "7" Or _
               CarProposto.Substring(jji, 1) = "8" Or CarProposto.Substring(jji, 1) = "9" Then
                DefNumPto += CarProposto.Substring(jji, 1)
            Else
                DefCodePto += CarProposto.Substring(jji, 1)
            End If
        Next jji
        ' Leading zeros are lost, so "PS007" continues as "PS8". Val yields a Double, and CLng
        ' throws OverflowException when the digits exceed Long.MaxValue. With no digits,
        ' counting starts from 0.
        NumPtoPro = CLng(Val(DefNumPto))
        ' For types 1 to 3 the number keeps increasing until idPuntoConNome returns -1, meaning
        ' the name is not used in that libretto. For example, "PS12" becomes "PS13", or "PS14" if
        ' PS13 is taken. This loop has no upper limit.
        If Tipo = 1 Or Tipo = 2 Or Tipo = 3 Then
            Do
                NumPtoPro = NumPtoPro + 1
                RisNomePunto = DefCodePto & NumPtoPro.ToString.Trim
            Loop Until idPuntoConNome(RisNomePunto, idLib) = -1
            NomePuntoProposto = RisNomePunto
        Else
            ' For the other types the search runs the opposite way: it looks for the next name
            ' that already exists, gives up after 1000 tries, and then returns "" with idPto set
            ' to 0.
            Dim kkc As Short = 0
            Do
                NumPtoPro = NumPtoPro + 1
                RisNomePunto = DefCodePto & NumPtoPro.ToString.Trim
                kkc += 1
                If kkc > 1000 Then
                    idPto = 0
                    NomePuntoProposto = ""
                    Exit Function
                End If
                ' On success idPto keeps the index of the found point, so the caller receives both
                ' the name and its point.
                idPto = idPuntoConNome(RisNomePunto, idLib)
            Loop While idPto < 0
            NomePuntoProposto = RisNomePunto
        End If
    End Function
End Class

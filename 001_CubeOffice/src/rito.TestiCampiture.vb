' Implements step-by-step drawing commands for this form. Each Disegna routine is called again
' with every new input string and moves the shared step counter VarCmdS forward, keeping the
' points gathered so far in shared fields (P1Click, P2Click, VettCoord with NumVC, LocalVarSingle
' and LocalVarDouble) until it can build an entity. Every routine here except DisegnaTesto writes
' an undo record before it appends an entity. That record is a Short 1, the view ThpFinCAD and the
' entity count before the insert. The routine then calls UpgradeBuffer with the new 1-based index.
' Hatches with a pattern go through GeneraCampitura, and dimensions go through
' MemorizzaVariabiliQuotatura and then CostruisciQuotatura.
Imports CubeDoc

Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm

#Region "Entità modalità Progetto 2D/3D"
    ''' <summary>
    ''' Four steps: start point, direction, height, then text lines. Step 4 repeats, so each further
    ''' string adds one Text entity and moves the start point to the next line, until the keyword
    ''' GetMsg(1380) sends the command back to step 1.
    ''' </summary>
    Private Sub DisegnaTestoDinamico(ByVal StriCmd As String, ByVal entGrafiche As CubeDoc.CubeEntDisPianta)
        Dim pt As Types.co3d
        Dim TipoCoord As Short
        Dim Angle, dx, dy As Double
        Dim Last As Integer

        ' Step 1 stores the start point. The cross marker is drawn only when EstraiCoordinate
        ' reports TipoCoord 0.
        If VarCmdS = 1 Then
            If EstraiCoordinate(StriCmd, pt, TipoCoord, 0.0, "") Then
                P1Click = pt
                If TipoCoord = 0 Then DisegnaCrocetta(P1Click.x, P1Click.y, BufferGraphicPianta)
                VarCmdS = 2
                LblIstruz.Text = MsgLoader.GetMsg(1683)
                VarCmdOpDef = "100"
            End If
            Exit Sub
            'Coordinate P2 di fine
        ElseIf VarCmdS = 2 Then
            ' Angle is 0 when passed here. If it is still 0 afterwards, the direction comes from
            ' the P1 to pt vector through fCAD.Azimut. Any other value is taken as an explicit
            ' angle and converted with UAngToRad.
            If EstraiCoordinate(StriCmd, pt, TipoCoord, Angle, "") Then
                If TipoCoord = 0 Then ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, pt.x, pt.y, pt.z, 0)
                If Angle = 0.0 Then
                    dx = pt.x - P1Click.x
                    dy = pt.y - P1Click.y
                    fCAD.Azimut(dx, dy, Angle)
                Else
                    Angle = UAngToRad(Angle)
                End If
                fCAD.AzimutToDirez(Angle)
                ' This radian angle is written later into Vertex(2).y of every text line and sets
                ' the direction of the line-feed offset in step 4.
                LocalVarDouble(0) = Angle
                VarCmdS = 3
                LblIstruz.Text = MsgLoader.GetMsg(1684)
                VarCmdOpDef = "3"
            End If
            Exit Sub
            'Larghezza
        ElseIf VarCmdS = 3 Then
            ' The return value is ignored here. The numeric input arrives in Angle and must be
            ' positive, otherwise the step stays at 3.
            EstraiCoordinate(StriCmd, pt, TipoCoord, Angle, "")
            If Angle <= 0 Then
                MessageBox.Show(MsgLoader.GetMsg(1685), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If
            ' The height is stored divided by 1000, so an input of 250 gives 0.25.
            LocalVarSingle(0) = Angle / 1000
            VarCmdS = 4
            LblIstruz.Text = MsgLoader.GetMsg(1686)
            ' The end keyword is offered as the default input, so accepting the default at step 4
            ' ends the text loop through the check below.
            VarCmdOpDef = MsgLoader.GetMsg(1380)
            Exit Sub
            'Stringa di testo
        ElseIf VarCmdS = 4 Then
            ' The input is lowercased before the comparison, so this test matches only if the
            ' message text itself is lowercase.
            If StriCmd.ToLower = MsgLoader.GetMsg(1380) Then
                VarCmdS = 1
                LblIstruz.Text = MsgLoader.GetMsg(1245)
                Exit Sub
            End If
            ' Last is the count before the insert. It is written to the undo record first and then
            ' incremented so it matches the new entity's index.
            Last = entGrafiche.GetCount
            'Salvataggio del file undo
            ReindirFileUndo()
            MemUndo.Write(CType(1, Short))
            MemUndo.Write(ThpFinCAD)
            MemUndo.Write(Last)
            MemUndo.Close()

            Last += 1
            ' Text layout: Vertex(1) is the insertion point, and Vertex(2) packs the height in x
            ' and the angle in radians in y. Num = 2 matches these two vertices, and the font is
            ' always Arial.
            With entGrafiche.AddNewEntityOfType(Types.EntityTypeEnum.Text)
                .Num = 2
                .Layer = LayerActive
                .Colore = ImpostDis(1)
                .StriNomi = "Arial"
                .Stri = StriCmd
                .TipoLin = 0
                .Flag = 0
                .Spessore = 0
                ReDim .Vertex(2)
                .Vertex(1).x = P1Click.x
                .Vertex(1).y = P1Click.y
                .Vertex(1).z = P1Click.z
                .Vertex(2).x = LocalVarSingle(0)
                .Vertex(2).y = LocalVarDouble(0)
                .Vertex(2).z = 0
            End With
            UpgradeBuffer(Last)
            ' --- Calcolo nuova posizione punto iniziale ---
            ' Il punto di inizio della riga successiva si trova sulla vecchia
            ' direzione e ad una distanza pari lla larghezza poi spostata in avanti
            ' di un interlinea.
            UpgradeBuffer2D(Last, BufferGraphicTemp)
            ' Example: with height 0.25, CharFact 1 and angle 0, Sin is 0 and Cos is 1. x is
            ' unchanged and y drops by 0.25 × 1.3 = 0.325, so the next line starts below the
            ' previous one.
            P1Click.x = P1Click.x - LocalVarSingle(0) * CharFact * 1.3 * Math.Sin(LocalVarDouble(0))
            P1Click.y = P1Click.y - LocalVarSingle(0) * CharFact * 1.3 * Math.Cos(LocalVarDouble(0))
        End If
    End Sub
    ''' <summary>
    ''' Two steps: a start point, then a second point that gives only the direction. This routine
    ''' adds no entity and writes no undo record. It passes the point through PubPoint and the angle
    ''' through frm_txt, shows that dialog modally, regenerates the graphics and returns to step 1.
    ''' </summary>
    Private Sub DisegnaTesto(ByVal StriCmd As String, ByVal entGrafiche As CubeDoc.CubeEntDisPianta)
        Dim pt As Types.co3d
        Dim TipoCoord As Short
        Dim dxP2P, dyP2P, ang As Double
        If VarCmdS = 1 Then
            If EstraiCoordinate(StriCmd, pt, TipoCoord, 0.0, "") Then
                P1Click = pt
                NumVC = 1
                ' The start point is also kept as the first element of VettCoord, with NumVC set
                ' to 1.
                ReDim Preserve VettCoord(NumVC)
                VettCoord(NumVC) = pt
                VarCmdS = 2
                LblIstruz.Text = MsgLoader.GetMsg(1528)
            End If
            Exit Sub
            'P2 Espressione relativa all'orizzonte
        ElseIf VarCmdS = 2 Then
            If EstraiCoordinate(StriCmd, pt, TipoCoord, 0, "") Then
                If TipoCoord = 0 Then ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, pt.x, pt.y, pt.z, 0)
                dxP2P = pt.x - P1Click.x
                dyP2P = pt.y - P1Click.y
                fCAD.Azimut(dxP2P, dyP2P, ang)
                'Assegnazione dei parametri per il campo di testo
                PubPoint = P1Click
                ' Multiplying by 200/π turns radians into gradians, so a direction of π/2 shows as
                ' 100 with dec_ang decimals.
                frm_txt.txt_angle.Text = MyOutFormat(ang * 200 / Math.PI, dec_ang, 0)
                ' The dialog opens at the top-left corner of the active drawing box. In any other
                ' view it is skipped, but the graphics are still regenerated and the step still
                ' resets.
                If ThpFinCAD = CAD_PIANTA Then
                    frm_txt.Location = PicCADPianta.PointToScreen(New Point(0, 0))
                    frm_txt.ShowDialog(Me)
                ElseIf ThpFinCAD = CAD_3D Then
                    frm_txt.Location = PicCAD3D.PointToScreen(New Point(0, 0))
                    frm_txt.ShowDialog(Me)
                End If
                Call RigeneraGrafica(False)
                VarCmdS = 1
                LblIstruz.Text = MsgLoader.GetMsg(1245)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Three steps collect P1, P2 and a third point. The third point at once creates a three-vertex
    ''' Face3D, and its vertex order is then normalised.
    ''' </summary>
    Private Sub DisegnaFaccia3D(ByVal StriCmd As String, ByVal entGrafiche As CubeDoc.CubeEntDisPianta)
        Dim pt As Types.co3d
        Dim TipoCoord As Short
        Dim Last As Integer
        Dim Faccia As Types.Disegno
        If VarCmdS = 1 Then
            If EstraiCoordinate(StriCmd, pt, TipoCoord, 0.0, "") Then
                P1Click = pt
                VarCmdS = 2
                LblIstruz.Text = MsgLoader.GetMsg(834)
                VarCmdOpDef = ""
            End If
            Exit Sub
            'Inserimento P2
        ElseIf VarCmdS = 2 Then
            If EstraiCoordinate(StriCmd, pt, TipoCoord, 0.0, "") Then
                If TipoCoord = 0 Then ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, pt.x, pt.y, pt.z, 0)
                P2Click = pt
                VarCmdS = 3
                LblIstruz.Text = MsgLoader.GetMsg(836)
                VarCmdOpDef = ""
            End If
            Exit Sub
            'Inserimento P3
        ElseIf VarCmdS = 3 Then
            If EstraiCoordinate(StriCmd, pt, TipoCoord, 0.0, "") Then
                ' The direction check compares the third point with P1Click, not with P2Click.
                If TipoCoord = 0 Then ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, pt.x, pt.y, pt.z, 0)
                Last = entGrafiche.GetCount
                'Salvataggio del file undo
                ReindirFileUndo()
                MemUndo.Write(CType(1, Short))
                MemUndo.Write(ThpFinCAD)
                MemUndo.Write(Last)
                MemUndo.Close()

                Last += 1
                Faccia = entGrafiche.AddNewEntityOfType(Types.EntityTypeEnum.Face3D)
                With Faccia
                    .Num = 3
                    .Layer = LayerActive
                    .Colore = ImpostDis(1)
                    .TipoLin = ImpostDis(2)
                    .Spessore = ImpostDis(3)
                    ReDim .Vertex(3)
                    .Vertex(1) = P1Click
                    .Vertex(2) = P2Click
                    .Vertex(3) = pt
                End With
                ' This must run after all three vertices are assigned, because it may swap
                ' Vertex(2) and Vertex(3).
                Call Faccia3DInSensoOrario(Faccia)
                LblIstruz.Text = MsgLoader.GetMsg(435)
                VarCmdS = 1
                UpgradeBuffer(Last)
                AggiornaAutoGestioneProgetto()
            End If
        End If
    End Sub
    'Disegno o in senso orario il poligono si forma la faccia del parallelepipedo
    Private Sub Faccia3DInSensoOrario(ByRef Faccia3D As Types.Disegno)
        ' The signed area is summed as trapezoids over x and y only, so z is ignored. Example:
        ' (0,0),(1,0),(0,1) gives 0 − 0.5 + 0 = −0.5, which is negative, so vertices 2 and 3 are
        ' swapped. The order (0,0),(0,1),(1,0) gives +0.5 and is kept.
        Dim Area As Single = 0.0
        Dim J As Short

        Dim i As Integer
        For i = 1 To 3
            J = i + 1
            ' J wraps from 4 to 1 so the last edge closes the triangle back to vertex 1.
            If J = 4 Then J = 1
            Area += (Faccia3D.Vertex(J).x - Faccia3D.Vertex(i).x) * (Faccia3D.Vertex(J).y + Faccia3D.Vertex(i).y) / 2
        Next i

        'L'area è negativa se i vertici del poligono sono disposti in senso antiorario
        'Viene invertito l'ordine dei vertici, in modo da ottenere
        'una disposizione in senso orario
        If Area < 0.0 Then
            Dim tmp As Types.co3d
            tmp = Faccia3D.Vertex(2)
            Faccia3D.Vertex(2) = Faccia3D.Vertex(3)
            Faccia3D.Vertex(3) = tmp
        End If
    End Sub
    ''' <summary>
    ''' Step 1 takes the first vertex. Step 2 stays active and appends points until GetMsg(825) ends
    ''' an open polyline (Flag 0) or GetMsg(828) ends a closed one (Flag 1).
    ''' </summary>
    Private Sub DisegnaPolilinea(ByVal StriCmd As String, ByVal entGrafiche As CubeDoc.CubeEntDisPianta)
        Dim i, Last As Integer
        Dim pt As Types.co3d
        Dim TipoCoord As Short

        If VarCmdS = 1 Then
            'Indica la prima deve essere una coordinata assoute
            If EstraiCoordinate(StriCmd, pt, TipoCoord, 0.0, "") Then
                P1Click = pt
                NumVC = 1
                ReDim Preserve VettCoord(NumVC)
                VettCoord(NumVC) = pt
                VarCmdS = 2
                LblIstruz.Text = MsgLoader.GetMsg(827)
                VarCmdOpDef = MsgLoader.GetMsg(825)
            End If
            Exit Sub
        ElseIf VarCmdS = 2 Then
            ' Ending an open polyline needs at least two vertices, and ending a closed one needs
            ' at least three. Otherwise a warning is shown and the points collected so far are
            ' kept.
            If StriCmd = MsgLoader.GetMsg(825) And NumVC <= 1 Then
                MessageBox.Show(MsgLoader.GetMsg(829), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If
            If StriCmd = MsgLoader.GetMsg(828) And NumVC <= 2 Then
                MessageBox.Show(MsgLoader.GetMsg(830), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If
            'Fine inserimento polilinea
            If StriCmd = MsgLoader.GetMsg(825) Or StriCmd = MsgLoader.GetMsg(828) Then
                Last = entGrafiche.GetCount
                'Salvataggio del file undo
                ReindirFileUndo()
                MemUndo.Write(CType(1, Short))
                MemUndo.Write(ThpFinCAD)
                MemUndo.Write(Last)
                MemUndo.Close()

                Last += 1
                With entGrafiche.AddNewEntityOfType(Types.EntityTypeEnum.Polyline)
                    .Num = NumVC
                    .Layer = LayerActive
                    .Colore = ImpostDis(1)
                    .TipoLin = ImpostDis(2)
                    .Spessore = ImpostDis(3)
                    ' Vertex is sized to NumVC, so index 0 stays unused and vertices occupy
                    ' indices 1 to NumVC, copied in input order.
                    ReDim .Vertex(NumVC)
                    For i = 1 To NumVC
                        .Vertex(i) = VettCoord(i)
                    Next i
                    If StriCmd = MsgLoader.GetMsg(825) Then .Flag = 0
                    If StriCmd = MsgLoader.GetMsg(828) Then
                        .Flag = 1
                        'Controllo se la poluinea farà parte di un contorno
                        If Not fCAD.PuntiCoincidenti(.Vertex(1).x, .Vertex(1).y, .Vertex(NumVC).x, .Vertex(NumVC).y) Then
                            NumVC += 1
                            ReDim Preserve .Vertex(NumVC)
                            .Num = NumVC
                            .Vertex(NumVC) = .Vertex(1)
                        End If
                    End If
                End With
                LblIstruz.Text = MsgLoader.GetMsg(831)
                VarCmdS = 1
                ' The shared point buffer is cleared so the next command starts from empty.
                NumVC = 0
                Erase VettCoord
                UpgradeBuffer(Last)
                Exit Sub
            End If
            'Inserimento punti successivi al P2
            If EstraiCoordinate(StriCmd, pt, TipoCoord, 0.0, "") Then
                ' P1Click is moved to each accepted point, so the direction check always uses the
                ' previous vertex.
                If TipoCoord = 0 Then ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, pt.x, pt.y, pt.z, 0)
                NumVC += 1
                P1Click = pt
                ReDim Preserve VettCoord(NumVC)
                VettCoord(NumVC) = pt
                Exit Sub
            End If
        End If
    End Sub
    ''' <summary>
    ''' Collects the boundary like DisegnaPolilinea but finishes only with GetMsg(825), and needs at
    ''' least three vertices. The hatch takes its pattern from PubInteger(0), its pattern angle from
    ''' PubInteger(1) and its origin from PubPoint.
    ''' </summary>
    Private Sub DisegnaCampitura(ByVal StriCmd As String, ByVal entGrafiche As CubeDoc.CubeEntDisPianta)
        Dim i, Last As Integer
        Dim pt As Types.co3d
        Dim TipoCoord As Short
        Dim Campitura As Types.Disegno

        If VarCmdS = 1 Then
            'Indica la prima deve essere una coordinata assoute

            If EstraiCoordinate(StriCmd, pt, TipoCoord, 0.0, "") Then
                P1Click = pt
                NumVC = 1
                ReDim Preserve VettCoord(NumVC)
                VettCoord(NumVC) = pt
                VarCmdS = 2
                LblIstruz.Text = MsgLoader.GetMsg(1060)
                VarCmdOpDef = MsgLoader.GetMsg(825)
            End If
            Exit Sub
        ElseIf VarCmdS = 2 Then
            If StriCmd = MsgLoader.GetMsg(825) And NumVC <= 2 Then
                MsgBox(MsgLoader.GetMsg(1060), MsgBoxStyle.Exclamation, MsgLoader.GetMsg(458))
                Exit Sub
            End If
            If StriCmd = MsgLoader.GetMsg(825) Then
                ' The wait cursor covers the fill calculation and is restored after UpgradeBuffer.
                Cursor = Cursors.WaitCursor
                Last = entGrafiche.GetCount
                'Salvataggio del file undo
                ReindirFileUndo()
                MemUndo.Write(CType(1, Short))
                MemUndo.Write(ThpFinCAD)
                MemUndo.Write(Last)
                MemUndo.Close()

                Last += 1
                Campitura = entGrafiche.AddNewEntityOfType(Types.EntityTypeEnum.Hatch)
                With Campitura
                    .Num = NumVC
                    .Layer = LayerActive
                    .Colore = ImpostDis(1)
                    .TipoLin = CType(PubInteger(0), Short)
                    .Spessore = ImpostDis(3)
                    .Flag = CType(PubInteger(1), Short)
                    ReDim .Vertex(NumVC)
                    'Viene memorizzato il punto di origine della campitura
                    .Vertex(0).x = PubPoint.x
                    .Vertex(0).y = PubPoint.y
                    .Vertex(0).z = PubPoint.z

                    'Viene memorizzato il disegno
                    For i = 1 To NumVC
                        .Vertex(i) = VettCoord(i)
                    Next i
                End With
                LblIstruz.Text = MsgLoader.GetMsg(442)
                VarCmdS = 1
                NumVC = 0
                Erase VettCoord
                ' GeneraCampitura runs only for a pattern above 0, before UpgradeBuffer, so the
                ' buffer receives the outline together with the fill vertices. A pattern of 0
                ' keeps only the outline.
                If Campitura.TipoLin > 0 Then GeneraCampitura(Last)
                UpgradeBuffer(Last)
                Cursor = Cursors.Default
                Exit Sub
            End If
            'Inserimento punti successivi al P2
            If EstraiCoordinate(StriCmd, pt, TipoCoord, 0.0, "") Then
                If TipoCoord = 0 Then ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, pt.x, pt.y, pt.z, 0)
                NumVC += 1
                P1Click = pt
                ReDim Preserve VettCoord(NumVC)
                VettCoord(NumVC) = pt
                Exit Sub
            End If
        End If
    End Sub
    ''' <summary>
    ''' Single step that stays at 1 for repeated picks. If the pick hits an entity, it must have
    ''' Tipo 8 and at least three vertices, and it is copied as a Tipo 7 hatch. If no entity is hit,
    ''' a closed contour found at the picked screen position is hatched instead.
    ''' </summary>
    Private Sub DisegnaCampituraDaPoli(ByVal StriCmd As String, ByVal entGrafiche As CubeDoc.CubeEntDisPianta)
        Dim i As Short
        Dim Last As Integer
        Dim pt As Types.co3d
        Dim TipoCoord As Short
        Dim SX, SY As Single
        Dim IdxE, IdxC As Integer
        Dim EntSorgente As Types.Disegno
        Dim Disegnou As Types.Disegno
        Dim Contorno As CubeDoc.Contorno
        Dim contorni As CubeDoc.CubeContorni = getActiveDocument.GetContorni
        If VarCmdS = 1 Then
            'Selezione Entità
            If SelezionaSingolaEntCAD(entGrafiche, StriCmd, TipoCoord, IdxE, IdxC, pt) Then
                If IdxE > 0 Then
                    With entGrafiche.EntDisPiantaByIndex(IdxE)
                        ' An entity whose Tipo is not 8, or that has fewer than three vertices,
                        ' stops the routine before any undo record is written.
                        If .Tipo <> 8 Then
                            MessageBox.Show(MsgLoader.GetMsg(1677), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            Exit Sub
                        End If
                        If .Num < 3 Then
                            MessageBox.Show(MsgLoader.GetMsg(1687), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            Exit Sub
                        End If
                    End With
                    Last = entGrafiche.GetCount
                    'Salvataggio del file undo
                    ReindirFileUndo()
                    MemUndo.Write(CType(1, Short))
                    MemUndo.Write(ThpFinCAD)
                    MemUndo.Write(Last)
                    MemUndo.Close()

                    Last += 1
                    EntSorgente = entGrafiche.EntDisPiantaByIndex(IdxE)
                    ' The new entity is created with the source's type and filled by
                    ' CreaCopiaEntCAD. Only then are Tipo and the hatch attributes overwritten,
                    ' and the copied Vertex(0) is replaced by PubPoint.
                    Disegnou = entGrafiche.AddNewEntityOfType(EntSorgente.Tipo)
                    Call CreaCopiaEntCAD(EntSorgente, Disegnou)
                    With Disegnou
                        .Tipo = 7
                        .Layer = LayerActive
                        .Colore = ImpostDis(1)
                        .TipoLin = CType(PubInteger(0), Short)
                        .Spessore = ImpostDis(3)
                        .Flag = CType(PubInteger(1), Short)
                        .Vertex(0).x = PubPoint.x
                        .Vertex(0).y = PubPoint.y
                        .Vertex(0).z = PubPoint.z
                    End With
                    If Disegnou.TipoLin > 0 Then GeneraCampitura(Last)
                    UpgradeBuffer(Last)
                Else
                    ' The world point is turned into screen coordinates for the contour search. In
                    ' 3D, OrigineVista3D is subtracted first. In view 2 nothing is searched, IdxE
                    ' stays as the selection left it, and nothing is created.
                    If ThpFinCAD = CAD_PIANTA Then
                        SX = RealToScreenX(pt.x)
                        SY = RealToScreenY(pt.y)
                        SelezionaContorno(SX, SY, IdxE, IdxC)
                    ElseIf ThpFinCAD = 2 Then

                    ElseIf ThpFinCAD = CAD_3D Then
                        SX = RealToScreenX3D(pt.x - OrigineVista3D.x)
                        SY = RealToScreenY3D(pt.y - OrigineVista3D.y)
                        SelezionaContorno3D(SX, SY, IdxE, IdxC)
                    End If
                    If IdxE > 0 Then
                        ' Only a closed contour is hatched. For an open one a warning is shown and
                        ' no undo record is written.
                        If ContornoChiuso(IdxE) Then
                            Last = entGrafiche.GetCount
                            'Salvataggio del file undo
                            ReindirFileUndo()
                            MemUndo.Write(CType(1, Short))
                            MemUndo.Write(ThpFinCAD)
                            MemUndo.Write(Last)
                            MemUndo.Close()

                            Last += 1
                            Disegnou = entGrafiche.AddNewEntityOfType(Types.EntityTypeEnum.Hatch)
                            With Disegnou
                                ' The contour vertices are copied into indices 1 to NumV after the
                                ' array is sized. Vertex(0) is set afterwards with the origin
                                ' taken from PubPoint.
                                Contorno = contorni.ContornoByIndex(IdxE)
                                .Num = Contorno.NumV
                                ReDim .Vertex(.Num)
                                For i = 1 To .Num
                                    .Vertex(i) = Contorno.vertex(i)
                                Next i
                                .Layer = LayerActive
                                .Colore = ImpostDis(1)
                                .TipoLin = CType(PubInteger(0), Short)
                                .Spessore = ImpostDis(3)
                                .Flag = CType(PubInteger(1), Short)
                                .Vertex(0).x = PubPoint.x
                                .Vertex(0).y = PubPoint.y
                                .Vertex(0).z = PubPoint.z
                            End With
                            If Disegnou.TipoLin > 0 Then GeneraCampitura(Last)
                            UpgradeBuffer(Last)
                        Else
                            MessageBox.Show(MsgLoader.GetMsg(1688), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        End If
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Reads the entity by index from the active document. It copies the outline's x and y into
    ''' 1-based arrays and asks fillPolygon for pattern vertices, using Flag as the angle and
    ''' Vertex(0).x as the scale.
    ''' </summary>
    Private Sub GeneraCampitura(ByVal idxE As Integer)
        Dim entGrafiche As CubeDoc.CubeEntDisPianta = getActiveDocument.GetEntDisPianta
        Dim IdxV As Integer
        Dim Disegnou As Types.Disegno
        Dim NumVert As Integer
        Dim vx(), vy(), TNVx(), TNVy() As Double
        Dim FillPol As New fillPolygon
        Cursor.Current = Cursors.WaitCursor
        Disegnou = entGrafiche.EntDisPiantaByIndex(idxE)
        ReDim vx(Disegnou.Num)
        ReDim vy(Disegnou.Num)
        ' The output arrays start with just index 0. After the call, only indices 1 to NumVert are
        ' read.
        ReDim TNVx(0)
        ReDim TNVy(0)

        For IdxV = 1 To Disegnou.Num
            vx(IdxV) = Disegnou.Vertex(IdxV).x
            vy(IdxV) = Disegnou.Vertex(IdxV).y
        Next
        'Calcolo nuovi vertici campitura
        With FillPol
            .angle_pattern = Disegnou.Flag
            .scale_pattern = Disegnou.Vertex(0).x
            If .fill_polygon(Disegnou.TipoLin, vx, vy, CType(Disegnou.Num, Short), TNVx, TNVy, NumVert) Then
                ' The fill vertices are appended after the outline and take the z of vertex 1. Num
                ' is not changed, so it still marks where the outline ends: an outline of 4 with 6
                ' fill vertices gives indices 5 to 10 while Num stays 4.
                ReDim Preserve Disegnou.Vertex(Disegnou.Num + NumVert)
                For IdxV = 1 To NumVert
                    Disegnou.Vertex(Disegnou.Num + IdxV).x = TNVx(IdxV)
                    Disegnou.Vertex(Disegnou.Num + IdxV).y = TNVy(IdxV)
                    Disegnou.Vertex(Disegnou.Num + IdxV).z = Disegnou.Vertex(1).z
                Next IdxV
            End If
        End With
        FillPol = Nothing
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Three points make a Dimension entity with Flag 3. P1 goes in Vertex(7), P2 in Vertex(8) and
    ''' the third point in Vertex(1). The remaining slots of the twelve are left to
    ''' MemorizzaVariabiliQuotatura and CostruisciQuotatura, which are called in that order.
    ''' </summary>
    Private Sub DisegnaQuotaturaSelvabex(ByVal StriCmd As String, ByVal entGrafiche As CubeDoc.CubeEntDisPianta)
        Dim CoordP As Types.co3d
        Dim Last As Integer
        Dim TipoCoord As Short
        Dim TmpDou As Double
        Dim Quota As Types.Disegno

        If VarCmdS = 1 Then
            'Controllo Punto 1
            If EstraiCoordinate(StriCmd, CoordP, TipoCoord, 0.0, "") Then
                P1Click = CoordP
                VarCmdS = 2
                LblIstruz.Text = MsgLoader.GetMsg(1689)
            End If
            Exit Sub
        ElseIf VarCmdS = 2 Then
            ' Unparsable input leaves the step unchanged. A P2 that coincides with P1 in x and y
            ' is ignored without any message, and the step stays at 2.
            If Not EstraiCoordinate(StriCmd, CoordP, TipoCoord, TmpDou, "") Then Exit Sub
            If fCAD.PuntiCoincidenti(P1Click.x, P1Click.y, CoordP.x, CoordP.y) = False Then
                P2Click = CoordP
                VarCmdS = 3
                LblIstruz.Text = MsgLoader.GetMsg(1690)
            End If
        ElseIf VarCmdS = 3 Then
            If Not EstraiCoordinate(StriCmd, CoordP, TipoCoord, TmpDou, "") Then Exit Sub
            ' The third point is direction-checked against P1Click, not against P2Click.
            If TipoCoord = 0 Then ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, CoordP.x, CoordP.y, CoordP.z, 0)
            Last = entGrafiche.GetCount
            'Salvataggio del file undo
            ReindirFileUndo()
            MemUndo.Write(CType(1, Short))
            MemUndo.Write(ThpFinCAD)
            MemUndo.Write(Last)
            MemUndo.Close()

            Last += 1
            Quota = entGrafiche.AddNewEntityOfType(Types.EntityTypeEnum.Dimension)
            With Quota
                .Num = 12
                .Layer = LayerActive
                .Colore = ImpostDis(1)
                .Spessore = ImpostDis(3)
                .Flag = 3
                ReDim .Vertex(12)
                .Vertex(7) = P1Click
                .Vertex(8) = P2Click
                .Vertex(1) = CoordP
            End With
            'Memorizza le varibaili d targa per il rigeneratore della quotatura
            Call MemorizzaVariabiliQuotatura(Quota)
            'Crea la quotatura entrando da targa
            Call CostruisciQuotatura(Quota)
            ' The buffer is updated only after CostruisciQuotatura, so it receives the finished
            ' dimension.
            UpgradeBuffer(Last)
            VarCmdS = 1
            LblIstruz.Text = MsgLoader.GetMsg(1691)
        End If
    End Sub
    ''' <summary>
    ''' The same three-step input as DisegnaQuotaturaSelvabex: P2 must differ from P1 in x and y,
    ''' and the third point triggers the undo record, the build and the return to step 1.
    ''' </summary>
    Private Sub DisegnaQuotaturaVert(ByVal StriCmd As String, ByVal entGrafiche As CubeDoc.CubeEntDisPianta)
        Dim CoordP As Types.co3d
        Dim Last As Integer
        Dim TipoCoord As Short
        Dim TmpDou As Double
        Dim Quota As Types.Disegno

        If VarCmdS = 1 Then
            'Controllo Punto 1
            If EstraiCoordinate(StriCmd, CoordP, TipoCoord, 0.0, "") Then
                P1Click = CoordP
                VarCmdS = 2
                LblIstruz.Text = MsgLoader.GetMsg(1689)
            End If
            Exit Sub
        ElseIf VarCmdS = 2 Then
            ' Unparsable input leaves the step unchanged. A coincident P2 is ignored without any
            ' message.
            If Not EstraiCoordinate(StriCmd, CoordP, TipoCoord, TmpDou, "") Then Exit Sub
            If fCAD.PuntiCoincidenti(P1Click.x, P1Click.y, CoordP.x, CoordP.y) = False Then
                P2Click = CoordP
                VarCmdS = 3
                LblIstruz.Text = MsgLoader.GetMsg(1690)
            End If
        ElseIf VarCmdS = 3 Then
            If Not EstraiCoordinate(StriCmd, CoordP, TipoCoord, TmpDou, "") Then Exit Sub
            If TipoCoord = 0 Then ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, CoordP.x, CoordP.y, CoordP.z, 0)
            Last = entGrafiche.GetCount
            'Salvataggio del file undo
            ReindirFileUndo()
            MemUndo.Write(CType(1, Short))
            MemUndo.Write(ThpFinCAD)
            MemUndo.Write(Last)
            MemUndo.Close()

            Last += 1
            Quota = entGrafiche.AddNewEntityOfType(Types.EntityTypeEnum.Dimension)
            With Quota
                .Num = 12
                .Layer = LayerActive
                .Colore = ImpostDis(1)
                .Spessore = ImpostDis(3)
                .Flag = 2
                ReDim .Vertex(12)
                ' Same vertex layout as DisegnaQuotaturaSelvabex; only Flag differs.
                .Vertex(7) = P1Click
                .Vertex(8) = P2Click
                .Vertex(1) = CoordP
            End With
            'Memorizza le varibaili d targa per il rigeneratore della quotatura
            Call MemorizzaVariabiliQuotatura(Quota)
            'Crea la quotatura entrando da targa
            Call CostruisciQuotatura(Quota)
            ' The buffer update comes after the dimension is built, and the step then resets so
            ' the next input starts a new dimension.
            UpgradeBuffer(Last)
            VarCmdS = 1
            LblIstruz.Text = MsgLoader.GetMsg(1691)
        End If
    End Sub
#End Region
End Class

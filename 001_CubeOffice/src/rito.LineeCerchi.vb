' Implements the step-by-step drawing commands for horizontal dimensions, regular polygons,
' ellipses, rectangles, chained lines and several kinds of circle. Each handler is called once per
' user input string. It parses StriCmd with EstraiCoordinate, branches on the shared step counter
' VarCmdS, keeps the points and values it needs for later calls in P1Click, P2Click,
' LocalVarDouble or LocalVarInteger, and updates LblIstruz with the next instruction. On the step
' that creates an entity, the handler writes an undo record (command 1, ThpFinCAD, entity count
' before the addition) through ReindirFileUndo and MemUndo. It then adds the entity to entGrafiche
' with settings from LayerActive and ImpostDis, fills its vertex array from index 1, and calls
' UpgradeBuffer with the new count. The caller must start VarCmdS at 1 and send every later input
' of a command to the same handler.
Imports Microsoft.Win32

Imports ICSharpCode.SharpZipLib.Zip
Imports CubeDoc
Imports CubeDoc.Types

Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm

    'Buffer temporaneo


    'Permette di accedere alle variabili utili di ThpCAD

    'Punti per il click del mouse nella funzione Click

    'Per controllare le operazioni quando si inseriscono gli oggetti

    'Variabili utili ai disegni

    Private Sub DisegnaQuotaturaOriz(StriCmd As String, entGrafiche As CubeEntDisPianta)
        ' Three inputs build a dimension: two measured points, then a third point. Each call
        ' handles one input, and VarCmdS records which one is expected next.
        Dim NC As Integer ' numero corrente
        Dim k As Integer
        Dim P1 As co3d
        Dim beta As Double
        Dim tipo As Short
        Dim raggio As Double
        Dim err As String

        ' If a step's input fails to parse or is rejected, VarCmdS keeps its value, so the same
        ' step simply waits for the next input.
        If VarCmdS = 1 Then
            'Primo punto
            If EstraiCoordinate(StriCmd, P1, tipo, 0, "") Then
                P1Click = P1
                VarCmdS = 2


                LblIstruz.Text = MsgLoader.GetMsg(1689)
            End If

        ElseIf VarCmdS = 2 Then
            'Secondo punto
            If Not EstraiCoordinate(StriCmd, P1, tipo, beta, "") Then Exit Sub
            ' A second point with the same XY as the first is ignored, so the command stays at
            ' step 2 instead of measuring a zero-length span.
            If Not fCAD.PuntiCoincidenti(P1Click.x, P1Click.y, P1.x, P1.y) Then
                P2Click = P1

                VarCmdS = 3

                LblIstruz.Text = MsgLoader.GetMsg(1690)
            End If

        ElseIf VarCmdS = 3 Then
            'Terzo punto

            If Not EstraiCoordinate(StriCmd, P1, tipo, raggio, "") Then Exit Sub

            ' With tipo 0, the new point goes through ControlloDirezione together with the first
            ' point before it is stored in the entity.
            If tipo = 0 Then ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, P1.x, P1.y, P1.z, 0)

            ' The count is read before the entity is added, so the undo record holds the old count
            ' and UpgradeBuffer receives that count plus one. For example, with 10 entities the
            ' undo record stores 10 and UpgradeBuffer gets 11.
            NC = entGrafiche.GetCount

            'UNDO

            ReindirFileUndo()
            MemUndo.Write(CShort(1)) 'comando da eseguire
            MemUndo.Write(ThpFinCAD) 'numero di entita attuali
            MemUndo.Write(NC)        'numero della prossima entita
            MemUndo.Close()

            NC = NC + 1

            'Memorizzo la quotatura
            Dim entDis = entGrafiche.AddNewEntityOfType(EntityTypeEnum.Dimension)
            entDis.Num = 12
            entDis.Layer = LayerActive
            entDis.Colore = ImpostDis(1)
            entDis.Spessore = ImpostDis(3)
            entDis.Flag = 1
            ' The vertex array runs 0..12. The two measured points go in slots 7 and 8 and the
            ' third point in slot 1; the entity then passes through MemorizzaVariabiliQuotatura
            ' and CostruisciQuotatura before the buffer is updated.
            ReDim entDis.Vertex(12)
            entDis.Vertex(7) = P1Click
            entDis.Vertex(8) = P2Click
            entDis.Vertex(1) = P1

            MemorizzaVariabiliQuotatura(entDis)

            'Costruisce la quotatura
            CostruisciQuotatura(entDis)

            UpgradeBuffer(NC)

            VarCmdS = 1

            LblIstruz.Text = MsgLoader.GetMsg(1691)

        End If

    End Sub

    ''' <summary>
    ''' Three inputs make a regular polygon: a centre, a radius (typed or taken from a point), and a
    ''' side count. The result is a closed polyline that repeats its first vertex at the end.
    ''' </summary>
    Private Sub DisegnaPoligono(StriCmd As String, entGrafiche As CubeEntDisPianta)

        Dim NC As Integer ' numero corrente
        Dim k As Integer
        Dim P1 As co3d
        Dim i As Short
        Dim beta As Double
        Dim tipo As Short
        Dim n As Short
        Dim raggio As Double, err As String
        Dim theta As Double
        Dim Nvertex As Short
        Dim P As Short

        If VarCmdS = 1 Then
            'Il centro del poligono
            If EstraiCoordinate(StriCmd, P1, tipo, 0, "") Then
                P1Click = P1
                VarCmdS = 2


                LblIstruz.Text = MsgLoader.GetMsg(1522)

            End If

        ElseIf VarCmdS = 2 Then
            'Raggio

            If Not EstraiCoordinate(StriCmd, P1, tipo, beta, "") Then Exit Sub

            If tipo = 0 Then ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, P1.x, P1.y, P1.z, 0)

            ' A beta of 0 means no value was typed, so the radius is the XY distance from the
            ' centre to the clicked point. A point that coincides with the centre jumps to
            ' ExitFunc and leaves the command at step 2.
            If beta = 0 Then
                If fCAD.PuntiCoincidenti(P1Click.x, P1Click.y, P1.x, P1.y) Then GoTo ExitFunc
                beta = Math.Sqrt((P1Click.x - P1.x) ^ 2 + (P1Click.y - P1.y) ^ 2)
            End If
            ' The radius is kept in LocalVarDouble(0) because beta is local and is lost before the
            ' side count arrives in a later call.
            LocalVarDouble(0) = beta
            VarCmdS = 3

            LblIstruz.Text = MsgLoader.GetMsg(1523)

        ElseIf VarCmdS = 3 Then
            'Numero di lati

            EstraiCoordinate(StriCmd, P1, tipo, beta, "")

            ' Only side counts from 3 to 32700 are accepted. Int truncates, so 2.9 is rejected,
            ' while Convert.ToInt16 below rounds to the nearest value, so 5.6 passes the check and
            ' gives 6 sides. The upper limit keeps Nvertex + 1 within the Short range.
            If Int(beta) <= 2 Or Int(beta) > 32700 Then
                MessageBox.Show(MsgLoader.GetMsg(1692), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If

            Nvertex = Convert.ToInt16(beta)

            NC = entGrafiche.GetCount

            'UNDO

            ReindirFileUndo()
            MemUndo.Write(CShort(1)) 'comando da eseguire
            MemUndo.Write(ThpFinCAD) 'numero di entita attuali
            MemUndo.Write(NC)        'numero della prossima entita
            MemUndo.Close()

            NC = NC + 1

            Dim entDis = entGrafiche.AddNewEntityOfType(EntityTypeEnum.Polyline)
            entDis.Num = Nvertex + 1
            entDis.Layer = LayerActive
            entDis.Colore = ImpostDis(1)
            entDis.TipoLin = ImpostDis(2)
            entDis.Spessore = ImpostDis(3)
            ReDim entDis.Vertex(Nvertex + 1)

            ' Vertices start straight above the centre and go clockwise, because x uses Sin and y
            ' uses Cos. For example, 4 sides with radius 1 at the origin give (0,1), (1,0), (0,-1)
            ' and (-1,0).
            theta = 0

            For n = 1 To Nvertex
                entDis.Vertex(n).x = P1Click.x + LocalVarDouble(0) * Math.Sin(theta)
                entDis.Vertex(n).y = P1Click.y + LocalVarDouble(0) * Math.Cos(theta)
                entDis.Vertex(n).z = P1Click.z
                theta = theta + 2 * Math.PI / Nvertex
            Next
            ' The extra last slot copies vertex 1 so the polyline closes; this is why Num is
            ' Nvertex + 1.
            entDis.Vertex(Nvertex + 1) = entDis.Vertex(1)

            entDis.Flag = 1

            UpgradeBuffer(NC)

            VarCmdS = 1

            LblIstruz.Text = MsgLoader.GetMsg(1243)

        End If
' Target of the coincident-point jump in step 2; reaching it leaves VarCmdS unchanged.
ExitFunc:
    End Sub


    ''' <summary>
    ''' Three inputs make an ellipse: a centre, a point or typed value for the horizontal semi-axis,
    ''' and a point or typed value for the vertical semi-axis. The points come from
    ''' fCAD.CalcolaPuntiEllisse and are stored as a polyline.
    ''' </summary>
    Private Sub DisegnaEllisse(StriCmd As String, entGrafiche As CubeEntDisPianta)

        Dim NC As Integer ' numero corrente
        Dim k As Integer
        Dim P1 As co3d

        Dim beta As Double
        Dim X() As Double
        Dim Y() As Double
        Dim i As Short
        Dim tipo As Short
        Dim InfoPrb As String

        If VarCmdS = 1 Then
            'Il centro dell'ellisse

            If EstraiCoordinate(StriCmd, P1, tipo, 0, "") Then
                P1Click = P1
                VarCmdS = 2


                LblIstruz.Text = MsgLoader.GetMsg(1521)

            End If

        ElseIf VarCmdS = 2 Then
            'Il punto che definisce il primo semiasse


            If Not EstraiCoordinate(StriCmd, P1, tipo, beta, "") Then Exit Sub

            If tipo = 0 Then ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, P1.x, P1.y, P1.z, 0)

            If Not fCAD.PuntiCoincidenti(P1Click.x, P1Click.y, P1.x, P1.y) Then

                P2Click = P1

                ' A typed value is used as the first semi-axis directly. Otherwise the semi-axis
                ' is only the horizontal distance |x1 - x2|, so a click at (3,4) from a centre at
                ' (0,0) gives 3.
                If beta <> 0 Then
                    LocalVarDouble(0) = beta
                Else
                    LocalVarDouble(0) = Math.Abs(P1Click.x - P1.x)
                End If

                VarCmdS = 3


                LblIstruz.Text = MsgLoader.GetMsg(1520)

            End If

        ElseIf VarCmdS = 3 Then
            'Il punto che definisce il secondo semiasse

            If Not EstraiCoordinate(StriCmd, P1, tipo, beta, "") Then Exit Sub

            If tipo = 0 Then ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, P1.x, P1.y, P1.z, 0)

            If Not fCAD.PuntiCoincidenti(P1Click.x, P1Click.y, P1.x, P1.y) Then

                ' Without a typed value, the second semi-axis is the vertical distance from the
                ' centre, not from the step 2 point. A click at (1,2) with the centre at (0,0)
                ' gives 2.
                If beta = 0 Then
                    beta = Math.Abs(P1Click.y - P1.y)
                End If

                NC = entGrafiche.GetCount

                'UNDO

                ReindirFileUndo()
                MemUndo.Write(CShort(1)) 'comando da eseguire
                MemUndo.Write(ThpFinCAD) 'numero di entita attuali
                MemUndo.Write(NC)        'numero della prossima entita
                MemUndo.Close()

                ' The arrays start with a single unused slot 0; CalcolaPuntiEllisse fills them,
                ' and only indices from 1 to the upper bound are copied into the entity.
                ReDim X(0)
                ReDim Y(0)

                fCAD.CalcolaPuntiEllisse(beta, LocalVarDouble(0), 0, P1Click.x, P1Click.y, X, Y)

                ' An upper bound of 0 means no points came back. In that case only a warning is
                ' shown, but the undo record has already been written and the step still returns
                ' to 1.
                If X.GetUpperBound(0) > 0 Then

                    NC = entGrafiche.GetCount
                    NC = NC + 1

                    Dim entDis = entGrafiche.AddNewEntityOfType(EntityTypeEnum.Polyline)
                    ' Num and the vertex array match the number of points returned; no closing
                    ' vertex is added here, unlike the polygon and rectangle.
                    entDis.Num = X.GetUpperBound(0)
                    entDis.Layer = LayerActive
                    entDis.Colore = ImpostDis(1)
                    entDis.TipoLin = ImpostDis(2)
                    entDis.Spessore = ImpostDis(3)
                    entDis.Flag = 1

                    ReDim entDis.Vertex(X.GetUpperBound(0))

                    For i = 1 To X.GetUpperBound(0)
                        entDis.Vertex(i).x = X(i)
                        entDis.Vertex(i).y = Y(i)
                        entDis.Vertex(i).z = P1Click.z
                    Next

                    UpgradeBuffer(NC)

                Else
                    MessageBox.Show(MsgLoader.GetMsg(1693), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If

                Erase X
                Erase Y

                VarCmdS = 1

                LblIstruz.Text = MsgLoader.GetMsg(1242)

            End If

        End If

    End Sub

    ''' <summary>
    ''' Two opposite corners make an axis-aligned rectangle, stored as a closed five-vertex
    ''' polyline. All vertices take the z of the first corner.
    ''' </summary>
    Private Sub DisegnaRettangolo(StriCmd As String, entGrafiche As CubeEntDisPianta)

        Dim NC As Integer ' numero corrente
        Dim k As Integer
        Dim P1 As co3d
        Dim beta As Double
        Dim tipo As Short
        Dim err As String

        If VarCmdS = 1 Then
            'Il primo punto del rettangolo

            If EstraiCoordinate(StriCmd, P1, tipo, 0, "") Then
                P1Click = P1
                VarCmdS = 2


                LblIstruz.Text = MsgLoader.GetMsg(1519)

            End If

        ElseIf VarCmdS = 2 Then
            'Il secondo punto del rettangolo

            If EstraiCoordinate(StriCmd, P1, tipo, 0, "") Then

                If tipo = 0 Then ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, P1.x, P1.y, P1.z, 0)

                ' A second corner with the same XY as the first is ignored, and the command waits
                ' at step 2.
                If Not fCAD.PuntiCoincidenti(P1Click.x, P1Click.y, P1.x, P1.y) Then

                    P2Click = P1

                    NC = entGrafiche.GetCount

                    'UNDO

                    ReindirFileUndo()
                    MemUndo.Write(CShort(1)) 'comando da eseguire
                    MemUndo.Write(ThpFinCAD) 'numero di entita attuali
                    MemUndo.Write(NC)        'numero della prossima entita
                    MemUndo.Close()

                    NC = NC + 1


                    Dim entDis = entGrafiche.AddNewEntityOfType(EntityTypeEnum.Polyline)
                    entDis.Num = 5
                    entDis.Layer = LayerActive
                    entDis.Colore = ImpostDis(1)
                    entDis.TipoLin = ImpostDis(2)
                    entDis.Spessore = ImpostDis(3)
                    entDis.Flag = 1

                    ReDim entDis.Vertex(5)

                    ' Vertices go from the first corner along its x to the other y, across, and
                    ' back; the fifth vertex repeats the first to close the shape. For example,
                    ' corners (0,0) and (4,2) give (0,0), (0,2), (4,2), (4,0), (0,0).
                    entDis.Vertex(1) = P1Click

                    entDis.Vertex(2).x = P1Click.x
                    entDis.Vertex(2).y = P2Click.y
                    entDis.Vertex(2).z = P1Click.z

                    entDis.Vertex(3).x = P2Click.x
                    entDis.Vertex(3).y = P2Click.y
                    entDis.Vertex(3).z = P1Click.z

                    entDis.Vertex(4).x = P2Click.x
                    entDis.Vertex(4).y = P1Click.y
                    entDis.Vertex(4).z = P1Click.z

                    entDis.Vertex(5) = P1Click

                    UpgradeBuffer(NC)

                    VarCmdS = 1

                    LblIstruz.Text = MsgLoader.GetMsg(1241)

                End If

            End If

        End If

    End Sub

    ''' <summary>
    ''' Draws chained line segments. After the first point, every later point adds a segment from
    ''' the previous point, and the command stays at step 2 until the special option text is
    ''' entered.
    ''' </summary>
    Private Sub DisegnaLinea(StriCmd As String, entGrafiche As CubeEntDisPianta)
        Dim k As Integer
        Dim P1 As co3d
        Dim P2 As co3d
        Dim tipo As Short
        Dim beta As Double
        Dim err As String
        Dim NC As Integer ' numero corrente

        If VarCmdS = 1 Then
            'Comando ricevuto, si attende il primo punto
            If EstraiCoordinate(StriCmd, P1, tipo, 0, "") Then
                P1Click = P1
                VarCmdS = 2


                ' VarCmdOpDef is set to the same text that, at step 2, ends the chain and returns
                ' the command to step 1.
                LblIstruz.Text = MsgLoader.GetMsg(824)
                VarCmdOpDef = MsgLoader.GetMsg(825)


            End If
        ElseIf VarCmdS = 2 Then
            'Si attende il secondo punto
            If StriCmd = MsgLoader.GetMsg(825) Then
                VarCmdS = 1

                LblIstruz.Text = MsgLoader.GetMsg(826)
                VarCmdOpDef = ""
            Else
                If EstraiCoordinate(StriCmd, P2, tipo, 0, "") Then

                    If tipo = 0 Then ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, P2.x, P2.y, P2.z, 0)

                    ' A segment is skipped only when both its XY and its z match the previous
                    ' point within Teta; points that differ only in height still produce a
                    ' vertical segment.
                    If fCAD.PuntiCoincidenti(P1Click.x, P1Click.y, P2.x, P2.y) = False OrElse Not (Math.Abs(P1Click.z - P2.z) < Teta) Then

                        'Disegna linea
                        NC = entGrafiche.GetCount

                        'UNDO

                        ReindirFileUndo()
                        MemUndo.Write(CShort(1)) 'comando da eseguire
                        MemUndo.Write(ThpFinCAD) 'numero di entita attuali
                        MemUndo.Write(NC)        'numero della prossima entita
                        MemUndo.Close()

                        NC = NC + 1

                        Dim entDis = entGrafiche.AddNewEntityOfType(EntityTypeEnum.Line)
                        entDis.Num = 2
                        entDis.Layer = LayerActive
                        entDis.Colore = ImpostDis(1)
                        entDis.TipoLin = ImpostDis(2)
                        entDis.Spessore = ImpostDis(3)
                        ReDim entDis.Vertex(2)

                        entDis.Vertex(1) = P1Click
                        entDis.Vertex(2) = P2

                        UpgradeBuffer(NC)
                        ' The new end point becomes the start of the next segment, and VarCmdS
                        ' stays at 2 so drawing continues.
                        P1Click = P2

                    End If

                End If
            End If

        End If

        Exit Sub
    End Sub
    ''' <summary>
    ''' Makes a circle of a given radius tangent to two picked lines or polyline segments. Step 1
    ''' picks the first entity, step 2 picks the second, and step 3 takes the radius either as a
    ''' typed value or as a reference point, followed in step 4 by a second point.
    ''' </summary>
    Private Sub DisegnaCerchioTanTanRaggio(StriCmd As String, entGrafiche As CubeEntDisPianta)
        Dim P1 As co3d
        Dim tipo As Short
        Dim i As Integer
        Dim index As Integer
        Dim X As Single, Y As Single
        Dim PolyCent(4) As co2d
        Dim dp As Double, ds As Double, dx As Double, dy As Double
        Dim err As String
        Dim Alfa1 As Double, Alfa2 As Double, Alfa3 As Double, Beta As Double, Alfa As Double, Raggio As Double, Dist As Double
        Dim NC As Long

        If VarCmdS = 1 Then
            If EstraiCoordinate(StriCmd, P1, tipo, 0, "") Then
                P1Click = P1

                ' The point is converted to screen coordinates because SelezioneCAD picks by
                ' screen position. It returns the entity number in i and, for multi-vertex
                ' entities, the picked segment in index.
                X = RealToScreenX(P1.x)
                Y = RealToScreenY(P1.y)

                SelezioneCAD(X, Y, i, index, 0)

                If i > 0 Then

                    With entGrafiche.EntDisPiantaByIndex(i)
                        ' Only entity types 1 and 8 are accepted. Any other type shows a warning
                        ' and exits, leaving the step unchanged and nothing selected.
                        If .Tipo <> 1 And .Tipo <> 8 Then
                            MessageBox.Show(MsgLoader.GetMsg(837), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            Exit Sub
                        End If
                        ' The entity number and segment index are stored for step 4; the entity is
                        ' flagged Sel so EvidenziaSelezione highlights it while the command waits.
                        LocalVarInteger(0) = i
                        LocalVarInteger(1) = index
                        .Sel = True
                    End With

                    EvidenziaSelezione()

                    VarCmdS = 2


                    LblIstruz.Text = MsgLoader.GetMsg(838)
                    VarCmdOpDef = ""


                End If
            End If

        ElseIf VarCmdS = 2 Then
            If EstraiCoordinate(StriCmd, P1, tipo, 0, "") Then
                X = RealToScreenX(P1.x)
                Y = RealToScreenY(P1.y)

                SelezioneCAD(X, Y, i, index, 0)

                If i > 0 Then

                    With entGrafiche.EntDisPiantaByIndex(i)
                        If .Tipo <> 1 And .Tipo <> 8 Then
                            MessageBox.Show(MsgLoader.GetMsg(837), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            Exit Sub
                        End If
                        ' The second pick goes into slots 2 and 3 so it does not overwrite the
                        ' first pick in slots 0 and 1.
                        LocalVarInteger(2) = i
                        LocalVarInteger(3) = index
                        .Sel = True
                    End With

                    EvidenziaSelezione()

                    VarCmdS = 3


                    LblIstruz.Text = MsgLoader.GetMsg(839)

                End If
            End If

        ElseIf VarCmdS = 3 Then

            If Not EstraiCoordinate(StriCmd, P1, tipo, Raggio, "") Then Exit Sub
            ' A radius of 0 means a point was clicked instead of a value typed. That point becomes
            ' the reference for measuring the radius in the next call, and a cross marks it in the
            ' plan view.
            If Raggio = 0 Then
                P1Click = P1
                VarCmdS = 4

                If ThpFinCAD = CAD_PIANTA Then
                    DisegnaCrocetta(P1Click.x, P1Click.y, BufferGraphicPianta)
                End If


                LblIstruz.Text = MsgLoader.GetMsg(840)
                Exit Sub
            Else
                ' A typed radius stays in Raggio, so step 4 below draws the circle at once.
                VarCmdS = 4
            End If
        End If

        ' This is a separate If, not an ElseIf, so a radius typed at step 3 runs straight into
        ' circle construction in the same call. In a later call Raggio starts at 0, so the second
        ' reference point is read instead.
        If VarCmdS = 4 Then

            If Raggio = 0 Then
                If Not EstraiCoordinate(StriCmd, P1, tipo, Raggio, "") Then Exit Sub

                If tipo = 0 Then ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, P1.x, P1.y, P1.z, 0)

                P2Click = P1

                ' The radius is the XY distance between the two reference points. A result of zero
                ' cancels the command and returns it to step 1.
                Raggio = Math.Sqrt((P2Click.x - P1Click.x) ^ 2 + (P2Click.y - P1Click.y) ^ 2)
                If Raggio = 0 Then
                    MessageBox.Show(MsgLoader.GetMsg(841), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    VarCmdS = 1

                    LblIstruz.Text = MsgLoader.GetMsg(1234)

                    Exit Sub
                End If
            End If

            Dim ent1 = entGrafiche.EntDisPiantaByIndex(LocalVarInteger(0))
            Dim ent2 = entGrafiche.EntDisPiantaByIndex(LocalVarInteger(2))

            ' For type 1 the line uses vertices 1 and 2. For the other accepted type it uses the
            ' picked segment, from vertex index to vertex index + 1.
            If ent1.Tipo = 1 Then
                PolyCent(1).x = ent1.Vertex(1).x
                PolyCent(1).y = ent1.Vertex(1).y

                PolyCent(2).x = ent1.Vertex(2).x
                PolyCent(2).y = ent1.Vertex(2).y
            Else
                PolyCent(1).x = ent1.Vertex(LocalVarInteger(1)).x
                PolyCent(1).y = ent1.Vertex(LocalVarInteger(1)).y

                PolyCent(2).x = ent1.Vertex(LocalVarInteger(1) + 1).x
                PolyCent(2).y = ent1.Vertex(LocalVarInteger(1) + 1).y
            End If

            If ent2.Tipo = 1 Then
                PolyCent(3).x = ent2.Vertex(1).x
                PolyCent(3).y = ent2.Vertex(1).y

                PolyCent(4).x = ent2.Vertex(2).x
                PolyCent(4).y = ent2.Vertex(2).y
            Else
                PolyCent(3).x = ent2.Vertex(LocalVarInteger(3)).x
                PolyCent(3).y = ent2.Vertex(LocalVarInteger(3)).y

                PolyCent(4).x = ent2.Vertex(LocalVarInteger(3) + 1).x
                PolyCent(4).y = ent2.Vertex(LocalVarInteger(3) + 1).y
            End If

            ' The intersection of the two segments' lines is returned in dx and dy; a result of
            ' exactly (0,0) is treated as no intersection and cancels the command.
            fCAD.intersection(PolyCent(1).x, PolyCent(1).y, PolyCent(2).x, PolyCent(2).y, PolyCent(3).x, PolyCent(3).y, PolyCent(4).x, PolyCent(4).y, dx, dy)
            If dx = 0 And dy = 0 Then
                MessageBox.Show(MsgLoader.GetMsg(1694), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                VarCmdS = 1

                LblIstruz.Text = MsgLoader.GetMsg(1234)

                Exit Sub
            End If

            ' The direction of each line is taken from the intersection toward its first endpoint.
            ' If that endpoint lies within Teta of the intersection, the second endpoint is used
            ' instead, so the direction is never measured from a zero-length vector.
            dp = PolyCent(1).x - dx
            ds = PolyCent(1).y - dy
            If Math.Abs(dp) > Teta Or Math.Abs(ds) > Teta Then
                fCAD.Azimut(dp, ds, Beta)
            Else
                dp = PolyCent(2).x - dx
                ds = PolyCent(2).y - dy
                fCAD.Azimut(dp, ds, Beta)
            End If

            dp = PolyCent(3).x - dx
            ds = PolyCent(3).y - dy
            If Math.Abs(dp) > Teta Or Math.Abs(ds) > Teta Then
                fCAD.Azimut(dp, ds, Alfa)
            Else
                dp = PolyCent(4).x - dx
                ds = PolyCent(4).y - dy
                fCAD.Azimut(dp, ds, Alfa)
            End If

            ' Alfa3 becomes half the angle between the two directions, folded into 0..π first. For
            ' example, Beta 0.2 and Alfa 6.0 differ by 5.8, which folds to 2π - 5.8 ≈ 0.483,
            ' giving a half angle of ≈ 0.2416.
            Alfa3 = Beta - Alfa
            If Alfa3 < 0 Then
                Alfa3 = -Alfa3
            End If
            If Alfa3 > Math.PI Then
                Alfa3 = (2 * Math.PI) - Alfa3
            End If
            Alfa3 = Alfa3 / 2

            ' The distance from the intersection to the centre of a circle tangent to both lines
            ' is R / sin(half angle). For example, perpendicular lines with R = 1 give 1 / 0.7071
            ' ≈ 1.414.
            Dist = Raggio / (Math.Sin(Alfa3))
            ' The bisector direction is the half angle added to the smaller azimuth, unless the
            ' two azimuths are more than π apart and straddle zero; then it is added to the larger
            ' one. With Beta 0.2 and Alfa 6.0 this gives 6.0 + 0.2416 = 6.2416, midway between
            ' them across zero.
            If Math.Abs(Beta - Alfa) > Math.PI Then
                If Beta > Alfa Then
                    Alfa3 = Alfa3 + Beta
                Else
                    Alfa3 = Alfa3 + Alfa
                End If
            Else
                If Beta > Alfa Then
                    Alfa3 = Alfa3 + Alfa
                Else
                    Alfa3 = Alfa3 + Beta
                End If
            End If
            ' Brings an angle that went past a full turn back into range before it is used for the
            ' centre offset.
            If Alfa3 > 2 * Math.PI Then
                Alfa3 = Alfa3 - 2 * Math.PI
            End If

            ' The centre is moved from the intersection along the bisector, with Sin for x and Cos
            ' for y, the same form the polygon uses for its vertices.
            dx = dx + (Dist * Math.Sin(Alfa3))
            dy = dy + (Dist * Math.Cos(Alfa3))

            NC = entGrafiche.GetCount

            'UNDO

            ReindirFileUndo()
            MemUndo.Write(CShort(1)) 'comando da eseguire
            MemUndo.Write(ThpFinCAD) 'numero di entita attuali
            MemUndo.Write(NC)        'numero della prossima entita
            MemUndo.Close()
            NC = NC + 1

            With entGrafiche.AddNewEntityOfType(EntityTypeEnum.Circle)

                .Num = 2
                .Layer = LayerActive
                .Colore = ImpostDis(1)
                .TipoLin = ImpostDis(2)
                .Spessore = ImpostDis(3)
                ReDim .Vertex(2)

                ' As in the other circle commands, a circle is stored as the centre in vertex 1
                ' and the radius in vertex 2.x. The z comes from the last point parsed in this
                ' command.
                .Vertex(1).x = dx
                .Vertex(1).y = dy
                .Vertex(1).z = P1.z
                .Vertex(2).x = Raggio
                ' The highlight flags on both picked entities are cleared before UpgradeBuffer, so
                ' they are not shown as selected after the circle is added.
                ent1.Sel = False
                ent2.Sel = False
                UpgradeBuffer(NC)

            End With

            VarCmdS = 1


            LblIstruz.Text = MsgLoader.GetMsg(1234)

        End If
        Exit Sub
    End Sub


    ''' <summary>
    ''' Draws a circle from the two ends of a diameter: the centre is their midpoint and the radius
    ''' is half their XY distance. For example, (0,0) and (4,0) give centre (2,0) and radius 2.
    ''' </summary>
    Private Sub DisegnaCerchio2P(StriCmd As String, entGrafiche As CubeEntDisPianta)
        Dim P As co3d
        Dim Raggio As Double
        Dim tipo As Short
        Dim Centro As co2d
        Dim InfoPrb As String
        Dim NC As Integer

        If VarCmdS = 1 Then
            'Comando ricevuto, si attende il punto iniziale della diagonale

            If EstraiCoordinate(StriCmd, P, tipo, 0, "") Then
                P1Click = P

                If ThpFinCAD = CAD_PIANTA Then
                    DisegnaCrocetta(P1Click.x, P1Click.y, BufferGraphicPianta)
                End If

                VarCmdS = 2

                LblIstruz.Text = MsgLoader.GetMsg(834)

            End If
        ElseIf VarCmdS = 2 Then
            'si attende il secondo punto

            If EstraiCoordinate(StriCmd, P, tipo, Raggio, "") Then

                If tipo = 0 Then ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, P.x, P.y, P.z, 0)

                Centro.x = (P.x + P1Click.x) / 2
                Centro.y = (P.y + P1Click.y) / 2

                ' Raggio is recomputed here, so a value typed at this step is not used as the
                ' radius.
                Raggio = Math.Sqrt((Centro.x - P1Click.x) ^ 2 + (Centro.y - P1Click.y) ^ 2)

                ' Two points with the same XY give radius 0; in that case nothing is drawn and the
                ' command waits at step 2.
                If Raggio > 0 Then

                    NC = entGrafiche.GetCount

                    'UNDO

                    ReindirFileUndo()
                    MemUndo.Write(CShort(1)) 'comando da eseguire
                    MemUndo.Write(ThpFinCAD) 'numero di entita attuali
                    MemUndo.Write(NC)        'numero della prossima entita
                    MemUndo.Close()

                    NC = NC + 1

                    Dim entDis = entGrafiche.AddNewEntityOfType(EntityTypeEnum.Circle)
                    entDis.Num = 2
                    entDis.Layer = LayerActive
                    entDis.Colore = ImpostDis(1)
                    entDis.TipoLin = ImpostDis(2)
                    entDis.Spessore = ImpostDis(3)
                    ReDim entDis.Vertex(2)

                    entDis.Vertex(1).x = Centro.x
                    entDis.Vertex(1).y = Centro.y
                    entDis.Vertex(1).z = P1Click.z
                    entDis.Vertex(2).x = Raggio

                    UpgradeBuffer(NC)

                    VarCmdS = 1

                    LblIstruz.Text = MsgLoader.GetMsg(435)
                End If

            End If

        End If
        Exit Sub
    End Sub
    ''' <summary>
    ''' Draws the circle through three clicked points using fCAD.CerchioPer3Pti. Step 1 stores the
    ''' first point, step 2 the second, and step 3 builds the circle.
    ''' </summary>
    Private Sub DisegnaCerchio3P(StriCmd As String, entGrafiche As CubeEntDisPianta)
        Dim P As co3d
        Dim Raggio As Double
        Dim tipo As Short
        Dim Centro As co2d
        Dim NC As Integer, InfoPrb As String
        If VarCmdS = 1 Then
            If EstraiCoordinate(StriCmd, P, tipo, 0, "") Then
                P1Click = P
                VarCmdS = 2


                LblIstruz.Text = MsgLoader.GetMsg(834)

            End If
        ElseIf VarCmdS = 2 Then
            If EstraiCoordinate(StriCmd, P, tipo, Raggio, "") Then

                If tipo = 0 Then ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, P.x, P.y, P.z, 0)

                P2Click = P
                VarCmdS = 3


                LblIstruz.Text = MsgLoader.GetMsg(836)

            End If
        ElseIf VarCmdS = 3 Then
            If EstraiCoordinate(StriCmd, P, tipo, Raggio, "") Then

                ' At step 3 the direction check uses the second point as its reference rather than
                ' the first.
                If tipo = 0 Then ControlloDirezione(P2Click.x, P2Click.y, P2Click.z, P.x, P.y, P.z, 0)

                fCAD.CerchioPer3Pti(P1Click.x, P1Click.y, P2Click.x, P2Click.y, P.x, P.y, Centro.x, Centro.y, Raggio)
                ' When CerchioPer3Pti does not return a positive radius, nothing is drawn and the
                ' command stays at step 3, waiting for another third point.
                If Raggio > 0 Then


                    NC = entGrafiche.GetCount

                    'UNDO

                    ReindirFileUndo()
                    MemUndo.Write(CShort(1)) 'comando da eseguire
                    MemUndo.Write(ThpFinCAD) 'numero di entita attuali
                    MemUndo.Write(NC)        'numero della prossima entita
                    MemUndo.Close()

                    NC = NC + 1

                    Dim entDis = entGrafiche.AddNewEntityOfType(EntityTypeEnum.Circle)
                    entDis.Num = 2
                    entDis.Layer = LayerActive
                    entDis.Colore = ImpostDis(1)
                    entDis.TipoLin = ImpostDis(2)
                    entDis.Spessore = ImpostDis(3)
                    ReDim entDis.Vertex(2)


                    entDis.Vertex(1).x = Centro.x
                    entDis.Vertex(1).y = Centro.y
                    ' Unlike the two-point circle, the centre's z comes from the third point
                    ' rather than the first.
                    entDis.Vertex(1).z = P.z
                    entDis.Vertex(2).x = Raggio
                    UpgradeBuffer(NC)

                    VarCmdS = 1


                    LblIstruz.Text = MsgLoader.GetMsg(435)

                End If
            End If
        End If


    End Sub
    ''' <summary>
    ''' Draws a circle from a centre and then either a typed radius or a point on the circumference.
    ''' Both paths store the centre in vertex 1 and the radius in vertex 2.x.
    ''' </summary>
    Private Sub DisegnaCerchio(StriCmd As String, entGrafiche As CubeEntDisPianta)

        Dim NC As Integer ' numero corrente

        Dim k As Integer

        Dim P1 As co3d

        Dim beta As Double

        Dim tipo As Short

        Dim err As String
        Dim Raggio As Double

        If VarCmdS = 1 Then
            'Il centro del cerchio

            If EstraiCoordinate(StriCmd, P1, tipo, 0, "") Then
                P1Click = P1
                VarCmdS = 2

                LblIstruz.Text = MsgLoader.GetMsg(832)

            End If

        ElseIf VarCmdS = 2 Then
            'Il punto terminale del cerchio

            If EstraiCoordinate(StriCmd, P1, tipo, Raggio, "") Then

                If tipo = 0 Then ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, P1.x, P1.y, P1.z, 0)

                ' Any nonzero typed value, including a negative one, is stored unchanged as the
                ' radius.
                If Raggio <> 0 Then
                    'inserito un valore

                    NC = entGrafiche.GetCount

                    'UNDO

                    ReindirFileUndo()
                    MemUndo.Write(CShort(1)) 'comando da eseguire
                    MemUndo.Write(ThpFinCAD) 'numero di entita attuali
                    MemUndo.Write(NC)        'numero della prossima entita
                    MemUndo.Close()

                    NC = NC + 1

                    Dim entDis = entGrafiche.AddNewEntityOfType(EntityTypeEnum.Circle)

                    entDis.Num = 2
                    entDis.Layer = LayerActive
                    entDis.Colore = ImpostDis(1)
                    entDis.TipoLin = ImpostDis(2)
                    entDis.Spessore = ImpostDis(3)
                    ReDim entDis.Vertex(2)

                    entDis.Vertex(1) = P1Click
                    entDis.Vertex(2).x = Raggio

                    UpgradeBuffer(NC)

                    VarCmdS = 1

                    LblIstruz.Text = MsgLoader.GetMsg(833)


                Else
                    ' Without a typed value, the radius is the XY distance to the clicked point. A
                    ' point that coincides with the centre is ignored and the command stays at
                    ' step 2.
                    If Not fCAD.PuntiCoincidenti(P1Click.x, P1Click.y, P1.x, P1.y) Then
                        ' Inserito punto diverso da quello iniziale
                        NC = entGrafiche.GetCount

                        'UNDO

                        ReindirFileUndo()
                        MemUndo.Write(CShort(1)) 'comando da eseguire
                        MemUndo.Write(ThpFinCAD) 'numero di entita attuali
                        MemUndo.Write(NC)        'numero della prossima entita
                        MemUndo.Close()

                        NC = NC + 1

                        Dim entDis = entGrafiche.AddNewEntityOfType(EntityTypeEnum.Circle)
                        entDis.Num = 2
                        entDis.Layer = LayerActive
                        entDis.Colore = ImpostDis(1)
                        entDis.TipoLin = ImpostDis(2)
                        entDis.Spessore = ImpostDis(3)
                        ReDim entDis.Vertex(2)

                        entDis.Vertex(1) = P1Click
                        entDis.Vertex(2).x = Math.Sqrt((P1Click.x - P1.x) ^ 2 + (P1Click.y - P1.y) ^ 2)

                        UpgradeBuffer(NC)

                        VarCmdS = 1

                        LblIstruz.Text = MsgLoader.GetMsg(833)

                    End If

                End If

            End If
        End If

        Exit Sub
    End Sub

End Class

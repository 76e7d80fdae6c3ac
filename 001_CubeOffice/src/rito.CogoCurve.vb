' Implements interactive coordinate-geometry commands that build survey points from picked or
' typed input, plus helpers that measure polygons and polylines. Each command is driven by
' repeated calls with one input string, using the shared VarCmdS as a step counter. Steps 1 to 4
' gather points into VettCoord and numbers into LocalVarDouble, update the prompt in LblIstruz,
' and return; input that EstraiCoordinate rejects leaves the step unchanged. Three commands
' compute one position into P1Click, switch to step 10 and pass the next three inputs to
' MemorizzaPuntoCOGO, which collects name, description and code, writes an undo record and adds
' the point. The staking command writes all its points at once, and each completed command resets
' to step 1 and clears VettCoord.
Imports CubeDoc
Imports CubeDoc.Types
Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm

    ''' <summary>
    ''' Places a point from a station and a reference point: step 1 reads the station, step 2 the
    ''' reference point, step 3 an angle and step 4 a distance. Steps 10 to 12 then collect the
    ''' point's name, description and code.
    ''' </summary>
    Private Sub COGO_PuntoIrraggiamento(ByVal StriCmd As String)
        Dim BufferPuntoInput As CubeDoc.Types.co3d
        Dim TipoPuntoInput As Short
        Dim ValBufferSaettPrec As Double
        Dim CommP As Double
        Dim CommAux As String
        Dim DistBis As Double
        Dim AzBis2 As Double
        If VarCmdS = 1 Then
            CommP = 0
            CommAux = ""
            If EstraiCoordinate(StriCmd, BufferPuntoInput, TipoPuntoInput, CommP, CommAux) Then
                ReDim Preserve VettCoord(1)
                VettCoord(1) = BufferPuntoInput
                NumVC = 1
                If TipoPuntoInput = 0 Then
                    DisegnaCrocetta(VettCoord(1).x, VettCoord(1).y, BufferGraphicPianta)
                End If
                VarCmdS = 2
                VarCmdOpDef = ""
                LblIstruz.Text = MsgLoader.GetMsg(1924)
                Exit Sub
            End If
        ElseIf VarCmdS = 2 Then
            CommP = 0
            CommAux = ""
            If EstraiCoordinate(StriCmd, BufferPuntoInput, TipoPuntoInput, CommP, CommAux) Then
                ReDim Preserve VettCoord(2)
                VettCoord(2) = BufferPuntoInput
                NumVC = 2
                If TipoPuntoInput = 0 Then
                    DisegnaCrocetta(VettCoord(2).x, VettCoord(2).y, BufferGraphicPianta)
                End If
                VarCmdS = 3
                VarCmdOpDef = ""
                LblIstruz.Text = MsgLoader.GetMsg(1925)
                Exit Sub
            End If
        ElseIf VarCmdS = 3 Then
            CommAux = ""
            ' The fourth argument of EstraiCoordinate receives the typed number, so the angle
            ' lands in LocalVarDouble(0) and must stay there until step 4 uses it.
            If EstraiCoordinate(StriCmd, BufferPuntoInput, TipoPuntoInput, LocalVarDouble(0), CommAux) Then
                ' The bounds are inclusive, so 0 and 400 are both accepted; anything outside keeps
                ' the command at step 3.
                If LocalVarDouble(0) < 0 Or LocalVarDouble(0) > 400 Then
                    MessageBox.Show(MsgLoader.GetMsg(1926), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                Else
                    VarCmdS = 4
                    VarCmdOpDef = ""
                    LblIstruz.Text = MsgLoader.GetMsg(1922)
                    Exit Sub
                End If
            End If
        ElseIf VarCmdS = 4 Then
            CommAux = ""
            If EstraiCoordinate(StriCmd, BufferPuntoInput, TipoPuntoInput, ValBufferSaettPrec, CommAux) Then
                ' A zero or negative distance is refused, so the computed point can never coincide
                ' with the station.
                If ValBufferSaettPrec <= 0 Then
                    MessageBox.Show(MsgLoader.GetMsg(1668), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                Else
                    ' Fills CommP with the bearing from station to reference point; it is computed
                    ' before the coincidence test but is used only if that test passes.
                    DistBis = VettCoord(2).x - VettCoord(1).x
                    AzBis2 = VettCoord(2).y - VettCoord(1).y
                    fCAD.Azimut(DistBis, AzBis2, CommP)
                    If System.Math.Abs(DistBis) < Teta And System.Math.Abs(AzBis2) < Teta Then
                        MessageBox.Show(MsgLoader.GetMsg(1921), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    End If
                    ' The angle is added to the reference bearing after conversion to radians, and
                    ' only one turn is removed on wrap. Example: if CommP becomes π/2 and the
                    ' distance is 5, the new point is (x1 + 5, y1), because x uses the sine and y
                    ' the cosine.
                    CommP = CommP + UAngToRad(LocalVarDouble(0))
                    If CommP > DP_Pi * 2 Then CommP = CommP - DP_Pi * 2
                    P1Click.X = VettCoord(1).x + ValBufferSaettPrec * System.Math.Sin(CommP)
                    P1Click.y = VettCoord(1).y + ValBufferSaettPrec * System.Math.Cos(CommP)
                    ' The new point takes the station's elevation; the reference point's z is not
                    ' used.
                    P1Click.z = VettCoord(1).z
                    VarCmdS = 10
                    VarCmdOpDef = ""
                    LblIstruz.Text = MsgLoader.GetMsg(1917)

                    ' P1Click must survive unchanged until step 12 of MemorizzaPuntoCOGO, which
                    ' stores it as the new point's position.
                    AspettaStringa = True

                    Exit Sub
                End If
            End If
        ElseIf VarCmdS = 10 Or VarCmdS = 11 Or VarCmdS = 12 Then
            ' Steps 10, 11 and 12 are shared with the other point-placing commands and are handled
            ' only by MemorizzaPuntoCOGO.
            MemorizzaPuntoCOGO(StriCmd)
        End If
    End Sub
    ''' <summary>
    ''' Moves along a circle by a given arc length: step 1 reads a point on the circle, step 2 the
    ''' centre, and step 3 the arc length. The radius is the distance between the two points.
    ''' </summary>
    Private Sub COGO_SviluppoArco(ByVal StriCmd As String)
        Dim BufferPuntoInput As CubeDoc.Types.co3d
        Dim TipoPuntoInput As Short
        Dim CommP As Double
        Dim CommAux As String
        Dim DistBis As Double
        Dim AzBis2 As Double
        If VarCmdS = 1 Then
            CommP = 0
            CommAux = ""
            If EstraiCoordinate(StriCmd, BufferPuntoInput, TipoPuntoInput, CommP, CommAux) Then
                ReDim Preserve VettCoord(1)
                VettCoord(1) = BufferPuntoInput
                NumVC = 1
                If TipoPuntoInput = 0 Then
                    DisegnaCrocetta(VettCoord(1).x, VettCoord(1).y, BufferGraphicPianta)
                End If
                VarCmdS = 2
                VarCmdOpDef = ""
                LblIstruz.Text = MsgLoader.GetMsg(1927)
                Exit Sub
            End If
        ElseIf VarCmdS = 2 Then
            CommP = 0
            CommAux = ""
            If EstraiCoordinate(StriCmd, BufferPuntoInput, TipoPuntoInput, CommP, CommAux) Then
                ReDim Preserve VettCoord(2)
                VettCoord(2) = BufferPuntoInput
                NumVC = 2
                If TipoPuntoInput = 0 Then
                    DisegnaCrocetta(VettCoord(2).x, VettCoord(2).y, BufferGraphicPianta)
                End If
                VarCmdS = 3
                VarCmdOpDef = ""
                LblIstruz.Text = MsgLoader.GetMsg(1928)
                Exit Sub
            End If
        ElseIf VarCmdS = 3 Then
            CommAux = ""
            If EstraiCoordinate(StriCmd, BufferPuntoInput, TipoPuntoInput, LocalVarDouble(0), CommAux) Then
                ' Zero is the only rejected length; a negative length moves the other way, because
                ' it lowers the bearing.
                If LocalVarDouble(0) = 0 Then
                    MessageBox.Show(MsgLoader.GetMsg(1920), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                Else
                    ' The vector runs from the centre (point 2) to the point on the circle (point
                    ' 1), so CommP starts as the bearing of the radius.
                    DistBis = VettCoord(1).x - VettCoord(2).x
                    AzBis2 = VettCoord(1).y - VettCoord(2).y
                    fCAD.Azimut(DistBis, AzBis2, CommP)
                    If System.Math.Abs(DistBis) < Teta And System.Math.Abs(AzBis2) < Teta Then
                        MessageBox.Show(MsgLoader.GetMsg(1921), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    End If
                    ' Arc length divided by radius gives the turned angle in radians. Example:
                    ' radius 10 and length 5π add π/2. A negative result is not wrapped, but sine
                    ' and cosine handle it.
                    CommP = CommP + LocalVarDouble(0) / System.Math.Sqrt(DistBis * DistBis + AzBis2 * AzBis2)
                    If CommP > DP_Pi * 2 Then CommP = CommP - DP_Pi * 2
                    P1Click.X = VettCoord(2).x + System.Math.Sqrt(DistBis * DistBis + AzBis2 * AzBis2) * System.Math.Sin(CommP)
                    P1Click.y = VettCoord(2).y + System.Math.Sqrt(DistBis * DistBis + AzBis2 * AzBis2) * System.Math.Cos(CommP)
                    ' The result keeps the centre's elevation.
                    P1Click.z = VettCoord(2).z
                    VarCmdS = 10
                    VarCmdOpDef = ""
                    LblIstruz.Text = MsgLoader.GetMsg(1917)

                    AspettaStringa = True

                    Exit Sub
                End If
            End If
        ElseIf VarCmdS = 10 Or VarCmdS = 11 Or VarCmdS = 12 Then
            MemorizzaPuntoCOGO(StriCmd)
        End If
    End Sub
    ''' <summary>
    ''' Stakes intermediate points on a circular arc: step 1 reads the start point, step 2 the end
    ''' point, step 3 the centre, and step 4 how many points to insert. All points are written
    ''' immediately, with no naming dialogue.
    ''' </summary>
    Private Sub COGO_PicchettaCurva(ByVal StriCmd As String)
        Dim ProgettoDoc As CubeDocument = getActiveDocument()
        ProgettoDoc.GetLayers()
        Dim CubePunti As CubePuntiTopo = ProgettoDoc.GetPuntiTopo()

        Dim BufferPuntoInput As CubeDoc.Types.co3d
        Dim TipoPuntoInput As Short
        Dim CommP As Double
        Dim CommAux As String

        Dim DistBis As Double
        Dim AzBis2 As Double
        Dim dist_pnt_int_pol As Single
        Dim AzInt1 As Double
        Dim AzInt2 As Double
        Dim NumPiccheComp As Short

        Dim ValTotCamminato As Double
        Dim con As Short

        Dim NumPointTot As Integer

        If VarCmdS = 1 Then
            CommP = 0
            CommAux = ""
            If EstraiCoordinate(StriCmd, BufferPuntoInput, TipoPuntoInput, CommP, CommAux) Then
                ReDim Preserve VettCoord(1)
                VettCoord(1) = BufferPuntoInput
                NumVC = 1
                If TipoPuntoInput = 0 Then
                    DisegnaCrocetta(VettCoord(1).x, VettCoord(1).y, BufferGraphicPianta)
                End If
                VarCmdS = 2
                VarCmdOpDef = ""
                LblIstruz.Text = MsgLoader.GetMsg(1218) & " 2"
                Exit Sub
            End If
        ElseIf VarCmdS = 2 Then
            CommP = 0
            CommAux = ""
            If EstraiCoordinate(StriCmd, BufferPuntoInput, TipoPuntoInput, CommP, CommAux) Then
                ReDim Preserve VettCoord(2)
                VettCoord(2) = BufferPuntoInput
                NumVC = 2
                If TipoPuntoInput = 0 Then
                    DisegnaCrocetta(VettCoord(2).x, VettCoord(2).y, BufferGraphicPianta)
                End If
                VarCmdS = 3
                VarCmdOpDef = ""
                LblIstruz.Text = MsgLoader.GetMsg(1929)
                Exit Sub
            End If
        ElseIf VarCmdS = 3 Then
            CommP = 0
            CommAux = ""
            If EstraiCoordinate(StriCmd, BufferPuntoInput, TipoPuntoInput, CommP, CommAux) Then
                ReDim Preserve VettCoord(3)
                VettCoord(3) = BufferPuntoInput
                NumVC = 3
                If TipoPuntoInput = 0 Then
                    DisegnaCrocetta(VettCoord(3).x, VettCoord(3).y, BufferGraphicPianta)
                End If
                VarCmdS = 4
                VarCmdOpDef = ""
                LblIstruz.Text = MsgLoader.GetMsg(1930)
                Exit Sub
            End If
        ElseIf VarCmdS = 4 Then
            CommAux = ""
            If EstraiCoordinate(StriCmd, BufferPuntoInput, TipoPuntoInput, LocalVarDouble(0), CommAux) Then
                ' The count must lie in the range greater than 0 up to 1000.
                If LocalVarDouble(0) <= 0 Or LocalVarDouble(0) > 1000 Then
                    MessageBox.Show(MsgLoader.GetMsg(1931), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                Else
                    ' Convert.ToInt16 rounds to the nearest whole number, with .5 going to the
                    ' even neighbour.
                    NumPiccheComp = System.Convert.ToInt16(LocalVarDouble(0))
                    DistBis = VettCoord(1).x - VettCoord(3).x
                    AzBis2 = VettCoord(1).y - VettCoord(3).y
                    fCAD.Azimut(DistBis, AzBis2, AzInt1)
                    If System.Math.Abs(DistBis) < Teta And System.Math.Abs(AzBis2) < Teta Then
                        MessageBox.Show(MsgLoader.GetMsg(1921), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    End If
                    ' The radius is taken only from the start point; the end point contributes
                    ' only its bearing and its elevation.
                    dist_pnt_int_pol = System.Math.Sqrt(DistBis * DistBis + AzBis2 * AzBis2)
                    DistBis = VettCoord(2).x - VettCoord(3).x
                    AzBis2 = VettCoord(2).y - VettCoord(3).y
                    fCAD.Azimut(DistBis, AzBis2, AzInt2)
                    If System.Math.Abs(DistBis) < Teta And System.Math.Abs(AzBis2) < Teta Then
                        MessageBox.Show(MsgLoader.GetMsg(1921), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    End If
                    ' Forces the sweep to run with increasing bearing from start to end. Example:
                    ' start 3π/2 and end π/2 become a sweep from 3π/2 to 5π/2.
                    If AzInt1 >= AzInt2 Then AzInt2 = AzInt2 + DP_Pi * 2

                    ' The undo record stores the point count from before the insertion, so undoing
                    ' can cut the list back to this length.
                    NumPointTot = CubePunti.GetCount()
                    ReindirFileUndo()

                    MemUndo.Write(System.Convert.ToInt16(30))
                    MemUndo.Write(ThpFinCAD)
                    MemUndo.Write(NumPointTot)
                    MemUndo.Close()

                    con = 0
                    ' The step splits the sweep into NumPiccheComp + 1 equal parts, so the loop
                    ' visits both ends and the intermediate angles.
                    For ValTotCamminato = AzInt1 To AzInt2 Step (AzInt2 - AzInt1) / (NumPiccheComp + 1)
                        ' Angles within Teta of either end are skipped, so only the intermediate
                        ' points are created.
                        If System.Math.Abs(ValTotCamminato - AzInt1) > Teta And System.Math.Abs(ValTotCamminato - AzInt2) > Teta Then
                            NumPointTot = NumPointTot + 1
                            Dim NewPoint As CubeDoc.CubePuntoTopo = CubePunti.AddNewPoint
                            ValoriDefaultPuntiTopo(NewPoint)
                            ' This value is set immediately before NomePuntoProposto is called to
                            ' suggest the point's name.
                            LocalVarString(0) = "100"
                            NewPoint.Nome = NomePuntoProposto(3, 0, 0)
                            NewPoint.Tipo = 1
                            ' Each Pos assignment builds a new co3d that replaces one coordinate
                            ' and copies the other two, so x, y and z are set in three steps.
                            NewPoint.Pos = New CubeDoc.Types.co3d(VettCoord(3).x + dist_pnt_int_pol * System.Math.Sin(ValTotCamminato), NewPoint.Pos.y, NewPoint.Pos.z)
                            NewPoint.Pos = New CubeDoc.Types.co3d(NewPoint.Pos.x, VettCoord(3).y + dist_pnt_int_pol * System.Math.Cos(ValTotCamminato), NewPoint.Pos.z)
                            ' Elevation is interpolated linearly by counter con, which also counts
                            ' the skipped start. Example: 3 points, z1 = 0 and z2 = 8 give z = 2,
                            ' 4 and 6.
                            NewPoint.Pos = New CubeDoc.Types.co3d(NewPoint.Pos.x, NewPoint.Pos.y, VettCoord(1).z + ((VettCoord(2).z - VettCoord(1).z) / (NumPiccheComp + 1)) * con)
                            NewPoint.Descrizione = MsgLoader.GetMsg(1932)
                            NewPoint.code = "PC"
                            NewPoint.Layer = LayerActive
                            NewPoint.idLibretto = 0

                            ' NumPointTot has already been increased, so it is the new point's
                            ' position in the count.
                            UpgradeBufferPuntoTopo(NumPointTot)
                        End If
                        con = con + 1
                    Next ValTotCamminato
                    AggiornaAutoGestioneProgetto()

                    ' The command stays active after completion, ready for a new start point.
                    VarCmdS = 1
                    LblIstruz.Text = MsgLoader.GetMsg(1218) & " 1"

                    Erase VettCoord
                    NumVC = 0

                    Exit Sub
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Intersects two grade lines in the vertical section between two plan points. It reads point
    ''' 1, grade 1, point 2 and grade 2; the grades are not validated.
    ''' </summary>
    Private Sub COGO_InterPend(ByVal StriCmd As String)
        Dim BufferPuntoInput As CubeDoc.Types.co3d
        Dim TipoPuntoInput As Short
        Dim buffer2Punto As Double
        Dim CommP As Double
        Dim CommAux As String
        Dim AzInt1 As Single
        Dim AzInt2 As Single
        Dim Tetamem As Double
        Dim Pend1 As CubeDoc.Types.co2d
        Dim Pend2 As CubeDoc.Types.co2d
        Dim DistPend As Double
        Dim DX As Double
        Dim DY As Double

        If VarCmdS = 1 Then
            CommP = 0
            CommAux = ""
            If EstraiCoordinate(StriCmd, BufferPuntoInput, TipoPuntoInput, CommP, CommAux) Then
                ReDim Preserve VettCoord(1)
                VettCoord(1) = BufferPuntoInput
                NumVC = 1
                If TipoPuntoInput = 0 Then
                    DisegnaCrocetta(VettCoord(1).x, VettCoord(1).y, BufferGraphicPianta)
                End If
                VarCmdS = 2
                VarCmdOpDef = ""
                LblIstruz.Text = MsgLoader.GetMsg(1933)
                Exit Sub
            End If
        ElseIf VarCmdS = 2 Then
            CommAux = ""
            If EstraiCoordinate(StriCmd, BufferPuntoInput, TipoPuntoInput, LocalVarDouble(0), CommAux) Then
                VarCmdS = 3
                VarCmdOpDef = ""
                LblIstruz.Text = MsgLoader.GetMsg(1218) & " 2"
                Exit Sub
            End If
        ElseIf VarCmdS = 3 Then
            CommP = 0
            CommAux = ""
            If EstraiCoordinate(StriCmd, BufferPuntoInput, TipoPuntoInput, CommP, CommAux) Then
                ReDim Preserve VettCoord(2)
                VettCoord(2) = BufferPuntoInput
                NumVC = 2
                If TipoPuntoInput = 0 Then
                    DisegnaCrocetta(VettCoord(2).x, VettCoord(2).y, BufferGraphicPianta)
                End If
                VarCmdS = 4
                VarCmdOpDef = ""
                LblIstruz.Text = MsgLoader.GetMsg(1934)
                Exit Sub
            End If
        ElseIf VarCmdS = 4 Then
            CommAux = ""
            If EstraiCoordinate(StriCmd, BufferPuntoInput, TipoPuntoInput, buffer2Punto, CommAux) Then

                ' Each grade divided by 100 is used as the tangent of the line's angle from
                ' horizontal, stored as an angle from vertical. Both angles are kept in Single
                ' precision.
                AzInt1 = DP_Pi / 2 - System.Math.Atan(LocalVarDouble(0) / 100)
                AzInt2 = DP_Pi / 2 - System.Math.Atan(buffer2Punto / 100)

                DX = VettCoord(2).x - VettCoord(1).x
                DY = VettCoord(2).y - VettCoord(1).y
                fCAD.Azimut(DX, DY, Tetamem)
                ' The section runs along the horizontal distance from point 1 to point 2, with
                ' elevation as its vertical axis.
                DistPend = System.Math.Sqrt(DX * DX + DY * DY)

                Pend1.x = 100 * System.Math.Sin(AzInt1)
                Pend1.y = VettCoord(1).z + 100 * System.Math.Cos(AzInt1)
                Pend2.x = DistPend + 100 * System.Math.Sin(DP_Pi * 2 - AzInt2)
                Pend2.y = VettCoord(2).z + 100 * System.Math.Cos(DP_Pi * 2 - AzInt2)

                ' DX and DY are reused to receive the intersection: its distance along the section
                ' and its elevation.
                fCAD.intersection(0, VettCoord(1).z, Pend1.x, Pend1.y, DistPend, VettCoord(2).z, Pend2.x, Pend2.y, DX, DY)

                ' A result of (0, 0) is treated as no intersection.
                If DX = 0 And DY = 0 Then
                    MessageBox.Show(MsgLoader.GetMsg(1935), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                End If
                ' Projects the section distance back onto the plan bearing from point 1. The
                ' elevation comes from the intersection, not from either input point.
                P1Click.X = VettCoord(1).x + DX * System.Math.Sin(Tetamem)
                P1Click.y = VettCoord(1).y + DX * System.Math.Cos(Tetamem)
                P1Click.z = DY
                VarCmdS = 10
                VarCmdOpDef = ""
                LblIstruz.Text = MsgLoader.GetMsg(1917)

                AspettaStringa = True

                Exit Sub
            End If
        ElseIf VarCmdS = 10 Or VarCmdS = 11 Or VarCmdS = 12 Then
            MemorizzaPuntoCOGO(StriCmd)
        End If
    End Sub
    ''' <summary>
    ''' Handles steps 10 to 12 shared by the point-placing commands: name, description and code.
    ''' Step 12 adds a point at P1Click.
    ''' </summary>
    Private Sub MemorizzaPuntoCOGO(ByVal StriCmd As String)
        Dim ProgettoDoc As CubeDocument = getActiveDocument()
        ProgettoDoc.GetLayers()
        Dim CubePunti As CubePuntiTopo = ProgettoDoc.GetPuntiTopo()
        Dim I_Insert As Integer

        If VarCmdS = 10 Then
            ' A blank name or a name that NomePuntoValido rejects is ignored without a message, so
            ' the command stays at step 10.
            If StriCmd.Trim <> "" Then
                If NomePuntoValido(StriCmd) Then
                    If Not PuntoEsistente(StriCmd, 0, 0) Then
                        ' The name is stored upper-cased in LocalVarString(0) until step 12
                        ' creates the point.
                        LocalVarString(0) = StriCmd.ToUpper
                        VarCmdS = 11
                        If ListDescrizioni.Text.Trim = "" Then
                            LblIstruz.Text = MsgLoader.GetMsg(1897)
                            VarCmdOpDef = ""
                        Else
                            LblIstruz.Text = MsgLoader.GetMsg(1897) & " {" & ListDescrizioni.Text.Trim & "}"
                            ' VarCmdOpDef is set to the current list text, which is offered as the
                            ' default answer shown in braces.
                            VarCmdOpDef = ListDescrizioni.Text.Trim
                        End If

                        LblListDescr.Visible = True
                        ListDescrizioni.Visible = True
                        LblListCode.Visible = True
                        ListCodici.Visible = True

                        AspettaStringa = True

                        Exit Sub
                    Else
                        MessageBox.Show(MsgLoader.GetMsg(1898), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    End If
                End If
            End If
        ElseIf VarCmdS = 11 Then
            ' A blank description is replaced by a text from MsgLoader, and longer input is cut to
            ' 100 characters.
            If StriCmd.Trim = "" Then StriCmd = MsgLoader.GetMsg(2443)
            If StriCmd.Length > 100 Then
                StriCmd = StriCmd.Substring(0, 100)
            End If
            LocalVarString(1) = StriCmd
            VarCmdS = 12
            If ListCodici.Text.Trim = "" Then
                LblIstruz.Text = MsgLoader.GetMsg(1899)
                VarCmdOpDef = ""
            Else
                LblIstruz.Text = MsgLoader.GetMsg(1899) & " {" & ListCodici.Text.Trim & "}"
                VarCmdOpDef = ListCodici.Text.Trim
            End If

            LblListDescr.Visible = True
            ListDescrizioni.Visible = True
            LblListCode.Visible = True
            ListCodici.Visible = True

            AspettaStringa = True

            Exit Sub

        ElseIf VarCmdS = 12 Then
            ' A blank code becomes "NN"; longer input is likewise cut to 100 characters.
            If StriCmd.Trim = "" Then StriCmd = "NN"
            If StriCmd.Length > 100 Then
                StriCmd = StriCmd.Substring(0, 100)
            End If
            ' The undo record holds the count before adding, matching the record written by the
            ' staking command.
            I_Insert = CubePunti.GetCount()
            ReindirFileUndo()
            MemUndo.Write(System.Convert.ToInt16(30))
            MemUndo.Write(ThpFinCAD)
            MemUndo.Write(I_Insert)
            MemUndo.Close()

            ' The index passed to UpgradeBufferPuntoTopo is the count after adding.
            I_Insert = I_Insert + 1
            Dim NewPoint As CubeDoc.CubePuntoTopo = CubePunti.AddNewPoint
            ValoriDefaultPuntiTopo(NewPoint)
            NewPoint.Nome = LocalVarString(0)
            NewPoint.Tipo = 1
            NewPoint.Pos = P1Click
            NewPoint.Descrizione = LocalVarString(1)
            NewPoint.code = StriCmd
            NewPoint.Layer = LayerActive
            NewPoint.idLibretto = 0

            UpgradeBufferPuntoTopo(I_Insert)
            AggiornaAutoGestioneProgetto()
            ' Remembers the new point's name in the user settings.
            My.Settings.LastPtoMis = NewPoint.Nome
            VarCmdS = 1
            LblIstruz.Text = MsgLoader.GetMsg(1218) & " 1"

            Erase VettCoord
            NumVC = 0

            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Returns the plain average of vertices 1 to Num, not an area centroid. With Num = 0, the
    ''' division gives NaN for each coordinate.
    ''' </summary>
    Private Sub BaricPoliline(ByVal EntCad As Disegno, ByRef BaricX As Double, ByRef BaricY As Double, Optional ByRef BaricZ As Double = 0)
        Dim I_num As Integer
        BaricX = 0
        BaricY = 0
        BaricZ = 0
        For I_num = 1 To EntCad.Num
            BaricX = BaricX + EntCad.Vertex(I_num).x
            BaricY = BaricY + EntCad.Vertex(I_num).y
            BaricZ = BaricZ + EntCad.Vertex(I_num).z
        Next I_num
        BaricX = BaricX / EntCad.Num
        BaricY = BaricY / EntCad.Num
        BaricZ = BaricZ / EntCad.Num
    End Sub

    ''' <summary>
    ''' Returns the signed trapezoid-rule area of the closed polygon formed by vertices 1 to
    ''' NumVert. Clockwise order is positive: the unit square taken counter-clockwise gives −1. The
    ''' perimeter includes the closing edge, and BaricX/BaricY receive the vertex average.
    ''' </summary>
    Private Function AreaPoligono(ByVal NumVert As Integer, ByVal Vertex As CubeDoc.Types.co3d(), Optional ByRef Perimetro As Double = 0, Optional ByVal PaggX As Double = 0, Optional ByVal PaggY As Double = 0, Optional ByRef BaricX As Double = 0, Optional ByRef BaricY As Double = 0) As Double
        Dim J_num As Integer
        Dim I_num As Integer
        Dim Area As Double = 0
        Perimetro = 0
        ' With fewer than two vertices, the function returns early and leaves BaricX and BaricY
        ' untouched. With exactly two, the area is 0 and the perimeter is twice the segment
        ' length.
        If NumVert < 2 Then
            Area = 0
            Perimetro = 0
            Return Area
        End If
        ' An extra vertex is appended only if PaggX and PaggY are not both zero, so the origin can
        ' never be appended. ReDim Preserve builds a new array, so the caller's array is not
        ' resized.
        If PaggX <> 0 Or PaggY <> 0 Then
            NumVert = NumVert + 1
            ReDim Preserve Vertex(NumVert)
            Vertex(NumVert).x = PaggX
            Vertex(NumVert).y = PaggY
            Vertex(NumVert).z = 0
        End If
        BaricX = 0
        BaricY = 0
        For I_num = 1 To NumVert
            J_num = I_num + 1
            If I_num = NumVert Then J_num = 1
            ' The closing edge is formed by wrapping J_num back to vertex 1 on the last pass.
            Area = Area + ((Vertex(J_num).x - Vertex(I_num).x) * (Vertex(J_num).y + Vertex(I_num).y)) / 2
            Perimetro = Perimetro + System.Math.Sqrt(System.Math.Pow(Vertex(J_num).x - Vertex(I_num).x, 2) + System.Math.Pow(Vertex(J_num).y - Vertex(I_num).y, 2))

            BaricX = BaricX + Vertex(I_num).x
            BaricY = BaricY + Vertex(I_num).y
        Next I_num
        BaricX = BaricX / NumVert
        BaricY = BaricY / NumVert
        Return Area
    End Function
    ''' <summary>
    ''' Copies 2D vertices into a 1-based 3D array with z = 0, leaving index 0 unused, and delegates
    ''' to AreaPoligono with the same options.
    ''' </summary>
    Private Function AreaPoligono2D(ByVal NumVert As Integer, ByVal Vertex As CubeDoc.Types.co2d(), Optional ByRef Perimetro As Double = 0, Optional ByVal PaggX As Double = 0, Optional ByVal PaggY As Double = 0, Optional ByRef BaricX As Double = 0, Optional ByRef BaricY As Double = 0) As Double
        Dim VertexM(NumVert) As co3d

        For From_num As Short = 1 To NumVert
            VertexM(From_num).x = Vertex(From_num).x
            VertexM(From_num).y = Vertex(From_num).y
            VertexM(From_num).z = 0
        Next From_num
        Return AreaPoligono(NumVert, VertexM, Perimetro, PaggX, PaggY, BaricX, BaricY)
    End Function
    ''' <summary>
    ''' Sums the planar lengths of the open polyline from vertices 1 to NumVert. There is no closing
    ''' edge and z is ignored; fewer than two vertices give 0.
    ''' </summary>
    Private Function LunghezzaSpezzata(ByVal NumVert As Integer, ByVal Vertex As CubeDoc.Types.co3d()) As Double
        Dim PerimetroMem As Double = 0
        Dim I_num As Integer
        If NumVert < 2 Then
            Return 0
        End If
        For I_num = 1 To NumVert - 1
            PerimetroMem = PerimetroMem + System.Math.Sqrt(System.Math.Pow(Vertex(I_num + 1).x - Vertex(I_num).x, 2) + System.Math.Pow(Vertex(I_num + 1).y - Vertex(I_num).y, 2))
        Next I_num
        Return PerimetroMem
    End Function
    ''' <summary>
    ''' Returns the bounding rectangle of a 0-based point array, so ArrayPoint(0) must exist.
    ''' </summary>
    Friend Function RettangoloPoli(ByVal ArrayPoint As System.Drawing.PointF()) As Rectangle
        Dim I_num As Integer
        Dim XMin As Single
        Dim XMax As Single
        Dim YMin As Single
        Dim YMax As Single
        XMin = ArrayPoint(0).X
        XMax = ArrayPoint(0).X
        YMin = ArrayPoint(0).Y
        YMax = ArrayPoint(0).Y
        For I_num = 1 To ArrayPoint.GetUpperBound(0)
            If ArrayPoint(I_num).X < XMin Then XMin = ArrayPoint(I_num).X
            If ArrayPoint(I_num).X > XMax Then XMax = ArrayPoint(I_num).X
            If ArrayPoint(I_num).Y < YMin Then YMin = ArrayPoint(I_num).Y
            If ArrayPoint(I_num).Y > YMax Then YMax = ArrayPoint(I_num).Y
        Next I_num
        Dim RetX As Rectangle
        ' The Single values are converted to Integer fields by rounding. Example: x values 1.2 and
        ' 4.7 give X = 1 and Width = round(3.5) = 4.
        RetX.X = XMin
        RetX.Y = YMin
        RetX.Width = XMax - XMin
        RetX.Height = YMax - YMin
        ' A zero width or height is raised to 1, so a single point or a straight horizontal or
        ' vertical run still gives a non-empty rectangle.
        If RetX.Width = 0 Then RetX.Width = 1
        If RetX.Height = 0 Then RetX.Height = 1
        Return RetX
    End Function

End Class

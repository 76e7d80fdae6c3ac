' Runs interactive measuring commands (face volume, polygon area, distance, angle, coordinate
' readout) and two drawing commands on the plan entities: one fills the strip between two
' polylines with alternating long and short lines, and the other places single points. Each
' command routine is called once per user input string. It advances through steps kept in the
' shared VarCmdS counter, and after each step it updates the LblIstruz prompt and the default
' answer VarCmdOpDef. Clicked points come from EstraiCoordinate and are carried between calls in
' P1Click, P2Click and VettCoord. Measurements end in a message box and a return to step 1. The
' drawing commands write an undo record through MemUndo before adding entities with
' AddNewEntityOfType, and DisegnaBarbetta relies on DeterminaVersoScarpata and
' ModificaLineaScarpata.
#Region "Option and Imports"

Option Strict Off
Option Explicit On

Imports CubeDoc
Imports CubeDoc.CubeGeomUtils

#End Region

Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm
#Region "Dichiarazioni"

#End Region

#Region "Funzioni Nascoste"

    ''' <summary>
    ''' Signed plan area of a three-vertex entity, computed with the trapezoid form of the shoelace
    ''' formula on x and y only; z is ignored here.
    ''' </summary>
    Private Function AreaFalda(ByVal EntCAD As Types.Disegno) As Double

        Dim i As Short
        Dim MySuperficie As Double

        MySuperficie = 0
        ' k is the next vertex with wrap-around 3→1. For (0,0),(1,0),(0,1) the three terms are 0,
        ' -0.5 and 0, so a counter-clockwise triangle gives -0.5; the sign follows vertex order
        ' and is not removed.
        For i = 1 To 3
            Dim k As Short
            k = (i + 1)
            If k = 4 Then k = 1
            MySuperficie += (EntCAD.Vertex(k).y + EntCAD.Vertex(i).y) * (EntCAD.Vertex(k).x - EntCAD.Vertex(i).x) / 2
        Next
        AreaFalda = MySuperficie

    End Function

    ''' <summary>
    ''' Three-step command that sums the plan areas of selected type-9 entities and their volume
    ''' above or below a reference elevation, then reports both together with the elevation.
    ''' </summary>
    Private Sub MisuraVolume(ByVal StriCmd As String, ByVal entGrafiche As CubeEntDisPianta)

        Dim i As Integer
        Dim PuntoRif As Types.co3d
        Dim methodBy As Short
        Dim dimPoly As Integer
        Dim SupTot, VolTot As Double
        Dim MyValNum As String
        Dim varElev As Double

        ' Step 1 hands selection to SelezionaSoloCAD, restricted to entity type 9.
        If VarCmdS = 1 Then

            SelezionaSoloCAD(StriCmd, entGrafiche, 9)

        ElseIf VarCmdS = 2 And (StriCmd = MsgLoader.GetMsg(601)) Then 'selezione falde

            ' With nothing selected the command warns and steps back to step 1 so the user can
            ' select again.
            If Not SelezioneAttiva(1) Then
                MessageBox.Show(MsgLoader.GetMsg(1672), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                VarCmdS -= 1
                Exit Sub
            End If
            LblIstruz.Text = MsgLoader.GetMsg(1673)
            VarCmdS = 3
            VarCmdOpDef = "0"

        ElseIf VarCmdS = 3 Then
            ' The reference elevation is read back in varElev, EstraiCoordinate's fourth argument;
            ' the default answer set just before is "0".
            If Not EstraiCoordinate(StriCmd, PuntoRif, methodBy, varElev, "") Then Exit Sub
            dimPoly = entGrafiche.GetCount()
            SupTot = 0
            VolTot = 0
            For i = 1 To dimPoly
                Dim DisCAD As Types.Disegno
                DisCAD = entGrafiche.EntDisPiantaByIndex(i)
                If DisCAD.Sel And DisCAD.Tipo = 9 Then
                    SupTot += AreaFalda(DisCAD)
                    ' Each face adds its area times the mean z of its three vertices minus
                    ' varElev; area 10 with z 4, 5, 6 and varElev 2 adds 10 × (5 − 2) = 30. Faces
                    ' below varElev add negative volume.
                    VolTot += AreaFalda(DisCAD) * ((DisCAD.Vertex(1).z + DisCAD.Vertex(2).z + DisCAD.Vertex(3).z) / 3 - varElev)
                End If
                DisCAD.Sel = False
            Next

            MyValNum = MsgLoader.GetMsg(1674) + " " + MyOutFormat(SupTot, dec_mis, 0)
            MyValNum = MyValNum & vbCrLf & MsgLoader.GetMsg(1675) + " " & MyOutFormat(varElev, dec_mis, 0)
            MyValNum = MyValNum & vbCrLf & MsgLoader.GetMsg(1676) + " " + MyOutFormat(VolTot, dec_mis, 0)

            MessageBox.Show(MyValNum, MsgLoader.GetMsg(347), MessageBoxButtons.OK, MessageBoxIcon.Information)
            LblIstruz.Text = MyValNum
            LblIstruz.Text = MsgLoader.GetMsg(1223) '"selezionare le facce del volume"
            VarCmdS = 1
            ' Restores the default answer to the text that step 2 compares StriCmd against, so
            ' accepting the default confirms the next selection.
            VarCmdOpDef = MsgLoader.GetMsg(601)
            RigeneraGrafica(False)

        End If

    End Sub

    ''' <summary>
    ''' Collects polygon vertices one per call and, on the close option (message 825), shows the
    ''' polygon's absolute area and the Distanza value that AreaPoligono returns.
    ''' </summary>
    Private Sub MisuraArea(ByVal StriCmd As String)

        Dim Coord As Types.co3d
        Dim tipoCoord As Short
        Dim MyStriR As String = ""
        Dim Distanza As Double

        If VarCmdS = 1 Then ' inserimento punto
            If (EstraiCoordinate(StriCmd, Coord, tipoCoord, 0, "")) Then
                P1Click = Coord
                NumVC = 1
                ' VettCoord is 1-based and grows by one with ReDim Preserve for each point; index
                ' 0 is never filled.
                ReDim Preserve VettCoord(NumVC)
                VettCoord(NumVC) = Coord
                VarCmdS = 2
                LblIstruz.Text = MsgLoader.GetMsg(1073)
                VarCmdOpDef = MsgLoader.GetMsg(825) 'chiude
            End If
        ElseIf VarCmdS = 2 Then ' inserimento segmento
            ' Closing is refused until at least three vertices exist, because fewer cannot enclose
            ' an area.
            If (StriCmd = MsgLoader.GetMsg(825) And NumVC <= 2) Then
                MsgBox(MsgLoader.GetMsg(1061), MsgBoxStyle.Exclamation, MsgLoader.GetMsg(458))
                Exit Sub
            End If

            If (StriCmd = MsgLoader.GetMsg(825)) Then
                ' Math.Abs makes the reported area independent of whether the vertices were
                ' clicked clockwise or counter-clockwise.
                MyStriR = MsgLoader.GetMsg(342) & ": " & MyOutFormat(Math.Abs(AreaPoligono(NumVC, VettCoord, Distanza, 0, 0, 0, 0)), dec_mis, 0)
                MyStriR = MyStriR + vbCrLf + MsgLoader.GetMsg(639) & " " & MyOutFormat(Distanza, dec_mis, 0)
                MessageBox.Show(MyStriR, MsgLoader.GetMsg(1551), MessageBoxButtons.OK, MessageBoxIcon.Information)
                LblIstruz.Visible = False
                LblIstruz.Text = MyStriR
                LblIstruz.Text = MsgLoader.GetMsg(1221) 'puntoinizioarea
                VarCmdS = 1
                VarCmdOpDef = ""
                ' Resetting NumVC and VarCmdS starts a fresh polygon, and the next accepted point
                ' overwrites VettCoord from index 1.
                NumVC = 0
                LblIstruz.Visible = True
            End If
            If (EstraiCoordinate(StriCmd, Coord, tipoCoord, 0, "")) Then
                ' ControlloDirezione is applied only when EstraiCoordinate reports tipoCoord 0,
                ' using the previous vertex in P1Click as the origin.
                If tipoCoord = 0 Then ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, Coord.x, Coord.y, Coord.z, 0)
                NumVC += 1
                P1Click = Coord
                ReDim Preserve VettCoord(NumVC)
                VettCoord(NumVC) = Coord

            End If
        End If
    End Sub
    ''' <summary>
    ''' Two-step command that reports spatial, horizontal and per-axis differences between two
    ''' points, plus their azimuth and vertical angle.
    ''' </summary>
    Private Sub MisuraDistanza(ByVal StriCmd As String)

        Dim Coord As Types.co3d
        Dim tipoCoord As Short
        Dim MyStriR As String = ""
        Dim dx, dy, dz As Double

        If VarCmdS = 1 Then ' inserimento punto
            If (EstraiCoordinate(StriCmd, Coord, tipoCoord, 0, "")) Then
                P1Click = Coord
                VarCmdS = 2
                LblIstruz.Text = MsgLoader.GetMsg(834)
                VarCmdOpDef = ""
            End If
        ElseIf VarCmdS = 2 Then ' inserimento secondo punto
            If (EstraiCoordinate(StriCmd, Coord, tipoCoord, 0, "")) Then
                P2Click = Coord
                dx = P2Click.x - P1Click.x
                dy = P2Click.y - P1Click.y
                dz = P2Click.z - P1Click.z
                If Math.Abs(dx) < Teta And Math.Abs(dy) <= Teta Then
                    MessageBox.Show(MsgLoader.GetMsg(1438), MsgLoader.GetMsg(1529), MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If

                Dim Angolo As Double
                fCAD.Azimut(dx, dy, Angolo)
                ' With dx = 3, dy = 4 and dz = 12, the spatial distance is 13 and the horizontal
                ' distance is 5.
                MyStriR = MsgLoader.GetMsg(1552) & " " & MyOutFormat(Math.Sqrt(dx * dx + dy * dy + dz * dz), dec_mis, 0)
                MyStriR = MyStriR & vbCrLf & MsgLoader.GetMsg(1553) & " " & MyOutFormat(Math.Sqrt(dx * dx + dy * dy), dec_mis, 0)
                MyStriR = MyStriR & vbCrLf & MsgLoader.GetMsg(14015) & " " & MyOutFormat(dx, dec_mis, 0)
                MyStriR = MyStriR & vbCrLf & MsgLoader.GetMsg(14014) & " " & MyOutFormat(dy, dec_mis, 0)
                MyStriR = MyStriR & vbCrLf & MsgLoader.GetMsg(14058) & " " & MyOutFormat(dz, dec_mis, 0)
                MyStriR = MyStriR & vbCrLf & MsgLoader.GetMsg(1555) & " " & MyOutFormat(RadToUAng(Angolo), dec_ang, 0)
                ' The vertical angle is atan(dz / horizontal) + π/2, so a level line gives π/2 and
                ' dz equal to the horizontal distance gives 3π/4, both converted by RadToUAng.
                MyStriR = MyStriR & vbCrLf & MsgLoader.GetMsg(1556) & " " & MyOutFormat(RadToUAng(Math.Atan(dz / Math.Sqrt(dx * dx + dy * dy)) + Math.PI / 2), dec_ang, 0)
                MessageBox.Show(MyStriR, MsgLoader.GetMsg(1554), MessageBoxButtons.OK, MessageBoxIcon.Information)
                LblIstruz.Visible = False
                LblIstruz.Text = MyStriR
                VarCmdS = 1
                LblIstruz.Text = MsgLoader.GetMsg(435) 'SELEZIONARE PRIMO ELEMENTO O INSERIRE PRIMO PUNTO
                LblIstruz.Visible = True

            End If
        End If

    End Sub

    ''' <summary>
    ''' Three-step command: the first point, then the vertex of the angle, then the second point. It
    ''' reports the angle swept from the first ray to the second and its complement to a full turn.
    ''' </summary>
    Private Sub MisuraAngolo(ByVal StriCmd As String)

        Dim Coord As Types.co3d
        Dim tipoCoord As Short
        Dim MyStriR As String = ""
        Dim dx, dy, Angolo1, Angolo2, AngTot As Double

        If VarCmdS = 1 Then

            If (EstraiCoordinate(StriCmd, Coord, tipoCoord, 0, "")) Then
                P1Click = Coord
                VarCmdS = 2
                LblIstruz.Text = MsgLoader.GetMsg(835) 'inserire il punto centrale dell'angolo
                VarCmdOpDef = ""
            End If

        ElseIf VarCmdS = 2 Then

            ' The vertex is kept in P2Click only if it does not coincide in plan with the first
            ' point, since otherwise the first ray would have no direction.
            If (EstraiCoordinate(StriCmd, Coord, tipoCoord, 0, "")) Then
                P2Click = Coord
                dx = P1Click.x - P2Click.x
                dy = P1Click.y - P2Click.y
                If Math.Abs(dx) < Teta And Math.Abs(dy) <= Teta Then
                    MessageBox.Show(MsgLoader.GetMsg(1438), MsgLoader.GetMsg(1437), MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If

                VarCmdS = 3
                LblIstruz.Text = MsgLoader.GetMsg(1436)
                VarCmdOpDef = ""
            End If

        ElseIf VarCmdS = 3 Then

            If (EstraiCoordinate(StriCmd, Coord, tipoCoord, 0, "")) Then

                ' The first ray's azimuth is recomputed here because dx and dy from step 2 do not
                ' survive between calls.
                dx = P1Click.x - P2Click.x
                dy = P1Click.y - P2Click.y
                fCAD.Azimut(dx, dy, Angolo1)

                dx = Coord.x - P2Click.x
                dy = Coord.y - P2Click.y
                If Math.Abs(dx) < Teta And Math.Abs(dy) <= Teta Then
                    MessageBox.Show(MsgLoader.GetMsg(1438), MsgLoader.GetMsg(1437), MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If

                fCAD.Azimut(dx, dy, Angolo2)

                ' A negative difference is wrapped into 0..2π; Angolo1 = 5.5 and Angolo2 = 0.5
                ' give -5.0, reported as 2π − 5.0 ≈ 1.283 rad.
                AngTot = Angolo2 - Angolo1
                If AngTot < 0 Then AngTot = Math.PI * 2 + AngTot
                MyStriR = MsgLoader.GetMsg(1439) + " " + MyOutFormat(RadToUAng(AngTot), dec_ang, 0)
                ' The second value is the other side of the full turn, so the two reported angles
                ' always add up to 2π.
                MyStriR = MyStriR & vbCrLf & MsgLoader.GetMsg(1440) + " " + MyOutFormat(RadToUAng(Math.PI * 2 - AngTot), dec_ang, 0)
                MessageBox.Show(MyStriR, MsgLoader.GetMsg(1437), MessageBoxButtons.OK, MessageBoxIcon.Information)
                LblIstruz.Visible = False
                LblIstruz.Text = MyStriR
                VarCmdS = 1
                LblIstruz.Text = MsgLoader.GetMsg(1220) 'selezionare primo elemento o inserire primo punto della misura
                LblIstruz.Visible = True

            End If
        End If

    End Sub
    ''' <summary>
    ''' Single-step command that shows the coordinates of one entered point and stays on step 1 for
    ''' the next one.
    ''' </summary>
    Private Sub LeggiCoordinate(ByVal StriCmd As String)

        Dim Coord As Types.co3d
        Dim tipoCoord As Short
        If VarCmdS = 1 Then

            If (EstraiCoordinate(StriCmd, Coord, tipoCoord, 0, "")) Then

                Dim MyStriR As String = MsgLoader.GetMsg(1435)

                ' SistCat only changes which three captions label x, y and z; the values and
                ' dec_coord precision are the same in both branches.
                If Not SistCat Then
                    MyStriR = MyStriR + vbCrLf + MsgLoader.GetMsg(1884) + " " + MyOutFormat(Coord.x, dec_coord, 0)
                    MyStriR = MyStriR + vbCrLf + MsgLoader.GetMsg(1885) + " " + MyOutFormat(Coord.y, dec_coord, 0)
                    MyStriR = MyStriR + vbCrLf + MsgLoader.GetMsg(1886) + " " + MyOutFormat(Coord.z, dec_coord, 0)
                Else
                    MyStriR = MyStriR + vbCrLf + MsgLoader.GetMsg(10339) + "= " + MyOutFormat(Coord.x, dec_coord, 0)
                    MyStriR = MyStriR + vbCrLf + MsgLoader.GetMsg(10338) + "= " + MyOutFormat(Coord.y, dec_coord, 0)
                    MyStriR = MyStriR + vbCrLf + MsgLoader.GetMsg(10340) + "= " + MyOutFormat(Coord.z, dec_coord, 0)
                End If

                MessageBox.Show(MyStriR, MsgLoader.GetMsg(1434), MessageBoxButtons.OK, MessageBoxIcon.Information)
                LblIstruz.Visible = False
                LblIstruz.Text = MyStriR
                VarCmdS = 1
                LblIstruz.Text = MsgLoader.GetMsg(1218) 'selezionare primo elemento o inserire primo punto della misura
                LblIstruz.Visible = True
            End If
        End If
    End Sub

#End Region

#Region "Funzioni Nascoste di Creazione Entità Punto e Barbetta"

    ''' <summary>
    ''' Three-step command: pick a first type-8 entity, pick a different second one, then give a
    ''' spacing. Stations are placed along every edge of the first entity at that spacing, and from
    ''' each station a line is drawn across to the nearest crossing with the second entity,
    ''' alternating full-length and half-length lines.
    ''' </summary>
    Private Sub DisegnaBarbetta(ByVal StriCmd As String, ByVal entGrafiche As CubeEntDisPianta)

        Dim coord1 As Types.co3d
        Dim P1, P2 As Types.co2d
        Dim tipoCoord As Short
        Dim PoliNum As Integer
        Dim PoliSel1, PoliSel2 As Integer
        Dim deltax, deltay, angolo As Double
        Dim i, TotEnt As Integer
        Dim FirstIst As Boolean
        Dim IdSess As Short
        Dim VettInt(0) As Types.co2d
        Dim NumVI As Short
        Dim PuntQuota As Types.co2d
        Dim VersoSca As Short
        Dim Dist1 As Single
        Dim lenCat, d As Double

        If VarCmdS = 1 Then

            ' SELEZIONE PRIMO POLIGONO
            If (SelezionaSingolaEntCAD(entGrafiche, StriCmd, tipoCoord, PoliSel1, PoliSel2, coord1)) Then

                P1Click = coord1
                ' PoliSel1 of 0 means no entity was hit, so the command silently waits on step 1.
                If PoliSel1 > 0 Then

                    Dim DisEnt As Types.Disegno = entGrafiche.EntDisPiantaByIndex(PoliSel1)

                    ' Any entity not of type 8 is refused, because the later steps walk its Vertex
                    ' array as a polyline with Num points.
                    If DisEnt.Tipo <> 8 Then
                        MessageBox.Show(MsgLoader.GetMsg(1677) & "!", MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Exit Sub
                    End If

                    LocalVarInteger(0) = PoliSel1
                    DisEnt.Sel = True
                    EvidenziaSelezione()
                    VarCmdS = 2
                    LblIstruz.Text = MsgLoader.GetMsg(1678)
                    VarCmdOpDef = ""
                End If

            End If

        ElseIf VarCmdS = 2 Then ' SECONDO POLIGONO
            If (SelezionaSingolaEntCAD(entGrafiche, StriCmd, tipoCoord, PoliSel1, PoliSel2, coord1)) Then
                If PoliSel1 > 0 Then

                    Dim DisEnt As Types.Disegno = entGrafiche.EntDisPiantaByIndex(PoliSel1)


                    If DisEnt.Tipo <> 8 Then
                        MessageBox.Show(MsgLoader.GetMsg(1677) & "!", MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Exit Sub
                    End If

                    ' Picking the first entity again is refused, since the lines must run between
                    ' two distinct entities.
                    If LocalVarInteger(0) = PoliSel1 Then
                        MessageBox.Show(MsgLoader.GetMsg(1679), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Exit Sub
                    End If
                    LocalVarInteger(1) = PoliSel1
                    DisEnt.Sel = True
                    EvidenziaSelezione()
                    VarCmdS = 3
                    LblIstruz.Text = MsgLoader.GetMsg(1680)
                    ' "0.5" becomes the default spacing offered for step 3.
                    VarCmdOpDef = "0.5"
                End If
            End If
        ElseIf VarCmdS = 3 Then
            Dim distVal As Double
            EstraiCoordinate(StriCmd, coord1, tipoCoord, distVal, "")
            If distVal > 0 Then

                ' Individuazione Versi delle linee di spot height
                DeterminaVersoScarpata(entGrafiche, LocalVarInteger(0), LocalVarInteger(1), VersoSca)

                ' All lines of this run share the block number from fCAD.FreeBlock;
                ' ModificaLineaScarpata uses it to find the lines it may trim against.
                IdSess = fCAD.FreeBlock(1, 1)
                FirstIst = False

                ' scrittura puntipoligonali nel file degli undo
                TotEnt = entGrafiche.GetCount()
                ' The undo record stores the entity count before any line is added, so undo can
                ' drop everything created after it.
                ReindirFileUndo()
                MemUndo.Write(CShort(1))
                MemUndo.Write(ThpFinCAD)
                MemUndo.Write(TotEnt)
                MemUndo.Close()

                Dim DisCAD1, DisCAD2 As Types.Disegno
                ' creazione linee
                DisCAD1 = entGrafiche.EntDisPiantaByIndex(LocalVarInteger(0))
                DisCAD2 = entGrafiche.EntDisPiantaByIndex(LocalVarInteger(1))
                ' Each edge from vertex PoliNum to PoliNum+1 is walked separately, using its
                ' azimuth and plan length.
                For PoliNum = 1 To DisCAD1.Num - 1
                    deltax = DisCAD1.Vertex(PoliNum + 1).x - DisCAD1.Vertex(PoliNum).x
                    deltay = DisCAD1.Vertex(PoliNum + 1).y - DisCAD1.Vertex(PoliNum).y
                    fCAD.Azimut(deltax, deltay, angolo)
                    lenCat = Math.Sqrt(deltax * deltax + deltay * deltay)


                    ' Stations run from the edge start in distVal steps up to the edge length; a
                    ' 2.0 edge with spacing 0.5 gives stations at 0, 0.5, 1, 1.5 and 2.
                    For d = 0 To lenCat Step distVal
                        P2.x = DisCAD1.Vertex(PoliNum).x + d * Math.Sin(angolo)
                        P2.y = DisCAD1.Vertex(PoliNum).y + d * Math.Cos(angolo)
                        ' The ray is 1000 units long and turned ±π/2 from the edge, with VersoSca
                        ' choosing the side, so it can reach the second entity only if that entity
                        ' lies within 1000 units.
                        P1.x = P2.x + 1000 * Math.Sin(angolo + Math.PI / 2 * VersoSca)
                        P1.y = P2.y + 1000 * Math.Cos(angolo + Math.PI / 2 * VersoSca)
                        NumVI = 0
                        '    Vedo se RETTA1 interseca DisCAD2
                        For i = 1 To DisCAD2.Num - 1
                            If fCAD.real_intersection(DisCAD2.Vertex(i).x, DisCAD2.Vertex(i).y, DisCAD2.Vertex(i + 1).x, DisCAD2.Vertex(i + 1).y, P2.x, P2.y, P1.x, P1.y, PuntQuota.x, PuntQuota.y) Then
                                NumVI += 1
                                ReDim Preserve VettInt(NumVI)
                                VettInt(NumVI) = PuntQuota
                            End If
                        Next i

                        ' When the ray crosses several edges of the second entity, the crossing
                        ' nearest the station wins.
                        If NumVI = 1 Then
                            PuntQuota = VettInt(1)
                        ElseIf NumVI > 1 Then
                            deltax = P2.x - VettInt(1).x
                            deltay = P2.y - VettInt(1).y
                            PuntQuota = VettInt(1)
                            Dist1 = Math.Sqrt(deltax * deltax + deltay * deltay)
                            For i = 2 To NumVI
                                deltax = P2.x - VettInt(i).x
                                deltay = P2.y - VettInt(i).y
                                If Math.Sqrt(deltax * deltax + deltay * deltay) < Dist1 Then
                                    Dist1 = Math.Sqrt(deltax * deltax + deltay * deltay)
                                    PuntQuota = VettInt(i)
                                End If
                            Next i
                        End If

                        ' Stations whose ray misses the second entity produce no line and do not
                        ' flip the long/short alternation.
                        If NumVI <> 0 Then

                            TotEnt += 1
                            Dim DisCAD As Types.Disegno = entGrafiche.AddNewEntityOfType(TipoEntCAD.Linea)
                            DisCAD.Vertex = New Types.co3d(2) {}
                            DisCAD.Vertex(1).x = P2.x
                            DisCAD.Vertex(1).y = P2.y
                            ' FirstIst alternates full-length and half-length (to the midpoint)
                            ' lines. It is not reset per edge, so the pattern continues across
                            ' edge boundaries.
                            If Not FirstIst Then
                                DisCAD.Vertex(2).x = PuntQuota.x
                                DisCAD.Vertex(2).y = PuntQuota.y
                                FirstIst = True
                            Else
                                DisCAD.Vertex(2).x = (P2.x + PuntQuota.x) / 2
                                DisCAD.Vertex(2).y = (P2.y + PuntQuota.y) / 2
                                FirstIst = False
                            End If
                            DisCAD.Colore = ImpostDis(1)
                            DisCAD.TipoLin = ImpostDis(2)
                            DisCAD.Spessore = ImpostDis(3)
                            DisCAD.Layer = LayerActive
                            DisCAD.Num = 2
                            DisCAD.NumBlocco = IdSess


                            ' TotEnt was advanced in step with AddNewEntityOfType so it can be
                            ' passed here as the index of the line just added.
                            ModificaLineaScarpata(entGrafiche, TotEnt, IdSess)

                        End If
                    Next d
                Next PoliNum
                DisCAD1.Sel = False
                DisCAD2.Sel = False
                RigeneraGrafica(False)
                ' Both selections are cleared and the graphics regenerated before the command
                ' returns to step 1 for a new pair.
                VarCmdS = 1
                LblIstruz.Text = MsgLoader.GetMsg(1681)
            Else
                MessageBox.Show(MsgLoader.GetMsg(1682), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If

        End If
    End Sub


    ''' <summary>
    ''' Trims the line at index IdLin so that it ends where it first crosses an earlier line of the
    ''' same block, and moves the crossed line's end point onto the same crossing so the two meet
    ''' there.
    ''' </summary>
    Private Sub ModificaLineaScarpata(ByVal entGrafiche As CubeEntDisPianta, ByVal IdLin As Integer, ByVal blk As Short)


        Dim i, i_obj As Integer
        Dim NumInt As Short
        Dim VettInt(0) As Types.co2d
        Dim VettLin(0) As Integer
        Dim dist, minDist, PuntoX, PuntoY As Double

        Dim DisCAD, DisLinea As Types.Disegno

        DisLinea = entGrafiche.EntDisPiantaByIndex(IdLin)


        ' Only entities before IdLin are scanned, and only those whose NumBlocco equals blk; each
        ' is treated as a two-vertex segment.
        For i = 1 To IdLin - 1
            DisCAD = entGrafiche.EntDisPiantaByIndex(i)
            If DisCAD.NumBlocco = blk Then
                If fCAD.real_intersection(DisCAD.Vertex(1).x, DisCAD.Vertex(1).y, DisCAD.Vertex(2).x, DisCAD.Vertex(2).y, DisLinea.Vertex(1).x, DisLinea.Vertex(1).y, DisLinea.Vertex(2).x, DisLinea.Vertex(2).y, PuntoX, PuntoY) Then
                    NumInt = NumInt + 1
                    ReDim Preserve VettInt(NumInt)
                    ReDim Preserve VettLin(NumInt)
                    VettInt(NumInt).x = PuntoX
                    VettInt(NumInt).y = PuntoY
                    VettLin(NumInt) = i
                End If
            End If
        Next i

        If NumInt <= 0 Then Exit Sub

        ' With one crossing, both the new line's end and the crossed line's end are moved to it.
        If NumInt = 1 Then
            DisLinea.Vertex(2).x = VettInt(1).x
            DisLinea.Vertex(2).y = VettInt(1).y
            Dim DisPol2 As Types.Disegno = entGrafiche.EntDisPiantaByIndex(VettLin(1))
            DisPol2.Vertex(2).x = VettInt(1).x
            DisPol2.Vertex(2).y = VettInt(1).y
            Exit Sub
        End If

        ' With several crossings, the one nearest the new line's start (Vertex 1) is used;
        ' crossings 3 and 1 units away pick the one at 1.
        If NumInt > 1 Then
            minDist = Math.Sqrt((DisLinea.Vertex(1).x - VettInt(1).x) ^ 2 + (DisLinea.Vertex(1).y - VettInt(1).y) ^ 2)
            PuntoX = VettInt(1).x
            PuntoY = VettInt(1).y
            i_obj = VettLin(1)
            For i = 2 To NumInt
                dist = Math.Sqrt((DisLinea.Vertex(1).x - VettInt(i).x) ^ 2 + (DisLinea.Vertex(1).y - VettInt(i).y) ^ 2)
                If dist < minDist Then
                    minDist = Math.Sqrt((DisLinea.Vertex(1).x - VettInt(i).x) ^ 2 + (DisLinea.Vertex(1).y - VettInt(i).y) ^ 2)
                    PuntoX = VettInt(i).x
                    PuntoY = VettInt(i).y
                    i_obj = VettLin(i)
                End If
            Next i
            DisLinea.Vertex(2).x = PuntoX
            DisLinea.Vertex(2).y = PuntoY
            Dim DisPol2 As Types.Disegno = entGrafiche.EntDisPiantaByIndex(i_obj)
            DisPol2.Vertex(2).x = PuntoX
            DisPol2.Vertex(2).y = PuntoY

        End If

    End Sub
    ''' <summary>
    ''' Chooses the side (Verso = 1 or −1) toward which DisegnaBarbetta casts its rays. It joins
    ''' both polylines into one outline and tests a probe point just beside the first polyline's
    ''' start.
    ''' </summary>
    Private Sub DeterminaVersoScarpata(ByVal entGrafiche As CubeEntDisPianta, ByVal idPoli1 As Integer, ByVal idPoli2 As Integer, ByRef Verso As Short)

        Dim i, totNum As Integer
        Dim Vert() As Types.co2d
        Dim deltax, deltay, Angolo, dist1, dist2 As Double
        Dim P2 As Types.co2d

        Dim DisPoli1, DisPoli2 As Types.Disegno

        DisPoli1 = entGrafiche.EntDisPiantaByIndex(idPoli1)

        DisPoli2 = entGrafiche.EntDisPiantaByIndex(idPoli2)

        totNum = DisPoli1.Num + DisPoli2.Num

        ReDim Vert(totNum)

        For i = 1 To DisPoli1.Num
            Vert(i).x = DisPoli1.Vertex(i).x
            Vert(i).y = DisPoli1.Vertex(i).y
        Next

        deltax = Vert(DisPoli1.Num).x - DisPoli2.Vertex(1).x
        deltay = Vert(DisPoli1.Num).y - DisPoli2.Vertex(1).y
        dist1 = Math.Sqrt(deltax * deltax + deltay * deltay)

        deltax = Vert(DisPoli1.Num).x - DisPoli2.Vertex(DisPoli2.Num).x
        deltay = Vert(DisPoli1.Num).y - DisPoli2.Vertex(DisPoli2.Num).y
        dist2 = Math.Sqrt(deltax * deltax + deltay * deltay)

        ' The second polyline is appended starting from whichever of its ends lies nearer the
        ' first polyline's last vertex, so the outline does not cross itself. With 3 and 4
        ' vertices (totNum 7), the reversed branch maps i = 4 to Vertex(4) and i = 7 to Vertex(1).
        If dist1 <= dist2 Then
            For i = DisPoli1.Num + 1 To totNum
                Vert(i).x = DisPoli2.Vertex(i - DisPoli1.Num).x
                Vert(i).y = DisPoli2.Vertex(i - DisPoli1.Num).y
            Next
        Else
            For i = DisPoli1.Num + 1 To totNum
                Vert(i).x = DisPoli2.Vertex(totNum - i + 1).x
                Vert(i).y = DisPoli2.Vertex(totNum - i + 1).y
            Next
        End If


        deltax = DisPoli1.Vertex(2).x - DisPoli1.Vertex(1).x
        deltay = DisPoli1.Vertex(2).y - DisPoli1.Vertex(1).y

        fCAD.Azimut(deltax, deltay, Angolo)

        Verso = 1
        ' The probe lies Teta × 10 from the first vertex, turned by a fixed positive offset from
        ' the first edge's azimuth.
        P2.x = DisPoli1.Vertex(1).x + Teta * 10 * Math.Sin(Angolo + 0.17453292519943295 * Verso)
        P2.y = DisPoli1.Vertex(1).y + Teta * 10 * Math.Cos(Angolo + 0.17453292519943295 * Verso)

        ' When PtoInside returns 4 the rays are cast toward the probe's side; any other result
        ' flips them to the opposite side.
        If PtoInside(Vert, totNum, P2.x, P2.y, Teta) = 4 Then
            Verso = 1
        Else
            Verso = -1
        End If

    End Sub
    ''' <summary>
    ''' Places one point entity at each entered coordinate, using the current layer and the drawing
    ''' settings ImpostDis(1..3), and stays on step 1 so points can be placed repeatedly.
    ''' </summary>
    Private Sub DisegnaPunto(ByVal StriCmd As String, ByVal entGrafiche As CubeEntDisPianta)

        Dim coord1 As Types.co3d
        Dim tipoCoord As Short
        Dim TotEnt As Integer

        If VarCmdS = 1 Then
            If (EstraiCoordinate(StriCmd, coord1, tipoCoord, 0, "")) Then
                P1Click = coord1
                ' scrittura in undo
                TotEnt = entGrafiche.GetCount()
                ' As in DisegnaBarbetta, the undo record stores the entity count before the point
                ' is added.
                ReindirFileUndo()
                MemUndo.Write(CShort(1))
                MemUndo.Write(ThpFinCAD)
                MemUndo.Write(TotEnt)
                MemUndo.Close()

                TotEnt += 1
                Dim DisCAD As Types.Disegno = entGrafiche.AddNewEntityOfType(TipoEntCAD.Punto)
                DisCAD.Num = 1
                DisCAD.Layer = LayerActive
                DisCAD.Colore = ImpostDis(1)
                DisCAD.TipoLin = ImpostDis(2)
                DisCAD.Spessore = ImpostDis(3)
                DisCAD.Vertex = New Types.co3d(1) {}
                DisCAD.Vertex(1) = P1Click

                ' UpgradeBuffer receives the count after the addition, which matches the new
                ' point's index.
                UpgradeBuffer(TotEnt)
            End If
        End If
    End Sub

#End Region

End Class

' Form-level command handlers, each called again and again with the user's latest input string
' while the shared counter VarCmdS tracks which step of the command is active. Each step reads
' input, updates VarCmdS, sets the prompt in LblIstruz and sets the default answer in VarCmdOpDef.
' The COGO handlers collect picked or typed points into VettCoord, starting at index 1, and
' compute a derived point in P1Click. They then move to step 10 with AspettaStringa set, so later
' inputs go to MemorizzaPuntoCOGO. The other handlers move a point using nearby text, rename
' points one after another with an undo record, create characteristic points from dialog options,
' and open the modal symbol, line-type and hatch editors.
Imports CubeDoc
Imports CubeDoc.Types
Imports System.Data.SQLite

Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm

#Region "Variabili private"
#End Region

#Region "Proprietà Pubbliche"

#End Region

#Region "Metodi pubblici"

#End Region

#Region "Metodi privati"
    ''' <summary>
    ''' Step 1 passes input to SelezioneGenerale. Step 2 acts only when the input equals message
    ''' 601, the same string this method later sets as the default answer.
    ''' </summary>
    Private Sub PropPuntoDaTestoVicino(ByVal StriCmd As String)
        Dim txtVicino As CubeDoc.Types.TextEntity
        Dim Pto As PtiTopo
        If VarCmdS = 1 Then
            SelezioneGenerale(StriCmd)
        ElseIf VarCmdS = 2 And StriCmd = MsgLoader.GetMsg(601) Then
            ' With no active selection of kind 3, the user is warned and VarCmdS is stepped back
            ' to 1 so they can select again.
            If SelezioneAttiva(3) = True Then
                Pto = New PtiTopo

                Pto.ModifPtoByNearTxt()
                RigeneraGrafica(False)

                AggiornaAutoGestioneProgetto()

                LblIstruz.Text = MsgLoader.GetMsg(1257)
                ' Returns to step 1 with message 601 as the default, so the command can run again
                ' at once without re-entering it.
                VarCmdS = 1
                VarCmdOpDef = MsgLoader.GetMsg(601)
                Cursor.Current = System.Windows.Forms.Cursors.Default
            Else
                MessageBox.Show(MsgLoader.GetMsg(1914), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                VarCmdS -= 1
            End If
        End If
    End Sub
    ''' <summary>
    ''' Renames points one at a time. Step 1 picks a topographic point and proposes a name. Step 2
    ''' takes the new name, checks it and applies it, then goes back to step 1 for the next point.
    ''' The picked index is kept in LocalVarInteger(0) between the two calls, because the local
    ''' variables are not kept from one call to the next.
    ''' </summary>
    Private Sub RinominaSequenzaPunti(ByVal StriCmd As String)
        Dim doc As CubeDocument
        Dim LPtiT As CubePuntiTopo
        Dim idpt As Integer
        Dim ptoSel As co3d
        Dim TipoSel As Short
        Dim NomePto As String
        Dim ptoTopo As CubeDoc.CubePuntoTopo
        Dim idLay As Integer
        Dim MStream As IO.MemoryStream
        Dim BWriter As IO.BinaryWriter

        doc = getActiveDocument()
        doc.GetLayers()
        LPtiT = doc.GetPuntiTopo()

        If VarCmdS = 1 Then
            If SelezionaSingoloPuntoTopo(StriCmd, ptoSel, TipoSel, idpt) = True Then
                ' Only a positive index counts as a picked point; otherwise the method stays at
                ' step 1.
                If idpt > 0 Then
                    ptoTopo = LPtiT.PointByIndex(idpt)

                    LocalVarInteger(0) = idpt

                    ' The proposed name is shown in braces and set as VarCmdOpDef, so confirming
                    ' with no typed text accepts it.
                    NomePto = NomePuntoProposto(3, ptoTopo.idLibretto, 0)

                    VarCmdS = 2
                    LblIstruz.Text = MsgLoader.GetMsg(1915) & " {" & NomePto & "} / " & MsgLoader.GetMsg(1916)
                    VarCmdOpDef = NomePto
                End If
            End If
        ElseIf VarCmdS = 2 Then
            ' Input is trimmed and lowercased before it is compared with message 1380, so it
            ' matches only if that message is lowercase. A match ends the sequence without
            ' renaming.
            If StriCmd.Trim.ToLower = MsgLoader.GetMsg(1380) Then
                VarCmdS = 1
                LblIstruz.Text = MsgLoader.GetMsg(1342)
                VarCmdOpDef = ""
                AggiornaAutoGestioneProgetto()
            Else
                NomePto = StriCmd.Trim

                ' After an invalid name the method exits still at step 2, so the user can type
                ' another name for the same point.
                If NomePuntoValido(NomePto) = False Then
                    MessageBox.Show(MsgLoader.GetMsg(1343), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)

                    Exit Sub
                End If

                ptoTopo = LPtiT.PointByIndex(LocalVarInteger(0))

                ' Looks up the typed name among points that share the picked point's idLibretto;
                ' -1 means the name is free there.
                idLay = idPuntoConNome(NomePto, ptoTopo.idLibretto)

                If idLay = -1 Then
                    ' The undo record is written first: a Short code 134, ThpFinCAD, then 4
                    ' skipped bytes. MemorizzaDatiUndoPuntiTopo writes the point data after them.
                    ' The code then seeks to absolute offset 4 and writes the final idpt there. If
                    ' the header writes before the skip change, that offset no longer lines up.
                    ReindirFileUndo()
                    MemUndo.Write(CShort(134))
                    MemUndo.Write(ThpFinCAD)
                    MemUndo.Seek(4, IO.SeekOrigin.Current)
                    idpt = 0
                    MemorizzaDatiUndoPuntiTopo(idpt, ptoTopo, LocalVarInteger(0))
                    MemUndo.Seek(4, IO.SeekOrigin.Begin)
                    MemUndo.Write(idpt)
                    MemUndo.Close()

                    ' Contours and images are renamed while ptoTopo.Nome still holds the old name.
                    ' Assigning Nome first would pass the new name as the old one.
                    RinominaPuntoSuContorni(ptoTopo.idLibretto, ptoTopo.Nome, NomePto)
                    RinominaPuntoSuImmagini(ptoTopo, ptoTopo.Nome, NomePto)
                    ptoTopo.Nome = NomePto
                    ' Refreshes the stored buffer entry for this index so the rename shows without
                    ' a full regeneration.
                    UpgradeBufferPuntoTopo(LocalVarInteger(0))

                    LocalVarString(0) = NomePto

                    ' After a successful rename the command goes back to picking, which lets the
                    ' user rename a sequence of points one by one.
                    VarCmdS = 1
                    LblIstruz.Text = MsgLoader.GetMsg(1342)
                    VarCmdOpDef = ""
                Else
                    ' If the name is already taken in the same idLibretto, the user is warned and
                    ' stays at step 2 to choose another.
                    MessageBox.Show(MsgLoader.GetMsg(1344), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Step 1 selects CAD entities only. Step 2 runs when the input is message 601, a kind-1
    ''' selection exists, and the options dialog (mode 19) returns True. All options are read from
    ''' the still-open frm_OpCalc.
    ''' </summary>
    Private Sub NuoviPuntiCaratteristici(ByVal StriCmd As String, ByVal entGrafiche As CubeEntDisPianta)
        If VarCmdS = 1 Then
            SelezionaSoloCAD(StriCmd, entGrafiche, 0)
        ElseIf VarCmdS = 2 And StriCmd = MsgLoader.GetMsg(601) Then
            If SelezioneAttiva(1) = True Then
                If OpzioniDiCalcolo(19, MsgLoader.GetMsg(1350), MsgLoader.GetMsg(1351) & ControlChars.NewLine & MsgLoader.GetMsg(1352), 0, Nothing) = True Then
                    Dim idLayerPC As Short
                    Dim StringaNpq As String
                    Dim PolyTopo As PtiTopo

                    Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

                    ' The target layer and the starting name come from the dialog's controls.
                    idLayerPC = LayerByName(frm_OpCalc.LblLayerPtiCar.Text, False)
                    StringaNpq = frm_OpCalc.TxtStartPtiCar.Text
                    ' The start name is passed through IncrementaNomePq with -1 before
                    ' CreaPuntiCaratteristici receives it.
                    IncrementaNomePq(StringaNpq, -1)

                    PolyTopo = New PtiTopo
                    PolyTopo.CreaPuntiCaratteristici(StringaNpq, idLayerPC, frm_OpCalc.OpPtiCacPC.Checked, frm_OpCalc.OpPtiCarEL.Checked, frm_OpCalc.OpPtiCarML.Checked, frm_OpCalc.OpPtiCarVP.Checked, frm_OpCalc.OpPtiCarVC.Checked, frm_OpCalc.OpPtiCarVF.Checked, frm_OpCalc.OpPtiCarCC.Checked, frm_OpCalc.OpPtiCarCA.Checked, frm_OpCalc.OpPtiCarIT.Checked, frm_OpCalc.OpPtiCarNoDoppi.Checked)

                    ' Every dialog value is read above before Close and Dispose, because the
                    ' controls can't be used after disposal.
                    frm_OpCalc.Close()
                    frm_OpCalc.Dispose()
                    RigeneraGrafica(False)

                    AggiornaAutoGestioneProgetto()

                    Cursor.Current = System.Windows.Forms.Cursors.Default
                End If
            Else
                ' If nothing is selected, the user is warned and VarCmdS goes back to 1 to select
                ' again.
                MessageBox.Show(MsgLoader.GetMsg(1430), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                VarCmdS -= 1
            End If
        End If
    End Sub
    ''' <summary>
    ''' Opens the symbol editor as a modal dialog, giving it the resource and temp directories it
    ''' works with.
    ''' </summary>
    Private Sub EditaSimboli()
        Dim FrmEd As ThEditor.FrmEdSimb

        FrmEd = New ThEditor.FrmEdSimb
        FrmEd.ThpResDir = ThpResDir
        FrmEd.ThpTempDir = ThpTempDir
        FrmEd.ShowDialog()
        FrmEd.Dispose()
    End Sub
    Private Sub EditaTipiLinea()
        Dim FrmEd As ThEditor.frmEdLine

        FrmEd = New ThEditor.frmEdLine
        FrmEd.ThpResDir = ThpResDir
        FrmEd.ThpTempDir = ThpTempDir
        FrmEd.ShowDialog()

        ' Line types are reloaded and the list refilled only when the editor was not cancelled
        ' (Annulla False), so edited definitions reach the CAD and the list.
        If FrmEd.Annulla = False Then
            GetLineCAD()
            PopolaListaLinee()
        End If

        FrmEd.Dispose()
    End Sub
    ''' <summary>
    ''' Opens the hatch-pattern editor modally, set up with the same directory pair as the other
    ''' editors.
    ''' </summary>
    Private Sub EditaCampiture()
        Dim FrmEd As ThEditor.frmEdCampit
        FrmEd = New ThEditor.frmEdCampit
        FrmEd.ThpResDir = ThpResDir
        FrmEd.ThpTempDir = ThpTempDir
        FrmEd.ShowDialog()
        FrmEd.Dispose()
    End Sub
    ''' <summary>
    ''' Midpoint of two points in all three coordinates. For example, (0,0,10) and (4,2,20) give
    ''' P1Click = (2,1,15).
    ''' </summary>
    Private Sub COGO_PuntoMedio(ByVal StriCmd As String)
        Dim PCoo As co3d
        Dim idLayer As Short
        Dim d1#, StriErr$

        If VarCmdS = 1 Then
            If EstraiCoordinate(StriCmd, PCoo, idLayer, 0, StriErr) = True Then
                ReDim Preserve VettCoord(1)
                VettCoord(1) = PCoo
                NumVC = 1
                ' A marker cross is drawn only when EstraiCoordinate reports layer 0 for the
                ' input.
                If idLayer = 0 Then DisegnaCrocetta(VettCoord(1).x, VettCoord(1).y, BufferGraphicPianta)

                VarCmdS = 2
                VarCmdOpDef = ""
                LblIstruz.Text = MsgLoader.GetMsg(1218) & " 2"
            End If
        ElseIf VarCmdS = 2 Then
            If EstraiCoordinate(StriCmd, PCoo, idLayer, d1, StriErr) = True Then
                ReDim Preserve VettCoord(2)
                VettCoord(2) = PCoo
                NumVC = 2
                If idLayer = 0 Then DisegnaCrocetta(VettCoord(2).x, VettCoord(2).y, BufferGraphicPianta)

                P1Click.x = (VettCoord(1).x + VettCoord(2).x) / 2
                P1Click.y = (VettCoord(1).y + VettCoord(2).y) / 2
                P1Click.z = (VettCoord(1).z + VettCoord(2).z) / 2
                ' Step 10 with AspettaStringa set hands later input (steps 10 to 12) to
                ' MemorizzaPuntoCOGO, which works with the P1Click computed here.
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
    ''' Intersects the line through points 1–2 with the line through points 3–4. Each step stores
    ''' one point and prompts for the next.
    ''' </summary>
    Private Sub COGO_PuntoIntersezione(ByVal StriCmd As String)
        Dim PCoo As co3d
        Dim idLayer As Short
        Dim d1#, StriErr$

        If VarCmdS = 1 Then
            If EstraiCoordinate(StriCmd, PCoo, idLayer, 0, StriErr) = True Then
                ReDim Preserve VettCoord(1)
                VettCoord(1) = PCoo
                NumVC = 1
                If idLayer = 0 Then DisegnaCrocetta(VettCoord(1).x, VettCoord(1).y, BufferGraphicPianta)

                VarCmdS = 2
                VarCmdOpDef = ""
                LblIstruz.Text = MsgLoader.GetMsg(1218) & " 2"
                Exit Sub
            End If

        ElseIf VarCmdS = 2 Then
            If EstraiCoordinate(StriCmd, PCoo, idLayer, d1, StriErr) = True Then
                ReDim Preserve VettCoord(2)
                VettCoord(2) = PCoo
                NumVC = 2
                If idLayer = 0 Then DisegnaCrocetta(VettCoord(2).x, VettCoord(2).y, BufferGraphicPianta)

                VarCmdS = 3
                VarCmdOpDef = ""
                LblIstruz.Text = MsgLoader.GetMsg(1218) & " 3"
                Exit Sub
            End If

        ElseIf VarCmdS = 3 Then
            If EstraiCoordinate(StriCmd, PCoo, idLayer, d1, StriErr) = True Then
                ReDim Preserve VettCoord(3)
                VettCoord(3) = PCoo
                NumVC = 3
                If idLayer = 0 Then DisegnaCrocetta(VettCoord(3).x, VettCoord(3).y, BufferGraphicPianta)

                VarCmdS = 4
                VarCmdOpDef = ""
                LblIstruz.Text = MsgLoader.GetMsg(1218) & " 4"
                Exit Sub
            End If

        ElseIf VarCmdS = 4 Then
            If EstraiCoordinate(StriCmd, PCoo, idLayer, d1, StriErr) = True Then
                ReDim Preserve VettCoord(4)
                VettCoord(4) = PCoo
                NumVC = 4
                If idLayer = 0 Then DisegnaCrocetta(VettCoord(4).x, VettCoord(4).y, BufferGraphicPianta)
                ' fCAD.intersection writes only the plan coordinates into P1Click.x and P1Click.y.
                fCAD.intersection(VettCoord(1).x, VettCoord(1).y, VettCoord(2).x, VettCoord(2).y, VettCoord(3).x, VettCoord(3).y, VettCoord(4).x, VettCoord(4).y, P1Click.x, P1Click.y)
                ' Height is the mean of all four z values; for example, 10, 12, 14 and 16 give 13.
                P1Click.z = (VettCoord(1).z + VettCoord(2).z + VettCoord(3).z + VettCoord(4).z) / 4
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
    ''' Projects point 3 onto the line through points 1 and 2, then sets the height by linear
    ''' interpolation along that line.
    ''' </summary>
    Private Sub COGO_PuntoProiezione(ByVal StriCmd As String)
        Dim PCoo As co3d
        Dim idLayer As Short
        Dim d1#, d2!, d3!, StriErr$

        If VarCmdS = 1 Then
            If EstraiCoordinate(StriCmd, PCoo, idLayer, 0, StriErr) = True Then
                ReDim Preserve VettCoord(1)
                VettCoord(1) = PCoo
                NumVC = 1
                If idLayer = 0 Then DisegnaCrocetta(VettCoord(1).x, VettCoord(1).y, BufferGraphicPianta)

                VarCmdS = 2
                VarCmdOpDef = ""
                LblIstruz.Text = MsgLoader.GetMsg(1218) & " 2"
                Exit Sub
            End If

        ElseIf VarCmdS = 2 Then
            If EstraiCoordinate(StriCmd, PCoo, idLayer, 0, StriErr) = True Then
                ReDim Preserve VettCoord(2)
                VettCoord(2) = PCoo
                NumVC = 2
                If idLayer = 0 Then DisegnaCrocetta(VettCoord(2).x, VettCoord(2).y, BufferGraphicPianta)

                VarCmdS = 3
                VarCmdOpDef = ""
                LblIstruz.Text = MsgLoader.GetMsg(1918)
                Exit Sub
            End If

        ElseIf VarCmdS = 3 Then
            If EstraiCoordinate(StriCmd, PCoo, idLayer, 0, StriErr) = True Then
                ReDim Preserve VettCoord(3)
                VettCoord(3) = PCoo
                NumVC = 3
                If idLayer = 0 Then DisegnaCrocetta(VettCoord(3).x, VettCoord(3).y, BufferGraphicPianta)

                fCAD.ProiectionPointOnLine(VettCoord(1).x, VettCoord(1).y, VettCoord(2).x, VettCoord(2).y, VettCoord(3).x, VettCoord(3).y, P1Click.x, P1Click.y)

                ' d2 is the plan distance from point 1 to the projected foot, and d3 is the plan
                ' length of segment 1–2. Both are Single.
                d2 = Math.Sqrt((P1Click.x - VettCoord(1).x) ^ 2 + (P1Click.y - VettCoord(1).y) ^ 2)
                d3 = Math.Sqrt((VettCoord(2).x - VettCoord(1).x) ^ 2 + (VettCoord(2).y - VettCoord(1).y) ^ 2)
                ' Example: point 1 (0,0,100), point 2 (10,0,110), point 3 (4,5). The foot is
                ' (4,0), so d2 = 4, d3 = 10 and z = 100 + 10·0.4 = 104. If points 1 and 2 coincide
                ' in plan, point 1's z is used.
                If d3 <> 0 Then
                    P1Click.z = VettCoord(1).z + (VettCoord(2).z - VettCoord(1).z) * d2 / d3
                Else
                    P1Click.z = VettCoord(1).z
                End If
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
    ''' Fourth vertex of a parallelogram, with point 2 as the corner opposite the result.
    ''' </summary>
    Private Sub COGO_QuartoRettangolo(ByVal StriCmd As String)
        Dim PCoo As co3d
        Dim idLayer As Short
        Dim d1#, StriErr$

        If VarCmdS = 1 Then
            If EstraiCoordinate(StriCmd, PCoo, idLayer, 0, StriErr) = True Then
                ReDim Preserve VettCoord(1)
                VettCoord(1) = PCoo
                NumVC = 1
                If idLayer = 0 Then DisegnaCrocetta(VettCoord(1).x, VettCoord(1).y, BufferGraphicPianta)

                VarCmdS = 2
                VarCmdOpDef = ""
                LblIstruz.Text = MsgLoader.GetMsg(1218) & " 2"
            End If
        ElseIf VarCmdS = 2 Then
            If EstraiCoordinate(StriCmd, PCoo, idLayer, 0, StriErr) = True Then
                ReDim Preserve VettCoord(2)
                VettCoord(2) = PCoo
                NumVC = 2
                If idLayer = 0 Then DisegnaCrocetta(VettCoord(2).x, VettCoord(2).y, BufferGraphicPianta)

                VarCmdS = 3
                VarCmdOpDef = ""
                LblIstruz.Text = MsgLoader.GetMsg(1218) & " 3"
                Exit Sub
            End If

        ElseIf VarCmdS = 3 Then
            If EstraiCoordinate(StriCmd, PCoo, idLayer, 0, StriErr) = True Then
                ReDim Preserve VettCoord(3)
                VettCoord(3) = PCoo
                NumVC = 3
                If idLayer = 0 Then DisegnaCrocetta(VettCoord(3).x, VettCoord(3).y, BufferGraphicPianta)

                ' P1Click = P1 + P3 − P2. For example, P1 (0,3), P2 (0,0) and P3 (4,0) give (4,3).
                ' Height is the mean of the three z values.
                P1Click.x = VettCoord(1).x + VettCoord(3).x - VettCoord(2).x
                P1Click.y = VettCoord(1).y + VettCoord(3).y - VettCoord(2).y
                P1Click.z = (VettCoord(1).z + VettCoord(2).z + VettCoord(3).z) / 3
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
    ''' Extends the line from point 1 through point 2 by a distance typed at step 3, measured beyond
    ''' point 2.
    ''' </summary>
    Private Sub COGO_PuntoProlungamento(ByVal StriCmd As String)
        Dim PCoo As co3d
        Dim idLayer As Short
        Dim dx#, dy#, d1#, d2#, Az#, StriErr$

        If VarCmdS = 1 Then
            If EstraiCoordinate(StriCmd, PCoo, idLayer, 0, StriErr) = True Then
                ReDim Preserve VettCoord(1)
                VettCoord(1) = PCoo
                NumVC = 1
                If idLayer = 0 Then DisegnaCrocetta(VettCoord(1).x, VettCoord(1).y, BufferGraphicPianta)

                VarCmdS = 2
                VarCmdOpDef = ""
                LblIstruz.Text = MsgLoader.GetMsg(1218) & " 2"
            End If
        ElseIf VarCmdS = 2 Then
            If EstraiCoordinate(StriCmd, PCoo, idLayer, 0, StriErr) = True Then
                ReDim Preserve VettCoord(2)
                VettCoord(2) = PCoo
                NumVC = 2
                If idLayer = 0 Then DisegnaCrocetta(VettCoord(2).x, VettCoord(2).y, BufferGraphicPianta)

                VarCmdS = 3
                VarCmdOpDef = ""
                LblIstruz.Text = MsgLoader.GetMsg(1919)

                Exit Sub
            End If
        ElseIf VarCmdS = 3 Then
            ' The distance is returned through EstraiCoordinate's fourth argument into
            ' LocalVarDouble(0). Zero is rejected and the step stays at 3.
            If EstraiCoordinate(StriCmd, PCoo, idLayer, LocalVarDouble(0), StriErr) = True Then
                If LocalVarDouble(0) = 0 Then
                    MessageBox.Show(MsgLoader.GetMsg(1920), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                End If
                dx = VettCoord(2).x - VettCoord(1).x
                dy = VettCoord(2).y - VettCoord(1).y
                fCAD.Azimut(dx, dy, Az)
                ' If points 1 and 2 are closer than Teta on both axes they give no direction, so
                ' the step is refused.
                If Math.Abs(dx) < Teta And Math.Abs(dy) < Teta Then
                    MessageBox.Show(MsgLoader.GetMsg(1921), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                End If
                ' Sin gives the x offset and cos the y offset, so Az is an angle from the +y axis.
                ' For example, with Az = 0 and distance 5 from point 2 at (0,10), the new point is
                ' (0,15).
                P1Click.x = VettCoord(2).x + LocalVarDouble(0) * Math.Sin(Az)
                P1Click.y = VettCoord(2).y + LocalVarDouble(0) * Math.Cos(Az)
                ' dx and Az are reused here as the plan length of 1–2 and its height difference.
                ' The z is extrapolated with the same slope. For example, 100 to 110 over 10
                ' units, with the new point 15 from point 1, gives 115.
                dx = Math.Sqrt((VettCoord(2).x - VettCoord(1).x) ^ 2 + (VettCoord(2).y - VettCoord(1).y) ^ 2)
                d1 = Math.Sqrt((P1Click.x - VettCoord(1).x) ^ 2 + (P1Click.y - VettCoord(1).y) ^ 2)
                Az = VettCoord(2).z - VettCoord(1).z
                If dx <> 0 Then
                    P1Click.z = VettCoord(1).z + Az * d1 / dx
                Else
                    P1Click.z = VettCoord(1).z
                End If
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
    Private Sub COGO_PuntoSquadro(ByVal StriCmd As String)
        Dim PCoo As co3d
        Dim idLayer As Short
        Dim dx#, dy#, d1#, d2#, Az#, Ang#, StriErr$

        If VarCmdS = 1 Then
            If EstraiCoordinate(StriCmd, PCoo, idLayer, 0, StriErr) = True Then
                ReDim Preserve VettCoord(1)
                VettCoord(1) = PCoo
                NumVC = 1
                If idLayer = 0 Then DisegnaCrocetta(VettCoord(1).x, VettCoord(1).y, BufferGraphicPianta)

                VarCmdS = 2
                VarCmdOpDef = ""
                LblIstruz.Text = MsgLoader.GetMsg(1218) & " 2"
            End If
        ElseIf VarCmdS = 2 Then
            If EstraiCoordinate(StriCmd, PCoo, idLayer, 0, StriErr) = True Then
                ReDim Preserve VettCoord(2)
                VettCoord(2) = PCoo
                NumVC = 2
                If idLayer = 0 Then DisegnaCrocetta(VettCoord(2).x, VettCoord(2).y, BufferGraphicPianta)

                VarCmdS = 3
                VarCmdOpDef = ""
                LblIstruz.Text = MsgLoader.GetMsg(1922)
                Exit Sub
            End If
        ElseIf VarCmdS = 3 Then
            If EstraiCoordinate(StriCmd, PCoo, idLayer, LocalVarDouble(0), StriErr) = True Then
                If LocalVarDouble(0) = 0 Then
                    MessageBox.Show(MsgLoader.GetMsg(1920), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                End If
                VarCmdS = 4
                VarCmdOpDef = ""
                LblIstruz.Text = MsgLoader.GetMsg(1923)
                Exit Sub
            End If
        ElseIf VarCmdS = 4 Then
            If EstraiCoordinate(StriCmd, PCoo, idLayer, d1, StriErr) = True Then
                If d1 = 0 Then
                    MessageBox.Show(MsgLoader.GetMsg(1920), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                End If
                dx = VettCoord(2).x - VettCoord(1).x
                dy = VettCoord(2).y - VettCoord(1).y
                fCAD.Azimut(dx, dy, Ang)
                If Math.Abs(dx) < Teta And Math.Abs(dy) < Teta Then
                    MessageBox.Show(MsgLoader.GetMsg(1921), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                End If

                ' P2Click, the shared field, is overwritten with the foot on the line, at the
                ' step-3 distance from point 1.
                P2Click.x = VettCoord(1).x + LocalVarDouble(0) * Math.Sin(Ang)
                P2Click.y = VettCoord(1).y + LocalVarDouble(0) * Math.Cos(Ang)
                ' Adding π/2 with this sin/cos convention turns the direction clockwise. A
                ' positive offset therefore lands to the right of the direction from 1 to 2, and a
                ' negative one to the left.
                Ang += Math.PI / 2

                P1Click.x = P2Click.x + d1 * Math.Sin(Ang)
                P1Click.y = P2Click.y + d1 * Math.Cos(Ang)

                ' Height is interpolated at the foot (d2), not at the offset point. For example,
                ' P1 (0,0,100), P2 (0,10,110), distance 4 and offset 3 give the foot (0,4), the
                ' point (3,4) and z = 104.
                dx = Math.Sqrt((VettCoord(2).x - VettCoord(1).x) ^ 2 + (VettCoord(2).y - VettCoord(1).y) ^ 2)
                d2 = Math.Sqrt((P2Click.x - VettCoord(1).x) ^ 2 + (P2Click.y - VettCoord(1).y) ^ 2)
                Az = VettCoord(2).z - VettCoord(1).z
                If dx <> 0 Then
                    P1Click.z = VettCoord(1).z + Az * d2 / dx
                Else
                    P1Click.z = VettCoord(1).z
                End If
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
#End Region

End Class

' Fits a six-coefficient plane affine transformation by weighted least squares to pairs of
' corresponding points, writes the result as a formatted report, and applies it to the selected
' drawing entities and survey points with undo records. CaricaCoordinate loads the point pairs,
' weights and names into the form's shared arrays and fills the table. RisolviAffine reads the
' pairs through MemorizzaPuntiCalcolo, solves into vtna and sets Risolta(2). FormuleAffine and
' TrasfAffineGrafica rely on vtna, so they give meaningful results only after a successful solve.
' RitornaCoordinate copies the arrays back to the caller.
Imports System.IO
Imports System.Windows.Forms
Imports CubeDoc.CubeDocument
Imports CubeDoc.Types
Imports ThEditor.ShowEditor

Partial Public Class frm_trasf_coord
    Inherits System.Windows.Forms.Form

#Region "Dichiarazione Variabili"
    Public Property idImg() As Short
    Public Property idNuv() As Short
    Public Property idPto() As Short
    Public Property TipoOp() As Short
    Public Property GeorefFast() As Boolean
    Public Property idxLib() As Short

#End Region

#Region "Definizione Funzioni e Subroutine"


    ''' <summary>
    ''' True for points whose Tipo is 2, 102 or 202. TrasfAffineGrafica leaves such points in place
    ''' and only deselects them.
    ''' </summary>
    Private Function PuntoCollegato(ByVal Pto As CubeDoc.CubePuntoTopo) As Boolean
        If Pto.Tipo = 2 Or Pto.Tipo = 102 Or Pto.Tipo = 202 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Writes one ten-line ADDTEXT record in the fixed order the report viewer reads: text, font,
    ''' size, fore colour, back colour, bold, italic, underline flags and alignment code.
    ''' </summary>
    Private Sub FormattedText(ByVal MyStreamW As StreamWriter, ByVal MyText As String, _
                              ByVal MyFont As String, ByVal DimFont As Short, _
                              ByVal FontColor As String, ByVal FontBackColor As String, _
                              ByVal Bold As Short, ByVal Italic As Short, _
                              ByVal Underline As Short, ByVal Allineamento As Short)
        MyStreamW.WriteLine("ADDTEXT")
        MyStreamW.WriteLine(MyText)
        MyStreamW.WriteLine(MyFont)
        ' Size is written multiplied by 20, so a 10-point font is stored as "200".
        MyStreamW.WriteLine((DimFont * 20).ToString.Trim)
        MyStreamW.WriteLine(FontColor)
        MyStreamW.WriteLine(FontBackColor)
        MyStreamW.WriteLine(Bold.ToString.Trim)
        MyStreamW.WriteLine(Italic.ToString.Trim)
        MyStreamW.WriteLine(Underline.ToString.Trim)
        ' Allineamento must be 0 to 3. Only these values write the alignment line that ends the record.
        Select Case Allineamento
            Case 0
                MyStreamW.WriteLine("dx")
            Case 1
                MyStreamW.WriteLine("sx")
            Case 2
                MyStreamW.WriteLine("ce")
            Case 3
                MyStreamW.WriteLine("gi")
        End Select
    End Sub

    ''' <summary>
    ''' Writes a blank ADDTEXT record, used as vertical spacing. It has the same field order as
    ''' FormattedText, no styling, and the "sx" alignment code that FormattedText writes for
    ''' Allineamento 1. DimRow sets the spacer height, also multiplied by 20.
    ''' </summary>
    Private Sub EmpityRow(ByVal MyStreamW As StreamWriter, ByVal DimRow As Short)

        MyStreamW.WriteLine("ADDTEXT")
        MyStreamW.WriteLine(" ")
        MyStreamW.WriteLine("Arial")
        MyStreamW.WriteLine((DimRow * 20).ToString.Trim)
        MyStreamW.WriteLine("&HFFFFFFFF")
        MyStreamW.WriteLine("&HFFFFFFFF")
        MyStreamW.WriteLine("0")
        MyStreamW.WriteLine("0")
        MyStreamW.WriteLine("0")
        MyStreamW.WriteLine("sx")

    End Sub

    ''' <summary>
    ''' Opens the report in the editor only if the file exists, so a missing report does nothing.
    ''' The Using block disposes the editor window when VisualizzaEditor returns, and the cursor is
    ''' then reset to default.
    ''' </summary>
    Private Sub VisualizzaRaporto(ByVal FileRapporto As String)

        If File.Exists(FileRapporto) = True Then

            Using frm_editor As New ThEditor.ShowEditor
                frm_editor.ThpResDir = ThpResDir
                frm_editor.VisualizzaEditor(FileRapporto, 2, Nothing, 0, 0)
                Me.Cursor = Windows.Forms.Cursors.Default
            End Using

        End If


    End Sub


    ''' <summary>
    ''' Locks the form while a computation runs and shows the interrupt button. RiattivaControlli
    ''' must undo exactly this set of changes, so a control added here has to be restored there too.
    ''' </summary>
    Private Sub DisattivaControlli()

        BtnGeoref.Enabled = False
        BtnAnnulla.Enabled = False
        BtnRappBaric.Enabled = False
        BtnRisolviGeoBaric.Enabled = False
        BtnRisolviAffine.Enabled = False
        BtnRappAffine.Enabled = False
        BtnCalcPoli.Enabled = False
        BtnRappPoli.Enabled = False
        ToolStripPunti.Enabled = False
        TabTrasf.Enabled = False
        BtnInterrompi.Visible = True

    End Sub


    Private Sub RiattivaControlli()

        BtnGeoref.Enabled = True
        BtnAnnulla.Enabled = True
        BtnRappBaric.Enabled = True
        BtnRisolviGeoBaric.Enabled = True
        BtnRisolviAffine.Enabled = True
        BtnRappAffine.Enabled = True
        BtnCalcPoli.Enabled = True
        BtnRappPoli.Enabled = True
        ToolStripPunti.Enabled = True
        TabTrasf.Enabled = True
        BtnInterrompi.Visible = False

    End Sub

#Region "Routine di Calcolo"

#Region "Calcoli Affine"
    ''' <summary>
    ''' Least-squares fit of X = a1 + a2·x + a3·y and Y = a4 + a5·x + a6·y. The source points are
    ''' CoordAddott and the targets are CoordAddtoAssoluta. The result goes to vtna(1..6), with
    ''' index 0 unused. On any early exit vtna is restored, so the last accepted coefficients stay
    ''' in effect.
    ''' </summary>
    Private Sub RisolviAffine()

        Dim CoordAddott() As co3d
        Dim CoordAddtoAssoluta() As co3d
        Dim Pesi() As Single
        Dim ex, SommaScarti As Double
        Dim oldX, oldy As Double
        Dim MyCalcMatrix As New CalcMatrix
        Dim NumVertici, i, j As Short
        Dim D(,), DD(,), Dtx(,) As Double

        ReDim CoordAddott(CoordRel.GetUpperBound(0))
        ReDim CoordAddtoAssoluta(CoordRel.GetUpperBound(0))
        ReDim Pesi(CoordRel.GetUpperBound(0))

        ' The helper fills the three 1-based arrays, and their upper bound afterwards is the
        ' number of points used in the fit.
        MemorizzaPuntiCalcolo(CoordAddott, CoordAddtoAssoluta, Pesi)
        NumVertici = CoordAddott.GetUpperBound(0)

        ' Six unknowns need at least three point pairs, since each pair gives two equations.
        If NumVertici < 3 Then
            MessageBox.Show(MsgLoader.GetMsg(2348), MsgLoader.GetMsg(458), System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning)
            Exit Sub
        End If

        ' Design matrix with two rows per point. Row 2i-1 is [1, x, y, 0, 0, 0] for the X equation
        ' and row 2i is [0, 0, 0, 1, x, y] for Y. Row and column 0 stay unused.
        ReDim D(NumVertici * 2, 6)
        ReDim Dtx(NumVertici * 2, 1)
        ' Without weighting, every point gets weight 1. Each row and its right-hand side are
        ' multiplied by the weight, so in the normal equations a point counts with the square of
        ' its weight. For example, weight 2 counts four times.
        If op_pond_affine.Checked = False Then
            For i = 1 To NumVertici
                Pesi(i) = 1
            Next
        End If
        For i = 1 To NumVertici
            D(i * 2 - 1, 1) = 1 * Pesi(i)
            D(i * 2 - 1, 2) = CoordAddott(i).x * Pesi(i)
            D(i * 2 - 1, 3) = CoordAddott(i).y * Pesi(i)
            D(i * 2, 4) = 1 * Pesi(i)
            D(i * 2, 5) = CoordAddott(i).x * Pesi(i)
            D(i * 2, 6) = CoordAddott(i).y * Pesi(i)
        Next
        For i = 1 To NumVertici
            Dtx(i * 2 - 1, 1) = CoordAddtoAssoluta(i).x * Pesi(i)
            Dtx(i * 2, 1) = CoordAddtoAssoluta(i).y * Pesi(i)
        Next

        ' The report is created in the temp folder and overwrites any previous run. Every exit
        ' path below disposes it.
        Dim file_Report As IO.StreamWriter
        file_Report = New IO.StreamWriter(ThpTempDir & "\georefaffine.rep", False, System.Text.Encoding.Default)

        FormattedText(file_Report, MsgLoader.GetMsg(2349), "Arial", 16, "&HFF0000FF", "&HFFFFFFFF", 1, 0, 0, 2)
        FormattedText(file_Report, MsgLoader.GetMsg(2350), "Courier New", 10, "&HFF0000FF", "&HFFFFFFFF", 1, 0, 0, 1)
        EmpityRow(file_Report, 14)

        FormattedText(file_Report, MsgLoader.GetMsg(2299) & " " & Format(Now, "dd/MM/yyyy"), "Courier New", 10, "&HFF000000", "&HFFFFFFFF", 0, 0, 0, 1)
        FormattedText(file_Report, MsgLoader.GetMsg(2300) & " " & Format(Now, "HH:mm:ss"), "Courier New", 10, "&HFF000000", "&HFFFFFFFF", 0, 0, 0, 1)
        EmpityRow(file_Report, 10)

        FormattedText(file_Report, MsgLoader.GetMsg(2301), "Courier New", 12, "&HFF0000FF", "&HFFFFFFFF", 1, 0, 0, 1)
        FormattedText(file_Report, MsgLoader.GetMsg(2302), "Courier New", 10, "&HFF0000FF", "&HFFFFFFFF", 1, 0, 0, 1)
        For j = 1 To NumVertici
            FormattedText(file_Report, vbTab & j.ToString.Trim & ")" & vbTab & MyOutFormat(CoordAddott(j).x, dec_coord, 0) & vbTab & MyOutFormat(CoordAddott(j).y, dec_coord, 0), "Courier New", 10, "&HFF000000", "&HFFFFFFFF", 1, 0, 0, 1)
        Next
        EmpityRow(file_Report, 10)
        FormattedText(file_Report, MsgLoader.GetMsg(2303), "Courier New", 10, "&HFF0000FF", "&HFFFFFFFF", 1, 0, 0, 1)
        For j = 1 To NumVertici
            FormattedText(file_Report, vbTab & j.ToString.Trim & ")" & vbTab & MyOutFormat(CoordAddtoAssoluta(j).x, dec_coord, 0) & vbTab & MyOutFormat(CoordAddtoAssoluta(j).y, dec_coord, 0), "Courier New", 10, "&HFF000000", "&HFFFFFFFF", 1, 0, 0, 1)
        Next
        EmpityRow(file_Report, 10)


        ' Builds the normal equations: D becomes the 6×6 matrix Dᵀ·D and Dtx becomes the 6×1
        ' vector Dᵀ·b.
        ReDim DD(NumVertici * 2, 6)
        DD = MyCalcMatrix.Trasposta(D)
        D = MyCalcMatrix.MMol(DD, D)
        Dtx = MyCalcMatrix.MMol(DD, Dtx)
        ' Annulla is checked after the matrix products. It is reset here so that the next run
        ' starts uninterrupted, and the partial report is dropped.
        If Annulla = True Then
            Annulla = False
            MyCalcMatrix = Nothing
            file_Report.Dispose()
            Exit Sub
        End If

        ' The current coefficients are saved before vtna is refilled with the right-hand side.
        ' LinEqu is expected to leave the solution in vtna.
        Dim vtnaPrec() As Double = vtna
        ReDim vtna(6)
        For i = 1 To 6
            vtna(i) = Dtx(i, 1)
        Next
        ' If LinEqu reports failure, the previous coefficients are restored.
        If MyCalcMatrix.LinEqu(D, vtna) = False Then
            MessageBox.Show(MsgLoader.GetMsg(2304), MsgLoader.GetMsg(458), System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning)
            vtna = vtnaPrec
            MyCalcMatrix = Nothing
            file_Report.Dispose()
            Exit Sub
        End If
        FormattedText(file_Report, MsgLoader.GetMsg(2305), "Courier New", 12, "&HFF0000FF", "&HFFFFFFFF", 1, 0, 0, 1)
        For i = 1 To 6
            FormattedText(file_Report, vbTab & "a" & i.ToString.Trim & " = " & MyOutFormat(vtna(i), "0.0000000", 0), "Courier New", 10, "&HFF000000", "&HFFFFFFFF", 1, 0, 0, 1)
        Next
        EmpityRow(file_Report, 10)

        Dim alfa, beta As Double

        ' alfa is the rotation derived from the Y-row coefficients, falling back to π/2 when a6 is
        ' zero. For a pure rotation by θ (a2=cosθ, a3=−sinθ, a5=sinθ, a6=cosθ), alfa =
        ' atan2(−sinθ, cosθ) = −θ.
        If vtna(6) <> 0 Then
            alfa = Math.Atan2(-vtna(5), vtna(6))
        Else
            alfa = Math.PI / 2
        End If
        ' beta is the angle between the X-row direction and alfa, wrapped into [−π, π] by
        ' IEEERemainder. For the pure rotation above it is −θ − (−θ) = 0, and the scale values in
        ' the report both come out as 1.
        If vtna(2) ^ 2 + vtna(3) ^ 2 <> 0 Then
            beta = Math.IEEERemainder(Math.Atan2(vtna(3), vtna(2)) - alfa, 2 * Math.PI)
        Else
            beta = 0
        End If

        FormattedText(file_Report, MsgLoader.GetMsg(2351), "Courier New", 12, "&HFF0000FF", "&HFFFFFFFF", 1, 0, 0, 1)
        FormattedText(file_Report, vbTab & MsgLoader.GetMsg(2307) & " " & MyOutFormat(vtna(1), dec_mis, 0), "Courier New", 10, "&HFF000000", "&HFFFFFFFF", 1, 0, 0, 1)
        FormattedText(file_Report, vbTab & MsgLoader.GetMsg(2308) & " " & MyOutFormat(vtna(4), dec_mis, 0), "Courier New", 10, "&HFF000000", "&HFFFFFFFF", 1, 0, 0, 1)
        FormattedText(file_Report, vbTab & MsgLoader.GetMsg(1428) & " " & MyOutFormat(RadToUAng(alfa), dec_ang, 0), "Courier New", 10, "&HFF000000", "&HFFFFFFFF", 1, 0, 0, 1)
        FormattedText(file_Report, vbTab & MsgLoader.GetMsg(2352) & " " & MyOutFormat(RadToUAng(beta), dec_ang, 0), "Courier New", 10, "&HFF000000", "&HFFFFFFFF", 1, 0, 0, 1)
        FormattedText(file_Report, vbTab & MsgLoader.GetMsg(2353) & " " & MyOutFormat(Math.Sqrt(vtna(2) ^ 2 + vtna(3) ^ 2) * Math.Cos(beta), "0.0000000", 0), "Courier New", 10, "&HFF000000", "&HFFFFFFFF", 1, 0, 0, 1)
        FormattedText(file_Report, vbTab & MsgLoader.GetMsg(2354) & " " & MyOutFormat(Math.Sqrt(vtna(5) ^ 2 + vtna(6) ^ 2), "0.0000000", 0), "Courier New", 10, "&HFF000000", "&HFFFFFFFF", 1, 0, 0, 1)
        EmpityRow(file_Report, 10)

        ' A zero X or Y scale rejects the solution, and vtna is restored as in the other failure
        ' paths.
        If Math.Sqrt(vtna(2) ^ 2 + vtna(3) ^ 2) * Math.Cos(beta) = 0 Or Math.Sqrt(vtna(5) ^ 2 + vtna(6) ^ 2) = 0 Then
            MessageBox.Show(MsgLoader.GetMsg(2310), MsgLoader.GetMsg(458), System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning)
            vtna = vtnaPrec
            MyCalcMatrix = Nothing
            file_Report.Dispose()
            Exit Sub
        End If

        MyCalcMatrix = Nothing

        List_scarti_affine.Items.Clear()
        List_coef_affine.Items.Clear()

        FormattedText(file_Report, MsgLoader.GetMsg(2311), "Courier New", 12, "&HFF0000FF", "&HFFFFFFFF", 1, 0, 0, 1)
        ' Checks the fit by sending each source point through FormuleAffine. The residual is the
        ' plane distance to its target. For example, a transformed point at (100.03, 50.04)
        ' against a target of (100, 50) gives 0.05.
        For i = 1 To NumVertici 'verifica
            oldX = CoordAddott(i).x
            oldy = CoordAddott(i).y
            FormuleAffine(oldX, oldy)
            ex = Math.Sqrt(((CoordAddtoAssoluta(i).x - oldX) ^ 2) + ((CoordAddtoAssoluta(i).y - oldy) ^ 2))
            List_scarti_affine.Items.Add(i.ToString.Trim & "  =>  " & MyOutFormat(ex, "0.00000000", 0))
            FormattedText(file_Report, vbTab & "s" & i.ToString.Trim & " = " & MyOutFormat(ex, "0.000000000", 0), "Courier New", 10, "&HFF000000", "&HFFFFFFFF", 1, 0, 0, 1)
            SommaScarti = SommaScarti + ex
        Next
        EmpityRow(file_Report, 10)
        ' Mean residual is the plain sum divided by the point count. For example, 0.01, 0.02 and
        ' 0.03 give 0.02.
        FormattedText(file_Report, vbTab & MsgLoader.GetMsg(2312) & " " & MyOutFormat(SommaScarti / NumVertici, "0.000000000", 0), "Courier New", 10, "&HFF000000", "&HFFFFFFFF", 1, 0, 0, 1)
        EmpityRow(file_Report, 10)
        'and add it to the screen
        For i = 1 To 6
            List_coef_affine.Items.Add("a" & i.ToString.Trim & " = " & MyOutFormat(vtna(i), "0.000000", 0))
        Next
        FormattedText(file_Report, "==============================", "Courier New", 12, "&HFF0000FF", "&HFFFFFFFF", 1, 0, 0, 1)

        file_Report.Close()
        file_Report.Dispose()

        ' Risolta(2) is set before the first residual is selected. Setting SelectedIndex raises
        ' SelectedIndexChanged, and the handler highlights the point only when this flag is
        ' already True.
        Risolta(2) = True
        If List_scarti_affine.Items.Count > 0 Then List_scarti_affine.SelectedIndex = 0

    End Sub

    ''' <summary>
    ''' Transforms a point in place with the current vtna. Temporaries ensure the Y formula uses the
    ''' original x. For example, vtna = (10, 1, 0, 20, 0, 1) maps (5, 7) to (15, 27).
    ''' </summary>
    Private Sub FormuleAffine(ByRef PtoX As Double, ByRef PtoY As Double)

        Dim PtoXrel, PtoYrel As Double

        PtoXrel = (vtna(1) + vtna(2) * PtoX + vtna(3) * PtoY)
        PtoYrel = (vtna(4) + vtna(5) * PtoX + vtna(6) * PtoY)
        PtoX = PtoXrel
        PtoY = PtoYrel

    End Sub

    ''' <summary>
    ''' Applies the affine to the selected entities and then to the selected topographic points.
    ''' Each group gets its own undo block, marked with code 97 for entities and 98 for points.
    ''' Everything touched is deselected. The function returns True.
    ''' </summary>
    Private Function TrasfAffineGrafica(ByRef EntCAD() As Disegno) As Boolean
        Dim MyDoc As CubeDoc.CubeDocument = getActiveDocument()
        Dim CubeLay As CubeDoc.CubeLayers = MyDoc.GetLayers()
        Dim CubePts As CubeDoc.CubePuntiTopo = MyDoc.GetPuntiTopo()

        ' Undo block layout: an Int16 code, ThpFinCAD, then 4 bytes skipped as a placeholder.
        ' After the loop the record count is written at byte offset 4, so the placeholder must sit
        ' at that offset.
        ReindirFileUndo()
        MemUndo.Write(System.Convert.ToInt16(97))
        MemUndo.Write(ThpFinCAD)
        MemUndo.Seek(4, IO.SeekOrigin.Current)
        Dim NumEntUndo As Integer = 0

        Dim i, j As Integer
        For i = 1 To EntCAD.GetUpperBound(0)
            If EntCAD(i).Sel = True Then
                ' Each selected entity's original data goes to undo before its coordinates change.
                MemorizzaDatiUndoCAD(NumEntUndo, EntCAD(i), i)
                ' Types are grouped by how many vertices carry geometry. Some types use Num
                ' vertices and some only the anchor vertex 1. Types 12 and 14 use a fixed 9 and 7
                ' vertices. Type 7 depends on TipoLin. Any other type is recorded and deselected
                ' but not moved.
                Select Case EntCAD(i).Tipo
                    Case 1, 6, 8, 9, 11, 13, 15
                        For j = 1 To EntCAD(i).Num
                            FormuleAffine(EntCAD(i).Vertex(j).x, EntCAD(i).Vertex(j).y)
                        Next
                    Case 3, 4, 5
                        FormuleAffine(EntCAD(i).Vertex(1).x, EntCAD(i).Vertex(1).y)
                    Case 7
                        ' Positive TipoLin transforms the whole Vertex array. TipoLin 0, −1 or −2
                        ' transforms only Num vertices. Other negative values leave the geometry
                        ' untouched.
                        If EntCAD(i).TipoLin > 0 Then
                            For j = 1 To EntCAD(i).Vertex.GetUpperBound(0)
                                FormuleAffine(EntCAD(i).Vertex(j).x, EntCAD(i).Vertex(j).y)
                            Next
                        ElseIf EntCAD(i).TipoLin = 0 Or EntCAD(i).TipoLin = -1 Or EntCAD(i).TipoLin = -2 Then
                            For j = 1 To EntCAD(i).Num
                                FormuleAffine(EntCAD(i).Vertex(j).x, EntCAD(i).Vertex(j).y)
                            Next
                        End If
                    Case 10
                        FormuleAffine(EntCAD(i).Vertex(1).x, EntCAD(i).Vertex(1).y)
                    Case 12
                        For j = 1 To 9
                            FormuleAffine(EntCAD(i).Vertex(j).x, EntCAD(i).Vertex(j).y)
                        Next
                    Case 14
                        For j = 1 To 7
                            FormuleAffine(EntCAD(i).Vertex(j).x, EntCAD(i).Vertex(j).y)
                        Next
                End Select
                EntCAD(i).Sel = False
            End If
        Next
        MemUndo.Seek(4, IO.SeekOrigin.Begin)
        MemUndo.Write(NumEntUndo)
        MemUndo.Close()

        ReindirFileUndo()
        MemUndo.Write(System.Convert.ToInt16(98))
        MemUndo.Write(ThpFinCAD)
        MemUndo.Seek(4, IO.SeekOrigin.Current)
        Dim NumPuntiUndo As Integer = 0
        Dim primo_caso As Boolean

        For i = 1 To CubePts.GetCount()
            Dim Pto As CubeDoc.CubePuntoTopo = CubePts.PointByIndex(i)
            CubeLay.LayerByIndex(Pto.Layer)
            If Pto.Sel = True Then
                ' Points of Tipo 2, 102 or 202 are neither moved nor written to undo. They are
                ' only deselected, and one information message is shown at the end however many
                ' there were.
                If PuntoCollegato(Pto) = False Then
                    MemorizzaDatiUndoPuntiTopo(NumPuntiUndo, Pto, i)
                    FormuleAffine(Pto.Pos.x, Pto.Pos.y)
                    Pto.Sel = False
                Else
                    Pto.Sel = False
                    primo_caso = True
                End If
            End If
        Next
        MemUndo.Seek(4, IO.SeekOrigin.Begin)
        MemUndo.Write(NumPuntiUndo)
        MemUndo.Close()

        If primo_caso Then
            MessageBox.Show(MsgLoader.GetMsg(2355), MsgLoader.GetMsg(458), System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
        End If

        TrasfAffineGrafica = True
    End Function

    Private Sub List_scarti_affine_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles List_scarti_affine.SelectedIndexChanged
        Dim nsel As Short
        ' List rows are 0-based and points are 1-based, so row 0 maps to point 1.
        nsel = List_scarti_affine.SelectedIndex + 1

        If Risolta(2) = True Then
            EvidenziaPuntoSel(nsel)
        End If
    End Sub

#End Region

#Region "Routine di Popolamento Tabella"
    ''' <summary>
    ''' The column order must match the sub-item order in PopolaListaPunti: name, three relative
    ''' values, three absolute values and weight.
    ''' </summary>
    Private Sub CostruisceTabella()
        ListaPunti.View = View.Details
        ListaPunti.FullRowSelect = True
        ListaPunti.GridLines = True
        ListaPunti.MultiSelect = False
        ListaPunti.CheckBoxes = True
        ListaPunti.Columns.Add(MsgLoader.GetMsg(1355), 120, HorizontalAlignment.Left) 'Codice
        ListaPunti.Columns.Add(MsgLoader.GetMsg(2254), 88, HorizontalAlignment.Left)
        ListaPunti.Columns.Add(MsgLoader.GetMsg(2255), 88, HorizontalAlignment.Left)
        ListaPunti.Columns.Add(MsgLoader.GetMsg(2256), 88, HorizontalAlignment.Left)
        ListaPunti.Columns.Add(MsgLoader.GetMsg(2257), 88, HorizontalAlignment.Left) ' Est Progetto
        ListaPunti.Columns.Add(MsgLoader.GetMsg(2258), 88, HorizontalAlignment.Left) 'Nord Progetto
        ListaPunti.Columns.Add(MsgLoader.GetMsg(2259), 88, HorizontalAlignment.Left) 'Quota Progetto
        ListaPunti.Columns.Add(MsgLoader.GetMsg(2260), 45, HorizontalAlignment.Left) 'Peso
    End Sub

    ''' <summary>
    ''' Rebuilds one row per point in the order of the 1-based arrays. Item i−1 shows point i, and
    ''' its check box reflects PtiCeck(i).
    ''' </summary>
    Private Sub PopolaListaPunti()
        Dim i As Short

        ListaPunti.Items.Clear()
        For i = 1 To CoordAss.GetUpperBound(0)
            ListaPunti.Items.Add(NomiPti(i))

            ListaPunti.Items(i - 1).SubItems.Add(MyOutFormat(CoordRel(i).x, dec_coord, 0))
            ListaPunti.Items(i - 1).SubItems.Add(MyOutFormat(CoordRel(i).y, dec_coord, 0))
            ListaPunti.Items(i - 1).SubItems.Add(MyOutFormat(CoordRel(i).z, dec_coord, 0))

            ' Sub-items 1–3 hold the relative coordinates and 4–6 the absolute ones. The two
            ' groups are coloured differently to tell them apart.
            ListaPunti.Items(i - 1).SubItems(1).ForeColor = Color.DarkBlue
            ListaPunti.Items(i - 1).SubItems(2).ForeColor = Color.DarkBlue
            ListaPunti.Items(i - 1).SubItems(3).ForeColor = Color.DarkBlue

            ListaPunti.Items(i - 1).SubItems.Add(MyOutFormat(CoordAss(i).x, dec_coord, 0))
            ListaPunti.Items(i - 1).SubItems.Add(MyOutFormat(CoordAss(i).y, dec_coord, 0))
            ListaPunti.Items(i - 1).SubItems.Add(MyOutFormat(CoordAss(i).z, dec_coord, 0))
            ListaPunti.Items(i - 1).SubItems(4).ForeColor = Color.DarkRed
            ListaPunti.Items(i - 1).SubItems(5).ForeColor = Color.DarkRed
            ListaPunti.Items(i - 1).SubItems(6).ForeColor = Color.DarkRed

            ListaPunti.Items(i - 1).SubItems.Add(MyOutFormat(PesiCoord(i), "0.000", 0))

            ListaPunti.Items(i - 1).Checked = PtiCeck(i)
        Next
    End Sub

    ''' <summary>
    ''' Input arrays are 1-based, and element 0 is ignored. The size comes from CoordRelX, so every
    ''' other array must have at least that upper bound. An upper bound of 0 leaves an empty table.
    ''' </summary>
    Public Sub CaricaCoordinate(ByVal CoordRelX() As Double, ByVal CoordRelY() As Double, ByVal CoordRelZ() As Double, _
                                ByVal CoordAssX() As Double, ByVal CoordAssY() As Double, ByVal CoordAssZ() As Double, _
                                ByVal Pesi() As Single, ByVal NomiP() As String)
        Dim i As Short

        ReDim CoordAss(CoordRelX.GetUpperBound(0))
        ReDim CoordRel(CoordRelX.GetUpperBound(0))
        ReDim PesiCoord(CoordRelX.GetUpperBound(0))
        ReDim NomiPti(CoordRelX.GetUpperBound(0))
        ReDim PtiCeck(CoordRelX.GetUpperBound(0))

        For i = 1 To CoordRelX.GetUpperBound(0)
            CoordRel(i).x = CoordRelX(i)
            CoordRel(i).y = CoordRelY(i)
            CoordRel(i).z = CoordRelZ(i)

            CoordAss(i).x = CoordAssX(i)
            CoordAss(i).y = CoordAssY(i)
            CoordAss(i).z = CoordAssZ(i)

            PesiCoord(i) = Pesi(i)
            NomiPti(i) = NomiP(i)

            ' Every loaded point starts checked, whatever its state was before.
            PtiCeck(i) = True
        Next
        PopolaListaPunti()
    End Sub

    ''' <summary>
    ''' The inverse of CaricaCoordinate. It reallocates every ByRef array to the current point count
    ''' and copies the shared arrays back, 1-based. PtiCeck is not returned.
    ''' </summary>
    Public Sub RitornaCoordinate(ByRef NumVC As Short, ByRef CoordRelX() As Double, ByRef CoordRelY() As Double, ByRef CoordRelZ() As Double, _
                                ByRef CoordAssX() As Double, ByRef CoordAssY() As Double, ByRef CoordAssZ() As Double, _
                                ByRef Pesi() As Single, ByRef NomiP() As String)
        Dim j As Short
        NumVC = CoordRel.GetUpperBound(0)
        ReDim CoordAssX(NumVC)
        ReDim CoordAssY(NumVC)
        ReDim CoordAssZ(NumVC)
        ReDim CoordRelX(NumVC)
        ReDim CoordRelY(NumVC)
        ReDim CoordRelZ(NumVC)
        ReDim Pesi(NumVC)
        ReDim NomiP(NumVC)

        For j = 1 To NumVC
            CoordRelX(j) = CoordRel(j).x
            CoordRelY(j) = CoordRel(j).y
            CoordRelZ(j) = CoordRel(j).z

            CoordAssX(j) = CoordAss(j).x
            CoordAssY(j) = CoordAss(j).y
            CoordAssZ(j) = CoordAss(j).z

            Pesi(j) = PesiCoord(j)
            NomiP(j) = NomiPti(j)
        Next
    End Sub

#End Region

#End Region


#End Region

End Class

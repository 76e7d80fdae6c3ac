' Manages the list of control points for a coordinate transformation. Points are held in 1-based
' parallel arrays (CoordRel, CoordAss, PesiCoord, NomiPti, PtiCeck), and array index i matches
' ListaPunti row i-1. Named point sets are saved to, loaded from and deleted from the text file
' listtrasf.tdl in ThpTempDir. Each set is a "[name]" header, a count line, then that many
' Chr(1)-separated point lines. Residual vectors for a chosen transformation are drawn as new
' entities, with the entity count written to the undo stream first. Several buttons close the form
' after setting idPto and TipoOp, which tell the caller what to do next.
Imports CubeDoc.Types

Partial Public Class frm_trasf_coord
    Inherits System.Windows.Forms.Form

    'dichiarazione coord locali

    'variabili private

    Private Sub MemorizzaPuntiCalcolo(ByRef CoRel() As CubeDoc.Types.co3d, ByRef CoAss() As CubeDoc.Types.co3d, ByRef Pesi() As Single)
        'memorizza le coordinate per il calcolo
        Dim i, j As Short

        ' j counts checked rows and indexes the output from 1, leaving index 0 unused. Example:
        ' with five rows and rows 2 and 4 checked, CoRel(1) gets CoordRel(2) and CoRel(2) gets
        ' CoordRel(4). The arrays passed in must have an upper bound of at least the row count.
        j = 0
        For i = 1 To ListaPunti.Items.Count
            If ListaPunti.Items(i - 1).Checked Then
                j = j + 1
                CoRel(j) = CoordRel(i)
                CoAss(j) = CoordAss(i)
                Pesi(j) = PesiCoord(i)
            End If
            'rimetti sfondo normale
            ListaPunti.Items(i - 1).BackColor = SystemColors.Window
        Next i

        ' Shrinking to j makes GetUpperBound(0) equal the number of checked points. If none are
        ' checked the bound is 0, so callers looping from 1 do nothing.
        ReDim Preserve CoRel(j)
        ReDim Preserve CoAss(j)
        ReDim Preserve Pesi(j)
    End Sub
    Private Sub BtnAnnulla_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnAnnulla.Click
        ' The global Annulla flag is set before closing so the code that opened the form can tell
        ' the user cancelled.
        var_global.Annulla = True
        Me.Close()
    End Sub
    Private Sub frm_trasf_coord_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim idif, idif1 As Short

        ' These are the border and title-bar sizes, taken as the difference between the outer size
        ' and the client size.
        idif = Me.Width - Me.ClientRectangle.Width
        idif1 = Me.Height - Me.ClientRectangle.Height

        ' Sizes the form so it just encloses BtnInterrompi's bottom-right corner plus a 9-pixel
        ' margin.
        Me.Width = BtnInterrompi.Left + BtnInterrompi.Width + idif + 9
        Me.Height = BtnInterrompi.Top + BtnInterrompi.Height + idif1 + 9


        If var_global.TabletMode Then
            Me.Top = 0
        End If


        Dim ii As Short
        ' Clears the Risolta flags at indices 1 to 13 each time the form loads.
        For ii = 1 To 13
            Risolta(ii) = False
        Next ii

        'popola le liste
        Call CostruisceTabella()

        'carica file nomi trasformazioni salvati
        Call CaricaNomiTrasf()

        ' Stays False until SalvaPuntiTrasf writes a set.
        TrasfSalvata = False

    End Sub
    Private Sub BtnRisolviAffine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnRisolviAffine.Click
        RisolviAffine()
    End Sub
    ''' <summary>
    ''' Appends one entity record to MemUndo and increments the caller's counter kk. The fields go
    ''' in a fixed order, so any reader must consume them in the same order. Null strings are
    ''' written as "" so every record keeps the same layout.
    ''' </summary>
    Private Sub MemorizzaDatiUndoCAD(ByRef kk As Integer, ByVal EntCAD As CubeDoc.Types.Disegno, ByVal ii As Integer)
        'salva dati in undo

        kk = kk + 1

        var_global.MemUndo.Write(ii)

        var_global.MemUndo.Write(EntCAD.Tipo)
        var_global.MemUndo.Write(EntCAD.Colore)
        var_global.MemUndo.Write(EntCAD.Flag)
        var_global.MemUndo.Write(EntCAD.Layer)
        var_global.MemUndo.Write(EntCAD.Num)
        var_global.MemUndo.Write(EntCAD.NumBlocco)
        var_global.MemUndo.Write(EntCAD.Spessore)
        var_global.MemUndo.Write(EntCAD.TipoLin)
        'stringa disegno
        If IsNothing(EntCAD.Stri) Then
            var_global.MemUndo.Write("")
        Else
            var_global.MemUndo.Write(EntCAD.Stri)
        End If
        'stringhe associate
        If IsNothing(EntCAD.StriNomi) Then
            var_global.MemUndo.Write("")
        Else
            var_global.MemUndo.Write(EntCAD.StriNomi)
        End If

        'salva tutti i vertici
        Dim MaxV As Integer
        ' The upper bound is written before the vertices, and the loop includes index 0. Together
        ' these let a reader rebuild the array with its exact size.
        MaxV = EntCAD.Vertex.GetUpperBound(0)
        var_global.MemUndo.Write(MaxV)
        Dim kVert As Integer
        For kVert = 0 To MaxV
            var_global.MemUndo.Write(EntCAD.Vertex(kVert).x)
            var_global.MemUndo.Write(EntCAD.Vertex(kVert).y)
            var_global.MemUndo.Write(EntCAD.Vertex(kVert).z)
        Next kVert

    End Sub
    ''' <summary>
    ''' Appends one topographic point record to MemUndo in a fixed field order and increments kk.
    ''' Null strings become "" so the layout never changes.
    ''' </summary>
    Private Sub MemorizzaDatiUndoPuntiTopo(ByRef kk As Integer, ByVal Punto As CubeDoc.CubePuntoTopo, ByVal ii As Integer)
        'salva dati in undo
        kk = kk + 1

        var_global.MemUndo.Write(ii)

        var_global.MemUndo.Write(Punto.Nome)
        var_global.MemUndo.Write(Punto.Tipo)
        var_global.MemUndo.Write(Punto.Pos.x)
        var_global.MemUndo.Write(Punto.Pos.y)
        var_global.MemUndo.Write(Punto.Pos.z)
        var_global.MemUndo.Write(Punto.OffsetX)
        var_global.MemUndo.Write(Punto.OffsetY)
        If IsNothing(Punto.Descrizione) Then
            var_global.MemUndo.Write("")
        Else
            var_global.MemUndo.Write(Punto.Descrizione)
        End If
        If IsNothing(Punto.Code) Then
            var_global.MemUndo.Write("")
        Else
            var_global.MemUndo.Write(Punto.Code)
        End If
        var_global.MemUndo.Write(Punto.Simbolo)
        var_global.MemUndo.Write(Punto.ColoreSimb)
        var_global.MemUndo.Write(Punto.ColoreTxt)
        var_global.MemUndo.Write(Punto.DimSimb)
        var_global.MemUndo.Write(Punto.RotSimb)
        var_global.MemUndo.Write(Punto.HFont)
        var_global.MemUndo.Write(Punto.NomeFont)
        var_global.MemUndo.Write(Punto.Layer)
        var_global.MemUndo.Write(Punto.idLibretto)
        If IsNothing(Punto.Risorsa) Then
            var_global.MemUndo.Write("")
        Else
            var_global.MemUndo.Write(Punto.Risorsa)
        End If

        var_global.MemUndo.Write(Punto.sqmX)
        var_global.MemUndo.Write(Punto.sqmY)
        var_global.MemUndo.Write(Punto.sqmZ)

        If IsNothing(Punto.Etichetta) Then
            var_global.MemUndo.Write("")
        Else
            var_global.MemUndo.Write(Punto.Etichetta)
        End If

        'salva vertici simboli
        If Punto.Simbolo > 100 Then
            ' Symbol vertices are written only when Simbolo is above 100 and VertSimb exists;
            ' otherwise nothing follows Etichetta. A reader must repeat this same test to know
            ' whether a count and X/Y pairs come next.
            If Not IsNothing(Punto.VertSimb) Then
                Dim MaxV As Short
                Dim kVert As Short
                MaxV = Punto.VertSimb.GetUpperBound(0)
                var_global.MemUndo.Write(MaxV)

                For kVert = 0 To MaxV
                    var_global.MemUndo.Write(Punto.VertSimb(kVert).X)
                    var_global.MemUndo.Write(Punto.VertSimb(kVert).Y)
                Next kVert

            End If
        End If

    End Sub
    Private Sub ModificaPuntoRelativo()
        ' With nothing selected the user is warned and the form stays open.
        If ListaPunti.SelectedItems.Count = 0 Then
            MessageBox.Show(MsgLoader.GetMsg(2261), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        ' idPto is 1-based, matching the coordinate arrays. TipoOp 1 tells the caller to edit the
        ' relative coordinates of that point.
        idPto = ListaPunti.SelectedItems(0).Index + 1
        TipoOp = 1  'modifica relativo
        Me.Close()
    End Sub
    Private Sub ModificaPuntoAssoluto()

        If ListaPunti.SelectedItems.Count = 0 Then
            MessageBox.Show(MsgLoader.GetMsg(2261), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        idPto = ListaPunti.SelectedItems(0).Index + 1
        ' Same as the relative case, but TipoOp 2 asks the caller to edit the absolute
        ' coordinates.
        TipoOp = 2  'modifica assoluto
        Me.Close()

    End Sub
    Private Sub ModificaPeso()
        If ListaPunti.SelectedItems.Count = 0 Then
            MessageBox.Show(MsgLoader.GetMsg(2261), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        Dim idSel As Short
        Dim StrimmInput As String
        ' idSel is the 0-based row index; PesiCoord uses 1-based indices, hence the +1 below.
        idSel = ListaPunti.SelectedItems(0).Index

        StrimmInput = InputBox(MsgLoader.GetMsg(2262) & " " & ListaPunti.Items.Item(idSel).Text, MsgLoader.GetMsg(2263), "1.00")
        ' An empty reply, from Cancel or a blank entry, leaves the weight as it was.
        If StrimmInput = "" Then Exit Sub

        ' Val reads only the leading number and uses '.' as the decimal separator. The accepted
        ' range excludes both limits. Example: "2.5" is stored as 2.5, while "0" or "abc" (Val
        ' gives 0) shows a warning. After a change the list is rebuilt to show the new weight.
        If Val(StrimmInput) > 0 And Val(StrimmInput) < 9000000 Then
            PesiCoord(idSel + 1) = Val(StrimmInput)
            Call PopolaListaPunti()
        Else
            MessageBox.Show(MsgLoader.GetMsg(2264), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
    End Sub
    Private Sub BtnSelRelative_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSelRelative.Click
        Call ModificaPuntoRelativo()
    End Sub
    Private Sub BtnSelAssolute_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSelAssolute.Click
        Call ModificaPuntoAssoluto()
    End Sub
    Private Sub BtnModifPeso_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnModifPeso.Click
        Call ModificaPeso()
    End Sub
    ''' <summary>
    ''' Returns True only when a set was appended to the file. It returns False for an empty list, a
    ''' cancelled prompt or a duplicate name.
    ''' </summary>
    Private Function SalvaPuntiTrasf() As Boolean
        Dim StrInput As String
        Dim aa As Short

        If ListaPunti.Items.Count = 0 Then
            Return False
        End If

        ' The name given here is the one shown later in ListTrasfSave.
        StrInput = InputBox(MsgLoader.GetMsg(2265), MsgLoader.GetMsg(2266), MsgLoader.GetMsg(2267))

        If StrInput = "" Then
            'annullato
            Return False
        End If

        'sostituzione carattere non valido
        StrInput = StrInput.Replace("[", "_").Replace("]", "_")

        'ricerca se nome file già esiste
        If NomeTrasfEsistente(StrInput) Then
            MessageBox.Show(MsgLoader.GetMsg(2268), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        End If

        'File CSV
        Using StreamWrite As New IO.StreamWriter(var_global.ThpTempDir & "\listtrasf.tdl", True, System.Text.Encoding.Default)

            'scrittura coordinate
            With StreamWrite
                .WriteLine("[" & StrInput & "]")
                ' The count line tells the loading, listing and deleting code how many point lines
                ' follow the header.
                .WriteLine(ListaPunti.Items.Count.ToString.Trim)

                For aa = 1 To ListaPunti.Items.Count
                    ' Each line has ten fields: "*", name, relative x y z, absolute x y z, weight
                    ' and checked flag. Commas become dots so Val can read the numbers back
                    ' whatever the regional decimal separator.
                    StrInput = "*" & Chr(1) & NomiPti(aa) _
                      & Chr(1) & CoordRel(aa).x.ToString.Trim.Replace(",", ".") & Chr(1) & CoordRel(aa).y.ToString.Trim.Replace(",", ".") & Chr(1) & CoordRel(aa).z.ToString.Trim.Replace(",", ".") _
                      & Chr(1) & CoordAss(aa).x.ToString.Trim.Replace(",", ".") & Chr(1) & CoordAss(aa).y.ToString.Trim.Replace(",", ".") & Chr(1) & CoordAss(aa).z.ToString.Trim.Replace(",", ".") _
                      & Chr(1) & PesiCoord(aa).ToString.Trim.Replace(",", ".") & Chr(1) & ListaPunti.Items.Item(aa - 1).Checked.ToString.Trim
                    .WriteLine(StrInput)
                Next aa

                .Close()
            End With
        End Using

        ' Records that at least one set was saved during this session of the form.
        TrasfSalvata = True

        Return True


    End Function
    Private Function NomeTrasfEsistente(ByVal NomeTrasf As String) As Boolean
        Dim aa As Short

        For aa = 1 To ListTrasfSave.Items.Count
            ' Example: " Rilievo " and "rilievo" count as the same name.
            If NomeTrasf.Trim.ToLower = ListTrasfSave.Items(aa - 1).ToString.Trim.ToLower Then
                Return True
            End If
        Next aa

        Return False

    End Function
    ''' <summary>
    ''' Replaces the point arrays with the named set from the file. If points are already listed,
    ''' the user must confirm first.
    ''' </summary>
    Private Sub CaricaPuntiTrasf(ByVal NomeTrasf As String)
        Dim StrEle As String
        Dim aa, nRecord As Short
        Dim Errore As Boolean

        If ListaPunti.Items.Count > 0 Then
            If MessageBox.Show(MsgLoader.GetMsg(2269) & " " & NomeTrasf & " ?", MsgLoader.GetMsg(2270), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then Exit Sub
        End If

        'apre file CSV
        If Not IO.File.Exists(var_global.ThpTempDir & "\listtrasf.tdl") Then
            MessageBox.Show(MsgLoader.GetMsg(2271), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        Using StreamRead As New IO.StreamReader(var_global.ThpTempDir & "\listtrasf.tdl", System.Text.Encoding.Default)

            With StreamRead

                Do While Not (.EndOfStream())

                    StrEle = .ReadLine

                    If StrEle.StartsWith("[") Then
                        StrEle = StrEle.Replace("[", "").Replace("]", "")

                        ' Unlike NomeTrasfEsistente, this match is exact and case-sensitive. The
                        ' name reaches here already trimmed by the caller.
                        If StrEle = NomeTrasf Then
                            Errore = False
                            ' These hold the current arrays. The ReDim statements below create new
                            ' arrays, so the old ones survive for the restore in the Catch block.
                            Dim VecchiAss() As co3d = CoordAss
                            Dim VecchiRel() As co3d = CoordRel
                            Dim VecchiPesi() As Single = PesiCoord
                            Dim VecchiNomi() As String = NomiPti
                            Dim VecchiCeck() As Boolean = PtiCeck

                            Try

                                StrEle = .ReadLine
                                ' A non-numeric count makes CInt throw, which jumps straight to
                                ' the Catch block.
                                nRecord = CInt(StrEle)
                                ReDim CoordAss(nRecord)
                                ReDim CoordRel(nRecord)
                                ReDim PesiCoord(nRecord)
                                ReDim NomiPti(nRecord)
                                ReDim PtiCeck(nRecord)

                                'acquisice coordinate
                                For aa = 1 To nRecord
                                    StrEle = .ReadLine
                                    ' Lines with fewer than ten fields are skipped, leaving that
                                    ' index at its defaults: zero coordinates, no name and
                                    ' unchecked. Since "*" is field 0, indices 1 to 9 follow the
                                    ' saved field order.
                                    If estrai(Chr(1), StrEle) >= 10 Then
                                        NomiPti(aa) = StrEstr(1)
                                        CoordRel(aa).x = Val(StrEstr(2))
                                        CoordRel(aa).y = Val(StrEstr(3))
                                        CoordRel(aa).z = Val(StrEstr(4))
                                        CoordAss(aa).x = Val(StrEstr(5))
                                        CoordAss(aa).y = Val(StrEstr(6))
                                        CoordAss(aa).z = Val(StrEstr(7))
                                        PesiCoord(aa) = Val(StrEstr(8))
                                        ' CBool accepts the "True"/"False" text written by
                                        ' SalvaPuntiTrasf.
                                        PtiCeck(aa) = CBool(StrEstr(9))
                                    End If
                                Next aa

                                ' Only the first set with this name is loaded; any later
                                ' duplicates in the file are never reached.
                                Exit Do

                            Catch ex As Exception
                                MessageBox.Show(MsgLoader.GetMsg(2272) & Chr(13) & Chr(10) & ex.Message, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                ' The previous arrays are put back so that they still match the
                                ' list, which is not repopulated.
                                CoordAss = VecchiAss
                                CoordRel = VecchiRel
                                PesiCoord = VecchiPesi
                                NomiPti = VecchiNomi
                                PtiCeck = VecchiCeck
                                Errore = True
                                Exit Do
                            End Try

                        End If
                    End If

                Loop

                .Close()
            End With
        End Using

        ' This also runs when no header matched; the arrays are then unchanged and the list is
        ' simply rebuilt.
        If Not Errore Then
            Call PopolaListaPunti()
        End If

    End Sub
    ''' <summary>
    ''' Rebuilds the combo with a placeholder first, then every set name in file order. It selects
    ''' index 0 so the placeholder is shown.
    ''' </summary>
    Private Sub CaricaNomiTrasf()

        'toglie cosa caricata prima
        ListTrasfSave.Items.Clear()
        ListTrasfSave.Items.Add(MsgLoader.GetMsg(2273))

        If IO.File.Exists(var_global.ThpTempDir & "\listtrasf.tdl") Then
            Dim StrEle As String

            Using StreamRead As New IO.StreamReader(var_global.ThpTempDir & "\listtrasf.tdl", System.Text.Encoding.Default)

                With StreamRead

                    Do While Not (.EndOfStream())

                        StrEle = .ReadLine

                        ' Only header lines start with "["; point lines start with "*" and count
                        ' lines are digits, so neither matches.
                        If StrEle.StartsWith("[") Then
                            StrEle = StrEle.Replace("[", "").Replace("]", "")

                            ListTrasfSave.Items.Add(StrEle)

                        End If

                    Loop

                End With
            End Using
        End If

        ListTrasfSave.SelectedIndex = 0

    End Sub
    ''' <summary>
    ''' Deletes a named set by copying every other set to listtrasf.tmp and then replacing
    ''' listtrasf.tdl with that file.
    ''' </summary>
    Private Sub CancellaPuntiTrasf(ByVal NomeTrasf As String)
        Dim StrEle As String

        If MessageBox.Show(MsgLoader.GetMsg(2274) & " " & NomeTrasf & "? " & MsgLoader.GetMsg(2275), MsgLoader.GetMsg(2276), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then Exit Sub

        Dim Errore As Boolean

        If Not IO.File.Exists(var_global.ThpTempDir & "\listtrasf.tdl") Then
            MessageBox.Show(MsgLoader.GetMsg(2271), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        Using StreamReadTrasf As New IO.StreamReader(var_global.ThpTempDir & "\listtrasf.tdl", System.Text.Encoding.Default)

            With StreamReadTrasf
                Errore = False

                Do While Not (.EndOfStream())

                    StrEle = .ReadLine

                    If StrEle.StartsWith("[") Then
                        StrEle = StrEle.Replace("[", "").Replace("]", "")

                        ' For the set being deleted, the header is skipped but its count and point
                        ' lines are not read here. The outer loop then reads them as ordinary
                        ' lines and drops them, since none starts with "[".
                        If StrEle <> NomeTrasf Then

                            Try
                                'File CSV
                                Using StreamWriteTrasf = New IO.StreamWriter(var_global.ThpTempDir & "\listtrasf.tmp", True, System.Text.Encoding.Default)

                                    'scrittura inizio
                                    StreamWriteTrasf.WriteLine("[" & StrEle & "]")

                                    'numero punti
                                    StrEle = .ReadLine
                                    Dim maxV As Short
                                    ' The count says how many following lines to copy unchanged.
                                    maxV = CInt(StrEle)
                                    StreamWriteTrasf.WriteLine(StrEle)

                                    'scrittura coordinate
                                    Dim jj As Integer
                                    For jj = 1 To maxV
                                        StrEle = .ReadLine()
                                        StreamWriteTrasf.WriteLine(StrEle)
                                    Next jj

                                    StreamWriteTrasf.Close()

                                End Using

                            Catch ex As Exception
                                MessageBox.Show(MsgLoader.GetMsg(2277) & Chr(13) & Chr(10) & ex.Message, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                Errore = True
                                Exit Do
                            End Try

                        End If
                    End If

                Loop

                .Close()
            End With
        End Using

        ' On an error the temporary file is discarded and listtrasf.tdl is left as it was.
        If Errore Then
            If IO.File.Exists(var_global.ThpTempDir & "\listtrasf.tmp") Then
                IO.File.Delete(var_global.ThpTempDir & "\listtrasf.tmp")
            End If

        ElseIf IO.File.Exists(var_global.ThpTempDir & "\listtrasf.tmp") Then
            IO.File.Copy(var_global.ThpTempDir & "\listtrasf.tmp", var_global.ThpTempDir & "\listtrasf.tdl", True)
            IO.File.Delete(var_global.ThpTempDir & "\listtrasf.tmp")

        ElseIf IO.File.Exists(var_global.ThpTempDir & "\listtrasf.tdl") Then
            IO.File.Delete(var_global.ThpTempDir & "\listtrasf.tdl")

        End If

        If Not Errore Then
            ' Reloading the names removes the deleted set from the combo.
            Call CaricaNomiTrasf()
        End If

    End Sub
    Private Sub BtnSaveTrasf_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSaveTrasf.Click
        Dim aa As Boolean
        ' The result is not used; the combo is reloaded in every case, so a newly saved name
        ' appears.
        aa = SalvaPuntiTrasf()

        'carica file nomi trasformazioni salvati
        CaricaNomiTrasf()

    End Sub
    Private Sub BtnOpenTrasf_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOpenTrasf.Click
        Dim StrInput As String
        ' The loaded set is the one named by the combo's current text.
        StrInput = ListTrasfSave.Text.Trim

        If StrInput = "" Then
            Exit Sub
        End If

        Call CaricaPuntiTrasf(StrInput)


    End Sub
    Private Sub BtnCancTrasf_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCancTrasf.Click
        Dim strinput As String
        strinput = ListTrasfSave.Text.Trim

        If strinput = "" Then
            Exit Sub
        End If

        CancellaPuntiTrasf(strinput)
    End Sub

    Private Sub AggiungiNuoviPunti()
        ' idPto 0 and TipoOp 3 tell the caller to add new points rather than edit an existing one.
        idPto = 0
        TipoOp = 3  'aggiungi nuovi punti
        Me.Close()
    End Sub
    Private Sub BtnAggPti_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnAggPti.Click
        AggiungiNuoviPunti()
    End Sub

    'funzioni di trasformazione

    Private Sub DisegnaResidui(ByVal Tipo As Short)
        Dim ele As CubeDoc.Types.Disegno
        Dim Ent As CubeDoc.CubeEntDisPianta
        Dim Max As Integer
        Dim Xval, Yval As Double
        Dim ii As Short
        Dim ValResid As Single

        Ent = var_global.getActiveDocument.GetEntDisPianta
        ' Max is the entity count before any residual lines are added. It is written to the undo
        ' stream together with a flag and ThpFinCAD.
        Max = Ent.GetCount

        var_global.ReindirFileUndo()
        var_global.MemUndo.Write(System.Convert.ToInt16(1)) 'inserisce un flag che verrà cancellato al primo cancella undo
        var_global.MemUndo.Write(var_global.ThpFinCAD)
        var_global.MemUndo.Write(Max)
        var_global.MemUndo.Close()

        ' Sized to hold every row; MemorizzaPuntiCalcolo then shrinks the arrays to the checked
        ' points only.
        Dim CoRel(CoordRel.GetUpperBound(0)) As CubeDoc.Types.co3d
        Dim CoAss(CoordRel.GetUpperBound(0)) As CubeDoc.Types.co3d
        Dim Pesi(CoordRel.GetUpperBound(0)) As Single

        Call MemorizzaPuntiCalcolo(CoRel, CoAss, Pesi) 'memorizza le coordinate per il calcolo


        For ii = 1 To CoRel.GetUpperBound(0)
            Xval = CoRel(ii).x
            Yval = CoRel(ii).y

            ' Xval and Yval go to the Formule routine and are read afterwards as the computed
            ' point. Tipo 1 is barycentric with TxtFattResBar and 2 is affine with TxtFattResAff.
            ' Tipo 3 to 6 are polynomials of degree 2 to 5 and share TxtFattResPoli. Any other
            ' value leaves Xval and Yval at the relative coordinates.
            Select Case Tipo
                Case 1
                    Call FormuleBaric(Xval, Yval)
                    ValResid = Val(TxtFattResBar.Text)

                Case 2
                    Call FormuleAffine(Xval, Yval)
                    ValResid = Val(TxtFattResAff.Text)

                Case 3
                    Call FormulePolin2G(Xval, Yval)
                    ValResid = Val(TxtFattResPoli.Text)

                Case 4
                    Call FormulePolin3G(Xval, Yval)
                    ValResid = Val(TxtFattResPoli.Text)

                Case 5
                    Call FormulePolin4G(Xval, Yval)
                    ValResid = Val(TxtFattResPoli.Text)

                Case 6
                    Call FormulePolin5G(Xval, Yval)
                    ValResid = Val(TxtFattResPoli.Text)

            End Select

            ' A factor of zero or less, or unparsable text (Val gives 0), falls back to 1000.
            If ValResid <= 0 Then
                ValResid = 1000
            End If

            'Scrive file
            ele = Ent.AddNewEntityOfType(1)

            'Assegna i punti all'entità
            ele.Tipo = 1
            ele.Layer = LayerActive
            ' This gives indices 0 to 2; only 1 and 2 are filled, matching Num = 2.
            ReDim ele.Vertex(2)

            ele.Vertex(1).x = CoAss(ii).x
            ele.Vertex(1).y = CoAss(ii).y
            ' The second vertex is the absolute point minus the residual times the factor.
            ' Example: an absolute x of 100, a computed x of 100.02 and a factor of 1000 give 100
            ' - (-0.02 × 1000) = 120.
            ele.Vertex(2).x = CoAss(ii).x - (CoAss(ii).x - Xval) * ValResid
            ele.Vertex(2).y = CoAss(ii).y - (CoAss(ii).y - Yval) * ValResid
            ele.Flag = 0
            ele.Num = 2
            ele.Colore = -1
            ele.TipoLin = -1
            ele.Spessore = -1


        Next ii

    End Sub
    Private Sub BtnInterrompi_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnInterrompi.Click
        ' Only sets the shared Interrompi flag.
        Interrompi = True
    End Sub
    ''' <summary>
    ''' iSel counts checked rows only, the same numbering MemorizzaPuntiCalcolo gives the
    ''' calculation arrays, so a calculation index maps back to its row. Example: with rows 1 and 3
    ''' checked, iSel 2 highlights row 3 in gold and resets every other row.
    ''' </summary>
    Private Sub EvidenziaPuntoSel(ByVal iSel As Short)
        Dim aa, jj As Short

        jj = 0

        For aa = 1 To ListaPunti.Items.Count
            If ListaPunti.Items.Item(aa - 1).Checked Then
                jj = jj + 1

                If jj = iSel Then
                    ListaPunti.Items.Item(aa - 1).BackColor = Color.Gold
                Else
                    ListaPunti.Items.Item(aa - 1).BackColor = SystemColors.Window

                End If
            Else
                ListaPunti.Items.Item(aa - 1).BackColor = SystemColors.Window

            End If
        Next aa

    End Sub
    Private Sub CancellaRigheEvidenziate()
        Dim aa As Short

        For aa = 1 To ListaPunti.Items.Count
            ListaPunti.Items.Item(aa - 1).BackColor = SystemColors.Window
        Next aa

    End Sub
    Private Sub TabTrasf_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabTrasf.SelectedIndexChanged
        ' Switching tabs clears any gold highlight left on the rows.
        Call CancellaRigheEvidenziate()
    End Sub

End Class

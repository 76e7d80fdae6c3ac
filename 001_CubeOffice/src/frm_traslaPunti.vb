''' <summary>
''' A dialog that lists the measurement books in a grid. It then moves the topographic points of the
''' active document by an offset, a scale per axis and a swap of axes. It acts on every point, or
''' only on the points of the books ticked in the grid. Load fills the grid from the shared
''' LibrettiMisure array and sets neutral defaults, and CellClick and the all-points box keep the
''' tick column and the check box in step. btnAvanti writes an undo record for each point through
''' MemorizzaDatiUndoPuntiTopo, changes the points, updates the shared bounds MinX, MinY, MaxX and
''' MaxY, sets Modifica and hides the form. Both buttons hide the form rather than close it.
''' </summary>
Public Class frm_traslaPunti

    ''' <summary>
    ''' Number of points taken at load; the transform loop walks the point indexes 1 to this count.
    ''' </summary>
    Dim Totelem As Integer
    ''' <summary>
    ''' doc, layers and puntiTopo are fetched when the form object is built, so they refer to the
    ''' document that was active at that moment.
    ''' </summary>
    Dim doc As CubeDoc.CubeDocument = getActiveDocument()
    Dim layers As CubeDoc.CubeLayers = doc.GetLayers()
    Dim puntiTopo As CubeDoc.CubePuntiTopo = doc.GetPuntiTopo()

    ''' <summary>
    ''' Set True only after a transform has been applied and its undo record has been closed; Load
    ''' resets it to False.
    ''' </summary>
    Public Modifica As Boolean

    ''' <summary>
    ''' LibrettiMisure is read from index 1, so book j lands in grid row j-1; CellClick and the book
    ''' filter in btnAvanti rely on this mapping.
    ''' </summary>
    Private Sub frm_traslaPunti_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ApplicaMessaggi()
        Modifica = False

        Dim i As Integer

        i = 0
        Me.Cursor = Cursors.WaitCursor
        ' The shared Annulla flag is cleared on each load, so a cancel from an earlier showing
        ' does not carry over.
        Annulla = False

        Dim Sfondo As Boolean
        Dim NumPunti As Integer

        Sfondo = True

        For j As Integer = 1 To LibrettiMisure.GetUpperBound(0)
            NumPunti = 0
            ' Points per book are the sum of the upper bounds of each station's or field book's
            ' name array; for example, two GPS stations with upper bounds 4 and 6 give 10.
            Select Case LibrettiMisure(j).TipoTrasfGPS
                Case 0, 2
                    For Stazioni As Integer = 1 To LibrettiMisure(j).PuntiGPS.GetUpperBound(0)
                        NumPunti = NumPunti + LibrettiMisure(j).PuntiGPS(Stazioni).gpsNomiP.GetUpperBound(0)
                    Next Stazioni

                Case 1
                    For Fieldbook As Integer = 1 To LibrettiMisure(j).FieldBook.GetUpperBound(0)
                        NumPunti = NumPunti + LibrettiMisure(j).FieldBook(Fieldbook).NomePunto.GetUpperBound(0)
                    Next Fieldbook
            End Select

            DataGridViewLibretti.Rows.Add()
            i = i + 1

            If LibrettiMisure(j).Param1 = 0 Then
                DataGridViewLibretti.Rows(i - 1).Cells(0).Value = My.Resources.layer_on
            Else
                DataGridViewLibretti.Rows(i - 1).Cells(0).Value = My.Resources.layer_off
            End If

            DataGridViewLibretti.Rows(i - 1).Cells(1).Value = LibrettiMisure(j).Titolo

            Select Case LibrettiMisure(j).TipoTrasfGPS
                Case 0, 2
                    DataGridViewLibretti.Rows(i - 1).Cells(2).Value = "GPS"
                    ' Column 3 shows the number of stations or field books, taken as the upper
                    ' bound of the matching array.
                    DataGridViewLibretti.Rows(i - 1).Cells(3).Value = Val(LibrettiMisure(j).PuntiGPS.GetUpperBound(0))
                Case 1
                    DataGridViewLibretti.Rows(i - 1).Cells(2).Value = MsgLoader.GetMsg(1633)
                    DataGridViewLibretti.Rows(i - 1).Cells(3).Value = Val(LibrettiMisure(j).FieldBook.GetUpperBound(0))
            End Select

            DataGridViewLibretti.Rows(i - 1).Cells(4).Value = Val(NumPunti)

            ' Rows alternate white and yellow, starting with white.
            If Sfondo = True Then
                DataGridViewLibretti.Rows(i - 1).DefaultCellStyle.BackColor = Color.White
                Sfondo = False
            Else
                DataGridViewLibretti.Rows(i - 1).DefaultCellStyle.BackColor = Color.Yellow
                Sfondo = True
            End If

            ' The tick column ends as True for every listed book, and this is the value that
            ' CellClick and btnAvanti test.
            DataGridViewLibretti.Rows(i - 1).Cells(0).Value = True
        Next

        'Aggiungo altre righe vuote
        For x As Integer = i + 1 To i + 10
            ' Ten spare rows follow the books; CellClick ignores them because their index is past
            ' the book count.
            DataGridViewLibretti.Rows.Add()
        Next

        Me.Cursor = Cursors.Default
        DataGridViewLibretti.FirstDisplayedScrollingRowIndex = 0

        Totelem = puntiTopo.GetCount()

        ' If this changes the box, its CheckedChanged handler sets every book's cell to False, so
        ' the form opens with all points chosen and no single book ticked.
        chk_tuttipunti.Checked = True

        Dim valore As Double

        valore = 0

        ' The defaults are neutral: zero offsets, unit scale factors and the xyq axis order, which
        ' btnAvanti treats as nothing to do.
        txt_coord_x.Text = MyOutFormat(valore, dec_coord, 0)
        txt_coord_y.Text = MyOutFormat(valore, dec_coord, 0)
        txt_coord_z.Text = MyOutFormat(valore, dec_coord, 0)

        valore = 1

        txt_fats_x.Text = MyOutFormat(valore, dec_coord, 0)
        txt_fats_y.Text = MyOutFormat(valore, dec_coord, 0)
        txt_fats_z.Text = MyOutFormat(valore, dec_coord, 0)

        rdb_xyq.Checked = True

    End Sub

    ''' <summary>
    ''' Sets the captions from the message table by fixed ids, so the form shows the loaded
    ''' language.
    ''' </summary>
    Private Sub ApplicaMessaggi()

        'Messaggi form traslazione punti
        lbl_coordx.Text = MsgLoader.GetMsg(2484)
        lbl_coordz.Text = MsgLoader.GetMsg(2485)
        lbl_coordy.Text = MsgLoader.GetMsg(2486)
        FQ.Text = MsgLoader.GetMsg(2487)
        LabelFY.Text = MsgLoader.GetMsg(2488)
        LabelFX.Text = MsgLoader.GetMsg(2489)
        GroupBoxCambio.Text = MsgLoader.GetMsg(2490)
        rdb_qyx.Text = MsgLoader.GetMsg(2491)
        rdb_qxy.Text = MsgLoader.GetMsg(2492)
        rdb_yqx.Text = MsgLoader.GetMsg(2493)
        rdb_xqy.Text = MsgLoader.GetMsg(2494)
        rdb_yxq.Text = MsgLoader.GetMsg(2495)
        rdb_xyq.Text = MsgLoader.GetMsg(2496)
        btnAnnulla.Text = MsgLoader.GetMsg(1324)
        btnAvanti.Text = MsgLoader.GetMsg(1634)

        lbl_libretti.Text = MsgLoader.GetMsg(2497)
        chk_tuttipunti.Text = MsgLoader.GetMsg(2431)
        ColonnaLibretto.HeaderText = MsgLoader.GetMsg(938)
        ColonnaTipo.HeaderText = MsgLoader.GetMsg(1635)
        ColonnaStazioni.HeaderText = MsgLoader.GetMsg(1636)
        ColonnaPunti.HeaderText = MsgLoader.GetMsg(1482)
        Me.Text = MsgLoader.GetMsg(2482)

    End Sub

    Private Sub btnAnnulla_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAnnulla.Click
        ' Only flags the cancel and hides the form; no point is touched and Modifica stays False.
        Annulla = True
        Me.Hide()
    End Sub

    Private Sub btnAvanti_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAvanti.Click
        Dim coord_x As Double
        Dim coord_y As Double
        Dim coord_z As Double
        Dim cambio_x As Double
        Dim cambio_y As Double
        Dim cambio_z As Double

        ' Val reads a number with a point as the decimal mark, so a decimal comma is turned into a
        ' point first: "12,5" becomes 12.5. Text that Val cannot read yields 0, and for a scale
        ' box that counts as a change.
        coord_x = Val(txt_coord_x.Text.Trim.Replace(",", "."))
        coord_y = Val(txt_coord_y.Text.Trim.Replace(",", "."))
        coord_z = Val(txt_coord_z.Text.Trim.Replace(",", "."))
        cambio_x = Val(txt_fats_x.Text.Trim.Replace(",", "."))
        cambio_y = Val(txt_fats_y.Text.Trim.Replace(",", "."))
        cambio_z = Val(txt_fats_z.Text.Trim.Replace(",", "."))

        ' Points are changed only when something differs from the neutral defaults: an offset that
        ' is not zero, a scale that is not 1, or an axis order other than xyq. Otherwise the form
        ' just hides and Modifica stays False.
        If coord_x <> 0 Or _
           coord_y <> 0 Or _
           coord_z <> 0 Or _
           cambio_x <> 1 Or _
           cambio_y <> 1 Or _
           cambio_z <> 1 Or _
           rdb_qxy.Checked = True Or _
           rdb_qyx.Checked = True Or _
           rdb_xqy.Checked = True Or _
           rdb_yqx.Checked = True Or _
           rdb_yxq.Checked = True Then

            If MessageBox.Show(MsgLoader.GetMsg(2500), _
                               MsgLoader.GetMsg(458), _
                               MessageBoxButtons.YesNo, _
                               MessageBoxIcon.Question) = DialogResult.Yes Then

                Try

                    Me.Cursor = Cursors.WaitCursor
                    ' The undo record starts with kind 54 and ThpFinCAD, then skips four bytes;
                    ' the count is written after the loop.
                    ReindirFileUndo()

                    MemUndo.Write(CType(54, Int16))
                    MemUndo.Write(ThpFinCAD)
                    MemUndo.Seek(4, IO.SeekOrigin.Current)

                    Dim kk As Integer = 0
                    Dim i As Integer

                    ' FattoMinMax is shared state; clearing it makes the first changed point both
                    ' the scale origin and the first bound values.
                    FattoMinMax = False

                    Dim point As CubeDoc.CubePuntoTopo

                    For i = 1 To Totelem

                        point = puntiTopo.PointByIndex(i)
                        ' The undo data is written for every point before the selection test, so
                        ' kk counts all points, including those that are left unchanged.
                        MemorizzaDatiUndoPuntiTopo(kk, point, i)

                        If chk_tuttipunti.Checked = False Then
                            Dim Scelto As Boolean = False
                            For z As Integer = 1 To LibrettiMisure.GetUpperBound(0)
                                ' A point is kept when its idLibretto equals the number of a book
                                ' whose cell is True, where book z is grid row z-1. A point whose
                                ' idLibretto matches no ticked book is skipped.
                                If DataGridViewLibretti.Rows(z - 1).Cells(0).Value = True Then
                                    If point.idLibretto = z Then
                                        Scelto = True
                                        Exit For
                                    End If
                                End If
                            Next
                            ' Points of the books not chosen are left as they are.
                            If Not Scelto Then Continue For
                        End If

                        'ESEGUO LA SOMMA DEI VALORI
                        Dim x1 As Double
                        Dim y1 As Double
                        Dim z1 As Double

                        x1 = point.Pos.x
                        y1 = point.Pos.y
                        z1 = point.Pos.z

                        x1 = x1 + coord_x
                        y1 = y1 + coord_y
                        z1 = z1 + coord_z

                        'ESEGUO LA SOVRAPPOSIONE DEL CUBO
                        Dim TrasX As Double
                        Dim TrasY As Double
                        Dim TrasZ As Double

                        ' The first point changed seeds the scale origin.
                        If FattoMinMax = False Then
                            TrasX = x1
                            TrasY = y1
                            TrasZ = z1
                        Else
                            ' Scaling is about the first changed point's translated position, kept
                            ' in TrasX, TrasY and TrasZ across passes, because a VB block local
                            ' without an initializer keeps its value. Example: origin x is 10, the
                            ' next point is translated to 13 and the factor is 2, so 10 + 3*2 =
                            ' 16. The first point itself is not scaled.
                            If cambio_x <> 1 Then
                                'FATTORE DI SCALA DELLE X
                                x1 = TrasX + (x1 - TrasX) * cambio_x
                            End If

                            If cambio_y <> 1 Then
                                'FATTORE DI SCALA DELLE Y
                                y1 = TrasY + (y1 - TrasY) * cambio_y
                            End If

                            If cambio_z <> 1 Then
                                'FATTORE DI SCALA DELLE Z
                                z1 = TrasZ + (z1 - TrasZ) * cambio_z
                            End If
                        End If

                        'ESEGUO IL CAMBIO DI ASSI CARIANDO LE RISPETTIVE COORDINATE
                        If rdb_xyq.Checked = True Then

                            ' Each branch rebuilds Pos three times, changing one component per
                            ' step and reading the others back from Pos. The result is one
                            ' arrangement of x1, y1 and z1, which here is the unchanged order.
                            point.Pos = New CubeDoc.Types.co3d(x1, point.Pos.y, point.Pos.z)
                            point.Pos = New CubeDoc.Types.co3d(point.Pos.x, y1, point.Pos.z)
                            point.Pos = New CubeDoc.Types.co3d(point.Pos.x, point.Pos.y, z1)

                        End If

                        If rdb_qxy.Checked = True Then

                            ' qxy puts z1 in X, x1 in Y and y1 in Z; for example, (1,2,3) becomes
                            ' (3,1,2).
                            point.Pos = New CubeDoc.Types.co3d(z1, point.Pos.y, point.Pos.z)
                            point.Pos = New CubeDoc.Types.co3d(point.Pos.x, x1, point.Pos.z)
                            point.Pos = New CubeDoc.Types.co3d(point.Pos.x, point.Pos.y, y1)

                        End If

                        If rdb_qyx.Checked = True Then

                            ' qyx gives (z1, y1, x1), so (1,2,3) becomes (3,2,1).
                            point.Pos = New CubeDoc.Types.co3d(z1, point.Pos.y, point.Pos.z)
                            point.Pos = New CubeDoc.Types.co3d(point.Pos.x, y1, point.Pos.z)
                            point.Pos = New CubeDoc.Types.co3d(point.Pos.x, point.Pos.y, x1)

                        End If


                        If rdb_xqy.Checked = True Then

                            ' xqy gives (x1, z1, y1), so (1,2,3) becomes (1,3,2).
                            point.Pos = New CubeDoc.Types.co3d(x1, point.Pos.y, point.Pos.z)
                            point.Pos = New CubeDoc.Types.co3d(point.Pos.x, z1, point.Pos.z)
                            point.Pos = New CubeDoc.Types.co3d(point.Pos.x, point.Pos.y, y1)

                        End If

                        If rdb_yqx.Checked = True Then

                            ' yqx gives (y1, z1, x1), so (1,2,3) becomes (2,3,1).
                            point.Pos = New CubeDoc.Types.co3d(y1, point.Pos.y, point.Pos.z)
                            point.Pos = New CubeDoc.Types.co3d(point.Pos.x, z1, point.Pos.z)
                            point.Pos = New CubeDoc.Types.co3d(point.Pos.x, point.Pos.y, x1)

                        End If

                        If rdb_yxq.Checked = True Then

                            ' yxq gives (y1, x1, z1), so (1,2,3) becomes (2,1,3).
                            point.Pos = New CubeDoc.Types.co3d(y1, point.Pos.y, point.Pos.z)
                            point.Pos = New CubeDoc.Types.co3d(point.Pos.x, x1, point.Pos.z)
                            point.Pos = New CubeDoc.Types.co3d(point.Pos.x, point.Pos.y, z1)

                        End If

                        ' The bounds cover only X and Y of the changed points, measured after the
                        ' axis swap.
                        If FattoMinMax = False Then
                            MinX = point.Pos.x
                            MinY = point.Pos.y
                            MaxX = point.Pos.x
                            MaxY = point.Pos.y
                            FattoMinMax = True
                        Else
                            If point.Pos.x < MinX Then
                                MinX = point.Pos.x
                            End If
                            If point.Pos.y < MinY Then
                                MinY = point.Pos.y
                            End If
                            If point.Pos.x > MaxX Then
                                MaxX = point.Pos.x
                            End If
                            If point.Pos.y > MaxY Then
                                MaxY = point.Pos.y
                            End If
                        End If
                    Next

                    ' Once every point is recorded, the count kk is written at byte offset 4 from
                    ' the start, and then the stream is closed.
                    MemUndo.Seek(4, IO.SeekOrigin.Begin)
                    MemUndo.Write(kk)

                    MemUndo.Close()

                    Modifica = True

                    Me.Cursor = Cursors.Default

                    Me.Hide()

                Catch ex As Exception
                    Me.Cursor = Cursors.Default
                    ' The error is shown and the form stays open with Modifica False; points
                    ' changed before the error keep their new positions.
                    MessageBox.Show(ex.Message, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try

            End If

        Else
            Me.Hide()
        End If
    End Sub

    ''' <summary>
    ''' Appends one point's data to MemUndo, tagged with its index ii, and raises kk by reference.
    ''' The order of the writes is the layout of the record.
    ''' </summary>
    Private Sub MemorizzaDatiUndoPuntiTopo(ByRef kk As Integer, ByVal Punto As CubeDoc.CubePuntoTopo, ByVal ii As Integer)

        kk = kk + 1
        MemUndo.Write(ii)
        MemUndo.Write(Punto.Nome)
        MemUndo.Write(Punto.Tipo)
        MemUndo.Write(Punto.Pos.x)
        MemUndo.Write(Punto.Pos.y)
        MemUndo.Write(Punto.Pos.z)
        MemUndo.Write(Punto.OffsetX)
        MemUndo.Write(Punto.OffsetY)

        ' Missing strings are written as empty, so every record has a value in each string slot.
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

        ' The vertex list is written only when Simbolo is above 100 and VertSimb is set: first the
        ' upper bound as a Short, then X,Y pairs from index 0 up to it. An upper bound of 3 writes
        ' four pairs, and other symbols write nothing here.
        If Punto.Simbolo > 100 AndAlso Not IsNothing(Punto.VertSimb) Then
            Dim jj As Short
            Dim tempVertSimb As Short = CType(Punto.VertSimb.GetUpperBound(0), Short)
            MemUndo.Write(tempVertSimb)
            For jj = 0 To tempVertSimb
                MemUndo.Write(Punto.VertSimb(jj).X)
                MemUndo.Write(Punto.VertSimb(jj).Y)
            Next
        End If
    End Sub

    Private Sub chk_tuttipunti_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_tuttipunti.CheckedChanged
        ' Checking the box clears every book's cell; unchecking it leaves the cells as they are.
        If chk_tuttipunti.Checked = True Then
            For libretto As Integer = 1 To LibrettiMisure.GetUpperBound(0)
                DataGridViewLibretti.Rows(libretto - 1).Cells(0).Value = False
            Next
        End If
    End Sub

    Private Sub DataGridViewLibretti_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridViewLibretti.CellContentClick

    End Sub

    Private Sub DataGridViewLibretti_CellClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridViewLibretti.CellClick
        Dim row As Integer = e.RowIndex
        Dim Colonna As Integer = e.ColumnIndex

        ' Header clicks (row -1) and the spare rows past the book count are ignored. A click
        ' anywhere in a book row toggles that row's cell 0.
        If row >= 0 Then
            If row <= LibrettiMisure.GetUpperBound(0) - 1 Then
                If DataGridViewLibretti.Rows(row).Cells(0).Value = True Then
                    DataGridViewLibretti.Rows(row).Cells(0).Value = False
                Else
                    DataGridViewLibretti.Rows(row).Cells(0).Value = True
                    ' Ticking a book unchecks the all-points box so that the book filter in
                    ' btnAvanti applies. This does not clear the cells, since the box's handler
                    ' acts only when it becomes checked.
                    chk_tuttipunti.Checked = False
                End If

            End If
        End If

    End Sub
End Class

''' <summary>
''' Lists every measurement book of LibrettiMisure in a grid, lets the user switch a book's Param1
''' flag by clicking its icon, or mark one book for deletion by right-clicking, and on Avanti writes
''' those choices into the active document's topographic points by setting the sign of each point's
''' Tipo. Load fills the grid and stores the point count in Totelem, which SelezionaTopo uses as its
''' loop bound, so Load must run before Avanti. Results reach the caller through the public fields
''' CancellaLibretto and LibrettoSelezionato and the shared Annulla flag. Avanti and the delete path
''' hide the form instead of closing it, so those fields stay readable.
''' </summary>
Public Class frm_controlloLavori

    ''' <summary>
    ''' Count of topographic points taken at the end of Load; SelezionaTopo walks indexes 1 to this
    ''' value.
    ''' </summary>
    Dim Totelem As Integer

    ''' <summary>
    ''' Set True only by a confirmed right-click delete; nothing in this form sets it back to False.
    ''' </summary>
    Public CancellaLibretto As Boolean
    ''' <summary>
    ''' Grid row plus one, which is the 1-based index of the book in LibrettiMisure.
    ''' </summary>
    Public LibrettoSelezionato As Integer

    '--------------------------
    ' Gestione Click su Annulla
    '--------------------------
    Private Sub btnAnnulla_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAnnulla.Click
        ' Load resets this shared flag to False, so True here tells the caller the form was
        ' dismissed with Annulla.
        Annulla = True
        Me.Close()
        MyBase.Dispose()
    End Sub
    '--------------------------

    '--------------------------------
    ' GESTIONE CLICK SU BOTTONE AVANTI
    '--------------------------------
    Private Sub btnAvanti_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAvanti.Click

        Me.Cursor = Cursors.WaitCursor

        Dim i, j As Integer

        ' Books start at index 1, matching the 1-based indexes used in Load and CellClick.
        For i = 1 To LibrettiMisure.GetUpperBound(0)

            If LibrettiMisure(i).Param1 = 1 Then

                ' Param1 = 1 is the state shown with the layer_off icon; station 0 makes
                ' SelezionaTopo make Tipo negative for every point of the book, whatever its
                ' station.
                SelezionaTopo(i, 0, False)

            Else

                ' Type 0 and 2 books are walked by GPS point, and any other type by FieldBook station
                ' using the station's active flag.
                If LibrettiMisure(i).TipoTrasfGPS = 0 Or LibrettiMisure(i).TipoTrasfGPS = 2 Then

                    For j = 1 To LibrettiMisure(i).PuntiGPS.GetUpperBound(0)

                        ' Points whose correction type is "c" get a negative Tipo, and all other
                        ' points get a positive one.
                        If LibrettiMisure(i).PuntiGPS(j).gpsCorrType = "c" Then

                            SelezionaTopo(i, j, False)

                        Else

                            SelezionaTopo(i, j, True)

                        End If

                    Next

                Else

                    For j = 1 To LibrettiMisure(i).FieldBook.GetUpperBound(0)

                        ' Active stations (flag 1) get a negative Tipo, and every other station
                        ' gets a positive one.
                        If LibrettiMisure(i).FieldBook(j).AttivoStazione = 1 Then

                            SelezionaTopo(i, j, False)

                        Else

                            SelezionaTopo(i, j, True)

                        End If

                    Next

                End If

            End If

        Next

        ' Hidden, not closed, so the caller can still read the book flags and the public fields.
        Me.Hide()

    End Sub
    '--------------------------------

    '------------------------------------------------
    Private Sub DataGridViewLibretti_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridViewLibretti.CellContentClick

    End Sub
    '------------------------------------------------

    '--------------------------------------------------------------------------------------
    Public Sub SelezionaTopo(ByVal indLibretto As Integer, ByVal indStaz As Integer, ByVal ok As Boolean)

        Dim Doc As CubeDoc.CubeDocument = var_global.getActiveDocument()
        Doc.GetLayers()
        Dim LayerPuntiTopo As CubeDoc.CubePuntiTopo = Doc.GetPuntiTopo()

        Dim i As Integer

        ' Depends on Totelem from Load; if Load had not run, Totelem is 0 and the loop does
        ' nothing.
        For i = 1 To Totelem

            Dim Topo As CubeDoc.CubePuntoTopo = LayerPuntiTopo.PointByIndex(i)

            ' Station 0 matches every point of the book; any other value must match both book and
            ' station.
            If indStaz = 0 Then

                If Topo.idLibretto = indLibretto Then
                    If ok Then
                        ' Only the sign changes, so the magnitude survives: with ok False, Tipo 3
                        ' becomes -3 and -3 stays -3; with ok True, -3 goes back to 3. A Tipo of 0
                        ' never changes.
                        If Topo.Tipo < 0 Then Topo.Tipo *= -1
                    Else
                        If Topo.Tipo > 0 Then Topo.Tipo *= -1
                    End If
                End If

            Else

                If Topo.idLibretto = indLibretto And Topo.idStaz = indStaz Then
                    If ok Then
                        If Topo.Tipo < 0 Then Topo.Tipo *= -1
                    Else
                        If Topo.Tipo > 0 Then Topo.Tipo *= -1
                    End If
                End If

            End If

        Next

    End Sub
    '--------------------------------------------------------------------------------------

    '-------------------------------------------------------------------------------------
    ' GESTIONE CONTROLLO FIGURA
    '-------------------------------------------------------------------------------------
    Private Sub DataGridViewLibretti_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridViewLibretti.CellClick

        Dim RigaSelezionata As Integer = e.RowIndex
        Dim UltimoLibretto As Integer
        Dim Attivo As Double

        ' Only the icon column toggles a book; clicks on the other columns do nothing.
        If e.ColumnIndex = 0 Then

            UltimoLibretto = LibrettiMisure.GetUpperBound(0)

            ' Grid rows are 0-based and books 1-based. With 3 books, row 2 toggles
            ' LibrettiMisure(3), and row 3 (a padding row) fails the bound and is ignored.
            If RigaSelezionata >= 0 AndAlso RigaSelezionata + 1 <= UltimoLibretto Then

                Attivo = LibrettiMisure(RigaSelezionata + 1).Param1

                ' Values other than 0 and 1 leave both the flag and the icon unchanged.
                If Attivo = 0 Then

                    DataGridViewLibretti.Rows(RigaSelezionata).Cells(0).Value = My.Resources.layer_off

                    LibrettiMisure(RigaSelezionata + 1).Param1 = 1

                ElseIf Attivo = 1 Then

                    DataGridViewLibretti.Rows(RigaSelezionata).Cells(0).Value = My.Resources.layer_on

                    LibrettiMisure(RigaSelezionata + 1).Param1 = 0

                End If

            End If

        End If

    End Sub
    '-------------------------------------------------------------------------------------

    '---------------------------------------------------------------------------------------
    Private Sub frm_controlloLavori_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        ApplicaMessaggi()

        '--------------------------------------------------------------------------------
        Dim Doc As CubeDoc.CubeDocument = var_global.getActiveDocument()
        Doc.GetLayers()
        Dim LayerPuntiTopo As CubeDoc.CubePuntiTopo = Doc.GetPuntiTopo()

        Dim NumLavori As Integer
        Dim punto As Integer
        Dim PuntiCollimazione As Integer
        Dim i As Integer

        NumLavori = 0

        Me.Cursor = Cursors.WaitCursor
        ' Cleared at each load so a stale True from an earlier Annulla is not reported.
        Annulla = False

        Dim check As Boolean = True

        For i = 1 To LibrettiMisure.GetUpperBound(0)

            PuntiCollimazione = 0
            ' Sums the upper bounds of each point's or station's name array, which counts names
            ' from index 1. Books of any other type keep a total of 0 and leave the type and
            ' station cells empty.
            Select Case LibrettiMisure(i).TipoTrasfGPS

                Case 0, 2

                    For punto = 1 To LibrettiMisure(i).PuntiGPS.GetUpperBound(0)
                        PuntiCollimazione = PuntiCollimazione + LibrettiMisure(i).PuntiGPS(punto).gpsNomiP.GetUpperBound(0)
                    Next

                Case 1

                    For punto = 1 To LibrettiMisure(i).FieldBook.GetUpperBound(0)
                        PuntiCollimazione = PuntiCollimazione + LibrettiMisure(i).FieldBook(punto).NomePunto.GetUpperBound(0)
                    Next

            End Select

            DataGridViewLibretti.Rows.Add()
            NumLavori = NumLavori + 1

            If LibrettiMisure(i).Param1 = 0 Then

                ' The icon follows the same Param1 convention that CellClick toggles: 0 shows
                ' layer_on.
                DataGridViewLibretti.Rows(NumLavori - 1).Cells(0).Value = My.Resources.layer_on


            Else

                DataGridViewLibretti.Rows(NumLavori - 1).Cells(0).Value = My.Resources.layer_off

            End If

            DataGridViewLibretti.Rows(NumLavori - 1).Cells(1).Value = LibrettiMisure(i).Titolo

            Select Case LibrettiMisure(i).TipoTrasfGPS
                Case 0, 2
                    DataGridViewLibretti.Rows(NumLavori - 1).Cells(2).Value = "GPS"
                    ' The upper bound is the number of GPS points, since index 0 is not counted.
                    DataGridViewLibretti.Rows(NumLavori - 1).Cells(3).Value = Val(LibrettiMisure(i).PuntiGPS.GetUpperBound(0))
                Case 1
                    DataGridViewLibretti.Rows(NumLavori - 1).Cells(2).Value = MsgLoader.GetMsg(1633)
                    DataGridViewLibretti.Rows(NumLavori - 1).Cells(3).Value = Val(LibrettiMisure(i).FieldBook.GetUpperBound(0))
            End Select

            DataGridViewLibretti.Rows(NumLavori - 1).Cells(4).Value = Val(PuntiCollimazione)

            ' Rows alternate white and yellow, starting with white.
            If check = True Then

                DataGridViewLibretti.Rows(NumLavori - 1).DefaultCellStyle.BackColor = Color.White
                check = False

            Else

                DataGridViewLibretti.Rows(NumLavori - 1).DefaultCellStyle.BackColor = Color.Yellow
                check = True

            End If

        Next

        ' Adds ten blank padding rows after the books. CellClick skips them because they lie past
        ' the last book index.
        For i = NumLavori + 1 To NumLavori + 10

            Dim k As Integer = DataGridViewLibretti.Rows.Add()
            DataGridViewLibretti.Rows(k).Cells(0).Value = My.Resources.simb_vuoto

        Next

        Me.Cursor = Cursors.Default
        DataGridViewLibretti.FirstDisplayedScrollingRowIndex = 0

        ' Counted after the grid is filled and used later as the loop bound in SelezionaTopo.
        Totelem = LayerPuntiTopo.GetCount()
        '----------------------------------------------------------------------------------


    End Sub

    ''' <summary>
    ''' Loads every caption from MsgLoader by message number instead of using fixed text.
    ''' </summary>
    Private Sub ApplicaMessaggi()

        Me.btnAnnulla.Text = MsgLoader.GetMsg(1324)
        Me.btnAvanti.Text = MsgLoader.GetMsg(1545)
        Me.ColonnaLibretto.HeaderText = MsgLoader.GetMsg(938)
        Me.ColonnaTipo.HeaderText = MsgLoader.GetMsg(1635)
        Me.ColonnaStazioni.HeaderText = MsgLoader.GetMsg(1636)
        Me.ColonnaPunti.HeaderText = MsgLoader.GetMsg(1482)
        Me.lbl_cancella.Text = MsgLoader.GetMsg(2042)
        Me.Text = MsgLoader.GetMsg(1637)

    End Sub

    '--------------------------------------------------------------------------------------------
    Private Sub DataGridViewLibretti_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DataGridViewLibretti.MouseDown

        ' GESTIONE CANCELLAZIONE LIBRETTO
        '---------------------------------
        If e.Button.ToString = "Right" Then

            Dim cellselected As Integer
            cellselected = DataGridViewLibretti.GetCellCount(DataGridViewElementStates.Selected)

            ' Acts only when exactly one cell is selected, so that one row identifies the book.
            If cellselected = 1 Then

                Try

                    Dim SelectedRow As Integer
                    SelectedRow = DataGridViewLibretti.SelectedCells.Item(cellselected - 1).RowIndex
                    ' Set before the confirmation box, so the value changes even if the user then
                    ' answers No.
                    LibrettoSelezionato = SelectedRow + 1

                    ' Any exception in this block, such as a row with no title, is caught by the
                    ' empty Catch and ends the handler without any change to the form.
                    Dim confirm As DialogResult = MessageBox.Show(MsgLoader.GetMsg(2043) & " " & DataGridViewLibretti.Rows(SelectedRow).Cells(1).Value.ToString, MsgLoader.GetMsg(458), MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                    ' Answering No leaves CancellaLibretto as it was and keeps the form open.
                    If confirm = DialogResult.No Then Exit Sub

                    CancellaLibretto = True

                    ' Hides the form so the caller can read CancellaLibretto and
                    ' LibrettoSelezionato and delete the chosen book.
                    Me.Hide()


                Catch ex As Exception


                End Try

            End If

        End If
        '----------------------------------

    End Sub
    '-------------------------------------------------------------------------

End Class

' Lets the user choose which measurement booklets in the global LibrettiMisure array to transfer,
' or take every point instead. On load, one grid row is filled per booklet with its title, type,
' station or session count and total point count, and every booklet starts selected; ten blank
' rows follow. Clicking a booklet row toggles its selection in column 0, while ticking the
' all-points box clears every booklet selection, so the two choices exclude each other. Proceeding
' needs either the box or at least one selected booklet and then only hides the form; cancelling
' sets the shared Annulla flag and disposes the form.
Imports CubeOffice.var_global
Imports CubeDoc
Public Class frm_SelezionaPuntiTopo


    ''' <summary>
    ''' Count of topographic points in the active document, read once at load.
    ''' </summary>
    Dim Totelem As Integer

    Private Sub frm_SelezionaPuntiTopo_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ApplicaMessaggi()

        Dim CurDoc As CubeDocument
        Dim PuntiTopogr As CubePuntiTopo
        Dim linees As Integer

        'Apertura del documento -> gestione dei layer
        CurDoc = GetActiveDocument()
        CurDoc.GetLayers()
        'Inizializzazione punti topografici
        PuntiTopogr = CurDoc.GetPuntiTopo()
        linees = 0


        Me.Cursor = Cursors.WaitCursor


        ' Clears the shared cancel flag; within this form only the cancel button sets it to True.
        Annulla = False


        'popola il datagrid
        Dim NumpuntiTot As Integer
        Dim AlternaColori As Boolean
        AlternaColori = True

        ' Booklets start at index 1, so booklet i lands in grid row i - 1, the mapping the click,
        ' proceed and all-points handlers rely on.
        For i = 1 To LibrettiMisure.GetUpperBound(0)
            NumpuntiTot = 0
            ' Total points are summed over each GPS session's or field-book station's name array;
            ' for example a field book whose three stations hold 4, 5 and 2 names gives 3 in the
            ' stations column and 11 points. Any other type counts 0 and leaves the type and count
            ' cells empty.
            Select Case LibrettiMisure(i).TipoTrasfGPS
                Case 0, 2
                    For k = 1 To LibrettiMisure(i).PuntiGPS.GetUpperBound(0)
                        NumpuntiTot = NumpuntiTot + LibrettiMisure(i).PuntiGPS(k).gpsNomiP.GetUpperBound(0)
                    Next k

                Case 1 'punti da libretto di misura
                    For k = 1 To LibrettiMisure(i).FieldBook.GetUpperBound(0)
                        NumpuntiTot = NumpuntiTot + LibrettiMisure(i).FieldBook(k).NomePunto.GetUpperBound(0)
                    Next k
                Case Else
            End Select
            'inserisce una riga
            DataGridViewLibretti.Rows.Add()
            linees = linees + 1
            ' Column 0 first gets a layer icon chosen by Param1; the value is set to True at the
            ' end of the loop.
            If LibrettiMisure(i).Param1 = 0 Then
                DataGridViewLibretti.Rows(linees - 1).Cells(0).Value = My.Resources.layer_on
            Else
                DataGridViewLibretti.Rows(linees - 1).Cells(0).Value = My.Resources.layer_off
            End If
            DataGridViewLibretti.Rows(linees - 1).Cells(1).Value = LibrettiMisure(i).Titolo
            Select Case LibrettiMisure(i).TipoTrasfGPS
                Case 0, 2
                    DataGridViewLibretti.Rows(linees - 1).Cells(2).Value = "GPS"
                    DataGridViewLibretti.Rows(linees - 1).Cells(3).Value = Val(LibrettiMisure(i).PuntiGPS.GetUpperBound(0))
                Case 1
                    DataGridViewLibretti.Rows(linees - 1).Cells(2).Value = MsgLoader.GetMsg(1633)
                    DataGridViewLibretti.Rows(linees - 1).Cells(3).Value = Val(LibrettiMisure(i).FieldBook.GetUpperBound(0))
                Case Else
            End Select
            DataGridViewLibretti.Rows(linees - 1).Cells(4).Value = Val(NumpuntiTot)
            ' Rows alternate white and yellow, starting with white.
            If AlternaColori Then
                DataGridViewLibretti.Rows(linees - 1).DefaultCellStyle.BackColor = Color.White
                AlternaColori = False
            Else
                DataGridViewLibretti.Rows(linees - 1).DefaultCellStyle.BackColor = Color.Yellow
                AlternaColori = True
            End If
            'seleziona la casella
            DataGridViewLibretti.Rows(linees - 1).Cells(0).Value = True
        Next i
        ' Ten blank padding rows follow the booklets; the click handler's bound check ignores
        ' clicks on them.
        For i = linees + 1 To linees + 10
            DataGridViewLibretti.Rows.Add()
        Next i


        Me.Cursor = Cursors.Default


        DataGridViewLibretti.FirstDisplayedScrollingRowIndex = 0

        ' Kept in Totelem for the life of the form.
        Totelem = PuntiTopogr.GetCount()

        chk_tuttipunti.Checked = False

        Annulla = False

    End Sub


    ''' <summary>
    ''' Marks the selection as cancelled before closing and disposing the form.
    ''' </summary>
    Private Sub btnAnnulla_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAnnulla.Click
        Annulla = True
        Me.Close()
        Me.Dispose()
    End Sub

    Private Sub btnAvanti_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAvanti.Click
        Dim SelLibretto As Boolean
        SelLibretto = False

        ' With the all-points box ticked, no booklet has to be selected.
        If Not chk_tuttipunti.Checked Then

            For i = 1 To LibrettiMisure.GetUpperBound(0)
                If DataGridViewLibretti.Rows(i - 1).Cells(0).Value = True Then
                    SelLibretto = True
                    Exit For
                End If
            Next
            If Not SelLibretto Then
                MessageBox.Show(MsgLoader.GetMsg(2430), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If
        End If
        ' Hides instead of closing, so the form and its grid values stay undisposed and Annulla
        ' stays False.
        Me.Hide()

    End Sub

    Private Sub DataGridViewLibretti_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridViewLibretti.CellContentClick
    End Sub

    Private Sub DataGridViewLibretti_CellClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridViewLibretti.CellClick
        Dim rowindex As Integer
        Dim colindex As Integer
        rowindex = e.RowIndex
        colindex = e.ColumnIndex

        ' Only rows 0 to upper bound minus one hold booklets; header clicks (row -1) and padding
        ' rows stop here.
        If rowindex < 0 Or rowindex > LibrettiMisure.GetUpperBound(0) - 1 Then
            Exit Sub
        End If

        ' A selected booklet is simply deselected; only selecting one unticks the all-points box,
        ' whose change handler then does nothing because it acts only on ticking.
        If DataGridViewLibretti.Rows(rowindex).Cells(0).Value = True Then
            DataGridViewLibretti.Rows(rowindex).Cells(0).Value = False
            Exit Sub
        End If

        DataGridViewLibretti.Rows(rowindex).Cells(0).Value = True

        chk_tuttipunti.Checked = False

    End Sub

    Private Sub chk_tuttipunti_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chk_tuttipunti.CheckedChanged
        ' Ticking the box deselects every booklet row.
        If chk_tuttipunti.Checked = True Then
            For i = 1 To LibrettiMisure.GetUpperBound(0)
                DataGridViewLibretti.Rows(i - 1).Cells(0).Value = False
            Next
        End If
    End Sub
    ''' <summary>
    ''' Loads every visible caption and column header from the message catalogue by number.
    ''' </summary>
    Private Sub ApplicaMessaggi()
        chk_tuttipunti.Text = MsgLoader.GetMsg(2431) 'Seleziona tutti i punti
        lbl_libretti.Text = MsgLoader.GetMsg(2432) 'Selezionare i libretti da trasferire
        btnAnnulla.Text = MsgLoader.GetMsg(1324) 'Annulla

        btnAvanti.Text = MsgLoader.GetMsg(1545) 'Procede
        ColonnaLibretto.HeaderText = MsgLoader.GetMsg(938)
        ColonnaTipo.HeaderText = MsgLoader.GetMsg(1635)
        ColonnaStazioni.HeaderText = MsgLoader.GetMsg(1636)
        ColonnaPunti.HeaderText = MsgLoader.GetMsg(1482)

        Me.Text = MsgLoader.GetMsg(2433) 'Seleziona punti
    End Sub
End Class

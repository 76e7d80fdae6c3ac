' Lets the user set one shared factor on the selected 3D polylines of the active document's plan
' entities, stored in each entity's first vertex x. On load, the form records the selected
' polylines' indices and original values in parallel 1-based arrays, sets each value to 0.5 and
' clears every selection. Moving the slider writes the new factor to the recorded entities. Cancel
' writes the saved originals back, and Select writes an undo record from the same arrays before
' closing.
Imports CubeDoc
Imports CubeDoc.Types
Imports AppVar


Public Class frm_RegCurve

    ''' <summary>
    ''' FtEl and idxSel are parallel arrays filled from index 1, and slot 0 stays unused.
    ''' </summary>
    Private FtEl() As Single, idxSel() As Integer, Caricata As Boolean

    Private Sub frm_RegCurve_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim ws, hs As Int16

        ' ws and hs are the border sizes, so the form ends 6 pixels right of and 3 pixels below
        ' the Cancel button.
        ws = Me.Width - Me.ClientRectangle.Width
        hs = Me.Height - Me.ClientRectangle.Height
        Me.Width = btn_annulla.Left + btn_annulla.Width + ws + 6
        Me.Height = btn_annulla.Top + btn_annulla.Height + hs + 3
        '------------------------------------------------------------
        CaricaCurve()
        '------------------------------------------------------------
        rito.ExternalCommand(7, 0)
        Exit Sub
    End Sub

    Private Sub BarraFact_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BarraFact.ValueChanged
        Dim fct As Single
        ' The slider value is in hundredths, so 75 gives a factor of 0.75.
        fct = BarraFact.Value / 100
        '------------------------
        ModificaCurvatura(fct)
    End Sub

    Private Sub btn_sel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_sel.Click
        '-------------------------------
        MemorizzaDatiUndo()
        '-------------------------------
        Me.Close()
    End Sub

    Private Sub frm_RegCurve_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' Only after this flag is set does ModificaCurvatura act, so slider events raised during
        ' loading are ignored.
        Caricata = True
    End Sub

    Private Sub btn_annulla_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_annulla.Click
        AnnullaComando()
        Me.Close()
    End Sub

    Private Sub CaricaCurve()
        Dim i, j As Integer
        Dim EntDisPianta As CubeEntDisPianta
        '------------------------------
        EntDisPianta = GetActiveDocument.GetEntDisPianta
        ReDim FtEl(EntDisPianta.GetCount)
        ReDim idxSel(EntDisPianta.GetCount)
        '-----------------------------------
        With EntDisPianta
            For i = 1 To .GetCount
                With .EntDisPiantaByIndex(i)
                    ' j counts matches, so the third matching polyline fills idxSel(3) and
                    ' FtEl(3).
                    If .Sel And .Tipo = DisegnoTipo.POLILINEA3D Then
                        j += 1
                        idxSel(j) = i
                        FtEl(j) = .Vertex(0).x
                        .Vertex(0).x = 0.5
                    End If
                    .Sel = False
                End With
            Next
        End With
        '------
        ReDim Preserve idxSel(j)
        ' If nothing matched, the upper bound is 0 and the later loops do nothing.
        ReDim Preserve FtEl(j)
        '---------------------------
    End Sub
    '-----------------------------------------------------------------------------
    Private Sub ModificaCurvatura(ByVal fct As Single)
        Dim EntDisPianta As CubeEntDisPianta, i As Integer

        If Caricata = True Then
            '------------------------------
            EntDisPianta = GetActiveDocument.GetEntDisPianta
            '-----------------------------------
            With EntDisPianta
                For i = 1 To idxSel.GetUpperBound(0)
                    .EntDisPiantaByIndex(idxSel(i)).Vertex(0).x = fct
                Next
            End With
            '---------------------------
            rito.ExternalCommand(7, 0)
        End If
    End Sub

    Private Sub AnnullaComando()
        Dim EntDisPianta As CubeEntDisPianta, i As Integer

        '------------------------------
        EntDisPianta = GetActiveDocument.GetEntDisPianta
        '-----------------------------------
        With EntDisPianta
            For i = 1 To idxSel.GetUpperBound(0)
                ' This undoes both the 0.5 reset and any slider moves.
                .EntDisPiantaByIndex(idxSel(i)).Vertex(0).x = FtEl(i)
            Next
        End With
        '---------------------------
        rito.ExternalCommand(7, 0)
    End Sub
    Private Sub MemorizzaDatiUndo()
        Dim i As Integer
        '-------------
        ReindirFileUndo()
        'Salva Comando
        MemUndo.Write(Convert.ToInt16(186))
        'Salva Elemento analizzato
        MemUndo.Write(ThpFinCAD)
        '------------
        MemUndo.Write(Convert.ToInt32(idxSel.GetUpperBound(0)))
        ' The record is the command code, ThpFinCAD, an Int32 count, then one entity index and
        ' original value per entry.
        For i = 1 To idxSel.GetUpperBound(0)
            MemUndo.Write(idxSel(i))
            MemUndo.Write(FtEl(i))
        Next
        '-----------------
        MemUndo.Close()
        '-------------
    End Sub

End Class

' Deletes selected contours and changes the per-segment ColTl value of one contour, saving each
' affected contour to the undo stream before altering it. Both commands run in steps driven by
' VarCmdS. In step 1, a click picks a contour through SelezionaSingoloContorno. Deletion then
' waits for step 2 and confirmation message 601 before acting on every contour marked Sel. Segment
' editing keeps the picked contour and segment in LocalVarInteger and opens PopMenuContorni, and
' EseguiModificaTrattoContorno later reads the chosen value from LocalVarInteger(0).
' MemorizzaDatiUndoContorno serialises and counts one contour per call, while the callers write
' the header and backfill the count.
Imports CubeDoc.Types
Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm

    ''' <summary>
    ''' Draws a width-3 dotted polyline in the picture box's background colour over the contour's
    ''' projected vertices in the 3D buffer.
    ''' </summary>
    Private Sub EvidenziaContorno3D(ByVal Snap_i As Integer, ByVal BufferGr As System.Drawing.Graphics)
        Dim pe As Pen
        Dim p() As Point
        Dim n As Integer
        Dim a, d, g, j As Double
        Dim cont As CubeDoc.Contorno = getActiveDocument.GetContorni.ContornoByIndex(Snap_i)

        ' Angles are in gons: dividing by 200 maps 100 gon to PI/2, so AngOriz = 100 gives a = 1
        ' and d = 0.
        a = Math.Sin(AngOriz * Math.PI / 200)
        d = Math.Cos(AngOriz * Math.PI / 200)
        g = Math.Sin(AngVert * Math.PI / 200)
        j = Math.Cos(AngVert * Math.PI / 200)
        pe = New Pen(PicCAD3D.BackColor)
        pe.Width = 3
        pe.DashStyle = Drawing2D.DashStyle.Dot

        ' Only contours with Tipo above zero are drawn, and deletion sets Tipo to 0, so deleted
        ' contours are skipped here.
        If cont.Tipo > 0 And Not IsNothing(cont.vertex) Then
            ReDim p(cont.NumV - 1)
            ' Vertices are read from index 1 to NumV into the zero-based point array. Each vertex
            ' is made relative to OrigineVista3D before projection.
            For n = 1 To cont.NumV
                p(n - 1).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, a, g, d, j, cont.vertex(n).x - OrigineVista3D.x, cont.vertex(n).y - OrigineVista3D.y, cont.vertex(n).z - OrigineVista3D.z))
                p(n - 1).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, a, g, d, j, cont.vertex(n).x - OrigineVista3D.x, cont.vertex(n).y - OrigineVista3D.y, cont.vertex(n).z - OrigineVista3D.z))
            Next n
            BufferGr.DrawLines(pe, p)
        End If
        pe.Dispose()
    End Sub

    ''' <summary>
    ''' Appends one contour record to MemUndo and increments kk, the caller's record counter. Any
    ''' reader of the record must follow the field order written here. ii is written as the
    ''' contour's index and then reused as a loop variable, which leaves the caller's value
    ''' untouched because it is ByVal.
    ''' </summary>
    Private Sub MemorizzaDatiUndoContorno(ByRef kk As Integer, ByVal Cont As CubeDoc.Contorno, ByVal ii As Integer)
        Dim j As Integer

        kk += 1
        Call MemUndo.Write(ii)
        Call MemUndo.Write(Cont.Tipo)
        Call MemUndo.Write(Cont.Ditta)
        Call MemUndo.Write(Cont.layer)
        Call MemUndo.Write(Cont.NumV)
        Call MemUndo.Write(Cont.RA)
        Call MemUndo.Write(Cont.RD)
        Call MemUndo.Write(Cont.Classe)
        Call MemUndo.Write(Cont.SupCens)
        Call MemUndo.Write(Cont.idLibretto)
        ' Null strings are written as empty strings, so every record has the same sequence of
        ' fields.
        If IsNothing(Cont.Qualita) Then
            Call MemUndo.Write("")
        Else
            Call MemUndo.Write(Cont.Qualita)
        End If
        If IsNothing(Cont.Nome) Then
            Call MemUndo.Write("")
        Else
            Call MemUndo.Write(Cont.Nome)
        End If
        If IsNothing(Cont.StriPunti) Then
            Call MemUndo.Write("")
        Else
            Call MemUndo.Write(Cont.StriPunti)
        End If
        ' The vertex and ColTl arrays are saved from index 0 through their upper bound, with the
        ' bound written first so the array size can be rebuilt.
        j = Cont.vertex.GetUpperBound(0)
        Call MemUndo.Write(j)
        For ii = 0 To j
            Call MemUndo.Write(Cont.vertex(ii).x)
            Call MemUndo.Write(Cont.vertex(ii).y)
            Call MemUndo.Write(Cont.vertex(ii).z)
        Next ii
        j = Cont.ColTl.GetUpperBound(0)
        Call MemUndo.Write(j)
        For ii = 0 To j
            Call MemUndo.Write(Cont.ColTl(ii))
        Next ii
    End Sub

    Private Sub CancellaContorno(ByVal StriCmd As String)
        Dim aa As CubeDoc.CubeDocument = getActiveDocument()
        Dim pp As CubeDoc.Types.co3d
        Dim kk As Integer
        Dim SnapPoi As New CubeDoc.Types.co3d
        Dim Snap_i As Integer
        Dim Snap_typ As Short
        Dim Layers As CubeDoc.CubeLayers = aa.GetLayers
        Dim Punti As CubeDoc.CubePuntiTopo = aa.GetPuntiTopo
        Dim Contorni As CubeDoc.CubeContorni = aa.GetContorni
        Dim EntPiatte As CubeDoc.CubeEntDisPianta = aa.GetEntDisPianta
        Dim ii As Integer
        Dim kkk As Integer
        Dim Cont As CubeDoc.Contorno

        If VarCmdS = 1 Then
            If SelezionaSingoloContorno(StriCmd, Snap_typ, Snap_i, ii, pp) Then
                P1Click = pp
                ' A positive index means a contour was hit, so it is flagged Sel and highlighted
                ' in the current master view. Otherwise the click is kept in P1Click (in 3D as an
                ' offset from OrigineVista3D) and SelFin is set.
                If Snap_i > 0 Then
                    Contorni.ContornoByIndex(Snap_i).Sel = True
                    If ThpFinCAD = CAD_PIANTA Then 'Pianta
                        Call EvidenziaContorno2D(Snap_i, BufferGraphicPianta)
                    ElseIf ThpFinCAD = CAD_3D Then 'Prospettiva
                        Call EvidenziaContorno3D(Snap_i, BufferGraphic3D)
                    End If
                Else
                    If ThpFinCAD = CAD_PIANTA Then
                        P1Click = pp
                    ElseIf ThpFinCAD = 2 Then
                    ElseIf ThpFinCAD = CAD_3D Then
                        P1Click.x = pp.x - OrigineVista3D.x
                        P1Click.y = pp.y - OrigineVista3D.y
                    End If
                    SelFin = True
                End If
            End If
            Exit Sub
        End If
        If VarCmdS = 2 And StriCmd = MsgLoader.GetMsg(601) Then
            ReindirFileUndo()
            Call MemUndo.Write(CType(42, Short)) '' Simbolo Cancella Contorno
            Call MemUndo.Write(ThpFinCAD)
            ' Reserves four bytes for the Integer record count, which is known only after the loop
            ' and is written back at offset 4.
            Call MemUndo.Seek(4, IO.SeekOrigin.Current)
            kkk = 0

            For kk = 1 To Contorni.GetCount
                Cont = Contorni.ContornoByIndex(kk)
                If Cont.Sel Then
                    Call MemorizzaDatiUndoContorno(kkk, Cont, kk)
                    ' Setting Tipo to 0 marks the contour deleted without removing it, so
                    ' collection indices still match those stored in the undo records.
                    Cont.Tipo = 0
                    Cont.Sel = False
                End If
            Next kk
            ' Example: with three selected contours, kkk is 3, and that value fills the reserved
            ' bytes.
            Call MemUndo.Seek(4, IO.SeekOrigin.Begin)
            Call MemUndo.Write(kkk)
            Call MemUndo.Close()

            ' After deletion, other active selections are cleared, the graphics are rebuilt, and
            ' the command returns to step 1.
            If SelezioneAttiva(1) Then EntPiatte.UnselectAll()
            If SelezioneAttiva(2) Then Punti.UnselectAll()
            Call RigeneraGrafica(False)
            VarCmdS = 1
            Call AggiornaAutoGestioneProgetto()
        End If
    End Sub

    Private Sub ModificaTrattoContorno(ByVal StriCmd As String)
        Dim pp As CubeDoc.Types.co3d
        Dim SnapPoi As New CubeDoc.Types.co3d
        Dim Snap_i As Integer
        Dim Snap_typ As Short
        Dim ii As Integer
        Dim kk As Integer

        If VarCmdS = 1 Then
            ' kk is the picked contour and ii its segment. Both are kept for
            ' EseguiModificaTrattoContorno, and menu items unrelated to this edit are disabled
            ' before the popup opens at the cursor.
            If SelezionaSingoloContorno(StriCmd, Snap_typ, kk, ii, pp) Then
                P1Click = pp
                If kk > 0 Then
                    LocalVarInteger(1) = kk
                    LocalVarInteger(2) = ii
                    Me.AnnullaUltimoPuntoSelezionatoToolStripMenuItem.Enabled = False
                    Me.FineTracciamentoContornoToolStripMenuItem.Enabled = False
                    Me.SequenzaPuntiToolStripMenuItem.Enabled = False
                    PopMenuContorni.Show(Windows.Forms.Cursor.Position.X, Windows.Forms.Cursor.Position.Y)
                End If
            End If
            Exit Sub
        End If
    End Sub

    Private Sub EseguiModificaTrattoContorno()
        Dim Contorni As CubeDoc.CubeContorni = getActiveDocument.GetContorni
        Dim Cont As CubeDoc.Contorno
        Dim jj As Integer


        ' Only values 1 to 9 change the contour. It is saved to undo first as a single record with
        ' count 1, and then its ColTl entry for the picked segment is overwritten.
        If LocalVarInteger(0) > 0 And LocalVarInteger(0) < 10 Then
            ReindirFileUndo()
            Call MemUndo.Write(CType(42, Short)) '' Simbolo Modifica tipo contorno
            Call MemUndo.Write(ThpFinCAD)
            Call MemUndo.Seek(4, IO.SeekOrigin.Current)
            jj = 0
            Cont = Contorni.ContornoByIndex(LocalVarInteger(1))
            Call MemorizzaDatiUndoContorno(jj, Cont, LocalVarInteger(1))
            Call MemUndo.Seek(4, IO.SeekOrigin.Begin)
            Call MemUndo.Write(jj)
            Call MemUndo.Close()

            Cont.ColTl(LocalVarInteger(2)) = CType(LocalVarInteger(0), Short)

        End If

        ' The contour's cached drawing is refreshed in the master view even when no value was
        ' applied.
        If ThpFinCAD = CAD_PIANTA Then '' se il master è la pianta
            Call UpgradeBufferContorno2D(LocalVarInteger(1))
        ElseIf ThpFinCAD = 2 Then
        ElseIf ThpFinCAD = CAD_3D Then
            Call UpgradeBufferContorno3D(LocalVarInteger(1))
        End If

    End Sub


End Class

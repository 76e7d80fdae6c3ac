' Imports GPS survey data from three source formats into the active document's topographic points,
' and each function follows the same sequence. It writes an undo record, notes the current upper
' bound of the shared LibrettiMisure array, then shows a dialog for that format. On cancel it
' drops the last book the dialog added and returns False. Otherwise importaGpsComePuntiTopo
' converts the loaded GPS data, the CubeA and Geogis paths may list newly imported photos in a
' geotiff form, and a common-points table may still cancel the import and delete the points added
' past the earlier count.
Imports CubeDoc
Imports CubeDoc.Types
Imports CubeOffice.DatiUtenti
Imports CaratteristichePuntiGPS

Partial Public Class InOutData

    ''' <summary>
    ''' Returns Object, set to True by assignment to the function name once the dialog is accepted;
    ''' both cancel paths return False, and the normal path falls through with that True.
    ''' </summary>
    Public Function ImportaCubeA()
        Dim Doc As CubeDocument = getActiveDocument()
        Doc.GetLayers()
        Dim tot As Integer
        ' tot is the point count before the import; it goes into the undo record and is later
        ' passed to DeleteAllPointsAfterIndex as the cut-off when the common-points table cancels.
        tot = Doc.GetPuntiTopo().GetCount()
        ReindirFileUndo()
        ' The undo record is written as a type tag, then ThpFinCAD, then tot, and closed before
        ' any dialog opens, so it is written whether or not the import goes ahead.
        MemUndo.Write(System.Convert.ToInt16(TipoOggUndoRedoAutoCad.AggregaAggMisureTopo))
        MemUndo.Write(ThpFinCAD)
        MemUndo.Write(tot)
        MemUndo.Close()
        Dim ContaLibrettiCaricati As Integer
        Try
            ' GetUpperBound throws when LibrettiMisure is Nothing, so a store that has not been
            ' allocated counts as bound 0.
            ContaLibrettiCaricati = LibrettiMisure.GetUpperBound(0)
        Catch Ex As Exception
            ContaLibrettiCaricati = 0
        End Try

        Dim FormImpCubeA As New FrmImpCubeA
        FormImpCubeA.ShowDialog()

        If FormImpCubeA.Annulla = True Then
            FormImpCubeA.Close()
            FormImpCubeA.Dispose()
            Dim ContaLibrettiDopoImpor As Integer = LibrettiMisure.GetUpperBound(0)
            ' Only the last element is dropped: a bound of 3 before and 4 after resizes the array
            ' to 0..3, removing index 4. Any failure of the resize is swallowed.
            If ContaLibrettiDopoImpor > ContaLibrettiCaricati Then
                Try
                    ReDim Preserve LibrettiMisure(0 To ContaLibrettiDopoImpor - 1)
                Catch Ex As Exception

                End Try
            End If

            Return False
        End If
        ImportaCubeA = True

        Cursor.Current = Cursors.WaitCursor

        ' Runs only after the dialog is accepted, under the wait cursor, which is reset after the
        ' optional photo step.
        importaGpsComePuntiTopo()


        If FormImpCubeA.CheckBoxGeoTif.Checked = True Then
            ' Photos TotPhStart+1 through Totph are the ones this import added; with TotPhStart 2
            ' and Totph 5, the loop runs for photos 3, 4 and 5.
            If FormImpCubeA.TotPhStart < FormImpCubeA.Totph Then
                Dim frm As New frmGeoTif

                frm.lst_listaFoto.Items.Clear()
                For i = FormImpCubeA.TotPhStart + 1 To FormImpCubeA.Totph
                    Dim iLibretto, iBase, iPunto As Integer

                    iLibretto = GPSPhoto(i).IndLibretto
                    iBase = GPSPhoto(i).IndBase
                    iPunto = GPSPhoto(i).IndPunto

                    Dim j As Integer
                    ' In VB, a Dim without an initializer inside a loop keeps its value between
                    ' iterations, so j runs 1, 2, 3. Each pass grows the four arrays by one, which
                    ' keeps them parallel with the list entries.
                    j = j + 1
                    ReDim Preserve frm.Est(0 To j - 1)
                    ReDim Preserve frm.Nord(0 To j - 1)
                    ReDim Preserve frm.Latitudine(0 To j - 1)
                    ReDim Preserve frm.Longitudine(0 To j - 1)

                    ' Each photo's indices pick a book, a GPS base and a point; gpsCoordg supplies
                    ' latitude and longitude, and gpsCoord supplies the east and north values.
                    frm.Latitudine(j - 1) = LibrettiMisure(iLibretto).PuntiGPS(iBase).gpsCoordg(iPunto).Lat
                    frm.Longitudine(j - 1) = LibrettiMisure(iLibretto).PuntiGPS(iBase).gpsCoordg(iPunto).Lon
                    frm.Est(j - 1) = LibrettiMisure(iLibretto).PuntiGPS(iBase).gpsCoord(iPunto).x
                    frm.Nord(j - 1) = LibrettiMisure(iLibretto).PuntiGPS(iBase).gpsCoord(iPunto).y
                    frm.lst_listaFoto.Items.Add(GPSPhoto(i).Photo)

                Next i

                frm.ShowDialog()
            End If


        End If


        Cursor.Current = Cursors.Default

        ' ContaPuntiComuni and Annulla here are unqualified, not the dialog's Annulla; the table
        ' is shown only when the import found common points.
        If ContaPuntiComuni > 0 Then
            frm_TabellaPuntiComuni.ShowDialog()
            If Annulla = True Then
                ' The table has dropped the book: its points go too.
                Doc.GetPuntiTopo().DeleteAllPointsAfterIndex(tot)
                Return False

            End If
        End If

        FormImpCubeA.Close()
        FormImpCubeA.Dispose()
    End Function

    ''' <summary>
    ''' Same flow as ImportaCubeA without the geotiff step, declared to return Boolean.
    ''' </summary>
    Public Function ImportaRW5() As Boolean
        Dim Doc As CubeDocument = getActiveDocument()
        Doc.GetLayers()
        Dim tot As Integer
        tot = Doc.GetPuntiTopo().GetCount()
        ReindirFileUndo()
        MemUndo.Write(System.Convert.ToInt16(TipoOggUndoRedoAutoCad.AggregaAggMisureTopo))
        MemUndo.Write(ThpFinCAD)
        MemUndo.Write(tot)
        MemUndo.Close()
        Dim ContaLibrettiCaricati As Integer
        Try
            ContaLibrettiCaricati = LibrettiMisure.GetUpperBound(0)
        Catch Ex As Exception
            ContaLibrettiCaricati = 0
        End Try

        Dim FormImpRW5 As New FrmImpRW5
        FormImpRW5.ShowDialog()

        If FormImpRW5.Annulla = True Then
            FormImpRW5.Close()
            FormImpRW5.Dispose()
            Dim ContaLibrettiDopoImpor As Integer = LibrettiMisure.GetUpperBound(0)
            If ContaLibrettiDopoImpor > ContaLibrettiCaricati Then
                Try
                    ReDim Preserve LibrettiMisure(0 To ContaLibrettiDopoImpor - 1)
                Catch Ex As Exception

                End Try
            End If

            Return False
        End If

        Cursor.Current = Cursors.WaitCursor

        importaGpsComePuntiTopo()

        Cursor.Current = Cursors.Default

        If ContaPuntiComuni > 0 Then
            frm_TabellaPuntiComuni.ShowDialog()
            If Annulla = True Then
                ' The table has dropped the book: its points go too.
                Doc.GetPuntiTopo().DeleteAllPointsAfterIndex(tot)
                Return False

            End If
        End If

        FormImpRW5.Close()
        FormImpRW5.Dispose()

        Return True

    End Function

    ''' <summary>
    ''' Same flow as ImportaCubeA with the Geogis dialog, whose photo bounds are TotPHStart and
    ''' TotPH.
    ''' </summary>
    Public Function ImportaGeogis()
        Dim Doc As CubeDocument = getActiveDocument()
        Doc.GetLayers()
        Dim tot As Integer
        tot = Doc.GetPuntiTopo().GetCount()
        ReindirFileUndo()
        MemUndo.Write(System.Convert.ToInt16(TipoOggUndoRedoAutoCad.AggregaAggMisureTopo))
        MemUndo.Write(ThpFinCAD)
        MemUndo.Write(tot)
        MemUndo.Close()
        Dim ContaLibrettiCaricati As Integer
        Try
            ContaLibrettiCaricati = LibrettiMisure.GetUpperBound(0)
        Catch Ex As Exception
            ContaLibrettiCaricati = 0
        End Try

        Dim FormImGeogis As New FrmImpGeoGis
        FormImGeogis.ShowDialog()

        If FormImGeogis.Annulla = True Then
            FormImGeogis.Close()
            FormImGeogis.Dispose()
            Dim ContaLibrettiDopoImpor As Integer = LibrettiMisure.GetUpperBound(0)
            If ContaLibrettiDopoImpor > ContaLibrettiCaricati Then
                Try
                    ReDim Preserve LibrettiMisure(0 To ContaLibrettiDopoImpor - 1)
                Catch Ex As Exception

                End Try
            End If

            Return False
        End If


        Cursor.Current = Cursors.WaitCursor

        importaGpsComePuntiTopo()


        If FormImGeogis.CheckBoxGeoTif.Checked = True Then
            If FormImGeogis.TotPHStart < FormImGeogis.TotPH Then
                Dim frm As New frmGeoTif

                frm.lst_listaFoto.Items.Clear()
                For i = FormImGeogis.TotPHStart + 1 To FormImGeogis.TotPH
                    Dim iLibretto, iBase, iPunto As Integer

                    iLibretto = GPSPhoto(i).IndLibretto
                    iBase = GPSPhoto(i).IndBase
                    iPunto = GPSPhoto(i).IndPunto

                    Dim j As Integer
                    ' The same retained counter as in ImportaCubeA: j keeps its value across
                    ' passes, so the four arrays stay parallel with the photo list.
                    j = j + 1
                    ReDim Preserve frm.Est(0 To j - 1)
                    ReDim Preserve frm.Nord(0 To j - 1)
                    ReDim Preserve frm.Latitudine(0 To j - 1)
                    ReDim Preserve frm.Longitudine(0 To j - 1)

                    frm.Latitudine(j - 1) = LibrettiMisure(iLibretto).PuntiGPS(iBase).gpsCoordg(iPunto).Lat
                    frm.Longitudine(j - 1) = LibrettiMisure(iLibretto).PuntiGPS(iBase).gpsCoordg(iPunto).Lon
                    frm.Est(j - 1) = LibrettiMisure(iLibretto).PuntiGPS(iBase).gpsCoord(iPunto).x
                    frm.Nord(j - 1) = LibrettiMisure(iLibretto).PuntiGPS(iBase).gpsCoord(iPunto).y
                    frm.lst_listaFoto.Items.Add(GPSPhoto(i).Photo)

                Next i

                frm.ShowDialog()
            End If


        End If

        Cursor.Current = Cursors.Default

        If ContaPuntiComuni > 0 Then
            frm_TabellaPuntiComuni.ShowDialog()
            If Annulla = True Then
                ' The table has dropped the book: its points go too.
                Doc.GetPuntiTopo().DeleteAllPointsAfterIndex(tot)
                Return False

            End If
        End If

        FormImGeogis.Close()
        FormImGeogis.Dispose()

        Return True

    End Function

End Class

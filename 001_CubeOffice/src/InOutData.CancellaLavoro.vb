' Deletes one measurement job from the shared LibrettiMisure array and keeps the active document's
' topographic points in step with the new numbering. Unless the call is silent, the user is asked
' first, and that answer decides whether an undo record is written and whether point names are
' blanked. Next the deleted job's points are detached, then each later job slides down one slot
' while its points are renumbered and its header and its GPS or field-book detail are copied, and
' finally the array shrinks by one. Jobs live in slots 1 to the upper bound, and points refer to
' them through idLibretto, so slots and point ids must move together.
Imports CubeDoc.Types
Imports Postprocessing
Imports AppShared
Imports PluginsAPI

Partial Public Class InOutData


    ''' <summary>
    ''' Removes job Numero from LibrettiMisure, whose slots are 1-based. Returns annullato when the
    ''' user cancels or there are no jobs, in both cases with nothing changed; otherwise returns
    ''' eseguito. With silezioso True no dialog is shown and the job's points are removed, as a replaced
    ''' job's points give way to the new job's.
    ''' </summary>
    Public Function CancellaLavoro(ByVal Numero As Short,
                              ByVal silezioso As Boolean) As RisultatoCancellaLavoro

        'restituisce annullato se l'operazione è stata annullata
        ' restituisce eseguito se CancellaLavoro ha effettuato la rimozione

        Dim MyDoc = getActiveDocument()

        Dim lLayers = MyDoc.GetLayers()
        ' lPuntiTopo is the only collection read or changed below; its points are walked by
        ' 1-based index from 1 to GetCount, and their idLibretto ties each one to a slot of
        ' LibrettiMisure.
        Dim lPuntiTopo = MyDoc.GetPuntiTopo()
        Dim lContorni = MyDoc.GetContorni()
        ' MaxLibretto first holds the highest job slot of the current array, then the bound of the
        ' shrunken array; on every path that reaches eseguito it ends one lower than it started.
        Dim MaxLibretto As Integer
        Dim RimuoviCoord As Boolean
        ' RimuoviCoord becomes True only when the user answers Yes, and it then drives both the
        ' undo record and the blanking of point names.
        RimuoviCoord = False

        ' In silent mode RimuoviCoord stays False, so no undo record is written; the names still go.
        If silezioso = False Then
            Dim ris As DialogResult
            ' Yes writes an undo record and blanks names, No detaches the points but keeps their
            ' names and writes no undo record, and any other answer returns annullato before
            ' anything is touched. The question is asked before the job count is checked, so it
            ' also appears when there are no jobs.
            ris = MessageBox.Show(MsgLoader.GetMsg(2506), MsgLoader.GetMsg(458),
                                  MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
            If ris = DialogResult.Yes Then
                RimuoviCoord = True
            ElseIf ris = DialogResult.No Then
                RimuoviCoord = False
            Else
                ' Cancel, or closing the dialog, ends here with the document and LibrettiMisure
                ' unchanged.
                Return RisultatoCancellaLavoro.annullato
            End If
        End If

        Try
            ' GetUpperBound(0) gives the last slot index, and slot 0 holds no job, so a bound of 3
            ' means jobs 1, 2 and 3. An array that was never dimensioned throws here and is
            ' treated as bound 0.
            MaxLibretto = LibrettiMisure.GetUpperBound(0)
        Catch ex As Exception
            MaxLibretto = 0
        End Try
        ' A bound of 0 means only the unused slot exists, so nothing changes and annullato is
        ' returned, the same result a cancel gives.
        If MaxLibretto = 0 Then
            Return RisultatoCancellaLavoro.annullato
        End If

        If RimuoviCoord Then
            Dim NumPuntiTopo As Integer
            NumPuntiTopo = lPuntiTopo.GetCount
            ' The undo record is written before any point or job changes, so the point count it
            ' stores is the count before the deletion; it holds a type tag stored as Int16, then
            ' ThpFinCAD, then that count.
            ReindirFileUndo()
            MemUndo.Write(Convert.ToInt16(TipoOggUndoRedoAutoCad.AggregaAggMisureTopo))
            MemUndo.Write(ThpFinCAD)
            MemUndo.Write(NumPuntiTopo)
            ' MemUndo is closed right after its three values, so the record is finished before the
            ' edits start.
            MemUndo.Close()
        End If

        Dim pt As CubeDoc.CubePuntoTopo
        Dim ip As Integer
        ' Detaching runs before the shift so that only points of the deleted job end up with
        ' idLibretto 0. After the shift, points of job Numero + 1 would carry Numero and be
        ' detached too. Points are unlinked, with job, station and point 0 as any point with no job;
        ' their names are blanked when the user chose Yes or the deletion is silent.
        For ip = 1 To lPuntiTopo.GetCount
            pt = lPuntiTopo.PointByIndex(ip)
            ' Setting idLibretto, idStaz and idPoint to 0 is the unlinked state. The shift below
            ' only looks for ids from Numero + 1 upward, so these points are never matched again.
            If pt.idLibretto = Numero Then
                pt.idLibretto = 0
                pt.idStaz = 0
                pt.idPoint = 0
                If RimuoviCoord Or silezioso Then
                    pt.Nome = ""
                End If
            End If
        Next

        ' Deleting the last job needs no renumbering, because no point carries a higher idLibretto
        ' and dropping the final slot is enough. Example: with jobs 1 to 3, deleting 3 leaves
        ' bound 2.
        If Numero = MaxLibretto Then
            'l'ultimo: non bisogna fare niente, tranne ridimensionare l'array
            MaxLibretto -= 1
            ' ReDim Preserve keeps slots 0 to MaxLibretto with their contents and discards the
            ' slot above.
            ReDim Preserve LibrettiMisure(MaxLibretto)
            ' Jumps to the shared return, skipping the shift loop and the second resize.
            GoTo eseguito ' per uscire
        End If

        Dim ix As Integer
        ' Each later job ix moves into slot ix - 1, in ascending order. Example: deleting 2 of 4
        ' jobs copies 3 into 2, then 4 into 3, and the final resize drops slot 4. Ascending order
        ' matters because slot ix - 1 has already given up its own job, either the deleted one or
        ' the one moved down in the step before, before it is overwritten.
        For ix = Numero + 1 To MaxLibretto
            Dim iip As Integer
            ' Points of job ix are renumbered in the same pass that moves its slot. A point moved
            ' from ix to ix - 1 is not moved again, since the next pass only looks for ix + 1.
            For iip = 1 To lPuntiTopo.GetCount
                pt = lPuntiTopo.PointByIndex(iip)
                If pt.idLibretto = ix Then
                    ' ix is an Integer, so it is narrowed with CShort to the Short used for job
                    ' numbers; ix - 1 is below an existing job index, so it fits.
                    pt.idLibretto = CShort(ix - 1)
                End If
            Next
            ' Header fields are copied one at a time into slot ix - 1, which still holds the
            ' previous job's data. A header field added to the job type must also be added to this
            ' list, or the moved job would keep the old slot's value for it.
            LibrettiMisure(ix - 1).Titolo = LibrettiMisure(ix).Titolo
            ' idLibretto is not copied but set to the new slot number, so each job's stored id
            ' stays equal to its index.
            LibrettiMisure(ix - 1).idLibretto = CShort(ix - 1)
            LibrettiMisure(ix - 1).Elaborato = LibrettiMisure(ix).Elaborato
            LibrettiMisure(ix - 1).daRielaborare = LibrettiMisure(ix).daRielaborare
            LibrettiMisure(ix - 1).TipoTrasfGPS = LibrettiMisure(ix).TipoTrasfGPS
            LibrettiMisure(ix - 1).FusoUTM = LibrettiMisure(ix).FusoUTM
            LibrettiMisure(ix - 1).Param1 = LibrettiMisure(ix).Param1
            LibrettiMisure(ix - 1).Param2 = LibrettiMisure(ix).Param2
            LibrettiMisure(ix - 1).Param3 = LibrettiMisure(ix).Param3
            LibrettiMisure(ix - 1).Param4 = LibrettiMisure(ix).Param4
            LibrettiMisure(ix - 1).Param5 = LibrettiMisure(ix).Param5
            LibrettiMisure(ix - 1).Param6 = LibrettiMisure(ix).Param6
            LibrettiMisure(ix - 1).Param7 = LibrettiMisure(ix).Param7
            LibrettiMisure(ix - 1).TipoAltiGPS = LibrettiMisure(ix).TipoAltiGPS
            LibrettiMisure(ix - 1).OndulMedia = LibrettiMisure(ix).OndulMedia
            LibrettiMisure(ix - 1).FattScala = LibrettiMisure(ix).FattScala
            LibrettiMisure(ix - 1).Rotazione = LibrettiMisure(ix).Rotazione
            LibrettiMisure(ix - 1).Traslazione.x = LibrettiMisure(ix).Traslazione.x
            LibrettiMisure(ix - 1).Traslazione.y = LibrettiMisure(ix).Traslazione.y
            LibrettiMisure(ix - 1).Traslazione.z = LibrettiMisure(ix).Traslazione.z
            LibrettiMisure(ix - 1).FileGrid = LibrettiMisure(ix).FileGrid
            LibrettiMisure(ix - 1).idLibPregeo = LibrettiMisure(ix).idLibPregeo
            LibrettiMisure(ix - 1).DirImmagini = LibrettiMisure(ix).DirImmagini
            LibrettiMisure(ix - 1).Annotazioni = LibrettiMisure(ix).Annotazioni

            ' Only the detail array that matches the source job's TipoTrasfGPS is copied: 0 or 2
            ' copy PuntiGPS, 1 copies FieldBook, and any other value copies neither.
            Select Case LibrettiMisure(ix).TipoTrasfGPS
                Case 0, 2
                    ' Pmax is the source job's last entry index. ReDim Preserve gives the
                    ' destination array that same bound, keeping its entries up to Pmax and
                    ' dropping any above, and then entries 1 to Pmax are overwritten; entry 0 is
                    ' not copied.
                    Dim Pmax As Integer = LibrettiMisure(ix).PuntiGPS.GetUpperBound(0)
                    ReDim Preserve LibrettiMisure(ix - 1).PuntiGPS(Pmax)
                    Dim ipunto As Integer
                    For ipunto = 1 To Pmax
                        LibrettiMisure(ix - 1).PuntiGPS(ipunto).gpsAntennaModel = LibrettiMisure(ix).PuntiGPS(ipunto).gpsAntennaModel
                        LibrettiMisure(ix - 1).PuntiGPS(ipunto).gpsCenterPhaseZ = LibrettiMisure(ix).PuntiGPS(ipunto).gpsCenterPhaseZ
                        LibrettiMisure(ix - 1).PuntiGPS(ipunto).gpsAntennaD = LibrettiMisure(ix).PuntiGPS(ipunto).gpsAntennaD
                        LibrettiMisure(ix - 1).PuntiGPS(ipunto).gpsBase = LibrettiMisure(ix).PuntiGPS(ipunto).gpsBase
                        LibrettiMisure(ix - 1).PuntiGPS(ipunto).gpsBCoord.x = LibrettiMisure(ix).PuntiGPS(ipunto).gpsBCoord.x
                        LibrettiMisure(ix - 1).PuntiGPS(ipunto).gpsBCoord.y = LibrettiMisure(ix).PuntiGPS(ipunto).gpsBCoord.y
                        LibrettiMisure(ix - 1).PuntiGPS(ipunto).gpsBCoord.z = LibrettiMisure(ix).PuntiGPS(ipunto).gpsBCoord.z
                        LibrettiMisure(ix - 1).PuntiGPS(ipunto).gpsBCoord_s.x = LibrettiMisure(ix).PuntiGPS(ipunto).gpsBCoord_s.x
                        LibrettiMisure(ix - 1).PuntiGPS(ipunto).gpsBCoord_s.y = LibrettiMisure(ix).PuntiGPS(ipunto).gpsBCoord_s.y
                        LibrettiMisure(ix - 1).PuntiGPS(ipunto).gpsBCoord_s.z = LibrettiMisure(ix).PuntiGPS(ipunto).gpsBCoord_s.z
                        LibrettiMisure(ix - 1).PuntiGPS(ipunto).gpsCorrType = LibrettiMisure(ix).PuntiGPS(ipunto).gpsCorrType
                        LibrettiMisure(ix - 1).PuntiGPS(ipunto).gpsStrumento = LibrettiMisure(ix).PuntiGPS(ipunto).gpsStrumento
                        LibrettiMisure(ix - 1).PuntiGPS(ipunto).gpsSNStrumento = LibrettiMisure(ix).PuntiGPS(ipunto).gpsSNStrumento
                        LibrettiMisure(ix - 1).PuntiGPS(ipunto).gpsModem = LibrettiMisure(ix).PuntiGPS(ipunto).gpsModem
                        LibrettiMisure(ix - 1).PuntiGPS(ipunto).gpsRTCM = LibrettiMisure(ix).PuntiGPS(ipunto).gpsRTCM
                        LibrettiMisure(ix - 1).PuntiGPS(ipunto).gpsMountPoint = LibrettiMisure(ix).PuntiGPS(ipunto).gpsMountPoint
                        LibrettiMisure(ix - 1).PuntiGPS(ipunto).gpsDataInizio = LibrettiMisure(ix).PuntiGPS(ipunto).gpsDataInizio
                        LibrettiMisure(ix - 1).PuntiGPS(ipunto).gpsOraInizio = LibrettiMisure(ix).PuntiGPS(ipunto).gpsOraInizio
                        Dim iiip As Integer
                        Dim MaxiiP As Integer
                        ' Every per-point array of one entry is read up to the bound of gpsNomiP,
                        ' so each of them must be at least that long in the source.
                        MaxiiP = LibrettiMisure(ix).PuntiGPS(ipunto).gpsNomiP.GetUpperBound(0)
                        ' RedimPreservePunti gets the destination job, the entry index and MaxiiP
                        ' before indexes 1 to MaxiiP of the destination's per-point arrays are
                        ' written.
                        RedimPreservePunti(ix - 1, ipunto, MaxiiP)
                        For iiip = 1 To MaxiiP
                            ' Index 0 of each per-point array is skipped, as it is for entries and
                            ' for jobs.
                            LibrettiMisure(ix - 1).PuntiGPS(ipunto).gpsNomiP(iiip) = LibrettiMisure(ix).PuntiGPS(ipunto).gpsNomiP(iiip)
                            LibrettiMisure(ix - 1).PuntiGPS(ipunto).gpsPointType(iiip) = LibrettiMisure(ix).PuntiGPS(ipunto).gpsPointType(iiip)
                            LibrettiMisure(ix - 1).PuntiGPS(ipunto).gpsCodeP(iiip) = LibrettiMisure(ix).PuntiGPS(ipunto).gpsCodeP(iiip)
                            LibrettiMisure(ix - 1).PuntiGPS(ipunto).gpsCoordg(iiip).Lat = LibrettiMisure(ix).PuntiGPS(ipunto).gpsCoordg(iiip).Lat
                            LibrettiMisure(ix - 1).PuntiGPS(ipunto).gpsCoordg(iiip).Lon = LibrettiMisure(ix).PuntiGPS(ipunto).gpsCoordg(iiip).Lon
                            LibrettiMisure(ix - 1).PuntiGPS(ipunto).gpsCoordg(iiip).Alt = LibrettiMisure(ix).PuntiGPS(ipunto).gpsCoordg(iiip).Alt
                            LibrettiMisure(ix - 1).PuntiGPS(ipunto).gpsCoord(iiip).x = LibrettiMisure(ix).PuntiGPS(ipunto).gpsCoord(iiip).x
                            LibrettiMisure(ix - 1).PuntiGPS(ipunto).gpsCoord(iiip).y = LibrettiMisure(ix).PuntiGPS(ipunto).gpsCoord(iiip).y
                            LibrettiMisure(ix - 1).PuntiGPS(ipunto).gpsCoord(iiip).z = LibrettiMisure(ix).PuntiGPS(ipunto).gpsCoord(iiip).z
                            LibrettiMisure(ix - 1).PuntiGPS(ipunto).gpsPdop(iiip) = LibrettiMisure(ix).PuntiGPS(ipunto).gpsPdop(iiip)
                            LibrettiMisure(ix - 1).PuntiGPS(ipunto).gpsHdop(iiip) = LibrettiMisure(ix).PuntiGPS(ipunto).gpsHdop(iiip)
                            LibrettiMisure(ix - 1).PuntiGPS(ipunto).gpsVdop(iiip) = LibrettiMisure(ix).PuntiGPS(ipunto).gpsVdop(iiip)
                            LibrettiMisure(ix - 1).PuntiGPS(ipunto).gpsTdop(iiip) = LibrettiMisure(ix).PuntiGPS(ipunto).gpsTdop(iiip)
                            LibrettiMisure(ix - 1).PuntiGPS(ipunto).gpsGdop(iiip) = LibrettiMisure(ix).PuntiGPS(ipunto).gpsGdop(iiip)
                            LibrettiMisure(ix - 1).PuntiGPS(ipunto).GpsErr(iiip).x = LibrettiMisure(ix).PuntiGPS(ipunto).GpsErr(iiip).x
                            LibrettiMisure(ix - 1).PuntiGPS(ipunto).GpsErr(iiip).y = LibrettiMisure(ix).PuntiGPS(ipunto).GpsErr(iiip).y
                            LibrettiMisure(ix - 1).PuntiGPS(ipunto).GpsErr(iiip).z = LibrettiMisure(ix).PuntiGPS(ipunto).GpsErr(iiip).z

                            LibrettiMisure(ix - 1).PuntiGPS(ipunto).gpsStatus(iiip) = LibrettiMisure(ix).PuntiGPS(ipunto).gpsStatus(iiip)
                            LibrettiMisure(ix - 1).PuntiGPS(ipunto).gpsHantenna(iiip) = LibrettiMisure(ix).PuntiGPS(ipunto).gpsHantenna(iiip)
                            LibrettiMisure(ix - 1).PuntiGPS(ipunto).gpsMat(iiip) = LibrettiMisure(ix).PuntiGPS(ipunto).gpsMat(iiip)
                            LibrettiMisure(ix - 1).PuntiGPS(ipunto).gpsEpoche(iiip) = LibrettiMisure(ix).PuntiGPS(ipunto).gpsEpoche(iiip)
                            LibrettiMisure(ix - 1).PuntiGPS(ipunto).gpsLocalTime(iiip) = LibrettiMisure(ix).PuntiGPS(ipunto).gpsLocalTime(iiip)
                            LibrettiMisure(ix - 1).PuntiGPS(ipunto).gpsSat(iiip) = LibrettiMisure(ix).PuntiGPS(ipunto).gpsSat(iiip)
                            LibrettiMisure(ix - 1).PuntiGPS(ipunto).gpsHantennaMode(iiip) = LibrettiMisure(ix).PuntiGPS(ipunto).gpsHantennaMode(iiip)
                            LibrettiMisure(ix - 1).PuntiGPS(ipunto).gpsStartWeek(iiip) = LibrettiMisure(ix).PuntiGPS(ipunto).gpsStartWeek(iiip)
                            LibrettiMisure(ix - 1).PuntiGPS(ipunto).gpsStartSeconds(iiip) = LibrettiMisure(ix).PuntiGPS(ipunto).gpsStartSeconds(iiip)
                            LibrettiMisure(ix - 1).PuntiGPS(ipunto).gpsEndWeek(iiip) = LibrettiMisure(ix).PuntiGPS(ipunto).gpsEndWeek(iiip)
                            LibrettiMisure(ix - 1).PuntiGPS(ipunto).gpsEndSeconds(iiip) = LibrettiMisure(ix).PuntiGPS(ipunto).gpsEndSeconds(iiip)
                            LibrettiMisure(ix - 1).PuntiGPS(ipunto).gpsCoord_s(iiip).y = LibrettiMisure(ix).PuntiGPS(ipunto).gpsCoord_s(iiip).y
                            LibrettiMisure(ix - 1).PuntiGPS(ipunto).gpsCoord_s(iiip).x = LibrettiMisure(ix).PuntiGPS(ipunto).gpsCoord_s(iiip).x
                            LibrettiMisure(ix - 1).PuntiGPS(ipunto).gpsCoord_s(iiip).z = LibrettiMisure(ix).PuntiGPS(ipunto).gpsCoord_s(iiip).z
                            LibrettiMisure(ix - 1).PuntiGPS(ipunto).gpsColoreSimb(iiip) = LibrettiMisure(ix).PuntiGPS(ipunto).gpsColoreSimb(iiip)
                            LibrettiMisure(ix - 1).PuntiGPS(ipunto).gpsColoreTxt(iiip) = LibrettiMisure(ix).PuntiGPS(ipunto).gpsColoreTxt(iiip)
                            LibrettiMisure(ix - 1).PuntiGPS(ipunto).gpsDimSimb(iiip) = LibrettiMisure(ix).PuntiGPS(ipunto).gpsDimSimb(iiip)
                            LibrettiMisure(ix - 1).PuntiGPS(ipunto).gpsRotSimb(iiip) = LibrettiMisure(ix).PuntiGPS(ipunto).gpsRotSimb(iiip)
                            LibrettiMisure(ix - 1).PuntiGPS(ipunto).gpsHFont(iiip) = LibrettiMisure(ix).PuntiGPS(ipunto).gpsHFont(iiip)
                            LibrettiMisure(ix - 1).PuntiGPS(ipunto).gpsNomeFont(iiip) = LibrettiMisure(ix).PuntiGPS(ipunto).gpsNomeFont(iiip)
                            LibrettiMisure(ix - 1).PuntiGPS(ipunto).gpsOffset(iiip).x = LibrettiMisure(ix).PuntiGPS(ipunto).gpsOffset(iiip).x
                            LibrettiMisure(ix - 1).PuntiGPS(ipunto).gpsOffset(iiip).y = LibrettiMisure(ix).PuntiGPS(ipunto).gpsOffset(iiip).y
                            LibrettiMisure(ix - 1).PuntiGPS(ipunto).gpsSimbolo(iiip) = LibrettiMisure(ix).PuntiGPS(ipunto).gpsSimbolo(iiip)
                            LibrettiMisure(ix - 1).PuntiGPS(ipunto).gpsLayer(iiip) = LibrettiMisure(ix).PuntiGPS(ipunto).gpsLayer(iiip)
                            LibrettiMisure(ix - 1).PuntiGPS(ipunto).gpsIdLib(iiip) = LibrettiMisure(ix).PuntiGPS(ipunto).gpsIdLib(iiip)
                            LibrettiMisure(ix - 1).PuntiGPS(ipunto).gpsAttivo(iiip) = LibrettiMisure(ix).PuntiGPS(ipunto).gpsAttivo(iiip)
                            LibrettiMisure(ix - 1).PuntiGPS(ipunto).GpsValido(iiip) = LibrettiMisure(ix).PuntiGPS(ipunto).GpsValido(iiip)
                            LibrettiMisure(ix - 1).PuntiGPS(ipunto).gpsScheda(iiip) = LibrettiMisure(ix).PuntiGPS(ipunto).gpsScheda(iiip)
                            LibrettiMisure(ix - 1).PuntiGPS(ipunto).gpsPhoto(iiip) = LibrettiMisure(ix).PuntiGPS(ipunto).gpsPhoto(iiip)
                        Next
                    Next

                ' This branch follows the same steps as the GPS branch, with FieldBook entries in
                ' place of PuntiGPS entries and NomePunto giving the inner bound.
                Case 1
                    Dim Pmax As Integer = LibrettiMisure(ix).FieldBook.GetUpperBound(0)
                    ' Same sizing rule as the GPS branch: the destination bound becomes the
                    ' source's Pmax, and entries 1 to Pmax are overwritten.
                    ReDim Preserve LibrettiMisure(ix - 1).FieldBook(Pmax)
                    Dim ipunto As Integer
                    For ipunto = 1 To Pmax
                        LibrettiMisure(ix - 1).FieldBook(ipunto).NomeStazione = LibrettiMisure(ix).FieldBook(ipunto).NomeStazione
                        LibrettiMisure(ix - 1).FieldBook(ipunto).HsStazione = LibrettiMisure(ix).FieldBook(ipunto).HsStazione
                        LibrettiMisure(ix - 1).FieldBook(ipunto).InfoStazione = LibrettiMisure(ix).FieldBook(ipunto).InfoStazione
                        LibrettiMisure(ix - 1).FieldBook(ipunto).CodiceStazione = LibrettiMisure(ix).FieldBook(ipunto).CodiceStazione
                        LibrettiMisure(ix - 1).FieldBook(ipunto).TipoStazione = LibrettiMisure(ix).FieldBook(ipunto).TipoStazione
                        LibrettiMisure(ix - 1).FieldBook(ipunto).CoordinateStazione.x = LibrettiMisure(ix).FieldBook(ipunto).CoordinateStazione.x
                        LibrettiMisure(ix - 1).FieldBook(ipunto).CoordinateStazione.y = LibrettiMisure(ix).FieldBook(ipunto).CoordinateStazione.y
                        LibrettiMisure(ix - 1).FieldBook(ipunto).CoordinateStazione.z = LibrettiMisure(ix).FieldBook(ipunto).CoordinateStazione.z
                        LibrettiMisure(ix - 1).FieldBook(ipunto).GeograficheStazione.Lat = LibrettiMisure(ix).FieldBook(ipunto).GeograficheStazione.Lat
                        LibrettiMisure(ix - 1).FieldBook(ipunto).GeograficheStazione.Lon = LibrettiMisure(ix).FieldBook(ipunto).GeograficheStazione.Lon
                        LibrettiMisure(ix - 1).FieldBook(ipunto).GeograficheStazione.Alt = LibrettiMisure(ix).FieldBook(ipunto).GeograficheStazione.Alt
                        LibrettiMisure(ix - 1).FieldBook(ipunto).AttivoStazione = LibrettiMisure(ix).FieldBook(ipunto).AttivoStazione
                        LibrettiMisure(ix - 1).FieldBook(ipunto).LayerStazione = LibrettiMisure(ix).FieldBook(ipunto).LayerStazione
                        LibrettiMisure(ix - 1).FieldBook(ipunto).ColoreSimbStazione = LibrettiMisure(ix).FieldBook(ipunto).ColoreSimbStazione
                        LibrettiMisure(ix - 1).FieldBook(ipunto).ColoreTxtStazione = LibrettiMisure(ix).FieldBook(ipunto).ColoreTxtStazione
                        LibrettiMisure(ix - 1).FieldBook(ipunto).DimSimbStazione = LibrettiMisure(ix).FieldBook(ipunto).DimSimbStazione
                        LibrettiMisure(ix - 1).FieldBook(ipunto).RotSimbStazione = LibrettiMisure(ix).FieldBook(ipunto).RotSimbStazione
                        LibrettiMisure(ix - 1).FieldBook(ipunto).HFontStazione = LibrettiMisure(ix).FieldBook(ipunto).HFontStazione
                        LibrettiMisure(ix - 1).FieldBook(ipunto).NomeFontStazione = LibrettiMisure(ix).FieldBook(ipunto).NomeFontStazione
                        LibrettiMisure(ix - 1).FieldBook(ipunto).OffsetStazione.x = LibrettiMisure(ix).FieldBook(ipunto).OffsetStazione.x
                        LibrettiMisure(ix - 1).FieldBook(ipunto).OffsetStazione.y = LibrettiMisure(ix).FieldBook(ipunto).OffsetStazione.y
                        LibrettiMisure(ix - 1).FieldBook(ipunto).SimboloStazione = LibrettiMisure(ix).FieldBook(ipunto).SimboloStazione
                        Dim iiip As Integer
                        Dim MaxiiP As Integer
                        ' Every per-point array below is read up to the bound of NomePunto, so in
                        ' the source they must all be at least this long.
                        MaxiiP = LibrettiMisure(ix).FieldBook(ipunto).NomePunto.GetUpperBound(0)
                        ' RidimensionaPuntoLib is called at the same point as RedimPreservePunti
                        ' in the GPS branch, with the destination job, entry and MaxiiP, before
                        ' the writes.
                        RidimensionaPuntoLib(ix - 1, ipunto, MaxiiP)
                        For iiip = 1 To MaxiiP
                            LibrettiMisure(ix - 1).FieldBook(ipunto).NomePunto(iiip) = LibrettiMisure(ix).FieldBook(ipunto).NomePunto(iiip)
                            LibrettiMisure(ix - 1).FieldBook(ipunto).HpPunto(iiip) = LibrettiMisure(ix).FieldBook(ipunto).HpPunto(iiip)
                            LibrettiMisure(ix - 1).FieldBook(ipunto).InfoPunto(iiip) = LibrettiMisure(ix).FieldBook(ipunto).InfoPunto(iiip)
                            LibrettiMisure(ix - 1).FieldBook(ipunto).CodicePunto(iiip) = LibrettiMisure(ix).FieldBook(ipunto).CodicePunto(iiip)
                            LibrettiMisure(ix - 1).FieldBook(ipunto).LOdiritta(iiip) = LibrettiMisure(ix).FieldBook(ipunto).LOdiritta(iiip)
                            LibrettiMisure(ix - 1).FieldBook(ipunto).LOrovescia(iiip) = LibrettiMisure(ix).FieldBook(ipunto).LOrovescia(iiip)
                            LibrettiMisure(ix - 1).FieldBook(ipunto).LOmedia(iiip) = LibrettiMisure(ix).FieldBook(ipunto).LOmedia(iiip)
                            LibrettiMisure(ix - 1).FieldBook(ipunto).LOcorretta(iiip) = LibrettiMisure(ix).FieldBook(ipunto).LOcorretta(iiip)
                            LibrettiMisure(ix - 1).FieldBook(ipunto).LOcalcolo(iiip) = LibrettiMisure(ix).FieldBook(ipunto).LOcalcolo(iiip)
                            LibrettiMisure(ix - 1).FieldBook(ipunto).LVdiritta(iiip) = LibrettiMisure(ix).FieldBook(ipunto).LVdiritta(iiip)
                            LibrettiMisure(ix - 1).FieldBook(ipunto).LVrovescia(iiip) = LibrettiMisure(ix).FieldBook(ipunto).LVrovescia(iiip)
                            LibrettiMisure(ix - 1).FieldBook(ipunto).LVmedia(iiip) = LibrettiMisure(ix).FieldBook(ipunto).LVmedia(iiip)
                            LibrettiMisure(ix - 1).FieldBook(ipunto).LVcorretta(iiip) = LibrettiMisure(ix).FieldBook(ipunto).LVcorretta(iiip)
                            LibrettiMisure(ix - 1).FieldBook(ipunto).LVcalcolo(iiip) = LibrettiMisure(ix).FieldBook(ipunto).LVcalcolo(iiip)
                            LibrettiMisure(ix - 1).FieldBook(ipunto).DTdiritta(iiip) = LibrettiMisure(ix).FieldBook(ipunto).DTdiritta(iiip)
                            LibrettiMisure(ix - 1).FieldBook(ipunto).DTrovescia(iiip) = LibrettiMisure(ix).FieldBook(ipunto).DTrovescia(iiip)
                            LibrettiMisure(ix - 1).FieldBook(ipunto).DTmedia(iiip) = LibrettiMisure(ix).FieldBook(ipunto).DTmedia(iiip)
                            LibrettiMisure(ix - 1).FieldBook(ipunto).DTcorretta(iiip) = LibrettiMisure(ix).FieldBook(ipunto).DTcorretta(iiip)
                            LibrettiMisure(ix - 1).FieldBook(ipunto).DTcalcolo(iiip) = LibrettiMisure(ix).FieldBook(ipunto).DTcalcolo(iiip)
                            LibrettiMisure(ix - 1).FieldBook(ipunto).DTorizzontale(iiip) = LibrettiMisure(ix).FieldBook(ipunto).DTorizzontale(iiip)
                            LibrettiMisure(ix - 1).FieldBook(ipunto).Dislivello(iiip) = LibrettiMisure(ix).FieldBook(ipunto).Dislivello(iiip)
                            LibrettiMisure(ix - 1).FieldBook(ipunto).Temperatura(iiip) = LibrettiMisure(ix).FieldBook(ipunto).Temperatura(iiip)
                            LibrettiMisure(ix - 1).FieldBook(ipunto).Pressione(iiip) = LibrettiMisure(ix).FieldBook(ipunto).Pressione(iiip)
                            LibrettiMisure(ix - 1).FieldBook(ipunto).ECCtrasversale(iiip) = LibrettiMisure(ix).FieldBook(ipunto).ECCtrasversale(iiip)
                            LibrettiMisure(ix - 1).FieldBook(ipunto).ECCorizzontale(iiip) = LibrettiMisure(ix).FieldBook(ipunto).ECCorizzontale(iiip)
                            LibrettiMisure(ix - 1).FieldBook(ipunto).CostantePrisma(iiip) = LibrettiMisure(ix).FieldBook(ipunto).CostantePrisma(iiip)
                            LibrettiMisure(ix - 1).FieldBook(ipunto).TipoPunto(iiip) = LibrettiMisure(ix).FieldBook(ipunto).TipoPunto(iiip)
                            LibrettiMisure(ix - 1).FieldBook(ipunto).CoordinatePunto(iiip).x = LibrettiMisure(ix).FieldBook(ipunto).CoordinatePunto(iiip).x
                            LibrettiMisure(ix - 1).FieldBook(ipunto).CoordinatePunto(iiip).y = LibrettiMisure(ix).FieldBook(ipunto).CoordinatePunto(iiip).y
                            LibrettiMisure(ix - 1).FieldBook(ipunto).CoordinatePunto(iiip).z = LibrettiMisure(ix).FieldBook(ipunto).CoordinatePunto(iiip).z
                            LibrettiMisure(ix - 1).FieldBook(ipunto).GeografichePunto(iiip).Lat = LibrettiMisure(ix).FieldBook(ipunto).GeografichePunto(iiip).Lat
                            LibrettiMisure(ix - 1).FieldBook(ipunto).GeografichePunto(iiip).Lon = LibrettiMisure(ix).FieldBook(ipunto).GeografichePunto(iiip).Lon
                            LibrettiMisure(ix - 1).FieldBook(ipunto).GeografichePunto(iiip).Alt = LibrettiMisure(ix).FieldBook(ipunto).GeografichePunto(iiip).Alt
                            LibrettiMisure(ix - 1).FieldBook(ipunto).SchedaPunto(iiip) = LibrettiMisure(ix).FieldBook(ipunto).SchedaPunto(iiip)
                            LibrettiMisure(ix - 1).FieldBook(ipunto).PhotoPunto(iiip) = LibrettiMisure(ix).FieldBook(ipunto).PhotoPunto(iiip)
                            LibrettiMisure(ix - 1).FieldBook(ipunto).StratoPunto(iiip) = LibrettiMisure(ix).FieldBook(ipunto).StratoPunto(iiip)
                            LibrettiMisure(ix - 1).FieldBook(ipunto).AttivoPunto(iiip) = LibrettiMisure(ix).FieldBook(ipunto).AttivoPunto(iiip)
                            LibrettiMisure(ix - 1).FieldBook(ipunto).LayerPunto(iiip) = LibrettiMisure(ix).FieldBook(ipunto).LayerPunto(iiip)
                            LibrettiMisure(ix - 1).FieldBook(ipunto).ColoreSimbPunto(iiip) = LibrettiMisure(ix).FieldBook(ipunto).ColoreSimbPunto(iiip)
                            LibrettiMisure(ix - 1).FieldBook(ipunto).ColoreTxtPunto(iiip) = LibrettiMisure(ix).FieldBook(ipunto).ColoreTxtPunto(iiip)
                            LibrettiMisure(ix - 1).FieldBook(ipunto).DimSimbPunto(iiip) = LibrettiMisure(ix).FieldBook(ipunto).DimSimbPunto(iiip)
                            LibrettiMisure(ix - 1).FieldBook(ipunto).RotSimbPunto(iiip) = LibrettiMisure(ix).FieldBook(ipunto).RotSimbPunto(iiip)
                            LibrettiMisure(ix - 1).FieldBook(ipunto).HFontPunto(iiip) = LibrettiMisure(ix).FieldBook(ipunto).HFontPunto(iiip)
                            LibrettiMisure(ix - 1).FieldBook(ipunto).NomeFontPunto(iiip) = LibrettiMisure(ix).FieldBook(ipunto).NomeFontPunto(iiip)
                            LibrettiMisure(ix - 1).FieldBook(ipunto).OffsetPunto(iiip).x = LibrettiMisure(ix).FieldBook(ipunto).OffsetPunto(iiip).x
                            LibrettiMisure(ix - 1).FieldBook(ipunto).OffsetPunto(iiip).y = LibrettiMisure(ix).FieldBook(ipunto).OffsetPunto(iiip).y
                            LibrettiMisure(ix - 1).FieldBook(ipunto).SimboloPunto(iiip) = LibrettiMisure(ix).FieldBook(ipunto).SimboloPunto(iiip)
                            LibrettiMisure(ix - 1).FieldBook(ipunto).TempoMisura(iiip) = LibrettiMisure(ix).FieldBook(ipunto).TempoMisura(iiip)
                        Next
                    Next
            End Select
        Next
        ' After the loop the last slot still holds the job that was just copied into the slot
        ' below it, so the bound drops by one. Example: with 4 jobs and Numero 2, MaxLibretto goes
        ' from 4 to 3.
        MaxLibretto -= 1

        ' ReDim Preserve keeps slots 0 to the new bound and discards the duplicate last slot.
        ReDim Preserve LibrettiMisure(MaxLibretto)

' Both the last-job shortcut and the full shift arrive here with the array already one slot
' shorter.
eseguito:

        ' eseguito is returned whether or not the dialog was shown; annullato comes only from the
        ' cancel exit and the no-job exit above.
        Return RisultatoCancellaLavoro.eseguito

    End Function

End Class

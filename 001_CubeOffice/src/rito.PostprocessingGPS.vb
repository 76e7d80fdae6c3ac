' Gathers GPS points from the loaded field books into a post-processing form, shows the form, and
' then writes the form's corrected results back over the existing points, into a new GPS field
' book, or both. Gathering walks each book whose TipoTrasfGPS is 0 or 2, station by station and
' point by point, and can keep only points whose status contains "fixed". As it goes it fills
' fPostCalc.PostProcessPoint, the point grid and the name combo in step, and tracks the earliest
' and latest GPS week and second. If the modal form closes without Annulla, a second dialog
' supplies layer, colour and symbol choices for each solution status. Each write-back path first
' records an undo entry through ReindirFileUndo and MemUndo, then updates LibrettiMisure and the
' drawing's topographic points, and finally regenerates the graphics.
Partial Public Class rito
    Inherits RibbonForm

    ''' <summary>
    ''' Runs the whole workflow in one pass. It exits early when there are no books, when no point
    ''' qualifies, or when the form is cancelled; otherwise fPostCalc is closed and disposed at the
    ''' end, whichever write-back paths ran.
    ''' </summary>
    Public Sub CercaPuntiGPSdaPostprocessare()

        ' These receive the geocentric X, Y and Z computed for each gathered point before they are
        ' copied into Geocentrica.
        Dim xtemp As Double
        Dim ytemp As Double
        Dim ztemp As Double

        ' Highest index of LibrettiMisure. Books are read from index 1, so slot 0 is not visited
        ' by these loops. The value is raised by one later when a new book is appended.
        Dim NTotLibretti As Integer

        Dim doc As CubeDoc.CubeDocument = getActiveDocument()
        With doc
            .GetLayers()
            .GetRefSys()
        End With
        ' GetUpperBound throws when the array has not been allocated, so a missing book list is
        ' treated as zero books.
        Try
            NTotLibretti = LibrettiMisure.GetUpperBound(0)
        Catch ex As Exception
            NTotLibretti = 0
        End Try

        ' Zero also results when the array exists but holds only slot 0, so that case gets the
        ' same message and exit.
        If NTotLibretti = 0 Then
            MessageBox.Show(MsgLoader.GetMsg(2511), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        ' The form receives the document and is filled below through its public arrays and grid
        ' controls before it is shown.
        Dim fPostCalc As New Postprocessing.frm_postprocessing(doc)

        ' Titles go into the form's zero-based NomiLibretti, so book jog lands at jog - 1. For
        ' example, three books fill NomiLibretti(0) to NomiLibretti(2).
        For jog As Integer = 1 To NTotLibretti
            ReDim Preserve fPostCalc.NomiLibretti(jog - 1)
            fPostCalc.NomiLibretti(jog - 1) = LibrettiMisure(jog).Titolo
        Next jog
        ' Grid and combo are emptied so that rows and items line up one to one with
        ' PostProcessPoint entries from index 0.
        fPostCalc.DataGridViewPunti.Rows.Clear()
        fPostCalc.cmb_punti.Items.Clear()

        ' jLib ends up holding the index of the last book that contributed a point. The new book
        ' later copies antenna and instrument data from that book's first station.
        Dim jLib As Integer
        Dim NGpsPtoSta As Integer
        Dim NGpsPto As Integer
        Dim NGpsTot As Integer
        ' vi counts grid rows filled with points and stays equal to NGpsTot during gathering.
        ' Afterwards it drives the padding of the grid.
        Dim vi As Integer = 0
        Dim LibTot As Integer
        Dim vaGPS As Short = 0
        ' Seconds in one GPS week (7 × 24 × 3600), used to turn week differences into seconds.
        Dim EpochGPS As Double = 604800.0
        Dim ToFix As Boolean

        ' F_ESAM stays False until the first accepted point. That point seeds WeekMin, WeekMax,
        ' SecMin and SecMax instead of being compared against the form's initial values.
        Dim F_ESAM As Boolean = False
        ' k is the same variable as K in the loops below, because Visual Basic names ignore letter
        ' case. It is reused later as the point counter of the new book.
        Dim k As Integer
        Dim datatinizio As String
        Dim yearfine As Integer
        Dim dayfine As Integer
        Dim monthfine As Integer
        Dim houfine As Integer
        Dim minfine As Integer
        Dim secfine As Double
        Dim orainizio As Double
        Dim weekfine As Int16
        Dim orafine As Double
        ' Each holds a point's start or end as seconds counted from the start of the WeekMin
        ' current when that point was processed.
        Dim dStartWeek As Double
        Dim dEndWeek As Double
        Dim isesam As Boolean
        ' These hold the layer, colour and symbol chosen per solution status during write-back.
        ' They are declared outside the loops, so they keep the last assigned values when a status
        ' matches no case.
        Dim LayGPSp As Short
        Dim ColSimbo As Short
        Dim NumeroSimbolo As Short

        ' The wait cursor covers the gathering loop and is restored before either result message
        ' can appear.
        Me.Cursor = Cursors.WaitCursor
        NGpsTot = 0

        ' The answer is stored in this form's own DialogResult. Yes restricts gathering to points
        ' whose status contains "fixed" in any letter case.
        Me.DialogResult = MessageBox.Show(MsgLoader.GetMsg(2512), MsgLoader.GetMsg(458), MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        ToFix = (Me.DialogResult = DialogResult.Yes)

        For LibTot = 1 To NTotLibretti

            ' Only books with TipoTrasfGPS 0 or 2 are gathered, and any other value is skipped
            ' silently. The in-place write-back loop further on scans every book.
            Select Case LibrettiMisure(LibTot).TipoTrasfGPS
                Case 0, 2
                    ' A book without allocated PuntiGPS gives zero stations instead of an error.
                    ' The same guard is applied to each station's gpsNomiP.
                    Try
                        NGpsPtoSta = LibrettiMisure(LibTot).PuntiGPS.GetUpperBound(0)
                    Catch ex As Exception
                        NGpsPtoSta = 0
                    End Try
                    For i As Integer = 1 To NGpsPtoSta
                        Try
                            NGpsPto = LibrettiMisure(LibTot).PuntiGPS(i).gpsNomiP.GetUpperBound(0)
                        Catch ex As Exception
                            NGpsPto = 0
                        End Try
                        For K = 1 To NGpsPto
                            ' isesam starts True for every point and is cleared only by the
                            ' fixed-only filter, since InStr returns 0 when "fixed" is absent.
                            isesam = True
                            If ToFix Then
                                If InStr(LibrettiMisure(LibTot).PuntiGPS(i).gpsStatus(K).ToLower, "fixed") = 0 Then
                                    isesam = False
                                End If
                            End If
                            ' Points with an empty name are never gathered, even when they pass
                            ' the status filter.
                            If isesam And LibrettiMisure(LibTot).PuntiGPS(i).gpsNomiP(K) <> "" Then
                                jLib = LibTot
                                NGpsTot = NGpsTot + 1
                                ' PostProcessPoint grows by one per accepted point. It stays
                                ' zero-based and in the same order as the grid rows and combo
                                ' items.
                                ReDim Preserve fPostCalc.PostProcessPoint(NGpsTot - 1)
                                fPostCalc.PostProcessPoint(NGpsTot - 1).Libretto = LibrettiMisure(LibTot).Titolo
                                fPostCalc.PostProcessPoint(NGpsTot - 1).Nome = LibrettiMisure(LibTot).PuntiGPS(i).gpsNomiP(K)
                                fPostCalc.PostProcessPoint(NGpsTot - 1).StartWeek = LibrettiMisure(LibTot).PuntiGPS(i).gpsStartWeek(K)
                                fPostCalc.PostProcessPoint(NGpsTot - 1).StartSeconds = LibrettiMisure(LibTot).PuntiGPS(i).gpsStartSeconds(K)
                                fPostCalc.PostProcessPoint(NGpsTot - 1).EndWeek = LibrettiMisure(LibTot).PuntiGPS(i).gpsEndWeek(K)
                                fPostCalc.PostProcessPoint(NGpsTot - 1).EndSeconds = LibrettiMisure(LibTot).PuntiGPS(i).gpsEndSeconds(K)
                                ' Latitude and longitude are stored in degrees and converted to
                                ' radians here. The geocentric result comes back in xtemp, ytemp
                                ' and ztemp, computed with AsseMaggioreWGS and eWGS.
                                RefSystemDatum.Geodesia.Da_Geografiche_a_Geocentriche(LibrettiMisure(LibTot).PuntiGPS(i).gpsCoordg(K).Lat * Math.PI / 180.0, LibrettiMisure(LibTot).PuntiGPS(i).gpsCoordg(K).Lon * Math.PI / 180.0, LibrettiMisure(LibTot).PuntiGPS(i).gpsCoordg(K).Alt, xtemp, ytemp, ztemp, AsseMaggioreWGS, eWGS)
                                fPostCalc.PostProcessPoint(NGpsTot - 1).Geocentrica.x = xtemp
                                fPostCalc.PostProcessPoint(NGpsTot - 1).Geocentrica.y = ytemp
                                fPostCalc.PostProcessPoint(NGpsTot - 1).Geocentrica.z = ztemp

                                ' Measured keeps the original geographic coordinates and MeasCoord
                                ' the original plane coordinates, alongside the geocentric copy.
                                fPostCalc.PostProcessPoint(NGpsTot - 1).Measured.Lat = LibrettiMisure(LibTot).PuntiGPS(i).gpsCoordg(K).Lat
                                fPostCalc.PostProcessPoint(NGpsTot - 1).Measured.Lon = LibrettiMisure(LibTot).PuntiGPS(i).gpsCoordg(K).Lon
                                fPostCalc.PostProcessPoint(NGpsTot - 1).Measured.Alt = LibrettiMisure(LibTot).PuntiGPS(i).gpsCoordg(K).Alt

                                fPostCalc.PostProcessPoint(NGpsTot - 1).Hp = LibrettiMisure(LibTot).PuntiGPS(i).gpsHantenna(K)
                                fPostCalc.PostProcessPoint(NGpsTot - 1).CentroFase = LibrettiMisure(LibTot).PuntiGPS(i).gpsCenterPhaseZ
                                fPostCalc.PostProcessPoint(NGpsTot - 1).Stato = LibrettiMisure(LibTot).PuntiGPS(i).gpsStatus(K)
                                fPostCalc.PostProcessPoint(NGpsTot - 1).MeasCoord.x = LibrettiMisure(LibTot).PuntiGPS(i).gpsCoord(K).x
                                fPostCalc.PostProcessPoint(NGpsTot - 1).MeasCoord.y = LibrettiMisure(LibTot).PuntiGPS(i).gpsCoord(K).y
                                fPostCalc.PostProcessPoint(NGpsTot - 1).MeasCoord.z = LibrettiMisure(LibTot).PuntiGPS(i).gpsCoord(K).z

                                ' The combo item, grid row and PostProcessPoint entry are added
                                ' together, so index n means the same point in all three.
                                fPostCalc.cmb_punti.Items.Add(LibrettiMisure(LibTot).PuntiGPS(i).gpsNomiP(K))
                                vi = vi + 1
                                fPostCalc.DataGridViewPunti.Rows.Add()
                                ' Column 0 starts as True for every gathered point. Columns 1 to 6
                                ' then hold book title, point name, antenna height, start time,
                                ' duration and lowercase status.
                                fPostCalc.DataGridViewPunti.Rows(vi - 1).Cells(0).Value = True
                                fPostCalc.DataGridViewPunti.Rows(vi - 1).Cells(1).Value = LibrettiMisure(LibTot).Titolo
                                fPostCalc.DataGridViewPunti.Rows(vi - 1).Cells(2).Value = LibrettiMisure(LibTot).PuntiGPS(i).gpsNomiP(K)
                                fPostCalc.DataGridViewPunti.Rows(vi - 1).Cells(3).Value = MyOutFormat(LibrettiMisure(LibTot).PuntiGPS(i).gpsHantenna(K), "0.0000", 0)
                                ' These locals feed the date text and the range tracking. After
                                ' the loop they still hold the last accepted point's values.
                                vaGPS = LibrettiMisure(LibTot).PuntiGPS(i).gpsStartWeek(K)
                                orainizio = LibrettiMisure(LibTot).PuntiGPS(i).gpsStartSeconds(K)
                                weekfine = LibrettiMisure(LibTot).PuntiGPS(i).gpsEndWeek(K)
                                orafine = LibrettiMisure(LibTot).PuntiGPS(i).gpsEndSeconds(K)
                                ' CalcolaData turns a GPS week and seconds of week into calendar
                                ' fields. They are formatted as dd-mm-yyyy/hh: mm:ss, with the
                                ' seconds padded to ten characters.
                                RefSystemDatum.Geodesia.CalcolaData(CInt(vaGPS), orainizio, yearfine, monthfine, dayfine, houfine, minfine, secfine)
                                datatinizio = dayfine.ToString.PadLeft(2, "0") + "-" + monthfine.ToString.PadLeft(2, "0") + "-" + yearfine.ToString + "/" + houfine.ToString.PadLeft(2, "0") + ": " + minfine.ToString.PadLeft(2, "0") + ":" + MyOutFormat(secfine, "0.0000000", 0).PadLeft(10, "0")
                                fPostCalc.DataGridViewPunti.Rows(vi - 1).Cells(4).Value = datatinizio

                                ' Duration in seconds counts both end epochs (+1). In the same
                                ' week, start 100 and end 159 give 60. Across weeks, start week
                                ' 2000 at 604790 and end week 2001 at 9 give 1 × 604800 + 9 −
                                ' 604790 + 1 = 20.
                                If weekfine - vaGPS = 0 Then
                                    datatinizio = MyOutFormat(((orafine - orainizio) + 1), "0.0000000", 0)
                                Else
                                    datatinizio = MyOutFormat((weekfine - vaGPS) * 7 * 24 * 3600 + orafine - orainizio + 1, "0.0000000", 0)
                                End If

                                fPostCalc.DataGridViewPunti.Rows(vi - 1).Cells(5).Value = datatinizio
                                ' Status is shown lowercased, matching the case-insensitive fixed
                                ' filter used above.
                                fPostCalc.DataGridViewPunti.Rows(vi - 1).Cells(6).Value = LibrettiMisure(LibTot).PuntiGPS(i).gpsStatus(K).ToLower

                                ' The first point seeds the range. Its SecMax is its end measured
                                ' from its own start week: starting in week 2000 and ending at
                                ' second 100 of week 2001 gives 604900.
                                If Not F_ESAM Then
                                    fPostCalc.WeekMin = vaGPS
                                    fPostCalc.SecMin = orainizio
                                    fPostCalc.WeekMax = weekfine
                                    fPostCalc.SecMax = orafine + EpochGPS * (weekfine - vaGPS)
                                    F_ESAM = True
                                End If

                                ' Both the start week and the end week can widen the week range.
                                ' For example, WeekMin 2001 drops to 2000 when this point starts
                                ' in week 2000.
                                If vaGPS < fPostCalc.WeekMin Then
                                    fPostCalc.WeekMin = vaGPS
                                End If
                                If vaGPS > fPostCalc.WeekMax Then
                                    fPostCalc.WeekMax = vaGPS
                                End If

                                If weekfine < fPostCalc.WeekMin Then
                                    fPostCalc.WeekMin = weekfine
                                End If
                                If weekfine > fPostCalc.WeekMax Then
                                    fPostCalc.WeekMax = weekfine
                                End If
                                ' Seconds are expressed relative to the current WeekMin so that
                                ' points in different weeks compare on one scale. With WeekMin
                                ' 2000, a point ending at second 100 of week 2001 gives dEndWeek
                                ' 604900.
                                dStartWeek = orainizio + EpochGPS * (vaGPS - fPostCalc.WeekMin)
                                dEndWeek = orafine + EpochGPS * (weekfine - fPostCalc.WeekMin)

                                ' Both the start and the end of each point can move SecMin and
                                ' SecMax.
                                If dStartWeek < fPostCalc.SecMin Then
                                    fPostCalc.SecMin = dStartWeek
                                End If
                                If dStartWeek > fPostCalc.SecMax Then
                                    fPostCalc.SecMax = dStartWeek
                                End If

                                If dEndWeek < fPostCalc.SecMin Then
                                    fPostCalc.SecMin = dEndWeek
                                End If
                                If dEndWeek > fPostCalc.SecMax Then
                                    fPostCalc.SecMax = dEndWeek
                                End If

                            End If

                        Next K
                    Next

            End Select


        Next LibTot

        ' Gathering is over, so the normal cursor returns before the empty-result message or the
        ' modal form.
        Me.Cursor = Cursors.Default

        ' With no qualifying point the form is closed and disposed without ever being shown.
        If NGpsTot = 0 Then
            MessageBox.Show(MsgLoader.GetMsg(2513), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            fPostCalc.Close()
            fPostCalc.Dispose()
            Exit Sub
        End If

        ' Pads the grid with empty rows up to 20. With 7 points, rows 8 to 20 are added; with 20
        ' or more points the loop adds nothing.
        For vi = vi + 1 To 20
            fPostCalc.DataGridViewPunti.Rows.Add()
        Next vi

        ' The summary row's start is copied from grid row 0, which is the first point gathered,
        ' not a computed minimum.
        fPostCalc.DataGridViewRiepilogo.Rows.Add()
        fPostCalc.DataGridViewRiepilogo.Rows(0).Cells(1).Value = MsgLoader.GetMsg(2514)
        fPostCalc.DataGridViewRiepilogo.Rows(0).Cells(2).Value = fPostCalc.DataGridViewPunti.Rows(0).Cells(4).Value
        ' The latest instant is turned back into week and seconds of week by removing whole weeks.
        ' WeekMax 2001, WeekMin 2000 and SecMax 604900 give second 100 of week 2001.
        RefSystemDatum.Geodesia.CalcolaData(fPostCalc.WeekMax, fPostCalc.SecMax - EpochGPS * (fPostCalc.WeekMax - fPostCalc.WeekMin), yearfine, monthfine, dayfine, houfine, minfine, secfine)
        datatinizio = dayfine.ToString.PadLeft(2, "0") + "-" + monthfine.ToString.PadLeft(2, "0") + "-" + yearfine.ToString + "/" + houfine.ToString.PadLeft(2, "0") + ":" + minfine.ToString.PadLeft(2, "0") + ":" + MyOutFormat(secfine, "0.0000000", 0).PadLeft(10, "0")
        fPostCalc.DataGridViewRiepilogo.Rows(0).Cells(3).Value = datatinizio
        fPostCalc.DataGridViewPunti.FirstDisplayedScrollingRowIndex = 0
        ' The form gets the working and temporary folders before ShowDialog, which blocks until
        ' the user closes it.
        fPostCalc.CartellaLavoroAttuale = CartellaLavoroAttuale
        fPostCalc.ThpTempDir = ThpTempDir
        fPostCalc.ShowDialog()

        ' When the form sets Annulla, all write-back is skipped; neither LibrettiMisure nor the
        ' drawing has been changed at this point.
        If fPostCalc.Annulla = True Then
            fPostCalc.Close()
            fPostCalc.Dispose()
            Exit Sub
        End If

        ' TotPuntiTopo is taken before any point is added. It bounds the search for drawn points
        ' during in-place replacement and goes into the new-book undo record.
        Dim vPuntiTopo As CubeDoc.CubePuntiTopo = doc.GetPuntiTopo
        Dim TotPuntiTopo As Integer = vPuntiTopo.GetCount
        'scellta simboli fissed
        Dim simb As New CaratteristichePuntiGPS.frm_caratteristichePuntiGPS(doc)
        ' A second modal dialog supplies the text style and, per solution status, a layer name,
        ' colour and symbol number. Its values are copied out before it is disposed.
        simb.ShowDialog()
        Dim NomeFonteTXT As String
        Dim DimensioneSimb As Double
        Dim DimensioneTesto As Double
        Dim ColoreTesto As Int16
        NomeFonteTXT = simb.NomeFonteTXT
        DimensioneSimb = simb.DimSimboliTopo
        DimensioneTesto = simb.DimTestiFonte
        ColoreTesto = simb.ColoreTestiFonte
        Dim LayerFixed As String
        Dim LayerFloat As String
        Dim LayerSbas As String
        Dim LayerDgps As String
        Dim LayerSingle As String
        Dim LayerPPP As String
        Dim ColoreFixed As Int16
        Dim ColoreFloat As Int16
        Dim ColoreSbas As Int16
        Dim ColoreDgps As Int16
        Dim ColoreSingle As Int16
        Dim ColorePPP As Int16
        Dim IntFixed As Int16
        Dim IntFloat As Int16
        Dim IntSbas As Int16
        Dim IntDGps As Int16
        Dim IntSingle As Int16
        Dim IntPPP As Int16

        LayerFixed = simb.LayerFixed
        LayerFloat = simb.LayerFloat
        LayerSbas = simb.LayerSbas
        LayerDgps = simb.LayerDgps
        LayerSingle = simb.LayerSingle
        LayerPPP = simb.LayerPPP

        ColoreFixed = simb.ColoreFixed
        ColoreFloat = simb.ColoreFloat
        ColoreSbas = simb.ColoreSbas
        ColoreDgps = simb.ColoreDgps
        ColoreSingle = simb.ColoreSingle
        ColorePPP = simb.ColorePPP

        IntFixed = simb.NumeroSimboloFixed
        IntFloat = simb.NumeroSimboloFloat
        IntSbas = simb.NumeroSimboloSbas
        IntDGps = simb.NumeroSimboloDGps
        IntSingle = simb.NumeroSimboloSingle
        IntPPP = simb.NumeroSimboloPPP
        ' The dialog is released here, and from now on only the copied locals are used.
        simb.Close()
        simb.Dispose()
        ' Replacement path: it writes an undo record holding the current topographic points, then
        ' overwrites the matched GPS points and their drawn counterparts in place.
        If fPostCalc.SostituirePuntiGPS = True Then
            ReindirFileUndo()
            ' The record begins with the operation type and ThpFinCAD; four bytes are then skipped
            ' as a placeholder for the point count.
            MemUndo.Write(Convert.ToInt16(TipoOggUndoRedoAutoCad.AggregaPuntiGPS))
            '#1 int32
            MemUndo.Write(ThpFinCAD)
            '#2 int32
            MemUndo.Seek(4, IO.SeekOrigin.Current)
            'leggo punti ed inserisco in undo->al primo Capolinea metto il valore trovato
            'qui salvo tutti i punti perchè tanto il recupero li mette sempre a coppia o primo e fine o un solo asse e il secondo lo azzera
            Dim ContaPuntiUndo As Integer = 0
            ' Each topographic point is passed to MemorizzaDatiUndoPuntiTopo together with
            ' ContaPuntiUndo, whose final value is written back into the placeholder.
            For puntotopo As Integer = 1 To vPuntiTopo.GetCount
                Dim vpto = vPuntiTopo.PointByIndex(puntotopo)
                MemorizzaDatiUndoPuntiTopo(ContaPuntiUndo, vpto, puntotopo)
            Next

            ' Rewinds to offset 4 and writes the count. The stream is closed before any point is
            ' modified.
            MemUndo.Seek(4, IO.SeekOrigin.Begin)
            MemUndo.Write(ContaPuntiUndo)
            MemUndo.Close()
            ' Unlike gathering, every book is scanned here regardless of TipoTrasfGPS. Matches are
            ' found by book title plus point name.
            For LibTot = 1 To NTotLibretti

                Try
                    NGpsPtoSta = LibrettiMisure(LibTot).PuntiGPS.GetUpperBound(0)
                Catch ex As Exception
                    NGpsPtoSta = 0
                End Try
                For i As Integer = 1 To NGpsPtoSta
                    Try
                        NGpsPto = LibrettiMisure(LibTot).PuntiGPS(i).gpsNomiP.GetUpperBound(0)
                    Catch ex As Exception
                        NGpsPto = 0
                    End Try
                    For K = 1 To NGpsPto
                        ' Linear search over the gathered points. Only entries whose Valido is 0
                        ' are written back, and the first matching entry is applied because of the
                        ' Exit For below.
                        For j As Integer = 1 To NGpsTot
                            If fPostCalc.PostProcessPoint(j - 1).Libretto = LibrettiMisure(LibTot).Titolo AndAlso (fPostCalc.PostProcessPoint(j - 1).Nome = LibrettiMisure(LibTot).PuntiGPS(i).gpsNomiP(K) And fPostCalc.PostProcessPoint(j - 1).Valido = 0) Then
                                ' Corrected geographic coordinates, new plane coordinates and the
                                ' new status replace the stored ones.
                                LibrettiMisure(LibTot).PuntiGPS(i).gpsCoordg(K).Lat = fPostCalc.PostProcessPoint(j - 1).Corrected.Lat
                                LibrettiMisure(LibTot).PuntiGPS(i).gpsCoordg(K).Lon = fPostCalc.PostProcessPoint(j - 1).Corrected.Lon
                                LibrettiMisure(LibTot).PuntiGPS(i).gpsCoordg(K).Alt = fPostCalc.PostProcessPoint(j - 1).Corrected.Alt

                                LibrettiMisure(LibTot).PuntiGPS(i).gpsCoord(K).x = fPostCalc.PostProcessPoint(j - 1).NewCoordinates.x
                                LibrettiMisure(LibTot).PuntiGPS(i).gpsCoord(K).y = fPostCalc.PostProcessPoint(j - 1).NewCoordinates.y
                                LibrettiMisure(LibTot).PuntiGPS(i).gpsCoord(K).z = fPostCalc.PostProcessPoint(j - 1).NewCoordinates.z
                                LibrettiMisure(LibTot).PuntiGPS(i).gpsStatus(K) = fPostCalc.PostProcessPoint(j - 1).NuovoStato

                                Dim condiz As String = fPostCalc.PostProcessPoint(j - 1).NuovoStato
                                ' The status text returned by the form picks layer, colour and
                                ' symbol. Matching is case-sensitive, so only these six lowercase
                                ' values are recognised. Any other value leaves the previous
                                ' choices in place, which are zero before the first match.
                                Select Case condiz
                                    Case "fixed"
                                        LayGPSp = InOutData.LayerByName(LayerFixed, True)
                                        ColSimbo = ColoreFixed
                                        NumeroSimbolo = IntFixed
                                    Case "float"
                                        LayGPSp = InOutData.LayerByName(LayerFloat, True)
                                        ColSimbo = ColoreFloat
                                        NumeroSimbolo = IntFloat
                                    Case "sbas"
                                        LayGPSp = InOutData.LayerByName(LayerSbas, True)
                                        ColSimbo = ColoreSbas
                                        NumeroSimbolo = IntSbas
                                    Case "dgps"
                                        LayGPSp = InOutData.LayerByName(LayerDgps, True)
                                        ColSimbo = ColoreDgps
                                        NumeroSimbolo = IntDGps
                                    Case "single"
                                        LayGPSp = InOutData.LayerByName(LayerSingle, True)
                                        ColSimbo = ColoreSingle
                                        NumeroSimbolo = IntSingle
                                    Case "ppp"
                                        LayGPSp = InOutData.LayerByName(LayerPPP, True)
                                        ColSimbo = ColorePPP
                                        NumeroSimbolo = IntPPP


                                End Select
                                ' The chosen style and the dialog's text settings are also stored
                                ' on the GPS point itself, not only on its drawn counterpart.
                                LibrettiMisure(LibTot).PuntiGPS(i).gpsLayer(K) = LayGPSp
                                LibrettiMisure(LibTot).PuntiGPS(i).gpsSimbolo(K) = NumeroSimbolo
                                LibrettiMisure(LibTot).PuntiGPS(i).gpsColoreSimb(K) = ColSimbo
                                LibrettiMisure(LibTot).PuntiGPS(i).gpsDimSimb(K) = CSng(DimensioneSimb)
                                LibrettiMisure(LibTot).PuntiGPS(i).gpsColoreTxt(K) = ColoreTesto
                                LibrettiMisure(LibTot).PuntiGPS(i).gpsNomeFont(K) = NomeFonteTXT
                                LibrettiMisure(LibTot).PuntiGPS(i).gpsHFont(K) = CSng(DimensioneTesto)
                                ' The drawn point is identified by name, book index, station index
                                ' and point index, which must match LibTot, i and K.
                                For puntotopo As Integer = 1 To TotPuntiTopo
                                    Dim vpto = vPuntiTopo.PointByIndex(puntotopo)

                                    If vpto.Nome = fPostCalc.PostProcessPoint(j - 1).Nome And vpto.idLibretto = LibTot And vpto.idStaz = i And vpto.idPoint = K Then
                                        ' Each co3d is rebuilt from the current Pos with one axis
                                        ' replaced, so after the three steps Pos holds all three
                                        ' new coordinates.
                                        vpto.Pos = New CubeDoc.Types.co3d(fPostCalc.PostProcessPoint(j - 1).NewCoordinates.x, vpto.Pos.y, vpto.Pos.z)
                                        vpto.Pos = New CubeDoc.Types.co3d(vpto.Pos.x, fPostCalc.PostProcessPoint(j - 1).NewCoordinates.y, vpto.Pos.z)
                                        vpto.Pos = New CubeDoc.Types.co3d(vpto.Pos.x, vpto.Pos.y, fPostCalc.PostProcessPoint(j - 1).NewCoordinates.z)
                                        vpto.ColoreSimb = ColSimbo
                                        vpto.Layer = LayGPSp
                                        vpto.DimSimb = CSng(DimensioneSimb)
                                        vpto.Simbolo = NumeroSimbolo
                                        vpto.ColoreTxt = ColoreTesto
                                        vpto.HFont = CSng(DimensioneTesto)
                                        vpto.NomeFont = NomeFonteTXT

                                        ' Only the first matching drawn point is updated.
                                        Exit For
                                    End If

                                Next puntotopo

                                ' Leaves the search over gathered points once one entry has been
                                ' applied to this GPS point.
                                Exit For
                            End If
                        Next j

                    Next K
                Next
            Next
            ' Redraws after the in-place changes so the new positions and styles appear.
            RigeneraGrafica(False)
        End If
        ' New-book path. It runs whenever the form names a new GPS book, independently of
        ' replacement, so both paths can run in one call.
        If Not fPostCalc.NuovoLibrettoGPS = "" Then
            'adesso cerco le coordinate senza flag skip dal post processing
            ReindirFileUndo()
            ' The undo record for this path holds the type code, ThpFinCAD and the topographic
            ' point count taken before any import.
            MemUndo.Write(Convert.ToInt16(TipoOggUndoRedoAutoCad.AggregaAggMisureTopo))
            '#1 int32
            MemUndo.Write(ThpFinCAD)
            '#2 int32
            'leggo punti ed inserisco in undo->al primo Capolinea metto il valore trovato
            MemUndo.Write(TotPuntiTopo)
            '#2 int32
            MemUndo.Close()
            ' Suffix appended to every point name copied into the new book.
            Dim ext As String = fPostCalc.EstensioneNomi
            'nuovo libretto gps
            NTotLibretti += 1
            ' The new book takes the next index. With three books it becomes number 4, ReDim
            ' Preserve keeps books 1 to 3, and AttualeTotLib and idLibretto follow that index.
            ReDim Preserve LibrettiMisure(NTotLibretti)
            AttualeTotLib = NTotLibretti
            LibrettiMisure(NTotLibretti).Titolo = fPostCalc.NuovoLibrettoGPS
            LibrettiMisure(NTotLibretti).idLibretto = CShort(NTotLibretti)
            LibrettiMisure(NTotLibretti).Elaborato = False

            ' The new book starts with neutral transformation settings: scale 1 and zero rotation,
            ' translation and parameters.
            LibrettiMisure(NTotLibretti).TipoTrasfGPS = 0
            LibrettiMisure(NTotLibretti).FusoUTM = 0
            LibrettiMisure(NTotLibretti).Param1 = 0.0
            LibrettiMisure(NTotLibretti).Param2 = 0.0
            LibrettiMisure(NTotLibretti).Param3 = 0.0
            LibrettiMisure(NTotLibretti).Param4 = 0.0
            LibrettiMisure(NTotLibretti).Param5 = 0.0
            LibrettiMisure(NTotLibretti).Param6 = 0.0
            LibrettiMisure(NTotLibretti).Param7 = 0.0
            LibrettiMisure(NTotLibretti).TipoAltiGPS = 0
            LibrettiMisure(NTotLibretti).OndulMedia = 0.0
            LibrettiMisure(NTotLibretti).FattScala = 1
            LibrettiMisure(NTotLibretti).Rotazione = 0.0
            LibrettiMisure(NTotLibretti).Traslazione.x = 0.0
            LibrettiMisure(NTotLibretti).Traslazione.y = 0.0
            LibrettiMisure(NTotLibretti).Traslazione.z = 0.0
            LibrettiMisure(NTotLibretti).FileGrid = ""
            LibrettiMisure(NTotLibretti).idLibPregeo = 0
            LibrettiMisure(NTotLibretti).DirImmagini = ""
            LibrettiMisure(NTotLibretti).Annotazioni = ""
            'creo array di punti (ptostaz)
            Dim ptosta As Integer = 1
            ' A single station at index 1 holds all new points. Antenna and instrument fields come
            ' from station 1 of book jLib, and the base position comes from the form's geocentric
            ' base coordinates.
            ReDim Preserve LibrettiMisure(NTotLibretti).PuntiGPS(ptosta)
            LibrettiMisure(NTotLibretti).PuntiGPS(ptosta).gpsAntennaModel = LibrettiMisure(jLib).PuntiGPS(1).gpsAntennaModel
            LibrettiMisure(NTotLibretti).PuntiGPS(ptosta).gpsCenterPhaseZ = LibrettiMisure(jLib).PuntiGPS(1).gpsCenterPhaseZ
            LibrettiMisure(NTotLibretti).PuntiGPS(ptosta).gpsAntennaD = LibrettiMisure(jLib).PuntiGPS(1).gpsAntennaD
            LibrettiMisure(NTotLibretti).PuntiGPS(ptosta).gpsBase = fPostCalc.NomeBase
            LibrettiMisure(NTotLibretti).PuntiGPS(ptosta).gpsBCoord.x = fPostCalc.BGeocentricaX
            LibrettiMisure(NTotLibretti).PuntiGPS(ptosta).gpsBCoord.y = fPostCalc.BGeocentricaY
            LibrettiMisure(NTotLibretti).PuntiGPS(ptosta).gpsBCoord.z = fPostCalc.BGeocentricaZ
            LibrettiMisure(NTotLibretti).PuntiGPS(ptosta).gpsBCoord_s.x = 0.0
            LibrettiMisure(NTotLibretti).PuntiGPS(ptosta).gpsBCoord_s.y = 0.0
            LibrettiMisure(NTotLibretti).PuntiGPS(ptosta).gpsBCoord_s.z = 0.0
            LibrettiMisure(NTotLibretti).PuntiGPS(ptosta).gpsCorrType = ""
            LibrettiMisure(NTotLibretti).PuntiGPS(ptosta).gpsStrumento = LibrettiMisure(jLib).PuntiGPS(1).gpsStrumento 'serve per le solution (non va bene per le soltuion systems che si prende da un'altra parte
            LibrettiMisure(NTotLibretti).PuntiGPS(ptosta).gpsSNStrumento = LibrettiMisure(jLib).PuntiGPS(1).gpsSNStrumento
            LibrettiMisure(NTotLibretti).PuntiGPS(ptosta).gpsModem = ""
            LibrettiMisure(NTotLibretti).PuntiGPS(ptosta).gpsRTCM = ""
            LibrettiMisure(NTotLibretti).PuntiGPS(ptosta).gpsMountPoint = ""

            ' The new field book's start and end dates come from the dStartWeek and dEndWeek left
            ' by the last gathered point. The end is shifted back by the span between WeekMax and
            ' WeekMin; with a single week the shift is zero.
            RefSystemDatum.Geodesia.CalcolaData(fPostCalc.WeekMin, dStartWeek, yearfine, monthfine, dayfine, houfine, minfine, secfine)
            LibrettiMisure(NTotLibretti).PuntiGPS(ptosta).gpsDataInizio = dayfine.ToString.PadLeft(2, "0") + "-" + monthfine.ToString.PadLeft(2, "0") + "-" + yearfine.ToString
            LibrettiMisure(NTotLibretti).PuntiGPS(ptosta).gpsOraInizio = houfine.ToString.PadLeft(2, "0") + ":" + minfine.ToString.PadLeft(2, "0") + ":" + MyOutFormat(secfine, "0.0000000", 0).PadLeft(10, "0")

            RefSystemDatum.Geodesia.CalcolaData(fPostCalc.WeekMax, dEndWeek - EpochGPS * (fPostCalc.WeekMax - fPostCalc.WeekMin), yearfine, monthfine, dayfine, houfine, minfine, secfine)
            LibrettiMisure(NTotLibretti).PuntiGPS(ptosta).gpsDataFine = dayfine.ToString.PadLeft(2, "0") + "-" + monthfine.ToString.PadLeft(2, "0") + "-" + yearfine.ToString
            LibrettiMisure(NTotLibretti).PuntiGPS(ptosta).gpsOraFine = houfine.ToString.PadLeft(2, "0") + ":" + minfine.ToString.PadLeft(2, "0") + ":" + MyOutFormat(secfine, "0.0000000", 0).PadLeft(10, "0")
            ' k numbers the points of the new station from 1. RedimPreservePunti is called with it
            ' before entry k is written.
            k = 0
            For j As Integer = 1 To NGpsTot
                ' Only gathered points with Valido 0 are copied. Each is looked up in its source
                ' book by title and name to copy the fields the form does not return.
                If fPostCalc.PostProcessPoint(j - 1).Valido = 0 Then
                    'scrivo qui il codice per la gestione del libretto
                    For ii As Integer = 1 To NTotLibretti - 1
                        If fPostCalc.PostProcessPoint(j - 1).Libretto = LibrettiMisure(ii).Titolo Then
                            Try
                                NGpsPtoSta = LibrettiMisure(ii).PuntiGPS.GetUpperBound(0)
                            Catch ex As Exception
                                NGpsPtoSta = 0
                            End Try
                            For KK As Integer = 1 To NGpsPtoSta
                                Try
                                    NGpsPto = LibrettiMisure(ii).PuntiGPS(KK).gpsNomiP.GetUpperBound(0)
                                Catch ex As Exception
                                    NGpsPto = 0
                                End Try
                                For kkk As Integer = 1 To NGpsPto
                                    ' Within the title-matched book, the first point with this
                                    ' name is the one copied.
                                    If fPostCalc.PostProcessPoint(j - 1).Nome = LibrettiMisure(ii).PuntiGPS(KK).gpsNomiP(kkk) Then
                                        k = k + 1
                                        Dim gpsinss As New InOutData
                                        gpsinss.RedimPreservePunti(NTotLibretti, ptosta, k)
                                        Dim param As String
                                        Dim condiz As String = fPostCalc.PostProcessPoint(j - 1).NuovoStato
                                        Select Case condiz
                                            Case "fixed"
                                                LayGPSp = InOutData.LayerByName(LayerFixed, True)
                                                ColSimbo = ColoreFixed
                                                NumeroSimbolo = IntFixed
                                            Case "float"
                                                LayGPSp = InOutData.LayerByName(LayerFloat, True)
                                                ColSimbo = ColoreFloat
                                                NumeroSimbolo = IntFloat
                                            Case "sbas"
                                                LayGPSp = InOutData.LayerByName(LayerSbas, True)
                                                ColSimbo = ColoreSbas
                                                NumeroSimbolo = IntSbas
                                            Case "dgps"
                                                LayGPSp = InOutData.LayerByName(LayerDgps, True)
                                                ColSimbo = ColoreDgps
                                                NumeroSimbolo = IntDGps
                                            Case "single"
                                                LayGPSp = InOutData.LayerByName(LayerSingle, True)
                                                ColSimbo = ColoreSingle
                                                NumeroSimbolo = IntSingle
                                            Case "ppp"
                                                LayGPSp = InOutData.LayerByName(LayerPPP, True)
                                                ColSimbo = ColorePPP
                                                NumeroSimbolo = IntPPP
                                        End Select
                                        ' Corrected coordinates, new status, satellite count and
                                        ' standard deviations come from the form. Type, code, DOP
                                        ' values, antenna height, epochs and display extras are
                                        ' copied from the source point.
                                        LibrettiMisure(NTotLibretti).PuntiGPS(1).gpsNomiP(k) = fPostCalc.PostProcessPoint(j - 1).Nome + ext

                                        LibrettiMisure(NTotLibretti).PuntiGPS(1).gpsPointType(k) = LibrettiMisure(ii).PuntiGPS(KK).gpsPointType(kkk)
                                        LibrettiMisure(NTotLibretti).PuntiGPS(1).gpsCodeP(k) = LibrettiMisure(ii).PuntiGPS(KK).gpsCodeP(kkk)
                                        LibrettiMisure(NTotLibretti).PuntiGPS(1).gpsCoordg(k).Lat = fPostCalc.PostProcessPoint(j - 1).Corrected.Lat
                                        LibrettiMisure(NTotLibretti).PuntiGPS(1).gpsCoordg(k).Lon = fPostCalc.PostProcessPoint(j - 1).Corrected.Lon
                                        LibrettiMisure(NTotLibretti).PuntiGPS(1).gpsCoordg(k).Alt = fPostCalc.PostProcessPoint(j - 1).Corrected.Alt
                                        LibrettiMisure(NTotLibretti).PuntiGPS(1).gpsCoord(k).x = fPostCalc.PostProcessPoint(j - 1).NewCoordinates.x
                                        LibrettiMisure(NTotLibretti).PuntiGPS(1).gpsCoord(k).y = fPostCalc.PostProcessPoint(j - 1).NewCoordinates.y
                                        LibrettiMisure(NTotLibretti).PuntiGPS(1).gpsCoord(k).z = fPostCalc.PostProcessPoint(j - 1).NewCoordinates.z
                                        LibrettiMisure(NTotLibretti).PuntiGPS(1).gpsPdop(k) = LibrettiMisure(ii).PuntiGPS(KK).gpsPdop(kkk)
                                        LibrettiMisure(NTotLibretti).PuntiGPS(1).gpsHdop(k) = LibrettiMisure(ii).PuntiGPS(KK).gpsHdop(kkk)
                                        LibrettiMisure(NTotLibretti).PuntiGPS(1).gpsVdop(k) = LibrettiMisure(ii).PuntiGPS(KK).gpsVdop(kkk)
                                        LibrettiMisure(NTotLibretti).PuntiGPS(1).gpsTdop(k) = LibrettiMisure(ii).PuntiGPS(KK).gpsTdop(kkk)
                                        LibrettiMisure(NTotLibretti).PuntiGPS(1).gpsGdop(k) = LibrettiMisure(ii).PuntiGPS(KK).gpsGdop(kkk)
                                        ' GpsErr stores the east, north and height standard
                                        ' deviations in x, y and z.
                                        LibrettiMisure(NTotLibretti).PuntiGPS(1).GpsErr(k).x = fPostCalc.PostProcessPoint(j - 1).StDevE
                                        LibrettiMisure(NTotLibretti).PuntiGPS(1).GpsErr(k).y = fPostCalc.PostProcessPoint(j - 1).StDevN
                                        LibrettiMisure(NTotLibretti).PuntiGPS(1).GpsErr(k).z = fPostCalc.PostProcessPoint(j - 1).StDevQ

                                        LibrettiMisure(NTotLibretti).PuntiGPS(1).gpsStatus(k) = fPostCalc.PostProcessPoint(j - 1).NuovoStato
                                        LibrettiMisure(NTotLibretti).PuntiGPS(1).gpsHantenna(k) = LibrettiMisure(ii).PuntiGPS(KK).gpsHantenna(kkk)
                                        ' gpsMat concatenates six values, each formatted with six
                                        ' decimals and no separator between them.
                                        param = MyOutFormat(fPostCalc.PostProcessPoint(j - 1).StDevE, "0.000000", 0) + MyOutFormat(fPostCalc.PostProcessPoint(j - 1).StDevN, "0.000000", 0) + MyOutFormat(fPostCalc.PostProcessPoint(j - 1).StDevQ, "0.000000", 0) + MyOutFormat(fPostCalc.PostProcessPoint(j - 1).StDevNE, "0.000000", 0) + MyOutFormat(fPostCalc.PostProcessPoint(j - 1).StDevEQ, "0.000000", 0) + MyOutFormat(fPostCalc.PostProcessPoint(j - 1).StDevNQ, "0.000000", 0)
                                        LibrettiMisure(NTotLibretti).PuntiGPS(1).gpsMat(k) = param
                                        LibrettiMisure(NTotLibretti).PuntiGPS(1).gpsEpoche(k) = LibrettiMisure(ii).PuntiGPS(KK).gpsEpoche(kkk)
                                        LibrettiMisure(NTotLibretti).PuntiGPS(1).gpsLocalTime(k) = LibrettiMisure(ii).PuntiGPS(KK).gpsLocalTime(kkk)
                                        ' NuoviSat is narrowed to Short; CShort throws if the
                                        ' value falls outside the Short range.
                                        LibrettiMisure(NTotLibretti).PuntiGPS(1).gpsSat(k) = CShort(fPostCalc.PostProcessPoint(j - 1).NuoviSat)
                                        LibrettiMisure(NTotLibretti).PuntiGPS(1).gpsHantennaMode(k) = 0
                                        LibrettiMisure(NTotLibretti).PuntiGPS(1).gpsStartWeek(k) = vaGPS
                                        LibrettiMisure(NTotLibretti).PuntiGPS(1).gpsStartSeconds(k) = orainizio
                                        LibrettiMisure(NTotLibretti).PuntiGPS(1).gpsEndWeek(k) = weekfine
                                        LibrettiMisure(NTotLibretti).PuntiGPS(1).gpsEndSeconds(k) = orafine
                                        LibrettiMisure(NTotLibretti).PuntiGPS(1).gpsCoord_s(k).y = LibrettiMisure(ii).PuntiGPS(KK).gpsCoord_s(kkk).y
                                        LibrettiMisure(NTotLibretti).PuntiGPS(1).gpsCoord_s(k).x = LibrettiMisure(ii).PuntiGPS(KK).gpsCoord_s(kkk).x
                                        LibrettiMisure(NTotLibretti).PuntiGPS(1).gpsCoord_s(k).z = LibrettiMisure(ii).PuntiGPS(KK).gpsCoord_s(kkk).z
                                        LibrettiMisure(NTotLibretti).PuntiGPS(1).gpsColoreSimb(k) = ColSimbo
                                        LibrettiMisure(NTotLibretti).PuntiGPS(1).gpsColoreTxt(k) = ColoreTesto
                                        LibrettiMisure(NTotLibretti).PuntiGPS(1).gpsDimSimb(k) = CSng(DimensioneSimb)
                                        LibrettiMisure(NTotLibretti).PuntiGPS(1).gpsRotSimb(k) = LibrettiMisure(ii).PuntiGPS(KK).gpsRotSimb(kkk)
                                        LibrettiMisure(NTotLibretti).PuntiGPS(1).gpsHFont(k) = CSng(DimensioneTesto)
                                        LibrettiMisure(NTotLibretti).PuntiGPS(1).gpsNomeFont(k) = NomeFonteTXT
                                        LibrettiMisure(NTotLibretti).PuntiGPS(1).gpsOffset(k).x = LibrettiMisure(ii).PuntiGPS(KK).gpsOffset(kkk).x
                                        LibrettiMisure(NTotLibretti).PuntiGPS(1).gpsOffset(k).y = LibrettiMisure(ii).PuntiGPS(KK).gpsOffset(kkk).y
                                        LibrettiMisure(NTotLibretti).PuntiGPS(1).gpsSimbolo(k) = NumeroSimbolo
                                        LibrettiMisure(NTotLibretti).PuntiGPS(1).gpsLayer(k) = LayGPSp
                                        ' Each copied point records the new book as its owner.
                                        LibrettiMisure(NTotLibretti).PuntiGPS(1).gpsIdLib(k) = CShort(NTotLibretti)
                                        LibrettiMisure(NTotLibretti).PuntiGPS(1).gpsAttivo(k) = LibrettiMisure(ii).PuntiGPS(KK).gpsAttivo(kkk)
                                        LibrettiMisure(NTotLibretti).PuntiGPS(1).GpsValido(k) = LibrettiMisure(ii).PuntiGPS(KK).GpsValido(kkk)
                                        LibrettiMisure(NTotLibretti).PuntiGPS(1).gpsScheda(k) = LibrettiMisure(ii).PuntiGPS(KK).gpsScheda(kkk)
                                        LibrettiMisure(NTotLibretti).PuntiGPS(1).gpsPhoto(k) = LibrettiMisure(ii).PuntiGPS(KK).gpsPhoto(kkk)
                                        ' Forcing KK and ii to their upper bounds makes the
                                        ' enclosing Next statements end both loops after Exit For.
                                        ' As a result, each gathered point is copied at most once.
                                        KK = NGpsPtoSta
                                        ii = NTotLibretti
                                        Exit For
                                    End If
                                Next kkk
                            Next KK
                        End If


                    Next
                End If

            Next j
            'fine inserimento punti gps nel libretto
            'riconverti in caratteristiche punti topo
            Dim itp As New InOutData
            ' importaGpsComePuntiTopo runs on a fresh InOutData after all new entries are written.
            ' Graphics, layer list and project state are then refreshed.
            itp.importaGpsComePuntiTopo()

            RigeneraGrafica(False)
            PopolaListaLayer()
            AggiornaAutoGestioneProgetto()

        End If
        ' Reached after either, both or neither write-back path; on this route the form is closed
        ' and disposed only here.
        fPostCalc.Close()
        fPostCalc.Dispose()

    End Sub
End Class

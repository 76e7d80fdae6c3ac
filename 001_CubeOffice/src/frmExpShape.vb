' Exports the active document's GPS survey points, drawn lines and polylines, and area contours as
' shapefile triples (.shp, .shx, .dbf), each with a dBASE III attribute table. Once a target name
' is chosen, VeirificaShapeDaCreare scans the data and fills ListaShape with output base names for
' each group: a plain entry, one entry per attached sheet, and one picture entry. btnAvanti_Click
' then walks that list, picks an export case from each entry's suffix and writes the three files.
' Each case first counts its records, because ScriveTestaSHPSHX and the DBF header writers need
' those counts up front, then writes geometry through the Compone* methods and attributes through
' ScriveLineaDBF or ScriveLineaDBFLinea in a second pass with the same filters. The column layout
' lives in form-level arrays: DB_attributes* is filled on load, while TitoloStandard* and
' RispostaStandard are rebuilt per click and reshaped per entry, and every writer method shares
' the stream and writer fields.
Imports CubeDoc
''' <summary>
''' The form closes and disposes itself after an export, so each export runs on a fresh instance
''' whose field arrays start zeroed, which the guards in frmExpShape_Load depend on.
''' </summary>
Public Class frmExpShape
    ''' <summary>
    ''' Full paths of the three output files for the list entry being written; each is the entry
    ''' text plus its extension, and an existing file with that name is deleted before being
    ''' recreated.
    ''' </summary>
    Dim FilePSHP As String = ""
    Dim FilePSHX As String = ""
    Dim FilePDBF As String = ""
    ''' <summary>
    ''' Stream and writer pairs for the current list entry. btnAvanti_Click opens them per entry and
    ''' closes them at the end of that entry; every Compone* and Scrive* method writes through these
    ''' fields, so they may only be called while an entry's files are open.
    ''' </summary>
    Dim FileSHP As System.IO.FileStream
    Dim binary_SHP As System.IO.BinaryWriter
    Dim FileSHX As System.IO.FileStream
    Dim binary_SHX As System.IO.BinaryWriter
    Dim FileDBF As System.IO.FileStream
    Dim binary_DBF As System.IO.BinaryWriter
    ''' <summary>
    ''' Z range of the named GPS points, set by VeirificaShapeDaCreare. ScriveTestaSHPSHX writes it
    ''' into the Z range of both headers of every file, whatever the geometry of that file.
    ''' </summary>
    Dim MinQ As Double
    Dim MaxQ As Double
    ''' <summary>
    ''' Number of standard point columns for the current click: 2, plus 5 with graphic attributes,
    ''' plus 20 with measurement data, which gives 27 with both boxes checked.
    ''' </summary>
    Dim NumeroTitoliStandard As Integer
    Dim NumeroTitoliTotali As Integer
    ''' <summary>
    ''' Parallel arrays describing the DBF columns of the file being written: name (10 characters,
    ''' NUL padded), width, type letter and decimals. btnAvanti_Click, AumentaDb and SetTitoliFoto
    ''' resize all four together, so index i refers to the same column in each.
    ''' </summary>
    Dim TitoloStandard(1) As String
    Dim TitoloStandardL(1) As Byte
    Dim TitoloStandardT(1) As Char
    Dim TitoloStandardD(1) As Byte
    ''' <summary>
    ''' Values of one DBF record, indexed like TitoloStandard. The PreparaRisposte methods fill it,
    ''' and ScriveLineaDBF copies a fixed number of characters from each slot.
    ''' </summary>
    Dim RispostaStandard(1) As String
    ''' <summary>
    ''' The four group suffixes, in the order points, lines, polylines, areas. They come from the
    ''' same messages btnAvanti_Click matches when it reads a list entry back, which keeps list
    ''' names and case selection in step.
    ''' </summary>
    Dim EstensioneNome(3) As String
    ''' <summary>
    ''' Catalogue of the 27 point columns filled on load. Columns 0 and 1 are always exported, 2 to
    ''' 6 are the graphic attributes and 7 to 26 the measurement data, in the slot order
    ''' PreparaRisposte uses for its values.
    ''' </summary>
    Dim DB_attributes(26) As String
    Dim DB_attributesL(26) As Byte
    Dim DB_attributesT(26) As Char
    Dim DB_attributesD(26) As Byte
    ''' <summary>
    ''' The two columns of the line-type files: a 16-character name and a numeric value with 3
    ''' decimals. ScriveTestaLineaDBF declares the first one or both, depending on its numerotitoli
    ''' argument.
    ''' </summary>
    Dim DB_attributesLine(1) As String
    Dim DB_attributesLineL(1) As Byte
    Dim DB_attributesLineT(1) As Char
    Dim DB_attributesLineD(1) As Byte
    ''' <summary>
    ''' Path chosen in the save dialog. VeirificaShapeDaCreare strips a trailing .shp and uses the
    ''' rest as the prefix of every list entry.
    ''' </summary>
    Dim NomeShape As String
    ''' <summary>
    ''' Closes and disposes the form without writing anything.
    ''' </summary>
    Private Sub btnAnnulla_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAnnulla.Click
        Me.Close()
        Me.Dispose()
    End Sub

    ''' <summary>
    ''' Runs the whole export. It builds the standard point columns from the checkboxes, then, for
    ''' every ListaShape entry, chooses the export case from the entry's suffix, recreates the
    ''' .shp/.shx/.dbf files and writes them. Each case makes a counting pass and a writing pass.
    ''' The filters of the two passes must stay identical, or the record counts already written into
    ''' the .shx and .dbf headers will not match the records that follow.
    ''' </summary>
    Private Sub btnAvanti_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAvanti.Click
        ' Both checks return before any file is touched. An empty list means
        ' VeirificaShapeDaCreare found nothing to export for the chosen name and boxes.
        If txt_file.Text.Trim = "" Then
            MessageBox.Show(MsgLoader.GetMsg(14310), MsgLoader.GetMsg(14311), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If
        If ListaShape.Items.Count = 0 Then
            MessageBox.Show(MsgLoader.GetMsg(15974), MsgLoader.GetMsg(14311), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        Dim i As Integer
        Dim Numerotitolicomplessivi As Integer
        Dim NomeS As String
        Dim nomescheda As String
        Dim LunghezzaParteRecordSHPTOT As Integer
        Dim OggettoGPS As Integer
        Dim GS As CubeDoc.CubeLayers
        Dim PT As CubeDoc.CubePuntiTopo
        Dim GC As CubeDoc.CubeContorni
        Dim GD As CubeDoc.CubeEntDisPianta
        Dim DocAttivo As CubeDoc.CubeDocument
        Dim ContaLinee As Integer
        Dim ContaPoli As Integer
        Dim XPoliMin As Double
        Dim YPoliMin As Double
        Dim ZPoliMin As Double
        Dim XPoliMax As Double
        Dim YPoliMax As Double
        Dim ZPoliMax As Double
        Dim NumeroScheda As Integer
        Dim ContaFotoGPS As Integer
        Dim ContaPDBNEG As Integer
        Dim NumeroScheda2 As Integer
        Dim JJ As Integer
        Dim XP1 As Double, YP1 As Double, ZP1 As Double, XP2 As Double, YP2 As Double, ZP2 As Double
        Dim XP3 As Double, YP3 As Double

        Dim NumeroDBGPS As Integer
        Dim NumeroPhoto As Integer
        Dim NumeroComplessivoRecord As Integer

        Dim XGPSg As Double
        Dim YGPSg As Double
        Dim ZGPSg As Double

        Dim Column0 As Integer = 1
        Dim PlanEnt As Types.Disegno
        Dim Tipo_punto As Integer
        Dim ContaP1 As Integer
        Dim NumeroVertici As Integer
        Dim XP0 As Double
        Dim YP0 As Double
        Dim DistanzaT As Double
        Dim XPoliMinP As Double
        Dim YPoliMinP As Double
        Dim ZPoliMinP As Double
        Dim XPoliMaxP As Double
        Dim YPoliMaxP As Double
        Dim ZPoliMaxP As Double
        Dim GC1 As CubeDoc.Contorno

        Dim NumTitoli As Integer

        Dim XPoliMinU As Double
        Dim YPoliMinU As Double
        Dim ZPoliMinU As Double
        Dim XPoliMaxU As Double
        Dim YPoliMaxU As Double
        Dim ZPoliMaxU As Double
        Dim PUZ As Integer
        Dim tuttiVertici As Boolean
        Dim ke As Integer
        Dim keGPS As Integer

        ' Layers, topographic points, contours and drawn entities of the active document. Every
        ' case looks up an entity's layer in GS and exports only entities on visible layers.
        DocAttivo = getActiveDocument()
        GS = DocAttivo.GetLayers
        PT = DocAttivo.GetPuntiTopo
        GC = DocAttivo.GetContorni
        GD = DocAttivo.GetEntDisPianta

        ' Columns 0 and 1 of the catalogue always open the standard point layout; the optional
        ' groups below are appended after them.
        TitoloStandard(0) = DB_attributes(0)
        TitoloStandardL(0) = DB_attributesL(0)
        TitoloStandardT(0) = DB_attributesT(0)
        TitoloStandardD(0) = DB_attributesD(0)
        TitoloStandard(1) = DB_attributes(1)
        TitoloStandardL(1) = DB_attributesL(1)
        TitoloStandardT(1) = DB_attributesT(1)
        TitoloStandardD(1) = DB_attributesD(1)

        Column0 = 1
        ' Graphic columns: five more, copied from DB_attributes 2 to 6 into slots 2 to 6. Column0
        ' tracks the last filled slot, so after this block it is 6.
        If CheckBoxElementiGrafici.Checked = True Then
            ReDim Preserve TitoloStandard(6)
            ReDim Preserve TitoloStandardL(6)
            ReDim Preserve TitoloStandardT(6)
            ReDim Preserve TitoloStandardD(6)

            ke = 1
            keGPS = 1
            ' Do...Loop While runs the body before testing, so keGPS counting 1 to 5 gives exactly
            ' five copies, with ke reading catalogue indexes 2 to 6.
            Do
                Column0 = Column0 + 1
                ke = ke + 1
                TitoloStandard(Column0) = DB_attributes(ke)
                TitoloStandardL(Column0) = DB_attributesL(ke)
                TitoloStandardT(Column0) = DB_attributesT(ke)
                TitoloStandardD(Column0) = DB_attributesD(ke)
                keGPS = keGPS + 1
            Loop While keGPS <= 5

            Column0 = 6
        End If

        ' Measurement columns: twenty more, taken from DB_attributes 7 to 26 and placed right
        ' after whatever is already filled. Without graphics Column0 starts at 1, so they land in
        ' slots 2 to 21; with graphics they land in slots 7 to 26.
        If CheckBoxDatiMisura.Checked = True Then
            ReDim Preserve TitoloStandard(Column0 + 20)
            ReDim Preserve TitoloStandardL(Column0 + 20)
            ReDim Preserve TitoloStandardT(Column0 + 20)
            ReDim Preserve TitoloStandardD(Column0 + 20)

            ' ke starts at 6 so that its first increment reads catalogue index 7, whichever slot
            ' Column0 is at.
            ke = 6
            keGPS = 1
            Do
                Column0 = Column0 + 1
                ke = ke + 1
                TitoloStandard(Column0) = DB_attributes(ke)
                TitoloStandardL(Column0) = DB_attributesL(ke)
                TitoloStandardT(Column0) = DB_attributesT(ke)
                TitoloStandardD(Column0) = DB_attributesD(ke)
                keGPS = keGPS + 1
            Loop While keGPS <= 20
        End If

        ' Column0 is the last index, so the column count is one more. Traced: both boxes give 26 +
        ' 1 = 27 columns, graphics only 6 + 1 = 7, data only 21 + 1 = 22, neither 1 + 1 = 2.
        NumeroTitoliStandard = Column0 + 1

        ' GetUpperBound throws when the array was never dimensioned. The value 0 then makes every
        ' 1-based loop over sheets and photos run no iterations, and slot 0 of both arrays is
        ' never read.
        Try
            NumeroDBGPS = GPSDataBase.GetUpperBound(0)
        Catch ex As Exception
            NumeroDBGPS = 0
        End Try
        Try
            NumeroPhoto = GPSPhoto.GetUpperBound(0)
        Catch exFt As Exception
            NumeroPhoto = 0
        End Try

        Me.Cursor = Cursors.WaitCursor

        NomeS = ""
        nomescheda = ""
        Dim myEncoding As System.Text.Encoding
        ' Default ANSI encoding
        myEncoding = System.Text.Encoding.GetEncoding(Globalization.CultureInfo.CurrentCulture.TextInfo.ANSICodePage)

        ' Each list entry is a full path without an extension, and each produces one shapefile
        ' triple. VeirificaShapeDaCreare lists the plain points entry and the point sheet entries
        ' before the point picture entry. This order lets cases 1 and 5 still find the standard
        ' columns at the front of TitoloStandard before SetTitoliFoto cuts it down to one column.
        For I = 1 To ListaShape.Items.Count
            Dim Estensione As Integer = 0
            Dim nrfile As String
            nrfile = CStr(ListaShape.Items(I - 1))

            ' Cases 1 to 4: the entry ends in one of the four group suffixes, so it is the plain
            ' file of points, lines, polylines or areas, in that order.
            If nrfile.ToLower.EndsWith("_" + MsgLoader.GetMsg(15964)) Then
                Estensione = 1
            End If
            If nrfile.ToLower.EndsWith("_" + MsgLoader.GetMsg(15965)) Then
                Estensione = 2
            End If
            If nrfile.ToLower.EndsWith("_" + MsgLoader.GetMsg(15966)) Then
                Estensione = 3
            End If
            If nrfile.ToLower.EndsWith("_" + MsgLoader.GetMsg(15967)) Then
                Estensione = 4
            End If

            ' Not a plain file: look for a sheet whose name ends the entry. NomeS keeps the part
            ' before "_<sheet>", and its own suffix then tells which group the sheet belongs to
            ' (cases 5 to 8). Example: a 20-character entry ending in "_" plus a 5-character sheet
            ' name gives nn2 = 20 - 6 = 14, so NomeS is the first 14 characters.
            If Estensione = 0 Then
                Dim numdB As Integer
                numdB = 0
                For JL = 1 To NumeroDBGPS
                    ' After Exit For, nomescheda keeps the matched sheet's name. Cases 5 to 8
                    ' compare GPSDataBase entries against it to select their records.
                    nomescheda = GPSDataBase(JL).NomeScheda
                    If nrfile.ToLower.EndsWith("_" + nomescheda.ToLower) Then
                        numdB = JL
                        Dim nn2 As Integer
                        nn2 = Len(nomescheda) + 1
                        nn2 = Len(nrfile) - nn2
                        ' An entry that is nothing but "_<sheet>" leaves no prefix, so the match
                        ' is dropped and the entry stays unclassified.
                        If nn2 <= 0 Then
                            numdB = 0
                            Exit For
                        End If
                        NomeS = Mid(nrfile, 1, nn2)
                        Exit For
                    End If
                Next JL
                If numdB > 0 Then
                    If NomeS.ToLower.EndsWith("_" + MsgLoader.GetMsg(15964)) Then
                        Estensione = 5
                        ' Point sheets keep the standard point columns and append the sheet's
                        ' titles after them. The line, polyline and area sheets in the next three
                        ' tests start from zero and carry only the titles. Example: 27 standard
                        ' columns and three titles leave Numerotitolicomplessivi at 30.
                        Numerotitolicomplessivi = NumeroTitoliStandard
                        Call AumentaDb(numdB, Numerotitolicomplessivi)
                    End If
                    If NomeS.ToLower.EndsWith("_" + MsgLoader.GetMsg(15965)) Then
                        Estensione = 6
                        Numerotitolicomplessivi = 0
                        Call AumentaDb(numdB, Numerotitolicomplessivi)
                    End If
                    If NomeS.ToLower.EndsWith("_" + MsgLoader.GetMsg(15966)) Then
                        Estensione = 7
                        Numerotitolicomplessivi = 0
                        Call AumentaDb(numdB, Numerotitolicomplessivi)
                    End If
                    If NomeS.ToLower.EndsWith("_" + MsgLoader.GetMsg(15967)) Then
                        Estensione = 8
                        Numerotitolicomplessivi = 0
                        Call AumentaDb(numdB, Numerotitolicomplessivi)
                    End If
                End If
            End If

            ' Cases 9 to 12: picture files of the four groups. These tests run last and override
            ' any earlier value, and SetTitoliFoto reduces the columns to a single Picture column.
            If nrfile.ToLower.EndsWith("_" + MsgLoader.GetMsg(15964) + "_picture") Then
                Estensione = 9
                Call SetTitoliFoto()
            End If
            If nrfile.ToLower.EndsWith("_" + MsgLoader.GetMsg(15965) + "_picture") Then
                Estensione = 10
                Call SetTitoliFoto()
            End If
            If nrfile.ToLower.EndsWith("_" + MsgLoader.GetMsg(15966) + "_picture") Then
                Estensione = 11
                Call SetTitoliFoto()
            End If
            If nrfile.ToLower.EndsWith("_" + MsgLoader.GetMsg(15967) + "_picture") Then
                Estensione = 12
                Call SetTitoliFoto()
            End If

            ' Existing files are deleted and recreated even when the case below finds nothing to
            ' write, which leaves three empty files for that entry.
            FilePSHP = nrfile + ".shp"

            If System.IO.File.Exists(FilePSHP) Then
                System.IO.File.Delete(FilePSHP)
            End If

            FilePSHX = nrfile + ".shx"

            If System.IO.File.Exists(FilePSHX) Then
                System.IO.File.Delete(FilePSHX)
            End If

            FilePDBF = nrfile + ".dbf"

            If System.IO.File.Exists(FilePDBF) Then
                System.IO.File.Delete(FilePDBF)
            End If

            FileSHP = New System.IO.FileStream(FilePSHP, IO.FileMode.Create)
            binary_SHP = New System.IO.BinaryWriter(FileSHP, myEncoding)

            FileSHX = New System.IO.FileStream(FilePSHX, IO.FileMode.Create)
            binary_SHX = New System.IO.BinaryWriter(FileSHX, myEncoding)

            FileDBF = New System.IO.FileStream(FilePDBF, IO.FileMode.Create)
            binary_DBF = New System.IO.BinaryWriter(FileDBF, myEncoding)
            ' NumeroScheda is reset per entry because cases 5 and 9 add to it without zeroing it
            ' themselves.
            NumeroScheda = 0
            Dim NumeroFotoExport As Integer = 0
            Select Case Estensione
                ' Counting pass over every GPS point of every LibrettiMisure entry. A point counts
                ' when the topographic point it maps to through GpsValido has a name and the point
                ' has neither a sheet nor a photo; points with either go to the sheet and picture
                ' files.
                Case 1              '---- punti

                    For J = 1 To LibrettiMisure.GetUpperBound(0)
                        ' An entry without PuntiGPS makes GetUpperBound throw, and PUZ = 0 skips
                        ' it.
                        Try
                            PUZ = LibrettiMisure(J).PuntiGPS.GetUpperBound(0)
                        Catch exP As Exception
                            PUZ = 0
                        End Try
                        ' Each PuntiGPS element holds parallel arrays indexed by Jj (gpsNomiP,
                        ' GpsValido, gpsScheda, gpsPhoto, coordinates), and the upper bound of
                        ' gpsNomiP sets how many points it has.
                        For JG = 1 To PUZ

                            For Jj = 1 To LibrettiMisure(J).PuntiGPS(JG).gpsNomiP.GetUpperBound(0)
                                If PT.PointByIndex(LibrettiMisure(J).PuntiGPS(JG).GpsValido(Jj)).Nome <> "" Then
                                    If LibrettiMisure(J).PuntiGPS(JG).gpsScheda(Jj) = 0 And LibrettiMisure(J).PuntiGPS(JG).gpsPhoto(Jj) = 0 Then

                                        NumeroFotoExport = NumeroFotoExport + 1

                                    End If
                                End If

                            Next Jj
                        Next JG
                    Next J

                    ' The If branch is empty on purpose: with no matching points nothing is
                    ' written and the three files stay empty.
                    If NumeroFotoExport = 0 Then
                    Else
                        '----- definisce la lunghezza della parte record 
                        OggettoGPS = 1
                        ' Shape type 1 is Point. Adding 10 gives PointZ (11), which
                        ' ComponePuntoSHP writes with Z and a zero M.
                        If CheckBoxQuote.Checked = True Then
                            OggettoGPS = OggettoGPS + 10
                        End If
                        ' Length of the .shx in 16-bit words: a 100-byte header plus one 8-byte
                        ' index entry per feature. For 3 points: (3 * 8 + 100) / 2 = 62 words, or
                        ' 124 bytes.
                        LunghezzaParteRecordSHPTOT = (NumeroFotoExport * 8 + 100) / 2

                        ' The header box comes from MinX, MinY, MaxX and MaxY as they stand
                        ' outside this form, not from the records about to be written.
                        Call ScriveTestaSHPSHX(LunghezzaParteRecordSHPTOT, OggettoGPS, MinX, MinY, MaxX, MaxY)

                        NumeroComplessivoRecord = NumeroFotoExport

                        ' The DBF declares NumeroTitoliStandard columns and the counted number of
                        ' records; ScriveLineaDBF below writes the same number of columns for each
                        ' record.
                        Call ScriveTestaDBF(NumeroComplessivoRecord, NumeroTitoliStandard)

                        ContaFotoGPS = 0

                        ' Writing pass with the same point filter as the counting pass, so the
                        ' number of records written matches the counts already in the headers.
                        For JJ = 1 To LibrettiMisure.GetUpperBound(0)
                            Try
                                PUZ = LibrettiMisure(JJ).PuntiGPS.GetUpperBound(0)
                            Catch exP2 As Exception
                                PUZ = 0
                            End Try
                            For KK = 1 To PUZ
                                For NI = 1 To LibrettiMisure(JJ).PuntiGPS(KK).gpsNomiP.GetUpperBound(0)
                                    If PT.PointByIndex(LibrettiMisure(JJ).PuntiGPS(KK).GpsValido(NI)).Nome <> "" Then
                                        If LibrettiMisure(JJ).PuntiGPS(KK).gpsScheda(NI) = 0 And LibrettiMisure(JJ).PuntiGPS(KK).gpsPhoto(NI) = 0 Then

                                            XGPSg = LibrettiMisure(JJ).PuntiGPS(KK).gpsCoordg(NI).Lon
                                            YGPSg = LibrettiMisure(JJ).PuntiGPS(KK).gpsCoordg(NI).Lat
                                            ZGPSg = LibrettiMisure(JJ).PuntiGPS(KK).gpsCoordg(NI).Alt

                                            XP1 = LibrettiMisure(JJ).PuntiGPS(KK).gpsCoord(NI).X
                                            YP1 = LibrettiMisure(JJ).PuntiGPS(KK).gpsCoord(NI).Y
                                            ZP1 = LibrettiMisure(JJ).PuntiGPS(KK).gpsCoord(NI).Z

                                            ' Fills RispostaStandard for this point in the same
                                            ' column order as TitoloStandard, padded to the column
                                            ' widths.
                                            Call PreparaRisposte(JJ, KK, NI)

                                            ' CheckBoxLatLon selects geographic Lon/Lat/Alt
                                            ' instead of the projected X/Y/Z. Lon goes in the
                                            ' first slot because a shapefile point stores X before
                                            ' Y.
                                            If CheckBoxLatLon.Checked = True Then
                                                Call ComponePuntoSHP(ContaFotoGPS, OggettoGPS, XGPSg, YGPSg, ZGPSg)
                                            Else
                                                Call ComponePuntoSHP(ContaFotoGPS, OggettoGPS, XP1, YP1, ZP1)
                                            End If

                                            Call ScriveLineaDBF(NumeroTitoliStandard)

                                        End If
                                    End If
                                Next NI
                            Next KK

                        Next JJ

                    End If

                ' Plain lines are Tipo 1 entities on visible layers that no GPSDataBase or
                ' GPSPhoto entry of Tipo 1 refers to through IndLibretto = J. The linked ones go
                ' to the sheet and picture files instead.
                Case 2              '---- linee

                    ContaLinee = 0
                    NumeroFotoExport = 0
                    ' GD is walked from 1 to GetCount, and the loop index J is also the key that
                    ' line-type GPSDataBase and GPSPhoto entries store in IndLibretto.
                    For J = 1 To GD.GetCount
                        PlanEnt = GD.EntDisPiantaByIndex(J)
                        If GS.LayerByIndex(PlanEnt.Layer).visibile = True And PlanEnt.Tipo > 0 Then
                            Tipo_punto = PlanEnt.Tipo
                            Select Case Tipo_punto
                                Case 1
                                    tuttiVertici = False
                                    ' tuttiVertici becomes True as soon as any sheet or photo
                                    ' entry of Tipo 1 points to this entity, which takes the
                                    ' entity out of the plain file.
                                    For Jl = 1 To NumeroDBGPS
                                        If GPSDataBase(Jl).Tipo = 1 And GPSDataBase(Jl).IndLibretto = J Then
                                            tuttiVertici = True
                                            Exit For
                                        End If
                                    Next Jl
                                    For Jl = 1 To NumeroPhoto
                                        If GPSPhoto(Jl).Tipo = 1 And GPSPhoto(Jl).IndLibretto = J Then
                                            tuttiVertici = True
                                            Exit For
                                        End If
                                    Next Jl
                                    If tuttiVertici = False Then
                                        NumeroFotoExport = NumeroFotoExport + 1
                                    End If
                            End Select
                        End If
                    Next J

                    If NumeroFotoExport = 0 Then
                    Else

                        ' Shape type 3 is PolyLine and 13 is PolyLineZ. Each plain line is written
                        ' as a one-part polyline through its first two vertices.
                        OggettoGPS = 3
                        If CheckBoxQuote.Checked = True Then
                            OggettoGPS = OggettoGPS + 10
                        End If
                        LunghezzaParteRecordSHPTOT = (NumeroFotoExport * 8 + 100) / 2

                        ' For plain lines the DBF declares only the name column, and
                        ' ScriveLineaDBFLinea is later called with an empty value, so no second
                        ' column is written.
                        Call ScriveTestaSHPSHX(LunghezzaParteRecordSHPTOT, OggettoGPS, MinX, MinY, MaxX, MaxY)
                        '----- definisce il numero totale dei record da dichiarare
                        NumeroComplessivoRecord = NumeroFotoExport
                        '----- crea la parte record del file DBF
                        Call ScriveTestaLineaDBF(NumeroComplessivoRecord, 1)

                        ContaLinee = 0

                        For J = 1 To GD.GetCount
                            PlanEnt = GD.EntDisPiantaByIndex(J)
                            If GS.LayerByIndex(PlanEnt.Layer).visibile = True And PlanEnt.Tipo > 0 Then
                                Tipo_punto = PlanEnt.Tipo
                                Select Case Tipo_punto
                                    Case 1
                                        tuttiVertici = False
                                        For Jl = 1 To NumeroDBGPS
                                            If GPSDataBase(Jl).Tipo = 1 And GPSDataBase(Jl).IndLibretto = J Then
                                                tuttiVertici = True
                                                Exit For
                                            End If
                                        Next Jl
                                        For Jl = 1 To NumeroPhoto
                                            If GPSPhoto(Jl).Tipo = 1 And GPSPhoto(Jl).IndLibretto = J Then
                                                tuttiVertici = True
                                                Exit For
                                            End If
                                        Next Jl
                                        If tuttiVertici = False Then

                                            ' Only vertices 1 and 2 are read, so a Tipo 1 entity
                                            ' is exported as a single segment.
                                            XP1 = PlanEnt.Vertex(1).X
                                            YP1 = PlanEnt.Vertex(1).Y
                                            ZP1 = PlanEnt.Vertex(1).Z
                                            XP2 = PlanEnt.Vertex(2).X
                                            YP2 = PlanEnt.Vertex(2).Y
                                            ZP2 = PlanEnt.Vertex(2).Z

                                            ContaLinee = ContaLinee + 1
                                            Call ComponeLineaSHP(ContaLinee, OggettoGPS, XP1, YP1, ZP1, XP2, YP2, ZP2)
                                            ' StriNomi fills the name column. The empty second
                                            ' argument makes ScriveLineaDBFLinea write only that
                                            ' column, matching the one-column header.
                                            Call ScriveLineaDBFLinea(PlanEnt.StriNomi, "")
                                        End If
                                End Select
                            End If

                        Next J

                    End If

                ' Plain polylines are Tipo 8 entities matched against sheets and photos of Tipo 2;
                ' otherwise the filter is the same as in case 2.
                Case 3              '---- poli

                    ContaPoli = 0
                    NumeroFotoExport = 0

                    For J = 1 To GD.GetCount
                        PlanEnt = GD.EntDisPiantaByIndex(J)
                        If GS.LayerByIndex(PlanEnt.Layer).visibile = True And PlanEnt.Tipo > 0 Then
                            Tipo_punto = PlanEnt.Tipo
                            Select Case Tipo_punto
                                Case 8
                                    tuttiVertici = False
                                    For Jl = 1 To NumeroDBGPS
                                        If GPSDataBase(Jl).Tipo = 2 And GPSDataBase(Jl).IndLibretto = J Then
                                            tuttiVertici = True
                                            Exit For
                                        End If
                                    Next Jl
                                    For Jl = 1 To NumeroPhoto
                                        If GPSPhoto(Jl).Tipo = 2 And GPSPhoto(Jl).IndLibretto = J Then
                                            tuttiVertici = True
                                            Exit For
                                        End If
                                    Next Jl

                                    If tuttiVertici = False Then
                                        NumeroFotoExport = NumeroFotoExport + 1
                                    End If
                            End Select
                        End If
                    Next J

                    If NumeroFotoExport = 0 Then
                    Else

                        ' Polylines also use the PolyLine types (3, or 13 with Z); only areas use
                        ' the Polygon types.
                        OggettoGPS = 3
                        If CheckBoxQuote.Checked = True Then
                            OggettoGPS = OggettoGPS + 10
                        End If
                        LunghezzaParteRecordSHPTOT = (NumeroFotoExport * 8 + 100) / 2

                        Call ScriveTestaSHPSHX(LunghezzaParteRecordSHPTOT, OggettoGPS, MinX, MinY, MaxX, MaxY)
                        '----- definisce il numero totale dei record da dichiarare

                        NumeroComplessivoRecord = NumeroFotoExport

                        '----- crea la parte record del file DBF
                        Call ScriveTestaLineaDBF(NumeroComplessivoRecord, 2)

                        ContaPoli = 0

                        For J = 1 To GD.GetCount
                            PlanEnt = GD.EntDisPiantaByIndex(J)
                            If GS.LayerByIndex(PlanEnt.Layer).visibile = True And PlanEnt.Tipo > 0 Then
                                Tipo_punto = PlanEnt.Tipo
                                Select Case Tipo_punto
                                    Case 8
                                        tuttiVertici = False
                                        For Jl = 1 To NumeroDBGPS
                                            If GPSDataBase(Jl).Tipo = 2 And GPSDataBase(Jl).IndLibretto = J Then
                                                tuttiVertici = True
                                                Exit For
                                            End If
                                        Next Jl
                                        For Jl = 1 To NumeroPhoto
                                            If GPSPhoto(Jl).Tipo = 2 And GPSPhoto(Jl).IndLibretto = J Then
                                                tuttiVertici = True
                                                Exit For
                                            End If
                                        Next Jl

                                        ' For each exported polyline the vertex loop finds the X,
                                        ' Y, Z box and the planar length. Example: vertices (0,0),
                                        ' (3,4), (3,10) give segments of 5 and 6, so DistanzaT =
                                        ' 11 and the length column holds "11.000"; Z does not
                                        ' enter the length.
                                        If tuttiVertici = False Then
                                            NumeroVertici = PlanEnt.Num
                                            DistanzaT = 0

                                            '----- crea linee

                                            For ContaP1 = 1 To NumeroVertici

                                                XP1 = PlanEnt.Vertex(ContaP1).X
                                                YP1 = PlanEnt.Vertex(ContaP1).Y
                                                ZP1 = PlanEnt.Vertex(ContaP1).Z

                                                ' The first vertex seeds the box. Later vertices
                                                ' widen it and add the segment from the previous
                                                ' vertex, whose coordinates XP0 and YP0 still hold.
                                                If ContaP1 = 1 Then
                                                    XPoliMinP = XP1
                                                    XPoliMaxP = XP1
                                                    YPoliMinP = YP1
                                                    YPoliMaxP = YP1
                                                    ZPoliMinP = ZP1
                                                    ZPoliMaxP = ZP1
                                                Else
                                                    If XP1 < XPoliMinP Then
                                                        XPoliMinP = XP1
                                                    End If
                                                    If XP1 > XPoliMaxP Then
                                                        XPoliMaxP = XP1
                                                    End If
                                                    If YP1 < YPoliMinP Then
                                                        YPoliMinP = YP1
                                                    End If
                                                    If YP1 > YPoliMaxP Then
                                                        YPoliMaxP = YP1
                                                    End If
                                                    If ZP1 < ZPoliMinP Then
                                                        ZPoliMinP = ZP1
                                                    End If
                                                    If ZP1 > ZPoliMaxP Then
                                                        ZPoliMaxP = ZP1
                                                    End If
                                                    XP3 = XP1 - XP0
                                                    YP3 = YP1 - YP0

                                                    DistanzaT = DistanzaT + Math.Sqrt((XP3 * XP3 + YP3 * YP3))
                                                End If

                                                ' Kept for the next iteration as the start of the
                                                ' next segment.
                                                XP0 = XP1
                                                YP0 = YP1

                                            Next ContaP1

                                            ContaPoli = ContaPoli + 1

                                            ' ComponeLineaSHPpercorso reads the vertices again
                                            ' from the entity at index J; this loop supplies only
                                            ' the box and the vertex count.
                                            Call ComponeLineaSHPpercorso(ContaPoli, OggettoGPS, XPoliMinP, YPoliMinP, XPoliMaxP, YPoliMaxP, ZPoliMinP, ZPoliMaxP, NumeroVertici, J)
                                            ' The "0.000" format gives the three decimals declared
                                            ' for the second line-type column.
                                            Call ScriveLineaDBFLinea(PlanEnt.StriNomi, MyOutFormat(DistanzaT, "0.000", 0))
                                        End If
                                End Select

                            End If
                        Next J

                    End If
                ' Plain areas come from the contours collection. A contour qualifies when it is on
                ' a visible layer, has a positive Tipo and has a Vertex array, and no sheet or
                ' photo of Tipo 3 has the contour's index J as its IndLibretto.
                Case 4              '---- aree

                    ContaPoli = 0
                    NumeroFotoExport = 0
                    ' NumeroScheda2 holds the contour count for both passes.
                    NumeroScheda2 = GC.GetCount
                    For J = 1 To NumeroScheda2

                        GC1 = GC.ContornoByIndex(J)
                        ' IsNothing(GC1.Vertex) leaves out contours without a vertex array before
                        ' anything reads their vertices.
                        If GS.LayerByIndex(GC1.Layer).visibile = True And GC1.Tipo > 0 And Not IsNothing(GC1.Vertex) Then
                            tuttiVertici = False
                            For NumD = 1 To NumeroDBGPS
                                If GPSDataBase(NumD).Tipo = 3 And GPSDataBase(NumD).IndLibretto = J Then
                                    tuttiVertici = True
                                    Exit For
                                End If
                            Next NumD
                            For NumFoto = 1 To NumeroPhoto
                                If GPSPhoto(NumFoto).Tipo = 3 And GPSPhoto(NumFoto).IndLibretto = J Then
                                    tuttiVertici = True
                                    Exit For
                                End If
                            Next NumFoto

                            If tuttiVertici = False Then
                                NumeroFotoExport = NumeroFotoExport + 1
                            End If
                        End If

                    Next J

                    If NumeroFotoExport = 0 Then
                    Else

                        ' Shape type 5 is Polygon and 15 is PolygonZ.
                        OggettoGPS = 5
                        If CheckBoxQuote.Checked = True Then
                            OggettoGPS = OggettoGPS + 10
                        End If
                        LunghezzaParteRecordSHPTOT = (NumeroFotoExport * 8 + 100) / 2

                        Call ScriveTestaSHPSHX(LunghezzaParteRecordSHPTOT, OggettoGPS, MinX, MinY, MaxX, MaxY)
                        '----- definisce il numero totale dei record da dichiarare

                        NumeroComplessivoRecord = NumeroFotoExport

                        '----- crea la parte record del file DBF
                        Call ScriveTestaLineaDBF(NumeroComplessivoRecord, 1)

                        ContaPoli = 0

                        For J = 1 To NumeroScheda2

                            GC1 = GC.ContornoByIndex(J)
                            If GS.LayerByIndex(GC1.Layer).visibile = True And GC1.Tipo > 0 And Not IsNothing(GC1.Vertex) Then

                                tuttiVertici = False
                                For NumD = 1 To NumeroDBGPS
                                    If GPSDataBase(NumD).Tipo = 3 And GPSDataBase(NumD).IndLibretto = J Then
                                        tuttiVertici = True
                                        Exit For
                                    End If
                                Next NumD
                                For NumFoto = 1 To NumeroPhoto
                                    If GPSPhoto(NumFoto).Tipo = 3 And GPSPhoto(NumFoto).IndLibretto = J Then
                                        tuttiVertici = True
                                        Exit For
                                    End If
                                Next NumFoto

                                If tuttiVertici = False Then

                                    ' Only the box is needed here; ComponeLineaSHPPoli reads the
                                    ' contour's vertices itself.
                                    For JL = 1 To GC1.NumV

                                        XP1 = GC1.Vertex(JL).X
                                        YP1 = GC1.Vertex(JL).Y
                                        ZP1 = GC1.Vertex(JL).Z

                                        If JL = 1 Then
                                            XPoliMinU = XP1
                                            XPoliMaxU = XP1
                                            YPoliMinU = YP1
                                            YPoliMaxU = YP1
                                            ZPoliMinU = ZP1
                                            ZPoliMaxU = ZP1
                                        Else
                                            If XP1 < XPoliMinU Then
                                                XPoliMinU = XP1
                                            End If
                                            If XP1 > XPoliMaxU Then
                                                XPoliMaxU = XP1
                                            End If
                                            If YP1 < YPoliMinU Then
                                                YPoliMinU = YP1
                                            End If
                                            If YP1 > YPoliMaxU Then
                                                YPoliMaxU = YP1
                                            End If
                                            If ZP1 < ZPoliMinU Then
                                                ZPoliMinU = ZP1
                                            End If
                                            If ZP1 > ZPoliMaxU Then
                                                ZPoliMaxU = ZP1
                                            End If
                                        End If

                                        XP0 = XP1
                                        YP0 = YP1

                                    Next JL

                                    ContaPoli = ContaPoli + 1

                                    ' The GC1.NumV vertices go out as one part, in stored order.
                                    Call ComponeLineaSHPPoli(ContaPoli, OggettoGPS, XPoliMinU, YPoliMinU, XPoliMaxU, YPoliMaxU, ZPoliMinU, ZPoliMaxU, GC1.NumV, J)
                                    ' The contour name fills the single name column declared by
                                    ' ScriveTestaLineaDBF with 1.
                                    Call ScriveLineaDBFLinea(GC1.Nome, "")
                                End If
                            End If

                        Next J

                    End If

                ' Points carrying the sheet named nomescheda. A point counts when a GPSDataBase
                ' entry of Tipo 0 with that name points back to it through IndLibretto, IndBase
                ' and IndPunto, and Exit For counts it once even if several entries match.
                Case 5
                    For J = 1 To LibrettiMisure.GetUpperBound(0)
                        Try
                            PUZ = LibrettiMisure(J).PuntiGPS.GetUpperBound(0)
                        Catch exS As Exception
                            PUZ = 0
                        End Try

                        For JG = 1 To PUZ

                            For Jj = 1 To LibrettiMisure(J).PuntiGPS(JG).gpsNomiP.GetUpperBound(0)
                                If PT.PointByIndex(LibrettiMisure(J).PuntiGPS(JG).GpsValido(Jj)).Nome <> "" Then
                                    If LibrettiMisure(J).PuntiGPS(JG).gpsScheda(Jj) > 0 Then
                                        For JL = 1 To NumeroDBGPS
                                            ' The name test is an exact, case-sensitive comparison
                                            ' with nomescheda.
                                            If GPSDataBase(JL).Tipo = 0 And GPSDataBase(JL).NomeScheda = nomescheda And GPSDataBase(JL).IndLibretto = J And GPSDataBase(JL).IndBase = JG And GPSDataBase(JL).IndPunto = Jj Then
                                                NumeroScheda = NumeroScheda + 1
                                                Exit For
                                            End If
                                        Next JL
                                    End If
                                End If

                            Next Jj
                        Next JG

                    Next J
                    If NumeroScheda = 0 Then
                    Else
                        OggettoGPS = 1
                        If CheckBoxQuote.Checked = True Then
                            OggettoGPS = OggettoGPS + 10
                        End If
                        LunghezzaParteRecordSHPTOT = (NumeroScheda * 8 + 100) / 2
                        Call ScriveTestaSHPSHX(LunghezzaParteRecordSHPTOT, OggettoGPS, MinX, MinY, MaxX, MaxY)
                        NumeroComplessivoRecord = NumeroScheda
                        ' The header declares Numerotitolicomplessivi columns: the standard ones
                        ' plus the sheet titles that AumentaDb appended.
                        Call ScriveTestaDBF(NumeroComplessivoRecord, Numerotitolicomplessivi)
                        ContaPDBNEG = 0
                        ' Writing pass with the same point and sheet filter as the counting pass.
                        For JJ = 1 To LibrettiMisure.GetUpperBound(0)
                            Try
                                PUZ = LibrettiMisure(JJ).PuntiGPS.GetUpperBound(0)
                            Catch exS2 As Exception
                                PUZ = 0
                            End Try
                            For KK = 1 To PUZ
                                For NI = 1 To LibrettiMisure(JJ).PuntiGPS(KK).gpsNomiP.GetUpperBound(0)
                                    If PT.PointByIndex(LibrettiMisure(JJ).PuntiGPS(KK).GpsValido(NI)).Nome <> "" Then
                                        For JL = 1 To NumeroDBGPS
                                            If GPSDataBase(JL).Tipo = 0 And GPSDataBase(JL).NomeScheda = nomescheda And GPSDataBase(JL).IndLibretto = JJ And GPSDataBase(JL).IndBase = KK And GPSDataBase(JL).IndPunto = NI Then

                                                XGPSg = LibrettiMisure(JJ).PuntiGPS(KK).gpsCoordg(NI).Lon
                                                YGPSg = LibrettiMisure(JJ).PuntiGPS(KK).gpsCoordg(NI).Lat
                                                ZGPSg = LibrettiMisure(JJ).PuntiGPS(KK).gpsCoordg(NI).Alt

                                                XP1 = LibrettiMisure(JJ).PuntiGPS(KK).gpsCoord(NI).X
                                                YP1 = LibrettiMisure(JJ).PuntiGPS(KK).gpsCoord(NI).Y
                                                ZP1 = LibrettiMisure(JJ).PuntiGPS(KK).gpsCoord(NI).Z

                                                ' PreparaRisposte fills the standard values in slots
                                                ' 0 to NumeroTitoliStandard - 1.
                                                ' PreparaRisposteScheda then appends the sheet's
                                                ' answers after them, moving NumTitoli on by one per
                                                ' answer.
                                                Call PreparaRisposte(JJ, KK, NI)

                                                NumTitoli = NumeroTitoliStandard
                                                Call PreparaRisposteScheda(JL, NumTitoli)

                                                ContaPDBNEG = ContaPDBNEG + 1

                                                If CheckBoxLatLon.Checked = True Then
                                                    Call ComponePuntoSHP(ContaPDBNEG, OggettoGPS, XGPSg, YGPSg, ZGPSg)
                                                Else
                                                    Call ComponePuntoSHP(ContaPDBNEG, OggettoGPS, XP1, YP1, ZP1)
                                                End If
                                                Call ScriveLineaDBF(Numerotitolicomplessivi)
                                                ' Only the first matching entry is used, so each
                                                ' point gives one record, as in the count.
                                                Exit For
                                            End If
                                        Next JL
                                    End If

                                Next NI
                            Next KK
                        Next JJ
                    End If

                ' Lines carrying the sheet: Tipo 1 entities with a GPSDataBase entry of Tipo 1
                ' named nomescheda whose IndLibretto is the entity index.
                Case 6

                    NumeroScheda = 0
                    For J = 1 To GD.GetCount
                        PlanEnt = GD.EntDisPiantaByIndex(J)
                        If GS.LayerByIndex(PlanEnt.Layer).visibile = True And PlanEnt.Tipo > 0 Then
                            Tipo_punto = PlanEnt.Tipo
                            Select Case Tipo_punto
                                Case 1
                                    For JL = 1 To NumeroDBGPS
                                        If GPSDataBase(JL).Tipo = 1 And GPSDataBase(JL).NomeScheda = nomescheda And GPSDataBase(JL).IndLibretto = J Then
                                            NumeroScheda = NumeroScheda + 1
                                            Exit For
                                        End If
                                    Next JL
                            End Select
                        End If
                    Next J

                    If NumeroScheda = 0 Then
                    Else

                        ' Sheet lines are still two-point polylines, of type 3 or 13.
                        OggettoGPS = 3
                        If CheckBoxQuote.Checked = True Then
                            OggettoGPS = OggettoGPS + 10
                        End If
                        LunghezzaParteRecordSHPTOT = (NumeroScheda * 8 + 100) / 2

                        Call ScriveTestaSHPSHX(LunghezzaParteRecordSHPTOT, OggettoGPS, MinX, MinY, MaxX, MaxY)
                        '----- definisce il numero totale dei record da dichiarare

                        NumeroComplessivoRecord = NumeroScheda

                        '----- crea la parte record del file DBF
                        Call ScriveTestaDBF(NumeroComplessivoRecord, Numerotitolicomplessivi)
                        ' ContaFotoGPS is raised before each call, so the first record passed to
                        ' ComponeLineaSHP is numbered 1.
                        ContaFotoGPS = 0
                        For J = 1 To GD.GetCount
                            PlanEnt = GD.EntDisPiantaByIndex(J)
                            If GS.LayerByIndex(PlanEnt.Layer).visibile = True And PlanEnt.Tipo > 0 Then
                                Tipo_punto = PlanEnt.Tipo
                                Select Case Tipo_punto
                                    Case 1
                                        For JL = 1 To NumeroDBGPS
                                            If GPSDataBase(JL).Tipo = 1 And GPSDataBase(JL).NomeScheda = nomescheda And GPSDataBase(JL).IndLibretto = J Then
                                                ' Only the first two vertices are exported, as in
                                                ' case 2.
                                                XP1 = PlanEnt.Vertex(1).X
                                                YP1 = PlanEnt.Vertex(1).Y
                                                ZP1 = PlanEnt.Vertex(1).Z
                                                XP2 = PlanEnt.Vertex(2).X
                                                YP2 = PlanEnt.Vertex(2).Y
                                                ZP2 = PlanEnt.Vertex(2).Z
                                                ContaFotoGPS = ContaFotoGPS + 1

                                                ' Column0 is reused as the running answer count.
                                                ' Line sheets have no standard columns, so
                                                ' PreparaRisposteScheda starts at slot 0 and leaves
                                                ' Column0 at the number of answers it filled, which
                                                ' ScriveLineaDBF then writes.
                                                Column0 = 0

                                                Call PreparaRisposteScheda(JL, Column0)
                                                Call ComponeLineaSHP(ContaFotoGPS, OggettoGPS, XP1, YP1, ZP1, XP2, YP2, ZP2)

                                                Call ScriveLineaDBF(Column0)
                                                Exit For
                                            End If
                                        Next JL
                                End Select
                            End If
                        Next J
                    End If
                ' Polylines carrying the sheet: Tipo 8 entities with a GPSDataBase entry of Tipo 2
                ' named nomescheda whose IndLibretto is the entity index.
                Case 7

                    NumeroScheda = 0
                    For J = 1 To GD.GetCount
                        PlanEnt = GD.EntDisPiantaByIndex(J)
                        If GS.LayerByIndex(PlanEnt.Layer).visibile = True And PlanEnt.Tipo > 0 Then
                            Tipo_punto = PlanEnt.Tipo
                            Select Case Tipo_punto
                                Case 8
                                    For JL = 1 To NumeroDBGPS
                                        If GPSDataBase(JL).Tipo = 2 And GPSDataBase(JL).NomeScheda = nomescheda And GPSDataBase(JL).IndLibretto = J Then
                                            NumeroScheda = NumeroScheda + 1
                                            Exit For
                                        End If
                                    Next JL
                            End Select
                        End If
                    Next J

                    If NumeroScheda = 0 Then
                    Else

                        OggettoGPS = 3
                        If CheckBoxQuote.Checked = True Then
                            OggettoGPS = OggettoGPS + 10
                        End If
                        LunghezzaParteRecordSHPTOT = (NumeroScheda * 8 + 100) / 2

                        Call ScriveTestaSHPSHX(LunghezzaParteRecordSHPTOT, OggettoGPS, MinX, MinY, MaxX, MaxY)
                        '----- definisce il numero totale dei record da dichiarare

                        NumeroComplessivoRecord = NumeroScheda

                        '----- crea la parte record del file DBF

                        Call ScriveTestaDBF(NumeroComplessivoRecord, Numerotitolicomplessivi)

                        ContaFotoGPS = 0
                        For J = 1 To GD.GetCount
                            PlanEnt = GD.EntDisPiantaByIndex(J)
                            If GS.LayerByIndex(PlanEnt.Layer).visibile = True And PlanEnt.Tipo > 0 Then
                                Tipo_punto = PlanEnt.Tipo
                                Select Case Tipo_punto
                                    Case 8
                                        For JL = 1 To NumeroDBGPS
                                            If GPSDataBase(JL).Tipo = 2 And GPSDataBase(JL).NomeScheda = nomescheda And GPSDataBase(JL).IndLibretto = J Then
                                                ' The NumeroVertici vertices feed the box; the
                                                ' record itself reads them again in
                                                ' ComponeLineaSHPpercorso.
                                                NumeroVertici = PlanEnt.Num
                                                '----- crea linee

                                                For ContaP1 = 1 To NumeroVertici

                                                    XP1 = PlanEnt.Vertex(ContaP1).X
                                                    YP1 = PlanEnt.Vertex(ContaP1).Y
                                                    ZP1 = PlanEnt.Vertex(ContaP1).Z

                                                    If ContaP1 = 1 Then
                                                        XPoliMinP = XP1
                                                        XPoliMaxP = XP1
                                                        YPoliMinP = YP1
                                                        YPoliMaxP = YP1
                                                        ZPoliMinP = ZP1
                                                        ZPoliMaxP = ZP1
                                                    Else
                                                        If XP1 < XPoliMinP Then
                                                            XPoliMinP = XP1
                                                        End If
                                                        If XP1 > XPoliMaxP Then
                                                            XPoliMaxP = XP1
                                                        End If
                                                        If YP1 < YPoliMinP Then
                                                            YPoliMinP = YP1
                                                        End If
                                                        If YP1 > YPoliMaxP Then
                                                            YPoliMaxP = YP1
                                                        End If
                                                        If ZP1 < ZPoliMinP Then
                                                            ZPoliMinP = ZP1
                                                        End If
                                                        If ZP1 > ZPoliMaxP Then
                                                            ZPoliMaxP = ZP1
                                                        End If
                                                        XP3 = XP1 - XP0
                                                        YP3 = YP1 - YP0

                                                        DistanzaT = DistanzaT + Math.Sqrt((XP3 * XP3 + YP3 * YP3))
                                                    End If

                                                    XP0 = XP1
                                                    YP0 = YP1

                                                Next ContaP1

                                                ContaFotoGPS = ContaFotoGPS + 1

                                                Column0 = 0

                                                Call PreparaRisposteScheda(JL, Column0)
                                                ' Written the same way as in case 3, with
                                                ' ContaFotoGPS as the running record number.
                                                Call ComponeLineaSHPpercorso(ContaFotoGPS, OggettoGPS, XPoliMinP, YPoliMinP, XPoliMaxP, YPoliMaxP, ZPoliMinP, ZPoliMaxP, NumeroVertici, J)
                                                Call ScriveLineaDBF(Column0)
                                                Exit For
                                            End If

                                        Next JL
                                End Select
                            End If
                        Next J
                    End If

                ' Areas carrying the sheet: visible contours with vertices and a GPSDataBase entry
                ' of Tipo 3 named nomescheda whose IndLibretto is the contour index.
                Case 8

                    NumeroScheda = 0
                    NumeroScheda2 = GC.GetCount
                    For J = 1 To NumeroScheda2

                        GC1 = GC.ContornoByIndex(J)
                        If GS.LayerByIndex(GC1.Layer).visibile = True And GC1.Tipo > 0 And Not IsNothing(GC1.Vertex) Then

                            For JL = 1 To NumeroDBGPS

                                If GPSDataBase(JL).Tipo = 3 And GPSDataBase(JL).NomeScheda = nomescheda And GPSDataBase(JL).IndLibretto = J Then
                                    NumeroScheda = NumeroScheda + 1
                                    Exit For
                                End If
                            Next JL
                        End If

                    Next J

                    If NumeroScheda = 0 Then
                    Else
                        OggettoGPS = 5
                        If CheckBoxQuote.Checked = True Then
                            OggettoGPS = OggettoGPS + 10
                        End If
                        LunghezzaParteRecordSHPTOT = (NumeroScheda * 8 + 100) / 2

                        Call ScriveTestaSHPSHX(LunghezzaParteRecordSHPTOT, OggettoGPS, MinX, MinY, MaxX, MaxY)
                        '----- definisce il numero totale dei record da dichiarare
                        NumeroComplessivoRecord = NumeroScheda
                        '----- crea la parte record del file DBF
                        Call ScriveTestaDBF(NumeroComplessivoRecord, Numerotitolicomplessivi)
                        ContaFotoGPS = 0

                        For J = 1 To NumeroScheda2

                            GC1 = GC.ContornoByIndex(J)
                            If GS.LayerByIndex(GC1.Layer).visibile = True And GC1.Tipo > 0 And Not IsNothing(GC1.Vertex) Then

                                For JL = 1 To NumeroDBGPS

                                    If GPSDataBase(JL).Tipo = 3 And GPSDataBase(JL).NomeScheda = nomescheda And GPSDataBase(JL).IndLibretto = J Then

                                        ' The contour's box over its NumV vertices, seeded by the
                                        ' first vertex as in case 4.
                                        For JLL = 1 To GC1.NumV

                                            XP1 = GC1.Vertex(JLL).X
                                            YP1 = GC1.Vertex(JLL).Y
                                            ZP1 = GC1.Vertex(JLL).Z

                                            If JLL = 1 Then
                                                XPoliMin = XP1
                                                XPoliMax = XP1
                                                YPoliMin = YP1
                                                YPoliMax = YP1
                                                ZPoliMin = ZP1
                                                ZPoliMax = ZP1
                                            Else
                                                If XP1 < XPoliMin Then
                                                    XPoliMin = XP1
                                                End If
                                                If XP1 > XPoliMax Then
                                                    XPoliMax = XP1
                                                End If
                                                If YP1 < YPoliMin Then
                                                    YPoliMin = YP1
                                                End If
                                                If YP1 > YPoliMax Then
                                                    YPoliMax = YP1
                                                End If
                                                If ZP1 < ZPoliMin Then
                                                    ZPoliMin = ZP1
                                                End If
                                                If ZP1 > ZPoliMax Then
                                                    ZPoliMax = ZP1
                                                End If
                                            End If

                                            XP0 = XP1
                                            YP0 = YP1

                                        Next JLL

                                        ContaFotoGPS = ContaFotoGPS + 1

                                        Column0 = 0

                                        ' Area sheets start at slot 0, like line sheets, and
                                        ' Column0 ends as the answer count.
                                        Call PreparaRisposteScheda(JL, Column0)
                                        Call ComponeLineaSHPPoli(ContaFotoGPS, OggettoGPS, XPoliMin, YPoliMin, XPoliMax, YPoliMax, ZPoliMin, ZPoliMax, GC1.NumV, J)
                                        Call ScriveLineaDBF(Column0)
                                        Exit For
                                    End If

                                Next JL
                            End If

                        Next J
                    End If

                ' Points with a photo: each point whose gpsPhoto is positive and whose mapped
                ' topographic point has a name gives one record.
                Case 9

                    For J = 1 To LibrettiMisure.GetUpperBound(0)
                        Try
                            PUZ = LibrettiMisure(J).PuntiGPS.GetUpperBound(0)
                        Catch exS As Exception
                            PUZ = 0
                        End Try

                        For JG = 1 To PUZ

                            For Jj = 1 To LibrettiMisure(J).PuntiGPS(JG).gpsNomiP.GetUpperBound(0)
                                If PT.PointByIndex(LibrettiMisure(J).PuntiGPS(JG).GpsValido(Jj)).Nome <> "" Then
                                    ' Sheet links play no part here, so a point with both a sheet
                                    ' and a photo appears in both files.
                                    If LibrettiMisure(J).PuntiGPS(JG).gpsPhoto(Jj) > 0 Then
                                        NumeroScheda = NumeroScheda + 1
                                    End If
                                End If

                            Next Jj
                        Next JG

                    Next J

                    If NumeroScheda = 0 Then
                    Else

                        OggettoGPS = 1
                        If CheckBoxQuote.Checked = True Then
                            OggettoGPS = OggettoGPS + 10
                        End If
                        LunghezzaParteRecordSHPTOT = (NumeroScheda * 8 + 100) / 2

                        Call ScriveTestaSHPSHX(LunghezzaParteRecordSHPTOT, OggettoGPS, MinX, MinY, MaxX, MaxY)
                        '----- definisce il numero totale dei record da dichiarare

                        NumeroComplessivoRecord = NumeroScheda

                        '----- crea la parte record del file DBF

                        Call ScriveTestaDBF(NumeroComplessivoRecord, 1)

                        ContaPDBNEG = 0
                        For JJ = 1 To LibrettiMisure.GetUpperBound(0)
                            Try
                                PUZ = LibrettiMisure(JJ).PuntiGPS.GetUpperBound(0)
                            Catch exS2 As Exception
                                PUZ = 0
                            End Try

                            For KK = 1 To PUZ

                                For NI = 1 To LibrettiMisure(JJ).PuntiGPS(KK).gpsNomiP.GetUpperBound(0)
                                    If PT.PointByIndex(LibrettiMisure(JJ).PuntiGPS(KK).GpsValido(NI)).Nome <> "" Then
                                        If LibrettiMisure(JJ).PuntiGPS(KK).gpsPhoto(NI) > 0 Then

                                            XGPSg = LibrettiMisure(JJ).PuntiGPS(KK).gpsCoordg(NI).Lon
                                            YGPSg = LibrettiMisure(JJ).PuntiGPS(KK).gpsCoordg(NI).Lat
                                            ZGPSg = LibrettiMisure(JJ).PuntiGPS(KK).gpsCoordg(NI).Alt

                                            XP1 = LibrettiMisure(JJ).PuntiGPS(KK).gpsCoord(NI).X
                                            YP1 = LibrettiMisure(JJ).PuntiGPS(KK).gpsCoord(NI).Y
                                            ZP1 = LibrettiMisure(JJ).PuntiGPS(KK).gpsCoord(NI).Z

                                            ContaPDBNEG = ContaPDBNEG + 1

                                            If CheckBoxLatLon.Checked = True Then
                                                Call ComponePuntoSHP(ContaPDBNEG, OggettoGPS, XGPSg, YGPSg, ZGPSg)
                                            Else
                                                Call ComponePuntoSHP(ContaPDBNEG, OggettoGPS, XP1, YP1, ZP1)
                                            End If

                                            ' The Picture value is the photo path, lowered, with
                                            ' the lowered CartellaFoto folder and a backslash
                                            ' removed, so a photo inside that folder is stored by
                                            ' its file name alone. The value stays empty when no
                                            ' GPSPhoto entry points at this point.
                                            RispostaStandard(0) = ""
                                            ' The first GPSPhoto entry matching IndLibretto,
                                            ' IndBase and IndPunto supplies the file name.
                                            For JLX = 1 To NumeroPhoto

                                                If GPSPhoto(JLX).IndLibretto = JJ And GPSPhoto(JLX).IndBase = KK And GPSPhoto(JLX).IndPunto = NI Then
                                                    RispostaStandard(0) = Replace(GPSPhoto(JLX).Photo.ToLower, CartellaFoto.ToLower + "\", "")
                                                    Exit For
                                                End If

                                            Next JLX

                                            Call ScriveLineaDBF(1)

                                        End If
                                    End If

                                Next NI
                            Next KK

                        Next JJ

                    End If

                ' Lines with at least one photo of Tipo 1. Only the first matching photo of each
                ' line is used, giving one record per line.
                Case 10

                    NumeroScheda = 0
                    For J = 1 To GD.GetCount
                        PlanEnt = GD.EntDisPiantaByIndex(J)
                        If GS.LayerByIndex(PlanEnt.Layer).visibile = True And PlanEnt.Tipo > 0 Then
                            Tipo_punto = PlanEnt.Tipo
                            Select Case Tipo_punto
                                Case 1
                                    ' Each entity is counted once, at its first matching photo,
                                    ' just as the writing pass uses only that photo.
                                    For JL = 1 To NumeroPhoto
                                        If GPSPhoto(JL).Tipo = 1 And GPSPhoto(JL).IndLibretto = J Then
                                            NumeroScheda = NumeroScheda + 1
                                            Exit For
                                        End If
                                    Next JL
                            End Select
                        End If
                    Next J

                    If NumeroScheda = 0 Then
                    Else

                        OggettoGPS = 3
                        If CheckBoxQuote.Checked = True Then
                            OggettoGPS = OggettoGPS + 10
                        End If
                        LunghezzaParteRecordSHPTOT = (NumeroScheda * 8 + 100) / 2

                        Call ScriveTestaSHPSHX(LunghezzaParteRecordSHPTOT, OggettoGPS, MinX, MinY, MaxX, MaxY)
                        '----- definisce il numero totale dei record da dichiarare

                        NumeroComplessivoRecord = NumeroScheda

                        '----- crea la parte record del file DBF

                        Call ScriveTestaDBF(NumeroComplessivoRecord, 1)
                        ContaFotoGPS = 0
                        For J = 1 To GD.GetCount
                            PlanEnt = GD.EntDisPiantaByIndex(J)
                            If GS.LayerByIndex(PlanEnt.Layer).visibile = True And PlanEnt.Tipo > 0 Then
                                Tipo_punto = PlanEnt.Tipo
                                Select Case Tipo_punto
                                    Case 1

                                        For JL = 1 To NumeroPhoto
                                            If GPSPhoto(JL).Tipo = 1 And GPSPhoto(JL).IndLibretto = J Then
                                                XP1 = PlanEnt.Vertex(1).X
                                                YP1 = PlanEnt.Vertex(1).Y
                                                ZP1 = PlanEnt.Vertex(1).Z
                                                XP2 = PlanEnt.Vertex(2).X
                                                YP2 = PlanEnt.Vertex(2).Y
                                                ZP2 = PlanEnt.Vertex(2).Z
                                                ContaFotoGPS = ContaFotoGPS + 1
                                                Call ComponeLineaSHP(ContaFotoGPS, OggettoGPS, XP1, YP1, ZP1, XP2, YP2, ZP2)

                                                RispostaStandard(0) = ""
                                                ' Each record carries one photo file name, relative
                                                ' to CartellaFoto when the photo lies inside it.
                                                RispostaStandard(0) = Replace(GPSPhoto(JL).Photo.ToLower, CartellaFoto.ToLower + "\", "")
                                                Call ScriveLineaDBF(1)
                                                Exit For
                                            End If
                                        Next JL
                                End Select
                            End If
                        Next J
                    End If
                ' Polylines with at least one photo of Tipo 2, one record per polyline, written
                ' like case 3.
                Case 11

                    NumeroScheda = 0
                    For J = 1 To GD.GetCount
                        PlanEnt = GD.EntDisPiantaByIndex(J)
                        If GS.LayerByIndex(PlanEnt.Layer).visibile = True And PlanEnt.Tipo > 0 Then
                            Tipo_punto = PlanEnt.Tipo
                            Select Case Tipo_punto
                                Case 8
                                    For JL = 1 To NumeroPhoto
                                        If GPSPhoto(JL).Tipo = 2 And GPSPhoto(JL).IndLibretto = J Then
                                            NumeroScheda = NumeroScheda + 1
                                            Exit For
                                        End If
                                    Next JL
                            End Select
                        End If
                    Next J

                    If NumeroScheda = 0 Then
                    Else

                        OggettoGPS = 3
                        If CheckBoxQuote.Checked = True Then
                            OggettoGPS = OggettoGPS + 10
                        End If
                        LunghezzaParteRecordSHPTOT = (NumeroScheda * 8 + 100) / 2

                        Call ScriveTestaSHPSHX(LunghezzaParteRecordSHPTOT, OggettoGPS, MinX, MinY, MaxX, MaxY)
                        '----- definisce il numero totale dei record da dichiarare

                        NumeroComplessivoRecord = NumeroScheda

                        '----- crea la parte record del file DBF

                        Call ScriveTestaDBF(NumeroComplessivoRecord, 1)
                        ContaFotoGPS = 0
                        For J = 1 To GD.GetCount
                            PlanEnt = GD.EntDisPiantaByIndex(J)
                            If GS.LayerByIndex(PlanEnt.Layer).visibile = True And PlanEnt.Tipo > 0 Then
                                Tipo_punto = PlanEnt.Tipo
                                Select Case Tipo_punto
                                    Case 8

                                        For JL = 1 To NumeroPhoto
                                            If GPSPhoto(JL).Tipo = 2 And GPSPhoto(JL).IndLibretto = J Then

                                                ' The vertex loop only supplies the box;
                                                ' ComponeLineaSHPpercorso reads the vertices again
                                                ' from the entity at index J.
                                                NumeroVertici = PlanEnt.Num
                                                '----- crea linee

                                                For ContaP1 = 1 To NumeroVertici

                                                    XP1 = PlanEnt.Vertex(ContaP1).X
                                                    YP1 = PlanEnt.Vertex(ContaP1).Y
                                                    ZP1 = PlanEnt.Vertex(ContaP1).Z

                                                    If ContaP1 = 1 Then
                                                        XPoliMinP = XP1
                                                        XPoliMaxP = XP1
                                                        YPoliMinP = YP1
                                                        YPoliMaxP = YP1
                                                        ZPoliMinP = ZP1
                                                        ZPoliMaxP = ZP1
                                                    Else
                                                        If XP1 < XPoliMinP Then
                                                            XPoliMinP = XP1
                                                        End If
                                                        If XP1 > XPoliMaxP Then
                                                            XPoliMaxP = XP1
                                                        End If
                                                        If YP1 < YPoliMinP Then
                                                            YPoliMinP = YP1
                                                        End If
                                                        If YP1 > YPoliMaxP Then
                                                            YPoliMaxP = YP1
                                                        End If
                                                        If ZP1 < ZPoliMinP Then
                                                            ZPoliMinP = ZP1
                                                        End If
                                                        If ZP1 > ZPoliMaxP Then
                                                            ZPoliMaxP = ZP1
                                                        End If
                                                        XP3 = XP1 - XP0
                                                        YP3 = YP1 - YP0

                                                        DistanzaT = DistanzaT + Math.Sqrt((XP3 * XP3 + YP3 * YP3))
                                                    End If

                                                    XP0 = XP1
                                                    YP0 = YP1

                                                Next ContaP1

                                                ContaFotoGPS = ContaFotoGPS + 1

                                                Call ComponeLineaSHPpercorso(ContaFotoGPS, OggettoGPS, XPoliMinP, YPoliMinP, XPoliMaxP, YPoliMaxP, ZPoliMinP, ZPoliMaxP, NumeroVertici, J)

                                                RispostaStandard(0) = ""

                                                RispostaStandard(0) = Replace(GPSPhoto(JL).Photo.ToLower, CartellaFoto.ToLower + "\", "")

                                                Call ScriveLineaDBF(1)

                                                Exit For

                                            End If
                                        Next JL
                                End Select
                            End If
                        Next J
                    End If

                ' Areas with at least one photo of Tipo 3, one record per contour, written like
                ' case 4.
                Case 12

                    NumeroScheda = 0
                    NumeroScheda2 = GC.GetCount
                    For J = 1 To NumeroScheda2

                        GC1 = GC.ContornoByIndex(J)
                        If GS.LayerByIndex(GC1.Layer).visibile = True And GC1.Tipo > 0 And Not IsNothing(GC1.Vertex) Then

                            For JL = 1 To NumeroPhoto
                                If GPSPhoto(JL).Tipo = 3 And GPSPhoto(JL).IndLibretto = J Then
                                    NumeroScheda = NumeroScheda + 1
                                    Exit For
                                End If
                            Next JL
                        End If

                    Next J

                    If NumeroScheda = 0 Then
                    Else
                        OggettoGPS = 5
                        If CheckBoxQuote.Checked = True Then
                            OggettoGPS = OggettoGPS + 10
                        End If
                        LunghezzaParteRecordSHPTOT = (NumeroScheda * 8 + 100) / 2

                        Call ScriveTestaSHPSHX(LunghezzaParteRecordSHPTOT, OggettoGPS, MinX, MinY, MaxX, MaxY)
                        '----- definisce il numero totale dei record da dichiarare
                        NumeroComplessivoRecord = NumeroScheda
                        '----- crea la parte record del file DBF
                        Call ScriveTestaDBF(NumeroComplessivoRecord, 1)
                        ContaFotoGPS = 0

                        For J = 1 To NumeroScheda2

                            GC1 = GC.ContornoByIndex(J)
                            If GS.LayerByIndex(GC1.Layer).visibile = True And GC1.Tipo > 0 And Not IsNothing(GC1.Vertex) Then

                                For JL = 1 To NumeroPhoto

                                    If GPSPhoto(JL).Tipo = 3 And GPSPhoto(JL).IndLibretto = J Then

                                        For JLL = 1 To GC1.NumV

                                            XP1 = GC1.Vertex(JLL).X
                                            YP1 = GC1.Vertex(JLL).Y
                                            ZP1 = GC1.Vertex(JLL).Z

                                            If JLL = 1 Then
                                                XPoliMin = XP1
                                                XPoliMax = XP1
                                                YPoliMin = YP1
                                                YPoliMax = YP1
                                                ZPoliMin = ZP1
                                                ZPoliMax = ZP1
                                            Else
                                                If XP1 < XPoliMin Then
                                                    XPoliMin = XP1
                                                End If
                                                If XP1 > XPoliMax Then
                                                    XPoliMax = XP1
                                                End If
                                                If YP1 < YPoliMin Then
                                                    YPoliMin = YP1
                                                End If
                                                If YP1 > YPoliMax Then
                                                    YPoliMax = YP1
                                                End If
                                                If ZP1 < ZPoliMin Then
                                                    ZPoliMin = ZP1
                                                End If
                                                If ZP1 > ZPoliMax Then
                                                    ZPoliMax = ZP1
                                                End If
                                            End If

                                            XP0 = XP1
                                            YP0 = YP1

                                        Next JLL

                                        ContaFotoGPS = ContaFotoGPS + 1

                                        ' The photo name goes into the single Picture column, as
                                        ' in cases 10 and 11.
                                        Call ComponeLineaSHPPoli(ContaFotoGPS, OggettoGPS, XPoliMin, YPoliMin, XPoliMax, YPoliMax, ZPoliMin, ZPoliMax, GC1.NumV, J)

                                        RispostaStandard(0) = ""
                                        RispostaStandard(0) = Replace(GPSPhoto(JL).Photo.ToLower, CartellaFoto.ToLower + "\", "")

                                        Call ScriveLineaDBF(1)
                                        Exit For
                                    End If

                                Next JL
                            End If

                        Next J
                    End If

            End Select
            ' The .shp length in 16-bit words (bytes 24-27 of the header) is known only now that
            ' every record is written. A file that got no header is left empty.
            If FileSHP.Length > 0 Then
                binary_SHP.Seek(24, IO.SeekOrigin.Begin)
                ' Inverso writes the word count big-endian, as the header field requires. Example:
                ' one PointZ record gives 100 + 8 + 36 = 144 bytes, written as 72.
                Call Inverso(binary_SHP, FileSHP.Length / 2)
            End If
            ' The streams and writers are closed per entry so the next entry can reuse the fields
            ' for its own files.
            FileSHP.Close()
            FileSHP.Dispose()

            ' Each of the three files is closed, even when its case wrote nothing into it.
            FileSHX.Close()
            FileSHX.Dispose()

            FileDBF.Close()
            FileDBF.Dispose()

            binary_SHP.Close()
            binary_SHP.Dispose()

            binary_SHX.Close()
            binary_SHX.Dispose()

            binary_DBF.Close()
            binary_DBF.Dispose()

        Next I
        Me.Cursor = Cursors.Default

        ' The form closes after the last entry, so a further export needs a new form instance.
        Me.Close()
        Me.Dispose()
    End Sub
    ''' <summary>
    ''' Reduces the column arrays to one character column, 16 wide, named Picture. ReDim Preserve
    ''' down to index 0 drops every other column, so this must come after the entries that still
    ''' need the standard columns.
    ''' </summary>
    Sub SetTitoliFoto()
        ReDim Preserve TitoloStandard(0)
        ReDim Preserve TitoloStandardL(0)
        ReDim Preserve TitoloStandardT(0)
        ReDim Preserve TitoloStandardD(0)

        TitoloStandard(0) = "Picture"
        TitoloStandardL(0) = 16
        TitoloStandardT(0) = "C"
        TitoloStandardD(0) = 0

        ' Names are cut to 10 characters and NUL-padded, the width that ScriveTestaDBF reads
        ' before writing the descriptor's terminating zero byte.
        TitoloStandard(0) = Mid(TitoloStandard(0), 1, 10).PadRight(10, Chr(0))
    End Sub
    ''' <summary>
    ''' Appends one column per title in GPSDataBase(NumDB).Titolo, using the piece count returned by
    ''' estrai and the pieces in StrEstr. Numerotitolicomplessivi is ByRef: it comes in as the
    ''' number of columns to keep and goes out as the new total. Example: coming in at 27 with three
    ''' titles, the arrays grow to 30 entries, the titles land in slots 27 to 29, and the caller
    ''' gets 30. Every sheet column is character type, 16 wide, with no decimals.
    ''' </summary>
    Sub AumentaDb(ByVal NumDB As Integer, ByRef Numerotitolicomplessivi As Integer)
        Dim Risultato As Integer = estrai("|", GPSDataBase(NumDB).Titolo)
        For HS = 1 To Risultato
            Numerotitolicomplessivi = Numerotitolicomplessivi + 1
            ReDim Preserve TitoloStandard(Numerotitolicomplessivi - 1)
            ReDim Preserve TitoloStandardL(Numerotitolicomplessivi - 1)
            ReDim Preserve TitoloStandardT(Numerotitolicomplessivi - 1)
            ReDim Preserve TitoloStandardD(Numerotitolicomplessivi - 1)
            TitoloStandard(Numerotitolicomplessivi - 1) = StrEstr(HS - 1)
            TitoloStandardL(Numerotitolicomplessivi - 1) = 16
            TitoloStandardT(Numerotitolicomplessivi - 1) = "C"
            TitoloStandardD(Numerotitolicomplessivi - 1) = 0

            TitoloStandard(Numerotitolicomplessivi - 1) = Mid(TitoloStandard(Numerotitolicomplessivi - 1), 1, 10).PadRight(10, Chr(0))
        Next HS
    End Sub
    ''' <summary>
    ''' Writes a 32-bit integer big-endian. HostToNetworkOrder reverses the bytes on a little-endian
    ''' host, where BinaryWriter would otherwise write little-endian. Shapefiles need big-endian for
    ''' the file code, the file length and the record headers. Example: 9994 becomes the bytes 00 00
    ''' 27 0A.
    ''' </summary>
    Sub Inverso(ByVal binary As System.IO.BinaryWriter, ByVal Valore As Integer)
        Dim netInt As Int32
        netInt = System.Net.IPAddress.HostToNetworkOrder(
            Valore)
        binary.Write(netInt)
    End Sub
    ''' <summary>
    ''' Appends the answers stored in GPSDataBase(i).Risposta, split on "|", to RispostaStandard
    ''' starting at slot Numero. Numero is ByRef and ends one past the last slot filled. An empty
    ''' Risposta adds nothing and leaves Numero unchanged.
    ''' </summary>
    Sub PreparaRisposteScheda(ByVal i As Integer, ByRef Numero As Integer)

        Dim Risposta As String

        Dim LunghezzaStringa As Integer
        Dim Lunghezza As Integer
        Risposta = ""
        Risposta = GPSDataBase(i).Risposta

        If Risposta = "" Then
        Else
            LunghezzaStringa = estrai("|", Risposta)
            ' The parameter i is read only once, above, before the loop reuses it as the answer
            ' counter.
            For i = 1 To LunghezzaStringa
                Numero = Numero + 1
                ReDim Preserve RispostaStandard(Numero - 1)
                RispostaStandard(Numero - 1) = StrEstr(i - 1)

                ' Each answer is cut to, or padded with spaces to, the width of column i - 1,
                ' counted from the start of TitoloStandard.
                Lunghezza = TitoloStandardL(i - 1)
                RispostaStandard(Numero - 1) = Mid(RispostaStandard(Numero - 1), 1, Lunghezza).PadRight(Lunghezza, Chr(32))
            Next i
        End If

    End Sub
    ''' <summary>
    ''' Fills RispostaStandard for GPS point kk of base jj in LibrettiMisure(ii), in the column
    ''' order that btnAvanti_Click gave TitoloStandard. Slots 0 and 1 are always filled, 2 to 6 when
    ''' graphics are checked, then 20 measurement values. ContaRisposta mirrors Column0 there, so
    ''' both must change together when a column is added.
    ''' </summary>
    Sub PreparaRisposte(ByVal ii As Integer, ByVal jj As Integer, ByVal kk As Integer)

        Dim ContaRisposta As Integer
        Dim i As Integer
        Dim Lunghezza As Integer
        Dim GR As CubeDoc.CubeLayers

        GR = getActiveDocument().GetLayers
        '---- progressivo
        RispostaStandard(0) = LibrettiMisure(ii).PuntiGPS(jj).gpsNomiP(kk)
        RispostaStandard(1) = LibrettiMisure(ii).PuntiGPS(jj).gpsCodeP(kk)
        ' ContaRisposta holds the last filled slot, not a count.
        ContaRisposta = 1
        If CheckBoxElementiGrafici.Checked = True Then
            Dim EL As CubeDoc.Types.Layer
            EL = GR.LayerByIndex(LibrettiMisure(ii).PuntiGPS(jj).gpsLayer(kk))
            ' Slots 2 to 6 are the layer name, the text chosen by gpsSimbolo, gpsDimSimb,
            ' gpsColoreSimb and a constant 1. They are assigned out of order, but each lands in
            ' the slot of its column.
            ReDim Preserve RispostaStandard(6)
            RispostaStandard(2) = EL.Nome
            RispostaStandard(4) = LibrettiMisure(ii).PuntiGPS(jj).gpsDimSimb(kk).ToString
            ' gpsSimbolo values 1 to 15 select the consecutive messages 10289 to 10303; any other
            ' value leaves slot 3 unchanged.
            Select Case LibrettiMisure(ii).PuntiGPS(jj).gpsSimbolo(kk)
                Case 1
                    RispostaStandard(3) = MsgLoader.GetMsg(10289)
                Case 2
                    RispostaStandard(3) = MsgLoader.GetMsg(10290)
                Case 3
                    RispostaStandard(3) = MsgLoader.GetMsg(10291)
                Case 4
                    RispostaStandard(3) = MsgLoader.GetMsg(10292)
                Case 5
                    RispostaStandard(3) = MsgLoader.GetMsg(10293)
                Case 6
                    RispostaStandard(3) = MsgLoader.GetMsg(10294)
                Case 7
                    RispostaStandard(3) = MsgLoader.GetMsg(10295)
                Case 8
                    RispostaStandard(3) = MsgLoader.GetMsg(10296)
                Case 9
                    RispostaStandard(3) = MsgLoader.GetMsg(10297)
                Case 10
                    RispostaStandard(3) = MsgLoader.GetMsg(10298)
                Case 11
                    RispostaStandard(3) = MsgLoader.GetMsg(10299)
                Case 12
                    RispostaStandard(3) = MsgLoader.GetMsg(10300)
                Case 13
                    RispostaStandard(3) = MsgLoader.GetMsg(10301)
                Case 14
                    RispostaStandard(3) = MsgLoader.GetMsg(10302)
                Case 15
                    RispostaStandard(3) = MsgLoader.GetMsg(10303)
            End Select
            RispostaStandard(5) = LibrettiMisure(ii).PuntiGPS(jj).gpsColoreSimb(kk).ToString
            ' The integer 1 stored into a String slot becomes "1".
            RispostaStandard(6) = 1
            ContaRisposta = 6
        End If

        If CheckBoxDatiMisura.Checked = True Then
            ' Grows to hold twenty values after the last graphic slot, or after slot 1 without
            ' graphics, in the order of catalogue columns 7 to 26.
            ReDim Preserve RispostaStandard(ContaRisposta + 20)
            ContaRisposta = ContaRisposta + 1
            ' Geographic coordinates get 10 decimals, matching their declared columns; metric
            ' values get 3 decimals and the DOP values 2.
            RispostaStandard(ContaRisposta) = MyOutFormat(LibrettiMisure(ii).PuntiGPS(jj).gpsCoordg(kk).Lat, "0.0000000000", 0)
            ContaRisposta = ContaRisposta + 1
            RispostaStandard(ContaRisposta) = MyOutFormat(LibrettiMisure(ii).PuntiGPS(jj).gpsCoordg(kk).Lon, "0.0000000000", 0)
            ContaRisposta = ContaRisposta + 1
            RispostaStandard(ContaRisposta) = MyOutFormat(LibrettiMisure(ii).PuntiGPS(jj).gpsCoordg(kk).Alt, "0.000", 0)
            ContaRisposta = ContaRisposta + 1
            RispostaStandard(ContaRisposta) = MyOutFormat(LibrettiMisure(ii).PuntiGPS(jj).gpsCoord(kk).X, "0.000", 0)
            ContaRisposta = ContaRisposta + 1
            RispostaStandard(ContaRisposta) = MyOutFormat(LibrettiMisure(ii).PuntiGPS(jj).gpsCoord(kk).Y, "0.000", 0)
            ContaRisposta = ContaRisposta + 1
            RispostaStandard(ContaRisposta) = MyOutFormat(LibrettiMisure(ii).PuntiGPS(jj).gpsCoord(kk).Z, "0.000", 0)
            ContaRisposta = ContaRisposta + 1
            RispostaStandard(ContaRisposta) = MyOutFormat(LibrettiMisure(ii).PuntiGPS(jj).gpsHantenna(kk), "0.000", 0)
            ContaRisposta = ContaRisposta + 1
            RispostaStandard(ContaRisposta) = LibrettiMisure(ii).PuntiGPS(jj).gpsStatus(kk)
            ContaRisposta = ContaRisposta + 1
            RispostaStandard(ContaRisposta) = LibrettiMisure(ii).PuntiGPS(jj).gpsSat(kk).ToString
            ContaRisposta = ContaRisposta + 1
            RispostaStandard(ContaRisposta) = MyOutFormat(LibrettiMisure(ii).PuntiGPS(jj).gpsPdop(kk), "0.00", 0)
            ContaRisposta = ContaRisposta + 1
            RispostaStandard(ContaRisposta) = MyOutFormat(LibrettiMisure(ii).PuntiGPS(jj).gpsHdop(kk), "0.00", 0)
            ContaRisposta = ContaRisposta + 1
            RispostaStandard(ContaRisposta) = MyOutFormat(LibrettiMisure(ii).PuntiGPS(jj).gpsVdop(kk), "0.00", 0)
            ContaRisposta = ContaRisposta + 1
            RispostaStandard(ContaRisposta) = MyOutFormat(LibrettiMisure(ii).PuntiGPS(jj).GpsErr(kk).X, "0.000", 0)
            ContaRisposta = ContaRisposta + 1
            RispostaStandard(ContaRisposta) = MyOutFormat(LibrettiMisure(ii).PuntiGPS(jj).GpsErr(kk).Y, "0.000", 0)
            ContaRisposta = ContaRisposta + 1
            RispostaStandard(ContaRisposta) = MyOutFormat(LibrettiMisure(ii).PuntiGPS(jj).GpsErr(kk).Z, "0.000", 0)
            ContaRisposta = ContaRisposta + 1
            RispostaStandard(ContaRisposta) = LibrettiMisure(ii).PuntiGPS(jj).gpsLocalTime(kk)
            ContaRisposta = ContaRisposta + 1
            RispostaStandard(ContaRisposta) = LibrettiMisure(ii).PuntiGPS(jj).gpsStartWeek(kk).ToString
            ContaRisposta = ContaRisposta + 1
            RispostaStandard(ContaRisposta) = MyOutFormat(LibrettiMisure(ii).PuntiGPS(jj).gpsStartSeconds(kk), "0.000", 0)
            ContaRisposta = ContaRisposta + 1
            RispostaStandard(ContaRisposta) = LibrettiMisure(ii).PuntiGPS(jj).gpsEndWeek(kk).ToString
            ContaRisposta = ContaRisposta + 1
            RispostaStandard(ContaRisposta) = MyOutFormat(LibrettiMisure(ii).PuntiGPS(jj).gpsEndSeconds(kk), "0.000", 0)
        End If
        ' Every value from 0 to ContaRisposta is cut or space-padded to its column width, so
        ' ScriveLineaDBF copies exactly TitoloStandardL characters per column. Example: width 16
        ' and "P12" give "P12" followed by 13 spaces.
        For i = 0 To ContaRisposta
            Lunghezza = TitoloStandardL(i)
            RispostaStandard(i) = Mid(RispostaStandard(i), 1, Lunghezza).PadRight(Lunghezza, Chr(32))
        Next i

    End Sub
    ''' <summary>
    ''' Writes one DBF record: the leading space that marks it as not deleted, then exactly
    ''' TitoloStandardL characters of the matching RispostaStandard value for each of the first
    ''' Numero columns. The record length is therefore 1 plus the sum of the widths that
    ''' ScriveTestaDBF declared for the same columns.
    ''' </summary>
    Sub ScriveLineaDBF(ByVal Numero As Integer)
        Dim carattere As Char = " "

        Dim i As Int16
        Dim i1 As Int16

        Dim LunghezzaCampo As Int16

        ' Exceptions are caught and dropped, and the caller goes on to its next record.
        Try

            binary_DBF.Write(carattere)
            For i = 1 To Numero
                LunghezzaCampo = TitoloStandardL(i - 1)
                For i1 = 1 To LunghezzaCampo
                    carattere = Mid(RispostaStandard(i - 1), i1, 1)
                    binary_DBF.Write(carattere)
                Next
            Next i
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Writes one record for the line-type files: the not-deleted space, then the name field, then
    ''' the value field only when Valore is not empty. Only case 3 passes a value, and only its
    ''' header declares the second column.
    ''' </summary>
    Sub ScriveLineaDBFLinea(ByVal Nome As String, ByVal Valore As String)
        Dim carattere As Char = " "

        Dim i As Int16

        Dim LunghezzaCampo As Int16

        Try

            binary_DBF.Write(carattere)

            ' The width comes from DB_attributesLineL(0), the same width ScriveTestaLineaDBF
            ' declared for the name column.
            LunghezzaCampo = DB_attributesLineL(0)
            For i = 1 To LunghezzaCampo
                carattere = Mid(Nome, i, 1)
                binary_DBF.Write(carattere)
            Next i
            ' An empty Valore skips the second column entirely, matching headers that declared
            ' only one column.
            If Valore <> "" Then
                LunghezzaCampo = DB_attributesLineL(1)
                For i = 1 To LunghezzaCampo
                    carattere = Mid(Valore, i, 1)
                    binary_DBF.Write(carattere)
                Next i
            End If
        Catch ex As Exception

        End Try
    End Sub
    '----- punto

    Sub ComponePuntoSHP(ByRef ContaDBFL As Integer, ByVal TipoFileSHP As Integer, ByVal Est1 As Double, ByVal Nord1 As Double, ByVal Quota1 As Double)
        ' Writes one .shx index entry and one point record. ContaDBFL is ByRef and is raised by
        ' one before it becomes the record number. Content lengths are in 16-bit words: 10 for
        ' Point (a 4-byte type plus two doubles, 20 bytes) and 18 for PointZ (type plus X, Y, Z
        ' and M, 36 bytes).
        Dim PosizioneFile As Integer, ContenutoFile As Integer, MDouble As Double

        Try
            ContaDBFL = ContaDBFL + 1

            ' The record's offset is the current .shp position in 16-bit words, taken before its
            ' header is written. The first record after the 100-byte header sits at 50.
            PosizioneFile = FileSHP.Position / 2
            Select Case TipoFileSHP
                Case 1
                    ContenutoFile = 10
                Case 11
                    ContenutoFile = 18
            End Select

            ' The .shx entry holds the offset and content length, both big-endian, in the same
            ' order as the records in the .shp.
            Call Inverso(binary_SHX, PosizioneFile)
            Call Inverso(binary_SHX, ContenutoFile)

            '----- scrive record

            Call Inverso(binary_SHP, ContaDBFL)
            Call Inverso(binary_SHP, ContenutoFile)

            ' The shape type inside the record is little-endian, unlike the record header.
            binary_SHP.Write(TipoFileSHP)

            Select Case TipoFileSHP

                Case 1

                    binary_SHP.Write(Est1)
                    binary_SHP.Write(Nord1)

                Case 11

                    binary_SHP.Write(Est1)
                    binary_SHP.Write(Nord1)
                    binary_SHP.Write(Quota1)
                    ' M is not measured, so PointZ gets 0.
                    MDouble = 0.0#
                    binary_SHP.Write(MDouble)

            End Select

        Catch ex As Exception

        End Try

    End Sub

    '----- linea

    Sub ComponeLineaSHP(ByRef ContaDBFL As Integer, ByVal TipoFileSHP As Integer, ByVal Est1 As Double, ByVal Nord1 As Double, ByVal Quota1 As Double, ByVal Est2 As Double, ByVal Nord2 As Double, ByVal Quota2 As Double)

        ' Writes a two-point polyline record. A content length of 40 words is 80 bytes: type 4,
        ' box 32, part and point counts 8, one part index 4 and two points 32. The Z form adds the
        ' Z range 16, two Z values 16, the M range 16 and two M values 16, for 144 bytes, or 72
        ' words.
        Dim PosizioneFile As Integer
        Dim ContenutoFile As Integer
        Dim Estr As Double, Nordr As Double
        Dim Maxr As Double, MaxNordr As Double
        Dim Quotar1 As Double
        Dim QuotaMAX2 As Double
        Dim J1 As Integer
        Dim MDouble As Double
        ' With On Error Resume Next a failing statement is skipped and writing goes on with the
        ' next one.
        On Error Resume Next

        PosizioneFile = FileSHP.Position / 2

        '----- definisce il contenuto file record
        Select Case TipoFileSHP
            Case 3
                ContenutoFile = 40
            Case 13
                ContenutoFile = 72
        End Select

        Call Inverso(binary_SHX, PosizioneFile)
        Call Inverso(binary_SHX, ContenutoFile)

        '----- scrive record

        Call Inverso(binary_SHP, ContaDBFL)
        Call Inverso(binary_SHP, ContenutoFile)

        binary_SHP.Write(TipoFileSHP)

        ' The box is the minimum and maximum of the two endpoints. Example: (5,2) and (1,7) give
        ' Xmin 1, Ymin 2, Xmax 5, Ymax 7.
        Estr = Est1
        If Est2 < Estr Then
            Estr = Est2
        End If

        Nordr = Nord1
        If Nord2 < Nordr Then
            Nordr = Nord2
        End If

        Maxr = Est1
        If Est2 > Maxr Then
            Maxr = Est2
        End If

        MaxNordr = Nord1
        If Nord2 > MaxNordr Then
            MaxNordr = Nord2
        End If

        binary_SHP.Write(Estr)
        binary_SHP.Write(Nordr)
        binary_SHP.Write(Maxr)
        binary_SHP.Write(MaxNordr)

        ' One part, two points, and the part starts at point index 0.
        J1 = 1
        binary_SHP.Write(J1)
        J1 = 2
        binary_SHP.Write(J1)
        J1 = 0
        binary_SHP.Write(J1)

        binary_SHP.Write(Est1)
        binary_SHP.Write(Nord1)

        binary_SHP.Write(Est2)
        binary_SHP.Write(Nord2)

        ' The Z range comes from the two Z values, followed by the values themselves; the M range
        ' and the M values are four zeros.
        If TipoFileSHP = 13 Then
            Quotar1 = Quota1
            If Quota2 < Quotar1 Then
                Quotar1 = Quota2
            End If

            QuotaMAX2 = Quota1
            If Quota2 > QuotaMAX2 Then
                QuotaMAX2 = Quota2
            End If

            binary_SHP.Write(Quotar1)
            binary_SHP.Write(QuotaMAX2)

            binary_SHP.Write(Quota1)
            binary_SHP.Write(Quota2)

            MDouble = 0.0#
            binary_SHP.Write(MDouble)
            binary_SHP.Write(MDouble)
            binary_SHP.Write(MDouble)
            binary_SHP.Write(MDouble)
        End If

    End Sub

    '----- linea percorso

    Sub ComponeLineaSHPpercorso(ByRef ContaDBFL As Integer, ByVal TipoFileSHP As Integer, ByVal XPoliMin As Double, ByVal YPoliMin As Double, ByVal XPoliMax As Double, ByVal YPoliMax As Double, ByVal QPoliMin As Double, ByVal QPoliMax As Double, ByVal Tnumc As Integer, ByVal ii As Integer)
        ' Writes a polyline record of Tnumc vertices read from drawn entity ii; the box and Z
        ' range come from the caller. Content is 48 bytes of fixed fields plus 16 per vertex; the
        ' Z form adds 16 for the Z range, 8 per Z value and 32 for the four zero doubles at the
        ' end. Example: 4 vertices give (48 + 64) / 2 = 56 words, or (48 + 64 + 48 + 32) / 2 = 96
        ' words with Z.
        Dim GD As CubeDoc.CubeEntDisPianta
        GD = getActiveDocument().GetEntDisPianta
        Dim PosizioneFile As Integer
        Dim ContenutoFile As Integer
        Dim MDouble As Double
        Dim DisegnoRead As Types.Disegno
        Dim j As Integer

        Try
            PosizioneFile = FileSHP.Position / 2

            '----- definisce il contenuto file record
            Select Case TipoFileSHP
                Case 3, 5
                    ' These lengths match the bytes written below, which keeps the offsets of
                    ' later .shx entries right.
                    ContenutoFile = (48 + (Tnumc * 16)) / 2
                Case 13, 15
                    ContenutoFile = (48 + (Tnumc * 16) + 48 + Tnumc * 8) / 2
            End Select

            Call Inverso(binary_SHX, PosizioneFile)
            Call Inverso(binary_SHX, ContenutoFile)

            '----- scrive record

            Call Inverso(binary_SHP, ContaDBFL)
            Call Inverso(binary_SHP, ContenutoFile)

            binary_SHP.Write(TipoFileSHP)

            binary_SHP.Write(XPoliMin)
            binary_SHP.Write(YPoliMin)
            binary_SHP.Write(XPoliMax)
            binary_SHP.Write(YPoliMax)

            j = 1
            binary_SHP.Write(j)
            binary_SHP.Write(Tnumc)
            j = 0
            binary_SHP.Write(j)
            ' The vertices are read again from the entity at index ii, so ii must be the index the
            ' caller used to compute the box.
            DisegnoRead = GD.EntDisPiantaByIndex(ii)
            For J1 = 1 To Tnumc

                binary_SHP.Write(DisegnoRead.Vertex(J1).X)
                binary_SHP.Write(DisegnoRead.Vertex(J1).Y)
            Next J1

            ' Z values follow only for type 13, the only Z type that callers pass here.
            If TipoFileSHP = 13 Then
                binary_SHP.Write(QPoliMin)
                binary_SHP.Write(QPoliMax)

                For J1 = 1 To Tnumc
                    binary_SHP.Write(DisegnoRead.Vertex(J1).Z)
                Next J1

                MDouble = 0.0#
                binary_SHP.Write(MDouble)
                binary_SHP.Write(MDouble)
                binary_SHP.Write(MDouble)
                binary_SHP.Write(MDouble)
            End If
        Catch ex As Exception

        End Try

    End Sub

    '----- Poli

    Sub ComponeLineaSHPPoli(ByRef ContaDBFL As Integer, ByVal TipoFileSHP As Integer, ByVal XPoliMin As Double, ByVal YPoliMin As Double, ByVal XPoliMax As Double, ByVal YPoliMax As Double, ByVal QPoliMin As Double, ByVal QPoliMax As Double, ByVal Tnumc As Integer, ByVal ii As Integer)

        Dim GC1 As CubeDoc.Contorno

        ' The same record layout as ComponeLineaSHPpercorso, but the vertices come from contour
        ' ii, looked up again here, and the Z part is written for type 15 (PolygonZ). All vertices
        ' form a single part starting at 0.
        GC1 = getActiveDocument().GetContorni.ContornoByIndex(ii)

        Dim PosizioneFile As Integer
        Dim ContenutoFile As Integer
        Dim MDouble As Double
        Dim j As Integer

        PosizioneFile = FileSHP.Position / 2

        '----- definisce il contenuto file record
        Select Case TipoFileSHP
            Case 3, 5
                ContenutoFile = (48 + (Tnumc * 16)) / 2
            Case 13, 15
                ContenutoFile = (48 + (Tnumc * 16) + 48 + Tnumc * 8) / 2
        End Select

        Call Inverso(binary_SHX, PosizioneFile)
        Call Inverso(binary_SHX, ContenutoFile)

        '----- scrive record

        Call Inverso(binary_SHP, ContaDBFL)
        Call Inverso(binary_SHP, ContenutoFile)

        binary_SHP.Write(TipoFileSHP)

        binary_SHP.Write(XPoliMin)
        binary_SHP.Write(YPoliMin)
        binary_SHP.Write(XPoliMax)
        binary_SHP.Write(YPoliMax)

        j = 1
        binary_SHP.Write(j)
        binary_SHP.Write(Tnumc)
        j = 0
        binary_SHP.Write(j)

        For J1 = 1 To Tnumc

            binary_SHP.Write(GC1.Vertex(J1).X)
            binary_SHP.Write(GC1.Vertex(J1).Y)
        Next J1

        ' Callers pass 5 or 15 here, and only 15 adds the Z and M blocks counted in the content
        ' length above.
        If TipoFileSHP = 15 Then
            binary_SHP.Write(QPoliMin)
            binary_SHP.Write(QPoliMax)

            For J1 = 1 To Tnumc
                binary_SHP.Write(GC1.Vertex(J1).Z)
            Next J1

            MDouble = 0.0#
            binary_SHP.Write(MDouble)
            binary_SHP.Write(MDouble)
            binary_SHP.Write(MDouble)
            binary_SHP.Write(MDouble)
        End If

    End Sub

    ''' <summary>
    ''' Writes the 100-byte header to both the .shp and the .shx. It holds file code 9994
    ''' big-endian, five unused zero integers, the file length, then version 1000 and the shape type
    ''' little-endian, the X/Y box, the Z range from MinQ and MaxQ, and a zero M range. Valore0 is
    ''' the .shx length in words, known up front from the record count.
    ''' </summary>
    Sub ScriveTestaSHPSHX(ByVal Valore0 As Integer, ByVal TipoFileSHP As Integer, ByVal Xmin As Double, ByVal Ymin As Double, ByVal Xmax As Double, ByVal Ymax As Double)
        Dim Valore As Integer

        Dim MDouble As Double

        Dim i As Int16

        On Error Resume Next

        Valore = 9994
        Call Inverso(binary_SHP, Valore)
        ' Bytes 4 to 23 are unused and must be zero.
        For i = 1 To 5
            Valore = 0
            binary_SHP.Write(Valore)
        Next

        ' The file length is written as 0 here; btnAvanti_Click puts the real length in once the
        ' records are written.
        Valore = 0

        binary_SHP.Write(Valore)
        Valore = 1000
        binary_SHP.Write(Valore)
        ' The shape type sits at byte 32 and the X/Y box at bytes 36 to 67; the Z range at 68 and
        ' the M range at 84 complete the 100 bytes.
        binary_SHP.Write(TipoFileSHP)
        binary_SHP.Write(Xmin)
        binary_SHP.Write(Ymin)
        binary_SHP.Write(Xmax)
        binary_SHP.Write(Ymax)

        binary_SHP.Write(MinQ)
        binary_SHP.Write(MaxQ)

        MDouble = 0.0#
        binary_SHP.Write(MDouble)
        binary_SHP.Write(MDouble)

        Valore = 9994
        Call Inverso(binary_SHX, Valore)
        For i = 1 To 5
            Valore = 0
            binary_SHX.Write(Valore)

        Next i

        ' For the .shx the length is final at this point: 100 bytes plus 8 per record, in words,
        ' as passed by the caller.
        Call Inverso(binary_SHX, Valore0)
        Valore = 1000
        binary_SHX.Write(Valore)
        binary_SHX.Write(TipoFileSHP)
        binary_SHX.Write(Xmin)
        binary_SHX.Write(Ymin)
        binary_SHX.Write(Xmax)
        binary_SHX.Write(Ymax)

        binary_SHX.Write(MinQ)
        binary_SHX.Write(MaxQ)

        MDouble = 0.0#
        binary_SHX.Write(MDouble)
        binary_SHX.Write(MDouble)

    End Sub

    ''' <summary>
    ''' Writes the dBASE III header for numerotitoli columns described by TitoloStandard*, declaring
    ''' Valore records. The header is 32 bytes, plus 32 per field, plus 1 terminator byte; each
    ''' record is 1 deletion-flag byte plus the sum of the field widths. Example: 2 fields of width
    ''' 16 give a 97-byte header and 33-byte records.
    ''' </summary>
    Sub ScriveTestaDBF(ByVal Valore As Integer, ByVal numerotitoli As Integer)

        'Struttura file DBF
        'Byte      Contenuto 
        'da    a 
        '----------------------------------------------------
        '0     0 Codice tipo DBF 
        '1     3 Data ultimo aggiornamento (YYMMDD) 
        '4     7 Numero record nel file DBF 
        '8     9 Posiziona il dato del primo record 
        '10    11 Lunghezza singolo record (compreso il carattere di cancellazione) 
        '12    32 Riempito con zeri 
        '----------------------------------------------------------
        '33    n Descrittore dei campi; 32 byte per ogni campo 
        '++++++++++++++++++++++++++++++++++++++++++++++++
        'Offset  Contenuto 
        'da    a 
        '----------------------------------------------------
        '0     10 Nome del campo (terminante con un byte nullo) 
        '11    11 Tipo di campo (C=Carattere, N=Numerico) 
        '12    15 Riempito con zeri 
        '16    16 Lunghezza nel Campo 
        '17     17 Numero decimali (per campo numerico) 
        '18      31 Riempito con zeri 
        '32      32 Carattere terminatore del campo 
        '--------------------------------------------------------
        'Descrizione 
        'n     n+1 Diagnosi del DBMS, 0 Dbase II, 1 Dbase III 
        'n+1     n+263 Record value per il campo 1 Record value per il campo 2.....
        '(Notare che se tutti i campi sono stati cancellati, n+1 conterrà 26Hex (EOF),
        'il file EOF.)
        '--------------------------------------------------------------
        'n+264   End of file (EOF) con 1AHex (26 decimale)
        '---------------------------------------------------------------
        'quindi per prima cosa scrive descrizione campi su file dbf
        'j è il numero di record ( aree riconosciute su PLN)
        '--------------------------------------------------------

        Dim RecordInizio As Int16
        Dim CodiceTipoDBF As Char
        Dim OffsetSecolo As Int16
        Dim AnnoAttuale As Integer, meseAttuale As Integer, giornoAttuale As Integer
        Dim stringa0b As String

        Try

            ' 1 + 32 * (n + 1) counts the 32-byte file header, one 32-byte descriptor per field
            ' and the 0x0D terminator written at the end.
            RecordInizio = 1 + (32 * (numerotitoli + 1))
            Dim MaxLunghezzaTitoli As Int16
            MaxLunghezzaTitoli = 0

            '2 - lunghezza massima del record

            For i = 1 To numerotitoli
                ' Sum of the declared widths; the + 1 below adds the deletion-flag byte that
                ' starts each record.
                MaxLunghezzaTitoli = MaxLunghezzaTitoli + TitoloStandardL(i - 1)
            Next i
            MaxLunghezzaTitoli = MaxLunghezzaTitoli + 1

            '3 - scrive codice tipo database: B03 Dbase III
            CodiceTipoDBF = Chr(3)
            ' Byte 0 = 3 marks a dBASE III file without memo.
            binary_DBF.Write(CodiceTipoDBF)

            '4 - ora scrive anno, lo converte e pone in caratteri per il file dbf

            AnnoAttuale = System.DateTime.Now.Year
            meseAttuale = System.DateTime.Now.Month
            giornoAttuale = System.DateTime.Now.Day
            OffsetSecolo = 0
            ' The year byte counts from 1900: the last two digits, plus 100 from 2000 on. The
            ' fractional-part arithmetic can land just below a whole number, and the assignment to
            ' Integer rounds it. Example: a year ending in 25 gives 25 + 100 = 125.
            If AnnoAttuale > 1999 Then
                OffsetSecolo = 100
            End If
            AnnoAttuale = (AnnoAttuale / 100 - Int(AnnoAttuale / 100)) * 100

            Dim carattere As Char
            Dim stringa1 As String
            ' Year, month and day are turned into characters and written through the ANSI writer
            ' as the three date bytes.
            stringa1 = Convert.ToChar(AnnoAttuale + OffsetSecolo) & Convert.ToChar(meseAttuale) & Convert.ToChar(giornoAttuale)
            Dim LunghezzaCampo As Int16
            Dim i1 As Int16

            '5 - scrive data
            LunghezzaCampo = Len(stringa1)
            For i1 = 1 To LunghezzaCampo
                carattere = Mid(stringa1, i1, 1)
                binary_DBF.Write(carattere)
            Next i1

            ' Bytes 4 to 7 hold the record count as a little-endian Int32; bytes 8 and 9 hold the
            ' header size and bytes 10 and 11 the record size, as Int16 values.
            binary_DBF.Write(Valore)
            binary_DBF.Write(RecordInizio)

            binary_DBF.Write(MaxLunghezzaTitoli)

            carattere = Chr(0)
            ' Twenty zero bytes fill offsets 12 to 31 and complete the 32-byte header.
            For i1 = 13 To 32
                binary_DBF.Write(carattere)
            Next i1
            '----- scrive descrizione

            For j = 1 To numerotitoli

                ' Each field descriptor is 10 name characters, a zero byte, the type letter, four
                ' zeros, the width and decimal count as single bytes, and fourteen zeros: 32 bytes
                ' in all. The names are already NUL-padded to 10 characters, so Mid finds a
                ' character at each position.
                stringa0b = TitoloStandard(j - 1)

                For i1 = 1 To 10
                    carattere = Mid(stringa0b, i1, 1)
                    binary_DBF.Write(carattere)
                Next

                carattere = Chr(0)
                binary_DBF.Write(carattere)
                ' The type letter is a Char, written as one byte through the ANSI writer; width
                ' and decimals are Bytes, one byte each.
                binary_DBF.Write(TitoloStandardT(j - 1))

                For i1 = 13 To 16
                    carattere = Chr(0)
                    binary_DBF.Write(carattere)
                Next

                binary_DBF.Write(TitoloStandardL(j - 1))
                binary_DBF.Write(TitoloStandardD(j - 1))

                For i1 = 19 To 32
                    carattere = Chr(0)
                    binary_DBF.Write(carattere)
                Next

            Next
            '----- End of DBF
            carattere = Chr(13)
            ' 0x0D ends the descriptor array, and the first record follows directly, at the offset
            ' stored in bytes 8 and 9.
            binary_DBF.Write(carattere)

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' The same header as ScriveTestaDBF, but the columns come from DB_attributesLine*, and only
    ''' the first numerotitoli of them are declared: 1 for lines and areas (the name), 2 for
    ''' polylines (name and length). Example: 2 columns of width 16 give a 97-byte header and
    ''' 33-byte records.
    ''' </summary>
    Sub ScriveTestaLineaDBF(ByVal Valore As Integer, ByVal numerotitoli As Integer)

        'Struttura file DBF
        'Byte      Contenuto 
        'da    a 
        '----------------------------------------------------
        '0     0 Codice tipo DBF 
        '1     3 Data ultimo aggiornamento (YYMMDD) 
        '4     7 Numero record nel file DBF 
        '8     9 Posiziona il dato del primo record 
        '10    11 Lunghezza singolo record (compreso il carattere di cancellazione) 
        '12    32 Riempito con zeri 
        '----------------------------------------------------------
        '33    n Descrittore dei campi; 32 byte per ogni campo 
        '++++++++++++++++++++++++++++++++++++++++++++++++
        'Offset  Contenuto 
        'da    a 
        '----------------------------------------------------
        '0     10 Nome del campo (terminante con un byte nullo) 
        '11    11 Tipo di campo (C=Carattere, N=Numerico) 
        '12    15 Riempito con zeri 
        '16    16 Lunghezza nel Campo 
        '17     17 Numero decimali (per campo numerico) 
        '18      31 Riempito con zeri 
        '32      32 Carattere terminatore del campo 
        '--------------------------------------------------------
        'Descrizione 
        'n     n+1 Diagnosi del DBMS, 0 Dbase II, 1 Dbase III 
        'n+1     n+263 Record value per il campo 1 Record value per il campo 2.....
        '(Notare che se tutti i campi sono stati cancellati, n+1 conterrà 26Hex (EOF),
        'il file EOF.)
        '--------------------------------------------------------------
        'n+264   End of file (EOF) con 1AHex (26 decimale)
        '---------------------------------------------------------------
        'quindi per prima cosa scrive descrizione campi su file dbf
        'j è il numero di record ( aree riconosciute su PLN)
        '--------------------------------------------------------

        Dim RecordInizio As Int16
        Dim CodiceTipoDBF As Char
        Dim OffsetSecolo As Int16
        Dim AnnoAttuale As Integer, meseAttuale As Integer, giornoAttuale As Integer
        Dim stringa0b As String

        Try

            RecordInizio = 1 + (32 * (numerotitoli + 1))
            Dim MaxLunghezzaTitoli As Int16
            MaxLunghezzaTitoli = 0

            '2 - lunghezza massima del record

            For i = 1 To numerotitoli
                ' The widths come from DB_attributesLineL, the same array ScriveLineaDBFLinea uses
                ' when it writes the records.
                MaxLunghezzaTitoli = MaxLunghezzaTitoli + DB_attributesLineL(i - 1)
            Next i
            MaxLunghezzaTitoli = MaxLunghezzaTitoli + 1

            '3 - scrive codice tipo database: B03 Dbase III
            CodiceTipoDBF = Chr(3)
            binary_DBF.Write(CodiceTipoDBF)

            '4 - ora scrive anno, lo converte e pone in caratteri per il file dbf

            AnnoAttuale = System.DateTime.Now.Year
            meseAttuale = System.DateTime.Now.Month
            giornoAttuale = System.DateTime.Now.Day
            OffsetSecolo = 0
            If AnnoAttuale > 1999 Then
                OffsetSecolo = 100
            End If
            AnnoAttuale = (AnnoAttuale / 100 - Int(AnnoAttuale / 100)) * 100

            Dim carattere As Char
            Dim stringa1 As String
            stringa1 = Convert.ToChar(AnnoAttuale + OffsetSecolo) & Convert.ToChar(meseAttuale) & Convert.ToChar(giornoAttuale)
            Dim LunghezzaCampo As Int16
            Dim i1 As Int16

            '5 - scrive data
            LunghezzaCampo = Len(stringa1)
            For i1 = 1 To LunghezzaCampo
                carattere = Mid(stringa1, i1, 1)
                binary_DBF.Write(carattere)
            Next i1

            binary_DBF.Write(Valore)
            binary_DBF.Write(RecordInizio)

            binary_DBF.Write(MaxLunghezzaTitoli)

            carattere = Chr(0)
            For i1 = 13 To 32
                binary_DBF.Write(carattere)
            Next i1
            '----- scrive descrizione

            For j = 1 To numerotitoli

                stringa0b = DB_attributesLine(j - 1)

                For i1 = 1 To 10
                    carattere = Mid(stringa0b, i1, 1)
                    binary_DBF.Write(carattere)
                Next

                carattere = Chr(0)
                binary_DBF.Write(carattere)
                binary_DBF.Write(DB_attributesLineT(j - 1))

                For i1 = 13 To 16
                    carattere = Chr(0)
                    binary_DBF.Write(carattere)
                Next

                binary_DBF.Write(DB_attributesLineL(j - 1))
                binary_DBF.Write(DB_attributesLineD(j - 1))

                For i1 = 19 To 32
                    carattere = Chr(0)
                    binary_DBF.Write(carattere)
                Next

            Next
            '----- End of DBF
            carattere = Chr(13)
            binary_DBF.Write(carattere)

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' A save dialog is used, so the user may name a file that does not exist yet. The chosen path
    ''' becomes the prefix of every output entry, and the list is rebuilt at once.
    ''' </summary>
    Private Sub ButtonFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonFile.Click
        Dim OpenFileDialog1 As New SaveFileDialog
        OpenFileDialog1.Filter = MsgLoader.GetMsg(15963) + " (*.shp)|*.shp"
        OpenFileDialog1.FilterIndex = 1
        If OpenFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            txt_file.Text = OpenFileDialog1.FileName
            NomeShape = OpenFileDialog1.FileName

            Call VeirificaShapeDaCreare()

        End If
        OpenFileDialog1.Dispose()
    End Sub

    ''' <summary>
    ''' Turns all four export checkboxes on and fills the column catalogues. The L and T guards set
    ''' widths and types only while they are still zero, as they are in a new form instance;
    ''' decimals are set every time. Checking CheckBoxSchede and CheckBoxFotografie raises their
    ''' CheckedChanged handlers, which skip the rebuild while txt_file is empty.
    ''' </summary>
    Private Sub frmExpShape_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        Call ApplicaMessaggi()
        CheckBoxElementiGrafici.Checked = True
        CheckBoxDatiMisura.Checked = True
        CheckBoxSchede.Checked = True
        CheckBoxFotografie.Checked = True
        ' These four suffix texts are the same messages that btnAvanti_Click tests, so list names
        ' and case selection stay in step.
        EstensioneNome(0) = MsgLoader.GetMsg(15964)
        EstensioneNome(1) = MsgLoader.GetMsg(15965)
        EstensioneNome(2) = MsgLoader.GetMsg(15966)
        EstensioneNome(3) = MsgLoader.GetMsg(15967)

        ' Columns 0 and 1 are exported for every point; PreparaRisposte fills them from gpsNomiP
        ' and gpsCodeP.
        DB_attributes(0) = MsgLoader.GetMsg(10401)
        If DB_attributesL(0) = 0 Then
            DB_attributesL(0) = 16
        End If
        If DB_attributesT(0) = Chr(0) Then
            DB_attributesT(0) = "C"
        End If
        DB_attributesD(0) = 0

        DB_attributes(1) = MsgLoader.GetMsg(10154)
        If DB_attributesL(1) = 0 Then
            DB_attributesL(1) = 16
        End If
        If DB_attributesT(1) = Chr(0) Then
            DB_attributesT(1) = "C"
        End If
        DB_attributesD(1) = 0

        ' Columns 2 to 6 pair with the graphic values PreparaRisposte puts in slots 2 to 6; column
        ' 4, numeric with 2 decimals, takes gpsDimSimb.
        DB_attributes(2) = MsgLoader.GetMsg(15968)
        If DB_attributesL(2) = 0 Then
            DB_attributesL(2) = 16
        End If
        If DB_attributesT(2) = Chr(0) Then
            DB_attributesT(2) = "C"
        End If
        DB_attributesD(2) = 0

        DB_attributes(3) = MsgLoader.GetMsg(15969)
        If DB_attributesL(3) = 0 Then
            DB_attributesL(3) = 16
        End If
        If DB_attributesT(3) = Chr(0) Then
            DB_attributesT(3) = "C"
        End If
        DB_attributesD(3) = 0

        DB_attributes(4) = MsgLoader.GetMsg(15970)
        If DB_attributesL(4) = 0 Then
            DB_attributesL(4) = 16
        End If
        If DB_attributesT(4) = Chr(0) Then
            DB_attributesT(4) = "N"
        End If
        DB_attributesD(4) = 2

        DB_attributes(5) = MsgLoader.GetMsg(15971)
        If DB_attributesL(5) = 0 Then
            DB_attributesL(5) = 16
        End If
        If DB_attributesT(5) = Chr(0) Then
            DB_attributesT(5) = "C"
        End If
        DB_attributesD(5) = 0

        DB_attributes(6) = MsgLoader.GetMsg(15972)
        If DB_attributesL(6) = 0 Then
            DB_attributesL(6) = 16
        End If
        If DB_attributesT(6) = Chr(0) Then
            DB_attributesT(6) = "C"
        End If
        DB_attributesD(6) = 0

        ' Columns 7 to 26 pair with the measurement values in the order PreparaRisposte writes
        ' them: gpsCoordg Lat and Lon (10 decimals), Alt, gpsCoord X, Y and Z, gpsHantenna,
        ' gpsStatus, gpsSat, the three DOP values, GpsErr X, Y and Z, gpsLocalTime, then the start
        ' and end week and seconds.
        DB_attributes(7) = MsgLoader.GetMsg(10155)
        If DB_attributesL(7) = 0 Then
            DB_attributesL(7) = 16
        End If
        If DB_attributesT(7) = Chr(0) Then
            DB_attributesT(7) = "N"
        End If
        DB_attributesD(7) = 10

        DB_attributes(8) = MsgLoader.GetMsg(10182)
        If DB_attributesL(8) = 0 Then
            DB_attributesL(8) = 16
        End If
        If DB_attributesT(8) = Chr(0) Then
            DB_attributesT(8) = "N"
        End If
        DB_attributesD(8) = 10

        DB_attributes(9) = MsgLoader.GetMsg(10156)
        If DB_attributesL(9) = 0 Then
            DB_attributesL(9) = 16
        End If
        If DB_attributesT(9) = Chr(0) Then
            DB_attributesT(9) = "N"
        End If
        DB_attributesD(9) = 3

        DB_attributes(10) = MsgLoader.GetMsg(10157)
        If DB_attributesL(10) = 0 Then
            DB_attributesL(10) = 16
        End If
        If DB_attributesT(10) = Chr(0) Then
            DB_attributesT(10) = "N"
        End If
        DB_attributesD(10) = 3

        DB_attributes(11) = MsgLoader.GetMsg(10158)
        If DB_attributesL(11) = 0 Then
            DB_attributesL(11) = 16
        End If
        If DB_attributesT(11) = Chr(0) Then
            DB_attributesT(11) = "N"
        End If
        DB_attributesD(11) = 3

        DB_attributes(12) = MsgLoader.GetMsg(10159)
        If DB_attributesL(12) = 0 Then
            DB_attributesL(12) = 16
        End If
        If DB_attributesT(12) = Chr(0) Then
            DB_attributesT(12) = "N"
        End If
        DB_attributesD(12) = 3

        DB_attributes(13) = MsgLoader.GetMsg(10160)
        If DB_attributesL(13) = 0 Then
            DB_attributesL(13) = 16
        End If
        If DB_attributesT(13) = Chr(0) Then
            DB_attributesT(13) = "N"
        End If
        DB_attributesD(13) = 3

        DB_attributes(14) = "Status"
        If DB_attributesL(14) = 0 Then
            DB_attributesL(14) = 16
        End If
        If DB_attributesT(14) = Chr(0) Then
            DB_attributesT(14) = "C"
        End If
        DB_attributesD(14) = 0

        DB_attributes(15) = MsgLoader.GetMsg(10163)
        If DB_attributesL(15) = 0 Then
            DB_attributesL(15) = 8
        End If
        If DB_attributesT(15) = Chr(0) Then
            DB_attributesT(15) = "N"
        End If
        DB_attributesD(15) = 0

        DB_attributes(16) = "PDOP"
        If DB_attributesL(16) = 0 Then
            DB_attributesL(16) = 8
        End If
        If DB_attributesT(16) = Chr(0) Then
            DB_attributesT(16) = "N"
        End If
        DB_attributesD(16) = 2

        DB_attributes(17) = "HDOP"
        If DB_attributesL(17) = 0 Then
            DB_attributesL(17) = 8
        End If
        If DB_attributesT(17) = Chr(0) Then
            DB_attributesT(17) = "N"
        End If
        DB_attributesD(17) = 2

        DB_attributes(18) = "VDOP"
        If DB_attributesL(18) = 0 Then
            DB_attributesL(18) = 8
        End If
        If DB_attributesT(18) = Chr(0) Then
            DB_attributesT(18) = "N"
        End If
        DB_attributesD(18) = 2

        DB_attributes(19) = "StdDevLat"
        If DB_attributesL(19) = 0 Then
            DB_attributesL(19) = 8
        End If
        If DB_attributesT(19) = Chr(0) Then
            DB_attributesT(19) = "N"
        End If
        DB_attributesD(19) = 3

        DB_attributes(20) = "StdDevLon"
        If DB_attributesL(20) = 0 Then
            DB_attributesL(20) = 8
        End If
        If DB_attributesT(20) = Chr(0) Then
            DB_attributesT(20) = "N"
        End If
        DB_attributesD(20) = 3

        DB_attributes(21) = "StdDevAlt"
        If DB_attributesL(21) = 0 Then
            DB_attributesL(21) = 8
        End If
        If DB_attributesT(21) = Chr(0) Then
            DB_attributesT(21) = "N"
        End If
        DB_attributesD(21) = 3

        DB_attributes(22) = MsgLoader.GetMsg(15973)
        If DB_attributesL(22) = 0 Then
            DB_attributesL(22) = 24
        End If
        If DB_attributesT(22) = Chr(0) Then
            DB_attributesT(22) = "C"
        End If
        DB_attributesD(22) = 0

        DB_attributes(23) = "StarWeek"
        If DB_attributesL(23) = 0 Then
            DB_attributesL(23) = 8
        End If
        If DB_attributesT(23) = Chr(0) Then
            DB_attributesT(23) = "N"
        End If
        DB_attributesD(23) = 0

        DB_attributes(24) = "StartSec"
        If DB_attributesL(24) = 0 Then
            DB_attributesL(24) = 16
        End If
        If DB_attributesT(24) = Chr(0) Then
            DB_attributesT(24) = "N"
        End If
        DB_attributesD(24) = 3

        DB_attributes(25) = "EndWeek"
        If DB_attributesL(25) = 0 Then
            DB_attributesL(25) = 8
        End If
        If DB_attributesT(25) = Chr(0) Then
            DB_attributesT(25) = "N"
        End If
        DB_attributesD(25) = 0

        DB_attributes(26) = "EndSec"
        If DB_attributesL(26) = 0 Then
            DB_attributesL(26) = 16
        End If
        If DB_attributesT(26) = Chr(0) Then
            DB_attributesT(26) = "N"
        End If
        DB_attributesD(26) = 3

        ' Every name is cut to 10 characters and NUL-padded, so ScriveTestaDBF can read exactly
        ' ten characters per name.
        For Ji = 0 To 26
            DB_attributes(Ji) = Mid(DB_attributes(Ji), 1, 10).PadRight(10, Chr(0))
        Next

        '------------ linee

        DB_attributesLine(0) = Mid(MsgLoader.GetMsg(10401), 1, 10).PadRight(10, Chr(0))
        ' The line-type names are cut and padded on the line above, in the same way as the point
        ' catalogue.
        DB_attributesLineL(0) = 16
        DB_attributesLineT(0) = "C"
        DB_attributesLineD(0) = 0
        DB_attributesLine(1) = Mid(MsgLoader.GetMsg(335), 1, 10).PadRight(10, Chr(0))
        ' The second column has 3 decimals, matching the "0.000" format that case 3 uses for the
        ' polyline length.
        DB_attributesLineL(1) = 16
        DB_attributesLineT(1) = "N"
        DB_attributesLineD(1) = 3

    End Sub

    ''' <summary>
    ''' Paints a white band 60 pixels high across the top and gives lbl_istruz the same white, so
    ''' the label blends into the band.
    ''' </summary>
    Private Sub frmExpShape_Paint(sender As Object, e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        Dim newBrush As New SolidBrush(Color.White)
        ' Fill rectangle to screen.
        e.Graphics.FillRectangle(newBrush, 0, 0, Me.ClientRectangle.Width, 60)
        lbl_istruz.BackColor = newBrush.Color
        ' The resource image is drawn 40 by 40 at (10, 4), inside the white band.
        e.Graphics.DrawImage(My.Resources.Esri32, 10, 4, 40, 40)
        ' Dispose of objects.
        newBrush.Dispose()
    End Sub

    ''' <summary>
    ''' Rebuilds ListaShape from the current data and checkboxes and also sets MinQ and MaxQ. For
    ''' points, lines, polylines and areas in turn, it adds the plain entry if some feature has
    ''' neither a selected sheet nor a selected photo, then one entry per distinct sheet name, then
    ''' a picture entry if some feature has a photo. Sheets count only with CheckBoxSchede checked
    ''' and photos only with CheckBoxFotografie checked; with a box cleared, those features fall
    ''' into the plain entry.
    ''' </summary>
    Public Sub VeirificaShapeDaCreare()
        Dim DocAttivo As CubeDoc.CubeDocument
        Dim GS As CubeDoc.CubeLayers
        Dim GC As CubeDoc.CubeContorni
        Dim GD As CubeDoc.CubeEntDisPianta
        Dim PlanEnt As Types.Disegno
        Dim SchedeDB() As String = Nothing
        Dim NumeroschedeP As Integer = 0
        Dim NomeDB As String
        Dim Titolo As String
        Dim RecordPrima As Integer = 0
        Dim ContaPhot As Integer = 0
        Dim NomeS As String
        Dim RecordSHP As String
        Dim LunghezzaStringa As Integer
        Dim ZPunto As Double
        Dim NumeroDBGPS As Integer
        Dim NumeroPhoto As Integer
        Dim AlcuniDBSel As Boolean
        Dim AlcuniFOTOSel As Boolean
        Dim bExist As Boolean
        Dim ContaNoLinee As Integer
        Dim ContaNoPoli As Integer
        Dim SchedeDBLinee() As String
        Dim SchedeDBPoli() As String
        Dim NumeroschedeLinee As Integer
        Dim NumeroschedePoli As Integer
        Dim ContaFotoLinee As Integer
        Dim ContaFotoPoli As Integer
        Dim ContaNoAree As Integer
        Dim SchedeDBAree() As String
        Dim NumeroschedeAree As Integer
        Dim ContaFotoAree As Integer

        DocAttivo = getActiveDocument()
        GS = DocAttivo.GetLayers
        GC = DocAttivo.GetContorni
        GD = DocAttivo.GetEntDisPianta

        Me.Cursor = Cursors.WaitCursor
        ' -9999.99 marks the range as not yet started, and the first named point sets both ends.
        ' If no point has a name, MinQ keeps this value and MaxQ keeps whatever it held before.
        MinQ = -9999.99

        '---- punti del libretto
        For Jj = 1 To LibrettiMisure.GetUpperBound(0)
            Try
                LunghezzaStringa = LibrettiMisure(Jj).PuntiGPS.GetUpperBound(0)
            Catch exi As Exception
                LunghezzaStringa = 0
            End Try

            For ii = 1 To LunghezzaStringa

                For kk = 1 To LibrettiMisure(Jj).PuntiGPS(ii).gpsNomiP.GetUpperBound(0)

                    If LibrettiMisure(Jj).PuntiGPS(ii).gpsNomiP(kk) <> "" Then
                        ZPunto = LibrettiMisure(Jj).PuntiGPS(ii).gpsCoord(kk).Z
                        If MinQ = -9999.99 Then
                            MinQ = ZPunto
                            MaxQ = ZPunto
                        Else
                            If ZPunto < MinQ Then
                                MinQ = ZPunto
                            End If
                            If ZPunto > MaxQ Then
                                MaxQ = ZPunto
                            End If
                        End If

                        ' With both boxes cleared every named point is plain. RecordPrima may rise
                        ' twice per point, but only whether it ends above zero is used.
                        If CheckBoxSchede.Checked = False And CheckBoxFotografie.Checked = False Then
                            RecordPrima = RecordPrima + 1
                        End If

                        AlcuniDBSel = False
                        '-- se scheda oppure solo scheda no foto
                        If CheckBoxSchede.Checked = True AndAlso LibrettiMisure(Jj).PuntiGPS(ii).gpsScheda(kk) > 0 Then

                            Try
                                NumeroDBGPS = GPSDataBase.GetUpperBound(0)
                            Catch exL As Exception
                                NumeroDBGPS = 0
                            End Try

                            For kg = 1 To NumeroDBGPS
                                ' A sheet counts for a point when a non-deleted GPSDataBase entry
                                ' of Tipo 0 points to it through IndLibretto, IndBase and
                                ' IndPunto.
                                If Jj = GPSDataBase(kg).IndLibretto And ii = GPSDataBase(kg).IndBase And kk = GPSDataBase(kg).IndPunto And GPSDataBase(kg).Tipo = 0 Then
                                    If GPSDataBase(kg).Delete = 0 And GPSDataBase(kg).Tipo = 0 Then

                                        NomeDB = GPSDataBase(kg).NomeScheda
                                        Titolo = GPSDataBase(kg).Titolo
                                        AlcuniDBSel = True
                                        ' Distinct sheets are kept as "name|titles". The ordinal
                                        ' StartsWith test on "name|" finds an existing entry, so
                                        ' each sheet name gives one list entry however many points
                                        ' use it.
                                        bExist = False
                                        For kl = 1 To NumeroschedeP
                                            If SchedeDB(kl - 1).StartsWith(NomeDB + "|", StringComparison.Ordinal) Then
                                                bExist = True
                                                Exit For
                                            End If
                                        Next
                                        If bExist = False Then
                                            NumeroschedeP = NumeroschedeP + 1
                                            ReDim Preserve SchedeDB(NumeroschedeP - 1)
                                            SchedeDB(NumeroschedeP - 1) = NomeDB + "|" + Titolo
                                        End If
                                    End If
                                End If
                            Next kg
                        End If
                        AlcuniFOTOSel = False
                        If CheckBoxFotografie.Checked = True AndAlso LibrettiMisure(Jj).PuntiGPS(ii).gpsPhoto(kk) > 0 Then
                            ContaPhot = ContaPhot + 1
                            AlcuniFOTOSel = True
                        End If

                        If AlcuniDBSel = False And AlcuniFOTOSel = False Then
                            RecordPrima = RecordPrima + 1
                        End If
                    End If
                Next kk
            Next ii
        Next Jj

        ListaShape.Items.Clear()

        '---- scrive i files custom punti
        NomeS = NomeShape
        ' Example: "rilievo.shp" gives the prefix "rilievo"; a name without the extension is used
        ' as it is.
        If NomeShape.ToLower.EndsWith(".shp") = True Then
            NomeS = Mid(NomeShape, 1, Len(NomeShape) - 4)
        End If

        If RecordPrima > 0 Then
            RecordSHP = NomeS + "_" + EstensioneNome(0)
            ListaShape.Items.Add(RecordSHP)
        End If
        For k1 = 1 To NumeroschedeP
            ' estrai splits "name|titles", and StrEstr(0) is the name, which btnAvanti_Click later
            ' finds again as the last suffix of the entry.
            estrai("|", SchedeDB(k1 - 1))
            RecordSHP = NomeS + "_" + EstensioneNome(0) + "_" + StrEstr(0)
            ListaShape.Items.Add(RecordSHP)
        Next k1
        If ContaPhot > 0 Then
            RecordSHP = NomeS + "_" + EstensioneNome(0) + "_picture"
            ListaShape.Items.Add(RecordSHP)
        End If

        '---- linee e polilinee
        ContaNoLinee = 0
        ContaNoPoli = 0
        SchedeDBLinee = Nothing
        SchedeDBPoli = Nothing
        NumeroschedeLinee = 0
        NumeroschedePoli = 0
        AlcuniDBSel = False
        AlcuniFOTOSel = False
        ContaFotoLinee = 0
        ContaFotoPoli = 0

        Try
            NumeroDBGPS = GPSDataBase.GetUpperBound(0)
        Catch exl2 As Exception
            NumeroDBGPS = 0
        End Try

        Try
            NumeroPhoto = GPSPhoto.GetUpperBound(0)
        Catch exli1 As Exception
            NumeroPhoto = 0
        End Try

        ' Lines (Tipo 1) and polylines (Tipo 8) on visible layers, matched against sheets and
        ' photos of Tipo 1 and 2 through IndLibretto against the entity index JH.
        For JH = 1 To GD.GetCount
            PlanEnt = GD.EntDisPiantaByIndex(JH)
            If GS.LayerByIndex(PlanEnt.Layer).visibile = True And PlanEnt.Tipo > 0 Then
                Select Case PlanEnt.Tipo
                    Case 1
                        AlcuniDBSel = False
                        If CheckBoxSchede.Checked = True Then
                            For kg = 1 To NumeroDBGPS
                                If JH = GPSDataBase(kg).IndLibretto Then
                                    If GPSDataBase(kg).Delete = 0 And GPSDataBase(kg).Tipo = 1 Then
                                        AlcuniDBSel = True
                                        NomeDB = GPSDataBase(kg).NomeScheda
                                        Titolo = GPSDataBase(kg).Titolo
                                        bExist = False
                                        For kl = 1 To NumeroschedeLinee
                                            If SchedeDBLinee(kl - 1).StartsWith(NomeDB + "|", StringComparison.Ordinal) Then
                                                bExist = True
                                                Exit For
                                            End If
                                        Next kl
                                        If bExist = False Then
                                            NumeroschedeLinee = NumeroschedeLinee + 1
                                            ReDim Preserve SchedeDBLinee(NumeroschedeLinee - 1)
                                            SchedeDBLinee(NumeroschedeLinee - 1) = NomeDB + "|" + Titolo
                                        End If
                                    End If
                                End If
                            Next kg
                        End If
                        AlcuniFOTOSel = False
                        If CheckBoxFotografie.Checked = True Then
                            For kl = 1 To NumeroPhoto
                                If JH = GPSPhoto(kl).IndLibretto Then
                                    If GPSPhoto(kl).Delete = 0 And GPSPhoto(kl).Tipo = 1 Then
                                        AlcuniFOTOSel = True
                                        ' A photo is counted once per entity, because Exit For
                                        ' stops at the first one; only whether the count is above
                                        ' zero matters.
                                        ContaFotoLinee = ContaFotoLinee + 1
                                        Exit For
                                    End If
                                End If
                            Next kl
                        End If
                        If AlcuniDBSel = False And AlcuniFOTOSel = False Then
                            ContaNoLinee = ContaNoLinee + 1
                        End If
                    Case 8
                        AlcuniDBSel = False
                        If CheckBoxSchede.Checked = True Then
                            For kg = 1 To NumeroDBGPS
                                If JH = GPSDataBase(kg).IndLibretto Then
                                    If GPSDataBase(kg).Delete = 0 And GPSDataBase(kg).Tipo = 2 Then
                                        NomeDB = GPSDataBase(kg).NomeScheda
                                        Titolo = GPSDataBase(kg).Titolo
                                        AlcuniDBSel = True
                                        bExist = False
                                        For kl = 1 To NumeroschedePoli
                                            If SchedeDBPoli(kl - 1).StartsWith(NomeDB + "|", StringComparison.Ordinal) Then
                                                bExist = True
                                                Exit For
                                            End If
                                        Next kl
                                        If bExist = False Then
                                            NumeroschedePoli = NumeroschedePoli + 1
                                            ReDim Preserve SchedeDBPoli(NumeroschedePoli - 1)
                                            SchedeDBPoli(NumeroschedePoli - 1) = NomeDB + "|" + Titolo
                                        End If
                                    End If
                                End If
                            Next kg
                        End If
                        AlcuniFOTOSel = False
                        If CheckBoxFotografie.Checked = True Then
                            For kl = 1 To NumeroPhoto
                                If JH = GPSPhoto(kl).IndLibretto Then
                                    If GPSPhoto(kl).Delete = 0 And GPSPhoto(kl).Tipo = 2 Then
                                        AlcuniFOTOSel = True
                                        ContaFotoPoli = ContaFotoPoli + 1
                                        Exit For
                                    End If
                                End If
                            Next kl
                        End If
                        If AlcuniDBSel = False And AlcuniFOTOSel = False Then
                            ContaNoPoli = ContaNoPoli + 1
                        End If
                End Select
            End If
        Next JH

        ' Within each group the entries go plain, then sheets, then picture. btnAvanti_Click
        ' relies on the plain point and point sheet entries coming before the point picture entry,
        ' which resizes the shared column arrays.
        If ContaNoLinee > 0 Then
            RecordSHP = NomeS + "_" + EstensioneNome(1)
            ListaShape.Items.Add(RecordSHP)
        End If
        For k1 = 1 To NumeroschedeLinee
            estrai("|", SchedeDBLinee(k1 - 1))
            RecordSHP = NomeS + "_" + EstensioneNome(1) + "_" + StrEstr(0)
            ListaShape.Items.Add(RecordSHP)
        Next k1
        If ContaFotoLinee > 0 Then
            RecordSHP = NomeS + "_" + EstensioneNome(1) + "_picture"
            ListaShape.Items.Add(RecordSHP)
        End If
        If ContaNoPoli > 0 Then
            RecordSHP = NomeS + "_" + EstensioneNome(2)
            ListaShape.Items.Add(RecordSHP)
        End If
        For k1 = 1 To NumeroschedePoli
            estrai("|", SchedeDBPoli(k1 - 1))
            RecordSHP = NomeS + "_" + EstensioneNome(2) + "_" + StrEstr(0)
            ListaShape.Items.Add(RecordSHP)
        Next k1
        If ContaFotoPoli > 0 Then
            RecordSHP = NomeS + "_" + EstensioneNome(2) + "_picture"
            ListaShape.Items.Add(RecordSHP)
        End If

        '--- aree
        AlcuniDBSel = False
        AlcuniFOTOSel = False
        ContaNoAree = 0
        SchedeDBAree = Nothing
        NumeroschedeAree = 0
        ContaFotoAree = 0

        ' Areas run over every contour, matched by index Jj against sheets and photos of Tipo 3.
        For Jj = 1 To GC.GetCount
            AlcuniDBSel = False
            If CheckBoxSchede.Checked = True Then
                For kg = 1 To NumeroDBGPS
                    If Jj = GPSDataBase(kg).IndLibretto Then
                        If GPSDataBase(kg).Delete = 0 And GPSDataBase(kg).Tipo = 3 Then
                            AlcuniDBSel = True
                            NomeDB = GPSDataBase(kg).NomeScheda
                            Titolo = GPSDataBase(kg).Titolo
                            bExist = False
                            For kl = 1 To NumeroschedeAree
                                If SchedeDBAree(kl - 1).StartsWith(NomeDB + "|", StringComparison.Ordinal) Then
                                    bExist = True
                                    Exit For
                                End If
                            Next kl
                            If bExist = False Then
                                NumeroschedeAree = NumeroschedeAree + 1
                                ReDim Preserve SchedeDBAree(NumeroschedeAree - 1)
                                SchedeDBAree(NumeroschedeAree - 1) = NomeDB + "|" + Titolo
                            End If
                        End If
                    End If
                Next kg
            End If
            AlcuniFOTOSel = False
            If CheckBoxFotografie.Checked = True Then
                For kl = 1 To NumeroPhoto
                    If Jj = GPSPhoto(kl).IndLibretto Then
                        If GPSPhoto(kl).Delete = 0 And GPSPhoto(kl).Tipo = 3 Then
                            AlcuniFOTOSel = True
                            ContaFotoAree = ContaFotoAree + 1
                            Exit For
                        End If
                    End If
                Next kl
            End If
            If AlcuniDBSel = False And AlcuniFOTOSel = False Then
                ContaNoAree = ContaNoAree + 1
            End If
        Next Jj

        If ContaNoAree > 0 Then
            RecordSHP = NomeS + "_" + EstensioneNome(3)
            ListaShape.Items.Add(RecordSHP)
        End If
        For k1 = 1 To NumeroschedeAree
            estrai("|", SchedeDBAree(k1 - 1))
            RecordSHP = NomeS + "_" + EstensioneNome(3) + "_" + StrEstr(0)
            ListaShape.Items.Add(RecordSHP)
        Next k1
        If ContaFotoAree > 0 Then
            RecordSHP = NomeS + "_" + EstensioneNome(3) + "_picture"
            ListaShape.Items.Add(RecordSHP)
        End If

        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Only the sheet and photo boxes change which entries exist, so only they rebuild the list;
    ''' btnAvanti_Click reads the other boxes when it writes.
    ''' </summary>
    Private Sub CheckBoxSchede_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxSchede.CheckedChanged
        If txt_file.Text <> "" Then
            Call VeirificaShapeDaCreare()
        End If

    End Sub

    Private Sub CheckBoxFotografie_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxFotografie.CheckedChanged
        If txt_file.Text <> "" Then
            Call VeirificaShapeDaCreare()
        End If

    End Sub
    ''' <summary>
    ''' Loads every caption and the form title from MsgLoader, so the form shows the program's
    ''' message texts.
    ''' </summary>
    Private Sub ApplicaMessaggi()

        lbl_istruz.Text = MsgLoader.GetMsg(15951)
        btnAnnulla.Text = MsgLoader.GetMsg(15952)
        btnAvanti.Text = MsgLoader.GetMsg(15953)
        GroupBoxShape.Text = MsgLoader.GetMsg(15954)
        CheckBoxQuote.Text = MsgLoader.GetMsg(15955)
        GroupBoxDB.Text = MsgLoader.GetMsg(15956)
        CheckBoxFotografie.Text = MsgLoader.GetMsg(15957)
        CheckBoxSchede.Text = MsgLoader.GetMsg(15958)
        CheckBoxDatiMisura.Text = MsgLoader.GetMsg(15959)
        CheckBoxElementiGrafici.Text = MsgLoader.GetMsg(15960)
        LabelText.Text = MsgLoader.GetMsg(15961)
        CheckBoxLatLon.Text = MsgLoader.GetMsg(15979)

        Me.Text = MsgLoader.GetMsg(15962)

    End Sub

End Class

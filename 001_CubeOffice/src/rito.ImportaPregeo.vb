' Imports a job into the active drawing in two passes. First PregeoCls exports the archive in the
' configured folder into two temporary files; then ImportaLavoroPregeo reads them back. The points
' file holds sections ([punti], [raster], [base]) whose rows become topographic points, raster
' images and the title of the booklet being imported. The dattemp.tmp file then builds one new GPS
' booklet in LibrettiMisure, whose stations and observations are tied to the points just added.
' Every estrai call refills the shared StrEstr array, so each field must be read before the next
' split; the run ends with the DAT import, contour and extract handling, and a redraw.
Imports CubeDoc
Imports CubeDoc.Types
Imports System.Math
Imports System.Text
Imports System.IO
Imports System.Data.SQLite
Imports System.Globalization.CultureInfo
Imports RefSystemDatum.Geodesia
Imports CubeADriver
Imports CaratteristichePuntiGPS
Imports LibrettoMisure
Imports ICSharpCode.SharpZipLib.Zip

Partial Public Class rito
    Inherits RibbonForm

    ''' <summary>
    ''' Runs the whole import. It writes the undo record first, then returns early in three cases:
    ''' the job type is RTAA, the user declines to replace an existing booklet with the same title,
    ''' or an exception is caught while reading. Only version 10.60-G runs an export. Any other
    ''' version shows a warning; the temp files were deleted just before, so the reading section is
    ''' then skipped.
    ''' </summary>
    Private Sub ImportaLavoroPregeo()
        ' Index that the first point added by this import will take: the point count plus one,
        ' taken at the 'dm' row of [punti]. The searches over new points and the rollback after
        ' the common-points dialog start from it.
        Dim ContaPuntiLib As Integer

        ' IdCampoInizio becomes 1 at a section's 'dm' row, and only then are point and raster data
        ' rows imported. NumCampi counts the imported rows. IdLavoroIndex comes from the [base]
        ' row; a value of -1 hides the base-point layer.
        Dim IdCampoInizio As Short, NumCampi As Integer, IdLavoroIndex As Short
        ' Set by each type-1 row of dattemp.tmp. More than two comma-separated values in its field
        ' 2 make it an OPE card, otherwise an OPC card. Only OPE cards produce GPS data.
        Dim IsSchedaOPC As Boolean, IsSchedaOPE As Boolean
        ' Pntx, Pnty and PntZ keep the current station's base coordinates, which are treated as
        ' geocentric. Each observation's deltas are added to them. LatLibretto keeps field 3 of
        ' the station row, which is stored as the base entry's antenna height.
        Dim Pntx As Double, Pnty As Double, PntZ As Double, LatLibretto As Double

        ' Outputs of Da_Geocentriche_a_Geografiche: latitude, longitude and height. The first two
        ' are converted to degrees after each call.
        Dim xn As Double
        Dim yn As Double
        Dim zn As Double

        Dim Dirdbpath As String
        Dim dbPregeo As String
        Dim dbPregeoFileTemp As String
        Dim versionePregeo As String


        ' The document, its layers, its topographic points and its raster entities are fetched
        ' once and used by every step below.
        Dim theCubeDoc As CubeDocument = getActiveDocument()
        Dim theLayers As CubeLayers = theCubeDoc.GetLayers()
        Dim thePuntiTopo As CubePuntiTopo = theCubeDoc.GetPuntiTopo()
        Dim theRasterEdm As CubeEntRaster = theCubeDoc.GetEntRaster()
        ' Point count before the import; it is written into the undo record.
        Dim NumeroPuntiTotali As Integer = thePuntiTopo.GetCount()
        ReindirFileUndo()
        ' The undo record holds the operation code 50, ThpFinCAD and the point count before the
        ' import. Convert.ToInt16 and the Integer count select the Short and Integer Write
        ' overloads, so each field has a fixed width.
        MemUndo.Write(Convert.ToInt16(50))
        MemUndo.Write(ThpFinCAD)
        MemUndo.Write(NumeroPuntiTotali)

        ' The undo stream is closed before any import work. The record is therefore complete even
        ' when the import stops early.
        MemUndo.Close()

        Dim UpBFile As Integer
        Try
            UpBFile = LibrettiMisure.GetUpperBound(0)
        Catch ex As Exception
            UpBFile = 0
        End Try
        ' Job type comes from the registry, defaulting to NAZ, and any unknown value is treated as
        ' NAZ (1). RTAA (2) is refused with a warning before any temp file is touched.
        Dim TipoLavoro As String = GetSetting(ChiaveRegistro, "pregeo", "tipo", "NAZ")
        Dim tipoPregeo As Short
        Select Case TipoLavoro
            Case "NAZ"
                tipoPregeo = 1
            Case "RTAA"
                tipoPregeo = 2
            Case Else
                tipoPregeo = 1

        End Select
        If tipoPregeo = 2 Then
            MessageBox.Show(MsgLoader.GetMsg(1936), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If


        ' Both temp paths are fixed names in the temp folder. Leftovers that FileReady reports are
        ' deleted first, so the readiness test after the export looks at what this run wrote.
        dbPregeoFileTemp = ThpTempDir & "\impARdat.tmp"
        Dim dbPregeoPuntiFileTemp As String = ThpTempDir & "\impARpunti.tmp"

        If FileReady(dbPregeoFileTemp) Then File.Delete(dbPregeoFileTemp)
        If FileReady(dbPregeoPuntiFileTemp) Then File.Delete(dbPregeoPuntiFileTemp)
        Dirdbpath = GetSetting(ChiaveRegistro, "pregeo", "dir", "c:\pregeo")
        versionePregeo = GetSetting(ChiaveRegistro, "pregeo", "ver", "10.60-G")


        ' Only 10.60-G has an exporter. It reads arch\arch2.db under the configured folder and
        ' writes the data file and the points file, and the PregeoCls instance is disposed
        ' straight after.
        Select Case versionePregeo
            Case "10.60-G"

                Dim PregeoNew As New Pregeo1060.PregeoCls

                dbPregeo = Dirdbpath & "\arch\arch2.db"
                PregeoNew.ThoposDirTemp = ThpTempDir
                PregeoNew.ThoposDirRes = ThpResDir
                PregeoNew.CartellaPregeo = GetSetting(ChiaveRegistro, "pregeo", "dir", "c:\pregeo")
                PregeoNew.ImportaLavoroPregeo(dbPregeo, dbPregeoFileTemp, dbPregeoPuntiFileTemp)
                PregeoNew.Dispose()
            Case Else
                MessageBox.Show(MsgLoader.GetMsg(1937), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Select

        ' Both temp files must be ready. If either is missing, the reading, booklet building and
        ' DAT import are all skipped.
        If FileReady(dbPregeoPuntiFileTemp) And FileReady(dbPregeoFileTemp) Then
            Dim stlin As String
            Dim myStreamReader As StreamReader
            ' Points from [punti] are checked against, and assigned to, booklet 0. Only the base
            ' and observed points matched later in dattemp.tmp are moved to the new booklet.
            IndexLibrettoAttivo = 0
            ' Fields in the points file are separated by the character with code 1.
            Dim sepCampo As String = ChrW(1)
            myStreamReader = New StreamReader(dbPregeoPuntiFileTemp, System.Text.Encoding.Default)
            Dim tipoLib As Short
            Dim nomeLibrettoRelativo As String = ""
            Dim NumCampiImportati As Short

            Try
                ' The four layers are looked up by name before any row is read, and the booklet
                ' and fiducial layers get colour indices 5 and 3 on each run.
                Dim IdLayerPuntiLibretto As Short = LayerByName("Punti libretto Pregeo", True)
                theLayers.LayerByIndex(IdLayerPuntiLibretto).colore = 5
                Dim IdLayerPuntiFiduciali As Short = LayerByName("Punti Fiduciali", True)
                theLayers.LayerByIndex(IdLayerPuntiFiduciali).colore = 3
                Dim IdLayerRasterEdm As Short = LayerByName("Raster EDM", True)
                Dim IdLayerPuntoBase As Short = LayerByName("Punto Base", True)

                ' A single-field row is a section header. A multi-field row belongs to the current
                ' section: 'dm' arms it, 'eob' closes it (tipoLib 0), and any other row is data.
                ' Rows after 'eob' are ignored until the next header. Example: [raster], dm, two
                ' image rows, eob.
                Do While Not myStreamReader.EndOfStream
                    stlin = myStreamReader.ReadLine
                    ' estrai fills StrEstr and returns the field count. A count of 0 matches
                    ' neither branch, so that row is skipped.
                    NumCampiImportati = estrai(sepCampo, stlin)
                    If NumCampiImportati = 1 Then
                        Select Case StrEstr(0)
                            ' Each header sets the section kind (1 points, 4 rasters, 100 base)
                            ' and clears the 'dm' flag and the row count. Each section therefore
                            ' needs its own 'dm' row before its data is taken.
                            Case "[punti]"
                                tipoLib = 1
                                IdCampoInizio = 0
                                NumCampi = 0
                            Case "[raster]"
                                tipoLib = 4
                                IdCampoInizio = 0
                                NumCampi = 0
                            Case "[base]"
                                tipoLib = 100
                                IdCampoInizio = 0
                                NumCampi = 0
                        End Select

                    ElseIf NumCampiImportati > 1 Then
                        Dim pb As CubeDoc.CubePuntoTopo
                        Dim er As RasterImage
                        Select Case tipoLib
                            Case 1
                                ' Point rows: 0 name, 1-3 X Y Z, 4-6 sqmX sqmY sqmZ, 7
                                ' description, 8 symbol number. The count is re-read at 'dm', so
                                ' ContaPuntiLib is the index the next added point gets.
                                If StrEstr(0) = "dm" Then
                                    NumeroPuntiTotali = thePuntiTopo.GetCount()
                                    ContaPuntiLib = NumeroPuntiTotali + 1
                                    IdCampoInizio = 1
                                ElseIf StrEstr(0) = "eob" Then
                                    tipoLib = 0
                                ElseIf IdCampoInizio = 1 Then
                                    ' If PuntoEsistente reports the upper-cased name in booklet 0,
                                    ' the row is skipped and no point is created. Repeating a name
                                    ' therefore adds it once.
                                    If Not PuntoEsistente(StrEstr(0).ToUpper, LibrettiMisure(IndexLibrettoAttivo).idLibretto, 0) Then
                                        NumCampi += 1
                                        pb = thePuntiTopo.AddNewPoint
                                        ' A name another booklet already holds gets a duplicate
                                        ' number (S1 becomes S1(2)); the common-points table then
                                        ' merges or renames the point.
                                        pb.Nome = thePuntiTopo.FindUniqueDuplicateName(StrEstr(0).ToUpper)
                                        pb.Tipo = 3
                                        ' Each coordinate is set by building a new co3d that keeps
                                        ' the other two from the current Pos. Commas become dots
                                        ' because Val reads only a dot as the decimal separator:
                                        ' "12,34" gives 12.34, while left as is it would give 12.
                                        pb.Pos = New CubeDoc.Types.co3d(Val(StrEstr(1).Replace(",", ".")), pb.Pos.y, pb.Pos.z)
                                        pb.Pos = New CubeDoc.Types.co3d(pb.Pos.x, Val(StrEstr(2).Replace(",", ".")), pb.Pos.z)
                                        pb.Pos = New CubeDoc.Types.co3d(pb.Pos.x, pb.Pos.y, Val(StrEstr(3).Replace(",", ".")))
                                        pb.DimSimb = 2
                                        pb.HFont = 4
                                        pb.Etichetta = "[nome]"
                                        pb.NomeFont = "Arial"
                                        pb.Descrizione = StrEstr(7)
                                        pb.Code = "PRG"
                                        pb.OffsetX = 1.1
                                        pb.OffsetY = 4 / 6
                                        pb.ColoreTxt = 7
                                        pb.ColoreSimb = 1
                                        ' Val gives 0 for an empty or non-numeric symbol field.
                                        pb.Simbolo = Val(StrEstr(8))
                                        ' Points whose assigned name starts with PF go on the
                                        ' 'Punti Fiduciali' layer; all others go on the booklet
                                        ' layer.
                                        If pb.Nome.StartsWith("PF") Then
                                            pb.Layer = IdLayerPuntiFiduciali
                                        Else
                                            pb.Layer = IdLayerPuntiLibretto
                                        End If
                                        pb.sqmX = Val(StrEstr(4).Replace(",", "."))
                                        pb.sqmY = Val(StrEstr(5).Replace(",", "."))
                                        pb.sqmZ = Val(StrEstr(6).Replace(",", "."))
                                        pb.Risorsa = ""
                                        pb.idLibretto = LibrettiMisure(IndexLibrettoAttivo).idLibretto
                                    End If
                                End If
                            Case 4


                                ' Raster rows: 0 tag, 1 image path, 2-3 scale X/Y, 4-5 origin X/Y.
                                ' NumeroPuntiTotali is reused here for the raster count.
                                If StrEstr(0) = "dm" Then
                                    NumeroPuntiTotali = theRasterEdm.GetCount
                                    IdCampoInizio = 1
                                ElseIf StrEstr(0) = "eob" Then
                                    tipoLib = 0
                                ElseIf IdCampoInizio = 1 Then
                                    ' A row naming a file that does not exist is skipped without
                                    ' being counted and without creating a raster.
                                    If Not File.Exists(StrEstr(1)) Then
                                        Continue Do
                                    End If

                                    NumCampi += 1
                                    ' The copy is named by the path length followed by the file
                                    ' name: C:\img\a.tif (12 characters) becomes 12a.tif in the
                                    ' temp folder. Same-named images whose paths differ in length
                                    ' therefore get separate copies.
                                    Dim imgTempDir As String = IO.Path.Combine(ThpTempDir, StrEstr(1).Length.ToString.Trim & IO.Path.GetFileName(StrEstr(1)))

                                    ' An earlier copy with the same name is overwritten.
                                    File.Copy(StrEstr(1), imgTempDir, True)


                                    er = theRasterEdm.AddNewEntRaster
                                    er.FileRaster = StrEstr(1)
                                    er.FattScalaX = Val(StrEstr(2).Replace(",", "."))
                                    er.FattScalaY = Val(StrEstr(3).Replace(",", "."))
                                    er.Origine.x = Val(StrEstr(4).Replace(",", "."))
                                    er.Origine.y = Val(StrEstr(5).Replace(",", "."))
                                    er.Layer = IdLayerRasterEdm
                                    Try
                                        ' The bitmap is loaded from the temp copy, while
                                        ' FileRaster keeps the original path. If loading fails, a
                                        ' warning names the file and NumCampi is decremented
                                        ' again.
                                        er.Bmp = New Bitmap(imgTempDir, True)
                                        ' The origin Y is lowered by the image height in drawing
                                        ' units: 1000 pixels at FattScalaY 0.5 move it down by
                                        ' 500.
                                        er.Origine.y = er.Origine.y - er.Bmp.Height * er.FattScalaY
                                    Catch ex As Exception
                                        MessageBox.Show(MsgLoader.GetMsg(2361) & vbCrLf & StrEstr(1), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                        NumCampi -= 1
                                    End Try
                                End If
                            Case 100
                                ' [base] rows: field 1 is the booklet title, field 2 the job
                                ' index. Unlike the other sections, any row other than 'dm' or
                                ' 'eob' is handled whether or not 'dm' was seen.
                                If StrEstr(0) = "dm" Then
                                    IdCampoInizio = 1
                                ElseIf StrEstr(0) = "eob" Then
                                    tipoLib = 0
                                Else
                                    nomeLibrettoRelativo = StrEstr(1)
                                    ' Booklets from index 1 upward are compared with the title,
                                    ' ignoring case; booklet 0 is never matched. At the first
                                    ' match, No closes the reader, sets Annulla and ends the
                                    ' import. Yes removes that job through CancellaLavoro, and
                                    ' reading goes on.
                                    For i = 1 To LibrettiMisure.GetUpperBound(0)
                                        If String.Compare(LibrettiMisure(i).Titolo, StrEstr(1), True) = 0 Then
                                            If MessageBox.Show(MsgLoader.GetMsg(1579) & " - " & MsgLoader.GetMsg(40273) & " " & LibrettiMisure(i).Titolo & "?", MsgLoader.GetMsg(458), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
                                                myStreamReader.Close()
                                                myStreamReader.Dispose()
                                                Annulla = True
                                                Exit Sub
                                            Else
                                                Dim dl As New InOutData
                                                dl.CancellaLavoro(i, True)
                                            End If
                                            Exit For
                                        End If
                                    Next

                                    ' Val of a missing or non-numeric field gives 0. A value of -1
                                    ' hides the base-point layer during the booklet pass.
                                    IdLavoroIndex = Val(StrEstr(2))

                                End If
                        End Select
                    End If
                Loop
                ' The booklet pass runs only if the point count now exceeds ContaPuntiLib and
                ' dattemp.tmp exists. With 10 points before, ContaPuntiLib is 11, and adding 5
                ' gives 15 > 11.
                Dim pContaPuntiTot = thePuntiTopo.GetCount()
                If pContaPuntiTot > ContaPuntiLib AndAlso IO.File.Exists(ThpTempDir & "\dattemp.tmp") Then
                    Dim UpBDaTemp As Integer = 0
                    Try
                        UpBDaTemp = LibrettiMisure.GetUpperBound(0)
                    Catch ex As Exception
                        UpBDaTemp = 0
                    End Try

                    ' Upper bound before the new booklet is appended. A value above 0 means
                    ' earlier booklets exist, and then each base and observed name is passed to
                    ' CambiaNomePuntoEsistente.
                    Dim UpBLibrettoSelezionato As Integer = UpBDaTemp

                    Dim myStreamReaderDat As IO.StreamReader
                    ' dattemp.tmp rows are separated by '|', and field 0 is the record type: 1
                    ' station with its base, 2 observed point, 6 station times. Any other type is
                    ' ignored.
                    myStreamReaderDat = New StreamReader(ThpTempDir & "\dattemp.tmp", System.Text.Encoding.Default)
                    Dim IdStazAct As Integer = 0
                    Dim idpuntoasta As String = ""
                    ' ContaSchede counts OPE cards. Only the first card appends a booklet, so
                    ' every station in the file goes into that one booklet.
                    Dim ContaSchede As Integer = 0
                    Dim bl As New InOutData
                    ' IdPtsct numbers the entries of the current station and restarts at 0 on each
                    ' type-1 row. PuntoRec is the drawing index of the matched point, or 0 when no
                    ' point matched.
                    Dim IdPtsct As Integer
                    Dim PuntoRec As Integer
                    Dim ceNumerico As Short

                    Do While Not myStreamReaderDat.EndOfStream
                        stlin = myStreamReaderDat.ReadLine
                        ceNumerico = estrai("|", stlin)
                        If ceNumerico > 0 Then
                            Select Case Val(StrEstr(0))
                                Case 1
                                    'NUOVO LIBRETTO
                                    ceNumerico = estrai(",", StrEstr(2))

                                    ' Field 2 has just been split on commas only to classify the
                                    ' card.
                                    If ceNumerico > 2 Then
                                        IsSchedaOPE = True
                                        IsSchedaOPC = False
                                    Else
                                        IsSchedaOPC = True
                                        IsSchedaOPE = False
                                    End If

                                    ' The comma split replaced StrEstr, so the row is split again
                                    ' on '|' before its fields are read.
                                    ceNumerico = estrai("|", stlin)
                                    If IsSchedaOPE Then
                                        'First only (scheda=1)
                                        ContaSchede += 1

                                        ' The booklet is appended at upper bound + 1. It gets the
                                        ' title from [base], its own index as idLibretto, and
                                        ' neutral transform values (scale 1, no rotation or
                                        ' translation). ContaPuntiComuni is reset here and checked
                                        ' after the file is read.
                                        If ContaSchede = 1 Then
                                            UpBDaTemp += 1
                                            ReDim Preserve LibrettiMisure(UpBDaTemp)
                                            AttualeTotLib = UpBDaTemp
                                            ContaPuntiComuni = 0
                                            LibrettiMisure(UpBDaTemp).Titolo = nomeLibrettoRelativo
                                            LibrettiMisure(UpBDaTemp).idLibretto = UpBDaTemp
                                            LibrettiMisure(UpBDaTemp).Elaborato = False
                                            LibrettiMisure(UpBDaTemp).TipoTrasfGPS = 2
                                            LibrettiMisure(UpBDaTemp).FusoUTM = 0
                                            LibrettiMisure(UpBDaTemp).Param1 = 0
                                            LibrettiMisure(UpBDaTemp).Param2 = 0
                                            LibrettiMisure(UpBDaTemp).Param3 = 0
                                            LibrettiMisure(UpBDaTemp).Param4 = 0
                                            LibrettiMisure(UpBDaTemp).Param5 = 0
                                            LibrettiMisure(UpBDaTemp).Param6 = 0
                                            LibrettiMisure(UpBDaTemp).Param7 = 0
                                            LibrettiMisure(UpBDaTemp).TipoAltiGPS = 0
                                            LibrettiMisure(UpBDaTemp).OndulMedia = 0
                                            LibrettiMisure(UpBDaTemp).FattScala = 1
                                            LibrettiMisure(UpBDaTemp).Rotazione = 0
                                            LibrettiMisure(UpBDaTemp).Traslazione.x = 0
                                            LibrettiMisure(UpBDaTemp).Traslazione.y = 0
                                            LibrettiMisure(UpBDaTemp).Traslazione.z = 0
                                            LibrettiMisure(UpBDaTemp).FileGrid = ""
                                            LibrettiMisure(UpBDaTemp).idLibPregeo = 0
                                            LibrettiMisure(UpBDaTemp).DirImmagini = ""
                                            LibrettiMisure(UpBDaTemp).Annotazioni = ""
                                        End If

                                        IdStazAct += 1
                                        ' Each OPE card adds one station slot. Slot 0 is never
                                        ' filled by this loop, because IdStazAct is incremented
                                        ' before use.
                                        ReDim Preserve LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct)
                                        LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).gpsAntennaModel = ""
                                        LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).gpsCenterPhaseZ = 0
                                        LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).gpsAntennaD = 0

                                        'Tentativo di estrazione di un punto base dal lavoro corrente
                                        'Per ogni nuovo libretto caricato, perchè ogni libretto contiene solo relativo punto base
                                        If UpBLibrettoSelezionato > 0 Then
                                            InOutData.CambiaNomePuntoEsistente(StrEstr(1))
                                        End If
                                        'Scrittura del nome PuntoBase
                                        LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).gpsBase = StrEstr(1)
                                        ' Station fields: 1 base name, 2 comma-separated base
                                        ' X,Y,Z, 3 the value kept in LatLibretto.
                                        PuntoRec = 0
                                        ' The first point with this name among those added by this
                                        ' import becomes the base point, its duplicate number left
                                        ' out (S1(2) counts as S1).
                                        For ci = ContaPuntiLib To pContaPuntiTot
                                            Dim pibase As CubeDoc.CubePuntoTopo = thePuntiTopo.PointByIndex(ci)
                                            If New PointStdName(pibase.Nome).ResetDuplicateNumber().ToString() = StrEstr(1) Then
                                                pibase.idLibretto = UpBDaTemp
                                                pibase.Layer = IdLayerPuntoBase
                                                ' An IdLavoroIndex of -1 hides the whole base-point
                                                ' layer. The extent update below then also skips
                                                ' these points.
                                                If IdLavoroIndex = -1 Then
                                                    theLayers.LayerByIndex(pibase.Layer).visibile = False
                                                End If
                                                PuntoRec = ci
                                                idpuntoasta = StrEstr(1)
                                                ' Field 3 must be read here, before the comma split
                                                ' below refills StrEstr.
                                                LatLibretto = Val(StrEstr(3))
                                                Exit For
                                            End If
                                        Next

                                        ' After this split, StrEstr(0..2) hold the base X, Y and
                                        ' Z. They are kept in Pntx/Pnty/PntZ for the observation
                                        ' rows of this station.
                                        estrai(",", StrEstr(2))

                                        Pntx = Val(StrEstr(0).Replace(",", "."))
                                        Pnty = Val(StrEstr(1).Replace(",", "."))
                                        PntZ = Val(StrEstr(2).Replace(",", "."))
                                        LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).gpsBCoord.x = Pntx
                                        LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).gpsBCoord.y = Pnty
                                        LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).gpsBCoord.z = PntZ
                                        LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).gpsBCoord_s.x = 0
                                        LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).gpsBCoord_s.y = 0
                                        LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).gpsBCoord_s.z = 0
                                        LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).gpsCorrType = ""
                                        LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).gpsStrumento = "Pregeo"
                                        LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).gpsSNStrumento = ""
                                        LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).gpsModem = ""
                                        LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).gpsRTCM = ""
                                        LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).gpsMountPoint = ""
                                        LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).gpsDataInizio = ""
                                        LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).gpsOraInizio = ""
                                        ' Without a matched base point, the station keeps its base
                                        ' name and coordinates but gets no entry.
                                        IdPtsct = 0
                                        If PuntoRec > 0 Then
                                            Dim pibase As CubeDoc.CubePuntoTopo = thePuntiTopo.PointByIndex(PuntoRec)
                                            IdPtsct += 1
                                            ' RedimPreservePunti is called before any per-entry
                                            ' array of the station is written at index IdPtsct.
                                            bl.RedimPreservePunti(UpBDaTemp, IdStazAct, IdPtsct)

                                            ' Geocentric to geographic on the WGS ellipsoid.
                                            ' Latitude and longitude are then multiplied by 180/π
                                            ' (57.29577951308232), so radians are stored as
                                            ' degrees.
                                            Da_Geocentriche_a_Geografiche(Pntx, Pnty, PntZ, xn, yn, zn, eWGS, AsseMinoreWGS, AsseMaggioreWGS)
                                            xn = xn * 57.29577951308232
                                            yn = yn * 57.29577951308232

                                            LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).gpsNomiP(IdPtsct) = idpuntoasta
                                            LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).gpsPointType(IdPtsct) = 0
                                            LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).gpsCodeP(IdPtsct) = ""
                                            LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).gpsCoordg(IdPtsct).Lat = xn
                                            LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).gpsCoordg(IdPtsct).Lon = yn
                                            LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).gpsCoordg(IdPtsct).Alt = zn
                                            LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).gpsCoord(IdPtsct).x = pibase.Pos.x
                                            LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).gpsCoord(IdPtsct).y = pibase.Pos.y
                                            LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).gpsCoord(IdPtsct).z = pibase.Pos.z

                                            ' The drawing extent grows only for base points on a
                                            ' visible layer. FattoMinMax false means the first
                                            ' point seeds all four bounds.
                                            If theLayers.LayerByIndex(pibase.Layer).visibile Then

                                                If Not FattoMinMax Then
                                                    MinX = pibase.Pos.x
                                                    MinY = pibase.Pos.y
                                                    MaxX = pibase.Pos.x
                                                    MaxY = pibase.Pos.y
                                                    FattoMinMax = True
                                                Else
                                                    If pibase.Pos.x < MinX Then MinX = pibase.Pos.x
                                                    If pibase.Pos.y < MinY Then MinY = pibase.Pos.y
                                                    If pibase.Pos.x > MaxX Then MaxX = pibase.Pos.x
                                                    If pibase.Pos.y > MaxY Then MaxY = pibase.Pos.y
                                                End If
                                            End If
                                            LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).gpsPdop(IdPtsct) = 0
                                            LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).gpsHdop(IdPtsct) = 0
                                            LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).gpsVdop(IdPtsct) = 0
                                            LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).gpsTdop(IdPtsct) = 0
                                            LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).gpsGdop(IdPtsct) = 0

                                            LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).GpsErr(IdPtsct).x = pibase.sqmX
                                            LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).GpsErr(IdPtsct).y = pibase.sqmY
                                            LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).GpsErr(IdPtsct).z = pibase.sqmZ

                                            LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).gpsStatus(IdPtsct) = "Fixed"
                                            ' The base entry stores LatLibretto as antenna height,
                                            ' a text of six zeros as matrix, and status Fixed.
                                            LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).gpsHantenna(IdPtsct) = LatLibretto
                                            LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).gpsMat(IdPtsct) = "0.0000,0.0000,0.0000,0.0000,0.0000,0.0000"
                                            LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).gpsEpoche(IdPtsct) = 0
                                            LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).gpsLocalTime(IdPtsct) = ""
                                            LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).gpsSat(IdPtsct) = 0
                                            LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).gpsHantennaMode(IdPtsct) = 0
                                            LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).gpsStartWeek(IdPtsct) = 0
                                            LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).gpsStartSeconds(IdPtsct) = 0
                                            LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).gpsEndWeek(IdPtsct) = 0
                                            LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).gpsEndSeconds(IdPtsct) = 0
                                            LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).gpsCoord_s(IdPtsct).y = 0
                                            LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).gpsCoord_s(IdPtsct).x = 0
                                            LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).gpsCoord_s(IdPtsct).z = 0
                                            LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).gpsColoreSimb(IdPtsct) = 1
                                            LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).gpsColoreTxt(IdPtsct) = 7
                                            LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).gpsDimSimb(IdPtsct) = 2
                                            LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).gpsRotSimb(IdPtsct) = 0
                                            LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).gpsHFont(IdPtsct) = 4
                                            LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).gpsNomeFont(IdPtsct) = "Arial"
                                            LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).gpsOffset(IdPtsct).x = 1.1
                                            LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).gpsOffset(IdPtsct).y = 4 / 6
                                            LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).gpsSimbolo(IdPtsct) = pibase.Simbolo
                                            LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).gpsLayer(IdPtsct) = pibase.Layer
                                            LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).gpsIdLib(IdPtsct) = UpBDaTemp
                                            LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).gpsAttivo(IdPtsct) = 0
                                            ' GpsValido holds the point's drawing index, linking
                                            ' the entry back to the point. The point in turn gets
                                            ' the booklet, station and entry numbers.
                                            LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).GpsValido(IdPtsct) = PuntoRec
                                            LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).gpsScheda(IdPtsct) = 0
                                            LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).gpsPhoto(IdPtsct) = 0

                                            'Collegamento idLibretto al punto aggiuntivo del libretto relativo
                                            pibase.idLibretto = UpBDaTemp
                                            pibase.idStaz = IdStazAct
                                            pibase.idPoint = IdPtsct


                                        End If
                                    End If

                                ' Observed rows: field 1 name, 2 comma-separated deltas from the
                                ' base, 3 matrix text, 4 text split on '=', 5 antenna height, 6
                                ' code. Rows are skipped until an OPE card has been read, and
                                ' while the latest card is OPC.
                                Case 2
                                    'PUNTI PUNTO RILEVATO
                                    PuntoRec = 0
                                    If IsSchedaOPE Then
                                        ' Same matching as for the base: the first new point whose
                                        ' name, with its duplicate number dropped, equals field 1.
                                        For ci = ContaPuntiLib To pContaPuntiTot
                                            Dim pibase As CubeDoc.CubePuntoTopo = thePuntiTopo.PointByIndex(ci)
                                            If New PointStdName(pibase.Nome).ResetDuplicateNumber().ToString() = StrEstr(1) Then
                                                pibase.idLibretto = UpBDaTemp
                                                PuntoRec = ci
                                                Exit For
                                            End If
                                        Next

                                        ' An observation with no matching point is dropped and
                                        ' takes no IdPtsct number.
                                        If PuntoRec > 0 Then
                                            Dim pibase As CubeDoc.CubePuntoTopo = thePuntiTopo.PointByIndex(PuntoRec)
                                            'PUNTI RILEVATI

                                            IdPtsct += 1
                                            bl.RedimPreservePunti(UpBDaTemp, IdStazAct, IdPtsct)

                                            If UpBLibrettoSelezionato > 0 Then
                                                InOutData.CambiaNomePuntoEsistente(StrEstr(1))
                                            End If
                                            'Scrittura del nome PuntoRilevato
                                            LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).gpsNomiP(IdPtsct) = StrEstr(1)
                                            LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).gpsPointType(IdPtsct) = 0
                                            LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).gpsCodeP(IdPtsct) = StrEstr(6)
                                            LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).gpsCoord(IdPtsct).x = pibase.Pos.x
                                            LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).gpsCoord(IdPtsct).y = pibase.Pos.y
                                            LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).gpsCoord(IdPtsct).z = pibase.Pos.z

                                            ' Observed points widen the extent whatever their
                                            ' layer's visibility, and their layer is then made
                                            ' visible.
                                            If Not FattoMinMax Then
                                                MinX = pibase.Pos.x
                                                MinY = pibase.Pos.y
                                                MaxX = pibase.Pos.x
                                                MaxY = pibase.Pos.y
                                                FattoMinMax = True
                                            Else
                                                If pibase.Pos.x < MinX Then MinX = pibase.Pos.x
                                                If pibase.Pos.y < MinY Then MinY = pibase.Pos.y
                                                If pibase.Pos.x > MaxX Then MaxX = pibase.Pos.x
                                                If pibase.Pos.y > MaxY Then MaxY = pibase.Pos.y
                                            End If

                                            LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).gpsHdop(IdPtsct) = 0
                                            LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).gpsVdop(IdPtsct) = 0
                                            LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).gpsTdop(IdPtsct) = 0
                                            LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).gpsGdop(IdPtsct) = 0
                                            LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).GpsErr(IdPtsct).x = pibase.sqmX
                                            LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).GpsErr(IdPtsct).y = pibase.sqmY
                                            LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).GpsErr(IdPtsct).z = pibase.sqmZ
                                            LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).gpsStatus(IdPtsct) = "Fixed"
                                            LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).gpsHantenna(IdPtsct) = Val(StrEstr(5))
                                            LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).gpsMat(IdPtsct) = StrEstr(3)
                                            LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).gpsEpoche(IdPtsct) = 0
                                            LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).gpsLocalTime(IdPtsct) = ""
                                            LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).gpsSat(IdPtsct) = 0
                                            LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).gpsHantennaMode(IdPtsct) = 0
                                            LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).gpsStartWeek(IdPtsct) = 0
                                            LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).gpsStartSeconds(IdPtsct) = 0
                                            LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).gpsEndWeek(IdPtsct) = 0
                                            LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).gpsEndSeconds(IdPtsct) = 0
                                            LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).gpsCoord_s(IdPtsct).y = 0
                                            LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).gpsCoord_s(IdPtsct).x = 0
                                            LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).gpsCoord_s(IdPtsct).z = 0
                                            LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).gpsColoreSimb(IdPtsct) = 1
                                            LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).gpsColoreTxt(IdPtsct) = 7
                                            LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).gpsDimSimb(IdPtsct) = 2
                                            LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).gpsRotSimb(IdPtsct) = 0
                                            LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).gpsHFont(IdPtsct) = 4
                                            LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).gpsNomeFont(IdPtsct) = "Arial"
                                            LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).gpsOffset(IdPtsct).x = 1.1
                                            LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).gpsOffset(IdPtsct).y = 4 / 6
                                            LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).gpsSimbolo(IdPtsct) = pibase.Simbolo
                                            LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).gpsLayer(IdPtsct) = pibase.Layer

                                            theLayers.LayerByIndex(pibase.Layer).visibile = True

                                            LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).gpsIdLib(IdPtsct) = UpBDaTemp
                                            LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).gpsAttivo(IdPtsct) = 0
                                            LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).GpsValido(IdPtsct) = PuntoRec
                                            LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).gpsScheda(IdPtsct) = 0
                                            LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).gpsPhoto(IdPtsct) = 0
                                            ' Field 4 is saved before the comma split overwrites
                                            ' StrEstr; it is split on '=' at the end.
                                            Dim ddtemp As String = StrEstr(4)
                                            estrai(",", StrEstr(2))

                                            ' The absolute geocentric position is base + delta.
                                            ' With base X 4500000 and a delta of "12,5", the X
                                            ' passed is 4500012.5.
                                            Da_Geocentriche_a_Geografiche(Pntx + Val(StrEstr(0).Replace(",", ".")), Pnty + Val(StrEstr(1).Replace(",", ".")), PntZ + Val(StrEstr(2).Replace(",", ".")), xn, yn, zn, eWGS, AsseMinoreWGS, AsseMaggioreWGS)
                                            xn = xn * 57.29577951308232
                                            yn = yn * 57.29577951308232

                                            LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).gpsCoordg(IdPtsct).Lat = xn
                                            LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).gpsCoordg(IdPtsct).Lon = yn
                                            LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).gpsCoordg(IdPtsct).Alt = zn


                                            estrai("=", ddtemp)
                                            ' gpsPdop is Val of the second '='-separated part of
                                            ' field 4.
                                            LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).gpsPdop(IdPtsct) = Val(StrEstr(1))

                                            'Collegamento idLibretto al punto aggiuntivo del libretto relativo
                                            pibase.idLibretto = UpBDaTemp
                                            pibase.idStaz = IdStazAct
                                            pibase.idPoint = IdPtsct
                                        End If
                                    End If

                                ' Station time rows: with at least four fields (count - 1 > 2),
                                ' fields 2 and 3 set the start date and time of the current
                                ' station. ceNumerico here is the '|' field count from the top of
                                ' the loop.
                                Case 6
                                    'STAZIONE POTATI TEMPORALI
                                    'aggiornamento solo data e ora di inizio
                                    If ceNumerico - 1 > 2 Then
                                        LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).gpsDataInizio = StrEstr(2)
                                        LibrettiMisure(UpBDaTemp).PuntiGPS(IdStazAct).gpsOraInizio = StrEstr(3)
                                    End If

                            End Select

                        End If

                    Loop
                    ' The data reader is closed before the common-points dialog opens.
                    myStreamReaderDat.Close()
                    myStreamReaderDat.Dispose()

                    ' The common-points dialog opens only for OPE data with a nonzero
                    ' ContaPuntiComuni. If it sets Annulla, the import ends after removing every
                    ' point from index ContaPuntiLib on.
                    If IsSchedaOPE AndAlso ContaPuntiComuni > 0 Then
                        'Creo tabella con punti comuni
                        frm_TabellaPuntiComuni.ShowDialog()
                        If Annulla Then
                            ' The table has dropped the book: its points go too.
                            thePuntiTopo.DeleteAllPointsAfterIndex(ContaPuntiLib - 1)
                            Exit Sub
                        End If
                    End If
                End If

                'Attribuzione Fattore di scala
                FattoreScalaPixel()


            Catch ex As Exception
                ' Any exception while reading shows its message, closes the points reader and ends
                ' the import. The DAT import and the redraw are not run.
                MessageBox.Show(ex.Message & vbCrLf & "Errore inaspettato nell'importazione", "Attenzione", MessageBoxButtons.OK, MessageBoxIcon.Error)
                myStreamReader.Close()
                myStreamReader.Dispose()
                Exit Sub
            End Try

            ' Normal path: the points reader is closed before the DAT import begins.
            myStreamReader.Close()
            myStreamReader.Dispose()

            'chiusura lettura file

            'importazione nuovi punti
            LibrettiMisure(IndexLibrettoAttivo).Elaborato = True
            ' Booklet 0 is marked Elaborato. ImportaPregeoDAT then reads the data file; sTemp,
            ' sEstrattoTemp and ximp are the values checked after the call.
            Dim so As New InOutData
            Dim sEstrattoTemp As String = ""
            Dim sAuxTemp As String = ""
            Dim sTemp As String = ""
            Dim sestrattodatfile As String = ""
            Dim ximp As Boolean = False
            Dim zimp As Boolean = False
            Dim eimp As Boolean = False
            so.ImportaPregeoDAT(dbPregeoFileTemp, sTemp, sEstrattoTemp, ximp, sAuxTemp, zimp, sestrattodatfile, eimp)
            ' Without a ready file in sTemp, ImportaContorniTHR, the extract prompt and
            ' ElaboraTuttiContorni are all skipped.
            If FileReady(sTemp) Then
                so.ImportaContorniTHR(sTemp)
                ' If the extract file is ready and ximp is set, the user may import it into
                ' booklet 0 through ImportaFileEMP. Otherwise ElaboraTuttiContorni runs; a
                ' declined extract runs neither.
                If FileReady(sEstrattoTemp) And ximp Then
                    If MessageBox.Show("E' stato individuato un estratto di mappa, importarlo nel lavoro?", "Estratto digitale", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                        ImportaFileEMP(sEstrattoTemp, "", False, LibrettiMisure(IndexLibrettoAttivo).idLibretto, True)
                    End If
                Else
                    ElaboraTuttiContorni()
                End If
            End If

            so = Nothing
            ' Project data, graphics and the layer list are refreshed in that order, so the list
            ' shows any layers created above.
            AggiornaAutoGestioneProgetto()

            RigeneraGrafica(False)
            PopolaListaLayer()
        End If
    End Sub

End Class

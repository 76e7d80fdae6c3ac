' Loads digital elevation models into the shared ThpDEM array from three sources: ASCII grids with
' an NCOLS/NROWS header, comma-separated XYZ point lists, and a binary TDE file that SalvaDEMbin
' writes and CaricaDEM reads back. Each importer appends a ThpDEM slot and fills quotaM indexed
' from 1 as (column, row), with row 1 at the lowest Y. It then sets the slot's active layer, name
' and limits. SalvaDEMbin and CaricaDEM must agree on field order and widths, because the binary
' file carries no tags. The other helpers write raster images as KML ground overlays, search GPS
' survey books and collect topographic points that share a name; they report failure by returning
' False or by swallowing exceptions.
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports System.Text
Imports System.IO
Imports var_global
Imports ICSharpCode

Partial Public Class InOutData

    ''' <summary>
    ''' Writes one KML GroundOverlay for each raster on a visible layer numbered above zero, using
    ''' rasters 1 through GetCount. Rasters whose first corner cannot be converted by fGPS are
    ''' skipped silently.
    ''' </summary>
    Private Sub InsertRasterKML(ByVal Writer As System.IO.StreamWriter, ByVal idxLib As Short, ByVal SiETRF2000 As Boolean, ByVal fGPS As CalcGPS)
        Dim Doc As CubeDoc.CubeDocument = var_global.getActiveDocument
        Dim cL As CubeDoc.CubeLayers = Doc.GetLayers()
        Dim cER As CubeDoc.CubeEntRaster = Doc.GetEntRaster()
        Dim iI As Integer
        For iI = 1 To cER.GetCount()
            Dim RR As CubeDoc.Types.RasterImage = cER.EntRasterByIndex(iI)
            If RR.Layer > 0 Then
                If cL.LayerByIndex(CInt(RR.Layer)).visibile Then
                    Dim Nl As Double
                    Dim Nw As Double
                    Dim Nh As Double
                    ' Converts the top-left corner: the origin is the raster's lower-left point,
                    ' so the image height times the Y scale factor is added to Y. North and west
                    ' come from this call.
                    If fGPS.FromCADToWGS84(RR.Origine.x, RR.Origine.y + RR.Bmp.Height * RR.FattScalaY, 0.0#, idxLib, True, Nl, Nw, SiETRF2000, True, Nh) Then
                        Writer.WriteLine("<GroundOverlay>")
                        Writer.WriteLine("<name>Immagine raster" + iI.ToString().Trim() + "</name>")
                        ' KML colours are aabbggrr hex, so the first pair sets the overlay's
                        ' alpha.
                        Writer.WriteLine("<color>82ffffff</color>")
                        Writer.WriteLine("<drawOrder>1</drawOrder>")
                        Writer.WriteLine("<Icon>")
                        Writer.WriteLine("<href>" + RR.FileRaster + "</href>")
                        Writer.WriteLine("<viewBoundScale>0.75</viewBoundScale>")
                        Writer.WriteLine("</Icon>")
                        Writer.WriteLine("<altitudeMode>clampToGround</altitudeMode>")
                        Writer.WriteLine("<LatLonBox>")
                        ' FromCADToWGS84 returns latitude and longitude in radians, so they are
                        ' turned into degrees here. Str always writes a period as the decimal
                        ' separator, whatever the locale.
                        Writer.WriteLine("    <north>" + Trim(Str(Nl * 180.0# / Math.PI)) + "</north>")
                        Writer.WriteLine("    <west>" + Trim(Str(Nw * 180.0# / Math.PI)) + "</west>")
                        ' Converts the bottom-right corner, origin X plus width times the X scale
                        ' factor, for the south and east edges. Its return value is not checked,
                        ' so Nl and Nw keep their previous values if it fails.
                        fGPS.FromCADToWGS84(RR.Origine.x + RR.Bmp.Width * RR.FattScalaX, RR.Origine.y, 0.0#, idxLib, False, Nl, Nw, SiETRF2000, True, Nh)
                        Writer.WriteLine("    <south>" + Trim(Str(Nl * 180.0# / Math.PI)) + "</south>")
                        Writer.WriteLine("    <east>" + Trim(Str(Nw * 180.0# / Math.PI)) + "</east>")
                        Writer.WriteLine("    <rotation>0</rotation>")
                        Writer.WriteLine("  </LatLonBox>")
                        Writer.WriteLine(" </GroundOverlay>")

                    End If
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Maps 1, 2 and 3 to the KML altitude modes clampToGround, absolute and relativeToGround. Any
    ''' other value, 0 included, gives clampToGround.
    ''' </summary>
    Private Function AltitudeMode(ByVal TipoAlti As Short) As String
        Select Case TipoAlti
            Case 1
                AltitudeMode = "<altitudeMode>clampToGround</altitudeMode>"
            Case 2
                AltitudeMode = "<altitudeMode>absolute</altitudeMode>"
            Case 3
                AltitudeMode = "<altitudeMode>relativeToGround</altitudeMode>"
            Case Else
                AltitudeMode = "<altitudeMode>clampToGround</altitudeMode>"
        End Select
    End Function
    ''' <summary>
    ''' Returns True when the survey book whose idLibretto equals idLib has a GPS point whose
    ''' gpsBase equals NomeP. Both loops start at index 1, so element 0 of either array is never
    ''' looked at. Any exception, including overflow of the Short counters, ends the search with
    ''' False.
    ''' </summary>
    Private Function SiBaseGPS(ByVal NomeP As String, ByVal idLib As Short) As Boolean
        Try
            Dim ii As Short
            Dim jj As Short
            For ii = 1 To LibrettiMisure.GetUpperBound(0)
                If LibrettiMisure(ii).idLibretto = idLib Then
                    For jj = 1 To LibrettiMisure(ii).PuntiGPS.GetUpperBound(0)
                        If LibrettiMisure(ii).PuntiGPS(jj).gpsBase = NomeP Then
                            SiBaseGPS = True
                            Return True
                        End If
                    Next
                End If
            Next
        Catch ex As Exception
        End Try
        Return False
    End Function
    ''' <summary>
    ''' Runs the same search as SiBaseGPS, matching NomeP against gpsBase in the book with
    ''' idLibretto equal to idLib. It returns False on no match or on any exception.
    ''' </summary>
    Private Function SiStazioneCele(ByVal NomeP As String, ByVal idLib As Short) As Boolean
        Try
            Dim ii As Short
            Dim jj As Short
            For ii = 1 To LibrettiMisure.GetUpperBound(0)
                If LibrettiMisure(ii).idLibretto = idLib Then
                    For jj = 1 To LibrettiMisure(ii).PuntiGPS.GetUpperBound(0)
                        If LibrettiMisure(ii).PuntiGPS(jj).gpsBase = NomeP Then
                            SiStazioneCele = True
                            Return True
                        End If
                    Next
                End If
            Next
            Return False
        Catch ex As Exception
        End Try
        Return False
    End Function
    ''' <summary>
    ''' Appends to the shared PuntiComuni array every topographic point whose name matches Nome,
    ''' ignoring case. ContaPuntiComuni holds the element count, and the array is grown by one
    ''' element per entry. Errors are swallowed, so entries appended before an exception stay.
    ''' </summary>
    Public Shared Sub CambiaNomePuntoEsistente(ByRef Nome As String)
        Dim ii As Integer
        Dim cDOC As CubeDoc.CubeDocument = getActiveDocument()
        Dim cL As CubeDoc.CubeLayers = cDOC.GetLayers
        Dim cPT As CubeDoc.CubePuntiTopo = cDOC.GetPuntiTopo()
        Try
            Dim nTrovati As Integer = 0
            For ii = 1 To cPT.GetCount()
                Dim pp As CubeDoc.CubePuntoTopo = cPT.PointByIndex(ii)
                ' Points with an empty name are skipped, so an empty Nome never matches.
                If pp.Nome = "" Then
                Else
                    If String.Compare(pp.Nome, Nome, True) = 0 Then
                        nTrovati = nTrovati + 1
                        ' The first match also adds a header entry with IdTopo 0 and no
                        ' coordinates, ahead of the point entries.
                        If nTrovati = 1 Then
                            ContaPuntiComuni = ContaPuntiComuni + 1
                            ReDim Preserve PuntiComuni(ContaPuntiComuni - 1)
                            PuntiComuni(ContaPuntiComuni - 1).IdTopo = 0
                            PuntiComuni(ContaPuntiComuni - 1).Attivo = 0
                            PuntiComuni(ContaPuntiComuni - 1).Nome = Nome
                            PuntiComuni(ContaPuntiComuni - 1).NuovoNome = Nome
                        End If
                        ' Each match adds an entry with IdTopo set to its 1-based point index and
                        ' its coordinates. For example, two matching points at indexes 4 and 9 add
                        ' three entries, with IdTopo 0, 4 and 9.
                        ContaPuntiComuni = ContaPuntiComuni + 1
                        ReDim Preserve PuntiComuni(ContaPuntiComuni - 1)
                        PuntiComuni(ContaPuntiComuni - 1).IdTopo = ii
                        PuntiComuni(ContaPuntiComuni - 1).Attivo = 0
                        PuntiComuni(ContaPuntiComuni - 1).Nome = Nome
                        PuntiComuni(ContaPuntiComuni - 1).NuovoNome = Nome
                        PuntiComuni(ContaPuntiComuni - 1).coord.x = pp.Pos.x
                        PuntiComuni(ContaPuntiComuni - 1).coord.y = pp.Pos.y
                        PuntiComuni(ContaPuntiComuni - 1).coord.z = pp.Pos.z

                    End If
                End If
            Next

        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Reads an ASCII grid into a new ThpDEM slot and returns its index in idN. The slot is added
    ''' before any reading, and the mismatch path removes it again.
    ''' </summary>
    Public Sub ImportaDEMascPuglia(ByVal FileDEM As String, ByVal NomeDEM As String, ByRef idN As Short)
        Dim Righe As Integer
        Dim Colonne As Integer
        Dim dmin As Double
        Dim Mx As Single = Single.MinValue
        Dim Mn As Single = Single.MaxValue
        Dim linea As String
        Dim ii As Integer
        Dim jj As Integer
        Dim Att As Boolean
        Dim cRaster As Boolean
        Dim idx As Short
        ' ThpDEM is assumed to exist already; its upper bound plus one becomes the new index.
        idx = ThpDEM.GetUpperBound(0)
        idx += 1
        ReDim Preserve ThpDEM(idx)

        'variabili
        Dim UltC As Short
        Using SR As StreamReader = New StreamReader(FileDEM, System.Text.Encoding.Default)
            While SR.EndOfStream = False

                ' righe
                For ii = 1 To 6
                    'NCOLS
                    linea = SR.ReadLine.ToUpper.Trim
                    ' Exactly six lines are read as header, whatever they contain. Each keyword is
                    ' removed, commas become periods and spaces are dropped, then Val reads the
                    ' leading number. With no NODATA_VALUE line, dmin stays 0.
                    If InStr(linea, "NCOLS") > 0 Then
                        linea = Replace(linea, "NCOLS", "")
                        linea = Replace(linea, ",", ".")
                        linea = Replace(linea, " ", "")
                        Colonne = Val(linea)
                    End If
                    'NROWS
                    If InStr(linea, "NROWS") > 0 Then
                        linea = Replace(linea, "NROWS", "")
                        linea = Replace(linea, ",", ".")
                        linea = Replace(linea, " ", "")
                        Righe = Val(linea)
                    End If
                    'CELLSIZE
                    If InStr(linea, "CELLSIZE") > 0 Then
                        linea = Replace(linea, "CELLSIZE", "")
                        linea = Replace(linea, ",", ".")
                        linea = Replace(linea, " ", "")
                        ThpDEM(idx).magliaX = Val(linea)
                        ThpDEM(idx).magliaY = Val(linea)
                    End If
                    'XLLCENTER
                    If InStr(linea, "XLLCENTER") > 0 Then
                        linea = Replace(linea, "XLLCENTER", "")
                        linea = Replace(linea, ",", ".")
                        linea = Replace(linea, " ", "")
                        ThpDEM(idx).Origine.x = Val(linea)
                        Att = True
                    End If
                    'YLLCENTER
                    If InStr(linea, "YLLCENTER") > 0 Then
                        linea = Replace(linea, "YLLCENTER", "")
                        linea = Replace(linea, ",", ".")
                        linea = Replace(linea, " ", "")
                        ThpDEM(idx).Origine.y = Val(linea)
                        Att = True
                    End If
                    'XLLCORNER
                    If InStr(linea, "XLLCORNER") > 0 Then
                        linea = Replace(linea, "XLLCORNER", "")
                        linea = Replace(linea, ",", ".")
                        linea = Replace(linea, " ", "")
                        ThpDEM(idx).Origine.x = Val(linea)
                    End If
                    'YLLCORNER
                    If InStr(linea, "YLLCORNER") > 0 Then
                        linea = Replace(linea, "YLLCORNER", "")
                        linea = Replace(linea, ",", ".")
                        linea = Replace(linea, " ", "")
                        ThpDEM(idx).Origine.y = Val(linea)
                    End If
                    'NODATA_VALUE
                    If InStr(linea, "NODATA_VALUE") > 0 Then
                        linea = Replace(linea, "NODATA_VALUE", "")
                        linea = Replace(linea, ",", ".")
                        linea = Replace(linea, " ", "")
                        dmin = Val(linea)
                    End If
                Next
                ' A CENTER header gives the centre of the lower-left cell, so the origin moves back
                ' by half a cell. With XLLCENTER 1000 and CELLSIZE 10, the origin becomes 995.
                If Att Then ThpDEM(idx).Origine.x = ThpDEM(idx).Origine.x - ThpDEM(idx).magliaX / 2
                If Att Then ThpDEM(idx).Origine.y = ThpDEM(idx).Origine.y - ThpDEM(idx).magliaY / 2
                ThpDEM(idx).NColonne = Colonne
                ThpDEM(idx).NRighe = Righe
                ' Both dimensions are allocated one larger than needed; index 0 is never used.
                ReDim ThpDEM(idx).quotaM(Colonne, Righe)
                ' Grid files list the top row first, so the first data line fills row Righe and
                ' the last fills row 1, beside the lower-left origin.
                For jj = Righe To 1 Step -1
                    ' The trailing space gives estrai one more field than there are values, which
                    ' is why one is subtracted before comparing with Colonne.
                    linea = SR.ReadLine.Trim.Replace(",", ".") + " "

                    UltC = estrai(" ", linea) - 1
                    ' A row with the wrong number of values aborts the whole import. The new slot
                    ' is trimmed off so ThpDEM ends as it began.
                    If UltC <> Colonne Then
                        MessageBox.Show("File DEM corrotto o modificato", "Attenzione", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        SR.Close()
                        SR.Dispose()
                        ReDim Preserve ThpDEM(idx - 1)
                        Exit Sub
                    End If
                    For ii = 1 To UltC
                        ThpDEM(idx).quotaM(ii, jj) = Val(StrEstr(ii - 1))
                        ' NODATA cells are marked with NaN here and filled later. Mx and Mn start at
                        ' the ends of the Single range, so the first height read sets both.
                        If ThpDEM(idx).quotaM(ii, jj) <> dmin Then
                            If ThpDEM(idx).quotaM(ii, jj) > Mx Then
                                Mx = ThpDEM(idx).quotaM(ii, jj)
                            End If
                            If ThpDEM(idx).quotaM(ii, jj) < Mn Then
                                Mn = ThpDEM(idx).quotaM(ii, jj)
                            End If
                        Else
                            ThpDEM(idx).quotaM(ii, jj) = Single.NaN
                        End If
                    Next
                Next jj
                ' The While block runs only once; it holds the header and grid read as a single
                ' pass.
                Exit While
            End While
            For jj = 1 To Righe
                For ii = 1 To Colonne
                    ' Only the NODATA cells, marked with NaN, take the minimum height; genuine
                    ' zero heights stay.
                    If Single.IsNaN(ThpDEM(idx).quotaM(ii, jj)) Then
                        ThpDEM(idx).quotaM(ii, jj) = Mn
                    End If
                Next
            Next
            ' Trasp 255 and Caricato True are set here; Caricato is never set on the failure path.
            ThpDEM(idx).Layer = LayerActive
            ThpDEM(idx).Nome = NomeDEM
            ThpDEM(idx).quotaMAX = Mx
            ThpDEM(idx).quotaMIN = Mn
            ThpDEM(idx).Trasp = 255
            ThpDEM(idx).Caricato = True
            idN = idx
            SR.Close()
        End Using
    End Sub
    ''' <summary>
    ''' Writes one ThpDEM entry to a binary file. Any file already at that path is deleted first.
    ''' </summary>
    Public Sub SalvaDEMbin(ByVal iDem As Short, ByVal FileTDE As String)
        If File.Exists(FileTDE) Then
            File.Delete(FileTDE)
        End If
        Dim r As Integer
        Dim c As Integer
        ' The fields are written in this order with the widths of their declared types. CaricaDEM
        ' reads Int32, Int32, two Singles, two Doubles, two Singles and an Int16 in the same
        ' order, so a change here must be mirrored there.
        Using writer As New BinaryWriter(File.Open(FileTDE, FileMode.Create))
            writer.Write(ThpDEM(iDem).NColonne)
            writer.Write(ThpDEM(iDem).NRighe)
            writer.Write(ThpDEM(iDem).magliaX)
            writer.Write(ThpDEM(iDem).magliaY)
            writer.Write(ThpDEM(iDem).Origine.x)
            writer.Write(ThpDEM(iDem).Origine.y)
            writer.Write(ThpDEM(iDem).quotaMAX)
            writer.Write(ThpDEM(iDem).quotaMIN)
            writer.Write(ThpDEM(iDem).Trasp)
            ' Heights are written column by column, each column from row 1 up to NRighe, with no
            ' separators. A 3 × 2 grid is stored as (1,1), (1,2), (2,1), (2,2), (3,1), (3,2).
            For c = 1 To ThpDEM(iDem).NColonne
                For r = 1 To ThpDEM(iDem).NRighe
                    writer.Write(ThpDEM(iDem).quotaM(c, r))
                Next
            Next
            ' FileTDE is recorded only after every height has been written.
            ThpDEM(iDem).FileTDE = FileTDE
        End Using
    End Sub
    ''' <summary>
    ''' Fills an existing ThpDEM slot from a file written by SalvaDEMbin, reading fields in the same
    ''' order and widths.
    ''' </summary>
    Public Sub CaricaDEM(ByVal iDem As Short, ByVal FileTDE As String)
        Dim Colonne As Integer
        Dim Righe As Integer
        Dim r As Integer
        Dim c As Integer
        Using reader As BinaryReader = New BinaryReader(File.Open(FileTDE, FileMode.Open))
            ' The two dimension reads are outside the Try, so a missing or short file here raises
            ' to the caller.
            Colonne = reader.ReadInt32()
            Righe = reader.ReadInt32
            ThpDEM(iDem).NColonne = Colonne
            ThpDEM(iDem).NRighe = Righe
            ' The grid is reallocated before the rest of the header is read. After a later
            ' failure, the slot holds the new sizes with a partly filled grid.
            ReDim ThpDEM(iDem).quotaM(Colonne, Righe)
            Try
                ThpDEM(iDem).magliaX = reader.ReadSingle()
                ThpDEM(iDem).magliaY = reader.ReadSingle
                ThpDEM(iDem).Origine.x = reader.ReadDouble()
                ThpDEM(iDem).Origine.y = reader.ReadDouble
                ThpDEM(iDem).quotaMAX = reader.ReadSingle
                ThpDEM(iDem).quotaMIN = reader.ReadSingle
                ThpDEM(iDem).Trasp = reader.ReadInt16
                For c = 1 To Colonne
                    For r = 1 To Righe
                        ThpDEM(iDem).quotaM(c, r) = reader.ReadSingle
                    Next
                Next
                ThpDEM(iDem).Caricato = True
            Catch ex As Exception
                ' A read error, such as a truncated file, shows a warning and leaves Caricato
                ' unchanged.
                MessageBox.Show(ex.Message + vbCrLf + GetMsg(2446), GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Adds a ThpDEM slot, records its layer, name and file, then loads it through CaricaDEM. The
    ''' slot stays even if loading fails.
    ''' </summary>
    Public Sub ImportaTDE(ByVal FileTDE As String, ByVal NomeDEM As String)
        Dim idx As Short
        idx = ThpDEM.GetUpperBound(0)
        idx += 1
        ReDim Preserve ThpDEM(idx)
        ThpDEM(idx).Layer = LayerActive
        ThpDEM(idx).Nome = NomeDEM
        ThpDEM(idx).FileTDE = FileTDE
        CaricaDEM(idx, FileTDE)
    End Sub
    ''' <summary>
    ''' Builds a DEM from comma-separated X,Y,Z lines. It returns False and adds no ThpDEM slot
    ''' unless the points form a complete grid with equal X and Y spacing.
    ''' </summary>
    Public Function ImportaDEMXYZ(ByVal FileXYZ As String, ByVal NomeDEM As String, ByRef idN As Short) As Boolean
        Dim vstr As String
        Dim iNdato As Integer
        Dim idx As Short
        Dim ii As Integer
        Dim jj As Integer
        Dim cMax As Single
        Dim cMin As Single
        Dim quota As Single
        Dim valore As Double
        Dim valore2 As Double
        Dim xMax As Double
        Dim xMin As Double
        Dim yMax As Double
        Dim yMin As Double
        Dim Vpoint(500) As CubeDoc.Types.co3d
        Dim magliaX As Single
        Dim CX As Integer
        Dim CY As Integer
        iNdato = 0


        ' Limits start at ±9e30 so the first accepted point replaces both ends.
        cMax = -9.0E+30F
        cMin = 9.0E+30F
        xMax = -9.0E+30
        xMin = 9.0E+30
        yMax = -9.0E+30
        yMin = 9.0E+30
        Using SR As StreamReader = New StreamReader(FileXYZ, System.Text.Encoding.Default)
            Do While SR.EndOfStream = False
                vstr = SR.ReadLine
                ' Only lines that estrai reports as having at least two separated fields are used;
                ' the first three fields are read as X, Y and Z.
                If estrai(",", vstr) >= 2 Then
                    iNdato += 1
                    ' Vpoint grows in blocks of 500. iNdato counts 1 to 500 within the newest
                    ' block and resets to 1 when a block is added.
                    If iNdato = 501 Then
                        ReDim Preserve Vpoint(Vpoint.GetUpperBound(0) + 500)
                        iNdato = 1
                    End If
                    valore = Val(StrEstr(0))
                    If valore > xMax Then xMax = valore
                    If valore < xMin Then xMin = valore
                    ' The slot index is the block start plus iNdato. After the first growth the
                    ' upper bound is 1000, so iNdato 1 writes index 501. Index 0 is never used.
                    Vpoint(Vpoint.GetUpperBound(0) - 500 + iNdato).x = valore
                    valore2 = Val(StrEstr(1))
                    If valore2 > yMax Then yMax = valore2
                    If valore2 < yMin Then yMin = valore2
                    Vpoint(Vpoint.GetUpperBound(0) - 500 + iNdato).y = valore2
                    quota = CSng(Val(StrEstr(2)))

                    If quota > cMax Then cMax = quota
                    If quota < cMin Then cMin = quota
                    Vpoint(Vpoint.GetUpperBound(0) - 500 + iNdato).z = quota

                End If
            Loop
            SR.Close()
        End Using
        ' Turns the block count into a total point count. For example, 730 points end with upper
        ' bound 1000 and iNdato 230, so 1000 − 500 + 230 = 730.
        iNdato = Vpoint.GetUpperBound(0) - 500 + iNdato
        ReDim Preserve Vpoint(iNdato)
        ' The cell size is the first positive X step between consecutive points. If X never
        ' increases it stays 0, which is rejected below.
        For ii = 1 To iNdato - 1
            If Vpoint(ii).x < Vpoint(ii + 1).x Then
                magliaX = Vpoint(ii + 1).x - Vpoint(ii).x
                Exit For
            End If
        Next
        ' The first increasing Y step must equal the X cell size, otherwise the import is refused.
        ' If Y never increases between consecutive points, this check passes.
        For ii = 1 To iNdato - 1
            If Vpoint(ii).y < Vpoint(ii + 1).y Then
                If magliaX = Vpoint(ii + 1).y - Vpoint(ii).y Then Exit For
                MessageBox.Show(GetMsg(2447), GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Vpoint = Nothing
                Return False
            End If
        Next

        If magliaX <= 0 Then
            MessageBox.Show(GetMsg(2447), GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Vpoint = Nothing
            Return False
        End If
        ' The number of cells per side is the extent divided by the cell size, rounded, plus one.
        ' X from 1000 to 1090 with cell size 10 gives CX = 10.
        CX = CInt((xMax - xMin) / magliaX) + 1
        CY = CInt((yMax - yMin) / magliaX) + 1
        ' The point count must fill the grid exactly, so gaps or duplicate points cause rejection.
        If CX * CY <> iNdato Then
            MessageBox.Show(GetMsg(2447), GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Vpoint = Nothing
            Return False
        End If

        ' The ThpDEM slot is added only after every check has passed.
        idx = ThpDEM.GetUpperBound(0)
        idx += 1
        ReDim Preserve ThpDEM(idx)
        ThpDEM(idx).Layer = LayerActive
        ThpDEM(idx).Nome = NomeDEM
        ThpDEM(idx).NColonne = CX
        ThpDEM(idx).NRighe = CY
        ThpDEM(idx).magliaX = magliaX
        ThpDEM(idx).magliaY = magliaX
        ThpDEM(idx).quotaMAX = cMax
        ThpDEM(idx).quotaMIN = cMin
        ThpDEM(idx).Trasp = 255
        ThpDEM(idx).Caricato = True
        ' The origin is the smallest X and Y of the points, with no half-cell shift.
        ThpDEM(idx).Origine.x = xMin
        ThpDEM(idx).Origine.y = yMin
        idN = idx
        ReDim ThpDEM(idx).quotaM(CX, CY)
        iNdato = 0
        ' Points are assigned in file order, not by their coordinates. The file must list the top
        ' row first, each row with X increasing, matching the layout of the ASCII grid.
        For jj = CY To 1 Step -1
            For ii = 1 To CX
                iNdato += 1
                ThpDEM(idx).quotaM(ii, jj) = CSng(Vpoint(iNdato).z)
            Next
        Next
        Vpoint = Nothing
        Return True
    End Function

End Class

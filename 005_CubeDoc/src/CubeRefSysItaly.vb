Imports System.IO
Imports System.Text

''' <summary>
''' Shared cache of loaded grids, addressed by 1-based index. The capacity of 8 is only an initial
''' size, not a limit.
''' </summary>
Public Class CubeRefSysItaly
    ' Definizioni per l'Italia
    Public Shared GrigliatiIGM As New List(Of CubeRefSysIGMGrid)(8)

    Public Shared Function GetNumGrigliatiIGM() As Integer
        Return GrigliatiIGM.Count
    End Function

    ''' <summary>
    ''' Returns Nothing for any index outside 1..Count.
    ''' </summary>
    Public Shared Function GetGrigliatoIGMByIndex(index_base_1 As Integer) As CubeRefSysIGMGrid
        If index_base_1 < 1 Or index_base_1 > GrigliatiIGM.Count Then
            Return Nothing
        Else
            Return GrigliatiIGM.ElementAt(index_base_1 - 1)
        End If
    End Function

    ''' <summary>
    ''' The returned count is the 1-based index of the grid just added.
    ''' </summary>
    Public Shared Function AddGrigliatoIGM(grid As CubeRefSysIGMGrid) As Integer
        GrigliatiIGM.Add(grid)
        Return GrigliatiIGM.Count
    End Function

    ''' <summary>
    ''' Resolves the file name and returns a cached grid when one with the same path is loaded;
    ''' otherwise it reads and caches the file. outGridIndexBase1 stays -1 whenever Nothing is
    ''' returned.
    ''' </summary>
    Public Shared Function CaricaGrigliatoItaliano(GrigliatoSelezionato As String, ByRef outGridIndexBase1 As Integer) As CubeRefSysIGMGrid
        outGridIndexBase1 = -1 ' ancora non definito

        Dim grid As CubeRefSysIGMGrid = Nothing
        ' The folder is joined with &, so it has to end with a path separator.
        Dim stringFolder As String = AppSharedCS.AppParameterSet.GetItalyGridsFolder()
        ' GrigliatoSelezionato puo' essere full path o solo nome file
        If (Path.GetDirectoryName(GrigliatoSelezionato) = "") Then
            ' se non e' un full path metto la cartella griglie principale
            GrigliatoSelezionato = stringFolder & GrigliatoSelezionato
        End If

        ' Se il grigliato corrente è già caricato ci resto
        Dim n As Integer = GetNumGrigliatiIGM()
        ' The cache is searched before any file check, so a cached grid is returned even if its
        ' file no longer exists.
        Dim i As Integer = 1
        While i <= n
            grid = GetGrigliatoIGMByIndex(i)
            If (grid.IsNamed(GrigliatoSelezionato)) Then
                outGridIndexBase1 = i
                Return grid
            End If
            i += 1
        End While

        '' *** se non c'e' provare a caricarlo
        If (Not File.Exists(GrigliatoSelezionato)) Then
            ' Fallback: keep only the file name and look for it in the grids folder.
            GrigliatoSelezionato = stringFolder & Path.GetFileName(GrigliatoSelezionato)
            If (Not File.Exists(GrigliatoSelezionato)) Then
                Return Nothing ' se non c'e' neanche nella cartella corretta non lo posso caricare
            End If
        End If

        Dim TipoGrigliatoDaCaricare As CubeRefSysIGMGrid.GridTypeEnum = CubeRefSysIGMGrid.GridExtToGridType(Path.GetExtension(GrigliatoSelezionato))
        If TipoGrigliatoDaCaricare = CubeRefSysIGMGrid.GridTypeEnum.gtUnknown Then
            Return Nothing
        End If

        ' Encoding.Default reads the file with the system ANSI code page.
        Dim stringReader As New StreamReader(GrigliatoSelezionato, Encoding.Default)

        grid = New CubeRefSysIGMGrid()
        grid.params.Nome = GrigliatoSelezionato
        grid.params.GridType = TipoGrigliatoDaCaricare

        ' The grid is cached before its content is read. A later call with the same path returns
        ' this entry without rereading; a grid whose loading fails is removed from the cache.
        outGridIndexBase1 = AddGrigliatoIGM(grid)

        ' Caricamento dei grigliati
        '###########################################
        Dim MyString As String
        Dim dLatInizio As Double
        Dim dLonInizio As Double
        If (grid.params.GridType = CubeRefSysIGMGrid.GridTypeEnum.gtGR) Then
            Try
                '' proviamo  a caricare tutto il file
                MyString = stringReader.ReadLine().Replace("""", "") ' legge il nome
                Dim NumRighe, NumCol, NumRig As Integer
                Dim NumCellAlt, NumColAlt, NumRigheAlt As Integer
                ' FOGLIO means 36 values per table (6 x 6 nodes, 5 intervals each way) and 140
                ' geoid values (14 x 10 nodes). Any other name means 16 values (4 x 4) and 80
                ' geoid values (10 x 8).
                If (MyString = "FOGLIO") Then
                    NumRighe = 36
                    NumCol = 5
                    NumRig = 5

                    NumCellAlt = 140
                    NumColAlt = 13
                    NumRigheAlt = 9
                Else
                    NumRighe = 16
                    NumCol = 3
                    NumRig = 3

                    NumCellAlt = 80
                    NumColAlt = 9
                    NumRigheAlt = 7
                End If
                MyString = stringReader.ReadLine() ' è il num delle righee delle colonne
                For i = 1 To NumRighe ' differenza ED50-Roma40
                    ' Val accepts only '.' as the decimal separator, so commas become dots first.
                    ' An empty or non-numeric line gives 0.
                    grid.params.Ed50_roma40_lat(i) = Val(Replace(stringReader.ReadLine(), ",", "."))
                Next
                For i = 1 To NumRighe
                    grid.params.Ed50_roma40_lon(i) = Val(Replace(stringReader.ReadLine(), ",", "."))
                Next
                MyString = stringReader.ReadLine() ' è il num delle righee delle colonne
                For i = 1 To NumRighe ' differenza etrf89-Roma40
                    grid.params.Etrf89_Roma40_lat(i) = Val(Replace(stringReader.ReadLine(), ",", "."))
                Next
                For i = 1 To NumRighe
                    grid.params.Etrf89_Roma40_lon(i) = Val(Replace(stringReader.ReadLine(), ",", "."))
                Next

                dLatInizio = Val(Replace(stringReader.ReadLine(), ",", "."))
                dLonInizio = Val(Replace(stringReader.ReadLine(), ",", "."))
                grid.params.LonMin = dLonInizio
                grid.params.LatMin = dLatInizio
                ' Extent is origin + step x intervals. With FOGLIO that is 5 x 0.125 = 0.625
                ' degrees of longitude and 5 x 5' = 25' of latitude.
                grid.params.LonMax = dLonInizio + grid.params.StepLon * NumCol
                grid.params.LatMax = dLatInizio + grid.params.StepLat * NumRig
                MyString = stringReader.ReadLine() ' è il num delle righee delle colonne

                For i = 1 To NumCellAlt
                    grid.params.AltGeoid(i) = Val(Replace(stringReader.ReadLine(), ",", "."))
                Next

                dLatInizio = Val(Replace(stringReader.ReadLine(), ",", "."))
                dLonInizio = Val(Replace(stringReader.ReadLine(), ",", "."))
                grid.params.LatMinAlt = dLatInizio
                grid.params.LonMinAlt = dLonInizio
                ' With FOGLIO the geoid grid spans 9 x 2' = 18' of latitude and 13 x 2' = 26' of
                ' longitude.
                grid.params.LatMaxAlt = dLatInizio + grid.params.StepLatAlt * NumRigheAlt
                grid.params.LonMaxAlt = dLonInizio + grid.params.StepLonAlt * NumColAlt
            Catch ex As Exception
                stringReader.Close()
                GrigliatiIGM.Remove(grid)
                outGridIndexBase1 = -1
                Return Nothing
            End Try
            ' A read or parse error closes the file, removes the grid from the cache and returns
            ' Nothing. Close runs either way.
            stringReader.Close()
        ElseIf grid.params.GridType = CubeRefSysIGMGrid.GridTypeEnum.gtGK Then
            ' GK files carry extra header lines that are skipped. After the ETRF89-Roma40 block
            ' they add ETRF89-2000 latitude, longitude and height tables with their own origin,
            ' used by TrasformaETRF2000_ETRF89.
            Try
                '' proviamo  a caricare tutto il file
                MyString = stringReader.ReadLine().Replace("""", "") ' legge il nome
                Dim NumRighe, NumCol, NumRig As Integer
                Dim NumCellAlt, NumColAlt, NumRigheAlt As Integer
                ' Sizes match the GR case. A first line other than FOGLIO or PUNTO leaves every
                ' count at zero, so the value loops read nothing.
                If (MyString = "FOGLIO") Then
                    NumRighe = 36
                    NumCol = 5
                    NumRig = 5

                    NumCellAlt = 140
                    NumColAlt = 13
                    NumRigheAlt = 9
                ElseIf (MyString = "PUNTO") Then
                    NumRighe = 16
                    NumCol = 3
                    NumRig = 3

                    NumCellAlt = 80
                    NumColAlt = 9
                    NumRigheAlt = 7
                End If
                MyString = stringReader.ReadLine() ' e il valore YES o NO per CROP-Area
                MyString = stringReader.ReadLine() ' è il valore num punti
                MyString = stringReader.ReadLine()

                For i = 1 To NumRighe ' differenza ED50-Roma40
                    grid.params.Ed50_roma40_lat(i) = Val(Replace(stringReader.ReadLine(), ",", "."))
                Next
                For i = 1 To NumRighe
                    grid.params.Ed50_roma40_lon(i) = Val(Replace(stringReader.ReadLine(), ",", "."))
                Next

                MyString = stringReader.ReadLine() '  n. del punto della diff Roma40 (fittizio)
                MyString = stringReader.ReadLine() '  n. del punto della diff Roma40 (fittizio)

                For i = 1 To NumRighe ' differenza etrf89-Roma40
                    grid.params.Etrf89_Roma40_lat(i) = Val(Replace(stringReader.ReadLine(), ",", "."))
                Next
                For i = 1 To NumRighe
                    grid.params.Etrf89_Roma40_lon(i) = Val(Replace(stringReader.ReadLine(), ",", "."))
                Next

                dLatInizio = Val(Replace(stringReader.ReadLine(), ",", "."))
                dLonInizio = Val(Replace(stringReader.ReadLine(), ",", "."))
                grid.params.LonMin = dLonInizio
                grid.params.LatMin = dLatInizio
                grid.params.LonMax = dLonInizio + grid.params.StepLon * NumCol
                grid.params.LatMax = dLatInizio + grid.params.StepLat * NumRig
                MyString = stringReader.ReadLine() ' e il valore YES o NO per CROP-Area
                MyString = stringReader.ReadLine() ' è il valore num punti

                For i = 1 To NumRighe
                    grid.params.Etrf89_2000_lat(i) = Val(Replace(stringReader.ReadLine(), ",", "."))
                Next
                For i = 1 To NumRighe
                    grid.params.Etrf89_2000_lon(i) = Val(Replace(stringReader.ReadLine(), ",", "."))
                Next
                For i = 1 To NumRighe
                    grid.params.Etrf89_2000_alt(i) = Val(Replace(stringReader.ReadLine(), ",", "."))
                Next

                dLatInizio = Val(Replace(stringReader.ReadLine(), ",", "."))
                dLonInizio = Val(Replace(stringReader.ReadLine(), ",", "."))

                grid.params.LonMinEtrf = dLonInizio
                grid.params.LatMinEtrf = dLatInizio
                ' The ETRF extent uses the same steps and interval counts as the main grid.
                grid.params.LonMaxEtrf = dLonInizio + grid.params.StepLon * NumCol
                grid.params.LatMaxEtrf = dLatInizio + grid.params.StepLat * NumRig

                MyString = stringReader.ReadLine() ' e il valore YES o NO per CROP-Area
                MyString = stringReader.ReadLine() ' è il valore num punti

                For i = 1 To NumCellAlt
                    grid.params.AltGeoid(i) = Val(Replace(stringReader.ReadLine(), ",", "."))
                Next

                dLatInizio = Val(Replace(stringReader.ReadLine(), ",", "."))
                dLonInizio = Val(Replace(stringReader.ReadLine(), ",", "."))
                grid.params.LonMinAlt = dLonInizio
                grid.params.LatMinAlt = dLatInizio
                grid.params.LonMaxAlt = dLonInizio + grid.params.StepLonAlt * NumColAlt
                grid.params.LatMaxAlt = dLatInizio + grid.params.StepLatAlt * NumRigheAlt
            Catch ex As Exception
                stringReader.Close()
                GrigliatiIGM.Remove(grid)
                outGridIndexBase1 = -1
                Return Nothing
            End Try
            stringReader.Close()
        Else
            ' gtUnknown already returned above, so only an enum value not handled here reaches
            ' this point.
            Throw New Exception("Bug - unhandled grid type")
        End If

        Return grid
    End Function
End Class

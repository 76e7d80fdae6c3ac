' Turns a height into one above the geoid by subtracting the geoid undulation at a latitude and
' longitude. The undulation comes either from an external US model or from bilinear interpolation
' in a gridded geoid file. SetGeoide must run first. It recognises the file by name and extension,
' fills the shared grid description (bounds, spacing, node counts, data offset, row order) and,
' for text grids, writes a binary copy. LetturaGeoide then dispatches on the chosen format, and
' for grid formats InternalLetturaGeoide reads the four corner values of the cell holding the
' point. To save file reads it caches that cell and up to eight neighbours in shared arrays, and
' all state is Shared, so one geoid is active at a time.
Imports System.IO
Imports System.Text
Imports AppSharedCS

Public Class GeoidesOffice

    ''' <summary>
    ''' Temporary_BIN has no explicit value and so takes 7, one more than NGS_USA_2012B.
    ''' </summary>
    Public Enum GeoidFileFormatEnum
        Unknown = 0
        Carlson_GSF = 1
        Trimble_GGF = 2
        CubeA_UGF = 3
        XXX_GEO = 4
        EGM2008 = 5
        NGS_USA_2012B = 6
        Temporary_BIN
    End Enum
    ''' <summary>
    ''' Set by SetGeoide and read by LetturaGeoide to choose a branch; while it is Unknown,
    ''' LetturaGeoide returns False and passes the height through.
    ''' </summary>
    Public Shared GeoidFileFormat As GeoidFileFormatEnum

    ''' <summary>
    ''' Returns True when an undulation was applied; Quota is always assigned, and equals Altitudine
    ''' when the format is Unknown or the US model gives no value.
    ''' </summary>
    Public Shared Function LetturaGeoide(ByVal Latitudine As Double, ByVal Longitudine As Double, ByVal Altitudine As Double, ByRef Quota As Double) As Boolean
        Dim Esito As Boolean = False
        Dim Valor As Double
        Dim QuotaCalcolata As Double = Altitudine
        Select Case GeoidesOffice.GeoidFileFormat
            Case GeoidesOffice.GeoidFileFormatEnum.Unknown
            Case GeoidesOffice.GeoidFileFormatEnum.NGS_USA_2012B
                ' The external model is given ValoreErrato, and a result not above it counts as no
                ' data, leaving the height unchanged and the result False.
                Valor = USAGeodInterop.GetUndulation(USAGeodInterop.ModelGeoid12B, Latitudine, Longitudine, GeoidesOffice.ValoreErrato)
                If Valor > GeoidesOffice.ValoreErrato Then
                    QuotaCalcolata -= Valor
                    Esito = True
                End If
            Case Else
                ' Every file-based format, Temporary_BIN included, uses the same grid
                ' interpolation; on failure QuotaCalcolata is left at Altitudine, or set to 0 for
                ' a point outside the grid.
                Esito = GeoidesOffice.InternalLetturaGeoide(Latitudine, Longitudine, Altitudine, QuotaCalcolata)
        End Select
        Quota = QuotaCalcolata
        LetturaGeoide = Esito
    End Function


    ''' <summary>
    ''' Path of the binary grid actually read: the source file itself, or the converted copy for
    ''' .grd and .gsf.
    ''' </summary>
    Public Shared FileNew As String
    ''' <summary>
    ''' Byte offset of the header in the source file; only SetGeoide reads it.
    ''' </summary>
    Public Shared Offset_1 As Integer
    ''' <summary>
    ''' Byte offset of the first grid value; value k (0-based, row-major) is a 4-byte Single at
    ''' Offset_2 + 4*k.
    ''' </summary>
    Public Shared Offset_2 As Integer
    ''' <summary>
    ''' True when row 0 is at LatMax and rows go south; False when row 0 is at LatMin and rows go
    ''' north.
    ''' </summary>
    Public Shared Rovescio As Boolean
    Public Shared LatMax As Double
    Public Shared LatMin As Double
    Public Shared LonMax As Double
    Public Shared LonMin As Double
    ''' <summary>
    ''' Nodes per row (QuadroX) and number of rows (QuadroY); a node's linear index is row * QuadroX
    ''' + column.
    ''' </summary>
    Public Shared QuadroX As Integer
    Public Shared QuadroY As Integer
    ''' <summary>
    ''' Spacing in degrees between adjacent rows (Dlat) and columns (DLon).
    ''' </summary>
    Public Shared Dlat As Double
    Public Shared DLon As Double
    ''' <summary>
    ''' Linear index of the central cell last loaded, or -1 when the cache is empty or invalidated,
    ''' which forces a file read.
    ''' </summary>
    Public Shared PosizioneInGeo As Integer = -1
    ''' <summary>
    ''' Cache of up to nine cells, each with four corner values: 0 and 1 on the cell's first row, 2
    ''' and 3 on the next row, in column order.
    ''' </summary>
    Public Shared ValoriCasella(8, 3) As Single
    ''' <summary>
    ''' Latitude and longitude bounds of each cached cell, index 0 lower and 1 upper, used to test
    ''' whether a later point can reuse it.
    ''' </summary>
    Public Shared ValoriLat(8, 1) As Double
    Public Shared ValoriLon(8, 1) As Double
    ''' <summary>
    ''' Number of filled cache entries; SetGeoide zeroes it, so the first lookup on a new grid
    ''' cannot hit old cells.
    ''' </summary>
    Public Shared ContaPosizione As Integer
    ''' <summary>
    ''' Marks a node with no data, both in files SetGeoide writes and during interpolation, where
    ''' such corners are left out.
    ''' </summary>
    Public Shared ValoreErrato As Single = -9999.999

    ''' <summary>
    ''' Returns True with Quota set when the point was interpolated, False with Quota 0 outside the
    ''' grid, and False with Quota untouched on a read error; the result is Altitudine minus the
    ''' undulation.
    ''' </summary>
    Private Shared Function InternalLetturaGeoide(ByVal Latitudine As Double, ByVal Longitudine As Double, ByVal Altitudine As Double, ByRef Quota As Double) As Boolean
        Dim Conta As Integer
        Dim A1 As Single, A2 As Single, A3 As Single, A4 As Single
        Dim XDist As Double
        Dim YDist As Double
        Dim Lon As Double
        Dim LatSotto As Double, LatInf As Double, LatSup As Double, LatSopra As Double
        Dim LonSx As Double, LonInf As Double, LonSup As Double, LonDx As Double
        Dim Ce As Double, Co As Double
        Dim No As Integer

        Dim Riga As Integer, Colonna As Integer, Pos As Integer
        Dim quota2 As Single
        Try
            Lon = Longitudine
            ' Longitudes are compared in 0-360 form, so -10 becomes 350.
            If Lon < 0 Then Lon = 360 + Lon
            ' Also rewrites the shared bounds in 0-360 form; LonMin -10 and LonMax 20 become 350
            ' and 20, then LonMax is lifted to 380 so it stays above LonMin.
            If LonMax < 0 Then LonMax += 360
            If LonMin < 0 Then
                LonMin += 360
                If LonMax < LonMin Then LonMax += 360
            End If
            ' Ce is the distance in degrees from the first row, measured south from LatMax or
            ' north from LatMin according to row order.
            If Rovescio = True Then
                Ce = LatMax - Latitudine
            Else
                Ce = Latitudine - LatMin
            End If

            ' Int floors, so Riga is the 0-based row whose grid line lies at or before the point.
            Riga = Int(Ce / Dlat)

            Co = Lon - LonMin
            ' A point west of LonMin in 0-360 terms is wrapped by a full turn.
            If Co < 0 Then Co = 360 + Co
            ' Colonna is 1-based: with LonMin 350, DLon 0.5 and Lon 351.2, Co is 1.2 and Colonna
            ' is 3, so the cell's first corner is node column 2.
            Colonna = Int(Co / DLon) + 1
            ' The cell needs node columns Colonna-1 and Colonna and rows Riga and Riga+1, hence
            ' the upper limits.
            If Colonna < 0 Or Riga < 0 Or Colonna >= QuadroX Or Riga >= QuadroY - 1 Then
                Quota = 0
                Return False
            End If
            ' E.g. QuadroX 8642, Riga 2 and Colonna 5 give Pos 17288, read at byte Offset_2 +
            ' 69152.
            Pos = Riga * QuadroX + Colonna - 1
            If PosizioneInGeo > -1 Then
                Dim RecupValLetto As Boolean = False
                ' Searches cached cells in load order; No becomes the 1-based index of the first
                ' cell whose bounds contain the point, edges included.
                For Conta = 1 To ContaPosizione
                    If Latitudine >= ValoriLat(Conta - 1, 0) And Latitudine <= ValoriLat(Conta - 1, 1) Then
                        If Lon >= ValoriLon(Conta - 1, 0) And Lon <= ValoriLon(Conta - 1, 1) Then
                            No = Conta
                            RecupValLetto = True
                            Exit For
                        End If
                    End If
                Next
                ' A miss clears the cache marker so the block below reloads around the new cell.
                If Not RecupValLetto Then
                    PosizioneInGeo = -1
                End If
            End If
            ' Loads the central cell as entry 1, then each neighbour inside the grid, so
            ' ContaPosizione ends between 1 and 9.
            If PosizioneInGeo = -1 Then
                PosizioneInGeo = Pos
                ' Longitudes of four column lines from one column west of the cell to one east;
                ' LonInf and LonSup bound the central cell.
                LonSx = LonMin + (Colonna - 2) * DLon
                LonInf = LonMin + (Colonna - 1) * DLon
                LonSup = LonMin + (Colonna) * DLon
                LonDx = LonMin + (Colonna + 1) * DLon
                ' LatInf and LatSup bound the central cell as lower and upper values whichever way
                ' rows run; LatSotto and LatSopra lie one row further south and north.
                If Rovescio = True Then
                    LatSopra = LatMax - (Riga - 1) * Dlat
                    LatSup = LatMax - (Riga) * Dlat
                    LatInf = LatMax - (Riga + 1) * Dlat
                    LatSotto = LatMax - (Riga + 2) * Dlat
                Else
                    LatSotto = LatMin + (Riga - 1) * Dlat
                    LatInf = LatMin + (Riga) * Dlat
                    LatSup = LatMin + (Riga + 1) * Dlat
                    LatSopra = LatMin + (Riga + 2) * Dlat
                End If
                Try
                    Using Stream As New System.IO.FileStream(FileNew, FileMode.Open)
                    Using Lettura As New System.IO.BinaryReader(Stream)
                    ' The central cell always goes in entry 1, so No is 1 after a reload.
                    ContaPosizione = 1
                    ValoriLat(ContaPosizione - 1, 0) = LatInf
                    ValoriLat(ContaPosizione - 1, 1) = LatSup
                    ValoriLon(ContaPosizione - 1, 0) = LonInf
                    ValoriLon(ContaPosizione - 1, 1) = LonSup
                    ' Each corner needs its own seek: a row's two corners are adjacent, but the
                    ' next row's corners are QuadroX values further on.
                    Stream.Position = Offset_2 + Pos * 4
                    ValoriCasella(ContaPosizione - 1, 0) = Lettura.ReadSingle
                    Stream.Position = Offset_2 + Pos * 4 + 4
                    ValoriCasella(ContaPosizione - 1, 1) = Lettura.ReadSingle
                    Pos = (Riga + 1) * QuadroX + Colonna - 1
                    Stream.Position = Offset_2 + Pos * 4
                    ValoriCasella(ContaPosizione - 1, 2) = Lettura.ReadSingle
                    Stream.Position = Offset_2 + Pos * 4 + 4
                    ValoriCasella(ContaPosizione - 1, 3) = Lettura.ReadSingle
                    No = ContaPosizione
                    Dim ColonnaPrec As Integer = Colonna - 1
                    Dim Colonnasx As Boolean = False
                    ' A west neighbour needs node column Colonna-2, so it exists only when Colonna
                    ' is at least 2.
                    If ColonnaPrec > 0 Then
                        Pos = Riga * QuadroX + ColonnaPrec - 1
                        ContaPosizione += 1
                        ValoriLat(ContaPosizione - 1, 0) = LatInf
                        ValoriLat(ContaPosizione - 1, 1) = LatSup
                        ValoriLon(ContaPosizione - 1, 0) = LonSx
                        ValoriLon(ContaPosizione - 1, 1) = LonInf
                        Colonnasx = True
                        Stream.Position = Offset_2 + Pos * 4
                        ValoriCasella(ContaPosizione - 1, 0) = Lettura.ReadSingle
                        Stream.Position = Offset_2 + Pos * 4 + 4
                        ValoriCasella(ContaPosizione - 1, 1) = Lettura.ReadSingle
                        Pos = (Riga + 1) * QuadroX + ColonnaPrec - 1
                        Stream.Position = Offset_2 + Pos * 4
                        ValoriCasella(ContaPosizione - 1, 2) = Lettura.ReadSingle
                        Stream.Position = Offset_2 + Pos * 4 + 4
                        ValoriCasella(ContaPosizione - 1, 3) = Lettura.ReadSingle
                    End If
                    Dim ColonnaSucc As Integer = Colonna + 1
                    Dim Colonnadx As Boolean = False
                    ' An east neighbour reads node column Colonna+1, which must stay below
                    ' QuadroX.
                    If ColonnaSucc < QuadroX Then
                        Pos = Riga * QuadroX + ColonnaSucc - 1
                        ContaPosizione += 1
                        ValoriLat(ContaPosizione - 1, 0) = LatInf
                        ValoriLat(ContaPosizione - 1, 1) = LatSup
                        ValoriLon(ContaPosizione - 1, 0) = LonSup
                        ValoriLon(ContaPosizione - 1, 1) = LonDx
                        Colonnadx = True
                        Stream.Position = Offset_2 + Pos * 4
                        ValoriCasella(ContaPosizione - 1, 0) = Lettura.ReadSingle
                        Stream.Position = Offset_2 + Pos * 4 + 4
                        ValoriCasella(ContaPosizione - 1, 1) = Lettura.ReadSingle
                        Pos = (Riga + 1) * QuadroX + ColonnaSucc - 1
                        Stream.Position = Offset_2 + Pos * 4
                        ValoriCasella(ContaPosizione - 1, 2) = Lettura.ReadSingle
                        Stream.Position = Offset_2 + Pos * 4 + 4
                        ValoriCasella(ContaPosizione - 1, 3) = Lettura.ReadSingle
                    End If
                    Dim RigaSucc As Integer = Riga + 1
                    ' The next row is a neighbour only if its own following row exists, the same
                    ' limit applied to Riga above.
                    If RigaSucc < QuadroY - 1 Then
                        If Colonnasx = True Then
                            Pos = RigaSucc * QuadroX + ColonnaPrec - 1
                            ContaPosizione += 1
                            ' Next-row bounds depend on row order: LatSotto to LatInf when rows
                            ' run south, LatSup to LatSopra when they run north.
                            ValoriLat(ContaPosizione - 1, 0) = If(Rovescio, LatSotto, LatSup)
                            ValoriLat(ContaPosizione - 1, 1) = If(Rovescio, LatInf, LatSopra)
                            ValoriLon(ContaPosizione - 1, 0) = LonSx
                            ValoriLon(ContaPosizione - 1, 1) = LonInf
                            Stream.Position = Offset_2 + Pos * 4
                            ValoriCasella(ContaPosizione - 1, 0) = Lettura.ReadSingle
                            Stream.Position = Offset_2 + Pos * 4 + 4
                            ValoriCasella(ContaPosizione - 1, 1) = Lettura.ReadSingle
                            Pos = (RigaSucc + 1) * QuadroX + ColonnaPrec - 1
                            Stream.Position = Offset_2 + Pos * 4
                            ValoriCasella(ContaPosizione - 1, 2) = Lettura.ReadSingle
                            Stream.Position = Offset_2 + Pos * 4 + 4
                            ValoriCasella(ContaPosizione - 1, 3) = Lettura.ReadSingle
                        End If
                        Pos = RigaSucc * QuadroX + Colonna - 1
                        ContaPosizione += 1
                        ValoriLat(ContaPosizione - 1, 0) = If(Rovescio, LatSotto, LatSup)
                        ValoriLat(ContaPosizione - 1, 1) = If(Rovescio, LatInf, LatSopra)
                        ValoriLon(ContaPosizione - 1, 0) = LonInf
                        ValoriLon(ContaPosizione - 1, 1) = LonSup
                        Stream.Position = Offset_2 + Pos * 4
                        ValoriCasella(ContaPosizione - 1, 0) = Lettura.ReadSingle
                        Stream.Position = Offset_2 + Pos * 4 + 4
                        ValoriCasella(ContaPosizione - 1, 1) = Lettura.ReadSingle
                        Pos = (RigaSucc + 1) * QuadroX + Colonna - 1
                        Stream.Position = Offset_2 + Pos * 4
                        ValoriCasella(ContaPosizione - 1, 2) = Lettura.ReadSingle
                        Stream.Position = Offset_2 + Pos * 4 + 4
                        ValoriCasella(ContaPosizione - 1, 3) = Lettura.ReadSingle
                        If Colonnadx = True Then
                            Pos = RigaSucc * QuadroX + ColonnaSucc - 1
                            ContaPosizione += 1
                            ValoriLat(ContaPosizione - 1, 0) = If(Rovescio, LatSotto, LatSup)
                            ValoriLat(ContaPosizione - 1, 1) = If(Rovescio, LatInf, LatSopra)
                            ValoriLon(ContaPosizione - 1, 0) = LonSup
                            ValoriLon(ContaPosizione - 1, 1) = LonDx
                            Stream.Position = Offset_2 + Pos * 4
                            ValoriCasella(ContaPosizione - 1, 0) = Lettura.ReadSingle
                            Stream.Position = Offset_2 + Pos * 4 + 4
                            ValoriCasella(ContaPosizione - 1, 1) = Lettura.ReadSingle
                            Pos = (RigaSucc + 1) * QuadroX + ColonnaSucc - 1
                            Stream.Position = Offset_2 + Pos * 4
                            ValoriCasella(ContaPosizione - 1, 2) = Lettura.ReadSingle
                            Stream.Position = Offset_2 + Pos * 4 + 4
                            ValoriCasella(ContaPosizione - 1, 3) = Lettura.ReadSingle
                        End If
                    End If

                    ' The previous row is added when Riga is at least 1; its second corner row is
                    ' Riga itself.
                    Dim RigaPrec As Integer = Riga - 1
                    If RigaPrec >= 0 Then
                        If Colonnasx = True Then
                            Pos = RigaPrec * QuadroX + ColonnaPrec - 1
                            ContaPosizione += 1
                            ' Mirror of the next-row case: the previous row lies north of the cell
                            ' when rows run south.
                            ValoriLat(ContaPosizione - 1, 0) = If(Rovescio, LatSup, LatSotto)
                            ValoriLat(ContaPosizione - 1, 1) = If(Rovescio, LatSopra, LatInf)
                            ValoriLon(ContaPosizione - 1, 0) = LonSx
                            ValoriLon(ContaPosizione - 1, 1) = LonInf
                            Stream.Position = Offset_2 + Pos * 4
                            ValoriCasella(ContaPosizione - 1, 0) = Lettura.ReadSingle
                            Stream.Position = Offset_2 + Pos * 4 + 4
                            ValoriCasella(ContaPosizione - 1, 1) = Lettura.ReadSingle
                            Pos = (RigaPrec + 1) * QuadroX + ColonnaPrec - 1
                            Stream.Position = Offset_2 + Pos * 4
                            ValoriCasella(ContaPosizione - 1, 2) = Lettura.ReadSingle
                            Stream.Position = Offset_2 + Pos * 4 + 4
                            ValoriCasella(ContaPosizione - 1, 3) = Lettura.ReadSingle
                        End If
                        Pos = RigaPrec * QuadroX + Colonna - 1
                        ContaPosizione += 1
                        ValoriLat(ContaPosizione - 1, 0) = If(Rovescio, LatSup, LatSotto)
                        ValoriLat(ContaPosizione - 1, 1) = If(Rovescio, LatSopra, LatInf)
                        ValoriLon(ContaPosizione - 1, 0) = LonInf
                        ValoriLon(ContaPosizione - 1, 1) = LonSup
                        Stream.Position = Offset_2 + Pos * 4
                        ValoriCasella(ContaPosizione - 1, 0) = Lettura.ReadSingle
                        Stream.Position = Offset_2 + Pos * 4 + 4
                        ValoriCasella(ContaPosizione - 1, 1) = Lettura.ReadSingle
                        Pos = (RigaPrec + 1) * QuadroX + Colonna - 1
                        Stream.Position = Offset_2 + Pos * 4
                        ValoriCasella(ContaPosizione - 1, 2) = Lettura.ReadSingle
                        Stream.Position = Offset_2 + Pos * 4 + 4
                        ValoriCasella(ContaPosizione - 1, 3) = Lettura.ReadSingle
                        If Colonnadx = True Then
                            Pos = RigaPrec * QuadroX + ColonnaSucc - 1
                            ContaPosizione += 1
                            ValoriLat(ContaPosizione - 1, 0) = If(Rovescio, LatSup, LatSotto)
                            ValoriLat(ContaPosizione - 1, 1) = If(Rovescio, LatSopra, LatInf)
                            ValoriLon(ContaPosizione - 1, 0) = LonSup
                            ValoriLon(ContaPosizione - 1, 1) = LonDx
                            Stream.Position = Offset_2 + Pos * 4
                            ValoriCasella(ContaPosizione - 1, 0) = Lettura.ReadSingle
                            Stream.Position = Offset_2 + Pos * 4 + 4
                            ValoriCasella(ContaPosizione - 1, 1) = Lettura.ReadSingle
                            Pos = (RigaPrec + 1) * QuadroX + ColonnaSucc - 1
                            Stream.Position = Offset_2 + Pos * 4
                            ValoriCasella(ContaPosizione - 1, 2) = Lettura.ReadSingle
                            Stream.Position = Offset_2 + Pos * 4 + 4
                            ValoriCasella(ContaPosizione - 1, 3) = Lettura.ReadSingle
                        End If
                    End If
                    Stream.Close()
                    Lettura.Close()
                    End Using
                    End Using
                Catch ex As Exception
                    ' Any read failure empties the cache and returns with Quota untouched, so
                    ' LetturaGeoide hands back the input height.
                    PosizioneInGeo = -1
                    Return False
                End Try
            End If
            ' XDist is the offset in degrees from row line Riga towards Riga+1, and YDist the
            ' offset from column line Colonna-1 towards Colonna.
            If Rovescio = True Then
                XDist = LatMax - Riga * Dlat - Latitudine
            Else
                XDist = Latitudine - LatMin - Riga * Dlat
            End If
            YDist = Co - (Colonna - 1) * DLon
            Conta = 0
            quota2 = 0
            ' A1 and A2 are the first row's corners at columns Colonna-1 and Colonna; A3 and A4
            ' are the next row's.
            A1 = ValoriCasella(No - 1, 0)
            If A1 <> ValoreErrato Then
                Conta += 1
                quota2 += A1
            End If
            A2 = ValoriCasella(No - 1, 1)
            If A2 <> ValoreErrato Then
                Conta += 1
                quota2 += A2
            End If
            A3 = ValoriCasella(No - 1, 2)
            If A3 <> ValoreErrato Then
                Conta += 1
                quota2 += A3
            End If
            A4 = ValoriCasella(No - 1, 3)
            If A4 <> ValoreErrato Then
                Conta += 1
                quota2 += A4
            End If
            ' With all four corners valid the undulation is bilinear, and A10 is the cross term.
            If Conta = 4 Then
                ' E.g. A1 10, A2 12, A3 14, A4 18, unit spacing and XDist = YDist = 0.5 give A8 2,
                ' A9 4, A10 2 and Geo 13.5, the corner mean at the centre.
                Dim A8 As Double = (A2 - A1) / DLon
                Dim A9 As Double = (A3 - A1) / Dlat
                Dim A10 As Double = (A4 - A3 - A2 + A1) / (Dlat * DLon)
                Dim Geo As Double = A8 * YDist + A9 * XDist + A10 * YDist * XDist + A1
                Quota = Altitudine - Geo
            ElseIf Conta > 0 Then
                Quota = Altitudine - quota2 / Conta
            Else
                ' With no valid corner Quota becomes 0 and the function still returns True.
                Quota = 0
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns True when the grid description is ready for LetturaGeoide. It accepts the US model
    ''' .bin, EGM2008 .1x1 and .2_5, text .grd and .gsf (converted to binary), and binary .ggf, .ugf
    ''' and .geo.
    ''' </summary>
    Public Shared Function SetGeoide(ByVal Filep As String) As Boolean
        ' Zeroing the count makes the cache search find nothing, so the next lookup rereads cells
        ' from the new file.
        ContaPosizione = 0
        Dim Estensione As String = Path.GetExtension(Filep).ToLower
        Dim Nomefile As String = Path.GetFileNameWithoutExtension(Filep).ToLower
        Dim RootFilep As String = Path.GetDirectoryName(Filep)

        ' The US model goes to an external library pointed at the file's folder; no grid fields
        ' are set, and the file must exist at the given path.
        If Estensione = ".bin" And Nomefile.StartsWith("ngsusa_g2012b") AndAlso File.Exists(Filep) Then
            USAGeodInterop.SetGeoidsRootFolder(RootFilep)
            GeoidesOffice.GeoidFileFormat = GeoidesOffice.GeoidFileFormatEnum.NGS_USA_2012B
            Return True
        End If

        Dim DataUserFolder As String = AppParameterSet.GetDataFolder


        Dim blnFnd As Boolean = False

        Try
            blnFnd = File.Exists(Filep)
            If blnFnd = False Then
                ' If the path does not exist, the same file name is tried in the Geoids subfolder
                ' of the application data folder.
                Filep = DataUserFolder & "Geoids\" & Path.GetFileName(Filep)
                blnFnd = File.Exists(Filep)
            End If
        Catch ex As Exception
            blnFnd = False
        End Try

        If Not blnFnd Then Return False

        ' A file whose extension matches no branch below ends with the format Unknown.
        GeoidFileFormat = GeoidFileFormatEnum.Unknown

        ' EGM2008 is recognised by name anywhere in the path, case-insensitively; the grid covers
        ' the globe, has no header, and its rows start at 90 north and run south.
        If InStr(UCase(Filep), "EGM2008") > 0 Then
            LatMin = -90
            LatMax = 90
            LonMin = 0
            LonMax = 360
            Offset_1 = 0
            Offset_2 = 0
            Rovescio = True
            GeoidFileFormat = GeoidFileFormatEnum.EGM2008
            FileNew = Filep
            'ns_10800_egm08.1x1  ed ew_21600_egm08.1x1 
            '10800 x 21600 di File  .single 21600 x 43200 File .1x1
            If Estensione = ".1x1" Then
                ' 180 / 10800 and 360 / 21600 both give a step of 1/60 degree.
                QuadroY = 10801
                QuadroX = 21602
                Dlat = 180 / (QuadroY - 1)
                DLon = 360 / (QuadroX - 2)
                Return True
            End If


            'ns_4320 di ns_43200_egm08.2_5 ed ew_8640_egm08.2_5   8640 x 17280 File .2_5
            If Estensione = ".2_5" Then
                ' Same layout with 4320 and 8640 steps, giving 1/24 degree.
                QuadroY = 4321
                QuadroX = 8642
                Dlat = 180 / (QuadroY - 1)
                DLon = 360 / (QuadroX - 2)
                Return True
            End If

            ' Other EGM2008 extensions fall through to the checks below by extension.
            GeoidFileFormat = GeoidFileFormatEnum.Unknown
        End If


        If Estensione = ".grd" Or Estensione = ".gsf" Then
            Dim misp As String = ""
            ' Keeps the path up to and including the last backslash or colon; with neither, misp
            ' stays empty and the copy lands in the working folder.
            For conta2 As Integer = Len(Filep) To 1 Step -1
                If Mid(Filep, conta2, 1) = "\" Or Mid(Filep, conta2, 1) = ":" Then
                    misp = Mid(Filep, 1, conta2)
                    Exit For
                End If
            Next conta2
            ' The binary copy has a fixed name per folder, and any earlier copy there is deleted
            ' first.
            FileNew = misp & "_bin.bin"
            If System.IO.File.Exists(FileNew) Then
                System.IO.File.Delete(FileNew)
            End If

            Dim Codifica As Encoding = Encoding.Default
            Dim Stream As New StreamReader(Filep, Codifica)
            Dim Stream2 As System.IO.FileStream = Nothing
            Try
                ' If the copy cannot be created, the reader is closed and the exception reaches
                ' the caller instead of a False result.
                Stream2 = New System.IO.FileStream(FileNew, System.IO.FileMode.Create)
            Catch ex As Exception
                Stream.Close()
                Throw
            End Try
            Dim Scrivere As New System.IO.BinaryWriter(Stream2, Codifica)
            Dim Leggi As String = ""
            Try
                Leggi = Stream.ReadLine
                ' The header is six text lines: LatMin, LonMin, LatMax, LonMax, then column and
                ' row counts; commas become points because Val reads only a point as decimal
                ' separator.
                LatMin = Val(Leggi.Replace(",", "."))
                Leggi = Stream.ReadLine
                LonMin = Val(Leggi.Replace(",", "."))
                Leggi = Stream.ReadLine
                LatMax = Val(Leggi.Replace(",", "."))
                Leggi = Stream.ReadLine
                LonMax = Val(Leggi.Replace(",", "."))
                Leggi = Stream.ReadLine
                QuadroX = Val(Leggi.Replace(",", "."))
                Leggi = Stream.ReadLine
                QuadroY = Val(Leggi.Replace(",", "."))
                ' The binary header is four Doubles, Dlat and DLon, then two Int32 counts: 56
                ' bytes, matching Offset_2 below.
                Scrivere.Write(LatMin)
                Scrivere.Write(LatMax)
                Scrivere.Write(LonMin)
                Scrivere.Write(LonMax)
                ' Header counts are intervals: LatMin 36, LatMax 47 and 11 rows give Dlat 1, and
                ' QuadroY then becomes 12 nodes.
                Dlat = Math.Abs(LatMax - LatMin) / QuadroY
                Scrivere.Write(Dlat)
                DLon = Math.Abs(LonMax - LonMin) / QuadroX
                Scrivere.Write(DLon)
                QuadroY += 1
                Scrivere.Write(QuadroY)
                QuadroX += 1
                Scrivere.Write(QuadroX)
            Catch ex As Exception
                Scrivere.Close()
                Stream2.Close()
                Stream.Close()
                Return False
            End Try
            ' Each remaining line is one node value, written as a 4-byte Single in file order; a
            ' line holding only N becomes ValoreErrato.
            Do
                Try
                    'Leggo dati da file grd acquisendo il valore al giusto posto
                    Leggi = Stream.ReadLine ' quota
                    If Leggi IsNot Nothing Then

                        Dim Quota As Single
                        If Leggi = "N" Then
                            Quota = GeoidesOffice.ValoreErrato
                        Else
                            Quota = Val(Leggi.Replace(",", "."))
                        End If
                        Scrivere.Write(Quota)
                    End If
                Catch ex As Exception
                    Scrivere.Close()
                    Stream2.Close()
                    Stream.Close()
                    Return False
                End Try
            Loop While Leggi IsNot Nothing
            Scrivere.Close()
            Stream2.Close()
            Stream.Close()

            Offset_1 = 0
            ' Values start right after the 56-byte header written above.
            Offset_2 = 56

            ' Text grids store rows from LatMin northward.
            Rovescio = False
            GeoidFileFormat = GeoidFileFormatEnum.Temporary_BIN
            Return True
        End If

        ' .ggf and .ugf share one layout: header fields from byte 48, values from byte 146.
        If Estensione = ".ggf" Or Estensione = ".ugf" Then
            If Estensione = ".ugf" Then
                GeoidFileFormat = GeoidFileFormatEnum.CubeA_UGF
            Else
                GeoidFileFormat = GeoidFileFormatEnum.Trimble_GGF
            End If
            FileNew = Filep
            Offset_1 = 48
            Offset_2 = 146
            Rovescio = True
            ' Rows run south from LatMax unless the file is .ugf, its name contains DMA10, or it
            ' is a .ggf whose name contains THAILANDTGM2017.
            If GeoidFileFormat = GeoidFileFormatEnum.CubeA_UGF OrElse InStr(UCase(Filep), "DMA10") > 0 Then
                Rovescio = False
            ElseIf GeoidFileFormat = GeoidFileFormatEnum.Trimble_GGF AndAlso InStr(UCase(Filep), "THAILANDTGM2017") > 0 Then
                Rovescio = False
            End If

            Using Stream As New System.IO.FileStream(FileNew, FileMode.Open)
            Using Lettura As New System.IO.BinaryReader(Stream)
            ' Reads four Doubles for the bounds, two for the spacing, then the Int32 row and
            ' column counts, used as read.
            Stream.Position = Offset_1
            LatMin = Lettura.ReadDouble              ' NS_MIN
            LatMax = Lettura.ReadDouble               ' NS_MAX    
            LonMin = Lettura.ReadDouble               ' EW_MIN
            LonMax = Lettura.ReadDouble               ' EW_MAX 
            Dlat = Lettura.ReadDouble
            DLon = Lettura.ReadDouble
            QuadroY = Lettura.ReadInt32
            QuadroX = Lettura.ReadInt32
            Lettura.Close()
            Stream.Close()
            End Using
            End Using
            Return True
        End If
        ' .geo grids carry an Int16 row-order flag at byte 48 before the same fields, so values
        ' start at 106, which is 48 + 2 + 56.
        If Estensione = ".geo" Then
            FileNew = Filep
            Offset_1 = 48
            Offset_2 = 106
            Using Stream As New System.IO.FileStream(FileNew, FileMode.Open)
            Using Lettura As New System.IO.BinaryReader(Stream)
            Stream.Position = Offset_1
            Dim Ordinamento As Integer = Lettura.ReadInt16  ' Ordering
            Rovescio = False
            ' Ordering 1 means rows run south from LatMax.
            If Ordinamento = 1 Then Rovescio = True
            GeoidFileFormat = GeoidFileFormatEnum.XXX_GEO
            LatMin = Lettura.ReadDouble
            LatMax = Lettura.ReadDouble
            LonMin = Lettura.ReadDouble
            LonMax = Lettura.ReadDouble
            Dlat = Lettura.ReadDouble
            DLon = Lettura.ReadDouble
            QuadroY = Lettura.ReadInt32
            QuadroX = Lettura.ReadInt32
            Lettura.Close()
            Stream.Close()
            End Using
            End Using
            Return True

        End If
        ' For an unrecognised extension the format stays Unknown, and LetturaGeoide will return
        ' False.
        Return False
    End Function

End Class

Public Module GPSWeekNumberChecker

    Public Const WeeksIn10Bits As Integer = 1024
    Public Const RolloverCounter As Integer = 2
    ''' <summary>
    ''' 2048 = RolloverCounter × WeeksIn10Bits.
    ''' </summary>
    Public Const TotalRollowerWeeksFromStartOfGPSZeroEpoch As Integer = 2048
    ''' <summary>
    ''' this equals 520 week = to 10 years since start of GPS Era (from Dec 1979)
    ''' </summary>
    Public Const WeekNumberBiasOn2019 As Integer = 520

    ''' <summary>
    ''' Weeks below 520 are taken as counted after two 1024-week rollovers: week 100 becomes 2148,
    ''' while week 600 stays 600.
    ''' </summary>
    Public Function CheckAndAdjustForRollover(ByVal Week As Integer) As Integer


        If Week < WeekNumberBiasOn2019 Then
            Week = Week + TotalRollowerWeeksFromStartOfGPSZeroEpoch

        End If

        Return Week

    End Function

End Module

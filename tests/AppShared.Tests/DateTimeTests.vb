Imports AppShared.DateTimeUtils
Imports Xunit

' Le regole di data/ora su cui contano CubeDoc (BaseStationTypes, CubeGPSBaseline) e
' RefSystemDatum (Geodesia.CalcolaData).
Public Class DateTimeTests

    <Fact>
    Public Sub DataEOra_ComeCalcolaData()
        Dim dtc As New DateTimeClass
        Assert.False(dtc.IsValid)
        dtc.SetDateOnly(New Date(2021, 3, 14, 22, 10, 0))
        dtc.SetTimeOnExistingDate(New TimeSpan(0, 13, 5, 9, 250))
        Assert.True(dtc.IsValid)
        Assert.Equal(New Date(2021, 3, 14, 13, 5, 9, 250), dtc.dt)
        ' 1000 ms arrotondati passano al secondo dopo
        dtc.SetTimeOnExistingDate(New TimeSpan(0, 23, 59, 59, 1000))
        Assert.Equal(New Date(2021, 3, 15), dtc.dt)
        dtc.SetNotValid()
        Assert.False(dtc.IsValid)
    End Sub

    <Fact>
    Public Sub TestoYmd_CopiaStazione()
        ' BaseStationTypes copia le date passando dal testo ymd: resta solo la data
        Dim t As String = EncodeFormattedDate(DateFormatEnum.ymd, New Date(2020, 12, 5, 8, 30, 0), "/"c)
        Assert.Equal("2020/12/05", t)
        Dim d As DateTimeClass = DecodeFormattedDate(DateFormatEnum.ymd, t, True, "/"c)
        Assert.True(d.IsValid)
        Assert.Equal(New Date(2020, 12, 5), d.dt)
        Assert.Equal("", EncodeFormattedDate(DateFormatEnum.ymd, New DateTimeClass, "/"c))
    End Sub

    <Fact>
    Public Sub OraLocale_ETestoNonValido()
        ' CubeGPSBaseline.DecodeLocalTime: con l'ora o solo la data
        Assert.Equal(New Date(2019, 7, 4, 9, 5, 7), DecodeFormattedDate(DateFormatEnum.DDMMYYYY_HHMMSS, "04/07/2019 09:05:07", False, "/"c).dt)
        Assert.Equal(New Date(2019, 7, 4), DecodeFormattedDate(DateFormatEnum.DDMMYYYY_HHMMSS, " 4-7-2019 9:05:07 ", True, "-"c).dt)
        ' SetFormattedStartDateUTC: testo non leggibile -> False e data non valida
        Dim dataInizio As New DateTimeClass
        dataInizio.dt = New Date(2000, 1, 1)
        Assert.False(DecodeFormattedDate(DateFormatEnum.ymd, "2020/02/31", dataInizio, True, "/"c))
        Assert.False(dataInizio.IsValid)
        Assert.Equal("", EncodeFormattedDate(DateFormatEnum.ymd, dataInizio, "/"c))
    End Sub
End Class

Imports System.Globalization

''' <summary>
''' Data e ora con un indicatore di validita', e la loro conversione da e verso testo nei formati
''' usati dai documenti (con separatore di data a scelta).
''' </summary>
Public Module DateTimeUtils

    Public Enum DateFormatEnum
        ''' <summary>giorno, mese, anno, spazio, ore:minuti:secondi (es. 25/12/2020 13:05:09)</summary>
        DDMMYYYY_HHMMSS
        ''' <summary>anno, mese, giorno (es. 2020/12/25)</summary>
        ymd
    End Enum

    ''' <summary>
    ''' Una nuova istanza non e' valida finche' non le si assegna una data.
    ''' </summary>
    Public Class DateTimeClass
        Private mDt As DateTime = DateTime.MinValue
        Private mValid As Boolean = False

        ''' <summary>Assegnare la data la rende valida.</summary>
        Public Property dt As DateTime
            Get
                Return mDt
            End Get
            Set(ByVal value As DateTime)
                mDt = value
                mValid = True
            End Set
        End Property

        Public Function IsValid() As Boolean
            Return mValid
        End Function

        Public Sub SetNotValid()
            mDt = DateTime.MinValue
            mValid = False
        End Sub

        ''' <summary>Imposta la data a mezzanotte, scartando l'ora.</summary>
        Public Sub SetDateOnly(ByVal inDate As DateTime)
            dt = inDate.Date
        End Sub

        ''' <summary>Sostituisce l'ora della data gia' presente; la validita' non cambia.</summary>
        Public Sub SetTimeOnExistingDate(ByVal inTime As TimeSpan)
            mDt = mDt.Date.Add(inTime)
        End Sub
    End Class

    Private Function FormatoData(ByVal inFmt As DateFormatEnum, ByVal inSep As Char, ByVal perLettura As Boolean) As String
        Dim s As String = "'" & inSep & "'"
        ' in lettura si accettano anche giorno, mese e ora con una cifra sola
        Select Case inFmt
            Case DateFormatEnum.DDMMYYYY_HHMMSS
                If perLettura Then Return "d" & s & "M" & s & "yyyy H:m:s"
                Return "dd" & s & "MM" & s & "yyyy HH:mm:ss"
            Case Else
                If perLettura Then Return "yyyy" & s & "M" & s & "d"
                Return "yyyy" & s & "MM" & s & "dd"
        End Select
    End Function

    ''' <summary>Testo della data nel formato chiesto; stringa vuota se la data non e' valida.</summary>
    Public Function EncodeFormattedDate(ByVal inFmt As DateFormatEnum, ByVal inDTC As DateTimeClass, ByVal inSep As Char) As String
        If inDTC Is Nothing OrElse Not inDTC.IsValid Then Return ""
        Return inDTC.dt.ToString(FormatoData(inFmt, inSep, False), CultureInfo.InvariantCulture)
    End Function

    Public Function EncodeFormattedDate(ByVal inFmt As DateFormatEnum, ByVal inDate As DateTime, ByVal inSep As Char) As String
        Dim d As New DateTimeClass
        d.dt = inDate
        Return EncodeFormattedDate(inFmt, d, inSep)
    End Function

    ''' <summary>
    ''' Legge il testo nel formato chiesto; con inDateOnly l'ora viene scartata. Se il testo non e'
    ''' leggibile restituisce una data non valida.
    ''' </summary>
    Public Function DecodeFormattedDate(ByVal inFmt As DateFormatEnum, ByVal inStr As String, ByVal inDateOnly As Boolean, ByVal inSep As Char) As DateTimeClass
        Dim outDTC As New DateTimeClass
        DecodeFormattedDate(inFmt, inStr, outDTC, inDateOnly, inSep)
        Return outDTC
    End Function

    ''' <summary>
    ''' Come sopra, ma scrive in outDTC e restituisce False (con outDTC non valida) se il testo non
    ''' e' leggibile.
    ''' </summary>
    Public Function DecodeFormattedDate(ByVal inFmt As DateFormatEnum, ByVal inStr As String, ByRef outDTC As DateTimeClass, ByVal inDateOnly As Boolean, ByVal inSep As Char) As Boolean
        Dim letta As DateTime
        If inStr Is Nothing OrElse Not DateTime.TryParseExact(inStr.Trim(), FormatoData(inFmt, inSep, True), CultureInfo.InvariantCulture, DateTimeStyles.None, letta) Then
            outDTC.SetNotValid()
            Return False
        End If
        If inDateOnly Then
            outDTC.SetDateOnly(letta)
        Else
            outDTC.dt = letta
        End If
        Return True
    End Function

End Module

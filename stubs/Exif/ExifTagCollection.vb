' Stand-in for the LevDan.Exif library: the EXIF tags of an image file by tag id, read with the MetadataExtractor package.
Imports MetadataExtractor
Imports MetadataExtractor.Formats.Exif

Namespace LevDan.Exif

    ''' <summary>
    ''' Un tag EXIF: il suo id e il valore come testo.
    ''' </summary>
    Public Class ExifTag
        Public ReadOnly Property Id As Integer
        Public ReadOnly Property Value As String

        Public Sub New(ByVal id As Integer, ByVal value As String)
            Me.Id = id
            Me.Value = value
        End Sub
    End Class

    ''' <summary>
    ''' I tag EXIF di un file immagine per id. I tag GPS hanno la precedenza sugli altri con lo
    ''' stesso id; latitudine (2) e longitudine (4) sono in gradi, primi e secondi: 45° 30' 36.5".
    ''' Item solleva KeyNotFoundException per un tag che il file non ha.
    ''' </summary>
    Public Class ExifTagCollection

        Private ReadOnly tags As New Dictionary(Of Integer, ExifTag)

        Public Sub New(ByVal fileName As String)
            Dim directories = ImageMetadataReader.ReadMetadata(fileName)
            For Each gps As GpsDirectory In directories.OfType(Of GpsDirectory)()
                For Each t As Tag In gps.Tags
                    Dim valore As String
                    If t.Type = GpsDirectory.TagLatitude OrElse t.Type = GpsDirectory.TagLongitude Then
                        valore = GradiPrimiSecondi(gps.GetRationalArray(t.Type))
                    Else
                        valore = t.Description
                    End If
                    If valore IsNot Nothing AndAlso Not tags.ContainsKey(t.Type) Then tags.Add(t.Type, New ExifTag(t.Type, valore))
                Next
            Next
            For Each d As Directory In directories
                If TypeOf d Is GpsDirectory Then Continue For
                For Each t As Tag In d.Tags
                    If t.Description IsNot Nothing AndAlso Not tags.ContainsKey(t.Type) Then tags.Add(t.Type, New ExifTag(t.Type, t.Description))
                Next
            Next
        End Sub

        Default Public ReadOnly Property Item(ByVal id As Integer) As ExifTag
            Get
                Return tags(id)
            End Get
        End Property

        Private Shared Function GradiPrimiSecondi(ByVal r As Rational()) As String
            If r Is Nothing OrElse r.Length < 3 Then Return Nothing
            ' anche i gradi o i primi possono avere decimali: si riparte dai gradi decimali
            Dim inv = Globalization.CultureInfo.InvariantCulture
            Dim g As Double = r(0).ToDouble() + r(1).ToDouble() / 60 + r(2).ToDouble() / 3600
            Dim gradi As Integer = CInt(Math.Floor(g))
            Dim primi As Integer = CInt(Math.Floor((g - gradi) * 60))
            Dim secondi As Double = Math.Round((g - gradi - primi / 60.0) * 3600, 4)
            Return gradi.ToString(inv) & "° " & primi.ToString(inv) & "' " & secondi.ToString("0.####", inv) & """"
        End Function

    End Class

End Namespace

Imports System.Drawing.Imaging
Imports System.IO
Imports Xunit
Imports CubeOffice

' Posizione di una foto dai tag GPS EXIF (CalcRaster.GetImageLatLong).
Public Class ExifTests

    ' JPEG 8x8 con un segmento APP1 Exif: IFD0 col solo puntatore GPS e l'IFD GPS con
    ' 45° 30' 36" N, 9° 11' 24.5" E, quota 123.5 m.
    Private Shared Function JpegConGps() As String
        ' A little-endian ("II", 42) TIFF block; every offset written below counts from its first
        ' byte, so IFD0 starts at 8.
        Dim tiff As New MemoryStream
        Dim w As New BinaryWriter(tiff)
        w.Write(New Byte() {&H49, &H49, 42, 0}) : w.Write(8)
        ' IFD0 has one entry pointing to the GPS IFD and a zero next-IFD link: 8 + 2 + 12 + 4 =
        ' 26, where the GPS IFD begins.
        w.Write(CShort(1)) : Voce(w, &H8825, 4, 1, 26) : w.Write(0)
        ' Six entries end at 26 + 2 + 72 = 100, and the 4-byte link brings it to 104, where the
        ' rationals start: latitude at 104, longitude at 128, altitude at 152.
        w.Write(CShort(6))
        ' A two-byte ASCII value fits in the entry's value field, so the letter is stored inline.
        Voce(w, 1, 2, 2, AscW("N"c))
        Voce(w, 2, 5, 3, 104)
        Voce(w, 3, 2, 2, AscW("E"c))
        Voce(w, 4, 5, 3, 128)
        Voce(w, 5, 1, 1, 0)
        Voce(w, 6, 5, 1, 152)
        w.Write(0)
        ' Numerator/denominator pairs: 3600/100 = 36", 2450/100 = 24.5", 1235/10 = 123.5 m.
        For Each r As Integer In {45, 1, 30, 1, 3600, 100, 9, 1, 11, 1, 2450, 100, 1235, 10}
            w.Write(r)
        Next
        Dim exif As Byte() = System.Text.Encoding.ASCII.GetBytes("Exif" & ChrW(0) & ChrW(0)).Concat(tiff.ToArray).ToArray

        Dim img As New MemoryStream
        Using bmp As New Bitmap(8, 8)
            bmp.Save(img, ImageFormat.Jpeg)
        End Using
        Dim jpeg As Byte() = img.ToArray
        Dim nomeFile As String = Path.Combine(Path.GetTempPath(), "exif_" & Guid.NewGuid().ToString("N") & ".jpg")
        Using f As New FileStream(nomeFile, FileMode.Create)
            ' SOI stays first, then APP1, whose big-endian length counts its own two bytes but not
            ' the marker.
            f.Write(jpeg, 0, 2)
            Dim lung As Integer = exif.Length + 2
            f.Write(New Byte() {&HFF, &HE1, CByte(lung >> 8), CByte(lung And &HFF)}, 0, 4)
            f.Write(exif, 0, exif.Length)
            f.Write(jpeg, 2, jpeg.Length - 2)
        End Using
        Return nomeFile
    End Function

    ''' <summary>
    ''' A 12-byte entry: tag, type, count, value or offset.
    ''' </summary>
    Private Shared Sub Voce(ByVal w As BinaryWriter, ByVal tag As Integer, ByVal tipo As Short, ByVal quanti As Integer, ByVal valore As Integer)
        w.Write(CUShort(tag)) : w.Write(tipo) : w.Write(quanti) : w.Write(valore)
    End Sub

    <Fact>
    Public Sub LaFotoDaLaSuaPosizioneGps()
        Dim nomeFile As String = JpegConGps()
        Try
            Dim lat, lon As Double, quota As Single
            Assert.True(New CalcRaster().GetImageLatLong(nomeFile, lat, lon, quota))
            ' The result is in radians and is compared to 9 decimals.
            Assert.Equal((45 + 30 / 60.0 + 36 / 3600.0) * Math.PI / 180, lat, 9)
            Assert.Equal((9 + 11 / 60.0 + 24.5 / 3600.0) * Math.PI / 180, lon, 9)
            Assert.Equal(123.5F, quota)
        Finally
            File.Delete(nomeFile)
        End Try
    End Sub

End Class

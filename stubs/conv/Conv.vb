' Stand-in for the outside converter `conv` (JPEG -> TIFF) that frmGeoTif runs as
' `conv IN -t --o OUT`: the picture is read and written as TIFF by System.Drawing (Debian's libgdiplus).
Module Conv
    Function Main(ByVal args() As String) As Integer
        Dim FileIn As String = ""
        Dim FileOut As String = ""
        Dim i As Integer
        For i = 0 To args.Length - 1
            If args(i) = "--o" And i < args.Length - 1 Then
                i += 1
                FileOut = args(i)
            ElseIf Not args(i).StartsWith("-") Then
                FileIn = args(i)
            End If
        Next
        If FileIn = "" Or FileOut = "" Then
            Console.Error.WriteLine("uso: conv IN -t --o OUT")
            Return 2
        End If
        Try
            ' Written as 24-bit RGB: libgdiplus can't write a grey (8-bit indexed) JPEG as TIFF.
            Using Foto As New System.Drawing.Bitmap(FileIn), Bmp As New System.Drawing.Bitmap(Foto.Width, Foto.Height, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
                Using g As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(Bmp)
                    g.DrawImage(Foto, 0, 0, Foto.Width, Foto.Height)
                End Using
                Bmp.Save(FileOut, System.Drawing.Imaging.ImageFormat.Tiff)
            End Using
        Catch ex As Exception
            Console.Error.WriteLine("conv: " & ex.Message)
            Return 1
        End Try
        Return 0
    End Function
End Module

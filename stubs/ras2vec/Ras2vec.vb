' Stand-in for the raster vectorizer ras2vec.exe that ras_vect.vb runs in the resource folder's vect as
' `ras2vec.exe -c -p -e TOLL bmpvect.bmp` and whose bmpvect.ply it reads. Debian's potrace traces the black
' shapes (`-b geojson -a 0`: straight-segment outlines in pixels, y upward from the bottom row; the tolerance
' goes to -O); each ring becomes a "POLYLINE" list of points (x in the first 9 characters, y after), closed by "END".
Imports System.Globalization
Imports System.IO
Imports System.Text.RegularExpressions

Module Ras2vec
    Function Main(ByVal args() As String) As Integer
        ' il file per ultimo, come lo passa ras_vect.vb; la tolleranza dopo -e
        Dim e As Integer = Array.IndexOf(args, "-e")
        Dim Toll As String = If(e >= 0 And e < args.Length - 1, args(e + 1), "0.2")
        If args.Length = 0 OrElse args(args.Length - 1).StartsWith("-") Then
            Console.Error.WriteLine("uso: ras2vec.exe -c -p -e TOLL FILE.bmp")
            Return 2
        End If
        Dim FileIn As String = args(args.Length - 1)

        Dim Info As New ProcessStartInfo("potrace", "-b geojson -a 0 -O " & Toll & " -o - """ & FileIn & """")
        Info.UseShellExecute = False
        Info.RedirectStandardOutput = True
        Dim Json As String
        Try
            Using p As Process = Process.Start(Info)
                Json = p.StandardOutput.ReadToEnd()
                p.WaitForExit()
                If p.ExitCode <> 0 Then Return 1
            End Using
        Catch ex As Exception
            Console.Error.WriteLine("ras2vec: " & ex.Message)
            Return 1
        End Try

        ' ogni anello della GeoJSON: [[x, y], [x, y], ...]
        Dim Punto As String = "\[\s*([-0-9.eE+]+)\s*,\s*([-0-9.eE+]+)\s*\]"
        Using sw As New StreamWriter(Path.ChangeExtension(FileIn, ".ply"))
            For Each Anello As Match In Regex.Matches(Json, "\[\s*" & Punto & "(\s*,\s*" & Punto & ")*\s*\]")
                sw.WriteLine("POLYLINE")
                For Each Pt As Match In Regex.Matches(Anello.Value, Punto)
                    sw.WriteLine(String.Format(CultureInfo.InvariantCulture, "{0,9:0.00}{1,9:0.00}", Double.Parse(Pt.Groups(1).Value, CultureInfo.InvariantCulture), Double.Parse(Pt.Groups(2).Value, CultureInfo.InvariantCulture)))
                Next
                sw.WriteLine("END")
            Next
        End Using
        Return 0
    End Function
End Module

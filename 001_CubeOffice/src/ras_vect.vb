' Vectorizes a raster image of the active document: the image is saved as bmpvect.bmp in the vect
' folder under ThpResDir, the external ras2vec.exe turns it into bmpvect.ply, and that file is
' read back as plan entities on a chosen layer at a fixed elevation. VettorizzaImmagine drives the
' sequence and picks between the two readers, which share the same parser. The readers treat each
' POLYLINE to END block as one traced path and map its coordinates into drawing units with the
' source raster's scale factors and origin. Files are exchanged only through fixed names in that
' folder, so the stale .ply and .bmp are deleted before each run.
Imports System.IO
Imports CubeDoc
Imports CubeDoc.Types

Public Class ras_vect

    ''' <summary>
    ''' Deleting the previous .ply first makes its existence after the run the only sign that the
    ''' converter produced output; a failed image save ends the call without a message.
    ''' </summary>
    Public Sub VettorizzaImmagine(ByVal idImg As Short, ByVal Tollerance As Single, ByVal PolyLine As Boolean, ByVal Layer As Short, ByVal Elevazione As Double)
        If File.Exists(ThpResDir & "\vect\bmpvect.ply") Then
            File.Delete(ThpResDir & "\vect\bmpvect.ply")
        End If

        If Not SalvaImgTemp(idImg) Then
            Exit Sub
        End If

        If File.Exists(ThpResDir & "\vect\ras2vec.exe") Then
            Dim proc As Process = Nothing

            Dim ProcessStartInfo As New ProcessStartInfo

            Cursor.Current = Cursors.WaitCursor

            Try
                ' Changes the process-wide current directory, which stays changed after the call,
                ' so the converter finds bmpvect.bmp by its relative name.
                Directory.SetCurrentDirectory(ThpResDir & "\vect")
                ProcessStartInfo.FileName = ThpResDir & "\vect\ras2vec.exe"
                ' Tolerance is forced to a dot decimal separator, so a comma culture that prints
                ' 0,5 still passes 0.5.
                ProcessStartInfo.Arguments = " -c -p -e " & Tollerance.ToString.Trim.Replace(",", ".") & " bmpvect.bmp"
                ProcessStartInfo.WindowStyle = ProcessWindowStyle.Hidden
                proc = Process.Start(ProcessStartInfo)
                ' Blocks the UI thread until the converter ends; the wait cursor is reset only on
                ' the error paths.
                proc.WaitForExit()

                If proc.HasExited Then

                    If File.Exists(ThpResDir & "\vect\bmpvect.ply") Then

                        If PolyLine = True Then
                            Call ImportaPLYPolylinee(Layer, idImg, Elevazione)
                        Else
                            Call ImportaPLYLinee(Layer, idImg, Elevazione)
                        End If

                    Else

                        MessageBox.Show(MsgLoader.GetMsg(2452), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Cursor.Current = Cursors.Default

                    End If

                    proc.Dispose()

                End If

            Catch ex As Exception
                MessageBox.Show(MsgLoader.GetMsg(1578) + vbCrLf & ex.Message, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                If proc IsNot Nothing Then proc.Dispose()
                Exit Sub
            End Try
        Else
            MessageBox.Show(MsgLoader.GetMsg(2453), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error) ' File non presente
            Cursor.Current = Cursors.Default
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Any exception from saving, including an invalid raster index, returns False and stops the
    ''' vectorization.
    ''' </summary>
    Private Function SalvaImgTemp(ByVal idImg As Short) As Boolean
        If File.Exists(ThpResDir & "\vect\bmpvect.bmp") Then
            File.Delete(ThpResDir & "\vect\bmpvect.bmp")
        End If

        Dim EntRaster As CubeEntRaster = getActiveDocument.GetEntRaster
        Try
            ' Backslashes in the path are swapped for the platform directory separator before
            ' saving in BMP format.
            EntRaster.EntRasterByIndex(idImg).Bmp.Save((ThpResDir & "\vect\bmpvect.bmp").Replace("\", IO.Path.DirectorySeparatorChar), System.Drawing.Imaging.ImageFormat.Bmp)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Turns each traced path into separate two-vertex Line entities, one per pair of consecutive
    ''' points, so n points give n - 1 lines and a one-point path gives none.
    ''' </summary>
    Private Sub ImportaPLYLinee(ByVal Layer As Short, ByVal idImg As Short, ByVal Elevazione As Double)
        Dim Doc As CubeDocument = getActiveDocument()
        Dim EntRaster As CubeEntRaster = Doc.GetEntRaster
        Dim EntCad As CubeEntDisPianta = Doc.GetEntDisPianta

        Dim svLine As String
        Dim ftmp As Boolean
        Dim npti As Short
        Dim vtmp(3000) As co2d
        Dim ntot As Integer = EntCad.GetCount
        Dim ix As Integer

        Using sr As StreamReader = New StreamReader(ThpResDir & "\vect\bmpvect.ply")
            While Not sr.EndOfStream

                svLine = sr.ReadLine

                ' Marker lines set the reading state and are never parsed as points; lines outside
                ' a POLYLINE...END block are ignored, and a block with no closing END creates
                ' nothing.
                If svLine = "POLYLINE" Then
                    ftmp = True
                    npti = 0
                Else
                    If svLine = "END" Then
                        ftmp = False
                        ' Only the first 2000 points of a path are stored, so the count is capped
                        ' before entities are built from vtmp.
                        If npti > 2000 Then npti = 2000
                        For ix = 1 To npti - 1
                            ntot += 1
                            Dim tmpent As CubeDoc.Types.Disegno = EntCad.AddNewEntityOfType(EntityTypeEnum.Line)

                            tmpent.Colore = -1
                            tmpent.TipoLin = -1
                            tmpent.Spessore = -1
                            tmpent.Layer = Layer
                            ReDim tmpent.Vertex(2)
                            ' Vertices use indices 1 and 2, matching the 1-based storage in vtmp.
                            tmpent.Num = 2

                            tmpent.Vertex(1).x = vtmp(ix).x
                            tmpent.Vertex(1).y = vtmp(ix).y
                            tmpent.Vertex(1).z = Elevazione

                            tmpent.Vertex(2).x = vtmp(ix + 1).x
                            tmpent.Vertex(2).y = vtmp(ix + 1).y
                            tmpent.Vertex(2).z = Elevazione

                            tmpent.Flag = 0
                        Next
                    End If

                    If ftmp Then
                        npti = npti + 1

                        If npti <= 2000 Then
                            Try
                                Dim ri As RasterImage = EntRaster.EntRasterByIndex(idImg)

                                ' Fixed-width record: the first 9 characters are X and the rest Y,
                                ' read with Val, which accepts a dot decimal separator whatever
                                ' the culture and stops at the first character it cannot read.
                                vtmp(npti).x = Val(svLine.Substring(0, 9))
                                vtmp(npti).y = Val(svLine.Substring(9))

                                ' Raster coordinates become drawing coordinates by scaling with
                                ' the image's X and Y factors and adding its origin.
                                vtmp(npti).x = (vtmp(npti).x * ri.FattScalaX) + ri.Origine.x
                                vtmp(npti).y = (vtmp(npti).y * ri.FattScalaY) + ri.Origine.y

                            Catch ex As Exception
                                ' A short line (Substring failing) or a bad raster index stores
                                ' the point as (0,0) instead of dropping it, so the point count
                                ' stays consistent.
                                vtmp(npti).x = 0
                                vtmp(npti).y = 0
                            End Try
                        End If
                    End If
                End If

            End While
        End Using

        vtmp = Nothing

    End Sub

    ''' <summary>
    ''' Same parsing as ImportaPLYLinee, but each path becomes a single Polyline entity holding all
    ''' its stored points (up to 2000), each at the given elevation.
    ''' </summary>
    Private Sub ImportaPLYPolylinee(ByVal Layer As Short, ByVal idImg As Short, ByVal Elevazione As Double)
        Dim Doc As CubeDocument = getActiveDocument()
        Dim EntRaster As CubeEntRaster = Doc.GetEntRaster
        Dim EntCad As CubeEntDisPianta = Doc.GetEntDisPianta

        Dim svLine As String
        Dim ftmp As Boolean
        Dim npti As Short
        Dim vtmp(3000) As co2d
        Dim ntot As Integer = EntCad.GetCount
        Dim ix As Integer

        Using sr As StreamReader = New StreamReader(ThpResDir & "\vect\bmpvect.ply")
            While Not sr.EndOfStream

                svLine = sr.ReadLine

                If svLine = "POLYLINE" Then
                    ftmp = True
                    npti = 0
                Else
                    If svLine = "END" Then
                        ftmp = False
                        If npti > 2000 Then npti = 2000


                        ntot += 1
                        Dim tmpent As CubeDoc.Types.Disegno = EntCad.AddNewEntityOfType(EntityTypeEnum.Polyline)

                        tmpent.Colore = -1
                        tmpent.TipoLin = -1
                        tmpent.Spessore = -1
                        tmpent.Layer = Layer

                        ' Vertex array is redimensioned to npti so points sit at 1..npti; an empty
                        ' block produces a polyline with Num 0.
                        ReDim tmpent.Vertex(npti)
                        tmpent.Num = npti

                        For ix = 1 To npti
                            tmpent.Vertex(ix).x = vtmp(ix).x
                            tmpent.Vertex(ix).y = vtmp(ix).y
                            tmpent.Vertex(ix).z = Elevazione
                        Next

                        tmpent.Flag = 0

                    End If

                    If ftmp Then
                        npti = npti + 1

                        If npti <= 2000 Then
                            Try
                                Dim ri As RasterImage = EntRaster.EntRasterByIndex(idImg)

                                vtmp(npti).x = Val(svLine.Substring(0, 9))
                                vtmp(npti).y = Val(svLine.Substring(9))

                                vtmp(npti).x = (vtmp(npti).x * ri.FattScalaX) + ri.Origine.x
                                vtmp(npti).y = (vtmp(npti).y * ri.FattScalaY) + ri.Origine.y

                            Catch ex As Exception
                                vtmp(npti).x = 0
                                vtmp(npti).y = 0
                            End Try
                        End If
                    End If
                End If

            End While
        End Using

        vtmp = Nothing

    End Sub


End Class

' Gives fast pixel access to a bitmap, and hatches a polygon with a pattern of segments read from
' a catalogue file. FastPixel copies a locked bitmap into a managed byte array, and GetPixel and
' SetPixel then work on that array until UnlockBits copies it back. The index formula they share
' is chosen in LockBits by finding a marker pixel that New wrote. fill_polygon takes a pattern's
' unit-cell segments, then rotates, scales and tiles them over the polygon's bounding box. It
' clips each copy against the polygon edges and returns the inside pieces as pairs of points. The
' two classes share no state.
Option Explicit On
Option Strict On

Imports CubeDoc.Types
Imports System.Drawing.Bitmap
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports System.Security

''' <summary>
''' Calls must run in order: New, LockBits, any number of GetPixel and SetPixel calls, then
''' UnlockBits. Edits exist only in Pixels until UnlockBits. Dispose disposes the bitmap passed to
''' New, so the caller must not use that bitmap afterwards.
''' </summary>
Public Class FastPixel : Implements IDisposable

    ' Input bitmap.
    Private source As Bitmap = Nothing

    ' Bitmap data.
    Private bitmapData As BitmapData = Nothing

    ''' <summary>
    ''' Holds the marker as read back in New, and becomes Color.Empty once LockBits has restored the
    ''' pixel. For indexed formats it keeps its default value, which equals Color.Empty.
    ''' </summary>
    Private ColorPix As Color
    ''' <summary>
    ''' Colour of the centre pixel before New marked it; LockBits writes it back into the buffer.
    ''' </summary>
    Private OrigPix As Color
    ''' <summary>
    ''' Selects the index formula (0, 1 or 2) that GetPixel and SetPixel both use; only LockBits
    ''' sets it.
    ''' </summary>
    Private ByteSeq As Int16
#Region "PrivateMember"
    ' Pixel data.
    Private Pixels As Byte()
    ''' <summary>
    ''' Bits per pixel from GetPixelFormatSize; Depth \ 8 is the byte count per pixel, e.g. 24 gives
    ''' 3.
    ''' </summary>
    Private Depth As Integer

    ' Total bytes in a row.
    Private Stride As Integer

    ' Image height and width.
    Private _Height As Integer
    Private _Width As Integer

#End Region

#Region "Public Property"

    Public Property Height() As Integer
        Set(ByVal Value As Integer)
            _Height = Value
        End Set
        Get
            Return _Height
        End Get
    End Property

    Public Property Width() As Integer
        Set(ByVal Value As Integer)
            _Width = Value
        End Set
        Get
            Return _Width
        End Get
    End Property

    Public Sub New(ByVal source As Bitmap)

        Me.source = source
        ' LockBits locks the rectangle built from Width and Height, and formulas 0 and 1 index
        ' with Width, so changing these properties after construction changes both.
        Me.Width = source.Width
        Me.Height = source.Height

        ' This writes a marker into the centre pixel of the caller's bitmap, and LockBits writes
        ' the original colour back. Indexed formats, which SetPixel rejects, are not marked.
        ' The colour is read back instead of being compared with Color.Gold, because a
        ' named colour never equals an ARGB colour of the same value. CInt rounds half to even
        ' (width 5 gives 2, width 7 gives 4), and LockBits uses the same expression, so both refer
        ' to the same pixel.
        If (source.PixelFormat And Imaging.PixelFormat.Indexed) = 0 Then
            Me.OrigPix = source.GetPixel(CInt(Me.Width / 2), CInt(Me.Height / 2))
            source.SetPixel(CInt(Me.Width / 2), CInt(Me.Height / 2), Color.Gold)
            Me.ColorPix = source.GetPixel(CInt(Me.Width / 2), CInt(Me.Height / 2))
        End If

    End Sub
#End Region

#Region "Public method"

    Public Sub LockBits()
        Try
            ' Get total bytes per pixel.
            Me.Depth = System.Drawing.Image.GetPixelFormatSize(Me.source.PixelFormat)
            ' Validate image format.
            If Me.Depth <> 8 And Me.Depth <> 24 And Me.Depth <> 32 Then
                ' Only 8, 24 and 32 bpp pass. The check runs before the bitmap is locked, so no
                ' UnlockBits is needed when it throws.
                Throw New ArgumentException(MsgLoader.GetMsg(2116))
            End If
            ' Lock bitmap and return bitmap data.
            Dim rect As New Rectangle(0, 0, Me.Width, Me.Height)
            ' The bitmap's own format is used, so the buffer follows that format's byte layout.
            ' ReadWrite lets UnlockBits write changes back.
            Me.bitmapData = Me.source.LockBits(rect, ImageLockMode.ReadWrite, Me.source.PixelFormat)

            ' Get scan line.
            Me.Stride = Me.bitmapData.Stride

            Dim scan0 As IntPtr = Me.bitmapData.Scan0

            ' Stride * Height covers every row with its padding, e.g. 24 bpp, width 5 and height 4
            ' with stride 16 give 64 bytes.
            ReDim Me.Pixels(Me.Stride * Me.Height - 1)
            Runtime.InteropServices.Marshal.Copy(scan0, Me.Pixels, 0, Me.Pixels.Length)

            Me.ByteSeq = 0
            ' Unless the format is indexed, the centre pixel was written through Bitmap.SetPixel in New. Here it is read with
            ' each index formula in turn until the read matches. 0 assumes rows with no padding, 1
            ' assumes one padding byte per row, and 2 uses the stride. For example, at 24 bpp and
            ' width 5 a row holds 15 bytes, so a stride of 16 matches 1. At width 6 a row holds 18
            ' bytes, and a stride of 20 falls through to 2.
            If Me.ColorPix <> Me.GetPixel(CInt(Me.Width / 2), CInt(Me.Height / 2)) Then
                Me.ByteSeq = 1    'Y = X+1
                If Me.ColorPix <> Me.GetPixel(CInt(Me.Width / 2), CInt(Me.Height / 2)) Then
                    ' For indexed formats ColorPix is still Color.Empty, which no colour built by
                    ' FromArgb equals, so both checks fail and the stride formula is kept. A
                    ' second LockBits call also finds ColorPix empty and ends the same way.
                    Me.ByteSeq = 2  'Y = W*2 + 1
                End If
            End If
            ' The restore goes into Pixels only, so the bitmap gets its original centre colour
            ' back only when UnlockBits copies the buffer.
            If Me.ColorPix <> Color.Empty Then
                Me.SetPixel(CInt(Me.Width / 2), CInt(Me.Height / 2), Me.OrigPix)
                Me.ColorPix = Color.Empty
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Public Sub UnlockBits()
        ' LockBits must have succeeded first; otherwise bitmapData is Nothing and this line fails.
        Dim scan0 As IntPtr = Me.bitmapData.Scan0
        Try

            ' The whole buffer is written back, including SetPixel edits and the restored centre
            ' pixel; unlocking without this copy would drop them.
            Runtime.InteropServices.Marshal.Copy(Me.Pixels, 0, scan0, Me.Pixels.Length)
            Me.source.UnlockBits(Me.bitmapData)

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    Public Function GetPixel(ByVal x As Integer, ByVal y As Integer) As Color
        Dim clr As Color = Color.Empty

        ' Get color components count.
        Dim cCount As Integer = Me.Depth \ 8

        ' Get start index of the specified pixel.
        Dim i As Integer

        Select Case Me.ByteSeq
            Case 0
                ' Assumes rows without padding, e.g. 32 bpp, width 10, pixel (3,2): (2*10+3)*4 =
                ' 92.
                i = ((y * Me.Width) + x) * cCount
            Case 1 ' Y  = X + 1
                ' Adds one byte per preceding row, e.g. 24 bpp, width 5, stride 16, pixel (2,2):
                ' (10+2)*3+2 = 38, which equals 2*16+2*3.
                i = ((y * Me.Width) + x) * cCount + y
            Case 2 ' Y = W * 2 + 1
                ' Uses the real row length, giving 38 for the same example.
                i = (y * Me.Stride) + (x * cCount)
        End Select

        ' Throws when fewer than cCount bytes remain from i, e.g. a 100-byte buffer with cCount 3
        ' allows i up to 97.
        If i > Pixels.Length - cCount Then
            Throw New IndexOutOfRangeException()
        End If

        ' In memory the bytes run blue, green, red, alpha.
        If Depth = 32 Then  ' For 32 bpp get Red, Green, Blue and Alpha.
            Dim b As Byte = Me.Pixels(i)
            Dim g As Byte = Me.Pixels(i + 1)
            Dim r As Byte = Me.Pixels(i + 2)
            Dim a As Byte = Me.Pixels(i + 3) ' a
            clr = Color.FromArgb(a, r, g, b)
        End If
        If Depth = 24 Then  ' For 24 bpp get Red, Green and Blue.
            Dim b As Byte = Me.Pixels(i)
            Dim g As Byte = Me.Pixels(i + 1)
            Dim r As Byte = Me.Pixels(i + 2)
            clr = Color.FromArgb(r, g, b)
        End If
        ' The byte is used for all three channels, so the result is a grey of that value; no
        ' palette is consulted.
        If Depth = 8 Then   ' For 8 bpp get color value (Red, Green and Blue values are the same).
            Dim c As Byte = Me.Pixels(i)
            clr = Color.FromArgb(c, c, c)
        End If
        Return clr
    End Function

    ' Set the color of the specified pixel.
    Public Sub SetPixel(ByVal x As Integer, ByVal y As Integer, ByVal color As Color)
        ' Get color components count.
        Dim cCount As Integer = Me.Depth \ 8

        ' Get start index of the specified pixel.
        Dim i As Integer
        ' Uses the same formula selection as GetPixel but has no range check. An index past the
        ' end throws on the array write, after any earlier bytes of the pixel are already written.
        Select Case Me.ByteSeq
            Case 0
                i = ((y * Me.Width) + x) * cCount
            Case 1
                i = ((y * Me.Width) + x) * cCount + y
            Case 2
                i = (y * Me.Stride) + (x * cCount)
        End Select
        If Depth = 32 Then ' For 32 bpp set Red, Green, Blue and Alpha.
            Me.Pixels(i) = color.B
            Me.Pixels(i + 1) = color.G
            Me.Pixels(i + 2) = color.R
            Me.Pixels(i + 3) = color.A
        End If
        If Depth = 24 Then ' For 24 bpp set Red, Green and Blue.
            Me.Pixels(i) = color.B
            Me.Pixels(i + 1) = color.G
            Me.Pixels(i + 2) = color.R
        End If
        If Depth = 8 Then ' For 8 bpp set color value (Red, Green and Blue values are the same).
            ' Only the blue channel is stored, so a grey read back from GetPixel round-trips
            ' unchanged.
            Me.Pixels(i) = color.B
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Makes repeated Dispose calls do nothing after the first.
    ''' </summary>
    Private disposedValue As Boolean

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            ' Dispose does not unlock or copy the buffer back, so UnlockBits must run first for
            ' edits to reach the bitmap.
            Me.source.Dispose()
            Me.bitmapData = Nothing
            Erase Me.Pixels
        End If
        Me.disposedValue = True
    End Sub


    Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
End Class

''' <summary>
''' Holds the pattern cell size and rotation that fill_polygon applies.
''' </summary>
Public Class fillPolygon

    ''' <summary>
    ''' Side of the pattern cell in drawing units. It is also the grid step and part of the
    ''' bounding-box margin.
    ''' </summary>
    Private _scale_pattern As Single
    ''' <summary>
    ''' Number of quarter turns: 1 to 3 rotate; 0, negatives and values above 3 give no turn.
    ''' </summary>
    Private _angle_pattern As Short
    Public Sub New()
        MyBase.New()
    End Sub

    Public Property scale_pattern() As Single
        Set(ByVal Value As Single)
            _scale_pattern = Value
        End Set
        Get
            Return _scale_pattern
        End Get
    End Property

    Public Property angle_pattern() As Short
        Set(ByVal Value As Short)
            _angle_pattern = Value
        End Set
        Get
            Return _angle_pattern
        End Get
    End Property


    ''' <summary>
    ''' vertex arrays are read from index 1 to nvert. Output points start at index 1, and points
    ''' 2k-1 and 2k form segment k, so nline is always even. It returns True only when at least one
    ''' segment was produced. nvert is ByVal, so closing the polygon does not change the caller's
    ''' count.
    ''' </summary>
    Public Function fill_polygon(ByVal Pattern As Short, ByVal vertex_x() As Double, ByVal vertex_y() As Double, ByVal nvert As Short, ByRef line_x() As Double, ByRef line_y() As Double, ByRef nline As Integer) As Boolean

        Dim P_vertex() As co2d

        Dim xx1, xx2, yy1, yy2, xmax, xmin, ymax, ymin, x, y As Double
        Dim S1, S2 As co2d
        Dim Flag_S1_IN, Flag_all_S_IN As Boolean

        Dim i, w, dim_int, dim_line As Integer
        Dim v As Short
        Dim V_int() As co2d
        Dim st As String

        ' This and the other returns before nline is reset leave line_x, line_y and nline as the
        ' caller passed them.
        If nvert < 3 Then Return (False)
        If Pattern = 0 Then Return (False)

        Dim theCAD As New ThpCAD

        Dim objReader As System.IO.StreamReader

        ' leggo e memorizzo un pattern
        Try
            ' The pattern catalogue is read from the resource directory with the system's default
            ' encoding.
            objReader = New System.IO.StreamReader(var_global.ThpResDir & "\campit.cat", System.Text.Encoding.Default)

        Catch ex As Exception
            ' A missing or unreadable catalogue shows a warning and gives False.
            MessageBox.Show(MsgLoader.GetMsg(2117), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            theCAD = Nothing
            Return (False)
        End Try

        ' Set once the header for Pattern is seen; the next header after that ends the read.
        Dim trovato As Boolean = False

        Dim n_ele As Short = 0
        ' vert is used from index 1; index 0 stays unused.
        Dim vert(0) As co2d
        While Not objReader.EndOfStream
            st = objReader.ReadLine
            If st.StartsWith("#") And trovato = True Then
                Exit While
            End If
            If trovato Then
                var_global.estrai(",", st)
                ' Each data line adds one segment as two points. For example, "0,0,1,1" as the
                ' first line gives n_ele 2, vert(1) = (0,0) and vert(2) = (1,1).
                n_ele = CShort(n_ele + 2)
                ReDim Preserve vert(n_ele)
                vert(n_ele - 1).x = Val(var_global.StrEstr(0))
                vert(n_ele - 1).y = Val(var_global.StrEstr(1))
                vert(n_ele).x = Val(var_global.StrEstr(2))
                vert(n_ele).y = Val(var_global.StrEstr(3))
            End If
            If st.StartsWith("#") And trovato = False Then
                ' Every "#" is removed from a header, and its first field is compared numerically
                ' with Pattern, e.g. "#12" matches Pattern 12.
                st = st.Replace("#", "")
                var_global.estrai(",", st)
                If Val(var_global.StrEstr(0)) = Pattern Then
                    trovato = True
                End If
            End If
        End While
        objReader.Close()
        objReader.Dispose()

        ' Either no header matched Pattern or it had no data lines.
        If n_ele = 0 Then Return (False)

        '*****************************************************
        '** ruoto il pattern e lo riscalo                   **
        '*****************************************************
        Dim X1ruot, Y1ruot, alfa As Double

        If angle_pattern > 0 Then
            If angle_pattern = 1 Then alfa = Math.PI / 2
            If angle_pattern = 2 Then alfa = Math.PI
            If angle_pattern = 3 Then alfa = Math.PI * 1.5
            ' Values above 3 give an angle of 0, so the points are only shifted and rounded.
            If angle_pattern > 3 Then alfa = 0

            For i = 1 To n_ele
                vert(i).x = vert(i).x - 0.5
                vert(i).y = vert(i).y - 0.5

                ' Rotates clockwise about the cell centre (0.5, 0.5). For a quarter turn, (1, 0.5)
                ' becomes (0.5, 0).
                X1ruot = 0.5 + vert(i).x * Math.Cos(alfa) + vert(i).y * Math.Sin(alfa)
                Y1ruot = 0.5 - vert(i).x * Math.Sin(alfa) + vert(i).y * Math.Cos(alfa)
                ' Rounding to three decimals removes residues such as Math.Cos(Math.PI / 2), which
                ' is about 6E-17 rather than 0.
                vert(i).x = Val(var_global.MyOutFormat(CObj(X1ruot), "0.000", 0))
                vert(i).y = Val(var_global.MyOutFormat(CObj(Y1ruot), "0.000", 0))

            Next
        End If
        For i = 1 To n_ele
            ' Scales the unit-cell coordinates to the cell size.
            vert(i).x = vert(i).x * scale_pattern
            vert(i).y = vert(i).y * scale_pattern
        Next

        ReDim P_vertex(nvert)

        For i = 1 To nvert
            P_vertex(i).x = vertex_x(i)
            P_vertex(i).y = vertex_y(i)
        Next i


        ' Closes the polygon by repeating the first vertex, so the edge loop below also tests the
        ' closing edge.
        If P_vertex(1).x <> P_vertex(nvert).x Or P_vertex(1).y <> P_vertex(nvert).y Then
            nvert = CShort(nvert + 1)
            ReDim Preserve P_vertex(nvert)
            P_vertex(nvert) = P_vertex(1)
        End If


        Call find_max_min(P_vertex, nvert, xmax, xmin, ymax, ymin)

        ' Widens the box by one cell plus Teta on each side, so tiles overlapping the edges are
        ' also generated.
        xmax = xmax + scale_pattern + var_global.Teta
        xmin = xmin - scale_pattern - var_global.Teta
        ymax = ymax + scale_pattern + var_global.Teta
        ymin = ymin - scale_pattern - var_global.Teta

        '****************************************          
        'inizializzazione array        
        '****************************************          
        nline = 0

        '--------inizio sezione del poligono con quadrilaterali        

        dim_int = 100
        ' V_int(0) receives each raw intersection, and indexes 1 to num_int hold the accepted
        ' ones.
        ReDim V_int(dim_int)


        dim_line = 1000
        ReDim line_x(dim_line)

        ReDim line_y(dim_line)

        Dim num_int As Short

        ' Cell origins advance only when scale_pattern is positive. With a box from 0 to 10 and a
        ' step of 2, x takes 0, 2, … 10.
        For x = xmin To xmax Step scale_pattern
            For y = ymin To ymax Step scale_pattern

                ' n_ele is even, so this is the number of pattern segments.
                For w = 1 To CInt(n_ele / 2)

                    Flag_S1_IN = False
                    Flag_all_S_IN = False

                    xx1 = x + vert(w * 2 - 1).x
                    yy1 = y + vert(w * 2 - 1).y
                    S1.x = xx1
                    S1.y = yy1
                    xx2 = x + vert(w * 2).x
                    yy2 = y + vert(w * 2).y
                    S2.x = xx2
                    S2.y = yy2

                    num_int = 0

                    For i = 1 To nvert - 1

                        ' The cheap straddle test runs first, and the intersection point is
                        ' computed only when it passes.
                        If segment_intersect(S1.x, S1.y, S2.x, S2.y, P_vertex(i).x, P_vertex(i).y, P_vertex(i + 1).x, P_vertex(i + 1).y) = True Then
                            theCAD.intersection(S1.x, S1.y, S2.x, S2.y, P_vertex(i).x, P_vertex(i).y, P_vertex(i + 1).x, P_vertex(i + 1).y, V_int(0).x, V_int(0).y)
                            ' A result of exactly (0,0) is not counted as an intersection.
                            If V_int(0).x <> 0 Or V_int(0).y <> 0 Then
                                num_int = CShort(num_int + 1)
                                If num_int > dim_int Then
                                    dim_int = dim_int + 100
                                    ReDim Preserve V_int(dim_int)
                                End If
                                V_int(num_int).x = V_int(0).x
                                V_int(num_int).y = V_int(0).y
                            End If
                        End If
                    Next

                    ' Trims V_int to the accepted points so sort_inter sees only them.
                    ReDim Preserve V_int(num_int)

                    ' v is 0 for no crossing, 1 for an odd count and 2 for an even count above
                    ' zero.
                    If num_int = 0 Then
                        v = 0
                    ElseIf (num_int Mod 2) <> 0 Then
                        v = 1
                    ElseIf (num_int Mod 2) = 0 Then
                        v = 2
                    End If


                    ' A PtoInside result above 1 marks S1 as inside.
                    If CubeDoc.CubeGeomUtils.PtoInside(P_vertex, CInt(nvert), S1.x, S1.y, var_global.Teta) > 1 Then Flag_S1_IN = True
                    ' After these three lines Flag_all_S_IN tells whether S2 is inside: an even
                    ' number of crossings keeps S1's side, and an odd number flips it.
                    If v = 0 Or v = 2 Then Flag_all_S_IN = Flag_S1_IN
                    If v = 1 And Flag_S1_IN Then Flag_all_S_IN = False
                    If v = 1 And Flag_S1_IN = False Then Flag_all_S_IN = True

                    Select Case v

                        Case 0

                            ' Without crossings, a segment whose start is inside lies wholly
                            ' inside and is emitted unchanged.
                            If Flag_S1_IN And Flag_all_S_IN Then
                                nline = nline + 2
                                If nline > dim_line Then
                                    dim_line = dim_line + 1000
                                    ReDim Preserve line_x(dim_line)
                                    ReDim Preserve line_y(dim_line)
                                End If

                                line_x(nline - 1) = S1.x
                                line_y(nline - 1) = S1.y
                                line_x(nline) = S2.x
                                line_y(nline) = S2.y

                            End If

                        Case 1

                            ' S1 is inside and S2 outside, so the pieces are S1 to V1, then V2 to
                            ' V3 and so on. For example, with 3 crossings, 4 points are added:
                            ' (V2,V3) and then (S1,V1).
                            If Flag_S1_IN And Not Flag_all_S_IN Then
                                nline = nline + num_int + 1
                                If nline > dim_line Then
                                    dim_line = dim_line + 1000
                                    ReDim Preserve line_x(dim_line)
                                    ReDim Preserve line_y(dim_line)
                                End If


                                If num_int > 2 Then sort_inter(S1, V_int, num_int)

                                For i = 2 To num_int
                                    line_x(nline - num_int + i - 2) = V_int(i).x
                                    line_y(nline - num_int + i - 2) = V_int(i).y
                                Next i
                                line_x(nline - 1) = S1.x
                                line_y(nline - 1) = S1.y
                                line_x(nline) = V_int(1).x
                                line_y(nline) = V_int(1).y

                            End If

                            ' S1 is outside and S2 inside, so the pieces are V1 to V2, and so on,
                            ' then V(num_int) to S2. For example, with 3 crossings, the points are
                            ' V1, V2, V3 and S2.
                            If Not Flag_S1_IN And Flag_all_S_IN Then
                                nline = nline + num_int + 1
                                If nline > dim_line Then
                                    dim_line = dim_line + 1000
                                    ReDim Preserve line_x(dim_line)
                                    ReDim Preserve line_y(dim_line)
                                End If


                                If num_int > 2 Then sort_inter(S1, V_int, num_int)

                                For i = 1 To num_int - 1
                                    line_x(nline - num_int + i - 1) = V_int(i).x
                                    line_y(nline - num_int + i - 1) = V_int(i).y
                                Next i
                                line_x(nline - 1) = V_int(num_int).x
                                line_y(nline - 1) = V_int(num_int).y
                                line_x(nline) = S2.x
                                line_y(nline) = S2.y

                            End If

                        Case 2

                            ' Both ends are outside, so consecutive sorted crossings pair up: V1
                            ' to V2, V3 to V4, and so on.
                            If Not Flag_S1_IN And Not Flag_all_S_IN Then

                                sort_inter(S1, V_int, num_int)

                                nline = nline + num_int
                                If nline > dim_line Then
                                    dim_line = dim_line + 1000
                                    ReDim Preserve line_x(dim_line)
                                    ReDim Preserve line_y(dim_line)
                                End If

                                For i = 1 To num_int
                                    line_x(nline - num_int + i) = V_int(i).x
                                    line_y(nline - num_int + i) = V_int(i).y
                                Next i

                            End If

                            ' Both ends are inside, so the pieces are S1 to V1, the middle pairs,
                            ' and V(num_int) to S2. For example, with 2 crossings, the points are
                            ' S1, V1, V2 and S2.
                            If Flag_S1_IN And Flag_all_S_IN Then

                                sort_inter(S1, V_int, num_int)

                                nline = nline + num_int + 2
                                If nline > dim_line Then
                                    dim_line = dim_line + 1000
                                    ReDim Preserve line_x(dim_line)
                                    ReDim Preserve line_y(dim_line)
                                End If

                                For i = 2 To num_int - 1
                                    line_x(nline - num_int - 1 + i) = V_int(i).x
                                    line_y(nline - num_int - 1 + i) = V_int(i).y
                                Next i

                                line_x(nline - num_int - 1) = S1.x
                                line_y(nline - num_int - 1) = S1.y
                                line_x(nline - num_int) = V_int(1).x
                                line_y(nline - num_int) = V_int(1).y
                                line_x(nline - 1) = V_int(num_int).x
                                line_y(nline - 1) = V_int(num_int).y
                                line_x(nline) = S2.x
                                line_y(nline) = S2.y

                            End If

                    End Select

                    ' Restores the scratch array to 101 entries for the next segment.
                    dim_int = 100
                    ReDim V_int(dim_int)

                Next w
            Next y
        Next x

        '------fine sezione di linee con quadrilatero----------
        ReDim Preserve line_x(nline)
        ' Trims both outputs to nline, leaving index 0 unused.
        ReDim Preserve line_y(nline)

        theCAD = Nothing

        If nline > 0 Then
            Return True
        Else
            ' With no segments, both outputs become one-element arrays and nline stays 0.
            line_x = New Double(0) {}
            line_y = New Double(0) {}
            Return False
        End If

    End Function

    ''' <summary>
    ''' vertex is read from index 1; the extremes start at vertex(1) and are widened by every later
    ''' vertex.
    ''' </summary>
    Private Sub find_max_min(ByVal vertex() As co2d, ByVal nvert As Short, ByRef max_x As Double, ByRef min_x As Double, ByRef max_y As Double, ByRef min_y As Double)
        Dim i As Integer
        max_x = vertex(1).x
        min_x = vertex(1).x
        max_y = vertex(1).y
        min_y = vertex(1).y
        For i = 1 To nvert
            If vertex(i).x > max_x Then max_x = vertex(i).x
            If vertex(i).x < min_x Then min_x = vertex(i).x
            If vertex(i).y > max_y Then max_y = vertex(i).y
            If vertex(i).y < min_y Then min_y = vertex(i).y
        Next i

    End Sub

    ''' <summary>
    ''' Arrays are references, so although inter is ByVal the caller's V_int is reordered in place.
    ''' Points 1 to num_int end up in order of increasing distance from v1.
    ''' </summary>
    Private Sub sort_inter(ByVal v1 As co2d, ByVal inter() As co2d, ByVal num_int As Short)

        Dim i, j As Integer
        Dim dist() As Double
        Dim intermed As co2d
        Dim dtemp As Double
        ReDim dist(num_int)

        For i = 1 To num_int
            dist(i) = Math.Sqrt(Math.Pow((v1.x - inter(i).x), 2) + Math.Pow((v1.y - inter(i).y), 2))
        Next

        ' Exchange sort: each position i takes the nearest remaining point, and the distances are
        ' swapped with their points so they stay paired.
        For i = 1 To num_int - 1
            For j = i + 1 To num_int
                If dist(j) < dist(i) Then
                    intermed = inter(i)
                    inter(i) = inter(j)
                    inter(j) = intermed
                    dtemp = dist(i)
                    dist(i) = dist(j)
                    dist(j) = dtemp
                End If
            Next j
        Next i
    End Sub

    ''' <summary>
    ''' Returns True when each segment's endpoints lie on opposite sides of the other segment's
    ''' line, or touch it. For example, (0,0)-(2,2) and (0,2)-(2,0) pass both tests.
    ''' </summary>
    Private Function segment_intersect(ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double, ByVal X3 As Double, ByVal Y3 As Double, ByVal X4 As Double, ByVal Y4 As Double) As Boolean

        Dim res_int1, res_int2 As Boolean

        ' A vertical first segment only needs X3 and X4 on opposite sides of x = X1, and a
        ' horizontal one compares Y values against Y1.
        If X1 = X2 Then
            res_int1 = (X3 <= X1 And X4 >= X1) Or (X3 >= X1 And X4 <= X1)
        ElseIf Y1 = Y2 Then
            res_int1 = (Y3 <= Y1 And Y4 >= Y1) Or (Y3 >= Y1 And Y4 <= Y1)
        Else

            ' Compares the cross products of the two endpoints of the other segment: opposite
            ' signs, or a zero, mean the line is straddled or touched.
            res_int1 = ((X3 - X1) * (Y2 - Y1) >= (Y3 - Y1) * (X2 - X1) And _
                            (X4 - X1) * (Y2 - Y1) <= (Y4 - Y1) * (X2 - X1)) _
                Or ((X3 - X1) * (Y2 - Y1) <= (Y3 - Y1) * (X2 - X1) And _
                            (X4 - X1) * (Y2 - Y1) >= (Y4 - Y1) * (X2 - X1))
        End If


        If X3 = X4 Then
            res_int2 = (X1 <= X3 And X2 >= X3) Or (X1 >= X3 And X2 <= X3)
        ElseIf Y3 = Y4 Then
            res_int2 = (Y1 <= Y3 And Y2 >= Y3) Or (Y1 >= Y3 And Y2 <= Y3)
        Else

            res_int2 = ((X1 - X3) * (Y4 - Y3) >= (Y1 - Y3) * (X4 - X3) And _
                                (X2 - X3) * (Y4 - Y3) <= (Y2 - Y3) * (X4 - X3)) _
                Or ((X1 - X3) * (Y4 - Y3) <= (Y1 - Y3) * (X4 - X3) And _
                                (X2 - X3) * (Y4 - Y3) >= (Y2 - Y3) * (X4 - X3))

        End If

        ' Both straddle tests must pass, since passing only one means the lines cross outside a
        ' segment.
        Return (res_int1 And res_int2)

    End Function

End Class

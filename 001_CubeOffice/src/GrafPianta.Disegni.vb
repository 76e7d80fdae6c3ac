' Draws the marker symbol of one CubePuntoTopo onto a Graphics surface supplied by the caller, as
' part of the GrafPianta partial class. DisegnaSimboloPuntoTopo reads the point's symbol code,
' size and rotation from the active document. It builds world-space vertices around the given
' PosX, PosY and converts each one through RealToScreenX and RealToScreenY before stroking it with
' the given pen. Codes 1 to 15 are built-in shapes made of crosses, circles, squares, triangles
' and star rays, codes above 100 take their segments from the point's own vertex list, and every
' other code draws nothing. Every rotation maps the local up direction to (sin r, cos r), so the
' built-in and custom shapes turn the same way.
Imports CubeDoc.Types
Imports CubeDoc
Imports Microsoft.Win32
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Math

Partial Public Class GrafPianta


    ''' <summary>
    ''' Strokes the symbol of the point at index idxP, centred on the world position (PosX, PosY),
    ''' into BufferGraphic with Penna. Nothing is filled: every shape is drawn as outlines or
    ''' separate segments with the caller's pen. The caller keeps ownership of the pen and the
    ''' Graphics, and neither is disposed here.
    ''' </summary>
    Public Sub DisegnaSimboloPuntoTopo(ByVal idxP As Integer, ByVal Penna As Pen, ByVal PosX As Double, ByVal PosY As Double, ByVal BufferGraphic As Graphics)
        ' The point is looked up in the active document on every call, so idxP must index that
        ' document's point list.
        Dim Doc As CubeDocument = getActiveDocument()
        Dim tLayers As CubeLayers = Doc.GetLayers()
        ' Only Simbolo, DimSimb, RotSimb and VertSimb are read from the point. The position comes
        ' from PosX and PosY, so the symbol can be drawn somewhere other than the point's stored
        ' coordinates.
        Dim Pt As CubeDoc.CubePuntoTopo = Doc.GetPuntiTopo().PointByIndex(idxP)
        ' DimSimb is a world-space size, usually the full length of an arm or the diameter, and
        ' RotSimb goes straight into Math.Sin and Math.Cos, so it is in radians. An offset of
        ' length L at angle a is (L*sin a, L*cos a): with a = 0 it points along +Y, and with a =
        ' π/2 it points along +X.
        Select Case Pt.Simbolo
            ' Two segments of length DimSimb cross at the centre. For example, with DimSimb = 2
            ' and RotSimb = 0, points 0 and 1 are (PosX, PosY-1) and (PosX, PosY+1), and points 2
            ' and 3 are (PosX-1, PosY) and (PosX+1, PosY). A rotation of π/4 turns both arms by 45
            ' degrees.
            Case 1 'Croce
                Dim linePoints(3) As Point
                linePoints(0).X = RealToScreenX(PosX - Pt.DimSimb * 0.5 * Math.Sin(Pt.RotSimb))
                linePoints(0).Y = RealToScreenY(PosY - Pt.DimSimb * 0.5 * Math.Cos(Pt.RotSimb))
                linePoints(1).X = RealToScreenX(PosX + Pt.DimSimb * 0.5 * Math.Sin(Pt.RotSimb))
                linePoints(1).Y = RealToScreenY(PosY + Pt.DimSimb * 0.5 * Math.Cos(Pt.RotSimb))
                linePoints(2).X = RealToScreenX(PosX - Pt.DimSimb * 0.5 * Math.Sin(Pt.RotSimb + Math.PI * 0.5))
                linePoints(2).Y = RealToScreenY(PosY - Pt.DimSimb * 0.5 * Math.Cos(Pt.RotSimb + Math.PI * 0.5))
                linePoints(3).X = RealToScreenX(PosX + Pt.DimSimb * 0.5 * Math.Sin(Pt.RotSimb + Math.PI * 0.5))
                linePoints(3).Y = RealToScreenY(PosY + Pt.DimSimb * 0.5 * Math.Cos(Pt.RotSimb + Math.PI * 0.5))
                ' The loop draws the pairs (0,1) and (2,3) as separate lines. A single DrawLines
                ' call would also join point 1 to point 2.
                For i As Integer = 0 To 3 Step 2
                    BufferGraphic.DrawLine(Penna, linePoints(i), linePoints(i + 1))
                Next
            ' The circle is drawn only when DimSimb*FattScreen, the value passed as its on-screen
            ' width and height, is strictly between 1 and 100000. For example, DimSimb = 0.5 with
            ' FattScreen = 4 gives 2 and the circle is drawn, while FattScreen = 2 gives exactly 1
            ' and it is skipped. The circle ignores RotSimb because rotation does not change it.
            Case 2 'circoletto
                If (Pt.DimSimb * FattScreen > 1.0 And Pt.DimSimb * FattScreen < 100000) Then
                    ' The bounding-box corner passed is the world corner with the smaller X and
                    ' the larger Y, offset by half the diameter from the centre. Its width and
                    ' height are scaled by FattScreen directly instead of going through the
                    ' coordinate conversion.
                    BufferGraphic.DrawEllipse(Penna, RealToScreenX(PosX - Pt.DimSimb * 0.5), RealToScreenY(PosY + Pt.DimSimb * 0.5), CSng(Pt.DimSimb * FattScreen), CSng(Pt.DimSimb * FattScreen))
                End If
            ' The three vertices lie on a circle of radius DimSimb/2, spaced 120 degrees apart and
            ' starting at RotSimb. With DimSimb = 2 and RotSimb = 0 the offsets are (0, 1),
            ' (0.866, -0.5) and (-0.866, -0.5), an equilateral triangle with its apex toward +Y
            ' and a side of about 1.732.
            Case 3 'triangolo vuoto
                Dim linePoints(3) As Point
                linePoints(0).X = RealToScreenX(PosX + Pt.DimSimb * 0.5 * Math.Sin(Pt.RotSimb))
                linePoints(0).Y = RealToScreenY(PosY + Pt.DimSimb * 0.5 * Math.Cos(Pt.RotSimb))
                linePoints(1).X = RealToScreenX(PosX + Pt.DimSimb * 0.5 * Math.Sin(Pt.RotSimb + Math.PI * 2.0 / 3.0))
                linePoints(1).Y = RealToScreenY(PosY + Pt.DimSimb * 0.5 * Math.Cos(Pt.RotSimb + Math.PI * 2.0 / 3.0))
                linePoints(2).X = RealToScreenX(PosX + Pt.DimSimb * 0.5 * Math.Sin(Pt.RotSimb + Math.PI * 4.0 / 3.0))
                linePoints(2).Y = RealToScreenY(PosY + Pt.DimSimb * 0.5 * Math.Cos(Pt.RotSimb + Math.PI * 4.0 / 3.0))
                linePoints(3).X = RealToScreenX(PosX + Pt.DimSimb * 0.5 * Math.Sin(Pt.RotSimb))
                ' The fourth point repeats the first, so DrawLines closes the outline back to the
                ' apex.
                linePoints(3).Y = RealToScreenY(PosY + Pt.DimSimb * 0.5 * Math.Cos(Pt.RotSimb))
                BufferGraphic.DrawLines(Penna, linePoints)
            ' This builds a square of side DimSimb. The corners sit at DimSimb*0.70710677 (about
            ' √2/2) from the centre, at 45, 135, 225 and 315 degrees plus RotSimb. With DimSimb =
            ' 2 and RotSimb = 0 the minus signs give corner offsets (-1,-1), (-1,1), (1,1) and
            ' (1,-1).
            Case 4 'triangolo pieno
                Dim linePoints(4) As Point
                linePoints(0).X = RealToScreenX(PosX - Pt.DimSimb * 0.70710677F * Math.Sin(Math.PI / 4.0 + Pt.RotSimb))
                linePoints(0).Y = RealToScreenY(PosY - Pt.DimSimb * 0.70710677F * Math.Cos(Math.PI / 4.0 + Pt.RotSimb))
                linePoints(1).X = RealToScreenX(PosX - Pt.DimSimb * 0.70710677F * Math.Sin(Math.PI * 3.0 / 4.0 + Pt.RotSimb))
                linePoints(1).Y = RealToScreenY(PosY - Pt.DimSimb * 0.70710677F * Math.Cos(Math.PI * 3.0 / 4.0 + Pt.RotSimb))
                linePoints(2).X = RealToScreenX(PosX - Pt.DimSimb * 0.70710677F * Math.Sin(Math.PI * 5.0 / 4.0 + Pt.RotSimb))
                linePoints(2).Y = RealToScreenY(PosY - Pt.DimSimb * 0.70710677F * Math.Cos(Math.PI * 5.0 / 4.0 + Pt.RotSimb))
                linePoints(3).X = RealToScreenX(PosX - Pt.DimSimb * 0.70710677F * Math.Sin(Math.PI * 7.0 / 4.0 + Pt.RotSimb))
                linePoints(3).Y = RealToScreenY(PosY - Pt.DimSimb * 0.70710677F * Math.Cos(Math.PI * 7.0 / 4.0 + Pt.RotSimb))
                ' Copying corner 0 into the fifth slot closes the square in a single DrawLines
                ' call.
                linePoints(4) = linePoints(0)
                BufferGraphic.DrawLines(Penna, linePoints)
            ' The same guarded circle as code 2 is drawn, then the same cross as code 1. The cross
            ' arms reach exactly to the circle, since both span DimSimb.
            Case 5 'quadrato vuoto
                If (Pt.DimSimb * FattScreen > 1.0 And Pt.DimSimb * FattScreen < 100000) Then
                    BufferGraphic.DrawEllipse(Penna, RealToScreenX(PosX - Pt.DimSimb * 0.5), RealToScreenY(PosY + Pt.DimSimb * 0.5), CSng(Pt.DimSimb * FattScreen), CSng(Pt.DimSimb * FattScreen))
                End If
                Dim linePoints(3) As Point
                linePoints(0).X = RealToScreenX(PosX - Pt.DimSimb * 0.5 * Math.Sin(Pt.RotSimb))
                linePoints(0).Y = RealToScreenY(PosY - Pt.DimSimb * 0.5 * Math.Cos(Pt.RotSimb))
                linePoints(1).X = RealToScreenX(PosX + Pt.DimSimb * 0.5 * Math.Sin(Pt.RotSimb))
                linePoints(1).Y = RealToScreenY(PosY + Pt.DimSimb * 0.5 * Math.Cos(Pt.RotSimb))
                linePoints(2).X = RealToScreenX(PosX - Pt.DimSimb * 0.5 * Math.Sin(Pt.RotSimb + Math.PI * 0.5))
                linePoints(2).Y = RealToScreenY(PosY - Pt.DimSimb * 0.5 * Math.Cos(Pt.RotSimb + Math.PI * 0.5))
                linePoints(3).X = RealToScreenX(PosX + Pt.DimSimb * 0.5 * Math.Sin(Pt.RotSimb + Math.PI * 0.5))
                linePoints(3).Y = RealToScreenY(PosY + Pt.DimSimb * 0.5 * Math.Cos(Pt.RotSimb + Math.PI * 0.5))
                For i As Integer = 0 To 3 Step 2
                    BufferGraphic.DrawLine(Penna, linePoints(i), linePoints(i + 1))
                Next
            ' The square of side DimSimb from code 4 is drawn first, then the cross from code 1 on
            ' top of it. The cross arms end at the midpoints of the square's sides when both use
            ' the same rotation.
            Case 6 'quadrato pieno
                Dim linePoints(4) As Point
                linePoints(0).X = RealToScreenX(PosX - Pt.DimSimb * 0.70710677F * Math.Sin(Math.PI / 4.0 + Pt.RotSimb))
                linePoints(0).Y = RealToScreenY(PosY - Pt.DimSimb * 0.70710677F * Math.Cos(Math.PI / 4.0 + Pt.RotSimb))
                linePoints(1).X = RealToScreenX(PosX - Pt.DimSimb * 0.70710677F * Math.Sin(Math.PI * 3.0 / 4.0 + Pt.RotSimb))
                linePoints(1).Y = RealToScreenY(PosY - Pt.DimSimb * 0.70710677F * Math.Cos(Math.PI * 3.0 / 4.0 + Pt.RotSimb))
                linePoints(2).X = RealToScreenX(PosX - Pt.DimSimb * 0.70710677F * Math.Sin(Math.PI * 5.0 / 4.0 + Pt.RotSimb))
                linePoints(2).Y = RealToScreenY(PosY - Pt.DimSimb * 0.70710677F * Math.Cos(Math.PI * 5.0 / 4.0 + Pt.RotSimb))
                linePoints(3).X = RealToScreenX(PosX - Pt.DimSimb * 0.70710677F * Math.Sin(Math.PI * 7.0 / 4.0 + Pt.RotSimb))
                linePoints(3).Y = RealToScreenY(PosY - Pt.DimSimb * 0.70710677F * Math.Cos(Math.PI * 7.0 / 4.0 + Pt.RotSimb))
                linePoints(4) = linePoints(0)
                BufferGraphic.DrawLines(Penna, linePoints)

                'prima croce
                Dim linePoints2(3) As Point
                ' The cross needs a four-element array, so it uses a separate array from the
                ' five-point square outline.
                linePoints2(0).X = RealToScreenX(PosX - Pt.DimSimb * 0.5 * Math.Sin(Pt.RotSimb))
                linePoints2(0).Y = RealToScreenY(PosY - Pt.DimSimb * 0.5 * Math.Cos(Pt.RotSimb))
                linePoints2(1).X = RealToScreenX(PosX + Pt.DimSimb * 0.5 * Math.Sin(Pt.RotSimb))
                linePoints2(1).Y = RealToScreenY(PosY + Pt.DimSimb * 0.5 * Math.Cos(Pt.RotSimb))
                linePoints2(2).X = RealToScreenX(PosX - Pt.DimSimb * 0.5 * Math.Sin(Pt.RotSimb + Math.PI * 0.5))
                linePoints2(2).Y = RealToScreenY(PosY - Pt.DimSimb * 0.5 * Math.Cos(Pt.RotSimb + Math.PI * 0.5))
                linePoints2(3).X = RealToScreenX(PosX + Pt.DimSimb * 0.5 * Math.Sin(Pt.RotSimb + Math.PI * 0.5))
                linePoints2(3).Y = RealToScreenY(PosY + Pt.DimSimb * 0.5 * Math.Cos(Pt.RotSimb + Math.PI * 0.5))
                For i As Integer = 0 To 3 Step 2
                    BufferGraphic.DrawLine(Penna, linePoints2(i), linePoints2(i + 1))
                Next
            ' The triangle has the same orientation and size as code 3, with its apex at RotSimb.
            ' The code-1 cross is overlaid on it, so the upward arm ends at the apex.
            Case 7 'terzo triangolo equilatero invertito
                Dim linePoints2(3) As Point
                linePoints2(0).X = RealToScreenX(PosX + Pt.DimSimb * 0.5 * Math.Sin(Pt.RotSimb))
                linePoints2(0).Y = RealToScreenY(PosY + Pt.DimSimb * 0.5 * Math.Cos(Pt.RotSimb))
                linePoints2(1).X = RealToScreenX(PosX + Pt.DimSimb * 0.5 * Math.Sin(Pt.RotSimb + Math.PI * 2.0 / 3.0))
                linePoints2(1).Y = RealToScreenY(PosY + Pt.DimSimb * 0.5 * Math.Cos(Pt.RotSimb + Math.PI * 2.0 / 3.0))
                linePoints2(2).X = RealToScreenX(PosX + Pt.DimSimb * 0.5 * Math.Sin(Pt.RotSimb + Math.PI * 4.0 / 3.0))
                linePoints2(2).Y = RealToScreenY(PosY + Pt.DimSimb * 0.5 * Math.Cos(Pt.RotSimb + Math.PI * 4.0 / 3.0))
                linePoints2(3).X = RealToScreenX(PosX + Pt.DimSimb * 0.5 * Math.Sin(Pt.RotSimb))
                linePoints2(3).Y = RealToScreenY(PosY + Pt.DimSimb * 0.5 * Math.Cos(Pt.RotSimb))
                BufferGraphic.DrawLines(Penna, linePoints2)

                Dim linePoints(3) As Point
                linePoints(0).X = RealToScreenX(PosX - Pt.DimSimb * 0.5 * Math.Sin(Pt.RotSimb))
                linePoints(0).Y = RealToScreenY(PosY - Pt.DimSimb * 0.5 * Math.Cos(Pt.RotSimb))
                linePoints(1).X = RealToScreenX(PosX + Pt.DimSimb * 0.5 * Math.Sin(Pt.RotSimb))
                linePoints(1).Y = RealToScreenY(PosY + Pt.DimSimb * 0.5 * Math.Cos(Pt.RotSimb))
                linePoints(2).X = RealToScreenX(PosX - Pt.DimSimb * 0.5 * Math.Sin(Pt.RotSimb + Math.PI * 0.5))
                linePoints(2).Y = RealToScreenY(PosY - Pt.DimSimb * 0.5 * Math.Cos(Pt.RotSimb + Math.PI * 0.5))
                linePoints(3).X = RealToScreenX(PosX + Pt.DimSimb * 0.5 * Math.Sin(Pt.RotSimb + Math.PI * 0.5))
                linePoints(3).Y = RealToScreenY(PosY + Pt.DimSimb * 0.5 * Math.Cos(Pt.RotSimb + Math.PI * 0.5))
                For i As Integer = 0 To 3 Step 2
                    BufferGraphic.DrawLine(Penna, linePoints(i), linePoints(i + 1))
                Next
            ' Four segments of length DimSimb pass through the centre at RotSimb, +90, +45 and
            ' +135 degrees, giving eight ray ends spaced 45 degrees apart. With DimSimb = 2 and
            ' RotSimb = 0 the ends are (0,±1), (±1,0), (±0.707,±0.707) and (∓0.707,±0.707).
            Case 8 'rombo
                Dim linePoints(7) As Point
                linePoints(0).X = RealToScreenX(PosX - Pt.DimSimb * 0.5 * Math.Sin(Pt.RotSimb))
                linePoints(0).Y = RealToScreenY(PosY - Pt.DimSimb * 0.5 * Math.Cos(Pt.RotSimb))
                linePoints(1).X = RealToScreenX(PosX + Pt.DimSimb * 0.5 * Math.Sin(Pt.RotSimb))
                linePoints(1).Y = RealToScreenY(PosY + Pt.DimSimb * 0.5 * Math.Cos(Pt.RotSimb))
                linePoints(2).X = RealToScreenX(PosX - Pt.DimSimb * 0.5 * Math.Sin(Pt.RotSimb + Math.PI * 0.5))
                linePoints(2).Y = RealToScreenY(PosY - Pt.DimSimb * 0.5 * Math.Cos(Pt.RotSimb + Math.PI * 0.5))
                linePoints(3).X = RealToScreenX(PosX + Pt.DimSimb * 0.5 * Math.Sin(Pt.RotSimb + Math.PI * 0.5))
                linePoints(3).Y = RealToScreenY(PosY + Pt.DimSimb * 0.5 * Math.Cos(Pt.RotSimb + Math.PI * 0.5))
                linePoints(4).X = RealToScreenX(PosX - Pt.DimSimb * 0.5 * Math.Sin(Pt.RotSimb + Math.PI / 4.0))
                linePoints(4).Y = RealToScreenY(PosY - Pt.DimSimb * 0.5 * Math.Cos(Pt.RotSimb + Math.PI / 4.0))
                linePoints(5).X = RealToScreenX(PosX + Pt.DimSimb * 0.5 * Math.Sin(Pt.RotSimb + Math.PI / 4.0))
                linePoints(5).Y = RealToScreenY(PosY + Pt.DimSimb * 0.5 * Math.Cos(Pt.RotSimb + Math.PI / 4.0))
                linePoints(6).X = RealToScreenX(PosX - Pt.DimSimb * 0.5 * Math.Sin(Pt.RotSimb + Math.PI * 3.0 / 4.0))
                linePoints(6).Y = RealToScreenY(PosY - Pt.DimSimb * 0.5 * Math.Cos(Pt.RotSimb + Math.PI * 3.0 / 4.0))
                linePoints(7).X = RealToScreenX(PosX + Pt.DimSimb * 0.5 * Math.Sin(Pt.RotSimb + Math.PI * 3.0 / 4.0))
                linePoints(7).Y = RealToScreenY(PosY + Pt.DimSimb * 0.5 * Math.Cos(Pt.RotSimb + Math.PI * 3.0 / 4.0))
                ' The step of 2 pairs the points as (0,1), (2,3), (4,5) and (6,7), so each
                ' diameter is drawn on its own.
                For i As Integer = 0 To 7 Step 2
                    BufferGraphic.DrawLine(Penna, linePoints(i), linePoints(i + 1))
                Next
            ' The guarded circle from code 2 encloses the eight-ray star from code 8, and every
            ' ray ends on the circle.
            Case 9 'croce chiusa
                If (Pt.DimSimb * FattScreen > 1.0 And Pt.DimSimb * FattScreen < 100000) Then
                    BufferGraphic.DrawEllipse(Penna, RealToScreenX(PosX - Pt.DimSimb * 0.5), RealToScreenY(PosY + Pt.DimSimb * 0.5), CSng(Pt.DimSimb * FattScreen), CSng(Pt.DimSimb * FattScreen))
                End If
                Dim linePoints(7) As Point
                linePoints(0).X = RealToScreenX(PosX - Pt.DimSimb * 0.5 * Math.Sin(Pt.RotSimb))
                linePoints(0).Y = RealToScreenY(PosY - Pt.DimSimb * 0.5 * Math.Cos(Pt.RotSimb))
                linePoints(1).X = RealToScreenX(PosX + Pt.DimSimb * 0.5 * Math.Sin(Pt.RotSimb))
                linePoints(1).Y = RealToScreenY(PosY + Pt.DimSimb * 0.5 * Math.Cos(Pt.RotSimb))
                linePoints(2).X = RealToScreenX(PosX - Pt.DimSimb * 0.5 * Math.Sin(Pt.RotSimb + Math.PI * 0.5))
                linePoints(2).Y = RealToScreenY(PosY - Pt.DimSimb * 0.5 * Math.Cos(Pt.RotSimb + Math.PI * 0.5))
                linePoints(3).X = RealToScreenX(PosX + Pt.DimSimb * 0.5 * Math.Sin(Pt.RotSimb + Math.PI * 0.5))
                linePoints(3).Y = RealToScreenY(PosY + Pt.DimSimb * 0.5 * Math.Cos(Pt.RotSimb + Math.PI * 0.5))
                linePoints(4).X = RealToScreenX(PosX - Pt.DimSimb * 0.5 * Math.Sin(Pt.RotSimb + Math.PI / 4.0))
                linePoints(4).Y = RealToScreenY(PosY - Pt.DimSimb * 0.5 * Math.Cos(Pt.RotSimb + Math.PI / 4.0))
                linePoints(5).X = RealToScreenX(PosX + Pt.DimSimb * 0.5 * Math.Sin(Pt.RotSimb + Math.PI / 4.0))
                linePoints(5).Y = RealToScreenY(PosY + Pt.DimSimb * 0.5 * Math.Cos(Pt.RotSimb + Math.PI / 4.0))
                linePoints(6).X = RealToScreenX(PosX - Pt.DimSimb * 0.5 * Math.Sin(Pt.RotSimb + Math.PI * 3.0 / 4.0))
                linePoints(6).Y = RealToScreenY(PosY - Pt.DimSimb * 0.5 * Math.Cos(Pt.RotSimb + Math.PI * 3.0 / 4.0))
                linePoints(7).X = RealToScreenX(PosX + Pt.DimSimb * 0.5 * Math.Sin(Pt.RotSimb + Math.PI * 3.0 / 4.0))
                linePoints(7).Y = RealToScreenY(PosY + Pt.DimSimb * 0.5 * Math.Cos(Pt.RotSimb + Math.PI * 3.0 / 4.0))
                For i As Integer = 0 To 7 Step 2
                    BufferGraphic.DrawLine(Penna, linePoints(i), linePoints(i + 1))
                Next
            ' The polyline runs 0→1→2→3→0. With DimSimb = 2 and RotSimb = 0 the points are
            ' (-0.707,-0.707), (0.707,0.707), (0.707,-0.707) and (-0.707,0.707). This draws both
            ' diagonals plus the two vertical edges joining their ends, a bow-tie shape.
            Case 10 'Ics
                Dim linePoints(4) As Point
                linePoints(0).X = RealToScreenX(PosX - Pt.DimSimb * 0.5 * Math.Sin(Math.PI / 4.0 + Pt.RotSimb))
                linePoints(0).Y = RealToScreenY(PosY - Pt.DimSimb * 0.5 * Math.Cos(Math.PI / 4.0 + Pt.RotSimb))
                linePoints(1).X = RealToScreenX(PosX + Pt.DimSimb * 0.5 * Math.Sin(Math.PI / 4.0 + Pt.RotSimb))
                linePoints(1).Y = RealToScreenY(PosY + Pt.DimSimb * 0.5 * Math.Cos(Math.PI / 4.0 + Pt.RotSimb))
                linePoints(2).X = RealToScreenX(PosX + Pt.DimSimb * 0.5 * Math.Sin(Math.PI * 3.0 / 4.0 + Pt.RotSimb))
                linePoints(2).Y = RealToScreenY(PosY + Pt.DimSimb * 0.5 * Math.Cos(Math.PI * 3.0 / 4.0 + Pt.RotSimb))
                linePoints(3).X = RealToScreenX(PosX - Pt.DimSimb * 0.5 * Math.Sin(Math.PI * 3.0 / 4.0 + Pt.RotSimb))
                linePoints(3).Y = RealToScreenY(PosY - Pt.DimSimb * 0.5 * Math.Cos(Math.PI * 3.0 / 4.0 + Pt.RotSimb))
                linePoints(4) = linePoints(0)
                For i As Integer = 0 To 7 Step 2
                    BufferGraphic.DrawLines(Penna, linePoints)
                Next
            ' The circle has half the diameter, DimSimb/2, with its corner offset by DimSimb/4,
            ' and the guard tests that smaller on-screen size. The cross keeps the full length
            ' DimSimb, so its arms reach past the circle by DimSimb/4 on each side.
            Case 11 'circolino
                If (Pt.DimSimb / 2.0 * FattScreen > 1.0 And Pt.DimSimb / 2.0 * FattScreen < 100000) Then
                    BufferGraphic.DrawEllipse(Penna, RealToScreenX(PosX - Pt.DimSimb / 4.0), RealToScreenY(PosY + Pt.DimSimb / 4.0), CSng(Pt.DimSimb / 2.0 * FattScreen), CSng(Pt.DimSimb / 2.0 * FattScreen))
                End If
                Dim linePoints(3) As Point
                linePoints(0).X = RealToScreenX(PosX - Pt.DimSimb * 0.5 * Math.Sin(Pt.RotSimb))
                linePoints(0).Y = RealToScreenY(PosY - Pt.DimSimb * 0.5 * Math.Cos(Pt.RotSimb))
                linePoints(1).X = RealToScreenX(PosX + Pt.DimSimb * 0.5 * Math.Sin(Pt.RotSimb))
                linePoints(1).Y = RealToScreenY(PosY + Pt.DimSimb * 0.5 * Math.Cos(Pt.RotSimb))
                linePoints(2).X = RealToScreenX(PosX - Pt.DimSimb * 0.5 * Math.Sin(Pt.RotSimb + Math.PI * 0.5))
                linePoints(2).Y = RealToScreenY(PosY - Pt.DimSimb * 0.5 * Math.Cos(Pt.RotSimb + Math.PI * 0.5))
                linePoints(3).X = RealToScreenX(PosX + Pt.DimSimb * 0.5 * Math.Sin(Pt.RotSimb + Math.PI * 0.5))
                linePoints(3).Y = RealToScreenY(PosY + Pt.DimSimb * 0.5 * Math.Cos(Pt.RotSimb + Math.PI * 0.5))
                For i As Integer = 0 To 3 Step 2
                    BufferGraphic.DrawLine(Penna, linePoints(i), linePoints(i + 1))
                Next
            ' The extra factor 0.5 shrinks the square to side DimSimb/2. With DimSimb = 2 its
            ' corners are at (±0.5, ±0.5).
            Case 12 'quadratino pieno
                Dim linePoints(4) As Point
                linePoints(0).X = RealToScreenX(PosX - Pt.DimSimb * 0.70710677F * 0.5 * Math.Sin(Math.PI / 4.0 + Pt.RotSimb))
                linePoints(0).Y = RealToScreenY(PosY - Pt.DimSimb * 0.70710677F * 0.5 * Math.Cos(Math.PI / 4.0 + Pt.RotSimb))
                linePoints(1).X = RealToScreenX(PosX - Pt.DimSimb * 0.70710677F * 0.5 * Math.Sin(Math.PI * 3.0 / 4.0 + Pt.RotSimb))
                linePoints(1).Y = RealToScreenY(PosY - Pt.DimSimb * 0.70710677F * 0.5 * Math.Cos(Math.PI * 3.0 / 4.0 + Pt.RotSimb))
                linePoints(2).X = RealToScreenX(PosX - Pt.DimSimb * 0.70710677F * 0.5 * Math.Sin(Math.PI * 5.0 / 4.0 + Pt.RotSimb))
                linePoints(2).Y = RealToScreenY(PosY - Pt.DimSimb * 0.70710677F * 0.5 * Math.Cos(Math.PI * 5.0 / 4.0 + Pt.RotSimb))
                linePoints(3).X = RealToScreenX(PosX - Pt.DimSimb * 0.70710677F * 0.5 * Math.Sin(Math.PI * 7.0 / 4.0 + Pt.RotSimb))
                linePoints(3).Y = RealToScreenY(PosY - Pt.DimSimb * 0.70710677F * 0.5 * Math.Cos(Math.PI * 7.0 / 4.0 + Pt.RotSimb))
                linePoints(4) = linePoints(0)
                BufferGraphic.DrawLines(Penna, linePoints)
                'precedente primo quadrato
                Dim linePoints2(3) As Point
                ' The full-length cross from code 1 is drawn over the half-size square, so each
                ' arm extends DimSimb/4 beyond the square's sides.
                linePoints2(0).X = RealToScreenX(PosX - Pt.DimSimb * 0.5 * Math.Sin(Pt.RotSimb))
                linePoints2(0).Y = RealToScreenY(PosY - Pt.DimSimb * 0.5 * Math.Cos(Pt.RotSimb))
                linePoints2(1).X = RealToScreenX(PosX + Pt.DimSimb * 0.5 * Math.Sin(Pt.RotSimb))
                linePoints2(1).Y = RealToScreenY(PosY + Pt.DimSimb * 0.5 * Math.Cos(Pt.RotSimb))
                linePoints2(2).X = RealToScreenX(PosX - Pt.DimSimb * 0.5 * Math.Sin(Pt.RotSimb + Math.PI * 0.5))
                linePoints2(2).Y = RealToScreenY(PosY - Pt.DimSimb * 0.5 * Math.Cos(Pt.RotSimb + Math.PI * 0.5))
                linePoints2(3).X = RealToScreenX(PosX + Pt.DimSimb * 0.5 * Math.Sin(Pt.RotSimb + Math.PI * 0.5))
                linePoints2(3).Y = RealToScreenY(PosY + Pt.DimSimb * 0.5 * Math.Cos(Pt.RotSimb + Math.PI * 0.5))
                For i As Integer = 0 To 3 Step 2
                    BufferGraphic.DrawLine(Penna, linePoints2(i), linePoints2(i + 1))
                Next
            ' Two concentric circles are drawn, with diameters DimSimb and DimSimb/2. The guard
            ' tests only the inner diameter, so both circles are skipped together once the inner
            ' one is 1 or less on screen. For example, DimSimb*FattScreen = 1.5 draws neither
            ' circle.
            Case 13 'circolino pieno
                'circolini
                If (Pt.DimSimb / 2.0 * FattScreen > 1.0 And Pt.DimSimb / 2.0 * FattScreen < 100000) Then
                    BufferGraphic.DrawEllipse(Penna, RealToScreenX(PosX - Pt.DimSimb * 0.5), RealToScreenY(PosY + Pt.DimSimb * 0.5), CSng(Pt.DimSimb * FattScreen), CSng(Pt.DimSimb * FattScreen))
                    BufferGraphic.DrawEllipse(Penna, RealToScreenX(PosX - Pt.DimSimb / 4.0), RealToScreenY(PosY + Pt.DimSimb / 4.0), CSng(Pt.DimSimb / 2.0 * FattScreen), CSng(Pt.DimSimb / 2.0 * FattScreen))
                End If
            ' Two concentric squares are drawn with sides DimSimb and DimSimb/2, and there is no
            ' cross.
            Case 14 'quadratino vuoto
                'primo quadrato
                Dim linePoints(4) As Point
                linePoints(0).X = RealToScreenX(PosX - Pt.DimSimb * 0.70710677F * Math.Sin(Math.PI / 4.0 + Pt.RotSimb))
                linePoints(0).Y = RealToScreenY(PosY - Pt.DimSimb * 0.70710677F * Math.Cos(Math.PI / 4.0 + Pt.RotSimb))
                linePoints(1).X = RealToScreenX(PosX - Pt.DimSimb * 0.70710677F * Math.Sin(Math.PI * 3.0 / 4.0 + Pt.RotSimb))
                linePoints(1).Y = RealToScreenY(PosY - Pt.DimSimb * 0.70710677F * Math.Cos(Math.PI * 3.0 / 4.0 + Pt.RotSimb))
                linePoints(2).X = RealToScreenX(PosX - Pt.DimSimb * 0.70710677F * Math.Sin(Math.PI * 5.0 / 4.0 + Pt.RotSimb))
                linePoints(2).Y = RealToScreenY(PosY - Pt.DimSimb * 0.70710677F * Math.Cos(Math.PI * 5.0 / 4.0 + Pt.RotSimb))
                linePoints(3).X = RealToScreenX(PosX - Pt.DimSimb * 0.70710677F * Math.Sin(Math.PI * 7.0 / 4.0 + Pt.RotSimb))
                linePoints(3).Y = RealToScreenY(PosY - Pt.DimSimb * 0.70710677F * Math.Cos(Math.PI * 7.0 / 4.0 + Pt.RotSimb))
                linePoints(4) = linePoints(0)
                ' The outer square has already been drawn when the array is overwritten with the
                ' inner corners, so reusing the same five slots does not change what was drawn.
                BufferGraphic.DrawLines(Penna, linePoints)
                'secondo quadrato
                linePoints(0).X = RealToScreenX(PosX - Pt.DimSimb * 0.70710677F * 0.5 * Math.Sin(Math.PI / 4.0 + Pt.RotSimb))
                linePoints(0).Y = RealToScreenY(PosY - Pt.DimSimb * 0.70710677F * 0.5 * Math.Cos(Math.PI / 4.0 + Pt.RotSimb))
                linePoints(1).X = RealToScreenX(PosX - Pt.DimSimb * 0.70710677F * 0.5 * Math.Sin(Math.PI * 3.0 / 4.0 + Pt.RotSimb))
                linePoints(1).Y = RealToScreenY(PosY - Pt.DimSimb * 0.70710677F * 0.5 * Math.Cos(Math.PI * 3.0 / 4.0 + Pt.RotSimb))
                linePoints(2).X = RealToScreenX(PosX - Pt.DimSimb * 0.70710677F * 0.5 * Math.Sin(Math.PI * 5.0 / 4.0 + Pt.RotSimb))
                linePoints(2).Y = RealToScreenY(PosY - Pt.DimSimb * 0.70710677F * 0.5 * Math.Cos(Math.PI * 5.0 / 4.0 + Pt.RotSimb))
                linePoints(3).X = RealToScreenX(PosX - Pt.DimSimb * 0.70710677F * 0.5 * Math.Sin(Math.PI * 7.0 / 4.0 + Pt.RotSimb))
                linePoints(3).Y = RealToScreenY(PosY - Pt.DimSimb * 0.70710677F * 0.5 * Math.Cos(Math.PI * 7.0 / 4.0 + Pt.RotSimb))
                linePoints(4) = linePoints(0)
                BufferGraphic.DrawLines(Penna, linePoints)
            ' Two concentric triangles are drawn with the same orientation, on radii DimSimb/2 and
            ' DimSimb/4, so the inner one has half the side of the outer.
            Case 15 'triangolino pieno
                'triangoli
                Dim linePoints(3) As Point
                linePoints(0).X = RealToScreenX(PosX + Pt.DimSimb * 0.5 * Math.Sin(Pt.RotSimb))
                linePoints(0).Y = RealToScreenY(PosY + Pt.DimSimb * 0.5 * Math.Cos(Pt.RotSimb))
                linePoints(1).X = RealToScreenX(PosX + Pt.DimSimb * 0.5 * Math.Sin(Pt.RotSimb + Math.PI * 2.0 / 3.0))
                linePoints(1).Y = RealToScreenY(PosY + Pt.DimSimb * 0.5 * Math.Cos(Pt.RotSimb + Math.PI * 2.0 / 3.0))
                linePoints(2).X = RealToScreenX(PosX + Pt.DimSimb * 0.5 * Math.Sin(Pt.RotSimb + Math.PI * 4.0 / 3.0))
                linePoints(2).Y = RealToScreenY(PosY + Pt.DimSimb * 0.5 * Math.Cos(Pt.RotSimb + Math.PI * 4.0 / 3.0))
                linePoints(3).X = RealToScreenX(PosX + Pt.DimSimb * 0.5 * Math.Sin(Pt.RotSimb))
                linePoints(3).Y = RealToScreenY(PosY + Pt.DimSimb * 0.5 * Math.Cos(Pt.RotSimb))
                BufferGraphic.DrawLines(Penna, linePoints)
                ' The closed four-point array is reused with radius 0.25*DimSimb, and slot 3 again
                ' repeats slot 0 to close the inner triangle.
                linePoints(0).X = RealToScreenX(PosX + Pt.DimSimb * 0.25 * Math.Sin(Pt.RotSimb))
                linePoints(0).Y = RealToScreenY(PosY + Pt.DimSimb * 0.25 * Math.Cos(Pt.RotSimb))
                linePoints(1).X = RealToScreenX(PosX + Pt.DimSimb * 0.25 * Math.Sin(Pt.RotSimb + Math.PI * 2.0 / 3.0))
                linePoints(1).Y = RealToScreenY(PosY + Pt.DimSimb * 0.25 * Math.Cos(Pt.RotSimb + Math.PI * 2.0 / 3.0))
                linePoints(2).X = RealToScreenX(PosX + Pt.DimSimb * 0.25 * Math.Sin(Pt.RotSimb + Math.PI * 4.0 / 3.0))
                linePoints(2).Y = RealToScreenY(PosY + Pt.DimSimb * 0.25 * Math.Cos(Pt.RotSimb + Math.PI * 4.0 / 3.0))
                linePoints(3).X = RealToScreenX(PosX + Pt.DimSimb * 0.25 * Math.Sin(Pt.RotSimb))
                linePoints(3).Y = RealToScreenY(PosY + Pt.DimSimb * 0.25 * Math.Cos(Pt.RotSimb))
                BufferGraphic.DrawLines(Penna, linePoints)
            ' Codes above 100 take their geometry from VertSimb. Codes 0, 16 to 100 and negative
            ' codes fall through and draw nothing.
            Case Else
                If (Pt.Simbolo > 100) Then 'Disegna un simbolo personalizzato
                    Dim linePoints(1) As Point
                    ' VertSimb is read as consecutive pairs starting at index 1, and each pair
                    ' becomes one separate segment. With an upper bound of 4 the loop runs for i =
                    ' 2 and 4 and draws (1,2) and (3,4). Index 0 is never read. An upper bound
                    ' below 2 draws nothing, and with an odd upper bound such as 5 the last vertex
                    ' has no partner.
                    Dim nLineTot As Integer = Pt.VertSimb.GetUpperBound(0)
                    For i As Integer = 2 To nLineTot Step 2
                        ' Each vertex is scaled by DimSimb and rotated so that the local +Y axis
                        ' follows the built-in shapes' (sin r, cos r) direction. For example, the
                        ' vertex (0.5, 0) with DimSimb = 2 lands at (PosX+1, PosY) when RotSimb =
                        ' 0, and at about (PosX, PosY-1) when RotSimb = π/2.
                        linePoints(0).X = RealToScreenX(PosX + Pt.VertSimb(i - 1).X * Math.Cos(Pt.RotSimb) * Pt.DimSimb + Pt.VertSimb(i - 1).Y * Math.Sin(Pt.RotSimb) * Pt.DimSimb)
                        linePoints(0).Y = RealToScreenY(PosY - Pt.VertSimb(i - 1).X * Math.Sin(Pt.RotSimb) * Pt.DimSimb + Pt.VertSimb(i - 1).Y * Math.Cos(Pt.RotSimb) * Pt.DimSimb)
                        linePoints(1).X = RealToScreenX(PosX + Pt.VertSimb(i).X * Math.Cos(Pt.RotSimb) * Pt.DimSimb + Pt.VertSimb(i).Y * Math.Sin(Pt.RotSimb) * Pt.DimSimb)
                        linePoints(1).Y = RealToScreenY(PosY - Pt.VertSimb(i).X * Math.Sin(Pt.RotSimb) * Pt.DimSimb + Pt.VertSimb(i).Y * Math.Cos(Pt.RotSimb) * Pt.DimSimb)
                        BufferGraphic.DrawLine(Penna, linePoints(0), linePoints(1))
                    Next
                End If
        End Select
    End Sub

End Class

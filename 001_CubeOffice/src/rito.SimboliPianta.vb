' Draws the marker for one surveyed point onto an off-screen Graphics, picking the shape from the
' point's Simbolo code and sizing and turning it with DimSimb and RotSimb. Each vertex is built in
' real drawing units around PosX, PosY and only then passed through RealToScreenX and
' RealToScreenY, so the marker moves with the same pan and zoom as the rest of the plan. Circle
' sizes skip that mapping and are turned into pixels with FattScreen alone. Codes 1 to 15 are
' fixed shapes combined from a few shared pieces: cross, circle, triangle, square and eight-arm
' star. Codes above 100 draw segment pairs read from VertSimb, and any other code draws nothing.
Imports CubeDoc.Types
Imports System.Data.SQLite
Imports CubeDoc.Types.Environment

Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm

#Region "Funzioni_Disegno"

    ''' <summary>
    ''' Every built-in shape uses one direction rule: an offset of length r at angle a is (r·Sin(a),
    ''' r·Cos(a)), so angle 0 points along +Y and RotSimb, in radians, turns the shape from there.
    ''' For RotSimb 0 and DimSimb 2, the case 1 arms end at PosY ± 1 and PosX ± 1. Penna and
    ''' BufferGraphic belong to the caller and are not disposed here.
    ''' </summary>
    Private Sub DisegnaSimboloPunto(ByVal Punto As CubeDoc.CubePuntoTopo, ByVal Penna As Pen, ByVal PosX As Double, ByVal PosY As Double, ByVal BufferGraphic As Graphics)
        Dim i As Integer
        ' Code 0, negative codes and codes 16 to 100 match no Case, so such points get no marker.
        Select Case Punto.Simbolo
            ' Cross: two segments of length DimSimb crossing at the point, the first along RotSimb
            ' and the second turned 90 degrees, stored as the endpoint pairs (0,1) and (2,3).
            Case 1
                Dim Punti(3) As Point
                Punti(0).X = RealToScreenX(PosX - (Punto.DimSimb / 2) * Math.Sin(Punto.RotSimb))
                Punti(0).Y = RealToScreenY(PosY - (Punto.DimSimb / 2) * Math.Cos(Punto.RotSimb))
                Punti(1).X = RealToScreenX(PosX + (Punto.DimSimb / 2) * Math.Sin(Punto.RotSimb))
                Punti(1).Y = RealToScreenY(PosY + (Punto.DimSimb / 2) * Math.Cos(Punto.RotSimb))
                Punti(2).X = RealToScreenX(PosX - (Punto.DimSimb / 2) * Math.Sin(Punto.RotSimb + Math.PI / 2))
                Punti(2).Y = RealToScreenY(PosY - (Punto.DimSimb / 2) * Math.Cos(Punto.RotSimb + Math.PI / 2))
                Punti(3).X = RealToScreenX(PosX + (Punto.DimSimb / 2) * Math.Sin(Punto.RotSimb + Math.PI / 2))
                Punti(3).Y = RealToScreenY(PosY + (Punto.DimSimb / 2) * Math.Cos(Punto.RotSimb + Math.PI / 2))
                ' Step 2 visits only i = 0 and 2, so each pair becomes a separate segment rather
                ' than a joined polyline, which would add an edge from point 1 to point 2.
                For i = 0 To 3 Step 2
                    BufferGraphic.DrawLine(Penna, Punti(i), Punti(i + 1))
                Next


            ' Circle of diameter DimSimb centred on the point; RotSimb has no effect on it.
            Case 2 'cerchio

                ' Draws only when the on-screen diameter is over 1 and under 100000 pixels. For
                ' example, DimSimb 0.5 with FattScreen 40 gives 20 pixels and draws, while
                ' FattScreen 1 gives 0.5 and skips the circle.
                If Punto.DimSimb * FattScreen > 1 And Punto.DimSimb * FattScreen < 100000 Then
                    ' The corner passed is the real point (PosX - r, PosY + r), the higher-Y side,
                    ' so it is the upper-left of the bounding box when RealToScreenY maps higher
                    ' real Y to smaller screen Y. Width and height are DimSimb times FattScreen.
                    BufferGraphic.DrawEllipse(Penna, RealToScreenX(PosX - Punto.DimSimb / 2), RealToScreenY(PosY + Punto.DimSimb / 2), Convert.ToSingle(Punto.DimSimb * FattScreen), Convert.ToSingle(Punto.DimSimb * FattScreen))
                End If
            ' Equilateral triangle inscribed in a circle of radius DimSimb/2, with one vertex in
            ' the RotSimb direction and the others 120 and 240 degrees further on.
            Case 3 'triangolo
                Dim Punti(3) As Point
                Punti(0).X = RealToScreenX(PosX + (Punto.DimSimb / 2) * Math.Sin(Punto.RotSimb))
                Punti(0).Y = RealToScreenY(PosY + (Punto.DimSimb / 2) * Math.Cos(Punto.RotSimb))
                Punti(1).X = RealToScreenX(PosX + (Punto.DimSimb / 2) * Math.Sin(Punto.RotSimb + Math.PI * 2 / 3))
                Punti(1).Y = RealToScreenY(PosY + (Punto.DimSimb / 2) * Math.Cos(Punto.RotSimb + Math.PI * 2 / 3))
                Punti(2).X = RealToScreenX(PosX + (Punto.DimSimb / 2) * Math.Sin(Punto.RotSimb + Math.PI * 4 / 3))
                Punti(2).Y = RealToScreenY(PosY + (Punto.DimSimb / 2) * Math.Cos(Punto.RotSimb + Math.PI * 4 / 3))
                ' The fourth entry repeats the first vertex so DrawLines closes the outline;
                ' DrawLines only joins consecutive points and does not close the shape by itself.
                Punti(3).X = RealToScreenX(PosX + (Punto.DimSimb / 2) * Math.Sin(Punto.RotSimb))
                Punti(3).Y = RealToScreenY(PosY + (Punto.DimSimb / 2) * Math.Cos(Punto.RotSimb))
                BufferGraphic.DrawLines(Penna, Punti)
            ' Draws a closed square with corners at 45, 135, 225 and 315 degrees past RotSimb, at
            ' distance DimSimb·0.70710677 (half the square root of two), which makes each side
            ' exactly DimSimb. For example, DimSimb 2 puts the corners about 1.414 from the
            ' centre, with sides of 2.
            Case 4 ' stella a quattro punte
                Dim pt(4) As Point
                pt(0).X = RealToScreenX(PosX - Punto.DimSimb * 0.70710677F * Math.Sin(Math.PI / 4 + Punto.RotSimb))
                pt(0).Y = RealToScreenY(PosY - Punto.DimSimb * 0.70710677F * Math.Cos(Math.PI / 4 + Punto.RotSimb))
                pt(1).X = RealToScreenX(PosX - Punto.DimSimb * 0.70710677F * Math.Sin(3 * Math.PI / 4 + Punto.RotSimb))
                pt(1).Y = RealToScreenY(PosY - Punto.DimSimb * 0.70710677F * Math.Cos(3 * Math.PI / 4 + Punto.RotSimb))
                pt(2).X = RealToScreenX(PosX - Punto.DimSimb * 0.70710677F * Math.Sin(5 * Math.PI / 4 + Punto.RotSimb))
                pt(2).Y = RealToScreenY(PosY - Punto.DimSimb * 0.70710677F * Math.Cos(5 * Math.PI / 4 + Punto.RotSimb))
                pt(3).X = RealToScreenX(PosX - Punto.DimSimb * 0.70710677F * Math.Sin(7 * Math.PI / 4 + Punto.RotSimb))
                pt(3).Y = RealToScreenY(PosY - Punto.DimSimb * 0.70710677F * Math.Cos(7 * Math.PI / 4 + Punto.RotSimb))
                ' Copying the first corner into the fifth slot closes the square for DrawLines.
                pt(4) = pt(0)
                BufferGraphic.DrawLines(Penna, pt)

            ' Circle of diameter DimSimb plus the case 1 cross; the arm ends lie exactly on the
            ' circle because both use radius DimSimb/2.
            Case 5
                ' Same pixel-size test as case 2, but it hides only the circle; the cross below is
                ' drawn either way.
                If Punto.DimSimb * FattScreen > 1 And Punto.DimSimb * FattScreen < 100000 Then
                    BufferGraphic.DrawEllipse(Penna, RealToScreenX(PosX - Punto.DimSimb / 2), RealToScreenY(PosY + Punto.DimSimb / 2), Convert.ToSingle(Punto.DimSimb * FattScreen), Convert.ToSingle(Punto.DimSimb * FattScreen))
                End If

                Dim Punti(3) As Point
                Punti(0).X = RealToScreenX(PosX - (Punto.DimSimb / 2) * Math.Sin(Punto.RotSimb))
                Punti(0).Y = RealToScreenY(PosY - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb))
                Punti(1).X = RealToScreenX(PosX + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb))
                Punti(1).Y = RealToScreenY(PosY + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb))
                Punti(2).X = RealToScreenX(PosX - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 2))
                Punti(2).Y = RealToScreenY(PosY - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 2))
                Punti(3).X = RealToScreenX(PosX + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 2))
                Punti(3).Y = RealToScreenY(PosY + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 2))
                For i = 0 To 3 Step 2
                    BufferGraphic.DrawLine(Penna, Punti(i), Punti(i + 1))
                Next
            ' Square of side DimSimb as in case 4, plus the case 1 cross. Each arm's half-length
            ' DimSimb/2 equals the square's inradius, so the arm ends touch the midpoints of the
            ' sides at any rotation.
            Case 6 'quadrato piu stella a 4 punte
                Dim pt(4) As Point
                pt(0).X = RealToScreenX(PosX - Punto.DimSimb * 0.70710677F * Math.Sin(Math.PI / 4 + Punto.RotSimb))
                pt(0).Y = RealToScreenY(PosY - Punto.DimSimb * 0.70710677F * Math.Cos(Math.PI / 4 + Punto.RotSimb))
                pt(1).X = RealToScreenX(PosX - Punto.DimSimb * 0.70710677F * Math.Sin(3 * Math.PI / 4 + Punto.RotSimb))
                pt(1).Y = RealToScreenY(PosY - Punto.DimSimb * 0.70710677F * Math.Cos(3 * Math.PI / 4 + Punto.RotSimb))
                pt(2).X = RealToScreenX(PosX - Punto.DimSimb * 0.70710677F * Math.Sin(5 * Math.PI / 4 + Punto.RotSimb))
                pt(2).Y = RealToScreenY(PosY - Punto.DimSimb * 0.70710677F * Math.Cos(5 * Math.PI / 4 + Punto.RotSimb))
                pt(3).X = RealToScreenX(PosX - Punto.DimSimb * 0.70710677F * Math.Sin(7 * Math.PI / 4 + Punto.RotSimb))
                pt(3).Y = RealToScreenY(PosY - Punto.DimSimb * 0.70710677F * Math.Cos(7 * Math.PI / 4 + Punto.RotSimb))
                pt(4) = pt(0)
                BufferGraphic.DrawLines(Penna, pt)
                Dim Punti(3) As Point
                Punti(0).X = RealToScreenX(PosX - (Punto.DimSimb / 2) * Math.Sin(Punto.RotSimb))
                Punti(0).Y = RealToScreenY(PosY - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb))
                Punti(1).X = RealToScreenX(PosX + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb))
                Punti(1).Y = RealToScreenY(PosY + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb))
                Punti(2).X = RealToScreenX(PosX - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 2))
                Punti(2).Y = RealToScreenY(PosY - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 2))
                Punti(3).X = RealToScreenX(PosX + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 2))
                Punti(3).Y = RealToScreenY(PosY + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 2))
                For i = 0 To 3 Step 2
                    BufferGraphic.DrawLine(Penna, Punti(i), Punti(i + 1))
                Next
            ' Triangle from case 3 plus cross from case 1. The triangle's first vertex and the end
            ' of the cross's first arm, Punti3(1), have the same coordinates, so the apex sits on
            ' that arm.
            Case 7
                Dim Punti(3) As Point
                Punti(0).X = RealToScreenX(PosX + (Punto.DimSimb / 2) * Math.Sin(Punto.RotSimb))
                Punti(0).Y = RealToScreenY(PosY + (Punto.DimSimb / 2) * Math.Cos(Punto.RotSimb))
                Punti(1).X = RealToScreenX(PosX + (Punto.DimSimb / 2) * Math.Sin(Punto.RotSimb + Math.PI * 2 / 3))
                Punti(1).Y = RealToScreenY(PosY + (Punto.DimSimb / 2) * Math.Cos(Punto.RotSimb + Math.PI * 2 / 3))
                Punti(2).X = RealToScreenX(PosX + (Punto.DimSimb / 2) * Math.Sin(Punto.RotSimb + Math.PI * 4 / 3))
                Punti(2).Y = RealToScreenY(PosY + (Punto.DimSimb / 2) * Math.Cos(Punto.RotSimb + Math.PI * 4 / 3))
                Punti(3).X = RealToScreenX(PosX + (Punto.DimSimb / 2) * Math.Sin(Punto.RotSimb))
                Punti(3).Y = RealToScreenY(PosY + (Punto.DimSimb / 2) * Math.Cos(Punto.RotSimb))
                BufferGraphic.DrawLines(Penna, Punti)
                ' A separate array keeps the triangle's points intact, though the triangle has
                ' already been drawn at this point.
                Dim Punti3(3) As Point
                Punti3(0).X = RealToScreenX(PosX - (Punto.DimSimb / 2) * Math.Sin(Punto.RotSimb))
                Punti3(0).Y = RealToScreenY(PosY - (Punto.DimSimb / 2) * Math.Cos(Punto.RotSimb))
                Punti3(1).X = RealToScreenX(PosX + (Punto.DimSimb / 2) * Math.Sin(Punto.RotSimb))
                Punti3(1).Y = RealToScreenY(PosY + (Punto.DimSimb / 2) * Math.Cos(Punto.RotSimb))
                Punti3(2).X = RealToScreenX(PosX - (Punto.DimSimb / 2) * Math.Sin(Punto.RotSimb + Math.PI / 2))
                Punti3(2).Y = RealToScreenY(PosY - (Punto.DimSimb / 2) * Math.Cos(Punto.RotSimb + Math.PI / 2))
                Punti3(3).X = RealToScreenX(PosX + (Punto.DimSimb / 2) * Math.Sin(Punto.RotSimb + Math.PI / 2))
                Punti3(3).Y = RealToScreenY(PosY + (Punto.DimSimb / 2) * Math.Cos(Punto.RotSimb + Math.PI / 2))
                For i = 0 To 3 Step 2
                    BufferGraphic.DrawLine(Penna, Punti3(i), Punti3(i + 1))
                Next
            ' Eight arms of length DimSimb/2 radiate from the point: the case 1 cross plus a
            ' second cross turned 45 degrees, stored as four endpoint pairs in Punti2.
            Case 8 'intersezione tra 2 rette perp e due trapezi
                Dim Punti2(7) As Point
                Punti2(0).X = RealToScreenX(PosX - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb))
                Punti2(0).Y = RealToScreenY(PosY - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb))
                Punti2(1).X = RealToScreenX(PosX + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb))
                Punti2(1).Y = RealToScreenY(PosY + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb))
                Punti2(2).X = RealToScreenX(PosX - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 2))
                Punti2(2).Y = RealToScreenY(PosY - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 2))
                Punti2(3).X = RealToScreenX(PosX + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 2))
                Punti2(3).Y = RealToScreenY(PosY + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 2))
                'Trapezi
                Punti2(4).X = RealToScreenX(PosX - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 4))
                Punti2(4).Y = RealToScreenY(PosY - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 4))
                Punti2(5).X = RealToScreenX(PosX + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 4))
                Punti2(5).Y = RealToScreenY(PosY + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 4))
                Punti2(6).X = RealToScreenX(PosX - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + 3 * Math.PI / 4))
                Punti2(6).Y = RealToScreenY(PosY - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + 3 * Math.PI / 4))
                Punti2(7).X = RealToScreenX(PosX + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + 3 * Math.PI / 4))
                Punti2(7).Y = RealToScreenY(PosY + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + 3 * Math.PI / 4))
                ' i = 0, 2, 4 and 6 draws the four diameters (0,1), (2,3), (4,5) and (6,7);
                ' resizing Punti2 means changing the bound 7 as well.
                For i = 0 To 7 Step 2
                    BufferGraphic.DrawLine(Penna, Punti2(i), Punti2(i + 1))
                Next
            ' Case 8 with the case 2 circle around it; all eight arm ends fall on the circle.
            Case 9 'intersezione tra 2 rette perp e due trapezi con cerchio al centro
                ' The size test hides only the circle; the arms below are always drawn.
                If Punto.DimSimb * FattScreen > 1 And Punto.DimSimb * FattScreen < 100000 Then
                    BufferGraphic.DrawEllipse(Penna, RealToScreenX(PosX - Punto.DimSimb / 2), RealToScreenY(PosY + Punto.DimSimb / 2), Convert.ToSingle(Punto.DimSimb * FattScreen), Convert.ToSingle(Punto.DimSimb * FattScreen))
                End If
                Dim Punti2(7) As Point
                Punti2(0).X = RealToScreenX(PosX - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb))
                Punti2(0).Y = RealToScreenY(PosY - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb))
                Punti2(1).X = RealToScreenX(PosX + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb))
                Punti2(1).Y = RealToScreenY(PosY + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb))
                Punti2(2).X = RealToScreenX(PosX - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 2))
                Punti2(2).Y = RealToScreenY(PosY - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 2))
                Punti2(3).X = RealToScreenX(PosX + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 2))
                Punti2(3).Y = RealToScreenY(PosY + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 2))
                'Trapezi
                Punti2(4).X = RealToScreenX(PosX - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 4))
                Punti2(4).Y = RealToScreenY(PosY - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 4))
                Punti2(5).X = RealToScreenX(PosX + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 4))
                Punti2(5).Y = RealToScreenY(PosY + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 4))
                Punti2(6).X = RealToScreenX(PosX - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + 3 * Math.PI / 4))
                Punti2(6).Y = RealToScreenY(PosY - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + 3 * Math.PI / 4))
                Punti2(7).X = RealToScreenX(PosX + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + 3 * Math.PI / 4))
                Punti2(7).Y = RealToScreenY(PosY + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + 3 * Math.PI / 4))
                For i = 0 To 7 Step 2
                    BufferGraphic.DrawLine(Penna, Punti2(i), Punti2(i + 1))
                Next

            ' Uses the four corners of a square whose diagonal is DimSimb, at 225, 45, 135 and 315
            ' degrees past RotSimb and in that order. This order does not follow the perimeter, so
            ' two edges are diagonals crossing at the centre. With RotSimb 0, the outline is two
            ' triangles meeting at the point, with vertical bases on the left and right.
            Case 10
                Dim Punti(4) As Point
                Punti(0).X = RealToScreenX(PosX - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 4))
                Punti(0).Y = RealToScreenY(PosY - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 4))
                Punti(1).X = RealToScreenX(PosX + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 4))
                Punti(1).Y = RealToScreenY(PosY + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 4))
                Punti(2).X = RealToScreenX(PosX + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + 3 * Math.PI / 4))
                Punti(2).Y = RealToScreenY(PosY + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + 3 * Math.PI / 4))
                Punti(3).X = RealToScreenX(PosX - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + 3 * Math.PI / 4))
                Punti(3).Y = RealToScreenY(PosY - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + 3 * Math.PI / 4))
                ' The fifth entry sends the outline back to the first corner.
                Punti(4) = Punti(0)
                For i = 0 To 7 Step 2
                    BufferGraphic.DrawLines(Penna, Punti)
                Next

            ' Circle of diameter DimSimb/2 inside a cross of length DimSimb, so the arms reach
            ' twice as far as the circle's edge.
            Case 11 'i 4/4 di cerchio
                ' The test measures this smaller circle's pixel diameter, DimSimb/2·FattScreen.
                ' For example, DimSimb 1 at FattScreen 3 gives 1.5, so the circle is drawn.
                If Punto.DimSimb / 2 * FattScreen > 1 And Punto.DimSimb / 2 * FattScreen < 100000 Then
                    ' The corner offset DimSimb/4 is the radius of this half-size circle.
                    BufferGraphic.DrawEllipse(Penna, RealToScreenX(PosX - Punto.DimSimb / 4), RealToScreenY(PosY + Punto.DimSimb / 4), Convert.ToSingle(Punto.DimSimb / 2 * FattScreen), Convert.ToSingle(Punto.DimSimb / 2 * FattScreen))
                End If
                Dim Punti(3) As Point
                Punti(0).X = RealToScreenX(PosX - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb))
                Punti(0).Y = RealToScreenY(PosY - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb))
                Punti(1).X = RealToScreenX(PosX + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb))
                Punti(1).Y = RealToScreenY(PosY + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb))
                Punti(2).X = RealToScreenX(PosX - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 2))
                Punti(2).Y = RealToScreenY(PosY - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 2))
                Punti(3).X = RealToScreenX(PosX + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 2))
                Punti(3).Y = RealToScreenY(PosY + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 2))
                For i = 0 To 3 Step 2
                    BufferGraphic.DrawLine(Penna, Punti(i), Punti(i + 1))
                Next
            ' Small square of side DimSimb/2, from the extra factor 0.5 on the case 4 corner
            ' distance, with a full-length cross through it. The arms therefore stick out
            ' DimSimb/4 beyond each side.
            Case 12 'stella 4 punte senza il quadrato
                Dim pt(4) As Point
                pt(0).X = RealToScreenX(PosX - Punto.DimSimb * 0.70710677F * 0.5 * Math.Sin(Math.PI / 4 + Punto.RotSimb))
                pt(0).Y = RealToScreenY(PosY - Punto.DimSimb * 0.70710677F * 0.5 * Math.Cos(Math.PI / 4 + Punto.RotSimb))
                pt(1).X = RealToScreenX(PosX - Punto.DimSimb * 0.70710677F * 0.5 * Math.Sin(3 * Math.PI / 4 + Punto.RotSimb))
                pt(1).Y = RealToScreenY(PosY - Punto.DimSimb * 0.70710677F * 0.5 * Math.Cos(3 * Math.PI / 4 + Punto.RotSimb))
                pt(2).X = RealToScreenX(PosX - Punto.DimSimb * 0.70710677F * 0.5 * Math.Sin(5 * Math.PI / 4 + Punto.RotSimb))
                pt(2).Y = RealToScreenY(PosY - Punto.DimSimb * 0.70710677F * 0.5 * Math.Cos(5 * Math.PI / 4 + Punto.RotSimb))
                pt(3).X = RealToScreenX(PosX - Punto.DimSimb * 0.70710677F * 0.5 * Math.Sin(7 * Math.PI / 4 + Punto.RotSimb))
                pt(3).Y = RealToScreenY(PosY - Punto.DimSimb * 0.70710677F * 0.5 * Math.Cos(7 * Math.PI / 4 + Punto.RotSimb))
                pt(4) = pt(0)
                BufferGraphic.DrawLines(Penna, pt)
                Dim Punti(3) As Point
                Punti(0).X = RealToScreenX(PosX - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb))
                Punti(0).Y = RealToScreenY(PosY - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb))
                Punti(1).X = RealToScreenX(PosX + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb))
                Punti(1).Y = RealToScreenY(PosY + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb))
                Punti(2).X = RealToScreenX(PosX - Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 2))
                Punti(2).Y = RealToScreenY(PosY - Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 2))
                Punti(3).X = RealToScreenX(PosX + Punto.DimSimb / 2 * Math.Sin(Punto.RotSimb + Math.PI / 2))
                Punti(3).Y = RealToScreenY(PosY + Punto.DimSimb / 2 * Math.Cos(Punto.RotSimb + Math.PI / 2))
                For i = 0 To 3 Step 2
                    BufferGraphic.DrawLine(Penna, Punti(i), Punti(i + 1))
                Next
            ' Two concentric circles, with diameters DimSimb and DimSimb/2.
            Case 13
                ' One test on the inner circle's size decides both. For example,
                ' DimSimb·FattScreen = 1.6 gives 0.8, so nothing is drawn even though the outer
                ' circle would be 1.6 pixels wide. Because the upper test also uses the half size,
                ' the outer circle can reach up to 200000 pixels.
                If Punto.DimSimb / 2 * FattScreen > 1 And Punto.DimSimb / 2 * FattScreen < 100000 Then
                    BufferGraphic.DrawEllipse(Penna, RealToScreenX(PosX - Punto.DimSimb / 2), RealToScreenY(PosY + Punto.DimSimb / 2), Convert.ToSingle(Punto.DimSimb * FattScreen), Convert.ToSingle(Punto.DimSimb * FattScreen))
                    BufferGraphic.DrawEllipse(Penna, RealToScreenX(PosX - Punto.DimSimb / 4), RealToScreenY(PosY + Punto.DimSimb / 4), Convert.ToSingle(Punto.DimSimb / 2 * FattScreen), Convert.ToSingle(Punto.DimSimb / 2 * FattScreen))
                End If
            ' Square of side DimSimb and, inside it, a square of side DimSimb/2 with the same
            ' rotation.
            Case 14 'stella e quadrato
                Dim pt(4) As Point
                pt(0).X = RealToScreenX(PosX - Punto.DimSimb * 0.70710677F * Math.Sin(Math.PI / 4 + Punto.RotSimb))
                pt(0).Y = RealToScreenY(PosY - Punto.DimSimb * 0.70710677F * Math.Cos(Math.PI / 4 + Punto.RotSimb))
                pt(1).X = RealToScreenX(PosX - Punto.DimSimb * 0.70710677F * Math.Sin(3 * Math.PI / 4 + Punto.RotSimb))
                pt(1).Y = RealToScreenY(PosY - Punto.DimSimb * 0.70710677F * Math.Cos(3 * Math.PI / 4 + Punto.RotSimb))
                pt(2).X = RealToScreenX(PosX - Punto.DimSimb * 0.70710677F * Math.Sin(5 * Math.PI / 4 + Punto.RotSimb))
                pt(2).Y = RealToScreenY(PosY - Punto.DimSimb * 0.70710677F * Math.Cos(5 * Math.PI / 4 + Punto.RotSimb))
                pt(3).X = RealToScreenX(PosX - Punto.DimSimb * 0.70710677F * Math.Sin(7 * Math.PI / 4 + Punto.RotSimb))
                pt(3).Y = RealToScreenY(PosY - Punto.DimSimb * 0.70710677F * Math.Cos(7 * Math.PI / 4 + Punto.RotSimb))
                pt(4) = pt(0)
                ' The outer square must be drawn here, before the lines below overwrite pt with
                ' the inner square's corners.
                BufferGraphic.DrawLines(Penna, pt)
                pt(0).X = RealToScreenX(PosX - Punto.DimSimb * 0.70710677F * 0.5 * Math.Sin(Math.PI / 4 + Punto.RotSimb))
                pt(0).Y = RealToScreenY(PosY - Punto.DimSimb * 0.70710677F * 0.5 * Math.Cos(Math.PI / 4 + Punto.RotSimb))
                pt(1).X = RealToScreenX(PosX - Punto.DimSimb * 0.70710677F * 0.5 * Math.Sin(3 * Math.PI / 4 + Punto.RotSimb))
                pt(1).Y = RealToScreenY(PosY - Punto.DimSimb * 0.70710677F * 0.5 * Math.Cos(3 * Math.PI / 4 + Punto.RotSimb))
                pt(2).X = RealToScreenX(PosX - Punto.DimSimb * 0.70710677F * 0.5 * Math.Sin(5 * Math.PI / 4 + Punto.RotSimb))
                pt(2).Y = RealToScreenY(PosY - Punto.DimSimb * 0.70710677F * 0.5 * Math.Cos(5 * Math.PI / 4 + Punto.RotSimb))
                pt(3).X = RealToScreenX(PosX - Punto.DimSimb * 0.70710677F * 0.5 * Math.Sin(7 * Math.PI / 4 + Punto.RotSimb))
                pt(3).Y = RealToScreenY(PosY - Punto.DimSimb * 0.70710677F * 0.5 * Math.Cos(7 * Math.PI / 4 + Punto.RotSimb))
                pt(4) = pt(0)
                BufferGraphic.DrawLines(Penna, pt)
            ' Two triangles with the same orientation and circumradius DimSimb/2 and DimSimb/4, so
            ' each inner vertex lies halfway between the centre and the matching outer vertex.
            Case 15 'due triangoli
                Dim Punti(3) As Point
                Punti(0).X = RealToScreenX(PosX + (Punto.DimSimb / 2) * Math.Sin(Punto.RotSimb))
                Punti(0).Y = RealToScreenY(PosY + (Punto.DimSimb / 2) * Math.Cos(Punto.RotSimb))
                Punti(1).X = RealToScreenX(PosX + (Punto.DimSimb / 2) * Math.Sin(Punto.RotSimb + Math.PI * 2 / 3))
                Punti(1).Y = RealToScreenY(PosY + (Punto.DimSimb / 2) * Math.Cos(Punto.RotSimb + Math.PI * 2 / 3))
                Punti(2).X = RealToScreenX(PosX + (Punto.DimSimb / 2) * Math.Sin(Punto.RotSimb + Math.PI * 4 / 3))
                Punti(2).Y = RealToScreenY(PosY + (Punto.DimSimb / 2) * Math.Cos(Punto.RotSimb + Math.PI * 4 / 3))
                Punti(3).X = RealToScreenX(PosX + (Punto.DimSimb / 2) * Math.Sin(Punto.RotSimb))
                Punti(3).Y = RealToScreenY(PosY + (Punto.DimSimb / 2) * Math.Cos(Punto.RotSimb))
                ' Drawn before Punti is refilled, because the same array then holds the inner
                ' triangle.
                BufferGraphic.DrawLines(Penna, Punti)


                Punti(0).X = RealToScreenX(PosX + Punto.DimSimb / 4 * Math.Sin(Punto.RotSimb))
                Punti(0).Y = RealToScreenY(PosY + Punto.DimSimb / 4 * Math.Cos(Punto.RotSimb))
                Punti(1).X = RealToScreenX(PosX + Punto.DimSimb / 4 * Math.Sin(Punto.RotSimb + Math.PI * 2 / 3))
                Punti(1).Y = RealToScreenY(PosY + Punto.DimSimb / 4 * Math.Cos(Punto.RotSimb + Math.PI * 2 / 3))
                Punti(2).X = RealToScreenX(PosX + Punto.DimSimb / 4 * Math.Sin(Punto.RotSimb + Math.PI * 4 / 3))
                Punti(2).Y = RealToScreenY(PosY + Punto.DimSimb / 4 * Math.Cos(Punto.RotSimb + Math.PI * 4 / 3))
                Punti(3).X = RealToScreenX(PosX + Punto.DimSimb / 4 * Math.Sin(Punto.RotSimb))
                Punti(3).Y = RealToScreenY(PosY + Punto.DimSimb / 4 * Math.Cos(Punto.RotSimb))
                BufferGraphic.DrawLines(Penna, Punti)

            ' Custom shapes: VertSimb gives vertices in symbol units, drawn as separate segments
            ' from consecutive pairs starting at index 1; index 0 is never read.
            Case Is > 100 'Simboli presi dal database
                Dim ptSimb(1) As Point
                ' i runs 2, 4, and so on up to the upper bound, and each pass joins vertices i−1
                ' and i. An upper bound of 4 gives segments 1–2 and 3–4; an odd bound such as 5
                ' leaves the last vertex unused; a bound below 2 draws nothing.
                For i = 2 To (Punto.VertSimb.GetUpperBound(0)) Step (2)
                    ' Each vertex is scaled by DimSimb and turned by RotSimb as x' = x·cos + y·sin
                    ' and y' = −x·sin + y·cos. Local (0, 1) thus maps to (sin RotSimb, cos
                    ' RotSimb), the same direction the built-in shapes use for angle 0. For
                    ' example, vertex (0, 0.5) with DimSimb 2 and RotSimb 0 lands at (PosX, PosY +
                    ' 1).
                    ptSimb(0).X = RealToScreenX(PosX + Punto.VertSimb(i - 1).X * Math.Cos(Punto.RotSimb) * Punto.DimSimb + Punto.VertSimb(i - 1).Y * Math.Sin(Punto.RotSimb) * Punto.DimSimb)
                    ptSimb(0).Y = RealToScreenY(PosY - Punto.VertSimb(i - 1).X * Math.Sin(Punto.RotSimb) * Punto.DimSimb + Punto.VertSimb(i - 1).Y * Math.Cos(Punto.RotSimb) * Punto.DimSimb)
                    ptSimb(1).X = RealToScreenX(PosX + Punto.VertSimb(i).X * Math.Cos(Punto.RotSimb) * Punto.DimSimb + Punto.VertSimb(i).Y * Math.Sin(Punto.RotSimb) * Punto.DimSimb)
                    ptSimb(1).Y = RealToScreenY(PosY - Punto.VertSimb(i).X * Math.Sin(Punto.RotSimb) * Punto.DimSimb + Punto.VertSimb(i).Y * Math.Cos(Punto.RotSimb) * Punto.DimSimb)
                    ' One DrawLine per pair keeps the strokes disconnected, so a stored symbol can
                    ' have gaps between its segments.
                    BufferGraphic.DrawLine(Penna, ptSimb(0), ptSimb(1))
                Next
        End Select
    End Sub


#End Region


End Class

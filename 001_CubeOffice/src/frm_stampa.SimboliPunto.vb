' Draws the symbol of one survey point on a printed page, picking the shape from the point's
' Simbolo code. Each shape is built in real coordinates around (PosX, PosY), sized by DimSimb and
' turned by RotSimb. Every vertex then goes through RealToPrinterX or RealToPrinterY with the
' matching component of Orig, while circle diameters are scaled directly with ScalaStampa and
' FattUniMis. Codes 1 to 15 are fixed shapes built from crosses, circles, squares, triangles and
' star lines, and codes above 100 take their segments from the point's own VertSimb list. All
' strokes use the pen and the Graphics passed in, and the only objects created here are the local
' point arrays.
Imports CubeDoc.Types

Partial Public Class frm_stampa
    Inherits System.Windows.Forms.Form

#Region " Subroutine di disegno "

    ''' <summary>
    ''' PosX and PosY are added directly to multiples of DimSimb, so they share its real units.
    ''' RotSimb is used in radians: an offset of length r at angle R is (r·sin R, r·cos R), so R = 0
    ''' points along +Y, R = π/2 points along +X, and a growing R turns the symbol clockwise in a
    ''' Y-up frame. Orig is passed unchanged to every coordinate conversion.
    ''' </summary>
    Private Sub DisegnaSimboloPuntoPrinter(ByVal Punto As CubeDoc.CubePuntoTopo, _
                                          ByVal Penna As System.Drawing.Pen, _
                                          ByVal PosX As Double, _
                                          ByVal PosY As Double, _
                                          ByVal Orig As PointF, _
                                          ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        'Disegna i punti nel rispetto delle normative DM 26-5-99 n. 335/99
        Dim i As Integer

        ' Scratch vertex array, resized for each shape: 4 points for a cross or a closed triangle,
        ' 5 for a closed square, 8 for four star lines and 2 for one user segment. After a ReDim
        ' every entry starts at (0,0), and every branch overwrites all the entries it draws.
        Dim VertPrinter() As PointF

        ' Simbolo values below 1, and values from 16 to 100, match no fixed shape and fail the
        ' test in Case Else, so they draw nothing.
        Select Case Punto.Simbolo

            ' Two perpendicular arms, each of full length DimSimb and centred on the point.
            ' Example with DimSimb = 2 and RotSimb = 0: the ends are (PosX, PosY−1)–(PosX, PosY+1)
            ' and (PosX−1, PosY)–(PosX+1, PosY).
            Case 1     ' Punto GEODETICO (Croce)
                ' New PointF(3) {} holds 4 points, the same as ReDim VertPrinter(3) used
                ' elsewhere. Entries 0 and 1 are the ends of the arm along RotSimb, and entries 2
                ' and 3 are the ends of the arm a quarter turn further on; the drawing loop below
                ' relies on this pairing.
                VertPrinter = New PointF(3) {}

                VertPrinter(0).X = RealToPrinterX(PosX - Punto.DimSimb / 2 * System.Math.Sin(Punto.RotSimb), Orig.X)
                VertPrinter(0).Y = RealToPrinterY(PosY - Punto.DimSimb / 2 * System.Math.Cos(Punto.RotSimb), Orig.Y)
                VertPrinter(1).X = RealToPrinterX(PosX + Punto.DimSimb / 2 * System.Math.Sin(Punto.RotSimb), Orig.X)
                VertPrinter(1).Y = RealToPrinterY(PosY + Punto.DimSimb / 2 * System.Math.Cos(Punto.RotSimb), Orig.Y)

                VertPrinter(2).X = RealToPrinterX(PosX - Punto.DimSimb / 2 * System.Math.Sin(Punto.RotSimb + Math.PI / 2), Orig.X)
                VertPrinter(2).Y = RealToPrinterY(PosY - Punto.DimSimb / 2 * System.Math.Cos(Punto.RotSimb + Math.PI / 2), Orig.Y)
                VertPrinter(3).X = RealToPrinterX(PosX + Punto.DimSimb / 2 * System.Math.Sin(Punto.RotSimb + Math.PI / 2), Orig.X)
                VertPrinter(3).Y = RealToPrinterY(PosY + Punto.DimSimb / 2 * System.Math.Cos(Punto.RotSimb + Math.PI / 2), Orig.Y)

                ' Step 2 pairs entry i with entry i+1, so each DrawLine draws one whole arm.
                ' Passing the four points to DrawLines instead would also join the end of one arm
                ' to the start of the other.
                For i = 0 To 3 Step 2
                    e.Graphics.DrawLine(Penna, VertPrinter(i), VertPrinter(i + 1))
                Next
            ' Circle of diameter DimSimb, the same span as the cross of case 1. RotSimb is not
            ' used, because a circle looks the same at any rotation.
            Case 2      ' Punto GEODETICO (Centro)
                ' DrawEllipse takes one corner of the bounding square and its width and height.
                ' The corner is the real point (PosX − d/2, PosY + d/2), which has the circle's
                ' least X and greatest Y. The side is the diameter scaled as a length, divided by
                ' ScalaStampa and multiplied by FattUniMis, rather than passed through the
                ' position conversions. Example: DimSimb = 2 gives the corner (PosX − 1, PosY + 1)
                ' and a side of 2 / ScalaStampa · FattUniMis.
                e.Graphics.DrawEllipse(Penna, _
                                        RealToPrinterX(PosX - Punto.DimSimb / 2, Orig.X), _
                                        RealToPrinterY(PosY + Punto.DimSimb / 2, Orig.Y), _
                                        CSng(Punto.DimSimb / ScalaStampa * FattUniMis), _
                                        CSng(Punto.DimSimb / ScalaStampa * FattUniMis))

            ' The vertices lie on a circle of radius DimSimb/2, at RotSimb, RotSimb + 120° and
            ' RotSimb + 240°. With RotSimb = 0 and DimSimb = 2 they are (PosX, PosY+1),
            ' (PosX+0.866, PosY−0.5) and (PosX−0.866, PosY−0.5), so the first vertex points along
            ' +Y.
            Case 3      ' Punto PLANOALTIMETRICO (Triangolo Equilatero con vertice verso alto)
                ' The fourth entry repeats the first vertex, so that DrawLines, which only joins
                ' consecutive points, also draws the closing side.
                ReDim VertPrinter(3)
                VertPrinter(0).X = RealToPrinterX(PosX + Punto.DimSimb / 2 * System.Math.Sin(Punto.RotSimb), Orig.X)
                VertPrinter(0).Y = RealToPrinterY(PosY + Punto.DimSimb / 2 * System.Math.Cos(Punto.RotSimb), Orig.Y)
                VertPrinter(1).X = RealToPrinterX(PosX + Punto.DimSimb / 2 * System.Math.Sin(Punto.RotSimb + 2 * Math.PI / 3), Orig.X)
                VertPrinter(1).Y = RealToPrinterY(PosY + Punto.DimSimb / 2 * System.Math.Cos(Punto.RotSimb + 2 * Math.PI / 3), Orig.Y)

                VertPrinter(2).X = RealToPrinterX(PosX + Punto.DimSimb / 2 * System.Math.Sin(Punto.RotSimb + 4 * Math.PI / 3), Orig.X)
                VertPrinter(2).Y = RealToPrinterY(PosY + Punto.DimSimb / 2 * System.Math.Cos(Punto.RotSimb + 4 * Math.PI / 3), Orig.Y)
                VertPrinter(3).X = RealToPrinterX(PosX + Punto.DimSimb / 2 * System.Math.Sin(Punto.RotSimb), Orig.X)
                VertPrinter(3).Y = RealToPrinterY(PosY + Punto.DimSimb / 2 * System.Math.Cos(Punto.RotSimb), Orig.Y)

                ' Four points give three segments. Without the repeated first vertex in entry 3,
                ' the third side would be missing.
                e.Graphics.DrawLines(Penna, VertPrinter)

            ' Square of side DimSimb. Its corners lie at DimSimb·sin(π/4) from the centre, at π/4,
            ' 3π/4, 5π/4 and 7π/4 past RotSimb, and the leading minus turns each corner by half a
            ' turn. Example with DimSimb = 2 and RotSimb = 0: the radius is about 1.414 and the
            ' corners are (PosX−1, PosY−1), (PosX−1, PosY+1), (PosX+1, PosY+1) and (PosX+1,
            ' PosY−1).
            Case 4      ' Punto CATASTALE
                ' Five entries: four corners plus a copy of the first corner to close the outline.
                ReDim VertPrinter(4)
                ' sin(π/4) is narrowed to Single by CSng before it is multiplied, so the corner
                ' radius carries single precision.
                VertPrinter(0).X = RealToPrinterX(PosX - Punto.DimSimb * CSng(Math.Sin(Math.PI / 4)) * System.Math.Sin(Math.PI / 4 + Punto.RotSimb), Orig.X)
                VertPrinter(0).Y = RealToPrinterY(PosY - Punto.DimSimb * CSng(Math.Sin(Math.PI / 4)) * System.Math.Cos(Math.PI / 4 + Punto.RotSimb), Orig.Y)

                VertPrinter(1).X = RealToPrinterX(PosX - Punto.DimSimb * CSng(Math.Sin(Math.PI / 4)) * System.Math.Sin(3 * Math.PI / 4 + Punto.RotSimb), Orig.X)
                VertPrinter(1).Y = RealToPrinterY(PosY - Punto.DimSimb * CSng(Math.Sin(Math.PI / 4)) * System.Math.Cos(3 * Math.PI / 4 + Punto.RotSimb), Orig.Y)

                VertPrinter(2).X = RealToPrinterX(PosX - Punto.DimSimb * CSng(Math.Sin(Math.PI / 4)) * System.Math.Sin(5 * Math.PI / 4 + Punto.RotSimb), Orig.X)
                VertPrinter(2).Y = RealToPrinterY(PosY - Punto.DimSimb * CSng(Math.Sin(Math.PI / 4)) * System.Math.Cos(5 * Math.PI / 4 + Punto.RotSimb), Orig.Y)
                VertPrinter(3).X = RealToPrinterX(PosX - Punto.DimSimb * CSng(Math.Sin(Math.PI / 4)) * System.Math.Sin(7 * Math.PI / 4 + Punto.RotSimb), Orig.X)
                VertPrinter(3).Y = RealToPrinterY(PosY - Punto.DimSimb * CSng(Math.Sin(Math.PI / 4)) * System.Math.Cos(7 * Math.PI / 4 + Punto.RotSimb), Orig.Y)
                ' PointF is a structure, so this copies the value of entry 0. A later change to
                ' entry 0 does not move entry 4, which is why case 14 rewrites both.
                VertPrinter(4) = VertPrinter(0)
                ' Five points give the four sides of the square.
                e.Graphics.DrawLines(Penna, VertPrinter)

            ' The circle of case 2 with the cross of case 1 inside it. Both have span DimSimb, so
            ' the arm ends touch the circle.
            Case 5      ' Punto SPONDALE (cerchio con croce)
                e.Graphics.DrawEllipse(Penna, _
                                        RealToPrinterX(PosX - Punto.DimSimb / 2, Orig.X), _
                                        RealToPrinterY(PosY + Punto.DimSimb / 2, Orig.Y), _
                                        CSng(Punto.DimSimb / ScalaStampa * FattUniMis), _
                                        CSng(Punto.DimSimb / ScalaStampa * FattUniMis))

                ' Fresh 4-point array for the cross, since the circle above needed no vertices.
                ReDim VertPrinter(3)
                VertPrinter(0).X = RealToPrinterX(PosX - Punto.DimSimb / 2 * System.Math.Sin(Punto.RotSimb), Orig.X)
                VertPrinter(0).Y = RealToPrinterY(PosY - Punto.DimSimb / 2 * System.Math.Cos(Punto.RotSimb), Orig.Y)
                VertPrinter(1).X = RealToPrinterX(PosX + Punto.DimSimb / 2 * System.Math.Sin(Punto.RotSimb), Orig.X)
                VertPrinter(1).Y = RealToPrinterY(PosY + Punto.DimSimb / 2 * System.Math.Cos(Punto.RotSimb), Orig.Y)

                VertPrinter(2).X = RealToPrinterX(PosX - Punto.DimSimb / 2 * System.Math.Sin(Punto.RotSimb + Math.PI / 2), Orig.X)
                VertPrinter(2).Y = RealToPrinterY(PosY - Punto.DimSimb / 2 * System.Math.Cos(Punto.RotSimb + Math.PI / 2), Orig.Y)
                VertPrinter(3).X = RealToPrinterX(PosX + Punto.DimSimb / 2 * System.Math.Sin(Punto.RotSimb + Math.PI / 2), Orig.X)
                VertPrinter(3).Y = RealToPrinterY(PosY + Punto.DimSimb / 2 * System.Math.Cos(Punto.RotSimb + Math.PI / 2), Orig.Y)

                For i = 0 To 3 Step 2
                    e.Graphics.DrawLine(Penna, VertPrinter(i), VertPrinter(i + 1))
                Next

            ' The square of case 4 with the cross of case 1. Both turn by RotSimb and both have
            ' half-span DimSimb/2, so the arm ends fall on the midpoints of the square's sides.
            Case 6      ' Punto PLANIMETRICO
                ReDim VertPrinter(4)
                VertPrinter(0).X = RealToPrinterX(PosX - Punto.DimSimb * CSng(Math.Sin(Math.PI / 4)) * System.Math.Sin(Math.PI / 4 + Punto.RotSimb), Orig.X)
                VertPrinter(0).Y = RealToPrinterY(PosY - Punto.DimSimb * CSng(Math.Sin(Math.PI / 4)) * System.Math.Cos(Math.PI / 4 + Punto.RotSimb), Orig.Y)

                VertPrinter(1).X = RealToPrinterX(PosX - Punto.DimSimb * CSng(Math.Sin(Math.PI / 4)) * System.Math.Sin(3 * Math.PI / 4 + Punto.RotSimb), Orig.X)
                VertPrinter(1).Y = RealToPrinterY(PosY - Punto.DimSimb * CSng(Math.Sin(Math.PI / 4)) * System.Math.Cos(3 * Math.PI / 4 + Punto.RotSimb), Orig.Y)

                VertPrinter(2).X = RealToPrinterX(PosX - Punto.DimSimb * CSng(Math.Sin(Math.PI / 4)) * System.Math.Sin(5 * Math.PI / 4 + Punto.RotSimb), Orig.X)
                VertPrinter(2).Y = RealToPrinterY(PosY - Punto.DimSimb * CSng(Math.Sin(Math.PI / 4)) * System.Math.Cos(5 * Math.PI / 4 + Punto.RotSimb), Orig.Y)
                VertPrinter(3).X = RealToPrinterX(PosX - Punto.DimSimb * CSng(Math.Sin(Math.PI / 4)) * System.Math.Sin(7 * Math.PI / 4 + Punto.RotSimb), Orig.X)
                VertPrinter(3).Y = RealToPrinterY(PosY - Punto.DimSimb * CSng(Math.Sin(Math.PI / 4)) * System.Math.Cos(7 * Math.PI / 4 + Punto.RotSimb), Orig.Y)
                VertPrinter(4) = VertPrinter(0)
                e.Graphics.DrawLines(Penna, VertPrinter)

                ' ReDim shrinks the array from the square's 5 points to the cross's 4 and discards
                ' the old contents. The loop below draws only the pairs 0–1 and 2–3.
                ReDim VertPrinter(3)
                VertPrinter(0).X = RealToPrinterX(PosX - Punto.DimSimb / 2 * System.Math.Sin(Punto.RotSimb), Orig.X)
                VertPrinter(0).Y = RealToPrinterY(PosY - Punto.DimSimb / 2 * System.Math.Cos(Punto.RotSimb), Orig.Y)
                VertPrinter(1).X = RealToPrinterX(PosX + Punto.DimSimb / 2 * System.Math.Sin(Punto.RotSimb), Orig.X)
                VertPrinter(1).Y = RealToPrinterY(PosY + Punto.DimSimb / 2 * System.Math.Cos(Punto.RotSimb), Orig.Y)

                VertPrinter(2).X = RealToPrinterX(PosX - Punto.DimSimb / 2 * System.Math.Sin(Punto.RotSimb + Math.PI / 2), Orig.X)
                VertPrinter(2).Y = RealToPrinterY(PosY - Punto.DimSimb / 2 * System.Math.Cos(Punto.RotSimb + Math.PI / 2), Orig.Y)
                VertPrinter(3).X = RealToPrinterX(PosX + Punto.DimSimb / 2 * System.Math.Sin(Punto.RotSimb + Math.PI / 2), Orig.X)
                VertPrinter(3).Y = RealToPrinterY(PosY + Punto.DimSimb / 2 * System.Math.Cos(Punto.RotSimb + Math.PI / 2), Orig.Y)

                For i = 0 To 3 Step 2
                    e.Graphics.DrawLine(Penna, VertPrinter(i), VertPrinter(i + 1))
                Next

            ' The triangle of case 3 with the cross of case 1 drawn over it. The arm along RotSimb
            ' ends exactly at the triangle's leading vertex, because both lie at DimSimb/2 in that
            ' direction.
            Case 7   ' Punto TOPOGRAFICO
                ReDim VertPrinter(3)
                VertPrinter(0).X = RealToPrinterX(PosX + Punto.DimSimb / 2 * _
                    System.Math.Sin(Punto.RotSimb), Orig.X)
                VertPrinter(0).Y = RealToPrinterY(PosY + Punto.DimSimb / 2 * _
                    System.Math.Cos(Punto.RotSimb), Orig.Y)
                VertPrinter(1).X = RealToPrinterX(PosX + Punto.DimSimb / 2 * _
                    System.Math.Sin(Punto.RotSimb + (2 * Math.PI / 3)), Orig.X)
                VertPrinter(1).Y = RealToPrinterY(PosY + Punto.DimSimb / 2 * _
                    System.Math.Cos(Punto.RotSimb + (2 * Math.PI / 3)), Orig.Y)
                ' 2 * 2 * Math.PI / 3 equals 4π/3, the same third vertex as in case 3.
                VertPrinter(2).X = RealToPrinterX(PosX + Punto.DimSimb / 2 * _
                    System.Math.Sin(Punto.RotSimb + (2 * 2 * Math.PI / 3)), Orig.X)
                VertPrinter(2).Y = RealToPrinterY(PosY + Punto.DimSimb / 2 * _
                    System.Math.Cos(Punto.RotSimb + (2 * 2 * Math.PI / 3)), Orig.Y)
                VertPrinter(3).X = RealToPrinterX(PosX + Punto.DimSimb / 2 * _
                    System.Math.Sin(Punto.RotSimb), Orig.X)
                VertPrinter(3).Y = RealToPrinterY(PosY + Punto.DimSimb / 2 * _
                    System.Math.Cos(Punto.RotSimb), Orig.Y)
                e.Graphics.DrawLines(Penna, VertPrinter)
                ' Same size as the triangle array, but all four entries are recomputed below as
                ' the two arms of the cross.
                ReDim VertPrinter(3)
                VertPrinter(0).X = RealToPrinterX(PosX - Punto.DimSimb / 2 * _
                    System.Math.Sin(Punto.RotSimb), Orig.X)
                VertPrinter(0).Y = RealToPrinterY(PosY - Punto.DimSimb / 2 * _
                    System.Math.Cos(Punto.RotSimb), Orig.Y)
                VertPrinter(1).X = RealToPrinterX(PosX + Punto.DimSimb / 2 * _
                    System.Math.Sin(Punto.RotSimb), Orig.X)
                VertPrinter(1).Y = RealToPrinterY(PosY + Punto.DimSimb / 2 * _
                    System.Math.Cos(Punto.RotSimb), Orig.Y)
                VertPrinter(2).X = RealToPrinterX(PosX - Punto.DimSimb / 2 * _
                    System.Math.Sin(Punto.RotSimb + Math.PI / 2), Orig.X)
                VertPrinter(2).Y = RealToPrinterY(PosY - Punto.DimSimb / 2 * _
                    System.Math.Cos(Punto.RotSimb + Math.PI / 2), Orig.Y)
                VertPrinter(3).X = RealToPrinterX(PosX + Punto.DimSimb / 2 * _
                    System.Math.Sin(Punto.RotSimb + Math.PI / 2), Orig.X)
                VertPrinter(3).Y = RealToPrinterY(PosY + Punto.DimSimb / 2 * _
                    System.Math.Cos(Punto.RotSimb + Math.PI / 2), Orig.Y)

                For i = 0 To 3 Step 2
                    e.Graphics.DrawLine(Penna, VertPrinter(i), VertPrinter(i + 1))
                Next

            ' Four lines through the centre, at 0°, 90°, 45° and 135° past RotSimb, each of length
            ' DimSimb, forming an eight-pointed star. Entries 2k and 2k+1 are the two ends of line
            ' k.
            Case 8       ' Punto STRADALE
                ' Eight entries, two per line.
                ReDim VertPrinter(7)
                VertPrinter(0).X = RealToPrinterX(PosX - Punto.DimSimb / 2 * System.Math.Sin(Punto.RotSimb), Orig.X)
                VertPrinter(0).Y = RealToPrinterY(PosY - Punto.DimSimb / 2 * System.Math.Cos(Punto.RotSimb), Orig.Y)
                VertPrinter(1).X = RealToPrinterX(PosX + Punto.DimSimb / 2 * System.Math.Sin(Punto.RotSimb), Orig.X)
                VertPrinter(1).Y = RealToPrinterY(PosY + Punto.DimSimb / 2 * System.Math.Cos(Punto.RotSimb), Orig.Y)

                VertPrinter(2).X = RealToPrinterX(PosX - Punto.DimSimb / 2 * System.Math.Sin(Punto.RotSimb + Math.PI / 2), Orig.X)
                VertPrinter(2).Y = RealToPrinterY(PosY - Punto.DimSimb / 2 * System.Math.Cos(Punto.RotSimb + Math.PI / 2), Orig.Y)
                VertPrinter(3).X = RealToPrinterX(PosX + Punto.DimSimb / 2 * System.Math.Sin(Punto.RotSimb + Math.PI / 2), Orig.X)
                VertPrinter(3).Y = RealToPrinterY(PosY + Punto.DimSimb / 2 * System.Math.Cos(Punto.RotSimb + Math.PI / 2), Orig.Y)

                ' Entries 4 to 7 add the two diagonals at 45° and 135° to the upright cross held
                ' in entries 0 to 3.
                VertPrinter(4).X = RealToPrinterX(PosX - Punto.DimSimb / 2 * System.Math.Sin(Punto.RotSimb + Math.PI / 4), Orig.X)
                VertPrinter(4).Y = RealToPrinterY(PosY - Punto.DimSimb / 2 * System.Math.Cos(Punto.RotSimb + Math.PI / 4), Orig.Y)
                VertPrinter(5).X = RealToPrinterX(PosX + Punto.DimSimb / 2 * System.Math.Sin(Punto.RotSimb + Math.PI / 4), Orig.X)
                VertPrinter(5).Y = RealToPrinterY(PosY + Punto.DimSimb / 2 * System.Math.Cos(Punto.RotSimb + Math.PI / 4), Orig.Y)

                VertPrinter(6).X = RealToPrinterX(PosX - Punto.DimSimb / 2 * System.Math.Sin(Punto.RotSimb + (3 * Math.PI / 4)), Orig.X)
                VertPrinter(6).Y = RealToPrinterY(PosY - Punto.DimSimb / 2 * System.Math.Cos(Punto.RotSimb + (3 * Math.PI / 4)), Orig.Y)
                VertPrinter(7).X = RealToPrinterX(PosX + Punto.DimSimb / 2 * System.Math.Sin(Punto.RotSimb + (3 * Math.PI / 4)), Orig.X)
                VertPrinter(7).Y = RealToPrinterY(PosY + Punto.DimSimb / 2 * System.Math.Cos(Punto.RotSimb + (3 * Math.PI / 4)), Orig.Y)

                ' The four passes, i = 0, 2, 4 and 6, draw one line each.
                For i = 0 To 7 Step 2
                    e.Graphics.DrawLine(Penna, VertPrinter(i), VertPrinter(i + 1))
                Next

            ' The circle of case 2 with the star of case 8 inside it. Every tip lies at DimSimb/2
            ' from the centre, so each tip touches the circle.
            Case 9      ' Punto STRADALE (cerchio con croce + multipla)
                e.Graphics.DrawEllipse(Penna, _
                                        RealToPrinterX(PosX - (Punto.DimSimb / 2), Orig.X), _
                                        RealToPrinterY(PosY + (Punto.DimSimb / 2), Orig.Y), _
                                        CSng(Punto.DimSimb / ScalaStampa * FattUniMis), _
                                        CSng(Punto.DimSimb / ScalaStampa * FattUniMis))

                ' Eight entries for the four star lines, filled in the same order as in case 8.
                ReDim VertPrinter(7)
                VertPrinter(0).X = RealToPrinterX(PosX - Punto.DimSimb / 2 * System.Math.Sin(Punto.RotSimb), Orig.X)
                VertPrinter(0).Y = RealToPrinterY(PosY - Punto.DimSimb / 2 * System.Math.Cos(Punto.RotSimb), Orig.Y)
                VertPrinter(1).X = RealToPrinterX(PosX + Punto.DimSimb / 2 * System.Math.Sin(Punto.RotSimb), Orig.X)
                VertPrinter(1).Y = RealToPrinterY(PosY + Punto.DimSimb / 2 * System.Math.Cos(Punto.RotSimb), Orig.Y)

                VertPrinter(2).X = RealToPrinterX(PosX - Punto.DimSimb / 2 * System.Math.Sin(Punto.RotSimb + Math.PI / 2), Orig.X)
                VertPrinter(2).Y = RealToPrinterY(PosY - Punto.DimSimb / 2 * System.Math.Cos(Punto.RotSimb + Math.PI / 2), Orig.Y)
                VertPrinter(3).X = RealToPrinterX(PosX + Punto.DimSimb / 2 * System.Math.Sin(Punto.RotSimb + Math.PI / 2), Orig.X)
                VertPrinter(3).Y = RealToPrinterY(PosY + Punto.DimSimb / 2 * System.Math.Cos(Punto.RotSimb + Math.PI / 2), Orig.Y)

                VertPrinter(4).X = RealToPrinterX(PosX - Punto.DimSimb / 2 * System.Math.Sin(Punto.RotSimb + Math.PI / 4), Orig.X)
                VertPrinter(4).Y = RealToPrinterY(PosY - Punto.DimSimb / 2 * System.Math.Cos(Punto.RotSimb + Math.PI / 4), Orig.Y)
                VertPrinter(5).X = RealToPrinterX(PosX + Punto.DimSimb / 2 * System.Math.Sin(Punto.RotSimb + Math.PI / 4), Orig.X)
                VertPrinter(5).Y = RealToPrinterY(PosY + Punto.DimSimb / 2 * System.Math.Cos(Punto.RotSimb + Math.PI / 4), Orig.Y)

                VertPrinter(6).X = RealToPrinterX(PosX - Punto.DimSimb / 2 * System.Math.Sin(Punto.RotSimb + (3 * Math.PI / 4)), Orig.X)
                VertPrinter(6).Y = RealToPrinterY(PosY - Punto.DimSimb / 2 * System.Math.Cos(Punto.RotSimb + (3 * Math.PI / 4)), Orig.Y)
                VertPrinter(7).X = RealToPrinterX(PosX + Punto.DimSimb / 2 * System.Math.Sin(Punto.RotSimb + (3 * Math.PI / 4)), Orig.X)
                VertPrinter(7).Y = RealToPrinterY(PosY + Punto.DimSimb / 2 * System.Math.Cos(Punto.RotSimb + (3 * Math.PI / 4)), Orig.Y)

                For i = 0 To 7 Step 2
                    e.Graphics.DrawLine(Penna, VertPrinter(i), VertPrinter(i + 1))
                Next

            ' The polyline v0→v1→v2→v3→v0 crosses itself. The segments 0–1 and 2–3 are the
            ' diagonals at 45° and 135° past RotSimb, and they are joined by the segments 1–2 and
            ' 3–0. With RotSimb = 0 and DimSimb = 2 the points are (−0.707, −0.707), (0.707,
            ' 0.707), (0.707, −0.707) and (−0.707, 0.707) about the centre. The result is a
            ' bow-tie whose two vertical sides are about 1.414 long.
            Case 10   ' Punto TOPOGRAFICO RILIEVO
                ReDim VertPrinter(4)
                VertPrinter(0).X = RealToPrinterX(PosX - Punto.DimSimb / 2 * _
                    System.Math.Sin(Punto.RotSimb + Math.PI / 4), Orig.X)
                VertPrinter(0).Y = RealToPrinterY(PosY - Punto.DimSimb / 2 * _
                    System.Math.Cos(Punto.RotSimb + Math.PI / 4), Orig.Y)
                VertPrinter(1).X = RealToPrinterX(PosX + Punto.DimSimb / 2 * _
                    System.Math.Sin(Punto.RotSimb + Math.PI / 4), Orig.X)
                VertPrinter(1).Y = RealToPrinterY(PosY + Punto.DimSimb / 2 * _
                    System.Math.Cos(Punto.RotSimb + Math.PI / 4), Orig.Y)
                VertPrinter(2).X = RealToPrinterX(PosX + Punto.DimSimb / 2 * _
                    System.Math.Sin(Punto.RotSimb + (3 * Math.PI / 4)), Orig.X)
                VertPrinter(2).Y = RealToPrinterY(PosY + Punto.DimSimb / 2 * _
                    System.Math.Cos(Punto.RotSimb + (3 * Math.PI / 4)), Orig.Y)
                VertPrinter(3).X = RealToPrinterX(PosX - Punto.DimSimb / 2 * _
                    System.Math.Sin(Punto.RotSimb + (3 * Math.PI / 4)), Orig.X)
                VertPrinter(3).Y = RealToPrinterY(PosY - Punto.DimSimb / 2 * _
                    System.Math.Cos(Punto.RotSimb + (3 * Math.PI / 4)), Orig.Y)
                ' This copy of the first vertex closes the figure for DrawLines.
                VertPrinter(4) = VertPrinter(0)

                For i = 0 To 7 Step 2
                    e.Graphics.DrawLines(Penna, VertPrinter)
                Next

            ' Circle of diameter DimSimb/2, whose bounding corner is (PosX − d/4, PosY + d/4) and
            ' whose side is d·0.5 scaled as in case 2. The full-length cross drawn inside it
            ' therefore sticks out by DimSimb/4 beyond the circle on every side.
            Case 11       ' Punto TOPOGRAFICO VIABILITA' CARROZZABILE
                'PUNTO TOPOGRAFICO viabilita' carrozzabile
                'Cerchio con croce al centro
                e.Graphics.DrawEllipse(Penna, _
                                        RealToPrinterX(PosX - Punto.DimSimb / 4, Orig.X), _
                                        RealToPrinterY(PosY + Punto.DimSimb / 4, Orig.Y), _
                                        CSng(Punto.DimSimb * 0.5 / ScalaStampa * FattUniMis), _
                                        CSng(Punto.DimSimb * 0.5 / ScalaStampa * FattUniMis))
                ' The cross keeps the full DimSimb span of case 1, while only the circle is
                ' halved.
                ReDim VertPrinter(3)
                VertPrinter(0).X = RealToPrinterX(PosX - Punto.DimSimb / 2 * _
                    System.Math.Sin(Punto.RotSimb), Orig.X)
                VertPrinter(0).Y = RealToPrinterY(PosY - Punto.DimSimb / 2 * _
                    System.Math.Cos(Punto.RotSimb), Orig.Y)
                VertPrinter(1).X = RealToPrinterX(PosX + Punto.DimSimb / 2 * _
                    System.Math.Sin(Punto.RotSimb), Orig.X)
                VertPrinter(1).Y = RealToPrinterY(PosY + Punto.DimSimb / 2 * _
                    System.Math.Cos(Punto.RotSimb), Orig.Y)
                VertPrinter(2).X = RealToPrinterX(PosX - Punto.DimSimb / 2 * _
                    System.Math.Sin(Punto.RotSimb + Math.PI / 2), Orig.X)
                VertPrinter(2).Y = RealToPrinterY(PosY - Punto.DimSimb / 2 * _
                    System.Math.Cos(Punto.RotSimb + Math.PI / 2), Orig.Y)
                VertPrinter(3).X = RealToPrinterX(PosX + Punto.DimSimb / 2 * _
                    System.Math.Sin(Punto.RotSimb + Math.PI / 2), Orig.X)
                VertPrinter(3).Y = RealToPrinterY(PosY + Punto.DimSimb / 2 * _
                    System.Math.Cos(Punto.RotSimb + Math.PI / 2), Orig.Y)
                For i = 0 To 3 Step 2
                    e.Graphics.DrawLine(Penna, VertPrinter(i), VertPrinter(i + 1))
                Next

            ' A half-size version of case 6: a square of side DimSimb/2, with corner radius
            ' DimSimb·0.5·sin(π/4), and a cross of full length DimSimb. Example with DimSimb = 2
            ' and RotSimb = 0: the corners are at (±0.5, ±0.5) about the centre, and the arm ends
            ' are at ±1, so the arms extend 0.5 past each side.
            Case 12     ' Punto CATASTALE DUC
                ' Five entries, with the last one closing the square as in case 4.
                ReDim VertPrinter(4)
                VertPrinter(0).X = RealToPrinterX(PosX - Punto.DimSimb * 0.5 * CSng(Math.Sin(Math.PI / 4)) * _
                    System.Math.Sin(Math.PI / 4 + Punto.RotSimb), Orig.X)
                VertPrinter(0).Y = RealToPrinterY(PosY - Punto.DimSimb * 0.5 * CSng(Math.Sin(Math.PI / 4)) * _
                    System.Math.Cos(Math.PI / 4 + Punto.RotSimb), Orig.Y)
                VertPrinter(1).X = RealToPrinterX(PosX - Punto.DimSimb * 0.5 * CSng(Math.Sin(Math.PI / 4)) * _
                    System.Math.Sin(3 * Math.PI / 4 + Punto.RotSimb), Orig.X)
                VertPrinter(1).Y = RealToPrinterY(PosY - Punto.DimSimb * 0.5 * CSng(Math.Sin(Math.PI / 4)) * _
                    System.Math.Cos(3 * Math.PI / 4 + Punto.RotSimb), Orig.Y)
                VertPrinter(2).X = RealToPrinterX(PosX - Punto.DimSimb * 0.5 * CSng(Math.Sin(Math.PI / 4)) * _
                    System.Math.Sin(5 * Math.PI / 4 + Punto.RotSimb), Orig.X)
                VertPrinter(2).Y = RealToPrinterY(PosY - Punto.DimSimb * 0.5 * CSng(Math.Sin(Math.PI / 4)) * _
                    System.Math.Cos(5 * Math.PI / 4 + Punto.RotSimb), Orig.Y)
                VertPrinter(3).X = RealToPrinterX(PosX - Punto.DimSimb * 0.5 * CSng(Math.Sin(Math.PI / 4)) * _
                    System.Math.Sin(7 * Math.PI / 4 + Punto.RotSimb), Orig.X)
                VertPrinter(3).Y = RealToPrinterY(PosY - Punto.DimSimb * 0.5 * CSng(Math.Sin(Math.PI / 4)) * _
                    System.Math.Cos(7 * Math.PI / 4 + Punto.RotSimb), Orig.Y)
                VertPrinter(4) = VertPrinter(0)
                e.Graphics.DrawLines(Penna, VertPrinter)

                ' Resized to 4 points for the cross pairs, as in case 6.
                ReDim VertPrinter(3)
                VertPrinter(0).X = RealToPrinterX(PosX - Punto.DimSimb / 2 * System.Math.Sin(Punto.RotSimb), Orig.X)
                VertPrinter(0).Y = RealToPrinterY(PosY - Punto.DimSimb / 2 * System.Math.Cos(Punto.RotSimb), Orig.Y)
                VertPrinter(1).X = RealToPrinterX(PosX + Punto.DimSimb / 2 * System.Math.Sin(Punto.RotSimb), Orig.X)
                VertPrinter(1).Y = RealToPrinterY(PosY + Punto.DimSimb / 2 * System.Math.Cos(Punto.RotSimb), Orig.Y)

                VertPrinter(2).X = RealToPrinterX(PosX - Punto.DimSimb / 2 * System.Math.Sin(Punto.RotSimb + Math.PI / 2), Orig.X)
                VertPrinter(2).Y = RealToPrinterY(PosY - Punto.DimSimb / 2 * System.Math.Cos(Punto.RotSimb + Math.PI / 2), Orig.Y)
                VertPrinter(3).X = RealToPrinterX(PosX + Punto.DimSimb / 2 * System.Math.Sin(Punto.RotSimb + Math.PI / 2), Orig.X)
                VertPrinter(3).Y = RealToPrinterY(PosY + Punto.DimSimb / 2 * System.Math.Cos(Punto.RotSimb + Math.PI / 2), Orig.Y)

                For i = 0 To 3 Step 2
                    e.Graphics.DrawLine(Penna, VertPrinter(i), VertPrinter(i + 1))
                Next

            ' Two concentric circles, of diameter DimSimb and DimSimb/2. Neither uses RotSimb.
            Case 13      ' Punto SPONDALE con PLANIMETRICO (cerchio + cerchio)
                e.Graphics.DrawEllipse(Penna, _
                                        RealToPrinterX(PosX - (Punto.DimSimb / 2), Orig.X), _
                                        RealToPrinterY(PosY + (Punto.DimSimb / 2), Orig.Y), _
                                        CSng(Punto.DimSimb / ScalaStampa * FattUniMis), _
                                        CSng(Punto.DimSimb / ScalaStampa * FattUniMis))
                ' Inner circle: its corner moves in to (PosX − d/4, PosY + d/4), and its side is
                ' half that of the outer circle.
                e.Graphics.DrawEllipse(Penna, _
                                        RealToPrinterX(PosX - (Punto.DimSimb / 4), Orig.X), _
                                        RealToPrinterY(PosY + (Punto.DimSimb / 4), Orig.Y), _
                                        CSng(Punto.DimSimb * 0.5 / ScalaStampa * FattUniMis), _
                                        CSng(Punto.DimSimb * 0.5 / ScalaStampa * FattUniMis))

            ' Two concentric squares of side DimSimb and DimSimb/2, both turned by the same
            ' RotSimb.
            Case 14      ' CATASTALE DUC UNIFICATO
                ' Five entries, the last one closing each outline.
                ReDim VertPrinter(4)
                VertPrinter(0).X = RealToPrinterX(PosX - Punto.DimSimb * CSng(Math.Sin(Math.PI / 4)) * _
                    System.Math.Sin(Math.PI / 4 + Punto.RotSimb), Orig.X)
                VertPrinter(0).Y = RealToPrinterY(PosY - Punto.DimSimb * CSng(Math.Sin(Math.PI / 4)) * _
                    System.Math.Cos(Math.PI / 4 + Punto.RotSimb), Orig.Y)

                VertPrinter(1).X = RealToPrinterX(PosX - Punto.DimSimb * CSng(Math.Sin(Math.PI / 4)) * _
                    System.Math.Sin(3 * Math.PI / 4 + Punto.RotSimb), Orig.X)
                VertPrinter(1).Y = RealToPrinterY(PosY - Punto.DimSimb * CSng(Math.Sin(Math.PI / 4)) * _
                    System.Math.Cos(3 * Math.PI / 4 + Punto.RotSimb), Orig.Y)

                VertPrinter(2).X = RealToPrinterX(PosX - Punto.DimSimb * CSng(Math.Sin(Math.PI / 4)) * _
                    System.Math.Sin(5 * Math.PI / 4 + Punto.RotSimb), Orig.X)
                VertPrinter(2).Y = RealToPrinterY(PosY - Punto.DimSimb * CSng(Math.Sin(Math.PI / 4)) * _
                    System.Math.Cos(5 * Math.PI / 4 + Punto.RotSimb), Orig.Y)
                VertPrinter(3).X = RealToPrinterX(PosX - Punto.DimSimb * CSng(Math.Sin(Math.PI / 4)) * _
                    System.Math.Sin(7 * Math.PI / 4 + Punto.RotSimb), Orig.X)
                VertPrinter(3).Y = RealToPrinterY(PosY - Punto.DimSimb * CSng(Math.Sin(Math.PI / 4)) * _
                    System.Math.Cos(7 * Math.PI / 4 + Punto.RotSimb), Orig.Y)
                VertPrinter(4) = VertPrinter(0)
                e.Graphics.DrawLines(Penna, VertPrinter)

                ' The 5-entry array is reused without ReDim for the inner square. All five entries
                ' are rewritten, including the closing copy at index 4, so no vertex of the outer
                ' square carries over into the inner outline.
                VertPrinter(0).X = RealToPrinterX(PosX - Punto.DimSimb * 0.5 * CSng(Math.Sin(Math.PI / 4)) * _
                    System.Math.Sin(Math.PI / 4 + Punto.RotSimb), Orig.X)
                VertPrinter(0).Y = RealToPrinterY(PosY - Punto.DimSimb * 0.5 * CSng(Math.Sin(Math.PI / 4)) * _
                    System.Math.Cos(Math.PI / 4 + Punto.RotSimb), Orig.Y)
                VertPrinter(1).X = RealToPrinterX(PosX - Punto.DimSimb * 0.5 * CSng(Math.Sin(Math.PI / 4)) * _
                    System.Math.Sin(3 * Math.PI / 4 + Punto.RotSimb), Orig.X)
                VertPrinter(1).Y = RealToPrinterY(PosY - Punto.DimSimb * 0.5 * CSng(Math.Sin(Math.PI / 4)) * _
                    System.Math.Cos(3 * Math.PI / 4 + Punto.RotSimb), Orig.Y)
                VertPrinter(2).X = RealToPrinterX(PosX - Punto.DimSimb * 0.5 * CSng(Math.Sin(Math.PI / 4)) * _
                    System.Math.Sin(5 * Math.PI / 4 + Punto.RotSimb), Orig.X)
                VertPrinter(2).Y = RealToPrinterY(PosY - Punto.DimSimb * 0.5 * CSng(Math.Sin(Math.PI / 4)) * _
                    System.Math.Cos(5 * Math.PI / 4 + Punto.RotSimb), Orig.Y)
                VertPrinter(3).X = RealToPrinterX(PosX - Punto.DimSimb * 0.5 * CSng(Math.Sin(Math.PI / 4)) * _
                    System.Math.Sin(7 * Math.PI / 4 + Punto.RotSimb), Orig.X)
                VertPrinter(3).Y = RealToPrinterY(PosY - Punto.DimSimb * 0.5 * CSng(Math.Sin(Math.PI / 4)) * _
                    System.Math.Cos(7 * Math.PI / 4 + Punto.RotSimb), Orig.Y)
                ' The first vertex is copied again, because entry 4 still holds the outer square's
                ' first corner.
                VertPrinter(4) = VertPrinter(0)
                e.Graphics.DrawLines(Penna, VertPrinter)

            ' Two concentric triangles with vertices at radius DimSimb/2 and DimSimb/4, both
            ' pointing along RotSimb, so the inner one is the outer one at half scale.
            Case 15
                ReDim VertPrinter(3)
                VertPrinter(0).X = RealToPrinterX(PosX + Punto.DimSimb / 2 * System.Math.Sin(Punto.RotSimb), Orig.X)
                VertPrinter(0).Y = RealToPrinterY(PosY + Punto.DimSimb / 2 * System.Math.Cos(Punto.RotSimb), Orig.Y)
                VertPrinter(1).X = RealToPrinterX(PosX + Punto.DimSimb / 2 * System.Math.Sin(Punto.RotSimb + 2 * Math.PI / 3), Orig.X)
                VertPrinter(1).Y = RealToPrinterY(PosY + Punto.DimSimb / 2 * System.Math.Cos(Punto.RotSimb + 2 * Math.PI / 3), Orig.Y)

                VertPrinter(2).X = RealToPrinterX(PosX + Punto.DimSimb / 2 * System.Math.Sin(Punto.RotSimb + 4 * Math.PI / 3), Orig.X)
                VertPrinter(2).Y = RealToPrinterY(PosY + Punto.DimSimb / 2 * System.Math.Cos(Punto.RotSimb + 4 * Math.PI / 3), Orig.Y)
                VertPrinter(3).X = RealToPrinterX(PosX + Punto.DimSimb / 2 * System.Math.Sin(Punto.RotSimb), Orig.X)
                VertPrinter(3).Y = RealToPrinterY(PosY + Punto.DimSimb / 2 * System.Math.Cos(Punto.RotSimb), Orig.Y)

                ' After the outer outline is drawn, the same 4-entry array is reused for the inner
                ' triangle. Every entry is overwritten before the second DrawLines.
                e.Graphics.DrawLines(Penna, VertPrinter)

                'triangolo

                VertPrinter(0).X = RealToPrinterX(PosX + Punto.DimSimb / 4 * System.Math.Sin(Punto.RotSimb), Orig.X)
                VertPrinter(0).Y = RealToPrinterY(PosY + Punto.DimSimb / 4 * System.Math.Cos(Punto.RotSimb), Orig.Y)
                VertPrinter(1).X = RealToPrinterX(PosX + Punto.DimSimb / 4 * System.Math.Sin(Punto.RotSimb + 2 * Math.PI / 3), Orig.X)
                VertPrinter(1).Y = RealToPrinterY(PosY + Punto.DimSimb / 4 * System.Math.Cos(Punto.RotSimb + 2 * Math.PI / 3), Orig.Y)

                VertPrinter(2).X = RealToPrinterX(PosX + Punto.DimSimb / 4 * System.Math.Sin(Punto.RotSimb + 4 * Math.PI / 3), Orig.X)
                VertPrinter(2).Y = RealToPrinterY(PosY + Punto.DimSimb / 4 * System.Math.Cos(Punto.RotSimb + 4 * Math.PI / 3), Orig.Y)
                VertPrinter(3).X = RealToPrinterX(PosX + Punto.DimSimb / 4 * System.Math.Sin(Punto.RotSimb), Orig.X)
                VertPrinter(3).Y = RealToPrinterY(PosY + Punto.DimSimb / 4 * System.Math.Cos(Punto.RotSimb), Orig.Y)

                e.Graphics.DrawLines(Penna, VertPrinter)

            Case Else
                'Verifica se il punto e' un punto aggiunto dalla libreria utente
                If Punto.Simbolo > 100 Then

                    ' Two entries, the ends of one user segment. They are reused on every pass,
                    ' because each DrawLine finishes before the next pair is computed.
                    ReDim VertPrinter(1)

                    ' VertSimb is read in pairs (i−1, i) for i = 2, 4, 6 and so on, so entries
                    ' 1–2, 3–4 and so on form separate segments and entry 0 is never read. With an
                    ' upper bound below 2 nothing is drawn. With an odd upper bound, for example
                    ' 5, the segments are 1–2 and 3–4 and entry 5 is left out.
                    For i = 2 To Punto.VertSimb.GetUpperBound(0) Step 2
                        ' Each stored vertex (vx, vy) is scaled by DimSimb and turned clockwise by
                        ' RotSimb: X = PosX + (vx·cos R + vy·sin R)·d and Y = PosY + (−vx·sin R +
                        ' vy·cos R)·d. This matches the convention of the built-in shapes, so (0,
                        ' 1) lands at the offset (d·sin R, d·cos R). With R = π/2 and d = 2, (0,
                        ' 1) maps to (PosX + 2, PosY) and (1, 0) maps to (PosX, PosY − 2).
                        VertPrinter(0).X = RealToPrinterX(PosX + Punto.VertSimb(i - 1).X * System.Math.Cos(Punto.RotSimb) * Punto.DimSimb + _
                                                    Punto.VertSimb(i - 1).Y * System.Math.Sin(Punto.RotSimb) * Punto.DimSimb, Orig.X)
                        ' The minus applies only to the first term, so the Y offset is −vx·sin R·d
                        ' + vy·cos R·d and not minus the whole sum.
                        VertPrinter(0).Y = RealToPrinterY(PosY - Punto.VertSimb(i - 1).X * System.Math.Sin(Punto.RotSimb) * Punto.DimSimb + _
                                                    Punto.VertSimb(i - 1).Y * System.Math.Cos(Punto.RotSimb) * Punto.DimSimb, Orig.Y)

                        ' The second end of the segment goes through the same scale and rotation
                        ' as the first.
                        VertPrinter(1).X = RealToPrinterX(PosX + Punto.VertSimb(i).X * System.Math.Cos(Punto.RotSimb) * Punto.DimSimb + _
                                                    Punto.VertSimb(i).Y * System.Math.Sin(Punto.RotSimb) * Punto.DimSimb, Orig.X)
                        VertPrinter(1).Y = RealToPrinterY(PosY - Punto.VertSimb(i).X * System.Math.Sin(Punto.RotSimb) * Punto.DimSimb + _
                                                    Punto.VertSimb(i).Y * System.Math.Cos(Punto.RotSimb) * Punto.DimSimb, Orig.Y)

                        ' Each pair is drawn as a separate line, so a user symbol can be made of
                        ' disconnected strokes.
                        e.Graphics.DrawLine(Penna, VertPrinter(0), VertPrinter(1))
                    Next

                End If
        End Select

    End Sub

#End Region

End Class

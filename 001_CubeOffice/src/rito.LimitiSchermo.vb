Imports System.Windows.Forms.Ribbon35
Imports ExifMetadata
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Drawing
Imports CubeDoc

Imports System.Data.SqlClient

Imports System.Math
Imports System.Windows.Forms
Imports System.Net.Mail

Imports System.Data.SQLite

Imports CubeDoc.Utility
Imports CubeDoc.CubeEntity
Imports CubeDoc.Layer
Imports CubeDoc.CubeStyle
Imports CubeDoc.Types
Imports RefSystemDatum

Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm


#Region "Variabili Private"

#End Region

#Region "Variabili Globali"

#End Region


    ''' <summary>
    ''' Draws the marker for an object-snap kind at a world position. The point goes through
    ''' RealToScreenX/RealToScreenY and every glyph is centred on it, sized from DimSimbOsnap. A
    ''' grey caption from MsgLoader goes beside it. A TipoSnap outside 1 to 14 matches no Case and
    ''' draws nothing, but the font and pen are still created and disposed.
    ''' </summary>
    Private Sub DisegnaSimboloSnap(ByVal TipoSnap As Short, _
                                ByVal CurPosX As Double, ByVal CurPosY As Double, _
                                ByVal BufferGr As System.Drawing.Graphics)
        ' Font and pen are built on every call and released at the end of the method, so nothing
        ' is kept between redraws. The pen colour is entry 40 of the shared colour table, drawn 2
        ' pixels wide and solid.
        Dim SnapFont As New Font("Arial", 9)
        Dim SnapPen As New System.Drawing.Pen(AppShared.GlobalColorTable.GlobalColorTable.ColorTable(40))
        SnapPen.Width = 2
        SnapPen.DashStyle = System.Drawing.Drawing2D.DashStyle.Solid

        Select Case TipoSnap
            Case 1      ' finePunto
                ' The top-left corner is the centre minus half the symbol size, so the square is
                ' centred on the point. For example, with DimSimbOsnap 10 and screen point (100,
                ' 50), the rectangle is (95, 45, 10, 10).
                BufferGr.DrawRectangle(SnapPen, RealToScreenX(CurPosX) - DimSimbOsnap / 2, _
                         RealToScreenY(CurPosY) - DimSimbOsnap / 2, DimSimbOsnap, DimSimbOsnap)
                ' Every case puts its caption one symbol size to the right and one and a half
                ' sizes above the point. With size 10 at (100, 50), the text starts at (110, 35).
                BufferGr.DrawString(MsgLoader.GetMsg(1870), SnapFont, Brushes.Gray, RealToScreenX(CurPosX) + DimSimbOsnap, CSng(RealToScreenY(CurPosY) - DimSimbOsnap * 1.5))

            Case 2      ' Centro
                BufferGr.DrawEllipse(SnapPen, RealToScreenX(CurPosX) - DimSimbOsnap / 2, _
                           RealToScreenY(CurPosY) - DimSimbOsnap / 2, DimSimbOsnap, DimSimbOsnap)
                ' A horizontal and a vertical stroke, each one symbol size long, cross at the
                ' centre of the circle.
                BufferGr.DrawLine(SnapPen, RealToScreenX(CurPosX) - DimSimbOsnap / 2, RealToScreenY(CurPosY), RealToScreenX(CurPosX) + DimSimbOsnap / 2, RealToScreenY(CurPosY))
                BufferGr.DrawLine(SnapPen, RealToScreenX(CurPosX), RealToScreenY(CurPosY) + DimSimbOsnap / 2, RealToScreenX(CurPosX), RealToScreenY(CurPosY) - DimSimbOsnap / 2)
                BufferGr.DrawString(MsgLoader.GetMsg(476), SnapFont, Brushes.Gray, RealToScreenX(CurPosX) + DimSimbOsnap, CSng(RealToScreenY(CurPosY) - DimSimbOsnap * 1.5))

            Case 3      ' Vertice
                ' Three strokes make a triangle whose apex is half a size above the point and
                ' whose base is half a size below it.
                BufferGr.DrawLine(SnapPen, RealToScreenX(CurPosX), RealToScreenY(CurPosY) - DimSimbOsnap / 2, RealToScreenX(CurPosX) + DimSimbOsnap / 2, RealToScreenY(CurPosY) + DimSimbOsnap / 2)
                BufferGr.DrawLine(SnapPen, RealToScreenX(CurPosX) + DimSimbOsnap / 2, RealToScreenY(CurPosY) + DimSimbOsnap / 2, RealToScreenX(CurPosX) - DimSimbOsnap / 2, RealToScreenY(CurPosY) + DimSimbOsnap / 2)
                BufferGr.DrawLine(SnapPen, RealToScreenX(CurPosX) - DimSimbOsnap / 2, RealToScreenY(CurPosY) + DimSimbOsnap / 2, RealToScreenX(CurPosX), RealToScreenY(CurPosY) - DimSimbOsnap / 2)
                BufferGr.DrawString(MsgLoader.GetMsg(477), SnapFont, Brushes.Gray, RealToScreenX(CurPosX) + DimSimbOsnap, CSng(RealToScreenY(CurPosY) - DimSimbOsnap * 1.5))

            Case 4      ' Quadrante
                BufferGr.DrawEllipse(SnapPen, RealToScreenX(CurPosX) - DimSimbOsnap / 2, _
                           RealToScreenY(CurPosY) - DimSimbOsnap / 2, DimSimbOsnap, DimSimbOsnap)
                BufferGr.DrawString(MsgLoader.GetMsg(478), SnapFont, Brushes.Gray, RealToScreenX(CurPosX) + DimSimbOsnap, CSng(RealToScreenY(CurPosY) - DimSimbOsnap * 1.5))

            Case 5      ' MediaGPS
                ' The diamond's half-diagonal is DimSimbOsnap / 1.5, rounded to a whole number by
                ' Convert.ToInt16 (to nearest, ties to even). With size 10 it is 6.67, which
                ' becomes 7. The four strokes run left, bottom, right, top and back to left.
                BufferGr.DrawLine(SnapPen, RealToScreenX(CurPosX) - Convert.ToInt16(DimSimbOsnap / 1.5), _
                            RealToScreenY(CurPosY), _
                            RealToScreenX(CurPosX), RealToScreenY(CurPosY) + Convert.ToInt16(DimSimbOsnap / 1.5))
                BufferGr.DrawLine(SnapPen, RealToScreenX(CurPosX), _
                            RealToScreenY(CurPosY) + Convert.ToInt16(DimSimbOsnap / 1.5), _
                            RealToScreenX(CurPosX) + Convert.ToInt16(DimSimbOsnap / 1.5), RealToScreenY(CurPosY))
                BufferGr.DrawLine(SnapPen, RealToScreenX(CurPosX) + Convert.ToInt16(DimSimbOsnap / 1.5), _
                            RealToScreenY(CurPosY), _
                            RealToScreenX(CurPosX), RealToScreenY(CurPosY) - Convert.ToInt16(DimSimbOsnap / 1.5))
                BufferGr.DrawLine(SnapPen, RealToScreenX(CurPosX), RealToScreenY(CurPosY) - Convert.ToInt16(DimSimbOsnap / 1.5), RealToScreenX(CurPosX) - Convert.ToInt16(DimSimbOsnap / 1.5), RealToScreenY(CurPosY))
                BufferGr.DrawString(MsgLoader.GetMsg(479), SnapFont, Brushes.Gray, RealToScreenX(CurPosX) + DimSimbOsnap, CSng(RealToScreenY(CurPosY) - DimSimbOsnap * 1.5))


            Case 6      ' formeChiuse
                ' Two diagonals across a square one symbol size wide form an X centred on the
                ' point.
                BufferGr.DrawLine(SnapPen, RealToScreenX(CurPosX) - DimSimbOsnap / 2, _
                            RealToScreenY(CurPosY) - DimSimbOsnap / 2, _
                            RealToScreenX(CurPosX) + DimSimbOsnap / 2, RealToScreenY(CurPosY) + DimSimbOsnap / 2)
                BufferGr.DrawLine(SnapPen, RealToScreenX(CurPosX) - DimSimbOsnap / 2, _
                            RealToScreenY(CurPosY) + DimSimbOsnap / 2, _
                            RealToScreenX(CurPosX) + DimSimbOsnap / 2, RealToScreenY(CurPosY) - DimSimbOsnap / 2)
                BufferGr.DrawString(MsgLoader.GetMsg(480), SnapFont, Brushes.Gray, RealToScreenX(CurPosX) + DimSimbOsnap, CSng(RealToScreenY(CurPosY) - DimSimbOsnap * 1.5))

            Case 7      ' Rettangolo
                ' The half-size here is DimSimbOsnap / 1.8, rounded by Convert.ToInt16, so size 10
                ' gives 6. The two diagonals plus the top and bottom edges drawn below give a
                ' closed hourglass shape.
                BufferGr.DrawLine(SnapPen, RealToScreenX(CurPosX) - Convert.ToInt16(DimSimbOsnap / 1.8), _
                            RealToScreenY(CurPosY) - Convert.ToInt16(DimSimbOsnap / 1.8), _
                            RealToScreenX(CurPosX) + Convert.ToInt16(DimSimbOsnap / 1.8), _
                            RealToScreenY(CurPosY) + Convert.ToInt16(DimSimbOsnap / 1.8))
                BufferGr.DrawLine(SnapPen, RealToScreenX(CurPosX) - Convert.ToInt16(DimSimbOsnap / 1.8), _
                            RealToScreenY(CurPosY) + Convert.ToInt16(DimSimbOsnap / 1.8), _
                            RealToScreenX(CurPosX) + Convert.ToInt16(DimSimbOsnap / 1.8), _
                            RealToScreenY(CurPosY) - Convert.ToInt16(DimSimbOsnap / 1.8))
                BufferGr.DrawLine(SnapPen, RealToScreenX(CurPosX) - Convert.ToInt16(DimSimbOsnap / 1.8), _
                            RealToScreenY(CurPosY) - Convert.ToInt16(DimSimbOsnap / 1.8), _
                            RealToScreenX(CurPosX) + Convert.ToInt16(DimSimbOsnap / 1.8), _
                            RealToScreenY(CurPosY) - Convert.ToInt16(DimSimbOsnap / 1.8))
                BufferGr.DrawLine(SnapPen, RealToScreenX(CurPosX) - Convert.ToInt16(DimSimbOsnap / 1.8), _
                            RealToScreenY(CurPosY) + Convert.ToInt16(DimSimbOsnap / 1.8), _
                            RealToScreenX(CurPosX) + Convert.ToInt16(DimSimbOsnap / 1.8), _
                            RealToScreenY(CurPosY) + Convert.ToInt16(DimSimbOsnap / 1.8))
                BufferGr.DrawString(MsgLoader.GetMsg(481), SnapFont, Brushes.Gray, RealToScreenX(CurPosX) + DimSimbOsnap, CSng(RealToScreenY(CurPosY) - DimSimbOsnap * 1.5))

            Case 8      ' QuadratoSnap
                ' The left and bottom edges of the square, plus two half-length strokes from the
                ' left midpoint to the centre and from the centre down, draw a corner inside a
                ' corner.
                BufferGr.DrawLine(SnapPen, RealToScreenX(CurPosX) - DimSimbOsnap / 2, _
                            RealToScreenY(CurPosY) - DimSimbOsnap / 2, _
                            RealToScreenX(CurPosX) - DimSimbOsnap / 2, RealToScreenY(CurPosY) + DimSimbOsnap / 2)
                BufferGr.DrawLine(SnapPen, RealToScreenX(CurPosX) - DimSimbOsnap / 2, _
                            RealToScreenY(CurPosY) + DimSimbOsnap / 2, _
                            RealToScreenX(CurPosX) + DimSimbOsnap / 2, RealToScreenY(CurPosY) + DimSimbOsnap / 2)
                BufferGr.DrawLine(SnapPen, RealToScreenX(CurPosX) - DimSimbOsnap / 2, RealToScreenY(CurPosY), RealToScreenX(CurPosX), RealToScreenY(CurPosY))
                BufferGr.DrawLine(SnapPen, RealToScreenX(CurPosX), RealToScreenY(CurPosY), RealToScreenX(CurPosX), RealToScreenY(CurPosY) + DimSimbOsnap / 2)

                BufferGr.DrawString(MsgLoader.GetMsg(482), SnapFont, Brushes.Gray, RealToScreenX(CurPosX) + DimSimbOsnap, CSng(RealToScreenY(CurPosY) - DimSimbOsnap * 1.5))

            Case 9      ' ArcSnap
                ' The circle has radius DimSimbOsnap / 2. The stroke below uses DimSimbOsnap
                ' divided by the square root of 2, so with size 10 it runs from 7.07 pixels above
                ' the centre to 7.07 pixels to its right.
                BufferGr.DrawEllipse(SnapPen, RealToScreenX(CurPosX) - DimSimbOsnap / 2, _
                 RealToScreenY(CurPosY) - DimSimbOsnap / 2, DimSimbOsnap, DimSimbOsnap)
                BufferGr.DrawLine(SnapPen, RealToScreenX(CurPosX), RealToScreenY(CurPosY) - DimSimbOsnap / 1.4142135F, RealToScreenX(CurPosX) + DimSimbOsnap / 1.4142135F, RealToScreenY(CurPosY))
                BufferGr.DrawString(MsgLoader.GetMsg(483), SnapFont, Brushes.Gray, RealToScreenX(CurPosX) + DimSimbOsnap, CSng(RealToScreenY(CurPosY) - DimSimbOsnap * 1.5))

            Case 10     ' terminazione
                ' Two parallel slanted strokes: one from the top-left corner to the right
                ' midpoint, the other from the left midpoint to the bottom-right corner.
                BufferGr.DrawLine(SnapPen, RealToScreenX(CurPosX) - DimSimbOsnap / 2, RealToScreenY(CurPosY) - DimSimbOsnap / 2, RealToScreenX(CurPosX) + DimSimbOsnap / 2, RealToScreenY(CurPosY))
                BufferGr.DrawLine(SnapPen, RealToScreenX(CurPosX) - DimSimbOsnap / 2, RealToScreenY(CurPosY), RealToScreenX(CurPosX) + DimSimbOsnap / 2, RealToScreenY(CurPosY) + DimSimbOsnap / 2)
                BufferGr.DrawString(MsgLoader.GetMsg(484), SnapFont, Brushes.Gray, RealToScreenX(CurPosX) + DimSimbOsnap, CSng(RealToScreenY(CurPosY) - DimSimbOsnap * 1.5))

            Case 11     ' perpendicolare
                ' Both pieces lie on the same top-left to bottom-right diagonal. The gap between
                ' the centre and one third of the size leaves the line visibly broken.
                BufferGr.DrawLine(SnapPen, RealToScreenX(CurPosX) - DimSimbOsnap / 2, RealToScreenY(CurPosY) - DimSimbOsnap / 2, RealToScreenX(CurPosX), RealToScreenY(CurPosY))
                BufferGr.DrawLine(SnapPen, RealToScreenX(CurPosX) + DimSimbOsnap / 3, RealToScreenY(CurPosY) + DimSimbOsnap / 3, RealToScreenX(CurPosX) + DimSimbOsnap / 2, RealToScreenY(CurPosY) + DimSimbOsnap / 2)
                BufferGr.DrawString(MsgLoader.GetMsg(485), SnapFont, Brushes.Gray, RealToScreenX(CurPosX) + DimSimbOsnap, CSng(RealToScreenY(CurPosY) - DimSimbOsnap * 1.5))

            Case 12
                ' The same corner-in-corner shape as case 8, plus a fifth stroke from the centre
                ' to the top-right corner.
                BufferGr.DrawLine(SnapPen, RealToScreenX(CurPosX) - DimSimbOsnap / 2, RealToScreenY(CurPosY) - DimSimbOsnap / 2, RealToScreenX(CurPosX) - DimSimbOsnap / 2, RealToScreenY(CurPosY) + DimSimbOsnap / 2)
                BufferGr.DrawLine(SnapPen, RealToScreenX(CurPosX) - DimSimbOsnap / 2, RealToScreenY(CurPosY) + DimSimbOsnap / 2, RealToScreenX(CurPosX) + DimSimbOsnap / 2, RealToScreenY(CurPosY) + DimSimbOsnap / 2)
                BufferGr.DrawLine(SnapPen, RealToScreenX(CurPosX) - DimSimbOsnap / 2, RealToScreenY(CurPosY), RealToScreenX(CurPosX), RealToScreenY(CurPosY))
                BufferGr.DrawLine(SnapPen, RealToScreenX(CurPosX), RealToScreenY(CurPosY), RealToScreenX(CurPosX), RealToScreenY(CurPosY) + DimSimbOsnap / 2)
                BufferGr.DrawLine(SnapPen, RealToScreenX(CurPosX), RealToScreenY(CurPosY), RealToScreenX(CurPosX) + DimSimbOsnap / 2, RealToScreenY(CurPosY) - DimSimbOsnap / 2)
                BufferGr.DrawString(MsgLoader.GetMsg(486), SnapFont, Brushes.Gray, RealToScreenX(CurPosX) + DimSimbOsnap, CSng(RealToScreenY(CurPosY) - DimSimbOsnap * 1.5))

            Case 13     ' nodo
                ' A cross whose four arms stop one sixth of the size from the centre, leaving the
                ' point itself clear. With size 10 each arm runs from 5 to about 1.67 pixels out.
                BufferGr.DrawLine(SnapPen, RealToScreenX(CurPosX) - DimSimbOsnap / 2, RealToScreenY(CurPosY), RealToScreenX(CurPosX) - DimSimbOsnap / 6, RealToScreenY(CurPosY))
                BufferGr.DrawLine(SnapPen, RealToScreenX(CurPosX) + DimSimbOsnap / 6, RealToScreenY(CurPosY), RealToScreenX(CurPosX) + DimSimbOsnap / 2, RealToScreenY(CurPosY))
                BufferGr.DrawLine(SnapPen, RealToScreenX(CurPosX), RealToScreenY(CurPosY) - DimSimbOsnap / 2, RealToScreenX(CurPosX), RealToScreenY(CurPosY) - DimSimbOsnap / 6)
                BufferGr.DrawLine(SnapPen, RealToScreenX(CurPosX), RealToScreenY(CurPosY) + DimSimbOsnap / 6, RealToScreenX(CurPosX), RealToScreenY(CurPosY) + DimSimbOsnap / 2)
                BufferGr.DrawString(MsgLoader.GetMsg(487), SnapFont, Brushes.Gray, RealToScreenX(CurPosX) + DimSimbOsnap, CSng(RealToScreenY(CurPosY) - DimSimbOsnap * 1.5))

            Case 14     ' Circle
                ' A plain circle of diameter DimSimbOsnap, the same shape case 4 draws, told apart
                ' only by its caption.
                BufferGr.DrawEllipse(SnapPen, RealToScreenX(CurPosX) - DimSimbOsnap / 2, _
                        RealToScreenY(CurPosY) - DimSimbOsnap / 2, DimSimbOsnap, DimSimbOsnap)
                BufferGr.DrawString(MsgLoader.GetMsg(488), SnapFont, Brushes.Gray, RealToScreenX(CurPosX) + DimSimbOsnap, CSng(RealToScreenY(CurPosY) - DimSimbOsnap * 1.5))
        End Select
        SnapFont.Dispose()
        SnapPen.Dispose()
    End Sub

    ''' <summary>
    ''' Reports whether two screen segments (xp1,yp1)-(xp2,yp2) and (xp3,yp3)-(xp4,yp4) meet. It
    ''' builds slope-intercept lines and solves for their crossing point. The crossing counts only
    ''' if it lies inside both segments' bounding boxes, widened by var_global.Teta.
    ''' </summary>
    Private Function ScreenIntersection(ByVal xp1 As Single, ByVal yp1 As Single, ByVal xp2 As Single, ByVal yp2 As Single, _
                                        ByVal xp3 As Single, ByVal yp3 As Single, ByVal xp4 As Single, ByVal yp4 As Single) As Boolean

        ' A vertical segment has zero run, so its slope is left at this very large value instead
        ' of being divided by zero.
        Dim m1 As Double = 9000000000000000
        Dim m2 As Double = 9000000000000000
        Dim x1 As Single
        Dim x2 As Single
        Dim y1 As Single
        Dim y2 As Single
        Dim x3 As Single
        Dim x4 As Single
        Dim y3 As Single
        Dim y4 As Single
        Dim Xint As Single
        Dim Yint As Single

        If xp2 - xp1 <> 0 Then
            m1 = (yp2 - yp1) / (xp2 - xp1)
        End If
        If xp4 - xp3 <> 0 Then
            m2 = (yp4 - yp3) / (xp4 - xp3)
        End If
        ' Slopes closer than Teta return True at once, with no position check. Parallel segments,
        ' including two vertical ones, therefore always count as intersecting.
        If Math.Abs(m1 - m2) < var_global.Teta Then
            ScreenIntersection = True

            Exit Function
        End If

        ' This solves m1(x - xp1) + yp1 = m2(x - xp3) + yp3 for x. For (0,0)-(10,10) with m1 = 1
        ' and (0,10)-(10,0) with m2 = -1, Xint = (0 - 0 - 0 + 10) / 2 = 5 and Yint = 5.
        Xint = (xp1 * m1 - yp1 - xp3 * m2 + yp3) / (m1 - m2)
        Yint = Xint * m1 - xp1 * m1 + yp1
        ' With the large slope a vertical segment gives only an approximate crossing, so its exact
        ' x is forced here. The steps below do the same for the other vertical segment and, in y,
        ' for horizontal segments.
        If Math.Abs(xp2 - xp1) < var_global.Teta Then
            Xint = xp1
        End If
        If Math.Abs(xp4 - xp3) < var_global.Teta Then
            Xint = xp3
        End If
        If Math.Abs(yp2 - yp1) < var_global.Teta Then
            Yint = yp1
        End If
        If Math.Abs(yp4 - yp3) < var_global.Teta Then
            Yint = yp3
        End If
        ' Segments whose endpoints coincide in the same order count as not intersecting. The next
        ' check does the same for reversed order.
        If Math.Abs(xp1 - xp3) < var_global.Teta And Math.Abs(yp1 - yp3) < var_global.Teta And _
        Math.Abs(xp2 - xp4) < var_global.Teta And Math.Abs(yp2 - yp4) < var_global.Teta Then
            ScreenIntersection = False

            Exit Function
        End If

        If Math.Abs(xp1 - xp4) < var_global.Teta And Math.Abs(yp1 - yp4) < var_global.Teta And _
        Math.Abs(xp2 - xp3) < var_global.Teta And Math.Abs(yp2 - yp3) < var_global.Teta Then
            ScreenIntersection = False

            Exit Function
        End If

        ' Work on copies so the sorting below does not disturb the slope and crossing values
        ' already computed.
        x1 = xp1
        x2 = xp2
        y1 = yp1
        y2 = yp2
        x3 = xp3
        x4 = xp4
        y3 = yp3
        y4 = yp4

        ' After these swaps, x1 and y1 hold the maxima and x2 and y2 the minima of the first
        ' segment; x3/x4 and y3/y4 do the same for the second.
        If x2 > x1 Then
            Dim Swap As Single
            Swap = x2
            x2 = x1
            x1 = Swap
        End If
        If y2 > y1 Then
            Dim Swap As Single
            Swap = y2
            y2 = y1
            y1 = Swap
        End If
        If x4 > x3 Then
            Dim Swap As Single
            Swap = x4
            x4 = x3
            x3 = Swap
        End If
        If y4 > y3 Then
            Dim Swap As Single
            Swap = y4
            y4 = y3
            y3 = Swap
        End If
        ' All eight bounds must hold. And and AndAlso have equal precedence and evaluate left to
        ' right here, so the mix acts as a plain conjunction.
        If Xint >= x2 - var_global.Teta And Xint <= x1 + var_global.Teta And _
        Yint >= y2 - var_global.Teta And Yint <= y1 + var_global.Teta AndAlso _
        Xint >= x4 - var_global.Teta And Xint <= x3 + var_global.Teta And _
        Yint >= y4 - var_global.Teta And Yint <= y3 + var_global.Teta Then
            ScreenIntersection = True

            Exit Function
        Else
            ScreenIntersection = False

            Exit Function
        End If
    End Function

    ''' <summary>
    ''' The screen is the rectangle 0..FinX by 0..FinY. When both endpoints lie beyond the same
    ''' side, the segment is rejected at once. Otherwise, if an endpoint lies outside, the segment
    ''' is tested against the top, right, bottom and left borders in that order. Because the
    ''' coordinates are ByRef, a True Clip lets ClipLine change the caller's values.
    ''' </summary>
    Friend Function OutOfScreen(ByRef Xpar As Single, ByRef Ypar As Single, ByRef Xfin As Single, ByRef Yfin As Single, ByVal Clip As Boolean) As Boolean
        'questa sub restituisce un TRUE se il segmento non è visibile, e False se è visibile totalmente o parzialmente

        If (Xpar < 0) And (Xfin < 0) Or (Ypar < 0) And (Yfin < 0) Or (Xpar > FinX) And (Xfin > FinX) Or (Ypar > FinY) And (Yfin > FinY) Then
            ' controllo se sono sicuro che sia fuori senza calcolare le intersezioni
            OutOfScreen = True

        ElseIf Xpar < 0 Or Xpar > FinX Or Xfin < 0 Or Xfin > FinX Or Ypar < 0 Or Ypar > FinY Or Yfin < 0 Or Yfin > FinY Then
            'questo è il caso in cui almeno uno dei due sia fuori e quindi devo verificare
            'che non ci sia intersezione con il bordo

            If ScreenIntersection(Xpar, Ypar, Xfin, Yfin, 0, 0, FinX, 0) = True Then
                ' Only the first border hit is needed. ClipLine runs at most once per call, then
                ' the segment is reported visible.
                If Clip Then ClipLine(Xpar, Ypar, Xfin, Yfin)
                OutOfScreen = False

            ElseIf ScreenIntersection(Xpar, Ypar, Xfin, Yfin, FinX, 0, FinX, FinY) = True Then
                If Clip Then ClipLine(Xpar, Ypar, Xfin, Yfin)
                OutOfScreen = False

            ElseIf ScreenIntersection(Xpar, Ypar, Xfin, Yfin, FinX, FinY, 0, FinY) = True Then
                If Clip Then ClipLine(Xpar, Ypar, Xfin, Yfin)
                OutOfScreen = False

            ElseIf ScreenIntersection(Xpar, Ypar, Xfin, Yfin, 0, FinY, 0, 0) = True Then
                If Clip Then ClipLine(Xpar, Ypar, Xfin, Yfin)
                OutOfScreen = False

            Else
                'se non ha intersecato con nessuno dei quattro segmenti allora è fuori
                OutOfScreen = True

            End If
        Else
            'se invece sono tutti e due dentro
            If Clip Then ClipLine(Xpar, Ypar, Xfin, Yfin)
            ' Both endpoints are already on screen, yet ClipLine still runs when Clip is set. It
            ' only moves coordinates beyond ±10000.
            OutOfScreen = False
        End If
    End Function

    ''' <summary>
    ''' Each coordinate beyond ±10000 is pulled back to the limit, and its partner is recomputed on
    ''' the segment's line. Every recomputation is anchored at the original start point, so a
    ''' clamped end stays on the original line.
    ''' </summary>
    Private Sub ClipLine(ByRef Xpar As Single, ByRef Ypar As Single, ByRef Xfin As Single, ByRef Yfin As Single)
        'questa sub impedisce che le coordinate 2D diventino troppo grandi:
        'il punto che esce dal limite di +-10000 viene ricalcolato lungo la retta del segmento
        Dim Xpar0 As Single = Xpar
        ' The untouched start point is kept because Xpar and Ypar may change before the end point
        ' is recomputed.
        Dim Ypar0 As Single = Ypar
        ' A vertical segment keeps this huge Slope, and a horizontal one (Slope 0) keeps this huge
        ' OSlope, so neither case divides by zero.
        Dim Slope As Double = 9.0E+30
        Dim OSlope As Double = 9.0E+30

        If Xfin - Xpar <> 0 Then
            Slope = (Yfin - Ypar) / (Xfin - Xpar)
        End If
        If Slope <> 0 Then
            OSlope = 1 / Slope
        End If
        'esiste il punto iniziale oppure no?
        If Xpar > 10000 Or Xpar < -10000 Then 'trovo il punto che si trova effettivamente sul video
            ' Example: start (20000, 5000) and end (0, 0) give Slope 0.25. Xpar becomes 10000 and
            ' Ypar = (10000 - 20000) × 0.25 + 5000 = 2500, which is still on the line.
            Xpar = 10000 * Math.Sign(Xpar)
            Ypar = (Xpar - Xpar0) * Slope + Ypar0
        End If
        ' This runs after the x clamp, so a start point outside in both axes is clamped in y as
        ' well. The new x comes from the inverse slope.
        If Ypar > 10000 Or Ypar < -10000 Then 'trovo il punto che si trova effettivamente sul video
            Ypar = 10000 * Math.Sign(Ypar)
            Xpar = (Ypar - Ypar0) * OSlope + Xpar0
        End If

        'esiste il punto finale oppure no?
        If Xfin > 10000 Or Xfin < -10000 Then 'trovo il punto che si trova effettivamente sul video
            ' The end point is recomputed from the saved start point, not from the clamped one,
            ' and both lie on the same line.
            Xfin = 10000 * Math.Sign(Xfin)
            Yfin = (Xfin - Xpar0) * Slope + Ypar0
        End If

        If Yfin > 10000 Or Yfin < -10000 Then 'trovo il punto che si trova effettivamente sul video
            Yfin = 10000 * Math.Sign(Yfin)
            Xfin = (Yfin - Ypar0) * OSlope + Xpar0
        End If
    End Sub

    ''' <summary>
    ''' Converts a world point to screen coordinates and reports True when either axis falls beyond
    ''' ±9999999. The overload below and PointOutGDI use the same limit, so the three must be
    ''' changed together.
    ''' </summary>
    Private Function OutOfLimit2D(ByVal PosX As Double, ByVal PosY As Double) As Boolean
        Dim Virgx As Double
        Dim Virgy As Double
        Dim Point As CubeDoc.Types.co2d
        Virgx = RealToScreenX(PosX)
        Virgy = RealToScreenY(PosY)
        Point.x = Virgx
        Point.y = Virgy

        If Point.x < -9999999 Or Point.x > 9999999 Or Point.y < -9999999 Or Point.y > 9999999 Then
            OutOfLimit2D = True
        Else : OutOfLimit2D = False
        End If
    End Function

    ''' <summary>
    ''' Same test as the coordinate overload, applied to the point's Pos.
    ''' </summary>
    Private Function OutOfLimit2D(ByVal P As CubeDoc.CubePuntoTopo) As Boolean
        Dim Virgx As Double
        Dim Virgy As Double
        Dim Point As CubeDoc.Types.co2d
        Virgx = RealToScreenX(P.Pos.x)
        Virgy = RealToScreenY(P.Pos.y)
        Point.x = Virgx
        Point.y = Virgy

        If Point.x < -9999999 Or Point.x > 9999999 Or Point.y < -9999999 Or Point.y > 9999999 Then
            OutOfLimit2D = True
        Else : OutOfLimit2D = False
        End If
    End Function

    ''' <summary>
    ''' Applies the ±9999999 limit to a point that is already in screen coordinates, with no
    ''' conversion.
    ''' </summary>
    Friend Function PointOutGDI(ByVal ScreenPoint As PointF) As Boolean
        If ScreenPoint.X > 9999999 Or ScreenPoint.X < -9999999 Or ScreenPoint.Y > 9999999 Or ScreenPoint.Y < -9999999 _
        Then PointOutGDI = True Else PointOutGDI = False
    End Function

    ''' <summary>
    ''' Draws each raster entity of the active document into the buffer. A raster is drawn only if
    ''' its layer index is positive and that layer is visible. In fast mode, unless ZoomRasON is
    ''' set, only its outline is drawn.
    ''' </summary>
    Private Sub DisegnaRaster(ByVal BufferGraphic As Graphics, ByVal Fast As Boolean)
        Dim myDoc As CubeDocument = var_global.getActiveDocument()
        Dim Layers As CubeLayers = myDoc.GetLayers()
        Dim RasterColl As CubeEntRaster = myDoc.GetEntRaster
        Dim i As Integer
        Dim Ras As CubeDoc.Types.RasterImage
        Dim ImageRect As Rectangle
        Dim LayerEl As CubeDoc.Types.Layer
        Dim Rosso As Single
        Dim Verde As Single
        Dim Blu As Single
        Dim Colorex As Imaging.ColorMatrix
        Dim UsedPen As New Pen(Brushes.Gray)
        Dim Image As Imaging.ImageAttributes = New Imaging.ImageAttributes

        ' The raster collection is walked from index 1 to GetCount(), so an empty collection draws
        ' nothing.
        For i = 1 To RasterColl.GetCount()
            Ras = RasterColl.EntRasterByIndex(i)
            ' A raster with layer index 0 or below is skipped before any layer lookup.
            If Ras.Layer > 0 Then
                LayerEl = Layers.LayerByIndex(Ras.Layer)
                If LayerEl.visibile = True Then
                    Try
                        ImageRect.X = RealToScreenX(Ras.Origine.x)
                        ' The rectangle's Y comes from Origine.y plus the image height in world
                        ' units, the edge opposite Origine. For example, origin y 200, a bitmap
                        ' 300 pixels high and FattScalaY 0.5 give world y 350.
                        ImageRect.Y = RealToScreenY(Ras.Origine.y + Ras.Bmp.Height * Ras.FattScalaY)
                        ' The world extent (bitmap pixels × FattScalaX) times FattScreen gives the
                        ' on-screen size. A 400-pixel width at scale 0.5 with FattScreen 2 gives
                        ' 400 screen pixels, stored as a whole number.
                        ImageRect.Width = Ras.Bmp.Width * Ras.FattScalaX * FattScreen
                        ImageRect.Height = Ras.Bmp.Height * Ras.FattScalaY * FattScreen
                        If Fast = False Or ZoomRasON Then
                            If Ras.PaletteByLayer = True Then
                                ' The layer colour is scaled to 0..1 and put in the matrix's last
                                ' row, which adds it to every pixel's red, green and blue
                                ' channels. A black pixel takes the layer colour; white stays
                                ' white once clamped.
                                Rosso = CSng(AppShared.GlobalColorTable.GlobalColorTable.ColorTable(LayerEl.colore).R / 255)
                                Verde = CSng(AppShared.GlobalColorTable.GlobalColorTable.ColorTable(LayerEl.colore).G / 255)
                                Blu = CSng(AppShared.GlobalColorTable.GlobalColorTable.ColorTable(LayerEl.colore).B / 255)

                                Colorex = New System.Drawing.Imaging.ColorMatrix(New Single()() _
                                    {New Single() {1, 0, 0, 0, 0}, _
                                    New Single() {0, 1, 0, 0, 0}, _
                                    New Single() {0, 0, 1, 0, 0}, _
                                    New Single() {0, 0, 0, 1, 0}, _
                                    New Single() {Rosso, Verde, Blu, 0, 1}})
                                ' One ImageAttributes object is reused for every raster, so each
                                ' layer-coloured raster overwrites the previous matrix. Rasters
                                ' without PaletteByLayer use the overload that takes no
                                ' attributes.
                                Image.SetColorMatrix(Colorex)
                                BufferGraphic.DrawImage(Ras.Bmp, ImageRect, 0, 0, Ras.Bmp.Width, Ras.Bmp.Height, _
                                    GraphicsUnit.Pixel, Image)
                            Else
                                BufferGraphic.DrawImage(Ras.Bmp, ImageRect, 0, 0, Ras.Bmp.Width, Ras.Bmp.Height, _
                                    GraphicsUnit.Pixel)
                            End If
                        Else ' se non ci deve essere la immagine raster allora draw rectangle
                            BufferGraphic.DrawRectangle(UsedPen, ImageRect)
                        End If

                        ' The border is drawn on top of whichever branch ran, so in fast mode the
                        ' outline is drawn twice.
                        If RasterBordo Then BufferGraphic.DrawRectangle(UsedPen, ImageRect)

                    Catch ex As OutOfMemoryException
                        ' Running out of memory shows a warning for that raster. Any other
                        ' exception is swallowed, so the raster is skipped and the loop goes on
                        ' with the next.
                        MessageBox.Show(MsgLoader.GetMsg(489), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Catch ex As Exception
                    End Try
                End If
            End If
        Next
        ' The shared attributes and pen are released only after every raster has been handled.
        Image.Dispose()
        UsedPen.Dispose()

    End Sub

End Class

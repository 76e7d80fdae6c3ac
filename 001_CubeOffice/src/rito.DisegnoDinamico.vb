' Draws a semi-transparent gray preview of one CAD entity shifted by the distance from the first
' click point (P1Click) to the current mouse position, and constrains a second point relative to a
' first for ortho or polar snapping. The preview dispatches on the entity's Tipo code. It reads
' the world coordinates of each vertex, adds the mouse offset, converts them with
' RealToScreenX/RealToScreenY and draws on the given Graphics. ControlloDirezione rewrites its
' ByRef point in place and draws its polar guide into var_global.BufferGraphicTemp. Both methods
' depend on shared form state: Ortho, PuntPolare, RotazAssi, PassoPuntPolare, FattScreen and
' CharFact.
Imports CubeDoc.Types


Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm

    ''' <summary>
    ''' Drawn vertices are numbered from 1. Vertex(0) carries per-type parameters instead, such as
    ''' spline tension, label height and label offset. The pen and brush are created on each call
    ''' and disposed at the end, so every call is self-contained.
    ''' </summary>
    Private Sub DisegnoDinamicoSingolaEnt(ByVal EntCAD As Disegno, ByVal gr As Graphics, ByVal mouseX As Double, ByVal mouseY As Double)
        Dim CambX, CambY As Double, angolo As Double
        Dim Appoggio() As Point, FContorno As Pen
        Dim FontTesto As Font
        Dim Equiv As Single
        ' Alpha 125 of 255 makes fills and labels about half transparent, so the drawing
        ' underneath stays visible.
        Dim BrushAnteprima As New SolidBrush(Color.FromArgb(125, 96, 96, 96))

        FContorno = New Pen(Brushes.Gray)
        FContorno.DashStyle = Drawing2D.DashStyle.Solid
        FContorno.Width = 1
        ' Example: with P1Click at (10,5) and the mouse at (12,8), CambX=2 and CambY=3, so a
        ' vertex at (0,0) is previewed at world (2,3).
        CambX = mouseX - P1Click.x 'calcolo differenza altezze
        CambY = mouseY - P1Click.y
        With EntCAD
            Select Case .Tipo
                Case 1  'linea
                    gr.DrawLine(FContorno, RealToScreenX(.Vertex(1).x + CambX), RealToScreenY(.Vertex(1).y + CambY), RealToScreenX(.Vertex(2).x + CambX), RealToScreenY(.Vertex(2).y + CambY))
                    ''''''''''''''''''''''''''' cerchio
                Case 3  'cerchio
                    ' Vertex(1) is the centre and Vertex(2).x the radius. The box corner is the
                    ' centre minus the radius in x but plus the radius in y, and its side is the
                    ' diameter times FattScreen. With radius 5 and FattScreen 2, the box is 20 by
                    ' 20 pixels.
                    gr.DrawEllipse(FContorno, RealToScreenX(.Vertex(1).x + CambX - .Vertex(2).x), RealToScreenY(.Vertex(1).y + CambY + .Vertex(2).x), CSng(.Vertex(2).x * 2 * var_global.FattScreen), CSng(.Vertex(2).x * 2 * var_global.FattScreen))
                    '''''''''''''''''arco 
                Case 4  'arco
                    ' The box is the same as for the circle. The start angle Vertex(2).y and the
                    ' sweep Vertex(2).z are in radians and are turned into degrees for DrawArc, so
                    ' π/2 becomes 90.
                    gr.DrawArc(FContorno, RealToScreenX(.Vertex(1).x + CambX - .Vertex(2).x), RealToScreenY(.Vertex(1).y + CambY + .Vertex(2).x), Convert.ToSingle(.Vertex(2).x * 2 * var_global.FattScreen), Convert.ToSingle(.Vertex(2).x * 2 * var_global.FattScreen), Convert.ToSingle(.Vertex(2).y * 180 / Math.PI), Convert.ToSingle(.Vertex(2).z * 180 / Math.PI))
                    '''''''''''''''''''''''''''''''self 
                Case 5  'self
                    ' A single point is shown as a 1-pixel diagonal line from its screen position.
                    gr.DrawLine(FContorno, RealToScreenX(.Vertex(1).x + CambX), RealToScreenY(.Vertex(1).y + CambY), RealToScreenX(.Vertex(1).x + CambX) + 1, RealToScreenY(.Vertex(1).y + CambY) + 1)
                    '''''''''''''''''''spline
                Case 6   'spline
                    ' Vertices 1..Num are copied into the zero-based array Appoggio, and
                    ' Vertex(0).x is used as the curve tension.
                    ReDim Appoggio(.Num - 1)
                    For i As Integer = 1 To .Num
                        Appoggio(i - 1).X = CInt(RealToScreenX(.Vertex(i).x + CambX))
                        Appoggio(i - 1).Y = CInt(RealToScreenY(.Vertex(i).y + CambY))
                    Next
                    If .Flag = 0 Then 'disegno aperto
                        gr.DrawCurve(FContorno, Appoggio, CSng(.Vertex(0).x)) 'tension
                    Else 'disegno chiuso
                        ' The last point is dropped before DrawClosedCurve, which joins the end
                        ' back to the start itself, so it receives Num-1 points.
                        ReDim Preserve Appoggio(Appoggio.GetUpperBound(0) - 1)
                        gr.DrawClosedCurve(FContorno, Appoggio, CSng(.Vertex(0).x), Drawing2D.FillMode.Alternate) 'tens-FillMode
                    End If
                    '''''''''''''''''polilinea 
                Case 7  'poliLinea
                    ' When TipoLin is positive, segments are stored after the first Num vertices
                    ' as consecutive pairs. With Num=4 and an upper bound of 8, the pairs drawn
                    ' are (5,6) and (7,8). Each i+1 is read, so the tail must hold an even count.
                    If .TipoLin > 0 Then 'polilinea
                        For i As Integer = .Num + 1 To .Vertex.GetUpperBound(0) Step 2
                            gr.DrawLine(FContorno, RealToScreenX(.Vertex(i).x + CambX), RealToScreenY(.Vertex(i).y + CambY), RealToScreenX(.Vertex(i + 1).x + CambX), RealToScreenY(.Vertex(i + 1).y + CambY))
                        Next
                    ' TipoLin values 0, -1 and -2 all fill the first Num vertices as a polygon.
                    ' Any other negative value draws nothing.
                    ElseIf .TipoLin = 0 Or .TipoLin = -1 Or .TipoLin = -2 Then 'poligono chiuso o pieno o inizialiazzato
                        ReDim Appoggio(.Num - 1)
                        For i As Integer = 1 To .Num 'disegno poligono pieno 
                            Appoggio(i - 1).X = CInt(RealToScreenX(.Vertex(i).x + CambX))
                            Appoggio(i - 1).Y = CInt(RealToScreenY(.Vertex(i).y + CambY))
                        Next
                        gr.FillPolygon(BrushAnteprima, Appoggio)
                    End If
                    '''''''''''''''''''''''''''''''''polilinea vecchia
                Case 8  'poliLinea vecchia
                    ' The old-style polyline is an open chain through vertices 1..Num.
                    ReDim Appoggio(.Num - 1)
                    For i As Integer = 1 To .Num
                        Appoggio(i - 1).X = CInt(RealToScreenX(.Vertex(i).x + CambX))
                        Appoggio(i - 1).Y = CInt(RealToScreenY(.Vertex(i).y + CambY))
                    Next
                    gr.DrawLines(FContorno, Appoggio)
                    '''''''''''''''''''''''''''''''''''''punto
                Case 9  'punto
                    ' Four slots hold vertices 1 to 3 and a copy of the first, so DrawLines closes
                    ' the triangle outline.
                    ReDim Appoggio(3)
                    For i As Integer = 1 To 3
                        Appoggio(i - 1).X = CInt(RealToScreenX(.Vertex(i).x + CambX))
                        Appoggio(i - 1).Y = CInt(RealToScreenY(.Vertex(i).y + CambY))
                    Next
                    Appoggio(3) = Appoggio(0)
                    gr.DrawLines(FContorno, Appoggio)
                    ''''''''''''''''''''''''''''''''''''''testo
                Case 10  'testo
                    ' The label height in pixels is Vertex(2).x × CharFact × FattScreen; for
                    ' example 2.5 × 1 × 4 gives 10. Text is drawn only between 0.8 and 3000
                    ' pixels, which also keeps the Font size positive.
                    Equiv = CSng(.Vertex(2).x * var_global.CharFact * var_global.FattScreen)
                    If Equiv > 0.8 And Equiv < 3000 Then 'condizione di visualizzazione
                        FontTesto = New Font(.StriNomi, Equiv)
                        ImpostaFont(FontTesto, EntCAD, Equiv)
                        ' The origin moves 1.2 character heights along direction Vertex(2).y,
                        ' using sin for x and cos for y. The rotation follows in degrees.
                        ' ResetTransform afterwards keeps later drawing on this Graphics
                        ' unrotated.
                        gr.TranslateTransform(RealToScreenX(.Vertex(1).x + CambX + (.Vertex(2).x * var_global.CharFact * 1.2) * Math.Sin(.Vertex(2).y)), RealToScreenY(.Vertex(1).y + CambY + (.Vertex(2).x * var_global.CharFact * 1.2) * Math.Cos(.Vertex(2).y)))
                        gr.RotateTransform(Convert.ToSingle(.Vertex(2).y * 180 / Math.PI))
                        gr.DrawString(.Stri, FontTesto, BrushAnteprima, 0, 0)
                        gr.ResetTransform()
                        FontTesto.Dispose()
                    End If
                    '''''''''''''''''''''''''''''''''''''''''quota
                Case 11  'quota
                    ' The dimension line runs from vertex 1 to vertex 2. Its label height comes
                    ' from Vertex(0).z, and Vertex(0).x/.y is the label offset.
                    gr.DrawLine(FContorno, RealToScreenX(.Vertex(1).x + CambX), RealToScreenY(.Vertex(1).y + CambY), RealToScreenX(.Vertex(2).x + CambX), RealToScreenY(.Vertex(2).y + CambY))
                    Equiv = CSng(.Vertex(0).z * var_global.CharFact * var_global.FattScreen)
                    If Equiv > 0.8 And Equiv < 3000 Then 'condizione di visualizzazione
                        FontTesto = New Font(.StriNomi, Equiv, FontStyle.Regular)
                        fCAD.Azimut(.Vertex(2).x - .Vertex(1).x, .Vertex(2).y - .Vertex(1).y, angolo)
                        ' For a segment azimuth in [0,π), the label is anchored at vertex 2 plus
                        ' the offset. Otherwise π is subtracted, so 3π/2 becomes π/2, and the
                        ' label is anchored at vertex 1 minus the offset. Both directions of a
                        ' segment therefore reach the same angle range.
                        If angolo >= 0 And angolo < Math.PI Then
                            gr.TranslateTransform(RealToScreenX(.Vertex(2).x + .Vertex(0).x + CambX), RealToScreenY(.Vertex(2).y + .Vertex(0).y + CambY))
                        Else
                            angolo -= Math.PI
                            gr.TranslateTransform(RealToScreenX(.Vertex(1).x - .Vertex(0).x + CambX), RealToScreenY(.Vertex(1).y - .Vertex(0).y + CambY))
                        End If
                        ' After AzimutToDirez, the value in angolo (radians) is converted to
                        ' degrees for RotateTransform.
                        fCAD.AzimutToDirez(angolo)
                        gr.RotateTransform(Convert.ToSingle(angolo * 180 / Math.PI))
                        gr.DrawString(.Stri, FontTesto, BrushAnteprima, 0, 0)
                        gr.ResetTransform()
                        FontTesto.Dispose()
                    End If
                    '''''''''''''''''''''''''''''''''''triangolo
                Case 13  'triangolo
                    ' The triangle is drawn as an open chain of Num vertices. Its label follows
                    ' the last segment, from Num-1 to Num.
                    ReDim Appoggio(.Num - 1)
                    For i As Integer = 1 To .Num
                        Appoggio(i - 1).X = CInt(RealToScreenX(.Vertex(i).x + CambX))
                        Appoggio(i - 1).Y = CInt(RealToScreenY(.Vertex(i).y + CambY))
                    Next
                    gr.DrawLines(FContorno, Appoggio)
                    'quota
                    Equiv = CSng(.Vertex(0).z * var_global.CharFact * var_global.FattScreen)
                    If Equiv > 0.8 And Equiv < 3000 Then 'condizione di visualizzazione
                        FontTesto = New Font(.StriNomi, Equiv, FontStyle.Regular)
                        fCAD.Azimut(.Vertex(.Num).x - .Vertex(.Num - 1).x, .Vertex(.Num).y - .Vertex(.Num - 1).y, angolo)
                        If angolo >= 0 And angolo < Math.PI Then
                            gr.TranslateTransform(RealToScreenX(.Vertex(.Num).x + .Vertex(0).x + CambX), RealToScreenY(.Vertex(.Num).y + .Vertex(0).y + CambY))
                        Else
                            ' When the last segment's azimuth is outside [0,π), the angle is
                            ' recomputed from the first segment (1→2) before π is subtracted, and
                            ' the anchor moves to vertex 1.
                            fCAD.Azimut(.Vertex(2).x - .Vertex(1).x, .Vertex(2).y - .Vertex(1).y, angolo)
                            angolo -= Math.PI
                            gr.TranslateTransform(RealToScreenX(.Vertex(1).x - .Vertex(0).x + CambX), RealToScreenY(.Vertex(1).y - .Vertex(0).y + CambY))
                        End If
                        fCAD.AzimutToDirez(angolo)
                        gr.RotateTransform(Convert.ToSingle(angolo * 180 / Math.PI))
                        gr.DrawString(.Stri, FontTesto, BrushAnteprima, 0, 0)
                        gr.ResetTransform()
                        FontTesto.Dispose()
                    End If
                    ''''''''''''''''''''''''''''''''''''''''poly
                Case 14  'poly
                    ' For any positive TipoLin, five segments chain vertices 1 through 6. The
                    ' branches below add a type-specific mark on top.
                    If .TipoLin > 0 Then 'porta 
                        For i As Integer = 1 To 5
                            gr.DrawLine(FContorno, RealToScreenX(.Vertex(i).x + CambX), RealToScreenY(.Vertex(i).y + CambY), RealToScreenX(.Vertex(i + 1).x + CambX), RealToScreenY(.Vertex(i + 1).y + CambY))
                        Next
                    End If
                    If .TipoLin = 1 Then  'porta a
                        ' Type 1 adds one diagonal from vertex 2 to vertex 4.
                        gr.DrawLine(FContorno, RealToScreenX(.Vertex(2).x + CambX), RealToScreenY(.Vertex(2).y + CambY), RealToScreenX(.Vertex(4).x + CambX), RealToScreenY(.Vertex(4).y + CambY))
                    ElseIf .TipoLin = 2 Then  'porta b o freccia
                        ' The translucent brush is disposed and replaced by an opaque one in the
                        ' pen's gray. The replacement is also used for the label below and is the
                        ' one disposed at the end.
                        BrushAnteprima.Dispose()
                        BrushAnteprima = New SolidBrush(FContorno.Color)
                        ' Type 2 fills the triangle formed by vertices 2, 3 and 4.
                        ReDim Appoggio(2)
                        Appoggio(0).X = CInt(RealToScreenX(.Vertex(2).x + CambX))
                        Appoggio(0).Y = CInt(RealToScreenY(.Vertex(2).y + CambY))
                        Appoggio(1).X = CInt(RealToScreenX(.Vertex(3).x + CambX))
                        Appoggio(1).Y = CInt(RealToScreenY(.Vertex(3).y + CambY))
                        Appoggio(2).X = CInt(RealToScreenX(.Vertex(4).x + CambX))
                        Appoggio(2).Y = CInt(RealToScreenY(.Vertex(4).y + CambY))
                        gr.FillPolygon(BrushAnteprima, Appoggio)
                    ElseIf .TipoLin = 3 Then  'porta c vuoto o pieno
                        ' The circle is centred on vertex 2 with a diameter of 1.5 × Vertex(0).y,
                        ' so the corner offset is half of that, 0.75 × Vertex(0).y.
                        gr.DrawEllipse(FContorno, RealToScreenX(.Vertex(2).x + CambX - .Vertex(0).y * 0.75), RealToScreenY(.Vertex(2).y + CambY + .Vertex(0).y * 0.75), Convert.ToSingle(.Vertex(0).y * 1.5 * var_global.FattScreen), Convert.ToSingle(.Vertex(0).y * 1.5 * var_global.FattScreen))
                    ElseIf .TipoLin = 4 Then  'porta d  pieno
                        gr.DrawEllipse(FContorno, RealToScreenX(.Vertex(2).x + CambX - .Vertex(0).y * 0.75), RealToScreenY(.Vertex(2).y + CambY + .Vertex(0).y * 0.75), Convert.ToSingle(.Vertex(0).y * 1.5 * var_global.FattScreen), Convert.ToSingle(.Vertex(0).y * 1.5 * var_global.FattScreen))
                        BrushAnteprima.Dispose()
                        BrushAnteprima = New SolidBrush(FContorno.Color)
                        ' Type 4 fills two opposite quarters of the circle, from 0 to 90 degrees
                        ' and from 180 to 270 degrees.
                        gr.FillPie(BrushAnteprima, RealToScreenX(.Vertex(2).x + CambX - .Vertex(0).y * 0.75), RealToScreenY(.Vertex(2).y + CambY + .Vertex(0).y * 0.75), Convert.ToSingle(.Vertex(0).y * 1.5 * var_global.FattScreen), Convert.ToSingle(.Vertex(0).y * 1.5 * var_global.FattScreen), 0, 90)
                        gr.FillPie(BrushAnteprima, RealToScreenX(.Vertex(2).x + CambX - .Vertex(0).y * 0.75), RealToScreenY(.Vertex(2).y + CambY + .Vertex(0).y * 0.75), Convert.ToSingle(.Vertex(0).y * 1.5 * var_global.FattScreen), Convert.ToSingle(.Vertex(0).y * 1.5 * var_global.FattScreen), 180, 90)
                    End If
                    ' This label's height comes from Vertex(0).x. It is drawn unrotated at vertex
                    ' 7 and uses whichever brush is current at this point.
                    Equiv = CSng(.Vertex(0).x * var_global.CharFact * var_global.FattScreen)
                    If Equiv > 0.8 And Equiv < 3000 Then 'condizione di visualizzazione
                        FontTesto = New Font(.StriNomi, Equiv, FontStyle.Regular)
                        gr.DrawString(.Stri, FontTesto, BrushAnteprima, RealToScreenX(.Vertex(7).x + CambX), RealToScreenY(.Vertex(7).y + CambY))
                        FontTesto.Dispose()
                    End If
                    '''''''''''''''''''''''''''''''grid
                Case 15 'grid
                    ' The grid is an open chain. Its label follows the first segment, anchored at
                    ' vertex 1 plus the Vertex(0) offset, without the half-turn folding used by
                    ' the dimension.
                    ReDim Appoggio(.Num - 1)
                    For i As Integer = 1 To .Num
                        Appoggio(i - 1).X = CInt(RealToScreenX(.Vertex(i).x + CambX))
                        Appoggio(i - 1).Y = CInt(RealToScreenY(.Vertex(i).y + CambY))
                    Next
                    gr.DrawLines(FContorno, Appoggio)
                    'quota
                    Equiv = CSng(.Vertex(0).z * var_global.CharFact * var_global.FattScreen)
                    If Equiv > 0.8 And Equiv < 3000 Then 'condizione di visualizzazione
                        FontTesto = New Font(.StriNomi, Equiv, FontStyle.Regular)
                        fCAD.Azimut(.Vertex(2).x - .Vertex(1).x, .Vertex(2).y - .Vertex(1).y, angolo)
                        gr.TranslateTransform(RealToScreenX(.Vertex(1).x + .Vertex(0).x + CambX), RealToScreenY(.Vertex(1).y + .Vertex(0).y + CambY))
                        fCAD.AzimutToDirez(angolo)
                        gr.RotateTransform(Convert.ToSingle(angolo * 180 / Math.PI))
                        gr.DrawString(.Stri, FontTesto, BrushAnteprima, 0, 0)
                        gr.ResetTransform()
                        FontTesto.Dispose()
                    End If
            End Select
        End With
        ' Both objects are disposed here, including any brush replaced in the poly branch.
        FContorno.Dispose()
        BrushAnteprima.Dispose()
    End Sub



    ''' <summary>
    ''' Adjusts the second point (ByRef) relative to the first. Ortho mode makes it axis-aligned in
    ''' a frame rotated by RotazAssi. Polar mode, unless flag is 1, snaps its direction to a
    ''' multiple of PassoPuntPolare while keeping its distance.
    ''' </summary>
    Private Sub ControlloDirezione(ByVal xlin1 As Double, ByVal ylin1 As Double, ByVal zlin1 As Double, ByRef xlin2 As Double, ByRef ylin2 As Double, ByRef zlin2 As Double, Optional ByVal flag As Integer = 0)
        Dim Z As Double, angolo As Double, angmin As Double
        Dim linpol As Double
        Dim PennaGuida As System.Drawing.Pen

        If Ortho = True Then
            'rototraslazione SDR
            Dim nx1 = xlin1 * Math.Cos(RotazAssi) + ylin1 * Math.Sin(RotazAssi)
            Dim ny1 = -xlin1 * Math.Sin(RotazAssi) + ylin1 * Math.Cos(RotazAssi)
            Dim nx2 = xlin2 * Math.Cos(RotazAssi) + ylin2 * Math.Sin(RotazAssi)
            Dim ny2 = -xlin2 * Math.Sin(RotazAssi) + ylin2 * Math.Cos(RotazAssi)
            Dim DX1 = nx2 - nx1
            Dim DY1 = ny2 - ny1
            ' The axis with the larger change is kept and the other coordinate is copied from
            ' point 1. With RotazAssi=0, p1 (0,0) and p2 (3,10), this gives (0,10). A tie keeps
            ' the second axis, so the x is copied.
            If Math.Abs(DX1) <= Math.Abs(DY1) Then nx2 = nx1 Else ny2 = ny1
            ' Rotating by -RotazAssi brings the constrained point back to world coordinates. z is
            ' forced equal to the first point's.
            xlin2 = nx2 * Math.Cos(-RotazAssi) + ny2 * Math.Sin(-RotazAssi)
            ylin2 = -nx2 * Math.Sin(-RotazAssi) + ny2 * Math.Cos(-RotazAssi)
            zlin2 = zlin1
            ' Ortho takes precedence: polar snapping is never tried, and flag is ignored.
            Exit Sub
        End If

        If flag <> 1 AndAlso PuntPolare = True Then
            ' The distance Z between the points is kept, so only the direction changes.
            Z = Math.Sqrt((xlin2 - xlin1) * (xlin2 - xlin1) + (ylin2 - ylin1) * (ylin2 - ylin1))
            fCAD.Azimut(xlin2 - xlin1, ylin2 - ylin1, angolo)
            linpol = PassoPuntPolare
            ' Angles from 0 to 2π are scanned in steps of PassoPuntPolare. An azimuth within
            ' ±0.0471 rad (0.00174532925 × 27) of a step snaps to it, and the first matching step
            ' wins.
            For angmin = 0 To 2 * Math.PI Step linpol
                If angolo > angmin - 0.00174532925F * 27 And angolo < angmin + 0.00174532925F * 27 Then
                    angolo = angmin
                    ' Azimuth uses sin for x and cos for y. Example: with Z=10 and angle π/2, the
                    ' point becomes (x1+10, y1).
                    xlin2 = xlin1 + Z * Math.Sin(angolo)
                    ylin2 = ylin1 + Z * Math.Cos(angolo)
                    'disegno croce ortogonale
                    PennaGuida = New System.Drawing.Pen(Brushes.Gray)
                    PennaGuida.Width = 1
                    PennaGuida.DashStyle = Drawing2D.DashStyle.Dot
                    ' A dotted guide runs outward from the snapped point along the angle. Its
                    ' length is FinY / FattScreen world units, which is FinY pixels after screen
                    ' scaling.
                    var_global.BufferGraphicTemp.DrawLine(PennaGuida, RealToScreenX(xlin2), RealToScreenY(ylin2), RealToScreenX(xlin2 + var_global.FinY / var_global.FattScreen * Math.Sin(angolo)), RealToScreenY(ylin2 + var_global.FinY / var_global.FattScreen * Math.Cos(angolo)))
                    PennaGuida.DashStyle = Drawing2D.DashStyle.Solid
                    ' Two solid diagonals draw a 16-pixel X cross at the snapped point.
                    var_global.BufferGraphicTemp.DrawLine(PennaGuida, RealToScreenX(xlin2) - 8, RealToScreenY(ylin2) - 8, RealToScreenX(xlin2) + 8, RealToScreenY(ylin2) + 8)
                    var_global.BufferGraphicTemp.DrawLine(PennaGuida, RealToScreenX(xlin2) - 8, RealToScreenY(ylin2) + 8, RealToScreenX(xlin2) + 8, RealToScreenY(ylin2) - 8)
                    PennaGuida.Dispose()
                    ' The method returns after the first snap. If no step matches, the point is
                    ' left unchanged and no guide is drawn.
                    Exit Sub
                End If
            Next angmin
        End If
    End Sub
End Class

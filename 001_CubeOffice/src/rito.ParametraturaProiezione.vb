' Draws the coordinate-grid annotation and area labels of the 2D plan view, and the crosshair
' cursor and entity buffers of the 3D view, for class rito. The 2D code maps world to screen
' through RealToScreenX/Y and reads its settings from shared Param* fields and the active
' document's layers. The 3D code has its own mappings (RealToScreenX3D/Y3D and their inverses),
' built from MinX3D, MinY3D, FattScreen3D and FinY3D. It also has a perspective projection,
' From3Dto2DX/Y, driven by the sines and cosines of AngOriz and AngVert, and From2Dto3D maps a
' projected point back to the world at a known height. Each UpgradeBuffer method hands the same
' view state to a new Graf3D on every call, so the view fields must be current before any of them
' runs.
Imports CubeAutocad.DXF.Utility
Imports System.Drawing.Drawing2D
Imports System.Math
Imports CubeDoc.Types
Imports TriVinc
Imports AppShared

Partial Public Class rito
    Inherits RibbonForm

    'Flag specifici per i punti  quote che sono in modalita Ril 

#Region "PARAMETRATURA"

    ''' <summary>
    ''' Draws the grid annotation chosen by Parametratura. Mode 1 puts a cross and both coordinate
    ''' labels at every node. Mode 2 puts crosses at every node but labels only on the grid border.
    ''' Mode 3 puts crosses and labels only on the border. Mode 4 draws the ParamMin/Max rectangle
    ''' with coordinate labels along its four sides, and mode 5 adds crosses at the nodes inside
    ''' that rectangle. Other values draw nothing. Crosses are gathered into one GraphicsPath and
    ''' stroked once per mode.
    ''' </summary>
    Private Sub DisegnaParametratura(ByVal gr As Graphics)

        Dim cl As CubeDoc.CubeLayers = var_global.getActiveDocument.GetLayers

        Dim MinGridX, MaxGridX, MinGridY, MaxGridY As Double
        Dim ValTestoX, ValTestoY As String
        Dim CoordX, CoordY As Double
        Dim CoordScrX, CoordScrY, XEnd, YEnd As Single
        Dim TxtBound As SizeF = New SizeF()
        Dim px As New GraphicsPath

        ' The pen and brush colour is the colour index of layer ParamLayer, looked up in the
        ' global colour table.
        Dim ColoreParam As Short = cl.LayerByIndex(ParamLayer).colore

        ' The font size scales with the zoom factor. For example, ParamDmFont 2000, CharFact 1,
        ' FattScreen 10 and UniMisDist 1 give 2000/1000*1*10/1 = 20.
        Dim ParamSpessFont As Single = (ParamDmFont / 1000) * CharFact * FattScreen / UniMisDist

        Dim fnt As System.Drawing.Font
        fnt = New Font(ParamNomeFont, ParamSpessFont, FontStyle.Regular)
        Dim br As New SolidBrush(GlobalColorTable.GlobalColorTable.ColorTable(ColoreParam))
        Dim pn As New Pen(GlobalColorTable.GlobalColorTable.ColorTable(ColoreParam))

        ' An empty or inverted range draws nothing.
        If (ParamMinX >= ParamMaxX) Or (ParamMinY >= ParamMaxY) Then
            Exit Sub
        End If

        ' Modes 4 and 5 widen the grid by one step on each side and later filter the nodes back to
        ' ParamMin..Max, while modes 1–3 round each bound to the nearest step multiple. With
        ' ParamPassoX 5, ParamMinX 12.3 gives 12.3/5 = 2.46, CInt 2, so the bound is 5 in modes
        ' 4/5 and 10 otherwise. ParamMaxX 47.6 gives 9.52, CInt 10, so the bound is 55 or 50.
        If Parametratura = 4 Or Parametratura = 5 Then
            MinGridX = (CInt(ParamMinX / ParamPassoX) - 1) * ParamPassoX
            MaxGridX = (CInt(ParamMaxX / ParamPassoX) + 1) * ParamPassoX
            MinGridY = (CInt(ParamMinY / ParamPassoY) - 1) * ParamPassoY
            MaxGridY = (CInt(ParamMaxY / ParamPassoY) + 1) * ParamPassoY
        Else
            MinGridX = (CInt(ParamMinX / ParamPassoX)) * ParamPassoX
            MaxGridX = (CInt(ParamMaxX / ParamPassoX)) * ParamPassoX
            MinGridY = (CInt(ParamMinY / ParamPassoY)) * ParamPassoY
            MaxGridY = (CInt(ParamMaxY / ParamPassoY)) * ParamPassoY
        End If

        If (Parametratura = 1) Or (Parametratura = 2) Or (Parametratura = 3) Then

            ' The steps are the For increments, so ParamPassoX and ParamPassoY need to be positive
            ' for these loops to finish.
            For CoordX = MinGridX To MaxGridX Step ParamPassoX
                CoordScrX = RealToScreenX(CoordX)
                For CoordY = MinGridY To MaxGridY Step ParamPassoY
                    'except <LeftX e >RightX e <LeftY e >RightY
                    CoordScrY = RealToScreenY(CoordY)

                    ' Nodes more than about 100 pixels outside the drawing area 0..FinX, 0..FinY
                    ' are skipped, so off-screen nodes add neither path segments nor text.
                    If (CoordScrX >= -100) And (CoordScrY >= -100) And (CoordScrX <= FinX + 101) And (CoordScrY <= FinY + 101) Then
                        If (Parametratura = 1) Or (Parametratura = 2) Then
                            ' Each cross is two line figures of total length
                            ' ParamDmCroce*FattScreen pixels, centred on the node. CloseFigure
                            ' ends each figure so the next AddLine is not joined to the previous
                            ' stroke.
                            px.AddLine(CType(CoordScrX - (ParamDmCroce / 2) * FattScreen, Single), CoordScrY, CType(CoordScrX + (ParamDmCroce / 2) * FattScreen, Single), CoordScrY)
                            px.CloseFigure()
                            px.AddLine(CoordScrX, CType(CoordScrY - (ParamDmCroce / 2) * FattScreen, Single), CoordScrX, CType(CoordScrY + (ParamDmCroce / 2) * FattScreen, Single))
                            px.CloseFigure()
                        End If
                        If Parametratura = 3 Then
                            ' A node lies on the grid border when either of its coordinates equals
                            ' an extreme grid value.
                            If (CoordX = MinGridX) Or (CoordX = MaxGridX) Or (CoordY = MinGridY) Or (CoordY = MaxGridY) Then
                                px.AddLine(CType(CoordScrX - (ParamDmCroce / 2) * FattScreen, Single), CoordScrY, CType(CoordScrX + (ParamDmCroce / 2) * FattScreen, Single), CoordScrY)
                                px.CloseFigure()
                                px.AddLine(CoordScrX, CType(CoordScrY - (ParamDmCroce / 2) * FattScreen, Single), CoordScrX, CType(CoordScrY + (ParamDmCroce / 2) * FattScreen, Single))
                                px.CloseFigure()
                            End If
                        End If

                        ' Labels are drawn only while the font size is between 0.8 and 3000, so
                        ' zooming far out or in drops the text but keeps the crosses.
                        If ParamSpessFont > 0.8 And ParamSpessFont < 3000 Then
                            If (Parametratura = 2) Or (Parametratura = 3) Then
                                ValTestoY = MyOutFormat(CoordY, dec_coord, 0)
                                ValTestoX = MyOutFormat(CoordX, dec_coord, 0)
                                If (CoordX = MinGridX) Or (CoordX = MaxGridX) Or (CoordY = MinGridY) Or (CoordY = MaxGridY) Then
                                    ' The Y value is written horizontally to the right of the node
                                    ' and raised by about the font height. After
                                    ' RotateTransform(270), the same offsets place the X value
                                    ' reading upward above the node. ResetTransform is needed
                                    ' before the next node, because the translations would
                                    ' otherwise accumulate.
                                    gr.TranslateTransform(CoordScrX, CoordScrY)
                                    gr.DrawString(ValTestoY, fnt, br, CType(ParamDmCroce / 1.8 * FattScreen, Single), CType(-ParamSpessFont / 1.2, Single))
                                    gr.RotateTransform(270)
                                    gr.DrawString(ValTestoX, fnt, br, CType(ParamDmCroce / 1.8 * FattScreen, Single), CType(-ParamSpessFont / 1.2, Single))
                                    gr.ResetTransform()
                                End If
                            End If
                            If (Parametratura = 1) Then
                                ValTestoY = MyOutFormat(CoordY, dec_coord, 0)
                                ValTestoX = MyOutFormat(CoordX, dec_coord, 0)
                                gr.TranslateTransform(CoordScrX, CoordScrY)
                                gr.DrawString(ValTestoY, fnt, br, CType(ParamDmCroce / 1.8 * FattScreen, Single), CType(-ParamSpessFont / 1.2, Single))
                                gr.RotateTransform(270)
                                gr.DrawString(ValTestoX, fnt, br, CType(ParamDmCroce / 1.8 * FattScreen, Single), CType(-ParamSpessFont / 1.2, Single))
                                gr.ResetTransform()
                            End If
                        End If
                    End If
                Next
            Next
            ' All crosses collected for modes 1–3 are stroked here in one call.
            gr.DrawPath(pn, px)
        End If
        ' In modes 4 and 5, ParamDmCroce offsets are added in world units before conversion, not
        ' multiplied by FattScreen as in the cross code.
        If (Parametratura = 4) Or (Parametratura = 5) Then
            If ParamSpessFont > 0.8 And ParamSpessFont < 3000 Then
                For CoordX = MinGridX To MaxGridX Step ParamPassoX
                    ' Only steps inside ParamMinX..ParamMaxX get labels, which trims the one-step
                    ' widening made above.
                    If (CoordX >= ParamMinX) And (CoordX <= ParamMaxX) Then
                        ValTestoX = MyOutFormat(CoordX, dec_coord, 0)
                        CoordScrX = RealToScreenX(CoordX)
                        CoordScrY = RealToScreenY(ParamMaxY)
                        XEnd = RealToScreenX(CoordX)
                        YEnd = RealToScreenY(ParamMaxY + ParamDmCroce / 2)
                        If (CoordScrX >= -100) And (CoordScrY >= -100) And (CoordScrX <= FinX + 101) And (CoordScrY <= FinY + 101) Then
                            ' The top label is rotated 270 degrees so it reads upward from
                            ' ParamDmCroce/1.8 above the top edge. Moving the origin left by
                            ' ParamSpessFont/1.2 places the rotated line of text over the grid
                            ' line.
                            CoordScrX = CType((RealToScreenX(CoordX)) - ParamSpessFont / 1.2, Single)
                            CoordScrY = RealToScreenY(ParamMaxY + ParamDmCroce / 1.8)
                            gr.TranslateTransform(CoordScrX, CoordScrY)
                            gr.RotateTransform(270)
                            gr.DrawString(ValTestoX, fnt, br, 0, 0)
                            gr.ResetTransform()
                        End If

                        CoordScrX = RealToScreenX(CoordX)
                        CoordScrY = RealToScreenY(ParamMinY)
                        XEnd = RealToScreenX(CoordX)
                        YEnd = RealToScreenY(ParamMinY - ParamDmCroce / 2)
                        If (CoordScrX >= -100) And (CoordScrY >= -100) And (CoordScrX <= FinX + 101) And (CoordScrY <= FinY + 101) Then
                            TxtBound = gr.MeasureString(ValTestoX, fnt)
                            CoordScrX = CType((RealToScreenX(CoordX)) - ParamSpessFont / 1.2, Single)
                            ' At the bottom edge the rotated text would grow upward into the
                            ' rectangle, so the origin is pushed down by the measured text width.
                            ' The text then ends ParamDmCroce/1.8 below ParamMinY.
                            CoordScrY = RealToScreenY(ParamMinY - ParamDmCroce / 1.8) + TxtBound.Width
                            gr.TranslateTransform(CoordScrX, CoordScrY)
                            gr.RotateTransform(270)
                            gr.DrawString(ValTestoX, fnt, br, 0, 0)
                            gr.ResetTransform()
                        End If
                    End If
                Next
                'asse Y
                For CoordY = MinGridY To MaxGridY Step ParamPassoY
                    If (CoordY >= ParamMinY) And (CoordY <= ParamMaxY) Then
                        ValTestoY = MyOutFormat(CoordY, dec_coord, 0)

                        CoordScrX = RealToScreenX(ParamMaxX)
                        CoordScrY = RealToScreenY(CoordY)
                        XEnd = RealToScreenX(ParamMaxX + ParamDmCroce / 2)
                        YEnd = RealToScreenY(CoordY)
                        If (CoordScrX >= -100) And (CoordScrY >= -100) And (CoordScrX <= FinX + 101) And (CoordScrY <= FinY + 101) Then
                            ' Right-side Y labels start ParamDmCroce/1.8 world units beyond
                            ' ParamMaxX and are raised by about the font height.
                            CoordScrX = RealToScreenX((ParamMaxX + ParamDmCroce / 1.8))
                            CoordScrY = CType((RealToScreenY(CoordY)) - ParamSpessFont / 1.2, Single)
                            gr.TranslateTransform(CoordScrX, CoordScrY)
                            gr.DrawString(ValTestoY, fnt, br, 0, 0)
                            gr.ResetTransform()
                        End If

                        CoordScrX = RealToScreenX(ParamMinX)
                        CoordScrY = RealToScreenY(CoordY)
                        XEnd = RealToScreenX(ParamMinX - ParamDmCroce / 2)
                        YEnd = RealToScreenY(CoordY)
                        If (CoordScrX >= -100) And (CoordScrY >= -100) And (CoordScrX <= FinX + 101) And (CoordScrY <= FinY + 101) Then
                            TxtBound = gr.MeasureString(ValTestoY, fnt)
                            ' Left-side labels are shifted left by their measured width, so the
                            ' text ends ParamDmCroce/1.8 before ParamMinX instead of overlapping
                            ' the rectangle.
                            CoordScrX = RealToScreenX((ParamMinX - ParamDmCroce / 1.8)) - TxtBound.Width
                            CoordScrY = CType((RealToScreenY(CoordY)) - ParamSpessFont / 1.2, Single)
                            gr.TranslateTransform(CoordScrX, CoordScrY)
                            gr.DrawString(ValTestoY, fnt, br, 0, 0)
                            gr.ResetTransform()
                        End If
                    End If
                Next
            End If
            CoordScrX = RealToScreenX(ParamMinX)
            CoordScrY = RealToScreenY(ParamMinY)
            XEnd = RealToScreenX(ParamMaxX)
            YEnd = RealToScreenY(ParamMaxY)
            ' Screen Y grows downward, so YEnd, taken from ParamMaxY, is the top edge and
            ' CoordScrY - YEnd is the positive height.
            gr.DrawRectangle(pn, CoordScrX, YEnd, XEnd - CoordScrX, CoordScrY - YEnd)
        End If

        ' In mode 5, px is still empty here because the mode 1–3 branch did not run, so only these
        ' interior crosses are stroked.
        If Parametratura = 5 Then
            For CoordX = MinGridX To MaxGridX Step ParamPassoX
                If (CoordX >= ParamMinX) And (CoordX <= ParamMaxX) Then
                    CoordScrX = RealToScreenX(CoordX)
                    For CoordY = MinGridY To MaxGridY Step ParamPassoY
                        If (CoordY >= ParamMinY) And (CoordY <= ParamMaxY) Then
                            'except <LeftX e >RightX e <LeftY e >RightY
                            CoordScrY = RealToScreenY(CoordY)
                            If (CoordScrX >= -100) And (CoordScrY >= -100) And (CoordScrX <= FinX + 101) And (CoordScrY <= FinY + 101) Then
                                px.AddLine(CType(CoordScrX - (ParamDmCroce / 2) * FattScreen, Single), CoordScrY, CType(CoordScrX + (ParamDmCroce / 2) * FattScreen, Single), CoordScrY)
                                px.CloseFigure()
                                px.AddLine(CoordScrX, CType(CoordScrY - (ParamDmCroce / 2) * FattScreen, Single), CoordScrX, CType(CoordScrY + (ParamDmCroce / 2) * FattScreen, Single))
                                px.CloseFigure()
                            End If
                        End If
                    Next
                End If
            Next
            gr.DrawPath(pn, px)
        End If

        ' The font, brush and pen were created in this method and are released here.
        fnt.Dispose()
        br.Dispose()
        pn.Dispose()

    End Sub

#End Region

    ''' <summary>
    ''' Writes the area of polyline idPoli as an orange label at its barycentre, only while the CAD
    ''' type is SuPianta.
    ''' </summary>
    Private Sub DisegnaTestoValoreArea(ByVal idPoli As Integer, ByVal BufferGraphic As Graphics)
        Dim poly As Disegno
        Dim RealBaric As co2d

        If ThpFinCAD <> eCadType.SuPianta Then
            Exit Sub
        End If

        poly = var_global.getActiveDocument.GetEntDisPianta.EntDisPiantaByIndex(idPoli)

        Dim ft As New Font("Arial", 12, FontStyle.Regular)

        BaricPoliline(poly, RealBaric.x, RealBaric.y, 0)

        ' Math.Abs keeps the printed area non-negative whatever sign AreaPoligono returns. The
        ' text uses the "0.00" format and is drawn with its top-left corner at the barycentre's
        ' screen position.
        BufferGraphic.DrawString(MyOutFormat(Math.Abs(AreaPoligono(poly.Num, poly.Vertex)), "0.00", 0), ft, Brushes.Orange, RealToScreenX(RealBaric.x), RealToScreenY(RealBaric.y))

        ft.Dispose()

    End Sub

    ''' <summary>
    ''' Paints a crosshair at world point (crx, cry) at height Elevazione directly onto PicCAD3D,
    ''' then the snap marker when one applies.
    ''' </summary>
    Private Sub DisegnaCursore3D(ByVal crx As Double, ByVal cry As Double, ByVal PosSnap As co3d, ByVal ValTipoSnap As Short)

        Dim Range As Short
        Dim SinA, CosA, SinB, CosB As Double
        Dim p1 As co2d

        ' FattScreen3D is the divisor for Range, so a zero scale draws nothing.
        If FattScreen3D = 0 Then
            Exit Sub
        End If

        ' Range is the view width in world units. It is used as the length of each cursor arm, so
        ' the arms reach across the whole view.
        Range = CShort(FinX3D / FattScreen3D)

        ' Dividing by 200 instead of 180 treats AngOriz and AngVert as gradians, 400 to the turn,
        ' so a value of 100 gives PI/2.
        SinA = Math.Sin(AngOriz * Math.PI / 200)
        CosA = Math.Cos(AngOriz * Math.PI / 200)
        SinB = Math.Sin(AngVert * Math.PI / 200)
        CosB = Math.Cos(AngVert * Math.PI / 200)

        ' Any exception while drawing is swallowed, so a failed paint leaves the cursor missing
        ' instead of reaching the caller.
        Try
            ' Copying BufferBitmap3D over the picture box first erases the previous cursor. The
            ' cursor goes on screen only and leaves the buffer untouched.
            PicCAD3D.CreateGraphics.DrawImage(BufferBitmap3D, 0, 0)

            ' Arm ends are offset by ±Range along the direction given by RotazAssi, which is used
            ' in radians here, unlike the view angles. Both ends are made relative to
            ' OrigineVista3D, the same shift applied to the centre point before projection.
            p1.x = crx + (Range * Math.Sin(-RotazAssi)) - OrigineVista3D.x
            p1.y = cry + (Range * Math.Cos(-RotazAssi)) - OrigineVista3D.y
            PicCAD3D.CreateGraphics.DrawLine(Pens.Red, _
                           RealToScreenX3D(From3Dto2DX(DistPtoVis, SinA, SinB, CosA, CosB, crx - OrigineVista3D.x, cry - OrigineVista3D.y, Elevazione - OrigineVista3D.z)), _
                           RealToScreenY3D(From3Dto2DY(DistPtoVis, SinA, SinB, CosA, CosB, crx - OrigineVista3D.x, cry - OrigineVista3D.y, Elevazione - OrigineVista3D.z)), _
                           RealToScreenX3D(From3Dto2DX(DistPtoVis, SinA, SinB, CosA, CosB, p1.x, p1.y, Elevazione - OrigineVista3D.z)), _
                           RealToScreenY3D(From3Dto2DY(DistPtoVis, SinA, SinB, CosA, CosB, p1.x, p1.y, Elevazione - OrigineVista3D.z)))
            p1.x = crx - (Range * Math.Sin(-RotazAssi)) - OrigineVista3D.x
            p1.y = cry - (Range * Math.Cos(-RotazAssi)) - OrigineVista3D.y
            PicCAD3D.CreateGraphics.DrawLine(Pens.Red, _
                           RealToScreenX3D(From3Dto2DX(DistPtoVis, SinA, SinB, CosA, CosB, crx - OrigineVista3D.x, cry - OrigineVista3D.y, Elevazione - OrigineVista3D.z)), _
                           RealToScreenY3D(From3Dto2DY(DistPtoVis, SinA, SinB, CosA, CosB, crx - OrigineVista3D.x, cry - OrigineVista3D.y, Elevazione - OrigineVista3D.z)), _
                           RealToScreenX3D(From3Dto2DX(DistPtoVis, SinA, SinB, CosA, CosB, p1.x, p1.y, Elevazione - OrigineVista3D.z)), _
                           RealToScreenY3D(From3Dto2DY(DistPtoVis, SinA, SinB, CosA, CosB, p1.x, p1.y, Elevazione - OrigineVista3D.z)))

            ' Adding PI/2 turns the direction a quarter turn, so the green arms are perpendicular
            ' to the red ones.
            p1.x = crx + (Range * Math.Sin(-RotazAssi + (Math.PI / 2))) - OrigineVista3D.x
            p1.y = cry + (Range * Math.Cos(-RotazAssi + (Math.PI / 2))) - OrigineVista3D.y
            PicCAD3D.CreateGraphics.DrawLine(Pens.Green, _
                           RealToScreenX3D(From3Dto2DX(DistPtoVis, SinA, SinB, CosA, CosB, crx - OrigineVista3D.x, cry - OrigineVista3D.y, Elevazione - OrigineVista3D.z)), _
                           RealToScreenY3D(From3Dto2DY(DistPtoVis, SinA, SinB, CosA, CosB, crx - OrigineVista3D.x, cry - OrigineVista3D.y, Elevazione - OrigineVista3D.z)), _
                           RealToScreenX3D(From3Dto2DX(DistPtoVis, SinA, SinB, CosA, CosB, p1.x, p1.y, Elevazione - OrigineVista3D.z)), _
                           RealToScreenY3D(From3Dto2DY(DistPtoVis, SinA, SinB, CosA, CosB, p1.x, p1.y, Elevazione - OrigineVista3D.z)))
            p1.x = crx - (Range * Math.Sin(-RotazAssi + (Math.PI / 2))) - OrigineVista3D.x
            p1.y = cry - (Range * Math.Cos(-RotazAssi + (Math.PI / 2))) - OrigineVista3D.y
            PicCAD3D.CreateGraphics.DrawLine(Pens.Green, _
                           RealToScreenX3D(From3Dto2DX(DistPtoVis, SinA, SinB, CosA, CosB, crx - OrigineVista3D.x, cry - OrigineVista3D.y, Elevazione - OrigineVista3D.z)), _
                           RealToScreenY3D(From3Dto2DY(DistPtoVis, SinA, SinB, CosA, CosB, crx - OrigineVista3D.x, cry - OrigineVista3D.y, Elevazione - OrigineVista3D.z)), _
                           RealToScreenX3D(From3Dto2DX(DistPtoVis, SinA, SinB, CosA, CosB, p1.x, p1.y, Elevazione - OrigineVista3D.z)), _
                           RealToScreenY3D(From3Dto2DY(DistPtoVis, SinA, SinB, CosA, CosB, p1.x, p1.y, Elevazione - OrigineVista3D.z)))

            ' The snap marker is drawn only for a positive snap type, while a command or grips are
            ' active, and when SiSimboloOsnap returns True.
            If ValTipoSnap > 0 And (VarCmdS > 0 Or TipoGrips > 0) Then
                If SiSimboloOsnap() = True Then
                    DisegnaSimboloSnap3D(ValTipoSnap, PosSnap, PicCAD3D.CreateGraphics)
                End If
            End If

        Catch ex As Exception

        End Try


    End Sub
    ''' <summary>
    ''' Maps world X to pixels as (CoordX - MinX3D)*FattScreen3D + 4, so MinX3D falls 4 pixels in
    ''' from the left. For example, MinX3D 10, FattScreen3D 2 and CoordX 15 give 14.
    ''' </summary>
    Private Function RealToScreenX3D(ByVal CoordX As Double) As Single 'coordinata relativa al valore in coordinate mondo
        RealToScreenX3D = CType((CoordX * FattScreen3D) - ((MinX3D * FattScreen3D) - 4), Single)
    End Function
    Private Function RealToScreenY3D(ByVal CoordY As Double) As Single 'coordinata relativa al valore in coordinate mondo
        ' Uses the same scale and 4-pixel margin as X, but subtracts from FinY3D because screen Y
        ' grows downward. For example, FinY3D 400, MinY3D 0, FattScreen3D 2 and CoordY 10 give 400
        ' - 24 = 376.
        RealToScreenY3D = CType(FinY3D - ((CoordY * FattScreen3D) - ((MinY3D * FattScreen3D) - 4)), Single)
    End Function
    Private Function ScreenToRealX3D(ByVal CoordX As Single) As Double 'coordinata relativa al valore in coordinate mondo
        ' Inverse of RealToScreenX3D: pixel 14 with MinX3D 10 and FattScreen3D 2 gives (14 + 16)/2
        ' = 15. A zero FattScreen3D makes the Double result infinite or NaN.
        ScreenToRealX3D = (CoordX + ((MinX3D * FattScreen3D) - 4)) / FattScreen3D
    End Function
    Private Function ScreenToRealY3D(ByVal CoordY As Single) As Double 'coordinata relativa al valore in coordinate mondo
        ' Inverse of RealToScreenY3D: pixel 376 with FinY3D 400, MinY3D 0 and FattScreen3D 2 gives
        ' (396 - 376)/2 = 10.
        ScreenToRealY3D = ((FinY3D + ((MinY3D * FattScreen3D) - 4)) - CoordY) / FattScreen3D
    End Function

    ''' <summary>
    ''' Perspective projection to the horizontal picture coordinate. pp2 rotates the point about the
    ''' vertical axis by the first angle, and pp3 is its depth after the second rotation plus 2*dpv.
    ''' The result dpv*pp2/pp3 pulls deeper points toward the centre. With both angles zero and z =
    ''' 0, it gives dpv*x/(2*dpv) = x/2. If pp3 is zero, the Double division returns infinity or NaN
    ''' rather than throwing.
    ''' </summary>
    Private Function From3Dto2DX(ByVal dpv As Double, ByVal s1 As Double, ByVal s2 As Double, ByVal c1 As Double, ByVal c2 As Double, _
                                 ByVal cpX As Double, ByVal cpY As Double, ByVal cpZ As Double) As Double

        'dpv=distanza piano di proiezione
        'SinAng1 SinAng2 sin delle 2 rotazioni 3d
        'cpX cpY cpZ Coordinate punto da calcolare

        Dim pp2, pp3 As Double

        pp2 = (cpY * s1) + (cpX * c1)
        pp3 = ((cpY * c1 * s2) - (cpX * s1 * s2) - (cpZ * c2)) + (2 * dpv)
        From3Dto2DX = dpv * pp2 / pp3


    End Function
    ''' <summary>
    ''' Vertical counterpart of From3Dto2DX. It shares the denominator pp3, so both coordinates get
    ''' the same perspective divide; with zero angles and z = 0, y maps to y/2.
    ''' </summary>
    Private Function From3Dto2DY(ByVal dpv As Double, ByVal s1 As Double, ByVal s2 As Double, ByVal c1 As Double, ByVal c2 As Double, _
                                 ByVal cpX As Double, ByVal cpY As Double, ByVal cpZ As Double) As Double

        'dpv=distanza piano di proiezione
        'SinAng1 SinAng2 sin delle 2 rotazioni 3d
        'cpX cpY cpZ Coordinate punto da calcolare

        Dim pp2, pp3 As Double

        pp2 = (cpY * c1 * c2) - (cpX * s1 * c2) + (cpZ * s2)
        pp3 = ((cpY * c1 * s2) - (cpX * s1 * s2) - (cpZ * c2)) + (2 * dpv)
        From3Dto2DY = dpv * pp2 / pp3


    End Function
    ''' <summary>
    ''' Finds the world X and Y that correspond to picture point (X2d, Y2d) at height Zc. Zc is
    ''' ByVal, so shifting it by OrigineVista3D.z here does not change the caller's value.
    ''' </summary>
    Private Sub From2Dto3D(ByVal dpv As Double, ByVal s1 As Double, ByVal s2 As Double, ByVal c1 As Double, ByVal c2 As Double, _
                                 ByVal X2d As Double, ByVal Y2d As Double, ByVal Zc As Double, ByRef X3d As Double, ByRef Y3d As Double, ByRef Z3d As Double)

        'dpv=distanza piano di proiezione
        'SinAng1 SinAng2 sin delle 2 rotazioni 3d

        Zc = Zc - OrigineVista3D.z

        Dim X1c, X2c, X3c, Y1c, Y2c, Y3C As Double

        ' Each group of three holds the coefficients of one linear equation in the unknown X and
        ' Y, built from X2d or Y2d with Zc fixed. The division by dpv requires dpv to be non-zero.
        X1c = (-X2d / dpv * c1 * s2) - s1
        X2c = (-X2d / dpv * s1 * s2) + c1
        X3c = (-X2d / dpv * ((Zc * c2) + (2 * dpv)))

        Y1c = (-Y2d / dpv * c1 * s2) - (c1 * c2)
        Y2c = (-Y2d / dpv * s1 * s2) - (s1 * c2)
        Y3C = (-Y2d / dpv * ((Zc * c2) + (2 * dpv))) + (Zc * s2)

        ' Solves the 2x2 system by Cramer's rule. When the determinant is zero there is no unique
        ' solution, and the picture coordinates are returned shifted by the view origin.
        If (X2c * Y1c) - (X1c * Y2c) <> 0 Then
            X3d = ((X1c * Y3C) - (X3c * Y1c)) / ((X2c * Y1c) - (X1c * Y2c)) + OrigineVista3D.x
            Y3d = ((Y3C * X2c) - (X3c * Y2c)) / ((X2c * Y1c) - (X1c * Y2c)) + OrigineVista3D.y
        Else
            X3d = X2d + OrigineVista3D.x
            Y3d = Y2d + OrigineVista3D.y
        End If

        ' Adding OrigineVista3D.z back makes Z3d equal the Zc that was passed in.
        Z3d = Zc + OrigineVista3D.z

    End Sub


    ''' <summary>
    ''' Draws entity idxE into BufferGr through a Graf3D built from the current 3D view state, and
    ''' returns at once when no Graphics is given. CType to Short throws OverflowException if FinX3D
    ''' or FinY3D exceeds 32767.
    ''' </summary>
    Private Sub UpgradeBuffer3D(ByVal idxE As Integer, ByVal BufferGr As Graphics)

        Dim gr3D As Graf3D

        If BufferGr Is Nothing Then Exit Sub

        gr3D = New Graf3D(OrigineVista3D.x, OrigineVista3D.y, OrigineVista3D.z, AngOriz, AngVert, _
                          DistPtoVis, FattScreen3D, CType(FinX3D, Short), CType(FinY3D, Short), MinX3D, MinY3D)

        ' The picture box background colour, SpessoriVideo and TriangleFill are forwarded
        ' unchanged to the Graf3D drawing call.
        gr3D.UpgradeBuffer3D(idxE, BufferGr, PicCAD3D.BackColor, SpessoriVideo, TriangleFill)

    End Sub

    ''' <summary>
    ''' Builds a Graf3D the same way as UpgradeBuffer3D, but draws point idxP into the shared
    ''' BufferGraphic3D, passing PtDimEtic and PtModoRil.
    ''' </summary>
    Private Sub UpgradeBufferPuntoTopo3D(ByVal idxP As Integer)

        Dim gr3D As Graf3D

        gr3D = New Graf3D(OrigineVista3D.x, OrigineVista3D.y, OrigineVista3D.z, AngOriz, AngVert, _
                          DistPtoVis, FattScreen3D, CType(FinX3D, Short), CType(FinY3D, Short), MinX3D, MinY3D)
        gr3D.UpgradeBufferPuntoTopo3D(BufferGraphic3D, idxP, PicCAD3D.BackColor, PtDimEtic, PtModoRil)


    End Sub

    ''' <summary>
    ''' Builds a Graf3D the same way and draws item idxC into the shared BufferGraphic3D through
    ''' UpgradeBufferContorno3D.
    ''' </summary>
    Private Sub UpgradeBufferContorno3D(ByVal idxC As Integer)

        Dim gr3D As Graf3D

        gr3D = New Graf3D(OrigineVista3D.x, OrigineVista3D.y, OrigineVista3D.z, AngOriz, AngVert, _
                          DistPtoVis, FattScreen3D, CType(FinX3D, Short), CType(FinY3D, Short), MinX3D, MinY3D)
        gr3D.UpgradeBufferContorno3D(BufferGraphic3D, idxC)


    End Sub

End Class

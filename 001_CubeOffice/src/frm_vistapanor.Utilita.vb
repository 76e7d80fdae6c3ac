' Draws the active document's raster images into a viewport buffer and provides helpers for pens
' and brushes, buffer refresh and model/screen coordinate conversion. DisegnaRaster places each
' image through RealToScreenX/Y and FattScreenVP. Those conversions read the shared viewport
' fields MinXVP, MinYVP, FinYVP and FattScreenVP, so these fields must be set before drawing.
' MakePenBrush fills a caller's pen and brush from layer or entity settings and returns the chosen
' colour and line type through ByRef arguments. RefreshScreenVP copies BufferBitmapVP onto
' BufferBitmapVPTemp.
Imports CubeDoc
Imports CubeDoc.Types
Imports ExifMetadata
Imports AppShared.GlobalColorTable

Partial Public Class frm_vistapanor
    Inherits System.Windows.Forms.Form


#Region "Disegni Raster"

    Private Sub DisegnaRaster(ByVal BufferGraphic As Graphics)

        Dim Doc As CubeDocument = var_global.getActiveDocument
        Dim CubeLayList = Doc.GetLayers
        Dim CubeRasters = Doc.GetEntRaster
        Dim DimPre As Rectangle
        Dim Rac As Integer
        Dim i As Integer
        Dim ImgRas As RasterImage
        Dim PenR As New Pen(Brushes.Gray)

        Rac = CubeRasters.GetCount

        ' Rasters are read by index from 1 up to the count.
        For i = 1 To Rac

            ImgRas = CubeRasters.EntRasterByIndex(i)

            ' Rasters on layer 0 or on a hidden layer are skipped.
            If ImgRas.Layer > 0 Then
                If CubeLayList.LayerByIndex(ImgRas.Layer).visibile Then

                    Try

                        DimPre.X = RealToScreenX(ImgRas.Origine.x)
                        ' The rectangle's top edge is the image's upper model edge (origin y plus
                        ' scaled height), because RealToScreenY flips the Y axis.
                        DimPre.Y = RealToScreenY(ImgRas.Origine.y + ImgRas.Bmp.Height * ImgRas.FattScalaY)
                        ' For example, a 100-pixel-wide bitmap with FattScalaX 0.5 and
                        ' FattScreenVP 2 is 100 screen pixels wide.
                        DimPre.Width = ImgRas.Bmp.Width * ImgRas.FattScalaX * FattScreenVP
                        DimPre.Height = ImgRas.Bmp.Height * ImgRas.FattScalaY * FattScreenVP
                        BufferGraphic.DrawImage(ImgRas.Bmp, DimPre, 0, 0, ImgRas.Bmp.Width, ImgRas.Bmp.Height, GraphicsUnit.Pixel)
                        BufferGraphic.DrawRectangle(PenR, DimPre)

                    Catch sysemE As OutOfMemoryException

                        ' Running out of memory shows a warning and the loop goes on; any other
                        ' exception skips only this raster.
                        MessageBox.Show(MsgLoader.GetMsg(2356), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)

                    Catch e As Exception


                    End Try

                End If

            End If

        Next i

        PenR.Dispose()

    End Sub

#End Region

#Region "Utility"

    Private Sub MakePenBrush(ByRef Penna As Pen, ByRef BrushGen As SolidBrush, ByVal EntCAD As Disegno, ByVal NumLine As Short, ByRef idLine As Short, ByRef ESpess As Short, ByRef EClr As Short, ByRef ETl As Short)

        Dim Doc As CubeDocument = var_global.getActiveDocument
        Dim CubeLayList = Doc.GetLayers
        Dim CubeLineList = Doc.GetLineTable
        Dim j As Integer
        Dim PatternPen() As Single
        Dim Lay As Layer
        Dim ChC As Integer
        Dim TInd As TipoLinea

        ' ESpess is always set to 1, and a zero-width pen is widened to 1.
        ESpess = 1
        If Penna.Width = 0 Then Penna.Width = 1

        Lay = CubeLayList.LayerByIndex(EntCAD.Layer)

        ' A colour of -1 means the layer's colour is used instead of the entity's.
        If EntCAD.Colore = -1 Then

            'Gestione colore da Layer
            Penna.Color = GlobalColorTable.ColorTable(Lay.colore)
            If EntCAD.Tipo = 7 Then
                ' For type 7 entities the first vertex's y holds the brush alpha. A value outside
                ' 0-255 is clamped to 255 and written back to the entity, so 300 becomes 255. EClr
                ' -2 marks this case.
                ChC = Convert.ToInt32(EntCAD.Vertex(0).y)
                If ChC < 0 Or ChC > 255 Then ChC = 255 : EntCAD.Vertex(0).y = 255
                BrushGen.Color = Color.FromArgb(ChC, GlobalColorTable.ColorTable(Lay.colore).R, GlobalColorTable.ColorTable(Lay.colore).G, GlobalColorTable.ColorTable(Lay.colore).B)
                EClr = -2
            Else
                BrushGen.Color = GlobalColorTable.ColorTable(Lay.colore)
                EClr = Lay.colore
            End If

        Else

            'Gestione colore da Entita
            Penna.Color = GlobalColorTable.ColorTable(EntCAD.Colore)
            If EntCAD.Tipo = 7 Then
                ChC = Convert.ToInt32(EntCAD.Vertex(0).y)
                If ChC < 0 Or ChC > 255 Then ChC = 255 : EntCAD.Vertex(0).y = 255
                BrushGen.Color = Color.FromArgb(ChC, GlobalColorTable.ColorTable(EntCAD.Colore).R, GlobalColorTable.ColorTable(EntCAD.Colore).G, GlobalColorTable.ColorTable(EntCAD.Colore).B)
                EClr = -2
            Else
                BrushGen.Color = GlobalColorTable.ColorTable(EntCAD.Colore)
                EClr = EntCAD.Colore
            End If

        End If

        idLine = 0

        ' Type 12 entities skip the line type lookup, so idLine stays 0 and the pen is solid.
        If EntCAD.Tipo <> 12 Then 'Eccezione Retino

            If EntCAD.TipoLin = -1 Then
                ' Looks for the first line type index from 0 to NumLine whose type matches. If
                ' none matches, idLine stays 0 and the pen is solid.
                For j = 0 To NumLine
                    If CubeLineList.LineTypeByIndex(j).Tipo = Lay.tipo_linea Then idLine = j : Exit For
                Next
                ETl = Lay.tipo_linea
            Else
                For j = 0 To NumLine
                    If CubeLineList.LineTypeByIndex(j).Tipo = EntCAD.TipoLin Then idLine = j : Exit For
                Next
                ETl = EntCAD.TipoLin
            End If

        End If

        If idLine = 0 Then
            Penna.DashStyle = Drawing2D.DashStyle.Solid
            Penna.EndCap = Drawing2D.LineCap.Flat
            Penna.StartCap = Drawing2D.LineCap.Flat
            Exit Sub
        End If

        TInd = CubeLineList.LineTypeByIndex(idLine)

        If TInd.MultiCaps = False Then

            ReDim PatternPen(TInd.Pattern.GetUpperBound(0))
            For j = 0 To TInd.Pattern.GetUpperBound(0)
                ' Dashes are scaled by FattScreen and the layer's LineTypeScale, even when the
                ' line type comes from the entity; a pattern value of 2 with factors 3 and 0.5
                ' gives 3.
                PatternPen(j) = TInd.Pattern(j) * FattScreen * Lay.LineTypeScale
            Next

            ' If the pen rejects the custom pattern, it falls back to a solid line.
            Try

                Penna.DashStyle = Drawing2D.DashStyle.Custom
                Penna.DashCap = Drawing2D.DashCap.Flat
                Penna.DashPattern = PatternPen
                Penna.EndCap = Drawing2D.LineCap.Flat
                Penna.StartCap = Drawing2D.LineCap.Flat

            Catch e As Exception

                Penna.DashStyle = Drawing2D.DashStyle.Solid
                Penna.EndCap = Drawing2D.LineCap.Flat
                Penna.StartCap = Drawing2D.LineCap.Flat

            End Try

        Else
            Penna.DashStyle = Drawing2D.DashStyle.Solid
            Penna.EndCap = Drawing2D.LineCap.Flat
            Penna.StartCap = Drawing2D.LineCap.Flat
        End If


    End Sub
    ''' <summary>
    ''' Returns True if the copy succeeds and False on any exception.
    ''' </summary>
    Private Function RefreshScreenVP()

        Try

            ' The previous Graphics is released before a new one replaces it.
            If BufferGraphicVPTemp IsNot Nothing Then BufferGraphicVPTemp.Dispose()
            BufferGraphicVPTemp = Graphics.FromImage(BufferBitmapVPTemp)
            SetGDIPerformance(BufferGraphicVPTemp, 1)
            BufferGraphicVPTemp.DrawImage(BufferBitmapVP, 0, 0)
            Return True

        Catch e As Exception

            Return False

        End Try

    End Function

    Private Function RealToScreenX(ByVal CoordX As Double) As Single

        ' Scales the model X and shifts it so MinXVP lands at pixel 2; with MinXVP 10, factor 2
        ' and x 15 the result is 30 - 18 = 12.
        RealToScreenX = CoordX * (FattScreenVP) - (MinXVP * (FattScreenVP) - 2)

    End Function
    Private Function RealToScreenY(ByVal CoordY As Double) As Single

        ' Applies the same scaling and shift as X, then subtracts from FinYVP, so a larger model Y
        ' sits higher on screen and MinYVP maps to FinYVP - 2.
        RealToScreenY = FinYVP - (CoordY * (FattScreenVP) - (MinYVP * (FattScreenVP) - 2))

    End Function
    Private Function ScreenToRealX(ByVal CoordX As Single) As Double

        ' Exact inverse of RealToScreenX.
        ScreenToRealX = (CoordX + (MinXVP * FattScreenVP - 2)) / FattScreenVP

    End Function
    Private Function ScreenToRealY(ByVal CoordY As Single) As Double

        ' Exact inverse of RealToScreenY.
        ScreenToRealY = ((FinYVP) + (MinYVP * FattScreenVP - 2) - CoordY) / FattScreenVP

    End Function

    ''' <summary>
    ''' Returns the integer bounding box of the points; the array needs at least one element.
    ''' </summary>
    Private Function RettangoloPoli(ByVal ArrayPoint() As PointF) As Rectangle

        Dim MinX, MaxX, MinY, MaxY As Single, i As Integer
        Dim Dimen As Rectangle

        MinX = ArrayPoint(0).X
        MaxX = ArrayPoint(0).X
        MinY = ArrayPoint(0).Y
        MaxY = ArrayPoint(0).Y

        For i = 1 To ArrayPoint.GetUpperBound(0)

            If ArrayPoint(i).X < MinX Then MinX = ArrayPoint(i).X
            If ArrayPoint(i).X > MaxX Then MaxX = ArrayPoint(i).X
            If ArrayPoint(i).Y < MinY Then MinY = ArrayPoint(i).Y
            If ArrayPoint(i).Y > MaxY Then MaxY = ArrayPoint(i).Y

        Next i

        Dimen.X = MinX
        Dimen.Y = MinY
        Dimen.Width = MaxX - MinX
        Dimen.Height = MaxY - MinY

        ' A zero width or height becomes 1, so a box around collinear points or a single point
        ' still has area.
        If Dimen.Width = 0 Then Dimen.Width = 1
        If Dimen.Height = 0 Then Dimen.Height = 1

        Return Dimen

    End Function

#End Region


End Class

' Prints each raster image of the active document onto the printer page, skipping images on layer
' 0 or on hidden layers. For each image, its origin goes through RealToPrinterX/Y, and its pixel
' size is scaled by its own scale factors, ScalaStampa and FattUniMis. Images flagged
' PaletteByLayer are drawn through a color matrix that adds their layer's color. Other images are
' drawn directly. An exception on one image is swallowed, so the remaining images still print.
Imports CubeDoc.Types

Partial Public Class frm_stampa
    Inherits System.Windows.Forms.Form

    Private Sub StampaRaster(ByVal Orig As PointF, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        Dim bd As CubeDoc.CubeDocument = var_global.getActiveDocument
        Dim a As CubeDoc.CubeLayers = bd.GetLayers
        Dim ent As CubeDoc.CubeEntRaster = bd.GetEntRaster
        Dim destinationRect As RectangleF
        Dim sourceRect As RectangleF
        Dim Robj As Rectangle
        Dim R_Layer As Single
        Dim G_Layer As Single
        Dim B_Layer As Single
        Dim colorMatrix As Imaging.ColorMatrix
        Dim imgAttributes As New System.Drawing.Imaging.ImageAttributes


        Dim j As Integer
        Dim k As Integer
        k = ent.GetCount
        ' Raster indices run from 1 to GetCount, one-based.
        For j = 1 To k
            Dim raster As RasterImage = ent.EntRasterByIndex(j)
            If raster.Layer > 0 Then
                Dim l As Layer = a.LayerByIndex(raster.Layer)
                If l.visibile = True Then
                    Try
                        destinationRect.X = RealToPrinterX(raster.Origine.x, Orig.X)
                        ' Y is taken at the origin plus the scaled height, the opposite edge from
                        ' the origin, so the rectangle is anchored at that corner.
                        destinationRect.Y = RealToPrinterY(raster.Origine.y + raster.Bmp.Height * raster.FattScalaY, Orig.Y)
                        ' Example: 200 px wide, FattScalaX 0.5, ScalaStampa 100, FattUniMis 10
                        ' gives 200*0.5/100*10 = 10 printer units.
                        destinationRect.Width = (raster.Bmp.Width * raster.FattScalaX) / ScalaStampa * FattUniMis
                        destinationRect.Height = (raster.Bmp.Height * raster.FattScalaY) / ScalaStampa * FattUniMis

                        sourceRect.X = 0
                        sourceRect.Y = 0
                        sourceRect.Width = raster.Bmp.Width
                        sourceRect.Height = raster.Bmp.Height
                        ' MakeTransparent changes the bitmap itself, so the transparency stays on
                        ' raster.Bmp after printing.
                        If raster.TraspON = True Then raster.Bmp.MakeTransparent(raster.TraspColor)
                        If raster.PaletteByLayer = True Then
                            Robj.X = Convert.ToInt32(RealToPrinterX(raster.Origine.x, Orig.X))
                            Robj.Y = Convert.ToInt32(RealToPrinterY(raster.Origine.y + raster.Bmp.Height * raster.FattScalaY, Orig.Y))
                            Robj.Width = Convert.ToInt32((raster.Bmp.Width * raster.FattScalaX) / ScalaStampa * FattUniMis)
                            Robj.Height = Convert.ToInt32((raster.Bmp.Height * raster.FattScalaY) / ScalaStampa * FattUniMis)
                            ' Layer color components are normalized to 0..1, e.g. 255 becomes 1.
                            R_Layer = CSng(AppShared.GlobalColorTable.GlobalColorTable.ColorTable(l.colore).R / 255)
                            G_Layer = CSng(AppShared.GlobalColorTable.GlobalColorTable.ColorTable(l.colore).G / 255)
                            B_Layer = CSng(AppShared.GlobalColorTable.GlobalColorTable.ColorTable(l.colore).B / 255)
                            ' The last row is the translation row, so the layer color is added to
                            ' every pixel: black over a red layer prints red, while white stays
                            ' white once clamped.
                            colorMatrix = New Imaging.ColorMatrix(New Single()() _
             {New Single() {1, 0, 0, 0, 0},
               New Single() {0, 1, 0, 0, 0},
               New Single() {0, 0, 1, 0, 0},
               New Single() {0, 0, 0, 1, 0},
               New Single() {R_Layer, G_Layer, B_Layer, 0, 1}})
                            ' One ImageAttributes object is reused for every image, and its matrix
                            ' is replaced each time.
                            imgAttributes.SetColorMatrix(colorMatrix)
                            e.Graphics.DrawImage(raster.Bmp, Robj, 0, 0, raster.Bmp.Width, raster.Bmp.Height, GraphicsUnit.Pixel, imgAttributes)
                        Else
                            e.Graphics.DrawImage(raster.Bmp, destinationRect, sourceRect, GraphicsUnit.Pixel)
                        End If
                    Catch ex As Exception

                    End Try

                End If

            End If
        Next j
        imgAttributes.Dispose()
    End Sub
End Class

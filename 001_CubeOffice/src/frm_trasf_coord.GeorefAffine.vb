Imports CubeDoc.Types
Imports System.Math
Partial Public Class frm_trasf_coord
    Inherits System.Windows.Forms.Form

    'dichiara se il raster corrente è stato già georefenziato
    'almeno per un tipo di trasformazione

    'dice se le trasformazioni sono state salvate o meno
    'o se addirittura non ne esistono

    'vettore contenente i parametri della trasformazione

    'se il documento contiene dei punti dobbiamo prima chiedere all'utente se salvarli
    Private Sub BtnGeoref_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnGeoref.Click
        Dim doc As CubeDoc.CubeDocument = getActiveDocument()
        doc.GetLayers()
        Dim entR As CubeDoc.CubeEntRaster = doc.GetEntRaster()
        Dim ris As DialogResult
        Dim imgR As RasterImage

        ' If the user declines to save, the warp still runs. Only a failed save aborts it.
        If TrasfSalvata = False Then
            ris = MessageBox.Show(MsgLoader.GetMsg(2278), MsgLoader.GetMsg(2266), MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If ris = Windows.Forms.DialogResult.Yes Then
                'chiama la funzione SalvaPuntiTrasf
                If SalvaPuntiTrasf() = False Then
                    Exit Sub
                End If
            End If
        End If
        imgR = entR.EntRasterByIndex(idImg)
        If TabTrasf.SelectedTab.Text = MsgLoader.GetMsg(2280) Then 'Affine
            ' Index 2 of Risolta marks the affine solution, 8 the barycentric one, and 10, 11, 12
            ' and 15 the polynomial ones.
            If Risolta(2) = False Then
                MessageBox.Show(MsgLoader.GetMsg(2279), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If
            If GeorefFast = True Then
                ' The fast routines are used only for 8, 24 and 32 bits per pixel. Every other
                ' pixel size takes the slow path.
                Select Case Bitmap.GetPixelFormatSize(imgR.Bmp.PixelFormat)
                    Case 8, 24, 32
                        If GeorefAffineRasterFast(imgR.Bmp) = False Then Exit Sub
                    Case Else
                        If GeorefAffineRasterSlow(imgR.Bmp) = False Then Exit Sub
                End Select

            Else
                If GeorefAffineRasterSlow(imgR.Bmp) = False Then Exit Sub
            End If

            If OpResiduiAff.Checked = True Then
                ' The residual drawing codes are 2 for affine, 1 for barycentric, and 3 to 6 for
                ' polynomial degrees 2 to 5.
                DisegnaResidui(2)
            End If
            VisualizzaRaporto(ThpTempDir & "\georefaffine.rep")
            ' The form closes only after a successful warp. Every failure exits earlier and leaves
            ' it open.
            Me.Close()
        ElseIf TabTrasf.SelectedTab.Text = MsgLoader.GetMsg(2281) Then 'Geobaric
            If Risolta(8) = False Then
                MessageBox.Show(MsgLoader.GetMsg(2282), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If

            If GeorefFast = True Then
                Select Case Bitmap.GetPixelFormatSize(imgR.Bmp.PixelFormat)
                    Case 8, 24, 32
                        If GeorefBaricentricaRasterFast(imgR.Bmp) = False Then Exit Sub
                    Case Else
                        If GeorefBaricentricaRasterSlow(imgR.Bmp) = False Then Exit Sub
                End Select

            Else
                If GeorefBaricentricaRasterSlow(imgR.Bmp) = False Then Exit Sub
            End If

            If OpResiduiBar.Checked = True Then
                DisegnaResidui(1)
            End If
            VisualizzaRaporto(ThpTempDir & "\georefbaric.rep")
            Me.Close()
        ElseIf TabTrasf.SelectedTab.Text = MsgLoader.GetMsg(2283) Then 'Polinomio
            ' The polynomial tab runs if any one of its four entries is solved, whichever degree
            ' is selected.
            If Risolta(10) = False And Risolta(11) = False And Risolta(12) = False And Risolta(15) = False Then
                MessageBox.Show(MsgLoader.GetMsg(2284), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If
            If GeorefFast = True Then
                Select Case Bitmap.GetPixelFormatSize(imgR.Bmp.PixelFormat)
                    Case 8, 24, 32
                        ' If no degree option is checked, nothing is warped, but the report is
                        ' still shown and the form closes.
                        If OpPoli2G.Checked = True Then
                            If GeorefPolinom2gRasterFast(imgR.Bmp) = False Then Exit Sub
                            If OpResiduiPoli.Checked = True Then
                                DisegnaResidui(3)
                            End If
                        ElseIf OpPoli3G.Checked = True Then
                            If GeorefPolinom3gRasterFast(imgR.Bmp) = False Then Exit Sub
                            If OpResiduiPoli.Checked = True Then
                                DisegnaResidui(4)
                            End If
                        ElseIf OpPoli4G.Checked = True Then
                            If GeorefPolinom4gRasterFast(imgR.Bmp) = False Then Exit Sub
                            If OpResiduiPoli.Checked = True Then
                                DisegnaResidui(5)
                            End If
                        ElseIf OpPoli5G.Checked = True Then
                            If GeorefPolinom5gRasterFast(imgR.Bmp) = False Then Exit Sub
                            If OpResiduiPoli.Checked = True Then
                                DisegnaResidui(6)
                            End If
                        End If
                    Case Else
                        If OpPoli2G.Checked = True Then
                            If GeorefPolinom2gRasterSlow(imgR.Bmp) = False Then Exit Sub
                            If OpResiduiPoli.Checked = True Then
                                DisegnaResidui(3)
                            End If
                        ElseIf OpPoli3G.Checked = True Then
                            If GeorefPolinom3gRasterSlow(imgR.Bmp) = False Then Exit Sub
                            If OpResiduiPoli.Checked = True Then
                                DisegnaResidui(4)
                            End If
                        ElseIf OpPoli4G.Checked = True Then
                            If GeorefPolinom4gRasterSlow(imgR.Bmp) = False Then Exit Sub
                            If OpResiduiPoli.Checked = True Then
                                DisegnaResidui(5)
                            End If
                        ElseIf OpPoli5G.Checked = True Then
                            If GeorefPolinom5gRasterSlow(imgR.Bmp) = False Then Exit Sub
                            If OpResiduiPoli.Checked = True Then
                                DisegnaResidui(6)
                            End If
                        End If
                End Select
            Else
                If OpPoli2G.Checked = True Then
                    If GeorefPolinom2gRasterSlow(imgR.Bmp) = False Then Exit Sub
                    If OpResiduiPoli.Checked = True Then
                        DisegnaResidui(3)
                    End If
                ElseIf OpPoli3G.Checked = True Then
                    If GeorefPolinom3gRasterSlow(imgR.Bmp) = False Then Exit Sub
                    If OpResiduiPoli.Checked = True Then
                        DisegnaResidui(4)
                    End If
                ElseIf OpPoli4G.Checked = True Then
                    If GeorefPolinom4gRasterSlow(imgR.Bmp) = False Then Exit Sub
                    If OpResiduiPoli.Checked = True Then
                        DisegnaResidui(5)
                    End If
                ElseIf OpPoli5G.Checked = True Then
                    If GeorefPolinom5gRasterSlow(imgR.Bmp) = False Then Exit Sub
                    If OpResiduiPoli.Checked = True Then
                        DisegnaResidui(6)
                    End If
                End If
            End If

            VisualizzaRaporto(ThpTempDir & "\georefpoli.rep")
            Me.Close()
        End If
        Exit Sub
    End Sub

    'visualizza il raporto del calcolo dei parametri di trasf. Affine
    Private Sub BtnRappAffine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnRappAffine.Click
        ' The affine report is offered only once the affine parameters have been solved.
        If Risolta(2) = True Then
            VisualizzaRaporto(ThpTempDir & "\georefaffine.rep")
        Else
            MessageBox.Show(MsgLoader.GetMsg(2285), MsgLoader.GetMsg(2286), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Georeferenzia un raster senza utilizzare il metodo set-get pixel ma utilizzando
    ''' direttamente i bit in memoria.
    ''' </summary>
    Private Function GeorefAffineRasterFast(ByRef bmp As Bitmap) As Boolean
        Dim doc As CubeDoc.CubeDocument = getActiveDocument()
        doc.GetLayers()
        Dim entR As CubeDoc.CubeEntRaster = doc.GetEntRaster()
        Dim Base As Int32
        Dim Altezza As Int32
        Dim cooAux As co2d
        Dim pAbs(4) As co2d
        Dim MassX As Double
        Dim MinX As Double
        Dim MassY As Double
        Dim MinY As Double
        Dim i As Int32
        Dim j As Int32
        Dim xnew As Single
        Dim ynew As Single

        Dim imgR As RasterImage

        Cursor.Current = Cursors.WaitCursor
        ProgBar.Visible = True
        ProgBar.Value = 0

        imgR = entR.EntRasterByIndex(idImg)
        'vertice A:
        'trova punti inferiore sinistro, superiore destro
        pAbs(1).x = imgR.Origine.x
        ' The corners are taken with y pointing up: A lower-left, B upper-left, C upper-right, D
        ' lower-right. An affine map sends the rectangle to a parallelogram, so the extremes of
        ' its four mapped corners bound the whole warped image.
        pAbs(1).y = imgR.Origine.y
        'cerca le nuove coordinate assolute del vertice A
        formuleaffine(pAbs(1).x, pAbs(1).y)
        'vertice B:
        pAbs(2).x = imgR.Origine.x
        pAbs(2).y = imgR.Origine.y + bmp.Height
        'cerca le nuove coordinate assolute del vertice B
        formuleaffine(pAbs(2).x, pAbs(2).y)
        'vertice C:
        pAbs(3).x = imgR.Origine.x + bmp.Width
        pAbs(3).y = imgR.Origine.y + bmp.Height
        'cerca le nuove coordinate assolute del vertice C
        formuleaffine(pAbs(3).x, pAbs(3).y)
        'vertice D:
        pAbs(4).x = imgR.Origine.x + bmp.Width
        pAbs(4).y = imgR.Origine.y
        'cerca le nuove coordinate assolute del vertice D
        formuleaffine(pAbs(4).x, pAbs(4).y)
        'trova il punto estremo destro e il punto estremo sinistro
        'rispetto all'asse delle ascisse
        MassX = pAbs(1).x
        MinX = pAbs(1).x
        'trova il punto estremo superiore e quello estremo inferiore
        'rispetto all'asse delle ordinate
        MassY = pAbs(1).y
        MinY = pAbs(1).y
        For i = 2 To 4
            'trova l'estremo del punto dell'angolo superiore destro rispetto alle x
            If pAbs(i).x > MassX Then
                MassX = pAbs(i).x
            End If
            'trova l'estremo del punto dell'angolo inferiore sinistro rispetto alle x
            If pAbs(i).x < MinX Then
                MinX = pAbs(i).x
            End If
            'trova l'estremo del punto dell'angolo superiore destro rispetto alle y
            If pAbs(i).y > MassY Then
                MassY = pAbs(i).y
            End If
            'trova l'estremo del punto dell'angolo inferiore sinistro rispetto alle y
            If pAbs(i).y < MinY Then
                MinY = pAbs(i).y
            End If
        Next i
        'trova l'orientamento del raster georefernziato
        'dalla coppia di angoli di avanzamento dei lati
        Dim BetaXY As Double
        ' When vtna(6) is zero, the angle is set to PI / 2 so that Atan is never fed a division by
        ' zero. Otherwise Atan2 returns the angle in its own quadrant.
        If vtna(6) <> 0.0# Then
            BetaXY = Atan2(-vtna(5), vtna(6))
        Else
            BetaXY = PI / 2
        End If
        Dim BetaX As Double
        ' With a zero norm BetaX falls back to 0,
        ' so Cos(BetaX) is 1 below.
        If (vtna(2) ^ 2 + vtna(3) ^ 2) <> 0.0# Then
            BetaX = Atan2(vtna(3), vtna(2)) - BetaXY
        Else
            BetaX = 0.0#
        End If
        Dim ColXX As Double
        Dim ColYY As Double
        ' ColXX and ColYY are output pixels per map unit. With vtna(2)=2, vtna(3)=0, vtna(5)=0 and
        ' vtna(6)=2, BetaXY and BetaX are both 0, so ColXX = ColYY = 0.5. A bounding box 100 units
        ' wide then gives Base = CInt(100 * 0.5) + 1 = 51 pixels.
        ColXX = 1.0# / Sqrt(vtna(2) ^ 2 + vtna(3) ^ 2) * Cos(BetaX)
        ColYY = 1.0# / Sqrt(vtna(5) ^ 2 + vtna(6) ^ 2)
        'prende il valore assoluto
        If ColXX < 0.0# Then ColXX *= -1

        'trova l'altezza e la base del raster georef. in pixel
        Base = CInt((MassX - MinX) * ColXX) + 1
        Altezza = CInt((MassY - MinY) * ColYY) + 1
        'se il raster è in linea rispetto all'asse delle ascisse
        'esce con un messaggio di errore
        If Altezza = 1 Or Base = 1 Then
            MessageBox.Show(MsgLoader.GetMsg(2287), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Cursor.Current = Cursors.Default
            Return False
        End If

        Dim mBitmapIn As New FastPixel(bmp)
        Dim bmpOut As New Bitmap(Base, Altezza)
        Dim mBitmapOut As New FastPixel(bmpOut)

        Try
            mBitmapIn.LockBits()
            mBitmapOut.LockBits()
        Catch ex As Exception
            MessageBox.Show(MsgLoader.GetMsg(2288) & vbCrLf & ex.Message, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Try
                mBitmapIn.UnlockBits()
            Catch
            End Try
            bmpOut.Dispose()
            Cursor.Current = Cursors.Default
            Return False
        End Try

        DisattivaControlli()
        Interrompi = False
        'cicla le righe
        Dim altbmp As Int32 = mBitmapIn.Height - 1
        Dim bsbmp As Int32 = mBitmapIn.Width - 1

        For j = 0 To altbmp
            ' The bar and DoEvents update only when the whole percentage grows. That caps them at
            ' about 100 calls per run, and those calls are the only points where a stop request
            ' set during the run can be seen.
            If CInt((j / altbmp) * 100) > ProgBar.Value Then
                ProgBar.Value = CInt((j / altbmp) * 100)
                Application.DoEvents()
                If Interrompi = True Then
                    ' Yes abandons the run. The output is thrown away and the caller's bitmap and
                    ' raster origin are left untouched. No clears the request and carries on.
                    Select Case MessageBox.Show(MsgLoader.GetMsg(2289), MsgLoader.GetMsg(2290), MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                        Case Windows.Forms.DialogResult.Yes
                            Interrompi = False
                            ProgBar.Visible = False
                            ProgBar.Value = 0
                            'metto a false le risorse della pianta e le riporto a true,
                            'se le ho lasciate sull'interfaccia originale
                            RiattivaControlli()
                            Try
                                mBitmapIn.UnlockBits()
                                mBitmapOut.UnlockBits()
                            Catch ex As Exception
                                MessageBox.Show(MsgLoader.GetMsg(2291) & vbCrLf & ex.Message, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            End Try
                            bmpOut.Dispose()
                            Cursor.Current = Cursors.Default
                            Return False
                        Case Windows.Forms.DialogResult.No
                            Interrompi = False
                    End Select

                End If
            End If
            'cicla le colonne
            For i = 0 To bsbmp
                'rimette a posto il punto rispetto al vertice in basso a sinistra
                'dell'immagine
                cooAux.x = imgR.Origine.x + i
                ' Bitmap row 0 is the top of the image, while map y grows upward. So row j maps to
                ' Origine.y + height - j. With a height of 100, row 0 lands at Origine.y + 100 and
                ' row 99 at Origine.y + 1.
                cooAux.y = imgR.Origine.y + altbmp + 1 - j
                'trova le formule affine per trovare il punto nelle nuove coordinate
                'riproietta il punto nelle coordinate georeferenziate
                formuleaffine(cooAux.x, cooAux.y)
                'modifica le coordinate in pixel nell'intervallo positivo
                xnew = (cooAux.x - MinX) * ColXX
                ' Measuring y down from MassY puts the top of the bounding box on output row 0.
                ' This matches the row order of the source bitmap.
                ynew = (MassY - cooAux.y) * ColYY

                Try
                    ' The mapping goes forward, from each source pixel to one output pixel. Output
                    ' pixels that no source pixel reaches stay as the new bitmap left them, which
                    ' is transparent black. This differs from the slow path, which clears to the
                    ' plan background.
                    mBitmapOut.SetPixel(xnew, ynew, mBitmapIn.GetPixel(i, j))
                Catch ex As System.IndexOutOfRangeException
                    Continue For
                Catch ex As Exception
                    MessageBox.Show(MsgLoader.GetMsg(2288) & vbCrLf & ex.Message, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Try
                        mBitmapIn.UnlockBits()
                        mBitmapOut.UnlockBits()
                    Catch
                    End Try
                    bmpOut.Dispose()
                    ProgBar.Visible = False
                    ProgBar.Value = 0
                    RiattivaControlli()
                    Cursor.Current = Cursors.Default
                    Return False
                End Try
            Next
        Next

        Try
            mBitmapIn.UnlockBits()
            mBitmapOut.UnlockBits()
        Catch ex As Exception
            MessageBox.Show(MsgLoader.GetMsg(2288) & vbCrLf & ex.Message, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            bmpOut.Dispose()
            RiattivaControlli()
            Cursor.Current = Cursors.Default
            Return False
        End Try
        ' The input bitmap is disposed before the reference is replaced. Because bmp is ByRef, the
        ' caller's imgR.Bmp receives the new clone.
        bmp.Dispose()

        bmp = bmpOut.Clone

        ' The new origin is the lower-left corner of the bounding box, matching the y flip used
        ' for the rows. The scale factors are map units per output pixel.
        imgR.Origine.x = MinX
        imgR.Origine.y = MinY
        imgR.FattScalaX = 1 / ColXX
        imgR.FattScalaY = 1 / ColYY

        mBitmapIn.Dispose()
        mBitmapOut.Dispose()
        bmpOut.Dispose()
        ProgBar.Visible = False
        'metto a false le risorse della pianta e le riporto a true,
        'se le ho lasciate sull'interfaccia originale
        RiattivaControlli()
        Cursor.Current = Cursors.Default
        Return True

    End Function

    ''' <summary>
    ''' This does the same work as GeorefAffineRasterFast through GetPixel and FillRectangle, so it
    ''' accepts any pixel format. It walks columns in the outer loop, so progress is reported per
    ''' column.
    ''' </summary>
    Private Function GeorefAffineRasterSlow(ByRef bmp As Bitmap) As Boolean
        Dim doc As CubeDoc.CubeDocument = getActiveDocument()
        doc.GetLayers()
        Dim entR As CubeDoc.CubeEntRaster = doc.GetEntRaster()
        Dim Base As Int32
        Dim Altezza As Int32
        Dim cooAux As co2d
        Dim pAbs(4) As co2d
        Dim MassX As Double
        Dim MinX As Double
        Dim MassY As Double
        Dim MinY As Double
        Dim i As Int32
        Dim j As Int32
        Dim xnew As Single
        Dim ynew As Single

        Dim Campi As New SolidBrush(Color.White)
        Dim imgR As RasterImage

        Cursor.Current = Cursors.WaitCursor
        ProgBar.Visible = True
        ProgBar.Value = 0

        imgR = entR.EntRasterByIndex(idImg)
        'vertice A:
        'trova punti inferiore sinistro, superiore destro
        pAbs(1).x = imgR.Origine.x
        pAbs(1).y = imgR.Origine.y
        'cerca le nuove coordinate assolute del vertice A
        formuleaffine(pAbs(1).x, pAbs(1).y)
        'vertice B:
        pAbs(2).x = imgR.Origine.x
        pAbs(2).y = imgR.Origine.y + bmp.Height
        'cerca le nuove coordinate assolute del vertice B
        formuleaffine(pAbs(2).x, pAbs(2).y)
        'vertice C:
        pAbs(3).x = imgR.Origine.x + bmp.Width
        pAbs(3).y = imgR.Origine.y + bmp.Height
        'cerca le nuove coordinate assolute del vertice C
        formuleaffine(pAbs(3).x, pAbs(3).y)
        'vertice D:
        pAbs(4).x = imgR.Origine.x + bmp.Width
        pAbs(4).y = imgR.Origine.y
        'cerca le nuove coordinate assolute del vertice D
        formuleaffine(pAbs(4).x, pAbs(4).y)
        'trova il punto estremo destro e il punto estremo sinistro
        'rispetto all'asse delle ascisse
        MassX = pAbs(1).x
        MinX = pAbs(1).x
        'trova il punto estremo superiore e quello estremo inferiore
        'rispetto all'asse delle ordinate
        MassY = pAbs(1).y
        MinY = pAbs(1).y
        For i = 2 To 4
            'trova l'estremo del punto dell'angolo superiore destro rispetto alle x
            If pAbs(i).x > MassX Then
                MassX = pAbs(i).x
            End If
            'trova l'estremo del punto dell'angolo inferiore sinistro rispetto alle x
            If pAbs(i).x < MinX Then
                MinX = pAbs(i).x
            End If
            'trova l'estremo del punto dell'angolo superiore destro rispetto alle y
            If pAbs(i).y > MassY Then
                MassY = pAbs(i).y
            End If
            'trova l'estremo del punto dell'angolo inferiore sinistro rispetto alle y
            If pAbs(i).y < MinY Then
                MinY = pAbs(i).y
            End If
        Next i
        'trova l'orientamento del raster georefernziato
        'dalla coppia di angoli di avanzamento dei lati
        Dim BetaXY As Double
        If vtna(6) <> 0.0# Then
            BetaXY = Atan2(-vtna(5), vtna(6))
        Else
            BetaXY = PI / 2
        End If
        Dim BetaX As Double
        If (vtna(2) ^ 2 + vtna(3) ^ 2) <> 0.0# Then
            BetaX = Atan2(vtna(3), vtna(2)) - BetaXY
        Else
            BetaX = 0.0#
        End If
        Dim ColXX As Double
        Dim ColYY As Double
        ColXX = 1.0# / Sqrt(vtna(2) ^ 2 + vtna(3) ^ 2) * Cos(BetaX)
        ColYY = 1.0# / Sqrt(vtna(5) ^ 2 + vtna(6) ^ 2)
        'prende il valore assoluto
        If ColXX < 0.0# Then ColXX *= -1

        'trova l'altezza e la base del raster georef. in pixel
        Base = CInt((MassX - MinX) * ColXX) + 1
        Altezza = CInt((MassY - MinY) * ColYY) + 1
        'se il raster è in linea rispetto all'asse delle ascisse
        'esce con un messaggio di errore
        If Altezza = 1 Or Base = 1 Then
            MessageBox.Show(MsgLoader.GetMsg(2287), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Cursor.Current = Cursors.Default
            Campi.Dispose()
            Return False
        End If

        DisattivaControlli()
        Interrompi = False

        Dim bmpout As Bitmap = New Bitmap(Base, Altezza)
        Dim gbmpout As Graphics = Graphics.FromImage(bmpout)
        ' The canvas is cleared to the plan's background colour, so pixels no source pixel reaches
        ' blend with the drawing.
        gbmpout.Clear(rito.PicCADPianta.BackColor)

        'cicla le colonne
        Dim altbmp As Int32 = bmp.Height - 1
        Dim bsbmp As Int32 = bmp.Width - 1
        For i = 0 To bsbmp
            If CInt((i / bsbmp) * 100) > ProgBar.Value Then
                ProgBar.Value = CInt((i / bsbmp) * 100)
                Application.DoEvents()
                If Interrompi = True Then
                    Select Case MessageBox.Show(MsgLoader.GetMsg(2289), MsgLoader.GetMsg(2290), MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                        Case Windows.Forms.DialogResult.Yes
                            Interrompi = False
                            ProgBar.Visible = False
                            ProgBar.Value = 0
                            bmpout.Dispose()
                            gbmpout.Dispose()
                            Campi.Dispose()
                            'metto a false le risorse della pianta e le riporto a true,
                            'se le ho lasciate sull'interfaccia originale
                            RiattivaControlli()
                            Cursor.Current = Cursors.Default
                            Return False
                        Case Windows.Forms.DialogResult.No
                            Interrompi = False
                    End Select
                End If
            End If
            'cicla le righe
            For j = 0 To altbmp
                Campi.Color = bmp.GetPixel(i, j)
                'rimette a posto il punto rispetto al vertice in basso a sinistra
                'dell'immagine
                cooAux.x = imgR.Origine.x + i
                cooAux.y = imgR.Origine.y + altbmp + 1 - j
                'trova le formule affine per trovare il punto nelle nuove coordinate
                'riproietta il punto nelle coordinate georeferenziate
                formuleaffine(cooAux.x, cooAux.y)
                'modifica le coordinate in pixel nell'intervallo positivo
                xnew = (cooAux.x - MinX) * ColXX
                ynew = (MassY - cooAux.y) * ColYY
                ' Each source pixel is drawn as a 2x2 block. This fills gaps that forward mapping
                ' leaves when the output is a little larger than the source.
                gbmpout.FillRectangle(Campi, xnew, ynew, 2, 2)
            Next
        Next

        bmp.Dispose()
        bmp = bmpout.Clone
        imgR.Origine.x = MinX
        imgR.Origine.y = MinY
        imgR.FattScalaX = 1 / ColXX
        imgR.FattScalaY = 1 / ColYY

        bmpout.Dispose()
        gbmpout.Dispose()
        Campi.Dispose()
        ProgBar.Visible = False
        'metto a false le risorse della pianta e le riporto a true,
        'se le ho lasciate sull'interfaccia originale
        RiattivaControlli()
        Cursor.Current = Cursors.Default

        Return True

    End Function

    Private Sub BtnRisolviGeoBaric_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnRisolviGeoBaric.Click
        'chiama la funziona CalcoloCoefBaric che gli chiede le tre coppie di punti
        'e che caclola i relativi fattori.
        CalcoloCoefBaric()
    End Sub

End Class

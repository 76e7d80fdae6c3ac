' Fits a third-order polynomial transformation between two sets of control points and uses it to
' re-project a raster image. CalcoloCoefPoli3G builds a weighted least-squares system from the
' point pairs and solves it into the shared vtnpol3g array. It also writes a report file, fills
' the residual and coefficient lists, and sets Risolta(11) on success. FormulePolin3G evaluates
' that polynomial in place on one coordinate pair. Both raster routines call it on the image
' corners and then on every source pixel, replacing the caller's bitmap and updating the raster
' entry's origin and scale. Because the raster routines read vtnpol3g, the fit has to fill it
' before they run.
Imports System.Text

Imports CubeDoc.Types
Imports CubeDoc
Imports ArchPunti


Partial Public Class frm_trasf_coord
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fits 20 coefficients by least squares through the normal equations (A^T A)x = A^T b, writes
    ''' the report and fills both lists. Any early exit leaves the list boxes as they were, and
    ''' Risolta(11) too unless the solve fails.
    ''' </summary>
    Private Sub CalcoloCoefPoli3G()

        ' CoordAr holds the points the polynomial is evaluated at, and CoordLav holds the
        ' positions it must reproduce. FactCoeff carries one weight per point. All three are used
        ' from index 1 only; index 0 is never read by any loop here.
        Dim CoordAr() As co3d, CoordLav() As co3d
        Dim FactCoeff() As Single
        Dim ic, nr As Int16
        Dim matrice1(,) As Double
        Dim MatriceTrasp(,) As Double
        Dim matrice2(,) As Double
        Dim MioCalcMatr As New CalcMatrix
        Dim Sx, Sy As Double
        Dim sQ, SQMedia As Double

        ReDim CoordAr(CoordRel.GetUpperBound(0))
        ReDim CoordLav(CoordRel.GetUpperBound(0))
        ReDim FactCoeff(CoordRel.GetUpperBound(0))

        MemorizzaPuntiCalcolo(CoordAr, CoordLav, FactCoeff)

        ' nr is read from CoordAr after MemorizzaPuntiCalcolo has filled it, and every loop runs 1
        ' To nr, so nr is the count of point pairs in the fit.
        nr = CShort(CoordAr.GetUpperBound(0))

        ' Each point yields two equations, so ten points is the minimum for 20 unknowns. With
        ' exactly ten the system is square and the residuals come out near zero.
        If nr < 10 Then
            MessageBox.Show(MsgLoader.GetMsg(2316), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        '[N°eq, 20]
        ReDim matrice1(nr * 2, 20)
        ReDim matrice2((nr * 2), 1)

        'Calcolo Fattori
        If OpPondBaric.Checked = False Then
            ' Without the weighting option every point weighs 1; otherwise the weights supplied by
            ' MemorizzaPuntiCalcolo are kept.
            For ic = 1 To nr
                FactCoeff(ic) = 1
            Next
        End If
        ' Row ic*2-1 is the X equation of point ic in columns 1-10, and row ic*2 is its Y equation
        ' in columns 11-20. Because the two halves never share a column, X and Y are fitted
        ' independently inside one system. The term order is 1, x, y, x², y², x³, y³, x²y, xy²,
        ' xy, matching FormulePolin3G. Row 0 and column 0 stay zero.
        For ic = 1 To nr
            matrice1(ic * 2 - 1, 1) = FactCoeff(ic)
            matrice1(ic * 2 - 1, 2) = CoordAr(ic).x * FactCoeff(ic)
            matrice1(ic * 2 - 1, 3) = CoordAr(ic).y * FactCoeff(ic)
            matrice1(ic * 2 - 1, 4) = CoordAr(ic).x ^ 2 * FactCoeff(ic)
            matrice1(ic * 2 - 1, 5) = CoordAr(ic).y ^ 2 * FactCoeff(ic)
            matrice1(ic * 2 - 1, 6) = CoordAr(ic).x ^ 3 * FactCoeff(ic)
            matrice1(ic * 2 - 1, 7) = CoordAr(ic).y ^ 3 * FactCoeff(ic)
            matrice1(ic * 2 - 1, 8) = CoordAr(ic).x ^ 2 * CoordAr(ic).y * FactCoeff(ic)
            matrice1(ic * 2 - 1, 9) = CoordAr(ic).x * CoordAr(ic).y ^ 2 * FactCoeff(ic)
            matrice1(ic * 2 - 1, 10) = CoordAr(ic).x * CoordAr(ic).y * FactCoeff(ic)

            matrice1(ic * 2, 11) = FactCoeff(ic)
            matrice1(ic * 2, 12) = CoordAr(ic).x * FactCoeff(ic)
            matrice1(ic * 2, 13) = CoordAr(ic).y * FactCoeff(ic)
            matrice1(ic * 2, 14) = CoordAr(ic).x ^ 2 * FactCoeff(ic)
            matrice1(ic * 2, 15) = CoordAr(ic).y ^ 2 * FactCoeff(ic)
            matrice1(ic * 2, 16) = CoordAr(ic).x ^ 3 * FactCoeff(ic)
            matrice1(ic * 2, 17) = CoordAr(ic).y ^ 3 * FactCoeff(ic)
            matrice1(ic * 2, 18) = CoordAr(ic).x ^ 2 * CoordAr(ic).y * FactCoeff(ic)
            matrice1(ic * 2, 19) = CoordAr(ic).x * CoordAr(ic).y ^ 2 * FactCoeff(ic)
            matrice1(ic * 2, 20) = CoordAr(ic).x * CoordAr(ic).y * FactCoeff(ic)
        Next

        'Matrice B
        For ic = 1 To nr
            ' Both sides of each equation are multiplied by the same weight, so a weight w scales
            ' that point's squared residual by w² in the least-squares sum.
            matrice2(ic * 2 - 1, 1) = CoordLav(ic).x * FactCoeff(ic)
            matrice2(ic * 2, 1) = CoordLav(ic).y * FactCoeff(ic)
        Next

        ' The report file is overwritten on every run, using the system default encoding.
        Dim WStream As New System.IO.StreamWriter(ThpTempDir & "\georefpoli.rep", False, Encoding.Default)

        FormattedText(WStream, MsgLoader.GetMsg(2314), "Arial", 16, "&HFF0000FF", "&HFFFFFFFF", 1, 0, 0, 2)
        FormattedText(WStream, MsgLoader.GetMsg(2317), "Courier New", 10, "&HFF0000FF", "&HFFFFFFFF", 1, 0, 0, 2)
        EmpityRow(WStream, 14)

        FormattedText(WStream, MsgLoader.GetMsg(2299) & " " & Format(Now, "dd/MM/yyyy"), "Courier New", 10, "&HFF000000", "&HFFFFFFFF", 0, 0, 0, 1)
        FormattedText(WStream, MsgLoader.GetMsg(2300) & " " & Format(Now, "HH:mm:ss"), "Courier New", 10, "&HFF000000", "&HFFFFFFFF", 0, 0, 0, 1)
        EmpityRow(WStream, 10)

        FormattedText(WStream, MsgLoader.GetMsg(2301), "Courier New", 12, "&HFF0000FF", "&HFFFFFFFF", 1, 0, 0, 1)
        FormattedText(WStream, MsgLoader.GetMsg(2302), "Courier New", 10, "&HFF0000FF", "&HFFFFFFFF", 1, 0, 0, 1)

        For ic = 1 To nr
            ' Input points are printed with dec_coord decimals, numbered from 1.
            FormattedText(WStream, vbTab & ic.ToString.Trim & ")" & vbTab & MyOutFormat(CoordAr(ic).x, dec_coord, 0) & vbTab & MyOutFormat(CoordAr(ic).y, dec_coord, 0), "Courier New", 10, "&HFF000000", "&HFFFFFFFF", 1, 0, 0, 1)
        Next
        EmpityRow(WStream, 10)
        FormattedText(WStream, MsgLoader.GetMsg(2303), "Courier New", 10, "&HFF0000FF", "&HFFFFFFFF", 1, 0, 0, 1)

        For ic = 1 To nr
            FormattedText(WStream, vbTab & ic.ToString.Trim & ")" & vbTab & MyOutFormat(CoordLav(ic).x, dec_coord, 0) & vbTab & MyOutFormat(CoordLav(ic).y, dec_coord, 0), "Courier New", 10, "&HFF000000", "&HFFFFFFFF", 1, 0, 0, 1)
        Next
        EmpityRow(WStream, 10)

        ReDim MatriceTrasp((nr * 2), 20)
        ' Trasposta gives A^T. Multiplying it into A and b forms the normal matrix and right-hand
        ' vector, which replace matrice1 and matrice2.
        MatriceTrasp = MioCalcMatr.Trasposta(matrice1)
        matrice1 = MioCalcMatr.MMol(MatriceTrasp, matrice1)
        matrice2 = MioCalcMatr.MMol(MatriceTrasp, matrice2)

        ' When Annulla is set after the products, it is cleared and the run stops. vtnpol3g,
        ' Risolta(11) and both lists stay as they were, and the report is left unfinished.
        If Annulla = True Then
            Annulla = False
            MioCalcMatr = Nothing

            WStream.Dispose()

            Exit Sub
        End If

        Risolta(11) = False
        ' vtnpol3g is reallocated and loaded from rows 1-20 of A^T b. After a successful LinEqu
        ' the same array is read as the coefficients a1-a20.
        ReDim vtnpol3g(20)
        For ic = 1 To 20
            vtnpol3g(ic) = matrice2(ic, 1)
        Next


        ' vtnpol3g already holds A^T b here, so a failed solve leaves Risolta(11) False.
        If MioCalcMatr.LinEqu(matrice1, vtnpol3g) = False Then
            ' On failure the report stream is disposed with only the point listing written, and
            ' vtnpol3g no longer holds the previous coefficients.
            MessageBox.Show(MsgLoader.GetMsg(2304), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            MioCalcMatr = Nothing

            WStream.Dispose()

            Exit Sub
        End If


        FormattedText(WStream, MsgLoader.GetMsg(2305), "Courier New", 12, "&HFF0000FF", "&HFFFFFFFF", 1, 0, 0, 1)

        For ic = 1 To 20
            FormattedText(WStream, vbTab & "a" & ic.ToString.Trim & " = " & MyOutFormat(vtnpol3g(ic), "0.0000000", 0), "Courier New", 10, "&HFF000000", "&HFFFFFFFF", 1, 0, 0, 1)
        Next
        EmpityRow(WStream, 10)

        'Calcolo residui
        MioCalcMatr = Nothing
        ListScartiPoli.Items.Clear()
        ListCoefPoli.Items.Clear()

        FormattedText(WStream, MsgLoader.GetMsg(2311), "Courier New", 12, "&HFF0000FF", "&HFFFFFFFF", 1, 0, 0, 1)

        SQMedia = 0
        ' Each control point is pushed through the fitted polynomial and compared with its target,
        ' and sQ is the plain planar distance, without the weight. Example: a fitted (100.3,
        ' 200.4) against a target (100, 200) gives sqrt(0.09 + 0.16) = 0.5.
        For ic = 1 To nr
            Sx = CoordAr(ic).x
            Sy = CoordAr(ic).y
            FormulePolin3G(Sx, Sy)

            sQ = Math.Sqrt((CoordLav(ic).x - Sx) ^ 2 + (CoordLav(ic).y - Sy) ^ 2)
            ListScartiPoli.Items.Add(ic.ToString.Trim & "  =>  " & MyOutFormat(sQ, "0.00000000", 0))

            FormattedText(WStream, vbTab & "s" & ic.ToString.Trim & " = " & MyOutFormat(sQ, "0.000000000", 0), "Courier New", 10, "&HFF000000", "&HFFFFFFFF", 1, 0, 0, 1)

            SQMedia += sQ
        Next
        EmpityRow(WStream, 10)

        ' The figure printed is the arithmetic mean of the nr distances, not a root mean square.
        FormattedText(WStream, vbTab & MsgLoader.GetMsg(2312) & " " & MyOutFormat(SQMedia / nr, "0.000000000", 0), "Courier New", 10, "&HFF000000", "&HFFFFFFFF", 1, 0, 0, 1)
        EmpityRow(WStream, 10)

        'Visualizza nella ListBox i COEFFICIENTI ******************************

        For ic = 1 To 20
            ListCoefPoli.Items.Add("a" & ic.ToString.Trim & " = " & MyOutFormat(vtnpol3g(ic), "0.000000", 0))
        Next

        FormattedText(WStream, "==============================", "Courier New", 12, "&HFF0000FF", "&HFFFFFFFF", 1, 0, 0, 1)

        WStream.Close()
        WStream.Dispose()

        ' Risolta(11) becomes True only after the report is closed and both lists are filled.
        Risolta(11) = True

        ' Selecting the first residual raises the list's selection change for the caller's
        ' display.
        If ListScartiPoli.Items.Count > 0 Then ListScartiPoli.SelectedIndex = 0

    End Sub


    ''' <summary>
    ''' Evaluates the two cubic polynomials stored in vtnpol3g at (PtoX, PtoY) and overwrites both
    ''' arguments with the result. With a2 = a13 = 1 and every other coefficient 0, the point comes
    ''' back unchanged.
    ''' </summary>
    Private Sub FormulePolin3G(ByRef PtoX As Double, ByRef PtoY As Double)

        Dim Xcorr As Double
        Dim Ycorr As Double

        Xcorr = vtnpol3g(1) + vtnpol3g(2) * PtoX + vtnpol3g(3) * PtoY + _
                vtnpol3g(4) * PtoX * PtoX + vtnpol3g(5) * PtoY * PtoY + _
                vtnpol3g(6) * PtoX * PtoX * PtoX + vtnpol3g(7) * PtoY * PtoY * PtoY + _
                vtnpol3g(8) * PtoX * PtoX * PtoY + vtnpol3g(9) * PtoY * PtoY * PtoX + vtnpol3g(10) * PtoX * PtoY

        Ycorr = vtnpol3g(11) + vtnpol3g(12) * PtoX + vtnpol3g(13) * PtoY + _
                vtnpol3g(14) * PtoX * PtoX + vtnpol3g(15) * PtoY * PtoY + _
                vtnpol3g(16) * PtoX * PtoX * PtoX + vtnpol3g(17) * PtoY * PtoY * PtoY + _
                vtnpol3g(18) * PtoX * PtoX * PtoY + vtnpol3g(19) * PtoY * PtoY * PtoX + vtnpol3g(20) * PtoX * PtoY

        ' Both results are computed into locals before either argument is written, so Ycorr still
        ' uses the original PtoX.
        PtoX = Xcorr
        PtoY = Ycorr

    End Sub


    ''' <summary>
    ''' Re-projects bmp through the fitted polynomial, writing pixels directly through FastPixel,
    ''' and returns False on cancellation or error. Only on success does it replace bmp and move the
    ''' raster entry.
    ''' </summary>
    Private Function GeorefPolinom3gRasterFast(ByRef bmp As Bitmap) As Boolean

        Dim cDOC As CubeDocument = getActiveDocument()

        cDOC.GetLayers()
        Dim cEntRaster As CubeEntRaster = cDOC.GetEntRaster

        Dim imageW As Int32 = Nothing, imageH As Int32 = Nothing

        Dim pf(4) As co2d

        Cursor.Current = Cursors.WaitCursor

        ProgBar.Value = 0
        ProgBar.Visible = True

        Dim ry, rx As Int32

        Dim p As co2d
        Dim coeffCorrez As Single
        Dim xDestRed As Single, yDestRed As Single

        ' Works on the raster entry at index idImg; its Origine and scale factors are changed only
        ' at the end of a successful run.
        With cEntRaster.EntRasterByIndex(idImg)

            ' The four image corners, taken from Origine at one drawing unit per source pixel, are
            ' transformed to find the output extent. The bounding box of the transformed corners
            ' sets minX, maxX, minY and maxY.
            pf(1).x = .Origine.x
            pf(1).y = .Origine.y
            FormulePolin3G(pf(1).x, pf(1).y)

            pf(2).x = .Origine.x
            pf(2).y = .Origine.y + bmp.Height
            FormulePolin3G(pf(2).x, pf(2).y)

            pf(3).x = .Origine.x + bmp.Width
            pf(3).y = .Origine.y + bmp.Height
            FormulePolin3G(pf(3).x, pf(3).y)

            pf(4).x = .Origine.x + bmp.Width
            pf(4).y = .Origine.y
            FormulePolin3G(pf(4).x, pf(4).y)

            'Definisce array di punti e scala DXF
            Dim maxX As Double = pf(1).x
            Dim minX As Double = pf(1).x
            Dim maxY As Double = pf(1).y
            Dim minY As Double = pf(1).y
            For ry = 2 To 4
                If pf(ry).x > maxX Then maxX = pf(ry).x
                If pf(ry).x < minX Then minX = pf(ry).x
                If pf(ry).y > maxY Then maxY = pf(ry).y
                If pf(ry).y < minY Then minY = pf(ry).y
            Next

            'Definisce dimensioni imageraster di output
            Dim dimDiagImgPix As Double = Math.Sqrt(bmp.Width * bmp.Width + bmp.Height * bmp.Height)
            Dim dimDiagImgCad As Double = Math.Sqrt((maxX - minX) ^ 2 + (maxY - minY) ^ 2)
            ' The scale keeps the output diagonal equal to the source diagonal in pixels. Example:
            ' a 1000x750 bitmap has a diagonal of 1250. If the corners spread to 2500x1875
            ' (diagonal 3125), coeffCorrez is 0.4 and the output is 1000x750.
            coeffCorrez = CSng(dimDiagImgPix / dimDiagImgCad)
            imageW = CInt((maxX - minX) * coeffCorrez)
            imageH = CInt((maxY - minY) * coeffCorrez)

            '****************************************************************************
            'Declare objects for source and destination bitmap.
            Dim PBmp As FastPixel = New FastPixel(bmp)
            ' A new Bitmap starts with all pixels zero, so destination pixels that no source pixel
            ' reaches stay transparent.
            Dim bmpDst As New Bitmap(imageW, imageH)
            Dim PBmpDst As FastPixel = New FastPixel(bmpDst)

            ' If locking fails, only the source unlock is attempted before returning.
            Try
                PBmp.LockBits()
                PBmpDst.LockBits()
            Catch ex As Exception
                MessageBox.Show(MsgLoader.GetMsg(2288) & vbNewLine & ex.Message, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Try
                    PBmp.UnlockBits()
                Catch
                End Try
                bmpDst.Dispose()
                Cursor.Current = Cursors.Default
                Return False
            End Try

            DisattivaControlli()
            Interrompi = False

            ' From here on imageW and imageH are reused as the last source column and row indices,
            ' no longer the output size.
            imageH = PBmp.Height - 1
            imageW = PBmp.Width - 1

            For ry = 0 To imageH

                ' Cancellation is checked only when the integer percentage rises, at most about a
                ' hundred times per run. Application.DoEvents lets the form process input in the
                ' meantime.
                If CInt(ry / imageH * 100) > ProgBar.Value Then
                    ProgBar.Value = CInt(ry / imageH * 100)
                    Application.DoEvents()
                    If Interrompi Then
                        If MessageBox.Show(MsgLoader.GetMsg(2289), MsgLoader.GetMsg(2290), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                            Interrompi = False
                            ProgBar.Visible = False
                            ProgBar.Value = 0
                            RiattivaControlli()

                            Try
                                PBmp.UnlockBits()
                                PBmpDst.UnlockBits()
                            Catch ex As Exception
                                MessageBox.Show(MsgLoader.GetMsg(2291) & vbNewLine & ex.Message, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            End Try
                            PBmpDst.Dispose()
                            bmpDst.Dispose()

                            Cursor.Current = Cursors.Default
                            Return False
                        Else
                            Interrompi = False
                        End If
                    End If
                End If

                For rx = 0 To imageW

                    ' Source row 0 is the top of the image, so it maps to Origine.y + height and
                    ' the last row maps to Origine.y + 1. Drawing y grows upward while bitmap rows
                    ' grow downward.
                    p.x = .Origine.x + rx
                    p.y = .Origine.y + imageH + 1 - ry
                    FormulePolin3G(p.x, p.y)

                    ' The transformed point is shifted to the box origin and scaled to pixels,
                    ' with y measured down from maxY to return to bitmap row order. Example: with
                    ' minX 500 and coeff 0.4, a p.x of 750 gives column 100.
                    xDestRed = CSng((p.x - minX) * coeffCorrez)
                    yDestRed = CSng((maxY - p.y) * coeffCorrez)

                    Try
                        ' Each source pixel is written at its rounded position and one pixel
                        ' down-right, which fills gaps the forward mapping leaves where the output
                        ' is locally stretched. If the first write is out of range, the second is
                        ' skipped too.
                        PBmpDst.SetPixel(CInt(xDestRed + 1.0!), CInt(yDestRed + 1.0!), PBmp.GetPixel(rx, ry))
                        PBmpDst.SetPixel(CInt(xDestRed), CInt(yDestRed), PBmp.GetPixel(rx, ry))

                    Catch ex As IndexOutOfRangeException
                        ' A destination outside the bitmap is skipped; the rest of the row still
                        ' runs.
                        Continue For
                    Catch ex As Exception
                        MessageBox.Show(MsgLoader.GetMsg(2288) & vbNewLine & ex.Message, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        ' Any other error abandons the run and leaves the caller's bitmap untouched.
                        Try
                            PBmp.UnlockBits()
                            PBmpDst.UnlockBits()
                        Catch
                        End Try
                        bmpDst.Dispose()
                        ProgBar.Visible = False
                        ProgBar.Value = 0
                        RiattivaControlli()
                        Cursor.Current = Cursors.Default
                        Return False
                    End Try

                Next

            Next

            Try
                PBmp.UnlockBits()
                PBmpDst.UnlockBits()
            Catch ex As Exception
                MessageBox.Show(MsgLoader.GetMsg(2288) & vbNewLine & ex.Message, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                bmpDst.Dispose()
                RiattivaControlli()
                Cursor.Current = Cursors.Default
                Return False
            End Try

            ' bmp is passed ByRef, so the caller receives the clone; the original bitmap is
            ' disposed first.
            bmp.Dispose()
            bmp = CType(bmpDst.Clone, Bitmap)

            ' One output pixel spans 1/coeffCorrez drawing units (2.5 when coeff is 0.4). Origine
            ' moves to the lower-left corner of the transformed box.
            .FattScalaX = 1 / coeffCorrez
            .FattScalaY = 1 / coeffCorrez

            .Origine.x = minX
            .Origine.y = minY

            PBmp.Dispose()
            PBmpDst.Dispose()
            bmpDst.Dispose()

        End With

        ProgBar.Visible = False
        RiattivaControlli()
        Cursor.Current = Cursors.Default
        Return True

    End Function


    ''' <summary>
    ''' Gives the same re-projection as GeorefPolinom3gRasterFast but paints each source pixel as a
    ''' 2x2 rectangle through Graphics. Neighbouring writes therefore overlap, and positions outside
    ''' the output are clipped by GDI+ instead of raising.
    ''' </summary>
    Private Function GeorefPolinom3gRasterSlow(ByRef bmp As System.Drawing.Bitmap) As Boolean

        Dim cDOC As CubeDocument = getActiveDocument()

        cDOC.GetLayers()
        Dim cEntRaster As CubeEntRaster = cDOC.GetEntRaster

        Dim imageW As Int32 = Nothing, imageH As Int32 = Nothing

        Dim pf(4) As co2d

        Dim sb As System.Drawing.SolidBrush = New System.Drawing.SolidBrush(Color.White)
        Cursor.Current = Cursors.WaitCursor
        ProgBar.Value = 0
        ProgBar.Visible = True

        Dim ry, rx As Int32

        Dim p As co2d
        Dim coeffCorrez As Single
        Dim xDestRed As Single, yDestRed As Single

        With cEntRaster.EntRasterByIndex(idImg)

            pf(1).x = .Origine.x
            pf(1).y = .Origine.y
            FormulePolin3G(pf(1).x, pf(1).y)

            pf(2).x = .Origine.x
            pf(2).y = .Origine.y + bmp.Height
            FormulePolin3G(pf(2).x, pf(2).y)

            pf(3).x = .Origine.x + bmp.Width
            pf(3).y = .Origine.y + bmp.Height
            FormulePolin3G(pf(3).x, pf(3).y)

            pf(4).x = .Origine.x + bmp.Width
            pf(4).y = .Origine.y
            FormulePolin3G(pf(4).x, pf(4).y)

            'Definisce array di punti e scala DXF
            Dim maxX As Double = pf(1).x
            Dim minX As Double = pf(1).x
            Dim maxY As Double = pf(1).y
            Dim minY As Double = pf(1).y
            For ry = 2 To 4
                If pf(ry).x > maxX Then maxX = pf(ry).x
                If pf(ry).x < minX Then minX = pf(ry).x
                If pf(ry).y > maxY Then maxY = pf(ry).y
                If pf(ry).y < minY Then minY = pf(ry).y
            Next

            'Definisce dimensioni imageraster di output
            Dim dimDiagImgPix As Double = Math.Sqrt(bmp.Width * bmp.Width + bmp.Height * bmp.Height)
            Dim dimDiagImgCad As Double = Math.Sqrt((maxX - minX) ^ 2 + (maxY - minY) ^ 2)
            coeffCorrez = CSng(dimDiagImgPix / dimDiagImgCad)
            imageW = CInt((maxX - minX) * coeffCorrez)
            imageH = CInt((maxY - minY) * coeffCorrez)

            DisattivaControlli()
            Interrompi = False

            Dim bmpDst As New Bitmap(imageW, imageH)
            Dim gr_dest As Graphics = Graphics.FromImage(bmpDst)
            ' Areas that no source pixel reaches keep the drawing view's background color rather
            ' than staying transparent.
            gr_dest.Clear(rito.PicCADPianta.BackColor)

            ' As in the fast routine, imageW and imageH now hold the last source column and row
            ' indices.
            imageH = bmp.Height - 1
            imageW = bmp.Width - 1

            ' The outer loop here walks columns (ry is x) and the inner loop walks rows. Progress
            ' and cancellation are therefore checked per column, and GetPixel(ry, rx) reads column
            ' ry, row rx.
            For ry = 0 To imageW

                If CInt(ry / imageW * 100) > ProgBar.Value Then
                    ProgBar.Value = CInt(ry / imageW * 100)
                    Application.DoEvents()
                    If Interrompi Then
                        If MessageBox.Show(MsgLoader.GetMsg(2289), MsgLoader.GetMsg(2290), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                            Interrompi = False
                            ProgBar.Visible = False
                            ProgBar.Value = 0
                            bmpDst.Dispose()
                            gr_dest.Dispose()
                            sb.Dispose()
                            RiattivaControlli()
                            Cursor.Current = Cursors.Default
                            Return False
                        Else
                            Interrompi = False
                        End If
                    End If
                End If

                For rx = 0 To imageH

                    sb.Color = bmp.GetPixel(ry, rx)

                    p.x = .Origine.x + ry
                    ' The same vertical flip is applied: row 0 maps to Origine.y + height.
                    p.y = .Origine.y + imageH + 1 - rx
                    FormulePolin3G(p.x, p.y)

                    xDestRed = CSng((p.x - minX) * coeffCorrez)
                    yDestRed = CSng((maxY - p.y) * coeffCorrez)

                    ' Coordinates are passed as Single, so the rectangle sits at the unrounded
                    ' position.
                    gr_dest.FillRectangle(sb, xDestRed, yDestRed, 2, 2)

                Next

            Next

            ' The result is handed back through the ByRef bmp after the original is disposed, then
            ' Origine and the scale factors are set as in the fast routine.
            bmp.Dispose()
            bmp = CType(bmpDst.Clone, Bitmap)

            .Origine.x = minX
            .Origine.y = minY

            .FattScalaX = 1 / coeffCorrez
            .FattScalaY = 1 / coeffCorrez

            bmpDst.Dispose()
            gr_dest.Dispose()
            sb.Dispose()

        End With

        ProgBar.Visible = False
        RiattivaControlli()
        Cursor.Current = Cursors.Default

        Return True

    End Function

End Class

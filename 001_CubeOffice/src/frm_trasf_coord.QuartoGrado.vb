' Fits a weighted least-squares polynomial mapping from fixed-system control points to
' moving-system coordinates, then uses it to warp the active raster image. CalcoloCoefPoli4G fills
' the form-level coefficient array vtnpol4g, writes a text report and the residual and coefficient
' lists, and sets Risolta(12) only when every step succeeds. FormulePolin4G evaluates the fitted
' mapping in place on one point. Both raster routines reach vtnpol4g only through FormulePolin4G,
' so the coefficients must be computed first. Each raster routine sizes a new bitmap from the
' transformed image corners, scatters every source pixel into it, then swaps it into the caller's
' bitmap and updates the raster's origin and scale.
Imports System.IO

Imports CubeADriver
Imports CubeDoc
Imports CubeDoc.Types

Partial Public Class frm_trasf_coord
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds one weighted observation equation per point and axis, forms the normal equations with
    ''' CalcMatrix, solves for 36 coefficients, and reports the residual of every control point
    ''' under the fitted mapping.
    ''' </summary>
    Private Sub CalcoloCoefPoli4G()
        'calcolo coefficienti polinomiali di 4° grado
        'calcolo coordinate nuovo sistema nel vecchio
        Dim calcMat As New CalcMatrix()
        ' Sized to CoordRel's upper bound and filled by MemorizzaPuntiCalcolo; every loop below
        ' starts at 1, so element 0 is never read.
        Dim CoordFisse() As co3d
        Dim CoordMobili() As co3d
        Dim pesi_raw() As Single

        Dim i, s As Short
        Dim A(,) As Double
        Dim l(,) As Double
        Dim ATA(,) As Double


        ReDim CoordFisse(CoordRel.GetUpperBound(0))
        ReDim CoordMobili(CoordRel.GetUpperBound(0))
        ReDim pesi_raw(CoordRel.GetUpperBound(0))
        MemorizzaPuntiCalcolo(CoordFisse, CoordMobili, pesi_raw)

        s = CoordFisse.GetUpperBound(0)
        ' Each axis has 18 unknowns and each point gives one equation per axis, so at least 18
        ' points (indices 1 to 18) are needed; with an upper bound of 17 the method warns and
        ' stops before touching the report or Risolta(12).
        If s < 18 Then
            MessageBox.Show(MsgLoader.GetMsg(2318), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        ' Rows 1 to 2s hold the equations: row 2i-1 is the x equation of point i and row 2i its y
        ' equation. Columns 1-18 are the x coefficients and 19-36 the y coefficients, and row 0
        ' and column 0 stay zero. Example: s = 20 gives a 41 by 37 array, and point 3 uses rows 5
        ' and 6.
        ReDim A((s * 2), 36)
        ReDim l((s * 2), 1)

        ' When weighting is off every weight becomes 1 and the fit is plain least squares;
        ' otherwise the weights from MemorizzaPuntiCalcolo scale both sides of each equation.
        If Not OpPondBaric.Checked Then
            'non consideriamo la ponderazione baricentrica
            For i = 1 To s
                pesi_raw(i) = 1
            Next
        End If

        For i = 1 To s
            'coefficienti rig.morfismo
            'Ox
            A(i * 2 - 1, 1) = pesi_raw(i)
            ' Column k must multiply the same monomial that FormulePolin4G pairs with vtnpol4g(k);
            ' changing the order here without changing it there breaks the mapping.
            A(i * 2 - 1, 2) = CoordFisse(i).x * pesi_raw(i)
            A(i * 2 - 1, 3) = CoordFisse(i).y * pesi_raw(i)
            A(i * 2 - 1, 4) = CoordFisse(i).x ^ 2 * pesi_raw(i)
            A(i * 2 - 1, 5) = CoordFisse(i).y ^ 2 * pesi_raw(i)
            A(i * 2 - 1, 6) = CoordFisse(i).x ^ 3 * pesi_raw(i)
            A(i * 2 - 1, 7) = CoordFisse(i).y ^ 3 * pesi_raw(i)
            A(i * 2 - 1, 8) = CoordFisse(i).x ^ 4 * pesi_raw(i)
            A(i * 2 - 1, 9) = CoordFisse(i).y ^ 4 * pesi_raw(i)
            A(i * 2 - 1, 10) = (CoordFisse(i).x ^ 3 * CoordFisse(i).y ^ 2) * pesi_raw(i)
            A(i * 2 - 1, 11) = (CoordFisse(i).x ^ 2 * CoordFisse(i).y ^ 3) * pesi_raw(i)
            A(i * 2 - 1, 12) = (CoordFisse(i).x ^ 3 * CoordFisse(i).y) * pesi_raw(i)
            A(i * 2 - 1, 13) = (CoordFisse(i).x * CoordFisse(i).y ^ 3) * pesi_raw(i)
            A(i * 2 - 1, 14) = (CoordFisse(i).x ^ 2 * CoordFisse(i).y) * pesi_raw(i)
            A(i * 2 - 1, 15) = (CoordFisse(i).x * CoordFisse(i).y ^ 2) * pesi_raw(i)
            A(i * 2 - 1, 16) = (CoordFisse(i).x * CoordFisse(i).y) * pesi_raw(i)
            A(i * 2 - 1, 17) = (CoordFisse(i).x ^ 2 * CoordFisse(i).y ^ 2) * pesi_raw(i)
            A(i * 2 - 1, 18) = (CoordFisse(i).x ^ 3 * CoordFisse(i).y ^ 3) * pesi_raw(i)

            'Oy
            A(i * 2, 19) = pesi_raw(i)
            ' A y row fills only columns 19-36 and an x row only columns 1-18, so the two axes are
            ' fitted independently within one system.
            A(i * 2, 20) = CoordFisse(i).x * pesi_raw(i)
            A(i * 2, 21) = CoordFisse(i).y * pesi_raw(i)
            A(i * 2, 22) = CoordFisse(i).x ^ 2 * pesi_raw(i)
            A(i * 2, 23) = CoordFisse(i).y ^ 2 * pesi_raw(i)
            A(i * 2, 24) = CoordFisse(i).x ^ 3 * pesi_raw(i)
            A(i * 2, 25) = CoordFisse(i).y ^ 3 * pesi_raw(i)
            A(i * 2, 26) = CoordFisse(i).x ^ 4 * pesi_raw(i)
            A(i * 2, 27) = CoordFisse(i).y ^ 4 * pesi_raw(i)
            A(i * 2, 28) = (CoordFisse(i).x ^ 3 * CoordFisse(i).y ^ 2) * pesi_raw(i)
            A(i * 2, 29) = (CoordFisse(i).x ^ 2 * CoordFisse(i).y ^ 3) * pesi_raw(i)
            A(i * 2, 30) = (CoordFisse(i).x ^ 3 * CoordFisse(i).y) * pesi_raw(i)
            A(i * 2, 31) = (CoordFisse(i).x * CoordFisse(i).y ^ 3) * pesi_raw(i)
            A(i * 2, 32) = (CoordFisse(i).x ^ 2 * CoordFisse(i).y) * pesi_raw(i)
            A(i * 2, 33) = (CoordFisse(i).x * CoordFisse(i).y ^ 2) * pesi_raw(i)
            A(i * 2, 34) = (CoordFisse(i).x * CoordFisse(i).y) * pesi_raw(i)
            A(i * 2, 35) = (CoordFisse(i).x ^ 2 * CoordFisse(i).y ^ 2) * pesi_raw(i)
            A(i * 2, 36) = (CoordFisse(i).x ^ 3 * CoordFisse(i).y ^ 3) * pesi_raw(i)
        Next


        'vettore dei termini noti
        For i = 1 To s
            'Ox
            l(i * 2 - 1, 1) = CoordMobili(i).x * pesi_raw(i)
            'Oy
            l(i * 2, 1) = CoordMobili(i).y * pesi_raw(i)
        Next

        'dichiariamo lo standard di stampa del report
        Dim file As New StreamWriter(ThpTempDir & "\georefpoli.rep", False, System.Text.Encoding.Default)
        ' The report goes to georefpoli.rep in the temp directory and overwrites any earlier run
        ' (append is False).
        FormattedText(file, MsgLoader.GetMsg(2314), "Arial", 16, "&HFF0000FF", "&HFFFFFFFF", 1, 0, 0, 2)
        FormattedText(file, MsgLoader.GetMsg(2319), "Courier New", 10, "&HFF0000FF", "&HFFFFFFFF", 1, 0, 0, 2)
        EmpityRow(file, 14)
        FormattedText(file, MsgLoader.GetMsg(2299) & " " & Format$(Now, "dd/MM/yyyy"), "Courier New", 10, "&HFF000000", "&HFFFFFFFF", 0, 0, 0, 1)
        FormattedText(file, MsgLoader.GetMsg(2300) & " " & Format$(Now, "HH:mm:ss"), "Courier New", 10, "&HFF000000", "&HFFFFFFFF", 0, 0, 0, 1)
        EmpityRow(file, 10)
        FormattedText(file, MsgLoader.GetMsg(2301), "Courier New", 12, "&HFF0000FF", "&HFFFFFFFF", 1, 0, 0, 1)
        FormattedText(file, MsgLoader.GetMsg(2302), "Courier New", 10, "&HFF0000FF", "&HFFFFFFFF", 1, 0, 0, 1)
        For i = 1 To s
            FormattedText(file, vbTab & i.ToString.Trim & ")" & vbTab & MyOutFormat(CoordFisse(i).x, dec_coord, 0) & vbTab & MyOutFormat(CoordFisse(i).y, dec_coord, 0), "Courier New", 10, "&HFF000000", "&HFFFFFFFF", 1, 0, 0, 1)
        Next
        EmpityRow(file, 10)
        FormattedText(file, MsgLoader.GetMsg(2303), "Courier New", 10, "&HFF0000FF", "&HFFFFFFFF", 1, 0, 0, 1)
        For i = 1 To s
            FormattedText(file, vbTab & i.ToString.Trim & ")" & vbTab & MyOutFormat(CoordMobili(i).x, dec_coord, 0) & vbTab & MyOutFormat(CoordMobili(i).y, dec_coord, 0), "Courier New", 10, "&HFF000000", "&HFFFFFFFF", 1, 0, 0, 1)
        Next
        EmpityRow(file, 10)


        'calcolo determinazione dei coefficienti
        'del rigorfismo con metodo dei minimi quadrati

        ReDim ATA((s * 2), 36)
        'trasposta A
        ATA = calcMat.Trasposta(A)
        'calcolo di AT * A
        A = calcMat.MMol(ATA, A)
        'calcolo di AT * l
        l = calcMat.MMol(ATA, l)

        ' At this point A holds the 36 by 36 normal matrix AᵀA and l holds Aᵀl, while ATA holds
        ' only the transpose. A cancellation resets the flag and closes the report, leaving
        ' Risolta(12) and vtnpol4g as they were.
        If var_global.Annulla Then
            var_global.Annulla = False
            calcMat = Nothing
            file.Dispose()
            Exit Sub
        End If

        ' Cleared before the solve, so the early exits below leave the fit marked unsolved; only
        ' the end of the method sets it back to True.
        Risolta(12) = False
        ReDim vtnpol4g(36)
        'Looppino di tramutazione per il polinomio 4g
        For i = 1 To 36
            ' The right-hand side Aᵀl goes into vtnpol4g, and after LinEqu the code reads the
            ' coefficients back from this same array.
            vtnpol4g(i) = l(i, 1)
        Next

        ' If the solve fails, a warning is shown, the report file is closed without coefficients,
        ' and Risolta(12) stays False.
        If Not calcMat.LinEqu(A, vtnpol4g) Then
            MessageBox.Show(MsgLoader.GetMsg(2304), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            calcMat = Nothing
            file.Dispose()
            Exit Sub
        End If

        ' Scrittura Report ...
        FormattedText(file, MsgLoader.GetMsg(2305), "Courier New", 12, "&HFF0000FF", "&HFFFFFFFF", 1, 0, 0, 1)
        For i = 1 To 36
            FormattedText(file, vbTab & "a" & i.ToString.Trim & " = " & MyOutFormat(vtnpol4g(i), "0.0000000", 0), "Courier New", 10, "&HFF000000", "&HFFFFFFFF", 1, 0, 0, 1)
        Next
        EmpityRow(file, 10)

        calcMat = Nothing


        'distruzione degli elementi di calcolo
        ListScartiPoli.Items.Clear()
        ListCoefPoli.Items.Clear()

        Dim NewX As Double
        Dim NewY As Double
        Dim dist As Double
        Dim tot_dist As Double

        FormattedText(file, MsgLoader.GetMsg(2311), "Courier New", 12, "&HFF0000FF", "&HFFFFFFFF", 1, 0, 0, 1)
        tot_dist = 0
        ' The fitted mapping is applied to each fixed point and compared with its measured moving
        ' point. The Euclidean gap is its residual: measured (10, 5) against fitted (13, 9) gives
        ' 5.
        For i = 1 To s
            NewX = CoordFisse(i).x
            NewY = CoordFisse(i).y
            FormulePolin4G(NewX, NewY)
            dist = Math.Sqrt(((CoordMobili(i).x - NewX) ^ 2) + ((CoordMobili(i).y - NewY) ^ 2))
            ListScartiPoli.Items.Add(i.ToString.Trim & "  =>  " & MyOutFormat(dist, "0.00000000", 0))
            FormattedText(file, vbTab & "s" & i.ToString.Trim & " = " & MyOutFormat(dist, "0.000000000", 0), "Courier New", 10, "&HFF000000", "&HFFFFFFFF", 1, 0, 0, 1)
            tot_dist = tot_dist + dist
        Next

        EmpityRow(file, 10)
        ' The mean residual divides by s, which is at least 18 here, so the division is never by
        ' zero.
        FormattedText(file, vbTab & MsgLoader.GetMsg(2312) & " " & MyOutFormat(tot_dist / s, "0.000000000", 0), "Courier New", 10, "&HFF000000", "&HFFFFFFFF", 1, 0, 0, 1)
        EmpityRow(file, 10)

        For i = 1 To 36
            ' The list shows coefficients with 6 decimals, and the report above uses 7.
            ListCoefPoli.Items.Add("a" & i.ToString.Trim & " = " & MyOutFormat(vtnpol4g(i), "0.000000", 0))
        Next

        'chiudiamo lo stream del file di report ...
        FormattedText(file, "==============================", "Courier New", 12, "&HFF0000FF", "&HFFFFFFFF", 1, 0, 0, 1)
        file.Close()
        file.Dispose()
        ' Only a run that reaches this line marks the polynomial fit as solved.
        Risolta(12) = True

        If ListScartiPoli.Items.Count > 0 Then ListScartiPoli.SelectedIndex = 0
    End Sub
    ''' <summary>
    ''' Both polynomials are evaluated from the incoming x and y. The results go into temporaries so
    ''' the y polynomial never sees the new x, and then both ByRef arguments are overwritten.
    ''' Example: with vtnpol4g(1)=5, (2)=1, (21)=1 and all others 0, the point (3, 4) becomes (8,
    ''' 4).
    ''' </summary>
    Private Sub FormulePolin4G(ByRef PtoX As Double, ByRef ptoY As Double)
        Dim Ptox4gFit As Double
        Dim Ptoy4gFit As Double

        'Utilizzo dei coefficienti per il calcolo del polinomio 4° grado !!!
        Ptox4gFit = vtnpol4g(1) + vtnpol4g(2) * PtoX + vtnpol4g(3) * ptoY + vtnpol4g(4) * PtoX * PtoX + vtnpol4g(5) * ptoY * ptoY + vtnpol4g(6) * PtoX * PtoX * PtoX + vtnpol4g(7) * ptoY * ptoY * ptoY + vtnpol4g(8) * PtoX * PtoX * PtoX * PtoX + vtnpol4g(9) * ptoY * ptoY * ptoY * ptoY + vtnpol4g(10) * PtoX * PtoX * PtoX * ptoY * ptoY + vtnpol4g(11) * PtoX * PtoX * ptoY * ptoY * ptoY + vtnpol4g(12) * PtoX * PtoX * PtoX * ptoY + vtnpol4g(13) * PtoX * ptoY * ptoY * ptoY + vtnpol4g(14) * PtoX * PtoX * ptoY + vtnpol4g(15) * PtoX * ptoY * ptoY + vtnpol4g(16) * PtoX * ptoY + vtnpol4g(17) * PtoX * PtoX * ptoY * ptoY + vtnpol4g(18) * PtoX * PtoX * PtoX * ptoY * ptoY * ptoY

        'Utilizzo dei coefficienti per il calcolo del polinomio 4° grado !!!
        Ptoy4gFit = vtnpol4g(19) + vtnpol4g(20) * PtoX + vtnpol4g(21) * ptoY + vtnpol4g(22) * PtoX * PtoX + vtnpol4g(23) * ptoY * ptoY + vtnpol4g(24) * PtoX * PtoX * PtoX + vtnpol4g(25) * ptoY * ptoY * ptoY + vtnpol4g(26) * PtoX * PtoX * PtoX * PtoX + vtnpol4g(27) * ptoY * ptoY * ptoY * ptoY + vtnpol4g(28) * PtoX * PtoX * PtoX * ptoY * ptoY + vtnpol4g(29) * PtoX * PtoX * ptoY * ptoY * ptoY + vtnpol4g(30) * PtoX * PtoX * PtoX * ptoY + vtnpol4g(31) * PtoX * ptoY * ptoY * ptoY + vtnpol4g(32) * PtoX * PtoX * ptoY + vtnpol4g(33) * PtoX * ptoY * ptoY + vtnpol4g(34) * PtoX * ptoY + vtnpol4g(35) * PtoX * PtoX * ptoY * ptoY + vtnpol4g(36) * PtoX * PtoX * PtoX * ptoY * ptoY * ptoY

        PtoX = Ptox4gFit
        ptoY = Ptoy4gFit
    End Sub

    ''' <summary>
    ''' Warps the raster at idImg through the fitted polynomial using locked-bits pixel access and
    ''' returns True with bmp replaced. It returns False, leaving bmp and the raster unchanged, on a
    ''' lock failure, a user abort, or a pixel-write error.
    ''' </summary>
    Private Function GeorefPolinom4gRasterFast(ByRef bmp As Bitmap) As Boolean
        'funzione per cambiamento del sistema di riferimento di vari raster relativi ad una carta ...
        'Adattamento Polinomiale !!!

        'initializzazioni indispensabili
        Dim doc As CubeDocument
        doc = getActiveDocument()
        doc.GetLayers()
        Dim entrasters As CubeEntRaster
        entrasters = doc.GetEntRaster()

        Dim raster1 As RasterImage

        Dim x1 As Single
        Dim y1 As Single

        Dim dimXrast As Integer
        Dim dimYrast As Integer

        Dim MaxX As Double
        Dim MinX As Double
        Dim MaxY As Double
        Dim MinY As Double


        Dim k As Integer
        Dim h As Integer

        Cursor.Current = Cursors.WaitCursor
        ProgBar.Visible = True

        Dim dist As Double
        Dim FATT As Single

        Dim a(4) As co2d


        ' The bitmap's width and height are added to the raster origin directly, so the corners
        ' are taken at one map unit per source pixel.
        raster1 = entrasters.EntRasterByIndex(idImg)

        a(1).x = raster1.Origine.x
        a(1).y = raster1.Origine.y
        ' Only the four corners are transformed to build the bounding box. Interior pixels of a
        ' nonlinear warp can still land outside it, and those pixels are caught by the
        ' IndexOutOfRange handler below.
        FormulePolin4G(a(1).x, a(1).y)

        a(2).x = raster1.Origine.x
        a(2).y = raster1.Origine.y + bmp.Height
        FormulePolin4G(a(2).x, a(2).y)

        a(3).x = raster1.Origine.x + bmp.Width
        a(3).y = raster1.Origine.y + bmp.Height
        FormulePolin4G(a(3).x, a(3).y)

        a(4).x = raster1.Origine.x + bmp.Width
        a(4).y = raster1.Origine.y
        FormulePolin4G(a(4).x, a(4).y)

        'max x della bbox
        MaxX = a(1).x : MinX = a(1).x : MaxY = a(1).y : MinY = a(1).y

        For k = 2 To 4
            If a(k).x > MaxX Then MaxX = a(k).x
            If a(k).x < MinX Then MinX = a(k).x
            If a(k).y > MaxY Then MaxY = a(k).y
            If a(k).y < MinY Then MinY = a(k).y
        Next

        Dim diagonale As Double = Math.Sqrt((bmp.Width * bmp.Width) + (bmp.Height * bmp.Height))
        dist = Math.Sqrt(((MaxX - MinX) ^ 2) + ((MaxY - MinY) ^ 2))

        ' FATT scales map units to new pixels so that the output diagonal matches the source
        ' diagonal. Example: a 300 by 400 source has a diagonal of 500, and a 600 by 800 box has a
        ' diagonal of 1000, so FATT = 0.5 and the new bitmap is 300 by 400.
        FATT = CSng(diagonale / dist)

        ' Here dimYrast holds the new width and dimXrast the new height; both are reused below as
        ' the source's last column and last row indices.
        dimYrast = (MaxX - MinX) * FATT 'pixel
        dimXrast = (MaxY - MinY) * FATT 'pixel


        'dichiarazione FastPixel images
        Dim Pvecchio As New FastPixel(bmp)
        Dim NuovoBmp As New System.Drawing.Bitmap(dimYrast, dimXrast)
        Dim PNuovo As New FastPixel(NuovoBmp)

        ' The locks are taken before the controls are disabled, so a lock failure returns without
        ' needing RiattivaControlli.
        Try
            'blocco di readLock e writeLock
            Pvecchio.LockBits()
            PNuovo.LockBits()
        Catch ExLock As Exception
            MessageBox.Show(MsgLoader.GetMsg(2288) & vbCrLf & ExLock.Message, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Try
                Pvecchio.UnlockBits()
            Catch
            End Try
            NuovoBmp.Dispose()
            Cursor.Current = Cursors.Default
            Return False
        End Try

        ' Interrompi is read only after Application.DoEvents, so anything that sets it while
        ' events are pumped can stop the loop.
        DisattivaControlli()
        Interrompi = False

        Dim ptAtrasf As co2d

        'preparazione
        dimXrast = Pvecchio.Height - 1 : dimYrast = Pvecchio.Width - 1

        'Prelevo la riga
        For k = 0 To dimXrast
            ' The progress bar and event pumping run only when the whole percentage rises, which
            ' gives about 100 pauses per image whatever its size.
            If CInt((k / dimXrast) * 100) > ProgBar.Value Then
                ProgBar.Value = (k / dimXrast) * 100
                Application.DoEvents()
                If Interrompi Then
                    ' Yes unlocks both images, discards the new bitmap and returns False before
                    ' bmp or the raster is touched; No clears the flag and carries on.
                    If MessageBox.Show(MsgLoader.GetMsg(2289), MsgLoader.GetMsg(2290), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                        Interrompi = False
                        ProgBar.Visible = False : ProgBar.Value = 0
                        RiattivaControlli()
                        'sblocco readLock e writeLock
                        Try
                            Pvecchio.UnlockBits()
                            PNuovo.UnlockBits()
                        Catch ExUnlock As Exception
                            MessageBox.Show(MsgLoader.GetMsg(2291) & vbCrLf & ExUnlock.Message, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        End Try
                        'dealloco il nuovo bmp
                        PNuovo.Dispose()
                        NuovoBmp.Dispose()

                        Cursor.Current = Cursors.Default
                        Return False
                    Else
                        Interrompi = False
                    End If
                End If
            End If
            For h = 0 To dimYrast
                ptAtrasf.x = raster1.Origine.x + h
                ' Image row 0 is the top, but map y grows upward, so rows are flipped. Example:
                ' with 400 rows, k = 0 maps to origin.y + 400 and k = 399 to origin.y + 1.
                ptAtrasf.y = raster1.Origine.y + dimXrast + 1 - k

                'georeferenziazione del pixels del raster
                FormulePolin4G(ptAtrasf.x, ptAtrasf.y)

                'trovare le coordinate xy sul nuovo bmp
                x1 = (ptAtrasf.x - MinX) * FATT
                ' Subtracting from MaxY flips back to bitmap rows, with the bounding box's
                ' top-left at pixel (0, 0).
                y1 = (MaxY - ptAtrasf.y) * FATT

                'associazione del pixel
                Try
                    ' Each source pixel is written at two diagonal positions to fill gaps left
                    ' when the scaled points spread apart.
                    PNuovo.SetPixel(x1 + 1, y1 + 1, Pvecchio.GetPixel(h, k))
                    PNuovo.SetPixel(x1, y1, Pvecchio.GetPixel(h, k))
                Catch ExIndex As IndexOutOfRangeException
                    ' A pixel outside the new bitmap is skipped, and the rest of the row still runs.
                    Continue For
                Catch ExSet As Exception
                    MessageBox.Show(MsgLoader.GetMsg(2288) & vbCrLf & ExSet.Message, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Try
                        Pvecchio.UnlockBits()
                        PNuovo.UnlockBits()
                    Catch ExUnlock As Exception
                        MessageBox.Show(MsgLoader.GetMsg(2291) & vbCrLf & ExUnlock.Message, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End Try
                    PNuovo.Dispose()
                    NuovoBmp.Dispose()
                    ProgBar.Visible = False : ProgBar.Value = 0
                    RiattivaControlli()
                    Cursor.Current = Cursors.Default
                    Return False
                End Try

            Next
        Next

        'sblocco readLock e writeLock
        Try
            Pvecchio.UnlockBits()
            PNuovo.UnlockBits()
        Catch ExUnlock As Exception
            MessageBox.Show(MsgLoader.GetMsg(2288) & vbCrLf & ExUnlock.Message, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            'dealloca del nuovo bmp
            NuovoBmp.Dispose()
            RiattivaControlli()
            Cursor.Current = Cursors.Default
            Return False
        End Try

        'cancellazione del bmp
        bmp.Dispose()
        ' The caller's bitmap is disposed and replaced with a clone, because NuovoBmp is disposed
        ' below; bmp is ByRef, so the caller receives the new image.
        bmp = CType(NuovoBmp.Clone(), System.Drawing.Bitmap)

        ' Each new pixel spans 1/FATT map units; FATT = 0.5 gives 2 units per pixel, anchored at
        ' the bounding box's minimum corner.
        raster1.FattScalaX = 1 / FATT
        raster1.FattScalaY = 1 / FATT

        raster1.Origine.x = MinX
        raster1.Origine.y = MinY

        'dealloca dei descrittori
        Pvecchio.Dispose()
        PNuovo.Dispose()
        NuovoBmp.Dispose()
        ProgBar.Visible = False : ProgBar.Value = 0
        RiattivaControlli()
        Cursor.Current = Cursors.Default
        Return True
    End Function
    ''' <summary>
    ''' Performs the same warp and bookkeeping as GeorefPolinom4gRasterFast, but through
    ''' Bitmap.GetPixel and Graphics.FillRectangle instead of locked bits, walking the source column
    ''' by column.
    ''' </summary>
    Private Function GeorefPolinom4gRasterSlow(ByRef bmp As Bitmap) As Boolean
        'funzione per cambiamento del sistema di riferimento di vari raster relativi ad una carta ...
        'Adattamento Polinomiale !!!

        'initializzazioni indispensabili
        Dim doc As CubeDocument
        doc = getActiveDocument()
        doc.GetLayers()
        Dim entrasters As CubeEntRaster
        entrasters = doc.GetEntRaster()

        Dim raster1 As RasterImage
        Dim BrushBianco As New SolidBrush(Color.White)

        Dim dimXrast As Integer
        Dim dimYrast As Integer

        Dim ptAtrasf As co2d


        Dim k As Integer
        Dim h As Integer

        Cursor.Current = Cursors.WaitCursor
        ProgBar.Visible = True

        Dim dist As Double
        Dim FATT As Single

        'risoluzione raster
        raster1 = entrasters.EntRasterByIndex(idImg)

        'georef pixels
        Dim a(4) As co2d
        Dim MaxX As Double
        Dim MinX As Double
        Dim MaxY As Double
        Dim MinY As Double

        a(1).x = raster1.Origine.x
        a(1).y = raster1.Origine.y
        FormulePolin4G(a(1).x, a(1).y)

        a(2).x = raster1.Origine.x
        a(2).y = raster1.Origine.y + bmp.Height
        FormulePolin4G(a(2).x, a(2).y)

        a(3).x = raster1.Origine.x + bmp.Width
        a(3).y = raster1.Origine.y + bmp.Height
        FormulePolin4G(a(3).x, a(3).y)

        a(4).x = raster1.Origine.x + bmp.Width
        a(4).y = raster1.Origine.y
        FormulePolin4G(a(4).x, a(4).y)

        'max x della bbox
        MaxX = a(1).x : MinX = a(1).x : MaxY = a(1).y : MinY = a(1).y

        For k = 2 To 4
            If a(k).x > MaxX Then MaxX = a(k).x
            If a(k).x < MinX Then MinX = a(k).x
            If a(k).y > MaxY Then MaxY = a(k).y
            If a(k).y < MinY Then MinY = a(k).y
        Next

        Dim diagonale As Double = Math.Sqrt((bmp.Width * bmp.Width) + (bmp.Height * bmp.Height))
        dist = Math.Sqrt(((MaxX - MinX) ^ 2) + ((MaxY - MinY) ^ 2))

        FATT = CSng(diagonale / dist)

        dimYrast = (MaxX - MinX) * FATT 'pixel
        dimXrast = (MaxY - MinY) * FATT 'pixel

        DisattivaControlli()
        Interrompi = False

        ' The new image starts filled with the drawing area's background color, so output pixels
        ' that no source pixel reaches show that color.
        Dim NuovaImmagine As New Bitmap(dimYrast, dimXrast)
        Dim g As Graphics = Graphics.FromImage(NuovaImmagine)
        g.Clear(rito.PicCADPianta.BackColor)

        Dim y1 As Single
        Dim x1 As Single

        'preparazione
        dimXrast = bmp.Height - 1 : dimYrast = bmp.Width - 1

        'Prelevo la colonna
        For k = 0 To dimYrast
            ' Progress here is measured per source column, because the outer loop walks columns.
            If CInt((k / dimYrast) * 100) > ProgBar.Value Then
                ProgBar.Value = (k / dimYrast) * 100
                Application.DoEvents()
                If Interrompi Then
                    If MessageBox.Show(MsgLoader.GetMsg(2289), MsgLoader.GetMsg(2290), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                        Interrompi = False
                        ProgBar.Visible = False : ProgBar.Value = 0
                        NuovaImmagine.Dispose()
                        g.Dispose()
                        BrushBianco.Dispose()
                        RiattivaControlli()
                        Cursor.Current = Cursors.Default
                        Return False
                    Else
                        Interrompi = False
                    End If
                End If
            End If
            For h = 0 To dimXrast
                ' One brush is recolored for each pixel rather than a new brush being created each
                ' time.
                BrushBianco.Color = bmp.GetPixel(k, h)
                ptAtrasf.x = raster1.Origine.x + k
                ' This is the same row flip as in the fast routine: h = 0, the top row, maps to
                ' the highest map y.
                ptAtrasf.y = raster1.Origine.y + dimXrast + 1 - h
                'georef pixels
                FormulePolin4G(ptAtrasf.x, ptAtrasf.y)

                'trovare le coordinate xy sul nuovo bmp
                x1 = (ptAtrasf.x - MinX) * FATT
                ' Each pixel is drawn as a 2 by 2 square, and GDI+ clips squares that fall outside
                ' the new bitmap, so no index handling is needed here.
                y1 = (MaxY - ptAtrasf.y) * FATT

                'associazione del pixel
                g.FillRectangle(BrushBianco, x1, y1, 2, 2)
            Next
        Next
        bmp.Dispose()
        ' This swaps in a clone for the same reason as the fast routine, since NuovaImmagine is
        ' disposed just below.
        bmp = CType(NuovaImmagine.Clone(), System.Drawing.Bitmap)

        raster1.Origine.x = MinX
        raster1.Origine.y = MinY
        raster1.FattScalaX = 1 / FATT
        raster1.FattScalaY = 1 / FATT

        NuovaImmagine.Dispose()
        g.Dispose()
        BrushBianco.Dispose()
        ProgBar.Visible = False : ProgBar.Value = 0
        RiattivaControlli()
        Cursor.Current = Cursors.Default
        Return True
    End Function

End Class

' Fits a two-dimensional polynomial mapping from paired control points by weighted least squares,
' then uses it to resample a raster image into the target coordinate frame. CalcoloCoefPoli5G
' builds the design matrix, solves the normal equations into the form-level array vtnpol5g, writes
' a report and fills the residual and coefficient lists. FormulePolin5G evaluates the fitted
' mapping straight from vtnpol5g. The two Georef functions push the image's corners and pixels
' through that mapping, so they depend on a fit having filled vtnpol5g first.
Imports System.IO
Imports CubeDoc
Imports CubeDoc.Types
Imports ExifMetadata

Partial Public Class frm_trasf_coord
    Inherits System.Windows.Forms.Form

    'Polinomio grado V

    Private Sub CalcoloCoefPoli5G()
        ' Fits 54 coefficients, 27 for each output coordinate. Each control point i gives two rows
        ' of the design matrix C_Est: row 2i-1 for the x equation, using columns 1-27, and row 2i
        ' for the y equation, using columns 28-54. The two coordinates are therefore fitted
        ' independently within one system. The loops only fill indices from 1, so row and column 0
        ' of C_Est and C_Int stay zero.
        Dim pto() As CubeDoc.Types.co3d
        Dim ptop() As CubeDoc.Types.co3d
        Dim peso() As Single
        Dim i, h As Short
        Dim C_Est(,), C_Int(,), C_EstTrasp(,) As Double
        Dim errg As Double
        Dim CalcMatrix As New CalcMatrix


        ' The three arrays are sized from CoordRel and filled together by MemorizzaPuntiCalcolo.
        ' pto holds the points fed to the polynomial, ptop the points they must map to, and peso
        ' the per-point weights.
        ReDim pto(CoordRel.GetUpperBound(0))
        ReDim ptop(CoordRel.GetUpperBound(0))
        ReDim peso(CoordRel.GetUpperBound(0))
        Call MemorizzaPuntiCalcolo(pto, ptop, peso)

        ' h is the last point index and the loops use points 1 to h, so at least 27 points are
        ' required. With h = 27 there are 54 equations for the 54 unknowns, and a solvable system
        ' passes through every point. With fewer points the normal matrix would have rank below
        ' 54.
        h = pto.GetUpperBound(0)
        'Controlli 
        If h < 27 Then
            MessageBox.Show(MsgLoader.GetMsg(2320), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        ' C_Est has rows 0..2h and columns 0..54. C_Int is the right-hand side, holding the target
        ' coordinates in column 1 in the same row order.
        ReDim C_Est(h * 2, 54)
        ReDim C_Int(h * 2, 1)

        'Aggiunto
        If OpPondBaric.Checked = False Then
            ' Without the weighting option every weight is forced to 1, overriding whatever
            ' MemorizzaPuntiCalcolo stored, so the fit becomes ordinary unweighted least squares.
            For i = 1 To h
                peso(i) = 1
            Next i
        End If

        ' Each row and its right-hand side are multiplied by the point's weight, so the weight
        ' acts squared in the normal equations. For example, a point with peso 2 counts four times
        ' as much as one with peso 1.
        For i = 1 To h
            ' The term order here fixes what each coefficient means. Column k holds the same
            ' monomial as coefficient k in FormulePolin5G, so reordering one without the other
            ' corrupts the transform without any error. The terms include cross products up to
            ' x^4*y^4.
            C_Est(i * 2 - 1, 1) = ((pto(i).x ^ 5)) * peso(i)
            C_Est(i * 2 - 1, 2) = ((pto(i).y ^ 5)) * peso(i)
            C_Est(i * 2 - 1, 3) = ((pto(i).x ^ 4)) * peso(i)
            C_Est(i * 2 - 1, 4) = ((pto(i).y ^ 4)) * peso(i)
            C_Est(i * 2 - 1, 5) = ((pto(i).x ^ 3)) * peso(i)
            C_Est(i * 2 - 1, 6) = ((pto(i).y ^ 3)) * peso(i)
            C_Est(i * 2 - 1, 7) = ((pto(i).x ^ 2)) * peso(i)
            C_Est(i * 2 - 1, 8) = ((pto(i).y ^ 2)) * peso(i)
            C_Est(i * 2 - 1, 9) = ((pto(i).x)) * peso(i)
            C_Est(i * 2 - 1, 10) = ((pto(i).y)) * peso(i)
            C_Est(i * 2 - 1, 11) = ((pto(i).x ^ 4)) * ((pto(i).y ^ 3)) * peso(i)
            C_Est(i * 2 - 1, 12) = ((pto(i).x ^ 3)) * ((pto(i).y ^ 4)) * peso(i)
            C_Est(i * 2 - 1, 13) = ((pto(i).x ^ 4)) * ((pto(i).y ^ 4)) * peso(i)
            C_Est(i * 2 - 1, 14) = ((pto(i).x ^ 4)) * ((pto(i).y ^ 2)) * peso(i)
            C_Est(i * 2 - 1, 15) = ((pto(i).x ^ 2)) * ((pto(i).y ^ 4)) * peso(i)
            C_Est(i * 2 - 1, 16) = ((pto(i).x ^ 4)) * (pto(i).y) * peso(i)
            C_Est(i * 2 - 1, 17) = (pto(i).x) * ((pto(i).y ^ 4)) * peso(i)
            C_Est(i * 2 - 1, 18) = ((pto(i).x ^ 3)) * ((pto(i).y ^ 2)) * peso(i)
            C_Est(i * 2 - 1, 19) = ((pto(i).x ^ 2)) * ((pto(i).y ^ 3)) * peso(i)
            C_Est(i * 2 - 1, 20) = ((pto(i).x ^ 3)) * (pto(i).y) * peso(i)
            C_Est(i * 2 - 1, 21) = (pto(i).x) * ((pto(i).y ^ 3)) * peso(i)
            C_Est(i * 2 - 1, 22) = ((pto(i).x ^ 3)) * ((pto(i).y ^ 3)) * peso(i)
            C_Est(i * 2 - 1, 23) = ((pto(i).x ^ 2)) * (pto(i).y) * peso(i)
            C_Est(i * 2 - 1, 24) = (pto(i).x) * ((pto(i).y ^ 2)) * peso(i)
            C_Est(i * 2 - 1, 25) = ((pto(i).x ^ 2)) * ((pto(i).y ^ 2)) * peso(i)
            C_Est(i * 2 - 1, 26) = (pto(i).x) * (pto(i).y) * peso(i)
            C_Est(i * 2 - 1, 27) = peso(i)

            ' The same 27 monomials are repeated 27 columns further on, so coefficients 28-54 are
            ' determined only by the y targets.
            C_Est(i * 2, 28) = ((pto(i).x ^ 5)) * peso(i)
            C_Est(i * 2, 29) = ((pto(i).y ^ 5)) * peso(i)
            C_Est(i * 2, 30) = ((pto(i).x ^ 4)) * peso(i)
            C_Est(i * 2, 31) = ((pto(i).y ^ 4)) * peso(i)
            C_Est(i * 2, 32) = ((pto(i).x ^ 3)) * peso(i)
            C_Est(i * 2, 33) = ((pto(i).y ^ 3)) * peso(i)
            C_Est(i * 2, 34) = ((pto(i).x ^ 2)) * peso(i)
            C_Est(i * 2, 35) = ((pto(i).y ^ 2)) * peso(i)
            C_Est(i * 2, 36) = ((pto(i).x)) * peso(i)
            C_Est(i * 2, 37) = ((pto(i).y)) * peso(i)
            C_Est(i * 2, 38) = ((pto(i).x ^ 4)) * ((pto(i).y ^ 3)) * peso(i)
            C_Est(i * 2, 39) = ((pto(i).x ^ 3)) * ((pto(i).y ^ 4)) * peso(i)
            C_Est(i * 2, 40) = ((pto(i).x ^ 4)) * ((pto(i).y ^ 4)) * peso(i)
            C_Est(i * 2, 41) = ((pto(i).x ^ 4)) * ((pto(i).y ^ 2)) * peso(i)
            C_Est(i * 2, 42) = ((pto(i).x ^ 2)) * ((pto(i).y ^ 4)) * peso(i)
            C_Est(i * 2, 43) = ((pto(i).x ^ 4)) * (pto(i).y) * peso(i)
            C_Est(i * 2, 44) = (pto(i).x) * ((pto(i).y ^ 4)) * peso(i)
            C_Est(i * 2, 45) = ((pto(i).x ^ 3)) * ((pto(i).y ^ 2)) * peso(i)
            C_Est(i * 2, 46) = ((pto(i).x ^ 2)) * ((pto(i).y ^ 3)) * peso(i)
            C_Est(i * 2, 47) = ((pto(i).x ^ 3)) * (pto(i).y) * peso(i)
            C_Est(i * 2, 48) = (pto(i).x) * ((pto(i).y ^ 3)) * peso(i)
            C_Est(i * 2, 49) = ((pto(i).x ^ 3)) * ((pto(i).y ^ 3)) * peso(i)
            C_Est(i * 2, 50) = ((pto(i).x ^ 2)) * (pto(i).y) * peso(i)
            C_Est(i * 2, 51) = (pto(i).x) * ((pto(i).y ^ 2)) * peso(i)
            C_Est(i * 2, 52) = ((pto(i).x ^ 2)) * ((pto(i).y ^ 2)) * peso(i)
            C_Est(i * 2, 53) = (pto(i).x) * (pto(i).y) * peso(i)
            C_Est(i * 2, 54) = peso(i)
        Next i

        ' Targets get the same weight as their design rows, so each weighted equation keeps the
        ' same solution as the unweighted one.
        For i = 1 To h
            C_Int(i * 2 - 1, 1) = ptop(i).x * peso(i)
            C_Int(i * 2, 1) = ptop(i).y * peso(i)
        Next i

        ' The report is recreated on every run (append False), in the system default encoding,
        ' under ThpTempDir.
        Dim objStreamWriter As New StreamWriter(var_global.ThpTempDir & "\georefpoli.rep", False, System.Text.Encoding.Default)

        FormattedText(objStreamWriter, MsgLoader.GetMsg(2314), "Arial", 16, "&HFF0000FF", "&HFFFFFFFF", 1, 0, 0, 2)
        FormattedText(objStreamWriter, MsgLoader.GetMsg(2321), "Courier New", 10, "&HFF0000FF", "&HFFFFFFFF", 1, 0, 0, 2)
        Call EmpityRow(objStreamWriter, 14)
        FormattedText(objStreamWriter, MsgLoader.GetMsg(2299) & " " & Format(Now(), "dd/MM/yyyy"), "Courier New", 10, "&HFF000000", "&HFFFFFFFF", 0, 0, 0, 1)
        FormattedText(objStreamWriter, MsgLoader.GetMsg(2300) & " " & Format(Now(), "HH:mm:ss"), "Courier New", 10, "&HFF000000", "&HFFFFFFFF", 0, 0, 0, 1)
        Call EmpityRow(objStreamWriter, 10)

        FormattedText(objStreamWriter, MsgLoader.GetMsg(2301), "Courier New", 12, "&HFF0000FF", "&HFFFFFFFF", 1, 0, 0, 1)
        FormattedText(objStreamWriter, MsgLoader.GetMsg(2302), "Courier New", 10, "&HFF0000FF", "&HFFFFFFFF", 1, 0, 0, 1)
        For i = 1 To h
            ' Points are numbered from 1 here, matching the numbering of the residual lines and of
            ' the ListScartiPoli entries.
            FormattedText(objStreamWriter, Chr(9) & i.ToString.Trim & ")" & Chr(9) & MyOutFormat(pto(i).x, var_global.dec_coord, 0) & Chr(9) & MyOutFormat(pto(i).y, var_global.dec_coord, 0), "Courier New", 10, "&HFF000000", "&HFFFFFFFF", 1, 0, 0, 1)
        Next i
        Call EmpityRow(objStreamWriter, 10)

        FormattedText(objStreamWriter, MsgLoader.GetMsg(2303), "Courier New", 10, "&HFF0000FF", "&HFFFFFFFF", 1, 0, 0, 1)
        For i = 1 To h
            FormattedText(objStreamWriter, Chr(9) & i.ToString.Trim & ")" & Chr(9) & MyOutFormat(ptop(i).x, var_global.dec_coord, 0) & Chr(9) & MyOutFormat(ptop(i).y, var_global.dec_coord, 0), "Courier New", 10, "&HFF000000", "&HFFFFFFFF", 1, 0, 0, 1)
        Next i
        Call EmpityRow(objStreamWriter, 10)

        ' Builds the normal equations. C_Est becomes the transpose of the design matrix times
        ' itself, and C_Int becomes the transpose times the weighted target vector.
        ReDim C_EstTrasp(h * 2, 54)
        C_EstTrasp = CalcMatrix.Trasposta(C_Est)
        C_Est = CalcMatrix.MMol(C_EstTrasp, C_Est)
        C_Int = CalcMatrix.MMol(C_EstTrasp, C_Int)

        ' Annulla is checked only at this point, after the matrix products and before the solve. A
        ' pending request is consumed by resetting it, and the method exits with the report
        ' unfinished and vtnpol5g not yet reallocated.
        If Annulla Then
            Annulla = False
            CalcMatrix = Nothing
            objStreamWriter.Dispose()
            Exit Sub
        End If

        Risolta(15) = False
        ' vtnpol5g is reallocated with indices 0 to 54, dropping the previous coefficients, and
        ' loaded with the right-hand side. LinEqu receives it with the normal matrix, and on
        ' success the values it leaves in vtnpol5g are what the rest of the form reads as
        ' coefficients.
        ReDim vtnpol5g(54)

        For i = 1 To 54
            vtnpol5g(i) = C_Int(i, 1)
        Next i

        ' A failed solve exits with a warning before the lists are cleared, so ListScartiPoli and
        ' ListCoefPoli still show the entries from the previous fit.
        If CalcMatrix.LinEqu(C_Est, vtnpol5g) = False Then
            MessageBox.Show(MsgLoader.GetMsg(2304), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            CalcMatrix = Nothing
            objStreamWriter.Dispose()
            Exit Sub
        End If

        FormattedText(objStreamWriter, MsgLoader.GetMsg(2305), "Courier New", 12, "&HFF0000FF", "&HFFFFFFFF", 1, 0, 0, 1)
        For i = 1 To 54
            FormattedText(objStreamWriter, Chr(9) & "a" & i.ToString.Trim & " = " & MyOutFormat(vtnpol5g(i), "0.0000000", 0), "Courier New", 10, "&HFF000000", "&HFFFFFFFF", 1, 0, 0, 1)
        Next i
        Call EmpityRow(objStreamWriter, 10)

        CalcMatrix = Nothing


        ' The lists are cleared only after a solve has succeeded.
        ListScartiPoli.Items.Clear()
        ListCoefPoli.Items.Clear()

        Dim ptoFx, ptoFy, ScartoQM As Double

        FormattedText(objStreamWriter, MsgLoader.GetMsg(2311), "Courier New", 12, "&HFF0000FF", "&HFFFFFFFF", 1, 0, 0, 1)
        errg = 0
        ' Each source point is run through the fitted polynomial and compared with its target.
        ' ScartoQM is the plain Euclidean distance: a mapped point off by 3 in x and 4 in y gives
        ' 5. Weights play no part in the residuals.
        For i = 1 To h
            ptoFx = pto(i).x
            ptoFy = pto(i).y

            'Calcolo poi lo scarto  della FormuLa
            FormulePolin5G(ptoFx, ptoFy)
            ScartoQM = Math.Sqrt(((ptop(i).x - ptoFx) ^ 2 + (ptop(i).y - ptoFy) ^ 2))
            ListScartiPoli.Items.Add(i.ToString.Trim & "  =>  " & MyOutFormat(ScartoQM, "0.00000000", 0))
            FormattedText(objStreamWriter, Chr(9) & "s" & i.ToString.Trim & " = " & MyOutFormat(ScartoQM, "0.000000000", 0), "Courier New", 10, "&HFF000000", "&HFFFFFFFF", 1, 0, 0, 1)
            errg += ScartoQM
        Next i
        Call EmpityRow(objStreamWriter, 10)
        ' The reported figure is the mean distance, errg / h. h is at least 27 here, so the
        ' division never meets zero.
        FormattedText(objStreamWriter, Chr(9) & MsgLoader.GetMsg(2312) & " " & MyOutFormat(errg / h, "0.000000000", 0), "Courier New", 10, "&HFF000000", "&HFFFFFFFF", 1, 0, 0, 1)
        Call EmpityRow(objStreamWriter, 10)

        For i = 1 To 54
            ListCoefPoli.Items.Add("a" & i.ToString.Trim & " = " & MyOutFormat(vtnpol5g(i), "0.000000", 0))
        Next i

        FormattedText(objStreamWriter, "==============================", "Courier New", 12, "&HFF0000FF", "&HFFFFFFFF", 1, 0, 0, 1)

        objStreamWriter.Close()
        objStreamWriter.Dispose()

        ' Reached only after a successful solve and a complete report; a failed solve leaves the
        ' flag False, the other early exits leave it unchanged.
        Risolta(15) = True

        If ListScartiPoli.Items.Count > 0 Then ListScartiPoli.SelectedIndex = 0

    End Sub

    ''' <summary>
    ''' Evaluates the fitted mapping in place: both ByRef arguments go in as source coordinates and
    ''' come out transformed. Q1 uses coefficients 1-27 and Q2 uses 28-54, each term matching the
    ''' column of the same number in CalcoloCoefPoli5G. It relies on vtnpol5g holding the 55
    ''' elements left by a fit.
    ''' </summary>
    Private Sub FormulePolin5G(ByRef PtoX As Double, ByRef PtoY As Double)

        Dim Q1, Q2 As Double

        Q1 = (vtnpol5g(1) * PtoX * PtoX * PtoX * PtoX * PtoX) + _
               (vtnpol5g(2) * PtoY * PtoY * PtoY * PtoY * PtoY) + _
               (vtnpol5g(3) * PtoX * PtoX * PtoX * PtoX) + _
               (vtnpol5g(4) * PtoY * PtoY * PtoY * PtoY) + _
               (vtnpol5g(5) * PtoX * PtoX * PtoX) + _
               (vtnpol5g(6) * PtoY * PtoY * PtoY) + _
               (vtnpol5g(7) * PtoX * PtoX) + _
               (vtnpol5g(8) * PtoY * PtoY) + _
               (vtnpol5g(9) * PtoX) + _
               (vtnpol5g(10) * PtoY) + _
               (vtnpol5g(11) * PtoX * PtoX * PtoX * PtoX * PtoY * PtoY * PtoY) + _
               (vtnpol5g(12) * PtoX * PtoX * PtoX * PtoY * PtoY * PtoY * PtoY) + _
               (vtnpol5g(13) * PtoX * PtoX * PtoX * PtoX * PtoY * PtoY * PtoY * PtoY) + _
               (vtnpol5g(14) * PtoX * PtoX * PtoX * PtoX * PtoY * PtoY) + _
               (vtnpol5g(15) * PtoX * PtoX * PtoY * PtoY * PtoY * PtoY) + _
               (vtnpol5g(16) * PtoX * PtoX * PtoX * PtoX * PtoY) + _
               (vtnpol5g(17) * PtoX * PtoY * PtoY * PtoY * PtoY) + _
               (vtnpol5g(18) * PtoX * PtoX * PtoX * PtoY * PtoY) + _
               (vtnpol5g(19) * PtoX * PtoX * PtoY * PtoY * PtoY) + _
               (vtnpol5g(20) * PtoX * PtoX * PtoX * PtoY) + _
               (vtnpol5g(21) * PtoX * PtoY * PtoY * PtoY) + _
               (vtnpol5g(22) * PtoX * PtoX * PtoX * PtoY * PtoY * PtoY) + _
               (vtnpol5g(23) * PtoX * PtoX * PtoY) + _
               (vtnpol5g(24) * PtoX * PtoY * PtoY) + _
               (vtnpol5g(25) * PtoX * PtoX * PtoY * PtoY) + _
               (vtnpol5g(26) * PtoX * PtoY) + _
               (vtnpol5g(27))

        Q2 = (vtnpol5g(28) * PtoX * PtoX * PtoX * PtoX * PtoX) + _
                (vtnpol5g(29) * PtoY * PtoY * PtoY * PtoY * PtoY) + _
                (vtnpol5g(30) * PtoX * PtoX * PtoX * PtoX) + _
                (vtnpol5g(31) * PtoY * PtoY * PtoY * PtoY) + _
                (vtnpol5g(32) * PtoX * PtoX * PtoX) + _
                (vtnpol5g(33) * PtoY * PtoY * PtoY) + _
                (vtnpol5g(34) * PtoX * PtoX) + _
                (vtnpol5g(35) * PtoY * PtoY) + _
                (vtnpol5g(36) * PtoX) + _
                (vtnpol5g(37) * PtoY) + _
                (vtnpol5g(38) * PtoX * PtoX * PtoX * PtoX * PtoY * PtoY * PtoY) + _
                (vtnpol5g(39) * PtoX * PtoX * PtoX * PtoY * PtoY * PtoY * PtoY) + _
                (vtnpol5g(40) * PtoX * PtoX * PtoX * PtoX * PtoY * PtoY * PtoY * PtoY) + _
                (vtnpol5g(41) * PtoX * PtoX * PtoX * PtoX * PtoY * PtoY) + _
                (vtnpol5g(42) * PtoX * PtoX * PtoY * PtoY * PtoY * PtoY) + _
                (vtnpol5g(43) * PtoX * PtoX * PtoX * PtoX * PtoY) + _
                (vtnpol5g(44) * PtoX * PtoY * PtoY * PtoY * PtoY) + _
                (vtnpol5g(45) * PtoX * PtoX * PtoX * PtoY * PtoY) + _
                (vtnpol5g(46) * PtoX * PtoX * PtoY * PtoY * PtoY) + _
                (vtnpol5g(47) * PtoX * PtoX * PtoX * PtoY) + _
                (vtnpol5g(48) * PtoX * PtoY * PtoY * PtoY) + _
                (vtnpol5g(49) * PtoX * PtoX * PtoX * PtoY * PtoY * PtoY) + _
                (vtnpol5g(50) * PtoX * PtoX * PtoY) + _
                (vtnpol5g(51) * PtoX * PtoY * PtoY) + _
                (vtnpol5g(52) * PtoX * PtoX * PtoY * PtoY) + _
                (vtnpol5g(53) * PtoX * PtoY) + _
                (vtnpol5g(54))

        ' Both results are computed before either argument is overwritten, because Q2 still needs
        ' the original PtoX. Assigning PtoX earlier would feed the transformed x into Q2.
        PtoX = Q1
        PtoY = Q2
    End Sub

    ''' <summary>
    ''' Resamples the bitmap by forward mapping: every source pixel is pushed to its transformed
    ''' position in a new bitmap. On success that bitmap replaces bmp through the ByRef parameter,
    ''' and the raster's origin and scale are updated to match. It returns False, leaving bmp and
    ''' the raster unchanged, when locking fails, the user cancels, or a pixel write raises anything
    ''' other than IndexOutOfRangeException.
    ''' </summary>
    Private Function GeorefPolinom5gRasterFast(ByRef bmp As System.Drawing.Bitmap) As Boolean
        Dim docCurrent As CubeDoc.CubeDocument = var_global.getActiveDocument
        docCurrent.GetLayers()
        Dim objLayerRaster As CubeDoc.CubeEntRaster = docCurrent.GetEntRaster

        Dim imgnewWidth, imgnewHeight As Integer
        Dim ptoRef As CubeDoc.Types.co2d
        Dim Quadrante(4) As CubeDoc.Types.co2d
        Dim fattConv As Single
        Dim xCL, xCR, yCL, yCR As Double
        Dim i As Integer

        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

        Me.ProgBar.Visible = True

        Dim imgRaster As CubeDoc.Types.RasterImage = objLayerRaster.EntRasterByIndex(idImg)

        With imgRaster

            ' Only the four image corners, measured in drawing units from Origine, are
            ' transformed, and their extremes set the output extent. Corner 1 is the origin,
            ' corners 2 and 4 lie one full height or width away, and corner 3 is diagonally
            ' opposite.
            Quadrante(1).x = .Origine.x
            Quadrante(1).y = .Origine.y
            Call FormulePolin5G(Quadrante(1).x, Quadrante(1).y)

            Quadrante(2).x = .Origine.x
            Quadrante(2).y = .Origine.y + bmp.Height
            Call FormulePolin5G(Quadrante(2).x, Quadrante(2).y)

            Quadrante(3).x = .Origine.x + bmp.Width
            Quadrante(3).y = .Origine.y + bmp.Height
            Call FormulePolin5G(Quadrante(3).x, Quadrante(3).y)

            Quadrante(4).x = .Origine.x + bmp.Width
            Quadrante(4).y = .Origine.y
            Call FormulePolin5G(Quadrante(4).x, Quadrante(4).y)
        End With

        ' After the loop xCL and yCL hold the largest transformed x and y, and xCR and yCR the
        ' smallest. With a non-linear mapping, interior pixels can still land outside this corner
        ' box.
        xCL = Quadrante(1).x
        xCR = Quadrante(1).x
        yCL = Quadrante(1).y
        yCR = Quadrante(1).y
        For i = 2 To 4
            If Quadrante(i).x > xCL Then xCL = Quadrante(i).x
            If Quadrante(i).x < xCR Then xCR = Quadrante(i).x
            If Quadrante(i).y > yCL Then yCL = Quadrante(i).y
            If Quadrante(i).y < yCR Then yCR = Quadrante(i).y
        Next i

        ' fattConv keeps the output diagonal, in pixels, equal to the source diagonal. For
        ' example, a 300 x 400 bitmap (diagonal 500) whose transformed corners span 60 x 80 units
        ' (diagonal 100) gives fattConv 5 and a 300 x 400 output.
        Dim DIAG1 As Double = Math.Sqrt(bmp.Width * bmp.Width + bmp.Height * bmp.Height)
        Dim DIAG2 As Double = Math.Sqrt((xCL - xCR) ^ 2 + (yCL - yCR) ^ 2)
        fattConv = DIAG1 / DIAG2

        ' The Double products are converted to Integer on assignment, which rounds to the nearest
        ' whole number.
        imgnewWidth = (xCL - xCR) * fattConv
        imgnewHeight = (yCL - yCR) * fattConv

        Dim fpImg As New FastPixel(bmp)
        Dim Newbmp As New Bitmap(imgnewWidth, imgnewHeight)
        Dim fpNew As New FastPixel(Newbmp)

        ' Both bitmaps are locked before any pixel access. If a lock fails, the function returns
        ' before DisattivaControlli runs, so this path has no RiattivaControlli call to make.
        Try
            fpImg.LockBits()
            fpNew.LockBits()
        Catch ex As Exception
            MessageBox.Show(MsgLoader.GetMsg(2288) & vbCrLf & ex.Message, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Try
                fpImg.UnlockBits()
            Catch
            End Try
            Newbmp.Dispose()
            System.Windows.Forms.Cursor.Current = Cursors.Default
            Return False
        End Try

        'Aggiunto
        Call DisattivaControlli()
        ' Interrompi is cleared so a request left over from earlier does not cancel this run. From
        ' here on, every exit calls RiattivaControlli.
        Interrompi = False
        'End Aggiunto

        Dim r, c As Integer
        Dim X, Y As Single

        ' The size variables are reused as the last source row and column index; the output size
        ' is already fixed by Newbmp.
        imgnewHeight = fpImg.Height - 1
        imgnewWidth = fpImg.Width - 1

        With imgRaster
            For r = 0 To imgnewHeight

                ' Progress is the percentage of source rows done. The bar and DoEvents are touched
                ' only when that whole percentage rises, so pending events, including whatever
                ' sets Interrompi, run about once per percent rather than once per row.
                If CInt(r / imgnewHeight * 100) > Me.ProgBar.Value Then
                    Me.ProgBar.Value = CInt(r / imgnewHeight * 100)
                    System.Windows.Forms.Application.DoEvents()
                    If Interrompi Then
                        ' Answering No clears the request and resumes the loop from where it
                        ' stopped.
                        If MessageBox.Show(MsgLoader.GetMsg(2289), MsgLoader.GetMsg(2290), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                            Interrompi = False
                            Me.ProgBar.Visible = False
                            Me.ProgBar.Value = 0
                            Call RiattivaControlli()
                            Try
                                fpImg.UnlockBits()
                                fpNew.UnlockBits()
                            Catch ex As Exception
                                MessageBox.Show(MsgLoader.GetMsg(2291) & vbCrLf & ex.Message, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            End Try
                            fpNew.Dispose()
                            Newbmp.Dispose()
                            System.Windows.Forms.Cursor.Current = Cursors.Default
                            Return False
                        End If
                        Interrompi = False
                    End If
                End If


                For c = 0 To imgnewWidth

                    ' Source rows are flipped because bitmap rows run downwards while drawing y
                    ' runs upwards. With a 400-pixel-high image, row 0 maps to Origine.y + 400 and
                    ' row 399 to Origine.y + 1. Columns map directly, one drawing unit per pixel.
                    ptoRef.x = .Origine.x + c
                    ptoRef.y = .Origine.y + imgnewHeight + 1 - r
                    Call FormulePolin5G(ptoRef.x, ptoRef.y)

                    ' Transformed coordinates are measured from the box's minimum x and maximum y
                    ' and scaled by fattConv. This turns them into output pixel positions, with y
                    ' growing downwards again.
                    X = (ptoRef.x - xCR) * fattConv
                    Y = (yCL - ptoRef.y) * fattConv
                    ' Each source pixel is also written at X+1, Y+1, filling the diagonal
                    ' neighbour where adjacent source pixels land more than one pixel apart. An
                    ' IndexOutOfRangeException skips the pixel and the row goes on, and any other
                    ' error abandons the run, leaving the caller's bitmap untouched.
                    Try
                        fpNew.SetPixel(X + 1, Y + 1, fpImg.GetPixel(c, r))
                        fpNew.SetPixel(X, Y, fpImg.GetPixel(c, r))
                    Catch ex As IndexOutOfRangeException
                        Continue For
                    Catch ex As Exception
                        MessageBox.Show(MsgLoader.GetMsg(2288) & vbCrLf & ex.Message, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Try
                            fpImg.UnlockBits()
                            fpNew.UnlockBits()
                        Catch
                        End Try
                        Newbmp.Dispose()
                        Me.ProgBar.Visible = False
                        Me.ProgBar.Value = 0
                        Call RiattivaControlli()
                        System.Windows.Forms.Cursor.Current = Cursors.Default
                        Return False
                    End Try
                Next
            Next r
        End With
        Try
            fpImg.UnlockBits()
            fpNew.UnlockBits()
        Catch ex As Exception
            MessageBox.Show(MsgLoader.GetMsg(2288) & vbCrLf & ex.Message, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Newbmp.Dispose()

            Call RiattivaControlli()
            System.Windows.Forms.Cursor.Current = Cursors.Default
            Return False
        End Try

        ' The caller's bitmap is disposed and replaced by a clone, so Newbmp can be disposed
        ' below. Any other reference the caller holds to the old bitmap points at a disposed
        ' object.
        bmp.Dispose()
        bmp = Newbmp.Clone

        With imgRaster
            ' Each new pixel covers 1/fattConv drawing units, and the origin moves to the box's
            ' minimum corner, matching the mapping used for X and Y. With fattConv 5, each pixel
            ' spans 0.2 units.
            .FattScalaX = 1 / fattConv
            .FattScalaY = 1 / fattConv
            .Origine.x = xCR
            .Origine.y = yCR
        End With

        fpImg.Dispose()
        fpNew.Dispose()
        Newbmp.Dispose()

        Me.ProgBar.Visible = False
        Me.ProgBar.Value = 0

        Call RiattivaControlli()

        System.Windows.Forms.Cursor.Current = Cursors.Default

        GeorefPolinom5gRasterFast = True

    End Function
    ''' <summary>
    ''' Uses the same corner box, scale and origin update as the fast path. Here each source pixel
    ''' is painted as a 2 x 2 rectangle through a Graphics object, so GDI+ clips positions outside
    ''' the bitmap instead of raising errors. The only False return is a user cancel.
    ''' </summary>
    Private Function GeorefPolinom5gRasterSlow(ByRef bmp As System.Drawing.Bitmap) As Boolean

        Dim docCurrent As CubeDoc.CubeDocument = var_global.getActiveDocument
        docCurrent.GetLayers()
        Dim objLayerRaster As CubeDoc.CubeEntRaster = docCurrent.GetEntRaster

        Dim imgnewWidth, imgnewHeight As Integer
        Dim ptoRef As CubeDoc.Types.co2d
        Dim Quadrante(4) As CubeDoc.Types.co2d
        Dim fattConv As Single
        Dim xCL, xCR, yCL, yCR As Double
        Dim i As Integer
        Dim gx As System.Drawing.Graphics
        Dim sb As New SolidBrush(Color.White)

        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

        Me.ProgBar.Visible = True

        Dim imgRaster As CubeDoc.Types.RasterImage = objLayerRaster.EntRasterByIndex(idImg)

        With imgRaster

            Quadrante(1).x = .Origine.x
            Quadrante(1).y = .Origine.y
            Call FormulePolin5G(Quadrante(1).x, Quadrante(1).y)

            Quadrante(2).x = .Origine.x
            Quadrante(2).y = .Origine.y + bmp.Height
            Call FormulePolin5G(Quadrante(2).x, Quadrante(2).y)

            Quadrante(3).x = .Origine.x + bmp.Width
            Quadrante(3).y = .Origine.y + bmp.Height
            Call FormulePolin5G(Quadrante(3).x, Quadrante(3).y)

            Quadrante(4).x = .Origine.x + bmp.Width
            Quadrante(4).y = .Origine.y
            Call FormulePolin5G(Quadrante(4).x, Quadrante(4).y)
        End With

        xCL = Quadrante(1).x
        xCR = Quadrante(1).x
        yCL = Quadrante(1).y
        yCR = Quadrante(1).y
        For i = 2 To 4
            If Quadrante(i).x > xCL Then xCL = Quadrante(i).x
            If Quadrante(i).x < xCR Then xCR = Quadrante(i).x
            If Quadrante(i).y > yCL Then yCL = Quadrante(i).y
            If Quadrante(i).y < yCR Then yCR = Quadrante(i).y
        Next i

        Dim DIAG1 As Double = Math.Sqrt(bmp.Width * bmp.Width + bmp.Height * bmp.Height)
        Dim DIAG2 As Double = Math.Sqrt((xCL - xCR) ^ 2 + (yCL - yCR) ^ 2)
        fattConv = (DIAG1 / DIAG2)


        imgnewWidth = (xCL - xCR) * fattConv
        imgnewHeight = (yCL - yCR) * fattConv

        'Aggiunto
        Call DisattivaControlli()
        Interrompi = False
        'End Aggiunto

        Dim Newbmp As New Bitmap(imgnewWidth, imgnewHeight)
        ' The clear colour is the background of rito.PicCADPianta, so output areas that no source
        ' pixel reaches show that colour.
        gx = System.Drawing.Graphics.FromImage(Newbmp)
        gx.Clear(rito.PicCADPianta.BackColor)

        Dim r, c As Integer
        Dim X, Y As Single

        ' The limits come straight from bmp, and the outer loop runs over columns, so progress and
        ' the cancel check advance once per source column.
        imgnewHeight = bmp.Height - 1
        imgnewWidth = bmp.Width - 1

        With imgRaster

            For c = 0 To imgnewWidth

                If CInt(c / imgnewWidth * 100) > Me.ProgBar.Value Then
                    Me.ProgBar.Value = CInt(c / imgnewWidth * 100)
                    System.Windows.Forms.Application.DoEvents()
                    If Interrompi Then
                        If MessageBox.Show(MsgLoader.GetMsg(2289), MsgLoader.GetMsg(2290), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                            Interrompi = False
                            Me.ProgBar.Visible = False
                            Me.ProgBar.Value = 0
                            Newbmp.Dispose()
                            gx.Dispose()
                            sb.Dispose()
                            Call RiattivaControlli()
                            System.Windows.Forms.Cursor.Current = Cursors.Default
                            Return False
                        End If
                        Interrompi = False
                    End If
                End If

                For r = 0 To imgnewHeight
                    ' One brush is created for the whole run and recoloured for each pixel.
                    sb.Color = bmp.GetPixel(c, r)

                    ptoRef.x = .Origine.x + c
                    ptoRef.y = .Origine.y + imgnewHeight + 1 - r

                    Call FormulePolin5G(ptoRef.x, ptoRef.y)

                    X = (ptoRef.x - xCR) * fattConv
                    Y = (yCL - ptoRef.y) * fattConv
                    ' The 2 x 2 rectangle covers the cells to the right of and below the mapped
                    ' point, doing the job of the fast path's extra write at X+1, Y+1. X and Y
                    ' stay fractional, since FillRectangle takes Single coordinates.
                    gx.FillRectangle(sb, X, Y, 2, 2)

                Next r
            Next c
        End With
        ' As in the fast path, the caller's bitmap is disposed and replaced by a clone of the
        ' result, so Newbmp can be disposed afterwards.
        bmp.Dispose()
        bmp = Newbmp.Clone

        With imgRaster
            .Origine.x = xCR
            .Origine.y = yCR

            .FattScalaX = 1 / fattConv
            .FattScalaY = 1 / fattConv
        End With

        Newbmp.Dispose()
        gx.Dispose()
        sb.Dispose()

        Me.ProgBar.Visible = False
        Me.ProgBar.Value = 0

        Call RiattivaControlli()
        System.Windows.Forms.Cursor.Current = Cursors.Default


        GeorefPolinom5gRasterSlow = True

    End Function

End Class

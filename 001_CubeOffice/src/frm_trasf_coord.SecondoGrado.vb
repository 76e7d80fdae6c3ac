' Fits a second-degree polynomial that maps document coordinates to map coordinates by least
' squares, then uses it to resample a raster image into map space. CalcoloCoefPoli2G builds the
' weighted normal equations from the paired points, solves them into the shared array vtnpol2g,
' writes a report file and fills the residual and coefficient lists. FormulePolin2G reads vtnpol2g
' to transform one point in place, so both raster routines rely on the coefficients left by a
' successful fit. Each raster routine maps the image corners to find an output bounding box and
' scale, pushes every source pixel forward into a new bitmap, and then replaces the caller's
' bitmap and the RasterImage origin and scale. Both routines call DoEvents while they run and
' check Interrompi so the user can stop them.
Imports CubeDoc
Imports CubeDoc.Types
Imports System.Drawing.Drawing2D
Imports MappeInternet

Partial Public Class frm_trasf_coord
    Inherits System.Windows.Forms.Form

#Region "TRASFORMAZIONI NON COINCIDENTI"

#Region "TRASFORMAZIONE POLINOMIALE DEL 2° GRADO GEOREFERENZIAZIONE"

    ''' <summary>
    ''' Solves the 12 coefficients a1..a12, where X' = a1 + a2·x + a3·y + a4·x² + a5·y² + a6·x·y and
    ''' Y' uses a7..a12 in the same way. The arrays are used from index 1, so index 0 is ignored in
    ''' every loop. Risolta(10) is true only when the whole run succeeds.
    ''' </summary>
    Private Sub CalcoloCoefPoli2G()

        Dim PtiDOC() As co3d
        Dim PtiMAP() As co3d
        Dim PonderOss() As Single

        Dim k As Short
        Dim NumPt As Short
        Dim A(,), L(,), C(,) As Double
        Dim StaticMatrix As New CalcMatrix

        Dim sgmt As Double     'Scostamento medio
        Dim sgm0 As Double

        Dim XSC As Double
        Dim YSC As Double

        ReDim PtiDOC(CoordRel.GetUpperBound(0))                     'PUNTI MISURA
        ReDim PtiMAP(CoordRel.GetUpperBound(0))                     'PUNTI COORDINATE CARTOGRAFICHE
        ReDim PonderOss(CoordRel.GetUpperBound(0))                  'PONDERAZIONE DELLE OSSERVAZIONI

        Call MemorizzaPuntiCalcolo(PtiDOC, PtiMAP, PonderOss)       'MEMORIZZO COORDINATE
        ' The upper bound is used as the point count because all loops below run from 1 to NumPt.
        NumPt = PtiDOC.GetUpperBound(0)

        ' Each axis has six unknowns, so at least six points are needed. With exactly six points
        ' the 12 equations fit the points exactly and every residual should be near zero.
        If NumPt < 6 Then
            MessageBox.Show(MsgLoader.GetMsg(2313), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        ' Odd rows hold the X equations in columns 1-6 and even rows hold the Y equations in
        ' columns 7-12. The other cells stay zero, so the two axes form independent blocks of one
        ' 12-unknown system.
        ReDim A(NumPt * 2, 12)
        ReDim L(NumPt * 2, 1)

        'FORMAZIONE N EQUAZIONI
        If OpPondBaric.Checked = False Then     'CALCOLO NON PONDERATO

            ' In the unweighted case every weight is forced to 1, which replaces the weights that
            ' MemorizzaPuntiCalcolo stored.
            For k = 1 To NumPt
                PonderOss(k) = 1
            Next

        End If

        'EQUAZIONI IN X
        For k = 1 To NumPt
            ' Row 2k-1 is w·[1, x, y, x², y², xy]. For example, point 3 with x=2, y=5 and w=1
            ' fills row 5 with 1, 2, 5, 4, 25, 10.
            A((k * 2) - 1, 1) = PonderOss(k)
            A((k * 2) - 1, 2) = PtiDOC(k).x * PonderOss(k)
            A((k * 2) - 1, 3) = PtiDOC(k).y * PonderOss(k)
            A((k * 2) - 1, 4) = (PtiDOC(k).x) ^ 2 * PonderOss(k)
            A((k * 2) - 1, 5) = (PtiDOC(k).y) ^ 2 * PonderOss(k)
            A((k * 2) - 1, 6) = PtiDOC(k).x * PtiDOC(k).y * PonderOss(k)
            'EQUAZIONI IN Y
            A((k * 2), 7) = PonderOss(k)
            A((k * 2), 8) = PtiDOC(k).x * PonderOss(k)
            A((k * 2), 9) = PtiDOC(k).y * PonderOss(k)
            A((k * 2), 10) = (PtiDOC(k).x) ^ 2 * PonderOss(k)
            A((k * 2), 11) = (PtiDOC(k).y) ^ 2 * PonderOss(k)
            A((k * 2), 12) = PtiDOC(k).x * PtiDOC(k).y * PonderOss(k)
        Next

        For k = 1 To NumPt
            ' The observations are scaled by the same weight as their rows. Each equation is
            ' therefore multiplied by w, and that factor enters the normal equations as w².
            L((k * 2) - 1, 1) = PtiMAP(k).x * PonderOss(k)
            L((k * 2), 1) = PtiMAP(k).y * PonderOss(k)
        Next

        ' The report is written to georefpoli.rep in the temporary directory and overwrites any
        ' earlier run, because the append flag is False.
        Dim SW As New IO.StreamWriter(ThpTempDir & "\georefpoli.rep", False, System.Text.Encoding.Default)
        FormattedText(SW, MsgLoader.GetMsg(2314), "Arial", 16, "&HFF0000FF", "&HFFFFFFFF", FontStyle.Bold, AllignHor.Sinistra, AllignVert.TestoSoloIn, 2)
        FormattedText(SW, MsgLoader.GetMsg(2315), "Courier New", 10, "&HFF0000FF", "&HFFFFFFFF", FontStyle.Bold, AllignHor.Sinistra, AllignVert.TestoSoloIn, 2)
        Call EmpityRow(SW, 14)
        FormattedText(SW, MsgLoader.GetMsg(2299) & " " & Format(Now, "dd/MM/yyyy"), "Courier New", 10, "&HFF000000", "&HFFFFFFFF", 0, AllignHor.Sinistra, AllignVert.TestoSoloIn, 1)
        FormattedText(SW, MsgLoader.GetMsg(2300) & " " & Format(Now, "HH:mm:ss"), "Courier New", 10, "&HFF000000", "&HFFFFFFFF", 0, AllignHor.Sinistra, AllignVert.TestoSoloIn, 1)
        Call EmpityRow(SW, 10)
        FormattedText(SW, MsgLoader.GetMsg(2301), "Courier New", 12, "&HFF0000FF", "&HFFFFFFFF", FontStyle.Bold, AllignHor.Sinistra, AllignVert.TestoSoloIn, 1)
        FormattedText(SW, MsgLoader.GetMsg(2302), "Courier New", 10, "&HFF0000FF", "&HFFFFFFFF", FontStyle.Bold, AllignHor.Sinistra, AllignVert.TestoSoloIn, 1)
        For k = 1 To NumPt
            FormattedText(SW, vbTab & k.ToString.Trim & ")" & vbTab & MyOutFormat(PtiDOC(k).x, dec_coord, 0) & vbTab & MyOutFormat(PtiDOC(k).y, dec_coord, 0), "Courier New", 10, "&HFF000000", "&HFFFFFFFF", 1, AllignHor.Sinistra, AllignVert.TestoSoloIn, 1)
        Next
        Call EmpityRow(SW, 10)
        FormattedText(SW, MsgLoader.GetMsg(2303), "Courier New", 10, "&HFF0000FF", "&HFFFFFFFF", 1, AllignHor.Sinistra, AllignVert.TestoSoloIn, 1)
        For k = 1 To NumPt
            FormattedText(SW, vbTab & k.ToString.Trim & ")" & vbTab & MyOutFormat(PtiMAP(k).x, dec_coord, 0) & vbTab & MyOutFormat(PtiMAP(k).y, dec_coord, 0), "Courier New", 10, "&HFF000000", "&HFFFFFFFF", 1, AllignHor.Sinistra, AllignVert.TestoSoloIn, 1)
        Next
        Call EmpityRow(SW, 10)

        ReDim C(NumPt * 2, 12)
        ' C is the transpose of A, so A becomes AᵀA and L becomes AᵀL. These are the normal
        ' equations of the least-squares fit.
        C = StaticMatrix.Trasposta(A)
        A = StaticMatrix.MMol(C, A)
        L = StaticMatrix.MMol(C, L)

        ' A pending cancel request is cleared here, and the method leaves before solving with
        ' Risolta(10) unchanged.
        If Annulla = True Then
            Annulla = False
            StaticMatrix = Nothing
            SW.Dispose()
            Exit Sub
        End If

        ' Risolta(10) is cleared before vtnpol2g is rebuilt. A failed solve then leaves the flag
        ' false.
        Risolta(10) = False
        ' vtnpol2g starts out holding AᵀL. LinEqu receives it together with AᵀA, and from this
        ' point the code treats its contents as the solved coefficients.
        ReDim vtnpol2g(12)
        For k = 1 To 12
            vtnpol2g(k) = L(k, 1)
        Next

        ' When LinEqu reports failure, the method shows a warning and leaves with Risolta(10)
        ' still false.
        If Not StaticMatrix.LinEqu(A, vtnpol2g) Then
            MessageBox.Show(MsgLoader.GetMsg(2304), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            StaticMatrix = Nothing
            SW.Dispose()
            Exit Sub
        End If

        FormattedText(SW, MsgLoader.GetMsg(2305), "Courier New", 12, "&HFF0000FF", "&HFFFFFFFF", FontStyle.Bold, AllignHor.Sinistra, AllignVert.TestoSoloIn, 1)
        For k = 1 To 12
            FormattedText(SW, vbTab & "a" & k.ToString.Trim & " = " & MyOutFormat(vtnpol2g(k), "0.0000000", 0), "Courier New", 10, "&HFF000000", "&HFFFFFFFF", 1, AllignHor.Sinistra, AllignVert.TestoSoloIn, 1)
        Next

        Call EmpityRow(SW, 10)
        StaticMatrix = Nothing

        ListScartiPoli.Items.Clear()
        ListCoefPoli.Items.Clear()

        FormattedText(SW, MsgLoader.GetMsg(2311), "Courier New", 12, "&HFF0000FF", "&HFFFFFFFF", 1, AllignHor.Sinistra, AllignVert.TestoSoloIn, 1)

        'CALCOLO SCARTI
        For k = 1 To NumPt
            ' Each residual is the distance between the transformed document point and its map
            ' point. For example, a prediction of (100.3, 200.4) against (100, 200) gives 0.5.
            ' FormulePolin2G overwrites XSC and YSC with the prediction.
            XSC = PtiDOC(k).x
            YSC = PtiDOC(k).y
            Call FormulePolin2G(XSC, YSC)
            sgmt = Math.Sqrt(((PtiMAP(k).x - XSC) ^ 2 + (PtiMAP(k).y - YSC) ^ 2))
            ListScartiPoli.Items.Add(k.ToString.Trim & "  =>  " & MyOutFormat(sgmt, "0.00000000", 0))
            FormattedText(SW, vbTab & "s" & k.ToString.Trim & " = " & MyOutFormat(sgmt, "0.000000000", 0), "Courier New", 10, "&HFF000000", "&HFFFFFFFF", 1, AllignHor.Sinistra, AllignVert.TestoSoloIn, 1)
            sgm0 = sgm0 + sgmt
        Next

        Call EmpityRow(SW, 10)
        ' The figure reported is the plain mean of the distances, sgm0/NumPt. It is not weighted
        ' and not a root mean square.
        FormattedText(SW, vbTab & MsgLoader.GetMsg(2312) & " " & MyOutFormat(sgm0 / NumPt, "0.000000000", 0), "Courier New", 10, "&HFF000000", "&HFFFFFFFF", 1, AllignHor.Sinistra, AllignVert.TestoSoloIn, 1)
        Call EmpityRow(SW, 10)

        'EMISSIONE COEFFICENTI
        For k = 1 To 12
            ListCoefPoli.Items.Add("a" & k.ToString.Trim & " = " & MyOutFormat(vtnpol2g(k), "0.000000", 0))
        Next

        FormattedText(SW, "==============================", "Courier New", 12, "&HFF0000FF", "&HFFFFFFFF", FontStyle.Bold, AllignHor.Sinistra, AllignVert.TestoSoloIn, 1)
        SW.Close()
        SW.Dispose()
        Risolta(10) = True

        If ListScartiPoli.Items.Count > 0 Then ListScartiPoli.SelectedIndex = 0

    End Sub

    ''' <summary>
    ''' Transforms a document point to map coordinates in place with the current vtnpol2g. The
    ''' results go into temporaries first, because Yc still needs the original PtoX. For example,
    ''' with a1=10, a2=1, a9=1 and all other coefficients 0, the point (3,4) becomes (13,4).
    ''' </summary>
    Private Sub FormulePolin2G(ByRef PtoX As Double, ByRef Ptoy As Double)

        Dim Xc, Yc As Double

        Xc = vtnpol2g(1) + (vtnpol2g(2) * PtoX) + (vtnpol2g(3) * Ptoy) + (vtnpol2g(4) * PtoX * PtoX) + (vtnpol2g(5) * Ptoy * Ptoy) + (vtnpol2g(6) * PtoX * Ptoy)
        Yc = vtnpol2g(7) + vtnpol2g(8) * PtoX + vtnpol2g(9) * Ptoy + vtnpol2g(10) * PtoX * PtoX + vtnpol2g(11) * Ptoy * Ptoy + vtnpol2g(12) * PtoX * Ptoy

        PtoX = Xc
        Ptoy = Yc

    End Sub

    ''' <summary>
    ''' Pushes each source pixel forward through the polynomial into a new bitmap, using FastPixel
    ''' direct access. Returns True after replacing bmp and updating the RasterImage origin and
    ''' scale. Returns False on cancel or error, leaving bmp and the RasterImage as they were.
    ''' </summary>
    Private Function GeorefPolinom2gRasterFast(ByRef bmp As Bitmap) As Boolean

        Dim NDoc As CubeDocument = getActiveDocument()
        NDoc.GetLayers()
        Dim EntRast As CubeEntRaster = NDoc.GetEntRaster()

        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        Me.ProgBar.Visible = True
        Me.ProgBar.Value = 0

        'CALCOLO COORDINATE ESTREMI
        Dim vtxY(0 To 4) As co2d

        Dim RasterImage As RasterImage = EntRast.EntRasterByIndex(idImg)

        'COORDINATE PRIMO VERTICE
        vtxY(1).x = RasterImage.Origine.x
        ' The corners are taken as Origine plus pixel offsets, so one source pixel counts as one
        ' document unit.
        vtxY(1).y = RasterImage.Origine.y
        Call FormulePolin2G(vtxY(1).x, vtxY(1).y)

        'COORDINATE SECONDO VERTICE
        vtxY(2).x = RasterImage.Origine.x
        vtxY(2).y = RasterImage.Origine.y + bmp.Height
        Call FormulePolin2G(vtxY(2).x, vtxY(2).y)

        'COORDINATE TERZO VERTICE
        vtxY(3).x = RasterImage.Origine.x + bmp.Width
        vtxY(3).y = RasterImage.Origine.y + bmp.Height
        Call FormulePolin2G(vtxY(3).x, vtxY(3).y)

        'COORDINATE QUARTO VERTICE
        vtxY(4).x = RasterImage.Origine.x + bmp.Width
        vtxY(4).y = RasterImage.Origine.y
        Call FormulePolin2G(vtxY(4).x, vtxY(4).y)


        ' The output box is the min/max of the four transformed corners only. Pixels whose mapped
        ' position falls outside it are dropped when written below.
        Dim XM As Double = vtxY(1).x
        Dim xm0 As Double = vtxY(1).x
        Dim YM As Double = vtxY(1).y
        Dim ym0 As Double = vtxY(1).y

        For K As Short = 2 To 4

            If vtxY(K).x > XM Then XM = vtxY(K).x
            If vtxY(K).x < xm0 Then xm0 = vtxY(K).x
            If vtxY(K).y > YM Then YM = vtxY(K).y
            If vtxY(K).y < ym0 Then ym0 = vtxY(K).y

        Next

        'DETERMINO DIMENSIONI PIANO QUOTATO
        Dim DiagPix As Double = Math.Sqrt((bmp.Width * bmp.Width) + (bmp.Height * bmp.Height))
        ' FattSc is output pixels per map unit, chosen so the output diagonal has as many pixels
        ' as the source diagonal. For example, a 3000×4000 source has a diagonal of 5000; a
        ' 1500×2000 box has a diagonal of 2500, so FattSc is 2 and the output is 3000×4000.
        Dim DiagCM As Double = Math.Sqrt((XM - xm0) ^ 2 + (YM - ym0) ^ 2)

        'DETERMINO FATTORE DI SCALA
        Dim FattSc As Single = DiagPix / DiagCM

        Dim Wmap As Integer = CInt((XM - xm0) * FattSc)
        Dim Hmap As Integer = CInt((YM - ym0) * FattSc)

        ' Both bitmaps must be locked before GetPixel and SetPixel are used. If locking fails, the
        ' source is unlocked and the output bitmap is discarded.
        Dim fastBmp As New FastPixel(bmp)
        Dim bmp2 As New Bitmap(Wmap, Hmap)
        Dim FastBmp2 As New FastPixel(bmp2)

        Try
            fastBmp.LockBits()
            FastBmp2.LockBits()
        Catch ex As Exception
            MessageBox.Show(MsgLoader.GetMsg(2288) & vbCrLf & ex.Message, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Try
                fastBmp.UnlockBits()
            Catch
            End Try
            bmp2.Dispose()
            System.Windows.Forms.Cursor.Current = Cursors.Default
            Return False
        End Try

        Call DisattivaControlli()

        'INIZIO PROCEDURA
        Interrompi = False

        Dim XRIF As Double
        Dim YRIF As Double
        Dim XSC As Single
        Dim YSC As Single

        ' Row K runs from the top of the bitmap, which is why the Y offset below is flipped.
        Dim UltLin As Integer = fastBmp.Height - 1
        Dim UltCol As Integer = fastBmp.Width - 1

        For K As Integer = 0 To UltLin

            ' The progress bar is updated only when the percentage rises, which limits DoEvents
            ' and the cancel check to about 100 calls per run.
            If CInt(K / UltLin * 100) > Me.ProgBar.Value Then
                Me.ProgBar.Value = CInt(K / UltLin * 100)
                Application.DoEvents()
                ' Interrompi is read after DoEvents, so UI events handled there can ask for a
                ' stop. Answering No clears the request and the run goes on.
                If Interrompi = True Then

                    If MessageBox.Show(MsgLoader.GetMsg(2289), MsgLoader.GetMsg(2290), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                        Interrompi = False
                        Me.ProgBar.Visible = False
                        Me.ProgBar.Value = 0
                        Call RiattivaControlli()
                        Try
                            fastBmp.UnlockBits()
                            FastBmp2.UnlockBits()
                        Catch ex As Exception
                            MessageBox.Show(MsgLoader.GetMsg(2291) & vbCrLf & ex.Message, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        End Try
                        FastBmp2.Dispose()
                        bmp2.Dispose()

                        System.Windows.Forms.Cursor.Current = Cursors.Default
                        Return False
                    Else
                        Interrompi = False
                    End If
                End If
            End If

            For J As Integer = 0 To UltCol

                XRIF = RasterImage.Origine.x + J
                ' The top row maps to Origine.y + height and the bottom row to Origine.y + 1,
                ' because image rows grow downward while document Y grows upward.
                YRIF = RasterImage.Origine.y + UltLin + 1 - K
                Call FormulePolin2G(XRIF, YRIF)
                XSC = CSng((XRIF - xm0) * FattSc)
                ' Output rows are also measured down from the box top YM, so larger map Y lands on
                ' smaller row numbers.
                YSC = CSng((YM - YRIF) * FattSc)

                Try
                    ' Each source pixel is written at two diagonal neighbours, which fills some of
                    ' the gaps that forward mapping leaves when the image is stretched.
                    FastBmp2.SetPixel(CInt(XSC + 1), CInt(YSC + 1), fastBmp.GetPixel(J, K))
                    FastBmp2.SetPixel(CInt(XSC), CInt(YSC), fastBmp.GetPixel(J, K))
                Catch ex As System.IndexOutOfRangeException
                    ' An out-of-range pixel is skipped and the rest of the row goes on.
                    Continue For
                Catch ex As System.Exception
                    MessageBox.Show(MsgLoader.GetMsg(2288) & vbCrLf & ex.Message, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Try
                        fastBmp.UnlockBits()
                        FastBmp2.UnlockBits()
                    Catch
                    End Try
                    bmp2.Dispose()
                    Me.ProgBar.Visible = False
                    Me.ProgBar.Value = 0
                    Call RiattivaControlli()
                    System.Windows.Forms.Cursor.Current = Cursors.Default
                    Return False
                End Try

            Next J

        Next K

        Try
            fastBmp.UnlockBits()
            FastBmp2.UnlockBits()

        Catch ex As Exception
            MessageBox.Show(MsgLoader.GetMsg(2288) & vbCrLf & ex.Message, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            bmp2.Dispose()
            Call RiattivaControlli()
            System.Windows.Forms.Cursor.Current = Cursors.Default
            Return False
        End Try

        ' bmp is passed ByRef, so the caller receives a clone of the result. bmp2 can then be
        ' disposed independently.
        bmp.Dispose()
        bmp = CType(bmp2.Clone, Bitmap)

        'CORREZIONE RASTER IMMAGINE
        RasterImage.Origine.x = xm0
        RasterImage.Origine.y = ym0
        RasterImage.FattScalaX = 1 / FattSc
        RasterImage.FattScalaY = 1 / FattSc

        fastBmp.Dispose()
        FastBmp2.Dispose()
        bmp2.Dispose()

        Me.ProgBar.Visible = False
        Call RiattivaControlli()
        System.Windows.Forms.Cursor.Current = Cursors.Default

        Return True

    End Function

    ''' <summary>
    ''' Performs the same forward mapping as the fast variant but uses Bitmap.GetPixel and GDI+
    ''' drawing. It walks the source column by column and paints a small square for every pixel. The
    ''' return values and the final updates to bmp and the RasterImage are the same as in the fast
    ''' variant.
    ''' </summary>
    Private Function GeorefPolinom2gRasterSlow(ByRef bmp As Bitmap) As Boolean

        Dim NDoc As CubeDocument = getActiveDocument()
        NDoc.GetLayers()
        Dim EntRast As CubeEntRaster = NDoc.GetEntRaster()

        Dim ColBrush As New SolidBrush(Color.White)

        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        Me.ProgBar.Visible = True
        Me.ProgBar.Value = 0

        'CALCOLO COORDINATE ESTREMI
        Dim vtxY(0 To 4) As co2d

        Dim RasterImage As RasterImage = EntRast.EntRasterByIndex(idImg)

        'COORDINATE PRIMO VERTICE
        vtxY(1).x = RasterImage.Origine.x
        vtxY(1).y = RasterImage.Origine.y
        Call FormulePolin2G(vtxY(1).x, vtxY(1).y)

        'COORDINATE SECONDO VERTICE
        vtxY(2).x = RasterImage.Origine.x
        vtxY(2).y = RasterImage.Origine.y + bmp.Height
        Call FormulePolin2G(vtxY(2).x, vtxY(2).y)

        'COORDINATE TERZO VERTICE
        vtxY(3).x = RasterImage.Origine.x + bmp.Width
        vtxY(3).y = RasterImage.Origine.y + bmp.Height
        Call FormulePolin2G(vtxY(3).x, vtxY(3).y)

        'COORDINATE QUARTO VERTICE
        vtxY(4).x = RasterImage.Origine.x + bmp.Width
        vtxY(4).y = RasterImage.Origine.y
        Call FormulePolin2G(vtxY(4).x, vtxY(4).y)


        Dim XM As Double = vtxY(1).x
        Dim xm0 As Double = vtxY(1).x
        Dim YM As Double = vtxY(1).y
        Dim ym0 As Double = vtxY(1).y

        For K As Short = 2 To 4

            If vtxY(K).x > XM Then XM = vtxY(K).x
            If vtxY(K).x < xm0 Then xm0 = vtxY(K).x
            If vtxY(K).y > YM Then YM = vtxY(K).y
            If vtxY(K).y < ym0 Then ym0 = vtxY(K).y

        Next

        'DETERMINO DIMENSIONI PIANO QUOTATO
        Dim DiagPix As Double = Math.Sqrt((bmp.Width * bmp.Width) + (bmp.Height * bmp.Height))
        Dim DiagCM As Double = Math.Sqrt((XM - xm0) ^ 2 + (YM - ym0) ^ 2)

        'DETERMINO FATTORE DI SCALA
        Dim FattSc As Single = DiagPix / DiagCM

        Dim Wmap As Integer = CInt((XM - xm0) * FattSc)
        Dim Hmap As Integer = CInt((YM - ym0) * FattSc)

        Call DisattivaControlli()

        'INIZIO PROCEDURA
        Interrompi = False

        Dim bmp2 As New Bitmap(Wmap, Hmap)
        Dim g As Graphics = Graphics.FromImage(bmp2)

        ' The canvas is first filled with the drawing's background colour, so areas no pixel
        ' reaches match the view.
        g.Clear(My.Forms.rito.PicCADPianta.BackColor)

        Dim XRIF As Double
        Dim YRIF As Double
        Dim XSC As Single
        Dim YSC As Single

        Dim UltLin As Integer = bmp.Height - 1
        Dim UltCol As Integer = bmp.Width - 1

        ' Side of the square painted per source pixel, in output pixels. The overlap covers gaps
        ' between neighbouring mapped pixels.
        Const LenSingleSeg As Single = 2

        For K As Integer = 0 To UltCol

            ' Progress here follows columns, because the outer loop runs over K = column.
            If CInt(K / UltCol * 100) > Me.ProgBar.Value Then
                Me.ProgBar.Value = CInt(K / UltCol * 100)
                Application.DoEvents()
                If Interrompi = True Then

                    If MessageBox.Show(MsgLoader.GetMsg(2289), MsgLoader.GetMsg(2290), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                        Interrompi = False
                        Me.ProgBar.Visible = False
                        Me.ProgBar.Value = 0
                        bmp2.Dispose()
                        g.Dispose()
                        ColBrush.Dispose()
                        Call RiattivaControlli()
                        System.Windows.Forms.Cursor.Current = Cursors.Default
                        Return False
                    Else
                        Interrompi = False
                    End If
                End If
            End If


            For J As Integer = 0 To UltLin

                ColBrush.Color = bmp.GetPixel(K, J)

                XRIF = RasterImage.Origine.x + K
                ' J is the row here, so the same vertical flip as in the fast variant uses J.
                YRIF = RasterImage.Origine.y + UltLin + 1 - J
                Call FormulePolin2G(XRIF, YRIF)
                XSC = CSng((XRIF - xm0) * FattSc)
                YSC = CSng((YM - YRIF) * FattSc)

                ' Squares falling partly or wholly outside bmp2 are clipped by GDI+ and do not
                ' raise an error.
                g.FillRectangle(ColBrush, XSC, YSC, LenSingleSeg, LenSingleSeg)

            Next J

        Next K

        ' The caller's bitmap is replaced by a clone so that bmp2 and its Graphics can be released
        ' below.
        bmp.Dispose()
        bmp = CType(bmp2.Clone, Bitmap)

        'CORREZIONE RASTER IMMAGINE
        RasterImage.Origine.x = xm0
        RasterImage.Origine.y = ym0
        RasterImage.FattScalaX = 1 / FattSc
        RasterImage.FattScalaY = 1 / FattSc

        bmp2.Dispose()
        g.Dispose()
        ColBrush.Dispose()

        Me.ProgBar.Visible = False
        Call RiattivaControlli()
        System.Windows.Forms.Cursor.Current = Cursors.Default

        Return True

    End Function

#End Region

#End Region

End Class

' Fits a four-parameter plane transformation from paired origin and destination points by weighted
' least squares. The parameters are two shifts, a1 and a2, and a3 and a4, which fold rotation and
' a single scale together. The file writes a report for the fit and can resample a raster image
' with the result. CalcoloCoefBaric builds the observation equations, solves the normal equations
' through CalcMatrix, stores a1..a4 in the class-level vtnbar array and sets Risolta(8).
' FormuleBaric, the residual loop and both raster methods read vtnbar, so the fit has to run
' first. The two raster methods share the bounding-box set-up and differ in how they write pixels:
' 2×2 Graphics fills column by column, or single FastPixel writes row by row.
Imports CubeDoc
Imports CubeDoc.Types

Partial Public Class frm_trasf_coord
    Inherits System.Windows.Forms.Form

    '-------------------------------------------------------------------------
    '                       TRASFORMAZIONI DI COORDINATE
    '-------------------------------------------------------------------------
    '   TRASFORMAZIONE DI COORDINATE VERSIONE 3.2017.01.07
    '-------------------------------------------------------------------------
    '   Function                                            Sub             Liv     Rev     Data
    '   Calcolo parametri georeferenziazione baricentrica                   3       1       07/01/2017
    '-------------------------------------------------------------------------

#Region "-----(Definizione Proprietà e Metodi PRIVATE della classe)-----"
#End Region

#Region "-----(Procedure e funzioni PRIVATE)-----"
#Region "-----(Baricentrica)-----"
    ''' <summary>
    ''' Fits the four-parameter plane transformation by least squares, writes the report, and fills
    ''' the residual list, the coefficient list and the labels. An early exit before the report is
    ''' opened leaves Risolta(8) as it was; a later one leaves it False.
    ''' </summary>
    Private Sub CalcoloCoefBaric()
        '--------------------------------------------------------------
        ' Parametri:    NES:    numero elementi del sistema
        '               Xp:     coordinata X destinazione punto i-esimo
        '               Yp:     coordinata Y destinazione punto i-esimo
        '               xp:     coordinata X origine punto i-esimo
        '               yp:     coordinata Y origine punto i-esimo
        '               vtnbar: coefficienti incognite
        '--------------------------------------------------------------
        Dim PuntiDest() As co3d
        Dim PuntiOrig() As co3d
        Dim vtest() As Single
        Dim i, NES As Short
        Dim matrA(,), matrT(,) As Double
        Dim matrDest(,) As Double
        Dim mat As CalcMatrix

        mat = New CalcMatrix

        ' The arrays are sized from CoordRel so that MemorizzaPuntiCalcolo can fill them; every
        ' loop below reads indices 1 to NES only and leaves element 0 out.
        ReDim PuntiDest(CoordRel.GetUpperBound(0))
        ReDim PuntiOrig(CoordRel.GetUpperBound(0))
        ReDim vtest(CoordRel.GetUpperBound(0))

        ' Fills origin points, destination points and per-point weights; the weights only matter
        ' when OpPondBaric is checked, since otherwise they are overwritten with 1.
        MemorizzaPuntiCalcolo(PuntiOrig, PuntiDest, vtest)

        ' NES is the upper bound, not the length, because of the 1-based use; an upper bound of 3
        ' means points 1 to 3.
        NES = CShort(PuntiDest.GetUpperBound(0))

        '------------------------------------------------------------
        ' Numero di punti necessario
        '------------------------------------------------------------
        If Not OpCatastale.Checked Then
            ' Each point gives two equations for four unknowns, so two points are the least a
            ' plain fit can solve; the cadastral option demands nine.
            If NES < 2 Then
                MessageBox.Show(MsgLoader.GetMsg(2292), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If

        Else
            If NES < 9 Then
                MessageBox.Show(MsgLoader.GetMsg(2293), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If
        End If

        ' Rows 1..2·NES and columns 1..4 are filled; row 0 and column 0 stay at their zero
        ' default. matrT holds the matching right-hand sides in column 1.
        ReDim matrA(NES * 2, 4)
        ReDim matrT(NES * 2, 1)

        '------------------------------------------------------------
        ' Creo le due matrici equazioni
        '------------------------------------------------------------
        If Not OpPondBaric.Checked Then
            ' With weighting off, every point gets weight 1, so the same row-building code serves
            ' both cases.
            For i = 1 To NES
                vtest(i) = 1
            Next
        End If

        ' The odd row encodes X = a1 + a3·x + a4·y and the even row Y = a2 + a3·y − a4·x, the
        ' formulas FormuleBaric applies. Scaling a row by vtest(i) scales that point's residual,
        ' so its weight enters the normal equations squared; weight 2 counts four times.
        For i = 1 To NES
            matrA(i * 2 - 1, 1) = 1 * vtest(i)
            matrA(i * 2 - 1, 2) = 0
            matrA(i * 2 - 1, 3) = PuntiOrig(i).x * vtest(i)
            matrA(i * 2 - 1, 4) = PuntiOrig(i).y * vtest(i)

            matrA(i * 2, 1) = 0
            matrA(i * 2, 2) = 1 * vtest(i)
            matrA(i * 2, 3) = PuntiOrig(i).y * vtest(i)
            matrA(i * 2, 4) = -PuntiOrig(i).x * vtest(i)
        Next

        ' Right-hand sides get the same weight as their rows, otherwise the weighted equations
        ' would no longer describe the same fit.
        For i = 1 To NES
            matrT(i * 2 - 1, 1) = PuntiDest(i).x * vtest(i)
            matrT(i * 2, 1) = PuntiDest(i).y * vtest(i)
        Next

        Risolta(8) = False
        ' The report goes to a fixed file in the temp directory and is overwritten on every run
        ' (append False) in the system default encoding; BtnRappBaric_Click opens this same path.
        Dim WrtRep As New IO.StreamWriter(ThpTempDir & "\georefbaric.rep", False, System.Text.Encoding.Default)

        'STAMPA DEL RAPPORTO
        If Me.OpCatastale.Checked = False Then
            ' Only the title lines depend on the cadastral option, and that branch writes one
            ' extra heading line.
            FormattedText(WrtRep, MsgLoader.GetMsg(2294), "Arial", 16, "&HFF0000FF", "&HFFFFFFFF", 1, 0, 0, 2)
            FormattedText(WrtRep, MsgLoader.GetMsg(2295), "Courier New", 10, "&HFF0000FF", "&HFFFFFFFF", 1, 0, 0, 1)
        Else
            FormattedText(WrtRep, MsgLoader.GetMsg(2296), "Arial", 16, "&HFF0000FF", "&HFFFFFFFF", 1, 0, 0, 2)
            FormattedText(WrtRep, MsgLoader.GetMsg(2297), "Courier New", 10, "&HFF0000FF", "&HFFFFFFFF", 1, 0, 0, 1)
            FormattedText(WrtRep, MsgLoader.GetMsg(2298), "Courier New", 10, "&HFF0000FF", "&HFFFFFFFF", 1, 0, 0, 1)
        End If

        EmpityRow(WrtRep, 14)

        FormattedText(WrtRep, MsgLoader.GetMsg(2299) & " " & Microsoft.VisualBasic.Format(Microsoft.VisualBasic.Now, "dd/MM/yyyy"), "Courier New", 10, "&HFF000000", "&HFFFFFFFF", 0, 0, 0, 1)
        FormattedText(WrtRep, MsgLoader.GetMsg(2300) & " " & Microsoft.VisualBasic.Format(Microsoft.VisualBasic.Now, "HH:mm:ss"), "Courier New", 10, "&HFF000000", "&HFFFFFFFF", 0, 0, 0, 1)
        EmpityRow(WrtRep, 10)
        FormattedText(WrtRep, MsgLoader.GetMsg(2301), "Courier New", 12, "&HFF0000FF", "&HFFFFFFFF", 1, 0, 0, 1)
        FormattedText(WrtRep, MsgLoader.GetMsg(2302), "Courier New", 10, "&HFF0000FF", "&HFFFFFFFF", 1, 0, 0, 1)
        ' Points are numbered from 1, matching the residual list and the index passed to
        ' EvidenziaPuntoSel.
        For i = 1 To NES
            FormattedText(WrtRep, "" & vbTab & i.ToString.Trim & ")" & vbTab & MyOutFormat(PuntiOrig(i).x, dec_coord, 0) & vbTab & MyOutFormat(PuntiOrig(i).y, dec_coord, 0), "Courier New", 10, "&HFF000000", "&HFFFFFFFF", 1, 0, 0, 1)
        Next

        EmpityRow(WrtRep, 10)
        FormattedText(WrtRep, MsgLoader.GetMsg(2303), "Courier New", 10, "&HFF0000FF", "&HFFFFFFFF", 1, 0, 0, 1)
        For i = 1 To NES
            FormattedText(WrtRep, "" & vbTab & i.ToString.Trim & ")" & vbTab & MyOutFormat(PuntiDest(i).x, dec_coord, 0) & vbTab & MyOutFormat(PuntiDest(i).y, dec_coord, 0), "Courier New", 10, "&HFF000000", "&HFFFFFFFF", 1, 0, 0, 1)
        Next

        EmpityRow(WrtRep, 10)

        '------------------------------------------------------------
        ' Determino le soluzioni con min.quad
        '------------------------------------------------------------
        ReDim matrDest(NES * 2, 4)
        ' Forms the normal equations: matrDest is Aᵀ, matrA becomes AᵀA and matrT becomes Aᵀt,
        ' which reduces the 2·NES equations to four. Aᵀ has to be taken before matrA is
        ' overwritten.
        matrDest = mat.Trasposta(matrA)
        matrA = mat.MMol(matrDest, matrA)
        matrT = mat.MMol(matrDest, matrT)

        ' Annulla is class-level and is checked only here; when set, it is reset for the next run
        ' and the partial report is closed, with Risolta(8) still False.
        If Annulla Then
            Annulla = False
            mat = Nothing
            WrtRep.Dispose()
            Exit Sub
        End If

        ' vtnbar is loaded with Aᵀt as the right-hand side; after LinEqu succeeds, every later
        ' line reads it as the solution a1..a4.
        ReDim vtnbar(4)
        '------------------------------------------------------------
        ' Determino le soluzioni con min.scarto (Introduco i termini
        ' noti)
        '------------------------------------------------------------
        For i = 1 To 4
            vtnbar(i) = matrT(i, 1)
        Next

        ' On failure the run stops with Risolta(8) False, so the report button will not open the
        ' partial file.
        If Not mat.LinEqu(matrA, vtnbar) Then
            MessageBox.Show(MsgLoader.GetMsg(2304), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            mat = Nothing
            WrtRep.Dispose()
            Exit Sub
        End If
        '--------------------------------------------------------------

        FormattedText(WrtRep, MsgLoader.GetMsg(2305), "Courier New", 12, "&HFF0000FF", "&HFFFFFFFF", 1, 0, 0, 1)

        For i = 1 To 4
            FormattedText(WrtRep, vbTab & "a" & i.ToString.Trim & " = " & MyOutFormat(vtnbar(i), "0.0000000", 0), "Courier New", 10, "&HFF000000", "&HFFFFFFFF", 1, 0, 0, 1)
        Next

        EmpityRow(WrtRep, 10)
        FormattedText(WrtRep, MsgLoader.GetMsg(2306), "Courier New", 12, "&HFF0000FF", "&HFFFFFFFF", 1, 0, 0, 1)
        ' a3 = s·cosθ and a4 = s·sinθ, so the scale is √(a3²+a4²); a3 = 0.6 and a4 = 0.8 give
        ' scale 1.0.
        FormattedText(WrtRep, vbTab & MsgLoader.GetMsg(2307) & " " & MyOutFormat(vtnbar(1), dec_mis, 0), "Courier New", 10, "&HFF000000", "&HFFFFFFFF", 1, 0, 0, 1)
        FormattedText(WrtRep, vbTab & MsgLoader.GetMsg(2308) & " " & MyOutFormat(vtnbar(2), dec_mis, 0), "Courier New", 10, "&HFF000000", "&HFFFFFFFF", 1, 0, 0, 1)
        ' Rotation is atan2(a4, a3), which keeps the quadrant. When a3 = 0 a quarter turn with the
        ' sign of a4 is reported. Example: a3 = 0.6 and a4 = 0.8 give θ = 0.9273 rad.
        FormattedText(WrtRep, vbTab & MsgLoader.GetMsg(1428) & " " & MyOutFormat(RadToUAng(Math.Atan2(vtnbar(4), vtnbar(3))), dec_ang, 0), "Courier New", 10, "&HFF000000", "&HFFFFFFFF", 1, 0, 0, 1)
        FormattedText(WrtRep, vbTab & MsgLoader.GetMsg(2309) & " " & MyOutFormat(Math.Sqrt(vtnbar(3) ^ 2 + vtnbar(4) ^ 2), "0.0000000", 0), "Courier New", 10, "&HFF000000", "&HFFFFFFFF", 1, 0, 0, 1)

        EmpityRow(WrtRep, 10)

        '------------------------------------------------------------
        ' Controllo variazione di scala
        '------------------------------------------------------------
        If Math.Sqrt(vtnbar(3) ^ 2 + vtnbar(4) ^ 2) = 0 Then
            ' Zero scale means a3 = a4 = 0, which would send every point to (a1, a2) and make the
            ' raster methods' 1/scale infinite. The run stops after the coefficients have already
            ' gone into the report.
            MessageBox.Show(MsgLoader.GetMsg(2310), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            mat = Nothing
            WrtRep.Dispose()
            Exit Sub
        End If

        '------------------------------------------------------------
        ' Determino scarti
        '------------------------------------------------------------
        Dim sveUx, sveUy, smedia As Double
        Dim sommaScarti As Double

        ' The lists are cleared only after every check has passed, so a failed run leaves the
        ' previous lists in place.
        mat = Nothing
        ListScartiGeoBaric.Items.Clear()
        ListCoefGeoBaric.Items.Clear()
        FormattedText(WrtRep, MsgLoader.GetMsg(2311), "Courier New", 12, "&HFF0000FF", "&HFFFFFFFF", 1, 0, 0, 1)

        ' Each origin point is copied before FormuleBaric because that method transforms its
        ' arguments ByRef in place. The result is then compared with the destination by Euclidean
        ' distance: a prediction of (10.6, 19.2) against (10.9, 19.6) gives 0.5.
        For i = 1 To NES
            sveUx = PuntiOrig(i).x
            sveUy = PuntiOrig(i).y
            FormuleBaric(sveUx, sveUy)
            smedia = Math.Sqrt((PuntiDest(i).x - sveUx) ^ 2 + (PuntiDest(i).y - sveUy) ^ 2)
            ListScartiGeoBaric.Items.Add(i.ToString.Trim & "  =>  " & MyOutFormat(smedia, "0.00000000", 0))
            FormattedText(WrtRep, vbTab & "s" & i.ToString.Trim & " = " & MyOutFormat(smedia, "0.000000000", 0), "Courier New", 10, "&HFF000000", "&HFFFFFFFF", 1, 0, 0, 1)
            sommaScarti += smedia
        Next

        EmpityRow(WrtRep, 10)
        ' This is the plain mean of the distances, not a root mean square; NES is at least 2 here,
        ' so the division is defined.
        FormattedText(WrtRep, vbTab & MsgLoader.GetMsg(2312) & " " & MyOutFormat(sommaScarti / NES, "0.000000000", 0), "Courier New", 10, "&HFF000000", "&HFFFFFFFF", 1, 0, 0, 1)
        '---------Stampa dei coefficienti nella ListCoefGeoBaric
        EmpityRow(WrtRep, 10)

        For i = 1 To 4
            ListCoefGeoBaric.Items.Add("a" & i.ToString.Trim & " = " & MyOutFormat(vtnbar(i), "0.000000", 0))
        Next

        ' The labels show the same shift, rotation and scale as the report, derived with the same
        ' formulas.
        LblDX.Text = MyOutFormat(vtnbar(1), dec_mis, 0)
        LblDY.Text = MyOutFormat(vtnbar(2), dec_mis, 0)

        LblRotaz.Text = MyOutFormat(RadToUAng(Math.Atan2(vtnbar(4), vtnbar(3))), dec_ang, 0)

        LblScala.Text = MyOutFormat(Math.Sqrt(vtnbar(3) ^ 2 + vtnbar(4) ^ 2), "0.000000", 0)

        FormattedText(WrtRep, "==============================", "Courier New", 12, "&HFF0000FF", "&HFFFFFFFF", 1, 0, 0, 1)

        ' Close flushes the file before Risolta(8) is set, so the report button only ever opens a
        ' finished report.
        WrtRep.Close()
        WrtRep.Dispose()

        Risolta(8) = True

        ' Risolta(8) must already be True here: setting SelectedIndex raises SelectedIndexChanged,
        ' whose handler highlights point 1 only when the flag is set.
        If ListScartiGeoBaric.Items.Count > 0 Then ListScartiGeoBaric.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Applies the fitted transformation to one point in place. The temporaries stop the new X from
    ''' feeding into the Y formula. With a1=10, a2=20, a3=0.6 and a4=0.8, the point (1, 0) becomes
    ''' (10.6, 19.2).
    ''' </summary>
    Private Sub FormuleBaric(ByRef PtoX As Double, ByRef PtoY As Double)
        Dim sveX, sveY As Double

        sveX = vtnbar(1) + PtoX * vtnbar(3) + PtoY * vtnbar(4)
        sveY = vtnbar(2) + PtoY * vtnbar(3) - PtoX * vtnbar(4)

        PtoX = sveX
        PtoY = sveY
    End Sub

    ''' <summary>
    ''' Resamples the selected raster by forward mapping: each source pixel is transformed and
    ''' painted as a 2×2 rectangle into a bitmap sized to the transformed bounding box. That bitmap
    ''' then replaces bmp, and the raster's origin and scale are updated. If the user confirms a
    ''' stop, the method returns False and bmp is left unchanged.
    ''' </summary>
    Private Function GeorefBaricentricaRasterSlow(ByRef bmp As Bitmap) As Boolean
        Dim dc As CubeDocument = getActiveDocument()

        Dim newEntRaster As CubeEntRaster

        dc.GetLayers()
        newEntRaster = dc.GetEntRaster()

        Dim i, NewBmpICr, NewBmpIRw As Integer
        Dim VtxOutRel(4), VtxIn As co2d
        Dim fattscala As Double

        Dim xmax, xmin, ymin, ymax As Double
        Dim xcr, yrw As Integer
        Dim x_nw, y_nw As Single

        Dim pennello As New SolidBrush(Color.White)

        Cursor.Current = Cursors.WaitCursor
        ProgBar.Visible = True
        ProgBar.Value = 0

        ' idImg selects the raster entity whose origin and scale are rewritten at the end.
        Dim imgRaster As RasterImage = newEntRaster.EntRasterByIndex(CInt(idImg))

        ' The corners of the image extent, at one document unit per source pixel from Origine, are
        ' transformed. Under rotation they form a tilted quadrilateral, so its axis-aligned
        ' bounding box sets the output extent.
        VtxOutRel(1).x = imgRaster.Origine.x
        VtxOutRel(1).y = imgRaster.Origine.y

        FormuleBaric(VtxOutRel(1).x, VtxOutRel(1).y)

        VtxOutRel(2).x = imgRaster.Origine.x
        VtxOutRel(2).y = imgRaster.Origine.y + bmp.Height

        FormuleBaric(VtxOutRel(2).x, VtxOutRel(2).y)

        VtxOutRel(3).x = imgRaster.Origine.x + bmp.Width
        VtxOutRel(3).y = imgRaster.Origine.y + bmp.Height

        FormuleBaric(VtxOutRel(3).x, VtxOutRel(3).y)

        VtxOutRel(4).x = imgRaster.Origine.x + bmp.Width
        VtxOutRel(4).y = imgRaster.Origine.y

        FormuleBaric(VtxOutRel(4).x, VtxOutRel(4).y)

        xmax = VtxOutRel(1).x
        xmin = VtxOutRel(1).x
        ymax = VtxOutRel(1).y
        ymin = VtxOutRel(1).y

        For i = 2 To 4
            If VtxOutRel(i).x > xmax Then
                xmax = VtxOutRel(i).x
            End If

            If VtxOutRel(i).x < xmin Then
                xmin = VtxOutRel(i).x
            End If

            If VtxOutRel(i).y > ymax Then
                ymax = VtxOutRel(i).y
            End If

            If VtxOutRel(i).y < ymin Then
                ymin = VtxOutRel(i).y
            End If
        Next

        'NUOVA BMP IN USCITA
        fattscala = 1 / Math.Sqrt(vtnbar(3) ^ 2 + vtnbar(4) ^ 2)

        ' fattscala is the inverse of the fitted scale, so the output keeps about one pixel per
        ' source pixel; scale 2 and a 400-unit-wide box give 200 columns.
        NewBmpICr = CInt((xmax - xmin) * fattscala)
        NewBmpIRw = CInt((ymax - ymin) * fattscala)

        DisattivaControlli()
        Interrompi = False

        Dim outBmp As New Bitmap(NewBmpICr, NewBmpIRw)
        Dim outGrf As Graphics = Graphics.FromImage(outBmp)
        ' Output pixels that no source pixel reaches keep the drawing's background colour, which
        ' fills the empty corners left by rotation.
        outGrf.Clear(rito.PicCADPianta.BackColor)

        ' The size variables are reused as the last source column and row indices, because the
        ' output size is already fixed in outBmp.
        NewBmpIRw = bmp.Height - 1
        NewBmpICr = bmp.Width - 1

        For xcr = 0 To NewBmpICr
            ' Progress counts columns in percent and updates only when the whole percent grows.
            ' DoEvents, which lets a stop request set Interrompi, therefore runs about a hundred
            ' times rather than once per column.
            If CInt((xcr / NewBmpICr) * 100) > ProgBar.Value Then
                ProgBar.Value = CInt((xcr / NewBmpICr) * 100)
                Application.DoEvents()

                If Interrompi Then
                    ' Yes frees everything and returns with bmp untouched; No clears the flag and
                    ' carries on.
                    If MessageBox.Show(MsgLoader.GetMsg(2289), MsgLoader.GetMsg(2290), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                        Interrompi = False
                        ProgBar.Visible = False
                        ProgBar.Value = 0
                        outBmp.Dispose()
                        outGrf.Dispose()
                        pennello.Dispose()
                        RiattivaControlli()
                        Cursor.Current = Cursors.Default
                        Return False
                    Else
                        Interrompi = False
                    End If
                End If
            End If

            For yrw = 0 To NewBmpIRw
                pennello.Color = bmp.GetPixel(xcr, yrw)
                ' Source row 0 is the top of the image, so rows are flipped: with height 100, row
                ' 0 maps to Origine.y + 100, the upper edge.
                VtxIn.x = imgRaster.Origine.x + xcr
                VtxIn.y = imgRaster.Origine.y + NewBmpIRw + 1 - yrw

                FormuleBaric(VtxIn.x, VtxIn.y)

                ' Output coordinates are measured from the box's left edge and down from its top
                ' (ymax), then scaled to pixels. The 2×2 fill covers the gaps that forward mapping
                ' leaves between transformed pixels.
                x_nw = CSng((VtxIn.x - xmin) * fattscala)
                y_nw = CSng((ymax - VtxIn.y) * fattscala)
                outGrf.FillRectangle(pennello, x_nw, y_nw, 2, 2)
            Next
        Next

        ' bmp is ByRef, so the caller's bitmap is disposed and replaced with a copy; a copy is
        ' needed because outBmp is disposed below.
        bmp.Dispose()
        bmp = CType(outBmp.Clone(), Bitmap)

        ' The new origin is the box's lower-left corner, and each output pixel spans 1/fattscala
        ' units, which is the fitted scale.
        imgRaster.Origine.x = xmin
        imgRaster.Origine.y = ymin
        imgRaster.FattScalaX = CSng(1 / fattscala)
        imgRaster.FattScalaY = CSng(1 / fattscala)

        outBmp.Dispose()
        outGrf.Dispose()
        pennello.Dispose()

        ProgBar.Visible = False
        RiattivaControlli()
        Cursor.Current = Cursors.Default

        Return True
    End Function

    '************************************************
    Private Function GeorefBaricentricaRasterFast(ByRef bmp As Bitmap) As Boolean
        Dim dc As CubeDocument = getActiveDocument()

        Dim newEntRaster As CubeEntRaster

        dc.GetLayers()
        newEntRaster = dc.GetEntRaster()

        Dim i, NewBmpICr, NewBmpIRw As Integer
        Dim VtxOutRel(4), VtxIn As co2d
        Dim fattscala As Double

        Dim xmax, xmin, ymin, ymax As Double
        Dim xcr, yrw As Integer
        Dim x_nw, y_nw As Single
        Cursor.Current = Cursors.WaitCursor
        ProgBar.Visible = True
        ProgBar.Value = 0

        Dim imgRaster As RasterImage = newEntRaster.EntRasterByIndex(CInt(idImg))

        VtxOutRel(1).x = imgRaster.Origine.x
        VtxOutRel(1).y = imgRaster.Origine.y

        FormuleBaric(VtxOutRel(1).x, VtxOutRel(1).y)

        VtxOutRel(2).x = imgRaster.Origine.x
        VtxOutRel(2).y = imgRaster.Origine.y + bmp.Height

        FormuleBaric(VtxOutRel(2).x, VtxOutRel(2).y)

        VtxOutRel(3).x = imgRaster.Origine.x + bmp.Width
        VtxOutRel(3).y = imgRaster.Origine.y + bmp.Height

        FormuleBaric(VtxOutRel(3).x, VtxOutRel(3).y)

        VtxOutRel(4).x = imgRaster.Origine.x + bmp.Width
        VtxOutRel(4).y = imgRaster.Origine.y

        FormuleBaric(VtxOutRel(4).x, VtxOutRel(4).y)

        xmax = VtxOutRel(1).x
        xmin = VtxOutRel(1).x
        ymax = VtxOutRel(1).y
        ymin = VtxOutRel(1).y

        For i = 2 To 4
            If VtxOutRel(i).x > xmax Then
                xmax = VtxOutRel(i).x
            End If

            If VtxOutRel(i).x < xmin Then
                xmin = VtxOutRel(i).x
            End If

            If VtxOutRel(i).y > ymax Then
                ymax = VtxOutRel(i).y
            End If

            If VtxOutRel(i).y < ymin Then
                ymin = VtxOutRel(i).y
            End If
        Next

        '---OTTIMIZZATIONE--NUOVO METODO FAST PIXEL

        '****DEFINIZIONE BMP USCITA
        fattscala = 1 / Math.Sqrt(vtnbar(3) ^ 2 + vtnbar(4) ^ 2)

        NewBmpICr = CInt((xmax - xmin) * fattscala)
        NewBmpIRw = CInt((ymax - ymin) * fattscala)

        Dim FastP1 As New FastPixel(bmp)
        Dim outBmp As New Bitmap(NewBmpICr, NewBmpIRw)
        Dim FastP2 As New FastPixel(outBmp)

        ' Both bitmaps must be locked before GetPixel and SetPixel. If locking fails, FastP1 is
        ' unlocked in case it was locked, ignoring errors, and controls have not been disabled
        ' yet, so none need re-enabling.
        Try
            FastP1.LockBits()
            FastP2.LockBits()
        Catch ex As Exception
            MessageBox.Show(MsgLoader.GetMsg(2288) & Chr(13) & Chr(10) & ex.Message, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Try
                FastP1.UnlockBits()
            Catch
            End Try
            outBmp.Dispose()
            Cursor.Current = Cursors.Default
            Return False
        End Try
        DisattivaControlli()
        Interrompi = False

        NewBmpIRw = FastP1.Height - 1
        NewBmpICr = FastP1.Width - 1


        For yrw = 0 To NewBmpIRw
            ' Progress here counts rows, following the row-major walk.
            If CInt((yrw / NewBmpIRw) * 100) > ProgBar.Value Then
                ProgBar.Value = CInt((yrw / NewBmpIRw) * 100)
                Application.DoEvents()
                If Interrompi Then
                    If MessageBox.Show(MsgLoader.GetMsg(2289), MsgLoader.GetMsg(2290), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                        Interrompi = False
                        ProgBar.Visible = False
                        ProgBar.Value = 0
                        RiattivaControlli()
                        Try
                            FastP1.UnlockBits()
                            FastP2.UnlockBits()
                        Catch exU As Exception
                            MessageBox.Show(MsgLoader.GetMsg(2291) & Chr(13) & Chr(10) & exU.Message, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        End Try
                        FastP2.Dispose()
                        outBmp.Dispose()
                        Cursor.Current = Cursors.Default
                        Return False
                    Else
                        Interrompi = False
                    End If
                End If
            End If

            For xcr = 0 To NewBmpICr
                VtxIn.x = imgRaster.Origine.x + xcr
                ' The same vertical flip as in the slow method: the source top row maps to the
                ' upper edge of the extent.
                VtxIn.y = imgRaster.Origine.y + NewBmpIRw + 1 - yrw

                FormuleBaric(VtxIn.x, VtxIn.y)

                ' Targets are rounded with CInt. Points at the far edge of the box can round to
                ' the output width or height, which lies outside outBmp and is skipped below.
                x_nw = CSng((VtxIn.x - xmin) * fattscala)
                y_nw = CSng((ymax - VtxIn.y) * fattscala)
                Try
                    FastP2.SetPixel(CInt(x_nw), CInt(y_nw), FastP1.GetPixel(xcr, yrw))
                Catch ex1 As IndexOutOfRangeException
                    ' A target falling outside outBmp is skipped and the rest of the row goes on.
                    Continue For
                Catch ex3 As Exception
                    MessageBox.Show(MsgLoader.GetMsg(2288) & Chr(13) & Chr(10) & ex3.Message, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    ' Any other error abandons the run and leaves the caller's bitmap untouched.
                    Try
                        FastP1.UnlockBits()
                        FastP2.UnlockBits()
                    Catch
                    End Try
                    outBmp.Dispose()
                    ProgBar.Visible = False
                    ProgBar.Value = 0
                    RiattivaControlli()
                    Cursor.Current = Cursors.Default
                    Return False
                End Try
            Next

        Next

        Try
            ' The bits must be unlocked before the bitmap is copied; if unlocking fails, the
            ' caller's bmp is kept.
            FastP1.UnlockBits()
            FastP2.UnlockBits()
        Catch ex3 As Exception
            MessageBox.Show(MsgLoader.GetMsg(2288) & Chr(13) & Chr(10) & ex3.Message, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            outBmp.Dispose()

            Cursor.Current = Cursors.Default
            Return False
        End Try

        ' The caller's bitmap is disposed and replaced with a copy of the result, as in the slow
        ' method, before outBmp is released.
        bmp.Dispose()
        bmp = CType(outBmp.Clone(), Bitmap)

        imgRaster.Origine.x = xmin
        imgRaster.Origine.y = ymin
        imgRaster.FattScalaX = CSng(1 / fattscala)
        imgRaster.FattScalaY = CSng(1 / fattscala)

        FastP1.Dispose()
        FastP2.Dispose()
        outBmp.Dispose()

        ProgBar.Visible = False
        RiattivaControlli()
        Cursor.Current = Cursors.Default
        Return True

    End Function


#End Region

    ''' <summary>
    ''' The report opens only after a complete fit; a failed fit, or one never run, shows a warning
    ''' instead of a possibly partial file.
    ''' </summary>
    Private Sub BtnRappBaric_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnRappBaric.Click

        If Risolta(8) Then
            VisualizzaRaporto(ThpTempDir & "\georefbaric.rep")
        Else
            MessageBox.Show(MsgLoader.GetMsg(2285), MsgLoader.GetMsg(2286), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If
    End Sub

    Private Sub ListScartiGeoBaric_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ListScartiGeoBaric.SelectedIndexChanged
        Dim indice As Short

        ' Converts the zero-based list position to the 1-based point number; with no selection
        ' SelectedIndex is −1, which gives 0.
        indice = CShort(ListScartiGeoBaric.SelectedIndex + 1)

        If Risolta(8) Then
            EvidenziaPuntoSel(indice)
        End If
    End Sub

    '-----------------------------------------------------
    ' Conversione coordinate polinomiali
    '-----------------------------------------------------
    Private Sub BtnCalcPoli_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnCalcPoli.Click
        ' Runs only the fit for the checked degree; if no degree is checked, nothing happens.
        If OpPoli2G.Checked Then
            CalcoloCoefPoli2G()
        ElseIf OpPoli3G.Checked Then
            CalcoloCoefPoli3G()
        ElseIf OpPoli4G.Checked Then
            CalcoloCoefPoli4G()
        ElseIf OpPoli5G.Checked Then
            CalcoloCoefPoli5G()
        End If
    End Sub

    Private Sub BtnRappPoli_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnRappPoli.Click
        ' All degrees share one report file, so any one of the four polynomial flags is enough to
        ' open it.
        If Risolta(10) Or Risolta(11) Or Risolta(12) Or Risolta(15) Then
            VisualizzaRaporto(ThpTempDir & "\georefpoli.rep")
        Else
            MessageBox.Show(MsgLoader.GetMsg(2285), MsgLoader.GetMsg(2286), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If
    End Sub

    ''' <summary>
    ''' Changing degree invalidates every polynomial result and clears both lists, so results from
    ''' another degree are never shown as current. CheckedChanged also fires for the button being
    ''' cleared, so a switch can run a reset twice, with the same effect.
    ''' </summary>
    Private Sub OpPoli2G_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles OpPoli2G.CheckedChanged
        Risolta(10) = False
        Risolta(11) = False
        Risolta(12) = False
        Risolta(15) = False
        ListScartiPoli.Items.Clear()
        ListCoefPoli.Items.Clear()
    End Sub

    Private Sub OpPoli3G_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles OpPoli3G.CheckedChanged
        Risolta(10) = False
        Risolta(11) = False
        Risolta(12) = False
        Risolta(15) = False
        ListScartiPoli.Items.Clear()
        ListCoefPoli.Items.Clear()
    End Sub

    Private Sub OpPoli4G_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles OpPoli4G.CheckedChanged
        Risolta(10) = False
        Risolta(11) = False
        Risolta(12) = False
        Risolta(15) = False
        ListScartiPoli.Items.Clear()
        ListCoefPoli.Items.Clear()
    End Sub

    Private Sub OpPoli5G_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles OpPoli5G.CheckedChanged
        Risolta(10) = False
        Risolta(11) = False
        Risolta(12) = False
        Risolta(15) = False
        ListScartiPoli.Items.Clear()
        ListCoefPoli.Items.Clear()
    End Sub

#End Region
End Class

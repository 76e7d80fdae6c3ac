' Raster utilities for the active CubeDoc document. Bitmaps passed ByRef are edited in place:
' rotate, crop, resize and flatten onto a background. Other methods work on the document's raster
' collection: reordering with an undo record, transparency by colour, and merging two rasters.
' ElaboraCadenti fills 1-based parallel arrays of relative and absolute point coordinates, and
' NuoveCoordinateProposte reads arrays laid out the same way to propose a new absolute point.
' StringPreview and BitmapPreview are inverses that convert between a bitmap and Base64 text
' through the private ByteArrayFromBitmap and BitmapFromByteArray pair. The file also acquires
' scanner images through WIA, reads EXIF position data, and reports most errors with MessageBox
' texts from MsgLoader.
Imports System.io
Imports System.Text.Encoding
Imports LevDan.Exif
Imports System.Math
Imports CubeDoc
Imports CubeDoc.Types

''' <summary>
''' Declares no fields, so every method works only on its arguments or on getActiveDocument, and any
''' instance behaves the same as another.
''' </summary>
Public Class CalcRaster

#Region "Varie"


    ''' <summary>
    ''' Ruota l'immagine specificata di un angolo assegnato.
    ''' </summary>
    ''' <param name="bmp">Immagine da ruotare.</param>
    ''' <param name="Rotaz">Angolo di rotazione in radianti.</param>
    ''' <param name="Sfondo">Colore di sfondo.</param>
    ''' <param name="Dbp1">Output: spostamento in pixels sulla x dell'immagine.</param>
    ''' <param name="Dhp1">Output: spostamento in pixels sulla y dell'immagine.</param>
    Public Sub RuotaImmagine(ByRef bmp As Bitmap, ByVal Rotaz As Double, ByVal Sfondo As Color, Optional ByRef Dbp1 As Integer = 0, Optional ByRef Dhp1 As Integer = 0)
        ' Draws the source onto a new bitmap sized to the rotated bounding box, then hands that
        ' back through bmp; the caller's original bitmap is disposed on success.
        Dim LatoBm, AltBm As Integer
        Dim bmp1 As Bitmap
        Dim gBmp As Graphics

        ' Bounding box of the rotated rectangle, for example 100x50 at PI/2 gives 50x100 and at
        ' PI/4 gives 106x106 (100*0.7071 + 50*0.7071 = 106.07, rounded by CInt).
        LatoBm = CInt((Abs(bmp.Width * Math.Cos(rotaz)) + Abs(bmp.Height * Math.Sin(rotaz))))
        AltBm = CInt((Abs(bmp.Width * Math.Sin(rotaz)) + Abs(bmp.Height * Math.Cos(rotaz))))

        Try

            bmp1 = New Bitmap(LatoBm, AltBm)
            gBmp = Graphics.FromImage(bmp1)
            gBmp.Clear(Sfondo)
            ' The translate, rotate and translate-back sequence makes the rotation pivot on the
            ' centre of the new bitmap; RotateTransform takes degrees, hence the conversion from
            ' radians.
            gBmp.TranslateTransform(CSng(LatoBm / 2), CSng(AltBm / 2))
            gBmp.RotateTransform(CSng((Rotaz * 180) / PI))
            gBmp.TranslateTransform(CSng(-LatoBm / 2), CSng(-AltBm / 2))

            ' Placing the source centred in the larger canvas makes it turn about its own centre.
            gBmp.DrawImage(bmp, CInt((LatoBm - bmp.Width) / 2), CInt((AltBm - bmp.Height) / 2), bmp.Width, bmp.Height)

            gBmp.ResetTransform()

            ' Rotated position of the source corner (-Width/2, Height/2) about the centre, shifted
            ' by half the new size, with the y term negated; for 100x50 at PI/2: Dbp1 = -50*0 -
            ' 25*1 + 25 = 0 and Dhp1 = 50*1 - 25*0 + 50 = 100.
            Dbp1 = CInt(((-bmp.Width / 2) * Math.Cos(Rotaz)) - ((bmp.Height / 2) * Math.Sin(Rotaz)) + LatoBm / 2)
            Dhp1 = CInt((bmp.Width / 2) * Math.Sin(Rotaz) - (bmp.Height / 2) * Math.Cos(Rotaz) + AltBm / 2)

            ' The original bmp is disposed before being replaced, and a clone is returned so the
            ' working bitmap can be disposed independently.
            gBmp.Dispose()
            bmp.Dispose()
            bmp = CType(bmp1.Clone, Bitmap)
            bmp1.Dispose()
        Catch ex As Exception
            MessageBox.Show(MsgLoader.GetMsg(2085) + vbCrLf + ex.Message, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' On any failure the caller still gets a usable, blank 100x100 bitmap in bmp.
            bmp = New Bitmap(100, 100)
        End Try
    End Sub


    ''' <summary>
    ''' Ritaglia l'immagine compresa entro due punti specificati
    ''' </summary>
    ''' <param name="bmp">Immagine da ritagliare.</param>
    ''' <param name="P1">Punto 1.</param>
    ''' <param name="P2">Punto 2.</param>
    ''' <param name="Sfondo">Colore di sfondo.</param>
    Public Sub RitagliaImmagine(ByRef bmp As Bitmap, ByVal P1 As Point, ByVal P2 As Point, ByVal Sfondo As Color)
        ' Copies the rectangle from P1 to P2 into a new bitmap of exactly that size and returns it
        ' through bmp.
        Dim Rect1, Rect2 As Rectangle
        Dim bmp1 As Bitmap
        Dim gBmp As Graphics


        ' Created outside the Try, so P2 must be greater than P1 on both axes: a zero or negative
        ' size makes the Bitmap constructor throw to the caller.
        bmp1 = New Bitmap(P2.X - P1.X, P2.Y - P1.Y)

        Try
            gBmp = Graphics.FromImage(bmp1)
            gBmp.Clear(Sfondo)

            ' Rect2 is the source area and Rect1 the destination; with P1=(10,20) and P2=(110,70)
            ' a 100x50 block starting at (10,20) lands at (0,0). Parts outside the source stay in
            ' the background colour.
            Rect2.X = P1.X
            Rect2.Y = P1.Y
            Rect2.Width = P2.X - P1.X
            Rect2.Height = P2.Y - P1.Y

            Rect1.X = 0
            Rect1.Y = 0
            Rect1.Width = P2.X - P1.X
            Rect1.Height = P2.Y - P1.Y

            gBmp.DrawImage(bmp, Rect1, Rect2, GraphicsUnit.Pixel)

            gBmp.Dispose()
            bmp.Dispose()
            bmp = CType(bmp1.Clone, Bitmap)
        Catch ex As Exception
            MessageBox.Show(MsgLoader.GetMsg(2086) + vbCrLf + ex.Message, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
        ' Disposed on both paths: after success the caller already holds a clone.
        bmp1.Dispose()

    End Sub

    Public Sub RidimensionaImmagine(ByRef bmp As Bitmap, ByVal Fact As Double, ByVal Sfondo As Color)
        ' Scales the whole image by Fact and returns the result through bmp, disposing the
        ' original on success.
        Dim Rect1, Rect2 As Rectangle
        Dim bmp1 As Bitmap
        Dim gBmp As Graphics

        ' For example a 200x100 image with Fact 0.5 becomes 100x50; Fact must give at least one
        ' pixel on each side or the constructor throws outside the Try.
        bmp1 = New Bitmap(CInt(bmp.Width * Fact), CInt(bmp.Height * Fact))

        Try
            gBmp = Graphics.FromImage(bmp1)
            gBmp.Clear(Sfondo)

            Rect2.X = 0
            Rect2.Y = 0
            Rect2.Width = bmp.Width
            Rect2.Height = bmp.Height

            Rect1.X = 0
            Rect1.Y = 0
            Rect1.Width = CInt(bmp.Width * Fact)
            Rect1.Height = CInt(bmp.Height * Fact)

            ' Source rectangle is the full image and destination the scaled size, so GDI+
            ' stretches in one DrawImage call.
            gBmp.DrawImage(bmp, Rect1, Rect2, GraphicsUnit.Pixel)

            gBmp.Dispose()
            bmp.Dispose()
            bmp = CType(bmp1.Clone, Bitmap)
        Catch ex As Exception
            MessageBox.Show(MsgLoader.GetMsg(2087) + vbCrLf + ex.Message, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
        bmp1.Dispose()
    End Sub

    Public Function ElaboraCadenti(ByRef NumVC As Short, ByRef CoordAssX() As Double, ByRef CoordAssY() As Double, ByRef CoordAssZ() As Double, ByRef CoordRelX() As Double, ByRef CoordRelY() As Double, ByRef CoordRelZ() As Double, ByRef PesiPti() As Single, ByRef VettPuntiCont() As String) As Boolean
        ' For each selected plan entity, takes the segment from Vertex(1) to Vertex(2) and appends
        ' two points. Each point has a relative position (the endpoint itself) and an absolute
        ' position on an axis-aligned segment of the same length centred on the segment midpoint.
        ' It then scales the absolute X and Y by ratios taken from Vertex(0).z. Returns False,
        ' with the arrays still filled, when there are too few points or a ratio is missing.
        Dim EntDp As CubeEntDisPianta
        Dim Dt As Disegno
        Dim Cont As Integer
        Dim DeltaYX, DeltaXX, AzimutX, Dxy, scalaSelezXY, scalaSelezZ As Double
        Dim cad As New ThpCAD
        '-------
        NumVC = 0

        ' NumVC is reset above, but the arrays are only grown with ReDim Preserve, so callers
        ' should pass them empty or expect stale elements beyond NumVC to be cut off.
        EntDp = getActiveDocument.GetEntDisPianta

        '---calcolo delle spire parallele al piano xy
        ' e dei punti sommitali
        For Cont = 1 To EntDp.GetCount
            ' Entities are indexed from 1 up to GetCount.
            Dt = EntDp.EntDisPiantaByIndex(Cont)
            If Dt.Sel Then
                ' The selection flag is cleared on each processed entity, whatever result the
                ' function later returns.
                Dt.Sel = False
                '---calcolo lunghezza del segmento proiettato sul piano xy
                DeltaXX = Dt.Vertex(2).x - Dt.Vertex(1).x
                DeltaYX = Dt.Vertex(2).y - Dt.Vertex(1).y
                ' cad.Azimut writes the direction of the segment into AzimutX; Dxy is its length
                ' projected on the xy plane.
                Call cad.Azimut(DeltaXX, DeltaYX, AzimutX)
                Dxy = Sqrt(DeltaXX * DeltaXX + DeltaYX * DeltaYX)
                ' VB gives And priority over Or, so this tests two azimuth bands, [PI/4, 3PI/4) or
                ' [5PI/4, 7PI/4); those segments feed scalaSelezZ and are laid out along X, and
                ' all the others feed scalaSelezXY and are laid out along Y.
                If AzimutX >= PI / 4 And AzimutX < ((3 * PI) / 4) Or AzimutX >= ((5 * PI) / 4) And AzimutX < ((7 * PI) / 4) Then
                    ' Only a positive z contributes; the running value is averaged pairwise, so
                    ' ratios 2, 4, 6 give (2+4)/2 = 3, then (3+6)/2 = 4.5, weighting later
                    ' segments more.
                    If Dt.Vertex(0).z > 0 Then
                        If scalaSelezZ = 0 Then
                            scalaSelezZ = Dt.Vertex(0).z / Dxy
                        Else
                            scalaSelezZ = (scalaSelezZ + Dt.Vertex(0).z / Dxy) / 2
                        End If
                    End If
                    ' Vertex(0).z is zeroed after being read, whether or not it contributed.
                    Dt.Vertex(0).z = 0
                    NumVC = NumVC + 1
                    ' ReDim Preserve with upper bound NumVC keeps index 0 unused, so every array
                    ' is 1-based; the Z arrays are grown but not assigned here.
                    ReDim Preserve CoordAssX(NumVC), CoordAssY(NumVC), CoordAssZ(NumVC), CoordRelX(NumVC), CoordRelY(NumVC), CoordRelZ(NumVC), PesiPti(NumVC), VettPuntiCont(NumVC)
                    CoordRelX(NumVC) = Dt.Vertex(1).x
                    CoordRelY(NumVC) = Dt.Vertex(1).y
                    ' The two endpoints are placed Dxy/2 to each side of the midpoint on X; which
                    ' one goes left depends on whether AzimutX is below PI. Endpoints (0,0) and
                    ' (6,8) give Dxy = 10 and midpoint (3,4), so absolute points (-2,4) and (8,4)
                    ' in one order or the other.
                    If AzimutX < PI Then
                        CoordAssX(NumVC) = (Dt.Vertex(1).x + Dt.Vertex(2).x) / 2 - Dxy / 2
                    Else
                        CoordAssX(NumVC) = (Dt.Vertex(1).x + Dt.Vertex(2).x) / 2 + Dxy / 2
                    End If
                    CoordAssY(NumVC) = (Dt.Vertex(1).y + Dt.Vertex(2).y) / 2
                    PesiPti(NumVC) = 1
                    VettPuntiCont(NumVC) = "Punto generico" + NumVC.ToString.Trim
                    NumVC = NumVC + 1
                    ReDim Preserve CoordAssX(NumVC), CoordAssY(NumVC), CoordAssZ(NumVC), CoordRelX(NumVC), CoordRelY(NumVC), CoordRelZ(NumVC), PesiPti(NumVC), VettPuntiCont(NumVC)
                    CoordRelX(NumVC) = Dt.Vertex(2).x
                    CoordRelY(NumVC) = Dt.Vertex(2).y
                    If AzimutX < PI Then
                        CoordAssX(NumVC) = (Dt.Vertex(1).x + Dt.Vertex(2).x) / 2 + Dxy / 2
                    Else
                        CoordAssX(NumVC) = (Dt.Vertex(1).x + Dt.Vertex(2).x) / 2 - Dxy / 2
                    End If
                    CoordAssY(NumVC) = (Dt.Vertex(1).y + Dt.Vertex(2).y) / 2
                    PesiPti(NumVC) = 1
                    VettPuntiCont(NumVC) = "Punto generico" + NumVC.ToString.Trim
                Else
                    ' Same as above, but the pair is laid out vertically: X is the midpoint and Y
                    ' is shifted by Dxy/2.
                    If Dt.Vertex(0).z > 0 Then
                        If scalaSelezXY = 0 Then
                            scalaSelezXY = Dt.Vertex(0).z / Dxy
                        Else
                            scalaSelezXY = (scalaSelezXY + Dt.Vertex(0).z / Dxy) / 2
                        End If
                    End If
                    Dt.Vertex(0).z = 0
                    NumVC = NumVC + 1
                    ReDim Preserve CoordAssX(NumVC), CoordAssY(NumVC), CoordAssZ(NumVC), CoordRelX(NumVC), CoordRelY(NumVC), CoordRelZ(NumVC), PesiPti(NumVC), VettPuntiCont(NumVC)
                    CoordRelX(NumVC) = Dt.Vertex(1).x
                    CoordRelY(NumVC) = Dt.Vertex(1).y
                    CoordAssX(NumVC) = (Dt.Vertex(1).x + Dt.Vertex(2).x) / 2
                    ' The open interval (PI/2, 3PI/2) decides which endpoint goes up; the second
                    ' point uses the opposite sign so the pair keeps length Dxy.
                    If AzimutX > PI / 2 And AzimutX < ((3 * PI) / 2) Then
                        CoordAssY(NumVC) = (Dt.Vertex(1).y + Dt.Vertex(2).y) / 2 + Dxy / 2
                    Else
                        CoordAssY(NumVC) = (Dt.Vertex(1).y + Dt.Vertex(2).y) / 2 - Dxy / 2
                    End If
                    PesiPti(NumVC) = 1
                    VettPuntiCont(NumVC) = "Punto generico" + NumVC.ToString.Trim
                    NumVC = NumVC + 1
                    ReDim Preserve CoordAssX(NumVC), CoordAssY(NumVC), CoordAssZ(NumVC), CoordRelX(NumVC), CoordRelY(NumVC), CoordRelZ(NumVC), PesiPti(NumVC), VettPuntiCont(NumVC)
                    CoordRelX(NumVC) = Dt.Vertex(2).x
                    CoordRelY(NumVC) = Dt.Vertex(2).y
                    CoordAssX(NumVC) = (Dt.Vertex(1).x + Dt.Vertex(2).x) / 2
                    If AzimutX > PI / 2 And AzimutX < ((3 * PI) / 2) Then
                        CoordAssY(NumVC) = (Dt.Vertex(1).y + Dt.Vertex(2).y) / 2 - Dxy / 2
                    Else
                        CoordAssY(NumVC) = (Dt.Vertex(1).y + Dt.Vertex(2).y) / 2 + Dxy / 2
                    End If
                    PesiPti(NumVC) = 1
                    VettPuntiCont(NumVC) = "Punto generico" + NumVC.ToString.Trim
                End If
            End If
        Next

        ' Each selected segment adds two points, so fewer than 4 means fewer than two segments;
        ' each scale stays 0 when no segment in its band had a positive z.
        If NumVC < 4 Then
            MessageBox.Show(MsgLoader.GetMsg(2088), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            cad = Nothing
            Return False
        ElseIf scalaSelezZ = 0 Then
            MessageBox.Show(MsgLoader.GetMsg(2089), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            cad = Nothing
            Return False
        ElseIf scalaSelezXY = 0 Then
            MessageBox.Show(MsgLoader.GetMsg(2090), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            cad = Nothing
            Return False
        Else
            ' X is scaled by scalaSelezZ and Y by scalaSelezXY, from index 1 to NumVC.
            For Cont = 1 To NumVC
                CoordAssX(Cont) = CoordAssX(Cont) * scalaSelezZ
                CoordAssY(Cont) = CoordAssY(Cont) * scalaSelezXY
            Next
            cad = Nothing
            Return True
        End If

    End Function

    ''' <summary>
    ''' Elimina eventuali impostazioni di trasparenza aggiungendo un nuovo colore di sfondo.
    ''' </summary>
    ''' <param name="bmp">Immagine in cui modificare la trasparenza.</param>
    ''' <param name="AlphaColor">Colore di Alpha</param>
    ''' <remarks>In grafica per raster, il canale Alpha definisce un colore puramente trasparente, la cui trasparenza è pari al 100%.</remarks>
    Public Sub RemoveAlphaChannel(ByRef bmp As Bitmap, ByVal AlphaColor As Color)
        Dim newbmp As New Bitmap(bmp.Width, bmp.Height)
        Dim gBmp As Graphics

        Try
            gBmp = Graphics.FromImage(newbmp)
            gBmp.Clear(AlphaColor)

            gBmp.DrawImage(bmp, 0, 0, bmp.Width, bmp.Height)

            gBmp.Dispose()
            bmp.Dispose()
            bmp = CType(newbmp.Clone, Bitmap)
        Catch ex As Exception
            MessageBox.Show(MsgLoader.GetMsg(2091) + vbCrLf + ex.Message, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
        newbmp.Dispose()
    End Sub

    ''' <summary>
    ''' Implementa la modifica dell'ordine di una tavola raster.
    ''' </summary>
    ''' <param name="IdImg">Raster da modificare</param>
    ''' <param name="Ordine">Nuovo ordine della tavola raster
    ''' - 1 = Porta in secondo piano.
    ''' - 2 = Porta in primo piano</param>
    Public Sub CambiaOrdineRaster(ByVal IdImg As Short, ByVal Ordine As Short)
        ' Finds the first and last raster indices whose Layer is above 0 and swaps IdImg with one
        ' of them: Ordine 1 with the last, Ordine 2 with the first.
        Dim EntRaster As CubeEntRaster
        Dim Cont, PrimoLayer, UltimoLayer As Short

        EntRaster = getActiveDocument.GetEntRaster
        PrimoLayer = 0
        UltimoLayer = 0
        ' Indices are 1-based; rasters with Layer 0 or less are ignored when finding the two ends.
        For Cont = 1 To EntRaster.GetCount
            If EntRaster.EntRasterByIndex(Cont).Layer > 0 Then
                If PrimoLayer = 0 Then
                    PrimoLayer = Cont
                End If
                UltimoLayer = Cont
            End If
        Next

        ' With no qualifying raster, or only one, both ends are equal and nothing is done.
        If PrimoLayer <> UltimoLayer Then
            Try
                Select Case Ordine
                    Case 1
                        ' Exits without writing undo data when the image is already at the
                        ' requested end.
                        If IdImg = UltimoLayer Then
                            Exit Sub
                        Else
                            ' The undo record is written before the swap, in this order: the Short
                            ' code 115, then the end index, then IdImg. ReindirFileUndo must run
                            ' first and MemUndo must be closed before the swap.
                            ReindirFileUndo()
                            MemUndo.Write(CShort(115))
                            MemUndo.Write(UltimoLayer)
                            MemUndo.Write(IdImg)
                            MemUndo.Close()
                            EntRaster.SwapImageOrder(UltimoLayer, IdImg)
                        End If
                    Case 2
                        If IdImg = PrimoLayer Then
                            Exit Sub
                        Else
                            ReindirFileUndo()
                            MemUndo.Write(CShort(115))
                            MemUndo.Write(PrimoLayer)
                            MemUndo.Write(IdImg)
                            MemUndo.Close()
                            EntRaster.SwapImageOrder(PrimoLayer, IdImg)
                        End If
                End Select
            Catch ex As Exception
                MessageBox.Show(MsgLoader.GetMsg(2092) + vbCrLf + ex.Message, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        End If

    End Sub

    Public Function NuoveCoordinateProposte(ByRef CXn As Double, ByRef CYn As Double, ByVal CoordRelX() As Double, ByVal CoordRelY() As Double, ByVal CoordAssX() As Double, ByVal CoordAssY() As Double, ByVal NumVC As Short, ByVal DtParam As Single) As Boolean
        ' Proposes absolute coordinates for point NumVC from point 1, using the mean
        ' absolute/relative ratio of the earlier points, snapped to multiples of DtParam.
        Dim RapportoX, RapportoY, RapportoX1, RapportoY1 As Double
        Dim Cont1, Cont2, NumX, NumY As Short
        ' Needs at least points 1 and 2 to form one pair, and a positive step for the snapping
        ' division.
        If NumVC < 3 Then
            Return False
        ElseIf DtParam <= 0 Then
            Return False
        Else
            RapportoX = 0
            RapportoY = 0
            NumX = 0
            NumY = 0
            ' The pairs only reach index NumVC-1, so the point being proposed never influences the
            ' ratio.
            For Cont1 = 1 To NumVC - 2
                For Cont2 = Cont1 + 1 To NumVC - 1
                    ' Pairs with no difference on either coordinate are skipped to avoid dividing
                    ' by zero or adding a zero ratio; X and Y are counted separately.
                    If CoordRelX(Cont1) - CoordRelX(Cont2) <> 0 And CoordAssX(Cont1) - CoordAssX(Cont2) <> 0 Then
                        RapportoX1 = CoordAssX(Cont1) - CoordAssX(Cont2)
                        RapportoX1 = RapportoX1 / (CoordRelX(Cont1) - CoordRelX(Cont2))
                        RapportoX += RapportoX1
                        NumX += 1
                    End If
                    If CoordRelY(Cont1) - CoordRelY(Cont2) <> 0 And CoordAssY(Cont1) - CoordAssY(Cont2) <> 0 Then
                        RapportoY1 = CoordAssY(Cont1) - CoordAssY(Cont2)
                        RapportoY1 = RapportoY1 / (CoordRelY(Cont1) - CoordRelY(Cont2))
                        RapportoY += RapportoY1
                        NumY += 1
                    End If
                Next
            Next
            If NumX > 0 Then
                RapportoX = RapportoX / NumX
            End If
            If NumY > 0 Then
                RapportoY = RapportoY / NumY
            End If
            ' If one axis produced no ratio, or its mean is exactly 0, the other axis's ratio is
            ' used; if both are 0 there is no proposal.
            If RapportoX = 0 Then
                RapportoX = RapportoY
            End If
            If RapportoY = 0 Then
                RapportoY = RapportoX
            End If
            If RapportoX = 0 Or RapportoY = 0 Then
                Return False
            Else
                ' CInt rounds to the nearest whole step, so with CoordAssX(1)=100,
                ' CoordRelX(1)=10, CoordRelX(NumVC)=23, ratio 2 and DtParam 5: 13*2/5 = 5.2,
                ' rounded to 5, gives CXn = 100 + 25 = 125.
                CXn = CoordAssX(1) + CInt((CoordRelX(NumVC) - CoordRelX(1)) * RapportoX / DtParam) * DtParam
                CYn = CoordAssY(1) + CInt((CoordRelY(NumVC) - CoordRelY(1)) * RapportoY / DtParam) * DtParam
                Return True
            End If
        End If

    End Function

    ''' <summary>
    ''' Funzione che imposta la trasparenza di un raster su un determinato colore.
    ''' </summary>
    ''' <param name="idxRas">Indice del raster per cui impostare la trasparenza.</param>
    ''' <param name="PtoClr">Punto sullo schermo con il colore della trasparenza.</param>
    ''' <returns>True se la procedura è andata a buon fine, False altrimenti.</returns>
    Public Function ImpostaTrasparenzaSuColore(ByVal idxRas As Short, ByVal PtoClr As Point) As Boolean
        ' Samples the colour at PtoClr, stores it as the raster's transparent colour, turns the
        ' flag on and applies it to the bitmap.
        Dim EntRaster As CubeEntRaster
        Dim DtRaster As RasterImage

        EntRaster = getActiveDocument.GetEntRaster
        Try
            DtRaster = EntRaster.EntRasterByIndex(idxRas)
            ' PtoClr is used directly as a pixel coordinate of the raster bitmap; a point outside
            ' it makes GetPixel throw, which ends in the message and False.
            DtRaster.TraspColor = DtRaster.Bmp.GetPixel(PtoClr.X, PtoClr.Y)
            DtRaster.TraspON = True
            ' MakeTransparent changes the bitmap in place, so every pixel of that exact colour
            ' becomes fully transparent.
            DtRaster.Bmp.MakeTransparent(DtRaster.TraspColor)

            Return True
        Catch ex As Exception
            MessageBox.Show(MsgLoader.GetMsg(2093) + vbCrLf + ex.Message, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End Try

    End Function

    Public Sub AttivaTrasparenza(ByVal idxRas As Short)
        ' Re-applies the TraspColor already stored on the raster, as set by
        ' ImpostaTrasparenzaSuColore, and sets the flag.
        Dim EntRaster As CubeEntRaster
        Dim DtRaster As RasterImage

        EntRaster = getActiveDocument.GetEntRaster
        Try
            DtRaster = EntRaster.EntRasterByIndex(idxRas)
            DtRaster.TraspON = True
            DtRaster.Bmp.MakeTransparent(DtRaster.TraspColor)
        Catch ex As Exception
            MessageBox.Show(MsgLoader.GetMsg(2093) + vbCrLf + ex.Message, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try

    End Sub


    Public Sub UnisciImmagini(ByVal idBmp1 As Short, ByVal idBmp2 As Short, ByVal Sfondo As Color)
        ' Paints rasters idBmp1 and idBmp2 onto one canvas placed at their smaller origin, and
        ' stores the result in raster idBmp1; raster idBmp2 is left as it was.
        Dim EntRaster As CubeEntRaster
        Dim DtRaster1, DtRaster2 As RasterImage
        Dim RasterMer As Bitmap
        Dim grfx As Graphics
        Dim Orig0 As co2d
        Dim Posz1, Posz2 As PointF
        Dim LatRaster, AltRaster As Integer
        Dim BmpRilasciata As Boolean = False

        EntRaster = getActiveDocument.GetEntRaster
        DtRaster1 = EntRaster.EntRasterByIndex(idBmp1)
        DtRaster2 = EntRaster.EntRasterByIndex(idBmp2)

        ' The shared origin takes the smaller x and the smaller y separately, so it can be a
        ' corner neither raster has.
        If DtRaster1.Origine.x <= DtRaster2.Origine.x Then
            Orig0.x = DtRaster1.Origine.x
        Else
            Orig0.x = DtRaster2.Origine.x
        End If

        If DtRaster1.Origine.y <= DtRaster2.Origine.y Then
            Orig0.y = DtRaster1.Origine.y
        Else
            Orig0.y = DtRaster2.Origine.y
        End If

        ' Offsets are converted to pixels with each raster's own scale, and one offset on each
        ' axis is always 0.
        Posz1.X = System.Convert.ToSingle((DtRaster1.Origine.x - Orig0.x) / DtRaster1.FattScalaX)
        Posz1.Y = System.Convert.ToSingle((DtRaster1.Origine.y - Orig0.y) / DtRaster1.FattScalaY)
        Posz2.X = System.Convert.ToSingle((DtRaster2.Origine.x - Orig0.x) / DtRaster2.FattScalaX)
        Posz2.Y = System.Convert.ToSingle((DtRaster2.Origine.y - Orig0.y) / DtRaster2.FattScalaY)

        ' Canvas size is the far edge of the raster with the larger offset, widened to the other
        ' raster's size if that is bigger. Raster 1 at (0,0) 100x80 and raster 2 at (50,30)
        ' 100x40, both scale 1, give 150x80.
        If Posz2.X > Posz1.X Then
            LatRaster = CInt(Posz2.X + DtRaster2.Bmp.Width)
            If LatRaster < DtRaster1.Bmp.Width Then
                LatRaster = DtRaster1.Bmp.Width
            End If
        Else
            LatRaster = CInt(Posz1.X + DtRaster1.Bmp.Width)
            If LatRaster < DtRaster2.Bmp.Width Then
                LatRaster = DtRaster2.Bmp.Width
            End If
        End If
        If Posz2.Y > Posz1.Y Then
            AltRaster = CInt(Posz2.Y + DtRaster2.Bmp.Height)
            If AltRaster < DtRaster1.Bmp.Height Then
                AltRaster = DtRaster1.Bmp.Height
            End If
        Else
            AltRaster = CInt(Posz1.Y + DtRaster1.Bmp.Height)
            If AltRaster < DtRaster2.Bmp.Height Then
                AltRaster = DtRaster2.Bmp.Height
            End If
        End If

        Try
            RasterMer = New Bitmap(LatRaster, AltRaster)
            grfx = Graphics.FromImage(RasterMer)
            grfx.Clear(Sfondo)
            ' The y offset is measured upward from the bottom of the canvas, so the top is
            ' AltRaster - Height - offset: raster 1 at 0 and raster 2 at 80-40-30 = 10 in the
            ' example. Raster 2 is drawn second and covers raster 1 where they overlap.
            grfx.DrawImage(DtRaster1.Bmp, Posz1.X, AltRaster - DtRaster1.Bmp.Height - Posz1.Y, DtRaster1.Bmp.Width, DtRaster1.Bmp.Height)
            grfx.DrawImage(DtRaster2.Bmp, Posz2.X, AltRaster - DtRaster2.Bmp.Height - Posz2.Y, DtRaster2.Bmp.Width, DtRaster2.Bmp.Height)
            grfx.Dispose()

            ' BmpRilasciata records that raster 1 no longer has a valid bitmap, so the handler
            ' knows whether to give it a placeholder.
            DtRaster1.Bmp.Dispose()
            BmpRilasciata = True
            DtRaster1.Bmp = CType(RasterMer.Clone, Bitmap)
            ' Raster 1 keeps its own scale factors and takes the shared origin; raster 2's pixels
            ' are drawn unscaled even if its scale differs.
            DtRaster1.Origine = Orig0
            RasterMer.Dispose()
        Catch ex As Exception
            MessageBox.Show(MsgLoader.GetMsg(2094) + vbCrLf + ex.Message, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Error)
            If BmpRilasciata Then
                DtRaster1.Bmp = New Bitmap(100, 100)
            End If
        End Try
    End Sub
#End Region


    Public Function StringPreview(ByVal Bmp As Bitmap, ByVal Sfondo As Color, ByRef StriBmp As String) As Boolean
        ' Renders a 150-pixel-high thumbnail with the same aspect ratio, serialises it with
        ' ByteArrayFromBitmap and returns Base64 text in StriBmp.
        Dim RapportoBmp As Single
        Dim BmpPrev As Bitmap
        Dim Rect1, Rect2 As Rectangle
        Dim Grfx As Graphics
        Dim vetbyte() As Byte

        ' A 400x200 source gives a ratio of 2 and a 300x150 preview; Bmp must have a nonzero
        ' height, because the ratio is taken outside the Try.
        RapportoBmp = Bmp.Width / Bmp.Height
        BmpPrev = New Bitmap(System.Convert.ToInt32(RapportoBmp * 150), 150)
        Try
            Grfx = Graphics.FromImage(BmpPrev)
            Grfx.Clear(Sfondo)

            Rect1.X = 0
            Rect1.Y = 0
            Rect1.Width = Bmp.Width
            Rect1.Height = Bmp.Height

            Rect2.X = 0
            Rect2.Y = 0
            Rect2.Width = System.Convert.ToInt32(RapportoBmp * 150)
            Rect2.Height = 150

            ' Rect2 is the destination (thumbnail size) and Rect1 the full source, so the whole
            ' image is shrunk to fit.
            Grfx.DrawImage(Bmp, Rect2, Rect1, GraphicsUnit.Pixel)

            ' Serialised before the preview bitmap is disposed, because the reader needs its
            ' pixels.
            vetbyte = ByteArrayFromBitmap(BmpPrev)

            Grfx.Dispose()
            BmpPrev.Dispose()

            ' The 300x150 example gives 4*(45000+2) = 180008 bytes, which Base64 turns into 240012
            ' characters, so previews are large strings.
            StriBmp = System.Convert.ToBase64String(vetbyte)

            Return True
        Catch ex As Exception
            BmpPrev.Dispose()
            Return False
        End Try
    End Function

    Public Function BitmapPreview(ByRef bmp As Bitmap, ByVal patternStr As String) As Boolean
        ' Reverses StringPreview; bad Base64 or a truncated byte array returns False without a
        ' message.
        Dim byteArray() As Byte

        Try
            byteArray = System.Convert.FromBase64String(patternStr)
            bmp = BitmapFromByteArray(byteArray)
            Return True
        Catch
            Return False
        End Try
    End Function

#Region "Gestione Periferiche"
    Public Function ImmagineDaPeriferica(ByRef FileImg As String) As Boolean
        ' Opens the WIA scan dialog, then asks where to save the acquired image, and returns that
        ' path in FileImg; FileImg is empty whenever it returns False.
        Dim Dialog As New WIA.CommonDialog
        Dim WiaImageFile As WIA.ImageFile

        Try
            ' Scanner devices only, maximum-quality bias, device chooser not forced, WIA user
            ' interface shown, and no error raised on cancel.
            WiaImageFile = Dialog.ShowAcquireImage(WIA.WiaDeviceType.ScannerDeviceType,
                                                   WIA.WiaImageIntent.UnspecifiedIntent,
                                                   WIA.WiaImageBias.MaximizeQuality,
                                                   "{00000000-0000-0000-0000-000000000000}", False, True, False)

            ' A Nothing result means no image was acquired.
            If IsNothing(WiaImageFile) = False Then
                Using DlgSalva As New SaveFileDialog
                    With DlgSalva
                        .FileName = ""
                        .Filter = MsgLoader.GetMsg(1407) + " (*.jpg)|*.jpg|" +
                                  MsgLoader.GetMsg(1404) + " (*.bmp)|*.bmp|" +
                                  MsgLoader.GetMsg(1405) + " (*.gif)|*.gif|" +
                                  MsgLoader.GetMsg(1406) + " (*.exif)|*.exif|" +
                                  MsgLoader.GetMsg(1408) + " (*.png)|*.png|" +
                                  MsgLoader.GetMsg(1409) + " (*.tif)|*.tif"
                        .FilterIndex = 0
                        If .ShowDialog = DialogResult.OK Then
                            ' Any existing file at the chosen path is deleted first, so the save
                            ' goes to a path with no existing file.
                            If File.Exists(.FileName) Then
                                File.Delete(.FileName)
                            End If
                            WiaImageFile.SaveFile(.FileName)
                            FileImg = .FileName
                            Return True
                        Else
                            FileImg = ""
                            Return False
                        End If
                    End With
                End Using
            Else
                FileImg = ""
                Return False
            End If
        Catch ex As System.Runtime.InteropServices.COMException
            ' COM errors from WIA get their own message, separate from other failures.
            MessageBox.Show(MsgLoader.GetMsg(2095) + " (" + ex.Message + ")", MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            FileImg = ""
            Return False
        Catch ex As Exception
            MessageBox.Show(MsgLoader.GetMsg(1578) + vbCrLf + ex.Message, MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            FileImg = ""
            Return False
        End Try
    End Function

#End Region
    ''' <summary>
    ''' Restituisce i dati di latitudine, longitudine e quota da un file immagine.
    ''' </summary>
    ''' <param name="ImgFile">File immagine.</param>
    ''' <param name="Latit">output: Latitudine {in radianti}</param>
    ''' <param name="Longit">output: Longitudine {in radianti}</param>
    ''' <param name="Quota">Quota</param>
    Public Function GetImageLatLong(ByVal ImgFile As String, ByRef Latit As Double, ByRef Longit As Double, ByRef Quota As Single) As Boolean
        ' Reads three EXIF tags from the file into the ByRef outputs; outputs read before a
        ' failing tag keep their new values even when False is returned.
        Dim objExifTagCollection As ExifTagCollection
        Dim objExifTag As ExifTag
        Dim chIndex As Integer
        Dim cgps As CalcGPS

        objExifTagCollection = New ExifTagCollection(ImgFile)
        If objExifTagCollection Is Nothing Then
            Return False
        End If

        cgps = New CalcGPS
        Try
            ' Tags are fetched by key, and a key that is not found throws KeyNotFoundException,
            ' which is handled below.
            chIndex = 2       'latitude {T}
            objExifTag = objExifTagCollection.Item(chIndex)
            ' CalcGPS.DegToRad receives the tag's text form and converts it.
            Latit = cgps.DegToRad(objExifTag.Value.ToString)

            chIndex = 4       'longitude {T}
            objExifTag = objExifTagCollection.Item(chIndex)
            Longit = cgps.DegToRad(objExifTag.Value.ToString)

            chIndex = 6       'quota {T}
            objExifTag = objExifTagCollection.Item(chIndex)
            ' Commas become dots because Val only accepts a dot as decimal separator; Val also
            ' stops at the first non-numeric character, so "123,5 m" gives 123.5.
            Quota = CSng(Val(objExifTag.Value.ToString.Replace(",", ".")))

            cgps = Nothing
            Return True
        Catch ex As KeyNotFoundException
            cgps = Nothing
            Return False
        Catch ex As Exception
            cgps = Nothing
            Return False
        End Try

    End Function


#Region "Procedure private"

    ''' <summary>
    ''' Layout: 4-byte big-endian width, 4-byte big-endian height, then 4 bytes per pixel row by
    ''' row, so a 2x3 bitmap needs 4*(6+2) = 32 bytes.
    ''' </summary>
    Private Function ByteArrayFromBitmap(ByRef bitmap As Bitmap) As Byte()
        Dim byteArray((4 * (bitmap.Height * bitmap.Width + 2) - 1)) As Byte
        Dim IntegerOrder As Integer

        Dim uiCast As UInteger
        Dim i As Integer

        IntegerOrder = 0

        ' The loop peels off base-256 digits from the most significant byte down: width 300 gives
        ' 0, 0, 1, 44.
        uiCast = CUInt(bitmap.Width)
        i = CInt(uiCast)

        ' Big-endian:
        byteArray(IntegerOrder) = uiCast \ &H1000000
        uiCast = (uiCast Mod &H1000000) ' Hex equivalent of 2^24.
        IntegerOrder = IntegerOrder + 1
        byteArray(IntegerOrder) = uiCast \ &H10000
        uiCast = (uiCast Mod &H10000) ' Hex equivalent of 2^16.
        IntegerOrder = IntegerOrder + 1
        byteArray(IntegerOrder) = uiCast \ &H100
        uiCast = (uiCast Mod &H100) ' Hex equivalent of 2^8.
        IntegerOrder = IntegerOrder + 1
        byteArray(IntegerOrder) = uiCast
        IntegerOrder = IntegerOrder + 1

        uiCast = CUInt(bitmap.Height)
        i = CInt(uiCast)

        ' Big-endian:
        byteArray(IntegerOrder) = uiCast \ &H1000000
        uiCast = (uiCast Mod &H1000000) ' Hex equivalent of 2^24.
        IntegerOrder = IntegerOrder + 1
        byteArray(IntegerOrder) = uiCast \ &H10000
        uiCast = (uiCast Mod &H10000) ' Hex equivalent of 2^16.
        IntegerOrder = IntegerOrder + 1
        byteArray(IntegerOrder) = uiCast \ &H100
        uiCast = (uiCast Mod &H100) ' Hex equivalent of 2^8.
        IntegerOrder = IntegerOrder + 1
        byteArray(IntegerOrder) = uiCast
        IntegerOrder = IntegerOrder + 1

        Dim pixelColor As Color
        ' y is the outer loop, so pixels are stored row by row, which BitmapFromByteArray reads
        ' back in the same order.
        For y = 0 To bitmap.Height - 1
            For x = 0 To bitmap.Width - 1
                pixelColor = bitmap.GetPixel(x, y)

                ' Each pixel is stored as the 32-bit two's-complement negation of its ARGB value:
                ' opaque white, ARGB -1, becomes 1 and is written as 0, 0, 0, 1.
                uiCast = CUInt((-CLng(pixelColor.ToArgb())) And &HFFFFFFFFL)
                i = BitConverter.ToInt32(BitConverter.GetBytes(uiCast), 0)

                ' Big-endian:
                byteArray(IntegerOrder) = uiCast \ &H1000000
                uiCast = (uiCast Mod &H1000000) ' Hex equivalent of 2^24.
                IntegerOrder = IntegerOrder + 1
                byteArray(IntegerOrder) = uiCast \ &H10000
                uiCast = (uiCast Mod &H10000) ' Hex equivalent of 2^16.
                IntegerOrder = IntegerOrder + 1
                byteArray(IntegerOrder) = uiCast \ &H100
                uiCast = (uiCast Mod &H100) ' Hex equivalent of 2^8.
                IntegerOrder = IntegerOrder + 1
                byteArray(IntegerOrder) = uiCast
                IntegerOrder = IntegerOrder + 1
            Next x
        Next y

        Return byteArray
    End Function

    ''' <summary>
    ''' Reads the layout written by ByteArrayFromBitmap: width, height, then width*height pixel
    ''' words, all big-endian.
    ''' </summary>
    Private Function BitmapFromByteArray(byteArray As Byte()) As Bitmap
        Dim IntegerOrder As Integer
        Dim uiCast As UInteger
        Dim i As Integer

        IntegerOrder = 0

        ' width Bitmap
        uiCast = CUInt((((CLng(byteArray(IntegerOrder)) * 256 + CLng(byteArray(IntegerOrder + 1))) * 256 + CLng(byteArray(IntegerOrder + 2))) * 256 + CLng(byteArray(IntegerOrder + 3))))
        i = CInt(uiCast)
        Dim width As Integer = i
        IntegerOrder += 4

        ' height Bitmap
        uiCast = CUInt((((CLng(byteArray(IntegerOrder)) * 256 + CLng(byteArray(IntegerOrder + 1))) * 256 + CLng(byteArray(IntegerOrder + 2))) * 256 + CLng(byteArray(IntegerOrder + 3))))
        i = CInt(uiCast)
        Dim height As Integer = i
        IntegerOrder += 4

        Dim ARGB As Integer
        ' Sizes are not checked against the array length; missing data throws
        ' IndexOutOfRangeException, which BitmapPreview turns into False.
        Dim bitmap As New Bitmap(width, height)

        For y = 0 To height - 1
            For x = 0 To width - 1
                uiCast = CUInt((((CLng(byteArray(IntegerOrder)) * 256 + CLng(byteArray(IntegerOrder + 1))) * 256 + CLng(byteArray(IntegerOrder + 2))) * 256 + CLng(byteArray(IntegerOrder + 3))))
                ' Negating again restores the original ARGB: stored 1 becomes 0xFFFFFFFF, which
                ' reads as -1 and gives opaque white.
                ARGB = BitConverter.ToInt32(BitConverter.GetBytes(CUInt((-CLng(uiCast)) And &HFFFFFFFFL)), 0)
                bitmap.SetPixel(x, y, Color.FromArgb(ARGB))
                IntegerOrder += 4
            Next x
        Next y

        Return bitmap
    End Function

#End Region


End Class

' Draws the plan view into an off-screen Graphics and then shows it. The clipped area is cleared
' first. Optional field-book links and the parametric grid are drawn next, and the main drawing is
' handed to mdl_DisegnaGrafica.DisegnaGrafica. After that come overlays for the current command,
' the topographic points with their symbols and labels, the contours and an axes icon. The command
' state (VarCmdP as command name, VarCmdS as step) and the screen size FinX/FinY are shared form
' fields that pick which overlays appear. Pens and brushes are reused and recoloured from point to
' point. Unless NoVideo is set, BufferBitmapPianta is copied to PicCADPianta, and the panoramic
' window gets the new visible extents.
Imports System.Drawing.Drawing2D
Imports CubeDoc
Imports CubeDoc.Types
Imports AppShared.GlobalColorTable
Imports CaratteristichePuntiGPS

Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm

    Private Sub DisegnaGrafica(ByVal BufferGraphic As Graphics, ByVal Fast As Boolean, ByVal NoVideo As Boolean)
        If ThpFinCAD = CAD_PIANTA Then
            ' Or evaluates both sides, so a surface that is 0 wide or 0 high aborts the redraw,
            ' but only while the plan view is the active CAD view.
            If PicCADPianta.Size.Width <= 0 Or PicCADPianta.Size.Height <= 0 Then
                Exit Sub
            End If
        End If

        Dim dxfdoc As CubeDoc.CubeDocument = getActiveDocument()
        Dim layers As CubeDoc.CubeLayers = dxfdoc.GetLayers()
        Dim PuntiTopo As CubeDoc.CubePuntiTopo = dxfdoc.GetPuntiTopo()
        dxfdoc.GetLineTable()
        Dim fGraf As New GrafPianta
        Dim Param As New DisegnaGraficaParams
        Param.fGraf = fGraf
        Param.BufferGraphic = BufferGraphic
        Param.Fast = Fast
        Param.NoVideo = NoVideo
        Param.surface = PicCADPianta
        Param.ZoomRasON = ZoomRasON
        Param.RasterBordo = RasterBordo
        Param.rito = Me

        ' Everything after this is clipped to the FinX by FinY screen rectangle starting at the
        ' top-left corner, and that area is filled with the surface background so nothing from the
        ' previous frame remains.
        Param.BufferGraphic.SetClip(New Rectangle(0, 0, FinX, FinY))
        Param.BufferGraphic.Clear(Param.surface.BackColor)

        ' The field-book lines are rebuilt on every redraw before drawing. Each segment is
        ' converted from real to screen coordinates and drawn with its own colour index. Indices
        ' run from 1 to ContalineeLibretto - 1.
        If schemaLibrettoOn Then
            Call CostruisceLineeLibretto()
            If variabiliSchemaLibretto.visualizzaCollegamentiPolare = True Then
                Dim penLib As New Pen(Color.Black)
                If Not IsNothing(LineeLibretto) Then
                    Dim x1, y1, x2, y2 As Single
                    For k = 1 To ContalineeLibretto - 1
                        x1 = RealToScreenX(LineeLibretto(k).StartL.x)
                        y1 = RealToScreenY(LineeLibretto(k).StartL.y)
                        x2 = RealToScreenX(LineeLibretto(k).EndL.x)
                        y2 = RealToScreenY(LineeLibretto(k).EndL.y)
                        penLib.Color = GlobalColorTable.ColorTable(LineeLibretto(k).Colore)
                        penLib.DashStyle = Drawing2D.DashStyle.Solid
                        BufferGraphic.DrawLine(penLib, x1, y1, x2, y2)
                    Next
                End If
            End If
        End If

        If ParamOnOff Then
            ' LayerByIndexNoThrow lets a missing grid layer come back as Nothing instead of
            ' failing. A missing or hidden layer switches the grid toggle off and resets its label
            ' colours, so the toggle shows the grid was not drawn.
            Dim t_la = layers.LayerByIndexNoThrow(ParamLayer)
            If Not IsNothing(t_la) AndAlso t_la.visibile Then
                fGraf.DisegnaParametratura(BufferGraphic)
            Else
                ParamOnOff = False
                lblOpParam.BackColor = SystemColors.Control
                lblOpParam.ForeColor = SystemColors.ControlText
            End If
        End If

        mdl_DisegnaGrafica.DisegnaGrafica(Param)

        ' And binds tighter than Or, so this reads as (vernorm at step 2) or (adattalib at step
        ' 2). A flag icon is placed at every stored relative coordinate from index 1 up, shifted
        ' 16 px left and 32 px up from the point.
        If VarCmdP = "vernorm" And VarCmdS = 2 Or VarCmdP = "adattalib" And VarCmdS = 2 Then
            Dim bandiera As Bitmap = My.Resources.bandiera 'bitmap dell'immagine da caricare
            bandiera.MakeTransparent(Color.Magenta)
            For i As Integer = 1 To CoordRelX.GetUpperBound(0)
                BufferGraphic.DrawImage(bandiera, RealToScreenX(CoordRelX(i)) - 16, RealToScreenY(CoordRelY(i)) - 32)
            Next
            bandiera.Dispose()
        End If

        Dim BrushPt As New SolidBrush(Color.FromArgb(64, Color.Yellow))
        Dim PenPt As Pen = New Pen(GlobalColorTable.ColorTable(6))
        PenPt.Width = 1
        Dim BrushClear As New SolidBrush(PicCADPianta.BackColor)
        Dim BrushNotePix As New SolidBrush(Color.FromArgb(64, Color.White))
        Dim path, path1 As New GraphicsPath
        Dim PenRedPt As New Pen(Color.Yellow)

        ' sono in comando mistps secondo punto inserito --> faccio vedere la linea temporanea
        If VarCmdP = "mistps" And VarCmdS = 2 Then
            Dim STAZ As Bitmap = New Bitmap(My.Resources.staz_cele) 'bitmap dell'immagine da caricare
            Dim PRISMA As Bitmap = New Bitmap(My.Resources.prisma) 'bitmap dell'immagine da caricare
            PenPt.Width = 4
            PenPt.DashStyle = Drawing2D.DashStyle.Dash
            PenPt.StartCap = Drawing2D.LineCap.ArrowAnchor
            PenPt.Color = Color.BlueViolet
            BufferGraphic.DrawLine(PenPt, RealToScreenX(P1Click.x), RealToScreenY(P1Click.y), RealToScreenX(P2Click.x), RealToScreenY(P2Click.y))
            BufferGraphic.DrawImage(PRISMA, RealToScreenX(P1Click.x) - 8, RealToScreenY(P1Click.y) - 32, 16, 32)
            BufferGraphic.DrawImage(STAZ, RealToScreenX(P2Click.x) - 8, RealToScreenY(P2Click.y) - 32, 16, 32)
            ' Width and start cap go back to their defaults so the point symbols drawn later do
            ' not inherit the arrow or the thick line.
            PenPt.Width = 1
            PenPt.StartCap = Drawing2D.LineCap.Flat
            STAZ.Dispose()
            PRISMA.Dispose()
        End If

        ' sono in comando ricarica picchetti, e ho fatto le operazioni fino a inserimento angoli --> faccio vedere la linea temporanea
        If VarCmdP = "tpspicch" And (VarCmdS = 4 Or VarCmdS = 5) Then
            Dim STAZ As Bitmap = New Bitmap(My.Resources.staz_cele) 'bitmap dell'immagine da caricare
            Dim PICCH As Bitmap = New Bitmap(My.Resources.picch_1632) 'bitmap dell'immagine da caricare
            Dim FRECCR As Bitmap = New Bitmap(My.Resources.freccia_or) 'bitmap dell'immagine da caricare
            PenPt.Width = 2
            PenPt.DashStyle = Drawing2D.DashStyle.Dash
            PenPt.Color = Color.Green
            BufferGraphic.DrawLine(PenPt, RealToScreenX(VettCoord(1).x), RealToScreenY(VettCoord(1).y), RealToScreenX(VettCoord(2).x), RealToScreenY(VettCoord(2).y))
            PenPt.Color = Color.BlueViolet
            BufferGraphic.DrawLine(PenPt, RealToScreenX(VettCoord(1).x), RealToScreenY(VettCoord(1).y), RealToScreenX(VettCoord(3).x), RealToScreenY(VettCoord(3).y))
            BufferGraphic.DrawImage(STAZ, RealToScreenX(VettCoord(1).x) - 8, RealToScreenY(VettCoord(1).y) - 32, 16, 32)
            BufferGraphic.DrawImage(FRECCR, RealToScreenX(VettCoord(2).x) - 8, RealToScreenY(VettCoord(2).y) - 32, 16, 32)
            BufferGraphic.DrawImage(PICCH, RealToScreenX(VettCoord(3).x) - 8, RealToScreenY(VettCoord(3).y) - 32, 16, 32)

            If VarCmdS = 5 Then
                Dim PRISMA As Bitmap = New Bitmap(My.Resources.prisma) 'bitmap dell'immagine da caricare
                PenPt.Color = Color.Red
                BufferGraphic.DrawLine(PenPt, RealToScreenX(VettCoord(1).x), RealToScreenY(VettCoord(1).y), RealToScreenX(VettCoord(4).x), RealToScreenY(VettCoord(4).y))
                BufferGraphic.DrawImage(PRISMA, RealToScreenX(VettCoord(4).x) - 8, RealToScreenY(VettCoord(4).y) - 32, 16, 32)
                PRISMA.Dispose()
            End If
            PenPt.Width = 1
            PenPt.EndCap = Drawing2D.LineCap.Flat
            STAZ.Dispose()
            PICCH.Dispose()
            FRECCR.Dispose()
        End If

        Dim CountPtTopo As Int32 = PuntiTopo.GetCount
        ' The dashed style and caps set by the overlays above are cleared so every point symbol is
        ' drawn solid and uncapped.
        PenPt.DashStyle = Drawing2D.DashStyle.Solid
        PenPt.EndCap = Drawing2D.LineCap.Flat
        PenPt.StartCap = Drawing2D.LineCap.Flat
        If PenPt.Width = 0 Then PenPt.Width = 1
        ' -2 is used as the starting value because -1 already means "inherit the layer colour", so
        ' the first comparison always differs.
        Dim oldColore As Int16 = -2
        Dim oldColoreTxt As Int16 = -2
        Dim coltxt, colsimb As Int16

        ' The default label font uses PtDimEtic. Each drawn label replaces it with a font sized
        ' for that point.
        Dim f As New Font("Arial", PtDimEtic, FontStyle.Regular)
        PenPt.Color = Color.DarkBlue
        Dim tmpPt3D1(0) As PointF
        For i As Integer = 1 To CountPtTopo
            Dim ptTopo As CubeDoc.CubePuntoTopo = PuntiTopo.PointByIndex(i)
            Dim layerPt As Layer = layers.LayerByIndex(ptTopo.Layer)

            ' A point is skipped when its layer is hidden, its name is empty or its Tipo is
            ' negative, and also when OutOfLimit2D reports it outside the limits.
            If layers.IsLayerVisible(ptTopo.Layer) And ptTopo.Nome <> "" And ptTopo.Tipo > -1 Then
                If True = OutOfLimit2D(ptTopo) Then Continue For
                If PtModoRil = False Then           '----> modo ricalibratura con ingrandimenti o passaggio disegni

                    ' A text colour of -1 means the point takes the colour of its layer. The
                    ' symbol colour below follows the same rule.
                    If ptTopo.ColoreTxt = -1 Then
                        coltxt = layerPt.colore
                    Else
                        coltxt = ptTopo.ColoreTxt
                    End If
                    If oldColoreTxt <> coltxt Then
                        BrushPt.Color = GlobalColorTable.ColorTable(coltxt)
                    Else
                        oldColoreTxt = coltxt
                    End If

                    If ptTopo.ColoreSimb = -1 Then
                        colsimb = layerPt.colore
                    Else
                        colsimb = ptTopo.ColoreSimb
                    End If
                    If oldColore <> colsimb Then
                        PenPt.Color = GlobalColorTable.ColorTable(colsimb)
                    Else
                        oldColore = colsimb
                    End If

                    'prima disegno il simbolo
                    If layerPt.SimbOFF = False Then
                        fGraf.DisegnaSimboloPuntoTopo(i, PenPt, ptTopo.Pos.x, ptTopo.Pos.y, BufferGraphic)
                    End If

                    'poi disegno il nome
                    If layerPt.NomiOFF = False Then
                        ' The label is anchored at the point's position plus its own offset, so
                        ' labels can be moved without moving the symbol.
                        tmpPt3D1(0).X = RealToScreenX(ptTopo.Pos.x + ptTopo.OffsetX)
                        tmpPt3D1(0).Y = RealToScreenY(ptTopo.Pos.y + ptTopo.OffsetY)

                        ' The label height scales with zoom. For example, HFont 2000, CharFact 1
                        ' and FattScreen 5 give 2000/1000*1*5 = 10. Labels whose height falls
                        ' outside 0.1 to 3000 are not drawn at all.
                        Dim hh As Single = ((ptTopo.HFont) / 1000) * CharFact * FattScreen
                        If hh > 0.1 And hh < 3000 Then
                            f.Dispose()
                            f = New Font(ptTopo.NomeFont, hh, FontStyle.Regular)

                            ' The label template may hold tokens such as [nome], [quota] or
                            ' [sqmx]. Each token is replaced with the point's value, and
                            ' coordinates and deviations are formatted with their own decimal
                            ' settings.
                            Dim strEtic As String = ptTopo.Etichetta.Replace("[nome]", ptTopo.Nome).Replace("[descrizione]", ptTopo.Descrizione).Replace("[codice]", ptTopo.Code).Replace("[coordx]", MyOutFormat(ptTopo.Pos.x, dec_coordScreen, 0)).Replace("[coordy]", MyOutFormat(ptTopo.Pos.y, dec_coordScreen, 0)).Replace("[quota]", MyOutFormat(ptTopo.Pos.z, dec_quotaScreen, 0)).Replace("[layer]", layerPt.Nome).Replace("[sqmx]", MyOutFormat(ptTopo.sqmX, dec_scarti, 0)).Replace("[sqmy]", MyOutFormat(ptTopo.sqmY, dec_scarti, 0)).Replace("[sqmz]", MyOutFormat(ptTopo.sqmZ, dec_scarti, 0))
                            ' The expanded label is split on CRLF. NrEstr is taken as the number
                            ' of lines left in StrEstr, and the first line is drawn with the full
                            ' height.
                            Dim NrEstr As Int16 = estrai(vbCrLf, strEtic)
                            If NrEstr >= 1 Then
                                If StrEstr(0).Trim <> "" Then
                                    BufferGraphic.DrawString(StrEstr(0), f, BrushPt, tmpPt3D1(0))
                                    ' Each drawn line moves the baseline down by 1.35 times the
                                    ' font height, for example 13.5 px when hh is 10. Blank lines
                                    ' do not advance the baseline.
                                    tmpPt3D1(0).Y = tmpPt3D1(0).Y + hh * 1.35
                                End If
                            End If
                            If NrEstr > 1 Then
                                ' Lines after the first use a height based on HFont - 0.5, for
                                ' example 1999.5 instead of 2000. If that gives a size of zero or
                                ' less, the full height is used instead.
                                hh = (((ptTopo.HFont) - 0.5) / 1000) * CharFact * FattScreen
                                If hh <= 0 Then hh = ((ptTopo.HFont) / 1000) * CharFact * FattScreen
                                f.Dispose()
                                f = New Font(ptTopo.NomeFont, hh, FontStyle.Regular)
                                For ii = 2 To NrEstr
                                    If StrEstr(ii - 1).Trim <> "" Then
                                        BufferGraphic.DrawString(StrEstr(ii - 1), f, BrushPt, tmpPt3D1(0))
                                        tmpPt3D1(0).Y = tmpPt3D1(0).Y + hh * 1.35
                                    End If
                                Next
                            End If
                            f.Dispose()
                        End If
                    End If

                    ' Tipo 101 to 200 gets a filled blue disc and Tipo 201 to 300 gets a blue
                    ' outline circle. The diameter is DimSimb/2*FattScreen and the circle is
                    ' centred on the point, so DimSimb 8 with FattScreen 2 gives an 8 px circle
                    ' whose corner is offset by 4 px.
                    If ptTopo.Tipo > 100 And ptTopo.Tipo <= 200 Then
                        BrushPt.Color = Color.Blue
                        BufferGraphic.FillEllipse(BrushPt, RealToScreenX(ptTopo.Pos.x) - CType(ptTopo.DimSimb / 4 * FattScreen, Single), RealToScreenY(ptTopo.Pos.y) - CType(ptTopo.DimSimb / 4 * FattScreen, Single), CType(ptTopo.DimSimb / 2 * FattScreen, Single), CType(ptTopo.DimSimb / 2 * FattScreen, Single))
                    ElseIf ptTopo.Tipo > 200 And ptTopo.Tipo <= 300 Then
                        PenPt.Color = Color.Blue
                        BufferGraphic.DrawEllipse(PenPt, RealToScreenX(ptTopo.Pos.x) - CType(ptTopo.DimSimb / 4 * FattScreen, Single), RealToScreenY(ptTopo.Pos.y) - CType(ptTopo.DimSimb / 4 * FattScreen, Single), CType(ptTopo.DimSimb / 2 * FattScreen, Single), CType(ptTopo.DimSimb / 2 * FattScreen, Single))
                    End If

                Else                               '----> modo ricalibratura e GoGo
                    ' In this mode each point is drawn as a red 6x6 square centred on its
                    ' position. The whole expanded label is measured with the current font and
                    ' drawn 3 px below-right of the square in a framed box filled with the layer
                    ' colour at alpha 160.
                    Dim strEtic As String = ptTopo.Etichetta.Replace("[nome]", ptTopo.Nome).Replace("[descrizione]", ptTopo.Descrizione).Replace("[codice]", ptTopo.Code).Replace("[coordx]", MyOutFormat(ptTopo.Pos.x, dec_coordScreen, 0)).Replace("[coordy]", MyOutFormat(ptTopo.Pos.y, dec_coordScreen, 0)).Replace("[quota]", MyOutFormat(ptTopo.Pos.z, dec_quotaScreen, 0)).Replace("[layer]", layerPt.Nome).Replace("[sqmx]", MyOutFormat(ptTopo.sqmX, dec_scarti, 0)).Replace("[sqmy]", MyOutFormat(ptTopo.sqmY, dec_scarti, 0)).Replace("[sqmz]", MyOutFormat(ptTopo.sqmZ, dec_scarti, 0))
                    Dim SizeLabel As SizeF = BufferGraphic.MeasureString(strEtic, f)  ' misuro la stringa in pixel
                    tmpPt3D1(0).X = RealToScreenX(ptTopo.Pos.x)
                    tmpPt3D1(0).Y = RealToScreenY(ptTopo.Pos.y)

                    coltxt = layers.LayerByIndex(ptTopo.Layer).colore
                    If oldColoreTxt <> coltxt Then
                        BrushPt.Color = Color.FromArgb(160, GlobalColorTable.ColorTable(coltxt).R, GlobalColorTable.ColorTable(coltxt).G, GlobalColorTable.ColorTable(coltxt).B)
                    Else
                        oldColoreTxt = coltxt
                    End If

                    BufferGraphic.FillRectangle(Brushes.Red, tmpPt3D1(0).X - 3, tmpPt3D1(0).Y - 3, 6, 6)
                    If layerPt.NomiOFF = False Then
                        BufferGraphic.FillRectangle(BrushPt, tmpPt3D1(0).X + 3, tmpPt3D1(0).Y + 3, SizeLabel.Width, SizeLabel.Height)
                        BufferGraphic.DrawRectangle(PenPt, tmpPt3D1(0).X + 3, tmpPt3D1(0).Y + 3, SizeLabel.Width, SizeLabel.Height)
                        BufferGraphic.DrawString(strEtic, f, Brushes.Black, tmpPt3D1(0).X + 3, tmpPt3D1(0).Y + 3)
                    End If
                End If

                'evidenzio il punto
                If ptTopo.Sel = True Then
                    EvidenziaPuntoTopo(i)
                    If VarCmdP = "" Then
                        PuntiNotevoliPuntoTopo(i, BufferGraphic)
                    End If
                End If

            End If
        Next

        'disegna i contorni solidi
        fGraf.DisegnaContorni(BufferGraphic, BrushPt, BrushNotePix, PenPt, PenRedPt)

        ' The axes icon is fixed to the bottom-left corner of the screen, measured from FinY. It
        ' has a green 75 px arrow pointing right, a red 75 px arrow pointing up and a cyan 10x10
        ' square at their shared origin. With SistCat the labels read E and N instead of X and Y.
        If IconaAssi = True Then
            'Disegno le assi
            PenRedPt.Color = Color.Green
            PenRedPt.Width = 2
            PenRedPt.DashStyle = Drawing2D.DashStyle.Solid
            BrushPt.Color = Color.Green
            f.Dispose()
            f = New Font("Arial", 10)

            Dim TrianglePts(2) As PointF
            TrianglePts(0).X = 90
            TrianglePts(0).Y = FinY - 15
            TrianglePts(1).X = 80
            TrianglePts(1).Y = FinY - 20
            TrianglePts(2).X = 80
            TrianglePts(2).Y = FinY - 10
            BufferGraphic.DrawLine(PenRedPt, 15, FinY - 15, 90, FinY - 15)
            BufferGraphic.FillPolygon(BrushPt, TrianglePts)
            If SistCat = False Then
                BufferGraphic.DrawString("X", f, BrushPt, 95, FinY - 22)
            Else
                BufferGraphic.DrawString("E", f, BrushPt, 95, FinY - 22)
            End If

            PenRedPt.Color = Color.Red
            BrushPt.Color = Color.Red
            TrianglePts(0).X = 15
            TrianglePts(0).Y = FinY - 90
            TrianglePts(1).X = 10
            TrianglePts(1).Y = FinY - 80
            TrianglePts(2).X = 20
            TrianglePts(2).Y = FinY - 80
            BufferGraphic.DrawLine(PenRedPt, 15, FinY - 15, 15, FinY - 90)
            BufferGraphic.FillPolygon(BrushPt, TrianglePts)
            If SistCat = False Then
                BufferGraphic.DrawString("Y", f, BrushPt, 9, FinY - 110)
            Else
                BufferGraphic.DrawString("N", f, BrushPt, 9, FinY - 110)
            End If

            BrushPt.Color = Color.Cyan
            Dim SquarePts(3) As PointF
            SquarePts(0).X = 10
            SquarePts(0).Y = FinY - 10
            SquarePts(1).X = 10
            SquarePts(1).Y = FinY - 20
            SquarePts(2).X = 20
            SquarePts(2).Y = FinY - 20
            SquarePts(3).X = 20
            SquarePts(3).Y = FinY - 10
            BufferGraphic.FillPolygon(BrushPt, SquarePts)

            f.Dispose()
        End If

        ' All pens, brushes, paths and the font created in this method are released here on every
        ' path through it.
        f.Dispose()
        PenPt.Dispose()
        PenRedPt.Dispose()
        BrushPt.Dispose()
        BrushClear.Dispose()
        path.Dispose()
        path1.Dispose()
        BrushNotePix.Dispose()
        fGraf = Nothing

        ' With NoVideo the frame stays only in the buffer, for example for later use without
        ' showing it. Otherwise BufferBitmapPianta is copied to the picture box at 0,0 through a
        ' temporary Graphics that is released at once.
        If NoVideo = False Then
            If BufferBitmapPianta IsNot Nothing Then
                Using gPic As Graphics = PicCADPianta.CreateGraphics
                    gPic.DrawImage(BufferBitmapPianta, 0, 0)
                End Using
            End If
        End If

        'aggiorna il quadro d'unione se e' attivo
        If VistaPanoramica And ThpFinCAD = CAD_PIANTA Then
            frm_vistapanor.MinRiqX = ScreenToRealX(0)
            frm_vistapanor.MinRiqY = ScreenToRealY(FinY)
            frm_vistapanor.MaxRiqX = ScreenToRealX(FinX)
            frm_vistapanor.MaxRiqY = ScreenToRealY(0)
            frm_vistapanor.DisegnaVistaPanoramica(False)
        End If

    End Sub

End Class

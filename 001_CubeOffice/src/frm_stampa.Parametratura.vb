' Builds the printed and previewed output of the print form. StampaParametratura draws a
' coordinate grid, labels and border onto a PrintPageEventArgs page in one of five modes. The
' helpers build dimension strings, oriented text rectangles, line-pattern strokes and font styles
' for drawing entities. DisegnaPagina and CentraSuFoglio work on a scaled picture of the sheet.
' Form-level state is shared between these methods: the Param* grid settings, ScalaStampa,
' FattUniMis, MyPrinterSetting, MinX/MaxX/MinY/MaxY, and the ColorPrint/WidthPrint arrays that
' StiliDefault resets. CentraSuFoglio writes txt_orX and txt_orY, and DisegnaPagina reads them
' back as the preview origin.
Imports CubeDoc

Partial Public Class frm_stampa
    Inherits System.Windows.Forms.Form

    'Dichiaro l'oggetto PrinterSetting che sarà utilizzato per fare riferimento alla stampante

    'Restituisce la stringa di quotatura relativa ad un oggetto CAD disegno
    Private Function StringaQuotaturaPrinter(ByVal EntCAD As Types.Disegno) As String
        ' Builds the label of a dimension entity from its measured value Vertex(10).z, with the
        ' number of decimals taken from Vertex(10).y.
        Dim Stringa As String
        Dim FlagTipo As Short

        ' FlagTipo comes from estrai applied to the entity's Stri with the "·" separator. A value
        ' of 3 replaces the number with StrEstr(2), a value of 2 wraps the number between
        ' StrEstr(0) and StrEstr(1), and any other value returns the bare number.
        FlagTipo = estrai("·", EntCAD.Stri)
        If FlagTipo <> 3 Then
            ' Each whole value from 0 to 8 picks a mask with that many decimals, so 3 gives
            ' "0.000". Any other value, including a fractional one such as 2.5, falls to the
            ' two-decimal mask.
            Select Case EntCAD.Vertex(10).y
                Case 0
                    Stringa = MyOutFormat(EntCAD.Vertex(10).z, "0", 0)
                Case 1
                    Stringa = MyOutFormat(EntCAD.Vertex(10).z, "0.0", 0)
                Case 2
                    Stringa = MyOutFormat(EntCAD.Vertex(10).z, "0.00", 0)
                Case 3
                    Stringa = MyOutFormat(EntCAD.Vertex(10).z, "0.000", 0)
                Case 4
                    Stringa = MyOutFormat(EntCAD.Vertex(10).z, "0.0000", 0)
                Case 5
                    Stringa = MyOutFormat(EntCAD.Vertex(10).z, "0.00000", 0)
                Case 6
                    Stringa = MyOutFormat(EntCAD.Vertex(10).z, "0.000000", 0)
                Case 7
                    Stringa = MyOutFormat(EntCAD.Vertex(10).z, "0.0000000", 0)
                Case 8
                    Stringa = MyOutFormat(EntCAD.Vertex(10).z, "0.00000000", 0)
                Case Else
                    Stringa = MyOutFormat(EntCAD.Vertex(10).z, "0.00", 0)
            End Select
            If FlagTipo = 2 Then
                Stringa = StrEstr(0) + Stringa + StrEstr(1)
            End If
        Else
            Stringa = StrEstr(2)
        End If
        Return Stringa
    End Function

    'Crea l'array a 4 punti di un rettangolo orientato contenete il testo del disegno
    Private Sub RettangoloTestoPrinter(ByRef ArrayPoint() As PointF, ByVal EntCad As Types.Disegno, ByVal FontGen As Font, ByVal Orig As PointF, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        ' Fills the first four slots of the caller's array, so the array must already hold at
        ' least four points. Text entities (Tipo 10) and dimension labels (Tipo 12) get the four
        ' corners of their text box, rotated by the entity angle in radians. Any other Tipo leaves
        ' the array untouched.
        Dim SizeString As New SizeF

        ' Text uses anchor Vertex(1) and angle Vertex(2).y. Point 0 sits 0.2 text heights along
        ' the perpendicular, point 1 one height back, point 2 one width along the angle and point
        ' 3 one height forward. With angle 0, height 10, width 50 and anchor (100,200) this gives
        ' (100,202), (100,192), (150,192), (150,202).
        If EntCad.Tipo = 10 Then
            SizeString = e.Graphics.MeasureString(EntCad.Stri, FontGen)
            ArrayPoint(0).X = RealToPrinterX(EntCad.Vertex(1).x, Orig.X) + SizeString.Height * 0.2F * Math.Cos(EntCad.Vertex(2).y + Math.PI / 2)
            ArrayPoint(0).Y = RealToPrinterY(EntCad.Vertex(1).y, Orig.Y) + SizeString.Height * 0.2F * Math.Sin(EntCad.Vertex(2).y + Math.PI / 2)
            ArrayPoint(1).X = ArrayPoint(0).X - SizeString.Height * Math.Cos(EntCad.Vertex(2).y + Math.PI / 2)
            ArrayPoint(1).Y = ArrayPoint(0).Y - SizeString.Height * Math.Sin(EntCad.Vertex(2).y + Math.PI / 2)
            ArrayPoint(2).X = ArrayPoint(1).X + SizeString.Width * Math.Cos(EntCad.Vertex(2).y)
            ArrayPoint(2).Y = ArrayPoint(1).Y + SizeString.Width * Math.Sin(EntCad.Vertex(2).y)
            ArrayPoint(3).X = ArrayPoint(2).X + SizeString.Height * Math.Cos(EntCad.Vertex(2).y + Math.PI / 2)
            ArrayPoint(3).Y = ArrayPoint(2).Y + SizeString.Height * Math.Sin(EntCad.Vertex(2).y + Math.PI / 2)
        ElseIf EntCad.Tipo = 12 Then
            ' Dimension labels measure the string from StringaQuotaturaPrinter and use anchor
            ' Vertex(9) and angle Vertex(11).x. Point 0 is offset by a full height, so point 1
            ' lands exactly on the anchor.
            SizeString = e.Graphics.MeasureString(StringaQuotaturaPrinter(EntCad), FontGen)
            ArrayPoint(0).X = RealToPrinterX(EntCad.Vertex(9).x, Orig.X) + SizeString.Height * Math.Cos(EntCad.Vertex(11).x + Math.PI / 2)
            ArrayPoint(0).Y = RealToPrinterY(EntCad.Vertex(9).y, Orig.Y) + SizeString.Height * Math.Sin(EntCad.Vertex(11).x + Math.PI / 2)
            ArrayPoint(1).X = ArrayPoint(0).X - SizeString.Height * Math.Cos(EntCad.Vertex(11).x + Math.PI / 2)
            ArrayPoint(1).Y = ArrayPoint(0).Y - SizeString.Height * Math.Sin(EntCad.Vertex(11).x + Math.PI / 2)
            ArrayPoint(2).X = ArrayPoint(1).X + SizeString.Width * Math.Cos(EntCad.Vertex(11).x)
            ArrayPoint(2).Y = ArrayPoint(1).Y + SizeString.Width * Math.Sin(EntCad.Vertex(11).x)
            ArrayPoint(3).X = ArrayPoint(2).X + SizeString.Height * Math.Cos(EntCad.Vertex(11).x + Math.PI / 2)
            ArrayPoint(3).Y = ArrayPoint(2).Y + SizeString.Height * Math.Sin(EntCad.Vertex(11).x + Math.PI / 2)
        End If
    End Sub

    ''' <summary>
    ''' Draws the grid in the mode set by Parametratura. Modes 1 to 3 put crosses and labels on grid
    ''' nodes. Mode 4 puts edge labels and a border rectangle. Mode 5 is mode 4 plus crosses at
    ''' interior nodes. Pen and brush colour come from the layer ParamLayer, or from the
    ''' ColorPrint/WidthPrint mapping when op_stili is checked.
    ''' </summary>
    Private Sub StampaParametratura(ByVal Orig As PointF, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        Dim i As Short
        Dim j As Double
        Dim JJ As Double
        Dim XstrConv As String, YstrConv As String
        Dim MaxX As Double, MinX As Double
        Dim MaxY As Double, MinY As Double
        Dim XQuoto As Single, YQuoto As Single, XconvPrinter As Single, YconvPrinter As Single
        Dim SizeString As New SizeF, Lay As Types.Layer
        Dim CrpFile As System.Drawing.Drawing2D.GraphicsPath
        Dim FontSize As Single
        Dim FontGen As Font
        Dim Pennello As SolidBrush
        Dim Penna As Pen
        Dim LayActive As CubeDoc.CubeLayers

        CrpFile = New System.Drawing.Drawing2D.GraphicsPath
        LayActive = getActiveDocument().GetLayers
        Lay = LayActive.LayerByIndex(ParamLayer)

        'caratteristiche stilo linee del layer

        i = Lay.colore
        ' Font size scales with ParamDmFont and the unit factors. For example, ParamDmFont 2.5
        ' with FattUniMis and UniMisDist both 1 gives 2.5/1000*4 = 0.01.
        FontSize = (ParamDmFont / 1000) * FattUniMis * 4 * UniMisDist
        FontGen = New Font(ParamNomeFont, FontSize, FontStyle.Regular)

        Pennello = New SolidBrush(AppShared.GlobalColorTable.GlobalColorTable.ColorTable(i))
        Penna = New Pen(AppShared.GlobalColorTable.GlobalColorTable.ColorTable(i))
        Penna.Width = Lay.spessore / 10

        ' With print styles on, the layer colour index i is remapped through ColorPrint, and the
        ' width becomes WidthPrint(i)/10. After StiliDefault the colour is unchanged and the width
        ' is 0.1.
        If op_stili.Checked = True Then
            Penna.Color = AppShared.GlobalColorTable.GlobalColorTable.ColorTable(ColorPrint(i))
            Penna.Width = WidthPrint(i) / 10
        End If

        ' An empty or inverted range exits at once and draws nothing.
        If ParamMinX >= ParamMaxX Or ParamMinY >= ParamMaxY Then GoTo fine
        'calcolo del primo punto di parametratura
        If Parametratura <> 4 Then
            ' Each bound is rounded to the nearest multiple of the step with CInt, which uses
            ' banker's rounding. With step 100, 1230 becomes 1200 and 1870 becomes 1900, so the
            ' node range can start below or end above the requested range.
            MinX = CInt(ParamMinX / ParamPassoX) * ParamPassoX
            MaxX = CInt(ParamMaxX / ParamPassoX) * ParamPassoX
            MinY = CInt(ParamMinY / ParamPassoY) * ParamPassoY
            MaxY = CInt(ParamMaxY / ParamPassoY) * ParamPassoY
        Else
            ' Mode 4 widens the rounded range by one step on each side, so with the figures above
            ' it runs from 1100 to 2000. The label loops later filter this back to the requested
            ' range.
            MinX = (CInt(ParamMinX / ParamPassoX) - 1) * ParamPassoX
            MaxX = (CInt(ParamMaxX / ParamPassoX) + 1) * ParamPassoX
            MinY = (CInt(ParamMinY / ParamPassoY) - 1) * ParamPassoY
            MaxY = (CInt(ParamMaxY / ParamPassoY) + 1) * ParamPassoY
        End If

        ' In these modes ParamDmCroce is added to coordinates that are already converted to
        ' printer units. In modes 4 and 5 the edge offsets are added to real coordinates before
        ' conversion.
        If Parametratura = 1 Or Parametratura = 2 Or Parametratura = 3 Then 'se stampo punti o croci
            For j = MinX To MaxX Step ParamPassoX
                XconvPrinter = RealToPrinterX(j, Orig.X)
                For JJ = MinY To MaxY Step ParamPassoY
                    YconvPrinter = RealToPrinterY(JJ, Orig.Y)
                    If Parametratura = 1 Or Parametratura = 2 Then   'se stampo croci   
                        'disegno della croce con primitive
                        CrpFile.AddLine(XconvPrinter - (ParamDmCroce / 2), YconvPrinter, XconvPrinter + (ParamDmCroce / 2), YconvPrinter)
                        ' Closing the figure after each segment keeps the path from joining one
                        ' segment to the next when the whole path is drawn at once.
                        CrpFile.CloseFigure()
                        CrpFile.AddLine(XconvPrinter, YconvPrinter - (ParamDmCroce / 2), XconvPrinter, YconvPrinter + (ParamDmCroce / 2))
                        CrpFile.CloseFigure()
                    End If
                    'se stampo all'unione del reticolo
                    If Parametratura = 3 Then
                        ' Mode 3 draws crosses only at nodes whose X or Y equals one of the
                        ' rounded bounds, so only the outer ring of the grid gets crosses.
                        If j = MinX Or j = MaxX Or JJ = MinY Or JJ = MaxY Then
                            'disegna della croce con primitive
                            CrpFile.AddLine(XconvPrinter - (ParamDmCroce / 2), YconvPrinter, XconvPrinter + (ParamDmCroce / 2), YconvPrinter)
                            CrpFile.CloseFigure()
                            CrpFile.AddLine(XconvPrinter, YconvPrinter - (ParamDmCroce / 2), XconvPrinter, YconvPrinter + (ParamDmCroce / 2))
                            CrpFile.CloseFigure()
                        End If
                    End If

                    If Parametratura = 2 Or Parametratura = 3 Then  'se stampo coordinate
                        YstrConv = MyOutFormat(JJ, dec_coord, 0)
                        XstrConv = MyOutFormat(j, dec_coord, 0)
                        If j = MinX Or j = MaxX Or JJ = MinY Or JJ = MaxY Then
                            ' The origin moves to the node, and the Y value is written to the
                            ' right of it. After a 270 degree rotation the X value is written
                            ' along the vertical. ResetTransform must follow, or every later
                            ' drawing would inherit the shift and rotation.
                            e.Graphics.TranslateTransform(XconvPrinter, YconvPrinter)
                            e.Graphics.DrawString(YstrConv, Fontgen, Pennello, (ParamDmCroce / 1.8), (-FontSize / ScalaStampa * FattUniMis / 2.5))
                            e.Graphics.RotateTransform(270)
                            e.Graphics.DrawString(XstrConv, Fontgen, Pennello, (ParamDmCroce / 1.8), (-FontSize / ScalaStampa * FattUniMis / 2.5))
                            e.Graphics.ResetTransform()
                        End If
                    End If

                    ' Mode 1 labels every node, not just border nodes. Its vertical text offset is
                    ' derived from ParamDmFont rather than FontSize.
                    If Parametratura = 1 Then       'se stampo solo croci
                        YstrConv = MyOutFormat(JJ, dec_coord, 0)
                        XstrConv = MyOutFormat(j, dec_coord, 0)
                        e.Graphics.TranslateTransform(XconvPrinter, YconvPrinter)
                        e.Graphics.DrawString(YstrConv, Fontgen, Pennello, (ParamDmCroce / 1.8), -ParamDmFont / ScalaStampa * FattUniMis / 2.5)
                        e.Graphics.RotateTransform(270)
                        e.Graphics.DrawString(XstrConv, Fontgen, Pennello, (ParamDmCroce / 1.8), -ParamDmFont / ScalaStampa * FattUniMis / 2.5)
                        e.Graphics.ResetTransform()
                    End If
                Next
            Next

            ' All crosses collected for modes 1 to 3 are stroked in a single call with the layer
            ' or style pen.
            e.Graphics.DrawPath(Penna, CrpFile)      'chiudo parametratura croce, punto
        End If

        If Parametratura = 4 Or Parametratura = 5 Then 'se stampo rettangolo o reticolo
            For j = MinX To MaxX Step ParamPassoX
                ' Only steps inside the requested range are labelled. A rounded or widened bound
                ' such as 1200 below a ParamMinX of 1230 is skipped. Each X value is drawn rotated
                ' above ParamMaxY and below ParamMinY.
                If j >= ParamMinX And j <= ParamMaxX Then
                    XstrConv = MyOutFormat(j, dec_coord, 0)
                    XQuoto = RealToPrinterX(j, Orig.X)
                    YQuoto = RealToPrinterY(ParamMaxY, Orig.Y)
                    XconvPrinter = RealToPrinterX(j, Orig.X)
                    YconvPrinter = RealToPrinterY(ParamMaxY + ParamDmCroce / 2, Orig.Y)
                    XQuoto = RealToPrinterX(j, Orig.X) - FontSize / 1.2
                    YQuoto = RealToPrinterY(ParamMaxY + ParamDmCroce / 1.8, Orig.Y)
                    e.Graphics.TranslateTransform(XQuoto, YQuoto)
                    e.Graphics.RotateTransform(270)
                    e.Graphics.DrawString(XstrConv, Fontgen, Pennello, 0, 0)
                    e.Graphics.ResetTransform()

                    XQuoto = RealToPrinterX(j, Orig.X)
                    YQuoto = RealToPrinterY(ParamMinY, Orig.Y)
                    XconvPrinter = RealToPrinterX(j, Orig.X)
                    YconvPrinter = RealToPrinterY(ParamMinY - ParamDmCroce / 2, Orig.Y)
                    SizeString = e.Graphics.MeasureString(XstrConv, Fontgen)
                    XQuoto = RealToPrinterX(j, Orig.X) - FontSize / 1.2
                    ' The bottom label's origin is shifted by the measured string width. This way
                    ' the rotated text is placed by its far end, mirroring the top label across
                    ' the border.
                    YQuoto = RealToPrinterY(ParamMinY - ParamDmCroce / 1.8, Orig.Y) + SizeString.Width
                    e.Graphics.TranslateTransform(XQuoto, YQuoto)
                    e.Graphics.RotateTransform(270)
                    e.Graphics.DrawString(XstrConv, Fontgen, Pennello, 0, 0)
                    e.Graphics.ResetTransform()
                End If
            Next
            'riporto a sinistra e a destra
            For j = MinY To MaxY Step ParamPassoY
                If j >= ParamMinY And j <= ParamMaxY Then
                    YstrConv = MyOutFormat(j, dec_coord, 0)
                    YQuoto = RealToPrinterY(j, Orig.Y)
                    XQuoto = RealToPrinterX(ParamMaxX, Orig.X)
                    YconvPrinter = RealToPrinterY(j, Orig.Y)
                    XconvPrinter = RealToPrinterX(ParamMaxX + ParamDmCroce / 2, Orig.X)
                    XQuoto = RealToPrinterX(ParamMaxX + ParamDmCroce / 1.8, Orig.X)
                    YQuoto = RealToPrinterY(j, Orig.Y) - FontSize / 1.2
                    e.Graphics.TranslateTransform(XQuoto, YQuoto)
                    e.Graphics.DrawString(YstrConv, Fontgen, Pennello, 0, 0)
                    e.Graphics.ResetTransform()

                    XQuoto = RealToPrinterX(ParamMinX, Orig.X)
                    YQuoto = RealToPrinterY(j, Orig.Y)
                    XconvPrinter = RealToPrinterX(ParamMinX - ParamDmCroce / 2, Orig.X)
                    YconvPrinter = RealToPrinterY(j, Orig.Y)
                    SizeString = e.Graphics.MeasureString(YstrConv, Fontgen)
                    ' Left-side labels subtract their measured width, so the text ends
                    ' ParamDmCroce/1.8 outside ParamMinX. Right-side labels start that far beyond
                    ' ParamMaxX.
                    XQuoto = RealToPrinterX(ParamMinX - ParamDmCroce / 1.8, Orig.X) - SizeString.Width
                    YQuoto = RealToPrinterY(j, Orig.Y) - FontSize / 1.2
                    e.Graphics.TranslateTransform(XQuoto, YQuoto)
                    e.Graphics.DrawString(YstrConv, Fontgen, Pennello, 0, 0)
                    e.Graphics.ResetTransform()
                End If
            Next

            'stampo il quadrato
            XQuoto = RealToPrinterX(ParamMinX, Orig.X)
            YQuoto = RealToPrinterY(ParamMinY, Orig.Y)
            XconvPrinter = RealToPrinterX(ParamMaxX, Orig.X)
            YconvPrinter = RealToPrinterY(ParamMaxY, Orig.Y)
            ' The rectangle is anchored at the printer point of (ParamMinX, ParamMaxY). Its height
            ' is the printer Y of ParamMinY minus that of ParamMaxY.
            e.Graphics.DrawRectangle(Penna, XQuoto, YconvPrinter, XconvPrinter - XQuoto, YQuoto - YconvPrinter)
        End If

        ' Mode 5 adds a cross at every node inside the requested range. The path is still empty
        ' here because the mode 1 to 3 branch did not run.
        If Parametratura = 5 Then   'se stampo il reticolo
            For j = MinX To MaxX Step ParamPassoX
                If j >= ParamMinX And j <= ParamMaxX Then
                    XconvPrinter = RealToPrinterX(j, Orig.X)
                    For JJ = MinY To MaxY Step ParamPassoY
                        If JJ >= ParamMinY And JJ <= ParamMaxY Then
                            YconvPrinter = RealToPrinterY(JJ, Orig.Y)
                            'disegna croce in primitive
                            CrpFile.AddLine(XconvPrinter - (ParamDmCroce / 2), YconvPrinter, XconvPrinter + (ParamDmCroce / 2), YconvPrinter)
                            CrpFile.CloseFigure()
                            CrpFile.AddLine(XconvPrinter, YconvPrinter - (ParamDmCroce / 2), XconvPrinter, YconvPrinter + (ParamDmCroce / 2))
                            CrpFile.CloseFigure()
                        End If
                    Next
                End If
            Next
            e.Graphics.DrawPath(Penna, CrpFile)
        End If
        ' The font, brush and pen were created inside this method and are released here, after the
        ' last draw call.
        Fontgen.Dispose()
        Pennello.Dispose()
        Penna.Dispose()
fine:
    End Sub

    ''' <summary>
    ''' Returns the axis-aligned bounding box of the points, such as the four corners from
    ''' RettangoloTestoPrinter. Slot 0 is read unconditionally, so the array must not be empty. The
    ''' corners (100,202), (100,192), (150,192), (150,202) give X 100, Y 192, width 50, height 10.
    ''' </summary>
    Private Function RettangoloPoli(ByVal ArrayPoint() As PointF) As RectangleF

        Dim i As Integer
        Dim MinX As Single = ArrayPoint(0).X, MaxX As Single = ArrayPoint(0).X
        Dim MinY As Single = ArrayPoint(0).Y, MaxY As Single = ArrayPoint(0).Y

        For i = 1 To ArrayPoint.GetUpperBound(0)
            If ArrayPoint(i).X < MinX Then MinX = ArrayPoint(i).X
            If ArrayPoint(i).X > MaxX Then MaxX = ArrayPoint(i).X
            If ArrayPoint(i).Y < MinY Then MinY = ArrayPoint(i).Y
            If ArrayPoint(i).Y > MaxY Then MaxY = ArrayPoint(i).Y
        Next
        RettangoloPoli.X = MinX
        RettangoloPoli.Y = MinY
        RettangoloPoli.Width = MaxX - MinX
        RettangoloPoli.Height = MaxY - MinY
        ' A width or height of exactly zero becomes 1, so a point or a straight line still yields
        ' a rectangle with area.
        If RettangoloPoli.Width = 0 Then RettangoloPoli.Width = 1
        If RettangoloPoli.Height = 0 Then RettangoloPoli.Height = 1
    End Function

    'Disegna il motivo tipologico di un tipo di linea in un punto, con azimut az, scalato a ScalaTL
    Private Sub DisegnaMotivoLinea(ByVal ptoLin As Types.co2d, ByVal idLine As Short, ByVal ScalaTL As Single, ByVal az As Double, ByVal e As System.Drawing.Printing.PrintPageEventArgs, ByVal Penna As Pen, ByVal Orig As PointF)
        ' Draws one repetition of a line type's pattern at ptoLin. The pattern is taken from the
        ' active document's line table by idLine, rotated by az, scaled by ScalaTL and converted
        ' to printer coordinates.
        Dim Index1 As Short
        Dim TipoLin As Types.TipoLinea
        Dim xConvinv1 As Single
        Dim yConvinv1 As Single
        Dim xConvinv2 As Single
        Dim yConvinv2 As Single

        Dim ArrLayers As CubeDoc.CubeLineTable
        ArrLayers = getActiveDocument().GetLineTable
        Dim funz As New ThpCAD
        funz.AzimutToDirez(az)

        TipoLin = ArrLayers.LineTypeByIndex(idLine)
        ' Each group of four Pattern values is one stroke: start offset then end offset, both in
        ' pattern-local axes. They are rotated as x*cos+y*sin and -x*sin+y*cos. With az 0 in the
        ' loop, a stroke (0,0,1,0) at scale 2 from (10,5) runs to (12,5). The Pattern length must
        ' be a multiple of four, or Index1+3 runs past the end.
        For Index1 = 0 To TipoLin.Pattern.GetUpperBound(0) Step 4
            'processo il tratto (istruzione da 4 valori)
            'inizio del tratto
            xConvinv1 = RealToPrinterX(ptoLin.x + TipoLin.Pattern(Index1) * Math.Cos(az) * ScalaTL + TipoLin.Pattern(Index1 + 1) * Math.Sin(az) * ScalaTL, Orig.X)
            yConvinv1 = RealToPrinterY(ptoLin.y - TipoLin.Pattern(Index1) * Math.Sin(az) * ScalaTL + TipoLin.Pattern(Index1 + 1) * Math.Cos(az) * ScalaTL, Orig.Y)
            'fine del tratto
            xConvinv2 = RealToPrinterX((ptoLin.x + TipoLin.Pattern(Index1 + 2) * Math.Cos(az) * ScalaTL) + (TipoLin.Pattern(Index1 + 3) * Math.Sin(az) * ScalaTL), Orig.X)
            yConvinv2 = RealToPrinterY((ptoLin.y - TipoLin.Pattern(Index1 + 2) * Math.Sin(az) * ScalaTL) + (TipoLin.Pattern(Index1 + 3) * Math.Cos(az) * ScalaTL), Orig.Y)
            e.Graphics.DrawLine(Penna, xConvinv1, yConvinv1, xConvinv2, yConvinv2)
        Next
    End Sub

    ''' <summary>
    ''' Maps three entity fields to font style: Spessore 1 adds Bold, TipoLin 1 adds Underline and
    ''' Flag 1 adds Italic, with the family from StriNomi. For example, Spessore 1, TipoLin 0 and
    ''' Flag 1 give Bold Or Italic. The eight blocks cover every 0/1 combination, and any other
    ''' value leaves the caller's FontGen as it was.
    ''' </summary>
    Private Sub ImpostaFont(ByRef FontGen As Font, ByVal EntCAD As Types.Disegno, ByVal FontDim As Single)

        If EntCAD.Spessore = 0 And EntCAD.TipoLin = 0 And EntCAD.Flag = 0 Then
            FontGen = New Font(EntCAD.StriNomi, FontDim, FontStyle.Regular)
            GoTo Uscita
        End If
        If EntCAD.Spessore = 1 And EntCAD.TipoLin = 1 And EntCAD.Flag = 1 Then
            FontGen = New Font(EntCAD.StriNomi, FontDim, FontStyle.Bold Or FontStyle.Italic Or FontStyle.Underline)
            GoTo Uscita
        End If
        If EntCAD.Spessore = 0 And EntCAD.TipoLin = 1 And EntCAD.Flag = 1 Then
            FontGen = New Font(EntCAD.StriNomi, FontDim, FontStyle.Italic Or FontStyle.Underline)
            GoTo Uscita
        End If
        If EntCAD.Spessore = 1 And EntCAD.TipoLin = 0 And EntCAD.Flag = 1 Then
            FontGen = New Font(EntCAD.StriNomi, FontDim, FontStyle.Bold Or FontStyle.Italic)
            GoTo Uscita
        End If
        If EntCAD.Spessore = 1 And EntCAD.TipoLin = 1 And EntCAD.Flag = 0 Then
            FontGen = New Font(EntCAD.StriNomi, FontDim, FontStyle.Bold Or FontStyle.Underline)
            GoTo Uscita
        End If
        If EntCAD.Spessore = 0 And EntCAD.TipoLin = 0 And EntCAD.Flag = 1 Then
            FontGen = New Font(EntCAD.StriNomi, FontDim, FontStyle.Italic)
            GoTo Uscita
        End If
        If EntCAD.Spessore = 1 And EntCAD.TipoLin = 0 And EntCAD.Flag = 0 Then
            FontGen = New Font(EntCAD.StriNomi, FontDim, FontStyle.Bold)
            GoTo Uscita
        End If
        If EntCAD.Spessore = 0 And EntCAD.TipoLin = 1 And EntCAD.Flag = 0 Then
            FontGen = New Font(EntCAD.StriNomi, FontDim, FontStyle.Underline)
        End If
Uscita:

    End Sub

    ''' <summary>
    ''' Renders a small preview of the sheet into PicPagina. It draws a grey shadow, the white
    ''' sheet, and a translucent cyan rectangle for the printed area, placed at the origin typed in
    ''' txt_orX and txt_orY and labelled with its size in mm.
    ''' </summary>
    Private Sub DisegnaPagina()
        Dim Pennello As New SolidBrush(Color.DarkGray)
        Dim Penna As New Pen(Color.Black)
        Dim FontGen As New Font("Arial", 10, FontStyle.Regular)
        Dim FattConversione As Single
        Dim PuntoOrigine As New PointF
        Dim DimensioneArea As Size
        Me.Cursor = Cursors.WaitCursor
        Dim graph As Graphics
        Dim bmap As Bitmap

        ' The picture is drawn off-screen on a bitmap the size of PicPagina and assigned in one
        ' step at the end.
        bmap = New Bitmap(PicPagina.Size.Width, PicPagina.Size.Height, PicPagina.CreateGraphics)
        graph = Graphics.FromImage(bmap)
        graph.Clear(PicPagina.BackColor)
        Penna.Width = 1
        ' Val reads the leading number of the text, so a non-numeric box gives an origin of 0.
        PuntoOrigine.X = Val(txt_orX.Text)
        PuntoOrigine.Y = Val(txt_orY.Text)

        If Not MyPrinterSetting.DefaultPageSettings.Landscape Then
            graph.FillRectangle(Pennello, 15, 15, 147, 205)
            Pennello.Color = Color.White
            graph.FillRectangle(Pennello, 10, 10, 142, 200)
            graph.DrawRectangle(Penna, 10, 10, 142, 200)
            'calcolo delle dimensioni dell'area
            DimensioneArea.Width = (MaxX - MinX) / ScalaStampa * FattUniMis
            DimensioneArea.Height = (MaxY - MinY) / ScalaStampa * FattUniMis

            ' The sheet is 142 pixels wide in portrait (200 in landscape, using the paper height),
            ' and one factor scales both axes. If the paper width times inchTOmm is 210, the
            ' factor is about 0.676, and an origin of 20 maps to 10+13.5 = 23.5 pixels.
            FattConversione = 142 / (MyPrinterSetting.DefaultPageSettings.PaperSize.Width * inchTOmm)
            Pennello.Color = Color.FromArgb(64, 0, 255, 255)
            ' DimensioneArea is a Size, so the computed millimetres are rounded to whole numbers
            ' before scaling and labelling.
            graph.FillRectangle(Pennello, 10 + PuntoOrigine.X * FattConversione, 10 + PuntoOrigine.Y * FattConversione, DimensioneArea.Width * FattConversione, DimensioneArea.Height * FattConversione)
            Pennello.Color = Color.Black
            graph.DrawString(MyOutFormat(DimensioneArea.Width, "0", 0) + " mm", FontGen, Pennello, 50, 12)
            graph.DrawString(MyOutFormat(DimensioneArea.Height, "0", 0) + " mm", FontGen, Pennello, 12, 100)
        Else
            graph.FillRectangle(Pennello, 15, 15, 205, 147)
            Pennello.Color = Color.White
            graph.FillRectangle(Pennello, 10, 10, 200, 142)
            graph.DrawRectangle(Penna, 10, 10, 200, 142)
            'calcolo delle dimensioni dell'area
            DimensioneArea.Width = (MaxX - MinX) / ScalaStampa * FattUniMis
            DimensioneArea.Height = (MaxY - MinY) / ScalaStampa * FattUniMis

            FattConversione = 200 / (MyPrinterSetting.DefaultPageSettings.PaperSize.Height * inchTOmm)
            Pennello.Color = Color.FromArgb(64, 0, 255, 255)
            graph.FillRectangle(Pennello, 10 + PuntoOrigine.X * FattConversione, 10 + PuntoOrigine.Y * FattConversione, DimensioneArea.Width * FattConversione, DimensioneArea.Height * FattConversione)
            Pennello.Color = Color.Black
            graph.DrawString(MyOutFormat(DimensioneArea.Width, "0", 0) + " mm", FontGen, Pennello, 90, 12)
            graph.DrawString(MyOutFormat(DimensioneArea.Height, "0", 0) + " mm", FontGen, Pennello, 12, 65)
        End If

        ' A copy goes to the PictureBox so the working bitmap can be disposed right after.
        PicPagina.Image = bmap.Clone()

        Pennello.Dispose()
        Penna.Dispose()
        FontGen.Dispose()
        bmap.Dispose()
        graph.Dispose()

        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Writes into txt_orX and txt_orY the origin that centres the printed area on the sheet. Each
    ''' value is (paper dimension - area dimension)/2, and an area larger than the paper gives a
    ''' negative origin.
    ''' </summary>
    Private Sub CentraSuFoglio()
        Dim DimensioneArea As Size
        Me.Cursor = Cursors.WaitCursor
        If Not MyPrinterSetting.DefaultPageSettings.Landscape Then
            DimensioneArea.Width = (MaxX - MinX) / ScalaStampa * FattUniMis
            DimensioneArea.Height = (MaxY - MinY) / ScalaStampa * FattUniMis
            ' In portrait, a paper of 210 by 297 and an area of 150 by 200 give origins
            ' (210-150)/2 = 30 and (297-200)/2 = 48.5, before formatting with the "0" mask.
            txt_orX.Text = MyOutFormat((MyPrinterSetting.DefaultPageSettings.PaperSize.Width * inchTOmm - DimensioneArea.Width) / 2, "0", 0)
            txt_orY.Text = MyOutFormat((MyPrinterSetting.DefaultPageSettings.PaperSize.Height * inchTOmm - DimensioneArea.Height) / 2, "0", 0)
        Else
            DimensioneArea.Width = (MaxX - MinX) / ScalaStampa * FattUniMis
            DimensioneArea.Height = (MaxY - MinY) / ScalaStampa * FattUniMis
            ' In landscape the paper height pairs with the area width and the paper width with the
            ' area height, matching the swapped sheet in DisegnaPagina.
            txt_orX.Text = MyOutFormat((MyPrinterSetting.DefaultPageSettings.PaperSize.Height * inchTOmm - DimensioneArea.Width) / 2, "0", 0)
            txt_orY.Text = MyOutFormat((MyPrinterSetting.DefaultPageSettings.PaperSize.Width * inchTOmm - DimensioneArea.Height) / 2, "0", 0)
        End If
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Resets all 256 print-style slots: each colour maps to itself, the width to 1, and caps and
    ''' joins to 0. The four arrays must have room for index 255.
    ''' </summary>
    Private Sub StiliDefault()
        Dim Index As Short

        For Index = 0 To 255
            ColorPrint(Index) = Index
            WidthPrint(Index) = 1
            CapsPrint(Index) = 0
            JoinPrint(Index) = 0
        Next
    End Sub
End Class

' Finds, highlights and edits topographic points for the rito form. To pick a point,
' SelezionaSingoloPuntoTopo either opens a selection table or parses typed or clicked coordinates,
' then passes screen coordinates to RicercaPuntiTopo2D or RicercaPuntiTopo3D; each of these puts a
' 1-based point index, or 0 for no hit, in Snap_i. The Evidenzia and PuntiNotevoli routines draw
' outlines and grip markers onto a Graphics buffer supplied by the caller. Grip editing takes two
' steps over shared form state: CercaPuntiNotevoliPuntiTopo stores the grip kind in TipoGrips and
' the drag reference in P1Click, and ModificaByGripsPuntoTopo reads them, writes an undo record,
' applies the change and resets TipoGrips to 0. Both searches and the table picker return 0
' without searching when ThpFinCAD is 2.
Imports Microsoft.Win32
Imports CubeDoc.Types
Imports System.Math

Partial Public Class rito

    Inherits System.Windows.Forms.RibbonForm

    ''' <summary>
    ''' Tests the cursor, given in screen coordinates, against each named point on a visible,
    ''' unlocked layer and stores the 1-based index of the first match in Snap_i, or 0 if nothing
    ''' matches. Four targets are tried per point, in this order: the point itself, its label anchor
    ''' at Pos plus Offset, the rotation handle, and the label rectangle unless the layer hides
    ''' names. When points overlap, list order decides which one wins.
    ''' </summary>
    Private Sub RicercaPuntiTopo2D(ByVal cdsx As Single, ByVal cdsy As Single, ByRef Snap_i As Integer)
        ' Mode 2 offers no point picking, so the index is cleared and callers see no hit.
        If ThpFinCAD = 2 Then
            Snap_i = 0
            Exit Sub
        End If
        Dim Doc As CubeDoc.CubeDocument = getActiveDocument()
        Dim Lay As CubeDoc.CubeLayers = Doc.GetLayers()
        Dim ElencoPtoTopo As CubeDoc.CubePuntiTopo = Doc.GetPuntiTopo()
        Dim i As Integer
        Dim Lay_i As CubeDoc.Types.Layer
        Dim C(4) As co2d

        Snap_i = 0

        For i = 1 To ElencoPtoTopo.GetCount()
            Dim PuntoDaCompletare As CubeDoc.CubePuntoTopo = ElencoPtoTopo.PointByIndex(i)
            Lay_i = Lay.LayerByIndex(PuntoDaCompletare.Layer)
            ' A point whose layer index no longer resolves gets its Layer property set to 1, and
            ' the visibility and lock flags of layer 1 are used for it.
            If IsNothing(Lay_i) Then
                Lay_i = Lay.LayerByIndex(1)
                PuntoDaCompletare.Layer = 1
            End If

            ' Points without a name can never be picked. The conditions are joined with And, so
            ' all three are evaluated even when the name is empty.
            If PuntoDaCompletare.Nome <> "" And Lay_i.visibile = True And Lay_i.bloccato = False Then
                If SiPuntoSel(PuntoDaCompletare.Pos.x, PuntoDaCompletare.Pos.y, cdsx, cdsy) = True Then
                    Snap_i = i
                    Exit Sub
                End If

                If SiPuntoSel(PuntoDaCompletare.Pos.x + PuntoDaCompletare.OffsetX, PuntoDaCompletare.Pos.y + PuntoDaCompletare.OffsetY, cdsx, cdsy) = True Then
                    Snap_i = i
                    Exit Sub
                End If

                ' 0.70710677 is half the square root of 2, so the handle sits on a corner of the
                ' symbol square of side DimSimb, at angle π/4 + RotSimb, with Sin giving x and Cos
                ' giving y. With DimSimb = 2 and RotSimb = 0 both offsets are 2 × 0.7071 × 0.7071
                ' ≈ 1, so the handle is at Pos + (1, 1).
                If SiPuntoSel(PuntoDaCompletare.Pos.x + PuntoDaCompletare.DimSimb * 0.70710677F * Sin(PI / 4 + PuntoDaCompletare.RotSimb), PuntoDaCompletare.Pos.y + PuntoDaCompletare.DimSimb * 0.70710677F * Cos(PI / 4 + PuntoDaCompletare.RotSimb), cdsx, cdsy) = True Then
                    Snap_i = i
                    Exit Sub
                End If

                If Lay_i.NomiOFF = False Then
                    ' When it returns True, RettangoloTestoPuntoTopo has filled C with the label
                    ' corners in real coordinates. The cursor is therefore converted back to real
                    ' coordinates for the comparison, and only a PtoInside result of 4 counts as a
                    ' hit.
                    If RettangoloTestoPuntoTopo(PuntoDaCompletare, C, False) = True Then
                        If CubeDoc.CubeGeomUtils.PtoInside(C, 4, ScreenToRealX(cdsx), ScreenToRealY(cdsy), Teta) = 4 Then
                            Snap_i = i
                            Exit Sub
                        End If
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' 3D version of the search. Each candidate is projected into the current view, and only the
    ''' point itself and its label rectangle are tested; the label anchor and the rotation handle
    ''' are not.
    ''' </summary>
    Private Sub RicercaPuntiTopo3D(ByVal cdsx As Single, ByVal cdsy As Single, ByRef Snap_i As Integer)
        If ThpFinCAD = 2 Then
            Snap_i = 0
            Exit Sub
        End If
        Dim Doc As CubeDoc.CubeDocument = getActiveDocument()
        Dim Lay As CubeDoc.CubeLayers = Doc.GetLayers()
        Dim ElencoPtoTopo As CubeDoc.CubePuntiTopo = Doc.GetPuntiTopo()
        Dim i As Integer
        Dim Lay_i As CubeDoc.Types.Layer
        Dim C(4) As co2d
        Dim ptoinp As co2d

        ' The view angles are in grads, and multiplying by π/200 converts them to radians, so 100
        ' grads becomes π/2. The sines and cosines are computed once and reused for every point.
        Dim SenoBeta As Double = Sin(AngOriz * Pi / 200)
        Dim CosenoBeta As Double = Cos(AngOriz * Pi / 200)
        Dim SenoAlfa As Double = Sin(AngVert * Pi / 200)
        Dim CosenoAlfa As Double = Cos(AngVert * Pi / 200)

        Snap_i = 0

        For i = 1 To ElencoPtoTopo.GetCount()
            Dim PuntoDaCompletare As CubeDoc.CubePuntoTopo = ElencoPtoTopo.PointByIndex(i)
            Lay_i = Lay.LayerByIndex(PuntoDaCompletare.Layer)
            If IsNothing(Lay_i) Then
                Lay_i = Lay.LayerByIndex(1)
                PuntoDaCompletare.Layer = 1
            End If
            If PuntoDaCompletare.Nome <> "" And Lay_i.visibile = True And Lay_i.bloccato = False Then
                ' Positions are taken relative to OrigineVista3D and then projected at viewing
                ' distance DistPtoVis. SiPuntoSel3D compares the resulting view-plane coordinates
                ' with the cursor.
                ptoinp.x = From3Dto2DX(DistPtoVis, SenoBeta, SenoAlfa, CosenoBeta, CosenoAlfa, PuntoDaCompletare.Pos.x - OrigineVista3D.x, PuntoDaCompletare.Pos.y - OrigineVista3D.y, PuntoDaCompletare.Pos.z - OrigineVista3D.z)
                ptoinp.y = From3Dto2DY(DistPtoVis, SenoBeta, SenoAlfa, CosenoBeta, CosenoAlfa, PuntoDaCompletare.Pos.x - OrigineVista3D.x, PuntoDaCompletare.Pos.y - OrigineVista3D.y, PuntoDaCompletare.Pos.z - OrigineVista3D.z)

                If SiPuntoSel3D(ptoinp.x, ptoinp.y, cdsx, cdsy) = True Then
                    Snap_i = i
                    Exit Sub
                End If

                If Lay_i.NomiOFF = False Then
                    ' With its last argument True, the label rectangle comes back in the same
                    ' projected coordinates. For that reason the cursor is converted with the 3D
                    ' screen-to-real functions rather than projected.
                    If RettangoloTestoPuntoTopo(PuntoDaCompletare, C, True) Then
                        ptoinp.x = ScreenToRealX3D(cdsx)    'x punto inp cord 3D
                        ptoinp.y = ScreenToRealY3D(cdsy)    'y punto inp cord 3D

                        If CubeDoc.CubeGeomUtils.PtoInside(C, 4, ptoinp.x, ptoinp.y, Teta) = 4 Then
                            Snap_i = i
                            Exit Sub
                        End If
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Lets the user pick a point from a modal list dialog. idxPto is read after the dialog closes
    ''' and passed on unchanged; the caller treats 0 or less as no choice.
    ''' </summary>
    Private Sub SelezionaPuntoConTabella(ByRef Snap_i As Integer)
        If ThpFinCAD = 2 Then
            Snap_i = 0
            Exit Sub
        End If
        frm_sel_pto.ShowDialog()
        Snap_i = frm_sel_pto.idxPto
        frm_sel_pto.Close()
        frm_sel_pto.Dispose()
    End Sub

    ''' <summary>
    ''' Resolves one point from a command string and returns its index in Snap_i. Message 1070 is
    ''' the keyword that opens the table instead of parsing coordinates, and in that branch the
    ''' result is True only for an index above 0. Otherwise the result is False only when
    ''' EstraiCoordinate cannot parse the string. Parsed coordinates that hit nothing still return
    ''' True, so callers must also check Snap_i.
    ''' </summary>
    Private Function SelezionaSingoloPuntoTopo(ByVal StriCmd As String, ByRef CoordImp As co3d, ByRef ValTipoSnap As Short, ByRef Snap_i As Integer) As Boolean
        Dim CoSchX As Single
        Dim CoSchY As Single
        If StriCmd = MsgLoader.GetMsg(1070) Then
            SelezionaPuntoConTabella(Snap_i)
            If Snap_i <= 0 Then
                SelezionaSingoloPuntoTopo = False
            Else
                SelezionaSingoloPuntoTopo = True
            End If
        Else
            If EstraiCoordinate(StriCmd, CoordImp, ValTipoSnap, 0, "") = False Then
                SelezionaSingoloPuntoTopo = False
            Else
                ' Both searches take the cursor in screen space, so the parsed real coordinates
                ' are converted first. In mode 2, and in any mode other than plan or 3D, no search
                ' runs and Snap_i keeps whatever the caller passed in.
                If ThpFinCAD = CAD_PIANTA Then
                    CoSchX = RealToScreenX(CoordImp.x)
                    CoSchY = RealToScreenY(CoordImp.y)
                    Call RicercaPuntiTopo2D(CoSchX, CoSchY, Snap_i)
                ElseIf ThpFinCAD = 2 Then
                Else
                    'asso 3d
                    If ThpFinCAD = CAD_3D Then 'modalità 3D
                        ' In 3D the view origin is subtracted before converting to screen
                        ' coordinates.
                        CoSchX = RealToScreenX3D(CoordImp.x - OrigineVista3D.x)
                        CoSchY = RealToScreenY3D(CoordImp.y - OrigineVista3D.y)
                        Call RicercaPuntiTopo3D(CoSchX, CoSchY, Snap_i)
                    End If
                End If
                SelezionaSingoloPuntoTopo = True
            End If
        End If
    End Function

    ''' <summary>
    ''' Draws a dotted grey outline around the symbol square and the label rectangle of point Snap_i
    ''' in the 3D view; the index is not checked, so it must be valid. Each symbol corner is offset
    ''' from Pos in model space, then projected and converted to pixels. The label corners come back
    ''' from RettangoloTestoPuntoTopo already projected and only need converting.
    ''' </summary>
    Private Sub EvidenziaPuntoTopo3D(ByVal Snap_i As Integer, ByVal BufferGr As Graphics)
        Dim Doc As CubeDoc.CubeDocument = getActiveDocument()
        Dim Lay As CubeDoc.CubeLayers = Doc.GetLayers()
        Dim ElencoPtoTopo As CubeDoc.CubePuntiTopo = Doc.GetPuntiTopo()
        Dim PenLine As Pen
        Dim ptinp(4) As Point
        Dim i As Integer
        Dim PuntoDaCompletare As CubeDoc.CubePuntoTopo
        Dim C(4) As co2d

        Dim SenoBeta As Double = Sin(AngOriz * Pi / 200)
        Dim CosenoBeta As Double = Cos(AngOriz * Pi / 200)
        Dim SenoAlfa As Double = Sin(AngVert * Pi / 200)
        Dim CosenoAlfa As Double = Cos(AngVert * Pi / 200)

        PenLine = New Pen(Color.Gray)
        PenLine.Width = 1
        PenLine.DashStyle = Drawing2D.DashStyle.Dot
        PuntoDaCompletare = ElencoPtoTopo.PointByIndex(Snap_i)
        ' Corners at π/4, 3π/4, 5π/4 and 7π/4 plus RotSimb, each at distance DimSimb × 0.7071,
        ' form a square of side DimSimb. With RotSimb = 0 and DimSimb = 2 the first corner is Pos
        ' − (1, 1) and the third is Pos + (1, 1), which is where the rotation handle sits. A size
        ' of zero draws no square.
        If PuntoDaCompletare.DimSimb > 0 Then
            ptinp(0).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, SenoBeta, SenoAlfa, CosenoBeta, CosenoAlfa, PuntoDaCompletare.Pos.x - PuntoDaCompletare.DimSimb * 0.70710677F * Sin(PI / 4 + PuntoDaCompletare.RotSimb) - OrigineVista3D.x, PuntoDaCompletare.Pos.y - PuntoDaCompletare.DimSimb * 0.70710677F * Cos(PI / 4 + PuntoDaCompletare.RotSimb) - OrigineVista3D.y, PuntoDaCompletare.Pos.z - OrigineVista3D.z))
            ptinp(0).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, SenoBeta, SenoAlfa, CosenoBeta, CosenoAlfa, PuntoDaCompletare.Pos.x - PuntoDaCompletare.DimSimb * 0.70710677F * Sin(PI / 4 + PuntoDaCompletare.RotSimb) - OrigineVista3D.x, PuntoDaCompletare.Pos.y - PuntoDaCompletare.DimSimb * 0.70710677F * Cos(PI / 4 + PuntoDaCompletare.RotSimb) - OrigineVista3D.y, PuntoDaCompletare.Pos.z - OrigineVista3D.z))
            ptinp(1).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, SenoBeta, SenoAlfa, CosenoBeta, CosenoAlfa, PuntoDaCompletare.Pos.x - PuntoDaCompletare.DimSimb * 0.70710677F * Sin(3 * PI / 4 + PuntoDaCompletare.RotSimb) - OrigineVista3D.x, PuntoDaCompletare.Pos.y - PuntoDaCompletare.DimSimb * 0.70710677F * Cos(3 * PI / 4 + PuntoDaCompletare.RotSimb) - OrigineVista3D.y, PuntoDaCompletare.Pos.z - OrigineVista3D.z))
            ptinp(1).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, SenoBeta, SenoAlfa, CosenoBeta, CosenoAlfa, PuntoDaCompletare.Pos.x - PuntoDaCompletare.DimSimb * 0.70710677F * Sin(3 * PI / 4 + PuntoDaCompletare.RotSimb) - OrigineVista3D.x, PuntoDaCompletare.Pos.y - PuntoDaCompletare.DimSimb * 0.70710677F * Cos(3 * PI / 4 + PuntoDaCompletare.RotSimb) - OrigineVista3D.y, PuntoDaCompletare.Pos.z - OrigineVista3D.z))
            ptinp(2).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, SenoBeta, SenoAlfa, CosenoBeta, CosenoAlfa, PuntoDaCompletare.Pos.x - PuntoDaCompletare.DimSimb * 0.70710677F * Sin(5 * PI / 4 + PuntoDaCompletare.RotSimb) - OrigineVista3D.x, PuntoDaCompletare.Pos.y - PuntoDaCompletare.DimSimb * 0.70710677F * Cos(5 * PI / 4 + PuntoDaCompletare.RotSimb) - OrigineVista3D.y, PuntoDaCompletare.Pos.z - OrigineVista3D.z))
            ptinp(2).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, SenoBeta, SenoAlfa, CosenoBeta, CosenoAlfa, PuntoDaCompletare.Pos.x - PuntoDaCompletare.DimSimb * 0.70710677F * Sin(5 * PI / 4 + PuntoDaCompletare.RotSimb) - OrigineVista3D.x, PuntoDaCompletare.Pos.y - PuntoDaCompletare.DimSimb * 0.70710677F * Cos(5 * PI / 4 + PuntoDaCompletare.RotSimb) - OrigineVista3D.y, PuntoDaCompletare.Pos.z - OrigineVista3D.z))
            ptinp(3).X = RealToScreenX3D(From3Dto2DX(DistPtoVis, SenoBeta, SenoAlfa, CosenoBeta, CosenoAlfa, PuntoDaCompletare.Pos.x - PuntoDaCompletare.DimSimb * 0.70710677F * Sin(7 * PI / 4 + PuntoDaCompletare.RotSimb) - OrigineVista3D.x, PuntoDaCompletare.Pos.y - PuntoDaCompletare.DimSimb * 0.70710677F * Cos(7 * PI / 4 + PuntoDaCompletare.RotSimb) - OrigineVista3D.y, PuntoDaCompletare.Pos.z - OrigineVista3D.z))
            ptinp(3).Y = RealToScreenY3D(From3Dto2DY(DistPtoVis, SenoBeta, SenoAlfa, CosenoBeta, CosenoAlfa, PuntoDaCompletare.Pos.x - PuntoDaCompletare.DimSimb * 0.70710677F * Sin(7 * PI / 4 + PuntoDaCompletare.RotSimb) - OrigineVista3D.x, PuntoDaCompletare.Pos.y - PuntoDaCompletare.DimSimb * 0.70710677F * Cos(7 * PI / 4 + PuntoDaCompletare.RotSimb) - OrigineVista3D.y, PuntoDaCompletare.Pos.z - OrigineVista3D.z))
            ' DrawLines draws an open polyline, so the first corner is repeated as the fifth point
            ' to close the outline.
            ptinp(4) = ptinp(0)
            BufferGr.DrawLines(PenLine, ptinp)
        End If
        If RettangoloTestoPuntoTopo(PuntoDaCompletare, C, True) = True Then
            For i = 1 To 4
                ptinp(i - 1).X = RealToScreenX3D(C(i).x)
                ptinp(i - 1).Y = RealToScreenY3D(C(i).y)
            Next
            ptinp(4) = ptinp(0)
            BufferGr.DrawLines(PenLine, ptinp)
        End If
        PenLine.Dispose()
    End Sub

    ''' <summary>
    ''' Highlights point Snap_i in plan view by outlining its label rectangle and symbol square with
    ''' a dotted grey pen. In survey mode (PtModoRil) the square is sized in screen pixels instead
    ''' and is also filled with a translucent magenta brush.
    ''' </summary>
    Private Sub EvidenziaPuntoTopo2D(ByVal Snap_i As Integer, ByVal BufferGr As Graphics)
        Dim Doc As CubeDoc.CubeDocument = getActiveDocument()
        Dim Lay As CubeDoc.CubeLayers = Doc.GetLayers()
        Dim ElencoPtoTopo As CubeDoc.CubePuntiTopo = Doc.GetPuntiTopo()
        Dim PenLine As Pen
        Dim ptinp(4) As Point
        Dim i As Integer
        Dim PuntoDaCompletare As CubeDoc.CubePuntoTopo
        Dim C(4) As co2d
        Dim BrushEtic As SolidBrush

        ' An alpha of 150 out of 255 lets the drawing underneath show through the fill.
        BrushEtic = New SolidBrush(Color.FromArgb(150, 250, 0, 250))

        PenLine = New Pen(Color.Gray)
        PenLine.Width = 1
        PenLine.DashStyle = Drawing2D.DashStyle.Dot
        PuntoDaCompletare = ElencoPtoTopo.PointByIndex(Snap_i)
        If RettangoloTestoPuntoTopo(PuntoDaCompletare, C, False) = True Then
            For i = 1 To 4
                ptinp(i - 1).X = RealToScreenX(C(i).x)
                ptinp(i - 1).Y = RealToScreenY(C(i).y)
            Next
            ptinp(4) = ptinp(0)
            BufferGr.DrawLines(PenLine, ptinp)
        End If
        ' Outside survey mode the square is measured in model units, so it grows and shrinks with
        ' the zoom.
        If PtModoRil = False Then
            If PuntoDaCompletare.DimSimb > 0 Then
                ptinp(0).X = RealToScreenX(PuntoDaCompletare.Pos.x - PuntoDaCompletare.DimSimb * 0.70710677F * Sin(PI / 4 + PuntoDaCompletare.RotSimb))
                ptinp(0).Y = RealToScreenY(PuntoDaCompletare.Pos.y - PuntoDaCompletare.DimSimb * 0.70710677F * Cos(PI / 4 + PuntoDaCompletare.RotSimb))
                ptinp(1).X = RealToScreenX(PuntoDaCompletare.Pos.x - PuntoDaCompletare.DimSimb * 0.70710677F * Sin(3 * PI / 4 + PuntoDaCompletare.RotSimb))
                ptinp(1).Y = RealToScreenY(PuntoDaCompletare.Pos.y - PuntoDaCompletare.DimSimb * 0.70710677F * Cos(3 * PI / 4 + PuntoDaCompletare.RotSimb))
                ptinp(2).X = RealToScreenX(PuntoDaCompletare.Pos.x - PuntoDaCompletare.DimSimb * 0.70710677F * Sin(5 * PI / 4 + PuntoDaCompletare.RotSimb))
                ptinp(2).Y = RealToScreenY(PuntoDaCompletare.Pos.y - PuntoDaCompletare.DimSimb * 0.70710677F * Cos(5 * PI / 4 + PuntoDaCompletare.RotSimb))
                ptinp(3).X = RealToScreenX(PuntoDaCompletare.Pos.x - PuntoDaCompletare.DimSimb * 0.70710677F * Sin(7 * PI / 4 + PuntoDaCompletare.RotSimb))
                ptinp(3).Y = RealToScreenY(PuntoDaCompletare.Pos.y - PuntoDaCompletare.DimSimb * 0.70710677F * Cos(7 * PI / 4 + PuntoDaCompletare.RotSimb))
                ptinp(4) = ptinp(0)
                BufferGr.DrawLines(PenLine, ptinp)
            End If
        Else
            'in modalità rilievo a Nodi il simbolo diventa GRANDE come l'icona del nodo stesso ed è evidenziato in THEAD
            If PuntoDaCompletare.DimSimb > 0 Then
                ' Here the offsets are added after conversion to screen space, with PtDimEtic ×
                ' 1.2 as the corner distance in pixels. With PtDimEtic = 10 and RotSimb = 0 each
                ' offset is 10 × sin(π/4) × 1.2 ≈ 8.5, giving a square about 17 pixels wide at any
                ' zoom.
                ptinp(0).X = RealToScreenX(PuntoDaCompletare.Pos.x) - PtDimEtic * Sin(PI / 4 + PuntoDaCompletare.RotSimb) * 1.2F
                ptinp(0).Y = RealToScreenY(PuntoDaCompletare.Pos.y) - PtDimEtic * Cos(PI / 4 + PuntoDaCompletare.RotSimb) * 1.2F
                ptinp(1).X = RealToScreenX(PuntoDaCompletare.Pos.x) - PtDimEtic * Sin(3 * PI / 4 + PuntoDaCompletare.RotSimb) * 1.2F
                ptinp(1).Y = RealToScreenY(PuntoDaCompletare.Pos.y) - PtDimEtic * Cos(3 * PI / 4 + PuntoDaCompletare.RotSimb) * 1.2F
                ptinp(2).X = RealToScreenX(PuntoDaCompletare.Pos.x) - PtDimEtic * Sin(5 * PI / 4 + PuntoDaCompletare.RotSimb) * 1.2F
                ptinp(2).Y = RealToScreenY(PuntoDaCompletare.Pos.y) - PtDimEtic * Cos(5 * PI / 4 + PuntoDaCompletare.RotSimb) * 1.2F
                ptinp(3).X = RealToScreenX(PuntoDaCompletare.Pos.x) - PtDimEtic * Sin(7 * PI / 4 + PuntoDaCompletare.RotSimb) * 1.2F
                ptinp(3).Y = RealToScreenY(PuntoDaCompletare.Pos.y) - PtDimEtic * Cos(7 * PI / 4 + PuntoDaCompletare.RotSimb) * 1.2F
                ptinp(4) = ptinp(0)
                ' The fill is drawn before the outline so the dotted border stays visible on top.
                BufferGr.FillPolygon(BrushEtic, ptinp)
                BufferGr.DrawLines(PenLine, ptinp)
            End If
        End If

        PenLine.Dispose()
        BrushEtic.Dispose()
    End Sub

    ''' <summary>
    ''' Gives hover feedback for grips by drawing a 10×10 red square centred on the first grip of
    ''' Punto found under the cursor. It checks the same grips in the same order as
    ''' CercaPuntiNotevoliPuntiTopo, so the marker shows which grip a click would take. At most one
    ''' marker is drawn, and the brush is disposed on every exit path.
    ''' </summary>
    Private Sub EvidenziaPuntiNotevoliTopo(ByVal Punto As CubeDoc.CubePuntoTopo, ByVal cdsx As Single, ByVal cdsy As Single, ByVal BufferGr As Graphics)
        Dim RedSolidBrush As SolidBrush = New SolidBrush(Color.FromArgb(255, 250, 0, 0))
        Dim NewCdsX As Single
        Dim NewCdsY As Single

        If SiPuntoSel(Punto.Pos.x, Punto.Pos.y, cdsx, cdsy) = True Then
            ' Subtracting 5 from both screen coordinates centres the 10-pixel square on the grip.
            NewCdsX = RealToScreenX(Punto.Pos.x) - 5
            NewCdsY = RealToScreenY(Punto.Pos.y) - 5
            BufferGr.FillRectangle(RedSolidBrush, NewCdsX, NewCdsY, 10, 10)
            RedSolidBrush.Dispose()
            Exit Sub
        End If
        ' In survey mode the label anchor is not a grip.
        If PtModoRil = False Then
            If SiPuntoSel(Punto.Pos.x + Punto.OffsetX, Punto.Pos.y + Punto.OffsetY, cdsx, cdsy) = True Then
                NewCdsX = RealToScreenX(Punto.Pos.x + Punto.OffsetX) - 5
                NewCdsY = RealToScreenY(Punto.Pos.y + Punto.OffsetY) - 5
                BufferGr.FillRectangle(RedSolidBrush, NewCdsX, NewCdsY, 10, 10)
                RedSolidBrush.Dispose()
                Exit Sub
            End If
        End If
        If SiPuntoSel(Punto.Pos.x + Punto.DimSimb * 0.70710677F * Sin(PI / 4 + Punto.RotSimb), Punto.Pos.y + Punto.DimSimb * 0.70710677F * Cos(PI / 4 + Punto.RotSimb), cdsx, cdsy) = True Then
            NewCdsX = RealToScreenX(Punto.Pos.x + Punto.DimSimb * 0.70710677F * Sin(PI / 4 + Punto.RotSimb)) - 5
            NewCdsY = RealToScreenY(Punto.Pos.y + Punto.DimSimb * 0.70710677F * Cos(PI / 4 + Punto.RotSimb)) - 5
            BufferGr.FillRectangle(RedSolidBrush, NewCdsX, NewCdsY, 10, 10)
            RedSolidBrush.Dispose()
            Exit Sub
        End If
        RedSolidBrush.Dispose()
    End Sub

    ''' <summary>
    ''' Draws the grip markers of a point in plan view as 8×8 dark blue squares with a grey outline.
    ''' Markers go at the position, at the label anchor unless in survey mode, and at the rotation
    ''' handle. When DimSimb is 0 the handle falls on the position, so those two markers overlap.
    ''' </summary>
    Private Sub PuntiNotevoliPuntoTopo(ByVal Snap_i As Integer, ByVal BufferGr As Graphics)
        Dim Doc As CubeDoc.CubeDocument = getActiveDocument()
        Dim Lay As CubeDoc.CubeLayers = Doc.GetLayers()
        Dim ElencoPtoTopo As CubeDoc.CubePuntiTopo = Doc.GetPuntiTopo()
        Dim BlueSolidBrush As SolidBrush = New SolidBrush(Color.FromArgb(255, 0, 0, 128))
        Dim PenPT As Pen = New Pen(Color.Gray)
        Dim TopRect, LeftRect As Single
        Dim PuntoDaCompletare As CubeDoc.CubePuntoTopo

        PenPT.DashStyle = Drawing2D.DashStyle.Solid

        PuntoDaCompletare = ElencoPtoTopo.PointByIndex(Snap_i)
        ' Subtracting 4 centres the 8-pixel marker on the grip.
        LeftRect = RealToScreenX(PuntoDaCompletare.Pos.x) - 4
        TopRect = RealToScreenY(PuntoDaCompletare.Pos.y) - 4
        BufferGr.FillRectangle(BlueSolidBrush, LeftRect, TopRect, 8, 8)
        BufferGr.DrawRectangle(PenPT, LeftRect, TopRect, 8, 8)

        If PtModoRil = False Then
            LeftRect = RealToScreenX(PuntoDaCompletare.Pos.x + PuntoDaCompletare.OffsetX) - 4
            TopRect = RealToScreenY(PuntoDaCompletare.Pos.y + PuntoDaCompletare.OffsetY) - 4
            BufferGr.FillRectangle(BlueSolidBrush, LeftRect, TopRect, 8, 8)
            BufferGr.DrawRectangle(PenPT, LeftRect, TopRect, 8, 8)
        End If

        LeftRect = RealToScreenX(PuntoDaCompletare.Pos.x + PuntoDaCompletare.DimSimb * 0.70710677F * Sin(PI / 4 + PuntoDaCompletare.RotSimb)) - 4
        TopRect = RealToScreenY(PuntoDaCompletare.Pos.y + PuntoDaCompletare.DimSimb * 0.70710677F * Cos(PI / 4 + PuntoDaCompletare.RotSimb)) - 4
        BufferGr.FillRectangle(BlueSolidBrush, LeftRect, TopRect, 8, 8)
        BufferGr.DrawRectangle(PenPT, LeftRect, TopRect, 8, 8)
        BlueSolidBrush.Dispose()
        PenPT.Dispose()
    End Sub

    ''' <summary>
    ''' Only the position is marked in 3D, matching the 3D search, which tests no other grip.
    ''' </summary>
    Private Sub PuntiNotevoliPuntoTopo3D(ByVal Snap_i As Integer, ByVal BufferGr As Graphics)
        Dim Doc As CubeDoc.CubeDocument = getActiveDocument()
        Dim Lay As CubeDoc.CubeLayers = Doc.GetLayers()
        Dim ElencoPtoTopo As CubeDoc.CubePuntiTopo = Doc.GetPuntiTopo()
        Dim BlueSolidBrush As SolidBrush = New SolidBrush(Color.FromArgb(255, 0, 0, 128))
        Dim PenPT As Pen
        Dim LeftRect, TopRect As Single
        Dim PuntoDaCompletare As CubeDoc.CubePuntoTopo

        Dim SenoBeta As Double = Sin(AngOriz * Pi / 200)
        Dim CosenoBeta As Double = Cos(AngOriz * Pi / 200)
        Dim SenoAlfa As Double = Sin(AngVert * Pi / 200)
        Dim CosenoAlfa As Double = Cos(AngVert * Pi / 200)

        PenPT = New Pen(Color.Gray)
        PenPT.DashStyle = Drawing2D.DashStyle.Solid

        PuntoDaCompletare = ElencoPtoTopo.PointByIndex(Snap_i)
        LeftRect = RealToScreenX3D(From3Dto2DX(DistPtoVis, SenoBeta, SenoAlfa, CosenoBeta, CosenoAlfa, PuntoDaCompletare.Pos.x - OrigineVista3D.x, PuntoDaCompletare.Pos.y - OrigineVista3D.y, PuntoDaCompletare.Pos.z - OrigineVista3D.z)) - 4
        TopRect = RealToScreenY3D(From3Dto2DY(DistPtoVis, SenoBeta, SenoAlfa, CosenoBeta, CosenoAlfa, PuntoDaCompletare.Pos.x - OrigineVista3D.x, PuntoDaCompletare.Pos.y - OrigineVista3D.y, PuntoDaCompletare.Pos.z - OrigineVista3D.z)) - 4
        BufferGr.FillRectangle(BlueSolidBrush, LeftRect, TopRect, 8, 8)
        BufferGr.DrawRectangle(PenPT, LeftRect, TopRect, 8, 8)

        BlueSolidBrush.Dispose()
        PenPT.Dispose()
    End Sub

    ''' <summary>
    ''' Applies a grip drag to Punto, using the grip kind in TipoGrips and the reference point
    ''' P1Click that CercaPuntiNotevoliPuntiTopo set earlier. Each change is preceded by an undo
    ''' record, so the record holds the old state. From3D decides how the elevation is handled when
    ''' the position moves.
    ''' </summary>
    Private Sub ModificaByGripsPuntoTopo(ByVal StriCmd As String, ByRef Punto As CubeDoc.CubePuntoTopo, ByVal From3D As Boolean)
        Dim CoordImp As co3d
        Dim ValTipoSnap As Short
        Dim i As Integer
        Dim DeltaX As Double
        Dim DeltaY As Double
        Dim RotRad As Double
        Dim MemCoord As CubeDoc.Types.co3d

        ' If the command cannot be parsed, the point and TipoGrips are left untouched.
        If EstraiCoordinate(StriCmd, CoordImp, ValTipoSnap, 0, "") = False Then Exit Sub
        ' ControlloDirezione receives P1Click and the picked coordinates only when no snap type
        ' was reported.
        If ValTipoSnap = 0 Then Call ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, CoordImp.x, CoordImp.y, CoordImp.z, 0)
        Select Case TipoGrips
            Case 101 'centro del simbolo
                ' Undo record layout: a Short 35 as record type, then the current mode, then four
                ' bytes reserved for the count of saved points. MemorizzaDatiUndoPuntiTopo writes
                ' the data and counts the points in i, and the count is then written at absolute
                ' offset 4. That lands in the reserved slot only when the stream starts at this
                ' record and the two header values take four bytes together.
                ReindirFileUndo()
                MemUndo.Write(CShort(35))
                MemUndo.Write(ThpFinCAD)
                MemUndo.Seek(4, IO.SeekOrigin.Current)
                i = 0
                MemorizzaDatiUndoPuntiTopo(i, Punto, MemIdSel)
                MemUndo.Seek(4, IO.SeekOrigin.Begin)
                MemUndo.Write(i)
                MemUndo.Close()
                ' The old position is kept so that CAD entities attached to it can be found.
                MemCoord = Punto.Pos
                ' Each coordinate is set by building a new co3d from the current Pos.
                Punto.Pos = New CubeDoc.Types.co3d(CoordImp.x, Punto.Pos.y, Punto.Pos.z)
                Punto.Pos = New CubeDoc.Types.co3d(Punto.Pos.x, CoordImp.y, Punto.Pos.z)
                ' From 2D, z is replaced only when the picked z differs from the working elevation
                ' Elevazione, so a click at that elevation keeps the point's own height. From 3D,
                ' the picked z is always used.
                If From3D = False Then
                    If CoordImp.z <> Elevazione Then
                        Punto.Pos = New CubeDoc.Types.co3d(Punto.Pos.x, Punto.Pos.y, CoordImp.z)
                    End If
                Else
                    Punto.Pos = New CubeDoc.Types.co3d(Punto.Pos.x, Punto.Pos.y, CoordImp.z)
                End If
                ' If entities lie on the old position, the user is asked (messages 1362 and 1363)
                ' whether to move them to the new one.
                If EntCadOnPuntoTopo(MemCoord) = True Then
                    If MessageBox.Show(MsgLoader.GetMsg(1362), MsgLoader.GetMsg(1363), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then Call ModificaCADonPuntiTopo(MemCoord, Punto.Pos)
                End If
                ' ElaboraTuttiContorni runs only after a position change, not after label or
                ' rotation edits.
                ElaboraTuttiContorni()
            Case 102 'offset del nome
                ReindirFileUndo()
                MemUndo.Write(CShort(35))
                MemUndo.Write(ThpFinCAD)
                MemUndo.Seek(4, IO.SeekOrigin.Current)
                i = 0
                MemorizzaDatiUndoPuntiTopo(i, Punto, MemIdSel)
                MemUndo.Seek(4, IO.SeekOrigin.Begin)
                MemUndo.Write(i)
                MemUndo.Close()
                ' The offset is stored relative to Pos, so the label anchor lands on the picked
                ' point. With Pos at (100, 50) and a pick at (103, 48), the offset becomes (3,
                ' −2).
                Punto.OffsetX = CoordImp.x - Punto.Pos.x
                Punto.OffsetY = CoordImp.y - Punto.Pos.y
            Case 103 'rotazione del simbolo
                ReindirFileUndo()
                MemUndo.Write(CShort(35))
                MemUndo.Write(ThpFinCAD)
                MemUndo.Seek(4, IO.SeekOrigin.Current)
                i = 0
                MemorizzaDatiUndoPuntiTopo(i, Punto, MemIdSel)
                MemUndo.Seek(4, IO.SeekOrigin.Begin)
                MemUndo.Write(i)
                MemUndo.Close()
                ' For this grip P1Click holds the point position, so the new rotation is the
                ' azimuth from the point to the picked location, which fCAD.Azimut returns in
                ' RotRad.
                DeltaX = CoordImp.x - P1Click.x
                DeltaY = CoordImp.y - P1Click.y
                Call fCAD.Azimut(DeltaX, DeltaY, RotRad)
                Punto.RotSimb = RotRad
        End Select
        ' TipoGrips is reset and the view redrawn even when no case matched, which ends the grip
        ' operation.
        TipoGrips = 0
        RigeneraGrafica(False)
    End Sub

    ''' <summary>
    ''' Finds which grip of a selected, named point lies under the cursor and prepares the grip
    ''' edit. TipoGrips gets 101 for the position, 102 for the label anchor or 103 for the rotation
    ''' handle; P1Click gets the drag reference and Snap_i the 1-based index. Layer visibility and
    ''' locking are not checked here. When nothing is hit, Snap_i, TipoGrips and P1Click keep their
    ''' previous values.
    ''' </summary>
    Private Sub CercaPuntiNotevoliPuntiTopo(ByRef Snap_i As Integer, ByVal cdsx As Single, ByVal cdsy As Single)
        Dim Doc As CubeDoc.CubeDocument = getActiveDocument()
        Dim Lay As CubeDoc.CubeLayers = Doc.GetLayers()
        Dim ElencoPtoTopo As CubeDoc.CubePuntiTopo = Doc.GetPuntiTopo()
        Dim i As Integer

        For i = 1 To ElencoPtoTopo.GetCount()
            Dim PuntoDaCompletare As CubeDoc.CubePuntoTopo = ElencoPtoTopo.PointByIndex(i)
            If PuntoDaCompletare.Sel = True And PuntoDaCompletare.Nome <> "" Then
                'punto tabella
                If SiPuntoSel(PuntoDaCompletare.Pos.x, PuntoDaCompletare.Pos.y, cdsx, cdsy) = True Then
                    TipoGrips = 101
                    P1Click = PuntoDaCompletare.Pos
                    Snap_i = i
                    Exit Sub
                End If
                'punto nome
                If PtModoRil = False Then
                    If SiPuntoSel(PuntoDaCompletare.Pos.x + PuntoDaCompletare.OffsetX, PuntoDaCompletare.Pos.y + PuntoDaCompletare.OffsetY, cdsx, cdsy) = True Then
                        TipoGrips = 102
                        ' The offset is planar, so the label anchor takes the point's own z.
                        P1Click.x = PuntoDaCompletare.Pos.x + PuntoDaCompletare.OffsetX
                        P1Click.y = PuntoDaCompletare.Pos.y + PuntoDaCompletare.OffsetY
                        P1Click.z = PuntoDaCompletare.Pos.z
                        Snap_i = i
                        Exit Sub
                    End If
                End If
                'punto rotazione simbolo
                If SiPuntoSel(PuntoDaCompletare.Pos.x + PuntoDaCompletare.DimSimb * 0.70710677F * Sin(PI / 4 + PuntoDaCompletare.RotSimb), PuntoDaCompletare.Pos.y + PuntoDaCompletare.DimSimb * 0.70710677F * Cos(PI / 4 + PuntoDaCompletare.RotSimb), cdsx, cdsy) = True Then
                    TipoGrips = 103
                    ' The rotation reference is the point position, not the handle, so the later
                    ' azimuth is measured from the point.
                    P1Click = PuntoDaCompletare.Pos
                    Snap_i = i
                    Exit Sub
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Overload for callers without a 3D flag. It follows the From3D = False path, replacing z only
    ''' when the picked z differs from Elevazione, and otherwise writes the same undo record and
    ''' applies the same edits.
    ''' </summary>
    Private Sub ModificaByGripsPuntoTopo(ByVal StriCmd As String, ByRef Punto As CubeDoc.CubePuntoTopo)
        Dim CoordImp As co3d
        Dim ValTipoSnap As Short
        Dim i As Integer
        Dim DeltaX As Double
        Dim DeltaY As Double
        Dim RotRad As Double
        Dim MemCoord As CubeDoc.Types.co3d

        If EstraiCoordinate(StriCmd, CoordImp, ValTipoSnap, 0, "") = False Then Exit Sub
        If ValTipoSnap = 0 Then Call ControlloDirezione(P1Click.x, P1Click.y, P1Click.z, CoordImp.x, CoordImp.y, CoordImp.z, 0)
        Select Case TipoGrips
            Case 101 'centro del simbolo
                ReindirFileUndo()
                MemUndo.Write(CShort(35))
                MemUndo.Write(ThpFinCAD)
                MemUndo.Seek(4, IO.SeekOrigin.Current)
                i = 0
                MemorizzaDatiUndoPuntiTopo(i, Punto, MemIdSel)
                MemUndo.Seek(4, IO.SeekOrigin.Begin)
                MemUndo.Write(i)
                MemUndo.Close()
                MemCoord = Punto.Pos
                Punto.Pos = New CubeDoc.Types.co3d(CoordImp.x, Punto.Pos.y, Punto.Pos.z)
                Punto.Pos = New CubeDoc.Types.co3d(Punto.Pos.x, CoordImp.y, Punto.Pos.z)
                If CoordImp.z <> Elevazione Then
                    Punto.Pos = New CubeDoc.Types.co3d(Punto.Pos.x, Punto.Pos.y, CoordImp.z)
                End If
                If EntCadOnPuntoTopo(MemCoord) = True Then
                    If MessageBox.Show(MsgLoader.GetMsg(1362), MsgLoader.GetMsg(1363), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then Call ModificaCADonPuntiTopo(MemCoord, Punto.Pos)
                End If
                ElaboraTuttiContorni()
            Case 102 'offset del nome
                ReindirFileUndo()
                MemUndo.Write(CShort(35))
                MemUndo.Write(ThpFinCAD)
                MemUndo.Seek(4, IO.SeekOrigin.Current)
                i = 0
                MemorizzaDatiUndoPuntiTopo(i, Punto, MemIdSel)
                MemUndo.Seek(4, IO.SeekOrigin.Begin)
                MemUndo.Write(i)
                MemUndo.Close()
                Punto.OffsetX = CoordImp.x - Punto.Pos.x
                Punto.OffsetY = CoordImp.y - Punto.Pos.y
            Case 103 'rotazione del simbolo
                ReindirFileUndo()
                MemUndo.Write(CShort(35))
                MemUndo.Write(ThpFinCAD)
                MemUndo.Seek(4, IO.SeekOrigin.Current)
                i = 0
                MemorizzaDatiUndoPuntiTopo(i, Punto, MemIdSel)
                MemUndo.Seek(4, IO.SeekOrigin.Begin)
                MemUndo.Write(i)
                MemUndo.Close()
                DeltaX = CoordImp.x - P1Click.x
                DeltaY = CoordImp.y - P1Click.y
                Call fCAD.Azimut(DeltaX, DeltaY, RotRad)
                Punto.RotSimb = RotRad
        End Select
        TipoGrips = 0
        RigeneraGrafica(False)
    End Sub

End Class

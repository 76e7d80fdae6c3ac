' Computes and converts the coordinates used by the plan and 3D views, and prepares the pens and
' paths used to draw into them. TrovaEstremiReali scans every visible data source into the shared
' MinX_V3D…MaxZ_V3D fields and OrigineVista3D, so the 3D extents are stored relative to a centre
' point. MakePenBrush turns an entity's own or layer-inherited thickness, colour and line type
' into GDI+ pen and brush settings, while DisegnaMotivoLinea draws line-type patterns as rotated
' segments. The Real/Screen functions map between real coordinates and plan pixels through the
' shared FattScreen, MinX/MinY, margin and FinY fields, and the cursor and cross routines depend
' on them. The LayoutFin dispatchers send each highlight or buffer update to the 2D routine, the
' 3D routine or both.
Imports CubeDoc.Types
Imports AppShared.GlobalColorTable
Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm

    ''' <summary>
    ''' Each source below only widens the running box, so their order does not change the result;
    ''' afterwards empty axes get defaults, the midpoint becomes OrigineVista3D and all six extents
    ''' are shifted by it.
    ''' </summary>
    Private Sub TrovaEstremiReali()
        Dim doc As CubeDoc.CubeDocument = var_global.getActiveDocument()
        Dim lay As CubeDoc.CubeLayers = doc.GetLayers()
        Dim pt As CubeDoc.CubePuntiTopo = doc.GetPuntiTopo()
        Dim img As CubeDoc.CubeEntRaster = doc.GetEntRaster()
        Dim ent As CubeDoc.CubeEntDisPianta = doc.GetEntDisPianta()

        Dim i As Integer
        Dim h As Integer
        Dim t As Integer
        Dim eCAD As Disegno
        Dim pu As CubeDoc.CubePuntoTopo
        Dim eImage As RasterImage

        ' Sentinels far outside any real coordinate let the first compared value replace them; the
        ' checks further down test for these exact values to detect an axis that no source
        ' touched.
        MinX_V3D = 9.0E+40
        MinY_V3D = 9.0E+40
        MaxX_V3D = -9.0E+40
        MaxY_V3D = -9.0E+40
        MinZ_V3D = 9.0E+40
        MaxZ_V3D = -9.0E+40
        'Cerco gli estremi degli elementi esistenti nel DB per impostare
        'un corretto rapp. 3D
        'prima entità
        For i = 1 To ent.GetCount()
            eCAD = ent.EntDisPiantaByIndex(i)
            If lay.IsLayerVisible(eCAD.Layer) Then
                ' Types 1, 5–9, 11 and 13–15 contribute vertices 1..Num; types 3 and 4 use
                ' Vertex(1) as a centre, widened in both X and Y by Vertex(2).x, with Z taken from
                ' the centre only; type 12 always uses nine vertices 1..9; every other type is
                ' ignored.
                Select Case eCAD.Tipo
                    Case 1, 5, 6, 7, 8, 9, 11, 13, 14, 15
                        ' Vertex(0) is not part of the extents; for type 7 MakePenBrush reads
                        ' Vertex(0).y as a transparency value.
                        For h = 1 To eCAD.Num
                            If eCAD.Vertex(h).x < MinX_V3D Then MinX_V3D = eCAD.Vertex(h).x
                            If eCAD.Vertex(h).x > MaxX_V3D Then MaxX_V3D = eCAD.Vertex(h).x
                            If eCAD.Vertex(h).y < MinY_V3D Then MinY_V3D = eCAD.Vertex(h).y
                            If eCAD.Vertex(h).y > MaxY_V3D Then MaxY_V3D = eCAD.Vertex(h).y
                            If eCAD.Vertex(h).z < MinZ_V3D Then MinZ_V3D = eCAD.Vertex(h).z
                            If eCAD.Vertex(h).z > MaxZ_V3D Then MaxZ_V3D = eCAD.Vertex(h).z
                        Next h
                    Case 3, 4
                        ' Example: Vertex(1) = (100, 50) and Vertex(2).x = 3 give X 97..103 and Y
                        ' 47..53.
                        If eCAD.Vertex(1).x - eCAD.Vertex(2).x < MinX_V3D Then MinX_V3D = eCAD.Vertex(1).x - eCAD.Vertex(2).x
                        If eCAD.Vertex(1).x + eCAD.Vertex(2).x > MaxX_V3D Then MaxX_V3D = eCAD.Vertex(1).x + eCAD.Vertex(2).x
                        If eCAD.Vertex(1).y - eCAD.Vertex(2).x < MinY_V3D Then MinY_V3D = eCAD.Vertex(1).y - eCAD.Vertex(2).x
                        If eCAD.Vertex(1).y + eCAD.Vertex(2).x > MaxY_V3D Then MaxY_V3D = eCAD.Vertex(1).y + eCAD.Vertex(2).x
                        If eCAD.Vertex(1).z < MinZ_V3D Then MinZ_V3D = eCAD.Vertex(1).z
                        If eCAD.Vertex(1).z > MaxZ_V3D Then MaxZ_V3D = eCAD.Vertex(1).z
                    Case 12
                        For h = 1 To 9
                            If eCAD.Vertex(h).x < MinX_V3D Then MinX_V3D = eCAD.Vertex(h).x
                            If eCAD.Vertex(h).x > MaxX_V3D Then MaxX_V3D = eCAD.Vertex(h).x
                            If eCAD.Vertex(h).y < MinY_V3D Then MinY_V3D = eCAD.Vertex(h).y
                            If eCAD.Vertex(h).y > MaxY_V3D Then MaxY_V3D = eCAD.Vertex(h).y
                            If eCAD.Vertex(h).z < MinZ_V3D Then MinZ_V3D = eCAD.Vertex(h).z
                            If eCAD.Vertex(h).z > MaxZ_V3D Then MaxZ_V3D = eCAD.Vertex(h).z
                        Next h
                End Select
            End If
        Next i
        'poi punti topografici
        For i = 1 To pt.GetCount()
            pu = pt.PointByIndex(i)
            ' Points with an empty Nome are skipped even on a visible layer; `And` evaluates both
            ' conditions.
            If lay.IsLayerVisible(pu.Layer) And pu.Nome <> "" Then
                If pu.Pos.x < MinX_V3D Then MinX_V3D = pu.Pos.x
                If pu.Pos.x > MaxX_V3D Then MaxX_V3D = pu.Pos.x
                If pu.Pos.y < MinY_V3D Then MinY_V3D = pu.Pos.y
                If pu.Pos.y > MaxY_V3D Then MaxY_V3D = pu.Pos.y
                If pu.Pos.z < MinZ_V3D Then MinZ_V3D = pu.Pos.z
                If pu.Pos.z > MaxZ_V3D Then MaxZ_V3D = pu.Pos.z
            End If
        Next i
        'poi nuvole
        For i = 1 To Nuvole.GetUpperBound(0)
            If lay.IsLayerVisible(Nuvole(i).Layer) And Nuvole(i).Caricata Then
                For t = 1 To Nuvole(i).NumP
                    If Nuvole(i).Pos(t).x < MinX_V3D Then MinX_V3D = Nuvole(i).Pos(t).x
                    If Nuvole(i).Pos(t).x > MaxX_V3D Then MaxX_V3D = Nuvole(i).Pos(t).x
                    If Nuvole(i).Pos(t).y < MinY_V3D Then MinY_V3D = Nuvole(i).Pos(t).y
                    If Nuvole(i).Pos(t).y > MaxY_V3D Then MaxY_V3D = Nuvole(i).Pos(t).y
                    If Nuvole(i).Pos(t).z < MinZ_V3D Then MinZ_V3D = Nuvole(i).Pos(t).z
                    If Nuvole(i).Pos(t).z > MaxZ_V3D Then MaxZ_V3D = Nuvole(i).Pos(t).z
                Next t
            End If
        Next i
        'infine DEM
        For i = 1 To var_global.ThpDEM.GetUpperBound(0)
            If lay.IsLayerVisible(ThpDEM(i).Layer) And ThpDEM(i).Caricato Then
                If ThpDEM(i).Origine.x < MinX_V3D Then MinX_V3D = ThpDEM(i).Origine.x
                If ThpDEM(i).Origine.y < MinY_V3D Then MinY_V3D = ThpDEM(i).Origine.y
                If ThpDEM(i).quotaMAX > MaxZ_V3D Then MaxZ_V3D = ThpDEM(i).quotaMAX
                If ThpDEM(i).Origine.x + ThpDEM(i).NColonne * ThpDEM(i).magliaX > MaxX_V3D Then MaxX_V3D = ThpDEM(i).Origine.x + ThpDEM(i).NColonne * ThpDEM(i).magliaX
                If ThpDEM(i).Origine.y + ThpDEM(i).NRighe * ThpDEM(i).magliaY > MaxY_V3D Then MaxY_V3D = ThpDEM(i).Origine.y + ThpDEM(i).NRighe * ThpDEM(i).magliaY
                If ThpDEM(i).quotaMIN < MinZ_V3D Then MinZ_V3D = ThpDEM(i).quotaMIN
            End If
        Next i
        'infine terreno 3D
        If var_global.MappaDTM.GetUpperBound(0) > 0 And lay.IsLayerVisible(var_global.LayerMappa) Then
            For i = 1 To var_global.MappaDTM.GetUpperBound(0)
                For t = 1 To var_global.MappaDTM(i).NumV
                    If var_global.MappaDTM(i).Vertex(t).x < MinX_V3D Then MinX_V3D = var_global.MappaDTM(i).Vertex(t).x
                    If var_global.MappaDTM(i).Vertex(t).x > MaxX_V3D Then MaxX_V3D = var_global.MappaDTM(i).Vertex(t).x
                    If var_global.MappaDTM(i).Vertex(t).y < MinY_V3D Then MinY_V3D = var_global.MappaDTM(i).Vertex(t).y
                    If var_global.MappaDTM(i).Vertex(t).y > MaxY_V3D Then MaxY_V3D = var_global.MappaDTM(i).Vertex(t).y
                    If var_global.MappaDTM(i).Vertex(t).z < MinZ_V3D Then MinZ_V3D = var_global.MappaDTM(i).Vertex(t).z
                    If var_global.MappaDTM(i).Vertex(t).z > MaxZ_V3D Then MaxZ_V3D = var_global.MappaDTM(i).Vertex(t).z
                Next t
            Next i
        End If

        ' Rasters are the last source scanned.
        For i = 1 To img.GetCount()
            eImage = img.EntRasterByIndex(i)
            ' A raster whose Layer is 0 or less is skipped before its visibility is checked.
            If eImage.Layer > 0 Then
                If lay.IsLayerVisible(eImage.Layer) Then
                    ' Both edges are tested against both min and max, so a negative scale factor
                    ' still yields a correct box.
                    If eImage.Origine.x < MinX_V3D Then MinX_V3D = eImage.Origine.x
                    If eImage.Origine.x > MaxX_V3D Then MaxX_V3D = eImage.Origine.x
                    ' Example: Origine.x 10, a 100-pixel-wide bitmap and FattScalaX 0.5 give X
                    ' 10..60.
                    If eImage.Origine.x + eImage.Bmp.Width * eImage.FattScalaX < MinX_V3D Then MinX_V3D = eImage.Origine.x + eImage.Bmp.Width * eImage.FattScalaX
                    If eImage.Origine.x + eImage.Bmp.Width * eImage.FattScalaX > MaxX_V3D Then MaxX_V3D = eImage.Origine.x + eImage.Bmp.Width * eImage.FattScalaX
                    If eImage.Origine.y < MinY_V3D Then MinY_V3D = eImage.Origine.y
                    If eImage.Origine.y > MaxY_V3D Then MaxY_V3D = eImage.Origine.y
                    If eImage.Origine.y + eImage.Bmp.Height * eImage.FattScalaY < MinY_V3D Then MinY_V3D = eImage.Origine.y + eImage.Bmp.Height * eImage.FattScalaY
                    If eImage.Origine.y + eImage.Bmp.Height * eImage.FattScalaY > MaxY_V3D Then MaxY_V3D = eImage.Origine.y + eImage.Bmp.Height * eImage.FattScalaY
                End If
            End If
        Next i
        'devo forzare un minimo per MinX e le altre...
        If MinX_V3D = 9.0E+40 Then MinX_V3D = -10
        If MinY_V3D = 9.0E+40 Then MinY_V3D = -10
        If MaxX_V3D = -9.0E+40 Then MaxX_V3D = 10
        If MaxY_V3D = -9.0E+40 Then MaxY_V3D = 10
        If MinZ_V3D = 9.0E+40 Then MinZ_V3D = -10
        If MaxZ_V3D = -9.0E+40 Then MaxZ_V3D = 10
        ' The midpoint is taken before the zero-width fix below; that fix is symmetric, so it
        ' leaves the midpoint unchanged.
        OrigineVista3D.x = (MaxX_V3D + MinX_V3D) / 2
        OrigineVista3D.y = (MaxY_V3D + MinY_V3D) / 2
        OrigineVista3D.z = (MaxZ_V3D + MinZ_V3D) / 2
        'qui siamo sicuri che le origini dei dati non stanno "lontane" da 0,0 per wpf
        'lo stesso deve portare 1.5 a 0,0 e minx=95034 etc..vai a x=0 else se fosse
        'tutto nel DB non ci sono problemi
        If MinX_V3D = MaxX_V3D Then
            MinX_V3D = MinX_V3D - 5
            MaxX_V3D = MaxX_V3D + 5
        End If
        If MinY_V3D = MaxY_V3D Then
            MinY_V3D = MinY_V3D - 5
            MaxY_V3D = MaxY_V3D + 5
        End If
        ' After the shift each axis is symmetric about zero: X 95030..95040 becomes -5..5 with
        ' OrigineVista3D.x = 95035.
        MaxX_V3D = MaxX_V3D - OrigineVista3D.x
        MinX_V3D = MinX_V3D - OrigineVista3D.x
        MaxY_V3D = MaxY_V3D - OrigineVista3D.y
        MinY_V3D = MinY_V3D - OrigineVista3D.y
        MaxZ_V3D = MaxZ_V3D - OrigineVista3D.z
        MinZ_V3D = MinZ_V3D - OrigineVista3D.z
    End Sub

    ''' <summary>
    ''' Outputs go back through ByRef: the pen and brush are modified in place, ESpess, EClr and ETl
    ''' report the effective thickness, colour index and line type, and idLine the line-table index.
    ''' NumLine is the number of table entries searched.
    ''' </summary>
    Public Sub MakePenBrush(ByRef Penna As Pen, ByRef BrushGen As SolidBrush, ByVal EntCAD As Disegno,
                            ByVal NumLine As Short, ByRef idLine As Short, ByRef ESpess As Short, ByRef EClr As Short, ByRef ETl As Short)

        Dim Tramp As Short
        Dim Cont As Short
        Dim LineType As TipoLinea
        Dim LineTypePatt() As Single
        Dim EntLay As Layer
        Dim s As CubeDoc.CubeDocument
        Dim lay As CubeDoc.CubeLayers
        Dim tltab As CubeDoc.CubeLineTable
        s = var_global.getActiveDocument()
        lay = s.GetLayers()
        tltab = s.GetLineTable()
        EntLay = lay.LayerByIndex(EntCAD.Layer)
        ' When SpessoriVideo is off the pen width is left as passed in and ESpess is reported as
        ' 1.
        If SpessoriVideo Then
            If EntCAD.Spessore = -1 Then 'eredita Layer
                Penna.Width = EntLay.spessore
                ESpess = EntLay.spessore
            Else
                Penna.Width = EntCAD.Spessore
                ESpess = EntCAD.Spessore
            End If
        Else
            ESpess = 1
        End If
        ' A zero width is raised to 1 on the pen only, so ESpess can still come back as 0.
        If Penna.Width = 0 Then Penna.Width = 1
        If EntCAD.Colore = -1 Then 'eredita layer
            Penna.Color = GlobalColorTable.ColorTable(EntLay.colore)
            ' Type 7 gets a translucent brush: Vertex(0).y converted to Short is the alpha, and
            ' values outside 0..255 fall back to 255 (opaque), e.g. 128.4 gives 128 and 300 gives
            ' 255. EClr then returns -2 instead of a colour index.
            If EntCAD.Tipo = 7 Then
                Tramp = CType(EntCAD.Vertex(0).y, Short)
                If Tramp < 0 Or Tramp > 255 Then Tramp = 255
                BrushGen.Color = Color.FromArgb(CType(Tramp, Integer),
                                    CType(GlobalColorTable.ColorTable(EntLay.colore).R, Integer),
                                    CType(GlobalColorTable.ColorTable(EntLay.colore).G, Integer),
                                    CType(GlobalColorTable.ColorTable(EntLay.colore).B, Integer))
                EClr = -2
            Else
                BrushGen.Color = GlobalColorTable.ColorTable(EntLay.colore)
                EClr = EntLay.colore
            End If
        Else
            Penna.Color = GlobalColorTable.ColorTable(EntCAD.Colore)
            ' Same translucency rule as the layer branch, using the entity's own colour.
            If EntCAD.Tipo = 7 Then
                Tramp = CType(EntCAD.Vertex(0).y, Short)
                If Tramp < 0 Or Tramp > 255 Then Tramp = 255
                BrushGen.Color = Color.FromArgb(CType(Tramp, Integer),
                                CType(GlobalColorTable.ColorTable(EntCAD.Colore).R, Integer),
                                CType(GlobalColorTable.ColorTable(EntCAD.Colore).G, Integer),
                                CType(GlobalColorTable.ColorTable(EntCAD.Colore).B, Integer))
                EClr = -2
            Else
                BrushGen.Color = GlobalColorTable.ColorTable(EntCAD.Colore)
                EClr = EntCAD.Colore
            End If
        End If
        ' idLine is reset on every call; type 12 skips the lookup, so it is always drawn solid and
        ' its ETl keeps the caller's value.
        idLine = 0
        If EntCAD.Tipo <> 12 Then
            If EntCAD.TipoLin = -1 Then
                ' Table indices 0 to NumLine - 1 (NumLine is the count) are searched for a matching Tipo. With no match,
                ' idLine stays 0 and the pen is solid; a match at index 0 is also drawn solid.
                For Cont = 0 To NumLine - 1
                    If tltab.LineTypeByIndex(Cont).Tipo = EntLay.tipo_linea Then
                        idLine = Cont
                        Exit For
                    End If
                Next Cont
                ETl = EntLay.tipo_linea
            Else
                ' Same search as above, using the entity's own line type.
                For Cont = 0 To NumLine - 1
                    If tltab.LineTypeByIndex(Cont).Tipo = EntCAD.TipoLin Then
                        idLine = Cont
                        Exit For
                    End If
                Next Cont
                ETl = EntCAD.TipoLin
            End If
        End If
        If idLine = 0 Then
            'line solid
            Penna.DashStyle = Drawing2D.DashStyle.Solid
            Penna.EndCap = Drawing2D.LineCap.Flat
            Penna.StartCap = Drawing2D.LineCap.Flat
        Else
            ' Pattern entries are scaled by zoom and by the layer's LineTypeScale, even when the
            ' entity sets its own line type; e.g. {2, 1} with FattScreen 3 and scale 1 gives
            ' dashes of {6, 3} pixels.
            LineType = tltab.LineTypeByIndex(idLine)
            ' Line types flagged MultiCaps are not expressed as a dash pattern; the pen is set
            ' solid.
            If LineType.MultiCaps = False Then
                ReDim LineTypePatt(LineType.Pattern.GetUpperBound(0))
                For Cont = 0 To LineType.Pattern.GetUpperBound(0)
                    LineTypePatt(Cont) = LineType.Pattern(Cont) * FattScreen * EntLay.LineTypeScale
                Next Cont
                ' If GDI+ rejects the custom dash array, the pen falls back to a solid line
                ' instead of failing the draw.
                Try
                    Penna.DashStyle = Drawing2D.DashStyle.Custom
                    Penna.DashCap = Drawing2D.DashCap.Flat
                    Penna.DashPattern = LineTypePatt
                    Penna.EndCap = Drawing2D.LineCap.Flat
                    Penna.StartCap = Drawing2D.LineCap.Flat
                Catch ex As Exception
                    Penna.DashStyle = Drawing2D.DashStyle.Solid
                    Penna.EndCap = Drawing2D.LineCap.Flat
                    Penna.StartCap = Drawing2D.LineCap.Flat
                End Try
            Else
                Penna.DashStyle = Drawing2D.DashStyle.Solid
                Penna.EndCap = Drawing2D.LineCap.Flat
                Penna.StartCap = Drawing2D.LineCap.Flat
            End If
        End If
    End Sub
    ''' <summary>
    ''' Reads the pattern in groups of four values (x1, y1, x2, y2) in local units. Each pair is
    ''' rotated by az, scaled by ScalaTL and offset from ptoLin, then added as a separate closed
    ''' figure to one path that is drawn once. Dove 1 uses the plan transforms, Dove 3 the 3D
    ''' transforms, and any other value draws an empty path. The pattern length must be a multiple
    ''' of four, or the i+3 reads go past the array.
    ''' </summary>
    Private Sub DisegnaMotivoLinea(ByVal ptoLin As co2d,
                                   ByVal idLine As Short,
                                   ByVal ScalaTL As Single,
                                   ByVal az As Double,
                                   ByVal gr As Graphics, ByVal Penna As Pen, ByVal Dove As Short,
                                   Optional ByVal HFinc As Short = 0)
        'notare che prima ERA USATO per disegnare solo a comando io uso per rifacimento scena
        Dim i As Short
        Dim MoX, MoY, Lunghx, Lunghy As Single
        Dim path1 As Drawing2D.GraphicsPath
        Dim tpGen As TipoLinea

        'HFinc simbolo altezza fincea
        Dim cls As CubeDoc.CubeDocument = var_global.getActiveDocument()
        Dim cltp As CubeDoc.CubeLineTable
        path1 = New Drawing2D.GraphicsPath
        cltp = cls.GetLineTable()
        fCAD.AzimutToDirez(az)
        If Dove = 1 Then
            'qui disegno il pattern
            tpGen = cltp.LineTypeByIndex(idLine)
            For i = 0 To tpGen.Pattern.GetUpperBound(0) Step 4
                ' Local (u, v) maps to (u·cos az + v·sin az, −u·sin az + v·cos az); with az = 0
                ' the offset is (u, v), and with az = π/2 it becomes (v, −u).
                MoX = RealToScreenX(ptoLin.x + tpGen.Pattern(i) * Math.Cos(az) * ScalaTL + tpGen.Pattern(i + 1) * Math.Sin(az) * ScalaTL)
                MoY = RealToScreenY(ptoLin.y - tpGen.Pattern(i) * Math.Sin(az) * ScalaTL + tpGen.Pattern(i + 1) * Math.Cos(az) * ScalaTL)
                Lunghx = RealToScreenX(ptoLin.x + tpGen.Pattern(i + 2) * Math.Cos(az) * ScalaTL + tpGen.Pattern(i + 3) * Math.Sin(az) * ScalaTL)
                Lunghy = RealToScreenY(ptoLin.y - tpGen.Pattern(i + 2) * Math.Sin(az) * ScalaTL + tpGen.Pattern(i + 3) * Math.Cos(az) * ScalaTL)
                path1.AddLine(MoX, MoY, Lunghx, Lunghy)
                path1.CloseFigure()
            Next i
        ElseIf Dove = 3 Then
            'qui disegno il pattern
            tpGen = cltp.LineTypeByIndex(idLine)
            For i = 0 To tpGen.Pattern.GetUpperBound(0) Step 4
                MoX = RealToScreenX3D(ptoLin.x + tpGen.Pattern(i) * Math.Cos(az) * ScalaTL + tpGen.Pattern(i + 1) * Math.Sin(az) * ScalaTL)
                MoY = RealToScreenY3D(ptoLin.y - tpGen.Pattern(i) * Math.Sin(az) * ScalaTL + tpGen.Pattern(i + 1) * Math.Cos(az) * ScalaTL)
                Lunghx = RealToScreenX3D(ptoLin.x + tpGen.Pattern(i + 2) * Math.Cos(az) * ScalaTL + tpGen.Pattern(i + 3) * Math.Sin(az) * ScalaTL)
                Lunghy = RealToScreenY3D(ptoLin.y - tpGen.Pattern(i + 2) * Math.Sin(az) * ScalaTL + tpGen.Pattern(i + 3) * Math.Cos(az) * ScalaTL)
                path1.AddLine(MoX, MoY, Lunghx, Lunghy)
                path1.CloseFigure()
            Next i
        End If
        ' The path is disposed after drawing, but the pen remains the caller's.
        gr.DrawPath(Penna, path1)
        path1.Dispose()
    End Sub
    ''' <summary>
    ''' Converts the mouse pixel position to a real point at Elevazione through the 3D inverse
    ''' transforms and From2Dto3D. It then redraws the buffered plan image to erase the previous
    ''' cursor and draws the red and green axes through that point in both directions.
    ''' </summary>
    Private Sub DisegnaCursore2D(ByVal s1 As Double, ByVal s2 As Double, ByVal c1 As Double, ByVal c2 As Double,
                                 ByVal csx As Integer, ByVal csy As Integer, ByVal PosSnap As co3d,
                                 ByVal ValTipoSnap As Short)
        Dim PosPuntoCad As co3d
        Dim LungAss As Integer

        ' The arm length is a DimCursore percentage of 70% of the panel width, e.g. width 1000 and
        ' DimCursore 10 give 70 pixels.
        LungAss = CType(ToolStripContainer1.ContentPanel.Width * 0.7 * DimCursore / 100, Integer)
        'pos mouse rispetto ad origine in coord reali
        From2Dto3D(DistPtoVis, s1, s2, c1, c2, ScreenToRealX3D(csx), ScreenToRealY3D(csy), Elevazione, PosPuntoCad.x, PosPuntoCad.y, PosPuntoCad.z)
        ' Any drawing exception is swallowed, so a failure can leave a partly drawn cursor without
        ' an error.
        Try
            ' Blitting the buffer first erases the cursor drawn on the previous call.
            PicCADPianta.CreateGraphics.DrawImage(BufferBitmapPianta, 0, 0)

            ' The red axis follows the direction (sin, cos) of RotazAssi, and the green axis the
            ' same direction turned by π/2; each is drawn as two opposite arms.
            PicCADPianta.CreateGraphics.DrawLine(Pens.Red, RealToScreenX(PosPuntoCad.x), RealToScreenY(PosPuntoCad.y),
                                  RealToScreenX(PosPuntoCad.x) + CType(LungAss * Math.Sin(RotazAssi), Single), RealToScreenY(PosPuntoCad.y) + CType(LungAss * Math.Cos(RotazAssi), Single))
            PicCADPianta.CreateGraphics.DrawLine(Pens.Red, RealToScreenX(PosPuntoCad.x), RealToScreenY(PosPuntoCad.y),
                                  RealToScreenX(PosPuntoCad.x) - CType(LungAss * Math.Sin(RotazAssi), Single), RealToScreenY(PosPuntoCad.y) - CType(LungAss * Math.Cos(RotazAssi), Single))
            PicCADPianta.CreateGraphics.DrawLine(Pens.Green, RealToScreenX(PosPuntoCad.x), RealToScreenY(PosPuntoCad.y),
                                  RealToScreenX(PosPuntoCad.x) + CType(LungAss * Math.Sin(RotazAssi + Math.PI / 2), Single),
                                  RealToScreenY(PosPuntoCad.y) + CType(LungAss * Math.Cos(RotazAssi + Math.PI / 2), Single))
            PicCADPianta.CreateGraphics.DrawLine(Pens.Green, RealToScreenX(PosPuntoCad.x), RealToScreenY(PosPuntoCad.y),
                                  RealToScreenX(PosPuntoCad.x) - CType(LungAss * Math.Sin(RotazAssi + Math.PI / 2), Single),
                                  RealToScreenY(PosPuntoCad.y) - CType(LungAss * Math.Cos(RotazAssi + Math.PI / 2), Single))
            ' `AndAlso` means SiSimboloOsnap is only called when a positive snap type and an
            ' active command or grips are already present.
            If ValTipoSnap > 0 And (VarCmdS > 0 Or TipoGrips > 0) AndAlso SiSimboloOsnap() Then
                DisegnaSimboloSnap(ValTipoSnap, PosSnap.x, PosSnap.y, PicCADPianta.CreateGraphics)
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' screen = (x − MinX)·FattScreen + MgSx, e.g. MinX 100, FattScreen 2, MgSx 10 and x = 150 give
    ''' 110; the Single result loses precision for large coordinates.
    ''' </summary>
    Friend Function RealToScreenX(ByVal CoordX As Double) As Single
        Dim CoordDisp As Single
        CoordDisp = CType(CoordX * FattScreen - (MinX * FattScreen - MgSx), Single)
        RealToScreenX = CoordDisp
    End Function
    ''' <summary>
    ''' Y is flipped around FinY, so larger real Y values are drawn higher on screen.
    ''' </summary>
    Friend Function RealToScreenY(ByVal CoordY As Double) As Single
        Dim CoordDisp As Single
        CoordDisp = CType(FinY - (CoordY * FattScreen - (MinY * FattScreen - MgSy)), Single)
        RealToScreenY = CoordDisp
    End Function
    ''' <summary>
    ''' Exact inverse of RealToScreenX: (110 + 100·2 − 10) / 2 = 150.
    ''' </summary>
    Friend Function ScreenToRealX(ByVal CoordX As Single) As Double
        Dim CoordReale As Double
        CoordReale = (CoordX + (MinX * FattScreen - MgSx)) / FattScreen
        ScreenToRealX = CoordReale
    End Function
    ''' <summary>
    ''' Exact inverse of RealToScreenY, including the FinY flip.
    ''' </summary>
    Friend Function ScreenToRealY(ByVal CoordY As Single) As Double
        Dim CoordReale As Double
        CoordReale = (FinY + (MinY * FattScreen - MgSy) - CoordY) / FattScreen
        ScreenToRealY = CoordReale
    End Function

    ''' <summary>
    ''' Layouts 1, 4, 5, 6, 7, 11 and 12 touch the plan buffer, and 3, 4, 5, 8, 9, 13 and 14 touch
    ''' the 3D buffer; any other value does nothing. The two dispatchers below use the same mapping
    ''' and need to stay in step with this one.
    ''' </summary>
    Private Sub EvidenziaPuntoTopo(ByVal Snap_i As Integer)
        'Evidenzia punto topo
        Select Case LayoutFin
            Case 1
                EvidenziaPuntoTopo2D(Snap_i, BufferGraphicPianta)
            Case 3
                EvidenziaPuntoTopo3D(Snap_i, BufferGraphic3D)
            Case 4, 5
                EvidenziaPuntoTopo2D(Snap_i, BufferGraphicPianta)
                EvidenziaPuntoTopo3D(Snap_i, BufferGraphic3D)
            Case 6, 7
                EvidenziaPuntoTopo2D(Snap_i, BufferGraphicPianta)
            Case 8, 9
                EvidenziaPuntoTopo3D(Snap_i, BufferGraphic3D)
            Case 11, 12
                EvidenziaPuntoTopo2D(Snap_i, BufferGraphicPianta)
            Case 13, 14
                EvidenziaPuntoTopo3D(Snap_i, BufferGraphic3D)
        End Select
    End Sub
    Private Sub UpgradeBufferPuntoTopo(ByVal idxP As Integer)
        Select Case LayoutFin
            Case 1
                UpgradeBufferPuntoTopo2D(idxP)
            Case 3
                UpgradeBufferPuntoTopo3D(idxP)
            Case 4, 5
                UpgradeBufferPuntoTopo2D(idxP)
                UpgradeBufferPuntoTopo3D(idxP)
            Case 6, 7
                UpgradeBufferPuntoTopo2D(idxP)
            Case 8, 9
                UpgradeBufferPuntoTopo3D(idxP)
            Case 11, 12
                UpgradeBufferPuntoTopo2D(idxP)
            Case 13, 14
                UpgradeBufferPuntoTopo3D(idxP)
        End Select
    End Sub
    Private Sub UpgradeBufferContorno(ByVal idxC As Integer)
        Select Case LayoutFin
            Case 1
                UpgradeBufferContorno2D(idxC)
            Case 3
                UpgradeBufferContorno3D(idxC)
            Case 4, 5
                UpgradeBufferContorno2D(idxC)
                UpgradeBufferContorno3D(idxC)
            Case 6, 7
                UpgradeBufferContorno2D(idxC)
            Case 8, 9
                UpgradeBufferContorno3D(idxC)
            Case 11, 12
                UpgradeBufferContorno2D(idxC)
            Case 13, 14
                UpgradeBufferContorno3D(idxC)
        End Select
    End Sub
    ''' <summary>
    ''' Draws an 8-pixel magenta cross centred on the point, and only while the plan CAD view is
    ''' active; the pen is disposed either way.
    ''' </summary>
    Private Sub DisegnaCrocetta(ByVal posX As Double, ByVal posY As Double, ByVal gr As Graphics)
        Dim penna As Pen
        penna = New Pen(Brushes.Magenta)
        penna.DashStyle = Drawing2D.DashStyle.Solid
        penna.Width = 1

        If ThpFinCAD = CAD_PIANTA Then
            gr.DrawLine(penna, RealToScreenX(posX) - 4, RealToScreenY(posY), RealToScreenX(posX) + 4, RealToScreenY(posY))
            gr.DrawLine(penna, RealToScreenX(posX), RealToScreenY(posY) - 4, RealToScreenX(posX), RealToScreenY(posY) + 4)
        End If
        penna.Dispose()
    End Sub

End Class

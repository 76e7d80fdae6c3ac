' Builds the multi-line information text for one entity of the active CubeDoc document, picking
' the entity's collection by a kind code and its element by an index. The routine first gets the
' layer, topographic point, contour, raster and plan drawing collections from the active document.
' It then fills the caller's string with label and value lines separated by vbCrLf. Most labels
' come from MsgLoader.GetMsg by number, and numbers are formatted through var_global.MyOutFormat
' with the document's decimal settings. Lengths, areas and angles are worked out on the fly from
' the entity's vertices, using helpers such as LunghezzaSpezzata, AreaPoligono and AreaFaccia3D,
' and the result goes back only through the ByRef string.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Data.SQLite
Imports CubeDoc.Types



Partial Public Class rito

    Inherits System.Windows.Forms.RibbonForm

#Region " CubeDoc 3.0 "

    ''' <summary>
    ''' Fills StriList with the description of element Indice in the collection chosen by Tipo: 1 is
    ''' a topographic point, 2 a plan drawing entity, 3 a contour and 4 a raster image. Any other
    ''' Tipo gives an empty string. Each branch that runs starts the text with a plain assignment
    ''' and then appends to it, so the caller's earlier content is replaced. Indice is passed
    ''' unchanged to that collection's ByIndex lookup, so its valid range is whatever the lookup
    ''' accepts.
    ''' </summary>
    Private Sub StringaListEntPianta(ByRef StriList As String, ByVal Tipo As Short, ByVal Indice As Integer)
        ' All the collection handles are fetched at the start of every call, although each branch
        ' uses only the layer table plus one collection.
        Dim xCD As CubeDoc.CubeDocument = var_global.getActiveDocument
        Dim xCLy As CubeDoc.CubeLayers = xCD.GetLayers
        Dim xCPT As CubeDoc.CubePuntiTopo = xCD.GetPuntiTopo
        Dim xCCT As CubeDoc.CubeContorni = xCD.GetContorni
        Dim xCER As CubeDoc.CubeEntRaster = xCD.GetEntRaster
        Dim xCDP As CubeDoc.CubeEntDisPianta = xCD.GetEntDisPianta

        ' These scratch variables are shared by all branches and change meaning from case to case.
        ' In the circle branch dx and dy hold area and circumference, not coordinate differences.
        ' d1 and d2 hold a length, an area or a perimeter, depending on which helper filled them.
        Dim dx, dy, d1, d2, dz, BaricX As Double
        Dim Ang As Double
        Dim i As Short
        Dim p As CubeDoc.CubePuntoTopo
        Dim l As CubeDoc.Types.Layer
        Dim sp As CubeDoc.Types.Disegno
        Dim l1 As CubeDoc.Types.Layer
        ' Distanza is Single, so the plan length of lines and symbols is rounded to single
        ' precision before it is printed and before it divides dz for the slope.
        Dim Distanza As Single
        Dim BaricY As Double

        Select Case Tipo
            Case 1
                '*** Punto topografico
                p = xCPT.PointByIndex(Indice)
                ' The point's Layer field is an index into the layer table, and it is resolved
                ' here only to print the layer name.
                l = xCLy.LayerByIndex(p.Layer)
                ' As in every branch, the last line appended has no trailing vbCrLf, so the
                ' finished text never ends with a line break.
                StriList = "- " & MsgLoader.GetMsg(476) & " -" & vbCrLf
                StriList = StriList & MsgLoader.GetMsg(604) & " " & p.Nome & vbCrLf
                StriList = StriList & vbCrLf & MsgLoader.GetMsg(605) & " " & l.Nome & vbCrLf
                ' Coordinates are formatted with dec_coord decimals, while lengths elsewhere use
                ' dec_mis, so the two precisions can be set independently.
                StriList = StriList & MsgLoader.GetMsg(1967) & ": " & var_global.MyOutFormat(p.Pos.x, var_global.dec_coord, 0) & vbCrLf
                StriList = StriList & MsgLoader.GetMsg(1968) & ": " & var_global.MyOutFormat(p.Pos.y, var_global.dec_coord, 0) & vbCrLf
                StriList = StriList & MsgLoader.GetMsg(1969) & ": " & var_global.MyOutFormat(p.Pos.z, var_global.dec_coord, 0) & vbCrLf
                StriList = StriList & MsgLoader.GetMsg(606) & " " & p.Descrizione & vbCrLf
                StriList = StriList & MsgLoader.GetMsg(607) & " " & p.Code
                '
            Case 2
                '*** Geom. Spaziale
                sp = xCDP.EntDisPiantaByIndex(Indice)
                ' Every shape branch below prints this layer's name, so the lookup is done once
                ' before the dispatch on the shape type.
                l1 = xCLy.LayerByIndex(sp.Layer)
                ' The Case numbers are the values of CubeDoc.Types.EntityTypeEnum (Line 1, Circle
                ' 3, Arc 4, Point 5, Polyline 8, Face3D 9, Text 10). There is no Case Else and no
                ' Case 2 here. For any other shape type, StriList keeps whatever the caller passed
                ' in, because it is ByRef.
                Select Case sp.Tipo
                    ' Line geometry comes only from Vertex(1) and Vertex(2): dx, dy and dz are the
                    ' second point minus the first.
                    Case 1
                        '*** linea
                        dx = sp.Vertex(2).x - sp.Vertex(1).x
                        dy = sp.Vertex(2).y - sp.Vertex(1).y
                        dz = sp.Vertex(2).z - sp.Vertex(1).z
                        ' Azimut gets the plan differences and Ang. Ang is printed afterwards
                        ' through RadToUAng, followed by the unit text from TxtUAng. The bearing
                        ' is computed before the zero-length test, so it is printed in both
                        ' branches.
                        fCAD.Azimut(dx, dy, Ang)
                        ' The length is horizontal only, and the height difference is reported on
                        ' its own. Example: (0,0,0) to (3,4,1) gives dx 3, dy 4, Distanza 5, dz 1
                        ' and a slope of 1 / 5 * 100 = 20%.
                        Distanza = Math.Sqrt(dx * dx + dy * dy)
                        ' The slope divides dz by Distanza, so a zero plan length must take the
                        ' other branch to avoid that division.
                        If Distanza <> 0 Then
                            StriList = MsgLoader.GetMsg(619) & vbCrLf
                            StriList = StriList & MsgLoader.GetMsg(620) & vbCrLf & vbCrLf
                            StriList = StriList & MsgLoader.GetMsg(605) & " " & l1.Nome & vbCrLf
                            StriList = StriList & MsgLoader.GetMsg(1967) & "1 : " & var_global.MyOutFormat(sp.Vertex(1).x, var_global.dec_coord, 0) & vbCrLf
                            StriList = StriList & MsgLoader.GetMsg(1968) & "1 : " & var_global.MyOutFormat(sp.Vertex(1).y, var_global.dec_coord, 0) & vbCrLf
                            StriList = StriList & MsgLoader.GetMsg(1969) & "1 : " & var_global.MyOutFormat(sp.Vertex(1).z, var_global.dec_coord, 0) & vbCrLf
                            StriList = StriList & MsgLoader.GetMsg(1967) & "2 : " & var_global.MyOutFormat(sp.Vertex(2).x, var_global.dec_coord, 0) & vbCrLf
                            StriList = StriList & MsgLoader.GetMsg(1968) & "2 : " & var_global.MyOutFormat(sp.Vertex(2).y, var_global.dec_coord, 0) & vbCrLf
                            StriList = StriList & MsgLoader.GetMsg(1969) & "2 : " & var_global.MyOutFormat(sp.Vertex(2).z, var_global.dec_coord, 0) & vbCrLf
                            ' Length and height difference use dec_mis decimals, and the bearing
                            ' uses dec_ang.
                            StriList = StriList & MsgLoader.GetMsg(621) & " " & var_global.MyOutFormat(Distanza, var_global.dec_mis, 0) & vbCrLf
                            StriList = StriList & MsgLoader.GetMsg(1386) & " " & var_global.MyOutFormat(var_global.RadToUAng(Ang), var_global.dec_ang, 0) & " " & var_global.TxtUAng() & vbCrLf
                            StriList = StriList & MsgLoader.GetMsg(623) & " " & var_global.MyOutFormat(dz, var_global.dec_mis, 0) & vbCrLf
                            StriList = StriList & MsgLoader.GetMsg(622) & " " & var_global.MyOutFormat(dz / Distanza * 100, var_global.dec_mis, 0) & "%"
                        Else
                            ' Reached when both ends share x and y, for example a purely vertical
                            ' segment. The same lines are printed, dz still in full, but the slope
                            ' percentage is replaced by message 624.
                            StriList = MsgLoader.GetMsg(619) & vbCrLf
                            StriList = StriList & MsgLoader.GetMsg(620) & vbCrLf & vbCrLf
                            StriList = StriList & MsgLoader.GetMsg(605) & " " & l1.Nome & vbCrLf
                            StriList = StriList & MsgLoader.GetMsg(1967) & "1 : " & var_global.MyOutFormat(sp.Vertex(1).x, var_global.dec_coord, 0) & vbCrLf
                            StriList = StriList & MsgLoader.GetMsg(1968) & "1 : " & var_global.MyOutFormat(sp.Vertex(1).y, var_global.dec_coord, 0) & vbCrLf
                            StriList = StriList & MsgLoader.GetMsg(1969) & "1 : " & var_global.MyOutFormat(sp.Vertex(1).z, var_global.dec_coord, 0) & vbCrLf
                            StriList = StriList & MsgLoader.GetMsg(1967) & "2 : " & var_global.MyOutFormat(sp.Vertex(2).x, var_global.dec_coord, 0) & vbCrLf
                            StriList = StriList & MsgLoader.GetMsg(1968) & "2 : " & var_global.MyOutFormat(sp.Vertex(2).y, var_global.dec_coord, 0) & vbCrLf
                            StriList = StriList & MsgLoader.GetMsg(1969) & "2 : " & var_global.MyOutFormat(sp.Vertex(2).z, var_global.dec_coord, 0) & vbCrLf
                            StriList = StriList & MsgLoader.GetMsg(621) & " " & var_global.MyOutFormat(Distanza, var_global.dec_mis, 0) & vbCrLf
                            StriList = StriList & MsgLoader.GetMsg(1386) & " " & var_global.MyOutFormat(var_global.RadToUAng(Ang), var_global.dec_ang, 0) & " " & var_global.TxtUAng() & vbCrLf
                            StriList = StriList & MsgLoader.GetMsg(623) & " " & var_global.MyOutFormat(dz, var_global.dec_mis, 0) & vbCrLf
                            StriList = StriList & MsgLoader.GetMsg(624)
                        End If
                        ' The block number line is added only for entities that belong to a block,
                        ' meaning NumBlocco above zero. Each shape branch repeats this test as its
                        ' last step.
                        If sp.NumBlocco > 0 Then
                            StriList = StriList & vbCrLf & MsgLoader.GetMsg(625) & " " & sp.NumBlocco.ToString.Trim
                        End If
                    ' Circle data: Vertex(1) is the centre and Vertex(2).x the radius, so dx
                    ' becomes the area π·r² and dy the circumference 2·π·r. Example: r = 10 gives
                    ' an area of 314.159 and a circumference of 62.832.
                    Case 3
                        '*** Cerchio
                        dx = sp.Vertex(2).x * sp.Vertex(2).x * Math.PI
                        dy = sp.Vertex(2).x * 2 * Math.PI
                        StriList = MsgLoader.GetMsg(619) & vbCrLf
                        StriList = StriList & MsgLoader.GetMsg(633) & vbCrLf & vbCrLf
                        StriList = StriList & MsgLoader.GetMsg(605) & " " & l1.Nome & vbCrLf
                        StriList = StriList & MsgLoader.GetMsg(1970) & ": " & var_global.MyOutFormat(sp.Vertex(1).x, var_global.dec_coord, 0) & vbCrLf
                        StriList = StriList & MsgLoader.GetMsg(1971) & ": " & var_global.MyOutFormat(sp.Vertex(1).y, var_global.dec_coord, 0) & vbCrLf
                        StriList = StriList & MsgLoader.GetMsg(1972) & ": " & var_global.MyOutFormat(sp.Vertex(1).z, var_global.dec_coord, 0) & vbCrLf
                        ' The radius is a measure, so it uses dec_mis, while the centre
                        ' coordinates above use dec_coord.
                        StriList = StriList & MsgLoader.GetMsg(635) & " " & var_global.MyOutFormat(sp.Vertex(2).x, var_global.dec_mis, 0) & vbCrLf
                        StriList = StriList & MsgLoader.GetMsg(639) & " " & var_global.MyOutFormat(dy, var_global.dec_mis, 0) & vbCrLf
                        StriList = StriList & MsgLoader.GetMsg(342) & ": " & var_global.MyOutFormat(dx, var_global.dec_mis, 0)

                        If sp.NumBlocco > 0 Then
                            StriList = StriList & vbCrLf & MsgLoader.GetMsg(625) & " " & sp.NumBlocco.ToString.Trim
                        End If
                    ' Arc data: Vertex(1) is the centre, Vertex(2).x the radius and Vertex(2).z
                    ' the opening angle in radians. The printed length is therefore radius times
                    ' angle, for example r = 10 and angle π/2 give 15.708. The angle itself goes
                    ' through RadToUAng before printing.
                    Case 4
                        '*** Arco
                        StriList = MsgLoader.GetMsg(619) & vbCrLf
                        StriList = StriList & MsgLoader.GetMsg(640) & vbCrLf & vbCrLf
                        StriList = StriList & MsgLoader.GetMsg(605) & " " & l1.Nome & vbCrLf
                        StriList = StriList & MsgLoader.GetMsg(1970) & ": " & var_global.MyOutFormat(sp.Vertex(1).x, var_global.dec_coord, 0) & vbCrLf
                        StriList = StriList & MsgLoader.GetMsg(1971) & ": " & var_global.MyOutFormat(sp.Vertex(1).y, var_global.dec_coord, 0) & vbCrLf
                        StriList = StriList & MsgLoader.GetMsg(1972) & ": " & var_global.MyOutFormat(sp.Vertex(1).z, var_global.dec_coord, 0) & vbCrLf
                        StriList = StriList & MsgLoader.GetMsg(635) & " " & var_global.MyOutFormat(sp.Vertex(2).x, var_global.dec_mis, 0) & vbCrLf
                        StriList = StriList & MsgLoader.GetMsg(621) & " " & var_global.MyOutFormat(sp.Vertex(2).x * sp.Vertex(2).z, var_global.dec_mis, 0) & vbCrLf
                        StriList = StriList & MsgLoader.GetMsg(337) & ": " & var_global.MyOutFormat(var_global.RadToUAng(sp.Vertex(2).z), var_global.dec_ang, 0) & " " & var_global.TxtUAng()

                        If sp.NumBlocco > 0 Then
                            StriList = StriList & vbCrLf & MsgLoader.GetMsg(625) & " " & sp.NumBlocco.ToString.Trim
                        End If
                    ' Only the insertion point, Vertex(1), is described; the text content is not
                    ' included.
                    Case 10
                        '*** Testo
                        StriList = MsgLoader.GetMsg(619) & vbCrLf
                        StriList = StriList & MsgLoader.GetMsg(626) & vbCrLf & vbCrLf
                        StriList = StriList & MsgLoader.GetMsg(605) & " " & l1.Nome & vbCrLf
                        StriList = StriList & MsgLoader.GetMsg(1974) & ": " & var_global.MyOutFormat(sp.Vertex(1).x, var_global.dec_coord, 0) & vbCrLf
                        StriList = StriList & MsgLoader.GetMsg(1975) & ": " & var_global.MyOutFormat(sp.Vertex(1).y, var_global.dec_coord, 0) & vbCrLf
                        StriList = StriList & MsgLoader.GetMsg(1976) & ": " & var_global.MyOutFormat(sp.Vertex(1).z, var_global.dec_coord, 0)

                        If sp.NumBlocco > 0 Then
                            StriList = StriList & vbCrLf & MsgLoader.GetMsg(625) & " " & sp.NumBlocco.ToString.Trim
                        End If
                    Case 8
                        ' A polyline is open or closed by bit 0 of Flag: an open one is described
                        ' by its length, a closed one by its area and perimeter.
                        If (sp.Flag And 1) = 0 Then
                            '*** Spezzata aperta
                            d1 = LunghezzaSpezzata(sp.Num, sp.Vertex)
                            ' d1 is the length returned by LunghezzaSpezzata for the sp.Num
                            ' vertices of the array.
                            StriList = MsgLoader.GetMsg(619) & vbCrLf
                            StriList = StriList & MsgLoader.GetMsg(638) & vbCrLf & vbCrLf
                            StriList = StriList & MsgLoader.GetMsg(605) & ": " & l1.Nome & vbCrLf
                            ' The open polyline's elevation is taken from its first vertex and
                            ' formatted as a measure with dec_mis, not as a coordinate.
                            StriList = StriList & MsgLoader.GetMsg(634) & " " & var_global.MyOutFormat(sp.Vertex(1).z, var_global.dec_mis, 0) & vbCrLf
                            StriList = StriList & MsgLoader.GetMsg(621) & " " & var_global.MyOutFormat(d1, var_global.dec_mis, 0)
                        Else
                            '*** Spezzata chiusa
                            d1 = AreaPoligono(sp.Num, sp.Vertex, d2, 0, 0, BaricX, BaricY)
                            ' AreaPoligono returns the area. d2, read afterwards as the value
                            ' under message 639, which is the label the circle branch uses for its
                            ' circumference, holds the perimeter.
                            StriList = MsgLoader.GetMsg(619) & vbCrLf
                            StriList = StriList & MsgLoader.GetMsg(638) & vbCrLf & vbCrLf
                            StriList = StriList & MsgLoader.GetMsg(605) & " " & l1.Nome & vbCrLf
                            ' AreaPoligono signs the area by the vertex order; it is shown without.
                            StriList = StriList & MsgLoader.GetMsg(342) & ": " & var_global.MyOutFormat(Math.Abs(d1), var_global.dec_mis, 0) & vbCrLf
                            StriList = StriList & MsgLoader.GetMsg(639) & " " & var_global.MyOutFormat(d2, var_global.dec_mis, 0)
                        End If
                        ' Bit 0 of Flag clear selects message 636, set selects 637.
                        If (sp.Flag And 1) = 0 Then StriList = StriList & vbCrLf & MsgLoader.GetMsg(636) Else StriList = StriList & vbCrLf & MsgLoader.GetMsg(637)

                        If sp.NumBlocco > 0 Then
                            StriList = StriList & vbCrLf & MsgLoader.GetMsg(625) & " " & sp.NumBlocco.ToString.Trim
                        End If
                    Case 8
                        '*** Muretto
                        d1 = AreaPoligono(sp.Num, sp.Vertex, d2, 0, 0, BaricX, BaricY)
                        StriList = MsgLoader.GetMsg(619) & vbCrLf
                        StriList = StriList & MsgLoader.GetMsg(640) & vbCrLf & vbCrLf
                        StriList = StriList & MsgLoader.GetMsg(605) & " " & l1.Nome & vbCrLf
                        StriList = StriList & MsgLoader.GetMsg(1973) & " " & var_global.MyOutFormat(d1, var_global.dec_mis, 0) & vbCrLf
                        StriList = StriList & MsgLoader.GetMsg(639) & " " & var_global.MyOutFormat(d2, var_global.dec_mis, 0)
                        If sp.Flag = 0 Then StriList = StriList & vbCrLf & MsgLoader.GetMsg(641) Else StriList = StriList & vbCrLf & MsgLoader.GetMsg(642)

                        If sp.NumBlocco > 0 Then
                            StriList = StriList & vbCrLf & MsgLoader.GetMsg(625) & " " & sp.NumBlocco.ToString.Trim
                        End If
                    Case 9
                        '*** 3 Facce
                        AreaFaccia3D(sp, d1, d2)
                        ' AreaFaccia3D fills d1 and d2 through its arguments, and these are
                        ' printed under messages 647 and 648.
                        StriList = MsgLoader.GetMsg(619) & vbCrLf
                        StriList = StriList & MsgLoader.GetMsg(643) & vbCrLf & vbCrLf
                        StriList = StriList & MsgLoader.GetMsg(605) & " " & l1.Nome & vbCrLf
                        ' The face centre is the plain average of its three vertices. Example:
                        ' (0,0,0), (3,0,0) and (0,3,3) give (1,1,1).
                        StriList = StriList & MsgLoader.GetMsg(644) & " " & var_global.MyOutFormat((sp.Vertex(1).x + sp.Vertex(2).x + sp.Vertex(3).x) / 3, var_global.dec_coord, 0) & vbCrLf
                        StriList = StriList & MsgLoader.GetMsg(645) & " " & var_global.MyOutFormat((sp.Vertex(1).y + sp.Vertex(2).y + sp.Vertex(3).y) / 3, var_global.dec_coord, 0) & vbCrLf
                        StriList = StriList & MsgLoader.GetMsg(646) & " " & var_global.MyOutFormat((sp.Vertex(1).z + sp.Vertex(2).z + sp.Vertex(3).z) / 3, var_global.dec_coord, 0) & vbCrLf
                        StriList = StriList & MsgLoader.GetMsg(647) & " " & var_global.MyOutFormat(d1, var_global.dec_mis, 0) & vbCrLf
                        StriList = StriList & MsgLoader.GetMsg(648) & " " & var_global.MyOutFormat(d2, var_global.dec_mis, 0)

                        If sp.NumBlocco > 0 Then
                            StriList = StriList & vbCrLf & MsgLoader.GetMsg(625) & " " & sp.NumBlocco.ToString.Trim
                        End If
                    Case 5
                        '*** Punto
                        StriList = MsgLoader.GetMsg(619) & vbCrLf
                        ' The point entity reuses message 604 from the topographic point branch,
                        ' upper-cased, as its heading, and prints only Vertex(1).
                        StriList = StriList & MsgLoader.GetMsg(604).ToUpper & vbCrLf & vbCrLf
                        StriList = StriList & MsgLoader.GetMsg(605) & " " & l1.Nome & vbCrLf
                        StriList = StriList & MsgLoader.GetMsg(1977) & " " & var_global.MyOutFormat(sp.Vertex(1).x, var_global.dec_coord, 0) & vbCrLf
                        StriList = StriList & MsgLoader.GetMsg(1978) & " " & var_global.MyOutFormat(sp.Vertex(1).y, var_global.dec_coord, 0) & vbCrLf
                        StriList = StriList & MsgLoader.GetMsg(1979) & " " & var_global.MyOutFormat(sp.Vertex(1).z, var_global.dec_coord, 0)

                        If sp.NumBlocco > 0 Then
                            StriList = StriList & vbCrLf & MsgLoader.GetMsg(625) & " " & sp.NumBlocco.ToString.Trim
                        End If
                    ' Symbols are described like lines, from the same two vertices and with the
                    ' same zero-length guard, but under heading 1388. Their extra lines follow
                    ' after that If block.
                    Case 11
                        '*** Simbolo
                        dx = sp.Vertex(2).x - sp.Vertex(1).x
                        dy = sp.Vertex(2).y - sp.Vertex(1).y
                        dz = sp.Vertex(2).z - sp.Vertex(1).z
                        fCAD.Azimut(dx, dy, Ang)
                        Distanza = Math.Sqrt(dx * dx + dy * dy)
                        If Distanza <> 0 Then
                            StriList = MsgLoader.GetMsg(619) & vbCrLf
                            StriList = StriList & MsgLoader.GetMsg(1388) & vbCrLf & vbCrLf
                            StriList = StriList & MsgLoader.GetMsg(605) & " " & l1.Nome & vbCrLf
                            StriList = StriList & MsgLoader.GetMsg(1967) & "1 : " & var_global.MyOutFormat(sp.Vertex(1).x, var_global.dec_coord, 0) & vbCrLf
                            StriList = StriList & MsgLoader.GetMsg(1968) & "1 : " & var_global.MyOutFormat(sp.Vertex(1).y, var_global.dec_coord, 0) & vbCrLf
                            StriList = StriList & MsgLoader.GetMsg(1969) & "1 : " & var_global.MyOutFormat(sp.Vertex(1).z, var_global.dec_coord, 0) & vbCrLf
                            StriList = StriList & MsgLoader.GetMsg(1967) & "2 : " & var_global.MyOutFormat(sp.Vertex(2).x, var_global.dec_coord, 0) & vbCrLf
                            StriList = StriList & MsgLoader.GetMsg(1968) & "2 : " & var_global.MyOutFormat(sp.Vertex(2).y, var_global.dec_coord, 0) & vbCrLf
                            StriList = StriList & MsgLoader.GetMsg(1969) & "2 : " & var_global.MyOutFormat(sp.Vertex(2).z, var_global.dec_coord, 0) & vbCrLf
                            StriList = StriList & MsgLoader.GetMsg(621) & " " & var_global.MyOutFormat(Distanza, var_global.dec_mis, 0) & vbCrLf
                            StriList = StriList & MsgLoader.GetMsg(1386) & " " & var_global.MyOutFormat(var_global.RadToUAng(Ang), var_global.dec_ang, 0) & " " & var_global.TxtUAng() & vbCrLf
                            StriList = StriList & MsgLoader.GetMsg(623) & " " & var_global.MyOutFormat(dz, var_global.dec_mis, 0) & vbCrLf
                            StriList = StriList & MsgLoader.GetMsg(622) & " " & var_global.MyOutFormat(dz / Distanza * 100, var_global.dec_mis, 0) & "%"
                        Else
                            StriList = MsgLoader.GetMsg(619) & vbCrLf
                            StriList = StriList & MsgLoader.GetMsg(1388) & vbCrLf & vbCrLf
                            StriList = StriList & MsgLoader.GetMsg(605) & " " & l1.Nome & vbCrLf
                            StriList = StriList & MsgLoader.GetMsg(1967) & "1 : " & var_global.MyOutFormat(sp.Vertex(1).x, var_global.dec_coord, 0) & vbCrLf
                            StriList = StriList & MsgLoader.GetMsg(1968) & "1 : " & var_global.MyOutFormat(sp.Vertex(1).y, var_global.dec_coord, 0) & vbCrLf
                            StriList = StriList & MsgLoader.GetMsg(1969) & "1 : " & var_global.MyOutFormat(sp.Vertex(1).z, var_global.dec_coord, 0) & vbCrLf
                            StriList = StriList & MsgLoader.GetMsg(1967) & "2 : " & var_global.MyOutFormat(sp.Vertex(2).x, var_global.dec_coord, 0) & vbCrLf
                            StriList = StriList & MsgLoader.GetMsg(1968) & "2 : " & var_global.MyOutFormat(sp.Vertex(2).y, var_global.dec_coord, 0) & vbCrLf
                            StriList = StriList & MsgLoader.GetMsg(1969) & "2 : " & var_global.MyOutFormat(sp.Vertex(2).z, var_global.dec_coord, 0) & vbCrLf
                            StriList = StriList & MsgLoader.GetMsg(621) & " " & var_global.MyOutFormat(Distanza, var_global.dec_mis, 0) & vbCrLf
                            StriList = StriList & MsgLoader.GetMsg(1386) & " " & var_global.MyOutFormat(var_global.RadToUAng(Ang), var_global.dec_ang, 0) & " " & var_global.TxtUAng() & vbCrLf
                            StriList = StriList & MsgLoader.GetMsg(623) & " " & var_global.MyOutFormat(dz, var_global.dec_mis, 0) & vbCrLf
                            StriList = StriList & MsgLoader.GetMsg(624)
                        End If
                        ' The symbol's Stri is appended directly after message 604, with no
                        ' separating space, unlike the bolt polyline branch.
                        StriList = StriList & vbCrLf & MsgLoader.GetMsg(604) & sp.Stri
                        ' Vertex(3).x serves here as a code, not a coordinate. It adds one of
                        ' three messages only when it equals exactly 1, 2 or 3; any other value,
                        ' including a fractional one, adds nothing.
                        Select Case sp.Vertex(3).x
                            Case 1
                                StriList = StriList & vbCrLf & MsgLoader.GetMsg(1980)
                            Case 2
                                StriList = StriList & vbCrLf & MsgLoader.GetMsg(1981)
                            Case 3
                                StriList = StriList & vbCrLf & MsgLoader.GetMsg(1982)
                        End Select

                        If sp.NumBlocco > 0 Then
                            StriList = StriList & vbCrLf & MsgLoader.GetMsg(625) & " " & sp.NumBlocco.ToString.Trim
                        End If
                    Case 12
                        '*** Curva di livello
                        StriList = MsgLoader.GetMsg(619) & vbCrLf
                        StriList = StriList & MsgLoader.GetMsg(1983) & vbCrLf & vbCrLf
                        StriList = StriList & MsgLoader.GetMsg(605) & " " & l1.Nome & vbCrLf
                        ' Vertex(10).z is printed as this entity's value, so the entity needs at
                        ' least ten vertex slots. Flag 1, 2 or 3 then adds one extra message, and
                        ' any other Flag adds none.
                        StriList = StriList & MsgLoader.GetMsg(1984) & " " & var_global.MyOutFormat(sp.Vertex(10).z, var_global.dec_mis, 0)
                        If sp.Flag = 1 Then StriList = StriList & vbCrLf & MsgLoader.GetMsg(1985)
                        If sp.Flag = 2 Then StriList = StriList & vbCrLf & MsgLoader.GetMsg(1986)
                        If sp.Flag = 3 Then StriList = StriList & vbCrLf & MsgLoader.GetMsg(1987)
                        If sp.NumBlocco > 0 Then
                            StriList = StriList & vbCrLf & MsgLoader.GetMsg(625) & " " & sp.NumBlocco.ToString.Trim
                        End If
                    Case 13
                        '*** Polilinea (bullone)
                        d1 = LunghezzaSpezzata(sp.Num, sp.Vertex)
                        StriList = MsgLoader.GetMsg(619) & vbCrLf
                        StriList = StriList & MsgLoader.GetMsg(1988) & vbCrLf & vbCrLf
                        StriList = StriList & MsgLoader.GetMsg(605) & " " & l1.Nome & vbCrLf
                        StriList = StriList & MsgLoader.GetMsg(630) & " " & var_global.MyOutFormat(d1, var_global.dec_mis, 0)
                        StriList = StriList & vbCrLf & MsgLoader.GetMsg(604) & " " & sp.Stri
                        ' This code is stored in the slot just after the last vertex: with Num = 4
                        ' it is read from Vertex(5).x. Values 1 to 3 map to the same messages as
                        ' in the symbol branch.
                        Select Case sp.Vertex(sp.Num + 1).x
                            Case 1
                                StriList = StriList & vbCrLf & MsgLoader.GetMsg(1980)
                            Case 2
                                StriList = StriList & vbCrLf & MsgLoader.GetMsg(1981)
                            Case 3
                                StriList = StriList & vbCrLf & MsgLoader.GetMsg(1982)
                        End Select
                        If sp.NumBlocco > 0 Then
                            StriList = StriList & vbCrLf & MsgLoader.GetMsg(625) & " " & sp.NumBlocco.ToString.Trim
                        End If
                    Case 14
                        '*** Grafica in 3D
                        StriList = MsgLoader.GetMsg(619) & vbCrLf
                        StriList = StriList & MsgLoader.GetMsg(1989) & vbCrLf & vbCrLf
                        StriList = StriList & MsgLoader.GetMsg(605) & " " & l1.Nome & vbCrLf
                        ' For this kind Stri is printed as a value, and the position shown is
                        ' Vertex(2), not Vertex(1).
                        StriList = StriList & MsgLoader.GetMsg(1984) & " " & sp.Stri & vbCrLf
                        StriList = StriList & MsgLoader.GetMsg(1977) & " " & var_global.MyOutFormat(sp.Vertex(2).x, var_global.dec_coord, 0) & vbCrLf
                        StriList = StriList & MsgLoader.GetMsg(1978) & " " & var_global.MyOutFormat(sp.Vertex(2).y, var_global.dec_coord, 0) & vbCrLf
                        StriList = StriList & MsgLoader.GetMsg(1979) & " " & var_global.MyOutFormat(sp.Vertex(2).z, var_global.dec_coord, 0)
                        If sp.NumBlocco > 0 Then
                            StriList = StriList & vbCrLf & MsgLoader.GetMsg(625) & " " & sp.NumBlocco.ToString.Trim
                        End If
                    ' The length is computed as for the open polyline, but printed with label 630
                    ' and followed by Stri. No extra code message is read here.
                    Case 15
                        '*** Spezzata aperta bloccata
                        d1 = LunghezzaSpezzata(sp.Num, sp.Vertex)
                        StriList = MsgLoader.GetMsg(619) & vbCrLf
                        StriList = StriList & MsgLoader.GetMsg(1990) & vbCrLf & vbCrLf
                        StriList = StriList & MsgLoader.GetMsg(605) & " " & l1.Nome & vbCrLf
                        StriList = StriList & MsgLoader.GetMsg(630) & " " & var_global.MyOutFormat(d1, var_global.dec_mis, 0)
                        StriList = StriList & vbCrLf & MsgLoader.GetMsg(604) & " " & sp.Stri
                        If sp.NumBlocco > 0 Then
                            StriList = StriList & vbCrLf & MsgLoader.GetMsg(625) & " " & sp.NumBlocco.ToString.Trim
                        End If
                End Select
            Case 3
                '*** Contorno
                Dim c As CubeDoc.Contorno = xCCT.ContornoByIndex(Indice)
                ' d1 is the area and d2 the perimeter, computed from the contour's own NumV and
                ' vertex array. The perimeter is printed for every contour, the area only for a
                ' closed one.
                d1 = AreaPoligono(c.NumV, c.vertex, d2, 0, 0, BaricX, BaricY)
                ' Unlike the other branches, the contour labels are fixed Italian strings and do
                ' not go through MsgLoader.
                StriList = "- Contorno -"
                ' Kinds 8 and 9, and any code not listed, add no kind line, so the heading is
                ' followed directly by the layer block.
                Select Case c.Tipo
                    Case 1 : StriList = StriList & vbCrLf & "Contorno Pregeo"
                    Case 2 : StriList = StriList & vbCrLf & "Particella"
                    Case 3 : StriList = StriList & vbCrLf & "Fabbricato"
                    Case 4 : StriList = StriList & vbCrLf & "Area interna"
                    Case 5 : StriList = StriList & vbCrLf & "Strada"
                    Case 6 : StriList = StriList & vbCrLf & "Acqua"
                    Case 7 : StriList = StriList & vbCrLf & "Linea EDM"
                    Case 10 : StriList = StriList & vbCrLf & "Vincolo DTM"
                    Case 11 : StriList = StriList & vbCrLf & "Esclusione DTM"
                End Select
                '
                Dim l2 As CubeDoc.Types.Layer = xCLy.LayerByIndex(c.layer)
                StriList = StriList & vbCrLf & vbCrLf & "Layer : " & l2.Nome & vbCrLf & "Nome : " & c.Nome
                '
                StriList = StriList & vbCrLf & "Perimetro : " & var_global.MyOutFormat(d2, var_global.dec_mis, 0)
                ' ContornoChiuso is called with the same Indice, so whether the contour is open or
                ' closed is decided by that function and not by fields of c.
                If ContornoChiuso(Indice) Then
                    StriList = StriList & vbCrLf & "Area : " & var_global.MyOutFormat(d1, var_global.dec_mis, 0)
                Else
                    StriList = StriList & vbCrLf & "(Contorno aperto)"
                End If
                '
                If c.idLibretto > 0 Then
                    ' The survey book is looked up by scanning LibrettiMisure from index 1, so
                    ' entry 0 is never matched. The loop does not stop at the first match, so a
                    ' repeated id prints one line per entry.
                    For i = 1 To var_global.LibrettiMisure.GetUpperBound(0)
                        If var_global.LibrettiMisure(i).idLibretto = c.idLibretto Then
                            StriList = StriList & vbCrLf & "Libretto : " & var_global.LibrettiMisure(i).Titolo
                        End If
                    Next
                End If
                '
            Case 4
                '*** Immagine raster
                Dim xER As CubeDoc.Types.RasterImage = xCER.EntRasterByIndex(Indice)
                ' The raster's layer is resolved the same way as for the other kinds.
                Dim l2 As CubeDoc.Types.Layer = xCLy.LayerByIndex(xER.Layer)
                StriList = MsgLoader.GetMsg(1599) & vbCrLf ' Immagine
                ' The file name is the part after the last backslash. With no backslash,
                ' LastIndexOf returns -1, the start becomes 0 and the whole string is shown.
                ' Example: maps\tile.jpg shows tile.jpg.
                StriList = StriList & xER.FileRaster.Substring(xER.FileRaster.LastIndexOf("\") + 1) & vbCrLf
                StriList = StriList & vbCrLf & MsgLoader.GetMsg(605) & " " & l2.Nome & vbCrLf
                StriList = StriList & MsgLoader.GetMsg(1600) & " " & var_global.MyOutFormat(xER.Origine.x, var_global.dec_coord, 0) & vbCrLf
                StriList = StriList & MsgLoader.GetMsg(1601) & " " & var_global.MyOutFormat(xER.Origine.y, var_global.dec_coord, 0) & vbCrLf
                ' Scale factors use a fixed six-decimal pattern instead of the document's decimal
                ' settings.
                StriList = StriList & MsgLoader.GetMsg(1602) & " " & var_global.MyOutFormat(xER.FattScalaX, "0.000000", 0) & vbCrLf
                StriList = StriList & MsgLoader.GetMsg(1603) & " " & var_global.MyOutFormat(xER.FattScalaY, "0.000000", 0) & vbCrLf
                ' Width and Height are the bitmap's pixel counts, printed as plain integers
                ' without MyOutFormat.
                StriList = StriList & MsgLoader.GetMsg(1604) & " " & xER.Bmp.Width.ToString.Trim & vbCrLf
                StriList = StriList & MsgLoader.GetMsg(1605) & " " & xER.Bmp.Height.ToString.Trim & vbCrLf
                ' The ground extent is the pixel size times the scale factor: a 2000-pixel-wide
                ' bitmap with FattScalaX 0.25 gives 500.
                StriList = StriList & MsgLoader.GetMsg(1606) & " " & var_global.MyOutFormat(xER.Bmp.Width * xER.FattScalaX, var_global.dec_mis, 0) & vbCrLf
                StriList = StriList & MsgLoader.GetMsg(1607) & " " & var_global.MyOutFormat(xER.Bmp.Height * xER.FattScalaY, var_global.dec_mis, 0)
            Case Else
                ' Any Tipo other than 1 to 4 returns an empty string instead of the caller's
                ' earlier text.
                StriList = ""
        End Select
    End Sub

#End Region


End Class

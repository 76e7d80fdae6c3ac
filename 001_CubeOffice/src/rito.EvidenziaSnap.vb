' Draws a red marker on one characteristic point (snap point) of a selected drawing entity, the
' first one that the cursor coordinates pass the SiPuntoSel test for. The single method reads the
' entity's Tipo and Vertex array and builds that type's candidate points, such as endpoints,
' midpoints, centres, quadrant points, barycentres and offset anchors. It tests them in a fixed
' order and paints a 10x10 square into the caller's Graphics buffer at the first hit, then
' returns. Unselected entities, and types not listed in the Select Case, draw nothing. The caller
' owns BufferGr and gets it back undisposed; only the brush created here is disposed.
Imports CubeDoc
Imports System.Data.OleDb
Imports CubeDoc.Funzioni
Imports CubeDoc.Types
Imports CubeDoc.FunzioniSQLITE
Imports CubeDoc.Tematismo
Imports AppShared.LibWord
Imports AppShared
Imports System.Math
Imports ExifMetadata
Imports CaratteristichePuntiGPS
Imports LibrettoMisure
Imports System.Data.SQLite
Imports USBConnection
Imports ESRI.ArcGIS.Geometry
Imports TriVinc
Imports RefSystemDatum.Funzioni
Imports ArchPunti
Imports ImgStore
Imports CubeDoc.Tabelle
Imports MappeInternet
Imports System.ComponentModel.Composition
Imports LibMath
Imports ICSharpCode.SharpZipLib.Zip

Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm

    ''' <summary>
    ''' cdsx and cdsy are the cursor position, passed unchanged to SiPuntoSel with each candidate
    ''' point. BufferGr is the drawing surface the marker is painted on. At most one square is drawn
    ''' per call, because every branch leaves through Exit Sub as soon as a candidate matches.
    ''' </summary>
    Private Sub EvidenziaPuntoNotevoliEnt(ByVal EntCad As CubeDoc.Types.Disegno, ByVal cdsx As Single, ByVal cdsy As Single, _
                               ByVal BufferGr As System.Drawing.Graphics)

        ' Only selected entities get snap highlighting; for anything else the method does nothing
        ' and allocates nothing.
        If EntCad.Sel Then
            ' Scratch array with slots 0 to 7, but the cases only fill slots 1 to 5. Several cases
            ' reuse slot 1 alone for every candidate in turn.
            Dim Vertici(7) As co2d
            ' Opaque red brush, created once per call. Every exit path that paints disposes it
            ' before Exit Sub, and the final Dispose after the Select covers the no-match and
            ' unhandled-type paths.
            Dim Pennello As New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(255, 250, 0, 0))
            Dim az As Double
            Dim Va As Integer


            ' Tipo picks how candidates are derived from Vertex. Order inside each case matters:
            ' when two candidates both pass SiPuntoSel, the earlier one is highlighted.
            Select Case EntCad.Tipo

                ' EntCad.Vertex(0).x      =  Stile del Text
                ' EntCad.Vertex(0).y      = rotazione Text
                ' EntCad.Vertex(0).z      = orientamento Text

                Case 1
                    'text
                    Vertici(1).x = EntCad.Vertex(1).x
                    Vertici(1).y = EntCad.Vertex(1).y
                    Vertici(2).x = EntCad.Vertex(2).x
                    Vertici(2).y = EntCad.Vertex(2).y
                    ' The third text candidate is the midpoint of the two anchor points. For
                    ' example, (0,0) and (4,2) give (2,1).
                    Vertici(3).x = (Vertici(1).x + Vertici(2).x) / 2
                    Vertici(3).y = (Vertici(1).y + Vertici(2).y) / 2

                    For Va = 1 To 3
                        If SiPuntoSel(Vertici(Va).x, Vertici(Va).y, cdsx, cdsy) = True Then
                            ' The square is 10 pixels wide and starts 5 pixels left of and above
                            ' the screen position from RealToScreenX/Y, so it is centred on the
                            ' point whatever the zoom.
                            BufferGr.FillRectangle(Pennello, RealToScreenX(Vertici(Va).x) - 5, _
                                   RealToScreenY(Vertici(Va).y) - 5, 10, 10)
                            Pennello.Dispose()
                            Exit Sub
                        End If
                    Next

                Case 3
                    'circunferenza e arco
                    Vertici(1).x = EntCad.Vertex(1).x
                    Vertici(1).y = EntCad.Vertex(1).y
                    ' Vertex(1) is the centre and Vertex(2).x is used as the radius, giving the
                    ' centre plus the four quadrant points at east, west, north and south. With
                    ' centre (10,20) and radius 5, the candidates are (15,20), (5,20), (10,25) and
                    ' (10,15).
                    Vertici(2).x = EntCad.Vertex(1).x + EntCad.Vertex(2).x
                    Vertici(2).y = EntCad.Vertex(1).y
                    Vertici(3).x = EntCad.Vertex(1).x - EntCad.Vertex(2).x
                    Vertici(3).y = EntCad.Vertex(1).y
                    Vertici(4).x = EntCad.Vertex(1).x
                    Vertici(4).y = EntCad.Vertex(1).y + EntCad.Vertex(2).x
                    Vertici(5).x = EntCad.Vertex(1).x
                    Vertici(5).y = EntCad.Vertex(1).y - EntCad.Vertex(2).x

                    For Va = 1 To 5
                        If SiPuntoSel(Vertici(Va).x, Vertici(Va).y, cdsx, cdsy) = True Then
                            BufferGr.FillRectangle(Pennello, RealToScreenX(Vertici(Va).x) - 5, _
                               RealToScreenY(Vertici(Va).y) - 5, 10, 10)
                            Pennello.Dispose()
                            Exit Sub
                        End If
                    Next

                Case 4
                    'elisse
                    Vertici(1).x = EntCad.Vertex(1).x
                    Vertici(1).y = EntCad.Vertex(1).y
                    ' Points on the curve use x = cx + r·Sin(θ) and y = cy + r·Cos(θ), with r =
                    ' Vertex(2).x. The angle θ is Vertex(2).y + π/2 for the start, plus
                    ' Vertex(2).z for the end, plus half of Vertex(2).z for the middle. With
                    ' centre (0,0), r = 2, Vertex(2).y = 0 and Vertex(2).z = π, the candidates are
                    ' (2,0), (-2,0) and (0,-2).
                    Vertici(2).x = EntCad.Vertex(1).x + EntCad.Vertex(2).x * Sin((EntCad.Vertex(2).y) + Math.PI / 2)
                    Vertici(2).y = EntCad.Vertex(1).y + EntCad.Vertex(2).x * Cos((EntCad.Vertex(2).y) + Math.PI / 2)
                    Vertici(3).x = EntCad.Vertex(1).x + EntCad.Vertex(2).x * Sin((EntCad.Vertex(2).y) + (EntCad.Vertex(2).z) + Math.PI / 2)
                    Vertici(3).y = EntCad.Vertex(1).y + EntCad.Vertex(2).x * Cos((EntCad.Vertex(2).y) + (EntCad.Vertex(2).z) + Math.PI / 2)
                    Vertici(4).x = EntCad.Vertex(1).x + EntCad.Vertex(2).x * Sin((EntCad.Vertex(2).y) + (EntCad.Vertex(2).z / 2) + Math.PI / 2)
                    Vertici(4).y = EntCad.Vertex(1).y + EntCad.Vertex(2).x * Cos((EntCad.Vertex(2).y) + (EntCad.Vertex(2).z / 2) + Math.PI / 2)

                    For Va = 1 To 4
                        If SiPuntoSel(Vertici(Va).x, Vertici(Va).y, cdsx, cdsy) = True Then
                            BufferGr.FillRectangle(Pennello, RealToScreenX(Vertici(Va).x) - 5, _
                               RealToScreenY(Vertici(Va).y) - 5, 10, 10)
                            Pennello.Dispose()
                            Exit Sub
                        End If
                    Next


                Case 5
                    'block
                    Vertici(1).x = EntCad.Vertex(1).x
                    Vertici(1).y = EntCad.Vertex(1).y
                    ' A block offers only its insertion point, Vertex(1).
                    If SiPuntoSel(Vertici(1).x, Vertici(1).y, cdsx, cdsy) = True Then
                        BufferGr.FillRectangle(Pennello, RealToScreenX(Vertici(1).x) - 5, _
                           RealToScreenY(Vertici(1).y) - 5, 10, 10)
                        Pennello.Dispose()
                        Exit Sub
                    End If


                Case 6, 8
                    'Puntini,  polilinea  , polilinea chiusa
                    For Va = 1 To EntCad.Num
                        ' Each of the Num vertices, numbered from 1, is copied into slot 1 and
                        ' tested in turn. If none matches, slot 1 is left holding the last vertex
                        ' until BaricPoliline is called.
                        Vertici(1).x = EntCad.Vertex(Va).x
                        Vertici(1).y = EntCad.Vertex(Va).y

                        If SiPuntoSel(Vertici(1).x, Vertici(1).y, cdsx, cdsy) = True Then
                            BufferGr.FillRectangle(Pennello, RealToScreenX(Vertici(1).x) - 5, _
                               RealToScreenY(Vertici(1).y) - 5, 10, 10)
                            Pennello.Dispose()
                            Exit Sub
                        End If

                    Next
                    ' Vertici(1) is handed to BaricPoliline, and the following test checks
                    ' whatever point that call leaves in it. This extra candidate is tested only
                    ' after every vertex has failed.
                    BaricPoliline(EntCad, Vertici(1).x, Vertici(1).y, 0)

                    If SiPuntoSel(Vertici(1).x, Vertici(1).y, cdsx, cdsy) = True Then
                        BufferGr.FillRectangle(Pennello, RealToScreenX(Vertici(1).x) - 5, _
                           RealToScreenY(Vertici(1).y) - 5, 10, 10)
                        Pennello.Dispose()
                        Exit Sub
                    End If

                Case 9
                    'triangolo
                    For Va = 1 To 3
                        Vertici(1).x = EntCad.Vertex(Va).x
                        Vertici(1).y = EntCad.Vertex(Va).y
                        If SiPuntoSel(Vertici(1).x, Vertici(1).y, cdsx, cdsy) = True Then
                            BufferGr.FillRectangle(Pennello, RealToScreenX(Vertici(1).x) - 5, _
                               RealToScreenY(Vertici(1).y) - 5, 10, 10)
                            Pennello.Dispose()
                            Exit Sub
                        End If
                    Next
                    ' The triangle's fourth candidate is the centroid, the mean of its three
                    ' vertices. For example, (0,0), (3,0) and (0,3) give (1,1).
                    Vertici(1).x = (EntCad.Vertex(1).x + EntCad.Vertex(2).x + EntCad.Vertex(3).x) / 3
                    Vertici(1).y = (EntCad.Vertex(1).y + EntCad.Vertex(2).y + EntCad.Vertex(3).y) / 3
                    If SiPuntoSel(Vertici(1).x, Vertici(1).y, cdsx, cdsy) = True Then
                        BufferGr.FillRectangle(Pennello, RealToScreenX(Vertici(1).x) - 5, _
                           RealToScreenY(Vertici(1).y) - 5, 10, 10)
                        Pennello.Dispose()
                        Exit Sub
                    End If

                Case 10
                    'rettangolo
                    Vertici(1).x = EntCad.Vertex(1).x
                    Vertici(1).y = EntCad.Vertex(1).y
                    ' The rectangle's first candidate is its anchor, Vertex(1). The second is
                    ' offset from that anchor.
                    If SiPuntoSel(Vertici(1).x, Vertici(1).y, cdsx, cdsy) = True Then
                        BufferGr.FillRectangle(Pennello, RealToScreenX(Vertici(1).x) - 5, _
                           RealToScreenY(Vertici(1).y) - 5, 10, 10)
                        Pennello.Dispose()
                        Exit Sub
                    End If
                    ' This point lies half of Vertex(0).x away from Vertex(1), along angle
                    ' Vertex(2).y + π/2, using the same Sin-for-x and Cos-for-y form as the arc
                    ' case. With Vertex(0).x = 4 and Vertex(2).y = 0, it is 2 units to the right
                    ' of Vertex(1).
                    Vertici(1).x = EntCad.Vertex(1).x + EntCad.Vertex(0).x * 0.5 * Sin((EntCad.Vertex(2).y) + Math.PI / 2)
                    Vertici(1).y = EntCad.Vertex(1).y + EntCad.Vertex(0).x * 0.5 * Cos((EntCad.Vertex(2).y) + Math.PI / 2)

                    If SiPuntoSel(Vertici(1).x, Vertici(1).y, cdsx, cdsy) = True Then
                        BufferGr.FillRectangle(Pennello, RealToScreenX(Vertici(1).x) - 5, _
                           RealToScreenY(Vertici(1).y) - 5, 10, 10)
                        Pennello.Dispose()
                        Exit Sub
                    End If


                ' A closed curve uses the same candidates as the polyline cases: every vertex in
                ' order, then the point from BaricPoliline.
                Case 7
                    'curva chiusa
                    For Va = 1 To EntCad.Num
                        Vertici(1).x = EntCad.Vertex(Va).x
                        Vertici(1).y = EntCad.Vertex(Va).y

                        If SiPuntoSel(Vertici(1).x, Vertici(1).y, cdsx, cdsy) = True Then
                            BufferGr.FillRectangle(Pennello, RealToScreenX(Vertici(1).x) - 5, _
                               RealToScreenY(Vertici(1).y) - 5, 10, 10)
                            Pennello.Dispose()
                            Exit Sub
                        End If

                    Next
                    BaricPoliline(EntCad, Vertici(1).x, Vertici(1).y, 0)

                    If SiPuntoSel(Vertici(1).x, Vertici(1).y, cdsx, cdsy) = True Then
                        BufferGr.FillRectangle(Pennello, RealToScreenX(Vertici(1).x) - 5, _
                           RealToScreenY(Vertici(1).y) - 5, 10, 10)
                        Pennello.Dispose()
                        Exit Sub
                    End If

                Case 11
                    'boxtext                   
                    Vertici(1).x = EntCad.Vertex(1).x
                    Vertici(1).y = EntCad.Vertex(1).y
                    Vertici(2).x = EntCad.Vertex(2).x
                    Vertici(2).y = EntCad.Vertex(2).y
                    ' The boxtext candidates are the start point, the end point, their midpoint,
                    ' and the offset corner computed below.
                    Vertici(3).x = (Vertici(1).x + Vertici(2).x) / 2
                    Vertici(3).y = (Vertici(1).y + Vertici(2).y) / 2

                    ' az receives the azimuth of the direction from Vertex(1) to Vertex(2), and it
                    ' chooses which end the Vertex(0) offset is applied to.
                    fCAD.Azimut(EntCad.Vertex(2).x - EntCad.Vertex(1).x, EntCad.Vertex(2).y - EntCad.Vertex(1).y, az)

                    ' When az is in the closed range 0 to π, the corner is the end point plus the
                    ' Vertex(0) offset. Otherwise it is the start point minus that offset, so the
                    ' fourth candidate sits at opposite ends of the text for opposite directions.
                    If az >= 0 And az <= Math.PI Then
                        Vertici(4).x = Vertici(2).x + EntCad.Vertex(0).x
                        Vertici(4).y = Vertici(2).y + EntCad.Vertex(0).y
                    Else
                        Vertici(4).x = Vertici(1).x - EntCad.Vertex(0).x
                        Vertici(4).y = Vertici(1).y - EntCad.Vertex(0).y
                    End If
                    For Va = 1 To 4
                        If SiPuntoSel(Vertici(Va).x, Vertici(Va).y, cdsx, cdsy) = True Then
                            BufferGr.FillRectangle(Pennello, RealToScreenX(Vertici(Va).x) - 5, _
                                   RealToScreenY(Vertici(Va).y) - 5, 10, 10)
                            Pennello.Dispose()
                            Exit Sub
                        End If
                    Next


                Case 12
                    'omografia
                    'LineString1  = 1  2
                    'polilinea 2    = 3
                    'polilinea   = 4
                    'text        = 5                    
                    '7  parta da 0.x => 1.x = 7  2.x = 2  1.y = 3  2.y = 4   5.y seconda polilinea num= 3
                    Vertici(1).x = EntCad.Vertex(1).x
                    Vertici(1).y = EntCad.Vertex(1).y
                    Vertici(2).x = EntCad.Vertex(2).x
                    Vertici(2).y = EntCad.Vertex(2).y
                    ' This type's candidates are Vertex(1), Vertex(2), Vertex(7), Vertex(8) and
                    ' Vertex(9). The slots in between are not offered as snap points.
                    Vertici(3).x = EntCad.Vertex(7).x
                    Vertici(3).y = EntCad.Vertex(7).y
                    Vertici(4).x = EntCad.Vertex(8).x
                    Vertici(4).y = EntCad.Vertex(8).y
                    Vertici(5).x = EntCad.Vertex(9).x
                    Vertici(5).y = EntCad.Vertex(9).y
                    For Va = 1 To 5
                        If SiPuntoSel(Vertici(Va).x, Vertici(Va).y, cdsx, cdsy) = True Then
                            BufferGr.FillRectangle(Pennello, RealToScreenX(Vertici(Va).x) - 5, _
                                   RealToScreenY(Vertici(Va).y) - 5, 10, 10)
                            Pennello.Dispose()
                            Exit Sub
                        End If
                    Next


                Case 13
                    'accrocco

                    For Va = 1 To EntCad.Num
                        ' Every vertex is tested first, as for polylines, then the BaricPoliline
                        ' point, then an end anchor.
                        Vertici(1).x = EntCad.Vertex(Va).x
                        Vertici(1).y = EntCad.Vertex(Va).y

                        If SiPuntoSel(Vertici(1).x, Vertici(1).y, cdsx, cdsy) = True Then
                            BufferGr.FillRectangle(Pennello, RealToScreenX(Vertici(1).x) - 5, _
                               RealToScreenY(Vertici(1).y) - 5, 10, 10)
                            Pennello.Dispose()
                            Exit Sub
                        End If

                    Next
                    BaricPoliline(EntCad, Vertici(1).x, Vertici(1).y, 0)

                    If SiPuntoSel(Vertici(1).x, Vertici(1).y, cdsx, cdsy) = True Then
                        BufferGr.FillRectangle(Pennello, RealToScreenX(Vertici(1).x) - 5, _
                           RealToScreenY(Vertici(1).y) - 5, 10, 10)
                        Pennello.Dispose()
                        Exit Sub
                    End If

                    ' The azimuth is taken from the last segment, Vertex(Num-1) to Vertex(Num). It
                    ' chooses where the Vertex(0) offset goes, using the same 0 to π rule as
                    ' boxtext but with the last vertex and the first vertex.
                    fCAD.Azimut(EntCad.Vertex(EntCad.Num).x - EntCad.Vertex(EntCad.Num - 1).x, EntCad.Vertex(EntCad.Num).y - EntCad.Vertex(EntCad.Num - 1).y, az)

                    If az >= 0 And az <= Math.PI Then
                        ' The offset is added to the last vertex in the 0 to π range, and
                        ' subtracted from the first vertex otherwise.
                        Vertici(1).x = EntCad.Vertex(EntCad.Num).x + EntCad.Vertex(0).x
                        Vertici(1).y = EntCad.Vertex(EntCad.Num).y + EntCad.Vertex(0).y
                    Else
                        Vertici(1).x = EntCad.Vertex(1).x - EntCad.Vertex(0).x
                        Vertici(1).y = EntCad.Vertex(1).y - EntCad.Vertex(0).y
                    End If

                    If SiPuntoSel(Vertici(1).x, Vertici(1).y, cdsx, cdsy) = True Then
                        BufferGr.FillRectangle(Pennello, RealToScreenX(Vertici(1).x) - 5, _
                           RealToScreenY(Vertici(1).y) - 5, 10, 10)
                        Pennello.Dispose()
                        Exit Sub
                    End If

                Case 14
                    'poligono
                    'EntCad.Vertex(0).x = Riempimento
                    'EntCad.Vertex(0).y sfumatura

                    Vertici(1).x = EntCad.Vertex(2).x
                    ' Only Vertex(2) and Vertex(7) are offered for a polygon, in that order.
                    ' Vertex(0) is not a candidate because it carries the fill values.
                    Vertici(1).y = EntCad.Vertex(2).y
                    Vertici(2).x = EntCad.Vertex(7).x
                    Vertici(2).y = EntCad.Vertex(7).y
                    For Va = 1 To 2
                        If SiPuntoSel(Vertici(Va).x, Vertici(Va).y, cdsx, cdsy) = True Then
                            BufferGr.FillRectangle(Pennello, RealToScreenX(Vertici(Va).x) - 5, _
                                   RealToScreenY(Vertici(Va).y) - 5, 10, 10)
                            Pennello.Dispose()
                            Exit Sub
                        End If
                    Next


                Case 15
                    'nuvola---------------------------------------------------                    

                    'lmax1 = Maxphoto1  = 1
                    'lmin1 = Minphoto1  = 2
                    'L2 = Maxphoto2     = 7
                    'L3 = Minphoto2     = 3

                    For Va = 1 To EntCad.Num
                        ' The cloud's candidates come in three stages: each vertex, then the
                        ' BaricPoliline point, then the first vertex shifted by the Vertex(0)
                        ' offset.
                        Vertici(1).x = EntCad.Vertex(Va).x
                        Vertici(1).y = EntCad.Vertex(Va).y

                        If SiPuntoSel(Vertici(1).x, Vertici(1).y, cdsx, cdsy) = True Then
                            BufferGr.FillRectangle(Pennello, RealToScreenX(Vertici(1).x) - 5, _
                               RealToScreenY(Vertici(1).y) - 5, 10, 10)
                            Pennello.Dispose()
                            Exit Sub
                        End If

                    Next
                    BaricPoliline(EntCad, Vertici(1).x, Vertici(1).y, 0)

                    If SiPuntoSel(Vertici(1).x, Vertici(1).y, cdsx, cdsy) = True Then
                        BufferGr.FillRectangle(Pennello, RealToScreenX(Vertici(1).x) - 5, _
                           RealToScreenY(Vertici(1).y) - 5, 10, 10)
                        Pennello.Dispose()
                        Exit Sub
                    End If

                    ' The final candidate is Vertex(1) moved by the Vertex(0) offset, with no
                    ' direction test. For example, (10,10) with offset (2,-1) gives (12,9).
                    Vertici(1).x = EntCad.Vertex(1).x + EntCad.Vertex(0).x
                    Vertici(1).y = EntCad.Vertex(1).y + EntCad.Vertex(0).y

                    If SiPuntoSel(Vertici(1).x, Vertici(1).y, cdsx, cdsy) = True Then
                        BufferGr.FillRectangle(Pennello, RealToScreenX(Vertici(1).x) - 5, _
                           RealToScreenY(Vertici(1).y) - 5, 10, 10)
                        Pennello.Dispose()
                        Exit Sub
                    End If

            End Select
            ' This is reached when no candidate matched or Tipo is not one of the handled values,
            ' so no square was drawn and the brush still needs releasing.
            Pennello.Dispose()
        End If

    End Sub


End Class

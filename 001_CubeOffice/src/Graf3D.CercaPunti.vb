' Draws a reference grid in the 3D view and finds which grip point of a selected object lies under
' the cursor. Model positions are made relative to OrigVista3D, projected with From3Dto2DX and
' From3Dto2DY, and tested against the cursor coordinates cdsx and cdsy by SiPuntoSel3D. The
' tolerance comes from the dim_sa user setting. The two search routines report the first hit
' through ByRef arguments: a grip code in TipoGrips, the object's index in Snap_i, and a 3D point
' handed to MemPunto3D with the P1Click coordinates. They then return at once, and when nothing is
' hit they leave those arguments as the caller passed them. EvidenziaPuntiNotevoliTopo3D repeats
' the same hit test for one topographic point and marks it on a Graphics buffer.
Imports System
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports CubeDoc
Imports CubeDoc.Types
Imports CubeDoc.Utils
Imports System.Math
Imports System.Windows.Forms
Imports Microsoft.VisualBasic
Imports Microsoft.Win32


Partial Public Class Graf3D

    ''' <summary>
    ''' Draws a grid on the plane Z = MinZ_V3D: one family of lines at fixed X running from MinY to
    ''' MaxY, and one at fixed Y running from MinX to MaxX. A line is drawn only when OutOfScreen3D
    ''' does not reject it. The bounds go to the projection exactly as given, without the
    ''' OrigVista3D offset that the snap searches below subtract.
    ''' </summary>
    Public Sub DisegnaGriglia(ByVal MinX_V3D As Double, ByVal MaxX_V3D As Double, ByVal MinY_V3D As Double, ByVal MaxY_V3D As Double, ByVal MinZ_V3D As Double, ByVal MaxZ_V3D As Double, _
   ByVal BufferGraphic As Graphics, ByVal Clr As Short)
        Dim X1, Y1 As Single
        Dim X2, Y2 As Single
        Dim I As Double

        ' The pen starts gray, so any Clr other than 0 or 1 still draws a gray grid.
        Dim MyPen = New Pen(Color.Gray)

        Select Case Clr
            Case 0
                MyPen.Color = Color.Gray
            Case 1
                ' Clr = 1 gives an opaque, near-black gray with all three channels at 48.
                MyPen.Color = Color.FromArgb(255, 48, 48, 48)
        End Select

        ' Dividing the range by 10.01 instead of 10 yields eleven values, the last just below the
        ' maximum, so rounding in the Double counter cannot push the eleventh line past MaxX_V3D
        ' and drop it. Example: MinX 0 and MaxX 100 give a step of about 9.99 and lines at 0, 9.99
        ' … 99.9, and the next value (about 109.9) ends the loop.
        For I = MinX_V3D To MaxX_V3D Step (MaxX_V3D - MinX_V3D) / 10.01
            ' Both ends of the line at this X are projected to the view plane and then converted
            ' to screen coordinates, all at height MinZ_V3D.
            X1 = RealToScreenX3D(From3Dto2DX(I, MinY_V3D, MinZ_V3D))
            Y1 = RealToScreenY3D(From3Dto2DY(I, MinY_V3D, MinZ_V3D))
            X2 = RealToScreenX3D(From3Dto2DX(I, MaxY_V3D, MinZ_V3D))
            Y2 = RealToScreenY3D(From3Dto2DY(I, MaxY_V3D, MinZ_V3D))
            'verifica se il segmento di estremi P1 e P2 interseca la finestra di disegno su schermo
            If Not OutOfScreen3D(X1, Y1, X2, Y2) Then
                BufferGraphic.DrawLine(MyPen, X1, Y1, X2, Y2)
            End If
        Next

        ' The second family uses the same eleven-step spacing along Y, so the two loops together
        ' give an 11 by 11 mesh of lines.
        For I = MinY_V3D To MaxY_V3D Step (MaxY_V3D - MinY_V3D) / 10.01
            X1 = RealToScreenX3D(From3Dto2DX(MinX_V3D, I, MinZ_V3D))
            Y1 = RealToScreenY3D(From3Dto2DY(MinX_V3D, I, MinZ_V3D))
            X2 = RealToScreenX3D(From3Dto2DX(MaxX_V3D, I, MinZ_V3D))
            Y2 = RealToScreenY3D(From3Dto2DY(MaxX_V3D, I, MinZ_V3D))
            'verifica se il segmento di estremi P1 e P2 interseca la finestra di disegno su schermo
            If Not OutOfScreen3D(X1, Y1, X2, Y2) Then
                BufferGraphic.DrawLine(MyPen, X1, Y1, X2, Y2)
            End If
        Next
        ' The pen is created on every call, so it is released here once both loops have drawn.
        MyPen.Dispose()
    End Sub

    ''' <summary>
    ''' Scans topographic points from 1 to GetCount and stops at the first one that is selected, has
    ''' a non-empty name and lies within tolerance of the cursor, so a lower index wins when points
    ''' overlap on screen. On a hit it sets TipoGrips to 101, hands the point's Pos to MemPunto3D
    ''' and stores the 1-based index in Snap_i. With no hit, every ByRef argument keeps its incoming
    ''' value, so the caller must preset them.
    ''' </summary>
    Public Sub CercaPuntiNotevoliPuntiTopo(ByRef Snap_i As Integer, ByRef P1ClickX As Double, ByRef P1ClickY As Double, ByRef P1ClickZ As Double, ByRef TipoGrips As Short, ByVal cdsx As Single, ByVal cdsy As Single, ByVal PtModoRil As Boolean)
        Dim MyDoc = var_global.getActiveDocument()
        Dim myLayers = MyDoc.GetLayers
        Dim PuntiTopo = MyDoc.GetPuntiTopo
        Dim Pto_i As Integer
        Dim PuntoTopo As CubeDoc.CubePuntoTopo
        ' The tolerance passed to SiPuntoSel3D is the dim_sa setting converted to Short, read the
        ' same way by the other two lookup routines here.
        Dim D_sa = CShort(My.Settings.dim_sa)

        With PuntiTopo
            'ciclo su tutti i punti in disegno
            For Pto_i = 1 To .GetCount
                PuntoTopo = PuntiTopo.PointByIndex(Pto_i)
                ' Unselected points and points with an empty name are skipped, so only named
                ' points in the current selection offer a grip.
                If PuntoTopo.Sel And PuntoTopo.Nome <> "" Then
                    ' The position is taken relative to OrigVista3D before projection, the same
                    ' convention used for entity vertices in CercaPuntiNotevoliEnt.
                    If SiPuntoSel3D(From3Dto2DX(PuntoTopo.Pos.x - OrigVista3D.x, PuntoTopo.Pos.y - OrigVista3D.y, PuntoTopo.Pos.z - OrigVista3D.z), From3Dto2DY(PuntoTopo.Pos.x - OrigVista3D.x, PuntoTopo.Pos.y - OrigVista3D.y, PuntoTopo.Pos.z - OrigVista3D.z), cdsx, cdsy, D_sa) Then
                        TipoGrips = 101
                        MemPunto3D(P1ClickX, P1ClickY, P1ClickZ, PuntoTopo.Pos)
                        Snap_i = Pto_i
                        ' Leaving here means later points are never examined, even if they are
                        ' also under the cursor.
                        Exit Sub
                    End If
                End If
            Next Pto_i
        End With
    End Sub

    ''' <summary>
    ''' Finds the first grip under the cursor among selected plan entities, scanned in index order.
    ''' Within an entity the candidates are tried in a fixed order, and the first one SiPuntoSel3D
    ''' accepts decides TipoGrips, Snap_i, Snap_Sub_i and the point handed to MemPunto3D. Snap_Sub_i
    ''' holds the 1-based vertex index for vertex grips of multi-vertex types and 0 for every other
    ''' grip, so 0 never clashes with a vertex. CtrlPress picks the second code of a pair for
    ''' single-point, midpoint and most barycentre grips. Types not listed in the Select Case offer
    ''' no grips.
    ''' </summary>
    Public Sub CercaPuntiNotevoliEnt(ByRef Snap_i As Integer, ByRef Snap_Sub_i As Integer, ByRef TipoGrips As Short, ByRef P1ClickX As Double, ByRef P1ClickY As Double, ByRef P1ClickZ As Double, ByRef P2ClickX As Double, ByRef P2ClickY As Double, ByRef P2ClickZ As Double, ByVal cdsx As Single, ByVal cdsy As Single, _
    ByVal CtrlPress As Boolean)
        Dim EntDisPianta = var_global.getActiveDocument.GetEntDisPianta
        ' Scratch array: only indices 1 to 4 are used. Indices 1 to 3 hold projected 2D positions
        ' with z forced to 0, and index 4 holds a 3D midpoint.
        Dim Vertici(7) As Types.co3d
        Dim Ent_i, Vertex_i As Integer
        Dim D_sa = CShort(My.Settings.dim_sa)
        ' The barycentre buffer is shared across entities and overwritten before each use.
        Dim Bar3D As Types.co3d
        With EntDisPianta
            'ciclo su tutte le entità disegnate
            For Ent_i = 1 To .GetCount
                ' Entities are fetched 1-based, and only those with Sel set are examined.
                Dim Entita As Types.Disegno = EntDisPianta.EntDisPiantaByIndex(Ent_i)
                With Entita
                    If .Sel Then
                        Select Case .Tipo
                            Case 1
                                'segmento
                                Vertici(1).x = From3Dto2DX((.Vertex(1).x - OrigVista3D.x), (.Vertex(1).y - OrigVista3D.y), (.Vertex(1).z - OrigVista3D.z))
                                Vertici(1).y = From3Dto2DY((.Vertex(1).x - OrigVista3D.x), (.Vertex(1).y - OrigVista3D.y), (.Vertex(1).z - OrigVista3D.z))
                                Vertici(1).z = 0
                                Vertici(2).x = From3Dto2DX((.Vertex(2).x - OrigVista3D.x), (.Vertex(2).y - OrigVista3D.y), (.Vertex(2).z - OrigVista3D.z))
                                Vertici(2).y = From3Dto2DY((.Vertex(2).x - OrigVista3D.x), (.Vertex(2).y - OrigVista3D.y), (.Vertex(2).z - OrigVista3D.z))
                                Vertici(2).z = 0
                                Vertici(3).x = (Vertici(1).x + Vertici(2).x) / 2
                                Vertici(3).y = (Vertici(1).y + Vertici(2).y) / 2
                                Vertici(3).z = (Vertici(1).z + Vertici(2).z) / 2

                                ' Endpoints are tested before the midpoint, so on a segment short
                                ' enough that its grips overlap on screen, the first endpoint
                                ' wins.
                                If SiPuntoSel3D(Vertici(1).x, Vertici(1).y, cdsx, cdsy, D_sa) Then
                                    'primo estremo
                                    TipoGrips = 1
                                    ' The point stored is the opposite endpoint, Vertex(2), not
                                    ' the one under the cursor; the grabbed end is identified only
                                    ' by TipoGrips 1.
                                    MemPunto3D(P1ClickX, P1ClickY, P1ClickZ, .Vertex(2))
                                    Snap_i = Ent_i
                                    Snap_Sub_i = 0
                                    Exit Sub
                                End If
                                If SiPuntoSel3D(Vertici(2).x, Vertici(2).y, cdsx, cdsy, D_sa) Then
                                    'secondo estremo
                                    TipoGrips = 2
                                    ' Mirror case: a hit on the second end stores Vertex(1).
                                    MemPunto3D(P1ClickX, P1ClickY, P1ClickZ, .Vertex(1))
                                    Snap_i = Ent_i
                                    Snap_Sub_i = 0
                                    Exit Sub
                                End If
                                If SiPuntoSel3D(Vertici(3).x, Vertici(3).y, cdsx, cdsy, D_sa) Then
                                    'centro del segmento
                                    If Not CtrlPress Then
                                        TipoGrips = 3
                                    Else
                                        TipoGrips = 4
                                    End If
                                    ' The stored midpoint is recomputed from the 3D vertices
                                    ' rather than taken from the projected midpoint, so MemPunto3D
                                    ' receives model coordinates. Example: vertices (0,0,0) and
                                    ' (4,2,6) give (2,1,3).
                                    Vertici(4).x = (.Vertex(1).x + .Vertex(2).x) / 2
                                    Vertici(4).y = (.Vertex(1).y + .Vertex(2).y) / 2
                                    Vertici(4).z = (.Vertex(1).z + .Vertex(2).z) / 2
                                    MemPunto3D(P1ClickX, P1ClickY, P1ClickZ, Vertici(4))
                                    Snap_i = Ent_i
                                    Snap_Sub_i = 0
                                    Exit Sub
                                End If
                            ' Types 3, 4 and 5 each have a single grip at Vertex(1) and differ
                            ' only in the pair of codes returned: 5/6, 8/9 and 21/22.
                            Case 3
                                Vertici(1).x = From3Dto2DX((.Vertex(1).x - OrigVista3D.x), (.Vertex(1).y - OrigVista3D.y), (.Vertex(1).z - OrigVista3D.z))
                                Vertici(1).y = From3Dto2DY((.Vertex(1).x - OrigVista3D.x), (.Vertex(1).y - OrigVista3D.y), (.Vertex(1).z - OrigVista3D.z))
                                Vertici(1).z = 0
                                If SiPuntoSel3D(Vertici(1).x, Vertici(1).y, cdsx, cdsy, D_sa) Then
                                    'disegno un punto
                                    If Not CtrlPress Then
                                        'se non è premuto il CTRL
                                        TipoGrips = 5
                                    Else
                                        TipoGrips = 6
                                    End If
                                    MemPunto3D(P1ClickX, P1ClickY, P1ClickZ, .Vertex(1))
                                    Snap_i = Ent_i
                                    Snap_Sub_i = 0
                                    Exit Sub
                                End If
                            Case 4
                                Vertici(1).x = From3Dto2DX((.Vertex(1).x - OrigVista3D.x), (.Vertex(1).y - OrigVista3D.y), (.Vertex(1).z - OrigVista3D.z))
                                Vertici(1).y = From3Dto2DY((.Vertex(1).x - OrigVista3D.x), (.Vertex(1).y - OrigVista3D.y), (.Vertex(1).z - OrigVista3D.z))
                                Vertici(1).z = 0
                                If SiPuntoSel3D(Vertici(1).x, Vertici(1).y, cdsx, cdsy, D_sa) Then
                                    'disegno mira
                                    If Not CtrlPress Then
                                        'se non è premuto il CTRL
                                        TipoGrips = 8
                                    Else
                                        TipoGrips = 9
                                    End If
                                    MemPunto3D(P1ClickX, P1ClickY, P1ClickZ, .Vertex(1))
                                    Snap_i = Ent_i
                                    Snap_Sub_i = 0
                                    Exit Sub
                                End If
                            Case 5
                                Vertici(1).x = From3Dto2DX((.Vertex(1).x - OrigVista3D.x), (.Vertex(1).y - OrigVista3D.y), (.Vertex(1).z - OrigVista3D.z))
                                Vertici(1).y = From3Dto2DY((.Vertex(1).x - OrigVista3D.x), (.Vertex(1).y - OrigVista3D.y), (.Vertex(1).z - OrigVista3D.z))
                                Vertici(1).z = 0
                                If SiPuntoSel3D(Vertici(1).x, Vertici(1).y, cdsx, cdsy, D_sa) Then
                                    If Not CtrlPress Then
                                        'se non è premuto il CTRL
                                        TipoGrips = 21
                                    Else
                                        TipoGrips = 22
                                    End If
                                    MemPunto3D(P1ClickX, P1ClickY, P1ClickZ, .Vertex(1))
                                    Snap_i = Ent_i
                                    Snap_Sub_i = 0
                                    Exit Sub
                                End If
                            Case 6
                                ' Type 6 tests each vertex from 1 to Num first and returns code 32
                                ' with Snap_Sub_i set to that vertex's index.
                                For Vertex_i = 1 To .Num
                                    Vertici(1).x = From3Dto2DX((.Vertex(Vertex_i).x - OrigVista3D.x), (.Vertex(Vertex_i).y - OrigVista3D.y), (.Vertex(Vertex_i).z - OrigVista3D.z))
                                    Vertici(1).y = From3Dto2DY((.Vertex(Vertex_i).x - OrigVista3D.x), (.Vertex(Vertex_i).y - OrigVista3D.y), (.Vertex(Vertex_i).z - OrigVista3D.z))
                                    Vertici(1).z = 0
                                    If SiPuntoSel3D(Vertici(1).x, Vertici(1).y, cdsx, cdsy, D_sa) Then
                                        TipoGrips = 32
                                        MemPunto3D(P1ClickX, P1ClickY, P1ClickZ, .Vertex(Vertex_i))
                                        Snap_i = Ent_i
                                        Snap_Sub_i = Vertex_i
                                        Exit Sub
                                    End If
                                Next Vertex_i
                                ' The barycentre is computed from the whole entity by
                                ' BaricPoliline3D and offered only when no vertex was hit. Its
                                ' projection is tested like any vertex, and for this type the code
                                ' is 33 whatever CtrlPress is.
                                BaricPoliline3D(Entita, Bar3D.x, Bar3D.y, Bar3D.z)
                                Vertici(1).x = From3Dto2DX((Bar3D.x - OrigVista3D.x), (Bar3D.y - OrigVista3D.y), (Bar3D.z - OrigVista3D.z))
                                Vertici(1).y = From3Dto2DY((Bar3D.x - OrigVista3D.x), (Bar3D.y - OrigVista3D.y), (Bar3D.z - OrigVista3D.z))
                                Vertici(1).z = 0
                                If SiPuntoSel3D(Vertici(1).x, Vertici(1).y, cdsx, cdsy, D_sa) Then
                                    TipoGrips = 33
                                    MemPunto3D(P1ClickX, P1ClickY, P1ClickZ, Bar3D)
                                    Snap_i = Ent_i
                                    Snap_Sub_i = 0
                                    Exit Sub
                                End If
                            Case 8
                                ' Type 8 uses the same vertex-then-barycentre scheme as type 6,
                                ' with vertex code 13 and barycentre codes 14/15.
                                For Vertex_i = 1 To .Num
                                    Vertici(1).x = From3Dto2DX((.Vertex(Vertex_i).x - OrigVista3D.x), (.Vertex(Vertex_i).y - OrigVista3D.y), (.Vertex(Vertex_i).z - OrigVista3D.z))
                                    Vertici(1).y = From3Dto2DY((.Vertex(Vertex_i).x - OrigVista3D.x), (.Vertex(Vertex_i).y - OrigVista3D.y), (.Vertex(Vertex_i).z - OrigVista3D.z))
                                    Vertici(1).z = 0
                                    If SiPuntoSel3D(Vertici(1).x, Vertici(1).y, cdsx, cdsy, D_sa) Then
                                        TipoGrips = 13
                                        MemPunto3D(P1ClickX, P1ClickY, P1ClickZ, .Vertex(Vertex_i))
                                        Snap_i = Ent_i
                                        Snap_Sub_i = Vertex_i
                                        Exit Sub
                                    End If
                                Next Vertex_i
                                BaricPoliline3D(Entita, Bar3D.x, Bar3D.y, Bar3D.z)
                                Vertici(1).x = From3Dto2DX((Bar3D.x - OrigVista3D.x), (Bar3D.y - OrigVista3D.y), (Bar3D.z - OrigVista3D.z))
                                Vertici(1).y = From3Dto2DY((Bar3D.x - OrigVista3D.x), (Bar3D.y - OrigVista3D.y), (Bar3D.z - OrigVista3D.z))
                                Vertici(1).z = 0
                                If SiPuntoSel3D(Vertici(1).x, Vertici(1).y, cdsx, cdsy, D_sa) Then
                                    If Not CtrlPress Then
                                        TipoGrips = 14
                                    Else
                                        TipoGrips = 15
                                    End If
                                    MemPunto3D(P1ClickX, P1ClickY, P1ClickZ, Bar3D)
                                    Snap_i = Ent_i
                                    Snap_Sub_i = 0
                                    Exit Sub
                                End If
                            Case 9
                                ' Type 9 is handled as exactly three vertices: the loop is fixed
                                ' at 3 and ignores Num.
                                For Vertex_i = 1 To 3
                                    Vertici(1).x = From3Dto2DX((.Vertex(Vertex_i).x - OrigVista3D.x), (.Vertex(Vertex_i).y - OrigVista3D.y), (.Vertex(Vertex_i).z - OrigVista3D.z))
                                    Vertici(1).y = From3Dto2DY((.Vertex(Vertex_i).x - OrigVista3D.x), (.Vertex(Vertex_i).y - OrigVista3D.y), (.Vertex(Vertex_i).z - OrigVista3D.z))
                                    Vertici(1).z = 0
                                    If SiPuntoSel3D(Vertici(1).x, Vertici(1).y, cdsx, cdsy, D_sa) Then
                                        TipoGrips = 28
                                        MemPunto3D(P1ClickX, P1ClickY, P1ClickZ, .Vertex(Vertex_i))
                                        Snap_i = Ent_i
                                        Snap_Sub_i = Vertex_i
                                        Exit Sub
                                    End If
                                Next Vertex_i
                                ' The triangle's barycentre is the plain average of its three
                                ' vertices, computed inline instead of through BaricPoliline3D.
                                ' Example: (0,0,0), (3,0,0) and (0,3,0) give (1,1,0).
                                Bar3D.x = (.Vertex(1).x + .Vertex(2).x + .Vertex(3).x) / 3
                                Bar3D.y = (.Vertex(1).y + .Vertex(2).y + .Vertex(3).y) / 3
                                Bar3D.z = (.Vertex(1).z + .Vertex(2).z + .Vertex(3).z) / 3
                                Vertici(1).x = From3Dto2DX((Bar3D.x - OrigVista3D.x), (Bar3D.y - OrigVista3D.y), (Bar3D.z - OrigVista3D.z))
                                Vertici(1).y = From3Dto2DY((Bar3D.x - OrigVista3D.x), (Bar3D.y - OrigVista3D.y), (Bar3D.z - OrigVista3D.z))
                                Vertici(1).z = 0
                                If SiPuntoSel3D(Vertici(1).x, Vertici(1).y, cdsx, cdsy, D_sa) Then
                                    If Not CtrlPress Then
                                        TipoGrips = 29
                                    Else
                                        TipoGrips = 30
                                    End If
                                    MemPunto3D(P1ClickX, P1ClickY, P1ClickZ, Bar3D)
                                    Snap_i = Ent_i
                                    Snap_Sub_i = 0
                                    Exit Sub
                                End If
                            Case 7
                                ' Type 7 follows the same scheme, with vertex code 18 and
                                ' barycentre codes 19/20.
                                For Vertex_i = 1 To .Num
                                    Vertici(1).x = From3Dto2DX((.Vertex(Vertex_i).x - OrigVista3D.x), (.Vertex(Vertex_i).y - OrigVista3D.y), (.Vertex(Vertex_i).z - OrigVista3D.z))
                                    Vertici(1).y = From3Dto2DY((.Vertex(Vertex_i).x - OrigVista3D.x), (.Vertex(Vertex_i).y - OrigVista3D.y), (.Vertex(Vertex_i).z - OrigVista3D.z))
                                    Vertici(1).z = 0
                                    If SiPuntoSel3D(Vertici(1).x, Vertici(1).y, cdsx, cdsy, D_sa) Then
                                        TipoGrips = 18
                                        MemPunto3D(P1ClickX, P1ClickY, P1ClickZ, .Vertex(Vertex_i))
                                        Snap_i = Ent_i
                                        Snap_Sub_i = Vertex_i
                                        Exit Sub
                                    End If
                                Next Vertex_i
                                BaricPoliline3D(Entita, Bar3D.x, Bar3D.y, Bar3D.z)
                                Vertici(1).x = From3Dto2DX((Bar3D.x - OrigVista3D.x), (Bar3D.y - OrigVista3D.y), (Bar3D.z - OrigVista3D.z))
                                Vertici(1).y = From3Dto2DY((Bar3D.x - OrigVista3D.x), (Bar3D.y - OrigVista3D.y), (Bar3D.z - OrigVista3D.z))
                                Vertici(1).z = 0
                                If SiPuntoSel3D(Vertici(1).x, Vertici(1).y, cdsx, cdsy, D_sa) Then
                                    If Not CtrlPress Then
                                        TipoGrips = 19
                                    Else
                                        TipoGrips = 20
                                    End If
                                    MemPunto3D(P1ClickX, P1ClickY, P1ClickZ, Bar3D)
                                    Snap_i = Ent_i
                                    Snap_Sub_i = 0
                                    Exit Sub
                                End If
                            Case 11
                                ' Type 11 is tested like a segment with two defining vertices and
                                ' their projected midpoint, in that order.
                                Vertici(1).x = From3Dto2DX((.Vertex(1).x - OrigVista3D.x), (.Vertex(1).y - OrigVista3D.y), (.Vertex(1).z - OrigVista3D.z))
                                Vertici(1).y = From3Dto2DY((.Vertex(1).x - OrigVista3D.x), (.Vertex(1).y - OrigVista3D.y), (.Vertex(1).z - OrigVista3D.z))
                                Vertici(1).z = 0
                                Vertici(2).x = From3Dto2DX((.Vertex(2).x - OrigVista3D.x), (.Vertex(2).y - OrigVista3D.y), (.Vertex(2).z - OrigVista3D.z))
                                Vertici(2).y = From3Dto2DY((.Vertex(2).x - OrigVista3D.x), (.Vertex(2).y - OrigVista3D.y), (.Vertex(2).z - OrigVista3D.z))
                                Vertici(2).z = 0
                                Vertici(3).x = (Vertici(1).x + Vertici(2).x) / 2
                                Vertici(3).y = (Vertici(1).y + Vertici(2).y) / 2
                                Vertici(3).z = (Vertici(1).z + Vertici(2).z) / 2

                                If SiPuntoSel3D(Vertici(1).x, Vertici(1).y, cdsx, cdsy, D_sa) Then
                                    'centro
                                    TipoGrips = 34
                                    ' As with segments, the stored point is the vertex that was
                                    ' not hit: Vertex(2) for code 34 and Vertex(1) for code 35.
                                    MemPunto3D(P1ClickX, P1ClickY, P1ClickZ, .Vertex(2))
                                    Snap_i = Ent_i
                                    Snap_Sub_i = 0
                                    Exit Sub
                                End If
                                If SiPuntoSel3D(Vertici(2).x, Vertici(2).y, cdsx, cdsy, D_sa) Then
                                    'angoli
                                    TipoGrips = 35
                                    MemPunto3D(P1ClickX, P1ClickY, P1ClickZ, .Vertex(1))
                                    Snap_i = Ent_i
                                    Snap_Sub_i = 0
                                    Exit Sub
                                End If
                                If SiPuntoSel3D(Vertici(3).x, Vertici(3).y, cdsx, cdsy, D_sa) Then
                                    If Not CtrlPress Then
                                        TipoGrips = 36
                                    Else
                                        TipoGrips = 37
                                    End If
                                    ' A midpoint hit stores the 3D midpoint of the two vertices,
                                    ' code 36 or 37 depending on CtrlPress.
                                    Vertici(4).x = (.Vertex(1).x + .Vertex(2).x) / 2
                                    Vertici(4).y = (.Vertex(1).y + .Vertex(2).y) / 2
                                    Vertici(4).z = (.Vertex(1).z + .Vertex(2).z) / 2
                                    MemPunto3D(P1ClickX, P1ClickY, P1ClickZ, Vertici(4))
                                    Snap_i = Ent_i
                                    Snap_Sub_i = 0
                                    Exit Sub
                                End If
                            Case 13
                                ' Type 13 reuses the vertex-then-barycentre search, with vertex
                                ' code 39 and barycentre codes 40/41.
                                For Vertex_i = 1 To .Num
                                    Vertici(1).x = From3Dto2DX((.Vertex(Vertex_i).x - OrigVista3D.x), (.Vertex(Vertex_i).y - OrigVista3D.y), (.Vertex(Vertex_i).z - OrigVista3D.z))
                                    Vertici(1).y = From3Dto2DY((.Vertex(Vertex_i).x - OrigVista3D.x), (.Vertex(Vertex_i).y - OrigVista3D.y), (.Vertex(Vertex_i).z - OrigVista3D.z))
                                    Vertici(1).z = 0
                                    If SiPuntoSel3D(Vertici(1).x, Vertici(1).y, cdsx, cdsy, D_sa) Then
                                        TipoGrips = 39
                                        MemPunto3D(P1ClickX, P1ClickY, P1ClickZ, .Vertex(Vertex_i))
                                        Snap_i = Ent_i
                                        Snap_Sub_i = Vertex_i
                                        Exit Sub
                                    End If
                                Next Vertex_i
                                BaricPoliline3D(Entita, Bar3D.x, Bar3D.y, Bar3D.z)
                                Vertici(1).x = From3Dto2DX((Bar3D.x - OrigVista3D.x), (Bar3D.y - OrigVista3D.y), (Bar3D.z - OrigVista3D.z))
                                Vertici(1).y = From3Dto2DY((Bar3D.x - OrigVista3D.x), (Bar3D.y - OrigVista3D.y), (Bar3D.z - OrigVista3D.z))
                                Vertici(1).z = 0
                                If SiPuntoSel3D(Vertici(1).x, Vertici(1).y, cdsx, cdsy, D_sa) Then
                                    If Not CtrlPress Then
                                        TipoGrips = 40
                                    Else
                                        TipoGrips = 41
                                    End If
                                    MemPunto3D(P1ClickX, P1ClickY, P1ClickZ, Bar3D)
                                    Snap_i = Ent_i
                                    Snap_Sub_i = 0
                                    Exit Sub
                                End If
                            Case 15
                                ' Type 15 does the same, with vertex code 45 and barycentre codes
                                ' 46/47.
                                For Vertex_i = 1 To .Num
                                    Vertici(1).x = From3Dto2DX((.Vertex(Vertex_i).x - OrigVista3D.x), (.Vertex(Vertex_i).y - OrigVista3D.y), (.Vertex(Vertex_i).z - OrigVista3D.z))
                                    Vertici(1).y = From3Dto2DY((.Vertex(Vertex_i).x - OrigVista3D.x), (.Vertex(Vertex_i).y - OrigVista3D.y), (.Vertex(Vertex_i).z - OrigVista3D.z))
                                    Vertici(1).z = 0
                                    If SiPuntoSel3D(Vertici(1).x, Vertici(1).y, cdsx, cdsy, D_sa) Then
                                        TipoGrips = 45
                                        MemPunto3D(P1ClickX, P1ClickY, P1ClickZ, .Vertex(Vertex_i))
                                        Snap_i = Ent_i
                                        Snap_Sub_i = Vertex_i
                                        Exit Sub
                                    End If
                                Next Vertex_i
                                BaricPoliline3D(Entita, Bar3D.x, Bar3D.y, Bar3D.z)
                                Vertici(1).x = From3Dto2DX((Bar3D.x - OrigVista3D.x), (Bar3D.y - OrigVista3D.y), (Bar3D.z - OrigVista3D.z))
                                Vertici(1).y = From3Dto2DY((Bar3D.x - OrigVista3D.x), (Bar3D.y - OrigVista3D.y), (Bar3D.z - OrigVista3D.z))
                                Vertici(1).z = 0
                                If SiPuntoSel3D(Vertici(1).x, Vertici(1).y, cdsx, cdsy, D_sa) Then
                                    If Not CtrlPress Then
                                        TipoGrips = 46
                                    Else
                                        TipoGrips = 47
                                    End If
                                    MemPunto3D(P1ClickX, P1ClickY, P1ClickZ, Bar3D)
                                    Snap_i = Ent_i
                                    Snap_Sub_i = 0
                                    Exit Sub
                                End If
                        End Select
                    End If
                End With
            Next Ent_i
        End With
    End Sub

    ''' <summary>
    ''' Fills a 10 by 10 red square centred on the screen position of the topographic point at index
    ''' idSel, but only when the cursor at cdsx, cdsy is within tolerance of it. It uses the same
    ''' projection and test as CercaPuntiNotevoliPuntiTopo. Unlike that search it does not check Sel
    ''' or Nome, so idSel alone decides which point may be highlighted.
    ''' </summary>
    Public Sub EvidenziaPuntiNotevoliTopo3D(ByVal idSel As Integer, ByVal cdsx As Single, ByVal cdsy As Single, ByVal BufferGr As Graphics)
        Dim MyDoc = var_global.getActiveDocument()
        Dim myLayers = MyDoc.GetLayers
        Dim PuntiTopo = MyDoc.GetPuntiTopo
        Dim BrushRosso As SolidBrush
        Dim XP1Screen, YP1Screen As Single
        Dim D_sa = CShort(My.Settings.dim_sa)
        Dim Pto As CubeDoc.CubePuntoTopo

        ' An opaque red brush is created on every call and disposed before returning.
        BrushRosso = New SolidBrush(Color.FromArgb(255, 250, 0, 0))
        ' idSel is read as a 1-based index, the same indexing CercaPuntiNotevoliPuntiTopo uses
        ' when it sets Snap_i.
        Pto = PuntiTopo.PointByIndex(idSel)

        If SiPuntoSel3D(From3Dto2DX((Pto.Pos.x - OrigVista3D.x), (Pto.Pos.y - OrigVista3D.y), (Pto.Pos.z - OrigVista3D.z)), From3Dto2DY((Pto.Pos.x - OrigVista3D.x), (Pto.Pos.y - OrigVista3D.y), (Pto.Pos.z - OrigVista3D.z)), cdsx, cdsy, D_sa) Then
            ' Subtracting 5 from both screen coordinates centres the 10-unit square on the point.
            ' Example: a point projected to screen (200,150) fills the square from (195,145) to
            ' (205,155).
            XP1Screen = RealToScreenX3D(From3Dto2DX((Pto.Pos.x - OrigVista3D.x), (Pto.Pos.y - OrigVista3D.y), (Pto.Pos.z - OrigVista3D.z))) - 5
            YP1Screen = RealToScreenY3D(From3Dto2DY((Pto.Pos.x - OrigVista3D.x), (Pto.Pos.y - OrigVista3D.y), (Pto.Pos.z - OrigVista3D.z))) - 5
            BufferGr.FillRectangle(BrushRosso, XP1Screen, YP1Screen, 10, 10)
        End If


        BrushRosso.Dispose()
    End Sub


End Class

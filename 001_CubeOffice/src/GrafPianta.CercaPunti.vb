' Finds which grip of a selected, named topographic point the cursor is on, checking points in
' index order and, for each point, three candidate positions in a fixed priority. The first
' candidate that SiPuntoSel accepts writes the grip code (101, 102 or 103), the click coordinates
' and the point index into the ByRef outputs, then returns. If nothing matches, all outputs keep
' their incoming values.
Imports System.Math

Imports CubeDoc
Imports CubeDoc.Types

Partial Public Class GrafPianta

    Public Sub CercaPuntiNotevoliPuntiTopo(ByRef Snap_i As Integer, ByRef P1ClickX As Double, ByRef P1ClickY As Double, ByRef P1ClickZ As Double, ByRef TipoGrips As Short, ByVal cdsx As Single, ByVal cdsy As Single, ByVal PtModoRil As Boolean)

        Dim doc As CubeDocument = var_global.ActiveDocument
        Dim L As CubeLayers = doc.GetLayers
        Dim PuntiTopo As CubePuntiTopo = doc.GetPuntiTopo
        Dim i As Integer
        Dim pt As CubeDoc.CubePuntoTopo
        Dim lay As Layer
        ' The tolerance comes from settings and is shared by every SiPuntoSel test below.
        Dim dim_sa As Short = CShort(My.Settings.dim_sa)

        ' Points are read with 1-based indices up to GetCount inclusive.
        For i = 1 To PuntiTopo.GetCount()

            pt = PuntiTopo.PointByIndex(i)

            lay = L.LayerByIndex(pt.Layer)

            If pt.Sel And pt.Nome <> "" Then

                If SiPuntoSel(pt.Pos.x, pt.Pos.y, cdsx, cdsy, dim_sa) Then
                    TipoGrips = 101
                    MemPunto3D(P1ClickX, P1ClickY, P1ClickZ, pt.Pos)
                    Snap_i = i
                    Exit Sub
                End If

                'Punto Etichetta
                If PtModoRil = False Then
                    ' The label grip sits at the stored offset but takes the point's own Z, and is
                    ' skipped in PtModoRil mode.
                    If SiPuntoSel(pt.Pos.x + pt.OffsetX, pt.Pos.y + pt.OffsetY, cdsx, cdsy, dim_sa) Then
                        TipoGrips = 102
                        P1ClickX = pt.Pos.x + pt.OffsetX
                        P1ClickY = pt.Pos.y + pt.OffsetY
                        P1ClickZ = pt.Pos.z
                        Snap_i = i
                        Exit Sub
                    End If
                End If

                'Punto Inner Disk
                If SiPuntoSel(pt.Pos.x + pt.DimSimb * 0.70710677F * Sin(Math.PI * 45 / 180.0# + pt.RotSimb), pt.Pos.y + pt.DimSimb * 0.70710677F * Cos(Math.PI * 45 / 180.0# + pt.RotSimb), cdsx, cdsy, dim_sa) Then
                    TipoGrips = 103
                    ' The grip is found at the symbol position, yet the returned click is the
                    ' point's own position.
                    MemPunto3D(P1ClickX, P1ClickY, P1ClickZ, pt.Pos)
                    Snap_i = i
                    Exit Sub
                End If

            End If
        Next i
    End Sub


End Class

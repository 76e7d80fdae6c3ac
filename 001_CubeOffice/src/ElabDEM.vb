''' <summary>
''' Builds 3D triangular faces from a DEM grid and keeps only those that fall inside one polygon of
''' the active document's plan drawing. Each grid cell is split into two triangles. A triangle
''' becomes a Face3D entity on the active layer when its centroid passes the PtoInside test. An undo
''' record with code 1, ThpFinCAD and the entity count is written and closed before any face is
''' added. The progress bar on rito follows the rows.
''' </summary>
Public Class ElabDEM

    Public Sub DTMdaDEM(ByVal idPoli As Integer, ByVal idDEM As Short)
        Dim Documento As CubeDoc.CubeDocument
        Dim PianTrasf As CubeDoc.CubeEntDisPianta
        Dim i, j, NumElTipo As Integer
        Dim ElementiAdded As Integer
        Dim vertic(3) As CubeDoc.Types.co3d
        Dim p2 As CubeDoc.Types.co2d
        Dim poli() As CubeDoc.Types.co2d

        Documento = getActiveDocument()
        PianTrasf = Documento.GetEntDisPianta()

        ' Count taken before any face is added, for the undo record.
        NumElTipo = PianTrasf.GetCount
        'inserito per gestione undo
        ReindirFileUndo()
        MemUndo.Write(System.Convert.ToInt16(1))
        MemUndo.Write(ThpFinCAD)
        MemUndo.Write(NumElTipo)
        MemUndo.Close()

        ElementiAdded = 0
        Dim p As CubeDoc.Types.Disegno
        p = PianTrasf.EntDisPiantaByIndex(idPoli)
        ' The copy keeps the 1-based layout of p.Vertex: slot 0 stays unset, and vertices 1 to
        ' p.Num - 1 are copied, which is also the count passed to PtoInside.
        ReDim poli(p.Num - 1)
        For i = 1 To p.Num - 1
            poli(i).x = p.Vertex(i).x
            poli(i).y = p.Vertex(i).y
        Next
        rito.ProgBar.Value = 0
        rito.ProgBar.Visible = True
        ' Both loops stop one short of NRighe and NColonne because each cell also reads row i + 1
        ' and column j + 1. For row 25 of 50 the progress bar shows 50.
        For i = 1 To ThpDEM(idDEM).NRighe - 1
            rito.ProgBar.Value = System.Convert.ToInt16((i / ThpDEM(idDEM).NRighe) * 100)
            'vertici e coordinate:
            For j = 1 To ThpDEM(idDEM).NColonne - 1
                'A----D
                'B---C
                'Punto 1 : A
                vertic(1).x = ThpDEM(idDEM).Origine.x + ThpDEM(idDEM).magliaX * j
                vertic(1).y = ThpDEM(idDEM).Origine.y + ThpDEM(idDEM).magliaY * i
                ' quotaM is indexed (column, row), matching x taken from j and y taken from i.
                vertic(1).z = ThpDEM(idDEM).quotaM(j, i)
                'Punto 2 : B
                vertic(2).x = ThpDEM(idDEM).Origine.x + ThpDEM(idDEM).magliaX * j
                vertic(2).y = ThpDEM(idDEM).Origine.y + ThpDEM(idDEM).magliaY * (i + 1)
                vertic(2).z = ThpDEM(idDEM).quotaM(j, i + 1)
                'Punto 3 : C
                vertic(3).x = ThpDEM(idDEM).Origine.x + ThpDEM(idDEM).magliaX * (j + 1)
                vertic(3).y = ThpDEM(idDEM).Origine.y + ThpDEM(idDEM).magliaY * i
                vertic(3).z = ThpDEM(idDEM).quotaM(j + 1, i)
                ' Only the centroid is tested, so a triangle crossing the boundary is kept or
                ' dropped whole; for example, x values 0, 0 and 10 give a centroid x of 3.333.
                p2.x = (vertic(1).x + vertic(2).x + vertic(3).x) / 3
                p2.y = (vertic(1).y + vertic(2).y + vertic(3).y) / 3
                ' A PtoInside result above 1 counts as inside.
                If CubeDoc.CubeGeomUtils.PtoInside(poli, p.Num - 1, p2.x, p2.y, Teta) > 1 Then
                    ElementiAdded = ElementiAdded + 1
                    Dim triangAdd As CubeDoc.Types.Disegno
                    triangAdd = PianTrasf.AddNewEntityOfType(CubeDoc.Types.EntityTypeEnum.Face3D)
                    triangAdd.Num = 3
                    triangAdd.Colore = -1
                    triangAdd.Spessore = -1
                    triangAdd.TipoLin = -1
                    triangAdd.Layer = LayerActive

                    ReDim triangAdd.Vertex(3)
                    triangAdd.Vertex(1) = vertic(1)
                    triangAdd.Vertex(2) = vertic(2)
                    triangAdd.Vertex(3) = vertic(3)
                End If
                'Punto 1 : K
                vertic(1).x = ThpDEM(idDEM).Origine.x + ThpDEM(idDEM).magliaX * (j + 1)
                vertic(1).y = ThpDEM(idDEM).Origine.y + ThpDEM(idDEM).magliaY * (i + 1)
                vertic(1).z = ThpDEM(idDEM).quotaM(j + 1, i + 1)
                'Punto 2 : J
                vertic(2).x = ThpDEM(idDEM).Origine.x + ThpDEM(idDEM).magliaX * (j + 1)
                vertic(2).y = ThpDEM(idDEM).Origine.y + ThpDEM(idDEM).magliaY * i
                vertic(2).z = ThpDEM(idDEM).quotaM(j + 1, i)
                'Punto 3 : I
                vertic(3).x = ThpDEM(idDEM).Origine.x + ThpDEM(idDEM).magliaX * j
                vertic(3).y = ThpDEM(idDEM).Origine.y + ThpDEM(idDEM).magliaY * (i + 1)
                vertic(3).z = ThpDEM(idDEM).quotaM(j, i + 1)
                p2.x = (vertic(1).x + vertic(2).x + vertic(3).x) / 3
                p2.y = (vertic(1).y + vertic(2).y + vertic(3).y) / 3
                If CubeDoc.CubeGeomUtils.PtoInside(poli, p.Num - 1, p2.x, p2.y, Teta) > 1 Then
                    ElementiAdded = ElementiAdded + 1
                    Dim triangAdd As CubeDoc.Types.Disegno
                    triangAdd = PianTrasf.AddNewEntityOfType(CubeDoc.Types.EntityTypeEnum.Face3D)
                    triangAdd.Num = 3
                    triangAdd.Colore = -1
                    triangAdd.Spessore = -1
                    triangAdd.TipoLin = -1
                    triangAdd.Layer = LayerActive

                    ReDim triangAdd.Vertex(3)
                    triangAdd.Vertex(1) = vertic(1)
                    triangAdd.Vertex(2) = vertic(2)
                    triangAdd.Vertex(3) = vertic(3)
                End If
            Next
        Next
        rito.ProgBar.Value = 100
        rito.ProgBar.Value = 0
        rito.ProgBar.Visible = False
    End Sub

End Class

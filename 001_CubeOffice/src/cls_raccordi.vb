''' <summary>
''' Replaces one vertex of a plan polyline with a smoothing curve sampled at ntr points. The curve
''' is either a circular arc of radius Raggio or a parabola whose horizontal extent is Raggio times
''' the change of slope. Both methods check the geometry and save the entity's current state to the
''' undo stream through MemorizzaDatiUndoCAD. They then grow the vertex array by ntr - 1 and shift
''' the later vertices, so the curve occupies indices idv to idv + ntr - 1. The circular method also
''' asks for confirmation and, for type 15 entities, adds lines from the tangent points to the
''' centre.
''' </summary>
Public Class cls_raccordi
    ' Sui given idpoligono e idvertice che ne deve rappresentare
    ' il centro di traslazione del raggio, provvede a sostituire
    ' i due segmenti opposti con un arco di cerchio di raggio r
    ' che viene approssimato ai segmenti necessari a plottarlo.
    ' passato anche il numero dei segmenti che sostituiscono
    ' l'arco da tracciare
    Public Sub RaccordoCircolarePlanim(ByVal idp As Integer, ByVal idv As Short, ByVal Raggio As Single, ByVal ntr As Short)
        Dim Documento As CubeDoc.CubeDocument
        Dim PianTrasf As CubeDoc.CubeEntDisPianta
        Dim i, kk, NumElTipo As Integer
        Dim dx, dy As Double
        Dim freccia As Single
        Dim phi As Double
        Dim AzInp As Double
        Dim AzOut As Double
        Dim AngCtr As Double
        Dim pp3a, pp3b As CubeDoc.Types.co3d
        Dim pp2 As CubeDoc.Types.co2d
        Dim r As Double
        Dim h As Double
        Dim Th As New ThpCAD
        Dim p As CubeDoc.Types.Disegno

        Documento = getActiveDocument()
        PianTrasf = Documento.GetEntDisPianta()
        p = PianTrasf.EntDisPiantaByIndex(idp)

        ' Azimuths from the vertex to its two neighbours; throughout the code they are applied
        ' with Sin for x and Cos for y.
        dx = p.Vertex(idv - 1).x - p.Vertex(idv).x
        dy = p.Vertex(idv - 1).y - p.Vertex(idv).y
        th.Azimut(dx, dy, AzInp)
        dx = p.Vertex(idv + 1).x - p.Vertex(idv).x
        dy = p.Vertex(idv + 1).y - p.Vertex(idv).y
        th.Azimut(dx, dy, AzOut)
        phi = AzOut - AzInp

        ' Folds the turn angle into the range 0 to pi. For example, AzInp 350° and AzOut 80° give
        ' -270°, which becomes 90°.
        If phi < 0 Then
            phi = 2 * Math.PI + phi
        End If
        If phi > Math.PI Then
            phi = 2 * Math.PI - phi
        End If
        ' A straight or folded corner has no fillet, so the entity is deselected and left
        ' unchanged.
        If phi = Math.PI Or phi = 0 Or phi = 2 * Math.PI Then
            MessageBox.Show(MsgLoader.GetMsg(2096), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            p.Sel = False
            Exit Sub
        End If

        ' Values shown for confirmation, for one segment of the arc, which sweeps pi - phi. Example:
        ' Raggio 10, phi pi/2 and ntr 5 give 3.927, 3.902 and 0.192.
        dx = Raggio * (Math.PI - phi) / (ntr - 1)
        dy = 2 * Raggio * Math.Sin((Math.PI - phi) / (2 * (ntr - 1)))
        freccia = Raggio * (1 - Math.Cos((Math.PI - phi) / (2 * (ntr - 1))))
        '++++++++++++++++RICHIESTA CONFERMA++++++++++++
        If MessageBox.Show(MsgLoader.GetMsg(2097) & " = " & MyOutFormat(dx, dec_mis, 0) & vbCrLf _
        & MsgLoader.GetMsg(2098) & " = " & MyOutFormat(dy, dec_mis, 0) & vbCrLf _
        & MsgLoader.GetMsg(2099) & " = " & MyOutFormat(freccia, dec_mis, 0) & vbCrLf _
        & MsgLoader.GetMsg(2100), MsgLoader.GetMsg(2101), MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.No Then
            p.Sel = False
            Exit Sub
        End If
        ' Distance from the vertex to the arc centre along the bisector; for example, Raggio 10
        ' and phi 90° give 14.142.
        r = Raggio / Math.Sin(phi / 2)
        If AzInp > AzOut Then
            AngCtr = AzOut
        End If
        If AzInp < AzOut Then
            AngCtr = AzInp
        End If
        ' The centre is placed on the bisector, measured from the smaller azimuth. When the two
        ' azimuths differ by more than pi, the bisector lies on the other side: 350° and 80° give
        ' 80° - 45° = 35°.
        If Math.Abs(AzInp - AzOut) > Math.PI Then
            pp2.x = p.Vertex(idv).x + r * Math.Sin(AngCtr - phi / 2)
            pp2.y = p.Vertex(idv).y + r * Math.Cos(AngCtr - phi / 2)
        Else
            pp2.x = p.Vertex(idv).x + r * Math.Sin(AngCtr + phi / 2)
            pp2.y = p.Vertex(idv).y + r * Math.Cos(AngCtr + phi / 2)
        End If
        ' Tangent length from the vertex to each tangent point, which is 10 in the example above.
        ' It must be shorter than both adjoining segments, or the fillet would run past their far
        ' ends.
        h = Math.Sqrt(r * r - Raggio * Raggio)

        dx = p.Vertex(idv - 1).x - p.Vertex(idv).x
        dy = p.Vertex(idv - 1).y - p.Vertex(idv).y
        If h >= Math.Sqrt(dx * dx + dy * dy) Then
            MessageBox.Show(MsgLoader.GetMsg(2102), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            p.Sel = False
            Exit Sub
        End If

        dx = p.Vertex(idv + 1).x - p.Vertex(idv).x
        dy = p.Vertex(idv + 1).y - p.Vertex(idv).y
        If h >= Math.Sqrt(dx * dx + dy * dy) Then
            MessageBox.Show(MsgLoader.GetMsg(2102), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            p.Sel = False
            Exit Sub
        End If

        ' Each tangent point sits h along its segment. r is reused as the segment length so that z
        ' is interpolated linearly; for example, length 20, h 10 and heights 0 to 4 give 2.
        pp3a.x = p.Vertex(idv).x + h * Math.Sin(AzInp)
        pp3a.y = p.Vertex(idv).y + h * Math.Cos(AzInp)
        dx = p.Vertex(idv - 1).x - p.Vertex(idv).x
        dy = p.Vertex(idv - 1).y - p.Vertex(idv).y
        r = Math.Sqrt(dx * dx + dy * dy)
        pp3a.z = p.Vertex(idv - 1).z + (p.Vertex(idv).z - p.Vertex(idv - 1).z) * (r - h) / r
        pp3b.x = p.Vertex(idv).x + h * Math.Sin(AzOut)
        pp3b.y = p.Vertex(idv).y + h * Math.Cos(AzOut)
        dx = p.Vertex(idv + 1).x - p.Vertex(idv).x
        dy = p.Vertex(idv + 1).y - p.Vertex(idv).y
        r = Math.Sqrt(dx * dx + dy * dy)
        pp3b.z = p.Vertex(idv + 1).z + (p.Vertex(idv).z - p.Vertex(idv + 1).z) * (r - h) / r
        dx = pp3a.x - pp2.x
        dy = pp3a.y - pp2.y
        ' From here the azimuths run from the centre to the tangent points, marking the start and
        ' end of the arc.
        th.Azimut(dx, dy, AzInp)
        dx = pp3b.x - pp2.x
        dy = pp3b.y - pp2.y
        th.Azimut(dx, dy, AzOut)
        ' Undo record layout: code 110, then ThpFinCAD, then a 4-byte slot skipped for the entity
        ' count, then the saved entity. The count is written at byte 4 from the start. The
        ' snapshot must be taken before p is modified.
        ReindirFileUndo()
        ' Memorizza il tipo di modifica fatta
        MemUndo.Write(System.Convert.ToInt16(110))
        MemUndo.Write(ThpFinCAD)
        MemUndo.Seek(4, System.IO.SeekOrigin.Current)

        kk = 0
        MemorizzaDatiUndoCAD(kk, p, idp)
        MemUndo.Seek(4, System.IO.SeekOrigin.Begin)

        MemUndo.Write(kk)
        MemUndo.Close()

        ' Grows the array by ntr - 1 and shifts the tail; with Num 5, idv 3 and ntr 4, old
        ' vertices 4 and 5 move to 7 and 8. Array.Copy handles the overlapping ranges.
        p.Num = p.Num + ntr - 1
        ReDim Preserve p.Vertex(p.Num)
        Array.Copy(p.Vertex, idv + 1, p.Vertex, idv + ntr, p.Num - idv - ntr + 1)

        ' The sweep is normalised to the range -pi to pi, so the arc takes the shorter way and its
        ' sign gives the direction.
        phi = AzOut - AzInp
        If phi > Math.PI Then
            phi = -2 * Math.PI + phi
        ElseIf phi < -Math.PI Then
            phi = 2 * Math.PI + phi
        End If

        AngCtr = AzInp

        ' The first point lands on pp3a and the last on pp3b, with ntr - 1 equal angular steps
        ' between them and z linear between their heights.
        For i = 1 To ntr
            p.Vertex(idv + i - 1).x = pp2.x + Raggio * Math.Sin(AngCtr)
            p.Vertex(idv + i - 1).y = pp2.y + Raggio * Math.Cos(AngCtr)
            p.Vertex(idv + i - 1).z = pp3a.z + (pp3b.z - pp3a.z) / (ntr - 1) * (i - 1)
            AngCtr = AngCtr + phi / (ntr - 1)
        Next
        ' Type 15 entities get a second undo record, code 177 with the entity count. They also get
        ' two new lines, each running from a tangent point to the centre at that tangent point's
        ' height.
        If p.Tipo = 15 Then
            NumElTipo = PianTrasf.GetCount
            ReindirFileUndo()
            MemUndo.Write(System.Convert.ToInt16(177))
            MemUndo.Write(ThpFinCAD)
            MemUndo.Write(NumElTipo)
            MemUndo.Close()
            NumElTipo = NumElTipo + 2
            Dim segmAdd As CubeDoc.Types.Disegno

            segmAdd = PianTrasf.AddNewEntityOfType(CubeDoc.Types.EntityTypeEnum.Line)
            segmAdd.Tipo = 1
            segmAdd.TipoLin = p.TipoLin
            segmAdd.Num = 2
            segmAdd.Colore = p.Colore
            segmAdd.Spessore = p.Spessore
            segmAdd.Flag = 0
            segmAdd.Stri = ""
            segmAdd.StriNomi = ""
            segmAdd.Vertex = New CubeDoc.Types.co3d(2) {}
            segmAdd.Vertex(1) = pp3a
            segmAdd.Vertex(2).x = pp2.x
            segmAdd.Vertex(2).y = pp2.y
            segmAdd.Vertex(2).z = pp3a.z
            segmAdd.Layer = p.Layer
            segmAdd.NumBlocco = 0
            segmAdd.Sel = False

            segmAdd = PianTrasf.AddNewEntityOfType(CubeDoc.Types.EntityTypeEnum.Line)
            segmAdd.TipoLin = p.TipoLin
            segmAdd.Num = 2
            segmAdd.Colore = p.Colore
            segmAdd.Spessore = p.Spessore
            segmAdd.Flag = 0
            segmAdd.Stri = ""
            segmAdd.StriNomi = ""
            segmAdd.Vertex = New CubeDoc.Types.co3d(2) {}
            segmAdd.Vertex(1) = pp3b
            segmAdd.Vertex(2).x = pp2.x
            segmAdd.Vertex(2).y = pp2.y
            segmAdd.Vertex(2).z = pp3b.z
            segmAdd.Layer = p.Layer
            segmAdd.NumBlocco = 0
            segmAdd.Sel = False

        End If
        p.Sel = False
        th = Nothing
    End Sub


    ' Sui given idpoligono e idvertice che ne deve rappresentare
    ' il vertice di curvatura del raggio, provvede a sostituire
    ' i due segmenti opposti con un arco parabolico
    ' che viene approssimato ai segmenti necessari a plottarlo.
    Public Sub RaccordoParabolicoVerticalePlanim(ByVal idp As Integer, ByVal idv As Short, ByVal Raggio As Single, ByVal ntr As Short)
        Dim Documento As CubeDoc.CubeDocument
        Dim PianTrasf As CubeDoc.CubeEntDisPianta
        Dim p As CubeDoc.Types.Disegno
        Dim x, x1, x2, a, b As Single
        Dim Dx, Dy As Double
        Dim ii As Integer
        Dim k As Integer
        Dim pki, pkf As CubeDoc.Types.co2d

        Dim th As New ThpCAD

        Documento = getActiveDocument()
        PianTrasf = Documento.GetEntDisPianta()
        p = PianTrasf.EntDisPiantaByIndex(idp)

        Dx = p.Vertex(idv).x - p.Vertex(idv - 1).x
        Dy = p.Vertex(idv).y - p.Vertex(idv - 1).y
        ' Slopes of the incoming and outgoing segments. A vertical segment has no slope, so the
        ' method stops without changes.
        If Dx <> 0 Then
            x1 = Dy / Dx
        Else
            MessageBox.Show(MsgLoader.GetMsg(2103), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        Dx = p.Vertex(idv + 1).x - p.Vertex(idv).x
        Dy = p.Vertex(idv + 1).y - p.Vertex(idv).y
        If Dx <> 0 Then
            x2 = Dy / Dx
        Else
            MessageBox.Show(MsgLoader.GetMsg(2103), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        'Molt. di Raggio per trovare l'estensione del rac. parabolico
        'espresso in unità dell'asse x
        x = Math.Abs(x2 - x1) * Raggio 'estensione orizzontale raccordo parabolico
        ' With y = a·d² + b·d measured from pki, the slope is x1 at d = 0 and x1 + 2a·x = x2 at d
        ' = x. For example, slopes 0.02 and -0.03 with Raggio 1000 give x 50 and a -0.0005.
        a = (x2 - x1) / (2 * x)
        b = x1

        ' pki and pkf lie half the extent before and after the vertex, each along its own segment;
        ' the sampled curve ends exactly on pkf.
        pki.x = p.Vertex(idv).x - x / 2
        pki.y = p.Vertex(idv).y - (x / 2) * x1

        pkf.x = p.Vertex(idv).x + x / 2
        pkf.y = p.Vertex(idv).y + (x / 2) * x2

        ' Same undo layout as the circular fillet, but with code 166.
        ReindirFileUndo()
        ' Memorizza il tipo di modifica fatta
        MemUndo.Write(System.Convert.ToInt16(166))
        MemUndo.Write(ThpFinCAD)
        MemUndo.Seek(4, System.IO.SeekOrigin.Current)

        ii = 0
        MemorizzaDatiUndoCAD(ii, p, idp)

        MemUndo.Seek(4, System.IO.SeekOrigin.Begin)
        MemUndo.Write(ii)
        MemUndo.Close()
        'riempimento coordinate
        p.Num = p.Num + ntr - 1
        ReDim Preserve p.Vertex(p.Num)
        Array.Copy(p.Vertex, idv + 1, p.Vertex, idv + ntr, p.Num - idv - ntr + 1)
        ' Points are spaced equally in x. Every z equals the original vertex height, because the
        ' first pass writes vertex idv's z back onto itself.
        For k = 1 To ntr
            Dx = (k - 1) * x / (ntr - 1)
            p.Vertex(idv + k - 1).x = pki.x + Dx
            p.Vertex(idv + k - 1).y = pki.y + a * Dx ^ 2 + b * Dx
            p.Vertex(idv + k - 1).z = p.Vertex(idv).z
        Next k

        p.Sel = False
    End Sub

    ''' <summary>
    ''' Writes one entity snapshot and increments the caller's counter. Null strings are written as
    ''' empty. The vertex upper bound is written first, followed by vertices 0 up to that bound with
    ''' slot 0 included, so an upper bound of 5 writes six triples.
    ''' </summary>
    Private Sub MemorizzaDatiUndoCAD(ByRef kk As Integer, ByVal EntCAD As CubeDoc.Types.Disegno, ByVal ii As Integer)
        Dim j As Integer

        kk += 1
        MemUndo.Write(ii)
        MemUndo.Write(EntCAD.Tipo)
        MemUndo.Write(EntCAD.Colore)
        MemUndo.Write(EntCAD.Flag)
        MemUndo.Write(EntCAD.Layer)
        MemUndo.Write(EntCAD.Num)
        MemUndo.Write(EntCAD.NumBlocco)
        MemUndo.Write(EntCAD.Spessore)
        MemUndo.Write(EntCAD.TipoLin)
        If IsNothing(EntCAD.Stri) Then
            MemUndo.Write("")
        Else
            MemUndo.Write(EntCAD.Stri)
        End If
        If IsNothing(EntCAD.StriNomi) Then
            MemUndo.Write("")
        Else
            MemUndo.Write(EntCAD.StriNomi)
        End If
        Dim tot As Integer = EntCAD.Vertex.GetUpperBound(0)
        MemUndo.Write(tot)
        For j = 0 To tot
            MemUndo.Write(EntCAD.Vertex(j).x)
            MemUndo.Write(EntCAD.Vertex(j).y)
            MemUndo.Write(EntCAD.Vertex(j).z)
        Next
    End Sub
    End Class

' Supports a property form for drawing entities. It summarises the current selection into one set
' of shared values, marking any value that differs between entities with -10 or a placeholder
' string. It also writes entities to the undo stream, builds the label text of a linear dimension,
' and rebuilds the geometry of linear and elevation dimensions from their main points, using label
' sizes measured on BufferGraphicTemp. It can add hatch points to a polygon and loads localised
' captions. CostruisciQuotatura needs StringaQuotatura, and StringaQuotatura needs PrecQuotatura.
Imports CubeOffice
Imports CubeDoc

Namespace Global.CubeOffice
Partial Public Class frm_prop
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Works in two passes. The first loop copies every property of the first selected entity and
    ''' then leaves the loop. The second loop compares each later selected entity with those values
    ''' and sets a value to -10, "[xxx]" or "[nnn]" when it differs. For example, two selected
    ''' type-12 entities with Vertex(0).z of 2.5 and 3.0 give DMSimbQt = 2.5 after the first pass
    ''' and -10 after the second.
    ''' </summary>
    Private Sub AnalizzaSelezione(ByVal entGrafiche As CubeEntDisPianta, _
 ByRef NumSel As Integer, ByRef TipoEnt As Short, ByRef Layer As Short, _
     ByRef Colore As Integer, ByRef TipoLinea As Short, ByRef Spessore As Short, _
     ByRef Flag As Short, ByRef Stri As String, ByRef StriNomi As String, ByRef IdSel As Integer, _
     ByRef SoloCAD As Boolean, ByRef DMTxtQt As Single, ByRef DMSimbQt As Single, _
     ByRef DMoff1 As Single, ByRef DMoff2 As Single, ByRef TensC As Single, _
     ByRef SezSu As Short)

        Dim entSel As CubeDoc.Types.Disegno
        Dim i As Integer, j As Integer

        ' SoloCAD starts True and stays True only if no selected entity has type 6, 7, 10, 12 or
        ' 14. The four DM values start at -1, meaning no entity has set them yet.
        SoloCAD = True
        DMSimbQt = -1
        DMTxtQt = -1
        DMoff1 = -1
        DMoff2 = -1
        ' Entities are indexed from 1 to GetCount.
        For i = 1 To entGrafiche.GetCount
            entSel = entGrafiche.EntDisPiantaByIndex(i)
            If entSel.Sel Then
                NumSel = 1
                TipoEnt = entSel.Tipo
                Layer = entSel.Layer
                Colore = entSel.Colore
                TipoLinea = entSel.TipoLin
                Spessore = entSel.Spessore
                Flag = entSel.Flag
                If IsNothing(entSel.Stri) Then
                    Stri = ""
                Else
                    Stri = entSel.Stri
                End If
                If IsNothing(entSel.StriNomi) Then
                    StriNomi = ""
                Else
                    StriNomi = entSel.StriNomi
                End If
                IdSel = i 'primo elemento se son piu di uno
                j = i 'per non azzerare il ciclo successivo
                ' Types 6, 7, 10, 12 and 14 are the ones that clear SoloCAD.
                If entSel.Tipo = 6 Or entSel.Tipo = 7 Or entSel.Tipo = 10 Or _
                entSel.Tipo = 12 Or entSel.Tipo = 14 Then SoloCAD = False
                ' For type 12, the values come from Vertex(0).z, Vertex(10).x, Vertex(0).x and
                ' Vertex(0).y. CostruisciQuotatura reads the same slots as text height and
                ' offsets.
                If entSel.Tipo = 12 Then
                    If DMSimbQt = -1 Then
                        DMSimbQt = Convert.ToSingle(entSel.Vertex(0).z)
                    ElseIf DMSimbQt <> Convert.ToSingle(entSel.Vertex(0).z) Then
                        DMSimbQt = -10
                    End If
                    If DMTxtQt = -1 Then
                        DMTxtQt = Convert.ToSingle(entSel.Vertex(10).x)
                    ElseIf DMTxtQt <> Convert.ToSingle(entSel.Vertex(10).x) Then
                        DMTxtQt = -10
                    End If
                    If DMoff1 = -1 Then
                        DMoff1 = Convert.ToSingle(entSel.Vertex(0).x)
                    ElseIf DMoff1 <> Convert.ToSingle(entSel.Vertex(0).x) Then
                        DMoff1 = -10
                    End If
                    If DMoff2 = -1 Then
                        DMoff2 = Convert.ToSingle(entSel.Vertex(0).y)
                    ElseIf DMoff2 <> Convert.ToSingle(entSel.Vertex(0).y) Then
                        DMoff2 = -10
                    End If
                End If
                ' Type 14 keeps the same two values in other slots, Vertex(0).y and Vertex(0).x.
                ' So a mixed selection of types 12 and 14 compares values taken from different
                ' places.
                If entSel.Tipo = 14 Then
                    If DMSimbQt = -1 Then
                        DMSimbQt = Convert.ToSingle(entSel.Vertex(0).y)
                    ElseIf DMSimbQt <> Convert.ToSingle(entSel.Vertex(0).y) Then
                        DMSimbQt = -10
                    End If
                    If DMTxtQt = -1 Then
                        DMTxtQt = Convert.ToSingle(entSel.Vertex(0).x)
                    ElseIf DMTxtQt <> Convert.ToSingle(entSel.Vertex(0).x) Then
                        DMTxtQt = -10
                    End If
                End If
                ' SezSu is a Short, so the Double vertex coordinate is converted on assignment.
                If entSel.Tipo = 11 Then SezSu = entSel.Vertex(3).x
                If entSel.Tipo = 13 Then SezSu = entSel.Vertex(entSel.Num + 1).x
                If entSel.Tipo = 6 Then TensC = entSel.Vertex(0).x
                ' Only the first selected entity is handled here. The rest go to the comparison
                ' pass.
                Exit For
            End If
        Next
        ' j is still 0 when no entity is selected, so the comparison pass is skipped. In that case
        ' the ByRef outputs keep the caller's values, apart from those preset above.
        If j <> 0 Then
            For i = j + 1 To entGrafiche.GetCount
                entSel = entGrafiche.EntDisPiantaByIndex(i)
                If entSel.Sel Then
                    'Devo controllare se sono tutti uguali
                    NumSel = NumSel + 1
                    ' Once a value is -10 it stays -10, because later entities no longer match it,
                    ' unless an entity really holds -10.
                    If TipoEnt <> entSel.Tipo Then TipoEnt = -10
                    If Layer <> entSel.Layer Then Layer = -10
                    If Colore <> entSel.Colore Then Colore = -10
                    If TipoLinea <> entSel.TipoLin Then TipoLinea = -10
                    If Spessore <> entSel.Spessore Then Spessore = -10
                    If Flag <> entSel.Flag Then Flag = -10
                    ' A later entity with no string is skipped rather than compared. For example,
                    ' "A" followed by Nothing leaves Stri as "A".
                    If Not IsNothing(entSel.Stri) Then
                        If Stri <> entSel.Stri Then Stri = "[xxx]"
                    End If
                    If Not IsNothing(entSel.StriNomi) Then
                        If StriNomi <> entSel.StriNomi Then StriNomi = "[nnn]"
                    End If
                    If entSel.Tipo = 6 Or entSel.Tipo = 7 Or entSel.Tipo = 10 Or _
                      entSel.Tipo = 12 Or entSel.Tipo = 14 Then SoloCAD = False
                    If entSel.Tipo = 12 Then
                        ' The -1 check here lets the first type-12 or type-14 entity set the value
                        ' even when it was not the first selected entity.
                        If DMSimbQt = -1 Then
                            DMSimbQt = Convert.ToSingle(entSel.Vertex(0).z)
                        ElseIf DMSimbQt <> Convert.ToSingle(entSel.Vertex(0).z) Then
                            DMSimbQt = -10
                        End If
                        If DMTxtQt = -1 Then
                            DMTxtQt = Convert.ToSingle(entSel.Vertex(10).x)
                        ElseIf DMTxtQt <> Convert.ToSingle(entSel.Vertex(10).x) Then
                            DMTxtQt = -10
                        End If
                        If DMoff1 = -1 Then
                            DMoff1 = Convert.ToSingle(entSel.Vertex(0).x)
                        ElseIf DMoff1 <> Convert.ToSingle(entSel.Vertex(0).x) Then
                            DMoff1 = -10
                        End If
                        If DMoff2 = -1 Then
                            DMoff2 = Convert.ToSingle(entSel.Vertex(0).y)
                        ElseIf DMoff2 <> Convert.ToSingle(entSel.Vertex(0).y) Then
                            DMoff2 = -10
                        End If
                    End If
                    If entSel.Tipo = 14 Then
                        If DMSimbQt = -1 Then
                            DMSimbQt = Convert.ToSingle(entSel.Vertex(0).y)
                        ElseIf DMSimbQt <> Convert.ToSingle(entSel.Vertex(0).y) Then
                            DMSimbQt = -10
                        End If
                        If DMTxtQt = -1 Then
                            DMTxtQt = Convert.ToSingle(entSel.Vertex(0).x)
                        ElseIf DMTxtQt <> Convert.ToSingle(entSel.Vertex(0).x) Then
                            DMTxtQt = -10
                        End If
                    End If
                    ' Both sides are compared as whole numbers through CInt, matching the Short
                    ' conversion made in the first pass.
                    If entSel.Tipo = 11 Then
                        If SezSu <> CInt(entSel.Vertex(3).x) Then SezSu = -10
                    End If
                    If entSel.Tipo = 13 Then
                        If SezSu <> CInt(entSel.Vertex(entSel.Num + 1).x) Then SezSu = -10
                    End If
                    If entSel.Tipo = 6 Then
                        If TensC <> CSng(entSel.Vertex(0).x) Then TensC = -10
                    End If
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Returns the index of a line type, found by name in the active document's line table.
    ''' </summary>
    Private Function TipolinByName(ByVal NomeTipoLin As String) As Short
        Return getActiveDocument.GetLineTable.LineTypeIndexByName(NomeTipoLin)
    End Function
    ''' <summary>
    ''' Writes one entity record to MemUndo and counts it in kk. The order of fields here is the
    ''' record format, so any code that reads the records back must follow the same order.
    ''' </summary>
    Private Sub MemorizzaDatiUndoCAD(ByRef kk As Integer, ByVal EntCAD As CubeDoc.Types.Disegno, ByVal ii As Integer)
        Dim IOS As Integer, I2 As Integer
        kk = kk + 1
        MemUndo.Write(ii)
        MemUndo.Write(EntCAD.Tipo)
        MemUndo.Write(EntCAD.Colore)
        MemUndo.Write(EntCAD.Flag)
        MemUndo.Write(EntCAD.Layer)
        MemUndo.Write(EntCAD.Num)
        MemUndo.Write(EntCAD.NumBlocco)
        MemUndo.Write(EntCAD.Spessore)
        MemUndo.Write(EntCAD.TipoLin)
        ' A Nothing string is written as "", so every record has both string fields.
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
        ' The upper bound is written, not the count. A Vertex array of 0..12 writes 12 and then 13
        ' x/y/z triples.
        IOS = EntCAD.Vertex.GetUpperBound(0)
        MemUndo.Write(IOS)
        For I2 = 0 To IOS
            MemUndo.Write(EntCAD.Vertex(I2).x)
            MemUndo.Write(EntCAD.Vertex(I2).y)
            MemUndo.Write(EntCAD.Vertex(I2).z)
        Next
    End Sub
    ''' <summary>
    ''' Builds the dimension label. It splits Stri on "·" through estrai, whose result QN chooses
    ''' the case; the pieces are left in StrEstr. When QN is 3, StrEstr(2) replaces the measured
    ''' value. Otherwise the value in Vertex(10).z is formatted with the decimals held in
    ''' Vertex(10).y, and when QN is 2 it is wrapped between StrEstr(0) and StrEstr(1).
    ''' </summary>
    Private Function StringaQuotatura(ByVal EntCAD As CubeDoc.Types.Disegno) As String
        Dim QN As Short
        QN = estrai("·", EntCAD.Stri)
        If QN = 3 Then
            StringaQuotatura = StrEstr(2)
        Else
            ' Vertex(10).z must already hold the current length. CostruisciQuotatura sets it just
            ' before it measures this string.
            StringaQuotatura = MyOutFormat(EntCAD.Vertex(10).z, PrecQuotatura(Convert.ToInt16(EntCAD.Vertex(10).y)), 0)
            If QN = 2 Then
                StringaQuotatura = StrEstr(0) + StringaQuotatura + _
                    StrEstr(1)
            End If
        End If
    End Function
    ''' <summary>
    ''' Turns a number of decimals into a format pattern. For example, 3 gives "0.000". Values
    ''' outside 0 to 8, such as 9 or -1, fall back to two decimals.
    ''' </summary>
    Private Function PrecQuotatura(ByVal nd As Short) As String

        Select Case nd
            Case 0
                Return "0"
            Case 1
                Return "0.0"
            Case 2
                Return "0.00"
            Case 3
                Return "0.000"
            Case 4
                Return "0.0000"
            Case 5
                Return "0.00000"
            Case 6
                Return "0.000000"
            Case 7
                Return "0.0000000"
            Case 8
                Return "0.00000000"
            Case Else
                Return "0.00"
        End Select
    End Function
    ''' <summary>
    ''' Returns the index of a layer, found by name in the active document's layer list.
    ''' </summary>
    Private Function LayerByNameS(ByVal NomeLayer As String) As Short
        Return getActiveDocument.GetLayers.LayerIndexByName(NomeLayer)
    End Function
    ''' <summary>
    ''' Fills a polygon with hatch points. Boundary vertices 1 to Num go to fill_polygon, with
    ''' TipoLin as the pattern, Flag as the angle and Vertex(0).x as the scale. The N points it
    ''' returns are added after the boundary.
    ''' </summary>
    Private Sub GeneraCampitura(ByRef EntCAD As CubeDoc.Types.Disegno)
        Dim FillP As New fillPolygon
        Dim m() As Double, l() As Double, Ox() As Double, Oy() As Double
        Dim N As Integer, i As Integer
        Cursor.Current = Cursors.WaitCursor
        ' m and l are sized Num+1 so the boundary keeps its 1-based indices; index 0 is unused. Ox
        ' and Oy start minimal, and fill_polygon returns the points and N through them.
        ReDim m(EntCAD.Num), l(EntCAD.Num), Ox(0), Oy(0)
        For i = 1 To EntCAD.Num
            m(i) = EntCAD.Vertex(i).x
            l(i) = EntCAD.Vertex(i).y
        Next
        FillP.angle_pattern = EntCAD.Flag
        FillP.scale_pattern = EntCAD.Vertex(0).x
        If FillP.fill_polygon(EntCAD.TipoLin, m, l, EntCAD.Num, Ox, Oy, N) Then
            ' The array is resized to exactly Num+N. Hatch points from an earlier run are
            ' overwritten or cut off, not added to. When fill_polygon returns False, the vertices
            ' are left unchanged.
            ReDim Preserve EntCAD.Vertex(EntCAD.Num + N)
            For i = 1 To N
                EntCAD.Vertex(EntCAD.Num + i).x = Ox(i)
                EntCAD.Vertex(EntCAD.Num + i).y = Oy(i)
                ' Every hatch point takes the elevation of the first boundary vertex.
                EntCAD.Vertex(EntCAD.Num + i).z = EntCAD.Vertex(1).z
            Next
        End If
        FillP = Nothing
        Cursor.Current = Cursors.Default
    End Sub
    ''' <summary>
    ''' Vertices 7 and 8 are the measured points, and 1 and 2 are the ends of the dimension line.
    ''' Points 3 to 6 are the extension segments, 9 is the text anchor, 10 holds text height,
    ''' decimals and length, 11 holds text angle, placement and suppression, and 12 holds the text
    ''' size. Vertex(0).x is the gap and Vertex(0).y is the overshoot.
    ''' </summary>
    Private Sub CostruisciQuotatura(ByRef EntCAD As CubeDoc.Types.Disegno)
        'Calcola la posizione degli elementi in funzione 
        'della posizione dei punti principali
        Dim TG As ThpCAD
        Dim Angolo1 As Double, Angolo2 As Double
        Dim dxT1 As Double, dyT1 As Double
        Dim PunX As CubeDoc.Types.co2d
        Dim mfont As System.Drawing.Font
        Dim FontSizeM As Single
        Dim StringSize As SizeF = New SizeF()
        TG = New ThpCAD
        Dim A As Short
        Dim PuntoMouse As CubeDoc.Types.co2d

        'Controllo OffSet Secondario
        PuntoMouse.x = EntCAD.Vertex(1).x
        PuntoMouse.y = EntCAD.Vertex(1).y
        ' Vertex(1) enters as the picked position. Flag 1 makes a horizontal line at the picked y,
        ' and Flag 2 a vertical line at the picked x. Flag 3 makes a line parallel to 7–8 at the
        ' picked point's perpendicular distance. Any other flag keeps Vertex(1) and Vertex(2) as
        ' they are.
        A = EntCAD.Flag
        Select Case A
            Case 1
                EntCAD.Vertex(1).x = EntCAD.Vertex(7).x
                EntCAD.Vertex(1).y = PuntoMouse.y
                EntCAD.Vertex(1).z = EntCAD.Vertex(7).z
                EntCAD.Vertex(2).x = EntCAD.Vertex(8).x
                EntCAD.Vertex(2).y = PuntoMouse.y
                EntCAD.Vertex(2).z = EntCAD.Vertex(8).z
            Case 2
                EntCAD.Vertex(1).x = PuntoMouse.x
                EntCAD.Vertex(1).y = EntCAD.Vertex(7).y
                EntCAD.Vertex(1).z = EntCAD.Vertex(7).z
                EntCAD.Vertex(2).x = PuntoMouse.x
                EntCAD.Vertex(2).y = EntCAD.Vertex(8).y
                EntCAD.Vertex(2).z = EntCAD.Vertex(8).z
            Case 3
                dxT1 = EntCAD.Vertex(8).x - EntCAD.Vertex(7).x
                dyT1 = EntCAD.Vertex(8).y - EntCAD.Vertex(7).y
                TG.Azimut(dxT1, dyT1, Angolo1)
                dxT1 = PuntoMouse.x - EntCAD.Vertex(7).x
                dyT1 = PuntoMouse.y - EntCAD.Vertex(7).y
                TG.Azimut(dxT1, dyT1, Angolo2)
                TG.ProiectionPointOnLine(EntCAD.Vertex(7).x, EntCAD.Vertex(7).y, _
                EntCAD.Vertex(8).x, EntCAD.Vertex(8).y, PuntoMouse.x, PuntoMouse.y, _
                PunX.x, PunX.y)
                dxT1 = PunX.x - PuntoMouse.x
                dyT1 = PunX.y - PuntoMouse.y
                ' The two azimuths are compared to decide which side of 7–8 the picked point lies
                ' on. The whole perpendicular distance to the projected point is then applied at
                ' Angolo1 ∓ π/2. For example, 7=(0,0), 8=(10,0) and a pick at (5,3) project to
                ' (5,0), giving a distance of 3.
                If Angolo2 <= Angolo1 Then
                    EntCAD.Vertex(1).x = EntCAD.Vertex(7).x + Math.Sqrt(dxT1 * dxT1 + dyT1 * dyT1) * Math.Sin(Angolo1 - Math.PI / 2)
                    EntCAD.Vertex(1).y = EntCAD.Vertex(7).y + Math.Sqrt(dxT1 * dxT1 + dyT1 * dyT1) * Math.Cos(Angolo1 - Math.PI / 2)
                    EntCAD.Vertex(1).z = EntCAD.Vertex(7).z
                    EntCAD.Vertex(2).x = EntCAD.Vertex(8).x + Math.Sqrt(dxT1 * dxT1 + dyT1 * dyT1) * Math.Sin(Angolo1 - Math.PI / 2)
                    EntCAD.Vertex(2).y = EntCAD.Vertex(8).y + Math.Sqrt(dxT1 * dxT1 + dyT1 * dyT1) * Math.Cos(Angolo1 - Math.PI / 2)
                    EntCAD.Vertex(2).z = EntCAD.Vertex(8).z
                Else
                    EntCAD.Vertex(1).x = EntCAD.Vertex(7).x + Math.Sqrt(dxT1 * dxT1 + dyT1 * dyT1) * Math.Sin(Angolo1 + Math.PI / 2)
                    EntCAD.Vertex(1).y = EntCAD.Vertex(7).y + Math.Sqrt(dxT1 * dxT1 + dyT1 * dyT1) * Math.Cos(Angolo1 + Math.PI / 2)
                    EntCAD.Vertex(1).z = EntCAD.Vertex(7).z
                    EntCAD.Vertex(2).x = EntCAD.Vertex(8).x + Math.Sqrt(dxT1 * dxT1 + dyT1 * dyT1) * Math.Sin(Angolo1 + Math.PI / 2)
                    EntCAD.Vertex(2).y = EntCAD.Vertex(8).y + Math.Sqrt(dxT1 * dxT1 + dyT1 * dyT1) * Math.Cos(Angolo1 + Math.PI / 2)
                    EntCAD.Vertex(2).z = EntCAD.Vertex(8).z
                End If
        End Select

        '----------------------------------------
        dxT1 = EntCAD.Vertex(7).x - EntCAD.Vertex(1).x
        dyT1 = EntCAD.Vertex(7).y - EntCAD.Vertex(1).y
        TG.Azimut(dxT1, dyT1, Angolo1)
        ' Offsets pair Sin with x and Cos with y. Vertex(3) lies on the segment from 1 towards 7
        ' and stops Vertex(0).x short of 7. For example, 1=(0,5), 7=(0,0) and a gap of 0.5 put
        ' Vertex(3) at (0,0.5).
        EntCAD.Vertex(3).x = EntCAD.Vertex(1).x + (Math.Sqrt(dxT1 * dxT1 + dyT1 * dyT1) - EntCAD.Vertex(0).x) * Math.Sin(Angolo1)
        EntCAD.Vertex(3).y = EntCAD.Vertex(1).y + (Math.Sqrt(dxT1 * dxT1 + dyT1 * dyT1) - EntCAD.Vertex(0).x) * Math.Cos(Angolo1)
        EntCAD.Vertex(3).z = EntCAD.Vertex(1).z
        ' Turning by π points away from the measured point. With an overshoot of 1, the example
        ' above puts Vertex(4) at (0,6).
        Angolo1 = Angolo1 - Math.PI
        EntCAD.Vertex(4).x = EntCAD.Vertex(1).x + EntCAD.Vertex(0).y * Math.Sin(Angolo1)
        EntCAD.Vertex(4).y = EntCAD.Vertex(1).y + EntCAD.Vertex(0).y * Math.Cos(Angolo1)
        EntCAD.Vertex(4).z = EntCAD.Vertex(1).z

        'terzo vertice segno uscente
        dxT1 = EntCAD.Vertex(8).x - EntCAD.Vertex(2).x
        dyT1 = EntCAD.Vertex(8).y - EntCAD.Vertex(2).y
        TG.Azimut(dxT1, dyT1, Angolo1)
        EntCAD.Vertex(5).x = EntCAD.Vertex(2).x + (Math.Sqrt(dxT1 * dxT1 + dyT1 * dyT1) - EntCAD.Vertex(0).x) * Math.Sin(Angolo1)
        EntCAD.Vertex(5).y = EntCAD.Vertex(2).y + (Math.Sqrt(dxT1 * dxT1 + dyT1 * dyT1) - EntCAD.Vertex(0).x) * Math.Cos(Angolo1)
        EntCAD.Vertex(5).z = EntCAD.Vertex(2).z
        Angolo1 = Angolo1 - Math.PI
        EntCAD.Vertex(6).x = EntCAD.Vertex(2).x + EntCAD.Vertex(0).y * Math.Sin(Angolo1)
        EntCAD.Vertex(6).y = EntCAD.Vertex(2).y + EntCAD.Vertex(0).y * Math.Cos(Angolo1)
        EntCAD.Vertex(6).z = EntCAD.Vertex(2).z

        'Crea o meno i punti ausiliari alle aste di quota
        Select Case EntCAD.Vertex(11).z
            Case 1
                EntCAD.Vertex(3) = EntCAD.Vertex(1)
                EntCAD.Vertex(4) = EntCAD.Vertex(1)
            Case 2
                EntCAD.Vertex(5) = EntCAD.Vertex(2)
                EntCAD.Vertex(6) = EntCAD.Vertex(2)
            Case 3
                EntCAD.Vertex(3) = EntCAD.Vertex(1)
                EntCAD.Vertex(4) = EntCAD.Vertex(1)
                EntCAD.Vertex(5) = EntCAD.Vertex(2)
                EntCAD.Vertex(6) = EntCAD.Vertex(2)
        End Select

        dxT1 = EntCAD.Vertex(2).x - EntCAD.Vertex(1).x
        dyT1 = EntCAD.Vertex(2).y - EntCAD.Vertex(1).y
        ' This length must be stored before StringaQuotatura is called below, because the label
        ' formats it.
        EntCAD.Vertex(10).z = Math.Sqrt(dxT1 * dxT1 + dyT1 * dyT1)
        TG.Azimut(dxT1, dyT1, Angolo1)
        'Stampa della quotatura
        FontSizeM = EntCAD.Vertex(10).x * CharFact
        mfont = New System.Drawing.Font(EntCAD.StriNomi, FontSizeM, System.Drawing.FontStyle.Regular)
        StringSize = BufferGraphicTemp.MeasureString(StringaQuotatura(EntCAD), mfont)
        EntCAD.Vertex(12).x = StringSize.Width / FattScreen
        EntCAD.Vertex(12).y = StringSize.Height / FattScreen

        Dim z As Double

        ' For a direction in [0, π), the text starts half its width before the midpoint. For the
        ' other half it starts half its width after the midpoint, and the angle is later turned by
        ' π, so the label is laid out the other way.
        If (Angolo1 >= 0) And (Angolo1 < Math.PI) Then
            PunX.x = EntCAD.Vertex(1).x + (EntCAD.Vertex(10).z / 2 - StringSize.Width / 2) * Math.Sin(Angolo1)
            PunX.y = EntCAD.Vertex(1).y + (EntCAD.Vertex(10).z / 2 - StringSize.Width / 2) * Math.Cos(Angolo1)
            ' When the label is wider than the dimension, it moves to Vertex(2). For horizontal or
            ' vertical dimensions drawn right to left or downward, it is shifted back by its
            ' width.
            If StringSize.Width > EntCAD.Vertex(10).z Then
                PunX.x = EntCAD.Vertex(2).x
                PunX.y = EntCAD.Vertex(2).y
                Select Case EntCAD.Flag
                    Case 1
                        If EntCAD.Vertex(2).x < EntCAD.Vertex(1).x Then PunX.x = EntCAD.Vertex(2).x - StringSize.Width
                    Case 2
                        If EntCAD.Vertex(2).y < EntCAD.Vertex(1).y Then PunX.y = EntCAD.Vertex(2).y - StringSize.Width * 1.03F
                End Select
            End If
            ' Vertex(11).y sets the distance from the line: 0 means one text height, 1 means half,
            ' and 2 means on the line. The factor 1.03 adds 3% spacing. Any other value leaves
            ' Vertex(9) as it was.
            z = EntCAD.Vertex(11).y
            If z = 0 Then
                EntCAD.Vertex(9).x = PunX.x + StringSize.Height * 1.03F * Math.Sin(Angolo1 - Math.PI / 2)
                EntCAD.Vertex(9).y = PunX.y + StringSize.Height * 1.03F * Math.Cos(Angolo1 - Math.PI / 2)
            ElseIf z = 1 Then
                EntCAD.Vertex(9).x = PunX.x + (StringSize.Height / 2) * 1.03F * Math.Sin(Angolo1 - Math.PI / 2)
                EntCAD.Vertex(9).y = PunX.y + (StringSize.Height / 2) * 1.03F * Math.Cos(Angolo1 - Math.PI / 2)
            ElseIf z = 2 Then
                EntCAD.Vertex(9).x = PunX.x
                EntCAD.Vertex(9).y = PunX.y
            End If
            EntCAD.Vertex(9).z = EntCAD.Vertex(7).z
            ' The converted angle is stored in Vertex(11).x as the label's rotation.
            TG.AzimutToDirez(Angolo1)
            EntCAD.Vertex(11).x = Angolo1
        Else
            PunX.x = EntCAD.Vertex(1).x + (EntCAD.Vertex(10).z / 2 + StringSize.Width / 2) * Math.Sin(Angolo1)
            PunX.y = EntCAD.Vertex(1).y + (EntCAD.Vertex(10).z / 2 + StringSize.Width / 2) * Math.Cos(Angolo1)
            If StringSize.Width > EntCAD.Vertex(10).z Then
                PunX.x = EntCAD.Vertex(2).x
                PunX.y = EntCAD.Vertex(2).y
                Select Case EntCAD.Flag
                    Case 1
                        If EntCAD.Vertex(2).x < EntCAD.Vertex(1).x Then PunX.x = EntCAD.Vertex(2).x - StringSize.Width
                    Case 2
                        If EntCAD.Vertex(2).y < EntCAD.Vertex(1).y Then PunX.y = EntCAD.Vertex(2).y - StringSize.Width * 1.03F
                End Select
            End If
            z = EntCAD.Vertex(11).y
            If z = 0 Then
                EntCAD.Vertex(9).x = PunX.x + StringSize.Height * 1.03F * Math.Sin(Angolo1 + Math.PI / 2)
                EntCAD.Vertex(9).y = PunX.y + StringSize.Height * 1.03F * Math.Cos(Angolo1 + Math.PI / 2)
            ElseIf z = 1 Then
                EntCAD.Vertex(9).x = PunX.x + (StringSize.Height / 2) * 1.03F * Math.Sin(Angolo1 + Math.PI / 2)
                EntCAD.Vertex(9).y = PunX.y + (StringSize.Height / 2) * 1.03F * Math.Cos(Angolo1 + Math.PI / 2)
            ElseIf z = 2 Then
                EntCAD.Vertex(9).x = PunX.x
                EntCAD.Vertex(9).y = PunX.y
            End If
            EntCAD.Vertex(9).z = EntCAD.Vertex(7).z
            ' Turns the angle by π and wraps it back into [0, 2π). For example, 3.5 becomes about
            ' 0.358.
            Angolo1 = Angolo1 - Math.PI
            If Angolo1 < 0 Then Angolo1 = 2 * Math.PI + Angolo1
            TG.AzimutToDirez(Angolo1)
            EntCAD.Vertex(11).x = Angolo1
        End If
        mfont.Dispose()
        TG = Nothing
    End Sub
    ''' <summary>
    ''' Lays out an elevation marker around the base point Vertex(2), using Vertex(0).y as the
    ''' symbol size and the measured size of StriQt. TipoLin values 1 and 2 choose one layout and 3
    ''' and 4 another. Any other value leaves the vertices unchanged.
    ''' </summary>
    Private Sub CostruisciQuotaturaAltim(ByRef EntCAD As CubeDoc.Types.Disegno, ByVal StriQt As String)
        'Calcola la posizione degli elementi in funzione 
        'della posizione dei punti principali
        Dim mfont As System.Drawing.Font
        Dim FontSizeM As Single
        Dim StringSize As New SizeF()
        Dim dxT1 As Single, dyT1 As Single
        ' The font is scaled up by FattScreen and the measured size is divided by it again. This
        ' gives the text width and height in drawing units.
        FontSizeM = EntCAD.Vertex(0).x * CharFact * FattScreen
        mfont = New System.Drawing.Font(EntCAD.StriNomi, FontSizeM, System.Drawing.FontStyle.Regular)
        StringSize = BufferGraphicTemp.MeasureString(StriQt, mfont)
        dxT1 = StringSize.Width / FattScreen
        dyT1 = StringSize.Height / FattScreen
        ' The font is disposed of early because only the measured size is needed after this point.
        mfont.Dispose()

        Select Case EntCAD.TipoLin
            ' Points 1 and 3 lie one size right and left at one size above Vertex(2). Points 4 to
            ' 6 start directly above the base point and at point 1. Point 7 is the text anchor,
            ' 1.1 text heights above point 3.
            Case 1, 2
                EntCAD.Vertex(1).x = EntCAD.Vertex(2).x + EntCAD.Vertex(0).y
                EntCAD.Vertex(1).y = EntCAD.Vertex(2).y + EntCAD.Vertex(0).y
                EntCAD.Vertex(1).z = EntCAD.Vertex(2).z
                EntCAD.Vertex(3).x = EntCAD.Vertex(2).x - EntCAD.Vertex(0).y
                EntCAD.Vertex(3).y = EntCAD.Vertex(2).y + EntCAD.Vertex(0).y
                EntCAD.Vertex(3).z = EntCAD.Vertex(2).z
                EntCAD.Vertex(4).x = EntCAD.Vertex(2).x
                EntCAD.Vertex(4).y = EntCAD.Vertex(2).y + EntCAD.Vertex(0).y
                EntCAD.Vertex(4).z = EntCAD.Vertex(2).z
                EntCAD.Vertex(5).x = EntCAD.Vertex(1).x
                EntCAD.Vertex(5).y = EntCAD.Vertex(1).y
                EntCAD.Vertex(5).z = EntCAD.Vertex(1).z
                EntCAD.Vertex(6).x = EntCAD.Vertex(1).x
                EntCAD.Vertex(6).y = EntCAD.Vertex(1).y
                EntCAD.Vertex(6).z = EntCAD.Vertex(1).z
                ' The line is lengthened only when the text is wider than the symbol. For example,
                ' a base of (0,0), size 1 and text width 3 put Vertex(6).x at 1 + 3 − 2 = 2.
                If dxT1 > EntCAD.Vertex(0).y * 2 Then
                    EntCAD.Vertex(6).x = EntCAD.Vertex(1).x + dxT1 - EntCAD.Vertex(0).y * 2
                End If
                EntCAD.Vertex(7).x = EntCAD.Vertex(3).x
                EntCAD.Vertex(7).y = EntCAD.Vertex(3).y + dyT1 * 1.1
                EntCAD.Vertex(7).z = EntCAD.Vertex(3).z
            ' Points 1, 3, 4 and 6 lie one size right, below, above and left of the base point,
            ' and 5 is the base point itself. The text sits half a size up and to the right,
            ' raised by its height.
            Case 3, 4
                EntCAD.Vertex(1).x = EntCAD.Vertex(2).x + EntCAD.Vertex(0).y
                EntCAD.Vertex(1).y = EntCAD.Vertex(2).y
                EntCAD.Vertex(1).z = EntCAD.Vertex(2).z
                EntCAD.Vertex(3).x = EntCAD.Vertex(2).x
                EntCAD.Vertex(3).y = EntCAD.Vertex(2).y - EntCAD.Vertex(0).y
                EntCAD.Vertex(3).z = EntCAD.Vertex(2).z
                EntCAD.Vertex(4).x = EntCAD.Vertex(2).x
                EntCAD.Vertex(4).y = EntCAD.Vertex(2).y + EntCAD.Vertex(0).y
                EntCAD.Vertex(4).z = EntCAD.Vertex(2).z
                EntCAD.Vertex(5).x = EntCAD.Vertex(2).x
                EntCAD.Vertex(5).y = EntCAD.Vertex(2).y
                EntCAD.Vertex(5).z = EntCAD.Vertex(2).z
                EntCAD.Vertex(6).x = EntCAD.Vertex(2).x - EntCAD.Vertex(0).y
                EntCAD.Vertex(6).y = EntCAD.Vertex(2).y
                EntCAD.Vertex(6).z = EntCAD.Vertex(2).z
                EntCAD.Vertex(7).x = EntCAD.Vertex(2).x + EntCAD.Vertex(0).y * 0.5
                EntCAD.Vertex(7).y = EntCAD.Vertex(2).y + EntCAD.Vertex(0).y * 0.5 + dyT1
                EntCAD.Vertex(7).z = EntCAD.Vertex(2).z
        End Select

    End Sub
    ''' <summary>
    ''' Loads the localised caption of each label, each button and the form title from MsgLoader, by
    ''' message number.
    ''' </summary>
    Private Sub ApplicaMessaggi()
        lbl_info.Text = MsgLoader.GetMsg(10280)
        lbl_coordinate.Text = MsgLoader.GetMsg(10308)
        lbl_pos_txt_qt.Text = MsgLoader.GetMsg(10309)
        lbl_rotaz_qt.Text = MsgLoader.GetMsg(10310)
        lbl_off1.Text = MsgLoader.GetMsg(10311)
        lbl_h_testo_qt.Text = MsgLoader.GetMsg(10312)
        Label2.Text = MsgLoader.GetMsg(10252)
        lbl_layer.Text = MsgLoader.GetMsg(10313)
        lbl_suffisso_qt.Text = MsgLoader.GetMsg(10314)
        lbl_prefisso_qt.Text = MsgLoader.GetMsg(10315)
        Label1.Text = MsgLoader.GetMsg(10316)
        lbl_decimali_qt.Text = MsgLoader.GetMsg(10317)
        lbl_colore.Text = MsgLoader.GetMsg(10313)
        lbl_tl_title.Text = MsgLoader.GetMsg(10318)
        lbl_spess_title.Text = MsgLoader.GetMsg(10319)
        lbl_off2.Text = MsgLoader.GetMsg(10320)
        lbl_flag.Text = MsgLoader.GetMsg(10321)
        lbl_scala_campit.Text = MsgLoader.GetMsg(10322)
        lbl_dim_font.Text = MsgLoader.GetMsg(10256)
        lbl_trasp_campit.Text = MsgLoader.GetMsg(10323)
        lbl_tit_font.Text = MsgLoader.GetMsg(10255)
        lbl_sfum_grad.Text = MsgLoader.GetMsg(10324)
        lbl_testo.Text = MsgLoader.GetMsg(10325)
        btn_annulla.Text = MsgLoader.GetMsg(10169)
        btn_sel.Text = MsgLoader.GetMsg(10180)
        Me.Text = MsgLoader.GetMsg(10326)
    End Sub
End Class
End Namespace

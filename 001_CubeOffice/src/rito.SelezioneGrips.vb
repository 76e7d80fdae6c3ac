' Handles snapping, selection and grip editing for the CAD views of the active document.
' IntersezionePerOSNAP finds the crossing of two drawing entities and returns the candidate
' closest to a reference point. ResetSelezione and SelezioneAttiva clear and query the Sel flags
' on entities, topo points, contours and profile points. The mouse handlers GestioneGrips3D (3D
' view) and GestioneGrips (plan view) work in two passes. The first click on an already-selected
' item arms a grip in TipoGrips and MemIdSel, and the next click, or typed coordinates routed
' through GripsDaTastiera, is sent to ModificaByGrips or ModificaByGripsPuntoTopo.
Imports CubeDoc.Types
Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm

#Region " Dichiarazioni "

#End Region 'Dichiarazioni

#Region " Variabili "

    'MEMORIA CLICK MOUSE

#End Region

#Region " Intersezioni "

    ''' <summary>
    ''' Tipo is the type of entity ne (entAus) and Tipo1 the type of entity Snap_i
    ''' (entDoppiaPosizioneAus). Snap_Sub_i and Sub_Snap are segment start indices in those same two
    ''' entities. The caller must fill ArrAus(1) with the reference point, and ArrAus needs index 3
    ''' because slots 2 and 3 hold the two candidate points. A type pair that matches no branch
    ''' falls off the end of the function, which in VB returns False.
    ''' </summary>
    Private Function IntersezionePerOSNAP(ByRef Snap_x As Double, ByRef Snap_y As Double, ByRef Snap_z As Double, ByVal entGrafiche As CubeDoc.CubeEntDisPianta, ByRef ArrAus() As co2d, ByVal Tipo As Short, ByVal Tipo1 As Short, ByVal Snap_i As Integer, ByVal Snap_Sub_i As Integer, ByVal Sub_Snap As Integer, ByVal ne As Integer) As Boolean
        Dim datoAus1 As Double, datoAus2 As Double
        Dim b1 As Double, b2 As Double, b3 As Double
        Dim b4 As Double, c4 As Double, HeronAus As Double
        Dim Az As Double, Alfa As Double
        Dim Sub_i As Short, Sub_i_1 As Short
        Dim entAus As Disegno
        ' Both entities are read from the same collection by 1-based index. ne gives the entity
        ' whose type is Tipo, and Snap_i gives the one whose type is Tipo1.
        entAus = entGrafiche.EntDisPiantaByIndex(ne)
        Dim entDoppiaPosizioneAus As Disegno
        entDoppiaPosizioneAus = entGrafiche.EntDisPiantaByIndex(Snap_i)

        ' Line–line: the full segments Vertex(1)–Vertex(2) of both entities are intersected. The
        ' result is read back from Snap_x, Snap_y and Snap_z.
        If (Tipo = 1 Or Tipo = 11) And (Tipo1 = 1 Or Tipo1 = 11) Then
            fCAD.Intersection3D(entDoppiaPosizioneAus.Vertex(1).x, entDoppiaPosizioneAus.Vertex(1).y, entDoppiaPosizioneAus.Vertex(1).z, _
                entDoppiaPosizioneAus.Vertex(2).x, entDoppiaPosizioneAus.Vertex(2).y, entDoppiaPosizioneAus.Vertex(2).z, _
                entAus.Vertex(1).x, entAus.Vertex(1).y, entAus.Vertex(1).z, _
                entAus.Vertex(2).x, entAus.Vertex(2).y, entAus.Vertex(2).z, Snap_x, Snap_y, Snap_z) '
            ' A result at exactly X = 0 and Y = 0 is taken as "no intersection". This same test is
            ' repeated after every Intersection3D call below.
            If Snap_x = 0 And Snap_y = 0 Then
                Return False
            Else
                Return True
            End If
        ElseIf (Tipo = 1 Or Tipo = 11) And (Tipo1 = 3 Or Tipo1 = 4) Then 'Linea - Cerchio
            ' entAus is the line here and entDoppiaPosizioneAus the circle. The circle's centre is
            ' Vertex(1) and its radius is read from Vertex(2).x. The two crossing points come back
            ' in ArrAus(2) and ArrAus(3).
            If fCAD.intersection_line_circle(entAus.Vertex(1).x, entAus.Vertex(1).y, _
                entAus.Vertex(2).x, entAus.Vertex(2).y, entDoppiaPosizioneAus.Vertex(1).x, _
                entDoppiaPosizioneAus.Vertex(1).y, entDoppiaPosizioneAus.Vertex(2).x, _
                ArrAus(2).x, ArrAus(2).y, _
                ArrAus(3).x, ArrAus(3).y) Then
                ' Both candidates are measured against the reference point in ArrAus(1), and the
                ' nearer one wins. On a tie, ArrAus(2) is kept.
                datoAus1 = Math.Sqrt(((ArrAus(2).x - ArrAus(1).x) ^ 2) + ((ArrAus(2).y - ArrAus(1).y) ^ 2))
                datoAus2 = Math.Sqrt(((ArrAus(3).x - ArrAus(1).x) ^ 2) + ((ArrAus(3).y - ArrAus(1).y) ^ 2))
                If datoAus1 <= datoAus2 Then
                    Snap_x = ArrAus(2).x
                    Snap_y = ArrAus(2).y
                Else
                    Snap_x = ArrAus(3).x
                    Snap_y = ArrAus(3).y
                End If
                ' Z is the mean of the circle centre's Z and the Z of both line ends. It is not
                ' interpolated along the line.
                Snap_z = (entDoppiaPosizioneAus.Vertex(1).z + entAus.Vertex(1).z + entAus.Vertex(2).z) / 3
                Return True
            Else
                Return False
            End If

        ElseIf (Tipo1 = 1 Or Tipo1 = 11) And (Tipo = 3 Or Tipo = 4) Then
            If fCAD.intersection_line_circle(entDoppiaPosizioneAus.Vertex(1).x, entDoppiaPosizioneAus.Vertex(1).y, _
                entDoppiaPosizioneAus.Vertex(2).x, entDoppiaPosizioneAus.Vertex(2).y, entAus.Vertex(1).x, _
                entAus.Vertex(1).y, entAus.Vertex(2).x, _
                ArrAus(2).x, ArrAus(2).y, _
                ArrAus(3).x, ArrAus(3).y) Then
                datoAus1 = Math.Sqrt(((ArrAus(2).x - ArrAus(1).x) ^ 2) + ((ArrAus(2).y - ArrAus(1).y) ^ 2))
                datoAus2 = Math.Sqrt(((ArrAus(3).x - ArrAus(1).x) ^ 2) + ((ArrAus(3).y - ArrAus(1).y) ^ 2))
                If datoAus1 <= datoAus2 Then
                    Snap_x = ArrAus(2).x
                    Snap_y = ArrAus(2).y
                Else
                    Snap_x = ArrAus(3).x
                    Snap_y = ArrAus(3).y
                End If
                Snap_z = (entAus.Vertex(1).z + entDoppiaPosizioneAus.Vertex(1).z + entDoppiaPosizioneAus.Vertex(2).z) / 3
                Return True
            Else
                Return False
            End If

        ElseIf (Tipo = 3 Or Tipo = 4) And (Tipo1 = 3 Or Tipo1 = 4) Then 'Cerchio -Cerchio
            ' Circle–circle: datoAus1 becomes the centre distance d, and the radii are the
            ' Vertex(2).x values. Later, r1 refers to entDoppiaPosizioneAus and r2 to entAus.
            datoAus1 = Math.Sqrt(((entDoppiaPosizioneAus.Vertex(1).x - entAus.Vertex(1).x) ^ 2) + ((entDoppiaPosizioneAus.Vertex(1).y - entAus.Vertex(1).y) ^ 2))
            ' Disjoint or externally tangent circles (d ≥ r1 + r2) are rejected. So are nested or
            ' internally tangent ones (d ≤ |r1 − r2|). This also keeps the Heron product below
            ' non-negative for the square root.
            If datoAus1 >= (entDoppiaPosizioneAus.Vertex(2).x + entAus.Vertex(2).x) Or datoAus1 <= Math.Abs(entDoppiaPosizioneAus.Vertex(2).x - entAus.Vertex(2).x) Then
                Return False
            End If
            ' Heron's formula gives the area A of the triangle formed by the two centres and a
            ' crossing point, with sides d, r1 and r2.
            HeronAus = (datoAus1 + entDoppiaPosizioneAus.Vertex(2).x + entAus.Vertex(2).x) / 2
            HeronAus = Math.Sqrt(HeronAus * (HeronAus - datoAus1) * (HeronAus - entDoppiaPosizioneAus.Vertex(2).x) * (HeronAus - entAus.Vertex(2).x))
            ' Each angle comes from A = ½·a·b·sin(angle). b1 is the angle at entAus's centre
            ' between d and r2. b2 is the angle at the other centre between d and r1. b3 is the
            ' angle at the crossing point. Worked example: d = 6, r1 = r2 = 5 gives A = √(8·2·3·3)
            ' = 12, b1 = b2 = asin(0.8) ≈ 0.9273 and b3 = asin(0.96) ≈ 1.2870.
            b1 = 2 * HeronAus / (datoAus1 * entAus.Vertex(2).x)
            b1 = Math.Asin(b1)
            b2 = 2 * HeronAus / (datoAus1 * entDoppiaPosizioneAus.Vertex(2).x)
            b2 = Math.Asin(b2)
            b3 = 2 * HeronAus / (entAus.Vertex(2).x * entDoppiaPosizioneAus.Vertex(2).x)
            b3 = Math.Asin(b3)
            ' Asin only returns angles up to π/2, so an obtuse angle comes out as its supplement.
            ' If the three angles do not add up to π (within the tolerance Teta), the angle
            ' opposite the longest side is replaced by π minus itself. For d = 6, r1 = 4, r2 = 3,
            ' d is longest, so b3 is corrected.
            If Math.Abs(b1 + b2 + b3 - Math.PI) > Teta Then
                If datoAus1 > entAus.Vertex(2).x And datoAus1 > entDoppiaPosizioneAus.Vertex(2).x Then
                    b3 = Math.PI - b3
                End If
                If entDoppiaPosizioneAus.Vertex(2).x > entAus.Vertex(2).x And entDoppiaPosizioneAus.Vertex(2).x > datoAus1 Then
                    b1 = Math.PI - b1
                End If
                If entAus.Vertex(2).x > datoAus1 And entAus.Vertex(2).x > entDoppiaPosizioneAus.Vertex(2).x Then
                    b2 = Math.PI - b2
                End If
            End If
            ' This offset runs from entAus's centre to the other centre. Az is the direction
            ' fCAD.Azimut returns for it.
            b4 = entDoppiaPosizioneAus.Vertex(1).x - entAus.Vertex(1).x
            c4 = entDoppiaPosizioneAus.Vertex(1).y - entAus.Vertex(1).y
            fCAD.Azimut(b4, c4, Az)
            ' The two crossing points lie at Az − b1 and Az + b1 around entAus's centre. Each
            ' angle is wrapped into the range 0 to 2π.
            Alfa = Az - b1
            If Alfa < 0 Then
                Alfa = 2 * Math.PI + Alfa
            End If
            ' X uses Sin and Y uses Cos, so Alfa is measured from the Y axis toward X. In the
            ' 6/5/5 example with Az = π/2, Alfa ≈ 0.6435 gives (3, 4) and Alfa ≈ 2.4981 gives (3,
            ' −4).
            ArrAus(2).x = entAus.Vertex(1).x + entAus.Vertex(2).x * Math.Sin(Alfa)
            ArrAus(2).y = entAus.Vertex(1).y + entAus.Vertex(2).x * Math.Cos(Alfa)
            Alfa = Az + b1
            If Alfa > 2 * Math.PI Then
                Alfa = Alfa - 2 * Math.PI
            End If
            ArrAus(3).x = entAus.Vertex(1).x + entAus.Vertex(2).x * Math.Sin(Alfa)
            ArrAus(3).y = entAus.Vertex(1).y + entAus.Vertex(2).x * Math.Cos(Alfa)

            ' As in the line–circle cases, the candidate nearer to ArrAus(1) becomes the snap
            ' point.
            datoAus1 = Math.Sqrt(((ArrAus(2).x - ArrAus(1).x) ^ 2) + ((ArrAus(2).y - ArrAus(1).y) ^ 2))
            datoAus2 = Math.Sqrt(((ArrAus(3).x - ArrAus(1).x) ^ 2) + ((ArrAus(3).y - ArrAus(1).y) ^ 2))
            If datoAus1 <= datoAus2 Then
                Snap_x = ArrAus(2).x
                Snap_y = ArrAus(2).y
            Else
                Snap_x = ArrAus(3).x
                Snap_y = ArrAus(3).y
            End If
            ' Z is the mean of the two circle centres' Z values.
            Snap_z = (entDoppiaPosizioneAus.Vertex(1).z + entAus.Vertex(1).z) / 2
            Return True

        ElseIf (Tipo = 8 Or Tipo = 12 Or Tipo = 13 Or Tipo = 15) And (Tipo1 = 8 Or Tipo1 = 12 Or Tipo1 = 13 Or Tipo1 = 15) Then 'SPline - SPline
            ' Spline–spline: only one segment of each entity is used. The first is Snap_Sub_i to
            ' Snap_Sub_i + 1 on entDoppiaPosizioneAus, and the second is Sub_Snap to Sub_Snap + 1
            ' on entAus. Both indices must leave room for the following vertex.
            fCAD.Intersection3D(entDoppiaPosizioneAus.Vertex(Snap_Sub_i).x, _
                entDoppiaPosizioneAus.Vertex(Snap_Sub_i).y, entDoppiaPosizioneAus.Vertex(Snap_Sub_i).z, _
                entDoppiaPosizioneAus.Vertex(Snap_Sub_i + 1).x, _
                entDoppiaPosizioneAus.Vertex(Snap_Sub_i + 1).y, entDoppiaPosizioneAus.Vertex(Snap_Sub_i + 1).z, _
                entAus.Vertex(Sub_Snap).x, _
                entAus.Vertex(Sub_Snap).y, entAus.Vertex(Sub_Snap).z, _
                entAus.Vertex(Sub_Snap + 1).x, _
                entAus.Vertex(Sub_Snap + 1).y, entAus.Vertex(Sub_Snap + 1).z, Snap_x, Snap_y, Snap_z) '
            If Snap_x = 0 And Snap_y = 0 Then
                Return False
            Else
                Return True
            End If

        ElseIf Tipo = 9 And Tipo1 = 9 Then 'polylinea -polylinea chiusa
            ' For closed polylines (type 9), the segment end index wraps from 4 back to 1. A
            ' segment starting at vertex 3 therefore closes onto vertex 1, and one starting at 1
            ' ends at 2.
            Sub_i = Snap_Sub_i + 1
            Sub_i_1 = Sub_Snap + 1
            If Sub_i = 4 Then Sub_i = 1
            If Sub_i_1 = 4 Then Sub_i_1 = 1
            fCAD.Intersection3D(entDoppiaPosizioneAus.Vertex(Snap_Sub_i).x, _
                entDoppiaPosizioneAus.Vertex(Snap_Sub_i).y, entDoppiaPosizioneAus.Vertex(Snap_Sub_i).z, _
                entDoppiaPosizioneAus.Vertex(Sub_i).x, entDoppiaPosizioneAus.Vertex(Sub_i).y, _
                entDoppiaPosizioneAus.Vertex(Sub_i).z, _
                entAus.Vertex(Sub_Snap).x, entAus.Vertex(Sub_Snap).y, entAus.Vertex(Sub_Snap).z, _
                entAus.Vertex(Sub_i_1).x, entAus.Vertex(Sub_i_1).y, entAus.Vertex(Sub_i_1).z, Snap_x, Snap_y, Snap_z) '
            If Snap_x = 0 And Snap_y = 0 Then
                Return False
            Else
                Return True
            End If

        ElseIf (Tipo = 1 Or Tipo = 11) And Tipo1 = 9 Then 'linea polylinea chiusa
            ' entDoppiaPosizioneAus is the closed polyline, so only its end index wraps. entAus
            ' contributes its whole Vertex(1)–Vertex(2) line.
            Sub_i = Snap_Sub_i + 1
            If Sub_i = 4 Then Sub_i = 1
            fCAD.Intersection3D(entDoppiaPosizioneAus.Vertex(Snap_Sub_i).x, _
                entDoppiaPosizioneAus.Vertex(Snap_Sub_i).y, entDoppiaPosizioneAus.Vertex(Snap_Sub_i).z, _
                entDoppiaPosizioneAus.Vertex(Sub_i).x, entDoppiaPosizioneAus.Vertex(Sub_i).y, _
                entDoppiaPosizioneAus.Vertex(Sub_i).z, _
                entAus.Vertex(1).x, entAus.Vertex(1).y, entAus.Vertex(1).z, _
                entAus.Vertex(2).x, entAus.Vertex(2).y, entAus.Vertex(2).z, Snap_x, Snap_y, Snap_z) '
            If Snap_x = 0 And Snap_y = 0 Then
                Return False
            Else
                Return True
            End If

        ElseIf Tipo = 9 And (Tipo1 = 1 Or Tipo1 = 11) Then
            ' Mirror of the case above: entAus is the closed polyline with its wrapped end index,
            ' and entDoppiaPosizioneAus is the plain line.
            Sub_i_1 = Sub_Snap + 1
            If Sub_i_1 = 4 Then Sub_i_1 = 1
            fCAD.Intersection3D(entDoppiaPosizioneAus.Vertex(1).x, _
                entDoppiaPosizioneAus.Vertex(1).y, entDoppiaPosizioneAus.Vertex(1).z, _
                entDoppiaPosizioneAus.Vertex(2).x, entDoppiaPosizioneAus.Vertex(2).y, _
                entDoppiaPosizioneAus.Vertex(2).z, _
                entAus.Vertex(Sub_Snap).x, entAus.Vertex(Sub_Snap).y, entAus.Vertex(Sub_Snap).z, _
                entAus.Vertex(Sub_i_1).x, entAus.Vertex(Sub_i_1).y, entAus.Vertex(Sub_i_1).z, Snap_x, Snap_y, Snap_z) '
            If Snap_x = 0 And Snap_y = 0 Then
                Return False
            Else
                Return True
            End If

        ElseIf (Tipo = 8 Or Tipo = 13 Or Tipo = 15) And Tipo1 = 9 Then
            ' entDoppiaPosizioneAus is the polyline and wraps, while entAus is the spline, whose
            ' Sub_Snap + 1 is used unwrapped. Type 12 is not part of this group.
            Sub_i = Snap_Sub_i + 1
            Sub_i_1 = Sub_Snap + 1
            If Sub_i = 4 Then Sub_i = 1
            fCAD.Intersection3D(entDoppiaPosizioneAus.Vertex(Snap_Sub_i).x, _
                entDoppiaPosizioneAus.Vertex(Snap_Sub_i).y, entDoppiaPosizioneAus.Vertex(Snap_Sub_i).z, _
                entDoppiaPosizioneAus.Vertex(Sub_i).x, entDoppiaPosizioneAus.Vertex(Sub_i).y, _
                entDoppiaPosizioneAus.Vertex(Sub_i).z, _
                entAus.Vertex(Sub_Snap).x, entAus.Vertex(Sub_Snap).y, entAus.Vertex(Sub_Snap).z, _
                entAus.Vertex(Sub_i_1).x, entAus.Vertex(Sub_i_1).y, entAus.Vertex(Sub_i_1).z, Snap_x, Snap_y, Snap_z)
            If Snap_x = 0 And Snap_y = 0 Then
                Return False
            Else
                Return True
            End If

        ElseIf Tipo = 9 And (Tipo1 = 8 Or Tipo1 = 13 Or Tipo1 = 15) Then
            ' Reverse of the previous case: only entAus's polyline index wraps, and the spline
            ' segment on entDoppiaPosizioneAus ends at Snap_Sub_i + 1.
            Sub_i = Snap_Sub_i + 1
            Sub_i_1 = Sub_Snap + 1
            If Sub_i_1 = 4 Then Sub_i_1 = 1
            fCAD.Intersection3D(entDoppiaPosizioneAus.Vertex(Snap_Sub_i).x, _
                entDoppiaPosizioneAus.Vertex(Snap_Sub_i).y, entDoppiaPosizioneAus.Vertex(Snap_Sub_i).z, _
                entDoppiaPosizioneAus.Vertex(Sub_i).x, entDoppiaPosizioneAus.Vertex(Sub_i).y, _
                entDoppiaPosizioneAus.Vertex(Sub_i).z, _
                entAus.Vertex(Sub_Snap).x, entAus.Vertex(Sub_Snap).y, entAus.Vertex(Sub_Snap).z, _
                entAus.Vertex(Sub_i_1).x, entAus.Vertex(Sub_i_1).y, entAus.Vertex(Sub_i_1).z, Snap_x, Snap_y, Snap_z)
            If Snap_x = 0 And Snap_y = 0 Then
                Return False
            Else
                Return True
            End If

        ElseIf (Tipo = 1 Or Tipo = 11) And (Tipo1 = 8 Or Tipo1 = 12 Or Tipo1 = 13 Or Tipo1 = 15) Then
            ' entAus's full line is intersected with one segment of the spline, Snap_Sub_i to
            ' Snap_Sub_i + 1.
            fCAD.Intersection3D(entDoppiaPosizioneAus.Vertex(Snap_Sub_i).x, _
                entDoppiaPosizioneAus.Vertex(Snap_Sub_i).y, entDoppiaPosizioneAus.Vertex(Snap_Sub_i).z, _
                entDoppiaPosizioneAus.Vertex(Snap_Sub_i + 1).x, _
                entDoppiaPosizioneAus.Vertex(Snap_Sub_i + 1).y, entDoppiaPosizioneAus.Vertex(Snap_Sub_i + 1).z, _
                entAus.Vertex(1).x, entAus.Vertex(1).y, entAus.Vertex(1).z, _
                entAus.Vertex(2).x, entAus.Vertex(2).y, entAus.Vertex(2).z, Snap_x, Snap_y, Snap_z) '
            If Snap_x = 0 And Snap_y = 0 Then
                Return False
            Else
                Return True
            End If

        ElseIf (Tipo1 = 1 Or Tipo1 = 11) And (Tipo = 8 Or Tipo = 12 Or Tipo = 13 Or Tipo = 15) Then
            fCAD.Intersection3D(entDoppiaPosizioneAus.Vertex(1).x, _
                entDoppiaPosizioneAus.Vertex(1).y, entDoppiaPosizioneAus.Vertex(1).z, _
                entDoppiaPosizioneAus.Vertex(2).x, entDoppiaPosizioneAus.Vertex(2).y, _
                entDoppiaPosizioneAus.Vertex(2).z, _
                entAus.Vertex(Sub_Snap).x, entAus.Vertex(Sub_Snap).y, entAus.Vertex(Sub_Snap).z, _
                entAus.Vertex(Sub_Snap + 1).x, entAus.Vertex(Sub_Snap + 1).y, entAus.Vertex(Sub_Snap + 1).z, Snap_x, Snap_y, Snap_z) '
            If Snap_x = 0 And Snap_y = 0 Then
                Return False
            Else
                Return True
            End If

        ElseIf (Tipo = 8 Or Tipo = 12 Or Tipo = 13 Or Tipo = 15) And (Tipo1 = 3 Or Tipo1 = 4) Then
            ' entAus's spline segment Sub_Snap to Sub_Snap + 1 is treated as the line, and
            ' entDoppiaPosizioneAus is the circle.
            If fCAD.intersection_line_circle(entAus.Vertex(Sub_Snap).x, entAus.Vertex(Sub_Snap).y, _
                entAus.Vertex(Sub_Snap + 1).x, entAus.Vertex(Sub_Snap + 1).y, entDoppiaPosizioneAus.Vertex(1).x, _
                entDoppiaPosizioneAus.Vertex(1).y, entDoppiaPosizioneAus.Vertex(2).x, ArrAus(2).x, _
                ArrAus(2).y, ArrAus(3).x, ArrAus(3).y) Then
                datoAus1 = Math.Sqrt(((ArrAus(2).x - ArrAus(1).x) ^ 2) + ((ArrAus(2).y - ArrAus(1).y) ^ 2))
                datoAus2 = Math.Sqrt(((ArrAus(3).x - ArrAus(1).x) ^ 2) + ((ArrAus(3).y - ArrAus(1).y) ^ 2))
                If datoAus1 <= datoAus2 Then
                    Snap_x = ArrAus(2).x
                    Snap_y = ArrAus(2).y
                Else
                    Snap_x = ArrAus(3).x
                    Snap_y = ArrAus(3).y
                End If
                ' Z averages only the segment's start vertex and the circle centre.
                Snap_z = (entAus.Vertex(Sub_Snap).z + entDoppiaPosizioneAus.Vertex(1).z) / 2
                Return True
            Else
                Return False
            End If

        ElseIf (Tipo1 = 8 Or Tipo1 = 12 Or Tipo1 = 13 Or Tipo1 = 15) And (Tipo = 3 Or Tipo = 4) Then
            ' Roles swapped: entDoppiaPosizioneAus's segment is the line and entAus is the circle.
            If fCAD.intersection_line_circle(entDoppiaPosizioneAus.Vertex(Snap_Sub_i).x, entDoppiaPosizioneAus.Vertex(Snap_Sub_i).y, _
                entDoppiaPosizioneAus.Vertex(Snap_Sub_i + 1).x, entDoppiaPosizioneAus.Vertex(Snap_Sub_i + 1).y, entAus.Vertex(1).x, _
                entAus.Vertex(1).y, entAus.Vertex(2).x, ArrAus(2).x, _
                ArrAus(2).y, ArrAus(3).x, ArrAus(3).y) Then
                datoAus1 = Math.Sqrt(((ArrAus(2).x - ArrAus(1).x) ^ 2) + ((ArrAus(2).y - ArrAus(1).y) ^ 2))
                datoAus2 = Math.Sqrt(((ArrAus(3).x - ArrAus(1).x) ^ 2) + ((ArrAus(3).y - ArrAus(1).y) ^ 2))
                If datoAus1 <= datoAus2 Then
                    Snap_x = ArrAus(2).x
                    Snap_y = ArrAus(2).y
                Else
                    Snap_x = ArrAus(3).x
                    Snap_y = ArrAus(3).y
                End If
                Snap_z = (entDoppiaPosizioneAus.Vertex(Snap_Sub_i).z + entAus.Vertex(1).z) / 2
                Return True
            Else
                Return False
            End If
        End If
    End Function

#End Region

#Region " Selezione: reset e attivo "

    ''' <summary>
    ''' ''' Reset Selezione
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ResetSelezione()

        ' Every Sel flag is cleared for the current CAD mode, and the graphics are regenerated
        ' only if something was actually selected.
        Dim Doc As CubeDoc.CubeDocument
        Doc = var_global.getActiveDocument()
        Doc.GetLayers() 'Recupera il LayerCollection
        Dim PuntiT As CubeDoc.CubePuntiTopo
        Dim Contorni As CubeDoc.CubeContorni
        Dim entGrafiche As CubeDoc.CubeEntDisPianta
        'Recupera collezione Punti e Contorni
        PuntiT = Doc.GetPuntiTopo()
        Contorni = Doc.GetContorni()
        entGrafiche = Doc.GetEntDisPianta

        Dim i As Integer
        Dim Sel As Boolean
        ' Entities, topo points and contours are only cleared in modes CAD_PIANTA, CAD_3D and 4.
        ' All three collections are walked from index 1 to GetCount.
        If var_global.ThpFinCAD = CAD_PIANTA Or var_global.ThpFinCAD = CAD_3D Or var_global.ThpFinCAD = 4 Then
            'reset selezione entità grafiche
            For i = 1 To entGrafiche.GetCount()
                Dim EntAus As CubeDoc.Types.Disegno
                EntAus = entGrafiche.EntDisPiantaByIndex(i)
                ' Sel records whether any flag was set before it was cleared. That is what decides
                ' whether the costly regeneration at the end runs.
                If EntAus.Sel = True Then Sel = True
                EntAus.Sel = False
            Next

            'reset selezione punti topografici
            For i = 1 To PuntiT.GetCount()
                Dim PointAus As CubeDoc.CubePuntoTopo
                PointAus = PuntiT.PointByIndex(i)
                If PointAus.Sel = True Then Sel = True
                PointAus.Sel = False
            Next

            'reset selezione contorni
            For i = 1 To Contorni.GetCount()
                Dim ContAus As CubeDoc.Contorno
                ContAus = Contorni.ContornoByIndex(i)
                If ContAus.Sel = True Then Sel = True
                ContAus.Sel = False
            Next
        End If

        ' In mode 2 only the profile points in EntProgSez are cleared. The loop starts at 1, so
        ' index 0 of the array is never touched.
        If var_global.ThpFinCAD = 2 Then
            'reset selezione punti profilo
            For i = 1 To EntProgSez.GetUpperBound(0)
                If EntProgSez(i).Sel = True Then Sel = True
                EntProgSez(i).Sel = False
            Next
        End If

        'effetua Rigenerazione
        If Sel Then RigeneraGrafica(False)

    End Sub

    ''' <summary>
    ''' ''' Verifica Selezione Attiva
    ''' </summary>
    ''' <param name="Flag">selezione entità su CAD della sezione</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function SelezioneAttiva(ByVal Flag As Short) As Boolean

        Dim Doc As CubeDoc.CubeDocument
        Doc = var_global.getActiveDocument()
        Doc.GetLayers() 'Recupera il LayerCollection

        Dim PuntiT As CubeDoc.CubePuntiTopo
        Dim Contorni As CubeDoc.CubeContorni
        Dim entGrafiche As CubeDoc.CubeEntDisPianta
        'Recupera collezione Punti e Contorni
        PuntiT = Doc.GetPuntiTopo()
        Contorni = Doc.GetContorni()
        entGrafiche = Doc.GetEntDisPianta
        Dim i As Integer
        ' Returns True at the first selected item of the kind Flag asks for. Flag 1 means
        ' entities, 2 topo points, 3 both, and 4 contours; all of these are checked only in
        ' CAD_PIANTA or CAD_3D. Mode 4 is not checked here.
        If var_global.ThpFinCAD = CAD_PIANTA Or var_global.ThpFinCAD = CAD_3D Then
            ' Entities are scanned one by one, while topo points and contours rely on the
            ' collections' own IsAny…Selected queries.
            If Flag = 1 Or Flag = 3 Then
                For i = 1 To entGrafiche.GetCount()
                    Dim EntAus As CubeDoc.Types.Disegno
                    EntAus = entGrafiche.EntDisPiantaByIndex(i)
                    If EntAus.Sel = True Then Return True
                Next
            End If

            If Flag = 2 Or Flag = 3 Then
                If PuntiT.IsAnyPointSelected() Then Return True
            End If

            If Flag = 4 Then
                If Contorni.IsAnyContornoSelected() Then Return True
            End If
        End If

        If var_global.ThpFinCAD = 2 Then
            If Flag = 5 Then
                ' Flag 5 checks profile points only in mode 2. As in ResetSelezione, index 0 is
                ' skipped.
                For i = 1 To EntProgSez.GetUpperBound(0)
                    If EntProgSez(i).Sel = True Then Return True
                Next
            End If
        End If

        ' Reached when nothing matched, including when Flag or the mode fits none of the cases
        ' above.
        Return False

    End Function
#End Region

    ''' <summary>
    ''' Handles one click in the 3D view, and only when ThpFinCAD = CAD_3D. With a grip active, the click
    ''' becomes the target of the move. Otherwise topo points are searched before entities, and
    ''' empty space starts a window selection.
    ''' </summary>
    Private Sub GestioneGrips3D(ByVal e As System.Windows.Forms.MouseEventArgs)
        'Gestione Selezione degli entità e Grips 3D modalita CAD
        Dim Doc As CubeDoc.CubeDocument
        Doc = var_global.getActiveDocument()
        Doc.GetLayers() 'Recupera il LayerCollection

        Dim PuntiT As CubeDoc.CubePuntiTopo
        Dim entGrafiche As CubeDoc.CubeEntDisPianta
        'Recupera collezione Punti e Contorni
        PuntiT = Doc.GetPuntiTopo()
        entGrafiche = Doc.GetEntDisPianta

        Dim Alfa As Double
        Dim Beta As Double
        Dim Teta1 As Double
        Dim Teta2 As Double
        ' AngOriz and AngVert are in gradians, 400 to a full turn, so ·π/200 converts them to
        ' radians. For example, 100 becomes π/2.
        Alfa = Math.Sin(AngOriz * Math.PI / 200)
        Beta = Math.Cos(AngOriz * Math.PI / 200)
        Teta1 = Math.Sin(AngVert * Math.PI / 200)
        Teta2 = Math.Cos(AngVert * Math.PI / 200)
        Dim PAus As co3d
        ' The screen position is projected into model space using the view distance, the two
        ' angles' sines and cosines, and the current Elevazione. The result lands in PAus.
        Call From2Dto3D(DistPtoVis, Alfa, Teta1, Beta, Teta2, ScreenToRealX3D(e.X), ScreenToRealY3D(e.Y), Elevazione, PAus.x, PAus.y, PAus.z)

        If var_global.ThpFinCAD = CAD_3D Then
            'Ho deciso quale sposto e mi sposto, modifica grips
            Dim strCmd As String
            ' Decimal commas are turned into dots so the comma can separate X from Y. With a
            ' comma-decimal culture, 12,5 and 3,25 become "12.5,3.25". Z is not sent.
            strCmd = PAus.x.ToString.Replace(",", ".") & "," & PAus.y.ToString.Replace(",", ".")
            ' TipoGrips 1–100 is an armed grip on an entity and anything above 100 is one on a
            ' topo point. In both cases MemIdSel says which item is affected. Zero or less means
            ' no grip is armed and the click is a selection.
            If TipoGrips > 0 And TipoGrips <= 100 Then
                'cambio grips di un'entità
                Call ModificaByGrips(strCmd, Me.MemIdSel, True)
            ElseIf TipoGrips > 100 Then
                Dim PointAus As CubeDoc.CubePuntoTopo
                PointAus = PuntiT.PointByIndex(Me.MemIdSel)
                'cambio grips di un punto topo
                Call ModificaByGripsPuntoTopo(strCmd, PointAus, True)
            Else
                'SELEZIONE GEOMETRIA 3D
                Dim EntTrovata As Integer
                Dim SubEntTrovata As Integer

                'Selezione Punti Topo
                Call RicercaPuntiTopo3D(e.X, e.Y, EntTrovata)
                ' One view helper is built from the current 3D view parameters and is used by both
                ' hit branches below. It is set to Nothing on every exit path.
                Dim fGraph As New Graf3D(OrigineVista3D.x, OrigineVista3D.y, OrigineVista3D.z, AngOriz, AngVert, DistPtoVis, FattScreen3D, FinX3D, FinY3D, MinX3D, MinY3D)
                If EntTrovata > 0 Then
                    'se trovato e se selezionato de-seleziono
                    Dim PointAus As CubeDoc.CubePuntoTopo
                    PointAus = PuntiT.PointByIndex(EntTrovata)
                    ' Without Shift, a click on an unselected point selects it. A click on an
                    ' already selected point may arm a grip. With Shift held, the point is
                    ' deselected instead.
                    If ShiftPress = False Then
                        If PointAus.Sel = True Then
                            If TipoGrips = 0 Then
                                ' The helper decides from the click position whether a grip of the
                                ' point was hit. It sets TipoGrips and stores the grip's base in
                                ' P1Click.
                                fGraph.CercaPuntiNotevoliPuntiTopo(EntTrovata, P1Click.x, P1Click.y, P1Click.z, TipoGrips, e.X, e.Y, PtModoRil)

                                ' When a grip is armed, the point's index is kept in MemIdSel, so
                                ' the next click enters the TipoGrips > 100 branch above.
                                If TipoGrips > 0 Then
                                    Me.MemIdSel = EntTrovata
                                    fGraph = Nothing
                                    Exit Sub
                                End If
                            End If
                            ' A second click on a selected point that arms no grip does nothing.
                            ' It also returns before Salvato is cleared.
                            fGraph = Nothing
                            Exit Sub
                        Else 'seleziono
                            PointAus.Sel = True
                            Call EvidenziaPuntoTopo(EntTrovata)
                            ' Snap points are drawn only when no command is running (VarCmdP
                            ' empty).
                            If VarCmdP = "" Then PuntiNotevoliPuntoTopo3D(EntTrovata, BufferGraphic3D)

                            ' In layouts 4 and 5 the plan view is shown as well. Its buffer is
                            ' updated and copied straight onto PicCADPianta without a full
                            ' regeneration.
                            If LayoutFin = 4 Or LayoutFin = 5 Then
                                If VarCmdP = "" Then
                                    PuntiNotevoliPuntoTopo(EntTrovata, BufferGraphicPianta)
                                    If BufferBitmapPianta Is Nothing = False Then
                                        Using gPianta As System.Drawing.Graphics = PicCADPianta.CreateGraphics()
                                            gPianta.DrawImage(BufferBitmapPianta, 0, 0)
                                        End Using
                                    End If
                                End If
                            End If
                        End If
                    Else
                        ' Shift-click on a point deselects it, drops any armed grip and redraws
                        ' everything.
                        PointAus.Sel = False
                        TipoGrips = 0
                        RigeneraGrafica(False)
                    End If
                Else
                    'SELEZIONLINEE-ENTITA' GRAFICHE
                    'Cercavo fra le linee, non ho trovato punti topo allora cerco fra le entità grafiche
                    Call SelezioneCAD3D(e.X, e.Y, EntTrovata, SubEntTrovata, 0)
                    ' No topo point was hit, so the entity search fills EntTrovata and the segment
                    ' index SubEntTrovata. A value of 0 means nothing was hit.
                    If EntTrovata > 0 Then
                        'se trovato e se selezionato de-seleziono
                        Dim EntAus As CubeDoc.Types.Disegno
                        EntAus = entGrafiche.EntDisPiantaByIndex(EntTrovata)
                        If ShiftPress = False Then
                            If EntAus.Sel = True Then
                                If TipoGrips = 0 Then
                                    ' For entities, the helper fills both P1Click and P2Click. It
                                    ' also receives CtrlPress.
                                    fGraph.CercaPuntiNotevoliEnt(EntTrovata, SubEntTrovata, TipoGrips, P1Click.x, P1Click.y, P1Click.z, P2Click.x, P2Click.y, P2Click.z, e.X, e.Y, CtrlPress)

                                    ' MemIdSub_i is stored as well, so ModificaByGrips knows which
                                    ' segment the grip belongs to.
                                    If TipoGrips > 0 Then
                                        Me.MemIdSel = EntTrovata
                                        Me.MemIdSub_i = SubEntTrovata
                                        fGraph = Nothing
                                        Exit Sub
                                    End If
                                End If
                                fGraph = Nothing
                                Exit Sub
                            Else
                                'seleziono
                                EntAus.Sel = True
                                ' Selecting an entity that belongs to a block (NumBlocco > 0)
                                ' selects the whole block through SelezionaBlocco.
                                If EntAus.NumBlocco > 0 Then Call SelezionaBlocco(entGrafiche, EntAus.NumBlocco)
                                Call EvidenziaSelezione()
                            End If
                        Else
                            ' Shift-click deselects the entity and its block, then redraws
                            ' everything. Unlike the plan handler, TipoGrips is left unchanged
                            ' here.
                            EntAus.Sel = False
                            If EntAus.NumBlocco > 0 Then Call ToglieSelezioneBlocco(entGrafiche, EntAus.NumBlocco)
                            RigeneraGrafica(False) 'ricalcolo tutto senza ricostruire
                        End If
                    Else
                        'SELEZIONE AREA
                        ' Se non lo trova (EntTrovata=0), quindi è nello spazio vuoto
                        P1Click.x = ScreenToRealX3D(e.X)
                        P1Click.y = ScreenToRealY3D(e.Y)
                        SelFin = True
                        TipoGrips = 0
                    End If
                End If
                fGraph = Nothing
                ' Reached after any selection change or window start. It marks the document as
                ' modified.
                Salvato = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Plan counterpart of GestioneGrips3D, active only when ThpFinCAD = CAD_PIANTA. Picks take Elevazione
    ''' as their Z.
    ''' </summary>
    Private Sub GestioneGrips(ByVal e As System.Windows.Forms.MouseEventArgs)
        'Gestione Selezione degli entità e Grips 2D modalita CAD

        Dim Doc As CubeDoc.CubeDocument
        Doc = var_global.getActiveDocument()
        Doc.GetLayers() 'Recupera il LayerCollection

        Dim PuntiT As CubeDoc.CubePuntiTopo
        Dim entGrafiche As CubeDoc.CubeEntDisPianta
        'Recupera collezione Punti e Contorni
        PuntiT = Doc.GetPuntiTopo()
        entGrafiche = Doc.GetEntDisPianta

        'coordinata punto
        Dim PAus As co3d
        ' In plan the click maps straight to X and Y, with Z taken from the current Elevazione.
        PAus.x = ScreenToRealX(e.X)
        PAus.y = ScreenToRealY(e.Y)
        PAus.z = Elevazione

        'Deve esserci attiva una selezione oppure bisogna avere ancora da selezionare}
        If var_global.ThpFinCAD = CAD_PIANTA Then
            'Ho deciso quale sposto e mi sposto, modifica grips 
            Dim strCmd As String
            ' Same "x.y,x.y" command format as in the 3D handler. The last argument of
            ' ModificaByGrips and ModificaByGripsPuntoTopo is False here and True in 3D.
            strCmd = PAus.x.ToString.Replace(",", ".") & "," & PAus.y.ToString.Replace(",", ".")
            ' Same TipoGrips ranges as in the 3D handler: 1–100 for entities, above 100 for topo
            ' points, and 0 or less for a new selection.
            If TipoGrips > 0 And TipoGrips <= 100 Then
                'cambio grips di un'entità
                Call ModificaByGrips(strCmd, Me.MemIdSel, False)
            ElseIf TipoGrips > 100 Then
                Dim PointAus As CubeDoc.CubePuntoTopo
                PointAus = PuntiT.PointByIndex(Me.MemIdSel)
                'cambio grips di un punto topo
                Call ModificaByGripsPuntoTopo(strCmd, PointAus, False)
            Else
                'SELEZIONE GEOMETRIA 2D
                Dim EntTrovata As Integer
                Dim SubEntTrovata As Integer

                'Selezione Punti Topo
                Call RicercaPuntiTopo2D(e.X, e.Y, EntTrovata)
                If EntTrovata > 0 Then
                    'se trovato e se selezionato de-seleziono
                    Dim PointAus As CubeDoc.CubePuntoTopo
                    PointAus = PuntiT.PointByIndex(EntTrovata)
                    If ShiftPress = False Then

                        If PointAus.Sel = True Then
                            If TipoGrips = 0 Then
                                ' A plan helper is created only when a grip search is needed. It
                                ' writes TipoGrips and the grip base into P1Click.
                                Dim FGraphPianta As New GrafPianta
                                FGraphPianta.CercaPuntiNotevoliPuntiTopo(EntTrovata, P1Click.x, P1Click.y, P1Click.z, TipoGrips, e.X, e.Y, PtModoRil)
                                If TipoGrips > 0 Then
                                    Me.MemIdSel = EntTrovata
                                    Exit Sub
                                End If
                            End If
                            Exit Sub
                        Else 'seleziono
                            PointAus.Sel = True
                            Call EvidenziaPuntoTopo(EntTrovata)
                            ' The plan buffer gets the snap points first. Layouts 4 and 5 also
                            ' update the 3D buffer and copy it onto PicCAD3D.
                            If VarCmdP = "" Then PuntiNotevoliPuntoTopo(EntTrovata, BufferGraphicPianta)
                            If LayoutFin = 4 Or LayoutFin = 5 Then
                                If VarCmdP = "" Then
                                    PuntiNotevoliPuntoTopo3D(EntTrovata, BufferGraphic3D)
                                    If BufferBitmap3D Is Nothing = False Then
                                        Using g3D As System.Drawing.Graphics = PicCAD3D.CreateGraphics()
                                            g3D.DrawImage(BufferBitmap3D, 0, 0)
                                        End Using
                                    End If
                                End If
                            End If
                        End If
                    Else
                        ' Shift-click deselects the point, clears the grip and regenerates.
                        PointAus.Sel = False
                        TipoGrips = 0
                        RigeneraGrafica(False)
                    End If
                Else
                    'SELEZIONE ENTITA' GRAFICHE
                    'Cercavo fra le linee, non ho trovato punti topo allora cerco fra le entità grafiche
                    Call SelezioneCAD(e.X, e.Y, EntTrovata, SubEntTrovata, 0)
                    If EntTrovata > 0 Then
                        'se trovato e se selezionato de-seleziono
                        Dim EntAus As CubeDoc.Types.Disegno
                        EntAus = entGrafiche.EntDisPiantaByIndex(EntTrovata)
                        If ShiftPress = False Then
                            If EntAus.Sel = True Then
                                If TipoGrips = 0 Then
                                    Dim FGraphPianta As New GrafPianta
                                    ' Entity grip search in plan. On success, both the entity
                                    ' index and the segment index are kept for the next click.
                                    FGraphPianta.CercaPuntiNotevoliEnt(EntTrovata, SubEntTrovata, TipoGrips, P1Click.x, P1Click.y, P1Click.z, P2Click.x, P2Click.y, P2Click.z, e.X, e.Y, CtrlPress)
                                    If TipoGrips > 0 Then
                                        Me.MemIdSel = EntTrovata
                                        Me.MemIdSub_i = SubEntTrovata
                                        Exit Sub
                                    End If
                                End If
                                Exit Sub
                            Else
                                'seleziono
                                EntAus.Sel = True
                                If EntAus.NumBlocco > 0 Then Call SelezionaBlocco(entGrafiche, EntAus.NumBlocco)
                                Call EvidenziaSelezione()
                            End If
                        Else
                            ' Shift-click deselects the entity and its block. TipoGrips is reset
                            ' before the redraw.
                            EntAus.Sel = False
                            TipoGrips = 0
                            If EntAus.NumBlocco > 0 Then Call ToglieSelezioneBlocco(entGrafiche, EntAus.NumBlocco)
                            RigeneraGrafica(False)
                        End If
                    Else
                        'SELEZIONE AREA
                        ' Se non lo trova (entrovato 0), quindi è nello spazio vuoto
                        P1Click = PAus
                        SelFin = True
                        TipoGrips = 0
                    End If
                End If
                ' Marks the document as modified after a selection change or window start.
                Salvato = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sends a point typed on the keyboard to the armed grip using the plan-mode flag. MemIdSel
    ''' must already be set by a mouse handler. TipoGrips 1–100 edits the entity and 101–200 edits
    ''' the topo point. Any other value, including 0, does nothing.
    ''' </summary>
    Private Sub GripsDaTastiera(ByVal StriCmd As String)
        'In cad, dopo aver portato grips per eseguire copia , sposta e ruota, ha iniziato a digitare punti per lo spostamento

        Dim Doc As CubeDoc.CubeDocument
        Doc = var_global.getActiveDocument()
        Doc.GetLayers() 'Recupera il LayerCollection

        Dim PuntiT As CubeDoc.CubePuntiTopo
        'Recupera collezione Punti e Contorni
        PuntiT = Doc.GetPuntiTopo()

        'modifica grips 
        If TipoGrips > 0 And TipoGrips <= 100 Then
            'cambio grips di un'entità
            Call ModificaByGrips(StriCmd, MemIdSel, False)
        ElseIf TipoGrips > 100 And TipoGrips <= 200 Then
            Dim PointAus As CubeDoc.CubePuntoTopo
            PointAus = PuntiT.PointByIndex(Me.MemIdSel)
            'cambio grips di un punto topo
            Call ModificaByGripsPuntoTopo(StriCmd, PointAus, False)
        End If

    End Sub

End Class

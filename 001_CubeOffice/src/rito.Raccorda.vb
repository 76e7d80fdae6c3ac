' Implements an interactive fillet: two line entities picked in turn are trimmed and joined by a
' tangent arc of a typed radius. Each call handles one input, with VarCmdS as the step counter,
' LocalVarInteger(0) and LocalVarInteger(2) carrying the picked indices between calls, and
' LblIstruz prompting for the next input. Only step 3 changes the drawing: it checks the geometry,
' writes an undo record to MemUndo, edits both segments in place, appends the arc and redraws.
' Geometric rejections reset to step 1 and clear the selections, while a non-line pick or a
' non-positive radius leaves the step unchanged so the user can retry.
Option Strict Off
Option Explicit On
Imports System.IO
Imports CubeDoc
Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm

    'Supporto di conservazione di dati interi temporanei

#Region "Fillet CAD"
    ''' <summary>
    ''' StriCmd is the editor text for the current step. entGrafiche is the collection that is read,
    ''' edited and extended.
    ''' </summary>
    Private Sub RaccordaCAD(ByVal StriCmd As String, ByVal entGrafiche As CubeEntDisPianta)
        'Prende i parametri per eseguire il comando Arco dalla Stringa scritta sull'Editor per la inserisce 
        'nella collezione degli elementi grafici di cui costruisce anche la Grafica

        Dim P3Click As Types.co3d
        Dim tipo As Short, Numero As Integer, pt As Integer

        ' Step 1: a pick that hits no entity (Numero not above 0) leaves the step unchanged and
        ' shows no message.
        If VarCmdS = 1 Then
            If SelezionaSingolaEntCAD(entGrafiche, StriCmd, tipo, Numero, pt, P3Click) Then
                P1Click = P3Click
                If Numero > 0 Then
                    With entGrafiche.EntDisPiantaByIndex(Numero)
                        If .Tipo <> CubeDoc.Types.EntityTypeEnum.Line Then
                            MessageBox.Show(MsgLoader.GetMsg(1775), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            Exit Sub
                        End If
                        ' The index must survive until the call for step 3, so it is kept in the
                        ' shared integer store rather than in a local.
                        LocalVarInteger(0) = Numero 'Posizione nella collezione entGrafiche
                        .Sel = True : EvidenziaSelezione()
                        VarCmdS = 2 '"Estremo di svincolo secondo segmento:"
                        LblIstruz.Text = MsgLoader.GetMsg(1776)
                    End With
                End If
            End If
        ElseIf VarCmdS = 2 Then
            ' Step 2 repeats the check of step 1 for the second segment. The same entity can be
            ' picked again, and that case is only caught later as a degenerate angle.
            If SelezionaSingolaEntCAD(entGrafiche, StriCmd, tipo, Numero, pt, P3Click) Then
                P2Click = P3Click
                If Numero > 0 Then
                    With entGrafiche.EntDisPiantaByIndex(Numero)
                        If .Tipo <> CubeDoc.Types.EntityTypeEnum.Line Then
                            MessageBox.Show(MsgLoader.GetMsg(1775), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            Exit Sub
                        End If
                        LocalVarInteger(2) = Numero 'Posizione nella collezione entGrafiche
                        .Sel = True : EvidenziaSelezione()
                        VarCmdS = 3 '"Specifica il raggio:"
                        LblIstruz.Text = MsgLoader.GetMsg(1777)
                    End With
                End If
            End If
        ElseIf VarCmdS = 3 Then
            Dim StriRad As String = ""
            Dim raggio As Double

            'Analizza la stringa inserita per ricavare il raggio
            EstraiCoordinate(StriCmd, P3Click, tipo, raggio, StriRad)

            ' The radius divides nothing here, but zero or negative values would give a zero or
            ' inverted tangent length below.
            If raggio <= 0.0# Then
                MessageBox.Show(MsgLoader.GetMsg(1778), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If

            ' These are the live entities. The vertex assignments further down change the drawing
            ' directly.
            Dim Segm1 As Types.Disegno = entGrafiche.EntDisPiantaByIndex(LocalVarInteger(0))
            Dim Segm2 As Types.Disegno = entGrafiche.EntDisPiantaByIndex(LocalVarInteger(2))

            Dim V(4) As Types.co2d
            V(0).x = Segm1.Vertex(1).x : V(0).y = Segm1.Vertex(1).y
            V(1).x = Segm1.Vertex(2).x : V(1).y = Segm1.Vertex(2).y
            V(2).x = Segm2.Vertex(1).x : V(2).y = Segm2.Vertex(1).y
            V(3).x = Segm2.Vertex(2).x : V(3).y = Segm2.Vertex(2).y

            ' A zero-length segment has no direction, so neither the intersection nor the azimuths
            ' would be defined.
            If (V(1).x = V(0).x And V(1).y = V(0).y) Or (V(3).x = V(2).x And V(3).y = V(2).y) Then
                MessageBox.Show(MsgLoader.GetMsg(1779), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                VarCmdS = 1 : LblIstruz.Text = MsgLoader.GetMsg(1234)
                Segm1.Sel = False : Segm2.Sel = False : Exit Sub
            End If
            'INTERSECZIONE
            fCAD.intersection(V(0).x, V(0).y, V(1).x, V(1).y, V(2).x, V(2).y, V(3).x, V(3).y, V(4).x, V(4).y)

            Dim a1 As Double
            Dim a2 As Double
            Dim di1 As Double
            Dim di2 As Double

            'intersezione degenere
            If V(4).x = 0 And V(4).y = 0 Then
                ' An intersection result of exactly (0,0) is treated as "no intersection", so
                ' lines that really meet at the origin are rejected too.
                MessageBox.Show(MsgLoader.GetMsg(1780), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                VarCmdS = 1 : LblIstruz.Text = MsgLoader.GetMsg(1234)
                Segm1.Sel = False : Segm2.Sel = False : Exit Sub
            End If

            Dim dX As Double
            Dim dY As Double

            'Trova la congiunzione dell'inizio
            dX = V(4).x - V(0).x : dY = V(4).y - V(0).y
            di1 = Math.Sqrt((dX * dX) + (dY * dY))

            dX = V(4).x - V(1).x : dY = V(4).y - V(1).y
            di2 = Math.Sqrt((dX * dX) + (dY * dY))

            ' For each segment, the endpoint farther from the corner is kept in V(0) or V(2) as
            ' the fixed end. The near end is the one that gets trimmed.
            If di2 > di1 Then
                V(0).x = V(1).x : V(0).y = V(1).y
            End If

            'Trova la congiunzione del secondo segmento
            dX = V(4).x - V(2).x : dY = V(4).y - V(2).y
            di1 = Math.Sqrt((dX * dX) + (dY * dY))

            dX = V(4).x - V(3).x : dY = V(4).y - V(3).y
            di2 = Math.Sqrt((dX * dX) + (dY * dY))

            If di2 > di1 Then
                V(2).x = V(3).x : V(2).y = V(3).y
            End If

            ' Directions run from the corner toward the kept ends. x uses sine and y uses cosine
            ' throughout, so the same convention rebuilds points further down.
            dX = V(0).x - V(4).x : dY = V(0).y - V(4).y
            fCAD.Azimut(dX, dY, a1)

            dX = V(2).x - V(4).x : dY = V(2).y - V(4).y
            fCAD.Azimut(dX, dY, a2)

            Dim ang As Double = a2 - a1

            ' Folds the difference into 0..π, so ang is the interior angle between the two legs
            ' whatever order they were picked in.
            If ang < 0 Then ang = 6.283185307179586 + ang   'corregge gli angoli negativi
            If ang > 3.141592653589793 Then ang = 6.283185307179586 - ang  'con inclinazione maggiore di 180 gradi

            ' Parallel or collinear legs (0 or π) admit no tangent circle, and sin(ang/2)=0 would
            ' also zero the divisor below.
            If ang = 3.141592653589793 Or ang = 0 Or ang = 6.283185307179586 Then
                MessageBox.Show(MsgLoader.GetMsg(1780), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                VarCmdS = 1 : LblIstruz.Text = MsgLoader.GetMsg(1234)
                Segm1.Sel = False : Segm2.Sel = False : Exit Sub
            End If

            ' d is the distance from the corner to the arc centre along the bisector. For
            ' perpendicular legs and radius 2: d = 2/sin(45°) ≈ 2.828.
            Dim d As Double = raggio / Math.Sin(ang / 2.0#)

            If a1 > a2 Then
                di1 = a2
            End If
            If a1 < a2 Then
                di1 = a1
            End If

            Dim Cen As Types.co2d

            ' The bisector starts from the smaller azimuth. When the raw gap exceeds π, the
            ' interior angle wraps through zero, so the half angle is subtracted instead of added.
            If Math.Abs(a1 - a2) > 3.141592653589793 Then
                Cen.x = V(4).x + (d * Math.Sin(di1 - (ang / 2)))
                Cen.y = V(4).y + (d * Math.Cos(di1 - (ang / 2)))
            Else
                Cen.x = V(4).x + (d * Math.Sin(di1 + (ang / 2)))
                Cen.y = V(4).y + (d * Math.Cos(di1 + (ang / 2)))
            End If

            ' dd is the tangent length from the corner to each tangent point. In the example,
            ' sqrt(8 − 4) = 2.
            Dim dd As Double = Math.Sqrt((d * d) - (raggio * raggio))

            dX = V(4).x - V(0).x : dY = V(4).y - V(0).y
            fCAD.Azimut(dX, dY, a1)
            di1 = Math.Sqrt((dX * dX) + (dY * dY))

            dX = V(4).x - V(2).x : dY = V(4).y - V(2).y
            fCAD.Azimut(dX, dY, a2)
            di2 = Math.Sqrt((dX * dX) + (dY * dY))

            ' Each leg becomes the distance from its kept end to its tangent point. A 10-unit leg
            ' in the example shrinks to 8.
            di1 = di1 - dd
            di2 = di2 - dd

            ' A tangent point beyond the kept end means the radius is too large for that segment.
            If di1 <= 0 Or di2 <= 0 Then
                MessageBox.Show(MsgLoader.GetMsg(1781), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                VarCmdS = 1 : LblIstruz.Text = MsgLoader.GetMsg(1234)
                Segm1.Sel = False : Segm2.Sel = False : Exit Sub
            End If

            ' The undo record starts with operation code 29 and ThpFinCAD, then skips 4 bytes
            ' before the two original segments are stored.
            ReindirFileUndo()
            MemUndo.Write(CType(29, Short))
            MemUndo.Write(ThpFinCAD)
            MemUndo.Seek(4, SeekOrigin.Current)

            Dim PosUndo As Integer = 0
            MemorizzaDatiUndoCAD(PosUndo, Segm1, LocalVarInteger(0))
            MemorizzaDatiUndoCAD(PosUndo, Segm2, LocalVarInteger(2))

            Dim i As Integer = entGrafiche.GetCount()
            MemUndo.Write(i)

            ' Writes the final PosUndo, advanced by both MemorizzaDatiUndoCAD calls, at byte
            ' offset 4 after the count taken before the arc is added.
            MemUndo.Seek(4, SeekOrigin.Begin)
            MemUndo.Write(PosUndo)
            MemUndo.Close()

            'Accorcia i segmenti
            Segm1.Vertex(1).x = V(0).x : Segm1.Vertex(1).y = V(0).y
            ' Each segment now runs from its kept end to its tangent point, rebuilt along the
            ' azimuth toward the corner.
            Segm1.Vertex(2).x = V(0).x + (di1 * Math.Sin(a1))
            Segm1.Vertex(2).y = V(0).y + (di1 * Math.Cos(a1))
            Segm2.Vertex(1).x = V(2).x : Segm2.Vertex(1).y = V(2).y
            Segm2.Vertex(2).x = V(2).x + (di2 * Math.Sin(a2))
            Segm2.Vertex(2).y = V(2).y + (di2 * Math.Cos(a2))

            Dim nPt As Integer = entGrafiche.GetCount()
            nPt = nPt + 1

            ' The arc stores its centre in Vertex(1) and radius, start angle and sweep in
            ' Vertex(2). Its elevation is copied from the first segment.
            Dim Arco As Types.Disegno = entGrafiche.AddNewEntityOfType(CubeDoc.Types.EntityTypeEnum.Arc)
            ReDim Arco.Vertex(2)
            Arco.Tipo = 4
            Arco.Vertex(1).x = Cen.x : Arco.Vertex(1).y = Cen.y
            Arco.Vertex(1).z = Segm1.Vertex(1).z
            ' Both tangent-point angles are measured from the centre and converted with
            ' AzimutToDirez before becoming start and sweep.
            Arco.Vertex(2).x = raggio
            dX = Segm1.Vertex(2).x - Cen.x
            dY = Segm1.Vertex(2).y - Cen.y
            fCAD.Azimut(dX, dY, a1)
            fCAD.AzimutToDirez(a1)

            dX = Segm2.Vertex(2).x - Cen.x
            dY = Segm2.Vertex(2).y - Cen.y
            fCAD.Azimut(dX, dY, a2)
            fCAD.AzimutToDirez(a2)

            Arco.Vertex(2).y = a1
            ' A difference of zero or less is wrapped by adding 2π, so the sweep lies in (0, 2π].
            If a2 - a1 > 0 Then
                Arco.Vertex(2).z = a2 - a1
            Else
                Arco.Vertex(2).z = 6.283185307179586 + (a2 - a1)
            End If
            ' A sweep above π would draw the long way round. Shifting the start by the sweep and
            ' taking the complement keeps the short arc between the tangent points.
            If Arco.Vertex(2).z > 3.141592653589793 Then
                Arco.Vertex(2).y = Arco.Vertex(2).y + Arco.Vertex(2).z 'sposta Vertex(2).y di Arco.Vertex(2).z
                Arco.Vertex(2).z = 6.283185307179586 - Arco.Vertex(2).z
            End If
            Arco.Colore = Segm1.Colore : Arco.TipoLin = Segm1.TipoLin
            Arco.Spessore = Segm1.Spessore : Arco.Layer = Segm1.Layer
            Arco.Num = 2 'Totale dei vertici

            ' Clearing the flags before RigeneraGrafica redraws both segments unhighlighted. The
            ' command then returns to step 1, ready for another fillet.
            Segm1.Sel = False : Segm2.Sel = False
            RigeneraGrafica(False)

            VarCmdS = 1 : LblIstruz.Text = MsgLoader.GetMsg(1234)
        End If
    End Sub

#End Region

End Class

Imports System.IO

Namespace Global.TriVinc

    ''' <summary>
    ''' Triangolazione vincolata (TIN) dei punti di un contorno, come la usa rito.TriangolaPunti.
    ''' I punti sono VXC/VYC/VZC(1..n), l'indice 0 non e' usato. PTC elenca indici di punti a catene:
    ''' prima il contorno esterno (PTC(1..N_pt_topo), chiuso), poi le catene di esclusione con le
    ''' lunghezze di PuntiRemove(1..), poi le linee di vincolo con le lunghezze di CorrectVxC(1..).
    ''' I lati del contorno e delle linee di vincolo sono lati della triangolazione (cigli); i
    ''' triangoli fuori dal contorno si tolgono. Le catene di esclusione non fanno ciglio: i punti
    ''' dentro le prime NumAnelli (gli anelli) restano fuori e si tolgono i triangoli che hanno tutti e
    ''' tre i vertici sulla stessa catena (piccole superfici intercise).
    ''' Il risultato e' in VX/VY/VZ a tre vertici per triangolo (senso antiorario) dall'indice 1.
    ''' Restituisce True se ha prodotto triangoli; i problemi incontrati vanno in FileLog e
    ''' accendono ErroreTri.
    ''' </summary>
    Public Class ClassTri

        ''' <summary>
        ''' Written only when at least one message was logged and the path is not empty; write
        ''' errors are ignored.
        ''' </summary>
        Public FileLog As String = ""
        ''' <summary>
        ''' Set to True by every Log call; TriangolaPunti never sets it back to False.
        ''' </summary>
        Public ErroreTri As Boolean
        ' quante catene di PuntiRemove, dalla prima, sono anelli; le altre sono polilinee chiuse
        Public NumAnelli As Integer = Integer.MaxValue

        ''' <summary>
        ''' Reports 0 at the start, up to 60 while points are inserted, 60 to 90 while edges are
        ''' imposed, and 100 at the end.
        ''' </summary>
        Public Event ProgBar(ByVal BarValue As Short)

        ''' <summary>
        ''' Indices 1..n are the input points, and n+1, n+2 and 0 are the three supertriangle
        ''' vertices.
        ''' </summary>
        Private px(), py() As Double          ' coordinate ridotte all'origine del riquadro
        Private nPti As Integer               ' punti veri; nPti, nPti+1, nPti+2 = supertriangolo
        ''' <summary>
        ''' tri, vivo, cX, cY and cR are parallel lists with one entry per triangle. Dead triangles
        ''' keep their entries until Compatta removes them.
        ''' </summary>
        Private tri As List(Of Integer())
        Private vivo As List(Of Boolean)
        ''' <summary>
        ''' cR holds the squared radius, so it is compared with squared distances and no square root
        ''' is needed.
        ''' </summary>
        Private cX, cY, cR As List(Of Double) ' cerchio circoscritto
        ''' <summary>
        ''' Keys from ChiaveLato for edges already imposed; a later constraint line that crosses one
        ''' of them is refused.
        ''' </summary>
        Private vincoli As HashSet(Of Long)
        ''' <summary>
        ''' Tolerance in squared length units, scaled to the size of the bounding box.
        ''' </summary>
        Private eps As Double
        Private righeLog As List(Of String)

        ''' <summary>
        ''' The steps must run in this order. The constraint step needs every point already
        ''' inserted, because ImponeLato splits an edge only at points that are present in the mesh.
        ''' </summary>
        Public Function TriangolaPunti(ByVal VXC() As Double, ByVal VYC() As Double, ByVal VZC() As Double,
                                       ByVal PTC() As Integer, ByVal N_pt_topo As Integer,
                                       ByVal PuntiRemove() As Integer, ByVal CorrectVxC() As Integer,
                                       ByRef VX() As Double, ByRef VY() As Double, ByRef VZ() As Double,
                                       ByVal Opzioni As Integer) As Boolean
            righeLog = New List(Of String)
            ' Index 0 is unused, so n is the number of points, and fewer than three cannot form a
            ' triangle.
            Dim n As Integer = VXC.GetUpperBound(0)
            ' The outputs are reset first, so an early return leaves them with no triangles.
            ReDim VX(0) : ReDim VY(0) : ReDim VZ(0)
            If n < 3 Then
                Log("Punti insufficienti per la triangolazione: " & n.ToString)
                ScriveLog()
                Return False
            End If
            RaiseEvent ProgBar(0)

            ' coordinate riportate vicino all'origine: i test sul cerchio restano precisi anche con
            ' coordinate cartografiche
            Dim minX As Double = Double.MaxValue, minY As Double = Double.MaxValue
            Dim maxX As Double = Double.MinValue, maxY As Double = Double.MinValue
            For i As Integer = 1 To n
                minX = Math.Min(minX, VXC(i)) : maxX = Math.Max(maxX, VXC(i))
                minY = Math.Min(minY, VYC(i)) : maxY = Math.Max(maxY, VYC(i))
            Next
            ' lato is the larger side of the bounding box, with a floor so that coincident points
            ' do not give zero. For example, lato = 1000 gives eps = 1000² × 1e-12 = 1e-6.
            Dim lato As Double = Math.Max(Math.Max(maxX - minX, maxY - minY), 0.000001)
            eps = lato * lato * 0.000000000001

            ' punti doppi: il secondo rimanda al primo
            nPti = n
            ReDim px(n + 2), py(n + 2)
            ' mappa(i) is the first point with the same rounded coordinates. Each chain index
            ' passes through it, so duplicates become one vertex.
            Dim mappa(n) As Integer
            Dim visti As New Dictionary(Of String, Integer)
            For i As Integer = 1 To n
                px(i) = VXC(i) - minX : py(i) = VYC(i) - minY
                ' Rounding the relative coordinates to 6 decimals merges points closer than about
                ' 5e-7. For example, x = 10.0000001 and x = 10.0000004 both give the key part 10.
                Dim chiave As String = Math.Round(px(i), 6).ToString("R") & ";" & Math.Round(py(i), 6).ToString("R")
                If visti.ContainsKey(chiave) Then
                    mappa(i) = visti(chiave)
                    Log("Punto " & i.ToString & " coincidente con il punto " & mappa(i).ToString & ": ignorato")
                Else
                    visti.Add(chiave, i)
                    mappa(i) = i
                End If
            Next

            ' supertriangolo e inserimento incrementale (Bowyer-Watson)
            px(n + 1) = -20 * lato : py(n + 1) = -20 * lato
            px(n + 2) = 40 * lato : py(n + 2) = -20 * lato
            px(0) = 0 : py(0) = 0
            tri = New List(Of Integer()) : vivo = New List(Of Boolean)
            cX = New List(Of Double) : cY = New List(Of Double) : cR = New List(Of Double)
            ' il terzo vertice del supertriangolo va nell'indice 0, che i punti non usano
            px(0) = -20 * lato : py(0) = 40 * lato
            ' This relies on px(0) and py(0) having already been set to the third vertex.
            AggiungeTriangolo(n + 1, n + 2, 0)

            ' catene di PTC
            Dim catene As New List(Of Integer())
            Dim esclusioni As New List(Of Integer())
            Dim anelli As New List(Of Integer())
            Dim pos As Integer = 1
            ' pos is passed ByRef, so each chain starts where the previous one ended. For example,
            ' with N_pt_topo = 5 and PuntiRemove(1) = 4, the first exclusion reads PTC(6..9).
            Dim contorno As Integer() = LeggeCatena(PTC, pos, N_pt_topo, mappa)
            If PuntiRemove IsNot Nothing Then
                For k As Integer = 1 To PuntiRemove.GetUpperBound(0)
                    esclusioni.Add(LeggeCatena(PTC, pos, PuntiRemove(k), mappa))
                    ' With the default NumAnelli, every exclusion chain is also a ring. anelli
                    ' holds the same arrays as esclusioni.
                    If k <= NumAnelli Then anelli.Add(esclusioni(k - 1))
                Next
            End If
            If CorrectVxC IsNot Nothing Then
                For k As Integer = 1 To CorrectVxC.GetUpperBound(0)
                    catene.Add(LeggeCatena(PTC, pos, CorrectVxC(k), mappa))
                Next
            End If

            ' i punti dentro un anello di esclusione restano fuori dalla triangolazione
            For i As Integer = 1 To n
                ' Only the first point of each duplicate group is inserted. A point is skipped
                ' when it lies inside a ring it is not a vertex of, so the ring vertices
                ' themselves stay in the mesh.
                If mappa(i) = i AndAlso Not anelli.Exists(Function(e) Array.IndexOf(e, i) < 0 AndAlso DentroPoligono(e, px(i), py(i))) Then InseriscePunto(i)
                ' For example, i = 400 with n = 1000 reports 60 × 400 \ 1000 = 24.
                If i Mod 200 = 0 Then RaiseEvent ProgBar(CShort(60 * i \ n))
            Next
            RaiseEvent ProgBar(60)

            ' lati vincolati: contorno (chiuso) e linee di vincolo
            vincoli = New HashSet(Of Long)
            If contorno.Length >= 2 Then
                For k As Integer = 0 To contorno.Length - 1
                    ' The closing edge joins the last vertex to the first. If the chain already
                    ' ends with its first point, that pair is equal and ImponeLato returns at
                    ' once.
                    ImponeLato(contorno(k), contorno((k + 1) Mod contorno.Length))
                Next
            End If
            For c As Integer = 0 To catene.Count - 1
                For k As Integer = 0 To catene(c).Length - 2
                    ' Constraint lines are open: no edge joins their ends.
                    ImponeLato(catene(c)(k), catene(c)(k + 1))
                Next
                ' For example, after 2 of 4 chains this reports 60 + 60 \ 4 = 75.
                RaiseEvent ProgBar(CShort(60 + 30 * (c + 1) \ catene.Count))
            Next
            RaiseEvent ProgBar(90)

            ' triangoli da tenere
            Dim uscita As New List(Of Integer())
            For t As Integer = 0 To tri.Count - 1
                If Not vivo(t) Then Continue For
                Dim v As Integer() = tri(t)
                ' Vertex 0 and, on the next line, n+1 and n+2 are supertriangle vertices, so any
                ' triangle touching them is discarded.
                If v(0) < 1 OrElse v(1) < 1 OrElse v(2) < 1 Then Continue For
                If v(0) > n OrElse v(1) > n OrElse v(2) > n Then Continue For
                ' With fewer than three contour vertices there is no area test, and every triangle
                ' that survives the other checks is kept.
                If contorno.Length >= 3 Then
                    Dim gx As Double = (px(v(0)) + px(v(1)) + px(v(2))) / 3
                    Dim gy As Double = (py(v(0)) + py(v(1)) + py(v(2))) / 3
                    If Not DentroPoligono(contorno, gx, gy) Then Continue For
                End If
                Dim escluso As Boolean = False
                For Each e As Integer() In esclusioni
                    ' A triangle is dropped only when all three vertices lie on one exclusion
                    ' chain. A triangle spanning two chains stays.
                    If Array.IndexOf(e, v(0)) >= 0 AndAlso Array.IndexOf(e, v(1)) >= 0 AndAlso Array.IndexOf(e, v(2)) >= 0 Then
                        escluso = True : Exit For
                    End If
                Next
                If escluso Then Continue For
                ' Nearly collinear triangles are dropped because their area is within the
                ' tolerance.
                If Math.Abs(Orient(v(0), v(1), v(2))) <= eps Then Continue For
                uscita.Add(v)
            Next

            ' Triangle t fills indices 3t+1 to 3t+3, and index 0 stays empty. The coordinates come
            ' from the original inputs, not the shifted ones.
            ReDim VX(uscita.Count * 3), VY(uscita.Count * 3), VZ(uscita.Count * 3)
            For t As Integer = 0 To uscita.Count - 1
                For j As Integer = 0 To 2
                    Dim i As Integer = uscita(t)(j)
                    VX(t * 3 + j + 1) = VXC(i) : VY(t * 3 + j + 1) = VYC(i) : VZ(t * 3 + j + 1) = VZC(i)
                Next
            Next
            RaiseEvent ProgBar(100)

            If uscita.Count = 0 Then Log("Nessun triangolo generato")
            ScriveLog()
            Return uscita.Count > 0
        End Function

#Region "Procedure private"

        ''' <summary>
        ''' Every message also marks the run as having an error, including warnings such as ignored
        ''' duplicates.
        ''' </summary>
        Private Sub Log(ByVal testo As String)
            righeLog.Add(testo)
            ErroreTri = True
        End Sub

        Private Sub ScriveLog()
            If righeLog.Count = 0 OrElse String.IsNullOrEmpty(FileLog) Then Exit Sub
            Try
                ' Replaces the whole file with this run's messages.
                File.WriteAllLines(FileLog, righeLog.ToArray)
            Catch ex As Exception
            End Try
        End Sub

        ' Legge quanti indici dalla posizione pos di PTC (avanzando pos); salta gli indici nulli o
        ' fuori dai punti e le ripetizioni consecutive.
        Private Function LeggeCatena(ByVal PTC() As Integer, ByRef pos As Integer, ByVal quanti As Integer, ByVal mappa() As Integer) As Integer()
            ' An invalid index still uses up its position in PTC. Indices are mapped before the
            ' comparison, so consecutive coincident points collapse: 3, 3, 5 gives {3, 5}.
            Dim lista As New List(Of Integer)
            For k As Integer = 1 To quanti
                If pos > PTC.GetUpperBound(0) Then
                    Log("Catena di vertici incompleta alla posizione " & pos.ToString)
                    Exit For
                End If
                Dim i As Integer = PTC(pos)
                pos += 1
                If i < 1 OrElse i > nPti Then
                    Log("Vertice di catena senza punto (posizione " & (pos - 1).ToString & ")")
                    Continue For
                End If
                i = mappa(i)
                If lista.Count = 0 OrElse lista(lista.Count - 1) <> i Then lista.Add(i)
            Next
            ' una catena chiusa ripete il primo punto in fondo: per il contorno il lato di chiusura e'
            ' gia' implicito
            Return lista.ToArray
        End Function

        Private Function Orient(ByVal a As Integer, ByVal b As Integer, ByVal c As Integer) As Double
            ' Twice the signed area: it is positive when c lies to the left of a→b, that is,
            ' counterclockwise.
            Return (px(b) - px(a)) * (py(c) - py(a)) - (py(b) - py(a)) * (px(c) - px(a))
        End Function

        Private Sub AggiungeTriangolo(ByVal a As Integer, ByVal b As Integer, ByVal c As Integer)
            ' Swapping b and c makes every stored triangle counterclockwise, which later code
            ' relies on.
            If Orient(a, b, c) < 0 Then
                Dim s As Integer = b : b = c : c = s
            End If
            tri.Add(New Integer() {a, b, c})
            vivo.Add(True)
            Dim ax As Double = px(a), ay As Double = py(a)
            Dim bx As Double = px(b) - ax, by As Double = py(b) - ay
            Dim qx As Double = px(c) - ax, qy As Double = py(c) - ay
            Dim d As Double = 2 * (bx * qy - by * qx)
            ' For collinear vertices, a centre at a and a radius of MaxValue make NelCerchio true
            ' for any point, so such a triangle is removed by the next insertion.
            If d = 0 Then
                cX.Add(ax) : cY.Add(ay) : cR.Add(Double.MaxValue)
                Exit Sub
            End If
            ' The circumcentre is found relative to a to limit rounding. ux and uy are its offset
            ' from a.
            Dim ux As Double = (qy * (bx * bx + by * by) - by * (qx * qx + qy * qy)) / d
            Dim uy As Double = (bx * (qx * qx + qy * qy) - qx * (bx * bx + by * by)) / d
            cX.Add(ax + ux) : cY.Add(ay + uy) : cR.Add(ux * ux + uy * uy)
        End Sub

        Private Function NelCerchio(ByVal t As Integer, ByVal x As Double, ByVal y As Double) As Boolean
            Dim dx As Double = x - cX(t), dy As Double = y - cY(t)
            ' The eps margin makes the test strict, so a point on the circle (cocircular) does not
            ' invalidate the triangle.
            Return dx * dx + dy * dy < cR(t) - eps
        End Function

        ''' <summary>
        ''' The key does not depend on order, so a-b and b-a match. Keys stay distinct while indices
        ''' are below 100000000.
        ''' </summary>
        Private Shared Function ChiaveLato(ByVal a As Integer, ByVal b As Integer) As Long
            If a > b Then Return CLng(b) * 100000000L + a
            Return CLng(a) * 100000000L + b
        End Function

        ''' <summary>
        ''' Every live triangle whose circumcircle contains p is killed, and a fan of new triangles
        ''' joins p to the edges of the resulting cavity. Each insertion scans every triangle.
        ''' </summary>
        Private Sub InseriscePunto(ByVal p As Integer)
            Dim lati As New Dictionary(Of Long, Integer())
            For t As Integer = 0 To tri.Count - 1
                If vivo(t) AndAlso NelCerchio(t, px(p), py(p)) Then
                    vivo(t) = False
                    Dim v As Integer() = tri(t)
                    For j As Integer = 0 To 2
                        Dim a As Integer = v(j), b As Integer = v((j + 1) Mod 3)
                        Dim k As Long = ChiaveLato(a, b)
                        ' An edge shared by two killed triangles is seen twice and cancels, so
                        ' only the cavity boundary remains.
                        If lati.ContainsKey(k) Then lati.Remove(k) Else lati.Add(k, New Integer() {a, b})
                    Next
                End If
            Next
            For Each l As Integer() In lati.Values
                AggiungeTriangolo(l(0), l(1), p)
            Next
            Compatta()
        End Sub

        Private Sub Compatta()
            ' Compaction runs only when there are at least 64 triangles and at least half are
            ' dead. It renumbers triangles, so triangle indices must not be kept across the call.
            If tri.Count < 64 Then Exit Sub
            Dim morti As Integer = 0
            For t As Integer = 0 To vivo.Count - 1
                If Not vivo(t) Then morti += 1
            Next
            If morti * 2 < tri.Count Then Exit Sub
            ' Walking backward keeps RemoveAt from shifting entries that have not been visited
            ' yet.
            For t As Integer = tri.Count - 1 To 0 Step -1
                If Not vivo(t) Then
                    tri.RemoveAt(t) : vivo.RemoveAt(t) : cX.RemoveAt(t) : cY.RemoveAt(t) : cR.RemoveAt(t)
                End If
            Next
        End Sub

        ''' <summary>
        ''' When a = b this tells whether the point is a vertex of any live triangle, that is,
        ''' whether it was inserted.
        ''' </summary>
        Private Function EsisteLato(ByVal a As Integer, ByVal b As Integer) As Boolean
            For t As Integer = 0 To tri.Count - 1
                If vivo(t) Then
                    Dim v As Integer() = tri(t)
                    If Array.IndexOf(v, a) >= 0 AndAlso Array.IndexOf(v, b) >= 0 Then Return True
                End If
            Next
            Return False
        End Function

        ' Il lato a-b diventa lato della triangolazione; un punto allineato sul lato lo spezza.
        Private Sub ImponeLato(ByVal a As Integer, ByVal b As Integer)
            If a = b Then Exit Sub
            Dim dx As Double = px(b) - px(a), dy As Double = py(b) - py(a)
            Dim l2 As Double = dx * dx + dy * dy
            Dim inMezzo As Integer = 0, tMin As Double = 1
            For i As Integer = 1 To nPti
                If i = a OrElse i = b Then Continue For
                ' This uses a looser collinearity tolerance. t is the position along a→b, from 0
                ' to 1. The point nearest a wins; for example, with points at t = 0.4 and t = 0.7,
                ' the one at 0.4 is chosen and the recursion then finds 0.7.
                If Math.Abs(Orient(a, b, i)) <= eps * 100 Then
                    Dim t As Double = ((px(i) - px(a)) * dx + (py(i) - py(a)) * dy) / l2
                    ' EsisteLato(i, i) excludes duplicates and points left out inside rings.
                    If t > 0.000000001 AndAlso t < tMin - 0.000000001 AndAlso EsisteLato(i, i) Then
                        tMin = t : inMezzo = i
                    End If
                End If
            Next
            If inMezzo > 0 Then
                ImponeLato(a, inMezzo)
                ImponeLato(inMezzo, b)
                Exit Sub
            End If
            ' The edge already exists, so it only needs recording as imposed.
            If EsisteLato(a, b) Then
                vincoli.Add(ChiaveLato(a, b))
                Exit Sub
            End If

            ' triangoli attraversati dal lato: li tolgo e ritriangolo le due parti
            Dim tolti As New List(Of Integer)
            For t As Integer = 0 To tri.Count - 1
                If Not vivo(t) Then Continue For
                Dim v As Integer() = tri(t)
                For j As Integer = 0 To 2
                    Dim u As Integer = v(j), w As Integer = v((j + 1) Mod 3)
                    If u = a OrElse u = b OrElse w = a OrElse w = b Then Continue For
                    ' Both products are strictly negative only when edge u-w properly crosses a-b.
                    ' Edges touching a or b were skipped just above.
                    If Orient(a, b, u) * Orient(a, b, w) < 0 AndAlso Orient(u, w, a) * Orient(u, w, b) < 0 Then
                        If vincoli.Contains(ChiaveLato(u, w)) Then
                            Log("Linea di vincolo " & a.ToString & "-" & b.ToString & " incrocia il vincolo " & u.ToString & "-" & w.ToString & ": ignorata")
                            Exit Sub
                        End If
                        tolti.Add(t)
                        Exit For
                    End If
                Next
            Next
            If tolti.Count = 0 Then
                Log("Linea di vincolo " & a.ToString & "-" & b.ToString & " non inseribile")
                Exit Sub
            End If

            ' bordo della cavita'
            Dim lati As New Dictionary(Of Long, Integer())
            ' The cavity boundary is found as in InseriscePunto. Normally it is one polygon
            ' through a and b.
            For Each t As Integer In tolti
                Dim v As Integer() = tri(t)
                For j As Integer = 0 To 2
                    Dim k As Long = ChiaveLato(v(j), v((j + 1) Mod 3))
                    If lati.ContainsKey(k) Then lati.Remove(k) Else lati.Add(k, New Integer() {v(j), v((j + 1) Mod 3)})
                Next
            Next
            Dim vicini As New Dictionary(Of Integer, List(Of Integer))
            For Each l As Integer() In lati.Values
                For j As Integer = 0 To 1
                    If Not vicini.ContainsKey(l(j)) Then vicini.Add(l(j), New List(Of Integer))
                    vicini(l(j)).Add(l(1 - j))
                Next
            Next
            ' a must have exactly two boundary neighbours, one on each side of the line.
            If Not vicini.ContainsKey(a) OrElse vicini(a).Count <> 2 Then
                Log("Linea di vincolo " & a.ToString & "-" & b.ToString & " non inseribile")
                Exit Sub
            End If
            Dim sinistra As New List(Of Integer), destra As New List(Of Integer)
            For Each primo As Integer In vicini(a)
                Dim catena As New List(Of Integer)
                Dim prec As Integer = a, corr As Integer = primo
                Do While corr <> b
                    catena.Add(corr)
                    ' The length limit stops the walk if the boundary forms a loop that never
                    ' reaches b.
                    If catena.Count > lati.Count OrElse Not vicini.ContainsKey(corr) Then
                        Log("Linea di vincolo " & a.ToString & "-" & b.ToString & " non inseribile")
                        Exit Sub
                    End If
                    Dim nv As List(Of Integer) = vicini(corr)
                    Dim succ As Integer = If(nv(0) = prec, nv(1), nv(0))
                    prec = corr : corr = succ
                Loop
                ' The chain whose first vertex lies left of a→b becomes sinistra.
                If Orient(a, b, primo) > 0 Then sinistra = catena Else destra = catena
            Next
            For Each t As Integer In tolti
                ' Triangles are killed only after both chains are found, so a failed insertion
                ' leaves the mesh unchanged.
                vivo(t) = False
            Next
            ' a sinistra di a->b i vertici vanno da a verso b; a destra si guarda da b verso a
            RiempiePoligono(a, b, sinistra)
            ' Reversing orders the right chain from b toward a, so that, seen along b→a, its
            ' vertices lie to the left, as RiempiePoligono requires.
            destra.Reverse()
            RiempiePoligono(b, a, destra)
            vincoli.Add(ChiaveLato(a, b))
            Compatta()
        End Sub

        ' Triangola il poligono a, P(0..), b (tutti i P a sinistra di a->b) scegliendo ogni volta il
        ' vertice il cui cerchio con a e b non contiene gli altri.
        Private Sub RiempiePoligono(ByVal a As Integer, ByVal b As Integer, ByVal P As List(Of Integer))
            ' P splits into the vertices before and after c, each filled recursively with c as one
            ' end of the base.
            If P.Count = 0 Then Exit Sub
            Dim ic As Integer = 0
            For i As Integer = 1 To P.Count - 1
                ' When P(i) lies inside the circle through a, b and P(ic), it replaces the
                ' candidate. The final c leaves no other candidate inside its circle.
                If DentroCerchio(a, b, P(ic), P(i)) Then ic = i
            Next
            Dim c As Integer = P(ic)
            RiempiePoligono(a, c, P.GetRange(0, ic))
            RiempiePoligono(c, b, P.GetRange(ic + 1, P.Count - ic - 1))
            AggiungeTriangolo(a, b, c)
        End Sub

        Private Function DentroCerchio(ByVal a As Integer, ByVal b As Integer, ByVal c As Integer, ByVal d As Integer) As Boolean
            Dim adx As Double = px(a) - px(d), ady As Double = py(a) - py(d)
            Dim bdx As Double = px(b) - px(d), bdy As Double = py(b) - py(d)
            Dim cdx As Double = px(c) - px(d), cdy As Double = py(c) - py(d)
            Dim det As Double = (adx * adx + ady * ady) * (bdx * cdy - cdx * bdy) -
                                (bdx * bdx + bdy * bdy) * (adx * cdy - cdx * ady) +
                                (cdx * cdx + cdy * cdy) * (adx * bdy - bdx * ady)
            ' The sign of the determinant depends on the orientation of a, b, c. Flipping it for
            ' clockwise order makes true mean that d is strictly inside the circle.
            If Orient(a, b, c) < 0 Then det = -det
            Return det > 0
        End Function

        Private Function DentroPoligono(ByVal poli As Integer(), ByVal x As Double, ByVal y As Double) As Boolean
            Dim dentro As Boolean = False
            Dim j As Integer = poli.Length - 1
            For i As Integer = 0 To poli.Length - 1
                Dim xi As Double = px(poli(i)), yi As Double = py(poli(i))
                Dim xj As Double = px(poli(j)), yj As Double = py(poli(j))
                ' This is an even-odd ray count. A horizontal edge fails the first test, so the
                ' division never sees yj = yi. A repeated closing vertex only adds a zero-length
                ' edge, which never counts.
                If (yi > y) <> (yj > y) AndAlso x < (xj - xi) * (y - yi) / (yj - yi) + xi Then dentro = Not dentro
                j = i
            Next
            Return dentro
        End Function

#End Region

    End Class

End Namespace

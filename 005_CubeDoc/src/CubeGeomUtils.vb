Public Module CubeGeomUtils

   'Se "teta" č la tolleranza sull'angolo formato dal punto e gli estremi del lato 
   'allora porre "Angolo" = tan(teta/10)/distanza dal punto allo estremo del lato
   'Inoltre per i vertici si puō porre teta/10

   '***********************************************************************
   '   La Funzione ControllaSePuntointerno al Poligono
   '   La Funzione controlla se il Punto Appartiene al poligono
   '   se ff = True allora esegue il controllo se č sul vertice oppure no
   '************************************************************************
   Public Function PtoInside(ByVal Punti() As Types.co2d, ByVal napex As Integer, ByVal xpt As Double, ByVal ypt As Double, ByVal Teta As Double, Optional ByVal ff As Boolean = False) As Short
      Dim Angolo As Double
      Dim angolo1 As Double
      Dim angolo2 As Double
      Dim i As Integer
      Dim xPf As Double
      Dim yPf As Double
      'Verificare se il punto in questione e sul vertice oppure no   
      If napex < 3 Then
         'CONTROLLA SE LA REGIONE E' DEGENERATA NELLA LINEA O NEL PUNTO
         'IL PUNTO NON E' DENTRO NE SUL LATO PERCIO RITORNA ZERO
         PtoInside = 0
         Exit Function
      End If
      'STUDIA I PUNTI SU I VERTICI
      If Not ff Then
         ' Vertices are read from Punti(1) to Punti(napex), so the array is 1-based. With ff =
         ' True this vertex check is skipped.
         For i = 1 To napex
            ' The point counts as a vertex when it lies within Teta/10 of the vertex on both axes.
            ' Example: Teta 0.01 gives a box of ±0.001.
            If (System.Math.Abs(xpt - Punti(i).x) < (Teta / 10)) And (System.Math.Abs(ypt - Punti(i).y) < (Teta / 10)) Then
               PtoInside = 2
               Exit Function
            End If
         Next i
      End If

      'NON RITORNARE VERO MA CALCOLA SE Č INTERNO O SUL LATO PERCHE' SE IL PUNTO Č SUL LATO CALCOLA CORRETTAMENTE IN QUESTA PARTE 
      'LA SOMMATORIA DEGLI ANGOLI E RITORNERA' IL VALORE GIUSTO
      'La somma degli angoli sottesi dallo spigolo verificato vengono sommati ..
      '... da i = 1 a i = napex - 1
      angolo = 0

      ' Only the napex - 1 edges between consecutive entries are summed. The edge from the last
      ' vertex back to the first counts only when the array repeats the first point at the end.
      For i = 1 To napex - 1
         'prendo l'angolo tra i due lati un segmento
         angolo1 = System.Math.Atan2(Punti(i).y - ypt, Punti(i).x - xpt)
         'Calcolare la ruotazione del sistema di riferimento solidale con il punto ..
         '... per poterlo allineare il piano di proiezione e controllare se 
         'l'intersezione avviene su un punto interno od esterno
         xPf = ((Punti(i + 1).x - xpt) * Math.Cos(angolo1)) + _
               ((Punti(i + 1).y - ypt) * Math.Sin(angolo1))
         ' These are the next vertex's coordinates in a frame rotated by angolo1. Atan2 then gives
         ' the signed angle that edge i to i+1 subtends at the point, in [-π, π].
         yPf = ((Punti(i + 1).y - ypt) * Math.Cos(angolo1)) - _
               ((Punti(i + 1).x - xpt) * Math.Sin(angolo1))

         angolo2 = Math.Atan2(yPf, xPf)

         ' Atan2 returns π or -π only when xPf is negative and yPf is zero or a rounding residue,
         ' that is, when the point lies on the segment between the two vertices. The residue's
         ' sign picks the one or the other: an edge running toward +x gives -π. The comparison is
         ' exact, with no tolerance.
         If Math.Abs(angolo2) = Math.PI Then
            PtoInside = 3
            Exit Function
         Else
            angolo = angolo + angolo2
         End If
      Next i

      'Bisogna considerare che il punto puō trovarsi a "sinistra" o a "dx" della 
      'supposta "COSTANTE"
      If System.Math.Abs(angolo) < Teta Then
         'PT esterno
         PtoInside = 1
      ElseIf System.Math.Abs(angolo) > (Math.PI) Then
         ' A closed ring sums to about ±2π around an inner point. Example: the unit square with a
         ' repeated first vertex and point (0.5,0.5) gives four edges of π/2 each, a sum of 2π,
         ' and so 4. Sums between Teta and π return 0.
         PtoInside = 4
      Else
         PtoInside = 0
      End If
   End Function

   ''' <summary>
   ''' Verifica se un punto č interno ad un poligono convesso definito dai vertices contenuti in Vertices
   ''' </summary>
   Public Function PtoInside(ByVal Vertices As Generic.List(Of Types.co3d), ByVal xpt As Double, ByVal ypt As Double, ByVal Teta As Double, Optional ByVal ff As Boolean = False) As Short
      Dim nlati As Integer
      Dim Angolo As Double
      Dim angolo1 As Double
      Dim angolo2 As Double
      Dim i As Integer
      Dim xPf As Double
      Dim yPf As Double
      'Verificare se il punto in questione e sul vertice oppure no   

      If Vertices.Count < 3 Then
         'CONTROLLA SE LA REGIONE E' DEGENERATA NELLA LINEA O NEL PUNTO
         'IL PUNTO NON E' DENTRO NE SUL LATO PERCIO RITORNA ZERO
         PtoInside = 0
         Exit Function
      End If
      ' Vertices is 0-based here, unlike the array overload.
      nlati = Vertices.Count
      'Se l'ultimo punto č uguale al primo, decrementa il numero dei lati
      If (System.Math.Abs(Vertices(0).x - Vertices(nlati - 1).x) < (Teta / 10)) And (System.Math.Abs(Vertices(0).y - Vertices(nlati - 1).y) < (Teta / 10)) Then
         ' A repeated closing vertex within Teta/10 is dropped from the count.
         nlati = nlati - 1
      End If

      'STUDIA I PUNTI SU I VERTICI
      For i = 0 To nlati - 1
         If (System.Math.Abs(xpt - Vertices(i).x) < (Teta / 10)) And (System.Math.Abs(ypt - Vertices(i).y) < (Teta / 10)) Then
            If Not ff Then
               PtoInside = 2
               Exit Function
            End If
         End If
      Next i

      'NON RITORNARE VERO MA CALCOLA SE Č INTERNO O SUL LATO PERCHE' SE IL PUNTO Č SUL LATO CALCOLA CORRETTAMENTE IN QUESTA PARTE 
      'LA SOMMATORIA DEGLI ANGOLI E RITORNERA' IL VALORE GIUSTO
      'La somma degli angoli sottesi dallo spigolo verificato vengono sommati ..
      '... da i = 0 a i = nlati - 1, tornando al vertice 0
      angolo = 0

      ' Sums the edges from vertex 0 to vertex nlati - 1 and the closing edge back to vertex 0.
      For i = 0 To nlati - 1
         'prendo l'angolo tra i due lati un segmento
         angolo1 = System.Math.Atan2(Vertices(i).y - ypt, Vertices(i).x - xpt)
         'Calcolare la ruotazione del sistema di riferimento solidale con il punto ..
         '... per poterlo allineare il piano di proiezione e controllare se 
         'l'intersezione avviene su un punto interno od esterno
         xPf = ((Vertices((i + 1) Mod nlati).x - xpt) * Math.Cos(angolo1)) + _
               ((Vertices((i + 1) Mod nlati).y - ypt) * Math.Sin(angolo1))
         yPf = ((Vertices((i + 1) Mod nlati).y - ypt) * Math.Cos(angolo1)) - _
               ((Vertices((i + 1) Mod nlati).x - xpt) * Math.Sin(angolo1))

         angolo2 = Math.Atan2(yPf, xPf)

         ' The same return codes as the array overload apply: 3 for a point on an edge, 4 for a
         ' point inside, 1 for a total angle below Teta, and 0 otherwise.
         If Math.Abs(angolo2) = Math.PI Then
            PtoInside = 3
            Exit Function
         Else
            angolo = angolo + angolo2
         End If
      Next i

      'Bisogna considerare che il punto puō trovarsi a "sinistra" o a "dx" della 
      'supposta "COSTANTE"
      If System.Math.Abs(angolo) < Teta Then
         'PT esterno
         PtoInside = 1
      ElseIf System.Math.Abs(angolo) > Math.PI Then
         PtoInside = 4
      Else
         PtoInside = 0
      End If
   End Function

   ''' <summary>
   ''' Verifica se un punto appartiene al triangolo definito dalle coordinate dei suoi vertici
   ''' </summary>
   Function PointInsideTriangle(ByVal xA As Double, ByVal yA As Double, ByVal Xb As Double, ByVal Yb As Double, ByVal Xc As Double, ByVal Yc As Double, ByVal ptX As Double, ByVal ptY As Double) As Boolean
      Dim alfa, beta, gamma As Double

      ' alfa and beta become the barycentric weights of B and C, and gamma is twice the signed
      ' area of ABC. Dividing by gamma makes the test work for either winding.
      alfa = (ptX - xA) * (Yc - yA) - (ptY - yA) * (Xc - xA)
      beta = (xA - ptX) * (Yb - yA) - (yA - ptY) * (Xb - xA)
      gamma = (Xb - xA) * (Yc - yA) - (Yb - yA) * (Xc - xA)

      ' A zero area means the vertices are collinear or repeated, so no point is inside.
      If gamma = 0 Then
         Return False
      End If

      alfa = alfa / gamma
      beta = beta / gamma
      ' Points on an edge count as inside. Example: A(0,0), B(1,0), C(0,1) and P(0.25,0.25) give
      ' gamma 1, alfa 0.25, beta 0.25 and a sum of 0.5, so the result is True.
      If (alfa >= 0) And (beta >= 0) And (alfa + beta <= 1) Then
         Return True
      Else
         Return False
      End If

   End Function

End Module

''' <summary>
''' Builds contour lines from the visible Face3D triangles of the active plan drawing, labels the
''' points where a picked segment crosses existing iso-lines or polylines with their elevation, and
''' resamples a polyline as a B-spline. ElaboraCurveLivello finds the elevation range, reads the
''' user's options from frm_OpCalc, then cuts every triangle at each level and uses PuntoPassaggio
''' to store the crossing as a two-point Segmento in a level-by-triangle matrix. SegmentiToPolilinee
''' consumes that matrix by chaining segments whose ends meet within Teta and adding each chain as a
''' new entity. It zeroes every segment it uses, and a segment with all coordinates at zero counts
''' as empty throughout. Both routines that add entities write an undo header to MemUndo before
''' adding anything, and PoliToB_Spline replaces an entity's vertices with points that B_Spline
''' computes from B_Basis weights.
''' </summary>
Public Class CalcCurve
    '********************************************************************
    '*  STRUTTURA NECESSARIA AL CALCOLO DEI SEGMENTI DI CURVA DI LIVELLO*
    '********************************************************************
    Private Structure Segmento
        'segmento definito dalla coppia di estremi iniziale p e finale a
        Dim p, a As CubeDoc.Types.co2d
    End Structure
    '****************************************************************
    '*  PROCEDURA NECESSARIA AL CALCOLO DELLE CURVE  DI LIVELLO      *
    '****************************************************************
    Public Sub ElaboraCurveLivello()
        Dim d_corrente As Double
        Dim cpt As Integer = 0
        Dim i, k, l As Integer
        Dim delta_q As Single
        ' p first holds the lowest vertex elevation found and is later overwritten with the user's
        ' lower bound for the cut levels.
        Dim p As Single = 0
        ' Holds the highest vertex elevation found, then the user's upper bound for the cut
        ' levels.
        Dim q_max_princ As Single = 0
        Dim dd As Boolean
        Dim num_curve As Integer
        Dim z_zero As Single
        ' Counts the visible Face3D triangles and sizes the second dimension of the segment
        ' matrix, giving one column per triangle.
        Dim num_nodi As Integer
        '**********************************************
        '*  Questi sono gli argomenti che riceve in   *
        '*  input la routine SegmentiToPolilinee      *
        '**********************************************
        Dim num_isocurve As Short
        Dim layer_curve As Short
        Dim layer_con_curve_prin As Short
        '************************************************************
        '*  Questi sono gli argomenti che vengono acquiirti         *
        '*  dalla maschera e da passare alla routine SegmentiToPolilinee*
        '************************************************************
        Dim tensione, seg_min As Single
        '**************************************************************
        '*  Questi sono gli argomenti passati alla routine           *
        '* PuntoPassaggio per la definizione dei segmenti            *
        '**************************************************************
        Dim P1, P2 As CubeDoc.Types.co2d
        ' Fraction of an edge's length from its first vertex to the point where the current level
        ' crosses it.
        Dim uv As Double
        '*************************************************************
        '*  Flag che indica se creare polilinee o linee semplici    *
        '*************************************************************
        Dim poli As Boolean
        '*************************************************
        '* numero di passaggi                            *
        '*************************************************
        Dim pas As Integer
        '*********************************************
        '*  ottengo il riferimento ai layer atttivi  *
        '*********************************************
        Dim doc As CubeDoc.CubeDocument = var_global.getActiveDocument()
        ' Layers give each entity's visibility, and the plan entity collection is indexed from 1
        ' to GetCount.
        Dim cdLayer As CubeDoc.CubeLayers = doc.GetLayers()
        Dim cdEntGraf As CubeDoc.CubeEntDisPianta = doc.GetEntDisPianta()
        Dim num_entita As Integer = cdEntGraf.GetCount()

        '*****************************************************
        '*  Determino quali sono le quote  zmin e qmax minime*
        '******************************************************
        For i = 1 To num_entita
            Dim EleDis As CubeDoc.Types.Disegno = cdEntGraf.EntDisPiantaByIndex(i)
            ' The extremes are seeded from vertex 1 of the first visible triangle, so the min/max
            ' scan below starts from a real elevation rather than from 0, which would misstate the
            ' range of terrain lying wholly above or below zero.
            If cdLayer.LayerByIndex((EleDis.Layer)).visibile And EleDis.Tipo = CubeDoc.Types.EntityTypeEnum.Face3D Then
                q_max_princ = EleDis.Vertex(1).Z
                p = EleDis.Vertex(1).Z
                Exit For
            End If
        Next i

        ' Second pass: counts every visible triangle and widens the range with all three of its
        ' vertices.
        For i = 1 To num_entita
            Dim EleDis As CubeDoc.Types.Disegno = cdEntGraf.EntDisPiantaByIndex(i)

            '***************************************
            '*   se il Layer è visualizzato e        *
            '*   l'elemento ha la quota determinata  *
            '***************************************
            If cdLayer.LayerByIndex((EleDis.Layer)).visibile And EleDis.Tipo = CubeDoc.Types.EntityTypeEnum.Face3D Then
                '*********************************
                '*  conto quante facce di DEM ho *
                '*********************************
                num_nodi = num_nodi + 1
                ' Only vertices 1 to 3 are read, so each face is treated as a triangle.
                For j = 1 To 3

                    If EleDis.Vertex(j).Z > q_max_princ Then
                        q_max_princ = EleDis.Vertex(j).Z
                    End If
                    If EleDis.Vertex(j).Z < p Then
                        p = EleDis.Vertex(j).Z
                    End If
                Next
            End If
        Next i
        '********************************************
        '*  Determino la prima quota di taglio      *
        '********************************************
        If q_max_princ = 0 And p = 0 Then
            ' Both extremes stay at zero when no visible Face3D exists, so the user is warned and
            ' nothing is computed.
            MessageBox.Show(MsgLoader.GetMsg(2053), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If
        '******************************************************
        '* propongo il primo layer come default per le curve  *
        '******************************************************
        Dim lay As CubeDoc.Types.Layer = cdLayer.LayerByIndex(1)
        ' The form opens with the first layer and the measured range as defaults, and the user may
        ' change them before confirming.
        frm_OpCalc.lbl_layer_curve.Text = lay.Nome
        frm_OpCalc.lbl_layer_curve_pr.Text = lay.Nome
        frm_OpCalc.lbl_qmax_f3d.Text = MyOutFormat(q_max_princ, dec_coord, 0)
        frm_OpCalc.lbl_qmin_f3d.Text = MyOutFormat(p, dec_coord, 0)
        frm_OpCalc.txt_qmax_curve.Text = MyOutFormat(q_max_princ, dec_coord, 0)
        frm_OpCalc.txt_qmin_curve.Text = MyOutFormat(p, dec_coord, 0)
        '****************************************
        '*   Setto di dafault se operare o meno  *
        '*   per polilinee o linee semplici      *
        '*****************************************
        If OpzioniDiCalcolo(4, MsgLoader.GetMsg(2054), MsgLoader.GetMsg(2055) + vbCrLf + MsgLoader.GetMsg(2056), 0, Nothing) Then
            ' Val returns 0 for text that does not start with a number, so a blank interval field
            ' leads to the zero-curve exit below.
            num_isocurve = Val(frm_OpCalc.txt_niso_curve.Text)
            delta_q = Val(frm_OpCalc.txt_disl_curve.Text)
            p = Val(frm_OpCalc.txt_qmin_curve.Text)
            q_max_princ = Val(frm_OpCalc.txt_qmax_curve.Text)
            layer_curve = LayerByName(frm_OpCalc.lbl_layer_curve.Text)
            layer_con_curve_prin = LayerByName(frm_OpCalc.lbl_layer_curve_pr.Text)
            tensione = Val(frm_OpCalc.txt_tens_curve.Text)
            seg_min = Val(frm_OpCalc.txt_segmin_curve.Text)
            If frm_OpCalc.op_poli_livello.Checked = True Then
                poli = True
            Else
                poli = False
            End If
            ' Every needed field is copied into a local before the form is closed and disposed.
            frm_OpCalc.Close()
            frm_OpCalc.Dispose()

            '******************************************
            '*  Valuto il numero di passi che devo     *
            '*  effettuare nella certca dei punti di   *
            '*  passsaggio delle grafiche della DEM    *
            '******************************************
            If delta_q = 0 Then
                num_curve = 0
            Else
                ' The count of whole intervals between the bounds: min 100.3, max 112.0 and
                ' interval 2 give Int(5.85) = 5, and 6 after the +1 below. Abs keeps the count
                ' positive when the interval or the bounds are given with the opposite sign.
                num_curve = Math.Abs(Int((q_max_princ - p) / delta_q))
            End If
            If num_curve = 0 Then
                MessageBox.Show(MsgLoader.GetMsg(2057), MsgLoader.GetMsg(438), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If
            ' The +1 adds the starting level, so the levels are p, p+delta_q, ... up to num_curve
            ' of them.
            num_curve = num_curve + 1
            '*********************************************************************
            '*  Setto il Cursore a Clessidra e divido la matrice degli estremi   *
            '*  segmenti per ogni curva di livello per il numero di facce di DEM *
            '*********************************************************************
            Dim CurveLiv(,) As Segmento
            Try
                ' Rows 1..num_curve and columns 1..num_nodi are used, and index 0 is left empty.
                ' If the request is too large, the user gets a message and the routine stops
                ' before any work.
                ReDim CurveLiv(num_curve, num_nodi)
            Catch OME As OutOfMemoryException
                MessageBox.Show(MsgLoader.GetMsg(2058), MsgLoader.GetMsg(458), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                num_curve = 0
                Exit Sub
            End Try
            Cursor.Current = Cursors.WaitCursor

            '*****************************************************************
            '*  Le seguenti istruzioni servono a definire per ogni faccia di *
            '*  faccia di DEM le coppie di punti di passaggio per ogni curva *
            '*  di livello della serie                                       *
            '*****************************************************************
            d_corrente = p - Teta / 100
            ' The first level starts Teta/100 below p, and each later level adds delta_q, so every
            ' cut sits just below its nominal elevation and cannot equal vertex heights that match
            ' those nominal values exactly.
            For k = 1 To num_curve
                ' l is the last column filled for the current level and restarts at 0 for each
                ' level.
                l = 0
                For n = 1 To cdEntGraf.GetCount()
                    Dim EleDis As CubeDoc.Types.Disegno = cdEntGraf.EntDisPiantaByIndex(n)
                    If cdLayer.LayerByIndex((EleDis.Layer)).visibile And EleDis.Tipo = CubeDoc.Types.EntityTypeEnum.Face3D Then
                        ' dd stays false until PuntoPassaggio stores the first crossing of this
                        ' triangle. After that, the next crossing closes the same segment instead
                        ' of opening a new one.
                        dd = False
                        Dim q(3) As Double
                        Dim p1r, p2r As CubeDoc.Types.co2d

                        ' The sign of each q tells on which side of the cut plane a vertex lies,
                        ' and a sign change along an edge means the level crosses that edge.
                        q(1) = d_corrente - EleDis.Vertex(1).Z
                        q(2) = d_corrente - EleDis.Vertex(2).Z
                        q(3) = d_corrente - EleDis.Vertex(3).Z
                        '*************************************
                        '*  Ciclo per i 3 spigoli della Faccia DEM
                        '*************************************
                        If q(1) >= 0 And q(2) < 0 Or q(1) <= 0 And q(2) > 0 Then
                            ' Edge 1-2 is taken when the signs differ, with a zero on one side
                            ' counting as a crossing. If both ends are zero, the edge is skipped,
                            ' so the denominator below is never zero.
                            p1r.x = EleDis.Vertex(1).x
                            p1r.y = EleDis.Vertex(1).y
                            p2r.x = EleDis.Vertex(2).x
                            p2r.y = EleDis.Vertex(2).y
                            ' For example, a level of 105 with z1 = 100 and z2 = 110 gives q1 = 5
                            ' and q2 = -5, so uv = 0.5 and the crossing is the edge's midpoint.
                            uv = Math.Abs(q(1)) / (Math.Abs(q(1)) + Math.Abs(q(2)))
                            PuntoPassaggio(CurveLiv, pas, k, uv, l, p1r, p2r, dd)
                        End If
                        ' Same test on edge 2-3. A third crossing on edge 3-1, which can happen
                        ' when a vertex lies exactly on the level, overwrites the segment's end
                        ' point.
                        If q(2) >= 0 And q(3) < 0 Or q(2) <= 0 And q(3) > 0 Then
                            p1r.x = EleDis.Vertex(2).x
                            p1r.y = EleDis.Vertex(2).y
                            p2r.x = EleDis.Vertex(3).x
                            p2r.y = EleDis.Vertex(3).y
                            uv = Math.Abs(q(2)) / (Math.Abs(q(2)) + Math.Abs(q(3)))
                            PuntoPassaggio(CurveLiv, pas, k, uv, l, p1r, p2r, dd)
                        End If
                        If q(3) >= 0 And q(1) < 0 Or q(3) <= 0 And q(1) > 0 Then
                            p1r.x = EleDis.Vertex(3).x
                            p1r.y = EleDis.Vertex(3).y
                            p2r.x = EleDis.Vertex(1).x
                            p2r.y = EleDis.Vertex(1).y
                            uv = Math.Abs(q(3)) / (Math.Abs(q(3)) + Math.Abs(q(1)))
                            PuntoPassaggio(CurveLiv, pas, k, uv, l, p1r, p2r, dd)
                        End If
                        '*********************************************************************
                        '*  Qui verifico che le coppie di punti ricavate non siano uguali    *
                        '*  per cui annullo il segmento ( lo annullo in ogni sua componente) *
                        '*  e riduco l'indice del segmento stesso                            *
                        '*********************************************************************
                        If l > 0 And dd = True Then
                            ' A segment shorter than Teta, for example when the level only touches
                            ' one vertex and both crossings coincide, is zeroed and its column
                            ' released, so the next triangle reuses that column and the chaining
                            ' step sees it as empty.
                            If Math.Sqrt((CurveLiv(k, l).p.x - CurveLiv(k, l).a.x) ^ 2 + (CurveLiv(k, l).p.y - CurveLiv(k, l).a.y) ^ 2) < Teta Then
                                CurveLiv(k, l).p.x = 0
                                CurveLiv(k, l).a.x = 0
                                CurveLiv(k, l).p.y = 0
                                CurveLiv(k, l).a.y = 0
                                l = l - 1
                                pas = pas - 1
                            End If
                        End If
                    End If

                Next n
                ' Moves to the next level in steps of delta_q. The stored elevation of each chain
                ' is later recomputed as q_min + delta_q*(i-1).
                d_corrente = d_corrente + delta_q
            Next k
            ' The bar is reset here because SegmentiToPolilinee only ever raises its value.
            rito.ProgBar.Value = 0
            rito.ProgBar.Visible = True
            '**********************************************************
            SegmentiToPolilinee(cdEntGraf, CurveLiv, num_nodi, num_curve, num_isocurve, p, delta_q, layer_curve, layer_con_curve_prin, tensione, poli, seg_min)
            '**********************************************************
            rito.ProgBar.Visible = False
            ' Restores the cursor that was set to the wait cursor before the cutting loops.
            Cursor.Current = Cursors.Default
            rito.ExternalCommand(21, 0)
        End If
    End Sub
    '*****************************************************************
    '*  calcola le intersezioni del segmento con le curve di livello *
    '*  e crea le quote per scriverle sul disegno                    *
    '*****************************************************************
    '
    Public Sub QuotaCurveLivello(ByVal P1x As Double, ByVal P1y As Double, ByVal P2x As Double, ByVal P2y As Double, ByVal NomeFont As String, ByVal SizeFont As Single, ByVal Prec As Short, ByVal Prefix As String, ByVal Suffix As String)
        Dim i As Integer
        Dim j As Short
        Dim idoc As CubeDoc.CubeDocument
        Dim iLay As CubeDoc.CubeLayers
        Dim cdEntGraf As CubeDoc.CubeEntDisPianta
        Dim EleDis As CubeDoc.Types.Disegno
        Dim EleDis1 As CubeDoc.Types.Disegno
        ' ThpCAD supplies the segment intersection and azimuth helpers used below.
        Dim cad As New ThpCAD()
        Dim pi As CubeDoc.Types.co3d
        Dim dx, dy, ang_a As Double
        '*******************************************
        '*  Ottengo il riferimento al documento    *
        '*  Ottengo il riferimento al layers e     *
        '*  alle entita grafiche                   *
        '*******************************************
        idoc = var_global.getActiveDocument()
        iLay = idoc.GetLayers()
        cdEntGraf = idoc.GetEntDisPianta()
        '*********************************************
        '*  Informazioni da archiviare negli UNDO    *
        '********************************************
        Dim nr As Integer = cdEntGraf.GetCount()
        ' The loop bound is fixed at the count before labels are added, so the new Text entities
        ' are never scanned themselves.
        Dim nri As Integer = nr
        '*** header ***
        ReindirFileUndo()
        ' The undo record holds code 137, ThpFinCAD and the entity count, and it is closed before
        ' any entity is added.
        MemUndo.Write(Convert.ToInt16(137))
        'num. entita iniziale
        MemUndo.Write(ThpFinCAD)
        'numero elementi
        MemUndo.Write(nr)
        MemUndo.Close()
        '*****************************************************
        '*  Ciclo di ricerca intersezione di ogni grafica c al  *
        '*  contorno della DEM con il segmento in selezione  *
        '****************************************************
        For i = 1 To nri
            EleDis = cdEntGraf.EntDisPiantaByIndex(i)
            '****************************************************
            '* ELaborazione effettuata solo se l'elemento è
            '* visualizzato e di uno dei tipi ammessi
            '**************************************************

            If iLay.LayerByIndex((EleDis.Layer)).visibile And (EleDis.Tipo = CubeDoc.Types.EntityTypeEnum.IsoLine Or EleDis.Tipo = CubeDoc.Types.EntityTypeEnum.Polyline) Then
                ' Each consecutive vertex pair of a visible iso-line or polyline is tested as one
                ' segment against P1-P2.
                For j = 1 To (EleDis.Num - 1)
                    '*****************************************************************************
                    '*  Ottengo dalla routine il punto di intersezione e poi le coordinate del   *
                    '*  dl punto e il valore da inserire nel campo NOTE della quota lineare      *
                    '*****************************************************************************
                    If cad.real_intersection(P1x, P1y, P2x, P2y, EleDis.Vertex(j).x, EleDis.Vertex(j).y, EleDis.Vertex(j + 1).x, EleDis.Vertex(j + 1).y, pi.x, pi.y) Then
                        ' The label elevation is the mean of the two vertex elevations. On
                        ' contours made by SegmentiToPolilinee every vertex has the same
                        ' elevation, so the mean equals the level.
                        pi.z = (EleDis.Vertex(j).z + EleDis.Vertex(j + 1).z) / 2
                        '******************************************************************
                        '*  Calcolo Azimut della quota e, se maggiore di PG gradi         *
                        '*  lo riporto entro 180 gradi perchè è una quota e poi converto  *
                        '*  in direziona  per la scrittura sul disegno                    *
                        '******************************************************************
                        dx = EleDis.Vertex(j + 1).x - EleDis.Vertex(j).x
                        dy = EleDis.Vertex(j + 1).y - EleDis.Vertex(j).y
                        ' The azimuth of the crossed segment is folded into the range 0..PI when
                        ' it is larger, for example 4.0 rad becomes about 0.858, so the label is
                        ' not drawn upside down.
                        cad.Azimut(dx, dy, ang_a)
                        If ang_a > Math.PI Then
                            ang_a = ang_a - Math.PI
                        End If
                        cad.AzimutToDirez(ang_a)
                        nr = nr + 1
                        ' The label stores its anchor at the intersection in Vertex(1). Vertex(2)
                        ' carries SizeFont/1000 in x, the angle in y and 1 in z.
                        EleDis1 = cdEntGraf.AddNewEntityOfType(CubeDoc.Types.EntityTypeEnum.Text)
                        EleDis1.Num = 2
                        EleDis1.Layer = LayerActive
                        EleDis1.Colore = -1
                        EleDis1.StriNomi = NomeFont
                        ' The text is Prefix, then the elevation formatted with the decimals
                        ' chosen by PrecQuotatura, then Suffix.
                        EleDis1.Stri = Prefix & MyOutFormat(pi.z, PrecQuotatura(Prec), 0) & Suffix
                        EleDis1.TipoLin = 0
                        EleDis1.Flag = 0
                        EleDis1.Spessore = 0
                        ReDim EleDis1.Vertex(2)
                        EleDis1.Vertex(1).x = pi.x
                        EleDis1.Vertex(1).y = pi.y
                        EleDis1.Vertex(1).z = pi.z
                        EleDis1.Vertex(2).x = SizeFont / 1000
                        EleDis1.Vertex(2).y = ang_a
                        EleDis1.Vertex(2).z = 1
                    End If
                Next
            End If
        Next
        cad = Nothing
    End Sub

    Public Sub PoliToB_Spline(ByVal idx As Integer)
        Dim vett_punti_di_controllo(), vett_punti_op() As CubeDoc.Types.co2d
        Dim quota As Double

        Dim i As Integer
        ' The With block reads and rewrites the Vertex array and Num of the entity returned for
        ' idx.
        With var_global.getActiveDocument().GetEntDisPianta().EntDisPiantaByIndex(idx)
            ' Vertices 1..n become control points 0..n-1: a Vertex upper bound of 5 gives control
            ' indices 0..4.
            ReDim vett_punti_di_controllo(.Vertex.GetUpperBound(0) - 1)
            ' The output gets four times as many intervals as the control polygon: 5 control
            ' points (upper bound 4) give upper bound 16, or 17 points.
            ReDim vett_punti_op(vett_punti_di_controllo.GetUpperBound(0) * 4)
            ' Only the first vertex's elevation is kept and applied to every resampled vertex, so
            ' the result is flat.
            quota = .Vertex(1).Z
            For i = 0 To vett_punti_di_controllo.GetUpperBound(0)
                vett_punti_di_controllo(i).x = .Vertex(i + 1).X
                vett_punti_di_controllo(i).y = .Vertex(i + 1).Y
            Next
            '****************************************************************
            '*  Calcolo dei punti i B-Spline con il ns. metodo del passo    *
            '****************************************************************
            B_Spline(vett_punti_di_controllo, 3, vett_punti_op)
            ' The results are copied back 1-based, and Num is set to the new point count.
            ReDim .Vertex(vett_punti_op.GetUpperBound(0) + 1)
            .Num = vett_punti_op.GetUpperBound(0) + 1
            For i = 0 To vett_punti_op.GetUpperBound(0)
                .Vertex(i + 1).X = vett_punti_op(i).X
                .Vertex(i + 1).Y = vett_punti_op(i).Y
                .Vertex(i + 1).Z = quota
            Next
        End With
    End Sub
    '*****************************************************************
    '* Questa routine calcola il punto di passaggio  del segmento    *
    '* che congiunge 2 punti di passaggio di nodi DEM  p1r, p2r      *
    '*****************************************************************
    Private Sub PuntoPassaggio(ByRef CurveLiv(,) As Segmento, ByRef cpt As Integer, ByVal i As Integer, ByVal d1 As Double, ByRef nl As Integer, ByVal p1r As CubeDoc.Types.co2d, ByVal p2r As CubeDoc.Types.co2d, ByRef calcolato As Boolean)
        Dim uv, d1_loc, d2_loc As Double
        Dim x_ril, y_ril As Double
        ' The crossing is p1r + d1*(p2r - p1r) on each axis: p1r (0,0), p2r (10,4) and d1 = 0.25
        ' give (2.5, 1).
        d1_loc = p2r.x - p1r.x
        uv = d1_loc * d1
        '******************************************************************
        '*  Calcolo delle coordinate  dove incontro la curva di livello   *
        '******************************************************************
        x_ril = p1r.x + uv
        d2_loc = p2r.y - p1r.y
        uv = d2_loc * d1
        y_ril = p1r.y + uv
        '***************************************************************
        '*  Se il flag di calcolato è falso  vuol dire che questo è un *
        '*  primo punto per cui devo incrementare sia i nodi che il    *
        '*  contatore cpt, altrimenti registro il punto come secondo   *
        '*  estremo del segmento                                       *
        '****************************************************************
        If calcolato = False Then
            ' The first crossing of a triangle opens column nl+1 with both ends at the same point,
            ' so the segment has zero length until a second crossing moves its end. cpt is
            ' advanced together with nl.
            nl = nl + 1
            cpt = cpt + 1
            CurveLiv(i, nl).p.x = x_ril
            CurveLiv(i, nl).p.y = y_ril
            CurveLiv(i, nl).a.x = x_ril
            CurveLiv(i, nl).a.y = y_ril
        Else
            ' A later crossing of the same triangle only moves the end point a of the current
            ' column.
            CurveLiv(i, nl).a.x = x_ril
            CurveLiv(i, nl).a.y = y_ril
        End If
        ' Set so that the caller's next crossing for this triangle fills the end point. The caller
        ' resets it to false for each triangle.
        calcolato = True
    End Sub

    Private Sub SegmentiToPolilinee(ByVal entGrafiche As CubeDoc.CubeEntDisPianta, ByRef CurveLiv(,) As Segmento, ByVal NumFalde As Integer, ByVal n_curve As Integer, ByVal n_iso As Short, ByVal q_min As Single, ByVal Delta_q As Single, ByVal LayerCurve As Short, ByVal LayerCurvePrinc As Short, ByVal Tensione As Single, ByVal SiPoli As Boolean, ByVal SegMin As Single)
        Dim quo_tens As Single
        Dim curr_pt As Short
        Dim j_start, j As Short
        Dim flg_q_princ As Boolean
        Dim i, last_pt, j_i As Integer
        Dim num_curr_punti As Integer
        Dim num_entita As Integer = entGrafiche.GetCount()
        ' Starts at the entity count and goes up by one for each entity added. Its value is passed
        ' to ExternalCommand(25, ...) after each addition.
        Dim Puntatore_Undo As Integer = num_entita
        Dim punto1, punto2, punti(), pr As CubeDoc.Types.co2d
        ' ricerco le coppie di punti ravvicinati fino ad eliminare le
        ' linee doppie
        '*********************************************************
        '*  scrittura degli UNDO con puntatori               *
        '*********************************************************
        'header
        ReindirFileUndo()
        'codice
        MemUndo.Write(Convert.ToInt16(58))
        'num. entita iniziale
        MemUndo.Write(ThpFinCAD)
        'numero elementi aggiunti
        MemUndo.Write(num_entita)
        ' The undo header holds code 58, ThpFinCAD and the entity count before anything is added.
        MemUndo.Close()
        '********************************************
        '*  Gestione della curva princiapale         *
        '********************************************
        flg_q_princ = False
' Re-entered through GoTo after each chain is built, and the For restarts from level 1 every time.
' Used segments are zeroed, so the scan ends only when no seed is left.
CICLO_RICERCA_ISOCURVE:
        For i = 1 To n_curve
            '***************************************************************
            '*   Devo gestire l'opzione per la quale non tutte le curve   *
            '*   vengono marcate come curve di livello
            '***************************************************************
            If n_iso Then
                ' With n_iso = 5, levels 1, 6, 11, ... go to the principal layer. When n_iso is 0
                ' the flag stays false, so every curve goes to LayerCurve.
                If ((i - 1) Mod n_iso) Then
                    flg_q_princ = False
                Else
                    flg_q_princ = True
                End If
            End If
            '********************************************
            '* Aggiorno la barra di avanzamento
            '********************************************
            If Int(i / n_curve * 100) > rito.ProgBar.Value Then
                rito.ProgBar.Value = Int(i / n_curve * 100)
            End If
            For k = 1 To NumFalde
                ' A seed must have all four coordinates farther than Teta from zero. This skips
                ' zeroed entries, and it also skips any segment with a coordinate within Teta of
                ' zero.
                If (Math.Abs(CurveLiv(i, k).p.x) > Teta) And (Math.Abs(CurveLiv(i, k).p.y) > Teta) And (Math.Abs(CurveLiv(i, k).a.x) > Teta) And (Math.Abs(CurveLiv(i, k).a.y) > Teta) Then
                    ' The point buffer starts with room for 500 points and grows by 500 whenever a
                    ' new point would overflow it.
                    num_curr_punti = 500
                    'in punti andranno i punti che formeranno le polilinee
                    ReDim punti(num_curr_punti)
                    ' The seed's two ends become points 1 and 2, and the seed is zeroed so no
                    ' later scan can pick it again.
                    punti(1).x = CurveLiv(i, k).p.x
                    punti(1).y = CurveLiv(i, k).p.y
                    punti(2).x = CurveLiv(i, k).a.x
                    punti(2).y = CurveLiv(i, k).a.y
                    curr_pt = 2
                    CurveLiv(i, k).p.x = 0
                    CurveLiv(i, k).p.y = 0
                    CurveLiv(i, k).a.x = 0
                    CurveLiv(i, k).a.y = 0
                    ' The chain's elevation is the nominal level, for example q_min 100, Delta_q 2
                    ' and i = 4 give 106.
                    quo_tens = q_min + Delta_q * (i - 1)
                    ' last_pt holds the level row being chained, not a point index.
                    last_pt = i
                    GoTo CICLO_INTERNO_RICERCA_ASC
                End If
            Next k
        Next i
        ' Reached only after a full scan of every level finds no seed left.
        rito.ExternalCommand(24, 0)
        Exit Sub
CICLO_INTERNO_RICERCA_ASC:
        j_start = 1
        j = j_start
' Each successful join jumps back here and restarts from the first column, so the chain grows at
' both ends until a full pass finds no touching segment.
CICLO_PRINCIPALE_ASC:
        For j_i = 1 To NumFalde

            ' Zeroed entries, whether already used or released as too short, are skipped.
            If Not ((CurveLiv(last_pt, j_i).p.x = 0) And (CurveLiv(last_pt, j_i).p.y = 0) And (CurveLiv(last_pt, j_i).a.x = 0) And (CurveLiv(last_pt, j_i).a.y = 0)) Then
                '********************************************************************
                '*  Prima ipotesi estremita sull'estremo inferiore della polilinea  *
                '*   Se distatnza tra segmenti > dist_min aggiungo ella polilinea   *
                '********************************************************************
                If (Math.Abs(CurveLiv(last_pt, j_i).p.x - punti(1).x) < Teta) And (Math.Abs(CurveLiv(last_pt, j_i).p.y - punti(1).y) < Teta) Then
                    '*******************************************************************
                    '*  Se distanza tra segmenti > dist_min aggiungo alla polilinea   *
                    '*******************************************************************
                    If Math.Sqrt((CurveLiv(last_pt, j_i).p.x - CurveLiv(last_pt, j_i).a.x) ^ 2 + (CurveLiv(last_pt, j_i).p.y - CurveLiv(last_pt, j_i).a.y) ^ 2) > SegMin Then
                        If curr_pt = num_curr_punti Then
                            num_curr_punti = num_curr_punti + 500
                            ReDim Preserve punti(num_curr_punti)
                        End If
                        ' Points 1..curr_pt shift up one place to make room at the front, and
                        ' Array.Copy handles the overlapping source and target correctly. For a
                        ' segment no longer than SegMin there is no shift, so its far end replaces
                        ' point 1 instead of adding a vertex.
                        Array.Copy(punti, 1, punti, 2, curr_pt)
                        curr_pt = curr_pt + 1
                    End If
                    ' The segment's free end a becomes the new front. For example, front (0,0)
                    ' joined to a segment from (0,0) to (3,4) makes (3,4) point 1.
                    punti(1).x = CurveLiv(last_pt, j_i).a.x
                    punti(1).y = CurveLiv(last_pt, j_i).a.y
                    CurveLiv(last_pt, j_i).p.x = 0
                    CurveLiv(last_pt, j_i).p.y = 0
                    CurveLiv(last_pt, j_i).a.x = 0
                    CurveLiv(last_pt, j_i).a.y = 0
                    '********************************************************************
                    '*  Seconda ipotesi estremita sull'estremo inferiore della polilinea  *
                    '*   Se distatnza tra segmenti > dist_min aggiungo ella polilinea   *
                    '********************************************************************
                ElseIf (Math.Abs(CurveLiv(last_pt, j_i).a.x - punti(1).x) < Teta) And (Math.Abs(CurveLiv(last_pt, j_i).a.y - punti(1).y) < Teta) Then
                    ' Same join at the front, but the segment is reversed: end a touches the
                    ' front, so p becomes the new point 1.
                    If Math.Sqrt((CurveLiv(last_pt, j_i).p.x - CurveLiv(last_pt, j_i).a.x) ^ 2 + (CurveLiv(last_pt, j_i).p.y - CurveLiv(last_pt, j_i).a.y) ^ 2) > SegMin Then
                        If curr_pt = num_curr_punti Then
                            num_curr_punti = num_curr_punti + 500
                            ReDim Preserve punti(num_curr_punti)
                        End If
                        Array.Copy(punti, 1, punti, 2, curr_pt)
                        curr_pt = curr_pt + 1
                    End If
                    punti(1).x = CurveLiv(last_pt, j_i).p.x
                    punti(1).y = CurveLiv(last_pt, j_i).p.y
                    CurveLiv(last_pt, j_i).p.x = 0
                    CurveLiv(last_pt, j_i).p.y = 0
                    CurveLiv(last_pt, j_i).a.x = 0
                    CurveLiv(last_pt, j_i).a.y = 0
                    '********************************************************************
                    '*  3 ipotesi estremita sull'estremo superiore della polilinea  *
                    '*   Se distatnza tra segmenti > dist_min aggiungo ella polilinea   *
                    '********************************************************************
                ElseIf (Math.Abs(CurveLiv(last_pt, j_i).a.x - punti(curr_pt).x) < Teta) And (Math.Abs(CurveLiv(last_pt, j_i).a.y - punti(curr_pt).y) < Teta) Then
                    ' End a touches the last point, so p is appended. A segment no longer than
                    ' SegMin replaces the last point instead.
                    If Math.Sqrt((CurveLiv(last_pt, j_i).p.x - CurveLiv(last_pt, j_i).a.x) ^ 2 + (CurveLiv(last_pt, j_i).p.y - CurveLiv(last_pt, j_i).a.y) ^ 2) > SegMin Then
                        If curr_pt = num_curr_punti Then
                            num_curr_punti = num_curr_punti + 500
                            ReDim Preserve punti(num_curr_punti)
                        End If
                        punti(curr_pt + 1).x = CurveLiv(last_pt, j_i).p.x
                        punti(curr_pt + 1).y = CurveLiv(last_pt, j_i).p.y
                        curr_pt = curr_pt + 1
                    Else
                        punti(curr_pt).x = CurveLiv(last_pt, j_i).p.x
                        punti(curr_pt).y = CurveLiv(last_pt, j_i).p.y
                    End If
                    CurveLiv(last_pt, j_i).p.x = 0
                    CurveLiv(last_pt, j_i).p.y = 0
                    CurveLiv(last_pt, j_i).a.x = 0
                    CurveLiv(last_pt, j_i).a.y = 0
                    '********************************************************************
                    '*  4 ipotesi estremita sull'estremo superiore della polilinea  *
                    '*   Se distatnza tra segmenti > dist_min aggiungo ella polilinea   *
                    '********************************************************************
                ElseIf (Math.Abs(CurveLiv(last_pt, j_i).p.x - punti(curr_pt).x) < Teta) And (Math.Abs(CurveLiv(last_pt, j_i).p.y - punti(curr_pt).y) < Teta) Then
                    ' Start p touches the last point, so end a is appended or, when the segment is
                    ' short, replaces the last point.
                    If Math.Sqrt((CurveLiv(last_pt, j_i).p.x - CurveLiv(last_pt, j_i).a.x) ^ 2 + (CurveLiv(last_pt, j_i).p.y - CurveLiv(last_pt, j_i).a.y) ^ 2) > SegMin Then
                        If curr_pt = num_curr_punti Then
                            num_curr_punti = num_curr_punti + 500
                            ReDim Preserve punti(num_curr_punti)
                        End If
                        punti(curr_pt + 1).x = CurveLiv(last_pt, j_i).a.x
                        punti(curr_pt + 1).y = CurveLiv(last_pt, j_i).a.y
                        curr_pt = curr_pt + 1
                    Else
                        punti(curr_pt).x = CurveLiv(last_pt, j_i).a.x
                        punti(curr_pt).y = CurveLiv(last_pt, j_i).a.y
                    End If
                    CurveLiv(last_pt, j_i).p.x = 0
                    CurveLiv(last_pt, j_i).p.y = 0
                    CurveLiv(last_pt, j_i).a.x = 0
                    CurveLiv(last_pt, j_i).a.y = 0
                Else
                    '************************************************
                    '* Se sono qui devo andare al prossimo giro     *
                    '* di ciclo                                     *
                    '************************************************
                    GoTo SEGUE_CICLO_PRINCIPALE_ASC
                End If
                '**************************************************
                '* Ho trovato un punto di congiunzione per cui    *
                '* ricomincio la ricerca dal primo segmento       *
                '**************************************************
                GoTo CICLO_PRINCIPALE_ASC
            End If
' Reached when a segment touches neither end of the chain, so the scan moves on to the next
' column.
SEGUE_CICLO_PRINCIPALE_ASC:
        Next j_i
        '**********************************************
        '* Adesso che ho riempito la polilinea con    *
        '* i punti ravvicinati, la disegno. Questa    *
        '* contiene le isocurve ascendenti            *
        '**********************************************
        ReDim Preserve punti(curr_pt)
        ' A chain that is still only the two seed points is dropped, and since the seed was
        ' already zeroed, it is never drawn.
        If curr_pt > 2 Then
            Puntatore_Undo = Puntatore_Undo + 1
            Dim temp As CubeDoc.Types.Disegno = Nothing
            ' SiPoli chooses the entity type: Polyline when true, IsoLine otherwise.
            If SiPoli Then
                temp = entGrafiche.AddNewEntityOfType(CubeDoc.Types.EntityTypeEnum.Polyline)
            Else
                temp = entGrafiche.AddNewEntityOfType(CubeDoc.Types.EntityTypeEnum.IsoLine)
            End If
            temp.Num = curr_pt
            If Not flg_q_princ Then
                temp.Layer = LayerCurve
            Else
                temp.Layer = LayerCurvePrinc
            End If
            ' Colour, line type and thickness come from entries 1 to 3 of ImpostDis.
            temp.Colore = ImpostDis(1)
            temp.TipoLin = ImpostDis(2)
            temp.Spessore = ImpostDis(3)
            ' Vertices fill indices 1..curr_pt, and index 0 is then used to carry the tension.
            ReDim temp.Vertex(curr_pt)
            For j = 1 To curr_pt
                temp.Vertex(j).X = punti(j).x
                temp.Vertex(j).Y = punti(j).y
                temp.Vertex(j).Z = quo_tens
            Next
            ' The curve is flagged as closed only when it has more than 3 points and its first and
            ' last points lie within Teta of each other.
            If curr_pt > 3 Then
                If (Math.Abs(punti(1).x - punti(curr_pt).x) < Teta) And (Math.Abs(punti(1).y - punti(curr_pt).y) < Teta) Then
                    temp.Flag = 1
                Else
                    temp.Flag = 0
                End If
            Else
                temp.Flag = 0
            End If
            ' Vertex(0).X carries the tension value chosen on the form.
            temp.Vertex(0).X = Tensione
            rito.ExternalCommand(25, Puntatore_Undo)
        End If
        ' Goes back to the outer scan to look for the next seed.
        GoTo CICLO_RICERCA_ISOCURVE
    End Sub
    '*********************************************************************
    '*     Ricerca Layer per cui guardare se corrisponde a quello della  *
    '*     grafica da rimuovere e , se lo stesso , applicare lo        *
    '*     Smooting                                                      *
    '*********************************************************************
    Private Function LayerByName(ByVal NomeLayer As String) As Short
        ' The form shows layer names, and this lookup turns a name into the layer index that
        ' entities store.
        Return var_global.getActiveDocument().GetLayers().LayerIndexByName(NomeLayer)
    End Function
    '************************************************************
    '*      Determinazione di quanti decimali per la quotatura  *
    '************************************************************
    Private Function PrecQuotatura(ByVal nd As Short) As String
        ' Returns a format with nd decimals for nd from 0 to 8, for example 3 gives "0.000", which
        ' shows 12.3456 as 12.346. Any other value falls back to two decimals.
        Select Case nd
            Case 0 : Return "0"
            Case 1 : Return "0.0"
            Case 2 : Return "0.00"
            Case 3 : Return "0.000"
            Case 4 : Return "0.0000"
            Case 5 : Return "0.00000"
            Case 6 : Return "0.000000"
            Case 7 : Return "0.0000000"
            Case 8 : Return "0.00000000"
            Case Else : Return "0.00"
        End Select
    End Function

    ''' <summary>
    ''' Fills vett_out with points of an order-Nk curve over the control points, spaced evenly in
    ''' the curve parameter, and pins both ends to the first and last control points.
    ''' </summary>
    Private Sub B_Spline(ByVal vett_in() As CubeDoc.Types.co2d, ByVal Nk As Short, ByRef vett_out() As CubeDoc.Types.co2d)
        Dim NPI As Integer = vett_in.GetUpperBound(0)
        Dim Ncp1 As Integer = vett_out.GetUpperBound(0)
        Dim i, j As Integer
        Dim ui, ut, tol As Double

        tol = 0.0000001
        ' ut is the last knot value that B_Basis builds, so the interior samples cover [0, ut).
        ' For example, 5 control points (NPI = 4) with order 3 give ut = 3, and with Ncp1 = 16 the
        ' samples are ui = i*3/16.
        ut = NPI - Nk + 2
        ' bn is resized inside B_Basis through its ByRef parameter, so its starting size is
        ' irrelevant.
        Dim bn(0) As Double
        vett_out(0).x = vett_in(0).x
        vett_out(0).y = vett_in(0).y
        For i = 1 To Ncp1 - 1
            ui = (i / Ncp1) * ut
            ' Caso particolare per evitare possibili errori numerici nell'ultimo punto
            If Math.Abs((ui - (NPI + Nk - 2))) <= tol Then
                vett_out(i).x = vett_in(NPI).x
                vett_out(i).y = vett_in(NPI).y
            Else
                ' Calcolo B-Basis functions...
                B_Basis(NPI, ui, Nk, bn)
                ' Each point is the weighted sum of all control points, using the basis values for
                ' ui.
                vett_out(i).x = 0
                vett_out(i).y = 0
                For j = 0 To NPI
                    vett_out(i).x = vett_out(i).x + bn(j) * vett_in(j).x
                    vett_out(i).y = vett_out(i).y + bn(j) * vett_in(j).y
                Next
            End If
        Next
        ' The last point is copied directly because, at the final knot value, no span passes the
        ' ut < tk(i+1) test and every basis value would be zero.
        vett_out(Ncp1).x = vett_in(NPI).x
        vett_out(Ncp1).y = vett_in(NPI).y
    End Sub
    ''' <summary>
    ''' Evaluates every basis function of order k at ut for NPI_1+1 control points, using an open
    ''' uniform knot vector.
    ''' </summary>
    Private Sub B_Basis(ByVal NPI_1 As Integer, ByVal ut As Double, ByVal k As Integer, ByRef bn() As Double)
        Dim i, j As Integer
        Dim A, B, C, C1, C2 As Double
        Dim n(NPI_1 + 1) As Double
        Dim tk(NPI_1 + k + 1) As Double
        ' bn is sized here so that the caller's array can hold one weight per control point.
        ReDim bn(NPI_1 + 1)

        ' Calcolo nodi t(k)...
        For i = 0 To NPI_1 + k + 1
            ' Builds the knots: k zeros, then 1, 2, ..., then NPI_1-k+2 repeated. For NPI_1 = 4
            ' and k = 3 this gives 0,0,0,1,2,3,3,3,3.
            If i < k Then
                tk(i) = 0
            End If
            If i >= k And i <= NPI_1 Then
                tk(i) = i - k + 1
            End If
            If i > NPI_1 Then
                tk(i) = NPI_1 - k + 2
            End If
        Next
        ' Order-1 basis values: 1 on the knot span that contains ut, 0 elsewhere. Spans whose two
        ' knots are both zero are forced to 0. n(NPI_1+1) stays at its initial 0.
        For i = 0 To NPI_1
            n(i) = 0
            If (ut >= tk(i)) And (ut < tk(i + 1)) Then
                n(i) = 1
            End If
            If (tk(i) = 0) And (tk(i + 1) = 0) Then
                n(i) = 0
            End If
        Next
        ' The Cox-de Boor recursion raises the order from 2 up to k. A term whose knot difference
        ' is zero contributes 0 instead of dividing by zero.
        For j = 2 To k
            For i = 0 To NPI_1
                ' Calcolo B-Basis...
                A = (ut - tk(i)) * n(i)
                B = tk(i + j - 1) - tk(i)
                If B = 0 Then
                    C1 = 0
                Else
                    C1 = A / B
                End If
                ' For i = NPI_1 this reads n(NPI_1+1) and tk(NPI_1+k), both of which fall inside
                ' the arrays as sized above.
                C = (tk(i + j) - ut) * n(i + 1)
                C2 = tk(i + j) - tk(i + 1)
                If C2 = 0 Then
                    C2 = 0
                Else
                    C2 = C / C2
                End If
                bn(i) = C1 + C2
            Next
            ' The new values are copied back into n for the next order, so bn holds the order-k
            ' values on exit.
            For i = 0 To NPI_1
                n(i) = bn(i)
            Next
        Next
    End Sub
End Class

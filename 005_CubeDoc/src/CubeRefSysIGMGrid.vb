''' <summary>
''' Holds one loaded IGM correction grid for Italy and interpolates datum shifts from it. Shift
''' values sit in 1-based arrays laid out row by row: six nodes per row for the planimetric tables
''' and fourteen for the height table. Both transformation methods find the cell that contains a
''' point, check that its four corner indices lie inside the array, and blend the corner values
''' bilinearly. TrasformaETRF2000_ETRF89 works only on GK grids and changes latitude, longitude and
''' height in place. TrasformaWGS84_Roma40 writes its results to output parameters and can chain a
''' second shift through the ED50 tables. The arrays and bounds in params must be filled before
''' either method is called.
''' </summary>
Public Class CubeRefSysIGMGrid
    Public Enum GridTypeEnum
        gtUnknown = 0
        gtGR = 1
        gtGK = 2
    End Enum

    ''' <summary>
    ''' Parameters of one grid. The loader fills arrays from index 1, leaving element 0 unused, and
    ''' derives each Max bound as its Min plus step times cell count.
    ''' </summary>
    Public Class GridItaly
        Public Nome As String
        Public LatMin As Double
        Public LonMin As Double
        Public LatMax As Double
        Public LonMax As Double

        ''' <summary>
        ''' Bound 36 gives elements 0 to 36, room for 36 nodes stored at indices 1 to 36.
        ''' </summary>
        Public Ed50_roma40_lat(36) As Double
        Public Ed50_roma40_lon(36) As Double

        Public Etrf89_Roma40_lat(36) As Double
        Public Etrf89_Roma40_lon(36) As Double

        Public LatMinEtrf As Double
        Public LonMinEtrf As Double
        Public LatMaxEtrf As Double
        Public LonMaxEtrf As Double
        Public Etrf89_2000_lat(36) As Double
        Public Etrf89_2000_lon(36) As Double
        Public Etrf89_2000_alt(36) As Double

        Public LatMinAlt As Double
        Public LonMinAlt As Double
        Public LatMaxAlt As Double
        Public LonMaxAlt As Double

        ''' <summary>
        ''' Bound 140 holds up to 140 height nodes at indices 1 to 140, read by
        ''' TrasformaWGS84_Roma40 as 14 columns by 10 rows.
        ''' </summary>
        Public AltGeoid(140) As Double

        ' Risoluzione questa griglia
        Public StepLon As Double = 0.125
        ''' <summary>
        ''' All steps are in degrees. The latitude step is 5*60/3600 = 1/12 (5 arc minutes) and the
        ''' longitude step is 0.125 (7.5 arc minutes). The height grid uses 2*60/3600 = 1/30 degree
        ''' (2 arc minutes) on both axes.
        ''' </summary>
        Public StepLat As Double = 5 * 60 / 3600
        Public StepLatAlt As Double = 2 * 60 / 3600
        Public StepLonAlt As Double = 2 * 60 / 3600

        Public GridType As GridTypeEnum = GridTypeEnum.gtUnknown
    End Class


    ''' <summary>
    ''' The extension is lower-cased first, so ".GK2" maps to gtGK. Any extension other than the
    ''' five listed gives gtUnknown.
    ''' </summary>
    Public Shared Function GridExtToGridType(ext As String) As GridTypeEnum
        Dim e As String = ext.ToLower
        Select Case e
            Case ".gr1", ".gr2"
                GridExtToGridType = GridTypeEnum.gtGR
            Case ".gk1", ".gk2", ".gk3"
                GridExtToGridType = GridTypeEnum.gtGK
            Case Else
                GridExtToGridType = GridTypeEnum.gtUnknown
        End Select
    End Function

    Public params As New GridItaly

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Compares case-insensitively against the name stored at load time; the loader uses it to find
    ''' an already cached grid.
    ''' </summary>
    Public Function IsNamed(name As String) As Boolean
        IsNamed = String.Compare(params.Nome, name, True) = 0
    End Function

    ''' <summary>
    ''' Interpolates latitude and longitude shifts in arc seconds, plus a height shift, from the
    ''' Etrf89_2000 tables. By default the shifts are subtracted; inverso adds them. Returns False
    ''' without touching the coordinates when the grid is not GK or the point lies outside the
    ''' table.
    ''' </summary>
    Public Function TrasformaETRF2000_ETRF89(ByRef Latitudine As Double, ByRef Longitudine As Double,
                                             ByRef Altitudine As Double, indG As Integer,
                                             Optional inverso As Boolean = False) As Boolean
        If params.GridType <> GridTypeEnum.gtGK Then
            Return False
        End If

        Dim PointLatitude As Double
        Dim PointLongitude As Double

        Dim DeltaAlt As Double
        Dim DeltaLon As Double
        Dim DeltaLat As Double

        Dim Ind0 As Integer
        Dim Ind1 As Integer
        Dim Ind2 As Integer
        Dim Ind3 As Integer

        Dim Pc As Double
        Dim Pp As Double
        Dim Pq As Double
        Dim Pqp As Double

        Dim Sc As Double
        Dim Sp As Double
        Dim Sq As Double
        Dim Sqp As Double

        Dim Tc As Double
        Dim Tp As Double
        Dim Tq As Double
        Dim Tqp As Double

        Dim difLat As Double
        Dim difLon As Double

        Dim StepLon As Double = params.StepLon
        Dim StepLat As Double = params.StepLat
        Dim StepLonAlt As Double = params.StepLonAlt
        Dim StepLatAlt As Double = params.StepLatAlt
        Dim LatMin As Double = params.LatMinEtrf
        Dim LonMin As Double = params.LonMinEtrf
        Dim LatMax As Double = params.LatMaxEtrf
        Dim LonMax As Double = params.LonMaxEtrf

        Try
            Dim NumColonne As Integer = 6

            DeltaLat = Latitudine - LatMin
            DeltaLon = Longitudine - LonMin
            If ((DeltaLat < 0) Or (DeltaLon < 0)) Then
                ' naturalmente bisognerebbe controllare di non superare il max, ma se usiamo
                ' lo stesso numerotore per le deltaLon e le difLon il controllo lo fa in automatico.
                ' e la stessa cosa vale anche per le Lat
                Return False
            End If

            ' determinazione di Indice0
            Dim RigaImat0 As Integer = CInt(Math.Floor((Latitudine - LatMin) / StepLat))
            Dim ColImat0 As Integer = CInt(Math.Floor((Longitudine - LonMin) / StepLon))

            ' determinazione degli altri indici
            Dim i As Integer = NumColonne * RigaImat0 + ColImat0 + 1
            ' Column 5 is the last node of a row, so a cell starting there would take its eastern
            ' corner from the next row.
            If ColImat0 >= NumColonne - 1 Then
                Return False
            End If

            ' Nodes are numbered row by row from the south-west, six per row. Ind0 is the
            ' lower-left corner, Ind1 the node to its east, Ind3 the node to its north and Ind2
            ' the diagonal one. Example: a point 0.1 degrees north and 0.3 east of the minimum
            ' gives row floor(1.2) = 1 and column floor(2.4) = 2, so Ind0 = 9, Ind1 = 10, Ind3 =
            ' 15 and Ind2 = 16.
            Ind0 = (i)
            Ind1 = (i + 1)
            Ind2 = (Ind0 + NumColonne + 1)
            Ind3 = (Ind0 + NumColonne)

            Dim n As Integer = params.Etrf89_2000_lat.GetUpperBound(0)

            Dim aa1 As Boolean = (Ind0 >= 1) And (Ind0 <= n)
            Dim aa2 As Boolean = (Ind1 >= 1) And (Ind1 <= n)
            Dim aa3 As Boolean = (Ind2 >= 1) And (Ind2 <= n)
            Dim aa4 As Boolean = (Ind3 >= 1) And (Ind3 <= n)

            ' With 36 nodes the highest valid Ind2 is 36, which limits the row to 0..4. A point
            ' past the last row ends here with False; points south or west of the minimum were
            ' already rejected above.
            If Not (aa1 And aa2 And aa3 And aa4) Then
                Return False
            End If

            ' Determinazione dei Valori della Latitudine
            PointLatitude = LatMin + (RigaImat0 * StepLat)

            ' Determinazione dei Valori della Longitudine
            PointLongitude = LonMin + (ColImat0 * StepLon)


            ' determinazione dei parametri di trasformazione
            Pc = params.Etrf89_2000_lat(Ind0)
            ' Each quantity gets its own four corners, in the order Ind0, Ind1, Ind2, Ind3:
            ' latitude in Pc, Sc, Tc, Pqp; longitude in Pp, Sp, Tp, Sqp; height in Pq, Sq, Tq,
            ' Tqp.
            Pp = params.Etrf89_2000_lon(Ind0)
            Pq = params.Etrf89_2000_alt(Ind0)

            Sc = params.Etrf89_2000_lat(Ind1)
            Sp = params.Etrf89_2000_lon(Ind1)
            Sq = params.Etrf89_2000_alt(Ind1)

            Tc = params.Etrf89_2000_lat(Ind2)
            Tp = params.Etrf89_2000_lon(Ind2)
            Tq = params.Etrf89_2000_alt(Ind2)

            Pqp = params.Etrf89_2000_lat(Ind3)
            Sqp = params.Etrf89_2000_lon(Ind3)
            Tqp = params.Etrf89_2000_alt(Ind3)

            ' Calcolo distanza secondi di latitudine
            difLat = (Latitudine - PointLatitude) / StepLat

            ' Calcolo distanza secondi di longutidine
            difLon = (Longitudine - PointLongitude) / StepLon

            ' Bilinear blend, with difLon and difLat running from 0 to 1 across the cell. At (0,0)
            ' it gives the Ind0 value, at (1,0) Ind1, at (0,1) Ind3 and at (1,1) Ind2. In the
            ' example above the weights are difLat = 0.2 and difLon = 0.4. DeltaLat and DeltaLon
            ' now hold the shifts, no longer the offsets from the minimum.
            DeltaLat = Pc + (Sc - Pc) * difLon + (Pqp - Pc) * difLat +
                       (Pc + Tc - Sc - Pqp) * difLon * difLat

            DeltaLon = Pp + (Sp - Pp) * difLon + (Sqp - Pp) * difLat +
                       (Pp + Tp - Sp - Sqp) * difLon * difLat


            DeltaAlt = Pq + (Sq - Pq) * difLon + (Tqp - Pq) * difLat +
                       (Pq + Tq - Sq - Tqp) * difLon * difLat

            ' The latitude and longitude shifts are in arc seconds and become degrees through
            ' /3600; the height shift is applied as is.
            If inverso = True Then
                Latitudine += DeltaLat / 3600
                Longitudine += DeltaLon / 3600
                Altitudine += DeltaAlt
            Else
                Latitudine -= DeltaLat / 3600
                Longitudine -= DeltaLon / 3600
                Altitudine -= DeltaAlt
            End If


        Catch ex As Exception
        End Try
        Return True

    End Function

    ''' <summary>
    ''' Computes Roma40 coordinates into U1 and U2 and the height into Quota. Horizontal shifts come
    ''' from the Etrf89_Roma40 tables on the LatMin/LonMin grid. The height comes from the separate
    ''' AltGeoid grid at LatAlt and LonAlt and is applied to Ualt. Inverso flips the sign of every
    ''' shift.
    ''' </summary>
    Public Function TrasformaWGS84_Roma40(Latitudine As Double, Longitudine As Double, Altitudine As Double,
                                          LatAlt As Double, LonAlt As Double, Ualt As Double,
                                          indG As Integer, NomeDatumInCorso As String, aUTM As Boolean,
                                          ByRef U1 As Double, ByRef U2 As Double, ByRef Quota As Double,
                                          Optional Inverso As Boolean = False) As Boolean

        Dim PointLatitude As Double
        Dim PointLongitude As Double

        Dim DeltaLon As Double
        Dim DeltaLat As Double

        Dim Ind0 As Integer
        Dim Ind1 As Integer
        Dim Ind2 As Integer
        Dim Ind3 As Integer

        Dim Pc As Double
        Dim Pp As Double
        Dim Pq As Double
        Dim Pqp As Double

        Dim Sc As Double
        Dim Sp As Double
        Dim Sqp As Double

        Dim Tc As Double
        Dim Tp As Double
        Dim Tq As Double
        Dim Tqp As Double

        Dim difLat As Double
        Dim difLon As Double

        Dim StepLon As Double = params.StepLon
        Dim StepLat As Double = params.StepLat
        Dim StepLonAlt As Double = params.StepLonAlt
        Dim StepLatAlt As Double = params.StepLatAlt
        Dim LatMin As Double = params.LatMin
        Dim LonMin As Double = params.LonMin
        Dim LatMax As Double = params.LatMax
        Dim LonMax As Double = params.LonMax
        Dim LatMinAlt As Double = params.LatMinAlt
        Dim LonMinAlt As Double = params.LonMinAlt
        Dim LatMaxAlt As Double = params.LatMaxAlt
        Dim LonMaxAlt As Double = params.LonMaxAlt

        Try
            ' Datum names containing "IGM95" copy the coordinates through with no horizontal
            ' shift, but the height step below still runs.
            If InStr(NomeDatumInCorso, "IGM95") > 0 Then
                U1 = Latitudine
                U2 = Longitudine
            Else
                Dim NumColonne As Integer = 6

                DeltaLat = Latitudine - LatMin
                DeltaLon = Longitudine - LonMin
                If ((DeltaLat < 0) Or (DeltaLon < 0)) Then
                    ' naturalmente bisognerebbe controllare di non superare il max, ma se usiamo
                    ' lo stesso numerotore per le deltaLon e le difLon il controllo lo fa in automatico.
                    ' e la stessa cosa vale anche per le Lat
                    Return False
                End If

                ' determinazione di Indice0
                Dim RigaImat0 As Integer = CInt(Math.Floor((Latitudine - LatMin) / StepLat))
                Dim ColImat0 As Integer = CInt(Math.Floor((Longitudine - LonMin) / StepLon))

                ' determinazione degli altri indici
                Dim i As Integer = NumColonne * RigaImat0 + ColImat0 + 1
                ' Uses the same six-column cell search and corner numbering as
                ' TrasformaETRF2000_ETRF89.
                If ColImat0 >= NumColonne - 1 Then
                    Return False
                End If

                Ind0 = (i)
                Ind1 = (i + 1)
                Ind2 = (Ind0 + NumColonne + 1)
                Ind3 = (Ind0 + NumColonne)

                Dim n As Integer = params.Etrf89_Roma40_lat.GetUpperBound(0)

                Dim aa1 As Boolean = (Ind0 >= 1) And (Ind0 <= n)
                Dim aa2 As Boolean = (Ind1 >= 1) And (Ind1 <= n)
                Dim aa3 As Boolean = (Ind2 >= 1) And (Ind2 <= n)
                Dim aa4 As Boolean = (Ind3 >= 1) And (Ind3 <= n)

                If Not (aa1 And aa2 And aa3 And aa4) Then
                    Return False
                End If

                ' Determinazione dei Valori della Latitudine
                PointLatitude = LatMin + (RigaImat0 * StepLat)

                ' Determinazione dei Valori della Longitudine
                PointLongitude = LonMin + (ColImat0 * StepLon)


                ' determinazione dei parametri di trasformazione
                Pc = params.Etrf89_Roma40_lat(Ind0)
                Pp = params.Etrf89_Roma40_lon(Ind0)
                Sc = params.Etrf89_Roma40_lat(Ind1)
                Sp = params.Etrf89_Roma40_lon(Ind1)
                Tc = params.Etrf89_Roma40_lat(Ind2)
                Tp = params.Etrf89_Roma40_lon(Ind2)
                Pqp = params.Etrf89_Roma40_lat(Ind3)
                Sqp = params.Etrf89_Roma40_lon(Ind3)

                ' Calcolo distanza secondi di latitudine
                difLat = (Latitudine - PointLatitude) / StepLat

                ' Calcolo distanza secondi di longutidine
                difLon = (Longitudine - PointLongitude) / StepLon

                DeltaLat = Pc + (Sc - Pc) * difLon + (Pqp - Pc) * difLat + (Pc + Tc - Sc - Pqp) * difLon * difLat

                DeltaLon = Pp + (Sp - Pp) * difLon + (Sqp - Pp) * difLat + (Pp + Tp - Sp - Sqp) * difLon * difLat


                If Inverso = True Then
                    U1 = Latitudine + DeltaLat / 3600
                    U2 = Longitudine + DeltaLon / 3600
                Else
                    U1 = Latitudine - DeltaLat / 3600
                    U2 = Longitudine - DeltaLon / 3600
                End If

                ' The shifted result must lie within LatMin..LatMax and LonMin..LonMax. Otherwise
                ' False is returned, with U1 and U2 already written.
                If U1 < LatMin Or U1 > LatMax Or U2 < LonMin Or U2 > LonMax Then
                    Return False
                End If

                ' With aUTM, a second shift is interpolated from the Ed50_roma40 tables on the
                ' same cell and weights. It is applied with the opposite sign to the first shift.
                If (aUTM = True) Then
                    ' allora dobbiamo fare una seconda rototraslazione.

                    Pc = params.Ed50_roma40_lat(Ind0)
                    Pp = params.Ed50_roma40_lon(Ind0)

                    Sc = params.Ed50_roma40_lat(Ind1)
                    Sp = params.Ed50_roma40_lon(Ind1)

                    Tc = params.Ed50_roma40_lat(Ind2)
                    Tp = params.Ed50_roma40_lon(Ind2)

                    ' coefficenti dell'equazione di trasformazione
                    difLat = (Latitudine - PointLatitude)
                    difLon = (Longitudine - PointLongitude)

                    difLat = difLat / StepLat
                    difLon = difLon / StepLon

                    ' determinazione dei parametri di trasformazione
                    Pqp = params.Ed50_roma40_lat(Ind3)
                    Sqp = params.Ed50_roma40_lon(Ind3)


                    DeltaLat = (Pc + (Sc - Pc) * difLon + (Pqp - Pc) * difLat +
                                ((Pc + Tc) - Sc - Pqp) * difLon * difLat)
                    DeltaLon = (Pp + (Sp - Pp) * difLon + (Sqp - Pp) * difLat +
                                ((Pp + Tp) - Sp - Sqp) * difLon * difLat)

                    If (Inverso = True) Then
                        U1 = U1 - DeltaLat / 3600
                        U2 = U2 - DeltaLon / 3600
                    Else
                        U1 = U1 + DeltaLat / 3600
                        U2 = U2 + DeltaLon / 3600
                    End If

                End If
            End If
            ' ---------------------------------------------------------------------------------------
            ' *** Trasformazione della quota dal sistema IGM95 al sistema Roma40

            Dim NumColonneAlt As Integer = 14


            ' determinazione di Indice0
            Dim RigaImat0Alt As Integer = CInt(Math.Floor((LatMaxAlt - LatAlt) / StepLatAlt))
            ' The height grid counts rows down from LatMaxAlt, so row 0 is the northernmost band;
            ' each row has fourteen nodes.
            Dim ColImat0Alt As Integer = CInt(Math.Floor((LonAlt - LonMinAlt) / StepLonAlt))
            ' Column 13 is the last node of a row, so a cell cannot start there.
            If ColImat0Alt >= NumColonneAlt - 1 Then
                Return False
            End If

            ' determinazione degli altri indici
            Dim k As Integer = NumColonneAlt * RigaImat0Alt + ColImat0Alt + 1

            ' k is the north-west node of the cell. Ind3 = k and Ind2 = k + 1 lie on the northern
            ' row; Ind0 = k + 14 and Ind1 = k + 15 lie on the row below. With 140 nodes the row is
            ' limited to 0..8.
            Ind0 = (k + NumColonneAlt)
            Ind1 = (k + NumColonneAlt + 1)
            Ind2 = (k + 1)
            Ind3 = (k)

            Dim n1 As Integer = params.AltGeoid.GetUpperBound(0)

            Dim aaa1 As Boolean = (Ind0 >= 1) And (Ind0 <= n1)
            Dim aaa2 As Boolean = (Ind1 >= 1) And (Ind1 <= n1)
            Dim aaa3 As Boolean = (Ind2 >= 1) And (Ind2 <= n1)
            Dim aaa4 As Boolean = (Ind3 >= 1) And (Ind3 <= n1)

            If Not (aaa1 And aaa2 And aaa3 And aaa4) Then
                Return False
            End If

            ' determinazione dei parametri di trasformazione
            Pq = params.AltGeoid(Ind0)
            Pqp = params.AltGeoid(Ind1)
            Tq = params.AltGeoid(Ind2)
            Tqp = params.AltGeoid(Ind3)

            ' Determinazione dei Valori della Latitudine
            PointLatitude = LatMaxAlt - StepLatAlt * (RigaImat0Alt + 1) ' è il Max - lo step
            ' Determinazione dei Valori della Longitudine
            PointLongitude = LonMinAlt + StepLonAlt * ColImat0Alt       ' è il Min + lo step

            ' PointLatitude is the southern edge of the cell, so difLat grows northward from the
            ' Ind0/Ind1 row. Example with a step of 1/30: a point 0.05 south of LatMaxAlt and 0.05
            ' east of LonMinAlt gives row 1 and column 1. That makes k = 16 with corners 30, 31,
            ' 17 and 16, and difLat = difLon = 0.5.
            difLat = LatAlt - PointLatitude
            difLon = (LonAlt - PointLongitude) / StepLonAlt  ' è la distanza normalizzata !!
            difLat = difLat / StepLatAlt  ' è la distanza normalizzata !!

            ' Pc, Pp, Sc and Sp are reused as the bilinear coefficients: the south-west value, the
            ' eastward slope toward Ind1, the northward slope toward Ind3, and the cross term.
            Pc = Pq
            Pp = (Pqp - Pq)
            Sc = (Tqp - Pq)
            Sp = (Pq + Tq - Pqp - Tqp)

            ' The interpolated geoid value is subtracted from Ualt by default and added when
            ' Inverso is set.
            If Inverso = True Then
                Quota = Ualt + (Pc + Pp * difLon + Sc * difLat + Sp * difLon * difLat)
            Else
                Quota = Ualt - (Pc + Pp * difLon + Sc * difLat + Sp * difLon * difLat)
            End If
        Catch ex As Exception
        End Try
        Return True


    End Function

End Class

''' <summary>
''' Ellipsoid constants are passed by position, and the order differs between routines. GeogRad2ECEF
''' takes the semi-major axis, then eN. The ECEF-to-geographic routines take eN, then AsseMin, then
''' AsseMax. Swapping them raises no error and only gives wrong coordinates.
''' </summary>
Public Module ECEFvsGeog

    'A function that converts geodetic coordinates (latitude, longitude, height) to Cartesian ECEF coordinates (X, Y, Z).
    Public Sub GeogRad2ECEF(ByVal LatiRad As Double, ByVal LongRad As Double, ByVal Altitudine As Double, ByRef Xt As Double, ByRef Yt As Double, ByRef Zt As Double, ByVal AsseM As Double, ByVal eN As Double)

        'N is the radius of curvature in the prime vertical.

        Dim SinLat As Double
        Dim CosLat As Double
        Dim SinLong As Double
        Dim CosLong As Double
        Dim N As Double


        SinLat = Math.Sin(LatiRad)
        CosLat = Math.Cos(LatiRad)
        SinLong = Math.Sin(LongRad)
        CosLong = Math.Cos(LongRad)

        ' eN enters as the squared eccentricity, so N equals AsseM at the equator and grows toward
        ' the poles.
        N = AsseM / Math.Sqrt(1 - eN * SinLat * SinLat)

        Xt = (N + Altitudine) * CosLat * CosLong
        Yt = (N + Altitudine) * CosLat * SinLong
        ' Z uses N(1 - eN) instead of N because the ellipsoid is flattened. X and Y share the
        ' distance (N + h)cos(lat) from the polar axis.
        Zt = ((N * (1 - eN)) + Altitudine) * SinLat

    End Sub

    'A function that converts Cartesian ECEF coordinates (X, Y, Z) to geodetic coordinates (lat, long, height).
    Public Sub ECEF2GeogRad(ByVal Xt As Double, ByVal Yt As Double, ByVal Zt As Double, ByRef LatitudineRad As Double, ByRef LongitudineRad As Double, ByRef Quota As Double, ByVal eN As Double, ByVal AsseMin As Double, ByVal AsseMax As Double)
        Dim N As Double
        Dim PrimoGrado As Double
        Dim SecondoGrado As Double
        Dim Valore As Double


        ' Atan only returns -π/2..π/2, so the two corrections below move points with negative X
        ' into the other half. Xt = 0 makes Yt / Xt ±Infinity, which Atan maps to ±π/2.
        LongitudineRad = Math.Atan(Yt / Xt)

        If (Yt >= 0) And (Xt < 0) Then LongitudineRad = LongitudineRad + Math.PI
        If (Yt < 0) And (Xt < 0) Then LongitudineRad = LongitudineRad - Math.PI

        ' PrimoGrado is eN / (1 - eN). Valore is an auxiliary latitude that gives the latitude in
        ' one step, with no iteration or convergence check.
        PrimoGrado = eN / (1 - eN)
        SecondoGrado = Math.Sqrt(Xt * Xt + Yt * Yt)
        Valore = Math.Atan((Zt * AsseMax) / (SecondoGrado * AsseMin))
        Dim SenoValore As Double = Math.Sin(Valore)
        Dim CosenoValore As Double
        Dim Gradi3 As Double = SenoValore * SenoValore * SenoValore
        CosenoValore = Math.Cos(Valore)
        Dim Gradi33 As Double = CosenoValore * CosenoValore * CosenoValore

        LatitudineRad = Math.Atan((Zt + PrimoGrado * AsseMin * Gradi3) / (SecondoGrado - eN * AsseMax * Gradi33))

        N = AsseMax / Math.Sqrt(1 - (eN * Math.Sin(LatitudineRad) * Math.Sin(LatitudineRad)))
        ' Height here always divides by cos(lat), while _ECEF2GeogRad switches formula above π/4.
        Quota = (SecondoGrado / Math.Cos(LatitudineRad)) - N
    End Sub

    'A function that converts Cartesian ECEF coordinates (X, Y, Z) to geodetic coordinates (lat, long, height).
    Public Function _ECEF2GeogRad(ByVal Xt As Double, ByVal Yt As Double, ByVal Zt As Double, ByRef LatitudineRad As Double, ByRef LongitudineRad As Double, ByRef Quota As Double, ByVal eN As Double, ByVal AsseMin As Double, ByVal AsseMax As Double) As Boolean
        ' Geocentric Latitude And Longitude
        ' y and z are in same units
        ' +x forward from earth center
        ' +y East from Greenwich
        ' +z refers to North
        ' North = +
        ' East  = +

        Dim EE As Double
        Dim P As Double
        Dim Q As Double
        Dim MaxIterInADL As Integer
        Dim IndiceIterADL As Integer
        Dim result As Boolean


        ' result stays False unless every step succeeds. On False, longitude and height are left
        ' as passed in.
        result = False

        EE = AsseMax * eN
        P = Math.Sqrt(Xt * Xt + Yt * Yt)
        ' Q is tan(latitude), and the start value is Zt / P scaled by 1 / (1 - eN). P = 0 gives an
        ' infinite or NaN start, so the change never meets the tolerance and the call returns
        ' False.
        Q = Zt / P / (1 - eN)
        MaxIterInADL = 10
        IndiceIterADL = 0

        While (IndiceIterADL < MaxIterInADL)

            IndiceIterADL += 1
            Dim BB As Double = Q
            Q = Zt / (P - EE / Math.Sqrt(1 + (1 - eN) * Q * Q))
            If Math.Abs(Q - BB) <= 0.0000000000001 Then Exit While

        End While

        ' Only a stop within the first nine passes counts as success. Reaching the tenth pass
        ' returns False even if that pass met the tolerance.
        If (IndiceIterADL < MaxIterInADL) Then

            LatitudineRad = Math.Atan(Q)

            Dim LatSeno = Math.Sin(LatitudineRad)
            Dim LatCosn = Math.Cos(LatitudineRad)

            If (Xt = 0) And (Yt = 0) Then
                result = False
            Else

                LongitudineRad = Math.Atan2(Yt, Xt)

                Dim Denominat = Math.Sqrt(1 - eN * LatSeno * LatSeno)
                Dim NormRad = AsseMax / Denominat

                ' The threshold is π/4 in radians. Below it cos(lat) is at least 0.707, and above
                ' it sin(lat) is, so the divisor never gets small. At a pole the first form would
                ' divide by zero.
                If Math.Abs(LatitudineRad) < 0.785398163 Then

                    Quota = (P / LatCosn) - NormRad
                Else
                    ' Same height written with sin: Zt / sin(lat) - N(1 - eN).
                    Quota = Zt / LatSeno - NormRad + eN * NormRad
                End If

                result = True

            End If

        Else
            'iterazione impossibile
            result = False
        End If

        Return result

    End Function

#Region "Alias per utilizzare CO3G e CO3D"

    'A function that converts Cartesian ECEF coordinates (X, Y, Z) to geodetic coordinates (lat, long, height).
    Public Function ECEF2GeogRad(ByVal ecef As Types.co3d) As Types.co3g

        Dim llh As Types.co3g

        ' Order here is eN, AsseMin, AsseMax. The GeogRad2ECEF calls below take AsseMax, then eN.
        ECEF2GeogRad(ecef.x, ecef.y, ecef.z, llh.Lat, llh.Lon, llh.Alt, _
                     0.006694379990141124, 6356752.31424518, 6378137)

        Return llh
    End Function

    'A function that converts Cartesian ECEF coordinates (X, Y, Z) to geodetic coordinates (lat, long, height).
    Public Function ECEF2GeogDeg(ByVal ecef As Types.co3d) As Types.co3g

        Dim llh As Types.co3g

        ECEF2GeogRad(ecef.x, ecef.y, ecef.z, llh.Lat, llh.Lon, llh.Alt, _
                     0.006694379990141124, 6356752.31424518, 6378137)

        llh.toDegrees()

        Return llh
    End Function

    'A function that converts geodetic coordinates (latitude, longitude, height) to Cartesian ECEF coordinates (X, Y, Z).
    Public Function GeogRad2ECEF(ByVal llh As Types.co3g) As Types.co3d

        Dim ecef As Types.co3d

        GeogRad2ECEF(llh.Lat, llh.Lon, llh.Alt, ecef.x, ecef.y, ecef.z, _
                     6378137, 0.006694379990141124)

        Return ecef
    End Function

    'A function that converts geodetic coordinates (latitude, longitude, height) to Cartesian ECEF coordinates (X, Y, Z).
    Public Function GeogRad2ECEF(ByVal lat As Double, ByVal lon As Double, ByVal height As Double) As Types.co3d
        Dim llh As Types.co3g
        llh.setllh(lat, lon, height)
        Return GeogRad2ECEF(llh)
    End Function


    'A function that converts geodetic coordinates (latitude, longitude, height) to Cartesian ECEF coordinates (X, Y, Z).
    Public Function GeogDeg2ECEF(ByVal llh As Types.co3g) As Types.co3d

        Dim ecef As Types.co3d

        ' The input is in degrees and is converted before the radian routine is called.
        llh.toRadians()

        GeogRad2ECEF(llh.Lat, llh.Lon, llh.Alt, ecef.x, ecef.y, ecef.z, _
                     6378137, 0.006694379990141124)

        Return ecef
    End Function

    'A function that converts geodetic coordinates (latitude, longitude, height) to Cartesian ECEF coordinates (X, Y, Z).
    Public Function GeogDeg2ECEF(ByVal lat As Double, ByVal lon As Double, ByVal height As Double) As Types.co3d
        Dim llh As Types.co3g
        llh.setllh(lat, lon, height)
        Return GeogDeg2ECEF(llh)
    End Function


    'Moves an ECEF point along the ellipsoid normal by the difference between two reference heights.
    Public Function ChangeECEFRefPoint(ByVal ecef As Types.co3d, _
                                       ByVal currRefPointHeight As Double, _
                                       ByVal newRefPointHeight As Double) As Types.co3d

        Dim llh As Types.co3g
        Dim deltaHeight As Double

        ' Example: current 120.0 and new 122.5 give delta 2.5, so the point rises 2.5 units along
        ' the normal. A negative delta lowers it.
        deltaHeight = newRefPointHeight - currRefPointHeight

        ' A zero delta returns the point untouched and skips a round trip that could shift it
        ' slightly.
        If deltaHeight = 0.0 Then
            Return ecef
        End If

        ' The round trip uses the one-step ECEF2GeogRad, so the result carries that method's
        ' error.
        ECEF2GeogRad(ecef.x, ecef.y, ecef.z, llh.Lat, llh.Lon, llh.Alt, _
                     0.006694379990141124, 6356752.31424518, 6378137)

        llh.Alt += deltaHeight

        GeogRad2ECEF(llh.Lat, llh.Lon, llh.Alt, ecef.x, ecef.y, ecef.z, _
                     6378137, 0.006694379990141124)

        Return ecef
    End Function

    'Moves an ECEF point along the ellipsoid normal by the difference between two reference heights.
    Public Function ChangeECEFRefPoint(ByVal ecefX As Double, ByVal ecefY As Double, ByVal ecefZ As Double, _
                                       ByVal currRefPointHeight As Double, _
                                       ByVal newRefPointHeight As Double) As Types.co3d
        Dim ecef As Types.co3d
        ecef.setxyz(ecefX, ecefY, ecefZ)
        Return ChangeECEFRefPoint(ecef, currRefPointHeight, newRefPointHeight)
    End Function

#End Region

End Module

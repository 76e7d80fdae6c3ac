''' <summary>
''' Proiezioni cartografiche usate da Geodesia: per ogni proiezione una funzione GetX che ricava
''' dall'ellissoide (asse maggiore, inverso dello schiacciamento) l'asse minore, l'eccentricità e
''' le costanti della proiezione, e le coppie X_From_Geographic_To_Cartesian /
''' X_From_Cartesian_To_Geographic. Formule della EPSG Guidance Note 7-2; angoli in radianti,
''' Ecc è l'eccentricità prima e (non e²), come la restituiscono le GetX.
''' </summary>
Namespace Global.Geo

    ''' <summary>
    ''' Lambert conic 2SP constants filled by GetLambert2p: cone constant n, F, and rF, the radius
    ''' at the latitude of the false origin. rF is already multiplied by the semi-major axis.
    ''' </summary>
    Public Structure Lambert2sp
        Public n As Double
        Public F As Double
        Public rF As Double
    End Structure

    ''' <summary>
    ''' Lambert conic 1SP and West Orientated constants filled by GetLambert1p. The scale factor is
    ''' not stored; the conversions multiply F and r0 by k0 on each call.
    ''' </summary>
    Public Structure Lambert1sp
        Public n As Double
        Public F As Double
        ''' <summary>a·F·t0^n, senza il fattore di scala</summary>
        Public r0 As Double
    End Structure

    ''' <summary>
    ''' Lambert near-conformal constants from GetLambertNC. A1 to E1 are the meridian-arc series in
    ''' the third flattening. A1 carries a π/180 factor so ArcoNC can use latitude in degrees. s0 is
    ''' the arc at Lat0, Nu0 the prime-vertical radius there, and A = 1/(6·ρ0·ν0).
    ''' </summary>
    Public Structure LambertNC
        Public A As Double
        Public A1 As Double
        Public B1 As Double
        Public C1 As Double
        Public D1 As Double
        Public E1 As Double
        Public s0 As Double
        Public Nu0 As Double
    End Structure

    ''' <summary>
    ''' Lambert azimuthal equal-area constants: qP is q at the pole, Beta0 the authalic latitude of
    ''' the origin, Rq the authalic radius, and D the scale correction between east and north. On a
    ''' sphere D is 1 and Rq equals a.
    ''' </summary>
    Public Structure LambertAEA
        Public qP As Double
        Public Beta0 As Double
        Public Rq As Double
        Public D As Double
    End Structure

    ''' <summary>
    ''' Only q at the pole is stored. The standard parallel comes as Lat0 on every conversion call.
    ''' </summary>
    Public Structure LambertCEAS
        Public qP As Double
    End Structure

    ''' <summary>
    ''' Krovak constants A, B and t0 from GetKrovak. The longitude of origin, the azimuth, the
    ''' pseudo standard parallel and the scale are passed again to each conversion.
    ''' </summary>
    Public Structure Krovak
        Public A As Double
        Public B As Double
        Public t0 As Double
    End Structure

    Public Structure Mercator2Sp
        ''' <summary>
        ''' Equatorial scale factor that makes the standard parallel true to scale. The 2SP
        ''' conversions pass it to the 1SP formulas.
        ''' </summary>
        Public k0 As Double
    End Structure

    Public Structure Cassini
        ''' <summary>
        ''' Meridian arc from the equator to the latitude of origin. The hyperbolic variant uses it
        ''' too.
        ''' </summary>
        Public M0 As Double
    End Structure

    ''' <summary>
    ''' Transverse Mercator constants: B is the rectifying radius, M0 the Krüger-series northing of
    ''' Lat0, h the four forward and hi the four inverse series coefficients. The arrays are indexed
    ''' i - 1 for terms i = 1 to 4.
    ''' </summary>
    Public Structure Transverser_Mercator
        Public B As Double
        Public M0 As Double
        Public h() As Double
        Public hi() As Double
    End Structure

    ''' <summary>
    ''' Hotine constants from GetHOblique_Mercator. A already includes the scale factor. Gamma0 is
    ''' the azimuth of the centre line on the sphere, Lambda0 the longitude of its crossing point.
    ''' Uc is used only by variant B.
    ''' </summary>
    Public Structure HObliqueMercator
        Public A As Double
        Public B As Double
        Public H As Double
        Public Gamma0 As Double
        Public Lambda0 As Double
        Public Uc As Double
    End Structure

    ''' <summary>
    ''' Rosenmund (Gauss sphere) constants. Lat0 and Long0 are kept; R is the sphere radius times
    ''' the scale; K makes Lat0 map to the sphere latitude b0.
    ''' </summary>
    Public Structure RosenmundObliqueMercator
        Public Lat0 As Double
        Public Long0 As Double
        Public R As Double
        Public Alfa As Double
        Public b0 As Double
        Public K As Double
    End Structure

    ''' <summary>
    ''' Laborde constants: B and C map the ellipsoid onto a sphere of radius R, and LatS is the
    ''' sphere latitude of the origin used for the rotation. The scale factor is folded into R.
    ''' </summary>
    Public Structure LObliqueMercator
        Public B As Double
        Public LatS As Double
        Public R As Double
        Public C As Double
    End Structure

    ''' <summary>
    ''' Oblique stereographic constants: R = √(ρ0·ν0) is the conformal sphere radius, n and c map
    ''' latitude to the conformal latitude, and Chi0 is the conformal latitude of the origin. On a
    ''' sphere c is 1 and Chi0 equals Lat0.
    ''' </summary>
    Public Structure OEStereographic
        Public R As Double
        Public n As Double
        Public c As Double
        Public Chi0 As Double
        Public Lat0 As Double
    End Structure

    Public Structure AmericanPolyConic
        ''' <summary>
        ''' Meridian arc to the latitude of origin, subtracted so that Lat0 maps to the false
        ''' northing.
        ''' </summary>
        Public M0 As Double
    End Structure

    Public Structure PolarStereographic
        ''' <summary>
        ''' k0 comes from the standard parallel through GetPolarStereographicVB. Nord selects the
        ''' north pole (True) or the south pole.
        ''' </summary>
        Public k0 As Double
        Public Nord As Boolean
    End Structure

    ''' <summary>
    ''' Albers constants: cone constant n, C = m1² + n·q1, and Rho0, the radius at the latitude of
    ''' the false origin (already multiplied by a).
    ''' </summary>
    Public Structure AlbersEqualArea
        Public n As Double
        Public C As Double
        Public Rho0 As Double
    End Structure

    Public Structure ModifiedAzimuthalEquidistant
        ''' <summary>
        ''' Prime-vertical radius at the latitude of origin, used by both directions as the length
        ''' unit of the series.
        ''' </summary>
        Public Nu0 As Double
    End Structure

    Public Structure GuamProjection
        ''' <summary>
        ''' Meridian arc to Lat0, subtracted from the northing in both directions.
        ''' </summary>
        Public M0 As Double
    End Structure

    Public Structure Bonne
        ''' <summary>
        ''' m0 is mF at Lat0. Arco0 is the meridian arc to Lat0; together they place the cone apex
        ''' at R0 + Arco0 from the equator.
        ''' </summary>
        Public m0 As Double
        Public Arco0 As Double
    End Structure

    ''' <summary>
    ''' Each GetX runs Ellissoide first and returns False if the semi-major axis is not positive.
    ''' Most also run Valido on the constants they fill. The conversion Subs report nothing; the
    ''' inverse Functions return Valido of the computed latitude and longitude.
    ''' </summary>
    Public Module Proiezioni

        Private Const MezzoPi As Double = Math.PI / 2
        Private Const QuartoPi As Double = Math.PI / 4

        '
        '##################################################################################  FUNZIONI DI SERVIZIO
        '
        ''' <summary>
        ''' Asse minore ed eccentricità da asse maggiore e inverso dello schiacciamento; Flat 0 è la
        ''' sfera.
        ''' </summary>
        Private Function Ellissoide(ByVal AsseMaggiore As Double, ByVal Flat As Double, ByRef AsseMinore As Double, ByRef ecc As Double) As Boolean
            ' The ByRef outputs are left untouched when False is returned.
            If AsseMaggiore <= 0 Then Return False
            If Flat = 0.0# Then
                AsseMinore = AsseMaggiore
            Else
                ' b = a·(1 − 1/Flat). For example, a = 6378137 and Flat = 298.257223563 give b ≈
                ' 6356752.314.
                AsseMinore = AsseMaggiore * (Flat - 1.0#) / Flat
            End If
            ' e = √(1 − b²/a²). This is about 0.0818 with the values above, and exactly 0 on the
            ' sphere.
            ecc = Math.Sqrt(1.0# - (AsseMinore * AsseMinore) / (AsseMaggiore * AsseMaggiore))
            Return True
        End Function

        Private Function Asinh(ByVal x As Double) As Double
            ' ln(x + √(x² + 1)). Asinh(0) = 0. The Transverse Mercator uses it to get the
            ' isometric latitude from tan φ.
            Return Math.Log(x + Math.Sqrt(x * x + 1))
        End Function

        Private Function Atanh(ByVal x As Double) As Double
            ' Defined for |x| < 1; x = ±1 gives ±infinity, which Valido later turns into False.
            Return 0.5 * Math.Log((1 + x) / (1 - x))
        End Function

        Private Function Segno(ByVal x As Double) As Double
            ' Zero counts as positive, so a cone constant or origin latitude of exactly 0 takes
            ' the northern branch in the inverses.
            Return If(x < 0, -1.0#, 1.0#)
        End Function

        ''' <summary>m = cos φ / √(1 − e² sin² φ)</summary>
        Private Function mF(ByVal Lat As Double, ByVal e As Double) As Double
            ' At the equator this is 1 and at a pole it is 0; with e = 0 it reduces to cos φ.
            Return Math.Cos(Lat) / Math.Sqrt(1 - e * e * Math.Sin(Lat) ^ 2)
        End Function

        ''' <summary>t = tan(π/4 − φ/2) / [(1 − e sin φ)/(1 + e sin φ)]^(e/2)</summary>
        Private Function tF(ByVal Lat As Double, ByVal e As Double) As Double
            Dim es As Double = e * Math.Sin(Lat)
            ' At the equator tan(π/4) = 1 and e·sin φ = 0, so t = 1. t falls to 0 towards the
            ' north pole.
            Return Math.Tan(QuartoPi - Lat / 2) / ((1 - es) / (1 + es)) ^ (e / 2)
        End Function

        ''' <summary>Latitudine da t' per iterazione (coniche conformi).</summary>
        Private Function LatDaT(ByVal t As Double, ByVal e As Double) As Double
            ' Starts from the spherical latitude and repeats the fixed-point step. For t = 1 the
            ' start is 0, the first step also gives 0, and the function returns 0 at once.
            Dim Lat As Double = MezzoPi - 2 * Math.Atan(t)
            For i As Integer = 1 To 30
                Dim es As Double = e * Math.Sin(Lat)
                Dim Nuova As Double = MezzoPi - 2 * Math.Atan(t * ((1 - es) / (1 + es)) ^ (e / 2))
                ' Stops when the change is under 1e-12 rad. Otherwise the last estimate is
                ' returned after 30 steps.
                If Math.Abs(Nuova - Lat) < 0.000000000001 Then Return Nuova
                Lat = Nuova
            Next
            Return Lat
        End Function

        ''' <summary>Latitudine dalla latitudine conforme χ (serie EPSG).</summary>
        Private Function LatDaChi(ByVal Chi As Double, ByVal e As Double) As Double
            Dim e2 As Double = e * e, e4 As Double = e2 * e2, e6 As Double = e4 * e2, e8 As Double = e4 * e4
            ' Series in the even powers of e up to e⁸. With e = 0 every term vanishes and χ is
            ' returned unchanged.
            Return Chi + (e2 / 2 + 5 * e4 / 24 + e6 / 12 + 13 * e8 / 360) * Math.Sin(2 * Chi) +
                (7 * e4 / 48 + 29 * e6 / 240 + 811 * e8 / 11520) * Math.Sin(4 * Chi) +
                (7 * e6 / 120 + 81 * e8 / 1120) * Math.Sin(6 * Chi) + (4279 * e8 / 161280) * Math.Sin(8 * Chi)
        End Function

        ''' <summary>Arco di meridiano dall'equatore alla latitudine.</summary>
        Private Function ArcoMeridiano(ByVal a As Double, ByVal e As Double, ByVal Lat As Double) As Double
            Dim e2 As Double = e * e, e4 As Double = e2 * e2, e6 As Double = e4 * e2
            ' Series truncated at e⁶. Lat = 0 gives 0; on a sphere it is a·Lat, so Lat = π/2 gives
            ' a·π/2.
            Return a * ((1 - e2 / 4 - 3 * e4 / 64 - 5 * e6 / 256) * Lat - (3 * e2 / 8 + 3 * e4 / 32 + 45 * e6 / 1024) * Math.Sin(2 * Lat) +
                (15 * e4 / 256 + 45 * e6 / 1024) * Math.Sin(4 * Lat) - (35 * e6 / 3072) * Math.Sin(6 * Lat))
        End Function

        ''' <summary>Latitudine al piede dall'arco di meridiano M.</summary>
        Private Function LatDaArco(ByVal a As Double, ByVal e As Double, ByVal M As Double) As Double
            Dim e2 As Double = e * e
            ' Rectifying latitude μ = M divided by the same leading factor as in ArcoMeridiano, so
            ' this function inverts that one.
            Dim Mu As Double = M / (a * (1 - e2 / 4 - 3 * e2 * e2 / 64 - 5 * e2 * e2 * e2 / 256))
            Dim r As Double = Math.Sqrt(1 - e2)
            ' e1 = (1 − √(1 − e²)) / (1 + √(1 − e²)). On a sphere e1 = 0 and the result is just
            ' M/a.
            Dim e1 As Double = (1 - r) / (1 + r)
            Return Mu + (3 * e1 / 2 - 27 * e1 ^ 3 / 32) * Math.Sin(2 * Mu) + (21 * e1 ^ 2 / 16 - 55 * e1 ^ 4 / 32) * Math.Sin(4 * Mu) +
                (151 * e1 ^ 3 / 96) * Math.Sin(6 * Mu) + (1097 * e1 ^ 4 / 512) * Math.Sin(8 * Mu)
        End Function

        ''' <summary>q delle proiezioni equivalenti; 2 sin φ sulla sfera.</summary>
        Private Function qF(ByVal Lat As Double, ByVal e As Double) As Double
            Dim s As Double = Math.Sin(Lat)
            ' The sphere branch avoids the 1/(2e) division. At the pole it gives qP = 2.
            If e = 0.0# Then Return 2 * s
            Return (1 - e * e) * (s / (1 - e * e * s * s) - (1 / (2 * e)) * Math.Log((1 - e * s) / (1 + e * s)))
        End Function

        ''' <summary>Latitudine dalla latitudine autalica β (serie EPSG).</summary>
        Private Function LatDaBeta(ByVal Beta As Double, ByVal e As Double) As Double
            Dim e2 As Double = e * e, e4 As Double = e2 * e2, e6 As Double = e4 * e2
            Return Beta + (e2 / 3 + 31 * e4 / 180 + 517 * e6 / 5040) * Math.Sin(2 * Beta) +
                (23 * e4 / 360 + 251 * e6 / 3780) * Math.Sin(4 * Beta) + (761 * e6 / 45360) * Math.Sin(6 * Beta)
        End Function

        Private Function Valido(ByVal ParamArray v() As Double) As Boolean
            ' True only if every argument is finite; with no arguments it returns True. It turns
            ' NaN or infinite constants into a False result.
            For Each x As Double In v
                If Double.IsNaN(x) OrElse Double.IsInfinity(x) Then Return False
            Next
            Return True
        End Function

        '
        '##################################################################################  LAMBERT CONICA CONFORME 2SP (9802)
        '
        Public Function GetLambert2p(ByVal AsseMaggiore As Double, ByVal Flat As Double, ByVal Psud As Double, ByVal Pnord As Double, ByVal Lat0 As Double,
                                     ByRef AsseMinore As Double, ByRef ecc As Double, ByRef p As Lambert2sp) As Boolean
            If Not Ellissoide(AsseMaggiore, Flat, AsseMinore, ecc) Then Return False
            Dim m1 As Double = mF(Psud, ecc), m2 As Double = mF(Pnord, ecc)
            Dim t1 As Double = tF(Psud, ecc), t2 As Double = tF(Pnord, ecc)
            ' con i due paralleli coincidenti la conica è tangente: n = sin φ1
            If Psud = Pnord Then
                p.n = Math.Sin(Psud)
            Else
                ' With distinct parallels: n = (ln m1 − ln m2) / (ln t1 − ln t2). Equal parallels
                ' would make this 0/0, hence the branch above.
                p.n = (Math.Log(m1) - Math.Log(m2)) / (Math.Log(t1) - Math.Log(t2))
            End If
            ' F = m1 / (n·t1ⁿ). With both parallels at the equator n = sin 0 = 0, so F becomes
            ' infinite and Valido below returns False.
            p.F = m1 / (p.n * t1 ^ p.n)
            ' Radius of the latitude of false origin. At Lat = Lat0 and Lon = LongF the forward
            ' gives r = rF, so Nord = NordF and Est = EstF.
            p.rF = AsseMaggiore * p.F * tF(Lat0, ecc) ^ p.n
            Return Valido(p.n, p.F, p.rF)
        End Function

        Public Sub Lambert2sp_From_Geographic_To_Cartesian(ByVal a As Double, ByVal Ecc As Double, ByVal LongF As Double, ByVal NordF As Double, ByVal EstF As Double,
                                                           ByVal Lat As Double, ByVal Lon As Double, ByRef Nord As Double, ByRef Est As Double, ByVal p As Lambert2sp)
            ' Radius of the point's parallel, computed with the same a, F and n as rF.
            Dim r As Double = a * p.F * tF(Lat, Ecc) ^ p.n
            ' θ grows with the longitude difference times n, so cones with n < 1 open less than a
            ' full turn.
            Dim Teta As Double = p.n * (Lon - LongF)
            Est = EstF + r * Math.Sin(Teta)
            ' Northing counts from the false origin: rF − r is positive north of Lat0 when n > 0.
            Nord = NordF + p.rF - r * Math.Cos(Teta)
        End Sub

        Public Function Lambert2sp_From_Cartesian_To_Geographic(ByVal a As Double, ByVal Ecc As Double, ByVal LongF As Double, ByVal NordF As Double, ByVal EstF As Double,
                                                                ByVal Nord As Double, ByVal Est As Double, ByRef Lat As Double, ByRef Lon As Double, ByVal p As Lambert2sp) As Boolean
            ' The inverse works on offsets from the false origin. The shared helper below also
            ' serves the 1SP and West Orientated inverses.
            Return InversaConica(a, Ecc, p.n, p.F, p.rF, LongF, Est - EstF, Nord - NordF, Lat, Lon)
        End Function

        ''' <summary>Inversa comune delle coniche conformi: dx, dy dalla falsa origine, rF raggio dell'origine.</summary>
        Private Function InversaConica(ByVal a As Double, ByVal e As Double, ByVal n As Double, ByVal F As Double, ByVal rF As Double, ByVal Long0 As Double,
                                       ByVal dx As Double, ByVal dy As Double, ByRef Lat As Double, ByRef Lon As Double) As Boolean
            ' For southern cones n < 0, so r is made negative and both atan2 arguments flip. This
            ' keeps θ in the right quadrant.
            Dim s As Double = Segno(n)
            Dim r As Double = s * Math.Sqrt(dx * dx + (rF - dy) ^ 2)
            ' F has the sign of n, so r/(a·F) stays positive for either hemisphere. At the false
            ' origin (dx = dy = 0) t = tF(Lat0) and LatDaT gives back Lat0.
            Dim t As Double = (r / (a * F)) ^ (1 / n)
            Dim Teta As Double = Math.Atan2(s * dx, s * (rF - dy))
            Lat = LatDaT(t, e)
            ' At dx = 0, rF − dy > 0 gives θ = 0, so the longitude is Long0.
            Lon = Teta / n + Long0
            Return Valido(Lat, Lon)
        End Function

        '
        '##################################################################################  LAMBERT CONICA CONFORME 1SP (9801) E WEST ORIENTATED (9826)
        '
        Public Function GetLambert1p(ByVal AsseMaggiore As Double, ByVal Flat As Double, ByVal Scala As Double, ByVal Lat0 As Double,
                                     ByRef AsseMinore As Double, ByRef ecc As Double, ByRef p As Lambert1sp) As Boolean
            If Not Ellissoide(AsseMaggiore, Flat, AsseMinore, ecc) Then Return False
            ' A 1SP cone is tangent at Lat0, so n = sin Lat0. Lat0 = 0 gives n = 0, an infinite F,
            ' and False.
            p.n = Math.Sin(Lat0)
            Dim t0 As Double = tF(Lat0, ecc)
            p.F = mF(Lat0, ecc) / (p.n * t0 ^ p.n)
            ' Stored without the scale factor; the conversions multiply it by |k0|.
            p.r0 = AsseMaggiore * p.F * t0 ^ p.n
            Return Valido(p.n, p.F, p.r0)
        End Function

        Public Sub Lambert1sp_From_Geographic_To_Cartesian(ByVal a As Double, ByVal Ecc As Double, ByVal Long0 As Double, ByVal k0 As Double, ByVal Nord0 As Double, ByVal Est0 As Double,
                                                           ByVal Lat As Double, ByVal Lon As Double, ByRef Nord As Double, ByRef Est As Double, ByVal p As Lambert1sp)
            ' A negative scale factor is used by its magnitude.
            k0 = Math.Abs(k0)
            Dim r As Double = a * p.F * tF(Lat, Ecc) ^ p.n * k0
            Dim Teta As Double = p.n * (Lon - Long0)
            Est = Est0 + r * Math.Sin(Teta)
            ' At Lat0 on Long0 the radius equals r0·k0, so the point lands on (Est0, Nord0).
            Nord = Nord0 + p.r0 * k0 - r * Math.Cos(Teta)
        End Sub

        Public Function Lambert1sp_From_Cartesian_To_Geographic(ByVal a As Double, ByVal Ecc As Double, ByVal Long0 As Double, ByVal k0 As Double, ByVal Nord0 As Double, ByVal Est0 As Double,
                                                                ByVal Nord As Double, ByVal Est As Double, ByRef Lat As Double, ByRef Lon As Double, ByVal p As Lambert1sp) As Boolean
            k0 = Math.Abs(k0)
            ' F and r0 are scaled by k0 before the shared inverse, so t = (r / (a·F·k0))^(1/n)
            ' undoes the scaled radius from the forward.
            Return InversaConica(a, Ecc, p.n, p.F * k0, p.r0 * k0, Long0, Est - Est0, Nord - Nord0, Lat, Lon)
        End Function

        ''' <summary>Come la 1SP con l'asse delle X verso ovest: X = FE − r sin θ.</summary>
        Public Sub LambertWO_From_Geographic_To_Cartesian(ByVal a As Double, ByVal Ecc As Double, ByVal Long0 As Double, ByVal k0 As Double, ByVal Nord0 As Double, ByVal Est0 As Double,
                                                          ByVal Lat As Double, ByVal Lon As Double, ByRef Nord As Double, ByRef Est As Double, ByVal p As Lambert1sp)
            Lambert1sp_From_Geographic_To_Cartesian(a, Ecc, Long0, k0, Nord0, Est0, Lat, Lon, Nord, Est, p)
            ' Mirrors the easting about Est0. For example, Est0 = 500000 and an east-positive
            ' easting of 500100 give 499900.
            Est = Est0 - (Est - Est0)
        End Sub

        Public Function LambertWO_From_Cartesian_To_Geographic(ByVal a As Double, ByVal Ecc As Double, ByVal Long0 As Double, ByVal k0 As Double, ByVal Nord0 As Double, ByVal Est0 As Double,
                                                               ByVal Nord As Double, ByVal Est As Double, ByRef Lat As Double, ByRef Lon As Double, ByVal p As Lambert1sp) As Boolean
            ' The same mirror applied to the input easting turns it back into east-positive form,
            ' because the mirror is its own inverse.
            Return Lambert1sp_From_Cartesian_To_Geographic(a, Ecc, Long0, k0, Nord0, Est0, Nord, Est0 - (Est - Est0), Lat, Lon, p)
        End Function

        '
        '##################################################################################  LAMBERT CONICA QUASI CONFORME (9817)
        '
        Public Function GetLambertNC(ByVal AsseMaggiore As Double, ByVal Flat As Double, ByVal Scala As Double, ByVal Lat0 As Double,
                                     ByRef AsseMinore As Double, ByRef ecc As Double, ByRef p As LambertNC) As Boolean
            If Not Ellissoide(AsseMaggiore, Flat, AsseMinore, ecc) Then Return False
            ' f is the flattening (0 on the sphere); n = f/(2 − f) is the third flattening used by
            ' the arc series.
            Dim f As Double = If(Flat = 0, 0, 1 / Flat)
            Dim n As Double = f / (2 - f)
            Dim a As Double = AsseMaggiore
            Dim e2 As Double = ecc * ecc
            Dim s2 As Double = 1 - e2 * Math.Sin(Lat0) ^ 2
            ' ρ0 = a(1 − e²)/s2^1.5 is the meridional radius and ν0 = a/√s2 the prime-vertical
            ' radius at Lat0.
            Dim Rho0 As Double = a * (1 - e2) / s2 ^ 1.5
            p.Nu0 = a / Math.Sqrt(s2)
            p.A = 1 / (6 * Rho0 * p.Nu0)
            ' On a sphere n = 0, so A1 = a·π/180, B1 to E1 are 0, and ArcoNC reduces to a·Lat.
            p.A1 = a * (1 - n + 5 * (n ^ 2 - n ^ 3) / 4 + 81 * (n ^ 4 - n ^ 5) / 64) * Math.PI / 180
            p.B1 = 3 * a * (n - n ^ 2 + 7 * (n ^ 3 - n ^ 4) / 8 + 55 * n ^ 5 / 64) / 2
            p.C1 = 15 * a * (n ^ 2 - n ^ 3 + 3 * (n ^ 4 - n ^ 5) / 4) / 16
            p.D1 = 35 * a * (n ^ 3 - n ^ 4 + 11 * n ^ 5 / 16) / 48
            p.E1 = 315 * a * (n ^ 4 - n ^ 5) / 512
            ' Arc of the origin. The forward subtracts it and the inverse adds it back.
            p.s0 = ArcoNC(p, Lat0)
            Return Valido(p.A, p.s0)
        End Function

        ''' <summary>
        ''' Only the A1 term takes latitude in degrees, matching the π/180 in A1; the sine terms use
        ''' radians.
        ''' </summary>
        Private Function ArcoNC(ByVal p As LambertNC, ByVal Lat As Double) As Double
            Return p.A1 * Lat * 180 / Math.PI - p.B1 * Math.Sin(2 * Lat) + p.C1 * Math.Sin(4 * Lat) - p.D1 * Math.Sin(6 * Lat) + p.E1 * Math.Sin(8 * Lat)
        End Function

        Public Sub LambertNC_From_Geographic_To_Cartesian(ByVal a As Double, ByVal Ecc As Double, ByVal Lat0 As Double, ByVal Long0 As Double, ByVal k0 As Double, ByVal Nord0 As Double, ByVal Est0 As Double,
                                                          ByVal Lat As Double, ByVal Lon As Double, ByRef Nord As Double, ByRef Est As Double, ByVal p As LambertNC)
            k0 = Math.Abs(k0)
            ' M is the arc measured from Lat0. M1 adds the cubic near-conformal correction, scaled
            ' by k0.
            Dim M As Double = ArcoNC(p, Lat) - p.s0
            Dim M1 As Double = k0 * (M + p.A * M ^ 3)
            ' Radius to the point: the origin radius k0·ν0·cot Lat0 minus the corrected arc. Lat0
            ' = 0 makes the cotangent infinite.
            Dim r As Double = k0 * p.Nu0 / Math.Tan(Lat0) - M1
            Dim Teta As Double = (Lon - Long0) * Math.Sin(Lat0)
            Est = Est0 + r * Math.Sin(Teta)
            ' At the origin M = M1 = 0 and θ = 0, so the result is (Est0, Nord0).
            Nord = Nord0 + M1 + r * Math.Sin(Teta) * Math.Tan(Teta / 2)
        End Sub

        Public Function LambertNC_From_Cartesian_To_Geographic(ByVal a As Double, ByVal Ecc As Double, ByVal Lat0 As Double, ByVal Long0 As Double, ByVal k0 As Double, ByVal Nord0 As Double, ByVal Est0 As Double,
                                                               ByVal Nord As Double, ByVal Est As Double, ByRef Lat As Double, ByRef Lon As Double, ByVal p As LambertNC) As Boolean
            k0 = Math.Abs(k0)
            ' The same origin radius as in the forward. s carries the sign of Lat0 so southern
            ' origins keep θ and r consistent.
            Dim r0 As Double = k0 * p.Nu0 / Math.Tan(Lat0)
            Dim s As Double = Segno(Lat0)
            Dim Teta As Double = Math.Atan2(s * (Est - Est0), s * (r0 - (Nord - Nord0)))
            Dim r As Double = s * Math.Sqrt((Est - Est0) ^ 2 + (r0 - (Nord - Nord0)) ^ 2)
            ' Corrected arc M' recovered from the radius, as in the forward r = r0 − M'.
            Dim M1 As Double = r0 - r
            ' M da M' = k0 (M + A M³) con Newton
            Dim M As Double = M1 / k0
            ' Newton steps on f(M) = M' − k0(M + A·M³), whose derivative is −k0(1 + 3A·M²). They
            ' stop at a step under 1e-5 m or after 20 steps.
            For i As Integer = 1 To 20
                Dim dM As Double = (M1 - k0 * M - k0 * p.A * M ^ 3) / (-k0 - 3 * k0 * p.A * M ^ 2)
                M -= dM
                If Math.Abs(dM) < 0.00001 Then Exit For
            Next
            ' latitudine dall'arco (in gradi nel primo termine)
            Lat = Lat0 + M / p.A1 * Math.PI / 180
            ' Each step divides the arc error by A1, which yields degrees, and converts that to
            ' radians. It stops below 1e-12 rad or after 20 steps.
            For i As Integer = 1 To 20
                Dim dLat As Double = (M + p.s0 - ArcoNC(p, Lat)) / p.A1 * Math.PI / 180
                Lat += dLat
                If Math.Abs(dLat) < 0.000000000001 Then Exit For
            Next
            ' Inverse of θ = Δλ·sin Lat0 from the forward.
            Lon = Long0 + Teta / Math.Sin(Lat0)
            Return Valido(Lat, Lon)
        End Function

        '
        '##################################################################################  KROVAK (9819)
        '
        Public Function GetKrovak(ByVal AsseMaggiore As Double, ByVal Flat As Double, ByVal Lat0 As Double, ByVal Long0 As Double, ByVal Az As Double, ByVal Psud As Double, ByVal Scala As Double,
                                  ByRef AsseMinore As Double, ByRef ecc As Double, ByRef p As Krovak) As Boolean
            If Not Ellissoide(AsseMaggiore, Flat, AsseMinore, ecc) Then Return False
            Dim e2 As Double = ecc * ecc
            Dim s As Double = Math.Sin(Lat0)
            ' Gauss sphere radius factor A = a√(1 − e²)/(1 − e² sin² φ0). The scale factor is
            ' applied later through k.
            p.A = AsseMaggiore * Math.Sqrt(1 - e2) / (1 - e2 * s * s)
            p.B = Math.Sqrt(1 + e2 * Math.Cos(Lat0) ^ 4 / (1 - e2))
            ' γ0 is the latitude of the origin on the sphere. It enters t0, which ties the
            ' ellipsoid latitude to the sphere latitude U.
            Dim Gamma0 As Double = Math.Asin(s / p.B)
            p.t0 = Math.Tan(QuartoPi + Gamma0 / 2) * ((1 + ecc * s) / (1 - ecc * s)) ^ (ecc * p.B / 2) / Math.Tan(QuartoPi + Lat0 / 2) ^ p.B
            Return Valido(p.A, p.B, p.t0)
        End Function

        ''' <summary>Restituisce Southing in Nord e Westing in Est (assi del sistema S-JTSK).</summary>
        Public Sub Krovak_From_Geographic_To_Cartesian(ByVal Ecc As Double, ByVal Long0 As Double, ByVal Az As Double, ByVal Psud As Double, ByVal k As Double, ByVal Est0 As Double, ByVal Nord0 As Double,
                                                       ByVal Lat As Double, ByVal Lon As Double, ByRef Nord As Double, ByRef Est As Double, ByVal p As Krovak)
            ' The cone constant comes from the pseudo standard parallel, and r0 is the radius of
            ' that parallel scaled by |k|.
            Dim n As Double = Math.Sin(Psud)
            Dim r0 As Double = Math.Abs(k) * p.A / Math.Tan(Psud)
            Dim es As Double = Ecc * Math.Sin(Lat)
            ' U is the latitude on the Gauss sphere.
            Dim U As Double = 2 * (Math.Atan(p.t0 * Math.Tan(Lat / 2 + QuartoPi) ^ p.B / ((1 + es) / (1 - es)) ^ (Ecc * p.B / 2)) - QuartoPi)
            ' Longitude difference taken as Long0 − Lon, so points east of Long0 give negative V.
            Dim V As Double = p.B * (Long0 - Lon)
            ' T and D are latitude and longitude on the sphere rotated by the azimuth Az about the
            ' pole of the cone.
            Dim T As Double = Math.Asin(Math.Cos(Az) * Math.Sin(U) + Math.Sin(Az) * Math.Cos(U) * Math.Cos(V))
            Dim D As Double = Math.Asin(Math.Cos(U) * Math.Sin(V) / Math.Cos(T))
            Dim Teta As Double = n * D
            Dim r As Double = r0 * Math.Tan(QuartoPi + Psud / 2) ^ n / Math.Tan(T / 2 + QuartoPi) ^ n
            ' Axes are not swapped: cos θ feeds the first output and sin θ the second, which gives
            ' southing and westing for this system.
            Nord = r * Math.Cos(Teta) + Nord0
            Est = r * Math.Sin(Teta) + Est0
        End Sub

        Public Function Krovak_From_Cartesian_To_Geographic(ByVal Ecc As Double, ByVal Long0 As Double, ByVal Az As Double, ByVal Psud As Double, ByVal k As Double, ByVal Est0 As Double, ByVal Nord0 As Double,
                                                            ByVal Nord As Double, ByVal Est As Double, ByRef Lat As Double, ByRef Lon As Double, ByVal p As Krovak) As Boolean
            Dim n As Double = Math.Sin(Psud)
            Dim r0 As Double = Math.Abs(k) * p.A / Math.Tan(Psud)
            Dim Xp As Double = Nord - Nord0, Yp As Double = Est - Est0
            ' Radius and angle from the offsets. D and T then undo the cone mapping.
            Dim r As Double = Math.Sqrt(Xp * Xp + Yp * Yp)
            Dim Teta As Double = Math.Atan2(Yp, Xp)
            Dim D As Double = Teta / n
            ' Inverse of the forward radius formula. At r = 0 the power becomes infinite and T
            ' tends to π/2.
            Dim T As Double = 2 * (Math.Atan((r0 / r) ^ (1 / n) * Math.Tan(QuartoPi + Psud / 2)) - QuartoPi)
            Dim U As Double = Math.Asin(Math.Cos(Az) * Math.Sin(T) - Math.Sin(Az) * Math.Cos(T) * Math.Cos(D))
            Dim V As Double = Math.Asin(Math.Cos(T) * Math.Sin(D) / Math.Cos(U))
            ' Opposite sign to the forward's V = B(Long0 − Lon).
            Lon = Long0 - V / p.B
            Lat = U
            ' Fixed-point iteration from Lat = U, using t0 and B to go from the Gauss sphere back
            ' to the ellipsoid. It stops below 1e-12 rad or after 30 steps.
            For i As Integer = 1 To 30
                Dim es As Double = Ecc * Math.Sin(Lat)
                Dim Nuova As Double = 2 * (Math.Atan(p.t0 ^ (-1 / p.B) * Math.Tan(U / 2 + QuartoPi) ^ (1 / p.B) * ((1 + es) / (1 - es)) ^ (Ecc / 2)) - QuartoPi)
                If Math.Abs(Nuova - Lat) < 0.000000000001 Then
                    Lat = Nuova
                    Exit For
                End If
                Lat = Nuova
            Next
            Return Valido(Lat, Lon)
        End Function

        '
        '##################################################################################  MERCATORE 1SP (9804) E 2SP (9805)
        '
        Public Sub Mercator1sp_From_Geographic_To_Cartesian(ByVal a As Double, ByVal Ecc As Double, ByVal k0 As Double, ByVal Long0 As Double, ByVal Est0 As Double, ByVal Nord0 As Double,
                                                            ByVal Lat As Double, ByVal Lon As Double, ByRef Nord As Double, ByRef Est As Double)
            k0 = Math.Abs(k0)
            Dim es As Double = Ecc * Math.Sin(Lat)
            ' Easting grows linearly with longitude: a·k0 metres per radian.
            Est = Est0 + a * k0 * (Lon - Long0)
            ' The northing is a·k0 times the isometric latitude. It is 0 at the equator and grows
            ' without bound towards the poles.
            Nord = Nord0 + a * k0 * Math.Log(Math.Tan(QuartoPi + Lat / 2) * ((1 - es) / (1 + es)) ^ (Ecc / 2))
        End Sub

        Public Function Mercator1sp_From_Cartesian_To_Geographic(ByVal a As Double, ByVal Ecc As Double, ByVal k0 As Double, ByVal Long0 As Double, ByVal Est0 As Double, ByVal Nord0 As Double,
                                                                 ByVal Nord As Double, ByVal Est As Double, ByRef Lat As Double, ByRef Lon As Double) As Boolean
            k0 = Math.Abs(k0)
            ' t = exp(−(Nord − Nord0)/(a·k0)), and π/2 − 2·atan t is the conformal latitude. For
            ' example, Nord = Nord0 gives t = 1, χ = 0 and Lat = 0.
            Dim t As Double = Math.Exp((Nord0 - Nord) / (a * k0))
            Lat = LatDaChi(MezzoPi - 2 * Math.Atan(t), Ecc)
            Lon = (Est - Est0) / (a * k0) + Long0
            Return Valido(Lat, Lon)
        End Function

        ''' <summary>Il parallelo standard è Psud, o Lat0 se Psud è zero.</summary>
        Public Function GetMercator2sp(ByVal AsseMaggiore As Double, ByVal Flat As Double, ByVal Lat0 As Double, ByVal Psud As Double,
                                       ByRef AsseMinore As Double, ByRef ecc As Double, ByRef p As Mercator2Sp) As Boolean
            If Not Ellissoide(AsseMaggiore, Flat, AsseMinore, ecc) Then Return False
            ' A Psud of exactly 0 falls back to Lat0. If Lat0 is also 0, mF gives k0 = 1.
            Dim Lat1 As Double = If(Psud <> 0, Psud, Lat0)
            ' k0 = mF at the standard parallel, so that parallel is true to scale. Both 2SP
            ' conversions reuse the 1SP formulas with this k0.
            p.k0 = mF(Lat1, ecc)
            Return True
        End Function

        Public Sub Mercator2sp_From_Geographic_To_Cartesian(ByVal a As Double, ByVal Ecc As Double, ByVal Long0 As Double, ByVal Est0 As Double, ByVal Nord0 As Double,
                                                            ByVal Lat As Double, ByVal Lon As Double, ByRef Nord As Double, ByRef Est As Double, ByVal p As Mercator2Sp)
            ' Mercator2Sp supplies only k0; the 1SP code does the rest.
            Mercator1sp_From_Geographic_To_Cartesian(a, Ecc, p.k0, Long0, Est0, Nord0, Lat, Lon, Nord, Est)
        End Sub

        ''' <summary>Qui le uscite precedono le coordinate piane, come nella chiamata di Geodesia.</summary>
        Public Function Mercator2sp_From_Cartesian_To_Geographic(ByVal a As Double, ByVal Ecc As Double, ByVal Long0 As Double, ByVal Est0 As Double, ByVal Nord0 As Double,
                                                                 ByRef Lat As Double, ByRef Lon As Double, ByVal Nord As Double, ByVal Est As Double, ByVal p As Mercator2Sp) As Boolean
            Return Mercator1sp_From_Cartesian_To_Geographic(a, Ecc, p.k0, Long0, Est0, Nord0, Nord, Est, Lat, Lon)
        End Function

        '
        '##################################################################################  TRASVERSA DI MERCATORE (9807) E SOUTH ORIENTATED (9808)
        '
        ''' <summary>Serie di Krüger (formule JHS della EPSG Guidance Note 7-2).</summary>
        Public Function GetTransverser_Mercator(ByVal AsseMaggiore As Double, ByVal Flat As Double, ByVal Lat0 As Double, ByVal Scala As Double,
                                                ByRef AsseMinore As Double, ByRef ecc As Double, ByRef p As Transverser_Mercator) As Boolean
            If Not Ellissoide(AsseMaggiore, Flat, AsseMinore, ecc) Then Return False
            Dim f As Double = If(Flat = 0, 0, 1 / Flat)
            ' n is the third flattening. On the sphere (Flat = 0) it is 0, all h and hi
            ' coefficients vanish and B equals a.
            Dim n As Double = f / (2 - f)
            ' Rectifying radius: B times ξ gives the meridian distance.
            p.B = AsseMaggiore / (1 + n) * (1 + n ^ 2 / 4 + n ^ 4 / 64)
            ' Forward Krüger coefficients h1 to h4, used by the origin northing and by the
            ' forward.
            p.h = {n / 2 - 2 * n ^ 2 / 3 + 5 * n ^ 3 / 16 + 41 * n ^ 4 / 180,
                   13 * n ^ 2 / 48 - 3 * n ^ 3 / 5 + 557 * n ^ 4 / 1440,
                   61 * n ^ 3 / 240 - 103 * n ^ 4 / 140,
                   49561 * n ^ 4 / 161280}
            ' Inverse coefficients hi1 to hi4, used only by the inverse.
            p.hi = {n / 2 - 2 * n ^ 2 / 3 + 37 * n ^ 3 / 96 - n ^ 4 / 360,
                    n ^ 2 / 48 + n ^ 3 / 15 - 437 * n ^ 4 / 1440,
                    17 * n ^ 3 / 480 - 37 * n ^ 4 / 840,
                    4397 * n ^ 4 / 161280}
            ' The poles are handled apart because tan(±π/2) would blow up Asinh. There M0 is
            ' B·(±π/2), the meridian quadrant.
            If Lat0 = 0 Then
                p.M0 = 0
            ElseIf Math.Abs(Lat0 - MezzoPi) < 0.000000000001 Then
                p.M0 = p.B * MezzoPi
            ElseIf Math.Abs(Lat0 + MezzoPi) < 0.000000000001 Then
                p.M0 = -p.B * MezzoPi
            Else
                ' Isometric latitude Q0 of Lat0 and its conformal latitude. On the central
                ' meridian η = 0, so ξ0 equals that latitude and only the sine terms remain.
                Dim Q0 As Double = Asinh(Math.Tan(Lat0)) - ecc * Atanh(ecc * Math.Sin(Lat0))
                Dim Xi0 As Double = Math.Asin(Math.Sin(Math.Atan(Math.Sinh(Q0))))
                Dim Xi As Double = Xi0
                For i As Integer = 1 To 4
                    Xi += p.h(i - 1) * Math.Sin(2 * i * Xi0)
                Next
                p.M0 = p.B * Xi
            End If
            ' Returns True without a Valido check.
            Return True
        End Function

        Public Sub Transverser_Mercator_From_Geographic_To_Cartesian(ByVal a As Double, ByVal Ecc As Double, ByVal Long0 As Double, ByVal k0 As Double, ByVal Est0 As Double, ByVal Nord0 As Double,
                                                                     ByVal Lat As Double, ByVal Lon As Double, ByRef Nord As Double, ByRef Est As Double, ByVal p As Transverser_Mercator)
            k0 = Math.Abs(k0)
            ' Isometric latitude Q, then the conformal latitude β = atan(sinh Q).
            Dim Q As Double = Asinh(Math.Tan(Lat)) - Ecc * Atanh(Ecc * Math.Sin(Lat))
            Dim Beta As Double = Math.Atan(Math.Sinh(Q))
            ' η0 and ξ0 are the spherical transverse coordinates. At the equator with Δλ = ±π/2,
            ' Atanh receives 1 and becomes infinite.
            Dim Eta0 As Double = Atanh(Math.Cos(Beta) * Math.Sin(Lon - Long0))
            Dim Xi0 As Double = Math.Asin(Math.Sin(Beta) * Math.Cosh(Eta0))
            Dim Xi As Double = Xi0, Eta As Double = Eta0
            ' Four Krüger terms move the spherical coordinates onto the ellipsoid.
            For i As Integer = 1 To 4
                Xi += p.h(i - 1) * Math.Sin(2 * i * Xi0) * Math.Cosh(2 * i * Eta0)
                Eta += p.h(i - 1) * Math.Cos(2 * i * Xi0) * Math.Sinh(2 * i * Eta0)
            Next
            ' On the central meridian at Lat0: η = 0 and B·ξ = M0, so the result is (Est0, Nord0).
            Est = Est0 + k0 * p.B * Eta
            Nord = Nord0 + k0 * (p.B * Xi - p.M0)
        End Sub

        Public Function Transverser_Mercator_From_Cartesian_To_Geographic(ByVal a As Double, ByVal Ecc As Double, ByVal Long0 As Double, ByVal k0 As Double, ByVal Est0 As Double, ByVal Nord0 As Double,
                                                                          ByVal Nord As Double, ByVal Est As Double, ByRef Lat As Double, ByRef Lon As Double, ByVal p As Transverser_Mercator) As Boolean
            k0 = Math.Abs(k0)
            ' Normalised easting; the scale is divided out.
            Dim Eta1 As Double = (Est - Est0) / (p.B * k0)
            ' Adds the origin's meridian distance back before normalising the northing.
            Dim Xi1 As Double = ((Nord - Nord0) + k0 * p.M0) / (p.B * k0)
            Dim Xi0 As Double = Xi1, Eta0 As Double = Eta1
            ' The hi series undoes the ellipsoidal terms, giving spherical ξ0 and η0.
            For i As Integer = 1 To 4
                Xi0 -= p.hi(i - 1) * Math.Sin(2 * i * Xi1) * Math.Cosh(2 * i * Eta1)
                Eta0 -= p.hi(i - 1) * Math.Cos(2 * i * Xi1) * Math.Sinh(2 * i * Eta1)
            Next
            ' Conformal latitude β' and its isometric latitude Q'.
            Dim Beta As Double = Math.Asin(Math.Sin(Xi0) / Math.Cosh(Eta0))
            Dim Q1 As Double = Asinh(Math.Tan(Beta))
            ' Starts the fixed-point iteration Q'' = Q' + e·atanh(e·tanh Q''). It stops below
            ' 1e-12 or after 30 steps.
            Dim Q2 As Double = Q1 + Ecc * Atanh(Ecc * Math.Tanh(Q1))
            For i As Integer = 1 To 30
                Dim Nuova As Double = Q1 + Ecc * Atanh(Ecc * Math.Tanh(Q2))
                If Math.Abs(Nuova - Q2) < 0.000000000001 Then
                    Q2 = Nuova
                    Exit For
                End If
                Q2 = Nuova
            Next
            ' φ = atan(sinh Q''). The longitude offset comes from tanh η0 / cos β'.
            Lat = Math.Atan(Math.Sinh(Q2))
            Lon = Long0 + Math.Asin(Math.Tanh(Eta0) / Math.Cos(Beta))
            Return Valido(Lat, Lon)
        End Function

        ''' <summary>Restituisce Southing in Nord e Westing in Est.</summary>
        Public Sub Transverser_MercatorSO_From_Geographic_To_Cartesian(ByVal a As Double, ByVal Ecc As Double, ByVal Long0 As Double, ByVal k0 As Double, ByVal Est0 As Double, ByVal Nord0 As Double,
                                                                       ByVal Lat As Double, ByVal Lon As Double, ByRef Nord As Double, ByRef Est As Double, ByVal p As Transverser_Mercator)
            ' Runs the standard forward with a zero false origin, so the offsets can be mirrored
            ' about Est0 and Nord0.
            Transverser_Mercator_From_Geographic_To_Cartesian(a, Ecc, Long0, k0, 0, 0, Lat, Lon, Nord, Est, p)
            ' Both axes are reversed. For example, a point 1000 m east of the meridian gets Est =
            ' Est0 − 1000.
            Est = Est0 - Est
            Nord = Nord0 - Nord
        End Sub

        Public Function Transverser_MercatorSO_From_Cartesian_To_Geographic(ByVal a As Double, ByVal Ecc As Double, ByVal Long0 As Double, ByVal k0 As Double, ByVal Est0 As Double, ByVal Nord0 As Double,
                                                                            ByVal Nord As Double, ByVal Est As Double, ByRef Lat As Double, ByRef Lon As Double, ByVal p As Transverser_Mercator) As Boolean
            ' Mirrors the input back into standard offsets and calls the standard inverse with a
            ' zero false origin.
            Return Transverser_Mercator_From_Cartesian_To_Geographic(a, Ecc, Long0, k0, 0, 0, Nord0 - Nord, Est0 - Est, Lat, Lon, p)
        End Function

        '
        '##################################################################################  OBLIQUA DI MERCATORE DI HOTINE (9812 variante A, 9815 variante B)
        '
        Public Function GetHOblique_Mercator(ByVal AsseMaggiore As Double, ByVal Flat As Double, ByVal Lat0 As Double, ByVal Long0 As Double,
                                             ByRef AsseMinore As Double, ByRef ecc As Double, ByVal Az As Double, ByVal Scala As Double, ByRef p As HObliqueMercator) As Boolean
            If Not Ellissoide(AsseMaggiore, Flat, AsseMinore, ecc) Then Return False
            Dim e2 As Double = ecc * ecc
            Dim s As Double = Math.Sin(Lat0)
            ' B is the constant that maps the ellipsoid onto the oblique sphere.
            p.B = Math.Sqrt(1 + e2 * Math.Cos(Lat0) ^ 4 / (1 - e2))
            ' A already includes Scala, unlike the Lambert and Transverse Mercator constants,
            ' where the scale comes with each call.
            p.A = AsseMaggiore * p.B * Scala * Math.Sqrt(1 - e2) / (1 - e2 * s * s)
            Dim t0 As Double = tF(Lat0, ecc)
            Dim D As Double = p.B * Math.Sqrt(1 - e2) / (Math.Cos(Lat0) * Math.Sqrt(1 - e2 * s * s))
            ' D² − 1 is clamped at 0. A D below 1 then behaves as D = 1: the square roots stay
            ' real and F = D.
            Dim D2 As Double = Math.Max(D * D - 1, 0)
            ' The square root takes the sign of the centre latitude; a latitude of 0 counts as
            ' positive.
            Dim F As Double = D + Math.Sqrt(D2) * Segno(Lat0)
            p.H = F * t0 ^ p.B
            Dim G As Double = (F - 1 / F) / 2
            ' γ0 = asin(sin αc / D). With αc = 90° and D = 1 it is π/2.
            p.Gamma0 = Math.Asin(Math.Sin(Az) / D)
            ' λ0 is the longitude where the centre line crosses the equator of the oblique sphere.
            p.Lambda0 = Long0 - Math.Asin(G * Math.Tan(p.Gamma0)) / p.B
            ' With the azimuth near 90° the atan formula would divide by cos αc ≈ 0, so uc comes
            ' from the longitude difference.
            If Math.Abs(Math.Cos(Az)) < 0.000000000001 Then
                p.Uc = p.A * (Long0 - p.Lambda0)
            Else
                p.Uc = (p.A / p.B) * Math.Atan(Math.Sqrt(D2) / Math.Cos(Az)) * Segno(Lat0)
            End If
            Return Valido(p.A, p.B, p.H, p.Gamma0, p.Lambda0, p.Uc)
        End Function

        ''' <summary>Coordinate u, v sulla sfera obliqua, comuni alle due varianti.</summary>
        Private Sub HotineUV(ByVal Ecc As Double, ByVal Lat As Double, ByVal Lon As Double, ByVal p As HObliqueMercator, ByRef u As Double, ByRef v As Double)
            ' Q, S and T are hyperbolic functions of the oblique-sphere latitude, built from tF
            ' raised to B.
            Dim Q As Double = p.H / tF(Lat, Ecc) ^ p.B
            Dim S As Double = (Q - 1 / Q) / 2
            Dim T As Double = (Q + 1 / Q) / 2
            Dim V1 As Double = Math.Sin(p.B * (Lon - p.Lambda0))
            Dim Uh As Double = (-V1 * Math.Cos(p.Gamma0) + S * Math.Sin(p.Gamma0)) / T
            ' v is the distance across the centre line.
            v = p.A * Math.Log((1 - Uh) / (1 + Uh)) / (2 * p.B)
            ' u is the distance along the centre line, measured from the equator of the oblique
            ' sphere.
            u = p.A * Math.Atan2(S * Math.Cos(p.Gamma0) + V1 * Math.Sin(p.Gamma0), Math.Cos(p.B * (Lon - p.Lambda0))) / p.B
        End Sub

        ''' <summary>
        ''' Reverses HotineUV: it rebuilds Q, S, T and U from (u, v), recovers t and the conformal
        ''' latitude, then the longitude around λ0.
        ''' </summary>
        Private Function HotineInversa(ByVal Ecc As Double, ByVal u As Double, ByVal v As Double, ByVal p As HObliqueMercator, ByRef Lat As Double, ByRef Lon As Double) As Boolean
            Dim Q As Double = Math.Exp(-(p.B * v / p.A))
            Dim S As Double = (Q - 1 / Q) / 2
            Dim T As Double = (Q + 1 / Q) / 2
            Dim V1 As Double = Math.Sin(p.B * u / p.A)
            Dim U1 As Double = (V1 * Math.Cos(p.Gamma0) + S * Math.Sin(p.Gamma0)) / T
            ' t' = (H / √((1 + U')/(1 − U')))^(1/B). π/2 − 2·atan t' is then the conformal
            ' latitude.
            Dim t1 As Double = (p.H / Math.Sqrt((1 + U1) / (1 - U1))) ^ (1 / p.B)
            Lat = LatDaChi(MezzoPi - 2 * Math.Atan(t1), Ecc)
            Lon = p.Lambda0 - Math.Atan2(S * Math.Cos(p.Gamma0) - V1 * Math.Sin(p.Gamma0), Math.Cos(p.B * u / p.A)) / p.B
            Return Valido(Lat, Lon)
        End Function

        Public Sub HOblique_MercatorVA_From_Geographic_To_Cartesian(ByVal a As Double, ByVal Ecc As Double, ByVal Long0 As Double, ByVal Az As Double, ByVal RectG As Double, ByVal Est0 As Double, ByVal Nord0 As Double,
                                                                    ByVal Lat As Double, ByVal Lon As Double, ByRef Nord As Double, ByRef Est As Double, ByVal p As HObliqueMercator)
            Dim u As Double, v As Double
            HotineUV(Ecc, Lat, Lon, p, u, v)
            ' Rotates (u, v) by the rectified grid angle. With RectG = 0, Est = Est0 + v and Nord
            ' = Nord0 + u.
            Est = v * Math.Cos(RectG) + u * Math.Sin(RectG) + Est0
            Nord = u * Math.Cos(RectG) - v * Math.Sin(RectG) + Nord0
        End Sub

        Public Function HOblique_MercatorVA_From_Cartesian_To_Geographic(ByVal a As Double, ByVal Ecc As Double, ByVal Long0 As Double, ByVal Az As Double, ByVal RectG As Double, ByVal Est0 As Double, ByVal Nord0 As Double,
                                                                         ByVal Nord As Double, ByVal Est As Double, ByRef Lat As Double, ByRef Lon As Double, ByVal p As HObliqueMercator) As Boolean
            ' Inverse rotation of the grid offsets back into (u, v).
            Dim v As Double = (Est - Est0) * Math.Cos(RectG) - (Nord - Nord0) * Math.Sin(RectG)
            Dim u As Double = (Nord - Nord0) * Math.Cos(RectG) + (Est - Est0) * Math.Sin(RectG)
            Return HotineInversa(Ecc, u, v, p, Lat, Lon)
        End Function

        ''' <summary>Variante B: Est0 e Nord0 sono le coordinate del centro della proiezione.</summary>
        Public Sub HOblique_MercatorVB_From_Geographic_To_Cartesian(ByVal a As Double, ByVal Ecc As Double, ByVal Long0 As Double, ByVal Az As Double, ByVal RectG As Double, ByVal Est0 As Double, ByVal Nord0 As Double,
                                                                    ByVal Lat As Double, ByVal Lon As Double, ByRef Nord As Double, ByRef Est As Double, ByVal p As HObliqueMercator)
            Dim u As Double, v As Double
            HotineUV(Ecc, Lat, Lon, p, u, v)
            ' Abs(Uc)·Segno(Uc) equals Uc, so u is measured from Uc. A point with u = Uc and v = 0
            ' lands on (Est0, Nord0).
            u -= Math.Abs(p.Uc) * Segno(p.Uc)
            Est = v * Math.Cos(RectG) + u * Math.Sin(RectG) + Est0
            Nord = u * Math.Cos(RectG) - v * Math.Sin(RectG) + Nord0
        End Sub

        Public Function HOblique_MercatorVB_From_Cartesian_To_Geographic(ByVal a As Double, ByVal Ecc As Double, ByVal Long0 As Double, ByVal Az As Double, ByVal RectG As Double, ByVal Est0 As Double, ByVal Nord0 As Double,
                                                                         ByVal Nord As Double, ByVal Est As Double, ByRef Lat As Double, ByRef Lon As Double, ByVal p As HObliqueMercator) As Boolean
            Dim v As Double = (Est - Est0) * Math.Cos(RectG) - (Nord - Nord0) * Math.Sin(RectG)
            ' Adds Uc back, undoing the shift of the forward.
            Dim u As Double = (Nord - Nord0) * Math.Cos(RectG) + (Est - Est0) * Math.Sin(RectG) + p.Uc
            Return HotineInversa(Ecc, u, v, p, Lat, Lon)
        End Function

        '
        '##################################################################################  OBLIQUA DI MERCATORE DI ROSENMUND (9814, proiezione svizzera)
        '
        Public Function GetRosenmundObliqueMercator(ByVal AsseMaggiore As Double, ByVal Flat As Double, ByVal Lat0 As Double, ByVal Long0 As Double,
                                                    ByRef AsseMinore As Double, ByRef ecc As Double, ByVal Az As Double, ByVal Scala As Double, ByRef p As RosenmundObliqueMercator) As Boolean
            If Not Ellissoide(AsseMaggiore, Flat, AsseMinore, ecc) Then Return False
            Dim e2 As Double = ecc * ecc
            Dim s As Double = Math.Sin(Lat0)
            p.Lat0 = Lat0
            p.Long0 = Long0
            ' A Scala of 0 is taken as 1. R is the Gauss sphere radius at Lat0 times the scale.
            p.R = If(Scala = 0, 1.0#, Scala) * AsseMaggiore * Math.Sqrt(1 - e2) / (1 - e2 * s * s)
            ' α scales longitudes and isometric latitudes from the ellipsoid to the sphere.
            p.Alfa = Math.Sqrt(1 + e2 / (1 - e2) * Math.Cos(Lat0) ^ 4)
            p.b0 = Math.Asin(s / p.Alfa)
            ' K is chosen so that Lat0 lands on b0. At Lat = Lat0 the forward's S reduces to ln
            ' tan(π/4 + b0/2), which gives b = b0.
            p.K = Math.Log(Math.Tan(QuartoPi + p.b0 / 2)) - p.Alfa * Math.Log(Math.Tan(QuartoPi + Lat0 / 2)) + p.Alfa * ecc / 2 * Math.Log((1 + ecc * s) / (1 - ecc * s))
            Return Valido(p.R, p.Alfa, p.b0, p.K)
        End Function

        Public Sub RosenmundObliqueMercator_From_Geographic_To_Cartesian(ByVal a As Double, ByVal Ecc As Double, ByVal Long0 As Double, ByVal Az As Double, ByVal RectG As Double, ByVal Est0 As Double, ByVal Nord0 As Double,
                                                                         ByVal Lat As Double, ByVal Lon As Double, ByRef Nord As Double, ByRef Est As Double, ByVal p As RosenmundObliqueMercator)
            ' ellissoide -> sfera di Gauss
            Dim es As Double = Ecc * Math.Sin(Lat)
            ' Isometric latitude on the Gauss sphere: α times the ellipsoidal isometric latitude,
            ' plus K.
            Dim S As Double = p.Alfa * Math.Log(Math.Tan(QuartoPi + Lat / 2)) - p.Alfa * Ecc / 2 * Math.Log((1 + es) / (1 - es)) + p.K
            ' Sphere latitude b, recovered from S through the Mercator relation.
            Dim b As Double = 2 * (Math.Atan(Math.Exp(S)) - QuartoPi)
            ' Longitude on the sphere, scaled by α.
            Dim l As Double = p.Alfa * (Lon - Long0)
            ' sfera -> sistema obliquo con polo sul punto fondamentale
            Dim lb As Double = Math.Atan2(Math.Sin(l), Math.Sin(p.b0) * Math.Tan(b) + Math.Cos(p.b0) * Math.Cos(l))
            ' Latitude on the oblique sphere. At the origin, where b = b0 and l = 0, it is
            ' asin(cos b0·sin b0 − sin b0·cos b0) = 0.
            Dim bb As Double = Math.Asin(Math.Cos(p.b0) * Math.Sin(b) - Math.Sin(p.b0) * Math.Cos(b) * Math.Cos(l))
            ' Mercator projection of the oblique sphere. At the origin lb = bb = 0, so the result
            ' is (Est0, Nord0).
            Est = Est0 + p.R * lb
            Nord = Nord0 + p.R / 2 * Math.Log((1 + Math.Sin(bb)) / (1 - Math.Sin(bb)))
        End Sub

        Public Function RosenmundObliqueMercator_From_Cartesian_To_Geographic(ByVal a As Double, ByVal Ecc As Double, ByVal Long0 As Double, ByVal Az As Double, ByVal RectG As Double, ByVal Est0 As Double, ByVal Nord0 As Double,
                                                                              ByVal Nord As Double, ByVal Est As Double, ByRef Lat As Double, ByRef Lon As Double, ByVal p As RosenmundObliqueMercator) As Boolean
            ' Reverses the oblique Mercator: lb from the easting, bb from the northing.
            Dim lb As Double = (Est - Est0) / p.R
            Dim bb As Double = 2 * (Math.Atan(Math.Exp((Nord - Nord0) / p.R)) - QuartoPi)
            Dim b As Double = Math.Asin(Math.Cos(p.b0) * Math.Sin(bb) + Math.Sin(p.b0) * Math.Cos(bb) * Math.Cos(lb))
            ' Rotates back from the oblique system to the Gauss sphere.
            Dim l As Double = Math.Atan2(Math.Sin(lb), Math.Cos(p.b0) * Math.Cos(lb) - Math.Sin(p.b0) * Math.Tan(bb))
            ' The longitude needs no iteration: it only divides by α.
            Lon = Long0 + l / p.Alfa
            Lat = b
            ' Fixed-point iteration on the ellipsoid latitude, starting from the sphere latitude
            ' b. It stops below 1e-12 rad or after 30 steps.
            For i As Integer = 1 To 30
                Dim S As Double = 1 / p.Alfa * (Math.Log(Math.Tan(QuartoPi + b / 2)) - p.K) + Ecc * Math.Log(Math.Tan(QuartoPi + Math.Asin(Ecc * Math.Sin(Lat)) / 2))
                Dim Nuova As Double = 2 * Math.Atan(Math.Exp(S)) - MezzoPi
                If Math.Abs(Nuova - Lat) < 0.000000000001 Then
                    Lat = Nuova
                    Exit For
                End If
                Lat = Nuova
            Next
            Return Valido(Lat, Lon)
        End Function

        '
        '##################################################################################  OBLIQUA DI MERCATORE DI LABORDE (9813)
        '
        Public Function GetLOblique_Mercator(ByVal AsseMaggiore As Double, ByVal Flat As Double, ByVal Lat0 As Double, ByVal Long0 As Double,
                                             ByRef AsseMinore As Double, ByRef ecc As Double, ByVal Az As Double, ByVal Scala As Double, ByRef p As LObliqueMercator) As Boolean
            If Not Ellissoide(AsseMaggiore, Flat, AsseMinore, ecc) Then Return False
            Dim e2 As Double = ecc * ecc
            Dim s As Double = Math.Sin(Lat0)
            ' B and LatS as in Rosenmund: the ellipsoid-to-sphere constant and the sphere latitude
            ' of the origin.
            p.B = Math.Sqrt(1 + e2 * Math.Cos(Lat0) ^ 4 / (1 - e2))
            p.LatS = Math.Asin(s / p.B)
            ' The sphere radius includes Scala, which is used as given.
            p.R = AsseMaggiore * Scala * Math.Sqrt(1 - e2) / (1 - e2 * s * s)
            ' C makes Lat0 map to LatS on the sphere.
            p.C = Math.Log(Math.Tan(QuartoPi + p.LatS / 2)) - p.B * Math.Log(Math.Tan(QuartoPi + Lat0 / 2) * ((1 - ecc * s) / (1 + ecc * s)) ^ (ecc / 2))
            Return Valido(p.B, p.LatS, p.R, p.C)
        End Function

        Public Sub LOblique_MercatorVB_From_Geographic_To_Cartesian(ByVal a As Double, ByVal Ecc As Double, ByVal Long0 As Double, ByVal Az As Double, ByVal Est0 As Double, ByVal Nord0 As Double,
                                                                    ByVal Lat As Double, ByVal Lon As Double, ByRef Nord As Double, ByRef Est As Double, ByVal p As LObliqueMercator)
            Dim es As Double = Ecc * Math.Sin(Lat)
            ' L is the sphere longitude and q the sphere isometric latitude. P1 is the resulting
            ' sphere latitude.
            Dim L As Double = p.B * (Lon - Long0)
            Dim q As Double = p.C + p.B * Math.Log(Math.Tan(QuartoPi + Lat / 2) * ((1 - es) / (1 + es)) ^ (Ecc / 2))
            Dim P1 As Double = 2 * Math.Atan(Math.Exp(q)) - MezzoPi
            ' rotazione della sfera attorno all'asse y di φs
            Dim U As Double = Math.Cos(P1) * Math.Cos(L) * Math.Cos(p.LatS) + Math.Sin(P1) * Math.Sin(p.LatS)
            ' U, V and W are the Cartesian coordinates of the point on the unit sphere after
            ' rotating by LatS.
            Dim V As Double = Math.Cos(P1) * Math.Cos(L) * Math.Sin(p.LatS) - Math.Sin(P1) * Math.Cos(p.LatS)
            Dim W As Double = Math.Cos(P1) * Math.Sin(L)
            ' d is the distance from the rotation axis.
            Dim d As Double = Math.Sqrt(U * U + V * V)
            Dim L1 As Double, P2 As Double
            ' d = 0 puts the point on the pole of the rotated sphere. The longitude is then set to
            ' 0, and the latitude to ±π/2 by the sign of W.
            If d <> 0 Then
                ' 2·atan(V / (U + d)) is the half-angle form of atan2(V, U).
                L1 = 2 * Math.Atan(V / (U + d))
                P2 = Math.Atan(W / d)
            Else
                L1 = 0
                P2 = Segno(W) * MezzoPi
            End If
            ' H = −L' + i ln tan(π/4 + P'/2); risultato H + G H³
            Dim Hr As Double = -L1, Hi As Double = Math.Log(Math.Tan(QuartoPi + P2 / 2))
            Dim Zr As Double, Zi As Double
            ' The complex H = −L' + i·ln tan(π/4 + P'/2) is mapped through the cubic series.
            LabordeZ(Az, Hr, Hi, Zr, Zi)
            ' The imaginary part gives the easting and the real part the northing, both scaled by
            ' R.
            Est = Est0 + p.R * Zi
            Nord = Nord0 + p.R * Zr
        End Sub

        ''' <summary>Z = H + G·H³ con G = (1 − cos 2αc + i sin 2αc)/12.</summary>
        Private Sub LabordeZ(ByVal Az As Double, ByVal Hr As Double, ByVal Hi As Double, ByRef Zr As Double, ByRef Zi As Double)
            ' G = (1 − cos 2Az + i·sin 2Az)/12. With Az = 0, G = 0 and Z = H.
            Dim Gr As Double = (1 - Math.Cos(2 * Az)) / 12, Gi As Double = Math.Sin(2 * Az) / 12
            ' H² and H³ are written out as real and imaginary parts of complex products.
            Dim H2r As Double = Hr * Hr - Hi * Hi, H2i As Double = 2 * Hr * Hi
            Dim H3r As Double = H2r * Hr - H2i * Hi, H3i As Double = H2r * Hi + H2i * Hr
            ' Z = H + G·H³, expanded into its two parts.
            Zr = Hr + Gr * H3r - Gi * H3i
            Zi = Hi + Gr * H3i + Gi * H3r
        End Sub

        Public Function LOblique_MercatorVB_From_Cartesian_To_Geographic(ByVal a As Double, ByVal Ecc As Double, ByVal Long0 As Double, ByVal Az As Double, ByVal Est0 As Double, ByVal Nord0 As Double,
                                                                         ByVal Nord As Double, ByVal Est As Double, ByRef Lat As Double, ByRef Lon As Double, ByVal p As LObliqueMercator) As Boolean
            ' H da H + G H³ = Z con Newton nel piano complesso
            Dim Z0r As Double = (Nord - Nord0) / p.R, Z0i As Double = (Est - Est0) / p.R
            ' Newton on f(H) = H + G·H³ − Z0, starting from H = Z0.
            Dim Hr As Double = Z0r, Hi As Double = Z0i
            Dim Gr As Double = (1 - Math.Cos(2 * Az)) / 12, Gi As Double = Math.Sin(2 * Az) / 12
            ' Stops when |ΔHr| + |ΔHi| < 1e-12 or after 30 steps.
            For i As Integer = 1 To 30
                Dim Zr As Double, Zi As Double
                LabordeZ(Az, Hr, Hi, Zr, Zi)
                ' derivata 1 + 3 G H²
                Dim H2r As Double = Hr * Hr - Hi * Hi, H2i As Double = 2 * Hr * Hi
                ' f'(H) = 1 + 3·G·H², componentwise.
                Dim Dr As Double = 1 + 3 * (Gr * H2r - Gi * H2i), Di As Double = 3 * (Gr * H2i + Gi * H2r)
                Dim Nr As Double = Zr - Z0r, Ni As Double = Zi - Z0i
                Dim Den As Double = Dr * Dr + Di * Di
                ' Complex division f/f' via the conjugate: (N·conj D) / |D|².
                Dim dHr As Double = (Nr * Dr + Ni * Di) / Den, dHi As Double = (Ni * Dr - Nr * Di) / Den
                Hr -= dHr
                Hi -= dHi
                If Math.Abs(dHr) + Math.Abs(dHi) < 0.000000000001 Then Exit For
            Next
            ' Undoes H = −L' + i·ln tan(π/4 + P'/2): L' comes from the real part, P' from the
            ' imaginary part.
            Dim L1 As Double = -Hr
            Dim P2 As Double = 2 * Math.Atan(Math.Exp(Hi)) - MezzoPi
            ' rotazione inversa
            Dim U As Double = Math.Cos(P2) * Math.Cos(L1), V As Double = Math.Cos(P2) * Math.Sin(L1), W As Double = Math.Sin(P2)
            ' Inverse rotation about the y axis by LatS.
            Dim x As Double = U * Math.Cos(p.LatS) + V * Math.Sin(p.LatS)
            Dim z As Double = U * Math.Sin(p.LatS) - V * Math.Cos(p.LatS)
            ' Sphere longitude and latitude recovered from the rotated Cartesian coordinates.
            Dim L As Double = Math.Atan2(W, x)
            Dim P1 As Double = Math.Atan2(z, Math.Sqrt(x * x + W * W))
            Lon = Long0 + L / p.B
            ' Isometric latitude on the ellipsoid, obtained by undoing C and B.
            Dim q As Double = (Math.Log(Math.Tan(QuartoPi + P1 / 2)) - p.C) / p.B
            Lat = 2 * Math.Atan(Math.Exp(q)) - MezzoPi
            ' Fixed-point iteration from the spherical estimate. It stops below 1e-12 rad or after
            ' 30 steps.
            For i As Integer = 1 To 30
                Dim es As Double = Ecc * Math.Sin(Lat)
                Dim Nuova As Double = 2 * Math.Atan(Math.Exp(q) * ((1 + es) / (1 - es)) ^ (Ecc / 2)) - MezzoPi
                If Math.Abs(Nuova - Lat) < 0.000000000001 Then
                    Lat = Nuova
                    Exit For
                End If
                Lat = Nuova
            Next
            Return Valido(Lat, Lon)
        End Function

        '
        '##################################################################################  CASSINI-SOLDNER (9806) E IPERBOLICA (9833)
        '
        Public Function GetCassini(ByVal AsseMaggiore As Double, ByVal Flat As Double, ByVal Lat0 As Double,
                                   ByRef AsseMinore As Double, ByRef ecc As Double, ByRef p As Cassini) As Boolean
            If Not Ellissoide(AsseMaggiore, Flat, AsseMinore, ecc) Then Return False
            ' Returns True with no Valido check once the ellipsoid is valid.
            p.M0 = ArcoMeridiano(AsseMaggiore, ecc, Lat0)
            Return True
        End Function

        ''' <summary>Est e la distanza X dal meridiano centrale (prima dell'aggiunta di FN) della Cassini.</summary>
        Private Sub CassiniDiretta(ByVal a As Double, ByVal e As Double, ByVal Long0 As Double, ByVal Lat As Double, ByVal Lon As Double, ByVal p As Cassini, ByRef X As Double, ByRef Y As Double)
            Dim e2 As Double = e * e
            ' A = Δλ·cos φ, T = tan² φ and C = e² cos² φ/(1 − e²) feed both series.
            Dim A1 As Double = (Lon - Long0) * Math.Cos(Lat)
            Dim T As Double = Math.Tan(Lat) ^ 2
            Dim C As Double = e2 * Math.Cos(Lat) ^ 2 / (1 - e2)
            Dim Nu As Double = a / Math.Sqrt(1 - e2 * Math.Sin(Lat) ^ 2)
            ' Y is the easting offset from the central meridian.
            Y = Nu * (A1 - T * A1 ^ 3 / 6 - (8 - T + 8 * C) * T * A1 ^ 5 / 120)
            ' X is the northing offset. At Lat0 on Long0, A = 0 and the arc equals M0, so X = 0.
            X = ArcoMeridiano(a, e, Lat) - p.M0 + Nu * Math.Tan(Lat) * (A1 ^ 2 / 2 + (5 - T + 6 * C) * A1 ^ 4 / 24)
        End Sub

        ''' <summary>
        ''' M1 is the meridian arc of the foot point and dE the easting offset.
        ''' </summary>
        Private Function CassiniInversa(ByVal a As Double, ByVal e As Double, ByVal Long0 As Double, ByVal M1 As Double, ByVal dE As Double, ByRef Lat As Double, ByRef Lon As Double) As Boolean
            Dim e2 As Double = e * e
            ' Foot-point latitude from the arc. ν1, ρ1 and T1 below are evaluated there.
            Dim Lat1 As Double = LatDaArco(a, e, M1)
            Dim s2 As Double = 1 - e2 * Math.Sin(Lat1) ^ 2
            Dim Nu1 As Double = a / Math.Sqrt(s2)
            Dim Rho1 As Double = a * (1 - e2) / s2 ^ 1.5
            Dim T1 As Double = Math.Tan(Lat1) ^ 2
            Dim D As Double = dE / Nu1
            ' Series corrections from the foot point. With dE = 0, D = 0 and the latitude equals
            ' the foot-point latitude.
            Lat = Lat1 - (Nu1 * Math.Tan(Lat1) / Rho1) * (D ^ 2 / 2 - (1 + 3 * T1) * D ^ 4 / 24)
            Lon = Long0 + (D - T1 * D ^ 3 / 3 + (1 + 3 * T1) * T1 * D ^ 5 / 15) / Math.Cos(Lat1)
            Return Valido(Lat, Lon)
        End Function

        Public Sub Cassini_Soldner_From_Geographic_To_Cartesian(ByVal a As Double, ByVal Ecc As Double, ByVal Long0 As Double, ByVal Est0 As Double, ByVal Nord0 As Double,
                                                                ByVal Lat As Double, ByVal Lon As Double, ByRef Nord As Double, ByRef Est As Double, ByVal p As Cassini)
            Dim X As Double, Y As Double
            CassiniDiretta(a, Ecc, Long0, Lat, Lon, p, X, Y)
            Est = Est0 + Y
            Nord = Nord0 + X
        End Sub

        Public Function Cassini_Soldner_From_Cartesian_To_Geographic(ByVal a As Double, ByVal Ecc As Double, ByVal Long0 As Double, ByVal Est0 As Double, ByVal Nord0 As Double,
                                                                     ByVal Nord As Double, ByVal Est As Double, ByRef Lat As Double, ByRef Lon As Double, ByVal p As Cassini) As Boolean
            ' The arc of the foot point is M0 plus the northing offset.
            Return CassiniInversa(a, Ecc, Long0, p.M0 + (Nord - Nord0), Est - Est0, Lat, Lon)
        End Function

        Public Sub HCassini_Soldner_From_Geographic_To_Cartesian(ByVal a As Double, ByVal Ecc As Double, ByVal Long0 As Double, ByVal Est0 As Double, ByVal Nord0 As Double,
                                                                 ByVal Lat As Double, ByVal Lon As Double, ByRef Nord As Double, ByRef Est As Double, ByVal p As Cassini)
            Dim X As Double, Y As Double
            CassiniDiretta(a, Ecc, Long0, Lat, Lon, p, X, Y)
            Dim s2 As Double = 1 - Ecc * Ecc * Math.Sin(Lat) ^ 2
            Dim Nu As Double = a / Math.Sqrt(s2), Rho As Double = a * (1 - Ecc * Ecc) / s2 ^ 1.5
            Est = Est0 + Y
            ' Hyperbolic correction: X − X³/(6ρν), with ρ and ν at the point's latitude.
            Nord = Nord0 + X - X ^ 3 / (6 * Rho * Nu)
        End Sub

        Public Function HCassini_Soldner_From_Cartesian_To_Geographic(ByVal a As Double, ByVal Ecc As Double, ByVal Lat0 As Double, ByVal Long0 As Double, ByVal Est0 As Double, ByVal Nord0 As Double,
                                                                      ByVal Nord As Double, ByVal Est As Double, ByRef Lat As Double, ByRef Lon As Double, ByVal p As Cassini) As Boolean
            Dim dN As Double = Nord - Nord0
            ' This first latitude estimate only serves to evaluate ρ1 and ν1 for the cubic
            ' correction.
            Dim Lat1 As Double = Lat0 + dN / 315320
            Dim s2 As Double = 1 - Ecc * Ecc * Math.Sin(Lat1) ^ 2
            Dim Nu1 As Double = a / Math.Sqrt(s2), Rho1 As Double = a * (1 - Ecc * Ecc) / s2 ^ 1.5
            ' q1 is the first correction. q repeats it once with ΔN + q1, which inverts X −
            ' X³/(6ρν).
            Dim q1 As Double = dN ^ 3 / (6 * Rho1 * Nu1)
            Dim q As Double = (dN + q1) ^ 3 / (6 * Rho1 * Nu1)
            ' The corrected arc then goes through the standard Cassini inverse.
            Return CassiniInversa(a, Ecc, Long0, p.M0 + dN + q, Est - Est0, Lat, Lon)
        End Function

        '
        '##################################################################################  STEREOGRAFICA OBLIQUA ED EQUATORIALE (9809)
        '
        Public Function GetOEStereographic(ByVal AsseMaggiore As Double, ByVal Flat As Double, ByVal Lat0 As Double, ByVal Long0 As Double,
                                           ByRef AsseMinore As Double, ByRef ecc As Double, ByRef p As OEStereographic) As Boolean
            If Not Ellissoide(AsseMaggiore, Flat, AsseMinore, ecc) Then Return False
            Dim e2 As Double = ecc * ecc
            Dim s As Double = Math.Sin(Lat0)
            Dim s2 As Double = 1 - e2 * s * s
            p.Lat0 = Lat0
            ' R = √(ρ0·ν0), the radius of the conformal sphere at the origin.
            p.R = Math.Sqrt(AsseMaggiore * (1 - e2) / s2 ^ 1.5 * AsseMaggiore / Math.Sqrt(s2))
            p.n = Math.Sqrt(1 + e2 * Math.Cos(Lat0) ^ 4 / (1 - e2))
            ' w1 maps the origin latitude without c. On a sphere (e = 0, n = 1) w1 = (1 + s)/(1 −
            ' s) and sin χ0 = s.
            Dim S1 As Double = (1 + s) / (1 - s)
            Dim Sb As Double = (1 - ecc * s) / (1 + ecc * s)
            Dim w1 As Double = (S1 * Sb ^ ecc) ^ p.n
            Dim SinChi0 As Double = (w1 - 1) / (w1 + 1)
            ' On a sphere c = (1 + s)(1 − s) / ((1 − s)(1 + s)) = 1, so Chi0 = Lat0.
            p.c = (p.n + s) * (1 - SinChi0) / ((p.n - s) * (1 + SinChi0))
            Dim w2 As Double = p.c * w1
            p.Chi0 = Math.Asin((w2 - 1) / (w2 + 1))
            Return Valido(p.R, p.n, p.c, p.Chi0)
        End Function

        Public Sub OEStereographic_From_Geographic_To_Cartesian(ByVal a As Double, ByVal Ecc As Double, ByVal Long0 As Double, ByVal k0 As Double, ByVal Nord0 As Double, ByVal Est0 As Double,
                                                                ByVal Lat As Double, ByVal Lon As Double, ByRef Nord As Double, ByRef Est As Double, ByVal p As OEStereographic)
            ' A negative scale factor is used by its magnitude.
            k0 = Math.Abs(k0)
            Dim s As Double = Math.Sin(Lat)
            Dim dL As Double = p.n * (Lon - Long0)
            ' w is the conformal mapping of the point. Its χ = asin((w − 1)/(w + 1)) is the
            ' conformal latitude.
            Dim w As Double = p.c * ((1 + s) / (1 - s) * ((1 - Ecc * s) / (1 + Ecc * s)) ^ Ecc) ^ p.n
            Dim Chi As Double = Math.Asin((w - 1) / (w + 1))
            ' At the origin χ = χ0 and dL = 0, so B = 2, the easting term is 0 and the northing
            ' numerator is 0: the result is (Est0, Nord0).
            Dim B As Double = 1 + Math.Sin(Chi) * Math.Sin(p.Chi0) + Math.Cos(Chi) * Math.Cos(p.Chi0) * Math.Cos(dL)
            Est = Est0 + 2 * p.R * k0 * Math.Cos(Chi) * Math.Sin(dL) / B
            Nord = Nord0 + 2 * p.R * k0 * (Math.Sin(Chi) * Math.Cos(p.Chi0) - Math.Cos(Chi) * Math.Sin(p.Chi0) * Math.Cos(dL)) / B
        End Sub

        Public Function OEStereographic_From_Cartesian_To_Geographic(ByVal a As Double, ByVal Ecc As Double, ByVal Long0 As Double, ByVal k0 As Double, ByVal Nord0 As Double, ByVal Est0 As Double,
                                                                     ByVal Nord As Double, ByVal Est As Double, ByRef Lat As Double, ByRef Lon As Double, ByVal p As OEStereographic) As Boolean
            k0 = Math.Abs(k0)
            Dim dE As Double = Est - Est0, dN As Double = Nord - Nord0
            ' g and h are the distances from the origin to the stereographic images of the two
            ' poles along the central meridian.
            Dim g As Double = 2 * p.R * k0 * Math.Tan(QuartoPi - p.Chi0 / 2)
            Dim h As Double = 4 * p.R * k0 * Math.Tan(p.Chi0) + g
            Dim i1 As Double = Math.Atan(dE / (h + dN))
            Dim j As Double = Math.Atan(dE / (g - dN)) - i1
            ' Conformal latitude from the northing, corrected by the angle j.
            Dim Chi As Double = p.Chi0 + 2 * Math.Atan((dN - dE * Math.Tan(j / 2)) / (2 * p.R * k0))
            ' The longitude undoes the n scaling of the forward.
            Lon = (j + 2 * i1) / p.n + Long0
            ' Isometric latitude ψ of the conformal sphere, with c removed.
            Dim Psi As Double = 0.5 * Math.Log((1 + Math.Sin(Chi)) / (p.c * (1 - Math.Sin(Chi)))) / p.n
            Lat = 2 * Math.Atan(Math.Exp(Psi)) - MezzoPi
            ' Newton-style steps on the ellipsoid latitude: the isometric-latitude error is
            ' multiplied by cos φ(1 − e² sin² φ)/(1 − e²). It stops below 1e-12 rad or after 30
            ' steps.
            For i As Integer = 1 To 30
                Dim es As Double = Ecc * Math.Sin(Lat)
                Dim Psii As Double = Math.Log(Math.Tan(Lat / 2 + QuartoPi) * ((1 - es) / (1 + es)) ^ (Ecc / 2))
                Dim dLat As Double = (Psii - Psi) * Math.Cos(Lat) * (1 - es * es) / (1 - Ecc * Ecc)
                Lat -= dLat
                If Math.Abs(dLat) < 0.000000000001 Then Exit For
            Next
            Return Valido(Lat, Lon)
        End Function

        '
        '##################################################################################  POLICONICA AMERICANA (9818)
        '
        Public Function GetAmericanPolyconic(ByVal AsseMaggiore As Double, ByVal Flat As Double, ByVal Lat0 As Double,
                                             ByRef AsseMinore As Double, ByRef ecc As Double, ByRef p As AmericanPolyConic) As Boolean
            If Not Ellissoide(AsseMaggiore, Flat, AsseMinore, ecc) Then Return False
            p.M0 = ArcoMeridiano(AsseMaggiore, ecc, Lat0)
            Return True
        End Function

        Public Sub AmericanPolyconic_From_Geographic_To_Cartesian(ByVal a As Double, ByVal Ecc As Double, ByVal Lat0 As Double, ByVal Long0 As Double, ByVal Est0 As Double, ByVal Nord0 As Double,
                                                                  ByVal Lat As Double, ByVal Lon As Double, ByRef Nord As Double, ByRef Est As Double, ByVal p As AmericanPolyConic)
            ' On the equator cot φ is infinite, so the simple limit is used: the easting is a·Δλ
            ' and the northing −M0.
            If Lat = 0 Then
                Est = Est0 + a * (Lon - Long0)
                Nord = Nord0 - p.M0
            Else
                ' Each parallel is drawn as a circle of radius ν·cot φ, and L is the angle along
                ' it.
                Dim L As Double = (Lon - Long0) * Math.Sin(Lat)
                Dim NuCot As Double = a / Math.Sqrt(1 - Ecc * Ecc * Math.Sin(Lat) ^ 2) / Math.Tan(Lat)
                ' On the central meridian L = 0, so Est = Est0 and the northing reduces to M − M0.
                Est = Est0 + NuCot * Math.Sin(L)
                Nord = Nord0 + ArcoMeridiano(a, Ecc, Lat) - p.M0 + NuCot * (1 - Math.Cos(L))
            End If
        End Sub

        Public Function AmericanPolyconic_From_Cartesian_To_Geographic(ByVal a As Double, ByVal Ecc As Double, ByVal Lat0 As Double, ByVal Long0 As Double, ByVal Est0 As Double, ByVal Nord0 As Double,
                                                                       ByVal Nord As Double, ByVal Est As Double, ByRef Lat As Double, ByRef Lon As Double, ByVal p As AmericanPolyConic) As Boolean
            Dim x As Double = Est - Est0
            ' A is the normalised arc M0 + ΔN. Near 0 the point is on the equator, and that branch
            ' returns without iterating.
            Dim A1 As Double = (p.M0 + (Nord - Nord0)) / a
            If Math.Abs(A1) < 0.000000000000001 Then
                Lat = 0
                Lon = x / a + Long0
                Return Valido(Lon)
            End If
            Dim e2 As Double = Ecc * Ecc, e4 As Double = e2 * e2, e6 As Double = e4 * e2
            ' B = A² + x²/a², fixed for the iteration.
            Dim B1 As Double = A1 * A1 + x * x / (a * a)
            Lat = A1
            ' Newton steps from Lat = A. Mn is M/a and Mp its derivative. The loop stops below
            ' 1e-12 rad or after 30 steps.
            For i As Integer = 1 To 30
                Dim C As Double = Math.Sqrt(1 - e2 * Math.Sin(Lat) ^ 2) * Math.Tan(Lat)
                Dim Mn As Double = ArcoMeridiano(a, Ecc, Lat) / a
                ' Mp differentiates the ArcoMeridiano series term by term.
                Dim Mp As Double = 1 - e2 / 4 - 3 * e4 / 64 - 5 * e6 / 256 - 2 * (3 * e2 / 8 + 3 * e4 / 32 + 45 * e6 / 1024) * Math.Cos(2 * Lat) +
                    4 * (15 * e4 / 256 + 45 * e6 / 1024) * Math.Cos(4 * Lat) - 6 * (35 * e6 / 3072) * Math.Cos(6 * Lat)
                Dim dLat As Double = (A1 * (C * Mn + 1) - Mn - 0.5 * (Mn * Mn + B1) * C) /
                    (e2 * Math.Sin(2 * Lat) * (Mn * Mn + B1 - 2 * A1 * Mn) / (4 * C) + (A1 - Mn) * (C * Mp - 2 / Math.Sin(2 * Lat)) - Mp)
                Lat -= dLat
                If Math.Abs(dLat) < 0.000000000001 Then Exit For
            Next
            Dim Cf As Double = Math.Sqrt(1 - e2 * Math.Sin(Lat) ^ 2) * Math.Tan(Lat)
            ' Longitude from the easting along the parallel circle, the inverse of Est = ν·cot
            ' φ·sin L.
            Lon = Long0 + Math.Asin(x * Cf / a) / Math.Sin(Lat)
            Return Valido(Lat, Lon)
        End Function

        '
        '##################################################################################  LAMBERT AZIMUTALE EQUIVALENTE (9820)
        '
        Public Function GetlambertAEA(ByVal AsseMaggiore As Double, ByVal Flat As Double, ByVal Lat0 As Double,
                                      ByRef AsseMinore As Double, ByRef ecc As Double, ByRef p As LambertAEA) As Boolean
            If Not Ellissoide(AsseMaggiore, Flat, AsseMinore, ecc) Then Return False
            ' q at the pole; on a sphere qF gives 2.
            p.qP = qF(MezzoPi, ecc)
            ' β0 = asin(q0/qP). On a sphere this is Lat0.
            p.Beta0 = Math.Asin(qF(Lat0, ecc) / p.qP)
            p.Rq = AsseMaggiore * Math.Sqrt(p.qP / 2)
            ' On a sphere D = a·cos φ0 / (a·cos φ0) = 1.
            p.D = AsseMaggiore * mF(Lat0, ecc) / (p.Rq * Math.Cos(p.Beta0))
            Return Valido(p.qP, p.Beta0, p.Rq, p.D)
        End Function

        Public Sub LambertAEA_From_Geographic_To_Cartesian(ByVal a As Double, ByVal Ecc As Double, ByVal Lat0 As Double, ByVal Long0 As Double, ByVal Est0 As Double, ByVal Nord0 As Double,
                                                           ByVal Lat As Double, ByVal Lon As Double, ByRef Nord As Double, ByRef Est As Double, ByVal p As LambertAEA)
            ' Authalic latitude of the point.
            Dim Beta As Double = Math.Asin(qF(Lat, Ecc) / p.qP)
            Dim dL As Double = Lon - Long0
            ' B grows towards the antipode of the origin, where the denominator tends to 0.
            Dim B As Double = p.Rq * Math.Sqrt(2 / (1 + Math.Sin(p.Beta0) * Math.Sin(Beta) + Math.Cos(p.Beta0) * Math.Cos(Beta) * Math.Cos(dL)))
            ' At the origin β = β0 and dL = 0, so both offsets are 0.
            Est = Est0 + B * p.D * Math.Cos(Beta) * Math.Sin(dL)
            Nord = Nord0 + (B / p.D) * (Math.Cos(p.Beta0) * Math.Sin(Beta) - Math.Sin(p.Beta0) * Math.Cos(Beta) * Math.Cos(dL))
        End Sub

        Public Function LambertAEA_From_Cartesian_To_Geographic(ByVal a As Double, ByVal Ecc As Double, ByVal Lat0 As Double, ByVal Long0 As Double, ByVal Est0 As Double, ByVal Nord0 As Double,
                                                                ByVal Nord As Double, ByVal Est As Double, ByRef Lat As Double, ByRef Lon As Double, ByVal p As LambertAEA) As Boolean
            Dim dE As Double = Est - Est0, dN As Double = Nord - Nord0
            ' ρ is the distance from the origin with the D scaling removed.
            Dim Rho As Double = Math.Sqrt((dE / p.D) ^ 2 + (p.D * dN) ^ 2)
            ' Returns the origin directly. The formulas below would divide by ρ = 0.
            If Rho = 0 Then
                Lat = Lat0
                Lon = Long0
                Return True
            End If
            ' C is the angular distance from the origin on the authalic sphere.
            Dim C As Double = 2 * Math.Asin(Rho / (2 * p.Rq))
            Dim Beta As Double = Math.Asin(Math.Cos(C) * Math.Sin(p.Beta0) + p.D * dN * Math.Sin(C) * Math.Cos(p.Beta0) / Rho)
            ' The longitude comes from atan2, which keeps the quadrant.
            Lon = Long0 + Math.Atan2(dE * Math.Sin(C), p.D * Rho * Math.Cos(p.Beta0) * Math.Cos(C) - p.D ^ 2 * dN * Math.Sin(p.Beta0) * Math.Sin(C))
            Lat = LatDaBeta(Beta, Ecc)
            Return Valido(Lat, Lon)
        End Function

        '
        '##################################################################################  STEREOGRAFICA POLARE VARIANTE B (9829)
        '
        ''' <summary>Lat0 è il parallelo standard; il suo segno sceglie il polo.</summary>
        Public Function GetPolarStereographicVB(ByVal AsseMaggiore As Double, ByVal Flat As Double, ByVal Lat0 As Double,
                                                ByRef AsseMinore As Double, ByRef ecc As Double, ByRef p As PolarStereographic) As Boolean
            If Not Ellissoide(AsseMaggiore, Flat, AsseMinore, ecc) Then Return False
            ' A Lat0 of exactly 0 selects the north pole.
            p.Nord = (Lat0 >= 0)
            Dim LatF As Double = Math.Abs(Lat0)
            Dim tFp As Double = tF(LatF, ecc)
            ' A standard parallel at the pole means k0 = 1. Otherwise k0 makes the standard
            ' parallel true to scale.
            If Math.Abs(LatF - MezzoPi) < 0.000000000001 Then
                p.k0 = 1
            Else
                p.k0 = mF(LatF, ecc) * Math.Sqrt((1 + ecc) ^ (1 + ecc) * (1 - ecc) ^ (1 - ecc)) / (2 * tFp)
            End If
            Return Valido(p.k0)
        End Function

        Public Sub PolarStereographicVB_From_Geographic_To_Cartesian(ByVal a As Double, ByVal Ecc As Double, ByVal Lat0 As Double, ByVal Long0 As Double, ByVal Est0 As Double, ByVal Nord0 As Double,
                                                                     ByVal Lat As Double, ByVal Lon As Double, ByRef Nord As Double, ByRef Est As Double, ByVal p As PolarStereographic)
            ' per il polo sud si lavora sull'emisfero ribaltato
            Dim s As Double = If(p.Nord, 1.0#, -1.0#)
            ' For the south pole the latitude is negated, so the north-pole tF formula serves
            ' both.
            Dim t As Double = tF(s * Lat, Ecc)
            ' ρ is the radius from the pole. At the pole t = 0, so ρ = 0.
            Dim Rho As Double = 2 * a * p.k0 * t / Math.Sqrt((1 + Ecc) ^ (1 + Ecc) * (1 - Ecc) ^ (1 - Ecc))
            Est = Est0 + Rho * Math.Sin(Lon - Long0)
            ' For the north pole the northing falls towards the pole's meridian side; s flips this
            ' for the south pole.
            Nord = Nord0 - s * Rho * Math.Cos(Lon - Long0)
        End Sub

        Public Function PolarStereographicVB_From_Cartesian_To_Geographic(ByVal a As Double, ByVal Ecc As Double, ByVal Lat0 As Double, ByVal Long0 As Double, ByVal Est0 As Double, ByVal Nord0 As Double,
                                                                          ByVal Nord As Double, ByVal Est As Double, ByRef Lat As Double, ByRef Lon As Double, ByVal p As PolarStereographic) As Boolean
            Dim s As Double = If(p.Nord, 1.0#, -1.0#)
            Dim dE As Double = Est - Est0, dN As Double = Nord - Nord0
            Dim Rho As Double = Math.Sqrt(dE * dE + dN * dN)
            ' t recovered from the radius, the inverse of the forward.
            Dim t As Double = Rho * Math.Sqrt((1 + Ecc) ^ (1 + Ecc) * (1 - Ecc) ^ (1 - Ecc)) / (2 * a * p.k0)
            ' At the pole ρ = 0, so t = 0, χ = π/2 and the latitude is ±π/2.
            Lat = s * LatDaChi(MezzoPi - 2 * Math.Atan(t), Ecc)
            ' The −s·ΔN argument mirrors the forward's −s·ρ·cos Δλ.
            Lon = Long0 + Math.Atan2(dE, -s * dN)
            Return Valido(Lat, Lon)
        End Function

        '
        '##################################################################################  ALBERS CONICA EQUIVALENTE (9822)
        '
        Public Function GetAlbersEqualArea(ByVal AsseMaggiore As Double, ByVal Flat As Double, ByVal Lat0 As Double, ByVal Psud As Double, ByVal Pnord As Double,
                                           ByRef AsseMinore As Double, ByRef ecc As Double, ByRef p As AlbersEqualArea) As Boolean
            If Not Ellissoide(AsseMaggiore, Flat, AsseMinore, ecc) Then Return False
            Dim m1 As Double = mF(Psud, ecc), m2 As Double = mF(Pnord, ecc)
            Dim q1 As Double = qF(Psud, ecc), q2 As Double = qF(Pnord, ecc)
            ' Equal parallels would give 0/0 in the general formula, so the tangent-cone value sin
            ' φ1 is used. At the equator this makes n = 0, Rho0 infinite, and the result False.
            If Psud = Pnord Then
                p.n = Math.Sin(Psud)
            Else
                ' n = (m1² − m2²)/(q2 − q1).
                p.n = (m1 * m1 - m2 * m2) / (q2 - q1)
            End If
            ' C = m1² + n·q1.
            p.C = m1 * m1 + p.n * q1
            ' Radius of the latitude of false origin, already multiplied by a.
            p.Rho0 = AsseMaggiore * Math.Sqrt(p.C - p.n * qF(Lat0, ecc)) / p.n
            Return Valido(p.n, p.C, p.Rho0)
        End Function

        Public Sub AlbersEqualArea_From_Geographic_To_Cartesian(ByVal a As Double, ByVal Ecc As Double, ByVal Lat0 As Double, ByVal Long0 As Double, ByVal Est0 As Double, ByVal Nord0 As Double,
                                                                ByVal Lat As Double, ByVal Lon As Double, ByRef Nord As Double, ByRef Est As Double, ByVal p As AlbersEqualArea)
            ' Radius of the point's parallel, with the same constants as Rho0.
            Dim Rho As Double = a * Math.Sqrt(p.C - p.n * qF(Lat, Ecc)) / p.n
            Dim Teta As Double = p.n * (Lon - Long0)
            Est = Est0 + Rho * Math.Sin(Teta)
            Nord = Nord0 + p.Rho0 - Rho * Math.Cos(Teta)
        End Sub

        Public Function AlbersEqualArea_From_Cartesian_To_Geographic(ByVal a As Double, ByVal Ecc As Double, ByVal Lat0 As Double, ByVal Long0 As Double, ByVal Est0 As Double, ByVal Nord0 As Double,
                                                                     ByVal Nord As Double, ByVal Est As Double, ByRef Lat As Double, ByRef Lon As Double, ByVal p As AlbersEqualArea) As Boolean
            ' The sign of n makes southern cones take the mirrored atan2 branch for the longitude.
            Dim s As Double = Segno(p.n)
            Dim dE As Double = Est - Est0, dY As Double = p.Rho0 - (Nord - Nord0)
            Dim Rho As Double = Math.Sqrt(dE * dE + dY * dY)
            ' q' = (C − ρ²n²/a²)/n inverts the forward's radius formula.
            Dim q As Double = (p.C - Rho * Rho * p.n * p.n / (a * a)) / p.n
            ' Authalic latitude; qP is recomputed here with qF at π/2.
            Dim Beta As Double = Math.Asin(q / qF(MezzoPi, Ecc))
            Lat = LatDaBeta(Beta, Ecc)
            Lon = Long0 + Math.Atan2(s * dE, s * dY) / p.n
            Return Valido(Lat, Lon)
        End Function

        '
        '##################################################################################  LAMBERT CILINDRICA EQUIVALENTE (9834)
        '
        Public Function GetLambertCEAS(ByVal AsseMaggiore As Double, ByVal Flat As Double,
                                       ByRef AsseMinore As Double, ByRef ecc As Double, ByRef p As LambertCEAS) As Boolean
            If Not Ellissoide(AsseMaggiore, Flat, AsseMinore, ecc) Then Return False
            ' Only qP is stored; the standard parallel comes with each call as Lat0.
            p.qP = qF(MezzoPi, ecc)
            Return True
        End Function

        ''' <summary>Lat0 è il parallelo standard; sulla sfera le formule sono quelle sferiche.</summary>
        Public Sub LambertCEAS_From_Geographic_To_Cartesian(ByVal a As Double, ByVal Ecc As Double, ByVal Lat0 As Double, ByVal Long0 As Double, ByVal Est0 As Double, ByVal Nord0 As Double,
                                                            ByVal Lat As Double, ByVal Lon As Double, ByRef Nord As Double, ByRef Est As Double, ByVal p As LambertCEAS)
            ' k0 = mF at the standard parallel, so that parallel is true to scale.
            Dim k0 As Double = mF(Lat0, Ecc)
            Est = Est0 + a * k0 * (Lon - Long0)
            ' Northing a·q/(2k0). On a sphere with Lat0 = 0 this is a·sin φ.
            Nord = Nord0 + a * qF(Lat, Ecc) / (2 * k0)
        End Sub

        Public Function LambertCEAS_From_Cartesian_To_Geographic(ByVal a As Double, ByVal Ecc As Double, ByVal Lat0 As Double, ByVal Long0 As Double, ByVal Est0 As Double, ByVal Nord0 As Double,
                                                                 ByVal Nord As Double, ByVal Est As Double, ByRef Lat As Double, ByRef Lon As Double, ByVal p As LambertCEAS) As Boolean
            Dim k0 As Double = mF(Lat0, Ecc)
            ' Authalic latitude β = asin(2·ΔN·k0/(a·qP)), then converted to geodetic latitude.
            Lat = LatDaBeta(Math.Asin(2 * (Nord - Nord0) * k0 / (a * p.qP)), Ecc)
            Lon = Long0 + (Est - Est0) / (a * k0)
            Return Valido(Lat, Lon)
        End Function

        '
        '##################################################################################  BONNE SOUTH ORIENTATED (9828)
        '
        Public Function GetBonne(ByVal AsseMaggiore As Double, ByVal Flat As Double, ByVal Lat0 As Double,
                                 ByRef AsseMinore As Double, ByRef ecc As Double, ByRef p As Bonne) As Boolean
            If Not Ellissoide(AsseMaggiore, Flat, AsseMinore, ecc) Then Return False
            ' m0 and Arco0 fix the radius and arc of the origin parallel.
            p.m0 = mF(Lat0, ecc)
            p.Arco0 = ArcoMeridiano(AsseMaggiore, ecc, Lat0)
            Return Valido(p.m0, p.Arco0)
        End Function

        ''' <summary>Restituisce Southing in Nord e Westing in Est.</summary>
        Public Sub BonneSO_From_Geographic_To_Cartesian(ByVal a As Double, ByVal Ecc As Double, ByVal Lat0 As Double, ByVal Long0 As Double, ByVal Est0 As Double, ByVal Nord0 As Double,
                                                        ByVal Lat As Double, ByVal Lon As Double, ByRef Nord As Double, ByRef Est As Double, ByVal p As Bonne)
            ' R0 = a·m0/sin φ0, the radius of the origin parallel. Lat0 = 0 divides by zero.
            Dim R0 As Double = a * p.m0 / Math.Sin(Lat0)
            ' ρ is the radius of the point's parallel: R0 plus the arc from the point up to Lat0.
            Dim Rho As Double = R0 + p.Arco0 - ArcoMeridiano(a, Ecc, Lat)
            ' T is the angle along the parallel. It keeps the true length a·m·Δλ on that parallel.
            Dim T As Double = a * mF(Lat, Ecc) * (Lon - Long0) / Rho
            ' Southing and westing: both offsets are subtracted. At the origin ρ = R0 and T = 0,
            ' giving (Est0, Nord0).
            Est = Est0 - Rho * Math.Sin(T)
            Nord = Nord0 - (R0 - Rho * Math.Cos(T))
        End Sub

        Public Function BonneSO_From_Cartesian_To_Geographic(ByVal a As Double, ByVal Ecc As Double, ByVal Lat0 As Double, ByVal Long0 As Double, ByVal Est0 As Double, ByVal Nord0 As Double,
                                                             ByVal Nord As Double, ByVal Est As Double, ByRef Lat As Double, ByRef Lon As Double, ByVal p As Bonne) As Boolean
            ' Mirrors the grid back to east/north offsets.
            Dim X As Double = Est0 - Est, Y As Double = Nord0 - Nord
            Dim R0 As Double = a * p.m0 / Math.Sin(Lat0)
            Dim s As Double = Segno(Lat0)
            ' ρ takes the sign of Lat0, matching R0, which is negative for southern origins.
            Dim Rho As Double = s * Math.Sqrt(X * X + (R0 - Y) ^ 2)
            ' The arc of the point is R0 + Arco0 − ρ; LatDaArco turns it into latitude.
            Lat = LatDaArco(a, Ecc, R0 + p.Arco0 - Rho)
            Dim m As Double = mF(Lat, Ecc)
            ' At a pole m = 0 and the longitude is undefined, so Long0 is returned.
            If m = 0 Then
                Lon = Long0
            Else
                Lon = Long0 + Rho * Math.Atan2(s * X, s * (R0 - Y)) / (a * m)
            End If
            Return Valido(Lat, Lon)
        End Function

        '
        '##################################################################################  AZIMUTALE EQUIDISTANTE MODIFICATA (9832)
        '
        Public Function GetModifiedAzimuthalEquidistant(ByVal AsseMaggiore As Double, ByVal Flat As Double, ByVal Lat0 As Double,
                                                        ByRef AsseMinore As Double, ByRef ecc As Double, ByRef p As ModifiedAzimuthalEquidistant) As Boolean
            If Not Ellissoide(AsseMaggiore, Flat, AsseMinore, ecc) Then Return False
            ' Prime-vertical radius at Lat0, used as the unit of distance in both series.
            p.Nu0 = AsseMaggiore / Math.Sqrt(1 - ecc * ecc * Math.Sin(Lat0) ^ 2)
            Return True
        End Function

        Public Sub ModifiedAzimuthalEquidistant_From_Geographic_To_Cartesian(ByVal a As Double, ByVal Ecc As Double, ByVal Lat0 As Double, ByVal Long0 As Double, ByVal Est0 As Double, ByVal Nord0 As Double,
                                                                             ByVal Lat As Double, ByVal Lon As Double, ByRef Nord As Double, ByRef Est As Double, ByVal p As ModifiedAzimuthalEquidistant)
            Dim e2 As Double = Ecc * Ecc
            Dim Nu As Double = a / Math.Sqrt(1 - e2 * Math.Sin(Lat) ^ 2)
            ' ψ is the latitude of the point corrected towards the origin's normal. At φ = φ0 it
            ' reduces to atan(tan φ0) = φ0.
            Dim Psi As Double = Math.Atan((1 - e2) * Math.Tan(Lat) + e2 * p.Nu0 * Math.Sin(Lat0) / (Nu * Math.Cos(Lat)))
            Dim dL As Double = Lon - Long0
            ' Azimuth from the origin. At the origin both atan2 arguments are 0 and α = 0.
            Dim Alfa As Double = Math.Atan2(Math.Sin(dL), Math.Cos(Lat0) * Math.Tan(Psi) - Math.Sin(Lat0) * Math.Cos(dL))
            Dim G As Double = Ecc * Math.Sin(Lat0) / Math.Sqrt(1 - e2)
            Dim H As Double = Ecc * Math.Cos(Lat0) * Math.Cos(Alfa) / Math.Sqrt(1 - e2)
            Dim s As Double
            ' With sin α = 0 the point is due north or south, so s comes from the latitude
            ' difference. At the origin s = 0 and c = 0.
            If Math.Sin(Alfa) = 0 Then
                s = Math.Asin(Math.Cos(Lat0) * Math.Sin(Psi) - Math.Sin(Lat0) * Math.Cos(Psi)) * Segno(Math.Cos(Alfa))
            Else
                ' General case: the spherical sine rule gives the angular distance s.
                s = Math.Asin(Math.Sin(dL) * Math.Cos(Psi) / Math.Sin(Alfa))
            End If
            ' c is the geodesic-like distance: s times ν0, with the G and H corrections up to the
            ' fifth power.
            Dim c As Double = p.Nu0 * s * ((1 - s ^ 2 * H ^ 2 * (1 - H ^ 2) / 6) + (s ^ 3 / 8) * G * H * (1 - 2 * H ^ 2) +
                (s ^ 4 / 120) * (H ^ 2 * (4 - 7 * H ^ 2) - 3 * G ^ 2 * (1 - 7 * H ^ 2)) - (s ^ 5 / 48) * G * H)
            ' c is laid out along azimuth α from the false origin.
            Est = Est0 + c * Math.Sin(Alfa)
            Nord = Nord0 + c * Math.Cos(Alfa)
        End Sub

        Public Function ModifiedAzimuthalEquidistant_From_Cartesian_To_Geographic(ByVal a As Double, ByVal Ecc As Double, ByVal Lat0 As Double, ByVal Long0 As Double, ByVal Est0 As Double, ByVal Nord0 As Double,
                                                                                  ByVal Nord As Double, ByVal Est As Double, ByRef Lat As Double, ByRef Lon As Double, ByVal p As ModifiedAzimuthalEquidistant) As Boolean
            Dim e2 As Double = Ecc * Ecc
            Dim dE As Double = Est - Est0, dN As Double = Nord - Nord0
            Dim c As Double = Math.Sqrt(dE * dE + dN * dN)
            ' c and α are the distance and azimuth of the point from the origin, recovered from
            ' the offsets.
            Dim Alfa As Double = Math.Atan2(dE, dN)
            ' Am and Bm are the ellipsoidal correction terms of the inverse series.
            Dim Am As Double = -e2 * Math.Cos(Lat0) ^ 2 * Math.Cos(Alfa) ^ 2 / (1 - e2)
            Dim Bm As Double = 3 * e2 * (1 - Am) * Math.Sin(Lat0) * Math.Cos(Lat0) * Math.Cos(Alfa) / (1 - e2)
            Dim D As Double = c / p.Nu0
            Dim J As Double = D - Am * (1 + Am) * D ^ 3 / 6 - Bm * (1 + 3 * Am) * D ^ 4 / 24
            Dim K As Double = 1 - Am * J ^ 2 / 2 - Bm * J ^ 3 / 6
            ' ψ is the latitude on the auxiliary sphere at angular distance J along α.
            Dim Psi As Double = Math.Asin(Math.Sin(Lat0) * Math.Cos(J) + Math.Cos(Lat0) * Math.Sin(J) * Math.Cos(Alfa))
            ' Corrects ψ to geodetic latitude. At the origin J = 0 and K = 1, which returns Lat0
            ' when Lat0 ≠ 0.
            Lat = Math.Atan((1 - e2 * K * Math.Sin(Lat0) / Math.Sin(Psi)) * Math.Tan(Psi) / (1 - e2))
            Lon = Long0 + Math.Asin(Math.Sin(Alfa) * Math.Sin(J) / Math.Cos(Psi))
            Return Valido(Lat, Lon)
        End Function

        '
        '##################################################################################  PROIEZIONE DI GUAM (9831)
        '
        Public Function GetGuamProjection(ByVal AsseMaggiore As Double, ByVal Flat As Double, ByVal Lat0 As Double,
                                          ByRef AsseMinore As Double, ByRef ecc As Double, ByRef p As GuamProjection) As Boolean
            If Not Ellissoide(AsseMaggiore, Flat, AsseMinore, ecc) Then Return False
            ' Returns True with no Valido check once the ellipsoid is valid.
            p.M0 = ArcoMeridiano(AsseMaggiore, ecc, Lat0)
            Return True
        End Function

        Public Sub GuamProjection_From_Geographic_To_Cartesian(ByVal a As Double, ByVal Ecc As Double, ByVal Lat0 As Double, ByVal Long0 As Double, ByVal Est0 As Double, ByVal Nord0 As Double,
                                                               ByVal Lat As Double, ByVal Lon As Double, ByRef Nord As Double, ByRef Est As Double, ByVal p As GuamProjection)
            Dim w As Double = Math.Sqrt(1 - Ecc * Ecc * Math.Sin(Lat) ^ 2)
            ' x is the distance along the parallel, ν·cos φ·Δλ.
            Dim x As Double = a * (Lon - Long0) * Math.Cos(Lat) / w
            Est = Est0 + x
            ' Northing is the arc from Lat0 plus the curvature term x²·tan φ·√(1 − e² sin²
            ' φ)/(2a).
            Nord = Nord0 + ArcoMeridiano(a, Ecc, Lat) - p.M0 + x * x * Math.Tan(Lat) * w / (2 * a)
        End Sub

        Public Function GuamProjection_From_Cartesian_To_Geographic(ByVal a As Double, ByVal Ecc As Double, ByVal Lat0 As Double, ByVal Long0 As Double, ByVal Est0 As Double, ByVal Nord0 As Double,
                                                                    ByVal Nord As Double, ByVal Est As Double, ByRef Lat As Double, ByRef Lon As Double, ByVal p As GuamProjection) As Boolean
            Dim dE As Double = Est - Est0
            ' Starts from Lat0. Each step subtracts the curvature term at the current latitude and
            ' converts the arc through LatDaArco.
            Lat = Lat0
            ' Stops below 1e-12 rad or after 10 steps.
            For i As Integer = 1 To 10
                Dim M As Double = p.M0 + (Nord - Nord0) - dE * dE * Math.Tan(Lat) * Math.Sqrt(1 - Ecc * Ecc * Math.Sin(Lat) ^ 2) / (2 * a)
                Dim Nuova As Double = LatDaArco(a, Ecc, M)
                If Math.Abs(Nuova - Lat) < 0.000000000001 Then
                    Lat = Nuova
                    Exit For
                End If
                Lat = Nuova
            Next
            ' The longitude inverts x = a·Δλ·cos φ/√(1 − e² sin² φ) at the final latitude.
            Lon = Long0 + dE * Math.Sqrt(1 - Ecc * Ecc * Math.Sin(Lat) ^ 2) / (a * Math.Cos(Lat))
            Return Valido(Lat, Lon)
        End Function

    End Module

End Namespace

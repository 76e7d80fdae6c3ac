Imports System.Math

Namespace Global.it.brivelix.math

    Public Class AngleUtils

        ''' <summary>
        ''' Distanze est (Xtr) e nord (Ytr) in metri sull'ellissoide WGS84 tra il punto Latid, longi
        ''' (gradi) e lo stesso punto spostato di dLatid, dLongi gradi. Es. dLatid = 1/3600 a 45° dà
        ''' Ytr di circa 30,9 m.
        ''' </summary>
        Public Shared Sub CalcolaArcoSecondo(ByVal Latid As Double, ByVal longi As Double, ByVal dLongi As Double, ByVal dLatid As Double, ByRef Xtr As Double, ByRef Ytr As Double)
            Dim eWGS As Double = CubeDoc.CubeWGS84Defs.eWGS
            Dim AsseMaggioreWGS As Double = CubeDoc.CubeWGS84Defs.AsseMaggioreWGS
            Dim lat0, lon0, ellP, ell2, ell4, ell6, Ln, ellM As Double

            lat0 = Latid * PI / 180
            lon0 = longi * PI / 180
            ellP = Sin(lat0)
            ell2 = Sqrt(1 - eWGS * ellP * ellP)
            ell4 = AsseMaggioreWGS * (1 - eWGS) / (ell2 * ell2 * ell2)      'raggio del meridiano al punto di partenza
            ell6 = (3 * Sin(2 * lat0) * eWGS) / (4 * ell2 * ell2)

            Latid = (Latid + dLatid) * (PI / 180)
            longi = (longi + dLongi) * (PI / 180)
            ellP = Sin(Latid)
            ell2 = Sqrt(1 - eWGS * ellP * ellP)
            Ln = AsseMaggioreWGS / ell2                                      'gran normale al punto spostato
            ellM = AsseMaggioreWGS * (1 - eWGS) / (ell2 * ell2 * ell2)
            Xtr = (longi - lon0) * Ln * Cos(Latid)
            Ytr = Latid + (longi - lon0) * (longi - lon0) * Ln * Sin(2 * Latid) / (4 * ellM) - lat0
            Ytr = ell4 * Ytr * (1 + ell6 * Ytr)
        End Sub

        ''' <summary>
        ''' Ascissa del punto x, y ruotato attorno al centro xc, yc dell'angolo di coseno cosA e seno
        ''' sinA (verso antiorario). Es. 180°: XRotD(3, 0, 1, 0, -1, 0) = -1.
        ''' </summary>
        Public Shared Function XRotD(ByVal x As Double, ByVal y As Double, ByVal xc As Double, ByVal yc As Double, ByVal cosA As Double, ByVal sinA As Double) As Double
            Return xc + (x - xc) * cosA - (y - yc) * sinA
        End Function

        ''' <summary>
        ''' Ordinata del punto ruotato come in XRotD.
        ''' </summary>
        Public Shared Function YRotD(ByVal x As Double, ByVal y As Double, ByVal xc As Double, ByVal yc As Double, ByVal cosA As Double, ByVal sinA As Double) As Double
            Return yc + (x - xc) * sinA + (y - yc) * cosA
        End Function

    End Class

End Namespace

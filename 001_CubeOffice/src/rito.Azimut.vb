Imports CubeDoc
Imports CubeDoc.Types
Imports RefSystemDatum

Partial Public Class rito
    Inherits System.Windows.Forms.RibbonForm

#Region "Costanti"

    ' Valori di ThpFinCAD: grafica attiva in pianta, sulle immagini o in 3D.
    Private Const CAD_PIANTA As Short = 1
    Private Const CAD_FOTO As Short = 2
    Private Const CAD_3D As Short = 3

    ''' <summary>
    ''' Math.PI is itself a constant, so DP_Pi is a constant expression and can be used inside other
    ''' Const declarations.
    ''' </summary>
    Private Const DP_Pi As Double = Math.PI

    ' Tipo del progetto sezioni di partenza di un lavoro nuovo (sezioni da punti).
    Private Const SezionePunti As Short = 1

#End Region

#Region "Funzioni geometriche (da ThpCAD)"

    ' Le funzioni di ThpCAD non usano lo stato dell'istanza, quindi una sola istanza basta per
    ' tutte le chiamate della finestra.
    Private Shared ReadOnly GeomCAD As New ThpCAD

    ''' <summary>
    ''' Azimut in radianti da +Y in senso orario, in [0, 2π).
    ''' </summary>
    Private Sub Azimut(ByVal dx As Double, ByVal dy As Double, ByRef az As Double)
        ' The result reaches the caller only through az, which is passed by reference. The value
        ' comes from the single shared GeomCAD instance.
        GeomCAD.Azimut(dx, dy, az)
    End Sub

    Private Sub AzimutToDirez(ByRef angolo As Double)
        ' angolo is both input and output. The caller's variable holds whatever
        ' GeomCAD.AzimutToDirez leaves in it, so keep a copy if the original value is still
        ' needed.
        GeomCAD.AzimutToDirez(angolo)
    End Sub

    Private Sub intersection(ByVal xp1 As Double, ByVal yp1 As Double, ByVal xp2 As Double, ByVal yp2 As Double, ByVal xp3 As Double, ByVal yp3 As Double, ByVal xp4 As Double, ByVal yp4 As Double, ByRef Xint As Double, ByRef Yint As Double)
        ' The two lines are given by the pairs p1–p2 and p3–p4. No value is returned, so the
        ' caller reads only Xint and Yint.
        GeomCAD.intersection(xp1, yp1, xp2, yp2, xp3, yp3, xp4, yp4, Xint, Yint)
    End Sub

    Private Function intersection_line_circle(ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double, ByVal xc As Double, ByVal yc As Double, ByVal radius As Double, ByRef int1x As Double, ByRef int1y As Double, ByRef int2x As Double, ByRef int2y As Double) As Boolean
        ' Unlike intersection, this wrapper passes back GeomCAD's Boolean result together with the
        ' two point pairs int1 and int2.
        Return GeomCAD.intersection_line_circle(X1, Y1, X2, Y2, xc, yc, radius, int1x, int1y, int2x, int2y)
    End Function

    Private Sub ProiectionPointOnLine(ByVal xp1 As Double, ByVal yp1 As Double, ByVal xp2 As Double, ByVal yp2 As Double, ByVal xpp As Double, ByVal ypp As Double, ByRef Xint As Double, ByRef Yint As Double)
        ' The point (xpp, ypp) and the pair p1–p2 are handed on unchanged. The result is written
        ' only to Xint and Yint.
        GeomCAD.ProiectionPointOnLine(xp1, yp1, xp2, yp2, xpp, ypp, Xint, Yint)
    End Sub

    Private Sub ProiectionPointOnPlane(ByVal c1 As Double, ByVal c2 As Double, ByVal c3 As Double, ByVal Xp As Double, ByVal Yp As Double, ByVal Zp As Double, ByRef Xpro As Double, ByRef Ypro As Double, ByRef Zpro As Double)
        ' c1, c2 and c3 are passed by value with the point. The result comes back only in Xpro,
        ' Ypro and Zpro.
        GeomCAD.ProiectionPointOnPlane(c1, c2, c3, Xp, Yp, Zp, Xpro, Ypro, Zpro)
    End Sub

    Private Sub CerchioPer3Pti(ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double, ByVal X3 As Double, ByVal Y3 As Double, ByRef xct As Double, ByRef yct As Double, ByRef radius As Double)
        ' The three points go in by value. Only xct, yct and radius return, with no status value.
        GeomCAD.CerchioPer3Pti(X1, Y1, X2, Y2, X3, Y3, xct, yct, radius)
    End Sub

    Private Function DrawClipLine(ByRef Xpar As Single, ByRef Ypar As Single, ByRef Xfin As Single, ByRef Yfin As Single) As Boolean
        ' All four coordinates are Single and passed by reference, so the endpoints can change in
        ' place. The Boolean comes straight from GeomCAD.DrawClipLine.
        Return GeomCAD.DrawClipLine(Xpar, Ypar, Xfin, Yfin)
    End Function

#End Region

#Region "Conversioni di coordinate (da Geodesia)"

    ''' <summary>
    ''' Da Est/Nord del sistema rs a latitudine e longitudine in radianti sul datum dello stesso
    ''' sistema: il passaggio a WGS84 lo fa il chiamante con i 7 parametri.
    ''' </summary>
    Private Function Da_Cartografiche_a_Geografiche(ByRef rs As Geodesia.ReferenceSystem, ByVal est As Double, ByVal nord As Double, ByRef LatiRad As Double, ByRef LongRad As Double) As Boolean
        ' QtEll receives the height output, but it is dropped. Only LatiRad and LongRad reach the
        ' caller, together with the Boolean.
        Dim QtEll As Double
        ' The input height is fixed at 0, and the final True is passed to Geodesia unchanged.
        Return Geodesia.Da_Cartografiche_a_Geografiche(rs, est, nord, 0, LatiRad, LongRad, QtEll, True)
    End Function

    Private Sub Da_Geografiche_a_Geocentriche(ByVal LatiRad As Double, ByVal LongRad As Double, ByVal Altitudine As Double, ByRef Xt As Double, ByRef Yt As Double, ByRef Zt As Double, ByVal AsseM As Double, ByVal eN As Double)
        ' Here AsseM comes before eN, while the reverse wrapper below takes eN first and then
        ' AsseMin and AsseMax. Check the argument order when pairing the two.
        Geodesia.Da_Geografiche_a_Geocentriche(LatiRad, LongRad, Altitudine, Xt, Yt, Zt, AsseM, eN)
    End Sub

    Private Sub Da_Geocentriche_a_Geografiche(ByVal Xt As Double, ByVal Yt As Double, ByVal Zt As Double, ByRef LatitudineRad As Double, ByRef LongitudineRad As Double, ByRef Quota As Double, ByVal eN As Double, ByVal AsseMin As Double, ByVal AsseMax As Double)
        Geodesia.Da_Geocentriche_a_Geografiche(Xt, Yt, Zt, LatitudineRad, LongitudineRad, Quota, eN, AsseMin, AsseMax)
    End Sub

    Private Sub Calcola_con_7Parametri_Inverso(ByVal Xt As Double, ByVal Yt As Double, ByVal Zt As Double, ByRef Xtr As Double, ByRef Ytr As Double, ByRef Ztr As Double, ByVal FacsTi As Double, ByVal Txi As Double, ByVal Tyi As Double, ByVal Tzi As Double, ByVal Rxi As Double, ByVal Ryi As Double, ByVal Rzi As Double)
        ' The seven values FacsTi, Txi, Tyi, Tzi, Rxi, Ryi and Rzi are passed by value in this
        ' order. Only Xtr, Ytr and Ztr return.
        Geodesia.Calcola_con_7Parametri_Inverso(Xt, Yt, Zt, Xtr, Ytr, Ztr, FacsTi, Txi, Tyi, Tzi, Rxi, Ryi, Rzi)
    End Sub

#End Region

End Class

''' <summary>
''' Strutture dei dati di lavoro che il programma tiene in array (ThpDEM, Nuvole, ProgettiSez) e
''' che il documento raccoglie in CubeDEMs, CubePointClouds e CubeProgettiSez.
''' </summary>
Partial Module Types

    ''' <summary>
    ''' Modello digitale del terreno a griglia regolare. quotaM(colonna, riga) parte da 1; la cella
    ''' (c, r) copre da Origine + (c-1, r-1)*maglia a Origine + (c, r)*maglia. Nome vuoto = eliminato.
    ''' </summary>
    Public Structure DEM
        Public Nome As String
        Public FileTDE As String
        Public Layer As Short
        Public NColonne As Integer
        Public NRighe As Integer
        Public magliaX As Single
        Public magliaY As Single
        Public Origine As co2d
        Public quotaMAX As Single
        Public quotaMIN As Single
        Public Trasp As Short
        Public quotaM(,) As Single
        Public Caricato As Boolean

        ''' <summary>
        ''' Ingombro della griglia; le quote vengono dai valori di quotaM. Senza griglia: tutto NaN.
        ''' </summary>
        Public Function Get3DLimits() As coRect3d
            Get3DLimits.SetAllNaNs()
            If String.IsNullOrEmpty(Nome) OrElse IsNothing(quotaM) OrElse NColonne < 1 OrElse NRighe < 1 Then Exit Function
            Dim zMin As Double = Double.MaxValue
            Dim zMax As Double = Double.MinValue
            For c As Integer = 1 To Math.Min(NColonne, quotaM.GetUpperBound(0))
                For r As Integer = 1 To Math.Min(NRighe, quotaM.GetUpperBound(1))
                    zMin = Math.Min(zMin, quotaM(c, r))
                    zMax = Math.Max(zMax, quotaM(c, r))
                Next
            Next
            If zMin > zMax Then Exit Function
            Get3DLimits.Add(Origine.x, Origine.y, zMin)
            Get3DLimits.Add(Origine.x + NColonne * magliaX, Origine.y + NRighe * magliaY, zMax)
        End Function
    End Structure

    ''' <summary>
    ''' Nuvola di punti: Pos(1..NumP) e Colore(1..NumP) sono caricati dal file FileNUV.
    ''' </summary>
    Public Structure NuvolaPunti
        Public Nome As String
        Public FileNUV As String
        Public Layer As Short
        Public NumP As Integer
        Public MonoColor As Boolean
        Public PassoPti As Short
        Public Caricata As Boolean
        Public Pos() As co3d
        Public Colore() As Color

        Public Function Get3DLimits() As coRect3d
            Get3DLimits.SetAllNaNs()
            If Not Caricata OrElse IsNothing(Pos) Then Exit Function
            For i As Integer = 1 To Math.Min(NumP, Pos.GetUpperBound(0))
                Get3DLimits.Add(Pos(i))
            Next
        End Function
    End Structure

    ''' <summary>
    ''' Progetto di sezioni: Tipo 0 = eliminato; i flag dicono quali dati stampare.
    ''' </summary>
    Public Structure ProgSez
        Public Nome As String
        Public Tipo As Short
        Public id As Short
        Public Aree As Boolean
        Public DistParz As Boolean
        Public DistProg As Boolean
        Public QProgetto As Boolean
        Public QRosse As Boolean
        Public Pend As Boolean
        Public Disliv As Boolean
    End Structure

End Module

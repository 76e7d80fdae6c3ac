''' <summary>
''' Models a total-station survey: a station holds an ordered list of its measures, and each measure
''' carries raw and reduced readings plus the display attributes of the observed point. Both
''' stations and measures register with their owner when constructed. Deletion is logical and is
''' marked by an empty name rather than by removal, so index-based access must either count deleted
''' entries or skip them. Paste support rebuilds an object through the normal add path and then
''' copies each field from a pasteable snapshot.
''' </summary>
Public Class CubeTPSMeasure
    Inherits CubeBaseMeasureType

    '--------------------------------------------
    '--- METODI PUBBLICI ------------------------
    '--------------------------------------------

    'Equivale alla riga di TabellaTopoFissi
    Public NomePunto As String
    Public HpPunto As Double
    Public InfoPunto As String
    Public CodicePunto As String

    ''' <summary>
    ''' For GetLOMedia, a reading of -1 or below counts as absent, and the LOdiritta and LOrovescia
    ''' readings are combined there. The LV group follows the same rule in GetLVMedia.
    ''' </summary>
    Public LOdiritta As Double        'angoli in GON
    Public LOrovescia As Double       'angoli in GON
    Public LOmedia As Double          'angoli in GON
    Public LOcorretta As Double       'angoli in GON
    Public LOcalcolo As Double        'angoli in GON

    Public LVdiritta As Double        'angoli in GON
    Public LVrovescia As Double       'angoli in GON
    Public LVmedia As Double          'angoli in GON
    Public LVcorretta As Double       'angoli in GON
    Public LVcalcolo As Double        'angoli in GON

    ''' <summary>
    ''' GetDMedia treats only positive distances as measured, so zero, the constructor default,
    ''' means absent.
    ''' </summary>
    Public DTdiritta As Double
    Public DTrovescia As Double
    Public DTmedia As Double
    Public DTcorretta As Double
    Public DTcalcolo As Double
    Public DTorizzontale As Double

    Public Dislivello As Double

    Public Temperatura As Single
    Public Pressione As Single

    Public ECCtrasversale As Single
    Public ECCorizzontale As Single

    Public CostantePrisma As Single

    '--- ATTRIBUTI DEL PUNTO ---
    Public _TipoPunto As PointTypeEnum
    Public CoordinatePunto As Types.co3d
    Public GeografichePunto As Types.co3g
    Public SchedaPunto As Short
    Public PhotoPunto As Short, StratoPunto As Short
    Public AttivoPunto As Short, LayerPunto As Short
    Public ColoreSimbPunto As Short
    Public ColoreTxtPunto As Short
    Public DimSimbPunto As Single, RotSimbPunto As Single
    Public HFontPunto As Single
    Public NomeFontPunto As String
    Public OffsetPunto As Types.co2d
    Public SimboloPunto As Short, TempoMisura As String


    ''' <summary>
    ''' Registration with the owner happens here and is undone only by Unregister. NomePunto starts
    ''' empty, so the measure counts as deleted until it gets a name, as AddNewTPSMeasure gives it
    ''' right after construction.
    ''' </summary>
    Public Sub New(ByVal owner As CubeTPSStation, ByVal uidValue As Int64)
        MyBase.New(owner, uidValue)
        mOwner.RegisterMeasure(Me)

        NomePunto = ""
        HpPunto = 0.0
        InfoPunto = ""
        CodicePunto = ""

        LOdiritta = 0.0
        LOrovescia = 0.0
        LOmedia = 0.0
        LOcorretta = 0.0
        LOcalcolo = 0.0

        LVdiritta = 0.0
        LVrovescia = 0.0
        LVmedia = 0.0
        LVcorretta = 0.0
        LVcalcolo = 0.0

        DTdiritta = 0.0
        DTrovescia = 0.0
        DTmedia = 0.0
        DTcorretta = 0.0
        DTcalcolo = 0.0
        DTorizzontale = 0.0

        Dislivello = 0.0

        Temperatura = 20.0F
        Pressione = 760.0F

        ECCtrasversale = 0.0F
        ECCorizzontale = 0.0F

        CostantePrisma = 0.0F

        _TipoPunto = PointTypeEnum.ptNotCalculated
        CoordinatePunto.SetAllNaNs()
        GeografichePunto.SetAllNaNs()
        SchedaPunto = 0
        PhotoPunto = 0
        StratoPunto = 0
        AttivoPunto = 0
        LayerPunto = 1
        ColoreSimbPunto = 1
        ColoreTxtPunto = 1
        DimSimbPunto = 2.0F
        RotSimbPunto = 0.0F
        HFontPunto = 4.0F
        NomeFontPunto = "Arial"
        OffsetPunto.setxy(0, 0)
        SimboloPunto = 1
        TempoMisura = ""
    End Sub
    Public Overrides Sub Unregister()
        mOwner.UnregisterMeasure(Me)
    End Sub
    Public Function GetTPSStation() As CubeTPSStation
        Return DirectCast(mOwner, CubeTPSStation)
    End Function

    Public Function IsDeleted() As Boolean
        Return (NomePunto = "")
    End Function

    ''' <summary>
    ''' Clears the name only when the owner accepts the deletion. Returns True if the measure is now
    ''' deleted, including when it was already deleted, and False if the owner refused.
    ''' </summary>
    Public Overrides Function DeleteLogically() As Boolean
        If Not Me.IsDeleted() Then
            If mOwner.DeleteMeasureLogically(Me) Then
                NomePunto = ""
            End If
        End If
        Return (Me.IsDeleted())
    End Function

    Public Function CreatePasteableData() As CubePasteableTSMeasure
        Return New CubePasteableTSMeasure(Me)
    End Function

    Public Enum PointTypeEnum
        ptNotCalculated = 0
        ptCalculated = 1
        ptFixedCoords = 2
        ptBoh3 = 3
    End Enum

    ''' <summary>
    ''' Averages the two horizontal readings after shifting LOrovescia back by 200 gon. If only one
    ''' reading is above -1 it uses that one, and if neither is it returns 0. A negative result is
    ''' wrapped by adding 400: LOrovescia alone at 150 gives -50, reported as 350. LOdiritta 50 with
    ''' LOrovescia 250.002 gives 50.001.
    ''' </summary>
    Public Function GetLOMedia() As Double

        Dim mediaAngoliOri As Double

        If ((LOdiritta > -1.0) And (LOrovescia > -1.0)) Then
            mediaAngoliOri = (LOdiritta + (LOrovescia - 200)) / 2
        ElseIf (LOdiritta > -1.0) Then
            mediaAngoliOri = LOdiritta
        ElseIf (LOrovescia > -1.0) Then
            mediaAngoliOri = LOrovescia - 200
        End If

        If (mediaAngoliOri < 0) Then mediaAngoliOri += 400

        Return mediaAngoliOri
    End Function

    ''' <summary>
    ''' LVrovescia is mirrored as 400 minus the reading before averaging. For example, LVdiritta
    ''' 100.002 with LVrovescia 299.998 gives (100.002 + 100.002) / 2 = 100.002. With one reading
    ''' above -1, that one is used, mirrored if it is LVrovescia. With none, the result is 0.
    ''' </summary>
    Public Function GetLVMedia() As Double

        Dim mediaAngoliVert As Double

        If ((LVdiritta > -1.0) And (LVrovescia > -1.0)) Then
            mediaAngoliVert = (LVdiritta + (400.0 - LVrovescia)) / 2
        ElseIf (LVdiritta > -1.0) Then
            mediaAngoliVert = LVdiritta
        ElseIf (LVrovescia > -1.0) Then
            mediaAngoliVert = 400.0 - LVrovescia
        End If

        If (mediaAngoliVert < 0) Then mediaAngoliVert += 400

        Return mediaAngoliVert
    End Function

    ''' <summary>
    ''' Takes the mean when both distances are positive, otherwise the single positive one,
    ''' otherwise 0. For example, 120.004 and 120.000 give 120.002, while 120.004 with 0 gives
    ''' 120.004.
    ''' </summary>
    Public Function GetDMedia() As Double

        Dim distz As Double

        If (DTdiritta > 0.0) Then
            distz = DTdiritta
        ElseIf (DTrovescia > 0.0) Then
            distz = DTrovescia
        End If

        If ((DTdiritta > 0.0) And (DTrovescia > 0.0)) Then
            distz = (DTdiritta + DTrovescia) / 2
        End If
        Return distz
    End Function

    ''' <summary>
    ''' Creates the measure through the station's AddNewTPSMeasure with -1, so it gets a newly
    ''' reserved UID rather than the source's. It then copies each field from the snapshot, so a
    ''' field added to this class must also be copied here to survive a paste.
    ''' </summary>
    Public Shared Function CreateFromPasteable(ByVal Stn As CubeTPSStation, ByVal PasteableData As CubePasteableTSMeasure) As CubeTPSMeasure
        Dim newMsr As CubeTPSMeasure
        Dim name As String

        name = PasteableData.NomePunto
        newMsr = Stn.AddNewTPSMeasure(name, -1)

        newMsr.HpPunto = PasteableData.HpPunto
        newMsr.InfoPunto = PasteableData.InfoPunto
        newMsr.CodicePunto = PasteableData.CodicePunto

        newMsr.LOdiritta = PasteableData.LOdiritta
        newMsr.LOrovescia = PasteableData.LOrovescia
        newMsr.LOmedia = PasteableData.LOmedia
        newMsr.LOcorretta = PasteableData.LOcorretta
        newMsr.LOcalcolo = PasteableData.LOcalcolo

        newMsr.LVdiritta = PasteableData.LVdiritta
        newMsr.LVrovescia = PasteableData.LVrovescia
        newMsr.LVmedia = PasteableData.LVmedia
        newMsr.LVcorretta = PasteableData.LVcorretta
        newMsr.LVcalcolo = PasteableData.LVcalcolo

        newMsr.DTdiritta = PasteableData.DTdiritta
        newMsr.DTrovescia = PasteableData.DTrovescia
        newMsr.DTmedia = PasteableData.DTmedia
        newMsr.DTcorretta = PasteableData.DTcorretta
        newMsr.DTcalcolo = PasteableData.DTcalcolo
        newMsr.DTorizzontale = PasteableData.DTorizzontale

        newMsr.Dislivello = PasteableData.Dislivello

        newMsr.Temperatura = PasteableData.Temperatura
        newMsr.Pressione = PasteableData.Pressione

        newMsr.ECCtrasversale = PasteableData.ECCtrasversale
        newMsr.ECCorizzontale = PasteableData.ECCorizzontale

        newMsr.CostantePrisma = PasteableData.CostantePrisma

        newMsr._TipoPunto = PasteableData._TipoPunto
        newMsr.CoordinatePunto = PasteableData.CoordinatePunto
        newMsr.GeografichePunto = PasteableData.GeografichePunto
        newMsr.SchedaPunto = PasteableData.SchedaPunto
        newMsr.PhotoPunto = PasteableData.PhotoPunto
        newMsr.StratoPunto = PasteableData.StratoPunto
        newMsr.AttivoPunto = PasteableData.AttivoPunto
        newMsr.LayerPunto = PasteableData.LayerPunto
        newMsr.ColoreSimbPunto = PasteableData.ColoreSimbPunto
        newMsr.ColoreTxtPunto = PasteableData.ColoreTxtPunto
        newMsr.DimSimbPunto = PasteableData.DimSimbPunto
        newMsr.RotSimbPunto = PasteableData.RotSimbPunto
        newMsr.HFontPunto = PasteableData.HFontPunto
        newMsr.NomeFontPunto = PasteableData.NomeFontPunto
        newMsr.OffsetPunto = PasteableData.OffsetPunto
        newMsr.SimboloPunto = PasteableData.SimboloPunto
        newMsr.TempoMisura = PasteableData.TempoMisura

        Return newMsr
    End Function
    '--- END ---



End Class

''' <summary>
''' Measures are kept in insertion order. The station's accessors take and return one-based indexes
''' and use 0 or -1 for not found.
''' </summary>
Public Class CubeTPSStation
    Inherits CubeBaseStationType

    'Equivale alla tabella TabellaTopoStazioni
    Public NomeStazione As String
    Public HsStazione As Double
    Public InfoStazione As String
    Public CodiceStazione As String

    Public TipoStazione As Short
    Public CoordinateStazione As Types.co3d
    Public GeograficheStazione As Types.co3g

    Public AttivoStazione As Short, LayerStazione As Short
    Public ColoreSimbStazione As Short, ColoreTxtStazione As Short
    Public DimSimbStazione As Single, RotSimbStazione As Single
    Public HFontStazione As Single
    Public NomeFontStazione As String
    Public OffsetStazione As Types.co2d
    Public SimboloStazione As Short

    ''' <summary>
    ''' Also holds deleted measures, because deletion only empties their name. Positions therefore
    ''' stay stable until DeleteAllTPSMeasuresAfterIndex removes the tail.
    ''' </summary>
    Private tpsMeasures As List(Of CubeTPSMeasure)


    Public Sub New(ByVal Owner As CubeSurvey, ByVal uidValue As Int64)
        MyBase.New(Owner, uidValue)
        mOwner.RegisterTPSStation(Me)

        NomeStazione = "?"
        HsStazione = 0.0
        InfoStazione = ""
        CodiceStazione = ""

        TipoStazione = 0
        CoordinateStazione.SetAllNaNs()
        GeograficheStazione.SetAllNaNs()

        AttivoStazione = 0
        LayerStazione = 1
        ColoreSimbStazione = 1
        ColoreTxtStazione = 1
        DimSimbStazione = 2.0F
        RotSimbStazione = 0.0F
        HFontStazione = 4.0F
        NomeFontStazione = "Arial"
        OffsetStazione.setxy(0, 0)
        SimboloStazione = 1

        tpsMeasures = New List(Of CubeTPSMeasure)(8)
    End Sub
    Public Overrides Sub Unregister()
        mOwner.UnregisterTPSStation(Me)
    End Sub

    ''' <summary>
    ''' A useThisUID of -1 reserves the next ID from the survey owner's measure UID store. Any other
    ''' value is used as given, without checks.
    ''' </summary>
    Public Function AddNewTPSMeasure(ByVal name As String, Optional ByVal useThisUID As Int64 = -1) As CubeTPSMeasure
        Dim newMsr As CubeTPSMeasure
        Dim uid As Int64

        If (useThisUID <> -1) Then
            uid = useThisUID
        Else
            uid = mOwner.GetOwner().GetTPSMeasuresUIDDB().ReserveNextID()
        End If

        newMsr = New CubeTPSMeasure(Me, uid)
        newMsr.NomePunto = name
        tpsMeasures.Add(newMsr)

        Return newMsr
    End Function
    ''' <summary>
    ''' Works like AddNewTPSMeasure but also reports the new measure's one-based index, which is the
    ''' list count right after appending.
    ''' </summary>
    Public Function AddNewTPSMeasureEx(ByVal name As String, ByRef [index] As Integer, Optional ByVal useThisUID As Int64 = -1) As CubeTPSMeasure
        Dim newMsr As CubeTPSMeasure
        Dim uid As Int64

        If (useThisUID <> -1) Then
            uid = useThisUID
        Else
            uid = mOwner.GetOwner().GetTPSMeasuresUIDDB().ReserveNextID()
        End If

        newMsr = New CubeTPSMeasure(Me, uid)
        newMsr.NomePunto = name
        tpsMeasures.Add(newMsr)
        index = tpsMeasures.Count
        Return newMsr
    End Function

    Public Function GetTPSMeasureCount() As Int32
        Return tpsMeasures.Count
    End Function

    ''' <summary>
    ''' Index 1 is the first measure, with deleted ones counted. An index of 0 or above the count
    ''' makes ElementAt throw.
    ''' </summary>
    Public Function TPSMeasureByIndex(ByVal index As Int32) As CubeTPSMeasure
        Return tpsMeasures.ElementAt(index - 1)
    End Function

    Public Function IsDeleted() As Boolean
        Return (NomeStazione = "")
    End Function

    Public Overrides Function DeleteLogically() As Boolean
        If Not Me.IsDeleted() Then
            If mOwner.DeleteTPSStationLogically(Me) Then
                NomeStazione = ""
            End If
        End If

        Return (Me.IsDeleted())
    End Function
    ''' <summary>
    ''' Counts only non-deleted measures, starting at 1. With measures A, deleted, B, an Index of 2
    ''' returns B. An Index of 0 or less, or one beyond the live count, returns Nothing.
    ''' </summary>
    Public Function TPSMeasureIndexSkipDeleted(ByVal Index As Int32) As CubeTPSMeasure
        Dim Measure As CubeTPSMeasure
        For ii As Integer = 0 To tpsMeasures.Count - 1
            Measure = tpsMeasures.Item(ii)
            If Not Measure.IsDeleted() Then
                Index -= 1
                If (Index = 0) Then
                    Return Measure
                End If
            End If
        Next

        Return Nothing
    End Function

    Public Function GetTPSMeasureDeletedCount() As Integer
        Dim NumDeleted As Integer = 0

        For ii As Integer = 0 To tpsMeasures.Count - 1
            If tpsMeasures.Item(ii).IsDeleted() Then
                NumDeleted += 1
            End If
        Next

        Return NumDeleted
    End Function

    Public Function GetTPSMeasureNotDeletedCount() As Integer
        Return tpsMeasures.Count - GetTPSMeasureDeletedCount()
    End Function

    ''' <summary>
    ''' Matches by reference, not by name. Returns the one-based position, or 0 if the measure is
    ''' not in this station.
    ''' </summary>
    Public Function GetTPSMeasureIndex(ByVal measure As CubeTPSMeasure) As Integer
        Dim index As Integer = 0
        For ii As Integer = 0 To GetTPSMeasureCount() - 1
            If ReferenceEquals(tpsMeasures.ElementAt(ii), measure) Then
                index = ii + 1
                Exit For
            End If
        Next
        Return index
    End Function

    ''' <summary>
    ''' Searches after the given index, so passing back the previous hit's index finds the next
    ''' measure with the same name, ignoring case. An index below 1 starts from the first measure.
    ''' If nothing further matches, index is set to -1.
    ''' </summary>
    Public Function TPSMeasureByName(ByVal name As String, Optional ByRef index As Integer = -1) As CubeTPSMeasure
        Dim curr As CubeTPSMeasure

        If (index < 1) Then
            index = 0
        End If

        For ii As Integer = index + 1 To GetTPSMeasureCount()
            curr = tpsMeasures.ElementAt(ii - 1)
            If (String.Compare(curr.NomePunto, name, True) = 0) Then
                index = ii
                Return curr
            End If
        Next

        index = -1
        Return Nothing
    End Function

    ''' <summary>
    ''' Renames every measure whose name matches, ignoring case, and returns how many were changed.
    ''' </summary>
    Public Function RenameTPSMeasures(ByVal oldName As String, ByVal newName As String) As Int32

        Dim curr As CubeTPSMeasure
        Dim countMsr As Integer = Me.GetTPSMeasureCount()
        Dim counter As Integer = 0

        For ii As Integer = 0 To countMsr - 1
            curr = tpsMeasures.ElementAt(ii)
            If (String.Compare(curr.NomePunto, oldName, True) = 0) Then
                curr.NomePunto = newName
                counter += 1
            End If
        Next

        Return counter
    End Function

    ''' <summary>
    ''' index is the number of measures to keep. With 5 measures and index 3, the 4th and 5th are
    ''' disposed and then removed. Disposal must come first, because once RemoveRange runs the list
    ''' no longer reaches those objects.
    ''' </summary>
    Public Sub DeleteAllTPSMeasuresAfterIndex(ByVal index As Int32)
        Dim deleteCount As Integer

        deleteCount = tpsMeasures.Count - index
        If (deleteCount > 0) Then
            For ii As Integer = 0 To deleteCount - 1
                tpsMeasures(index + ii).Dispose()
            Next
            tpsMeasures.RemoveRange(index, deleteCount)
        End If
    End Sub

    ''' <summary>
    ''' Unlike DeleteLogically, this does not ask the station's owner. For each measure whose name
    ''' matches, it unlinks the document's points from it, then empties its name, and it returns how
    ''' many measures were marked.
    ''' </summary>
    Friend Function LogicDeleteOfSurveyElementsByPtName(ByVal ptName As String) As Integer
        Dim doc As CubeBaseDocument = mOwner.GetOwner().GetOwner()
        Dim curr As CubeTPSMeasure
        Dim countMsr As Integer = Me.GetTPSMeasureCount()
        Dim numDel As Integer = 0

        For ii As Integer = 0 To countMsr - 1
            curr = tpsMeasures.ElementAt(ii)
            If (String.Compare(curr.NomePunto, ptName, True) = 0) Then
                doc.UnlinkPointsFromThisTPSMeasure(curr)
                curr.NomePunto = ""
                numDel += 1
            End If
        Next

        Return numDel
    End Function

    ''' <summary>
    ''' Starts from an all-NaN box and adds the station and each non-deleted measure. When lookup is
    ''' allowed and a topographic point with the same name exists, its averaged position is used;
    ''' otherwise the stored coordinates are used.
    ''' </summary>
    Public Overrides Function CalcBounds(Optional ByVal useTopoPointIfPossible As Boolean = True) As Types.coRect3d
        Dim bounds As Types.coRect3d
        bounds.SetAllNaNs()

        Dim topoPts As CubePuntiTopo = mOwner.GetOwner().GetOwner().GetPuntiTopo()
        Dim pointData As CubePuntoTopo = Nothing

        If (useTopoPointIfPossible) Then
            pointData = topoPts.PointByName(NomeStazione)
        End If
        If (Not IsNothing(pointData)) Then
            bounds.Add(pointData.avgPos)
        Else
            bounds.Add(CoordinateStazione)
        End If

        For ii As Integer = 0 To Me.GetTPSMeasureCount() - 1
            Dim tpsMsr As CubeTPSMeasure = tpsMeasures.ElementAt(ii)
            If (Not IsNothing(tpsMsr)) Then
                If Not tpsMsr.IsDeleted() Then
                    pointData = Nothing
                    If (useTopoPointIfPossible) Then
                        pointData = topoPts.PointByName(tpsMsr.NomePunto)
                    End If
                    If (Not IsNothing(pointData)) Then
                        bounds.Add(pointData.avgPos)
                    Else
                        bounds.Add(tpsMsr.CoordinatePunto)
                    End If
                End If
            End If
        Next
        Return bounds
    End Function

    Public Function CreatePasteableData() As CubePasteableTSStation
        Return New CubePasteableTSStation(Me)
    End Function
    ''' <summary>
    ''' Creates the station through the survey's AddNewTPStation with -1, so it gets a new UID. Only
    ''' station fields are copied; the station's measures are not.
    ''' </summary>
    Public Shared Function CreatefromPasteable(ByVal survey As CubeSurvey, ByVal PasteableData As CubePasteableTSStation) As CubeTPSStation
        Dim TPS As CubeTPSStation = survey.AddNewTPStation(PasteableData.NomeStazione, -1)
        TPS.HsStazione = PasteableData.HsStazione
        TPS.InfoStazione = PasteableData.InfoStazione
        TPS.CodiceStazione = PasteableData.CodiceStazione
        TPS.TipoStazione = PasteableData.TipoStazione
        TPS.CoordinateStazione = PasteableData.CoordinateStazione
        TPS.GeograficheStazione = PasteableData.GeograficheStazione
        TPS.AttivoStazione = PasteableData.AttivoStazione
        TPS.LayerStazione = PasteableData.LayerStazione
        TPS.ColoreSimbStazione = PasteableData.ColoreSimbStazione
        TPS.ColoreTxtStazione = PasteableData.ColoreTxtStazione
        TPS.DimSimbStazione = PasteableData.DimSimbStazione
        TPS.RotSimbStazione = PasteableData.RotSimbStazione
        TPS.HFontStazione = PasteableData.HFontStazione
        TPS.NomeFontStazione = PasteableData.NomeFontStazione
        TPS.OffsetStazione = PasteableData.OffsetStazione
        TPS.SimboloStazione = PasteableData.SimboloStazione
        Return TPS
    End Function

End Class

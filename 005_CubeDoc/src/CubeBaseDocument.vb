' Abstract base document that builds and owns a fixed set of collections (line table, reference
' system, fieldbook, layers and the element collections), most of which receive the document
' itself as owner so they can call back into it; CubeContorni, for example, reads the document's
' layers to decide visibility. The document mainly hands those collections out through getters. It
' also aggregates their 3D extents and element counts, creates topo points from CAD points, and
' forwards unlink requests to the topo point collection. BeginLoad and EndLoad only toggle a flag
' that callers read through IsLoading. Dispose(True) releases every collection once, through
' InternalDocDispose.
Imports CubeUniqueIDDatabase
Imports Types
Imports CubePointCloudsInterop
Imports CubePCLCoreInterop

Public MustInherit Class CubeBaseDocument
    Implements IDisposable

    ''' <summary>
    ''' Construction options; createLayer0 is passed unchanged to the CubeLayers constructor. The
    ''' options object is dereferenced in the constructor, so it must not be Nothing.
    ''' </summary>
    Public Class CreateCubeBaseDocumentOptions
        Public createLayer0 As Boolean = True
    End Class

    ''' <summary>
    ''' Result record filled by GetDocInfo. The defaults describe an empty document until GetDocInfo
    ''' overwrites every field.
    ''' </summary>
    Public Class CubeBaseDocumentInfo
        Public isEmpty As Boolean = True
        Public surveyCount As Integer = 0
        Public ptTopoCount As Integer = 0
        Public cadEntityCount As Integer = 0
        Public entRasterCount As Integer = 0
        Public demCount As Integer = 0
        Public pointCloudCount As Integer = 0
        Public mappeTerrenoCount As Integer = 0
        Public pianiDiCalcoloCount As Integer = 0
        Public progSezCount As Integer = 0
        Public entProgSezCount As Integer = 0
    End Class

    ''' <summary>
    ''' Parent document supplied at construction; it is not checked for Nothing and is cleared in
    ''' InternalDocDispose.
    ''' </summary>
    Private mOwner As CubeBaseDocument
    ''' <summary>
    ''' Document type identifier; IsDocOfTypeByGUID compares it without regard to case.
    ''' </summary>
    Private mDocType As String

    'document data
    Private mLineTable As CubeLineTable
    Private mRefSys As CubeRefSys
    Private mFieldbook As CubeFieldbook
    Private mLayers As CubeLayers
    Private mEntDisPianta As CubeEntDisPianta
    Private mEntRaster As CubeEntRaster
    Private mDEMs As CubeDEMs
    Private mPointClouds As CubePointClouds
    Private mMappeTerreno As CubeMappeTerreno
    Private mPianiDiCalcolo As CubePianiDiCalcolo
    Private mProgSez As CubeProgettiSez
    Private mEntProgSez As CubeEntProgSez
    Private mPuntiTopo As CubePuntiTopo
    Private mContorni As CubeContorni

    ''' <summary>
    ''' Loading flag; it starts False and is changed only by BeginLoad and EndLoad.
    ''' </summary>
    Private mIsLoading As Boolean


    Public Sub New(owner As CubeBaseDocument,
                   docTypeGUID As String,
                   options As CreateCubeBaseDocumentOptions)
        mOwner = owner
        mDocType = docTypeGUID

        ' Layers are created before the element collections, and the element collections get Me as
        ' their owner.
        mLineTable = New CubeLineTable()
        mRefSys = New CubeRefSys()
        mFieldbook = New CubeFieldbook(Me)
        mLayers = New CubeLayers(options.createLayer0, False)
        mEntDisPianta = New CubeEntDisPianta(Me)
        mEntRaster = New CubeEntRaster(Me)
        mDEMs = New CubeDEMs(Me)
        mPointClouds = New CubePointClouds(Me)
        mMappeTerreno = New CubeMappeTerreno(Me)
        mPianiDiCalcolo = New CubePianiDiCalcolo(Me)
        mProgSez = New CubeProgettiSez(Me)
        mEntProgSez = New CubeEntProgSez(Me)
        mPuntiTopo = New CubePuntiTopo(Me)
        mContorni = New CubeContorni(Me)

        'SET REF SYS IN MODO CHE METRI SIANO LE UNITA DEL MONDO
        mRefSys.SetRefSysParams(mRefSys.GetRefSysParams(True))

        mIsLoading = False
    End Sub

    Public Function GetDocTypeGUID() As String
        Return mDocType
    End Function

    Public Function IsDocOfTypeByGUID(docTypeGUID As String) As Boolean
        ' String.Compare with ignoreCase True, so "ABC" and "abc" count as the same type.
        Return (String.Compare(mDocType, docTypeGUID, True) = 0)
    End Function

    ''' <summary>
    ''' There is no nesting counter: a single EndLoad clears the flag however many BeginLoad calls
    ''' came before it.
    ''' </summary>
    Public Sub BeginLoad()
        mIsLoading = True
    End Sub

    Public Function IsLoading() As Boolean
        Return mIsLoading
    End Function

    Public Sub EndLoad()
        mIsLoading = False
    End Sub

    Public Function GetLineTable() As CubeLineTable
        Return mLineTable
    End Function

    Public Function GetLayers() As CubeLayers
        Return mLayers
    End Function

    Public Function GetActiveLayerIndex() As Int16
        Return mLayers.GetActiveLayerIndex()
    End Function

    Public Function SetActiveLayerIndex(index As Int16) As Boolean
        Return mLayers.SetActiveLayerIndex(index)
    End Function

    Public Function GetActiveLayer() As Layer
        Return mLayers.GetActiveLayer()
    End Function

    Public Function GetRefSys() As CubeRefSys
        Return mRefSys
    End Function

    Public Function GetFieldbook() As CubeFieldbook
        Return mFieldbook
    End Function

    Public Function GetContorni() As CubeContorni
        Return mContorni
    End Function

    Public Function GetEntDisPianta() As CubeEntDisPianta
        Return mEntDisPianta
    End Function

    Public Function GetEntRaster() As CubeEntRaster
        Return mEntRaster
    End Function

    Public Function GetDEMs() As CubeDEMs
        Return mDEMs
    End Function

    Public Function GetPointClouds() As CubePointClouds
        Return mPointClouds
    End Function

    Public Function GetMappeTerreno() As CubeMappeTerreno
        Return mMappeTerreno
    End Function

    Public Function GetPianiDiCalcolo() As CubePianiDiCalcolo
        Return mPianiDiCalcolo
    End Function

    Public Function GetProgSez() As CubeProgettiSez
        Return mProgSez
    End Function

    Public Function GetEntProgSez() As CubeEntProgSez
        Return mEntProgSez
    End Function

    Public Function GetPuntiTopo() As CubePuntiTopo
        Return mPuntiTopo
    End Function

    Public Function GetContorniLimits() As coRect3d
        Return mContorni.Get3DLimits()
    End Function

    Public Function GetEntDisPianta3DLimits() As coRect3d
        Return mEntDisPianta.Get3DLimits()
    End Function

    Public Function GetEntRasterLimits() As coRect3d
        Return mEntRaster.Get3DLimits()
    End Function

    Public Function GetDEMsLimits() As coRect3d
        Return mDEMs.Get3DLimits()
    End Function

    Public Function GetPointCloudsLimits() As coRect3d
        Return mPointClouds.Get3DLimits()
    End Function

    Public Function GetMappeTerrenoLimits() As coRect3d
        Return mMappeTerreno.Get3DLimits()
    End Function

    Public Function GetPuntiTopoLimits() As coRect3d
        Return mPuntiTopo.Get3DLimits()
    End Function

    ''' <summary>
    ''' Merges the extents of the seven element collections listed below. Fieldbook, PianiDiCalcolo,
    ''' ProgSez and EntProgSez are not included. Overridable so derived documents can add their own
    ''' data.
    ''' </summary>
    Public Overridable Function [Get3DLimits]() As coRect3d
        Dim lim As coRect3d

        ' Starting from all NaNs lets an empty collection, which also returns an all-NaN rectangle
        ' as CubeContorni does, leave the result unset rather than extending it to the origin.
        lim.SetAllNaNs()
        lim.Add(GetPuntiTopoLimits())
        lim.Add(GetContorniLimits())
        lim.Add(GetEntDisPianta3DLimits())
        lim.Add(GetEntRasterLimits())
        lim.Add(GetDEMsLimits())
        lim.Add(GetPointCloudsLimits())
        lim.Add(GetMappeTerrenoLimits())

        Return lim
    End Function

    ''' <summary>
    ''' Overwrites every count in the caller's object, then derives isEmpty. cadEntityCount is the
    ''' sum of two collections: for example, 3 EntDisPianta plus 2 Contorni gives 5. The counts come
    ''' from each collection's GetCount, and for CubeContorni that count includes logically deleted
    ''' slots.
    ''' </summary>
    Public Overridable Sub GetDocInfo(dstDocInfo As CubeBaseDocumentInfo)
        dstDocInfo.surveyCount = mFieldbook.GetSurveyCount()
        dstDocInfo.ptTopoCount = mPuntiTopo.GetCount()
        dstDocInfo.cadEntityCount = 0
        dstDocInfo.cadEntityCount += mEntDisPianta.GetCount()
        dstDocInfo.cadEntityCount += mContorni.GetCount()
        dstDocInfo.entRasterCount = mEntRaster.GetCount()
        dstDocInfo.demCount = mDEMs.GetCount()
        dstDocInfo.pointCloudCount = mPointClouds.GetCount()
        dstDocInfo.mappeTerrenoCount = mMappeTerreno.GetCount()
        dstDocInfo.pianiDiCalcoloCount = mPianiDiCalcolo.GetCount()
        dstDocInfo.progSezCount = mProgSez.GetCount()
        dstDocInfo.entProgSezCount = mEntProgSez.GetCount()

        ' The document is empty only when the layers are unmodified and every count is zero. For
        ' example, a single survey with untouched layers gives False. Plain And evaluates every
        ' operand.
        dstDocInfo.isEmpty =
             ((Not Me.GetLayers().IsModified()) And
             (dstDocInfo.surveyCount = 0) And
             (dstDocInfo.ptTopoCount = 0) And
             (dstDocInfo.cadEntityCount = 0) And
             (dstDocInfo.entRasterCount = 0) And
             (dstDocInfo.demCount = 0) And
             (dstDocInfo.pointCloudCount = 0) And
             (dstDocInfo.mappeTerrenoCount = 0) And
             (dstDocInfo.pianiDiCalcoloCount = 0) And
             (dstDocInfo.progSezCount = 0) And
             (dstDocInfo.entProgSezCount = 0))
    End Sub

    Public Function LogicDeleteOfSurveyElementsByPtName(ptName As String) As Integer
        Return mFieldbook.LogicDeleteOfSurveyElementsByPtName(ptName)
    End Function

    ''' <summary>
    ''' Appends a new topo point named name to the PuntiTopo collection and returns it, already
    ''' added. Its coordinates come from vertex 1 of the CAD entity, its type is fixed to
    ''' pttGPSPoint, and it gets fixed label, symbol and font defaults. Only description, code and
    ''' layer come from the arguments.
    ''' </summary>
    Public Function TopoPtFromCADPt(pt As Disegno,
                                    name As String,
                                    layer As Integer,
                                    description As String,
                                    code As String) As CubePuntoTopo

        GetLayers()
        Dim ptTopo As CubePuntoTopo = GetPuntiTopo().AddNewPoint(name, -1)

        ptTopo.AddFixedCoords(False, pt.GetVertexCoords(1))
        ptTopo.Tipo = PuntoTopoTypeEnum.pttGPSPoint
        ptTopo.Etichetta = "[nome]"
        ptTopo.DimSimb = 2.0F
        ptTopo.RotSimb = 0.0F
        ptTopo.HFont = 4.0F
        ptTopo.OffsetX = 0.1F
        ptTopo.OffsetY = 0.1F
        ptTopo.Risorsa = ""
        ptTopo.NomeFont = "Arial"
        ptTopo.Simbolo = 1
        ptTopo.ColoreTxt = 7
        ptTopo.ColoreSimb = 1
        ptTopo.Descrizione = description
        ptTopo.Code = code
        ptTopo.Layer = layer

        Return ptTopo
    End Function

    ''' <summary>
    ''' Each Unlink method passes a UID type and the object's UID value, so PuntiTopo can drop the
    ''' links of points that were derived from that source object.
    ''' </summary>
    Friend Sub UnlinkPointsFromThisSurvey(survey As CubeSurvey)
        mPuntiTopo.UnlinkPointsFromThisSourceObject(CubeUIDTypeEnum.Survey, survey.GetUIDValue())
    End Sub

    Friend Sub UnlinkPointsFromThisGPSStation(gpsStn As CubeGPSStation)
        mPuntiTopo.UnlinkPointsFromThisSourceObject(CubeUIDTypeEnum.GPSStation, gpsStn.GetUIDValue())
    End Sub

    Friend Sub UnlinkPointsFromThisGPSBaseline(gpsBs As CubeGPSBaseline)
        mPuntiTopo.UnlinkPointsFromThisSourceObject(CubeUIDTypeEnum.GPSBaseline, gpsBs.GetUIDValue())
    End Sub

    Friend Sub UnlinkPointsFromThisTPSStation(tpsStn As CubeTPSStation)
        mPuntiTopo.UnlinkPointsFromThisSourceObject(CubeUIDTypeEnum.TPSStation, tpsStn.GetUIDValue())
    End Sub

    Friend Sub UnlinkPointsFromThisTPSMeasure(tpsMs As CubeTPSMeasure)
        mPuntiTopo.UnlinkPointsFromThisSourceObject(CubeUIDTypeEnum.TPSMeasure, tpsMs.GetUIDValue())
    End Sub

    ''' <summary>
    ''' Disposes each collection and sets its field to Nothing, so the getters return Nothing
    ''' afterwards. The element collections are released before mLayers. Runs only once, through the
    ''' disposedValue guard in Dispose(Boolean).
    ''' </summary>
    Protected Overridable Sub InternalDocDispose()
        mContorni.Dispose()
        mContorni = Nothing

        mEntDisPianta.Dispose()
        mEntDisPianta = Nothing

        mEntRaster.Dispose()
        mEntRaster = Nothing

        mDEMs.Dispose()
        mDEMs = Nothing

        mPointClouds.Dispose()
        mPointClouds = Nothing

        mMappeTerreno.Dispose()
        mMappeTerreno = Nothing

        mPianiDiCalcolo.Dispose()
        mPianiDiCalcolo = Nothing

        mProgSez.Dispose()
        mProgSez = Nothing

        mEntProgSez.Dispose()
        mEntProgSez = Nothing

        mLayers.Dispose()
        mLayers = Nothing
        mPuntiTopo.Dispose()
        mPuntiTopo = Nothing

        mFieldbook.Dispose()
        mFieldbook = Nothing

        mRefSys.Dispose()
        mRefSys = Nothing

        mLineTable.Dispose()
        mLineTable = Nothing

        mOwner = Nothing
    End Sub

#Region " IDisposable Support "
    ''' <summary>
    ''' Set after the first Dispose call so that repeated calls skip InternalDocDispose.
    ''' </summary>
    Private disposedValue As Boolean

    ' IDisposable
    ' Note: il codice seguente è richiesto da Visual Basic poiché implementa il modello Dispose.
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                InternalDocDispose()
            End If
        End If

        ' Set even when disposing is False, so a later Dispose(True) will not release the
        ' collections.
        Me.disposedValue = True
    End Sub

    ' Questo codice è aggiunto da Visual Basic per implementare in modo corretto il modello Disposable.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Non modificare questo codice. Inserire il codice di pulitura in Dispose(disposing As Boolean)
        Dispose(True)

    End Sub
#End Region
End Class

' Keeps the running application kind and a manager feature bit mask in module-level fields that
' any code can read or set. The is* helpers compare appID, and each isModuleEnabled_* helper
' passes one CubeMgrFeatureEnum value to mgrFeatureCheck, so these fields must be set before any
' feature is queried.
Option Strict On


Public Module ModuleAppID
    Public Enum appIDEnum
        Cubelink = 0
        Cubemanager = 1
        StxEditor = 9999
    End Enum
    ''' <summary>
    ''' Defaults to Cubelink, for which mgrFeatureCheck reports every feature as disabled until
    ''' another value is assigned.
    ''' </summary>
    Public appID As appIDEnum = appIDEnum.Cubelink
    Public ManagerKeyType As Byte = 0
    ''' <summary>
    ''' Bit n (value 2^n) enables the CubeMgrFeatureEnum member whose value is n; for example 5
    ''' enables fePostProcessingL1 and feTopography.
    ''' </summary>
    Public ManagerFeatureBits As UInteger = 0
    Public ManagerDaysLeft As UInteger = 0

    Public Enum CubeMgrFeatureEnum
        fePostProcessingL1 = 0
        fePostProcessingL2 = 1
        feTopography = 2
        feModelling = 3
        fePhotogrammetry = 4
    End Enum

    Public Function isCubeLink() As Boolean
        Return appID = appIDEnum.Cubelink
    End Function

    Public Function isCubeManager() As Boolean
        Return appID = appIDEnum.Cubemanager
    End Function

    Public Function isStxEditor() As Boolean
        Return appID = appIDEnum.StxEditor
    End Function

    ''' <summary>
    ''' Returns False for Cubelink and StxEditor whatever the bits hold; for any other appID,
    ''' Cubemanager included, it tests the single bit 1 &lt;&lt; featId, and a value outside the
    ''' five cases falls through to False.
    ''' </summary>
    Public Function mgrFeatureCheck(ByVal featId As CubeMgrFeatureEnum) As Boolean
        If isCubeLink() Or isStxEditor() Then
            Return False
        End If
        Select Case featId
            Case CubeMgrFeatureEnum.fePostProcessingL1
                Return ((ManagerFeatureBits And 1UI) <> 0)
            Case CubeMgrFeatureEnum.fePostProcessingL2
                Return ((ManagerFeatureBits And 2UI) <> 0)
            Case CubeMgrFeatureEnum.feTopography
                Return ((ManagerFeatureBits And 4UI) <> 0)
            Case CubeMgrFeatureEnum.feModelling
                Return ((ManagerFeatureBits And 8UI) <> 0)
            Case CubeMgrFeatureEnum.fePhotogrammetry
                Return ((ManagerFeatureBits And 16UI) <> 0)
        End Select
        Return False
    End Function

    Public Function isModuleEnabled_P_L1() As Boolean
        Return mgrFeatureCheck(CubeMgrFeatureEnum.fePostProcessingL1)
    End Function

    Public Function isModuleEnabled_P_L2() As Boolean
        Return mgrFeatureCheck(CubeMgrFeatureEnum.fePostProcessingL2)
    End Function

    Public Function isModuleEnabled_T() As Boolean
        Return mgrFeatureCheck(CubeMgrFeatureEnum.feTopography)
    End Function
    Public Function isModuleEnabled_M() As Boolean
        Return mgrFeatureCheck(CubeMgrFeatureEnum.feModelling)
    End Function
    Public Function isModuleEnabled_F() As Boolean
        Return mgrFeatureCheck(CubeMgrFeatureEnum.fePhotogrammetry)
    End Function

End Module

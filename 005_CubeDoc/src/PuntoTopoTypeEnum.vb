Public Enum PuntoTopoTypeEnum As Integer
    pttInvalid = -1
    pttImported = 0
    pttGPSPoint = 1
    pttTPSPoint = 2

    pttPregeoPoint = 3
    ''' <summary>
    ''' A vertex code is the offset plus an index from 1 to 100: vertex 1 is 101 and vertex 100 is
    ''' 200.
    ''' </summary>
    pttPregeoVertexPtOffset = 100
    pttPregeoVertexPtFirst = 101
    pttPregeoVertexPtLast = 200 '100 spazi per la coordinata Pregeo DTM

    ''' <summary>
    ''' Direction codes follow the same pattern: direction 1 is 201 and direction 100 is 300.
    ''' </summary>
    pttPregeoDirectionPtOffset = 200
    pttPregeoDirectionPtFirst = 201
    pttPregeoDirectionPtLast = 300 '100 spazi per la coordinata Pregeo DTM

End Enum

''' <summary>
''' Motivi di notifica degli eventi che interessano il fieldbook.
''' </summary>
Public Enum FieldbookObsNotifyReason As Integer
    ''' <summary>
    ''' First and StructureChanged share 0, so SurveyDeleted is 1, ReplaceSurvey 2 and
    ''' RecalcFinished 3.
    ''' </summary>
    First = 0

    ''' <summary>
    ''' La struttura del fieldbook è cambiata (aggiunta/rimozione rilievo)
    ''' </summary>
    StructureChanged = 0

    '''<summary>Casi particolari, meglio tenerli distinti, utili anche in debug, 
    ''' anche se correlati a StructureChanged. Rimosso un rilievo
    ''' </summary>
    SurveyDeleted

    ''' <summary>
    ''' Sovrascritto/rimpiazzato un rilievo
    ''' </summary>
    ReplaceSurvey

    ''' <summary>
    ''' Ricalcolo tutti i valori diventati obsoleti
    ''' </summary>
    RecalcFinished

    ''' <summary>
    ''' Must equal the highest member, RecalcFinished = 3; a new member needs Last raised, or it
    ''' falls outside First..Last.
    ''' </summary>
    Last = 3
End Enum

Public Interface IFieldbookObserver
    ''' <summary>
    ''' Gestore generico eventi che interessano l'insieme dei punti 
    ''' </summary>
    Sub HandleNotification(ByVal fb As CubeFieldbook, ByVal reason As FieldbookObsNotifyReason)
End Interface

''' <summary>
''' Identifica gli eventi che possono avvenire nell'insieme di punti topografici (aggiunta, 
''' eliminazione, inserimento, aggiornamento coordinate provvisorie...). 
''' </summary>
Public Enum PuntiTopoObsNotifyReason As Integer
    ''' <summary>
    ''' First aliases BeginAddingNew at 0. Members then run 0 to 9 in groups: adding new points 0-2,
    ''' Deleted 3, selection 4-6 and property changes 7-9. Each Begin and End pair encloses its
    ''' change notice.
    ''' </summary>
    First = 0

    ''' <summary>
    ''' Evento di inserimento di nuovo/i punto/i nell'insieme. 
    ''' Il metodo di gestione reception può verificare se il punto/è 
    ''' già presenti, decidendo se trattarlo come nuovo o meno.
    ''' </summary>
    BeginAddingNew = 0

    ''' <summary>
    ''' Evento di inserimento confermato di nuovo/i punto/i nell'insieme.
    ''' </summary>
    NewAdded

    ''' <summary>
    ''' Conferma di fine inserimento di nuovo/i punto/i nell'insieme, 
    ''' per indicare al ricevente la descrizione definitiva dello stato di validità del dato.
    ''' </summary>
    EndAddingNew

    ''' <summary>
    ''' Evento di rimozione di nuovo/i punto/i nell'insieme. 
    ''' Il parametro di notifica controlla in che modo il 
    ''' ricevente può/deve gestire l'evento.   
    ''' </summary>
    Deleted

    ''' <summary>
    ''' Notifica di avvio selezione. In generale, in questo stato 
    ''' eventi di modifica sulla selezione non sono previsti, quindi contengono
    ''' errore bug.
    ''' </summary>
    BeginSelection

    ''' <summary>
    ''' Notifica di variazione dello stato di selezione. 
    ''' </summary>
    SelectionChanged

    ''' <summary>
    ''' Conferma di fine selezione, per indicare al ricevente la descrizione definitiva 
    ''' dello stato di selezione. 
    ''' </summary>
    EndSelection

    ''' <summary>
    ''' Notifica che iniziano delle modifiche a proprietà generali dei punti (es. valori 
    ''' di calcolo, descrizione, ...).
    ''' </summary>
    BeginChangingProperties

    ''' <summary>
    ''' Notifica che sono state fatte modifiche a proprietà generali dei punti (es. valori 
    ''' di calcolo, descrizione, ...). 
    ''' </summary>
    PropertiesChanged

    ''' <summary>
    ''' Fine modifiche a proprietà generali dei punti (es. valori 
    ''' di calcolo, descrizione, ...).
    ''' </summary>
    EndChangingProperties
    ''' <summary>
    ''' Equals EndChangingProperties (9); adding a member requires raising Last, or it falls outside
    ''' the First..Last range.
    ''' </summary>
    Last = 9
End Enum

Public Interface IPuntiTopoObserver
    ''' <summary>
    ''' Gestore eventi generici 
    ''' </summary>
    Sub HandleNotification(ByVal Initiator As Object, ByVal Pts As CubePuntiTopo, ByVal reason As PuntiTopoObsNotifyReason)

End Interface

''' <summary>
''' Enumerazione dei tipi di oggetto per i quali risulta implementata 
''' una codifica CubeUid; alcuni tipi di oggetto sono gestiti con codifica 
''' UID puntuale (1 oggetto &lt;-&gt; nUidValue), mentre per altri tipi gli UID sono 
''' correlati a un seme - nUidValueBase - in modo da assicurare la coerenza
''' degli UID anche quando la struttura del documento (es. inserimento tramite 
''' undo di una nuova battuta GPS in un rilievo), non è coerente con la sequenza 
''' di creazione originale
''' </summary>
Public Enum CubeUIDTypeEnum As Int32

    ''' <summary>
    ''' Non valorizzato, errore
    ''' </summary>
    Invalid = 0

    ''' <summary>
    ''' Uid associati a oggetto Cube.Fieldwork.Survey
    ''' </summary>
    Survey = 1

    ''' <summary>
    ''' nUidValueBase associati a Cube.Fieldwork.Survey, coda 
    ''' inferiore uid sequenza GPSStation
    ''' </summary>
    GPSStation = 2

    ''' <summary>
    ''' nUidValueBase associati a Cube.Fieldwork.Survey, coda 
    ''' inferiore uid sequenza GPSBaseline
    ''' </summary>
    GPSBaseline = 3

    ''' <summary>
    ''' nUidValueBase associati a Cube.Fieldwork.Survey, coda 
    ''' inferiore uid sequenza TPSStation
    ''' </summary>
    TPSStation = 4

    ''' <summary>
    ''' nUidValueBase associati a Cube.Fieldwork.Survey, coda 
    ''' inferiore uid sequenza TPSMeasure
    ''' </summary>
    TPSMeasure = 5

End Enum

''' <summary>
''' Module with the uidInvalid sentinel and CubeUIDDB, the registry mapping Int64 ids to objects.
''' </summary>
Public Module CubeUniqueIDDatabase
    ''' <summary>
    ''' Sentinel value: passed to RegisterObj it means "assign the next free id", and
    ''' UIDValueByObject returns it on failure.
    ''' </summary>
    Public Const uidInvalid As Int64 = -1

    ''' <summary>
    ''' Database rappresentativo delle codifiche UID utilizzate
    ''' per l'identificazione univoca di specifici oggetti del modello
    ''' speculare del documento.
    ''' </summary>
    ''' <typeparam name="T">La classe dell'oggetto inserito nel database.</typeparam>
    Public Class CubeUIDDB(Of T)
        Implements IDisposable

        Private mName As String
        Private mNextFreeUID As Int64

        Private mMap As Dictionary(Of Int64, T)

        Public Sub New(ByVal name As String, Optional ByVal nextFreeUID As Int64 = uidInvalid)
            mName = name
            ' Any value not above zero, including the default -1, starts the counter at 5000, so
            ' New("x") hands out 5000 first.
            mNextFreeUID = If(nextFreeUID > 0, nextFreeUID, 5000)
            mMap = New Dictionary(Of Int64, T)(512)
        End Sub

        ''' <summary>
        ''' Registra un oggetto nel database UID
        ''' </summary>
        ''' <param name="obj">L'istanza della classe T</param>
        ''' <param name="givenUIDValue">Il valore di UID da utilizzare per la registrazione
        ''' ('valore del primo parametro di CubeUID(nValue, ref_obj))</param>
        ''' <returns>Il CubeUid che associa un uid e un obj</returns>
        ''' <remarks>Lancia un'eccezione in caso di registrazione di uid duplicato</remarks>
        Public Function RegisterObj(ByVal obj As T, ByVal givenUIDValue As Int64) As CubeUID(Of T)
            Dim rslt As CubeUID(Of T)
            ' Only -1 triggers automatic assignment; 0 or any other negative value is registered
            ' as given.
            If givenUIDValue = uidInvalid Then
                rslt.id = mNextFreeUID
            Else
                rslt.id = givenUIDValue
            End If
            rslt.refObj = obj
            ' Dictionary.Add throws on a duplicate id before the counter moves, so a failed call
            ' leaves the database unchanged.
            mMap.Add(rslt.id, rslt.refObj)

            ' The counter only moves up: registering 7000 sets the next free id to 7001, while
            ' registering 10 with the counter at 5000 leaves it at 5000.
            If rslt.id + 1 > mNextFreeUID Then
                mNextFreeUID = rslt.id + 1
            End If

            Return rslt
        End Function

        ''' <summary>
        ''' Rimuove la registrazione dell'oggetto passato
        ''' </summary>
        ''' <param name="obj">L'oggetto di cui si vuole eliminare la registrazione</param>
        ''' <returns>True in caso di successo, false in caso di insuccesso (oggetto non ritrovato)</returns>
        Public Function UnregisterObj(ByVal obj As T) As Boolean
            Dim rv As Boolean = False

            Dim uid As Int64 = uidInvalid
            ' Finds the id by scanning values, so an object registered under several ids loses
            ' only one registration per call.
            rv = UIDValueByObject(obj, uid)
            If rv = False Then
                Return False
            End If

            rv = UnregisterByUIDValue(uid)
            Return rv
        End Function

        ''' <summary>
        ''' Aggiunge (importa) un CubeUID precedentemente generato
        ''' </summary>
        ''' <param name="uid">Il cubeUid da aggiungere nel database</param>
        Public Function AddUID(ByRef uid As CubeUID(Of T)) As CubeUID(Of T)
            ' Same rules as RegisterObj: a duplicate id throws, and the counter is raised past the
            ' imported id. The argument is not modified despite ByRef.
            mMap.Add(uid.id, uid.refObj)
            If uid.id + 1 > mNextFreeUID Then
                mNextFreeUID = uid.id + 1
            End If
            Return uid
        End Function

        ''' <summary>
        ''' Rimuove la registrazione dell'oggetto individuato dalla chiave primaria
        ''' fornita
        ''' </summary>
        ''' <param name="uidValue">Il valore del id nel database</param>
        ''' <returns>True in caso di successo, false in caso di insuccesso (oggetto non
        ''' registrato)</returns>
        Public Function UnregisterByUIDValue(ByRef uidValue As Int64) As Boolean
            Return mMap.Remove(uidValue)
        End Function

        ''' <summary>
        ''' Ricerca l'istanza di oggetto registrata con i parametri di un CubeUID
        ''' </summary>
        ''' <param name="uid">La coppia di parametri (UID,ObjRef) identificativa dell'istanza 
        ''' ricercata</param>
        ''' <returns>L'istanza ricercata, o Nothing se non trovata</returns>
        Public Function ObjectByUID(ByRef uid As CubeUID(Of T)) As T
            Dim rslt As T = Nothing
            ' Only the id is looked up and refObj is ignored; a missing id yields Nothing.
            mMap.TryGetValue(uid.id, rslt)
            Return rslt
        End Function

        ''' <summary>
        ''' Ricerca un oggetto a partire dal valore del identificativo
        ''' </summary>
        ''' <param name="uid">Il valore dell'Id</param>
        ''' <returns>Il riferimento all'oggetto il cui Id corrisponde a quello
        ''' fornito, o Nothing</returns>
        Public Function ObjectByUIDValue(ByVal uid As Int64) As T
            Dim rslt As T = Nothing
            mMap.TryGetValue(uid, rslt)
            Return rslt
        End Function


        ''' <summary>
        ''' Ricerca l'uid associato a un oggetto in una mappa UID
        ''' </summary>
        ''' <param name="obj">L'oggetto di cui ricercare la registrazione</param>
        ''' <param name="uidValue">Parametro di ritorno. Valorizzato con l'uid nel caso di 
        ''' sucesso</param>
        ''' <returns>True in caso di successo, false in caso di insuccesso
        ''' (oggetto non registrato)</returns>
        Public Function UIDValueByObject(ByVal obj As T, ByRef uidValue As Int64) As Boolean
            ' Linear scan using the stored value's Equals, so an overridden Equals can match a
            ' distinct but equal object.
            For Each entry As KeyValuePair(Of Int64, T) In mMap
                If entry.Value.Equals(obj) = True Then
                    uidValue = entry.Key
                    Return True
                End If
            Next
            uidValue = uidInvalid
            Return False
        End Function

        ''' <summary>
        ''' Estrae il valore del prossimo uid libero, e aggiorna il contatore
        ''' </summary>
        Public Function ReserveNextID() As Int64
            ' Returns the counter, then advances it: with 5000 it returns 5000 and leaves 5001.
            ' The reserved id is not added to the map.
            mNextFreeUID += 1
            Return mNextFreeUID - 1
        End Function

#Region "IDisposable Support"
        ' Per rilevare chiamate ridondanti
        Private disposedValue As Boolean

        ' IDisposable
        Protected Overridable Sub Dispose(disposing As Boolean)
            If Not disposedValue Then
                If disposing Then
                    ' After disposal mMap is Nothing, so every other member fails and the instance
                    ' must not be reused.
                    mMap.Clear()
                    mMap = Nothing
                End If
            End If
            disposedValue = True
        End Sub

        ' Questo codice è aggiunto da Visual Basic per implementare in modo corretto il modello Disposable.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Non modificare questo codice. Inserire il codice di pulitura in Dispose(disposing As Boolean).
            Dispose(True)
        End Sub
#End Region

    End Class

End Module

Imports System.Xml
Imports System.IO
Imports System.Net


''' <summary>
''' Groups the update-check API: AppUpdater builds a query URL from its constructor values,
''' downloads an XML descriptor to a temp file, parses it into an UpdateDescriptor, and compares its
''' version id with the installed one.
''' </summary>
Module InternetAppUpdater

#Region "API PUBBLICA"
    ''' <summary>
    ''' Enum del risultato della chiamata a CheckForUpdate(...)
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum AppUpdaterResult
        ''' <summary>
        ''' Listed first, so it has the value 0 and is the default of an uninitialised
        ''' AppUpdaterResult; CheckForUpdate also starts from it.
        ''' </summary>
        aprInternalError
        aprNoInternet
        aprUpdateAvailable
        aprNoUpdateAvailable
    End Enum

    ''' <summary>
    ''' Classe principale che si occupa di verificare la disponibilità di aggiornamenti
    ''' previa connessione Internet.
    ''' </summary>
    ''' <remarks></remarks>
    Public Class AppUpdater

        ''' <summary>
        ''' Struttura che contiene le informazioni sulla release disponibile online.
        ''' </summary>
        ''' <remarks></remarks>
        Public Class UpdateDescriptor
            ''' <summary>
            ''' Reset sets -1 and IsValid demands a value above 0, so an id that parsing never
            ''' filled leaves the descriptor invalid.
            ''' </summary>
            Public versionId As Integer
            Public versionName As String
            Public url As String

            ''' <summary>
            ''' Starting from Reset means a fresh descriptor stays invalid until all three fields
            ''' are filled.
            ''' </summary>
            Public Sub New()
                Reset()
            End Sub

            Public Sub Reset()
                versionId = -1
                versionName = ""
                url = ""
            End Sub

            ''' <summary>
            ''' True only when the id is positive and both name and url are non-empty; for example,
            ''' id 0 with a name and a url still fails.
            ''' </summary>
            Public Function IsValid() As Boolean
                If versionId <= 0 Then Return False
                If versionName Is Nothing Or versionName.Length = 0 Then Return False
                If url Is Nothing Or url.Length = 0 Then Return False

                Return True
            End Function
        End Class

        ''' <summary>
        ''' Sent to the server only as the "a" query value and never used in the version comparison.
        ''' </summary>
        Private mCurrentVersionNumber As Integer
        ''' <summary>
        ''' The only value compared with the downloaded versionId: an update is reported only when
        ''' the remote id is strictly greater.
        ''' </summary>
        Private mCurrentVersionId As Integer

        Sub New(currentVersionNumber As Integer, currentVersionId As Integer)
            mCurrentVersionNumber = currentVersionNumber
            mCurrentVersionId = currentVersionId
        End Sub

        Private Function GetRemoteUpdateDescriptorUrl() As String
            ' Static locals keep their values across calls; as ULong values, they are appended to
            ' the query as decimal digits, not in hex.
            Static applicationCode As ULong = 777
            Static productCode As ULong = &H72CA47F7
            Static installationCode As ULong = &H29A42824

            Dim acUrl As String = ("a=" & mCurrentVersionNumber)
            Dim bcUrl As String = ("b=" & applicationCode)
            Dim ccUrl As String = ("c=" & productCode)
            Dim dcUrl As String = ("d=" & installationCode)
            Dim ecUrl As String = ("e=" & 0)

            Dim fcUrl As String

            ' f carries 3 for a 64-bit process and 4 otherwise, so the same installation can
            ' produce two different URLs.
            If System.Environment.Is64BitProcess Then
                fcUrl = ("f=" & 3)
            Else
                fcUrl = ("f=" & 4)
            End If

            Dim fullPath As String = "http:"
            fullPath &= "//"
            fullPath &= "updates"
            fullPath &= "."
            fullPath &= "vendor"
            fullPath &= ".example"
            fullPath &= "/"
            fullPath &= "go"
            fullPath &= "/?"

            ' With mCurrentVersionNumber 5 in a 32-bit process, the query becomes
            ' a=5&b=777&c=…&d=…&e=0&f=4, where c and d are the decimal forms of the constants
            ' above.
            fullPath &= acUrl & "&" & bcUrl & "&" & ccUrl & "&" & dcUrl & "&" & ecUrl & "&" & fcUrl

            Return fullPath
        End Function

        Private Function GetTempFileName(extension As String) As String
            ' Up to 50 random names are tried; CreateNew throws if the name already exists, and
            ' any failure moves on to the next name.
            For trials As Integer = 0 To 49
                Dim tempFileName As String = Path.GetRandomFileName
                tempFileName = Path.ChangeExtension(tempFileName, extension)
                tempFileName = Path.Combine(Path.GetTempPath, tempFileName)

                Try
                    ' The file is created empty and closed at once, so the name is reserved on
                    ' disk before the download writes into it.
                    Using stream As New FileStream(tempFileName, FileMode.CreateNew)
                        'Create OK
                        Return tempFileName
                    End Using

                Catch ex As Exception
                    'Fail
                End Try
            Next

            ' After 50 failed attempts, the caller gets an empty string instead of a path.
            Return ""
        End Function

        Private Function GetTempFileForUpdateDescriptor() As String
            Return GetTempFileName(".xml")
        End Function

        ''' <summary>
        ''' Returns True only if an update element was seen and the filled descriptor passes
        ''' IsValid; any read or conversion error gives False.
        ''' </summary>
        Private Function ParseVersionDescritor(xmlPath As String, ByRef descriptor As UpdateDescriptor) As Boolean
            ' Cleared first, so values from an earlier call never leak into this result.
            descriptor.Reset()

            Dim fOkTag As Boolean = False
            Try
                Dim lastTag As String = ""
                Using reader As XmlReader = XmlReader.Create(xmlPath)
                    Do While reader.Read()
                        Select Case reader.NodeType
                            Case XmlNodeType.Element
                                ' Names are lowercased, so Version and VERSION match too; lastTag
                                ' is not cleared at EndElement, so each text node is matched to
                                ' the most recently opened element.
                                lastTag = reader.Name.ToLower

                                If (lastTag = "update") Then fOkTag = True

                            Case XmlNodeType.Text
                                Select Case lastTag
                                    Case "update"
                                        fOkTag = True
                                    Case "version"
                                        ' CInt turns "12" into 12, but non-numeric text such as
                                        ' "abc" throws, and the Catch turns that into a False
                                        ' return.
                                        descriptor.versionId = CInt(reader.Value)
                                    Case "versionname"
                                        descriptor.versionName = reader.Value
                                    Case "url"
                                        descriptor.url = reader.Value
                                End Select

                            Case XmlNodeType.XmlDeclaration
                            Case XmlNodeType.ProcessingInstruction
                            Case XmlNodeType.Comment
                            Case XmlNodeType.EndElement
                            Case Else

                        End Select
                    Loop
                End Using

            Catch ex As Exception
                Return False
            End Try

            ' For example, a file with version 13, a versionname and a url but no update element
            ' still returns False.
            Return fOkTag And descriptor.IsValid()
        End Function

        ''' <summary>
        ''' Any exception from either request or from writing the file gives False; True means the
        ''' download call completed.
        ''' </summary>
        Public Function DownloadSmallFileNoProgress(url As String, localFilePath As String) As Boolean
            Try
                'Faccio il doppio salto a mano, perchè il WebClient mi trasformerebbe
                'la GET in una POST, e il server fornitore non le digerisce!
                Dim request = DirectCast(HttpWebRequest.Create(url), HttpWebRequest)
                ' With redirects off, a 3xx reply is returned as it is, so its Location header can
                ' be read.
                request.AllowAutoRedirect = False
                Dim response = DirectCast(request.GetResponse(), HttpWebResponse)
                Dim newLocation As String = response.Headers.Get("Location")
                ' Only the headers of this first response are used; its body is discarded before
                ' the second request.
                response.Close()
                Dim client As New System.Net.WebClient

                ' A missing header gives Nothing, and in VB Nothing = "" is True, so that case
                ' takes the Else branch just like an empty value.
                If Not newLocation = "" Then
                    client.DownloadFile(newLocation, localFilePath)
                Else
                    'Il redirect non era presente, apparentemente c'è già l'URI 
                    'giusto da scaricare
                    client.DownloadFile(url, localFilePath)
                End If

            Catch ex As Exception
                Return False
            End Try

            Return True
        End Function

        ''' <summary>
        ''' aprNoInternet comes from an unavailable network, a failed download, or an exception in
        ''' the inner block; a descriptor that downloads but cannot be used counts as
        ''' aprNoUpdateAvailable.
        ''' </summary>
        Public Function CheckForUpdate(ByRef descriptor As UpdateDescriptor) As AppUpdaterResult
            Dim rStatus As AppUpdaterResult = AppUpdaterResult.aprInternalError
            Try
                ' Checked before the URL and the temp file are built, so no temp file is created
                ' when the machine reports no network.
                If (Not My.Computer.Network.IsAvailable) Then Return AppUpdaterResult.aprNoInternet

                Dim remoteVersionUrl As String = GetRemoteUpdateDescriptorUrl()
                Dim localXmlFileName As String = GetTempFileForUpdateDescriptor()
                ' Because the parameter is ByRef, a descriptor created here is handed back, so the
                ' caller can read versionName and url after aprUpdateAvailable.
                If (descriptor Is Nothing) Then descriptor = New UpdateDescriptor()

                Try
                    If (Not DownloadSmallFileNoProgress(remoteVersionUrl, localXmlFileName)) Then
                        rStatus = AppUpdaterResult.aprNoInternet

                        'Lettura riuscita: ha senso processare
                        'il file scaricato per capire se 
                        'può esserci un aggiornamento
                        'disponibile.
                    ElseIf (Not ParseVersionDescritor(localXmlFileName, descriptor)) Then
                        ' Covers malformed XML, a missing update element and an incomplete
                        ' descriptor alike.
                        rStatus = AppUpdaterResult.aprNoUpdateAvailable
                    ElseIf (descriptor.versionId > Me.mCurrentVersionId) Then
                        ' For example, current id 12 and remote id 13 give aprUpdateAvailable,
                        ' while a remote id of 12 or 11 gives aprNoUpdateAvailable.
                        rStatus = AppUpdaterResult.aprUpdateAvailable
                    Else
                        rStatus = AppUpdaterResult.aprNoUpdateAvailable
                    End If

                    'Elimino il file temporaneo
                    Try
                        ' Runs after every branch of the If above, and a failed delete leaves
                        ' rStatus unchanged.
                        My.Computer.FileSystem.DeleteFile(localXmlFileName, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.DeletePermanently)

                    Catch ex As Exception
                        'Non ho aspettative positive su questa istruzione.
                        'P.S. Forse non ho neanche proposito di giocare con i file temporanei.
                    End Try

                Catch ex As Exception
                    ' Reached only when download or parsing throws outside their own handlers; the
                    ' delete above is skipped on this path.
                    Return AppUpdaterResult.aprNoInternet
                End Try

            Catch ex As Exception
                ' Reached by failures outside the inner block, such as building the URL or the
                ' temp name.
                rStatus = AppUpdaterResult.aprInternalError

                Try
                    ' The network is probed again so that a connection lost during the check is
                    ' reported as aprNoInternet; if the probe itself throws, aprInternalError
                    ' stands.
                    If (Not My.Computer.Network.IsAvailable) Then Return AppUpdaterResult.aprNoInternet

                Catch networkEx As Exception
                    'MM, forse mi trovo in una botte di ferro. Mah...
                End Try
            End Try

            Return rStatus
        End Function

        ''' <summary>
        ''' Returns the chosen full path, or an empty string if the user cancels; descriptor.url
        ''' must be an absolute URI, or the Uri constructor throws.
        ''' </summary>
        Public Function AskForDownloadPath(ByRef descriptor As UpdateDescriptor) As String
            Dim uri As Uri = New Uri(descriptor.url)
            ' The last path segment becomes the suggested name; for example, a URL path ending in
            ' /files/setup.exe gives setup.exe.
            Dim fileName As String = uri.Segments.Last()

            'Input "ATTACHMENT"
            Dim SaveFileDialog As New SaveFileDialog()
            ' Title and filter labels are looked up by numeric id through MsgLoader.GetMsg; the
            ' filter lists .exe first, and FilterIndex 1 selects it.
            SaveFileDialog.Title = MsgLoader.GetMsg(2448) '"Salvataggio Aggiornamento"
            SaveFileDialog.DefaultExt = "exe"
            SaveFileDialog.Filter = MsgLoader.GetMsg(2449) & " (*.exe)|*.exe|" & MsgLoader.GetMsg(2450) & " (*.*)|*.*" '"Esegubili" & " (*.exe)|*.exe|" & "Tutti i file" & " (*.*)|*.*"
            SaveFileDialog.FilterIndex = 1
            SaveFileDialog.OverwritePrompt = True
            SaveFileDialog.SupportMultiDottedExtensions = True
            SaveFileDialog.CheckPathExists = True
            SaveFileDialog.DereferenceLinks = True
            SaveFileDialog.FileName = fileName
            SaveFileDialog.InitialDirectory = ""

            If SaveFileDialog.ShowDialog() <> DialogResult.OK Then
                fileName = ""
            Else
                fileName = SaveFileDialog.FileName
            End If

            ' Disposed on both branches, since the chosen name has already been copied into
            ' fileName.
            SaveFileDialog.Dispose()

            Return fileName
        End Function

    End Class
#End Region

End Module

Imports Microsoft.VisualBasic
Imports System
Imports System.IO
Imports System.Windows.Forms
Imports AppShared
Imports InternetAppUpdater

Module ProgramUpdater


    Public appVersionMajor As Integer = 4


    'entry nel file obsato.ini usato per ricavare lo id dell'aggiornamento
    Public obsatoSrlIniSection As String = "UpdateIDs"

    'prefisso delle chiavi per la versione per sistemi operativi 64 bit o 32 bit
    Public Function obsatoSrlIniKeyPrefix() As String
        If Environment.Is64BitProcess Then
            Return "ObsatoLink_v"
        Else
            Return "ObsatoLink32_v"
        End If
    End Function

    'restituisce lo id associato alla versione corrente del software
    Public Function appUpdateStepId() As Integer
        Return ReadAppUpdateStepId()
    End Function

    Private Function ReadAppUpdateStepId() As Integer
        Dim updateFilePath As String
        Dim entryKey As String
        Dim entryValue As String
        Dim appUpdateId As Integer

        'ricava il percorso al file usato come riferimento per gli Update ID
        updateFilePath = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\ObsatoSrl\Obsato.ini"

        'Ricostruisce il percorso all'update giusto secondo bit e versione
        entryKey = obsatoSrlIniKeyPrefix() & CStr(appVersionMajor)

        'ricava lo ID
        entryValue = IniFileReadStrValue(updateFilePath, obsatoSrlIniSection, entryKey, "100")

        'come stringa, prova a convertirla in un intero
        Try
            appUpdateId = CInt(entryValue)
        Catch ex As Exception
            'in caso di errore torna al valore di default (disponibile con ID = 100)
            appUpdateId = 100
        End Try

        Return appUpdateId
    End Function

    Public Sub DownloadUpdateInstaller(ByRef updater As AppUpdater, ByRef descriptor As AppUpdater.UpdateDescriptor)
        Try
            'infine scarica l'aggiornamento in locale
            '(la funzione chiede il percorso nel quale salvare)
            Dim localFile As String = updater.AskForDownloadPath(descriptor)

            If localFile <> "" Then
                Dim downloadForm As New UpdateDownloadForm()
                downloadForm.StartDownload(descriptor.url, localFile)
                Dim dlgRes As DialogResult = downloadForm.ShowDialog()

                downloadForm.Dispose()
                downloadForm = Nothing

                If dlgRes = DialogResult.OK Then
                    MessageBox.Show(MsgLoader.GetMsg(1773), MsgLoader.GetMsg(1771), MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    If dlgRes = DialogResult.Abort Then
                        MessageBox.Show(MsgLoader.GetMsg(1770), MsgLoader.GetMsg(1771), MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Else
                        MessageBox.Show(MsgLoader.GetMsg(1772), MsgLoader.GetMsg(1771), MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(ex.ToString, MsgLoader.GetMsg(1581), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Public Sub CheckForUpdates(showOnlyifavailable As Boolean)
        Try
            Dim updater As New AppUpdater(appVersionMajor, appUpdateStepId())
            Dim descriptor As New AppUpdater.UpdateDescriptor
            Dim Res As AppUpdaterResult
            Dim dlgRes As DialogResult

            'prima controlla a seconda del parametro
            Res = updater.CheckForUpdate(descriptor)

            Select Case Res
                Case AppUpdaterResult.aprInternalError
                    'In caso di errore avvisa se non ha trovato niente
                    'non mostra messaggi preferisce evitare di disturbare l'operatore
                    If showOnlyifavailable = False Then
                        MessageBox.Show(MsgLoader.GetMsg(1580), MsgLoader.GetMsg(1581), MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If
                Case AppUpdaterResult.aprNoInternet
                    If showOnlyifavailable = False Then
                        MessageBox.Show(MsgLoader.GetMsg(1582), MsgLoader.GetMsg(1583), MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                Case AppUpdaterResult.aprNoUpdateAvailable
                    If showOnlyifavailable = False Then
                        MessageBox.Show(MsgLoader.GetMsg(1584), MsgLoader.GetMsg(1587), MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If

                Case AppUpdaterResult.aprUpdateAvailable
                    dlgRes = MessageBox.Show(MsgLoader.GetMsg(1585), MsgLoader.GetMsg(1586), MessageBoxButtons.YesNo, MessageBoxIcon.Question)

                    If dlgRes = DialogResult.Yes Then
                        DownloadUpdateInstaller(updater, descriptor)
                    End If

            End Select

        Catch ex As Exception
            MessageBox.Show(ex.ToString, MsgLoader.GetMsg(1581), MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Module

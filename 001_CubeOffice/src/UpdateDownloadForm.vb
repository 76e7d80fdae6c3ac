Imports Microsoft.VisualBasic
Imports System
Imports System.Net
Imports System.IO
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms

Public Class UpdateDownloadForm

    'handle to client object from which
    'we'll initiate our asynchronous download--allows us
    'to cancel the download
    Protected mClient As WebClient

    'flags to store download status
    Protected mAbortDownload As Boolean = False
    Protected mDownloadCancelled As Boolean = False
    Protected mErrorDetected As Boolean = False

    Public Sub New()
        'This call is required by the Windows Form 
        'Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        progressBar.Value = 0
        lblPercentDone.Text = "0%"
        'instantiate new WebClient instance
        mClient = New WebClient()

        AddHandler mClient.DownloadProgressChanged, New DownloadProgressChangedEventHandler(AddressOf DownloadProgressChanged)
        AddHandler mClient.DownloadFileCompleted, New System.ComponentModel.AsyncCompletedEventHandler(AddressOf DownloadCompleted)
    End Sub

    Public Sub StartDownload(ByVal url As String, ByVal localFile As String)
        Try
            'start the async download of the file
            mClient.DownloadFileAsync(New Uri(url), localFile)
        Catch
            mErrorDetected = True
        End Try
    End Sub

    Private Sub DownloadProgressChanged(ByVal sender As Object, ByVal e As DownloadProgressChangedEventArgs)
        'this event handler will be called intermittently (depending upon
        'internet connection speed and size of file being downloaded) with
        'status information about the download...we want to check to see if
        'the cancel button was pressed (or the form closed down) during the
        'course of the download.  If so, just call the Async object's
        'CancelAsync() method to halt the download
        Dim br As Double = CType(e.BytesReceived, Double)
        Dim btr As Double = CType(e.TotalBytesToReceive, Double)
        If btr > 0 Then
            'calculate percent complete
            Dim percentDone As Integer = CInt(Math.Truncate((br / btr) * 100.0))
            lblPercentDone.Text = percentDone & "%"
            progressBar.Value = percentDone 'update progress bar
        End If
        'check whether the cancel button was pressed or the form was closed down
        If (mAbortDownload = True And mDownloadCancelled = False) Then
            'cancel pressed/ form closed...check to see if
            'we've already called the Async object's CancelAsync() method
            mDownloadCancelled = True

            'call object to cancel out download in progress
            Try
                mClient.CancelAsync()
            Catch
                'could error out if you call cancel more than once
            End Try
        End If
    End Sub

    Private Sub DownloadCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
        'this event handler will be called when the download completes
        'set flags concerning the state the download completion process
        'and then close the form with the matching result
        mDownloadCancelled = (mAbortDownload Or e.Cancelled)
        mErrorDetected = (Not (e.Error Is Nothing))

        If (Cancelled = True) Then
            'download cancelled
            Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Else
            If (Not Completed = True) Then
                Me.DialogResult = System.Windows.Forms.DialogResult.Abort
            Else
                Me.DialogResult = System.Windows.Forms.DialogResult.OK
            End If
        End If
        Me.Close()

    End Sub

    Private Sub UpdateDownloadForm_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        'handle form closing...
        If (Not mClient Is Nothing) Then
            If (mClient.IsBusy) Then 'download in process
                'set flag to abort download
                mAbortDownload = True
                mClient.CancelAsync()
                e.Cancel = True 'don't let form close
            End If
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        'handle cancelation of download
        'set flag indicating we're aborting the download
        mAbortDownload = True
        If (Not mClient Is Nothing) Then mClient.CancelAsync()
    End Sub

    Public ReadOnly Property Cancelled() As Boolean
        'indicates if download was cancelled before it was completed
        Get
            Cancelled = mAbortDownload Or mDownloadCancelled
        End Get
    End Property

    Public ReadOnly Property Completed() As Boolean
        'indicates if download was completed
        Get
            Completed = Not (mAbortDownload = True Or mDownloadCancelled = True) _
              And Not mErrorDetected
        End Get
    End Property

    Private Sub UpdateDownloadForm_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load
        ApplicaMessaggi()
    End Sub

    Private Sub ApplicaMessaggi()
        btnCancel.Text = MsgLoader.GetMsg(811)
        Text = MsgLoader.GetMsg(2455)
    End Sub

End Class

Public Class DownloadFileForm
    Private MoveForm As Boolean = False
    Private MoveForm_MousePosition As Point
    Private WithEvents Worker As New System.ComponentModel.BackgroundWorker
    Private Structure DOWNLOAD_FILE_RESULT
        Dim ResultErrorFound As Boolean
        Dim ResultDownloadSucessfull As Boolean
        Dim ResultDownloadCancelled As Boolean
        Dim ResultErrorMessage As String
        Dim DownloadedFile As String
    End Structure
    Private mResult As DOWNLOAD_FILE_RESULT
    Private mCurrentDownloadType As ClassCheckNewUpdate.DOWNLOAD_TYPE

    ' ----- Initial form public settings ----- 
    Public Sub New(ByVal CurrentDownloadType As ClassCheckNewUpdate.DOWNLOAD_TYPE)
        InitializeComponent()
        Worker.WorkerReportsProgress = True
        Worker.WorkerSupportsCancellation = True

        'Initialise variables
        mResult.ResultDownloadCancelled = False
        mResult.ResultDownloadSucessfull = False
        mResult.ResultErrorFound = False
        mResult.DownloadedFile = ""
        mCurrentDownloadType = CurrentDownloadType

        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.BCancelProgress.Enabled = True
        Me.LabelProgress.Text = ""
    End Sub

    ' ----- Function returns true if last download is cancelled -----
    Public ReadOnly Property FileDownloadCancelled() As Boolean
        Get
            'Returns true if download is cancelled
            Return mResult.ResultDownloadCancelled
        End Get
    End Property

    ' ----- Function returns true if error when last download -----
    Public ReadOnly Property DownloadErrorFound() As Boolean
        Get
            'Returns true if error during download
            Return mResult.ResultErrorFound
        End Get
    End Property

    ' ----- Function returns error message if error when last download -----
    Public ReadOnly Property DownloadErrorMessage() As String
        Get
            'Returns error message if error during download
            Return mResult.ResultErrorMessage
        End Get
    End Property

    ' ----- Function returns the name of the downloaded file -----
    Public ReadOnly Property DownloadedFile() As String
        Get
            'Returns the name of the downloaded file
            Return mResult.DownloadedFile
        End Get
    End Property


    ' ----- The form is loaded -----
    Private Sub DownloadFile_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Set the icon to the icon of the main form
        Me.Icon = MainForm.Icon

        ' Get Title 
        Text = GetResourceString("LabelDownloading")

        ' Set form values
        If mCurrentDownloadType = ClassCheckNewUpdate.DOWNLOAD_TYPE.DownloadInstallationFileToDisk Then
            LabelDownloadInfo.Text = GetResourceString("Message0160")
        Else
            LabelDownloadInfo.Text = GetResourceString("Message0162")
        End If
        Me.BCancelProgress.Text = GetResourceString("LabelCancel")

        ' Create picture and borders on the form
        SetBannerHeaderAndCreateBorders(Me, HeaderPictureBox, LabelHeader)
    End Sub

    ' ----- The form is shown -----
    Private Sub DownloadFile_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown
        Static FirstTime As Boolean = True
        If FirstTime Then
            DownloadTimer.Interval = 50
            DownloadTimer.Start()
            FirstTime = False
        End If
    End Sub

    ' ------ The user clicked the cancel button -----
    Private Sub BCancelProgress_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BCancelProgress.Click
        'The user requested to cancel the download
        BCancelProgress.Enabled = False
        StopFileDownload()
    End Sub

#Region "Background Worker"
    ' ----- Start the actual file download -----
    Private Sub StartFileDownload()
        DownloadTimer.Enabled = False
        DownloadProgressBar.Value = 0

        If Not Worker.IsBusy Then
            Worker.RunWorkerAsync()
        End If
    End Sub

    ' ------ Stop the file download -----
    Private mBackgroundWorkerThread As System.Threading.Thread = Nothing
    Private DownloadProgressInfo As DOWNLOAD_FILE_PROGRESS
    Private Sub StopFileDownload()
        DownloadTimer.Enabled = False
        If Worker.IsBusy Then
            Worker.CancelAsync()
            If Not IsNothing(mBackgroundWorkerThread) And
                DownloadProgressInfo.PercentageCompleted = 0 Then
                'Connection to server is lost. Therefore cancel must be forced, since worker will not respond
                mBackgroundWorkerThread.Abort()

                mResult.ResultDownloadCancelled = True
                mResult.DownloadedFile = ""
                Me.Close()
            End If
        Else
            mResult.ResultDownloadCancelled = True
            mResult.DownloadedFile = ""
            Me.Close()
        End If
    End Sub

    ' ----- Is executed by the worker when the run worker async is started -----
    Private Sub Worker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles Worker.DoWork
        Try
            mBackgroundWorkerThread = System.Threading.Thread.CurrentThread
            mResult = DownloadFilesFromWeb(Worker, e, mCurrentDownloadType)
        Catch ex As System.Threading.ThreadAbortException
            e.Cancel = True
            mResult.ResultDownloadCancelled = True
        End Try
    End Sub

    ' ----- Is executed by the worker to report progress during the file download -----
    Private Sub Worker_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles Worker.ProgressChanged
        DownloadProgressInfo = e.UserState
        If DownloadProgressInfo.TotalBytesToDo < 0 Then
            'The file length is unknown or infinite. No real progress must be reported, since otherwise it would be wrong to state progress
            DownloadProgressBar.Style = ProgressBarStyle.Marquee
            LabelProgress.Text = (Math.Round(DownloadProgressInfo.TotalBytesDone / 1024, 0)).ToString + " KB"
        Else
            DownloadProgressBar.Style = ProgressBarStyle.Continuous
            DownloadProgressBar.Value = DownloadProgressInfo.PercentageCompleted
            If DownloadProgressInfo.TotalBytesToDo > 0 Then
                LabelProgress.Text = (Math.Round(DownloadProgressInfo.TotalBytesDone / 1024, 0)).ToString + "/" +
                                     (Math.Round(DownloadProgressInfo.TotalBytesToDo / 1024, 0)).ToString + " KB"
            End If
            DownloadProgressBar.Refresh()
        End If
        LabelProgress.Refresh()
    End Sub

    ' ----- Is executed by the worker when the worker has completed its task -----
    Private Sub Worker_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles Worker.RunWorkerCompleted
        If Not mResult.ResultDownloadCancelled And Not mResult.ResultErrorFound Then
            'Give the screen the appearance of a completed download
            DownloadProgressBar.Value = 100
            If DownloadProgressInfo.TotalBytesToDo > 0 Then
                LabelProgress.Text = (Math.Round(DownloadProgressInfo.TotalBytesDone / 1024, 0)).ToString + "/" +
                                     (Math.Round(DownloadProgressInfo.TotalBytesToDo / 1024, 0)).ToString + " KB"
            Else
                LabelProgress.Text = (Math.Round(DownloadProgressInfo.TotalBytesDone / 1024, 0)).ToString + " KB"
            End If
            LabelProgress.Refresh()

            'Wait for 400 milliseconds while showing the completed download
            System.Threading.Thread.Sleep(400)
        End If

        'Close the form
        Me.Close()
    End Sub

    ' ----- The start download timer has lapsed -----
    Private WithEvents DownloadTimer As New Timer
    Private Sub DownloadTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DownloadTimer.Tick
        StartFileDownload()
    End Sub

#End Region

#Region "Move Form"
    ' ----- The user clicks and holds the mouse over the picture on the form -----
    Private Sub MoveForm_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles HeaderPictureBox.MouseDown, LabelHeader.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Left Then
            MoveForm = True
            MoveForm_MousePosition = e.Location
        End If
    End Sub

    ' ----- As the mouse is moving and prior form positing was set => move the form -----
    Public Sub MoveForm_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles HeaderPictureBox.MouseMove, LabelHeader.MouseMove
        If MoveForm Then Me.Location = Me.Location + (e.Location - MoveForm_MousePosition)
    End Sub

    ' ----- The user releases the mouse after holding it down above the picture on the form-----
    Private Sub MoveForm_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles HeaderPictureBox.MouseUp, LabelHeader.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left Then
            MoveForm = False
        End If
    End Sub
#End Region


    ' ------ Download the installation file of SyncFolders -----
    Private Function DownloadFilesFromWeb(ByVal worker As System.ComponentModel.BackgroundWorker, ByVal e As System.ComponentModel.DoWorkEventArgs, ByVal TypeOfDownload As ClassCheckNewUpdate.DOWNLOAD_TYPE) As DOWNLOAD_FILE_RESULT
        Dim ResultDownloadSuseccesfull As Boolean = False
        Dim SystemTempFolder As String
        Dim DiskFileName As String
        Dim ResultMessage As String
        Dim Result As DOWNLOAD_FILE_RESULT
        Dim ListOfDownloadLinks As List(Of ClassCheckNewUpdate.ONE_DOWNLOAD_LINK)
        Dim UrlToDownload As String
        Dim DownloadLink As ClassCheckNewUpdate.ONE_DOWNLOAD_LINK

        Dim mySyncFoldersUpdate As New ClassCheckNewUpdate

        'Initialise strcuture variable
        Result.ResultDownloadCancelled = False
        Result.ResultDownloadSucessfull = False
        Result.ResultErrorFound = False
        Result.ResultErrorMessage = ""
        Result.DownloadedFile = ""

        Try
            'Check that connected to internet
            If Not ConnectedToInternet() Then
                Result.ResultErrorMessage = GetResourceString("Message0063")
                Result.ResultErrorFound = True
                Result.DownloadedFile = ""
                Return Result
            End If

            ListOfDownloadLinks = mySyncFoldersUpdate.AllDownloadLinks
            SystemTempFolder = FolderWithSlash(System.IO.Path.GetTempPath()) + "SyncFolders"

            'Check that at least one download link is found
            If ListOfDownloadLinks.Count < 1 Then
                Result.ResultErrorFound = True
                Result.ResultErrorMessage = GetResourceString("Message0063")
                Return Result
            End If

            'Check that the temp folder for SyncFolders exists or create it if not
            If Not FolderExists(SystemTempFolder) Then
                If Not CreateFolder(SystemTempFolder, ResultMessage) Then
                    Result.ResultErrorFound = True
                    Result.ResultErrorMessage = GetResourceString("Message0161", SystemTempFolder, MessageWithoutDot(ResultMessage))
                    Return Result
                End If
            Else
                DeleteNamedFile(FolderWithSlash(SystemTempFolder) + "setup.exe", True)
                DeleteNamedFile(FolderWithSlash(SystemTempFolder) + "SyncFoldersLatestVersion.zip", True)
                DeleteNamedFile(FolderWithSlash(SystemTempFolder) + "SyncFoldersLatestVersionPortable.zip", True)
            End If

            'Define the name of the fil which shall be saved on disk
            If TypeOfDownload = ClassCheckNewUpdate.DOWNLOAD_TYPE.DownloadInstallationFileToDisk Then
                DiskFileName = FolderWithSlash(SystemTempFolder) + "setup.exe"
            ElseIf TypeOfDownload = ClassCheckNewUpdate.DOWNLOAD_TYPE.DownloadLatestVersionToDisk Then
                DiskFileName = FolderWithSlash(SystemTempFolder) + "SyncFoldersLatestVersion.zip"
            ElseIf TypeOfDownload = ClassCheckNewUpdate.DOWNLOAD_TYPE.DownloadLatestPortableVersionToDisk Then
                DiskFileName = FolderWithSlash(SystemTempFolder) + "SyncFoldersLatestVersionPortable.zip"
            End If

            'Check that the file to overwrite/create do not exist from before 
            If FileExists(DiskFileName) Then
                If Not DeleteNamedFile(DiskFileName) Then
                    Result.ResultErrorFound = True
                    Result.ResultErrorMessage = GetResourceString("Message0163", DiskFileName)
                    Return Result
                End If
            End If

            'Attempt to download the file. Try the download links one after the other
            For n As Integer = 0 To ListOfDownloadLinks.Count - 1
                DownloadLink = ListOfDownloadLinks(n)

                If TypeOfDownload = ClassCheckNewUpdate.DOWNLOAD_TYPE.DownloadInstallationFileToDisk Then
                    UrlToDownload = DownloadLink.UrlLatestVersionSyncFoldersSetupFile
                ElseIf TypeOfDownload = ClassCheckNewUpdate.DOWNLOAD_TYPE.DownloadLatestVersionToDisk Then
                    UrlToDownload = DownloadLink.UrlLatestVersionSyncFoldersSetupFileZipped
                ElseIf TypeOfDownload = ClassCheckNewUpdate.DOWNLOAD_TYPE.DownloadLatestPortableVersionToDisk Then
                    UrlToDownload = DownloadLink.UrlLatestVersionSyncFoldersPortable
                End If

                If UrlToDownload <> "" AndAlso
                    DownloadFileFromWeb(UrlToDownload, DiskFileName, ResultMessage, worker) Then
                    ResultDownloadSuseccesfull = True
                End If

                If ResultDownloadSuseccesfull Or worker.CancellationPending Then Exit For

                'Test if still connected to internet
                If Not ConnectedToInternet() Then
                    Result.ResultErrorMessage = GetResourceString("Message0063")
                    Result.ResultErrorFound = True
                    Result.DownloadedFile = ""
                    Return Result
                End If
            Next

            If Not ResultDownloadSuseccesfull Then
                'The file could not be downloaded
                Result.ResultErrorFound = True
                If worker.CancellationPending Then
                    Result.ResultDownloadCancelled = True
                Else
                    Result.ResultErrorMessage = GetResourceString("Message0054",
                                                        MessageWithoutDot(ResultMessage))
                End If
                Result.DownloadedFile = ""
                Return Result
            Else
                'the installer was succesfully downloaded
                Result.DownloadedFile = DiskFileName
            End If

        Catch ex2 As System.Threading.ThreadAbortException
            Result.ResultDownloadCancelled = True
            Result.DownloadedFile = ""
            Return Result
        Catch ex As Exception
            'An unexpected error has occured
            Result.ResultErrorFound = True
            Result.ResultErrorMessage = GetResourceString("Message0166", MessageWithoutDot(ex.Message))
            Return Result
        End Try

        Result.ResultDownloadSucessfull = True
        Return Result

    End Function
End Class

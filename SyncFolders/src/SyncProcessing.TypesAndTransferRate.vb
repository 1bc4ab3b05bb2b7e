' Defines the shared record and enum types used during synchronization, and keeps the data behind
' the live transfer-speed figure. CopyProgress is the per-chunk copy callback. It logs bytes moved
' since its previous call through LogNewFileTransfer and updates the percentage and status text.
' When slow-down is enabled it sleeps to cap throughput, and its return value can cancel the copy.
' GetSyncTransferRateFromLog reads the same TransferLogList to turn the last few seconds of
' entries into MB per second. A Start entry must be logged before any Busy or Finish entry,
' because later entries measure time from the previous one.
Imports System.IO
Imports System.Threading

Partial Module SyncProcessing

    ''' <summary>
    ''' One entry in the transfer log. ElapsedTime is the time since the previous entry, and
    ''' BytesSynchronized is the bytes moved in that interval, so summing recent entries gives a
    ''' rate.
    ''' </summary>
    Private Structure TRANSFER_LOG
        Public TimeStamp As Date
        Public ElapsedTime As TimeSpan
        Public BytesSynchronized As Long
        Public Status As TRANSFER_STATUS
    End Structure

    Private Enum TRANSFER_STATUS
        [Start]
        Busy
        Finish
    End Enum

    ''' <summary>
    ''' Pairs a relative path with the action that replaces its current sync action.
    ''' </summary>
    Public Structure CHANGED_ACTION_DATA
        Public RelativeFileOrFolder As String
        Public NewAction As SynchronizationResult.SYNC_RESULT_ACTION
    End Structure

    ''' <summary>
    ''' Everything needed to show and act on one result row: source and target facts, icon indexes
    ''' for list and tree views, and keys linking the row to a matching file.
    ''' </summary>
    Public Structure LISTVIEW_ITEM_INFORMATION
        Public ShortName As String
        Public IsFolderAction As Boolean 'Is this a folder action icon? If False, its a file action icon.
        Public StartSourceFolder As String
        Public RelativeNameWithoutShortName As String 'Folder1\File.txt
        Public SyncAction As SynchronizationResult.SYNC_RESULT_ACTION
        Public StartTargetFolder As String
        Public ResultMessage As String 'Result message for a file or folder.
        Public UseSourceOrTargetForIcon As SynchronizationResult.SOURCE_OR_TARGET_FOLDER
        Public RuleNumber As String
        Public ForeColor As Color
        Public SourceFileLength As Long
        Public SourceFileDate As Date
        Public TargetFileLength As Long
        Public TargetFileDate As Date
        Public FileOrFolderExistsInSource As Boolean
        Public FileOrFolderExistsInTarget As Boolean
        Public SourceIsSymBolicLinkOrJunction As Boolean
        Public TargetIsSymBolicLinkOrJunction As Boolean
        Public FileOrFolderIconIndexForListView As Integer
        Public FolderIconIndexForTreeView As Integer
        Public FolderSelectedIconIndexForTreeView As Integer
        Public PrimaryKeyOfMatchingFile As String
        Public PrimaryKey As String
        Public IsError As Boolean
    End Structure

    Public Enum COPY_MOVE_FILE_ERROR
        NoError
        GeneralError
        DiskIsFull
        AccessDenied
        FileIsLocked
        NetworkNoLongerAvailable
        DestinationFolderNoLongerAvailable
    End Enum

    Public Enum USER_FILE_ACTION
        DoNotSynchronize
        SynchronizeLatestFile
        SyncFileFromSourceToTarget
        SyncFileFromTargetToSource
        DeleteSourceFile
        DeleteTargetFile
    End Enum

    Public Enum FOLDER_ACTION
        [NoAction]
        CreateSourceFolder
        CreateTargetFolder
        DeleteSourceFolder
        DeleteTargetFolder
        ActionAlreadyDone
    End Enum

    Private Enum FILE_TIME_DIFFERENCE
        NoDifference
        SourceFileNewer
        TargetFileNewer
    End Enum

    Public Enum FILE_ACTION
        NoActionRequired
        NoActionBecauseOfUserChoice
        NoActionBecauseFileDoesNotExistInBothFolders
        NoActionBecauseOfError
        SyncFileFromSourceToTarget
        SyncFileFromSourceToTargetWithMove
        SyncFileFromTargetToSource
        SyncFileFromTargetToSourceWithMove
        DeleteSourceFile
        DeleteSourceFileWithMove
        DeleteTargetFile
        DeleteTargetFileWithMove
        ActionAlreadyDone
        ConflictFound
    End Enum

    ''' <summary>
    ''' Progress snapshot handed to the UI. Counters and byte totals accumulate over a run, while
    ''' the Statistics* fields describe the current item.
    ''' </summary>
    Public Structure PROGRESS_INFORMATION
        Public ReportStatisticsOnly As Boolean
        Public StatisticsBytesSynchronized As Long
        Public StatisticsStatusBarText As String
        Public StatisticsProgressPercentageCurrentFile As Double
        Public StatisticsProcessingResultMessageCurrentItem As String
        Public StatisticsKeyOfItemCurrentlyBeingProcessed As String
        Public StatisticsLastReportedItem As LISTVIEW_ITEM_INFORMATION
        Public ListViewItems As List(Of LISTVIEW_ITEM_INFORMATION)
        Public NumberOfFilesSynchronized As Long
        Public NumberOfFilesDeleted As Long
        Public NumberOfFoundConflicts As Long
        Public BytesDeleted As Long
        Public TotalNumberSubFolders As Long
        Public NumberOfFoldersDeleted As Long
        Public MBTransferSpeedPerSecond As Double
    End Structure

    ''' <summary>
    ''' Ordered oldest to newest. Both cleanup in LogNewFileTransfer and the backward scan in
    ''' GetSyncTransferRateFromLog rely on that order.
    ''' </summary>
    Private TransferLogList As List(Of TRANSFER_LOG)
    ''' <summary>
    ''' Accumulates only the time CopyProgress spends sleeping. It is started and stopped around
    ''' each wait but never reset here, so it is compared with the total copy time.
    ''' </summary>
    Private WaitingProgressStopWatch As Stopwatch

    ''' <summary>
    ''' Parameter layout of the Win32 copy progress callback; CopyProgress has the same shape.
    ''' </summary>
    Private Delegate Function CopyProgressRoutine(ByVal totalFileSize As Long,
                                                  ByVal totalBytesTransferred As Long,
                                                  ByVal streamSize As Long,
                                                  ByVal streamBytesTransferred As Long,
                                                  ByVal dwStreamNumber As Integer,
                                                  ByVal dwCallbackReason As Integer,
                                                  ByVal hSourceFile As Integer,
                                                  ByVal hDestinationFile As Integer,
                                                  ByVal lpData As Integer) As Integer

    ''' <summary>
    ''' Maps a Win32 error code from a copy or move to a coarse category. Any code not listed falls
    ''' through to a check of whether the destination folder still exists.
    ''' </summary>
    Private Function GetErrorTypeForCopyOrMoveFile(ByVal Win32ErrorCode As Integer,
                                           ByVal DestinationFolder As String) _
                                         As COPY_MOVE_FILE_ERROR

        LogSpecial("GetErrorTypeForCopyOrMoveFile(...) for Win32ErrorCode " & Win32ErrorCode &
                   " and DestinationFolder " & DestinationFolder & ".")
        ' Default result, kept when the code is unknown and the destination folder still exists.
        GetErrorTypeForCopyOrMoveFile = COPY_MOVE_FILE_ERROR.GeneralError
        If Win32ErrorCode = 39 Or Win32ErrorCode = 112 Then
            '0x27 aka DiskFull or 0x70 aka DiskFull.
            LogSpecial("GetErrorTypeForCopyOrMoveFile result is DiskIsFull.")
            Return COPY_MOVE_FILE_ERROR.DiskIsFull
        ElseIf Win32ErrorCode = 5 Then
            '0x5 aka ACCESS_DENIED
            LogSpecial("GetErrorTypeForCopyOrMoveFile result is AccessDenied.")
            Return COPY_MOVE_FILE_ERROR.AccessDenied
        ElseIf Win32ErrorCode = 64 Or Win32ErrorCode = 53 Then
            '64 aka ERROR_NETNAME_DELETED, 53 aka ERROR_BAD_NETPATH.
            LogSpecial("GetErrorTypeForCopyOrMoveFile result is NetworkNoLongerAvailable.")
            Return COPY_MOVE_FILE_ERROR.NetworkNoLongerAvailable
        ElseIf Win32ErrorCode = 32 Or Win32ErrorCode = 33 Then
            '0x20 aka The process cannot access the file because it is being used by another process.
            LogSpecial("GetErrorTypeForCopyOrMoveFile result is FileIsLocked.")
            Return COPY_MOVE_FILE_ERROR.FileIsLocked
        ElseIf Not FolderExists(DestinationFolder, False, Nothing) Then
            LogSpecial("GetErrorTypeForCopyOrMoveFile result is DestinationFolderNoLongerAvailable.")
            Return COPY_MOVE_FILE_ERROR.DestinationFolderNoLongerAvailable
        Else
            LogSpecial("DestinationFolder is still available.")
        End If
    End Function

    ''' <summary>
    ''' Sends a fixed HTML report over SMTP with SSL and the configured credentials. It returns True
    ''' when no exception occurs; otherwise ErrorMessage holds the exception text and the result is
    ''' False.
    ''' </summary>
    Private Function ReportStatisticsByMail(ByRef ErrorMessage As String) As Boolean
        ErrorMessage = ""
        Try
            Dim Provider As String = "smtp.gmail.com"
            Dim MailFrom As String = "noreply@mail.example"
            Dim MailFromPassword As String = "...to be filled..."
            Dim Port As Long = 587
            Dim EnableSsl As Boolean = True
            ' Using disposes both the client and the message even when Send throws.
            Using oSmtp As New System.Net.Mail.SmtpClient, oMail As New System.Net.Mail.MailMessage
                oSmtp.Host = Provider
                oSmtp.Port = Port
                oSmtp.EnableSsl = EnableSsl
                oSmtp.Credentials = New System.Net.NetworkCredential(MailFrom, MailFromPassword)
                oMail.From = New System.Net.Mail.MailAddress(MailFrom, "SyncFolders Reporting")
                oMail.To.Add(New System.Net.Mail.MailAddress("recipient@mail.example"))
                oMail.Subject = "SyncFolders Result - Backup of My Data"
                oMail.Body = "<h1>SyncFolders Result - Backup of My Data</h1>"
                oMail.IsBodyHtml = True
                oSmtp.Send(oMail)
            End Using
        Catch ex As Exception
            ErrorMessage = ex.Message
        End Try
        Return ErrorMessage = ""
    End Function

    ''' <summary>
    ''' Called repeatedly while one file is copied. It reports percentage and status text, logs
    ''' transferred bytes for the speed figure, optionally throttles, and returns 1 to cancel when a
    ''' stop was requested.
    ''' </summary>
    Private Function CopyProgress(ByVal totalFileSize As Long,
                              ByVal totalBytesTransferred As Long,
                              ByVal streamSize As Long,
                              ByVal streamBytesTransferred As Long,
                              ByVal dwStreamNumber As Integer,
                              ByVal dwCallbackReason As Integer,
                              ByVal hSourceFile As Integer,
                              ByVal hDestinationFile As Integer,
                              ByVal lpData As Integer) As Integer
        ' Static keeps the byte count from the previous call across calls, so each log entry holds
        ' only the bytes moved since then.
        Static SaveTotalBytesTransferred As Long = 0

        'Step 1: Report progress.
        If dwCallbackReason = 1 Then
            'Reset SaveTotalBytesTransferred value if we begin with a new file.
            SaveTotalBytesTransferred = 0
        End If
        ' Logs the delta. For example, 3 MB reported last time and 5 MB now logs 2 MB.
        If SynchronizingFileInCopyRoutine And CopyingProgressStopWatch.IsRunning Then
            LogNewFileTransfer(totalBytesTransferred - SaveTotalBytesTransferred,
                               TRANSFER_STATUS.Busy)
            SaveTotalBytesTransferred = totalBytesTransferred
        End If
        ' Example: 50 MB of a 200 MB file gives 25. An empty file counts as complete at once,
        ' avoiding division by zero.
        If totalFileSize > 0 Then
            CopyOrMoveFileProgressPercentage = 100 * totalBytesTransferred / totalFileSize
        Else
            CopyOrMoveFileProgressPercentage = 100
        End If
        ReportProgressAllInformation(False)
        Dim ProgressText As String
        If CopyOrMoveFileProgressPercentage > 0 And CopyOrMoveFileProgressPercentage < 100 Then
            If SynchronizingFileInCopyRoutine Then
                ' The running total is the bytes saved before this file started plus this file's
                ' progress, so it grows smoothly during long copies.
                TotalNumberBytesSynchronized = SaveTotalNumberBytesSynchronized + totalBytesTransferred
                ProgressText = GetResourceString("LabelSynchronizingFile", Nothing, Nothing, Nothing) & " (" & Int(CopyOrMoveFileProgressPercentage).ToString & "%)"
            Else
                ProgressText = GetResourceString("LabelMovingFile", Nothing, Nothing, Nothing) & " (" & Int(CopyOrMoveFileProgressPercentage).ToString & "%)"
            End If
        Else
            ' At 0% and 100% the row message is cleared instead of showing a percentage.
            ProgressText = "" 'No text.
        End If
        SetMessageAndColorOfLastEntry(ProgressText, "")

        'Step 2: Report currently processing file to Status Bar.
        If CopyOrMoveFileProgressPercentage > 0 And CopyOrMoveFileProgressPercentage < 100 Then
            FillProgressStringForStatusBar(GetResourceString("Message0115", CurrentRule.RuleNumber,
                                       ShortenFolderForMessaging(GetPathFromFileOrFolderName(FileCurrentlyMovingOrCopying)), Nothing) &
                                       "  (" & FileOrFolderWithoutPath(FileCurrentlyMovingOrCopying) & " " &
                                       Int(CopyOrMoveFileProgressPercentage).ToString & "%)", "", -1)
        Else
            FillProgressStringForStatusBar(GetResourceString("Message0115", CurrentRule.RuleNumber,
                                                      ShortenFolderForMessaging(GetPathFromFileOrFolderName(FileCurrentlyMovingOrCopying)), Nothing) &
                               "  (" & FileOrFolderWithoutPath(FileCurrentlyMovingOrCopying) & ")", "", -1)
        End If

        'Step 3: If SlowDown = True, then sleep to match SlowDownPercentage.
        If SlowDownCopyProgress Then
            Dim SleepTimeMilliSeconds As Double = 0
            ' Time spent actually copying is the total copy time minus the time already spent
            ' sleeping.
            Dim DeltaTime As Double = CopyingProgressStopWatch.Elapsed.TotalMilliseconds -
                              WaitingProgressStopWatch.Elapsed.TotalMilliseconds
            If DeltaTime > 0 Then
                ' Sleep so that copying takes only (100 - limit) percent of the time. With a limit
                ' of 75 and 100 ms of copying, 100*100/25 - 100 = 300 ms of waiting is needed in
                ' total.
                SleepTimeMilliSeconds = 100 * DeltaTime / (100 - pCurrentOptions.FileCopySpeedLimitation) - DeltaTime
                ' The target is total waiting time, so only the part not yet waited counts. Gaps
                ' of 1 ms or less are skipped.
                If SleepTimeMilliSeconds - WaitingProgressStopWatch.Elapsed.TotalMilliseconds > 1 Then
                    WaitingProgressStopWatch.Start()
                    ' Sleeping in 1 ms steps lets a stop request end the wait almost at once.
                    While WaitingProgressStopWatch.Elapsed.TotalMilliseconds < SleepTimeMilliSeconds
                        Thread.Sleep(1)
                        If StopCurrentProcess() Then
                            Exit While
                        End If
                    End While
                    WaitingProgressStopWatch.Stop()
                End If
            End If
        End If

        'Return 1 to cancel, 0 to continue.
        If StopCurrentProcess() Then
            Return 1
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Probes write access by copying a freshly created temp file into the folder under a unique
    ''' name. A successful copy means writable, and the probe copy is then removed.
    ''' </summary>
    Private Function HasWriteAccessToFolder(ByVal folderPath As String, ByVal ruleNumber As String) As Boolean
        ' A missing folder counts as not writable, and no probe is attempted.
        If Not FolderExists(folderPath, False, Nothing) Then Return False
        Dim TempFileName As String = GetTempFileNameEx(True)
        ' The GUID makes a clash with an existing file practically impossible, so no user file is
        ' overwritten.
        Dim DestinationFile As String = FolderWithSlash(folderPath) & "SF-" & Guid.NewGuid().ToString() & ".tmp"
        Dim HasWriteAccess As Boolean = False

        If CopyNamedFile(TempFileName, DestinationFile) Then
            HasWriteAccess = True 'Has write access.
            Dim ErrorMessage As String
            ' Failing to remove the probe does not change the result. It is reported as an error
            ' only while a sync run is in progress.
            If Not DeleteNamedFileWithRetry(DestinationFile, 30, ErrorMessage, False) Then
                If pCurrentlyProcessing Then
                    AddErrorMessage(ruleNumber, GetResourceString("Message0027", DestinationFile, ErrorMessage, Nothing))
                End If
            End If
        End If

        ' The local temp file is deleted whether or not the copy succeeded.
        DeleteNamedFile(TempFileName)

        Return HasWriteAccess
    End Function

    ''' <summary>
    ''' Appends one entry to the transfer log. A Start entry also trims old history, and other
    ''' entries record the time since the previous entry and the bytes moved in that time.
    ''' </summary>
    Private Sub LogNewFileTransfer(ByVal BytesSynchronized As Long,
                                   ByVal Status As TRANSFER_STATUS)
        Dim NewTransferInformation As TRANSFER_LOG
        ' Cutoff for trimming: entries older than 5 seconds.
        Dim DateValue As Date = DateAdd(DateInterval.Second, -5, Date.Now)  'DateValue used to determine if old entries in the transfer log can be deleted.
        Dim LastIndexToDelete As Long = -1
        Dim FinishStatusFound As Boolean = False
        Dim TimeStampTransferStart As Date

        NewTransferInformation.TimeStamp = Date.Now
        NewTransferInformation.Status = Status
        ' Trimming happens only at the start of a transfer, so entries for the file in progress
        ' are never removed.
        If Status = TRANSFER_STATUS.Start Then
            'Delete old items from the list.
            For ListIndex As Integer = TransferLogList.Count - 1 To 0 Step -1
                'Assume that the list is in the right order.
                If Not FinishStatusFound AndAlso TransferLogList(ListIndex).Status = TRANSFER_STATUS.Finish Then
                    FinishStatusFound = True
                End If
                ' The first entry at or before that Finish and older than 5 seconds marks the cut.
                ' It and everything before it are removed.
                If FinishStatusFound AndAlso TransferLogList(ListIndex).TimeStamp < DateValue Then
                    LastIndexToDelete = ListIndex
                    Exit For
                End If
            Next
            If LastIndexToDelete > -1 Then
                'Cleanup.
                TransferLogList.RemoveRange(0, LastIndexToDelete + 1)
            End If
            NewTransferInformation.ElapsedTime = New TimeSpan(0)
            NewTransferInformation.BytesSynchronized = 0
        Else
            'Time elapsed since the previous entry.
            TimeStampTransferStart = TransferLogList(TransferLogList.Count - 1).TimeStamp
            NewTransferInformation.ElapsedTime = New TimeSpan(NewTransferInformation.TimeStamp.Ticks -
                                                              TimeStampTransferStart.Ticks)
            NewTransferInformation.BytesSynchronized = BytesSynchronized
        End If

        TransferLogList.Add(NewTransferInformation)
    End Sub

    ''' <summary>
    ''' Returns MB per second over roughly the last 3 seconds of log entries, or 0 when not
    ''' processing, when stopping, or when no time was logged. The flag makes it sum the whole log
    ''' regardless of age.
    ''' </summary>
    Private Function GetSyncTransferRateFromLog(Optional ByVal IgnoreTimeForTestPurposes As Boolean = False) As Double
        Dim TotalTimeInLog As Long = 0
        Dim TotalBytesSynchronized As Long = 0

        If Not pCurrentlyProcessing Or StopCurrentProcess() Then
            Return 0
        End If
        Dim DateValue As Date = DateAdd(DateInterval.Second, -3, Date.Now)
        ' Scans newest to oldest and stops at the first entry older than 3 seconds, relying on the
        ' list being in time order.
        For i As Integer = TransferLogList.Count - 1 To 0 Step -1
            If Not IgnoreTimeForTestPurposes AndAlso TransferLogList(i).TimeStamp < DateValue Then
                Exit For
            End If
            TotalTimeInLog += TransferLogList(i).ElapsedTime.TotalMilliseconds
            TotalBytesSynchronized += TransferLogList(i).BytesSynchronized
        Next
        Dim TotalTimeInSeconds As Double = TotalTimeInLog / 1000
        Dim TotalSynchronizedInMB As Double = TotalBytesSynchronized / 1024 / 1024
        If TotalTimeInSeconds > 0 Then
            ' Example: 30 MB logged over 1500 ms gives 30 / 1.5 = 20 MB/s.
            Return TotalSynchronizedInMB / TotalTimeInSeconds
        Else
            Return 0 'Divide by zero.
        End If
    End Function

End Module

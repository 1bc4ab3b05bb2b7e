Imports System.ComponentModel

Partial Module SyncProcessing

    ''' <summary>
    ''' Least time in milliseconds between two progress reports that are not forced.
    ''' </summary>
    Private Const ProgressReportInterval As Integer = 200

    Private ProgressReportStopWatch As Stopwatch

    ''' <summary>
    ''' The lists of errors and conflicts exist before the first run, as the windows read them.
    ''' </summary>
    Sub New()
        pFoundErrors = New Collection
        FoundConflicts = New Collection
    End Sub

    ''' <summary>
    ''' Runs the rules of RulesCollection (the checked items of the rules list) one after the other
    ''' on the worker's thread: scans them when SimulateOnly, else synchronizes them. The changed
    ''' actions are the user's choices in the details window, keyed by rule number and relative name.
    ''' Returns the totals of the run; e.Cancel tells whether the user stopped it.
    ''' </summary>
    Public Function StartSyncProcess(ByVal Worker As BackgroundWorker, ByVal e As DoWorkEventArgs, ByVal RulesCollection As Collection,
                                     ByVal FileNameRules As String, ByVal SimulateOnly As Boolean,
                                     ByVal ChangedFolderActions As List(Of CHANGED_ACTION_DATA),
                                     ByVal ChangedFileActions As List(Of CHANGED_ACTION_DATA)) As PROGRESS_INFORMATION

        CurrentWorker = Worker
        CurrentSimulateOnly = SimulateOnly
        CurrentChangedFolderActions = ChangedFolderActions
        CurrentChangedFileActions = ChangedFileActions
        ProcessingStartTime = Date.Now
        CurrentProgressStatistics.ListViewItems = New List(Of LISTVIEW_ITEM_INFORMATION)
        ProcessingResultMessageCurrentItem = ""
        StatusBarText = ""
        CopyOrMoveFileProgressPercentage = 0
        TransferLogList = New List(Of TRANSFER_LOG)
        CopyingProgressStopWatch = New Stopwatch
        WaitingProgressStopWatch = New Stopwatch
        ProgressReportStopWatch = Stopwatch.StartNew
        ' Initialization reports a log file that cannot be made before any rule has started.
        CurrentRule.RuleNumber = ""

        If Initialization() Then
            For Each RuleItem As ListViewItem In RulesCollection
                If StopCurrentProcess() Then Exit For
                SyncOneRule(RuleItem)
            Next
            DoEndProcessActions(FileNameRules, RulesCollection)
        End If

        e.Cancel = StopCurrentProcess()
        ReportProgressAllInformation(True)
        StartSyncProcess = GetProgressStatistics()

    End Function

    ''' <summary>
    ''' Scans or synchronizes one rule. A rule whose source or target folder is missing, or whose
    ''' sync database cannot be loaded, is reported as an error and left out.
    ''' </summary>
    Private Sub SyncOneRule(ByVal RuleItem As ListViewItem)
        Dim RunCommands As Boolean

        CurrentRule = GetRuleFromListViewItem(RuleItem)

        If Not FolderExists(CurrentRule.SourceFolder) Then
            AddErrorMessage(CurrentRule.RuleNumber, GetResourceString("Message0012", CurrentRule.SourceFolder))
        ElseIf Not FolderExists(CurrentRule.TargetFolder) Then
            AddErrorMessage(CurrentRule.RuleNumber, GetResourceString("Message0013", CurrentRule.TargetFolder))
        ElseIf Not CurrentSimulateOnly AndAlso Not HasWriteAccessToFolder(CurrentRule.TargetFolder, CurrentRule.RuleNumber) Then
            AddErrorMessage(CurrentRule.RuleNumber, GetResourceString("MessageNoWriteAccessToFolder", CurrentRule.TargetFolder))
        ElseIf Not CurrentSimulateOnly AndAlso CurrentRule.SyncType = SYNC_TYPE.Synchronize AndAlso Not HasWriteAccessToFolder(CurrentRule.SourceFolder, CurrentRule.RuleNumber) Then
            AddErrorMessage(CurrentRule.RuleNumber, GetResourceString("MessageNoWriteAccessToFolder", CurrentRule.SourceFolder))
        Else
            ' A scan runs the rule's commands only when the rule asks for it.
            RunCommands = Not CurrentSimulateOnly Or CurrentRule.RunCommandsAlsoDuringScan
            If RunCommands AndAlso CurrentRule.CommandBeforeSynchronization > "" Then ExecuteCommand(CurrentRule.CommandBeforeSynchronization, True)

            CurrentSyncDatabase = Nothing
            If UseSyncDatabase(CurrentRule) And Not StopCurrentProcess() Then
                ' Only a synchronization locks the databases and reserves space to save them.
                CurrentSyncDatabase = New SyncDatabase(CurrentRule.SourceFolder, CurrentRule.TargetFolder, CurrentWorker, Not CurrentSimulateOnly, Not CurrentSimulateOnly)
            End If

            If Not IsNothing(CurrentSyncDatabase) AndAlso CurrentSyncDatabase.ErrorFound Then
                AddErrorMessage(CurrentRule.RuleNumber, CurrentSyncDatabase.GetErrorMessage)
                CurrentSyncDatabase.RemoveAllLocksAndTmpFiles()
            ElseIf Not StopCurrentProcess() Then
                CurrentTree = New TreeView
                If ReadFolderData.ReadSourceAndTargetFolder(CurrentRule, CurrentSyncDatabase, CurrentWorker, CurrentTree) Then
                    SyncFilesAndFolders(CurrentTree.Nodes(0))
                End If
                RemoveFilesFromHistory()

                ' A synchronization saves the databases; a rule that did not run to its end keeps the
                ' records of what it did not reach.
                If Not IsNothing(CurrentSyncDatabase) Then
                    If CurrentSimulateOnly Then
                        CurrentSyncDatabase.RemoveAllLocksAndTmpFiles()
                    ElseIf Not CurrentSyncDatabase.SaveDatabasesToDisk(StopCurrentProcess() Or BlockingErrorFoundForThisRule(), False) Then
                        AddErrorMessage(CurrentRule.RuleNumber, CurrentSyncDatabase.GetErrorMessage)
                    End If
                End If
                CurrentTree.Dispose()
            End If

            If RunCommands AndAlso CurrentRule.CommandAfterSynchronization > "" And Not StopCurrentProcess() Then ExecuteCommand(CurrentRule.CommandAfterSynchronization, False)
        End If

        ReportProgressAllInformation(True)

    End Sub

    ''' <summary>
    ''' Reports the entries added since the last report and the totals to the worker's
    ''' ProgressChanged. Without Force a report is left out when the last one is less than
    ''' ProgressReportInterval old. The first entry of a report is the last one of the report
    ''' before, so that its later message and colour reach the window.
    ''' </summary>
    Friend Sub ReportProgressAllInformation(ByVal Force As Boolean)
        Dim Progress As PROGRESS_INFORMATION
        Dim Entries As List(Of LISTVIEW_ITEM_INFORMATION) = CurrentProgressStatistics.ListViewItems

        If Not Force AndAlso ProgressReportStopWatch.ElapsedMilliseconds < ProgressReportInterval Then Exit Sub
        ProgressReportStopWatch.Restart()

        Progress = GetProgressStatistics()
        Progress.ReportStatisticsOnly = Entries.Count = 0
        If Entries.Count > 0 Then
            Progress.StatisticsLastReportedItem = Entries(Entries.Count - 1)
            KeyOfLastProcessedListViewItem = Progress.StatisticsLastReportedItem.PrimaryKey
            Progress.StatisticsKeyOfItemCurrentlyBeingProcessed = KeyOfLastProcessedListViewItem
            Progress.ListViewItems = Entries
            CurrentProgressStatistics.ListViewItems = New List(Of LISTVIEW_ITEM_INFORMATION) From {Entries(Entries.Count - 1)}
        End If

        CurrentWorker.ReportProgress(0, Progress)

    End Sub

    ''' <summary>
    ''' The totals of the run so far, with an empty list of entries.
    ''' </summary>
    Private Function GetProgressStatistics() As PROGRESS_INFORMATION
        With GetProgressStatistics
            .ListViewItems = New List(Of LISTVIEW_ITEM_INFORMATION)
            .StatisticsBytesSynchronized = TotalNumberBytesSynchronized
            .StatisticsStatusBarText = StatusBarText
            .StatisticsProgressPercentageCurrentFile = CopyOrMoveFileProgressPercentage
            .StatisticsProcessingResultMessageCurrentItem = ProcessingResultMessageCurrentItem
            .StatisticsKeyOfItemCurrentlyBeingProcessed = KeyOfLastProcessedListViewItem
            .NumberOfFilesSynchronized = NumberOfFilesSynchronized
            .NumberOfFilesDeleted = TotalNumberOfFilesDeleted
            .NumberOfFoundConflicts = FoundConflicts.Count
            .BytesDeleted = TotalNumberBytesDeleted
            .TotalNumberSubFolders = TotalNumberSubFolders
            .NumberOfFoldersDeleted = NumberOfFoldersDeleted
            .MBTransferSpeedPerSecond = GetSyncTransferRateFromLog()
        End With
    End Function

End Module

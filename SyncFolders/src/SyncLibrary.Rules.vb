''' <summary>
''' The rule of a synchronization and the values its fields take.
''' </summary>
Partial Module SyncLibrary

    Public Enum SYNC_TYPE
        Copy = 0
        Backup = 1
        Synchronize = 2
    End Enum

    ''' <summary>
    ''' What happens to a file that a run deletes or overwrites.
    ''' </summary>
    Public Enum DELETE_FILES_ACTION
        DeleteFilesPermanently = 0
        DeleteFilesToRecycleBin = 1
        ''' <summary>Moved into a time-stamped subfolder of the history folder.</summary>
        DeleteFilesToTimeStampedSubFolder = 2
        ''' <summary>Moved into the history folder with a time stamp in the file name.</summary>
        DeleteTimeStampedFilesToFolder = 3
    End Enum

    ''' <summary>
    ''' How a run decides that a file in the source and one in the target differ. The value is kept
    ''' in the rules file (column CompareFilesBy), so 0 is the default of older files.
    ''' </summary>
    Public Enum COMPARE_FILE_OPTIONS
        ByDateAndSize = 0
        ByContent = 1
        BySize = 2
        ByDate = 3
    End Enum

    ''' <summary>
    ''' One rule as a run uses it, made from a row of the rules list by GetRuleFromListViewItem.
    ''' LastFoundError and TimeStampedHistorySubFolderExists change while the rule runs.
    ''' </summary>
    Public Structure RULE_DEFINITION
        Public RuleNumber As String
        Public SourceFolder As String
        Public TargetFolder As String
        Public SyncType As SYNC_TYPE
        Public IncludeSubFolders As Boolean
        Public FilterFileShouldMatch As String
        Public FilterFileShouldNotMatch As String
        Public FilterIncludeReadOnly As Boolean
        Public FilterIncludeSystem As Boolean
        Public FilterIncludeHidden As Boolean
        Public FilterFilesChangedLastDaysActive As Boolean
        Public FilterFilesChangedLastDaysValue As Integer
        Public FilterFilesMaximumSizeActive As Boolean
        Public MaxMB As Long
        Public FilterFilesSkipZeroByteFiles As Boolean
        Public FilterFoldersMaximumDateActive As Boolean
        Public FilterFoldersMaximumDate As Date
        Public FilterFoldersSkipSubfoldersActive As Boolean
        Public SubfoldersToExclude As List(Of String)
        Public IncludeNTFSJunctions As Boolean
        Public SyncLockedFiles As Boolean
        Public SyncEmptySubFolders As Boolean
        Public SyncOnlyIfFileExistsInBothFolders As Boolean
        Public VerifyResultWithHashing As Boolean
        Public VerifyResultHashingMethod As Hashing.HashTypes
        Public ActionSourceFileAddedTargetFileAdded As USER_FILE_ACTION
        Public ActionSourceFileChangedTargetFileChanged As USER_FILE_ACTION
        Public ActionSourceFileDeletedTargetFileChanged As USER_FILE_ACTION
        Public ActionSourceFileChangedTargetFileDeleted As USER_FILE_ACTION
        Public CopyActionTargetFileNewerThanSourceFile As USER_FILE_ACTION
        Public DeleteFilesAction As DELETE_FILES_ACTION
        Public HistoryFolder As String
        ''' <summary>The history subfolder of this run: the history folder and the time the rule started.</summary>
        Public TimeStampedHistorySubFolder As String
        Public TimeStampedHistorySubFolderExists As Boolean
        Public DeleteMovedFilesFromHistory As Boolean
        Public DeleteMovedFilesFromHistoryBefore As Date
        Public CommandBeforeSynchronization As String
        Public CommandAfterSynchronization As String
        Public WaitUntilCommandIsReady As Boolean
        Public RunCommandsAlsoDuringScan As Boolean
        ''' <summary>The rule's option; UseSyncDatabase(rule) tells whether the run uses the database.</summary>
        Public UseSyncDatabase As Boolean
        Public CompareFilesBy As COMPARE_FILE_OPTIONS
        Public SynchronizeFileDates As Boolean
        Public SynchronizeFileAttributes As Boolean
        Public SynchronizeFolderDates As Boolean
        Public SynchronizeFolderAttributes As Boolean
        Public LastFoundError As COPY_MOVE_FILE_ERROR
    End Structure

    ''' <summary>
    ''' Makes the rule of a row of the rules list (the column order of OpenRulesFile). Folders get
    ''' their environment variables expanded and lose a trailing slash; the time stamp of the history
    ''' subfolder and the age of the history files to remove are taken from the current time.
    ''' </summary>
    Public Function GetRuleFromListViewItem(ByVal RuleItem As ListViewItem) As RULE_DEFINITION
        Dim Rule As New RULE_DEFINITION
        Dim Columns As ListViewItem.ListViewSubItemCollection = RuleItem.SubItems

        Rule.RuleNumber = Columns(1).Text
        Rule.SourceFolder = FolderWithoutSlash(ExpandFileOrPath(Trim(Columns(3).Text)))
        Rule.TargetFolder = FolderWithoutSlash(ExpandFileOrPath(Trim(Columns(5).Text)))
        Select Case Columns(4).Text
            Case "Backup" : Rule.SyncType = SYNC_TYPE.Backup
            Case "Sync" : Rule.SyncType = SYNC_TYPE.Synchronize
            Case Else : Rule.SyncType = SYNC_TYPE.Copy
        End Select
        Rule.IncludeSubFolders = FromYesNoToBoolean(Columns(6).Text)

        Rule.FilterIncludeReadOnly = FromYesNoToBoolean(Columns(12).Text)
        Rule.FilterIncludeSystem = FromYesNoToBoolean(Columns(13).Text)
        Rule.FilterIncludeHidden = FromYesNoToBoolean(Columns(14).Text)
        Rule.MaxMB = CLng(Val(Columns(16).Text))
        Rule.SyncLockedFiles = FromYesNoToBoolean(Columns(19).Text)
        Rule.SyncEmptySubFolders = FromYesNoToBoolean(Columns(20).Text)
        Rule.VerifyResultWithHashing = FromYesNoToBoolean(Columns(21).Text)
        Rule.SyncOnlyIfFileExistsInBothFolders = FromYesNoToBoolean(Columns(22).Text)
        Rule.FilterFileShouldMatch = Columns(25).Text
        Rule.FilterFileShouldNotMatch = Columns(26).Text

        ' The columns keep the index of the choice in the rule editor's list.
        Rule.ActionSourceFileAddedTargetFileAdded = CType(CInt(Val(Columns(27).Text)), USER_FILE_ACTION)
        Rule.ActionSourceFileChangedTargetFileChanged = CType(CInt(Val(Columns(28).Text)), USER_FILE_ACTION)
        Select Case CInt(Val(Columns(29).Text))
            Case 1 : Rule.ActionSourceFileDeletedTargetFileChanged = USER_FILE_ACTION.SyncFileFromTargetToSource
            Case 2 : Rule.ActionSourceFileDeletedTargetFileChanged = USER_FILE_ACTION.DeleteTargetFile
            Case Else : Rule.ActionSourceFileDeletedTargetFileChanged = USER_FILE_ACTION.DoNotSynchronize
        End Select
        Select Case CInt(Val(Columns(30).Text))
            Case 1 : Rule.ActionSourceFileChangedTargetFileDeleted = USER_FILE_ACTION.SyncFileFromSourceToTarget
            Case 2 : Rule.ActionSourceFileChangedTargetFileDeleted = USER_FILE_ACTION.DeleteSourceFile
            Case Else : Rule.ActionSourceFileChangedTargetFileDeleted = USER_FILE_ACTION.DoNotSynchronize
        End Select
        If CInt(Val(Columns(31).Text)) = 1 Then
            Rule.CopyActionTargetFileNewerThanSourceFile = USER_FILE_ACTION.SyncFileFromSourceToTarget
        Else
            Rule.CopyActionTargetFileNewerThanSourceFile = USER_FILE_ACTION.DoNotSynchronize
        End If

        ' Older files may say Yes in more than one column; the default (34) counts last.
        If FromYesNoToBoolean(Columns(32).Text) Then
            Rule.DeleteFilesAction = DELETE_FILES_ACTION.DeleteFilesPermanently
        ElseIf FromYesNoToBoolean(Columns(33).Text) Then
            Rule.DeleteFilesAction = DELETE_FILES_ACTION.DeleteFilesToRecycleBin
        ElseIf FromYesNoToBoolean(Columns(36).Text) Then
            Rule.DeleteFilesAction = DELETE_FILES_ACTION.DeleteTimeStampedFilesToFolder
        Else
            Rule.DeleteFilesAction = DELETE_FILES_ACTION.DeleteFilesToTimeStampedSubFolder
        End If
        ' The default history location follows the target folder and the option's folder name.
        If FromYesNoToBoolean(Columns(50).Text) Then
            Rule.HistoryFolder = FolderWithSlash(Rule.TargetFolder) & pCurrentOptions.DefaultShortFolderNameForHistory
        Else
            Rule.HistoryFolder = FolderWithoutSlash(ExpandFileOrPath(Trim(Columns(37).Text)))
        End If
        Rule.TimeStampedHistorySubFolder = FolderWithSlash(Rule.HistoryFolder) & FormatDateToTimeStampString(Now)
        Rule.TimeStampedHistorySubFolderExists = False

        Rule.VerifyResultHashingMethod = CType(CInt(Val(Columns(38).Text)), Hashing.HashTypes)
        Rule.DeleteMovedFilesFromHistory = FromYesNoToBoolean(Columns(39).Text)
        Dim HistoryAge As Integer = CInt(Val(Columns(40).Text))
        Select Case Columns(41).Text
            Case "day" : Rule.DeleteMovedFilesFromHistoryBefore = Now.AddDays(-HistoryAge)
            Case "year" : Rule.DeleteMovedFilesFromHistoryBefore = Now.AddYears(-HistoryAge)
            Case Else : Rule.DeleteMovedFilesFromHistoryBefore = Now.AddMonths(-HistoryAge)
        End Select

        Rule.CommandBeforeSynchronization = Columns(42).Text
        Rule.CommandAfterSynchronization = Columns(43).Text
        Rule.WaitUntilCommandIsReady = FromYesNoToBoolean(Columns(44).Text)
        Rule.UseSyncDatabase = FromYesNoToBoolean(Columns(45).Text)
        Rule.CompareFilesBy = CType(CInt(Val(Columns(46).Text)), COMPARE_FILE_OPTIONS)
        Rule.RunCommandsAlsoDuringScan = FromYesNoToBoolean(Columns(47).Text)

        Rule.FilterFilesChangedLastDaysActive = FromYesNoToBoolean(Columns(51).Text)
        Rule.FilterFilesChangedLastDaysValue = CInt(Val(Columns(52).Text))
        Rule.FilterFilesMaximumSizeActive = FromYesNoToBoolean(Columns(53).Text)
        Rule.FilterFoldersMaximumDateActive = FromYesNoToBoolean(Columns(54).Text)
        Rule.FilterFoldersMaximumDate = StringFromFileToDate(Columns(55).Text)
        Rule.FilterFoldersSkipSubfoldersActive = FromYesNoToBoolean(Columns(56).Text)
        Rule.IncludeNTFSJunctions = FromYesNoToBoolean(Columns(57).Text)
        Rule.SubfoldersToExclude = New List(Of String)
        If Columns(59).Tag IsNot Nothing Then Rule.SubfoldersToExclude.AddRange(CType(Columns(59).Tag, List(Of String)))
        Rule.FilterFilesSkipZeroByteFiles = FromYesNoToBoolean(Columns(60).Text)

        ' A rule has no options for these; dates and attributes always go with the files.
        Rule.SynchronizeFileDates = True
        Rule.SynchronizeFileAttributes = True
        Rule.SynchronizeFolderDates = True
        Rule.SynchronizeFolderAttributes = True
        Rule.LastFoundError = COPY_MOVE_FILE_ERROR.NoError
        Return Rule
    End Function

    ''' <summary>
    ''' True if a run of the rule keeps the sync database: Synchronize always needs it to tell a
    ''' deleted file from a new one; Backup uses it when the rule says so (the editor offers the
    ''' option for Backup only).
    ''' </summary>
    Public Function UseSyncDatabase(ByVal Rule As RULE_DEFINITION) As Boolean
        Return Rule.SyncType = SYNC_TYPE.Synchronize OrElse (Rule.SyncType = SYNC_TYPE.Backup AndAlso Rule.UseSyncDatabase)
    End Function

End Module

' Copies single files between a rule's source and target folders and keeps a run log of the work.
' SynchronizeFile works out the copy direction and handles simulation, the list entry and the sync
' database, then hands the real copy to SyncFile. SyncFile copies into a temporary file, checks
' it, moves or deletes the existing destination file through MoveFileToHistoryIfNeeded and then
' renames the copy into place, undoing its steps on failure. Initialization must run before any
' file is processed, because it resets the shared counters and collections and opens the temporary
' log. DoEndProcessActions runs last: it writes the summary from those counters and moves the log
' into place.
Imports System.ComponentModel
Imports System.IO
Imports SyncFolders.Win32API

Partial Module SyncProcessing

    ''' <summary>
    ''' Labels in the log are padded to one less than this width, so the colon lands in column 30.
    ''' For example, a 10-character label gets 19 spaces and then ":" and a tab. A label longer than
    ''' 29 characters is not cut, so its colon shifts to the right.
    ''' </summary>
    Private Const ColonPositionInLog As Integer = 30

    ''' <summary>
    ''' Written into the log header by Initialization, so it must be set before Initialization is
    ''' called.
    ''' </summary>
    Private ProcessingStartTime As DateTime

    ''' <summary>
    ''' Reset in Initialization and reported in the end-of-run summary of DoEndProcessActions.
    ''' </summary>
    Private NumberOfFoldersDeleted As Long
    ''' <summary>
    ''' Increased by each file's size both in simulation and after a real copy, so the summary means
    ''' "to sync" or "synced" depending on the mode.
    ''' </summary>
    Private TotalNumberBytesSynchronized As Long
    ''' <summary>
    ''' Set to 0 just before SyncFile starts a copy and to 100 right after it, whether or not the
    ''' copy succeeded.
    ''' </summary>
    Private CopyOrMoveFileProgressPercentage As Double

    ''' <summary>
    ''' Temporary log file created by Initialization; DoEndProcessActions copies it into the main
    ''' log and then deletes it.
    ''' </summary>
    Private FullFileNameTmpLogFile As String
    Private KeyOfLastProcessedListViewItem As String

    ''' <summary>
    ''' The end summary reads each entry's first three characters as the rule identifier and the
    ''' text from character 11 onward as the message, dropping characters 4 through 10.
    ''' </summary>
    Public pFoundErrors As Collection
    ''' <summary>
    ''' Holds the last text built by FillProgressStringForStatusBar, with its placeholders already
    ''' filled in.
    ''' </summary>
    Private StatusBarText As String

    ''' <summary>
    ''' Cleared in Initialization. Entries are read in the same fixed layout as pFoundErrors when
    ''' the summary is written.
    ''' </summary>
    Private FoundConflicts As Collection


    ''' <summary>
    ''' Processes one file for the current rule and returns True when it was copied, or counted in
    ''' simulation. It returns False when the file is skipped as locked or the copy fails. The
    ''' direction comes from SyncAction: the create/sync-to-target actions copy from SourceFolder
    ''' into TargetFolder, and the create/sync-to-source actions copy the other way. The shared
    ''' counters, the sync database, the log and the list entry's colour are updated to match the
    ''' outcome.
    ''' </summary>
    Private Function SynchronizeFile(ByVal PrimaryKey As String,
                                    ByVal FileAction As FILE_ACTION,
                                    ByVal SourceFolder As String,
                                    ByVal ShortFileName As String,
                                    ByVal TargetFolder As String,
                                    ByVal NewFileExists As Boolean,
                                    ByVal LastWriteDateUTC As DateTime,
                                    ByVal SyncAction As SynchronizationResult.SYNC_RESULT_ACTION,
                                    ByVal SourceFileLength As Long,
                                    ByVal TargetFileLength As Long,
                                    ByVal SourceFileDate As DateTime,
                                    ByVal TargetFileDate As DateTime,
                                    ByVal SourceFileExists As Boolean,
                                    ByVal TargetFileExists As Boolean,
                                    ByVal SourceIsSymBolicLinkOrJunction As Boolean,
                                    ByVal TargetIsSymBolicLinkOrJunction As Boolean,
                                    ByVal ftCreationTimeSource As FILETIME,
                                    ByVal ftLastAccessTimeSource As FILETIME,
                                    ByVal AttributesSource As FileAttributes,
                                    ByVal ftCreationTimeTarget As FILETIME,
                                    ByVal ftLastAccessTimeTarget As FILETIME,
                                    ByVal AttributesTarget As FileAttributes) As Boolean

        Dim HashValueIfAvailable As String
        Dim RelativeFileName As String
        Dim FullFileNameFromFile As String
        Dim FileSizeNeeded As Long
        Dim SourceOrTargetFolder As SynchronizationResult.SOURCE_OR_TARGET_FOLDER

        Dim ErrorMessage As String
        Dim ErrorDescription As String
        Dim SyncResultOperation As String
        Dim SyncErrorOperation As String

        ' Only these four actions set the from-file name, the size and the side. The rest of the
        ' function relies on one of the two branches having run.
        If SyncAction = SynchronizationResult.SYNC_RESULT_ACTION.CreateTargetFile _
            Or SyncAction = SynchronizationResult.SYNC_RESULT_ACTION.SyncFileFromSourceToTarget Then

            ' The file copied from: the source path for source-to-target actions and the target
            ' path for the reverse.
            FullFileNameFromFile = SourceFolder & "\" & ShortFileName

            ' The size counted is that of the file being copied, not the one being replaced.
            FileSizeNeeded = SourceFileLength
            SourceOrTargetFolder = SynchronizationResult.SOURCE_OR_TARGET_FOLDER.SourceFolder
            ' Mid is 1-based, and the +2 skips the rule's root folder and its backslash. For
            ' example, root "C:\Data" (7 characters) and "C:\Data\Sub\a.txt" give Mid(…, 9) =
            ' "Sub\a.txt".
            RelativeFileName = Mid(FullFileNameFromFile, CurrentRule.SourceFolder.Length + 2)
        ElseIf SyncAction = SynchronizationResult.SYNC_RESULT_ACTION.CreateSourceFile _
            Or SyncAction = SynchronizationResult.SYNC_RESULT_ACTION.SyncFileFromTargetToSource Then

            FileSizeNeeded = TargetFileLength
            FullFileNameFromFile = TargetFolder & "\" & ShortFileName
            SourceOrTargetFolder = SynchronizationResult.SOURCE_OR_TARGET_FOLDER.TargetFolder
            RelativeFileName = Mid(FullFileNameFromFile, CurrentRule.TargetFolder.Length + 2)
        End If

        ' Locked files are skipped only when the rule does not allow syncing them. No list entry,
        ' log line or error is produced for them.
        If CurrentRule.SyncLockedFiles = False Then
            If FileIsLocked(FullFileNameFromFile) Then
                ' Outside simulation, both database records are marked as still existing so the
                ' skipped file keeps its entries.
                If UseSyncDatabase(CurrentRule) And CurrentSimulateOnly = False Then
                    CurrentSyncDatabase.SetFileInSourceDatabaseToExistsAfterProcessing(RelativeFileName)
                    CurrentSyncDatabase.SetFileInTargetDatabaseToExistsAfterProcessing(RelativeFileName)
                End If
                Return False
            End If
        End If

        ' The folder shown is the source folder relative to the rule root, cut the same way as
        ' RelativeFileName. The status text is empty in simulation because nothing is being
        ' copied.
        AddEntryInCollection(PrimaryKey,
                             ShortFileName,
             Mid(SourceFolder, CurrentRule.SourceFolder.Length + 2),
             SyncAction,
             IIf(CurrentSimulateOnly, "", GetResourceString("LabelSynchronizingFile")),
             SourceFileLength,
             TargetFileLength,
             SourceFileDate,
             TargetFileDate,
             SourceIsSymBolicLinkOrJunction,
             TargetIsSymBolicLinkOrJunction,
             SourceOrTargetFolder,
             -1,
             False,
             -1,
             -1,
             False,
             SourceFileExists,
             TargetFileExists)

        ' Simulation touches no files. It leaves the entry uncoloured, logs the planned copy and
        ' increases the counters as if the copy had happened, so the summary shows what a real run
        ' would do.
        If CurrentSimulateOnly Then
            SetMessageAndColorOfLastEntry("", "No Color")

            If WriteToLogFile(True) Then StandardLogFileWriter.WriteLine(" " & GetResourceString("Message0086", FullFileNameFromFile))
            NumberOfFilesSynchronized += 1
            TotalNumberBytesSynchronized += FileSizeNeeded
            SynchronizeFile = True
            Return True
        End If

        Dim SyncErrorOccurred As Boolean

        SyncErrorOccurred = False
        ' Stays False unless SyncFile reports success, so a failed or skipped branch reads as a
        ' failure below.
        SynchronizeFile = False

        ' The "from" metadata is always that of the side being copied, so the second call swaps
        ' the source and target times and attributes. The destination folder is the opposite side.
        If SourceOrTargetFolder = SynchronizationResult.SOURCE_OR_TARGET_FOLDER.SourceFolder Then
            SynchronizeFile = SyncFile(FullFileNameFromFile, TargetFolder, ShortFileName, RelativeFileName, NewFileExists, FileSizeNeeded, ftCreationTimeSource, ftLastAccessTimeSource, AttributesSource, ftCreationTimeTarget, ftLastAccessTimeTarget, AttributesTarget, HashValueIfAvailable, ErrorMessage)
        ElseIf SourceOrTargetFolder = SynchronizationResult.SOURCE_OR_TARGET_FOLDER.TargetFolder Then
            SynchronizeFile = SyncFile(FullFileNameFromFile, SourceFolder, ShortFileName, RelativeFileName, NewFileExists, FileSizeNeeded, ftCreationTimeTarget, ftLastAccessTimeTarget, AttributesTarget, ftCreationTimeSource, ftLastAccessTimeSource, AttributesSource, HashValueIfAvailable, ErrorMessage)
        End If

        If SynchronizeFile Then

            ' After a good copy, both sides hold identical content. The same name, UTC write time,
            ' size and hash are therefore stored for source and target.
            If UseSyncDatabase(CurrentRule) Then
                If StoreHashInDatabase() Then
                    ' SyncFile returns a hash only for Synchronize rules that verify with SHA1.
                    ' Otherwise an SHA1 hash is computed here from the copied file, but only when
                    ' hashes are to be stored.
                    If HashValueIfAvailable = "" Then
                        HashValueIfAvailable = GetSHA1HashForFile(FullFileNameFromFile)
                    End If
                Else
                    HashValueIfAvailable = ""
                End If

                CurrentSyncDatabase.AddTargetFileToDatabase(RelativeFileName, LastWriteDateUTC, FileSizeNeeded, HashValueIfAvailable)

                CurrentSyncDatabase.AddSourceFileToDatabase(RelativeFileName, LastWriteDateUTC, FileSizeNeeded, HashValueIfAvailable)
            End If

            SyncResultOperation = GetResourceString("Message0087", FullFileNameFromFile)
            NumberOfFilesSynchronized += 1
            TotalNumberBytesSynchronized += FileSizeNeeded
        Else
            ' The same failure text goes to the log and the error list. The shorter
            ' ErrorDescription is shown on the list entry.
            SyncErrorOccurred = True
            ErrorDescription = GetResourceString("Message0043", MessageWithoutDot(ErrorMessage))
            SyncErrorOperation = GetResourceString("Message0088", FullFileNameFromFile, MessageWithoutDot(ErrorMessage))
            SyncResultOperation = GetResourceString("Message0088", FullFileNameFromFile, MessageWithoutDot(ErrorMessage))
            ' Both records are marked as existing so a failed copy leaves the database entries in
            ' place.
            If UseSyncDatabase(CurrentRule) Then
                CurrentSyncDatabase.SetFileInSourceDatabaseToExistsAfterProcessing(RelativeFileName)
                CurrentSyncDatabase.SetFileInTargetDatabaseToExistsAfterProcessing(RelativeFileName)
            End If
        End If

        ' Runs for both outcomes, so the log gets either the success or the failure line.
        If WriteToLogFile(True) Then StandardLogFileWriter.WriteLine(SyncResultOperation)

        If SyncErrorOccurred = False Then
            SetMessageAndColorOfLastEntry("", "Green")
        Else
            SetMessageAndColorOfLastEntry(ErrorDescription, "Red")
        End If

        ' Errors are filed under the current rule's number, which later becomes the rule prefix in
        ' the end summary.
        If SyncErrorOccurred Then AddErrorMessage(CurrentRule.RuleNumber, SyncErrorOperation)

    End Function

    ''' <summary>
    ''' Fills the "$verb" and "$percentage%" placeholders of a status template. A percentage is
    ''' shown only when it is strictly between 0 and 100, so the default -1, 0 and 100 all remove
    ''' the placeholder.
    ''' </summary>
    Public Sub FillProgressStringForStatusBar(ByVal StatusText As String,
                                              Optional Verb As String = "",
                                              Optional Percentage As Integer = -1)

        If Verb <> "" Then
            StatusText = StatusText.Replace("$verb", Verb)
        Else
            StatusText = StatusText.Replace("$verb", "")
        End If
        If Percentage > 0 And Percentage < 100 Then
            StatusText = StatusText.Replace("$percentage%", Percentage.ToString & "%")
        Else
            ' This replacement runs first so that, for example, "(file 2 of 5 $percentage%)"
            ' becomes "(file 2 of 5)" without a space left before the bracket. The next line
            ' removes a placeholder that is not followed by a bracket.
            StatusText = StatusText.Replace(" $percentage%)", ")")
            StatusText = StatusText.Replace("$percentage%", "")
        End If

        StatusBarText = StatusText

    End Sub

    ''' <summary>
    ''' Prepares a run by zeroing the counters, clearing the conflicts and resetting the last
    ''' processed list key. When logging is on, it also opens the temporary log and writes its
    ''' header. It returns False only if the log writer cannot be created, after recording an error
    ''' for the current rule.
    ''' </summary>
    Private Function Initialization() As Boolean
        Dim ErrorMessage As String

        Initialization = True

        TotalNumberBytesSynchronized = 0
        TotalNumberBytesDeleted = 0
        TotalNumberSubFolders = 0

        NumberOfFilesSynchronized = 0
        TotalNumberOfFilesDeleted = 0
        FoundConflicts.Clear()

        NumberOfFoldersDeleted = 0

        KeyOfLastProcessedListViewItem = ""

        If WriteToLogFile(False) Then

            ' The log is first written to a temporary file and only copied into the main log when
            ' DoEndProcessActions finishes the run.
            FullFileNameTmpLogFile = GetTempFileNameEx(False)

            Try
                ' The False argument opens the file for overwriting rather than appending.
                StandardLogFileWriter = New StreamWriter(FullFileNameTmpLogFile, False)
            Catch ex As Exception
                ErrorMessage = GetResourceString("Message0054",
                    MessageWithoutDot(ex.Message))
                AddErrorMessage(CurrentRule.RuleNumber, ErrorMessage)
                Initialization = False
                Return Initialization
            End Try

            StandardLogFileWriter.WriteLine("<-------------------- PROCESS START ---------------------")
            ' The label is padded so that its colon sits at ColonPositionInLog, aligned with the
            ' summary lines written at the end.
            StandardLogFileWriter.WriteLine(GetResourceString("LabelStartedAt").PadRight(ColonPositionInLog - 1) & ":" & vbTab & ProcessingStartTime)
        End If

    End Function

    ''' <summary>
    ''' Completes the run log and does nothing when logging is off. It relies on
    ''' WriteToLogFile(False) returning the same value as it did in Initialization, since it uses
    ''' the writer opened there. It writes the stop time, the rules file, the executed rules, the
    ''' counters, the conflicts and the errors. It then closes the writer, copies the temporary log
    ''' into the main log and deletes the temporary file.
    ''' </summary>
    Private Sub DoEndProcessActions(ByVal RulesFileName As String,
                                    ByVal RulesCollection As Collection)

        Dim CurrentListViewItem As New ListViewItem
        Dim MyCount As Integer
        Dim IsFirstExecutedRule As Boolean = True

        If WriteToLogFile(False) = False Then Exit Sub

        StandardLogFileWriter.WriteLine(GetResourceString("LabelStoppedAt").PadRight(ColonPositionInLog - 1) & ":" & vbTab & Date.Now)
        StandardLogFileWriter.WriteLine(GetResourceString("LabelRulesFile").PadRight(ColonPositionInLog - 1) & ":" & vbTab & RulesFileName)

        ' The Collection is 1-based and holds list items; only checked rules are logged. Sub-items
        ' 1 and 2 are joined with " - ".
        For MyCount = 1 To RulesCollection.Count
            CurrentListViewItem = RulesCollection(MyCount)
            If CurrentListViewItem.Checked = False Then Continue For

            ' Only the first executed rule carries the label. Later rules get a blank label padded
            ' to the same width, so their values line up under one colon.
            If IsFirstExecutedRule Then
                StandardLogFileWriter.WriteLine(GetResourceString("LabelExecutedRules").PadRight(ColonPositionInLog - 1) & ":" & vbTab & CurrentListViewItem.SubItems(1).Text & " - " & CurrentListViewItem.SubItems(2).Text)
                IsFirstExecutedRule = False
            Else
                StandardLogFileWriter.WriteLine("".PadRight(ColonPositionInLog - 1) & ":" & vbTab & CurrentListViewItem.SubItems(1).Text & " - " & CurrentListViewItem.SubItems(2).Text)
            End If

        Next

        ' The labels differ between simulation and a real run, but the counters are the same ones
        ' in both modes.
        If CurrentSimulateOnly Then
            StandardLogFileWriter.WriteLine(GetResourceString("LabelFilesToSync").PadRight(ColonPositionInLog - 1) & ":" & vbTab & Format(NumberOfFilesSynchronized, ""))
            StandardLogFileWriter.WriteLine(GetResourceString("LabelFilesToBeDeleted").PadRight(ColonPositionInLog - 1) & ":" & vbTab & Format(TotalNumberOfFilesDeleted, ""))
            StandardLogFileWriter.WriteLine(GetResourceString("LabelFoldersToBeDeleted").PadRight(ColonPositionInLog - 1) & ":" & vbTab & Format(NumberOfFoldersDeleted, ""))
            ' Bytes are turned into megabytes with two decimals, for example 5,242,880 bytes /
            ' 1024 / 1024 = 5.00.
            StandardLogFileWriter.WriteLine(GetResourceString("LabelMBToSync").PadRight(ColonPositionInLog - 1) & ":" & vbTab & FormatNumber(TotalNumberBytesSynchronized / 1024 / 1024, 2))
            StandardLogFileWriter.WriteLine(GetResourceString("LabelMBToBeDeleted").PadRight(ColonPositionInLog - 1) & ":" & vbTab & FormatNumber(TotalNumberBytesDeleted / 1024 / 1024, 2))
        Else
            StandardLogFileWriter.WriteLine(GetResourceString("LabelFilesSynced").PadRight(ColonPositionInLog - 1) & ":" & vbTab & Format(NumberOfFilesSynchronized, ""))
            StandardLogFileWriter.WriteLine(GetResourceString("LabelFilesDeleted").PadRight(ColonPositionInLog - 1) & ":" & vbTab & Format(TotalNumberOfFilesDeleted, ""))
            StandardLogFileWriter.WriteLine(GetResourceString("LabelFoldersDeleted").PadRight(ColonPositionInLog - 1) & ":" & vbTab & Format(NumberOfFoldersDeleted, ""))
            StandardLogFileWriter.WriteLine(GetResourceString("LabelMBSynced").PadRight(ColonPositionInLog - 1) & ":" & vbTab & FormatNumber(TotalNumberBytesSynchronized / 1024 / 1024, 2))
            StandardLogFileWriter.WriteLine(GetResourceString("LabelMBDeleted").PadRight(ColonPositionInLog - 1) & ":" & vbTab & FormatNumber(TotalNumberBytesDeleted / 1024 / 1024, 2))
        End If

        StandardLogFileWriter.WriteLine(GetResourceString("LabelNumberOfConflicts").PadRight(ColonPositionInLog - 1) & ":" & vbTab & Format(FoundConflicts.Count, ""))

        If FoundConflicts.Count > 0 Then
            For MyCount = 1 To FoundConflicts.Count
                ' Prints the first three characters as the rule and the text from character 11 on.
                ' For example, an entry whose first three characters are "007" prints as " - Rule
                ' 007: " followed by its message.
                StandardLogFileWriter.WriteLine(" - " & GetResourceString("LabelRule") & " " & Mid(FoundConflicts(MyCount), 1, 3) & ": " & Mid(FoundConflicts(MyCount), 11))
            Next
        End If

        StandardLogFileWriter.WriteLine(GetResourceString("LabelNumberOfErrors").PadRight(ColonPositionInLog - 1) & ":" & vbTab & Format(pFoundErrors.Count, ""))

        If pFoundErrors.Count > 0 Then
            For MyCount = 1 To pFoundErrors.Count
                StandardLogFileWriter.WriteLine(" - " & GetResourceString("LabelRule") & " " & Mid(pFoundErrors(MyCount), 1, 3) & ": " & Mid(pFoundErrors(MyCount), 11))
            Next
        End If

        StandardLogFileWriter.WriteLine("--------------------- PROCESS END ---------------------->")
        StandardLogFileWriter.WriteLine("")
        ' The writer is closed before copying so that buffered text is written and the file is
        ' released. Only then can it be copied and deleted.
        StandardLogFileWriter.Close()
        CopyTempLogFileToSyncFoldersLogFile()
        DeleteNamedFile(FullFileNameTmpLogFile)

    End Sub

    ''' <summary>
    ''' Copies one file into a temporary file in the destination folder. It optionally checks the
    ''' copy against the source hash, deals with the existing destination file and renames the
    ''' temporary file into place. The existing file is moved to history or deleted before the copy,
    ''' or only after a verified copy, depending on CopyToTempFileBeforeOverwrite. Every failure
    ''' leads to Exit Try or the Catch, and the Finally block then reverts its steps. The result is
    ''' True only when no error occurred, and ErrorMessage holds the reason otherwise.
    ''' </summary>
    Private Function SyncFile(ByVal iFromFileName As String,
                              ByVal iToFolder As String,
                              ByVal iToShortFileName As String,
                              ByVal iRelativeFileName As String,
                              ByVal ToFileAlreadyExists As Boolean,
                              ByVal LenOfFile As Long,
                              ByVal ftCreationTimeFileFrom As FILETIME,
                              ByVal ftLastAccessTimeFileFrom As FILETIME,
                              ByVal AttributesFileFrom As FileAttributes,
                              ByVal ftCreationTimeFileTo As FILETIME,
                              ByVal ftLastAccessTimeFileTo As FILETIME,
                              ByVal AttributesFileTo As FileAttributes,
                              ByRef HashValueIfAvailable As String,
                              ByRef ErrorMessage As String) As Boolean

        Dim HashValueOriginalFile As String
        Dim HashValueSynchronizedFile As String
        Dim FullFileNameToFile As String
        Dim FullFileNameTmpOut As String
        Dim FileHasMovedToHistory As Boolean = False
        Dim FileNameInHistoryFolder As String
        Dim CopyMoveError As COPY_MOVE_FILE_ERROR
        Dim CopyMoveErrorRevert As COPY_MOVE_FILE_ERROR
        Dim RevertErrorMessage As String
        Dim HashCalculated As Boolean
        Dim ErrorHashing As Boolean
        Dim ErrorOccurred As Boolean = False
        Dim MyLockedFile As LockedFile = Nothing

        ErrorMessage = ""
        SyncFile = False

        Try

            HashValueIfAvailable = ""
            FullFileNameToFile = FolderWithSlash(iToFolder) & iToShortFileName
            ' The temporary name is a random name with its dot turned into an underscore, a fixed
            ' suffix and the real file's extension. It is created in the destination folder so the
            ' final step is a rename within one folder.
            FullFileNameTmpOut = System.IO.Path.GetRandomFileName().Replace(".", "_")
            FullFileNameTmpOut = FolderWithSlash(iToFolder) & FullFileNameTmpOut _
                & "_Tmp_File_SyncFolders_0B3B4477_CBE0_4131_95D9_E4DE0AC1055F" & System.IO.Path.GetExtension(iToShortFileName)

            ' These existence checks only feed the technical log and do not change the flow.
            If SyncOptions.pCurrentOptions.LoggingTechnicalDetailsEnabled Then
                LogSpecial("SyncFile(...) to synchronize file " & iFromFileName & " to folder " & iToFolder & ".")
                LogSpecial("Check if file " & iFromFileName & " exists. Result: " & FileExists(iFromFileName).ToString & ".")
                LogSpecial("Check if folder " & iToFolder & " exists. Result: " & FolderExists(iToFolder).ToString & ".")
                LogSpecial("Check if file " & FullFileNameToFile & " exists. Result: " & FileExists(FullFileNameToFile).ToString & ".")
                LogSpecial("Check value of variable ToFileAlreadyExists. Result: " & ToFileAlreadyExists.ToString & ".")
            End If

            ' The source is hashed before anything in the destination is touched, so a hashing
            ' failure leaves the destination as it was.
            If CurrentRule.VerifyResultWithHashing Then
                HashCalculated = Hashing.GetHashOfFile(iFromFileName,
                                                 CurrentRule.VerifyResultHashingMethod,
                                                 HashValueOriginalFile,
                                                 ErrorMessage,
                                                 CurrentWorker)
                If HashCalculated = False Then
                    LogSpecial("Hash for file " & iFromFileName & " could not be calculated: " & ErrorMessage)
                    ErrorOccurred = True
                    ' Exit Try goes straight to the Finally block with ErrorOccurred set, which is
                    ' how every failure below reaches the revert steps.
                    Exit Try
                Else
                    LogSpecial("Hash for file " & iFromFileName & " is " & HashValueOriginalFile & ".")
                End If
            Else
                LogSpecial("Hash for file " & iFromFileName & " is not required.")
            End If

            'Move file in target folder to history, if it exists.
            If SyncOptions.pCurrentOptions.CopyToTempFileBeforeOverwrite = False Then
                ' In this mode the old file leaves its place before the copy starts. If a later
                ' step fails, the Finally block moves it back from history.
                If MoveFileToHistoryIfNeeded(FullFileNameToFile, iToShortFileName, iRelativeFileName, ToFileAlreadyExists, FileHasMovedToHistory, FileNameInHistoryFolder, ErrorMessage) = False Then
                    ErrorOccurred = True
                    LogSpecial("File " & FullFileNameToFile & " could not be moved to History. Error: " & MessageWithDot(ErrorMessage))
                    Exit Try
                End If
            End If

            'Delete file iFullFileNameToFile if it already exists.
            If SyncOptions.pCurrentOptions.CopyToTempFileBeforeOverwrite = False Then
                ' MoveFileToHistoryIfNeeded may have cleared this ByRef flag when the file had
                ' already vanished, which skips the delete. The recycle bin is used when the
                ' rule's delete action asks for it.
                If ToFileAlreadyExists Then
                    If DeleteNamedFile(FullFileNameToFile, ErrorMessage, CurrentRule.DeleteFilesAction = DELETE_FILES_ACTION.DeleteFilesToRecycleBin) = False Then
                        LogSpecial("File " & FullFileNameToFile & " could not be deleted. Error: " & MessageWithDot(ErrorMessage))
                        ErrorOccurred = True
                        Exit Try
                    Else
                        LogSpecial("File " & FullFileNameToFile & " properly deleted.")
                    End If
                End If
            End If

            CopyOrMoveFileProgressPercentage = 0

            ' The copy goes to the temporary name, never to the final name, so a partial copy
            ' cannot replace the destination file.
            Dim CopyResult As Boolean = CopyFileWithProgressInfo(iFromFileName,
                                              FullFileNameTmpOut,
                                              LenOfFile,
                                              ErrorMessage,
                                              CopyMoveError)
            CopyOrMoveFileProgressPercentage = 100

            If CopyResult = False Then
                ' The copy error is recorded on the rule. A destination folder that is gone gets
                ' its own message naming the folder.
                CurrentRule.LastFoundError = CopyMoveError
                If CopyMoveError = COPY_MOVE_FILE_ERROR.DestinationFolderNoLongerAvailable Then
                    ErrorMessage = GetResourceString("Message0184", FolderWithoutSlash(iToFolder))
                End If

                ErrorOccurred = True
                Exit Try
            End If

            ' The temporary copy is locked from here until just before the rename. On error, the
            ' Finally block releases the lock.
            MyLockedFile = New LockedFile(FullFileNameTmpOut)
            MyLockedFile.SetLock(CurrentRule.VerifyResultWithHashing)

            LogSpecial("Check if file " & FullFileNameTmpOut & " exists after the synchronization: " & FileExists(FullFileNameTmpOut).ToString & ".")

            If CurrentRule.VerifyResultWithHashing Then

                ' The temporary copy is hashed with the same method and compared as a string with
                ' the source hash. A mismatch or a hashing failure aborts, and the temporary file
                ' is then deleted in the Finally block.
                ErrorHashing = Not Hashing.GetHashOfFile(FullFileNameTmpOut,
                                                              CurrentRule.VerifyResultHashingMethod,
                                                              HashValueSynchronizedFile,
                                                              ErrorMessage,
                                                              CurrentWorker)
                If ErrorHashing Or HashValueOriginalFile <> HashValueSynchronizedFile Then

                    If ErrorHashing = False Then
                        ErrorMessage = GetResourceString("Message0046")
                        LogSpecial("Hash for file " & FullFileNameTmpOut & " with value " & HashValueSynchronizedFile & " does not match with from file.")
                    Else
                        LogSpecial("Hash for file " & FullFileNameTmpOut & " could not be calculated: " & ErrorMessage)
                    End If

                    LogSpecial("Exit SyncFile(...) on 100200.")
                    ErrorOccurred = True
                    Exit Try
                Else
                    LogSpecial("Hash for file " & FullFileNameTmpOut & " is " & HashValueSynchronizedFile & ".")
                End If
            Else
                LogSpecial("Hash for file " & FullFileNameTmpOut & " is not required.")
            End If

            ' The source hash is passed back only for Synchronize rules that verify with SHA1, so
            ' the caller can store it without hashing again. In all other cases the value stays
            ' empty.
            If CurrentRule.SyncType = SYNC_TYPE.Synchronize Then
                If HashValueOriginalFile > "" And CurrentRule.VerifyResultHashingMethod = Hashing.HashTypes.SHA1 Then
                    HashValueIfAvailable = HashValueOriginalFile
                End If
            End If

            'Move file in target folder to history, if it exists.
            If SyncOptions.pCurrentOptions.CopyToTempFileBeforeOverwrite Then
                ' In this mode the old file is moved or deleted only after a verified copy exists,
                ' so a failed copy leaves it untouched.
                If MoveFileToHistoryIfNeeded(FullFileNameToFile, iToShortFileName, iRelativeFileName, ToFileAlreadyExists, FileHasMovedToHistory, FileNameInHistoryFolder, ErrorMessage) = False Then
                    ErrorOccurred = True
                    LogSpecial("File " & FullFileNameToFile & " could not be moved to History. Error: " & MessageWithDot(ErrorMessage))
                    Exit Try
                End If
            End If

            'Delete file iFullFileNameToFile if it already exists.
            If SyncOptions.pCurrentOptions.CopyToTempFileBeforeOverwrite Then

                If ToFileAlreadyExists Then
                    If DeleteNamedFile(FullFileNameToFile, ErrorMessage, CurrentRule.DeleteFilesAction = DELETE_FILES_ACTION.DeleteFilesToRecycleBin) = False Then
                        LogSpecial("File " & FullFileNameToFile & " could not be deleted. Error: " & MessageWithDot(ErrorMessage))
                        ErrorOccurred = True
                        Exit Try
                    Else
                        LogSpecial("File " & FullFileNameToFile & " properly deleted.")
                    End If
                End If
            End If

            ' The lock is released before the rename, which needs the temporary file to be free.
            If IsNothing(MyLockedFile) = False Then MyLockedFile.ReleaseLock()

            ' Puts the verified copy under its final name. On failure, the message names both the
            ' temporary and the final file.
            If RenameFileWithRetry(FullFileNameTmpOut, FullFileNameToFile, True, -1, ErrorMessage) = False Then

                ErrorMessage = GetResourceString("Message0099",
                                                          FileOrFolderWithoutPath(FullFileNameTmpOut),
                                                          iToShortFileName,
                                                          MessageWithoutDot(ErrorMessage))
                LogSpecial(MessageWithDot(ErrorMessage))
                ErrorOccurred = True
                Exit Try
            End If

            LogSpecial("File " & FullFileNameTmpOut & " properly renamed to file " & FullFileNameToFile & ".")

            ' Copies the creation and access times and the attributes onto the new file. Its
            ' result is not examined here.
            SetAttributesAndDatesOfSynchronizedFile(FullFileNameToFile,
                                True,
                                ftCreationTimeFileFrom,
                                ftLastAccessTimeFileFrom,
                                AttributesFileFrom,
                                ftCreationTimeFileTo,
                                ftLastAccessTimeFileTo,
                                AttributesFileTo)

        Catch ex As Exception
            ' Any exception becomes a failure naming the source file and goes through the same
            ' revert steps as an Exit Try.
            ErrorMessage = GetResourceString("Message0100",
                                             iFromFileName,
                                             MessageWithoutDot(ex.Message))
            LogSpecial("Exception: " & MessageWithDot(ErrorMessage))
            ErrorOccurred = True
        Finally
            ' The revert runs in order: release the lock, delete the temporary copy with up to 30
            ' attempts, then deal with any file moved to history.
            If ErrorOccurred Then

                If IsNothing(MyLockedFile) = False Then MyLockedFile.ReleaseLock()

                If FileExists(FullFileNameTmpOut) Then
                    If DeleteNamedFileWithRetry(FullFileNameTmpOut,
                                                30,
                                                RevertErrorMessage) = False Then
                        LogSpecial("REVERT Action 1: File " & FullFileNameTmpOut & " could not be deleted. Error: " & MessageWithDot(RevertErrorMessage))
                    Else
                        LogSpecial("REVERT Action 1: File " & FullFileNameTmpOut & " properly deleted.")
                    End If
                Else
                    LogSpecial("REVERT Action 1: File " & FullFileNameTmpOut & " does not exist.")
                End If

                'Revert processing according to options CopyToTempFileBeforeOverwrite and MoveFilesToHistoryFolder:
                If FileHasMovedToHistory Then
                    ' If the destination file exists, the history copy is not needed and is
                    ' deleted. Otherwise the history file is moved back to its old name.
                    If FileExists(FullFileNameToFile) Then
                        LogSpecial("Due to errors the just created history file " & FileNameInHistoryFolder & " must be deleted.")
                        If DeleteNamedFileWithRetry(FileNameInHistoryFolder,
                                                    30,
                                                    RevertErrorMessage) = False Then
                            LogSpecial("REVERT Action 2: File " & FileNameInHistoryFolder & " could not be deleted. Error: " & MessageWithDot(RevertErrorMessage))
                        Else
                            LogSpecial("REVERT Action 2: File " & FileNameInHistoryFolder & " properly deleted.")
                        End If
                    Else
                        LogSpecial("Due to errors the just moved history file " & FileNameInHistoryFolder & " must be moved back.")
                        If MoveFileWithProgressInfo(FileNameInHistoryFolder,
                                                    FullFileNameToFile,
                                                    RevertErrorMessage,
                                                    CopyMoveErrorRevert) = False Then
                            LogSpecial("REVERT Action 2: File " & FileNameInHistoryFolder & " could not be moved back. Error: " & MessageWithDot(RevertErrorMessage))
                        Else
                            LogSpecial("REVERT Action 2: File " & FileNameInHistoryFolder & " properly moved back.")
                        End If
                    End If
                Else
                    LogSpecial("REVERT Action 2: No action needed as file was not moved to history.")
                End If

                ' A user stop replaces the error message, so it reads as a stop rather than a copy
                ' failure.
                If StopCurrentProcess() Then
                    ErrorMessage = GetResourceString("Message0045")
                    LogSpecial("REVERT Action 3: The process has been stopped by the user.")
                End If

            End If
            ' Set in the Finally block so the result reflects the Exit Try paths and the exception
            ' path alike.
            SyncFile = (ErrorOccurred = False)
        End Try

        ' Reached on every path, because all failures leave through the Finally block and not
        ' through an early Return.
        LogSpecial("Exit SyncFile(...) on 100999.")

    End Function

    ''' <summary>
    ''' Moves an existing destination file into history, but only for the two time-stamped delete
    ''' actions. The ByRef outputs are reset first. It returns False only when the move failed and
    ''' the file is still there; it returns True when there was nothing to do, the move worked or
    ''' the file had vanished.
    ''' </summary>
    Private Function MoveFileToHistoryIfNeeded(ByVal ToFileName As String,
                                               ByVal iToShortFileName As String,
                                               ByVal iRelativeFileName As String,
                                               ByRef ToFileAlreadyExists As Boolean,
                                               ByRef FileHasMovedToHistory As Boolean,
                                               ByRef FileNameInHistoryFolder As String,
                                               ByRef ErrorMessage As String) As Boolean
        Dim CopyMoveError As COPY_MOVE_FILE_ERROR
        Dim PathOfRelativeFileName As String

        'iRelativeFileName can contain the path inside the history folder as a subfolder

        MoveFileToHistoryIfNeeded = True
        ErrorMessage = ""
        FileHasMovedToHistory = False
        FileNameInHistoryFolder = ""

        If ToFileAlreadyExists Then
            If CurrentRule.DeleteFilesAction = DELETE_FILES_ACTION.DeleteFilesToTimeStampedSubFolder _
                Or CurrentRule.DeleteFilesAction = DELETE_FILES_ACTION.DeleteTimeStampedFilesToFolder Then
                ' The folder part of the relative name is passed so the history keeps the file's
                ' subfolder. A name with no backslash sits at the rule root, so an empty path is
                ' passed.
                If iRelativeFileName.Contains("\") Then
                    PathOfRelativeFileName = GetPathFromFileOrFolderName(iRelativeFileName)
                Else
                    PathOfRelativeFileName = ""
                End If
                FileHasMovedToHistory = MoveFileToHistory(ToFileName, iToShortFileName, PathOfRelativeFileName, FileNameInHistoryFolder, ErrorMessage, CopyMoveError)
                If FileHasMovedToHistory = False Then
                    ' A failed move with the file still present is a real error that stops
                    ' SyncFile.
                    If FileExists(ToFileName) Then
                        LogSpecial("File " & ToFileName & " could not be moved to history. Error: " & MessageWithDot(ErrorMessage))
                        MoveFileToHistoryIfNeeded = False
                    Else
                        'Error message: FileSystem.Kill(): No such file or directory (System.IO.FileNotFoundException) occurs.
                        ' This sometimes happens when copying from a CD/DVD and the file to overwrite does not exist.
                        ErrorMessage = ""
                        ' The file is treated as never having existed, with the error cleared. The
                        ' caller therefore skips the delete and goes on with the copy.
                        ToFileAlreadyExists = False
                        LogSpecial("File " & ToFileName & " could not be moved to history, but it did not exist any more.")
                    End If
                Else
                    LogSpecial("File " & ToFileName & " properly moved to history.")
                End If
            Else
                LogSpecial("It is not required to move file " & ToFileName & " to history due to the rule settings.")
            End If
        Else
            LogSpecial("It is not required to move file " & ToFileName & " to history because it does not exist according to variable ToFileAlreadyExists.")
        End If

    End Function

End Module

' Handles the file-system work of the sync module: deleting folders, copying and moving files with
' Win32 progress callbacks and a .NET fallback, setting dates and attributes after a transfer,
' running rule commands, and merging the temporary log into the main log file. Results go into
' shared module state: the current result row through AddEntryInCollection and
' SetMessageAndColorOfLastEntry, the error and conflict lists, counters such as
' NumberOfFoldersDeleted and TotalNumberBytesSynchronized, and the sync database. Most routines
' read CurrentRule, pCurrentOptions, CurrentSimulateOnly and CurrentWorker, so these must be set
' before any call. Cancellation is only checked between operations through StopCurrentProcess, and
' WriteToLogFile decides whether each log line may be written.
Imports System.IO
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports SyncFolders.General
Imports Microsoft.Win32

Partial Module SyncProcessing

  ''' <summary>
  ''' Win32 CopyFileEx flag that CopyFileWithProgressInfo adds to its copy flags only for large
  ''' files when unbuffered copying is enabled.
  ''' </summary>
  Private Const COPY_FILE_NO_BUFFERING As Integer = &H1000

  ''' <summary>
  ''' Reset to False at the start of each copy and set True only on the unbuffered path when
  ''' background processing and a speed limit between 1 and 99 are both set; moves never set it.
  ''' </summary>
  Private SlowDownCopyProgress As Boolean

  '
  ' Die Funktion übermittelt TRUE, wenn sie erfolgreich den (Quell- bzw. Ziel-) 
  ' Ordner löschen konnte. Die Funktion übermittelt aber auch TRUE, wenn 
  ' der Ordner schon gelöscht wurde.
  '

  Private Function DeleteOneFolder(ByVal CurrentFolder As ReadFolderData.FOLDER_INFORMATION,
                                   ByVal DeleteSourceOrTargetFolder As SynchronizationResult.SOURCE_OR_TARGET_FOLDER
                                   ) As Boolean

    Dim FolderName As String
    Dim DummyIndex As Integer

    ' Returns False unless the folder is gone afterwards or the run is a simulation.
    DeleteOneFolder = False

    ' The result row is added before any disk work, so every SetMessageAndColorOfLastEntry call
    ' below colours this folder's row.
    If DeleteSourceOrTargetFolder = SynchronizationResult.SOURCE_OR_TARGET_FOLDER.SourceFolder Then
      FolderName = CurrentFolder.FullNameSource
      With CurrentFolder

        DummyIndex = AddEntryInCollection(.PrimaryKey, .ShortNameSource, .RelativeFolderName,
                                          SynchronizationResult.SYNC_RESULT_ACTION.DeleteSourceFolder,
                                        "",
                                        0,
                                        0,
                                        Nothing,
                                        Nothing,
                                        .SourceIsSymBolicLinkOrJunction, .TargetIsSymBolicLinkOrJunction,
                                          SynchronizationResult.SOURCE_OR_TARGET_FOLDER.SourceFolder,
                                        -1,
                                        True,
                                        .FolderIconIndex,
                                          .FolderSelectedIconIndex,
                                        False,
                                        .FolderExistsInSource,
                                          .FolderExistsInTarget)
      End With
    ElseIf DeleteSourceOrTargetFolder = SynchronizationResult.SOURCE_OR_TARGET_FOLDER.TargetFolder Then
      FolderName = CurrentFolder.FullNameTarget
      With CurrentFolder

        DummyIndex = AddEntryInCollection(.PrimaryKey, .ShortNameTarget, .RelativeFolderName,
                                          SynchronizationResult.SYNC_RESULT_ACTION.DeleteTargetFolder, "",
                                        0, 0, Nothing, Nothing, .SourceIsSymBolicLinkOrJunction,
                                          .TargetIsSymBolicLinkOrJunction,
                                          SynchronizationResult.SOURCE_OR_TARGET_FOLDER.TargetFolder,
                                          -1,
                                          True,
                                          .FolderIconIndex,
                                          .FolderSelectedIconIndex,
                                          False,
                                          .FolderExistsInSource,
                                          .FolderExistsInTarget)
      End With
    End If

    ' In simulation nothing is touched on disk: the folder is counted as deleted and True is
    ' returned without any emptiness check.
    If CurrentSimulateOnly Then

      NumberOfFoldersDeleted = NumberOfFoldersDeleted + 1
      DeleteOneFolder = True
      If WriteToLogFile(True) Then
        StandardLogFileWriter.WriteLine(" " & GetResourceString("Message0135", FolderName, Nothing, Nothing))
      End If

    Else

      Dim DeleteWasSuccessful As Boolean = False
      Dim LoopCounter As Integer

      Dim FolderIsReady As Boolean = False

      Dim ErrorMessage As String = ""

      Try

        '
        ' Check if folder to be deleted is empty.
        ' If not loop a while until folder is ready. Last loop is after 1 Second.
        '

        LoopCounter = 1

        ' LoopCounter runs from 1 to 10, with one check per pass; after the tenth failed check it
        ' becomes 11, and the loop ends with FolderIsReady still False, after about ten 100 ms
        ' pauses.
        While Not (FolderIsReady Or LoopCounter > 10)
          FolderIsReady = ReadFolderData.FolderIsEmpty(FolderName)

          If Not FolderIsReady Then
            Threading.Thread.Sleep(100)
            LoopCounter = LoopCounter + 1
          End If
        End While

        ' Only an empty folder is deleted; a folder that still holds entries after the wait gets
        ' the Message0091 red note but no entry in the error list, and the function returns False.
        If FolderIsReady Then
          ' DeleteNamedFolder reports failure through ErrorMessage instead of throwing; that text,
          ' without its trailing dot, goes both into the row's message and into the rule's error
          ' list.
          DeleteWasSuccessful = DeleteNamedFolder(FolderName, ErrorMessage)
          If DeleteWasSuccessful Then
          Else
            SetMessageAndColorOfLastEntry(GetResourceString("Message0089",
                                                            MessageWithoutDot(ErrorMessage), Nothing, Nothing),
                                          "Red")

            AddErrorMessage(CurrentRule.RuleNumber,
                            GetResourceString("Message0090",
                                              FolderName,
                                              MessageWithoutDot(ErrorMessage), Nothing))
          End If
        Else
          SetMessageAndColorOfLastEntry(GetResourceString("Message0091", Nothing, Nothing, Nothing), "Red")
        End If

      Catch ex As System.Exception

        ' An exception counts as success when the folder no longer exists, so a folder that
        ' vanished between the emptiness check and the delete is still counted as deleted.
        If FolderExists(FolderName, False, Nothing) = False Then
          ' Folder must be deleted by intermediate process
          DeleteWasSuccessful = True
        Else
          ErrorMessage = ex.Message

          SetMessageAndColorOfLastEntry(GetResourceString("Message0089",
                                                          MessageWithoutDot(ErrorMessage), Nothing, Nothing),
                                       "Red")

          AddErrorMessage(CurrentRule.RuleNumber,
                          GetResourceString("Message0090",
                                            FolderName,
                                            MessageWithoutDot(ErrorMessage), Nothing))
        End If
      End Try

      ' On success the counter is raised, and the folder's relative name is removed from both the
      ' source and the target database, whichever side was deleted.
      If DeleteWasSuccessful Then

        DeleteOneFolder = True
        NumberOfFoldersDeleted = NumberOfFoldersDeleted + 1

        If UseSyncDatabase(CurrentRule) = True Then
          CurrentSyncDatabase.RemoveFolderFromSourceDatabase(CurrentFolder.RelativeFolderName)
          CurrentSyncDatabase.RemoveFolderFromTargetDatabase(CurrentFolder.RelativeFolderName)
        End If

        ' Sets the row's message to empty and its colour to green once the deletion is confirmed.
        SetMessageAndColorOfLastEntry("", "Green")
        If WriteToLogFile(True) Then
          StandardLogFileWriter.WriteLine(" " & GetResourceString("Message0138", FolderName, Nothing, Nothing))
        End If
      End If
    End If

  End Function

  '
  ' Vergrössert die Liste mit Fehlern 
  '

  Public Sub AddErrorMessage(ByVal RuleNumber As String, ByVal ErrorMessage As String)

    Dim PaddedRuleNumber As String

    ' The rule number is padded to ten characters so messages line up in a column; e.g. "7"
    ' becomes "7" followed by nine spaces, and a number longer than ten characters is kept whole.
    PaddedRuleNumber = RuleNumber.PadRight(10, " "c)

    ErrorMessage = PaddedRuleNumber & ErrorMessage

    pFoundErrors.Add(ErrorMessage)

  End Sub

  '
  ' Aufzeichnung in der Ergebnisliste des Vergleichs 
  '

  Public Sub AddConflictMessage(ByVal RuleNumber As String, ByVal ConflictMessage As String)

    Dim PaddedRuleNumber As String
    Dim ConflictMessageT As String

    PaddedRuleNumber = RuleNumber.PadRight(10, " "c)
    ' Same ten-character padding as AddErrorMessage, but the line goes into FoundConflicts instead
    ' of the error list.
    ConflictMessageT = PaddedRuleNumber & ConflictMessage

    FoundConflicts.Add(ConflictMessageT)

  End Sub

  ''' <summary>
  ''' True only when the rule's last recorded error is a full disk, a lost network or a destination
  ''' folder that is no longer available; every other error kind gives False.
  ''' </summary>
  Private Function BlockingErrorFoundForThisRule() As Boolean

    If CurrentRule.LastFoundError = COPY_MOVE_FILE_ERROR.DiskIsFull Or
       CurrentRule.LastFoundError = COPY_MOVE_FILE_ERROR.NetworkNoLongerAvailable Or
       CurrentRule.LastFoundError = COPY_MOVE_FILE_ERROR.DestinationFolderNoLongerAvailable Then
      BlockingErrorFoundForThisRule = True
    Else
      BlockingErrorFoundForThisRule = False
    End If
  End Function

  ''' <summary>
  ''' Narrower than BlockingErrorFoundForThisRule: only the full-disk case returns True.
  ''' </summary>
  Private Function DiskIsFullForThisRule() As Boolean

    If CurrentRule.LastFoundError = COPY_MOVE_FILE_ERROR.DiskIsFull Then
      DiskIsFullForThisRule = True
    Else
      DiskIsFullForThisRule = False
    End If
  End Function

  '
  ' Dient dazu den Prozess, der z.Zt. läuft, zu stoppen.
  ' Damit z.Zt. laufende Dateikopien nicht mitten drin abbrechen, dürfen Dateikopien 
  ' nur zwischen Dateien geprüft werden, Ist der Prozess z.B. beim kopieren einer 
  ' Datei, so kann er gestoppt werden wenn die Datei fertig kopiert wurde.

  Private Function StopCurrentProcess() As Boolean

    ' Cancellation is only polled, never forced: a pending request makes this return True and also
    ' sets the status bar text to the Message0031 resource.
    If CurrentWorker.CancellationPending Then
      StatusBarText = GetResourceString("Message0031", Nothing, Nothing, Nothing)
      StopCurrentProcess = True
    Else
      StopCurrentProcess = False
    End If

  End Function

  ''' <summary>
  ''' The six actions listed here are the only ones treated as conflicts;
  ''' GetResourceKeyForSyncAction uses this test to pick conflict keys before it looks at the
  ''' Scanning flag.
  ''' </summary>
  Public Function ResultActionIsConflict(ByVal Action As SynchronizationResult.SYNC_RESULT_ACTION) As Boolean

    If Action = SynchronizationResult.SYNC_RESULT_ACTION.ConflictBothFilesAdded Or
       Action = SynchronizationResult.SYNC_RESULT_ACTION.ConflictBothFilesChanged Or
       Action = SynchronizationResult.SYNC_RESULT_ACTION.ConflictSourceChangedTargetDeletedOrRenamed Or
       Action = SynchronizationResult.SYNC_RESULT_ACTION.ConflictSourceDeletedOrRenamedTargetChanged Or
       Action = SynchronizationResult.SYNC_RESULT_ACTION.ConflictTargetNewerThanSource Or
       Action = SynchronizationResult.SYNC_RESULT_ACTION.ConflictJunctionDifference Then

      ResultActionIsConflict = True
    Else
      ResultActionIsConflict = False
    End If

  End Function

  '
  ' Get resource key for given Plan action.
  '

  Public Function GetResourceKeyForSyncAction(ByVal SyncAction As SynchronizationResult.SYNC_RESULT_ACTION,
                                              ByVal Scanning As Boolean) As String

    Dim ResourceKey As String

    ResourceKey = ""

    ' Conflict actions get the same key whether scanning or synchronizing; every other action has
    ' one key for the scan and another for the run, except NoAction, which maps to Message0048 in
    ' both. Actions not listed in any branch return an empty string.
    If ResultActionIsConflict(SyncAction) Then
      Select Case SyncAction
        Case SynchronizationResult.SYNC_RESULT_ACTION.ConflictJunctionDifference

          ResourceKey = "Message0207"

        Case SynchronizationResult.SYNC_RESULT_ACTION.ConflictBothFilesAdded

          ResourceKey = "Message0096"

        Case SynchronizationResult.SYNC_RESULT_ACTION.ConflictBothFilesChanged

          ResourceKey = "Message0095"

        Case SynchronizationResult.SYNC_RESULT_ACTION.ConflictSourceChangedTargetDeletedOrRenamed

          ResourceKey = "Message0092"

        Case SynchronizationResult.SYNC_RESULT_ACTION.ConflictSourceDeletedOrRenamedTargetChanged

          ResourceKey = "Message0093"

        Case SynchronizationResult.SYNC_RESULT_ACTION.ConflictTargetNewerThanSource

          ResourceKey = "Message0094"

      End Select ' File action
    ElseIf Scanning Then
      ' Scan-phase keys, used when Scanning is True.
      Select Case SyncAction
        Case SynchronizationResult.SYNC_RESULT_ACTION.NoAction

          ResourceKey = "Message0048"

        Case SynchronizationResult.SYNC_RESULT_ACTION.CreateSourceFile

          ResourceKey = "Message0127"

        Case SynchronizationResult.SYNC_RESULT_ACTION.CreateSourceFileWithMove

          ResourceKey = "Message0109"

        Case SynchronizationResult.SYNC_RESULT_ACTION.CreateSourceFolder

          ResourceKey = "Message0080"

        Case SynchronizationResult.SYNC_RESULT_ACTION.CreateTargetFile

          ResourceKey = "Message0125"

        Case SynchronizationResult.SYNC_RESULT_ACTION.CreateTargetFileWithMove

          ResourceKey = "Message0103"

        Case SynchronizationResult.SYNC_RESULT_ACTION.CreateTargetFolder

          ResourceKey = "Message0081"

        Case SynchronizationResult.SYNC_RESULT_ACTION.DeleteSourceFile

          ResourceKey = "Message0118"

        Case SynchronizationResult.SYNC_RESULT_ACTION.DeleteSourceFileWithMove

          ResourceKey = "Message0111"

        Case SynchronizationResult.SYNC_RESULT_ACTION.DeleteSourceFolder

          ResourceKey = "Message0133"

        Case SynchronizationResult.SYNC_RESULT_ACTION.DeleteTargetFile

          ResourceKey = "Message0119"

        Case SynchronizationResult.SYNC_RESULT_ACTION.DeleteTargetFileWithMove

          ResourceKey = "Message0104"

        Case SynchronizationResult.SYNC_RESULT_ACTION.DeleteTargetFolder

          ResourceKey = "Message0134"

        Case SynchronizationResult.SYNC_RESULT_ACTION.SyncFileFromSourceToTarget

          ResourceKey = "Message0126"

        Case SynchronizationResult.SYNC_RESULT_ACTION.SyncFileFromTargetToSource

          ResourceKey = "Message0128"

      End Select ' File action
    Else
      ' Execution-phase keys, used when Scanning is False; e.g. DeleteTargetFile gives Message0119
      ' while scanning but Message0120 here.
      Select Case SyncAction
        Case SynchronizationResult.SYNC_RESULT_ACTION.NoAction

          ResourceKey = "Message0048"

        Case SynchronizationResult.SYNC_RESULT_ACTION.CreateSourceFile

          ResourceKey = "Message0131"

        Case SynchronizationResult.SYNC_RESULT_ACTION.CreateSourceFileWithMove

          ResourceKey = "Message0110"

        Case SynchronizationResult.SYNC_RESULT_ACTION.CreateSourceFolder

          ResourceKey = "Message0082"

        Case SynchronizationResult.SYNC_RESULT_ACTION.CreateTargetFile

          ResourceKey = "Message0129"

        Case SynchronizationResult.SYNC_RESULT_ACTION.CreateTargetFileWithMove

          ResourceKey = "Message0106"

        Case SynchronizationResult.SYNC_RESULT_ACTION.CreateTargetFolder

          ResourceKey = "Message0083"

        Case SynchronizationResult.SYNC_RESULT_ACTION.DeleteSourceFile

          ResourceKey = "Message0121"

        Case SynchronizationResult.SYNC_RESULT_ACTION.DeleteSourceFileWithMove

          ResourceKey = "Message0113"

        Case SynchronizationResult.SYNC_RESULT_ACTION.DeleteSourceFolder

          ResourceKey = "Message0136"

        Case SynchronizationResult.SYNC_RESULT_ACTION.DeleteTargetFile

          ResourceKey = "Message0120"

        Case SynchronizationResult.SYNC_RESULT_ACTION.DeleteTargetFileWithMove

          ResourceKey = "Message0108"

        Case SynchronizationResult.SYNC_RESULT_ACTION.DeleteTargetFolder

          ResourceKey = "Message0137"

        Case SynchronizationResult.SYNC_RESULT_ACTION.SyncFileFromSourceToTarget

          ResourceKey = "Message0130"

        Case SynchronizationResult.SYNC_RESULT_ACTION.SyncFileFromTargetToSource

          ResourceKey = "Message0132"

      End Select ' File action
    End If

    Return ResourceKey

  End Function

  ''' <summary>
  ''' Merges the temporary log into the main log: the new text is placed before the existing
  ''' content, so the newest run comes first, and the result is cut from the end when it exceeds the
  ''' configured size. Any failure to read, create, unlock or open the file ends the merge silently
  ''' without raising an error.
  ''' </summary>
  Private Sub CopyTempLogFileToSyncFoldersLogFile()

    Dim LogFileData As StreamWriter
    Dim FullFileNameLogFile As String

    ' A non-empty alternative log file name takes precedence over the standard one.
    If pCurrentOptions.FullFileNameAlternativeLogFile > "" Then
      FullFileNameLogFile = pCurrentOptions.FullFileNameAlternativeLogFile
    Else
      FullFileNameLogFile = pCurrentOptions.FullFileNameLogFile
    End If

    Dim StreamReaderForRead As StreamReader
    Dim TmpLogFileText As String
    Dim ReadValue As String
    Try
      ' The whole temporary log is read into memory first; if it cannot be read, nothing else
      ' happens.
      StreamReaderForRead = New StreamReader(FullFileNameTmpLogFile)
      TmpLogFileText = StreamReaderForRead.ReadToEnd()
      StreamReaderForRead.Close()
    Catch ex As System.Exception
      Exit Sub
    End Try

    Dim FileSizeReached As Boolean = False

    ' Bereitet vor, um Attribute zu lesen und zu ändern.

    Dim LastPositionOfBigger As Integer
    Dim StringPosition As Integer

    Dim WaitWhileFileIsLocked As Integer
    Dim FileAttributesFullFileNameLogFile As System.IO.FileAttributes

    ' A missing main log is created empty so that its attributes and length can be read below.
    If Not FileExists(FullFileNameLogFile) Then
      Try
        LogFileData = New StreamWriter(FullFileNameLogFile)
        LogFileData.Close()
      Catch ex As System.Exception
        Exit Sub
      End Try

    End If

    Try
      FileAttributesFullFileNameLogFile = System.IO.File.GetAttributes(FullFileNameLogFile)
      ' The read-only flag is removed for the write, and the original attributes saved in
      ' FileAttributesFullFileNameLogFile are put back at the end. Subtracting the flag works here
      ' because the And test has just shown the bit is set.
      If (FileAttributesFullFileNameLogFile And IO.FileAttributes.ReadOnly) > 0 Then
        System.IO.File.SetAttributes(FullFileNameLogFile, FileAttributesFullFileNameLogFile - System.IO.FileAttributes.ReadOnly) ' Disable the readonly attribute
      End If
    Catch ex As System.Exception
      Exit Sub
    End Try

    If FileExists(FullFileNameTmpLogFile) Then

      ' Compares the two file lengths together against MaxLogFileSize megabytes; e.g. a setting of
      ' 2 gives 2 * 1024 * 1024 = 2,097,152. The trimming loop runs only when this limit is
      ' exceeded.
      If GetFileLength(FullFileNameLogFile) + GetFileLength(FullFileNameTmpLogFile) > pCurrentOptions.MaxLogFileSize * 1024 * 1024 Then
        FileSizeReached = True
      End If

      WaitWhileFileIsLocked = 0
      ' Waits for up to 200 checks, 2 ms apart, roughly 0.4 s plus the time the checks take, for
      ' the file to be released. If the count reaches 200, the merge is skipped entirely.
      While FileIsLocked(FullFileNameLogFile) And WaitWhileFileIsLocked < 200

        Threading.Thread.Sleep(2)
        WaitWhileFileIsLocked = WaitWhileFileIsLocked + 1

      End While

      If WaitWhileFileIsLocked <> 200 Then

        Dim StreamReader = New StreamReader(FullFileNameLogFile)

        ReadValue = StreamReader.ReadToEnd()
        StreamReader.Close()

        Try
          ' Opening with append False truncates the file, so the writer may only be created after
          ' the old content has been read into ReadValue.
          LogFileData = New StreamWriter(FullFileNameLogFile, False)
        Catch ex As System.Exception
          Exit Sub
        End Try

        ' Prepending puts the temporary log's entries ahead of the older ones.
        ReadValue = TmpLogFileText & ReadValue

        ' Limit the file to a maximum length.
        If FileSizeReached Then

          ' Trimming compares the string length in characters with the limit. Each pass searches
          ' backwards for the last ">" and cuts the text just before it, dropping the tail entry
          ' by entry.
          While Len(ReadValue) > pCurrentOptions.MaxLogFileSize * 1024 * 1024

            LastPositionOfBigger = 0
            StringPosition = Len(ReadValue)

            While StringPosition >= 1

              'Attention: Time data also contains > characters!

              If Mid(ReadValue, StringPosition, 1) = ">" Then
                LastPositionOfBigger = StringPosition
                Exit While
              End If

              StringPosition = StringPosition - 1

            End While

            ' A cut is made only when the ">" lies past position 1 and more than ten characters
            ' beyond the new text; e.g. with 500 characters of new text, a last ">" at 400 fails
            ' 400 > 510, so the loop ends and the freshly added entries are never removed, even
            ' while the limit is still exceeded.
            If LastPositionOfBigger > 1 And LastPositionOfBigger > Len(TmpLogFileText) + 10 Then

              ReadValue = Mid(ReadValue, 1, LastPositionOfBigger - 1)

            Else

              Exit While

            End If
          End While
        End If

        Try
          ' The Finally block closes the writer whether or not the write succeeded.
          LogFileData.Write(ReadValue)
        Catch ex As System.Exception
          Exit Sub
        Finally
          LogFileData.Close()
        End Try

        Try
          ' Restores the attributes read before the merge, including any read-only flag removed
          ' above; a failure here is ignored.
          System.IO.File.SetAttributes(FullFileNameLogFile, FileAttributesFullFileNameLogFile)
        Catch ex As System.Exception
        End Try

      End If

    End If

  End Sub


  ''' <summary>
  ''' Checks in order that logging is on at all, that it is allowed for the current phase (scan when
  ''' CurrentSimulateOnly is set, otherwise synchronization), and, for detailed lines, that the
  ''' results-and-errors-only option is off. DeleteOneFolder passes True, so its lines are dropped
  ''' when only results and errors are logged.
  ''' </summary>
  Private Function WriteToLogFile(ByVal ThisInfoIsDetailedInfo As Boolean) As Boolean

    ' Logging not enabled at all
    If pCurrentOptions.LoggingEnabled <> ActiveStatus.Enabled Then

      WriteToLogFile = False

      ' Logging not enabled in current mode (Scan or synching)

    ElseIf CurrentSimulateOnly And Not pCurrentOptions.LogDuringScanning = ActiveStatus.Enabled Then

      WriteToLogFile = False

    ElseIf Not CurrentSimulateOnly And Not pCurrentOptions.LogDuringSynchronization = ActiveStatus.Enabled Then

      WriteToLogFile = False

    ElseIf pCurrentOptions.LogResultsAndErrorsOnly = ActiveStatus.Enabled And ThisInfoIsDetailedInfo Then

      WriteToLogFile = False

    Else

      WriteToLogFile = True

    End If

  End Function

  '
  ' Führt Vor- bzw. Nachfolgende Befehle aus und wartet auf das Ende des letzen Befehles.
  '

  Friend Sub ExecuteCommand(ByVal iCommand As String, Optional ByVal BeforeSync As Boolean = False)

    ' The command text runs through cmd.exe /C in a hidden window without shell execute, so
    ' built-in commands and redirection in the text work as they would at a command prompt; no
    ' output is captured.
    Dim ProcessCommand As New Process()
    Dim ProcessStartInfo As New ProcessStartInfo()

    ProcessStartInfo.WindowStyle = ProcessWindowStyle.Hidden
    ProcessStartInfo.FileName = "cmd.exe"
    ProcessStartInfo.Arguments = "/C " & iCommand
    ProcessStartInfo.UseShellExecute = False
    ProcessStartInfo.CreateNoWindow = True
    ProcessStartInfo.RedirectStandardError = False

    ProcessCommand.StartInfo = ProcessStartInfo

    ' The status bar names the rule and shows whether the pre-sync or post-sync command is
    ' running, as chosen by BeforeSync.
    If BeforeSync Then
      StatusBarText = GetResourceString("Message0195", CurrentRule.RuleNumber, Nothing, Nothing)
    Else
      StatusBarText = GetResourceString("Message0196", CurrentRule.RuleNumber, Nothing, Nothing)
    End If

    ProcessCommand.Start()

    ' When the rule asks to wait, the loop polls every millisecond until the process exits. A
    ' cancellation request ends the wait, but this code does not terminate the started process;
    ' Dispose only releases the Process object.
    If CurrentRule.WaitUntilCommandIsReady Then
      While Not ProcessCommand.HasExited
        System.Threading.Thread.Sleep(1) ' So, the OS can give some more time to our process

        If StopCurrentProcess() Then
          Exit While
        End If

      End While
    End If
    ProcessCommand.Dispose()

  End Sub

  '
  ' Store hash in database, when appropriate.
  '

  Private Function StoreHashInDatabase() As Boolean

    StoreHashInDatabase = False

    ' True only when the rule uses a sync database, has the Synchronize sync type and compares
    ' files by content; in every other setup no hash is stored.
    If UseSyncDatabase(CurrentRule) And CurrentRule.SyncType = SYNC_TYPE.Synchronize Then

      If CurrentRule.CompareFilesBy = COMPARE_FILE_OPTIONS.ByContent Then

        StoreHashInDatabase = True

      End If
    End If

  End Function

  '
  ' Get the hash for a file
  '

  Private Function GetSHA1HashForFile(ByVal iFileName As String) As String
    Dim HashValue As String
    Dim ErrorMessage As String

    HashValue = ""
    ErrorMessage = ""
    ' Returns an empty string on failure and adds the hash routine's error text to the rule's
    ' error list.
    GetSHA1HashForFile = ""

    If Hashing.GetHashOfFile(iFileName, Hashing.HashTypes.SHA1, HashValue, ErrorMessage, CurrentWorker) Then

      GetSHA1HashForFile = HashValue

    Else
      AddErrorMessage(CurrentRule.RuleNumber, ErrorMessage)
    End If

  End Function

  '
  ' Dauer der Bearbeitung einer Datei
  '

  Private SynchronizingFileInCopyRoutine As Boolean

  ''' <summary>
  ''' Started and stopped around each copy or move without being reset here, so it adds up transfer
  ''' time across files, because Stopwatch.Start resumes from the previous elapsed value.
  ''' </summary>
  Private CopyingProgressStopWatch As Stopwatch

  ''' <summary>
  ''' Moves a file with Win32 MoveFileWithProgress, using the same CopyProgress callback as copies,
  ''' and retries with FileInfo.MoveTo if that fails. Returns True when either attempt succeeds; on
  ''' failure ErrorMessage and ErrorType describe the problem, and after a cancel neither is
  ''' changed.
  ''' </summary>
  Private Function MoveFileWithProgressInfo(ByVal iFromFile As String, ByVal iToFile As String,
                                            ByRef ErrorMessage As String, ByRef ErrorType As COPY_MOVE_FILE_ERROR
                                            ) As Boolean

    Dim MoveResult As Long
    Dim lpProgressRoutine As CopyProgressRoutine
    Dim FromFile As String
    Dim ToFile As String

    lpProgressRoutine = AddressOf CopyProgress
    ' Marks the transfer as a move; CopyFileWithProgressInfo sets the same flag to True.
    SynchronizingFileInCopyRoutine = False

    ' Only the Win32 call uses the converted names; the fallback below works with the original
    ' names.
    FromFile = ConvertToUnicodeName(iFromFile)
    ToFile = ConvertToUnicodeName(iToFile)

    MoveFileWithProgressInfo = False

    CopyingProgressStopWatch.Start()

    ' A non-zero result means success; the API calls the progress routine while the move runs.
    MoveResult = MoveFileWithProgress(FromFile,
                                        ToFile,
                                        lpProgressRoutine,
                                        0,
                                        2)

    CopyingProgressStopWatch.Stop()

    If MoveResult <> 0 Then ' Move succeeded

      MoveFileWithProgressInfo = True
    Else ' Error, move is failed

      ' No retry is made after a cancel, so a stopped run does not start a second move attempt.
      If Not StopCurrentProcess() Then
        ' Move failed, so try again with FileInfo.MoveTo.
        Dim win32ErrorCodeSource As Integer = Marshal.GetLastWin32Error()

        ' The Win32 error has already been read before this retry, because later calls can
        ' overwrite the thread's last-error value.
        Try
          Dim sourceInfo As FileInfo = New FileInfo(iFromFile)
          ErrorMessage = ""

          sourceInfo.MoveTo(iToFile)
          MoveFileWithProgressInfo = True

        Catch ex As System.Exception
          ' Errormessage from MoveTo operation may be wrong or missing.

          MoveFileWithProgressInfo = False

          ' For a PathTooLongException, the message of the first Win32 error is used along with
          ' its code.
          If TypeOf ex Is PathTooLongException Then

            ErrorMessage = (New Win32Exception(win32ErrorCodeSource)).Message

          Else

            ErrorMessage = ex.Message
            ' Otherwise the Win32 code is taken from the exception's HRESULT by keeping its low 16
            ' bits; e.g. 0x80070020 And 0xFFFF gives 0x20, which is 32.
            win32ErrorCodeSource = Marshal.GetHRForException(ex) And ((1 << 16) - 1)

          End If

          ' The numeric code and the target's folder path are mapped to a COPY_MOVE_FILE_ERROR
          ' kind.
          ErrorType = GetErrorTypeForCopyOrMoveFile(win32ErrorCodeSource,
                                                    GetPathFromFileOrFolderName(iToFile))

        End Try
      End If
    End If

  End Function

  ''' <summary>
  ''' Source path of the copy in progress, set by CopyFileWithProgressInfo.
  ''' </summary>
  Private FileCurrentlyMovingOrCopying As String
  ''' <summary>
  ''' Snapshot of TotalNumberBytesSynchronized taken before a copy and written back after it, so any
  ''' change made to the total during the copy is undone.
  ''' </summary>
  Private SaveTotalNumberBytesSynchronized As Long


  ' Change attributes and dates of a synchronized folder.
  ' Depending on options, change dates or attributes, or both.

  Private Sub SetAttributesAndDatesOfSynchronizedFolder(ByVal FolderName As String,
                                                        ByVal ftCreationTimeFolderFrom As Win32API.FILETIME,
                                                        ByVal ftLastWriteTimeFolderFrom As Win32API.FILETIME,
                                                        ByVal ftLastAccessTimeFolderFrom As Win32API.FILETIME,
                                                        ByVal AttributesFolderFrom As IO.FileAttributes,
                                                        ByVal ftCreationTimeFolderTo As Win32API.FILETIME,
                                                        ByVal ftLastWriteTimeFolderTo As Win32API.FILETIME,
                                                        ByVal ftLastAccessTimeFolderTo As Win32API.FILETIME,
                                                        ByVal AttributesFolderTo As IO.FileAttributes
                                                        )

    Dim AttributesTarget As IO.FileAttributes
    Dim NewAttributesTo As IO.FileAttributes

    '
    ' Change dates of the folder, as far appropriate conditions apply.
    Dim TargetFolderDoesExistAlready As Boolean

    ' A creation FILETIME with both halves 0 is taken to mean the target folder did not exist
    ' before, so its dates are then always set from the source.
    TargetFolderDoesExistAlready = Not (ftCreationTimeFolderTo.dwHighDateTime = 0 And
                                        ftCreationTimeFolderTo.dwLowDateTime = 0)

    ' Dates are written only when folder date syncing is on or the folder is new, and only if the
    ' creation or last-write time differs; the last access time is passed as Nothing.
    If CurrentRule.SynchronizeFolderDates Or
       Not TargetFolderDoesExistAlready Then
      If (Not FileDatesDoMatch(ftCreationTimeFolderFrom,
                               ftCreationTimeFolderTo) Or
          Not FileDatesDoMatch(ftLastWriteTimeFolderFrom,
                               ftLastWriteTimeFolderTo)
         ) Then

        SetFolderTimes(FolderName, ftCreationTimeFolderFrom,
                       Nothing, ftLastWriteTimeFolderFrom)

      End If
    End If

    ' Change attributes of the folder.

    If Not TargetFolderDoesExistAlready Then

      ' Get the current attributes.
      AttributesTarget = GetFolderAttributes(FolderName)
    Else

      ' For an existing folder the caller's attribute value is used; for a new one the attributes
      ' are read from disk, since the passed value belongs to no folder.
      AttributesTarget = AttributesFolderTo
    End If

    '
    ' Construct new attributes    
    If CurrentRule.SynchronizeFolderAttributes Then

      ' Desired attributes: the source's when attribute syncing is on; otherwise plain Directory
      ' for a new folder, or the existing value, which makes the comparison below equal and skips
      ' the write.
      NewAttributesTo = AttributesFolderFrom

    Else

      If TargetFolderDoesExistAlready = False Then

        NewAttributesTo = FileAttributes.Directory
      Else

        NewAttributesTo = AttributesFolderTo
      End If
    End If

    '
    ' Are they different?
    If AttributesTarget <> NewAttributesTo Then

      ' Only ReadOnly, Hidden and System differences cause a write; e.g. a folder that differs
      ' only in Archive keeps its attributes. When a write happens, the full desired value is set,
      ' not only those three bits.
      If ((AttributesTarget And FileAttributes.ReadOnly) <>
          (NewAttributesTo And FileAttributes.ReadOnly)) Or
         ((AttributesTarget And FileAttributes.Hidden) <>
          (NewAttributesTo And FileAttributes.Hidden)) Or
         ((AttributesTarget And FileAttributes.System) <>
          (NewAttributesTo And FileAttributes.System)) Then

        ' Set attributes.
        Win32API.SetFileAttributes(ConvertToUnicodeName(FolderName), NewAttributesTo)
      End If
    End If

  End Sub

  '
  ' Change attributes and dates of a synchronized file.
  ' Observe options, if dates or attributes should be changed, or both.

  Private Sub SetAttributesAndDatesOfSynchronizedFile(ByVal FileName As String,
                                                      ByVal FileJustCopiedByWindows As Boolean,
                                                      ByVal ftCreationTimeFileFrom As Win32API.FILETIME,
                                                      ByVal ftLastAccessTimeFileFrom As Win32API.FILETIME,
                                                      ByVal AttributesFileFrom As IO.FileAttributes,
                                                      ByVal ftCreationTimeFileTo As Win32API.FILETIME,
                                                      ByVal ftLastAccessTimeFileTo As Win32API.FILETIME,
                                                      ByVal AttributesFileTo As IO.FileAttributes
                                                      )

    Dim FileAttributes As FileAttributes
    Dim NewFileAttributes As FileAttributes
    Dim FileCreationTime As Win32API.FILETIME
    Dim TargetFileDoesExistAlready As Boolean

    '
    ' First Change dates of the file
    TargetFileDoesExistAlready = Not (ftCreationTimeFileTo.dwHighDateTime = 0 And
                                      ftCreationTimeFileTo.dwLowDateTime = 0)

    ' Set dates of File.

    If CurrentRule.SynchronizeFileDates Or
       Not TargetFileDoesExistAlready Then

      ' Creation time to apply: the source's when date syncing is on or the file is new, otherwise
      ' the target's own.
      FileCreationTime = ftCreationTimeFileFrom

    Else

      FileCreationTime = ftCreationTimeFileTo
    End If

    If FileJustCopiedByWindows Then

      ' If file was just newly created by local windows command,
      ' only the CreationDate is valid, and this one was also transfered.

      SetFileTimes(FileName, FileCreationTime, Nothing, Nothing)

    Else

      ' For a file that was not just copied, the time is written only when it differs; with date
      ' syncing off on an existing file, the chosen time is the target's own, so nothing is
      ' written.
      If FileDatesDoMatch(FileCreationTime, ftCreationTimeFileTo) = False Then

        SetFileTimes(FileName, FileCreationTime, Nothing, Nothing)

      End If
    End If

    ' Change attributes of the file.

    If FileJustCopiedByWindows Then

      ' A freshly copied file is treated as already having the source's attributes, so those are
      ' the current value to compare against; otherwise the target's recorded attributes are.
      FileAttributes = AttributesFileFrom
    Else

      FileAttributes = AttributesFileTo

    End If

    ' -1 means "leave attributes alone". Sync on and not just copied gives the source's
    ' attributes; sync on and just copied keeps -1, as current and source already agree; sync off
    ' and just copied restores the old target's attributes, or Normal for a new file; sync off and
    ' not just copied keeps -1.
    NewFileAttributes = CType(-1, FileAttributes)

    If CurrentRule.SynchronizeFileAttributes Then

      If Not FileJustCopiedByWindows Then

        NewFileAttributes = AttributesFileFrom
      End If
    ElseIf FileJustCopiedByWindows Then

      If TargetFileDoesExistAlready Then

        NewFileAttributes = AttributesFileTo
      Else

        NewFileAttributes = IO.FileAttributes.Normal
      End If
    End If

    If NewFileAttributes <> CType(-1, FileAttributes) Then

      ' As for folders, only ReadOnly, Hidden and System differences trigger the Win32 call.
      If ((FileAttributes And IO.FileAttributes.ReadOnly) <>
          (NewFileAttributes And IO.FileAttributes.ReadOnly)) Or
         ((FileAttributes And IO.FileAttributes.Hidden) <>
          (NewFileAttributes And IO.FileAttributes.Hidden)) Or
         ((FileAttributes And IO.FileAttributes.System) <>
          (NewFileAttributes And IO.FileAttributes.System)) Then

        ' Set/remove attributes.
        Win32API.SetFileAttributes(ConvertToUnicodeName(FileName), NewFileAttributes)

      End If
    End If

  End Sub

  ''' <summary>
  ''' Copies a file with CopyFileEx and the CopyProgress callback, and falls back to FileInfo.CopyTo
  ''' when the Win32 copy fails and the run is not cancelled. Returns True when either attempt
  ''' succeeds; ErrorMessage is cleared at the start, and ErrorType is set only by the fallback's
  ''' failure path.
  ''' </summary>
  Private Function CopyFileWithProgressInfo(ByVal iFromFile As String, ByVal iToFile As String,
                                            ByVal LenOfFile As Long, ByRef ErrorMessage As String,
                                            ByRef ErrorType As COPY_MOVE_FILE_ERROR
                                            ) As Boolean
    Dim lpProgressRoutine As CopyProgressRoutine
    Dim CopyResult As Long
    ' 1048576 is 1024 * 1024, used for the 5 MB threshold below.
    Dim MB As Long = 1048576

    ErrorMessage = ""
    lpProgressRoutine = AddressOf CopyProgress

    CopyFileWithProgressInfo = False
    ' LogSpecial lines trace each step; the existence checks run only when technical logging is
    ' enabled.
    LogSpecial("CopyFileWithProgressInfo(...) to copy file " & iFromFile & " to file " & iToFile & ".")

    If pCurrentOptions.LoggingTechnicalDetailsEnabled Then
      LogSpecial("Check if file " & iFromFile & " exists. Result: " & FileExists(iFromFile).ToString & ".")
      LogSpecial("Check if file " & iToFile & " exists. Result: " & FileExists(iToFile).ToString & ".")
    End If

    ' Module state is reset for this copy: no slow-down, copy mode rather than move, and the
    ' source path being copied.
    SlowDownCopyProgress = False
    SynchronizingFileInCopyRoutine = True
    FileCurrentlyMovingOrCopying = iFromFile

    ' Convert full file name to Unicode to support long file names.

    Dim FromFile As String
    Dim ToFile As String

    FromFile = ConvertToUnicodeName(iFromFile)
    ToFile = ConvertToUnicodeName(iToFile)

    LogSpecial("File name " & iFromFile & " translated to file " & FromFile & ".")
    LogSpecial("File name " & iToFile & " translated to file " & ToFile & ".")

    ' The snapshot is restored at the end of the function, so changes made to
    ' TotalNumberBytesSynchronized during the copy do not remain, whether the copy succeeds or
    ' fails.
    SaveTotalNumberBytesSynchronized = TotalNumberBytesSynchronized

    ' Time the file copy.
    CopyingProgressStopWatch.Start()
    ' LogNewFileTransfer marks the copy with a Start entry and a Finish entry, both with 0.
    LogNewFileTransfer(0, TRANSFER_STATUS.Start)

    ' A buffered copy is used when unbuffered copying is off, the file is under 5 MB (5 *
    ' 1,048,576 = 5,242,880 bytes) or the system is Windows XP or older; e.g. a 4 MB file is
    ' always copied buffered.
    If pCurrentOptions.CopyFilesWithoutBuffering = False Or
       LenOfFile < 5 * MB Or GeneralLibrary.WindowsXPOrLower() Then

      ' Small files are copied with buffering
      LogSpecial("CopyFileEx(...) without COPY_FILE_NO_BUFFERING.")
      ' Both paths pass the same 2056 flags value; the unbuffered path only adds
      ' COPY_FILE_NO_BUFFERING to it.
      CopyResult = CopyFileEx(FromFile, ToFile, lpProgressRoutine, 0, 0, 2056)
    Else

      LogSpecial("CopyFileEx(...) with COPY_FILE_NO_BUFFERING.")

      ' Slowing down applies only to unbuffered copies in background mode with a speed limit
      ' strictly between 0 and 100.
      If pCurrentOptions.CopyFilesWithoutBuffering = True And
         pCurrentOptions.BackGroundProcessing And
         pCurrentOptions.FileCopySpeedLimitation > 0 And
         pCurrentOptions.FileCopySpeedLimitation < 100 Then

        SlowDownCopyProgress = True
      End If

      LogSpecial("SlowDownCopyProgress is " & SlowDownCopyProgress.ToString & ".")

      CopyResult = CopyFileEx(FromFile, ToFile, lpProgressRoutine, 0, 0,
                                  COPY_FILE_NO_BUFFERING Or 2056)
    End If

    LogNewFileTransfer(0, TRANSFER_STATUS.Finish)
    CopyingProgressStopWatch.Stop()

    ' CopyResult<>0 is valid for success.
    If CopyResult <> 0 Then   ' Successful

      LogSpecial("CopyResult is " & CopyResult.ToString & ", so successful.")
      CopyFileWithProgressInfo = True
    Else

      LogSpecial("CopyResult is " & CopyResult.ToString & ", so NOT successful.")

      If Not StopCurrentProcess() Then

        ' The error message of the copy operation is often wrong or insufficient.
        ' So we try the copy again with FileInfo.CopyTo, but we keep the error
        ' information of the first copy operation.

        Dim win32ErrorCodeSource As Integer

        ' Read at once, before the logging calls below can change the thread's last-error value.
        win32ErrorCodeSource = Marshal.GetLastWin32Error()

        LogSpecial("win32ErrorCode is " & win32ErrorCodeSource.ToString & ".")
        LogSpecial("win32ErrorMessage is " & (New Win32Exception(win32ErrorCodeSource)).Message & ".")

        ' Continue only when appropriate.

        Dim ContinueWithCopyFileCommand As Boolean = True

        ' When the source is a reparse point and the program runs without admin rights on a system
        ' newer than XP, no retry is made; ErrorMessage gets the first error's text and ErrorType
        ' stays unchanged.
        If Not pCurrentOptions.SyncFoldersIsRunningInAdminMode And Not GeneralLibrary.WindowsXPOrLower() Then

          If (SyncLibrary.GetFileAttributes(FromFile) And FileAttributes.ReparsePoint) <> 0 Then

            ' Without admin rights a fileinfocopy to a Reparse point will fail.
            ContinueWithCopyFileCommand = False
            ErrorMessage = (New Win32Exception(win32ErrorCodeSource)).Message

          End If
        End If

        If ContinueWithCopyFileCommand Then

          Try
            LogSpecial("Try to copy file with fInfo.CopyTo(...).")

            Dim sourceInfo As FileInfo = New FileInfo(iFromFile)
            ErrorMessage = ""

            ' Overwrite is True, so an existing target file is replaced.
            sourceInfo.CopyTo(iToFile, True)
            CopyFileWithProgressInfo = True
            LogSpecial("Copy file with fInfo.CopyTo(...) succeeded.")

          Catch ex As System.Exception

            ' Errormessage from copy operation may be wrong or missing.

            LogSpecial("Copy file with fInfo.CopyTo(...) failed with exception: " & ex.Message & ".")
            CopyFileWithProgressInfo = False

            If TypeOf ex Is PathTooLongException Then

              ErrorMessage = (New Win32Exception(win32ErrorCodeSource)).Message
              LogSpecial("PathTooLongException exception.")
            Else

              ErrorMessage = ex.Message
              ' Same HRESULT handling as in MoveFileWithProgressInfo: the low 16 bits give the
              ' Win32 code.
              win32ErrorCodeSource = Marshal.GetHRForException(ex) And ((1 << 16) - 1)
              LogSpecial("Normal exception and value of win32ErrorCode is set to " & win32ErrorCodeSource.ToString & ".")

            End If

            ErrorType = GetErrorTypeForCopyOrMoveFile(win32ErrorCodeSource,
                                                      GetPathFromFileOrFolderName(iToFile))
            LogSpecial("ErrorType is " & ErrorType.ToString & ".")
          End Try
        End If
      End If
    End If

    ' Restores the total saved before the copy, on every path through the function.
    TotalNumberBytesSynchronized = SaveTotalNumberBytesSynchronized

  End Function

End Module

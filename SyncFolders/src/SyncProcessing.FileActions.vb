Option Strict Off
Option Explicit On

Imports System.IO
Imports System.ComponentModel
Imports Microsoft.Win32
Imports Microsoft.Win32.TaskScheduler
Imports SyncFolders.SyncLibrary
Imports SyncFolders.SynchronizationResult
Imports SyncFolders.SyncDatabase

Partial Module SyncProcessing

  ''' <summary>
  ''' State shared by the functions of this module for the rule being processed. These functions
  ''' read it instead of taking it as parameters. The two totals grow with every deletion, simulated
  ''' ones included.
  ''' </summary>
  Private CurrentWorker As BackgroundWorker
  Private CurrentChangedFileActions As List(Of CHANGED_ACTION_DATA)
  Private TotalNumberOfFilesDeleted As Long
  Private TotalNumberBytesDeleted As Long

  '*************************************************************************************************************************
  '*************************************************************************************************************************
  '*************************************************************************************************************************
  '***** Start of block with functions for documenting results
  '*************************************************************************************************************************
  '*************************************************************************************************************************
  '*************************************************************************************************************************

  '''******************************************************************************************************************************
  ''' <summary>
  ''' DetermineFileAction- Determines what to do with the current file
  ''' </summary>
  ''' <param name="CurrentFile">File information for the current file</param>
  ''' <param name="MessageForStatus">The message to be shown in the status while comparing files</param>
  ''' <param name="ErrorMessage">Returns any error message (if available)</param>
  '''****************************************************************************************************************************** 
  Private Function DetermineFileAction(CurrentFile As ReadFolderData.FILE_INFORMATION,
                                       MessageForStatus As String,
                                       ByRef ConflictAction As SynchronizationResult.SYNC_RESULT_ACTION,
                                       ByRef ErrorMessage As String) As FILE_ACTION
    Dim Index As Integer
    Dim NewAction As SynchronizationResult.SYNC_RESULT_ACTION
    Dim FileTimeDifference As FILE_TIME_DIFFERENCE
    Dim FilesAreIdentical As Boolean
    Dim UserOverruledSyncDirective As Boolean
    Dim SourceAndTargetFileAreIdentical As Boolean

    ErrorMessage = ""

    ' Files already handled earlier in the run return at once, before any user override or rule is
    ' looked at.
    If CurrentFile.Action = FILE_ACTION.ActionAlreadyDone Then
      Return FILE_ACTION.ActionAlreadyDone
    End If

    ' The result is built by assigning to the function name. Branches that assign nothing keep
    ' NoActionRequired, and ConflictAction is written only when a conflict is returned; otherwise
    ' it keeps the caller's value.
    DetermineFileAction = FILE_ACTION.NoActionRequired
    UserOverruledSyncDirective = False

    'Check if the user has specified a change action for this file
    If ChangedActionListContains(CurrentChangedFileActions, CurrentRule.RuleNumber.ToString & "_" & CurrentFile.RelativeFileName, Index) Then
      NewAction = CurrentChangedFileActions(Index).NewAction
      'Determine the new action to be done for this file
      Select Case NewAction
        Case SYNC_RESULT_ACTION.CreateSourceFile
          DetermineFileAction = FILE_ACTION.SyncFileFromTargetToSource
          UserOverruledSyncDirective = True
        Case SYNC_RESULT_ACTION.CreateTargetFile
          DetermineFileAction = FILE_ACTION.SyncFileFromSourceToTarget
          UserOverruledSyncDirective = True
        Case SYNC_RESULT_ACTION.DeleteSourceFile
          DetermineFileAction = FILE_ACTION.DeleteSourceFile
          UserOverruledSyncDirective = True
        Case SYNC_RESULT_ACTION.DeleteTargetFile
          DetermineFileAction = FILE_ACTION.DeleteTargetFile
          UserOverruledSyncDirective = True
        Case SYNC_RESULT_ACTION.SyncFileFromSourceToTarget
          DetermineFileAction = FILE_ACTION.SyncFileFromSourceToTarget
          UserOverruledSyncDirective = True
        Case SYNC_RESULT_ACTION.SyncFileFromTargetToSource
          DetermineFileAction = FILE_ACTION.SyncFileFromTargetToSource
          UserOverruledSyncDirective = True
        Case SYNC_RESULT_ACTION.NoAction
          DetermineFileAction = FILE_ACTION.NoActionBecauseOfUserChoice
          UserOverruledSyncDirective = True
      End Select
    End If

    'Determine the new action to be done for this file based on SyncType
    'It is possible that the new action had been defined in the Note of the Changed Action list
    'So only if not defined, we will now determine what action to pick up
    If UserOverruledSyncDirective = False Then
      ' File is only in the source. When the rule syncs only files present in both folders,
      ' nothing is done. Copy and Backup copy it to the target, while Synchronize uses the sync
      ' database records to tell a new file from one deleted in the target.
      If CurrentFile.FileExistsInSource = True And CurrentFile.FileExistsInTarget = False Then

        'First check if the Rule specifies "SyncOnlyIfFileExistsInBothFolders". In that case, there is no
        'action
        If CurrentRule.SyncOnlyIfFileExistsInBothFolders = True Then
          DetermineFileAction = FILE_ACTION.NoActionBecauseFileDoesNotExistInBothFolders

        Else
          'Decide which action to take with a file that exists in the source but not in the target, depending on the sync type
          If CurrentRule.SyncType = SYNC_TYPE.Copy Or CurrentRule.SyncType = SYNC_TYPE.Backup Then
            DetermineFileAction = FILE_ACTION.SyncFileFromSourceToTarget

          ElseIf CurrentRule.SyncType = SYNC_TYPE.Synchronize Then
            ' The file was in both records at the last run and the target copy is now missing, so
            ' it was removed from the target. If the source is unchanged since then, the deletion
            ' is passed on by deleting the source. If the source has changed, the rule setting
            ' decides, and any other setting gives a conflict.
            If CurrentFile.FileExistsInSyncDatabaseSource = True And CurrentFile.FileExistsInSyncDatabaseTarget = True Then
              'File has been deleted from target
              Dim FileWasChanged As Boolean = False
              Dim HashValueInSource As String = ""
              ' A size change counts as a change without reading the file. The stored hash is
              ' compared only for content comparison and only when one was recorded; otherwise the
              ' dates decide. If hashing fails, ErrorMessage is filled and the file is skipped
              ' with NoActionBecauseOfError.
              If CurrentFile.SizeSourceInSyncDatabase <> CurrentFile.SizeSource Then
                FileWasChanged = True
              Else
                If CurrentRule.CompareFilesBy = COMPARE_FILE_OPTIONS.ByContent _
                    AndAlso CurrentFile.HashValueSourceInSyncDatabase <> "" Then
                  If Hashing.GetHashOfFile(CurrentFile.FullNameSource, Hashing.HashTypes.SHA1, HashValueInSource, ErrorMessage, CurrentWorker) = True Then
                    If HashValueInSource <> CurrentFile.HashValueSourceInSyncDatabase Then
                      FileWasChanged = True
                    End If
                  Else
                    DetermineFileAction = FILE_ACTION.NoActionBecauseOfError
                    Return DetermineFileAction
                  End If
                Else
                  If FileDatesDoMatch(CurrentFile.DateSource, CurrentFile.DateSourceInSyncDatabase) = False Then
                    FileWasChanged = True
                  End If
                End If
              End If

              If FileWasChanged = False Then
                DetermineFileAction = FILE_ACTION.DeleteSourceFile
              Else
                Select Case CurrentRule.ActionSourceFileChangedTargetFileDeleted
                  Case USER_FILE_ACTION.SyncFileFromSourceToTarget
                    DetermineFileAction = FILE_ACTION.SyncFileFromSourceToTarget
                  Case USER_FILE_ACTION.DeleteSourceFile
                    DetermineFileAction = FILE_ACTION.DeleteSourceFile
                  Case Else
                    DetermineFileAction = FILE_ACTION.ConflictFound
                    ConflictAction = SYNC_RESULT_ACTION.ConflictSourceChangedTargetDeletedOrRenamed
                End Select
              End If

            ElseIf CurrentFile.FileExistsInSyncDatabaseSource = False And CurrentFile.FileExistsInSyncDatabaseTarget = False Then
              'File has been added to Source
              'Silently replicate (copy) this file to the Target folder
              DetermineFileAction = FILE_ACTION.SyncFileFromSourceToTarget

            ElseIf CurrentFile.FileExistsInSyncDatabaseSource = False And CurrentFile.FileExistsInSyncDatabaseTarget = True Then
              'File has been added to Source, and deleted from Target
              'In the first round of synching with the database, we assume it has been added. So copy to the Target
              'For all other situations, we can only be sure if a file as been added or deleted if modification date exists
              'and is later than the last modification of the database
              DetermineFileAction = FILE_ACTION.SyncFileFromSourceToTarget

            ElseIf CurrentFile.FileExistsInSyncDatabaseSource = True And CurrentFile.FileExistsInSyncDatabaseTarget = False Then
              'File has been added to Source and changed on Source
              'In the first round of synching with the database, we assume it has been added. So copy to the Target
              'For all other situations, we can only be sure if a file as been added or deleted if modification date exists
              'and is later than the last modification of the database
              DetermineFileAction = FILE_ACTION.SyncFileFromSourceToTarget

            End If
          End If
        End If

      ElseIf CurrentFile.FileExistsInSource = False And CurrentFile.FileExistsInTarget = True Then

        'First check if the Rule specifies "SyncOnlyIfFileExistsInBothFolders". In that case, there is no
        'action
        If CurrentRule.SyncOnlyIfFileExistsInBothFolders = True Then
          DetermineFileAction = FILE_ACTION.NoActionBecauseFileDoesNotExistInBothFolders

        Else
          'Decide which action to take with a file that exists in the target but not in the source, depending on the sync type
          If CurrentRule.SyncType = SYNC_TYPE.Copy Then

          ElseIf CurrentRule.SyncType = SYNC_TYPE.Backup Then
            ' Backup keeps the target equal to the source, so files found only in the target are
            ' deleted. The empty Copy branch above leaves them alone with NoActionRequired.
            DetermineFileAction = FILE_ACTION.DeleteTargetFile

          ElseIf CurrentRule.SyncType = SYNC_TYPE.Synchronize Then
            ' This mirrors the source branch above: the file was removed from the source. If the
            ' target is unchanged since the last run, the target copy is deleted; otherwise the
            ' rule setting or a conflict applies.
            If CurrentFile.FileExistsInSyncDatabaseSource = True And CurrentFile.FileExistsInSyncDatabaseTarget = True Then
              'File has been deleted from source
              Dim FileWasChanged As Boolean = False
              Dim HashValueInTarget As String = ""
              If CurrentFile.SizeTargetInSyncDatabase <> CurrentFile.SizeTarget Then
                FileWasChanged = True
              Else
                If CurrentRule.CompareFilesBy = COMPARE_FILE_OPTIONS.ByContent _
                    AndAlso CurrentFile.HashValueTargetInSyncDatabase <> "" Then
                  If Hashing.GetHashOfFile(CurrentFile.FullNameTarget, Hashing.HashTypes.SHA1, HashValueInTarget, ErrorMessage, CurrentWorker) = True Then
                    If HashValueInTarget <> CurrentFile.HashValueTargetInSyncDatabase Then
                      FileWasChanged = True
                    End If
                  Else
                    DetermineFileAction = FILE_ACTION.NoActionBecauseOfError
                    Return DetermineFileAction
                  End If

                Else
                  If FileDatesDoMatch(CurrentFile.DateTarget, CurrentFile.DateTargetInSyncDatabase) = False Then
                    FileWasChanged = True
                  End If
                End If
              End If

              If FileWasChanged = False Then
                DetermineFileAction = FILE_ACTION.DeleteTargetFile
              Else
                Select Case CurrentRule.ActionSourceFileDeletedTargetFileChanged
                  Case USER_FILE_ACTION.SyncFileFromTargetToSource
                    DetermineFileAction = FILE_ACTION.SyncFileFromTargetToSource
                  Case USER_FILE_ACTION.DeleteTargetFile
                    DetermineFileAction = FILE_ACTION.DeleteTargetFile
                  Case Else
                    DetermineFileAction = FILE_ACTION.ConflictFound
                    ConflictAction = SYNC_RESULT_ACTION.ConflictSourceDeletedOrRenamedTargetChanged
                End Select
              End If

            ElseIf CurrentFile.FileExistsInSyncDatabaseSource = False And CurrentFile.FileExistsInSyncDatabaseTarget = False Then
              'File has been added to Target
              'Silently replicate (copy) this file to the Source folder
              DetermineFileAction = FILE_ACTION.SyncFileFromTargetToSource

            ElseIf CurrentFile.FileExistsInSyncDatabaseSource = False And CurrentFile.FileExistsInSyncDatabaseTarget = True Then
              'File has been added to Target
              'In the first round of synching with the database, we assume it has been added. So copy to the Source
              'For all other situations, we can only be sure if a file as been added or deleted if modification date exists
              'and is later than the last modification of the database
              DetermineFileAction = FILE_ACTION.SyncFileFromTargetToSource

            ElseIf CurrentFile.FileExistsInSyncDatabaseSource = True And CurrentFile.FileExistsInSyncDatabaseTarget = False Then
              'File has been added to Target
              'In the first round of synching with the database, we assume it has been added. So copy to the Source
              'For all other situations, we can only be sure if a file as been added or deleted if modification date exists
              'and is later than the last modification of the database
              DetermineFileAction = FILE_ACTION.SyncFileFromTargetToSource

            End If
          End If
        End If

      Else
        'Check first if files are identical
        SourceAndTargetFileAreIdentical = False
        'First compare dates
        If FileDatesDoMatch(CurrentFile.DateTarget, CurrentFile.DateSource) = True Then
          FileTimeDifference = FILE_TIME_DIFFERENCE.NoDifference
        Else
          ' Dates that do not match count as source newer when the source date is greater or
          ' equal. That case only arises when FileDatesDoMatch rejects equal times.
          If CurrentFile.DateSource >= CurrentFile.DateTarget Then
            FileTimeDifference = FILE_TIME_DIFFERENCE.SourceFileNewer
          Else
            FileTimeDifference = FILE_TIME_DIFFERENCE.TargetFileNewer
          End If
        End If

        ' BySize ignores dates and ByDate ignores sizes. In BySize mode two files with equal dates
        ' but different sizes still count as different, and Copy then copies the source.
        If CurrentRule.CompareFilesBy = COMPARE_FILE_OPTIONS.BySize Then
          SourceAndTargetFileAreIdentical = (CurrentFile.SizeSource = CurrentFile.SizeTarget)
        ElseIf CurrentRule.CompareFilesBy = COMPARE_FILE_OPTIONS.ByDateAndSize Then
          SourceAndTargetFileAreIdentical = ((CurrentFile.SizeSource = CurrentFile.SizeTarget) And (FileTimeDifference = FILE_TIME_DIFFERENCE.NoDifference))
        ElseIf CurrentRule.CompareFilesBy = COMPARE_FILE_OPTIONS.ByDate Then
          SourceAndTargetFileAreIdentical = (FileTimeDifference = FILE_TIME_DIFFERENCE.NoDifference)
        Else
          'Compare files by content
          SourceAndTargetFileAreIdentical = False
          ' A size difference settles the content comparison without reading either file. A False
          ' result from FilesAreEqual counts as a difference only when ErrorMessage is empty;
          ' otherwise the file is skipped as an error.
          If CurrentFile.SizeSource <> CurrentFile.SizeTarget Then
            SourceAndTargetFileAreIdentical = False
          Else
            FilesAreIdentical = FileCompare.FilesAreEqual(CurrentFile.FullNameSource, CurrentFile.FullNameTarget, CurrentFile.SizeSource, CurrentFile.SizeTarget, MessageForStatus, ErrorMessage, CurrentWorker)
            If FilesAreIdentical = False Then
              If ErrorMessage <> "" Then
                DetermineFileAction = FILE_ACTION.NoActionBecauseOfError
                Return DetermineFileAction
              End If
              SourceAndTargetFileAreIdentical = False
            Else
              SourceAndTargetFileAreIdentical = True
            End If
          End If
        End If

        'Decide what action to take if the file exists in both locations, depending on the SyncType
        If CurrentRule.SyncType = SYNC_TYPE.Copy Then
          If SourceAndTargetFileAreIdentical = False Then
            If FileTimeDifference <> FILE_TIME_DIFFERENCE.TargetFileNewer Then
              'For Copy, if file in target is older or equal age as source file, copy the source file to the target
              DetermineFileAction = FILE_ACTION.SyncFileFromSourceToTarget
            Else
              'Check what to do with files that are newer in the target than in the source
              If CurrentRule.CopyActionTargetFileNewerThanSourceFile <> USER_FILE_ACTION.SyncFileFromSourceToTarget Then
                ' Any setting other than SyncFileFromSourceToTarget turns a newer target into a
                ' conflict, so the newer target is never overwritten silently.
                DetermineFileAction = FILE_ACTION.ConflictFound
                ConflictAction = SYNC_RESULT_ACTION.ConflictTargetNewerThanSource
              Else
                DetermineFileAction = FILE_ACTION.SyncFileFromSourceToTarget
              End If
            End If
          End If

        ElseIf CurrentRule.SyncType = SYNC_TYPE.Backup Then
          ' A link or junction in the source replaces a plain file in the target only if
          ' IncludeNTFSJunctions is set. Otherwise the target file is deleted, so the backup holds
          ' no copy of it.
          If CurrentFile.SourceIsSymBolicLinkOrJunction = True Then
            If CurrentFile.TargetIsSymBolicLinkOrJunction = True Then
              If SourceAndTargetFileAreIdentical = False Then
                DetermineFileAction = FILE_ACTION.SyncFileFromSourceToTarget
              End If
            Else
              If CurrentRule.IncludeNTFSJunctions = True Then
                'Turn the Junction in the target into the same type as is in the source
                DetermineFileAction = FILE_ACTION.SyncFileFromSourceToTarget
              Else
                'Do not copy Junctions or Symbolic Links
                'If one of the files is NTFS, then delete the file in the target
                DetermineFileAction = FILE_ACTION.DeleteTargetFile
              End If
            End If
          Else
            If SourceAndTargetFileAreIdentical = False Then
              DetermineFileAction = FILE_ACTION.SyncFileFromSourceToTarget
            End If
          End If

        ElseIf CurrentRule.SyncType = SYNC_TYPE.Synchronize Then
          If SourceAndTargetFileAreIdentical = False Then
            ' Both files exist, differ, and were both recorded at the last run. Each side is
            ' checked against its own record, using size, then hash or date, to find which side
            ' changed.
            If CurrentFile.FileExistsInSyncDatabaseSource = True And CurrentFile.FileExistsInSyncDatabaseTarget = True Then
              Dim HashValueInSource As String = ""
              Dim FileWasChangedSource As Boolean = False
              Dim FileWasChangedTarget As Boolean = False

              If CurrentFile.FileExistsInSource = False Then
                'File does not exists in source, exists in target->was changed in target
                'No need to check if it has changed in source
                FileWasChangedSource = True
              Else
                If CurrentFile.SizeSourceInSyncDatabase <> CurrentFile.SizeSource Then
                  FileWasChangedSource = True
                Else
                  If CurrentRule.CompareFilesBy = COMPARE_FILE_OPTIONS.ByContent _
                      AndAlso CurrentFile.HashValueSourceInSyncDatabase <> "" Then
                    If Hashing.GetHashOfFile(CurrentFile.FullNameSource, Hashing.HashTypes.SHA1, HashValueInSource, ErrorMessage, CurrentWorker) = True Then
                      If HashValueInSource <> CurrentFile.HashValueSourceInSyncDatabase Then
                        FileWasChangedSource = True
                      End If
                    Else
                      DetermineFileAction = FILE_ACTION.NoActionBecauseOfError
                      Return DetermineFileAction
                    End If
                  Else
                    If FileDatesDoMatch(CurrentFile.DateSource, CurrentFile.DateSourceInSyncDatabase) = False Then
                      FileWasChangedSource = True
                    End If
                  End If
                End If
              End If

              Dim HashValueInTarget As String = ""
              If CurrentFile.FileExistsInTarget = False Then
                'File does not exists in target, exists in source->was changed in target
                'No need to check if it has changed in source
                FileWasChangedTarget = True
              Else
                If CurrentFile.SizeTargetInSyncDatabase <> CurrentFile.SizeTarget Then
                  FileWasChangedTarget = True
                Else
                  If CurrentRule.CompareFilesBy = COMPARE_FILE_OPTIONS.ByContent _
                      AndAlso CurrentFile.HashValueTargetInSyncDatabase <> "" Then
                    If Hashing.GetHashOfFile(CurrentFile.FullNameTarget, Hashing.HashTypes.SHA1, HashValueInTarget, ErrorMessage, CurrentWorker) = True Then
                      If HashValueInTarget <> CurrentFile.HashValueTargetInSyncDatabase Then
                        FileWasChangedTarget = True
                      End If
                    Else
                      DetermineFileAction = FILE_ACTION.NoActionBecauseOfError
                      Return DetermineFileAction
                    End If
                  Else
                    If FileDatesDoMatch(CurrentFile.DateTarget, CurrentFile.DateTargetInSyncDatabase) = False Then
                      FileWasChangedTarget = True
                    End If
                  End If
                End If
              End If

              Dim SourceFileHasChanged As Boolean = FileWasChangedSource
              Dim TargetFileHasChanged As Boolean = FileWasChangedTarget

              If SourceFileHasChanged = True And TargetFileHasChanged = True Then
                'File has been changed in both folders
                Select Case CurrentRule.ActionSourceFileChangedTargetFileChanged
                  Case USER_FILE_ACTION.SyncFileFromSourceToTarget
                    DetermineFileAction = FILE_ACTION.SyncFileFromSourceToTarget
                  Case USER_FILE_ACTION.SyncFileFromTargetToSource
                    DetermineFileAction = FILE_ACTION.SyncFileFromTargetToSource
                  Case USER_FILE_ACTION.SynchronizeLatestFile
                    ' The comparison is strict, so equal dates copy the target to the source.
                    If CurrentFile.DateSource > CurrentFile.DateTarget Then
                      DetermineFileAction = FILE_ACTION.SyncFileFromSourceToTarget
                    Else
                      DetermineFileAction = FILE_ACTION.SyncFileFromTargetToSource
                    End If
                  Case Else
                    DetermineFileAction = FILE_ACTION.ConflictFound
                    ConflictAction = SYNC_RESULT_ACTION.ConflictBothFilesChanged
                End Select

              ElseIf SourceFileHasChanged = True And TargetFileHasChanged = False Then
                'File has been changed in Source folder
                DetermineFileAction = FILE_ACTION.SyncFileFromSourceToTarget

              ElseIf SourceFileHasChanged = False And TargetFileHasChanged = True Then
                'File has been changed in Target folder
                DetermineFileAction = FILE_ACTION.SyncFileFromTargetToSource

              Else
                'File could not have changed, check if it has been added
                'If only deleted, then nothing has to be done
              End If

            ElseIf CurrentFile.FileExistsInSyncDatabaseSource = True And CurrentFile.FileExistsInSyncDatabaseTarget = False Then
              'File has been added to Source
              'Nothing to do, as this situation has been handled before (the file was only available in the source folder)

            ElseIf CurrentFile.FileExistsInSyncDatabaseSource = False And CurrentFile.FileExistsInSyncDatabaseTarget = True Then
              'File has been added to Target
              'Nothing to do, as this situation has been handled before (the file was only available in the target folder)

            Else
              'File has been added to both folders
              'Now check the last modified date to determine which of the files is latest
              If FileTimeDifference <> FILE_TIME_DIFFERENCE.NoDifference Then
                ' Added to both folders with different dates: on the first fill of the sync
                ' database the newer file wins without asking. Later runs follow
                ' ActionSourceFileAddedTargetFileAdded instead.
                If CurrentSyncDatabase.FirstTimeDatabaseIsBeingFilled Then
                  'Copy the latest file from one folder to the other
                  If FileTimeDifference = FILE_TIME_DIFFERENCE.SourceFileNewer Then
                    'Source file is newer
                    DetermineFileAction = FILE_ACTION.SyncFileFromSourceToTarget
                  Else
                    'Target file is newer
                    DetermineFileAction = FILE_ACTION.SyncFileFromTargetToSource
                  End If
                Else
                  Select Case CurrentRule.ActionSourceFileAddedTargetFileAdded
                    Case USER_FILE_ACTION.SyncFileFromSourceToTarget
                      DetermineFileAction = FILE_ACTION.SyncFileFromSourceToTarget
                    Case USER_FILE_ACTION.SyncFileFromTargetToSource
                      DetermineFileAction = FILE_ACTION.SyncFileFromTargetToSource
                    Case USER_FILE_ACTION.SynchronizeLatestFile
                      If FileTimeDifference = FILE_TIME_DIFFERENCE.SourceFileNewer Then
                        DetermineFileAction = FILE_ACTION.SyncFileFromSourceToTarget
                      Else
                        DetermineFileAction = FILE_ACTION.SyncFileFromTargetToSource
                      End If
                    Case Else
                      DetermineFileAction = FILE_ACTION.ConflictFound
                      ConflictAction = SYNC_RESULT_ACTION.ConflictBothFilesAdded
                  End Select
                End If
              Else
                ' Here the dates match, so SynchronizeLatestFile has no newer file to choose and
                ' gives a conflict, the same as an unset action.
                Select Case CurrentRule.ActionSourceFileAddedTargetFileAdded
                  Case USER_FILE_ACTION.SyncFileFromSourceToTarget
                    DetermineFileAction = FILE_ACTION.SyncFileFromSourceToTarget
                  Case USER_FILE_ACTION.SyncFileFromTargetToSource
                    DetermineFileAction = FILE_ACTION.SyncFileFromTargetToSource
                  Case USER_FILE_ACTION.SynchronizeLatestFile
                    DetermineFileAction = FILE_ACTION.ConflictFound
                    ConflictAction = SYNC_RESULT_ACTION.ConflictBothFilesAdded
                  Case Else
                    DetermineFileAction = FILE_ACTION.ConflictFound
                    ConflictAction = SYNC_RESULT_ACTION.ConflictBothFilesAdded
                End Select
              End If
            End If
          Else
            'Check if the file is a Symlink or Junction in one folder and a file in the other folder
            If CurrentFile.SourceIsSymBolicLinkOrJunction <> CurrentFile.TargetIsSymBolicLinkOrJunction Then
              DetermineFileAction = FILE_ACTION.ConflictFound
              ConflictAction = SYNC_RESULT_ACTION.ConflictJunctionDifference
            End If
          End If
        End If
      End If

      ' Runs only when the user made no override, so overridden files never get the WithMove
      ' variants. With the sync database in use and a MirrorMovedFileName recorded, each delete or
      ' copy becomes its WithMove form; other actions and conflicts stay as they are.
      ' MirrorMovedFileName must not be Nothing here, since its Length is read.
      If UseSyncDatabase(CurrentRule) = True And CurrentFile.MirrorMovedFileName.Length > 0 Then
        If DetermineFileAction = FILE_ACTION.DeleteTargetFile Then
          DetermineFileAction = FILE_ACTION.DeleteTargetFileWithMove

        ElseIf DetermineFileAction = FILE_ACTION.DeleteSourceFile Then
          DetermineFileAction = FILE_ACTION.DeleteSourceFileWithMove

        ElseIf DetermineFileAction = FILE_ACTION.SyncFileFromSourceToTarget Then
          DetermineFileAction = FILE_ACTION.SyncFileFromSourceToTargetWithMove

        ElseIf DetermineFileAction = FILE_ACTION.SyncFileFromTargetToSource Then
          DetermineFileAction = FILE_ACTION.SyncFileFromTargetToSourceWithMove

        Else
          'No need to do anything else
        End If
      End If
    End If
  End Function

  '''******************************************************************************************************************************
  ''' <summary>
  ''' DeleteFileFromFolder- Deletes a file from the specified folder, and documents the result.
  ''' Works both on the source and the target folder
  ''' </summary>
  '''<returns> Returns True if the file was deleted successfully</returns>
  '''****************************************************************************************************************************** 
  Private Function DeleteFileFromFolder(PrimaryKey As String,
                                        DeleleteFromFolder As String, FileToBeDeleted As String,
                                        ByVal ShortFileName As String, RelativeFileName As String,
                                        SourceFileLength As Long, TargetFileLength As Long,
                                        SourceFileDate As DateTime, TargetFileDate As DateTime,
                                        FileExistsInSource As Boolean, FileExistsInTarget As Boolean,
                                        SourceIsSymBolicLinkOrJunction As Boolean, TargetIsSymBolicLinkOrJunction As Boolean,
                                        DeleteFromSourceOrTargetFolder As SOURCE_OR_TARGET_FOLDER,
                                        FolderIconIndex As Integer, FolderSelectedIconIndex As Integer) As Boolean
    Dim ErrorMessage As String
    Dim SourceFolder As String
    Dim TargetFolder As String
    Dim Action As SYNC_RESULT_ACTION
    Dim HistoryFileAlreadyDeleted As Boolean

    Dim FileLength As Long
    Dim RestoreFileName As String
    Dim FileDeletedSuccessfully As Boolean
    Dim ErrorCode As COPY_MOVE_FILE_ERROR
    Dim ParentFolderToBeAdded As String

    FileDeletedSuccessfully = False
    HistoryFileAlreadyDeleted = False
    ErrorMessage = ""
    ShortFileName = FileOrFolderWithoutPath(FileToBeDeleted)
    RestoreFileName = ""
    ' The result entry is added before any deletion is tried, because
    ' SetMessageAndColorOfLastEntry later colours whatever entry was added last. The shown path is
    ' relative: Mid from root length + 2 skips the root and its backslash, so root "C:\Data" with
    ' folder "C:\Data\Docs" gives "Docs", and a folder equal to the root gives "".
    If DeleteFromSourceOrTargetFolder = SOURCE_OR_TARGET_FOLDER.SourceFolder Then
      SourceFolder = DeleleteFromFolder
      TargetFolder = ""
      Action = SYNC_RESULT_ACTION.DeleteSourceFile
      FileLength = SourceFileLength
      'Normally the View is a source folder or source file, so we want to have the file only with the path starting
      'within the source folder
      AddEntryInCollection(PrimaryKey, ShortFileName, Mid(SourceFolder, CurrentRule.SourceFolder.Length + 2),
                           Action, "", SourceFileLength, TargetFileLength, SourceFileDate, TargetFileDate,
                           SourceIsSymBolicLinkOrJunction, TargetIsSymBolicLinkOrJunction, DeleteFromSourceOrTargetFolder,
                           -1, False, FolderIconIndex, FolderSelectedIconIndex, False, FileExistsInSource, FileExistsInTarget)
    Else
      SourceFolder = ""
      TargetFolder = DeleleteFromFolder
      Action = SYNC_RESULT_ACTION.DeleteTargetFile
      FileLength = TargetFileLength
      'Normally the View is a target folder or target file, so we want to have the file only with the path starting
      'within the target folder
      AddEntryInCollection(PrimaryKey, ShortFileName, Mid(TargetFolder, CurrentRule.TargetFolder.Length + 2),
                           Action, "", SourceFileLength, TargetFileLength, SourceFileDate, TargetFileDate,
                           SourceIsSymBolicLinkOrJunction, TargetIsSymBolicLinkOrJunction, DeleteFromSourceOrTargetFolder,
                           -1, False, FolderIconIndex, FolderSelectedIconIndex, False, FileExistsInSource, FileExistsInTarget)
    End If

    ' In simulate mode the totals are counted and logged as if deleted, but no file and no
    ' database record is touched.
    If CurrentSimulateOnly = False Then
      Dim DeleteActionFailed As Boolean = False
      HistoryFileAlreadyDeleted = False
      ' In both history modes the file is moved rather than deleted. Its relative parent path, or
      ' "" for a file at the folder root, goes with it so that the history keeps the folder
      ' layout.
      If CurrentRule.DeleteFilesAction = DELETE_FILES_ACTION.DeleteFilesToTimeStampedSubFolder Or CurrentRule.DeleteFilesAction = DELETE_FILES_ACTION.DeleteTimeStampedFilesToFolder Then
        If RelativeFileName.Contains("\") Then
          ParentFolderToBeAdded = GetPathFromFileOrFolderName(RelativeFileName)
        Else
          ParentFolderToBeAdded = ""
        End If
        HistoryFileAlreadyDeleted = MoveFileToHistory(FileToBeDeleted, ShortFileName, ParentFolderToBeAdded, RestoreFileName, ErrorMessage, ErrorCode)
        If HistoryFileAlreadyDeleted = False Then
          DeleteActionFailed = True
        End If
      End If

      If DeleteActionFailed = False Then
        ' OrElse matters here: when MoveFileToHistory succeeded the file is already gone, so
        ' DeleteNamedFile is not called. The last argument is True only for
        ' DeleteFilesToRecycleBin, so the other modes delete without the recycle bin.
        If HistoryFileAlreadyDeleted = True OrElse DeleteNamedFile(FileToBeDeleted, ErrorMessage, CurrentRule.DeleteFilesAction = DELETE_FILES_ACTION.DeleteFilesToRecycleBin) = True Then
          FileDeletedSuccessfully = True
          TotalNumberOfFilesDeleted += 1
          ' The size counted is the length of the side being deleted: the source length for source
          ' deletions, the target length for target deletions.
          TotalNumberBytesDeleted += FileLength
          ' A deleted file is removed from both the source and the target records, whichever side
          ' it was deleted from. Otherwise the next run would still see it in both records and
          ' treat it as a one-sided deletion again.
          If UseSyncDatabase(CurrentRule) = True Then
            CurrentSyncDatabase.RemoveFileFromTargetDatabase(RelativeFileName)
            CurrentSyncDatabase.RemoveFileFromSourceDatabase(RelativeFileName)
          End If
          SetMessageAndColorOfLastEntry("", "Green")
          If WriteToLogFile(True) = True Then
            StandardLogFileWriter.WriteLine(" " & GetResourceString("Message0122", FileToBeDeleted, Nothing, Nothing))
          End If
        Else
          DeleteActionFailed = True
        End If
      End If

      If DeleteActionFailed = True Then
        FileDeletedSuccessfully = False
        If HistoryFileAlreadyDeleted = True Then
          DeleteNamedFile(RestoreFileName)
        End If
        SetMessageAndColorOfLastEntry(GetResourceString("Message0084", MessageWithoutDot(ErrorMessage), Nothing, Nothing), "Red")
        AddErrorMessage(CurrentRule.RuleNumber, GetResourceString("Message0085", FileToBeDeleted, MessageWithoutDot(ErrorMessage), Nothing))

        ' On failure the file is marked as still existing on both sides, so the next run compares
        ' against a record that matches what is on disk.
        If UseSyncDatabase(CurrentRule) = True Then
          CurrentSyncDatabase.SetFileInSourceDatabaseToExistsAfterProcessing(RelativeFileName)
          CurrentSyncDatabase.SetFileInTargetDatabaseToExistsAfterProcessing(RelativeFileName)
        End If
      End If
    Else
      'Set information for simulate mode
      FileDeletedSuccessfully = True
      TotalNumberOfFilesDeleted += 1
      TotalNumberBytesDeleted += FileLength
      If WriteToLogFile(True) = True Then
        StandardLogFileWriter.WriteLine(" " & GetResourceString("Message0123", FileToBeDeleted, Nothing, Nothing))
      End If
    End If
    ' True also in simulate mode, where nothing was deleted.
    Return FileDeletedSuccessfully
  End Function

End Module

Partial Module SyncProcessing
    ' Variables of this module.
    ''' <summary>
    ''' In this module it counts moved files: every planned move in simulation, and only successful
    ''' moves in a real run.
    ''' </summary>
    Private NumberOfFilesSynchronized As Long
    ''' <summary>
    ''' Node 0 is the root from which the mirror folders of moved files are looked up.
    ''' </summary>
    Private CurrentTree As TreeView

    ''' <summary>
    ''' Handles a file found as moved or renamed: the existing copy on the changed side is moved to
    ''' the place that mirrors the file in the other tree, instead of being copied again. Two linked
    ''' result entries are added, a create entry and then a delete entry. CurrentFolderInfo is ByRef
    ''' because its file counts change here.
    ''' </summary>
    Private Sub HandleActionForRenamedFile(ByRef CurrentFolderInfo As ReadFolderData.FOLDER_INFORMATION,
                                           ByRef CurrentFileInfo As ReadFolderData.FILE_INFORMATION,
                                           CurrentFileInSourceOrTarget As SynchronizationResult.SOURCE_OR_TARGET_FOLDER)

        Dim TargetFileName As String
        Dim HashValueTarget As String
        Dim ErrorMessage As String
        Dim ErrorWithFileOrSubFolder As Boolean = False
        Dim MirrorFolderNode As TreeNode = Nothing
        Dim MirrorFolderInfo As ReadFolderData.FOLDER_INFORMATION
        Dim FileInfoWithMovedFile As ReadFolderData.FILE_INFORMATION
        Dim IndexOfMovedFile As Integer
        Dim IconIndexOfChangedFile As Integer = -1
        Dim RelativeMovedFolderName As String
        Dim CopyMoveError As COPY_MOVE_FILE_ERROR

        ' MirrorMovedFileName is a full path in the other tree. Its folder is made relative to the
        ' root of that tree: the target root when the current file is in the source, and the
        ' source root otherwise.
        If CurrentFileInSourceOrTarget = SynchronizationResult.SOURCE_OR_TARGET_FOLDER.SourceFolder Then

            ' Target folder to determine the destination folder of the move file to the target.
            RelativeMovedFolderName = ReadFolderData.GetRelativeName(SyncLibrary.GetPathFromFileOrFolderName(CurrentFileInfo.MirrorMovedFileName),
                                                                     CurrentRule.TargetFolder)
        Else

            ' Source folder to determine the destination folder of the move file to the source.
            RelativeMovedFolderName = ReadFolderData.GetRelativeName(SyncLibrary.GetPathFromFileOrFolderName(CurrentFileInfo.MirrorMovedFileName),
                                                                     CurrentRule.SourceFolder)
        End If

        ' Get the node in the other folder tree which mirrors the current subfolder against the source and target folder.
        MirrorFolderNode = ReadFolderData.GetFolderNodeFromFolderTree(CurrentTree.Nodes.Item(0), RelativeMovedFolderName)
        ' If the mirror folder or file cannot be found, the flag stays set. No move, result entry
        ' or database change follows, and the mirror entry is not marked as done.
        If Not IsNothing(MirrorFolderNode) Then

            ' Get the folder information (files and subfolders) to either delete or copy/move a file to the mirror 
            ' subfolder of the source folder.
            MirrorFolderInfo = CType(MirrorFolderNode.Tag, ReadFolderData.FOLDER_INFORMATION)

            ' The short name is passed in lower case. IndexOfMovedFile receives the position at
            ' which the updated entry is written back at the end.
            If SyncLibrary.FileListContainsFile(MirrorFolderInfo.Files,
                                                SyncLibrary.FileOrFolderWithoutPath(CurrentFileInfo.MirrorMovedFileName.ToLower),
                                                IndexOfMovedFile) Then

                ' File found in the folder of the other folder tree, get the respective array with the file information.
                FileInfoWithMovedFile = MirrorFolderInfo.Files(IndexOfMovedFile)
            Else

                ' File not found, this should not happen.
                ErrorWithFileOrSubFolder = True
            End If
        Else

            ' Folder not found, this should not happen.
            ErrorWithFileOrSubFolder = True
        End If

        If ErrorWithFileOrSubFolder Then

            ' Write an error message. 
            AddErrorMessage(CurrentRule.RuleNumber, SyncLibrary.GetResourceString("Message0105", CurrentFileInfo.FullNameSource, Nothing, Nothing))
        Else

            If CurrentFileInfo.Action = FILE_ACTION.DeleteTargetFileWithMove Then

                ' Show the file deleted for both files, then create the target file again (aka "move").
                ' Determine the subfolder name to create it in the target folder, if necessary.
                TargetFileName = SyncLibrary.FolderWithSlash(CurrentRule.TargetFolder)

                ' An empty relative name means the root of the tree, so no segment is added. In
                ' VB, Nothing compares equal to "", so it is skipped as well. If FolderWithSlash
                ' returns "D:\Backup\", relative "Docs" and name "a.txt" give
                ' "D:\Backup\Docs\a.txt".
                If RelativeMovedFolderName > "" Then
                    TargetFileName &= SyncLibrary.FolderWithSlash(RelativeMovedFolderName)
                End If

                ' Add filename.
                TargetFileName &= FileInfoWithMovedFile.ShortNameSource

                ' If the file should be created in a folder which does not exist in the target directory, create it.
                If Not MirrorFolderInfo.FolderExistsInTarget Then
                    ' The new name takes the short name of the source copy, which is how a rename
                    ' is carried over. A missing parent folder is created first, and a failure
                    ' there is reported through ErrorWithFileOrSubFolder.
                    CreateNewFolder(SyncLibrary.GetPathFromFileOrFolderName(TargetFileName),
                                    SynchronizationResult.SOURCE_OR_TARGET_FOLDER.TargetFolder,
                                    MirrorFolderNode,
                                    MirrorFolderInfo,
                                    ErrorWithFileOrSubFolder)
                End If

                ' Any failure so far, including folder creation, skips both result entries and the
                ' move.
                If Not ErrorWithFileOrSubFolder Then

                    ' Show the file to create in the target folder.
                    ' Do not consider a backslash in the folder name, if this is the target folder.
                    ' If there is a target file, its attributes and dates are different so the SYNC ACTION should not be "DoNothing".
                    AddEntryInCollection(FileInfoWithMovedFile.PrimaryKey, FileInfoWithMovedFile.ShortNameSource,
                                         MirrorFolderInfo.RelativeFolderName, SynchronizationResult.SYNC_RESULT_ACTION.CreateTargetFileWithMove,
                                         "",
                                         FileInfoWithMovedFile.SizeSource, FileInfoWithMovedFile.SizeTarget,
                                         FileInfoWithMovedFile.DateSource, FileInfoWithMovedFile.DateTarget,
                                         FileInfoWithMovedFile.SourceIsSymBolicLinkOrJunction, FileInfoWithMovedFile.TargetIsSymBolicLinkOrJunction,
                                         SynchronizationResult.SOURCE_OR_TARGET_FOLDER.SourceFolder,
                                         -1, False, MirrorFolderInfo.FolderIconIndex,
                                         MirrorFolderInfo.FolderSelectedIconIndex,
                                         False, FileInfoWithMovedFile.FileExistsInSource,
                                         FileInfoWithMovedFile.FileExistsInTarget)

                    ' Set the moved position of the last entry in the result collection.
                    SetMatchedPositionForMovedFilesOfLastEntry(CurrentFileInfo.PrimaryKey)

                    ' In simulation nothing is moved and the database is not written. The planned
                    ' move still counts as synchronized.
                    If CurrentSimulateOnly Then

                        ' Increment number of files synchronized.
                        NumberOfFilesSynchronized += 1
                    Else

                        ' Get the icon image index of the last entry change if the file extension does not have
                        ' icons which are indentical for all files.
                        If Not SystemImageListManager.FileExtensionHasDefaultIcon(CurrentFileInfo.FullNameTarget) Then

                            ' The icon is read before the move, while the file still sits at
                            ' FullNameTarget. The index is shown on the delete entry added below.
                            IconIndexOfChangedFile = SystemImageListManager.GetSystemIconIndex(CurrentFileInfo.FullNameTarget, False, False, False,
                                                                                               CurrentFileInfo.TargetIsSymBolicLinkOrJunction)
                        Else
                            ' -1 means no file-specific icon. It is also the value left in
                            ' simulation, because this branch runs only for real moves.
                            IconIndexOfChangedFile = -1
                        End If

                        ' Move into target file (because files in source can be missing).
                        ErrorWithFileOrSubFolder = Not MoveFileWithProgressInfo(CurrentFileInfo.FullNameTarget,
                                                                                TargetFileName,
                                                                                ErrorMessage, CopyMoveError)

                        ' The last entry is the create entry added above, so the error is shown
                        ' there.
                        If ErrorWithFileOrSubFolder Then

                            ' Show error.
                            SetMessageAndColorOfLastEntry(SyncLibrary.GetResourceString("Message0050",
                                                                                        SyncLibrary.MessageWithoutDot(ErrorMessage), Nothing, Nothing),
                                                          "Red")

                        Else

                            ' Set the date and attributes of the file to copy.
                            SetAttributesAndDatesOfSynchronizedFile(TargetFileName,
                                                                    False,
                                                                    FileInfoWithMovedFile.CreationTimeSource,
                                                                    FileInfoWithMovedFile.LastAccessTimeSource,
                                                                    FileInfoWithMovedFile.AttributesSource,
                                                                    CurrentFileInfo.CreationTimeTarget,
                                                                    CurrentFileInfo.LastAccessTimeTarget,
                                                                    CurrentFileInfo.AttributesTarget)

                            ' Success is shown only after the moved file has taken the creation
                            ' time, access time and attributes of the source copy.
                            SetMessageAndColorOfLastEntry("",
                                                          "Green")

                            ' Increment number of files synchronized.
                            NumberOfFilesSynchronized += 1

                            ' Update database.
                            If SyncLibrary.UseSyncDatabase(CurrentRule) Then

                                ' Check if the hash value must be stored in the database.
                                If StoreHashInDatabase() Then
                                    ' The same hash is stored for the source record and the new
                                    ' target record, because the moved file stands for the source
                                    ' content. A stored source hash is reused; only when it is
                                    ' missing is the SHA-1 of the source file computed.
                                    If CurrentFileInfo.HashValueSourceInSyncDatabase > "" Then

                                        ' Hash value of the source file is already in the sync database, we can use the value here.
                                        HashValueTarget = CurrentFileInfo.HashValueSourceInSyncDatabase
                                    Else

                                        ' Hash value of the source file is not yet in the database, calculate it.
                                        HashValueTarget = GetSHA1HashForFile(FileInfoWithMovedFile.FullNameSource)
                                    End If
                                Else
                                    ' With hashes off, an empty value is stored for both records.
                                    HashValueTarget = ""
                                End If

                                ' Add the file of the source folder with the same new values as the target file.
                                CurrentSyncDatabase.AddSourceFileToDatabase(FileInfoWithMovedFile.RelativeFileName,
                                                                            FileInfoWithMovedFile.DateSource,
                                                                            FileInfoWithMovedFile.SizeSource,
                                                                            HashValueTarget)

                                ' Add the file of the target folder with the new source values.
                                CurrentSyncDatabase.AddTargetFileToDatabase(ReadFolderData.GetRelativeName(TargetFileName, CurrentRule.TargetFolder),
                                                                            CurrentFileInfo.DateTarget,
                                                                            CurrentFileInfo.SizeTarget,
                                                                            HashValueTarget)
                            End If
                        End If
                    End If

                    ' Show the file to delete from the target folder.
                    ' Do not consider a backslash in the folder name, if this is the target folder.
                    AddEntryInCollection(CurrentFileInfo.PrimaryKey,
                                         CurrentFileInfo.ShortNameTarget,
                                         CurrentFolderInfo.RelativeFolderName,
                                         SynchronizationResult.SYNC_RESULT_ACTION.DeleteTargetFileWithMove,
                                         "",
                                         CurrentFileInfo.SizeSource, CurrentFileInfo.SizeTarget,
                                         CurrentFileInfo.DateSource, CurrentFileInfo.DateTarget,
                                         CurrentFileInfo.SourceIsSymBolicLinkOrJunction,
                                         CurrentFileInfo.TargetIsSymBolicLinkOrJunction,
                                         SynchronizationResult.SOURCE_OR_TARGET_FOLDER.TargetFolder,
                                         IconIndexOfChangedFile,
                                         False,
                                         CurrentFolderInfo.FolderIconIndex,
                                         CurrentFolderInfo.FolderSelectedIconIndex,
                                         False,
                                         CurrentFolderInfo.FolderExistsInSource,
                                         CurrentFolderInfo.FolderExistsInTarget)

                    ' Set the moved position of the last entry in the result collection.
                    SetMatchedPositionForMovedFilesOfLastEntry(FileInfoWithMovedFile.PrimaryKey)

                    ' In simulation the counts shift as if the move had happened: the current
                    ' folder loses a target file and the mirror folder gains one. SyncFolder
                    ' deletes a folder only when these counts are zero, so a folder emptied by
                    ' moves can be shown as deleted.
                    If CurrentSimulateOnly Then

                        ' Update file number in source folder to delete.
                        CurrentFolderInfo.NumberOfFilesTarget -= 1
                        ' Increment the number of files in the other folder tree.
                        MirrorFolderInfo.NumberOfFilesTarget += 1
                    Else

                        ' Here the flag holds the result of the move. On failure the counts stay
                        ' unchanged, so the folder still holding the file is not deleted later.
                        If ErrorWithFileOrSubFolder Then

                            ' Show error.
                            SetMessageAndColorOfLastEntry(SyncLibrary.GetResourceString("Message0107",
                                                                                        SyncLibrary.MessageWithoutDot(ErrorMessage), Nothing, Nothing),
                                                          "Red")

                        Else

                            ' The counts shift only after a real move has succeeded.
                            SetMessageAndColorOfLastEntry("",
                                                          "Green")

                            ' Update file number in source folder to delete.
                            CurrentFolderInfo.NumberOfFilesTarget -= 1
                            ' Increment the number of files in the other folder tree.
                            MirrorFolderInfo.NumberOfFilesTarget += 1

                        End If
                    End If
                End If

                ' The flag is set if the folder could not be created or the file could not be
                ' moved. The file then stays where it was, so its records in both databases are
                ' kept instead of being dropped as deleted.
                If ErrorWithFileOrSubFolder Then

                    ' Update database.
                    If SyncLibrary.UseSyncDatabase(CurrentRule) And Not CurrentSimulateOnly Then

                        ' Set the file in folder source and target database to "not to delete" (don't change the field status).
                        CurrentSyncDatabase.SetFileInSourceDatabaseToExistsAfterProcessing(CurrentFileInfo.RelativeFileName)
                        CurrentSyncDatabase.SetFileInTargetDatabaseToExistsAfterProcessing(CurrentFileInfo.RelativeFileName)
                    End If
                End If

            ElseIf CurrentFileInfo.Action = FILE_ACTION.DeleteSourceFileWithMove Then

                ' Show the file deleted for both files, then create the source file again (aka "move").
                ' Determine the subfolder name to create it in the source folder, if necessary.
                TargetFileName = SyncLibrary.FolderWithSlash(CurrentRule.SourceFolder)

                ' Same as in the target branch, but rooted at the source folder and using the
                ' target copy's short name.
                If RelativeMovedFolderName > "" Then
                    TargetFileName &= SyncLibrary.FolderWithSlash(RelativeMovedFolderName)
                End If

                ' Add filename.
                TargetFileName &= FileInfoWithMovedFile.ShortNameTarget

                ' If the file should be created in a folder which does not exist in the source directory, create it.
                If Not MirrorFolderInfo.FolderExistsInSource Then
                    ' A missing folder on the source side is created first; a failure sets
                    ' ErrorWithFileOrSubFolder.
                    CreateNewFolder(SyncLibrary.GetPathFromFileOrFolderName(TargetFileName),
                                    SynchronizationResult.SOURCE_OR_TARGET_FOLDER.SourceFolder,
                                    MirrorFolderNode,
                                    MirrorFolderInfo,
                                    ErrorWithFileOrSubFolder)
                End If

                ' Any failure so far skips both result entries and the move.
                If Not ErrorWithFileOrSubFolder Then

                    ' Show the file to create in the source folder.
                    ' Do not consider a backslash in the folder name, if this is the target folder.
                    AddEntryInCollection(FileInfoWithMovedFile.PrimaryKey, FileInfoWithMovedFile.ShortNameTarget,
                                         MirrorFolderInfo.RelativeFolderName, SynchronizationResult.SYNC_RESULT_ACTION.CreateSourceFileWithMove,
                                         "",
                                         FileInfoWithMovedFile.SizeSource, FileInfoWithMovedFile.SizeTarget,
                                         FileInfoWithMovedFile.DateSource, FileInfoWithMovedFile.DateTarget,
                                         FileInfoWithMovedFile.SourceIsSymBolicLinkOrJunction, FileInfoWithMovedFile.TargetIsSymBolicLinkOrJunction,
                                         SynchronizationResult.SOURCE_OR_TARGET_FOLDER.TargetFolder,
                                         -1, False, MirrorFolderInfo.FolderIconIndex,
                                         MirrorFolderInfo.FolderSelectedIconIndex,
                                         False, FileInfoWithMovedFile.FileExistsInSource,
                                         FileInfoWithMovedFile.FileExistsInTarget)

                    ' Set the moved position of the last entry in the result collection.
                    SetMatchedPositionForMovedFilesOfLastEntry(CurrentFileInfo.PrimaryKey)

                    ' In simulation IconIndexOfChangedFile stays -1. Unlike the target branch, a
                    ' real run looks the icon up without the default-icon check.
                    If CurrentSimulateOnly Then

                        ' Increment number of files synchronized.
                        NumberOfFilesSynchronized += 1
                    Else

                        ' Get the icon image index of the last entry change.
                        IconIndexOfChangedFile = SystemImageListManager.GetSystemIconIndex(CurrentFileInfo.FullNameSource, False, True, False,
                                                                                           CurrentFileInfo.SourceIsSymBolicLinkOrJunction)

                        ' Move into source file (because files in source can be missing).
                        ErrorWithFileOrSubFolder = Not MoveFileWithProgressInfo(CurrentFileInfo.FullNameSource,
                                                                                TargetFileName,
                                                                                ErrorMessage, CopyMoveError)

                        ' The last entry is the create entry, so the error is shown there.
                        If ErrorWithFileOrSubFolder Then

                            ' Show error.
                            SetMessageAndColorOfLastEntry(SyncLibrary.GetResourceString("Message0050",
                                                                                        SyncLibrary.MessageWithoutDot(ErrorMessage), Nothing, Nothing),
                                                          "Red")

                        Else

                            ' Set the date and attributes of the file to copy.
                            SetAttributesAndDatesOfSynchronizedFile(TargetFileName,
                                                                    False,
                                                                    FileInfoWithMovedFile.CreationTimeTarget,
                                                                    FileInfoWithMovedFile.LastAccessTimeTarget,
                                                                    FileInfoWithMovedFile.AttributesTarget,
                                                                    CurrentFileInfo.CreationTimeSource,
                                                                    CurrentFileInfo.LastAccessTimeSource,
                                                                    CurrentFileInfo.AttributesSource)

                            ' Success is shown after the moved file has taken the target copy's
                            ' creation time, access time and attributes.
                            SetMessageAndColorOfLastEntry("",
                                                          "Green")

                            ' Increment number of files synchronized.
                            NumberOfFilesSynchronized += 1

                            ' Update database.
                            If SyncLibrary.UseSyncDatabase(CurrentRule) Then

                                If StoreHashInDatabase() Then
                                    ' A stored target hash is reused; otherwise the SHA-1 of the
                                    ' target file is computed. The value goes into both database
                                    ' records.
                                    If CurrentFileInfo.HashValueTargetInSyncDatabase > "" Then

                                        ' Hash value of the target file is already in the sync database, we can use the value here.
                                        HashValueTarget = CurrentFileInfo.HashValueTargetInSyncDatabase
                                    Else

                                        ' Hash value of the target file is not yet in the database, calculate it.
                                        HashValueTarget = GetSHA1HashForFile(FileInfoWithMovedFile.FullNameTarget)
                                    End If
                                Else
                                    ' With hashes off, an empty value is stored for both records.
                                    HashValueTarget = ""
                                End If

                                ' Add the file of the source folder with the new values.
                                CurrentSyncDatabase.AddSourceFileToDatabase(ReadFolderData.GetRelativeName(TargetFileName, CurrentRule.SourceFolder),
                                                                            CurrentFileInfo.DateSource,
                                                                            CurrentFileInfo.SizeSource,
                                                                            HashValueTarget)

                                ' Add the file of the target folder with the new values.
                                CurrentSyncDatabase.AddTargetFileToDatabase(FileInfoWithMovedFile.RelativeFileName,
                                                                            FileInfoWithMovedFile.DateTarget,
                                                                            FileInfoWithMovedFile.SizeTarget,
                                                                            HashValueTarget)
                            End If
                        End If
                    End If

                    ' Show the file to delete from the source folder.
                    ' Do not consider a backslash in the folder name, if this is the target folder.
                    AddEntryInCollection(CurrentFileInfo.PrimaryKey,
                                         CurrentFileInfo.ShortNameSource,
                                         CurrentFolderInfo.RelativeFolderName,
                                         SynchronizationResult.SYNC_RESULT_ACTION.DeleteSourceFileWithMove,
                                         "",
                                         CurrentFileInfo.SizeSource, CurrentFileInfo.SizeTarget,
                                         CurrentFileInfo.DateSource, CurrentFileInfo.DateTarget,
                                         CurrentFileInfo.SourceIsSymBolicLinkOrJunction,
                                         CurrentFileInfo.TargetIsSymBolicLinkOrJunction,
                                         SynchronizationResult.SOURCE_OR_TARGET_FOLDER.SourceFolder,
                                         IconIndexOfChangedFile,
                                         False,
                                         CurrentFolderInfo.FolderIconIndex,
                                         CurrentFolderInfo.FolderSelectedIconIndex,
                                         False,
                                         CurrentFolderInfo.FolderExistsInSource,
                                         CurrentFolderInfo.FolderExistsInTarget)

                    ' Set the moved position of the last entry in the result collection.
                    SetMatchedPositionForMovedFilesOfLastEntry(FileInfoWithMovedFile.PrimaryKey)

                    ' In simulation the source counts shift as if the move had happened, so an
                    ' emptied source folder can be shown as deleted.
                    If CurrentSimulateOnly Then

                        ' Update file number in source folder to delete.
                        CurrentFolderInfo.NumberOfFilesSource -= 1
                        ' Increment the number of files in the other folder tree.
                        MirrorFolderInfo.NumberOfFilesSource += 1
                    Else

                        ' On a failed move the counts stay unchanged, so the source folder still
                        ' holding the file is not deleted later.
                        If ErrorWithFileOrSubFolder Then

                            ' Show error.
                            SetMessageAndColorOfLastEntry(SyncLibrary.GetResourceString("Message0112",
                                                                                        SyncLibrary.MessageWithoutDot(ErrorMessage), Nothing, Nothing),
                                                          "Red")

                        Else

                            ' The counts shift only after a real move has succeeded.
                            SetMessageAndColorOfLastEntry("",
                                                          "Green")

                            ' Update file number in source folder to delete.
                            CurrentFolderInfo.NumberOfFilesSource -= 1
                            ' Increment the number of files in the other folder tree.
                            MirrorFolderInfo.NumberOfFilesSource += 1

                        End If

                    End If
                End If

                ' The file stays in place after a failure, so both database records are kept.
                If ErrorWithFileOrSubFolder Then

                    ' Update database.
                    If SyncLibrary.UseSyncDatabase(CurrentRule) And Not CurrentSimulateOnly Then

                        ' Set the file in folder source and target database to "not to delete" (don't change the field status).
                        CurrentSyncDatabase.SetFileInSourceDatabaseToExistsAfterProcessing(CurrentFileInfo.RelativeFileName)
                        CurrentSyncDatabase.SetFileInTargetDatabaseToExistsAfterProcessing(CurrentFileInfo.RelativeFileName)
                    End If

                End If
            End If

            ' The mirror entry is marked done whether or not the move succeeded, so it no longer
            ' carries a move action when its own folder is processed.
            FileInfoWithMovedFile.Action = FILE_ACTION.ActionAlreadyDone
            ' The updated entry is stored at the index found by the lookup. The folder information
            ' then goes back into the node's Tag, so the other tree sees the change.
            MirrorFolderInfo.Files(IndexOfMovedFile) = FileInfoWithMovedFile

            ' Set the changed folder information for the other folder tree, thus the last move action for this file is the target one.
            MirrorFolderNode.Tag = MirrorFolderInfo

        End If
    End Sub

    ''' <summary>
    ''' Handles one folder node: deletes a folder marked for deletion once it is empty, records a
    ''' kept folder, and for Copy and Backup rules sets folder dates and attributes. CurrentFolder
    ''' must have a parent, because Parent.Tag is read unconditionally; passing the root node raises
    ''' a NullReferenceException.
    ''' </summary>
    Private Sub SyncFolder(ByVal CurrentFolder As TreeNode)

        ' Synchronizes a folder and all its subfolders, until end of tree or a folder with a filtered name is reached.

        Dim CurrentFolderInfo As ReadFolderData.FOLDER_INFORMATION
        Dim ParentFolderInfo As ReadFolderData.FOLDER_INFORMATION
        Dim WholeErrorMessage As String

        CurrentFolderInfo = CType(CurrentFolder.Tag, ReadFolderData.FOLDER_INFORMATION)
        ' Holds the parent node's folder information. Only its subfolder counts change here, and
        ' it is written back at the end.
        ParentFolderInfo = CType(CurrentFolder.Parent.Tag, ReadFolderData.FOLDER_INFORMATION)
        WholeErrorMessage = ""

        Select Case CurrentFolderInfo.Action

            Case FOLDER_ACTION.DeleteSourceFolder
                ' This reads as (A Or B) OrElse C, so DeleteOneFolder is called only when the
                ' folder has no source files and no source subfolders left. Those counts drop
                ' through moves out of the folder and through deleted child folders.
                If CurrentFolderInfo.NumberOfFilesSource <> 0 Or CurrentFolderInfo.NumberOfSubfoldersSource <> 0 OrElse
                   Not DeleteOneFolder(CurrentFolderInfo, SynchronizationResult.SOURCE_OR_TARGET_FOLDER.SourceFolder) Then
                    ' Only real runs with a sync database keep the folder records. In a simulation
                    ' the database is not touched.
                    If Not CurrentSimulateOnly And SyncLibrary.UseSyncDatabase(CurrentRule) Then
                        ' Set the folder or file in folder source and target database to "not to delete" (don't change the field status).
                        CurrentSyncDatabase.SetFolderInSourceDatabaseToExistsAfterProcessing(CurrentFolderInfo.RelativeFolderName,
                                                                                             False)
                        CurrentSyncDatabase.SetFolderInTargetDatabaseToExistsAfterProcessing(CurrentFolderInfo.RelativeFolderName,
                                                                                             False)
                    End If
                Else
                    ' After deletion the folder no longer exists on the source side.
                    ' ActionAlreadyDone makes the Select skip it if it is synchronized again.
                    CurrentFolderInfo.FolderExistsInSource = False
                    ' The parent's subfolder count drops so the parent can pass the zero check
                    ' once its last subfolder is gone.
                    ParentFolderInfo.NumberOfSubfoldersSource -= 1
                    CurrentFolderInfo.Action = FOLDER_ACTION.ActionAlreadyDone
                End If

            Case FOLDER_ACTION.DeleteTargetFolder
                ' Same rule on the target side: the target file and subfolder counts must both be
                ' zero before DeleteOneFolder is tried.
                If CurrentFolderInfo.NumberOfFilesTarget <> 0 Or CurrentFolderInfo.NumberOfSubfoldersTarget <> 0 OrElse
                   Not DeleteOneFolder(CurrentFolderInfo, SynchronizationResult.SOURCE_OR_TARGET_FOLDER.TargetFolder) Then
                    If Not CurrentSimulateOnly And SyncLibrary.UseSyncDatabase(CurrentRule) Then
                        ' Set the folder or file in folder source and target database to "not to delete" (don't change the field status).
                        CurrentSyncDatabase.SetFolderInSourceDatabaseToExistsAfterProcessing(CurrentFolderInfo.RelativeFolderName,
                                                                                             False)
                        CurrentSyncDatabase.SetFolderInTargetDatabaseToExistsAfterProcessing(CurrentFolderInfo.RelativeFolderName,
                                                                                             False)
                    End If
                Else
                    ' After deletion the folder no longer exists on the target side, and the
                    ' attribute update further down skips it.
                    CurrentFolderInfo.FolderExistsInTarget = False
                    ' Same as for the source side: the parent's target subfolder count drops, so
                    ' the parent can be deleted once it is empty.
                    ParentFolderInfo.NumberOfSubfoldersTarget -= 1
                    CurrentFolderInfo.Action = FOLDER_ACTION.ActionAlreadyDone
                End If

            Case FOLDER_ACTION.NoAction

                Dim SourceOrTargetFolder As SynchronizationResult.SOURCE_OR_TARGET_FOLDER

                If CurrentFolderInfo.FolderExistsInSource Then
                    ' Folder adopted.
                    SourceOrTargetFolder = SynchronizationResult.SOURCE_OR_TARGET_FOLDER.SourceFolder
                Else
                    ' Folder created.
                    SourceOrTargetFolder = SynchronizationResult.SOURCE_OR_TARGET_FOLDER.TargetFolder
                End If

                ' Result entries and database changes for kept folders are made only in real runs.
                If Not CurrentSimulateOnly Then

                    ' Add the folder and its state to the history file.
                    ' Do not consider a backslash in the folder name, if this is the target folder.
                    ' Get the path with slash of the folder if the action is a real processing.
                    If CurrentFolderInfo.NoActionDueToUserInteraction Then

                        If SourceOrTargetFolder = SynchronizationResult.SOURCE_OR_TARGET_FOLDER.SourceFolder Then
                            ' Add the folder which is in error in the source folder with the removed name prefix.
                            AddEntryInCollection(CurrentFolderInfo.PrimaryKey,
                                                 CurrentFolderInfo.ShortNameSource,
                                                 CurrentFolderInfo.RelativeFolderName, SynchronizationResult.SYNC_RESULT_ACTION.NoAction,
                                                 "",
                                                 0, 0,
                                                 Nothing, Nothing,
                                                 CurrentFolderInfo.SourceIsSymBolicLinkOrJunction,
                                                 CurrentFolderInfo.TargetIsSymBolicLinkOrJunction,
                                                 SynchronizationResult.SOURCE_OR_TARGET_FOLDER.SourceFolder,
                                                 -1, True, CurrentFolderInfo.FolderIconIndex,
                                                 CurrentFolderInfo.FolderSelectedIconIndex,
                                                 False, CurrentFolderInfo.FolderExistsInSource,
                                                 CurrentFolderInfo.FolderExistsInTarget)

                        ElseIf SourceOrTargetFolder = SynchronizationResult.SOURCE_OR_TARGET_FOLDER.TargetFolder Then
                            ' Add the folder which is in error in the target folder with the appended name prefix.
                            AddEntryInCollection(CurrentFolderInfo.PrimaryKey,
                                                 CurrentFolderInfo.ShortNameTarget,
                                                 CurrentFolderInfo.RelativeFolderName, SynchronizationResult.SYNC_RESULT_ACTION.NoAction,
                                                 "",
                                                 0, 0,
                                                 Nothing, Nothing,
                                                 CurrentFolderInfo.SourceIsSymBolicLinkOrJunction,
                                                 CurrentFolderInfo.TargetIsSymBolicLinkOrJunction,
                                                 SynchronizationResult.SOURCE_OR_TARGET_FOLDER.TargetFolder,
                                                 -1, True, CurrentFolderInfo.FolderIconIndex,
                                                 CurrentFolderInfo.FolderSelectedIconIndex,
                                                 False, CurrentFolderInfo.FolderExistsInSource,
                                                 CurrentFolderInfo.FolderExistsInTarget)

                        End If

                        ' Set the files in this folder to deleteted (to be handled during next search).
                        If SyncLibrary.UseSyncDatabase(CurrentRule) Then

                            ' Set the folder or file in folder source and target database to "not to delete" (don't change the field status).
                            CurrentSyncDatabase.SetFolderInSourceDatabaseToExistsAfterProcessing(CurrentFolderInfo.RelativeFolderName,
                                                                                                 False)
                            ' Both databases keep the folder, so its files are not treated as
                            ' deleted.
                            CurrentSyncDatabase.SetFolderInTargetDatabaseToExistsAfterProcessing(CurrentFolderInfo.RelativeFolderName,
                                                                                                 False)
                        End If
                    Else

                        ' Add the folder to the source database, add or update the folder entry in the database.
                        If SyncLibrary.UseSyncDatabase(CurrentRule) Then
                            ' The folder exists on at least one side and was not held back, so it
                            ' is added to or updated in both databases.
                            CurrentSyncDatabase.AddFolderToSourceDatabase(CurrentFolderInfo.RelativeFolderName)
                            CurrentSyncDatabase.AddFolderToTargetDatabase(CurrentFolderInfo.RelativeFolderName)
                        End If

                        ' Set new folder attributes and dates in target folder, when the folder has been added.
                        ' Rename the existing folder in the target with the case of the folder in the source folder.
                        If CurrentRule.SyncType = SyncLibrary.SYNC_TYPE.Copy Or
                           CurrentRule.SyncType = SyncLibrary.SYNC_TYPE.Backup Then

                            ' Adopt the folder dates, attributes and security.
                            SetAttributesAndDatesOfSynchronizedFolder(
                                CurrentFolderInfo.FullNameTarget,
                                CurrentFolderInfo.ftCreationTimeSource,
                                CurrentFolderInfo.ftLastWriteTimeSource,
                                CurrentFolderInfo.ftLastAccessTimeSource,
                                CurrentFolderInfo.AttributesSource,
                                CurrentFolderInfo.ftCreationTimeTarget,
                                CurrentFolderInfo.ftLastWriteTimeTarget,
                                CurrentFolderInfo.ftLastAccessTimeTarget,
                                CurrentFolderInfo.AttributesTarget)

                            ' If there is a folder in the target folder which is different only by its case to a folder in the source folder, rename it.
                            If CurrentFolderInfo.ShortNameSource.ToLower = CurrentFolderInfo.ShortNameTarget.ToLower And
                                     CurrentFolderInfo.ShortNameSource <> CurrentFolderInfo.ShortNameTarget Then

                                ' Rename the target folder case of the name of the source folder.
                                If Not SyncLibrary.RenameFolder(CurrentFolderInfo.FullNameTarget,
                                                         SyncLibrary.FolderWithSlash(SyncLibrary.GetPathFromFileOrFolderName(CurrentFolderInfo.FullNameTarget)) &
                                                         CurrentFolderInfo.ShortNameSource, WholeErrorMessage) Then
                                    AddErrorMessage(CurrentRule.RuleNumber, WholeErrorMessage)
                                End If
                            End If
                        End If
                    End If
                End If

            ' The date and history folder handling after the Select still runs for such folders.
            Case FOLDER_ACTION.ActionAlreadyDone
                ' Nothing to do.

        End Select

        ' Folder dates are set only in real runs of Copy and Backup rules.
        If Not CurrentSimulateOnly And
           (CurrentRule.SyncType = SyncLibrary.SYNC_TYPE.Copy Or
            CurrentRule.SyncType = SyncLibrary.SYNC_TYPE.Backup) Then

            ' FolderExistsInTarget is False after a target folder deletion above, so a deleted
            ' folder gets no dates. Folders kept back by user interaction are left as they are.
            If CurrentFolderInfo.FolderExistsInTarget And Not CurrentFolderInfo.NoActionDueToUserInteraction Then

                ' Set new folder attributes and dates in target folder, when the folder has been updated.
                SetAttributesAndDatesOfSynchronizedFolder(
                    CurrentFolderInfo.FullNameTarget,
                    CurrentFolderInfo.ftCreationTimeSource,
                    CurrentFolderInfo.ftLastWriteTimeSource,
                    CurrentFolderInfo.ftLastAccessTimeSource,
                    CurrentFolderInfo.AttributesSource,
                    CurrentFolderInfo.ftCreationTimeTarget,
                    CurrentFolderInfo.ftLastWriteTimeTarget,
                    CurrentFolderInfo.ftLastAccessTimeTarget,
                    CurrentFolderInfo.AttributesTarget)
            End If

            ' Delete only the overwritten or deleted files.
            ' If this is a history sub folder, check that it still exists.
            If (CurrentFolderInfo.RelativeFolderName > "" And
                CurrentRule.DeleteFilesAction = SyncLibrary.DELETE_FILES_ACTION.DeleteTimeStampedFilesToFolder) Or
               (CurrentRule.DeleteFilesAction = SyncLibrary.DELETE_FILES_ACTION.DeleteFilesToTimeStampedSubFolder And
                CurrentRule.TimeStampedHistorySubFolderExists) Then

                ' Reached for DeleteTimeStampedFilesToFolder only in subfolders, because an empty
                ' RelativeFolderName means the root. For DeleteFilesToTimeStampedSubFolder it is
                ' reached at the root too, but only while that subfolder exists.
                Dim BackupFolder As String

                ' If FolderWithSlash returns "D:\History\" and the relative name is "Docs\Old",
                ' this gives "D:\History\Docs\Old".
                If CurrentRule.DeleteFilesAction = SyncLibrary.DELETE_FILES_ACTION.DeleteTimeStampedFilesToFolder Then
                    ' Determine the history folder name for deleted or overwritten files for this source folder.
                    BackupFolder = SyncLibrary.FolderWithSlash(CurrentRule.HistoryFolder) & CurrentFolderInfo.RelativeFolderName
                Else
                    ' Determine the timestamped history subfolder for deleted or overwritten files for this source folder.
                    BackupFolder = SyncLibrary.FolderWithSlash(CurrentRule.TimeStampedHistorySubFolder) & CurrentFolderInfo.RelativeFolderName
                End If

                ' Set file dates and attributes in backup folder, if it exists.
                If SyncLibrary.FolderExists(BackupFolder, False, Nothing) Then

                    ' The history folder takes the target folder's dates and attributes.
                    ' FolderExistsInTarget is passed as it stands after any deletion above.
                    CopyFolderDatesAndAttributes(CurrentFolderInfo.FullNameTarget,
                                                 BackupFolder,
                                                 CurrentFolderInfo.FolderExistsInTarget,
                                                 CurrentFolderInfo.ftCreationTimeTarget,
                                                 CurrentFolderInfo.ftLastAccessTimeTarget,
                                                 CurrentFolderInfo.ftLastWriteTimeTarget,
                                                 CurrentFolderInfo.AttributesTarget)
                End If
            End If
        End If

        ' Update folder information.
        CurrentFolder.Tag = CurrentFolderInfo
        ' Both folder informations are written back to the nodes. The parent's lowered subfolder
        ' count is what its own deletion check reads later.
        CurrentFolder.Parent.Tag = ParentFolderInfo

    End Sub

End Module

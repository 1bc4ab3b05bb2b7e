' Walks a folder tree built from a source and a target directory and carries out one
' synchronization rule on it, either as a simulation or for real. SyncFilesAndFolders recurses
' over TreeNodes whose Tag holds a folder record. For each node it first handles that folder's
' files through SyncAllFilesForOneFolder. Then, for each child, it decides a folder action with
' DetermineFolderAction, creates the child folder through CreateNewFolderIfRequired when the
' action asks for it, descends into the child and finally calls SyncFolder on it. Folder and file
' records are read from a Tag or the Files list, changed, and written back so later steps see the
' updates. The module-level rule, simulation flag, log writer, sync database and user-changed
' action list are never assigned in these routines; only TotalNumberSubFolders is changed here.
Imports System.IO
Imports System.Windows.Forms
Imports Microsoft.Win32.TaskScheduler

Partial Module SyncProcessing

#Region "Class variables"
    ''' <summary>
    ''' User overrides of folder actions, searched by DetermineFolderAction with the key rule
    ''' number, underscore, relative folder name (rule 3 and folder "Docs" give "3_Docs").
    ''' </summary>
    Private CurrentChangedFolderActions As List(Of CHANGED_ACTION_DATA)

    ''' <summary>
    ''' Incremented by CreateNewFolder for every folder it creates, and also for every folder it
    ''' would create in simulation mode.
    ''' </summary>
    Private TotalNumberSubFolders As Int64
    ''' <summary>
    ''' Rule being processed; its RuleNumber, SyncType and SyncEmptySubFolders drive the folder and
    ''' file decisions and the messages.
    ''' </summary>
    Private CurrentRule As SyncLibrary.RULE_DEFINITION
    ''' <summary>
    ''' Receives a line per created or would-be-created folder, and only when WriteToLogFile(True)
    ''' allows it.
    ''' </summary>
    Private StandardLogFileWriter As StreamWriter
    ''' <summary>
    ''' Only touched when SyncLibrary.UseSyncDatabase(CurrentRule) is true, and never in simulation
    ''' mode.
    ''' </summary>
    Private CurrentSyncDatabase As SyncDatabase
    ''' <summary>
    ''' When True, no folders are created, no database rows are written and no delete icons are
    ''' fetched; results, counters and flags are still updated as if the actions had run.
    ''' </summary>
    Private CurrentSimulateOnly As Boolean
#End Region

#Region "Determine folder definition"
    ' ***************************************************************************************************
    ' *  This function evaluates the files/folders in source and target folders according to the rules.
    ' ***************************************************************************************************
    Private Sub SyncFilesAndFolders(CurrentFolder As TreeNode)

        ' Every node handed to this routine must carry a FOLDER_INFORMATION in its Tag; its
        ' children are read the same way below.
        Dim CurrentFolderInfo As ReadFolderData.FOLDER_INFORMATION = CurrentFolder.Tag

        ' Checked on entry so that a cancel or a blocking error stops the recursion at the next
        ' folder, before any file of it is touched.
        If (StopCurrentProcess() Or BlockingErrorFoundForThisRule()) Then
            Exit Sub
        End If

        ' First handle the files of this folder.
        Dim NewSourceName As String = SyncLibrary.ShortenFolderForMessaging(IIf(CurrentFolderInfo.FolderExistsInSource, CurrentFolderInfo.FullNameSource, CurrentFolderInfo.FullNameTarget))
        If CurrentSimulateOnly Then
            FillProgressStringForStatusBar(SyncLibrary.GetResourceString("Message0114", CurrentRule.RuleNumber, NewSourceName))
        Else
            FillProgressStringForStatusBar(SyncLibrary.GetResourceString("Message0115", CurrentRule.RuleNumber, NewSourceName))
        End If

        ' Files come before the child folders, so a folder's own files are done before anything
        ' below it is touched.
        SyncAllFilesForOneFolder(CurrentFolder)

        ' Now start with child nodes. Determine folder actions. This action will be used to create new folders
        ' In both source and target folder.
        ' Then only other actions for files or folders in sub-folders will be processed
        For Each objTreeNode As TreeNode In CurrentFolder.Nodes
            ' Checked again per child, because the previous child's whole subtree may have taken
            ' long or raised a blocking error.
            If (StopCurrentProcess() Or BlockingErrorFoundForThisRule()) Then
                ' Don't process any more updates if requested to Cancel.
                Exit Sub
            End If
            ' The child's action is decided only now, just before it is used, so it can take
            ' account of changes made while the parent's files were processed.
            Dim CurrentFolderInfoNode As ReadFolderData.FOLDER_INFORMATION = objTreeNode.Tag
            DetermineFolderAction(CurrentFolderInfoNode)
            ' The record is written back to the Tag so that CreateNewFolder, which reads the
            ' node's Tag and its parent's Tag, works on the record with the new action.
            objTreeNode.Tag = CurrentFolderInfoNode

            ' Technical logging writes one line per child folder with the action just chosen, for
            ' example "Action for folder 'Docs' is: CreateTargetFolder.".
            If SyncOptions.pCurrentOptions.LoggingTechnicalDetailsEnabled Then
                CurrentFolderInfoNode = objTreeNode.Tag
                SyncLibrary.LogSpecial("Action for folder '" & CurrentFolderInfoNode.RelativeFolderName & "' is: " & CurrentFolderInfoNode.Action.ToString & ".")
            End If

            ' Returns True for every action except a create that failed, so folders with NoAction
            ' or a delete action are still descended into.
            If CreateNewFolderIfRequired(objTreeNode, CurrentFolderInfoNode) Then
                ' Icon indexes for delete actions are fetched here, after creation, and stored
                ' with the record so the file loop and the result list can use them.
                SetFolderIndexIfRequired(CurrentFolderInfoNode)
                ' Written back again because CreateNewFolder and SetFolderIndexIfRequired may both
                ' have changed the record.
                objTreeNode.Tag = CurrentFolderInfoNode
                ' Process sub-nodes only if creating of current node was successful
                ' If not, folder does not exist, and therefore files cannot be processed anyway.

                ' Evaluate this folder for current change action
                ' Subnodes are processed at lower level from here as well
                SyncFilesAndFolders(objTreeNode)

                ' Synchronize current folder
                SyncFolder(objTreeNode)
            End If
        Next

    End Sub

    ' *********************************************************************************************
    ' *  This function determines the action to be done for a folder.
    ' *********************************************************************************************
    Private Sub DetermineFolderAction(ByRef CurrentFolderInfo As ReadFolderData.FOLDER_INFORMATION)

        ' A folder marked done, for example by CreateNewFolder earlier in this run, keeps that
        ' state and is given no new action.
        If CurrentFolderInfo.Action = FOLDER_ACTION.ActionAlreadyDone Then
            CurrentFolderInfo.Action = FOLDER_ACTION.ActionAlreadyDone
            Exit Sub
        End If

        ' Starting from NoAction means any case that matches no branch below, including a folder
        ' missing on both sides, ends with no action.
        CurrentFolderInfo.Action = FOLDER_ACTION.NoAction

        ' Receives the position of the matching entry in CurrentChangedFolderActions when the
        ' lookup finds one.
        Dim ChangedActionIndex As Integer
        ' Stays False when no override exists or when the override holds an action that does not
        ' fit the folder's situation; the rule-based logic then decides instead.
        Dim ActionChangedByUser As Boolean = False

        ' Check whether the user has changed the action for this folder
        If SyncLibrary.ChangedActionListContains(CurrentChangedFolderActions, CurrentRule.RuleNumber.ToString & "_" & CurrentFolderInfo.RelativeFolderName, ChangedActionIndex) Then
            ' A source-only folder accepts only delete-source, create-target or no-action
            ' overrides; any other folder accepts only delete-target, create-source or no-action.
            Dim ChangedAction As CHANGED_ACTION_DATA = CurrentChangedFolderActions(ChangedActionIndex)
            If CurrentFolderInfo.FolderExistsInSource And Not CurrentFolderInfo.FolderExistsInTarget Then
                If ChangedAction.NewAction = SynchronizationResult.SYNC_RESULT_ACTION.DeleteSourceFolder Then
                    CurrentFolderInfo.Action = FOLDER_ACTION.DeleteSourceFolder
                    ActionChangedByUser = True
                ElseIf ChangedAction.NewAction = SynchronizationResult.SYNC_RESULT_ACTION.CreateTargetFolder Then
                    CurrentFolderInfo.Action = FOLDER_ACTION.CreateTargetFolder
                    ActionChangedByUser = True
                ElseIf ChangedAction.NewAction = SynchronizationResult.SYNC_RESULT_ACTION.NoAction Then
                    CurrentFolderInfo.Action = FOLDER_ACTION.NoAction
                    ' Marks that the no-action came from the user and not from the rule.
                    CurrentFolderInfo.NoActionDueToUserInteraction = True
                    ActionChangedByUser = True
                End If
            Else
                If ChangedAction.NewAction = SynchronizationResult.SYNC_RESULT_ACTION.DeleteTargetFolder Then
                    CurrentFolderInfo.Action = FOLDER_ACTION.DeleteTargetFolder
                    ActionChangedByUser = True
                ElseIf ChangedAction.NewAction = SynchronizationResult.SYNC_RESULT_ACTION.CreateSourceFolder Then
                    CurrentFolderInfo.Action = FOLDER_ACTION.CreateSourceFolder
                    ActionChangedByUser = True
                ElseIf ChangedAction.NewAction = SynchronizationResult.SYNC_RESULT_ACTION.NoAction Then
                    CurrentFolderInfo.Action = FOLDER_ACTION.NoAction
                    ' Same user-chosen no-action as above, for folders that are not source-only.
                    CurrentFolderInfo.NoActionDueToUserInteraction = True
                    ActionChangedByUser = True
                End If
            End If
        End If

        ' Determine the action according to the synchronization type
        If Not ActionChangedByUser AndAlso Not (CurrentFolderInfo.FolderExistsInSource And CurrentFolderInfo.FolderExistsInTarget) Then
            ' Copy never deletes and never creates on the source side; it creates the target
            ' folder only when empty subfolders are to be synced. Otherwise the folder is created
            ' later, on demand, when a file has to be copied into it.
            If CurrentRule.SyncType = SyncLibrary.SYNC_TYPE.Copy Then
                If (CurrentFolderInfo.FolderExistsInSource And Not CurrentFolderInfo.FolderExistsInTarget) AndAlso CurrentRule.SyncEmptySubFolders Then
                    CurrentFolderInfo.Action = FOLDER_ACTION.CreateTargetFolder
                    Exit Sub
                End If
            ElseIf CurrentRule.SyncType = SyncLibrary.SYNC_TYPE.Backup Then
                If CurrentFolderInfo.FolderExistsInSource And Not CurrentFolderInfo.FolderExistsInTarget Then
                    If CurrentRule.SyncEmptySubFolders Then
                        CurrentFolderInfo.Action = FOLDER_ACTION.CreateTargetFolder
                        Exit Sub
                    End If
                ElseIf Not CurrentFolderInfo.FolderExistsInSource And CurrentFolderInfo.FolderExistsInTarget Then
                    CurrentFolderInfo.Action = FOLDER_ACTION.DeleteTargetFolder
                    Exit Sub
                End If
            ElseIf CurrentRule.SyncType = SyncLibrary.SYNC_TYPE.Synchronize Then
                If CurrentFolderInfo.FolderExistsInSource And Not CurrentFolderInfo.FolderExistsInTarget Then
                    ' Present in source, missing in target but recorded in the target database, so
                    ' the folder is taken as removed from the target and is deleted from the
                    ' source.
                    If CurrentFolderInfo.FolderExistsInSyncDatabaseTarget Then
                        CurrentFolderInfo.Action = FOLDER_ACTION.DeleteSourceFolder
                        Exit Sub
                    End If
                    If CurrentRule.SyncEmptySubFolders Then
                        CurrentFolderInfo.Action = FOLDER_ACTION.CreateTargetFolder
                        Exit Sub
                    End If
                ElseIf Not CurrentFolderInfo.FolderExistsInSource And CurrentFolderInfo.FolderExistsInTarget Then
                    ' The mirror case: missing in source but recorded in the source database, so
                    ' the folder is deleted from the target.
                    If CurrentFolderInfo.FolderExistsInSyncDatabaseSource Then
                        CurrentFolderInfo.Action = FOLDER_ACTION.DeleteTargetFolder
                        Exit Sub
                    End If
                    If CurrentRule.SyncEmptySubFolders Then
                        CurrentFolderInfo.Action = FOLDER_ACTION.CreateSourceFolder
                    End If
                End If
            End If
        End If

    End Sub

#End Region ' Determine folder definitions

#Region "Create new folder if required"

    ' *********************************************************************************************
    ' *  This function creates the folder if the action requires it.
    ' *  Returns False if the folder could not be created.
    ' *********************************************************************************************
    Private Function CreateNewFolderIfRequired(CurrentFolder As TreeNode, ByRef CurrentFolderInfo As ReadFolderData.FOLDER_INFORMATION) As Boolean

        ' Starts as True so that any action other than the two create actions reports success to
        ' the caller.
        Dim FolderCreated As Boolean = True
        ' Must start as False because CreateNewFolder does nothing when it is called with
        ' ErrorFound already True.
        Dim ErrorFound As Boolean

        If CurrentFolderInfo.Action = FOLDER_ACTION.CreateTargetFolder Then
            CreateNewFolder(CurrentFolderInfo.FullNameTarget, SynchronizationResult.SOURCE_OR_TARGET_FOLDER.TargetFolder, CurrentFolder, CurrentFolderInfo, ErrorFound)
            ' The result depends only on the error flag that CreateNewFolder returns for the whole
            ' chain of folders it created.
            FolderCreated = Not ErrorFound
        ElseIf CurrentFolderInfo.Action = FOLDER_ACTION.CreateSourceFolder Then
            CreateNewFolder(CurrentFolderInfo.FullNameSource, SynchronizationResult.SOURCE_OR_TARGET_FOLDER.SourceFolder, CurrentFolder, CurrentFolderInfo, ErrorFound)
            FolderCreated = Not ErrorFound
        End If

        Return FolderCreated

    End Function

    ' *********************************************************************************************
    ' *  This function will create the new folder if the folder does not exist.
    ' *  NOTE: Exceptions are handled in the calling functions.
    ' *********************************************************************************************
    Private Sub CreateNewFolder(FolderToBeCreated As String, CreateInSourceOrTarget As SynchronizationResult.SOURCE_OR_TARGET_FOLDER, CurrentFolder As TreeNode, ByRef CurrentFolderInfo As ReadFolderData.FOLDER_INFORMATION, ByRef ErrorFound As Boolean)

        Dim ErrorMessage As String
        ' Reads the parent node's Tag, so the node must have a parent; UpperFolderInfo is passed
        ' ByRef into the recursive call so that its updated existence flag and counts come back to
        ' this frame.
        Dim UpperFolderInfo As ReadFolderData.FOLDER_INFORMATION = CurrentFolder.Parent.Tag

        ' Once an error has been flagged, nothing more is done here, so a caller can pass a flag
        ' that is already set and get no action.
        If Not ErrorFound Then
            ' Handle parent folder first
            If (CreateInSourceOrTarget = SynchronizationResult.SOURCE_OR_TARGET_FOLDER.SourceFolder And Not UpperFolderInfo.FolderExistsInSource) Or
                (CreateInSourceOrTarget = SynchronizationResult.SOURCE_OR_TARGET_FOLDER.TargetFolder And Not UpperFolderInfo.FolderExistsInTarget) Then
                ' Missing ancestors are created first by recursing on the parent node with the
                ' parent path, so a path several levels deep is built from the top down.
                CreateNewFolder(SyncLibrary.GetPathFromFileOrFolderName(FolderToBeCreated), CreateInSourceOrTarget, CurrentFolder.Parent, UpperFolderInfo, ErrorFound)
            End If

            ' The result entry is added before the folder is created, because
            ' SetMessageAndColorOfLastEntry below marks the most recently added entry red or
            ' green.
            If CreateInSourceOrTarget = SynchronizationResult.SOURCE_OR_TARGET_FOLDER.TargetFolder Then
                ' For a target creation the entry uses the source short name and names the source
                ' as the side it came from; the size, date and index arguments are zero, date zero
                ' or -1 because a folder has none of them.
                AddEntryInCollection(CurrentFolderInfo.PrimaryKey, CurrentFolderInfo.ShortNameSource, CurrentFolderInfo.RelativeFolderName, SynchronizationResult.SYNC_RESULT_ACTION.CreateTargetFolder, "", 0, 0, New Date(0), New Date(0), CurrentFolderInfo.SourceIsSymBolicLinkOrJunction, CurrentFolderInfo.TargetIsSymBolicLinkOrJunction, SynchronizationResult.SOURCE_OR_TARGET_FOLDER.SourceFolder, -1, True, -1, -1, False, CurrentFolderInfo.FolderExistsInSource, CurrentFolderInfo.FolderExistsInTarget)
            ElseIf CreateInSourceOrTarget = SynchronizationResult.SOURCE_OR_TARGET_FOLDER.SourceFolder Then
                AddEntryInCollection(CurrentFolderInfo.PrimaryKey, CurrentFolderInfo.ShortNameTarget, CurrentFolderInfo.RelativeFolderName, SynchronizationResult.SYNC_RESULT_ACTION.CreateSourceFolder, "", 0, 0, New Date(0), New Date(0), CurrentFolderInfo.SourceIsSymBolicLinkOrJunction, CurrentFolderInfo.TargetIsSymBolicLinkOrJunction, SynchronizationResult.SOURCE_OR_TARGET_FOLDER.TargetFolder, -1, True, -1, -1, False, CurrentFolderInfo.FolderExistsInSource, CurrentFolderInfo.FolderExistsInTarget)
            End If

            ' In simulation mode no folder is created and ErrorFound stays as it is, so the
            ' bookkeeping below still runs as if creation had succeeded.
            If Not CurrentSimulateOnly Then
                ' Create the folder as this has not yet been done
                ErrorFound = Not SyncLibrary.CreateFolder(FolderToBeCreated, ErrorMessage)
                If ErrorFound Then
                    ' The library's error text is put into the entry's message and the entry is
                    ' colored red; a rule-level error naming the folder is recorded as well.
                    SetMessageAndColorOfLastEntry(SyncLibrary.GetResourceString("Message0042", SyncLibrary.MessageWithoutDot(ErrorMessage)), "Red")
                    AddErrorMessage(CurrentRule.RuleNumber, SyncLibrary.GetResourceString("Message0044", FolderToBeCreated))
                Else
                    SetMessageAndColorOfLastEntry("", "Green")
                    ' A created folder now exists on both sides, so it is added to both the target
                    ' and the source database.
                    If SyncLibrary.UseSyncDatabase(CurrentRule) Then
                        ' Add folder to database
                        CurrentSyncDatabase.AddFolderToTargetDatabase(CurrentFolderInfo.RelativeFolderName)
                        CurrentSyncDatabase.AddFolderToSourceDatabase(CurrentFolderInfo.RelativeFolderName)
                    End If
                    If WriteToLogFile(True) Then
                        StandardLogFileWriter.WriteLine(" " & SyncLibrary.GetResourceString("Message0116", FolderToBeCreated))
                    End If
                End If
            Else
                ' In simulation mode a different message is logged for the folder that would have
                ' been created.
                If WriteToLogFile(True) Then
                    StandardLogFileWriter.WriteLine(" " & SyncLibrary.GetResourceString("Message0117", FolderToBeCreated))
                End If
            End If

            ' Counters and flags change only on success, so a failed folder stays marked as
            ' missing and keeps its action.
            If Not ErrorFound Then
                ' Change folder data to processed
                TotalNumberSubFolders += 1
                If CreateInSourceOrTarget = SynchronizationResult.SOURCE_OR_TARGET_FOLDER.TargetFolder Then
                    ' Copy source folder data to target folder data
                    CurrentFolderInfo.FolderExistsInTarget = True
                    ' The new folder takes over the attributes of the side it mirrors, and the
                    ' parent's subfolder count on the created side goes up by one.
                    CurrentFolderInfo.AttributesTarget = CurrentFolderInfo.AttributesSource
                    UpperFolderInfo.NumberOfSubfoldersTarget += 1
                Else
                    CurrentFolderInfo.FolderExistsInSource = True
                    CurrentFolderInfo.AttributesSource = CurrentFolderInfo.AttributesTarget
                    UpperFolderInfo.NumberOfSubfoldersSource += 1
                End If
                ' Marked done so that DetermineFolderAction will not give this folder a new action
                ' if it is evaluated again.
                CurrentFolderInfo.Action = FOLDER_ACTION.ActionAlreadyDone
            End If
            ' Both records go back to the tree: the parent first, with its new count and any flags
            ' set by the recursive call, then this folder.
            CurrentFolder.Parent.Tag = UpperFolderInfo
            CurrentFolder.Tag = CurrentFolderInfo
        End If

    End Sub

#End Region ' Create new folder if required

#Region "Action/actionflag routines"

    ' **********************************************************
    ' *  Set the icon index for the folders for deletion
    ' **********************************************************
    Private Sub SetFolderIndexIfRequired(ByRef CurrentFolderInfo As ReadFolderData.FOLDER_INFORMATION)
        ' Indexes are fetched only for the two delete actions, and only outside simulation; in all
        ' other cases the stored indexes are left as they are.
        If Not CurrentSimulateOnly Then
            If CurrentFolderInfo.Action = FOLDER_ACTION.DeleteSourceFolder Then
                ' Two lookups on the side being deleted from: one for the normal icon and one for
                ' the selected icon, taking the symbolic link or junction flag of that side into
                ' account.
                CurrentFolderInfo.FolderIconIndex = SystemImageListManager.GetSystemIconIndex(CurrentFolderInfo.FullNameSource, True, True, False, CurrentFolderInfo.SourceIsSymBolicLinkOrJunction)
                CurrentFolderInfo.FolderSelectedIconIndex = SystemImageListManager.GetSystemIconIndex(CurrentFolderInfo.FullNameSource, True, True, True, CurrentFolderInfo.SourceIsSymBolicLinkOrJunction)
            ElseIf CurrentFolderInfo.Action = FOLDER_ACTION.DeleteTargetFolder Then
                CurrentFolderInfo.FolderIconIndex = SystemImageListManager.GetSystemIconIndex(CurrentFolderInfo.FullNameTarget, True, True, False, CurrentFolderInfo.TargetIsSymBolicLinkOrJunction)
                CurrentFolderInfo.FolderSelectedIconIndex = SystemImageListManager.GetSystemIconIndex(CurrentFolderInfo.FullNameTarget, True, True, True, CurrentFolderInfo.TargetIsSymBolicLinkOrJunction)
            End If
        End If
    End Sub

#End Region ' Action/actionflag routines

#Region "Synchronization of files"

    ' *********************************************************************************************
    ' *  This function determines and executes the actions for all files of one folder.
    ' *********************************************************************************************
    Private Sub SyncAllFilesForOneFolder(CurrentFolder As TreeNode)

        ' Shared by all files of the folder; once a folder creation sets it, the loop ends right
        ' away, so it is never True on entry to a later CreateNewFolder call.
        Dim ErrorFound As Boolean
        Dim SyncAction As SynchronizationResult.SYNC_RESULT_ACTION
        Dim CurrentFolderInfo As ReadFolderData.FOLDER_INFORMATION
        Dim CurrentFileInfo As ReadFolderData.FILE_INFORMATION
        Dim ShortFolderName As String = ""
        Dim FileName As String = ""
        Dim ProgressMessage As String = ""
        Dim ErrorMessage As String = ""

        ' The folder record is changed throughout the loop and written back to the node only once,
        ' at the end.
        CurrentFolderInfo = CurrentFolder.Tag
        ShortFolderName = SyncLibrary.ShortenFolderForMessaging(IIf(CurrentFolderInfo.FolderExistsInSource, CurrentFolderInfo.FullNameSource, CurrentFolderInfo.FullNameTarget))

        For FileIndex As Integer = 0 To CurrentFolderInfo.Files.Count - 1
            ' Uses the source short name when there is one and otherwise the target name, so files
            ' that exist only in the target are still named.
            FileName = IIf(CurrentFolderInfo.Files(FileIndex).ShortNameSource <> "", CurrentFolderInfo.Files(FileIndex).ShortNameSource, CurrentFolderInfo.Files(FileIndex).ShortNameTarget)
            If CurrentSimulateOnly Then
                ' The progress text keeps the literal $verb and $percentage placeholders after the
                ' file name; the same text is passed on to DetermineFileAction.
                ProgressMessage = SyncLibrary.GetResourceString("Message0114", CurrentRule.RuleNumber, ShortFolderName, Nothing) & " ($verb" & FileName & " $percentage%)"
            Else
                ProgressMessage = SyncLibrary.GetResourceString("Message0115", CurrentRule.RuleNumber, ShortFolderName, Nothing) & " ($verb" & FileName & " $percentage%)"
            End If
            FillProgressStringForStatusBar(ProgressMessage, "", -1)

            CurrentFileInfo = CurrentFolderInfo.Files(FileIndex)
            ' DetermineFileAction also fills SyncAction, used by the conflict branch, and
            ' ErrorMessage, used by the error branch.
            CurrentFileInfo.Action = DetermineFileAction(CurrentFileInfo, ProgressMessage, SyncAction, ErrorMessage)

            If SyncOptions.pCurrentOptions.LoggingTechnicalDetailsEnabled Then
                SyncLibrary.LogSpecial("Action for file '" & CurrentFileInfo.RelativeFileName & "' is: " & CurrentFileInfo.Action.ToString & ".")
            End If

            Select Case CurrentFileInfo.Action
                Case FILE_ACTION.DeleteSourceFile
                    ' The folder icon is fetched at most once per folder: -1 means no index yet,
                    ' and later deletions reuse the stored one.
                    If Not CurrentSimulateOnly And CurrentFolderInfo.FolderIconIndex = -1 Then
                        CurrentFolderInfo.FolderIconIndex = SystemImageListManager.GetSystemIconIndex(CurrentFolderInfo.FullNameSource, True, True, False, CurrentFolderInfo.SourceIsSymBolicLinkOrJunction)
                        CurrentFolderInfo.FolderSelectedIconIndex = SystemImageListManager.GetSystemIconIndex(CurrentFolderInfo.FullNameSource, True, True, True, CurrentFolderInfo.SourceIsSymBolicLinkOrJunction)
                    End If
                    ' The folder's source file count drops only when the delete routine reports
                    ' success.
                    If DeleteFileFromFolder(CurrentFileInfo.PrimaryKey, CurrentFolderInfo.FullNameSource, CurrentFileInfo.FullNameSource, CurrentFileInfo.ShortNameSource, CurrentFileInfo.RelativeFileName, CurrentFileInfo.SizeSource, CurrentFileInfo.SizeTarget, CurrentFileInfo.DateSource, CurrentFileInfo.DateTarget, CurrentFileInfo.FileExistsInSource, CurrentFileInfo.FileExistsInTarget, CurrentFileInfo.SourceIsSymBolicLinkOrJunction, CurrentFileInfo.TargetIsSymBolicLinkOrJunction, SynchronizationResult.SOURCE_OR_TARGET_FOLDER.SourceFolder, CurrentFolderInfo.FolderIconIndex, CurrentFolderInfo.FolderSelectedIconIndex) Then
                        CurrentFolderInfo.NumberOfFilesSource -= 1
                    End If

                Case FILE_ACTION.DeleteTargetFile
                    If Not CurrentSimulateOnly And CurrentFolderInfo.FolderIconIndex = -1 Then
                        CurrentFolderInfo.FolderIconIndex = SystemImageListManager.GetSystemIconIndex(CurrentFolderInfo.FullNameTarget, True, True, False, CurrentFolderInfo.TargetIsSymBolicLinkOrJunction)
                        CurrentFolderInfo.FolderSelectedIconIndex = SystemImageListManager.GetSystemIconIndex(CurrentFolderInfo.FullNameTarget, True, True, True, CurrentFolderInfo.TargetIsSymBolicLinkOrJunction)
                    End If
                    If DeleteFileFromFolder(CurrentFileInfo.PrimaryKey, CurrentFolderInfo.FullNameTarget, CurrentFileInfo.FullNameTarget, CurrentFileInfo.ShortNameTarget, CurrentFileInfo.RelativeFileName, CurrentFileInfo.SizeSource, CurrentFileInfo.SizeTarget, CurrentFileInfo.DateSource, CurrentFileInfo.DateTarget, CurrentFileInfo.FileExistsInSource, CurrentFileInfo.FileExistsInTarget, CurrentFileInfo.SourceIsSymBolicLinkOrJunction, CurrentFileInfo.TargetIsSymBolicLinkOrJunction, SynchronizationResult.SOURCE_OR_TARGET_FOLDER.TargetFolder, CurrentFolderInfo.FolderIconIndex, CurrentFolderInfo.FolderSelectedIconIndex) Then
                        CurrentFolderInfo.NumberOfFilesTarget -= 1
                    End If

                ' Deletions that are part of a rename or move are handed to
                ' HandleActionForRenamedFile together with the side they apply to.
                Case FILE_ACTION.DeleteSourceFileWithMove
                    HandleActionForRenamedFile(CurrentFolderInfo, CurrentFileInfo, SynchronizationResult.SOURCE_OR_TARGET_FOLDER.SourceFolder)

                Case FILE_ACTION.DeleteTargetFileWithMove
                    HandleActionForRenamedFile(CurrentFolderInfo, CurrentFileInfo, SynchronizationResult.SOURCE_OR_TARGET_FOLDER.TargetFolder)

                Case FILE_ACTION.SyncFileFromSourceToTarget
                    ' A folder whose action was NoAction may not exist yet in the target; it is
                    ' created here, just before its first file is copied in.
                    If Not CurrentFolderInfo.FolderExistsInTarget Then
                        ' Create the target folder first
                        CreateNewFolder(CurrentFolderInfo.FullNameTarget, SynchronizationResult.SOURCE_OR_TARGET_FOLDER.TargetFolder, CurrentFolder, CurrentFolderInfo, ErrorFound)
                        If ErrorFound Then
                            ' If the folder cannot be created, no further files of this folder are
                            ' handled, and the folder record is still written back after the loop.
                            Exit For
                        End If
                    End If
                    ' The folder arguments are always source first, then target. The file name and
                    ' date come from the side copied from and the existence flag from the
                    ' receiving side, which also picks the result action: update when the file
                    ' exists there, create when it does not.
                    If SynchronizeFile(CurrentFileInfo.PrimaryKey, CurrentFileInfo.Action, CurrentFolderInfo.FullNameSource, CurrentFileInfo.ShortNameSource, CurrentFolderInfo.FullNameTarget, CurrentFileInfo.FileExistsInTarget, CurrentFileInfo.DateSource, CType(IIf(CurrentFileInfo.FileExistsInTarget, SynchronizationResult.SYNC_RESULT_ACTION.SyncFileFromSourceToTarget, SynchronizationResult.SYNC_RESULT_ACTION.CreateTargetFile), SynchronizationResult.SYNC_RESULT_ACTION), CurrentFileInfo.SizeSource, CurrentFileInfo.SizeTarget, CurrentFileInfo.DateSource, CurrentFileInfo.DateTarget, CurrentFileInfo.FileExistsInSource, CurrentFileInfo.FileExistsInTarget, CurrentFileInfo.SourceIsSymBolicLinkOrJunction, CurrentFileInfo.TargetIsSymBolicLinkOrJunction, CurrentFileInfo.CreationTimeSource, CurrentFileInfo.LastAccessTimeSource, CurrentFileInfo.AttributesSource, CurrentFileInfo.CreationTimeTarget, CurrentFileInfo.LastAccessTimeTarget, CurrentFileInfo.AttributesTarget) AndAlso Not CurrentFileInfo.FileExistsInTarget Then
                        ' Only a newly created copy changes the flags and counts; an update of an
                        ' existing file leaves them as they are.
                        CurrentFileInfo.FileExistsInTarget = True
                        CurrentFolderInfo.NumberOfFilesTarget += 1
                    End If

                Case FILE_ACTION.SyncFileFromTargetToSource
                    ' The mirror of the source-to-target case: the source folder is created on
                    ' demand before the first file is copied back into it.
                    If Not CurrentFolderInfo.FolderExistsInSource Then
                        ' Create the source folder first
                        CreateNewFolder(CurrentFolderInfo.FullNameSource, SynchronizationResult.SOURCE_OR_TARGET_FOLDER.SourceFolder, CurrentFolder, CurrentFolderInfo, ErrorFound)
                        If ErrorFound Then
                            Exit For
                        End If
                    End If
                    ' Same argument order as above, with the target name and date as the sending
                    ' side and the source existence flag choosing between update and create.
                    If SynchronizeFile(CurrentFileInfo.PrimaryKey, CurrentFileInfo.Action, CurrentFolderInfo.FullNameSource, CurrentFileInfo.ShortNameTarget, CurrentFolderInfo.FullNameTarget, CurrentFileInfo.FileExistsInSource, CurrentFileInfo.DateTarget, CType(IIf(CurrentFileInfo.FileExistsInSource, SynchronizationResult.SYNC_RESULT_ACTION.SyncFileFromTargetToSource, SynchronizationResult.SYNC_RESULT_ACTION.CreateSourceFile), SynchronizationResult.SYNC_RESULT_ACTION), CurrentFileInfo.SizeSource, CurrentFileInfo.SizeTarget, CurrentFileInfo.DateSource, CurrentFileInfo.DateTarget, CurrentFileInfo.FileExistsInSource, CurrentFileInfo.FileExistsInTarget, CurrentFileInfo.SourceIsSymBolicLinkOrJunction, CurrentFileInfo.TargetIsSymBolicLinkOrJunction, CurrentFileInfo.CreationTimeSource, CurrentFileInfo.LastAccessTimeSource, CurrentFileInfo.AttributesSource, CurrentFileInfo.CreationTimeTarget, CurrentFileInfo.LastAccessTimeTarget, CurrentFileInfo.AttributesTarget) AndAlso Not CurrentFileInfo.FileExistsInSource Then
                        CurrentFileInfo.FileExistsInSource = True
                        CurrentFolderInfo.NumberOfFilesSource += 1
                    End If

                Case FILE_ACTION.ConflictFound
                    ' A conflict is listed with the action from DetermineFileAction, under the
                    ' name of the side the file exists on; no file is changed.
                    AddEntryInCollection(CurrentFileInfo.PrimaryKey, IIf(CurrentFileInfo.FileExistsInSource, CurrentFileInfo.ShortNameSource, CurrentFileInfo.ShortNameTarget), CurrentFolderInfo.RelativeFolderName, SyncAction, "", CurrentFileInfo.SizeSource, CurrentFileInfo.SizeTarget, CurrentFileInfo.DateSource, CurrentFileInfo.DateTarget, CurrentFileInfo.SourceIsSymBolicLinkOrJunction, CurrentFileInfo.TargetIsSymBolicLinkOrJunction, CType(IIf(CurrentFileInfo.FileExistsInSource, SynchronizationResult.SOURCE_OR_TARGET_FOLDER.SourceFolder, SynchronizationResult.SOURCE_OR_TARGET_FOLDER.TargetFolder), SynchronizationResult.SOURCE_OR_TARGET_FOLDER), -1, False, CurrentFolderInfo.FolderIconIndex, CurrentFolderInfo.FolderSelectedIconIndex, False, CurrentFileInfo.FileExistsInSource, CurrentFileInfo.FileExistsInTarget)
                    ' The database entries of both sides are set to exist after processing, for a
                    ' conflict as well, although nothing was copied.
                    If SyncLibrary.UseSyncDatabase(CurrentRule) And Not CurrentSimulateOnly Then
                        CurrentSyncDatabase.SetFileInSourceDatabaseToExistsAfterProcessing(CurrentFileInfo.RelativeFileName)
                        CurrentSyncDatabase.SetFileInTargetDatabaseToExistsAfterProcessing(CurrentFileInfo.RelativeFileName)
                    End If
                    ' The conflict message names the file, its folder as "..\" followed by the
                    ' folder part of the relative file name, and the text of the proposed action
                    ' without its final dot.
                    AddConflictMessage(CurrentRule.RuleNumber, SyncLibrary.GetResourceString("Message0193", IIf(CurrentFileInfo.FileExistsInSource, CurrentFileInfo.ShortNameSource, CurrentFileInfo.ShortNameTarget), "..\" & SyncLibrary.GetPathFromFileOrFolderName(CurrentFileInfo.RelativeFileName), SyncLibrary.MessageWithoutDot(SyncLibrary.GetResourceString(GetResourceKeyForSyncAction(SyncAction, CurrentSimulateOnly), Nothing, Nothing, Nothing))))

                Case FILE_ACTION.NoActionRequired
                    If Not CurrentSimulateOnly Then
                        ' Database rows are written only for files present on both sides and only
                        ' outside simulation; both sides get the same hash value.
                        If SyncLibrary.UseSyncDatabase(CurrentRule) AndAlso (CurrentFileInfo.FileExistsInSource And CurrentFileInfo.FileExistsInTarget) Then
                            Dim HashValue As String = ""
                            ' The hash stored for the source is reused when there is one, so SHA-1
                            ' is computed from the source file only when no stored hash exists;
                            ' when hashes are not stored, an empty value is written.
                            If StoreHashInDatabase() Then
                                If CurrentFileInfo.HashValueSourceInSyncDatabase > "" Then
                                    HashValue = CurrentFileInfo.HashValueSourceInSyncDatabase
                                Else
                                    HashValue = GetSHA1HashForFile(CurrentFileInfo.FullNameSource)
                                End If
                            End If
                            CurrentSyncDatabase.AddSourceFileToDatabase(CurrentFileInfo.RelativeFileName, CurrentFileInfo.DateSource, CurrentFileInfo.SizeSource, HashValue)
                            CurrentSyncDatabase.AddTargetFileToDatabase(CurrentFileInfo.RelativeFileName, CurrentFileInfo.DateTarget, CurrentFileInfo.SizeTarget, HashValue)
                        End If
                        ' Only for Copy and Backup, the target file's dates and attributes are
                        ' aligned with the source even though no copy was needed.
                        If CurrentRule.SyncType = SyncLibrary.SYNC_TYPE.Copy Or CurrentRule.SyncType = SyncLibrary.SYNC_TYPE.Backup Then
                            SetAttributesAndDatesOfSynchronizedFile(CurrentFileInfo.FullNameTarget, False, CurrentFileInfo.CreationTimeSource, CurrentFileInfo.LastAccessTimeSource, CurrentFileInfo.AttributesSource, CurrentFileInfo.CreationTimeTarget, CurrentFileInfo.LastAccessTimeTarget, CurrentFileInfo.AttributesTarget)
                            ' Adjust the case of the target file name to the source file name
                            If CurrentFileInfo.ShortNameSource.ToLower = CurrentFileInfo.ShortNameTarget.ToLower And CurrentFileInfo.ShortNameSource <> CurrentFileInfo.ShortNameTarget Then
                                SyncLibrary.RenameFile(CurrentFileInfo.FullNameTarget, SyncLibrary.FolderWithSlash(SyncLibrary.GetPathFromFileOrFolderName(CurrentFileInfo.FullNameTarget)) & CurrentFileInfo.ShortNameSource)
                            End If
                        End If
                    End If

                ' The file is missing on both sides, so only its database entries are set to exist
                ' after processing, and only outside simulation.
                Case FILE_ACTION.NoActionBecauseFileDoesNotExistInBothFolders
                    If SyncLibrary.UseSyncDatabase(CurrentRule) And Not CurrentSimulateOnly Then
                        CurrentSyncDatabase.SetFileInSourceDatabaseToExistsAfterProcessing(CurrentFileInfo.RelativeFileName)
                        CurrentSyncDatabase.SetFileInTargetDatabaseToExistsAfterProcessing(CurrentFileInfo.RelativeFileName)
                    End If

                Case FILE_ACTION.NoActionBecauseOfUserChoice
                    ' The user's no-action choice is listed as NoAction; unlike the conflict
                    ' branch, the side argument follows the folder's existence, not the file's.
                    AddEntryInCollection(CurrentFileInfo.PrimaryKey, IIf(CurrentFileInfo.FileExistsInSource, CurrentFileInfo.ShortNameSource, CurrentFileInfo.ShortNameTarget), CurrentFolderInfo.RelativeFolderName, SynchronizationResult.SYNC_RESULT_ACTION.NoAction, "", CurrentFileInfo.SizeSource, CurrentFileInfo.SizeTarget, CurrentFileInfo.DateSource, CurrentFileInfo.DateTarget, CurrentFileInfo.SourceIsSymBolicLinkOrJunction, CurrentFileInfo.TargetIsSymBolicLinkOrJunction, CType(IIf(CurrentFolderInfo.FolderExistsInSource, SynchronizationResult.SOURCE_OR_TARGET_FOLDER.SourceFolder, SynchronizationResult.SOURCE_OR_TARGET_FOLDER.TargetFolder), SynchronizationResult.SOURCE_OR_TARGET_FOLDER), -1, False, CurrentFolderInfo.FolderIconIndex, CurrentFolderInfo.FolderSelectedIconIndex, False, CurrentFileInfo.FileExistsInSource, CurrentFileInfo.FileExistsInTarget)
                    If SyncLibrary.UseSyncDatabase(CurrentRule) And Not CurrentSimulateOnly Then
                        CurrentSyncDatabase.SetFileInSourceDatabaseToExistsAfterProcessing(CurrentFileInfo.RelativeFileName)
                        CurrentSyncDatabase.SetFileInTargetDatabaseToExistsAfterProcessing(CurrentFileInfo.RelativeFileName)
                    End If

                Case FILE_ACTION.NoActionBecauseOfError
                    ' The text filled in by DetermineFileAction is recorded as a rule error, and
                    ' the file is otherwise left alone.
                    AddErrorMessage(CurrentRule.RuleNumber, ErrorMessage)
                    If SyncLibrary.UseSyncDatabase(CurrentRule) And Not CurrentSimulateOnly Then
                        CurrentSyncDatabase.SetFileInSourceDatabaseToExistsAfterProcessing(CurrentFileInfo.RelativeFileName)
                        CurrentSyncDatabase.SetFileInTargetDatabaseToExistsAfterProcessing(CurrentFileInfo.RelativeFileName)
                    End If
            End Select

            ' Each file is marked done and stored back into the folder's Files list before any
            ' stop check, so a cancel never leaves a half-recorded file.
            CurrentFileInfo.Action = FILE_ACTION.ActionAlreadyDone
            CurrentFolderInfo.Files(FileIndex) = CurrentFileInfo

            ' Checked after each file, so a cancel or blocking error ends the folder between
            ' files, never in the middle of one.
            If StopCurrentProcess() Or BlockingErrorFoundForThisRule() Then
                Exit For
            End If
        Next

        ' Writes back the folder record with the changed file list, counts, icon indexes and any
        ' flags set by an on-demand folder creation.
        CurrentFolder.Tag = CurrentFolderInfo

    End Sub

#End Region

End Module

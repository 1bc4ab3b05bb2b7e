' Applies a user's change of sync action to one found result and keeps every result that depends
' on it consistent. StartActionChange sets the new action through HandleResultDueToActionChange,
' which also moves the FinalProgressInfo totals from the old action to the new one. It then
' spreads the change to parent folders, into a folder's contents and over to the paired result of
' a move. All of these scan FoundResultsArray and compare lowercased tree paths, and
' GetNewActionForMatchedFile decides whether a move pair stays together or is split. A separate
' pass collects every result whose action now differs from its original into ChangedFolderActions
' or ChangedFileActions, under a key made of the rule number and the relative path.
Imports System.IO
Imports System.Runtime.ConstrainedExecution
Imports System.Security.Permissions

Partial Public Class FilesForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Entry point for one user change. The order matters: the result itself is updated first, then
    ''' its parent folders, then a folder's contents, and last its move partner. Each later step
    ''' reads SyncAction and OriginalSyncAction as they stand after the earlier steps.
    ''' </summary>
    Private Sub StartActionChange(ByRef CurrentResult As SynchronizationResult, ByVal NewSyncAction As SynchronizationResult.SYNC_RESULT_ACTION)
        ' If the action is unchanged, no statistics change and nothing is propagated. The move
        ' partner is still re-evaluated at the end.
        If CurrentResult.SyncAction <> NewSyncAction Then
            HandleResultDueToActionChange(CurrentResult, NewSyncAction)
            ' Only actions that need the parent folders to exist, or that revert to NoAction, are
            ' pushed upwards. Delete actions leave the parents as they are.
            If NewSyncAction = SynchronizationResult.SYNC_RESULT_ACTION.NoAction Or
                    NewSyncAction = SynchronizationResult.SYNC_RESULT_ACTION.CreateSourceFolder Or
                    NewSyncAction = SynchronizationResult.SYNC_RESULT_ACTION.CreateTargetFolder Or
                    NewSyncAction = SynchronizationResult.SYNC_RESULT_ACTION.CreateSourceFile Or
                    NewSyncAction = SynchronizationResult.SYNC_RESULT_ACTION.CreateSourceFileWithMove Or
                    NewSyncAction = SynchronizationResult.SYNC_RESULT_ACTION.CreateTargetFile Or
                    NewSyncAction = SynchronizationResult.SYNC_RESULT_ACTION.CreateTargetFileWithMove Or
                    NewSyncAction = SynchronizationResult.SYNC_RESULT_ACTION.SyncFileFromSourceToTarget Or
                    NewSyncAction = SynchronizationResult.SYNC_RESULT_ACTION.SyncFileFromTargetToSource Then
                ' The original action is passed so that a change to NoAction can undo whatever the
                ' original action had required of the parent folders.
                SetSyncActionForAllParentFolders(CurrentResult.OriginalSyncAction, NewSyncAction, CurrentResult.ReferenceToTreeNode)
            End If
            ' Only folder results with a folder-level action or NoAction reach the subtree pass.
            ' Because of this, the Select Case in SetSyncActionForAllSubFoldersAndFiles always
            ' finds a matching case.
            If CurrentResult.IsFolderAction And
                    (NewSyncAction = SynchronizationResult.SYNC_RESULT_ACTION.NoAction Or
                    NewSyncAction = SynchronizationResult.SYNC_RESULT_ACTION.CreateSourceFolder Or
                    NewSyncAction = SynchronizationResult.SYNC_RESULT_ACTION.CreateTargetFolder Or
                    NewSyncAction = SynchronizationResult.SYNC_RESULT_ACTION.DeleteSourceFolder Or
                    NewSyncAction = SynchronizationResult.SYNC_RESULT_ACTION.DeleteTargetFolder) Then
                ' A folder's own path is its parent reference plus its short name, which equals
                ' the ReferenceToTreeNode of its direct children. For example, a folder with
                ' reference "1\docs" and short name "a" covers items whose reference is "1\docs\a"
                ' or lies below it.
                SetSyncActionForAllSubFoldersAndFiles(CurrentResult.ReferenceToTreeNode & "\" & CurrentResult.ShortName, False, CurrentResult.OriginalSyncAction,
                    NewSyncAction, CurrentResult.SyncResultMessage)
            End If
        End If
        ' Runs even when the action did not change, so a move partner is realigned every time the
        ' user picks an action.
        HandleMatchedFileDueToActionChangeOfFile(CurrentResult, NewSyncAction)
    End Sub

    ''' <summary>
    ''' Keeps the other half of a move pair consistent with the result the user changed. Nothing
    ''' happens when the result has no MatchingSyncResult.
    ''' </summary>
    Private Sub HandleMatchedFileDueToActionChangeOfFile(ByVal CurrentResult As SynchronizationResult, ByVal NewSyncActionCurrentResult As SynchronizationResult.SYNC_RESULT_ACTION)
        If Not IsNothing(CurrentResult.MatchingSyncResult) Then
            Dim MatchedSyncResult As SynchronizationResult
            Dim OldSyncActionMatchedFile As SynchronizationResult.SYNC_RESULT_ACTION
            Dim NewSyncActionMatchedFile As SynchronizationResult.SYNC_RESULT_ACTION

            MatchedSyncResult = CurrentResult.MatchingSyncResult
            OldSyncActionMatchedFile = MatchedSyncResult.SyncAction

            'Determine the new SyncAction of MatchedSyncResult
            NewSyncActionMatchedFile = GetNewActionForMatchedFile(CurrentResult.OriginalSyncAction, NewSyncActionCurrentResult, OldSyncActionMatchedFile)
            ' The partner is only touched when its computed action differs from its current one.
            ' This avoids a second statistics update for an unchanged action.
            If OldSyncActionMatchedFile <> NewSyncActionMatchedFile Then
                HandleResultDueToActionChange(MatchedSyncResult, NewSyncActionMatchedFile)
                ' If the partner now creates a file, its own parent folders must exist as well, so
                ' they are updated the same way as for the primary result.
                If NewSyncActionMatchedFile = SynchronizationResult.SYNC_RESULT_ACTION.CreateSourceFile Or
                        NewSyncActionMatchedFile = SynchronizationResult.SYNC_RESULT_ACTION.CreateSourceFileWithMove Or
                        NewSyncActionMatchedFile = SynchronizationResult.SYNC_RESULT_ACTION.CreateTargetFile Or
                        NewSyncActionMatchedFile = SynchronizationResult.SYNC_RESULT_ACTION.CreateTargetFileWithMove Then
                    SetSyncActionForAllParentFolders(MatchedSyncResult.OriginalSyncAction, NewSyncActionMatchedFile, MatchedSyncResult.ReferenceToTreeNode)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Decides the partner's action from the primary result's original action. Restoring the
    ''' original move action re-pairs the partner, and any other choice turns a partnered move into
    ''' a plain create or delete. For example, with original CreateTargetFileWithMove, a new
    ''' NoAction and a partner at DeleteTargetFileWithMove, the result is DeleteTargetFile.
    ''' </summary>
    Private Function GetNewActionForMatchedFile(ByVal OriginalSyncActionCurrentResult As SynchronizationResult.SYNC_RESULT_ACTION,
                                                ByVal NewSyncActionCurrentResult As SynchronizationResult.SYNC_RESULT_ACTION,
                                                ByVal OldSyncActionMatchedFile As SynchronizationResult.SYNC_RESULT_ACTION) As SynchronizationResult.SYNC_RESULT_ACTION
        Dim ReturnAction As SynchronizationResult.SYNC_RESULT_ACTION
        ' Default: the partner keeps its current action. This covers every original action that is
        ' not one of the four move actions.
        ReturnAction = OldSyncActionMatchedFile
        If OriginalSyncActionCurrentResult = SynchronizationResult.SYNC_RESULT_ACTION.CreateSourceFileWithMove Then
            If NewSyncActionCurrentResult = SynchronizationResult.SYNC_RESULT_ACTION.CreateSourceFileWithMove Then
                ' The primary result is back at its original create-with-move, so the partner
                ' becomes the matching delete-with-move again.
                ReturnAction = SynchronizationResult.SYNC_RESULT_ACTION.DeleteSourceFileWithMove
            ElseIf OldSyncActionMatchedFile = SynchronizationResult.SYNC_RESULT_ACTION.DeleteSourceFileWithMove Then
                ' The move is broken, so the partner becomes a plain delete. Its bytes then count
                ' in the statistics, which they do not for a delete-with-move.
                ReturnAction = SynchronizationResult.SYNC_RESULT_ACTION.DeleteSourceFile
            End If
        ElseIf OriginalSyncActionCurrentResult = SynchronizationResult.SYNC_RESULT_ACTION.CreateTargetFileWithMove Then
            If NewSyncActionCurrentResult = SynchronizationResult.SYNC_RESULT_ACTION.CreateTargetFileWithMove Then
                ReturnAction = SynchronizationResult.SYNC_RESULT_ACTION.DeleteTargetFileWithMove
            ElseIf OldSyncActionMatchedFile = SynchronizationResult.SYNC_RESULT_ACTION.DeleteTargetFileWithMove Then
                ReturnAction = SynchronizationResult.SYNC_RESULT_ACTION.DeleteTargetFile
            End If
        ElseIf OriginalSyncActionCurrentResult = SynchronizationResult.SYNC_RESULT_ACTION.DeleteSourceFileWithMove Then
            If NewSyncActionCurrentResult = SynchronizationResult.SYNC_RESULT_ACTION.DeleteSourceFileWithMove Then
                ' The mirror case: restoring a delete-with-move re-pairs the partner as a
                ' create-with-move.
                ReturnAction = SynchronizationResult.SYNC_RESULT_ACTION.CreateSourceFileWithMove
            ElseIf OldSyncActionMatchedFile = SynchronizationResult.SYNC_RESULT_ACTION.CreateSourceFileWithMove Then
                ' A plain create is counted with its file length, unlike a create-with-move.
                ReturnAction = SynchronizationResult.SYNC_RESULT_ACTION.CreateSourceFile
            End If
        ElseIf OriginalSyncActionCurrentResult = SynchronizationResult.SYNC_RESULT_ACTION.DeleteTargetFileWithMove Then
            If NewSyncActionCurrentResult = SynchronizationResult.SYNC_RESULT_ACTION.DeleteTargetFileWithMove Then
                ReturnAction = SynchronizationResult.SYNC_RESULT_ACTION.CreateTargetFileWithMove
            ElseIf OldSyncActionMatchedFile = SynchronizationResult.SYNC_RESULT_ACTION.CreateTargetFileWithMove Then
                ReturnAction = SynchronizationResult.SYNC_RESULT_ACTION.CreateTargetFile
            End If
        End If
        GetNewActionForMatchedFile = ReturnAction
    End Function

    ''' <summary>
    ''' Applies a folder's action to every result inside or below CurrentReferenceToTree.
    ''' Sub-folders take the folder action itself, while files take the matching file action, or
    ''' their own original action when the folder is reverted. SetActionToOriginalAction forces
    ''' every result back to its OriginalSyncAction.
    ''' </summary>
    Private Sub SetSyncActionForAllSubFoldersAndFiles(ByVal CurrentReferenceToTree As String, ByVal SetActionToOriginalAction As Boolean,
                                                     ByVal OriginalSyncActionFolder As SynchronizationResult.SYNC_RESULT_ACTION,
                                                     ByVal NewSyncActionFolder As SynchronizationResult.SYNC_RESULT_ACTION,
                                                      ByVal NewFolderSyncMessage As String)
        Dim Counter As Integer
        Dim NewSyncAction As SynchronizationResult.SYNC_RESULT_ACTION
        Dim SyncResult As SynchronizationResult

        'Important: Do not adjust the SynchronizationResult as parameter ByRef, because this would break for-loop!

        CurrentReferenceToTree = CurrentReferenceToTree.ToLower
        ' Each result in FoundResultsArray is checked once. Changes made through
        ' HandleResultDueToActionChange inside the loop do not add or remove entries.
        For Counter = 0 To FoundResultsArray.Count - 1
            SyncResult = FoundResultsArray(Counter)
            ' A result is inside the subtree when its reference equals the folder path or starts
            ' with the folder path followed by "\". For example, with "1\docs" the references
            ' "1\docs" and "1\docs\sub" match, but "1\docsold" does not, because the character
            ' after the prefix must be a backslash.
            If SyncResult.ReferenceToTreeNode.Length = CurrentReferenceToTree.Length And
                            SyncResult.ReferenceToTreeNode.ToLower = CurrentReferenceToTree OrElse
                    SyncResult.ReferenceToTreeNode.Length > CurrentReferenceToTree.Length And
                            Mid(SyncResult.ReferenceToTreeNode.ToLower, 1, CurrentReferenceToTree.Length + 1).ToLower = CurrentReferenceToTree & "\" Then
                ' Sub-folders take the folder action unchanged, or their own original action when
                ' resetting.
                If SyncResult.IsFolderAction Then
                    If SetActionToOriginalAction Then
                        'Set back to the original folder sync action.
                        HandleResultDueToActionChange(SyncResult, SyncResult.OriginalSyncAction)
                    Else
                        'Set new folder sync action
                        HandleResultDueToActionChange(SyncResult, NewSyncActionFolder)
                    End If
                Else
                    'Adjust the file sync action long the lines of the folder sync action
                    If (Not IsNothing(OriginalSyncActionFolder) AndAlso NewSyncActionFolder = OriginalSyncActionFolder) Or SetActionToOriginalAction Then
                        'Set back to original sync action.
                        NewSyncAction = SyncResult.OriginalSyncAction
                    Else
                        'Apply new action for folder to files other than the folder. This means that files should be created or deleted if the action of the 
                        'folder changed.
                        Select Case NewSyncActionFolder
                            ' Each folder action maps to the same kind of file action on the same
                            ' side. NoAction clears any file action, including a pending sync.
                            Case SynchronizationResult.SYNC_RESULT_ACTION.NoAction
                                NewSyncAction = SynchronizationResult.SYNC_RESULT_ACTION.NoAction 'Overrules a case of SyncFileFromSourceToTarget 

                            Case SynchronizationResult.SYNC_RESULT_ACTION.CreateSourceFolder
                                NewSyncAction = SynchronizationResult.SYNC_RESULT_ACTION.CreateSourceFile

                            Case SynchronizationResult.SYNC_RESULT_ACTION.CreateTargetFolder
                                NewSyncAction = SynchronizationResult.SYNC_RESULT_ACTION.CreateTargetFile

                            Case SynchronizationResult.SYNC_RESULT_ACTION.DeleteSourceFolder
                                NewSyncAction = SynchronizationResult.SYNC_RESULT_ACTION.DeleteSourceFile

                            Case SynchronizationResult.SYNC_RESULT_ACTION.DeleteTargetFolder
                                NewSyncAction = SynchronizationResult.SYNC_RESULT_ACTION.DeleteTargetFile
                        End Select
                    End If
                    ' Statistics and the cleared message are handled per file, exactly as for a
                    ' direct user change.
                    HandleResultDueToActionChange(SyncResult, NewSyncAction)
                    If Not IsNothing(SyncResult.MatchingSyncResult) Then
                        Dim MatchedSyncResult As SynchronizationResult
                        MatchedSyncResult = SyncResult.MatchingSyncResult

                        'If the MatchedSyncResult is also a subfolder of the folder, do not adjust it according to the folder action.
                        If MatchedSyncResult.ReferenceToTreeNode.Length = CurrentReferenceToTree.Length And
                            MatchedSyncResult.ReferenceToTreeNode.ToLower = CurrentReferenceToTree OrElse
                    MatchedSyncResult.ReferenceToTreeNode.Length > CurrentReferenceToTree.Length And
                            Mid(MatchedSyncResult.ReferenceToTreeNode.ToLower, 1, CurrentReferenceToTree.Length + 1).ToLower = CurrentReferenceToTree & "\" Then
                            'This is a matched file in the folder. Do not handle this!
                        Else
                            ' Only a partner outside the folder is adjusted. A partner inside the
                            ' folder is reached by the same loop and gets the folder-derived
                            ' action there, rather than being re-paired.
                            HandleMatchedFileDueToActionChangeOfFile(SyncResult, NewSyncAction)
                        End If
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' The single place where a result's action is changed. It moves the statistics from the old
    ''' action to the new one, sets SyncAction and clears SyncResultMessage. When the action is
    ''' unchanged it does nothing at all, so repeated calls are harmless.
    ''' </summary>
    Private Sub HandleResultDueToActionChange(ByRef CurrentResult As SynchronizationResult, ByVal NewSyncAction As SynchronizationResult.SYNC_RESULT_ACTION)
        Dim OldSyncAction As SynchronizationResult.SYNC_RESULT_ACTION

        OldSyncAction = CurrentResult.SyncAction
        ' Without this guard, repeating the same action would subtract and re-add the same totals,
        ' which leaves them unchanged but still clears the message.
        If OldSyncAction <> NewSyncAction Then
            ' The old action is subtracted before the new one is added. For example, going from
            ' CreateTargetFile with a source length of 1000 to NoAction removes one synchronized
            ' file and 1000 bytes and adds nothing back.
            UpdateStatisticsForActionChange(CurrentResult, OldSyncAction, -1)
            UpdateStatisticsForActionChange(CurrentResult, NewSyncAction, 1)
            CurrentResult.SyncAction = NewSyncAction

            Dim DisplayColor As Color
            Dim Index As Integer
            ' Only folders entering or leaving NoAction get a new display colour: dim gray when
            ' excluded, the default fore colour otherwise.
            If CurrentResult.IsFolderAction And
            (OldSyncAction = SynchronizationResult.SYNC_RESULT_ACTION.NoAction Or
             NewSyncAction = SynchronizationResult.SYNC_RESULT_ACTION.NoAction) Then
                If NewSyncAction = SynchronizationResult.SYNC_RESULT_ACTION.NoAction Then
                    DisplayColor = Color.DimGray
                Else
                    DisplayColor = Control.DefaultForeColor
                End If
                ' The tree node key is the folder's parent reference plus its lowercased short
                ' name. A negative index means no tree node was found, and the node list is left
                ' untouched.
                Index = GetTreeNodeListIndex(CurrentResult.ReferenceToTreeNode & "\" & CurrentResult.ShortName.ToLower)
                If Index >= 0 Then
                    Dim NodeInformation As TREE_NODELIST_INFORMATION

                    NodeInformation = TreeNodeList.Item(Index)

                    TreeNodeList.Item(Index) = NodeInformation
                End If
            End If

            'Make sure the current warning is removed
            CurrentResult.SyncResultMessage = ""
        End If
    End Sub

    ''' <summary>
    ''' Adds or removes one action's share of the planned totals, with AddOrSubtract being +1 or -1.
    ''' Bytes are taken from the side the data is read from or deleted on. Move actions count a file
    ''' but no bytes.
    ''' </summary>
    Private Sub UpdateStatisticsForActionChange(ByVal CurrentResult As SynchronizationResult,
                                                ByVal CurrentAction As SynchronizationResult.SYNC_RESULT_ACTION, ByVal AddOrSubtract As Integer)
        Dim CurrentSyncAction As SynchronizationResult.SYNC_RESULT_ACTION

        CurrentSyncAction = CurrentAction
        ' Conflicts and NoAction are never counted, so changing to or from them only affects the
        ' other action.
        If Not (SyncProcessing.ResultActionIsConflict(CurrentSyncAction) Or
                    CurrentSyncAction = SynchronizationResult.SYNC_RESULT_ACTION.NoAction) Then

            ' Creating a source file copies from the target, so the target length is counted.
            If CurrentSyncAction = SynchronizationResult.SYNC_RESULT_ACTION.CreateSourceFile Then
                FinalProgressInfo.NumberOfFilesSynchronized += AddOrSubtract
                'Source file information may not be available if the object to copy file from is no longer available
                FinalProgressInfo.StatisticsBytesSynchronized += AddOrSubtract * CurrentResult.TargetFileLength

            ElseIf CurrentSyncAction = SynchronizationResult.SYNC_RESULT_ACTION.CreateSourceFileWithMove Or
                    CurrentSyncAction = SynchronizationResult.SYNC_RESULT_ACTION.CreateTargetFileWithMove Then
                ' A move is counted as one file without bytes.
                FinalProgressInfo.NumberOfFilesSynchronized += AddOrSubtract

            ElseIf CurrentSyncAction = SynchronizationResult.SYNC_RESULT_ACTION.CreateSourceFolder Or
                    CurrentSyncAction = SynchronizationResult.SYNC_RESULT_ACTION.CreateTargetFolder Then
                ' Folder creation on either side is counted in TotalNumberSubFolders.
                FinalProgressInfo.TotalNumberSubFolders += AddOrSubtract

            ElseIf CurrentSyncAction = SynchronizationResult.SYNC_RESULT_ACTION.CreateTargetFile Then
                FinalProgressInfo.NumberOfFilesSynchronized += AddOrSubtract
                ' Creating a target file copies from the source, so the source length is counted.
                FinalProgressInfo.StatisticsBytesSynchronized += AddOrSubtract * CurrentResult.SourceFileLength

            ElseIf CurrentSyncAction = SynchronizationResult.SYNC_RESULT_ACTION.DeleteSourceFile Then
                FinalProgressInfo.NumberOfFilesDeleted += AddOrSubtract
                ' A deleted source file counts its own source length. Deleting on the target side
                ' uses TargetFileLength.
                FinalProgressInfo.BytesDeleted += AddOrSubtract * CurrentResult.SourceFileLength

            ElseIf CurrentSyncAction = SynchronizationResult.SYNC_RESULT_ACTION.DeleteSourceFileWithMove Or
                    CurrentSyncAction = SynchronizationResult.SYNC_RESULT_ACTION.DeleteTargetFileWithMove Then
                FinalProgressInfo.NumberOfFilesDeleted += AddOrSubtract

            ElseIf CurrentSyncAction = SynchronizationResult.SYNC_RESULT_ACTION.DeleteSourceFolder Or
                    CurrentSyncAction = SynchronizationResult.SYNC_RESULT_ACTION.DeleteTargetFolder Then
                FinalProgressInfo.NumberOfFoldersDeleted += AddOrSubtract

            ElseIf CurrentSyncAction = SynchronizationResult.SYNC_RESULT_ACTION.DeleteTargetFile Then
                FinalProgressInfo.NumberOfFilesDeleted += AddOrSubtract
                FinalProgressInfo.BytesDeleted += AddOrSubtract * CurrentResult.TargetFileLength

            ElseIf CurrentSyncAction = SynchronizationResult.SYNC_RESULT_ACTION.SyncFileFromSourceToTarget Then
                FinalProgressInfo.NumberOfFilesSynchronized += AddOrSubtract
                FinalProgressInfo.StatisticsBytesSynchronized += AddOrSubtract * CurrentResult.SourceFileLength

            ElseIf CurrentSyncAction = SynchronizationResult.SYNC_RESULT_ACTION.SyncFileFromTargetToSource Then
                FinalProgressInfo.NumberOfFilesSynchronized += AddOrSubtract
                FinalProgressInfo.StatisticsBytesSynchronized += AddOrSubtract * CurrentResult.TargetFileLength
            End If
        End If
    End Sub

    ''' <summary>
    ''' Walks every folder result whose path is the given reference or an ancestor of it, and
    ''' adjusts these folders so the new action can be carried out. The two flags below choose which
    ''' side's folders must end up present. Both blocks can run on the same folder, and the second
    ''' block sees the action left by the first.
    ''' </summary>
    Private Sub SetSyncActionForAllParentFolders(ByVal OriginalSyncAction As SynchronizationResult.SYNC_RESULT_ACTION,
                                                 ByVal NewSyncAction As SynchronizationResult.SYNC_RESULT_ACTION,
                                                 ByVal ReferenceToTreeNode As String)
        'This method will, based on the NewSyncAction search backwards all parent folders untill a case where the OriginalSyncAction of the parent folder is the same
        'as the NewSyncAction. If found, all folders between that position and the original File/Folder will be updated with the new action again.
        'If the NewSyncAction is NoAction then the parent folders will be sync-ed together with the lowest level folder.

        Dim Counter As Integer
        Dim SyncResult As SynchronizationResult
        Dim SetParentFoldersToCreateNew, SetParentFoldersToCreateOpposite, SetParentFoldersToBeSynced As Boolean
        Dim FolderPath, CurrentReferenceToTreeNode As String

        ' Set when the new action needs the folders to exist on the source side, or when a revert
        ' to NoAction undoes an original action that touched the target side or deleted on the
        ' source side. Sync actions in either direction set this flag.
        SetParentFoldersToBeSynced = False
        If NewSyncAction = SynchronizationResult.SYNC_RESULT_ACTION.NoAction Then
            If OriginalSyncAction = SynchronizationResult.SYNC_RESULT_ACTION.CreateTargetFolder Or
                    OriginalSyncAction = SynchronizationResult.SYNC_RESULT_ACTION.CreateTargetFile Or
                    OriginalSyncAction = SynchronizationResult.SYNC_RESULT_ACTION.CreateTargetFileWithMove Or
                    OriginalSyncAction = SynchronizationResult.SYNC_RESULT_ACTION.DeleteSourceFile Or
                    OriginalSyncAction = SynchronizationResult.SYNC_RESULT_ACTION.DeleteSourceFileWithMove Or
                    OriginalSyncAction = SynchronizationResult.SYNC_RESULT_ACTION.DeleteSourceFolder Or
                    OriginalSyncAction = SynchronizationResult.SYNC_RESULT_ACTION.SyncFileFromSourceToTarget Or
                    OriginalSyncAction = SynchronizationResult.SYNC_RESULT_ACTION.SyncFileFromTargetToSource Then
                SetParentFoldersToBeSynced = True
            End If
        ElseIf NewSyncAction = SynchronizationResult.SYNC_RESULT_ACTION.CreateSourceFolder Or
                    NewSyncAction = SynchronizationResult.SYNC_RESULT_ACTION.CreateSourceFile Or
                NewSyncAction = SynchronizationResult.SYNC_RESULT_ACTION.CreateSourceFileWithMove Or
                    NewSyncAction = SynchronizationResult.SYNC_RESULT_ACTION.SyncFileFromSourceToTarget Or
                    NewSyncAction = SynchronizationResult.SYNC_RESULT_ACTION.SyncFileFromTargetToSource Then
            SetParentFoldersToBeSynced = True
        End If

        ' The opposite side: set for actions that need target-side folders, for sync actions, and
        ' for reverts from source-side creates or target-side deletes. Sync actions set both
        ' flags.
        SetParentFoldersToCreateNew = False
        If NewSyncAction = SynchronizationResult.SYNC_RESULT_ACTION.NoAction Then
            If OriginalSyncAction = SynchronizationResult.SYNC_RESULT_ACTION.CreateSourceFolder Or
                    OriginalSyncAction = SynchronizationResult.SYNC_RESULT_ACTION.CreateSourceFile Or
                    OriginalSyncAction = SynchronizationResult.SYNC_RESULT_ACTION.CreateSourceFileWithMove Or
                    OriginalSyncAction = SynchronizationResult.SYNC_RESULT_ACTION.DeleteTargetFile Or
                    OriginalSyncAction = SynchronizationResult.SYNC_RESULT_ACTION.DeleteTargetFileWithMove Or
                    OriginalSyncAction = SynchronizationResult.SYNC_RESULT_ACTION.DeleteTargetFolder Or
                    OriginalSyncAction = SynchronizationResult.SYNC_RESULT_ACTION.SyncFileFromSourceToTarget Or
                    OriginalSyncAction = SynchronizationResult.SYNC_RESULT_ACTION.SyncFileFromTargetToSource Then
                SetParentFoldersToCreateNew = True
            End If
        ElseIf NewSyncAction = SynchronizationResult.SYNC_RESULT_ACTION.CreateTargetFolder Or
                    NewSyncAction = SynchronizationResult.SYNC_RESULT_ACTION.CreateTargetFile Or
                    NewSyncAction = SynchronizationResult.SYNC_RESULT_ACTION.CreateTargetFileWithMove Or
                    NewSyncAction = SynchronizationResult.SYNC_RESULT_ACTION.SyncFileFromSourceToTarget Or
                    NewSyncAction = SynchronizationResult.SYNC_RESULT_ACTION.SyncFileFromTargetToSource Then
            SetParentFoldersToCreateNew = True
        End If

        ' ReferenceToTreeNode is the path of the item's containing folder. So the folder whose
        ' full path equals it is the direct parent, and shorter matching paths are higher
        ' ancestors.
        CurrentReferenceToTreeNode = ReferenceToTreeNode.ToLower
        For Counter = 0 To FoundResultsArray.Count - 1
            SyncResult = FoundResultsArray.Item(Counter)
            If SyncResult.IsFolderAction Then
                FolderPath = SyncResult.ReferenceToTreeNode.ToLower & "\" & SyncResult.ShortName.ToLower
                ' A folder is a parent when its full path equals the reference, or when the
                ' reference starts with the full path plus "\". For example, with reference
                ' "1\docs\a" the folders "1\docs\a" and "1\docs" match, but "1\doc" does not.
                If (FolderPath.Length < CurrentReferenceToTreeNode.Length AndAlso FolderPath & "\" = Mid(CurrentReferenceToTreeNode, 1, FolderPath.Length + 1)) Or
                                FolderPath.Length = CurrentReferenceToTreeNode.Length And FolderPath = Mid(CurrentReferenceToTreeNode, 1, FolderPath.Length) Then
                    'The folder is a parent folder.
                    If SetParentFoldersToBeSynced Then
                        ' Example with a sync action, where both flags are set: a parent at
                        ' DeleteSourceFolder is first set to NoAction here. The second block then
                        ' sees NoAction with original DeleteSourceFolder and sets it to
                        ' CreateTargetFolder.
                        Select Case SyncResult.SyncAction
                            Case SynchronizationResult.SYNC_RESULT_ACTION.CreateSourceFolder,
                                    SynchronizationResult.SYNC_RESULT_ACTION.CreateTargetFolder
                            'Both of them create something at the other side. Just leave it and do not sync
                            Case SynchronizationResult.SYNC_RESULT_ACTION.DeleteSourceFolder
                                'at the source side it has been deleted. Make sure is does not get sync-ed
                                HandleResultDueToActionChange(SyncResult, SynchronizationResult.SYNC_RESULT_ACTION.NoAction)
                            ' The folder is kept and created on the source side instead of being
                            ' deleted on the target side.
                            Case SynchronizationResult.SYNC_RESULT_ACTION.DeleteTargetFolder
                                'at the target side it has been deleted. Make sure it gets created
                                HandleResultDueToActionChange(SyncResult, SynchronizationResult.SYNC_RESULT_ACTION.CreateSourceFolder)
                            ' A parent that an earlier change had set to NoAction gets its
                            ' original creating action back when that original was
                            ' CreateSourceFolder or DeleteTargetFolder.
                            Case SynchronizationResult.SYNC_RESULT_ACTION.NoAction
                                'Determine here based on the original action if the folders should be sync-ed or not.
                                If SyncResult.OriginalSyncAction = SynchronizationResult.SYNC_RESULT_ACTION.CreateSourceFolder Or
                                        SyncResult.OriginalSyncAction = SynchronizationResult.SYNC_RESULT_ACTION.DeleteTargetFolder Then
                                    'Based on the original action this folder is synced together with the lower folder. For that reason undo the sync (temp) 
                                    'action
                                    HandleResultDueToActionChange(SyncResult, SynchronizationResult.SYNC_RESULT_ACTION.CreateSourceFolder)
                                End If
                        End Select
                    End If
                    ' Runs after the source-side block on the same SyncResult, so a folder already
                    ' changed to CreateSourceFolder there is left alone here.
                    If SetParentFoldersToCreateNew Then
                        Select Case SyncResult.SyncAction
                            Case SynchronizationResult.SYNC_RESULT_ACTION.CreateSourceFolder,
                                    SynchronizationResult.SYNC_RESULT_ACTION.CreateTargetFolder
                            'Both of them create something at the other side. Just leave it and do not sync
                            Case SynchronizationResult.SYNC_RESULT_ACTION.DeleteSourceFolder
                                'at the source side it has been deleted. Make sure is gets created
                                HandleResultDueToActionChange(SyncResult, SynchronizationResult.SYNC_RESULT_ACTION.CreateTargetFolder)
                            Case SynchronizationResult.SYNC_RESULT_ACTION.DeleteTargetFolder
                                'at the target side it has been deleted. Make sure it still gets deleted.
                                HandleResultDueToActionChange(SyncResult, SynchronizationResult.SYNC_RESULT_ACTION.NoAction)
                            ' The mirror of the first block: a parent parked at NoAction is set
                            ' back to CreateTargetFolder when its original action would have
                            ' required it.
                            Case SynchronizationResult.SYNC_RESULT_ACTION.NoAction
                                'Determine here based on the original action if the folders should be sync-ed or not.
                                If SyncResult.OriginalSyncAction = SynchronizationResult.SYNC_RESULT_ACTION.CreateTargetFolder Or
                                        SyncResult.OriginalSyncAction = SynchronizationResult.SYNC_RESULT_ACTION.DeleteSourceFolder Then
                                    HandleResultDueToActionChange(SyncResult, SynchronizationResult.SYNC_RESULT_ACTION.CreateTargetFolder)
                                End If
                        End Select
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Maps a context menu item to an action by its Name. The names must equal the enum member
    ''' names. Any name not listed, including "ConflictFound", yields SyncFileFromSourceToTarget.
    ''' </summary>
    Private Function ConvertEventToAction(ByVal CurrentEvent As ToolStripMenuItem) As SynchronizationResult.SYNC_RESULT_ACTION
        Dim ReturnAction As SynchronizationResult.SYNC_RESULT_ACTION

        ' Default returned for "ConflictFound" and for any unknown item name.
        ReturnAction = SynchronizationResult.SYNC_RESULT_ACTION.SyncFileFromSourceToTarget
        Select Case CurrentEvent.Name
            Case "ConflictFound"
            Case "NoAction"
                ReturnAction = SynchronizationResult.SYNC_RESULT_ACTION.NoAction
            Case "CreateSourceFile"
                ReturnAction = SynchronizationResult.SYNC_RESULT_ACTION.CreateSourceFile
            Case "CreateSourceFileWithMove"
                ReturnAction = SynchronizationResult.SYNC_RESULT_ACTION.CreateSourceFileWithMove
            Case "CreateSourceFolder"
                ReturnAction = SynchronizationResult.SYNC_RESULT_ACTION.CreateSourceFolder
            Case "CreateTargetFile"
                ReturnAction = SynchronizationResult.SYNC_RESULT_ACTION.CreateTargetFile
            Case "CreateTargetFileWithMove"
                ReturnAction = SynchronizationResult.SYNC_RESULT_ACTION.CreateTargetFileWithMove
            Case "CreateTargetFolder"
                ReturnAction = SynchronizationResult.SYNC_RESULT_ACTION.CreateTargetFolder
            Case "DeleteSourceFile"
                ReturnAction = SynchronizationResult.SYNC_RESULT_ACTION.DeleteSourceFile
            Case "DeleteSourceFileWithMove"
                ReturnAction = SynchronizationResult.SYNC_RESULT_ACTION.DeleteSourceFileWithMove
            Case "DeleteSourceFolder"
                ReturnAction = SynchronizationResult.SYNC_RESULT_ACTION.DeleteSourceFolder
            Case "DeleteTargetFile"
                ReturnAction = SynchronizationResult.SYNC_RESULT_ACTION.DeleteTargetFile
            Case "DeleteTargetFileWithMove"
                ReturnAction = SynchronizationResult.SYNC_RESULT_ACTION.DeleteTargetFileWithMove
            Case "DeleteTargetFolder"
                ReturnAction = SynchronizationResult.SYNC_RESULT_ACTION.DeleteTargetFolder
            Case "SyncFileFromSourceToTarget"
                ReturnAction = SynchronizationResult.SYNC_RESULT_ACTION.SyncFileFromSourceToTarget
            Case "SyncFileFromTargetToSource"
                ReturnAction = SynchronizationResult.SYNC_RESULT_ACTION.SyncFileFromTargetToSource
        End Select
        ConvertEventToAction = ReturnAction
    End Function

    ''' <summary>
    ''' Rebuilds both changed-action lists from scratch. Every result whose current action differs
    ''' from its original action is recorded once, by key.
    ''' </summary>
    Private Sub FillChangedActionListBeforeProcessing()
        Dim Counter As Integer
        Dim SyncResult As SynchronizationResult

        ' Clearing first means a result the user changed back to its original action does not keep
        ' a stale entry.
        ChangedFolderActions.Clear()
        ChangedFileActions.Clear()

        For Counter = 0 To FoundResultsArray.Count - 1
            SyncResult = FoundResultsArray(Counter)
            ' Results still at their original action are not recorded.
            If SyncResult.SyncAction <> SyncResult.OriginalSyncAction Then
                HandleChangedActionList(SyncResult)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Records one changed result under a key of the rule number, an underscore and the lowercased
    ''' relative path with the short name. For example, rule 2, relative name "Docs" and short name
    ''' "A.txt" give "2_docs\a.txt". An empty relative name gives "2_a.txt".
    ''' </summary>
    Private Sub HandleChangedActionList(ByVal CurrentResult As SynchronizationResult)
        Dim ChangedActionData As SyncProcessing.CHANGED_ACTION_DATA
        Dim RelativeFolderOrFileWithShortName As String
        Dim Index As Integer
        RelativeFolderOrFileWithShortName = ""

        RelativeFolderOrFileWithShortName = CurrentResult.RelativeNameWithoutShortName
        If RelativeFolderOrFileWithShortName = "" Then
            RelativeFolderOrFileWithShortName = CurrentResult.ShortName.ToLower
        Else
            RelativeFolderOrFileWithShortName = RelativeFolderOrFileWithShortName.ToLower & "\" & CurrentResult.ShortName.ToLower
        End If
        'Add the rulenumber to the relative filename.
        RelativeFolderOrFileWithShortName = CurrentResult.RuleNumber.ToString & "_" & RelativeFolderOrFileWithShortName

        If CurrentResult.IsFolderAction Then
            ' Folders and files are kept in separate lists. When the key is already present, the
            ' first entry is kept and the new one is ignored.
            If Not SyncLibrary.ChangedActionListContains(ChangedFolderActions, RelativeFolderOrFileWithShortName, Index) Then
                ChangedActionData.NewAction = CurrentResult.SyncAction
                ChangedActionData.RelativeFileOrFolder = RelativeFolderOrFileWithShortName.ToLower
                ' Inserted at the Index reported by ChangedActionListContains, so the lookup
                ' decides where each new key goes.
                ChangedFolderActions.Insert(Index, ChangedActionData)
            End If
        Else
            If Not SyncLibrary.ChangedActionListContains(ChangedFileActions, RelativeFolderOrFileWithShortName, Index) Then
                ChangedActionData.NewAction = CurrentResult.SyncAction
                ChangedActionData.RelativeFileOrFolder = RelativeFolderOrFileWithShortName.ToLower
                ChangedFileActions.Insert(Index, ChangedActionData)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Selection changes only enable SelectedIndexChangedTimer. The work is left to the timer's
    ''' handler instead of running on every single change of selection.
    ''' </summary>
    Private Sub FilesView_SelectedIndexChanged(sender As Object, e As EventArgs) Handles FilesView.SelectedIndexChanged
        SelectedIndexChangedTimer.Enabled = True
    End Sub

End Class

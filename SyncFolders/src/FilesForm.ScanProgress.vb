Imports System.IO
Imports System.Threading
Imports System.ComponentModel

Imports SyncFolders.General

Imports Microsoft.Win32
Imports VB = Microsoft.VisualBasic

Partial Public Class FilesForm
    Inherits System.Windows.Forms.Form

    Public Sub StartScanProcess(ByVal iRulesView As ListView, ByVal FileNameRules As String, ByVal SimulateOnly As Boolean, Optional ByRef NrFilesSynchronized As Long = 0, Optional ByRef NrErrorsFound As Long = 0, Optional ByRef ProcessStopped As Boolean = False)
        'This handler is called multiple times: 
        '1) when button analyse set
        '2) when button synchronize row set (this contains folders which have been analysed before)
        '3) when a row analyse or synchronize is run from ribbon bar
        'Synchronize starts here

        Static CallCompleted As Boolean = True

        ' While a run is in progress the whole call is ignored. InitializeBeforeStartProcessing
        ' sets this flag as its last step.
        If Not pCurrentlyProcessing Then
            'Fill rules collection
            FillRulesRulesCollectionAscending(iRulesView)
            ' Permission is asked only for a real synchronisation in the foreground. Simulation
            ' runs and background processing start without asking.
            If Not (Not SimulateOnly And Not pCurrentOptions.BackGroundProcessing) OrElse UserGivesPermissionToSynchronize(iRulesView, FileNameRules) Then
                CurrentSimulateOnly = SimulateOnly
                MainForm.CurrentSimulateOnly = SimulateOnly
                RuleLabel = GetResourceString("LabelRule")
                HandleNotifyIconAndSystemTrayAtStart(FileNameRules)
                ' Invoke, used by the worker event handlers, needs a window handle. It fails if
                ' the form has not created one yet.
                If Not IsHandleCreated Then CreateHandle()            'https://stackoverflow.com/questions/10569306/the-thread-is-trying-to-call-a-control-created-on-a-different-thread

                SystemImageListManager.SetTreeViewImageList(TreeView1)
                ' CallCompleted is a Static local and only becomes False, so this warning can show
                ' at most once for this form instance.
                If CallCompleted And pCurrentOptions.BackGroundProcessing = False And SystemImageListManager.SmallImageListCreated = False Then
                    'error can only occur when we process in forground.
                    MessageBoxEx.MsgBoxEx("Note: An unexpected technical error occurred as the image list could not be created. You will not see icons in the Details Window.", MsgBoxStyle.Exclamation)
                End If

                ' now set up the listview and backgroundworker
                FilesView.EnableDoubleBuffer()
                ' The worker is created once and then reused. Assigning it to the WithEvents field
                ' attaches the Handles methods below.
                If IsNothing(SyncWorker) Then
                    SyncWorker = New BackgroundWorker
                    SyncWorker.WorkerReportsProgress = True
                    SyncWorker.WorkerSupportsCancellation = True
                End If

                ' RunWorkerAsync throws InvalidOperationException on a busy worker, so a start
                ' during a run is skipped.
                If Not SyncWorker.IsBusy Then
                    'Run This procedure is run once user clicks on synchronize button
                    InitializeProcessInformationMainForm()
                    InitializeBeforeStartProcessing()
                    MainForm.EnableDisableMainFormOptions(False)
                    EnableDisableFileFormOptionsAtStart()
                    LastFileNameRules = FileNameRules
                    ' ... then start background worker 
                    SyncWorker.RunWorkerAsync(FileNameRules)

                    AnyScanOrSyncStarted = True
                End If
                ' This is cleared even when the worker was busy and nothing was started.
                CallCompleted = False
            End If
        End If
    End Sub
    ''' <summary>
    ''' After a rule change the synchronize button stays disabled until a new run starts.
    ''' </summary>
    Public Sub HandleRuleDefinitionChangedAfterScan()
        RuleDefinitionHasChangedSinceLastAction = True
        ComSynchronize.Enabled = False
    End Sub
    Private Sub InitializeProcessInformationMainForm()
        MainForm.TotalTimeSpent.Text = "00:00:00"
        MainForm.TotalFiles.Text = "0"
        MainForm.FilesDeleted.Text = "0"
        MainForm.FoldersDeleted.Text = "0"
        MainForm.TotalBytesSynchronized.Text = "0"
        MainForm.NumberOfErrors.Text = "0"
        MainForm.TotalBytesDeleted.Text = "0"
        MainForm.LabelNumberOfErrors.ForeColor = DefaultForeColor
        MainForm.TotalFolders.Text = "0"

        'Clear windows status bar and progress indicator
        FillProgressInformationText(" ", 0, " ")
        ' This depends on CurrentSimulateOnly, which must be set before this method is called.
        MainForm.SetLabelsForProcessingTab(CurrentSimulateOnly)
    End Sub
    Private Sub InitializeBeforeStartProcessing()
        'Fill summary information
        TimeSpentStopWatch.Reset()
        TimeSpentStopWatch.Start()  ' we use elapsed of time spent so start straight away

        If CurrentSimulateOnly Then
            Text = GetResourceString("LabelFilesAndFoldersToSync")
        Else
            Text = GetResourceString("LabelFilesAndFoldersSynced")
        End If

        FillProgressInformationText(GetResourceString("LabelInitializing"), 0, "LabelInitializing")

        ProgressTimer.Enabled = True
        PreventSleepTimer.Enabled = True
        ' For MainForm only
        MainForm.ProgressIndicatorImage.Visible = True
        MainForm.ProgressIndicatorImage.RemoveToolTip()

        'Clear detail information
        FilesView.VirtualListSize = 0        'needed if event column click is processed
        FillToolStripNumberOfItems(0)
        FilesView.Sorting = SortOrder.None

        ' This flag is cleared at every start, which undoes HandleRuleDefinitionChangedAfterScan
        ' for the new run.
        RuleDefinitionHasChangedSinceLastAction = False
        ConflictSituationsFound = False
        KeyOfItemCurrentlyBeingProcessed = ""

        ' Actions changed on the previous scan's results are collected before those results are
        ' cleared below. This happens only for a real sync that has earlier results.
        If Not CurrentSimulateOnly And FoundResultsArray.Count > 0 Then
            FillChangedActionListBeforeProcessing()
        End If
        'Clear results in memory needed for the filesform
        FoundResultsArray.Clear()
        FoundVisibleResultLinksArray.Clear()
        TreeView1.Nodes.Clear()
        TreeNodeList.Clear()
        ItemsToRetrieveImageIndex.Clear()   'this must be done for backgroudwork and initial folder clearing

        pFoundErrors.Clear()
        ' The error list was just cleared, so an open error window would show stale entries.
        ErrorsForm.Close()
        'Set required options
        If pCurrentOptions.TimeThreshold < 1 Then pCurrentOptions.TimeThreshold = 1
        MaximumLengthFolderListView = 0
        MaximumLengthResultMessageListView = 0

        ' In tree mode the list starts sorted ascending on column 1. Otherwise -1 means no sort
        ' column.
        If ShowResultsInTreeView() Then
            FilesViewSortByColumnIndex = 1       'resulting summary message with details
            FilesViewSortingOrder = SortOrder.Ascending
        Else
            FilesViewSortByColumnIndex = -1
            FilesViewSortingOrder = SortOrder.None
        End If
        SetOrderImagesForAllColumns()

        ' This is set last, so StartScanProcess sees a run as active only after all state has been
        ' reset.
        pCurrentlyProcessing = True
    End Sub
    Private Sub OnWorkSynchronization(ByVal sender As Object, ByVal e As DoWorkEventArgs) Handles SyncWorker.DoWork
        Dim FileNameRules As String

        FileNameRules = CStr(e.Argument)
        ' This runs on the worker thread and receives the file name passed to RunWorkerAsync.
        FinalProgressInfo = StartSyncProcess(SyncWorker, e, RulesCollection, FileNameRules, CurrentSimulateOnly, ChangedFolderActions, ChangedFileActions)
    End Sub
    Private Sub OnProgressChangedSynchronization(ByVal sender As Object, ByVal e As ProgressChangedEventArgs) Handles SyncWorker.ProgressChanged
        Dim ProgressInfo As PROGRESS_INFORMATION

        ProgressInfo = e.UserState
        'The data you want to transport to the Userinterface in your progresschanged you store in the UserState property.
        Invoke(New OnProgressChangedDelegate(AddressOf FillViewAndReportProgress), ProgressInfo)

        If ProgressInfo.ListViewItems.Count > 0 Then
            pForeGroundProcessIsUpdatingResults = False ' background set back to default after making sure that the downcount =0 so main program will be triggered by the down count anyway
        End If
    End Sub
    Private Sub SyncWorkerCompleted(ByVal sender As Object, ByVal e As RunWorkerCompletedEventArgs) Handles SyncWorker.RunWorkerCompleted
        ' Completion handling runs on the UI thread through the form's handle.
        Invoke(New ReportCompletedDelegate(AddressOf ReportCompleted), e)
    End Sub
    Private Sub FillViewAndReportProgress(ByVal Progress As PROGRESS_INFORMATION)
        'This handler is called multiple times:
        '1) when progress bar (up and running) changes on the Files form
        '2) when user clicks on TreeNode above the ListView and multiple ListViewItem results are displayed 

        Dim ItemIndex As Integer
        Dim TemporaryListViewItemInfo As New LISTVIEW_ITEM_INFORMATION
        Dim FoundSyncResult As SynchronizationResult
        Dim FullPathNodePrimaryKey, ReferenceToTreeNode, FullPathOfSelectedNode As String
        Dim NewItemAdded, SelectedNodeHasChanged As Boolean, IsFirstBatch, RebuildVisibleList As Boolean, NewArrayIndex As Integer

        Dim TreeNodeOfRuleMustBeExpanded As Boolean = False
        Dim IsSymBolicLinkOrJunction As Boolean

        SelectedNodeHasChanged = False
        TreeNodeOfRuleMustBeExpanded = False
        ' True when no results were held before this batch, i.e. the first batch of a run.
        IsFirstBatch = (FoundResultsArray.Count = 0)

        KeyOfItemCurrentlyBeingProcessed = Progress.StatisticsKeyOfItemCurrentlyBeingProcessed
        If Not Progress.ReportStatisticsOnly AndAlso Progress.ListViewItems.Count > 0 Then
            FullPathOfSelectedNode = GetFullPathOfSelectedNode.ToLower ' in the tree explorer only
            'Show information for all starup subfolders in foldersView (not for files on root Level)
            For ItemIndex = 0 To Progress.ListViewItems.Count - 1
                'Determine if the item must simply be added or if it must update existing information in the collection
                NewItemAdded = True
                TemporaryListViewItemInfo = Progress.ListViewItems(ItemIndex)
                ' Only the first item of a batch is looked up as an existing result. If it is
                ' found, only its message, colour and error flag are refreshed, and the other
                ' fields keep their earlier values.
                If ItemIndex = 0 AndAlso ResultArrayContains(TemporaryListViewItemInfo.PrimaryKey, NewArrayIndex) Then
                    FoundSyncResult = FoundResultsArray(NewArrayIndex)
                    FoundSyncResult.SyncResultMessage = TemporaryListViewItemInfo.ResultMessage
                    ' Colour is overwritten only when the report supplies one.
                    If Not IsNothing(TemporaryListViewItemInfo.ForeColor) Then FoundSyncResult.ForeColor = TemporaryListViewItemInfo.ForeColor
                    FoundSyncResult.IsError = TemporaryListViewItemInfo.IsError
                    NewItemAdded = False ' just update information of the first listview item of the array 
                End If

                If NewItemAdded Then
                    ' not yet available
                    FoundSyncResult = New SynchronizationResult
                    FoundSyncResult.PrimaryKey = TemporaryListViewItemInfo.PrimaryKey
                    FoundSyncResult.ShortName = TemporaryListViewItemInfo.ShortName
                    FoundSyncResult.StartSourceFolder = TemporaryListViewItemInfo.StartSourceFolder
                    FoundSyncResult.RelativeNameWithoutShortName = TemporaryListViewItemInfo.RelativeNameWithoutShortName

                    ' Len returns 0 for Nothing, so .Length is reached only for a non-empty name.
                    If Len(FoundSyncResult.RelativeNameWithoutShortName) > MaximumLengthFolderListView Then
                        'store maximum length of value for correct formating of details window
                        MaximumLengthFolderListView = FoundSyncResult.RelativeNameWithoutShortName.Length
                    End If

                    FoundSyncResult.SyncAction = TemporaryListViewItemInfo.SyncAction
                    ' OriginalSyncAction is set only here, when the result is first added. The
                    ' update path above leaves it unchanged.
                    FoundSyncResult.OriginalSyncAction = TemporaryListViewItemInfo.SyncAction
                    ' Once set, the conflict flag stays True for the rest of the run.
                    If Not ConflictSituationsFound AndAlso ResultActionIsConflict(FoundSyncResult.SyncAction) Then ConflictSituationsFound = True
                    FoundSyncResult.StartTargetFolder = TemporaryListViewItemInfo.StartTargetFolder
                    FoundSyncResult.SyncResultMessage = TemporaryListViewItemInfo.ResultMessage


                    ' With no message, the width is taken from the localized text for the action
                    ' in the current mode.
                    If FoundSyncResult.SyncResultMessage > "" Then
                        MaximumLengthResultMessageListView = Max(FoundSyncResult.SyncResultMessage.Length, MaximumLengthResultMessageListView)
                    Else
                        MaximumLengthResultMessageListView = Max(GetResourceString(GetResourceKeyForSyncAction(FoundSyncResult.SyncAction, CurrentSimulateOnly)).Length, MaximumLengthResultMessageListView)
                    End If


                    FoundSyncResult.UseSourceOrTargetForIcon = TemporaryListViewItemInfo.UseSourceOrTargetForIcon

                    If Not IsNothing(TemporaryListViewItemInfo.ForeColor) Then FoundSyncResult.ForeColor = TemporaryListViewItemInfo.ForeColor
                    FoundSyncResult.IsError = TemporaryListViewItemInfo.IsError

                    FoundSyncResult.SourceFileLength = TemporaryListViewItemInfo.SourceFileLength
                    FoundSyncResult.SourceFileDate = TemporaryListViewItemInfo.SourceFileDate
                    FoundSyncResult.TargetFileLength = TemporaryListViewItemInfo.TargetFileLength
                    FoundSyncResult.TargetFileDate = TemporaryListViewItemInfo.TargetFileDate
                    FoundSyncResult.FileOrFolderExistsInSource = TemporaryListViewItemInfo.FileOrFolderExistsInSource
                    FoundSyncResult.FileOrFolderExistsInTarget = TemporaryListViewItemInfo.FileOrFolderExistsInTarget

                    FoundSyncResult.SourceIsSymBolicLinkOrJunction = TemporaryListViewItemInfo.SourceIsSymBolicLinkOrJunction
                    FoundSyncResult.TargetIsSymBolicLinkOrJunction = TemporaryListViewItemInfo.TargetIsSymBolicLinkOrJunction

                    FoundSyncResult.ListViewImageIndex = TemporaryListViewItemInfo.FileOrFolderIconIndexForListView

                    FoundSyncResult.IsFolderAction = TemporaryListViewItemInfo.IsFolderAction

                    FullPathNodePrimaryKey = MakePathForTree(TemporaryListViewItemInfo.RuleNumber, TemporaryListViewItemInfo.RelativeNameWithoutShortName, TemporaryListViewItemInfo.IsFolderAction, TemporaryListViewItemInfo.ShortName)

                    FoundSyncResult.RuleNumber = TemporaryListViewItemInfo.RuleNumber
                    ' The link or junction flag is taken from the same side that supplies the
                    ' icon.
                    If FoundSyncResult.UseSourceOrTargetForIcon = SynchronizationResult.SOURCE_OR_TARGET_FOLDER.SourceFolder Then
                        IsSymBolicLinkOrJunction = FoundSyncResult.SourceIsSymBolicLinkOrJunction
                    Else
                        IsSymBolicLinkOrJunction = FoundSyncResult.TargetIsSymBolicLinkOrJunction
                    End If
                    AddFolderToTree(FoundSyncResult.RuleNumber, FullPathNodePrimaryKey, FoundSyncResult.StartSourceFolder, FoundSyncResult.StartTargetFolder, TemporaryListViewItemInfo.UseSourceOrTargetForIcon, TemporaryListViewItemInfo.FolderIconIndexForTreeView, TemporaryListViewItemInfo.FolderSelectedIconIndexForTreeView, FoundSyncResult.IsFolderAction, IsSymBolicLinkOrJunction, ReferenceToTreeNode, SelectedNodeHasChanged, TreeNodeOfRuleMustBeExpanded)
                    FoundSyncResult.ReferenceToTreeNode = ReferenceToTreeNode
                    FoundSyncResult.PrimaryKeyOfMatchingFile = TemporaryListViewItemInfo.PrimaryKeyOfMatchingFile

                    ' This second lookup also yields the insertion position. A key already present
                    ' is not inserted twice, even though its folder was still added to the tree
                    ' above.
                    If Not ResultArrayContains(TemporaryListViewItemInfo.PrimaryKey, NewArrayIndex) Then
                        ' Inserting before the end shifts existing entries, so the visible link
                        ' list must be rebuilt.
                        If NewArrayIndex < FoundResultsArray.Count Then
                            RebuildVisibleList = True
                            ' we must retree the top node incase all new results are added outside of the expanded top node
                        End If
                        FoundResultsArray.Insert(NewArrayIndex, FoundSyncResult)
                    End If

                    ' AddFolderToTree selects a newly created top node when nothing was selected,
                    ' so the cached selected path must be read again.
                    If SelectedNodeHasChanged Then
                        FullPathOfSelectedNode = GetFullPathOfSelectedNode().ToLower
                    End If

                    If Not RebuildVisibleList Then
                        ' The comparison ignores case. The list is rebuilt when the new result
                        ' belongs to the node currently shown.
                        RebuildVisibleList = (ShowResultsInTreeView()) And (FullPathOfSelectedNode = ReferenceToTreeNode.ToLower)
                    End If

                    SelectedNodeHasChanged = False
                End If
            Next ItemIndex
            Try
                If FoundResultsArray.Count > 0 Then
                    If ShowResultsInTreeView() Then
                        FoundSyncResult = FoundResultsArray(0)
                        ' This is True only for the first batch of a run. The node of the first
                        ' result is selected once, and later batches leave the user's selection
                        ' alone.
                        If IsFirstBatch Then
                            Try
                                'Windows.Forms.TreeView.selectedNode is not the property to insert but the retrieve!
                                If FullPathOfSelectedNode <> FoundSyncResult.ReferenceToTreeNode.ToLower Then
                                    Dim aNodeToSelect As TreeNode
                                    aNodeToSelect = MakeAndOrGetTreeNode(FoundSyncResult.ReferenceToTreeNode, False)
                                    TreeView1.SelectedNode = aNodeToSelect
                                End If
                            Catch ex As Exception
                                'No error to display.
                            End Try
                        End If

                        ' The top node is looked up by its key. If the key is missing, the lookup
                        ' returns Nothing and the NullReferenceException is caught below.
                        If TreeNodeOfRuleMustBeExpanded AndAlso Not TreeView1.Nodes(RuleLabel + " " + FoundSyncResult.RuleNumber).IsExpanded Then
                            'Previously (previous version) we expanded only the first node. However The user experience is better if all items are visible
                            TreeView1.Nodes(RuleLabel + " " + FoundSyncResult.RuleNumber).Expand()
                        End If

                        If RebuildVisibleList Then
                            FillFoundVisibleResultLinksArray(GetSelectedNode, True, True)    'moved after creation
                        End If
                    Else
                        ' Without the tree, every result is visible, so the list is built from the
                        ' whole array.
                        FillFoundVisibleResultLinksArray(Nothing, True, True)
                    End If
                End If
            Catch ex1 As NullReferenceException
                'Most likely problems with a rule, details not critical
            Catch ex As Exception
                'Some minor issue with a rule, details not critical
            End Try
            FillInformationOnForm(Progress)
        Else    'UPDATE JUST INFORMATION FOR THE MAIN SCREEN OR CURRENT FILE
            'Only update the image of existing item (or all items)
            If FoundResultsArray.Count > 0 Then
                ' Statistics-only reports update at most one entry: the one at the end of the
                ' array, and only when its key matches.
                If Progress.StatisticsKeyOfItemCurrentlyBeingProcessed = FoundResultsArray(FoundResultsArray.Count - 1).PrimaryKey Then
                    FoundResultsArray(FoundResultsArray.Count - 1).SyncResultMessage = Progress.StatisticsProcessingResultMessageCurrentItem
                ElseIf Not IsNothing(Progress.StatisticsLastReportedItem) AndAlso Progress.StatisticsLastReportedItem.PrimaryKey = FoundResultsArray(FoundResultsArray.Count - 1).PrimaryKey Then
                    FoundResultsArray(FoundResultsArray.Count - 1).SyncResultMessage = Progress.StatisticsLastReportedItem.ResultMessage
                    FoundResultsArray(FoundResultsArray.Count - 1).ForeColor = Progress.StatisticsLastReportedItem.ForeColor
                    FoundResultsArray(FoundResultsArray.Count - 1).IsError = Progress.StatisticsLastReportedItem.IsError
                End If
            End If
            FillInformationOnForm(Progress)
        End If
        If FoundVisibleResultLinksArray.Count > 0 Then
            ' Only the last visible row is repainted. Rows changed elsewhere wait for the list's
            ' next redraw.
            FilesView.RedrawItems(FoundVisibleResultLinksArray.Count - 1, FoundVisibleResultLinksArray.Count - 1, False)
        End If
    End Sub

    Private Sub AddFolderToTree(ByVal RuleNumber As String, ByVal FullPathForTree As String, ByVal RuleSourceFolder As String, ByVal RuleTargetFolder As String, ByVal UseFolderForIcon As SynchronizationResult.SOURCE_OR_TARGET_FOLDER, ByVal FolderIconIndexLowestChild As Integer, ByVal FolderSelectedIconIndexLowestChild As Integer, ByVal IsFolderAction As Boolean, ByVal IsSymBolicLinkOrJunction As Boolean,
                                ByRef ReferenceToTreeNode As String, ByRef SelectedNodeHasChanged As Boolean, ByRef TreeNodeOfRuleMustBeExpanded As Boolean)

        'Precondition:  added is selected only once 
        ' The method operates as follows: The method is called only if a new result is found
        '    -we start by extracting the  NEW folder nodes, e.g. \..\Window, \..\Windos\System32, 
        ' until the complete primary key is added (full path of node names above the TreeView )

        'The folder icon (by default Window search)  will only be retrieved once; all other folders will have the default icon.
        ' using Shell32 could significantly slow down the performance because the treenode gets several entries for one visible node.

        Static KeyOfCurrentDirectory As String = ""

        Dim CurrentPosSlash, StartDirCurrentPos As Integer
        Dim DirectoryToAdd, FolderForIcon, TempSourceKeyOfCurrentDirectory, TempTargetKeyOfCurrentDirectory As String
        Dim CompleteFolderPathAdded As Boolean
        Dim TreeNodeFound As Boolean
        Dim ChildNodeIndex, LocationInsertionNewFolder As Integer
        Dim IconInformation As ICON_INFORMATION
        Dim CurrentTreeNode As TreeNode
        Dim TreeNodeListInformation As TREE_NODELIST_INFORMATION
        Dim TreeNodeListKeyIndex, InsertPosition As Integer


        CompleteFolderPathAdded = False
        SelectedNodeHasChanged = False
        RuleSourceFolder = FolderWithoutSlash(RuleSourceFolder)
        RuleTargetFolder = FolderWithoutSlash(RuleTargetFolder)

        ' When a new top node is created, this resets the static KeyOfCurrentDirectory to "", so
        ' the path walk below runs even if the same relative path was seen under another rule.
        Call AddTopNodeInTreeForCurrentRuleIfRequired(RuleNumber, RuleSourceFolder, RuleTargetFolder, KeyOfCurrentDirectory, SelectedNodeHasChanged)

        'we create the folder from the parent to the sub
        If KeyOfCurrentDirectory <> FullPathForTree Then

            If UseFolderForIcon = SynchronizationResult.SOURCE_OR_TARGET_FOLDER.SourceFolder Then
                FolderForIcon = RuleSourceFolder
            Else
                FolderForIcon = RuleTargetFolder
            End If
            TempSourceKeyOfCurrentDirectory = RuleSourceFolder
            TempTargetKeyOfCurrentDirectory = RuleTargetFolder

            ' The walk always restarts at the rule's top node, whose key and text are both the
            ' label, a space and the rule number.
            KeyOfCurrentDirectory = RuleLabel + " " + RuleNumber
            CurrentTreeNode = TreeView1.Nodes(RuleLabel + " " + RuleNumber)

            If FullPathForTree <> RuleLabel + " " + RuleNumber Then
                ' The trailing slash makes every folder, including the last one, end at a slash,
                ' so the loop can cut each name up to the next slash.
                FullPathForTree = FolderWithSlash(FullPathForTree)

                'We append the completepath to the current key until completely added to the list
                StartDirCurrentPos = (RuleLabel + " " + RuleNumber).Length + 2
                CurrentPosSlash = NextSlashPosition(FullPathForTree, StartDirCurrentPos)
            Else
                CompleteFolderPathAdded = True
            End If
            Do Until CompleteFolderPathAdded
                'we get the folder name which must be added to the list ( \dir1\ is always the first to be added.) 
                DirectoryToAdd = Mid(FullPathForTree, StartDirCurrentPos, CurrentPosSlash - StartDirCurrentPos)
                'Build the path for the folder icon retrieval
                FolderForIcon = FolderForIcon + "\" + DirectoryToAdd
                TempSourceKeyOfCurrentDirectory = TempSourceKeyOfCurrentDirectory + "\" + DirectoryToAdd
                TempTargetKeyOfCurrentDirectory = TempTargetKeyOfCurrentDirectory + "\" + DirectoryToAdd

                'Add the file or folder name to the list of files (all folders will be added...)
                TreeNodeFound = False
                If Not TreeNodeListContains(KeyOfCurrentDirectory.ToLower + "\" + DirectoryToAdd.ToLower, LocationInsertionNewFolder) Then
                    'Add the key to find the treeview node item
                    TreeNodeListKeyIndex = GetTreeNodeListIndex(KeyOfCurrentDirectory.ToLower)
                    TreeNodeListInformation = TreeNodeList(TreeNodeListKeyIndex)
                    ' The parent has now gained a child, so it is no longer the lowest level. The
                    ' change is written back because the list holds copies of the structure.
                    If TreeNodeListInformation.LowestLevel Then
                        TreeNodeListInformation.LowestLevel = False
                        TreeNodeList(TreeNodeListKeyIndex) = TreeNodeListInformation
                    End If
                    TreeNodeListInformation.FullPathOfParent = KeyOfCurrentDirectory.ToLower
                    TreeNodeListInformation.Key = TreeNodeListInformation.FullPathOfParent + "\" + DirectoryToAdd.ToLower + "\"
                    TreeNodeListInformation.FullPathSourceFolder = (TempSourceKeyOfCurrentDirectory)
                    TreeNodeListInformation.FullPathTargetFolder = (TempTargetKeyOfCurrentDirectory)

                    TreeNodeListInformation.NodeText = DirectoryToAdd
                    TreeNodeListInformation.FolderToRetrieveIcon = FolderForIcon
                    TreeNodeListInformation.ImageIndex = -1
                    TreeNodeListInformation.SelectedImageIndex = -1
                    ' Only the final folder of the path is marked as lowest level and takes the
                    ' icon indexes passed in. Intermediate folders keep -1.
                    If TreeNodeListInformation.FullPathOfParent + "\" + DirectoryToAdd.ToLower + "\" = FullPathForTree.ToLower Then
                        TreeNodeListInformation.LowestLevel = True
                        If FolderIconIndexLowestChild <> -1 Then   'some rules folders can show up with a error retrieving a foldericon i.e. extra alternate stream movement by third party tools
                            TreeNodeListInformation.ImageIndex = FolderIconIndexLowestChild
                            TreeNodeListInformation.SelectedImageIndex = FolderSelectedIconIndexLowestChild
                        End If
                    Else
                        TreeNodeListInformation.LowestLevel = False
                    End If

                    TreeNodeList.Insert(LocationInsertionNewFolder, TreeNodeListInformation)
                    TreeNodeFound = True
                End If

                ' CurrentTreeNode follows the visible TreeView node for KeyOfCurrentDirectory.
                ' Once it is Nothing, the rest of the path is recorded only in TreeNodeList and
                ' not in the TreeView.
                If Not IsNothing(CurrentTreeNode) AndAlso CurrentTreeNode.FullPath = KeyOfCurrentDirectory Then   'already processed the root 
                    ' We are going to add the file to the next level in the tree
                    If TreeNodeFound Then 'may be false TreeNode is expanded without the search by the treenode itself.

                        Dim IsExpanded, NoChildItems As Boolean
                        'the top node is added as when the first child is added it is automatically expanded.
                        IsExpanded = False
                        NoChildItems = False
                        ' The top node counts as expanded, so its first level of children is
                        ' always added directly.
                        If CurrentTreeNode.Level = 0 Then  'top node
                            IsExpanded = True
                        ElseIf CurrentTreeNode.IsExpanded Then
                            IsExpanded = True
                        ElseIf CurrentTreeNode.Nodes.Count = 0 Then
                            NoChildItems = True   'no icon will be retrieved  due to dummy node
                        End If


                        'Add the node (folder icon must be retrieved)
                        If IsExpanded Then
                            IconInformation.CurrentKey = ""
                            If Not TreeNodeContainsTextName(CurrentTreeNode, DirectoryToAdd, ChildNodeIndex) Then
                                'the added folder might be present in different executions (e.g. no need to check for an icon)
                                LocationInsertionNewFolder = GetTreeNodeListIndex(KeyOfCurrentDirectory.ToLower + "\" + DirectoryToAdd.ToLower)
                                TreeNodeListInformation = TreeNodeList(LocationInsertionNewFolder)

                                'Key contains complete path and file name.
                                CurrentTreeNode.Nodes.Insert(ChildNodeIndex, KeyOfCurrentDirectory + "\" + DirectoryToAdd, DirectoryToAdd, -1, -1)

                                If TreeNodeListInformation.ImageIndex = -1 Then   'no specific icon found
                                    CurrentTreeNode.Nodes(ChildNodeIndex).ImageIndex = SystemImageListManager.DefaultFolderIconIndex  'default icon for folder action

                                    'Suppose most subfolder do not have a foldericon.  
                                    If CurrentTreeNode.Nodes.Count <= MaximumChildsHavingOwnFolderIcon Then
                                        'We retrieve the icon only once for the folder as it takes to much time
                                        IconInformation.CurrentKey = KeyOfCurrentDirectory.ToLower + "\" + DirectoryToAdd.ToLower
                                        IconInformation.IconForListView = False
                                        IconInformation.IsFolder = True
                                        IconInformation.FileOrFolderName = TreeNodeListInformation.FolderToRetrieveIcon
                                        IconInformation.IsSymBolicLinkOrJunction = IsSymBolicLinkOrJunction
                                    End If
                                Else    'the icon is already retrieved for the TreeNodeList we will use this information
                                    CurrentTreeNode.Nodes(ChildNodeIndex).ImageIndex = TreeNodeListInformation.ImageIndex
                                    CurrentTreeNode.Nodes(ChildNodeIndex).SelectedImageIndex = TreeNodeListInformation.SelectedImageIndex
                                End If
                                CurrentTreeNode.Nodes(ChildNodeIndex).ContextMenuStrip = RightMouseClickTreeNode
                                'rule must be expanded only if it contains no child item till now
                                If Not TreeNodeOfRuleMustBeExpanded AndAlso CurrentTreeNode.Level = 0 AndAlso CurrentTreeNode.Nodes.Count = 1 AndAlso Not CurrentTreeNode.IsExpanded Then
                                    TreeNodeOfRuleMustBeExpanded = True
                                End If
                            End If
                            CurrentTreeNode = CurrentTreeNode.Nodes(ChildNodeIndex)
                            If IconInformation.CurrentKey <> "" Then
                                ItemsToRetrieveImageIndex.Add(IconInformation)

                                ' Synchronousget icon information
                                GetIconInformation()
                            End If
                        Else
                            If NoChildItems Then
                                ' A collapsed node with no children gets one placeholder child.
                                ' This makes the TreeView show it as expandable without building
                                ' its subfolders now.
                                CurrentTreeNode.Nodes.Add(KeyOfCurrentDirectory + "\<DummyNode>", "<Dummy Node>", -1, -1)
                            End If
                            CurrentTreeNode = Nothing   'to avoid searching for fullPath (in a subfolder where we do not expand)  and resultinbg in wrongly adding it to the top of the treeview
                        End If
                    ElseIf CurrentTreeNode.Nodes.Count > 0 AndAlso CurrentTreeNode.Nodes(0).Text <> "<Dummy Node>" AndAlso TreeNodeContainsTextName(CurrentTreeNode, DirectoryToAdd, InsertPosition) Then
                        CurrentTreeNode = CurrentTreeNode.Nodes(InsertPosition)
                    Else
                        CurrentTreeNode = Nothing  'Avoids searching for Fullpath in a subfolder that is not expanded
                    End If

                End If

                'Prepare for next directory in list which must be added (before this directory has been processed)
                KeyOfCurrentDirectory = KeyOfCurrentDirectory + "\" + DirectoryToAdd

                StartDirCurrentPos = CurrentPosSlash + 1
                CurrentPosSlash = NextSlashPosition(FullPathForTree, StartDirCurrentPos)

                If CurrentPosSlash <= 0 Then
                    CompleteFolderPathAdded = True
                End If
            Loop
        End If
        If IsFolderAction Then
            ReferenceToTreeNode = GetPathFromFileOrFolderName(KeyOfCurrentDirectory)
        Else
            ReferenceToTreeNode = KeyOfCurrentDirectory
        End If

    End Sub
    Private Sub AddTopNodeInTreeForCurrentRuleIfRequired(ByVal RuleNumber As String, ByVal RuleSourceFolder As String, ByVal RuleTargetFolder As String, ByRef CurrentFullPathForTree As String, ByRef SelectedNodeHasChanged As Boolean)
        Static PreviousRuleNumber As String = ""
        Dim TopNodeInsertedInTreeViewIndex As Integer

        'Start with adding the top node to the typeview representing the rule
        If Not (TreeView1.Nodes.Count > 0 And PreviousRuleNumber = RuleLabel + " " + RuleNumber) Then

            ' A rule already in TreeNodeList gets no second top node.
            If Not TreeNodeListContains((RuleLabel + " " + RuleNumber).ToLower, TopNodeInsertedInTreeViewIndex) Then
                Dim TreeNodeListInformation As TREE_NODELIST_INFORMATION
                ' This ByRef reset forces the caller to walk the path again under the new rule.
                CurrentFullPathForTree = ""

                Dim ApplicationFileAndPath As String
                ' The top node uses the application's own executable icon.
                ApplicationFileAndPath = FolderWithSlash(My.Application.Info.DirectoryPath) + My.Application.Info.AssemblyName + ".exe"

                TreeNodeListInformation.FullPathOfParent = ""
                TreeNodeListInformation.Key = (RuleLabel + " " + RuleNumber).ToLower + "\"
                TreeNodeListInformation.FullPathSourceFolder = (RuleSourceFolder)
                TreeNodeListInformation.FullPathTargetFolder = (RuleTargetFolder)
                TreeNodeListInformation.ImageIndex = SystemImageListManager.GetSystemIconIndex(ApplicationFileAndPath, False)
                TreeNodeListInformation.SelectedImageIndex = TreeNodeListInformation.ImageIndex
                TreeNodeListInformation.FolderToRetrieveIcon = ""

                TreeNodeList.Insert(TopNodeInsertedInTreeViewIndex, TreeNodeListInformation)

                PreviousRuleNumber = RuleLabel + " " + RuleNumber
                'create the top node itself
                TreeView1.Nodes.Add(RuleLabel + " " + RuleNumber, RuleLabel + " " + RuleNumber, TreeNodeListInformation.ImageIndex, TreeNodeListInformation.SelectedImageIndex)    'add key first instanace it will be expanded

                TreeView1.Nodes(RuleLabel + " " + RuleNumber).ContextMenuStrip = RightMouseClickTreeNode
                ' The new rule node is selected only when nothing is selected, and the caller is
                ' told so through SelectedNodeHasChanged.
                If GetSelectedNode() Is Nothing Then
                    TreeView1.SelectedNode = TreeView1.Nodes(RuleLabel + " " + RuleNumber)
                    SelectedNodeHasChanged = True
                End If
            End If
        End If
    End Sub
    Private Sub FillInformationOnForm(ByVal Progress As PROGRESS_INFORMATION)
        Dim BytesSyncInMb As Double

        'Fill summary information 
        BytesSyncInMb = Progress.StatisticsBytesSynchronized / 1024
        BytesSyncInMb = BytesSyncInMb / 1024
        MainForm.TotalBytesSynchronized.Text = FormatNumber(BytesSyncInMb, 2)

        FillProgressInformationText(Progress.StatisticsStatusBarText, Progress.MBTransferSpeedPerSecond, "")

        ProgressPercentageCurrentFile = Progress.StatisticsProgressPercentageCurrentFile


        ' File and folder counts change only on full reports. The error count below is refreshed
        ' on every report.
        If Not Progress.ReportStatisticsOnly Then
            BytesSyncInMb = Progress.BytesDeleted / 1024
            BytesSyncInMb = BytesSyncInMb / 1024
            MainForm.TotalBytesDeleted.Text = FormatNumber(BytesSyncInMb, 2)

            MainForm.TotalFiles.Text = Progress.NumberOfFilesSynchronized.ToString
            MainForm.FilesDeleted.Text = Progress.NumberOfFilesDeleted.ToString
            MainForm.FoldersDeleted.Text = Progress.NumberOfFoldersDeleted.ToString
            MainForm.TotalFolders.Text = Progress.TotalNumberSubFolders.ToString

            FillToolStripNumberOfItems(FilesView.VirtualListSize)
        End If
        MainForm.NumberOfErrors.Text = pFoundErrors.Count.ToString

        If pFoundErrors.Count > 0 Then
            MainForm.NumberOfErrors.ForeColor = Color.Red
            MainForm.LabelNumberOfErrors.ForeColor = Color.Red

            ' The errors button is only switched on here. It is switched off again only when no
            ' errors remain.
            If MainForm.ComErrors.Enabled = False Then
                MainForm.ComErrors.Enabled = True
            End If
        Else
            MainForm.NumberOfErrors.ForeColor = DefaultForeColor
            MainForm.LabelNumberOfErrors.ForeColor = DefaultForeColor

            MainForm.ComErrors.Enabled = False
        End If
    End Sub
    Private Sub FillProgressInformationText(ByVal iText As String, ByVal iSpeedMB As Double, ByVal ResourceCallToGetText As String)
        ToolStripProgressMessage.Text = iText
        ' The Tag keeps the resource key passed in, or "" when the text comes from the worker.
        ToolStripProgressMessage.Tag = ResourceCallToGetText
        MainForm.StatusLabel.Text = iText
        MainForm.SpeedLabel.Text = FormatNumber(iSpeedMB, 2) + " MB/s"
        MainForm.StatusLabel.Tag = ResourceCallToGetText
    End Sub
    Private Sub FillToolStripNumberOfItems(ByVal NumberOfItems As Integer)
        ToolStripNrOfItems.Text = GetResourceString("LabelFilesFolders", NumberOfItems.ToString)
    End Sub


End Class

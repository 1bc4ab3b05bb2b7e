' Connects the folder tree on the left of the files form to the virtual list of sync results on
' the right. Selecting a tree node makes FillFoundVisibleResultLinksArray rebuild
' FoundVisibleResultLinksArray, a list of links into FoundResultsArray, and sets
' FilesView.VirtualListSize to match. In flat mode the whole result array is filtered instead.
' Tree children are created lazily from TreeNodeList by AddAllChildsForParent, with a placeholder
' child standing in until then. Context menu handlers change sync actions for one folder row, for
' a folder's whole subtree, or for the selected list rows, and then rebuild the visible rows.
Imports SyncFolders.General

Partial Public Class FilesForm
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Sets up the shared tree context menu for the clicked node: localized texts, which expand
    ''' items are enabled, and whether the action items are shown.
    ''' </summary>
    Private Sub TreeView1_NodeMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles TreeView1.NodeMouseClick
        Dim index As Integer

        If e.Button = Windows.Forms.MouseButtons.Right Then
            ' A right click does not select a node by itself. The menu handlers below act on
            ' TreeView1.SelectedNode, so the clicked node is selected first.
            If Not e.Node.IsSelected Then TreeView1.SelectedNode = e.Node
            ' The expand item gets the plain "Expand" text first. Below it is switched to
            ' "Collapse" only for an expanded node that has children.
            e.Node.ContextMenuStrip.Items("TreeNodeClickExpandOrCollapse").Text = GetResourceString("LabelExpand")
            e.Node.ContextMenuStrip.Items("TreeNodeClickExpandAll").Text = GetResourceString("LabelExpandAll")
            e.Node.ContextMenuStrip.Items("TreeNodeClickCollapseAll").Text = GetResourceString("LabelCollapseAll")
            e.Node.ContextMenuStrip.Items("TreeNodeClickExploreSourceFolder").Text = GetResourceString("LabelExploreSourceFolder")
            e.Node.ContextMenuStrip.Items("TreeNodeClickExploreTargetFolder").Text = GetResourceString("LabelExploreTargetFolder")
            e.Node.ContextMenuStrip.Items("TreeNodeClickNoActionFolder").Text = GetResourceString("LabelActionFoundItemNoAction")
            e.Node.ContextMenuStrip.Items("TreeNodeClickNoActionFolder").Image = My.Resources.Sync_Result_No_Action.ToBitmap
            e.Node.ContextMenuStrip.Items("TreeNodeClickActionLastScan").Text = GetResourceString("LabelActionLastScan")


            ' A node whose children are still only the placeholder child also counts as having
            ' children, so its expand items stay enabled.
            If e.Node.Nodes.Count >= 1 Then
                e.Node.ContextMenuStrip.Items("TreeNodeClickExpandOrCollapse").Enabled = True
                e.Node.ContextMenuStrip.Items("TreeNodeClickExpandAll").Enabled = True
                e.Node.ContextMenuStrip.Items("TreeNodeClickCollapseAll").Enabled = True
                If e.Node.IsExpanded Then
                    e.Node.ContextMenuStrip.Items("TreeNodeClickExpandOrCollapse").Text = GetResourceString("LabelCollapse")
                Else
                    e.Node.ContextMenuStrip.Items("TreeNodeClickExpandOrCollapse").Text = GetResourceString("LabelExpand")
                End If
            Else
                e.Node.ContextMenuStrip.Items("TreeNodeClickExpandOrCollapse").Enabled = False
                e.Node.ContextMenuStrip.Items("TreeNodeClickExpandAll").Enabled = False
                e.Node.ContextMenuStrip.Items("TreeNodeClickCollapseAll").Enabled = False
            End If
            ' The explore items need a TreeNodeList entry for this path. Even with an entry, each
            ' folder must exist on disk for its item to be enabled.
            If TreeNodeListContains(e.Node.FullPath.ToLower, index) = True Then
                'the source and target folder should be enabled when FolderExists = true
                With TreeNodeList(index)
                    e.Node.ContextMenuStrip.Items("TreeNodeClickExploreSourceFolder").Enabled = FolderExists(.FullPathSourceFolder)
                    e.Node.ContextMenuStrip.Items("TreeNodeClickExploreTargetFolder").Enabled = FolderExists(.FullPathTargetFolder)
                End With
            Else
                e.Node.ContextMenuStrip.Items("TreeNodeClickExploreSourceFolder").Enabled = False
                e.Node.ContextMenuStrip.Items("TreeNodeClickExploreTargetFolder").Enabled = False
            End If
            ' Changing actions only makes sense on simulation results, so these items are hidden
            ' during a real sync and while processing is running.
            e.Node.ContextMenuStrip.Items("TreeNodeClickNoActionFolder").Visible = CurrentSimulateOnly And pCurrentlyProcessing = False
            e.Node.ContextMenuStrip.Items("TreeNodeClickActionLastScan").Visible = CurrentSimulateOnly And pCurrentlyProcessing = False
            e.Node.ContextMenuStrip.Items("TreeNodeClickSeparatorAfterActions").Visible = CurrentSimulateOnly And pCurrentlyProcessing = False
        End If

    End Sub

    ''' <summary>
    ''' Toggles the selected node and scrolls it into view. Collapse(True) folds only this node and
    ''' leaves its children's expanded state as it was.
    ''' </summary>
    Private Sub TreeNodeClickExpand_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TreeNodeClickExpandOrCollapse.Click
        If Not IsNothing(TreeView1.SelectedNode) Then
            If TreeView1.SelectedNode.IsExpanded Then
                TreeView1.SelectedNode.Collapse(True)
            Else
                TreeView1.SelectedNode.Expand()
            End If
            TreeView1.SelectedNode.EnsureVisible()
        End If
    End Sub

    ''' <summary>
    ''' Expands the whole subtree of the selected node. BeginUpdate/EndUpdate stop the tree from
    ''' repainting for every node that opens.
    ''' </summary>
    Private Sub TreeNodeClickExpandAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TreeNodeClickExpandAll.Click
        If Not IsNothing(TreeView1.SelectedNode) Then
            ' The flag is set here and is not reset in this method.
            BusyWithExpandAll = True

            TreeView1.BeginUpdate()
            TreeView1.SelectedNode.ExpandAll()
            TreeView1.EndUpdate()

            TreeView1.SelectedNode.EnsureVisible()
        End If
    End Sub

    ''' <summary>
    ''' Collapse(False) also collapses every descendant, unlike the single toggle above.
    ''' </summary>
    Private Sub TreeNodeClickCollapseAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TreeNodeClickCollapseAll.Click
        If Not IsNothing(TreeView1.SelectedNode) Then
            TreeView1.SelectedNode.Collapse(False)
            TreeView1.SelectedNode.EnsureVisible()
        End If
    End Sub

    ''' <summary>
    ''' Uses the selected node's TreeNodeList entry. The menu item is enabled only when such an
    ''' entry exists, so the index is valid whenever the item can be clicked.
    ''' </summary>
    Private Sub TreeNodeClickExploreFolder_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TreeNodeClickExploreSourceFolder.Click
        OpenExplorer(FolderWithoutSlash(TreeNodeList(GetTreeNodeListIndex(TreeView1.SelectedNode.FullPath.ToLower)).FullPathSourceFolder))
    End Sub

    Private Sub TreeNodeClickExploreTargetFolderToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TreeNodeClickExploreTargetFolder.Click
        OpenExplorer(FolderWithoutSlash(TreeNodeList(GetTreeNodeListIndex((TreeView1.SelectedNode.FullPath.ToLower))).FullPathTargetFolder))
    End Sub

    Private Sub TreeNodeClickNoActionFolder_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TreeNodeClickNoActionFolder.Click
        ChangeActionFromFolderInTree("NoAction")
    End Sub

    Private Sub TreeNodeClickActionLastScan_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TreeNodeClickActionLastScan.Click
        ChangeActionFromFolderInTree("ActionLastScan")
    End Sub

    ''' <summary>
    ''' Applies "no action" or "action from last scan" to the folder picked in the tree. This only
    ''' happens in simulation mode with the tree shown.
    ''' </summary>
    Private Sub ChangeActionFromFolderInTree(ByVal ActionTaken As String)
        Dim FolderEntryFound As Boolean
        Dim FolderAction As SynchronizationResult
        ' Nothing happens when no node is selected, when the results are not from a simulation, or
        ' when the tree view is off.
        If Not IsNothing(TreeView1.SelectedNode) AndAlso Not (CurrentSimulateOnly = False Or ShowResultsInTreeView() = False) Then
            FolderEntryFound = False
            ' A folder appears as its own result row in its parent's list. A match therefore needs
            ' a folder result whose ReferenceToTreeNode is the parent's path and whose ShortName
            ' is the node text, compared case-insensitively. Root nodes have no parent and always
            ' take the subtree branch.
            If Not IsNothing(TreeView1.SelectedNode.Parent) Then
                For i = 0 To FoundResultsArray.Count - 1
                    FolderAction = FoundResultsArray(i)
                    If FolderAction.IsFolderAction = True AndAlso (FolderAction.ReferenceToTreeNode.ToLower = TreeView1.SelectedNode.Parent.FullPath.ToLower And FolderAction.ShortName.ToLower = TreeView1.SelectedNode.Text.ToLower) Then
                        FolderEntryFound = True
                        Exit For
                    End If
                Next
            End If
            ' A matching row changes only that folder's own result. Otherwise the action is
            ' applied to every subfolder and file under the node's path, with the Boolean argument
            ' False for NoAction and True for restoring the last scan.
            If FolderEntryFound Then
                If ActionTaken = "NoAction" Then
                    StartActionChange(FolderAction, SynchronizationResult.SYNC_RESULT_ACTION.NoAction)
                ElseIf ActionTaken = "ActionLastScan" Then
                    StartActionChange(FolderAction, FolderAction.OriginalSyncAction)
                End If
            Else
                If ActionTaken = "NoAction" Then
                    SetSyncActionForAllSubFoldersAndFiles(TreeView1.SelectedNode.FullPath.ToLower, False, SynchronizationResult.SYNC_RESULT_ACTION.SyncFileFromSourceToTarget, SynchronizationResult.SYNC_RESULT_ACTION.NoAction, GetResourceString(GetResourceKeyForSyncAction(SynchronizationResult.SYNC_RESULT_ACTION.NoAction, True)))
                ElseIf ActionTaken = "ActionLastScan" Then
                    SetSyncActionForAllSubFoldersAndFiles(TreeView1.SelectedNode.FullPath.ToLower, True, SynchronizationResult.SYNC_RESULT_ACTION.SyncFileFromSourceToTarget, SynchronizationResult.SYNC_RESULT_ACTION.NoAction, GetResourceString(GetResourceKeyForSyncAction(SynchronizationResult.SYNC_RESULT_ACTION.NoAction, True)))
                End If
            End If
            ' Row visibility depends on the sync action through the filters. The rows are rebuilt,
            ' keeping the selection, only when AllFiltersAreOn returns False.
            If AllFiltersAreOn() = False Then
                FillFoundVisibleResultLinksArray(GetSelectedNode, True, True)
            End If
            FillInformationOnForm(FinalProgressInfo)
            FilesView.Refresh()
            TreeView1.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Each new selection rebuilds the list for that node's results and drops the previous list
    ''' selection.
    ''' </summary>
    Private Sub TreeView1_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterSelect
        FillFoundVisibleResultLinksArray(e.Node, False, False)
    End Sub

    ''' <summary>
    ''' Fills in the real children of a node that still holds only its placeholder child. It builds
    ''' them from the flat TreeNodeList, which it walks forward from the parent's own entry.
    ''' </summary>
    Private Sub AddAllChildsForParent(ByRef ParentNode As TreeNode, ByVal PerformBeginAndEndUpdateTree As Boolean)
        Dim FoundTextAtIndex As Integer
        Dim CreateNewNode As TreeNode
        Dim NodesForThisParent As New List(Of TreeNode)
        Dim FolderIconNeedsToBeRetrieved As New List(Of ICON_INFORMATION)
        Dim NewFolderIconNeedsToBeRetrieved As ICON_INFORMATION

        Dim CurrentTreeNodeListItem As TREE_NODELIST_INFORMATION
        Dim i As Integer
        ' The placeholder check makes this run once per node. Once real children exist, later
        ' calls do nothing.
        If ParentNode.Nodes.Count = 1 AndAlso ParentNode.Nodes(0).Text = "<Dummy Node>" Then
            'in this way the information is filled only one time or when there is a fale inset from TreeNodeList
            If PerformBeginAndEndUpdateTree Then TreeView1.BeginUpdate()
            ParentNode.Nodes.Clear()
            ' in order to have your TreeView updated and perform faster.

            For i = GetTreeNodeListIndex(ParentNode.FullPath.ToLower) + 1 To TreeNodeList.Count - 1
                ' An entry becomes a child only when its parent path equals this node's path
                ' exactly. Deeper descendants are skipped here and built when their own parent is
                ' expanded.
                CurrentTreeNodeListItem = TreeNodeList(i)
                ' ArrayOfNodesContainsText reports whether the text is already present and where
                ' it belongs, so duplicate texts are dropped and NodesForThisParent stays in
                ' order.
                If CurrentTreeNodeListItem.FullPathOfParent.ToLower = ParentNode.FullPath.ToLower Then
                    If Not ArrayOfNodesContainsText(NodesForThisParent, CurrentTreeNodeListItem.NodeText, FoundTextAtIndex) Then
                        CreateNewNode = New TreeNode(CurrentTreeNodeListItem.NodeText, CurrentTreeNodeListItem.ImageIndex, CurrentTreeNodeListItem.SelectedImageIndex)
                        ' ImageIndex -1 means no icon is known yet. The node shows the default
                        ' folder icon until the real one is retrieved.
                        If CreateNewNode.ImageIndex = -1 Then
                            'So the icon of the folder should be added later, but only if the number of folders is not too big to avoid a long waiting time
                            CreateNewNode.ImageIndex = SystemImageListManager.DefaultFolderIconIndex
                            CreateNewNode.SelectedImageIndex = SystemImageListManager.DefaultFolderIconIndex
                            ' Real icons are queued only while fewer than
                            ' MaximumChildsHavingOwnFolderIcon plus one children have been
                            ' collected. Later children of a large folder keep the default icon.
                            If NodesForThisParent.Count <= MaximumChildsHavingOwnFolderIcon Then
                                ' The key is the lowercased parent path plus backslash plus
                                ' lowercased node text, for example "c:\data" and "Docs" give
                                ' "c:\data\docs".
                                NewFolderIconNeedsToBeRetrieved.CurrentKey = CurrentTreeNodeListItem.FullPathOfParent.ToLower & "\" & CreateNewNode.Text.ToLower
                                NewFolderIconNeedsToBeRetrieved.IconForListView = False
                                NewFolderIconNeedsToBeRetrieved.IsFolder = True
                                NewFolderIconNeedsToBeRetrieved.FileOrFolderName = CurrentTreeNodeListItem.FolderToRetrieveIcon
                                FolderIconNeedsToBeRetrieved.Add(NewFolderIconNeedsToBeRetrieved)
                            End If
                        End If
                        CreateNewNode.Name = CreateNewNode.Text.ToLower
                        ' Every folder that is not at the lowest level gets its own placeholder
                        ' child. That gives it an expand glyph and makes it eligible for this
                        ' method later.
                        If Not CurrentTreeNodeListItem.LowestLevel Then
                            CreateNewNode.Nodes.Add(CurrentTreeNodeListItem.FullPathOfParent & "\" & CreateNewNode.Text & "\" & "<DummyNode>", "<Dummy Node>", -1, -1)
                        End If
                        CreateNewNode.ContextMenuStrip = RightMouseClickTreeNode
                        ' FoundTextAtIndex is the insert position returned by the search above, so
                        ' the children end up sorted.
                        NodesForThisParent.Insert(FoundTextAtIndex, CreateNewNode)
                    End If
                End If
                ' The walk stops at the first entry whose parent path no longer starts with this
                ' node's path. This relies on TreeNodeList keeping each folder's descendants
                ' directly after it.
                If Not CurrentTreeNodeListItem.FullPathOfParent.ToLower.StartsWith(ParentNode.FullPath.ToLower) Then
                    'this subfolder check will make sure that the correct node is updated
                    Exit For
                End If
            Next
            ' The children are added with one AddRange call rather than one Add per node.
            If NodesForThisParent.Count > 0 Then
                Dim FilledNodesForParent(NodesForThisParent.Count - 1) As TreeNode
                For i = 0 To NodesForThisParent.Count - 1
                    FilledNodesForParent(i) = NodesForThisParent(i)
                Next
                ParentNode.Nodes.AddRange(FilledNodesForParent)
                ' Queued icons are handed to ItemsToRetrieveImageIndex, and GetIconInformation is
                ' called only when at least one was queued.
                If FolderIconNeedsToBeRetrieved.Count > 0 Then
                    'to check which folder icon needs to be retrieved
                    ItemsToRetrieveImageIndex.AddRange(FolderIconNeedsToBeRetrieved)
                    GetIconInformation()
                End If

            End If
            If PerformBeginAndEndUpdateTree Then TreeView1.EndUpdate()
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds FoundVisibleResultLinksArray, the row source of the virtual FilesView. It can keep
    ''' the selected rows by their primary keys across the rebuild.
    ''' </summary>
    Private Sub FillFoundVisibleResultLinksArray(ByVal CurrentNode As TreeNode, ByVal KeepSelectedItems As Boolean, ByVal StoreAndRestoreSelectedItemsIsNeeded As Boolean)
        Dim CurrentResult As SynchronizationResult
        Dim CurrentListViewLink As ListViewLinkToSyncResult
        Dim TextSelectedNodeName As String
        Dim ResultIsVisible As Boolean
        Dim ResultIndex As Integer
        Dim positionInList As Integer

        Dim ListOfKeysOfSelectedItems As New List(Of String)
        Dim CurrentKeyOfSelectedRecord As String
        Dim index As Long

        Dim CheckIndex As Integer

        ' The list progress bar is hidden on every rebuild.
        LVProgressBar.Visible = False

        ' The only case skipped is tree mode with no node. In flat mode CurrentNode may be
        ' Nothing.
        If Not (CurrentNode Is Nothing And ShowResultsInTreeView()) Then
            'Only fill the list (when a completely new array is rebuild), if a node has been selected
            If KeepSelectedItems Then
                ' Before the rebuild, the lowercased primary keys of the selected rows are stored
                ' in a sorted list. The rows still point into the old links at this point.
                If StoreAndRestoreSelectedItemsIsNeeded Then
                    'When the index is -1, there are no items selected
                    For Each CheckIndex In FilesView.SelectedIndices
                        CurrentKeyOfSelectedRecord = FoundResultsArray(FoundVisibleResultLinksArray(CheckIndex).PositionOfSyncResultInTotalArray).PrimaryKey.ToLower
                        If Not StringArrayListContains(ListOfKeysOfSelectedItems, True, CurrentKeyOfSelectedRecord, index) Then
                            ListOfKeysOfSelectedItems.Insert(index, CurrentKeyOfSelectedRecord)
                        End If
                    Next
                End If
            Else
                'in case of refresh, empty the array, otherwise, keep the selected items
                FilesView.VirtualListSize = 0
            End If

            ' In tree mode only results whose ReferenceToTreeNode equals the node's lowercased
            ' path can be visible. In flat mode every result goes straight to the filter check.
            If ShowResultsInTreeView() Then
                TextSelectedNodeName = CurrentNode.FullPath.ToLower
            Else
                TextSelectedNodeName = ""
            End If

            positionInList = 0
            For ResultIndex = 0 To FoundResultsArray.Count - 1
                CurrentResult = FoundResultsArray(ResultIndex)
                ' A result hidden by the tree is never passed to ResultMustBeVisibleDueToFilters.
                If ShowResultsInTreeView() AndAlso CurrentResult.ReferenceToTreeNode.ToLower <> TextSelectedNodeName Then
                    ResultIsVisible = False
                Else
                    ResultIsVisible = ResultMustBeVisibleDueToFilters(CurrentResult.SyncAction, CurrentResult.IsError)
                End If

                If ResultIsVisible Then
                    ' Existing link objects are overwritten in place and new ones are added only
                    ' past the end. For example, with 10 old links and 4 visible results, slots
                    ' 0–3 are reused and 4–9 are removed afterwards.
                    If positionInList < FoundVisibleResultLinksArray.Count Then
                        CurrentListViewLink = FoundVisibleResultLinksArray(positionInList)
                    Else
                        CurrentListViewLink = New ListViewLinkToSyncResult
                    End If

                    CurrentListViewLink.PrimaryKey = CurrentResult.PrimaryKey
                    CurrentListViewLink.PositionOfSyncResultInTotalArray = ResultIndex

                    If FilesViewSortByColumnIndex >= 0 Then
                        CurrentListViewLink.SortText = DetermineSortText(FilesViewSortByColumnIndex, CurrentResult)
                    Else
                        CurrentListViewLink.SortText = ""
                    End If
                    ' Only a link created above is added here, because a reused one is already in
                    ' the list.
                    If positionInList >= FoundVisibleResultLinksArray.Count Then
                        FoundVisibleResultLinksArray.Add(CurrentListViewLink)
                    End If
                    positionInList += 1
                End If
            Next
            ' The virtual size equals the number of visible results. A value of 0 empties the
            ' list.
            FilesView.VirtualListSize = positionInList
            If positionInList < FoundVisibleResultLinksArray.Count Then
                FoundVisibleResultLinksArray.RemoveRange(positionInList, FoundVisibleResultLinksArray.Count - positionInList)
            End If

            ' Sorting happens only when a sort column is set (index 0 or more). The SortText
            ' values filled in above are prepared for this.
            If FilesViewSortByColumnIndex >= 0 Then
                FoundVisibleResultLinksArray.Sort()
            End If


            ' After the rebuild, a row index can point at a different result. Each still-selected
            ' index is kept only if its new row's key was in the stored list; indices past the new
            ' end are dropped.
            If KeepSelectedItems And StoreAndRestoreSelectedItemsIsNeeded Then

                For Each FilesViewIndex As Integer In FilesView.SelectedIndices
                    If FilesViewIndex <= FoundVisibleResultLinksArray.Count - 1 Then
                        CurrentKeyOfSelectedRecord = FoundResultsArray(FoundVisibleResultLinksArray(FilesViewIndex).PositionOfSyncResultInTotalArray).PrimaryKey.ToLower
                        If Not StringArrayListContains(ListOfKeysOfSelectedItems, True, CurrentKeyOfSelectedRecord, index) Then
                            'the array value intself will be remove later, because of for each
                            FilesView.SelectedIndices.Remove(FilesViewIndex)
                        End If
                    Else
                        'the array value intself will be remove later, because of for each
                        FilesView.SelectedIndices.Remove(FilesViewIndex)
                    End If
                Next
                ' Every row whose key was stored is then selected, which puts the selection back
                ' on the same results at their new positions.
                For ResultIndex = 0 To FoundVisibleResultLinksArray.Count - 1
                    CurrentKeyOfSelectedRecord = FoundResultsArray(FoundVisibleResultLinksArray(ResultIndex).PositionOfSyncResultInTotalArray).PrimaryKey.ToLower
                    If StringArrayListContains(ListOfKeysOfSelectedItems, True, CurrentKeyOfSelectedRecord, index) Then
                        FilesView.SelectedIndices.Add(ResultIndex)
                    End If
                Next
            End If

            FillToolStripNumberOfItems(FilesView.VirtualListSize)

            ' During processing, with "keep last visible" checked, the list scrolls to its newest
            ' row.
            If pCurrentlyProcessing And MenuViewOptionsKeepLastVisible.Checked And FilesView.Items.Count > 0 Then
                FilesView.EnsureVisible(FilesView.Items.Count - 1)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Returns an empty string when no node is selected or the lookup throws.
    ''' </summary>
    Private Function GetFullPathOfSelectedNode() As String
        Dim ReturnPath As String = ""
        Try
            Dim SelectedNode As TreeNode = GetSelectedNode()
            If Not IsNothing(SelectedNode) Then
                ReturnPath = SelectedNode.FullPath
            End If
        Catch ex As Exception

        End Try
        Return ReturnPath
    End Function

    ''' <summary>
    ''' Returns Nothing instead of throwing if reading SelectedNode fails.
    ''' </summary>
    Private Function GetSelectedNode() As TreeNode
        Dim ReturnTreeNode As TreeNode = Nothing
        Try
            ReturnTreeNode = TreeView1.SelectedNode
        Catch ex As Exception

        End Try
        Return ReturnTreeNode
    End Function

    ''' <summary>
    ''' Walks a backslash-separated path one segment at a time and returns the matching tree node.
    ''' It returns Nothing when a segment is missing or anything throws.
    ''' </summary>
    Private Function MakeAndOrGetTreeNode(ByVal FullPath As String, ByVal NodeForSureAlreadyExists As Boolean) As TreeNode
        Dim ReturnTreeNode As TreeNode
        Dim TreeNodeText As String
        Try
            ReturnTreeNode = Nothing
            Dim ChildIndex As Integer

            ' Segments are read between successive slash positions in this version of the path.
            ' The loop ends when NextSlashPosition returns 0 or less.
            Dim FullPathWithBackSlash As String = FolderWithSlash(FullPath)

            Dim PosBegin As Integer, PosEind As Integer
            PosBegin = 1
            PosEind = FirstSlashPosition(FullPathWithBackSlash)
            Do While PosEind > 0
                ' The first segment is looked up by key among the root nodes.
                If IsNothing(ReturnTreeNode) Then
                    TreeNodeText = Mid(FullPathWithBackSlash, PosBegin, PosEind - PosBegin)
                    ReturnTreeNode = TreeView1.Nodes(TreeNodeText)
                Else
                    ' Unless the caller says the node already exists, each node on the way is
                    ' expanded before its children are searched.
                    If Not ReturnTreeNode.IsExpanded AndAlso Not NodeForSureAlreadyExists Then
                        ReturnTreeNode.Expand()
                    End If
                    ' Child segments are found by the case-insensitive binary search below, which
                    ' expects the children to be in sorted order.
                    If TreeNodeContainsTextName(ReturnTreeNode, Mid(FullPathWithBackSlash, PosBegin, PosEind - PosBegin), ChildIndex) = True Then
                        ReturnTreeNode = ReturnTreeNode.Nodes(ChildIndex)
                    Else
                        ReturnTreeNode = Nothing
                        Exit Do
                    End If
                End If
                PosBegin = PosEind + 1
                PosEind = NextSlashPosition(FullPathWithBackSlash, PosBegin)
            Loop
        Catch
            ReturnTreeNode = Nothing
        End Try
        Return ReturnTreeNode
    End Function

    ''' <summary>
    ''' Switches FilesView between results of the selected folder and a flat list of all results. It
    ''' tries to keep the current row selected across the switch.
    ''' </summary>
    Private Sub ToggleTreeViewVisibility()
        Dim SelectedLinkToAdd As ListViewLinkToSyncResult = Nothing
        Dim CorespondingSemErrorResult As New SynchronizationResult
        Dim ModifyNode As TreeNode = Nothing
        ' With no selection, the top visible row is kept instead. An empty list keeps -1 and
        ' nothing is restored.
        Dim SelectedIndex As Integer = GetSelectedItem(FilesView)
        If SelectedIndex < 0 AndAlso FilesView.Items.Count > 0 Then
            'if nothing is selected, use the top index
            SelectedIndex = FilesView.TopItem.Index
        End If
        ' The list is emptied before FoundVisibleResultLinksArray is rebuilt, so the virtual list
        ' never asks for rows that are being replaced.
        FilesView.VirtualListSize = 0
        If SelectedIndex >= 0 Then
            ' The link is cloned because the slot it came from is reused during the rebuild.
            SelectedLinkToAdd = FoundVisibleResultLinksArray(SelectedIndex).Clone
            ' The node is looked up only when ShowResultsInTreeView is False at this point, before
            ' the option is toggled below. It is the tree node holding the remembered result, and
            ' any collapsed nodes on the way are expanded.
            If ShowResultsInTreeView() = False Then
                ModifyNode = MakeAndOrGetTreeNode(FoundResultsArray(SelectedLinkToAdd.PositionOfSyncResultInTotalArray).ReferenceToTreeNode, False)
            End If
        End If


        'change the visibility of the folder 

        SyncOptions.pCurrentOptions.ShowFolderTreeFilesForm = Not SyncOptions.pCurrentOptions.ShowFolderTreeFilesForm
        'I don't believe it is meaningfull to save this option in Common Options directly after changing it, the current FilesForm is just for ONE RULE one. The effect of this toggle 
        'will be summarised in the name which will be used during a new simulation or sync

        FilesView.BeginUpdate()
        ' This is evaluated after the toggle, so it reflects the new mode.
        If ShowResultsInTreeView() Then

            ' Tree mode always sorts, defaulting to column 0 ascending. In DetermineSortText,
            ' column 0 sorts by ShortName.
            If FilesViewSortByColumnIndex = -1 Then FilesViewSortByColumnIndex = 0

            If FilesViewSortingOrder = SortOrder.None Then FilesViewSortingOrder = SortOrder.Ascending

            ' Selecting the node fires AfterSelect, which already rebuilds the list. The explicit
            ' rebuild that follows and SetFirstSelectedRow then restore the remembered row.
            If Not IsNothing(ModifyNode) Then
                'if nothing is selected it is false otherwise true, do not change the AutoExpand
                TreeView1.SelectedNode = ModifyNode
                FillFoundVisibleResultLinksArray(GetSelectedNode(), False, False)
                SetFirstSelectedRow(SelectedLinkToAdd, True)
            Else
                FillFoundVisibleResultLinksArray(GetSelectedNode(), False, False)
            End If

            TreeView1.Visible = True
            SplitContainer1.Panel1Collapsed = False
        Else
            ' Flat mode turns sorting off, so rows appear in FoundResultsArray order.
            FilesViewSortByColumnIndex = -1
            FilesViewSortingOrder = SortOrder.None
            TreeView1.Visible = False
            SplitContainer1.Panel1Collapsed = True
            ' Nothing is passed because in flat mode all results go through the filters regardless
            ' of the tree.
            FillFoundVisibleResultLinksArray(Nothing, False, False)
            SetFirstSelectedRow(SelectedLinkToAdd, True)
        End If

        ' The column header arrows are redrawn to match the new sort column and order.
        SetOrderImagesForAllColumns()

        FilesView.EndUpdate()

        SetFiltersOnProperPosition()

    End Sub

    ''' <summary>
    ''' The same button stops processing while it runs and otherwise starts a new scan with
    ''' MainForm's rules.
    ''' </summary>
    Private Sub ComSynchronize_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComSynchronize.Click
        If pCurrentlyProcessing Then
            StopProcessing()
        Else
            StartScanProcess(MainForm.Rules, MainForm.CurrentFileNameRules, False, 0, 0, False)
        End If
    End Sub

    ''' <summary>
    ''' Binary search over a node's children by lowercased text. The children must be sorted
    ''' case-insensitively. On a miss, FoundIndexOrInsertAtIndex is where the text would be
    ''' inserted.
    ''' </summary>
    Private Function TreeNodeContainsTextName(ByVal Node As TreeNode, ByVal SearchForTextName As String, ByRef FoundIndexOrInsertAtIndex As Integer) As Boolean
        'ReturnIndex: if the searchfor name is found in the array then ReturnIndex is the position (so true) and otherwise the place where the name should be inserted
        Dim MinCounter As Integer = 0
        ' A node without children gives MaxCounter -1, so the loop is skipped. CompareValue keeps
        ' -1 and the insert index is 0.
        Dim MaxCounter As Integer = Node.Nodes.Count - 1

        Dim CounterPosition As Integer = 0
        Dim CompareValue As Integer = -1
        TreeNodeContainsTextName = False
        SearchForTextName = SearchForTextName.ToLower
        Do While MinCounter <= MaxCounter
            ' The midpoint is rounded to an Integer. Example: children "a","c", searching "b":
            ' (0+1)/2 = 0.5 becomes 0 and "b" > "a" sets Min 1; then position 1, "b" < "c" sets
            ' Max 0; the loop ends with CompareValue -1, so the insert index is 1.
            CounterPosition = (MinCounter + MaxCounter) / 2
            CompareValue = SearchForTextName.CompareTo(Node.Nodes(CounterPosition).Text.ToLower)
            If CompareValue = -1 Then
                MaxCounter = (CounterPosition - 1)
            ElseIf CompareValue = 1 Then
                MinCounter = (CounterPosition + 1)
            Else
                TreeNodeContainsTextName = True
                FoundIndexOrInsertAtIndex = CounterPosition
                Exit Function
            End If
        Loop
        ' After a last comparison that was smaller, the text belongs at the probed position;
        ' otherwise it belongs just after it. Searching "d" among "a","c" ends after "d" > "c" at
        ' position 1, giving 2.
        If CompareValue = -1 Then
            FoundIndexOrInsertAtIndex = CounterPosition
        Else
            FoundIndexOrInsertAtIndex = CounterPosition + 1
        End If

    End Function

    ''' <summary>
    ''' Cancelling the erase-background message stops the tree's background from being cleared
    ''' before each repaint.
    ''' </summary>
    Private Sub TreeViewSubClasser_CallBackProc(ByRef m As System.Windows.Forms.Message, ByRef Cancel As Boolean) Handles TreeViewSubClasser.CallBackProc
        If m.Msg = 20 Then 'WM_ERASEBKGND
            Cancel = True
        End If
    End Sub


    ''' <summary>
    ''' Builds the string that list rows are sorted by for a column. Numbers are padded so that
    ''' comparing the strings gives the same order as comparing the values.
    ''' </summary>
    Private Function DetermineSortText(ByVal ColumnIndex As Integer, ByVal CurrentResult As SynchronizationResult) As String
        Dim SortText As String = CurrentResult.ShortName
        Select Case ColumnIndex
            ' The prefix keeps folders first in both directions. Ascending puts folders under "1"
            ' and files under "2"; descending swaps the prefixes, and a descending sort then still
            ' lists "2" (folders) first.
            Case 1 ' "Col_Action"
                If FilesViewSortingOrder <> SortOrder.Descending Then
                    If CurrentResult.IsFolderAction Then
                        SortText = "1" & CurrentResult.ShortName
                    Else
                        SortText = "2" & CurrentResult.ShortName
                    End If
                Else
                    'in this way, the folders always come at the top of the list
                    If CurrentResult.IsFolderAction Then
                        SortText = "2" & CurrentResult.ShortName
                    Else
                        SortText = "1" & CurrentResult.ShortName
                    End If
                End If
            ' The folder part is padded to a fixed width before the short name, so rows are
            ' compared by folder first and by name only when folders are equal.
            Case 2 ' "Col_Relative_Name"
                SortText = GetRelativeNameWithoutShortNameInListView(CurrentResult.RelativeNameWithoutShortName, CurrentResult.OriginalSyncAction, SynchronizationResult.SOURCE_OR_TARGET_FOLDER.SourceFolder)
                SortText = SortText.PadRight(MaximumLengthFolderListView, " ") & CurrentResult.ShortName
            ' Left-padding to 32 characters makes lengths sort numerically: "   5" comes before "
            ' 10". Folders become all spaces and sort before every file.
            Case 3 'Col_Source_Length
                If CurrentResult.IsFolderAction Then
                    SortText = ""
                Else
                    SortText = CurrentResult.SourceFileLength.ToString
                End If
                SortText = SortText.PadLeft(32, " ")
            Case 4 'Col_Source_Date
                If CurrentResult.IsFolderAction Then
                    SortText = ""
                Else
                    ' An OLE Automation date has the day count as its integer part and the time of
                    ' day as its fraction. It is rounded to 10 decimals, and
                    ' folders get an empty sort text.
                    SortText = Math.Round(CurrentResult.SourceFileDate.ToOADate, 10)
                End If
            Case 5 'Col_Sync_Action
                ' Sorts by the enum's numeric value, not by its displayed text, right-aligned like
                ' the lengths so that 2 comes before 10.
                SortText = (CStr(CurrentResult.SyncAction)).PadLeft(32, " ")
            Case 6 ' "Col_Target_Relative_Name"
                SortText = GetRelativeNameWithoutShortNameInListView(CurrentResult.RelativeNameWithoutShortName, CurrentResult.OriginalSyncAction, SynchronizationResult.SOURCE_OR_TARGET_FOLDER.TargetFolder)
                SortText = SortText.PadRight(MaximumLengthFolderListView, " ") & CurrentResult.ShortName
            Case 7 'Col_Target_Length
                If CurrentResult.IsFolderAction Then
                    SortText = ""
                Else
                    SortText = CurrentResult.TargetFileLength.ToString
                End If
                SortText = SortText.PadLeft(32, " ")

            Case 8 'Col_Target_Date
                If CurrentResult.IsFolderAction Then
                    SortText = ""
                Else
                    SortText = Math.Round(CurrentResult.TargetFileDate.ToOADate, 10)
                End If

            ' The explicit message is used if there is one, otherwise the localized text for the
            ' action. The short name is added after padding, so rows with the same message are
            ' ordered by name.
            Case 9 'Col_Result_Message
                If CurrentResult.SyncResultMessage > "" Then
                    SortText = CurrentResult.SyncResultMessage.PadRight(MaximumLengthResultMessageListView, " ") & CurrentResult.ShortName
                Else
                    SortText = GetResourceString(GetResourceKeyForSyncAction(CurrentResult.SyncAction, CurrentSimulateOnly)).PadRight(MaximumLengthResultMessageListView, " ") & CurrentResult.ShortName
                End If
            ' The rule number is not padded, so it is compared as text directly followed by the
            ' short name.
            Case 10 'Col_Rule_Number
                SortText = CurrentResult.RuleNumber & CurrentResult.ShortName
            Case 0
        End Select
        Return SortText

    End Function

    ''' <summary>
    ''' Shows the sort arrow on the current sort column. An index of -1 together with SortOrder.None
    ''' means unsorted.
    ''' </summary>
    Private Sub SetOrderImagesForAllColumns()
        SystemImageListManager.SetColumnHeaderImage(FilesView, FilesViewSortByColumnIndex, FilesViewSortingOrder)
    End Sub

    ''' <summary>
    ''' Selects, focuses and optionally scrolls to the row whose link has the same PrimaryKey. If
    ''' Nothing is passed, the selection is left untouched.
    ''' </summary>
    Private Sub SetFirstSelectedRow(ByVal ResultLink As ListViewLinkToSyncResult, ByVal SetEnsureVisible As Boolean)
        Dim index As Integer = -1
        If Not IsNothing(ResultLink) Then
            Try
                ' The selection is cleared before the search, so a key that is not found leaves no
                ' row selected. Errors are swallowed.
                FilesView.SelectedIndices.Clear()
                For i As Integer = 0 To FoundVisibleResultLinksArray.Count - 1
                    If FoundVisibleResultLinksArray(i).PrimaryKey = ResultLink.PrimaryKey Then
                        index = i
                        Exit For
                    End If
                Next
                If index >= 0 Then
                    FilesView.Items(index).Focused = True
                    FilesView.SelectedIndices.Add(index)
                    If SetEnsureVisible Then
                        FilesView.Items(index).EnsureVisible()
                    End If
                End If
            Catch ex As Exception

            End Try
        End If
    End Sub
    ''' <summary>
    ''' One handler serves every action menu item. The item's Name decides the new action for each
    ''' selected row.
    ''' </summary>
    Private Sub SetSyncActionForFileOrFolder_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CreateSourceFolder.Click, CreateTargetFolder.Click, DeleteTargetFolder.Click, DeleteSourceFolder.Click, CreateSourceFile.Click, CreateTargetFile.Click, DeleteSourceFile.Click, DeleteTargetFile.Click, SyncFileFromSourceToTarget.Click, SyncFileFromTargetToSource.Click _
            , CreateSourceFileWithMove.Click, CreateTargetFileWithMove.Click, DeleteSourceFileWithMove.Click, DeleteTargetFileWithMove.Click, NoAction.Click, ActionLastScan.Click


        Dim ClickedItem As ToolStripMenuItem
        Dim EachFoundResult As SynchronizationResult
        Dim NewSyncAction As SynchronizationResult.SYNC_RESULT_ACTION
        ' Actions can be changed only for simulation results and only with at least one row
        ' selected.
        If CurrentSimulateOnly AndAlso GetSelectedItem(FilesView) >= 0 Then
            Try
                ClickedItem = sender
            Catch exVB As Exception
                Exit Sub
            End Try
            ' The form is refreshed before the wait cursor is shown, so the closed menu is
            ' repainted first.
            Me.Refresh()
            Me.Cursor = Cursors.WaitCursor
            FilesView.BeginUpdate()

            ' Each selected row is mapped back to its result through its link's position in
            ' FoundResultsArray.
            For Each FoundItemIndex As Integer In FilesView.SelectedIndices
                EachFoundResult = FoundResultsArray(FoundVisibleResultLinksArray(FoundItemIndex).PositionOfSyncResultInTotalArray)
                ' "ActionLastScan" restores each row's own OriginalSyncAction, so different rows
                ' can end up with different actions. Every other item gives all rows the same
                ' action from ConvertEventToAction.
                If ClickedItem.Name = "ActionLastScan" Then
                    NewSyncAction = EachFoundResult.OriginalSyncAction
                Else
                    NewSyncAction = ConvertEventToAction(ClickedItem)
                End If
                StartActionChange(EachFoundResult, NewSyncAction)
            Next

            ' As in ChangeActionFromFolderInTree, the rows are rebuilt only when AllFiltersAreOn
            ' returns False. The current node is passed in tree mode and Nothing in flat mode, and
            ' selected rows are kept.
            If AllFiltersAreOn() = False Then
                If ShowResultsInTreeView() Then
                    FillFoundVisibleResultLinksArray(GetSelectedNode, True, True)
                Else
                    FillFoundVisibleResultLinksArray(Nothing, True, True)
                End If
            End If

            FilesView.EndUpdate()
            FillInformationOnForm(FinalProgressInfo)
            FilesView.Refresh()
            TreeView1.Refresh()
            Me.Cursor = Cursors.Default
        End If
    End Sub

End Class

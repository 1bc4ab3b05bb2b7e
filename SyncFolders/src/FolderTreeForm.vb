Imports SyncFolders.SyncLibrary

Public Class FolderTreeForm
    Private WithEvents TreeViewSubClasser As SubClassing

    Friend RuleIncludeNTFSJunctions As Boolean
    Friend RuleSourceFolder As String
    Friend RuleTargetFolder As String
    Friend RuleSyncType As SYNC_TYPE

    Private AllUnCheckedFolders As New StringList(False)
    ''' <summary>
    ''' The caller assigns this list before showing the form. It is read on Load and, on OK, cleared
    ''' and refilled in place.
    ''' </summary>
    Friend SubfoldersToExclude As List(Of String)

    ''' <summary>
    ''' The values double as indices into the state image list built in
    ''' CreateImageListForCheckboxes, so the order of the three images must match.
    ''' </summary>
    Private Enum NODE_STATES
        UnCheckedState = 0
        CheckedState = 1
        MixedState = 2
    End Enum

    ''' <summary>
    ''' Held boxed in TreeNode.Tag. Because it is a structure, every change must be read out,
    ''' modified and assigned back to Tag.
    ''' </summary>
    Private Structure TAG_INFO
        'UnCheckedNodes = Number of subnodes which are unchecked
        'CheckedNodes = Number of subnodes which are checked
        'MixedNodes = Number of subnodes which deviate from ParentNode state
        Dim UnCheckedNodes As Integer
        Dim CheckedNodes As Integer
        Dim MixedNodes As Integer
    End Structure

    ''' <summary>
    ''' The placeholder child gives an unread folder an expand button. It contains characters that
    ''' Windows does not allow in folder names, so it cannot clash with a real folder.
    ''' </summary>
    Private Const DummyFolderName As String = "Dummy FolderName SyncFolders !@#$%^&*():"

    Private Sub FolderTreeForm_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If DialogResult = System.Windows.Forms.DialogResult.OK Then
            For Each CurrentTreeNode As TreeNode In FolderTree.Nodes
                If Not CurrentTreeNode.Checked Then
                    ' The message is shown once for each unchecked root, and closing with OK is
                    ' refused.
                    MessageBoxEx.MsgBoxEx(GetResourceString("Message0170", Nothing, Nothing, Nothing), MsgBoxStyle.Information, Nothing)
                    e.Cancel = True
                End If
            Next

        End If
    End Sub

    Private Sub ComCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComCancel.Click
        DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub ComOKClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComOKClose.Click
        FillSubfoldersToExcludeFromListOfUncheckedFolders()

        DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub FillSubfoldersToExcludeFromListOfUncheckedFolders()
        'Rebuild AllUnCheckedFolders; we don't rely on information which was stored before, maybe user made some changes to the tree
        RebuildArrayWithUnCheckedFoldersFromTree()

        'Subfolders which must be excluded:
        '- include all subfolders specified in AllUnCheckedFolders
        SubfoldersToExclude.Clear()
        Dim SubfolderPath As String
        For i = 0 To AllUnCheckedFolders.Count - 1
            SubfolderPath = Trim(AllUnCheckedFolders.Item(i))
            ' Source is tested before target, both without regard to case and up to a separator, so
            ' a sibling whose name extends the root's is not taken for it. Mid is 1-based, so the
            ' root prefix is dropped and the leading separator is kept. For example, root
            ' "C:\Data" and path "C:\Data\Music\Old" give "\Music\Old".
            If FolderWithSlash(SubfolderPath).ToLower.StartsWith(FolderWithSlash(RuleSourceFolder).ToLower) Then
                SubfolderPath = Mid(SubfolderPath, 1 + RuleSourceFolder.Length)
            ElseIf FolderWithSlash(SubfolderPath).ToLower.StartsWith(FolderWithSlash(RuleTargetFolder).ToLower) Then
                SubfolderPath = Mid(SubfolderPath, 1 + RuleTargetFolder.Length)
            Else 'Should never happen
                ' An unchecked root also ends up here as an empty path. It is dropped by the next
                ' test, and FormClosing refuses OK when a root is unchecked.
                SubfolderPath = ""
            End If
            'Only Add folder, if it fulfills /xd-specification
            If SubfolderPath > "" And Not SubfoldersToExclude.Contains(SubfolderPath) Then
                SubfoldersToExclude.Add(SubfolderPath)
            End If
        Next
    End Sub

    Private Sub FolderTreeForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = GetResourceString("LabelFolderSelection", Nothing, Nothing, Nothing)
        LabelFoldersToSync.Text = GetResourceString("LabelFoldersToSync", Nothing, Nothing, Nothing)
        ComOKClose.Text = GetResourceString("LabelOK", Nothing, Nothing, Nothing)
        ComCancel.Text = GetResourceString("LabelCancel", Nothing, Nothing, Nothing)

        'Subclass Treeview to stop flickering of Treeview
        TreeViewSubClasser = New SubClassing(FolderTree.Handle)
        TreeViewSubClasser.SubClass = True

        'Setup up array with checkboxes for TreeView
        CreateImageListForCheckboxes()
        ' Native checkboxes are off. The state images draw the boxes so a third, mixed state can
        ' be shown, while Checked keeps the two-state value.
        FolderTree.CheckBoxes = False

        'Read the list of unchecked folders
        FillListOfUncheckedFolders()

        'Initially show level 1 subfolder tree for source folder and target folder
        FolderTree.Nodes.Clear()
        Dim iDirectoryInfo As IO.DirectoryInfo
        Dim NodeText As String
        Try
            iDirectoryInfo = New IO.DirectoryInfo(FolderWithSlash(ExpandFileOrPath(RuleSourceFolder)))
            ' Paths with environment variables keep the rule's own text. That way the prefix test
            ' on OK matches it, and ExpandFileOrPath resolves it again whenever the folder is
            ' read.
            If Not RuleSourceFolder.Contains("%") Then
                NodeText = FolderWithoutSlash(iDirectoryInfo.FullName)
            Else
                NodeText = RuleSourceFolder
            End If
        Catch ex As Exception
            NodeText = RuleSourceFolder
        End Try
        FolderTree.Nodes.Add(NodeText, NodeText)
        FolderTree.Nodes.Item(FolderTree.Nodes.Count - 1).Checked = Not FolderExistsInAllUnCheckedFoldersArray(NodeText)
        ' Expanding the root right away raises BeforeExpand. That reads level 1 while
        ' AllUnCheckedFolders still holds the stored exclusions.
        FolderTree.Nodes.Item(FolderTree.Nodes.Count - 1).Nodes.Add(NodeText & "\" & DummyFolderName, DummyFolderName)
        FolderTree.Nodes.Item(FolderTree.Nodes.Count - 1).Expand()
        ' Only Backup and Synchronize show a second root for the target folder.
        If RuleSyncType = SYNC_TYPE.Backup Or RuleSyncType = SYNC_TYPE.Synchronize Then
            Try
                iDirectoryInfo = New IO.DirectoryInfo(FolderWithSlash(ExpandFileOrPath(RuleTargetFolder)))
                If Not RuleTargetFolder.Contains("%") Then
                    NodeText = FolderWithoutSlash(iDirectoryInfo.FullName)
                Else
                    NodeText = RuleTargetFolder
                End If
            Catch ex As Exception
                NodeText = RuleTargetFolder
            End Try
            FolderTree.Nodes.Add(NodeText, NodeText)
            FolderTree.Nodes.Item(FolderTree.Nodes.Count - 1).Checked = Not FolderExistsInAllUnCheckedFoldersArray(NodeText)
            FolderTree.Nodes.Item(FolderTree.Nodes.Count - 1).Nodes.Add(NodeText & "\" & DummyFolderName, DummyFolderName)
            FolderTree.Nodes.Item(FolderTree.Nodes.Count - 1).Expand()
        End If
        ' A selected node is needed so that Space has something to toggle.
        FolderTree.SelectedNode = FolderTree.Nodes.Item(0)

        Me.Icon = My.Forms.MainForm.Icon
    End Sub

    Private Sub FillListOfUncheckedFolders()
        AllUnCheckedFolders.Clear()
        Dim NewSubfolder As String
        For i = 0 To SubfoldersToExclude.Count - 1
            NewSubfolder = Trim(SubfoldersToExclude.Item(i))
            ' A pattern with * or ? matches no single node, so it is not turned into a tree path.
            If NewSubfolder.Trim > "" AndAlso Not NewSubfolder.Contains("*") And Not NewSubfolder.Contains("?") Then
                If NewSubfolder.StartsWith("\") Then NewSubfolder = Mid(NewSubfolder, 2)
                ' Each relative entry is applied to both roots. For example, "Music" with source
                ' "C:\Data" and target "D:\Backup" gives "C:\Data\Music" and "D:\Backup\Music".
                AllUnCheckedFolders.Add(FolderWithSlash(RuleSourceFolder) & FolderWithoutSlash(NewSubfolder))
                AllUnCheckedFolders.Add(FolderWithSlash(RuleTargetFolder) & FolderWithoutSlash(NewSubfolder))
            End If
        Next
        ' Sorting keeps entries that share a parent next to each other. The expansion loop relies
        ' on this when it skips repeats of the previous parent.
        AllUnCheckedFolders.Sort()
    End Sub

    Private Sub FolderTreeForm_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        ' Static in an instance method is kept per form instance, so this block runs only on the
        ' first activation.
        Static bFirstCall As Boolean = True

        If bFirstCall Then
            For Each RootNode As TreeNode In FolderTree.Nodes
                ExpandAllFoldersHavingUncheckedSubFolders(RootNode)
            Next
            If FolderTree.Nodes.Count > 0 Then FolderTree.Nodes.Item(0).EnsureVisible()
            FillSkipFolderLabel()
            ' Clearing the list after the first activation means folders loaded by later expansion
            ' take only their parent's check state. On OK the list is rebuilt from the tree, so
            ' the tree holds the only current state from here on.
            AllUnCheckedFolders.Clear()
        End If

        bFirstCall = False
    End Sub

    Private Sub ExpandAllFoldersHavingUncheckedSubFolders(ByVal Node As TreeNode)
        'E.g., consider the following situation:
        '
        'AllUnCheckedFolders(0) = c:\test\a\kneipe\deleted\O-N-02
        'AllUnCheckedFolders(1) = c:\test\a\rnd
        'AllUnCheckedFolders(2) = d:\test\a\kneipe\deleted\O-N-01
        'AllUnCheckedFolders(3) = d:\test\a\kneipe\deleted\O-N-02
        '
        'In this procedure (call with Node=c:\test)
        'Node=D:\test\a -> subtree shall never be expanded
        'Node=C:\test\a -> subtree shall be expanded
        '                  start one subtree with "a\kneipe\deleted" and one subtree with "a\rnd"

        Dim NodeToExpand As String
        Dim OldNodeToExpand As String = ""
        For I = 0 To AllUnCheckedFolders.Count - 1
            NodeToExpand = FolderWithoutSlash(AllUnCheckedFolders(I).ToLower)
            If NodeToExpand > Node.FullPath _
            AndAlso NodeToExpand.StartsWith(FolderWithSlash(Node.FullPath).ToLower) Then
                ' The parent of the unchecked folder is expanded, so the unchecked folder itself
                ' becomes visible. With Node "c:\test" and entry "c:\test\a\rnd", the parent is
                ' "c:\test\a". Taking it from position Len+2 (1-based, plus the separator) leaves
                ' "a".
                NodeToExpand = GetPathFromFileOrFolderName(NodeToExpand)

                'Make sure we do not expand a node again which was handled in previous step of foreach loop
                If OldNodeToExpand <> NodeToExpand Then
                    MultiLevelExpand(Node, Mid(NodeToExpand, Len(Node.FullPath) + 2))
                    OldNodeToExpand = NodeToExpand
                End If
            End If
        Next
    End Sub

    Private Sub MultiLevelExpand(ByVal StartNode As TreeNode, ByVal SubFolderPath As String)
        Dim Pos As Integer
        Dim FirstSubFolderName As String
        Dim RestOfSubFolderPath As String

        'Expand nodes according to SubFolderPath specification
        Pos = SyncLibrary.FirstSlashPosition(SubFolderPath)
        If Pos > 0 Then
            FirstSubFolderName = Mid(SubFolderPath, 1, Pos - 1)
            RestOfSubFolderPath = Mid(SubFolderPath, Pos + 1)
        Else
            FirstSubFolderName = SubFolderPath
            RestOfSubFolderPath = ""
        End If
        ' If the folder no longer exists, expansion just stops at this level.
        If StartNode.Nodes.ContainsKey(FirstSubFolderName) Then
            Dim SubNode As TreeNode = StartNode.Nodes(FirstSubFolderName)
            ' Expanding raises BeforeExpand, which replaces the dummy with real children. Because
            ' of that, the next level's key exists before the recursive call.
            SubNode.Expand()
            If RestOfSubFolderPath > "" Then
                MultiLevelExpand(SubNode, RestOfSubFolderPath)
            End If
        End If
    End Sub

    Private Sub FolderTree_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles FolderTree.BeforeExpand
        ' Subfolders are read only on the first expansion. After that, the dummy is gone and the
        ' real children stay.
        If e.Node.FirstNode.Text = DummyFolderName Then
            AddAllSubFoldersToNode(e.Node)
        End If
    End Sub

    Private Sub AddAllSubFoldersToNode(ByVal ParentNode As TreeNode)
        'Add all subfolders of ParentNode
        'This procedure is called in the BeforeExpand- and the AfterCheck-Event of the TreeView

        Dim FolderList As List(Of String) = New List(Of String)
        Dim FullFolderPath As String
        Dim I As Integer
        Dim NewNode As TreeNode
        Dim NewNodeList As List(Of TreeNode) = New List(Of TreeNode)
        Dim TmpNodeTag As TAG_INFO

        'Redraw of TreeView can be really slow in Windows 7 (progress bar needed)
        FolderTree.BeginUpdate()

        'Reading all subfolders, which shall be shown
        ReadFolderData.ReadAllFolders(RuleIncludeNTFSJunctions, _
                                      ExpandFileOrPath(ParentNode.FullPath), _
                                      EditRuleForm.FilterIncludeSystem.Checked, _
                                      EditRuleForm.FilterIncludeHidden.Checked, _
                                      EditRuleForm.FilterIncludeReadOnly.Checked, _
                                      FolderList)

        'Remove dummy node with text "FolderWithSlash(DummyFolderName)"
        ParentNode.Nodes.Clear()

        'Add all subfolders in FolderList to treenode
        For I = 0 To FolderList.Count - 1
            FullFolderPath = FolderWithSlash(ParentNode.FullPath) & FolderList.Item(I)

            NewNode = New TreeNode(FolderList.Item(I))

            If Not FolderExistsInAllUnCheckedFoldersArray(FullFolderPath) Then
                NewNode.Checked = ParentNode.Checked
            Else
                NewNode.Checked = False
            End If
            NewNode.StateImageIndex = IIf(NewNode.Checked, NODE_STATES.CheckedState, NODE_STATES.UnCheckedState)

            'Add TAG_INFO to each node
            TmpNodeTag.UnCheckedNodes = 0
            TmpNodeTag.CheckedNodes = 0
            TmpNodeTag.MixedNodes = 0

            'Add dummy node to make that the Before_Expand event can automatically expand 1 level deeper
            If FolderHasSubFolders(ExpandFileOrPath(FullFolderPath)) Then
                NewNode.Nodes.Add(FullFolderPath & "\" & DummyFolderName, DummyFolderName)
                ' The dummy takes the node's state so the node's counts have something to describe
                ' before the real children are read.
                NewNode.Nodes.Item(0).Checked = NewNode.Checked
                If NewNode.Nodes.Item(0).Checked Then
                    TmpNodeTag.CheckedNodes += 1
                    NewNode.Nodes.Item(0).StateImageIndex = NODE_STATES.CheckedState
                Else
                    TmpNodeTag.UnCheckedNodes += 1
                    NewNode.Nodes.Item(0).StateImageIndex = NODE_STATES.UnCheckedState
                End If
            End If

            ' Names are stored in lower case because they serve as keys for the lower-cased paths
            ' that MultiLevelExpand looks up.
            NewNode.Name = NewNode.Text.ToLower

            NewNode.Tag = TmpNodeTag
            NewNodeList.Add(NewNode)
        Next

        If NewNodeList.Count > 0 Then
            TmpNodeTag.UnCheckedNodes = 0
            TmpNodeTag.CheckedNodes = 0
            TmpNodeTag.MixedNodes = 0

            Dim NodeArray(0 To NewNodeList.Count - 1) As TreeNode
            For I = 0 To NewNodeList.Count - 1
                NodeArray(I) = NewNodeList.Item(I)
                If NodeArray(I).Checked Then
                    TmpNodeTag.CheckedNodes += 1
                Else
                    TmpNodeTag.UnCheckedNodes += 1
                End If
            Next

            'UncheckedNodes = Checked Node to be added, because Final nodestyle is still unknown at this time
            ParentNode.Tag = TmpNodeTag

            ParentNode.Nodes.AddRange(NodeArray)

            ' A parent that is already mixed keeps that state, so no recount
            ' upward is needed.
            If TmpNodeTag.UnCheckedNodes > 0 And Not ParentNode.StateImageIndex = NODE_STATES.MixedState Then
                UpdateParentState(ParentNode)
            End If
        End If

        FolderTree.EndUpdate()

    End Sub

    Private Sub CheckOrUncheckAllChildNodes(ByVal ParentNode As TreeNode)
        Dim ChildNode As TreeNode
        Dim OldNodeState As NODE_STATES

        Dim NodeInfo As TAG_INFO = CType(ParentNode.Tag, TAG_INFO)

        For Each ChildNode In ParentNode.Nodes
            OldNodeState = CType(ChildNode.StateImageIndex, NODE_STATES)

            ChildNode.Checked = ParentNode.Checked
            If ChildNode.Checked Then
                ChildNode.StateImageIndex = NODE_STATES.CheckedState
            Else
                ChildNode.StateImageIndex = NODE_STATES.UnCheckedState
            End If

            ' The parent's counts are updated before descending, so each level's counts match its
            ' children at every step.
            UpdateTagInfoForNode(ParentNode, OldNodeState, CType(ChildNode.StateImageIndex, NODE_STATES))

            CheckOrUncheckAllChildNodes(ChildNode)
        Next

    End Sub

    Private Sub SetCheckboxOfAllParentsOfChildToYes(ByVal ChildNode As TreeNode)
        ' Checking a node checks every ancestor too. Otherwise the traversal would stop at an
        ' unchecked ancestor, and the checked folder would still be excluded.
        If Not IsNothing(ChildNode.Parent) AndAlso Not ChildNode.Parent.Checked Then
            ChildNode.Parent.Checked = True
            SetCheckboxOfAllParentsOfChildToYes(ChildNode.Parent)
        End If
    End Sub

    Private Sub RebuildArrayWithUnCheckedFoldersFromTree()
        Dim Dummy As Integer
        AllUnCheckedFolders.Clear()

        For Each iRootNode As TreeNode In FolderTree.Nodes
            AddAllUncheckedNodesToUnCheckedFoldersArray(iRootNode, False, Dummy)
        Next
    End Sub

    Private Sub AddAllUncheckedNodesToUnCheckedFoldersArray(ByVal Node As TreeNode, ByVal CountOnly As Boolean, ByRef NumberOfSkippedFolders As Integer)
        Dim iNode As TreeNode

        ' An unchecked node is recorded as one entry and its descendants are not visited, so
        ' excluding a folder excludes its whole subtree. A folder with five subfolders that is
        ' unchecked counts as one skipped folder.
        If Node.Checked Then
            'If more than 1 dummy node exist, system will call AddAllSubFoldersToNode with latest dummy node parameters
            'Therefore, maybe not each unchecked leaf of ALL nodes will be processed. To solve this, start recursive calls here from all rootnodes
            For Each iNode In Node.Nodes
                AddAllUncheckedNodesToUnCheckedFoldersArray(iNode, CountOnly, NumberOfSkippedFolders)
            Next
        Else
            ' Dummy nodes stand for unread folders and are neither recorded nor counted.
            If Not Node.FullPath.Contains(DummyFolderName) Then
                If Not CountOnly Then AllUnCheckedFolders.Add(Node.FullPath)
                NumberOfSkippedFolders += 1
            End If
        End If
    End Sub

    Private Function FolderExistsInAllUnCheckedFoldersArray(ByVal iFolder As String) As Boolean
        Dim Pos As Integer
        Return StringArrayListContains(AllUnCheckedFolders, False, FolderWithoutSlash(iFolder), Pos)
    End Function

    Private Function GetNumberOfSkippedFolders() As Integer
        'Returns only Number of Skipped Folders, not the "Dummy FolderName SyncFolders !@#$.." nodes
        Dim NumberOfSkippedFolders As Integer = 0
        For Each RootNode As TreeNode In FolderTree.Nodes
            AddAllUncheckedNodesToUnCheckedFoldersArray(RootNode, True, NumberOfSkippedFolders)
        Next
        Return NumberOfSkippedFolders
    End Function

    Private Sub FillSkipFolderLabel()
        Dim NumberOfSkippedFolders As Integer = GetNumberOfSkippedFolders()

        If NumberOfSkippedFolders = 1 Then
            LabelNrOfSkippedFolders.Text = GetResourceString("LabelOneFolderWillBeSkipped", Nothing, Nothing, Nothing)
        ElseIf NumberOfSkippedFolders = 0 Then
            LabelNrOfSkippedFolders.Text = GetResourceString("LabelNoFoldersWillBeSkipped", Nothing, Nothing, Nothing)
        Else
            LabelNrOfSkippedFolders.Text = GetResourceString("LabelFoldersWillBeSkipped", Format(NumberOfSkippedFolders), Nothing, Nothing)
        End If
        ' The label is hidden when nothing is skipped.
        LabelNrOfSkippedFolders.Visible = (NumberOfSkippedFolders > 0)
    End Sub

    Private Sub TreeViewSubClasser_CallBackProc(ByRef m As System.Windows.Forms.Message, ByRef Cancel As Boolean) Handles TreeViewSubClasser.CallBackProc
        If m.Msg = &H203 Then 'WM_LBUTTONDBLCLK
            'prevent double clicks from messing with the default Tree control expansion of nodes
            Cancel = True
        ElseIf m.Msg = &H14 Then 'WM_ERASEBKGND
            Cancel = True 'stops background being repainted
        End If
    End Sub

    Private Sub CreateImageListForCheckboxes()
        FolderTree.StateImageList = New ImageList

        For i = 0 To 2
            Dim bm As New Bitmap(16, 16)
            Dim g As Graphics = Graphics.FromImage(bm)
            Select Case i
                Case NODE_STATES.UnCheckedState
                    CheckBoxRenderer.DrawCheckBox(g, New Point(0, 1), Windows.Forms.VisualStyles.CheckBoxState.UncheckedNormal)
                Case NODE_STATES.CheckedState
                    CheckBoxRenderer.DrawCheckBox(g, New Point(0, 1), Windows.Forms.VisualStyles.CheckBoxState.CheckedNormal)
                Case NODE_STATES.MixedState
                    CheckBoxRenderer.DrawCheckBox(g, New Point(0, 1), Windows.Forms.VisualStyles.CheckBoxState.MixedNormal)
            End Select
            g.Dispose()
            FolderTree.StateImageList.Images.Add(bm)
        Next
    End Sub

    Private Sub FolderTree_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles FolderTree.KeyDown
        If e.KeyCode = Keys.Space Then
            FolderTree.SelectedNode.Checked = Not FolderTree.SelectedNode.Checked
            HandleCheckStateNodeChange(FolderTree.SelectedNode)
        End If
    End Sub

    Private Sub FolderTree_NodeMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles FolderTree.NodeMouseClick
        'from http://forums.microsoft.com/MSDN/ShowPost.aspx?PostID=287943&SiteID=1
        '
        'Customized archiving from http://msdn.microsoft.com/en-us/library/ms996467.aspx
        '
        'The HitTest is used to get the hit location info
        Dim HitTestInfo As TreeViewHitTestInfo = FolderTree.HitTest(e.X, e.Y)

        'Only when clicking on the statImageIndex will be evaluated further
        'if the user clicks on text or other part of the node we do nothing
        If Not HitTestInfo Is Nothing AndAlso HitTestInfo.Location = TreeViewHitTestLocations.StateImage Then
            e.Node.Checked = Not e.Node.Checked
            HandleCheckStateNodeChange(e.Node)
        End If

    End Sub

    Private Sub HandleCheckStateNodeChange(ByVal Node As TreeNode)
        ' The old state is taken before the children change, so the parent's counts can swap
        ' exactly this node's old state for its new one.
        Dim OldNodeState As NODE_STATES = CType(Node.StateImageIndex, NODE_STATES)

        'Check or uncheck all children, set node to new state
        CheckOrUncheckAllChildNodes(Node)

        If Node.Checked Then
            SetCheckboxOfAllParentsOfChildToYes(Node)
        End If

        'Set state of current node
        Node.StateImageIndex = IIf(Node.Checked, NODE_STATES.CheckedState, NODE_STATES.UnCheckedState)

        'Update parent nodes Mixed/Check/UnCheck count and state
        UpdateTagInfoForNode(Node.Parent, OldNodeState, CType(Node.StateImageIndex, NODE_STATES))
        UpdateParentState(Node.Parent)

        FillSkipFolderLabel()
    End Sub

    ''' <summary>
    ''' Recomputes a node's image from its child counts. It climbs further only while the image
    ''' actually changes.
    ''' </summary>
    Private Sub UpdateParentState(ByVal Node As TreeNode)
        'Used only in this Form
        If Node Is Nothing Then Exit Sub

        Dim OldStatus As NODE_STATES = CType(Node.StateImageIndex, NODE_STATES)
        Dim ChildUnCheckedNodes As Integer
        Dim ChildCheckedNodes As Integer
        Dim TagInfo As TAG_INFO = CType(Node.Tag, TAG_INFO)

        ChildUnCheckedNodes = TagInfo.UnCheckedNodes
        ChildCheckedNodes = TagInfo.CheckedNodes

        'Set StateImageIndex according to ChildCheckedNodes and ChildUnCheckedNodes
        If TagInfo.MixedNodes > 0 Then
            'At least one of the child nodes is mixed (=all childs and parent are unchecked)
            Node.StateImageIndex = NODE_STATES.MixedState
        ElseIf ChildCheckedNodes > 0 AndAlso ChildUnCheckedNodes = 0 Then
            'All children are checked
            If Node.Checked Then
                'Parent is checked
                Node.StateImageIndex = NODE_STATES.CheckedState
            Else
                'Parent is unchecked
                Node.StateImageIndex = NODE_STATES.MixedState
            End If
        ElseIf ChildCheckedNodes > 0 Then
            'children are partly checked and unchecked (=Mixed)
            Node.StateImageIndex = NODE_STATES.MixedState
        Else
            'All children are unchecked
            If Node.Checked Then
                If Node.Nodes.Count > 0 Then
                    'Parent is checked (partly or fully)
                    Node.StateImageIndex = NODE_STATES.MixedState
                Else
                    'Node has no children
                    Node.StateImageIndex = NODE_STATES.CheckedState
                End If
            Else
                'Parent is unchecked
                Node.StateImageIndex = NODE_STATES.UnCheckedState
            End If
        End If

        'Update node state in tag info, if staus has changed
        If OldStatus <> CType(Node.StateImageIndex, NODE_STATES) Then
            'Update tag info of parent
            If Not Node.Parent Is Nothing Then
                UpdateTagInfoForNode(Node.Parent, OldStatus, CType(Node.StateImageIndex, NODE_STATES))
                UpdateParentState(Node.Parent)
            End If
        End If
    End Sub

    Private Sub UpdateTagInfoForNode(ByVal Node As TreeNode, ByVal OldState As NODE_STATES, ByVal NewState As NODE_STATES)
        If IsNothing(Node) Then Exit Sub
        Dim NodeTag As TAG_INFO = CType(Node.Tag, TAG_INFO)

        'Update previous nodestate count
        Select Case OldState
            Case NODE_STATES.UnCheckedState
                NodeTag.UnCheckedNodes -= 1
            Case NODE_STATES.CheckedState
                NodeTag.CheckedNodes -= 1
            Case NODE_STATES.MixedState
                NodeTag.MixedNodes -= 1
        End Select

        'Save information of new nodestate in NodeTag
        Select Case NewState
            Case NODE_STATES.UnCheckedState
                NodeTag.UnCheckedNodes += 1
            Case NODE_STATES.CheckedState
                NodeTag.CheckedNodes += 1
            Case NODE_STATES.MixedState
                NodeTag.MixedNodes += 1
        End Select

        Node.Tag = NodeTag
    End Sub

    Private Function FolderHasSubFolders(ByVal iFolder As String) As Boolean
        Dim TmpFoldersList As New List(Of String)
        ReadFolderData.ReadAllFolders(RuleIncludeNTFSJunctions, iFolder, _
            EditRuleForm.FilterIncludeSystem.Checked, _
            EditRuleForm.FilterIncludeHidden.Checked, _
            EditRuleForm.FilterIncludeReadOnly.Checked, _
            TmpFoldersList)
        Return TmpFoldersList.Count > 0
    End Function

End Class

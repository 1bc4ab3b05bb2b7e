' Supports the sync results view: view-option toggles that hide or restore columns, result filters
' with their on and off images, background lookup of shell icon indices, and binary searches over
' sorted lists. Icon requests wait in ItemsToRetrieveImageIndex. GetIconInformation takes the most
' recently queued request and starts a BackgroundWorker only when none is running. The worker's
' completion handler stores the index in FoundResultsArray or on a tree node, then calls
' GetIconInformation again, so the queue is worked through one item after another. The filter
' handlers share the UpdateFilesViewDueToFilterChangeAllowed flag so that a burst of
' CheckedChanged events rebuilds the visible list only once.
Imports System.ComponentModel
Imports System.Runtime.CompilerServices

Imports SyncFolders.My.Resources

Partial Public Class FilesForm
  Inherits Form

  ''' <summary>
  ''' Request and result record for one icon lookup, passed to the worker as its argument and
  ''' returned boxed in e.Result. Because it is a structure, the worker fills in the index fields on
  ''' its own copy.
  ''' </summary>
  Private Structure ICON_INFORMATION
    Dim CurrentKey As String              'Key of listview or treeview item.
    Dim IconForListView As Boolean        'If true icon is for listview otherwise the icon is for in treeview (selected) node.
    Dim IsFolder As Boolean               'If true item is a folder.
    Dim FileOrFolderName As String        'Name of (short) folder or file (including extension) for which the icon must be retrieved.
    Dim ImageIndex As Integer             'Holds image index afterwards
    Dim SelectedImageIndex As Integer     'Holds image index for selected treenode afterwards
    Dim IsSymBolicLinkOrJunction As Boolean 'True if file or folder is a symbolic link or junction.
  End Structure

  ''' <summary>
  ''' Row entry of the virtual list view that points into the result data by position. Sorting
  ''' orders entries by SortText, with the direction taken from the shared FilesViewSortingOrder.
  ''' </summary>
  Private Class ListViewLinkToSyncResult : Implements IComparable
    Private mPrimaryKey As String
    Private mSortText As String
    Private mPositionOfSyncResultInTotalArray As Integer

    ''' <summary>
    ''' Shallow copy. All three fields are strings or integers, so the copy can be changed without
    ''' affecting the original.
    ''' </summary>
    Public Function Clone() As ListViewLinkToSyncResult
      Return DirectCast(MemberwiseClone(), ListViewLinkToSyncResult)
    End Function

    ''' <summary>
    ''' Uses String.CompareTo on SortText, which is culture-sensitive, and negates the result for
    ''' descending order. Any exception, for example from a Nothing SortText or an argument of
    ''' another type, returns 0, so such items count as equal and the sort carries on.
    ''' </summary>
    Public Function CompareTo(obj As Object) As Integer Implements IComparable.CompareTo
      Try
        Dim Other As ListViewLinkToSyncResult = DirectCast(obj, ListViewLinkToSyncResult)
        Dim Compare As Integer = mSortText.CompareTo(Other.SortText)
        If FilesViewSortingOrder = Windows.Forms.SortOrder.Descending Then
          Return Compare * -1
        Else
          Return Compare
        End If
      Catch ex As Exception
        Return 0
      End Try
    End Function


    Public Property PrimaryKey As String
      Get
        Return mPrimaryKey
      End Get
      Set(value As String)
        mPrimaryKey = value
      End Set
    End Property

    Public Property SortText As String
      Get
        Return mSortText
      End Get
      Set(value As String)
        mSortText = value
      End Set
    End Property

    Public Property PositionOfSyncResultInTotalArray As Integer
      Get
        Return mPositionOfSyncResultInTotalArray
      End Get
      Set(value As Integer)
        mPositionOfSyncResultInTotalArray = value
      End Set
    End Property
  End Class

  Private Structure TREE_NODELIST_INFORMATION
    Dim Key As String                    'Primary key of node
    Dim NodeText As String               'Text of the node that will be shown, mostly the name of a short folder.
    Dim FullPathOfParent As String       'Node of parent key
    Dim FolderToRetrieveIcon As String   'The full path of the folder to retrieve the icon for. Used in background thread.
    Dim ImageIndex As Integer
    Dim SelectedImageIndex As Integer    'The index the image in the imagelist of a selected item.
    Dim LowestLevel As Boolean           'If true the node is at the lowest level. Used when at the lowest level no + or - will be shown.
    Dim FullPathSourceFolder As String   'The full path of the source folder in case of the leaves.
    Dim FullPathTargetFolder As String   'The full path of the target folder in case of the leaves.
    Dim IsSymBolicLinkOrJunction As Boolean 'True if file or folder is a symbolic link or junction.
  End Structure


#Region "Move to main"
  Private Delegate Sub OnProgressChangedDelegate(Progress As SyncProcessing.PROGRESS_INFORMATION)
  Private Delegate Sub ReportCompletedDelegate(e As RunWorkerCompletedEventArgs)
#End Region

#Region "Treeview initialization context menu handling"

  ''' <summary>
  ''' One-shot timer: it disables itself first, then moves keyboard focus to the selected row. If no
  ''' row is selected (negative index), focus is removed from whichever row held it.
  ''' </summary>
  Private Sub SelectedIndexChangedTimer_Tick(sender As Object, e As EventArgs) Handles SelectedIndexChangedTimer.Tick
    SelectedIndexChangedTimer.Enabled = False
    Dim NewSelectedIndex As Integer = GetSelectedItem(FilesView)
    If NewSelectedIndex < 0 Then
      If Not IsNothing(FilesView.FocusedItem) Then
        FilesView.FocusedItem.Focused = False
      End If
    Else
      FilesView.Items(NewSelectedIndex).Focused = True
    End If
  End Sub

  Private Sub FilesView_KeyDown(sender As Object, e As KeyEventArgs) Handles FilesView.KeyDown
    ' While a navigation key is held and the list scrolls quickly, reading image indices for rows
    ' is suspended. KeyUp lifts the suspension.
    If e.KeyCode = Keys.PageUp Or e.KeyCode = Keys.PageDown Or e.KeyCode = Keys.End Or e.KeyCode = Keys.Home _
    Or e.KeyCode = Keys.Up Or e.KeyCode = Keys.Down Then
      SkipReadingImageIndexListView = True
    End If
  End Sub

  Private Sub FilesView_KeyUp(sender As Object, e As KeyEventArgs) Handles FilesView.KeyUp
    If e.KeyCode = Keys.PageUp Or e.KeyCode = Keys.PageDown Or e.KeyCode = Keys.End Or e.KeyCode = Keys.Home _
    Or e.KeyCode = Keys.Up Or e.KeyCode = Keys.Down Then
      ' Clearing the flag is not enough on its own: Refresh redraws the rows now on screen so
      ' their icons are read for the final scroll position.
      SkipReadingImageIndexListView = False
      FilesView.Refresh()
    End If
  End Sub

  ''' <summary>
  ''' Makes the tree item and both separators visible again before opening the menu directly below
  ''' the button (x offset 0, y offset equal to the button height).
  ''' </summary>
  Private Sub ViewOptions_Click(sender As Object, e As EventArgs) Handles ViewOptions.Click
    MenuViewOptionsShowTree.Visible = True
    ToolStripSeparator1ContextMenu.Visible = True
    ToolStripSeparator2ContextMenu.Visible = True
    MenuViewOptions.Show(ViewOptions, 0, ViewOptions.Height)
  End Sub

  Private Sub MenuViewOptionsShowTree_Click(sender As Object, e As EventArgs) Handles MenuViewOptionsShowTree.Click
    ' Image reading is suspended during the toggle so that the layout change does not queue icon
    ' reads for rows that are about to move. The check mark is then read back from the option
    ' rather than flipped locally.
    SkipReadingImageIndexListView = True
    ToggleTreeViewVisibility()
    MenuViewOptionsShowTree.Checked = ShowResultsInTreeView()
    SkipReadingImageIndexListView = False
    FilesView.Refresh()
  End Sub

  Private Sub MenuViewOptionsShowFileSize_Click(sender As Object, e As EventArgs) Handles MenuViewOptionsShowFileSize.Click
    ' Size columns 3 and 7 are toggled as a pair. A Tag above 0 holds the width to restore;
    ' otherwise a default of 100 is used, and CInt turns a Nothing Tag into 0. Hiding sets the
    ' width to 0 instead of removing the column, so column indexes stay fixed.
    MenuViewOptionsShowFileSize.Checked = Not MenuViewOptionsShowFileSize.Checked
    If MenuViewOptionsShowFileSize.Checked Then
      If CInt(FilesView.Columns(3).Tag) > 0 Then
        FilesView.Columns(3).Width = CInt(FilesView.Columns(3).Tag)
      Else
        FilesView.Columns(3).Width = 100
      End If
      If CInt(FilesView.Columns(7).Tag) > 0 Then
        FilesView.Columns(7).Width = CInt(FilesView.Columns(7).Tag)
      Else
        FilesView.Columns(7).Width = 100
      End If

    Else
      FilesView.Columns(3).Width = 0
      FilesView.Columns(7).Width = 0
    End If
    ' Saves the choice in the current options.
    pCurrentOptions.ShowColumnFileSizeFilesForm = MenuViewOptionsShowFileSize.Checked
  End Sub

  Private Sub MenuViewOptionsShowFileDate_Click(sender As Object, e As EventArgs) Handles MenuViewOptionsShowFileDate.Click
    ' Date columns 4 and 8 are toggled as a pair, using the same Tag-or-default rule with a
    ' default width of 120.
    MenuViewOptionsShowFileDate.Checked = Not MenuViewOptionsShowFileDate.Checked
    If MenuViewOptionsShowFileDate.Checked Then
      If CInt(FilesView.Columns(4).Tag) > 0 Then
        FilesView.Columns(4).Width = CInt(FilesView.Columns(4).Tag)
      Else
        FilesView.Columns(4).Width = 120
      End If
      If CInt(FilesView.Columns(8).Tag) > 0 Then
        FilesView.Columns(8).Width = CInt(FilesView.Columns(8).Tag)
      Else
        FilesView.Columns(8).Width = 120
      End If
    Else
      FilesView.Columns(4).Width = 0
      FilesView.Columns(8).Width = 0
    End If
    pCurrentOptions.ShowColumnFileDateFilesForm = MenuViewOptionsShowFileDate.Checked
  End Sub

  Private Sub MenuViewOptionsKeepLastVisible_Click(sender As Object, e As EventArgs) Handles MenuViewOptionsKeepLastVisible.Click
    ' Only the option is changed here. No column is affected.
    MenuViewOptionsKeepLastVisible.Checked = Not MenuViewOptionsKeepLastVisible.Checked
    pCurrentOptions.KeepLastFileFolderVisibleFilesForm = MenuViewOptionsKeepLastVisible.Checked
  End Sub

  Private Sub MenuViewOptionsShowRuleNumber_Click(sender As Object, e As EventArgs) Handles MenuViewOptionsShowRuleNumber.Click
    ' Same Tag-or-default pattern for the rule number column, with a default width of 55.
    MenuViewOptionsShowRuleNumber.Checked = Not MenuViewOptionsShowRuleNumber.Checked
    If MenuViewOptionsShowRuleNumber.Checked Then
      If CInt(FilesView.Columns(ColumnIndexRuleNumber).Tag) > 0 Then
        FilesView.Columns(ColumnIndexRuleNumber).Width = CInt(FilesView.Columns(ColumnIndexRuleNumber).Tag)
      Else
        FilesView.Columns(ColumnIndexRuleNumber).Width = 55
      End If

    Else
      FilesView.Columns(ColumnIndexRuleNumber).Width = 0

    End If
    pCurrentOptions.ShowColumnRuleNumberFilesForm = MenuViewOptionsShowRuleNumber.Checked
  End Sub

  Private Sub MenuViewOptionsShowResultMessage_Click(sender As Object, e As EventArgs) Handles MenuViewOptionsShowResultMessage.Click
    ' Same pattern for message column 9, with a default width of 200.
    MenuViewOptionsShowResultMessage.Checked = Not MenuViewOptionsShowResultMessage.Checked
    If MenuViewOptionsShowResultMessage.Checked Then
      If CInt(FilesView.Columns(9).Tag) > 0 Then
        FilesView.Columns(9).Width = CInt(FilesView.Columns(9).Tag)
      Else
        FilesView.Columns(9).Width = 200
      End If
    Else
      FilesView.Columns(9).Width = 0
    End If
    pCurrentOptions.ShowColumnResultMessageFilesForm = MenuViewOptionsShowResultMessage.Checked
  End Sub

#End Region

  ''' <summary>
  ''' Binary search over nodes that must already be sorted by lowercased Text, using the same
  ''' comparison. Returns True with the match index, or False with the index at which SearchText
  ''' should be inserted to keep the order. An empty list returns False with index 0.
  ''' </summary>
  Private Function ArrayOfNodesContainsText(ByRef NodeList As List(Of TreeNode), SearchText As String, ByRef FoundIndexOrInsertAtIndex As Integer) As Boolean
    Dim LowerBound As Integer = 0
    Dim UpperBound As Integer = NodeList.Count - 1
    Dim Pointer As Integer = 0
    Dim CompareResult As Integer = -1
    ArrayOfNodesContainsText = False
    ' SearchText is passed ByVal, so lowercasing it does not change the caller's string.
    SearchText = SearchText.ToLower()

    Do While LowerBound <= UpperBound
      ' Assigning the Double from "/" to an Integer rounds half to even, so Pointer stays between
      ' LowerBound and UpperBound. For example, (1+2)/2 = 1.5 becomes 2.
      Pointer = (LowerBound + UpperBound) / 2
      Dim Node As TreeNode = NodeList(Pointer)
      CompareResult = SearchText.CompareTo(Node.Text.ToLower())

      If CompareResult = -1 Then
        UpperBound = Pointer - 1
      ElseIf CompareResult = 1 Then
        LowerBound = Pointer + 1
      Else
        ArrayOfNodesContainsText = True
        FoundIndexOrInsertAtIndex = Pointer
        Exit Function
      End If
    Loop
    ' Insert position after a miss: if the last probe was greater than SearchText, insert at the
    ' probe; otherwise insert after it. Example: for nodes "b" and "d" and search "c", probe 0
    ' gives 1 so LowerBound becomes 1, probe 1 gives -1 so UpperBound becomes 0, and the insert
    ' index is 1.
    If CompareResult = -1 Then
      FoundIndexOrInsertAtIndex = Pointer
    Else
      FoundIndexOrInsertAtIndex = Pointer + 1
    End If

  End Function

  ''' <summary>
  ''' Builds the tree path key "RuleLabel RuleNumber\relative". For a folder the short name is
  ''' appended. For a file only its relative folder is used, so the file maps to its parent's node.
  ''' Example: rule "3", folder "c" under "a\b" gives RuleLabel + " 3\a\b\c"; a file at the root
  ''' gives RuleLabel + " 3".
  ''' </summary>
  Private Function MakePathForTree(RuleNumber As String, RelativeNameWithoutShortName As String, IsFolder As Boolean, ShortName As String) As String
    Dim TotalFullPath As String
    Dim RelativePath As String
    TotalFullPath = RuleLabel & " " & RuleNumber
    If IsFolder Then
      If Len(RelativeNameWithoutShortName) > 0 Then
        RelativePath = RelativeNameWithoutShortName & "\" & ShortName
      Else
        RelativePath = ShortName
      End If
    Else
      RelativePath = RelativeNameWithoutShortName
    End If
    If Len(RelativePath) > 0 Then
      TotalFullPath = TotalFullPath & "\" & RelativePath
    End If
    Return TotalFullPath
  End Function


  Private Sub SetImagesOfContextMenu()
    ' ToolStripItem.Image takes an Image, so each icon resource is converted to a bitmap.
    SyncFileFromSourceToTarget.Image = Sync_Result_Left_Right_Overwrite.ToBitmap()
    SyncFileFromTargetToSource.Image = Sync_Result_Right_Left_Overwrite.ToBitmap()
    CreateSourceFile.Image = Sync_Result_Right_Left_New.ToBitmap()
    CreateSourceFileWithMove.Image = Sync_Result_Right_Left_New_With_Move.ToBitmap()
    CreateTargetFile.Image = Sync_Result_Left_Right_New.ToBitmap()
    CreateTargetFileWithMove.Image = Sync_Result_Left_Right_New_With_Move.ToBitmap()
    NoAction.Image = Sync_Result_No_Action.ToBitmap()
    DeleteSourceFile.Image = Sync_Result_Delete_Source_File.ToBitmap()
    DeleteSourceFileWithMove.Image = Sync_Result_Delete_Source_File_With_Move.ToBitmap()
    DeleteTargetFile.Image = Sync_Result_Delete_Target_File.ToBitmap()
    DeleteTargetFileWithMove.Image = Sync_Result_Delete_Target_File_With_Move.ToBitmap()
    DeleteSourceFolder.Image = Sync_Result_Delete_Source_Folder.ToBitmap()
    DeleteTargetFolder.Image = Sync_Result_Delete_Target_Folder.ToBitmap()
    CreateSourceFolder.Image = Sync_Result_Add_Source_Folder.ToBitmap()
    CreateTargetFolder.Image = Sync_Result_Add_Target_Folder.ToBitmap()
  End Sub

  ''' <summary>
  ''' Binary search by PrimaryKey over FoundResultsArray, which must be sorted by the same
  ''' String.CompareTo comparison. Case is kept, unlike in the tree searches. Found and
  ''' insert-position results follow the same rules as ArrayOfNodesContainsText.
  ''' </summary>
  Private Function ResultArrayContains(SearchPrimaryKey As String, ByRef FoundIndexOrInsertAtIndex As Integer) As Boolean
    Dim LowerBound As Integer = 0
    Dim UpperBound As Integer = FoundResultsArray.Count - 1
    Dim Pointer As Integer = 0
    Dim CompareResult As Integer = -1

    ResultArrayContains = False

    Do While LowerBound <= UpperBound
      Pointer = (LowerBound + UpperBound) / 2
      CompareResult = SearchPrimaryKey.CompareTo(FoundResultsArray(Pointer).PrimaryKey)

      If CompareResult = -1 Then
        UpperBound = Pointer - 1
      ElseIf CompareResult = 1 Then
        LowerBound = Pointer + 1
      Else
        ResultArrayContains = True
        FoundIndexOrInsertAtIndex = Pointer
        Exit Function
      End If

    Loop
    If CompareResult = -1 Then
      FoundIndexOrInsertAtIndex = Pointer
    Else
      FoundIndexOrInsertAtIndex = Pointer + 1
    End If
  End Function

  Private Sub GetIconWorker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles GetIconWorker.DoWork
    Dim worker As BackgroundWorker = DirectCast(sender, BackgroundWorker)
    ' Runs on a worker thread. The whole lookup result is returned through e.Result for the
    ' completion handler.
    e.Result = GetIconInformationInBackground(DirectCast(e.Argument, ICON_INFORMATION), worker)
  End Sub

  Private Sub GetIconWorker_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles GetIconWorker.RunWorkerCompleted
    Dim IconInfo As ICON_INFORMATION
    Dim FoundIndexOrInsertAtIndex As Integer
    Dim Node As TreeNode

    ' Results are ignored if the worker failed or returned nothing. Either way, the worker is
    ' released and the next request is started at the end.
    If Not (e.Error IsNot Nothing Or IsNothing(e.Result)) Then
      IconInfo = DirectCast(e.Result, ICON_INFORMATION)
      If IconInfo.IconForListView Then
        ' If the background lookup gave -1, the lookup is repeated on this thread with the third
        ' argument set to True.
        If IconInfo.ImageIndex = -1 Then
          IconInfo.ImageIndex = SystemImageListManager.GetSystemIconIndex(IconInfo.FileOrFolderName, IconInfo.IsFolder, True, False, IconInfo.IsSymBolicLinkOrJunction)
        End If
        ' The entry may be gone by now, so it is looked up again by key. The refresh timer is
        ' armed instead of redrawing at once, so several completions can share one redraw.
        If ResultArrayContains(IconInfo.CurrentKey, FoundIndexOrInsertAtIndex) Then
          FoundResultsArray(FoundIndexOrInsertAtIndex).ListViewImageIndex = IconInfo.ImageIndex
          RefreshIconsTimer.Enabled = True
        End If
      Else
        If IconInfo.ImageIndex = -1 Then
          IconInfo.ImageIndex = SystemImageListManager.GetSystemIconIndex(IconInfo.FileOrFolderName, IconInfo.IsFolder, True, False, IconInfo.IsSymBolicLinkOrJunction)
        End If
        If IconInfo.SelectedImageIndex = -1 Then
          IconInfo.SelectedImageIndex = SystemImageListManager.GetSystemIconIndex(IconInfo.FileOrFolderName, IconInfo.IsFolder, True, True, IconInfo.IsSymBolicLinkOrJunction)
        End If
        ' Tree results go to the node with this key as returned by MakeAndOrGetTreeNode. A Nothing
        ' node is skipped.
        Node = MakeAndOrGetTreeNode(IconInfo.CurrentKey, True)
        If Not IsNothing(Node) Then
          Node.ImageIndex = IconInfo.ImageIndex
          Node.SelectedImageIndex = IconInfo.SelectedImageIndex
        End If
      End If
    End If
    ' Releasing the worker before calling GetIconInformation is required: that method starts a new
    ' worker only when GetIconWorker is Nothing. This call keeps the queue moving.
    GetIconWorker = Nothing
    GetIconInformation()
  End Sub


  ''' <summary>
  ''' Starts at most one lookup. Requests are taken from the end of the queue, so the most recently
  ''' queued one is handled first. List requests for rows that are no longer on screen are dropped,
  ''' and their entry's ImageIndexWillAlreadyBeRead flag is reset to False. The method then calls
  ''' itself to try the next request.
  ''' </summary>
  Private Sub GetIconInformation()
    Dim IconInfo As ICON_INFORMATION
    Dim FoundIndexOrInsertAtIndex As Integer
    Dim RetrieveIcon As Boolean

    If ItemsToRetrieveImageIndex.Count > 0 And IsNothing(GetIconWorker) Then
      ' Assigned before the checks, so a nested call cannot start a second worker. It is set back
      ' to Nothing if this request is skipped.
      GetIconWorker = New BackgroundWorker
      IconInfo = ItemsToRetrieveImageIndex(ItemsToRetrieveImageIndex.Count - 1)
      RetrieveIcon = False
      ItemsToRetrieveImageIndex.RemoveAt(ItemsToRetrieveImageIndex.Count - 1)

      If IconInfo.IconForListView Then
        If ItemWithCurrentKeyIsVisible(IconInfo.CurrentKey) Then
          RetrieveIcon = True
        Else
          If ResultArrayContains(IconInfo.CurrentKey, FoundIndexOrInsertAtIndex) Then
            FoundResultsArray(FoundIndexOrInsertAtIndex).ImageIndexWillAlreadyBeRead = False
          End If
        End If
      Else
        RetrieveIcon = True
      End If
      If RetrieveIcon Then
        ' Progress reporting must be enabled because GetIconInformationInBackground calls
        ' ReportProgress.
        GetIconWorker.WorkerReportsProgress = True
        GetIconWorker.WorkerSupportsCancellation = False
        GetIconWorker.RunWorkerAsync(IconInfo)
      Else
        GetIconWorker = Nothing
        GetIconInformation()
      End If
    End If
  End Sub

  ''' <summary>
  ''' Checks whether any row from TopItem to TopItem plus the visible count (inclusive, clamped to
  ''' the last row) has this primary key. Example: top 10, 20 visible rows and 25 rows in total
  ''' check rows 10 to 24. An empty list returns False.
  ''' </summary>
  Private Function ItemWithCurrentKeyIsVisible(SearchForKey As String) As Boolean
    Dim FromIndex As Integer, ToIndex As Integer

    If FilesView.VirtualListSize > 0 Then
      FromIndex = FilesView.TopItem.Index
      If FromIndex >= 0 Then
        ToIndex = Math.Min(FromIndex + ListViewGetVisibleCount(FilesView.Handle), FilesView.VirtualListSize - 1)

        For i As Integer = FromIndex To ToIndex
          If FoundVisibleResultLinksArray(i).PrimaryKey = SearchForKey Then
            Return True
          End If
        Next
      End If
    End If
    Return False
  End Function

  ''' <summary>
  ''' Runs on the worker thread. Tree lookups always pass True for the folder argument and fetch
  ''' both the normal and the selected image. List lookups use the item's own IsFolder flag.
  ''' </summary>
  Private Function GetIconInformationInBackground(IconInfo As ICON_INFORMATION, Worker As BackgroundWorker) As ICON_INFORMATION
    If IconInfo.IconForListView Then
      IconInfo.ImageIndex = SystemImageListManager.GetSystemIconIndex(IconInfo.FileOrFolderName, IconInfo.IsFolder, False, False, IconInfo.IsSymBolicLinkOrJunction)
    Else
      IconInfo.ImageIndex = SystemImageListManager.GetSystemIconIndex(IconInfo.FileOrFolderName, True, False, False, IconInfo.IsSymBolicLinkOrJunction)
      IconInfo.SelectedImageIndex = SystemImageListManager.GetSystemIconIndex(IconInfo.FileOrFolderName, True, False, True, IconInfo.IsSymBolicLinkOrJunction)
    End If
    Worker.ReportProgress(100)
    Return IconInfo
  End Function

  Private Sub RefreshIconsTimer_Tick(sender As Object, e As EventArgs) Handles RefreshIconsTimer.Tick
    ' Redraws the visible rows plus one more, clamped to the last row. Example: top 0, 20 visible,
    ' 100 rows gives rows 0 to 21. An empty list gives an end of -1, so nothing is redrawn. The
    ' timer then disables itself, so it acts once per arming.
    Dim NewTopindex As Integer = If(FilesView.TopItem Is Nothing, 0, FilesView.TopItem.Index)
    Dim TotalNumberOfVisibleItems As Integer = ListViewGetVisibleCount(FilesView.Handle) + 1
    Dim NewEndIndex As Integer = Math.Min(NewTopindex + TotalNumberOfVisibleItems, FilesView.VirtualListSize - 1)

    If NewTopindex >= 0 And NewEndIndex >= NewTopindex Then
      FilesView.RedrawItems(NewTopindex, NewEndIndex, True)
    End If
    RefreshIconsTimer.Enabled = False
  End Sub

  ''' <summary>
  ''' Gets the header control handle with LVM_GETHEADER and returns the height of its window
  ''' rectangle. Returns 0 when there is no header or GetWindowRect fails.
  ''' </summary>
  Private Function GetListviewHeaderHeight(FilesView As ListView) As Integer
    Dim HeaderHandle As Integer = SendMessage(CInt(FilesView.Handle), LVM_GETHEADER, 0, 0)
    Dim HeaderRect As RECT = New RECT()

    GetListviewHeaderHeight = 0
    ' Check for valid handle
    If HeaderHandle > 0 Then
      ' Get the header rectangle area
      If GetWindowRect(New System.Runtime.InteropServices.HandleRef(Nothing, CType(HeaderHandle, IntPtr)), HeaderRect) Then
        GetListviewHeaderHeight = HeaderRect.Bottom - HeaderRect.Top
      End If
    End If
  End Function

#Region "Treeview"

  Private Function ShowResultsInTreeView() As Boolean
    Return pCurrentOptions.ShowFolderTreeFilesForm
  End Function

  ''' <summary>
  ''' Binary search over TreeNodeList keys. The search path is lowercased and passed through
  ''' FolderWithSlash first, so stored keys must be in that same form and sorted by
  ''' String.CompareTo. Found and insert-position results follow the same rules as the other
  ''' searches.
  ''' </summary>
  Private Function TreeNodeListContains(SearchForPath As String, ByRef FoundIndexOrInsertAtIndex As Integer) As Boolean
    Dim LowerBound As Integer = 0
    Dim UpperBound As Integer = TreeNodeList.Count - 1
    Dim Pointer As Integer = 0
    Dim CompareResult As Integer = -1

    TreeNodeListContains = False
    SearchForPath = FolderWithSlash(SearchForPath.ToLower())
    Do While LowerBound <= UpperBound
      Pointer = (LowerBound + UpperBound) / 2
      CompareResult = SearchForPath.CompareTo(TreeNodeList.Item(Pointer).Key)
      If CompareResult = -1 Then
        UpperBound = Pointer - 1
      ElseIf CompareResult = 1 Then
        LowerBound = Pointer + 1
      Else
        TreeNodeListContains = True
        FoundIndexOrInsertAtIndex = Pointer
        Exit Function
      End If
    Loop
    If CompareResult = -1 Then
      FoundIndexOrInsertAtIndex = Pointer
    Else
      FoundIndexOrInsertAtIndex = Pointer + 1
    End If
  End Function

  ''' <summary>
  ''' Returns the index of the node with this key, or -1 if there is none.
  ''' </summary>
  Private Function GetTreeNodeListIndex(key As String) As Integer
    Dim Index As Integer
    Dim ResultIndex As Integer = -1
    If TreeNodeListContains(key, Index) Then
      ResultIndex = Index
    End If
    Return ResultIndex
  End Function

#End Region
  Private Sub PreventSleepTimer_Tick(sender As Object, e As EventArgs) Handles PreventSleepTimer.Tick
    HandleWindowsSleepMode(False)
  End Sub

  Private Sub ShowAllResults_Changed(sender As Object, e As EventArgs) Handles FilterShowAllResults.CheckedChanged
    ' The image always follows the checked state. The five child filters are updated only when
    ' this change did not come from ActOnFilterChange itself.
    If FilterShowAllResults.Checked Then
      FilterShowAllResults.Image = ShowAllResults
    Else
      FilterShowAllResults.Image = ShowAllResultsGray
    End If
    If UpdateFilesViewDueToFilterChangeAllowed Then
      ' The flag is cleared while the five boxes are set, so their CheckedChanged handlers only
      ' swap images and skip the rebuild. ActOnFilterChange then runs once after the flag is
      ' restored.
      UpdateFilesViewDueToFilterChangeAllowed = False
      FilterShowAdditions.Checked = FilterShowAllResults.Checked
      FilterShowOverwrites.Checked = FilterShowAllResults.Checked
      FilterShowDeletions.Checked = FilterShowAllResults.Checked
      FilterShowConflicsAndErrors.Checked = FilterShowAllResults.Checked
      FilterShowNoActions.Checked = FilterShowAllResults.Checked
      UpdateFilesViewDueToFilterChangeAllowed = True
      ActOnFilterChange()
    End If
  End Sub

  Private Sub FilterShowAdditions_Changed(sender As Object, e As EventArgs) Handles FilterShowAdditions.CheckedChanged
    ' The image is swapped even during the all-results update above. The rebuild in
    ' ActOnFilterChange is skipped while the flag is cleared.
    If FilterShowAdditions.Checked Then
      FilterShowAdditions.Image = ShowAdditions
    Else
      FilterShowAdditions.Image = ShowAdditionsGray
    End If
    ActOnFilterChange()
  End Sub

  Private Sub FilterShowOverwrites_Changed(sender As Object, e As EventArgs) Handles FilterShowOverwrites.CheckedChanged
    If FilterShowOverwrites.Checked Then
      FilterShowOverwrites.Image = ShowOverwrites
    Else
      FilterShowOverwrites.Image = ShowOverwritesGray
    End If
    ActOnFilterChange()
  End Sub

  Private Sub ShowDeletions_Changed(sender As Object, e As EventArgs) Handles FilterShowDeletions.CheckedChanged
    If FilterShowDeletions.Checked Then
      FilterShowDeletions.Image = ShowDeletions
    Else
      FilterShowDeletions.Image = ShowDeletionsGray
    End If
    ActOnFilterChange()
  End Sub

  Private Sub ShowConflicsAndErrors_Changed(sender As Object, e As EventArgs) Handles FilterShowConflicsAndErrors.CheckedChanged
    If FilterShowConflicsAndErrors.Checked Then
      FilterShowConflicsAndErrors.Image = ShowConflicsAndErrors
    Else
      FilterShowConflicsAndErrors.Image = ShowConflicsAndErrorsGray
    End If
    ActOnFilterChange()
  End Sub

  Private Sub FilterShowNoActions_CheckedChanged(sender As Object, e As EventArgs) Handles FilterShowNoActions.CheckedChanged
    If FilterShowNoActions.Checked Then
      FilterShowNoActions.Image = ShowNoActions
    Else
      FilterShowNoActions.Image = ShowNoActionsGray
    End If
    ActOnFilterChange()
  End Sub

  ''' <summary>
  ''' Keeps the all-results box in line with the five filters: it is checked when all five are on,
  ''' unchecked when all are off, and left alone when they are mixed. The visible list is then
  ''' rebuilt for the selected tree node in tree mode, or from all results otherwise.
  ''' </summary>
  Private Sub ActOnFilterChange()
    Dim NewFoundVisibleResultLinksArray As New List(Of ListViewLinkToSyncResult)

    If UpdateFilesViewDueToFilterChangeAllowed Then
      ' Clearing the flag here keeps the all-results CheckedChanged handler from pushing its new
      ' state back onto the five filters.
      UpdateFilesViewDueToFilterChangeAllowed = False
      If Not FilterShowAllResults.Checked And AllFiltersAreOn() Then
        FilterShowAllResults.Checked = True
      ElseIf FilterShowAllResults.Checked And AllFiltersAreOff() Then
        FilterShowAllResults.Checked = False
      End If

      If ShowResultsInTreeView() Then
        FillFoundVisibleResultLinksArray(GetSelectedNode(), True, True)
      Else
        FillFoundVisibleResultLinksArray(Nothing, True, True)
      End If
      UpdateFilesViewDueToFilterChangeAllowed = True
    End If
  End Sub

  ''' <summary>
  ''' Lays out the filter label and buttons in a row that starts just right of the tree, or of the
  ''' list alone when the tree is hidden. Each button is placed 5 pixels after the previous one. The
  ''' label's width is measured from its resource text in the font of CloseFormOK.
  ''' </summary>
  Private Sub SetFiltersOnProperPosition()
    Dim MeasuredTextWidth As Object = TextRenderer.MeasureText(GetResourceString("LabelFilters", Nothing, Nothing, Nothing), CloseFormOK.Font).Width
    Dim TreeViewWidth As Integer

    If TreeView1.Visible Then
      TreeViewWidth = TreeView1.Width
    Else
      TreeViewWidth = 0
    End If
    LabelFilters.Location = New Point(TreeViewWidth + FilesView.Location.X + 4, LabelFilters.Location.Y)
    FilterShowAllResults.Location = New Point((LabelFilters.Location.X + MeasuredTextWidth) + 5, FilterShowAllResults.Location.Y)
    FilterShowAdditions.Location = New Point(FilterShowAllResults.Location.X + FilterShowAllResults.Width + 5, FilterShowAdditions.Location.Y)
    FilterShowOverwrites.Location = New Point(FilterShowAdditions.Location.X + FilterShowAdditions.Width + 5, FilterShowOverwrites.Location.Y)
    FilterShowDeletions.Location = New Point(FilterShowOverwrites.Location.X + FilterShowOverwrites.Width + 5, FilterShowDeletions.Location.Y)
    FilterShowConflicsAndErrors.Location = New Point(FilterShowDeletions.Location.X + FilterShowDeletions.Width + 5, FilterShowConflicsAndErrors.Location.Y)
    FilterShowNoActions.Location = New Point(FilterShowConflicsAndErrors.Location.X + FilterShowConflicsAndErrors.Width + 5, FilterShowNoActions.Location.Y)
  End Sub

  ''' <summary>
  ''' True only when all five category filters are checked. The all-results box is not included.
  ''' </summary>
  Private Function AllFiltersAreOn() As Boolean
    Dim ALLFiltersOn As Boolean = False

    If FilterShowAdditions.Checked And FilterShowOverwrites.Checked And FilterShowDeletions.Checked And FilterShowConflicsAndErrors.Checked And FilterShowNoActions.Checked Then
      ALLFiltersOn = True
    End If
    Return ALLFiltersOn
  End Function

  ''' <summary>
  ''' True only when all five category filters are unchecked.
  ''' </summary>
  Private Function AllFiltersAreOff() As Boolean
    Dim ALLFiltersOff As Boolean = False

    If Not FilterShowAdditions.Checked And Not FilterShowOverwrites.Checked And Not FilterShowDeletions.Checked And Not FilterShowConflicsAndErrors.Checked And Not FilterShowNoActions.Checked Then
      ALLFiltersOff = True
    End If
    Return ALLFiltersOff
  End Function

  ''' <summary>
  ''' Conflicts and errors are tested first, so an errored or conflicting deletion depends on the
  ''' conflicts filter rather than the deletions filter. Moves and both sync directions count as
  ''' overwrites. Any action not listed here follows the all-results box.
  ''' </summary>
  Private Function ResultMustBeVisibleDueToFilters(CurrentAction As SynchronizationResult.SYNC_RESULT_ACTION, IsError As Boolean) As Boolean
    Dim Visible As Boolean = True

    If IsError Or ResultActionIsConflict(CurrentAction) Then
      Visible = FilterShowConflicsAndErrors.Checked
    ElseIf CurrentAction = SynchronizationResult.SYNC_RESULT_ACTION.DeleteSourceFile Or CurrentAction = SynchronizationResult.SYNC_RESULT_ACTION.DeleteTargetFile Or CurrentAction = SynchronizationResult.SYNC_RESULT_ACTION.DeleteSourceFolder Or CurrentAction = SynchronizationResult.SYNC_RESULT_ACTION.DeleteTargetFolder Then
      Visible = FilterShowDeletions.Checked
    ElseIf CurrentAction = SynchronizationResult.SYNC_RESULT_ACTION.CreateSourceFile Or CurrentAction = SynchronizationResult.SYNC_RESULT_ACTION.CreateTargetFile Or CurrentAction = SynchronizationResult.SYNC_RESULT_ACTION.CreateSourceFolder Or CurrentAction = SynchronizationResult.SYNC_RESULT_ACTION.CreateTargetFolder Then
      Visible = FilterShowAdditions.Checked
    ElseIf CurrentAction = SynchronizationResult.SYNC_RESULT_ACTION.CreateSourceFileWithMove Or CurrentAction = SynchronizationResult.SYNC_RESULT_ACTION.DeleteSourceFileWithMove Or CurrentAction = SynchronizationResult.SYNC_RESULT_ACTION.SyncFileFromSourceToTarget Or CurrentAction = SynchronizationResult.SYNC_RESULT_ACTION.CreateTargetFileWithMove Or CurrentAction = SynchronizationResult.SYNC_RESULT_ACTION.DeleteTargetFileWithMove Or CurrentAction = SynchronizationResult.SYNC_RESULT_ACTION.SyncFileFromTargetToSource Then
      Visible = FilterShowOverwrites.Checked
    ElseIf CurrentAction = SynchronizationResult.SYNC_RESULT_ACTION.NoAction Then
      Visible = FilterShowNoActions.Checked
    Else
      Visible = FilterShowAllResults.Checked
    End If

    Return Visible
  End Function
End Class

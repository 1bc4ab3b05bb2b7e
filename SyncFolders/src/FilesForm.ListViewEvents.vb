' Handles the results list view in the files form: the right-click action menu, double-click and
' menu commands that open or reveal source and target items, column sorting, the progress bar
' drawn over the row being processed, the tree view's expand and collapse, and saving and
' restoring window and column sizes. Each list row index maps through
' FoundVisibleResultLinksArray, whose PositionOfSyncResultInTotalArray points into
' FoundResultsArray, so both arrays must stay in step with FilesView. Column widths pass through
' each column's Tag: SetInitialWidthColumnHeaders fills the Tags and FillOptions reads them back
' into pCurrentOptions.
Imports System.String
Imports System.Windows.Forms
Imports Microsoft.Win32.TaskScheduler
Imports System.Drawing
Imports SyncFolders.SyncLibrary

Partial Public Class FilesForm
    Inherits System.Windows.Forms.Form

#Region "Events"
    ''' <summary>
    ''' Acts only on a right click with at least one row selected. Every action item starts visible
    ''' in simulate-only mode when nothing is processing, and the loop below only hides items. With
    ''' several rows selected, an item therefore stays visible only if every selected row's original
    ''' action allows it.
    ''' </summary>
    Private Sub FilesView_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles FilesView.MouseUp
        Dim CurrentAction As SynchronizationResult
        Dim ACursorPosition As Point
        Dim SourceFileExists, TargetFileExists As Boolean
        Dim NumberOfSelectedRecords As Long
        SourceFileExists = False
        TargetFileExists = False
        If e.Button = Windows.Forms.MouseButtons.Right Then
            NumberOfSelectedRecords = NumberOfSelectedItemsListView(FilesView)
            If NumberOfSelectedRecords >= 1 Then
                If GetSelectedItem(FilesView) >= 0 Then
                    ' Both flags are still False at this call; the per-row flags are computed only
                    ' later, inside the loop.
                    EnableDisableDefaultActionsOfFilesViewRightMouseMenu(SourceFileExists, TargetFileExists)
                    ' The separator after the actions appears only for a single selection, even
                    ' when the action items themselves are visible.
                    ToolStripSeparatorAfterActions.Visible = CurrentSimulateOnly And Not pCurrentlyProcessing And (NumberOfSelectedRecords = 1)

                    If e.Button = Windows.Forms.MouseButtons.Right Then
                        NoAction.Visible = CurrentSimulateOnly And Not pCurrentlyProcessing
                        SyncFileFromSourceToTarget.Visible = CurrentSimulateOnly And Not pCurrentlyProcessing
                        SyncFileFromTargetToSource.Visible = CurrentSimulateOnly And Not pCurrentlyProcessing
                        CreateSourceFile.Visible = CurrentSimulateOnly And Not pCurrentlyProcessing
                        CreateSourceFileWithMove.Visible = CurrentSimulateOnly And Not pCurrentlyProcessing
                        CreateTargetFile.Visible = CurrentSimulateOnly And Not pCurrentlyProcessing
                        CreateTargetFileWithMove.Visible = CurrentSimulateOnly And Not pCurrentlyProcessing
                        DeleteSourceFile.Visible = CurrentSimulateOnly And Not pCurrentlyProcessing
                        DeleteSourceFileWithMove.Visible = CurrentSimulateOnly And Not pCurrentlyProcessing
                        DeleteTargetFile.Visible = CurrentSimulateOnly And Not pCurrentlyProcessing
                        DeleteTargetFileWithMove.Visible = CurrentSimulateOnly And Not pCurrentlyProcessing
                        DeleteSourceFolder.Visible = CurrentSimulateOnly And Not pCurrentlyProcessing
                        DeleteTargetFolder.Visible = CurrentSimulateOnly And Not pCurrentlyProcessing
                        CreateSourceFolder.Visible = CurrentSimulateOnly And Not pCurrentlyProcessing
                        CreateTargetFolder.Visible = CurrentSimulateOnly And Not pCurrentlyProcessing
                        ActionLastScan.Visible = CurrentSimulateOnly And Not pCurrentlyProcessing
                        ' Each selected index is resolved through its link to the result it shows,
                        ' and that result's OriginalSyncAction decides which items it allows.
                        For Each SelectedItem As Integer In FilesView.SelectedIndices
                            CurrentAction = FoundResultsArray(FoundVisibleResultLinksArray(SelectedItem).PositionOfSyncResultInTotalArray)
                            ' A folder action counts as existing on neither side, so the conflict
                            ' clauses below never keep file items visible for folder rows.
                            SourceFileExists = Not CurrentAction.IsFolderAction And CurrentAction.FileOrFolderExistsInSource
                            TargetFileExists = Not CurrentAction.IsFolderAction And CurrentAction.FileOrFolderExistsInTarget
                            If CurrentSimulateOnly And Not pCurrentlyProcessing Then
                                ' Both sync directions stay offered for a conflict where the file
                                ' exists on both sides, or when the original action is NoAction or
                                ' one of the two directions.
                                If Not (SyncProcessing.ResultActionIsConflict(CurrentAction.OriginalSyncAction) And SourceFileExists And TargetFileExists) And
                               CurrentAction.OriginalSyncAction <> SynchronizationResult.SYNC_RESULT_ACTION.NoAction And
                               CurrentAction.OriginalSyncAction <> SynchronizationResult.SYNC_RESULT_ACTION.SyncFileFromSourceToTarget And
                               CurrentAction.OriginalSyncAction <> SynchronizationResult.SYNC_RESULT_ACTION.SyncFileFromTargetToSource Then
                                    SyncFileFromSourceToTarget.Visible = False
                                    SyncFileFromTargetToSource.Visible = False
                                End If
                                ' Worked case: with OriginalSyncAction CreateSourceFile, this test
                                ' is false and CreateSourceFile/DeleteTargetFile stay visible. The
                                ' sync pair is hidden above, CreateSourceFileWithMove below, and
                                ' CreateTargetFile/DeleteSourceFile and both folder pairs further
                                ' on. That leaves NoAction, CreateSourceFile, DeleteTargetFile and
                                ' ActionLastScan.
                                If Not (SyncProcessing.ResultActionIsConflict(CurrentAction.OriginalSyncAction) And Not SourceFileExists And TargetFileExists) And
                               CurrentAction.OriginalSyncAction <> SynchronizationResult.SYNC_RESULT_ACTION.CreateSourceFile And
                               CurrentAction.OriginalSyncAction <> SynchronizationResult.SYNC_RESULT_ACTION.CreateSourceFileWithMove And
                               CurrentAction.OriginalSyncAction <> SynchronizationResult.SYNC_RESULT_ACTION.DeleteTargetFile And
                               CurrentAction.OriginalSyncAction <> SynchronizationResult.SYNC_RESULT_ACTION.DeleteTargetFileWithMove Then
                                    CreateSourceFile.Visible = False
                                    DeleteTargetFile.Visible = False
                                End If
                                ' A WithMove variant stays offered only when the row's original
                                ' action is exactly that variant; a conflict never brings it back.
                                If CurrentAction.OriginalSyncAction <> SynchronizationResult.SYNC_RESULT_ACTION.CreateSourceFileWithMove Then
                                    CreateSourceFileWithMove.Visible = False
                                End If
                                If Not (SyncProcessing.ResultActionIsConflict(CurrentAction.OriginalSyncAction) And SourceFileExists And Not TargetFileExists) And
                               CurrentAction.OriginalSyncAction <> SynchronizationResult.SYNC_RESULT_ACTION.CreateTargetFile And
                               CurrentAction.OriginalSyncAction <> SynchronizationResult.SYNC_RESULT_ACTION.CreateTargetFileWithMove And
                               CurrentAction.OriginalSyncAction <> SynchronizationResult.SYNC_RESULT_ACTION.DeleteSourceFile And
                               CurrentAction.OriginalSyncAction <> SynchronizationResult.SYNC_RESULT_ACTION.DeleteSourceFileWithMove Then
                                    CreateTargetFile.Visible = False
                                    DeleteSourceFile.Visible = False
                                End If
                                If CurrentAction.OriginalSyncAction <> SynchronizationResult.SYNC_RESULT_ACTION.CreateTargetFileWithMove Then
                                    CreateTargetFileWithMove.Visible = False
                                End If

                                If CurrentAction.OriginalSyncAction <> SynchronizationResult.SYNC_RESULT_ACTION.DeleteSourceFileWithMove Then
                                    DeleteSourceFileWithMove.Visible = False
                                End If
                                If CurrentAction.OriginalSyncAction <> SynchronizationResult.SYNC_RESULT_ACTION.DeleteTargetFileWithMove Then
                                    DeleteTargetFileWithMove.Visible = False
                                End If
                                ' The two folder pairs are offered only for rows whose original
                                ' action is one of the pair's own two actions.
                                If CurrentAction.OriginalSyncAction <> SynchronizationResult.SYNC_RESULT_ACTION.CreateTargetFolder And
                               CurrentAction.OriginalSyncAction <> SynchronizationResult.SYNC_RESULT_ACTION.DeleteSourceFolder Then
                                    DeleteSourceFolder.Visible = False
                                    CreateTargetFolder.Visible = False
                                End If
                                If CurrentAction.OriginalSyncAction <> SynchronizationResult.SYNC_RESULT_ACTION.CreateSourceFolder And
                               CurrentAction.OriginalSyncAction <> SynchronizationResult.SYNC_RESULT_ACTION.DeleteTargetFolder Then
                                    DeleteTargetFolder.Visible = False
                                    CreateSourceFolder.Visible = False
                                End If
                            End If
                        Next
                        ' The menu is placed at the click point, which is already in FilesView
                        ' client coordinates.
                        ACursorPosition.X = e.X
                        ACursorPosition.Y = e.Y
                        RightMouseClickListView.Show(FilesView, ACursorPosition)
                        SetLanguageDependentLabelsContextMenu()
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Each menu handler passes the same string that the Select Case in
    ''' HandleRightMouseOptionIfOneSelceted matches. False skips the default-action lookup, and
    ''' nothing happens unless exactly one row is selected.
    ''' </summary>
    Private Sub OpenSourceFile_Click(sender As System.Object, e As System.EventArgs) Handles OpenSourceFile.Click
        HandleRightMouseOptionIfOneSelceted("OpenSourceFile", False)
    End Sub
    Private Sub ShowSourceFileInExplorer_Click(sender As System.Object, e As System.EventArgs) Handles ShowSourceItemInExplorer.Click
        HandleRightMouseOptionIfOneSelceted("ShowSourceItemInExplorer", False)
    End Sub
    Private Sub ShowTargetFileInExplorer_Click(sender As System.Object, e As System.EventArgs) Handles ShowTargetItemInExplorer.Click
        HandleRightMouseOptionIfOneSelceted("ShowTargetItemInExplorer", False)
    End Sub
    Private Sub OpenTargetFile_Click(sender As System.Object, e As System.EventArgs) Handles OpenTargetFile.Click
        HandleRightMouseOptionIfOneSelceted("OpenTargetFile", False)
    End Sub
    Private Sub ExploreSourceFolder_Click(sender As System.Object, e As System.EventArgs) Handles ExploreSourceFolder.Click
        HandleRightMouseOptionIfOneSelceted("ExploreSourceFolder", False)
    End Sub
    Private Sub ExploreTargetFolder_Click(sender As System.Object, e As System.EventArgs) Handles ExploreTargetFolder.Click
        HandleRightMouseOptionIfOneSelceted("ExploreTargetFolder", False)
    End Sub

    ''' <summary>
    ''' In tree mode, double-clicking a folder row whose node is already known selects that node in
    ''' TreeView1. Any other row runs the default action, which is the first enabled open or explore
    ''' item. Any exception here is swallowed.
    ''' </summary>
    Private Sub FilesView_MouseDoubleClick(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles FilesView.MouseDoubleClick
        Dim IndexOfSelectedItem As Integer
        Dim CurrentNode As TreeNode
        Dim CurrentResult As SynchronizationResult
        Dim ItemSelected As Boolean
        Dim i As Integer
        Try
            IndexOfSelectedItem = GetSelectedItem(FilesView)
            If IndexOfSelectedItem < 0 Then
                Exit Sub
            End If
            ItemSelected = False
            If ShowResultsInTreeView() Then
                CurrentResult = FoundResultsArray(FoundVisibleResultLinksArray(IndexOfSelectedItem).PositionOfSyncResultInTotalArray)

                ' The existence check uses the lowercased ReferenceToTreeNode\ShortName key, while
                ' the node is fetched with the original casing.
                If CurrentResult.IsFolderAction AndAlso TreeNodeListContains((CurrentResult.ReferenceToTreeNode & "\" & CurrentResult.ShortName).ToLower, i) Then
                    CurrentNode = MakeAndOrGetTreeNode(CurrentResult.ReferenceToTreeNode & "\" & CurrentResult.ShortName, False)
                    If Not IsNothing(CurrentNode) Then
                        Me.TreeView1.SelectedNode = CurrentNode
                        ItemSelected = True
                    End If
                End If
            End If
            If Not ItemSelected Then
                HandleRightMouseOptionIfOneSelceted("DefaultAction", True)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Subclass hook on FilesView's messages. For message &amp;H115, WParam 8 clears
    ''' SkipReadingImageIndexListView and redraws the list, and any other WParam sets the flag. The
    ''' flag is therefore True between those messages and False once the WParam 8 one arrives.
    ''' </summary>
    Private Sub LVSubClasser_CallBackProc(ByRef m As System.Windows.Forms.Message, ByRef Cancel As Boolean) Handles LVSubClasser.CallBackProc
        If m.Msg = &H115 Then
            If m.WParam = 8 Then
                SkipReadingImageIndexListView = False
                FilesView.Refresh()
            Else
                If SkipReadingImageIndexListView = False Then
                    SkipReadingImageIndexListView = True
                End If
            End If
        End If

        If m.Msg = &H7B Then ' WM_CONTEXTMENU
            Try
                Dim ACursorPosition As New Point
                ACursorPosition = FilesView.PointToClient(Control.MousePosition)
                ' The view-options menu opens only when the cursor is strictly inside the width
                ' and within the header strip. For example, Y from 1 to ListviewHeaderHeight
                ' qualifies, while Y = 0 or a point over the rows does not.
                If ACursorPosition.X > 0 AndAlso ACursorPosition.X < FilesView.Width AndAlso ACursorPosition.Y > 0 AndAlso ACursorPosition.Y <= ListviewHeaderHeight Then
                    MenuViewOptions.Show(FilesView, ACursorPosition)
                End If
            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Overlays LVProgressBar on the name column of the last visible row. The code assumes the item
    ''' being processed is the last entry in both FoundResultsArray and
    ''' FoundVisibleResultLinksArray. The bar is hidden when the list is empty, nothing is
    ''' processing, or the percentage is not strictly between 0 and 100.
    ''' </summary>
    Private Sub DrawProgressBarForListViewItem()
        Dim IndexOfItemToDrawProgress As Integer
        Dim CurrentResult As SynchronizationResult
        Dim CurrentItem As ListViewItem
        Dim ItemRectangle As System.Drawing.Rectangle
        If FilesView.Items.Count <= 0 Or Not pCurrentlyProcessing _
        Or ProgressPercentageCurrentFile <= 0 Or ProgressPercentageCurrentFile >= 100 Then
            LVProgressBar.Visible = False
            Exit Sub
        End If
        CurrentResult = FoundResultsArray(FoundResultsArray.Count - 1)
        ' The last result must be the one whose key matches KeyOfItemCurrentlyBeingProcessed;
        ' otherwise the bar would sit on an unrelated row.
        If CurrentResult.PrimaryKey <> KeyOfItemCurrentlyBeingProcessed Then
            LVProgressBar.Visible = False
            Exit Sub
        End If
        ' A filtered-out item has no row to draw on, so the bar is hidden.
        If Not ItemWithCurrentKeyIsVisible(CurrentResult.PrimaryKey) Then
            LVProgressBar.Visible = False
            Exit Sub
        End If

        IndexOfItemToDrawProgress = FoundVisibleResultLinksArray.Count - 1
        CurrentItem = FilesView.Items(IndexOfItemToDrawProgress)
        ItemRectangle = CurrentItem.GetBounds(ItemBoundsPortion.Entire)

        ' The bar is a quarter of the name column, right-aligned inside it with a 1-pixel gap. For
        ' example, a 200-pixel column gives a 50-pixel bar whose left edge is the item's left plus
        ' 149.
        LVProgressBar.Width = FilesView.Columns(ColumnIndexName).Width / 4
        LVProgressBar.Location = New Point(ItemRectangle.Left + FilesView.Columns(ColumnIndexName).Width - LVProgressBar.Width - 1, ItemRectangle.Top + 1)
        ' The top offset of 1 and the height 3 less than the row keep the bar inside the row's
        ' grid lines.
        LVProgressBar.Height = ItemRectangle.Height - 3
        LVProgressBar.ProgressValue = Int(ProgressPercentageCurrentFile)
        ' The bar takes the alternate row colour for zero-based even indices (the 1st, 3rd and
        ' later rows) unless the row is painted highlighted. A selected row counts as
        ' unhighlighted when HideSelection is on and the list lacks focus; every other case gets
        ' white.
        If IndexOfItemToDrawProgress Mod 2 = 0 And (Not CurrentItem.Selected Or (CurrentItem.Selected And FilesView.HideSelection And Not FilesView.Focused)) Then
            LVProgressBar.BackColor = FilesView.BacGroundColorListViewOddRows
        Else
            LVProgressBar.BackColor = Color.White
        End If
        LVProgressBar.Refresh()
        LVProgressBar.Visible = True
    End Sub

    ''' <summary>
    ''' Restores the saved geometry when pCurrentOptions holds a positive height, never letting the
    ''' form be shorter than FilesView. Without saved values, the form is centred horizontally just
    ''' below MainForm. For example, MainForm Left 100 and Width 800 with this form 400 wide gives
    ''' Left = 100 + 400 − 200 = 300. All of this is skipped in background processing.
    ''' </summary>
    Private Sub SetProperWindowSizeAndColumnHeaders()
        If Not pCurrentOptions.BackGroundProcessing Then
            If pCurrentOptions.FilesFormHeight > 0 Then
                Me.Top = pCurrentOptions.FilesFormTop
                Me.Left = pCurrentOptions.FilesFormLeft
                Me.Height = Max(pCurrentOptions.FilesFormHeight, FilesView.Height)
                Me.Width = pCurrentOptions.FilesFormWidth
            Else
                If MainForm.WindowState = FormWindowState.Normal Then
                    Me.Left = MainForm.Left + (MainForm.Width / 2) - (Me.Width / 2)
                    Me.Top = MainForm.Top + MainForm.Height
                End If
            End If
            MakeSureWindowIsCompletelyVisibleOnScreen(Me)

            SplitContainer1.SplitterDistance = pCurrentOptions.FilesFormTreeViewWidth
            ' Column widths depend on the view-menu check states, so those menu items must already
            ' be set before this call.
            SetInitialWidthColumnHeaders()
            Me.TreeView1.Visible = pCurrentOptions.ShowFolderTreeFilesForm
            SplitContainer1.Panel1Collapsed = Not pCurrentOptions.ShowFolderTreeFilesForm
            MenuViewOptionsShowTree.Checked = pCurrentOptions.ShowFolderTreeFilesForm
            SetFiltersOnProperPosition()
        End If
        ' Recorded even in background processing, so later width comparisons have a starting
        ' value.
        PrevFilesViewWidth = FilesView.Width
    End Sub

    ''' <summary>
    ''' Saves geometry only for a visible, normal-state form outside background processing, so
    ''' minimized or maximized sizes are never stored. Widths come from the Tags rather than Width,
    ''' so a column hidden with width 0 keeps its last real width. Column 5 is not saved because it
    ''' is fixed at 32.
    ''' </summary>
    Private Sub FillOptions()
        If Not pCurrentOptions.BackGroundProcessing And Me.WindowState = FormWindowState.Normal And Me.Visible Then
            pCurrentOptions.FilesFormTop = Me.Top
            pCurrentOptions.FilesFormLeft = Me.Left
            pCurrentOptions.FilesFormHeight = Me.Height
            pCurrentOptions.FilesFormWidth = Me.Width
            pCurrentOptions.ColumnHeaderWidthFilesForm_Name = CInt(FilesView.Columns(1).Tag)
            pCurrentOptions.ColumnHeaderWidthFilesForm_SourceFolder = CInt(FilesView.Columns(2).Tag)
            pCurrentOptions.ColumnHeaderWidthFilesForm_FileSizeSource = CInt(FilesView.Columns(3).Tag)
            pCurrentOptions.ColumnHeaderWidthFilesForm_FileDateSource = CInt(FilesView.Columns(4).Tag)
            pCurrentOptions.ColumnHeaderWidthFilesForm_TargetFolder = CInt(FilesView.Columns(6).Tag)
            pCurrentOptions.ColumnHeaderWidthFilesForm_FileSizeTarget = CInt(FilesView.Columns(7).Tag)
            pCurrentOptions.ColumnHeaderWidthFilesForm_FileDateTarget = CInt(FilesView.Columns(8).Tag)
            pCurrentOptions.ColumnHeaderWidthFilesForm_Result = CInt(FilesView.Columns(9).Tag)
            pCurrentOptions.ColumnHeaderWidthFilesForm_RuleNumber = CInt(FilesView.Columns(ColumnIndexRuleNumber).Tag)
            pCurrentOptions.FilesFormTreeViewWidth = SplitContainer1.SplitterDistance
        End If
    End Sub

#End Region

#Region "Private Subs and functions"

    ''' <summary>
    ''' Each column's Tag holds its preferred width and Width holds what is shown; a hidden column
    ''' gets Width 0 but keeps its Tag. Column 0 is always zero-width and column 5 always 32.
    ''' </summary>
    Private Sub SetInitialWidthColumnHeaders()
        Dim i As Integer
        For i = 0 To FilesView.Columns.Count - 1
            FilesView.Columns(i).Tag = FilesView.Columns(i).Width
        Next
        FilesView.Columns(0).Tag = 0
        ' A rule-number width of -1 means no widths were saved, so the designer widths copied into
        ' the Tags above stay in use.
        If pCurrentOptions.ColumnHeaderWidthFilesForm_RuleNumber = -1 Then
            FilesView.Columns(5).Tag = 32
        Else
            FilesView.Columns(1).Tag = pCurrentOptions.ColumnHeaderWidthFilesForm_Name
            FilesView.Columns(2).Tag = pCurrentOptions.ColumnHeaderWidthFilesForm_SourceFolder
            FilesView.Columns(3).Tag = pCurrentOptions.ColumnHeaderWidthFilesForm_FileSizeSource
            FilesView.Columns(4).Tag = pCurrentOptions.ColumnHeaderWidthFilesForm_FileDateSource
            FilesView.Columns(5).Tag = 32
            FilesView.Columns(6).Tag = pCurrentOptions.ColumnHeaderWidthFilesForm_TargetFolder
            FilesView.Columns(7).Tag = pCurrentOptions.ColumnHeaderWidthFilesForm_FileSizeTarget
            FilesView.Columns(8).Tag = pCurrentOptions.ColumnHeaderWidthFilesForm_FileDateTarget
            FilesView.Columns(9).Tag = pCurrentOptions.ColumnHeaderWidthFilesForm_Result
            FilesView.Columns(ColumnIndexRuleNumber).Tag = pCurrentOptions.ColumnHeaderWidthFilesForm_RuleNumber
        End If
        FilesView.Columns(0).Width = 0
        FilesView.Columns(1).Width = CInt(FilesView.Columns(1).Tag)
        FilesView.Columns(2).Width = CInt(FilesView.Columns(2).Tag)
        If MenuViewOptionsShowFileSize.Checked Then
            FilesView.Columns(3).Width = CInt(FilesView.Columns(3).Tag)
        Else
            FilesView.Columns(3).Width = 0
        End If
        If MenuViewOptionsShowFileDate.Checked Then
            FilesView.Columns(4).Width = CInt(FilesView.Columns(4).Tag)
        Else
            FilesView.Columns(4).Width = 0
        End If
        FilesView.Columns(5).Width = 32
        FilesView.Columns(6).Width = CInt(FilesView.Columns(6).Tag)
        If MenuViewOptionsShowFileSize.Checked Then
            FilesView.Columns(7).Width = CInt(FilesView.Columns(7).Tag)
        Else
            FilesView.Columns(7).Width = 0
        End If
        If MenuViewOptionsShowFileDate.Checked Then
            FilesView.Columns(8).Width = CInt(FilesView.Columns(8).Tag)
        Else
            FilesView.Columns(8).Width = 0
        End If
        If MenuViewOptionsShowResultMessage.Checked Then
            FilesView.Columns(9).Width = CInt(FilesView.Columns(9).Tag)
        Else
            FilesView.Columns(9).Width = 0
        End If
        If MenuViewOptionsShowRuleNumber.Checked Then
            FilesView.Columns(ColumnIndexRuleNumber).Width = CInt(FilesView.Columns(ColumnIndexRuleNumber).Tag)
        Else
            FilesView.Columns(ColumnIndexRuleNumber).Width = 0
        End If
    End Sub

    ''' <summary>
    ''' Returns a negative value when no row is selected, which every caller checks before indexing
    ''' the arrays.
    ''' </summary>
    Private Function GetSelectedItem(LV As ListView) As Integer
        Return GetSelectedIndexListView(LV)
    End Function

    ''' <summary>
    ''' Runs a menu command only when exactly one row is selected. Item paths are the start folder,
    ''' a backslash, the relative folder plus a backslash only when it is non-empty, and then
    ''' ShortName. For example, C:\A with relative B and f.txt gives C:\A\B\f.txt, and with an empty
    ''' relative folder gives C:\A\f.txt.
    ''' </summary>
    Private Sub HandleRightMouseOptionIfOneSelceted(iAction As String, DoDefaultAction As Boolean)
        Dim SelectedItem As Integer
        Dim CurrentAction As SynchronizationResult
        Dim RelativeFolder As String
        Dim ProcessStartInfo As New ProcessStartInfo
        Dim SourceFileExists, TargetFileExists As Boolean

        If NumberOfSelectedItemsListView(FilesView) = 1 Then
            SelectedItem = GetSelectedItem(FilesView)
            If SelectedItem < 0 Then
                Exit Sub
            End If
            CurrentAction = FoundResultsArray(FoundVisibleResultLinksArray(SelectedItem).PositionOfSyncResultInTotalArray)

            RelativeFolder = CurrentAction.RelativeNameWithoutShortName
            ' The default action is the first enabled item in the order: open source, open target,
            ' explore source, explore target. The enable call must come first because it sets
            ' those Enabled states; if none is enabled, the empty string falls to Case Else and
            ' nothing runs.
            If iAction = "DefaultAction" Then
                EnableDisableDefaultActionsOfFilesViewRightMouseMenu(SourceFileExists, TargetFileExists)
                If OpenSourceFile.Enabled Then
                    iAction = "OpenSourceFile"
                ElseIf OpenTargetFile.Enabled Then
                    iAction = "OpenTargetFile"
                ElseIf ExploreSourceFolder.Enabled Then
                    iAction = "ExploreSourceFolder"
                ElseIf ExploreTargetFolder.Enabled Then
                    iAction = "ExploreTargetFolder"
                Else
                    iAction = ""
                End If
            End If

            ProcessStartInfo.FileName = ""
            ProcessStartInfo.ErrorDialog = True
            Select Case iAction
                Case "OpenSourceFile"
                    If Not CurrentAction.IsFolderAction Then
                        ' The path is wrapped in quotes so spaces survive. Only the start folder
                        ' goes through ConvertToUnicodeName, and a failure to start is swallowed.
                        ProcessStartInfo.FileName = """" & ConvertToUnicodeName(CurrentAction.StartSourceFolder) & "\" & If(RelativeFolder > "", RelativeFolder & "\", "") & CurrentAction.ShortName & """"
                        Try
                            Process.Start(ProcessStartInfo)
                        Catch ex As Exception
                        End Try

                    End If

                Case "ShowSourceItemInExplorer"
                    ' Explorer is asked to select the item, using the short path form of the full
                    ' path.
                    ExecuteCommand("explorer /select, """ & GetShortPathName(CurrentAction.StartSourceFolder & "\" & If(RelativeFolder > "", RelativeFolder & "\", "") & CurrentAction.ShortName) & """")
                Case "ShowTargetItemInExplorer"
                    ExecuteCommand("explorer /select, """ & GetShortPathName(CurrentAction.StartTargetFolder & "\" & If(RelativeFolder > "", RelativeFolder & "\", "") & CurrentAction.ShortName) & """")

                Case "OpenTargetFile"
                    If Not CurrentAction.IsFolderAction Then
                        ProcessStartInfo.FileName = """" & ConvertToUnicodeName(CurrentAction.StartTargetFolder) & "\" & If(RelativeFolder > "", RelativeFolder & "\", "") & CurrentAction.ShortName & """"
                        Try
                            Process.Start(ProcessStartInfo)
                        Catch ex As Exception
                        End Try

                    End If
                Case "ExploreSourceFolder"
                    ' A folder row opens the folder itself and a file row opens its containing
                    ' folder. With an empty relative folder, the file branch ends in a backslash,
                    ' which FolderWithoutSlash removes.
                    If CurrentAction.IsFolderAction Then
                        OpenExplorer(SyncLibrary.FolderWithoutSlash(CurrentAction.StartSourceFolder & "\" & If(RelativeFolder > "", RelativeFolder & "\", "") & CurrentAction.ShortName))
                    Else
                        OpenExplorer(SyncLibrary.FolderWithoutSlash(CurrentAction.StartSourceFolder & "\" & RelativeFolder))
                    End If
                Case "ExploreTargetFolder"
                    If CurrentAction.IsFolderAction Then
                        OpenExplorer(SyncLibrary.FolderWithoutSlash(CurrentAction.StartTargetFolder & "\" & If(RelativeFolder > "", RelativeFolder & "\", "") & CurrentAction.ShortName))
                    Else
                        OpenExplorer(SyncLibrary.FolderWithoutSlash(CurrentAction.StartTargetFolder & "\" & RelativeFolder))
                    End If
                Case Else
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Ignored while processing. Clicking the current sort column flips the order, and clicking
    ''' another column sorts it ascending. Every visible link's SortText is recomputed for the
    ''' clicked column before the link array is sorted and the view redrawn.
    ''' </summary>
    Private Sub FilesView_ColumnClick(sender As Object, e As System.Windows.Forms.ColumnClickEventArgs) Handles FilesView.ColumnClick
        Dim i As Integer
        Dim LVResultLink As ListViewLinkToSyncResult
        Dim PrevResultLink As ListViewLinkToSyncResult
        Dim SelectedItem As Integer

        PrevResultLink = Nothing
        If Not pCurrentlyProcessing Then
            SelectedItem = GetSelectedItem(FilesView)
            ' With nothing selected, the first row is remembered instead, so the view still has a
            ' row to return to after sorting.
            If SelectedItem < 0 And FilesView.Items.Count > 0 Then
                SelectedItem = 0
            End If
            If SelectedItem >= 0 Then
                ' The copy is taken before SortText is overwritten, so SetFirstSelectedRow
                ' receives the row as it was before the sort.
                PrevResultLink = FoundVisibleResultLinksArray(SelectedItem).Clone()
            End If
            If FilesViewSortByColumnIndex = e.Column Then
                If FilesViewSortingOrder = SortOrder.Ascending Then
                    FilesViewSortingOrder = SortOrder.Descending
                Else
                    FilesViewSortingOrder = SortOrder.Ascending
                End If
            Else
                FilesViewSortingOrder = SortOrder.Ascending
                FilesViewSortByColumnIndex = e.Column
            End If

            For i = 0 To FoundVisibleResultLinksArray.Count - 1
                LVResultLink = FoundVisibleResultLinksArray(i)
                LVResultLink.SortText = DetermineSortText(e.Column, FoundResultsArray(LVResultLink.PositionOfSyncResultInTotalArray))
            Next
            FoundVisibleResultLinksArray.Sort()
            FilesView.Refresh()
            ' The header images are refreshed after FilesViewSortByColumnIndex and
            ' FilesViewSortingOrder are updated, so they match the new state.
            SetOrderImagesForAllColumns()
            SetFirstSelectedRow(PrevResultLink, True)
        End If
    End Sub

    ''' <summary>
    ''' While processing, collapsing a non-root node discards its children and leaves one
    ''' placeholder child, so the node still shows as expandable. BeforeExpand rebuilds the real
    ''' children when it is opened again.
    ''' </summary>
    Private Sub TreeView1_AfterCollapse(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterCollapse
        If e.Node.Level > 0 And pCurrentlyProcessing Then
            e.Node.Nodes.Clear()
            e.Node.Nodes.Add(e.Node.FullPath & "\<DummyNode>", "<Dummy Node>", -1, -1)
        End If
    End Sub

    ''' <summary>
    ''' Non-root nodes fill their children when expanded; the second argument is False while
    ''' BusyWithExpandAll is set.
    ''' </summary>
    Private Sub TreeView1_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles TreeView1.BeforeExpand
        If e.Node.Level > 0 Then
            AddAllChildsForParent(e.Node, Not BusyWithExpandAll)
        End If
    End Sub

#End Region


End Class

' Owner-draws a virtual list of synchronization results, builds a sorted collection of the checked
' rules, asks the user before a run, and sets up this form's localized labels and right-click
' menu. Both the icon drawing and the context-menu routine turn a visible row index into a result
' by looking it up in FoundVisibleResultLinksArray and then reading FoundResultsArray at the
' position it holds. FilesForm_Load runs first: it creates the subclassers from the control
' handles, applies the saved view options and then calls SetLanguageDependentLabels and
' SetProperWindowSizeAndColumnHeaders. FilesForm_Shown later removes the image list that Load
' assigned.
Imports System.ComponentModel
Imports System.Runtime.InteropServices.ComTypes
Imports Microsoft.Win32
Imports Microsoft.Win32.SafeHandles
Imports SyncFolders.General

Partial Public Class FilesForm
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Assigned in FilesForm_Load once FilesView has a window handle; WithEvents lets other
    ''' handlers of this class react to the messages it intercepts on the list.
    ''' </summary>
    Private WithEvents LVSubClasser As SubClassing           'Constructor needs windows handle

#Region "FilesView"
    ''' <summary>
    ''' Runs for every cell of the owner-drawn list. Only the name column and the action-icon column
    ''' get custom drawing here; other columns are left alone by this handler. e.ItemIndex is a
    ''' position among the visible rows, not in the full result array.
    ''' </summary>
    Private Sub FilesView_DrawSubItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawListViewSubItemEventArgs) Handles FilesView.DrawSubItem
        If e.ColumnIndex = ColumnIndexName Then
            ' Called on each paint of any row's name cell, not only the row that is currently
            ' being processed.
            DrawProgressBarForListViewItem()
        End If

        If e.ColumnIndex = ColumnIndexActionIcon Then
            Dim ButtonBounds As Rectangle
            Dim Icon As Icon = Nothing
            Dim CurrentResult As New SynchronizationResult
            ' Translates the visible row into the full result array, so filtered-out results never
            ' shift which result a row shows.
            CurrentResult = FoundResultsArray(FoundVisibleResultLinksArray(e.ItemIndex).PositionOfSyncResultInTotalArray)
            If e.ColumnIndex = ColumnIndexActionIcon Then
                ' All six conflict kinds share one icon; every other action gets its own
                ' direction-specific image.
                Select Case CurrentResult.SyncAction
                    Case SynchronizationResult.SYNC_RESULT_ACTION.ConflictJunctionDifference
                        Icon = My.Resources.Sync_Result_Conflict
                    Case SynchronizationResult.SYNC_RESULT_ACTION.ConflictBothFilesAdded
                        Icon = My.Resources.Sync_Result_Conflict
                    Case SynchronizationResult.SYNC_RESULT_ACTION.ConflictBothFilesChanged
                        Icon = My.Resources.Sync_Result_Conflict
                    Case SynchronizationResult.SYNC_RESULT_ACTION.ConflictSourceChangedTargetDeletedOrRenamed
                        Icon = My.Resources.Sync_Result_Conflict
                    Case SynchronizationResult.SYNC_RESULT_ACTION.ConflictSourceDeletedOrRenamedTargetChanged
                        Icon = My.Resources.Sync_Result_Conflict
                    Case SynchronizationResult.SYNC_RESULT_ACTION.ConflictTargetNewerThanSource
                        Icon = My.Resources.Sync_Result_Conflict
                    Case SynchronizationResult.SYNC_RESULT_ACTION.CreateSourceFile
                        Icon = My.Resources.Sync_Result_Right_Left_New
                    Case SynchronizationResult.SYNC_RESULT_ACTION.CreateSourceFileWithMove
                        Icon = My.Resources.Sync_Result_Right_Left_New_With_Move
                    Case SynchronizationResult.SYNC_RESULT_ACTION.CreateSourceFolder
                        Icon = My.Resources.Sync_Result_Add_Source_Folder
                    Case SynchronizationResult.SYNC_RESULT_ACTION.CreateTargetFile
                        Icon = My.Resources.Sync_Result_Left_Right_New
                    Case SynchronizationResult.SYNC_RESULT_ACTION.CreateTargetFileWithMove
                        Icon = My.Resources.Sync_Result_Left_Right_New_With_Move
                    Case SynchronizationResult.SYNC_RESULT_ACTION.CreateTargetFolder
                        Icon = My.Resources.Sync_Result_Add_Target_Folder
                    Case SynchronizationResult.SYNC_RESULT_ACTION.DeleteSourceFile
                        Icon = My.Resources.Sync_Result_Delete_Source_File
                    Case SynchronizationResult.SYNC_RESULT_ACTION.DeleteSourceFileWithMove
                        Icon = My.Resources.Sync_Result_Delete_Source_File_With_Move
                    Case SynchronizationResult.SYNC_RESULT_ACTION.DeleteSourceFolder
                        Icon = My.Resources.Sync_Result_Delete_Source_Folder
                    Case SynchronizationResult.SYNC_RESULT_ACTION.DeleteTargetFile
                        Icon = My.Resources.Sync_Result_Delete_Target_File
                    Case SynchronizationResult.SYNC_RESULT_ACTION.DeleteTargetFileWithMove
                        Icon = My.Resources.Sync_Result_Delete_Target_File_With_Move
                    Case SynchronizationResult.SYNC_RESULT_ACTION.DeleteTargetFolder
                        Icon = My.Resources.Sync_Result_Delete_Target_Folder
                    Case SynchronizationResult.SYNC_RESULT_ACTION.SyncFileFromSourceToTarget
                        Icon = My.Resources.Sync_Result_Left_Right_Overwrite
                    Case SynchronizationResult.SYNC_RESULT_ACTION.SyncFileFromTargetToSource
                        Icon = My.Resources.Sync_Result_Right_Left_Overwrite
                    Case SynchronizationResult.SYNC_RESULT_ACTION.NoAction
                        Icon = My.Resources.Sync_Result_No_Action
                End Select
            End If

            ButtonBounds = New Rectangle(e.Bounds.X, e.Bounds.Y, e.Bounds.Width, e.Bounds.Height)

            If e.ColumnIndex = ColumnIndexActionIcon Then
                ' The icon sits 8 pixels in from the left and is centred vertically. For a cell 18
                ' high with a 16 high icon: (18 - 16) / 2 = 1, plus 0.1 is 1.1, which rounds to 1.
                ' With a 17 high cell the half pixel becomes 0.6 and rounds to 1, where
                ' Math.Round(0.5) alone would round to 0 under banker's rounding.
                e.Graphics.DrawIcon(Icon, ButtonBounds.X + 8, CInt(ButtonBounds.Y + Math.Round(0.1 + (ButtonBounds.Height - Icon.Height) / 2, 0)))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Column headers are left to the system drawing, because only the cells need custom painting.
    ''' </summary>
    Private Sub FilesView_DrawColumnHeader(sender As Object, e As DrawListViewColumnHeaderEventArgs) Handles FilesView.DrawColumnHeader
        e.DrawDefault = True
    End Sub
#End Region

#Region "Rules - do synchronization"
    ''' <summary>
    ''' Rebuilds RulesCollection from the checked rules of the given view, sorted ascending by the
    ''' text of subitem 1, using an insertion sort into a one-based VB Collection. The comparison is
    ''' on strings, so "10" sorts before "9". Each entry is keyed by RuleLabel plus that text.
    ''' Collection.Add raises an error on a repeated key, so the checked rules must have distinct
    ''' subitem 1 texts.
    ''' </summary>
    Private Sub FillRulesRulesCollectionAscending(ByVal iRulesView As System.Windows.Forms.ListView)
        Dim Find As Integer
        Dim RuleIndex As Integer
        Dim NewItem, SearchItem As System.Windows.Forms.ListViewItem
        Dim Added As Boolean

        RulesCollection.Clear()
        For RuleIndex = 0 To iRulesView.Items.Count - 1
            If iRulesView.Items(RuleIndex).Checked Then
                NewItem = New System.Windows.Forms.ListViewItem()
                NewItem = MainForm.CloneRule(iRulesView.Items(RuleIndex))
                Added = False
                ' Scans the existing entries in order and inserts the new rule before the first
                ' one with a larger text. With an empty collection the loop body never runs.
                For Find = 1 To RulesCollection.Count
                    SearchItem = CType(RulesCollection.Item(Find), System.Windows.Forms.ListViewItem)
                    If NewItem.SubItems(1).Text < SearchItem.SubItems(1).Text Then
                        ' The third argument of Collection.Add is the Before position, so the new
                        ' item takes index Find and the larger entries move up by one.
                        RulesCollection.Add(NewItem, RuleLabel & " " & NewItem.SubItems(1).Text, Find)
                        Added = True
                        Exit For
                    End If
                Next Find
                ' Reached when no larger entry exists, including the first rule, so the rule is
                ' appended at the end.
                If Not Added Then RulesCollection.Add(NewItem, RuleLabel & " " & NewItem.SubItems(1).Text)
            End If
        Next RuleIndex
    End Sub

    ''' <summary>
    ''' Returns True when synchronization may go ahead.
    ''' </summary>
    Private Function UserGivesPermissionToSynchronize(ByVal iRulesView As System.Windows.Forms.ListView, ByVal FileNameRules As String) As Boolean
        UserGivesPermissionToSynchronize = False

        ' A QuestionOnSynchronization value of zero turns the confirmation off completely.
        If SyncOptions.pCurrentOptions.QuestionOnSynchronization <> 0 Then
            ' Shows the stronger exclamation warning only when the rule definition changed since
            ' the last action, the rules file is the same one used last time, and the last run was
            ' a simulation. In every other case the user gets the ordinary yes/no question.
            If RuleDefinitionHasChangedSinceLastAction And FileNameRules = LastFileNameRules And CurrentSimulateOnly Then
                If MessageBoxEx.MsgBoxEx(GetResourceString("Question0011"), MsgBoxStyle.YesNo Or MsgBoxStyle.Exclamation, Nothing) = MsgBoxResult.Yes Then UserGivesPermissionToSynchronize = True
            ElseIf MessageBoxEx.MsgBoxEx(GetResourceString("Question0010"), MsgBoxStyle.YesNo Or MsgBoxStyle.Question, Nothing) = MsgBoxResult.Yes Then
                UserGivesPermissionToSynchronize = True
            End If
        Else
            UserGivesPermissionToSynchronize = True
        End If
    End Function
#End Region

#Region "Form"
    Private Sub FilesForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LVProgressBar.Visible = False
        ' The progress text uses the list's font family at a fixed size of 8.
        LVProgressBar.ProgressTextFont = New System.Drawing.Font(FilesView.Font.FontFamily, 8)
        ' Adding the progress bar as a child of FilesView makes it draw inside the list area; it
        ' stays hidden until progress has to be shown.
        Me.FilesView.Controls.Add(LVProgressBar)

        ' Zero means the header height has not been measured yet, so it is measured only once and
        ' then reused.
        If ListviewHeaderHeight = 0 Then
            ListviewHeaderHeight = GetListviewHeaderHeight(Me.FilesView)    'This procedure works only if the list contains items, including empty ones. If the listview does not contain any items, the height of the header will be zero.
        End If

        'Initialize menu items
        MenuViewOptionsShowFileSize.Checked = SyncOptions.pCurrentOptions.ShowColumnFileSizeFilesForm
        MenuViewOptionsShowFileDate.Checked = SyncOptions.pCurrentOptions.ShowColumnFileDateFilesForm
        MenuViewOptionsShowResultMessage.Checked = SyncOptions.pCurrentOptions.ShowColumnResultMessageFilesForm
        MenuViewOptionsShowRuleNumber.Checked = SyncOptions.pCurrentOptions.ShowColumnRuleNumberFilesForm
        MenuViewOptionsKeepLastVisible.Checked = SyncOptions.pCurrentOptions.KeepLastFileFolderVisibleFilesForm
        Me.FilesView.SmallImageList = New ImageList
        ' 16 by 18 pixel images; FilesForm_Shown removes this list again once the form is on
        ' screen.
        Me.FilesView.SmallImageList.ImageSize = New Size(16, 18)

        ' False because this is the first labelling, not a language switch: the progress message
        ' is not re-translated from its Tag and the filters are not repositioned.
        Call SetLanguageDependentLabels(False)
        Call SetProperWindowSizeAndColumnHeaders()

        'Hide description window when Shift + F1 is hit
        LVSubClasser = New SubClassing(FilesView.Handle)    'Handle shift F1
        ' Subclassing starts only after the handle exists; the same is done for the tree view just
        ' below.
        LVSubClasser.SubClass = True

        TreeViewSubClasser = New SubClassing(TreeView1.Handle)    'Handle shift F1
        TreeViewSubClasser.SubClass = True

        Me.Icon = MainForm.Icon      'Provide the proper icon for this window
        SelectedIndexChangedTimer.Enabled = False
        ' The timer is created off and with a 25 ms interval; other handlers start it when the
        ' selection changes.
        SelectedIndexChangedTimer.Interval = 25
        Call SetImagesOfContextMenu()
    End Sub

    ''' <summary>
    ''' Drops the image list assigned in FilesForm_Load, after the form has been shown with it.
    ''' </summary>
    Private Sub FilesForm_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        If Not IsNothing(Me.FilesView.SmallImageList) Then
            Me.FilesView.SmallImageList = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Also called after a language switch, with CausedByLanguageSwitch True. The window title says
    ''' "to sync" before any scan or for a simulation, and "synced" only after a real run.
    ''' </summary>
    Public Sub SetLanguageDependentLabels(ByVal CausedByLanguageSwitch As Boolean)
        If Not AnyScanOrSyncStarted Then
            Me.Text = GetResourceString("LabelFilesAndFoldersToSync")
            ' The "not yet started" message is set only while nothing has started, so a running or
            ' finished status is not overwritten.
            ToolStripProgressMessage.Text = GetResourceString("LabelNotYetStarted")
        ElseIf CurrentSimulateOnly Then
            Me.Text = GetResourceString("LabelFilesAndFoldersToSync")
        Else
            Me.Text = GetResourceString("LabelFilesAndFoldersSynced")
        End If
        If CausedByLanguageSwitch Then
            ' The Tag holds the resource key of the current progress message, so the message can
            ' be translated again without knowing how it was produced.
            If Not IsNothing(ToolStripProgressMessage.Tag) AndAlso ToolStripProgressMessage.Tag.ToString > "" Then ToolStripProgressMessage.Text = GetResourceString(ToolStripProgressMessage.Tag.ToString)
            SetFiltersOnProperPosition()
        End If
        ' The item counter is refreshed from VirtualListSize, because the virtual list keeps no
        ' item objects of its own.
        Call FillToolStripNumberOfItems(Me.FilesView.VirtualListSize)
        ' Columns 0 and 5 get no caption. The other columns use fixed indexes, except the rule
        ' column, which uses ColumnIndexRuleNumber.
        Me.FilesView.Columns(0).Text = ""
        Me.FilesView.Columns(1).Text = GetResourceString("LabelName")
        Me.FilesView.Columns(2).Text = GetResourceString("LabelRelativeSourceFolder")
        Me.FilesView.Columns(3).Text = GetResourceString("LabelSize")
        Me.FilesView.Columns(4).Text = GetResourceString("LabelDate")
        Me.FilesView.Columns(5).Text = ""
        Me.FilesView.Columns(6).Text = GetResourceString("LabelRelativeTargetFolder")
        Me.FilesView.Columns(7).Text = GetResourceString("LabelSize")
        Me.FilesView.Columns(8).Text = GetResourceString("LabelDate")
        Me.FilesView.Columns(9).Text = GetResourceString("LabelResult")
        Me.FilesView.Columns(ColumnIndexRuleNumber).Text = RuleLabel
        Me.CloseFormOK.Text = GetResourceString("LabelClose")
        Call HandleLabelOfSyncButton()

        Me.ViewOptions.Text = GetResourceString("LabelView")

        'Determine longest text, add button padding and compare to width
        Dim DesiredWidth As Integer = 80
        ' The three buttons share one width: the widest of four captions, and never less than 80
        ' pixels. Stop and Synchronize are both measured because the sync button switches between
        ' them.
        DesiredWidth = System.Math.Max(TextRenderer.MeasureText(GetResourceString("LabelClose"), Me.CloseFormOK.Font).Width, DesiredWidth)
        DesiredWidth = System.Math.Max(TextRenderer.MeasureText(GetResourceString("LabelView"), Me.CloseFormOK.Font).Width, DesiredWidth)
        DesiredWidth = System.Math.Max(TextRenderer.MeasureText(GetResourceString("LabelStop"), Me.CloseFormOK.Font).Width, DesiredWidth)
        DesiredWidth = System.Math.Max(TextRenderer.MeasureText(GetResourceString("LabelSynchronize"), Me.CloseFormOK.Font).Width, DesiredWidth)
        ' Adds left plus right padding twice and 12 more pixels. For a widest caption of 70, the
        ' minimum of 80 applies; with padding 3 on each side the width becomes 80 + 12 + 12 = 104.
        DesiredWidth = DesiredWidth + 2 * Me.CloseFormOK.Padding.Size.Width + 12
        Dim Delta As Integer = DesiredWidth - Me.CloseFormOK.Width
        Me.CloseFormOK.Width = DesiredWidth
        Me.ComSynchronize.Width = DesiredWidth
        Me.ViewOptions.Width = DesiredWidth
        ' Moving the Close button left by Delta keeps its right edge where it was. For example,
        ' going from 75 to 104 wide shifts it 29 pixels left.
        Me.CloseFormOK.Location = New Point(Me.CloseFormOK.Location.X - Delta, Me.CloseFormOK.Location.Y)
        ' The Synchronize and View buttons are then laid out right to left, each 5 pixels to the
        ' left of the previous one.
        Me.ComSynchronize.Location = New Point(Me.CloseFormOK.Location.X - Me.ComSynchronize.Width - 5, Me.ComSynchronize.Location.Y)
        Me.ViewOptions.Location = New Point(Me.ComSynchronize.Location.X - Me.ViewOptions.Width - 5, Me.ViewOptions.Location.Y)

        MenuViewOptionsShowFileSize.Text = GetResourceString("LabelShowFileSize")
        MenuViewOptionsShowFileDate.Text = GetResourceString("LabelShowFileDate")
        MenuViewOptionsShowTree.Text = GetResourceString("LabelShowFolderTree")
        MenuViewOptionsShowResultMessage.Text = GetResourceString("LabelShowResultMessage")
        MenuViewOptionsShowRuleNumber.Text = GetResourceString("LabelShowRule")
        MenuViewOptionsKeepLastVisible.Text = GetResourceString("LabelKeepLatesFileFolderVisible")

        Me.OpenSourceFile.Text = GetResourceString("LabelOpenSourceFile")
        Me.OpenTargetFile.Text = GetResourceString("LabelOpenTargetFile")
        Me.ExploreSourceFolder.Text = GetResourceString("LabelExploreSourceFolder")
        Me.ExploreTargetFolder.Text = GetResourceString("LabelExploreTargetFolder")

        LabelFilters.Text = GetResourceString("LabelFilters") & ":"
    End Sub

    ''' <summary>
    ''' Each entry's text depends on its Visible state, so visibility must be set before this runs;
    ''' hidden entries get an empty text.
    ''' </summary>
    Private Sub SetLanguageDependentLabelsContextMenu()
        'Context menu
        Me.SyncFileFromSourceToTarget.Text = CType(IIf(Me.SyncFileFromSourceToTarget.Visible, GetResourceString("LabelActionFoundItemSyncFileToTarget"), ""), String)
        Me.SyncFileFromTargetToSource.Text = CType(IIf(Me.SyncFileFromTargetToSource.Visible, GetResourceString("LabelActionFoundItemSyncFileToSource"), ""), String)
        Me.CreateSourceFile.Text = CType(IIf(Me.CreateSourceFile.Visible, GetResourceString("LabelActionFoundItemCreateFileInSource"), ""), String)
        Me.CreateSourceFileWithMove.Text = CType(IIf(Me.CreateSourceFileWithMove.Visible, GetResourceString("LabelActionFoundItemSyncFileByMovingSourceFile"), ""), String)
        Me.CreateTargetFile.Text = CType(IIf(Me.CreateTargetFile.Visible, GetResourceString("LabelActionFoundItemCreateFileInTarget"), ""), String)
        Me.CreateTargetFileWithMove.Text = CType(IIf(Me.CreateTargetFileWithMove.Visible, GetResourceString("LabelActionFoundItemSyncFileByMovingTargetFile"), ""), String)
        Me.NoAction.Text = CType(IIf(Me.NoAction.Visible, GetResourceString("LabelActionFoundItemNoAction"), ""), String)
        Me.DeleteSourceFile.Text = CType(IIf(Me.DeleteSourceFile.Visible, GetResourceString("LabelActionFoundItemDeleteFileFromSource"), ""), String)
        Me.DeleteSourceFileWithMove.Text = CType(IIf(Me.DeleteSourceFileWithMove.Visible, GetResourceString("LabelActionFoundItemMoveSourceFile"), ""), String)
        Me.DeleteTargetFile.Text = CType(IIf(Me.DeleteTargetFile.Visible, GetResourceString("LabelActionFoundItemDeleteFileFromTarget"), ""), String)
        Me.DeleteTargetFileWithMove.Text = CType(IIf(Me.DeleteTargetFileWithMove.Visible, GetResourceString("LabelActionFoundItemMoveTargetFile"), ""), String)
        Me.DeleteSourceFolder.Text = CType(IIf(Me.DeleteSourceFolder.Visible, GetResourceString("LabelActionFoundItemDeleteFolderFromSource"), ""), String)
        Me.DeleteTargetFolder.Text = CType(IIf(Me.DeleteTargetFolder.Visible, GetResourceString("LabelActionFoundItemDeleteFolderFromTarget"), ""), String)
        Me.CreateSourceFolder.Text = CType(IIf(Me.CreateSourceFolder.Visible, GetResourceString("LabelActionFoundItemCreateFolderInSource"), ""), String)
        Me.CreateTargetFolder.Text = CType(IIf(Me.CreateTargetFolder.Visible, GetResourceString("LabelActionFoundItemCreateFolderInTarget"), ""), String)

        Me.ActionLastScan.Text = CType(IIf(Me.ActionLastScan.Visible, GetResourceString("LabelActionLastScan"), ""), String)
    End Sub

    ''' <summary>
    ''' While processing, the same button serves to stop the run.
    ''' </summary>
    Private Sub HandleLabelOfSyncButton()
        If pCurrentlyProcessing Then
            ComSynchronize.Text = GetResourceString("LabelStop")
        Else
            ComSynchronize.Text = GetResourceString("LabelSynchronize")
        End If
    End Sub

    ''' <summary>
    ''' Sets both ByRef flags to whether the selected result's source and target files exist, and
    ''' adapts the open, explore and show-in-explorer entries. Everything is reset to disabled and
    ''' False first, so every early exit leaves the menu entries disabled.
    ''' </summary>
    Private Sub EnableDisableDefaultActionsOfFilesViewRightMouseMenu(ByRef SourceFileExists As Boolean, ByRef TargetFileExists As Boolean)
        Dim ZeroBasedPos As Integer
        Dim CurrentResult As SynchronizationResult
        Dim SourceFolderItem, SourceItem, TargetFolderItem, TargetItem, RelativeSubfolderAction As String

        SourceFileExists = False
        TargetFileExists = False
        OpenSourceFile.Enabled = False
        OpenTargetFile.Enabled = False
        ExploreSourceFolder.Enabled = False
        ExploreTargetFolder.Enabled = False

        ZeroBasedPos = GetSelectedItem(FilesView)
        ' A negative position means nothing is selected.
        If ZeroBasedPos < 0 Then Exit Sub

        ' With more than one row selected, the entries that apply to a single item are hidden, and
        ' the method returns with both flags False.
        If NumberOfSelectedItemsListView(FilesView) > 1 Then
            ToolStripSeparatorAfterActions.Visible = False
            OpenSourceFile.Visible = False
            OpenTargetFile.Visible = False
            ToolStripSeparatorAfterOpenFileOptions.Visible = False
            ExploreSourceFolder.Visible = False
            ExploreTargetFolder.Visible = False
            ToolStripSeparatorAfterShowFileInExplorerOptions.Visible = False
            ShowSourceItemInExplorer.Visible = False
            ShowTargetItemInExplorer.Visible = False
            Exit Sub
        Else
            ToolStripSeparatorAfterActions.Visible = True
            OpenSourceFile.Visible = True
            OpenTargetFile.Visible = True
            ToolStripSeparatorAfterOpenFileOptions.Visible = True
            ExploreSourceFolder.Visible = True
            ExploreTargetFolder.Visible = True
            ToolStripSeparatorAfterShowFileInExplorerOptions.Visible = True
            ShowSourceItemInExplorer.Visible = True
            ShowTargetItemInExplorer.Visible = True
        End If

        CurrentResult = FoundResultsArray(FoundVisibleResultLinksArray(ZeroBasedPos).PositionOfSyncResultInTotalArray)
        RelativeSubfolderAction = CurrentResult.RelativeNameWithoutShortName
        ' Source and target paths are built from each side's start folder plus the same relative
        ' subfolder.
        SourceFolderItem = FolderWithoutSlash(CurrentResult.StartSourceFolder & "\" & RelativeSubfolderAction)
        ' Folder results have no file path; their folder is the parent folder plus ShortName, as
        ' checked further below.
        If Not CurrentResult.IsFolderAction Then
            SourceItem = SourceFolderItem & "\" & CurrentResult.ShortName
        Else
            SourceItem = ""
        End If
        TargetFolderItem = FolderWithoutSlash(CurrentResult.StartTargetFolder & "\" & RelativeSubfolderAction)
        If Not CurrentResult.IsFolderAction Then
            TargetItem = TargetFolderItem & "\" & CurrentResult.ShortName
        Else
            TargetItem = ""
        End If

        If CurrentResult.IsFolderAction Then
            OpenSourceFile.Visible = False
            OpenTargetFile.Visible = False
            ToolStripSeparatorAfterOpenFileOptions.Visible = False

            ' For folder results, exploring is enabled only when that folder itself exists on the
            ' given side.
            ExploreSourceFolder.Enabled = FolderExists(FolderWithSlash(SourceFolderItem) & CurrentResult.ShortName)
            ExploreTargetFolder.Enabled = FolderExists(FolderWithSlash(TargetFolderItem) & CurrentResult.ShortName)
            ShowSourceItemInExplorer.Enabled = ExploreSourceFolder.Enabled
            ShowTargetItemInExplorer.Enabled = ExploreTargetFolder.Enabled

            ShowSourceItemInExplorer.Text = GetResourceString("LabelShowSourceFolderInExplorer")
            ShowTargetItemInExplorer.Text = GetResourceString("LabelShowTargetFolderInExplorer")
        Else
            ' The length check skips the file lookup when no file path was built.
            SourceFileExists = Len(SourceItem) > 0 AndAlso FileExists(SourceItem)
            TargetFileExists = Len(TargetItem) > 0 AndAlso FileExists(TargetItem)

            OpenSourceFile.Visible = True
            OpenTargetFile.Visible = True
            ToolStripSeparatorAfterOpenFileOptions.Visible = True

            ' For file results, exploring needs only the containing folder, while showing the item
            ' needs the file itself.
            ExploreSourceFolder.Enabled = FolderExists(SourceFolderItem)
            ExploreTargetFolder.Enabled = FolderExists(TargetFolderItem)
            ShowSourceItemInExplorer.Enabled = SourceFileExists
            ShowTargetItemInExplorer.Enabled = TargetFileExists

            ShowSourceItemInExplorer.Text = GetResourceString("LabelShowSourceFileInExplorer")
            ShowTargetItemInExplorer.Text = GetResourceString("LabelShowTargetFileInExplorer")
        End If

        ' For folder results both flags are still False here, so the open entries are disabled as
        ' well as hidden.
        OpenSourceFile.Enabled = SourceFileExists
        OpenTargetFile.Enabled = TargetFileExists
    End Sub
#End Region
End Class

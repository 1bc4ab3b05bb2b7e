' Handles the main form's timer ticks, keyboard shortcuts and some toolbar and menu actions, and
' keeps an undo/redo history for the Rules list view. The history works by snapshots. Each rule
' edit that reaches HandleChangesDoneProperties appends a full copy of the list to AllChanges, and
' AllChangesActualPosition marks which copy is on screen. Undo and redo move that index and
' rebuild the list from the stored copy. Bulk edits clear LogUserActionForUndo first so their
' intermediate changes are not recorded, then set it back so the whole edit is recorded once.
Imports System.Runtime.InteropServices
Imports System.Threading.Thread
Imports System.IO
Imports SyncFolders.General.GeneralLibrary

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    Public Const DefaultTabSizeWidth As Integer = 100
    Public Const DefaultButtonWidth As Integer = 80
    Private Const MinimumVisibleColumnWidth As Integer = 10
    ''' <summary>
    ''' Holds the rules file path. It is shown without its path in the start-up notice and is passed
    ''' to FilesForm when a background run starts.
    ''' </summary>
    Friend CurrentFileNameRules As String

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer


    Private Sub MainFormSubClassing_CallBackProc(ByRef m As Message, ByRef Cancel As Boolean) Handles MainFormSubClassing.CallBackProc
        ' Activation for a second starting instance is not done here. It is deferred to
        ' ActivateSFTimer, which fires after 40 ms and stops itself on its first tick.
        If m.Msg = NativeMethods.SHOW_ME_BECAUSE_ANOTHER_INSTANCE_STARTED Then
            ActivateSFTimer.Interval = 40
            ActivateSFTimer.Start()
        End If

        If m.Msg = 274 AndAlso m.WParam <> New IntPtr(61728) AndAlso m.WParam <> New IntPtr(61488) Then
        End If
    End Sub

    ''' <summary>
    ''' Runs a scan when StartMode is StartScan and a synchronization when it is
    ''' StartSynchronization. For any other mode it returns at once and leaves the timer enabled.
    ''' </summary>
    Private Sub SynchronizeDirectlyTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SynchronizeDirectlyTimer.Tick
        Dim Scanning As Boolean
        If StartMode = START_MODE.StartScan Then
            Scanning = True
        ElseIf StartMode = START_MODE.StartSynchronization Then
            Scanning = False
        Else
            Exit Sub
        End If

        ' The timer is disabled before any work. Otherwise the message pumping below could deliver
        ' another tick and start a second run.
        SynchronizeDirectlyTimer.Enabled = False
        InitializeTaskBarNotifier(TaskbarNotifier1, False, False)

        ' With rules present, background mode announces the run and hands it to FilesForm, while
        ' foreground mode calls StartProcessing. With an empty list, background mode goes to
        ' CloseSyncFoldersAfterBackgroundProcessing and foreground mode only shows a warning.
        If Rules.Items.Count > 0 Then
            If pCurrentOptions.BackGroundProcessing Then
                If Scanning Then
                    ' The file name is passed through FileOrFolderWithoutPath and wrapped in
                    ' single quotes before it goes into the resource text. The same text is reused
                    ' for the popup.
                    TrayIcon.BalloonTipText = GetResourceString("Message0029_1", "'" & FileOrFolderWithoutPath(CurrentFileNameRules) & "'", Nothing, Nothing)
                Else
                    TrayIcon.BalloonTipText = GetResourceString("Message0029_2", "'" & FileOrFolderWithoutPath(CurrentFileNameRules) & "'", Nothing, Nothing)
                End If

                If pCurrentOptions.ShowAlertMessages <> 0 Then
                    TaskbarNotifier1.ShowPopUp("SyncFolders", TrayIcon.BalloonTipText, 6000, 1000, 1000, TaskBarNotifier.TYPE_OF_POPUP.AppearingFromBottom)
                    ' Block until the popup has hidden itself, pumping messages so it can animate
                    ' and close. Each pass sleeps 10 ms.
                    While TaskbarNotifier1.Visible
                        Application.DoEvents()
                        Sleep(10)
                    End While
                End If

                If pCurrentOptions.BackGroundProcessing Then
                    ' The Scanning flag decides whether FilesForm scans or synchronizes with the
                    ' current Rules list and rules file.
                    FilesForm.StartScanProcess(Rules, CurrentFileNameRules, Scanning, 0, 0, False)
                End If
            Else
                StartProcessing(Scanning)
            End If
        Else
            If pCurrentOptions.BackGroundProcessing Then
                CloseSyncFoldersAfterBackgroundProcessing(0, 0, 0, False, Scanning)
            Else
                MsgBoxEx(GetResourceString("Message0001", Nothing, Nothing, Nothing), MsgBoxStyle.Exclamation, Nothing)
            End If
        End If

        Win32API.LockSetForegroundWindow(2)
    End Sub

    Private Sub ActivateSFTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ActivateSFTimer.Tick
        'wait a little bit in order to let the focus settle before setting it to 'SyncFolders'
        ActivateSFTimer.Stop()

        ActivateSyncFolders(True)
    End Sub

    Private Sub MainForm_ResizeEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ResizeEnd
        SaveFormSizeAndColumnHeaders()
    End Sub
    Private Sub ToolStripColoring_Click(sender As Object, e As EventArgs) Handles ToolStripRuleColoring.Click
        Dim ColorsChanged As Boolean
        Dim ColoringForm As New RulesColoringForm
        Dim OldUseBackColorOfSyncFolders As Boolean = Rules.UseItemBackColorsOfSyncFolders
        Dim RuleToEdit As ListViewItem
        Dim Item As ListViewItem
        ColorsChanged = False
        LogUserActionForUndo = False
        ColoringForm.UseSyncFoldersColorsForRules = Rules.UseItemBackColorsOfSyncFolders
        ' Only acts when a rule is selected. The dialog starts from the first selected rule's
        ' colors, which are stored as hex text in SubItems 48 (background) and 49 (text).
        If Rules.SelectedItems.Count > 0 Then
            RuleToEdit = Rules.SelectedItems(0)
            ColoringForm.RulesBackgroundColor = HexToColor(RuleToEdit.SubItems(48).Text)
            ColoringForm.RulesTextColor = HexToColor(RuleToEdit.SubItems(49).Text)
            ColoringForm.StartPosition = FormStartPosition.CenterParent
            If ColoringForm.ShowDialog = DialogResult.OK Then
                Rules.UseItemBackColorsOfSyncFolders = ColoringForm.UseSyncFoldersColorsForRules
                ' The fore-color flag always follows the back-color flag, so both switch together.
                Rules.UseItemForeColorsOfSyncFolders = Rules.UseItemBackColorsOfSyncFolders
                Rules.Refresh()
                If OldUseBackColorOfSyncFolders <> Rules.UseItemBackColorsOfSyncFolders Then ColorsChanged = True
                For Each Item In Rules.SelectedItems
                    ' Every selected rule gets the chosen colors, not just the first. Only rules
                    ' whose colors actually differ are rewritten and counted as a change.
                    If Item.ForeColor <> ColoringForm.RulesTextColor Or Item.BackColor <> ColoringForm.RulesBackgroundColor Then
                        SetColorsOfOneRule(Item, ColoringForm.RulesTextColor, ColoringForm.RulesBackgroundColor)
                        ColorsChanged = True
                    End If
                Next

            End If
        End If
        ' Logging is restored before HandleChangesDoneProperties so the dialog's edits form a
        ' single undo step. If nothing changed, no step is added.
        LogUserActionForUndo = True
        If ColorsChanged Then HandleChangesDoneProperties()
        ColoringForm.Dispose()
    End Sub

    Private Sub CheckAllDownloadLocationsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CheckAllDownloadLocationsToolStripMenuItem.Click
        Dim UpdateChecker As New ClassCheckNewUpdate
        UpdateChecker.TestIfAllFilesCanBeReached()
    End Sub

    ''' <summary>
    ''' Builds an options dialog in code. Each press of Start Test runs TestDownloadSpeed with the
    ''' chosen host and download count, then reopens the dialog. Closing it any other way ends the
    ''' loop and disposes the form.
    ''' </summary>
    Private Sub DownloadVersionInformationMultipleTimesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DownloadVersionInformationMultipleTimesToolStripMenuItem.Click
        Dim UpdateChecker As New ClassCheckNewUpdate
        Dim WebSiteOptionsForm As New Form
        Dim GroupBox1 As New GroupBox
        Dim RadioButtonMyWebSite As New RadioButton
        Dim RadioButtonGoogleDrive As New RadioButton
        Dim RadioButtonDropBox As New RadioButton
        Dim NumericUpDown1 As New NumericUpDown
        Dim Label1 As New Label
        Dim ButtonStartTest As New Button
        GroupBox1.Text = "Options"
        GroupBox1.Location = New Point(6, 6)
        GroupBox1.AutoSize = True
        WebSiteOptionsForm.StartPosition = FormStartPosition.CenterParent
        WebSiteOptionsForm.Controls.Add(GroupBox1)
        RadioButtonMyWebSite.Text = "My Website"
        RadioButtonGoogleDrive.Text = "Google Drive"
        RadioButtonDropBox.Text = "Dropbox"
        RadioButtonMyWebSite.Checked = True
        RadioButtonGoogleDrive.Checked = False
        RadioButtonDropBox.Checked = False
        Label1.Text = "Number of Downloads"
        Label1.AutoSize = True
        ' The value 25 already lies inside the control's starting range, so setting Value before
        ' widening the range to 0–999 does not go out of range.
        NumericUpDown1.Value = 25
        NumericUpDown1.Minimum = 0
        NumericUpDown1.Maximum = 999
        NumericUpDown1.Width = 50
        ButtonStartTest.Text = "Start Test"
        ' Because the button's DialogResult is OK, a click closes the modal dialog and ShowDialog
        ' returns OK.
        ButtonStartTest.DialogResult = DialogResult.OK

        GroupBox1.Controls.Add(RadioButtonMyWebSite)
        GroupBox1.Controls.Add(RadioButtonGoogleDrive)
        GroupBox1.Controls.Add(RadioButtonDropBox)
        GroupBox1.Controls.Add(Label1)
        GroupBox1.Controls.Add(NumericUpDown1)
        WebSiteOptionsForm.Controls.Add(ButtonStartTest)

        RadioButtonMyWebSite.Location = New Point(9, 15)
        RadioButtonGoogleDrive.Location = New Point(9, 40)
        RadioButtonDropBox.Location = New Point(9, 65)
        Label1.Location = New Point(9, 100)
        ' The label auto-sizes, so the spin box is placed 10 px right of the label's real right
        ' edge and 2 px higher so the text lines up.
        NumericUpDown1.Location = New Point(Label1.Right + 10, Label1.Location.Y - 2)
        ButtonStartTest.Location = New Point(GroupBox1.Right - ButtonStartTest.Width, GroupBox1.Bottom + 10)

        ' The form is sized from the auto-sized group box, with extra height left for the button
        ' placed 10 px below it.
        WebSiteOptionsForm.Width = GroupBox1.Right + 18
        WebSiteOptionsForm.Height = GroupBox1.Height + 80

        Dim Result As DialogResult = WebSiteOptionsForm.ShowDialog(Me)
        Do While Result = DialogResult.OK
            If RadioButtonMyWebSite.Checked Then
                UpdateChecker.TestDownloadSpeed("MyWebsite", CInt(NumericUpDown1.Value))
            ElseIf RadioButtonGoogleDrive.Checked Then
                UpdateChecker.TestDownloadSpeed("GoogleDrive", CInt(NumericUpDown1.Value))
            ElseIf RadioButtonDropBox.Checked Then
                UpdateChecker.TestDownloadSpeed("Dropbox", CInt(NumericUpDown1.Value))
            End If
            Result = WebSiteOptionsForm.ShowDialog(Me)
        Loop
        WebSiteOptionsForm.Dispose()
    End Sub

    ''' <summary>
    ''' One handler serves the form and several child controls, so the Ctrl+Shift shortcuts work
    ''' wherever the key event arrives.
    ''' </summary>
    Private Sub MainForm_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown, ToolStripRulesFile.KeyDown, ToolStripSettings.KeyDown, TabControl1.KeyDown, TabPageRules.KeyDown, TabPageProcessing.KeyDown
        HandleGenericKeyDownEvent(e)
    End Sub

    Private Sub HandleGenericKeyDownEvent(ByVal e As System.Windows.Forms.KeyEventArgs)
        ' Only the logging toggle requires Alt to be up; the other shortcuts ignore Alt. The
        ' message describes the state that will hold after the toggle below.
        If (e.KeyCode = Keys.L) And e.Control And e.Shift And Not e.Alt Then
            If pCurrentOptions.LoggingTechnicalDetailsEnabled Then
                MsgBoxEx("Logging of technical details has been disabled.", MsgBoxStyle.Information, Nothing)
            Else
                MsgBoxEx("Logging of technical details will be enabled. You can find the results in file 'SyncFolders_Detailed_Log_File.log' on your Desktop.", MsgBoxStyle.Information, Nothing)
            End If
            pCurrentOptions.LoggingTechnicalDetailsEnabled = Not pCurrentOptions.LoggingTechnicalDetailsEnabled
        ElseIf (e.KeyCode = Keys.R) And e.Control And e.Shift Then
            ' The scan and synchronize shortcuts follow their buttons' enabled state and are
            ' ignored while processing is already running.
            If ComTabScan.Enabled And Not pCurrentlyProcessing Then StartProcessing(True)
        ElseIf (e.KeyCode = Keys.Y) And e.Control And e.Shift Then
            If ComTabSynchronize.Enabled And Not pCurrentlyProcessing Then StartProcessing(False)
        ElseIf (e.KeyCode = Keys.D) And e.Control And e.Shift Then
            If ComDetails.Enabled Then ShowDetailedWindow()
        ElseIf (e.KeyCode = Keys.E) And e.Control And e.Shift Then
            ShowErrorsWindow()
        End If
    End Sub

    Private Sub ProgressIndicatorImage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProgressIndicatorImage.Click
        ' Clicks count only when idle and the indicator is visible. The errors window takes
        ' priority over the details window whenever pFoundErrors is not empty.
        If Not pCurrentlyProcessing And ProgressIndicatorImage.Visible Then
            If pFoundErrors.Count > 0 Then
                ShowErrorsWindow()
            Else
                ShowDetailedWindow()
            End If
        End If
    End Sub

    Private Sub ToolStripButtonSwapFolders_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripSwapFolders.Click
        SwapSourceAndTargetFoldersForSelectedRules()
    End Sub

    Private Sub SwapSourceAndTargetFoldersForSelectedRules()
        Dim Index As Integer
        Dim RuleIndex As Integer
        Dim OldSourceFolder As String
        Dim OldTargetFolder As String

        If Rules.SelectedIndices.Count > 0 Then
            'AddRulesToChangeList before changes are done
            AddRulesToChangeList(True)
            LogUserActionForUndo = False
            For Index = 0 To Rules.SelectedIndices.Count - 1
                RuleIndex = Rules.SelectedIndices(Index)
                OldSourceFolder = Rules.Items(RuleIndex).SubItems(3).Text
                OldTargetFolder = Rules.Items(RuleIndex).SubItems(5).Text
                ' The texts of SubItems 3 and 5 are exchanged for each selected rule. Logging is
                ' off during the loop so the edits are recorded only once, after it.
                Rules.Items(RuleIndex).SubItems(3).Text = OldTargetFolder
                Rules.Items(RuleIndex).SubItems(5).Text = OldSourceFolder
            Next
            LogUserActionForUndo = True
            HandleChangesDoneProperties()
            EnableDisableMainFormOptions(False)
        End If
    End Sub

    Private Function CheckBoxColumnWidth() As Integer
        ' Adds the left padding, the check box width and the right padding. For example, paddings
        ' of 4 and 4 around a 13 px box give 21.
        Return Rules.LVCheckBoxPaddingLeft + GetCheckBoxWidth() + Rules.LVCheckBoxPaddingright
    End Function

    Private Sub ToolStripButtonUndo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripUndo.Click, UndoHidden.Click
        UndoChange()
    End Sub

    Private Sub ToolStripButtonRedo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripRedo.Click, RedoHidden.Click
        RedoChange()
    End Sub

    Private Sub AddRulesToChangeList(ByVal ReplaceCurrentItem As Boolean)
        Dim Index As Integer
        Dim ChangesToAdd As RULES_FILE_INFO
        Dim NewListViewItem As ListViewItem
        ChangesToAdd = New RULES_FILE_INFO

        ' Recording a new step discards every redo entry beyond the current position. For example,
        ' with 5 entries at position 2, entries 4 and 3 are removed, the snapshot is appended as
        ' entry 3, and the position becomes 3.
        If Not ReplaceCurrentItem Then
            For Index = AllChanges.Count - 1 To AllChangesActualPosition + 1 Step -1
                AllChanges.RemoveAt(Index)
            Next
        End If

        ChangesToAdd.Rules = New List(Of ListViewItem)
        For Index = 0 To Rules.Items.Count - 1
            NewListViewItem = CloneRule(Rules.Items(Index))
            NewListViewItem.Selected = Rules.Items(Index).Selected
            ' Selection is copied from the live item. The check state is rebuilt from SubItem 23
            ' holding the text "true", not from the live check box.
            NewListViewItem.Checked = NewListViewItem.SubItems(23).Text = "true"
            ChangesToAdd.Rules.Add(NewListViewItem)
        Next

        ' The top item is recorded only for a non-empty list, because an empty list has no top
        ' item to read.
        If Rules.Items.Count > 0 Then ChangesToAdd.TopItemIndex = Rules.TopItem.Index
        ChangesToAdd.UseItemBackColorsOfSyncFolders = Rules.UseItemBackColorsOfSyncFolders
        ChangesToAdd.UseItemForeColorsOfSyncFolders = Rules.UseItemForeColorsOfSyncFolders

        If Not ReplaceCurrentItem Then
            AllChanges.Add(ChangesToAdd)
            AllChangesActualPosition = AllChanges.Count - 1
        Else
            AllChanges(AllChangesActualPosition) = ChangesToAdd
        End If
    End Sub

    Private Sub UndoChange()
        ' Undo needs an entry before the current one, and redo needs one after it. If not, these
        ' calls do nothing.
        If UndoChangePossible() Then UndoOrRedoChange(True)
    End Sub

    Private Sub RedoChange()
        If RedoChangePossible() Then UndoOrRedoChange(False)
    End Sub

    Private Sub UndoOrRedoChange(ByVal Undo As Boolean)
        Dim Index As Integer
        Dim NewListViewItem As ListViewItem
        ' BeginUpdate and EndUpdate keep the list from redrawing while it is cleared and rebuilt
        ' item by item.
        Rules.BeginUpdate()
        'Move to the previous or next entry of the change list
        If Undo Then
            AllChangesActualPosition -= 1
        Else
            AllChangesActualPosition += 1
        End If
        ' Logging is off so handlers reached while the list is rebuilt do not record snapshots.
        ' Recording here would cut off the redo entries the user is moving through.
        LogUserActionForUndo = False
        Rules.Items.Clear()
        For Index = 0 To AllChanges(AllChangesActualPosition).Rules.Count - 1
            ' Items are taken from CloneRule rather than the stored snapshot objects, so the
            ' history entry stays apart from the items placed in the list.
            NewListViewItem = CloneRule(AllChanges(AllChangesActualPosition).Rules(Index))
            NewListViewItem.Selected = AllChanges(AllChangesActualPosition).Rules(Index).Selected
            NewListViewItem.Checked = NewListViewItem.SubItems(23).Text = "true"
            Rules.Items.Add(NewListViewItem)
            ' Each selected item is given focus as it is added, so the last selected item in list
            ' order ends up focused.
            If NewListViewItem.Selected Then Rules.Items(Rules.Items.Count - 1).Focused = True
        Next

        Rules.UseItemBackColorsOfSyncFolders = AllChanges(AllChangesActualPosition).UseItemBackColorsOfSyncFolders
        Rules.UseItemForeColorsOfSyncFolders = AllChanges(AllChangesActualPosition).UseItemForeColorsOfSyncFolders

        'Determine position of the top item
        If Rules.Items.Count > 0 And AllChanges(AllChangesActualPosition).TopItemIndex >= 0 Then Rules.TopItem = Rules.Items(AllChanges(AllChangesActualPosition).TopItemIndex)
        Rules.Focus()
        Rules.EndUpdate()
        ' Refreshes the main form's options for the restored rules before logging is turned back
        ' on.
        EnableDisableMainFormOptions(False)
        LogUserActionForUndo = True
    End Sub

    Private Sub HandleChangesDoneProperties()
        ChangesDoneInCurrentFile = True 'avoid to show the scan results as they are no longer valid

        FilesForm.HandleRuleDefinitionChangedAfterScan()

        ' When logging is off, the edit still marks the file as changed and notifies FilesForm,
        ' but adds no undo step and leaves the undo and redo buttons as they were.
        If LogUserActionForUndo Then
            AddRulesToChangeList(False)
            EnableDisableUndoRedoButtons()
        End If
    End Sub

    Private Function UndoChangePossible() As Boolean
        ' Position 0 is the oldest stored snapshot, so there is nothing before it to restore.
        Return AllChangesActualPosition > 0
    End Function

    Private Function RedoChangePossible() As Boolean
        ' Redo is possible only while newer entries remain. For example, with 4 entries it is
        ' possible at positions 0 to 2 but not at 3.
        Return AllChangesActualPosition < AllChanges.Count - 1
    End Function

    Private Sub EnableDisableUndoRedoButtons()
        ToolStripUndo.Enabled = UndoChangePossible()
        ToolStripRedo.Enabled = RedoChangePossible()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The container is disposed only on an explicit dispose, not during finalization, and the
        ' base form is disposed in both cases.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

End Class

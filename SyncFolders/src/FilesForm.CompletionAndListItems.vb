' Closes out a finished scan or synchronization run and builds the rows of the details list that
' shows its results. ReportCompleted runs when the background worker finishes. It links each
' result to its matching result, stops the timers and the stopwatch, and resets the tray icon and
' the buttons. It then chooses the status text, the indicator image and the sound, and closes the
' window in background mode. While a run is going, ProgressTimer animates the indicator and shows
' the elapsed time, and StopProcessing only asks the worker to cancel. FilesView works in virtual
' mode: each row is built on demand from FoundResultsArray through FoundVisibleResultLinksArray,
' and each column's last visible width is kept in its Tag so a hidden column can be restored.
Imports System.Runtime.InteropServices
Imports System.Threading
Imports SyncFolders.SynchronizationResult
Imports Microsoft.Win32
Imports System.ComponentModel
Imports System.Reflection

Partial Public Class FilesForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs once per finished run with the worker's completion arguments. e.Cancelled decides how
    ''' the buttons, the status text and the indicator image end up.
    ''' </summary>
    Private Sub ReportCompleted(ByVal e As RunWorkerCompletedEventArgs)

        ' This runs first, while FoundResultsArray holds the final results and before the form is
        ' refreshed below.
        FillSynchronizationResultForMatchingFiles()
        'All done with observed folder changes..
        ChangedFolderActions.Clear()
        ChangedFileActions.Clear()
        SyncLibrary.pCurrentlyProcessing = False
        ProgressTimer.Enabled = False
        PreventSleepTimer.Enabled = False
        ' Sleep handling is handed back here, after the timer that ran during the run has been
        ' stopped.
        SyncLibrary.HandleWindowsSleepMode(True)
        TimeSpentStopWatch.Stop()
        KeyOfItemCurrentlyBeingProcessed = ""

        ' Replaces whatever progress frame ProgressTimer_Tick last put on the tray icon with the
        ' normal icon.
        MainForm.TrayIcon.Icon = My.Resources.SyncFolders_small

        EnableDisableFileFormOptionsAtFinish(e.Cancelled)
        MainForm.EnableDisableMainFormOptions(e.Cancelled)
        HandleNotifyIconAndSystemTrayAtFinish()
        ' FillStatusBarTextAtFinish fills ResultResourceCode ByRef. The same key is used again
        ' below for the tooltip when there are no errors or conflicts.
        Dim ResultResourceCode As String = ""
        FillStatusBarTextAtFinish(e.Cancelled, ResultResourceCode)

        ' Errors take precedence over conflicts for the image, but the tooltip counts both. For
        ' example, 2 errors and 3 conflicts show the errors image with a count of 5. Cancellation
        ' only matters when both counts are zero; a cancelled run without errors or conflicts
        ' shows the conflicts image with the cancel message as its tooltip.
        If SyncProcessing.pFoundErrors.Count > 0 Or FinalProgressInfo.NumberOfFoundConflicts > 0 Then
            If SyncProcessing.pFoundErrors.Count > 0 Then
                MainForm.ProgressIndicatorImage.BackgroundImage = My.Resources.SyncErrorsOrConflics
            Else
                MainForm.ProgressIndicatorImage.BackgroundImage = My.Resources.SyncConflics
            End If

            MainForm.ProgressIndicatorImage.SetToolTip(GetResourceString("ToolTipProgressIndicatorSyncReady", Format(SyncProcessing.pFoundErrors.Count + FinalProgressInfo.NumberOfFoundConflicts), Nothing, Nothing))
        Else
            If e.Cancelled Then
                MainForm.ProgressIndicatorImage.BackgroundImage = My.Resources.SyncConflics
            Else
                MainForm.ProgressIndicatorImage.BackgroundImage = My.Resources.ProcessCompleted
            End If
            MainForm.ProgressIndicatorImage.SetToolTip(GetResourceString(ResultResourceCode, Nothing, Nothing, Nothing))
        End If
        ' Repaints the form before the final time, the sound and a possible close.
        Me.Refresh()
        ' With IsFinal set to True, the last time shown is rounded to the nearest second.
        FillAndShowSpentTime(True)
        Dim PlaySoundFile As String = ""

        ' A scan and a synchronization each play their own configured sound.
        If CurrentSimulateOnly Then
            PlaySoundFile = SyncOptions.pCurrentOptions.SoundFileScanFinished()
        Else
            PlaySoundFile = SyncOptions.pCurrentOptions.SoundFileSynchronizationFinished()
        End If

        SyncLibrary.PlaySound(PlaySoundFile, False)

        ' In background processing the details window is closed, which FilesForm_FormClosing turns
        ' into a hide. The main form then gets the counts of synchronized files, errors and
        ' conflicts, plus the cancel flag and the scan flag.
        If SyncOptions.pCurrentOptions.BackGroundProcessing Then
            Me.Close()
            MainForm.CloseSyncFoldersAfterBackgroundProcessing(FinalProgressInfo.NumberOfFilesSynchronized, SyncProcessing.pFoundErrors.Count, FinalProgressInfo.NumberOfFoundConflicts, e.Cancelled, CurrentSimulateOnly)
        End If

    End Sub

    ''' <summary>
    ''' Points each result that names a matching file at that file's own result object.
    ''' ResultArrayContains returns the position through its ByRef argument. A result without a
    ''' matching key, or whose key is not found, keeps its current MatchingSyncResult. For example,
    ''' if result 4 has a matching key found at position 9, FoundResultsArray(4).MatchingSyncResult
    ''' becomes FoundResultsArray(9).
    ''' </summary>
    Private Sub FillSynchronizationResultForMatchingFiles()
        Dim ResultIndex As Integer
        Dim SyncResultPosition As Integer

        For ResultIndex = 0 To FoundResultsArray.Count - 1
            If FoundResultsArray(ResultIndex).PrimaryKeyOfMatchingFile <> "" Then
                If ResultArrayContains(FoundResultsArray(ResultIndex).PrimaryKeyOfMatchingFile, SyncResultPosition) Then
                    FoundResultsArray(ResultIndex).MatchingSyncResult = FoundResultsArray(SyncResultPosition)
                End If
            End If
        Next ResultIndex

    End Sub

    ''' <summary>
    ''' Picks the message resource key for the end of a run and returns it through
    ''' ResultResourceCode. Cancellation is checked before anything else. After that, the key
    ''' depends on whether any result was found and on scan versus synchronization; conflicts only
    ''' change the key when results exist.
    ''' </summary>
    Private Sub FillStatusBarTextAtFinish(ByVal ProcessCancelled As Boolean, ByRef ResultResourceCode As String)
        ResultResourceCode = ""

        If ProcessCancelled Then
            ' A cancelled run gets this key even if results or conflicts were found.
            ResultResourceCode = "Message0030_1"
        Else
            If FoundResultsArray.Count > 0 Then
                If CurrentSimulateOnly Then
                    If ConflictSituationsFound Then
                        ResultResourceCode = "Message0030_6" 'Scanning finished. 1 or more files / folders found. 1 or more conflicts found
                    Else
                        ResultResourceCode = "Message0030_2" 'Scanning finished. 1 or more files / folders found
                    End If

                Else
                    If ConflictSituationsFound Then
                        ResultResourceCode = "Message0030_7" 'Synchronization finished. 1 or more conflicts found
                    Else
                        ResultResourceCode = "Message0030_3" 'Synchronization finished
                    End If
                End If
            Else
                If CurrentSimulateOnly Then
                    ResultResourceCode = "Message0030_4" 'Scanning finished. No files or folders found
                Else
                    ResultResourceCode = "Message0030_5" 'Synchronization finished
                End If
            End If
        End If
        ' The same text goes to the live progress display and is also stored as the final
        ' statistics text.
        FillProgressInformationText(GetResourceString(ResultResourceCode, Nothing, Nothing, Nothing), 0, ResultResourceCode)
        FinalProgressInfo.StatisticsStatusBarText = GetResourceString(ResultResourceCode, Nothing, Nothing, Nothing)

    End Sub

    ''' <summary>
    ''' Close goes through FilesForm_FormClosing, which hides the window instead of disposing it.
    ''' </summary>
    Private Sub CloseFormOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseFormOK.Click

        Me.Close()

    End Sub

    ''' <summary>
    ''' CancelAsync only asks the worker to stop, and the run ends later through ReportCompleted.
    ''' Until then the synchronize button, the two main-form buttons for the current mode (scan or
    ''' synchronize) and the tray stop item are disabled so the request cannot be repeated, and
    ''' Message0031 is shown.
    ''' </summary>
    Public Sub StopProcessing()

        SyncWorker.CancelAsync()
        ComSynchronize.Enabled = False

        If CurrentSimulateOnly Then
            MainForm.ComTabScan.Enabled = False
            MainForm.ComTabScanCopy.Enabled = False
        Else
            MainForm.ComTabSynchronize.Enabled = False
            MainForm.ComTabSynchronizeCopy.Enabled = False
        End If
        MainForm.SystemTrayStopCurrentProcess.Enabled = False

        FillProgressInformationText(GetResourceString("Message0031", Nothing, Nothing, Nothing), 0, "Message0031")

    End Sub

    ''' <summary>
    ''' Runs only when a close was not cancelled, so the visibility option is cleared on a real
    ''' close as well.
    ''' </summary>
    Private Sub FilesForm_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        SyncOptions.pCurrentOptions.DetailsWindowIsVisible = False
    End Sub

    Private Sub FilesForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Closing by the user or the program never disposes this form. It is only hidden, so the
        ' list and its state survive until it is shown again; the end of Windows or of the
        ' application still closes it. The options are saved on every close.
        e.Cancel = (e.CloseReason = CloseReason.UserClosing)
        FillOptions()
        Me.Hide()
        SyncOptions.pCurrentOptions.DetailsWindowIsVisible = False
    End Sub

    ''' <summary>
    ''' Each tick updates the running time and shows the next of eight animation frames on both the
    ''' main-form indicator and the tray icon. LoopCount is Static, so it keeps its value between
    ''' ticks: the first tick shows frame 1, later ticks step through 2 to 8, and then it wraps back
    ''' to 1.
    ''' </summary>
    Private Sub ProgressTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ProgressTimer.Tick
        Static LoopCount As Integer = 0

        FillAndShowSpentTime(False)
        If LoopCount = 8 Then
            LoopCount = 1
        Else
            LoopCount += 1
        End If
        Select Case LoopCount
            Case 1
                MainForm.ProgressIndicatorImage.BackgroundImage = My.Resources.CircleProgress1
                MainForm.TrayIcon.Icon = My.Resources.SyncFolders_progress1

            Case 2
                MainForm.ProgressIndicatorImage.BackgroundImage = My.Resources.CircleProgress2
                MainForm.TrayIcon.Icon = My.Resources.SyncFolders_progress2
            Case 3
                MainForm.ProgressIndicatorImage.BackgroundImage = My.Resources.CircleProgress3
                MainForm.TrayIcon.Icon = My.Resources.SyncFolders_progress3
            Case 4
                MainForm.ProgressIndicatorImage.BackgroundImage = My.Resources.CircleProgress4
                MainForm.TrayIcon.Icon = My.Resources.SyncFolders_progress4
            Case 5
                MainForm.ProgressIndicatorImage.BackgroundImage = My.Resources.CircleProgress5
                MainForm.TrayIcon.Icon = My.Resources.SyncFolders_progress5
            Case 6
                MainForm.ProgressIndicatorImage.BackgroundImage = My.Resources.CircleProgress6
                MainForm.TrayIcon.Icon = My.Resources.SyncFolders_progress6
            Case 7
                MainForm.ProgressIndicatorImage.BackgroundImage = My.Resources.CircleProgress7
                MainForm.TrayIcon.Icon = My.Resources.SyncFolders_progress7

            Case 8
                MainForm.ProgressIndicatorImage.BackgroundImage = My.Resources.CircleProgress8
                MainForm.TrayIcon.Icon = My.Resources.SyncFolders_progress8

        End Select

    End Sub

    ''' <summary>
    ''' Shows the stopwatch time on the main form as hours:minutes:seconds. Whole days are folded
    ''' into the hours and each part is padded to two digits. For example, 1 day, 2 hours, 3 minutes
    ''' and 4 seconds shows as 26:03:04, and more than 99 hours shows three hour digits.
    ''' </summary>
    Private Sub FillAndShowSpentTime(ByVal IsFinal As Boolean)
        Dim ShowSpentHours As Long
        Dim ShowSpentMinutes As Long
        Dim ShowSpentSeconds As Long
        Dim ShowSpentHoursString As String
        Dim ShowSpentMinutesString As String
        Dim ShowSpentSecondsString As String
        Dim Elapsed As TimeSpan = TimeSpentStopWatch.Elapsed

        ' Only the final display rounds up. 00:01:07.600 shows as 00:01:08 at the end, but as
        ' 00:01:07 while running; 00:00:59.600 shows as 00:01:00.
        If IsFinal And (Elapsed.Milliseconds > 500) Then
            Elapsed = Elapsed.Add(TimeSpan.FromSeconds(1))
        End If
        ' Elapsed.Hours only runs from 0 to 23, so each whole day is added as 24 hours.
        ShowSpentHours = Elapsed.Hours + Elapsed.Days * 24
        ShowSpentMinutes = Elapsed.Minutes
        ShowSpentSeconds = Elapsed.Seconds

        ShowSpentHoursString = IIf(ShowSpentHours < 10, "0" & Format(ShowSpentHours), Format(ShowSpentHours))
        ShowSpentMinutesString = IIf(ShowSpentMinutes < 10, "0" & Format(ShowSpentMinutes), Format(ShowSpentMinutes))
        ShowSpentSecondsString = IIf(ShowSpentSeconds < 10, "0" & Format(ShowSpentSeconds), Format(ShowSpentSeconds))

        MainForm.TotalTimeSpent.Text = ShowSpentHoursString & ":" & ShowSpentMinutesString & ":" & ShowSpentSecondsString

    End Sub

    ''' <summary>
    ''' Sets the tray tooltip at the start of a run. With file rules, the text names only the file
    ''' or folder without its path; a text of 128 characters or more falls back to the generic scan
    ''' or synchronize text. SetNotifyIconText is tried first. If it returns False or anything
    ''' throws, the generic text is set through the public Text property instead.
    ''' </summary>
    Private Sub HandleNotifyIconAndSystemTrayAtStart(ByVal FileNameRules As String)
        Dim ShowThisString As String

        ShowThisString = IIf(CurrentSimulateOnly, GetResourceString("ToolTipTrayScanningFolders", Nothing, Nothing, Nothing), GetResourceString("ToolTipTraySynchronizingFolders", Nothing, Nothing, Nothing))
        Try
            If Len(FileNameRules) > 0 Then
                If CurrentSimulateOnly Then
                    ShowThisString = GetResourceString("ToolTipTrayScanningFoldersForFile", FileOrFolderWithoutPath(FileNameRules), Nothing, Nothing)
                Else
                    ShowThisString = GetResourceString("ToolTipTraySynchronizingFoldersForFile", FileOrFolderWithoutPath(FileNameRules), Nothing, Nothing)
                End If
                If Len(ShowThisString) >= 128 Then ' Max tooltip length
                    ShowThisString = IIf(CurrentSimulateOnly, GetResourceString("ToolTipTrayScanningFolders", Nothing, Nothing, Nothing), GetResourceString("ToolTipTraySynchronizingFolders", Nothing, Nothing, Nothing))
                End If
            End If

            ' The public Text property refuses long strings, so the longer text goes through
            ' reflection and the fallback only uses the short generic text.
            If Not SetNotifyIconText(MainForm.TrayIcon, ShowThisString) Then
                MainForm.TrayIcon.Text = IIf(CurrentSimulateOnly, GetResourceString("ToolTipTrayScanningFolders", Nothing, Nothing, Nothing), GetResourceString("ToolTipTraySynchronizingFolders", Nothing, Nothing, Nothing))
            End If

        Catch ex As Exception
            MainForm.TrayIcon.Text = IIf(CurrentSimulateOnly, GetResourceString("ToolTipTrayScanningFolders", Nothing, Nothing, Nothing), GetResourceString("ToolTipTraySynchronizingFolders", Nothing, Nothing, Nothing))
        End Try

        ' While a run is going, the tray menu offers stop but not exit;
        ' HandleNotifyIconAndSystemTrayAtFinish reverses both.
        MainForm.SystemTrayStopCurrentProcess.Enabled = True
        MainForm.SystemTrayExitProgram.Enabled = False
    End Sub

    ''' <summary>
    ''' Writes the tooltip into NotifyIcon's private text field by reflection, which skips the
    ''' length check of the public Text property. It then calls the private UpdateIcon so the shell
    ''' shows the new text. It returns True only when the private added field says the icon is
    ''' shown. Otherwise the function ends without a Return and gives False, so the caller sets the
    ''' generic text. Any failure of the reflection also gives False.
    ''' </summary>
    Private Function SetNotifyIconText(ByVal ni As NotifyIcon, ByVal text As String) As Boolean
        Try
            Dim t As Type = GetType(NotifyIcon)
            Dim hidden As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance
            t.GetField("text", hidden).SetValue(ni, text)
            If CBool(t.GetField("added", hidden).GetValue(ni)) Then
                t.GetMethod("UpdateIcon", hidden).Invoke(ni, New Object() {True})
                Return True
            End If

        Catch ex As Exception
            ' in case Microsoft changes the internals of NotifyIcon. 
            Return False

        End Try
    End Function

    ''' <summary>
    ''' Undoes the start-of-run tray state: the tooltip goes back to the program name, stop is
    ''' disabled and exit is enabled.
    ''' </summary>
    Private Sub HandleNotifyIconAndSystemTrayAtFinish()
        MainForm.TrayIcon.Text = "SyncFolders"
        MainForm.SystemTrayStopCurrentProcess.Enabled = False
        MainForm.SystemTrayExitProgram.Enabled = True
    End Sub

    Private Sub EnableDisableFileFormOptionsAtStart()

        HandleLabelOfSyncButton()

        ComSynchronize.Enabled = True 'Enabled When finishes

    End Sub

    ''' <summary>
    ''' The synchronize button stays enabled only after a scan that was not cancelled and found at
    ''' least one result. A cancelled scan, any synchronization run, or a scan with no results
    ''' disables it.
    ''' </summary>
    Private Sub EnableDisableFileFormOptionsAtFinish(ByVal ProcessCancelled As Boolean)

        If Not ProcessCancelled And CurrentSimulateOnly And FoundResultsArray.Count > 0 Then
            ComSynchronize.Enabled = True
        Else
            ComSynchronize.Enabled = False
        End If

        HandleLabelOfSyncButton() 'This when back from Options

    End Sub

    ''' <summary>
    ''' Applies the width rules each time a column is resized, by the user or by code. The action
    ''' icon column is held at 32, columns switched off in the View menu are held at zero, and the
    ''' empty column is held at zero. Setting a width here raises this event again, but each branch
    ''' only sets a width that differs from the current one, so the nesting stops.
    ''' </summary>
    Private Sub FilesView_ColumnWidthChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnWidthChangedEventArgs) Handles FilesView.ColumnWidthChanged

        Select Case e.ColumnIndex
            Case ColumnIndexActionIcon 'Image Without SubItem Text
                If FilesView.Columns(ColumnIndexActionIcon).Width <> 32 Then
                    FilesView.Columns(ColumnIndexActionIcon).Width = 32
                End If
            Case ColumnIndexFileSizeSource
                HandleColumnWidthChangeForPersonalizedColumns(ColumnIndexFileSizeSource, MenuViewOptionsShowFileSize.Checked)
            Case ColumnIndexFileDateSource
                HandleColumnWidthChangeForPersonalizedColumns(ColumnIndexFileDateSource, MenuViewOptionsShowFileDate.Checked)
            Case ColumnIndexFileSizeTarget
                HandleColumnWidthChangeForPersonalizedColumns(ColumnIndexFileSizeTarget, MenuViewOptionsShowFileSize.Checked)
            Case ColumnIndexFileDateTarget
                HandleColumnWidthChangeForPersonalizedColumns(ColumnIndexFileDateTarget, MenuViewOptionsShowFileDate.Checked)
            Case ColumnIndexResultMessage
                HandleColumnWidthChangeForPersonalizedColumns(ColumnIndexResultMessage, MenuViewOptionsShowResultMessage.Checked)
            Case ColumnIndexRuleNumber
                HandleColumnWidthChangeForPersonalizedColumns(ColumnIndexRuleNumber, MenuViewOptionsShowRuleNumber.Checked)
        End Select
        If e.ColumnIndex = ColumnIndexEmptyColumn Then
            If FilesView.Columns(e.ColumnIndex).Width > 0 Then FilesView.Columns(e.ColumnIndex).Width = 0 'Some functions keep getting it visible, this DOES stop it for ever
        End If
        ' Every positive width, whatever caused it, is remembered in Tag. Zero is never stored, so
        ' a hidden column keeps its last visible width for
        ' HandleColumnWidthChangeForPersonalizedColumns to restore.
        If FilesView.Columns(e.ColumnIndex).Width > 0 Then
            FilesView.Columns(e.ColumnIndex).Tag = FilesView.Columns(e.ColumnIndex).Width
        End If
    End Sub

    ''' <summary>
    ''' A hidden column is forced to zero width. A shown column at zero gets back the width stored
    ''' in its Tag, and stays at zero if its Tag holds no positive width. For example, a size column
    ''' that was last 80 wide, then hidden and switched back on, returns to 80.
    ''' </summary>
    Private Sub HandleColumnWidthChangeForPersonalizedColumns(ByVal ColumnIndex As Integer, ByVal ShowColumn As Boolean)
        If Not ShowColumn Then
            If FilesView.Columns(ColumnIndex).Width <> 0 Then FilesView.Columns(ColumnIndex).Width = 0
        Else
            If FilesView.Columns(ColumnIndex).Width = 0 Then
                If FilesView.Columns(ColumnIndex).Tag > 0 Then
                    FilesView.Columns(ColumnIndex).Width = FilesView.Columns(ColumnIndex).Tag
                End If
            End If
        End If
    End Sub

    Private Sub FilesView_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FilesView.SizeChanged

        ' No resize is handled while PrevFilesViewWidth is zero. Otherwise the column adjustment
        ' runs from FilesViewSizeHasChangedTimer after this event has returned.
        If PrevFilesViewWidth <> 0 Then ' First time when FilesView is visible this is an event FilesView_SizeChanged 
            FilesViewSizeHasChangedTimer.Enabled = True
            FilesViewSizeHasChangedTimer.Interval = 2
        End If

    End Sub

    ''' <summary>
    ''' Spreads the change in list width over the source and target relative-folder columns, keeping
    ''' each at least 40 wide, and then moves the filters to match. The timer is disabled first, so
    ''' it fires once for each time it was enabled.
    ''' </summary>
    Private Sub FilesViewSizeHasChangedTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles FilesViewSizeHasChangedTimer.Tick
        Dim HorzOffset As Integer ' Offset by which FilesView is changed.
        Dim DeltaForBeginColumn As Integer 'Portion that start or end columns will be extended.
        Dim DeltaForFinColumn As Integer
        Dim LastColumnIndex As Integer

        FilesViewSizeHasChangedTimer.Enabled = False
        HorzOffset = FilesView.Width - PrevFilesViewWidth
        PrevFilesViewWidth = FilesView.Width

        If HorzOffset <> 0 Then
            ' VB's / gives a Double, which is rounded to Integer using banker's rounding. The
            ' target column takes the rest, so before the minimum of 40 is applied the two deltas
            ' always add up to the offset. An offset of 5 gives 2 and 3, an offset of 7 gives 4
            ' and 3, and an offset of -5 gives -2 and -3.
            DeltaForBeginColumn = HorzOffset / 2
            DeltaForFinColumn = HorzOffset - DeltaForBeginColumn
            FilesView.Columns(ColumnIndexRelativeSourceFolder).Width = Max(40, FilesView.Columns(ColumnIndexRelativeSourceFolder).Width + DeltaForBeginColumn)
            FilesView.Columns(ColumnIndexRelativeTargetFolder).Width = Max(40, FilesView.Columns(ColumnIndexRelativeTargetFolder).Width + DeltaForFinColumn)
        End If
        LastColumnIndex = FilesView.Columns.Count - 1
        ' Growing the last column by one pixel and shrinking it back leaves its width unchanged.
        ' It does raise ColumnWidthChanged twice for that column, so the width rules above run
        ' again for it.
        FilesView.Columns(LastColumnIndex).Width = FilesView.Columns(LastColumnIndex).Width + 1
        FilesView.Columns(LastColumnIndex).Width = FilesView.Columns(LastColumnIndex).Width - 1

        SetFiltersOnProperPosition()

    End Sub

    ''' <summary>
    ''' In virtual mode the list holds no items of its own. Each row is built on demand, by its
    ''' visible index, every time the list asks for it.
    ''' </summary>
    Private Sub FilesView_RetrieveVirtualItem(ByVal sender As Object, ByVal e As System.Windows.Forms.RetrieveVirtualItemEventArgs) Handles FilesView.RetrieveVirtualItem
        e.Item = MakeListViewItem(e.ItemIndex)
    End Sub

    ''' <summary>
    ''' Builds one list row from the result that visible row ItemIndex points to in
    ''' FoundResultsArray. The sub-items come in this order: empty text for the icon column, short
    ''' name, source relative folder, source size, source date, description, target relative folder,
    ''' target size, target date, description again, and rule number. The row's colors are then
    ''' copied to each sub-item, and an icon index is either chosen or requested.
    ''' </summary>
    Private Function MakeListViewItem(ByVal ItemIndex As Integer) As ListViewItem
        Dim ConflictDescription As String
        Dim SubItemCounter As Integer
        Dim ImageIndexPos As Integer
        Dim SynchronizationResultItem As New SynchronizationResult

        ConflictDescription = ""

        SynchronizationResultItem = FoundResultsArray(FoundVisibleResultLinksArray(ItemIndex).PositionOfSyncResultInTotalArray)

        MakeListViewItem = New ListViewItem

        MakeListViewItem.UseItemStyleForSubItems = False

        MakeListViewItem.Text = ""
        MakeListViewItem.SubItems.Add(SynchronizationResultItem.ShortName) '1 
        ' An item's own result message takes precedence. Otherwise the text comes from the
        ' resource for its action, which differs between a scan and a synchronization.
        If SynchronizationResultItem.SyncResultMessage > "" Then
            ConflictDescription = SynchronizationResultItem.SyncResultMessage
        Else
            ConflictDescription = GetResourceString(SyncProcessing.GetResourceKeyForSyncAction(SynchronizationResultItem.SyncAction, CurrentSimulateOnly), Nothing, Nothing, Nothing)
        End If
        MakeListViewItem.SubItems.Add(GetRelativeNameWithoutShortNameInListView(SynchronizationResultItem.RelativeNameWithoutShortName, SynchronizationResultItem.OriginalSyncAction, SynchronizationResult.SOURCE_OR_TARGET_FOLDER.SourceFolder)) 'SourceRelativeNameWithoutShortName
        ' Source size and date stay blank for folders and for actions that create a source file or
        ' delete a target file, with or without a move. For example, DeleteTargetFile shows a
        ' blank source size and date. Adding empty strings keeps every later sub-item at its fixed
        ' position.
        If SynchronizationResultItem.IsFolderAction = False And SynchronizationResultItem.OriginalSyncAction <> SYNC_RESULT_ACTION.CreateSourceFile _
            And SynchronizationResultItem.OriginalSyncAction <> SYNC_RESULT_ACTION.CreateSourceFileWithMove And SynchronizationResultItem.OriginalSyncAction <> SYNC_RESULT_ACTION.DeleteTargetFile _
            And SynchronizationResultItem.OriginalSyncAction <> SYNC_RESULT_ACTION.DeleteTargetFileWithMove Then
            MakeListViewItem.SubItems.Add(TransformFileSize(SynchronizationResultItem.SourceFileLength))
            ' Both parts of the date are shown in local time: the short date, two spaces, then the
            ' long time.
            MakeListViewItem.SubItems.Add(SynchronizationResultItem.SourceFileDate.ToLocalTime.ToShortDateString & "  " & SynchronizationResultItem.SourceFileDate.ToLocalTime.ToLongTimeString)
        Else
            MakeListViewItem.SubItems.Add("")
            MakeListViewItem.SubItems.Add("")
        End If
        MakeListViewItem.SubItems.Add(ConflictDescription) 'CurrentDescription
        MakeListViewItem.SubItems.Add(GetRelativeNameWithoutShortNameInListView(SynchronizationResultItem.RelativeNameWithoutShortName, SynchronizationResultItem.OriginalSyncAction, SynchronizationResult.SOURCE_OR_TARGET_FOLDER.TargetFolder)) 'TargetRelativeNameWithoutShortName
        ' This mirrors the source check: the target size and date stay blank for folders and for
        ' actions that create a target file or delete a source file.
        If SynchronizationResultItem.IsFolderAction = False And SynchronizationResultItem.OriginalSyncAction <> SYNC_RESULT_ACTION.CreateTargetFile _
            And SynchronizationResultItem.OriginalSyncAction <> SYNC_RESULT_ACTION.CreateTargetFileWithMove _
            And SynchronizationResultItem.OriginalSyncAction <> SYNC_RESULT_ACTION.DeleteSourceFile _
            And SynchronizationResultItem.OriginalSyncAction <> SYNC_RESULT_ACTION.DeleteSourceFileWithMove Then
            MakeListViewItem.SubItems.Add(TransformFileSize(SynchronizationResultItem.TargetFileLength))
            MakeListViewItem.SubItems.Add(SynchronizationResultItem.TargetFileDate.ToLocalTime.ToShortDateString & "  " & SynchronizationResultItem.TargetFileDate.ToLocalTime.ToLongTimeString)
        Else
            MakeListViewItem.SubItems.Add("")
            MakeListViewItem.SubItems.Add("")
        End If
        MakeListViewItem.SubItems.Add(ConflictDescription) 'CurrentDescription
        MakeListViewItem.SubItems.Add(SynchronizationResultItem.RuleNumber)
        If SynchronizationResultItem.SyncAction = SYNC_RESULT_ACTION.NoAction Then
            MakeListViewItem.ForeColor = Color.DimGray
        Else
            MakeListViewItem.ForeColor = SynchronizationResultItem.ForeColor
        End If

        ' UseItemStyleForSubItems is False, so each sub-item draws with its own colors. Copying
        ' the row's colors keeps the row uniform before the icon column is changed.
        For SubItemCounter = 0 To MakeListViewItem.SubItems.Count - 1
            MakeListViewItem.SubItems(SubItemCounter).BackColor = MakeListViewItem.BackColor
            MakeListViewItem.SubItems(SubItemCounter).ForeColor = MakeListViewItem.ForeColor
        Next SubItemCounter

        MakeListViewItem.SubItems(ColumnIndexActionIcon).ForeColor = Color.Transparent 'Required no background color in one column and not for all because that color would be visible
        If ItemIndex = 3 Then
            ImageIndexPos = -1
        End If

        ' Without a system small image list there is no icon. Otherwise a known ListViewImageIndex
        ' is used directly. An unknown one (-1) shows the default folder or file icon until the
        ' real index has been found.
        If SystemImageListManager.hSmallImageList.Equals(IntPtr.Zero) Then
            MakeListViewItem.ImageIndex = -1
        Else
            If SynchronizationResultItem.ListViewImageIndex = -1 And Not SystemImageListManager.hSmallImageList.Equals(IntPtr.Zero) Then
                ImageIndexPos = -1
                If SynchronizationResultItem.IsFolderAction Then
                    ImageIndexPos = SystemImageListManager.DefaultFolderIconIndex
                Else
                    ImageIndexPos = SystemImageListManager.DefaultFileIconIndex
                End If
                ' An item is queued for icon lookup at most once, because
                ' ImageIndexWillAlreadyBeRead is set when it is queued. The full path is built
                ' from the source or target root chosen by UseSourceOrTargetForIcon, plus the
                ' relative folder and the short name. A file whose index SystemImageListManager
                ' already knows uses it at once and is not queued. Nothing is queued while
                ' SkipReadingImageIndexListView is set, and the flag then stays unset so that a
                ' later call can queue the item.
                If Not SynchronizationResultItem.ImageIndexWillAlreadyBeRead Then
                    Dim ReadIndexIcons As Boolean
                    Dim CurrentItemsToRetrieveImageIndex As FilesForm.ICON_INFORMATION

                    ReadIndexIcons = True
                    CurrentItemsToRetrieveImageIndex.CurrentKey = SynchronizationResultItem.PrimaryKey
                    CurrentItemsToRetrieveImageIndex.IconForListView = True
                    CurrentItemsToRetrieveImageIndex.IsFolder = SynchronizationResultItem.IsFolderAction
                    If SynchronizationResultItem.UseSourceOrTargetForIcon = SynchronizationResult.SOURCE_OR_TARGET_FOLDER.SourceFolder Then
                        CurrentItemsToRetrieveImageIndex.FileOrFolderName = SynchronizationResultItem.StartSourceFolder & "\" & SynchronizationResultItem.RelativeNameWithoutShortName
                        CurrentItemsToRetrieveImageIndex.IsSymBolicLinkOrJunction = SynchronizationResultItem.SourceIsSymBolicLinkOrJunction()
                    ElseIf SynchronizationResultItem.UseSourceOrTargetForIcon = SynchronizationResult.SOURCE_OR_TARGET_FOLDER.TargetFolder Then
                        CurrentItemsToRetrieveImageIndex.FileOrFolderName = SynchronizationResultItem.StartTargetFolder & "\" & SynchronizationResultItem.RelativeNameWithoutShortName
                        CurrentItemsToRetrieveImageIndex.IsSymBolicLinkOrJunction = SynchronizationResultItem.TargetIsSymBolicLinkOrJunction()
                    End If
                    CurrentItemsToRetrieveImageIndex.FileOrFolderName = FolderWithSlash(CurrentItemsToRetrieveImageIndex.FileOrFolderName) & SynchronizationResultItem.ShortName
                    If Not CurrentItemsToRetrieveImageIndex.IsFolder AndAlso SystemImageListManager.SystemFileIconIndexAlreadyFound(CurrentItemsToRetrieveImageIndex.FileOrFolderName, CurrentItemsToRetrieveImageIndex.ImageIndex) Then
                        ImageIndexPos = CurrentItemsToRetrieveImageIndex.ImageIndex
                        ReadIndexIcons = False
                    End If

                    If ReadIndexIcons And Not SkipReadingImageIndexListView Then
                        ' The request is marked as unresolved with -1 before it is added to
                        ' ItemsToRetrieveImageIndex and GetIconInformation is called.
                        CurrentItemsToRetrieveImageIndex.ImageIndex = -1
                        ItemsToRetrieveImageIndex.Add(CurrentItemsToRetrieveImageIndex)
                        SynchronizationResultItem.ImageIndexWillAlreadyBeRead = True
                        GetIconInformation()

                    End If
                End If

                ' When no index above -1 was found, the row keeps the ListViewItem's default
                ' ImageIndex.
                If ImageIndexPos > -1 Then
                    MakeListViewItem.ImageIndex = ImageIndexPos
                End If
            Else
                MakeListViewItem.ImageIndex = SynchronizationResultItem.ListViewImageIndex
            End If
        End If

    End Function

    ''' <summary>
    ''' For example, DeleteTargetFile gives an empty source column while the target column shows the
    ''' relative folder; CreateTargetFolder gives the reverse. An action in neither list shows the
    ''' name in both columns.
    ''' </summary>
    Private Function GetRelativeNameWithoutShortNameInListView(ByVal CurrentRelativeNameWithoutShortName As String, _
        ByVal CurrentAction As SynchronizationResult.SYNC_RESULT_ACTION, ByVal SourceOrTarget As SynchronizationResult.SOURCE_OR_TARGET_FOLDER) As String

        '    Column for SOURCE relative name:
        '      EMPTY for actions that create on source or delete on target
        '      Otherwise the relative name without short name
        '
        '    Column for TARGET relative name:
        '      Same logic, inverted with respect to the SOURCE column

        If SourceOrTarget = SynchronizationResult.SOURCE_OR_TARGET_FOLDER.SourceFolder Then
            If (CurrentAction = SYNC_RESULT_ACTION.CreateSourceFolder) Or (CurrentAction = SYNC_RESULT_ACTION.DeleteTargetFolder) _
                Or (CurrentAction = SYNC_RESULT_ACTION.CreateSourceFile) Or (CurrentAction = SYNC_RESULT_ACTION.CreateSourceFileWithMove) _
                Or (CurrentAction = SYNC_RESULT_ACTION.DeleteTargetFile) Or (CurrentAction = SYNC_RESULT_ACTION.DeleteTargetFileWithMove) Then
                GetRelativeNameWithoutShortNameInListView = ""
            Else
                GetRelativeNameWithoutShortNameInListView = CurrentRelativeNameWithoutShortName
            End If
        Else
            If (CurrentAction = SYNC_RESULT_ACTION.CreateTargetFolder) Or (CurrentAction = SYNC_RESULT_ACTION.DeleteSourceFolder) _
            Or (CurrentAction = SYNC_RESULT_ACTION.CreateTargetFile) Or (CurrentAction = SYNC_RESULT_ACTION.CreateTargetFileWithMove) _
            Or (CurrentAction = SYNC_RESULT_ACTION.DeleteSourceFile) Or (CurrentAction = SYNC_RESULT_ACTION.DeleteSourceFileWithMove) Then
                GetRelativeNameWithoutShortNameInListView = ""
            Else
                GetRelativeNameWithoutShortNameInListView = CurrentRelativeNameWithoutShortName
            End If

        End If


    End Function

End Class

' Handles the field-level behaviour of the rule editing dialog. Most control events route to a
' shared refresh helper (sync-type explanation, history, hashing or filter enabling), so each
' handler stays one line. The history folder box stores its value on Enter in OldFieldValue so
' that Leave warns only about a path that changed. SetFieldsOnRightPositionDependenOnLabelLength
' lines up inputs to the right of the widest label in each group box, chaining later controls off
' earlier ones. The file filter links convert between a single-line pipe-separated box and a
' one-pattern-per-line EditFilter dialog, and ValidRuleData reports through its ByRef message why
' a source/target pair is rejected.
Partial Public Class EditRuleForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Written only by HistoryFolder_Enter and read only by HistoryFolder_Leave, so it holds the
    ''' history folder text as it was when the box last got focus.
    ''' </summary>
    Private OldFieldValue As String

    ''' <summary>
    ''' Shared by both folder boxes; every drag over them shows the copy effect, without checking
    ''' the data format.
    ''' </summary>
    Private Sub SourceFolder_DragEnter(sender As Object, e As DragEventArgs) Handles TargetFolder.DragEnter, SourceFolder.DragEnter
        e.Effect = DragDropEffects.Copy
    End Sub

    ''' <summary>
    ''' This handler and the three below all refresh the same explanation label and conflict
    ''' warning, so any conflict combo change is reflected at once.
    ''' </summary>
    Private Sub ActionSourceFileAddedTargetFileAdded_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ActionSourceFileAddedTargetFileAdded.SelectedIndexChanged
        FillSyncTypeExplanationLabelAndConflictWarning()
    End Sub

    Private Sub ActionSourceFileChangedTargetFileChanged_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ActionSourceFileChangedTargetFileChanged.SelectedIndexChanged
        FillSyncTypeExplanationLabelAndConflictWarning()
    End Sub

    Private Sub ActionSourceFileDeletedTargetFileChanged_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ActionSourceFileDeletedTargetFileChanged.SelectedIndexChanged
        FillSyncTypeExplanationLabelAndConflictWarning()
    End Sub

    Private Sub ActionSourceFileChangedTargetFileDeleted_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ActionSourceFileChangedTargetFileDeleted.SelectedIndexChanged
        FillSyncTypeExplanationLabelAndConflictWarning()
    End Sub


    ''' <summary>
    ''' Remembers the text before editing so Leave can tell whether the user actually changed it;
    ''' the text is selected so typing replaces it.
    ''' </summary>
    Private Sub HistoryFolder_Enter(sender As Object, e As EventArgs) Handles HistoryFolder.Enter
        OldFieldValue = HistoryFolder.Text
        HistoryFolder.SelectAll()
    End Sub

    ''' <summary>
    ''' The text is normalised before the comparison, so an edit that only adds a trailing separator
    ''' compares equal to the old value when FolderWithoutSlash strips it, and no existence check
    ''' runs.
    ''' </summary>
    Private Sub HistoryFolder_Leave(sender As Object, e As EventArgs) Handles HistoryFolder.Leave
        'only check if needed (if changed in order to avoid an error message if i.e. a previous installed but deleted network share
        'does not exist 
        HistoryFolder.Text = Trim(FolderWithoutSlash(HistoryFolder.Text))
        ' An empty history folder always gets Message0143, whether or not it was edited.
        If Len(HistoryFolder.Text) > 0 Then
            If OldFieldValue <> HistoryFolder.Text Then
                ' The warning needs both checks to fail, so a path whose parent exists (for
                ' example a history folder not created yet) is accepted silently.
                If Not FolderExists(HistoryFolder.Text, False, Nothing) AndAlso Not FolderExists(GetPathFromFileOrFolderName(HistoryFolder.Text), False, Nothing) Then
                    MsgBoxEx(GetResourceString("Message0140", HistoryFolder.Text, Nothing, Nothing), MsgBoxStyle.Exclamation, Nothing)
                End If
            End If
        Else
            MsgBoxEx(GetResourceString("Message0143", Nothing, Nothing, Nothing), MsgBoxStyle.Exclamation, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' One handler serves all four delete-handling options; enabling runs first, and the history
    ''' path is only filled in for the two time-stamped modes.
    ''' </summary>
    Private Sub HandlingDeletedFiles_Click(sender As Object, e As EventArgs) Handles DeleteTimeStampedFilesToFolder.Click, DeleteFilesToTimeStampedFolder.Click, DeleteFilesPermanently.Click, DeleteFilesToRecycleBin.Click
        EnableDisableHistoryFields()
        If DeleteFilesToTimeStampedFolder.Checked Or DeleteTimeStampedFilesToFolder.Checked Then FillHistoryFolder()
    End Sub

    Private Sub DeleteFilesFromHistory_Click(sender As Object, e As EventArgs) Handles DeleteFilesFromHistory.Click
        EnableDisableHistoryFields()
    End Sub


    ''' <summary>
    ''' Re-evaluates the hashing option controls whenever verification is switched on or off.
    ''' </summary>
    Private Sub VerifySynchronizationResult_Click(sender As Object, e As EventArgs) Handles VerifySynchronizationResult.Click
        EnableDisableHashingFields()
    End Sub

    Private Sub CopyActionTargetFileNewerThanSourceFile_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CopyActionTargetFileNewerThanSourceFile.SelectedIndexChanged
        FillSyncTypeExplanationLabelAndConflictWarning()
    End Sub

    Private Sub LinkLabelHistoryFolder_Click(sender As Object, e As EventArgs) Handles LinkLabelHistoryFolder.Click
        ' The browse dialog opens at the link label's screen position, converted through its
        ' parent because Location is relative to that container.
        Dim NewVal = BrowseForFolder(Me, HistoryFolder.Text, LinkLabelHistoryFolder.Parent.PointToScreen(LinkLabelHistoryFolder.Location))
        ' A cancelled browse yields an empty or Nothing result, which VB compares as not greater
        ' than "", so the box keeps its old text.
        If NewVal > "" Then HistoryFolder.Text = NewVal
        ' When the box did not already have focus, Focus raises Enter after the text is set, so
        ' the browsed path becomes OldFieldValue and Leave skips the existence warning unless the
        ' user edits it further.
        HistoryFolder.Focus()
    End Sub

    ''' <summary>
    ''' Returns False with a message for a blank source or target, or when both are equal ignoring
    ''' case and surrounding spaces; for example "C:\A " and "c:\a" are rejected with Message0038.
    ''' </summary>
    Private Function ValidRuleData(SourceFolder As String, TargetFolder As String, ByRef message As String) As Boolean
        ValidRuleData = False
        If Trim(SourceFolder) = "" Or Trim(TargetFolder) = "" Then
            message = GetResourceString("Message0139", SourceFolder, Nothing, Nothing)
        ElseIf Trim(LCase(SourceFolder)) = Trim(LCase(TargetFolder)) Then
            message = GetResourceString("Message0038", Nothing, Nothing, Nothing)
        Else
            ValidRuleData = True
        End If
    End Function

    Private Sub SetWindowText()
        ' The caption is the LabelRuleDetails resource, " - " and the rule number, with " - " and
        ' the description appended when the description is not blank.
        Me.Text = GetResourceString("LabelRuleDetails", Nothing, Nothing, Nothing) + " - " + RuleNumber.Text
        If Trim(RuleDescription.Text) > "" Then Me.Text = Me.Text + " - " + RuleDescription.Text
    End Sub


    ''' <summary>
    ''' Str puts a leading space before a positive number, so
    ''' 30 gives " 30" with length 3, which covers every digit. Any failure is swallowed, so
    ''' entering the box never raises an error.
    ''' </summary>
    Private Sub DeleteMovedFilesAfterNumber_Enter(sender As Object, e As EventArgs) Handles DeleteMovedFilesAfterNumber.Enter
        Try
            'make sure full value is selected 
            DeleteMovedFilesAfterNumber.Select(0, Len(Str(DeleteMovedFilesAfterNumber.Value)))
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Each block aligns inputs after the end of the widest label in a group; when the helper
    ''' returns zero or less, those controls keep their designer positions.
    ''' </summary>
    Private Sub SetFieldsOnRightPositionDependenOnLabelLength()
        Dim x = GetEndPositionOfLongestControlInGroup(GroupBoxGeneral, LabelRuleNumber, False)
        If x > 0 Then
            ' Worked example: a label end of 120 gives Left 145, and in a 600 wide group box the
            ' width becomes 600 - 145 - 8 = 447, leaving an 8 pixel right margin.
            x = x + 25 'some spaces extra between
            RuleNumber.Left = x
            SourceFolder.Left = x
            SourceFolder.Width = GroupBoxGeneral.Width - SourceFolder.Left - 8
            TargetFolder.Left = x
            TargetFolder.Width = SourceFolder.Width
            RuleDescription.Left = x
            RuleDescription.Width = SourceFolder.Width
            IncludeSubFolders.Left = x
        End If
        ' Places the explanation label to the right of the sync-type options rather than after a
        ' label column.
        x = GetEndPositionOfLongestControlInGroup(GroupBoxAction, SyncTypeBackup, True)
        If x > 0 Then
            x = x + 20 'some spaces extra between
            LabelSyncTypeExplanation.Left = x
            LabelSyncTypeExplanation.Width = GroupBoxAction.Width - LabelSyncTypeExplanation.Left - 8
        End If
        x = GetEndPositionOfLongestControlInGroup(GroupBoxFileFilter, LinkLabelFilterFileShouldMatch, False)
        If x > 0 Then
            x = x + 25 'some spaces extra between
            FilterFileShouldMatch.Left = x
            FilterFileShouldMatch.Width = GroupBoxFileFilter.Width - FilterFileShouldMatch.Left - 8
            FilterFileShouldNotMatch.Left = x
            FilterFileShouldNotMatch.Width = FilterFileShouldMatch.Width
        End If
        'temp calculation to see if there is indent. labels need, so right label starts at same point 
        Dim ComboLeft As Double
        Dim CopyConflictsLabelEnd As Integer
        Dim SyncConflictsLabelEnd As Integer
        CopyConflictsLabelEnd = GetEndPositionOfLongestControlInGroup(GroupBoxCopyConflicts, LabelCopyActionTargetFileNewerThanSourceFile, False)
        SyncConflictsLabelEnd = GetEndPositionOfLongestControlInGroup(GroupBoxSyncConflicts, LabelActionSourceFileAddedTargetFileAdded, False)
        ' Combo boxes in both conflict groups share one left edge derived from both groups' label
        ' ends, so the columns line up across the two group boxes; every combo takes the
        ' copy-conflict combo's width.
        If CopyConflictsLabelEnd + SyncConflictsLabelEnd > 0 Then
            ComboLeft = SyncLibrary.Max(CopyConflictsLabelEnd, SyncConflictsLabelEnd)
            ComboLeft = ComboLeft + 15 'some spaces extra between
            ' ComboLeft is a Double, so assigning it to Left converts it to an Integer.
            CopyActionTargetFileNewerThanSourceFile.Left = ComboLeft
            CopyActionTargetFileNewerThanSourceFile.Width = GroupBoxCopyConflicts.Width - CopyActionTargetFileNewerThanSourceFile.Left - 8
            ActionSourceFileAddedTargetFileAdded.Left = ComboLeft
            ActionSourceFileChangedTargetFileChanged.Left = ComboLeft
            ActionSourceFileDeletedTargetFileChanged.Left = ComboLeft
            ActionSourceFileChangedTargetFileDeleted.Left = ComboLeft

            ActionSourceFileAddedTargetFileAdded.Width = CopyActionTargetFileNewerThanSourceFile.Width
            ActionSourceFileChangedTargetFileChanged.Width = CopyActionTargetFileNewerThanSourceFile.Width
            ActionSourceFileDeletedTargetFileChanged.Width = CopyActionTargetFileNewerThanSourceFile.Width
            ActionSourceFileChangedTargetFileDeleted.Width = CopyActionTargetFileNewerThanSourceFile.Width
        End If
        ' From here on each control is placed right after its predecessor's right edge with a
        ' small gap, keeping its own Y, so the order matters: every line reads a position that a
        ' line above may just have set.
        HistoryFolder.Location = New Point(LinkLabelHistoryFolder.Location.X + LinkLabelHistoryFolder.Width + 2, HistoryFolder.Location.Y)
        HistoryFolder.Width = GroupBoxHistory.Width - HistoryFolder.Left - 8
        DeleteMovedFilesAfterNumber.Location = New Point(DeleteFilesFromHistory.Location.X + DeleteFilesFromHistory.Width + 2, DeleteMovedFilesAfterNumber.Location.Y)
        DeleteMovedFilesAfterTimeType.Location = New Point(DeleteMovedFilesAfterNumber.Location.X + DeleteMovedFilesAfterNumber.Width + 4, DeleteMovedFilesAfterTimeType.Location.Y)
        'groupbox Commands
        x = GetEndPositionOfLongestControlInGroup(GroupBoxCommands, LabelCommandBeforeSync, False)
        If x > 0 Then
            x = x + 25 'some spaces extra between
            CommandBeforeSynchronization.Left = x
            CommandBeforeSynchronization.Width = GroupBoxCommands.Width - CommandBeforeSynchronization.Left - 8
            CommandAfterSynchronization.Left = x
            CommandAfterSynchronization.Width = CommandBeforeSynchronization.Width
            WaitUntilCommandIsReady.Left = x
            RunCommandsAlsoDuringScan.Left = x
        End If
        'attribute filters
        FilterFilesChangedLastDaysValue.Location = New Point(FilterFilesChangedLastDaysActive.Location.X + FilterFilesChangedLastDaysActive.Width + 2, FilterFilesChangedLastDaysValue.Location.Y)
        LabelFilesChangedLastDays_2.Location = New Point(FilterFilesChangedLastDaysValue.Location.X + FilterFilesChangedLastDaysValue.Width + 2, LabelFilesChangedLastDays_2.Location.Y)
        MaxMB.Location = New Point(FilterFilesMaximumSizeActive.Location.X + FilterFilesMaximumSizeActive.Width + 2, MaxMB.Location.Y)
        ' Reads MaxMB's position after the line above has moved it, so the trailing label follows
        ' the moved value box.
        LabelFilterFilesMaximumSize_2.Location = New Point(MaxMB.Location.X + MaxMB.Width + 2, LabelFilterFilesMaximumSize_2.Location.Y)
        FilterFoldersMaximumDateDate.Location = New Point(FilterFoldersMaximumDateActive.Location.X + FilterFoldersMaximumDateActive.Width + 2, FilterFoldersMaximumDateDate.Location.Y)
        FilterFoldersMaximumDateTime.Location = New Point(FilterFoldersMaximumDateDate.Location.X + FilterFoldersMaximumDateDate.Width + 2, FilterFoldersMaximumDateTime.Location.Y)
        LinkLabelFolderFilter.Location = New Point(FilterFoldersSkipSubfoldersActive.Location.X + FilterFoldersSkipSubfoldersActive.Width + 2, LinkLabelFolderFilter.Location.Y)
        LabelNoteCompareFilesByContent.Location = New Point(CompareFilesByContent.Location.X + CompareFilesByContent.Width + 10, LabelNoteCompareFilesByContent.Location.Y)
        VerifyResultWithCRC.Location = New Point(VerifySynchronizationResult.Location.X + VerifySynchronizationResult.Width + 14, VerifyResultWithCRC.Location.Y)
        VerifyResultWithMD5.Location = New Point(VerifyResultWithCRC.Location.X + VerifyResultWithCRC.Width + 8, VerifyResultWithMD5.Location.Y)
        VerifyResultWithSHA1.Location = New Point(VerifyResultWithMD5.Location.X + VerifyResultWithMD5.Width + 8, VerifyResultWithSHA1.Location.Y)

        Dim Extra As Integer
        ' Spreads the three attribute checkboxes across the group. Example: width 400 and checkbox
        ' widths 100, 90 and 80 leave 130; dividing by 3 gives 43.33, which is converted to 43
        ' when stored in the Integer.
        Extra = GroupBoxAttributeFilters.Width - (FilterIncludeReadOnly.Width + FilterIncludeSystem.Width + FilterIncludeHidden.Width)
        Extra = Extra / 3
        FilterIncludeSystem.Location = New Point(FilterIncludeReadOnly.Location.X + FilterIncludeReadOnly.Width + Extra, FilterIncludeSystem.Location.Y)
        FilterIncludeHidden.Location = New Point(FilterIncludeSystem.Location.X + FilterIncludeSystem.Width + Extra, FilterIncludeHidden.Location.Y)

        'assume about 80 is wide enough
        Dim CaptionWidth As Integer = 80
        ' Both navigation buttons get the width of the wider localized caption, never less than
        ' 80.
        CaptionWidth = Math.Max(TextRenderer.MeasureText(GetResourceString("LabelPreviousRule", Nothing, Nothing, Nothing), ButtonPreviousRule.Font).Width, CaptionWidth)
        CaptionWidth = Math.Max(TextRenderer.MeasureText(GetResourceString("LabelNextRule", Nothing, Nothing, Nothing), ButtonNextRule.Font).Width, CaptionWidth)
        ' Example: a caption measuring 95 with a Padding of 3 on each side (Size.Width 6) gives 95
        ' + 12 + 12 = 119.
        Dim ButtonWidth As Integer = CaptionWidth + 2 * ButtonPreviousRule.Padding.Size.Width + 12 '12 extra to be safe
        ' The gap between the buttons is captured before resizing so ButtonNextRule can be moved
        ' to keep the same gap.
        Extra = ButtonNextRule.Left - ButtonPreviousRule.Right
        ButtonPreviousRule.Width = ButtonWidth
        ButtonNextRule.Width = ButtonWidth
        ButtonNextRule.Location = New Point(ButtonPreviousRule.Location.X + ButtonPreviousRule.Width + Extra, ButtonNextRule.Location.Y)
    End Sub


    ''' <summary>
    ''' Enabling runs before filling so the history fields reflect the new state; the path is only
    ''' overwritten when the default location is now checked.
    ''' </summary>
    Private Sub UseDefaultHistoryLocation_CheckedChanged(sender As Object, e As EventArgs) Handles UseDefaultHistoryLocation.CheckedChanged
        EnableDisableHistoryFields()
        FillHistoryFolder()
    End Sub

    Private Sub FillHistoryFolder()
        ' Replaces whatever was typed with the target folder passed through FolderWithSlash and
        ' followed by DefaultShortFolderNameForHistory; with an empty target the box stays as it
        ' is.
        If UseDefaultHistoryLocation.Checked And TargetFolder.Text.Length > 0 Then HistoryFolder.Text = FolderWithSlash(TargetFolder.Text) + pCurrentOptions.DefaultShortFolderNameForHistory
    End Sub

    ''' <summary>
    ''' Shared by all three comparison radio buttons, so the note is shown exactly while comparing
    ''' by content is selected.
    ''' </summary>
    Private Sub CompareFilesByDateAndSize_CheckedChanged(sender As Object, e As EventArgs) Handles CompareFilesByContent.CheckedChanged, CompareFilesByDateAndSize.CheckedChanged, CompareFilesBySize.CheckedChanged
        LabelNoteCompareFilesByContent.Visible = CompareFilesByContent.Checked
    End Sub

    ''' <summary>
    ''' Each of the four filter checkboxes here re-runs the same enable/disable pass over the filter
    ''' value fields.
    ''' </summary>
    Private Sub FilterFilesChangedLastDaysActive_CheckedChanged(sender As Object, e As EventArgs) Handles FilterFilesChangedLastDaysActive.CheckedChanged
        EnableDisableFilterFields()
    End Sub

    Private Sub FilterFilesMaximumSizeActive_CheckedChanged(sender As Object, e As EventArgs) Handles FilterFilesMaximumSizeActive.CheckedChanged
        EnableDisableFilterFields()
    End Sub
    Private Sub FilterFoldersMaximumDateActive_CheckedChanged(sender As Object, e As EventArgs) Handles FilterFoldersMaximumDateActive.CheckedChanged
        EnableDisableFilterFields()
    End Sub

    Private Sub FilterFoldersSkipSubfoldersActive_CheckedChanged(sender As Object, e As EventArgs) Handles FilterFoldersSkipSubfoldersActive.CheckedChanged
        EnableDisableFilterFields()
    End Sub

    ''' <summary>
    ''' The empty-folder sync option, the skip-subfolders filter and its link are usable only while
    ''' subfolders are included.
    ''' </summary>
    Private Sub EnableDisableSubFolderFields()
        SyncEmptySubFolders.Enabled = IncludeSubFolders.Checked
        FilterFoldersSkipSubfoldersActive.Enabled = IncludeSubFolders.Checked
        LinkLabelFolderFilter.Enabled = IncludeSubFolders.Checked
    End Sub
    ''' <summary>
    ''' Converts between the pipe-separated box and one pattern per line in the dialog; Cancel
    ''' leaves the box unchanged.
    ''' </summary>
    Private Sub LinkFileFilter_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabelFilterFileShouldMatch.LinkClicked, LinkLabelFilterFileShouldNotMatch.LinkClicked
        Dim EditFilterForm As New EditFilter
        Dim Entries() As String
        Dim i As Integer
        Dim TextBoxToChange As TextBox
        Dim CaptionText As String = ""

        'NOW SHOW ALL ENTRIES IN SEPARATE LINES IN STEAD OF SEPARATED BY |
        If CType(sender, LinkLabel).Name = "LinkLabelFilterFileShouldMatch" Then
            TextBoxToChange = FilterFileShouldMatch
            CaptionText = LinkLabelFilterFileShouldMatch.Text
        Else
            TextBoxToChange = FilterFileShouldNotMatch
            CaptionText = LinkLabelFilterFileShouldNotMatch.Text
        End If
        EditFilterForm.TextBoxPatterns.Text = ""
        If TextBoxToChange.Text > "" Then
            ' Both "|" and ":" act as separators. Example: "*.tmp | *.bak" becomes "*.tmp", CrLf,
            ' "*.bak", then a final CrLf from the step below.
            Entries = TextBoxToChange.Text.Split(New String() {"|", ":"}, StringSplitOptions.RemoveEmptyEntries)
            For i = 0 To Entries.Length - 1
                If Trim(Entries(i)) > "" Then
                    If i > 0 Then EditFilterForm.TextBoxPatterns.Text = EditFilterForm.TextBoxPatterns.Text + vbCrLf
                    EditFilterForm.TextBoxPatterns.Text = EditFilterForm.TextBoxPatterns.Text + Trim(Entries(i))
                End If
            Next
            If EditFilterForm.TextBoxPatterns.Text <> "" Then EditFilterForm.TextBoxPatterns.Text = EditFilterForm.TextBoxPatterns.Text + vbCrLf
        End If
        EditFilterForm.StartPosition = FormStartPosition.CenterParent
        EditFilterForm.Text = CaptionText
        EditFilterForm.ShowDialog(Me)
        ' The dialog's DialogResult is checked after ShowDialog returns; OK with an empty text
        ' clears the filter box.
        If EditFilterForm.DialogResult = Windows.Forms.DialogResult.OK Then
            TextBoxToChange.Text = ""
            If EditFilterForm.TextBoxPatterns.Text > "" Then
                ' Splits on CrLf, bare LF, "|" and ":", trims each entry and joins them with " |
                ' ", so the lines "a" and "b" come back as "a | b".
                Entries = EditFilterForm.TextBoxPatterns.Text.Split(New String() {vbCrLf, vbLf, "|", ":"}, StringSplitOptions.RemoveEmptyEntries)
                For i = 0 To Entries.Length - 1
                    If Trim(Entries(i)) > "" Then
                        If i > 0 Then TextBoxToChange.Text = TextBoxToChange.Text + " | "
                        TextBoxToChange.Text = TextBoxToChange.Text + Trim(Entries(i))
                    End If
                Next
            End If
        End If
    End Sub

End Class

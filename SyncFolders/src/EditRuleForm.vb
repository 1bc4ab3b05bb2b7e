' Runs the dialog for editing one synchronization rule, and keeps its controls consistent with the
' rule list held by MainForm. SetLanguageDependentData localizes every caption and then fixes up
' layout. FillLabelsAndEnableFields enables or disables dependent controls from the current
' checkbox and radio states, and it must run again whenever MainForm loads a different rule into
' the form. Saving and navigation both find the rule by the text in RuleNumber through
' MainForm.GetRuleIndexViaRuleNumber, where -1 means the rule is not yet in the list.
' OldFieldValue is shared by both folder boxes and SubfoldersToExcludeForRule holds the subfolder
' exclusions for the rule being edited.
Imports System.Security.Cryptography

Partial Public Class EditRuleForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Comparison radio button whose caption is localized in SetLanguageDependentData. It is
    ''' declared WithEvents so that handlers in the class can attach to it with a Handles clause.
    ''' </summary>
    Friend WithEvents CompareFilesByDateOnly As System.Windows.Forms.RadioButton

#Region "Private methods and event handlers"

    ' Sets the text according to the language
    Private Sub SetLanguageDependentData()
        Dim FillSpaces As String
        Dim CountChar As Integer
        Dim SpaceWidth As Integer = 0

        CountChar = 0

        ' Tab captions get a few literal spaces on each side, so each tab header is wider than its
        ' bare resource text. The padding is not the same on every tab.
        TabGeneral.Text = "   " & GetResourceString("LabelGeneral") & "   "
        TabFilters.Text = "    " & GetResourceString("LabelFilters") & "   "
        TabCompare.Text = "  " & GetResourceString("LabelCompare") & "   "
        TabVersioning.Text = "   " & GetResourceString("LabelVersioning") & "   "
        TabAdvanced.Text = "   " & GetResourceString("LabelAdvanced") & "   "

        GroupBoxGeneral.Text = GetResourceString("LabelGeneral")
        GroupBoxAction.Text = GetResourceString("LabelAction")
        LabelRuleNumber.Text = GetResourceString("LabelRule")
        LabelSourceFolder.Text = GetResourceString("LabelSourceFolder")
        LabelTargetFolder.Text = GetResourceString("LabelTargetFolder")
        LabelDescription.Text = GetResourceString("LabelDescription")
        IncludeSubFolders.Text = GetResourceString("LabelIncludeSubfolders")


        ' Calculate minimal number of spaces needed to get to the next line.
        FillSpaces = "  "
        CountChar = 0
        SpaceWidth = 0

        ' The space is measured with the graphics and font of SyncTypeCopy because the padding
        ' built below is put in front of that radio button's caption. Using disposes the Graphics
        ' object when the measurement is done.
        Using g As Graphics = SyncTypeCopy.CreateGraphics
            ' CInt rounds the measured width, so a space narrower than half a pixel comes out as
            ' 0. The guard below exists for that case, because a width of 0 would keep the while
            ' loop from ever ending.
            SpaceWidth = CInt(g.MeasureString(" ", SyncTypeCopy.Font).Width)
        End Using
        ' Safety first - the width of a space must never be 0
        If SpaceWidth <= 0 Then
            SpaceWidth = 1
        End If

        ' Adds one space per pass until the spaces counted cover the width of PictureBoxCopy. With
        ' SpaceWidth 4 and a picture width of 30, the loop stops at CountChar 8 (32 is not less
        ' than 30), so FillSpaces holds the two initial spaces plus 8, giving 10.
        While (CountChar * SpaceWidth) < PictureBoxCopy.Width
            CountChar = CountChar + 1
            FillSpaces = FillSpaces & " "
        End While

        ' All three sync type captions get the same prefix, so their text lines up past the span
        ' of the picture box.
        SyncTypeCopy.Text = FillSpaces & GetResourceString("LabelSyncTypeCopy")
        SyncTypeBackup.Text = FillSpaces & GetResourceString("LabelSyncTypeBackup")
        SyncTypeSynchronize.Text = FillSpaces & GetResourceString("LabelSyncTypeSynchronize")

        GroupBoxFileFilter.Text = GetResourceString("LabelFileNameFilters")
        LinkLabelFilterFileShouldMatch.Text = GetResourceString("LabelFilterFileShouldMatch")
        LinkLabelFilterFileShouldNotMatch.Text = GetResourceString("LabelFilterFileShouldNotMatch")

        GroupBoxAttributeFilters.Text = GetResourceString("LabelInclude")

        GroupBoxFilterOther.Text = GetResourceString("LabelOtherFilters")
        FilterFilesChangedLastDaysActive.Text = GetResourceString("LabelFilterFilesChangedLastDays_1")
        LabelFilesChangedLastDays_2.Text = GetResourceString("LabelFilterFilesChangedLastDays_2")

        FilterFilesMaximumSizeActive.Text = GetResourceString("LabelFilterFilesMaximumSize_1")
        LabelFilterFilesMaximumSize_2.Text = GetResourceString("LabelFilterFilesMaximumSize_2")

        FilterFilesSkipZeroByteFiles.Text = GetResourceString("LabelFilterFilesSkipZeroByteFiles")

        FilterFoldersMaximumDateActive.Text = GetResourceString("LabelOnlySubfoldersCreatedBefore")
        FilterFoldersSkipSubfoldersActive.Text = GetResourceString("LabelSkipSpecificSubfolders")

        FilterIncludeReadOnly.Text = GetResourceString("LabelReadOnlyFilesAndFolders")
        FilterIncludeSystem.Text = GetResourceString("LabelSystemFilesAndFolders")
        FilterIncludeHidden.Text = GetResourceString("LabelHiddenFilesAndFolders")

        LinkLabelFolderFilter.Text = GetResourceString("LabelFolderFilter")

        ButtonNextRule.Text = GetResourceString("LabelNextRule")
        ButtonPreviousRule.Text = GetResourceString("LabelPreviousRule")
        OK_Button.Text = GetResourceString("LabelOK")
        Cancel_Button.Text = GetResourceString("LabelCancel")

        GroupBoxComparison.Text = GetResourceString("LabelCompareFiles")
        CompareFilesBySize.Text = GetResourceString("LabelCompareFilesBySize")
        CompareFilesByDateOnly.Text = GetResourceString("LabelCompareFilesByDate")
        CompareFilesByDateAndSize.Text = GetResourceString("LabelCompareFilesByDateAndSize")
        CompareFilesByContent.Text = GetResourceString("LabelCompareFilesByContent")
        LabelNoteCompareFilesByContent.Text = GetResourceString("Message0205")

        GroupBoxCopyConflicts.Text = GetResourceString("LabelCopyConflicts") + " - " + GetResourceString("LabelDefaultAction")
        GroupBoxSyncConflicts.Text = GetResourceString("LabelSynchronizationConflicts") + " - " + GetResourceString("LabelDefaultAction")

        LabelCopyActionTargetFileNewerThanSourceFile.Text = GetResourceString("LabelTargetFileNewerThanSourceFile")
        ' Each item of the combo box is replaced in place by a resource whose key ends in its
        ' 1-based position (Option1, Option2, and so on). The number of items set in the designer
        ' therefore decides how many option resources are read.
        For cnter = 1 To CopyActionTargetFileNewerThanSourceFile.Items.Count
            CopyActionTargetFileNewerThanSourceFile.Items(cnter - 1) = GetResourceString("LabelCopyActionTargetFileNewerThanSourceFileOption" & cnter.ToString)
        Next
        LabelActionSourceFileAddedTargetFileAdded.Text = GetResourceString("LabelSourceFileAddedTargetFileAdded")
        For cnter = 1 To ActionSourceFileAddedTargetFileAdded.Items.Count
            ActionSourceFileAddedTargetFileAdded.Items(cnter - 1) = GetResourceString("LabelActionSourceFileAddedTargetFileAddedOption" & cnter.ToString)
        Next
        LabelActionSourceFileChangedTargetFileChanged.Text = GetResourceString("LabelSourceFileChangedTargetFileChanged")
        For cnter = 1 To ActionSourceFileChangedTargetFileChanged.Items.Count
            ActionSourceFileChangedTargetFileChanged.Items(cnter - 1) = GetResourceString("LabelActionSourceFileChangedTargetFileChangedOption" & cnter.ToString)
        Next
        LabelActionSourceFileDeletedTargetFileChanged.Text = GetResourceString("LabelSourceFileDeletedTargetFileChanged")
        For cnter = 1 To ActionSourceFileDeletedTargetFileChanged.Items.Count
            ActionSourceFileDeletedTargetFileChanged.Items(cnter - 1) = GetResourceString("LabelActionSourceFileDeletedTargetFileChangedOption" & cnter.ToString)
        Next
        LabelActionSourceFileChangedTargetFileDeleted.Text = GetResourceString("LabelSourceFileChangedTargetFileDeleted")
        For cnter = 1 To ActionSourceFileChangedTargetFileDeleted.Items.Count
            ActionSourceFileChangedTargetFileDeleted.Items(cnter - 1) = GetResourceString("LabelActionSourceFileChangedTargetFileDeletedOption" & cnter.ToString)
        Next

        GroupBoxHandlingDeletedFiles.Text = GetResourceString("LabelHandlingDeletedFiles")
        DeleteFilesPermanently.Text = GetResourceString("LabelDeleteFilesPermanently")
        DeleteFilesToRecycleBin.Text = GetResourceString("LabelDeleteFilesToRecycleBin")
        DeleteTimeStampedFilesToFolder.Text = GetResourceString("LabelDeleteTimeStampedFilesToFolder")
        DeleteFilesToTimeStampedFolder.Text = GetResourceString("LabelDeleteFilesToTimeStampedFolder")

        GroupBoxHistory.Text = GetResourceString("LabelHistory")
        UseDefaultHistoryLocation.Text = GetResourceString("LabelUseDefaultFolderForHistory")
        LinkLabelHistoryFolder.Text = GetResourceString("LabelHistoryFolder")
        DeleteFilesFromHistory.Text = GetResourceString("LabelDeleteFilesFromHistory")

        ' Writing to Items(0) through Items(2) needs the three items to exist already; a list with
        ' fewer items makes the indexer throw.
        DeleteMovedFilesAfterTimeType.Items(0) = GetResourceString("LabelAfterDays")
        DeleteMovedFilesAfterTimeType.Items(1) = GetResourceString("LabelAfterMonths")
        DeleteMovedFilesAfterTimeType.Items(2) = GetResourceString("LabelAfterYears")

        ' The history folder box is moved after the link label's caption is localized. It starts
        ' 18 pixels to the right of the label and stretches to 6 pixels short of the group box's
        ' right edge. For example, with the label ending at 120 and a group 400 wide, X becomes
        ' 138 and the width 256.
        HistoryFolder.Location = New Point((LinkLabelHistoryFolder.Right + 18), HistoryFolder.Location.Y)
        HistoryFolder.Width = (GroupBoxHistory.Width - HistoryFolder.Location.X - 6)

        GroupBoxAdvancedOptions.Text = GetResourceString("LabelOptions")
        SyncEmptySubFolders.Text = GetResourceString("LabelSynchronizeEmptySubfolders")
        SyncOnlyIfFilesExistOnBothSides.Text = GetResourceString("LabelSyncOnlyIfFilesExistInSourceAndTarget")
        SyncLockedFiles.Text = GetResourceString("LabelTryToSyncLockedFiles")
        VerifySynchronizationResult.Text = GetResourceString("LabelVerifySyncResultsWithHashing")

        GroupBoxCommands.Text = GetResourceString("LabelCommands")
        LabelCommandBeforeSync.Text = GetResourceString("LabelCommandBeforeSync")
        LabelCommandAfterSync.Text = GetResourceString("LabelCommandAfterSync")
        WaitUntilCommandIsReady.Text = GetResourceString("LabelWailUntilCommandIsReady")
        RunCommandsAlsoDuringScan.Text = GetResourceString("LabelRunCommandsAlsoDuringScan")

        UseSyncDatabase.Text = GetResourceString("LabelUseDatabaseToTrackChanges")
        IncludeNTFSJunctions.Text = GetResourceString("LabelIncludeNTFSJunctions")

        ' Called only after every caption above has been assigned, so it sees the final localized
        ' text.
        SetFieldsOnRightPositionDependenOnLabelLength()
    End Sub

    ''' <summary>
    ''' Saves the rule only when ContinueAfterAllChecks passes. The lookup by rule number decides
    ''' between adding and modifying, because an index of -1 means the number is not yet in
    ''' MainForm's list. AddOrModifyRuleInList receives only the index and the flag, no field
    ''' values.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Dim RuleIndex As Integer
        Dim IsNewRule As Boolean

        If Not ContinueAfterAllChecks() Then Exit Sub

        ' At this point we have a ruleNumber. Get the rule index for that number.
        RuleIndex = MainForm.GetRuleIndexViaRuleNumber(RuleNumber.Text)
        IsNewRule = (RuleIndex = -1)

        ' If this is a new folder pair, RuleIndex will be -1
        MainForm.AddOrModifyRuleInList(RuleIndex, IsNewRule)

        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        ' Cancel sets DialogResult before closing; the OK path closes without setting it.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Returns False unless every check passes. It leaves early on invalid folder data, and also
    ''' when the user answers No to the duplicate folder pair question.
    ''' </summary>
    Private Function ContinueAfterAllChecks() As Boolean
        Dim ErrMsg As String

        ContinueAfterAllChecks = False
        ErrMsg = ""

        If Not DeleteFilesPermanently.Checked AndAlso Not DeleteFilesToRecycleBin.Checked AndAlso Not DeleteFilesToTimeStampedFolder.Checked Then
        End If

        ' General checks    
        If Not ValidRuleData(SourceFolder.Text, TargetFolder.Text, ErrMsg) Then
            ' The message composed by ValidRuleData is shown, and the save is abandoned with the
            ' result still False.
            MsgBoxEx(ErrMsg, vbExclamation)
            Exit Function
        End If

        ' The folder pair is compared to those of the other rules, for a new rule and for a rule
        ' that is modified to be the same as any other rule.
        If FolderPairAlreadyExists(SourceFolder.Text, TargetFolder.Text) Then
            ' A duplicate folder pair is only a warning: Yes continues to the save, No stops it.
            If MsgBoxEx(GetResourceString("Question0005"), vbYesNo + vbQuestion) = MsgBoxResult.No Then
                Exit Function
            End If
        End If

        ContinueAfterAllChecks = True
    End Function

    ''' <summary>
    ''' Both folders are normalized with FolderWithoutSlash, lowercase and trimming, then compared
    ''' with columns 3 (source) and 5 (target) of every row in MainForm.Rules. A row whose column 1
    ''' equals this form's rule number is skipped, so a rule being modified never matches itself.
    ''' The rule number is compared as exact text.
    ''' </summary>
    Private Function FolderPairAlreadyExists(ByVal iSourceFolder As String, ByVal iTargetFolder As String) As Boolean
        Dim cnter As Integer

        iSourceFolder = Trim(LCase(FolderWithoutSlash(iSourceFolder)))
        iTargetFolder = Trim(LCase(FolderWithoutSlash(iTargetFolder)))

        FolderPairAlreadyExists = False
        With MainForm
            For cnter = 0 To .Rules.Items.Count - 1
                If Trim(LCase(.Rules.Items(cnter).SubItems(3).Text)) = iSourceFolder And _
                   Trim(LCase(.Rules.Items(cnter).SubItems(5).Text)) = iTargetFolder And _
                   .Rules.Items(cnter).SubItems(1).Text <> RuleNumber.Text Then
                    FolderPairAlreadyExists = True
                    Exit Function
                End If
            Next
        End With
    End Function

    Private Sub LinkLabelFolderFilter_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabelFolderFilter.LinkClicked
        ' Subfolder exclusions only matter when subfolders are included, so the filter dialog is
        ' refused with a message otherwise.
        If Not IncludeSubFolders.Checked Then
            MsgBoxEx(GetResourceString("Message0168"), MsgBoxStyle.Information)
            Exit Sub
        End If
        ShowFolderFilter()
    End Sub
    ''' <summary>
    ''' Copies the rule's folders, junction setting, sync type and current exclusions into a
    ''' FolderFilterForm. When OK is returned, the exclusion list is replaced by what the dialog
    ''' returns. Any other result leaves SubfoldersToExcludeForRule as it was.
    ''' </summary>
    Private Sub ShowFolderFilter()
        Dim FolderFilter As New FolderFilterForm

        FolderFilter.RuleNumber = RuleNumber.Text
        FolderFilter.RuleSourceFolder = SourceFolder.Text
        FolderFilter.RuleTargetFolder = TargetFolder.Text
        FolderFilter.RuleIncludeNTFSJunctions = IncludeNTFSJunctions.Checked

        ' When neither Copy nor Backup is checked, the dialog is given Synchronize.
        If SyncTypeCopy.Checked Then
            FolderFilter.RuleSyncType = SYNC_TYPE.Copy
        ElseIf SyncTypeBackup.Checked Then
            FolderFilter.RuleSyncType = SYNC_TYPE.Backup
        Else
            FolderFilter.RuleSyncType = SYNC_TYPE.Synchronize
        End If

        For i As Integer = 0 To SubfoldersToExcludeForRule.Count - 1
            ' A string compared with "" using > is true for any non-empty string, so entries that
            ' trim to nothing are dropped. Entries are trimmed on the way in and again on the way
            ' back.
            If Trim(SubfoldersToExcludeForRule(i)) > "" Then
                FolderFilter.SubfoldersToExclude.Add(Trim(SubfoldersToExcludeForRule(i)))
            End If
        Next

        ' vbOK has the same value as DialogResult.OK, so this branch runs only when the filter
        ' dialog closes with OK.
        If FolderFilter.ShowDialog = vbOK Then ' OK was clicked
            ' The list is cleared before being refilled, so exclusions removed in the dialog are
            ' really removed.
            SubfoldersToExcludeForRule.Clear()
            For i As Integer = 0 To FolderFilter.SubfoldersToExclude.Count - 1
                If Trim(FolderFilter.SubfoldersToExclude(i)) > "" Then
                    SubfoldersToExcludeForRule.Add(Trim(FolderFilter.SubfoldersToExclude(i)))
                End If
            Next
        End If
    End Sub

    Private Sub MaxMB_Enter(sender As Object, e As System.EventArgs) Handles MaxMB.Enter
        Try
            ' Selects the number when the control gains focus. Str puts a leading space before
            ' non-negative values, so the length is one more than the digit count (250 gives "
            ' 250", length 4). Any exception from Select is swallowed.
            MaxMB.Select(0, Len(Str(MaxMB.Value)))
        Catch ex As Exception
        End Try
    End Sub

    Private Sub FilterFilesChangedLastDaysValue_Enter(sender As Object, e As System.EventArgs) Handles FilterFilesChangedLastDaysValue.Enter
        Try
            ' Same selection as MaxMB_Enter: the length comes from Str, which adds a leading space
            ' for non-negative values, and exceptions are swallowed.
            FilterFilesChangedLastDaysValue.Select(0, Len(Str(FilterFilesChangedLastDaysValue.Value)))
        Catch ex As Exception
        End Try
    End Sub


    Private Sub SourceFolder_Enter(sender As Object, e As System.EventArgs) Handles SourceFolder.Enter
        ' OldFieldValue is shared with TargetFolder, and each Enter overwrites it. The Leave
        ' handler warns only when the text differs from the value seen on entry.
        OldFieldValue = SourceFolder.Text
        SourceFolder.SelectAll()
    End Sub
    Private Sub SourceFolder_Leave(sender As Object, e As System.EventArgs) Handles SourceFolder.Leave
        ' The folder is normalized on leaving the box. A missing folder gives only a warning, with
        ' the path expanded by ExpandFileOrPath; the value is kept and saving is not blocked here.
        SourceFolder.Text = Trim(FolderWithoutSlash(SourceFolder.Text))
        If (Len(SourceFolder.Text) > 0) And OldFieldValue <> SourceFolder.Text Then
            If Not (FolderExists(SourceFolder.Text)) Then
                MsgBoxEx(GetResourceString("Message0012", ExpandFileOrPath(SourceFolder.Text)), MsgBoxStyle.Exclamation)
            End If
        End If
    End Sub
    Private Sub TargetFolder_Enter(sender As Object, e As System.EventArgs) Handles TargetFolder.Enter
        OldFieldValue = TargetFolder.Text
        TargetFolder.SelectAll()
    End Sub
    Private Sub TargetFolder_Leave(sender As Object, e As System.EventArgs) Handles TargetFolder.Leave
        ' Same normalization and change-only existence warning as SourceFolder_Leave, using
        ' OldFieldValue from TargetFolder_Enter.
        TargetFolder.Text = Trim(FolderWithoutSlash(TargetFolder.Text))
        If (Len(TargetFolder.Text) > 0) And OldFieldValue <> TargetFolder.Text Then
            If Not (FolderExists(TargetFolder.Text)) Then
                MsgBoxEx(GetResourceString("Message0013", ExpandFileOrPath(TargetFolder.Text)), MsgBoxStyle.Exclamation)
            End If
        End If
        ' FillHistoryFolder runs on every leave of the target box, whether or not the value
        ' changed.
        FillHistoryFolder()
    End Sub
    Private Sub EditRuleForm_Activated(sender As Object, e As System.EventArgs)
        SourceFolder.Focus()
    End Sub
    Private Sub EditRuleForm_Load(sender As Object, e As System.EventArgs)
        ' Make sure the general tab is shown
        TabControl1.SelectedTab = TabControl1.TabPages(0)

        SetLanguageDependentData()
        FillLabelsAndEnableFields()
        SetWindowText()
    End Sub

    Private Sub LabelSourceFolder_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LabelSourceFolder.LinkClicked
        ' The folder browser is positioned at the link label's screen location. An empty result
        ' leaves the current text unchanged.
        Dim SelectedFolder As String = BrowseForFolder(Me, SourceFolder.Text, LabelSourceFolder.Parent.PointToScreen(LabelSourceFolder.Location))
        If SelectedFolder > "" Then SourceFolder.Text = SelectedFolder
        SourceFolder.Focus()
    End Sub
    Private Sub LabelTargetFolder_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LabelTargetFolder.LinkClicked
        ' Same browse behaviour as for the source folder: the text changes only when a non-empty
        ' folder comes back.
        Dim SelectedFolder As String = BrowseForFolder(Me, TargetFolder.Text, LabelTargetFolder.Parent.PointToScreen(LabelTargetFolder.Location))
        If SelectedFolder > "" Then TargetFolder.Text = SelectedFolder
        TargetFolder.Focus()
    End Sub

    Private Sub SyncType_Click(sender As Object, e As System.EventArgs) Handles SyncTypeSynchronize.Click, SyncTypeBackup.Click, SyncTypeCopy.Click
        ' Choosing a sync type refreshes the explanation text and the controls whose availability
        ' depends on the type: conflict boxes, empty subfolders and the sync database.
        FillSyncTypeExplanationLabelAndConflictWarning()
        EnableDisableConflictBoxes()
        EnableDisableSyncEmptyFolders()
        EnableDisableUseSyncDatabase()
    End Sub
    Private Sub IncludeSubFolders_CheckedChanged(sender As Object, e As System.EventArgs) Handles IncludeSubFolders.CheckedChanged
        EnableDisableSubFolderFields()
    End Sub

    Private Sub RuleDescription_Enter(sender As Object, e As System.EventArgs) Handles RuleDescription.Enter
        RuleDescription.SelectAll()
    End Sub
    Private Sub RuleDescription_TextChanged(sender As Object, e As System.EventArgs) Handles RuleDescription.TextChanged
        SetWindowText()
    End Sub

    ' In Win7 it can go wrong that it will not repaint the sides when changing tabs. In WinXP it works fine as it is.
    Private Sub TabControl1_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles TabControl1.SelectedIndexChanged
        TabControl1.Refresh()
    End Sub

    Private Sub ButtonPreviousRule_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonPreviousRule.Click
        GoToPreviousOrNextRule(True)
    End Sub
    Private Sub ButtonNextRule_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonNextRule.Click
        GoToPreviousOrNextRule(False)
    End Sub
    ''' <summary>
    ''' Moves the form to the rule before or after the current one in MainForm.Rules, and asks first
    ''' when unsaved work would be lost. A new rule (index -1) prompts only if the list has items.
    ''' An existing rule prompts only if the target rule exists and the form differs from the stored
    ''' row. Otherwise navigation stops.
    ''' </summary>
    Private Sub GoToPreviousOrNextRule(GoToPrevious As Boolean)
        Dim RuleIndex As Integer
        Dim lvItem As ListViewItem
        ' OptionSelected starts as No, so an existing rule with no changes moves on without a
        ' prompt.
        Dim OptionSelected As MsgBoxResult = MsgBoxResult.No
        Dim IsOK As Boolean = True

        RuleIndex = MainForm.GetRuleIndexViaRuleNumber(RuleNumber.Text)

        If RuleIndex = -1 Then 'Not yet saved
            If MainForm.Rules.Items.Count > 0 Then
                ' Only ask when there are already item in the listbox
                OptionSelected = MsgBoxEx(GetResourceString("Question0013", RuleNumber.Text), MsgBoxStyle.OkCancel Or MsgBoxStyle.AbortRetryIgnore Or MsgBoxStyle.Question)
            Else
                IsOK = False
            End If
        ElseIf (GoToPrevious And RuleIndex > 0) Or (Not GoToPrevious And RuleIndex >= 0 And RuleIndex < (MainForm.Rules.Items.Count - 1)) Then
            ' Ask for confirmation when altering the existing rule
            lvItem = CType(MainForm.Rules.Items(RuleIndex).Clone, ListViewItem)
            MainForm.FillOneRuleFromEditFormOptions(lvItem)
            If MainForm.RuleHasChanged(lvItem, RuleIndex) Then
                OptionSelected = MsgBoxEx(GetResourceString("Question0014", RuleNumber.Text), MsgBoxStyle.OkCancel Or MsgBoxStyle.AbortRetryIgnore Or MsgBoxStyle.Question)
            End If
        Else
            ' If the next button is pressed, but there are no more rules to go to, stop
            IsOK = False
        End If

        If Not IsOK Then Exit Sub

        Dim SelectedIndex As Integer
        If OptionSelected = MsgBoxResult.Yes Then
            If RuleIndex = -1 Then
                ' The current rule is a new one
                MainForm.AddOrModifyRuleInList(-1, True)
                ' When the saved new rule lands at the end of the list, Count - 2 is the rule just
                ' before it. For example, 5 rules plus the new one gives a count of 6 and an index
                ' of 4.
                SelectedIndex = MainForm.Rules.Items.Count - 2
            Else
                ' The existing rule was saved with changes
                MainForm.AddOrModifyRuleInList(RuleIndex, False)
                If GoToPrevious Then
                    SelectedIndex = RuleIndex - 1
                Else
                    SelectedIndex = RuleIndex + 1
                End If
            End If
        ElseIf OptionSelected = MsgBoxResult.No Then
            ' Answering No discards the edits. A new rule was never stored, so the form jumps to
            ' the last rule in the list.
            If RuleIndex = -1 Then
                ' The current rule is a new one, we discard and go to the last item
                SelectedIndex = MainForm.Rules.Items.Count - 1
            Else
                If GoToPrevious Then
                    SelectedIndex = RuleIndex - 1
                Else
                    SelectedIndex = RuleIndex + 1
                End If
            End If
        Else
            ' Cancel, or any other answer, leaves the form on the current rule.
            IsOK = False
        End If
        If Not IsOK Then Exit Sub

        ' Loads the chosen row into the form, then recomputes the dependent enable states and the
        ' title for the values just loaded.
        MainForm.FillEditFormOptionsFromOneRule(SelectedIndex, False)

        FillLabelsAndEnableFields()
        SetWindowText()
    End Sub

#End Region

#Region "Private functions doing actions"
    ''' <summary>
    ''' Uses the same limits as GoToPreviousOrNextRule. A new rule can only step back, and only when
    ''' the list is not empty. With 3 rules and index 2, Previous is enabled and Next is disabled.
    ''' </summary>
    Private Sub EnableDisableButtons()
        Dim RuleIndex As Integer

        RuleIndex = MainForm.GetRuleIndexViaRuleNumber(RuleNumber.Text)

        If RuleIndex = -1 Then
            ButtonPreviousRule.Enabled = (MainForm.Rules.Items.Count > 0)
            ButtonNextRule.Enabled = False
        Else
            ButtonPreviousRule.Enabled = (RuleIndex > 0)
            ButtonNextRule.Enabled = (RuleIndex >= 0 And RuleIndex < (MainForm.Rules.Items.Count - 1))
        End If
    End Sub

    ''' <summary>
    ''' Runs every enable and disable routine in one place, so it is the single refresh to call
    ''' after the whole form has been filled.
    ''' </summary>
    Private Sub FillLabelsAndEnableFields()
        FillSyncTypeExplanationLabelAndConflictWarning()
        EnableDisableButtons()
        EnableDisableSubFolderFields()
        EnableDisableConflictBoxes()
        EnableDisableSyncEmptyFolders()
        EnableDisableHashingFields()
        EnableDisableHistoryFields()
        EnableDisableUseSyncDatabase()
        EnableDisableFilterFields()

        ' The note about content comparison is shown only when that option is chosen. In the code
        ' here it is updated only during this refresh.
        LabelNoteCompareFilesByContent.Visible = CompareFilesByContent.Checked
    End Sub

    Private Sub EnableDisableFilterFields()
        ' Each value field is usable only while the checkbox that turns its filter on is checked.
        ' The skip-subfolders link is hidden, not just disabled.
        FilterFilesChangedLastDaysValue.Enabled = FilterFilesChangedLastDaysActive.Checked
        MaxMB.Enabled = FilterFilesMaximumSizeActive.Checked
        FilterFoldersMaximumDateDate.Enabled = FilterFoldersMaximumDateActive.Checked
        FilterFoldersMaximumDateTime.Enabled = FilterFoldersMaximumDateActive.Checked
        LinkLabelFolderFilter.Visible = FilterFoldersSkipSubfoldersActive.Checked
    End Sub

    Private Sub FillSyncTypeExplanationLabelAndConflictWarning()
        If SyncTypeCopy.Checked Then
            LabelSyncTypeExplanation.Text = GetResourceString("MessageSyncTypeExplanationCopy")
        ElseIf SyncTypeBackup.Checked Then
            LabelSyncTypeExplanation.Text = GetResourceString("MessageSyncTypeExplanationBackup")
        ElseIf SyncTypeSynchronize.Checked Then
            LabelSyncTypeExplanation.Text = GetResourceString("MessageSyncTypeExplanationSync")
        End If

        ' GetConflictActionWarning returns an empty string here, so nothing is appended to the
        ' explanation.
        If GetConflictActionWarning() > "" Then
            LabelSyncTypeExplanation.Text &= vbCr & vbCr & GetConflictActionWarning()
        End If


    End Sub

    Private Function GetConflictActionWarning() As String
        ' Currently no longer providing those options. To prevent tricky situations.
        GetConflictActionWarning = ""
    End Function

    Private Sub EnableDisableSyncEmptyFolders()
        ' Synchronize forces empty subfolders on and locks the box. Switching away enables it
        ' again but keeps whatever checked value it had.
        If SyncTypeSynchronize.Checked Then
            SyncEmptySubFolders.Checked = True
            SyncEmptySubFolders.Enabled = False
        Else
            SyncEmptySubFolders.Enabled = True
        End If

    End Sub
    Private Sub EnableDisableConflictBoxes()
        ' Backup disables both conflict groups; each of the other two types enables only its own
        ' group.
        GroupBoxSyncConflicts.Enabled = SyncTypeSynchronize.Checked
        GroupBoxCopyConflicts.Enabled = SyncTypeCopy.Checked
    End Sub
    Private Sub EnableDisableHashingFields()
        ' The three hash choices are usable only while result verification is on.
        VerifyResultWithCRC.Enabled = VerifySynchronizationResult.Checked
        VerifyResultWithMD5.Enabled = VerifySynchronizationResult.Checked
        VerifyResultWithSHA1.Enabled = VerifySynchronizationResult.Checked
    End Sub
    Private Sub EnableDisableHistoryFields()
        ' History options apply only to the two time-stamped delete modes. The folder box is
        ' editable only when the default location is not used. The age fields need
        ' DeleteFilesFromHistory to be both enabled and checked, so turning off both modes locks
        ' the whole chain.
        UseDefaultHistoryLocation.Enabled = (DeleteTimeStampedFilesToFolder.Checked Or DeleteFilesToTimeStampedFolder.Checked)
        HistoryFolder.Enabled = UseDefaultHistoryLocation.Enabled And (Not UseDefaultHistoryLocation.Checked)
        LinkLabelHistoryFolder.Enabled = HistoryFolder.Enabled
        DeleteFilesFromHistory.Enabled = (DeleteTimeStampedFilesToFolder.Checked Or DeleteFilesToTimeStampedFolder.Checked)
        DeleteMovedFilesAfterNumber.Enabled = DeleteFilesFromHistory.Checked And DeleteFilesFromHistory.Enabled
        DeleteMovedFilesAfterTimeType.Enabled = DeleteFilesFromHistory.Checked And DeleteFilesFromHistory.Enabled
    End Sub
    Private Sub EnableDisableUseSyncDatabase()
        ' The database option is usable only with the Backup sync type.
        UseSyncDatabase.Enabled = SyncTypeBackup.Checked ' For now only for Backup
    End Sub
    Private Sub FilterAll_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles FilterFileNotEnd.Enter, FilterFileEnd.Enter
        Try
            ' Shared by both file name filter boxes. The sender is cast to TextBox, and any
            ' exception from the cast or the selection is swallowed.
            CType(sender, TextBox).SelectAll()
        Catch ex As Exception
        End Try
    End Sub
    Private Sub SourceFolder_DragDrop(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles TargetFolder.DragDrop, SourceFolder.DragDrop
        ' Both folder boxes share this drop handler, and sender tells HandleDropFolder which box
        ' received the drop.
        SyncLibrary.HandleDropFolder(Me, sender, e)
    End Sub

#End Region

End Class

Imports System.IO
Imports SyncFolders.General.GeneralLibrary

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Stands between keyword and value on a line of a rules file. OpenRulesFile finds its first
    ''' character with FirstSlashPosition and reads the value four characters later.
    ''' </summary>
    Private Const RulesFileSeparator As String = "\\\\"
    ''' <summary>
    ''' Written as the second line of a rules file. Files up to 3.5 get their filter patterns
    ''' converted when they are read.
    ''' </summary>
    Private Const RulesFileVersion As String = "4.0"
    ''' <summary>
    ''' Rule numbers have three digits, so that their text sorts as their value.
    ''' </summary>
    Private Const MaximumRuleNumber As Integer = 999
    Private Const NumberOfRecentFiles As Integer = 9

    ''' <summary>
    ''' The keyword of each column of the rules list in a rules file, in column order; "" marks a
    ''' column that is not kept in the file. Columns 17 and 59 hold lists (in Tag), written one line
    ''' per entry.
    ''' </summary>
    Private ReadOnly RulesFileKeywords() As String = {"", "RuleNumber", "RuleName", "SourceFolder", "SyncTypeNew", "TargetFolder",
        "IncludeSubFolders", "DeleteFile", "FilterFileBegin", "FilterFileNotBegin", "FilterFileEnd", "FilterFileNotEnd",
        "FilterIncludeReadOnly", "FilterIncludeSystem", "FilterIncludeHidden", "", "MaxMB", "SkipThisFolder", "DeleteFileAfterSync",
        "SyncLockedFiles", "SyncEmptySubFolders", "VerifySynchronizationResult", "SyncOnlyIfFilesExistOnBothSides", "IncludeRule",
        "UseShadowVolumeCopy", "FilterFileShouldMatch", "FilterFileShouldNotMatch", "ActionSourceFileAddedTargetFileAdded",
        "ActionSourceFileChangedTargetFileChanged", "ActionSourceFileDeletedTargetFileChanged", "ActionSourceFileChangedTargetFileDeleted",
        "CopyActionTargetFileNewerThanSourceFile", "DeleteFilesPermanently", "DeleteFilesToRecycleBin", "DeleteFilesToTimeStampedFolder", "",
        "DeleteTimeStampedFilesToFolder", "HistoryFolderForMovedFiles", "VerifyResultHashingMethod", "DeleteFilesFromHistory",
        "DeleteMovedFilesAfterNumber", "DeleteMovedFilesAfterTimeType", "CommandBeforeSynchronization", "CommandAfterSynchronization",
        "WaitUntilCommandIsReady", "UseSyncDatabase", "CompareFilesBy", "RunCommandsAlsoDuringScan", "RuleBackColor", "RuleForeColor",
        "UseDefaultHistoryLocation", "FilterFilesChangedLastDaysActive", "FilterFilesChangedLastDaysValue", "FilterFilesMaximumSizeActive",
        "FilterFoldersMaximumDateActive", "FilterFoldersMaximumDateStringValue", "FilterFoldersSkipSubfoldersActive", "IncludeNTFSJunctions",
        "", "FilterExcludeThisFolder", "FilterFilesSkipZeroByteFiles"}

    ''' <summary>
    ''' The columns of a new rule, in column order. The rule number (1), the colours (48, 49) and
    ''' the folder date (55) are filled in by NewRule.
    ''' </summary>
    Private ReadOnly NewRuleColumns() As String = {"", "", "", "", "Copy", "", "Yes", "No", "", "", "", "", "Yes", "Yes", "Yes", "No", "0",
        "", "No", "No", "Yes", "No", "No", "true", "No", "", "", "0", "0", "0", "0", "0", "No", "No", "Yes", "", "No", "", "1", "No", "1",
        "month", "", "", "No", "Yes", "0", "No", "", "", "Yes", "No", "21", "No", "No", "", "No", "No", "", "", "No"}

    ''' <summary>
    ''' The values of DeleteMovedFilesAfterTimeType, in the order of the editor's list.
    ''' </summary>
    Private ReadOnly HistoryTimeTypes() As String = {"day", "month", "year"}

#Region "Rules file"

    ''' <summary>
    ''' Makes FileName the current rules file ("" for none) and shows it in the title. With
    ''' NewRulesShown the undo list starts again from the rules in the list.
    ''' </summary>
    Private Sub SetFileVariables(ByVal FileName As String, ByVal NewRulesShown As Boolean)
        CurrentFileNameRules = FileName
        If FileName > "" Then
            Me.Text = FileOrFolderWithoutPath(FileName) & " - SyncFolders"
        Else
            Me.Text = "SyncFolders"
        End If
        ChangesDoneInCurrentFile = False
        If NewRulesShown Then
            AllChanges.Clear()
            AllChangesActualPosition = 0
            AddRulesToChangeList(False)
            EnableDisableUndoRedoButtons()
        End If
        CheckIfScheduledTaskExists()
    End Sub

    ''' <summary>
    ''' Writes all rules in the form that OpenRulesFile reads: the header, the general options, the
    ''' number of rules, then per rule "RuleStart", one "Keyword\\\\Value" line per column and
    ''' "RuleEnd". On success the file becomes the current one and heads the recent files.
    ''' </summary>
    Private Function SaveRulesFile(ByVal FileName As String) As Boolean
        Try
            Using Writer As StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(FileName, False)
                Writer.WriteLine("AllSyncRules")
                Writer.WriteLine(RulesFileVersion)
                Writer.WriteLine("UseColorsOfSyncFoldersForRules" & RulesFileSeparator & YesNo(Rules.UseItemBackColorsOfSyncFolders))
                Writer.WriteLine("NumberOfRules" & RulesFileSeparator & Format(Rules.Items.Count))
                For Each Rule As ListViewItem In Rules.Items
                    Writer.WriteLine("RuleStart")
                    For ColumnIndex As Integer = 1 To RulesFileKeywords.Length - 1
                        Select Case ColumnIndex
                            Case 17, 59
                                ' An empty line of FilterExcludeThisFolder tells OpenRulesFile that
                                ' the list is there, so it does not rebuild it from SkipThisFolder.
                                Dim Entries As List(Of String) = TagList(Rule.SubItems(ColumnIndex))
                                If ColumnIndex = 59 AndAlso Entries.Count = 0 Then Writer.WriteLine(RulesFileKeywords(ColumnIndex) & RulesFileSeparator)
                                For Each Entry As String In Entries
                                    Writer.WriteLine(RulesFileKeywords(ColumnIndex) & RulesFileSeparator & Entry)
                                Next
                            Case 23
                                Writer.WriteLine(RulesFileKeywords(ColumnIndex) & RulesFileSeparator & LCase(CStr(Rule.Checked)))
                            Case Else
                                If RulesFileKeywords(ColumnIndex) > "" Then Writer.WriteLine(RulesFileKeywords(ColumnIndex) & RulesFileSeparator & Rule.SubItems(ColumnIndex).Text)
                        End Select
                    Next
                    Writer.WriteLine("RuleEnd")
                Next
            End Using
        Catch ex As Exception
            MessageBoxEx.MsgBoxEx(GetResourceString("Message0054", MessageWithoutDot(ex.Message)), MsgBoxStyle.Exclamation)
            Return False
        End Try
        SetFileVariables(FileName, False)
        AddFileToRecentFileList(FileName)
        Return True
    End Function

#Disable Warning IDE0060 ' Remove unused parameter
    ''' <summary>
    ''' Closes the current rules file before another is opened (NextFileName, "" for none) or the
    ''' program ends (ClosingSyncFolders: the list then stays). Changes are offered for saving;
    ''' False means the user cancelled or the rules could not be saved.
    ''' </summary>
    Private Function CloseCurrentFile(ByVal NextFileName As String, Optional ByVal ClosingSyncFolders As Boolean = False) As Boolean
#Enable Warning IDE0060 ' Remove unused parameter
        If ChangesDoneInCurrentFile Then
            Select Case MessageBoxEx.MsgBoxEx(GetResourceString("Question0002", FileOrFolderWithoutPath(CurrentFileNameRules)), MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Question)
                Case MsgBoxResult.Yes
                    ' Saving clears ChangesDoneInCurrentFile; a failed or cancelled save keeps it.
                    FileSave_Click(Me, EventArgs.Empty)
                    If ChangesDoneInCurrentFile Then Return False
                Case MsgBoxResult.No
                Case Else
                    Return False
            End Select
        End If
        If Not ClosingSyncFolders Then
            ResetSorting()
            Rules.Items.Clear()
            SetFileVariables("", True)
        End If
        Return True
    End Function

    ''' <summary>
    ''' Lets the user choose a rules file, then opens it in place of the current one or, with
    ''' ImportingRules, adds its rules to the list.
    ''' </summary>
    Private Sub ShowOpenDialogAndOpenRulesFile(ByVal ImportingRules As Boolean)
        Dim AnyRuleImported As Boolean
        If ImportingRules Then
            OpenFileDialog.Title = GetResourceString("LabelImportRules")
        Else
            OpenFileDialog.Title = GetResourceString("LabelSelectRulesFile")
        End If
        OpenFileDialog.Filter = GetResourceString("LabelRulesFiles") & " (*.rls)|*.rls"
        OpenFileDialog.FileName = ""
        OpenFileDialog.InitialDirectory = CurrentPathFileNameRules
        If OpenFileDialog.ShowDialog() = DialogResult.OK AndAlso Len(OpenFileDialog.FileName) > 0 Then
            Me.Refresh()
            If ImportingRules Then
                ' The rules are recorded for undo before any is added.
                AddRulesToChangeList(True)
                OpenRulesFile(OpenFileDialog.FileName, True, True, True, AnyRuleImported)
                If AnyRuleImported Then HandleChangesDoneProperties()
            ElseIf CloseCurrentFile(OpenFileDialog.FileName) Then
                OpenRulesFile(OpenFileDialog.FileName, False, True, True, AnyRuleImported)
            End If
        End If
        EnableDisableMainFormOptions(False)
    End Sub

    ''' <summary>
    ''' Puts FileName at the top of the recent files (1 to 9 of pCurrentOptions.RecentFiles); an
    ''' earlier entry of the same file goes.
    ''' </summary>
    Private Sub AddFileToRecentFileList(ByVal FileName As String)
        Dim Files As New List(Of String) From {FileName}
        For Index As Integer = 1 To NumberOfRecentFiles
            If pCurrentOptions.RecentFiles(Index) > "" AndAlso String.Compare(pCurrentOptions.RecentFiles(Index), FileName, True) <> 0 Then
                Files.Add(pCurrentOptions.RecentFiles(Index))
            End If
        Next
        For Index As Integer = 1 To NumberOfRecentFiles
            If Index <= Files.Count Then
                pCurrentOptions.RecentFiles(Index) = Files(Index - 1)
            Else
                pCurrentOptions.RecentFiles(Index) = ""
            End If
        Next
        ShowRecentFileList()
    End Sub

    Private Sub RemoveFileFromRecentFileList(ByVal FileIndex As Integer)
        For Index As Integer = FileIndex To NumberOfRecentFiles - 1
            pCurrentOptions.RecentFiles(Index) = pCurrentOptions.RecentFiles(Index + 1)
        Next
        pCurrentOptions.RecentFiles(NumberOfRecentFiles) = ""
        ShowRecentFileList()
    End Sub

    ''' <summary>
    ''' Shows the recent files as "&amp;1 name" and so on (RecentFile_Click reads the number back);
    ''' the menu of recent files shows only when there are some.
    ''' </summary>
    Private Sub ShowRecentFileList()
        Dim MenuItems() As ToolStripMenuItem = {Nothing, ToolStripRecentFile1, ToolStripRecentFile2, ToolStripRecentFile3, ToolStripRecentFile4,
                                                ToolStripRecentFile5, ToolStripRecentFile6, ToolStripRecentFile7, ToolStripRecentFile8, ToolStripRecentFile9}
        Dim AnyRecentFile As Boolean = False
        For Index As Integer = 1 To NumberOfRecentFiles
            MenuItems(Index).Text = "&" & Format(Index) & " " & pCurrentOptions.RecentFiles(Index)
            MenuItems(Index).Visible = pCurrentOptions.RecentFiles(Index) > ""
            AnyRecentFile = AnyRecentFile Or pCurrentOptions.RecentFiles(Index) > ""
        Next
        ToolStripSeparatorBeforeRecentFilesMenu.Visible = AnyRecentFile
        ToolStripRecentFilesAll.Visible = AnyRecentFile
    End Sub

#End Region

#Region "Rules"

    ''' <summary>
    ''' The index of the rule with this number; -1 if there is none.
    ''' </summary>
    Friend Function GetRuleIndexViaRuleNumber(ByVal RuleNumber As String) As Integer
        For Index As Integer = 0 To Rules.Items.Count - 1
            If Rules.Items(Index).SubItems(1).Text = RuleNumber Then Return Index
        Next
        Return -1
    End Function

    ''' <summary>
    ''' The index of the selected rule when exactly one is selected; -1 otherwise.
    ''' </summary>
    Private Function GetUniqueSelectedRule() As Integer
        If Rules.SelectedIndices.Count = 1 Then Return Rules.SelectedIndices(0)
        Return -1
    End Function

    Private Function FormatRuleNumber(ByVal Number As Integer) As String
        Return Format(Number, "000")
    End Function

    ''' <summary>
    ''' The number after the highest one in the list. When that one is MaximumRuleNumber, "" is
    ''' returned and HighestNumberReached gets it.
    ''' </summary>
    Private Function GetNewRuleNumber(ByRef HighestNumberReached As String) As String
        Dim Highest As Integer = 0
        For Each Rule As ListViewItem In Rules.Items
            Highest = Math.Max(Highest, CInt(Val(Rule.SubItems(1).Text)))
        Next
        If Highest >= MaximumRuleNumber Then
            HighestNumberReached = FormatRuleNumber(Highest)
            Return ""
        End If
        Return FormatRuleNumber(Highest + 1)
    End Function

    ''' <summary>
    ''' A row for a new rule with the defaults of NewRuleColumns, the next rule number and the
    ''' colours of the list; it is not added to the list.
    ''' </summary>
    Private Function NewRule() As ListViewItem
        Dim HighestNumberReached As String = ""
        Dim Rule As New ListViewItem
        Rule.UseItemStyleForSubItems = False
        For ColumnIndex As Integer = 1 To Rules.Columns.Count - 1
            Rule.SubItems.Add(NewRuleColumns(ColumnIndex))
        Next
        Rule.SubItems(1).Text = GetNewRuleNumber(HighestNumberReached)
        Rule.SubItems(55).Text = DateToStringforFile(Now)
        Rule.SubItems(17).Tag = New List(Of String)
        Rule.SubItems(59).Tag = New List(Of String)
        Rule.Checked = True
        Rule.SubItems(4).ForeColor = Color.Transparent
        SetColorsOfOneRule(Rule, Color.FromKnownColor(KnownColor.WindowText), Rules.BackColor)
        Return Rule
    End Function

    ''' <summary>
    ''' A copy of a row of the rules list, as the undo list and a run keep it. ListViewItem.Clone of
    ''' Mono leaves out the Tag of the sub-items (the folder lists), and its copies are not drawn
    ''' once they are back in the list.
    ''' </summary>
    Friend Function CloneRule(ByVal Rule As ListViewItem) As ListViewItem
        Dim Copy As New ListViewItem(Rule.Text)
        Copy.Checked = Rule.Checked
        Copy.UseItemStyleForSubItems = Rule.UseItemStyleForSubItems
        Copy.ForeColor = Rule.ForeColor
        Copy.BackColor = Rule.BackColor
        For ColumnIndex As Integer = 1 To Rule.SubItems.Count - 1
            Dim Column As ListViewItem.ListViewSubItem = Rule.SubItems(ColumnIndex)
            Copy.SubItems.Add(Column.Text, Column.ForeColor, Column.BackColor, Column.Font).Tag = Column.Tag
        Next
        Return Copy
    End Function

    ''' <summary>
    ''' Keeps the colours of a rule in its columns 48 (back) and 49 (text) and shows them. A
    ''' transparent text, as that of the sync type (column 4), stays hidden.
    ''' </summary>
    Private Sub SetColorsOfOneRule(ByVal Rule As ListViewItem, ByVal RuleForeColor As Color, ByVal RuleBackColor As Color)
        Rule.SubItems(48).Text = ColorToHex(RuleBackColor)
        Rule.SubItems(49).Text = ColorToHex(RuleForeColor)
        Rule.ForeColor = RuleForeColor
        Rule.BackColor = RuleBackColor
        For Each Column As ListViewItem.ListViewSubItem In Rule.SubItems
            Column.BackColor = RuleBackColor
            If Column.ForeColor <> Color.Transparent Then Column.ForeColor = RuleForeColor
        Next
    End Sub

    Private Function YesNo(ByVal Value As Boolean) As String
        If Value Then Return "Yes"
        Return "No"
    End Function

    ''' <summary>
    ''' The list of a list column (17, 59); an empty one when the column has none.
    ''' </summary>
    Private Function TagList(ByVal Column As ListViewItem.ListViewSubItem) As List(Of String)
        If Column.Tag Is Nothing Then Return New List(Of String)
        Return CType(Column.Tag, List(Of String))
    End Function

    ''' <summary>
    ''' Shows the rule editor for rule RuleIndex, for a copy of it (CopyRule) or, with -1, for a new
    ''' rule. The editor adds or changes the rule itself when OK is clicked.
    ''' </summary>
    Private Sub ShowEditRuleFormToEditOrAddRule(ByVal RuleIndex As Integer, Optional ByVal CopyRule As Boolean = False)
        Dim HighestNumberReached As String = ""
        If (RuleIndex < 0 Or CopyRule) AndAlso GetNewRuleNumber(HighestNumberReached) = "" Then
            MessageBoxEx.MsgBoxEx(GetResourceString("MessageHighestRuleNumberReached", HighestNumberReached), MsgBoxStyle.Exclamation)
            Exit Sub
        End If
        FillEditFormOptionsFromOneRule(RuleIndex, CopyRule)
        EditRuleForm.StartPosition = FormStartPosition.CenterParent
        EditRuleForm.ShowDialog(Me)
        ' A new editor is made for the next rule, so that its Load prepares it again.
        EditRuleForm.Dispose()
        EnableDisableMainFormOptions(False)
        Rules.Focus()
    End Sub

    ''' <summary>
    ''' Puts rule RuleIndex (-1: a new rule) into the fields of the rule editor. CopyRule gives it
    ''' a new number.
    ''' </summary>
    Friend Sub FillEditFormOptionsFromOneRule(ByVal RuleIndex As Integer, ByVal CopyRule As Boolean)
        Dim HighestNumberReached As String = ""
        Dim Rule As ListViewItem
        If RuleIndex >= 0 Then
            Rule = Rules.Items(RuleIndex)
        Else
            Rule = NewRule()
        End If
        Dim Columns As ListViewItem.ListViewSubItemCollection = Rule.SubItems
        Dim FolderDate As Date = StringFromFileToDate(Columns(55).Text)
        If FolderDate = Nothing Then FolderDate = Now

        With EditRuleForm
            If CopyRule Then
                .RuleNumber.Text = GetNewRuleNumber(HighestNumberReached)
            Else
                .RuleNumber.Text = Columns(1).Text
            End If
            .RuleChecked.Checked = (Columns(23).Text = "true")
            .RuleDescription.Text = Columns(2).Text
            .SourceFolder.Text = Columns(3).Text
            .TargetFolder.Text = Columns(5).Text
            .SyncTypeCopy.Checked = (Columns(4).Text = "Copy")
            .SyncTypeBackup.Checked = (Columns(4).Text = "Backup")
            .SyncTypeSynchronize.Checked = (Columns(4).Text = "Sync")
            .IncludeSubFolders.Checked = FromYesNoToBoolean(Columns(6).Text)

            .FilterFileShouldMatch.Text = Columns(25).Text
            .FilterFileShouldNotMatch.Text = Columns(26).Text
            .FilterFileEnd.Text = Columns(10).Text
            .FilterFileNotEnd.Text = Columns(11).Text
            .FilterIncludeReadOnly.Checked = FromYesNoToBoolean(Columns(12).Text)
            .FilterIncludeSystem.Checked = FromYesNoToBoolean(Columns(13).Text)
            .FilterIncludeHidden.Checked = FromYesNoToBoolean(Columns(14).Text)
            .FilterFilesChangedLastDaysActive.Checked = FromYesNoToBoolean(Columns(51).Text)
            .FilterFilesChangedLastDaysValue.Value = CDec(Val(Columns(52).Text))
            .FilterFilesMaximumSizeActive.Checked = FromYesNoToBoolean(Columns(53).Text)
            .MaxMB.Value = CDec(Val(Columns(16).Text))
            .FilterFilesSkipZeroByteFiles.Checked = FromYesNoToBoolean(Columns(60).Text)
            .FilterFoldersMaximumDateActive.Checked = FromYesNoToBoolean(Columns(54).Text)
            .FilterFoldersMaximumDateDate.Value = FolderDate.Date
            .FilterFoldersMaximumDateTime.Value = FolderDate
            .FilterFoldersSkipSubfoldersActive.Checked = FromYesNoToBoolean(Columns(56).Text)
            .SubfoldersToExcludeForRule.Clear()
            .SubfoldersToExcludeForRule.AddRange(TagList(Columns(59)))

            Select Case CType(CInt(Val(Columns(46).Text)), COMPARE_FILE_OPTIONS)
                Case COMPARE_FILE_OPTIONS.BySize : .CompareFilesBySize.Checked = True
                Case COMPARE_FILE_OPTIONS.ByDate : .CompareFilesByDateOnly.Checked = True
                Case COMPARE_FILE_OPTIONS.ByContent : .CompareFilesByContent.Checked = True
                Case Else : .CompareFilesByDateAndSize.Checked = True
            End Select
            .ActionSourceFileAddedTargetFileAdded.SelectedIndex = CInt(Val(Columns(27).Text))
            .ActionSourceFileChangedTargetFileChanged.SelectedIndex = CInt(Val(Columns(28).Text))
            .ActionSourceFileDeletedTargetFileChanged.SelectedIndex = CInt(Val(Columns(29).Text))
            .ActionSourceFileChangedTargetFileDeleted.SelectedIndex = CInt(Val(Columns(30).Text))
            .CopyActionTargetFileNewerThanSourceFile.SelectedIndex = CInt(Val(Columns(31).Text))

            ' As in GetRuleFromListViewItem, the default (column 34) counts last.
            If FromYesNoToBoolean(Columns(32).Text) Then
                .DeleteFilesPermanently.Checked = True
            ElseIf FromYesNoToBoolean(Columns(33).Text) Then
                .DeleteFilesToRecycleBin.Checked = True
            ElseIf FromYesNoToBoolean(Columns(36).Text) Then
                .DeleteTimeStampedFilesToFolder.Checked = True
            Else
                .DeleteFilesToTimeStampedFolder.Checked = True
            End If
            ' With the default location, checking the box fills the history folder from the target.
            .HistoryFolder.Text = Columns(37).Text
            .UseDefaultHistoryLocation.Checked = FromYesNoToBoolean(Columns(50).Text)
            .DeleteFilesFromHistory.Checked = FromYesNoToBoolean(Columns(39).Text)
            .DeleteMovedFilesAfterNumber.Value = CDec(Val(Columns(40).Text))
            ' An unknown time type counts as months, the default.
            .DeleteMovedFilesAfterTimeType.SelectedIndex = Array.IndexOf(HistoryTimeTypes, Columns(41).Text)
            If .DeleteMovedFilesAfterTimeType.SelectedIndex < 0 Then .DeleteMovedFilesAfterTimeType.SelectedIndex = 1

            .SyncEmptySubFolders.Checked = FromYesNoToBoolean(Columns(20).Text)
            .SyncOnlyIfFilesExistOnBothSides.Checked = FromYesNoToBoolean(Columns(22).Text)
            .SyncLockedFiles.Checked = FromYesNoToBoolean(Columns(19).Text)
            .UseShadowVolumeCopy.Checked = FromYesNoToBoolean(Columns(24).Text)
            .VerifySynchronizationResult.Checked = FromYesNoToBoolean(Columns(21).Text)
            Select Case CType(CInt(Val(Columns(38).Text)), Hashing.HashTypes)
                Case Hashing.HashTypes.CRC : .VerifyResultWithCRC.Checked = True
                Case Hashing.HashTypes.SHA1 : .VerifyResultWithSHA1.Checked = True
                Case Else : .VerifyResultWithMD5.Checked = True
            End Select
            .UseSyncDatabase.Checked = FromYesNoToBoolean(Columns(45).Text)
            .IncludeNTFSJunctions.Checked = FromYesNoToBoolean(Columns(57).Text)
            .CommandBeforeSynchronization.Text = Columns(42).Text
            .CommandAfterSynchronization.Text = Columns(43).Text
            .WaitUntilCommandIsReady.Checked = FromYesNoToBoolean(Columns(44).Text)
            .RunCommandsAlsoDuringScan.Checked = FromYesNoToBoolean(Columns(47).Text)
        End With
    End Sub

    ''' <summary>
    ''' Puts the fields of the rule editor into the columns of Rule. The colours and the columns the
    ''' editor does not show stay as they are.
    ''' </summary>
    Friend Sub FillOneRuleFromEditFormOptions(ByVal Rule As ListViewItem)
        Dim Columns As ListViewItem.ListViewSubItemCollection = Rule.SubItems
        With EditRuleForm
            Columns(1).Text = .RuleNumber.Text
            Columns(23).Text = LCase(CStr(.RuleChecked.Checked))
            Rule.Checked = .RuleChecked.Checked
            Columns(2).Text = .RuleDescription.Text
            Columns(3).Text = FolderWithoutSlash(Trim(.SourceFolder.Text))
            Columns(5).Text = FolderWithoutSlash(Trim(.TargetFolder.Text))
            If .SyncTypeBackup.Checked Then
                Columns(4).Text = "Backup"
            ElseIf .SyncTypeSynchronize.Checked Then
                Columns(4).Text = "Sync"
            Else
                Columns(4).Text = "Copy"
            End If
            ' As OpenRulesFile does, DeleteFile follows the sync type.
            Columns(7).Text = YesNo(.SyncTypeBackup.Checked)
            Columns(6).Text = YesNo(.IncludeSubFolders.Checked)

            Columns(25).Text = .FilterFileShouldMatch.Text
            Columns(26).Text = .FilterFileShouldNotMatch.Text
            Columns(10).Text = .FilterFileEnd.Text
            Columns(11).Text = .FilterFileNotEnd.Text
            Columns(12).Text = YesNo(.FilterIncludeReadOnly.Checked)
            Columns(13).Text = YesNo(.FilterIncludeSystem.Checked)
            Columns(14).Text = YesNo(.FilterIncludeHidden.Checked)
            Columns(51).Text = YesNo(.FilterFilesChangedLastDaysActive.Checked)
            Columns(52).Text = Format(.FilterFilesChangedLastDaysValue.Value)
            Columns(53).Text = YesNo(.FilterFilesMaximumSizeActive.Checked)
            Columns(16).Text = Format(.MaxMB.Value)
            Columns(60).Text = YesNo(.FilterFilesSkipZeroByteFiles.Checked)
            Columns(54).Text = YesNo(.FilterFoldersMaximumDateActive.Checked)
            Columns(55).Text = DateToStringforFile(.FilterFoldersMaximumDateDate.Value.Date + .FilterFoldersMaximumDateTime.Value.TimeOfDay)
            Columns(56).Text = YesNo(.FilterFoldersSkipSubfoldersActive.Checked)
            Columns(59).Tag = New List(Of String)(.SubfoldersToExcludeForRule)

            If .CompareFilesBySize.Checked Then
                Columns(46).Text = CStr(CInt(COMPARE_FILE_OPTIONS.BySize))
            ElseIf .CompareFilesByDateOnly.Checked Then
                Columns(46).Text = CStr(CInt(COMPARE_FILE_OPTIONS.ByDate))
            ElseIf .CompareFilesByContent.Checked Then
                Columns(46).Text = CStr(CInt(COMPARE_FILE_OPTIONS.ByContent))
            Else
                Columns(46).Text = CStr(CInt(COMPARE_FILE_OPTIONS.ByDateAndSize))
            End If
            Columns(27).Text = Format(.ActionSourceFileAddedTargetFileAdded.SelectedIndex)
            Columns(28).Text = Format(.ActionSourceFileChangedTargetFileChanged.SelectedIndex)
            Columns(29).Text = Format(.ActionSourceFileDeletedTargetFileChanged.SelectedIndex)
            Columns(30).Text = Format(.ActionSourceFileChangedTargetFileDeleted.SelectedIndex)
            Columns(31).Text = Format(.CopyActionTargetFileNewerThanSourceFile.SelectedIndex)

            Columns(32).Text = YesNo(.DeleteFilesPermanently.Checked)
            Columns(33).Text = YesNo(.DeleteFilesToRecycleBin.Checked)
            Columns(34).Text = YesNo(.DeleteFilesToTimeStampedFolder.Checked)
            Columns(36).Text = YesNo(.DeleteTimeStampedFilesToFolder.Checked)
            Columns(50).Text = YesNo(.UseDefaultHistoryLocation.Checked)
            Columns(37).Text = FolderWithoutSlash(Trim(.HistoryFolder.Text))
            Columns(39).Text = YesNo(.DeleteFilesFromHistory.Checked)
            Columns(40).Text = Format(.DeleteMovedFilesAfterNumber.Value)
            Columns(41).Text = HistoryTimeTypes(.DeleteMovedFilesAfterTimeType.SelectedIndex)

            Columns(20).Text = YesNo(.SyncEmptySubFolders.Checked)
            Columns(22).Text = YesNo(.SyncOnlyIfFilesExistOnBothSides.Checked)
            Columns(19).Text = YesNo(.SyncLockedFiles.Checked)
            Columns(24).Text = YesNo(.UseShadowVolumeCopy.Checked)
            Columns(21).Text = YesNo(.VerifySynchronizationResult.Checked)
            If .VerifyResultWithCRC.Checked Then
                Columns(38).Text = CStr(CInt(Hashing.HashTypes.CRC))
            ElseIf .VerifyResultWithSHA1.Checked Then
                Columns(38).Text = CStr(CInt(Hashing.HashTypes.SHA1))
            Else
                Columns(38).Text = CStr(CInt(Hashing.HashTypes.MD5))
            End If
            Columns(45).Text = YesNo(.UseSyncDatabase.Checked)
            Columns(57).Text = YesNo(.IncludeNTFSJunctions.Checked)
            Columns(42).Text = .CommandBeforeSynchronization.Text
            Columns(43).Text = .CommandAfterSynchronization.Text
            Columns(44).Text = YesNo(.WaitUntilCommandIsReady.Checked)
            Columns(47).Text = YesNo(.RunCommandsAlsoDuringScan.Checked)
        End With
    End Sub

    ''' <summary>
    ''' True if Rule (a copy filled from the editor) differs from rule RuleIndex in the list.
    ''' </summary>
    Friend Function RuleHasChanged(ByVal Rule As ListViewItem, ByVal RuleIndex As Integer) As Boolean
        Dim Original As ListViewItem = Rules.Items(RuleIndex)
        For ColumnIndex As Integer = 1 To Original.SubItems.Count - 1
            If Rule.SubItems(ColumnIndex).Text <> Original.SubItems(ColumnIndex).Text Then Return True
        Next
        Return String.Join("|", TagList(Rule.SubItems(59))) <> String.Join("|", TagList(Original.SubItems(59)))
    End Function

    ''' <summary>
    ''' Takes the rule of the editor into the list: as a new rule (IsNewRule) or into rule
    ''' RuleIndex when it has changed. The rule is selected afterwards.
    ''' </summary>
    Friend Sub AddOrModifyRuleInList(ByVal RuleIndex As Integer, ByVal IsNewRule As Boolean)
        Dim Rule As ListViewItem
        If IsNewRule Then
            Rule = NewRule()
        Else
            Rule = CloneRule(Rules.Items(RuleIndex))
            FillOneRuleFromEditFormOptions(Rule)
            If Not RuleHasChanged(Rule, RuleIndex) Then Exit Sub
            Rule = Rules.Items(RuleIndex)
        End If
        ' The rules are recorded for undo before the change.
        AddRulesToChangeList(True)
        FillOneRuleFromEditFormOptions(Rule)
        If IsNewRule Then Rules.Items.Add(Rule)
        Rules.SelectedIndices.Clear()
        Rule.Selected = True
        Rule.Focused = True
        Rule.EnsureVisible()
        HandleChangesDoneProperties()
        EnableDisableMainFormOptions(False)
    End Sub

    ''' <summary>
    ''' Moves rule RuleIndex to the neighbouring place NewRuleIndex (up or down); nothing happens
    ''' when either index is outside the list. The two rules exchange their numbers too, so the
    ''' numbers keep their order in the list and the moved rule now runs before (or after) the
    ''' other. A sorting by column is ended first, so that the move shows.
    ''' </summary>
    Private Sub SwapRule(ByVal RuleIndex As Integer, ByVal NewRuleIndex As Integer)
        If RuleIndex < 0 Or NewRuleIndex < 0 Or RuleIndex >= Rules.Items.Count Or NewRuleIndex >= Rules.Items.Count Then Exit Sub
        AddRulesToChangeList(True)
        ResetSorting()
        Dim Rule As ListViewItem = Rules.Items(RuleIndex)
        Dim OtherRule As ListViewItem = Rules.Items(NewRuleIndex)
        Dim RuleNumber As String = Rule.SubItems(1).Text
        Rule.SubItems(1).Text = OtherRule.SubItems(1).Text
        OtherRule.SubItems(1).Text = RuleNumber
        Rules.BeginUpdate()
        Rules.Items.RemoveAt(RuleIndex)
        Rules.Items.Insert(NewRuleIndex, Rule)
        Rules.EndUpdate()
        Rules.SelectedIndices.Clear()
        Rule.Selected = True
        Rule.Focused = True
        Rule.EnsureVisible()
        HandleChangesDoneProperties()
        EnableDisableMainFormOptions(False)
    End Sub

    ''' <summary>
    ''' Ends the sorting by a column header; the rules keep the order they are shown in.
    ''' </summary>
    Private Sub ResetSorting()
        Rules.ListViewItemSorter = Nothing
        LastClickedColumn = -1
        LastSortingOrder = System.Windows.Forms.SortOrder.None
        SystemImageListManager.SetColumnHeaderImage(Rules, -1, System.Windows.Forms.SortOrder.None)
    End Sub

    ''' <summary>
    ''' Numbers the rules 1, 2, 3... in the order of their old numbers.
    ''' </summary>
    Private Sub RenumberRules()
        Dim Numbers As New List(Of RENUMBER_INFORMATION)
        For Index As Integer = 0 To Rules.Items.Count - 1
            Numbers.Add(New RENUMBER_INFORMATION With {.OldNumber = Rules.Items(Index).SubItems(1).Text, .ListIndex = Index})
        Next
        Numbers = Numbers.OrderBy(Function(Number) Val(Number.OldNumber)).ToList
        If Numbers.Where(Function(Number, Index) Number.OldNumber <> FormatRuleNumber(Index + 1)).Count = 0 Then Exit Sub
        AddRulesToChangeList(True)
        For Index As Integer = 0 To Numbers.Count - 1
            Rules.Items(Numbers(Index).ListIndex).SubItems(1).Text = FormatRuleNumber(Index + 1)
        Next
        HandleChangesDoneProperties()
        EnableDisableMainFormOptions(False)
    End Sub

    ''' <summary>
    ''' Includes (checks) or excludes all rules.
    ''' </summary>
    Private Sub CheckAllRules(ByVal Check As Boolean)
        If Rules.Items.Cast(Of ListViewItem).All(Function(Rule) Rule.Checked = Check) Then Exit Sub
        AddRulesToChangeList(True)
        ' Column 23 is set first, so that Rules_ItemChecked leaves the rules alone.
        For Each Rule As ListViewItem In Rules.Items
            Rule.SubItems(23).Text = LCase(CStr(Check))
            Rule.Checked = Check
        Next
        HandleChangesDoneProperties()
        EnableDisableMainFormOptions(False)
    End Sub

#End Region

#Region "Rules list events"

#Disable Warning IDE1006 ' Naming Styles
    Private Sub RightMouseEditRule_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RightMouseEditRule.Click
#Enable Warning IDE1006 ' Naming Styles
        ComEditRule_Click(sender, e)
    End Sub

    Private Sub ToolStripRenumberRules_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripRenumberRules.Click
        If pCurrentlyProcessing Then Exit Sub
        RenumberRules()
    End Sub

    Private Sub ToolStripSelectAllRules_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripSelectAllRules.Click
        If pCurrentlyProcessing Then Exit Sub
        CheckAllRules(True)
    End Sub

    Private Sub ToolStripDeselectAllRules_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripDeselectAllRules.Click
        If pCurrentlyProcessing Then Exit Sub
        CheckAllRules(False)
    End Sub

    Private Sub Rules_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Rules.SelectedIndexChanged
        EnableDisableMainFormOptions(False)
    End Sub

    ''' <summary>
    ''' A rule checked or unchecked by the user (check box, space key, include or exclude) is kept
    ''' in column 23 and recorded for undo. Rows whose column already agrees, as those being loaded
    ''' or restored, are left alone.
    ''' </summary>
    Private Sub Rules_ItemChecked(ByVal sender As Object, ByVal e As ItemCheckedEventArgs) Handles Rules.ItemChecked
        If (e.Item.SubItems(23).Text = "true") = e.Item.Checked Then Exit Sub
        e.Item.SubItems(23).Text = LCase(CStr(e.Item.Checked))
        HandleChangesDoneProperties()
        EnableDisableMainFormOptions(False)
    End Sub

    Private Sub Rules_MouseDoubleClick(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Rules.MouseDoubleClick
        If e.Button = MouseButtons.Left AndAlso Rules.GetItemAt(e.X, e.Y) IsNot Nothing Then
            ComEditRule_Click(sender, e)
        End If
    End Sub

    ''' <summary>
    ''' A right click on a rule that is not selected selects that rule alone, so that the context
    ''' menu acts on it.
    ''' </summary>
    Private Sub Rules_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Rules.MouseDown
        If e.Button <> MouseButtons.Right Then Exit Sub
        Dim Rule As ListViewItem = Rules.GetItemAt(e.X, e.Y)
        If Rule IsNot Nothing AndAlso Not Rule.Selected Then
            Rules.SelectedIndices.Clear()
            Rule.Selected = True
            Rule.Focused = True
        End If
    End Sub

    ''' <summary>
    ''' The options follow the rule clicked last, before the context menu opens on a right click.
    ''' </summary>
    Private Sub Rules_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Rules.MouseUp
        EnableDisableMainFormOptions(False)
    End Sub

    Private Sub Rules_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Rules.KeyDown
        HandleGenericKeyDownEvent(e)
    End Sub

    ''' <summary>
    ''' The Delete key deletes the selected rules, on release so that a held key deletes once.
    ''' </summary>
    Private Sub Rules_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Rules.KeyUp
        If e.KeyCode = Keys.Delete AndAlso e.Modifiers = Keys.None AndAlso Not pCurrentlyProcessing Then
            ComDeleteRule_Click(sender, e)
        End If
    End Sub

    ''' <summary>
    ''' Column 0 keeps the width of the check box, and the columns after the target folder, which
    ''' only hold the rule's options, stay hidden.
    ''' </summary>
    Private Sub Rules_ColumnWidthChanged(ByVal sender As Object, ByVal e As ColumnWidthChangedEventArgs) Handles Rules.ColumnWidthChanged
        If e.ColumnIndex = 0 AndAlso Rules.Columns(0).Width <> CheckBoxColumnWidth() Then
            Rules.Columns(0).Width = CheckBoxColumnWidth()
        ElseIf e.ColumnIndex > 5 AndAlso Rules.Columns(e.ColumnIndex).Width <> 0 Then
            Rules.Columns(e.ColumnIndex).Width = 0
        End If
    End Sub

    ''' <summary>
    ''' Column 4 shows the sync type as its picture (its text is transparent), in the variant for
    ''' selected rows when the rule is selected.
    ''' </summary>
    Private Sub Rules_DrawSubItem(ByVal sender As Object, ByVal e As DrawListViewSubItemEventArgs) Handles Rules.DrawSubItem
        If e.ColumnIndex <> 4 Then Exit Sub
        Dim ImageKey As String
        Select Case e.SubItem.Text
            Case "Backup" : ImageKey = "Rule_Backup"
            Case "Sync" : ImageKey = "Rule_Synchronize"
            Case Else : ImageKey = "Rule_Copy"
        End Select
        If e.Item.Selected Then
            ImageKey &= "_Selected"
        Else
            ImageKey &= "_Normal"
        End If
        Dim ImageIndex As Integer = ImageList1.Images.IndexOfKey(ImageKey)
        If ImageIndex >= 0 Then
            ImageList1.Draw(e.Graphics, e.Bounds.X + (e.Bounds.Width - ImageList1.ImageSize.Width) \ 2,
                            e.Bounds.Y + (e.Bounds.Height - ImageList1.ImageSize.Height) \ 2, ImageIndex)
        End If
    End Sub

#End Region

End Class

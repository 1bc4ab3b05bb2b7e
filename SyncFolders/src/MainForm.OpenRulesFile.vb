' Loads a saved rules file into the Rules list view, either replacing the current rules or
' appending imported ones. The file starts with an "AllSyncRules" header line and a version line,
' followed by general option lines up to a "NumberOfRules" entry. After that, each rule is a
' "RuleStart" line followed by keyword/value lines. Each rule becomes a ListViewItem whose
' numbered sub-items hold its settings as text. Defaults are filled in first, then overwritten by
' the keys that were read. Older key sets are converted into the current columns before the item
' is added. Message boxes report the outcome.
Imports System.Globalization
Imports SyncFolders.General.GeneralLibrary
Imports SyncFolders.General

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region " Methods to open rules file "

    ''' <summary>
    ''' Returns True only when the header line matches and every announced rule began with
    ''' "RuleStart". ImportingRules appends rules with freshly generated numbers and leaves the file
    ''' variables and recent-file list alone. FormAlreadyActivated allows the list to be cleared and
    ''' refreshed. AnyRuleImported is set from the number of items added, but only on the
    ''' recognised-header path. Sub-item indexes up to 60 are written, so the Rules view must have
    ''' at least 61 columns; with fewer, the indexing throws and the outer Catch handles it.
    ''' </summary>
    Private Function OpenRulesFile(iFileName As String, ImportingRules As Boolean, iGiveErrorMessage As Boolean, FormAlreadyActivated As Boolean, ByRef AnyRuleImported As Boolean) As Boolean
        Dim RuleNumber As Integer
        Dim ColumnIndex As Integer
        Dim NumberOfRules As Integer
        Dim RulesAdded As Integer
        Dim InsertIndex As Integer
        Dim PrefixLength As Integer, SeparatorPosition As Integer
        Dim Index As Integer
        ' Stays 0 unless the version line is parsed. It becomes -1 when parsing fails, and both 0
        ' and -1 skip the separator conversion applied to old files further down.
        Dim RuleFileVersion As Double = 0
        Dim ImportedRuleNumber As String
        Dim ReadFileVersion As String
        Dim ErrorExists As Boolean
        Dim TempRead As System.IO.StreamReader
        Dim ImportedRule As ListViewItem
        Dim RuleNumbersLeft As Boolean
        ' Declared once for the whole call rather than per rule. Once either newer pattern key has
        ' been read, the construction of patterns from the old begin/end filters is skipped.
        Dim NewerPatternKeyRead As Boolean = False
        Dim ReadString As String
        Dim Keyword As String
        Dim ReadValue As String
        Dim ReadSyncType As String
        Dim ReadSyncTypeNew As String
        Dim ReadTargetFolderArchive As String
        Dim ReadFolderForTimeStampedFiles As String
        Dim TempFileName As String = ""
        Dim EndOfRuleReached As Boolean
        Dim ExcludeFolderListRead As Boolean
        Dim TempListOfFilters As New List(Of String)

        AnyRuleImported = False

        OpenRulesFile = False

        ' Filled in by GetNewRuleNumber when importing. A non-empty value ends the import and
        ' selects the "no numbers left" set of messages.
        Dim HighestNumberReached As String = ""
        ImportedRuleNumber = ""
        RuleNumbersLeft = True
        ' The path is expanded before the existence check, so the same expanded name is used for
        ' reading, error messages, file variables and the recent-file list.
        iFileName = ExpandFileOrPath(iFileName)

        If Not FileExists(iFileName) Then
            If iGiveErrorMessage Then MessageBoxEx.MsgBoxEx(GetResourceString("Message0062", iFileName, Nothing, Nothing), MsgBoxStyle.Exclamation, Nothing)
            Exit Function
        End If

        Try

            ' Clears any column sort before items are added, so rules appear in file order.
            ResetSorting()

            ErrorExists = False

            ' Paths longer than 248 characters are read through a temporary copy. TempFileName
            ' stays empty otherwise, and every exit path deletes the copy only when the name is
            ' non-empty.
            If GetLongPathName(iFileName).Length > 248 Then
                TempFileName = GetTempFileNameEx(False)
                CopyNamedFile(iFileName, TempFileName)
                TempRead = My.Computer.FileSystem.OpenTextFileReader(TempFileName)
            Else
                TempRead = My.Computer.FileSystem.OpenTextFileReader(iFileName)
            End If

            ReadString = TempRead.ReadLine()

            ' Any other first line, including an empty file, leads to the "Message0020" branch,
            ' and the list is left unchanged.
            If ReadString = "AllSyncRules" Then

                ReadFileVersion = TempRead.ReadLine()

                Try
                    ' The invariant culture makes a version such as "3.5" parse the same way
                    ' regardless of the user's decimal separator.
                    RuleFileVersion = Double.Parse(ReadFileVersion, CultureInfo.InvariantCulture)
                Catch ex As Exception
                    RuleFileVersion = -1
                End Try

                ReadString = Trim(TempRead.ReadLine())

                'Scan the first part of the rule file for the general options
                If Not ImportingRules Then Rules.UseItemBackColorsOfSyncFolders = True
                ' General options run until a blank line or the "NumberOfRules" line. When
                ' importing they are skipped, so the current list's colour setting is kept.
                Do While Len(ReadString) > 0 AndAlso Not (ReadString.StartsWith("NumberOfRules"))
                    If Not ImportingRules Then
                        ' Everything before the returned position is the keyword, and the value
                        ' starts four characters after it. The same split is used for the rule
                        ' lines below.
                        SeparatorPosition = FirstSlashPosition(ReadString)

                        If SeparatorPosition > 0 Then
                            ReadValue = Mid(ReadString, SeparatorPosition + 4, Len(ReadString))
                            Keyword = Mid(ReadString, 1, SeparatorPosition - 1)

                            Select Case Keyword
                                Case "UseColorsOfSyncFoldersForRules" : Rules.UseItemBackColorsOfSyncFolders = FromYesNoToBoolean(ReadValue)
                                Case "AddOtherGeneralRuleOptionsIfRequired"
                            End Select
                        End If
                    End If
                    ReadString = Trim(TempRead.ReadLine())
                Loop

                ' Foreground colouring always follows the background setting; the file has no
                ' separate key for it.
                Rules.UseItemForeColorsOfSyncFolders = Rules.UseItemBackColorsOfSyncFolders

                SeparatorPosition = FirstSlashPosition(ReadString)

                ' Val yields 0 for a non-numeric value, and with no separator the count is also 0.
                ' Either way no rules are read, yet the call still succeeds with nothing added.
                If SeparatorPosition > 0 Then
                    'Leggo il numero di regole
                    NumberOfRules = CInt(Val(Mid(ReadString, SeparatorPosition + 4, Len(ReadString))))

                Else
                    NumberOfRules = 0
                End If

                RulesAdded = 0
                ' Before the form is activated the list is neither cleared nor offset, so rules
                ' are added to whatever is already there with InsertIndex 0.
                If FormAlreadyActivated Then
                    If Not ImportingRules Then
                        If Rules.Items.Count > 0 Then Rules.Items.Clear()
                        InsertIndex = 0
                    Else
                        ' When importing, InsertIndex marks the first new item, which is selected
                        ' after loading.
                        InsertIndex = Rules.Items.Count
                    End If
                Else
                    InsertIndex = 0
                End If

                ' BeginUpdate is balanced by EndUpdate both after the loop and in the Catch, so
                ' drawing resumes even when reading fails.
                Rules.BeginUpdate()
                ' RuleNumber only counts NumberOfRules iterations. Items are always appended at
                ' the end of the list, not inserted at InsertIndex.
                For RuleNumber = InsertIndex To InsertIndex + NumberOfRules - 1
                    ReadSyncType = ""
                    ReadSyncTypeNew = ""
                    ReadTargetFolderArchive = ""
                    ReadFolderForTimeStampedFiles = ""
                    ExcludeFolderListRead = False
                    ReadString = TempRead.ReadLine

                    ' A missing or different line, including end of file, stops reading and flags
                    ' an error. Rules already added in this call stay in the list.
                    If ReadString <> "RuleStart" Then
                        ErrorExists = True
                        Exit For
                    End If
                    If ImportingRules Then
                        ' Each imported rule gets a new number in place of the one stored in the
                        ' file; that number is written when the "RuleNumber" key is seen.
                        ImportedRuleNumber = GetNewRuleNumber(HighestNumberReached)
                        If Len(HighestNumberReached) > 0 Then
                            RuleNumbersLeft = False
                            Exit For
                        End If
                    End If

                    ImportedRule = New ListViewItem

                    ' Needed so that the per-sub-item colours set by SetColorsOfOneRule show
                    ' instead of the item's own style.
                    ImportedRule.UseItemStyleForSubItems = False

                    ImportedRule.Text = ""

                    ' Sub-item 0 is the item Text, so adding Count - 1 more gives one sub-item per
                    ' column.
                    For ColumnIndex = 1 To Rules.Columns.Count - 1
                        ImportedRule.SubItems.Add("")
                    Next

                    ' Defaults for every column a file may omit, so rules written with fewer keys
                    ' still get a complete row. Any key read below overwrites its default.
                    ImportedRule.SubItems(7).Text = "No"
                    ImportedRule.SubItems(12).Text = "Yes"
                    ImportedRule.SubItems(13).Text = "Yes"
                    ImportedRule.SubItems(14).Text = "Yes"

                    ImportedRule.SubItems(15).Text = "No"
                    ImportedRule.SubItems(16).Text = "0"
                    ImportedRule.SubItems(18).Text = "No"

                    ImportedRule.SubItems(19).Text = "No"
                    ImportedRule.SubItems(20).Text = "Yes"
                    ImportedRule.SubItems(21).Text = "No"
                    ImportedRule.SubItems(22).Text = "No"
                    ImportedRule.SubItems(23).Text = "No"
                    ImportedRule.SubItems(24).Text = "No"
                    ImportedRule.SubItems(25).Text = ""
                    ImportedRule.SubItems(26).Text = ""

                    ImportedRule.SubItems(27).Text = "0"
                    ImportedRule.SubItems(28).Text = "0"
                    ImportedRule.SubItems(29).Text = "0"
                    ImportedRule.SubItems(30).Text = "0"
                    ImportedRule.SubItems(31).Text = "0"
                    ImportedRule.SubItems(32).Text = "No"
                    ImportedRule.SubItems(33).Text = "No"
                    ImportedRule.SubItems(34).Text = "Yes"
                    ImportedRule.SubItems(35).Text = ""

                    ImportedRule.SubItems(36).Text = "No"
                    ImportedRule.SubItems(37).Text = ""
                    ImportedRule.SubItems(38).Text = "1"
                    ImportedRule.SubItems(39).Text = "No"
                    ImportedRule.SubItems(40).Text = "1"
                    ImportedRule.SubItems(41).Text = "month"
                    ImportedRule.SubItems(42).Text = ""
                    ImportedRule.SubItems(43).Text = ""

                    ImportedRule.SubItems(44).Text = "No"
                    ImportedRule.SubItems(45).Text = "Yes"
                    ImportedRule.SubItems(46).Text = "0"
                    ImportedRule.SubItems(47).Text = "No"

                    ' Colours default to the list's background and the system window text colour,
                    ' stored as hex text as in the file.
                    ImportedRule.SubItems(48).Text = ColorToHex(Rules.BackColor)
                    ImportedRule.SubItems(49).Text = ColorToHex(Color.FromKnownColor(KnownColor.WindowText))

                    ImportedRule.SubItems(50).Text = ""
                    ImportedRule.SubItems(51).Text = "No"
                    ImportedRule.SubItems(52).Text = "21"
                    ImportedRule.SubItems(53).Text = ""

                    ImportedRule.SubItems(54).Text = "No"
                    ' The folder maximum date defaults to the moment of loading.
                    ImportedRule.SubItems(55).Text = DateToStringforFile(Now())
                    ImportedRule.SubItems(56).Text = ""
                    ImportedRule.SubItems(57).Text = "No"
                    ' Sub-items 17 and 59 keep their folder lists in Tag rather than Text, so each
                    ' rule needs its own new list.
                    ImportedRule.SubItems(17).Tag = New List(Of String)
                    ImportedRule.SubItems(59).Tag = New List(Of String)
                    ImportedRule.SubItems(60).Text = "No"

                    Index = 0
                    EndOfRuleReached = False
                    ' A rule ends at the first line with no separator, such as a blank or
                    ' end-marker line. The 1,000,000 line cap stops the loop if the file never
                    ' supplies one.
                    Do While Not EndOfRuleReached And Index < 1000000

                        ReadString = Trim(TempRead.ReadLine())
                        Index = Index + 1

                        SeparatorPosition = FirstSlashPosition(ReadString)

                        If SeparatorPosition > 0 Then
                            ReadValue = Mid(ReadString, SeparatorPosition + 4, Len(ReadString))
                            Keyword = Mid(ReadString, 1, SeparatorPosition - 1)

                            Select Case Keyword
                                Case "RuleNumber"
                                    ' When importing, the stored number is ignored in favour of
                                    ' the generated one. Otherwise the value goes through Val and
                                    ' FormatRuleNumber, so a non-numeric value becomes rule 0.
                                    If ImportingRules Then
                                        ImportedRule.SubItems(1).Text = ImportedRuleNumber
                                    Else
                                        ImportedRule.SubItems(1).Text = FormatRuleNumber(CInt(Val(ReadValue)))
                                    End If
                                Case "RuleName" : ImportedRule.SubItems(2).Text = ReadValue
                                Case "SourceFolder" : ImportedRule.SubItems(3).Text = ReadValue
                                ' Both sync type keys are only stored here. They are resolved
                                ' after the whole rule is read because the old arrow form depends
                                ' on DeleteFile and may swap source and target.
                                Case "SyncType" : ReadSyncType = ReadValue
                                Case "SyncTypeNew" : ReadSyncTypeNew = ReadValue
                                Case "TargetFolder" : ImportedRule.SubItems(5).Text = ReadValue
                                Case "IncludeSubFolders" : ImportedRule.SubItems(6).Text = ReadValue
                                Case "DeleteFile" : ImportedRule.SubItems(7).Text = ReadValue

                                Case "FilterFileBegin" : ImportedRule.SubItems(8).Text = ReadValue
                                Case "FilterFileNotBegin" : ImportedRule.SubItems(9).Text = ReadValue

                                Case "FilterFileEnd" : ImportedRule.SubItems(10).Text = ReadValue
                                Case "FilterFileNotEnd" : ImportedRule.SubItems(11).Text = ReadValue

                                Case "FilterIncludeReadOnly" : ImportedRule.SubItems(12).Text = ReadValue
                                Case "FilterIncludeSystem" : ImportedRule.SubItems(13).Text = ReadValue
                                Case "FilterIncludeHidden" : ImportedRule.SubItems(14).Text = ReadValue

                                Case "MaxMB"
                                    ' An empty limit is stored as "0", and the "0" test below
                                    ' depends on that when deriving whether the size filter is
                                    ' active.
                                    If Len(ReadValue) = 0 Then
                                        ImportedRule.SubItems(16).Text = "0"
                                    Else
                                        ImportedRule.SubItems(16).Text = Trim(ReadValue)
                                    End If
                                Case "SkipThisFolder"
                                    ' Empty values are skipped; each non-empty "SkipThisFolder"
                                    ' line appends one folder.
                                    If ReadValue > "" Then
                                        DirectCast(ImportedRule.SubItems(17).Tag, List(Of String)).Add(ReadValue)
                                    End If

                                ' Whatever value the file holds, this column and the shadow copy
                                ' column below are set to "No".
                                Case "DeleteFileAfterSync" : ImportedRule.SubItems(18).Text = "No"

                                Case "SyncLockedFiles" : ImportedRule.SubItems(19).Text = ReadValue
                                Case "SyncEmptySubFolders" : ImportedRule.SubItems(20).Text = ReadValue

                                Case "VerifyResultWithCRC" : ImportedRule.SubItems(21).Text = ReadValue
                                ' Both keys fill column 21, so whichever appears later in the rule
                                ' wins.
                                Case "VerifySynchronizationResult" : ImportedRule.SubItems(21).Text = ReadValue

                                Case "SyncOnlyIfFilesExistOnBothSides" : ImportedRule.SubItems(22).Text = ReadValue

                                Case "IncludeRule"
                                    ' The value is lower-cased, so "True" or "TRUE" also checks
                                    ' the item.
                                    ImportedRule.SubItems(23).Text = LCase(ReadValue)
                                    ImportedRule.Checked = ImportedRule.SubItems(23).Text = "true"
                                Case "UseShadowVolumeCopy" : ImportedRule.SubItems(24).Text = "No"

                                Case "FilterFileShouldMatch"
                                    NewerPatternKeyRead = True
                                    ImportedRule.SubItems(25).Text = ReadValue
                                Case "FilterFileShouldNotMatch"
                                    NewerPatternKeyRead = True
                                    ImportedRule.SubItems(26).Text = ReadValue
                                Case "ActionSourceFileAddedTargetFileAdded"
                                    ' Text values are mapped to their numeric codes. A value that
                                    ' is already a number passes through unchanged, for example
                                    ' "2" stays "2", and unknown text is stored as it is.
                                    Select Case ReadValue
                                        Case "Do not synchronize" : ReadValue = "0"
                                        Case "Copy most recent file" : ReadValue = "1"
                                        Case "Copy file from source to target folder" : ReadValue = "2"
                                        Case "Copy file from target to source folder" : ReadValue = "3"
                                    End Select
                                    ImportedRule.SubItems(27).Text = ReadValue
                                Case "ActionSourceFileChangedTargetFileChanged"
                                    Select Case ReadValue
                                        Case "Do not synchronize" : ReadValue = "0"
                                        Case "Copy most recent file" : ReadValue = "1"
                                        Case "Copy file from source to target folder" : ReadValue = "2"
                                        Case "Copy file from target to source folder" : ReadValue = "3"
                                    End Select
                                    ImportedRule.SubItems(28).Text = ReadValue
                                Case "ActionSourceFileDeletedTargetFileChanged"
                                    ' This key and the next use a three-value scale whose meanings
                                    ' differ from the two keys above, so the same code number
                                    ' means a different action in each column.
                                    Select Case ReadValue
                                        Case "Do not synchronize" : ReadValue = "0"
                                        Case "Copy file from target to source folder" : ReadValue = "1"
                                        Case "Delete file from target folder" : ReadValue = "2"
                                    End Select
                                    ImportedRule.SubItems(29).Text = ReadValue
                                Case "ActionSourceFileChangedTargetFileDeleted"
                                    Select Case ReadValue
                                        Case "Do not synchronize" : ReadValue = "0"
                                        Case "Copy file from source to target folder" : ReadValue = "1"
                                        Case "Delete file from source folder" : ReadValue = "2"
                                    End Select
                                    ImportedRule.SubItems(30).Text = ReadValue
                                Case "CopyActionTargetFileNewerThanSourceFile"
                                    Select Case ReadValue
                                        Case "Do not copy" : ReadValue = "0"
                                        Case "Copy file from source to target folder" : ReadValue = "1"
                                    End Select
                                    ImportedRule.SubItems(31).Text = ReadValue
                                Case "DeleteFilesPermanently" : ImportedRule.SubItems(32).Text = ReadValue

                                Case "DeleteFilesToRecycleBin" : ImportedRule.SubItems(33).Text = ReadValue
                                Case "DeleteFilesToTimeStampedFolder" : ImportedRule.SubItems(34).Text = ReadValue
                                ' The two old folder keys are held back and merged into the
                                ' history folder column once the rule is complete.
                                Case "FolderForTimeStampedSubFolders" : ReadTargetFolderArchive = ReadValue
                                Case "DeleteTimeStampedFilesToFolder" : ImportedRule.SubItems(36).Text = ReadValue
                                Case "HistoryFolderForMovedFiles" : ImportedRule.SubItems(37).Text = ReadValue
                                Case "FolderForTimeStampedFiles" : ReadFolderForTimeStampedFiles = ReadValue

                                Case "VerifyResultHashingMethod" : ImportedRule.SubItems(38).Text = ReadValue
                                Case "DeleteFilesFromHistory" : ImportedRule.SubItems(39).Text = ReadValue
                                Case "DeleteMovedFilesAfterNumber" : ImportedRule.SubItems(40).Text = ReadValue
                                Case "DeleteMovedFilesAfterTimeType" : ImportedRule.SubItems(41).Text = ReadValue

                                Case "CommandBeforeSynchronization" : ImportedRule.SubItems(42).Text = ReadValue
                                Case "CommandAfterSynchronization" : ImportedRule.SubItems(43).Text = ReadValue
                                Case "WaitUntilCommandIsReady" : ImportedRule.SubItems(44).Text = ReadValue

                                Case "UseSyncDatabase" : ImportedRule.SubItems(45).Text = ReadValue
                                Case "CompareFilesBy" : ImportedRule.SubItems(46).Text = ReadValue
                                Case "RunCommandsAlsoDuringScan" : ImportedRule.SubItems(47).Text = ReadValue

                                Case "RuleBackColor" : ImportedRule.SubItems(48).Text = ReadValue
                                Case "RuleForeColor" : ImportedRule.SubItems(49).Text = ReadValue
                                Case "UseDefaultHistoryLocation" : ImportedRule.SubItems(50).Text = ReadValue

                                Case "FilterFilesChangedLastDaysActive" : ImportedRule.SubItems(51).Text = ReadValue
                                Case "FilterFilesChangedLastDaysValue" : ImportedRule.SubItems(52).Text = ReadValue
                                Case "FilterFilesMaximumSizeActive" : ImportedRule.SubItems(53).Text = ReadValue
                                Case "FilterFoldersMaximumDateActive" : ImportedRule.SubItems(54).Text = ReadValue
                                Case "FilterFoldersMaximumDateStringValue" : ImportedRule.SubItems(55).Text = ReadValue
                                Case "FilterFoldersSkipSubfoldersActive" : ImportedRule.SubItems(56).Text = ReadValue
                                Case "IncludeNTFSJunctions" : ImportedRule.SubItems(57).Text = ReadValue
                                Case "FilterExcludeThisFolder"
                                    ' Records that the newer exclude list was present, even when
                                    ' empty, so it is not rebuilt from the skip list below.
                                    ExcludeFolderListRead = True
                                    If ReadValue > "" Then
                                        DirectCast(ImportedRule.SubItems(59).Tag, List(Of String)).Add(ReadValue)
                                    End If
                                Case "FilterFilesSkipZeroByteFiles" : ImportedRule.SubItems(60).Text = ReadValue
                            End Select
                        Else
                            EndOfRuleReached = True
                        End If
                    Loop

                    ' An explicit "HistoryFolderForMovedFiles" value takes priority over the old
                    ' keys.
                    If ImportedRule.SubItems(37).Text.Length > 0 Then
                        'Do nothing because in this case I already assigned before the value
                    Else
                        ' With both old folders present, "Yes" in column 36 selects the
                        ' time-stamped files folder, and any other value selects the sub-folder
                        ' archive. With only one present, that one is used.
                        If ReadTargetFolderArchive.Length > 0 And ReadFolderForTimeStampedFiles.Length > 0 Then
                            If ImportedRule.SubItems(36).Text = "Yes" Then
                                ImportedRule.SubItems(37).Text = ReadFolderForTimeStampedFiles
                            Else
                                ImportedRule.SubItems(37).Text = ReadTargetFolderArchive
                            End If
                        ElseIf ReadTargetFolderArchive.Length = 0 And ReadFolderForTimeStampedFiles.Length > 0 Then
                            ImportedRule.SubItems(37).Text = ReadFolderForTimeStampedFiles
                        ElseIf ReadTargetFolderArchive.Length > 0 And ReadFolderForTimeStampedFiles.Length = 0 Then
                            ImportedRule.SubItems(37).Text = ReadTargetFolderArchive
                        End If
                    End If

                    ' Builds wildcard patterns from the old begin/end filters. For example, begin
                    ' "abc" and end ".txt" give "abc*|*.txt" in column 25, and the "not" filters
                    ' fill column 26 the same way.
                    If Not NewerPatternKeyRead Then
                        If Trim(ImportedRule.SubItems(8).Text) > "" Then ImportedRule.SubItems(25).Text = Trim(ImportedRule.SubItems(8).Text) & "*"
                        If Trim(ImportedRule.SubItems(10).Text) > "" Then
                            If ImportedRule.SubItems(25).Text > "" Then ImportedRule.SubItems(25).Text = ImportedRule.SubItems(25).Text & "|"
                            ImportedRule.SubItems(25).Text = ImportedRule.SubItems(25).Text & "*" & Trim(ImportedRule.SubItems(10).Text)
                        End If
                        If Trim(ImportedRule.SubItems(9).Text) > "" Then ImportedRule.SubItems(26).Text = Trim(ImportedRule.SubItems(9).Text) & "*"
                        If Trim(ImportedRule.SubItems(11).Text) > "" Then
                            If ImportedRule.SubItems(26).Text > "" Then ImportedRule.SubItems(26).Text = ImportedRule.SubItems(26).Text & "|"
                            ImportedRule.SubItems(26).Text = ImportedRule.SubItems(26).Text & "*" & Trim(ImportedRule.SubItems(11).Text)
                        End If
                    End If

                    ' Drops patterns that consist only of separators.
                    If ImportedRule.SubItems(25).Text = "|" Or ImportedRule.SubItems(25).Text = "||" Then ImportedRule.SubItems(25).Text = ""
                    If ImportedRule.SubItems(26).Text = "|" Or ImportedRule.SubItems(26).Text = "||" Then ImportedRule.SubItems(26).Text = ""

                    ' Without "SyncTypeNew", the old arrow form decides the type. "--->" and
                    ' "<---" become Backup when DeleteFile is "Yes" and Copy otherwise, "<-->"
                    ' becomes Sync, and anything else becomes Copy. Only the last two reset
                    ' DeleteFile.
                    If ReadSyncTypeNew = "" Then
                        Select Case ReadSyncType
                            Case "--->"
                                If ImportedRule.SubItems(7).Text = "Yes" Then
                                    ImportedRule.SubItems(4).Text = "Backup"
                                Else
                                    ImportedRule.SubItems(4).Text = "Copy"
                                End If
                            Case "<---"
                                If ImportedRule.SubItems(7).Text = "Yes" Then
                                    ImportedRule.SubItems(4).Text = "Backup"
                                Else
                                    ImportedRule.SubItems(4).Text = "Copy"
                                End If

                                'Switch source and target because sync type is "from right to left"
                                Dim TempTextSwitch As String = ImportedRule.SubItems(3).Text
                                ImportedRule.SubItems(3).Text = ImportedRule.SubItems(5).Text
                                ImportedRule.SubItems(5).Text = TempTextSwitch
                            Case "<-->"
                                'Convert old sync type to new sync type 
                                ImportedRule.SubItems(4).Text = "Sync"
                                ImportedRule.SubItems(7).Text = "No"

                            Case Else
                                'Convert old copy type to new sync type 
                                ImportedRule.SubItems(4).Text = "Copy"
                                ImportedRule.SubItems(7).Text = "No"

                        End Select

                    Else
                        Select Case ReadSyncTypeNew 'Selected sync type for the rule
                            ' The new form sets DeleteFile from the type itself, so Backup always
                            ' means "Yes". An unknown value leaves column 4 empty and DeleteFile
                            ' as read.
                            Case "Copy" : ImportedRule.SubItems(4).Text = "Copy" : ImportedRule.SubItems(7).Text = "No"
                            Case "Backup" : ImportedRule.SubItems(4).Text = "Backup" : ImportedRule.SubItems(7).Text = "Yes"
                            Case "Sync" : ImportedRule.SubItems(4).Text = "Sync" : ImportedRule.SubItems(7).Text = "No"
                        End Select
                    End If


                    ' When the file has no value, "UseDefaultHistoryLocation" is derived. It is
                    ' "Yes" when the history folder equals the target folder plus the default
                    ' short name, compared case-insensitively. When there is no history folder at
                    ' all, it is "Yes" and the folder is set to that default path.
                    If ImportedRule.SubItems(50).Text = "" Then
                        If ImportedRule.SubItems(37).Text > "" Then
                            If ImportedRule.SubItems(37).Text.ToLower = (FolderWithSlash(ImportedRule.SubItems(5).Text) & SyncOptions.pCurrentOptions.DefaultShortFolderNameForHistory).ToLower Then
                                ImportedRule.SubItems(50).Text = "Yes"
                            Else
                                ImportedRule.SubItems(50).Text = "No"
                            End If
                        Else
                            ImportedRule.SubItems(50).Text = "Yes"
                            ImportedRule.SubItems(37).Text = FolderWithSlash(ImportedRule.SubItems(5).Text) & SyncOptions.pCurrentOptions.DefaultShortFolderNameForHistory
                        End If
                    End If

                    ' Derived from the size limit when absent, so a limit of "0" means the size
                    ' filter is off.
                    If ImportedRule.SubItems(53).Text = "" Then
                        If ImportedRule.SubItems(16).Text = "0" Then
                            ImportedRule.SubItems(53).Text = "No"
                        Else
                            ImportedRule.SubItems(53).Text = "Yes"
                        End If
                    End If

                    ' Derived from the skip list when absent: any skipped folder turns the
                    ' sub-folder filter on.
                    If ImportedRule.SubItems(56).Text = "" Then
                        If DirectCast(ImportedRule.SubItems(17).Tag, List(Of String)).Count = 0 Then
                            ImportedRule.SubItems(56).Text = "No"
                        Else
                            ImportedRule.SubItems(56).Text = "Yes"
                        End If
                    End If

                    ' Converts full skip paths into relative exclude entries by removing a leading
                    ' source or target folder, matched case-insensitively. For example, source
                    ' "C:\Data" (7 characters) and skip "C:\Data\Temp" give Mid(..., 8) = "\Temp".
                    ' Paths under neither folder are dropped.
                    If Not ExcludeFolderListRead Then
                        TempListOfFilters = DirectCast(ImportedRule.SubItems(17).Tag, List(Of String))
                        If Not IsNothing(TempListOfFilters) Then
                            If TempListOfFilters.Count > 0 Then
                                For FilterIndex As Integer = 0 To TempListOfFilters.Count - 1
                                    If TempListOfFilters(FilterIndex).ToLower.StartsWith(ImportedRule.SubItems(3).Text.ToLower) Then
                                        PrefixLength = ImportedRule.SubItems(3).Text.Length
                                        DirectCast(ImportedRule.SubItems(59).Tag, List(Of String)).Add(Mid(TempListOfFilters.Item(FilterIndex), PrefixLength + 1))
                                    ElseIf TempListOfFilters(FilterIndex).ToLower.StartsWith(ImportedRule.SubItems(5).Text.ToLower) Then
                                        PrefixLength = ImportedRule.SubItems(5).Text.Length
                                        DirectCast(ImportedRule.SubItems(59).Tag, List(Of String)).Add(Mid(TempListOfFilters.Item(FilterIndex), PrefixLength + 1))
                                    End If
                                Next
                            End If
                        End If
                    End If

                    ' Versions up to 3.5 separated patterns with commas or semicolons. These
                    ' become " | ", so "*.doc;*.txt" turns into "*.doc | *.txt".
                    If RuleFileVersion <= 3.5 And RuleFileVersion > 0 Then
                        ImportedRule.SubItems(25).Text = ImportedRule.SubItems(25).Text.Replace(",", " | ")
                        ImportedRule.SubItems(25).Text = ImportedRule.SubItems(25).Text.Replace(";", " | ")
                        ImportedRule.SubItems(26).Text = ImportedRule.SubItems(26).Text.Replace(",", " | ")
                        ImportedRule.SubItems(26).Text = ImportedRule.SubItems(26).Text.Replace(";", " | ")
                    End If

                    ImportedRule.SubItems(4).ForeColor = Color.Transparent
                    ' Applies the stored colours; the fore colour is passed first, then the back
                    ' colour.
                    SetColorsOfOneRule(ImportedRule, HexToColor(ImportedRule.SubItems(49).Text), HexToColor(ImportedRule.SubItems(48).Text))

                    Rules.Items.Add(ImportedRule)
                    RulesAdded = RulesAdded + 1
                Next
                TempRead.Close()

                ' The temporary copy is removed only after the reader is closed.
                If TempFileName > "" Then DeleteNamedFile(TempFileName)

                Rules.EndUpdate()

                If ErrorExists Then
                    If iGiveErrorMessage Then MessageBoxEx.MsgBoxEx(GetResourceString("Message0022", iFileName, Nothing, Nothing), MsgBoxStyle.Critical, Nothing)
                Else
                    OpenRulesFile = True
                    ' Selects and scrolls to the first rule added in this call. The count check
                    ' skips this when nothing was announced or added.
                    If NumberOfRules > 0 And InsertIndex < Rules.Items.Count Then
                        Rules.Items(InsertIndex).Selected = True
                        Rules.Items(InsertIndex).Focused = True
                        Rules.Items(InsertIndex).EnsureVisible()
                        If FormAlreadyActivated Then
                            Rules.Refresh()
                            Rules.Show()
                        End If
                    End If

                    If Not ImportingRules Then
                        ' Only a full open makes this file the current rules file and adds it to
                        ' the recent list; an import does neither.
                        SetFileVariables(iFileName, True)
                        AddFileToRecentFileList(iFileName)
                    Else
                        ' Each import message depends on whether rule numbers ran out and on
                        ' whether zero, one or several rules were added. The "ran out" messages
                        ' report how many were added before the stop.
                        If RuleNumbersLeft Then
                            If RulesAdded < 1 Then
                                MessageBoxEx.MsgBoxEx(GetResourceString("Message0023", FileOrFolderWithoutPath(iFileName), Nothing, Nothing), MsgBoxStyle.Information, Nothing)
                            ElseIf RulesAdded = 1 Then
                                MessageBoxEx.MsgBoxEx(GetResourceString("Message0024", FileOrFolderWithoutPath(iFileName), Nothing, Nothing), MsgBoxStyle.Information, Nothing)
                            Else
                                MessageBoxEx.MsgBoxEx(GetResourceString("Message0025", Format(RulesAdded, ""), FileOrFolderWithoutPath(iFileName), Nothing), MsgBoxStyle.Information, Nothing)
                            End If
                        Else
                            If RulesAdded < 1 Then
                                MessageBoxEx.MsgBoxEx(GetResourceString("Message0023", FileOrFolderWithoutPath(iFileName), Nothing, Nothing), MsgBoxStyle.Information, Nothing)
                            ElseIf RulesAdded = 1 Then
                                MessageBoxEx.MsgBoxEx(GetResourceString("Message0021", FileOrFolderWithoutPath(iFileName), Nothing, Nothing), MsgBoxStyle.Information, Nothing)
                            Else
                                MessageBoxEx.MsgBoxEx(GetResourceString("Message0053", Format(RulesAdded, ""), FileOrFolderWithoutPath(iFileName), Nothing), MsgBoxStyle.Information, Nothing)
                            End If
                        End If
                    End If

                End If
                ' Set even after a format error, so partially added rules are still reported to
                ' the caller.
                AnyRuleImported = (RulesAdded > 0)

            Else
                ' A wrong header reads nothing further. The reader and any temporary copy are
                ' released here because this path skips the post-loop cleanup.
                If iGiveErrorMessage Then MessageBoxEx.MsgBoxEx(GetResourceString("Message0020", iFileName, Nothing, Nothing), MsgBoxStyle.Critical, Nothing)
                TempRead.Close()
                If TempFileName > "" Then DeleteNamedFile(TempFileName)
            End If
        Catch ex As Exception
            ' Any exception during reading ends up here. Reader and copy are released, and on a
            ' full open the partly filled list is emptied. On import, rules added before the
            ' failure remain.
            If Not IsNothing(TempRead) Then TempRead.Close()
            If TempFileName > "" Then DeleteNamedFile(TempFileName)
            If Not ImportingRules Then
                Rules.Items.Clear()
            End If
            ' Balances BeginUpdate even when the exception happened before it; EndUpdate without a
            ' pending update has no lasting effect on the list.
            Rules.EndUpdate()

            If iGiveErrorMessage Then MessageBoxEx.MsgBoxEx(GetResourceString("Message0026", iFileName, MessageWithoutDot(ex.Message), Nothing), MsgBoxStyle.Critical, Nothing)
        End Try

    End Function

#End Region

End Class

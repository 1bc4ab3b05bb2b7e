Imports System.IO

Partial Module SyncProcessing


#Region "Private Declarations"

    Private CurrentProgressStatistics As PROGRESS_INFORMATION
    Private ProcessingResultMessageCurrentItem As String

#End Region


#Region "Remove Files From History"

    Private Sub RemoveFilesFromHistory()

        Dim FoundFileOrFolder As FIND_RESULT_INFO
        Dim FileOrFolderName As String
        Dim ErrorMessage As String

        ' Purging is skipped entirely in a simulated run, so a simulation never removes anything
        ' from history.
        If CurrentRule.DeleteMovedFilesFromHistory = False OrElse CurrentSimulateOnly = True Then
            Exit Sub
        End If

        LogSpecial("RemoveFilesFromHistory(...) executed for rule " & CurrentRule.RuleNumber & ". Action is " & CurrentRule.DeleteFilesAction & ".")
        LogSpecial("History folder is " & CurrentRule.HistoryFolder & ".")
        LogSpecial("All files and folders before '" & CurrentRule.DeleteMovedFilesFromHistoryBefore.ToLongDateString & " " & CurrentRule.DeleteMovedFilesFromHistoryBefore.ToLongTimeString & "' will be removed.")

        Dim FoundFileOrFolderList As New List(Of FIND_RESULT_INFO)()

        StatusBarText = GetResourceString("Message0194", CurrentRule.RuleNumber, Nothing, Nothing) ' "History deletion for rule {0}"

        If CurrentRule.DeleteFilesAction = DELETE_FILES_ACTION.DeleteFilesToTimeStampedSubFolder Then

            ' Every Subfolder in the history folder is handled as a unit and is checked if it should be deleted. Complete folders are removed.

            Dim FoundSubFolderList As List(Of String) = ReadFolderData.GetAllSubFolders(CurrentRule.HistoryFolder, -1)
            LogSpecial("The number of history subfolders to be checked is " & FoundSubFolderList.Count.ToString & ".")

            For i = 0 To FoundSubFolderList.Count - 1

                Dim HistorySubFolderShortName As String = FileOrFolderWithoutPath(FoundSubFolderList(i))
                LogSpecial("Handle subfolder " & HistorySubFolderShortName & ".")
                ' The subfolder name itself is read as the time stamp. A result equal to Nothing
                ' (the default Date, 1/1/0001 00:00) counts as no time stamp, so folders whose
                ' names give no date are never purged.
                Dim DeleteDateTime As Date = FormatTimeStampStringToDate(HistorySubFolderShortName)

                If DeleteDateTime <> Nothing AndAlso DeleteDateTime < CurrentRule.DeleteMovedFilesFromHistoryBefore Then
                    ' The list is reused for every subfolder and must be cleared, or items of
                    ' earlier subfolders would be handled again.
                    FoundFileOrFolderList.Clear()
                    ' All files and folders in the subfolder are detected
                    ReadFolderData.GetAllFilesAndFolders(CurrentWorker, FoundSubFolderList(i), True, False, FoundFileOrFolderList)
                    ' The subfolder itself is appended after its contents, so it is checked last
                    ' and is only removed if all its files and nested folders were deleted first.
                    FoundFileOrFolder.FileOrFolderName = HistorySubFolderShortName
                    FoundFileOrFolder.FoundInFolder = GetPathFromFileOrFolderName(FoundSubFolderList(i))
                    FoundFileOrFolder.IsFolder = True
                    FoundFileOrFolderList.Add(FoundFileOrFolder)
                    LogSpecial("The number of folders and files to be checked for subfolder " & HistorySubFolderShortName & " is " & FoundFileOrFolderList.Count.ToString & ".")

                    For iFoundItem = 0 To FoundFileOrFolderList.Count - 1
                        ' Checked before every item so a stop request ends the purge without
                        ' finishing the current subfolder.
                        If StopCurrentProcess() = True Then Exit For
                        FoundFileOrFolder = FoundFileOrFolderList(iFoundItem)
                        FileOrFolderName = FolderWithSlash(FoundFileOrFolder.FoundInFolder) & FoundFileOrFolder.FileOrFolderName
                        If FoundFileOrFolder.IsFolder = True Then

                            LogSpecial("Handle folder " & FileOrFolderName & ".")

                            ' Folders are only ever removed when empty. A folder that still holds
                            ' a file whose deletion failed stays, together with all folders above
                            ' it.
                            If ReadFolderData.FolderIsEmpty(FileOrFolderName) = True Then
                                ' The subfolder is empty
                                LogSpecial("Folder " & FileOrFolderName & " is empty.")
                                If DeleteNamedFolder(FileOrFolderName, ErrorMessage) = False Then
                                    AddErrorMessage(CurrentRule.RuleNumber, GetResourceString("Message0090", FileOrFolderName, MessageWithoutDot(ErrorMessage), Nothing)) ' The folder '{0}' could not be deleted. {1}
                                    LogSpecial("Folder " & FileOrFolderName & " could not be deleted. Error: " & MessageWithDot(ErrorMessage))
                                Else
                                    LogSpecial("Folder " & FileOrFolderName & " properly deleted.")
                                End If
                            Else
                                LogSpecial("Folder " & FileOrFolderName & " is not empty.")
                            End If

                        Else

                            LogSpecial("Handle file " & FileOrFolderName & ".")

                            ' Delete the file in history
                            If DeleteNamedFile(FileOrFolderName, ErrorMessage, False) = False Then
                                AddErrorMessage(CurrentRule.RuleNumber, GetResourceString("Message0085", FileOrFolderName, MessageWithoutDot(ErrorMessage), Nothing)) ' The file '{0}' could not be deleted. {1}
                                LogSpecial("File " & FileOrFolderName & " could not be deleted. Error: " & MessageWithDot(ErrorMessage))
                            Else
                                LogSpecial("File " & FileOrFolderName & " properly deleted.")
                            End If

                        End If

                    Next

                Else

                    LogSpecial("No action needed for subfolder " & HistorySubFolderShortName & ".")

                End If

                ' Also checked between subfolders, because the inner loop only leaves its own
                ' loop.
                If StopCurrentProcess() = True Then Exit For

            Next

        ElseIf CurrentRule.DeleteFilesAction = DELETE_FILES_ACTION.DeleteTimeStampedFilesToFolder Then

            ' In this mode the whole history tree is scanned, and each file carries its own time
            ' stamp in its name.
            FoundFileOrFolderList.Clear()
            ReadFolderData.GetAllFilesAndFolders(CurrentWorker, CurrentRule.HistoryFolder, True, False, FoundFileOrFolderList)
            LogSpecial("The number of folders and files in history to be checked is " & FoundFileOrFolderList.Count.ToString & ".")

            For iFoundItem = 0 To FoundFileOrFolderList.Count - 1
                If StopCurrentProcess() = True Then Exit For
                FoundFileOrFolder = FoundFileOrFolderList(iFoundItem)
                ' FileOrFolderName is the full name with Path
                FileOrFolderName = FolderWithSlash(FoundFileOrFolder.FoundInFolder) & FoundFileOrFolder.FileOrFolderName
                If FoundFileOrFolder.IsFolder = True Then

                    LogSpecial("Handle folder " & FileOrFolderName & ".")

                    ' Empty folders are removed regardless of any date, since folders carry no
                    ' time stamp in this mode.
                    If ReadFolderData.FolderIsEmpty(FileOrFolderName) = True Then
                        ' The folder in history is empty
                        LogSpecial("Folder " & FileOrFolderName & " is empty.")
                        If DeleteNamedFolder(FileOrFolderName, ErrorMessage) = False Then
                            AddErrorMessage(CurrentRule.RuleNumber, GetResourceString("Message0090", FileOrFolderName, MessageWithoutDot(ErrorMessage), Nothing)) ' The folder '{0}' could not be deleted. {1}
                            LogSpecial("Folder " & FileOrFolderName & " could not be deleted. Error: " & MessageWithDot(ErrorMessage))
                        Else
                            LogSpecial("Folder " & FileOrFolderName & " properly deleted.")
                        End If
                    Else
                        LogSpecial("Folder " & FileOrFolderName & " is not empty.")
                    End If

                Else

                    LogSpecial("Handle file " & FileOrFolderName & ".")

                    ' Read the date/time value as string between the last brackets (...) of the file name out 
                    Dim BracketPosition1 = FoundFileOrFolder.FileOrFolderName.LastIndexOf("(")
                    Dim BracketPosition2 = FoundFileOrFolder.FileOrFolderName.LastIndexOf(")")
                    ' The default value is undefined (Nothing). In this case the file is not deleted.
                    Dim DeleteDateTime As Date = Nothing
                    ' Requiring the "(" at index > 0 means a name starting with "(" is never
                    ' parsed. A ")" before the last "(" also leaves the file undeleted.
                    If BracketPosition1 > 0 AndAlso BracketPosition2 > BracketPosition1 Then
                        ' LastIndexOf is 0-based and Mid is 1-based, hence +2 to skip the "(".
                        ' Example: "ab (TS).txt" has "(" at 3 and ")" at 6, giving Mid(name, 5, 2)
                        ' = "TS".
                        DeleteDateTime = FormatTimeStampStringToDate(Mid(FoundFileOrFolder.FileOrFolderName, BracketPosition1 + 2, BracketPosition2 - BracketPosition1 - 1))
                    End If

                    If DeleteDateTime <> Nothing AndAlso DeleteDateTime < CurrentRule.DeleteMovedFilesFromHistoryBefore Then
                        ' Delete the file in history
                        If DeleteNamedFile(FileOrFolderName, ErrorMessage, False) = False Then
                            AddErrorMessage(CurrentRule.RuleNumber, GetResourceString("Message0085", FileOrFolderName, MessageWithoutDot(ErrorMessage), Nothing)) ' The file '{0}' could not be deleted. {1}
                            LogSpecial("File " & FileOrFolderName & " could not be deleted. Error: " & MessageWithDot(ErrorMessage))
                        Else
                            LogSpecial("File " & FileOrFolderName & " properly deleted.")
                        End If
                    Else
                        ' When no stamp was found this logs the default Date, 1/1/0001.
                        LogSpecial("File " & FileOrFolderName & " is not deleted due to its date/time '" & DeleteDateTime.ToLongDateString & " " & DeleteDateTime.ToLongTimeString & "'.")
                    End If

                End If

            Next

        End If

    End Sub

    Private Function MoveFileToHistory(ByVal FileToBeMoved As String, ByVal NewShortFileName As String, ByVal NewRelativeFolderName As String, ByRef FileNameInHistory As String,
                                       ByRef ErrorMessage As String, ByRef ErrorType As COPY_MOVE_FILE_ERROR) As Boolean

        ' If the history folder is specified for deleting, each file is moved to the history file defined by the rule.
        ' It is possible that files with identical file name are already in the history folder.
        ' In this case a time stamp can be added to the file names while moving the files to history.

        ' The parameter NewShortFileName contains the new file name in the history folder.

        MoveFileToHistory = True
        ' For any other delete action nothing is moved and True is returned, so the caller treats
        ' the file as handled.
        If CurrentRule.DeleteFilesAction <> DELETE_FILES_ACTION.DeleteFilesToTimeStampedSubFolder And CurrentRule.DeleteFilesAction <> DELETE_FILES_ACTION.DeleteTimeStampedFilesToFolder Then Exit Function

        ErrorMessage = ""
        FileNameInHistory = ""

        Dim k As Integer
        Dim FileHasErrors As Boolean = False
        ' From here on failure is the default. An exception caught below leaves the result False.
        MoveFileToHistory = False
        ErrorType = COPY_MOVE_FILE_ERROR.NoError ' default value

        Try

            ' Create the time stamped history subfolder if the first file is to be moved in history for the defined rule.
            ' Set up the parameter TimeStampedHistorySubFolderExists to indicate that for subsequent files the subfolder already was created.

            If CurrentRule.DeleteFilesAction = DELETE_FILES_ACTION.DeleteFilesToTimeStampedSubFolder Then

                ' If files will be moved subsequently to the same subfolder, the variable "CurrentRule.TimeStampedHistorySubFolderExists" is used to save unnecessary checks on the file system. 
                ' => The folder exists as soon as the variable TimeStampedHistorySubFolderExists is true.

                If Not CurrentRule.TimeStampedHistorySubFolderExists Then
                    ' The time stamped history subfolder was not yet created or handled.
                    If Not FolderExists(CurrentRule.TimeStampedHistorySubFolder, False, Nothing) Then
                        ' The time stamped history subfolder does not exist.
                        If CreateFolder(CurrentRule.TimeStampedHistorySubFolder, ErrorMessage, 0) = False Then
                            ' The caller receives this message with a False result and no file is
                            ' moved.
                            ErrorMessage = GetResourceString("Message0101", CurrentRule.TimeStampedHistorySubFolder, MessageWithoutDot(ErrorMessage), Nothing) ' The subfolder '{0}' of the history folder could not be created. {1}
                            FileHasErrors = True
                            LogSpecial(MessageWithDot(ErrorMessage))
                        Else
                            ' The time stamped history subfolder has been created.
                            CurrentRule.TimeStampedHistorySubFolderExists = True
                            LogSpecial("History folder " & CurrentRule.TimeStampedHistorySubFolder & " created.")
                        End If
                    Else
                        ' The time stamped history subfolder already exists.
                        LogSpecial("History folder " & CurrentRule.TimeStampedHistorySubFolder & " already exists.")
                    End If
                End If
            ElseIf CurrentRule.DeleteFilesAction = DELETE_FILES_ACTION.DeleteTimeStampedFilesToFolder Then
                ' The history folder itself may not exist yet, as the default one in the target folder.
                If Not FolderExists(CurrentRule.HistoryFolder, False, Nothing) AndAlso Not CreateFolder(CurrentRule.HistoryFolder, ErrorMessage, 0) Then
                    ErrorMessage = GetResourceString("Message0101", CurrentRule.HistoryFolder, MessageWithoutDot(ErrorMessage), Nothing)
                    FileHasErrors = True
                    LogSpecial(MessageWithDot(ErrorMessage))
                End If
            End If

            ' The file is to be copied or moved to history if no errors were found in handling a new subdirectory of the time stamped history folder.
            If Not FileHasErrors Then

                Dim HistorySubFolder As String
                If CurrentRule.DeleteFilesAction = DELETE_FILES_ACTION.DeleteFilesToTimeStampedSubFolder Then
                    HistorySubFolder = CurrentRule.TimeStampedHistorySubFolder
                Else
                    HistorySubFolder = CurrentRule.HistoryFolder
                    ' Add a time stamp.
                    NewShortFileName = DetermineShortFileNameWithTimeStamp(NewShortFileName)
                End If

                ' String comparison: Nothing and "" both fail this test, so the file goes directly
                ' into the history (sub)folder.
                If NewRelativeFolderName > "" Then
                    ' all history subfolders in relative path are for each file or folder created and handled separately
                    Dim SourceFolder As String = Mid(FileToBeMoved, 1, FileToBeMoved.ToLower.LastIndexOf(FolderWithSlash(NewRelativeFolderName.ToLower) & Path.GetFileName(FileToBeMoved.ToLower)))
                    ' Each level is created with the attributes of the matching source folder, so
                    ' e.g. hidden levels are reproduced in history.
                    Dim RelativeFolderName() As String = NewRelativeFolderName.Split("\".ToCharArray)
                    For k = 0 To RelativeFolderName.Length - 1
                        HistorySubFolder = FolderWithSlash(HistorySubFolder) & RelativeFolderName(k)
                        SourceFolder = FolderWithSlash(SourceFolder) & RelativeFolderName(k)
                        If Not FolderExists(HistorySubFolder, False, Nothing) Then
                            If CreateFolder(HistorySubFolder, ErrorMessage, GetFolderAttributes(SourceFolder)) = False Then
                                ErrorMessage = GetResourceString("Message0101", HistorySubFolder, MessageWithoutDot(ErrorMessage), Nothing) ' The subfolder '{0}' of the history folder could not be created. {1}
                                FileHasErrors = True
                                LogSpecial(MessageWithDot(ErrorMessage))
                                ' Deeper levels cannot be created once a parent failed, so the
                                ' loop stops at the first failure.
                                Exit For
                            Else
                                LogSpecial("History sub folder " & HistorySubFolder & " created.")
                            End If
                        End If
                    Next
                End If

                If Not FileHasErrors Then

                    FileNameInHistory = FolderWithSlash(HistorySubFolder) & NewShortFileName
                    MoveFileToHistory = MoveFileWithProgressInfo(FileToBeMoved, FileNameInHistory, ErrorMessage, ErrorType)

                    If MoveFileToHistory = False Then
                        ' Stored on the rule so later processing can react to the kind of failure.
                        CurrentRule.LastFoundError = ErrorType
                        If ErrorType = COPY_MOVE_FILE_ERROR.DiskIsFull Then
                            ' The drive or share root of the history file is appended so the
                            ' message tells which volume is full.
                            ErrorMessage = MessageWithoutDot(ErrorMessage) & " " & "(" & GetRootDirectory(FileNameInHistory) & ")."
                        ElseIf ErrorType = COPY_MOVE_FILE_ERROR.NetworkNoLongerAvailable Then
                            ErrorMessage = MessageWithoutDot(ErrorMessage) & " " & "(" & GetRootDirectory(FileNameInHistory) & ")."
                        ElseIf ErrorType = COPY_MOVE_FILE_ERROR.DestinationFolderNoLongerAvailable Then
                            ErrorMessage = GetResourceString("Message0184", FolderWithoutSlash(GetPathFromFileOrFolderName(FileNameInHistory)), Nothing, Nothing) ' The folder '{0}' is no longer available.
                        ElseIf ErrorType = COPY_MOVE_FILE_ERROR.FileIsLocked Then
                            ' If the file is locked then the caller checks and handles this situation
                        Else
                            ErrorMessage = GetResourceString("Message0102", FileToBeMoved, GetPathFromFileOrFolderName(FileNameInHistory), MessageWithoutDot(ErrorMessage)) ' The file '{0}' could not be moved to history as '{1}'. {2}
                        End If
                        LogSpecial("Moving file to history failed. Error: " & MessageWithDot(ErrorMessage))
                    End If
                End If


            End If

        Catch ex As Exception
            ' FileNameInHistory may not be set yet when an exception occurs, so the message names
            ' the history folder instead.
            ErrorMessage = GetResourceString("Message0102", FileToBeMoved, CurrentRule.HistoryFolder, MessageWithoutDot(ex.Message)) ' The file '{0}' could not be moved to history as '{1}'. {2}
            LogSpecial("Moving file to history failed. Error: " & MessageWithDot(ErrorMessage))
        End Try

    End Function

    Private Sub CopyFolderDatesAndAttributes(ByVal FolderNameFrom As String, ByVal FolderNameTo As String, ByVal ReadTimesAndAttributesFromFileSystem As Boolean,
                                             ByVal ftCreationTime As Win32API.FILETIME,
                                                    ByVal ftLastAccessTime As Win32API.FILETIME, ByVal ftLastWriteTime As Win32API.FILETIME, ByVal FolderAttributes As System.IO.FileAttributes)
        ' Copy modified date/time, creation date/time and attributes from one folder to another folder.

        ' Delete the possible "\" at the end of the folder names
        FolderNameFrom = FolderWithoutSlash(FolderNameFrom)
        ' A trailing "\" would make FindFirstFile fail for the folder, and then nothing would be
        ' copied.
        FolderNameTo = FolderWithoutSlash(FolderNameTo)

        ' When True, the passed times and attributes are ignored and read from FolderNameFrom
        ' instead.
        If ReadTimesAndAttributesFromFileSystem Then
            ' Read the current attributes and date/time values from the folder
            Dim MyHandle As System.IntPtr
            Dim MyWIN32FindData As Win32API.WIN32_FIND_DATA
            MyHandle = Win32API.FindFirstFile(ConvertToUnicodeName(FolderNameFrom), MyWIN32FindData)
            ' Both a zero handle and -1 (INVALID_HANDLE_VALUE) mean failure. In that case neither
            ' times nor attributes are changed on the target.
            If MyHandle <> IntPtr.Zero And MyHandle.ToInt64 <> -1 Then
                ftCreationTime = MyWIN32FindData.ftCreationTime
                ftLastAccessTime = MyWIN32FindData.ftLastAccessTime
                ftLastWriteTime = MyWIN32FindData.ftLastWriteTime
                ' The find handle is only open on this path and must be closed here.
                Win32API.FindClose(MyHandle)
                FolderAttributes = GetFolderAttributes(FolderNameFrom)
            Else
                Exit Sub
            End If
        End If

        ' Copy the date/time values to the target folder
        Call SetFolderTimes(FolderNameTo, ftCreationTime, ftLastAccessTime, ftLastWriteTime)

        ' Set the attributes e.g. hidden or read only.
        Call Win32API.SetFileAttributes(FolderNameTo, FolderAttributes)

    End Sub

    ''' <summary>
    ''' Returns the short name with " (stamp)" inserted before the last extension. The result must
    ''' keep the stamp as the last bracket pair, because RemoveFilesFromHistory reads it from there.
    ''' </summary>
    Private Function DetermineShortFileNameWithTimeStamp(ByVal iShortFileName As String) As String

        ' The time stamp of the processing start is inserted in brackets before the file name extension.

        Dim CurrentDate As Date = ProcessingStartTime
        DetermineShortFileNameWithTimeStamp = iShortFileName

        ' 1-based position of the last dot, or 0 when there is none. Example: "a.b.txt" gives 4,
        ' so the result is "a.b (stamp).txt".
        Dim LastDotPosition As Integer = iShortFileName.LastIndexOf(".") + 1
        Dim DateTimeStamp As String = "(" & FormatDateToTimeStampString(CurrentDate) & ")"
        If LastDotPosition > 0 Then
            DetermineShortFileNameWithTimeStamp = Mid(iShortFileName, 1, LastDotPosition - 1) & " " & DateTimeStamp & Mid(iShortFileName, LastDotPosition)
        Else
            ' Names without a dot get the stamp at the end, e.g. "README (stamp)". A name like
            ' ".cfg" becomes " (stamp).cfg".
            DetermineShortFileNameWithTimeStamp = iShortFileName & " " & DateTimeStamp
        End If

    End Function

#End Region


#Region "Add results to collection"

    ''' <summary>
    ''' Adds one result row. Returns the list count after adding, i.e. the 1-based position of the
    ''' new row.
    ''' </summary>
    Private Function AddEntryInCollection(ByVal PrimaryKey As String, ByVal ShortFileOrFolderName As String, ByVal RelativeFolder As String, ByVal SyncAction As SynchronizationResult.SYNC_RESULT_ACTION,
                                          ByVal ResultMessage As String, ByVal SourceFileLength As Long, ByVal TargetFileLength As Long, ByVal SourceFileDate As Date, ByVal TargetFileDate As Date,
                                          ByVal SourceIsSymBolicLinkOrJunction As Boolean, ByVal TargetIsSymBolicLinkOrJunction As Boolean,
                                          ByVal UseSourceOrTargetForIcon As SynchronizationResult.SOURCE_OR_TARGET_FOLDER, ByVal FileOrFolderIconIndexForListView As Integer,
                                          ByVal IsFolderAction As Boolean, ByVal FolderIconIndex As Integer, ByVal FolderSelectedIconIndex As Integer, ByVal IsError As Boolean,
                                          ByVal FileOrFolderExistsInSource As Boolean, ByVal FileOrFolderExistsInTarget As Boolean) As Long

        ' Add a new item to the collection of synchronization results.
        AddEntryInCollection = -1

        Dim FileName As String
        Dim ListViewItem As New ListViewItem
        Dim ListViewItemInformation As New LISTVIEW_ITEM_INFORMATION
        Dim IsDeleteAction As Boolean = False
        Dim SystemIconIsDefaultExeIcon As Boolean ' File name not used due to its default icon.
        Dim ExtensionFileIconFound As Integer = -1
        Dim IconForExtensionFileNameAlreadyFound As Boolean

        If pCurrentOptions.LoggingTechnicalDetailsEnabled = True Then
            ' Intermediate results can be logged here.
            LogSpecial("AddEntryInCollection(...) in")
            LogSpecial("   PrimaryKey: " & IIf(IsNothing(PrimaryKey) = True, "Nothing", PrimaryKey))
            LogSpecial("   ShortFileOrFolderName: " & IIf(IsNothing(ShortFileOrFolderName) = True, "Nothing", ShortFileOrFolderName))
            LogSpecial("   RelativeFolder: " & IIf(IsNothing(RelativeFolder) = True, "Nothing", RelativeFolder))
            LogSpecial("   SyncAction: " & IIf(IsNothing(SyncAction) = True, "Nothing", SyncAction))
            LogSpecial("   ResultMessage: " & IIf(IsNothing(ResultMessage) = True, "Nothing", ResultMessage))
            LogSpecial("   SourceFileLength: " & IIf(IsNothing(SourceFileLength) = True, "Nothing", SourceFileLength))
            LogSpecial("   TargetFileLength: " & IIf(IsNothing(TargetFileLength) = True, "Nothing", TargetFileLength))
            LogSpecial("   UseSourceOrTargetForIcon: " & IIf(IsNothing(UseSourceOrTargetForIcon) = True, "Nothing", UseSourceOrTargetForIcon))
            LogSpecial("   FileOrFolderIconIndexForListView: " & IIf(IsNothing(FileOrFolderIconIndexForListView) = True, "Nothing", FileOrFolderIconIndexForListView))
            LogSpecial("   IsFolderAction: " & IIf(IsNothing(IsFolderAction) = True, "Nothing", IsFolderAction))
            LogSpecial("   FolderIconIndex: " & IIf(IsNothing(FolderIconIndex) = True, "Nothing", FolderIconIndex))
            LogSpecial("   FolderSelectedIconIndex: " & IIf(IsNothing(FolderSelectedIconIndex) = True, "Nothing", FolderSelectedIconIndex))
            LogSpecial("   IsError: " & IIf(IsNothing(IsError) = True, "Nothing", IsError))
        End If

        ListViewItemInformation.PrimaryKey = PrimaryKey
        ListViewItemInformation.RuleNumber = CurrentRule.RuleNumber
        ListViewItemInformation.IsFolderAction = IsFolderAction

        ListViewItemInformation.ShortName = ShortFileOrFolderName
        ListViewItemInformation.StartSourceFolder = CurrentRule.SourceFolder
        ListViewItemInformation.StartTargetFolder = CurrentRule.TargetFolder

        If IsFolderAction = True Then
            ' For folder actions RelativeFolder already ends with the folder's own name, so only
            ' its path part is stored.
            ListViewItemInformation.RelativeNameWithoutShortName = GetPathFromFileOrFolderName(RelativeFolder) ' FileOrFolder is already the path
        Else
            ListViewItemInformation.RelativeNameWithoutShortName = RelativeFolder
        End If

        ListViewItemInformation.SyncAction = SyncAction
        ListViewItemInformation.ResultMessage = ResultMessage
        ListViewItemInformation.SourceFileLength = SourceFileLength
        ListViewItemInformation.TargetFileLength = TargetFileLength
        ListViewItemInformation.SourceFileDate = SourceFileDate
        ListViewItemInformation.TargetFileDate = TargetFileDate
        ListViewItemInformation.FileOrFolderExistsInSource = FileOrFolderExistsInSource
        ListViewItemInformation.FileOrFolderExistsInTarget = FileOrFolderExistsInTarget
        ListViewItemInformation.SourceIsSymBolicLinkOrJunction = SourceIsSymBolicLinkOrJunction
        ListViewItemInformation.TargetIsSymBolicLinkOrJunction = TargetIsSymBolicLinkOrJunction
        ListViewItemInformation.UseSourceOrTargetForIcon = UseSourceOrTargetForIcon
        ListViewItemInformation.ForeColor = Nothing ' Initial value which may be changed later
        ListViewItemInformation.PrimaryKeyOfMatchingFile = "" ' Initial value which may be changed later
        ListViewItemInformation.IsError = IsError

        ' Initialize the ListView Items
        IsDeleteAction = ((SyncAction = SynchronizationResult.SYNC_RESULT_ACTION.DeleteSourceFile) Or
                                               (SyncAction = SynchronizationResult.SYNC_RESULT_ACTION.DeleteSourceFileWithMove) Or
                                               (SyncAction = SynchronizationResult.SYNC_RESULT_ACTION.DeleteSourceFolder) Or
                                               (SyncAction = SynchronizationResult.SYNC_RESULT_ACTION.DeleteTargetFile) Or
                                               (SyncAction = SynchronizationResult.SYNC_RESULT_ACTION.DeleteTargetFileWithMove) Or
                                               (SyncAction = SynchronizationResult.SYNC_RESULT_ACTION.DeleteTargetFolder))

        Dim IconFileIsSymBolicLinkOrJunction As Boolean = False

        ' Icons are looked up only for delete actions in a real run. Every other row keeps -1 for
        ' all three indexes.
        If CurrentSimulateOnly = False And IsDeleteAction = True Then

            If UseSourceOrTargetForIcon = SynchronizationResult.SOURCE_OR_TARGET_FOLDER.SourceFolder Then
                ' The file may be deleted in the source folder.
                FileName = ListViewItemInformation.StartSourceFolder & "\" & ListViewItemInformation.RelativeNameWithoutShortName
                IconFileIsSymBolicLinkOrJunction = SourceIsSymBolicLinkOrJunction
            ElseIf UseSourceOrTargetForIcon = SynchronizationResult.SOURCE_OR_TARGET_FOLDER.TargetFolder Then
                ' The file may be deleted in the target folder.
                FileName = ListViewItemInformation.StartTargetFolder & "\" & ListViewItemInformation.RelativeNameWithoutShortName
                IconFileIsSymBolicLinkOrJunction = TargetIsSymBolicLinkOrJunction
            End If

            If IsFolderAction = True Then

                ' -1 means not yet known. Indexes passed in by the caller are used as given,
                ' without a new lookup.
                If FolderIconIndex = -1 Then
                    FolderIconIndex = SystemImageListManager.GetSystemIconIndex(FolderWithSlash(FileName) & ListViewItemInformation.ShortName, True, True, False, IconFileIsSymBolicLinkOrJunction)
                    FolderSelectedIconIndex = SystemImageListManager.GetSystemIconIndex(FolderWithSlash(FileName) & ListViewItemInformation.ShortName, True, True, True, IconFileIsSymBolicLinkOrJunction)
                End If
                ListViewItemInformation.FileOrFolderIconIndexForListView = FolderIconIndex
                ListViewItemInformation.FolderIconIndexForTreeView = FolderIconIndex
                ListViewItemInformation.FolderSelectedIconIndexForTreeView = FolderSelectedIconIndex
            Else

                ' For a file row FileName is the folder containing the file, so the tree view
                ' shows that folder's icon.
                If FolderIconIndex = -1 Then
                    ' The folder icon is read from the folder that contains the file.
                    FolderIconIndex = SystemImageListManager.GetSystemIconIndex(FileName, True, True, False, IconFileIsSymBolicLinkOrJunction)
                    FolderSelectedIconIndex = SystemImageListManager.GetSystemIconIndex(FileName, True, True, True, IconFileIsSymBolicLinkOrJunction)
                End If

                If FileOrFolderIconIndexForListView = -1 Then

                    ' Check whether an icon for the same file name extension is already available, even with another file name.
                    IconForExtensionFileNameAlreadyFound = SystemImageListManager.SystemFileIconIndexAlreadyFound(ListViewItemInformation.ShortName, ExtensionFileIconFound)
                    ' Reuses an index already found for the same extension to avoid another system
                    ' lookup.
                    If IconForExtensionFileNameAlreadyFound = True Then
                        FileOrFolderIconIndexForListView = ExtensionFileIconFound
                    Else
                        SystemIconIsDefaultExeIcon = SystemImageListManager.FileExtensionHasDefaultIcon(ListViewItemInformation.ShortName)
                        ' Otherwise the icon index is determined from the file itself unless its extension has the default icon.
                        If SystemIconIsDefaultExeIcon = False Then
                            ' When the extension has the default icon, no lookup is done and the
                            ' list view index stays -1.
                            FileOrFolderIconIndexForListView = SystemImageListManager.GetSystemIconIndex(FolderWithSlash(FileName) & ListViewItemInformation.ShortName, False, False, False, IconFileIsSymBolicLinkOrJunction)
                        End If
                    End If

                End If

                ListViewItemInformation.FileOrFolderIconIndexForListView = FileOrFolderIconIndexForListView
                ListViewItemInformation.FolderIconIndexForTreeView = FolderIconIndex
                ListViewItemInformation.FolderSelectedIconIndexForTreeView = FolderSelectedIconIndex
            End If
        Else

            ListViewItemInformation.FileOrFolderIconIndexForListView = -1
            ListViewItemInformation.FolderIconIndexForTreeView = -1
            ListViewItemInformation.FolderSelectedIconIndexForTreeView = -1
        End If

        ' Add this new row to the matching collection that holds the results
        CurrentProgressStatistics.ListViewItems.Add(ListViewItemInformation)

        ' The message of the current item is reset for each new row. SetMessageAndColorOfLastEntry
        ' sets it again.
        ProcessingResultMessageCurrentItem = ""

        AddEntryInCollection = CurrentProgressStatistics.ListViewItems.Count
        LogSpecial("AddEntryInCollection(...) out")
        ReportProgressAllInformation(False)

    End Function

    ''' <summary>
    ''' Only the last added row is changed. On an empty list nothing happens.
    ''' </summary>
    Private Sub SetMatchedPositionForMovedFilesOfLastEntry(ByVal iPrimaryKeyOfMatchingFile As String)

        If CurrentProgressStatistics.ListViewItems.Count > 0 Then

            Dim ListViewItemInformation As LISTVIEW_ITEM_INFORMATION = CurrentProgressStatistics.ListViewItems(CurrentProgressStatistics.ListViewItems.Count - 1)

            ListViewItemInformation.PrimaryKeyOfMatchingFile = iPrimaryKeyOfMatchingFile
            ' The row is written back so the change also holds when the element type is a value
            ' type.
            CurrentProgressStatistics.ListViewItems(CurrentProgressStatistics.ListViewItems.Count - 1) = ListViewItemInformation

        End If
    End Sub

    ''' <summary>
    ''' "Red" sets the color and marks the row as an error. "Green" only sets the color. Any other
    ''' value keeps the color but still replaces the message.
    ''' </summary>
    Private Sub SetMessageAndColorOfLastEntry(ByVal iMessage As String, ByVal iColor As String)

        If CurrentProgressStatistics.ListViewItems.Count > 0 Then

            Dim ListViewItemInformation As LISTVIEW_ITEM_INFORMATION = CurrentProgressStatistics.ListViewItems(CurrentProgressStatistics.ListViewItems.Count - 1)

            If iColor = "Red" Then
                ListViewItemInformation.ForeColor = Color.Red
                ListViewItemInformation.IsError = True
            ElseIf iColor = "Green" Then
                ListViewItemInformation.ForeColor = Color.Green
            End If
            ListViewItemInformation.ResultMessage = iMessage

            ProcessingResultMessageCurrentItem = iMessage

            CurrentProgressStatistics.ListViewItems(CurrentProgressStatistics.ListViewItems.Count - 1) = ListViewItemInformation

        End If
    End Sub

#End Region


End Module

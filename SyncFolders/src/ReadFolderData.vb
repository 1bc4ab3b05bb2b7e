Imports System.ComponentModel
Imports System.IO

''' <summary>
''' Reads the source and target folders of a rule into one tree, merged by relative name, with the
''' rule's filters and the sync database's records; and the folder listings that other parts need.
''' </summary>
Module ReadFolderData

    ''' <summary>
    ''' One file of a folder, on both sides. A side where the file does not exist has an empty short
    ''' name, size 0 and the default date. Dates are the last write times in UTC.
    ''' </summary>
    Public Structure FILE_INFORMATION
        Public PrimaryKey As String
        Public RelativeFileName As String
        Public ShortNameSource As String
        Public ShortNameTarget As String
        Public FullNameSource As String
        Public FullNameTarget As String
        Public FileExistsInSource As Boolean
        Public FileExistsInTarget As Boolean
        Public SizeSource As Long
        Public SizeTarget As Long
        Public DateSource As Date
        Public DateTarget As Date
        Public CreationTimeSource As Win32API.FILETIME
        Public CreationTimeTarget As Win32API.FILETIME
        Public LastAccessTimeSource As Win32API.FILETIME
        Public LastAccessTimeTarget As Win32API.FILETIME
        Public AttributesSource As FileAttributes
        Public AttributesTarget As FileAttributes
        Public SourceIsSymBolicLinkOrJunction As Boolean
        Public TargetIsSymBolicLinkOrJunction As Boolean
        Public FileExistsInSyncDatabaseSource As Boolean
        Public FileExistsInSyncDatabaseTarget As Boolean
        Public DateSourceInSyncDatabase As Date
        Public DateTargetInSyncDatabase As Date
        Public SizeSourceInSyncDatabase As Long
        Public SizeTargetInSyncDatabase As Long
        Public HashValueSourceInSyncDatabase As String
        Public HashValueTargetInSyncDatabase As String
        ''' <summary>
        ''' Full name, in the other folder tree, of the file that this one was moved to or from; ""
        ''' when there is none.
        ''' </summary>
        Public MirrorMovedFileName As String
        Public Action As SyncProcessing.FILE_ACTION
    End Structure

    ''' <summary>
    ''' The Tag of one node of the folder tree. The number of files and subfolders counts everything
    ''' on disk, filtered out or not, so that a folder is only deleted when it is really empty.
    ''' </summary>
    Public Structure FOLDER_INFORMATION
        Public PrimaryKey As String
        ''' <summary>
        ''' "" for the rule's folder itself, else e.g. "Docs\Old".
        ''' </summary>
        Public RelativeFolderName As String
        Public ShortNameSource As String
        Public ShortNameTarget As String
        Public FullNameSource As String
        Public FullNameTarget As String
        Public FolderExistsInSource As Boolean
        Public FolderExistsInTarget As Boolean
        Public FolderExistsInSyncDatabaseSource As Boolean
        Public FolderExistsInSyncDatabaseTarget As Boolean
        Public AttributesSource As FileAttributes
        Public AttributesTarget As FileAttributes
        Public ftCreationTimeSource As Win32API.FILETIME
        Public ftCreationTimeTarget As Win32API.FILETIME
        Public ftLastAccessTimeSource As Win32API.FILETIME
        Public ftLastAccessTimeTarget As Win32API.FILETIME
        Public ftLastWriteTimeSource As Win32API.FILETIME
        Public ftLastWriteTimeTarget As Win32API.FILETIME
        Public SourceIsSymBolicLinkOrJunction As Boolean
        Public TargetIsSymBolicLinkOrJunction As Boolean
        Public NumberOfFilesSource As Long
        Public NumberOfFilesTarget As Long
        Public NumberOfSubfoldersSource As Long
        Public NumberOfSubfoldersTarget As Long
        ''' <summary>
        ''' -1 until the icon is looked up.
        ''' </summary>
        Public FolderIconIndex As Integer
        Public FolderSelectedIconIndex As Integer
        ''' <summary>
        ''' Sorted by name.
        ''' </summary>
        Public Files As List(Of FILE_INFORMATION)
        Public Action As SyncProcessing.FOLDER_ACTION
        Public NoActionDueToUserInteraction As Boolean
    End Structure

    ''' <summary>
    ''' One entry of GetAllFilesAndFolders: its short name and the folder it is in.
    ''' </summary>
    Public Structure FIND_RESULT_INFO
        Public FileOrFolderName As String
        Public FoundInFolder As String
        Public IsFolder As Boolean
    End Structure

    ''' <summary>
    ''' Files whose name holds this marker are the program's own temporary files.
    ''' </summary>
    Private Const TemporaryFileMarker As String = "0B3B4477_CBE0_4131_95D9_E4DE0AC1055F"

    ' The rule being read and its filters, prepared once per rule.
    Private ReadRule As SyncLibrary.RULE_DEFINITION
    Private ReadSyncDatabase As SyncDatabase
    Private ReadWorker As BackgroundWorker
    Private FilesThatShouldMatch As List(Of WildcardCompare)
    Private FilesThatShouldNotMatch As List(Of WildcardCompare)
    Private SubfoldersThatAreExcluded As List(Of WildcardCompare)
    Private OldestFileDate As Date
    Private HistoryFolderToSkip As String
    ''' <summary>
    ''' Primary keys are numbered in the order in which a run handles the files and folders, so that
    ''' new results are mostly appended at the end of the details window's sorted list.
    ''' </summary>
    Private LastPrimaryKey As Long

#Region "Folder tree of a rule"

    ''' <summary>
    ''' Fills Tree with one node for the rule's folders (Nodes(0)) and a node below it for every
    ''' subfolder that the rule includes, each with its files. SyncDatabase is Nothing when the rule
    ''' uses none. Returns False when the worker was cancelled.
    ''' </summary>
    Public Function ReadSourceAndTargetFolder(ByVal Rule As SyncLibrary.RULE_DEFINITION, ByVal SyncDatabase As SyncDatabase,
                                              ByVal Worker As BackgroundWorker, ByVal Tree As TreeView) As Boolean
        Dim RootInfo As FOLDER_INFORMATION = NewFolderInformation("")
        Dim RootNode As TreeNode

        ReadRule = Rule
        ReadSyncDatabase = SyncDatabase
        ReadWorker = Worker
        FilesThatShouldMatch = MakeWildcardList(Rule.FilterFileShouldMatch)
        FilesThatShouldNotMatch = MakeWildcardList(Rule.FilterFileShouldNotMatch)
        SubfoldersThatAreExcluded = New List(Of WildcardCompare)
        If Rule.FilterFoldersSkipSubfoldersActive Then
            For Each Subfolder As String In Rule.SubfoldersToExclude
                ' Entries are relative to the rule's folders and start with a backslash.
                If Subfolder.Trim > "" Then SubfoldersThatAreExcluded.Add(New WildcardCompare(FolderWithoutSlash("\" & Subfolder.Trim.TrimStart("\"c)), False))
            Next
        End If
        OldestFileDate = IIf(Rule.FilterFilesChangedLastDaysActive, Date.UtcNow.AddDays(-Rule.FilterFilesChangedLastDaysValue), Date.MinValue)
        ' A history folder inside the rule's folders is not synchronized.
        HistoryFolderToSkip = ""
        If Rule.DeleteFilesAction = SyncLibrary.DELETE_FILES_ACTION.DeleteFilesToTimeStampedSubFolder Or
           Rule.DeleteFilesAction = SyncLibrary.DELETE_FILES_ACTION.DeleteTimeStampedFilesToFolder Then
            HistoryFolderToSkip = FolderWithoutSlash(Rule.HistoryFolder).ToLower
        End If

        RootInfo.PrimaryKey = NewPrimaryKey()
        RootInfo.ShortNameSource = FileOrFolderWithoutPath(Rule.SourceFolder)
        RootInfo.ShortNameTarget = FileOrFolderWithoutPath(Rule.TargetFolder)
        RootInfo.FullNameSource = Rule.SourceFolder
        RootInfo.FullNameTarget = Rule.TargetFolder
        RootInfo.FolderExistsInSource = Directory.Exists(FolderWithSlash(Rule.SourceFolder))
        RootInfo.FolderExistsInTarget = Directory.Exists(FolderWithSlash(Rule.TargetFolder))
        If RootInfo.FolderExistsInSource Then SetFolderDataOfOneSide(RootInfo, New DirectoryInfo(FolderWithSlash(Rule.SourceFolder)), True)
        If RootInfo.FolderExistsInTarget Then SetFolderDataOfOneSide(RootInfo, New DirectoryInfo(FolderWithSlash(Rule.TargetFolder)), False)
        SetFolderDataFromSyncDatabase(RootInfo)

        Tree.Nodes.Clear()
        RootNode = Tree.Nodes.Add(RootInfo.ShortNameSource, RootInfo.ShortNameSource)
        RootNode.Tag = RootInfo
        ReadOneFolder(RootNode)

        If Worker.CancellationPending Then Return False
        If Not IsNothing(SyncDatabase) Then FindMovedFiles(RootNode)
        Return Not Worker.CancellationPending

    End Function

    ''' <summary>
    ''' Reads both sides of the folder of Node, merges them by name and adds the subfolders as
    ''' nodes, read in turn.
    ''' </summary>
    Private Sub ReadOneFolder(ByVal Node As TreeNode)
        Dim FolderInfo As FOLDER_INFORMATION = Node.Tag
        Dim Files As New SortedDictionary(Of String, FILE_INFORMATION)(StringComparer.OrdinalIgnoreCase)
        Dim Subfolders As New SortedDictionary(Of String, FOLDER_INFORMATION)(StringComparer.OrdinalIgnoreCase)

        If ReadWorker.CancellationPending Then Exit Sub
        SyncProcessing.FillProgressStringForStatusBar(GetResourceString("Message0114", ReadRule.RuleNumber,
                                                      ShortenFolderForMessaging(IIf(FolderInfo.FolderExistsInSource, FolderInfo.FullNameSource, FolderInfo.FullNameTarget))))
        SyncProcessing.ReportProgressAllInformation(False)

        If FolderInfo.FolderExistsInSource Then ReadOneSide(FolderInfo, True, Files, Subfolders)
        If FolderInfo.FolderExistsInTarget Then ReadOneSide(FolderInfo, False, Files, Subfolders)

        For Each OneFile As FILE_INFORMATION In Files.Values
            If FileIsIncluded(OneFile) Then
                OneFile.PrimaryKey = NewPrimaryKey()
                SetFileDataFromSyncDatabase(OneFile)
                FolderInfo.Files.Add(OneFile)
            End If
        Next
        Node.Tag = FolderInfo

        For Each Subfolder As FOLDER_INFORMATION In Subfolders.Values
            If FolderIsIncluded(Subfolder) Then
                Subfolder.PrimaryKey = NewPrimaryKey()
                SetFolderDataFromSyncDatabase(Subfolder)
                Dim SubNode As TreeNode = Node.Nodes.Add(IIf(Subfolder.FolderExistsInSource, Subfolder.ShortNameSource, Subfolder.ShortNameTarget),
                                                         IIf(Subfolder.FolderExistsInSource, Subfolder.ShortNameSource, Subfolder.ShortNameTarget))
                SubNode.Tag = Subfolder
                ReadOneFolder(SubNode)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Adds the files and subfolders of one side of a folder to the merged lists and counts them.
    ''' </summary>
    Private Sub ReadOneSide(ByRef FolderInfo As FOLDER_INFORMATION, ByVal IsSource As Boolean,
                            ByVal Files As SortedDictionary(Of String, FILE_INFORMATION),
                            ByVal Subfolders As SortedDictionary(Of String, FOLDER_INFORMATION))
        Dim Entries() As FileSystemInfo

        Try
            Entries = New DirectoryInfo(FolderWithSlash(IIf(IsSource, FolderInfo.FullNameSource, FolderInfo.FullNameTarget))).GetFileSystemInfos()
        Catch ex As Exception
            SyncProcessing.AddErrorMessage(ReadRule.RuleNumber, GetResourceString("Message0054", MessageWithoutDot(ex.Message)))
            Exit Sub
        End Try

        For Each Entry As FileSystemInfo In Entries
            If TypeOf Entry Is DirectoryInfo Then
                If IsSource Then FolderInfo.NumberOfSubfoldersSource += 1 Else FolderInfo.NumberOfSubfoldersTarget += 1
                ' Subfolders are only read when the rule includes them.
                If ReadRule.IncludeSubFolders AndAlso (FolderWithSlash(IIf(IsSource, FolderInfo.FullNameSource, FolderInfo.FullNameTarget)) & Entry.Name).ToLower <> HistoryFolderToSkip Then
                    Dim Subfolder As FOLDER_INFORMATION
                    If Not Subfolders.TryGetValue(Entry.Name, Subfolder) Then
                        Subfolder = NewFolderInformation(JoinNames(FolderInfo.RelativeFolderName, Entry.Name))
                        Subfolder.FullNameSource = FolderWithSlash(FolderInfo.FullNameSource) & Entry.Name
                        Subfolder.FullNameTarget = FolderWithSlash(FolderInfo.FullNameTarget) & Entry.Name
                    End If
                    SetFolderDataOfOneSide(Subfolder, Entry, IsSource)
                    Subfolders(Entry.Name) = Subfolder
                End If
            Else
                If IsSource Then FolderInfo.NumberOfFilesSource += 1 Else FolderInfo.NumberOfFilesTarget += 1
                If Not Entry.Name.StartsWith(pCurrentOptions.ShortNameDatabaseFile, StringComparison.OrdinalIgnoreCase) AndAlso
                   Not Entry.Name.Contains(TemporaryFileMarker) Then
                    Dim OneFile As FILE_INFORMATION
                    If Not Files.TryGetValue(Entry.Name, OneFile) Then
                        OneFile.RelativeFileName = JoinNames(FolderInfo.RelativeFolderName, Entry.Name)
                        OneFile.ShortNameSource = ""
                        OneFile.ShortNameTarget = ""
                        OneFile.FullNameSource = FolderWithSlash(FolderInfo.FullNameSource) & Entry.Name
                        OneFile.FullNameTarget = FolderWithSlash(FolderInfo.FullNameTarget) & Entry.Name
                        OneFile.HashValueSourceInSyncDatabase = ""
                        OneFile.HashValueTargetInSyncDatabase = ""
                        OneFile.MirrorMovedFileName = ""
                    End If
                    SetFileDataOfOneSide(OneFile, CType(Entry, FileInfo), IsSource)
                    Files(Entry.Name) = OneFile
                End If
            End If
        Next

    End Sub

    Private Function NewPrimaryKey() As String
        LastPrimaryKey += 1
        Return LastPrimaryKey.ToString("D12")
    End Function

    Private Function NewFolderInformation(ByVal RelativeFolderName As String) As FOLDER_INFORMATION
        NewFolderInformation.RelativeFolderName = RelativeFolderName
        NewFolderInformation.ShortNameSource = ""
        NewFolderInformation.ShortNameTarget = ""
        NewFolderInformation.FolderIconIndex = -1
        NewFolderInformation.FolderSelectedIconIndex = -1
        NewFolderInformation.Files = New List(Of FILE_INFORMATION)
        NewFolderInformation.Action = SyncProcessing.FOLDER_ACTION.NoAction
    End Function

    Private Sub SetFolderDataOfOneSide(ByRef FolderInfo As FOLDER_INFORMATION, ByVal Folder As FileSystemInfo, ByVal IsSource As Boolean)
        If IsSource Then
            FolderInfo.FolderExistsInSource = True
            FolderInfo.ShortNameSource = Folder.Name
            FolderInfo.AttributesSource = Folder.Attributes
            FolderInfo.SourceIsSymBolicLinkOrJunction = (Folder.Attributes And FileAttributes.ReparsePoint) <> 0
            FolderInfo.ftCreationTimeSource = ToFileTime(Folder.CreationTimeUtc)
            FolderInfo.ftLastAccessTimeSource = ToFileTime(Folder.LastAccessTimeUtc)
            FolderInfo.ftLastWriteTimeSource = ToFileTime(Folder.LastWriteTimeUtc)
        Else
            FolderInfo.FolderExistsInTarget = True
            FolderInfo.ShortNameTarget = Folder.Name
            FolderInfo.AttributesTarget = Folder.Attributes
            FolderInfo.TargetIsSymBolicLinkOrJunction = (Folder.Attributes And FileAttributes.ReparsePoint) <> 0
            FolderInfo.ftCreationTimeTarget = ToFileTime(Folder.CreationTimeUtc)
            FolderInfo.ftLastAccessTimeTarget = ToFileTime(Folder.LastAccessTimeUtc)
            FolderInfo.ftLastWriteTimeTarget = ToFileTime(Folder.LastWriteTimeUtc)
        End If
    End Sub

    Private Sub SetFileDataOfOneSide(ByRef FileInformation As FILE_INFORMATION, ByVal File As FileInfo, ByVal IsSource As Boolean)
        If IsSource Then
            FileInformation.FileExistsInSource = True
            FileInformation.ShortNameSource = File.Name
            FileInformation.SizeSource = File.Length
            FileInformation.DateSource = File.LastWriteTimeUtc
            FileInformation.CreationTimeSource = ToFileTime(File.CreationTimeUtc)
            FileInformation.LastAccessTimeSource = ToFileTime(File.LastAccessTimeUtc)
            FileInformation.AttributesSource = File.Attributes
            FileInformation.SourceIsSymBolicLinkOrJunction = (File.Attributes And FileAttributes.ReparsePoint) <> 0
        Else
            FileInformation.FileExistsInTarget = True
            FileInformation.ShortNameTarget = File.Name
            FileInformation.SizeTarget = File.Length
            FileInformation.DateTarget = File.LastWriteTimeUtc
            FileInformation.CreationTimeTarget = ToFileTime(File.CreationTimeUtc)
            FileInformation.LastAccessTimeTarget = ToFileTime(File.LastAccessTimeUtc)
            FileInformation.AttributesTarget = File.Attributes
            FileInformation.TargetIsSymBolicLinkOrJunction = (File.Attributes And FileAttributes.ReparsePoint) <> 0
        End If
    End Sub

    Private Sub SetFolderDataFromSyncDatabase(ByRef FolderInfo As FOLDER_INFORMATION)
        If IsNothing(ReadSyncDatabase) Then Exit Sub
        FolderInfo.FolderExistsInSyncDatabaseSource = ReadSyncDatabase.SourceDatabaseContainsFolder(FolderInfo.RelativeFolderName)
        FolderInfo.FolderExistsInSyncDatabaseTarget = ReadSyncDatabase.TargetDatabaseContainsFolder(FolderInfo.RelativeFolderName)
    End Sub

    Private Sub SetFileDataFromSyncDatabase(ByRef FileInformation As FILE_INFORMATION)
        If IsNothing(ReadSyncDatabase) Then Exit Sub
        With FileInformation
            .FileExistsInSyncDatabaseSource = ReadSyncDatabase.SourceDatabaseContainsFile(.RelativeFileName, .DateSourceInSyncDatabase, .SizeSourceInSyncDatabase, .HashValueSourceInSyncDatabase)
            .FileExistsInSyncDatabaseTarget = ReadSyncDatabase.TargetDatabaseContainsFile(.RelativeFileName, .DateTargetInSyncDatabase, .SizeTargetInSyncDatabase, .HashValueTargetInSyncDatabase)
        End With
    End Sub

#End Region

#Region "Filters"

    ''' <summary>
    ''' The filters of a file are judged on its source side, or on its target side when it exists
    ''' there only.
    ''' </summary>
    Private Function FileIsIncluded(ByVal FileInformation As FILE_INFORMATION) As Boolean
        Dim Name As String
        Dim Size As Long
        Dim LastWriteTime As Date
        Dim Attributes As FileAttributes

        With FileInformation
            If .FileExistsInSource Then
                Name = .ShortNameSource : Size = .SizeSource : LastWriteTime = .DateSource : Attributes = .AttributesSource
            Else
                Name = .ShortNameTarget : Size = .SizeTarget : LastWriteTime = .DateTarget : Attributes = .AttributesTarget
            End If
        End With

        If Not AttributesAreIncluded(Attributes, ReadRule.FilterIncludeSystem, ReadRule.FilterIncludeHidden, ReadRule.FilterIncludeReadOnly, True) Then Return False
        If FilesThatShouldMatch.Count > 0 AndAlso Not FilesThatShouldMatch.Exists(Function(Pattern) Pattern.Match(Name)) Then Return False
        If FilesThatShouldNotMatch.Exists(Function(Pattern) Pattern.Match(Name)) Then Return False
        If ReadRule.FilterFilesMaximumSizeActive AndAlso Size > ReadRule.MaxMB * 1024 * 1024 Then Return False
        If ReadRule.FilterFilesSkipZeroByteFiles AndAlso Size = 0 Then Return False
        Return LastWriteTime >= OldestFileDate

    End Function

    ''' <summary>
    ''' As for files, a folder is judged on its source side, or on its target side when it exists
    ''' there only.
    ''' </summary>
    Private Function FolderIsIncluded(ByVal FolderInfo As FOLDER_INFORMATION) As Boolean
        Dim Attributes As FileAttributes = IIf(FolderInfo.FolderExistsInSource, FolderInfo.AttributesSource, FolderInfo.AttributesTarget)
        Dim CreationTime As Win32API.FILETIME = IIf(FolderInfo.FolderExistsInSource, FolderInfo.ftCreationTimeSource, FolderInfo.ftCreationTimeTarget)
        Dim RelativeFolderName As String = "\" & FolderInfo.RelativeFolderName

        If Not AttributesAreIncluded(Attributes, ReadRule.FilterIncludeSystem, ReadRule.FilterIncludeHidden, ReadRule.FilterIncludeReadOnly, ReadRule.IncludeNTFSJunctions) Then Return False
        If SubfoldersThatAreExcluded.Exists(Function(Pattern) Pattern.Match(RelativeFolderName)) Then Return False
        If ReadRule.FilterFoldersMaximumDateActive AndAlso
           Date.FromFileTimeUtc(FileTimeTicks(CreationTime)) >= ReadRule.FilterFoldersMaximumDate.ToUniversalTime Then Return False
        Return True

    End Function

    Private Function AttributesAreIncluded(ByVal Attributes As FileAttributes, ByVal IncludeSystem As Boolean, ByVal IncludeHidden As Boolean,
                                           ByVal IncludeReadOnly As Boolean, ByVal IncludeNTFSJunctions As Boolean) As Boolean
        If Not IncludeSystem AndAlso (Attributes And FileAttributes.System) <> 0 Then Return False
        If Not IncludeHidden AndAlso (Attributes And FileAttributes.Hidden) <> 0 Then Return False
        If Not IncludeReadOnly AndAlso (Attributes And FileAttributes.ReadOnly) <> 0 Then Return False
        Return IncludeNTFSJunctions OrElse (Attributes And FileAttributes.ReparsePoint) = 0
    End Function

    ''' <summary>
    ''' The patterns of a filter are separated by "|".
    ''' </summary>
    Private Function MakeWildcardList(ByVal Filter As String) As List(Of WildcardCompare)
        MakeWildcardList = New List(Of WildcardCompare)
        For Each Pattern As String In Split(Filter & "", "|")
            If Pattern.Trim > "" Then MakeWildcardList.Add(New WildcardCompare(Pattern.Trim, False))
        Next
    End Function

#End Region

#Region "Moved files"

    ''' <summary>
    ''' Pairs a file that is gone from one side since the last run, unchanged on the other, with a
    ''' new file of the same size and date on the side it is gone from: the file was moved or
    ''' renamed there, so it is moved on the other side too. Each gets the full name of the other
    ''' as MirrorMovedFileName. Backup rules only look at the target side.
    ''' </summary>
    Private Sub FindMovedFiles(ByVal RootNode As TreeNode)
        Dim AllFiles As New List(Of FILE_INFORMATION)
        Dim Positions As New List(Of KeyValuePair(Of TreeNode, Integer))

        CollectFiles(RootNode, AllFiles, Positions)
        PairMovedFiles(AllFiles, Positions, False)
        If ReadRule.SyncType = SyncLibrary.SYNC_TYPE.Synchronize Then PairMovedFiles(AllFiles, Positions, True)

    End Sub

    Private Sub CollectFiles(ByVal Node As TreeNode, ByVal AllFiles As List(Of FILE_INFORMATION), ByVal Positions As List(Of KeyValuePair(Of TreeNode, Integer)))
        Dim FolderInfo As FOLDER_INFORMATION = Node.Tag
        For Index As Integer = 0 To FolderInfo.Files.Count - 1
            AllFiles.Add(FolderInfo.Files(Index))
            Positions.Add(New KeyValuePair(Of TreeNode, Integer)(Node, Index))
        Next
        For Each SubNode As TreeNode In Node.Nodes
            CollectFiles(SubNode, AllFiles, Positions)
        Next
    End Sub

    ''' <summary>
    ''' GoneFromTarget False: files gone from the source (still in the target) are paired with new
    ''' source files; True: files gone from the target with new target files.
    ''' </summary>
    Private Sub PairMovedFiles(ByVal AllFiles As List(Of FILE_INFORMATION), ByVal Positions As List(Of KeyValuePair(Of TreeNode, Integer)), ByVal GoneFromTarget As Boolean)
        Dim NewFiles As New List(Of Integer)

        For Index As Integer = 0 To AllFiles.Count - 1
            With AllFiles(Index)
                If .FileExistsInSource <> .FileExistsInTarget AndAlso .FileExistsInTarget = GoneFromTarget AndAlso
                   Not .FileExistsInSyncDatabaseSource AndAlso Not .FileExistsInSyncDatabaseTarget Then NewFiles.Add(Index)
            End With
        Next

        For Index As Integer = 0 To AllFiles.Count - 1
            Dim GoneFile As FILE_INFORMATION = AllFiles(Index)
            Dim Size As Long = IIf(GoneFromTarget, GoneFile.SizeSource, GoneFile.SizeTarget)
            Dim LastWriteTime As Date = IIf(GoneFromTarget, GoneFile.DateSource, GoneFile.DateTarget)
            ' The remaining copy must be as the sync database knows it.
            If GoneFile.FileExistsInSource = GoneFromTarget AndAlso GoneFile.FileExistsInTarget <> GoneFromTarget AndAlso
               GoneFile.FileExistsInSyncDatabaseSource AndAlso GoneFile.FileExistsInSyncDatabaseTarget AndAlso
               Size = IIf(GoneFromTarget, GoneFile.SizeSourceInSyncDatabase, GoneFile.SizeTargetInSyncDatabase) AndAlso
               FileDatesDoMatch(LastWriteTime, IIf(GoneFromTarget, GoneFile.DateSourceInSyncDatabase, GoneFile.DateTargetInSyncDatabase)) Then
                For Each NewIndex As Integer In NewFiles
                    Dim NewFile As FILE_INFORMATION = AllFiles(NewIndex)
                    If NewFile.MirrorMovedFileName = "" AndAlso Size = IIf(GoneFromTarget, NewFile.SizeTarget, NewFile.SizeSource) AndAlso
                       FileDatesDoMatch(LastWriteTime, IIf(GoneFromTarget, NewFile.DateTarget, NewFile.DateSource)) Then
                        GoneFile.MirrorMovedFileName = IIf(GoneFromTarget, NewFile.FullNameTarget, NewFile.FullNameSource)
                        NewFile.MirrorMovedFileName = IIf(GoneFromTarget, GoneFile.FullNameSource, GoneFile.FullNameTarget)
                        StoreFile(Positions(Index), GoneFile)
                        StoreFile(Positions(NewIndex), NewFile)
                        AllFiles(NewIndex) = NewFile
                        Exit For
                    End If
                Next
            End If
        Next

    End Sub

    Private Sub StoreFile(ByVal Position As KeyValuePair(Of TreeNode, Integer), ByVal FileInformation As FILE_INFORMATION)
        Dim FolderInfo As FOLDER_INFORMATION = Position.Key.Tag
        FolderInfo.Files(Position.Value) = FileInformation
    End Sub

#End Region

#Region "Folder listings and names"

    ''' <summary>
    ''' Adds the names (without path) of the subfolders of Folder that have the attributes to
    ''' include, sorted.
    ''' </summary>
    Public Sub ReadAllFolders(ByVal IncludeNTFSJunctions As Boolean, ByVal Folder As String, ByVal IncludeSystem As Boolean,
                              ByVal IncludeHidden As Boolean, ByVal IncludeReadOnly As Boolean, ByRef FolderList As List(Of String))
        Dim Names As New List(Of String)
        Try
            For Each Subfolder As DirectoryInfo In New DirectoryInfo(FolderWithSlash(Folder)).GetDirectories()
                If AttributesAreIncluded(Subfolder.Attributes, IncludeSystem, IncludeHidden, IncludeReadOnly, IncludeNTFSJunctions) Then Names.Add(Subfolder.Name)
            Next
        Catch ex As Exception
            ' A folder that cannot be read has no subfolders to show.
        End Try
        Names.Sort(StringComparer.CurrentCultureIgnoreCase)
        FolderList.AddRange(Names)
    End Sub

    ''' <summary>
    ''' Adds every file and folder in Folder, and in its subfolders when IncludeSubFolders is set.
    ''' The contents of a folder come before the folder itself. Stops when the worker is cancelled.
    ''' </summary>
    Public Sub GetAllFilesAndFolders(ByVal Worker As BackgroundWorker, ByVal Folder As String, ByVal IncludeSubFolders As Boolean,
                                     ByVal IncludeNTFSJunctions As Boolean, ByRef FoundFilesAndFolders As List(Of FIND_RESULT_INFO))
        Dim Found As FIND_RESULT_INFO

        If Not IsNothing(Worker) AndAlso Worker.CancellationPending Then Exit Sub
        Try
            For Each Entry As FileSystemInfo In New DirectoryInfo(FolderWithSlash(Folder)).GetFileSystemInfos()
                Found.FileOrFolderName = Entry.Name
                Found.FoundInFolder = FolderWithoutSlash(Folder)
                Found.IsFolder = TypeOf Entry Is DirectoryInfo
                If Found.IsFolder Then
                    If Not IncludeNTFSJunctions AndAlso (Entry.Attributes And FileAttributes.ReparsePoint) <> 0 Then Continue For
                    If IncludeSubFolders Then GetAllFilesAndFolders(Worker, FolderWithSlash(Folder) & Entry.Name, True, IncludeNTFSJunctions, FoundFilesAndFolders)
                End If
                FoundFilesAndFolders.Add(Found)
            Next
        Catch ex As Exception
            ' A folder that cannot be read adds nothing.
        End Try
    End Sub

    ''' <summary>
    ''' The full names of the subfolders in Folder (not of their subfolders), at most
    ''' MaximumNumber of them (-1: all).
    ''' </summary>
    Public Function GetAllSubFolders(ByVal Folder As String, ByVal MaximumNumber As Integer) As List(Of String)
        GetAllSubFolders = New List(Of String)
        Try
            For Each Subfolder As DirectoryInfo In New DirectoryInfo(FolderWithSlash(Folder)).GetDirectories()
                If GetAllSubFolders.Count = MaximumNumber Then Exit For
                GetAllSubFolders.Add(FolderWithSlash(Folder) & Subfolder.Name)
            Next
        Catch ex As Exception
            ' A folder that cannot be read has no subfolders.
        End Try
    End Function

    ''' <summary>
    ''' True if the folder holds neither files nor folders; False if it cannot be read.
    ''' </summary>
    Public Function FolderIsEmpty(ByVal Folder As String) As Boolean
        Try
            Return Not Directory.EnumerateFileSystemEntries(FolderWithSlash(Folder)).Any()
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' FullName without the leading RootFolder and its backslash: ("C:\Data\Docs\a.txt", "C:\Data")
    ''' gives "Docs\a.txt", and the root folder itself gives "".
    ''' </summary>
    Public Function GetRelativeName(ByVal FullName As String, ByVal RootFolder As String) As String
        If FolderWithoutSlash(FullName).ToLower = FolderWithoutSlash(RootFolder).ToLower Then Return ""
        If FullName.ToLower.StartsWith(FolderWithSlash(RootFolder).ToLower) Then Return Mid(FullName, FolderWithSlash(RootFolder).Length + 1)
        Return FullName
    End Function

    ''' <summary>
    ''' The node of the relative folder in the tree below RootNode ("" is RootNode itself); Nothing
    ''' if the tree does not hold it.
    ''' </summary>
    Public Function GetFolderNodeFromFolderTree(ByVal RootNode As TreeNode, ByVal RelativeFolderName As String) As TreeNode
        GetFolderNodeFromFolderTree = RootNode
        For Each FolderName As String In Split(FolderWithoutSlash(RelativeFolderName), "\")
            If FolderName = "" Or IsNothing(GetFolderNodeFromFolderTree) Then Continue For
            ' The node key is the folder name; TreeNodeCollection compares keys without case.
            GetFolderNodeFromFolderTree = GetFolderNodeFromFolderTree.Nodes(FolderName)
        Next
    End Function

    Private Function JoinNames(ByVal RelativeFolderName As String, ByVal Name As String) As String
        If RelativeFolderName = "" Then Return Name
        Return RelativeFolderName & "\" & Name
    End Function

    Private Function ToFileTime(ByVal Value As Date) As Win32API.FILETIME
        Dim Ticks As Long = Value.ToFileTimeUtc
        ToFileTime.dwLowDateTime = CInt((Ticks << 32) >> 32)
        ToFileTime.dwHighDateTime = CInt(Ticks >> 32)
    End Function

#End Region

End Module

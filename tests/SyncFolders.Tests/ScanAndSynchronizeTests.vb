Imports System.Windows.Forms
Imports SyncFolders.SynchronizationResult

''' <summary>
''' Scan and Synchronize run the checked rules of the main window in the details window's worker;
''' the details window lists what a run does or did, the Errors window what went wrong.
''' </summary>
Public Class ScanAndSynchronizeTests
    Implements IDisposable

    Private Const Separator As String = "\\\\"
    Private ReadOnly Root As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
    Private ReadOnly Day0 As New Date(2024, 1, 1, 0, 0, 0, DateTimeKind.Utc)
    Private ReadOnly Main As MainForm
    Private ReadOnly Files As FilesForm

    ''' <summary>
    ''' What a scan of Prepare's folders plans: "rule relative-name action".
    ''' </summary>
    Private Shared ReadOnly Planned As String() = Split("001 chg.txt SyncFileFromSourceToTarget|001 new.txt CreateTargetFile|001 nsub CreateTargetFolder|" &
        "001 nsub\n.txt CreateTargetFile|001 ro\x.txt SyncFileFromSourceToTarget|001 sub\a.txt SyncFileFromSourceToTarget|003 chg.txt SyncFileFromSourceToTarget|" &
        "003 gone.txt DeleteSourceFile|003 keep.txt DeleteTargetFileWithMove|003 keep2.txt CreateTargetFileWithMove|003 right.txt CreateSourceFile|" &
        "003 tsub CreateSourceFolder|003 tsub\d.txt CreateSourceFile", "|")

    Public Sub New()
        ' In background processing the new main window takes no rules file from the test runner's command line.
        SyncOptions.pCurrentOptions = New SyncOptions.OPTIONS_DEFINITION With {.QuestionOnSynchronization = 0, .LoggingEnabled = ActiveStatus.Disabled, .BackGroundProcessing = True}
        Main = My.Forms.MainForm
        Files = My.Forms.FilesForm
        SyncOptions.pCurrentOptions.BackGroundProcessing = False
    End Sub

    <Fact>
    Public Sub ScanListsEachActionChangesNothingAndGoesOnAfterAMissingSourceFolder()
        Prepare()
        Dim Before As String() = Snapshot()
        Run(True)
        Assert.Equal(Expected(True), Rows())
        Assert.Equal({"002 " & SyncLibrary.GetResourceString("Message0012", Root & "/missing")}, Errors())

        ' The kind filters hide their rows: additions, then deletions.
        Files.FilterShowAdditions.Checked = False
        Assert.Equal(7, Files.FilesView.VirtualListSize)
        Files.FilterShowDeletions.Checked = False
        Assert.Equal(6, Files.FilesView.VirtualListSize)
        Files.FilterShowAdditions.Checked = True
        Files.FilterShowDeletions.Checked = True
        Assert.Equal(13, Files.FilesView.VirtualListSize)

        ' The right-click menu offers both directions for a file that goes from source to target,
        ' and sets another action; the no-action filter then hides the row.
        Files.FilesView.Items(0).Selected = True
        CallPrivate(Files, "FilesView_MouseUp", Files.FilesView, New MouseEventArgs(MouseButtons.Right, 1, 0, 0, 0))
        Files.RightMouseClickListView.Close()
        Assert.True(Files.SyncFileFromSourceToTarget.Available And Files.SyncFileFromTargetToSource.Available)
        Files.FilesView.Items(0).Selected = False
        Files.FilesView.Items(1).Selected = True
        Files.NoAction.PerformClick()
        Assert.Equal("001 new.txt: " & Said(SYNC_RESULT_ACTION.NoAction, True), Rows()(1))
        Files.FilterShowNoActions.Checked = False
        Assert.Equal(12, Files.FilesView.VirtualListSize)
        Files.FilterShowNoActions.Checked = True

        Assert.Equal(Before, Snapshot())
    End Sub

    <Fact>
    Public Sub SynchronizeDoesWhatTheScanPromisedAndReportsAFolderItCannotWrite()
        Prepare()
        SetWritable("c/tgt/ro", False)
        Run(False)
        SetWritable("c/tgt/ro", True)

        Dim Done As List(Of String) = Rows()
        Assert.Equal(Expected(False).Where(Function(Row) Not Row.StartsWith("001 ro\")), Done.Where(Function(Row) Not Row.StartsWith("001 ro\")))
        Assert.DoesNotContain("001 ro\x.txt: " & Said(SYNC_RESULT_ACTION.SyncFileFromSourceToTarget, False), Done)
        Assert.Equal(2, Errors().Count)
        Assert.StartsWith("001 ", Errors()(0))
        Assert.Contains(Root & "/c/src\ro\x.txt", Errors()(0))
        ' Files synchronized, files deleted, folders created and errors.
        Assert.Equal({"8", "1", "2", "2"}, {Main.TotalFiles.Text, Main.FilesDeleted.Text, Main.TotalFolders.Text, Main.NumberOfErrors.Text})

        ' Copied with its write time, overwritten files and the deleted one moved into history (the
        ' history subfolder with the dates of its folder), the renamed file moved, not copied, and
        ' the new folder with the times of its source.
        Assert.Equal(Day0.AddDays(1), File.GetLastWriteTimeUtc(Path.Combine(Root, "c/tgt/new.txt")))
        Assert.Equal("a1", File.ReadAllText(Path.Combine(Root, "c/tgt/sub/a.txt")))
        Dim History As String = Directory.GetDirectories(Path.Combine(Root, "c/tgt/History")).Single
        Assert.Equal("a0", File.ReadAllText(Path.Combine(History, "sub/a.txt")))
        Assert.Equal(Day0, Directory.GetLastWriteTimeUtc(Path.Combine(History, "sub")))
        Assert.Equal(Day0, Directory.GetLastWriteTimeUtc(Path.Combine(Root, "c/tgt/nsub")))
        History = Directory.GetDirectories(Path.Combine(Root, "s/tgt/History")).Single
        Assert.Equal({"chg.txt", "gone.txt"}, Directory.GetFiles(History).Select(Function(Name) Path.GetFileName(Name)).OrderBy(Function(Name) Name))
        Assert.False(File.Exists(Path.Combine(Root, "s/src/gone.txt")))
        Assert.False(File.Exists(Path.Combine(Root, "s/tgt/keep.txt")))
        Assert.Equal("keep0", File.ReadAllText(Path.Combine(Root, "s/tgt/keep2.txt")))
        Assert.Equal("d1", File.ReadAllText(Path.Combine(Root, "s/src/tsub/d.txt")))

        Run(True)
        Assert.Equal({"001 ro\x.txt: " & Said(SYNC_RESULT_ACTION.SyncFileFromSourceToTarget, True)}, Rows())
    End Sub

    ''' <summary>
    ''' A run leaves out a subfolder that the rule excludes, the history folder of time-stamped
    ''' files is made when it is not there yet, and the rule's commands run before and after it.
    ''' </summary>
    <Fact>
    Public Sub ExcludedSubfolderIsLeftAloneOverwrittenFileGetsATimeStampInHistoryAndCommandsRunAround()
        Put("b/src/a.txt", "a1", 1)
        Put("b/tgt/a.txt", "a0")
        Put("b/src/excl/new.txt", "n")
        Put("b/tgt/excl/old.txt", "o")
        OpenRules("004|Backup|b/src|b/tgt|FilterFoldersSkipSubfoldersActive" & Separator & "Yes;FilterExcludeThisFolder" & Separator & "\excl;" &
                  "DeleteFilesToTimeStampedFolder" & Separator & "No;DeleteTimeStampedFilesToFolder" & Separator & "Yes;WaitUntilCommandIsReady" & Separator & "Yes;" &
                  "CommandBeforeSynchronization" & Separator & "cat " & Root & "/b/tgt/a.txt > " & Root & "/before.txt;" &
                  "CommandAfterSynchronization" & Separator & "cat " & Root & "/b/tgt/a.txt > " & Root & "/after.txt")
        Run(False)
        Assert.Equal({"004 a.txt: " & Said(SYNC_RESULT_ACTION.SyncFileFromSourceToTarget, False)}, Rows())
        Assert.Equal({"old.txt"}, Directory.GetFiles(Path.Combine(Root, "b/tgt/excl")).Select(Function(Name) Path.GetFileName(Name)))
        Assert.Equal("a0", File.ReadAllText(Directory.GetFiles(Path.Combine(Root, "b/tgt/History"), "a (*).txt").Single))
        Assert.Equal({"a0", "a1"}, {File.ReadAllText(Path.Combine(Root, "before.txt")), File.ReadAllText(Path.Combine(Root, "after.txt"))})
    End Sub

    ''' <summary>
    ''' A copy rule, a copy rule whose source folder is missing and a two-way rule, synchronized
    ''' once; then on both sides files are added, changed, deleted, renamed and filtered out.
    ''' </summary>
    Private Sub Prepare()
        For Each Name In {"c/src/chg.txt", "c/src/sub/a.txt", "c/src/ro/x.txt", "s/src/gone.txt", "s/src/chg.txt", "s/src/keep.txt"}
            Put(Name, Path.GetFileNameWithoutExtension(Name) & "0")
        Next
        Directory.CreateDirectory(Path.Combine(Root, "c/tgt"))
        Directory.CreateDirectory(Path.Combine(Root, "s/tgt"))
        OpenRules("001|Copy|c/src|c/tgt", "002|Copy|missing|c/tgt", "003|Sync|s/src|s/tgt")
        Run(False)

        For Each Name In {"c/src/chg.txt", "c/src/sub/a.txt", "c/src/ro/x.txt", "c/src/new.txt", "c/src/nsub/n.txt", "s/src/chg.txt", "s/tgt/right.txt", "s/tgt/tsub/d.txt"}
            Put(Name, Path.GetFileNameWithoutExtension(Name) & "1", 1)
        Next
        For Each Name In {"c/src/skip.tmp", "c/tgt/only.txt", "c/tgt/tsub/b.txt", "s/src/skip.tmp", "s/tgt/skip.tmp"}
            Put(Name, "")
        Next
        Directory.SetLastWriteTimeUtc(Path.Combine(Root, "c/src/sub"), Day0)
        Directory.SetLastWriteTimeUtc(Path.Combine(Root, "c/src/nsub"), Day0)
        File.Delete(Path.Combine(Root, "s/tgt/gone.txt"))
        File.Move(Path.Combine(Root, "s/src/keep.txt"), Path.Combine(Root, "s/src/keep2.txt"))
    End Sub

    Private Sub Put(Name As String, Text As String, Optional Days As Integer = 0)
        Dim FileName As String = Path.Combine(Root, Name)
        Directory.CreateDirectory(Path.GetDirectoryName(FileName))
        File.WriteAllText(FileName, Text)
        File.SetLastWriteTimeUtc(FileName, Day0.AddDays(Days))
    End Sub

    ''' <summary>
    ''' Opens a rules file with the rules "number|type|source|target|more lines", folders below
    ''' Root; every rule leaves out *.tmp.
    ''' </summary>
    Private Sub OpenRules(ParamArray Rules As String())
        Dim RulesFile As String = Path.Combine(Root, "rules.rls")
        Dim Lines As New List(Of String) From {"AllSyncRules", "4.0", "NumberOfRules" & Separator & Rules.Length}
        For Each Rule In Rules
            Dim Field As String() = (Rule & "|").Split({"|"c}, 5)
            Lines.AddRange({"RuleStart", "RuleNumber", "SyncTypeNew", "SourceFolder", "TargetFolder"}.Select(Function(Key, Index) Key & If(Index = 0, "", Separator & If(Index > 2, Root & "/", "") & Field(Index - 1))))
            Lines.AddRange(("IncludeSubFolders" & Separator & "Yes;IncludeRule" & Separator & "true;FilterFileShouldNotMatch" & Separator & "*.tmp;" & Field(4).TrimEnd("|"c)).Split({";"c}, StringSplitOptions.RemoveEmptyEntries))
            Lines.Add("RuleEnd")
        Next
        File.WriteAllLines(RulesFile, Lines)
        CallPrivate(Main, "OpenRulesFile", RulesFile, False, False, True, False)
    End Sub

    ''' <summary>
    ''' Clicks Scan (Scanning) or Synchronize on the main window and waits for the end of the run.
    ''' </summary>
    Private Sub Run(Scanning As Boolean)
        CallPrivate(Main, "StartProcessing", Scanning)
        WaitUntil(Function() Not SyncLibrary.pCurrentlyProcessing)
    End Sub

    ''' <summary>
    ''' The rows of the details window as "rule relative name: description".
    ''' </summary>
    Private Function Rows() As List(Of String)
        Rows = New List(Of String)
        For Index As Integer = 0 To Files.FilesView.VirtualListSize - 1
            Dim Cells As ListViewItem.ListViewSubItemCollection = Files.FilesView.Items(Index).SubItems
            Dim Folder As String = If(Cells(2).Text > "", Cells(2).Text, Cells(6).Text)
            Rows.Add(Cells(10).Text & " " & If(Folder > "", Folder & "\", "") & Cells(1).Text & ": " & Cells(9).Text)
        Next
    End Function

    Private Function Expected(Scanning As Boolean) As List(Of String)
        Return Planned.Select(Function(Row) Row.Remove(Row.LastIndexOf(" ")) & ": " & Said([Enum].Parse(GetType(SYNC_RESULT_ACTION), Row.Split(" "c)(2)), Scanning)).ToList
    End Function

    Private Shared Function Said(Action As SYNC_RESULT_ACTION, Scanning As Boolean) As String
        Return SyncLibrary.GetResourceString(SyncProcessing.GetResourceKeyForSyncAction(Action, Scanning))
    End Function

    ''' <summary>
    ''' The rows of the Errors window as "rule message".
    ''' </summary>
    Private Function Errors() As List(Of String)
        Dim Window As ErrorsForm = My.Forms.ErrorsForm
        Window.Show()
        Errors = Enumerable.Range(0, Window.ErrorsListView.VirtualListSize).Select(Function(Index) Window.ErrorsListView.Items(Index).Text & " " & Window.ErrorsListView.Items(Index).SubItems(1).Text).ToList
        Window.Close()
    End Function

    Private Function Snapshot() As String()
        Return Directory.GetFileSystemEntries(Root, "*", SearchOption.AllDirectories).Select(Function(Name) Name & " " & File.GetLastWriteTimeUtc(Name).Ticks & " " & If(File.Exists(Name), New FileInfo(Name).Length, -1)).OrderBy(Function(Name) Name).ToArray
    End Function

    ''' <summary>
    ''' Root writes into a folder whatever its mode, so for root a read-only folder gets the immutable flag too.
    ''' </summary>
    Private Sub SetWritable(Folder As String, Writable As Boolean)
        Dim Start = Sub(Tool As String, Arguments As String) Process.Start(New ProcessStartInfo(Tool, Arguments & " " & Path.Combine(Root, Folder)) With {.UseShellExecute = False}).WaitForExit()
        Dim IsRoot As Boolean = Environment.UserName = "root"
        If IsRoot And Writable Then Start("chattr", "-i")
        Start("chmod", If(Writable, "u+w", "a-w"))
        If IsRoot And Not Writable Then Start("chattr", "+i")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Directory.Exists(Path.Combine(Root, "c/tgt/ro")) Then SetWritable("c/tgt/ro", True)
        Directory.Delete(Root, True)
        ' Other tests start with a new main window.
        My.Forms.MainForm = Nothing
    End Sub

End Class

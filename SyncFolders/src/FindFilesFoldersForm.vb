Imports System.ComponentModel
Imports System.IO

''' <summary>
''' Finds the files and folders whose names match a pattern with the wildcards "*" and "?" in the
''' source and target folders (and their subfolders) of the rules in the main window, and lists
''' their full names. The search runs in SearchWorker and can be stopped; pSearchProcessIsRunning
''' is True while it runs.
''' </summary>
Public Class FindFilesFoldersForm
    Private ReadOnly FoldersToSearch As New List(Of String)
    Private NamePattern As WildcardCompare

    Public Sub SetLanguageDependentLabels()
        Text = MessageWithoutDot(GetResourceString("LabelFindFilesAndFolders"))
        LabelPattern.Text = GetResourceString("LabelFileOrFolderNamePattern")
        ColumnHeaderName.Text = GetResourceString("LabelName")
        ButtonFind.Text = GetResourceString(If(SearchWorker.IsBusy, "LabelStop", "LabelFind"))
        ButtonClose.Text = GetResourceString("LabelClose")
        LabelNumberFound.Text = GetResourceString("LabelFilesFolders", ListViewResults.Items.Count)
    End Sub

    Private Sub FindFilesFoldersForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        SetLanguageDependentLabels()
        Icon = MainForm.Icon
    End Sub

    ''' <summary>
    ''' Stops the running search, or starts one. The folders are taken from the rules now, so later
    ''' changes to the rules do not reach a running search.
    ''' </summary>
    Private Sub ButtonFind_Click(sender As Object, e As EventArgs) Handles ButtonFind.Click
        If SearchWorker.IsBusy Then
            SearchWorker.CancelAsync()
            Exit Sub
        End If

        FoldersToSearch.Clear()
        For Each Rule As ListViewItem In MainForm.Rules.Items
            ' Sub-item 3 holds the source folder of a rule, sub-item 5 its target folder.
            For Each Folder As String In {ExpandFileOrPath(Rule.SubItems(3).Text), ExpandFileOrPath(Rule.SubItems(5).Text)}
                If Not FoldersToSearch.Contains(Folder) Then FoldersToSearch.Add(Folder)
            Next
        Next
        NamePattern = New WildcardCompare(TextBoxPattern.Text.Trim, False)

        ListViewResults.Items.Clear()
        LabelNumberFound.Text = GetResourceString("LabelFilesFolders", 0)
        ButtonFind.Text = GetResourceString("LabelStop")
        pSearchProcessIsRunning = True
        SearchWorker.RunWorkerAsync()
    End Sub

    Private Sub SearchWorker_DoWork(sender As Object, e As DoWorkEventArgs) Handles SearchWorker.DoWork
        For Each Folder As String In FoldersToSearch
            If Not SearchFolder(Folder) Then
                e.Cancel = True
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>
    ''' Reports every file and folder in the folder and its subfolders whose name matches. Returns
    ''' False once the search is stopped. A folder that cannot be read is skipped.
    ''' </summary>
    Private Function SearchFolder(ByVal Folder As String) As Boolean
        Dim Entries() As FileSystemInfo
        Try
            Entries = New DirectoryInfo(FolderWithSlash(Folder)).GetFileSystemInfos()
        Catch ex As Exception
            Return True
        End Try
        For Each Entry As FileSystemInfo In Entries
            If SearchWorker.CancellationPending Then Return False
            If NamePattern.Match(Entry.Name) Then SearchWorker.ReportProgress(0, Entry.FullName)
            ' Junctions and symbolic links are not followed, so a link to a parent cannot loop.
            If (Entry.Attributes And (FileAttributes.Directory Or FileAttributes.ReparsePoint)) = FileAttributes.Directory Then
                If Not SearchFolder(Entry.FullName) Then Return False
            End If
        Next
        Return True
    End Function

    Private Sub SearchWorker_ProgressChanged(sender As Object, e As ProgressChangedEventArgs) Handles SearchWorker.ProgressChanged
        ListViewResults.Items.Add(CStr(e.UserState))
        LabelNumberFound.Text = GetResourceString("LabelFilesFolders", ListViewResults.Items.Count)
    End Sub

    Private Sub SearchWorker_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles SearchWorker.RunWorkerCompleted
        pSearchProcessIsRunning = False
        ButtonFind.Text = GetResourceString("LabelFind")
    End Sub

    Private Sub ButtonClose_Click(sender As Object, e As EventArgs) Handles ButtonClose.Click
        Close()
    End Sub

    ''' <summary>
    ''' The window stays open while a search runs, as the main window does.
    ''' </summary>
    Private Sub FindFilesFoldersForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        If SearchWorker.IsBusy Then
            MessageBoxEx.MsgBoxEx(GetResourceString("Message0061"), MsgBoxStyle.Exclamation)
            e.Cancel = True
        End If
    End Sub
End Class

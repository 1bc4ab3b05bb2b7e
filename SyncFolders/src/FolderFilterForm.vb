''' <summary>
''' A dialog for editing the subfolders a rule excludes, as text in a box with one entry per line,
''' plus a button that opens a folder tree picker. On load the box is filled from
''' SubfoldersToExclude, and OK parses the box back into that list before closing with
''' DialogResult.OK. The tree button hands the entries without wildcards to FolderTreeForm. When
''' that form returns OK, the button rebuilds the list from the wildcard entries plus the tree's
''' selection. The Rule fields are read only by the tree button, which first checks that the rule's
''' folders exist.
''' </summary>
Public Class FolderFilterForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rule settings copied to FolderTreeForm; RuleNumber only appears in the missing-folder
    ''' messages.
    ''' </summary>
    Friend RuleIncludeNTFSJunctions As Boolean
    Friend RuleNumber As String
    Friend RuleSourceFolder As String
    Friend RuleTargetFolder As String
    Friend RuleSyncType As SYNC_TYPE

    ' Ordner die nicht synchronisiert werden sollen
    ' Dieses Array wird nur teilweise mit dem Textinhalt der TextBoxExcludeFolders gefüllt
    Friend SubfoldersToExclude As New StringList(False)

    Private Sub FolderFilterForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        SetLanguageDependentData()

        Me.Icon = MainForm.Icon

        ' Captions are set first, then the box shows whatever list the caller placed in
        ' SubfoldersToExclude.
        Call FillTextBoxFromArray()

    End Sub

    Private Sub SetLanguageDependentData()

        Me.Text = GetResourceString("LabelFolderFilter", Nothing, Nothing, Nothing)
        Me.LabelIncludeFolders.Text = GetResourceString("LabelInclude", Nothing, Nothing, Nothing) & ":"
        Me.LabelExcludeFolders.Text = GetResourceString("LabelExclude", Nothing, Nothing, Nothing) & ":"
        Me.ComOK.Text = GetResourceString("LabelOK", Nothing, Nothing, Nothing)
        Me.ComCancel.Text = GetResourceString("LabelCancel", Nothing, Nothing, Nothing)
        Me.ComShowTree.Text = GetResourceString("LabelFolderTree", Nothing, Nothing, Nothing)   ' "<Folder Tree>"

    End Sub

    Private Sub ComOK_Click(sender As Object, e As EventArgs) Handles ComOK.Click
        ' With both flags False every non-blank entry is kept, wildcard or not.
        Call FillArrayFromTextBox(False, False)
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub ComCancel_Click(sender As Object, e As EventArgs) Handles ComCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub TextBoxFolders_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles TextBoxIncludeFolders.KeyPress, TextBoxExcludeFolders.KeyPress

        ' Marking the key handled drops any character that Windows forbids in file or folder names
        ' as it is typed.
        If SyncLibrary.CharIsIllegalInWindowsFileOrFolder(e.KeyChar, True, True, True) Then
            e.Handled = True
        End If

    End Sub

    Private Sub ComShowTree_Click(sender As Object, e As EventArgs) Handles ComShowTree.Click

        Dim Frm As New FolderTreeForm

        ' Copy and Backup need only the source folder, while Synchronize needs both folders; any
        ' other type opens the tree unchecked.
        If RuleSyncType = SYNC_TYPE.Copy Or RuleSyncType = SYNC_TYPE.Backup Then
            If Not SyncLibrary.FolderExists(RuleSourceFolder, False, Nothing) Then
                MessageBoxEx.MsgBoxEx(GetResourceString("Message0034", RuleNumber, Nothing, Nothing), MsgBoxStyle.Information, Nothing)    ' Quellordner existiert nicht
                Exit Sub
            End If
        ElseIf RuleSyncType = SYNC_TYPE.Synchronize Then
            If Not SyncLibrary.FolderExists(RuleSourceFolder, False, Nothing) Or Not SyncLibrary.FolderExists(RuleTargetFolder, False, Nothing) Then
                MessageBoxEx.MsgBoxEx(GetResourceString("Message0035", RuleNumber, Nothing, Nothing), MsgBoxStyle.Information, Nothing)    ' Quell-/Zielordner existiert nicht
                Exit Sub
            End If
        End If

        Frm.RuleSourceFolder = RuleSourceFolder
        Frm.RuleTargetFolder = RuleTargetFolder
        Frm.RuleIncludeNTFSJunctions = RuleIncludeNTFSJunctions
        Frm.RuleSyncType = RuleSyncType
        Frm.SubfoldersToExclude = New StringList(False)

        ' Only literal folder names go to the tree, since wildcard patterns cannot be ticked
        ' there.
        Call FillArrayFromTextBox(True, False)

        For ii As Integer = 0 To SubfoldersToExclude.Count - 1
            Frm.SubfoldersToExclude.Add(SubfoldersToExclude.Item(ii))
        Next

        If Frm.ShowDialog() = Windows.Forms.DialogResult.OK Then

            ' The list restarts with the wildcard entries and then gets the tree's picks appended.
            ' For example, text "Temp", "*.bak" with a tree result of "Logs" becomes "*.bak",
            ' "Logs".
            Call FillArrayFromTextBox(False, True)

            For ii As Integer = 0 To Frm.SubfoldersToExclude.Count - 1
                SubfoldersToExclude.Add(Trim(Frm.SubfoldersToExclude.Item(ii)))
            Next

            Call FillTextBoxFromArray()

        End If
        ' A form shown with ShowDialog is not disposed on Close, so it is released here.
        Frm.Dispose()

    End Sub

    Private Sub FillArrayFromTextBox(IgnoreFoldersWithWildcards As Boolean, FoldersWithWildcardsOnly As Boolean)

        Dim Entry As String
        Dim Entries() As String
        Dim Delimiters() As String
        Dim ExcludeFolder As Boolean

        SubfoldersToExclude.Clear()

        ' The list is cleared first, so an empty box yields an empty list.
        If TextBoxExcludeFolders.Text > "" Then

            ' CRLF is listed before LF so that a Windows line break counts as one separator; "|"
            ' and ":" also split, so "A|B:C" gives A, B and C.
            Delimiters = New String() {Chr(13) + Chr(10), Chr(10), "|", ":"}

            Entries = TextBoxExcludeFolders.Text.Split(Delimiters, StringSplitOptions.RemoveEmptyEntries)

            For ii As Integer = 0 To Entries.Length - 1

                ExcludeFolder = True
                Entry = Entries(ii).Trim

                ' RemoveEmptyEntries keeps lines made only of spaces, so the trimmed entry is
                ' tested here.
                If Trim(Entry) = "" Then
                    ExcludeFolder = False
                Else

                    ' The first flag keeps only entries without "*" or "?", and the second keeps
                    ' only entries with them.
                    If IgnoreFoldersWithWildcards And (Entry.Contains("*") Or Entry.Contains("?")) Then
                        ExcludeFolder = False
                    Else
                        If FoldersWithWildcardsOnly And Not Entry.Contains("*") And Not Entry.Contains("?") Then
                            ExcludeFolder = False
                        End If
                    End If

                End If

                If ExcludeFolder Then
                    SubfoldersToExclude.Add(Entry)
                End If

            Next ii

        End If

    End Sub

    ''' <summary>
    ''' Non-blank list entries are rewritten trimmed, one per line, joined by CRLF.
    ''' </summary>
    Private Sub FillTextBoxFromArray()

        TextBoxExcludeFolders.Text = ""

        For ii As Integer = 0 To SubfoldersToExclude.Count - 1
            If Trim(SubfoldersToExclude.Item(ii)) > "" Then
                If ii > 0 Then
                    TextBoxExcludeFolders.Text &= Chr(13) & Chr(10)
                End If
                TextBoxExcludeFolders.Text &= Trim(SubfoldersToExclude.Item(ii))
            End If
        Next

    End Sub

End Class

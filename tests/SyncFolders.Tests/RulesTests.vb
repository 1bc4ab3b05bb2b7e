Imports System.Drawing
Imports System.Reflection
Imports System.Windows.Forms

''' <summary>
''' Rules are made in the rule editor and kept in a rules file through the main window's own
''' commands; the settings dialog writes the options file.
''' </summary>
Public Class RulesTests

    Private ReadOnly Messages As New List(Of String)
    Private Failure As Exception

    ''' <summary>
    ''' Runs Command; each of the program's dialogs that it shows is given once to Answer, from the
    ''' dialog's own message loop. The texts of message boxes (Mono's MessageBoxForm) are noted and
    ''' the boxes answered with Yes.
    ''' </summary>
    Private Sub Answering(Command As Action, Optional Answer As Action(Of Form) = Nothing)
        Dim Seen As New List(Of Form)
        Using Ticker As New Timer With {.Interval = 50}
            AddHandler Ticker.Tick,
                Sub()
                    For Each Dialog In Application.OpenForms.Cast(Of Form).Where(Function(Shown) Shown.Modal AndAlso Shown.Visible AndAlso Not Seen.Contains(Shown)).ToList
                        Seen.Add(Dialog)
                        Dialog.BeginInvoke(
                            Sub()
                                Try
                                    If Dialog.GetType.Namespace <> "SyncFolders" Then
                                        Messages.Add(CStr(Dialog.GetType.GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic)?.GetValue(Dialog)))
                                        Dialog.DialogResult = DialogResult.Yes
                                    Else
                                        Answer(Dialog)
                                    End If
                                Catch ex As Exception
                                    Failure = ex
                                    Dialog.Close()
                                End Try
                            End Sub)
                    Next
                End Sub
            Ticker.Start()
            Command()
        End Using
        If Failure IsNot Nothing Then Throw Failure
    End Sub

    ''' <summary>
    ''' The program's own default instance of MainForm (My.Forms.MainForm); Nothing disposes of it.
    ''' </summary>
    Private Shared Property Main As MainForm
        Get
            Return CType(ProgramForms.GetType.GetProperty("MainForm").GetValue(ProgramForms), MainForm)
        End Get
        Set(Value As MainForm)
            ProgramForms.GetType.GetProperty("MainForm").SetValue(ProgramForms, Value)
        End Set
    End Property
    Private Shared ReadOnly ProgramForms As Object = GetType(MainForm).Assembly.GetType("SyncFolders.My.MyProject").GetProperty("Forms", BindingFlags.Static Or BindingFlags.NonPublic).GetValue(Nothing)

    Private Shared Sub Run(Target As Object, Name As String, ParamArray Arguments() As Object)
        Target.GetType.GetMethod(Name, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(Target, Arguments)
    End Sub

    ''' <summary>
    ''' Every column, list and colour of the rules as the list shows them.
    ''' </summary>
    Private Shared Function Shown(Rules As ListView) As String
        Return String.Join(vbLf, Rules.Items.Cast(Of ListViewItem).Select(
            Function(Rule) Rule.Checked & "|" & Rule.BackColor.ToArgb & String.Concat(Rule.SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(
                Function(Column) "|" & Column.Text & If(Column.Tag Is Nothing, "", "[" & String.Join(",", CType(Column.Tag, List(Of String))) & "]")))))
    End Function

    <Fact>
    Public Sub EditedRuleIsKeptInTheRulesFileAndImportedWithANewNumber()
        Dim Folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
        Dim Source As String = Directory.CreateDirectory(Path.Combine(Folder, "src", "sub")).Parent.FullName
        Dim Target As String = Path.Combine(Folder, "tgt")
        Dim RulesFile As String = Path.Combine(Folder, "rules.rls")
        File.WriteAllText(RulesFile, "")
        pCurrentOptions = New SyncOptions.OPTIONS_DEFINITION
        ' Made while dialogs are answered: at start the program reads the command line, here the
        ' test runner's, and reports its last argument as a missing rules file.
        Answering(Sub() Main.Show())
        Main.CurrentFileNameRules = RulesFile
        Dim RefusedWithoutSource As Boolean
        Try
            ' The editor refuses the rule without a source folder and stays open; the file filter
            ' and the excluded subfolders are then chosen in their own dialogs, as a user does. A
            ' text box of Mono ends its lines with a line feed alone.
            Answering(Sub() Main.ToolStripCreateRule.PerformClick(),
                Sub(Dialog)
                    If TypeOf Dialog Is EditRuleForm Then
                        Dim Editor As EditRuleForm = CType(Dialog, EditRuleForm)
                        Editor.TargetFolder.Text = Target
                        Editor.OK_Button.PerformClick()
                        RefusedWithoutSource = Editor.Visible AndAlso Messages.Last = SyncLibrary.GetResourceString("Message0139", "") AndAlso Main.Rules.Items.Count = 0
                        Editor.SourceFolder.Text = Source
                        Editor.SyncTypeBackup.Checked = True
                        Editor.FilterFoldersSkipSubfoldersActive.Checked = True
                        Run(Editor, "LinkFileFilter_LinkClicked", Editor.LinkLabelFilterFileShouldMatch, Nothing)
                        Run(Editor, "LinkLabelEasyFolderFilter_LinkClicked", Editor.LinkLabelFolderFilter, Nothing)
                        Editor.OK_Button.PerformClick()
                    ElseIf TypeOf Dialog Is EditFilter Then
                        CType(Dialog, EditFilter).TextBox1.Text = "*.txt" & vbLf & "*.doc"
                        CType(Dialog, EditFilter).OK_Button.PerformClick()
                    ElseIf TypeOf Dialog Is FolderFilterForm Then
                        CType(Dialog, FolderFilterForm).ComShowTree.PerformClick()
                        CType(Dialog, FolderFilterForm).TextBoxExcludeFolders.Text &= vbLf & "\typed"
                        CType(Dialog, FolderFilterForm).ComOK.PerformClick()
                    Else
                        CType(Dialog, FolderTreeForm).FolderTree.Nodes(0).Nodes.Cast(Of TreeNode).Single(Function(Node) Node.Text = "sub").Checked = False
                        CType(Dialog, FolderTreeForm).ComOKClose.PerformClick()
                    End If
                End Sub)
            Assert.True(RefusedWithoutSource)
            Answering(Sub() Main.ToolStripRuleColoring.PerformClick(),
                Sub(Dialog)
                    With CType(Dialog, RulesColoringForm)
                        .CheckBoxUseSyncFoldersColors.Checked = False
                        .RulesBackgroundColor = Color.Yellow
                        .OK_Button.PerformClick()
                    End With
                End Sub)

            Main.ToolStripFileSave.PerformClick()
            Dim Saved As String = Shown(Main.Rules)
            Main.ToolStripFileClose.PerformClick()
            Assert.Empty(Main.Rules.Items)
            Main.ToolStripRecentFile1.PerformClick()
            Assert.Equal(Saved, Shown(Main.Rules))

            ' The run reads the rule that the row gives.
            Dim Rule As RULE_DEFINITION = GetRuleFromListViewItem(Main.Rules.Items(0))
            Assert.Equal({Source, Target, "*.txt | *.doc", "\sub,\typed", Target & "\History"}, {Rule.SourceFolder, Rule.TargetFolder, Rule.FilterFileShouldMatch, String.Join(",", Rule.SubfoldersToExclude), Rule.HistoryFolder})
            Assert.Equal(SYNC_TYPE.Backup, Rule.SyncType)
            Assert.Equal(Color.Yellow.ToArgb, Main.Rules.Items(0).BackColor.ToArgb)

            ' Swapping the folders is undone and redone.
            Main.ToolStripSwapFolders.PerformClick()
            Main.ToolStripUndo.PerformClick()
            Assert.Equal(Saved, Shown(Main.Rules))
            Main.ToolStripRedo.PerformClick()
            Assert.Equal(Target, Main.Rules.Items(0).SubItems(3).Text)

            ' An import adds the rules with new numbers and leaves the colours of the list alone.
            Answering(Sub() Run(Main, "OpenRulesFile", RulesFile, True, True, True, False))
            Assert.Equal({"001", "002"}, Main.Rules.Items.Cast(Of ListViewItem).Select(Function(Row) Row.SubItems(1).Text))
            Assert.Equal(Source, Main.Rules.Items(1).SubItems(3).Text)
            Assert.False(Main.Rules.UseItemBackColorsOfSyncFolders)
        Finally
            Main = Nothing
            Directory.Delete(Folder, True)
        End Try
    End Sub

    <Fact>
    Public Sub SettingsDialogWritesTheOptionsFile()
        pFileNameSyncOptions = Path.GetTempFileName()
        pCurrentOptions = New SyncOptions.OPTIONS_DEFINITION
        Dim ReadBack As SyncOptions.OPTIONS_DEFINITION = Nothing
        Try
            Answering(Sub() Main.SettingsToolStripMenuItem.PerformClick(),
                Sub(Dialog)
                    CType(Dialog, SettingsForm).CheckBoxQuestionOnDelete.Checked = False
                    CType(Dialog, SettingsForm).ComOK.PerformClick()
                End Sub)
            Assert.True(SyncOptions.ReadOptions(pFileNameSyncOptions, Path.GetTempPath(), ReadBack, ""))
            Assert.Equal(0, ReadBack.QuestionOnDelete)
        Finally
            Main = Nothing
            File.Delete(pFileNameSyncOptions)
            pFileNameSyncOptions = ""
        End Try
    End Sub

End Class

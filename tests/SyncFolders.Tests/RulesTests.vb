Imports System.Drawing
Imports System.Windows.Forms

''' <summary>
''' Rules are made in the rule editor and kept in a rules file through the main window's own
''' commands; the settings dialog writes the options file.
''' </summary>
Public Class RulesTests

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
        ' The target's name begins with the source's name.
        Dim Target As String = Directory.CreateDirectory(Path.Combine(Folder, "src2", "old")).Parent.FullName
        Dim RulesFile As String = Path.Combine(Folder, "rules.rls")
        File.WriteAllText(RulesFile, "")
        pCurrentOptions = New SyncOptions.OPTIONS_DEFINITION
        Dim Main As MainForm = TheMainForm()
        Main.Show()
        Main.CurrentFileNameRules = RulesFile
        Dim RefusedWithoutSource As Boolean
        Try
            ' The editor refuses the rule without a source folder and stays open; the file filter
            ' and the excluded subfolders are then chosen in their own dialogs, as a user does. A
            ' text box of Mono ends its lines with a line feed alone.
            Dim Texts As List(Of String) = Answered(Sub() Main.ToolStripCreateRule.PerformClick(),
                Sub(Dialog)
                    If TypeOf Dialog Is EditRuleForm Then
                        Dim Editor As EditRuleForm = CType(Dialog, EditRuleForm)
                        Editor.TargetFolder.Text = Target
                        Editor.OK_Button.PerformClick()
                        RefusedWithoutSource = Editor.Visible AndAlso Main.Rules.Items.Count = 0
                        Editor.SourceFolder.Text = Source
                        Editor.SyncTypeBackup.Checked = True
                        Editor.FilterFoldersSkipSubfoldersActive.Checked = True
                        CallPrivate(Editor, "LinkFileFilter_LinkClicked", Editor.LinkLabelFilterFileShouldMatch, Nothing)
                        CallPrivate(Editor, "LinkLabelFolderFilter_LinkClicked", Editor.LinkLabelFolderFilter, Nothing)
                        Editor.OK_Button.PerformClick()
                    ElseIf TypeOf Dialog Is EditFilter Then
                        CType(Dialog, EditFilter).TextBoxPatterns.Text = "*.txt" & vbLf & "*.doc"
                        CType(Dialog, EditFilter).OK_Button.PerformClick()
                    ElseIf TypeOf Dialog Is FolderFilterForm Then
                        CType(Dialog, FolderFilterForm).ComShowTree.PerformClick()
                        CType(Dialog, FolderFilterForm).TextBoxExcludeFolders.Text &= vbLf & "\typed"
                        CType(Dialog, FolderFilterForm).ComOK.PerformClick()
                    Else
                        CType(Dialog, FolderTreeForm).FolderTree.Nodes(0).Nodes.Cast(Of TreeNode).Single(Function(Node) Node.Text = "sub").Checked = False
                        CType(Dialog, FolderTreeForm).FolderTree.Nodes(1).Nodes.Cast(Of TreeNode).Single(Function(Node) Node.Text = "old").Checked = False
                        CType(Dialog, FolderTreeForm).ComOKClose.PerformClick()
                    End If
                End Sub)
            Assert.True(RefusedWithoutSource)
            Assert.Equal({SyncLibrary.GetResourceString("Message0139", "")}, Texts)
            Answered(Sub() Main.ToolStripRuleColoring.PerformClick(),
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
            Assert.Equal({Source, Target, "*.txt | *.doc", "\sub,\old,\typed", Target & "\History"}, {Rule.SourceFolder, Rule.TargetFolder, Rule.FilterFileShouldMatch, String.Join(",", Rule.SubfoldersToExclude), Rule.HistoryFolder})
            Assert.Equal(SYNC_TYPE.Backup, Rule.SyncType)
            Assert.Equal(Color.Yellow.ToArgb, Main.Rules.Items(0).BackColor.ToArgb)

            ' Swapping the folders is undone and redone.
            Main.ToolStripSwapFolders.PerformClick()
            Main.ToolStripUndo.PerformClick()
            Assert.Equal(Saved, Shown(Main.Rules))
            Main.ToolStripRedo.PerformClick()
            Assert.Equal(Target, Main.Rules.Items(0).SubItems(3).Text)
            ' After a click on the colouring button with no rule selected, undo takes back the
            ' next edit alone.
            Main.Rules.SelectedItems.Clear()
            Main.ToolStripRuleColoring.PerformClick()
            Main.Rules.Items(0).Checked = False
            Main.ToolStripUndo.PerformClick()
            Assert.Equal({"True", Target}, {Main.Rules.Items(0).Checked.ToString, Main.Rules.Items(0).SubItems(3).Text})

            ' An import adds the rules with new numbers and leaves the colours of the list alone.
            Answered(Sub() CallPrivate(Main, "OpenRulesFile", RulesFile, True, True, True, False))
            Assert.Equal({"001", "002"}, Main.Rules.Items.Cast(Of ListViewItem).Select(Function(Row) Row.SubItems(1).Text))
            Assert.Equal(Source, Main.Rules.Items(1).SubItems(3).Text)
            Assert.False(Main.Rules.UseItemBackColorsOfSyncFolders)
        Finally
            My.Forms.MainForm = Nothing
            Directory.Delete(Folder, True)
        End Try
    End Sub

    <Fact>
    Public Sub SettingsDialogWritesTheOptionsFile()
        pFileNameSyncOptions = Path.GetTempFileName()
        pCurrentOptions = New SyncOptions.OPTIONS_DEFINITION
        Dim ReadBack As SyncOptions.OPTIONS_DEFINITION = Nothing
        Try
            Answered(Sub() TheMainForm().SettingsToolStripMenuItem.PerformClick(),
                Sub(Dialog)
                    CType(Dialog, SettingsForm).CheckBoxQuestionOnDelete.Checked = False
                    CType(Dialog, SettingsForm).ComOK.PerformClick()
                End Sub)
            Assert.True(SyncOptions.ReadOptions(pFileNameSyncOptions, Path.GetTempPath(), ReadBack, ""))
            Assert.Equal(0, ReadBack.QuestionOnDelete)
        Finally
            My.Forms.MainForm = Nothing
            File.Delete(pFileNameSyncOptions)
            pFileNameSyncOptions = ""
        End Try
    End Sub

End Class

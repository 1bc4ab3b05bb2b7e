Imports System.Windows.Forms

''' <summary>
''' The find window searches the source and target folders of the rules in the main window.
''' </summary>
Public Class FindTests

    <Fact>
    Public Sub FindListsTheMatchingFilesInTheFoldersOfTheRulesAndNothingForNoMatch()
        Dim Folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
        ' These are the expected results in sorted order. three.log is created as well, but it
        ' must not match *.txt.
        Dim Found As String() = {Path.Combine(Folder, "source", "one.txt"), Path.Combine(Folder, "target", "deeper", "two.txt")}
        For Each FileName As String In Found.Append(Path.Combine(Folder, "source", "three.log"))
            Directory.CreateDirectory(Path.GetDirectoryName(FileName))
            File.WriteAllText(FileName, "")
        Next
        Dim Main As MainForm = TheMainForm()
        Main.Rules.Items.Clear()
        ' In the rules row, column 1 is the rule number, column 3 the source folder and column 5
        ' the target folder.
        Main.Rules.Items.Add(New ListViewItem({"", "001", "", Path.Combine(Folder, "source"), "", Path.Combine(Folder, "target")}))

        Using Finder As New FindFilesFoldersForm
            Finder.Show()
            Dim Search = Function(Pattern As String)
                             Finder.TextBoxPattern.Text = Pattern
                             Finder.ButtonFind.PerformClick()
                             ' WaitUntil pumps messages until the search flag clears, so the
                             ' worker can report its results. The names are then sorted, so the
                             ' comparison does not depend on the order in which files were found.
                             Assert.True(WaitUntil(Function() Not pSearchProcessIsRunning))
                             Return Finder.ListViewResults.Items.Cast(Of ListViewItem).Select(Function(Item) Item.Text).OrderBy(Function(Name) Name).ToArray
                         End Function
            Assert.Equal(Found, Search("*.txt"))
            Assert.Empty(Search("*.xyz"))
        End Using
        ' The main window is shared between tests, so its rules are cleared afterwards.
        Main.Rules.Items.Clear()
        Directory.Delete(Folder, True)
    End Sub

End Class

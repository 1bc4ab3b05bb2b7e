Imports System.Windows.Forms

''' <summary>
''' The main window: its rules list, the layout after a resize and the size kept for the next start.
''' </summary>
Public Class MainWindowTests

    <Fact>
    Public Sub TheMainWindowShowsItsRulesLaysOutAgainAndKeepsItsSize()
        Dim Folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
        ' Closing the window writes the options to this temporary file, not to the real options
        ' file.
        pFileNameSyncOptions = Path.Combine(Folder, "SyncFolders Options.ini")
        ' The Rectangle takes X (Left 30), then Y (Top 20), then width and height.
        pCurrentOptions = New SyncOptions.OPTIONS_DEFINITION With {.MainFormTop = 20, .MainFormLeft = 30, .MainFormWidth = 700, .MainFormHeight = 500}
        ' Without this, the test runner's own arguments would be read as a rules file.
        StartWithoutArguments()
        Dim Window As New MainForm
        Window.Show()
        Application.DoEvents()
        Assert.Equal(New Drawing.Rectangle(30, 20, 700, 500), Window.Bounds)
        Assert.Equal(GetResourceString("LabelSourceFolder"), Window.Rules.Columns(3).Text)
        Assert.Equal(GetResourceString("LabelSynchronize"), Window.ComTabSynchronize.Text)

        Dim SettingsRight As Integer = Window.ToolStripSettings.Right
        Window.Width = 900
        Application.DoEvents()
        ' Widening the window from 700 to 900 must move the right edge of the settings strip by
        ' exactly 200.
        Assert.Equal(SettingsRight + 200, Window.ToolStripSettings.Right)

        Window.Close()
        Dim Saved As SyncOptions.OPTIONS_DEFINITION = Nothing
        ' Closing the window saved its options, so reading the file back must show the new width
        ' of 900.
        Assert.True(SyncOptions.ReadOptions(pFileNameSyncOptions, Folder, Saved, ""))
        Assert.Equal(900, Saved.MainFormWidth)
        Directory.Delete(Folder, True)
    End Sub

    ''' <summary>
    ''' Gives the program the command line of the README's start command: none (not the runner's).
    ''' </summary>
    Private Shared Sub StartWithoutArguments()
        ' This reaches the My.Application object through the non-public static property of
        ' My.MyProject.
        Dim App As Object = GetType(MainForm).Assembly.GetType("SyncFolders.My.MyProject").GetProperty("Application", Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic).GetValue(Nothing)
        ' Setting the non-public InternalCommandLine to an empty collection makes the program see
        ' no command-line arguments.
        GetType(ApplicationServices.ConsoleApplicationBase).GetProperty("InternalCommandLine", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).SetValue(App, New ObjectModel.ReadOnlyCollection(Of String)(New String() {}))
    End Sub

End Class

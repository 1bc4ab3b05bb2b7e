''' <summary>
''' A scheduled task starts the program as "rules file" /background /synchronize: it runs its rules
''' unseen, writes the log and ends by itself.
''' </summary>
Public Class BackgroundRunTests

    <Fact>
    Public Sub ABackgroundRunSynchronizesTheRulesWritesTheLogAndEnds()
        ' The rules file's name holds a space, so the quoting of the command line in
        ' RunInBackground is exercised along with the run.
        Dim Folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
        Dim Source As String = Directory.CreateDirectory(Path.Combine(Folder, "source")).FullName
        Dim Target As String = Directory.CreateDirectory(Path.Combine(Folder, "target")).FullName
        File.WriteAllText(Path.Combine(Source, "a.txt"), "a")
        Dim RulesFile As String = Path.Combine(Folder, "my rules.rls")
        ' A rules file holds a header, a rule count and one block from RuleStart to RuleEnd; each
        ' setting is a key and a value joined by the separator string written here.
        File.WriteAllLines(RulesFile, {"AllSyncRules", "4.0", "NumberOfRules\\\\1", "RuleStart", "RuleNumber\\\\1",
                           "SourceFolder\\\\" & Source, "SyncTypeNew\\\\Copy", "TargetFolder\\\\" & Target, "IncludeRule\\\\true", "RuleEnd"})

        ' Exit code 0 means the run succeeded. The copy in the target and the rules file's path in
        ' the log show that the rule ran and that logging went to the redirected file.
        Assert.Equal(0, RunInBackground(RulesFile, Folder))
        Assert.Equal("a", File.ReadAllText(Path.Combine(Target, "a.txt")))
        Assert.Contains(RulesFile, File.ReadAllText(Path.Combine(Folder, "log.txt")))
        Directory.Delete(Folder, True)
    End Sub

    <Fact>
    Public Sub ARulesFileThatDoesNotExistEndsTheRunWithTheErrorInTheLog()
        Dim Folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
        Dim RulesFile As String = Path.Combine(Folder, "gone.rls")

        ' A rules file that is absent ends the run with exit code 1. The log then holds resource
        ' message Message0062 filled in with that path.
        Assert.Equal(1, RunInBackground(RulesFile, Folder))
        Assert.Contains(GetResourceString("Message0062", RulesFile), File.ReadAllText(Path.Combine(Folder, "log.txt")))
        Directory.Delete(Folder, True)
    End Sub

    ''' <summary>
    ''' Starts the built program beside the tests with mono, its portable options logging to
    ''' Folder/log.txt without alert popups, and returns its exit code. The options are removed after.
    ''' </summary>
    Private Shared Function RunInBackground(ByVal RulesFile As String, ByVal Folder As String) As Integer
        Dim ProgramFolder As String = AppDomain.CurrentDomain.BaseDirectory
        ' The options are read from "User Data" under the program's folder, in a subfolder named
        ' by GetUserLogin.
        Dim OptionsFolder As String = Directory.CreateDirectory(Path.Combine(ProgramFolder, "User Data", GetUserLogin())).FullName
        ' Alert messages are turned off so that no popup waits for a click in an unattended run.
        ' The log file is redirected into Folder, where the asserts read it.
        File.WriteAllLines(Path.Combine(OptionsFolder, "SyncFolders Options.ini"), {"ShowAlertMessages=0", "FullFileNameAlternativeLogFile=" & Path.Combine(Folder, "log.txt")})
        ' Both paths are quoted because either may contain spaces. UseShellExecute must be False
        ' for mono to be started directly as the executable.
        Dim Info As New ProcessStartInfo("mono", """" & Path.Combine(ProgramFolder, "SyncFolders.exe") & """ """ & RulesFile & """ /background /synchronize") With {.UseShellExecute = False}
        Using Program As Process = Process.Start(Info)
            Dim Ended As Boolean = Program.WaitForExit(60000)
            ' A hung program is killed after 60 s so that it cannot block the test run.
            If Not Ended Then Program.Kill()
            ' The options are deleted before the assert, so they are removed even when the run
            ' timed out.
            Directory.Delete(Path.Combine(ProgramFolder, "User Data"), True)
            Assert.True(Ended, "The background run did not end.")
            Return Program.ExitCode
        End Using
    End Function

End Class

Partial Public Class MainForm

    ''' <summary>
    ''' Creates the popup that tells of a background run, once.
    ''' </summary>
    Private Sub InitializeTaskBarNotifier(ByRef Notifier As TaskBarNotifier, ByVal CloseClickable As Boolean, ByVal ContentClickable As Boolean)
        If IsNothing(Notifier) Then Notifier = New TaskBarNotifier
    End Sub

    ''' <summary>
    ''' A background run has no user to wait for: the program ends when the run has ended, and the
    ''' log holds its result.
    ''' </summary>
    Private Sub HandleBackgroundProcessEndActions(ByVal NrFilesSynchronized As Int64, ByVal NrErrorsFound As Int64, ByVal NrConflictsFound As Int64, ByVal ProcessStopped As Boolean, ByVal SimulationMode As Boolean, ByRef CloseSyncFolders As Boolean)
        LogSpecial("Background run ended: " & NrFilesSynchronized & " files, " & NrErrorsFound & " errors, " & NrConflictsFound & " conflicts, stopped: " & ProcessStopped & ", scan only: " & SimulationMode & ".")
        CloseSyncFolders = True
    End Sub

    ''' <summary>
    ''' Opens a new mail to the program's mail address about the current rules file.
    ''' </summary>
    Private Sub MailRulesFile()
        Win32API.ShellExecute(Me.Handle, "open", "mailto:" & pCurrentOptions.MailAddress & "?subject=" & Uri.EscapeDataString(FileOrFolderWithoutPath(CurrentFileNameRules)), "", "", 1)
    End Sub

End Class

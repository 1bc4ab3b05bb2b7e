Partial Public Class MainForm

#Region "Help, About, log file, recycle bin and find"

  ''' <summary>
  ''' ShellExecute's result for the help file, above 32 once it has been opened; 0 before.
  ''' </summary>
  Private HelpFileOpenResult As Int32 = 0

  ''' <summary>
  ''' Opens the help file SyncFolders.chm beside the program in the help viewer.
  ''' </summary>
  Private Sub StartSyncFoldersHelp()
    HelpFileOpenResult = CInt(Win32API.ShellExecute(Me.Handle, "open", FolderWithSlash(SyncFoldersStartUpPath) & "SyncFolders.chm", "", "", 1))
  End Sub

  ''' <summary>
  ''' The window of the help viewer (hh.exe) that shows the help file; 0 if none is open.
  ''' </summary>
  Private Function GetHwndHelpWindow() As IntPtr
    For Each HelpViewer As Process In Process.GetProcessesByName("hh")
      If HelpViewer.MainWindowHandle <> IntPtr.Zero Then Return HelpViewer.MainWindowHandle
    Next
    Return IntPtr.Zero
  End Function

  Private Sub AboutSyncFoldersToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AboutSyncFoldersToolStripMenuItem.Click
    Using About As New AboutForm
      About.ShowDialog(Me)
    End Using
  End Sub

  Private Sub ViewLogFileToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ViewLogFileToolStripMenuItem.Click
    Win32API.ShellExecute(Me.Handle, "open", CurrentLogFileName(), "", "", 1)
  End Sub

  ''' <summary>
  ''' The log file that a run writes: as in CopyTempLogFileToSyncFoldersLogFile, the alternative
  ''' one when the options name it.
  ''' </summary>
  Private Function CurrentLogFileName() As String
    If pCurrentOptions.FullFileNameAlternativeLogFile > "" Then Return pCurrentOptions.FullFileNameAlternativeLogFile
    Return pCurrentOptions.FullFileNameLogFile
  End Function

  Private Sub RecycleBinToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RecycleBinToolStripMenuItem.Click
    Win32API.ShellExecute(Me.Handle, "open", "shell:RecycleBinFolder", "", "", 1)
  End Sub

  Private Sub FindFilesAndFoldersToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles FindFilesAndFoldersToolStripMenuItem.Click
    FindFilesFoldersForm.Show()
    FindFilesFoldersForm.Activate()
  End Sub

#End Region

End Class

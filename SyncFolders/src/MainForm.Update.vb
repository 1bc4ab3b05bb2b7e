Imports System.IO

Partial Public Class MainForm

#Region "Update Of SyncFolders"

  ''' <summary>
  ''' Set by the last update check: the version information names a newer version.
  ''' </summary>
  Private NewVersionOfSyncFoldersIsAvailable As Boolean = False

  Private Sub CheckForUpdatesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CheckForUpdatesToolStripMenuItem.Click
    CheckForUpdateOfSyncFolders(True)
  End Sub

  Private Sub DownloadSyncFoldersToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DownloadSyncFoldersToolStripMenuItem.Click
    If pCurrentOptions.RunningInPortableMode Then
      DownloadLatestVersionOfSyncFolders(ClassCheckNewUpdate.DOWNLOAD_TYPE.DownloadLatestPortableVersionToDisk)
    Else
      DownloadLatestVersionOfSyncFolders(ClassCheckNewUpdate.DOWNLOAD_TYPE.DownloadLatestVersionToDisk)
    End If
  End Sub

  ''' <summary>
  ''' Offers the new version in NewVersionForm. On Yes the installation is marked to follow the
  ''' exit (see MainForm_FormClosed) and the program is closed, unless CloseSyncFolders is False
  ''' because it is already closing.
  ''' </summary>
  Private Sub AskUserToCloseSyncFoldersAndStartInstallation(ByVal CloseSyncFolders As Boolean)
    Using AskForm As New NewVersionForm
      If AskForm.ShowDialog(If(CloseSyncFolders, Me, Nothing)) <> DialogResult.Yes Then Exit Sub
    End Using
    ExitJustBeforeNewInstallation = True
    If CloseSyncFolders Then Me.Close()
  End Sub

  ''' <summary>
  ''' Downloads the file of the given kind with DownloadFileForm. The installation file is then
  ''' started; for the other kinds the folder of the downloaded file is opened.
  ''' </summary>
  Private Sub DownloadLatestVersionOfSyncFolders(ByVal TypeOfDownload As ClassCheckNewUpdate.DOWNLOAD_TYPE)
    If TypeOfDownload = ClassCheckNewUpdate.DOWNLOAD_TYPE.DownloadLatestVersionToUpgradeSyncFolders Then
      TypeOfDownload = ClassCheckNewUpdate.DOWNLOAD_TYPE.DownloadInstallationFileToDisk
    End If
    Using DownloadForm As New DownloadFileForm(TypeOfDownload)
      DownloadForm.ShowDialog()
      If DownloadForm.DownloadedFile = "" Then
        If DownloadForm.DownloadErrorFound And Not DownloadForm.FileDownloadCancelled Then
          MsgBoxEx(DownloadForm.DownloadErrorMessage, MsgBoxStyle.Exclamation)
        End If
      ElseIf TypeOfDownload = ClassCheckNewUpdate.DOWNLOAD_TYPE.DownloadInstallationFileToDisk Then
        Try
          Process.Start(DownloadForm.DownloadedFile)
        Catch ex As Exception
          MsgBoxEx(GetResourceString("Message0054", MessageWithoutDot(ex.Message)), MsgBoxStyle.Exclamation)
        End Try
      Else
        OpenExplorer(Path.GetDirectoryName(DownloadForm.DownloadedFile))
      End If
    End Using
  End Sub

#End Region

End Class

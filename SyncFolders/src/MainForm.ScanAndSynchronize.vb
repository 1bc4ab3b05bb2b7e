Partial Public Class MainForm

#Region "Scan and synchronize"

    ''' <summary>
    ''' Scans (Scanning) or synchronizes the checked rules in the details window's worker and shows
    ''' the progress tab; the details window opens too when it was open before. While a run goes on,
    ''' the buttons read Stop and this stops it.
    ''' </summary>
    Private Sub StartProcessing(ByVal Scanning As Boolean)
        If pCurrentlyProcessing Then
            FilesForm.StopProcessing()
            Exit Sub
        End If
        If Rules.CheckedItems.Count = 0 Then
            MsgBoxEx(GetResourceString("Message0001"), MsgBoxStyle.Exclamation, Me)
            Exit Sub
        End If

        TabControl1.SelectedTab = TabPageProcessing
        If pCurrentOptions.DetailsWindowIsVisible Then ShowDetailedWindow()
        FilesForm.StartScanProcess(Rules, CurrentFileNameRules, Scanning)
    End Sub

    ''' <summary>
    ''' Shows the details window (FilesForm) with the results of the last run.
    ''' </summary>
    Private Sub ShowDetailedWindow()
        FilesForm.Show()
        If FilesForm.WindowState = FormWindowState.Minimized Then FilesForm.WindowState = FormWindowState.Normal
        FilesForm.Activate()
        pCurrentOptions.DetailsWindowIsVisible = True
    End Sub

    ''' <summary>
    ''' Shows the errors of the last run.
    ''' </summary>
    Private Sub ShowErrorsWindow()
        ErrorsForm.Show()
        ErrorsForm.Activate()
    End Sub

    Private Sub ComTabScan_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ComTabScan.Click, ComTabScanCopy.Click
        StartProcessing(True)
    End Sub

    Private Sub ComTabSynchronize_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ComTabSynchronize.Click, ComTabSynchronizeCopy.Click
        StartProcessing(False)
    End Sub

    Private Sub ComDetails_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ComDetails.Click
        ShowDetailedWindow()
    End Sub

    Private Sub ComErrors_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ComErrors.Click
        ShowErrorsWindow()
    End Sub

#End Region

End Class

' Handles the main window's lifecycle and user events for a rules-based folder synchronizer.
' Construction lays out controls, creates a Task Scheduler service when it can, may start a
' background update check, and reads the command line. Any start mode other than Normal arms
' SynchronizeDirectlyTimer so the requested action runs once startup is done. Load, Shown and the
' first paint of the banner label finish setup, and Shown clears CurrentlyStartingForm. The menu,
' toolbar, context-menu and tray handlers create, open, save, edit, delete and sort rules; most of
' them return early while pCurrentlyProcessing is set. Closing is blocked while work or a search
' is running, saves the options and sets the process exit code.
Imports System.ComponentModel
Imports System.IO
Imports System.Resources
Imports Microsoft.Win32.TaskScheduler
Imports System.Drawing.Imaging
Imports SyncFolders.General

Partial Public Class MainForm

  Inherits Form

#Region "Variables"
  Friend CurrentSimulateOnly As Boolean = True
  ''' <summary>
  ''' Holds zero until the Shown handler stores the laid-out width of SplitContainer2.Panel2.
  ''' </summary>
  Private PrevPanel2Width As Int32 = 0
  Private WithEvents RulesSizeHasChangedTimer As New Timer
  Private WithEvents ActivateSFTimer As New Timer
  ''' <summary>
  ''' Stays disabled in Normal mode; startup arms it at 100 ms for any other start mode.
  ''' </summary>
  Friend WithEvents SynchronizeDirectlyTimer As New Timer
  Public ChangesDoneInCurrentFile As Boolean = False
  ''' <summary>
  ''' Bright yellow, used as the link color of the new-version banner label.
  ''' </summary>
  Private ColorLabelNewVersion As Color = Color.FromArgb(255, 255, 50)
  Public LogUserActionForUndo As Boolean = True
  Public AllChanges As New List(Of MainForm.RULES_FILE_INFO)
#Disable Warning IDE0044 ' Add readonly modifier
  Friend AllChangesActualPosition As Int32 = 0
#Enable Warning IDE0044 ' Add readonly modifier
  Private PictureBoxBottomBorder As PictureBox = Nothing
  Private PictureBoxRightBorder As PictureBox = Nothing
  ''' <summary>
  ''' The value -1 means no column has been clicked yet, so the first sort on any column is
  ''' ascending.
  ''' </summary>
  Private LastClickedColumn As Int32 = -1
  Private LastSortingOrder As System.Windows.Forms.SortOrder = System.Windows.Forms.SortOrder.None
  ''' <summary>
  ''' Stays True from construction until the Shown handler has finished its setup.
  ''' </summary>
  Private CurrentlyStartingForm As Boolean = True
  ''' <summary>
  ''' Stays Nothing when constructing TaskService throws; Shown then hides every scheduled-task menu
  ''' item and button.
  ''' </summary>
  Friend CurrentTaskService As TaskService = Nothing
  ''' <summary>
  ''' Defaults to Normal; startup tests it only after ReadCommandLineAndStartupActions has run.
  ''' </summary>
  Friend StartMode As START_MODE = START_MODE.Normal
#End Region

  ''' <summary>
  ''' InitializeComponent must come first, because the startup routine uses the designer controls
  ''' and the window handle.
  ''' </summary>
  Public Sub New()

    InitializeComponent()
    HandleFormAtStartUp()
  End Sub

  ''' <summary>
  ''' In background mode every request to show the form is turned into a hide, while the handle is
  ''' still created so the window can receive messages. In foreground mode the requested value
  ''' passes through unchanged.
  ''' </summary>
  Protected Overrides Sub SetVisibleCore(ByVal value As Boolean)

    If pCurrentOptions.BackGroundProcessing Then

      ' Ensure the window handle gets generated.
      If Not (Me.IsHandleCreated) Then
        Me.CreateHandle()
      End If
      ' Mono fires a thread's timers only once its main form is loaded, which OnCreateControl does;
      ' on Windows the call loads no form that was never made visible.
      If value Then Me.OnCreateControl()
      MyBase.SetVisibleCore(False)
    Else
      MyBase.SetVisibleCore(value)
    End If
  End Sub

  ''' <summary>
  ''' Runs once from the constructor, before Load. Later steps depend on earlier ones: the controls
  ''' are placed before sizing, and the worker exists before the update check uses it.
  ''' </summary>
  Private Sub HandleFormAtStartUp()

    ' Reading Me.Handle forces the window handle to exist before it is passed to SubClassing.
    MainFormSubClassing = New SubClassing(Me.Handle)
    MainFormSubClassing.SubClass = True

    SplitContainer1.BackColor = SystemColors.Control
    SplitContainer2.BackColor = SystemColors.Control

    ' TabControl1 is moved into the right panel before DetermineSizeAndLocationOfMainFormControls
    ' computes the layout.
    SplitContainer2.Panel2.Controls.Add(TabControl1)

    DetermineSizeAndLocationOfMainFormControls()

    ' Creating TaskService can throw. Catching the exception leaves a Nothing value, which Shown
    ' reads as "no scheduler" instead of failing startup.
    Try
      CurrentTaskService = New TaskService
    Catch ex As Exception
      CurrentTaskService = Nothing
    End Try

    SetLanguageDependentData(True, False)
    SetBannerControls()
    PaintSomePictureBoxesToHideToolStripBorder()
    DetermineMaxLabelSizeOfProgressMessage()
    TrayIcon.Icon = My.Resources.SyncFolders_small
    SetFormSizeAndColumnHeaders()
    ProgressIndicatorImage.Visible = False
    Rules.UseItemBackColorsOfSyncFolders = True
    ' The fore-color flag copies the back-color flag, so both are True.
    Rules.UseItemForeColorsOfSyncFolders = Rules.UseItemBackColorsOfSyncFolders
    ExitJustBeforeNewInstallation = False
    LNewVersion.Visible = False
    LNewVersion.LinkColor = ColorLabelNewVersion
    ' Assigning a new worker hooks the DoWork and RunWorkerCompleted handlers declared below. It
    ' must exist before CheckForUpdateOfSyncFolders, which reads IsBusy on it.
    CheckForUpdateWorker = New BackgroundWorker
    CheckForUpdateWorker.WorkerReportsProgress = False
    CheckForUpdateWorker.WorkerSupportsCancellation = False

    If pCurrentOptions.CheckForUpdatesAutomatically Then
      ' False marks this check as automatic, so its result shows a tray balloon rather than a
      ' dialog.
      CheckForUpdateOfSyncFolders(False)
    End If

    Rules.BringToFront()

    ' Runs after all controls are ready; StartMode is tested straight after it.
    ReadCommandLineAndStartupActions()

    ' In Normal mode the foreground lock is released. Any other start mode starts the timer
    ' instead, so the requested action begins once startup is done.
    SynchronizeDirectlyTimer.Enabled = False
    If StartMode = START_MODE.Normal Then
      Win32API.LockSetForegroundWindow(2) ' LSFW_UNLOCK=2
    Else
      SynchronizeDirectlyTimer.Interval = 100
      SynchronizeDirectlyTimer.Enabled = True
    End If
  End Sub

#Region "Main Form"

  ''' <summary>
  ''' Load and the tray click handlers all bring the window forward through
  ''' ActivateSyncFolders(False).
  ''' </summary>
  Private Sub MainForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    ActivateSyncFolders(False)
  End Sub

  Private Sub MainForm_Shown(sender As Object, e As EventArgs) Handles Me.Shown

    ' The mail-results button and menu are hidden on every start.
    ToolStripButtonMailResults.Visible = False
    ToolStripMailResults.Visible = False

    ' Dit had eerder in het Load-event gestaan, maar hierdoor werd de schedule-win98 bug zichtbaar in plaats van
    ' dat ie in een berichtvenster stond. In het shown-event is de win98 bug niet meer zichtbaar.
    If Not pCurrentOptions.BackGroundProcessing AndAlso pCurrentOptions.MigrateScheduledTasks Then
      CheckIfScheduledTasksAreAvailable(True) ' Migrate
      ' A second call with False tests the scheduler again. If it returns True, the user sees a
      ' warning followed by the scheduled-task list.
      If CheckIfScheduledTasksAreAvailable(False) Then
        MessageBoxEx.MsgBoxEx(GetResourceString("Message0060"), MsgBoxStyle.Exclamation)
        ShowScheduledTasks()
      End If
    End If

    ' Task commands are hidden when no TaskService could be made, or when running in portable mode
    ' while an installed copy exists.
    If IsNothing(CurrentTaskService) OrElse (pCurrentOptions.RunningInPortableMode And SyncFoldersIsInstalled()) Then
      ToolStripCreateOrEditTask.Visible = False
      ToolStripButtonCreateOrEditTask.Visible = False
      ToolStripDeleteTask.Visible = False
      ToolStripSeparatorBeforeTasksOptions.Visible = False
      ToolStripSeparatorBeforeTasksButtons.Visible = False
      ScheduledTasksToolStripMenuItem.Visible = False
    End If

    ToolStripRuleCommands.Visible = False
    ToolStripSendMail.Visible = False

    ' Startup ends here. The panel width is captured after the form is shown, so it holds the
    ' laid-out value instead of a designer size.
    CurrentlyStartingForm = False

    PrevPanel2Width = SplitContainer2.Panel2.Width
    ' Runs last, once the task menu items have their final visibility.
    CheckIfScheduledTaskExists()
  End Sub

#End Region

#Region "Paint form"

  ''' <summary>
  ''' A Static flag makes the body run only on the first paint of the banner label. It then sets
  ''' double buffering, opens the rules tab, scrolls to the first rule and fills the recent-file
  ''' list.
  ''' </summary>
  Private Sub LabelSyncFoldersBanner_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles LabelSyncFoldersBanner.Paint

    Static FirsTime As Boolean = True
    If FirsTime Then
      SetControlDoubleBuffered(TabControl1)
      Rules.EnableDoubleBuffer()
      EnableDisableMainFormOptions(False)
      ComTabRules_Click(sender, e)
      ' The guard skips scrolling when no rules are loaded, which would otherwise index an empty
      ' list.
      If Rules.Items.Count > 0 Then
        Rules.Items(0).EnsureVisible()
      End If
      ShowRecentFileList()
      FirsTime = False
      ' From now on the Enter key triggers the scan tab button.
      AcceptButton = ComTabScan
    End If
  End Sub

#End Region

  ''' <summary>
  ''' The labels are reparented onto the banner picture box, so their position and drawing are
  ''' relative to it and its gradient.
  ''' </summary>
  Private Sub SetBannerControls()

    LabelSFVersionBanner.Parent = PicTureBoxTopBanner
    LabelSyncFoldersBanner.Parent = PicTureBoxTopBanner
    LNewVersion.Parent = PicTureBoxTopBanner
    MakeBannerPictureBoxGradient(PicTureBoxTopBanner)
  End Sub

#Disable Warning IDE0060 ' Remove unused parameter
  ''' <summary>
  ''' Acts only in background mode. The form closes only if CloseSyncFolders is True after
  ''' HandleBackgroundProcessEndActions returns.
  ''' </summary>
  Public Sub CloseSyncFoldersAfterBackgroundProcessing(ByVal NrFilesSynchronized As Int64, ByVal NrErrorsFound As Int64, ByVal NrConflictsFound As Int64, ByVal ProcessStopped As Boolean, ByVal SimulationMode As Boolean)
#Enable Warning IDE0060 ' Remove unused parameter

    If pCurrentOptions.BackGroundProcessing Then
      Dim CloseSyncFolders As Boolean = False
      HandleBackgroundProcessEndActions(NrFilesSynchronized, NrErrorsFound, NrConflictsFound, ProcessStopped, SimulationMode, CloseSyncFolders)
      If CloseSyncFolders Then
        Me.Close()
      End If
    End If
  End Sub

#Region "On closing form"

  ''' <summary>
  ''' The checks run in a fixed order. Running work blocks a foreground close, while background mode
  ''' stops the work and goes on. A running search always blocks. A rules file that refuses to close
  ''' cancels the close. Only then are sizes saved, the form hidden, help closed and a pending
  ''' update offered.
  ''' </summary>
  Private Sub MainForm_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

    If pCurrentlyProcessing Then
      If Not pCurrentOptions.BackGroundProcessing Then
        MessageBoxEx.MsgBoxEx(GetResourceString("Message0061"), MsgBoxStyle.Exclamation)
        e.Cancel = True
        Exit Sub
      Else
        ' In background mode, running work is stopped instead of blocking the close.
        FilesForm.StopProcessing()
      End If
    End If

    If pSearchProcessIsRunning Then
      MessageBoxEx.MsgBoxEx(GetResourceString("Message0061"), MsgBoxStyle.Exclamation)
      e.Cancel = True
      Exit Sub
    End If

    ' Other forms are unloaded before the rules file is closed.
    UnloadAllFormsExceptMainAndIcon()

    If Not pCurrentOptions.BackGroundProcessing Then
      ' A False result from CloseCurrentFile cancels the close, and the window sizes are then not
      ' saved.
      If Not CloseCurrentFile("", True) Then
        e.Cancel = True
        Exit Sub
      End If
      SaveFormSizeAndColumnHeaders()
    End If

    ' The form is hidden here. A later step that shows it again is detected below.
    Me.Visible = False

    If HelpFileOpenResult > 0 Then
      ' The handle is only used when it is positive; WM_CLOSE asks the help window to close.
      Dim HwndHelpWindow As Int32 = CInt(GetHwndHelpWindow())
      If HwndHelpWindow > 0 Then
        Win32API.SendMessage(HwndHelpWindow, WM_CLOSE, 0, 0)
      End If
    End If

    ' The update offer appears only when no install exit is already pending, the worker is idle, a
    ' new version was found, automatic checking is on, and the banner link has not been clicked.
    If (Not ExitJustBeforeNewInstallation) And _
        ((CheckForUpdateWorker IsNot Nothing) AndAlso _
        (Not CheckForUpdateWorker.IsBusy)) AndAlso _
        (NewVersionOfSyncFoldersIsAvailable And pCurrentOptions.CheckForUpdatesAutomatically And Not LNewVersion.LinkVisited) Then
      AskUserToCloseSyncFoldersAndStartInstallation(False)
    End If
    ' Visible was set to False above, so True here means the update prompt showed the form again.
    ' Closing is then cancelled.
    If Me.Visible Then
      e.Cancel = True
    End If
  End Sub

  ''' <summary>
  ''' Runs after the close can no longer be cancelled. Options are always saved, but a save failure
  ''' is only reported in foreground mode.
  ''' </summary>
  Private Sub MainForm_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed

    Dim ErrorMessage As String = ""
    If Not SaveOptions(pFileNameSyncOptions, pCurrentOptions, ErrorMessage) Then
      If Not pCurrentOptions.BackGroundProcessing Then MessageBoxEx.MsgBoxEx(ErrorMessage, MsgBoxStyle.Exclamation)
    End If
    ' When exiting for an update, the portable build or the upgrade installer is downloaded,
    ' depending on the run mode.
    If ExitJustBeforeNewInstallation Then
      Me.Hide()
      If pCurrentOptions.RunningInPortableMode Then
        DownloadLatestVersionOfSyncFolders(ClassCheckNewUpdate.DOWNLOAD_TYPE.DownloadLatestPortableVersionToDisk)
      Else
        DownloadLatestVersionOfSyncFolders(ClassCheckNewUpdate.DOWNLOAD_TYPE.DownloadLatestVersionToUpgradeSyncFolders)
      End If
    Else
      Try
        ' The setup files are deleted from the temp SyncFolders folder. The folder itself is
        ' removed only when nothing else is left in it.
        Dim SyncFoldersTempFolder As String = FolderWithSlash(System.IO.Path.GetTempPath) & "SyncFolders"
        If FolderExists(SyncFoldersTempFolder) Then
          DeleteNamedFile(FolderWithSlash(SyncFoldersTempFolder) & "setup.exe")
          DeleteNamedFile(FolderWithSlash(SyncFoldersTempFolder) & "SetupSyncFolders.msi")
          If ReadFolderData.FolderIsEmpty(SyncFoldersTempFolder) Then
            DeleteNamedFolder(SyncFoldersTempFolder)
          End If
        End If
      Catch ex As Exception
      End Try
    End If
    ' The exit code is 1 only for scan or synchronize start modes with collected errors. For
    ' example, StartScan with 3 errors gives 1, while Normal mode with errors still gives 0.
    Environment.ExitCode = 0
    If (StartMode = START_MODE.StartScan Or StartMode = START_MODE.StartSynchronization) AndAlso pFoundErrors.Count > 0 Then
      Environment.ExitCode = 1
    End If
  End Sub

#End Region

#Region "System tray"

  ''' <summary>
  ''' This handler has no Handles clause; the tray Exit item calls it.
  ''' </summary>
  Private Sub CloseSyncFolders_Click(sender As Object, e As EventArgs)
    Me.Close()
  End Sub

#Disable Warning IDE1006 ' Naming Styles
  Private Sub TrayIcon_MouseClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles TrayIcon.MouseClick
#Enable Warning IDE1006 ' Naming Styles
    ' Only the left button activates the window, for both single and double clicks.
    If e.Button = MouseButtons.Left Then
      ActivateSyncFolders(False)
    End If
  End Sub

  Private Sub TrayIcon_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TrayIcon.MouseDoubleClick
    If e.Button = MouseButtons.Left Then
      ActivateSyncFolders(False)
    End If
  End Sub

#Disable Warning IDE1006 ' Naming Styles
  Private Sub TrayIcon_BalloonTipClicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles TrayIcon.BalloonTipClicked
#Enable Warning IDE1006 ' Naming Styles
    ' The Tag says which balloon was shown. The completed update check sets "NewUpdateAvailable",
    ' and the Tag is cleared before acting on it.
    If Not IsNothing(TrayIcon.Tag) Then
      If TrayIcon.Tag.trim <> "" Then
        If TrayIcon.Tag = "NewUpdateAvailable" Then
          TrayIcon.Tag = ""
          ' The worker and version conditions are checked again, because they may have changed
          ' since the balloon appeared.
          If Not IsNothing(CheckForUpdateWorker) AndAlso Not CheckForUpdateWorker.IsBusy AndAlso (NewVersionOfSyncFoldersIsAvailable And pCurrentOptions.CheckForUpdatesAutomatically) Then
            AskUserToCloseSyncFoldersAndStartInstallation(True)
          End If
        ElseIf TrayIcon.Tag = "???" Then
        End If
      End If
    End If
  End Sub

  Private Sub SystemTrayOpen_Click(sender As Object, e As EventArgs) Handles SystemTrayOpen.Click
    ActivateSyncFolders(False)
  End Sub

#Disable Warning IDE1006 ' Naming Styles
  Private Sub SystemTrayStopCurrentProcess_Click(sender As Object, e As EventArgs) Handles SystemTrayStopCurrentProcess.Click
#Enable Warning IDE1006 ' Naming Styles
    FilesForm.StopProcessing()
  End Sub

#Disable Warning IDE1006 ' Naming Styles
  Private Sub SystemTrayExitProgram_Click(sender As Object, e As EventArgs) Handles SystemTrayExitProgram.Click
#Enable Warning IDE1006 ' Naming Styles
    ' Exit from the tray is ignored while processing runs or while the form is disabled.
    If (Not pCurrentlyProcessing) And Me.Enabled Then
      CloseSyncFolders_Click(sender, e)
    End If
  End Sub

#End Region

#Region "Main Form - Open save and close rules"

#Disable Warning IDE1006 ' Naming Styles
  Private Sub FileNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripFileNew.Click, NewFileHidden.Click
#Enable Warning IDE1006 ' Naming Styles

    ' Ignored while processing runs, like the other rule-file commands.
    If pCurrentlyProcessing Then Exit Sub

    SelectRulesTabPage()

    ' The current file must close first; a False result leaves the open file as it is.
    If CloseCurrentFile("") Then
      ' The first free name is chosen. For example, if "Sync Rules 1.rls" and "Sync Rules 2.rls"
      ' exist, the loop ends on "Sync Rules 3.rls".
      Dim Number As Int32 = 1
      Dim NewRuleFileNameAndPath As String = FolderWithSlash(CurrentPathFileNameRules) & "Sync Rules 1.rls"
      While FileExists(NewRuleFileNameAndPath)
        Number += 1
        NewRuleFileNameAndPath = FolderWithSlash(CurrentPathFileNameRules) & "Sync Rules " & Format(Number) & ".rls"
      End While
      Rules.UseItemBackColorsOfSyncFolders = True
      Rules.UseItemForeColorsOfSyncFolders = Rules.UseItemBackColorsOfSyncFolders
      SetFileVariables(NewRuleFileNameAndPath, True)

      ' An index of -1 opens the rule editor to add a new rule, the same value CreateNewRule_Click
      ' passes.
      ShowEditRuleFormToEditOrAddRule(-1)
    End If
    EnableDisableMainFormOptions(False)
  End Sub

#Disable Warning IDE1006 ' Naming Styles
  Private Sub FileOpen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripFileOpen.Click, OpenFileHidden.Click
#Enable Warning IDE1006 ' Naming Styles
    If pCurrentlyProcessing Then Exit Sub

    SelectRulesTabPage()
    ShowOpenDialogAndOpenRulesFile(False)
  End Sub

#Disable Warning IDE1006 ' Naming Styles
  Private Sub FileSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripFileSave.Click, SaveFileHidden.Click, ComSaveRules.Click
#Enable Warning IDE1006 ' Naming Styles

    If pCurrentlyProcessing Then Exit Sub

    SelectRulesTabPage()
    ' Saves in place only when a name is set and the file still exists; otherwise it falls back to
    ' Save As.
    If Len(CurrentFileNameRules) > 0 Then
      If FileExists(CurrentFileNameRules) Then
        SaveRulesFile(CurrentFileNameRules)
      Else
        FileSaveAs_Click(sender, e)
      End If
    Else
      FileSaveAs_Click(sender, e)
    End If
  End Sub

#Disable Warning IDE1006 ' Naming Styles
  Private Sub FileSaveAs_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripFileSaveAs.Click
#Enable Warning IDE1006 ' Naming Styles

    SelectRulesTabPage()
    SaveFileDialog.Title = GetResourceString("LabelSaveAs1")
    ' The dialog's own overwrite prompt is off, because the code below asks with only the bare
    ' file name.
    SaveFileDialog.OverwritePrompt = False
    SaveFileDialog.FileName = CurrentFileNameRules
    SaveFileDialog.InitialDirectory = CurrentPathFileNameRules
    SaveFileDialog.Filter = GetResourceString("LabelRulesFiles") & " (*.rls)|*.rls"

    Dim Answer As DialogResult = SaveFileDialog.ShowDialog()
    Me.Refresh()
    Try
      If Answer = DialogResult.OK And Len(SaveFileDialog.FileName) > 0 Then
        Dim SaveFile As Boolean = True
        If FileExists(SaveFileDialog.FileName) Then
          Dim Position As Int32 = LastSlashPosition(SaveFileDialog.FileName)
          ' Mid from one past the last slash keeps only the file name.
          Dim NameFileConfirm As String = Mid(SaveFileDialog.FileName, Position + 1, Len(SaveFileDialog.FileName))
          If MessageBoxEx.MsgBoxEx(GetResourceString("Question0001", NameFileConfirm), MsgBoxStyle.YesNo Or MsgBoxStyle.Question) <> MsgBoxResult.Yes Then
            SaveFile = False
          End If
        End If
        If SaveFile Then
          If Len(SaveFileDialog.FileName) >= 4 Then
            ' Mid starting at Len-3 takes the last four characters. For example, "C:\a\b.rls" has
            ' length 10, and Mid from 7 gives ".rls", so nothing is appended.
            If Mid(SaveFileDialog.FileName, Len(SaveFileDialog.FileName) - 3, Len(SaveFileDialog.FileName)) <> ".rls" Then
              SaveFileDialog.FileName = SaveFileDialog.FileName & ".rls"
            End If
          Else
            ' A name shorter than four characters cannot end in ".rls", so the extension is always
            ' appended.
            SaveFileDialog.FileName = SaveFileDialog.FileName & ".rls"
          End If
          SaveRulesFile(SaveFileDialog.FileName)
        End If
      End If
    Catch ex As Exception
      ' Any exception from the dialog or the save is reported in a message instead of being
      ' raised.
      MessageBoxEx.MsgBoxEx(GetResourceString("Message0054", MessageWithoutDot(ex.Message)), MsgBoxStyle.Exclamation)
    End Try
    EnableDisableMainFormOptions(False)
  End Sub

#Disable Warning IDE1006 ' Naming Styles
  Private Sub FileClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripFileClose.Click
#Enable Warning IDE1006 ' Naming Styles
    CloseCurrentFile("")
    EnableDisableMainFormOptions(False)
  End Sub

#Disable Warning IDE1006 ' Naming Styles
  Private Sub ImportRules_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripImportRules.Click
#Enable Warning IDE1006 ' Naming Styles
    ShowOpenDialogAndOpenRulesFile(True)
  End Sub

#Disable Warning IDE1006 ' Naming Styles
  Private Sub SendMail_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripSendMail.Click
#Enable Warning IDE1006 ' Naming Styles
    Me.Refresh()
    MailRulesFile()
  End Sub

#Disable Warning IDE1006 ' Naming Styles
  Private Sub RecentFile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripRecentFile1.Click, ToolStripRecentFile2.Click, ToolStripRecentFile3.Click, ToolStripRecentFile4.Click, ToolStripRecentFile5.Click, ToolStripRecentFile6.Click, ToolStripRecentFile7.Click, ToolStripRecentFile8.Click, ToolStripRecentFile9.Click
#Enable Warning IDE1006 ' Naming Styles
    Me.Refresh()
    ' The index is the second character of the item's text. For example, "&3 rules.rls" gives 3. A
    ' non-digit character gives 0 through Val.
    Dim FileIndex As Int32 = CInt(Val(Mid(sender.ToString, 2, 1)))
    If FileExists(pCurrentOptions.RecentFiles(FileIndex)) Then
      If CloseCurrentFile(pCurrentOptions.RecentFiles(FileIndex)) Then
        Dim AnyRuleImported As Boolean
        If OpenRulesFile(pCurrentOptions.RecentFiles(FileIndex), False, True, True, AnyRuleImported) Then
        End If
      End If
    Else
      ' A missing file can be removed from the recent list; answering No keeps it.
      If MessageBoxEx.MsgBoxEx(GetResourceString("Message0019", pCurrentOptions.RecentFiles(FileIndex)), MsgBoxStyle.YesNo Or MsgBoxStyle.Question) = MsgBoxResult.Yes Then
        RemoveFileFromRecentFileList(FileIndex)
      End If
    End If
    EnableDisableMainFormOptions(False)
  End Sub

#End Region

#Region "Main Form - Rules"

#Disable Warning IDE1006 ' Naming Styles
  Private Sub CreateNewRule_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripCreateRule.Click, CreateRuleHidden.Click
#Enable Warning IDE1006 ' Naming Styles

    If pCurrentlyProcessing Then Exit Sub

    ShowEditRuleFormToEditOrAddRule(-1)
  End Sub

#Disable Warning IDE1006 ' Naming Styles
  Private Sub ComEditRule_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripEditRule.Click, EditRulehidden.Click
#Enable Warning IDE1006 ' Naming Styles

    If pCurrentlyProcessing Then Exit Sub

    ' Only a non-negative index is edited, so nothing happens unless GetUniqueSelectedRule returns
    ' one.
    Dim RuleToEdit As Int32 = GetUniqueSelectedRule()
    If RuleToEdit >= 0 Then
      ShowEditRuleFormToEditOrAddRule(RuleToEdit)
    End If
  End Sub

#Disable Warning IDE1006 ' Naming Styles
  Private Sub CopyRule_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripCopyRule.Click, RightMouseCopyRule.Click, CopyRulehidden.Click
#Enable Warning IDE1006 ' Naming Styles

    If pCurrentlyProcessing Then Exit Sub

    Dim RuleToCopy As Int32 = GetUniqueSelectedRule()
    If RuleToCopy >= 0 Then
      ShowEditRuleFormToEditOrAddRule(RuleToCopy, True)
    End If
  End Sub

#Disable Warning IDE1006 ' Naming Styles
  Private Sub ComDeleteRule_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripDeleteRule.Click, RightMouseDeleteRule.Click
#Enable Warning IDE1006 ' Naming Styles

    Dim RuleToDelete As Int32 = GetUniqueSelectedRule()
    ' A single selection asks for confirmation only when QuestionOnDelete is 1. Otherwise, more
    ' than one selection always asks with the count.
    If RuleToDelete >= 0 Then
      If SyncOptions.pCurrentOptions.QuestionOnDelete = 1 Then
        If MessageBoxEx.MsgBoxEx(GetResourceString("Question0006", Rules.Items(RuleToDelete).SubItems(1).Text), MsgBoxStyle.YesNo Or MsgBoxStyle.Question) <> MsgBoxResult.Yes Then
          Exit Sub
        End If
      End If
    Else
      If Rules.SelectedIndices.Count > 1 Then
        If MessageBoxEx.MsgBoxEx(GetResourceString("Question0006a", CStr(Rules.SelectedIndices.Count)), MsgBoxStyle.YesNo Or MsgBoxStyle.Question) <> MsgBoxResult.Yes Then
          Exit Sub
        End If
      End If
    End If

    ' The rules are recorded in the change list before any item is removed.
    AddRulesToChangeList(True)

    ' The lowest removed index is tracked, starting above every index. For example, with 6 rules
    ' and indices 1 and 3 selected, index 1 is removed, then the former 3 (now 2) is removed. Four
    ' rules remain, and index 1, the rule after the first deleted one, becomes selected.
    Dim PossibleNextRuletoSelect As Int32 = Rules.Items.Count + 1
    While Rules.SelectedIndices.Count > 0
      RuleToDelete = Rules.SelectedIndices(0)
      Rules.Items(RuleToDelete).Remove()
      If RuleToDelete < PossibleNextRuletoSelect Then
        PossibleNextRuletoSelect = RuleToDelete
      End If
    End While
    If PossibleNextRuletoSelect < Rules.Items.Count Then
      Rules.Items(PossibleNextRuletoSelect).Selected = True
      Rules.Items(PossibleNextRuletoSelect).Focused = True
    Else
      If Rules.Items.Count > 0 Then
        Rules.Items(Rules.Items.Count - 1).Selected = True
        Rules.Items(Rules.Items.Count - 1).Focused = True
      End If
    End If
    HandleChangesDoneProperties()
    EnableDisableMainFormOptions(False)
  End Sub

#Disable Warning IDE1006 ' Naming Styles
  Private Sub ComMoveUp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMoveRuleUp.Click, RightMouseMoveRuleUp.Click
#Enable Warning IDE1006 ' Naming Styles
    Dim RuleToSwap As Int32 = GetUniqueSelectedRule()
    ' The bounds of both indices, including a negative one when no single rule is selected, are
    ' left to SwapRule.
    SwapRule(RuleToSwap, RuleToSwap - 1)
  End Sub

#Disable Warning IDE1006 ' Naming Styles
  Private Sub ComMoveDown_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMoveRuleDown.Click, RightMouseMoveRuleDown.Click
#Enable Warning IDE1006 ' Naming Styles
    Dim RuleToSwap As Int32 = GetUniqueSelectedRule()
    SwapRule(RuleToSwap, RuleToSwap + 1)
  End Sub

#Disable Warning IDE1006 ' Naming Styles
  Private Sub RightMouseInExcludeRule_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RightMouseIncludeRule.Click, RightMouseExcludeRule.Click
#Enable Warning IDE1006 ' Naming Styles
    ' The include and exclude menu items share this handler, and both flip the check state.
    Dim SelectedRule As Int32 = GetUniqueSelectedRule()
    If SelectedRule >= 0 Then
      Rules.Items(SelectedRule).Checked = Not (Rules.Items(SelectedRule).Checked)
    End If
  End Sub

#End Region

#Region "Help"

#Disable Warning IDE1006 ' Naming Styles
  Private Sub SyncFoldersHelp_Click(sender As Object, e As EventArgs) Handles ToolStripSplitButtonHelp.ButtonClick, HelpToolStripMenuItem.Click, HelpHidden.Click
#Enable Warning IDE1006 ' Naming Styles
    StartSyncFoldersHelp()
  End Sub

  Private Sub DonateToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DonateToolStripMenuItem.Click
    ' An empty verb opens the address with its default handler; 1 is SW_SHOWNORMAL.
    Win32API.ShellExecute(IntPtr.Zero, "", pCurrentOptions.WebAddressDonate, "", "", 1)
  End Sub

#End Region

#Region "Check For Update Of SyncFolders"

  ''' <summary>
  ''' Set on each call and read when the worker completes, to choose between a dialog and a balloon.
  ''' </summary>
  Private CheckForNewUpdateStartedManuallyByUser As Boolean

  Private Sub CheckForUpdateOfSyncFolders(ByVal StartedManuallyByUser As Boolean)

    ' The flag is overwritten even when a check is already running and no new one starts.
    CheckForNewUpdateStartedManuallyByUser = StartedManuallyByUser
    If Not CheckForUpdateWorker.IsBusy Then
      ' Both update menu items stay disabled until RunWorkerCompleted enables them again.
      CheckForUpdatesToolStripMenuItem.Enabled = False
      DownloadSyncFoldersToolStripMenuItem.Enabled = False
      CheckForUpdateWorker.RunWorkerAsync()
    End If
  End Sub

  ''' <summary>
  ''' Runs on a worker thread and touches no controls. The result reaches the UI thread through
  ''' e.Result.
  ''' </summary>
  Private Sub CheckForUpdateWorker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles CheckForUpdateWorker.DoWork

    ' Execute some work in this event handler on a separate thread.
    Dim CheckForUpdateResults As New ClassCheckNewUpdate
    CheckForUpdateResults.CheckIfNewVersionIsAvailable()
    e.Result = CheckForUpdateResults
  End Sub

  Private Sub CheckForUpdateWorker_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles CheckForUpdateWorker.RunWorkerCompleted

    Dim CheckForUpdateResults As ClassCheckNewUpdate = CType(e.Result, ClassCheckNewUpdate)
    NewVersionOfSyncFoldersIsAvailable = CheckForUpdateResults.NewVersionIsAvialable
    ' Only non-empty values replace stored options, so a check that returns nothing keeps the
    ' previous values.
    If CheckForUpdateResults.UrlVersionInformationLocation1 <> "" Then
      pCurrentOptions.UrlVersionInformationLocation1 = CheckForUpdateResults.UrlVersionInformationLocation1
    End If
    If CheckForUpdateResults.UrlVersionInformationLocation2 <> "" Then
      pCurrentOptions.UrlVersionInformationLocation2 = CheckForUpdateResults.UrlVersionInformationLocation2
    End If
    If CheckForUpdateResults.UrlVersionInformationLocation3 <> "" Then
      pCurrentOptions.UrlVersionInformationLocation3 = CheckForUpdateResults.UrlVersionInformationLocation3
    End If
    If CheckForUpdateResults.MailAddress <> "" Then
      pCurrentOptions.MailAddress = CheckForUpdateResults.MailAddress
    End If
    If CheckForUpdateResults.WebAddressHomePage <> "" Then
      pCurrentOptions.WebAddressHomePage = CheckForUpdateResults.WebAddressHomePage
    End If
    If CheckForUpdateResults.WebAddressDonate <> "" Then
      pCurrentOptions.WebAddressDonate = CheckForUpdateResults.WebAddressDonate
    End If
    If CheckForUpdateResults.WebAddressChangeLog <> "" Then
      pCurrentOptions.WebAddressChangeLog = CheckForUpdateResults.WebAddressChangeLog
    End If
    If pCurrentOptions.CheckForUpdatesAutomatically Or CheckForNewUpdateStartedManuallyByUser Then
      LNewVersion.Visible = NewVersionOfSyncFoldersIsAvailable
      ' Resetting LinkVisited lets the closing handler offer the update again.
      LNewVersion.LinkVisited = False
    Else
      LNewVersion.Visible = False
    End If
    If CheckForNewUpdateStartedManuallyByUser Then
      If NewVersionOfSyncFoldersIsAvailable Then
        AskUserToCloseSyncFoldersAndStartInstallation(True)
      ElseIf Len(CheckForUpdateResults.Resultmessage) > 0 Then
        MessageBoxEx.MsgBoxEx(CheckForUpdateResults.Resultmessage, MsgBoxStyle.Exclamation)
      End If
    Else
      ' An automatic result in foreground mode shows a 15-second balloon. Its Tag routes a click
      ' to the install prompt.
      If (Not pCurrentOptions.BackGroundProcessing) AndAlso (NewVersionOfSyncFoldersIsAvailable And pCurrentOptions.CheckForUpdatesAutomatically) Then
        TrayIcon.Tag = "NewUpdateAvailable"
        TrayIcon.ShowBalloonTip(15000, "SyncFolders", GetResourceString("LabelNewVersionAvailable") & vbCr & GetResourceString("Message0198"), ToolTipIcon.None)
      End If
    End If
    CheckForUpdatesToolStripMenuItem.Enabled = True
    DownloadSyncFoldersToolStripMenuItem.Enabled = True
  End Sub

#End Region

#Region "Main Form - Other"

#Disable Warning IDE1006 ' Naming Styles
  Private Sub RightMouseExploreSourceFolder_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RightMouseExploreSourceFolder.Click
#Enable Warning IDE1006 ' Naming Styles
    Dim RuleToExplore As Int32 = GetUniqueSelectedRule()
    If RuleToExplore >= 0 Then
      Me.Refresh()
      ' Sub-item 3 holds the folder opened for the source command, and sub-item 5 the one for the
      ' target command.
      OpenExplorer(Rules.Items(RuleToExplore).SubItems(3).Text)
    End If
  End Sub

#Disable Warning IDE1006 ' Naming Styles
  Private Sub RightMouseExploreTargetFolder_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RightMouseExploreTargetFolder.Click
#Enable Warning IDE1006 ' Naming Styles
    Dim RuleToExplore As Int32 = GetUniqueSelectedRule()
    If RuleToExplore >= 0 Then
      Me.Refresh()
      OpenExplorer(Rules.Items(RuleToExplore).SubItems(5).Text)
    End If
  End Sub

#Disable Warning IDE1006 ' Naming Styles
  Private Sub LNewVersion_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LNewVersion.LinkClicked
#Enable Warning IDE1006 ' Naming Styles
    ' Marking the link visited stops FormClosing from offering the update a second time.
    LNewVersion.LinkVisited = True
    AskUserToCloseSyncFoldersAndStartInstallation(True)
  End Sub

#Disable Warning IDE1006 ' Naming Styles
  Private Sub Options_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStripSplitButtonSettings.ButtonClick, SettingsToolStripMenuItem.Click
#Enable Warning IDE1006 ' Naming Styles
    ' This is computed before the dialog opens, so the label is still compared in the old
    ' language.
    Dim SearchingDone As Boolean = (LFilesSynchronized.Text = GetResourceString("LabelFilesToSync"))
    If Not (pSearchProcessIsRunning Or pCurrentlyProcessing) Then
      ' Only a language change refreshes the labels of this form and the other forms.
      If SettingsForm.ShowDialog = DialogResult.OK AndAlso SettingsForm.LanguageHasChanged Then
        SetLanguageDependentData(SearchingDone, True)
        FilesForm.SetLanguageDependentLabels(True)
        FilesForm.Refresh()
        FindFilesFoldersForm.SetLanguageDependentLabels()
        ErrorsForm.SetLanguageDependentLabels()
      End If
      EnableDisableMainFormOptions(False)
    End If
  End Sub

#End Region

#Region "Main Form - Sort rules"

  Private Sub Rules_ColumnClick(sender As Object, e As ColumnClickEventArgs) Handles Rules.ColumnClick

    ' Column 0 never sorts.
    If e.Column = 0 Then Exit Sub

    ' Clicking the same column again toggles the order; a new column starts ascending. For
    ' example, clicking column 2 twice gives descending, and then clicking column 3 gives
    ' ascending.
    If LastClickedColumn = e.Column Then
      If LastSortingOrder = System.Windows.Forms.SortOrder.Ascending Then
        LastSortingOrder = System.Windows.Forms.SortOrder.Descending
      Else
        LastSortingOrder = System.Windows.Forms.SortOrder.Ascending
      End If
    Else
      LastSortingOrder = System.Windows.Forms.SortOrder.Ascending
    End If
    Rules.ListViewItemSorter = New SortOrder(e.Column, LastSortingOrder)
    SystemImageListManager.SetColumnHeaderImage(Rules, e.Column, LastSortingOrder)
    ' After sorting, the single selected rule is focused and scrolled into view.
    Dim RuleToEnsureVisible As Int32 = GetUniqueSelectedRule()
    If RuleToEnsureVisible >= 0 Then
      Rules.Items(RuleToEnsureVisible).Focused = True
      Rules.EnsureVisible(RuleToEnsureVisible)
    End If
    LastClickedColumn = e.Column
    EnableDisableMainFormOptions(False)
  End Sub

#End Region


End Class

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region "Start-up"

    ''' <summary>
    ''' Reads the command line: a rules file to open, and /scan or /synchronize to start on it at
    ''' once (StartMode). Without a rules file the most recent one is opened, except in background
    ''' processing. The undo list then starts from the rules that are shown. A background run has
    ''' nobody to show a message to: a rules file that does not exist is an error of the run, and
    ''' goes into the log.
    ''' </summary>
    Private Sub ReadCommandLineAndStartupActions()
        Dim RulesFileName As String = ""
        Dim AnyRuleImported As Boolean
        For Each Argument As String In My.Application.CommandLineArgs
            Select Case Argument.ToLower
                Case "/scan" : StartMode = START_MODE.StartScan
                Case "/synchronize" : StartMode = START_MODE.StartSynchronization
                Case "/background", "/second_start_as_administrator" ' read by MyApplication
                Case Else : RulesFileName = Argument
            End Select
        Next
        If RulesFileName > "" AndAlso pCurrentOptions.BackGroundProcessing AndAlso Not FileExists(ExpandFileOrPath(RulesFileName)) Then
            Dim Message As String = GetResourceString("Message0062", RulesFileName)
            AddErrorMessage("", Message)
            WriteInFrontOfLogFile(Message)
        ElseIf RulesFileName > "" Then
            OpenRulesFile(RulesFileName, False, Not pCurrentOptions.BackGroundProcessing, False, AnyRuleImported)
        ElseIf Not pCurrentOptions.BackGroundProcessing AndAlso FileExists(pCurrentOptions.RecentFiles(1)) Then
            OpenRulesFile(pCurrentOptions.RecentFiles(1), False, False, False, AnyRuleImported)
        End If
        If AllChanges.Count = 0 Then AddRulesToChangeList(False)
        EnableDisableUndoRedoButtons()
    End Sub

    ''' <summary>
    ''' Puts Message with the time in front of the log file, where the newest entries are, while
    ''' logging is on. A log that cannot be written is left as it is.
    ''' </summary>
    Private Sub WriteInFrontOfLogFile(ByVal Message As String)
        If pCurrentOptions.LoggingEnabled <> ActiveStatus.Enabled Then Exit Sub
        Dim LogFileName As String = CurrentLogFileName()
        Try
            Dim OldLog As String = ""
            If FileExists(LogFileName) Then OldLog = IO.File.ReadAllText(LogFileName)
            IO.File.WriteAllText(LogFileName, Date.Now & vbTab & Message & vbCrLf & OldLog)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Restores the window position and size and the widths of the rules columns kept in the
    ''' options. A saved height of 0 means nothing was saved; the window then opens centred at its
    ''' minimum size. Column 0 always has the width of its check box.
    ''' </summary>
    Private Sub SetFormSizeAndColumnHeaders()
        If pCurrentOptions.MainFormHeight > 0 Then
            Me.StartPosition = FormStartPosition.Manual
            Me.Top = pCurrentOptions.MainFormTop
            Me.Left = pCurrentOptions.MainFormLeft
            Me.Width = pCurrentOptions.MainFormWidth
            Me.Height = pCurrentOptions.MainFormHeight
            MakeSureWindowIsCompletelyVisibleOnScreen(Me)
        Else
            Me.StartPosition = FormStartPosition.CenterScreen
        End If
        For Index As Integer = 0 To Math.Min(pCurrentOptions.ColumnHeaderWidthRules.Length, Rules.Columns.Count) - 1
            Rules.Columns(Index).Width = pCurrentOptions.ColumnHeaderWidthRules(Index)
        Next
        Rules.Columns(0).Width = CheckBoxColumnWidth()
    End Sub

    ''' <summary>
    ''' Keeps the window bounds and the widths of all rules columns in the options, which are saved
    ''' when the program ends. Only the normal, visible window counts, so a minimized or maximized
    ''' size never replaces the remembered one.
    ''' </summary>
    Private Sub SaveFormSizeAndColumnHeaders()
        If pCurrentOptions.BackGroundProcessing Or Me.WindowState <> FormWindowState.Normal Or Not Me.Visible Then Exit Sub
        pCurrentOptions.MainFormTop = Me.Top
        pCurrentOptions.MainFormLeft = Me.Left
        pCurrentOptions.MainFormWidth = Me.Width
        pCurrentOptions.MainFormHeight = Me.Height
        Dim ColumnWidths(Rules.Columns.Count - 1) As Int32
        For Index As Integer = 0 To Rules.Columns.Count - 1
            ColumnWidths(Index) = Rules.Columns(Index).Width
        Next
        pCurrentOptions.ColumnHeaderWidthRules = ColumnWidths
    End Sub

#End Region

#Region "Layout"

    ''' <summary>
    ''' The tab control sizes its pages and tabs only once it has a window handle. On Windows the
    ''' first GetTabRect in DetermineSizeAndLocationOfMainFormControls creates it; Mono's does not,
    ''' so the handle is made here, with the form's own, before that layout is computed.
    ''' </summary>
    Private Sub MainForm_HandleCreated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.HandleCreated
        Dim TabControlHandle As IntPtr = TabControl1.Handle
    End Sub

    ''' <summary>
    ''' The settings tool strip draws a border line along its bottom and right edge. Two thin picture
    ''' boxes in the tool strip's colour are laid over these lines; they follow the tool strip when
    ''' this is called again after it has moved.
    ''' </summary>
    Private Sub PaintSomePictureBoxesToHideToolStripBorder()
        If IsNothing(PictureBoxBottomBorder) Then
            PictureBoxBottomBorder = New PictureBox
            PictureBoxRightBorder = New PictureBox
            ToolStripSettings.Parent.Controls.Add(PictureBoxBottomBorder)
            ToolStripSettings.Parent.Controls.Add(PictureBoxRightBorder)
        End If
        PictureBoxBottomBorder.BackColor = ToolStripSettings.BackColor
        PictureBoxRightBorder.BackColor = ToolStripSettings.BackColor
        PictureBoxBottomBorder.Bounds = New Rectangle(ToolStripSettings.Left, ToolStripSettings.Bottom - 1, ToolStripSettings.Width, 1)
        PictureBoxRightBorder.Bounds = New Rectangle(ToolStripSettings.Right - 1, ToolStripSettings.Top, 1, ToolStripSettings.Height)
        PictureBoxBottomBorder.BringToFront()
        PictureBoxRightBorder.BringToFront()
    End Sub

    ''' <summary>
    ''' Docking and anchors size the tab control, the rules and the buttons. The controls that
    ''' DetermineSizeAndLocationOfMainFormControls places at the right side are placed here again
    ''' in the same way. Nothing is done before the window handle exists or while minimized.
    ''' </summary>
    Private Sub MainForm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        If Not Me.IsHandleCreated OrElse Me.WindowState = FormWindowState.Minimized Then Exit Sub
        ToolStripSettings.Location = New Point(TabControl1.Right - ToolStripSplitButtonSettings.Width - 1 - ToolStripSplitButtonHelp.Width - 1, ToolStripSettings.Location.Y)
        ProgressIndicatorImage.Location = New Point(ToolStripSettings.Location.X - ProgressIndicatorImage.Width - 6, ToolStripSettings.Location.Y + 4)
        LabelSFVersionBanner.Location = New Point(PicTureBoxTopBanner.Width - LabelSFVersionBanner.Width - 7, LabelSFVersionBanner.Location.Y)
        PaintSomePictureBoxesToHideToolStripBorder()
    End Sub

    Private Sub MessageFrame_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MessageFrame.Resize
        DetermineMaxLabelSizeOfProgressMessage()
    End Sub

    ''' <summary>
    ''' The columns of the rules are fitted to a new width once the resizing has paused for one tick
    ''' of RulesSizeHasChangedTimer, not at every step. Start-up is left out: MainForm_Shown records
    ''' the width that the restored columns belong to.
    ''' </summary>
    Private Sub SplitContainer2_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles SplitContainer2.Resize
        If CurrentlyStartingForm OrElse Me.WindowState = FormWindowState.Minimized Then Exit Sub
        RulesSizeHasChangedTimer.Stop()
        RulesSizeHasChangedTimer.Start()
    End Sub

    ''' <summary>
    ''' Shares the change of width since the last fit among the description, source folder and
    ''' target folder columns, in proportion to their widths. For example, widths 100, 200 and 100
    ''' and 40 px more give 110, 220 and 110. No column gets narrower than
    ''' MinimumVisibleColumnWidth.
    ''' </summary>
    Private Sub RulesSizeHasChangedTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles RulesSizeHasChangedTimer.Tick
        RulesSizeHasChangedTimer.Stop()
        Dim WidthChange As Integer = SplitContainer2.Panel2.Width - PrevPanel2Width
        Dim ColumnsToFit() As Integer = {2, 3, 5}
        Dim TotalWidth As Integer = 0
        If WidthChange = 0 Then Exit Sub
        For Each Index As Integer In ColumnsToFit
            TotalWidth += Rules.Columns(Index).Width
        Next
        Rules.BeginUpdate()
        For Each Index As Integer In ColumnsToFit
            Rules.Columns(Index).Width = Math.Max(MinimumVisibleColumnWidth, Rules.Columns(Index).Width + CInt(WidthChange * Rules.Columns(Index).Width / Math.Max(TotalWidth, 1)))
        Next
        Rules.EndUpdate()
        PrevPanel2Width = SplitContainer2.Panel2.Width
    End Sub

#End Region

#Region "Tabs and buttons"

    Private Sub SelectRulesTabPage()
        TabControl1.SelectedTab = TabPageRules
    End Sub

    Private Sub ComTabRules_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        SelectRulesTabPage()
        Rules.Focus()
    End Sub

    ''' <summary>
    ''' Enter starts a scan from either tab, and the rules take the focus on their tab.
    ''' </summary>
    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged
        If TabControl1.SelectedTab Is TabPageRules Then
            AcceptButton = ComTabScan
            Rules.Focus()
        Else
            AcceptButton = ComTabScanCopy
        End If
    End Sub

    ''' <summary>
    ''' Sets the captions of the Scan and Synchronize buttons on both tabs. While a run goes on,
    ''' the button of its kind reads Stop. The tooltips name the keyboard shortcuts of
    ''' HandleGenericKeyDownEvent.
    ''' </summary>
    Private Sub SetLabelsAndTooltipsForScanAndSyncButtions()
        Dim ScanLabel As String = GetResourceString("LabelScan")
        Dim SyncLabel As String = GetResourceString("LabelSynchronize")
        Dim ScanToolTip As String = ScanLabel & " (Ctrl+Shift+R)"
        Dim SyncToolTip As String = SyncLabel & " (Ctrl+Shift+Y)"
        If pCurrentlyProcessing Then
            If CurrentSimulateOnly Then
                ScanLabel = GetResourceString("LabelStop")
                ScanToolTip = GetResourceString("LabelStopCurrentProcess")
            Else
                SyncLabel = GetResourceString("LabelStop")
                SyncToolTip = GetResourceString("LabelStopCurrentProcess")
            End If
        End If
        ComTabScan.Text = ScanLabel
        ComTabScanCopy.Text = ScanLabel
        ComTabSynchronize.Text = SyncLabel
        ComTabSynchronizeCopy.Text = SyncLabel
        ToolTipForButtons.SetToolTip(ComTabScan, ScanToolTip)
        ToolTipForButtons.SetToolTip(ComTabScanCopy, ScanToolTip)
        ToolTipForButtons.SetToolTip(ComTabSynchronize, SyncToolTip)
        ToolTipForButtons.SetToolTip(ComTabSynchronizeCopy, SyncToolTip)
    End Sub

    ''' <summary>
    ''' Enables the options of the main window for its state. While a run goes on, only the button
    ''' of the running kind (Stop) is active; otherwise Scan and Synchronize need rules, and the rule
    ''' options need a selection: one rule to edit, copy, move, include, exclude or explore, any to
    ''' delete, swap or colour. Details can be shown once a run has started (the progress image is
    ''' then visible). ProcessCancelled is True right after a stopped run; the options are then set
    ''' as after any other.
    ''' </summary>
    Public Sub EnableDisableMainFormOptions(ByVal ProcessCancelled As Boolean)
        Dim NotProcessing As Boolean = Not pCurrentlyProcessing
        Dim RulesExist As Boolean = Rules.Items.Count > 0
        Dim AnyRuleSelected As Boolean = NotProcessing And Rules.SelectedIndices.Count > 0
        Dim OneRuleSelected As Boolean = NotProcessing And Rules.SelectedIndices.Count = 1
        Dim SelectedIndex As Integer = -1
        If OneRuleSelected Then SelectedIndex = Rules.SelectedIndices(0)

        ComTabScan.Enabled = (NotProcessing And RulesExist) Or (pCurrentlyProcessing And CurrentSimulateOnly)
        ComTabScanCopy.Enabled = ComTabScan.Enabled
        ComTabSynchronize.Enabled = (NotProcessing And RulesExist) Or (pCurrentlyProcessing And Not CurrentSimulateOnly)
        ComTabSynchronizeCopy.Enabled = ComTabSynchronize.Enabled
        SetLabelsAndTooltipsForScanAndSyncButtions()
        ComDetails.Enabled = ProgressIndicatorImage.Visible

        ToolStripDropDownRules.Enabled = NotProcessing
        ComSaveRules.Enabled = NotProcessing
        ToolStripCreateRule.Enabled = NotProcessing
        ToolStripEditRule.Enabled = OneRuleSelected
        ToolStripCopyRule.Enabled = OneRuleSelected
        ToolStripDeleteRule.Enabled = AnyRuleSelected
        ToolStripMoveRuleUp.Enabled = OneRuleSelected And SelectedIndex > 0
        ToolStripMoveRuleDown.Enabled = OneRuleSelected And SelectedIndex < Rules.Items.Count - 1
        ToolStripRenumberRules.Enabled = NotProcessing And RulesExist
        ToolStripSelectAllRules.Enabled = NotProcessing And RulesExist
        ToolStripDeselectAllRules.Enabled = NotProcessing And RulesExist
        ToolStripSwapFolders.Enabled = AnyRuleSelected
        ToolStripRuleColoring.Enabled = AnyRuleSelected
        EnableDisableUndoRedoButtons()
        ToolStripUndo.Enabled = ToolStripUndo.Enabled And NotProcessing
        ToolStripRedo.Enabled = ToolStripRedo.Enabled And NotProcessing

        RightMouseEditRule.Enabled = OneRuleSelected
        RightMouseCopyRule.Enabled = OneRuleSelected
        RightMouseDeleteRule.Enabled = AnyRuleSelected
        RightMouseMoveRuleUp.Enabled = ToolStripMoveRuleUp.Enabled
        RightMouseMoveRuleDown.Enabled = ToolStripMoveRuleDown.Enabled
        RightMouseIncludeRule.Enabled = OneRuleSelected AndAlso Not Rules.Items(SelectedIndex).Checked
        RightMouseExcludeRule.Enabled = OneRuleSelected AndAlso Rules.Items(SelectedIndex).Checked
        RightMouseExploreSourceFolder.Enabled = OneRuleSelected
        RightMouseExploreTargetFolder.Enabled = OneRuleSelected
    End Sub

    ''' <summary>
    ''' The context menu of the rules offers its options for the rules selected when it opens.
    ''' </summary>
    Private Sub RightMouseClickRules_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles RightMouseClickRules.Opening
        EnableDisableMainFormOptions(False)
    End Sub

#End Region

#Region "Window"

    ''' <summary>
    ''' Shows the window restored and active. BringWindowToFront also lifts it above the window of
    ''' another program, as when a second start of SyncFolders asks for it. During background
    ''' processing the window stays hidden (SetVisibleCore).
    ''' </summary>
    Private Sub ActivateSyncFolders(ByVal BringWindowToFront As Boolean)
        If Me.WindowState = FormWindowState.Minimized Then Me.WindowState = FormWindowState.Normal
        Me.Activate()
        If BringWindowToFront Then ShowWindowToUser(CInt(Me.Handle))
    End Sub

    ''' <summary>
    ''' Closes every other open window of the program before the main window closes. The tray icon
    ''' belongs to the main window and goes with it.
    ''' </summary>
    Private Sub UnloadAllFormsExceptMainAndIcon()
        For Index As Integer = Application.OpenForms.Count - 1 To 0 Step -1
            If Application.OpenForms(Index) IsNot Me Then Application.OpenForms(Index).Close()
        Next
    End Sub

#End Region

End Class

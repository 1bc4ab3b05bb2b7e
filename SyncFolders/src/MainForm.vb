Imports Microsoft.Win32.TaskScheduler

Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    Private WithEvents MainFormSubClassing As SubClassing
    Private WithEvents TaskbarNotifier1 As TaskBarNotifier
    Private WithEvents NewUpdateAvailableNotifier1 As TaskBarNotifier

    Private WithEvents CheckForUpdateWorker As System.ComponentModel.BackgroundWorker
    Private WithEvents ScheduledTaskExistsWorker As System.ComponentModel.BackgroundWorker


    ''' <summary>
    ''' Puts translated text on every label, menu and button of the main window, then resizes and
    ''' moves the controls whose width depends on that text. Always ends by recomputing the
    ''' processing tab layout.
    ''' </summary>
    Private Sub SetLanguageDependentData(ByVal CurrentSimulateOnly As Boolean, ByVal CausedByLanguageSwitch As Boolean)
        ' The settings for the left tab
        Rules.Columns(1).Text = GetResourceString("LabelRule")
        Rules.Columns(2).Text = GetResourceString("LabelDescription")
        Rules.Columns(3).Text = GetResourceString("LabelSourceFolder")
        Rules.Columns(5).Text = GetResourceString("LabelTargetFolder")
        ComSaveRules.Text = GetResourceString("LabelSaveRules")
        ToolTipForButtons.SetToolTip(ComSaveRules, GetResourceString("ToolTipSaveRules"))
        ToolTipForButtons.SetToolTip(ComDetails, GetResourceString("ToolTipShowDetails"))
        ToolTipForButtons.SetToolTip(ComErrors, GetResourceString("ToolTipShowErrors"))
        ComDetails.Text = GetResourceString("LabelDetails")
        ComErrors.Text = GetResourceString("LabelErrors")
        ' Set the labels and tooltips of the action buttons "Scan", "Synchronize", and "Stop" depending on the language
        SetLabelsAndTooltipsForScanAndSyncButtions()

        ' Adapt width of buttons to the length of their labels
        Dim MaximumButtonWidth As Integer = DefaultButtonWidth
        ' All six labels are measured with ComTabScan's font, so the buttons share one width that
        ' never drops below DefaultButtonWidth.
        MaximumButtonWidth = Math.Max(TextRenderer.MeasureText(GetResourceString("LabelScan"), ComTabScan.Font).Width, MaximumButtonWidth)
        MaximumButtonWidth = Math.Max(TextRenderer.MeasureText(GetResourceString("LabelSynchronize"), ComTabScan.Font).Width, MaximumButtonWidth)
        MaximumButtonWidth = Math.Max(TextRenderer.MeasureText(GetResourceString("LabelStop"), ComTabScan.Font).Width, MaximumButtonWidth)
        MaximumButtonWidth = Math.Max(TextRenderer.MeasureText(GetResourceString("LabelSaveRules"), ComTabScan.Font).Width, MaximumButtonWidth)
        MaximumButtonWidth = Math.Max(TextRenderer.MeasureText(GetResourceString("LabelDetails"), ComTabScan.Font).Width, MaximumButtonWidth)
        MaximumButtonWidth = Math.Max(TextRenderer.MeasureText(GetResourceString("LabelErrors"), ComTabScan.Font).Width, MaximumButtonWidth)
        ' Padding.Size.Width is left plus right padding. For example, a 80 px label with 3 px
        ' padding per side gives 80 + 2 * 6 + 12 = 104.
        Dim NewWidth As Integer = MaximumButtonWidth + 2 * ComTabScan.Padding.Size.Width + 12
        ' OffSet must be taken before ComTabScan.Width is changed below, or it would always be 0.
        Dim OffSet As Integer = NewWidth - ComTabScan.Width
        ComSaveRules.Width = NewWidth
        ComTabScan.Width = NewWidth
        ComTabSynchronize.Width = NewWidth
        ComTabScanCopy.Width = NewWidth
        ComTabSynchronizeCopy.Width = NewWidth
        ComDetails.Width = NewWidth
        ComErrors.Width = NewWidth
        ' Shifting left by OffSet keeps the right edge of Synchronize in place. Scan is then
        ' placed from Synchronize's new position, so this order matters.
        ComTabSynchronize.Location = New System.Drawing.Point(ComTabSynchronize.Location.X - OffSet, ComTabSynchronize.Location.Y)
        ComTabScan.Location = New System.Drawing.Point(ComTabSynchronize.Location.X - ComTabScan.Width - 5, ComTabScan.Location.Y)
        ComTabSynchronizeCopy.Location = New System.Drawing.Point(ComTabSynchronizeCopy.Location.X - OffSet, ComTabSynchronizeCopy.Location.Y)
        ComTabScanCopy.Location = New System.Drawing.Point(ComTabSynchronizeCopy.Location.X - ComTabScanCopy.Width - 5, ComTabScanCopy.Location.Y)
        ' ComDetails has just been resized, so ComErrors is placed 5 px after its new right edge.
        ComErrors.Location = New System.Drawing.Point(ComDetails.Right + 5, ComErrors.Location.Y)

        ' LNewVersion is the label that tells that a new SyncFolders version is available
        LNewVersion.Text = GetResourceString("LabelNewVersionAvailable")

        ' The settings for the first two tabs
        TabControl1.TabPages(0).Text = "  " & GetResourceString("LabelRules") & "  "
        TabControl1.TabPages(1).Text = "  " & GetResourceString("LabelProcessing") & "  "
        ' Adapt width of tabs to the length of their labels
        Dim MaximumTabSizeWidth As Integer = DefaultTabSizeWidth
        For K = 0 To TabControl1.TabCount - 1
            MaximumTabSizeWidth = Math.Max(TextRenderer.MeasureText(TabControl1.TabPages(K).Text, TabControl1.TabPages(K).Font).Width, MaximumTabSizeWidth)
        Next
        ' Every tab gets the width of the widest caption and keeps its height.
        TabControl1.ItemSize = New Size(MaximumTabSizeWidth, TabControl1.ItemSize.Height)
        ' Align the status labels in the progress group
        LabelProgressMessage.Text = GetResourceString("LabelMessage")
        LabelProgressSpeed.Text = GetResourceString("LabelSpeed")
        Dim MoveStatusLabels As Integer = GetEndPositionOfLongestControlInGroup(MessageFrame, LabelProgressMessage)
        ' Both value labels share one X, 15 px past the position returned for the longest label in
        ' MessageFrame.
        StatusLabel.Location = New System.Drawing.Point(MoveStatusLabels + 15, StatusLabel.Location.Y)
        SpeedLabel.Location = New System.Drawing.Point(MoveStatusLabels + 15, SpeedLabel.Location.Y)

        LabelSFVersionBanner.Text = GetResourceString("LabelVersion") & " " & SyncFoldersVersion(False)

        ' The settings for the tool strips
        ToolStripDropDownRules.Text = GetResourceString("LabelRulesFile")
        ToolStripFileNew.Text = GetResourceString("LabelNewFile")
        ToolStripFileOpen.Text = GetResourceString("LabelOpenFile")
        ToolStripFileClose.Text = GetResourceString("LabelCloseFile")
        ' The shortcut hints are appended outside the resource text, so they stay untranslated in
        ' every language.
        ToolStripUndo.Text = GetResourceString("LabelUndo") & " (Ctrl+Z)"
        ToolStripRedo.Text = GetResourceString("LabelRedo") & " (Ctrl+Y)"
        ToolStripFileSave.Text = GetResourceString("LabelSave")
        ToolStripFileSaveAs.Text = GetResourceString("LabelSaveAs2")
        ToolStripImportRules.Text = GetResourceString("LabelImportRules")

        ToolStripSendMail.Text = GetResourceString("LabelSendToMailRecipient")
        ToolStripMailResults.Text = GetResourceString("LabelMailSyncResults")
        ToolStripSwapFolders.Text = GetResourceString("LabelSwapSourceAndTargetFolder")
        ToolStripCreateOrEditTask.Text = GetResourceString("LabelCreateScheduledTask")
        ' When Tag holds this resource key, the edit caption replaces the create caption just set.
        ' A language switch therefore keeps the current state, and an unset Tag leaves the create
        ' caption.
        If ToolStripCreateOrEditTask.Tag = "LabelEditScheduledTask" Then
            ToolStripCreateOrEditTask.Text = GetResourceString("LabelEditScheduledTask")
        End If
        ToolStripDeleteTask.Text = GetResourceString("LabelDeleteScheduledTask")

        ToolStripRecentFilesAll.Text = GetResourceString("LabelRecentFiles")

        ToolStripCreateRule.ToolTipText = GetResourceString("ToolTipCreateRule")
        ToolStripEditRule.ToolTipText = GetResourceString("ToolTipEditRule")
        ToolStripCopyRule.ToolTipText = GetResourceString("ToolTipCopyRule")
        ToolStripDeleteRule.ToolTipText = GetResourceString("ToolTipDeleteRule")
        ToolStripMoveRuleUp.ToolTipText = GetResourceString("ToolTipMoveRuleUp")
        ToolStripMoveRuleDown.ToolTipText = GetResourceString("ToolTipMoveRuleDown")
        ToolStripRenumberRules.ToolTipText = GetResourceString("ToolTipRenumberRules")
        ToolStripSelectAllRules.ToolTipText = GetResourceString("ToolTipSelectAllRules")
        ToolStripDeselectAllRules.ToolTipText = GetResourceString("ToolTipDeSelectAllRules")
        ToolStripRuleColoring.ToolTipText = GetResourceString("ToolTipRuleColoring")
        ToolStripButtonMailResults.ToolTipText = GetResourceString("LabelMailSyncResults")

        ' The settings for the tool strip pull down menues
        ToolStripSplitButtonSettings.Text = GetResourceString("LabelSettings")
        ToolStripSplitButtonSettings.ToolTipText = GetResourceString("ToolTipAccessSettings")
        SettingsToolStripMenuItem.Text = GetResourceString("LabelSettings")
        ViewLogFileToolStripMenuItem.Text = GetResourceString("LabelViewLogFile")
        FindFilesAndFoldersToolStripMenuItem.Text = GetResourceString("LabelFindFilesAndFolders")
        RecycleBinToolStripMenuItem.Text = GetResourceString("LabelRecycleBin")
        ScheduledTasksToolStripMenuItem.Text = GetResourceString("LabelScheduledSyncTasks")

        ToolStripSplitButtonHelp.Text = GetResourceString("LabelHelp")
        ToolStripSplitButtonHelp.ToolTipText = GetResourceString("ToolTipAccessHelp")
        HelpToolStripMenuItem.Text = GetResourceString("LabelHelp")
        CheckForUpdatesToolStripMenuItem.Text = GetResourceString("LabelCheckForUpdates")
        DownloadSyncFoldersToolStripMenuItem.Text = GetResourceString("LabelDownloadSyncFolders")
        DonateToolStripMenuItem.Text = GetResourceString("LabelDonate")
        AboutSyncFoldersToolStripMenuItem.Text = GetResourceString("LabelAbout")

        ' The settings for the context strip menus in the tray
        SystemTrayOpen.Text = GetResourceString("LabelOpenSFFromTray")
        SystemTrayStopCurrentProcess.Text = GetResourceString("LabelStopCurrentProcess")
        SystemTrayExitProgram.Text = GetResourceString("LabelExitSFinTray")

        ' The settings for the context strip menus in the main window
        RightMouseEditRule.Text = GetResourceString("LabelEditRule")
        RightMouseCopyRule.Text = GetResourceString("LabelCopyRule")
        RightMouseDeleteRule.Text = GetResourceString("LabelDeleteRule")
        RightMouseExcludeRule.Text = GetResourceString("LabelExcludeRule")
        RightMouseIncludeRule.Text = GetResourceString("LabelIncludeRule")
        RightMouseExploreSourceFolder.Text = GetResourceString("LabelExploreSourceFolder")
        RightMouseExploreTargetFolder.Text = GetResourceString("LabelExploreTargetFolder")
        RightMouseMoveRuleDown.Text = GetResourceString("LabelMoveRuleDown")
        RightMouseMoveRuleUp.Text = GetResourceString("LabelMoveRuleUp")

        ' The settings for the bottom part
        InformationFrame.Text = GetResourceString("LabelStatistics")
        MessageFrame.Text = GetResourceString("LabelProgress")
        StatusLabel.Text = GetResourceString("LabelNotYetStarted")
        ' Only on a language switch, StatusLabel.Tag holds the resource key of the message
        ' currently shown, which is re-translated here. A missing or empty Tag leaves the "not yet
        ' started" text.
        If CausedByLanguageSwitch AndAlso Not IsNothing(StatusLabel.Tag) AndAlso StatusLabel.Tag.ToString > "" Then StatusLabel.Text = GetResourceString(StatusLabel.Tag.ToString)
        ' Passing True re-aligns the statistics columns for the new label lengths.
        SetLabelsForProcessingTab(CurrentSimulateOnly, True)

    End Sub

    ''' <summary>
    ''' Sets the statistics captions for simulation or real mode. When ResetFieldAndLabelPositions
    ''' is True, it also aligns the fields and labels.
    ''' </summary>
    Public Sub SetLabelsForProcessingTab(ByVal CurrentSimulateOnly As Boolean, Optional ByVal ResetFieldAndLabelPositions As Boolean = False)
        Dim XPosition As Integer = 0
        Dim XPosition2 As Integer = 0
        Dim MoveFields As Integer
        Dim MoveLabels As Integer
        LabelNumberOfErrors.Text = GetResourceString("LabelNumberOfErrors")
        LabelElapsedTime.Text = GetResourceString("LabelElapsedTime")

        If CurrentSimulateOnly Then
            LFilesSynchronized.Text = GetResourceString("LabelFilesToSync")
            LFoldersSynchronized.Text = GetResourceString("LabelFoldersToSync")
            LMBSynhronized.Text = GetResourceString("LabelMBToSync")
            LFilesDeleted.Text = GetResourceString("LabelOrphanedFilesToBeDeleted")
            LFoldersDeleted.Text = GetResourceString("LabelOrphanedFoldersToBeDeleted")
            LMBDeleted.Text = GetResourceString("LabelMBToBeDeleted")
        Else
            LFilesSynchronized.Text = GetResourceString("LabelFilesSynced")
            LFoldersSynchronized.Text = GetResourceString("LabelFoldersSynced")
            LMBSynhronized.Text = GetResourceString("LabelMBSynced")
            LFilesDeleted.Text = GetResourceString("LabelOrphanedFilesDeleted")
            LFoldersDeleted.Text = GetResourceString("LabelOrphanedFoldersDeleted")
            LMBDeleted.Text = GetResourceString("LabelMBDeleted")
        End If
        If ResetFieldAndLabelPositions Then
            ' Determine the length of the longest label in the first column
            XPosition = Math.Max(TextRenderer.MeasureText(GetResourceString("LabelFilesToSync"), LFilesSynchronized.Font).Width, XPosition)
            XPosition = Math.Max(TextRenderer.MeasureText(GetResourceString("LabelFilesSynced"), LFilesSynchronized.Font).Width, XPosition)
            XPosition = Math.Max(TextRenderer.MeasureText(GetResourceString("LabelFoldersToSync"), LFilesSynchronized.Font).Width, XPosition)
            XPosition = Math.Max(TextRenderer.MeasureText(GetResourceString("LabelFoldersSynced"), LFilesSynchronized.Font).Width, XPosition)
            XPosition = Math.Max(TextRenderer.MeasureText(GetResourceString("LabelMBToSync"), LFilesSynchronized.Font).Width, XPosition)
            XPosition = Math.Max(TextRenderer.MeasureText(GetResourceString("LabelMBSynced"), LFilesSynchronized.Font).Width, XPosition)
            XPosition = Math.Max(TextRenderer.MeasureText(GetResourceString("LabelNumberOfErrors"), LFilesSynchronized.Font).Width, XPosition)
            ' Move fields and text labels to the longest label in the first column
            MoveFields = LFilesSynchronized.Left + XPosition + 1
            TotalFiles.Left = MoveFields
            TotalFolders.Left = MoveFields
            TotalBytesSynchronized.Left = MoveFields
            NumberOfErrors.Left = MoveFields

            ' Determine the length of the longest label in the third column
            XPosition2 = Math.Max(TextRenderer.MeasureText(GetResourceString("LabelOrphanedFilesToBeDeleted"), LFilesSynchronized.Font).Width, XPosition2)
            XPosition2 = Math.Max(TextRenderer.MeasureText(GetResourceString("LabelOrphanedFilesDeleted"), LFilesSynchronized.Font).Width, XPosition2)
            XPosition2 = Math.Max(TextRenderer.MeasureText(GetResourceString("LabelOrphanedFoldersToBeDeleted"), LFilesSynchronized.Font).Width, XPosition2)
            XPosition2 = Math.Max(TextRenderer.MeasureText(GetResourceString("LabelOrphanedFoldersDeleted"), LFilesSynchronized.Font).Width, XPosition2)
            XPosition2 = Math.Max(TextRenderer.MeasureText(GetResourceString("LabelMBToBeDeleted"), LFilesSynchronized.Font).Width, XPosition2)
            XPosition2 = Math.Max(TextRenderer.MeasureText(GetResourceString("LabelMBDeleted"), LFilesSynchronized.Font).Width, XPosition2)
            XPosition2 = Math.Max(TextRenderer.MeasureText(GetResourceString("LabelElapsedTime"), LFilesSynchronized.Font).Width, XPosition2)
            ' Move the text labels of the third column to the longest label in the third column
            MoveLabels = FilesDeleted.Left - XPosition2 - 1
            LFilesDeleted.Left = MoveLabels
            LFoldersDeleted.Left = MoveLabels
            LMBDeleted.Left = MoveLabels
            LabelElapsedTime.Left = MoveLabels

        End If

    End Sub

    Private Sub DetermineMaxLabelSizeOfProgressMessage()
        ' Leaves the same margin on the right as StatusLabel has on the left. The height is capped
        ' at one label's height, so long messages do not spill onto the rows below. For example,
        ' frame width 500 and X 80 give 340.
        StatusLabel.MaximumSize = New Size(MessageFrame.Width - 2 * StatusLabel.Location.X, LabelNumberOfErrors.Height)
        StatusLabel.Width = StatusLabel.MaximumSize.Width
    End Sub

    ''' <summary>
    ''' Builds the nested split container layout, places the buttons and tool strip, and fixes the
    ''' form's minimum size.
    ''' </summary>
    Private Sub DetermineSizeAndLocationOfMainFormControls()
        Dim HorizontalSpace As Integer = 7
        Dim VerticalSpace As Integer = 4

        ' Cleared first so the temporary Height and Width set below are not clamped by an earlier
        ' minimum.
        Me.MinimumSize = New Size(0, 0)
        ' This sets the background color of the splitter between the top banner and the lower part of the form
        Me.SplitContainer1.BackColor = SystemColors.Control

        ' Make sure that the top banner panel is as high as the banner picture
        SplitContainer1.SplitterDistance = PicTureBoxTopBanner.Height

        ' Move the image into the top panel and dock it to full size
        SplitContainer1.Panel1.Controls.Add(PicTureBoxTopBanner)
        PicTureBoxTopBanner.Dock = DockStyle.Fill ' make sure that the picture resizes automatically if the form is a wider
        ' Move SplitContainer2 into the lower panel
        SplitContainer1.Panel2.Controls.Add(SplitContainer2)
        ' This sets the background color of the (invisible)  splitter between the tab control and the top panel
        Me.SplitContainer2.BackColor = SystemColors.Control
        ' Move the tab control into the lower panel
        SplitContainer2.Panel2.Controls.Add(TabControl1)
        ' Make sure the lower panel fills its container
        SplitContainer2.Panel2.Dock = DockStyle.Fill
        ' Collapses the upper panel so the tab control and tool strip fill the lower area.
        SplitContainer2.SplitterDistance = 0
        SplitContainer2.Panel2.Controls.Add(ToolStripSettings)
        SplitContainer2.Panel2.Controls.Add(ProgressIndicatorImage)
        ' The tool strip shares a panel with the tab control and must stay drawn on top of it.
        ToolStripSettings.BringToFront()
        ToolStripSettings.Location = New Point(300, 0) ' Preliminary location; the final location is calculated below
        ' Shift the tab control down so that its tabs sit next to the tool strip
        TabControl1.Anchor = AnchorStyles.Top
        Dim HeightOfUnselectedTab As Integer = TabControl1.GetTabRect(0).Height
        ' Lowers the tab control so its tab headers end level with the tool strip's bottom. For
        ' example, 25 - 21 = 4. Max keeps Y at 0 or more when tabs are taller than the strip.
        TabControl1.Location = New System.Drawing.Point(HorizontalSpace, Max(ToolStripSettings.Height - HeightOfUnselectedTab, 0))
        TabControl1.Width = SplitContainer1.Panel2.ClientSize.Width - 2 * HorizontalSpace
        TabControl1.Height = SplitContainer1.Panel2.ClientSize.Height - HorizontalSpace - TabControl1.Location.Y
        TabControl1.Anchor = AnchorStyles.Left + AnchorStyles.Right + AnchorStyles.Bottom + AnchorStyles.Top

        ' Set the box in which we display all rules so that it is as high as possible; of course, we need to leave enough space for the buttons below
        Rules.Height = TabPageRules.Height - Rules.Location.Y - 2 * VerticalSpace - ComSaveRules.Height

        ' Locate the seven buttons below the rules making sure that each gap between the buttons has the size VerticalSpace of 4 pixels
        ComSaveRules.Location = New Point(ComSaveRules.Location.X, Rules.Location.Y + Rules.Height + VerticalSpace)
        ComTabSynchronize.Location = New Point(ComTabSynchronize.Location.X, ComSaveRules.Location.Y)
        ComTabScan.Location = New Point(ComTabSynchronize.Location.X - ComTabSynchronize.Width - VerticalSpace, ComSaveRules.Location.Y)
        ' ComDetails and ComErrors sit at the bottom of TabPageProcessing.
        ComDetails.Location = New Point(ComSaveRules.Location.X, TabPageProcessing.Height - VerticalSpace - ComDetails.Height)
        ComErrors.Location = New Point(ComDetails.Location.X + ComDetails.Width + VerticalSpace, ComDetails.Location.Y)
        ComTabSynchronizeCopy.Location = New Point(ComTabSynchronizeCopy.Location.X, ComDetails.Location.Y)
        ComTabScanCopy.Location = New Point(ComTabSynchronizeCopy.Location.X - ComTabSynchronizeCopy.Width - VerticalSpace, ComDetails.Location.Y)

        ' Locate ToolStripSplitButtonSettings and ToolStripSplitButtonHelp so that they correctly sit on the top of the tab control
        Dim NewLocation As Integer = TabControl1.Location.X + TabControl1.Width
        ' Right-aligns the tool strip with the tab control's right edge, leaving room for the two
        ' split buttons plus 1 px each.
        NewLocation = NewLocation - ToolStripSplitButtonSettings.Width - 1 - ToolStripSplitButtonHelp.Width - 1
        ToolStripSettings.Location = New Point(NewLocation, ToolStripSettings.Location.Y)
        ' The progress image sits 6 px left of the tool strip and 4 px lower.
        ProgressIndicatorImage.Location = New Point(ToolStripSettings.Location.X - ProgressIndicatorImage.Width - 6, ToolStripSettings.Location.Y + 4)
        ProgressIndicatorImage.BringToFront()

        ' Place LabelSyncFoldersBanner on the left and LabelSFVersionBanner on the right of the banner
        LabelSyncFoldersBanner.Location = New Point(HorizontalSpace, LabelSyncFoldersBanner.Location.Y)
        ' Relies on the banner picture already being docked to fill, so its width matches the
        ' form.
        LabelSFVersionBanner.Location = New Point(PicTureBoxTopBanner.Width - LabelSFVersionBanner.Width - HorizontalSpace, LabelSFVersionBanner.Location.Y)

        ' This calculation is necessary to fix the minimum size of the form
        Me.Height = TmpGroupBoxForMinimumSizeHeight.Height
        ' Adding that difference makes TabPageRules as tall as the template box, plus room for one
        ' button row. For example, template 400 and TabPageRules 300 give 400 + 100 + 23 + 8 + 1 =
        ' 532.
        Me.Height = Me.Height + TmpGroupBoxForMinimumSizeHeight.Height - TabPageRules.Height + ComDetails.Height + 2 * VerticalSpace + 1
        Me.Width = TmpGroupBoxForMinimumSizeWidth.Width
        ' Same two-step method as for the height, so TabPageRules ends as wide as the width template.
        Me.Width = Me.Width + TmpGroupBoxForMinimumSizeWidth.Width - TabPageRules.Width

        Me.MinimumSize = New System.Drawing.Size(Me.Width, Me.Height)
        ' The two group boxes only serve as size templates and are hidden once measured.
        TmpGroupBoxForMinimumSizeWidth.Visible = False
        TmpGroupBoxForMinimumSizeHeight.Visible = False
        ' The form opens at exactly its minimum size.
        Me.Size = Me.MinimumSize

    End Sub

End Class

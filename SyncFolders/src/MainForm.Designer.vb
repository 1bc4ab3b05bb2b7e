<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainForm
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.MainMenu = New System.Windows.Forms.MenuStrip()
        Me.OptionsToHaveShortcutsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NewFileHidden = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenFileHidden = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveFileHidden = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.CreateRuleHidden = New System.Windows.Forms.ToolStripMenuItem()
        Me.EditRulehidden = New System.Windows.Forms.ToolStripMenuItem()
        Me.CopyRulehidden = New System.Windows.Forms.ToolStripMenuItem()
        Me.UndoHidden = New System.Windows.Forms.ToolStripMenuItem()
        Me.RedoHidden = New System.Windows.Forms.ToolStripMenuItem()
        Me.Help = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpHidden = New System.Windows.Forms.ToolStripMenuItem()
        Me.EnableLoggingnotVisibleToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CheckAllDownloadLocationsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DownloadVersionInformationMultipleTimesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenFileDialog = New System.Windows.Forms.OpenFileDialog()
        Me.SaveFileDialog = New System.Windows.Forms.SaveFileDialog()
        Me.TrayIcon = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.SystemTrayMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.SystemTrayOpen = New System.Windows.Forms.ToolStripMenuItem()
        Me.SystemTrayStopCurrentProcess = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator12 = New System.Windows.Forms.ToolStripSeparator()
        Me.SystemTrayExitProgram = New System.Windows.Forms.ToolStripMenuItem()
        Me.RightMouseClickRules = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.RightMouseEditRule = New System.Windows.Forms.ToolStripMenuItem()
        Me.RightMouseCopyRule = New System.Windows.Forms.ToolStripMenuItem()
        Me.RightMouseDeleteRule = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator13 = New System.Windows.Forms.ToolStripSeparator()
        Me.RightMouseMoveRuleUp = New System.Windows.Forms.ToolStripMenuItem()
        Me.RightMouseMoveRuleDown = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator14 = New System.Windows.Forms.ToolStripSeparator()
        Me.RightMouseIncludeRule = New System.Windows.Forms.ToolStripMenuItem()
        Me.RightMouseExcludeRule = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator15 = New System.Windows.Forms.ToolStripSeparator()
        Me.RightMouseExploreSourceFolder = New System.Windows.Forms.ToolStripMenuItem()
        Me.RightMouseExploreTargetFolder = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.ToolTipForButtons = New System.Windows.Forms.ToolTip(Me.components)
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.LNewVersion = New System.Windows.Forms.LinkLabel()
        Me.LabelSFVersionBanner = New System.Windows.Forms.Label()
        Me.LabelSyncFoldersBanner = New System.Windows.Forms.Label()
        Me.PicTureBoxTopBanner = New System.Windows.Forms.PictureBox()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.ToolStripSettings = New System.Windows.Forms.ToolStrip()
        Me.ToolStripSplitButtonSettings = New System.Windows.Forms.ToolStripSplitButton()
        Me.SettingsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator()
        Me.ViewLogFileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FindFilesAndFoldersToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator17 = New System.Windows.Forms.ToolStripSeparator()
        Me.RecycleBinToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ScheduledTasksToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSplitButtonHelp = New System.Windows.Forms.ToolStripSplitButton()
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
        Me.CheckForUpdatesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DownloadSyncFoldersToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator11 = New System.Windows.Forms.ToolStripSeparator()
        Me.DonateToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.AboutSyncFoldersToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ProgressIndicatorImage = New PictureBoxEnhanced()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPageRules = New System.Windows.Forms.TabPage()
        Me.ToolStripRulesFile = New System.Windows.Forms.ToolStrip()
        Me.ToolStripDropDownRules = New System.Windows.Forms.ToolStripDropDownButton()
        Me.ToolStripFileNew = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripFileOpen = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripFileClose = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripFileSave = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripFileSaveAs = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripImportRules = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSendMail = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMailResults = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparatorBeforeTasksOptions = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripCreateOrEditTask = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripDeleteTask = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparatorBeforeRecentFilesMenu = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripRecentFilesAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripRecentFile1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripRecentFile2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripRecentFile3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripRecentFile4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripRecentFile5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripRecentFile6 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripRecentFile7 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripRecentFile8 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripRecentFile9 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator18 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripUndo = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripRedo = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripCreateRule = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripEditRule = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripCopyRule = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripDeleteRule = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMoveRuleUp = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripMoveRuleDown = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripRenumberRules = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSelectAllRules = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripDeselectAllRules = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSwapFolders = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripRuleColoring = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripRuleCommands = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparatorBeforeTasksButtons = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButtonCreateOrEditTask = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonMailResults = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripLastLabel = New System.Windows.Forms.ToolStripLabel()
        Me.Rules = New ListViewEx()
        Me.EmptyColumn = New System.Windows.Forms.ColumnHeader()
        Me.ColumnID = New System.Windows.Forms.ColumnHeader()
        Me.ColumnName = New System.Windows.Forms.ColumnHeader()
        Me.ColumnSourceFolder = New System.Windows.Forms.ColumnHeader()
        Me.ColumnType = New System.Windows.Forms.ColumnHeader()
        Me.ColumnTargetFolder = New System.Windows.Forms.ColumnHeader()
        Me.ColumnSubfolders = New System.Windows.Forms.ColumnHeader()
        Me.ColumnDeleteEachFile = New System.Windows.Forms.ColumnHeader()
        Me.ColumnFilesBeginWith = New System.Windows.Forms.ColumnHeader()
        Me.ColumnFilesNotBeginWith = New System.Windows.Forms.ColumnHeader()
        Me.ColumnFilesEndWith = New System.Windows.Forms.ColumnHeader()
        Me.ColumnFilesNotEndWith = New System.Windows.Forms.ColumnHeader()
        Me.ColumnIncludeReadOnlyFiles = New System.Windows.Forms.ColumnHeader()
        Me.ColumnIncludeSystemFiles = New System.Windows.Forms.ColumnHeader()
        Me.ColumnIncludeHiddenFiles = New System.Windows.Forms.ColumnHeader()
        Me.ColumnFiltersCaseSensitive = New System.Windows.Forms.ColumnHeader()
        Me.ColumnMaxMB = New System.Windows.Forms.ColumnHeader()
        Me.ColumnSkipFolders = New System.Windows.Forms.ColumnHeader()
        Me.ColumnDeleteFiles = New System.Windows.Forms.ColumnHeader()
        Me.ColumnSynchronizeLockedFiles = New System.Windows.Forms.ColumnHeader()
        Me.ColumnSynchronizeEmptySubFolders = New System.Windows.Forms.ColumnHeader()
        Me.ColumnVerifySyncResult = New System.Windows.Forms.ColumnHeader()
        Me.ColumnSynchronizeOnlyIfExistsInSourceAndTargetFolder = New System.Windows.Forms.ColumnHeader()
        Me.ColumnRuleIsChecked = New System.Windows.Forms.ColumnHeader()
        Me.ColumnUseVolumeShadowCopy = New System.Windows.Forms.ColumnHeader()
        Me.ColumnFileNamesMatch = New System.Windows.Forms.ColumnHeader()
        Me.ColumnFileNamesNotMatch = New System.Windows.Forms.ColumnHeader()
        Me.ColumnActionSourceFileAddedTargetFileAdded = New System.Windows.Forms.ColumnHeader()
        Me.ColumnActionSourceFileChangedTargetFileChanged = New System.Windows.Forms.ColumnHeader()
        Me.ColumnActionSourceFileDeletedTargetFileChanged = New System.Windows.Forms.ColumnHeader()
        Me.ColumnActionSourceFileChangedTargetFileDeleted = New System.Windows.Forms.ColumnHeader()
        Me.CopyActionTargetFileNewerThanSourceFile = New System.Windows.Forms.ColumnHeader()
        Me.ColumnDeleteFilesPermanently = New System.Windows.Forms.ColumnHeader()
        Me.ColumnDeleteFilesToRecycleBin = New System.Windows.Forms.ColumnHeader()
        Me.ColumnDeleteFilesToTimeStampedFolder = New System.Windows.Forms.ColumnHeader()
        Me.ColumnNotUsedAnymore = New System.Windows.Forms.ColumnHeader()
        Me.ColumnDeleteTimeStampedFilesFolder = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHistoryFolder = New System.Windows.Forms.ColumnHeader()
        Me.ColumnVerifyResultHashingMethod = New System.Windows.Forms.ColumnHeader()
        Me.ColumnDeleteFilesFromHistory = New System.Windows.Forms.ColumnHeader()
        Me.ColumnDeleteFilesFromHistoryAfterNumber = New System.Windows.Forms.ColumnHeader()
        Me.ColumnDeleteFilesFromHistoryAfterTimeType = New System.Windows.Forms.ColumnHeader()
        Me.ColumnCommandBeforeSynchronization = New System.Windows.Forms.ColumnHeader()
        Me.ColumnCommandAfterSynchronization = New System.Windows.Forms.ColumnHeader()
        Me.ColumnWailUntilCommandIsReady = New System.Windows.Forms.ColumnHeader()
        Me.ColumnUseSyncDatabase = New System.Windows.Forms.ColumnHeader()
        Me.ColumnCompareFilesBy = New System.Windows.Forms.ColumnHeader()
        Me.ColumnRunCommandsAlsoDuringScan = New System.Windows.Forms.ColumnHeader()
        Me.ColumnRuleBackColor = New System.Windows.Forms.ColumnHeader()
        Me.ColumnRuleForeColor = New System.Windows.Forms.ColumnHeader()
        Me.ColumnUseDefaultHistoryLocation = New System.Windows.Forms.ColumnHeader()
        Me.ColumnFilterFilesChangedLastDaysActive = New System.Windows.Forms.ColumnHeader()
        Me.ColumnFilterFilesChangedLastDaysValue = New System.Windows.Forms.ColumnHeader()
        Me.ColumnFilterFilesMaximumSizeActive = New System.Windows.Forms.ColumnHeader()
        Me.ColumnFilterFoldersMaximumDateActive = New System.Windows.Forms.ColumnHeader()
        Me.ColumnFilterFoldersMaximumDateTime = New System.Windows.Forms.ColumnHeader()
        Me.ColumnFilterFoldersSkipSubfoldersActive = New System.Windows.Forms.ColumnHeader()
        Me.ColumnIncludeNTFSJunctions = New System.Windows.Forms.ColumnHeader()
        Me.ColumnSubfoldersToInclude = New System.Windows.Forms.ColumnHeader()
        Me.ColumnSubfoldersToExclude = New System.Windows.Forms.ColumnHeader()
        Me.ColumnFilterFilesSkipZeroByteFiles = New System.Windows.Forms.ColumnHeader()
        Me.ComSaveRules = New System.Windows.Forms.Button()
        Me.ComTabScan = New System.Windows.Forms.Button()
        Me.ComTabSynchronize = New System.Windows.Forms.Button()
        Me.TabPageProcessing = New System.Windows.Forms.TabPage()
        Me.InformationFrame = New System.Windows.Forms.GroupBox()
        Me.LFilesSynchronized = New System.Windows.Forms.Label()
        Me.LFoldersSynchronized = New System.Windows.Forms.Label()
        Me.LMBSynhronized = New System.Windows.Forms.Label()
        Me.LabelNumberOfErrors = New System.Windows.Forms.Label()
        Me.TotalFiles = New System.Windows.Forms.TextBox()
        Me.TotalFolders = New System.Windows.Forms.TextBox()
        Me.TotalBytesSynchronized = New System.Windows.Forms.TextBox()
        Me.NumberOfErrors = New System.Windows.Forms.TextBox()
        Me.LFilesDeleted = New System.Windows.Forms.Label()
        Me.LFoldersDeleted = New System.Windows.Forms.Label()
        Me.LMBDeleted = New System.Windows.Forms.Label()
        Me.LabelElapsedTime = New System.Windows.Forms.Label()
        Me.FilesDeleted = New System.Windows.Forms.TextBox()
        Me.FoldersDeleted = New System.Windows.Forms.TextBox()
        Me.TotalBytesDeleted = New System.Windows.Forms.TextBox()
        Me.TotalTimeSpent = New System.Windows.Forms.TextBox()
        Me.MessageFrame = New System.Windows.Forms.GroupBox()
        Me.LabelProgressMessage = New System.Windows.Forms.Label()
        Me.StatusLabel = New System.Windows.Forms.Label()
        Me.LabelProgressSpeed = New System.Windows.Forms.Label()
        Me.SpeedLabel = New System.Windows.Forms.Label()
        Me.ComDetails = New System.Windows.Forms.Button()
        Me.ComErrors = New System.Windows.Forms.Button()
        Me.ComTabScanCopy = New System.Windows.Forms.Button()
        Me.ComTabSynchronizeCopy = New System.Windows.Forms.Button()
        Me.TmpGroupBoxForMinimumSizeWidth = New System.Windows.Forms.GroupBox()
        Me.TmpGroupBoxForMinimumSizeHeight = New System.Windows.Forms.GroupBox()
        Me.MainMenu.SuspendLayout()
        Me.SystemTrayMenu.SuspendLayout()
        Me.RightMouseClickRules.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.PicTureBoxTopBanner, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        Me.ToolStripSettings.SuspendLayout()
        CType(Me.ProgressIndicatorImage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl1.SuspendLayout()
        Me.TabPageRules.SuspendLayout()
        Me.ToolStripRulesFile.SuspendLayout()
        Me.TabPageProcessing.SuspendLayout()
        Me.InformationFrame.SuspendLayout()
        Me.MessageFrame.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainMenu
        '
        Me.MainMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OptionsToHaveShortcutsToolStripMenuItem, Me.Help})
        Me.MainMenu.Location = New System.Drawing.Point(0, 0)
        Me.MainMenu.Name = "MainMenu"
        Me.MainMenu.Size = New System.Drawing.Size(700, 24)
        Me.MainMenu.TabIndex = 0
        Me.MainMenu.Visible = False
        '
        'OptionsToHaveShortcutsToolStripMenuItem
        '
        Me.OptionsToHaveShortcutsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NewFileHidden, Me.OpenFileHidden, Me.SaveFileHidden, Me.ToolStripSeparator3, Me.CreateRuleHidden, Me.EditRulehidden, Me.CopyRulehidden, Me.UndoHidden, Me.RedoHidden})
        Me.OptionsToHaveShortcutsToolStripMenuItem.Name = "OptionsToHaveShortcutsToolStripMenuItem"
        Me.OptionsToHaveShortcutsToolStripMenuItem.Text = "Options to have shortcuts"
        '
        'NewFileHidden
        '
        Me.NewFileHidden.Name = "NewFileHidden"
        Me.NewFileHidden.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.N), System.Windows.Forms.Keys)
        Me.NewFileHidden.Text = "New file"
        '
        'OpenFileHidden
        '
        Me.OpenFileHidden.Name = "OpenFileHidden"
        Me.OpenFileHidden.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.O), System.Windows.Forms.Keys)
        Me.OpenFileHidden.Text = "Open file"
        '
        'SaveFileHidden
        '
        Me.SaveFileHidden.Name = "SaveFileHidden"
        Me.SaveFileHidden.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.SaveFileHidden.Text = "Save file"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        '
        'CreateRuleHidden
        '
        Me.CreateRuleHidden.Name = "CreateRuleHidden"
        Me.CreateRuleHidden.ShortcutKeys = System.Windows.Forms.Keys.Insert
        Me.CreateRuleHidden.Text = "Create rule"
        '
        'EditRulehidden
        '
        Me.EditRulehidden.Name = "EditRulehidden"
        Me.EditRulehidden.ShortcutKeys = System.Windows.Forms.Keys.F2
        Me.EditRulehidden.Text = "Edit rule"
        '
        'CopyRulehidden
        '
        Me.CopyRulehidden.Name = "CopyRulehidden"
        Me.CopyRulehidden.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.C), System.Windows.Forms.Keys)
        Me.CopyRulehidden.Text = "Copy rule"
        '
        'UndoHidden
        '
        Me.UndoHidden.Name = "UndoHidden"
        Me.UndoHidden.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Z), System.Windows.Forms.Keys)
        Me.UndoHidden.Text = "Undo"
        '
        'RedoHidden
        '
        Me.RedoHidden.Name = "RedoHidden"
        Me.RedoHidden.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Y), System.Windows.Forms.Keys)
        Me.RedoHidden.Text = "Redo"
        '
        'Help
        '
        Me.Help.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.HelpHidden, Me.EnableLoggingnotVisibleToolStripMenuItem, Me.CheckAllDownloadLocationsToolStripMenuItem, Me.DownloadVersionInformationMultipleTimesToolStripMenuItem})
        Me.Help.Name = "Help"
        Me.Help.Text = "Help"
        '
        'HelpHidden
        '
        Me.HelpHidden.Name = "HelpHidden"
        Me.HelpHidden.ShortcutKeys = System.Windows.Forms.Keys.F1
        Me.HelpHidden.Text = "Help"
        '
        'EnableLoggingnotVisibleToolStripMenuItem
        '
        Me.EnableLoggingnotVisibleToolStripMenuItem.Name = "EnableLoggingnotVisibleToolStripMenuItem"
        Me.EnableLoggingnotVisibleToolStripMenuItem.Text = "Enable logging (not visible)"
        '
        'CheckAllDownloadLocationsToolStripMenuItem
        '
        Me.CheckAllDownloadLocationsToolStripMenuItem.Name = "CheckAllDownloadLocationsToolStripMenuItem"
        Me.CheckAllDownloadLocationsToolStripMenuItem.Text = "Check all download locations"
        '
        'DownloadVersionInformationMultipleTimesToolStripMenuItem
        '
        Me.DownloadVersionInformationMultipleTimesToolStripMenuItem.Name = "DownloadVersionInformationMultipleTimesToolStripMenuItem"
        Me.DownloadVersionInformationMultipleTimesToolStripMenuItem.Text = "Download version information multiple times"
        '
        'TrayIcon
        '
        Me.TrayIcon.ContextMenuStrip = Me.SystemTrayMenu
        Me.TrayIcon.Text = "SyncFolders"
        Me.TrayIcon.Visible = True
        '
        'SystemTrayMenu
        '
        Me.SystemTrayMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SystemTrayOpen, Me.SystemTrayStopCurrentProcess, Me.ToolStripSeparator12, Me.SystemTrayExitProgram})
        Me.SystemTrayMenu.Name = "SystemTrayMenu"
        '
        'SystemTrayOpen
        '
        Me.SystemTrayOpen.Font = New System.Drawing.Font(Me.SystemTrayOpen.Font, System.Drawing.FontStyle.Bold)
        Me.SystemTrayOpen.Name = "SystemTrayOpen"
        Me.SystemTrayOpen.Text = "Open SyncFolders"
        '
        'SystemTrayStopCurrentProcess
        '
        Me.SystemTrayStopCurrentProcess.Enabled = False
        Me.SystemTrayStopCurrentProcess.Name = "SystemTrayStopCurrentProcess"
        Me.SystemTrayStopCurrentProcess.Text = "Stop current process"
        '
        'ToolStripSeparator12
        '
        Me.ToolStripSeparator12.Name = "ToolStripSeparator12"
        '
        'SystemTrayExitProgram
        '
        Me.SystemTrayExitProgram.Name = "SystemTrayExitProgram"
        Me.SystemTrayExitProgram.Text = "Exit"
        '
        'RightMouseClickRules
        '
        Me.RightMouseClickRules.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RightMouseEditRule, Me.RightMouseCopyRule, Me.RightMouseDeleteRule, Me.ToolStripSeparator13, Me.RightMouseMoveRuleUp, Me.RightMouseMoveRuleDown, Me.ToolStripSeparator14, Me.RightMouseIncludeRule, Me.RightMouseExcludeRule, Me.ToolStripSeparator15, Me.RightMouseExploreSourceFolder, Me.RightMouseExploreTargetFolder})
        Me.RightMouseClickRules.Name = "RightMouseClickRules"
        '
        'RightMouseEditRule
        '
        Me.RightMouseEditRule.Name = "RightMouseEditRule"
        Me.RightMouseEditRule.Text = "Edit rule"
        '
        'RightMouseCopyRule
        '
        Me.RightMouseCopyRule.Name = "RightMouseCopyRule"
        Me.RightMouseCopyRule.Text = "Copy rule"
        '
        'RightMouseDeleteRule
        '
        Me.RightMouseDeleteRule.Name = "RightMouseDeleteRule"
        Me.RightMouseDeleteRule.Text = "Delete rule"
        '
        'ToolStripSeparator13
        '
        Me.ToolStripSeparator13.Name = "ToolStripSeparator13"
        '
        'RightMouseMoveRuleUp
        '
        Me.RightMouseMoveRuleUp.Image = My.Resources.Move_Up
        Me.RightMouseMoveRuleUp.Name = "RightMouseMoveRuleUp"
        Me.RightMouseMoveRuleUp.Text = "Move rule up"
        '
        'RightMouseMoveRuleDown
        '
        Me.RightMouseMoveRuleDown.Image = My.Resources.Move_Down
        Me.RightMouseMoveRuleDown.Name = "RightMouseMoveRuleDown"
        Me.RightMouseMoveRuleDown.Text = "Move rule down"
        '
        'ToolStripSeparator14
        '
        Me.ToolStripSeparator14.Name = "ToolStripSeparator14"
        '
        'RightMouseIncludeRule
        '
        Me.RightMouseIncludeRule.Name = "RightMouseIncludeRule"
        Me.RightMouseIncludeRule.Text = "Include rule"
        '
        'RightMouseExcludeRule
        '
        Me.RightMouseExcludeRule.Name = "RightMouseExcludeRule"
        Me.RightMouseExcludeRule.Text = "Exclude rule"
        '
        'ToolStripSeparator15
        '
        Me.ToolStripSeparator15.Name = "ToolStripSeparator15"
        '
        'RightMouseExploreSourceFolder
        '
        Me.RightMouseExploreSourceFolder.Name = "RightMouseExploreSourceFolder"
        Me.RightMouseExploreSourceFolder.Text = "Explore source folder"
        '
        'RightMouseExploreTargetFolder
        '
        Me.RightMouseExploreTargetFolder.Name = "RightMouseExploreTargetFolder"
        Me.RightMouseExploreTargetFolder.Text = "Explore target folder"
        '
        'ImageList1
        '
        Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.Images.Add("Rule_Copy_Normal", My.Resources.Rule_Copy_Normal)
        Me.ImageList1.Images.Add("Rule_Copy_Selected", My.Resources.Rule_Copy_Selected)
        Me.ImageList1.Images.Add("Rule_Backup_Normal", My.Resources.Rule_Backup_Normal)
        Me.ImageList1.Images.Add("Rule_Backup_Selected", My.Resources.Rule_Backup_Selected)
        Me.ImageList1.Images.Add("Rule_Synchronize_Normal", My.Resources.Rule_Synchronize_Normal)
        Me.ImageList1.Images.Add("Rule_Synchronize_Selected", My.Resources.Rule_Synchronize_Selected)
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer1.IsSplitterFixed = True
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.LNewVersion)
        Me.SplitContainer1.Panel1.Controls.Add(Me.LabelSFVersionBanner)
        Me.SplitContainer1.Panel1.Controls.Add(Me.LabelSyncFoldersBanner)
        Me.SplitContainer1.Panel1.Controls.Add(Me.PicTureBoxTopBanner)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.SplitContainer2)
        Me.SplitContainer1.Size = New System.Drawing.Size(700, 460)
        Me.SplitContainer1.SplitterDistance = 40
        Me.SplitContainer1.SplitterWidth = 1
        Me.SplitContainer1.TabIndex = 1
        Me.SplitContainer1.TabStop = False
        '
        'LNewVersion
        '
        Me.LNewVersion.AutoSize = True
        Me.LNewVersion.BackColor = System.Drawing.Color.Transparent
        Me.LNewVersion.Location = New System.Drawing.Point(200, 14)
        Me.LNewVersion.Name = "LNewVersion"
        Me.LNewVersion.TabIndex = 2
        Me.LNewVersion.TabStop = True
        Me.LNewVersion.Text = "New version available"
        '
        'LabelSFVersionBanner
        '
        Me.LabelSFVersionBanner.BackColor = System.Drawing.Color.Transparent
        Me.LabelSFVersionBanner.ForeColor = System.Drawing.Color.White
        Me.LabelSFVersionBanner.Location = New System.Drawing.Point(543, 14)
        Me.LabelSFVersionBanner.Name = "LabelSFVersionBanner"
        Me.LabelSFVersionBanner.Size = New System.Drawing.Size(150, 13)
        Me.LabelSFVersionBanner.Text = "Version"
        Me.LabelSFVersionBanner.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'LabelSyncFoldersBanner
        '
        Me.LabelSyncFoldersBanner.AutoSize = True
        Me.LabelSyncFoldersBanner.BackColor = System.Drawing.Color.Transparent
        Me.LabelSyncFoldersBanner.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelSyncFoldersBanner.ForeColor = System.Drawing.Color.White
        Me.LabelSyncFoldersBanner.Location = New System.Drawing.Point(7, 8)
        Me.LabelSyncFoldersBanner.Name = "LabelSyncFoldersBanner"
        Me.LabelSyncFoldersBanner.Text = "SyncFolders"
        '
        'PicTureBoxTopBanner
        '
        Me.PicTureBoxTopBanner.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PicTureBoxTopBanner.Location = New System.Drawing.Point(0, 0)
        Me.PicTureBoxTopBanner.Name = "PicTureBoxTopBanner"
        Me.PicTureBoxTopBanner.Size = New System.Drawing.Size(700, 40)
        Me.PicTureBoxTopBanner.TabStop = False
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer2.IsSplitterFixed = True
        Me.SplitContainer2.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer2.Name = "SplitContainer2"
        Me.SplitContainer2.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.SplitContainer2.Panel1MinSize = 0
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.ToolStripSettings)
        Me.SplitContainer2.Panel2.Controls.Add(Me.ProgressIndicatorImage)
        Me.SplitContainer2.Panel2.Controls.Add(Me.TabControl1)
        Me.SplitContainer2.Size = New System.Drawing.Size(700, 419)
        Me.SplitContainer2.SplitterDistance = 0
        Me.SplitContainer2.SplitterWidth = 1
        Me.SplitContainer2.TabIndex = 0
        Me.SplitContainer2.TabStop = False
        '
        'ToolStripSettings
        '
        Me.ToolStripSettings.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStripSettings.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStripSettings.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripSplitButtonSettings, Me.ToolStripSplitButtonHelp})
        Me.ToolStripSettings.Location = New System.Drawing.Point(540, 0)
        Me.ToolStripSettings.Name = "ToolStripSettings"
        Me.ToolStripSettings.TabIndex = 1
        '
        'ToolStripSplitButtonSettings
        '
        Me.ToolStripSplitButtonSettings.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SettingsToolStripMenuItem, Me.ToolStripSeparator10, Me.ViewLogFileToolStripMenuItem, Me.FindFilesAndFoldersToolStripMenuItem, Me.ToolStripSeparator17, Me.RecycleBinToolStripMenuItem, Me.ScheduledTasksToolStripMenuItem})
        Me.ToolStripSplitButtonSettings.Image = My.Resources.Settings
        Me.ToolStripSplitButtonSettings.Name = "ToolStripSplitButtonSettings"
        Me.ToolStripSplitButtonSettings.Text = "Settings"
        '
        'SettingsToolStripMenuItem
        '
        Me.SettingsToolStripMenuItem.Image = My.Resources.Settings
        Me.SettingsToolStripMenuItem.Name = "SettingsToolStripMenuItem"
        Me.SettingsToolStripMenuItem.Text = "Settings"
        '
        'ToolStripSeparator10
        '
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        '
        'ViewLogFileToolStripMenuItem
        '
        Me.ViewLogFileToolStripMenuItem.Name = "ViewLogFileToolStripMenuItem"
        Me.ViewLogFileToolStripMenuItem.Text = "View log file"
        '
        'FindFilesAndFoldersToolStripMenuItem
        '
        Me.FindFilesAndFoldersToolStripMenuItem.Name = "FindFilesAndFoldersToolStripMenuItem"
        Me.FindFilesAndFoldersToolStripMenuItem.Text = "Find files and folders"
        '
        'ToolStripSeparator17
        '
        Me.ToolStripSeparator17.Name = "ToolStripSeparator17"
        '
        'RecycleBinToolStripMenuItem
        '
        Me.RecycleBinToolStripMenuItem.Name = "RecycleBinToolStripMenuItem"
        Me.RecycleBinToolStripMenuItem.Text = "Recycle bin"
        '
        'ScheduledTasksToolStripMenuItem
        '
        Me.ScheduledTasksToolStripMenuItem.Image = My.Resources.ChangeScheduledTask
        Me.ScheduledTasksToolStripMenuItem.Name = "ScheduledTasksToolStripMenuItem"
        Me.ScheduledTasksToolStripMenuItem.Text = "Scheduled sync tasks"
        '
        'ToolStripSplitButtonHelp
        '
        Me.ToolStripSplitButtonHelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.HelpToolStripMenuItem, Me.ToolStripSeparator8, Me.CheckForUpdatesToolStripMenuItem, Me.DownloadSyncFoldersToolStripMenuItem, Me.ToolStripSeparator11, Me.DonateToolStripMenuItem, Me.ToolStripSeparator7, Me.AboutSyncFoldersToolStripMenuItem})
        Me.ToolStripSplitButtonHelp.Name = "ToolStripSplitButtonHelp"
        Me.ToolStripSplitButtonHelp.Text = "Help"
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.ShortcutKeyDisplayString = "F1"
        Me.HelpToolStripMenuItem.Text = "Help"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        '
        'CheckForUpdatesToolStripMenuItem
        '
        Me.CheckForUpdatesToolStripMenuItem.Name = "CheckForUpdatesToolStripMenuItem"
        Me.CheckForUpdatesToolStripMenuItem.Text = "Check for updates"
        '
        'DownloadSyncFoldersToolStripMenuItem
        '
        Me.DownloadSyncFoldersToolStripMenuItem.Name = "DownloadSyncFoldersToolStripMenuItem"
        Me.DownloadSyncFoldersToolStripMenuItem.Text = "Download SyncFolders"
        '
        'ToolStripSeparator11
        '
        Me.ToolStripSeparator11.Name = "ToolStripSeparator11"
        '
        'DonateToolStripMenuItem
        '
        Me.DonateToolStripMenuItem.Image = My.Resources.Donate
        Me.DonateToolStripMenuItem.Name = "DonateToolStripMenuItem"
        Me.DonateToolStripMenuItem.Text = "Donate"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        '
        'AboutSyncFoldersToolStripMenuItem
        '
        Me.AboutSyncFoldersToolStripMenuItem.Name = "AboutSyncFoldersToolStripMenuItem"
        Me.AboutSyncFoldersToolStripMenuItem.Text = "About"
        '
        'ProgressIndicatorImage
        '
        Me.ProgressIndicatorImage.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.ProgressIndicatorImage.BorderColor = System.Drawing.Color.Empty
        Me.ProgressIndicatorImage.Cursor = System.Windows.Forms.Cursors.Hand
        Me.ProgressIndicatorImage.Location = New System.Drawing.Point(510, 4)
        Me.ProgressIndicatorImage.Name = "ProgressIndicatorImage"
        Me.ProgressIndicatorImage.Size = New System.Drawing.Size(18, 18)
        Me.ProgressIndicatorImage.TabStop = False
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPageRules)
        Me.TabControl1.Controls.Add(Me.TabPageProcessing)
        Me.TabControl1.ItemSize = New System.Drawing.Size(100, 21)
        Me.TabControl1.Location = New System.Drawing.Point(7, 4)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(686, 408)
        Me.TabControl1.SizeMode = System.Windows.Forms.TabSizeMode.Fixed
        Me.TabControl1.TabIndex = 0
        '
        'TabPageRules
        '
        Me.TabPageRules.Controls.Add(Me.Rules)
        Me.TabPageRules.Controls.Add(Me.ToolStripRulesFile)
        Me.TabPageRules.Controls.Add(Me.ComSaveRules)
        Me.TabPageRules.Controls.Add(Me.ComTabScan)
        Me.TabPageRules.Controls.Add(Me.ComTabSynchronize)
        Me.TabPageRules.Location = New System.Drawing.Point(4, 25)
        Me.TabPageRules.Name = "TabPageRules"
        Me.TabPageRules.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageRules.Size = New System.Drawing.Size(678, 379)
        Me.TabPageRules.TabIndex = 0
        Me.TabPageRules.Text = "Rules"
        Me.TabPageRules.UseVisualStyleBackColor = True
        '
        'ToolStripRulesFile
        '
        Me.ToolStripRulesFile.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStripRulesFile.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripDropDownRules, Me.ToolStripSeparator18, Me.ToolStripUndo, Me.ToolStripRedo, Me.ToolStripSeparator6, Me.ToolStripCreateRule, Me.ToolStripEditRule, Me.ToolStripCopyRule, Me.ToolStripDeleteRule, Me.ToolStripSeparator1, Me.ToolStripMoveRuleUp, Me.ToolStripMoveRuleDown, Me.ToolStripSeparator2, Me.ToolStripRenumberRules, Me.ToolStripSelectAllRules, Me.ToolStripDeselectAllRules, Me.ToolStripSwapFolders, Me.ToolStripRuleColoring, Me.ToolStripRuleCommands, Me.ToolStripSeparatorBeforeTasksButtons, Me.ToolStripButtonCreateOrEditTask, Me.ToolStripButtonMailResults, Me.ToolStripLastLabel})
        Me.ToolStripRulesFile.Location = New System.Drawing.Point(3, 3)
        Me.ToolStripRulesFile.Name = "ToolStripRulesFile"
        Me.ToolStripRulesFile.Size = New System.Drawing.Size(672, 25)
        Me.ToolStripRulesFile.TabIndex = 1
        '
        'ToolStripDropDownRules
        '
        Me.ToolStripDropDownRules.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripFileNew, Me.ToolStripFileOpen, Me.ToolStripFileClose, Me.ToolStripSeparator4, Me.ToolStripFileSave, Me.ToolStripFileSaveAs, Me.ToolStripSeparator5, Me.ToolStripImportRules, Me.ToolStripSendMail, Me.ToolStripMailResults, Me.ToolStripSeparatorBeforeTasksOptions, Me.ToolStripCreateOrEditTask, Me.ToolStripDeleteTask, Me.ToolStripSeparatorBeforeRecentFilesMenu, Me.ToolStripRecentFilesAll})
        Me.ToolStripDropDownRules.Name = "ToolStripDropDownRules"
        Me.ToolStripDropDownRules.Text = "Rules File"
        '
        'ToolStripFileNew
        '
        Me.ToolStripFileNew.Image = My.Resources.NewRulesFile
        Me.ToolStripFileNew.Name = "ToolStripFileNew"
        Me.ToolStripFileNew.ShortcutKeyDisplayString = "Ctrl+N"
        Me.ToolStripFileNew.Text = "New"
        '
        'ToolStripFileOpen
        '
        Me.ToolStripFileOpen.Image = My.Resources.OpenRulesFile
        Me.ToolStripFileOpen.Name = "ToolStripFileOpen"
        Me.ToolStripFileOpen.ShortcutKeyDisplayString = "Ctrl+O"
        Me.ToolStripFileOpen.Text = "Open"
        '
        'ToolStripFileClose
        '
        Me.ToolStripFileClose.Image = My.Resources.close
        Me.ToolStripFileClose.Name = "ToolStripFileClose"
        Me.ToolStripFileClose.Text = "Close"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        '
        'ToolStripFileSave
        '
        Me.ToolStripFileSave.Image = My.Resources.SaveRulesFile
        Me.ToolStripFileSave.Name = "ToolStripFileSave"
        Me.ToolStripFileSave.ShortcutKeyDisplayString = "Ctrl+S"
        Me.ToolStripFileSave.Text = "Save"
        '
        'ToolStripFileSaveAs
        '
        Me.ToolStripFileSaveAs.Name = "ToolStripFileSaveAs"
        Me.ToolStripFileSaveAs.Text = "Save as"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        '
        'ToolStripImportRules
        '
        Me.ToolStripImportRules.Image = My.Resources.ImportRulesFile
        Me.ToolStripImportRules.Name = "ToolStripImportRules"
        Me.ToolStripImportRules.Text = "Import rules"
        '
        'ToolStripSendMail
        '
        Me.ToolStripSendMail.Image = My.Resources.SendRulesFile
        Me.ToolStripSendMail.Name = "ToolStripSendMail"
        Me.ToolStripSendMail.Text = "Send to mail recipient"
        '
        'ToolStripMailResults
        '
        Me.ToolStripMailResults.Image = My.Resources.Mail_Results
        Me.ToolStripMailResults.Name = "ToolStripMailResults"
        Me.ToolStripMailResults.Text = "Mail sync results"
        '
        'ToolStripSeparatorBeforeTasksOptions
        '
        Me.ToolStripSeparatorBeforeTasksOptions.Name = "ToolStripSeparatorBeforeTasksOptions"
        '
        'ToolStripCreateOrEditTask
        '
        Me.ToolStripCreateOrEditTask.Image = My.Resources.AddScheduledTask
        Me.ToolStripCreateOrEditTask.Name = "ToolStripCreateOrEditTask"
        Me.ToolStripCreateOrEditTask.Text = "Create scheduled task"
        '
        'ToolStripDeleteTask
        '
        Me.ToolStripDeleteTask.Image = My.Resources.DeleteScheduledTask
        Me.ToolStripDeleteTask.Name = "ToolStripDeleteTask"
        Me.ToolStripDeleteTask.Text = "Delete scheduled task"
        '
        'ToolStripSeparatorBeforeRecentFilesMenu
        '
        Me.ToolStripSeparatorBeforeRecentFilesMenu.Name = "ToolStripSeparatorBeforeRecentFilesMenu"
        '
        'ToolStripRecentFilesAll
        '
        Me.ToolStripRecentFilesAll.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripRecentFile1, Me.ToolStripRecentFile2, Me.ToolStripRecentFile3, Me.ToolStripRecentFile4, Me.ToolStripRecentFile5, Me.ToolStripRecentFile6, Me.ToolStripRecentFile7, Me.ToolStripRecentFile8, Me.ToolStripRecentFile9})
        Me.ToolStripRecentFilesAll.Name = "ToolStripRecentFilesAll"
        Me.ToolStripRecentFilesAll.Text = "Recent files"
        '
        'ToolStripRecentFile1
        '
        Me.ToolStripRecentFile1.Name = "ToolStripRecentFile1"
        Me.ToolStripRecentFile1.Text = "&1"
        '
        'ToolStripRecentFile2
        '
        Me.ToolStripRecentFile2.Name = "ToolStripRecentFile2"
        Me.ToolStripRecentFile2.Text = "&2"
        '
        'ToolStripRecentFile3
        '
        Me.ToolStripRecentFile3.Name = "ToolStripRecentFile3"
        Me.ToolStripRecentFile3.Text = "&3"
        '
        'ToolStripRecentFile4
        '
        Me.ToolStripRecentFile4.Name = "ToolStripRecentFile4"
        Me.ToolStripRecentFile4.Text = "&4"
        '
        'ToolStripRecentFile5
        '
        Me.ToolStripRecentFile5.Name = "ToolStripRecentFile5"
        Me.ToolStripRecentFile5.Text = "&5"
        '
        'ToolStripRecentFile6
        '
        Me.ToolStripRecentFile6.Name = "ToolStripRecentFile6"
        Me.ToolStripRecentFile6.Text = "&6"
        '
        'ToolStripRecentFile7
        '
        Me.ToolStripRecentFile7.Name = "ToolStripRecentFile7"
        Me.ToolStripRecentFile7.Text = "&7"
        '
        'ToolStripRecentFile8
        '
        Me.ToolStripRecentFile8.Name = "ToolStripRecentFile8"
        Me.ToolStripRecentFile8.Text = "&8"
        '
        'ToolStripRecentFile9
        '
        Me.ToolStripRecentFile9.Name = "ToolStripRecentFile9"
        Me.ToolStripRecentFile9.Text = "&9"
        '
        'ToolStripSeparator18
        '
        Me.ToolStripSeparator18.Name = "ToolStripSeparator18"
        '
        'ToolStripUndo
        '
        Me.ToolStripUndo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripUndo.Image = My.Resources.undo
        Me.ToolStripUndo.Name = "ToolStripUndo"
        Me.ToolStripUndo.Text = "Undo"
        '
        'ToolStripRedo
        '
        Me.ToolStripRedo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripRedo.Image = My.Resources.Redo
        Me.ToolStripRedo.Name = "ToolStripRedo"
        Me.ToolStripRedo.Text = "Redo"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        '
        'ToolStripCreateRule
        '
        Me.ToolStripCreateRule.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripCreateRule.Name = "ToolStripCreateRule"
        Me.ToolStripCreateRule.Text = "Create"
        '
        'ToolStripEditRule
        '
        Me.ToolStripEditRule.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripEditRule.Name = "ToolStripEditRule"
        Me.ToolStripEditRule.Text = "Edit"
        '
        'ToolStripCopyRule
        '
        Me.ToolStripCopyRule.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripCopyRule.Name = "ToolStripCopyRule"
        Me.ToolStripCopyRule.Text = "Copy"
        '
        'ToolStripDeleteRule
        '
        Me.ToolStripDeleteRule.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripDeleteRule.Name = "ToolStripDeleteRule"
        Me.ToolStripDeleteRule.Text = "Delete"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        '
        'ToolStripMoveRuleUp
        '
        Me.ToolStripMoveRuleUp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripMoveRuleUp.Image = My.Resources.Move_Up
        Me.ToolStripMoveRuleUp.Name = "ToolStripMoveRuleUp"
        Me.ToolStripMoveRuleUp.Text = "Up"
        '
        'ToolStripMoveRuleDown
        '
        Me.ToolStripMoveRuleDown.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripMoveRuleDown.Image = My.Resources.Move_Down
        Me.ToolStripMoveRuleDown.Name = "ToolStripMoveRuleDown"
        Me.ToolStripMoveRuleDown.Text = "Down"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        '
        'ToolStripRenumberRules
        '
        Me.ToolStripRenumberRules.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripRenumberRules.Name = "ToolStripRenumberRules"
        Me.ToolStripRenumberRules.Text = "Renumber"
        '
        'ToolStripSelectAllRules
        '
        Me.ToolStripSelectAllRules.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripSelectAllRules.Name = "ToolStripSelectAllRules"
        Me.ToolStripSelectAllRules.Text = "Select all"
        '
        'ToolStripDeselectAllRules
        '
        Me.ToolStripDeselectAllRules.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripDeselectAllRules.Name = "ToolStripDeselectAllRules"
        Me.ToolStripDeselectAllRules.Text = "Deselect all"
        '
        'ToolStripSwapFolders
        '
        Me.ToolStripSwapFolders.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripSwapFolders.Image = My.Resources.SwapFolders
        Me.ToolStripSwapFolders.Name = "ToolStripSwapFolders"
        Me.ToolStripSwapFolders.Text = "Swap source and target folder"
        '
        'ToolStripRuleColoring
        '
        Me.ToolStripRuleColoring.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripRuleColoring.Image = My.Resources.RuleColoring
        Me.ToolStripRuleColoring.Name = "ToolStripRuleColoring"
        Me.ToolStripRuleColoring.Text = "Rule coloring"
        '
        'ToolStripRuleCommands
        '
        Me.ToolStripRuleCommands.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripRuleCommands.Image = My.Resources.RuleCommands
        Me.ToolStripRuleCommands.Name = "ToolStripRuleCommands"
        Me.ToolStripRuleCommands.Text = "Rule commands"
        '
        'ToolStripSeparatorBeforeTasksButtons
        '
        Me.ToolStripSeparatorBeforeTasksButtons.Name = "ToolStripSeparatorBeforeTasksButtons"
        '
        'ToolStripButtonCreateOrEditTask
        '
        Me.ToolStripButtonCreateOrEditTask.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonCreateOrEditTask.Image = My.Resources.AddScheduledTask
        Me.ToolStripButtonCreateOrEditTask.Name = "ToolStripButtonCreateOrEditTask"
        Me.ToolStripButtonCreateOrEditTask.Text = "Create scheduled task"
        '
        'ToolStripButtonMailResults
        '
        Me.ToolStripButtonMailResults.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonMailResults.Image = My.Resources.Mail_Results
        Me.ToolStripButtonMailResults.Name = "ToolStripButtonMailResults"
        Me.ToolStripButtonMailResults.Text = "Mail sync results"
        '
        'ToolStripLastLabel
        '
        Me.ToolStripLastLabel.Name = "ToolStripLastLabel"
        '
        'Rules
        '
        Me.Rules.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Rules.CheckBoxes = True
        Me.Rules.CheckItemAtDoubleClick = False
        Me.Rules.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.EmptyColumn, Me.ColumnID, Me.ColumnName, Me.ColumnSourceFolder, Me.ColumnType, Me.ColumnTargetFolder, Me.ColumnSubfolders, Me.ColumnDeleteEachFile, Me.ColumnFilesBeginWith, Me.ColumnFilesNotBeginWith, Me.ColumnFilesEndWith, Me.ColumnFilesNotEndWith, Me.ColumnIncludeReadOnlyFiles, Me.ColumnIncludeSystemFiles, Me.ColumnIncludeHiddenFiles, Me.ColumnFiltersCaseSensitive, Me.ColumnMaxMB, Me.ColumnSkipFolders, Me.ColumnDeleteFiles, Me.ColumnSynchronizeLockedFiles, Me.ColumnSynchronizeEmptySubFolders, Me.ColumnVerifySyncResult, Me.ColumnSynchronizeOnlyIfExistsInSourceAndTargetFolder, Me.ColumnRuleIsChecked, Me.ColumnUseVolumeShadowCopy, Me.ColumnFileNamesMatch, Me.ColumnFileNamesNotMatch, Me.ColumnActionSourceFileAddedTargetFileAdded, Me.ColumnActionSourceFileChangedTargetFileChanged, Me.ColumnActionSourceFileDeletedTargetFileChanged, Me.ColumnActionSourceFileChangedTargetFileDeleted, Me.CopyActionTargetFileNewerThanSourceFile, Me.ColumnDeleteFilesPermanently, Me.ColumnDeleteFilesToRecycleBin, Me.ColumnDeleteFilesToTimeStampedFolder, Me.ColumnNotUsedAnymore, Me.ColumnDeleteTimeStampedFilesFolder, Me.ColumnHistoryFolder, Me.ColumnVerifyResultHashingMethod, Me.ColumnDeleteFilesFromHistory, Me.ColumnDeleteFilesFromHistoryAfterNumber, Me.ColumnDeleteFilesFromHistoryAfterTimeType, Me.ColumnCommandBeforeSynchronization, Me.ColumnCommandAfterSynchronization, Me.ColumnWailUntilCommandIsReady, Me.ColumnUseSyncDatabase, Me.ColumnCompareFilesBy, Me.ColumnRunCommandsAlsoDuringScan, Me.ColumnRuleBackColor, Me.ColumnRuleForeColor, Me.ColumnUseDefaultHistoryLocation, Me.ColumnFilterFilesChangedLastDaysActive, Me.ColumnFilterFilesChangedLastDaysValue, Me.ColumnFilterFilesMaximumSizeActive, Me.ColumnFilterFoldersMaximumDateActive, Me.ColumnFilterFoldersMaximumDateTime, Me.ColumnFilterFoldersSkipSubfoldersActive, Me.ColumnIncludeNTFSJunctions, Me.ColumnSubfoldersToInclude, Me.ColumnSubfoldersToExclude, Me.ColumnFilterFilesSkipZeroByteFiles})
        Me.Rules.ContextMenuStrip = Me.RightMouseClickRules
        Me.Rules.FullRowSelect = True
        Me.Rules.HideSelection = False
        Me.Rules.ImageColumnIndex = 4
        Me.Rules.ImageIndexRefersToSystemImageList = False
        Me.Rules.Location = New System.Drawing.Point(3, 31)
        Me.Rules.Name = "Rules"
        Me.Rules.OwnerDraw = True
        Me.Rules.SelectAll = True
        Me.Rules.SelectionColoring = ListViewEx.SELECTION_COLORING.SyncFoldersColoring
        Me.Rules.Size = New System.Drawing.Size(672, 314)
        Me.Rules.SmallImageList = Me.ImageList1
        Me.Rules.TabIndex = 0
        Me.Rules.UseCompatibleStateImageBehavior = False
        Me.Rules.UseItemBackColorsOfSyncFolders = True
        Me.Rules.UseItemForeColorsOfSyncFolders = True
        Me.Rules.View = System.Windows.Forms.View.Details
        '
        'EmptyColumn
        '
        Me.EmptyColumn.Text = ""
        Me.EmptyColumn.Width = 22
        '
        'ColumnID
        '
        Me.ColumnID.Text = "Rule"
        Me.ColumnID.Width = 45
        '
        'ColumnName
        '
        Me.ColumnName.Text = "Description"
        Me.ColumnName.Width = 150
        '
        'ColumnSourceFolder
        '
        Me.ColumnSourceFolder.Text = "Source folder"
        Me.ColumnSourceFolder.Width = 180
        '
        'ColumnType
        '
        Me.ColumnType.Text = ""
        Me.ColumnType.Width = 32
        '
        'ColumnTargetFolder
        '
        Me.ColumnTargetFolder.Text = "Target folder"
        Me.ColumnTargetFolder.Width = 180
        '
        'Hidden columns
        '
        Me.ColumnSubfolders.Width = 0
        Me.ColumnDeleteEachFile.Width = 0
        Me.ColumnFilesBeginWith.Width = 0
        Me.ColumnFilesNotBeginWith.Width = 0
        Me.ColumnFilesEndWith.Width = 0
        Me.ColumnFilesNotEndWith.Width = 0
        Me.ColumnIncludeReadOnlyFiles.Width = 0
        Me.ColumnIncludeSystemFiles.Width = 0
        Me.ColumnIncludeHiddenFiles.Width = 0
        Me.ColumnFiltersCaseSensitive.Width = 0
        Me.ColumnMaxMB.Width = 0
        Me.ColumnSkipFolders.Width = 0
        Me.ColumnDeleteFiles.Width = 0
        Me.ColumnSynchronizeLockedFiles.Width = 0
        Me.ColumnSynchronizeEmptySubFolders.Width = 0
        Me.ColumnVerifySyncResult.Width = 0
        Me.ColumnSynchronizeOnlyIfExistsInSourceAndTargetFolder.Width = 0
        Me.ColumnRuleIsChecked.Width = 0
        Me.ColumnUseVolumeShadowCopy.Width = 0
        Me.ColumnFileNamesMatch.Width = 0
        Me.ColumnFileNamesNotMatch.Width = 0
        Me.ColumnActionSourceFileAddedTargetFileAdded.Width = 0
        Me.ColumnActionSourceFileChangedTargetFileChanged.Width = 0
        Me.ColumnActionSourceFileDeletedTargetFileChanged.Width = 0
        Me.ColumnActionSourceFileChangedTargetFileDeleted.Width = 0
        Me.CopyActionTargetFileNewerThanSourceFile.Width = 0
        Me.ColumnDeleteFilesPermanently.Width = 0
        Me.ColumnDeleteFilesToRecycleBin.Width = 0
        Me.ColumnDeleteFilesToTimeStampedFolder.Width = 0
        Me.ColumnNotUsedAnymore.Width = 0
        Me.ColumnDeleteTimeStampedFilesFolder.Width = 0
        Me.ColumnHistoryFolder.Width = 0
        Me.ColumnVerifyResultHashingMethod.Width = 0
        Me.ColumnDeleteFilesFromHistory.Width = 0
        Me.ColumnDeleteFilesFromHistoryAfterNumber.Width = 0
        Me.ColumnDeleteFilesFromHistoryAfterTimeType.Width = 0
        Me.ColumnCommandBeforeSynchronization.Width = 0
        Me.ColumnCommandAfterSynchronization.Width = 0
        Me.ColumnWailUntilCommandIsReady.Width = 0
        Me.ColumnUseSyncDatabase.Width = 0
        Me.ColumnCompareFilesBy.Width = 0
        Me.ColumnRunCommandsAlsoDuringScan.Width = 0
        Me.ColumnRuleBackColor.Width = 0
        Me.ColumnRuleForeColor.Width = 0
        Me.ColumnUseDefaultHistoryLocation.Width = 0
        Me.ColumnFilterFilesChangedLastDaysActive.Width = 0
        Me.ColumnFilterFilesChangedLastDaysValue.Width = 0
        Me.ColumnFilterFilesMaximumSizeActive.Width = 0
        Me.ColumnFilterFoldersMaximumDateActive.Width = 0
        Me.ColumnFilterFoldersMaximumDateTime.Width = 0
        Me.ColumnFilterFoldersSkipSubfoldersActive.Width = 0
        Me.ColumnIncludeNTFSJunctions.Width = 0
        Me.ColumnSubfoldersToInclude.Width = 0
        Me.ColumnSubfoldersToExclude.Width = 0
        Me.ColumnFilterFilesSkipZeroByteFiles.Width = 0
        '
        'ComSaveRules
        '
        Me.ComSaveRules.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ComSaveRules.Location = New System.Drawing.Point(3, 351)
        Me.ComSaveRules.Name = "ComSaveRules"
        Me.ComSaveRules.Size = New System.Drawing.Size(80, 23)
        Me.ComSaveRules.TabIndex = 2
        Me.ComSaveRules.Text = "Save"
        Me.ComSaveRules.UseVisualStyleBackColor = True
        '
        'ComTabScan
        '
        Me.ComTabScan.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComTabScan.Location = New System.Drawing.Point(510, 351)
        Me.ComTabScan.Name = "ComTabScan"
        Me.ComTabScan.Size = New System.Drawing.Size(80, 23)
        Me.ComTabScan.TabIndex = 3
        Me.ComTabScan.Text = "Scan"
        Me.ComTabScan.UseVisualStyleBackColor = True
        '
        'ComTabSynchronize
        '
        Me.ComTabSynchronize.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComTabSynchronize.Location = New System.Drawing.Point(595, 351)
        Me.ComTabSynchronize.Name = "ComTabSynchronize"
        Me.ComTabSynchronize.Size = New System.Drawing.Size(80, 23)
        Me.ComTabSynchronize.TabIndex = 4
        Me.ComTabSynchronize.Text = "Synchronize"
        Me.ComTabSynchronize.UseVisualStyleBackColor = True
        '
        'TabPageProcessing
        '
        Me.TabPageProcessing.Controls.Add(Me.InformationFrame)
        Me.TabPageProcessing.Controls.Add(Me.MessageFrame)
        Me.TabPageProcessing.Controls.Add(Me.ComDetails)
        Me.TabPageProcessing.Controls.Add(Me.ComErrors)
        Me.TabPageProcessing.Controls.Add(Me.ComTabScanCopy)
        Me.TabPageProcessing.Controls.Add(Me.ComTabSynchronizeCopy)
        Me.TabPageProcessing.Controls.Add(Me.TmpGroupBoxForMinimumSizeWidth)
        Me.TabPageProcessing.Controls.Add(Me.TmpGroupBoxForMinimumSizeHeight)
        Me.TabPageProcessing.Location = New System.Drawing.Point(4, 25)
        Me.TabPageProcessing.Name = "TabPageProcessing"
        Me.TabPageProcessing.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageProcessing.Size = New System.Drawing.Size(678, 379)
        Me.TabPageProcessing.TabIndex = 1
        Me.TabPageProcessing.Text = "Processing"
        Me.TabPageProcessing.UseVisualStyleBackColor = True
        '
        'InformationFrame
        '
        Me.InformationFrame.Controls.Add(Me.LFilesSynchronized)
        Me.InformationFrame.Controls.Add(Me.LFoldersSynchronized)
        Me.InformationFrame.Controls.Add(Me.LMBSynhronized)
        Me.InformationFrame.Controls.Add(Me.LabelNumberOfErrors)
        Me.InformationFrame.Controls.Add(Me.TotalFiles)
        Me.InformationFrame.Controls.Add(Me.TotalFolders)
        Me.InformationFrame.Controls.Add(Me.TotalBytesSynchronized)
        Me.InformationFrame.Controls.Add(Me.NumberOfErrors)
        Me.InformationFrame.Controls.Add(Me.LFilesDeleted)
        Me.InformationFrame.Controls.Add(Me.LFoldersDeleted)
        Me.InformationFrame.Controls.Add(Me.LMBDeleted)
        Me.InformationFrame.Controls.Add(Me.LabelElapsedTime)
        Me.InformationFrame.Controls.Add(Me.FilesDeleted)
        Me.InformationFrame.Controls.Add(Me.FoldersDeleted)
        Me.InformationFrame.Controls.Add(Me.TotalBytesDeleted)
        Me.InformationFrame.Controls.Add(Me.TotalTimeSpent)
        Me.InformationFrame.Location = New System.Drawing.Point(6, 6)
        Me.InformationFrame.Name = "InformationFrame"
        Me.InformationFrame.Size = New System.Drawing.Size(600, 128)
        Me.InformationFrame.TabIndex = 0
        Me.InformationFrame.TabStop = False
        Me.InformationFrame.Text = "Statistics"
        '
        'LFilesSynchronized
        '
        Me.LFilesSynchronized.AutoSize = True
        Me.LFilesSynchronized.Location = New System.Drawing.Point(10, 22)
        Me.LFilesSynchronized.Name = "LFilesSynchronized"
        Me.LFilesSynchronized.Text = "Files"
        '
        'LFoldersSynchronized
        '
        Me.LFoldersSynchronized.AutoSize = True
        Me.LFoldersSynchronized.Location = New System.Drawing.Point(10, 48)
        Me.LFoldersSynchronized.Name = "LFoldersSynchronized"
        Me.LFoldersSynchronized.Text = "Folders"
        '
        'LMBSynhronized
        '
        Me.LMBSynhronized.AutoSize = True
        Me.LMBSynhronized.Location = New System.Drawing.Point(10, 74)
        Me.LMBSynhronized.Name = "LMBSynhronized"
        Me.LMBSynhronized.Text = "MB"
        '
        'LabelNumberOfErrors
        '
        Me.LabelNumberOfErrors.AutoSize = True
        Me.LabelNumberOfErrors.Location = New System.Drawing.Point(10, 100)
        Me.LabelNumberOfErrors.Name = "LabelNumberOfErrors"
        Me.LabelNumberOfErrors.Text = "Errors"
        '
        'TotalFiles
        '
        Me.TotalFiles.Location = New System.Drawing.Point(160, 19)
        Me.TotalFiles.Name = "TotalFiles"
        Me.TotalFiles.ReadOnly = True
        Me.TotalFiles.Size = New System.Drawing.Size(90, 20)
        Me.TotalFiles.TabStop = False
        Me.TotalFiles.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TotalFolders
        '
        Me.TotalFolders.Location = New System.Drawing.Point(160, 45)
        Me.TotalFolders.Name = "TotalFolders"
        Me.TotalFolders.ReadOnly = True
        Me.TotalFolders.Size = New System.Drawing.Size(90, 20)
        Me.TotalFolders.TabStop = False
        Me.TotalFolders.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TotalBytesSynchronized
        '
        Me.TotalBytesSynchronized.Location = New System.Drawing.Point(160, 71)
        Me.TotalBytesSynchronized.Name = "TotalBytesSynchronized"
        Me.TotalBytesSynchronized.ReadOnly = True
        Me.TotalBytesSynchronized.Size = New System.Drawing.Size(90, 20)
        Me.TotalBytesSynchronized.TabStop = False
        Me.TotalBytesSynchronized.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'NumberOfErrors
        '
        Me.NumberOfErrors.Location = New System.Drawing.Point(160, 97)
        Me.NumberOfErrors.Name = "NumberOfErrors"
        Me.NumberOfErrors.ReadOnly = True
        Me.NumberOfErrors.Size = New System.Drawing.Size(90, 20)
        Me.NumberOfErrors.TabStop = False
        Me.NumberOfErrors.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'LFilesDeleted
        '
        Me.LFilesDeleted.AutoSize = True
        Me.LFilesDeleted.Location = New System.Drawing.Point(300, 22)
        Me.LFilesDeleted.Name = "LFilesDeleted"
        Me.LFilesDeleted.Text = "Files deleted"
        '
        'LFoldersDeleted
        '
        Me.LFoldersDeleted.AutoSize = True
        Me.LFoldersDeleted.Location = New System.Drawing.Point(300, 48)
        Me.LFoldersDeleted.Name = "LFoldersDeleted"
        Me.LFoldersDeleted.Text = "Folders deleted"
        '
        'LMBDeleted
        '
        Me.LMBDeleted.AutoSize = True
        Me.LMBDeleted.Location = New System.Drawing.Point(300, 74)
        Me.LMBDeleted.Name = "LMBDeleted"
        Me.LMBDeleted.Text = "MB deleted"
        '
        'LabelElapsedTime
        '
        Me.LabelElapsedTime.AutoSize = True
        Me.LabelElapsedTime.Location = New System.Drawing.Point(300, 100)
        Me.LabelElapsedTime.Name = "LabelElapsedTime"
        Me.LabelElapsedTime.Text = "Elapsed time"
        '
        'FilesDeleted
        '
        Me.FilesDeleted.Location = New System.Drawing.Point(500, 19)
        Me.FilesDeleted.Name = "FilesDeleted"
        Me.FilesDeleted.ReadOnly = True
        Me.FilesDeleted.Size = New System.Drawing.Size(90, 20)
        Me.FilesDeleted.TabStop = False
        Me.FilesDeleted.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'FoldersDeleted
        '
        Me.FoldersDeleted.Location = New System.Drawing.Point(500, 45)
        Me.FoldersDeleted.Name = "FoldersDeleted"
        Me.FoldersDeleted.ReadOnly = True
        Me.FoldersDeleted.Size = New System.Drawing.Size(90, 20)
        Me.FoldersDeleted.TabStop = False
        Me.FoldersDeleted.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TotalBytesDeleted
        '
        Me.TotalBytesDeleted.Location = New System.Drawing.Point(500, 71)
        Me.TotalBytesDeleted.Name = "TotalBytesDeleted"
        Me.TotalBytesDeleted.ReadOnly = True
        Me.TotalBytesDeleted.Size = New System.Drawing.Size(90, 20)
        Me.TotalBytesDeleted.TabStop = False
        Me.TotalBytesDeleted.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TotalTimeSpent
        '
        Me.TotalTimeSpent.Location = New System.Drawing.Point(500, 97)
        Me.TotalTimeSpent.Name = "TotalTimeSpent"
        Me.TotalTimeSpent.ReadOnly = True
        Me.TotalTimeSpent.Size = New System.Drawing.Size(90, 20)
        Me.TotalTimeSpent.TabStop = False
        Me.TotalTimeSpent.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'MessageFrame
        '
        Me.MessageFrame.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MessageFrame.Controls.Add(Me.LabelProgressMessage)
        Me.MessageFrame.Controls.Add(Me.StatusLabel)
        Me.MessageFrame.Controls.Add(Me.LabelProgressSpeed)
        Me.MessageFrame.Controls.Add(Me.SpeedLabel)
        Me.MessageFrame.Location = New System.Drawing.Point(6, 140)
        Me.MessageFrame.Name = "MessageFrame"
        Me.MessageFrame.Size = New System.Drawing.Size(666, 70)
        Me.MessageFrame.TabIndex = 1
        Me.MessageFrame.TabStop = False
        Me.MessageFrame.Text = "Progress"
        '
        'LabelProgressMessage
        '
        Me.LabelProgressMessage.AutoSize = True
        Me.LabelProgressMessage.Location = New System.Drawing.Point(10, 22)
        Me.LabelProgressMessage.Name = "LabelProgressMessage"
        Me.LabelProgressMessage.Text = "Message"
        '
        'StatusLabel
        '
        Me.StatusLabel.AutoEllipsis = True
        Me.StatusLabel.AutoSize = True
        Me.StatusLabel.Location = New System.Drawing.Point(80, 22)
        Me.StatusLabel.Name = "StatusLabel"
        '
        'LabelProgressSpeed
        '
        Me.LabelProgressSpeed.AutoSize = True
        Me.LabelProgressSpeed.Location = New System.Drawing.Point(10, 46)
        Me.LabelProgressSpeed.Name = "LabelProgressSpeed"
        Me.LabelProgressSpeed.Text = "Speed"
        '
        'SpeedLabel
        '
        Me.SpeedLabel.AutoSize = True
        Me.SpeedLabel.Location = New System.Drawing.Point(80, 46)
        Me.SpeedLabel.Name = "SpeedLabel"
        '
        'ComDetails
        '
        Me.ComDetails.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ComDetails.Enabled = False
        Me.ComDetails.Location = New System.Drawing.Point(3, 351)
        Me.ComDetails.Name = "ComDetails"
        Me.ComDetails.Size = New System.Drawing.Size(80, 23)
        Me.ComDetails.TabIndex = 2
        Me.ComDetails.Text = "Details"
        Me.ComDetails.UseVisualStyleBackColor = True
        '
        'ComErrors
        '
        Me.ComErrors.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ComErrors.Enabled = False
        Me.ComErrors.Location = New System.Drawing.Point(88, 351)
        Me.ComErrors.Name = "ComErrors"
        Me.ComErrors.Size = New System.Drawing.Size(80, 23)
        Me.ComErrors.TabIndex = 3
        Me.ComErrors.Text = "Errors"
        Me.ComErrors.UseVisualStyleBackColor = True
        '
        'ComTabScanCopy
        '
        Me.ComTabScanCopy.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComTabScanCopy.Location = New System.Drawing.Point(510, 351)
        Me.ComTabScanCopy.Name = "ComTabScanCopy"
        Me.ComTabScanCopy.Size = New System.Drawing.Size(80, 23)
        Me.ComTabScanCopy.TabIndex = 4
        Me.ComTabScanCopy.Text = "Scan"
        Me.ComTabScanCopy.UseVisualStyleBackColor = True
        '
        'ComTabSynchronizeCopy
        '
        Me.ComTabSynchronizeCopy.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComTabSynchronizeCopy.Location = New System.Drawing.Point(595, 351)
        Me.ComTabSynchronizeCopy.Name = "ComTabSynchronizeCopy"
        Me.ComTabSynchronizeCopy.Size = New System.Drawing.Size(80, 23)
        Me.ComTabSynchronizeCopy.TabIndex = 5
        Me.ComTabSynchronizeCopy.Text = "Synchronize"
        Me.ComTabSynchronizeCopy.UseVisualStyleBackColor = True
        '
        'TmpGroupBoxForMinimumSizeWidth
        '
        Me.TmpGroupBoxForMinimumSizeWidth.Location = New System.Drawing.Point(0, 0)
        Me.TmpGroupBoxForMinimumSizeWidth.Name = "TmpGroupBoxForMinimumSizeWidth"
        Me.TmpGroupBoxForMinimumSizeWidth.Size = New System.Drawing.Size(640, 10)
        Me.TmpGroupBoxForMinimumSizeWidth.TabStop = False
        '
        'TmpGroupBoxForMinimumSizeHeight
        '
        Me.TmpGroupBoxForMinimumSizeHeight.Location = New System.Drawing.Point(0, 0)
        Me.TmpGroupBoxForMinimumSizeHeight.Name = "TmpGroupBoxForMinimumSizeHeight"
        Me.TmpGroupBoxForMinimumSizeHeight.Size = New System.Drawing.Size(10, 216)
        Me.TmpGroupBoxForMinimumSizeHeight.TabStop = False
        '
        'MainForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(700, 460)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.MainMenu)
        Me.Icon = My.Resources.SyncFolders_small
        Me.MainMenuStrip = Me.MainMenu
        Me.Name = "MainForm"
        Me.Text = "SyncFolders"
        Me.MainMenu.ResumeLayout(False)
        Me.MainMenu.PerformLayout()
        Me.SystemTrayMenu.ResumeLayout(False)
        Me.RightMouseClickRules.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.PicTureBoxTopBanner, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        Me.SplitContainer2.Panel2.PerformLayout()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.ResumeLayout(False)
        Me.ToolStripSettings.ResumeLayout(False)
        Me.ToolStripSettings.PerformLayout()
        CType(Me.ProgressIndicatorImage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPageRules.ResumeLayout(False)
        Me.TabPageRules.PerformLayout()
        Me.ToolStripRulesFile.ResumeLayout(False)
        Me.ToolStripRulesFile.PerformLayout()
        Me.TabPageProcessing.ResumeLayout(False)
        Me.InformationFrame.ResumeLayout(False)
        Me.InformationFrame.PerformLayout()
        Me.MessageFrame.ResumeLayout(False)
        Me.MessageFrame.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub


    Friend WithEvents MainMenu As System.Windows.Forms.MenuStrip
    Friend WithEvents OpenFileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents SaveFileDialog As System.Windows.Forms.SaveFileDialog
    Friend WithEvents Help As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TrayIcon As System.Windows.Forms.NotifyIcon
    Friend WithEvents SystemTrayMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents SystemTrayOpen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SystemTrayStopCurrentProcess As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator12 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SystemTrayExitProgram As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RightMouseClickRules As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents RightMouseIncludeRule As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator14 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents RightMouseExploreSourceFolder As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RightMouseExploreTargetFolder As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator15 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents RightMouseCopyRule As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RightMouseDeleteRule As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator13 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents RightMouseMoveRuleUp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RightMouseMoveRuleDown As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripRulesFile As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripSeparator18 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Rules As ListViewEx
    Friend WithEvents EmptyColumn As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnID As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnName As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnSourceFolder As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnType As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnTargetFolder As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnSubfolders As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnDeleteEachFile As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnFilesBeginWith As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnFilesNotBeginWith As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnFilesEndWith As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnFilesNotEndWith As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnIncludeReadOnlyFiles As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnIncludeSystemFiles As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnIncludeHiddenFiles As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnFiltersCaseSensitive As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnMaxMB As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnSkipFolders As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnDeleteFiles As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnSynchronizeLockedFiles As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnSynchronizeEmptySubFolders As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnVerifySyncResult As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnSynchronizeOnlyIfExistsInSourceAndTargetFolder As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnRuleIsChecked As System.Windows.Forms.ColumnHeader
    Friend WithEvents EnableLoggingnotVisibleToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ComTabSynchronize As System.Windows.Forms.Button
    Friend WithEvents ComTabScan As System.Windows.Forms.Button
    Friend WithEvents ToolStripLastLabel As System.Windows.Forms.ToolStripLabel
End Class

Partial Class EditRuleForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.OK_Button = New System.Windows.Forms.Button
        Me.Cancel_Button = New System.Windows.Forms.Button
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabGeneral = New System.Windows.Forms.TabPage
        Me.GroupBoxGeneral = New System.Windows.Forms.GroupBox
        Me.LabelTargetFolder = New System.Windows.Forms.LinkLabel
        Me.LabelSourceFolder = New System.Windows.Forms.LinkLabel
        Me.RuleDescription = New System.Windows.Forms.TextBox
        Me.IncludeSubFolders = New System.Windows.Forms.CheckBox
        Me.TargetFolder = New System.Windows.Forms.TextBox
        Me.SourceFolder = New System.Windows.Forms.TextBox
        Me.LabelDescription = New System.Windows.Forms.Label
        Me.GroupBoxAction = New System.Windows.Forms.GroupBox
        Me.SyncTypeSynchronize = New System.Windows.Forms.RadioButton
        Me.SyncTypeBackup = New System.Windows.Forms.RadioButton
        Me.SyncTypeCopy = New System.Windows.Forms.RadioButton
        Me.TabFilters = New System.Windows.Forms.TabPage
        Me.GroupBoxAttributeFilters = New System.Windows.Forms.GroupBox
        Me.MaxMB = New System.Windows.Forms.NumericUpDown
        Me.FilterIncludeHidden = New System.Windows.Forms.CheckBox
        Me.FilterIncludeSystem = New System.Windows.Forms.CheckBox
        Me.FilterIncludeReadOnly = New System.Windows.Forms.CheckBox
        Me.GroupBoxFileFilter = New System.Windows.Forms.GroupBox
        Me.FilterFileNotEnd = New System.Windows.Forms.TextBox
        Me.FilterFileEnd = New System.Windows.Forms.TextBox
        Me.TabAdvanced = New System.Windows.Forms.TabPage
        Me.GroupBoxAdvancedOptions = New System.Windows.Forms.GroupBox
        Me.VerifySynchronizationResult = New System.Windows.Forms.CheckBox
        Me.SyncLockedFiles = New System.Windows.Forms.CheckBox
        Me.SyncOnlyIfFilesExistOnBothSides = New System.Windows.Forms.CheckBox
        Me.RuleNumber = New System.Windows.Forms.TextBox
        Me.LabelRuleNumber = New System.Windows.Forms.Label
        Me.GroupBoxFilterOther = New System.Windows.Forms.GroupBox
        Me.ButtonPreviousRule = New System.Windows.Forms.Button
        Me.ButtonNextRule = New System.Windows.Forms.Button
        Me.RuleChecked = New System.Windows.Forms.CheckBox
        Me.LabelSyncTypeExplanation = New System.Windows.Forms.Label
        Me.SyncEmptySubFolders = New System.Windows.Forms.CheckBox
        Me.UseShadowVolumeCopy = New System.Windows.Forms.CheckBox
        Me.FilterFileShouldNotMatch = New System.Windows.Forms.TextBox
        Me.FilterFileShouldMatch = New System.Windows.Forms.TextBox
        Me.TabCompare = New System.Windows.Forms.TabPage
        Me.GroupBoxSyncConflicts = New System.Windows.Forms.GroupBox
        Me.ActionSourceFileChangedTargetFileDeleted = New System.Windows.Forms.ComboBox
        Me.ActionSourceFileDeletedTargetFileChanged = New System.Windows.Forms.ComboBox
        Me.ActionSourceFileChangedTargetFileChanged = New System.Windows.Forms.ComboBox
        Me.ActionSourceFileAddedTargetFileAdded = New System.Windows.Forms.ComboBox
        Me.LabelActionSourceFileAddedTargetFileAdded = New System.Windows.Forms.Label
        Me.LabelActionSourceFileChangedTargetFileDeleted = New System.Windows.Forms.Label
        Me.LabelActionSourceFileDeletedTargetFileChanged = New System.Windows.Forms.Label
        Me.LabelActionSourceFileChangedTargetFileChanged = New System.Windows.Forms.Label
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.GroupBoxCopyConflicts = New System.Windows.Forms.GroupBox
        Me.CopyActionTargetFileNewerThanSourceFile = New System.Windows.Forms.ComboBox
        Me.LabelCopyActionTargetFileNewerThanSourceFile = New System.Windows.Forms.Label
        Me.VerifyResultWithCRC = New System.Windows.Forms.RadioButton
        Me.VerifyResultWithSHA1 = New System.Windows.Forms.RadioButton
        Me.VerifyResultWithMD5 = New System.Windows.Forms.RadioButton
        Me.TabVersioning = New System.Windows.Forms.TabPage
        Me.GroupBoxHandlingDeletedFiles = New System.Windows.Forms.GroupBox
        Me.HistoryFolder = New System.Windows.Forms.TextBox
        Me.DeleteTimeStampedFilesToFolder = New System.Windows.Forms.RadioButton
        Me.DeleteFilesToTimeStampedFolder = New System.Windows.Forms.RadioButton
        Me.DeleteFilesPermanently = New System.Windows.Forms.RadioButton
        Me.DeleteFilesToRecycleBin = New System.Windows.Forms.RadioButton
        Me.GroupBoxHistory = New System.Windows.Forms.GroupBox
        Me.DeleteMovedFilesAfterTimeType = New System.Windows.Forms.ComboBox
        Me.DeleteMovedFilesAfterNumber = New System.Windows.Forms.NumericUpDown
        Me.DeleteFilesFromHistory = New System.Windows.Forms.CheckBox
        Me.LinkLabelHistoryFolder = New System.Windows.Forms.LinkLabel
        Me.CommandAfterSynchronization = New System.Windows.Forms.TextBox
        Me.LabelCommandAfterSync = New System.Windows.Forms.Label
        Me.CommandBeforeSynchronization = New System.Windows.Forms.TextBox
        Me.LabelCommandBeforeSync = New System.Windows.Forms.Label
        Me.GroupBoxCommands = New System.Windows.Forms.GroupBox
        Me.WaitUntilCommandIsReady = New System.Windows.Forms.CheckBox
        Me.UseSyncDatabase = New System.Windows.Forms.CheckBox
        Me.GroupBoxComparison = New System.Windows.Forms.GroupBox
        Me.CompareFilesByContent = New System.Windows.Forms.RadioButton
        Me.CompareFilesByDateAndSize = New System.Windows.Forms.RadioButton
        Me.RunCommandsAlsoDuringScan = New System.Windows.Forms.CheckBox
        Me.UseDefaultHistoryLocation = New System.Windows.Forms.CheckBox
        Me.LabelNoteCompareFilesByContent = New System.Windows.Forms.Label
        Me.PictureBoxCopy = New System.Windows.Forms.PictureBox
        Me.PictureBoxSynchronize = New System.Windows.Forms.PictureBox
        Me.PictureBoxBackup = New System.Windows.Forms.PictureBox
        Me.LabelFilesChangedLastDays_2 = New System.Windows.Forms.Label
        Me.FilterFilesChangedLastDaysValue = New System.Windows.Forms.NumericUpDown
        Me.FilterFilesChangedLastDaysActive = New System.Windows.Forms.CheckBox
        Me.LinkLabelFolderFilter = New System.Windows.Forms.LinkLabel
        Me.FilterFilesMaximumSizeActive = New System.Windows.Forms.CheckBox
        Me.LabelFilterFilesMaximumSize_2 = New System.Windows.Forms.Label
        Me.LinkLabelFilterFileShouldMatch = New System.Windows.Forms.LinkLabel
        Me.LinkLabelFilterFileShouldNotMatch = New System.Windows.Forms.LinkLabel
        Me.FilterFoldersMaximumDateActive = New System.Windows.Forms.CheckBox
        Me.FilterFoldersMaximumDateDate = New System.Windows.Forms.DateTimePicker
        Me.FilterFoldersMaximumDateTime = New System.Windows.Forms.DateTimePicker
        Me.FilterFoldersSkipSubfoldersActive = New System.Windows.Forms.CheckBox
        Me.IncludeNTFSJunctions = New System.Windows.Forms.CheckBox
        Me.CompareFilesBySize = New System.Windows.Forms.RadioButton
        Me.FilterFilesSkipZeroByteFiles = New System.Windows.Forms.CheckBox
        Me.CompareFilesByDateOnly = New System.Windows.Forms.RadioButton
        Me.TabControl1.SuspendLayout()
        Me.TabGeneral.SuspendLayout()
        Me.GroupBoxGeneral.SuspendLayout()
        Me.GroupBoxAction.SuspendLayout()
        Me.TabFilters.SuspendLayout()
        Me.GroupBoxAttributeFilters.SuspendLayout()
        Me.GroupBoxFileFilter.SuspendLayout()
        Me.TabAdvanced.SuspendLayout()
        Me.GroupBoxAdvancedOptions.SuspendLayout()
        Me.GroupBoxFilterOther.SuspendLayout()
        Me.TabCompare.SuspendLayout()
        Me.GroupBoxSyncConflicts.SuspendLayout()
        Me.GroupBoxCopyConflicts.SuspendLayout()
        Me.TabVersioning.SuspendLayout()
        Me.GroupBoxHandlingDeletedFiles.SuspendLayout()
        Me.GroupBoxHistory.SuspendLayout()
        Me.GroupBoxCommands.SuspendLayout()
        Me.GroupBoxComparison.SuspendLayout()
        CType(Me.MaxMB, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DeleteMovedFilesAfterNumber, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBoxCopy, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBoxSynchronize, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBoxBackup, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FilterFilesChangedLastDaysValue, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabGeneral)
        Me.TabControl1.Controls.Add(Me.TabFilters)
        Me.TabControl1.Controls.Add(Me.TabCompare)
        Me.TabControl1.Controls.Add(Me.TabVersioning)
        Me.TabControl1.Controls.Add(Me.TabAdvanced)
        Me.TabControl1.Location = New System.Drawing.Point(6, 6)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(588, 372)
        Me.TabControl1.TabIndex = 0
        '
        'TabGeneral
        '
        Me.TabGeneral.Controls.Add(Me.GroupBoxGeneral)
        Me.TabGeneral.Controls.Add(Me.GroupBoxAction)
        Me.TabGeneral.Location = New System.Drawing.Point(4, 22)
        Me.TabGeneral.Name = "TabGeneral"
        Me.TabGeneral.Padding = New System.Windows.Forms.Padding(3)
        Me.TabGeneral.Size = New System.Drawing.Size(580, 346)
        Me.TabGeneral.TabIndex = 0
        Me.TabGeneral.Text = "General"
        Me.TabGeneral.UseVisualStyleBackColor = True
        '
        'GroupBoxGeneral
        '
        Me.GroupBoxGeneral.Controls.Add(Me.LabelRuleNumber)
        Me.GroupBoxGeneral.Controls.Add(Me.RuleNumber)
        Me.GroupBoxGeneral.Controls.Add(Me.RuleChecked)
        Me.GroupBoxGeneral.Controls.Add(Me.LabelSourceFolder)
        Me.GroupBoxGeneral.Controls.Add(Me.SourceFolder)
        Me.GroupBoxGeneral.Controls.Add(Me.LabelTargetFolder)
        Me.GroupBoxGeneral.Controls.Add(Me.TargetFolder)
        Me.GroupBoxGeneral.Controls.Add(Me.LabelDescription)
        Me.GroupBoxGeneral.Controls.Add(Me.RuleDescription)
        Me.GroupBoxGeneral.Controls.Add(Me.IncludeSubFolders)
        Me.GroupBoxGeneral.Location = New System.Drawing.Point(6, 6)
        Me.GroupBoxGeneral.Name = "GroupBoxGeneral"
        Me.GroupBoxGeneral.Size = New System.Drawing.Size(566, 152)
        Me.GroupBoxGeneral.TabIndex = 0
        Me.GroupBoxGeneral.Text = "General"
        '
        'LabelRuleNumber
        '
        Me.LabelRuleNumber.AutoSize = True
        Me.LabelRuleNumber.Location = New System.Drawing.Point(10, 24)
        Me.LabelRuleNumber.Name = "LabelRuleNumber"
        Me.LabelRuleNumber.Size = New System.Drawing.Size(29, 13)
        Me.LabelRuleNumber.TabIndex = 0
        Me.LabelRuleNumber.Text = "Rule"
        '
        'RuleNumber
        '
        Me.RuleNumber.Location = New System.Drawing.Point(110, 21)
        Me.RuleNumber.Name = "RuleNumber"
        Me.RuleNumber.ReadOnly = True
        Me.RuleNumber.Size = New System.Drawing.Size(50, 20)
        Me.RuleNumber.TabIndex = 1
        Me.RuleNumber.TabStop = False
        '
        'RuleChecked
        '
        Me.RuleChecked.AutoSize = True
        Me.RuleChecked.Location = New System.Drawing.Point(170, 24)
        Me.RuleChecked.Name = "RuleChecked"
        Me.RuleChecked.Size = New System.Drawing.Size(15, 14)
        Me.RuleChecked.TabIndex = 2
        Me.RuleChecked.UseVisualStyleBackColor = True
        '
        'LabelSourceFolder
        '
        Me.LabelSourceFolder.AutoSize = True
        Me.LabelSourceFolder.Location = New System.Drawing.Point(10, 50)
        Me.LabelSourceFolder.Name = "LabelSourceFolder"
        Me.LabelSourceFolder.Size = New System.Drawing.Size(70, 13)
        Me.LabelSourceFolder.TabIndex = 3
        Me.LabelSourceFolder.Text = "Source Folder"
        '
        'SourceFolder
        '
        Me.SourceFolder.AllowDrop = True
        Me.SourceFolder.Location = New System.Drawing.Point(110, 47)
        Me.SourceFolder.Name = "SourceFolder"
        Me.SourceFolder.Size = New System.Drawing.Size(448, 20)
        Me.SourceFolder.TabIndex = 4
        '
        'LabelTargetFolder
        '
        Me.LabelTargetFolder.AutoSize = True
        Me.LabelTargetFolder.Location = New System.Drawing.Point(10, 76)
        Me.LabelTargetFolder.Name = "LabelTargetFolder"
        Me.LabelTargetFolder.Size = New System.Drawing.Size(67, 13)
        Me.LabelTargetFolder.TabIndex = 5
        Me.LabelTargetFolder.Text = "Target Folder"
        '
        'TargetFolder
        '
        Me.TargetFolder.AllowDrop = True
        Me.TargetFolder.Location = New System.Drawing.Point(110, 73)
        Me.TargetFolder.Name = "TargetFolder"
        Me.TargetFolder.Size = New System.Drawing.Size(448, 20)
        Me.TargetFolder.TabIndex = 6
        '
        'LabelDescription
        '
        Me.LabelDescription.AutoSize = True
        Me.LabelDescription.Location = New System.Drawing.Point(10, 102)
        Me.LabelDescription.Name = "LabelDescription"
        Me.LabelDescription.Size = New System.Drawing.Size(60, 13)
        Me.LabelDescription.TabIndex = 7
        Me.LabelDescription.Text = "Description"
        '
        'RuleDescription
        '
        Me.RuleDescription.Location = New System.Drawing.Point(110, 99)
        Me.RuleDescription.Name = "RuleDescription"
        Me.RuleDescription.Size = New System.Drawing.Size(448, 20)
        Me.RuleDescription.TabIndex = 8
        '
        'IncludeSubFolders
        '
        Me.IncludeSubFolders.AutoSize = True
        Me.IncludeSubFolders.Location = New System.Drawing.Point(110, 125)
        Me.IncludeSubFolders.Name = "IncludeSubFolders"
        Me.IncludeSubFolders.Size = New System.Drawing.Size(112, 17)
        Me.IncludeSubFolders.TabIndex = 9
        Me.IncludeSubFolders.Text = "Include subfolders"
        Me.IncludeSubFolders.UseVisualStyleBackColor = True
        '
        'GroupBoxAction
        '
        Me.GroupBoxAction.Controls.Add(Me.PictureBoxCopy)
        Me.GroupBoxAction.Controls.Add(Me.SyncTypeCopy)
        Me.GroupBoxAction.Controls.Add(Me.PictureBoxBackup)
        Me.GroupBoxAction.Controls.Add(Me.SyncTypeBackup)
        Me.GroupBoxAction.Controls.Add(Me.PictureBoxSynchronize)
        Me.GroupBoxAction.Controls.Add(Me.SyncTypeSynchronize)
        Me.GroupBoxAction.Controls.Add(Me.LabelSyncTypeExplanation)
        Me.GroupBoxAction.Location = New System.Drawing.Point(6, 164)
        Me.GroupBoxAction.Name = "GroupBoxAction"
        Me.GroupBoxAction.Size = New System.Drawing.Size(566, 176)
        Me.GroupBoxAction.TabIndex = 1
        Me.GroupBoxAction.Text = "Action"
        '
        'PictureBoxCopy
        '
        Me.PictureBoxCopy.BackColor = System.Drawing.Color.Transparent
        Me.PictureBoxCopy.Image = Global.SyncFolders.My.Resources.Resources.Rule_Copy_Normal.ToBitmap()
        Me.PictureBoxCopy.Location = New System.Drawing.Point(29, 26)
        Me.PictureBoxCopy.Name = "PictureBoxCopy"
        Me.PictureBoxCopy.Size = New System.Drawing.Size(16, 16)
        Me.PictureBoxCopy.TabIndex = 0
        Me.PictureBoxCopy.TabStop = False
        '
        'SyncTypeCopy
        '
        Me.SyncTypeCopy.AutoSize = True
        Me.SyncTypeCopy.Location = New System.Drawing.Point(12, 26)
        Me.SyncTypeCopy.Name = "SyncTypeCopy"
        Me.SyncTypeCopy.Size = New System.Drawing.Size(80, 17)
        Me.SyncTypeCopy.TabIndex = 1
        Me.SyncTypeCopy.Text = "Copy"
        Me.SyncTypeCopy.UseVisualStyleBackColor = True
        '
        'PictureBoxBackup
        '
        Me.PictureBoxBackup.BackColor = System.Drawing.Color.Transparent
        Me.PictureBoxBackup.Image = Global.SyncFolders.My.Resources.Resources.Rule_Backup_Normal.ToBitmap()
        Me.PictureBoxBackup.Location = New System.Drawing.Point(29, 56)
        Me.PictureBoxBackup.Name = "PictureBoxBackup"
        Me.PictureBoxBackup.Size = New System.Drawing.Size(16, 16)
        Me.PictureBoxBackup.TabIndex = 2
        Me.PictureBoxBackup.TabStop = False
        '
        'SyncTypeBackup
        '
        Me.SyncTypeBackup.AutoSize = True
        Me.SyncTypeBackup.Location = New System.Drawing.Point(12, 56)
        Me.SyncTypeBackup.Name = "SyncTypeBackup"
        Me.SyncTypeBackup.Size = New System.Drawing.Size(80, 17)
        Me.SyncTypeBackup.TabIndex = 3
        Me.SyncTypeBackup.Text = "Backup"
        Me.SyncTypeBackup.UseVisualStyleBackColor = True
        '
        'PictureBoxSynchronize
        '
        Me.PictureBoxSynchronize.BackColor = System.Drawing.Color.Transparent
        Me.PictureBoxSynchronize.Image = Global.SyncFolders.My.Resources.Resources.Rule_Synchronize_Normal.ToBitmap()
        Me.PictureBoxSynchronize.Location = New System.Drawing.Point(29, 86)
        Me.PictureBoxSynchronize.Name = "PictureBoxSynchronize"
        Me.PictureBoxSynchronize.Size = New System.Drawing.Size(16, 16)
        Me.PictureBoxSynchronize.TabIndex = 4
        Me.PictureBoxSynchronize.TabStop = False
        '
        'SyncTypeSynchronize
        '
        Me.SyncTypeSynchronize.AutoSize = True
        Me.SyncTypeSynchronize.Location = New System.Drawing.Point(12, 86)
        Me.SyncTypeSynchronize.Name = "SyncTypeSynchronize"
        Me.SyncTypeSynchronize.Size = New System.Drawing.Size(100, 17)
        Me.SyncTypeSynchronize.TabIndex = 5
        Me.SyncTypeSynchronize.Text = "Synchronize"
        Me.SyncTypeSynchronize.UseVisualStyleBackColor = True
        '
        'LabelSyncTypeExplanation
        '
        Me.LabelSyncTypeExplanation.Location = New System.Drawing.Point(160, 26)
        Me.LabelSyncTypeExplanation.Name = "LabelSyncTypeExplanation"
        Me.LabelSyncTypeExplanation.Size = New System.Drawing.Size(398, 140)
        Me.LabelSyncTypeExplanation.TabIndex = 6
        '
        'TabFilters
        '
        Me.TabFilters.Controls.Add(Me.GroupBoxFileFilter)
        Me.TabFilters.Controls.Add(Me.GroupBoxAttributeFilters)
        Me.TabFilters.Controls.Add(Me.GroupBoxFilterOther)
        Me.TabFilters.Location = New System.Drawing.Point(4, 22)
        Me.TabFilters.Name = "TabFilters"
        Me.TabFilters.Padding = New System.Windows.Forms.Padding(3)
        Me.TabFilters.Size = New System.Drawing.Size(580, 346)
        Me.TabFilters.TabIndex = 1
        Me.TabFilters.Text = "Filters"
        Me.TabFilters.UseVisualStyleBackColor = True
        '
        'GroupBoxFileFilter
        '
        Me.GroupBoxFileFilter.Controls.Add(Me.LinkLabelFilterFileShouldMatch)
        Me.GroupBoxFileFilter.Controls.Add(Me.FilterFileShouldMatch)
        Me.GroupBoxFileFilter.Controls.Add(Me.LinkLabelFilterFileShouldNotMatch)
        Me.GroupBoxFileFilter.Controls.Add(Me.FilterFileShouldNotMatch)
        Me.GroupBoxFileFilter.Controls.Add(Me.FilterFileEnd)
        Me.GroupBoxFileFilter.Controls.Add(Me.FilterFileNotEnd)
        Me.GroupBoxFileFilter.Location = New System.Drawing.Point(6, 6)
        Me.GroupBoxFileFilter.Name = "GroupBoxFileFilter"
        Me.GroupBoxFileFilter.Size = New System.Drawing.Size(566, 78)
        Me.GroupBoxFileFilter.TabIndex = 0
        Me.GroupBoxFileFilter.Text = "File Name Filters"
        '
        'LinkLabelFilterFileShouldMatch
        '
        Me.LinkLabelFilterFileShouldMatch.AutoSize = True
        Me.LinkLabelFilterFileShouldMatch.Location = New System.Drawing.Point(10, 24)
        Me.LinkLabelFilterFileShouldMatch.Name = "LinkLabelFilterFileShouldMatch"
        Me.LinkLabelFilterFileShouldMatch.Size = New System.Drawing.Size(133, 13)
        Me.LinkLabelFilterFileShouldMatch.TabIndex = 0
        Me.LinkLabelFilterFileShouldMatch.Text = "File names that must match"
        '
        'FilterFileShouldMatch
        '
        Me.FilterFileShouldMatch.Location = New System.Drawing.Point(200, 21)
        Me.FilterFileShouldMatch.Name = "FilterFileShouldMatch"
        Me.FilterFileShouldMatch.Size = New System.Drawing.Size(358, 20)
        Me.FilterFileShouldMatch.TabIndex = 1
        '
        'LinkLabelFilterFileShouldNotMatch
        '
        Me.LinkLabelFilterFileShouldNotMatch.AutoSize = True
        Me.LinkLabelFilterFileShouldNotMatch.Location = New System.Drawing.Point(10, 50)
        Me.LinkLabelFilterFileShouldNotMatch.Name = "LinkLabelFilterFileShouldNotMatch"
        Me.LinkLabelFilterFileShouldNotMatch.Size = New System.Drawing.Size(150, 13)
        Me.LinkLabelFilterFileShouldNotMatch.TabIndex = 2
        Me.LinkLabelFilterFileShouldNotMatch.Text = "File names that must not match"
        '
        'FilterFileShouldNotMatch
        '
        Me.FilterFileShouldNotMatch.Location = New System.Drawing.Point(200, 47)
        Me.FilterFileShouldNotMatch.Name = "FilterFileShouldNotMatch"
        Me.FilterFileShouldNotMatch.Size = New System.Drawing.Size(358, 20)
        Me.FilterFileShouldNotMatch.TabIndex = 3
        '
        'FilterFileEnd
        '
        Me.FilterFileEnd.Location = New System.Drawing.Point(200, 21)
        Me.FilterFileEnd.Name = "FilterFileEnd"
        Me.FilterFileEnd.Size = New System.Drawing.Size(60, 20)
        Me.FilterFileEnd.TabIndex = 4
        Me.FilterFileEnd.Visible = False
        '
        'FilterFileNotEnd
        '
        Me.FilterFileNotEnd.Location = New System.Drawing.Point(200, 47)
        Me.FilterFileNotEnd.Name = "FilterFileNotEnd"
        Me.FilterFileNotEnd.Size = New System.Drawing.Size(60, 20)
        Me.FilterFileNotEnd.TabIndex = 5
        Me.FilterFileNotEnd.Visible = False
        '
        'GroupBoxAttributeFilters
        '
        Me.GroupBoxAttributeFilters.Controls.Add(Me.FilterIncludeReadOnly)
        Me.GroupBoxAttributeFilters.Controls.Add(Me.FilterIncludeSystem)
        Me.GroupBoxAttributeFilters.Controls.Add(Me.FilterIncludeHidden)
        Me.GroupBoxAttributeFilters.Location = New System.Drawing.Point(6, 90)
        Me.GroupBoxAttributeFilters.Name = "GroupBoxAttributeFilters"
        Me.GroupBoxAttributeFilters.Size = New System.Drawing.Size(566, 46)
        Me.GroupBoxAttributeFilters.TabIndex = 1
        Me.GroupBoxAttributeFilters.Text = "Include"
        '
        'FilterIncludeReadOnly
        '
        Me.FilterIncludeReadOnly.AutoSize = True
        Me.FilterIncludeReadOnly.Location = New System.Drawing.Point(10, 19)
        Me.FilterIncludeReadOnly.Name = "FilterIncludeReadOnly"
        Me.FilterIncludeReadOnly.Size = New System.Drawing.Size(170, 17)
        Me.FilterIncludeReadOnly.TabIndex = 0
        Me.FilterIncludeReadOnly.Text = "Read-only files and folders"
        Me.FilterIncludeReadOnly.UseVisualStyleBackColor = True
        '
        'FilterIncludeSystem
        '
        Me.FilterIncludeSystem.AutoSize = True
        Me.FilterIncludeSystem.Location = New System.Drawing.Point(200, 19)
        Me.FilterIncludeSystem.Name = "FilterIncludeSystem"
        Me.FilterIncludeSystem.Size = New System.Drawing.Size(155, 17)
        Me.FilterIncludeSystem.TabIndex = 1
        Me.FilterIncludeSystem.Text = "System files and folders"
        Me.FilterIncludeSystem.UseVisualStyleBackColor = True
        '
        'FilterIncludeHidden
        '
        Me.FilterIncludeHidden.AutoSize = True
        Me.FilterIncludeHidden.Location = New System.Drawing.Point(390, 19)
        Me.FilterIncludeHidden.Name = "FilterIncludeHidden"
        Me.FilterIncludeHidden.Size = New System.Drawing.Size(155, 17)
        Me.FilterIncludeHidden.TabIndex = 2
        Me.FilterIncludeHidden.Text = "Hidden files and folders"
        Me.FilterIncludeHidden.UseVisualStyleBackColor = True
        '
        'GroupBoxFilterOther
        '
        Me.GroupBoxFilterOther.Controls.Add(Me.FilterFilesChangedLastDaysActive)
        Me.GroupBoxFilterOther.Controls.Add(Me.FilterFilesChangedLastDaysValue)
        Me.GroupBoxFilterOther.Controls.Add(Me.LabelFilesChangedLastDays_2)
        Me.GroupBoxFilterOther.Controls.Add(Me.FilterFilesMaximumSizeActive)
        Me.GroupBoxFilterOther.Controls.Add(Me.MaxMB)
        Me.GroupBoxFilterOther.Controls.Add(Me.LabelFilterFilesMaximumSize_2)
        Me.GroupBoxFilterOther.Controls.Add(Me.FilterFilesSkipZeroByteFiles)
        Me.GroupBoxFilterOther.Controls.Add(Me.FilterFoldersMaximumDateActive)
        Me.GroupBoxFilterOther.Controls.Add(Me.FilterFoldersMaximumDateDate)
        Me.GroupBoxFilterOther.Controls.Add(Me.FilterFoldersMaximumDateTime)
        Me.GroupBoxFilterOther.Controls.Add(Me.FilterFoldersSkipSubfoldersActive)
        Me.GroupBoxFilterOther.Controls.Add(Me.LinkLabelFolderFilter)
        Me.GroupBoxFilterOther.Location = New System.Drawing.Point(6, 142)
        Me.GroupBoxFilterOther.Name = "GroupBoxFilterOther"
        Me.GroupBoxFilterOther.Size = New System.Drawing.Size(566, 154)
        Me.GroupBoxFilterOther.TabIndex = 2
        Me.GroupBoxFilterOther.Text = "Other Filters"
        '
        'FilterFilesChangedLastDaysActive
        '
        Me.FilterFilesChangedLastDaysActive.AutoSize = True
        Me.FilterFilesChangedLastDaysActive.Location = New System.Drawing.Point(10, 22)
        Me.FilterFilesChangedLastDaysActive.Name = "FilterFilesChangedLastDaysActive"
        Me.FilterFilesChangedLastDaysActive.Size = New System.Drawing.Size(171, 17)
        Me.FilterFilesChangedLastDaysActive.TabIndex = 0
        Me.FilterFilesChangedLastDaysActive.Text = "Only files changed in the last"
        Me.FilterFilesChangedLastDaysActive.UseVisualStyleBackColor = True
        '
        'FilterFilesChangedLastDaysValue
        '
        Me.FilterFilesChangedLastDaysValue.Location = New System.Drawing.Point(190, 20)
        Me.FilterFilesChangedLastDaysValue.Maximum = New Decimal(New Integer() {99999, 0, 0, 0})
        Me.FilterFilesChangedLastDaysValue.Name = "FilterFilesChangedLastDaysValue"
        Me.FilterFilesChangedLastDaysValue.Size = New System.Drawing.Size(60, 20)
        Me.FilterFilesChangedLastDaysValue.TabIndex = 1
        '
        'LabelFilesChangedLastDays_2
        '
        Me.LabelFilesChangedLastDays_2.AutoSize = True
        Me.LabelFilesChangedLastDays_2.Location = New System.Drawing.Point(255, 24)
        Me.LabelFilesChangedLastDays_2.Name = "LabelFilesChangedLastDays_2"
        Me.LabelFilesChangedLastDays_2.Size = New System.Drawing.Size(29, 13)
        Me.LabelFilesChangedLastDays_2.TabIndex = 2
        Me.LabelFilesChangedLastDays_2.Text = "days"
        '
        'FilterFilesMaximumSizeActive
        '
        Me.FilterFilesMaximumSizeActive.AutoSize = True
        Me.FilterFilesMaximumSizeActive.Location = New System.Drawing.Point(10, 48)
        Me.FilterFilesMaximumSizeActive.Name = "FilterFilesMaximumSizeActive"
        Me.FilterFilesMaximumSizeActive.Size = New System.Drawing.Size(135, 17)
        Me.FilterFilesMaximumSizeActive.TabIndex = 3
        Me.FilterFilesMaximumSizeActive.Text = "Skip files larger than"
        Me.FilterFilesMaximumSizeActive.UseVisualStyleBackColor = True
        '
        'MaxMB
        '
        Me.MaxMB.Location = New System.Drawing.Point(190, 46)
        Me.MaxMB.Maximum = New Decimal(New Integer() {999999999, 0, 0, 0})
        Me.MaxMB.Name = "MaxMB"
        Me.MaxMB.Size = New System.Drawing.Size(80, 20)
        Me.MaxMB.TabIndex = 4
        '
        'LabelFilterFilesMaximumSize_2
        '
        Me.LabelFilterFilesMaximumSize_2.AutoSize = True
        Me.LabelFilterFilesMaximumSize_2.Location = New System.Drawing.Point(275, 50)
        Me.LabelFilterFilesMaximumSize_2.Name = "LabelFilterFilesMaximumSize_2"
        Me.LabelFilterFilesMaximumSize_2.Size = New System.Drawing.Size(23, 13)
        Me.LabelFilterFilesMaximumSize_2.TabIndex = 5
        Me.LabelFilterFilesMaximumSize_2.Text = "MB"
        '
        'FilterFilesSkipZeroByteFiles
        '
        Me.FilterFilesSkipZeroByteFiles.AutoSize = True
        Me.FilterFilesSkipZeroByteFiles.Location = New System.Drawing.Point(10, 74)
        Me.FilterFilesSkipZeroByteFiles.Name = "FilterFilesSkipZeroByteFiles"
        Me.FilterFilesSkipZeroByteFiles.Size = New System.Drawing.Size(140, 17)
        Me.FilterFilesSkipZeroByteFiles.TabIndex = 6
        Me.FilterFilesSkipZeroByteFiles.Text = "Skip files of 0 bytes"
        Me.FilterFilesSkipZeroByteFiles.UseVisualStyleBackColor = True
        '
        'FilterFoldersMaximumDateActive
        '
        Me.FilterFoldersMaximumDateActive.AutoSize = True
        Me.FilterFoldersMaximumDateActive.Location = New System.Drawing.Point(10, 100)
        Me.FilterFoldersMaximumDateActive.Name = "FilterFoldersMaximumDateActive"
        Me.FilterFoldersMaximumDateActive.Size = New System.Drawing.Size(190, 17)
        Me.FilterFoldersMaximumDateActive.TabIndex = 7
        Me.FilterFoldersMaximumDateActive.Text = "Only subfolders created before"
        Me.FilterFoldersMaximumDateActive.UseVisualStyleBackColor = True
        '
        'FilterFoldersMaximumDateDate
        '
        Me.FilterFoldersMaximumDateDate.Format = System.Windows.Forms.DateTimePickerFormat.Short
        Me.FilterFoldersMaximumDateDate.Location = New System.Drawing.Point(205, 98)
        Me.FilterFoldersMaximumDateDate.Name = "FilterFoldersMaximumDateDate"
        Me.FilterFoldersMaximumDateDate.Size = New System.Drawing.Size(100, 20)
        Me.FilterFoldersMaximumDateDate.TabIndex = 8
        '
        'FilterFoldersMaximumDateTime
        '
        Me.FilterFoldersMaximumDateTime.Format = System.Windows.Forms.DateTimePickerFormat.Time
        Me.FilterFoldersMaximumDateTime.Location = New System.Drawing.Point(310, 98)
        Me.FilterFoldersMaximumDateTime.Name = "FilterFoldersMaximumDateTime"
        Me.FilterFoldersMaximumDateTime.ShowUpDown = True
        Me.FilterFoldersMaximumDateTime.Size = New System.Drawing.Size(80, 20)
        Me.FilterFoldersMaximumDateTime.TabIndex = 9
        '
        'FilterFoldersSkipSubfoldersActive
        '
        Me.FilterFoldersSkipSubfoldersActive.AutoSize = True
        Me.FilterFoldersSkipSubfoldersActive.Location = New System.Drawing.Point(10, 126)
        Me.FilterFoldersSkipSubfoldersActive.Name = "FilterFoldersSkipSubfoldersActive"
        Me.FilterFoldersSkipSubfoldersActive.Size = New System.Drawing.Size(160, 17)
        Me.FilterFoldersSkipSubfoldersActive.TabIndex = 10
        Me.FilterFoldersSkipSubfoldersActive.Text = "Skip specific subfolders"
        Me.FilterFoldersSkipSubfoldersActive.UseVisualStyleBackColor = True
        '
        'LinkLabelFolderFilter
        '
        Me.LinkLabelFolderFilter.AutoSize = True
        Me.LinkLabelFolderFilter.Location = New System.Drawing.Point(175, 127)
        Me.LinkLabelFolderFilter.Name = "LinkLabelFolderFilter"
        Me.LinkLabelFolderFilter.Size = New System.Drawing.Size(65, 13)
        Me.LinkLabelFolderFilter.TabIndex = 11
        Me.LinkLabelFolderFilter.Text = "Folder Filter"
        '
        'TabCompare
        '
        Me.TabCompare.Controls.Add(Me.GroupBoxComparison)
        Me.TabCompare.Controls.Add(Me.GroupBoxCopyConflicts)
        Me.TabCompare.Controls.Add(Me.GroupBoxSyncConflicts)
        Me.TabCompare.Location = New System.Drawing.Point(4, 22)
        Me.TabCompare.Name = "TabCompare"
        Me.TabCompare.Padding = New System.Windows.Forms.Padding(3)
        Me.TabCompare.Size = New System.Drawing.Size(580, 346)
        Me.TabCompare.TabIndex = 2
        Me.TabCompare.Text = "Compare"
        Me.TabCompare.UseVisualStyleBackColor = True
        '
        'GroupBoxComparison
        '
        Me.GroupBoxComparison.Controls.Add(Me.CompareFilesByDateAndSize)
        Me.GroupBoxComparison.Controls.Add(Me.CompareFilesByDateOnly)
        Me.GroupBoxComparison.Controls.Add(Me.CompareFilesBySize)
        Me.GroupBoxComparison.Controls.Add(Me.CompareFilesByContent)
        Me.GroupBoxComparison.Controls.Add(Me.LabelNoteCompareFilesByContent)
        Me.GroupBoxComparison.Location = New System.Drawing.Point(6, 6)
        Me.GroupBoxComparison.Name = "GroupBoxComparison"
        Me.GroupBoxComparison.Size = New System.Drawing.Size(566, 120)
        Me.GroupBoxComparison.TabIndex = 0
        Me.GroupBoxComparison.Text = "Compare Files"
        '
        'CompareFilesByDateAndSize
        '
        Me.CompareFilesByDateAndSize.AutoSize = True
        Me.CompareFilesByDateAndSize.Location = New System.Drawing.Point(10, 22)
        Me.CompareFilesByDateAndSize.Name = "CompareFilesByDateAndSize"
        Me.CompareFilesByDateAndSize.Size = New System.Drawing.Size(140, 17)
        Me.CompareFilesByDateAndSize.TabIndex = 0
        Me.CompareFilesByDateAndSize.Text = "By date and size"
        Me.CompareFilesByDateAndSize.UseVisualStyleBackColor = True
        '
        'CompareFilesByDateOnly
        '
        Me.CompareFilesByDateOnly.AutoSize = True
        Me.CompareFilesByDateOnly.Location = New System.Drawing.Point(10, 46)
        Me.CompareFilesByDateOnly.Name = "CompareFilesByDateOnly"
        Me.CompareFilesByDateOnly.Size = New System.Drawing.Size(70, 17)
        Me.CompareFilesByDateOnly.TabIndex = 1
        Me.CompareFilesByDateOnly.Text = "By date"
        Me.CompareFilesByDateOnly.UseVisualStyleBackColor = True
        '
        'CompareFilesBySize
        '
        Me.CompareFilesBySize.AutoSize = True
        Me.CompareFilesBySize.Location = New System.Drawing.Point(10, 70)
        Me.CompareFilesBySize.Name = "CompareFilesBySize"
        Me.CompareFilesBySize.Size = New System.Drawing.Size(65, 17)
        Me.CompareFilesBySize.TabIndex = 2
        Me.CompareFilesBySize.Text = "By size"
        Me.CompareFilesBySize.UseVisualStyleBackColor = True
        '
        'CompareFilesByContent
        '
        Me.CompareFilesByContent.AutoSize = True
        Me.CompareFilesByContent.Location = New System.Drawing.Point(10, 94)
        Me.CompareFilesByContent.Name = "CompareFilesByContent"
        Me.CompareFilesByContent.Size = New System.Drawing.Size(85, 17)
        Me.CompareFilesByContent.TabIndex = 3
        Me.CompareFilesByContent.Text = "By content"
        Me.CompareFilesByContent.UseVisualStyleBackColor = True
        '
        'LabelNoteCompareFilesByContent
        '
        Me.LabelNoteCompareFilesByContent.Location = New System.Drawing.Point(110, 94)
        Me.LabelNoteCompareFilesByContent.Name = "LabelNoteCompareFilesByContent"
        Me.LabelNoteCompareFilesByContent.Size = New System.Drawing.Size(440, 26)
        Me.LabelNoteCompareFilesByContent.TabIndex = 4
        '
        'GroupBoxCopyConflicts
        '
        Me.GroupBoxCopyConflicts.Controls.Add(Me.LabelCopyActionTargetFileNewerThanSourceFile)
        Me.GroupBoxCopyConflicts.Controls.Add(Me.CopyActionTargetFileNewerThanSourceFile)
        Me.GroupBoxCopyConflicts.Location = New System.Drawing.Point(6, 132)
        Me.GroupBoxCopyConflicts.Name = "GroupBoxCopyConflicts"
        Me.GroupBoxCopyConflicts.Size = New System.Drawing.Size(566, 52)
        Me.GroupBoxCopyConflicts.TabIndex = 1
        Me.GroupBoxCopyConflicts.Text = "Copy Conflicts"
        '
        'LabelCopyActionTargetFileNewerThanSourceFile
        '
        Me.LabelCopyActionTargetFileNewerThanSourceFile.AutoSize = True
        Me.LabelCopyActionTargetFileNewerThanSourceFile.Location = New System.Drawing.Point(10, 24)
        Me.LabelCopyActionTargetFileNewerThanSourceFile.Name = "LabelCopyActionTargetFileNewerThanSourceFile"
        Me.LabelCopyActionTargetFileNewerThanSourceFile.Size = New System.Drawing.Size(180, 13)
        Me.LabelCopyActionTargetFileNewerThanSourceFile.TabIndex = 0
        Me.LabelCopyActionTargetFileNewerThanSourceFile.Text = "Target file newer than source file"
        '
        'CopyActionTargetFileNewerThanSourceFile
        '
        Me.CopyActionTargetFileNewerThanSourceFile.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CopyActionTargetFileNewerThanSourceFile.FormattingEnabled = True
        Me.CopyActionTargetFileNewerThanSourceFile.Items.AddRange(New Object() {"Do not copy", "Copy file from source to target folder"})
        Me.CopyActionTargetFileNewerThanSourceFile.Location = New System.Drawing.Point(300, 20)
        Me.CopyActionTargetFileNewerThanSourceFile.Name = "CopyActionTargetFileNewerThanSourceFile"
        Me.CopyActionTargetFileNewerThanSourceFile.Size = New System.Drawing.Size(258, 21)
        Me.CopyActionTargetFileNewerThanSourceFile.TabIndex = 1
        '
        'GroupBoxSyncConflicts
        '
        Me.GroupBoxSyncConflicts.Controls.Add(Me.LabelActionSourceFileAddedTargetFileAdded)
        Me.GroupBoxSyncConflicts.Controls.Add(Me.ActionSourceFileAddedTargetFileAdded)
        Me.GroupBoxSyncConflicts.Controls.Add(Me.LabelActionSourceFileChangedTargetFileChanged)
        Me.GroupBoxSyncConflicts.Controls.Add(Me.ActionSourceFileChangedTargetFileChanged)
        Me.GroupBoxSyncConflicts.Controls.Add(Me.LabelActionSourceFileDeletedTargetFileChanged)
        Me.GroupBoxSyncConflicts.Controls.Add(Me.ActionSourceFileDeletedTargetFileChanged)
        Me.GroupBoxSyncConflicts.Controls.Add(Me.LabelActionSourceFileChangedTargetFileDeleted)
        Me.GroupBoxSyncConflicts.Controls.Add(Me.ActionSourceFileChangedTargetFileDeleted)
        Me.GroupBoxSyncConflicts.Location = New System.Drawing.Point(6, 190)
        Me.GroupBoxSyncConflicts.Name = "GroupBoxSyncConflicts"
        Me.GroupBoxSyncConflicts.Size = New System.Drawing.Size(566, 132)
        Me.GroupBoxSyncConflicts.TabIndex = 2
        Me.GroupBoxSyncConflicts.Text = "Synchronization Conflicts"
        '
        'LabelActionSourceFileAddedTargetFileAdded
        '
        Me.LabelActionSourceFileAddedTargetFileAdded.AutoSize = True
        Me.LabelActionSourceFileAddedTargetFileAdded.Location = New System.Drawing.Point(10, 24)
        Me.LabelActionSourceFileAddedTargetFileAdded.Name = "LabelActionSourceFileAddedTargetFileAdded"
        Me.LabelActionSourceFileAddedTargetFileAdded.Size = New System.Drawing.Size(180, 13)
        Me.LabelActionSourceFileAddedTargetFileAdded.TabIndex = 0
        Me.LabelActionSourceFileAddedTargetFileAdded.Text = "File added in both folders"
        '
        'ActionSourceFileAddedTargetFileAdded
        '
        Me.ActionSourceFileAddedTargetFileAdded.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ActionSourceFileAddedTargetFileAdded.FormattingEnabled = True
        Me.ActionSourceFileAddedTargetFileAdded.Items.AddRange(New Object() {"Do not synchronize", "Copy most recent file", "Copy file from source to target folder", "Copy file from target to source folder"})
        Me.ActionSourceFileAddedTargetFileAdded.Location = New System.Drawing.Point(300, 20)
        Me.ActionSourceFileAddedTargetFileAdded.Name = "ActionSourceFileAddedTargetFileAdded"
        Me.ActionSourceFileAddedTargetFileAdded.Size = New System.Drawing.Size(258, 21)
        Me.ActionSourceFileAddedTargetFileAdded.TabIndex = 1
        '
        'LabelActionSourceFileChangedTargetFileChanged
        '
        Me.LabelActionSourceFileChangedTargetFileChanged.AutoSize = True
        Me.LabelActionSourceFileChangedTargetFileChanged.Location = New System.Drawing.Point(10, 50)
        Me.LabelActionSourceFileChangedTargetFileChanged.Name = "LabelActionSourceFileChangedTargetFileChanged"
        Me.LabelActionSourceFileChangedTargetFileChanged.Size = New System.Drawing.Size(180, 13)
        Me.LabelActionSourceFileChangedTargetFileChanged.TabIndex = 2
        Me.LabelActionSourceFileChangedTargetFileChanged.Text = "File changed in both folders"
        '
        'ActionSourceFileChangedTargetFileChanged
        '
        Me.ActionSourceFileChangedTargetFileChanged.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ActionSourceFileChangedTargetFileChanged.FormattingEnabled = True
        Me.ActionSourceFileChangedTargetFileChanged.Items.AddRange(New Object() {"Do not synchronize", "Copy most recent file", "Copy file from source to target folder", "Copy file from target to source folder"})
        Me.ActionSourceFileChangedTargetFileChanged.Location = New System.Drawing.Point(300, 46)
        Me.ActionSourceFileChangedTargetFileChanged.Name = "ActionSourceFileChangedTargetFileChanged"
        Me.ActionSourceFileChangedTargetFileChanged.Size = New System.Drawing.Size(258, 21)
        Me.ActionSourceFileChangedTargetFileChanged.TabIndex = 3
        '
        'LabelActionSourceFileDeletedTargetFileChanged
        '
        Me.LabelActionSourceFileDeletedTargetFileChanged.AutoSize = True
        Me.LabelActionSourceFileDeletedTargetFileChanged.Location = New System.Drawing.Point(10, 76)
        Me.LabelActionSourceFileDeletedTargetFileChanged.Name = "LabelActionSourceFileDeletedTargetFileChanged"
        Me.LabelActionSourceFileDeletedTargetFileChanged.Size = New System.Drawing.Size(180, 13)
        Me.LabelActionSourceFileDeletedTargetFileChanged.TabIndex = 4
        Me.LabelActionSourceFileDeletedTargetFileChanged.Text = "Source file deleted, target file changed"
        '
        'ActionSourceFileDeletedTargetFileChanged
        '
        Me.ActionSourceFileDeletedTargetFileChanged.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ActionSourceFileDeletedTargetFileChanged.FormattingEnabled = True
        Me.ActionSourceFileDeletedTargetFileChanged.Items.AddRange(New Object() {"Do not synchronize", "Copy file from target to source folder", "Delete file from target folder"})
        Me.ActionSourceFileDeletedTargetFileChanged.Location = New System.Drawing.Point(300, 72)
        Me.ActionSourceFileDeletedTargetFileChanged.Name = "ActionSourceFileDeletedTargetFileChanged"
        Me.ActionSourceFileDeletedTargetFileChanged.Size = New System.Drawing.Size(258, 21)
        Me.ActionSourceFileDeletedTargetFileChanged.TabIndex = 5
        '
        'LabelActionSourceFileChangedTargetFileDeleted
        '
        Me.LabelActionSourceFileChangedTargetFileDeleted.AutoSize = True
        Me.LabelActionSourceFileChangedTargetFileDeleted.Location = New System.Drawing.Point(10, 102)
        Me.LabelActionSourceFileChangedTargetFileDeleted.Name = "LabelActionSourceFileChangedTargetFileDeleted"
        Me.LabelActionSourceFileChangedTargetFileDeleted.Size = New System.Drawing.Size(180, 13)
        Me.LabelActionSourceFileChangedTargetFileDeleted.TabIndex = 6
        Me.LabelActionSourceFileChangedTargetFileDeleted.Text = "Source file changed, target file deleted"
        '
        'ActionSourceFileChangedTargetFileDeleted
        '
        Me.ActionSourceFileChangedTargetFileDeleted.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ActionSourceFileChangedTargetFileDeleted.FormattingEnabled = True
        Me.ActionSourceFileChangedTargetFileDeleted.Items.AddRange(New Object() {"Do not synchronize", "Copy file from source to target folder", "Delete file from source folder"})
        Me.ActionSourceFileChangedTargetFileDeleted.Location = New System.Drawing.Point(300, 98)
        Me.ActionSourceFileChangedTargetFileDeleted.Name = "ActionSourceFileChangedTargetFileDeleted"
        Me.ActionSourceFileChangedTargetFileDeleted.Size = New System.Drawing.Size(258, 21)
        Me.ActionSourceFileChangedTargetFileDeleted.TabIndex = 7
        '
        'TabVersioning
        '
        Me.TabVersioning.Controls.Add(Me.GroupBoxHandlingDeletedFiles)
        Me.TabVersioning.Controls.Add(Me.GroupBoxHistory)
        Me.TabVersioning.Location = New System.Drawing.Point(4, 22)
        Me.TabVersioning.Name = "TabVersioning"
        Me.TabVersioning.Padding = New System.Windows.Forms.Padding(3)
        Me.TabVersioning.Size = New System.Drawing.Size(580, 346)
        Me.TabVersioning.TabIndex = 3
        Me.TabVersioning.Text = "Versioning"
        Me.TabVersioning.UseVisualStyleBackColor = True
        '
        'GroupBoxHandlingDeletedFiles
        '
        Me.GroupBoxHandlingDeletedFiles.Controls.Add(Me.DeleteFilesPermanently)
        Me.GroupBoxHandlingDeletedFiles.Controls.Add(Me.DeleteFilesToRecycleBin)
        Me.GroupBoxHandlingDeletedFiles.Controls.Add(Me.DeleteFilesToTimeStampedFolder)
        Me.GroupBoxHandlingDeletedFiles.Controls.Add(Me.DeleteTimeStampedFilesToFolder)
        Me.GroupBoxHandlingDeletedFiles.Location = New System.Drawing.Point(6, 6)
        Me.GroupBoxHandlingDeletedFiles.Name = "GroupBoxHandlingDeletedFiles"
        Me.GroupBoxHandlingDeletedFiles.Size = New System.Drawing.Size(566, 120)
        Me.GroupBoxHandlingDeletedFiles.TabIndex = 0
        Me.GroupBoxHandlingDeletedFiles.Text = "Handling of Deleted Files"
        '
        'DeleteFilesPermanently
        '
        Me.DeleteFilesPermanently.AutoSize = True
        Me.DeleteFilesPermanently.Location = New System.Drawing.Point(10, 22)
        Me.DeleteFilesPermanently.Name = "DeleteFilesPermanently"
        Me.DeleteFilesPermanently.Size = New System.Drawing.Size(140, 17)
        Me.DeleteFilesPermanently.TabIndex = 0
        Me.DeleteFilesPermanently.Text = "Delete files permanently"
        Me.DeleteFilesPermanently.UseVisualStyleBackColor = True
        '
        'DeleteFilesToRecycleBin
        '
        Me.DeleteFilesToRecycleBin.AutoSize = True
        Me.DeleteFilesToRecycleBin.Location = New System.Drawing.Point(10, 46)
        Me.DeleteFilesToRecycleBin.Name = "DeleteFilesToRecycleBin"
        Me.DeleteFilesToRecycleBin.Size = New System.Drawing.Size(160, 17)
        Me.DeleteFilesToRecycleBin.TabIndex = 1
        Me.DeleteFilesToRecycleBin.Text = "Move files to the recycle bin"
        Me.DeleteFilesToRecycleBin.UseVisualStyleBackColor = True
        '
        'DeleteFilesToTimeStampedFolder
        '
        Me.DeleteFilesToTimeStampedFolder.AutoSize = True
        Me.DeleteFilesToTimeStampedFolder.Location = New System.Drawing.Point(10, 70)
        Me.DeleteFilesToTimeStampedFolder.Name = "DeleteFilesToTimeStampedFolder"
        Me.DeleteFilesToTimeStampedFolder.Size = New System.Drawing.Size(260, 17)
        Me.DeleteFilesToTimeStampedFolder.TabIndex = 2
        Me.DeleteFilesToTimeStampedFolder.Text = "Move files to a time-stamped subfolder of the history folder"
        Me.DeleteFilesToTimeStampedFolder.UseVisualStyleBackColor = True
        '
        'DeleteTimeStampedFilesToFolder
        '
        Me.DeleteTimeStampedFilesToFolder.AutoSize = True
        Me.DeleteTimeStampedFilesToFolder.Location = New System.Drawing.Point(10, 94)
        Me.DeleteTimeStampedFilesToFolder.Name = "DeleteTimeStampedFilesToFolder"
        Me.DeleteTimeStampedFilesToFolder.Size = New System.Drawing.Size(260, 17)
        Me.DeleteTimeStampedFilesToFolder.TabIndex = 3
        Me.DeleteTimeStampedFilesToFolder.Text = "Move files with a time stamp to the history folder"
        Me.DeleteTimeStampedFilesToFolder.UseVisualStyleBackColor = True
        '
        'GroupBoxHistory
        '
        Me.GroupBoxHistory.Controls.Add(Me.UseDefaultHistoryLocation)
        Me.GroupBoxHistory.Controls.Add(Me.LinkLabelHistoryFolder)
        Me.GroupBoxHistory.Controls.Add(Me.HistoryFolder)
        Me.GroupBoxHistory.Controls.Add(Me.DeleteFilesFromHistory)
        Me.GroupBoxHistory.Controls.Add(Me.DeleteMovedFilesAfterNumber)
        Me.GroupBoxHistory.Controls.Add(Me.DeleteMovedFilesAfterTimeType)
        Me.GroupBoxHistory.Location = New System.Drawing.Point(6, 132)
        Me.GroupBoxHistory.Name = "GroupBoxHistory"
        Me.GroupBoxHistory.Size = New System.Drawing.Size(566, 104)
        Me.GroupBoxHistory.TabIndex = 1
        Me.GroupBoxHistory.Text = "History"
        '
        'UseDefaultHistoryLocation
        '
        Me.UseDefaultHistoryLocation.AutoSize = True
        Me.UseDefaultHistoryLocation.Location = New System.Drawing.Point(10, 22)
        Me.UseDefaultHistoryLocation.Name = "UseDefaultHistoryLocation"
        Me.UseDefaultHistoryLocation.Size = New System.Drawing.Size(220, 17)
        Me.UseDefaultHistoryLocation.TabIndex = 0
        Me.UseDefaultHistoryLocation.Text = "Use the default folder for the history"
        Me.UseDefaultHistoryLocation.UseVisualStyleBackColor = True
        '
        'LinkLabelHistoryFolder
        '
        Me.LinkLabelHistoryFolder.AutoSize = True
        Me.LinkLabelHistoryFolder.Location = New System.Drawing.Point(10, 50)
        Me.LinkLabelHistoryFolder.Name = "LinkLabelHistoryFolder"
        Me.LinkLabelHistoryFolder.Size = New System.Drawing.Size(70, 13)
        Me.LinkLabelHistoryFolder.TabIndex = 1
        Me.LinkLabelHistoryFolder.Text = "History folder"
        '
        'HistoryFolder
        '
        Me.HistoryFolder.Location = New System.Drawing.Point(100, 47)
        Me.HistoryFolder.Name = "HistoryFolder"
        Me.HistoryFolder.Size = New System.Drawing.Size(458, 20)
        Me.HistoryFolder.TabIndex = 2
        '
        'DeleteFilesFromHistory
        '
        Me.DeleteFilesFromHistory.AutoSize = True
        Me.DeleteFilesFromHistory.Location = New System.Drawing.Point(10, 76)
        Me.DeleteFilesFromHistory.Name = "DeleteFilesFromHistory"
        Me.DeleteFilesFromHistory.Size = New System.Drawing.Size(150, 17)
        Me.DeleteFilesFromHistory.TabIndex = 3
        Me.DeleteFilesFromHistory.Text = "Delete files from history"
        Me.DeleteFilesFromHistory.UseVisualStyleBackColor = True
        '
        'DeleteMovedFilesAfterNumber
        '
        Me.DeleteMovedFilesAfterNumber.Location = New System.Drawing.Point(165, 74)
        Me.DeleteMovedFilesAfterNumber.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.DeleteMovedFilesAfterNumber.Name = "DeleteMovedFilesAfterNumber"
        Me.DeleteMovedFilesAfterNumber.Size = New System.Drawing.Size(50, 20)
        Me.DeleteMovedFilesAfterNumber.TabIndex = 4
        '
        'DeleteMovedFilesAfterTimeType
        '
        Me.DeleteMovedFilesAfterTimeType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DeleteMovedFilesAfterTimeType.FormattingEnabled = True
        Me.DeleteMovedFilesAfterTimeType.Items.AddRange(New Object() {"days", "months", "years"})
        Me.DeleteMovedFilesAfterTimeType.Location = New System.Drawing.Point(219, 73)
        Me.DeleteMovedFilesAfterTimeType.Name = "DeleteMovedFilesAfterTimeType"
        Me.DeleteMovedFilesAfterTimeType.Size = New System.Drawing.Size(90, 21)
        Me.DeleteMovedFilesAfterTimeType.TabIndex = 5
        '
        'TabAdvanced
        '
        Me.TabAdvanced.Controls.Add(Me.GroupBoxAdvancedOptions)
        Me.TabAdvanced.Controls.Add(Me.GroupBoxCommands)
        Me.TabAdvanced.Location = New System.Drawing.Point(4, 22)
        Me.TabAdvanced.Name = "TabAdvanced"
        Me.TabAdvanced.Padding = New System.Windows.Forms.Padding(3)
        Me.TabAdvanced.Size = New System.Drawing.Size(580, 346)
        Me.TabAdvanced.TabIndex = 4
        Me.TabAdvanced.Text = "Advanced"
        Me.TabAdvanced.UseVisualStyleBackColor = True
        '
        'GroupBoxAdvancedOptions
        '
        Me.GroupBoxAdvancedOptions.Controls.Add(Me.SyncEmptySubFolders)
        Me.GroupBoxAdvancedOptions.Controls.Add(Me.SyncOnlyIfFilesExistOnBothSides)
        Me.GroupBoxAdvancedOptions.Controls.Add(Me.SyncLockedFiles)
        Me.GroupBoxAdvancedOptions.Controls.Add(Me.VerifySynchronizationResult)
        Me.GroupBoxAdvancedOptions.Controls.Add(Me.VerifyResultWithCRC)
        Me.GroupBoxAdvancedOptions.Controls.Add(Me.VerifyResultWithMD5)
        Me.GroupBoxAdvancedOptions.Controls.Add(Me.VerifyResultWithSHA1)
        Me.GroupBoxAdvancedOptions.Controls.Add(Me.UseSyncDatabase)
        Me.GroupBoxAdvancedOptions.Controls.Add(Me.IncludeNTFSJunctions)
        Me.GroupBoxAdvancedOptions.Controls.Add(Me.UseShadowVolumeCopy)
        Me.GroupBoxAdvancedOptions.Location = New System.Drawing.Point(6, 6)
        Me.GroupBoxAdvancedOptions.Name = "GroupBoxAdvancedOptions"
        Me.GroupBoxAdvancedOptions.Size = New System.Drawing.Size(566, 172)
        Me.GroupBoxAdvancedOptions.TabIndex = 0
        Me.GroupBoxAdvancedOptions.Text = "Options"
        '
        'SyncEmptySubFolders
        '
        Me.SyncEmptySubFolders.AutoSize = True
        Me.SyncEmptySubFolders.Location = New System.Drawing.Point(10, 22)
        Me.SyncEmptySubFolders.Name = "SyncEmptySubFolders"
        Me.SyncEmptySubFolders.Size = New System.Drawing.Size(180, 17)
        Me.SyncEmptySubFolders.TabIndex = 0
        Me.SyncEmptySubFolders.Text = "Synchronize empty subfolders"
        Me.SyncEmptySubFolders.UseVisualStyleBackColor = True
        '
        'SyncOnlyIfFilesExistOnBothSides
        '
        Me.SyncOnlyIfFilesExistOnBothSides.AutoSize = True
        Me.SyncOnlyIfFilesExistOnBothSides.Location = New System.Drawing.Point(10, 46)
        Me.SyncOnlyIfFilesExistOnBothSides.Name = "SyncOnlyIfFilesExistOnBothSides"
        Me.SyncOnlyIfFilesExistOnBothSides.Size = New System.Drawing.Size(300, 17)
        Me.SyncOnlyIfFilesExistOnBothSides.TabIndex = 1
        Me.SyncOnlyIfFilesExistOnBothSides.Text = "Synchronize only files that exist in the source and the target folder"
        Me.SyncOnlyIfFilesExistOnBothSides.UseVisualStyleBackColor = True
        '
        'SyncLockedFiles
        '
        Me.SyncLockedFiles.AutoSize = True
        Me.SyncLockedFiles.Location = New System.Drawing.Point(10, 70)
        Me.SyncLockedFiles.Name = "SyncLockedFiles"
        Me.SyncLockedFiles.Size = New System.Drawing.Size(150, 17)
        Me.SyncLockedFiles.TabIndex = 2
        Me.SyncLockedFiles.Text = "Try to synchronize locked files"
        Me.SyncLockedFiles.UseVisualStyleBackColor = True
        '
        'VerifySynchronizationResult
        '
        Me.VerifySynchronizationResult.AutoSize = True
        Me.VerifySynchronizationResult.Location = New System.Drawing.Point(10, 94)
        Me.VerifySynchronizationResult.Name = "VerifySynchronizationResult"
        Me.VerifySynchronizationResult.Size = New System.Drawing.Size(220, 17)
        Me.VerifySynchronizationResult.TabIndex = 3
        Me.VerifySynchronizationResult.Text = "Verify the results with hashing"
        Me.VerifySynchronizationResult.UseVisualStyleBackColor = True
        '
        'VerifyResultWithCRC
        '
        Me.VerifyResultWithCRC.AutoSize = True
        Me.VerifyResultWithCRC.Location = New System.Drawing.Point(240, 94)
        Me.VerifyResultWithCRC.Name = "VerifyResultWithCRC"
        Me.VerifyResultWithCRC.Size = New System.Drawing.Size(47, 17)
        Me.VerifyResultWithCRC.TabIndex = 4
        Me.VerifyResultWithCRC.Text = "CRC"
        Me.VerifyResultWithCRC.UseVisualStyleBackColor = True
        '
        'VerifyResultWithMD5
        '
        Me.VerifyResultWithMD5.AutoSize = True
        Me.VerifyResultWithMD5.Location = New System.Drawing.Point(295, 94)
        Me.VerifyResultWithMD5.Name = "VerifyResultWithMD5"
        Me.VerifyResultWithMD5.Size = New System.Drawing.Size(48, 17)
        Me.VerifyResultWithMD5.TabIndex = 5
        Me.VerifyResultWithMD5.Text = "MD5"
        Me.VerifyResultWithMD5.UseVisualStyleBackColor = True
        '
        'VerifyResultWithSHA1
        '
        Me.VerifyResultWithSHA1.AutoSize = True
        Me.VerifyResultWithSHA1.Location = New System.Drawing.Point(350, 94)
        Me.VerifyResultWithSHA1.Name = "VerifyResultWithSHA1"
        Me.VerifyResultWithSHA1.Size = New System.Drawing.Size(53, 17)
        Me.VerifyResultWithSHA1.TabIndex = 6
        Me.VerifyResultWithSHA1.Text = "SHA1"
        Me.VerifyResultWithSHA1.UseVisualStyleBackColor = True
        '
        'UseSyncDatabase
        '
        Me.UseSyncDatabase.AutoSize = True
        Me.UseSyncDatabase.Location = New System.Drawing.Point(10, 118)
        Me.UseSyncDatabase.Name = "UseSyncDatabase"
        Me.UseSyncDatabase.Size = New System.Drawing.Size(220, 17)
        Me.UseSyncDatabase.TabIndex = 7
        Me.UseSyncDatabase.Text = "Use a database to track changes"
        Me.UseSyncDatabase.UseVisualStyleBackColor = True
        '
        'IncludeNTFSJunctions
        '
        Me.IncludeNTFSJunctions.AutoSize = True
        Me.IncludeNTFSJunctions.Location = New System.Drawing.Point(10, 142)
        Me.IncludeNTFSJunctions.Name = "IncludeNTFSJunctions"
        Me.IncludeNTFSJunctions.Size = New System.Drawing.Size(150, 17)
        Me.IncludeNTFSJunctions.TabIndex = 8
        Me.IncludeNTFSJunctions.Text = "Include NTFS junctions"
        Me.IncludeNTFSJunctions.UseVisualStyleBackColor = True
        '
        'UseShadowVolumeCopy
        '
        Me.UseShadowVolumeCopy.AutoSize = True
        Me.UseShadowVolumeCopy.Location = New System.Drawing.Point(400, 22)
        Me.UseShadowVolumeCopy.Name = "UseShadowVolumeCopy"
        Me.UseShadowVolumeCopy.Size = New System.Drawing.Size(140, 17)
        Me.UseShadowVolumeCopy.TabIndex = 9
        Me.UseShadowVolumeCopy.Text = "Use shadow volume copy"
        Me.UseShadowVolumeCopy.UseVisualStyleBackColor = True
        Me.UseShadowVolumeCopy.Visible = False
        '
        'GroupBoxCommands
        '
        Me.GroupBoxCommands.Controls.Add(Me.LabelCommandBeforeSync)
        Me.GroupBoxCommands.Controls.Add(Me.CommandBeforeSynchronization)
        Me.GroupBoxCommands.Controls.Add(Me.LabelCommandAfterSync)
        Me.GroupBoxCommands.Controls.Add(Me.CommandAfterSynchronization)
        Me.GroupBoxCommands.Controls.Add(Me.WaitUntilCommandIsReady)
        Me.GroupBoxCommands.Controls.Add(Me.RunCommandsAlsoDuringScan)
        Me.GroupBoxCommands.Location = New System.Drawing.Point(6, 184)
        Me.GroupBoxCommands.Name = "GroupBoxCommands"
        Me.GroupBoxCommands.Size = New System.Drawing.Size(566, 124)
        Me.GroupBoxCommands.TabIndex = 1
        Me.GroupBoxCommands.Text = "Commands"
        '
        'LabelCommandBeforeSync
        '
        Me.LabelCommandBeforeSync.AutoSize = True
        Me.LabelCommandBeforeSync.Location = New System.Drawing.Point(10, 24)
        Me.LabelCommandBeforeSync.Name = "LabelCommandBeforeSync"
        Me.LabelCommandBeforeSync.Size = New System.Drawing.Size(150, 13)
        Me.LabelCommandBeforeSync.TabIndex = 0
        Me.LabelCommandBeforeSync.Text = "Command before synchronization"
        '
        'CommandBeforeSynchronization
        '
        Me.CommandBeforeSynchronization.Location = New System.Drawing.Point(200, 21)
        Me.CommandBeforeSynchronization.Name = "CommandBeforeSynchronization"
        Me.CommandBeforeSynchronization.Size = New System.Drawing.Size(358, 20)
        Me.CommandBeforeSynchronization.TabIndex = 1
        '
        'LabelCommandAfterSync
        '
        Me.LabelCommandAfterSync.AutoSize = True
        Me.LabelCommandAfterSync.Location = New System.Drawing.Point(10, 50)
        Me.LabelCommandAfterSync.Name = "LabelCommandAfterSync"
        Me.LabelCommandAfterSync.Size = New System.Drawing.Size(150, 13)
        Me.LabelCommandAfterSync.TabIndex = 2
        Me.LabelCommandAfterSync.Text = "Command after synchronization"
        '
        'CommandAfterSynchronization
        '
        Me.CommandAfterSynchronization.Location = New System.Drawing.Point(200, 47)
        Me.CommandAfterSynchronization.Name = "CommandAfterSynchronization"
        Me.CommandAfterSynchronization.Size = New System.Drawing.Size(358, 20)
        Me.CommandAfterSynchronization.TabIndex = 3
        '
        'WaitUntilCommandIsReady
        '
        Me.WaitUntilCommandIsReady.AutoSize = True
        Me.WaitUntilCommandIsReady.Location = New System.Drawing.Point(200, 74)
        Me.WaitUntilCommandIsReady.Name = "WaitUntilCommandIsReady"
        Me.WaitUntilCommandIsReady.Size = New System.Drawing.Size(180, 17)
        Me.WaitUntilCommandIsReady.TabIndex = 4
        Me.WaitUntilCommandIsReady.Text = "Wait until the command is ready"
        Me.WaitUntilCommandIsReady.UseVisualStyleBackColor = True
        '
        'RunCommandsAlsoDuringScan
        '
        Me.RunCommandsAlsoDuringScan.AutoSize = True
        Me.RunCommandsAlsoDuringScan.Location = New System.Drawing.Point(200, 97)
        Me.RunCommandsAlsoDuringScan.Name = "RunCommandsAlsoDuringScan"
        Me.RunCommandsAlsoDuringScan.Size = New System.Drawing.Size(180, 17)
        Me.RunCommandsAlsoDuringScan.TabIndex = 5
        Me.RunCommandsAlsoDuringScan.Text = "Run the commands also during a scan"
        Me.RunCommandsAlsoDuringScan.UseVisualStyleBackColor = True
        '
        'ButtonPreviousRule
        '
        Me.ButtonPreviousRule.Location = New System.Drawing.Point(6, 384)
        Me.ButtonPreviousRule.Name = "ButtonPreviousRule"
        Me.ButtonPreviousRule.Size = New System.Drawing.Size(100, 23)
        Me.ButtonPreviousRule.TabIndex = 1
        Me.ButtonPreviousRule.Text = "Previous Rule"
        Me.ButtonPreviousRule.UseVisualStyleBackColor = True
        '
        'ButtonNextRule
        '
        Me.ButtonNextRule.Location = New System.Drawing.Point(112, 384)
        Me.ButtonNextRule.Name = "ButtonNextRule"
        Me.ButtonNextRule.Size = New System.Drawing.Size(100, 23)
        Me.ButtonNextRule.TabIndex = 2
        Me.ButtonNextRule.Text = "Next Rule"
        Me.ButtonNextRule.UseVisualStyleBackColor = True
        '
        'OK_Button
        '
        Me.OK_Button.Location = New System.Drawing.Point(428, 384)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(80, 23)
        Me.OK_Button.TabIndex = 3
        Me.OK_Button.Text = "OK"
        Me.OK_Button.UseVisualStyleBackColor = True
        '
        'Cancel_Button
        '
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(514, 384)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(80, 23)
        Me.Cancel_Button.TabIndex = 4
        Me.Cancel_Button.Text = "Cancel"
        Me.Cancel_Button.UseVisualStyleBackColor = True
        '
        'EditRuleForm
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(600, 413)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.ButtonPreviousRule)
        Me.Controls.Add(Me.ButtonNextRule)
        Me.Controls.Add(Me.OK_Button)
        Me.Controls.Add(Me.Cancel_Button)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "EditRuleForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Rule Details"
        Me.TabControl1.ResumeLayout(False)
        Me.TabGeneral.ResumeLayout(False)
        Me.GroupBoxGeneral.ResumeLayout(False)
        Me.GroupBoxGeneral.PerformLayout()
        Me.GroupBoxAction.ResumeLayout(False)
        Me.GroupBoxAction.PerformLayout()
        Me.TabFilters.ResumeLayout(False)
        Me.GroupBoxAttributeFilters.ResumeLayout(False)
        Me.GroupBoxAttributeFilters.PerformLayout()
        Me.GroupBoxFileFilter.ResumeLayout(False)
        Me.GroupBoxFileFilter.PerformLayout()
        Me.TabAdvanced.ResumeLayout(False)
        Me.GroupBoxAdvancedOptions.ResumeLayout(False)
        Me.GroupBoxAdvancedOptions.PerformLayout()
        Me.GroupBoxFilterOther.ResumeLayout(False)
        Me.GroupBoxFilterOther.PerformLayout()
        Me.TabCompare.ResumeLayout(False)
        Me.GroupBoxSyncConflicts.ResumeLayout(False)
        Me.GroupBoxSyncConflicts.PerformLayout()
        Me.GroupBoxCopyConflicts.ResumeLayout(False)
        Me.GroupBoxCopyConflicts.PerformLayout()
        Me.TabVersioning.ResumeLayout(False)
        Me.GroupBoxHandlingDeletedFiles.ResumeLayout(False)
        Me.GroupBoxHandlingDeletedFiles.PerformLayout()
        Me.GroupBoxHistory.ResumeLayout(False)
        Me.GroupBoxHistory.PerformLayout()
        Me.GroupBoxCommands.ResumeLayout(False)
        Me.GroupBoxCommands.PerformLayout()
        Me.GroupBoxComparison.ResumeLayout(False)
        Me.GroupBoxComparison.PerformLayout()
        CType(Me.MaxMB, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DeleteMovedFilesAfterNumber, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBoxCopy, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBoxSynchronize, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBoxBackup, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FilterFilesChangedLastDaysValue, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabGeneral As System.Windows.Forms.TabPage
    Friend WithEvents GroupBoxGeneral As System.Windows.Forms.GroupBox
    Friend WithEvents LabelTargetFolder As System.Windows.Forms.LinkLabel
    Friend WithEvents LabelSourceFolder As System.Windows.Forms.LinkLabel
    Friend WithEvents RuleDescription As System.Windows.Forms.TextBox
    Friend WithEvents IncludeSubFolders As System.Windows.Forms.CheckBox
    Friend WithEvents TargetFolder As System.Windows.Forms.TextBox
    Friend WithEvents SourceFolder As System.Windows.Forms.TextBox
    Friend WithEvents LabelDescription As System.Windows.Forms.Label
    Friend WithEvents GroupBoxAction As System.Windows.Forms.GroupBox
    Friend WithEvents SyncTypeSynchronize As System.Windows.Forms.RadioButton
    Friend WithEvents SyncTypeBackup As System.Windows.Forms.RadioButton
    Friend WithEvents SyncTypeCopy As System.Windows.Forms.RadioButton
    Friend WithEvents TabFilters As System.Windows.Forms.TabPage
    Friend WithEvents GroupBoxAttributeFilters As System.Windows.Forms.GroupBox
    Friend WithEvents MaxMB As System.Windows.Forms.NumericUpDown
    Friend WithEvents FilterIncludeHidden As System.Windows.Forms.CheckBox
    Friend WithEvents FilterIncludeSystem As System.Windows.Forms.CheckBox
    Friend WithEvents FilterIncludeReadOnly As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBoxFileFilter As System.Windows.Forms.GroupBox
    Friend WithEvents FilterFileNotEnd As System.Windows.Forms.TextBox
    Friend WithEvents FilterFileEnd As System.Windows.Forms.TextBox
    Friend WithEvents TabAdvanced As System.Windows.Forms.TabPage
    Friend WithEvents GroupBoxAdvancedOptions As System.Windows.Forms.GroupBox
    Friend WithEvents VerifySynchronizationResult As System.Windows.Forms.CheckBox
    Friend WithEvents SyncLockedFiles As System.Windows.Forms.CheckBox
    Friend WithEvents SyncOnlyIfFilesExistOnBothSides As System.Windows.Forms.CheckBox
    Friend WithEvents RuleNumber As System.Windows.Forms.TextBox
    Friend WithEvents LabelRuleNumber As System.Windows.Forms.Label
    Friend WithEvents GroupBoxFilterOther As System.Windows.Forms.GroupBox
    Friend WithEvents ButtonPreviousRule As System.Windows.Forms.Button
    Friend WithEvents ButtonNextRule As System.Windows.Forms.Button
    Friend WithEvents RuleChecked As System.Windows.Forms.CheckBox
    Friend WithEvents LabelSyncTypeExplanation As Label
    Friend WithEvents SyncEmptySubFolders As CheckBox
    Friend WithEvents UseShadowVolumeCopy As CheckBox
    Friend WithEvents FilterFileShouldNotMatch As TextBox
    Friend WithEvents FilterFileShouldMatch As TextBox
    Friend WithEvents TabCompare As TabPage
    Friend WithEvents GroupBoxSyncConflicts As GroupBox
    Friend WithEvents ActionSourceFileChangedTargetFileDeleted As ComboBox
    Friend WithEvents ActionSourceFileDeletedTargetFileChanged As ComboBox
    Friend WithEvents ActionSourceFileChangedTargetFileChanged As ComboBox
    Friend WithEvents ActionSourceFileAddedTargetFileAdded As ComboBox
    Friend WithEvents LabelActionSourceFileAddedTargetFileAdded As Label
    Friend WithEvents LabelActionSourceFileChangedTargetFileDeleted As Label
    Friend WithEvents LabelActionSourceFileDeletedTargetFileChanged As Label
    Friend WithEvents LabelActionSourceFileChangedTargetFileChanged As Label
End Class

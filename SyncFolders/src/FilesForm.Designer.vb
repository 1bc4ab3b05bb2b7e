Partial Class FilesForm
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code"

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FilesForm))
        Me.CloseFormOK = New System.Windows.Forms.Button()
        Me.ProgressTimer = New System.Windows.Forms.Timer(Me.components)
        Me.RightMouseClickListView = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.SyncFileFromTargetToSource = New System.Windows.Forms.ToolStripMenuItem()
        Me.SyncFileFromSourceToTarget = New System.Windows.Forms.ToolStripMenuItem()
        Me.CreateSourceFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.CreateSourceFileWithMove = New System.Windows.Forms.ToolStripMenuItem()
        Me.CreateTargetFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.CreateTargetFileWithMove = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeleteSourceFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeleteSourceFileWithMove = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeleteTargetFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeleteTargetFileWithMove = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeleteSourceFolder = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeleteTargetFolder = New System.Windows.Forms.ToolStripMenuItem()
        Me.CreateSourceFolder = New System.Windows.Forms.ToolStripMenuItem()
        Me.CreateTargetFolder = New System.Windows.Forms.ToolStripMenuItem()
        Me.NoAction = New System.Windows.Forms.ToolStripMenuItem()
        Me.ActionLastScan = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparatorAfterActions = New System.Windows.Forms.ToolStripSeparator()
        Me.OpenSourceFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenTargetFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparatorAfterOpenFileOptions = New System.Windows.Forms.ToolStripSeparator()
        Me.ShowSourceItemInExplorer = New System.Windows.Forms.ToolStripMenuItem()
        Me.ShowTargetItemInExplorer = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparatorAfterShowFileInExplorerOptions = New System.Windows.Forms.ToolStripSeparator()
        Me.ExploreSourceFolder = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExploreTargetFolder = New System.Windows.Forms.ToolStripMenuItem()
        Me.TreeView1 = New System.Windows.Forms.TreeView()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.FilesView = New SyncFolders.ListViewEx()
        Me.ColumnHeaderEmpty = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeaderFileName = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeaderSourceFolder = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeaderFileSizeSource = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeaderFileDateSource = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeaderType = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeaderTargetFolder = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeaderFileSizeTarget = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeaderFileDateTarget = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeaderSynchronizationResult = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeaderRuleNumber = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ToolStripNrOfItems = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripProgressMessage = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ComSynchronize = New System.Windows.Forms.Button()
        Me.ViewOptions = New System.Windows.Forms.Button()
        Me.MenuViewOptions = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.MenuViewOptionsShowTree = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1ContextMenu = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuViewOptionsShowFileSize = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuViewOptionsShowFileDate = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuViewOptionsShowResultMessage = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuViewOptionsShowRuleNumber = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2ContextMenu = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuViewOptionsKeepLastVisible = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.FilterShowAllResults = New SyncFolders.CheckBoxEx()
        Me.FilterShowDeletions = New SyncFolders.CheckBoxEx()
        Me.FilterShowConflicsAndErrors = New SyncFolders.CheckBoxEx()
        Me.FilterShowOverwrites = New SyncFolders.CheckBoxEx()
        Me.FilterShowAdditions = New SyncFolders.CheckBoxEx()
        Me.FilterShowNoActions = New SyncFolders.CheckBoxEx()
        Me.RefreshIconsTimer = New System.Windows.Forms.Timer(Me.components)
        Me.RightMouseClickTreeNode = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.TreeNodeClickExpandOrCollapse = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.TreeNodeClickExpandAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.TreeNodeClickCollapseAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.TreeNodeClickSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.TreeNodeClickNoActionFolder = New System.Windows.Forms.ToolStripMenuItem()
        Me.TreeNodeClickActionLastScan = New System.Windows.Forms.ToolStripMenuItem()
        Me.TreeNodeClickSeparatorAfterActions = New System.Windows.Forms.ToolStripSeparator()
        Me.TreeNodeClickExploreSourceFolder = New System.Windows.Forms.ToolStripMenuItem()
        Me.TreeNodeClickExploreTargetFolder = New System.Windows.Forms.ToolStripMenuItem()
        Me.PreventSleepTimer = New System.Windows.Forms.Timer(Me.components)
        Me.LabelFilters = New System.Windows.Forms.Label()
        Me.RightMouseClickListView.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.MenuViewOptions.SuspendLayout()
        Me.RightMouseClickTreeNode.SuspendLayout()
        Me.SuspendLayout()
        '
        'CloseFormOK
        '
        Me.CloseFormOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CloseFormOK.BackColor = System.Drawing.SystemColors.Control
        Me.CloseFormOK.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CloseFormOK.Location = New System.Drawing.Point(857, 323)
        Me.CloseFormOK.Name = "CloseFormOK"
        Me.CloseFormOK.Size = New System.Drawing.Size(100, 24)
        Me.CloseFormOK.TabIndex = 20
        Me.CloseFormOK.Text = "Close"
        Me.CloseFormOK.UseVisualStyleBackColor = True
        '
        'ProgressTimer
        '
        Me.ProgressTimer.Interval = 200
        '
        'RightMouseClickListView
        '
        Me.RightMouseClickListView.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SyncFileFromTargetToSource, Me.SyncFileFromSourceToTarget, Me.CreateSourceFile, Me.CreateSourceFileWithMove, Me.CreateTargetFile, Me.CreateTargetFileWithMove, Me.DeleteSourceFile, Me.DeleteSourceFileWithMove, Me.DeleteTargetFile, Me.DeleteTargetFileWithMove, Me.DeleteSourceFolder, Me.DeleteTargetFolder, Me.CreateSourceFolder, Me.CreateTargetFolder, Me.NoAction, Me.ActionLastScan, Me.ToolStripSeparatorAfterActions, Me.OpenSourceFile, Me.OpenTargetFile, Me.ToolStripSeparatorAfterOpenFileOptions, Me.ShowSourceItemInExplorer, Me.ShowTargetItemInExplorer, Me.ToolStripSeparatorAfterShowFileInExplorerOptions, Me.ExploreSourceFolder, Me.ExploreTargetFolder})
        Me.RightMouseClickListView.Name = "RightMouseClick"
        Me.RightMouseClickListView.Size = New System.Drawing.Size(273, 506)
        '
        'SyncFileFromTargetToSource
        '
        Me.SyncFileFromTargetToSource.Name = "SyncFileFromTargetToSource"
        Me.SyncFileFromTargetToSource.Size = New System.Drawing.Size(272, 22)
        Me.SyncFileFromTargetToSource.Text = "Synchronize File to Source"
        '
        'SyncFileFromSourceToTarget
        '
        Me.SyncFileFromSourceToTarget.Name = "SyncFileFromSourceToTarget"
        Me.SyncFileFromSourceToTarget.Size = New System.Drawing.Size(272, 22)
        Me.SyncFileFromSourceToTarget.Text = "Synchronize File to Target"
        '
        'CreateSourceFile
        '
        Me.CreateSourceFile.Name = "CreateSourceFile"
        Me.CreateSourceFile.Size = New System.Drawing.Size(272, 22)
        Me.CreateSourceFile.Text = "Create File in Source"
        '
        'CreateSourceFileWithMove
        '
        Me.CreateSourceFileWithMove.Name = "CreateSourceFileWithMove"
        Me.CreateSourceFileWithMove.Size = New System.Drawing.Size(272, 22)
        Me.CreateSourceFileWithMove.Text = "Syncronize File by moving Source File"
        '
        'CreateTargetFile
        '
        Me.CreateTargetFile.Name = "CreateTargetFile"
        Me.CreateTargetFile.Size = New System.Drawing.Size(272, 22)
        Me.CreateTargetFile.Text = "Create File in Target"
        '
        'CreateTargetFileWithMove
        '
        Me.CreateTargetFileWithMove.Name = "CreateTargetFileWithMove"
        Me.CreateTargetFileWithMove.Size = New System.Drawing.Size(272, 22)
        Me.CreateTargetFileWithMove.Text = "Syncronize File by moving Target File"
        '
        'DeleteSourceFile
        '
        Me.DeleteSourceFile.Name = "DeleteSourceFile"
        Me.DeleteSourceFile.Size = New System.Drawing.Size(272, 22)
        Me.DeleteSourceFile.Text = "Delete File from Source"
        '
        'DeleteSourceFileWithMove
        '
        Me.DeleteSourceFileWithMove.Name = "DeleteSourceFileWithMove"
        Me.DeleteSourceFileWithMove.Size = New System.Drawing.Size(272, 22)
        Me.DeleteSourceFileWithMove.Text = "Move Source File"
        '
        'DeleteTargetFile
        '
        Me.DeleteTargetFile.Name = "DeleteTargetFile"
        Me.DeleteTargetFile.Size = New System.Drawing.Size(272, 22)
        Me.DeleteTargetFile.Text = "Delete File from Target"
        '
        'DeleteTargetFileWithMove
        '
        Me.DeleteTargetFileWithMove.Name = "DeleteTargetFileWithMove"
        Me.DeleteTargetFileWithMove.Size = New System.Drawing.Size(272, 22)
        Me.DeleteTargetFileWithMove.Text = "Move Target File"
        '
        'DeleteSourceFolder
        '
        Me.DeleteSourceFolder.Name = "DeleteSourceFolder"
        Me.DeleteSourceFolder.Size = New System.Drawing.Size(272, 22)
        Me.DeleteSourceFolder.Text = "Delete Folder from Source"
        '
        'DeleteTargetFolder
        '
        Me.DeleteTargetFolder.Name = "DeleteTargetFolder"
        Me.DeleteTargetFolder.Size = New System.Drawing.Size(272, 22)
        Me.DeleteTargetFolder.Text = "Delete Folder from Target"
        '
        'CreateSourceFolder
        '
        Me.CreateSourceFolder.Name = "CreateSourceFolder"
        Me.CreateSourceFolder.Size = New System.Drawing.Size(272, 22)
        Me.CreateSourceFolder.Text = "Create Folder in Source"
        '
        'CreateTargetFolder
        '
        Me.CreateTargetFolder.Name = "CreateTargetFolder"
        Me.CreateTargetFolder.Size = New System.Drawing.Size(272, 22)
        Me.CreateTargetFolder.Text = "Create Folder in Target"
        '
        'NoAction
        '
        Me.NoAction.Name = "NoAction"
        Me.NoAction.Size = New System.Drawing.Size(272, 22)
        Me.NoAction.Text = "No Action File/Folder"
        '
        'ActionLastScan
        '
        Me.ActionLastScan.Image = CType(resources.GetObject("ActionLastScan.Image"), System.Drawing.Image)
        Me.ActionLastScan.Name = "ActionLastScan"
        Me.ActionLastScan.Size = New System.Drawing.Size(272, 22)
        Me.ActionLastScan.Text = "Action last Scan"
        '
        'ToolStripSeparatorAfterActions
        '
        Me.ToolStripSeparatorAfterActions.Name = "ToolStripSeparatorAfterActions"
        Me.ToolStripSeparatorAfterActions.Size = New System.Drawing.Size(269, 6)
        '
        'OpenSourceFile
        '
        Me.OpenSourceFile.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.OpenSourceFile.Name = "OpenSourceFile"
        Me.OpenSourceFile.Size = New System.Drawing.Size(272, 22)
        Me.OpenSourceFile.Text = "Open Source File"
        '
        'OpenTargetFile
        '
        Me.OpenTargetFile.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.OpenTargetFile.Name = "OpenTargetFile"
        Me.OpenTargetFile.Size = New System.Drawing.Size(272, 22)
        Me.OpenTargetFile.Text = "Open Target File"
        '
        'ToolStripSeparatorAfterOpenFileOptions
        '
        Me.ToolStripSeparatorAfterOpenFileOptions.Name = "ToolStripSeparatorAfterOpenFileOptions"
        Me.ToolStripSeparatorAfterOpenFileOptions.Size = New System.Drawing.Size(269, 6)
        '
        'ShowSourceItemInExplorer
        '
        Me.ShowSourceItemInExplorer.Name = "ShowSourceItemInExplorer"
        Me.ShowSourceItemInExplorer.Size = New System.Drawing.Size(272, 22)
        Me.ShowSourceItemInExplorer.Text = "Show Source File in Explorer"
        '
        'ShowTargetItemInExplorer
        '
        Me.ShowTargetItemInExplorer.Name = "ShowTargetItemInExplorer"
        Me.ShowTargetItemInExplorer.Size = New System.Drawing.Size(272, 22)
        Me.ShowTargetItemInExplorer.Text = "Show Target File in Explorer"
        '
        'ToolStripSeparatorAfterShowFileInExplorerOptions
        '
        Me.ToolStripSeparatorAfterShowFileInExplorerOptions.Name = "ToolStripSeparatorAfterShowFileInExplorerOptions"
        Me.ToolStripSeparatorAfterShowFileInExplorerOptions.Size = New System.Drawing.Size(269, 6)
        '
        'ExploreSourceFolder
        '
        Me.ExploreSourceFolder.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ExploreSourceFolder.Name = "ExploreSourceFolder"
        Me.ExploreSourceFolder.Size = New System.Drawing.Size(272, 22)
        Me.ExploreSourceFolder.Text = "Explore &Source Folder"
        '
        'ExploreTargetFolder
        '
        Me.ExploreTargetFolder.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ExploreTargetFolder.Name = "ExploreTargetFolder"
        Me.ExploreTargetFolder.Size = New System.Drawing.Size(272, 22)
        Me.ExploreTargetFolder.Text = "Explore &Target Folder"
        '
        'TreeView1
        '
        Me.TreeView1.BackColor = System.Drawing.Color.White
        Me.TreeView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeView1.HideSelection = False
        Me.TreeView1.Indent = 15
        Me.TreeView1.ItemHeight = 18
        Me.TreeView1.Location = New System.Drawing.Point(0, 0)
        Me.TreeView1.Name = "TreeView1"
        Me.TreeView1.ShowNodeToolTips = True
        Me.TreeView1.Size = New System.Drawing.Size(241, 318)
        Me.TreeView1.TabIndex = 30
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or (System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
        Me.SplitContainer1.BackColor = System.Drawing.SystemColors.Control
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.TreeView1)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.FilesView)
        Me.SplitContainer1.Size = New System.Drawing.Size(964, 318)
        Me.SplitContainer1.SplitterDistance = 241
        Me.SplitContainer1.SplitterWidth = 3
        Me.SplitContainer1.TabIndex = 23
        Me.SplitContainer1.TabStop = False
        '
        'FilesView
        '
        Me.FilesView.BackColor = System.Drawing.Color.White
        Me.FilesView.CheckItemAtDoubleClick = True
        Me.FilesView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeaderEmpty, Me.ColumnHeaderFileName, Me.ColumnHeaderSourceFolder, Me.ColumnHeaderFileSizeSource, Me.ColumnHeaderFileDateSource, Me.ColumnHeaderType, Me.ColumnHeaderTargetFolder, Me.ColumnHeaderFileSizeTarget, Me.ColumnHeaderFileDateTarget, Me.ColumnHeaderSynchronizationResult, Me.ColumnHeaderRuleNumber})
        Me.FilesView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FilesView.FullRowSelect = True
        Me.FilesView.HideSelection = False
        Me.FilesView.ImageColumnIndex = 1
        Me.FilesView.ImageIndexRefersToSystemImageList = True
        Me.FilesView.Location = New System.Drawing.Point(0, 0)
        Me.FilesView.Name = "FilesView"
        Me.FilesView.OwnerDraw = True
        Me.FilesView.SelectAll = True
        Me.FilesView.SelectionColoring = SyncFolders.ListViewEx.SELECTION_COLORING.SyncFoldersColoring
        Me.FilesView.ShowGroups = False
        Me.FilesView.ShowItemToolTips = True
        Me.FilesView.Size = New System.Drawing.Size(720, 318)
        Me.FilesView.TabIndex = 40
        Me.FilesView.UseCompatibleStateImageBehavior = False
        Me.FilesView.UseItemBackColorsOfSyncFolders = True
        Me.FilesView.UseItemForeColorsOfSyncFolders = False
        Me.FilesView.View = System.Windows.Forms.View.Details
        Me.FilesView.VirtualMode = True
        '
        'ColumnHeaderEmpty
        '
        Me.ColumnHeaderEmpty.Text = "Empty"
        Me.ColumnHeaderEmpty.Width = 10
        '
        'ColumnHeaderFileName
        '
        Me.ColumnHeaderFileName.Text = "Name"
        Me.ColumnHeaderFileName.Width = 118
        '
        'ColumnHeaderSourceFolder
        '
        Me.ColumnHeaderSourceFolder.Text = "Relative Source Folder"
        Me.ColumnHeaderSourceFolder.Width = 144
        '
        'ColumnHeaderFileSizeSource
        '
        Me.ColumnHeaderFileSizeSource.Tag = "100"
        Me.ColumnHeaderFileSizeSource.Text = "File size"
        Me.ColumnHeaderFileSizeSource.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ColumnHeaderFileSizeSource.Width = 100
        '
        'ColumnHeaderFileDateSource
        '
        Me.ColumnHeaderFileDateSource.Text = "Date"
        Me.ColumnHeaderFileDateSource.Width = 0
        '
        'ColumnHeaderType
        '
        Me.ColumnHeaderType.Text = "  "
        Me.ColumnHeaderType.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.ColumnHeaderType.Width = 32
        '
        'ColumnHeaderTargetFolder
        '
        Me.ColumnHeaderTargetFolder.Text = "Relative Target Folder"
        Me.ColumnHeaderTargetFolder.Width = 147
        '
        'ColumnHeaderFileSizeTarget
        '
        Me.ColumnHeaderFileSizeTarget.Tag = "100"
        Me.ColumnHeaderFileSizeTarget.Text = "File size"
        Me.ColumnHeaderFileSizeTarget.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ColumnHeaderFileSizeTarget.Width = 100
        '
        'ColumnHeaderFileDateTarget
        '
        Me.ColumnHeaderFileDateTarget.Text = "Date"
        Me.ColumnHeaderFileDateTarget.Width = 0
        '
        'ColumnHeaderSynchronizationResult
        '
        Me.ColumnHeaderSynchronizationResult.Text = "Result"
        Me.ColumnHeaderSynchronizationResult.Width = 0
        '
        'ColumnHeaderRuleNumber
        '
        Me.ColumnHeaderRuleNumber.Tag = "45"
        Me.ColumnHeaderRuleNumber.Text = "Rule"
        Me.ColumnHeaderRuleNumber.Width = 0
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripNrOfItems, Me.ToolStripProgressMessage})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 351)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(964, 22)
        Me.StatusStrip1.TabIndex = 24
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'ToolStripNrOfItems
        '
        Me.ToolStripNrOfItems.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right
        Me.ToolStripNrOfItems.Margin = New System.Windows.Forms.Padding(0)
        Me.ToolStripNrOfItems.Name = "ToolStripNrOfItems"
        Me.ToolStripNrOfItems.Size = New System.Drawing.Size(67, 22)
        Me.ToolStripNrOfItems.Text = "Number: 0"
        Me.ToolStripNrOfItems.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ToolStripProgressMessage
        '
        Me.ToolStripProgressMessage.AutoSize = False
        Me.ToolStripProgressMessage.Margin = New System.Windows.Forms.Padding(0)
        Me.ToolStripProgressMessage.Name = "ToolStripProgressMessage"
        Me.ToolStripProgressMessage.Size = New System.Drawing.Size(882, 22)
        Me.ToolStripProgressMessage.Spring = True
        Me.ToolStripProgressMessage.Text = "Status: Scan or Synchronization not yet started."
        Me.ToolStripProgressMessage.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ComSynchronize
        '
        Me.ComSynchronize.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComSynchronize.BackColor = System.Drawing.SystemColors.Control
        Me.ComSynchronize.Enabled = False
        Me.ComSynchronize.Location = New System.Drawing.Point(751, 323)
        Me.ComSynchronize.Name = "ComSynchronize"
        Me.ComSynchronize.Size = New System.Drawing.Size(100, 24)
        Me.ComSynchronize.TabIndex = 10
        Me.ComSynchronize.Text = "Sync"
        Me.ComSynchronize.UseVisualStyleBackColor = True
        '
        'ViewOptions
        '
        Me.ViewOptions.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ViewOptions.BackColor = System.Drawing.SystemColors.Control
        Me.ViewOptions.Image = CType(resources.GetObject("ViewOptions.Image"), System.Drawing.Image)
        Me.ViewOptions.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ViewOptions.Location = New System.Drawing.Point(645, 323)
        Me.ViewOptions.Name = "ViewOptions"
        Me.ViewOptions.Size = New System.Drawing.Size(100, 24)
        Me.ViewOptions.TabIndex = 31
        Me.ViewOptions.Text = "View "
        Me.ViewOptions.UseVisualStyleBackColor = True
        '
        'MenuViewOptions
        '
        Me.MenuViewOptions.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuViewOptionsShowTree, Me.ToolStripSeparator1ContextMenu, Me.MenuViewOptionsShowFileSize, Me.MenuViewOptionsShowFileDate, Me.MenuViewOptionsShowResultMessage, Me.MenuViewOptionsShowRuleNumber, Me.ToolStripSeparator2ContextMenu, Me.MenuViewOptionsKeepLastVisible})
        Me.MenuViewOptions.Name = "MenuViewOptions"
        Me.MenuViewOptions.Size = New System.Drawing.Size(254, 148)
        '
        'MenuViewOptionsShowTree
        '
        Me.MenuViewOptionsShowTree.Checked = True
        Me.MenuViewOptionsShowTree.CheckState = System.Windows.Forms.CheckState.Checked
        Me.MenuViewOptionsShowTree.Name = "MenuViewOptionsShowTree"
        Me.MenuViewOptionsShowTree.Size = New System.Drawing.Size(253, 22)
        Me.MenuViewOptionsShowTree.Text = "Show Tree"
        '
        'ToolStripSeparator1ContextMenu
        '
        Me.ToolStripSeparator1ContextMenu.Name = "ToolStripSeparator1ContextMenu"
        Me.ToolStripSeparator1ContextMenu.Size = New System.Drawing.Size(250, 6)
        '
        'MenuViewOptionsShowFileSize
        '
        Me.MenuViewOptionsShowFileSize.Name = "MenuViewOptionsShowFileSize"
        Me.MenuViewOptionsShowFileSize.Size = New System.Drawing.Size(253, 22)
        Me.MenuViewOptionsShowFileSize.Text = "Show File Size"
        '
        'MenuViewOptionsShowFileDate
        '
        Me.MenuViewOptionsShowFileDate.Name = "MenuViewOptionsShowFileDate"
        Me.MenuViewOptionsShowFileDate.Size = New System.Drawing.Size(253, 22)
        Me.MenuViewOptionsShowFileDate.Text = "Show-File-Date"
        '
        'MenuViewOptionsShowResultMessage
        '
        Me.MenuViewOptionsShowResultMessage.Checked = True
        Me.MenuViewOptionsShowResultMessage.CheckState = System.Windows.Forms.CheckState.Checked
        Me.MenuViewOptionsShowResultMessage.Name = "MenuViewOptionsShowResultMessage"
        Me.MenuViewOptionsShowResultMessage.Size = New System.Drawing.Size(253, 22)
        Me.MenuViewOptionsShowResultMessage.Text = "Show Result Message"
        '
        'MenuViewOptionsShowRuleNumber
        '
        Me.MenuViewOptionsShowRuleNumber.Name = "MenuViewOptionsShowRuleNumber"
        Me.MenuViewOptionsShowRuleNumber.Size = New System.Drawing.Size(253, 22)
        Me.MenuViewOptionsShowRuleNumber.Text = "Show Rule Number"
        '
        'ToolStripSeparator2ContextMenu
        '
        Me.ToolStripSeparator2ContextMenu.Name = "ToolStripSeparator2ContextMenu"
        Me.ToolStripSeparator2ContextMenu.Size = New System.Drawing.Size(250, 6)
        '
        'MenuViewOptionsKeepLastVisible
        '
        Me.MenuViewOptionsKeepLastVisible.Name = "MenuViewOptionsKeepLastVisible"
        Me.MenuViewOptionsKeepLastVisible.Size = New System.Drawing.Size(253, 22)
        Me.MenuViewOptionsKeepLastVisible.Text = "MenuViewOptionsKeepLastVisible"
        '
        'FilterShowAllResults
        '
        Me.FilterShowAllResults.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.FilterShowAllResults.Appearance = System.Windows.Forms.Appearance.Button
        Me.FilterShowAllResults.Checked = True
        Me.FilterShowAllResults.CheckState = System.Windows.Forms.CheckState.Checked
        Me.FilterShowAllResults.Image = My.Resources.Resources.ShowAllResults
        Me.FilterShowAllResults.Location = New System.Drawing.Point(329, 323)
        Me.FilterShowAllResults.Name = "FilterShowAllResults"
        Me.FilterShowAllResults.ShowMouseFocusBorder = False
        Me.FilterShowAllResults.Size = New System.Drawing.Size(30, 24)
        Me.FilterShowAllResults.TabIndex = 25
        Me.ToolTip1.SetToolTip(Me.FilterShowAllResults, "Show or hide all results.")
        Me.FilterShowAllResults.UseVisualStyleBackColor = True
        '
        'FilterShowDeletions
        '
        Me.FilterShowDeletions.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.FilterShowDeletions.Appearance = System.Windows.Forms.Appearance.Button
        Me.FilterShowDeletions.Checked = True
        Me.FilterShowDeletions.CheckState = System.Windows.Forms.CheckState.Checked
        Me.FilterShowDeletions.Image = My.Resources.Resources.ShowDeletions
        Me.FilterShowDeletions.Location = New System.Drawing.Point(443, 323)
        Me.FilterShowDeletions.Name = "FilterShowDeletions"
        Me.FilterShowDeletions.ShowMouseFocusBorder = False
        Me.FilterShowDeletions.Size = New System.Drawing.Size(30, 24)
        Me.FilterShowDeletions.TabIndex = 28
        Me.ToolTip1.SetToolTip(Me.FilterShowDeletions, "Show or hide (to be) deleted files and folders.")
        Me.FilterShowDeletions.UseVisualStyleBackColor = True
        '
        'FilterShowConflicsAndErrors
        '
        Me.FilterShowConflicsAndErrors.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.FilterShowConflicsAndErrors.Appearance = System.Windows.Forms.Appearance.Button
        Me.FilterShowConflicsAndErrors.Checked = True
        Me.FilterShowConflicsAndErrors.CheckState = System.Windows.Forms.CheckState.Checked
        Me.FilterShowConflicsAndErrors.Image = My.Resources.Resources.ShowConflicsAndErrors
        Me.FilterShowConflicsAndErrors.Location = New System.Drawing.Point(479, 323)
        Me.FilterShowConflicsAndErrors.Name = "FilterShowConflicsAndErrors"
        Me.FilterShowConflicsAndErrors.ShowMouseFocusBorder = False
        Me.FilterShowConflicsAndErrors.Size = New System.Drawing.Size(30, 24)
        Me.FilterShowConflicsAndErrors.TabIndex = 29
        Me.ToolTip1.SetToolTip(Me.FilterShowConflicsAndErrors, "Show or hide errors and conflics.")
        Me.FilterShowConflicsAndErrors.UseVisualStyleBackColor = True
        '
        'FilterShowOverwrites
        '
        Me.FilterShowOverwrites.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.FilterShowOverwrites.Appearance = System.Windows.Forms.Appearance.Button
        Me.FilterShowOverwrites.Checked = True
        Me.FilterShowOverwrites.CheckState = System.Windows.Forms.CheckState.Checked
        Me.FilterShowOverwrites.Image = My.Resources.Resources.ShowOverwrites
        Me.FilterShowOverwrites.Location = New System.Drawing.Point(407, 323)
        Me.FilterShowOverwrites.Name = "FilterShowOverwrites"
        Me.FilterShowOverwrites.ShowMouseFocusBorder = False
        Me.FilterShowOverwrites.Size = New System.Drawing.Size(30, 24)
        Me.FilterShowOverwrites.TabIndex = 27
        Me.ToolTip1.SetToolTip(Me.FilterShowOverwrites, "Show or hide existing files (to be) synchronized.")
        Me.FilterShowOverwrites.UseVisualStyleBackColor = True
        '
        'FilterShowAdditions
        '
        Me.FilterShowAdditions.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.FilterShowAdditions.Appearance = System.Windows.Forms.Appearance.Button
        Me.FilterShowAdditions.Checked = True
        Me.FilterShowAdditions.CheckState = System.Windows.Forms.CheckState.Checked
        Me.FilterShowAdditions.Image = My.Resources.Resources.ShowAdditions
        Me.FilterShowAdditions.Location = New System.Drawing.Point(371, 323)
        Me.FilterShowAdditions.Name = "FilterShowAdditions"
        Me.FilterShowAdditions.ShowMouseFocusBorder = False
        Me.FilterShowAdditions.Size = New System.Drawing.Size(30, 24)
        Me.FilterShowAdditions.TabIndex = 26
        Me.ToolTip1.SetToolTip(Me.FilterShowAdditions, "Show or hide new files and folders (to be) synchronized.")
        Me.FilterShowAdditions.UseVisualStyleBackColor = True
        '
        'FilterShowNoActions
        '
        Me.FilterShowNoActions.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.FilterShowNoActions.Appearance = System.Windows.Forms.Appearance.Button
        Me.FilterShowNoActions.Checked = True
        Me.FilterShowNoActions.CheckState = System.Windows.Forms.CheckState.Checked
        Me.FilterShowNoActions.Image = My.Resources.Resources.ShowNoActions
        Me.FilterShowNoActions.Location = New System.Drawing.Point(515, 323)
        Me.FilterShowNoActions.Name = "FilterShowNoActions"
        Me.FilterShowNoActions.ShowMouseFocusBorder = False
        Me.FilterShowNoActions.Size = New System.Drawing.Size(30, 24)
        Me.FilterShowNoActions.TabIndex = 30
        Me.ToolTip1.SetToolTip(Me.FilterShowNoActions, "Show or hide results with no action.")
        Me.FilterShowNoActions.UseVisualStyleBackColor = True
        '
        'RightMouseClickTreeNode
        '
        Me.RightMouseClickTreeNode.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TreeNodeClickExpandOrCollapse, Me.ToolStripSeparator1, Me.TreeNodeClickExpandAll, Me.TreeNodeClickCollapseAll, Me.TreeNodeClickSeparator2, Me.TreeNodeClickNoActionFolder, Me.TreeNodeClickActionLastScan, Me.TreeNodeClickSeparatorAfterActions, Me.TreeNodeClickExploreSourceFolder, Me.TreeNodeClickExploreTargetFolder})
        Me.RightMouseClickTreeNode.Name = "ContextMenuStrip1"
        Me.RightMouseClickTreeNode.Size = New System.Drawing.Size(189, 176)
        '
        'TreeNodeClickExpandOrCollapse
        '
        Me.TreeNodeClickExpandOrCollapse.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.TreeNodeClickExpandOrCollapse.Name = "TreeNodeClickExpandOrCollapse"
        Me.TreeNodeClickExpandOrCollapse.Size = New System.Drawing.Size(188, 22)
        Me.TreeNodeClickExpandOrCollapse.Text = "ExpandOrCollapse"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(185, 6)
        '
        'TreeNodeClickExpandAll
        '
        Me.TreeNodeClickExpandAll.Name = "TreeNodeClickExpandAll"
        Me.TreeNodeClickExpandAll.Size = New System.Drawing.Size(188, 22)
        Me.TreeNodeClickExpandAll.Text = "Expand All"
        '
        'TreeNodeClickCollapseAll
        '
        Me.TreeNodeClickCollapseAll.Name = "TreeNodeClickCollapseAll"
        Me.TreeNodeClickCollapseAll.Size = New System.Drawing.Size(188, 22)
        Me.TreeNodeClickCollapseAll.Text = "Collapse All"
        '
        'TreeNodeClickSeparator2
        '
        Me.TreeNodeClickSeparator2.Name = "TreeNodeClickSeparator2"
        Me.TreeNodeClickSeparator2.Size = New System.Drawing.Size(185, 6)
        '
        'TreeNodeClickNoActionFolder
        '
        Me.TreeNodeClickNoActionFolder.Name = "TreeNodeClickNoActionFolder"
        Me.TreeNodeClickNoActionFolder.Size = New System.Drawing.Size(188, 22)
        Me.TreeNodeClickNoActionFolder.Text = "No Action"
        '
        'TreeNodeClickActionLastScan
        '
        Me.TreeNodeClickActionLastScan.Image = CType(resources.GetObject("TreeNodeClickActionLastScan.Image"), System.Drawing.Image)
        Me.TreeNodeClickActionLastScan.Name = "TreeNodeClickActionLastScan"
        Me.TreeNodeClickActionLastScan.Size = New System.Drawing.Size(188, 22)
        Me.TreeNodeClickActionLastScan.Text = "Action last Scan"
        '
        'TreeNodeClickSeparatorAfterActions
        '
        Me.TreeNodeClickSeparatorAfterActions.Name = "TreeNodeClickSeparatorAfterActions"
        Me.TreeNodeClickSeparatorAfterActions.Size = New System.Drawing.Size(185, 6)
        '
        'TreeNodeClickExploreSourceFolder
        '
        Me.TreeNodeClickExploreSourceFolder.Name = "TreeNodeClickExploreSourceFolder"
        Me.TreeNodeClickExploreSourceFolder.Size = New System.Drawing.Size(188, 22)
        Me.TreeNodeClickExploreSourceFolder.Text = "Explore Source Folder"
        '
        'TreeNodeClickExploreTargetFolder
        '
        Me.TreeNodeClickExploreTargetFolder.Name = "TreeNodeClickExploreTargetFolder"
        Me.TreeNodeClickExploreTargetFolder.Size = New System.Drawing.Size(188, 22)
        Me.TreeNodeClickExploreTargetFolder.Text = "Explore Target Folder"
        '
        'PreventSleepTimer
        '
        Me.PreventSleepTimer.Interval = 10000
        '
        'LabelFilters
        '
        Me.LabelFilters.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.LabelFilters.AutoSize = True
        Me.LabelFilters.Location = New System.Drawing.Point(241, 329)
        Me.LabelFilters.Name = "LabelFilters"
        Me.LabelFilters.Size = New System.Drawing.Size(37, 13)
        Me.LabelFilters.TabIndex = 29
        Me.LabelFilters.Text = "Filters:"
        '
        'FilesForm
        '
        Me.AcceptButton = Me.CloseFormOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CloseFormOK
        Me.ClientSize = New System.Drawing.Size(964, 373)
        Me.Controls.Add(Me.FilterShowNoActions)
        Me.Controls.Add(Me.FilterShowAdditions)
        Me.Controls.Add(Me.FilterShowOverwrites)
        Me.Controls.Add(Me.LabelFilters)
        Me.Controls.Add(Me.FilterShowAllResults)
        Me.Controls.Add(Me.FilterShowDeletions)
        Me.Controls.Add(Me.FilterShowConflicsAndErrors)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.CloseFormOK)
        Me.Controls.Add(Me.ComSynchronize)
        Me.Controls.Add(Me.ViewOptions)
        Me.DoubleBuffered = True
        Me.MinimumSize = New System.Drawing.Size(500, 200)
        Me.Name = "FilesForm"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.Text = "Files and Folders to be Synchronized"
        Me.RightMouseClickListView.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.MenuViewOptions.ResumeLayout(False)
        Me.RightMouseClickTreeNode.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

#End Region

End Class

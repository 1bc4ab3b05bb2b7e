Partial Class FilesForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents DeleteSourceFileWithMove As ToolStripMenuItem
    Friend WithEvents DeleteTargetFileWithMove As ToolStripMenuItem
    Friend WithEvents RefreshIconsTimer As Timer
    Friend WithEvents MenuViewOptionsShowResultMessage As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2ContextMenu As ToolStripSeparator
    Friend WithEvents ShowSourceItemInExplorer As ToolStripMenuItem
    Friend WithEvents ShowTargetItemInExplorer As ToolStripMenuItem
    Friend WithEvents ToolStripSeparatorAfterShowFileInExplorerOptions As ToolStripSeparator
    Friend WithEvents RightMouseClickTreeNode As ContextMenuStrip
    Friend WithEvents TreeNodeClickExpandOrCollapse As ToolStripMenuItem
    Friend WithEvents TreeNodeClickExpandAll As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents TreeNodeClickCollapseAll As ToolStripMenuItem
    Friend WithEvents TreeNodeClickSeparator2 As ToolStripSeparator
    Friend WithEvents TreeNodeClickExploreSourceFolder As ToolStripMenuItem
    Friend WithEvents TreeNodeClickExploreTargetFolder As ToolStripMenuItem
    Friend WithEvents TreeNodeClickSeparatorAfterActions As ToolStripSeparator
    Friend WithEvents TreeNodeClickNoActionFolder As ToolStripMenuItem
    Friend WithEvents TreeNodeClickActionLastScan As ToolStripMenuItem
    Friend WithEvents ActionLastScan As ToolStripMenuItem
    Friend WithEvents ColumnHeaderEmpty As ColumnHeader
    Friend WithEvents MenuViewOptionsKeepLastVisible As ToolStripMenuItem
    Friend WithEvents PreventSleepTimer As Timer
    Friend WithEvents ColumnHeaderFileDateSource As ColumnHeader
    Friend WithEvents ColumnHeaderFileDateTarget As ColumnHeader
    Friend WithEvents MenuViewOptionsShowFileDate As ToolStripMenuItem
    Friend WithEvents FilterShowConflicsAndErrors As CheckBoxEx
    Friend WithEvents FilterShowDeletions As CheckBoxEx
    Friend WithEvents FilterShowAllResults As CheckBoxEx
    Friend WithEvents LabelFilters As Label
    Friend WithEvents FilterShowOverwrites As CheckBoxEx
    Friend WithEvents FilterShowAdditions As CheckBoxEx
    Friend WithEvents FilterShowNoActions As CheckBoxEx
    Private WithEvents TreeViewSubClasser As SubClassing
    Friend WithEvents SyncWorker As System.ComponentModel.BackgroundWorker
    Friend WithEvents GetIconWorker As System.ComponentModel.BackgroundWorker
End Class

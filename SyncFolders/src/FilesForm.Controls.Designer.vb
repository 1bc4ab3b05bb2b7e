Partial Class FilesForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents ColumnHeaderFileName As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeaderSourceFolder As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeaderType As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeaderTargetFolder As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeaderSynchronizationResult As System.Windows.Forms.ColumnHeader
    Friend WithEvents CloseFormOK As System.Windows.Forms.Button
    Friend WithEvents ProgressTimer As System.Windows.Forms.Timer
    Friend WithEvents FilesView As ListViewEx
    Friend WithEvents RightMouseClickListView As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents OpenSourceFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenTargetFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparatorAfterOpenFileOptions As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ExploreSourceFolder As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExploreTargetFolder As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TreeView1 As System.Windows.Forms.TreeView
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripNrOfItems As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripProgressMessage As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ComSynchronize As System.Windows.Forms.Button
    Friend WithEvents CreateTargetFolder As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparatorAfterActions As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents CreateSourceFolder As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SyncFileFromSourceToTarget As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SyncFileFromTargetToSource As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CreateSourceFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CreateTargetFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteSourceFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteTargetFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteSourceFolder As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteTargetFolder As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NoAction As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ColumnHeaderFileSizeSource As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeaderFileSizeTarget As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeaderRuleNumber As System.Windows.Forms.ColumnHeader
    Friend WithEvents ViewOptions As System.Windows.Forms.Button
    Friend WithEvents MenuViewOptions As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents MenuViewOptionsShowTree As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1ContextMenu As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuViewOptionsShowFileSize As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuViewOptionsShowRuleNumber As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents CreateSourceFileWithMove As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CreateTargetFileWithMove As System.Windows.Forms.ToolStripMenuItem
End Class

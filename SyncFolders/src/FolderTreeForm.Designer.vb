<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FolderTreeForm
    Inherits Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.ComOKClose = New System.Windows.Forms.Button()
        Me.ComCancel = New System.Windows.Forms.Button()
        Me.FolderTree = New System.Windows.Forms.TreeView()
        Me.LabelFoldersToSync = New System.Windows.Forms.Label()
        Me.LabelNrOfSkippedFolders = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'ComOKClose
        '
        Me.ComOKClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComOKClose.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ComOKClose.BackColor = System.Drawing.SystemColors.Control
        Me.ComOKClose.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.ComOKClose.Location = New System.Drawing.Point(247, 385)
        Me.ComOKClose.Name = "ComOKClose"
        Me.ComOKClose.Size = New System.Drawing.Size(80, 23)
        Me.ComOKClose.TabIndex = 4
        Me.ComOKClose.Text = "OK"
        Me.ComOKClose.UseVisualStyleBackColor = True
        '
        'ComCancel
        '
        Me.ComCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComCancel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ComCancel.BackColor = System.Drawing.SystemColors.Control
        Me.ComCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ComCancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.ComCancel.Location = New System.Drawing.Point(333, 385)
        Me.ComCancel.Name = "ComCancel"
        Me.ComCancel.Size = New System.Drawing.Size(80, 23)
        Me.ComCancel.TabIndex = 5
        Me.ComCancel.Text = "Cancel"
        Me.ComCancel.UseVisualStyleBackColor = True
        '
        'FolderTree
        '
        Me.FolderTree.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FolderTree.BackColor = System.Drawing.Color.White
        Me.FolderTree.Location = New System.Drawing.Point(7, 20)
        Me.FolderTree.Name = "FolderTree"
        Me.FolderTree.Size = New System.Drawing.Size(406, 357)
        Me.FolderTree.TabIndex = 3
        '
        'LabelFoldersToSync
        '
        Me.LabelFoldersToSync.AutoSize = True
        Me.LabelFoldersToSync.Location = New System.Drawing.Point(4, 4)
        Me.LabelFoldersToSync.Name = "LabelFoldersToSync"
        Me.LabelFoldersToSync.Size = New System.Drawing.Size(112, 13)
        Me.LabelFoldersToSync.TabIndex = 7
        Me.LabelFoldersToSync.Text = "Folders to synchronize"
        '
        'LabelNrOfSkippedFolders
        '
        Me.LabelNrOfSkippedFolders.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LabelNrOfSkippedFolders.AutoSize = True
        Me.LabelNrOfSkippedFolders.Location = New System.Drawing.Point(4, 390)
        Me.LabelNrOfSkippedFolders.Name = "LabelNrOfSkippedFolders"
        Me.LabelNrOfSkippedFolders.Size = New System.Drawing.Size(128, 13)
        Me.LabelNrOfSkippedFolders.TabIndex = 8
        Me.LabelNrOfSkippedFolders.Text = "LabelNrOfSkippedFolders"
        '
        'FolderTreeForm
        '
        Me.AcceptButton = Me.ComOKClose
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.ComCancel
        Me.ClientSize = New System.Drawing.Size(421, 413)
        Me.Controls.Add(Me.LabelNrOfSkippedFolders)
        Me.Controls.Add(Me.LabelFoldersToSync)
        Me.Controls.Add(Me.FolderTree)
        Me.Controls.Add(Me.ComCancel)
        Me.Controls.Add(Me.ComOKClose)
        Me.DoubleBuffered = True
        Me.MinimizeBox = False
        Me.Name = "FolderTreeForm"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Folder Selection"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents ComOKClose As Button
    Friend WithEvents ComCancel As Button
    Friend WithEvents FolderTree As TreeView
    Friend WithEvents LabelFoldersToSync As Label
    Friend WithEvents LabelNrOfSkippedFolders As Label

End Class

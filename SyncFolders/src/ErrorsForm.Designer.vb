<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ErrorsForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.Close_Button = New System.Windows.Forms.Button()
        Me.CheckForNewErrorTimer = New System.Windows.Forms.Timer(Me.components)
        Me.HintLabel = New System.Windows.Forms.Label()
        Me.ErrorsListView = New ListViewEx()
        Me.ColumnHeaderRule = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeaderError = New System.Windows.Forms.ColumnHeader()
        Me.SuspendLayout()
        '
        'Close_Button
        '
        Me.Close_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Close_Button.BackColor = System.Drawing.SystemColors.Control
        Me.Close_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close_Button.Location = New System.Drawing.Point(482, 235)
        Me.Close_Button.Name = "Close_Button"
        Me.Close_Button.Size = New System.Drawing.Size(80, 23)
        Me.Close_Button.TabIndex = 2
        Me.Close_Button.Text = "Close"
        Me.Close_Button.UseVisualStyleBackColor = True
        '
        'CheckForNewErrorTimer
        '
        '
        'HintLabel
        '
        Me.HintLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.HintLabel.Location = New System.Drawing.Point(4, 233)
        Me.HintLabel.Name = "HintLabel"
        Me.HintLabel.Size = New System.Drawing.Size(456, 26)
        Me.HintLabel.TabIndex = 3
        Me.HintLabel.Text = "Double-click an error to view its full description in a message window."
        Me.HintLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ErrorsListView
        '
        Me.ErrorsListView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ErrorsListView.BackColor = System.Drawing.Color.White
        Me.ErrorsListView.CheckItemAtDoubleClick = True
        Me.ErrorsListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeaderRule, Me.ColumnHeaderError})
        Me.ErrorsListView.FullRowSelect = True
        Me.ErrorsListView.HideSelection = False
        Me.ErrorsListView.ImageColumnIndex = 0
        Me.ErrorsListView.ImageIndexRefersToSystemImageList = False
        Me.ErrorsListView.Location = New System.Drawing.Point(0, 1)
        Me.ErrorsListView.Name = "ErrorsListView"
        Me.ErrorsListView.OwnerDraw = True
        Me.ErrorsListView.SelectAll = True
        Me.ErrorsListView.SelectionColoring = ListViewEx.SELECTION_COLORING.SyncFoldersColoring
        Me.ErrorsListView.ShowItemToolTips = True
        Me.ErrorsListView.Size = New System.Drawing.Size(569, 228)
        Me.ErrorsListView.TabIndex = 0
        Me.ErrorsListView.UseCompatibleStateImageBehavior = False
        Me.ErrorsListView.UseItemBackColorsOfSyncFolders = True
        Me.ErrorsListView.UseItemForeColorsOfSyncFolders = True
        Me.ErrorsListView.View = System.Windows.Forms.View.Details
        Me.ErrorsListView.VirtualMode = True
        '
        'ColumnHeaderRule
        '
        Me.ColumnHeaderRule.Text = "Rule"
        Me.ColumnHeaderRule.Width = 40
        '
        'ColumnHeaderError
        '
        Me.ColumnHeaderError.Text = "Error Message"
        Me.ColumnHeaderError.Width = 500
        '
        'ErrorsForm
        '
        Me.AcceptButton = Me.Close_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Close_Button
        Me.ClientSize = New System.Drawing.Size(570, 264)
        Me.Controls.Add(Me.HintLabel)
        Me.Controls.Add(Me.Close_Button)
        Me.Controls.Add(Me.ErrorsListView)
        Me.MinimumSize = New System.Drawing.Size(500, 160)
        Me.Name = "ErrorsForm"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.Text = "Synchronization Errors"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents ErrorsListView As ListViewEx
    Friend WithEvents Close_Button As System.Windows.Forms.Button
    Friend WithEvents ColumnHeaderRule As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeaderError As System.Windows.Forms.ColumnHeader
    Friend WithEvents CheckForNewErrorTimer As System.Windows.Forms.Timer
    Friend WithEvents HintLabel As System.Windows.Forms.Label
End Class

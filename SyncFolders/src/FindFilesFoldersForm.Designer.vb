<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FindFilesFoldersForm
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
        Me.LabelPattern = New System.Windows.Forms.Label()
        Me.TextBoxPattern = New System.Windows.Forms.TextBox()
        Me.ButtonFind = New System.Windows.Forms.Button()
        Me.ListViewResults = New System.Windows.Forms.ListView()
        Me.ColumnHeaderName = New System.Windows.Forms.ColumnHeader()
        Me.LabelNumberFound = New System.Windows.Forms.Label()
        Me.ButtonClose = New System.Windows.Forms.Button()
        Me.SearchWorker = New System.ComponentModel.BackgroundWorker()
        Me.SuspendLayout()
        '
        'LabelPattern
        '
        Me.LabelPattern.AutoSize = True
        Me.LabelPattern.Location = New System.Drawing.Point(8, 10)
        Me.LabelPattern.Name = "LabelPattern"
        Me.LabelPattern.TabIndex = 0
        Me.LabelPattern.Text = "File or folder name (wildcards * and ?)"
        '
        'TextBoxPattern
        '
        Me.TextBoxPattern.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxPattern.Location = New System.Drawing.Point(8, 28)
        Me.TextBoxPattern.Name = "TextBoxPattern"
        Me.TextBoxPattern.Size = New System.Drawing.Size(500, 20)
        Me.TextBoxPattern.TabIndex = 1
        '
        'ButtonFind
        '
        Me.ButtonFind.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonFind.Location = New System.Drawing.Point(516, 26)
        Me.ButtonFind.Name = "ButtonFind"
        Me.ButtonFind.Size = New System.Drawing.Size(80, 23)
        Me.ButtonFind.TabIndex = 2
        Me.ButtonFind.Text = "Find"
        Me.ButtonFind.UseVisualStyleBackColor = True
        '
        'ListViewResults
        '
        Me.ListViewResults.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListViewResults.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeaderName})
        Me.ListViewResults.FullRowSelect = True
        Me.ListViewResults.HideSelection = False
        Me.ListViewResults.Location = New System.Drawing.Point(8, 56)
        Me.ListViewResults.Name = "ListViewResults"
        Me.ListViewResults.Size = New System.Drawing.Size(588, 270)
        Me.ListViewResults.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.ListViewResults.TabIndex = 3
        Me.ListViewResults.UseCompatibleStateImageBehavior = False
        Me.ListViewResults.View = System.Windows.Forms.View.Details
        '
        'ColumnHeaderName
        '
        Me.ColumnHeaderName.Text = "Name"
        Me.ColumnHeaderName.Width = 580
        '
        'LabelNumberFound
        '
        Me.LabelNumberFound.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LabelNumberFound.AutoSize = True
        Me.LabelNumberFound.Location = New System.Drawing.Point(8, 338)
        Me.LabelNumberFound.Name = "LabelNumberFound"
        Me.LabelNumberFound.TabIndex = 4
        Me.LabelNumberFound.Text = "Number: 0"
        '
        'ButtonClose
        '
        Me.ButtonClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonClose.Location = New System.Drawing.Point(516, 333)
        Me.ButtonClose.Name = "ButtonClose"
        Me.ButtonClose.Size = New System.Drawing.Size(80, 23)
        Me.ButtonClose.TabIndex = 5
        Me.ButtonClose.Text = "Close"
        Me.ButtonClose.UseVisualStyleBackColor = True
        '
        'SearchWorker
        '
        Me.SearchWorker.WorkerReportsProgress = True
        Me.SearchWorker.WorkerSupportsCancellation = True
        '
        'FindFilesFoldersForm
        '
        Me.AcceptButton = Me.ButtonFind
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.ButtonClose
        Me.ClientSize = New System.Drawing.Size(604, 364)
        Me.Controls.Add(Me.LabelPattern)
        Me.Controls.Add(Me.TextBoxPattern)
        Me.Controls.Add(Me.ButtonFind)
        Me.Controls.Add(Me.ListViewResults)
        Me.Controls.Add(Me.LabelNumberFound)
        Me.Controls.Add(Me.ButtonClose)
        Me.MinimumSize = New System.Drawing.Size(400, 200)
        Me.Name = "FindFilesFoldersForm"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.Text = "Find Files and Folders"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents LabelPattern As System.Windows.Forms.Label
    Friend WithEvents TextBoxPattern As System.Windows.Forms.TextBox
    Friend WithEvents ButtonFind As System.Windows.Forms.Button
    Friend WithEvents ListViewResults As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeaderName As System.Windows.Forms.ColumnHeader
    Friend WithEvents LabelNumberFound As System.Windows.Forms.Label
    Friend WithEvents ButtonClose As System.Windows.Forms.Button
    Friend WithEvents SearchWorker As System.ComponentModel.BackgroundWorker
End Class

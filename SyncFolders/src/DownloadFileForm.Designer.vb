<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DownloadFileForm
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
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.BCancelProgress = New System.Windows.Forms.Button()
        Me.LabelDownloadInfo = New System.Windows.Forms.Label()
        Me.DownloadProgressBar = New System.Windows.Forms.ProgressBar()
        Me.LabelProgress = New System.Windows.Forms.Label()
        Me.LabelHeader = New System.Windows.Forms.Label()
        Me.HeaderPictureBox = New SyncFolders.PictureBoxEnhanced()
        CType(Me.HeaderPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'BCancelProgress
        '
        Me.BCancelProgress.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BCancelProgress.Location = New System.Drawing.Point(170, 114)
        Me.BCancelProgress.Name = "BCancelProgress"
        Me.BCancelProgress.Size = New System.Drawing.Size(83, 23)
        Me.BCancelProgress.TabIndex = 3
        Me.BCancelProgress.Text = "Cancel"
        Me.BCancelProgress.UseVisualStyleBackColor = True
        '
        'LabelDownloadInfo
        '
        Me.LabelDownloadInfo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelDownloadInfo.Location = New System.Drawing.Point(7, 31)
        Me.LabelDownloadInfo.Name = "LabelDownloadInfo"
        Me.LabelDownloadInfo.Size = New System.Drawing.Size(400, 45)
        Me.LabelDownloadInfo.TabIndex = 4
        Me.LabelDownloadInfo.Text = "Downloading the installation files of SyncFolders. The installation will start af" & _
            "ter the download has completed."
        Me.LabelDownloadInfo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'DownloadProgressBar
        '
        Me.DownloadProgressBar.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DownloadProgressBar.Location = New System.Drawing.Point(10, 82)
        Me.DownloadProgressBar.MarqueeAnimationSpeed = 20
        Me.DownloadProgressBar.Name = "DownloadProgressBar"
        Me.DownloadProgressBar.Size = New System.Drawing.Size(402, 16)
        Me.DownloadProgressBar.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.DownloadProgressBar.TabIndex = 5
        '
        'LabelProgress
        '
        Me.LabelProgress.Location = New System.Drawing.Point(274, 101)
        Me.LabelProgress.Name = "LabelProgress"
        Me.LabelProgress.Size = New System.Drawing.Size(138, 23)
        Me.LabelProgress.TabIndex = 6
        Me.LabelProgress.Text = "Progress"
        Me.LabelProgress.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelHeader
        '
        Me.LabelHeader.AutoSize = True
        Me.LabelHeader.BackColor = System.Drawing.Color.Transparent
        Me.LabelHeader.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelHeader.ForeColor = System.Drawing.Color.Black
        Me.LabelHeader.Location = New System.Drawing.Point(9, 7)
        Me.LabelHeader.Name = "LabelHeader"
        Me.LabelHeader.Size = New System.Drawing.Size(79, 13)
        Me.LabelHeader.TabIndex = 12
        Me.LabelHeader.Text = "LabelHeader"
        '
        'HeaderPictureBox
        '
        Me.HeaderPictureBox.BackColor = System.Drawing.Color.Silver
        Me.HeaderPictureBox.BorderColor = System.Drawing.Color.Empty
        Me.HeaderPictureBox.Dock = System.Windows.Forms.DockStyle.Top
        Me.HeaderPictureBox.Location = New System.Drawing.Point(0, 0)
        Me.HeaderPictureBox.Name = "HeaderPictureBox"
        Me.HeaderPictureBox.Size = New System.Drawing.Size(424, 26)
        Me.HeaderPictureBox.TabIndex = 10
        Me.HeaderPictureBox.TabStop = False
        '
        'DownloadFileForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.ClientSize = New System.Drawing.Size(424, 148)
        Me.ControlBox = False
        Me.Controls.Add(Me.LabelHeader)
        Me.Controls.Add(Me.HeaderPictureBox)
        Me.Controls.Add(Me.LabelProgress)
        Me.Controls.Add(Me.DownloadProgressBar)
        Me.Controls.Add(Me.LabelDownloadInfo)
        Me.Controls.Add(Me.BCancelProgress)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DownloadFileForm"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Downloading..."
        Me.TopMost = True
        CType(Me.HeaderPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents BCancelProgress As System.Windows.Forms.Button
    Friend WithEvents LabelDownloadInfo As System.Windows.Forms.Label
    Friend WithEvents DownloadProgressBar As System.Windows.Forms.ProgressBar
    Friend WithEvents LabelProgress As System.Windows.Forms.Label
    Friend WithEvents HeaderPictureBox As SyncFolders.PictureBoxEnhanced
    Friend WithEvents LabelHeader As System.Windows.Forms.Label
End Class

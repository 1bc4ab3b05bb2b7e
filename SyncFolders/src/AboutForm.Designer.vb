<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class AboutForm
    Inherits System.Windows.Forms.Form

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
        Me.LabelAuthor = New System.Windows.Forms.Label()
        Me.LabelLicense = New System.Windows.Forms.Label()
        Me.LabelVersion = New System.Windows.Forms.Label()
        Me.AuthorLabel = New System.Windows.Forms.Label()
        Me.LabelFreeware = New System.Windows.Forms.Label()
        Me.VersionLabel = New System.Windows.Forms.Label()
        Me.LinkLabelMailAddress = New System.Windows.Forms.LinkLabel()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.LabelEmail = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.HeaderPictureBox = New System.Windows.Forms.PictureBox()
        Me.ButtonClose = New System.Windows.Forms.Button()
        Me.LabelHeader = New System.Windows.Forms.Label()
        Me.LabelHomepage = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.LinkLabelHomePage = New System.Windows.Forms.LinkLabel()
        Me.ButtonDonate = New System.Windows.Forms.Button()
        CType(Me.HeaderPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LabelAuthor
        '
        Me.LabelAuthor.AutoSize = True
        Me.LabelAuthor.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelAuthor.Location = New System.Drawing.Point(12, 37)
        Me.LabelAuthor.Name = "LabelAuthor"
        Me.LabelAuthor.Size = New System.Drawing.Size(38, 13)
        Me.LabelAuthor.TabIndex = 1
        Me.LabelAuthor.Text = "Author"
        '
        'LabelLicense
        '
        Me.LabelLicense.AutoSize = True
        Me.LabelLicense.Location = New System.Drawing.Point(12, 81)
        Me.LabelLicense.Name = "LabelLicense"
        Me.LabelLicense.Size = New System.Drawing.Size(44, 13)
        Me.LabelLicense.TabIndex = 5
        Me.LabelLicense.Text = "License"
        '
        'LabelVersion
        '
        Me.LabelVersion.AutoSize = True
        Me.LabelVersion.Location = New System.Drawing.Point(12, 103)
        Me.LabelVersion.Name = "LabelVersion"
        Me.LabelVersion.Size = New System.Drawing.Size(42, 13)
        Me.LabelVersion.TabIndex = 7
        Me.LabelVersion.Text = "Version"
        '
        'AuthorLabel
        '
        Me.AuthorLabel.AutoSize = True
        Me.AuthorLabel.Location = New System.Drawing.Point(117, 37)
        Me.AuthorLabel.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.AuthorLabel.Name = "AuthorLabel"
        Me.AuthorLabel.Size = New System.Drawing.Size(98, 13)
        Me.AuthorLabel.TabIndex = 2
        Me.AuthorLabel.Text = "Sam Example"
        '
        'LabelFreeware
        '
        Me.LabelFreeware.AutoSize = True
        Me.LabelFreeware.Location = New System.Drawing.Point(117, 81)
        Me.LabelFreeware.Name = "LabelFreeware"
        Me.LabelFreeware.Size = New System.Drawing.Size(51, 13)
        Me.LabelFreeware.TabIndex = 6
        Me.LabelFreeware.Text = "Freeware"
        '
        'VersionLabel
        '
        Me.VersionLabel.AutoSize = True
        Me.VersionLabel.Location = New System.Drawing.Point(117, 103)
        Me.VersionLabel.Name = "VersionLabel"
        Me.VersionLabel.Size = New System.Drawing.Size(42, 13)
        Me.VersionLabel.TabIndex = 8
        Me.VersionLabel.Text = "Version"
        '
        'LinkLabelMailAddress
        '
        Me.LinkLabelMailAddress.Location = New System.Drawing.Point(117, 59)
        Me.LinkLabelMailAddress.Margin = New System.Windows.Forms.Padding(0)
        Me.LinkLabelMailAddress.Name = "LinkLabelMailAddress"
        Me.LinkLabelMailAddress.Size = New System.Drawing.Size(159, 13)
        Me.LinkLabelMailAddress.TabIndex = 4
        Me.LinkLabelMailAddress.TabStop = True
        Me.LinkLabelMailAddress.Text = "sam@mail.example"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(106, 37)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(13, 13)
        Me.Label6.TabIndex = 13
        Me.Label6.Text = ": "
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(106, 81)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(13, 13)
        Me.Label13.TabIndex = 15
        Me.Label13.Text = ": "
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(106, 103)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(13, 13)
        Me.Label14.TabIndex = 16
        Me.Label14.Text = ": "
        '
        'LabelEmail
        '
        Me.LabelEmail.AutoSize = True
        Me.LabelEmail.Location = New System.Drawing.Point(12, 59)
        Me.LabelEmail.Name = "LabelEmail"
        Me.LabelEmail.Size = New System.Drawing.Size(35, 13)
        Me.LabelEmail.TabIndex = 3
        Me.LabelEmail.Text = "E-mail"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(106, 59)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(13, 13)
        Me.Label15.TabIndex = 18
        Me.Label15.Text = ": "
        '
        'HeaderPictureBox
        '
        Me.HeaderPictureBox.Dock = System.Windows.Forms.DockStyle.Top
        Me.HeaderPictureBox.Location = New System.Drawing.Point(0, 0)
        Me.HeaderPictureBox.Name = "HeaderPictureBox"
        Me.HeaderPictureBox.Size = New System.Drawing.Size(315, 26)
        Me.HeaderPictureBox.TabIndex = 21
        Me.HeaderPictureBox.TabStop = False
        '
        'ButtonClose
        '
        Me.ButtonClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonClose.Location = New System.Drawing.Point(227, 157)
        Me.ButtonClose.Name = "ButtonClose"
        Me.ButtonClose.Size = New System.Drawing.Size(80, 23)
        Me.ButtonClose.TabIndex = 12
        Me.ButtonClose.Text = "Close ..."
        Me.ButtonClose.UseVisualStyleBackColor = True
        '
        'LabelHeader
        '
        Me.LabelHeader.AutoSize = True
        Me.LabelHeader.BackColor = System.Drawing.Color.Transparent
        Me.LabelHeader.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelHeader.ForeColor = System.Drawing.Color.Maroon
        Me.LabelHeader.Location = New System.Drawing.Point(12, 7)
        Me.LabelHeader.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.LabelHeader.Name = "LabelHeader"
        Me.LabelHeader.Size = New System.Drawing.Size(113, 13)
        Me.LabelHeader.TabIndex = 25
        Me.LabelHeader.Text = "About SyncFolders"
        Me.LabelHeader.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelHomepage
        '
        Me.LabelHomepage.AutoSize = True
        Me.LabelHomepage.Location = New System.Drawing.Point(12, 125)
        Me.LabelHomepage.Name = "LabelHomepage"
        Me.LabelHomepage.Size = New System.Drawing.Size(59, 13)
        Me.LabelHomepage.TabIndex = 9
        Me.LabelHomepage.Text = "Homepage"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(106, 125)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(13, 13)
        Me.Label2.TabIndex = 27
        Me.Label2.Text = ": "
        '
        'LinkLabelHomePage
        '
        Me.LinkLabelHomePage.Location = New System.Drawing.Point(117, 125)
        Me.LinkLabelHomePage.Margin = New System.Windows.Forms.Padding(0)
        Me.LinkLabelHomePage.Name = "LinkLabelHomePage"
        Me.LinkLabelHomePage.Size = New System.Drawing.Size(176, 17)
        Me.LinkLabelHomePage.TabIndex = 10
        Me.LinkLabelHomePage.TabStop = True
        Me.LinkLabelHomePage.Text = "www.sync-home.example"
        '
        'ButtonDonate
        '
        Me.ButtonDonate.BackgroundImage = Global.SyncFolders.My.Resources.Resources.Donate
        Me.ButtonDonate.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.ButtonDonate.Cursor = System.Windows.Forms.Cursors.Hand
        Me.ButtonDonate.FlatAppearance.BorderSize = 0
        Me.ButtonDonate.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonDonate.Location = New System.Drawing.Point(38, 156)
        Me.ButtonDonate.Name = "ButtonDonate"
        Me.ButtonDonate.Size = New System.Drawing.Size(149, 25)
        Me.ButtonDonate.TabIndex = 11
        Me.ButtonDonate.Text = "Donate"
        Me.ButtonDonate.UseVisualStyleBackColor = False
        '
        'AboutForm
        '
        Me.AcceptButton = Me.ButtonClose
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.CancelButton = Me.ButtonClose
        Me.ClientSize = New System.Drawing.Size(315, 189)
        Me.Controls.Add(Me.LabelHeader)
        Me.Controls.Add(Me.ButtonDonate)
        Me.Controls.Add(Me.LinkLabelHomePage)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.LabelHomepage)
        Me.Controls.Add(Me.ButtonClose)
        Me.Controls.Add(Me.HeaderPictureBox)
        Me.Controls.Add(Me.LabelLicense)
        Me.Controls.Add(Me.LabelAuthor)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.LabelFreeware)
        Me.Controls.Add(Me.VersionLabel)
        Me.Controls.Add(Me.LabelVersion)
        Me.Controls.Add(Me.LinkLabelMailAddress)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.LabelEmail)
        Me.Controls.Add(Me.AuthorLabel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AboutForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "About SyncFolders"
        CType(Me.HeaderPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents LabelAuthor As System.Windows.Forms.Label
    Friend WithEvents LabelLicense As System.Windows.Forms.Label
    Friend WithEvents LabelVersion As System.Windows.Forms.Label
    Friend WithEvents AuthorLabel As System.Windows.Forms.Label
    Friend WithEvents LabelFreeware As System.Windows.Forms.Label
    Friend WithEvents VersionLabel As System.Windows.Forms.Label
    Friend WithEvents LinkLabelMailAddress As System.Windows.Forms.LinkLabel
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents LabelEmail As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents HeaderPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents ButtonClose As System.Windows.Forms.Button
    Friend WithEvents LabelHeader As System.Windows.Forms.Label
    Friend WithEvents LabelHomepage As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents LinkLabelHomePage As System.Windows.Forms.LinkLabel
    Friend WithEvents ButtonDonate As System.Windows.Forms.Button
End Class

Imports SyncFolders.General
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class NewVersionForm
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.ButtonShowVersionText = New System.Windows.Forms.Button()
        Me.InformationLabel = New System.Windows.Forms.Label()
        Me.QuestionPictureBox = New System.Windows.Forms.PictureBox()
        Me.ButtonAnswerNo = New System.Windows.Forms.Button()
        Me.ButtonAnswerYes = New System.Windows.Forms.Button()
        Me.QuestionLabel = New System.Windows.Forms.Label()
        Me.LabelHeader = New System.Windows.Forms.Label()
        Me.HeaderPictureBox = New SyncFolders.PictureBoxEnhanced()
        CType(Me.QuestionPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.HeaderPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ButtonShowVersionText
        '
        Me.ButtonShowVersionText.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonShowVersionText.BackColor = System.Drawing.SystemColors.Control
        Me.ButtonShowVersionText.Location = New System.Drawing.Point(314, 101)
        Me.ButtonShowVersionText.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.ButtonShowVersionText.Name = "ButtonShowVersionText"
        Me.ButtonShowVersionText.Size = New System.Drawing.Size(120, 23)
        Me.ButtonShowVersionText.TabIndex = 2
        Me.ButtonShowVersionText.Text = "Change Log..."
        Me.ButtonShowVersionText.UseVisualStyleBackColor = True
        '
        'InformationLabel
        '
        Me.InformationLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.InformationLabel.Location = New System.Drawing.Point(65, 36)
        Me.InformationLabel.Name = "InformationLabel"
        Me.InformationLabel.Size = New System.Drawing.Size(370, 20)
        Me.InformationLabel.TabIndex = 2
        Me.InformationLabel.Text = "A newer version of SyncFolders is available."
        '
        'QuestionPictureBox
        '
        Me.QuestionPictureBox.BackColor = System.Drawing.Color.Transparent
        Me.QuestionPictureBox.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.QuestionPictureBox.Location = New System.Drawing.Point(13, 36)
        Me.QuestionPictureBox.Name = "QuestionPictureBox"
        Me.QuestionPictureBox.Size = New System.Drawing.Size(36, 31)
        Me.QuestionPictureBox.TabIndex = 5
        Me.QuestionPictureBox.TabStop = False
        '
        'ButtonAnswerNo
        '
        Me.ButtonAnswerNo.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonAnswerNo.BackColor = System.Drawing.SystemColors.Control
        Me.ButtonAnswerNo.DialogResult = System.Windows.Forms.DialogResult.No
        Me.ButtonAnswerNo.Location = New System.Drawing.Point(228, 101)
        Me.ButtonAnswerNo.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.ButtonAnswerNo.Name = "ButtonAnswerNo"
        Me.ButtonAnswerNo.Size = New System.Drawing.Size(80, 23)
        Me.ButtonAnswerNo.TabIndex = 1
        Me.ButtonAnswerNo.Text = "No"
        Me.ButtonAnswerNo.UseVisualStyleBackColor = True
        '
        'ButtonAnswerYes
        '
        Me.ButtonAnswerYes.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonAnswerYes.BackColor = System.Drawing.SystemColors.Control
        Me.ButtonAnswerYes.DialogResult = System.Windows.Forms.DialogResult.Yes
        Me.ButtonAnswerYes.Location = New System.Drawing.Point(142, 101)
        Me.ButtonAnswerYes.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.ButtonAnswerYes.Name = "ButtonAnswerYes"
        Me.ButtonAnswerYes.Size = New System.Drawing.Size(80, 23)
        Me.ButtonAnswerYes.TabIndex = 0
        Me.ButtonAnswerYes.Text = "Yes"
        Me.ButtonAnswerYes.UseVisualStyleBackColor = True
        '
        'QuestionLabel
        '
        Me.QuestionLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.QuestionLabel.Location = New System.Drawing.Point(65, 54)
        Me.QuestionLabel.Name = "QuestionLabel"
        Me.QuestionLabel.Size = New System.Drawing.Size(370, 42)
        Me.QuestionLabel.TabIndex = 6
        Me.QuestionLabel.Text = "To close SyncFolders and install the latest version, click Yes. Otherwise, click N" &
    "o."
        Me.QuestionLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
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
        Me.LabelHeader.TabIndex = 13
        Me.LabelHeader.Text = "LabelHeader"
        '
        'HeaderPictureBox
        '
        Me.HeaderPictureBox.BackColor = System.Drawing.Color.Silver
        Me.HeaderPictureBox.BorderColor = System.Drawing.Color.Empty
        Me.HeaderPictureBox.Dock = System.Windows.Forms.DockStyle.Top
        Me.HeaderPictureBox.Location = New System.Drawing.Point(0, 0)
        Me.HeaderPictureBox.Name = "HeaderPictureBox"
        Me.HeaderPictureBox.Size = New System.Drawing.Size(446, 26)
        Me.HeaderPictureBox.TabIndex = 11
        Me.HeaderPictureBox.TabStop = False
        '
        'NewVersionForm
        '
        Me.AcceptButton = Me.ButtonAnswerYes
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.CancelButton = Me.ButtonAnswerNo
        Me.ClientSize = New System.Drawing.Size(446, 132)
        Me.Controls.Add(Me.LabelHeader)
        Me.Controls.Add(Me.HeaderPictureBox)
        Me.Controls.Add(Me.QuestionLabel)
        Me.Controls.Add(Me.ButtonAnswerYes)
        Me.Controls.Add(Me.ButtonAnswerNo)
        Me.Controls.Add(Me.QuestionPictureBox)
        Me.Controls.Add(Me.InformationLabel)
        Me.Controls.Add(Me.ButtonShowVersionText)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "NewVersionForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "New version"
        CType(Me.QuestionPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.HeaderPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents ButtonShowVersionText As Button
    Friend WithEvents InformationLabel As Label
    Friend WithEvents QuestionPictureBox As PictureBox
    Friend WithEvents ButtonAnswerNo As Button
    Friend WithEvents ButtonAnswerYes As Button
    Friend WithEvents QuestionLabel As Label
    Friend WithEvents HeaderPictureBox As PictureBoxEnhanced
    Friend WithEvents LabelHeader As Label
End Class

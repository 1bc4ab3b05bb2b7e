<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RulesColoringForm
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
        Me.CheckBoxUseSyncFoldersColors = New System.Windows.Forms.CheckBox
        Me.ButtonBackgroundColor = New System.Windows.Forms.Button
        Me.ButtonTextColor = New System.Windows.Forms.Button
        Me.LabelExample = New System.Windows.Forms.Label
        Me.OK_Button = New System.Windows.Forms.Button
        Me.Cancel_Button = New System.Windows.Forms.Button
        Me.ColorDialog1 = New System.Windows.Forms.ColorDialog
        Me.SuspendLayout()
        '
        'CheckBoxUseSyncFoldersColors
        '
        Me.CheckBoxUseSyncFoldersColors.AutoSize = True
        Me.CheckBoxUseSyncFoldersColors.Location = New System.Drawing.Point(12, 12)
        Me.CheckBoxUseSyncFoldersColors.Name = "CheckBoxUseSyncFoldersColors"
        Me.CheckBoxUseSyncFoldersColors.Size = New System.Drawing.Size(170, 17)
        Me.CheckBoxUseSyncFoldersColors.TabIndex = 0
        Me.CheckBoxUseSyncFoldersColors.Text = "Use the colors of SyncFolders"
        Me.CheckBoxUseSyncFoldersColors.UseVisualStyleBackColor = True
        '
        'ButtonBackgroundColor
        '
        Me.ButtonBackgroundColor.Image = Global.SyncFolders.My.Resources.Resources.BackgroundColor
        Me.ButtonBackgroundColor.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ButtonBackgroundColor.Location = New System.Drawing.Point(12, 40)
        Me.ButtonBackgroundColor.Name = "ButtonBackgroundColor"
        Me.ButtonBackgroundColor.Size = New System.Drawing.Size(150, 25)
        Me.ButtonBackgroundColor.TabIndex = 1
        Me.ButtonBackgroundColor.Text = "Background Color..."
        Me.ButtonBackgroundColor.UseVisualStyleBackColor = True
        '
        'ButtonTextColor
        '
        Me.ButtonTextColor.Image = Global.SyncFolders.My.Resources.Resources.TextColor
        Me.ButtonTextColor.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ButtonTextColor.Location = New System.Drawing.Point(12, 71)
        Me.ButtonTextColor.Name = "ButtonTextColor"
        Me.ButtonTextColor.Size = New System.Drawing.Size(150, 25)
        Me.ButtonTextColor.TabIndex = 2
        Me.ButtonTextColor.Text = "Text Color..."
        Me.ButtonTextColor.UseVisualStyleBackColor = True
        '
        'LabelExample
        '
        Me.LabelExample.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LabelExample.Location = New System.Drawing.Point(172, 40)
        Me.LabelExample.Name = "LabelExample"
        Me.LabelExample.Size = New System.Drawing.Size(140, 56)
        Me.LabelExample.TabIndex = 3
        Me.LabelExample.Text = "Example"
        Me.LabelExample.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'OK_Button
        '
        Me.OK_Button.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OK_Button.Location = New System.Drawing.Point(146, 110)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(80, 23)
        Me.OK_Button.TabIndex = 4
        Me.OK_Button.Text = "OK"
        Me.OK_Button.UseVisualStyleBackColor = True
        '
        'Cancel_Button
        '
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(232, 110)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(80, 23)
        Me.Cancel_Button.TabIndex = 5
        Me.Cancel_Button.Text = "Cancel"
        Me.Cancel_Button.UseVisualStyleBackColor = True
        '
        'ColorDialog1
        '
        Me.ColorDialog1.FullOpen = True
        '
        'RulesColoringForm
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(324, 145)
        Me.Controls.Add(Me.CheckBoxUseSyncFoldersColors)
        Me.Controls.Add(Me.ButtonBackgroundColor)
        Me.Controls.Add(Me.ButtonTextColor)
        Me.Controls.Add(Me.LabelExample)
        Me.Controls.Add(Me.OK_Button)
        Me.Controls.Add(Me.Cancel_Button)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "RulesColoringForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Colors of the rules"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents CheckBoxUseSyncFoldersColors As System.Windows.Forms.CheckBox
    Friend WithEvents ButtonBackgroundColor As System.Windows.Forms.Button
    Friend WithEvents ButtonTextColor As System.Windows.Forms.Button
    Friend WithEvents LabelExample As System.Windows.Forms.Label
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents ColorDialog1 As System.Windows.Forms.ColorDialog
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FolderFilterForm
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer


    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ComCancel = New System.Windows.Forms.Button
        Me.ComOK = New System.Windows.Forms.Button
        Me.TextBoxIncludeFolders = New System.Windows.Forms.TextBox
        Me.LabelIncludeFolders = New System.Windows.Forms.Label
        Me.LabelExcludeFolders = New System.Windows.Forms.Label
        Me.TextBoxExcludeFolders = New System.Windows.Forms.TextBox
        Me.ComShowTree = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'ComCancel
        '
        Me.ComCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComCancel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ComCancel.BackColor = System.Drawing.SystemColors.Control
        Me.ComCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ComCancel.Location = New System.Drawing.Point(322, 301)
        Me.ComCancel.Name = "ComCancel"
        Me.ComCancel.Size = New System.Drawing.Size(80, 23)
        Me.ComCancel.TabIndex = 7
        Me.ComCancel.Text = "Cancel"
        Me.ComCancel.UseVisualStyleBackColor = True
        '
        'ComOK
        '
        Me.ComOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComOK.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ComOK.BackColor = System.Drawing.SystemColors.Control
        Me.ComOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ComOK.Location = New System.Drawing.Point(236, 301)
        Me.ComOK.Name = "ComOK"
        Me.ComOK.Size = New System.Drawing.Size(80, 23)
        Me.ComOK.TabIndex = 6
        Me.ComOK.Text = "OK"
        Me.ComOK.UseVisualStyleBackColor = True
        '
        'TextBoxIncludeFolders
        '
        Me.TextBoxIncludeFolders.AcceptsReturn = True
        Me.TextBoxIncludeFolders.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.TextBoxIncludeFolders.Location = New System.Drawing.Point(138, 310)
        Me.TextBoxIncludeFolders.Multiline = True
        Me.TextBoxIncludeFolders.Name = "TextBoxIncludeFolders"
        Me.TextBoxIncludeFolders.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBoxIncludeFolders.Size = New System.Drawing.Size(52, 14)
        Me.TextBoxIncludeFolders.TabIndex = 8
        Me.TextBoxIncludeFolders.Visible = False
        Me.TextBoxIncludeFolders.WordWrap = False
        '
        'LabelIncludeFolders
        '
        Me.LabelIncludeFolders.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LabelIncludeFolders.AutoSize = True
        Me.LabelIncludeFolders.Location = New System.Drawing.Point(135, 301)
        Me.LabelIncludeFolders.Name = "LabelIncludeFolders"
        Me.LabelIncludeFolders.Size = New System.Drawing.Size(76, 13)
        Me.LabelIncludeFolders.TabIndex = 25
        Me.LabelIncludeFolders.Text = "IncludeFolders"
        Me.LabelIncludeFolders.Visible = False
        '
        'LabelExcludeFolders
        '
        Me.LabelExcludeFolders.AutoSize = True
        Me.LabelExcludeFolders.Location = New System.Drawing.Point(4, 4)
        Me.LabelExcludeFolders.Name = "LabelExcludeFolders"
        Me.LabelExcludeFolders.Size = New System.Drawing.Size(79, 13)
        Me.LabelExcludeFolders.TabIndex = 26
        Me.LabelExcludeFolders.Text = "ExcludeFolders"
        '
        'TextBoxExcludeFolders
        '
        Me.TextBoxExcludeFolders.AcceptsReturn = True
        Me.TextBoxExcludeFolders.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxExcludeFolders.Location = New System.Drawing.Point(7, 20)
        Me.TextBoxExcludeFolders.Multiline = True
        Me.TextBoxExcludeFolders.Name = "TextBoxExcludeFolders"
        Me.TextBoxExcludeFolders.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBoxExcludeFolders.Size = New System.Drawing.Size(395, 270)
        Me.TextBoxExcludeFolders.TabIndex = 27
        Me.TextBoxExcludeFolders.WordWrap = False
        '
        'ComShowTree
        '
        Me.ComShowTree.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ComShowTree.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ComShowTree.BackColor = System.Drawing.SystemColors.Control
        Me.ComShowTree.Location = New System.Drawing.Point(7, 301)
        Me.ComShowTree.Name = "ComShowTree"
        Me.ComShowTree.Size = New System.Drawing.Size(113, 23)
        Me.ComShowTree.TabIndex = 28
        Me.ComShowTree.Text = "<Folder Tree>"
        Me.ComShowTree.UseVisualStyleBackColor = True
        '
        'FolderFilterForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.ComCancel
        Me.ClientSize = New System.Drawing.Size(409, 330)
        Me.Controls.Add(Me.ComShowTree)
        Me.Controls.Add(Me.TextBoxExcludeFolders)
        Me.Controls.Add(Me.LabelExcludeFolders)
        Me.Controls.Add(Me.LabelIncludeFolders)
        Me.Controls.Add(Me.TextBoxIncludeFolders)
        Me.Controls.Add(Me.ComCancel)
        Me.Controls.Add(Me.ComOK)
        Me.MinimizeBox = False
        Me.Name = "FolderFilterForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "FolderFilterForm"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ComCancel As System.Windows.Forms.Button
    Friend WithEvents ComOK As System.Windows.Forms.Button
    Friend WithEvents TextBoxIncludeFolders As System.Windows.Forms.TextBox
    Friend WithEvents LabelIncludeFolders As System.Windows.Forms.Label
    Friend WithEvents LabelExcludeFolders As System.Windows.Forms.Label
    Friend WithEvents TextBoxExcludeFolders As System.Windows.Forms.TextBox
    Friend WithEvents ComShowTree As System.Windows.Forms.Button
End Class

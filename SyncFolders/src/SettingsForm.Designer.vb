<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SettingsForm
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
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPageGeneral = New System.Windows.Forms.TabPage()
        Me.TabPageLogging = New System.Windows.Forms.TabPage()
        Me.TabPageCopying = New System.Windows.Forms.TabPage()
        Me.LabelLanguage = New System.Windows.Forms.Label()
        Me.ComboBoxLanguage = New System.Windows.Forms.ComboBox()
        Me.CheckBoxCheckForUpdates = New System.Windows.Forms.CheckBox()
        Me.CheckBoxRunAsAdministrator = New System.Windows.Forms.CheckBox()
        Me.CheckBoxAllowMultipleInstances = New System.Windows.Forms.CheckBox()
        Me.CheckBoxQuestionOnSynchronization = New System.Windows.Forms.CheckBox()
        Me.CheckBoxQuestionOnDelete = New System.Windows.Forms.CheckBox()
        Me.CheckBoxShowAlertMessages = New System.Windows.Forms.CheckBox()
        Me.LabelDefaultSaveFolder = New System.Windows.Forms.Label()
        Me.TextBoxDefaultSaveFolder = New System.Windows.Forms.TextBox()
        Me.LabelSoundFileScanFinished = New System.Windows.Forms.Label()
        Me.TextBoxSoundFileScanFinished = New System.Windows.Forms.TextBox()
        Me.LabelSoundFileSynchronizationFinished = New System.Windows.Forms.Label()
        Me.TextBoxSoundFileSynchronizationFinished = New System.Windows.Forms.TextBox()
        Me.CheckBoxLoggingEnabled = New System.Windows.Forms.CheckBox()
        Me.CheckBoxLogDuringScanning = New System.Windows.Forms.CheckBox()
        Me.CheckBoxLogDuringSynchronization = New System.Windows.Forms.CheckBox()
        Me.CheckBoxLogResultsAndErrorsOnly = New System.Windows.Forms.CheckBox()
        Me.LabelMaxLogFileSize = New System.Windows.Forms.Label()
        Me.NumericMaxLogFileSize = New System.Windows.Forms.NumericUpDown()
        Me.LabelAlternativeLogFile = New System.Windows.Forms.Label()
        Me.TextBoxAlternativeLogFile = New System.Windows.Forms.TextBox()
        Me.CheckBoxCopyToTempFileBeforeOverwrite = New System.Windows.Forms.CheckBox()
        Me.CheckBoxCopyFilesWithoutBuffering = New System.Windows.Forms.CheckBox()
        Me.LabelFileCopySpeedLimitation = New System.Windows.Forms.Label()
        Me.NumericFileCopySpeedLimitation = New System.Windows.Forms.NumericUpDown()
        Me.LabelTimeThreshold = New System.Windows.Forms.Label()
        Me.NumericTimeThreshold = New System.Windows.Forms.NumericUpDown()
        Me.ComOK = New System.Windows.Forms.Button()
        Me.ComCancel = New System.Windows.Forms.Button()
        Me.TabControl1.SuspendLayout()
        Me.TabPageGeneral.SuspendLayout()
        Me.TabPageLogging.SuspendLayout()
        Me.TabPageCopying.SuspendLayout()
        CType(Me.NumericMaxLogFileSize, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericFileCopySpeedLimitation, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericTimeThreshold, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.TabPageGeneral)
        Me.TabControl1.Controls.Add(Me.TabPageLogging)
        Me.TabControl1.Controls.Add(Me.TabPageCopying)
        Me.TabControl1.Location = New System.Drawing.Point(8, 8)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(444, 352)
        Me.TabControl1.TabIndex = 0
        '
        'TabPageGeneral
        '
        Me.TabPageGeneral.Controls.Add(Me.LabelLanguage)
        Me.TabPageGeneral.Controls.Add(Me.ComboBoxLanguage)
        Me.TabPageGeneral.Controls.Add(Me.CheckBoxCheckForUpdates)
        Me.TabPageGeneral.Controls.Add(Me.CheckBoxRunAsAdministrator)
        Me.TabPageGeneral.Controls.Add(Me.CheckBoxAllowMultipleInstances)
        Me.TabPageGeneral.Controls.Add(Me.CheckBoxQuestionOnSynchronization)
        Me.TabPageGeneral.Controls.Add(Me.CheckBoxQuestionOnDelete)
        Me.TabPageGeneral.Controls.Add(Me.CheckBoxShowAlertMessages)
        Me.TabPageGeneral.Controls.Add(Me.LabelDefaultSaveFolder)
        Me.TabPageGeneral.Controls.Add(Me.TextBoxDefaultSaveFolder)
        Me.TabPageGeneral.Controls.Add(Me.LabelSoundFileScanFinished)
        Me.TabPageGeneral.Controls.Add(Me.TextBoxSoundFileScanFinished)
        Me.TabPageGeneral.Controls.Add(Me.LabelSoundFileSynchronizationFinished)
        Me.TabPageGeneral.Controls.Add(Me.TextBoxSoundFileSynchronizationFinished)
        Me.TabPageGeneral.Location = New System.Drawing.Point(4, 22)
        Me.TabPageGeneral.Name = "TabPageGeneral"
        Me.TabPageGeneral.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageGeneral.Size = New System.Drawing.Size(436, 326)
        Me.TabPageGeneral.TabIndex = 0
        Me.TabPageGeneral.UseVisualStyleBackColor = True
        '
        'LabelLanguage
        '
        Me.LabelLanguage.AutoSize = True
        Me.LabelLanguage.Location = New System.Drawing.Point(12, 15)
        Me.LabelLanguage.Name = "LabelLanguage"
        Me.LabelLanguage.TabIndex = 0
        '
        'ComboBoxLanguage
        '
        Me.ComboBoxLanguage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxLanguage.FormattingEnabled = True
        Me.ComboBoxLanguage.Items.AddRange(New Object() {"English"})
        Me.ComboBoxLanguage.Location = New System.Drawing.Point(200, 12)
        Me.ComboBoxLanguage.Name = "ComboBoxLanguage"
        Me.ComboBoxLanguage.Size = New System.Drawing.Size(220, 20)
        Me.ComboBoxLanguage.TabIndex = 1
        '
        'CheckBoxCheckForUpdates
        '
        Me.CheckBoxCheckForUpdates.AutoSize = True
        Me.CheckBoxCheckForUpdates.Location = New System.Drawing.Point(12, 42)
        Me.CheckBoxCheckForUpdates.Name = "CheckBoxCheckForUpdates"
        Me.CheckBoxCheckForUpdates.TabIndex = 2
        Me.CheckBoxCheckForUpdates.UseVisualStyleBackColor = True
        '
        'CheckBoxRunAsAdministrator
        '
        Me.CheckBoxRunAsAdministrator.AutoSize = True
        Me.CheckBoxRunAsAdministrator.Location = New System.Drawing.Point(12, 66)
        Me.CheckBoxRunAsAdministrator.Name = "CheckBoxRunAsAdministrator"
        Me.CheckBoxRunAsAdministrator.TabIndex = 3
        Me.CheckBoxRunAsAdministrator.UseVisualStyleBackColor = True
        '
        'CheckBoxAllowMultipleInstances
        '
        Me.CheckBoxAllowMultipleInstances.AutoSize = True
        Me.CheckBoxAllowMultipleInstances.Location = New System.Drawing.Point(12, 90)
        Me.CheckBoxAllowMultipleInstances.Name = "CheckBoxAllowMultipleInstances"
        Me.CheckBoxAllowMultipleInstances.TabIndex = 4
        Me.CheckBoxAllowMultipleInstances.UseVisualStyleBackColor = True
        '
        'CheckBoxQuestionOnSynchronization
        '
        Me.CheckBoxQuestionOnSynchronization.AutoSize = True
        Me.CheckBoxQuestionOnSynchronization.Location = New System.Drawing.Point(12, 114)
        Me.CheckBoxQuestionOnSynchronization.Name = "CheckBoxQuestionOnSynchronization"
        Me.CheckBoxQuestionOnSynchronization.TabIndex = 5
        Me.CheckBoxQuestionOnSynchronization.UseVisualStyleBackColor = True
        '
        'CheckBoxQuestionOnDelete
        '
        Me.CheckBoxQuestionOnDelete.AutoSize = True
        Me.CheckBoxQuestionOnDelete.Location = New System.Drawing.Point(12, 138)
        Me.CheckBoxQuestionOnDelete.Name = "CheckBoxQuestionOnDelete"
        Me.CheckBoxQuestionOnDelete.TabIndex = 6
        Me.CheckBoxQuestionOnDelete.UseVisualStyleBackColor = True
        '
        'CheckBoxShowAlertMessages
        '
        Me.CheckBoxShowAlertMessages.AutoSize = True
        Me.CheckBoxShowAlertMessages.Location = New System.Drawing.Point(12, 162)
        Me.CheckBoxShowAlertMessages.Name = "CheckBoxShowAlertMessages"
        Me.CheckBoxShowAlertMessages.TabIndex = 7
        Me.CheckBoxShowAlertMessages.UseVisualStyleBackColor = True
        '
        'LabelDefaultSaveFolder
        '
        Me.LabelDefaultSaveFolder.AutoSize = True
        Me.LabelDefaultSaveFolder.Location = New System.Drawing.Point(12, 192)
        Me.LabelDefaultSaveFolder.Name = "LabelDefaultSaveFolder"
        Me.LabelDefaultSaveFolder.TabIndex = 8
        '
        'TextBoxDefaultSaveFolder
        '
        Me.TextBoxDefaultSaveFolder.Location = New System.Drawing.Point(12, 208)
        Me.TextBoxDefaultSaveFolder.Name = "TextBoxDefaultSaveFolder"
        Me.TextBoxDefaultSaveFolder.Size = New System.Drawing.Size(408, 20)
        Me.TextBoxDefaultSaveFolder.TabIndex = 9
        '
        'LabelSoundFileScanFinished
        '
        Me.LabelSoundFileScanFinished.AutoSize = True
        Me.LabelSoundFileScanFinished.Location = New System.Drawing.Point(12, 236)
        Me.LabelSoundFileScanFinished.Name = "LabelSoundFileScanFinished"
        Me.LabelSoundFileScanFinished.TabIndex = 10
        '
        'TextBoxSoundFileScanFinished
        '
        Me.TextBoxSoundFileScanFinished.Location = New System.Drawing.Point(12, 252)
        Me.TextBoxSoundFileScanFinished.Name = "TextBoxSoundFileScanFinished"
        Me.TextBoxSoundFileScanFinished.Size = New System.Drawing.Size(408, 20)
        Me.TextBoxSoundFileScanFinished.TabIndex = 11
        '
        'LabelSoundFileSynchronizationFinished
        '
        Me.LabelSoundFileSynchronizationFinished.AutoSize = True
        Me.LabelSoundFileSynchronizationFinished.Location = New System.Drawing.Point(12, 280)
        Me.LabelSoundFileSynchronizationFinished.Name = "LabelSoundFileSynchronizationFinished"
        Me.LabelSoundFileSynchronizationFinished.TabIndex = 12
        '
        'TextBoxSoundFileSynchronizationFinished
        '
        Me.TextBoxSoundFileSynchronizationFinished.Location = New System.Drawing.Point(12, 296)
        Me.TextBoxSoundFileSynchronizationFinished.Name = "TextBoxSoundFileSynchronizationFinished"
        Me.TextBoxSoundFileSynchronizationFinished.Size = New System.Drawing.Size(408, 20)
        Me.TextBoxSoundFileSynchronizationFinished.TabIndex = 13
        '
        'TabPageLogging
        '
        Me.TabPageLogging.Controls.Add(Me.CheckBoxLoggingEnabled)
        Me.TabPageLogging.Controls.Add(Me.CheckBoxLogDuringScanning)
        Me.TabPageLogging.Controls.Add(Me.CheckBoxLogDuringSynchronization)
        Me.TabPageLogging.Controls.Add(Me.CheckBoxLogResultsAndErrorsOnly)
        Me.TabPageLogging.Controls.Add(Me.LabelMaxLogFileSize)
        Me.TabPageLogging.Controls.Add(Me.NumericMaxLogFileSize)
        Me.TabPageLogging.Controls.Add(Me.LabelAlternativeLogFile)
        Me.TabPageLogging.Controls.Add(Me.TextBoxAlternativeLogFile)
        Me.TabPageLogging.Location = New System.Drawing.Point(4, 22)
        Me.TabPageLogging.Name = "TabPageLogging"
        Me.TabPageLogging.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageLogging.Size = New System.Drawing.Size(436, 326)
        Me.TabPageLogging.TabIndex = 1
        Me.TabPageLogging.UseVisualStyleBackColor = True
        '
        'CheckBoxLoggingEnabled
        '
        Me.CheckBoxLoggingEnabled.AutoSize = True
        Me.CheckBoxLoggingEnabled.Location = New System.Drawing.Point(12, 12)
        Me.CheckBoxLoggingEnabled.Name = "CheckBoxLoggingEnabled"
        Me.CheckBoxLoggingEnabled.TabIndex = 0
        Me.CheckBoxLoggingEnabled.UseVisualStyleBackColor = True
        '
        'CheckBoxLogDuringScanning
        '
        Me.CheckBoxLogDuringScanning.AutoSize = True
        Me.CheckBoxLogDuringScanning.Location = New System.Drawing.Point(12, 36)
        Me.CheckBoxLogDuringScanning.Name = "CheckBoxLogDuringScanning"
        Me.CheckBoxLogDuringScanning.TabIndex = 1
        Me.CheckBoxLogDuringScanning.UseVisualStyleBackColor = True
        '
        'CheckBoxLogDuringSynchronization
        '
        Me.CheckBoxLogDuringSynchronization.AutoSize = True
        Me.CheckBoxLogDuringSynchronization.Location = New System.Drawing.Point(12, 60)
        Me.CheckBoxLogDuringSynchronization.Name = "CheckBoxLogDuringSynchronization"
        Me.CheckBoxLogDuringSynchronization.TabIndex = 2
        Me.CheckBoxLogDuringSynchronization.UseVisualStyleBackColor = True
        '
        'CheckBoxLogResultsAndErrorsOnly
        '
        Me.CheckBoxLogResultsAndErrorsOnly.AutoSize = True
        Me.CheckBoxLogResultsAndErrorsOnly.Location = New System.Drawing.Point(12, 84)
        Me.CheckBoxLogResultsAndErrorsOnly.Name = "CheckBoxLogResultsAndErrorsOnly"
        Me.CheckBoxLogResultsAndErrorsOnly.TabIndex = 3
        Me.CheckBoxLogResultsAndErrorsOnly.UseVisualStyleBackColor = True
        '
        'LabelMaxLogFileSize
        '
        Me.LabelMaxLogFileSize.AutoSize = True
        Me.LabelMaxLogFileSize.Location = New System.Drawing.Point(12, 117)
        Me.LabelMaxLogFileSize.Name = "LabelMaxLogFileSize"
        Me.LabelMaxLogFileSize.TabIndex = 4
        '
        'NumericMaxLogFileSize
        '
        Me.NumericMaxLogFileSize.Location = New System.Drawing.Point(340, 114)
        Me.NumericMaxLogFileSize.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.NumericMaxLogFileSize.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericMaxLogFileSize.Name = "NumericMaxLogFileSize"
        Me.NumericMaxLogFileSize.Size = New System.Drawing.Size(80, 20)
        Me.NumericMaxLogFileSize.TabIndex = 5
        '
        'LabelAlternativeLogFile
        '
        Me.LabelAlternativeLogFile.AutoSize = True
        Me.LabelAlternativeLogFile.Location = New System.Drawing.Point(12, 146)
        Me.LabelAlternativeLogFile.Name = "LabelAlternativeLogFile"
        Me.LabelAlternativeLogFile.TabIndex = 6
        '
        'TextBoxAlternativeLogFile
        '
        Me.TextBoxAlternativeLogFile.Location = New System.Drawing.Point(12, 162)
        Me.TextBoxAlternativeLogFile.Name = "TextBoxAlternativeLogFile"
        Me.TextBoxAlternativeLogFile.Size = New System.Drawing.Size(408, 20)
        Me.TextBoxAlternativeLogFile.TabIndex = 7
        '
        'TabPageCopying
        '
        Me.TabPageCopying.Controls.Add(Me.CheckBoxCopyToTempFileBeforeOverwrite)
        Me.TabPageCopying.Controls.Add(Me.CheckBoxCopyFilesWithoutBuffering)
        Me.TabPageCopying.Controls.Add(Me.LabelFileCopySpeedLimitation)
        Me.TabPageCopying.Controls.Add(Me.NumericFileCopySpeedLimitation)
        Me.TabPageCopying.Controls.Add(Me.LabelTimeThreshold)
        Me.TabPageCopying.Controls.Add(Me.NumericTimeThreshold)
        Me.TabPageCopying.Location = New System.Drawing.Point(4, 22)
        Me.TabPageCopying.Name = "TabPageCopying"
        Me.TabPageCopying.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageCopying.Size = New System.Drawing.Size(436, 326)
        Me.TabPageCopying.TabIndex = 2
        Me.TabPageCopying.UseVisualStyleBackColor = True
        '
        'CheckBoxCopyToTempFileBeforeOverwrite
        '
        Me.CheckBoxCopyToTempFileBeforeOverwrite.AutoSize = True
        Me.CheckBoxCopyToTempFileBeforeOverwrite.Location = New System.Drawing.Point(12, 12)
        Me.CheckBoxCopyToTempFileBeforeOverwrite.Name = "CheckBoxCopyToTempFileBeforeOverwrite"
        Me.CheckBoxCopyToTempFileBeforeOverwrite.TabIndex = 0
        Me.CheckBoxCopyToTempFileBeforeOverwrite.UseVisualStyleBackColor = True
        '
        'CheckBoxCopyFilesWithoutBuffering
        '
        Me.CheckBoxCopyFilesWithoutBuffering.AutoSize = True
        Me.CheckBoxCopyFilesWithoutBuffering.Location = New System.Drawing.Point(12, 36)
        Me.CheckBoxCopyFilesWithoutBuffering.Name = "CheckBoxCopyFilesWithoutBuffering"
        Me.CheckBoxCopyFilesWithoutBuffering.TabIndex = 1
        Me.CheckBoxCopyFilesWithoutBuffering.UseVisualStyleBackColor = True
        '
        'LabelFileCopySpeedLimitation
        '
        Me.LabelFileCopySpeedLimitation.AutoSize = True
        Me.LabelFileCopySpeedLimitation.Location = New System.Drawing.Point(12, 69)
        Me.LabelFileCopySpeedLimitation.Name = "LabelFileCopySpeedLimitation"
        Me.LabelFileCopySpeedLimitation.TabIndex = 2
        '
        'NumericFileCopySpeedLimitation
        '
        Me.NumericFileCopySpeedLimitation.Location = New System.Drawing.Point(340, 66)
        Me.NumericFileCopySpeedLimitation.Maximum = New Decimal(New Integer() {99, 0, 0, 0})
        Me.NumericFileCopySpeedLimitation.Name = "NumericFileCopySpeedLimitation"
        Me.NumericFileCopySpeedLimitation.Size = New System.Drawing.Size(80, 20)
        Me.NumericFileCopySpeedLimitation.TabIndex = 3
        '
        'LabelTimeThreshold
        '
        Me.LabelTimeThreshold.AutoSize = True
        Me.LabelTimeThreshold.Location = New System.Drawing.Point(12, 97)
        Me.LabelTimeThreshold.Name = "LabelTimeThreshold"
        Me.LabelTimeThreshold.TabIndex = 4
        '
        'NumericTimeThreshold
        '
        Me.NumericTimeThreshold.Location = New System.Drawing.Point(340, 94)
        Me.NumericTimeThreshold.Maximum = New Decimal(New Integer() {3600, 0, 0, 0})
        Me.NumericTimeThreshold.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericTimeThreshold.Name = "NumericTimeThreshold"
        Me.NumericTimeThreshold.Size = New System.Drawing.Size(80, 20)
        Me.NumericTimeThreshold.TabIndex = 5
        '
        'ComOK
        '
        Me.ComOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ComOK.Location = New System.Drawing.Point(292, 368)
        Me.ComOK.Name = "ComOK"
        Me.ComOK.Size = New System.Drawing.Size(75, 23)
        Me.ComOK.TabIndex = 1
        Me.ComOK.Text = "OK"
        Me.ComOK.UseVisualStyleBackColor = True
        '
        'ComCancel
        '
        Me.ComCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ComCancel.Location = New System.Drawing.Point(372, 368)
        Me.ComCancel.Name = "ComCancel"
        Me.ComCancel.Size = New System.Drawing.Size(75, 23)
        Me.ComCancel.TabIndex = 2
        Me.ComCancel.Text = "Cancel"
        Me.ComCancel.UseVisualStyleBackColor = True
        '
        'SettingsForm
        '
        Me.AcceptButton = Me.ComOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.ComCancel
        Me.ClientSize = New System.Drawing.Size(460, 400)
        Me.Controls.Add(Me.ComCancel)
        Me.Controls.Add(Me.ComOK)
        Me.Controls.Add(Me.TabControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SettingsForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Settings"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPageGeneral.ResumeLayout(False)
        Me.TabPageGeneral.PerformLayout()
        Me.TabPageLogging.ResumeLayout(False)
        Me.TabPageLogging.PerformLayout()
        Me.TabPageCopying.ResumeLayout(False)
        Me.TabPageCopying.PerformLayout()
        CType(Me.NumericMaxLogFileSize, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericFileCopySpeedLimitation, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericTimeThreshold, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPageGeneral As System.Windows.Forms.TabPage
    Friend WithEvents TabPageLogging As System.Windows.Forms.TabPage
    Friend WithEvents TabPageCopying As System.Windows.Forms.TabPage
    Friend WithEvents LabelLanguage As System.Windows.Forms.Label
    Friend WithEvents ComboBoxLanguage As System.Windows.Forms.ComboBox
    Friend WithEvents CheckBoxCheckForUpdates As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxRunAsAdministrator As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxAllowMultipleInstances As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxQuestionOnSynchronization As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxQuestionOnDelete As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxShowAlertMessages As System.Windows.Forms.CheckBox
    Friend WithEvents LabelDefaultSaveFolder As System.Windows.Forms.Label
    Friend WithEvents TextBoxDefaultSaveFolder As System.Windows.Forms.TextBox
    Friend WithEvents LabelSoundFileScanFinished As System.Windows.Forms.Label
    Friend WithEvents TextBoxSoundFileScanFinished As System.Windows.Forms.TextBox
    Friend WithEvents LabelSoundFileSynchronizationFinished As System.Windows.Forms.Label
    Friend WithEvents TextBoxSoundFileSynchronizationFinished As System.Windows.Forms.TextBox
    Friend WithEvents CheckBoxLoggingEnabled As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxLogDuringScanning As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxLogDuringSynchronization As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxLogResultsAndErrorsOnly As System.Windows.Forms.CheckBox
    Friend WithEvents LabelMaxLogFileSize As System.Windows.Forms.Label
    Friend WithEvents NumericMaxLogFileSize As System.Windows.Forms.NumericUpDown
    Friend WithEvents LabelAlternativeLogFile As System.Windows.Forms.Label
    Friend WithEvents TextBoxAlternativeLogFile As System.Windows.Forms.TextBox
    Friend WithEvents CheckBoxCopyToTempFileBeforeOverwrite As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxCopyFilesWithoutBuffering As System.Windows.Forms.CheckBox
    Friend WithEvents LabelFileCopySpeedLimitation As System.Windows.Forms.Label
    Friend WithEvents NumericFileCopySpeedLimitation As System.Windows.Forms.NumericUpDown
    Friend WithEvents LabelTimeThreshold As System.Windows.Forms.Label
    Friend WithEvents NumericTimeThreshold As System.Windows.Forms.NumericUpDown
    Friend WithEvents ComOK As System.Windows.Forms.Button
    Friend WithEvents ComCancel As System.Windows.Forms.Button
End Class

''' <summary>
''' The settings dialog: shows the options a user sets, takes them on OK and saves them in the
''' options file.
''' </summary>
Public Class SettingsForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' True after OK when another language was chosen.
    ''' </summary>
    Friend LanguageHasChanged As Boolean = False

    ''' <summary>
    ''' The one instance is shown again and again, so the options are filled in at every showing.
    ''' </summary>
    Private Sub SettingsForm_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged

        ' VisibleChanged also fires when the dialog is hidden. Returning early then means the
        ' fields are refilled only when the dialog is shown.
        If Not Me.Visible Then Exit Sub
        ' This is reset at each showing. A showing that ends with Cancel then reports no language
        ' change, even if an earlier OK had set it.
        LanguageHasChanged = False
        Me.Icon = MainForm.Icon
        ' The texts are set before the values are filled in. They are set again at each showing,
        ' so the captions follow the resource table.
        SetLanguageDependentData()

        With pCurrentOptions
            ' IndexOf gives -1 when the saved language is not among the items, for example an
            ' empty or hand-edited value. Math.Max then selects the first item.
            ComboBoxLanguage.SelectedIndex = Math.Max(0, ComboBoxLanguage.Items.IndexOf(.Language))
            CheckBoxCheckForUpdates.Checked = .CheckForUpdatesAutomatically
            CheckBoxRunAsAdministrator.Checked = .RunAsAdministrator
            CheckBoxAllowMultipleInstances.Checked = .AllowMultipleInstances
            ' QuestionOnSynchronization and ShowAlertMessages show as checked for any value except
            ' 0. QuestionOnDelete in the next line shows as checked only for exactly 1. OK writes
            ' all three back as 0 or 1.
            CheckBoxQuestionOnSynchronization.Checked = (.QuestionOnSynchronization <> 0)
            CheckBoxQuestionOnDelete.Checked = (.QuestionOnDelete = 1)
            CheckBoxShowAlertMessages.Checked = (.ShowAlertMessages <> 0)
            TextBoxDefaultSaveFolder.Text = .DefaultSaveFolder
            TextBoxSoundFileScanFinished.Text = .SoundFileScanFinished
            TextBoxSoundFileSynchronizationFinished.Text = .SoundFileSynchronizationFinished
            ' A logging box is checked only for ActiveStatus.Enabled; any other stored value shows
            ' unchecked. OK then saves that value as Disabled.
            CheckBoxLoggingEnabled.Checked = (.LoggingEnabled = ActiveStatus.Enabled)
            CheckBoxLogDuringScanning.Checked = (.LogDuringScanning = ActiveStatus.Enabled)
            CheckBoxLogDuringSynchronization.Checked = (.LogDuringSynchronization = ActiveStatus.Enabled)
            CheckBoxLogResultsAndErrorsOnly.Checked = (.LogResultsAndErrorsOnly = ActiveStatus.Enabled)
            ' The numeric values go through SetNumericValue, because setting a NumericUpDown
            ' outside its Minimum..Maximum raises an exception.
            SetNumericValue(NumericMaxLogFileSize, .MaxLogFileSize)
            TextBoxAlternativeLogFile.Text = .FullFileNameAlternativeLogFile
            CheckBoxCopyToTempFileBeforeOverwrite.Checked = .CopyToTempFileBeforeOverwrite
            CheckBoxCopyFilesWithoutBuffering.Checked = .CopyFilesWithoutBuffering
            SetNumericValue(NumericFileCopySpeedLimitation, .FileCopySpeedLimitation)
            SetNumericValue(NumericTimeThreshold, .TimeThreshold)
        End With
    End Sub

    ''' <summary>
    ''' Every caption comes from GetResourceString. Labels get a trailing colon, but check boxes and
    ''' buttons do not. A key missing from the table shows as "[key]" in the dialog.
    ''' </summary>
    Private Sub SetLanguageDependentData()

        Me.Text = GetResourceString("LabelSettings")
        TabPageGeneral.Text = GetResourceString("LabelGeneral")
        TabPageLogging.Text = GetResourceString("LabelLogging")
        TabPageCopying.Text = GetResourceString("LabelCopying")
        LabelLanguage.Text = GetResourceString("LabelLanguage") & ":"
        CheckBoxCheckForUpdates.Text = GetResourceString("LabelCheckForUpdatesAutomatically")
        CheckBoxRunAsAdministrator.Text = GetResourceString("LabelRunAsAdministrator")
        CheckBoxAllowMultipleInstances.Text = GetResourceString("LabelAllowMultipleInstances")
        CheckBoxQuestionOnSynchronization.Text = GetResourceString("LabelQuestionOnSynchronization")
        CheckBoxQuestionOnDelete.Text = GetResourceString("LabelQuestionOnDelete")
        CheckBoxShowAlertMessages.Text = GetResourceString("LabelShowAlertMessages")
        LabelDefaultSaveFolder.Text = GetResourceString("LabelDefaultSaveFolder") & ":"
        LabelSoundFileScanFinished.Text = GetResourceString("LabelSoundFileScanFinished") & ":"
        LabelSoundFileSynchronizationFinished.Text = GetResourceString("LabelSoundFileSynchronizationFinished") & ":"
        CheckBoxLoggingEnabled.Text = GetResourceString("LabelLoggingEnabled")
        CheckBoxLogDuringScanning.Text = GetResourceString("LabelLogDuringScanning")
        CheckBoxLogDuringSynchronization.Text = GetResourceString("LabelLogDuringSynchronization")
        CheckBoxLogResultsAndErrorsOnly.Text = GetResourceString("LabelLogResultsAndErrorsOnly")
        LabelMaxLogFileSize.Text = GetResourceString("LabelMaxLogFileSize") & ":"
        LabelAlternativeLogFile.Text = GetResourceString("LabelAlternativeLogFile") & ":"
        CheckBoxCopyToTempFileBeforeOverwrite.Text = GetResourceString("LabelCopyToTempFileBeforeOverwrite")
        CheckBoxCopyFilesWithoutBuffering.Text = GetResourceString("LabelCopyFilesWithoutBuffering")
        LabelFileCopySpeedLimitation.Text = GetResourceString("LabelFileCopySpeedLimitation") & ":"
        LabelTimeThreshold.Text = GetResourceString("LabelTimeThreshold") & ":"
        ComOK.Text = GetResourceString("LabelOK")
        ComCancel.Text = GetResourceString("LabelCancel")
    End Sub

    ''' <summary>
    ''' A value out of the control's range (from a hand-edited file) is set to the nearest limit.
    ''' </summary>
    Private Sub SetNumericValue(ByVal Control As NumericUpDown, ByVal Value As Int32)
        ' The value is clamped from below and then from above. With Minimum 0 and Maximum 100, a
        ' value of 250 gives Max(250, 0) = 250 and then Min(250, 100) = 100. A value of -5 gives
        ' 0.
        Control.Value = Math.Min(Math.Max(Value, Control.Minimum), Control.Maximum)
    End Sub

    ''' <summary>
    ''' ComOK's DialogResult closes the dialog after this.
    ''' </summary>
    Private Sub ComOK_Click(sender As Object, e As EventArgs) Handles ComOK.Click

        Dim ErrorMessage As String = ""
        With pCurrentOptions
            ' The comparison must come before the next line overwrites .Language. Otherwise it
            ' would always find the two values equal.
            LanguageHasChanged = (CStr(ComboBoxLanguage.SelectedItem) <> .Language)
            .Language = CStr(ComboBoxLanguage.SelectedItem)
            .CheckForUpdatesAutomatically = CheckBoxCheckForUpdates.Checked
            .RunAsAdministrator = CheckBoxRunAsAdministrator.Checked
            .AllowMultipleInstances = CheckBoxAllowMultipleInstances.Checked
            ' The three question options are stored as integers, so each check box maps to 1 or 0.
            .QuestionOnSynchronization = If(CheckBoxQuestionOnSynchronization.Checked, 1, 0)
            .QuestionOnDelete = If(CheckBoxQuestionOnDelete.Checked, 1, 0)
            .ShowAlertMessages = If(CheckBoxShowAlertMessages.Checked, 1, 0)
            .DefaultSaveFolder = TextBoxDefaultSaveFolder.Text
            .SoundFileScanFinished = TextBoxSoundFileScanFinished.Text
            .SoundFileSynchronizationFinished = TextBoxSoundFileSynchronizationFinished.Text
            .LoggingEnabled = If(CheckBoxLoggingEnabled.Checked, ActiveStatus.Enabled, ActiveStatus.Disabled)
            .LogDuringScanning = If(CheckBoxLogDuringScanning.Checked, ActiveStatus.Enabled, ActiveStatus.Disabled)
            .LogDuringSynchronization = If(CheckBoxLogDuringSynchronization.Checked, ActiveStatus.Enabled, ActiveStatus.Disabled)
            .LogResultsAndErrorsOnly = If(CheckBoxLogResultsAndErrorsOnly.Checked, ActiveStatus.Enabled, ActiveStatus.Disabled)
            ' The control values are Decimal and are already within the control's range, so CInt
            ' converts them to the Int32 the options hold.
            .MaxLogFileSize = CInt(NumericMaxLogFileSize.Value)
            .FullFileNameAlternativeLogFile = TextBoxAlternativeLogFile.Text
            .CopyToTempFileBeforeOverwrite = CheckBoxCopyToTempFileBeforeOverwrite.Checked
            .CopyFilesWithoutBuffering = CheckBoxCopyFilesWithoutBuffering.Checked
            .FileCopySpeedLimitation = CInt(NumericFileCopySpeedLimitation.Value)
            .TimeThreshold = CInt(NumericTimeThreshold.Value)
        End With
        ' pCurrentOptions already holds the new values before saving. If the save fails, the
        ' message is shown, but the changed options stay in memory for the rest of the session.
        If Not SaveOptions(pFileNameSyncOptions, pCurrentOptions, ErrorMessage) Then
            MessageBoxEx.MsgBoxEx(ErrorMessage, MsgBoxStyle.Exclamation)
        End If
    End Sub

End Class

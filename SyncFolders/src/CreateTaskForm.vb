' Provides a dialog that creates a new Windows scheduled task, or edits an existing one, whose
' single action runs this program on a rules file with /background /synchronize. On load it opens
' a TaskService and either builds a new TaskDefinition or loads the named task's definition. It
' then lists that definition's triggers in a combobox whose items match the trigger collection
' index for index. Selecting a trigger copies it into the trigger fields, and leaving the trigger
' group box writes the fields back as a rebuilt trigger. OK registers the definition and leaves
' the result in CreatedOrSavedTask.
Imports Microsoft.Win32.TaskScheduler
Imports SyncFolders.General.GeneralLibrary

Public Class CreateTaskForm

  ''' <summary>
  ''' Chosen by the caller through StartUpType before the form loads; the Load handler branches on
  ''' it and does nothing for other values.
  ''' </summary>
  Public Enum START_UP_TYPE
    EditTask
    CreateTask
  End Enum

  ''' <summary>
  ''' Read only in the Load handler, so it must be assigned before the form is shown.
  ''' </summary>
  Private mStartUpType As START_UP_TYPE

  ' To allow changing the Scheduled Tasks properties in the windows dialog
  ' Setting mAllowedToChangeFileName to False will prevent enabling RulesFileName, LinkLabelRulesFile
  Private mAllowedToChangeFileName As Boolean = True

  ' When the form is finished this variable indicates success or failure
  ' If CreatedOrSavedTask Is Nothing then the creation or save failed
  Friend CreatedOrSavedTask As Task = Nothing

  ''' <summary>
  ''' The in-memory definition that every trigger method reads and edits. It is only written to the
  ''' scheduler when OK registers it, so Cancel discards all edits.
  ''' </summary>
  Private CurrentTaskDefinition As TaskDefinition
  ''' <summary>
  ''' Opened in the Load handler; if that fails the form closes before this field or
  ''' CurrentTaskDefinition is set.
  ''' </summary>
  Private CurrentTaskService As TaskService

  ''' <summary>
  ''' Read by EnableAndDisableFields, which runs when the form is shown and on trigger changes, so a
  ''' change after that takes effect at the next call.
  ''' </summary>
  Public Property AllowedToChangeFileName() As Boolean
    Get
      Return mAllowedToChangeFileName
    End Get
    Set(ByVal value As Boolean)
      mAllowedToChangeFileName = value
    End Set
  End Property

  Public Property StartUpType() As START_UP_TYPE
    Get
      Return mStartUpType
    End Get
    Set(ByVal value As START_UP_TYPE)
      mStartUpType = value
    End Set
  End Property

  ''' <summary>
  ''' Applies the translated texts and only then calls the layout routine, because the positions it
  ''' computes depend on the widths of these texts.
  ''' </summary>
  Private Sub SetLanguageDependentData()
    Me.Text = GetResourceString("LabelScheduledSyncTask", Nothing, Nothing, Nothing)

    LabelName.Text = GetResourceString("LabelName", Nothing, Nothing, Nothing)
    LabelDescription.Text = GetResourceString("LabelDescription", Nothing, Nothing, Nothing)
    LinkLabelRulesFile.Text = GetResourceString("LabelRulesFile", Nothing, Nothing, Nothing)
    TaskEnabled.Text = GetResourceString("LabelTaskIsEnabled", Nothing, Nothing, Nothing)
    RunWithHighestPrivileges.Text = GetResourceString("LabelRunWithHighestPrivileges", Nothing, Nothing, Nothing)

    ' The spaces on each side widen the tab header; the Triggers tab gets the same padding in
    ' ShowLabelOfTriggerTab.
    TabControl1.TabPages(0).Text = "  " & GetResourceString("LabelGeneral", Nothing, Nothing, Nothing) & "  "

    GroupBoxGeneral.Text = GetResourceString("LabelGeneral", Nothing, Nothing, Nothing)
    GroupBoxRunTimes.Text = GetResourceString("LabelRunTimes", Nothing, Nothing, Nothing)
    LabelLastRunTime.Text = GetResourceString("LabelLastRunTime", Nothing, Nothing, Nothing)
    LabelNextRunTime.Text = GetResourceString("LabelNextRunTime", Nothing, Nothing, Nothing)
    ' The Triggers tab text includes the current trigger count, so it is built by the same routine
    ' that AddNewTrigger and the delete handler call.
    ShowLabelOfTriggerTab()

    GroupBoxTriggerSettings.Text = GetResourceString("LabelSettings", Nothing, Nothing, Nothing)

    ButtonAddTrigger.Text = GetResourceString("LabelAdd", Nothing, Nothing, Nothing)
    ButtonDeleteTrigger.Text = GetResourceString("LabelDelete", Nothing, Nothing, Nothing)
    LabelDelayTaskForMinutes.Text = GetResourceString("LabelDelayTaskForMinutes", Nothing, Nothing, Nothing)

    StartAtLogon.Text = GetResourceString("LabelStartAtLogon", Nothing, Nothing, Nothing)
    StartDaily.Text = GetResourceString("LabelStartDaily", Nothing, Nothing, Nothing)
    StartWeekly.Text = GetResourceString("LabelStartWeekly", Nothing, Nothing, Nothing)
    LabelRecurEveryDay.Text = GetResourceString("LabelRecurEvery", Nothing, Nothing, Nothing)
    LabelRecurEveryWeek.Text = GetResourceString("LabelRecurEvery", Nothing, Nothing, Nothing)
    LabelDays.Text = GetResourceString("LabelDays", Nothing, Nothing, Nothing)
    LabelWeeksOn.Text = GetResourceString("LabelWeeksOn", Nothing, Nothing, Nothing)
    Sunday.Text = GetResourceString("LabelSunday", Nothing, Nothing, Nothing)
    Monday.Text = GetResourceString("LabelMonday", Nothing, Nothing, Nothing)
    Tuesday.Text = GetResourceString("LabelTuesday", Nothing, Nothing, Nothing)
    Wednesday.Text = GetResourceString("LabelWednesday", Nothing, Nothing, Nothing)
    Thursday.Text = GetResourceString("LabelThursday", Nothing, Nothing, Nothing)
    Friday.Text = GetResourceString("LabelFriday", Nothing, Nothing, Nothing)
    Saturday.Text = GetResourceString("LabelSaturday", Nothing, Nothing, Nothing)
    LabelDelayTaskFor.Text = GetResourceString("LabelDelayTaskFor", Nothing, Nothing, Nothing)
    LabelStartTime.Text = GetResourceString("LabelStartTime", Nothing, Nothing, Nothing)
    TriggerEnabled.Text = GetResourceString("LabelTriggerIsEnabled", Nothing, Nothing, Nothing)

    OKButton.Text = GetResourceString("LabelOK", Nothing, Nothing, Nothing)
    Cancel_Button.Text = GetResourceString("LabelCancel", Nothing, Nothing, Nothing)

    RepeatTask.Text = GetResourceString("LabelRepeatTask1", Nothing, Nothing, Nothing)
    LabelRepeatTask2.Text = GetResourceString("LabelRepeatTask2", Nothing, Nothing, Nothing)
    StopAtDurationEnd.Text = GetResourceString("LabelStopAtDurationEnd", Nothing, Nothing, Nothing)

    ' The combobox items are indexed by EnumTimeTypes values, so the designer must already hold at
    ' least as many items as the highest of these indexes. The conversion routines rely on the
    ' same index-to-unit mapping.
    RepeatDurationTimeType.Items.Item(EnumTimeTypes.Minutes) = GetResourceString("LabelRepeatDurationTimeTypeMinutes", Nothing, Nothing, Nothing)
    RepeatDurationTimeType.Items.Item(EnumTimeTypes.Hours) = GetResourceString("LabelRepeatDurationTimeTypeHours", Nothing, Nothing, Nothing)
    RepeatDurationTimeType.Items.Item(EnumTimeTypes.Days) = GetResourceString("LabelRepeatDurationTimeTypeDays", Nothing, Nothing, Nothing)

    SetFieldsOnRightPositionDependenOnLabelLength()
  End Sub

  ''' <summary>
  ''' Lays out the controls as columns that start after the longest translated label, so that no
  ''' label overlaps its field in any language.
  ''' </summary>
  Private Sub SetFieldsOnRightPositionDependenOnLabelLength()
    Dim LeftPositionOfAllOtherGroupBoxControls As Integer

    ' Set General tab fields
    LeftPositionOfAllOtherGroupBoxControls = GetEndPositionOfLongestControlInGroup(GroupBoxGeneral, LabelName, False)

    ' A result of zero or less leaves the designer positions untouched. Otherwise the fields start
    ' 25 pixels after the longest label, and the three text fields stretch to 8 pixels short of
    ' the group box's right edge.
    If LeftPositionOfAllOtherGroupBoxControls > 0 Then

      LeftPositionOfAllOtherGroupBoxControls += 25

      TaskName.Left = LeftPositionOfAllOtherGroupBoxControls
      TaskDescription.Left = LeftPositionOfAllOtherGroupBoxControls
      RulesFileName.Left = LeftPositionOfAllOtherGroupBoxControls
      TaskEnabled.Left = LeftPositionOfAllOtherGroupBoxControls
      RunWithHighestPrivileges.Left = LeftPositionOfAllOtherGroupBoxControls

      TaskName.Width = GroupBoxGeneral.Width - TaskName.Left - 8
      TaskDescription.Width = TaskName.Width
      RulesFileName.Width = TaskName.Width

    End If

    ' Set Last and Next run time fields
    LeftPositionOfAllOtherGroupBoxControls = GetEndPositionOfLongestControlInGroup(GroupBoxRunTimes, LabelLastRunTime, False)
    ' Applies the same 25-pixel gap to the last and next run time boxes.
    If LeftPositionOfAllOtherGroupBoxControls > 0 Then
      LeftPositionOfAllOtherGroupBoxControls += 25
      TextBoxLastRunTime.Left = LeftPositionOfAllOtherGroupBoxControls
      TextBoxNextRunTime.Left = LeftPositionOfAllOtherGroupBoxControls
    End If

    ' Set Radio buttons
    Dim EndOfLongestRadioButton As Integer

    ' Builds a three-column layout from left to right: the radio buttons, then their
    ' "delay"/"recur every" labels, then the numeric fields, each column starting 2 pixels after
    ' the widest item to its left.
    EndOfLongestRadioButton = CInt(Max(StartAtLogon.Right, StartDaily.Right))
    EndOfLongestRadioButton = CInt(Max(EndOfLongestRadioButton, StartWeekly.Right))

    ' On XP the delay controls are hidden by the Load handler, so they take no part in the column
    ' widths and are not moved.
    If Not WindowsXPOrLower() Then
      LabelDelayTaskFor.Location = New Point(EndOfLongestRadioButton + 2, LabelDelayTaskFor.Location.Y)
      LabelRecurEveryDay.Location = New Point(EndOfLongestRadioButton + 2, LabelRecurEveryDay.Location.Y)
      LabelRecurEveryWeek.Location = New Point(EndOfLongestRadioButton + 2, LabelRecurEveryWeek.Location.Y)

      EndOfLongestRadioButton = CInt(Max(LabelDelayTaskFor.Right, LabelRecurEveryDay.Right))
    Else
      EndOfLongestRadioButton = LabelRecurEveryDay.Right
    End If

    EndOfLongestRadioButton = CInt(Max(EndOfLongestRadioButton, LabelRecurEveryWeek.Right))

    If Not WindowsXPOrLower() Then
      DelayTaskFor.Location = New Point(EndOfLongestRadioButton + 2, DelayTaskFor.Location.Y)
    End If
    DayOccurrence.Location = New Point(EndOfLongestRadioButton + 2, DayOccurrence.Location.Y)
    WeekOccurrence.Location = New Point(EndOfLongestRadioButton + 2, WeekOccurrence.Location.Y)

    ' Labels after radio button related fields
    If Not WindowsXPOrLower() Then
      LabelDelayTaskForMinutes.Location = New Point(DelayTaskFor.Right + 2, LabelDelayTaskForMinutes.Location.Y)
    End If
    LabelDays.Location = New Point(DayOccurrence.Right + 2, LabelDays.Location.Y)
    LabelWeeksOn.Location = New Point(WeekOccurrence.Right + 2, LabelWeeksOn.Location.Y)

    ' Set Repeat Task related fields
    RepeatInterval.Location = New Point(RepeatTask.Right + 2, RepeatInterval.Location.Y)
    LabelRepeatTask2.Location = New Point(RepeatInterval.Right + 2, LabelRepeatTask2.Location.Y)
    RepeatDuration.Location = New Point(LabelRepeatTask2.Right + 2, RepeatDuration.Location.Y)
    RepeatDurationTimeType.Location = New Point(RepeatDuration.Right + 6, RepeatDurationTimeType.Location.Y)

    ' Set checkboxes for triggers
    Dim eWidth As Integer

    ' Every day checkbox gets the width of the widest one, so both rows share the same column
    ' grid.
    eWidth = CInt(Max(Sunday.Width, Monday.Width))
    eWidth = CInt(Max(eWidth, Tuesday.Width))
    eWidth = CInt(Max(eWidth, Wednesday.Width))
    eWidth = CInt(Max(eWidth, Thursday.Width))
    eWidth = CInt(Max(eWidth, Friday.Width))
    eWidth = CInt(Max(eWidth, Saturday.Width))

    ' Sunday and Thursday start the two rows (Sunday to Wednesday, then Thursday to Saturday),
    ' indented 4 pixels from the weekly label. Each next box sits at the previous Left plus the
    ' common width plus 10; for example, with a widest box of 70 pixels, Monday is placed 80
    ' pixels right of Sunday.
    Sunday.Location = New Point(LabelRecurEveryWeek.Left + 4, Sunday.Location.Y)
    Thursday.Location = New Point(LabelRecurEveryWeek.Left + 4, Thursday.Location.Y)

    Monday.Location = New Point(Sunday.Left + eWidth + 10, Monday.Location.Y)
    Tuesday.Location = New Point(Monday.Left + eWidth + 10, Tuesday.Location.Y)
    Wednesday.Location = New Point(Tuesday.Left + eWidth + 10, Wednesday.Location.Y)

    Friday.Location = New Point(Thursday.Left + eWidth + 10, Friday.Location.Y)
    Saturday.Location = New Point(Friday.Left + eWidth + 10, Saturday.Location.Y)
  End Sub

  ''' <summary>
  ''' The Load order matters. The texts and layout are set first, the value ranges next, then the
  ''' TaskService and definition are obtained, and only then the triggers are loaded, because
  ''' loading them fills controls whose ranges must already be set.
  ''' </summary>
  Private Sub CreateTaskForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
    ' Make NextRunTime and LastRunTime wide enough according to language
    Dim eSize As Size = System.Windows.Forms.TextRenderer.MeasureText(Now.ToString, TextBoxLastRunTime.Font)
    ' The current date and time in the current culture serve as a sample string for the run time
    ' boxes, plus 16 pixels of padding.
    TextBoxLastRunTime.Width = eSize.Width + 16
    TextBoxNextRunTime.Width = TextBoxLastRunTime.Width

    ' First set all texts in language
    SetLanguageDependentData()

    ' On XP the repeat duration is fixed to hours, the interval allows up to 599940 minutes and
    ' the trigger enable and logon delay controls are hidden.
    If WindowsXPOrLower() Then
      TriggerEnabled.Visible = False
      RepeatInterval.Maximum = 599940
      RepeatDurationTimeType.SelectedIndex = EnumTimeTypes.Hours
      RepeatDuration.Maximum = 10000
      LabelDelayTaskFor.Visible = False
      DelayTaskFor.Visible = False
      LabelDelayTaskForMinutes.Visible = False
    Else
      RepeatInterval.Maximum = 44640 ' Max 31 days
    End If
    ' The minimums are set after the maximums for both OS branches. The conversion routines clamp
    ' values into this range before assigning them to the controls.
    RepeatInterval.Minimum = 1
    RepeatDuration.Minimum = 1 ' For all

    Dim eTask As Task

    Try
      CurrentTaskService = New TaskService
    Catch ex As Exception
      ' Without a TaskService nothing in the form can work, so the error is shown and the form
      ' closes before any definition exists.
      MsgBoxEx(GetResourceString("Message0144", Nothing, Nothing, Nothing) & vbCr & vbCr & GetResourceString("LabelErrorWithColon", MessageWithoutDot(ex.Message), Nothing, Nothing), MsgBoxStyle.Information, Nothing)
      Me.Close()
      Return
    End Try

    ' For a new task the name and description are derived from RulesFileName, which the caller
    ' must fill before the form loads.
    If mStartUpType = START_UP_TYPE.CreateTask Then ' Programming has set that this form will create a new scheduled task
      CurrentTaskDefinition = CurrentTaskService.NewTask
      TaskName.Enabled = True

      If IsNothing(RulesFileName.Text) = False AndAlso RulesFileName.Text.Length > 0 Then
        ' For example, a rules file "Backup.rls" gives the name "<LabelSyncFoldersTask> - Backup".
        ' The extension test ignores case, and Mid drops the last four characters.
        TaskName.Text = GetResourceString("LabelSyncFoldersTask", Nothing, Nothing, Nothing) & " - " & FileOrFolderWithoutPath(RulesFileName.Text)
        If TaskName.Text.ToLower.EndsWith(".rls") Then TaskName.Text = Mid(TaskName.Text, 1, TaskName.Text.Length - 4)
        TaskDescription.Text = GetResourceString("Message0145", FileOrFolderWithoutPath(RulesFileName.Text), Nothing, Nothing)
      Else
        TaskName.Text = GetResourceString("LabelSyncFoldersTask", Nothing, Nothing, Nothing)
        TaskDescription.Text = GetResourceString("Message0146", Nothing, Nothing, Nothing)
      End If

      TaskEnabled.Checked = True
      TextBoxLastRunTime.Text = ""
      TextBoxNextRunTime.Text = ""
      RunWithHighestPrivileges.Checked = False

      ' These settings are applied only on non-XP systems. They let the task run on battery, start
      ' on demand and catch up on a missed start, and a new run is skipped while one is still
      ' running.
      If Not WindowsXPOrLower() Then
        CurrentTaskDefinition.Settings.DisallowStartIfOnBatteries = False
        CurrentTaskDefinition.Settings.StopIfGoingOnBatteries = False
        CurrentTaskDefinition.Settings.AllowDemandStart = True
        CurrentTaskDefinition.Settings.WakeToRun = False
        CurrentTaskDefinition.Settings.RunOnlyIfIdle = False
        CurrentTaskDefinition.Settings.MultipleInstances = TaskInstancesPolicy.IgnoreNew
        CurrentTaskDefinition.Settings.StartWhenAvailable = True
      End If
    ElseIf mStartUpType = START_UP_TYPE.EditTask Then ' Programming has set that this form will edit an existing scheduled task

      ' In edit mode the caller must put the existing task's name in TaskName; with an empty name
      ' the form closes without a message.
      If TaskName.Text > "" Then
        If ScheduledTaskExists(CurrentTaskService, TaskName.Text, eTask) = True Then ' Happens when the user double clicks on a task in the scheduled tasks window
          ' The name is locked, because registration reuses the existing task's name or path.
          TaskName.Enabled = False
          CurrentTaskDefinition = eTask.Definition
          TaskEnabled.Checked = eTask.Enabled
          TaskDescription.Text = CurrentTaskDefinition.RegistrationInfo.Description
          TextBoxLastRunTime.Text = ConvertTaskRunTime(eTask.LastRunTime)
          TextBoxNextRunTime.Text = ConvertTaskRunTime(eTask.NextRunTime)

          ' Saving clears all actions and adds a single one, so the user is warned when the task
          ' has more than one.
          If CurrentTaskDefinition.Actions.Count > 1 Then
            MsgBoxEx(GetResourceString("Message0147", TaskName.Text, Nothing, Nothing), MsgBoxStyle.Information, Nothing)
          End If

          If WindowsXPOrLower() Then
            RunWithHighestPrivileges.Checked = False
          Else
            RunWithHighestPrivileges.Checked = (CurrentTaskDefinition.Principal.RunLevel = TaskRunLevel.Highest)
          End If

        Else 'ScheduledTaskExists
          MsgBoxEx(GetResourceString("Message0148", TaskName.Text, Nothing, Nothing), MsgBoxStyle.Information, Nothing)
          Me.Close()
          Return
        End If 'ScheduledTaskExists = True
      Else
        Me.Close()
        Return
      End If 'TaskName.Text > ""

    End If 'mStartUpType = START_UP_TYPE.CreateTask

    ' Runs for both the create and the edit path and fills the trigger list from
    ' CurrentTaskDefinition.
    HandleTriggerAtStartUp()
  End Sub

  Private Sub CreateTaskForm_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
    ' Runs after Load so that the enabled states reflect the loaded trigger and the
    ' AllowedToChangeFileName value.
    EnableAndDisableFields()
  End Sub

  Private Sub ButtonAddTrigger_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonAddTrigger.Click
    If TriggersCombobox.Items.Count >= 48 Then ' Windows 7 has 48 triggers limit
      MsgBoxEx(GetResourceString("Message0150", Nothing, Nothing, Nothing), MsgBoxStyle.Information, Nothing)
      Return
    End If

    AddNewTrigger()
  End Sub

  ''' <summary>
  ''' Appends a default daily trigger to the definition and a matching combobox entry named by its
  ''' 1-based position. Adding both at the end keeps the combobox and the trigger collection aligned
  ''' by index. Selecting the new item raises SelectedIndexChanged, which fills the fields from the
  ''' new trigger.
  ''' </summary>
  Private Sub AddNewTrigger()
    Dim sTriggerName As String

    CurrentTaskDefinition.Triggers.AddNew(TaskTriggerType.Daily)

    sTriggerName = GetResourceString("LabelTrigger", Nothing, Nothing, Nothing) & " " & (TriggersCombobox.Items.Count + 1).ToString
    TriggersCombobox.Items.Add(sTriggerName)
    TriggersCombobox.SelectedIndex = TriggersCombobox.Items.Count - 1

    ShowLabelOfTriggerTab()
  End Sub

  Private Sub ButtonDeleteTrigger_Click(sender As Object, e As System.EventArgs) Handles ButtonDeleteTrigger.Click
    Dim SelectedIndex As Integer

    ' At least one trigger always remains, which keeps the list from becoming empty and keeps the
    ' delete button's enabled rule consistent.
    If TriggersCombobox.Items.Count <= 1 Then
      MsgBoxEx(GetResourceString("Message0151", Nothing, Nothing, Nothing), MsgBoxStyle.Information, Nothing)
      Return
    End If

    ' With no selection the first trigger is the target, as in
    ' FillTriggerFieldsFromTaskDefinition.
    SelectedIndex = CInt(IIf(TriggersCombobox.SelectedIndex >= 0, TriggersCombobox.SelectedIndex, 0))

    If SelectedIndex >= 0 And SelectedIndex <= CurrentTaskDefinition.Triggers.Count - 1 Then
      ' The trigger and its combobox item are removed at the same index, so the two lists stay
      ' aligned.
      CurrentTaskDefinition.Triggers.RemoveAt(SelectedIndex)
      TriggersCombobox.Items.RemoveAt(SelectedIndex)
      ShowLabelOfTriggerTab()
      ' For example, with three triggers and index 2 deleted, the count becomes 2 and index 1 is
      ' selected; deleting index 0 keeps index 0 selected, which is now the former second trigger.
      If SelectedIndex > CurrentTaskDefinition.Triggers.Count - 1 Then ' If last item was removed...
        TriggersCombobox.SelectedIndex = CurrentTaskDefinition.Triggers.Count - 1 ' ...select new last item
      Else
        TriggersCombobox.SelectedIndex = SelectedIndex
      End If
    End If
  End Sub

  ' Handles all events when user selects a different trigger in combobox
  Private Sub AllTriggers_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TriggersCombobox.SelectedIndexChanged
    FillTriggerFieldsFromTaskDefinition()
  End Sub

  ''' <summary>
  ''' Leaving the group box is the point at which edits to the trigger fields are written back into
  ''' CurrentTaskDefinition.
  ''' </summary>
  Private Sub GroupBoxTriggerSettings_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles GroupBoxTriggerSettings.Leave
    UpdateTaskDefinitionDueToFieldChange()
  End Sub

  ''' <summary>
  ''' Rebuilds the combobox from the definition's triggers. A definition with no triggers, such as a
  ''' new one, gets one default daily trigger, so the list never starts empty.
  ''' </summary>
  Private Sub HandleTriggerAtStartUp()
    ' Initialize trigger section
    TriggersCombobox.Items.Clear()

    If CurrentTaskDefinition.Triggers.Count = 0 Then
      AddNewTrigger()
    Else
      For i As Integer = 0 To CurrentTaskDefinition.Triggers.Count - 1
        TriggersCombobox.Items.Add(GetResourceString("LabelTrigger", Nothing, Nothing, Nothing) & " " & (i + 1).ToString)
      Next
    End If

    ' Clearing the items resets the selection to -1, so setting index 0 raises
    ' SelectedIndexChanged and the fields are filled.
    If TriggersCombobox.Items.Count > 0 Then TriggersCombobox.SelectedIndex = 0 ' This will call the Combobox Click Event to fill the fields

    ShowLabelOfTriggerTab()
  End Sub

  ''' <summary>
  ''' Copies the selected trigger into the trigger fields. Values are clamped to each control's
  ''' maximum, because assigning a value outside a NumericUpDown's range throws. Trigger types other
  ''' than daily, weekly and logon are shown read-only with defaults.
  ''' </summary>
  Private Sub FillTriggerFieldsFromTaskDefinition()

    Dim SelectedIndex As Integer
    Dim eTrigger As Trigger

    SelectedIndex = CInt(IIf(TriggersCombobox.SelectedIndex >= 0, TriggersCombobox.SelectedIndex, 0))

    If SelectedIndex >= 0 And SelectedIndex <= CurrentTaskDefinition.Triggers.Count - 1 Then

      ' Fill fields from CurrentTaskDefinition.Triggers()
      eTrigger = CurrentTaskDefinition.Triggers(SelectedIndex)

      If eTrigger.TriggerType <> TaskTriggerType.Daily And _
         eTrigger.TriggerType <> TaskTriggerType.Weekly And _
         eTrigger.TriggerType <> TaskTriggerType.Logon Then
        ' To make things easier for this version set defaults on handled attributes, when settings are not handled in this version
        GroupBoxTriggerSettings.Text = GetResourceString("LabelSettingsNotSupported", eTrigger.TriggerType.ToString, Nothing, Nothing)
        ' With the group box disabled and all three radio buttons cleared,
        ' UpdateTaskDefinitionDueToFieldChange writes nothing back, so the unsupported trigger is
        ' saved unchanged.
        GroupBoxTriggerSettings.Enabled = False

        StartAtLogon.Checked = False
        StartDaily.Checked = False
        StartWeekly.Checked = False

        DayOccurrence.Value = 1
        WeekOccurrence.Value = 1

        Sunday.Checked = False
        Monday.Checked = True
        Tuesday.Checked = True
        Wednesday.Checked = True
        Thursday.Checked = True
        Friday.Checked = True
        Saturday.Checked = False

        If Not WindowsXPOrLower() Then
          DelayTaskFor.Enabled = False
        End If
      Else

        GroupBoxTriggerSettings.Enabled = True
        GroupBoxTriggerSettings.Text = GetResourceString("LabelSettings", Nothing, Nothing, Nothing)

        If eTrigger.TriggerType = TaskTriggerType.Daily Then
          StartAtLogon.Checked = False
          StartDaily.Checked = True
          StartWeekly.Checked = False

          ' For example, a 400-day interval with a control maximum of 365 would show as 365;
          ' saving it writes the shown value back.
          DayOccurrence.Value = CDec(Min(CType(eTrigger, DailyTrigger).DaysInterval, DayOccurrence.Maximum))
          WeekOccurrence.Value = 1

          Sunday.Checked = False
          Monday.Checked = True
          Tuesday.Checked = True
          Wednesday.Checked = True
          Thursday.Checked = True
          Friday.Checked = True
          Saturday.Checked = False

          If Not WindowsXPOrLower() Then
            DelayTaskFor.Value = 0
            DelayTaskFor.Enabled = False
          End If

        ElseIf eTrigger.TriggerType = TaskTriggerType.Weekly Then
          StartAtLogon.Checked = False
          StartDaily.Checked = False
          StartWeekly.Checked = True

          DayOccurrence.Value = 1
          WeekOccurrence.Value = CDec(Min(CType(eTrigger, WeeklyTrigger).WeeksInterval, WeekOccurrence.Maximum))

          ' DaysOfWeek is a bit flag set, so each checkbox tests its own bit; a trigger on Monday
          ' and Friday sets just those two boxes.
          Sunday.Checked = (CInt(CType(eTrigger, WeeklyTrigger).DaysOfWeek) And CInt(DaysOfTheWeek.Sunday)) <> 0
          Monday.Checked = (CInt(CType(eTrigger, WeeklyTrigger).DaysOfWeek) And CInt(DaysOfTheWeek.Monday)) <> 0
          Tuesday.Checked = (CInt(CType(eTrigger, WeeklyTrigger).DaysOfWeek) And CInt(DaysOfTheWeek.Tuesday)) <> 0
          Wednesday.Checked = (CInt(CType(eTrigger, WeeklyTrigger).DaysOfWeek) And CInt(DaysOfTheWeek.Wednesday)) <> 0
          Thursday.Checked = (CInt(CType(eTrigger, WeeklyTrigger).DaysOfWeek) And CInt(DaysOfTheWeek.Thursday)) <> 0
          Friday.Checked = (CInt(CType(eTrigger, WeeklyTrigger).DaysOfWeek) And CInt(DaysOfTheWeek.Friday)) <> 0
          Saturday.Checked = (CInt(CType(eTrigger, WeeklyTrigger).DaysOfWeek) And CInt(DaysOfTheWeek.Saturday)) <> 0

          If Not WindowsXPOrLower() Then
            DelayTaskFor.Value = 0
            DelayTaskFor.Enabled = False
          End If

        Else
          ' Type is Logon

          StartAtLogon.Checked = True
          StartDaily.Checked = False
          StartWeekly.Checked = False

          DayOccurrence.Value = 1
          WeekOccurrence.Value = 1

          Sunday.Checked = False
          Monday.Checked = False
          Tuesday.Checked = False
          Wednesday.Checked = False
          Thursday.Checked = False
          Friday.Checked = False
          Saturday.Checked = False

          If Not WindowsXPOrLower() Then
            DelayTaskFor.Enabled = True
            ' The logon delay is shown in whole minutes, clamped to the control's maximum.
            DelayTaskFor.Value = CDec(Min(CType(eTrigger, LogonTrigger).Delay.TotalMinutes, DelayTaskFor.Maximum))
          End If
        End If

      End If

      ' XP logon triggers have no start time or repetition, so the pickers show today and the
      ' repeat controls are disabled.
      If WindowsXPOrLower() And StartAtLogon.Checked Then ' No start time for windows XP triggers startAtLogon
        StartDate.Value = DateWithoutTime(Now)
        StartTime.Value = Now
        RepeatTask.Enabled = False
        RepeatInterval.Enabled = False
        StopAtDurationEnd.Enabled = False
      Else
        ' A start boundary earlier than the picker's MinDate would be rejected by the
        ' DateTimePicker, so it is shown as MinDate instead.
        If DateWithoutTime(eTrigger.StartBoundary) < StartDate.MinDate Then
          StartDate.Value = StartDate.MinDate
          StartTime.Value = StartDate.MinDate
        Else
          StartDate.Value = DateWithoutTime(eTrigger.StartBoundary)
          StartTime.Value = eTrigger.StartBoundary
        End If
        RepeatTask.Enabled = True
        RepeatInterval.Enabled = True
        StopAtDurationEnd.Enabled = True
      End If

      If WindowsXPOrLower() And StartAtLogon.Checked Then
        RepeatTask.Checked = False
      Else
        ' Repetition counts as on whenever the trigger has a positive interval.
        RepeatTask.Checked = (eTrigger.Repetition.Interval.TotalMinutes > 0)
      End If
      If RepeatTask.Checked Then
        ' RepeatDuration.Value and RepeatDurationTimeType.SelectedIndex are passed ByRef as
        ' properties, so Visual Basic writes the results back to the controls when the call
        ' returns. A zero duration with a positive interval is passed as the indefinite case.
        RepeatInterval.Value = CDec(Min(eTrigger.Repetition.Interval.TotalMinutes, RepeatInterval.Maximum))
        ' Convert TimeSpan to duration value and dropdown list
        ConvertFromTimeSpanToDuration(eTrigger.Repetition.Duration, _
                                      eTrigger.Repetition.Interval.TotalMinutes > 0 And eTrigger.Repetition.Duration.TotalMinutes = 0, _
                                      RepeatTask.Checked, _
                                      RepeatDuration.Value, _
                                      RepeatDurationTimeType.SelectedIndex)
      Else
        ' Reset trigger
        SetDefaultsForRepetitionFields()
      End If

      ' Read even when repetition is off; SetDefaultsForRepetitionFields clears it first, and this
      ' line then shows the trigger's own value.
      StopAtDurationEnd.Checked = eTrigger.Repetition.StopAtDurationEnd

      ' Enabled
      TriggerEnabled.Checked = eTrigger.Enabled

      FillStartTimeLabel()

    End If

    EnableAndDisableFields()

  End Sub

  ''' <summary>
  ''' Picks the largest unit that expresses the duration exactly, so it can be shown as a number and
  ''' a unit. For example, 2 days gives 2 Days, 36 hours gives 36 Hours and 90 minutes gives 90
  ''' Minutes. An indefinite duration shows as the control's maximum in days, which
  ''' ConvertFromDurationToTimeSpan maps back to zero.
  ''' </summary>
  Private Sub ConvertFromTimeSpanToDuration(ByVal FromTimeSpanDuration As TimeSpan, _
                                            ByVal DurationIsIndefinetly As Boolean, _
                                            ByVal RepeatTask As Boolean, _
                                            ByRef ToDurationValue As Integer, _
                                            ByRef SelectedDurationTypeIndex As Integer)

    If WindowsXPOrLower() Then
      ' CInt rounds to the nearest even integer at .5, so 90 minutes shows as 2 hours. On XP the
      ' unit is always hours, kept within the control's range.
      ToDurationValue = CInt(Min(Max(FromTimeSpanDuration.TotalHours, RepeatDuration.Minimum), RepeatDuration.Maximum))
      SelectedDurationTypeIndex = EnumTimeTypes.Hours
      Return
    End If

    ' A zero duration with no interval does not take this branch; Days and TotalDays are both 0,
    ' so the next branch yields 0 Days.
    If DurationIsIndefinetly And RepeatTask Then
      ToDurationValue = CInt(RepeatDuration.Maximum)
      SelectedDurationTypeIndex = EnumTimeTypes.Days
    ElseIf FromTimeSpanDuration.Days = FromTimeSpanDuration.TotalDays Then ' a whole number of days?
      ToDurationValue = CInt(Min(FromTimeSpanDuration.Days, RepeatDuration.Maximum))
      SelectedDurationTypeIndex = EnumTimeTypes.Days
    ElseIf FromTimeSpanDuration.Days * 24 + FromTimeSpanDuration.Hours = FromTimeSpanDuration.TotalHours Then ' a whole number of hours
      ToDurationValue = CInt(Min(FromTimeSpanDuration.TotalHours, RepeatDuration.Maximum))
      SelectedDurationTypeIndex = EnumTimeTypes.Hours
    ElseIf FromTimeSpanDuration.Days * 24 * 60 + FromTimeSpanDuration.Hours * 60 + FromTimeSpanDuration.Minutes = FromTimeSpanDuration.TotalMinutes Then ' a whole number of minutes
      ToDurationValue = CInt(Min(FromTimeSpanDuration.TotalMinutes, RepeatDuration.Maximum))
      SelectedDurationTypeIndex = EnumTimeTypes.Minutes
    Else
      ToDurationValue = 1
      SelectedDurationTypeIndex = EnumTimeTypes.Days
    End If

  End Sub

  ''' <summary>
  ''' Turns the number and unit back into a TimeSpan. For example, 3 Hours gives 180 minutes. If no
  ''' unit is selected, the starting value of 1440 minutes (1 day) is used. When the target is a
  ''' property such as Repetition.Duration, passing it ByRef writes the result back to that
  ''' property.
  ''' </summary>
  Private Sub ConvertFromDurationToTimeSpan(ByVal FromDurationValue As Integer, _
                                            ByVal FromRepeatDurationTimeType As ComboBox, _
                                            ByRef ToTimeSpanDuration As TimeSpan)
    Dim TargetNumberOfMinutes As Double = 24 * 60 ' 1 Day = 24 Hours * 60 Minutes 

    ' This is the inverse of the indefinite case in ConvertFromTimeSpanToDuration: the maximum
    ' number of days means no end, except on XP, where the unit is always hours.
    If Not WindowsXPOrLower() And _
        CDec(FromDurationValue) = RepeatDuration.Maximum And _
        FromRepeatDurationTimeType.SelectedIndex = EnumTimeTypes.Days Then
      ToTimeSpanDuration = TimeSpan.FromMinutes(0) ' Special value, that causes Duration to be set to 'indefinetly'
      Return
    End If

    Select Case FromRepeatDurationTimeType.SelectedIndex
      Case EnumTimeTypes.Minutes
        TargetNumberOfMinutes = FromDurationValue
      Case EnumTimeTypes.Hours
        TargetNumberOfMinutes = FromDurationValue * 60
      Case EnumTimeTypes.Days
        TargetNumberOfMinutes = FromDurationValue * 60 * 24
    End Select

    ToTimeSpanDuration = TimeSpan.FromMinutes(TargetNumberOfMinutes)
  End Sub


  ''' <summary>
  ''' Keeps the repeat interval below or at the repeat duration, and changes the interval control,
  ''' not the duration. For example, a 120-minute interval with a 1-hour duration becomes 60, or 59
  ''' on XP. A zero (indefinite) duration leaves the interval as it is.
  ''' </summary>
  Private Sub HandleRepeatIntervalComparedToDuration()
    ' These locals have the same names as the controls, which is why the controls are reached
    ' through Me here.
    Dim RepeatInterval As TimeSpan
    Dim RepeatDuration As TimeSpan

    If Not StartDaily.Checked And _
       Not StartWeekly.Checked And _
       Not StartAtLogon.Checked Then
      Return
    End If
    If StartAtLogon.Checked And WindowsXPOrLower() Then
      Return
    End If

    If Not RepeatTask.Checked Then Return

    RepeatInterval = TimeSpan.FromMinutes(CDbl(Me.RepeatInterval.Value))
    ConvertFromDurationToTimeSpan(CInt(Me.RepeatDuration.Value), _
                                  Me.RepeatDurationTimeType, _
                                  RepeatDuration)

    If RepeatInterval >= RepeatDuration And RepeatDuration.TotalMinutes > 0 Then ' RepeatInterval >= RepeatDuration? Adjust RepeatInterval with RepeatDuration
      RepeatInterval = RepeatDuration
      If WindowsXPOrLower() And RepeatDuration = RepeatInterval Then ' Reduce, because windows XP needs this restriction
        RepeatInterval = TimeSpan.FromMinutes(RepeatInterval.TotalMinutes - 1)
      End If
      Me.RepeatInterval.Value = CDec(RepeatInterval.TotalMinutes)
    End If

  End Sub

  ''' <summary>
  ''' Writes the trigger fields into the selected trigger. It builds a new trigger of the checked
  ''' type, cloning the existing one when the type is unchanged so its other settings survive, and
  ''' replaces the collection entry at the same index. With no radio button checked, the trigger is
  ''' left unchanged.
  ''' </summary>
  Private Sub UpdateTaskDefinitionDueToFieldChange()
    Dim SelectedIndex As Integer
    Dim eTrigger As Trigger
    Dim LogonTrigger As LogonTrigger
    Dim DailyTrigger As DailyTrigger
    Dim WeeklyTrigger As WeeklyTrigger

    If IsNothing(CurrentTaskDefinition) Then Return

    Dim NewTrigger As Trigger = Nothing

    ' Save fields to CurrentTaskDefinition.Triggers()
    HandleRepeatIntervalComparedToDuration()
    CurrentTaskDefinition.RegistrationInfo.Description = TaskDescription.Text

    ' Unlike the fill routine, there is no fallback to index 0 here; with no selection, nothing is
    ' written.
    SelectedIndex = TriggersCombobox.SelectedIndex
    If SelectedIndex >= 0 And SelectedIndex <= CurrentTaskDefinition.Triggers.Count - 1 Then

      eTrigger = CurrentTaskDefinition.Triggers(SelectedIndex)

      If StartDaily.Checked Then

        ' Set daily trigger if not yet set
        If eTrigger.TriggerType <> TaskTriggerType.Daily Then
          DailyTrigger = New DailyTrigger(1)
        Else
          DailyTrigger = CType(eTrigger.Clone, DailyTrigger)
        End If

        DailyTrigger.DaysInterval = CShort(DayOccurrence.Value)

        ' The date comes from the date picker and the time of day from the time picker, for
        ' example the date part plus 14:35.
        DailyTrigger.StartBoundary = DateWithoutTime(StartDate.Value)
        DailyTrigger.StartBoundary = AddTimeToDate(DailyTrigger.StartBoundary, StartTime.Value)
        DailyTrigger.Enabled = TriggerEnabled.Checked

        NewTrigger = DailyTrigger
      ElseIf StartWeekly.Checked Then

        ' Set weekly trigger if not yet set
        If eTrigger.TriggerType <> TaskTriggerType.Weekly Then
          WeeklyTrigger = New WeeklyTrigger(DaysOfTheWeek.Sunday, 1)
        Else
          WeeklyTrigger = CType(eTrigger.Clone, WeeklyTrigger)
        End If

        WeeklyTrigger.WeeksInterval = CShort(WeekOccurrence.Value)

        WeeklyTrigger.StartBoundary = DateWithoutTime(StartDate.Value)
        WeeklyTrigger.StartBoundary = AddTimeToDate(WeeklyTrigger.StartBoundary, StartTime.Value)
        ' The flags are rebuilt from the checkboxes; if none is checked, Monday is used, so the
        ' weekly trigger always has at least one day.
        WeeklyTrigger.DaysOfWeek = CType(0, DaysOfTheWeek)
        If Sunday.Checked Then WeeklyTrigger.DaysOfWeek = WeeklyTrigger.DaysOfWeek Or DaysOfTheWeek.Sunday
        If Monday.Checked Then WeeklyTrigger.DaysOfWeek = WeeklyTrigger.DaysOfWeek Or DaysOfTheWeek.Monday
        If Tuesday.Checked Then WeeklyTrigger.DaysOfWeek = WeeklyTrigger.DaysOfWeek Or DaysOfTheWeek.Tuesday
        If Wednesday.Checked Then WeeklyTrigger.DaysOfWeek = WeeklyTrigger.DaysOfWeek Or DaysOfTheWeek.Wednesday
        If Thursday.Checked Then WeeklyTrigger.DaysOfWeek = WeeklyTrigger.DaysOfWeek Or DaysOfTheWeek.Thursday
        If Friday.Checked Then WeeklyTrigger.DaysOfWeek = WeeklyTrigger.DaysOfWeek Or DaysOfTheWeek.Friday
        If Saturday.Checked Then WeeklyTrigger.DaysOfWeek = WeeklyTrigger.DaysOfWeek Or DaysOfTheWeek.Saturday
        If WeeklyTrigger.DaysOfWeek = 0 Then WeeklyTrigger.DaysOfWeek = DaysOfTheWeek.Monday
        WeeklyTrigger.Enabled = TriggerEnabled.Checked

        NewTrigger = WeeklyTrigger
      ElseIf StartAtLogon.Checked Then

        If eTrigger.TriggerType <> TaskTriggerType.Logon Then
          LogonTrigger = New LogonTrigger
        Else
          LogonTrigger = CType(eTrigger.Clone, LogonTrigger)
        End If

        If IsNothing(System.Environment.UserDomainName) OrElse Trim(System.Environment.UserDomainName) = "" Then
          LogonTrigger.UserId = System.Environment.UserName
        Else
          LogonTrigger.UserId = System.Environment.UserDomainName & "\" & System.Environment.UserName
        End If

        LogonTrigger.StartBoundary = DateWithoutTime(StartDate.Value)
        LogonTrigger.StartBoundary = AddTimeToDate(LogonTrigger.StartBoundary, StartTime.Value)

        ' Requirement to change EndBoundary only, when logon trigger was imported from TaskScheduler
        If LogonTrigger.EndBoundary <= LogonTrigger.StartBoundary Then
          LogonTrigger.EndBoundary = Date.MaxValue ' Makes this trigger not expired
        End If

        If Not WindowsXPOrLower() Then
          LogonTrigger.Delay = TimeSpan.FromMinutes(CDbl(DelayTaskFor.Value))
        End If
        LogonTrigger.Enabled = TriggerEnabled.Checked

        NewTrigger = LogonTrigger
      End If

      ' Repetition is written to the new trigger only here, after its type has been chosen,
      ' because NewTrigger is still Nothing when no radio button is checked.
      If StartDaily.Checked Or StartWeekly.Checked Or StartAtLogon.Checked Then
        If RepeatTask.Checked Then
          NewTrigger.Repetition.Interval = TimeSpan.FromMinutes(CDbl(RepeatInterval.Value))
          ConvertFromDurationToTimeSpan(CInt(RepeatDuration.Value), _
                                        RepeatDurationTimeType, _
                                        NewTrigger.Repetition.Duration)

          NewTrigger.Repetition.StopAtDurationEnd = StopAtDurationEnd.Checked
        Else
          ' Zero interval and duration mean no repetition, which matches the test in
          ' FillTriggerFieldsFromTaskDefinition.
          NewTrigger.Repetition.Interval = TimeSpan.FromMinutes(0)
          NewTrigger.Repetition.Duration = TimeSpan.FromMinutes(0)
          NewTrigger.Repetition.StopAtDurationEnd = False
        End If

        CurrentTaskDefinition.Triggers(SelectedIndex) = NewTrigger

      End If

    End If

  End Sub

  ''' <summary>
  ''' A single handler for the three trigger type radio buttons, so switching type only refreshes
  ''' the enabled states; the definition itself changes on the group box's Leave.
  ''' </summary>
  Private Sub StartDaily_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
                                        Handles StartDaily.CheckedChanged, _
                                                StartWeekly.CheckedChanged, _
                                                StartAtLogon.CheckedChanged
    EnableAndDisableFields()
  End Sub

  ''' <summary>
  ''' Sets each control's enabled state from the current radio button, repeat checkbox, OS and
  ''' trigger count. It is called after every fill and type change, so these rules live only here.
  ''' </summary>
  Private Sub EnableAndDisableFields()

    If Not WindowsXPOrLower() Then
      DelayTaskFor.Enabled = StartAtLogon.Checked
    End If
    RunWithHighestPrivileges.Enabled = Not WindowsXPOrLower()

    RulesFileName.Enabled = mAllowedToChangeFileName
    LinkLabelRulesFile.Enabled = mAllowedToChangeFileName
    DayOccurrence.Enabled = StartDaily.Checked
    WeekOccurrence.Enabled = StartWeekly.Checked
    Sunday.Enabled = StartWeekly.Checked
    Monday.Enabled = StartWeekly.Checked
    Tuesday.Enabled = StartWeekly.Checked
    Wednesday.Enabled = StartWeekly.Checked
    Thursday.Enabled = StartWeekly.Checked
    Friday.Enabled = StartWeekly.Checked
    Saturday.Enabled = StartWeekly.Checked
    ButtonDeleteTrigger.Enabled = TriggersCombobox.Items.Count > 1

    StartDate.Enabled = Not (StartAtLogon.Checked And WindowsXPOrLower())
    StartTime.Enabled = StartDate.Enabled

    ' Repeated 
    RepeatInterval.Enabled = RepeatTask.Checked
    RepeatDuration.Enabled = RepeatTask.Checked
    RepeatDurationTimeType.Enabled = RepeatTask.Checked And Not WindowsXPOrLower()
    StopAtDurationEnd.Enabled = RepeatTask.Checked

    FillStartTimeLabel()

  End Sub

  Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
    Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    Me.Close()
  End Sub

  ''' <summary>
  ''' Validates the input, builds the single action and the principal, and registers the definition.
  ''' On any failure it shows a message, leaves CreatedOrSavedTask as Nothing and keeps the dialog
  ''' open.
  ''' </summary>
  Private Sub CreateOrSaveTaskButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click

    Dim TaskRegistrationName As String
    Dim ErrorText As String = ""
    Dim eTask As Task = Nothing
    ' The existence check uses the name as typed; for an existing task the scheduler's own name or
    ' path is reused below, so the same entry is overwritten.
    Dim TaskExists As Boolean = ScheduledTaskExists(CurrentTaskService, TaskName.Text, eTask)
    Dim ErrorNumber As Integer

    LogSpecial("CreateOrSaveTaskButton_Click to create or update task.")

    ' Moving focus to the OK button raises the trigger group box's Leave event if focus was inside
    ' it, which writes pending trigger edits into the definition before it is registered.
    OKButton.Focus()
    ' Clearing DialogResult keeps the dialog open on every early return; only a successful
    ' registration sets OK.
    Me.DialogResult = Windows.Forms.DialogResult.None

    RulesFileName.Text = Trim(RulesFileName.Text)

    If RulesFileName.Text = "" Then
      MsgBoxEx(GetResourceString("Message0152", Nothing, Nothing, Nothing), MsgBoxStyle.Information, Nothing)
      Return
    End If

    ' Still valid Path?
    If FileExists(RulesFileName.Text) = False Then
      ' A missing rules file can still be scheduled if the user confirms.
      If MsgBoxEx(GetResourceString("Message0153", RulesFileName.Text, Nothing, Nothing), MsgBoxStyle.YesNo Or MsgBoxStyle.Question, Nothing) <> MsgBoxResult.Yes Then
        Return
      End If
    End If

    If TaskExists = True Then

      ' The name box is enabled only when creating a task, so this asks before a new task replaces
      ' an existing one with the same name; in edit mode overwriting is expected.
      If TaskName.Enabled Then
        If MsgBoxEx(GetResourceString("Message0154", TaskName.Text, Nothing, Nothing), MsgBoxStyle.YesNo Or MsgBoxStyle.Question, Nothing) <> MsgBoxResult.Yes Then Return
      End If

      If WindowsXPOrLower() Then
        TaskRegistrationName = eTask.Name
      Else
        TaskRegistrationName = eTask.Path
      End If
    Else
      TaskRegistrationName = TaskName.Text
    End If

    Try
      ' Create Task Actions for executing Compare on startup
      CurrentTaskDefinition.Actions.Clear()
      ' Both the executable path and the rules file are quoted, so paths with spaces work. Any
      ' existing actions are replaced by this one.
      CurrentTaskDefinition.Actions.Add(New ExecAction(Chr(34) & Application.ExecutablePath & Chr(34), _
                                                 Chr(34) & RulesFileName.Text & Chr(34) & " /background /synchronize ", Nothing))

      CurrentTaskDefinition.RegistrationInfo.Description = TaskDescription.Text

      ' Set run with hightest privileges
      If Not WindowsXPOrLower() Then
        If RunWithHighestPrivileges.Checked Then
          CurrentTaskDefinition.Principal.RunLevel = TaskRunLevel.Highest
        Else
          CurrentTaskDefinition.Principal.RunLevel = TaskRunLevel.LUA
        End If
        ' A logon type that stores a password is switched to the interactive token of the
        ' logged-on user, so registration needs no password.
        If CurrentTaskDefinition.Principal.LogonType = TaskLogonType.Password Or _
           CurrentTaskDefinition.Principal.RequiresPassword() = True Then
          CurrentTaskDefinition.Principal.LogonType = TaskLogonType.InteractiveToken
        End If
        LogSpecial("Task Principal Account: " & CurrentTaskDefinition.Principal.Account)
        LogSpecial("Task Principal DisplayName: " & CurrentTaskDefinition.Principal.DisplayName)
        LogSpecial("Task Principal GroupId: " & CurrentTaskDefinition.Principal.GroupId)
        LogSpecial("Task Principal Id: " & CurrentTaskDefinition.Principal.Id)
        LogSpecial("Task Principal LogonType: " & CurrentTaskDefinition.Principal.LogonType.ToString)
        LogSpecial("Task Principal RequiresPassword: " & CurrentTaskDefinition.Principal.RequiresPassword().ToString)
        LogSpecial("Task Principal UserId: " & CurrentTaskDefinition.Principal.UserId)
      End If

      Try
        ' Register Task in the Scheduler
        CreatedOrSavedTask = CurrentTaskService.RootFolder.RegisterTaskDefinition(TaskRegistrationName, CurrentTaskDefinition)

        ' Set Enable attribute
        CreatedOrSavedTask.Enabled = TaskEnabled.Checked
      Catch ex As UnauthorizedAccessException
        CreatedOrSavedTask = Nothing
        ErrorText = GetResourceString("Message0200", Nothing, Nothing, Nothing)
      Catch ex As Exception
        CreatedOrSavedTask = Nothing
        ' Only the low 16 bits of the HRESULT are kept as a Win32 error code for the system
        ' message; for example, &H8007000D becomes 13.
        ErrorNumber = System.Runtime.InteropServices.Marshal.GetHRForException(ex) And &HFFFF
        ErrorText = New System.ComponentModel.Win32Exception(ErrorNumber).Message
      End Try

      ' The task name in the confirmation is shown only for a new task; an edited task closes
      ' silently.
      If IsNothing(CreatedOrSavedTask) = False Then
        If TaskExists = False Then
          ' Tell user that the task is created
          MsgBoxEx(GetResourceString("Message0155", TaskName.Text, Nothing, Nothing), MsgBoxStyle.Information, Nothing)
        End If
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
      Else
        ' Add Error Text
        If ErrorText > "" Then
          MsgBoxEx(GetResourceString("Message0157", MessageWithoutDot(ErrorText) & " (" & ErrorNumber.ToString & ")", Nothing, Nothing), MsgBoxStyle.Information, Nothing)
        Else
          MsgBoxEx(GetResourceString("Message0158", Nothing, Nothing, Nothing), MsgBoxStyle.Information, Nothing)
        End If
      End If

    Catch ex As Exception
      CreatedOrSavedTask = Nothing
      MsgBoxEx(GetResourceString("Message0159", TaskName.Text, MessageWithoutDot(ex.Message), Nothing), MsgBoxStyle.Information, Nothing)
    End Try

  End Sub

  ''' <summary>
  ''' Removes the time of day and keeps midnight of the same date.
  ''' </summary>
  Private Function DateWithoutTime(ByVal iDate As DateTime) As DateTime
    Return iDate.Subtract(iDate.TimeOfDay)
  End Function

  ''' <summary>
  ''' Adds only the time of day of iTime to iDate, so callers first strip iDate with
  ''' DateWithoutTime.
  ''' </summary>
  Public Function AddTimeToDate(ByVal iDate As DateTime, ByVal iTime As DateTime) As DateTime
    Return iDate.Add(iTime.TimeOfDay)
  End Function

  Private Sub ButtonScheduledTasks_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    ShowScheduledTasks()
  End Sub

  ''' <summary>
  ''' Starts the file dialog in the folder of the current rules file if it has one, otherwise in the
  ''' default save folder from the options, otherwise in the default rules folder. The field changes
  ''' only when the user confirms a non-empty file name.
  ''' </summary>
  Private Sub LinkLabelRulesFile_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabelRulesFile.LinkClicked
    Dim InitialPath As String
    Dim eDialogResult As System.Windows.Forms.DialogResult

    OpenFileDialog1.Title = GetResourceString("LabelSelectRulesFile", Nothing, Nothing, Nothing)
    OpenFileDialog1.Filter = GetResourceString("LabelRulesFiles", Nothing, Nothing, Nothing) & " (*.rls)|*.rls"

    OpenFileDialog1.FileName = RulesFileName.Text

    InitialPath = GetPathFromFileOrFolderName(RulesFileName.Text)
    If InitialPath > "" Then
      OpenFileDialog1.InitialDirectory = InitialPath
      OpenFileDialog1.FileName = FileOrFolderWithoutPath(RulesFileName.Text)
    Else
      If SyncOptions.pCurrentOptions.DefaultSaveFolder.Length > 0 Then
        OpenFileDialog1.InitialDirectory = ExpandFileOrPath(SyncOptions.pCurrentOptions.DefaultSaveFolder)
      Else
        OpenFileDialog1.InitialDirectory = GetDefaultFolderForRulesFile()
      End If
      OpenFileDialog1.FileName = ""
    End If
    eDialogResult = OpenFileDialog1.ShowDialog()
    Me.Refresh()

    If eDialogResult = Windows.Forms.DialogResult.OK And Len(OpenFileDialog1.FileName) > 0 Then
      RulesFileName.Text = OpenFileDialog1.FileName
      RulesFileName.Focus()
    End If

  End Sub

  ''' <summary>
  ''' Any click on the repeat checkbox, checking or unchecking, resets the repeat fields to their
  ''' defaults before the enabled states are updated.
  ''' </summary>
  Private Sub RepeatTask_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RepeatTask.Click
    SetDefaultsForRepetitionFields()
    EnableAndDisableFields()
  End Sub

  ''' <summary>
  ''' Selects the field's text on entry so typing replaces the value; any exception from the
  ''' selection is ignored.
  ''' </summary>
  Private Sub DelayTaskFor_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DelayTaskFor.Enter
    Try
      DelayTaskFor.Select(0, DelayTaskFor.ToString.Length)
    Catch ex As Exception
    End Try
  End Sub

  Private Sub DayOccurrence_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DayOccurrence.Enter
    Try
      DayOccurrence.Select(0, DayOccurrence.ToString.Length)
    Catch ex As Exception
    End Try
  End Sub

  Private Sub WeekOccurrence_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WeekOccurrence.Enter
    Try
      WeekOccurrence.Select(0, WeekOccurrence.ToString.Length)
    Catch ex As Exception
    End Try
  End Sub

  Private Sub RepeatInterval_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RepeatInterval.Enter
    Try
      RepeatInterval.Select(0, RepeatInterval.ToString.Length)
    Catch ex As Exception
    End Try
  End Sub

  Private Sub RepeatDuration_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RepeatDuration.Enter
    Try
      RepeatDuration.Select(0, RepeatDuration.ToString.Length)
    Catch ex As Exception
    End Try
  End Sub

  ''' <summary>
  ''' Also sets the fields when repetition is off, so that checking it later starts from these
  ''' values.
  ''' </summary>
  Private Sub SetDefaultsForRepetitionFields()
    ' Defaults are 60 minutes every 12 hours on XP, and every 60 minutes for 1 day
    ' otherwise.
    RepeatInterval.Value = 60

    If WindowsXPOrLower() Then
      RepeatDuration.Value = 12
      RepeatDurationTimeType.SelectedIndex = EnumTimeTypes.Hours
    Else
      RepeatDuration.Value = 1
      RepeatDurationTimeType.SelectedIndex = EnumTimeTypes.Days
    End If

    StopAtDurationEnd.Checked = False
  End Sub

  ''' <summary>
  ''' Logon triggers have no start time, so the date picker's label changes to an active-from date.
  ''' </summary>
  Private Sub FillStartTimeLabel()

    If StartAtLogon.Checked Then
      LabelStartTime.Text = GetResourceString("LabelActiveFromDate", Nothing, Nothing, Nothing)
    Else
      LabelStartTime.Text = GetResourceString("LabelStartTime", Nothing, Nothing, Nothing)
    End If

  End Sub

  Private Sub ShowLabelOfTriggerTab()
    ' Shows the trigger count in the tab header, for example "Triggers (3)", padded like the
    ' General tab.
    TabControl1.TabPages(1).Text = "  " & GetResourceString("LabelTriggers", Nothing, Nothing, Nothing) & " (" & CStr(TriggersCombobox.Items.Count) & ")  "
  End Sub

  Private Sub TaskName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TaskName.KeyPress
    ' The task name becomes the registration name, so characters that
    ' CharIsIllegalInWindowsFileOrFolder rejects are blocked as they are typed.
    If CharIsIllegalInWindowsFileOrFolder(e.KeyChar, True, False, False) Then e.Handled = True
  End Sub

End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CreateTaskForm
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
            If disposing AndAlso CurrentTaskService IsNot Nothing Then CurrentTaskService.Dispose()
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
    Me.TaskName = New System.Windows.Forms.TextBox()
    Me.LabelName = New System.Windows.Forms.Label()
    Me.LabelDescription = New System.Windows.Forms.Label()
    Me.TaskDescription = New System.Windows.Forms.TextBox()
    Me.LabelNextRunTime = New System.Windows.Forms.Label()
    Me.LabelLastRunTime = New System.Windows.Forms.Label()
    Me.LinkLabelRulesFile = New System.Windows.Forms.LinkLabel()
    Me.RulesFileName = New System.Windows.Forms.TextBox()
    Me.TaskEnabled = New System.Windows.Forms.CheckBox()
    Me.ButtonDeleteTrigger = New System.Windows.Forms.Button()
    Me.ButtonAddTrigger = New System.Windows.Forms.Button()
    Me.TriggersCombobox = New System.Windows.Forms.ComboBox()
    Me.GroupBoxTriggerSettings = New System.Windows.Forms.GroupBox()
    Me.LabelDelayTaskForMinutes = New System.Windows.Forms.Label()
    Me.DelayTaskFor = New System.Windows.Forms.NumericUpDown()
    Me.LabelDelayTaskFor = New System.Windows.Forms.Label()
    Me.StartAtLogon = New System.Windows.Forms.RadioButton()
    Me.StopAtDurationEnd = New System.Windows.Forms.CheckBox()
    Me.RepeatDurationTimeType = New System.Windows.Forms.ComboBox()
    Me.RepeatDuration = New System.Windows.Forms.NumericUpDown()
    Me.LabelRepeatTask2 = New System.Windows.Forms.Label()
    Me.RepeatInterval = New System.Windows.Forms.NumericUpDown()
    Me.RepeatTask = New System.Windows.Forms.CheckBox()
    Me.TriggerEnabled = New System.Windows.Forms.CheckBox()
    Me.StartTime = New System.Windows.Forms.DateTimePicker()
    Me.StartDate = New System.Windows.Forms.DateTimePicker()
    Me.LabelStartTime = New System.Windows.Forms.Label()
    Me.Sunday = New System.Windows.Forms.CheckBox()
    Me.Saturday = New System.Windows.Forms.CheckBox()
    Me.Wednesday = New System.Windows.Forms.CheckBox()
    Me.Friday = New System.Windows.Forms.CheckBox()
    Me.Tuesday = New System.Windows.Forms.CheckBox()
    Me.Thursday = New System.Windows.Forms.CheckBox()
    Me.Monday = New System.Windows.Forms.CheckBox()
    Me.LabelWeeksOn = New System.Windows.Forms.Label()
    Me.WeekOccurrence = New System.Windows.Forms.NumericUpDown()
    Me.LabelRecurEveryWeek = New System.Windows.Forms.Label()
    Me.LabelDays = New System.Windows.Forms.Label()
    Me.DayOccurrence = New System.Windows.Forms.NumericUpDown()
    Me.LabelRecurEveryDay = New System.Windows.Forms.Label()
    Me.StartWeekly = New System.Windows.Forms.RadioButton()
    Me.StartDaily = New System.Windows.Forms.RadioButton()
    Me.Cancel_Button = New System.Windows.Forms.Button()
    Me.OKButton = New System.Windows.Forms.Button()
    Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
    Me.TabControl1 = New System.Windows.Forms.TabControl()
    Me.TabGeneral = New System.Windows.Forms.TabPage()
    Me.GroupBoxRunTimes = New System.Windows.Forms.GroupBox()
    Me.TextBoxNextRunTime = New System.Windows.Forms.TextBox()
    Me.TextBoxLastRunTime = New System.Windows.Forms.TextBox()
    Me.GroupBoxGeneral = New System.Windows.Forms.GroupBox()
    Me.RunWithHighestPrivileges = New System.Windows.Forms.CheckBox()
    Me.Triggers = New System.Windows.Forms.TabPage()
    Me.GroupBoxTriggerSettings.SuspendLayout()
    CType(Me.DelayTaskFor, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.RepeatDuration, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.RepeatInterval, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.WeekOccurrence, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.DayOccurrence, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.TabControl1.SuspendLayout()
    Me.TabGeneral.SuspendLayout()
    Me.GroupBoxRunTimes.SuspendLayout()
    Me.GroupBoxGeneral.SuspendLayout()
    Me.Triggers.SuspendLayout()
    Me.SuspendLayout()
    '
    'TaskName
    '
    Me.TaskName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.TaskName.Location = New System.Drawing.Point(87, 20)
    Me.TaskName.Name = "TaskName"
    Me.TaskName.Size = New System.Drawing.Size(440, 20)
    Me.TaskName.TabIndex = 0
    '
    'LabelName
    '
    Me.LabelName.AutoSize = True
    Me.LabelName.Location = New System.Drawing.Point(6, 23)
    Me.LabelName.Name = "LabelName"
    Me.LabelName.Size = New System.Drawing.Size(35, 13)
    Me.LabelName.TabIndex = 1
    Me.LabelName.Text = "Name"
    '
    'LabelDescription
    '
    Me.LabelDescription.AutoSize = True
    Me.LabelDescription.Location = New System.Drawing.Point(6, 49)
    Me.LabelDescription.Name = "LabelDescription"
    Me.LabelDescription.Size = New System.Drawing.Size(60, 13)
    Me.LabelDescription.TabIndex = 2
    Me.LabelDescription.Text = "Description"
    '
    'TaskDescription
    '
    Me.TaskDescription.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.TaskDescription.Location = New System.Drawing.Point(87, 46)
    Me.TaskDescription.Multiline = True
    Me.TaskDescription.Name = "TaskDescription"
    Me.TaskDescription.Size = New System.Drawing.Size(440, 66)
    Me.TaskDescription.TabIndex = 1
    '
    'LabelNextRunTime
    '
    Me.LabelNextRunTime.AutoSize = True
    Me.LabelNextRunTime.Location = New System.Drawing.Point(6, 48)
    Me.LabelNextRunTime.Name = "LabelNextRunTime"
    Me.LabelNextRunTime.Size = New System.Drawing.Size(78, 13)
    Me.LabelNextRunTime.TabIndex = 9
    Me.LabelNextRunTime.Text = "Next Run Time"
    '
    'LabelLastRunTime
    '
    Me.LabelLastRunTime.AutoSize = True
    Me.LabelLastRunTime.Location = New System.Drawing.Point(6, 22)
    Me.LabelLastRunTime.Name = "LabelLastRunTime"
    Me.LabelLastRunTime.Size = New System.Drawing.Size(76, 13)
    Me.LabelLastRunTime.TabIndex = 6
    Me.LabelLastRunTime.Text = "Last Run Time"
    '
    'LinkLabelRulesFile
    '
    Me.LinkLabelRulesFile.AutoSize = True
    Me.LinkLabelRulesFile.Location = New System.Drawing.Point(6, 121)
    Me.LinkLabelRulesFile.Name = "LinkLabelRulesFile"
    Me.LinkLabelRulesFile.Size = New System.Drawing.Size(53, 13)
    Me.LinkLabelRulesFile.TabIndex = 3
    Me.LinkLabelRulesFile.TabStop = True
    Me.LinkLabelRulesFile.Text = "Rules File"
    '
    'RulesFileName
    '
    Me.RulesFileName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.RulesFileName.Location = New System.Drawing.Point(87, 118)
    Me.RulesFileName.Name = "RulesFileName"
    Me.RulesFileName.Size = New System.Drawing.Size(440, 20)
    Me.RulesFileName.TabIndex = 4
    '
    'TaskEnabled
    '
    Me.TaskEnabled.AutoSize = True
    Me.TaskEnabled.Location = New System.Drawing.Point(87, 144)
    Me.TaskEnabled.Name = "TaskEnabled"
    Me.TaskEnabled.Size = New System.Drawing.Size(102, 17)
    Me.TaskEnabled.TabIndex = 5
    Me.TaskEnabled.Text = "Task is Enabled"
    Me.TaskEnabled.UseVisualStyleBackColor = True
    '
    'ButtonDeleteTrigger
    '
    Me.ButtonDeleteTrigger.BackColor = System.Drawing.SystemColors.Control
    Me.ButtonDeleteTrigger.Location = New System.Drawing.Point(221, 12)
    Me.ButtonDeleteTrigger.Name = "ButtonDeleteTrigger"
    Me.ButtonDeleteTrigger.Size = New System.Drawing.Size(80, 23)
    Me.ButtonDeleteTrigger.TabIndex = 12
    Me.ButtonDeleteTrigger.Text = "Delete"
    Me.ButtonDeleteTrigger.UseVisualStyleBackColor = True
    '
    'ButtonAddTrigger
    '
    Me.ButtonAddTrigger.BackColor = System.Drawing.SystemColors.Control
    Me.ButtonAddTrigger.Location = New System.Drawing.Point(135, 12)
    Me.ButtonAddTrigger.Name = "ButtonAddTrigger"
    Me.ButtonAddTrigger.Size = New System.Drawing.Size(80, 23)
    Me.ButtonAddTrigger.TabIndex = 11
    Me.ButtonAddTrigger.Text = "Add"
    Me.ButtonAddTrigger.UseVisualStyleBackColor = True
    '
    'TriggersCombobox
    '
    Me.TriggersCombobox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.TriggersCombobox.FormattingEnabled = True
    Me.TriggersCombobox.Location = New System.Drawing.Point(6, 13)
    Me.TriggersCombobox.Name = "TriggersCombobox"
    Me.TriggersCombobox.Size = New System.Drawing.Size(123, 21)
    Me.TriggersCombobox.TabIndex = 10
    '
    'GroupBoxTriggerSettings
    '
    Me.GroupBoxTriggerSettings.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.GroupBoxTriggerSettings.Controls.Add(Me.LabelDelayTaskForMinutes)
    Me.GroupBoxTriggerSettings.Controls.Add(Me.DelayTaskFor)
    Me.GroupBoxTriggerSettings.Controls.Add(Me.LabelDelayTaskFor)
    Me.GroupBoxTriggerSettings.Controls.Add(Me.StartAtLogon)
    Me.GroupBoxTriggerSettings.Controls.Add(Me.StopAtDurationEnd)
    Me.GroupBoxTriggerSettings.Controls.Add(Me.RepeatDurationTimeType)
    Me.GroupBoxTriggerSettings.Controls.Add(Me.RepeatDuration)
    Me.GroupBoxTriggerSettings.Controls.Add(Me.LabelRepeatTask2)
    Me.GroupBoxTriggerSettings.Controls.Add(Me.RepeatInterval)
    Me.GroupBoxTriggerSettings.Controls.Add(Me.RepeatTask)
    Me.GroupBoxTriggerSettings.Controls.Add(Me.TriggerEnabled)
    Me.GroupBoxTriggerSettings.Controls.Add(Me.StartTime)
    Me.GroupBoxTriggerSettings.Controls.Add(Me.StartDate)
    Me.GroupBoxTriggerSettings.Controls.Add(Me.LabelStartTime)
    Me.GroupBoxTriggerSettings.Controls.Add(Me.Sunday)
    Me.GroupBoxTriggerSettings.Controls.Add(Me.Saturday)
    Me.GroupBoxTriggerSettings.Controls.Add(Me.Wednesday)
    Me.GroupBoxTriggerSettings.Controls.Add(Me.Friday)
    Me.GroupBoxTriggerSettings.Controls.Add(Me.Tuesday)
    Me.GroupBoxTriggerSettings.Controls.Add(Me.Thursday)
    Me.GroupBoxTriggerSettings.Controls.Add(Me.Monday)
    Me.GroupBoxTriggerSettings.Controls.Add(Me.LabelWeeksOn)
    Me.GroupBoxTriggerSettings.Controls.Add(Me.WeekOccurrence)
    Me.GroupBoxTriggerSettings.Controls.Add(Me.LabelRecurEveryWeek)
    Me.GroupBoxTriggerSettings.Controls.Add(Me.LabelDays)
    Me.GroupBoxTriggerSettings.Controls.Add(Me.DayOccurrence)
    Me.GroupBoxTriggerSettings.Controls.Add(Me.LabelRecurEveryDay)
    Me.GroupBoxTriggerSettings.Controls.Add(Me.StartWeekly)
    Me.GroupBoxTriggerSettings.Controls.Add(Me.StartDaily)
    Me.GroupBoxTriggerSettings.Location = New System.Drawing.Point(6, 41)
    Me.GroupBoxTriggerSettings.Name = "GroupBoxTriggerSettings"
    Me.GroupBoxTriggerSettings.Size = New System.Drawing.Size(550, 244)
    Me.GroupBoxTriggerSettings.TabIndex = 26
    Me.GroupBoxTriggerSettings.TabStop = False
    Me.GroupBoxTriggerSettings.Text = "Settings"
    '
    'LabelDelayTaskForMinutes
    '
    Me.LabelDelayTaskForMinutes.AutoSize = True
    Me.LabelDelayTaskForMinutes.Location = New System.Drawing.Point(230, 22)
    Me.LabelDelayTaskForMinutes.Name = "LabelDelayTaskForMinutes"
    Me.LabelDelayTaskForMinutes.Size = New System.Drawing.Size(43, 13)
    Me.LabelDelayTaskForMinutes.TabIndex = 53
    Me.LabelDelayTaskForMinutes.Text = "minutes"
    '
    'DelayTaskFor
    '
    Me.DelayTaskFor.Location = New System.Drawing.Point(181, 19)
    Me.DelayTaskFor.Maximum = New Decimal(New Integer() {1440, 0, 0, 0})
    Me.DelayTaskFor.Name = "DelayTaskFor"
    Me.DelayTaskFor.Size = New System.Drawing.Size(46, 20)
    Me.DelayTaskFor.TabIndex = 24
    Me.DelayTaskFor.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
    '
    'LabelDelayTaskFor
    '
    Me.LabelDelayTaskFor.AutoSize = True
    Me.LabelDelayTaskFor.Location = New System.Drawing.Point(105, 22)
    Me.LabelDelayTaskFor.Name = "LabelDelayTaskFor"
    Me.LabelDelayTaskFor.Size = New System.Drawing.Size(72, 13)
    Me.LabelDelayTaskFor.TabIndex = 51
    Me.LabelDelayTaskFor.Text = "Delay task for"
    '
    'StartAtLogon
    '
    Me.StartAtLogon.AutoSize = True
    Me.StartAtLogon.Location = New System.Drawing.Point(15, 20)
    Me.StartAtLogon.Name = "StartAtLogon"
    Me.StartAtLogon.Size = New System.Drawing.Size(91, 17)
    Me.StartAtLogon.TabIndex = 23
    Me.StartAtLogon.TabStop = True
    Me.StartAtLogon.Text = "Start at log on"
    Me.StartAtLogon.UseVisualStyleBackColor = True
    '
    'StopAtDurationEnd
    '
    Me.StopAtDurationEnd.AutoSize = True
    Me.StopAtDurationEnd.Location = New System.Drawing.Point(12, 194)
    Me.StopAtDurationEnd.Name = "StopAtDurationEnd"
    Me.StopAtDurationEnd.Size = New System.Drawing.Size(259, 17)
    Me.StopAtDurationEnd.TabIndex = 49
    Me.StopAtDurationEnd.Text = "Stop all running tasks at end of repetition duration"
    Me.StopAtDurationEnd.UseVisualStyleBackColor = True
    '
    'RepeatDurationTimeType
    '
    Me.RepeatDurationTimeType.AutoCompleteCustomSource.AddRange(New String() {"Days", "Months", "Years"})
    Me.RepeatDurationTimeType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.RepeatDurationTimeType.FormattingEnabled = True
    Me.RepeatDurationTimeType.Items.AddRange(New Object() {"minutes", "hours", "days"})
    Me.RepeatDurationTimeType.Location = New System.Drawing.Point(370, 169)
    Me.RepeatDurationTimeType.Name = "RepeatDurationTimeType"
    Me.RepeatDurationTimeType.Size = New System.Drawing.Size(118, 21)
    Me.RepeatDurationTimeType.TabIndex = 48
    '
    'RepeatDuration
    '
    Me.RepeatDuration.Location = New System.Drawing.Point(302, 170)
    Me.RepeatDuration.Maximum = New Decimal(New Integer() {999999, 0, 0, 0})
    Me.RepeatDuration.Name = "RepeatDuration"
    Me.RepeatDuration.Size = New System.Drawing.Size(58, 20)
    Me.RepeatDuration.TabIndex = 47
    Me.RepeatDuration.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
    Me.RepeatDuration.Value = New Decimal(New Integer() {1, 0, 0, 0})
    '
    'LabelRepeatTask2
    '
    Me.LabelRepeatTask2.AutoSize = True
    Me.LabelRepeatTask2.Location = New System.Drawing.Point(172, 172)
    Me.LabelRepeatTask2.Name = "LabelRepeatTask2"
    Me.LabelRepeatTask2.Size = New System.Drawing.Size(120, 13)
    Me.LabelRepeatTask2.TabIndex = 46
    Me.LabelRepeatTask2.Text = "minutes for a duration of"
    '
    'RepeatInterval
    '
    Me.RepeatInterval.Location = New System.Drawing.Point(105, 170)
    Me.RepeatInterval.Maximum = New Decimal(New Integer() {44640, 0, 0, 0})
    Me.RepeatInterval.Name = "RepeatInterval"
    Me.RepeatInterval.Size = New System.Drawing.Size(61, 20)
    Me.RepeatInterval.TabIndex = 45
    Me.RepeatInterval.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
    Me.RepeatInterval.Value = New Decimal(New Integer() {60, 0, 0, 0})
    '
    'RepeatTask
    '
    Me.RepeatTask.AutoSize = True
    Me.RepeatTask.Location = New System.Drawing.Point(12, 171)
    Me.RepeatTask.Name = "RepeatTask"
    Me.RepeatTask.Size = New System.Drawing.Size(67, 17)
    Me.RepeatTask.TabIndex = 44
    Me.RepeatTask.Text = "Rep. ev."
    Me.RepeatTask.UseVisualStyleBackColor = True
    '
    'TriggerEnabled
    '
    Me.TriggerEnabled.AutoSize = True
    Me.TriggerEnabled.Location = New System.Drawing.Point(12, 217)
    Me.TriggerEnabled.Name = "TriggerEnabled"
    Me.TriggerEnabled.Size = New System.Drawing.Size(111, 17)
    Me.TriggerEnabled.TabIndex = 50
    Me.TriggerEnabled.Text = "Trigger is Enabled"
    Me.TriggerEnabled.UseVisualStyleBackColor = True
    '
    'StartTime
    '
    Me.StartTime.Format = System.Windows.Forms.DateTimePickerFormat.Time
    Me.StartTime.Location = New System.Drawing.Point(206, 141)
    Me.StartTime.Name = "StartTime"
    Me.StartTime.ShowUpDown = True
    Me.StartTime.Size = New System.Drawing.Size(86, 20)
    Me.StartTime.TabIndex = 42
    '
    'StartDate
    '
    Me.StartDate.CustomFormat = "MM/dd/yyyy hh:mm:ss tt"
    Me.StartDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
    Me.StartDate.Location = New System.Drawing.Point(108, 141)
    Me.StartDate.Name = "StartDate"
    Me.StartDate.Size = New System.Drawing.Size(95, 20)
    Me.StartDate.TabIndex = 41
    '
    'LabelStartTime
    '
    Me.LabelStartTime.AutoSize = True
    Me.LabelStartTime.Location = New System.Drawing.Point(12, 144)
    Me.LabelStartTime.Name = "LabelStartTime"
    Me.LabelStartTime.Size = New System.Drawing.Size(55, 13)
    Me.LabelStartTime.TabIndex = 40
    Me.LabelStartTime.Text = "Start Time"
    '
    'Sunday
    '
    Me.Sunday.AutoSize = True
    Me.Sunday.Checked = True
    Me.Sunday.CheckState = System.Windows.Forms.CheckState.Checked
    Me.Sunday.Location = New System.Drawing.Point(108, 95)
    Me.Sunday.Name = "Sunday"
    Me.Sunday.Size = New System.Drawing.Size(62, 17)
    Me.Sunday.TabIndex = 33
    Me.Sunday.Text = "Sunday"
    Me.Sunday.UseVisualStyleBackColor = True
    '
    'Saturday
    '
    Me.Saturday.AutoSize = True
    Me.Saturday.Checked = True
    Me.Saturday.CheckState = System.Windows.Forms.CheckState.Checked
    Me.Saturday.Location = New System.Drawing.Point(302, 118)
    Me.Saturday.Name = "Saturday"
    Me.Saturday.Size = New System.Drawing.Size(68, 17)
    Me.Saturday.TabIndex = 39
    Me.Saturday.Text = "Saturday"
    Me.Saturday.UseVisualStyleBackColor = True
    '
    'Wednesday
    '
    Me.Wednesday.AutoSize = True
    Me.Wednesday.Checked = True
    Me.Wednesday.CheckState = System.Windows.Forms.CheckState.Checked
    Me.Wednesday.Location = New System.Drawing.Point(399, 95)
    Me.Wednesday.Name = "Wednesday"
    Me.Wednesday.Size = New System.Drawing.Size(83, 17)
    Me.Wednesday.TabIndex = 36
    Me.Wednesday.Text = "Wednesday"
    Me.Wednesday.UseVisualStyleBackColor = True
    '
    'Friday
    '
    Me.Friday.AutoSize = True
    Me.Friday.Checked = True
    Me.Friday.CheckState = System.Windows.Forms.CheckState.Checked
    Me.Friday.Location = New System.Drawing.Point(206, 118)
    Me.Friday.Name = "Friday"
    Me.Friday.Size = New System.Drawing.Size(54, 17)
    Me.Friday.TabIndex = 38
    Me.Friday.Text = "Friday"
    Me.Friday.UseVisualStyleBackColor = True
    '
    'Tuesday
    '
    Me.Tuesday.AutoSize = True
    Me.Tuesday.Checked = True
    Me.Tuesday.CheckState = System.Windows.Forms.CheckState.Checked
    Me.Tuesday.Location = New System.Drawing.Point(302, 95)
    Me.Tuesday.Name = "Tuesday"
    Me.Tuesday.Size = New System.Drawing.Size(67, 17)
    Me.Tuesday.TabIndex = 35
    Me.Tuesday.Text = "Tuesday"
    Me.Tuesday.UseVisualStyleBackColor = True
    '
    'Thursday
    '
    Me.Thursday.AutoSize = True
    Me.Thursday.Checked = True
    Me.Thursday.CheckState = System.Windows.Forms.CheckState.Checked
    Me.Thursday.Location = New System.Drawing.Point(108, 118)
    Me.Thursday.Name = "Thursday"
    Me.Thursday.Size = New System.Drawing.Size(70, 17)
    Me.Thursday.TabIndex = 37
    Me.Thursday.Text = "Thursday"
    Me.Thursday.UseVisualStyleBackColor = True
    '
    'Monday
    '
    Me.Monday.AutoSize = True
    Me.Monday.Checked = True
    Me.Monday.CheckState = System.Windows.Forms.CheckState.Checked
    Me.Monday.Location = New System.Drawing.Point(206, 95)
    Me.Monday.Name = "Monday"
    Me.Monday.Size = New System.Drawing.Size(64, 17)
    Me.Monday.TabIndex = 34
    Me.Monday.Text = "Monday"
    Me.Monday.UseVisualStyleBackColor = True
    '
    'LabelWeeksOn
    '
    Me.LabelWeeksOn.AutoSize = True
    Me.LabelWeeksOn.Location = New System.Drawing.Point(230, 68)
    Me.LabelWeeksOn.Name = "LabelWeeksOn"
    Me.LabelWeeksOn.Size = New System.Drawing.Size(62, 13)
    Me.LabelWeeksOn.TabIndex = 32
    Me.LabelWeeksOn.Text = "week(s) on:"
    '
    'WeekOccurrence
    '
    Me.WeekOccurrence.Location = New System.Drawing.Point(181, 66)
    Me.WeekOccurrence.Maximum = New Decimal(New Integer() {99, 0, 0, 0})
    Me.WeekOccurrence.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
    Me.WeekOccurrence.Name = "WeekOccurrence"
    Me.WeekOccurrence.Size = New System.Drawing.Size(46, 20)
    Me.WeekOccurrence.TabIndex = 30
    Me.WeekOccurrence.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
    Me.WeekOccurrence.Value = New Decimal(New Integer() {1, 0, 0, 0})
    '
    'LabelRecurEveryWeek
    '
    Me.LabelRecurEveryWeek.AutoSize = True
    Me.LabelRecurEveryWeek.Location = New System.Drawing.Point(105, 68)
    Me.LabelRecurEveryWeek.Name = "LabelRecurEveryWeek"
    Me.LabelRecurEveryWeek.Size = New System.Drawing.Size(65, 13)
    Me.LabelRecurEveryWeek.TabIndex = 31
    Me.LabelRecurEveryWeek.Text = "Recur every"
    '
    'LabelDays
    '
    Me.LabelDays.AutoSize = True
    Me.LabelDays.Location = New System.Drawing.Point(230, 45)
    Me.LabelDays.Name = "LabelDays"
    Me.LabelDays.Size = New System.Drawing.Size(35, 13)
    Me.LabelDays.TabIndex = 29
    Me.LabelDays.Text = "day(s)"
    '
    'DayOccurrence
    '
    Me.DayOccurrence.Location = New System.Drawing.Point(181, 43)
    Me.DayOccurrence.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
    Me.DayOccurrence.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
    Me.DayOccurrence.Name = "DayOccurrence"
    Me.DayOccurrence.Size = New System.Drawing.Size(46, 20)
    Me.DayOccurrence.TabIndex = 26
    Me.DayOccurrence.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
    Me.DayOccurrence.Value = New Decimal(New Integer() {1, 0, 0, 0})
    '
    'LabelRecurEveryDay
    '
    Me.LabelRecurEveryDay.AutoSize = True
    Me.LabelRecurEveryDay.Location = New System.Drawing.Point(105, 45)
    Me.LabelRecurEveryDay.Name = "LabelRecurEveryDay"
    Me.LabelRecurEveryDay.Size = New System.Drawing.Size(65, 13)
    Me.LabelRecurEveryDay.TabIndex = 27
    Me.LabelRecurEveryDay.Text = "Recur every"
    '
    'StartWeekly
    '
    Me.StartWeekly.AutoSize = True
    Me.StartWeekly.Location = New System.Drawing.Point(15, 66)
    Me.StartWeekly.Name = "StartWeekly"
    Me.StartWeekly.Size = New System.Drawing.Size(86, 17)
    Me.StartWeekly.TabIndex = 28
    Me.StartWeekly.TabStop = True
    Me.StartWeekly.Text = "Start Weekly"
    Me.StartWeekly.UseVisualStyleBackColor = True
    '
    'StartDaily
    '
    Me.StartDaily.AutoSize = True
    Me.StartDaily.Location = New System.Drawing.Point(15, 43)
    Me.StartDaily.Name = "StartDaily"
    Me.StartDaily.Size = New System.Drawing.Size(73, 17)
    Me.StartDaily.TabIndex = 25
    Me.StartDaily.TabStop = True
    Me.StartDaily.Text = "Start Daily"
    Me.StartDaily.UseVisualStyleBackColor = True
    '
    'Cancel_Button
    '
    Me.Cancel_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.Cancel_Button.BackColor = System.Drawing.SystemColors.Control
    Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
    Me.Cancel_Button.Location = New System.Drawing.Point(482, 336)
    Me.Cancel_Button.Name = "Cancel_Button"
    Me.Cancel_Button.Size = New System.Drawing.Size(80, 23)
    Me.Cancel_Button.TabIndex = 10
    Me.Cancel_Button.Text = "Cancel"
    Me.Cancel_Button.UseVisualStyleBackColor = True
    '
    'OKButton
    '
    Me.OKButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.OKButton.BackColor = System.Drawing.SystemColors.Control
    Me.OKButton.ImageAlign = System.Drawing.ContentAlignment.BottomLeft
    Me.OKButton.Location = New System.Drawing.Point(396, 336)
    Me.OKButton.Name = "OKButton"
    Me.OKButton.Size = New System.Drawing.Size(80, 23)
    Me.OKButton.TabIndex = 9
    Me.OKButton.Text = "OK"
    Me.OKButton.UseVisualStyleBackColor = True
    '
    'OpenFileDialog1
    '
    Me.OpenFileDialog1.FileName = "OpenFileDialog1"
    '
    'TabControl1
    '
    Me.TabControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.TabControl1.Controls.Add(Me.TabGeneral)
    Me.TabControl1.Controls.Add(Me.Triggers)
    Me.TabControl1.Location = New System.Drawing.Point(7, 7)
    Me.TabControl1.Name = "TabControl1"
    Me.TabControl1.SelectedIndex = 0
    Me.TabControl1.Size = New System.Drawing.Size(555, 324)
    Me.TabControl1.TabIndex = 11
    '
    'TabGeneral
    '
    Me.TabGeneral.Controls.Add(Me.GroupBoxRunTimes)
    Me.TabGeneral.Controls.Add(Me.GroupBoxGeneral)
    Me.TabGeneral.Location = New System.Drawing.Point(4, 22)
    Me.TabGeneral.Name = "TabGeneral"
    Me.TabGeneral.Padding = New System.Windows.Forms.Padding(3)
    Me.TabGeneral.Size = New System.Drawing.Size(547, 298)
    Me.TabGeneral.TabIndex = 0
    Me.TabGeneral.Text = "General"
    Me.TabGeneral.UseVisualStyleBackColor = True
    '
    'GroupBoxRunTimes
    '
    Me.GroupBoxRunTimes.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.GroupBoxRunTimes.Controls.Add(Me.TextBoxNextRunTime)
    Me.GroupBoxRunTimes.Controls.Add(Me.TextBoxLastRunTime)
    Me.GroupBoxRunTimes.Controls.Add(Me.LabelLastRunTime)
    Me.GroupBoxRunTimes.Controls.Add(Me.LabelNextRunTime)
    Me.GroupBoxRunTimes.Location = New System.Drawing.Point(6, 207)
    Me.GroupBoxRunTimes.Name = "GroupBoxRunTimes"
    Me.GroupBoxRunTimes.Size = New System.Drawing.Size(533, 78)
    Me.GroupBoxRunTimes.TabIndex = 12
    Me.GroupBoxRunTimes.TabStop = False
    Me.GroupBoxRunTimes.Text = "Run Times"
    '
    'TextBoxNextRunTime
    '
    Me.TextBoxNextRunTime.Location = New System.Drawing.Point(108, 45)
    Me.TextBoxNextRunTime.Name = "TextBoxNextRunTime"
    Me.TextBoxNextRunTime.ReadOnly = True
    Me.TextBoxNextRunTime.Size = New System.Drawing.Size(68, 20)
    Me.TextBoxNextRunTime.TabIndex = 12
    Me.TextBoxNextRunTime.WordWrap = False
    '
    'TextBoxLastRunTime
    '
    Me.TextBoxLastRunTime.Location = New System.Drawing.Point(108, 19)
    Me.TextBoxLastRunTime.Name = "TextBoxLastRunTime"
    Me.TextBoxLastRunTime.ReadOnly = True
    Me.TextBoxLastRunTime.Size = New System.Drawing.Size(68, 20)
    Me.TextBoxLastRunTime.TabIndex = 11
    Me.TextBoxLastRunTime.WordWrap = False
    '
    'GroupBoxGeneral
    '
    Me.GroupBoxGeneral.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.GroupBoxGeneral.Controls.Add(Me.RunWithHighestPrivileges)
    Me.GroupBoxGeneral.Controls.Add(Me.RulesFileName)
    Me.GroupBoxGeneral.Controls.Add(Me.TaskEnabled)
    Me.GroupBoxGeneral.Controls.Add(Me.TaskDescription)
    Me.GroupBoxGeneral.Controls.Add(Me.LinkLabelRulesFile)
    Me.GroupBoxGeneral.Controls.Add(Me.LabelName)
    Me.GroupBoxGeneral.Controls.Add(Me.LabelDescription)
    Me.GroupBoxGeneral.Controls.Add(Me.TaskName)
    Me.GroupBoxGeneral.Location = New System.Drawing.Point(6, 8)
    Me.GroupBoxGeneral.Name = "GroupBoxGeneral"
    Me.GroupBoxGeneral.Size = New System.Drawing.Size(533, 193)
    Me.GroupBoxGeneral.TabIndex = 11
    Me.GroupBoxGeneral.TabStop = False
    Me.GroupBoxGeneral.Text = "General"
    '
    'RunWithHighestPrivileges
    '
    Me.RunWithHighestPrivileges.AutoSize = True
    Me.RunWithHighestPrivileges.Location = New System.Drawing.Point(87, 167)
    Me.RunWithHighestPrivileges.Name = "RunWithHighestPrivileges"
    Me.RunWithHighestPrivileges.Size = New System.Drawing.Size(153, 17)
    Me.RunWithHighestPrivileges.TabIndex = 6
    Me.RunWithHighestPrivileges.Text = "Run with highest Privileges"
    Me.RunWithHighestPrivileges.UseVisualStyleBackColor = True
    '
    'Triggers
    '
    Me.Triggers.Controls.Add(Me.ButtonDeleteTrigger)
    Me.Triggers.Controls.Add(Me.GroupBoxTriggerSettings)
    Me.Triggers.Controls.Add(Me.ButtonAddTrigger)
    Me.Triggers.Controls.Add(Me.TriggersCombobox)
    Me.Triggers.Location = New System.Drawing.Point(4, 22)
    Me.Triggers.Name = "Triggers"
    Me.Triggers.Padding = New System.Windows.Forms.Padding(3)
    Me.Triggers.Size = New System.Drawing.Size(547, 298)
    Me.Triggers.TabIndex = 1
    Me.Triggers.Text = "Triggers"
    Me.Triggers.UseVisualStyleBackColor = True
    '
    'CreateTaskForm
    '
    Me.AcceptButton = Me.OKButton
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.CancelButton = Me.Cancel_Button
    Me.ClientSize = New System.Drawing.Size(568, 364)
    Me.Controls.Add(Me.TabControl1)
    Me.Controls.Add(Me.Cancel_Button)
    Me.Controls.Add(Me.OKButton)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "CreateTaskForm"
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
    Me.Text = "Scheduled Sync Task"
    Me.GroupBoxTriggerSettings.ResumeLayout(False)
    Me.GroupBoxTriggerSettings.PerformLayout()
    CType(Me.DelayTaskFor, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.RepeatDuration, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.RepeatInterval, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.WeekOccurrence, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.DayOccurrence, System.ComponentModel.ISupportInitialize).EndInit()
    Me.TabControl1.ResumeLayout(False)
    Me.TabGeneral.ResumeLayout(False)
    Me.GroupBoxRunTimes.ResumeLayout(False)
    Me.GroupBoxRunTimes.PerformLayout()
    Me.GroupBoxGeneral.ResumeLayout(False)
    Me.GroupBoxGeneral.PerformLayout()
    Me.Triggers.ResumeLayout(False)
    Me.ResumeLayout(False)

  End Sub
  Friend WithEvents TaskName As System.Windows.Forms.TextBox
  Friend WithEvents LabelName As System.Windows.Forms.Label
  Friend WithEvents LabelDescription As System.Windows.Forms.Label
  Friend WithEvents TaskDescription As System.Windows.Forms.TextBox
  Friend WithEvents Cancel_Button As System.Windows.Forms.Button
  Friend WithEvents OKButton As System.Windows.Forms.Button
  Friend WithEvents TriggersCombobox As System.Windows.Forms.ComboBox
  Friend WithEvents GroupBoxTriggerSettings As System.Windows.Forms.GroupBox
  Friend WithEvents StartTime As System.Windows.Forms.DateTimePicker
  Friend WithEvents StartDate As System.Windows.Forms.DateTimePicker
  Friend WithEvents LabelStartTime As System.Windows.Forms.Label
  Friend WithEvents Sunday As System.Windows.Forms.CheckBox
  Friend WithEvents Saturday As System.Windows.Forms.CheckBox
  Friend WithEvents Wednesday As System.Windows.Forms.CheckBox
  Friend WithEvents Friday As System.Windows.Forms.CheckBox
  Friend WithEvents Tuesday As System.Windows.Forms.CheckBox
  Friend WithEvents Thursday As System.Windows.Forms.CheckBox
  Friend WithEvents Monday As System.Windows.Forms.CheckBox
  Friend WithEvents LabelWeeksOn As System.Windows.Forms.Label
  Friend WithEvents WeekOccurrence As System.Windows.Forms.NumericUpDown
  Friend WithEvents LabelRecurEveryWeek As System.Windows.Forms.Label
  Friend WithEvents LabelDays As System.Windows.Forms.Label
  Friend WithEvents DayOccurrence As System.Windows.Forms.NumericUpDown
  Friend WithEvents LabelRecurEveryDay As System.Windows.Forms.Label
  Friend WithEvents StartWeekly As System.Windows.Forms.RadioButton
  Friend WithEvents StartDaily As System.Windows.Forms.RadioButton
  Friend WithEvents ButtonDeleteTrigger As System.Windows.Forms.Button
  Friend WithEvents ButtonAddTrigger As System.Windows.Forms.Button
  Friend WithEvents TaskEnabled As System.Windows.Forms.CheckBox
  Friend WithEvents RulesFileName As System.Windows.Forms.TextBox
  Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
  Friend WithEvents TriggerEnabled As System.Windows.Forms.CheckBox
  Friend WithEvents RepeatTask As System.Windows.Forms.CheckBox
  Friend WithEvents RepeatInterval As System.Windows.Forms.NumericUpDown
  Friend WithEvents LabelRepeatTask2 As System.Windows.Forms.Label
  Friend WithEvents RepeatDuration As System.Windows.Forms.NumericUpDown
  Friend WithEvents StopAtDurationEnd As System.Windows.Forms.CheckBox
  Friend WithEvents RepeatDurationTimeType As System.Windows.Forms.ComboBox
  Friend WithEvents StartAtLogon As System.Windows.Forms.RadioButton
  Friend WithEvents LabelDelayTaskForMinutes As System.Windows.Forms.Label
  Friend WithEvents DelayTaskFor As System.Windows.Forms.NumericUpDown
  Friend WithEvents LabelDelayTaskFor As System.Windows.Forms.Label
  Friend WithEvents LinkLabelRulesFile As System.Windows.Forms.LinkLabel
  Friend WithEvents LabelLastRunTime As System.Windows.Forms.Label
  Friend WithEvents LabelNextRunTime As System.Windows.Forms.Label
  Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
  Friend WithEvents TabGeneral As System.Windows.Forms.TabPage
  Friend WithEvents Triggers As System.Windows.Forms.TabPage
  Friend WithEvents GroupBoxRunTimes As System.Windows.Forms.GroupBox
  Friend WithEvents GroupBoxGeneral As System.Windows.Forms.GroupBox
  Friend WithEvents TextBoxLastRunTime As System.Windows.Forms.TextBox
  Friend WithEvents TextBoxNextRunTime As System.Windows.Forms.TextBox
  Friend WithEvents RunWithHighestPrivileges As System.Windows.Forms.CheckBox
End Class

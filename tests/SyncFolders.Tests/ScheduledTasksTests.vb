Imports System.Windows.Forms
Imports Microsoft.Win32.TaskScheduler

''' <summary>
''' A rules file gets a scheduled task in the task dialog; the task commands of the main window
''' show whether the current file has one.
''' </summary>
Public Class ScheduledTasksTests

    <Fact>
    Public Sub DailyTaskIsCreatedReopenedChangedToWeeklyAndDeleted()
        Dim Folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
        Dim RulesFile As String = Path.Combine(Folder, "Backup.rls")
        File.WriteAllText(RulesFile, "")
        Environment.SetEnvironmentVariable("TASKSCHEDULER_STANDIN_FOLDER", Folder)
        Dim Main As MainForm = TheMainForm()
        ' The task commands follow the current rules file.
        Dim MainShows = Function(HasTask As Boolean)
                            CallPrivate(Main, "SetFileVariables", RulesFile, False)
                            Return WaitUntil(Function() Main.ToolStripDeleteTask.Enabled = HasTask AndAlso Main.ToolStripCreateOrEditTask.Tag = If(HasTask, "LabelEditScheduledTask", "LabelCreateScheduledTask"))
                        End Function
        Assert.True(MainShows(False))

        Dim TaskName As String
        Using Dialog As CreateTaskForm = OpenTaskDialog(RulesFile, "")
            Assert.True(Dialog.StartDaily.Checked)
            Dialog.DayOccurrence.Value = 2
            Assert.Equal(GetResourceString("Message0155", Dialog.TaskName.Text), Answered(AddressOf Dialog.OKButton.PerformClick).Single)
            TaskName = Dialog.CreatedOrSavedTask.Name
        End Using
        Assert.True(MainShows(True))

        Using Dialog As CreateTaskForm = OpenTaskDialog(RulesFile, TaskName)
            Assert.True(Dialog.StartDaily.Checked)
            Assert.Equal(2D, Dialog.DayOccurrence.Value)
            Dialog.StartWeekly.Checked = True
            For Each Day As CheckBox In {Dialog.Sunday, Dialog.Monday, Dialog.Tuesday, Dialog.Wednesday, Dialog.Thursday, Dialog.Friday, Dialog.Saturday}
                Day.Checked = Day Is Dialog.Monday Or Day Is Dialog.Thursday
            Next
            Assert.Empty(Answered(AddressOf Dialog.OKButton.PerformClick))
        End Using

        Using Dialog As CreateTaskForm = OpenTaskDialog(RulesFile, TaskName)
            Assert.True(Dialog.StartWeekly.Checked)
            Assert.Equal({False, True, False, False, True, False, False}, {Dialog.Sunday.Checked, Dialog.Monday.Checked, Dialog.Tuesday.Checked, Dialog.Wednesday.Checked, Dialog.Thursday.Checked, Dialog.Friday.Checked, Dialog.Saturday.Checked})
            ' The only trigger stays, with the program's message.
            Assert.Equal(GetResourceString("Message0151"), Answered(Sub() CallPrivate(Dialog, "ButtonDeleteTrigger_Click", Nothing, EventArgs.Empty)).Single)
            Assert.Equal(1, Dialog.TriggersCombobox.Items.Count)
        End Using

        Assert.Equal(GetResourceString("MessageDeleteScheduledTask", TaskName), Answered(AddressOf Main.ToolStripDeleteTask.PerformClick).Single)
        Assert.True(WaitUntil(Function() Not Main.ToolStripDeleteTask.Enabled))
        Assert.False(ScheduledTasks.ScheduledTaskExists(New TaskService, TaskName, Nothing))
        Environment.SetEnvironmentVariable("TASKSCHEDULER_STANDIN_FOLDER", Nothing)
        Directory.Delete(Folder, True)
    End Sub

    ''' <summary>
    ''' The task dialog for the rules file as the main window opens it: a new task, or the named one.
    ''' </summary>
    Private Function OpenTaskDialog(ByVal RulesFile As String, ByVal TaskName As String) As CreateTaskForm
        Dim Dialog As New CreateTaskForm With {.AllowedToChangeFileName = False, .StartUpType = If(TaskName = "", CreateTaskForm.START_UP_TYPE.CreateTask, CreateTaskForm.START_UP_TYPE.EditTask)}
        Dialog.RulesFileName.Text = RulesFile
        Dialog.TaskName.Text = TaskName
        Dialog.Show()
        ' The trigger fields are written back when the focus leaves them, as OK does.
        Dialog.TabControl1.SelectedIndex = 1
        Dialog.StartTime.Focus()
        Return Dialog
    End Function

End Class

Imports System.ComponentModel
Imports Microsoft.Win32.TaskScheduler

Partial Public Class MainForm

#Region "Scheduled tasks"

  ''' <summary>
  ''' The name of the scheduled task of the current rules file as ScheduledTaskExistsWorker found it,
  ''' "" when the file has none.
  ''' </summary>
  Private ScheduledTaskOfCurrentRulesFile As String = ""

  ''' <summary>
  ''' Opens the task dialog for the current rules file: its task when it has one, else a new task.
  ''' </summary>
  Private Sub ToolStripCreateOrEditTask_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButtonCreateOrEditTask.Click, ToolStripCreateOrEditTask.Click

    Using TaskForm As New CreateTaskForm
      TaskForm.RulesFileName.Text = CurrentFileNameRules
      TaskForm.AllowedToChangeFileName = False
      If ScheduledTaskOfCurrentRulesFile > "" Then
        TaskForm.StartUpType = CreateTaskForm.START_UP_TYPE.EditTask
        TaskForm.TaskName.Text = ScheduledTaskOfCurrentRulesFile
      Else
        TaskForm.StartUpType = CreateTaskForm.START_UP_TYPE.CreateTask
      End If
      TaskForm.ShowDialog(Me)
    End Using
    CheckIfScheduledTaskExists()
  End Sub

  Private Sub ToolStripDeleteTask_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripDeleteTask.Click

    If MsgBoxEx(GetResourceString("MessageDeleteScheduledTask", ScheduledTaskOfCurrentRulesFile), MsgBoxStyle.YesNo Or MsgBoxStyle.Question) <> MsgBoxResult.Yes Then Exit Sub
    Try
      CurrentTaskService.RootFolder.DeleteTask(ScheduledTaskOfCurrentRulesFile)
    Catch ex As Exception
      MsgBoxEx(GetResourceString("MessageScheduledTaskNotDeleted", ScheduledTaskOfCurrentRulesFile, MessageWithoutDot(ex.Message)), MsgBoxStyle.Information)
    End Try
    CheckIfScheduledTaskExists()
  End Sub

  Private Sub ScheduledTasksToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ScheduledTasksToolStripMenuItem.Click
    ShowScheduledTasks()
  End Sub

  ''' <summary>
  ''' Looks in the background for the task of the current rules file; the task commands show the
  ''' result. A check that is running rechecks when it ends, if the file has changed meanwhile.
  ''' </summary>
  Friend Sub CheckIfScheduledTaskExists()

    If IsNothing(CurrentTaskService) Then Exit Sub
    If IsNothing(ScheduledTaskExistsWorker) Then ScheduledTaskExistsWorker = New BackgroundWorker
    If Not ScheduledTaskExistsWorker.IsBusy Then ScheduledTaskExistsWorker.RunWorkerAsync(CurrentFileNameRules & "")
  End Sub

  ''' <summary>
  ''' Runs on a worker thread: e.Result is {rules file, name of its task or ""}.
  ''' </summary>
  Private Sub ScheduledTaskExistsWorker_DoWork(ByVal sender As Object, ByVal e As DoWorkEventArgs) Handles ScheduledTaskExistsWorker.DoWork
    Dim RulesFile As String = CStr(e.Argument)
    Dim TaskName As String = ""

    If RulesFile > "" Then
      For Each eTask As Task In CurrentTaskService.RootFolder.Tasks
        If String.Compare(RulesFileOfScheduledTask(eTask), RulesFile, True) = 0 Then
          TaskName = eTask.Name
          Exit For
        End If
      Next
    End If
    e.Result = New String() {RulesFile, TaskName}
  End Sub

  ''' <summary>
  ''' The create-or-edit commands say "Edit" and show the change image when the file has a task;
  ''' only then can it be deleted. A failed check counts as no task.
  ''' </summary>
  Private Sub ScheduledTaskExistsWorker_RunWorkerCompleted(ByVal sender As Object, ByVal e As RunWorkerCompletedEventArgs) Handles ScheduledTaskExistsWorker.RunWorkerCompleted

    ScheduledTaskOfCurrentRulesFile = ""
    If IsNothing(e.Error) Then
      If CType(e.Result, String())(0) <> CurrentFileNameRules & "" Then
        CheckIfScheduledTaskExists()
        Exit Sub
      End If
      ScheduledTaskOfCurrentRulesFile = CType(e.Result, String())(1)
    End If

    If ScheduledTaskOfCurrentRulesFile > "" Then
      ToolStripCreateOrEditTask.Tag = "LabelEditScheduledTask"
      ToolStripCreateOrEditTask.Image = My.Resources.ChangeScheduledTask
    Else
      ToolStripCreateOrEditTask.Tag = "LabelCreateScheduledTask"
      ToolStripCreateOrEditTask.Image = My.Resources.AddScheduledTask
    End If
    ToolStripCreateOrEditTask.Text = GetResourceString(ToolStripCreateOrEditTask.Tag)
    ToolStripButtonCreateOrEditTask.Image = ToolStripCreateOrEditTask.Image
    ToolStripButtonCreateOrEditTask.ToolTipText = ToolStripCreateOrEditTask.Text
    ToolStripDeleteTask.Enabled = ScheduledTaskOfCurrentRulesFile > ""
  End Sub

  ''' <summary>
  ''' Returns whether scheduled synchronization tasks exist. Migrate changes those that start the
  ''' program from another path to start this copy, once: it resets the option.
  ''' </summary>
  Private Function CheckIfScheduledTasksAreAvailable(ByVal Migrate As Boolean) As Boolean
    Dim TasksAreAvailable As Boolean = False
    Dim eAction As ExecAction

    If IsNothing(CurrentTaskService) Then Return False
    Try
      For Each eTask As Task In CurrentTaskService.RootFolder.Tasks
        If Not IsNothing(RulesFileOfScheduledTask(eTask)) Then
          TasksAreAvailable = True
          eAction = eTask.Definition.Actions(0)
          If Migrate AndAlso String.Compare(eAction.Path.Trim(Chr(34)), Application.ExecutablePath, True) <> 0 Then
            eTask.Definition.Actions.Clear()
            eTask.Definition.Actions.Add(New ExecAction(Chr(34) & Application.ExecutablePath & Chr(34), eAction.Arguments, Nothing))
            CurrentTaskService.RootFolder.RegisterTaskDefinition(eTask.Name, eTask.Definition)
          End If
        End If
      Next
    Catch ex As Exception
      ' Tasks that cannot be read or changed stay as they are.
    End Try
    If Migrate Then pCurrentOptions.MigrateScheduledTasks = False
    Return TasksAreAvailable
  End Function

#End Region

End Class

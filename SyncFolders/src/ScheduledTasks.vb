Imports System.IO
Imports Microsoft.Win32.TaskScheduler

''' <summary>
''' Scheduled synchronization tasks: tasks in the root folder of the task scheduler that start this
''' program on a rules file ("rules file" /background /synchronize, see CreateTaskForm).
''' </summary>
Module ScheduledTasks

  ''' <summary>
  ''' The units of a repetition duration, in the order of the items of
  ''' CreateTaskForm.RepeatDurationTimeType.
  ''' </summary>
  Public Enum EnumTimeTypes
    Minutes = 0
    Hours = 1
    Days = 2
  End Enum

  ''' <summary>
  ''' True when the root folder of the service holds a task of this name; FoundTask is then that
  ''' task, otherwise Nothing.
  ''' </summary>
  Public Function ScheduledTaskExists(ByVal iTaskService As TaskService, ByVal TaskName As String, ByRef FoundTask As Task) As Boolean
    Try
      FoundTask = iTaskService.GetTask(TaskName)
    Catch ex As Exception
      FoundTask = Nothing
    End Try
    Return Not IsNothing(FoundTask)
  End Function

  ''' <summary>
  ''' The rules file that the task synchronizes, or Nothing when its first action does not start
  ''' this program (by file name) with a quoted rules file.
  ''' </summary>
  Public Function RulesFileOfScheduledTask(ByVal iTask As Task) As String
    Dim eAction As ExecAction = Nothing
    Dim Arguments() As String

    If iTask.Definition.Actions.Count > 0 Then eAction = TryCast(iTask.Definition.Actions(0), ExecAction)
    If IsNothing(eAction) OrElse String.Compare(Path.GetFileName((eAction.Path & "").Trim(Chr(34))), Path.GetFileName(Application.ExecutablePath), True) <> 0 Then Return Nothing

    Arguments = (eAction.Arguments & "").Split(Chr(34))
    If Arguments.Length < 3 OrElse Arguments(0).Trim <> "" Then Return Nothing
    Return Arguments(1)
  End Function

  ''' <summary>
  ''' The run time as the task dialog shows it; "" when there is none (Date.MinValue, or the
  ''' scheduler's zero date of 1899).
  ''' </summary>
  Public Function ConvertTaskRunTime(ByVal RunTime As Date) As String
    If RunTime.Year < 1900 Then Return ""
    Return RunTime.ToString
  End Function

  ''' <summary>
  ''' Shows the scheduled synchronization tasks with their rules files and next run times.
  ''' </summary>
  Public Sub ShowScheduledTasks()
    Dim TaskList As String = ""

    Try
      For Each eTask As Task In New TaskService().RootFolder.Tasks
        If Not IsNothing(RulesFileOfScheduledTask(eTask)) Then
          TaskList &= vbCr & vbCr & eTask.Name & vbCr & RulesFileOfScheduledTask(eTask) & vbCr & _
                      GetResourceString("LabelNextRunTime") & ": " & ConvertTaskRunTime(eTask.NextRunTime)
        End If
      Next
    Catch ex As Exception
      MsgBoxEx(GetResourceString("Message0144") & vbCr & vbCr & GetResourceString("LabelErrorWithColon", MessageWithoutDot(ex.Message)), MsgBoxStyle.Information)
      Return
    End Try

    If TaskList = "" Then TaskList = vbCr & vbCr & GetResourceString("MessageNoScheduledTasks")
    MsgBoxEx(GetResourceString("LabelScheduledSyncTasks") & ":" & TaskList, MsgBoxStyle.Information)
  End Sub

End Module

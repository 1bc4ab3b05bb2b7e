' Stand-in for the Windows Task Scheduler library (Microsoft.Win32.TaskScheduler), used off Windows.
' The definition parts that the program sets or reads, with the scheduler's defaults.

Public Enum TaskLogonType
  Password = 1
  InteractiveToken = 3
End Enum

Public Enum TaskRunLevel
  LUA = 0
  Highest = 1
End Enum

Public Enum TaskInstancesPolicy
  IgnoreNew = 2
End Enum

''' <summary>
''' What a task does, when, as whom and with which settings.
''' </summary>
Public Class TaskDefinition

  ' Kept here and read by Task.Enabled.
  Friend Enabled As Boolean = True

  Public ReadOnly Property Actions As New ActionCollection
  Public ReadOnly Property Principal As New TaskPrincipal
  Public ReadOnly Property RegistrationInfo As New TaskRegistrationInfo
  Public ReadOnly Property Settings As New TaskSettings
  Public ReadOnly Property Triggers As New TriggerCollection

End Class

Public Class TaskRegistrationInfo
  Public Property Description As String
End Class

''' <summary>
''' The account the task runs under. UserId is filled with the current user at registration.
''' </summary>
Public Class TaskPrincipal

  Friend mUserId As String = ""

  Public Property LogonType As TaskLogonType = TaskLogonType.InteractiveToken
  Public Property RunLevel As TaskRunLevel = TaskRunLevel.LUA

  Public ReadOnly Property Account() As String
    Get
      Return mUserId
    End Get
  End Property

  Public ReadOnly Property DisplayName As String = ""
  Public ReadOnly Property GroupId As String = ""
  Public ReadOnly Property Id As String = "Author"

  Public ReadOnly Property UserId() As String
    Get
      Return mUserId
    End Get
  End Property

  Public Function RequiresPassword() As Boolean
    Return LogonType = TaskLogonType.Password
  End Function

End Class

Public Class TaskSettings
  Public Property AllowDemandStart As Boolean = True
  Public Property DisallowStartIfOnBatteries As Boolean = True
  Public Property MultipleInstances As TaskInstancesPolicy = TaskInstancesPolicy.IgnoreNew
  Public Property RunOnlyIfIdle As Boolean = False
  Public Property StartWhenAvailable As Boolean = False
  Public Property StopIfGoingOnBatteries As Boolean = True
  Public Property WakeToRun As Boolean = False
End Class

Public Class ActionCollection

  Friend ReadOnly Items As New List(Of ExecAction)

  Public ReadOnly Property Count() As Integer
    Get
      Return Items.Count
    End Get
  End Property

  Default Public ReadOnly Property Item(ByVal index As Integer) As ExecAction
    Get
      Return Items(index)
    End Get
  End Property

  Public Sub Add(ByVal action As ExecAction)
    Items.Add(action)
  End Sub

  Public Sub Clear()
    Items.Clear()
  End Sub

End Class

''' <summary>
''' Starts a program. The stand-in only keeps it.
''' </summary>
Public Class ExecAction

  Public Sub New(ByVal path As String, ByVal arguments As String, ByVal workingDirectory As String)
    Me.Path = path
    Me.Arguments = arguments
    Me.WorkingDirectory = workingDirectory
  End Sub

  Public ReadOnly Property Path As String
  Public ReadOnly Property Arguments As String
  Public ReadOnly Property WorkingDirectory As String

End Class

' Stand-in for the Windows Task Scheduler library (Microsoft.Win32.TaskScheduler), used off Windows.
' Registered tasks are kept as plain files in one folder; nothing is ever run.
Imports System.IO

''' <summary>
''' The task service. Its only folder is RootFolder.
''' </summary>
Public Class TaskService
  Implements IDisposable

  Private ReadOnly mRootFolder As New TaskFolder

  Public ReadOnly Property RootFolder() As TaskFolder
    Get
      Return mRootFolder
    End Get
  End Property

  ''' <summary>
  ''' A new, unregistered definition with the scheduler's defaults.
  ''' </summary>
  Public Function NewTask() As TaskDefinition
    Return New TaskDefinition
  End Function

  ''' <summary>
  ''' The task of this path ("\Name") or name, or Nothing when there is none.
  ''' </summary>
  Public Function GetTask(ByVal taskPath As String) As Task
    Dim FileName As String = TaskStore.FindTaskFile(taskPath)

    If FileName Is Nothing Then Return Nothing
    Return TaskStore.ReadTask(FileName)
  End Function

  ''' <summary>
  ''' Nothing is held open between calls, so there is nothing to release.
  ''' </summary>
  Public Sub Dispose() Implements IDisposable.Dispose
  End Sub

End Class

''' <summary>
''' The root folder, in which all tasks are registered.
''' </summary>
Public Class TaskFolder

  Public ReadOnly Property Tasks() As TaskCollection
    Get
      Return New TaskCollection(TaskStore.ReadAllTasks())
    End Get
  End Property

  ''' <summary>
  ''' Saves the definition under the name of path ("\Name" or "Name"), replacing a task of that name.
  ''' </summary>
  Public Function RegisterTaskDefinition(ByVal path As String, ByVal definition As TaskDefinition) As Task
    Return TaskStore.WriteTask(TaskStore.NameFromPath(path), definition)
  End Function

  ''' <summary>
  ''' Removes the task. A missing task throws FileNotFoundException when exceptionOnNotExists is set.
  ''' </summary>
  Public Sub DeleteTask(ByVal name As String, Optional ByVal exceptionOnNotExists As Boolean = True)
    Dim FileName As String = TaskStore.FindTaskFile(name)

    If FileName Is Nothing Then
      If exceptionOnNotExists Then Throw New FileNotFoundException("The system cannot find the file specified.", name)
      Return
    End If
    File.Delete(FileName)
  End Sub

End Class

''' <summary>
''' The registered tasks of a folder.
''' </summary>
Public Class TaskCollection
  Inherits System.Collections.ObjectModel.ReadOnlyCollection(Of Task)

  Friend Sub New(ByVal Tasks As IList(Of Task))
    MyBase.New(Tasks)
  End Sub

End Class

''' <summary>
''' A registered task, as read from its file.
''' </summary>
Public Class Task

  Private ReadOnly mName As String
  Private ReadOnly mDefinition As TaskDefinition

  Friend Sub New(ByVal Name As String, ByVal Definition As TaskDefinition)
    mName = Name
    mDefinition = Definition
  End Sub

  Public ReadOnly Property Name() As String
    Get
      Return mName
    End Get
  End Property

  Public ReadOnly Property Path() As String
    Get
      Return "\" & mName
    End Get
  End Property

  Public ReadOnly Property Definition() As TaskDefinition
    Get
      Return mDefinition
    End Get
  End Property

  ''' <summary>
  ''' Setting it saves the task at once.
  ''' </summary>
  Public Property Enabled() As Boolean
    Get
      Return mDefinition.Enabled
    End Get
    Set(ByVal value As Boolean)
      mDefinition.Enabled = value
      TaskStore.WriteTask(mName, mDefinition)
    End Set
  End Property

  ''' <summary>
  ''' Date.MinValue: the stand-in runs no task.
  ''' </summary>
  Public ReadOnly Property LastRunTime() As Date
    Get
      Return Date.MinValue
    End Get
  End Property

  ''' <summary>
  ''' The earliest coming run of the enabled triggers, or Date.MinValue when there is none (a disabled
  ''' task, logon triggers only, all triggers expired).
  ''' </summary>
  Public ReadOnly Property NextRunTime() As Date
    Get
      Dim rNext As Date = Date.MaxValue

      If mDefinition.Enabled Then
        For Each eTrigger As Trigger In mDefinition.Triggers.Items
          If eTrigger.Enabled Then rNext = Min(rNext, eTrigger.NextRunAfter(Now))
        Next
      End If
      Return If(rNext = Date.MaxValue, Date.MinValue, rNext)
    End Get
  End Property

  Private Shared Function Min(ByVal Date1 As Date, ByVal Date2 As Date) As Date
    Return If(Date1 < Date2, Date1, Date2)
  End Function

End Class

''' <summary>
''' Reads and writes the task files: one XML file per task, named after the task, in the folder of
''' the environment variable TASKSCHEDULER_STANDIN_FOLDER or else LocalApplicationData/TaskSchedulerStandIn.
''' </summary>
Friend Module TaskStore

  Friend Function TaskFolderPath() As String
    Dim FolderPath As String = Environment.GetEnvironmentVariable("TASKSCHEDULER_STANDIN_FOLDER")

    If String.IsNullOrEmpty(FolderPath) Then
      FolderPath = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "TaskSchedulerStandIn")
    End If
    Return FolderPath
  End Function

  Friend Function NameFromPath(ByVal TaskPath As String) As String
    Return TaskPath.TrimStart("\"c)
  End Function

  ''' <summary>
  ''' The file of the task, found without regard to case as on Windows, or Nothing.
  ''' </summary>
  Friend Function FindTaskFile(ByVal TaskPath As String) As String
    If Not Directory.Exists(TaskFolderPath()) Then Return Nothing

    For Each FileName As String In Directory.GetFiles(TaskFolderPath(), "*.xml")
      If String.Equals(Path.GetFileNameWithoutExtension(FileName), NameFromPath(TaskPath), StringComparison.OrdinalIgnoreCase) Then Return FileName
    Next
    Return Nothing
  End Function

  Friend Function ReadAllTasks() As List(Of Task)
    Dim rTasks As New List(Of Task)

    If Directory.Exists(TaskFolderPath()) Then
      For Each FileName As String In Directory.GetFiles(TaskFolderPath(), "*.xml")
        rTasks.Add(ReadTask(FileName))
      Next
    End If
    Return rTasks
  End Function

  ''' <summary>
  ''' Saves the definition and returns the task read back from its file. A registration without a
  ''' user gets the current user, as Windows does.
  ''' </summary>
  Friend Function WriteTask(ByVal Name As String, ByVal Definition As TaskDefinition) As Task
    Dim OldFile As String = FindTaskFile(Name)
    Dim NewFile As String = Path.Combine(TaskFolderPath(), Name & ".xml")

    If String.IsNullOrEmpty(Definition.Principal.UserId) Then Definition.Principal.mUserId = Environment.UserName

    Directory.CreateDirectory(TaskFolderPath())
    ' Writes the new file before removing one that differs only in case.
    ToXml(Definition).Save(NewFile)
    If OldFile IsNot Nothing AndAlso OldFile <> NewFile Then File.Delete(OldFile)
    Return ReadTask(NewFile)
  End Function

  Friend Function ReadTask(ByVal FileName As String) As Task
    Return New Task(Path.GetFileNameWithoutExtension(FileName), FromXml(XElement.Load(FileName)))
  End Function

  Private Function ToXml(ByVal Definition As TaskDefinition) As XElement
    Dim eInfo As New XElement("RegistrationInfo")
    Dim eActions As New XElement("Actions")
    Dim eTriggers As New XElement("Triggers")

    eInfo.SetAttributeValue("Description", Definition.RegistrationInfo.Description)

    For Each eAction As ExecAction In Definition.Actions.Items
      Dim eExec As New XElement("Exec")
      eExec.SetAttributeValue("Path", eAction.Path)
      eExec.SetAttributeValue("Arguments", eAction.Arguments)
      eExec.SetAttributeValue("WorkingDirectory", eAction.WorkingDirectory)
      eActions.Add(eExec)
    Next

    For Each eTrigger As Trigger In Definition.Triggers.Items
      Dim eElement As New XElement("Trigger", _
                                   New XAttribute("Type", eTrigger.TriggerType), _
                                   New XAttribute("Enabled", eTrigger.Enabled), _
                                   New XAttribute("StartBoundary", eTrigger.StartBoundary), _
                                   New XAttribute("EndBoundary", eTrigger.EndBoundary), _
                                   New XAttribute("RepetitionInterval", eTrigger.Repetition.Interval), _
                                   New XAttribute("RepetitionDuration", eTrigger.Repetition.Duration), _
                                   New XAttribute("StopAtDurationEnd", eTrigger.Repetition.StopAtDurationEnd))
      If TypeOf eTrigger Is DailyTrigger Then
        eElement.SetAttributeValue("DaysInterval", CType(eTrigger, DailyTrigger).DaysInterval)
      ElseIf TypeOf eTrigger Is WeeklyTrigger Then
        eElement.SetAttributeValue("DaysOfWeek", CType(eTrigger, WeeklyTrigger).DaysOfWeek)
        eElement.SetAttributeValue("WeeksInterval", CType(eTrigger, WeeklyTrigger).WeeksInterval)
      Else
        eElement.SetAttributeValue("UserId", CType(eTrigger, LogonTrigger).UserId)
        eElement.SetAttributeValue("Delay", CType(eTrigger, LogonTrigger).Delay)
      End If
      eTriggers.Add(eElement)
    Next

    With Definition.Settings
      Return New XElement("Task", New XAttribute("Enabled", Definition.Enabled), eInfo, _
                          New XElement("Principal", _
                                       New XAttribute("UserId", Definition.Principal.UserId), _
                                       New XAttribute("LogonType", Definition.Principal.LogonType), _
                                       New XAttribute("RunLevel", Definition.Principal.RunLevel)), _
                          New XElement("Settings", _
                                       New XAttribute("AllowDemandStart", .AllowDemandStart), _
                                       New XAttribute("DisallowStartIfOnBatteries", .DisallowStartIfOnBatteries), _
                                       New XAttribute("MultipleInstances", .MultipleInstances), _
                                       New XAttribute("RunOnlyIfIdle", .RunOnlyIfIdle), _
                                       New XAttribute("StartWhenAvailable", .StartWhenAvailable), _
                                       New XAttribute("StopIfGoingOnBatteries", .StopIfGoingOnBatteries), _
                                       New XAttribute("WakeToRun", .WakeToRun)), _
                          eActions, eTriggers)
    End With
  End Function

  Private Function FromXml(ByVal TaskElement As XElement) As TaskDefinition
    Dim rDefinition As New TaskDefinition
    Dim ePrincipal As XElement = TaskElement.Element("Principal")
    Dim eSettings As XElement = TaskElement.Element("Settings")

    rDefinition.Enabled = CBool(TaskElement.Attribute("Enabled"))
    rDefinition.RegistrationInfo.Description = CStr(TaskElement.Element("RegistrationInfo").Attribute("Description"))

    rDefinition.Principal.mUserId = CStr(ePrincipal.Attribute("UserId"))
    rDefinition.Principal.LogonType = CType([Enum].Parse(GetType(TaskLogonType), CStr(ePrincipal.Attribute("LogonType"))), TaskLogonType)
    rDefinition.Principal.RunLevel = CType([Enum].Parse(GetType(TaskRunLevel), CStr(ePrincipal.Attribute("RunLevel"))), TaskRunLevel)

    With rDefinition.Settings
      .AllowDemandStart = CBool(eSettings.Attribute("AllowDemandStart"))
      .DisallowStartIfOnBatteries = CBool(eSettings.Attribute("DisallowStartIfOnBatteries"))
      .MultipleInstances = CType([Enum].Parse(GetType(TaskInstancesPolicy), CStr(eSettings.Attribute("MultipleInstances"))), TaskInstancesPolicy)
      .RunOnlyIfIdle = CBool(eSettings.Attribute("RunOnlyIfIdle"))
      .StartWhenAvailable = CBool(eSettings.Attribute("StartWhenAvailable"))
      .StopIfGoingOnBatteries = CBool(eSettings.Attribute("StopIfGoingOnBatteries"))
      .WakeToRun = CBool(eSettings.Attribute("WakeToRun"))
    End With

    For Each eExec As XElement In TaskElement.Element("Actions").Elements("Exec")
      rDefinition.Actions.Add(New ExecAction(CStr(eExec.Attribute("Path")), CStr(eExec.Attribute("Arguments")), CStr(eExec.Attribute("WorkingDirectory"))))
    Next

    For Each eElement As XElement In TaskElement.Element("Triggers").Elements("Trigger")
      Dim eTrigger As Trigger = rDefinition.Triggers.AddNew(CType([Enum].Parse(GetType(TaskTriggerType), CStr(eElement.Attribute("Type"))), TaskTriggerType))

      eTrigger.Enabled = CBool(eElement.Attribute("Enabled"))
      eTrigger.StartBoundary = CDate(eElement.Attribute("StartBoundary"))
      eTrigger.EndBoundary = CDate(eElement.Attribute("EndBoundary"))
      eTrigger.Repetition.Interval = CType(eElement.Attribute("RepetitionInterval"), TimeSpan)
      eTrigger.Repetition.Duration = CType(eElement.Attribute("RepetitionDuration"), TimeSpan)
      eTrigger.Repetition.StopAtDurationEnd = CBool(eElement.Attribute("StopAtDurationEnd"))
      If TypeOf eTrigger Is DailyTrigger Then
        CType(eTrigger, DailyTrigger).DaysInterval = CShort(CInt(eElement.Attribute("DaysInterval")))
      ElseIf TypeOf eTrigger Is WeeklyTrigger Then
        CType(eTrigger, WeeklyTrigger).DaysOfWeek = CType([Enum].Parse(GetType(DaysOfTheWeek), CStr(eElement.Attribute("DaysOfWeek"))), DaysOfTheWeek)
        CType(eTrigger, WeeklyTrigger).WeeksInterval = CShort(CInt(eElement.Attribute("WeeksInterval")))
      Else
        CType(eTrigger, LogonTrigger).UserId = CStr(eElement.Attribute("UserId"))
        CType(eTrigger, LogonTrigger).Delay = CType(eElement.Attribute("Delay"), TimeSpan)
      End If
    Next

    Return rDefinition
  End Function

End Module

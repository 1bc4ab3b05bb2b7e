' Stand-in for the Windows Task Scheduler library (Microsoft.Win32.TaskScheduler), used off Windows.
' The daily, weekly and logon triggers, and the coming run time they give.

Public Enum TaskTriggerType
  Daily = 2
  Weekly = 3
  Logon = 9
End Enum

<Flags()> Public Enum DaysOfTheWeek As Short
  Sunday = 1
  Monday = 2
  Tuesday = 4
  Wednesday = 8
  Thursday = 16
  Friday = 32
  Saturday = 64
End Enum

''' <summary>
''' Repeats a run every Interval for Duration after each start. Interval zero: no repetition;
''' Duration zero: until the next start.
''' </summary>
Public Class RepetitionPattern
  Public Property Interval As TimeSpan
  Public Property Duration As TimeSpan
  Public Property StopAtDurationEnd As Boolean
End Class

Public MustInherit Class Trigger

  Private mRepetition As New RepetitionPattern

  Protected Sub New(ByVal TriggerType As TaskTriggerType)
    Me.TriggerType = TriggerType
  End Sub

  Public ReadOnly Property TriggerType As TaskTriggerType
  Public Property Enabled As Boolean = True
  Public Property StartBoundary As Date = Date.Today
  Public Property EndBoundary As Date = Date.MaxValue

  Public ReadOnly Property Repetition() As RepetitionPattern
    Get
      Return mRepetition
    End Get
  End Property

  ''' <summary>
  ''' A copy, with its own repetition pattern.
  ''' </summary>
  Public Function Clone() As Object
    Dim rTrigger As Trigger = CType(MemberwiseClone(), Trigger)

    rTrigger.mRepetition = New RepetitionPattern With {.Interval = mRepetition.Interval, _
                                                        .Duration = mRepetition.Duration, _
                                                        .StopAtDurationEnd = mRepetition.StopAtDurationEnd}
    Return rTrigger
  End Function

  ''' <summary>
  ''' Whether the trigger starts on this day (at the time of day of StartBoundary).
  ''' </summary>
  Friend MustOverride Function StartsOn(ByVal Day As Date) As Boolean

  ''' <summary>
  ''' Days within which a start comes again.
  ''' </summary>
  Friend MustOverride Function PeriodInDays() As Integer

  ''' <summary>
  ''' The first run after iAfter: the next start, or an earlier repetition of the last start. Date.MaxValue
  ''' when there is none.
  ''' </summary>
  Friend Function NextRunAfter(ByVal iAfter As Date) As Date
    Dim rNext As Date = Date.MaxValue
    Dim eDay As Date
    Dim eStart As Date
    Dim eRun As Date

    ' Next start
    eDay = If(iAfter.Date > StartBoundary.Date, iAfter.Date, StartBoundary.Date)
    For i As Integer = 0 To PeriodInDays()
      eStart = eDay.AddDays(i).Add(StartBoundary.TimeOfDay)
      If eStart > EndBoundary Then Exit For
      If eStart > iAfter And StartsOn(eDay.AddDays(i)) Then
        rNext = eStart
        Exit For
      End If
    Next

    ' Repetition of the last start at or before iAfter
    If Repetition.Interval > TimeSpan.Zero Then
      For i As Integer = 0 To PeriodInDays()
        eDay = iAfter.Date.AddDays(-i)
        If eDay < StartBoundary.Date Then Exit For
        eStart = eDay.Add(StartBoundary.TimeOfDay)
        If eStart <= iAfter And eStart <= EndBoundary And StartsOn(eDay) Then
          eRun = eStart.AddTicks(((iAfter - eStart).Ticks \ Repetition.Interval.Ticks + 1) * Repetition.Interval.Ticks)
          If (Repetition.Duration = TimeSpan.Zero OrElse eRun < eStart.Add(Repetition.Duration)) And eRun < rNext Then rNext = eRun
          Exit For
        End If
      Next
    End If

    Return rNext
  End Function

End Class

''' <summary>
''' Starts every DaysInterval days from StartBoundary.
''' </summary>
Public Class DailyTrigger
  Inherits Trigger

  Public Sub New(Optional ByVal daysInterval As Short = 1)
    MyBase.New(TaskTriggerType.Daily)
    Me.DaysInterval = daysInterval
  End Sub

  Public Property DaysInterval As Short

  Friend Overrides Function StartsOn(ByVal Day As Date) As Boolean
    Return (Day - StartBoundary.Date).Days Mod DaysInterval = 0
  End Function

  Friend Overrides Function PeriodInDays() As Integer
    Return DaysInterval
  End Function

End Class

''' <summary>
''' Starts on DaysOfWeek of every WeeksInterval-th week, counted in weeks from Sunday from the week of
''' StartBoundary.
''' </summary>
Public Class WeeklyTrigger
  Inherits Trigger

  Public Sub New(Optional ByVal daysOfWeek As DaysOfTheWeek = DaysOfTheWeek.Sunday, Optional ByVal weeksInterval As Short = 1)
    MyBase.New(TaskTriggerType.Weekly)
    Me.DaysOfWeek = daysOfWeek
    Me.WeeksInterval = weeksInterval
  End Sub

  Public Property DaysOfWeek As DaysOfTheWeek
  Public Property WeeksInterval As Short

  Friend Overrides Function StartsOn(ByVal Day As Date) As Boolean
    Dim FirstSunday As Date = StartBoundary.Date.AddDays(-StartBoundary.DayOfWeek)

    Return (DaysOfWeek And CType(1 << CInt(Day.DayOfWeek), DaysOfTheWeek)) <> 0 And _
           ((Day - FirstSunday).Days \ 7) Mod WeeksInterval = 0
  End Function

  Friend Overrides Function PeriodInDays() As Integer
    Return 7 * WeeksInterval
  End Function

End Class

''' <summary>
''' Starts when UserId logs on, after Delay. It gives no run time.
''' </summary>
Public Class LogonTrigger
  Inherits Trigger

  Public Sub New()
    MyBase.New(TaskTriggerType.Logon)
  End Sub

  Public Property UserId As String
  Public Property Delay As TimeSpan

  Friend Overrides Function StartsOn(ByVal Day As Date) As Boolean
    Return False
  End Function

  Friend Overrides Function PeriodInDays() As Integer
    Return 0
  End Function

End Class

''' <summary>
''' The triggers of a definition, by index.
''' </summary>
Public Class TriggerCollection

  Friend ReadOnly Items As New List(Of Trigger)

  Public ReadOnly Property Count() As Integer
    Get
      Return Items.Count
    End Get
  End Property

  Default Public Property Item(ByVal index As Integer) As Trigger
    Get
      Return Items(index)
    End Get
    Set(ByVal value As Trigger)
      Items(index) = value
    End Set
  End Property

  Public Function AddNew(ByVal taskTriggerType As TaskTriggerType) As Trigger
    Dim rTrigger As Trigger

    Select Case taskTriggerType
      Case TaskTriggerType.Daily
        rTrigger = New DailyTrigger
      Case TaskTriggerType.Weekly
        rTrigger = New WeeklyTrigger
      Case Else
        rTrigger = New LogonTrigger
    End Select
    Items.Add(rTrigger)
    Return rTrigger
  End Function

  Public Sub RemoveAt(ByVal index As Integer)
    Items.RemoveAt(index)
  End Sub

End Class

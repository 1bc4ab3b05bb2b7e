Imports System.Reflection
Imports System.Windows.Forms

''' <summary>
''' Drives the program's windows in the tests: message boxes and dialogs are answered, workers awaited.
''' </summary>
Friend Module FormsDriver

    ''' <summary>
    ''' Runs the action, answering each message box it shows with Reply; returns their texts. Each
    ''' of the program's own dialogs that it shows is given once to Answer, from the dialog's own
    ''' message loop; what Answer throws is thrown here.
    ''' </summary>
    Friend Function Answered(ByVal Action As Action, Optional ByVal Answer As Action(Of Form) = Nothing, Optional ByVal Reply As DialogResult = DialogResult.Yes) As List(Of String)
        Dim Texts As New List(Of String)
        Dim Seen As New List(Of Form)
        Dim Failure As Exception = Nothing
        UseFormsContext()
        Using Ticker As New Timer With {.Interval = 50}
            AddHandler Ticker.Tick, Sub()
                                        For Each Box As Form In Application.OpenForms.Cast(Of Form).Where(Function(F) F.GetType.Name = "MessageBoxForm").ToArray
                                            Texts.Add(CStr(Box.GetType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Box)))
                                            Box.DialogResult = Reply
                                        Next
                                        For Each Dialog As Form In Application.OpenForms.Cast(Of Form).Where(Function(F) Answer IsNot Nothing AndAlso F.Modal AndAlso F.Visible AndAlso F.GetType.Name <> "MessageBoxForm" AndAlso Not Seen.Contains(F)).ToArray
                                            Seen.Add(Dialog)
                                            Dialog.BeginInvoke(Sub()
                                                                   Try
                                                                       Answer(Dialog)
                                                                   Catch ex As Exception
                                                                       Failure = ex
                                                                       Dialog.Close()
                                                                   End Try
                                                               End Sub)
                                        Next
                                    End Sub
            Ticker.Start()
            Action()
        End Using
        If Failure IsNot Nothing Then Throw Failure
        Return Texts
    End Function

    ''' <summary>
    ''' Lets the windows work (workers report back through them) until the condition holds; False after 60 s.
    ''' </summary>
    Friend Function WaitUntil(ByVal Condition As Func(Of Boolean)) As Boolean
        UseFormsContext()
        Dim Watch As Stopwatch = Stopwatch.StartNew
        Do Until Condition()
            If Watch.ElapsedMilliseconds > 60000 Then Return False
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
        Return True
    End Function

    ''' <summary>
    ''' The program's main window (My.Forms.MainForm), made once until a test sets it to Nothing; a
    ''' test run's own arguments make it report a missing rules file, which is answered.
    ''' </summary>
    Friend Function TheMainForm() As MainForm
        Dim Main As MainForm = Nothing
        Answered(Sub() Main = My.Forms.MainForm)
        Return Main
    End Function

    ''' <summary>
    ''' Workers started on this thread report back through its windows' message loop.
    ''' </summary>
    Private Sub UseFormsContext()
        If Not TypeOf Threading.SynchronizationContext.Current Is WindowsFormsSynchronizationContext Then Threading.SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext)
    End Sub

    Friend Function CallPrivate(ByVal Target As Object, ByVal Name As String, ParamArray Arguments() As Object) As Object
        Return Target.GetType.GetMethod(Name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Target, Arguments)
    End Function

End Module

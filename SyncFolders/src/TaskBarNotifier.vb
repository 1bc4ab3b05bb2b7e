''' <summary>
''' Small window in the bottom right corner of the screen, above the task bar, showing a title and
''' a text. ShowPopUp lets it appear, keeps it for a time and lets it disappear again; Visible is
''' True until it is hidden.
''' </summary>
Public Class TaskBarNotifier
    Inherits Form

    Public Enum TYPE_OF_POPUP
        ''' <summary>Rises from the bottom edge of the working area and sinks back into it.</summary>
        AppearingFromBottom
    End Enum

    Private Enum POPUP_STATE
        Appearing
        Staying
        Disappearing
    End Enum

    Private WithEvents AnimationTimer As New Timer With {.Interval = 15}
    Private PopUpTitle As String = ""
    Private PopUpContent As String = ""
    Private TimeToStay, TimeToAppear, TimeToDisappear As Integer
    Private State As POPUP_STATE
    Private StateStart As Date
    Private FullHeight As Integer

    Public Sub New()
        FormBorderStyle = FormBorderStyle.None
        ShowInTaskbar = False
        TopMost = True
        StartPosition = FormStartPosition.Manual
        BackColor = SystemColors.Info
        ForeColor = SystemColors.InfoText
        Width = 300
    End Sub

    Protected Overrides ReadOnly Property ShowWithoutActivation As Boolean
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Shows Title and Content: the window appears within TimeToAppear, stays TimeToStay and
    ''' disappears within TimeToDisappear (milliseconds).
    ''' </summary>
    Public Sub ShowPopUp(ByVal Title As String, ByVal Content As String, ByVal TimeToStay As Integer, ByVal TimeToAppear As Integer, ByVal TimeToDisappear As Integer, ByVal TypeOfPopUp As TYPE_OF_POPUP)
        PopUpTitle = Title
        PopUpContent = Content
        Me.TimeToStay = TimeToStay
        Me.TimeToAppear = TimeToAppear
        Me.TimeToDisappear = TimeToDisappear
        FullHeight = 30 + TextRenderer.MeasureText(Content, Font, New Size(Width - 20, 0), TextFormatFlags.WordBreak).Height + 10
        State = POPUP_STATE.Appearing
        StateStart = Now
        SetVisibleHeight(1)
        Show()
        AnimationTimer.Start()
    End Sub

    ''' <summary>
    ''' The window keeps its bottom on the bottom of the working area.
    ''' </summary>
    Private Sub SetVisibleHeight(ByVal VisibleHeight As Integer)
        Dim Area As Rectangle = Screen.PrimaryScreen.WorkingArea
        Bounds = New Rectangle(Area.Right - Width - 10, Area.Bottom - VisibleHeight, Width, VisibleHeight)
        Invalidate()
    End Sub

    Private Sub AnimationTimer_Tick(sender As Object, e As EventArgs) Handles AnimationTimer.Tick
        Dim Elapsed As Double = (Now - StateStart).TotalMilliseconds

        Select Case State
            Case POPUP_STATE.Appearing
                SetVisibleHeight(CInt(FullHeight * Math.Min(1, Elapsed / Math.Max(1, TimeToAppear))))
                If Elapsed >= TimeToAppear Then
                    State = POPUP_STATE.Staying
                    StateStart = Now
                End If
            Case POPUP_STATE.Staying
                If Elapsed >= TimeToStay Then
                    State = POPUP_STATE.Disappearing
                    StateStart = Now
                End If
            Case POPUP_STATE.Disappearing
                If Elapsed >= TimeToDisappear Then
                    AnimationTimer.Stop()
                    Hide()
                Else
                    SetVisibleHeight(Math.Max(1, CInt(FullHeight * (1 - Elapsed / Math.Max(1, TimeToDisappear)))))
                End If
        End Select
    End Sub

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        ' Drawn as if the window had its full height, moved down by the part still hidden.
        Dim OffsetY As Integer = Height - FullHeight
        e.Graphics.DrawRectangle(SystemPens.WindowFrame, 0, OffsetY, Width - 1, FullHeight - 1)
        Using TitleFont As New Font(Font, FontStyle.Bold)
            TextRenderer.DrawText(e.Graphics, PopUpTitle, TitleFont, New Rectangle(10, OffsetY + 8, Width - 20, 20), ForeColor, TextFormatFlags.NoPrefix)
        End Using
        TextRenderer.DrawText(e.Graphics, PopUpContent, Font, New Rectangle(10, OffsetY + 30, Width - 20, FullHeight - 35), ForeColor, TextFormatFlags.WordBreak Or TextFormatFlags.NoPrefix)
    End Sub
End Class

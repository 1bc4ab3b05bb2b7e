''' <summary>
''' Hooks the window handle passed to the constructor and routes each of its messages through
''' WndProc. While SubClass is True, CallBackProc handlers get the message by reference and can set
''' Cancel to stop default processing.
''' </summary>
Public Class SubClassing
    Inherits NativeWindow
    Private m_Subclassed As Boolean = False

    Public Sub New(handle As System.IntPtr)
        MyBase.New()
        AssignHandle(handle)
    End Sub

    Public Event CallBackProc(ByRef m As Message, ByRef Cancel As Boolean)

    Protected Overrides Sub WndProc(ByRef m As Message)
        Dim Cancel As Boolean = False

        If (m_Subclassed) Then
            RaiseEvent CallBackProc(m, Cancel)
            If Cancel Then Return
        End If

        MyBase.WndProc(m)
    End Sub

    Public Property SubClass As Boolean
        Get
            Return m_Subclassed
        End Get
        Set(ByVal value As Boolean)
            m_Subclassed = value
        End Set
    End Property
End Class

Imports System.Runtime.InteropServices

''' <summary>
''' The window message by which a second start asks the running instance to come forward.
''' </summary>
Module NativeMethods

    Public Const HWND_BROADCAST As Integer = &HFFFF
    Public ReadOnly SHOW_ME_BECAUSE_ANOTHER_INSTANCE_STARTED As Integer = RegisterWindowMessage("SHOW_ME_BECAUSE_ANOTHER_INSTANCE_STARTED")

    <DllImport("user32", CharSet:=CharSet.Unicode, EntryPoint:="SendNotifyMessageW")>
    Public Function SendNotifyMessage(ByVal hWnd As IntPtr, ByVal Msg As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As Boolean
    End Function
    <DllImport("user32", CharSet:=CharSet.Unicode, EntryPoint:="RegisterWindowMessageW")>
    Public Function RegisterWindowMessage(ByVal lpString As String) As Integer
    End Function

End Module

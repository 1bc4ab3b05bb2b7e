''' <summary>
''' Texts, messages and technical logging.
''' </summary>
Partial Module SyncLibrary

    ' The English string table, embedded from My/Resources/Texts.resx.
    Private ReadOnly TextResources As New System.Resources.ResourceManager("SyncFolders.Texts", GetType(SyncLibrary).Assembly)

    ''' <summary>
    ''' Returns the text of the given key with {0}, {1} and {2} filled in by the values. A key
    ''' missing from the table returns "[key]", so it is seen where the text should be.
    ''' </summary>
    Public Function GetResourceString(ByVal Key As String, Optional ByVal Value1 As Object = Nothing,
                                      Optional ByVal Value2 As Object = Nothing, Optional ByVal Value3 As Object = Nothing) As String
        Dim Text As String = TextResources.GetString(Key)
        If Text Is Nothing Then Return "[" & Key & "]"
        Return String.Format(Text, Value1, Value2, Value3)
    End Function

    ''' <summary>
    ''' Returns the message trimmed and without its trailing dots, for use inside a sentence.
    ''' </summary>
    Public Function MessageWithoutDot(ByVal Message As String) As String
        Return (Message & "").Trim.TrimEnd("."c)
    End Function

    ''' <summary>
    ''' Returns the message trimmed and ending in exactly one dot.
    ''' </summary>
    Public Function MessageWithDot(ByVal Message As String) As String
        Return MessageWithoutDot(Message) & "."
    End Function

    ''' <summary>
    ''' Writes the message to the technical log (Log class) while logging of technical details is
    ''' switched on in the options (Ctrl+Shift+L).
    ''' </summary>
    Public Sub LogSpecial(ByVal Message As String)
        Log.LoggingEnabled = pCurrentOptions.LoggingTechnicalDetailsEnabled
        Log.LogMessage(Message)
    End Sub

End Module

''' <summary>
''' Message box reached as MsgBoxEx or MessageBoxEx.MsgBoxEx.
''' </summary>
Module MessageBoxEx

    ''' <summary>
    ''' Shows the message like MsgBox, over the given owner window when there is one, and returns
    ''' the button clicked. MsgBoxStyle and MsgBoxResult share their values with MessageBoxButtons,
    ''' MessageBoxIcon, MessageBoxDefaultButton and DialogResult.
    ''' </summary>
    Public Function MsgBoxEx(ByVal Prompt As String, ByVal Buttons As MsgBoxStyle, Optional ByVal Owner As IWin32Window = Nothing) As MsgBoxResult
        Return CType(MessageBox.Show(Owner, Prompt, Application.ProductName, CType(Buttons And &H7, MessageBoxButtons),
                                     CType(Buttons And &H70, MessageBoxIcon), CType(Buttons And &H300, MessageBoxDefaultButton)), MsgBoxResult)
    End Function

End Module

Imports System.IO

''' <summary>
''' Logging of file transfer operations
''' </summary>
Public Class Log

    Private Shared LogFile As String = FolderWithSlash(Environment.GetFolderPath(Environment.SpecialFolder.Desktop)) & "SyncFolders_Detailed_Log_File.log"

    Private Shared mLoggingEnabled As Boolean = False

    ''' <summary>
    ''' Gets or sets a value indicating whether logging is enabled.
    ''' </summary>
    ''' <value> <c>true</c> if logging is enabled; otherwise, <c>false</c>.</value>
    Public Shared Property LoggingEnabled() As Boolean
        Get
            Return mLoggingEnabled
        End Get
        Set(ByVal value As Boolean)
            mLoggingEnabled = value
        End Set
    End Property

    ''' <summary>
    ''' Logs the given message.
    ''' </summary>
    ''' <param name="Message">The message.</param>
    Public Shared Sub LogMessage(ByVal Message As String)

        ' While logging is disabled, the log file is neither created nor opened.
        If mLoggingEnabled Then
            ' Append creates the file when it is missing. The writer is closed after every line,
            ' so the file is not held open between messages.
            Using sw As StreamWriter = New StreamWriter(File.Open(LogFile, FileMode.Append))
                sw.WriteLine(Date.Now.ToString("yyyy-MM-dd HH:mm:ss") & " - " & Message)
            End Using
        End If

    End Sub

End Class

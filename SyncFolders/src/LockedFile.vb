Imports System.IO

''' <summary>
''' Prevents modification of the locked file while it is read or copied
''' </summary>
Public Class LockedFile

    Private mFileName As String = ""
    Private mFileLockSet As Boolean = False
    Private mFileStream As FileStream = Nothing
    Private mFileHandle As Integer = 0

    ''' <summary>
    ''' Initializes a new instance of the <see cref="LockedFile"/> class.
    ''' </summary>
    ''' <param name="FileName">The file to be protected against modification.</param>
    Public Sub New(ByVal FileName As String)

        mFileName = FileName

    End Sub

    ''' <summary>
    ''' The file to be protected against modification.
    ''' </summary>
    ''' <value>The file.</value>
    Public ReadOnly Property FileName() As String
        Get
            Return mFileName
        End Get
    End Property

    ''' <summary>
    ''' Gets a value indicating whether this <see cref="LockedFile" /> is locked.
    ''' </summary>
    ''' <value><c>true</c> if locked; otherwise, <c>false</c>.</value>
    Public ReadOnly Property Locked() As Boolean
        Get
            Return mFileLockSet
        End Get
    End Property

    ''' <summary>
    ''' Locks the file.
    ''' </summary>
    ''' <param name="OthersAreAllowedToRead">if set to <c>true</c> others are allowed to read file</param>
    ''' <returns><c>true</c> if the file lock was successful, otherwise <c>false</c></returns>
    Public Function SetLock(ByVal OthersAreAllowedToRead As Boolean) As Boolean

        Const OTHERS_ARE_NOT_ALLOWED_TO_READ As Integer = 0
        Const OTHERS_ARE_ALLOWED_TO_READ As Integer = 1
        Dim ShareMode As Integer = OTHERS_ARE_NOT_ALLOWED_TO_READ
        If OthersAreAllowedToRead Then
            ShareMode = OTHERS_ARE_ALLOWED_TO_READ
        End If

        SetLock = False
        Dim OriginalAttributes As FileAttributes
        ' A second call while already locked returns False and keeps the existing handle.
        If Not mFileLockSet Then
            ' Write access (&H40000000) with a share mode that never allows writing stops other
            ' processes from changing the file while the handle is open. The 3 opens only an
            ' existing file.
            mFileHandle = Win32API.CreateFile(ConvertToUnicodeName(mFileName), &H40000000, ShareMode, 0, 3, 0, 0)
            If mFileHandle > 0 Then
                mFileLockSet = True
            ElseIf SetFileOrFolderToNotReadOnlyIfItIsReadOnly(mFileName, OriginalAttributes) Then
                mFileHandle = Win32API.CreateFile(ConvertToUnicodeName(mFileName), &H40000000, ShareMode, 0, 3, 0, 0)
                If mFileHandle > 0 Then
                    mFileLockSet = True
                End If
                ' The original attributes are restored whether or not the retry worked. The open
                ' handle keeps the lock.
                Win32API.SetFileAttributes(ConvertToUnicodeName(mFileName), OriginalAttributes)
            End If
            SetLock = mFileLockSet
        End If

    End Function

    ''' <summary>
    ''' Releases the lock on the file.
    ''' </summary>
    ''' <returns><c>true</c> if the file lock relase was successful, otherwise <c>false</c></returns>
    Public Function ReleaseLock() As Boolean
        ReleaseLock = False
        If mFileLockSet Then
            ' 0 and -1 are not usable handles, so they are not closed.
            If mFileHandle <> 0 And mFileHandle <> -1 Then
                Win32API.CloseHandle(mFileHandle)
            End If
            ReleaseLock = True
            ' Cleared so SetLock can open the file again.
            mFileLockSet = False
        End If
    End Function

End Class

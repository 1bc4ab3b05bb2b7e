Imports System.Runtime.InteropServices
Imports System.Text

''' <summary>
''' The Windows functions (kernel32, user32, shell32) that the program calls, with their
''' structures and constants, and the small helpers built on them.
''' </summary>
Public Module Win32API

    ''' <summary>
    ''' Message that asks a window to close, sent through SendMessage.
    ''' </summary>
    Public Const WM_CLOSE As Integer = &H10
    ''' <summary>
    ''' List view message whose SendMessage result is the handle of the list view's header control.
    ''' </summary>
    Public Const LVM_GETHEADER As Integer = &H101F
    ''' <summary>
    ''' Code for LockSetForegroundWindow that stops other processes from calling
    ''' SetForegroundWindow.
    ''' </summary>
    Public Const LSFW_LOCK As Integer = 1

    ' SHFileOperation: delete, to the recycle bin with FOF_ALLOWUNDO.
    Public Const FO_DELETE As Integer = 3
    ''' <summary>
    ''' The flags are Short because fFlags in SHFILEOPSTRUCT is Short; they are combined with Or.
    ''' </summary>
    Public Const FOF_SILENT As Short = &H4
    Public Const FOF_NOCONFIRMATION As Short = &H10
    Public Const FOF_ALLOWUNDO As Short = &H40
    Public Const FOF_NOERRORUI As Short = &H400

    ''' <summary>
    ''' The only access right that SetFileTime needs on the handle opened in SetTimes.
    ''' </summary>
    Private Const FILE_WRITE_ATTRIBUTES As Integer = &H100
    ''' <summary>
    ''' Combines the read, write and delete share flags, so the open in SetTimes does not block
    ''' other handles on the same file.
    ''' </summary>
    Private Const FILE_SHARE_READ_WRITE_DELETE As Integer = 7
    ''' <summary>
    ''' Makes CreateFile fail on a missing path instead of creating a file there.
    ''' </summary>
    Private Const OPEN_EXISTING As Integer = 3
    ''' <summary>
    ''' CreateFile needs this flag to open a folder rather than a file.
    ''' </summary>
    Private Const FILE_FLAG_BACKUP_SEMANTICS As Integer = &H2000000
    ''' <summary>
    ''' IntPtr cannot be a Const, so this is a ReadOnly field; it is the failure value of CreateFile
    ''' and FindFirstFile.
    ''' </summary>
    Private ReadOnly INVALID_HANDLE_VALUE As New IntPtr(-1)

    ''' <summary>
    ''' Two 32-bit halves of a 64-bit count of 100-nanosecond intervals since 1601 UTC. The fields
    ''' are signed, so each half must be read as unsigned before the halves are joined.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Public Structure FILETIME
        Public dwLowDateTime As Integer
        Public dwHighDateTime As Integer
    End Structure

    ''' <summary>
    ''' The field order and the Unicode CharSet must match the native structure that FindFirstFileW
    ''' fills.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Unicode)>
    Public Structure WIN32_FIND_DATA
        Public dwFileAttributes As Integer
        Public ftCreationTime As FILETIME
        Public ftLastAccessTime As FILETIME
        Public ftLastWriteTime As FILETIME
        ''' <summary>
        ''' Size is nFileSizeHigh * 2^32 + nFileSizeLow. For example, high 1 and low 0 give
        ''' 4294967296 bytes.
        ''' </summary>
        Public nFileSizeHigh As Integer
        Public nFileSizeLow As Integer
        Public dwReserved0 As Integer
        Public dwReserved1 As Integer
        ''' <summary>
        ''' 260 is MAX_PATH, the fixed length of the name buffer in the native structure.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=260)> Public cFileName As String
        ''' <summary>
        ''' Holds the 8.3 name, if the file has one.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=14)> Public cAlternateFileName As String
    End Structure

    ''' <summary>
    ''' Filled by GetWindowRect in screen coordinates; width is Right - Left.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Public Structure RECT
        Public Left As Integer
        Public Top As Integer
        Public Right As Integer
        Public Bottom As Integer
    End Structure

    ''' <summary>
    ''' pFrom holds the names, each ended by vbNullChar, and one more vbNullChar at the end.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Unicode)>
    Public Structure SHFILEOPSTRUCT
        ''' <summary>
        ''' Sequential Unicode layout for SHFileOperationW. The Boolean is marshalled as a 4-byte
        ''' BOOL.
        ''' </summary>
        Public hwnd As IntPtr
        Public wFunc As Integer
        Public pFrom As String
        Public pTo As String
        Public fFlags As Short
        Public fAnyOperationsAborted As Boolean
        Public hNameMappings As IntPtr
        Public lpszProgressTitle As String
    End Structure

    ' The progress routine is the CopyProgressRoutine delegate of SyncProcessing.
    <DllImport("kernel32", CharSet:=CharSet.Unicode, EntryPoint:="CopyFileExW", SetLastError:=True)>
    Public Function CopyFileEx(ByVal lpExistingFileName As String, ByVal lpNewFileName As String, ByVal lpProgressRoutine As [Delegate], ByVal lpData As IntPtr, ByVal pbCancel As IntPtr, ByVal dwCopyFlags As Integer) As Integer
    End Function
    ''' <summary>
    ''' Like the other kernel32 calls here, a nonzero result means success, and SetLastError lets
    ''' Marshal.GetLastWin32Error report the cause of a failure.
    ''' </summary>
    <DllImport("kernel32", CharSet:=CharSet.Unicode, EntryPoint:="MoveFileWithProgressW", SetLastError:=True)>
    Public Function MoveFileWithProgress(ByVal lpExistingFileName As String, ByVal lpNewFileName As String, ByVal lpProgressRoutine As [Delegate], ByVal lpData As IntPtr, ByVal dwFlags As Integer) As Integer
    End Function
    <DllImport("kernel32", CharSet:=CharSet.Unicode, EntryPoint:="CreateFileW", SetLastError:=True)>
    Public Function CreateFile(ByVal lpFileName As String, ByVal dwDesiredAccess As Integer, ByVal dwShareMode As Integer, ByVal lpSecurityAttributes As IntPtr, ByVal dwCreationDisposition As Integer, ByVal dwFlagsAndAttributes As Integer, ByVal hTemplateFile As IntPtr) As IntPtr
    End Function
    <DllImport("kernel32", SetLastError:=True)>
    Public Function CloseHandle(ByVal hObject As IntPtr) As Boolean
    End Function
    <DllImport("kernel32", SetLastError:=True)>
    Public Function SetFileTime(ByVal hFile As IntPtr, ByRef lpCreationTime As FILETIME, ByRef lpLastAccessTime As FILETIME, ByRef lpLastWriteTime As FILETIME) As Boolean
    End Function
    ' Named after its entry point, as SyncLibrary.GetFileAttributes takes the bare name.
    <DllImport("kernel32", CharSet:=CharSet.Unicode, SetLastError:=True)>
    Public Function GetFileAttributesW(ByVal lpFileName As String) As Integer
    End Function
    <DllImport("kernel32", CharSet:=CharSet.Unicode, EntryPoint:="SetFileAttributesW", SetLastError:=True)>
    Public Function SetFileAttributes(ByVal lpFileName As String, ByVal dwFileAttributes As Integer) As Boolean
    End Function
    ''' <summary>
    ''' The search handle must be released with FindClose, not CloseHandle.
    ''' </summary>
    <DllImport("kernel32", CharSet:=CharSet.Unicode, EntryPoint:="FindFirstFileW", SetLastError:=True)>
    Public Function FindFirstFile(ByVal lpFileName As String, ByRef lpFindFileData As WIN32_FIND_DATA) As IntPtr
    End Function
    <DllImport("kernel32", SetLastError:=True)>
    Public Function FindClose(ByVal hFindFile As IntPtr) As Boolean
    End Function
    ''' <summary>
    ''' Returns the number of characters written, excluding the terminator, or 0 on failure.
    ''' </summary>
    <DllImport("kernel32", CharSet:=CharSet.Unicode, EntryPoint:="GetShortPathNameW", SetLastError:=True)>
    Public Function GetShortPathName(ByVal lpszLongPath As String, ByVal lpszShortPath As StringBuilder, ByVal cchBuffer As Integer) As Integer
    End Function
    <DllImport("kernel32", CharSet:=CharSet.Unicode, EntryPoint:="GetLongPathNameW", SetLastError:=True)>
    Public Function GetLongPathName(ByVal lpszShortPath As String, ByVal lpszLongPath As StringBuilder, ByVal cchBuffer As Integer) As Integer
    End Function
    ''' <summary>
    ''' Returns the previous execution state, or 0 on failure.
    ''' </summary>
    <DllImport("kernel32")>
    Public Function SetThreadExecutionState(ByVal esFlags As UInteger) As UInteger
    End Function

    <DllImport("user32", CharSet:=CharSet.Unicode, EntryPoint:="SendMessageW")>
    Public Function SendMessage(ByVal hWnd As IntPtr, ByVal wMsg As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As IntPtr
    End Function
    ''' <summary>
    ''' HandleRef keeps the owning managed object alive until the call returns.
    ''' </summary>
    <DllImport("user32")>
    Public Function GetWindowRect(ByVal hWnd As HandleRef, ByRef lpRect As RECT) As Boolean
    End Function
    <DllImport("user32")>
    Public Function AllowSetForegroundWindow(ByVal dwProcessId As Integer) As Boolean
    End Function
    <DllImport("user32")>
    Public Function LockSetForegroundWindow(ByVal uLockCode As Integer) As Boolean
    End Function

    ''' <summary>
    ''' A result greater than 32 means success.
    ''' </summary>
    <DllImport("shell32", CharSet:=CharSet.Unicode, EntryPoint:="ShellExecuteW")>
    Public Function ShellExecute(ByVal hwnd As IntPtr, ByVal lpOperation As String, ByVal lpFile As String, ByVal lpParameters As String, ByVal lpDirectory As String, ByVal nShowCmd As Integer) As IntPtr
    End Function
    ''' <summary>
    ''' Returns 0 on success.
    ''' </summary>
    <DllImport("shell32", CharSet:=CharSet.Unicode, EntryPoint:="SHFileOperationW")>
    Public Function SHFileOperation(ByRef lpFileOp As SHFILEOPSTRUCT) As Integer
    End Function

    ''' <summary>
    ''' The short (8.3) form of a path; the path itself if it has none or is not found.
    ''' </summary>
    Public Function GetShortPathName(ByVal Path As String) As String
        ' 32767 characters is the longest path Windows accepts. The capacity is passed as the
        ' buffer size in characters.
        Dim Buffer As New StringBuilder(32767)
        ' On a failure such as a missing path, the API returns 0 and the input comes back
        ' unchanged.
        If GetShortPathName(Path, Buffer, Buffer.Capacity) > 0 Then Return Buffer.ToString()
        Return Path
    End Function

    ''' <summary>
    ''' The long form of a path; the path itself if it is not found.
    ''' </summary>
    Public Function GetLongPathName(ByVal Path As String) As String
        Dim Buffer As New StringBuilder(32767)
        ' As in GetShortPathName, a result of 0 falls back to the path as given.
        If GetLongPathName(Path, Buffer, Buffer.Capacity) > 0 Then Return Buffer.ToString()
        Return Path
    End Function

    ''' <summary>
    ''' Sets the times of a file. A time left empty (Nothing) stays as it is.
    ''' </summary>
    Public Function SetFileTimes(ByVal FileName As String, ByVal CreationTime As FILETIME,
                                 ByVal LastAccessTime As FILETIME, ByVal LastWriteTime As FILETIME) As Boolean
        ' Files open without extra flags; only folders need backup semantics.
        Return SetTimes(FileName, CreationTime, LastAccessTime, LastWriteTime, 0)
    End Function

    ''' <summary>
    ''' Sets the times of a folder. A time left empty (Nothing) stays as it is.
    ''' </summary>
    Public Function SetFolderTimes(ByVal FolderName As String, ByVal CreationTime As FILETIME,
                                   ByVal LastAccessTime As FILETIME, ByVal LastWriteTime As FILETIME) As Boolean
        ' Without FILE_FLAG_BACKUP_SEMANTICS, CreateFile cannot open a folder, and SetTimes would
        ' return False.
        Return SetTimes(FolderName, CreationTime, LastAccessTime, LastWriteTime, FILE_FLAG_BACKUP_SEMANTICS)
    End Function

    ''' <summary>
    ''' Shared by both wrappers, which differ only in Flags. It opens the path, sets the three
    ''' times, and closes the handle.
    ''' </summary>
    Private Function SetTimes(ByVal Name As String, ByVal CreationTime As FILETIME, ByVal LastAccessTime As FILETIME,
                              ByVal LastWriteTime As FILETIME, ByVal Flags As Integer) As Boolean
        ' The name goes through ConvertToUnicodeName before it is opened.
        Dim Handle As IntPtr = CreateFile(ConvertToUnicodeName(Name), FILE_WRITE_ATTRIBUTES, FILE_SHARE_READ_WRITE_DELETE,
                                          IntPtr.Zero, OPEN_EXISTING, Flags, IntPtr.Zero)
        ' A path that cannot be opened, such as a missing or locked one, gives False without
        ' calling SetFileTime.
        If Handle = INVALID_HANDLE_VALUE Then Return False
        ' The result is stored before the handle is closed, so the handle is released whether
        ' SetFileTime succeeds or fails.
        SetTimes = SetFileTime(Handle, CreationTime, LastAccessTime, LastWriteTime)
        CloseHandle(Handle)
    End Function

End Module

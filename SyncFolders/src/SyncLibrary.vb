Imports System.ComponentModel
Imports System.Globalization
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography

''' <summary>
''' Helpers for paths, files and folders, dates, hashing, lists and controls.
''' </summary>
Partial Module SyncLibrary

    ' Files are read in blocks of this size when hashed or compared.
    Private Const BlockSize As Integer = 1048576
    ' Pause between two attempts of the ...WithRetry helpers.
    Private Const RetryWaitMilliseconds As Integer = 100
    ' Date formats of the sync database and rules file, and of time-stamped history names.
    Private Const DateFormatForFile As String = "yyyy-MM-dd HH:mm:ss.fffffff"
    Private Const TimeStampFormat As String = "yyyy-MM-dd HH-mm-ss"

#Region "Paths"

    ''' <summary>
    ''' Returns the folder with one trailing backslash; a trailing slash counts as one, as on Windows.
    ''' </summary>
    Public Function FolderWithSlash(ByVal Folder As String) As String
        If Right(Folder, 1) = "\" OrElse Right(Folder, 1) = "/" Then Return Folder
        Return Folder & "\"
    End Function

    ''' <summary>
    ''' Returns the folder without its trailing backslash or slash.
    ''' </summary>
    Public Function FolderWithoutSlash(ByVal Folder As String) As String
        If Right(Folder, 1) = "\" OrElse Right(Folder, 1) = "/" Then Return Left(Folder, Len(Folder) - 1)
        Return Folder
    End Function

    ''' <summary>
    ''' 1-based position of the first backslash, 0 if there is none.
    ''' </summary>
    Public Function FirstSlashPosition(ByVal Text As String) As Integer
        Return InStr(Text, "\")
    End Function

    ''' <summary>
    ''' 1-based position of the last backslash or slash (both separate folders), 0 if there is none.
    ''' </summary>
    Public Function LastSlashPosition(ByVal Text As String) As Integer
        Return Math.Max(InStrRev(Text, "\"), InStrRev(Text, "/"))
    End Function

    ''' <summary>
    ''' 1-based position of the first backslash at or after Start, 0 if there is none.
    ''' </summary>
    Public Function NextSlashPosition(ByVal Text As String, ByVal Start As Integer) As Integer
        Return InStr(Start, Text, "\")
    End Function

    ''' <summary>
    ''' 1-based position of the first Character at or after Start, 0 if there is none.
    ''' </summary>
    Public Function NextCharPosition(ByVal Text As String, ByVal Start As Integer, ByVal Character As String) As Integer
        Return InStr(Start, Text, Character)
    End Function

    ''' <summary>
    ''' The part before the last backslash ("C:\a\b.txt" gives "C:\a"), "" if there is none.
    ''' </summary>
    Public Function GetPathFromFileOrFolderName(ByVal Name As String) As String
        Dim Position As Integer = LastSlashPosition(Name)
        If Position = 0 Then Return ""
        Return Left(Name, Position - 1)
    End Function

    ''' <summary>
    ''' The part after the last backslash ("C:\a\b.txt" gives "b.txt").
    ''' </summary>
    Public Function FileOrFolderWithoutPath(ByVal Name As String) As String
        Return Mid(Name, LastSlashPosition(Name) + 1)
    End Function

    ''' <summary>
    ''' Replaces environment variables such as %USERPROFILE% in a file or folder name.
    ''' </summary>
    Public Function ExpandFileOrPath(ByVal Name As String) As String
        Return Environment.ExpandEnvironmentVariables(Name)
    End Function

    ''' <summary>
    ''' The long-path form of a full name for the Windows calls: "\\?\C:\..." or
    ''' "\\?\UNC\server\share\..." for "\\server\share\...".
    ''' </summary>
    Public Function ConvertToUnicodeName(ByVal Name As String) As String
        If Name.StartsWith("\\?\") Then Return Name
        If Name.StartsWith("\\") Then Return "\\?\UNC\" & Name.Substring(2)
        Return "\\?\" & Name
    End Function

    ''' <summary>
    ''' The drive or share of a name, e.g. "C:\" or "\\server\share".
    ''' </summary>
    Public Function GetRootDirectory(ByVal Name As String) As String
        Return Path.GetPathRoot(Name)
    End Function

    ''' <summary>
    ''' Cuts a long folder in the middle, so that its start and its last folders stay readable in
    ''' the status bar.
    ''' </summary>
    Public Function ShortenFolderForMessaging(ByVal Folder As String) As String
        If Len(Folder) <= 50 Then Return Folder
        Return Left(Folder, 20) & "..." & Right(Folder, 27)
    End Function

    ''' <summary>
    ''' True for a typed character that a Windows file or folder name cannot hold. Control
    ''' characters (e.g. Backspace), the backslash and the wildcards * and ? pass when allowed.
    ''' </summary>
    Public Function CharIsIllegalInWindowsFileOrFolder(ByVal Character As Char, ByVal AllowControlCharacters As Boolean,
                                                       ByVal AllowBackslash As Boolean, ByVal AllowWildcards As Boolean) As Boolean
        If Char.IsControl(Character) Then Return Not AllowControlCharacters
        If Character = "\"c Then Return Not AllowBackslash
        If Character = "*"c Or Character = "?"c Then Return Not AllowWildcards
        Return "<>:""/|".IndexOf(Character) >= 0
    End Function

#End Region

#Region "Files and folders"

    ''' <summary>
    ''' True if the file exists.
    ''' </summary>
    Public Function FileExists(ByVal FileName As String) As Boolean
        Return File.Exists(FileName)
    End Function

    ''' <summary>
    ''' True if the folder exists; environment variables in the name are expanded. With
    ''' ShowMessage a missing folder is reported to the user.
    ''' </summary>
    Public Function FolderExists(ByVal FolderName As String, Optional ByVal ShowMessage As Boolean = False, Optional ByVal Owner As Form = Nothing) As Boolean
        FolderExists = Directory.Exists(ExpandFileOrPath(FolderName))
        If Not FolderExists And ShowMessage Then
            MsgBoxEx(GetResourceString("Message0184", ExpandFileOrPath(FolderName), Nothing, Nothing), MsgBoxStyle.Exclamation, Owner)
        End If
    End Function

    ''' <summary>
    ''' Creates the folder and any missing parent folders, then gives it Attributes unless they are 0.
    ''' </summary>
    Public Function CreateFolder(ByVal FolderName As String, ByRef ErrorMessage As String, Optional ByVal Attributes As FileAttributes = 0) As Boolean
        ErrorMessage = ""
        Try
            Directory.CreateDirectory(FolderName)
            If Attributes <> 0 Then Win32API.SetFileAttributes(ConvertToUnicodeName(FolderName), Attributes)
            Return True
        Catch ex As Exception
            ErrorMessage = ex.Message
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Copies a file, overwriting the destination.
    ''' </summary>
    Public Function CopyNamedFile(ByVal FileNameFrom As String, ByVal FileNameTo As String, Optional ByRef ErrorMessage As String = "") As Boolean
        ErrorMessage = ""
        Try
            File.Copy(FileNameFrom, FileNameTo, True)
            Return True
        Catch ex As Exception
            ErrorMessage = ex.Message
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Renames (moves) a file. With Overwrite an existing destination is deleted first; a change
    ''' of case only ("a.txt" to "A.txt") is a plain rename.
    ''' </summary>
    Public Function RenameFile(ByVal FileNameFrom As String, ByVal FileNameTo As String, Optional ByVal Overwrite As Boolean = False, Optional ByRef ErrorMessage As String = "") As Boolean
        ErrorMessage = ""
        Try
            If Overwrite AndAlso Not String.Equals(FileNameFrom, FileNameTo, StringComparison.OrdinalIgnoreCase) AndAlso File.Exists(FileNameTo) Then
                If Not DeleteNamedFile(FileNameTo, ErrorMessage) Then Return False
            End If
            File.Move(FileNameFrom, FileNameTo)
            Return True
        Catch ex As Exception
            ErrorMessage = ex.Message
            Return False
        End Try
    End Function

    ''' <summary>
    ''' RenameFile, tried again up to NumberOfRetries times (values below 1: one attempt only).
    ''' </summary>
    Public Function RenameFileWithRetry(ByVal FileNameFrom As String, ByVal FileNameTo As String, ByVal Overwrite As Boolean,
                                        ByVal NumberOfRetries As Integer, ByRef ErrorMessage As String) As Boolean
        For Attempt As Integer = 0 To Math.Max(NumberOfRetries, 0)
            If Attempt > 0 Then Threading.Thread.Sleep(RetryWaitMilliseconds)
            If RenameFile(FileNameFrom, FileNameTo, Overwrite, ErrorMessage) Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Renames (moves) a folder. A change of case only goes through a temporary name, because
    ''' Directory.Move refuses it on Windows.
    ''' </summary>
    Public Function RenameFolder(ByVal FolderNameFrom As String, ByVal FolderNameTo As String, Optional ByRef ErrorMessage As String = "") As Boolean
        ErrorMessage = ""
        Try
            If String.Equals(FolderNameFrom, FolderNameTo, StringComparison.OrdinalIgnoreCase) Then
                Dim TemporaryName As String = FolderNameFrom & "_" & Guid.NewGuid().ToString("N")
                Directory.Move(FolderNameFrom, TemporaryName)
                FolderNameFrom = TemporaryName
            End If
            Directory.Move(FolderNameFrom, FolderNameTo)
            Return True
        Catch ex As Exception
            ErrorMessage = ex.Message
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Deletes a file, a read-only one too; with ToRecycleBin it goes to the recycle bin. A missing
    ''' file counts as deleted.
    ''' </summary>
    Public Function DeleteNamedFile(ByVal FileName As String, Optional ByRef ErrorMessage As String = "", Optional ByVal ToRecycleBin As Boolean = False) As Boolean
        ErrorMessage = ""
        Try
            If ToRecycleBin Then
                Dim FileOperation As New Win32API.SHFILEOPSTRUCT
                FileOperation.wFunc = Win32API.FO_DELETE
                FileOperation.pFrom = FileName & vbNullChar & vbNullChar
                FileOperation.fFlags = Win32API.FOF_ALLOWUNDO Or Win32API.FOF_NOCONFIRMATION Or Win32API.FOF_SILENT Or Win32API.FOF_NOERRORUI
                Dim Result As Integer = Win32API.SHFileOperation(FileOperation)
                If Result <> 0 Then Throw New Win32Exception(Result)
            Else
                Dim Attributes As FileAttributes
                SetFileOrFolderToNotReadOnlyIfItIsReadOnly(FileName, Attributes)
                File.Delete(FileName)
            End If
            Return True
        Catch ex As Exception
            ErrorMessage = ex.Message
            Return False
        End Try
    End Function

    ''' <summary>
    ''' DeleteNamedFile, tried again up to NumberOfRetries times.
    ''' </summary>
    Public Function DeleteNamedFileWithRetry(ByVal FileName As String, ByVal NumberOfRetries As Integer,
                                             Optional ByRef ErrorMessage As String = "", Optional ByVal ToRecycleBin As Boolean = False) As Boolean
        For Attempt As Integer = 0 To Math.Max(NumberOfRetries, 0)
            If Attempt > 0 Then Threading.Thread.Sleep(RetryWaitMilliseconds)
            If DeleteNamedFile(FileName, ErrorMessage, ToRecycleBin) Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Deletes an empty folder, a read-only one too.
    ''' </summary>
    Public Function DeleteNamedFolder(ByVal FolderName As String, Optional ByRef ErrorMessage As String = "") As Boolean
        ErrorMessage = ""
        Try
            Dim Attributes As FileAttributes
            SetFileOrFolderToNotReadOnlyIfItIsReadOnly(FolderName, Attributes)
            Directory.Delete(FolderName)
            Return True
        Catch ex As Exception
            ErrorMessage = ex.Message
            Return False
        End Try
    End Function

    ''' <summary>
    ''' True if the file exists and another handle keeps it from being opened exclusively.
    ''' </summary>
    Public Function FileIsLocked(ByVal FileName As String) As Boolean
        ' GENERIC_READ, no sharing, OPEN_EXISTING
        Dim Handle As IntPtr = Win32API.CreateFile(ConvertToUnicodeName(FileName), &H80000000, 0, IntPtr.Zero, 3, 0, IntPtr.Zero)
        If Handle = New IntPtr(-1) Then Return Marshal.GetLastWin32Error() = 32 ' ERROR_SHARING_VIOLATION
        Win32API.CloseHandle(Handle)
        Return False
    End Function

    ''' <summary>
    ''' FileIsLocked, asked again up to NumberOfRetries times while the file is locked.
    ''' </summary>
    Public Function FileIsLockedWithRetry(ByVal FileName As String, ByVal NumberOfRetries As Integer) As Boolean
        For Attempt As Integer = 0 To Math.Max(NumberOfRetries, 0)
            If Attempt > 0 Then Threading.Thread.Sleep(RetryWaitMilliseconds)
            If Not FileIsLocked(FileName) Then Return False
        Next
        Return True
    End Function

    ''' <summary>
    ''' A new unique file name in the temp folder; with CreateFile the file is created empty.
    ''' </summary>
    Public Function GetTempFileNameEx(ByVal CreateFile As Boolean) As String
        Dim FileName As String = Path.Combine(Path.GetTempPath(), "SF-" & Guid.NewGuid().ToString() & ".tmp")
        If CreateFile Then File.Create(FileName).Dispose()
        Return FileName
    End Function

    ''' <summary>
    ''' The length of a file, 0 if it cannot be read.
    ''' </summary>
    Public Function GetFileLength(ByVal FileName As String) As Long
        Try
            Return New FileInfo(FileName).Length
        Catch ex As Exception
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' The attributes of a file or folder (also in "\\?\" form), 0 if they cannot be read.
    ''' </summary>
    Public Function GetFileAttributes(ByVal FileName As String) As FileAttributes
        Dim Attributes As Integer = Win32API.GetFileAttributesW(ConvertToUnicodeName(FileName))
        If Attributes = -1 Then Return 0 ' INVALID_FILE_ATTRIBUTES
        Return CType(Attributes, FileAttributes)
    End Function

    ''' <summary>
    ''' The attributes of a folder, 0 if they cannot be read.
    ''' </summary>
    Public Function GetFolderAttributes(ByVal FolderName As String) As FileAttributes
        Return GetFileAttributes(FolderName)
    End Function

    ''' <summary>
    ''' Removes the read-only attribute. Returns True if it was set and is now removed;
    ''' OriginalAttributes receives the attributes before.
    ''' </summary>
    Public Function SetFileOrFolderToNotReadOnlyIfItIsReadOnly(ByVal Name As String, ByRef OriginalAttributes As FileAttributes) As Boolean
        OriginalAttributes = GetFileAttributes(Name)
        If (OriginalAttributes And FileAttributes.ReadOnly) = 0 Then Return False
        Return Win32API.SetFileAttributes(ConvertToUnicodeName(Name), OriginalAttributes And Not FileAttributes.ReadOnly)
    End Function

    ''' <summary>
    ''' True if the file starts with the gzip magic number 1F 8B.
    ''' </summary>
    Public Function MagicNumberOfFileMatchesGZIP(ByVal FileName As String) As Boolean
        Try
            Using Stream As New FileStream(FileName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                Return Stream.ReadByte() = &H1F AndAlso Stream.ReadByte() = &H8B
            End Using
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Shows the folder in Windows Explorer.
    ''' </summary>
    Public Sub OpenExplorer(ByVal Folder As String)
        Win32API.ShellExecute(IntPtr.Zero, "open", ExpandFileOrPath(Folder), "", "", 1)
    End Sub

    ''' <summary>
    ''' Lets the user pick a folder, starting at CurrentFolder. Returns "" when cancelled. Location
    ''' is the screen point of the clicked link; the system dialog places itself.
    ''' </summary>
    Public Function BrowseForFolder(ByVal Owner As Form, ByVal CurrentFolder As String, ByVal Location As Point) As String
        Using Dialog As New FolderBrowserDialog
            Dialog.SelectedPath = ExpandFileOrPath(CurrentFolder)
            If Dialog.ShowDialog(Owner) = DialogResult.OK Then Return Dialog.SelectedPath
        End Using
        Return ""
    End Function

    ''' <summary>
    ''' Puts a folder dropped on a text box (sender) into it; a dropped file gives its folder.
    ''' </summary>
    Public Sub HandleDropFolder(ByVal Frm As Form, ByVal sender As Object, ByVal e As DragEventArgs)
        Dim Dropped As String = ""
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            Dropped = CType(e.Data.GetData(DataFormats.FileDrop), String())(0)
            If File.Exists(Dropped) Then Dropped = Path.GetDirectoryName(Dropped)
        ElseIf e.Data.GetDataPresent(DataFormats.Text) Then
            Dropped = Trim(CStr(e.Data.GetData(DataFormats.Text)))
        End If
        If Dropped > "" Then
            CType(sender, TextBox).Text = FolderWithoutSlash(Dropped)
            ' The drop came from another window, so the form is brought to the front.
            Frm.Activate()
        End If
    End Sub

#End Region

#Region "Sizes, dates and values"

    ''' <summary>
    ''' A file size as text in B, KB, MB or GB.
    ''' </summary>
    Public Function TransformFileSize(ByVal Size As Long) As String
        If Size < 1024 Then Return Format(Size, "#,##0") & " B"
        If Size < 1048576 Then Return Format(Size / 1024, "#,##0.0") & " KB"
        If Size < 1073741824 Then Return Format(Size / 1048576, "#,##0.0") & " MB"
        Return Format(Size / 1073741824, "#,##0.0") & " GB"
    End Function

    ''' <summary>
    ''' A date as text for the sync database and the rules file, read back by StringFromFileToDate.
    ''' </summary>
    Public Function DateToStringforFile(ByVal Value As Date) As String
        Return Value.ToString(DateFormatForFile, CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' The date written by DateToStringforFile; Nothing if the text is no such date.
    ''' </summary>
    Public Function StringFromFileToDate(ByVal Text As String) As Date
        Dim Value As Date
        Date.TryParseExact(Text, DateFormatForFile, CultureInfo.InvariantCulture, DateTimeStyles.None, Value)
        Return Value
    End Function

    ''' <summary>
    ''' The time stamp of history folder and file names, e.g. "2024-03-01 14-05-09".
    ''' </summary>
    Public Function FormatDateToTimeStampString(ByVal Value As Date) As String
        Return Value.ToString(TimeStampFormat, CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' The date of a time stamp written by FormatDateToTimeStampString; Nothing if the text is none.
    ''' </summary>
    Public Function FormatTimeStampStringToDate(ByVal Text As String) As Date
        Dim Value As Date
        Date.TryParseExact(Text, TimeStampFormat, CultureInfo.InvariantCulture, DateTimeStyles.None, Value)
        Return Value
    End Function

    ''' <summary>
    ''' True for the rules-file value "Yes".
    ''' </summary>
    Public Function FromYesNoToBoolean(ByVal Value As String) As Boolean
        Return LCase(Trim(Value)) = "yes"
    End Function

    ''' <summary>
    ''' True if two file times differ by no more than the TimeThreshold option (seconds).
    ''' </summary>
    Public Function FileDatesDoMatch(ByVal Date1 As Date, ByVal Date2 As Date) As Boolean
        Return TimesDoMatch((Date1 - Date2).Ticks)
    End Function

    ''' <summary>
    ''' FileDatesDoMatch for two Windows file times.
    ''' </summary>
    Public Function FileDatesDoMatch(ByVal Time1 As Win32API.FILETIME, ByVal Time2 As Win32API.FILETIME) As Boolean
        Return TimesDoMatch(FileTimeTicks(Time1) - FileTimeTicks(Time2))
    End Function

    Private Function TimesDoMatch(ByVal DifferenceInTicks As Long) As Boolean
        Return Math.Abs(DifferenceInTicks) <= CLng(pCurrentOptions.TimeThreshold) * TimeSpan.TicksPerSecond
    End Function

    Friend Function FileTimeTicks(ByVal Time As Win32API.FILETIME) As Long
        Return (CLng(Time.dwHighDateTime) << 32) Or (CLng(Time.dwLowDateTime) And &HFFFFFFFFL)
    End Function

    ''' <summary>
    ''' The greater of two numbers.
    ''' </summary>
    Public Function Max(ByVal Value1 As Double, ByVal Value2 As Double) As Double
        Return Math.Max(Value1, Value2)
    End Function

    ''' <summary>
    ''' The smaller of two numbers.
    ''' </summary>
    Public Function Min(ByVal Value1 As Double, ByVal Value2 As Double) As Double
        Return Math.Min(Value1, Value2)
    End Function

    ''' <summary>
    ''' The login name of the current user.
    ''' </summary>
    Public Function GetUserLogin() As String
        Return Environment.UserName
    End Function

#End Region

#Region "Lists"

    ''' <summary>
    ''' Looks for Value in List, without regard to case. A sorted list is searched binary and Index
    ''' receives the position found or the position where Value belongs; otherwise Index receives
    ''' the position found or List.Count.
    ''' </summary>
    Public Function StringArrayListContains(ByVal List As List(Of String), ByVal ListIsSorted As Boolean, ByVal Value As String, ByRef Index As Integer) As Boolean
        If ListIsSorted Then
            Index = List.BinarySearch(Value, StringComparer.OrdinalIgnoreCase)
            If Index >= 0 Then Return True
            Index = Not Index
            Return False
        End If
        Index = List.FindIndex(Function(Item) String.Equals(Item, Value, StringComparison.OrdinalIgnoreCase))
        If Index >= 0 Then Return True
        Index = List.Count
        Return False
    End Function

    ''' <summary>
    ''' Looks for Key in a list sorted by its lower-case RelativeFileOrFolder. Index receives the
    ''' position found or the position where the key belongs.
    ''' </summary>
    Public Function ChangedActionListContains(ByVal List As List(Of SyncProcessing.CHANGED_ACTION_DATA), ByVal Key As String, ByRef Index As Integer) As Boolean
        Dim Low As Integer = 0
        Dim High As Integer = List.Count - 1
        Key = Key.ToLower
        While Low <= High
            Index = (Low + High) \ 2
            Dim Comparison As Integer = String.CompareOrdinal(List(Index).RelativeFileOrFolder, Key)
            If Comparison = 0 Then Return True
            If Comparison < 0 Then Low = Index + 1 Else High = Index - 1
        End While
        Index = Low
        Return False
    End Function

    ''' <summary>
    ''' Looks for a file by its lower-case short name (source or target name). Index receives its
    ''' position.
    ''' </summary>
    Public Function FileListContainsFile(ByVal Files As List(Of ReadFolderData.FILE_INFORMATION), ByVal ShortName As String, ByRef Index As Integer) As Boolean
        Index = Files.FindIndex(Function(Item) LCase(Item.ShortNameSource) = ShortName OrElse LCase(Item.ShortNameTarget) = ShortName)
        Return Index >= 0
    End Function

#End Region

#Region "Controls and windows"

    ''' <summary>
    ''' The number of selected rows (virtual lists too).
    ''' </summary>
    Public Function NumberOfSelectedItemsListView(ByVal LV As ListView) As Integer
        Return LV.SelectedIndices.Count
    End Function

    ''' <summary>
    ''' The index of the first selected row, -1 if none.
    ''' </summary>
    Public Function GetSelectedIndexListView(ByVal LV As ListView) As Integer
        If LV.SelectedIndices.Count = 0 Then Return -1
        Return LV.SelectedIndices(0)
    End Function

    ''' <summary>
    ''' The number of rows that fit completely in the list view, 0 when it shows no row.
    ''' </summary>
    Public Function ListViewGetVisibleCount(ByVal ListViewHandle As IntPtr) As Integer
        Dim LV As ListView = CType(Control.FromHandle(ListViewHandle), ListView)
        If LV.TopItem Is Nothing Then Return 0
        Dim RowBounds As Rectangle = LV.TopItem.Bounds
        Return (LV.ClientSize.Height - RowBounds.Top) \ RowBounds.Height
    End Function

    ''' <summary>
    ''' Switches on the protected DoubleBuffered property of a control against flicker.
    ''' </summary>
    Public Sub SetControlDoubleBuffered(ByVal Ctrl As Control)
        GetType(Control).GetProperty("DoubleBuffered", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).SetValue(Ctrl, True, Nothing)
    End Sub

    ''' <summary>
    ''' The width of a check box glyph.
    ''' </summary>
    Public Function GetCheckBoxWidth() As Integer
        Using Image As New Bitmap(1, 1), Canvas As Graphics = Graphics.FromImage(Image)
            Return CheckBoxRenderer.GetGlyphSize(Canvas, VisualStyles.CheckBoxState.UncheckedNormal).Width
        End Using
    End Function

    ''' <summary>
    ''' The right end of the longest text among the controls of Group that have the type and left
    ''' edge of SampleControl (one column of labels or radio buttons). AddCheckBoxWidth adds the
    ''' glyph of check boxes and radio buttons. 0 if Group holds no such control.
    ''' </summary>
    Public Function GetEndPositionOfLongestControlInGroup(ByVal Group As Control, ByVal SampleControl As Control, Optional ByVal AddCheckBoxWidth As Boolean = False) As Integer
        Dim EndPosition As Integer = 0
        For Each Ctrl As Control In Group.Controls
            If Ctrl.Left = SampleControl.Left AndAlso Ctrl.GetType() Is SampleControl.GetType() Then
                EndPosition = Math.Max(EndPosition, Ctrl.Left + TextRenderer.MeasureText(Ctrl.Text, Ctrl.Font).Width + If(AddCheckBoxWidth, GetCheckBoxWidth(), 0))
            End If
        Next
        Return EndPosition
    End Function

    ''' <summary>
    ''' Shrinks and moves the window into the working area of its screen.
    ''' </summary>
    Public Sub MakeSureWindowIsCompletelyVisibleOnScreen(ByVal Frm As Form)
        Dim Area As Rectangle = Screen.FromRectangle(Frm.Bounds).WorkingArea
        Frm.Width = Math.Min(Frm.Width, Area.Width)
        Frm.Height = Math.Min(Frm.Height, Area.Height)
        Frm.Left = Math.Max(Area.Left, Math.Min(Frm.Left, Area.Right - Frm.Width))
        Frm.Top = Math.Max(Area.Top, Math.Min(Frm.Top, Area.Bottom - Frm.Height))
    End Sub

    ''' <summary>
    ''' Plays a wave file (nothing if the name is empty or the file is missing); WaitUntilPlayed
    ''' returns only after the sound.
    ''' </summary>
    Public Sub PlaySound(ByVal SoundFile As String, ByVal WaitUntilPlayed As Boolean)
        If Not FileExists(SoundFile) Then Exit Sub
        Try
            Dim Player As New Media.SoundPlayer(SoundFile)
            If WaitUntilPlayed Then Player.PlaySync() Else Player.Play()
        Catch ex As Exception
            ' A sound that cannot be played is skipped.
        End Try
    End Sub

    ''' <summary>
    ''' Keeps Windows from sleeping while a run goes on (called on each timer tick with False) and
    ''' allows it again at the end (True).
    ''' </summary>
    Public Sub HandleWindowsSleepMode(ByVal AllowSleep As Boolean)
        If AllowSleep Then
            Win32API.SetThreadExecutionState(&H80000000UI) ' ES_CONTINUOUS
        Else
            Win32API.SetThreadExecutionState(&H1UI) ' ES_SYSTEM_REQUIRED
        End If
    End Sub

#End Region

#Region "Hashing and comparing"

    ''' <summary>
    ''' Hashes of whole files, read block by block so that a stop request ends the work.
    ''' </summary>
    Public NotInheritable Class Hashing

        ''' <summary>
        ''' The methods a rule offers to verify a copied file.
        ''' </summary>
        Public Enum HashTypes
            CRC
            MD5
            SHA1
        End Enum

        ''' <summary>
        ''' Hashes a file; HashValue receives the hash as hexadecimal text. On failure or stop it
        ''' returns False with ErrorMessage.
        ''' </summary>
        Public Shared Function GetHashOfFile(ByVal FileName As String, ByVal HashType As HashTypes, ByRef HashValue As String,
                                             ByRef ErrorMessage As String, ByVal Worker As BackgroundWorker) As Boolean
            HashValue = ""
            ErrorMessage = ""
            Try
                Using Algorithm As HashAlgorithm = CreateAlgorithm(HashType),
                      Stream As New FileStream(FileName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                    Dim Buffer(BlockSize - 1) As Byte
                    Dim Count As Integer = Stream.Read(Buffer, 0, BlockSize)
                    While Count > 0
                        If Worker IsNot Nothing AndAlso Worker.CancellationPending Then
                            ErrorMessage = GetResourceString("Message0045")
                            Return False
                        End If
                        Algorithm.TransformBlock(Buffer, 0, Count, Nothing, 0)
                        Count = Stream.Read(Buffer, 0, BlockSize)
                    End While
                    Algorithm.TransformFinalBlock(Buffer, 0, 0)
                    HashValue = BitConverter.ToString(Algorithm.Hash).Replace("-", "")
                End Using
                Return True
            Catch ex As Exception
                ErrorMessage = ex.Message
                Return False
            End Try
        End Function

        Private Shared Function CreateAlgorithm(ByVal HashType As HashTypes) As HashAlgorithm
            Select Case HashType
                Case HashTypes.CRC : Return New Crc32
                Case HashTypes.MD5 : Return MD5.Create()
                Case Else : Return SHA1.Create()
            End Select
        End Function

        ''' <summary>
        ''' CRC-32 as zip uses it (polynomial EDB88320).
        ''' </summary>
        Private NotInheritable Class Crc32
            Inherits HashAlgorithm

            Private Shared ReadOnly Table As UInteger() = MakeTable()
            Private Crc As UInteger

            Public Sub New()
                HashSizeValue = 32
                Initialize()
            End Sub

            Public Overrides Sub Initialize()
                Crc = &HFFFFFFFFUI
            End Sub

            Protected Overrides Sub HashCore(ByVal Data() As Byte, ByVal Start As Integer, ByVal Size As Integer)
                For i As Integer = Start To Start + Size - 1
                    Crc = Table(CInt((Crc Xor Data(i)) And &HFFUI)) Xor (Crc >> 8)
                Next
            End Sub

            Protected Overrides Function HashFinal() As Byte()
                Return BitConverter.GetBytes(Not Crc).Reverse().ToArray()
            End Function

            Private Shared Function MakeTable() As UInteger()
                Dim Result(255) As UInteger
                For n As Integer = 0 To 255
                    Dim Value As UInteger = CUInt(n)
                    For k As Integer = 1 To 8
                        Value = If((Value And 1UI) <> 0, &HEDB88320UI Xor (Value >> 1), Value >> 1)
                    Next
                    Result(n) = Value
                Next
                Return Result
            End Function

        End Class

    End Class

    ''' <summary>
    ''' Comparison of two files by content.
    ''' </summary>
    Public NotInheritable Class FileCompare

        ''' <summary>
        ''' True if both files hold the same bytes. While reading, the status shows MessageForStatus
        ''' with the percentage done. On a read error or stop it returns False with ErrorMessage.
        ''' </summary>
        Public Shared Function FilesAreEqual(ByVal FileName1 As String, ByVal FileName2 As String, ByVal Size1 As Long, ByVal Size2 As Long,
                                             ByVal MessageForStatus As String, ByRef ErrorMessage As String, ByVal Worker As BackgroundWorker) As Boolean
            ErrorMessage = ""
            If Size1 <> Size2 Then Return False
            Try
                Using Stream1 As New FileStream(FileName1, FileMode.Open, FileAccess.Read, FileShare.ReadWrite),
                      Stream2 As New FileStream(FileName2, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                    Dim Buffer1(BlockSize - 1) As Byte
                    Dim Buffer2(BlockSize - 1) As Byte
                    Dim BytesDone As Long = 0
                    Do
                        If Worker IsNot Nothing AndAlso Worker.CancellationPending Then
                            ErrorMessage = GetResourceString("Message0045")
                            Return False
                        End If
                        Dim Count As Integer = ReadBlock(Stream1, Buffer1)
                        If ReadBlock(Stream2, Buffer2) <> Count Then Return False
                        If Count = 0 Then Return True
                        For i As Integer = 0 To Count - 1
                            If Buffer1(i) <> Buffer2(i) Then Return False
                        Next
                        BytesDone += Count
                        SyncProcessing.FillProgressStringForStatusBar(MessageForStatus, "", CInt(BytesDone * 100 \ Size1))
                    Loop
                End Using
            Catch ex As Exception
                ErrorMessage = ex.Message
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Fills the buffer unless the file ends first; returns the number of bytes read.
        ''' </summary>
        Private Shared Function ReadBlock(ByVal Stream As Stream, ByVal Buffer() As Byte) As Integer
            Dim Total As Integer = 0
            Dim Count As Integer
            Do
                Count = Stream.Read(Buffer, Total, Buffer.Length - Total)
                Total += Count
            Loop While Count > 0 AndAlso Total < Buffer.Length
            Return Total
        End Function

    End Class

#End Region

End Module

Imports System.Globalization
Imports System.IO
Imports System.Reflection

''' <summary>
''' The program's options (pCurrentOptions), the options file and the program-wide state.
''' </summary>
Module SyncOptions

    ''' <summary>
    ''' Each option is a property and is kept in the options file as one line "Name=Value"; arrays
    ''' keep their elements separated by "|". Fields hold the state of the current run and are
    ''' never saved.
    ''' </summary>
    Public Class OPTIONS_DEFINITION

        ' Set at start, not saved
        Public BackGroundProcessing As Boolean = False
        Public RunningInPortableMode As Boolean = False
        Public SyncFoldersIsRunningInAdminMode As Boolean = False
        Public FullFileNameLogFile As String = ""
        Public LoggingTechnicalDetailsEnabled As Boolean = False

        ' General
        Public Property Language As String = "English"
        Public Property CheckForUpdatesAutomatically As Boolean = False
        Public Property RunAsAdministrator As Boolean = False
        Public Property AllowMultipleInstances As Boolean = False
        Public Property MigrateScheduledTasks As Boolean = False
        Public Property QuestionOnSynchronization As Int32 = 1
        Public Property QuestionOnDelete As Int32 = 1
        Public Property ShowAlertMessages As Int32 = 1
        Public Property DefaultSaveFolder As String = ""
        Public Property DefaultShortFolderNameForHistory As String = "History"
        Public Property SoundFileScanFinished As String = ""
        Public Property SoundFileSynchronizationFinished As String = ""
        Public Property RecentFiles As String() = Enumerable.Repeat("", 10).ToArray()

        ' Logging
        Public Property LoggingEnabled As ActiveStatus = ActiveStatus.Enabled
        Public Property LogDuringScanning As ActiveStatus = ActiveStatus.Enabled
        Public Property LogDuringSynchronization As ActiveStatus = ActiveStatus.Enabled
        Public Property LogResultsAndErrorsOnly As ActiveStatus = ActiveStatus.Disabled
        Public Property MaxLogFileSize As Int32 = 5
        Public Property FullFileNameAlternativeLogFile As String = ""

        ' Copying and the sync database
        Public Property CopyToTempFileBeforeOverwrite As Boolean = True
        Public Property CopyFilesWithoutBuffering As Boolean = False
        Public Property FileCopySpeedLimitation As Int32 = 0
        Public Property TimeThreshold As Int32 = 2
        Public Property ShortNameDatabaseFile As String = "SyncFolders.sfdb"
        Public Property DatabaseFileAttributeReadOnly As Boolean = False
        Public Property DatabaseFileAttributeHidden As Boolean = True
        Public Property DatabaseFileAttributeSystem As Boolean = False

        ' Update check and web addresses
        Public Property UrlVersionInformationLocation1 As String = "http://127.0.0.1:8000/version.txt"
        Public Property UrlVersionInformationLocation2 As String = "http://127.0.0.1:8000/version2.txt"
        Public Property UrlVersionInformationLocation3 As String = "http://127.0.0.1:8000/version3.txt"
        Public Property WebAddressHomePage As String = "http://127.0.0.1:8000/index.html"
        Public Property WebAddressChangeLog As String = "http://127.0.0.1:8000/changelog.html"
        Public Property WebAddressDonate As String = "http://127.0.0.1:8000/donate.html"
        Public Property MailAddress As String = "syncfolders@localhost"

        ' Windows: a height of 0 means no saved layout
        Public Property MainFormTop As Int32 = 0
        Public Property MainFormLeft As Int32 = 0
        Public Property MainFormWidth As Int32 = 0
        Public Property MainFormHeight As Int32 = 0
        Public Property ColumnHeaderWidthRules As Int32() = {}
        Public Property DetailsWindowIsVisible As Boolean = False
        Public Property FilesFormTop As Int32 = 0
        Public Property FilesFormLeft As Int32 = 0
        Public Property FilesFormWidth As Int32 = 0
        Public Property FilesFormHeight As Int32 = 0
        Public Property FilesFormTreeViewWidth As Int32 = 200
        Public Property ShowFolderTreeFilesForm As Boolean = False
        Public Property KeepLastFileFolderVisibleFilesForm As Boolean = True
        Public Property ShowColumnFileSizeFilesForm As Boolean = True
        Public Property ShowColumnFileDateFilesForm As Boolean = True
        Public Property ShowColumnResultMessageFilesForm As Boolean = True
        Public Property ShowColumnRuleNumberFilesForm As Boolean = True
        Public Property ColumnHeaderWidthFilesForm_Name As Int32 = 200
        Public Property ColumnHeaderWidthFilesForm_SourceFolder As Int32 = 200
        Public Property ColumnHeaderWidthFilesForm_FileSizeSource As Int32 = 80
        Public Property ColumnHeaderWidthFilesForm_FileDateSource As Int32 = 120
        Public Property ColumnHeaderWidthFilesForm_TargetFolder As Int32 = 200
        Public Property ColumnHeaderWidthFilesForm_FileSizeTarget As Int32 = 80
        Public Property ColumnHeaderWidthFilesForm_FileDateTarget As Int32 = 120
        Public Property ColumnHeaderWidthFilesForm_Result As Int32 = 200
        Public Property ColumnHeaderWidthFilesForm_RuleNumber As Int32 = 45

    End Class

    Public Enum ActiveStatus
        Disabled = 0
        Enabled = 1
    End Enum

    Public pCurrentOptions As New OPTIONS_DEFINITION
    Public pFileNameSyncOptions As String = ""
    Public pFileNameSyncOptionsBackup As String = ""
    Public pSearchProcessIsRunning As Boolean = False
    Public pForeGroundProcessIsUpdatingResults As Boolean = False
    Public pMutexSyncFolders As Threading.Mutex
    ''' <summary>
    ''' Set when the program closes to install a new version.
    ''' </summary>
    Public ExitJustBeforeNewInstallation As Boolean = False

    ''' <summary>
    ''' Starts from the defaults and takes every option that the file holds; a line that cannot be
    ''' read keeps its default. A missing file, or one without any option, gives the defaults, a
    ''' Message and False. OptionsPath is the settings folder, where the log file is kept.
    ''' </summary>
    Public Function ReadOptions(ByVal FileName As String, ByVal OptionsPath As String, ByRef Options As OPTIONS_DEFINITION, ByRef Message As String) As Boolean

        Dim NumberOfOptionsRead As Int32 = 0
        Message = ""
        Options = New OPTIONS_DEFINITION
        Options.FullFileNameLogFile = FolderWithSlash(OptionsPath) & "SyncFolders Log.txt"
        Options.RunningInPortableMode = SyncFoldersIsRunningInPortableMode()
        Try
            Options.SyncFoldersIsRunningInAdminMode = New Security.Principal.WindowsPrincipal(Security.Principal.WindowsIdentity.GetCurrent()).IsInRole(Security.Principal.WindowsBuiltInRole.Administrator)
        Catch ex As Exception
            ' Unknown rights count as no administrator.
        End Try

        If Not File.Exists(FileName) Then
            Message = GetResourceString("MessageOptionsFileNotFound", FileName)
            Return False
        End If
        Try
            For Each Line As String In File.ReadAllLines(FileName)
                Dim Position As Int32 = Line.IndexOf("="c)
                If Position > 0 Then
                    Dim OneOption As PropertyInfo = GetType(OPTIONS_DEFINITION).GetProperty(Line.Substring(0, Position).Trim)
                    If OneOption IsNot Nothing Then
                        Try
                            OneOption.SetValue(Options, TextToValue(Line.Substring(Position + 1), OneOption.PropertyType, OneOption.GetValue(Options)))
                            NumberOfOptionsRead += 1
                        Catch ex As Exception
                            ' The option keeps its default.
                        End Try
                    End If
                End If
            Next
        Catch ex As Exception
            ' An unreadable file is handled as a damaged one.
        End Try
        If NumberOfOptionsRead = 0 Then
            Message = GetResourceString("MessageOptionsFileDamaged", FileName)
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Writes every option as "Name=Value"; when FileName is the options file, its backup gets the
    ''' same lines.
    ''' </summary>
    Public Function SaveOptions(ByVal FileName As String, ByVal Options As OPTIONS_DEFINITION, ByRef ErrorMessage As String) As Boolean

        Dim Lines As New List(Of String)
        ErrorMessage = ""
        For Each OneOption As PropertyInfo In GetType(OPTIONS_DEFINITION).GetProperties()
            Dim Value As Object = OneOption.GetValue(Options)
            If TypeOf Value Is Array Then
                Lines.Add(OneOption.Name & "=" & String.Join("|", CType(Value, Array).Cast(Of Object).Select(Function(Element) Convert.ToString(Element, CultureInfo.InvariantCulture))))
            Else
                Lines.Add(OneOption.Name & "=" & Convert.ToString(Value, CultureInfo.InvariantCulture))
            End If
        Next
        Try
            File.WriteAllLines(FileName, Lines)
            If FileName = pFileNameSyncOptions AndAlso pFileNameSyncOptionsBackup > "" Then
                File.WriteAllLines(pFileNameSyncOptionsBackup, Lines)
            End If
        Catch ex As Exception
            ErrorMessage = GetResourceString("MessageOptionsNotSaved", FileName, MessageWithoutDot(ex.Message))
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' An array keeps the elements of CurrentValue that the text does not give.
    ''' </summary>
    Private Function TextToValue(ByVal Text As String, ByVal ValueType As Type, ByVal CurrentValue As Object) As Object

        If ValueType.IsArray Then
            Dim Elements() As String = If(Text = "", {}, Text.Split("|"c))
            Dim Result As Array = Array.CreateInstance(ValueType.GetElementType, Math.Max(Elements.Length, CType(CurrentValue, Array).Length))
            Array.Copy(CType(CurrentValue, Array), Result, CType(CurrentValue, Array).Length)
            For i As Int32 = 0 To Elements.Length - 1
                Result.SetValue(TextToValue(Elements(i), ValueType.GetElementType, Nothing), i)
            Next
            Return Result
        ElseIf ValueType.IsEnum Then
            Return [Enum].Parse(ValueType, Text)
        End If
        Return Convert.ChangeType(Text, ValueType, CultureInfo.InvariantCulture)
    End Function

    Public ReadOnly Property SyncFoldersStartUpPath As String
        Get
            Return Path.GetDirectoryName(Assembly.GetExecutingAssembly.Location)
        End Get
    End Property

    ''' <summary>
    ''' The program's version, "4.0.0"; with WithRevision "4.0.0.0".
    ''' </summary>
    Public Function SyncFoldersVersion(ByVal WithRevision As Boolean) As String
        Return Assembly.GetExecutingAssembly.GetName.Version.ToString(If(WithRevision, 4, 3))
    End Function

    ''' <summary>
    ''' The folder that the installation puts the program in.
    ''' </summary>
    Private Function SyncFoldersInstallationFolder() As String
        Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles), "SyncFolders")
    End Function

    Public Function SyncFoldersIsInstalled() As Boolean
        Return File.Exists(Path.Combine(SyncFoldersInstallationFolder(), "SyncFolders.exe"))
    End Function

    ''' <summary>
    ''' Every copy that does not run from the installation folder is portable and keeps its
    ''' settings in "User Data" beside it.
    ''' </summary>
    Public Function SyncFoldersIsRunningInPortableMode() As Boolean
        Return String.Compare(FolderWithSlash(SyncFoldersStartUpPath), FolderWithSlash(SyncFoldersInstallationFolder()), True) <> 0
    End Function

    ''' <summary>
    ''' The folder of the current rules file; without one the default save folder, or else the
    ''' default folder for rules files.
    ''' </summary>
    Public ReadOnly Property CurrentPathFileNameRules As String
        Get
            Dim CurrentPath As String = ""
            If MainForm.CurrentFileNameRules > "" Then CurrentPath = GetPathFromFileOrFolderName(MainForm.CurrentFileNameRules)
            If CurrentPath > "" Then Return CurrentPath
            If pCurrentOptions.DefaultSaveFolder.Length > 0 Then Return ExpandFileOrPath(pCurrentOptions.DefaultSaveFolder)
            Return GetDefaultFolderForRulesFile()
        End Get
    End Property

    Public Function GetDefaultFolderForRulesFile() As String
        Return Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
    End Function

End Module

Partial Module SyncLibrary

    ''' <summary>
    ''' True while a scan or synchronization runs.
    ''' </summary>
    Public pCurrentlyProcessing As Boolean = False

End Module

Option Strict On
Option Explicit On

Imports System.Net
Imports SyncFolders.General.GeneralLibrary

Namespace My

    Partial Friend Class MyApplication

        Public Sub New()
            MyBase.New(Microsoft.VisualBasic.ApplicationServices.AuthenticationMode.Windows)
            Me.IsSingleInstance = False
            Me.EnableVisualStyles = True
            Me.SaveMySettingsOnExit = True
            Me.ShutdownStyle = Microsoft.VisualBasic.ApplicationServices.ShutdownMode.AfterMainFormCloses
        End Sub

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = My.Forms.MainForm
        End Sub

        Protected Overrides Function OnInitialize(ByVal commandLineArgs As System.Collections.ObjectModel.ReadOnlyCollection(Of String)) As Boolean
            Me.MinimumSplashScreenDisplayTime = 0
            Return MyBase.OnInitialize(commandLineArgs)
        End Function

        Private Sub MyApplication_Startup(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs) Handles Me.Startup

            '-3--Stelle sicher, dass optionen-Datei vorhanden ist-------------------------------------------------
            Dim OptionsPathForLocalSettingsFolder As String = ""
            Dim FatalErrorFound As Boolean
            Dim Message As String = ""
            CheckLocalSettingsFolderAtStartUp(FatalErrorFound, OptionsPathForLocalSettingsFolder)
            If FatalErrorFound Then
                e.Cancel = True
                Exit Sub
            End If

            '-7--Copy Options from Backup-------------------------------------------------------------------------
            pFileNameSyncOptions = FolderWithSlash(OptionsPathForLocalSettingsFolder) & "SyncFolders Options.ini"
            pFileNameSyncOptionsBackup = FolderWithSlash(OptionsPathForLocalSettingsFolder) & "SyncFolders Options backup.ini"
            If Not FileExists(pFileNameSyncOptions) Then
                If FileExists(pFileNameSyncOptionsBackup) Then
                    CopyNamedFile(pFileNameSyncOptionsBackup, pFileNameSyncOptions)
                End If
            End If

            '-7--Fall sich programm bei mtp-klonen von SyncFolders 2.8 (und niedriger) befindet: rename options-datei
            If Not SyncFoldersIsRunningInPortableMode() Then
                If Not FileExists(pFileNameSyncOptions) Then
                    If FileExists(OptionsPathForLocalSettingsFolder & "\SyncFolders Options.txt") Then
                        RenameFile(OptionsPathForLocalSettingsFolder & "\SyncFolders Options.txt", pFileNameSyncOptions)
                    ElseIf FileExists(OptionsPathForLocalSettingsFolder & "\SyncRules Options 3.0.txt") Then
                        RenameFile(OptionsPathForLocalSettingsFolder & "\SyncRules Options 3.0.txt", pFileNameSyncOptions)
                    End If
                End If
            End If

            '-9--Optionen einlesen--------------------------------------------------------------------------------
            ReadOptions(pFileNameSyncOptions, OptionsPathForLocalSettingsFolder, pCurrentOptions, Message)

            '-9--Command line übergabe mit /Background------------------------------------------------------------
            pCurrentOptions.BackGroundProcessing = BackGroundProcessing()

            '-13--Programm als Administrator starten falls Option eingeschaltet und bisher nicht als Admin-------
            If RestartSyncFoldersDueToAdminRights() Then
                Try
                    Dim Info As ProcessStartInfo
                    Info = Process.GetCurrentProcess.StartInfo
                    Info.Verb = "runas"
                    Info.Arguments = ""
                    For Each Item In My.Application.CommandLineArgs
                        If Item.Contains(" ") Then Item = Chr(34) & Item & Chr(34)
                        Info.Arguments = Info.Arguments & Chr(32) & Item
                    Next
                    Info.Arguments = Info.Arguments & Chr(32) & "/second_start_as_administrator"
                    Info.FileName = System.Reflection.Assembly.GetEntryAssembly.Location
                    Dim AdminProcess As New System.Diagnostics.Process
                    AdminProcess.StartInfo = Info
                    AdminProcess.Start()
                    e.Cancel = True
                    Exit Sub
                Catch ex As Exception
                    'ok
                End Try
            End If

            '-17--Prüfe ob Mutex vorhanden------------------------------------------------------------------------
            pMutexSyncFolders = New System.Threading.Mutex(False, "MutexSyncFolders")
            Try
                If pMutexSyncFolders.WaitOne(TimeSpan.Zero, True) Then
                Else
                    If Not pCurrentOptions.AllowMultipleInstances And Not pCurrentOptions.BackGroundProcessing Then
                        '--Falls Instanz aktiv und von Windows in taskZelle/trayIcon gesteckt, diese als aktiv erklaeren
                        Dim processes As Process() = Process.GetProcessesByName("syncfolders")
                        Dim pro As Process
                        For Each pro In processes
                            AllowSetForegroundWindow(pro.Id)
                        Next
                        e.Cancel = True
                        NativeMethods.SendNotifyMessage(CType(NativeMethods.HWND_BROADCAST, IntPtr), NativeMethods.SHOW_ME_BECAUSE_ANOTHER_INSTANCE_STARTED, IntPtr.Zero, IntPtr.Zero)
                        Threading.Thread.Sleep(40)
                        Exit Sub
                    End If
                End If
            Catch ex As Exception
                'ok
            End Try

            '-19--Im Hintergrundmodus Vordergrundfenster sperren--------------------------------------------------
            If pCurrentOptions.BackGroundProcessing Then
                LockSetForegroundWindow(LSFW_LOCK)
            End If

            '-21--Erlaube max. X copy-vorgänge gleichzeitig---------------------------------------------------------
            ServicePointManager.DefaultConnectionLimit = 25

        End Sub

        Private Function RestartSyncFoldersDueToAdminRights() As Boolean
            If WindowsXPOrLower() Then
                Return False
            End If
            If pCurrentOptions.SyncFoldersIsRunningInAdminMode Then
                Return False
            End If
            For Each Item In My.Application.CommandLineArgs
                If Item.ToLower = "/second_start_as_administrator" Then
                    Return False
                End If
            Next
            If Not pCurrentOptions.RunAsAdministrator Then
                Return False
            End If
            If System.Diagnostics.Debugger.IsAttached Then
                Return False
            End If
            Return True
        End Function

        Private Sub CheckLocalSettingsFolderAtStartUp(ByRef FatalErrorFound As Boolean, ByRef SyncFoldersOptionsPath As String)
            Dim Message As String = ""
            FatalErrorFound = False
            SyncFoldersOptionsPath = ""

            'OptionsPath muss existieren mit subfolder SyncFolders und Datei syncfolders options.ini
            SyncFoldersOptionsPath = FolderWithoutSlash(System.Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)) & "\SyncFolders"
            Dim OptionsFileNameInSyncFoldersFolder = FolderWithSlash(SyncFoldersOptionsPath) & "SyncFolders Options.ini"
            If Not SyncFoldersIsRunningInPortableMode() Then
                'SyncFolders.exe is running in normal mode (and not portable)
                If Not FolderExists(SyncFoldersOptionsPath, False, Nothing) Then
                    If Not CreateFolder(SyncFoldersOptionsPath, Message, CType(0, IO.FileAttributes)) Then
                        MsgBoxEx(GetResourceString("Message0047", SyncFoldersOptionsPath, Nothing, Nothing), MsgBoxStyle.OkOnly, Nothing)
                        FatalErrorFound = True
                        Exit Sub
                    End If
                Else
                    If FolderExists(FolderWithSlash(SyncFoldersOptionsPath) & "tmp", False, Nothing) Then DeleteNamedFolder(FolderWithSlash(SyncFoldersOptionsPath) & "tmp")
                End If
            Else
                'SyncFolders.exe is running in portable mode
                SyncFoldersOptionsPath = FolderWithSlash(SyncFoldersStartUpPath) & "User Data"
                'Check folder ./User Data
                If Not FatalErrorFound AndAlso Not FolderExists(SyncFoldersOptionsPath, False, Nothing) Then
                    If Not CreateFolder(SyncFoldersOptionsPath, Message, CType(0, IO.FileAttributes)) Then
                        MsgBoxEx(GetResourceString("Message0101", SyncFoldersOptionsPath, MessageWithoutDot(Message), Nothing), MsgBoxStyle.OkOnly, Nothing)
                        FatalErrorFound = True
                    End If
                End If
                'Check folder ./User Data/username
                SyncFoldersOptionsPath = FolderWithSlash(SyncFoldersOptionsPath) & GetUserLogin()
                If Not FatalErrorFound AndAlso Not FolderExists(SyncFoldersOptionsPath, False, Nothing) Then
                    If Not CreateFolder(SyncFoldersOptionsPath, Message, CType(0, IO.FileAttributes)) Then
                        MsgBoxEx(GetResourceString("Message0101", SyncFoldersOptionsPath, MessageWithoutDot(Message), Nothing), MsgBoxStyle.OkOnly, Nothing)
                        FatalErrorFound = True
                    End If
                End If
                'Copy Options to portable folder if not present
                If Not FatalErrorFound And Not FileExists(FolderWithSlash(SyncFoldersOptionsPath) & "SyncFolders Options.ini") And FileExists(OptionsFileNameInSyncFoldersFolder) Then
                    'copy options-file into portable folder
                    CopyNamedFile(OptionsFileNameInSyncFoldersFolder, FolderWithSlash(SyncFoldersOptionsPath) & "SyncFolders Options.ini")
                End If
            End If

        End Sub

        Private Function BackGroundProcessing() As Boolean
            Dim CommandLineArgs As String
            Dim NewCommands As String
            CommandLineArgs = LCase(Command())
            NewCommands = CommandLineArgs
            NewCommands = Replace(NewCommands, Chr(34), "")
            If Not InStr(1, NewCommands, "/background") = 0 Then
                BackGroundProcessing = True
                NewCommands = Replace(NewCommands, "/background", "")
            Else
                BackGroundProcessing = False
            End If
        End Function
    End Class


End Namespace

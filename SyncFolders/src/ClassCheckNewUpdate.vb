Imports System.IO

''' <summary>
''' Reads the version information, a plain-text file of Name=Value lines, from the first of the
''' options' UrlVersionInformationLocation1-3 that answers:
''' Version=, UrlVersionInformationLocation1-3=, WebAddressHomePage=, WebAddressChangeLog=,
''' WebAddressDonate=, MailAddress=, and one [DownloadLink] section per download location with
''' UrlLatestVersionSyncFoldersSetupFile=, UrlLatestVersionSyncFoldersSetupFileZipped= and
''' UrlLatestVersionSyncFoldersPortable=. Other lines are ignored.
''' </summary>
Public Class ClassCheckNewUpdate

    Public Enum DOWNLOAD_TYPE
        DownloadLatestVersionToUpgradeSyncFolders
        DownloadInstallationFileToDisk
        DownloadLatestVersionToDisk
        DownloadLatestPortableVersionToDisk
    End Enum

    ''' <summary>
    ''' The files of one download location; an empty address means the location lacks that file.
    ''' </summary>
    Public Structure ONE_DOWNLOAD_LINK
        Dim UrlLatestVersionSyncFoldersSetupFile As String
        Dim UrlLatestVersionSyncFoldersSetupFileZipped As String
        Dim UrlLatestVersionSyncFoldersPortable As String
    End Structure

    Public NewVersionIsAvialable As Boolean = False
    ''' <summary>
    ''' After CheckIfNewVersionIsAvailable: why no new version is offered.
    ''' </summary>
    Public Resultmessage As String = ""
    ' Values taken from the version information; empty when it has none.
    Public UrlVersionInformationLocation1 As String = ""
    Public UrlVersionInformationLocation2 As String = ""
    Public UrlVersionInformationLocation3 As String = ""
    Public WebAddressHomePage As String = ""
    Public WebAddressChangeLog As String = ""
    Public WebAddressDonate As String = ""
    Public MailAddress As String = ""
    Private LatestVersion As Version = Nothing
    Private DownloadLinks As New List(Of ONE_DOWNLOAD_LINK)

    ''' <summary>
    ''' Sets NewVersionIsAvialable when the version information names a higher version than this
    ''' program's; otherwise Resultmessage tells that the program is up to date or that no
    ''' information could be read.
    ''' </summary>
    Public Sub CheckIfNewVersionIsAvailable()
        NewVersionIsAvialable = False
        If Not ReadVersionInformation() Then Exit Sub
        If LatestVersion > New Version(SyncFoldersVersion(True)) Then
            NewVersionIsAvialable = True
        Else
            Resultmessage = GetResourceString("MessageUpToDate", SyncFoldersVersion(False))
        End If
    End Sub

    ''' <summary>
    ''' The download locations of the version information, read when first asked for.
    ''' </summary>
    Public ReadOnly Property AllDownloadLinks As List(Of ONE_DOWNLOAD_LINK)
        Get
            If LatestVersion Is Nothing Then ReadVersionInformation()
            Return DownloadLinks
        End Get
    End Property

    ''' <summary>
    ''' Tries every version-information location and every file of every download location and
    ''' shows which could be reached.
    ''' </summary>
    Public Sub TestIfAllFilesCanBeReached()
        Dim Urls As New List(Of String) From {pCurrentOptions.UrlVersionInformationLocation1,
            pCurrentOptions.UrlVersionInformationLocation2, pCurrentOptions.UrlVersionInformationLocation3}
        Dim Report As String = ""
        If Not ReadVersionInformation() Then Report = Resultmessage & vbCrLf & vbCrLf
        For Each Link As ONE_DOWNLOAD_LINK In DownloadLinks
            Urls.AddRange({Link.UrlLatestVersionSyncFoldersSetupFile, Link.UrlLatestVersionSyncFoldersSetupFileZipped, Link.UrlLatestVersionSyncFoldersPortable})
        Next
        For Each Url As String In Urls
            If Url = "" Then Continue For
            Try
                Using Client As New WebClientEx With {.TimeOutForWebRequest = TIME_OUT_WEB_REQUEST}
                    Client.OpenRead(Url).Close()
                End Using
                Report &= "Reached: " & Url & vbCrLf
            Catch ex As Exception
                Report &= "Not reached: " & Url & " (" & MessageWithoutDot(ex.Message) & ")" & vbCrLf
            End Try
        Next
        MsgBoxEx(Report, MsgBoxStyle.Information)
    End Sub

    ''' <summary>
    ''' Downloads the version information NumberOfDownloads times from one location and shows how
    ''' many downloads succeeded and how long they took. MyWebsite, GoogleDrive and Dropbox are
    ''' the options' UrlVersionInformationLocation1, 2 and 3.
    ''' </summary>
    Public Sub TestDownloadSpeed(ByVal Location As String, ByVal NumberOfDownloads As Integer)
        Dim Url As String = pCurrentOptions.UrlVersionInformationLocation1
        If Location = "GoogleDrive" Then Url = pCurrentOptions.UrlVersionInformationLocation2
        If Location = "Dropbox" Then Url = pCurrentOptions.UrlVersionInformationLocation3
        Dim Succeeded As Integer = 0
        Dim LastError As String = ""
        Dim Watch As Stopwatch = Stopwatch.StartNew
        For n As Integer = 1 To NumberOfDownloads
            Try
                Using Client As New WebClientEx With {.TimeOutForWebRequest = TIME_OUT_WEB_REQUEST}
                    Client.DownloadString(Url)
                End Using
                Succeeded += 1
            Catch ex As Exception
                LastError = ex.Message
            End Try
        Next
        Watch.Stop()
        MsgBoxEx(Location & " (" & Url & "): " & Succeeded & " of " & NumberOfDownloads & " downloads succeeded in " &
                 Watch.ElapsedMilliseconds & " ms." & If(LastError = "", "", vbCrLf & "Last error: " & LastError), MsgBoxStyle.Information)
    End Sub

    ''' <summary>
    ''' Reads the first location that answers with a valid Version= line. Returns False, with
    ''' Resultmessage set, when none does.
    ''' </summary>
    Private Function ReadVersionInformation() As Boolean
        For Each Url As String In {pCurrentOptions.UrlVersionInformationLocation1, pCurrentOptions.UrlVersionInformationLocation2, pCurrentOptions.UrlVersionInformationLocation3}
            If Url = "" Then Continue For
            Try
                Using Client As New WebClientEx With {.TimeOutForWebRequest = TIME_OUT_WEB_REQUEST, .Encoding = System.Text.Encoding.UTF8}
                    If ParseVersionInformation(Client.DownloadString(Url)) Then Return True
                End Using
            Catch ex As Exception
                ' Try the next location.
            End Try
        Next
        Resultmessage = GetResourceString("Message0063")
        Return False
    End Function

    ''' <summary>
    ''' Takes the values of one version-information file. False when it has no valid Version= line.
    ''' </summary>
    Private Function ParseVersionInformation(ByVal Text As String) As Boolean
        Dim Links As New List(Of ONE_DOWNLOAD_LINK)
        Dim Link As ONE_DOWNLOAD_LINK
        Dim ReadVersion As Version = Nothing
        For Each Line As String In Text.Split({ControlChars.Cr, ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)
            Line = Line.Trim
            If String.Compare(Line, "[DownloadLink]", True) = 0 Then
                Links.Add(New ONE_DOWNLOAD_LINK With {.UrlLatestVersionSyncFoldersSetupFile = "",
                          .UrlLatestVersionSyncFoldersSetupFileZipped = "", .UrlLatestVersionSyncFoldersPortable = ""})
                Continue For
            End If
            Dim Position As Integer = Line.IndexOf("="c)
            If Position < 1 Then Continue For
            Dim Name As String = Line.Substring(0, Position).Trim.ToLower
            Dim Value As String = Line.Substring(Position + 1).Trim
            Select Case Name
                Case "version" : Version.TryParse(Value, ReadVersion)
                Case "urlversioninformationlocation1" : UrlVersionInformationLocation1 = Value
                Case "urlversioninformationlocation2" : UrlVersionInformationLocation2 = Value
                Case "urlversioninformationlocation3" : UrlVersionInformationLocation3 = Value
                Case "webaddresshomepage" : WebAddressHomePage = Value
                Case "webaddresschangelog" : WebAddressChangeLog = Value
                Case "webaddressdonate" : WebAddressDonate = Value
                Case "mailaddress" : MailAddress = Value
                Case Else
                    ' A link belongs to the last [DownloadLink] section.
                    If Links.Count = 0 Then Continue For
                    Link = Links(Links.Count - 1)
                    Select Case Name
                        Case "urllatestversionsyncfolderssetupfile" : Link.UrlLatestVersionSyncFoldersSetupFile = Value
                        Case "urllatestversionsyncfolderssetupfilezipped" : Link.UrlLatestVersionSyncFoldersSetupFileZipped = Value
                        Case "urllatestversionsyncfoldersportable" : Link.UrlLatestVersionSyncFoldersPortable = Value
                    End Select
                    Links(Links.Count - 1) = Link
            End Select
        Next
        If ReadVersion Is Nothing Then Return False
        LatestVersion = ReadVersion
        DownloadLinks = Links
        Return True
    End Function

End Class

''' <summary>
''' Progress of DownloadFileFromWeb; TotalBytesToDo is -1 when the server does not tell the length.
''' </summary>
Public Structure DOWNLOAD_FILE_PROGRESS
    Dim PercentageCompleted As Integer
    Dim TotalBytesDone As Long
    Dim TotalBytesToDo As Long
End Structure

''' <summary>
''' File downloads for the update of SyncFolders.
''' </summary>
Module WebDownload

    ''' <summary>
    ''' Milliseconds that a web request of the update may wait for an answer.
    ''' </summary>
    Friend Const TIME_OUT_WEB_REQUEST As Integer = 15000

    ''' <summary>
    ''' True when a network connection is up. No address is contacted.
    ''' </summary>
    Public Function ConnectedToInternet() As Boolean
        Return Net.NetworkInformation.NetworkInterface.GetIsNetworkAvailable()
    End Function

    ''' <summary>
    ''' Downloads Url to FileName, reporting DOWNLOAD_FILE_PROGRESS to the worker, and stops when
    ''' the worker is cancelled. Returns False, with ResultMessage set on an error, when the file
    ''' is not complete; an incomplete file is deleted.
    ''' </summary>
    Public Function DownloadFileFromWeb(ByVal Url As String, ByVal FileName As String, ByRef ResultMessage As String,
                                        ByVal Worker As System.ComponentModel.BackgroundWorker) As Boolean
        Dim Progress As DOWNLOAD_FILE_PROGRESS
        Dim Buffer(8191) As Byte
        Dim BytesRead As Integer
        Dim LastPercentage As Integer = -1
        Try
            Using Client As New WebClientEx With {.TimeOutForWebRequest = TIME_OUT_WEB_REQUEST},
                  WebStream As Stream = Client.OpenRead(Url),
                  DiskFile As New FileStream(FileName, FileMode.Create)
                If Not Long.TryParse(Client.ResponseHeaders("Content-Length"), Progress.TotalBytesToDo) Then Progress.TotalBytesToDo = -1
                Do Until Worker.CancellationPending
                    BytesRead = WebStream.Read(Buffer, 0, Buffer.Length)
                    If BytesRead = 0 Then Exit Do
                    DiskFile.Write(Buffer, 0, BytesRead)
                    Progress.TotalBytesDone += BytesRead
                    If Progress.TotalBytesToDo > 0 Then Progress.PercentageCompleted = CInt(Progress.TotalBytesDone * 100 \ Progress.TotalBytesToDo)
                    ' Reported once per percent, or per block when the length is unknown.
                    If Progress.PercentageCompleted <> LastPercentage Or Progress.TotalBytesToDo < 0 Then
                        LastPercentage = Progress.PercentageCompleted
                        Worker.ReportProgress(Progress.PercentageCompleted, Progress)
                    End If
                Loop
            End Using
            If Not Worker.CancellationPending Then Return True
        Catch ex As Exception
            ResultMessage = ex.Message
        End Try
        DeleteNamedFile(FileName)
        Return False
    End Function

End Module

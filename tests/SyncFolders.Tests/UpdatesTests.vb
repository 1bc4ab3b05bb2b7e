Imports System.Net
Imports System.Net.Sockets

''' <summary>
''' The update check reads the version information from the update server on this machine.
''' </summary>
Public Class UpdatesTests

    <Fact>
    Public Sub CheckFindsANewerVersionOrTellsUpToDateOrThatNothingCouldBeRead()
        ' Port 0 lets the system pick a free port; the probe is stopped at once so the
        ' HttpListener can take that port for its prefix.
        Dim Probe As New TcpListener(IPAddress.Loopback, 0)
        Probe.Start()
        Dim Address As String = "http://127.0.0.1:" & CType(Probe.LocalEndpoint, IPEndPoint).Port & "/"
        Probe.Stop()
        Dim Version As String = "99.0"
        Dim Check As New ClassCheckNewUpdate
        Dim Previous As SyncOptions.OPTIONS_DEFINITION = pCurrentOptions
        ' Only the first location is set, so the check reads from the local server alone; the
        ' saved options are put back at the end.
        pCurrentOptions = New SyncOptions.OPTIONS_DEFINITION With {.UrlVersionInformationLocation1 = Address & "version.txt", .UrlVersionInformationLocation2 = "", .UrlVersionInformationLocation3 = ""}

        Using Server As New HttpListener
            Server.Prefixes.Add(Address)
            Server.Start()
            ' Serves the version file; any other file is missing.
            Threading.Tasks.Task.Run(Sub()
                                         Try
                                             Do
                                                 Dim Request As HttpListenerContext = Server.GetContext
                                                 Dim Body() As Byte = Text.Encoding.UTF8.GetBytes("Version=" & Version & vbLf & "[DownloadLink]" & vbLf & "UrlLatestVersionSyncFoldersPortable=" & Address & "missing.zip")
                                                 ' Every reply carries the same body, and only the
                                                 ' status code marks a file as missing, which is how
                                                 ' missing.zip shows up as not reached.
                                                 If Not Request.Request.Url.AbsolutePath.EndsWith("version.txt") Then Request.Response.StatusCode = 404
                                                 Request.Response.OutputStream.Write(Body, 0, Body.Length)
                                                 Request.Response.Close()
                                             Loop
                                         Catch ex As Exception
                                             ' Stopped.
                                         End Try
                                     End Sub)
            Check.CheckIfNewVersionIsAvailable()
            Assert.True(Check.NewVersionIsAvialable)
            ' The reachability report appears as a message, so Answered collects it.
            Dim Report As String = Answered(AddressOf Check.TestIfAllFilesCanBeReached).Single
            Assert.Contains("Reached: " & Address & "version.txt", Report)
            Assert.Contains("Not reached: " & Address & "missing.zip", Report)

            ' Serving the program's own version makes the check report that it is up to date.
            Version = SyncFoldersVersion(True)
            Check = New ClassCheckNewUpdate
            Check.CheckIfNewVersionIsAvailable()
            Assert.False(Check.NewVersionIsAvialable)
            Assert.Equal(GetResourceString("MessageUpToDate", SyncFoldersVersion(False)), Check.Resultmessage)
        End Using

        ' Closing the listener makes GetContext throw, so the server loop ends and nothing
        ' answers; the check then reports Message0063.
        Check = New ClassCheckNewUpdate
        Check.CheckIfNewVersionIsAvailable()
        Assert.False(Check.NewVersionIsAvialable)
        Assert.Equal(GetResourceString("Message0063"), Check.Resultmessage)
        pCurrentOptions = Previous
    End Sub

End Class

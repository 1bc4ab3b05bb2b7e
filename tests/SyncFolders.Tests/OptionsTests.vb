''' <summary>
''' The options are kept in a plain text file, read at start and written by the settings dialog.
''' </summary>
Public Class OptionsTests

    <Fact>
    Public Sub SavedOptionsAreReadBackAndADamagedFileGivesTheDefaults()
        Dim Folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
        Dim FileName As String = Path.Combine(Folder, "SyncFolders Options.ini")
        Dim Message As String = ""
        ' These values differ from the defaults, so reading them back proves that they came from
        ' the file.
        Dim Options As New SyncOptions.OPTIONS_DEFINITION With {.MaxLogFileSize = 77, .LoggingEnabled = ActiveStatus.Disabled}
        Options.RecentFiles(1) = "C:\Rules\first.sfr"
        ' Message carries any error text from SaveOptions, and it becomes the assertion's message.
        Assert.True(SyncOptions.SaveOptions(FileName, Options, Message), Message)

        Dim ReadBack As SyncOptions.OPTIONS_DEFINITION = Nothing
        Assert.True(SyncOptions.ReadOptions(FileName, Folder, ReadBack, Message), Message)
        Assert.Equal(77, ReadBack.MaxLogFileSize)
        Assert.Equal(ActiveStatus.Disabled, ReadBack.LoggingEnabled)
        Assert.Equal("C:\Rules\first.sfr", ReadBack.RecentFiles(1))

        File.WriteAllBytes(FileName, New Byte() {0, 255, 13, 7, 200})
        ' Arbitrary bytes are not a readable options file. ReadOptions then returns False, sets a
        ' message and leaves the defaults, where MaxLogFileSize is 5.
        Assert.False(SyncOptions.ReadOptions(FileName, Folder, ReadBack, Message))
        Assert.Equal(5, ReadBack.MaxLogFileSize)
        Assert.NotEqual("", Message)
        Directory.Delete(Folder, True)
    End Sub

End Class

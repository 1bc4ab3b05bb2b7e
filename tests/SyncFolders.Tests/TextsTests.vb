Imports System.Text.RegularExpressions

''' <summary>
''' Every window and message takes its text from the string table through GetResourceString.
''' </summary>
Public Class TextsTests

    <Fact>
    Public Sub EveryKeyThatTheSourcesPassHasAText()
        ' Five parent steps lead from the folder of the test binaries to the SyncFolders\src
        ' folder, so the test depends on that build output layout.
        Dim Sources As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "..", "SyncFolders", "src")
        Dim Missing As New List(Of String)
        For Each FileName In Directory.GetFiles(Sources, "*.vb", SearchOption.AllDirectories)
            ' Only keys written as a literal string right after the parenthesis are found, ended
            ' by a comma when values follow or by a closing parenthesis; keys built at run time
            ' are not checked.
            For Each Found As Match In Regex.Matches(File.ReadAllText(FileName), "GetResourceString\(""([^""]+)""\s*[,)]")
                ' A key without a text comes back in brackets, as the next test shows.
                If SyncLibrary.GetResourceString(Found.Groups(1).Value).StartsWith("[") Then Missing.Add(Found.Groups(1).Value)
            Next
        Next
        Assert.Empty(Missing)
    End Sub

    <Fact>
    Public Sub MessageShowsItsValuesAndAMissingKeyIsSeen()
        Dim Message As String = SyncLibrary.GetResourceString("Message0153", "rules.sfr")
        Assert.Contains("rules.sfr", Message)
        Assert.DoesNotContain("{0}", Message)
        Assert.Equal("[NoSuchKey]", SyncLibrary.GetResourceString("NoSuchKey"))
        Assert.Equal("Access denied", SyncLibrary.MessageWithoutDot("Access denied. "))
    End Sub

End Class

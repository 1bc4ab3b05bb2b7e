''' <summary>
''' The name filters of a rule rest on WildcardCompare.
''' </summary>
Public Class WildcardCompareTests

    ''' <summary>
    ''' A pattern must cover the whole name, so "a?" fails on "abc"; "*" matches any run, even an
    ''' empty one, as "a?c*" shows; CaseSensitive decides the "*.txt" cases.
    ''' </summary>
    <Theory>
    <InlineData("*.txt", "Notes.TXT", False, True)>
    <InlineData("*.txt", "Notes.TXT", True, False)>
    <InlineData("a*c", "abxc", False, True)>
    <InlineData("a*c", "abxd", False, False)>
    <InlineData("a?", "abc", False, False)>
    <InlineData("a?c*", "abc", False, True)>
    <InlineData("report", "report", False, True)>
    Public Sub MatchesWholeNameByPattern(Pattern As String, Name As String, CaseSensitive As Boolean, Expected As Boolean)
        Assert.Equal(Expected, New WildcardCompare(Pattern, CaseSensitive).Match(Name))
    End Sub

End Class

''' <summary>
''' Matches a whole name against a pattern where "*" stands for any run of characters, including
''' none, and "?" for exactly one.
''' </summary>
Public Class WildcardCompare
    Private mWildCardPattern As String = ""
    Private mCaseSensitive As Boolean = False
    Private mWildcards(2) As Char
    Private i As Int32 = 0
    Private j As Int32 = 0
    Private cp As Int32 = 0
    Private mp As Int32 = 0

    Public Sub New(ByVal WildCardPattern As String, ByVal CaseSensitive As Boolean)
        mWildCardPattern = WildCardPattern
        mCaseSensitive = CaseSensitive
        If Not CaseSensitive Then
            ' The pattern is lowered once here, so Match only has to lower the name being tested.
            mWildCardPattern = mWildCardPattern.ToLower
        End If
        mWildcards(1) = "*"c
        mWildcards(2) = "?"c
    End Sub

    Public Function Match(ByVal S As String) As Boolean
        ' we're not going to support regular expressions, but we are 
        ' going to support both ? and * wilcards in this method.  Case
        ' sensitivity is whatever is passed in on our constructor.

        ' if we're not case sensitive, convert the incoming string 
        ' to lower case.  The WildCardPattern was convereted in 
        ' the constructor.
        If Not mCaseSensitive Then S = S.ToLower
        ' check for the most common case (most pattern strings
        ' in most applications don't contain wildcards.
        If mWildCardPattern.IndexOfAny(mWildcards) = -1 Then
            ' if there are no wildcards, we'll 
            ' just return whether or not there's a match
            Match = (mWildCardPattern = S)
        Else
            ' we have wildcard(s), so we need to do that work
            i = 0
            j = 0
            ' this loop will exit when i > end of s, j > end of pattern
            ' or when pattern(j) is the '*' wildcard.  If s(i) <> pattern(j)
            ' and pattern(j) is not '?', there is no match.
            Do While (i < S.Length AndAlso _
                   j < mWildCardPattern.Length AndAlso _
                   mWildCardPattern(j) <> "*")
                If mWildCardPattern(j) <> S(i) AndAlso _
                   mWildCardPattern(j) <> "?" Then
                    Return False
                End If
                i += 1
                j += 1
            Loop

            ' if end of the pattern is reached, return if 
            ' end of string s is also reached, this case has to return
            If j = mWildCardPattern.Length Then
                ' The loop ended without meeting a "*", so the pattern holds only literals and
                ' "?"; the lengths must be equal, e.g. "a?" fails against "abc".
                Return (S.Length = mWildCardPattern.Length)
            End If

            ' Now we've got a pattern with wildcards.
            ' Let's handle various wildcard cases now.
            cp = 0
            mp = 0
            ' On entry j points at a "*" or the name is used up, so mp and cp are always set
            ' before a backtrack reads them.
            Do While (i < S.Length)
                ' does the patter start with the the variable length
                ' wildcard character '*'?
                If j < mWildCardPattern.Length AndAlso (mWildCardPattern(j) = "*") Then
                    ' increment our pattern marker.  We've skipped over
                    ' the wildcard
                    j += 1

                    ' if this is at the end of the pattern, then we've got
                    ' match
                    If j >= mWildCardPattern.Length Then
                        Return True
                    End If
                    ' store the next position in the pattern, right after
                    ' the wildcard
                    mp = j
                    ' now remember what string position we're at in case
                    ' this is a false lead and we need to iterate.
                    cp = i + 1
                ElseIf (j < mWildCardPattern.Length) AndAlso _
            ((mWildCardPattern(j) = S(i)) OrElse _
             ((mWildCardPattern(j) = "?"))) Then
                    ' we've got equal characters or a single length wildcard
                    j += 1
                    i += 1
                Else
                    ' not equal and no wildcard, so this is a bust or
                    ' not equal and wildcard. Start with the first
                    ' found iteration and iterate 
                    ' one character forward.  
                    j = mp
                    ' Backtrack by restarting the pattern just after the last "*" and letting that
                    ' "*" absorb one more character, e.g. "a*c" against "abxc" skips "b" and "x"
                    ' before "c" matches.
                    i = cp
                    cp += 1
                End If
            Loop

            ' we're at the end of the string, so see if the 
            ' remaining elements of the pattern are 
            ' wildcards.  If so return true, else
            ' return false
            Do While (j < mWildCardPattern.Length AndAlso _
                   (mWildCardPattern(j) = "*"))
                j += 1
            Loop

            ' True only if nothing but "*" was left in the pattern once the name ran out.
            Match = (j >= mWildCardPattern.Length)
        End If
    End Function
End Class

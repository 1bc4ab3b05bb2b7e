''' <summary>
''' A list of strings. A sorted list keeps Add in order without regard to case and holds each
''' string once, as StringArrayListContains searches it.
''' </summary>
Public Class StringList
    Inherits List(Of String)

    Private ReadOnly mSorted As Boolean

    Public Sub New(ByVal Sorted As Boolean)
        mSorted = Sorted
    End Sub

    Public Shadows Sub Add(ByVal Value As String)
        Dim Index As Integer
        If Not mSorted Then
            MyBase.Add(Value)
        ElseIf Not StringArrayListContains(Me, True, Value, Index) Then
            Insert(Index, Value)
        End If
    End Sub

End Class

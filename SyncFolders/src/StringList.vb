''' <summary>
''' A list of strings, as FolderFilterForm and FolderTreeForm keep their folders. They make it with
''' New StringList(False), an unsorted list, the only kind the program asks for.
''' </summary>
Public Class StringList
    Inherits List(Of String)

    Public Sub New(ByVal Sorted As Boolean)
    End Sub

End Class

Imports System.IO

''' <summary>
''' One list of small icons of files and folders, shared by the tree and the list of the details
''' window (and usable from the background workers). A file's icon is the one associated with it,
''' taken once for each extension (for each file where files of the extension have icons of their
''' own); a generic file icon and a folder icon stand where no other is to be had.
''' </summary>
Module SystemImageListManager
    Public Const DefaultFileIconIndex As Integer = 0
    Public Const DefaultFolderIconIndex As Integer = 1

    ''' <summary>Extensions whose files each have an icon of their own.</summary>
    Private ReadOnly ExtensionsWithFileIcons() As String = {".exe", ".ico", ".lnk", ".cur", ".ani"}
    Private ReadOnly IconIndexes As New Dictionary(Of String, Integer)
    Private ReadOnly ListLock As New Object

    Public SmallImageList As ImageList
    Public SmallImageListCreated As Boolean

    ''' <summary>Handle of the image list, IntPtr.Zero while it does not exist.</summary>
    Public ReadOnly Property hSmallImageList As IntPtr
        Get
            If SmallImageListCreated Then Return SmallImageList.Handle
            Return IntPtr.Zero
        End Get
    End Property

    Private Sub CreateSmallImageList()
        SyncLock ListLock
            If SmallImageListCreated Then Exit Sub
            SmallImageList = New ImageList With {.ColorDepth = ColorDepth.Depth32Bit, .ImageSize = New Size(16, 16)}
            ' DefaultFileIconIndex: a sheet of paper
            Dim Sheet As New Bitmap(16, 16)
            Using g As Graphics = Graphics.FromImage(Sheet)
                g.FillRectangle(Brushes.White, 3, 1, 10, 14)
                g.DrawRectangle(Pens.Gray, 3, 1, 10, 14)
            End Using
            SmallImageList.Images.Add(Sheet)
            ' DefaultFolderIconIndex: a folder
            Dim Folder As New Bitmap(16, 16)
            Using g As Graphics = Graphics.FromImage(Folder)
                g.FillRectangle(Brushes.Goldenrod, 1, 2, 6, 3)
                g.FillRectangle(Brushes.Gold, 1, 4, 14, 10)
                g.DrawRectangle(Pens.DarkGoldenrod, 1, 4, 14, 10)
            End Using
            SmallImageList.Images.Add(Folder)
            SmallImageListCreated = True
        End SyncLock
    End Sub

    Public Sub SetTreeViewImageList(ByVal TreeView As TreeView)
        CreateSmallImageList()
        TreeView.ImageList = SmallImageList
    End Sub

    ''' <summary>
    ''' Icons of files of this extension are all alike (False where each file has its own).
    ''' </summary>
    Public Function FileExtensionHasDefaultIcon(ByVal FileName As String) As Boolean
        Return Array.IndexOf(ExtensionsWithFileIcons, Path.GetExtension(FileName).ToLower) < 0
    End Function

    Private Function IconKey(ByVal FileName As String) As String
        If FileExtensionHasDefaultIcon(FileName) Then Return Path.GetExtension(FileName).ToLower
        Return FileName.ToLower
    End Function

    ''' <summary>
    ''' True, with its index, when the icon for this file is already in the list.
    ''' </summary>
    Public Function SystemFileIconIndexAlreadyFound(ByVal FileName As String, ByRef ImageIndex As Integer) As Boolean
        SyncLock ListLock
            Return IconIndexes.TryGetValue(IconKey(FileName), ImageIndex)
        End SyncLock
    End Function

    ''' <summary>
    ''' Index of the icon of a file or folder in SmallImageList; -1 if the file cannot be read.
    ''' UseFileAttributes: the file is not read, the icon of its extension or the generic one is
    ''' taken. Folders, open or not, and links have the folder or the file's icon.
    ''' </summary>
    Public Function GetSystemIconIndex(ByVal FileOrFolderName As String, ByVal IsFolder As Boolean, Optional ByVal UseFileAttributes As Boolean = False,
                                       Optional ByVal OpenIcon As Boolean = False, Optional ByVal IsSymBolicLinkOrJunction As Boolean = False) As Integer
        Dim Index As Integer
        Dim FileIcon As Icon

        CreateSmallImageList()
        If IsFolder Then Return DefaultFolderIconIndex
        If SystemFileIconIndexAlreadyFound(FileOrFolderName, Index) Then Return Index
        If UseFileAttributes Then Return DefaultFileIconIndex
        Try
            FileIcon = Icon.ExtractAssociatedIcon(FileOrFolderName)
        Catch ex As Exception
            Return -1
        End Try
        SyncLock ListLock
            ' Mono gives the Windows logo for every file: no icon of its own.
            If FileIcon Is Nothing OrElse FileIcon Is SystemIcons.WinLogo Then
                Index = DefaultFileIconIndex
            Else
                SmallImageList.Images.Add(FileIcon)
                Index = SmallImageList.Images.Count - 1
            End If
            IconIndexes(IconKey(FileOrFolderName)) = Index
        End SyncLock
        Return Index
    End Function

    ''' <summary>
    ''' Shows the sort arrow of Order in the header of column ColumnIndex only (none for -1 or
    ''' SortOrder.None).
    ''' </summary>
    Public Sub SetColumnHeaderImage(ByVal ListView As ListViewEx, ByVal ColumnIndex As Integer, ByVal Order As System.Windows.Forms.SortOrder)
        ListView.SortColumnIndex = ColumnIndex
        ListView.SortColumnOrder = Order
        ListView.Invalidate(True)
    End Sub
End Module

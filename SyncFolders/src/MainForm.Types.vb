' Declares, within MainForm, three control fields, a start-mode enumeration and two small
' structures that bundle list data.
Imports Microsoft.Win32
Imports Microsoft.Win32.TaskScheduler
Imports System.Diagnostics.CodeAnalysis
Imports System.Runtime.CompilerServices
Imports System.Security.Cryptography
Imports System.Security.Permissions

Partial Public Class MainForm
    Inherits Form

    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents TmpGroupBoxForMinimumSizeWidth As System.Windows.Forms.GroupBox
    Friend WithEvents TmpGroupBoxForMinimumSizeHeight As System.Windows.Forms.GroupBox

    'PRIVATE TYPES
    Friend Enum START_MODE
        ''' <summary>
        ''' Explicit values 0, 1 and 2 fix each mode's numeric form, so Integer conversions stay
        ''' stable.
        ''' </summary>
        Normal = 0
        StartScan = 1
        StartSynchronization = 2
    End Enum

    ''' <summary>
    ''' Copying this structure copies only the Rules reference, so all copies share one list.
    ''' </summary>
    Public Structure RULES_FILE_INFO
        Public TopItemIndex As Integer
        Public Rules As List(Of ListViewItem)
        Public UseItemBackColorsOfSyncFolders As Boolean
        Public UseItemForeColorsOfSyncFolders As Boolean
    End Structure

    ''' <summary>
    ''' Pairs a number held as text with an Integer list position.
    ''' </summary>
    Private Structure RENUMBER_INFORMATION
        Public OldNumber As String
        Public ListIndex As Integer
    End Structure
    'PRIVATE DELEGATES
    Private Delegate Sub CheckUpdateCompletedDelegate()

End Class

' Holds the shared state of a Windows Forms form whose list view shows, for each item, its name,
' source folder, size and date, an action icon, the target folder, size and date, a result message
' and a rule number. The fields track sorting, timers, a progress bar, lists of results and
' changed actions, and several flags. The constructor builds the designer controls, and Dispose
' releases the designer's component container before the base form is disposed.
Imports System.ComponentModel
Imports Microsoft.Win32

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FilesForm
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Shared, so every instance of this form uses one sort order, while the sort column index on
    ''' the next line belongs to each instance.
    ''' </summary>
    Private Shared FilesViewSortingOrder As SortOrder
    Private FilesViewSortByColumnIndex As Integer
    Private MaximumLengthFolderListView As Integer = 0
    Private MaximumLengthResultMessageListView As Integer = 0

    Private Const MaximumChildsHavingOwnFolderIcon As Integer = 100

    ''' <summary>
    ''' Fixed list view column positions from 0 to 10: the action icon at 5 sits between the source
    ''' columns (2 to 4) and the target columns (6 to 8).
    ''' </summary>
    Private Const ColumnIndexEmptyColumn As Integer = 0
    Private Const ColumnIndexName As Integer = 1
    Private Const ColumnIndexRelativeSourceFolder As Integer = 2
    Private Const ColumnIndexFileSizeSource As Integer = 3
    Private Const ColumnIndexFileDateSource As Integer = 4
    Private Const ColumnIndexActionIcon As Integer = 5
    Private Const ColumnIndexRelativeTargetFolder As Integer = 6
    Private Const ColumnIndexFileSizeTarget As Integer = 7
    Private Const ColumnIndexFileDateTarget As Integer = 8
    Private Const ColumnIndexResultMessage As Integer = 9
    Private Const ColumnIndexRuleNumber As Integer = 10

    ''' <summary>
    ''' Created in the field initializers and declared WithEvents, so these objects are never
    ''' Nothing and Handles clauses can bind to their events.
    ''' </summary>
    Private WithEvents FilesViewSizeHasChangedTimer As Timer = New Timer
    Private WithEvents SelectedIndexChangedTimer As Timer = New Timer

    Private WithEvents LVProgressBar As ProgressBarEx = New ProgressBarEx
    Private ProgressPercentageCurrentFile As Double = 100

    Private AnyScanOrSyncStarted As Boolean = False
    Private ListviewHeaderHeight As Integer = 0

    Private FilesViewSizeHasChanged As Boolean = False

    Private ItemsToRetrieveImageIndex As List(Of ICON_INFORMATION) = New List(Of ICON_INFORMATION)
    Private FoundResultsArray As List(Of SynchronizationResult) = New List(Of SynchronizationResult)
    Private FoundVisibleResultLinksArray As List(Of ListViewLinkToSyncResult) = New List(Of ListViewLinkToSyncResult)
    Private ChangedFolderActions As List(Of SyncProcessing.CHANGED_ACTION_DATA) = New List(Of SyncProcessing.CHANGED_ACTION_DATA)
    Private ChangedFileActions As List(Of SyncProcessing.CHANGED_ACTION_DATA) = New List(Of SyncProcessing.CHANGED_ACTION_DATA)
    Private TreeNodeList As List(Of TREE_NODELIST_INFORMATION) = New List(Of TREE_NODELIST_INFORMATION)

    Private ConflictSituationsFound As Boolean = False

    Private CurrentSimulateOnly As Boolean = True
    Private TimeSpentStopWatch As Stopwatch = New Stopwatch
    Private RulesCollection As Collection = New Collection
    Private FinalProgressInfo As SyncProcessing.PROGRESS_INFORMATION

    Private PrevFilesViewWidth As Integer = 0

    Private RuleDefinitionHasChangedSinceLastAction As Boolean = False

    Private LastFileNameRules As String = ""
    ''' <summary>
    ''' Field initializers run before the constructor body, so this resource text is read once,
    ''' before InitializeComponent runs.
    ''' </summary>
    Private RuleLabel As String = GetResourceString("LabelRule", Nothing, Nothing, Nothing)

    Private SkipReadingImageIndexListView As Boolean = False
    Private BusyWithExpandAll As Boolean = False

    Private KeyOfItemCurrentlyBeingProcessed As String = ""

    Private UpdateFilesViewDueToFilterChangeAllowed As Boolean = True

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Managed components are released only on an explicit Dispose call, and only when the
        ' designer created a container.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

End Class

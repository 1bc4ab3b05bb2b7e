' Shows the sync errors collected in the shared pFoundErrors list in a virtual list view, with
' rows built on demand from each stored string. Load sizes the list to the error count and starts
' a timer. Each tick resizes the list again, so errors added while the form is open appear.
' Closing stops the timer.
Option Explicit On
Option Strict On

Imports System.Drawing
Imports System.Windows.Forms

Public Class ErrorsForm
    Private BusyWithAddingItems As Boolean = False

    Private Sub Close_Button_Click(sender As Object, e As EventArgs) Handles Close_Button.Click
        ' Stops the ticks so they no longer resize the list once the form is gone.
        CheckForNewErrorTimer.Enabled = False
        Close()
    End Sub
    Public Sub SetLanguageDependentLabels()
        Text = SyncLibrary.GetResourceString("LabelSyncErrors", Nothing, Nothing, Nothing)

        ErrorsListView.Columns(0).Text = SyncLibrary.GetResourceString("LabelRule", Nothing, Nothing, Nothing)
        ErrorsListView.Columns(1).Text = SyncLibrary.GetResourceString("LabelErrorMessage", Nothing, Nothing, Nothing)

        HintLabel.Text = SyncLibrary.GetResourceString("Message0167", Nothing, Nothing, Nothing)
        Close_Button.Text = SyncLibrary.GetResourceString("LabelClose", Nothing, Nothing, Nothing)
    End Sub
    Private Sub ErrorsForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ErrorsListView.VirtualListSize = pFoundErrors.Count
        SetLanguageDependentLabels()

        Icon = MainForm.Icon
        CheckForNewErrorTimer.Enabled = True

        ErrorsListView.EnableDoubleBuffer()
        ErrorsListView.SmallImageList = New ImageList
        ErrorsListView.SmallImageList.ImageSize = New Size(16, 19)
    End Sub
    Private Sub ErrorsForm_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        'To force redrawing of items on the screen, we shortly remove the imagelist
        If Not IsNothing(ErrorsListView.SmallImageList) Then
            ErrorsListView.SmallImageList = Nothing
        End If

        ' The resulting Resize event recomputes the message column width.
        Width += 1  'To force an OnResize
    End Sub
    Private Sub CheckForNewErrorTimer_Tick(sender As Object, e As EventArgs) Handles CheckForNewErrorTimer.Tick
        ' Only the count changes here, and the rows themselves are fetched through
        ' RetrieveVirtualItem.
        ErrorsListView.VirtualListSize = pFoundErrors.Count

    End Sub
    Private Sub ErrorsListView_DoubleClick(sender As Object, e As EventArgs) Handles ErrorsListView.DoubleClick
        Dim selectedErrorIndex As Integer = GetSelectedIndexListView(ErrorsListView)

        ' A negative index is treated as no selection.
        If selectedErrorIndex >= 0 Then
            MsgBoxEx(GetResourceString("LabelErrorMessage", Nothing, Nothing, Nothing) & ":" & vbCr & vbCr & ErrorsListView.Items(selectedErrorIndex).SubItems(1).Text, MsgBoxStyle.Information, Nothing)
        End If
    End Sub
    Private Sub ErrorsListView_RetrieveVirtualItem(sender As Object, e As RetrieveVirtualItemEventArgs) Handles ErrorsListView.RetrieveVirtualItem
        Dim myListViewItem As New ListViewItem
        Dim myRule As String
        Dim myErrorMessage As String

        ' Row e.ItemIndex comes from item e.ItemIndex + 1, so row 0 reads item 1. The rule is the
        ' first three characters, trimmed. The message is everything from character 11 on. A
        ' 25-character entry gives a 15-character message.
        myRule = Trim(Mid(CStr(pFoundErrors.Item(e.ItemIndex + 1)), 1, 3))
        myErrorMessage = Mid(CStr(pFoundErrors.Item(e.ItemIndex + 1)), 11, Len(pFoundErrors.Item(e.ItemIndex + 1)) - 10)

        myListViewItem.Text = myRule
        myListViewItem.SubItems.Add(myErrorMessage)
        e.Item = myListViewItem
    End Sub
    Private Sub ErrorsForm_Resize(sender As Object, e As EventArgs) Handles MyBase.Resize
        ' The message column takes the width left after the rule column, the scrollbar and a
        ' 4-pixel margin, and never goes below 0. For example, 500 − 60 − 17 − 4 = 419.
        ErrorsListView.Columns(1).Width = CInt(Max(0, ErrorsListView.Width - ErrorsListView.Columns(0).Width - SystemInformation.VerticalScrollBarWidth - 4))

    End Sub
End Class

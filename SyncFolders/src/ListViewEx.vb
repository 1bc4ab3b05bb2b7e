Imports System.Windows.Forms.VisualStyles

''' <summary>
''' List view of the program. Owner-drawn in Details view, it paints its cells itself: the colours
''' of SyncFolders (alternating rows, selection) or those of the items, the check box in column 0,
''' the item's icon in ImageColumnIndex and the sort arrow of the sorted column. The DrawSubItem
''' event is raised after a cell is painted, so a form can draw on top of it.
''' </summary>
Public Class ListViewEx
    Inherits ListView

    Public Enum SELECTION_COLORING
        ''' <summary>Highlight and highlight text of Windows.</summary>
        WindowsColoring = 0
        ''' <summary>A light blue background; the text keeps its colour.</summary>
        SyncFoldersColoring = 1
    End Enum

    Private ReadOnly SelectionBackColorSyncFolders As Color = Color.FromArgb(204, 232, 255)
    Private DoubleClickInProgress As Boolean
    Private ItemIndexToRestore As Integer = -1

    ''' <summary>Column with the sort arrow (-1: none); set by SystemImageListManager.SetColumnHeaderImage.</summary>
    Friend SortColumnIndex As Integer = -1
    Friend SortColumnOrder As System.Windows.Forms.SortOrder = System.Windows.Forms.SortOrder.None

    ''' <summary>True: rows alternate between BacGroundColorListViewOddRows and BackColor. False: the back colours of the items.</summary>
    Public Property UseItemBackColorsOfSyncFolders As Boolean
    ''' <summary>True: text in the list's ForeColor. False: the fore colours of the items. A transparent text stays hidden.</summary>
    Public Property UseItemForeColorsOfSyncFolders As Boolean
    ''' <summary>False keeps a double click from toggling the check box of an item.</summary>
    Public Property CheckItemAtDoubleClick As Boolean = True
    ''' <summary>Ctrl+A selects all items.</summary>
    Public Property SelectAll As Boolean
    Public Property SelectionColoring As SELECTION_COLORING
    ''' <summary>Column in which the item's ImageIndex is drawn.</summary>
    Public Property ImageColumnIndex As Integer
    ''' <summary>True: ImageIndex refers to SystemImageListManager's image list, else to SmallImageList.</summary>
    Public Property ImageIndexRefersToSystemImageList As Boolean
    ''' <summary>Back colour of rows 1, 3, 5... (indexes 0, 2, 4...) with UseItemBackColorsOfSyncFolders.</summary>
    Public Property BacGroundColorListViewOddRows As Color = Color.FromArgb(240, 245, 250)
    ''' <summary>Space left of the check box in column 0.</summary>
    Public ReadOnly Property LVCheckBoxPaddingLeft As Integer = 2
    ''' <summary>Space right of the check box in column 0.</summary>
    Public ReadOnly Property LVCheckBoxPaddingright As Integer = 3

    Public Sub EnableDoubleBuffer()
        DoubleBuffered = True
    End Sub

    Protected Overrides Sub OnDrawColumnHeader(e As DrawListViewColumnHeaderEventArgs)
        e.DrawDefault = True
        MyBase.OnDrawColumnHeader(e)
        If e.ColumnIndex = SortColumnIndex AndAlso SortColumnOrder <> System.Windows.Forms.SortOrder.None Then
            ' The system draws no arrow here, so the sorted column's header is drawn in full.
            Dim ArrowX As Integer = e.Bounds.Right - 12
            Dim ArrowY As Integer = e.Bounds.Y + e.Bounds.Height \ 2
            Dim Arrow() As Point
            e.DrawDefault = False
            e.DrawBackground()
            TextRenderer.DrawText(e.Graphics, e.Header.Text, e.Font, New Rectangle(e.Bounds.X + 4, e.Bounds.Y, Math.Max(0, ArrowX - e.Bounds.X - 6), e.Bounds.Height), SystemColors.ControlText,
                                  TextFormatFlags.VerticalCenter Or TextFormatFlags.SingleLine Or TextFormatFlags.EndEllipsis Or TextFormatFlags.NoPrefix)
            If SortColumnOrder = System.Windows.Forms.SortOrder.Ascending Then
                Arrow = {New Point(ArrowX, ArrowY + 2), New Point(ArrowX + 8, ArrowY + 2), New Point(ArrowX + 4, ArrowY - 2)}
            Else
                Arrow = {New Point(ArrowX, ArrowY - 2), New Point(ArrowX + 8, ArrowY - 2), New Point(ArrowX + 4, ArrowY + 2)}
            End If
            e.Graphics.FillPolygon(SystemBrushes.ControlDark, Arrow)
        End If
    End Sub

    Protected Overrides Sub OnDrawSubItem(e As DrawListViewSubItemEventArgs)
        Dim Item As ListViewItem = e.Item
        Dim ItemStyle As Boolean = Item.UseItemStyleForSubItems OrElse e.SubItem Is Nothing
        Dim CellBackColor As Color = If(ItemStyle, Item.BackColor, e.SubItem.BackColor)
        Dim CellForeColor As Color = If(ItemStyle, Item.ForeColor, e.SubItem.ForeColor)
        Dim TextLeft As Integer = e.Bounds.X
        Dim Flags As TextFormatFlags = TextFormatFlags.VerticalCenter Or TextFormatFlags.SingleLine Or TextFormatFlags.EndEllipsis Or TextFormatFlags.NoPrefix

        If UseItemBackColorsOfSyncFolders Then CellBackColor = If(e.ItemIndex Mod 2 = 0, BacGroundColorListViewOddRows, BackColor)
        If UseItemForeColorsOfSyncFolders AndAlso CellForeColor.A > 0 Then CellForeColor = ForeColor
        If Item.Selected AndAlso (Focused OrElse Not HideSelection) AndAlso (FullRowSelect OrElse e.ColumnIndex = 0) Then
            If SelectionColoring = SELECTION_COLORING.SyncFoldersColoring Then
                CellBackColor = SelectionBackColorSyncFolders
            Else
                CellBackColor = SystemColors.Highlight
                If CellForeColor.A > 0 Then CellForeColor = SystemColors.HighlightText
            End If
        End If
        Using Brush As New SolidBrush(CellBackColor)
            e.Graphics.FillRectangle(Brush, e.Bounds)
        End Using

        If e.ColumnIndex = 0 AndAlso CheckBoxes Then
            Dim Glyph As Size = CheckBoxRenderer.GetGlyphSize(e.Graphics, CheckBoxState.UncheckedNormal)
            CheckBoxRenderer.DrawCheckBox(e.Graphics, New Point(TextLeft + LVCheckBoxPaddingLeft, e.Bounds.Y + (e.Bounds.Height - Glyph.Height) \ 2),
                                          If(Item.Checked, CheckBoxState.CheckedNormal, CheckBoxState.UncheckedNormal))
            TextLeft += LVCheckBoxPaddingLeft + Glyph.Width + LVCheckBoxPaddingright
        End If

        If e.ColumnIndex = ImageColumnIndex AndAlso Item.ImageIndex >= 0 Then
            Dim Images As ImageList = If(ImageIndexRefersToSystemImageList, SystemImageListManager.SmallImageList, SmallImageList)
            If Images IsNot Nothing AndAlso Item.ImageIndex < Images.Images.Count Then
                Images.Draw(e.Graphics, TextLeft + 2, e.Bounds.Y + (e.Bounds.Height - Images.ImageSize.Height) \ 2, Item.ImageIndex)
                TextLeft += Images.ImageSize.Width + 2
            End If
        End If

        ' Transparent text is not drawn at all (TextRenderer would paint it white).
        If CellForeColor.A > 0 AndAlso e.SubItem IsNot Nothing Then
            If e.ColumnIndex > 0 AndAlso e.Header.TextAlign = HorizontalAlignment.Right Then Flags = Flags Or TextFormatFlags.Right
            If e.ColumnIndex > 0 AndAlso e.Header.TextAlign = HorizontalAlignment.Center Then Flags = Flags Or TextFormatFlags.HorizontalCenter
            TextRenderer.DrawText(e.Graphics, e.SubItem.Text, If(ItemStyle, Item.Font, e.SubItem.Font),
                                  New Rectangle(TextLeft, e.Bounds.Y, Math.Max(0, e.Bounds.Right - TextLeft), e.Bounds.Height), CellForeColor, Flags)
        End If

        MyBase.OnDrawSubItem(e)
    End Sub

    Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
        ' The control toggles the check box of a double-clicked item after this, in OnItemCheck.
        DoubleClickInProgress = e.Clicks > 1
        MyBase.OnMouseDown(e)
    End Sub

    Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
        DoubleClickInProgress = False
        ItemIndexToRestore = -1
        MyBase.OnMouseUp(e)
    End Sub

    Protected Overrides Sub OnItemCheck(ice As ItemCheckEventArgs)
        If DoubleClickInProgress AndAlso Not CheckItemAtDoubleClick Then
            ' Windows then keeps the check as it is; Mono changes it anyway, so OnItemChecked sets it back.
            ice.NewValue = ice.CurrentValue
            DoubleClickInProgress = False
            ItemIndexToRestore = ice.Index
        End If
        MyBase.OnItemCheck(ice)
    End Sub

    Protected Overrides Sub OnItemChecked(e As ItemCheckedEventArgs)
        If e.Item.Index = ItemIndexToRestore Then
            ItemIndexToRestore = -1
            e.Item.Checked = Not e.Item.Checked
        Else
            MyBase.OnItemChecked(e)
        End If
    End Sub

    Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
        If SelectAll AndAlso MultiSelect AndAlso e.Control AndAlso e.KeyCode = Keys.A Then
            BeginUpdate()
            For Index As Integer = 0 To Items.Count - 1
                SelectedIndices.Add(Index)
            Next
            EndUpdate()
            e.Handled = True
        End If
        MyBase.OnKeyDown(e)
    End Sub
End Class

Partial Public Class MainForm
    ''' <summary>
    ''' Comparer of the rules list (Rules.ListViewItemSorter): the texts of one column, as numbers
    ''' where both are numbers, else without regard to case. Nested in MainForm, so that SortOrder
    ''' everywhere else still means the Windows Forms enum.
    ''' </summary>
    Private Class SortOrder
        Implements IComparer

        Private ReadOnly ColumnIndex As Integer
        Private ReadOnly Order As System.Windows.Forms.SortOrder

        Public Sub New(ByVal ColumnIndex As Integer, ByVal Order As System.Windows.Forms.SortOrder)
            Me.ColumnIndex = ColumnIndex
            Me.Order = Order
        End Sub

        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            Dim TextX As String = CType(x, ListViewItem).SubItems(ColumnIndex).Text
            Dim TextY As String = CType(y, ListViewItem).SubItems(ColumnIndex).Text
            Dim NumberX, NumberY As Double
            Dim Result As Integer

            If Double.TryParse(TextX, NumberX) AndAlso Double.TryParse(TextY, NumberY) Then
                Result = NumberX.CompareTo(NumberY)
            Else
                Result = String.Compare(TextX, TextY, StringComparison.CurrentCultureIgnoreCase)
            End If
            If Order = System.Windows.Forms.SortOrder.Descending Then Return -Result
            If Order = System.Windows.Forms.SortOrder.None Then Return 0
            Return Result
        End Function
    End Class
End Class

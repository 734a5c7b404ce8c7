''' <summary>
''' Compares two ListViewItems on the text of one column. InvertSortOrder flips the order; the
''' first flip gives ascending.
''' </summary>
Public Class ListViewItemSorter
    Implements IComparer

    Public Column As Integer
    Private Order As SortOrder = SortOrder.Descending

    Public Sub InvertSortOrder()
        If Order = SortOrder.Ascending Then
            Order = SortOrder.Descending
        Else
            Order = SortOrder.Ascending
        End If
    End Sub

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Dim result As CompareResult = CType(Math.Sign(String.Compare(CType(x, ListViewItem).SubItems(Column).Text, CType(y, ListViewItem).SubItems(Column).Text)), CompareResult)
        If Order = SortOrder.Descending Then
            Return -result
        End If
        Return result
    End Function
End Class

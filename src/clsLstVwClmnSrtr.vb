''' <summary>Sorts ListView items by the text of one column, ascending or descending.</summary>
Public Class clsLstVwClmnSrtr
    Implements IComparer

    ''' <summary>
    ''' Index into each item's SubItems, where 0 is the item's own text, so any shown column can
    ''' drive the sort.
    ''' </summary>
    Private ColumnNumber As Integer
    Private SortingOrder As SortOrder

    Public Sub New(ByVal column As Integer, ByVal order As SortOrder)
        ColumnNumber = column
        SortingOrder = order
    End Sub

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Dim result As Integer = String.Compare(CType(x, ListViewItem).SubItems(ColumnNumber).Text, CType(y, ListViewItem).SubItems(ColumnNumber).Text)

        ' Negating the culture-aware comparison reverses the order; any order other than
        ' Descending sorts ascending.
        If SortingOrder = SortOrder.Descending Then Return -result
        Return result
    End Function
End Class

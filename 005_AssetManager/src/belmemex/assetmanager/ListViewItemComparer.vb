' Orders list view rows by comparing the text of one chosen subitem column, for any sort that
' takes an IComparer.
Imports System.Collections

Namespace belmemex.assetmanager
Public Class ListViewItemComparer
    Implements IComparer
    Private sortingOrder As SortOrder
    Private col As Integer

    Public Sub New(ByVal column As Integer, ByVal Order As SortOrder)
        col = column
        sortingOrder = Order
    End Sub

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        If sortingOrder = SortOrder.Ascending Then
            Return [String].Compare(x.SubItems(col).Text, y.SubItems(col).Text)
        Else
            ' Any order other than Ascending, including None, swaps the arguments, so rows sort in
            ' descending order.
            Return [String].Compare(y.SubItems(col).Text, x.SubItems(col).Text)
        End If
    End Function
End Class
End Namespace

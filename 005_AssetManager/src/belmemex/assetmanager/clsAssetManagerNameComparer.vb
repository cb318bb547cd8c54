' Orders ListView rows by the text of one subitem column with culture-sensitive String.Compare and
' no parsing, so "10" sorts before "9". Column and direction are fixed at construction.
Imports System.Collections
Imports System.Collections.Generic

Namespace belmemex.assetmanager
Public Class clsAssetManagerNameComparer
    Implements IComparer
    Private _col As Integer
    Private _order As SortOrder

    Public Sub New(Optional ByVal column As Integer = 0,
                   Optional ByVal order As SortOrder = SortOrder.Ascending)
        _col = column
        _order = order
    End Sub

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Dim returnVal As Integer = -1
        returnVal = String.Compare(CType(x, ListViewItem).SubItems(_col).Text,
                                   CType(y, ListViewItem).SubItems(_col).Text)

        ' Descending order is produced by negating the ascending comparison.
        If (_order = SortOrder.Descending) Then returnVal *= -1
        Return returnVal
    End Function
End Class
End Namespace

' Orders ListView rows by the text of one subitem column, reading both cells as dates when it can
' and as plain text otherwise. The column and direction are fixed when the comparer is built.
' Compare returns a negative, zero or positive result that a ListView sort uses directly.
Imports System.Collections
Imports System.Collections.Generic

Namespace belmemex.assetmanager
Public Class clsAssetManagerDateComparer
    Implements IComparer
    Private _col As Integer
    Private _order As SortOrder

    Public Sub New(Optional ByVal column As Integer = 0,
                   Optional ByVal order As SortOrder = SortOrder.Ascending)
        _col = column
        _order = order
    End Sub

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Dim returnVal As Integer

        Try
            ' Parsing follows the current culture, so "9/1/2020" and "10/1/2020" compare as dates,
            ' and the September date sorts first even though its text would sort after.
            Dim str1 As DateTime = DateTime.Parse(CType(x, ListViewItem).SubItems(_col).Text)
            Dim str2 As DateTime = DateTime.Parse(CType(y, ListViewItem).SubItems(_col).Text)
            returnVal = DateTime.Compare(str1, str2)
        Catch ex As Exception
            ' If either cell fails to parse, both cells are compared as culture-sensitive text
            ' instead, so mixed columns still get an order.
            returnVal = String.Compare(CType(x, ListViewItem).SubItems(_col).Text,
                                       CType(y, ListViewItem).SubItems(_col).Text)
        End Try


        ' Descending order negates the ascending result: for example, -1 becomes 1.
        If (_order = SortOrder.Descending) Then returnVal *= -1
        Return returnVal
    End Function
End Class
End Namespace

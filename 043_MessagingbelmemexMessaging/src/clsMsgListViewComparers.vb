''' <summary>Sorts the message list by the text of one column, in the list's sort order.</summary>
Public Class clsMsgListViewSubjectComparer
    Implements IComparer

    Private ReadOnly _column As Integer
    Private ReadOnly _order As SortOrder

    Public Sub New(ByVal column As Integer, ByVal order As SortOrder)
        _column = column
        _order = order
    End Sub

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Dim result As Integer = String.Compare(CType(x, ListViewItem).SubItems(_column).Text, CType(y, ListViewItem).SubItems(_column).Text, StringComparison.CurrentCultureIgnoreCase)
        If _order = SortOrder.Descending Then result = -result
        Return result
    End Function
End Class

''' <summary>Sorts the message list by the date shown in one column, in the list's sort order; texts that are no date come first.</summary>
Public Class clsMsgListViewDateComparer
    Implements IComparer

    Private ReadOnly _column As Integer
    Private ReadOnly _order As SortOrder

    Public Sub New(ByVal column As Integer, ByVal order As SortOrder)
        _column = column
        _order = order
    End Sub

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Dim date_x, date_y As Date
        Dim has_x As Boolean = Date.TryParse(CType(x, ListViewItem).SubItems(_column).Text, date_x)
        Dim has_y As Boolean = Date.TryParse(CType(y, ListViewItem).SubItems(_column).Text, date_y)
        Dim result As Integer
        If has_x AndAlso has_y Then
            result = Date.Compare(date_x, date_y)
        Else
            result = has_x.CompareTo(has_y)
        End If
        If _order = SortOrder.Descending Then result = -result
        Return result
    End Function
End Class

' Exposes one row at a time from an array of search-result rows as six public string fields,
' cycling through the rows in order. The constructor loads row 0. Each GoToNextSearchResult call
' advances the private index, wrapping after the last row, and then refills the fields. A null or
' empty array leaves every field Nothing.
Namespace belmemex.assetmanager
Public Class SearchResult
    Public parent_id As String
    Public entity_id As String
    Public parent_site As String
    Public entity_site As String
    Public type As String
    Public user_tag_ident As String
    Public searchResults As DataRow()
    ''' <summary>
    ''' Position of the row currently copied into the fields; it stays 0 while the array is null or
    ''' empty.
    ''' </summary>
    Private _currentSearchResultIndex As Integer = 0
    Public Sub New(searchResults As DataRow())
        Me.searchResults = searchResults
        FillInfoWithThisIndex(_currentSearchResultIndex)
    End Sub
    Public Function SearchResultsAreValid() As Boolean
        If searchResults IsNot Nothing AndAlso searchResults.Length > 0 Then Return True Else Return False
    End Function
    Public Sub GoToNextSearchResult()
        IncrementResultIndex()
        FillInfoWithThisIndex(_currentSearchResultIndex)
    End Sub
    Public Sub FillInfoWithThisIndex(index As Integer)
        If SearchResultsAreValid() Then
            ' The index is used as given; only a null or empty array is guarded.
            Dim indexDr As DataRow = searchResults(index)
            ' A DBNull column value becomes an empty string through ToString, unlike the Nothing
            ' set below.
            parent_id = indexDr.Item("parent_id").ToString()
            entity_id = indexDr.Item("entity_id").ToString()
            parent_site = indexDr.Item("parent_site").ToString()
            entity_site = indexDr.Item("entity_site").ToString()
            type = indexDr.Item("type").ToString()
            user_tag_ident = indexDr.Item("user_tag_ident").ToString()
        Else
            parent_id = Nothing
            entity_id = Nothing
            parent_site = Nothing
            entity_site = Nothing
            type = Nothing
            user_tag_ident = Nothing
        End If
    End Sub

    Private Sub IncrementResultIndex()
        'fill the search with the next one
        If SearchResultsAreValid() Then
            ' With 3 rows, index 1 moves to 2, and index 2 wraps to 0 because 3 > 3 is false.
            If searchResults.Length > _currentSearchResultIndex + 1 Then _currentSearchResultIndex += 1 Else _currentSearchResultIndex = 0
        End If
    End Sub
End Class
End Namespace

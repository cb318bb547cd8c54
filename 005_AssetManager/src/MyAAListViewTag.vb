''' <summary>
''' Holds the same three string fields that ListViewTag declares.
''' </summary>
Public Structure MyAAListViewTag
    Public key As String
    Public belmemex_eu_name As String
    Public belmemex_as_sect_id As String
End Structure

''' <summary>
''' Bundles a DataRow with its DataSet, a type string and a class id.
''' </summary>
Public Structure TreeViewTag
    Dim row As DataRow
    Dim ds As DataSet
    Dim type As String
    Dim belmemex_as_class_id As String
End Structure

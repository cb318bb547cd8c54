Namespace belmemex.util

    ''' <summary>The columns of one table that MultiLang.TranslateDataset is to translate (a list of these picks them table by table).</summary>
    Public Class TranslateDatasetOptOut
        Public Property tableName As String = ""
        Public Property columns As New List(Of String)
    End Class

End Namespace

Namespace belmemex.util

    ''' <summary>Fills a dataset's gaps from a template of the same structure (the preferences with their defaults).</summary>
    Public Class DatasetDataPopulateHelper

        ''' <summary>
        ''' Brings what the target lacks over from the template: whole tables, columns (with
        ''' their defaults), rows the target has fewer of (by position), and empty values of the
        ''' rows both have. What the target holds stays.
        ''' </summary>
        Public Shared Sub IterateAndFill(ByVal template As DataSet, ByVal target As DataSet)
            If template Is Nothing OrElse target Is Nothing Then Exit Sub
            For Each source_table As DataTable In template.Tables
                If Not target.Tables.Contains(source_table.TableName) Then
                    target.Tables.Add(source_table.Copy)
                    Continue For
                End If
                Dim target_table = target.Tables(source_table.TableName)
                For Each column As DataColumn In source_table.Columns
                    If Not target_table.Columns.Contains(column.ColumnName) Then
                        Dim added = target_table.Columns.Add(column.ColumnName, column.DataType)
                        added.DefaultValue = column.DefaultValue
                    End If
                Next
                For i = 0 To source_table.Rows.Count - 1
                    Dim source_row = source_table.Rows(i)
                    If i >= target_table.Rows.Count Then
                        target_table.ImportRow(source_row)
                        Continue For
                    End If
                    Dim target_row = target_table.Rows(i)
                    For Each column As DataColumn In source_table.Columns
                        If target_row.IsNull(column.ColumnName) AndAlso Not source_row.IsNull(column) Then
                            target_row(column.ColumnName) = source_row(column)
                        End If
                    Next
                Next
            Next
        End Sub

        ''' <summary>Sets target to the row's value of the column when the row has that column with a value.</summary>
        Public Shared Sub SetValueIfExisting(ByVal row As DataRow, ByVal column_name As String, ByRef target As Object)
            If row Is Nothing OrElse Not row.Table.Columns.Contains(column_name) OrElse row.IsNull(column_name) Then Exit Sub
            target = row(column_name)
        End Sub

    End Class

End Namespace

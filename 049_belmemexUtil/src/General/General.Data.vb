Namespace belmemex.util

    ''' <summary>Dataset checks, copies and conversions the data layer and the screens share.</summary>
    Partial Public Class General

        ''' <summary>A detached copy of the row, in a new row of its table.</summary>
        Public Shared Function copyDataRow(ByVal row As DataRow) As DataRow
            Dim copy As DataRow = row.Table.NewRow
            copy.ItemArray = row.ItemArray
            Return copy
        End Function

        ''' <summary>True when ds has a first table with at least one row.</summary>
        Public Shared Function isValidDataset(ByVal ds As DataSet) As Boolean
            Return ds IsNot Nothing AndAlso ds.Tables.Count > 0 AndAlso ds.Tables(0).Rows.Count > 0
        End Function

        ''' <summary>True when ds holds the named table with at least one row.</summary>
        Public Shared Function isValidDatatable(ByVal ds As DataSet, ByVal table_name As String) As Boolean
            Return ds IsNot Nothing AndAlso ds.Tables.Contains(table_name) AndAlso ds.Tables(table_name).Rows.Count > 0
        End Function

        Public Shared Function isValidDatatable(ByVal table As DataTable) As Boolean
            Return table IsNot Nothing AndAlso table.Rows.Count > 0
        End Function

        ''' <summary>A new dataset named dataset_name holding a copy of the table.</summary>
        Public Shared Function copyTableToNewDataset(ByVal table As DataTable, ByVal dataset_name As String) As DataSet
            Dim ds As New DataSet(dataset_name)
            If table IsNot Nothing Then ds.Tables.Add(table.Copy)
            Return ds
        End Function

        ''' <summary>
        ''' A new dataset named dataset_name holding only the added, changed and deleted rows of the
        ''' table (row states and table name kept). It holds no table when there is no table or no
        ''' change (callers test Tables.Count).
        ''' </summary>
        Public Shared Function copyTableChangesToNewDataset(ByVal dt As DataTable, ByVal dataset_name As String) As DataSet
            Dim ds As New DataSet(If(String.IsNullOrEmpty(dataset_name), "NewDataSet", dataset_name))
            If dt Is Nothing Then Return ds
            Dim changes = dt.GetChanges
            If changes Is Nothing Then Return ds
            ds.Tables.Add(changes)
            Return ds
        End Function

        ''' <summary>A new dataset named new_dataset_name with the rows of the table that match select_statement.</summary>
        Public Shared Function copySelectionToNewDataset(ByVal dt As DataTable, ByVal select_statement As String, ByVal new_dataset_name As String) As DataSet
            Dim ds As New DataSet(If(String.IsNullOrEmpty(new_dataset_name), "NewDataSet", new_dataset_name))
            If dt Is Nothing Then Return ds
            Dim copy = dt.Clone
            For Each row As DataRow In dt.Select(select_statement)
                copy.ImportRow(row)
            Next
            ds.Tables.Add(copy)
            Return ds
        End Function

        ''' <summary>
        ''' Adds the rows of source that match the filter to target, filling the columns both
        ''' tables have.
        ''' </summary>
        Public Shared Function copySelectionToTable(ByVal filter As String, ByVal source As DataTable, ByVal target As DataTable) As DataTable
            If source Is Nothing Then Return target
            ' Without a target the rows go into an empty copy of the source table.
            If target Is Nothing Then target = source.Clone()
            For Each row As DataRow In source.Select(filter)
                Dim new_row = target.NewRow
                CopyMatchingColumns(row, new_row)
                target.Rows.Add(new_row)
            Next
            Return target
        End Function

        ''' <summary>
        ''' For every row of target, copies the other shared columns from the source row whose
        ''' key columns hold the same values.
        ''' </summary>
        Public Shared Sub copyToTableWhereColumnsMatch(ByVal key_columns() As String, ByVal source As DataTable, ByVal target As DataTable)
            If source Is Nothing OrElse target Is Nothing Then Exit Sub
            For Each target_row As DataRow In target.Rows
                If target_row.RowState = DataRowState.Deleted Then Continue For
                For Each source_row As DataRow In source.Rows
                    Dim match = True
                    For Each key In key_columns
                        If Not source_row(key).ToString.Equals(target_row(key).ToString) Then match = False : Exit For
                    Next
                    If match Then
                        For Each column As DataColumn In source.Columns
                            If Array.IndexOf(key_columns, column.ColumnName) < 0 AndAlso target.Columns.Contains(column.ColumnName) Then
                                target_row(column.ColumnName) = source_row(column)
                            End If
                        Next
                        Exit For
                    End If
                Next
            Next
        End Sub

        Private Shared Sub CopyMatchingColumns(ByVal source As DataRow, ByVal target As DataRow)
            For Each column As DataColumn In source.Table.Columns
                If target.Table.Columns.Contains(column.ColumnName) AndAlso Not target.Table.Columns(column.ColumnName).ReadOnly Then
                    target(column.ColumnName) = source(column)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Adds the rows of incoming to target, adding the columns target lacks; unlike
        ''' DataSet.Merge it never matches rows on keys. As with Merge, each row keeps its state
        ''' (a new row stays Added, so an adapter's Update writes it).
        ''' </summary>
        Public Shared Sub myMerge(ByRef target As DataTable, ByVal incoming As DataTable, Optional ByVal preserve_changes As Boolean = False)
            If incoming Is Nothing Then Exit Sub
            If target Is Nothing Then target = incoming.Clone
            For Each column As DataColumn In incoming.Columns
                If Not target.Columns.Contains(column.ColumnName) Then target.Columns.Add(column.ColumnName, column.DataType)
            Next
            For Each row As DataRow In incoming.Rows
                If row.RowState = DataRowState.Deleted Then Continue For
                Dim new_row = target.NewRow
                CopyMatchingColumns(row, new_row)
                target.Rows.Add(new_row)
                If row.RowState = DataRowState.Unchanged Then new_row.AcceptChanges()
            Next
        End Sub

        ''' <summary>Table by table (by name) the same as the DataTable form.</summary>
        Public Shared Sub myMerge(ByRef target As DataSet, ByVal incoming As DataSet, Optional ByVal preserve_changes As Boolean = False)
            If incoming Is Nothing Then Exit Sub
            If target Is Nothing Then target = New DataSet
            For Each table As DataTable In incoming.Tables
                If target.Tables.Contains(table.TableName) Then
                    myMerge(target.Tables(table.TableName), table, preserve_changes)
                Else
                    Dim copy = table.Copy
                    target.Tables.Add(copy)
                End If
            Next
        End Sub

        ''' <summary>A dataset with one table (table_name) whose rows are the array's rows, in columns column0, column1 ...</summary>
        Public Shared Function createDataSetFromArray(ByVal values(,) As Object, ByVal table_name As String) As DataSet
            Dim ds As New DataSet
            Dim table = ds.Tables.Add(table_name)
            If values Is Nothing Then Return ds
            ' A (name, value) array, as the data layer's insert keys, gives columns name and value.
            For j As Integer = 0 To values.GetUpperBound(1)
                table.Columns.Add(If(values.GetUpperBound(1) = 1, If(j = 0, "name", "value"), "column" & j))
            Next
            For i As Integer = 0 To values.GetUpperBound(0)
                Dim row = table.NewRow
                For j As Integer = 0 To values.GetUpperBound(1)
                    row(j) = If(values(i, j), DBNull.Value)
                Next
                table.Rows.Add(row)
            Next
            Return ds
        End Function

        ''' <summary>A new dataset (dataset_name) with one table (table_name) holding copies of the rows.</summary>
        Public Shared Function datasetFromRowset(ByVal rows() As DataRow, ByVal table_name As String, Optional ByVal dataset_name As String = "NewDataSet") As DataSet
            Dim ds As New DataSet(dataset_name)
            If rows Is Nothing OrElse rows.Length = 0 Then Return ds
            Dim table = rows(0).Table.Clone
            table.TableName = table_name
            For Each row In rows
                table.ImportRow(row)
            Next
            ds.Tables.Add(table)
            Return ds
        End Function

        ''' <summary>Removes the template rows (order_column = -1, or column left empty) from every table that has the column.</summary>
        Public Shared Sub stripTemplateRows(ByRef ds As DataSet, ByVal order_column As String)
            If ds Is Nothing Then Exit Sub
            For Each table As DataTable In ds.Tables
                If Not table.Columns.Contains(order_column) Then Continue For
                For i As Integer = table.Rows.Count - 1 To 0 Step -1
                    Dim row = table.Rows(i)
                    If row.RowState = DataRowState.Deleted Then Continue For
                    If row.IsNull(order_column) OrElse row(order_column).ToString = "-1" Then table.Rows.RemoveAt(i)
                Next
            Next
        End Sub

        ''' <summary>The rows marked as deleted (rstat_type_code = 0; live rows hold 1), in a new dataset; Nothing when there are none.</summary>
        Public Shared Function getSoftDeletedRows(ByVal ds As DataSet) As DataSet
            If ds Is Nothing Then Return Nothing
            Dim result As New DataSet(ds.DataSetName)
            For Each table As DataTable In ds.Tables
                If Not table.Columns.Contains("rstat_type_code") Then Continue For
                Dim rows = table.Select("rstat_type_code = '0'")
                If rows.Length = 0 Then Continue For
                Dim copy = table.Clone
                For Each row In rows
                    copy.ImportRow(row)
                Next
                result.Tables.Add(copy)
            Next
            If result.Tables.Count = 0 Then Return Nothing
            Return result
        End Function

        ''' <summary>Takes the rows marked as deleted (rstat_type_code = 0) out of ds.</summary>
        Public Shared Sub removeSoftDeletedRows(ByRef ds As DataSet)
            If ds Is Nothing Then Exit Sub
            For Each table As DataTable In ds.Tables
                If Not table.Columns.Contains("rstat_type_code") Then Continue For
                For Each row In table.Select("rstat_type_code = '0'")
                    table.Rows.Remove(row)
                Next
            Next
        End Sub

        ''' <summary>Sets the pending flag column (lc_ispending unless named) of every row of every table that has it.</summary>
        Public Shared Sub setPending(ByRef ds As DataSet, ByVal value As Integer, Optional ByVal column_name As String = "lc_ispending")
            If ds Is Nothing Then Exit Sub
            For Each table As DataTable In ds.Tables
                If Not table.Columns.Contains(column_name) Then Continue For
                For Each row As DataRow In table.Rows
                    If row.RowState <> DataRowState.Deleted Then row(column_name) = value
                Next
            Next
        End Sub

        ''' <summary>Turns True/False cells into 1/0 (boolean columns become integer columns) for SQL.</summary>
        Public Shared Sub convertBooleanToInt(ByRef ds As DataSet)
            If ds Is Nothing Then Exit Sub
            For Each table As DataTable In ds.Tables
                For Each column As DataColumn In table.Columns.Cast(Of DataColumn).ToList
                    If column.DataType Is GetType(Boolean) Then
                        Dim ordinal = column.Ordinal
                        Dim name = column.ColumnName
                        Dim int_column As New DataColumn(name & "__int", GetType(Integer))
                        table.Columns.Add(int_column)
                        For Each row As DataRow In table.Rows
                            If row.RowState <> DataRowState.Deleted AndAlso Not row.IsNull(column) Then row(int_column) = If(CBool(row(column)), 1, 0)
                        Next
                        table.Columns.Remove(column)
                        int_column.ColumnName = name
                        int_column.SetOrdinal(ordinal)
                    Else
                        For Each row As DataRow In table.Rows
                            If row.RowState = DataRowState.Deleted OrElse row.IsNull(column) OrElse column.ReadOnly Then Continue For
                            Dim text = row(column).ToString
                            If text.Equals("true", StringComparison.OrdinalIgnoreCase) Then row(column) = "1"
                            If text.Equals("false", StringComparison.OrdinalIgnoreCase) Then row(column) = "0"
                        Next
                    End If
                Next
            Next
        End Sub

        Public Const DISPLAY_TIME_PREFIX As String = "display_"

        ''' <summary>
        ''' For every gmt_* column adds display_gmt_* with the time in the given zone (or the
        ''' computer's zone when Nothing), as "yyyy-MM-dd HH:mm:ss".
        ''' </summary>
        Public Shared Sub addDisplayTimes(ByRef ds As DataSet, ByVal time_zone As TimeZoneInfo)
            If ds Is Nothing Then Exit Sub
            If time_zone Is Nothing Then time_zone = TimeZoneInfo.Local
            For Each table As DataTable In ds.Tables
                For Each column As DataColumn In table.Columns.Cast(Of DataColumn).ToList
                    If Not column.ColumnName.StartsWith("gmt_", StringComparison.OrdinalIgnoreCase) Then Continue For
                    Dim display_name = DISPLAY_TIME_PREFIX & column.ColumnName
                    If Not table.Columns.Contains(display_name) Then table.Columns.Add(display_name, GetType(String))
                    For Each row As DataRow In table.Rows
                        If row.RowState = DataRowState.Deleted OrElse row.IsNull(column) Then Continue For
                        Dim gmt As DateTime
                        If DateTime.TryParse(row(column).ToString, Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, gmt) Then
                            Dim local = TimeZoneInfo.ConvertTimeFromUtc(DateTime.SpecifyKind(gmt, DateTimeKind.Utc), time_zone)
                            row(display_name) = local.ToString("yyyy-MM-dd HH:mm:ss", Globalization.CultureInfo.InvariantCulture)
                        End If
                    Next
                Next
            Next
        End Sub

        ''' <summary>Removes the display_gmt_* columns addDisplayTimes added, before data goes back to the database.</summary>
        Public Shared Sub stripDisplayTimes(ByRef ds As DataSet)
            If ds Is Nothing Then Exit Sub
            For Each table As DataTable In ds.Tables
                For Each column As DataColumn In table.Columns.Cast(Of DataColumn).ToList
                    If column.ColumnName.StartsWith(DISPLAY_TIME_PREFIX & "gmt_", StringComparison.OrdinalIgnoreCase) Then table.Columns.Remove(column)
                Next
            Next
        End Sub

        ''' <summary>The latest value of the column over the first table, as text; "" when there is none.</summary>
        Public Shared Function getLastUpdated(ByVal ds As DataSet, ByVal column_name As String) As String
            If Not isValidDataset(ds) OrElse Not ds.Tables(0).Columns.Contains(column_name) Then Return ""
            Dim latest As DateTime = DateTime.MinValue
            Dim latest_text As String = ""
            For Each row As DataRow In ds.Tables(0).Rows
                If row.RowState = DataRowState.Deleted OrElse row.IsNull(column_name) Then Continue For
                Dim value As DateTime
                If DateTime.TryParse(row(column_name).ToString, Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, value) AndAlso value > latest Then
                    latest = value
                    latest_text = row(column_name).ToString
                End If
            Next
            Return latest_text
        End Function

        ''' <summary>The dataset's XML (with schema) as UTF-8 bytes.</summary>
        Public Shared Function DataSetToByteArray(ByVal ds As DataSet) As Byte()
            Using ms As New MemoryStream
                ds.WriteXml(ms, XmlWriteMode.WriteSchema)
                Return ms.ToArray
            End Using
        End Function

    End Class

End Namespace

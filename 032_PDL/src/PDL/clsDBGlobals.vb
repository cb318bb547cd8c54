' Builds select lists and where clauses for the query classes, reads tables, and writes data sets
' to SQL Server from definition tables. The write path runs through RunInTransaction, which opens
' the connection when needed and gives each piece of work one transaction or none. Inside it,
' InsertDS, UpdateDS and DeleteDS look up each data table's definition by table name, and
' DbTableName maps that table to its database table. InsertAsset, InsertAssetByModel and
' InsertModel first call InsertDS, which writes the generated keys back into the rows. They then
' read those keys from the same rows for the follow-up statements, which run in a second
' RunInTransaction call. Parameters are named @p0, @p1… per command by AddParameter, so a
' command's conditions and set list must share that command's parameter collection.
Imports System.Data.SqlClient
Imports System.Text

Namespace PDL
''' <summary>
''' The generic SQL engine the query classes and clsPDSProcess share: select lists from the
''' level2_qrys.xml column arrays, counts, whole-table reads and templates, and the table writes
''' driven by the InsertDef.xml / UpdateDef.xml / DeleteDef.xml definitions (rows of col_name,
''' alias_name, datatype, key, foreign_key, dynamic_key and optional table_name per table). Values always go to SQL Server
''' as parameters; table and column names are bracket-quoted.
''' </summary>
Public Class clsDBGlobals

    ''' <summary>
    ''' One generator shared by every instance, so GenerateRandomNumber locks it: System.Random is
    ''' not safe for concurrent calls.
    ''' </summary>
    Private Shared _random As New Random()

#Region "select helpers"

    ''' <summary>
    ''' Turns the column array of a level2_qrys.xml query into a select list: (i,0) is the column
    ''' expression, (i,1) its alias and (i,2) "true" for a column that is only selected when its
    ''' alias is named in show_column (e.g. a blob such as data_value).
    ''' </summary>
    Public Function BuildSelectColumns(ByVal return_columns(,) As Object, Optional ByVal show_column As String = "") As String
        ' Columns are collected first and joined at the end, so skipped rows leave no stray
        ' commas.
        Dim select_list As New List(Of String)
        ' With no array, the query selects every column.
        If return_columns Is Nothing Then Return "*"
        For idx As Integer = 0 To return_columns.GetUpperBound(0)
            Dim column_expr As String = CStr(return_columns(idx, 0) & "").Trim
            ' Rows with a blank expression are ignored, so a padded array can be passed as it is.
            If column_expr = "" Then Continue For
            Dim alias_name As String = ""
            If return_columns.GetUpperBound(1) >= 1 Then alias_name = CStr(return_columns(idx, 1) & "").Trim
            ' A hidden column is kept only when show_column equals its alias, ignoring case. For
            ' example, ("d.data_value", "data_value", "true") is dropped for show_column "" and
            ' kept for "DATA_VALUE".
            If return_columns.GetUpperBound(1) >= 2 AndAlso CStr(return_columns(idx, 2) & "").Trim.ToLower = "true" Then
                If String.Compare(alias_name, show_column & "", True) <> 0 Then Continue For
            End If
            If alias_name = "" Then
                select_list.Add(column_expr)
            Else
                select_list.Add(column_expr & " AS " & QuoteName(alias_name))
            End If
        Next
        ' Every row was blank or hidden, so the query falls back to "*" rather than an empty
        ' select list.
        If select_list.Count = 0 Then Return "*"
        Return String.Join(", ", select_list)
    End Function

    ''' <summary>
    ''' True when a column of the array has this name, as alias or as the last part of its
    ''' expression.
    ''' </summary>
    Public Function DoesSelectColumnsContainName(ByVal return_columns(,) As Object, ByVal column_name As String) As Boolean
        If return_columns Is Nothing Then Return False
        For idx As Integer = 0 To return_columns.GetUpperBound(0)
            Dim column_expr As String = CStr(return_columns(idx, 0) & "").Trim
            ' LastIndexOf gives -1 for an undotted expression, so Substring(0) compares the whole
            ' text. "a.UUID" and "UUID" both match "uuid".
            If String.Compare(column_expr.Substring(column_expr.LastIndexOf(".") + 1), column_name, True) = 0 Then Return True
            If return_columns.GetUpperBound(1) >= 1 AndAlso String.Compare(CStr(return_columns(idx, 1) & "").Trim, column_name, True) = 0 Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Runs a count query. A query that yields one unnamed column (select count(*) ...) gives that
    ''' value; a full select (count_rows_of_select) gives the number of rows it returns. The count is
    ''' also handed back in record_count.
    ''' </summary>
    Public Function GetCountOnly(ByVal sql_connection As SqlConnection, ByVal sql_statement As String, ByVal count_rows_of_select As Boolean, ByRef record_count As Integer) As Integer
        Dim result_table As New DataTable
        Using sql_command As New SqlCommand(sql_statement, sql_connection)
            Using data_adapter As New SqlDataAdapter(sql_command)
                data_adapter.Fill(result_table)
            End Using
        End Using
        ' Only a one-row, one-column result whose column looks like a count is read as a number.
        ' Any other shape is counted by its rows, so "select x from t" with five rows gives 5.
        If result_table.Columns.Count = 1 AndAlso result_table.Rows.Count = 1 AndAlso IsCountColumn(result_table.Columns(0).ColumnName) Then
            record_count = CInt(result_table.Rows(0)(0))
        Else
            record_count = result_table.Rows.Count
        End If
        Return record_count
    End Function

    ''' <summary>
    ''' A name containing "count" also qualifies, so "select count(*) as record_count" is read as a
    ''' count too.
    ''' </summary>
    Private Shared Function IsCountColumn(ByVal column_name As String) As Boolean
        ' An unaliased count(*) comes back as "" (SqlClient) or "Column1" (after Fill).
        Return column_name = "" OrElse column_name.StartsWith("Column", StringComparison.OrdinalIgnoreCase) OrElse column_name.ToLower.Contains("count")
    End Function

    ''' <summary>
    ''' Reads a whole table, optionally filtered by where_clause (as given, e.g. "where x='1'"),
    ''' into a table of that name in table_dataset.
    ''' </summary>
    Public Sub GetTableData(ByVal sql_connection As SqlConnection, ByVal table_name As String, ByRef table_dataset As DataSet, ByRef row_count As Integer, Optional ByVal where_clause As String = "")
        If table_dataset Is Nothing Then table_dataset = New DataSet
        Dim sql_statement As String = "SELECT * FROM " & QuoteName(table_name)
        ' where_clause is appended as written, including its own WHERE keyword.
        If Trim(where_clause & "") <> "" Then sql_statement = sql_statement & " " & where_clause
        Using sql_command As New SqlCommand(sql_statement, sql_connection)
            Using data_adapter As New SqlDataAdapter(sql_command)
                ' Fill adds to a table of that name if the data set already has one, so row_count
                ' then includes those earlier rows.
                data_adapter.Fill(table_dataset, table_name)
            End Using
        End Using
        row_count = table_dataset.Tables(table_name).Rows.Count
    End Sub

    ''' <summary>
    ''' The columns of a table with no rows, as a table of that name in template_dataset.
    ''' </summary>
    Public Sub GetTableTemplate(ByVal sql_connection As SqlConnection, ByVal table_name As String, ByRef template_dataset As DataSet)
        Dim row_count As Integer
        ' "where 1 = 2" matches no row, so only the column schema comes back.
        GetTableData(sql_connection, table_name, template_dataset, row_count, "where 1 = 2")
    End Sub

    ''' <summary>
    ''' Runs a select as given and fills a table named table_name.
    ''' </summary>
    Public Sub RunSelectQuery(ByVal sql_connection As SqlConnection, ByVal sql_statement As String, ByVal table_name As String, ByRef result_dataset As DataSet)
        If result_dataset Is Nothing Then result_dataset = New DataSet
        Using sql_command As New SqlCommand(sql_statement, sql_connection)
            Using data_adapter As New SqlDataAdapter(sql_command)
                data_adapter.Fill(result_dataset, table_name)
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' The database server's clock: one row with now_datetime in GMT.
    ''' </summary>
    Public Shared Function GetServerTime(ByVal sql_connection As SqlConnection) As DataSet
        Dim server_time As New DataSet
        ' Uses the server's UTC clock rather than the local machine's, so times from different
        ' clients line up.
        Using sql_command As New SqlCommand("SELECT GETUTCDATE() AS now_datetime", sql_connection)
            Using data_adapter As New SqlDataAdapter(sql_command)
                data_adapter.Fill(server_time, "server_time")
            End Using
        End Using
        Return server_time
    End Function

    Public Function GetUUIDAsString() As String
        ' Gives the 36-character hyphenated form in upper case, as NewKeyValue stores in string
        ' key columns.
        Return Guid.NewGuid().ToString().ToUpper()
    End Function

    Public Shared Function GenerateRandomNumber(ByVal max_value As Integer) As Integer
        SyncLock _random
            ' Random.Next excludes its upper bound, so the result runs from 1 to max_value - 1. A
            ' max_value of 1 gives 1, and anything below 1 throws.
            Return _random.Next(1, max_value)
        End SyncLock
    End Function

    ''' <summary>
    ''' The next value of an ordering column: MAX + 1 among the rows that share the first key_count
    ''' (name, value) pairs of key_values, or 1 when there are none.
    ''' </summary>
    Public Function GetNextSequentialKey(ByVal sql_connection As SqlConnection, ByVal key_values(,) As Object, ByVal table_name As String, ByVal column_name As String, ByVal key_count As Integer, Optional ByVal sql_transaction As SqlTransaction = Nothing, Optional ByVal where_clause As String = Nothing) As Integer
        Using sql_command As New SqlCommand()
            sql_command.Connection = sql_connection
            sql_command.Transaction = sql_transaction
            Dim conditions As New List(Of String)
            If key_values IsNot Nothing Then
                ' Only the first key_count pairs are used, capped at the array's length. A
                ' key_count of 0 gives MAX over the whole table.
                For idx As Integer = 0 To Math.Min(key_count, key_values.GetUpperBound(0) + 1) - 1
                    ' A pair with a blank name adds no condition. This lets NewKeyValue pass a
                    ' one-row array of Nothing when there are no other keys.
                    If Trim(key_values(idx, 0) & "") = "" Then Continue For
                    conditions.Add(QuoteName(CStr(key_values(idx, 0))) & " = " & AddParameter(sql_command, key_values(idx, 1)))
                Next
            End If
            If Trim(where_clause & "") <> "" Then conditions.Add(where_clause)
            ' ISNULL(..., 0) + 1 makes the first value 1 when no row matches. With existing values
            ' 1 and 2, the result is 3.
            sql_command.CommandText = "SELECT ISNULL(MAX(" & QuoteName(column_name) & "), 0) + 1 FROM " & QuoteName(table_name)
            If conditions.Count > 0 Then sql_command.CommandText &= " WHERE " & String.Join(" AND ", conditions)
            Return CInt(sql_command.ExecuteScalar())
        End Using
    End Function

    ''' <summary>
    ''' Where clause for the search datasets of the report and advanced-search queries. list_name
    ''' picks the rule; rows of param_dataset.Tables(0) are joined with OR (any row matches).
    ''' </summary>
    Public Function BuildParamList(ByVal list_name As String, ByVal param_dataset As DataSet, ByVal test_type_id As Integer, ByVal baseline_only As Boolean, ByVal entire_site As Boolean, ByVal match_all As Boolean) As String
        ' No parameters means no restriction, so the caller's AND-chain still parses.
        If param_dataset Is Nothing OrElse param_dataset.Tables.Count = 0 Then Return "(1 = 1)"
        Dim param_table As DataTable = param_dataset.Tables(0)
        Dim conditions As New List(Of String)
        Select Case list_name.ToLower
            Case "assets"
                If entire_site Then
                    ' The site column is looked up first, then the alternative name, then column
                    ' 0, as LiteralList does for every IN list here.
                    conditions.Add("segment_on_site.site_code IN (" & LiteralList(param_table, "site_code", "asset_org_site") & ")")
                Else
                    conditions.Add("BelmeMex_test_event.asset_UUID IN (" & LiteralList(param_table, "asset_UUID", "UUID") & ")")
                End If
            Case "mltypes"
                conditions.Add("ref_belmemex_meas_loc.belmemex_mloc_type_id IN (" & LiteralList(param_table, "belmemex_mloc_type_id", Nothing) & ")")
            Case "gmt"
                ' The newest event of each listed asset (of the test type, baseline events only when
                ' asked).
                Dim inner_filter As String = "i.asset_UUID = BelmeMex_test_event.asset_UUID"
                ' test_type_id is an Integer, so it is written straight into the SQL. A value of 0
                ' or less leaves the test type open.
                If test_type_id > 0 Then inner_filter &= " AND i.test_type_id = " & test_type_id
                If baseline_only Then inner_filter &= " AND i.baseline = 1"
                conditions.Add("BelmeMex_test_event.asset_UUID IN (" & LiteralList(param_table, "asset_UUID", "UUID") & ")" &
                               " AND BelmeMex_test_event.gmt_event = (SELECT MAX(i.gmt_event) FROM BelmeMex_test_event i WHERE " & inner_filter & ")")
            Case "healthlevel"
                conditions.Add("asset.lc_health_level_id IN (" & LiteralList(param_table, "health_lev_type_code", "lc_health_level_id") & ")")
            Case "severity"
                conditions.Add("asset.lc_severity_rank IN (" & LiteralList(param_table, "severity_rank", "lc_severity_rank") & ")")
            Case "npchr"
                ' Rows: type code, text (matched as a part), as the nameplate search form gives them.
                For Each param_row As DataRow In param_table.Rows
                    ' The text is wrapped in % on both sides, so any stored value containing it
                    ' matches. Both parts go through Literal, which doubles single quotes.
                    conditions.Add("(asset_chr_data.ac_type_code = " & Literal(param_row(0)) & " AND asset_chr_data.data_value LIKE " & Literal("%" & param_row(1) & "%") & ")")
                Next
            Case "search_num_data"
                ' Rows: mloc base type, value, comparison operator (=, <, >, <=, >=, <>).
                For Each param_row As DataRow In param_table.Rows
                    ' The operator comes from the fixed list in CheckedOperator and the value from
                    ' NumberLiteral. Anything else throws instead of reaching the SQL.
                    conditions.Add("(mevent_num_data.lc_status = 0 AND ref_BelmeMex_meas_loc_type.belmemex_mloc_base_type_id = " & Literal(param_row(0)) &
                                   " AND mevent_num_data.data_value " & CheckedOperator(param_row(2)) & " " & NumberLiteral(param_row(1)) & ")")
                Next
            Case Else
                ' Any other list: every column of a row must match.
                For Each param_row As DataRow In param_table.Rows
                    Dim row_conditions As New List(Of String)
                    For Each param_column As DataColumn In param_table.Columns
                        ' Null cells add no condition, so a row leaves those columns unrestricted.
                        If param_row(param_column) Is DBNull.Value Then Continue For
                        row_conditions.Add(QuoteName(param_column.ColumnName) & " = " & Literal(param_row(param_column)))
                    Next
                    ' A row whose cells are all null adds nothing, rather than an empty "()".
                    If row_conditions.Count > 0 Then conditions.Add("(" & String.Join(" AND ", row_conditions) & ")")
                Next
        End Select
        If conditions.Count = 0 Then Return "(1 = 1)"
        ' match_all only matters when there are several conditions. "assets" with rows A and B
        ' gives one "IN ('A', 'B')" condition either way, while "npchr" with two rows gives two
        ' conditions joined by AND or OR.
        Return "(" & String.Join(If(match_all, " AND ", " OR "), conditions) & ")"
    End Function

#End Region

#Region "definition-driven writes"

    ''' <summary>
    ''' Inserts every row of every table of data_dataset (already filtered to the definition's
    ''' col_name columns). A dynamic_key column left empty gets a new value (a new UUID, or MAX+1 for
    ''' a numeric key); foreign_key columns left empty take the dynamic key of an earlier table of
    ''' the same column name, else the first one. Empty enterprise_id / site_id / rstat_type_code
    ''' columns take ent_id, site_id and r_stat_type_code. Returns the keys as (name, value) rows,
    ''' or Nothing when the definition has no dynamic key.
    ''' </summary>
    Public Function InsertDS(ByVal sql_connection As SqlConnection, ByVal data_dataset As DataSet, ByVal def_dataset As DataSet, ByVal table_and_keys(,) As String, ByVal foreign_keys(,) As String, ByVal use_transaction As Boolean, Optional ByVal ent_id As String = "", Optional ByVal site_id As String = "", Optional ByVal r_stat_type_code As String = "1") As Object
        ' Collects every dynamic key in the order it is met. FindKey then lets later tables, and
        ' later rows of the same table, pick up keys made before them.
        Dim new_keys As New List(Of KeyValuePair(Of String, Object))
        RunInTransaction(sql_connection, use_transaction,
            Sub(sql_transaction As SqlTransaction)
                For Each data_table As DataTable In data_dataset.Tables
                    Dim def_table As DataTable = def_dataset.Tables(data_table.TableName)
                    ' A data table with no definition of the same name is not written at all.
                    If def_table Is Nothing Then Continue For
                    For Each data_row As DataRow In data_table.Rows
                        ' Reading a deleted row's values throws, so deleted rows are passed over.
                        If data_row.RowState = DataRowState.Deleted Then Continue For
                        ' Defaults are stamped before the key columns are filled, so a key derived
                        ' from those columns sees them.
                        StampDefaults(data_row, ent_id, site_id, r_stat_type_code)
                        For Each def_row As DataRow In def_table.Rows
                            Dim column_name As String = CStr(def_row("col_name"))
                            If Not data_table.Columns.Contains(column_name) Then Continue For
                            ' An empty foreign key is filled only once some key exists. FindKey
                            ' falls back to the first key, and with an empty list it would have
                            ' nothing to return.
                            If IsFlag(def_row, "foreign_key") AndAlso IsEmpty(data_row(column_name)) AndAlso new_keys.Count > 0 Then
                                data_row(column_name) = FindKey(new_keys, column_name)
                            End If
                            If IsFlag(def_row, "dynamic_key") Then
                                If IsEmpty(data_row(column_name)) Then
                                    data_row(column_name) = NewKeyValue(sql_connection, sql_transaction, data_table, def_table, def_row, data_row)
                                End If
                                ' The key is recorded even when the row already carried it. This
                                ' way a caller-supplied parent UUID still reaches the child
                                ' tables.
                                new_keys.Add(New KeyValuePair(Of String, Object)(column_name, data_row(column_name)))
                            End If
                        Next
                        ' Each row is inserted right away, inside the same transaction. The next
                        ' row's MAX + 1 in NewKeyValue therefore sees it, so two new rows of one
                        ' parent get 3 and 4, not 3 twice.
                        InsertRow(sql_connection, sql_transaction, DbTableName(def_dataset, data_table), data_row, def_table)
                    Next
                Next
            End Sub)
        ' The keys come back as an (n, 2) array of (column name, value) rows. For example,
        ' ("UUID", "…") followed by one entry per further dynamic key in write order.
        If new_keys.Count = 0 Then Return Nothing
        Dim keys_array(new_keys.Count - 1, 1) As Object
        For idx As Integer = 0 To new_keys.Count - 1
            keys_array(idx, 0) = new_keys(idx).Key
            keys_array(idx, 1) = new_keys(idx).Value
        Next
        Return keys_array
    End Function

    ''' <summary>
    ''' Updates each row by the definition's key columns; the other columns that carry a value in
    ''' the row are written.
    ''' </summary>
    Public Sub UpdateDS(ByVal sql_connection As SqlConnection, ByVal data_dataset As DataSet, ByVal def_dataset As DataSet, ByVal table_and_keys(,) As String, ByVal use_transaction As Boolean)
        RunInTransaction(sql_connection, use_transaction,
            Sub(sql_transaction As SqlTransaction)
                For Each data_table As DataTable In data_dataset.Tables
                    Dim key_columns As List(Of String) = FlaggedColumns(def_dataset, data_table, "key")
                    ' A table without key columns throws. RunInTransaction then rolls back every
                    ' update already made in this call.
                    If key_columns.Count = 0 Then Throw New InvalidOperationException("No key columns defined for " & data_table.TableName)
                    For Each data_row As DataRow In data_table.Rows
                        If data_row.RowState = DataRowState.Deleted Then Continue For
                        Using sql_command As New SqlCommand()
                            sql_command.Connection = sql_connection
                            sql_command.Transaction = sql_transaction
                            Dim set_list As New List(Of String)
                            For Each data_column As DataColumn In data_table.Columns
                                ' Key columns go only into the WHERE clause. Null cells are left
                                ' out, so they keep their stored value instead of being cleared.
                                If key_columns.Contains(data_column.ColumnName) OrElse data_row(data_column) Is DBNull.Value Then Continue For
                                set_list.Add(QuoteName(data_column.ColumnName) & " = " & AddParameter(sql_command, ColumnValue(def_dataset.Tables(data_table.TableName), data_column.ColumnName, data_row(data_column))))
                            Next
                            ' A row with nothing to set issues no statement.
                            If set_list.Count = 0 Then Continue For
                            ' The SET parameters are added first and KeyCondition appends after
                            ' them on the same command, so the @p numbers keep counting without
                            ' clashes.
                            sql_command.CommandText = "UPDATE " & QuoteName(DbTableName(def_dataset, data_table)) & " SET " & String.Join(", ", set_list) &
                                                      " WHERE " & KeyCondition(sql_command, data_row, key_columns)
                            sql_command.ExecuteNonQuery()
                        End Using
                    Next
                Next
            End Sub)
    End Sub

    ''' <summary>
    ''' Deletes each row by the definition's key columns.
    ''' </summary>
    Public Sub DeleteDS(ByVal sql_connection As SqlConnection, ByVal data_dataset As DataSet, ByVal def_dataset As DataSet, ByVal table_and_keys(,) As String, ByVal use_transaction As Boolean)
        RunInTransaction(sql_connection, use_transaction,
            Sub(sql_transaction As SqlTransaction)
                For Each data_table As DataTable In data_dataset.Tables
                    Dim key_columns As List(Of String) = FlaggedColumns(def_dataset, data_table, "key")
                    If key_columns.Count = 0 Then Throw New InvalidOperationException("No key columns defined for " & data_table.TableName)
                    For Each data_row As DataRow In data_table.Rows
                        If data_row.RowState = DataRowState.Deleted Then Continue For
                        Using sql_command As New SqlCommand()
                            sql_command.Connection = sql_connection
                            sql_command.Transaction = sql_transaction
                            ' Rows are matched only by the definition's key columns. A null key
                            ' becomes IS NULL, so the statement can affect several rows.
                            sql_command.CommandText = "DELETE FROM " & QuoteName(DbTableName(def_dataset, data_table)) & " WHERE " & KeyCondition(sql_command, data_row, key_columns)
                            sql_command.ExecuteNonQuery()
                        End Using
                    Next
                Next
            End Sub)
    End Sub

    ''' <summary>
    ''' InsertDS for an asset: empty meas_loc_site columns take the given measurement site. Each new asset then gets its
    ''' measurement locations (meas_location), on the given measurement site or else its own: one for each location of the
    ''' tests on its type's sections (ref_belmemex_test_mloc, ref_belmemex_meas_loc), those the test saves store their
    ''' values under, as the catch-up of an imported asset makes them (clsDBImportCatchupProcess.measLocationCatchupOnAsset),
    ''' and one for each of their set-up values (ref_belmemex_test_event_num_prop), which the test summaries join.
    ''' </summary>
    Public Function InsertAsset(ByVal sql_connection As SqlConnection, ByVal data_dataset As DataSet, ByVal def_dataset As DataSet, ByVal table_and_keys(,) As String, ByVal foreign_keys(,) As String, ByVal meas_loc_site As String, ByVal use_transaction As Boolean) As Object
        ' Fills empty meas_loc_site cells in every table that has that column, before InsertDS
        ' writes them.
        SetEmptyColumn(data_dataset, "meas_loc_site", meas_loc_site)
        ' InsertDS writes the new UUIDs back into the rows. The loop below reads asset_row("UUID")
        ' to know which assets it just created.
        Dim keys As Object = InsertDS(sql_connection, data_dataset, def_dataset, table_and_keys, foreign_keys, use_transaction)
        If Not data_dataset.Tables.Contains("asset") Then Return keys
        RunInTransaction(sql_connection, use_transaction,
            Sub(sql_transaction As SqlTransaction)
                For Each asset_row As DataRow In data_dataset.Tables("asset").Rows
                    ' Rows without a UUID are skipped, because New Guid below would throw on blank
                    ' text.
                    If asset_row.RowState = DataRowState.Deleted OrElse IsEmpty(asset_row("UUID")) Then Continue For
                    ' One location is created per reference location of the asset type's sections
                    ' that a test uses or that holds a set-up value. NOT EXISTS skips locations
                    ' the asset already has, so running this again adds no duplicates. The
                    ' location is stored on the given site, or on the asset's own site when the
                    ' parameter is empty.
                    Using sql_command As New SqlCommand("INSERT INTO meas_location (UUID, meas_loc_site, ml_db_site, ml_db_id, ml_type_code, segment_or_asset, asset_org_site, user_tag_ident, lc_belmemex_mloc_id, lc_belmemex_as_sect_id, gmt_last_updated, last_upd_db_site, last_upd_db_id, rstat_type_code, lc_IsPending, asset_UUID) " &
                                                        "SELECT NEWID(), ISNULL(NULLIF(@meas_loc_site, ''), a.asset_org_site), l.ml_db_site, l.ml_db_id, l.ml_type_code, 'A', a.asset_org_site, l.belmemex_ml_name, l.belmemex_mloc_id, l.belmemex_as_sect_id, a.gmt_last_updated, a.last_upd_db_site, a.last_upd_db_id, 1, a.lc_IsPending, a.UUID FROM asset a " &
                                                        "INNER JOIN ref_belmemex_asset_type t ON t.as_db_site = a.as_db_site AND t.as_db_id = a.as_db_id AND t.as_type_code = a.as_type_code " &
                                                        "INNER JOIN ref_belmemex_as_sect_type s ON s.belmemex_as_type_id = t.belmemex_as_type_id INNER JOIN ref_belmemex_meas_loc l ON l.belmemex_as_sect_id = s.belmemex_as_sect_id " &
                                                        "WHERE a.UUID = @asset_uuid AND (EXISTS (SELECT 1 FROM ref_belmemex_test_mloc m WHERE m.belmemex_mloc_id = l.belmemex_mloc_id AND m.belmemex_as_sect_id = l.belmemex_as_sect_id) " &
                                                        "OR EXISTS (SELECT 1 FROM ref_belmemex_test_event_num_prop p WHERE p.belmemex_mloc_id = l.belmemex_mloc_id AND p.belmemex_as_sect_id = l.belmemex_as_sect_id)) " &
                                                        "AND NOT EXISTS (SELECT 1 FROM meas_location x WHERE x.asset_UUID = a.UUID AND x.lc_belmemex_mloc_id = l.belmemex_mloc_id)", sql_connection, sql_transaction)
                        ' An empty meas_loc_site becomes NULL through NULLIF in the SQL, so the
                        ' location takes a.asset_org_site.
                        sql_command.Parameters.AddWithValue("@meas_loc_site", meas_loc_site & "")
                        sql_command.Parameters.AddWithValue("@asset_uuid", New Guid(asset_row("UUID").ToString))
                        sql_command.ExecuteNonQuery()
                    End Using
                Next
            End Sub)
        Return keys
    End Function

    ''' <summary>
    ''' InsertAsset, then each new asset takes what its model (the asset_model link) holds: its manufacturer, model and
    ''' revision numbers, nameplate values, test setup (numeric values, probes, test locations) and warning limits.
    ''' </summary>
    Public Function InsertAssetByModel(ByVal sql_connection As SqlConnection, ByVal data_dataset As DataSet, ByVal def_dataset As DataSet, ByVal table_and_keys(,) As String, ByVal foreign_keys(,) As String, ByVal meas_loc_site As String, ByVal use_transaction As Boolean) As Object
        Dim keys As Object = InsertAsset(sql_connection, data_dataset, def_dataset, table_and_keys, foreign_keys, meas_loc_site, use_transaction)
        ' Every statement joins the asset's asset_model row and its model. An asset with no model
        ' link matches nothing, and the statements change nothing for it.
        Const model_of_asset As String = " INNER JOIN asset_model am ON am.asset_UUID = @asset_uuid INNER JOIN model m ON m.model_id = am.model_id AND m.model_db_site = am.model_db_site AND m.model_db_id = am.model_db_id "
        ' Supplies the trailing six inserted columns (site, update stamp, rstat_type_code 1,
        ' pending flag) from the asset itself.
        Const asset_stamp As String = "a.asset_org_site, a.gmt_last_updated, a.last_upd_db_site, a.last_upd_db_id, 1, a.lc_IsPending FROM asset a"
        ' The UPDATEs of nameplate values and probes only touch rows InsertAsset created, so they
        ' must come after it. The two INSERTs add the test setup values and test locations the
        ' asset's model record lists.
        Dim copies() As String = {
            "UPDATE asset SET lc_manu_id = m.lc_manu_id, model_number = m.lc_model_number, revision_number = m.lc_revision_number FROM asset" & model_of_asset & "WHERE asset.UUID = @asset_uuid",
            "UPDATE asset_num_data SET data_value = d.data_value FROM asset_num_data" & model_of_asset & "INNER JOIN model_num_data d ON d.model_id = m.model_id AND d.model_db_site = m.model_db_site AND d.model_db_id = m.model_db_id AND d.an_db_site = asset_num_data.an_db_site AND d.an_db_id = asset_num_data.an_db_id AND d.an_type_code = asset_num_data.an_type_code WHERE asset_num_data.asset_UUID = @asset_uuid",
            "UPDATE asset_chr_data SET data_value = d.data_value FROM asset_chr_data" & model_of_asset & "INNER JOIN model_chr_data d ON d.model_id = m.model_id AND d.model_db_site = m.model_db_site AND d.model_db_id = m.model_db_id AND d.ac_db_site = asset_chr_data.ac_db_site AND d.ac_db_id = asset_chr_data.ac_db_id AND d.ac_type_code = asset_chr_data.ac_type_code WHERE asset_chr_data.asset_UUID = @asset_uuid",
            "INSERT INTO ts_asset_num_data (UUID, ts_id, asset_UUID, data_value, asset_org_site, gmt_last_updated, last_upd_db_site, last_upd_db_id, rstat_type_code, lc_IsPending) SELECT NEWID(), d.ts_id, a.UUID, d.data_value, " & asset_stamp & model_of_asset & "INNER JOIN ts_user_global_num_data d ON d.user_g_ts_id = m.lc_ts_tmp_id WHERE a.UUID = @asset_uuid",
            "UPDATE ts_probe SET probe_id = u.probe_id FROM ts_probe" & model_of_asset & "INNER JOIN ts_user_probe u ON u.user_g_ts_id = m.lc_ts_tmp_id AND u.test_type_id = ts_probe.test_type_id AND u.belmemex_as_sect_id = ts_probe.belmemex_as_sect_id WHERE ts_probe.asset_UUID = @asset_uuid",
            "INSERT INTO ts_test_location (UUID, asset_UUID, test_type_id, belmemex_as_sect_id, belmemex_tech_class_id, test_loc_item_id, asset_org_site, gmt_last_updated, last_upd_db_site, last_upd_db_id, rstat_type_code, lc_IsPending) SELECT NEWID(), a.UUID, u.test_type_id, u.belmemex_as_sect_id, u.belmemex_tech_class_id, u.test_loc_item_id, " & asset_stamp & model_of_asset & "INNER JOIN ts_user_test_location u ON u.user_g_ts_id = m.lc_ts_tmp_id WHERE a.UUID = @asset_uuid",
            "UPDATE aa_asset SET data_value = g.data_value FROM aa_asset" & model_of_asset & "INNER JOIN aa_user_global g ON g.user_g_aa_id = m.lc_aa_tmp_id WHERE aa_asset.asset_UUID = @asset_uuid"}
        RunInTransaction(sql_connection, use_transaction,
            Sub(sql_transaction As SqlTransaction)
                ' These statements run in a second transaction, after InsertAsset's own
                ' transactions have committed.
                For Each asset_row As DataRow In data_dataset.Tables("asset").Rows
                    If asset_row.RowState = DataRowState.Deleted OrElse IsEmpty(asset_row("UUID")) Then Continue For
                    For Each copy_sql As String In copies
                        Using sql_command As New SqlCommand(copy_sql, sql_connection, sql_transaction)
                            ' The UUID text InsertDS wrote into the row is turned into a Guid for
                            ' the uniqueidentifier column.
                            sql_command.Parameters.AddWithValue("@asset_uuid", New Guid(asset_row("UUID").ToString))
                            sql_command.ExecuteNonQuery()
                        End Using
                    Next
                Next
            End Sub)
        Return keys
    End Function

    ''' <summary>
    ''' InsertDS for a model; its warning limits (createModel's model_aa_data_value: the limits data set as
    ''' XML) become the model's own aa_user_global record, which model.lc_aa_tmp_id names.
    ''' </summary>
    Public Function InsertModel(ByVal sql_connection As SqlConnection, ByVal data_dataset As DataSet, ByVal def_dataset As DataSet, ByVal table_and_keys(,) As String, ByVal foreign_keys(,) As String, ByVal use_transaction As Boolean, ByVal unused_flag As Boolean) As Object
        ' The limits XML is read from the first row and the table is then removed, so InsertDS
        ' does not try to insert it as a table.
        Dim model_aa_xml As String = ""
        If data_dataset.Tables.Contains("model_aa_data_value") Then
            If data_dataset.Tables("model_aa_data_value").Rows.Count > 0 Then model_aa_xml = data_dataset.Tables("model_aa_data_value").Rows(0)("data_value") & ""
            ' The table is removed whether or not it had a row.
            data_dataset.Tables.Remove("model_aa_data_value")
        End If
        ' The model's test setup (numeric values, probes, test locations) goes into its own ts_user_global record.
        Dim ts_tables As New List(Of DataTable)
        For Each table_name As String In {"q_belmemex_ts_user_global_num_data_tmp", "q_belmemex_ts_user_probe", "q_belmemex_ts_user_test_locations"}
            If data_dataset.Tables.Contains(table_name) Then
                ts_tables.Add(data_dataset.Tables(table_name))
                ' The test setup tables are set aside in the same way and written later by
                ' InsertModelTestSetup under a new ts_user_global record.
                data_dataset.Tables.Remove(table_name)
            End If
        Next
        Dim new_keys As Object = InsertDS(sql_connection, data_dataset, def_dataset, table_and_keys, foreign_keys, use_transaction)
        ' Without a model row there is nothing to attach the setup or the limits to, and both are
        ' dropped.
        If Not data_dataset.Tables.Contains("model") OrElse data_dataset.Tables("model").Rows.Count = 0 Then Return new_keys
        Dim model_row As DataRow = data_dataset.Tables("model").Rows(0)
        ' Runs only when some setup table has rows. An empty setup creates no ts_user_global
        ' record.
        If ts_tables.Exists(Function(t) t.Rows.Count > 0) Then InsertModelTestSetup(sql_connection, model_row, ts_tables, def_dataset, use_transaction)
        If model_aa_xml = "" Then Return new_keys
        RunInTransaction(sql_connection, use_transaction,
            Sub(sql_transaction As SqlTransaction)
                ' Passing key_count 0 gives the next id across the whole aa_user_global table.
                Dim user_g_aa_id As Integer = GetNextSequentialKey(sql_connection, Nothing, "aa_user_global", "user_g_aa_id", 0, sql_transaction)
                Using sql_command As New SqlCommand("INSERT INTO aa_user_global (user_g_aa_id, belmemex_as_type_id, by_agent_uuid, by_agent_site, tmp_name, data_value, tmp_id, user_defined, date_created, gmt_last_updated, last_upd_db_site, last_upd_db_id, rstat_type_code, lc_IsPending) " &
                                                    "SELECT @user_g_aa_id, belmemex_as_type_id, @lc_by_agent_uuid, @lc_by_agent_site, @user_tag_ident, @data_value, belmemex_as_type_id, 0, @gmt_last_updated, @gmt_last_updated, @last_upd_db_site, @last_upd_db_id, @rstat_type_code, @lc_ispending " &
                                                    "FROM ref_BelmeMex_asset_type WHERE as_db_site = @as_db_site AND as_db_id = @as_db_id AND as_type_code = @as_type_code", sql_connection, sql_transaction)
                    sql_command.Parameters.AddWithValue("@user_g_aa_id", user_g_aa_id)
                    For Each column_name As String In {"lc_by_agent_uuid", "lc_by_agent_site", "user_tag_ident", "gmt_last_updated", "last_upd_db_site", "last_upd_db_id", "rstat_type_code", "lc_ispending", "as_db_site", "as_db_id", "as_type_code"}
                        sql_command.Parameters.AddWithValue("@" & column_name, ModelValue(model_row, column_name))
                    Next
                    ' The limits XML is stored as UTF-8 bytes in an image column, not as text.
                    sql_command.Parameters.Add("@data_value", SqlDbType.Image).Value = Encoding.UTF8.GetBytes(model_aa_xml)
                    sql_command.ExecuteNonQuery()
                End Using
                ' Points the model at the record just made, so later copies to assets
                ' (InsertAssetByModel's aa_asset update) find it through lc_aa_tmp_id.
                Using sql_command As New SqlCommand("UPDATE model SET lc_aa_tmp_id = @user_g_aa_id WHERE model_id = @model_id AND model_db_site = @model_db_site AND model_db_id = @model_db_id", sql_connection, sql_transaction)
                    sql_command.Parameters.AddWithValue("@user_g_aa_id", user_g_aa_id)
                    For Each column_name As String In {"model_id", "model_db_site", "model_db_id"}
                        sql_command.Parameters.AddWithValue("@" & column_name, ModelValue(model_row, column_name))
                    Next
                    sql_command.ExecuteNonQuery()
                End Using
            End Sub)
        Return new_keys
    End Function

    ''' <summary>
    ''' The model's test setup as its ts_user_global record (with the model's type, belmemex_asset_type, which getUserTSByTmpID
    ''' reads back): each row of the given tables goes into the table its
    ''' definition names (ts_user_global_num_data, ts_user_probe, ts_user_test_location) under the record's
    ''' user_g_ts_id, which model.lc_ts_tmp_id names.
    ''' </summary>
    Private Sub InsertModelTestSetup(ByVal sql_connection As SqlConnection, ByVal model_row As DataRow, ByVal ts_tables As List(Of DataTable), ByVal def_dataset As DataSet, ByVal use_transaction As Boolean)
        RunInTransaction(sql_connection, use_transaction,
            Sub(sql_transaction As SqlTransaction)
                ' The new record id is MAX + 1 over the whole table, taken inside the transaction
                ' that inserts it.
                Dim user_g_ts_id As Integer = GetNextSequentialKey(sql_connection, Nothing, "ts_user_global", "user_g_ts_id", 0, sql_transaction)
                ' The asset type id is looked up from the model's as_db_site, as_db_id and
                ' as_type_code, so those columns must be in the model row.
                Using sql_command As New SqlCommand("INSERT INTO ts_user_global (user_g_ts_id, by_agent_uuid, belmemex_asset_type) SELECT @user_g_ts_id, @by_agent_uuid, belmemex_as_type_id " &
                                                    "FROM ref_BelmeMex_asset_type WHERE as_db_site = @as_db_site AND as_db_id = @as_db_id AND as_type_code = @as_type_code", sql_connection, sql_transaction)
                    sql_command.Parameters.AddWithValue("@user_g_ts_id", user_g_ts_id)
                    sql_command.Parameters.AddWithValue("@by_agent_uuid", If(IsEmpty(ModelValue(model_row, "lc_by_agent_uuid")), DBNull.Value, ModelValue(model_row, "lc_by_agent_uuid")))
                    For Each column_name As String In {"as_db_site", "as_db_id", "as_type_code"}
                        sql_command.Parameters.AddWithValue("@" & column_name, ModelValue(model_row, column_name))
                    Next
                    sql_command.ExecuteNonQuery()
                End Using
                For Each ts_table As DataTable In ts_tables
                    Dim db_table As String = DbTableName(def_dataset, ts_table)
                    ' Setup rows arrive without the record id, so a column is added before each
                    ' row is stamped with it.
                    If Not ts_table.Columns.Contains("user_g_ts_id") Then ts_table.Columns.Add("user_g_ts_id", GetType(Integer))
                    For Each ts_row As DataRow In ts_table.Rows
                        If ts_row.RowState = DataRowState.Deleted Then Continue For
                        ts_row("user_g_ts_id") = user_g_ts_id
                        ' Passing no definition table means ColumnValue leaves values as they are,
                        ' with no Base64 decoding for these rows.
                        InsertRow(sql_connection, sql_transaction, db_table, ts_row, Nothing)
                    Next
                Next
                Using sql_command As New SqlCommand("UPDATE model SET lc_ts_tmp_id = @user_g_ts_id WHERE model_id = @model_id AND model_db_site = @model_db_site AND model_db_id = @model_db_id", sql_connection, sql_transaction)
                    sql_command.Parameters.AddWithValue("@user_g_ts_id", user_g_ts_id)
                    For Each column_name As String In {"model_id", "model_db_site", "model_db_id"}
                        sql_command.Parameters.AddWithValue("@" & column_name, ModelValue(model_row, column_name))
                    Next
                    sql_command.ExecuteNonQuery()
                End Using
            End Sub)
    End Sub

    ''' <summary>
    ''' A missing column becomes DBNull, so the parameter is still added and the statement runs with
    ''' NULL there.
    ''' </summary>
    Private Shared Function ModelValue(ByVal model_row As DataRow, ByVal column_name As String) As Object
        If Not model_row.Table.Columns.Contains(column_name) Then Return DBNull.Value
        Return model_row(column_name)
    End Function

    ''' <summary>
    ''' Deletes the rows of each named table that match every column given in a row (e.g. table
    ''' segment, column segment_site).
    ''' </summary>
    Public Sub DeleteSegment(ByVal sql_connection As SqlConnection, ByVal data_dataset As DataSet)
        ' Every column of every table acts as a match column, and the data table's own name is
        ' used as the database table.
        DeleteMatchingRows(sql_connection, data_dataset)
    End Sub

    ''' <summary>
    ''' Deletes the attachments (msg_blob_data) of the messages of each asset given: removeMsgBlobByAsset
    ''' sends one blob_data row per asset (asset_UUID), the messages are the asset's asset_msgs rows.
    ''' </summary>
    Public Sub DeleteBlobData(ByVal sql_connection As SqlConnection, ByVal data_dataset As DataSet)
        ' Always runs in a transaction, so a failure rolls back the deletes already made for
        ' earlier assets.
        RunInTransaction(sql_connection, True,
            Sub(sql_transaction As SqlTransaction)
                For Each data_table As DataTable In data_dataset.Tables
                    If Not data_table.Columns.Contains("asset_UUID") Then Continue For
                    For Each data_row As DataRow In data_table.Rows
                        ' Only attachments are removed. The asset_msgs rows stay.
                        Using sql_command As New SqlCommand("DELETE FROM msg_blob_data WHERE msg_UUID IN (SELECT msg_UUID FROM asset_msgs WHERE asset_UUID = @asset_uuid)", sql_connection, sql_transaction)
                            sql_command.Parameters.AddWithValue("@asset_uuid", data_row("asset_UUID"))
                            sql_command.ExecuteNonQuery()
                        End Using
                    Next
                Next
            End Sub)
    End Sub

    ''' <summary>
    ''' Runs outside RunInTransaction, so the caller must pass an open connection.
    ''' </summary>
    Public Sub ClearTable(ByVal sql_connection As SqlConnection, ByVal table_name As String)
        Using sql_command As New SqlCommand("DELETE FROM " & QuoteName(table_name), sql_connection)
            sql_command.ExecuteNonQuery()
        End Using
    End Sub

#End Region

#Region "private helpers"

    Private Sub DeleteMatchingRows(ByVal sql_connection As SqlConnection, ByVal data_dataset As DataSet)
        RunInTransaction(sql_connection, True,
            Sub(sql_transaction As SqlTransaction)
                For Each data_table As DataTable In data_dataset.Tables
                    ' Unlike DeleteDS, there is no definition here: all columns of the data table
                    ' form the WHERE clause.
                    Dim match_columns As New List(Of String)
                    For Each data_column As DataColumn In data_table.Columns
                        match_columns.Add(data_column.ColumnName)
                    Next
                    If match_columns.Count = 0 Then Continue For
                    For Each data_row As DataRow In data_table.Rows
                        Using sql_command As New SqlCommand()
                            sql_command.Connection = sql_connection
                            sql_command.Transaction = sql_transaction
                            ' A null cell becomes IS NULL through KeyCondition, so it matches rows
                            ' whose column is null.
                            sql_command.CommandText = "DELETE FROM " & QuoteName(data_table.TableName) & " WHERE " & KeyCondition(sql_command, data_row, match_columns)
                            sql_command.ExecuteNonQuery()
                        End Using
                    Next
                Next
            End Sub)
    End Sub

    ''' <summary>
    ''' Every write in this class goes through here. The work receives the transaction, or Nothing
    ''' when use_transaction is False, and then each statement commits on its own.
    ''' </summary>
    Private Sub RunInTransaction(ByVal sql_connection As SqlConnection, ByVal use_transaction As Boolean, ByVal work As Action(Of SqlTransaction))
        Dim opened_here As Boolean = False
        ' A connection that is already open is used as it is and left open. Only a connection
        ' opened here is closed again.
        If sql_connection.State <> ConnectionState.Open Then
            sql_connection.Open()
            opened_here = True
        End If
        Dim sql_transaction As SqlTransaction = Nothing
        Try
            If use_transaction Then sql_transaction = sql_connection.BeginTransaction()
            work(sql_transaction)
            If sql_transaction IsNot Nothing Then sql_transaction.Commit()
        Catch
            ' Any exception rolls back all the work done so far and is then rethrown to the
            ' caller.
            If sql_transaction IsNot Nothing Then sql_transaction.Rollback()
            Throw
        Finally
            ' Closing here also ends the connection state the caller started with, so the
            ' connection is left exactly as it was received.
            If opened_here Then sql_connection.Close()
        End Try
    End Sub

    Private Sub InsertRow(ByVal sql_connection As SqlConnection, ByVal sql_transaction As SqlTransaction, ByVal table_name As String, ByVal data_row As DataRow, ByVal def_table As DataTable)
        Using sql_command As New SqlCommand()
            sql_command.Connection = sql_connection
            sql_command.Transaction = sql_transaction
            Dim column_list As New List(Of String)
            Dim value_list As New List(Of String)
            ' Columns are written in the data table's order. Each value gets its own @pN
            ' parameter, converted by ColumnValue.
            For Each data_column As DataColumn In data_row.Table.Columns
                ' Null columns are left out, so the table's defaults apply.
                If data_row(data_column) Is DBNull.Value Then Continue For
                column_list.Add(QuoteName(data_column.ColumnName))
                value_list.Add(AddParameter(sql_command, ColumnValue(def_table, data_column.ColumnName, data_row(data_column))))
            Next
            ' Only the non-null columns appear, so columns not given take the table's defaults.
            sql_command.CommandText = "INSERT INTO " & QuoteName(table_name) & " (" & String.Join(", ", column_list) & ") VALUES (" & String.Join(", ", value_list) & ")"
            sql_command.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Makes a value for an empty dynamic key column. The definition's datatype decides between a
    ''' sequence number and a UUID.
    ''' </summary>
    Private Function NewKeyValue(ByVal sql_connection As SqlConnection, ByVal sql_transaction As SqlTransaction, ByVal data_table As DataTable, ByVal def_table As DataTable, ByVal def_row As DataRow, ByVal data_row As DataRow) As Object
        Dim column_name As String = CStr(def_row("col_name"))
        Dim data_type As String = ""
        If def_table.Columns.Contains("datatype") Then data_type = CStr(def_row("datatype") & "").ToLower
        ' A missing or blank datatype falls to Case Else and gives a UUID.
        Select Case data_type
            Case "int", "integer", "smallint", "bigint", "tinyint", "numeric"
                ' MAX + 1 among the rows sharing this row's other key columns.
                Dim other_keys As New List(Of Object())
                For Each key_row As DataRow In def_table.Rows
                    Dim key_name As String = CStr(key_row("col_name"))
                    If IsFlag(key_row, "key") AndAlso key_name <> column_name AndAlso data_table.Columns.Contains(key_name) AndAlso Not IsEmpty(data_row(key_name)) Then
                        other_keys.Add(New Object() {key_name, data_row(key_name)})
                    End If
                Next
                ' The array has at least one row, even when there are no other keys.
                ' other_keys.Count then passes 0 as key_count, so the unfilled row is never read.
                Dim key_values(Math.Max(other_keys.Count - 1, 0), 1) As Object
                For idx As Integer = 0 To other_keys.Count - 1
                    key_values(idx, 0) = other_keys(idx)(0)
                    key_values(idx, 1) = other_keys(idx)(1)
                Next
                ' For example, keys (asset_UUID, seq) with seq dynamic and asset_UUID = X:
                ' existing seq 1 and 2 for X give 3. Other assets' rows are not counted.
                Return GetNextSequentialKey(sql_connection, key_values, DbTableName(def_table.DataSet, data_table), column_name, other_keys.Count, sql_transaction, Nothing)
            Case Else
                ' The UUID is returned as text, and the text is what goes into the row and the
                ' returned keys.
                Return GetUUIDAsString()
        End Select
    End Function

    ''' <summary>
    ''' The database table a data table is written to: the definition's table_name (for data
    ''' tables named after their template query, e.g. q_belmemex_sg_tmp -> segment), else its own name.
    ''' </summary>
    Private Shared Function DbTableName(ByVal def_dataset As DataSet, ByVal data_table As DataTable) As String
        Dim def_table As DataTable = Nothing
        If def_dataset IsNot Nothing Then def_table = def_dataset.Tables(data_table.TableName)
        If def_table IsNot Nothing AndAlso def_table.Columns.Contains("table_name") Then
            For Each def_row As DataRow In def_table.Rows
                ' The first definition row with a non-blank table_name decides, so one row
                ' carrying it is enough.
                If Trim(def_row("table_name") & "") <> "" Then Return Trim(def_row("table_name") & "")
            Next
        End If
        Return data_table.TableName
    End Function

    ''' <summary>
    ''' Blob columns reach the server as Base64 text (the request XML carries no schema): a column
    ''' the definition types as image/varbinary/binary is written as the decoded bytes.
    ''' </summary>
    Private Shared Function ColumnValue(ByVal def_table As DataTable, ByVal column_name As String, ByVal value As Object) As Object
        ' Only string values are decoded. Byte arrays and other types already given pass through
        ' unchanged.
        If def_table Is Nothing OrElse Not TypeOf value Is String OrElse Not def_table.Columns.Contains("datatype") Then Return value
        For Each def_row As DataRow In def_table.Rows
            If String.Compare(CStr(def_row("col_name")), column_name, True) <> 0 Then Continue For
            Select Case CStr(def_row("datatype") & "").ToLower
                Case "image", "varbinary", "binary"
                    ' Text that is not valid Base64 throws FormatException, which rolls back the
                    ' surrounding transaction.
                    Return Convert.FromBase64String(CStr(value))
            End Select
        Next
        Return value
    End Function

    ''' <summary>
    ''' A key of the same name, ignoring case, is returned, and the earliest one added wins.
    ''' </summary>
    Private Shared Function FindKey(ByVal new_keys As List(Of KeyValuePair(Of String, Object)), ByVal column_name As String) As Object
        For Each new_key As KeyValuePair(Of String, Object) In new_keys
            If String.Compare(new_key.Key, column_name, True) = 0 Then Return new_key.Value
        Next
        ' With no key of that name, the first key created in this InsertDS call is used.
        Return new_keys(0).Value
    End Function

    ''' <summary>
    ''' Fills the three columns only where the row has them and they are empty. A non-empty value
    ''' given by the caller is kept.
    ''' </summary>
    Private Shared Sub StampDefaults(ByVal data_row As DataRow, ByVal ent_id As String, ByVal site_id As String, ByVal r_stat_type_code As String)
        Dim defaults As String(,) = {{"enterprise_id", ent_id}, {"site_id", site_id}, {"rstat_type_code", r_stat_type_code}}
        For idx As Integer = 0 To defaults.GetUpperBound(0)
            ' A blank default is skipped, so an empty ent_id or site_id leaves the row's cell
            ' untouched.
            If Trim(defaults(idx, 1) & "") = "" Then Continue For
            If data_row.Table.Columns.Contains(defaults(idx, 0)) AndAlso IsEmpty(data_row(defaults(idx, 0))) Then
                data_row(defaults(idx, 0)) = defaults(idx, 1)
            End If
        Next
    End Sub

    Private Shared Sub SetEmptyColumn(ByVal data_dataset As DataSet, ByVal column_name As String, ByVal value As String)
        ' An empty value would only rewrite empty cells with emptiness, so nothing is done.
        If Trim(value & "") = "" Then Exit Sub
        For Each data_table As DataTable In data_dataset.Tables
            If Not data_table.Columns.Contains(column_name) Then Continue For
            For Each data_row As DataRow In data_table.Rows
                If data_row.RowState <> DataRowState.Deleted AndAlso IsEmpty(data_row(column_name)) Then data_row(column_name) = value
            Next
        Next
    End Sub

    Private Shared Function FlaggedColumns(ByVal def_dataset As DataSet, ByVal data_table As DataTable, ByVal flag_name As String) As List(Of String)
        Dim column_names As New List(Of String)
        ' A table with no definition gives an empty list, which UpdateDS and DeleteDS turn into an
        ' exception.
        Dim def_table As DataTable = def_dataset.Tables(data_table.TableName)
        If def_table Is Nothing Then Return column_names
        For Each def_row As DataRow In def_table.Rows
            If IsFlag(def_row, flag_name) AndAlso data_table.Columns.Contains(CStr(def_row("col_name"))) Then column_names.Add(CStr(def_row("col_name")))
        Next
        Return column_names
    End Function

    Private Shared Function KeyCondition(ByVal sql_command As SqlCommand, ByVal data_row As DataRow, ByVal key_columns As List(Of String)) As String
        Dim conditions As New List(Of String)
        For Each key_column As String In key_columns
            ' "= NULL" never matches in SQL, so null keys are compared with IS NULL instead.
            If data_row(key_column) Is DBNull.Value Then
                conditions.Add(QuoteName(key_column) & " IS NULL")
            Else
                conditions.Add(QuoteName(key_column) & " = " & AddParameter(sql_command, data_row(key_column)))
            End If
        Next
        Return String.Join(" AND ", conditions)
    End Function

    Private Shared Function IsFlag(ByVal def_row As DataRow, ByVal flag_name As String) As Boolean
        If Not def_row.Table.Columns.Contains(flag_name) Then Return False
        ' The flag is set only by the text "true" in any case. A missing column, null or any other
        ' text counts as not set.
        Return CStr(def_row(flag_name) & "").Trim.ToLower = "true"
    End Function

    Private Shared Function IsEmpty(ByVal value As Object) As Boolean
        ' Whitespace-only strings count as empty, but 0 and other non-string values do not.
        Return value Is Nothing OrElse value Is DBNull.Value OrElse (TypeOf value Is String AndAlso CStr(value).Trim = "")
    End Function

    Private Shared Function AddParameter(ByVal sql_command As SqlCommand, ByVal value As Object) As String
        ' Names follow the command's current parameter count (@p0, @p1, …), so several helpers can
        ' add to one command without clashing.
        Dim parameter_name As String = "@p" & sql_command.Parameters.Count
        ' Nothing is sent as DBNull, because a parameter whose value is Nothing would not be sent
        ' at all.
        sql_command.Parameters.AddWithValue(parameter_name, If(value, DBNull.Value))
        Return parameter_name
    End Function

    ''' <summary>
    ''' Brackets each part of a (possibly dotted) name and doubles any "]".
    ''' </summary>
    Private Shared Function QuoteName(ByVal name As String) As String
        ' Each dotted part is bracketed separately, so "dbo.asset" becomes "[dbo].[asset]".
        Dim parts() As String = Trim(name & "").Split("."c)
        For idx As Integer = 0 To parts.Length - 1
            ' Existing outer brackets are trimmed before wrapping, so "[asset]" stays "[asset]".
            ' An inner "]" is doubled, so "a]b" becomes "[a]]b]".
            parts(idx) = "[" & parts(idx).Trim("["c, "]"c).Replace("]", "]]") & "]"
        Next
        Return String.Join(".", parts)
    End Function

    ''' <summary>
    ''' Quotes a value for SQL text, doubling single quotes: a'b becomes 'a''b', and null becomes
    ''' ''.
    ''' </summary>
    Private Shared Function Literal(ByVal value As Object) As String
        Return "'" & CStr(value & "").Replace("'", "''") & "'"
    End Function

    ''' <summary>
    ''' The number is parsed and written back in invariant form, so "2.50" goes into the SQL as 2.5.
    ''' Text that is not a number throws.
    ''' </summary>
    Private Shared Function NumberLiteral(ByVal value As Object) As String
        Return Double.Parse(CStr(value), Globalization.CultureInfo.InvariantCulture).ToString(Globalization.CultureInfo.InvariantCulture)
    End Function

    Private Shared Function CheckedOperator(ByVal value As Object) As String
        Dim comparison As String = Trim(value & "")
        Select Case comparison
            ' Only these seven comparison operators can reach the SQL text.
            Case "=", "<", ">", "<=", ">=", "<>", "!="
                Return comparison
            Case Else
                Throw New ArgumentException("Invalid comparison operator: " & comparison)
        End Select
    End Function

    Private Shared Function LiteralList(ByVal param_table As DataTable, ByVal column_name As String, ByVal other_column_name As String) As String
        ' Starts at column 0, so a table with neither of the named columns is read from its first
        ' column.
        Dim column_index As Integer = 0
        If param_table.Columns.Contains(column_name) Then
            column_index = param_table.Columns(column_name).Ordinal
        ElseIf other_column_name IsNot Nothing AndAlso param_table.Columns.Contains(other_column_name) Then
            column_index = param_table.Columns(other_column_name).Ordinal
        End If
        Dim values As New List(Of String)
        For Each param_row As DataRow In param_table.Rows
            values.Add(Literal(param_row(column_index)))
        Next
        ' An empty list becomes IN (NULL), which matches no row, instead of the invalid "IN ()".
        If values.Count = 0 Then Return "NULL"
        Return String.Join(", ", values)
    End Function

#End Region

End Class
End Namespace

Option Strict Off
Option Explicit On
Imports System.Data.SqlClient

Namespace PDL
Partial Public Class clsDBEACQrys

    ''' <summary>
    ''' Doubles each single quote so the value stays inside one T-SQL string literal, e.g. O'Brien
    ''' becomes O''Brien. A null value becomes an empty string.
    ''' </summary>
    Private Shared Function EacQryLiteralText(ByVal value As Object) As String
        Return Convert.ToString(value).Replace("'", "''")
    End Function

    ''' <summary>
    ''' Trims the name, wraps it in brackets and doubles any closing bracket, e.g. "a]b" becomes
    ''' "[a]]b]".
    ''' </summary>
    Private Shared Function EacQryColumnName(ByVal name As Object) As String
        Return "[" & Convert.ToString(name).Trim().Replace("]", "]]") & "]"
    End Function


    Public Function q_belmemex_eam_configuration_history(ByVal sql_connection As SqlConnection, _
                                                            ByVal sql_parameters(,) As Object, _
                                                            ByVal return_columns(,) As Object, _
                                                            Optional ByVal return_dataset As DataSet = Nothing) As Integer
        ' purpose: build and run query to return data from eam_configuration_history

        '  input values
        ' return columns is an array// we build this to tell us what should be in the answer set.
        ' the assumption is that the return_columns array comes from the data repository. We use the array
        ' to build a select statement and then send back what was asked for.
        'sql_connection is a Sql server connection already assigned to the database.
        'sql_parameters is an array of column names and values that tell us what the caller wants to get back for data. 
        'The assumption is that sql_parameters(0) is column name and (1) is the search value
        '   output values
        'return_dataset in an ADO dataset to be used to return a datset if requested. 

        Dim sql_query As String
        Dim where_clause As String = ""
        Dim return_column_name As String = ""
        Dim get_latest As Boolean = False
        Dim inner_sql As String = ""
        Dim i As Integer
        Dim structure_only As Boolean = False
        Dim count_only As Boolean = False
        Dim cmd As New SqlCommand
        Dim da As New SqlDataAdapter

        ' Each row of the first dimension is one pair: column 0 holds the key and column 1 holds
        ' the value.
        For i = 0 To UBound(sql_parameters, 1)

            ' A row with a blank value adds no filter and sets no flag.
            If sql_parameters(i, 1) <> "" Then
                ' Keys match without regard to case or trailing spaces.
                Select Case UCase(RTrim(sql_parameters(i, 0)))
                    Case "COUNT_ONLY"
                        If sql_parameters(i, 1) = 1 Then
                            count_only = True
                        End If
                    Case "STRUCTURE_ONLY"
                        If sql_parameters(i, 1) = 1 Then
                            structure_only = True
                            ' A condition that is never true returns the columns with no rows.
                            where_clause = where_clause & "1=2 and "
                        End If
                    Case "GET_LATEST"
                        If sql_parameters(i, 1) = 1 Then
                            get_latest = True
                        End If

                    Case "EAC_UUID"
                        ' This condition is on the left-joined eam_on_eac table, so it drops
                        ' history rows that have no eam_on_eac match.
                        where_clause = where_clause & "eam_on_eac.eac_UUID='" & EacQryLiteralText(sql_parameters(i, 1)) & "' and "
                    Case "SHOW_DATA_VALUE"
                        return_column_name = "data_value"
                    Case "GMT_MIN_DATE"
                        where_clause = where_clause & "eam_configuration_history.date_updated >='" _
                                        & EacQryLiteralText(sql_parameters(i, 1)) & "' and "
                    Case "GMT_MAX_DATE"
                        where_clause = where_clause & "eam_configuration_history.date_updated <='" _
                                        & EacQryLiteralText(sql_parameters(i, 1)) & "' and "
                    Case "EAM_CONFIG_UUID"
                        where_clause = where_clause & "eam_configuration_history.uuid ='" _
                                        & EacQryLiteralText(sql_parameters(i, 1)) & "' and "
                    Case "EAM_UUID"
                        where_clause = where_clause & "eam_configuration_history.eam_uuid='" _
                                        & EacQryLiteralText(sql_parameters(i, 1)) & "' and "
                        ' The same filter narrows the get_latest subquery to this eam. Without it,
                        ' the subquery groups the whole table.
                        inner_sql = "eam_configuration_history.eam_uuid='" & EacQryLiteralText(sql_parameters(i, 1)) & "' "
                    Case Else
                        ' Any other key is taken as a column of eam_configuration_history.
                        where_clause = where_clause & "eam_configuration_history." _
                                & EacQryColumnName(sql_parameters(i, 0)) & " ='" _
                                & EacQryLiteralText(sql_parameters(i, 1)) & "' and "
                End Select
            End If
        Next i

        'build sql statement
        'one thing to notes is that we need different selects for different situations.
        sql_query = "Select "
        ' The flags are read after the loop, so their order in the array does not matter.
        ' structure_only wins over count_only.
        If structure_only Then
            sql_query = sql_query & " eam_configuration_history.*" & " "
        ElseIf count_only Then
            sql_query = sql_query & " count(*) " & " "
        Else
            sql_query = sql_query & _clsDBGlobs.BuildSelectColumns(return_columns, return_column_name)

        End If


        sql_query = sql_query & " from eam_configuration_history "
        If get_latest Then
            ' Picks the newest gmt_last_updated for each eam/segment pair. Joining back on that
            ' timestamp keeps only those rows, and a tie returns every tied row. Date filters
            ' apply afterwards, so they never pick an older entry.
            sql_query = sql_query & " inner join ( select eam_configuration_history.eam_uuid,eam_configuration_history.segment_uuid, max(eam_configuration_history.gmt_last_updated) as gmt_updated" _
                & " from eam_configuration_history" _
                & " right join eam_on_segment" _
                & " on eam_on_segment.eam_UUID=eam_configuration_history.eam_UUID" _
                & " and eam_on_segment.segment_UUID=eam_configuration_history.segment_uuid "

            If inner_sql <> "" Then
                sql_query = sql_query & " where " & inner_sql
            End If
            sql_query = sql_query & " group by eam_configuration_history.eam_uuid, eam_configuration_history.segment_uuid ) t on t.gmt_updated=eam_configuration_history.gmt_last_updated" _
                & " and t.eam_uuid=eam_configuration_history.eam_uuid" _
                & " and t.segment_uuid=eam_configuration_history.segment_uuid "
        End If
        'the left join below lets someone look from anyting, and the eac uuid may not be in the eam on eac table., but we need to see all records
        sql_query = sql_query & " left join eam_on_eac on eam_on_eac.eam_UUID=eam_configuration_history.eam_uuid "

        ' Each condition ends with "and ", which has to be cut before the clause is used.
        If where_clause <> "" Then
            sql_query = sql_query & " where " & ClsUtil.removeLastAndORInString(where_clause)
        End If
        ' The count returns before ORDER BY is added, because ordering by plain columns is invalid
        ' next to count(*).
        If count_only Then
            Return _clsDBGlobs.GetCountOnly(sql_connection, sql_query, False, 0)
        Else
            sql_query = sql_query & " order by eam_uuid,segment_uuid,gmt_last_updated desc "

            'open connection. The connection is passed to this sub
            cmd.CommandText = sql_query
            ' The caller owns the connection. Fill opens and closes it only if it was closed.
            cmd.Connection = sql_connection
            da.SelectCommand = cmd
            ' return_dataset must be supplied unless counting. Fill adds rows to an existing table
            ' of this name.
            da.Fill(return_dataset, "q_belmemex_eam_configuration_history")

            ' This counts the whole named table, so rows already in it are included.
            Return return_dataset.Tables("q_belmemex_eam_configuration_history").Rows.Count
        End If

    End Function
End Class
End Namespace

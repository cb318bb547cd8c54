' Queries the belmemex_ms_templates table and fills the results into a DataSet table named
' q_belmemex_ms_tmp. Each function turns a two-column array of column names and values into a
' parameterized where clause joined with and. The special names COUNT_ONLY and STRUCTURE_ONLY
' switch to a count query or to a result with columns but no rows. The select list comes from
' clsDBGlobals.BuildSelectColumns. Both functions run the same steps, and each returns either the
' count or the number of rows in the filled table.
Imports System.Data.SqlClient
Namespace PDL
Public Class clsDBReportQrys
    ''' <summary>
    ''' Created in the constructor and used only to build the select column list.
    ''' </summary>
    Dim _clsDBGlobs As clsDBGlobals
    Sub New()
        _clsDBGlobs = New clsDBGlobals
    End Sub
    ''' <summary>
    ''' In sql_parameters, column 0 of each row holds a column name or flag name and column 1 holds
    ''' its value; return_columns is passed unchanged to BuildSelectColumns.
    ''' </summary>
    Public Function q_belmemex_ms_tmp(ByVal sql_connection As SqlConnection,
         ByVal sql_parameters(,) As Object,
         ByVal return_columns(,) As Object,
         Optional ByVal return_dataset As DataSet = Nothing) As Integer

        Dim sqlcmd As New SqlCommand
        Dim sql_statement As String
        Dim sql_where_clause As String = ""
        Dim i_sql_param As Integer
        Dim count_only As Boolean = False
        Dim structure_only As Boolean = False

        For i_sql_param = 0 To UBound(sql_parameters, 1)
            Select Case True
                ' Rows with an empty value are skipped, so they add no filter and do not set
                ' either flag.
                Case sql_parameters(i_sql_param, 1) = ""
                    ' Do Nothing
                Case UCase(RTrim(sql_parameters(i_sql_param, 0))) = "COUNT_ONLY"
                    ' The flag is set only when the value equals 1; any other non-empty value
                    ' leaves it off.
                    If sql_parameters(i_sql_param, 1) = 1 Then
                        count_only = True
                    End If
                Case UCase(RTrim(sql_parameters(i_sql_param, 0))) = "STRUCTURE_ONLY"
                    If sql_parameters(i_sql_param, 1) = 1 Then
                        structure_only = True
                    End If
                Case Else
                    ' Parameter names follow the row index, so skipped rows leave gaps: rows
                    ' (id,"5"), (COUNT_ONLY,1), (kind,"A") give "belmemex_ms_templates.id =@p0 and
                    ' belmemex_ms_templates.kind =@p2 and ", with count_only set.
                    sql_where_clause = sql_where_clause & "belmemex_ms_templates." & sql_parameters(i_sql_param, 0) &
                        " =@p" & i_sql_param & " and "
                    ' Each filter value is bound as a string, while the column name goes into the
                    ' SQL text as given.
                    sqlcmd.Parameters.AddWithValue("@p" & i_sql_param, CStr(sql_parameters(i_sql_param, 1)))
            End Select
        Next

        ' COUNT_ONLY wins over STRUCTURE_ONLY. The count query applies the same filters, so it counts
        ' only the matching rows.
        If count_only Then
            sql_statement = "Select count(*) FROM belmemex_ms_templates "
            If sql_where_clause <> "" Then
                ' The built clause always ends in " and ", so it is passed through
                ' ClsUtil.removeLastAndORInString before being appended.
                sql_statement = sql_statement & " where " & ClsUtil.removeLastAndORInString(sql_where_clause)
            End If
        Else
            sql_statement = "Select " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM belmemex_ms_templates "
            If structure_only Then
                ' The always-false condition returns no rows and ignores every filter, but Fill
                ' still creates the table with the selected columns.
                sql_statement = sql_statement & " where 1=2 "
            Else
                If sql_where_clause <> "" Then
                    sql_statement = sql_statement & " where " & ClsUtil.removeLastAndORInString(sql_where_clause)
                End If
            End If
        End If
        sqlcmd.CommandText = sql_statement
        sqlcmd.Connection = sql_connection

        ' return_dataset is passed ByVal, so a data set created here is not seen by the caller;
        ' only the returned integer reaches them.
        If return_dataset Is Nothing Then
            return_dataset = New DataSet
        End If

        Dim sdAdapt As New SqlDataAdapter()
        sdAdapt.SelectCommand = sqlcmd
        ' Fill adds rows to an existing q_belmemex_ms_tmp table in the supplied data set, so earlier
        ' rows stay and are counted below.
        sdAdapt.Fill(return_dataset, "q_belmemex_ms_tmp")

        If count_only Then
            ' Reads the first cell of the first row, which holds the count when the table had no
            ' rows before this call.
            Return CInt(return_dataset.Tables("q_belmemex_ms_tmp").Rows(0).Item(0))
        Else
            ' Counts every row in the table, so a STRUCTURE_ONLY query on a new data set returns
            ' 0.
            Return return_dataset.Tables("q_belmemex_ms_tmp").Rows.Count
        End If

    End Function
    ''' <summary>
    ''' Builds the same query as q_belmemex_ms_tmp and fills the same table name.
    ''' </summary>
    Public Function q_belmemex_ms_tmp_no_data(ByVal sql_connection As SqlConnection,
        ByVal sql_parameters(,) As Object,
        ByVal return_columns(,) As Object,
        Optional ByVal return_dataset As DataSet = Nothing) As Integer

        Dim sqlcmd As New SqlCommand
        Dim sql_statement As String
        Dim sql_where_clause As String = ""
        Dim i_sql_param As Integer
        Dim count_only As Boolean = False
        Dim structure_only As Boolean = False

        ' Same parsing rules as q_belmemex_ms_tmp: empty values are skipped, the flags need the
        ' value 1, and other names become filters numbered by row index.
        For i_sql_param = 0 To UBound(sql_parameters, 1)
            Select Case True
                Case sql_parameters(i_sql_param, 1) = ""
                    ' Do Nothing
                Case UCase(RTrim(sql_parameters(i_sql_param, 0))) = "COUNT_ONLY"
                    If sql_parameters(i_sql_param, 1) = 1 Then
                        count_only = True
                    End If
                Case UCase(RTrim(sql_parameters(i_sql_param, 0))) = "STRUCTURE_ONLY"
                    If sql_parameters(i_sql_param, 1) = 1 Then
                        structure_only = True
                    End If
                Case Else
                    sql_where_clause = sql_where_clause & "belmemex_ms_templates." & sql_parameters(i_sql_param, 0) &
                        " =@p" & i_sql_param & " and "
                    sqlcmd.Parameters.AddWithValue("@p" & i_sql_param, CStr(sql_parameters(i_sql_param, 1)))
            End Select
        Next

        If count_only Then
            sql_statement = "Select count(*) FROM belmemex_ms_templates "
            If sql_where_clause <> "" Then
                sql_statement = sql_statement & " where " & ClsUtil.removeLastAndORInString(sql_where_clause)
            End If
        Else
            sql_statement = "Select " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM belmemex_ms_templates "
            If structure_only Then
                sql_statement = sql_statement & " where 1=2 "
            Else
                If sql_where_clause <> "" Then
                    sql_statement = sql_statement & " where " & ClsUtil.removeLastAndORInString(sql_where_clause)
                End If
            End If
        End If
        sqlcmd.CommandText = sql_statement
        sqlcmd.Connection = sql_connection

        If return_dataset Is Nothing Then
            return_dataset = New DataSet
        End If

        Dim sdAdapt As New SqlDataAdapter()
        sdAdapt.SelectCommand = sqlcmd
        ' Writes to the q_belmemex_ms_tmp table name, so calling both functions on one data set
        ' adds rows to a single table.
        sdAdapt.Fill(return_dataset, "q_belmemex_ms_tmp")

        If count_only Then
            Return CInt(return_dataset.Tables("q_belmemex_ms_tmp").Rows(0).Item(0))
        Else
            Return return_dataset.Tables("q_belmemex_ms_tmp").Rows.Count
        End If

    End Function

End Class
End Namespace

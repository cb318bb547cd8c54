' Runs SELECT queries against four mobile tables (mobile_push_info, mobile_session_tokens,
' mobile_fcm_tokens, mobile_api_keys), and each public method turns a two-column array of
' name/value pairs into a WHERE clause that ANDs equality tests together. The reserved names
' COUNT_ONLY and STRUCTURE_ONLY change what the query returns. COUNT_ONLY hands a count(*) query
' to the shared clsDBGlobals helper. STRUCTURE_ONLY adds a condition that is never true, so only
' the columns come back. In every other case the select list comes from BuildSelectColumns, the
' rows fill a named table in the caller's DataSet, and the method returns that table's row count.
Imports System.Data.SqlClient

Namespace PDL
Public Class clsDBMobileQrys


    ''' <summary>
    ''' One helper instance is shared by all four methods to build select lists and run count
    ''' queries.
    ''' </summary>
    Private _clsDBGlobs As New clsDBGlobals

    ''' <summary>
    ''' CStr followed by RTrim drops trailing blanks, and SqlCommandBuilder.QuoteIdentifier then
    ''' wraps the name in SQL Server brackets, so "agent_uuid " becomes [agent_uuid].
    ''' </summary>
    Private Shared Function QuoteColumnName(ByVal column_name As Object) As String
        Using builder As New SqlCommandBuilder()
            Return builder.QuoteIdentifier(RTrim(CStr(column_name)))
        End Using
    End Function

#Region "Table: mobile_push_info"
    ''' <summary>
    ''' Column 0 of sql_parameters holds the names and column 1 the values. In this method the flags
    ''' are checked before the empty-value test, and the normal query joins BelmeMex_agent.
    ''' </summary>
    Public Function q_belmemex_mobile_push_info(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer

        Dim sql_query, sql_where As String
        sql_where = ""

        Dim prm, cnt, tst As Integer
        Dim sql_command As New SqlClient.SqlCommand
        Dim sql_data_adapter As New SqlClient.SqlDataAdapter
        Dim countonly, structureonly As Boolean
        countonly = False
        structureonly = False
        ' The upper bound of the first dimension is the last pair index; an array with one pair
        ' gives 0, so the loop runs once.
        tst = UBound(sql_parameters, 1)
        For prm = 0 To tst
            Dim wparm As String
            ' Flag names match regardless of letter case and trailing blanks.
            wparm = UCase(RTrim(sql_parameters(prm, 0)))
            Select Case wparm
                Case "COUNT_ONLY"
                    ' A flag pair never becomes a filter: Continue For skips it whatever its
                    ' value, and only a value equal to 1 sets the flag.
                    If sql_parameters(prm, 1) = 1 Then countonly = True
                    Continue For
                Case "STRUCTURE_ONLY"
                    If sql_parameters(prm, 1) = 1 Then structureonly = True
                    Continue For

                Case Else
            End Select

            ' Pairs with an empty value add no filter. For example, ("status", "A'B") adds
            ' mobile_push_info.[status] ='A''B' and , with the quote doubled inside the literal.
            If CStr(sql_parameters(prm, 1)) <> "" Then
                sql_where = sql_where & "mobile_push_info." & QuoteColumnName(sql_parameters(prm, 0)) & " ='" & Replace(CStr(sql_parameters(prm, 1)), "'", "''") & "' and "
            End If
        Next

        ' When STRUCTURE_ONLY is set, the filters and the agent join are dropped and all
        ' mobile_push_info columns are selected; 1 = 2 makes the result empty.
        If structureonly Then
            sql_query = "SELECT * FROM mobile_push_info where 1 = 2 "
        Else

            If countonly Then
                sql_query = "SELECT count(*) "
            Else
                sql_query = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns, "")
            End If


            ' With a LEFT JOIN, push rows that have no matching agent are still returned, and
            ' their agent columns are NULL. Filter columns carry the mobile_push_info prefix so
            ' they point at that table.
            sql_query = sql_query & " FROM mobile_push_info LEFT JOIN BelmeMex_agent ON  mobile_push_info.agent_uuid = BelmeMex_agent.agent_uuid "

            If sql_where <> "" Then
                ' sql_where always ends in "and ", and this whole string is passed to
                ' ClsUtil.removeLastAndORInString.
                sql_query = sql_query & " where " & ClsUtil.removeLastAndORInString(sql_where)
            End If
        End If

        If countonly = True Then
            ' The count path returns before the DataSet is used, so return_dataset may be left as
            ' Nothing here.
            Return _clsDBGlobs.GetCountOnly(sql_connection, sql_query, False, 0L)
        End If
        sql_command.CommandText = sql_query
        sql_command.Connection = sql_connection
        sql_data_adapter.SelectCommand = sql_command

        ' Any call that is not count-only needs a non-null DataSet. If a table with this name
        ' already exists, Fill adds rows to it, so the count below can include rows that were
        ' already there.
        sql_data_adapter.Fill(return_dataset, "q_belmemex_mobile_push_info")

        cnt = return_dataset.Tables("q_belmemex_mobile_push_info").Rows.Count

        Return cnt


    End Function
#End Region

#Region "Mobile Session Tokens"
    ''' <summary>
    ''' Unlike the push-info method, the empty-value test runs first, so a flag pair with an empty
    ''' value is ignored. COUNT_ONLY and STRUCTURE_ONLY can also combine here.
    ''' </summary>
    Public Function q_belmemex_mobile_session_tokens(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer

        Dim sql_query, sql_where As String
        sql_where = ""
        Dim prm, cnt As Integer
        Dim count_only, structure_only As Boolean
        count_only = False
        structure_only = False

        Dim sql_command As New SqlClient.SqlCommand
        Dim sql_data_adapter As New SqlClient.SqlDataAdapter

        ' GetUpperBound(0) gives the same last index as UBound(array, 1).
        For prm = 0 To sql_parameters.GetUpperBound(0)
            If CStr(sql_parameters(prm, 1)) <> "" Then
                Dim wparm As String
                wparm = UCase(RTrim(sql_parameters(prm, 0)))
                Select Case wparm
                    Case "COUNT_ONLY"
                        If sql_parameters(prm, 1) = 1 Then count_only = True
                        Continue For
                    Case "STRUCTURE_ONLY"
                        If sql_parameters(prm, 1) = 1 Then structure_only = True
                        Continue For

                    Case Else

                End Select

                sql_where = sql_where & "mobile_session_tokens." & QuoteColumnName(sql_parameters(prm, 0)) & " ='" & Replace(CStr(sql_parameters(prm, 1)), "'", "''") & "' and "
            End If
        Next

        ' COUNT_ONLY replaces only the select list, and the filters are still appended. For
        ' example, ("agent_uuid", "X") produces Select count(*) from mobile_session_tokens where
        ' mobile_session_tokens.[agent_uuid] ='X' and , which then goes through ClsUtil.
        If count_only Then
            sql_query = "Select count(*) from mobile_session_tokens"
        Else
            sql_query = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM mobile_session_tokens"
        End If

        ' STRUCTURE_ONLY discards every filter. Together with COUNT_ONLY it produces a count query
        ' with where 1=2.
        If structure_only Then
            sql_query = sql_query & " where 1=2 "
        Else
            If sql_where <> "" Then sql_query = sql_query & " where " & ClsUtil.removeLastAndORInString(sql_where)
        End If

        If count_only = True Then
            ' The count comes back from GetCountOnly, and no table is filled.
            Return _clsDBGlobs.GetCountOnly(sql_connection, sql_query, False, 0L)
        End If
        sql_command.CommandText = sql_query
        sql_command.Connection = sql_connection
        sql_data_adapter.SelectCommand = sql_command
        sql_data_adapter.Fill(return_dataset, "mobile_session_tokens") ' table name that you want to refer to the filled table in code
        ' The count comes from the table filled above, looked up by name.
        cnt = return_dataset.Tables("mobile_session_tokens").Rows.Count

        Return cnt

    End Function
#End Region

#Region "Mobile Fcm Tokens"
    ''' <summary>
    ''' Same rules as q_belmemex_mobile_session_tokens, applied to mobile_fcm_tokens.
    ''' </summary>
    Public Function q_belmemex_mobile_fcm_tokens(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer

        Dim sql_query, sql_where As String
        sql_where = ""
        Dim prm, cnt As Integer
        Dim count_only, structure_only As Boolean
        count_only = False
        structure_only = False

        Dim sql_command As New SqlClient.SqlCommand
        Dim sql_data_adapter As New SqlClient.SqlDataAdapter

        For prm = 0 To sql_parameters.GetUpperBound(0)
            If CStr(sql_parameters(prm, 1)) <> "" Then
                Dim wparm As String
                wparm = UCase(RTrim(sql_parameters(prm, 0)))
                Select Case wparm
                    Case "COUNT_ONLY"
                        If sql_parameters(prm, 1) = 1 Then count_only = True
                        Continue For
                    Case "STRUCTURE_ONLY"
                        If sql_parameters(prm, 1) = 1 Then structure_only = True
                        Continue For

                    Case Else

                End Select

                ' Filters are prefixed with mobile_fcm_tokens and quoted in the same way as in the
                ' session-token method.
                sql_where = sql_where & "mobile_fcm_tokens." & QuoteColumnName(sql_parameters(prm, 0)) & " ='" & Replace(CStr(sql_parameters(prm, 1)), "'", "''") & "' and "
            End If
        Next

        If count_only Then
            sql_query = "Select count(*) from mobile_fcm_tokens"
        Else
            sql_query = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM mobile_fcm_tokens"
        End If

        If structure_only Then
            sql_query = sql_query & " where 1=2 "
        Else
            If sql_where <> "" Then sql_query = sql_query & " where " & ClsUtil.removeLastAndORInString(sql_where)
        End If

        If count_only = True Then
            Return _clsDBGlobs.GetCountOnly(sql_connection, sql_query, False, 0L)
        End If
        sql_command.CommandText = sql_query
        sql_command.Connection = sql_connection
        sql_data_adapter.SelectCommand = sql_command
        ' This call needs a non-null DataSet, and the filled table is named after the source
        ' table.
        sql_data_adapter.Fill(return_dataset, "mobile_fcm_tokens") ' table name that you want to refer to the filled table in code
        cnt = return_dataset.Tables("mobile_fcm_tokens").Rows.Count

        Return cnt

    End Function
#End Region

#Region "Mobile Api Keys"
    ''' <summary>
    ''' Same rules as q_belmemex_mobile_session_tokens, applied to mobile_api_keys.
    ''' </summary>
    Public Function q_belmemex_mobile_api_keys(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer

        Dim sql_query, sql_where As String
        sql_where = ""
        Dim prm, cnt As Integer
        Dim count_only, structure_only As Boolean
        count_only = False
        structure_only = False

        Dim sql_command As New SqlClient.SqlCommand
        Dim sql_data_adapter As New SqlClient.SqlDataAdapter

        For prm = 0 To sql_parameters.GetUpperBound(0)
            If CStr(sql_parameters(prm, 1)) <> "" Then
                Dim wparm As String
                wparm = UCase(RTrim(sql_parameters(prm, 0)))
                Select Case wparm
                    Case "COUNT_ONLY"
                        If sql_parameters(prm, 1) = 1 Then count_only = True
                        Continue For
                    Case "STRUCTURE_ONLY"
                        If sql_parameters(prm, 1) = 1 Then structure_only = True
                        Continue For

                    Case Else

                End Select

                ' Each non-flag pair with a value adds one quoted equality test on
                ' mobile_api_keys.
                sql_where = sql_where & "mobile_api_keys." & QuoteColumnName(sql_parameters(prm, 0)) & " ='" & Replace(CStr(sql_parameters(prm, 1)), "'", "''") & "' and "
            End If
        Next

        If count_only Then
            sql_query = "Select count(*) from mobile_api_keys"
        Else
            sql_query = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM mobile_api_keys"
        End If

        If structure_only Then
            sql_query = sql_query & " where 1=2 "
        Else
            If sql_where <> "" Then sql_query = sql_query & " where " & ClsUtil.removeLastAndORInString(sql_where)
        End If

        If count_only = True Then
            Return _clsDBGlobs.GetCountOnly(sql_connection, sql_query, False, 0L)
        End If
        sql_command.CommandText = sql_query
        sql_command.Connection = sql_connection
        sql_data_adapter.SelectCommand = sql_command
        ' The filled table is named mobile_api_keys, and the row count below reads that same
        ' table.
        sql_data_adapter.Fill(return_dataset, "mobile_api_keys") ' table name that you want to refer to the filled table in code
        cnt = return_dataset.Tables("mobile_api_keys").Rows.Count

        Return cnt

    End Function
#End Region

End Class
End Namespace

' Builds SELECT statements over the agent, group, site, role and rights tables, runs them on the
' caller's connection, and fills the caller's DataSet with the result under a table named after
' the query, returning that table's row count. Almost every query takes the same inputs: a
' two-column sql_parameters array of key and value pairs, and a return_columns array that
' clsDBGlobals.BuildSelectColumns turns into the column list. The control keys COUNT_ONLY and
' STRUCTURE_ONLY switch a query to a count through clsDBGlobals.GetCountOnly or to an empty "where
' 1 = 2" result that carries only the columns. Most other keys become "table.[column] = 'value'
' and " filters, built with the private helpers SqlColumn and SqlLiteral, and the joined text goes
' through ClsUtil.removeLastAndORInString after "where". The only shared state is one clsDBGlobals
' instance per object, and each call makes its own command and adapter.
Imports System.Data.SqlClient

Namespace PDL
''' <summary>
''' Each public query follows one pattern: scan sql_parameters, build the statement text, then
''' either count or fill. Although return_dataset is Optional, every path that fills needs a real
''' DataSet, because DataAdapter.Fill and the Tables lookup after it both need one. The count paths
''' return without touching it.
''' </summary>
Public Class clsDBAgentQrys
    ''' <summary>
    ''' One clsDBGlobals per instance, used for the column list, the agent_id check and the counts.
    ''' It is created with the object, so a clsDBAgentQrys needs no setup before its first call.
    ''' </summary>
    Private _clsDBGlobs As New clsDBGlobals

    ''' <summary>
    ''' Turns a value into a T-SQL string literal. Nothing becomes '', and each single quote is
    ''' doubled, so it's becomes 'it''s'. Every value, numbers included, comes out quoted, which
    ''' leaves SQL Server to convert it to the column's type.
    ''' </summary>
    Private Shared Function SqlLiteral(ByVal value As String) As String
        Return "'" & If(value, String.Empty).Replace("'", "''") & "'"
    End Function

    ''' <summary>
    ''' Quotes a column name with SqlCommandBuilder.QuoteIdentifier, which wraps the text in square
    ''' brackets and doubles any ] inside it. A dotted name is quoted part by part after each part
    ''' is trimmed, so ' site_code ' gives [site_code] and 'site.site_code' gives
    ''' [site].[site_code].
    ''' </summary>
    Private Shared Function SqlColumn(ByVal name As String) As String
        ' The builder is used only for QuoteIdentifier, which needs no connection or adapter, and
        ' it is disposed when the Using block ends.
        Using l_builder As New SqlCommandBuilder
            Dim l_parts() As String = If(name, String.Empty).Trim().Split("."c)
            For i As Integer = 0 To l_parts.Length - 1
                l_parts(i) = l_builder.QuoteIdentifier(l_parts(i).Trim())
            Next
            ' Rejoining the parts with dots keeps a table prefix that the caller put in the key.
            Return String.Join(".", l_parts)
        End Using
    End Function

    ''' <summary>
    ''' Reads agent rows together with their site through agent_on_site and site. Every row of
    ''' sql_parameters that has a non-blank value becomes an agent column filter. There is no Select
    ''' Case here, so COUNT_ONLY or STRUCTURE_ONLY would be treated as column names too. The
    ''' caller's DataSet receives table q_belmemex_logon_agent.
    ''' </summary>
    Public Function q_belmemex_logon_agent(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer

        Dim l_sql_execption As String
        Dim l_select_statement As String = ""

        Dim l_sqlCommand As New SqlCommand
        Dim l_sql_data_adaptor As New SqlDataAdapter
        Dim l_counter As Integer

        Try
            ' UBound over dimension 1 gives the last row index, so a one-row array runs once with
            ' l_counter at 0. Column 0 of each row holds the column name and column 1 holds the
            ' value.
            For l_counter = 0 To UBound(sql_parameters, 1)
                If sql_parameters(l_counter, 1) <> "" Then
                    ' Each pair adds an equality with a trailing " and ". For example, site_code
                    ' and '5' give agent.[site_code]='5' and .
                    l_select_statement = l_select_statement & "agent." & SqlColumn(sql_parameters(l_counter, 0)) & "=" & SqlLiteral(sql_parameters(l_counter, 1)) & " and "
                End If
            Next

            Dim strColumns As String
            ' The column list comes from return_columns through clsDBGlobals. Every call in this
            ' class passes an empty second argument.
            strColumns = _clsDBGlobs.BuildSelectColumns(return_columns, "")

            ' agent_on_site is left joined, but the inner join that follows compares
            ' agent_on_site.site_code. A NULL site_code matches nothing, so agents without an
            ' agent_on_site row drop out here as well.
            l_select_statement = "SELECT " & strColumns & " from AGENT left join agent_on_site on agent_on_site.agent_uuid=agent.agent_uuid  INNER JOIN site ON agent_on_site.site_code = site.site_code  where " & ClsUtil.removeLastAndORInString(l_select_statement)

            l_sqlCommand.CommandText = l_select_statement
            l_sqlCommand.Connection = sql_connection
            l_sql_data_adaptor.SelectCommand = l_sqlCommand
            ' startRecord 0 and maxRecords 0 ask Fill for every row, because a maxRecords of 0
            ' means no limit.
            l_sql_data_adaptor.Fill(return_dataset, 0, 0, "q_belmemex_logon_agent")

            ' If the DataSet already has a table of this name, Fill adds to it, so the count also
            ' covers rows left from an earlier call. The same holds for every fill in this class.
            q_belmemex_logon_agent = return_dataset.Tables("q_belmemex_logon_agent").Rows.Count

        Catch ex As Exception
            ' Any failure, including a Nothing dataset or a bad statement, lands here and is
            ' passed on to the caller.
            l_sql_execption = ex.Message
            ' Throw without an operand rethrows the caught exception with its stack trace intact.
            Throw
        End Try

    End Function
    ''' <summary>
    ''' Lists logon rows joined to BelmeMex_agent. Only COUNT_ONLY and STRUCTURE_ONLY are read from
    ''' sql_parameters; every other key is ignored, so this listing has no filters.
    ''' </summary>
    Public Function q_belmemex_logon_agent_list(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer

        ' These two flags choose between a list, a count and an empty column layout.
        Dim l_get_count_only As Boolean = False
        Dim l_structure_only As Boolean = False
        Dim l_where_clause As String
        Dim l_counter As Integer

        Dim l_sqlCommand As New SqlCommand
        Dim l_sql_data_adaptor As New SqlDataAdapter

        For l_counter = 0 To UBound(sql_parameters, 1)

            If sql_parameters(l_counter, 1) <> "" Then
                ' Keys are matched after RTrim and UCase, so "count_only  " matches COUNT_ONLY.
                ' Leading spaces are not removed, so " COUNT_ONLY" does not match.
                Select Case UCase(RTrim(sql_parameters(l_counter, 0)))

                    Case "COUNT_ONLY"
                        ' The comparison is late bound and converts the value to a number, so both
                        ' 1 and "1" set the flag and 0 leaves it off.
                        If sql_parameters(l_counter, 1) = 1 Then
                            l_get_count_only = True
                        End If

                    Case "STRUCTURE_ONLY"
                        If sql_parameters(l_counter, 1) = 1 Then
                            l_structure_only = True
                        End If

                End Select
            End If
        Next

        ' STRUCTURE_ONLY is tested first and wins the statement text. If COUNT_ONLY is also set,
        ' GetCountOnly below receives this structure text.
        If l_structure_only Then
            ' The structure query selects * from BelmeMex_logon_agent alone, whatever
            ' return_columns asks for.
            l_where_clause = "SELECT * FROM BelmeMex_logon_agent where 1 = 2 "
        Else

            If l_get_count_only Then
                l_where_clause = "SELECT count(*) "
            Else
                Dim strColumns As String = _clsDBGlobs.BuildSelectColumns(return_columns, "")
                l_where_clause = "SELECT " & strColumns
            End If
            ' The inner join keeps only logon rows whose agent_uuid has a BelmeMex_agent row.
            l_where_clause = l_where_clause & " FROM BelmeMex_logon_agent INNER JOIN BelmeMex_agent ON " & " BelmeMex_logon_agent.agent_uuid = BelmeMex_agent.agent_uuid "
        End If

        If l_get_count_only Then
            ' The count path never fills return_dataset, so the DataSet may be Nothing when
            ' COUNT_ONLY is set.
            q_belmemex_logon_agent_list = _clsDBGlobs.GetCountOnly(sql_connection, l_where_clause, False, 0) ' Return the count of records.
        Else
            l_sqlCommand.CommandText = l_where_clause
            l_sqlCommand.Connection = sql_connection
            l_sql_data_adaptor.SelectCommand = l_sqlCommand
            l_sql_data_adaptor.Fill(return_dataset, "q_belmemex_logon_agent_list")
            q_belmemex_logon_agent_list = return_dataset.Tables("q_belmemex_logon_agent_list").Rows.Count
        End If
    End Function
    ''' <summary>
    ''' Uses the same join as the logon agent list, with no filters and no control keys.
    ''' sql_parameters is not read, so every joined row is returned under
    ''' q_belmemex_agent_logon_site_list.
    ''' </summary>
    Public Function q_belmemex_agent_logon_site_list(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim l_where_clause As String
        Dim l_sqlCommand As New SqlCommand
        Dim l_sql_data_adaptor As New SqlDataAdapter

        Dim l_Columns As String
        l_Columns = _clsDBGlobs.BuildSelectColumns(return_columns, "")


        l_where_clause = "SELECT " & l_Columns & " FROM BelmeMex_logon_agent  INNER JOIN BelmeMex_agent ON  BelmeMex_logon_agent.agent_uuid = BelmeMex_agent.agent_uuid "
        l_sqlCommand.CommandText = l_where_clause
        l_sqlCommand.Connection = sql_connection
        l_sql_data_adaptor.SelectCommand = l_sqlCommand
        l_sql_data_adaptor.Fill(return_dataset, "q_belmemex_agent_logon_site_list")
        q_belmemex_agent_logon_site_list = return_dataset.Tables("q_belmemex_agent_logon_site_list").Rows.Count
    End Function
    ''' <summary>
    ''' Lists agents with their groups, group types and agent type. Filters from sql_parameters
    ''' apply to agent_on_group columns, and there is no count path.
    ''' </summary>
    Public Function q_belmemex_agent_by_group(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer

        Dim l_structure_only As Boolean = False

        Dim l_select_statement As String = ""

        Dim l_sqlCommand As New SqlCommand
        Dim l_sql_data_adaptor As New SqlDataAdapter

        Dim l_counter As Integer

        '-- Build the 'where clause.
        Dim l_sql_command As String

        l_structure_only = False

        For l_counter = 0 To UBound(sql_parameters, 1)

            If sql_parameters(l_counter, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(l_counter, 0)))

                    ' The empty case keeps COUNT_ONLY out of the Case Else filters. This query has
                    ' no count path, so the key is simply dropped.
                    Case "COUNT_ONLY"

                    Case "STRUCTURE_ONLY"
                        If sql_parameters(l_counter, 1) = 1 Then
                            l_structure_only = True
                        End If

                    Case Else
                        ' For example, agent_group_id and '12' add agent_on_group.[agent_group_id]
                        ' ='12' and .
                        l_select_statement = l_select_statement & "agent_on_group." & SqlColumn(sql_parameters(l_counter, 0)) & " =" & SqlLiteral(sql_parameters(l_counter, 1)) & " and "

                End Select
            End If
        Next


        Dim strColumns As String
        strColumns = _clsDBGlobs.BuildSelectColumns(return_columns, "")

        ' Every join is inner. An agent shows only if it has a membership, a BelmeMex_agent row, a
        ' group whose type exists, and an agent_type row matching on all three keys. An agent in
        ' several groups appears once per group.
        l_sql_command = "SELECT " & strColumns & " FROM agent INNER JOIN agent_on_group ON agent.agent_uuid = agent_on_group.agent_uuid INNER JOIN BelmeMex_agent ON agent.agent_uuid = BelmeMex_agent.agent_uuid INNER JOIN agent_group ON agent_on_group.agent_group_id = agent_group.agent_group_id INNER JOIN ref_BelmeMex_agent_group_type ON agent_group.belmemex_agent_group_type_id= ref_BelmeMex_agent_group_type.belmemex_agent_group_type_id  INNER JOIN agent_type ON agent.agent_db_site = agent_type.agent_db_site AND  agent.agent_db_id = agent_type.agent_db_id AND  agent.agent_type_code = agent_type.agent_type_code "
        ' STRUCTURE_ONLY discards any filters built above and returns just the column layout.
        If l_structure_only Then
            l_sql_command = l_sql_command & " where 1 = 2"
        Else
            ' With no filters the where keyword is left out, and every joined row is returned.
            If l_select_statement <> "" Then
                l_sql_command = l_sql_command & " where " & ClsUtil.removeLastAndORInString(l_select_statement)
            End If
        End If


        l_sqlCommand.CommandText = l_sql_command
        l_sqlCommand.Connection = sql_connection
        l_sql_data_adaptor.SelectCommand = l_sqlCommand
        l_sql_data_adaptor.Fill(return_dataset, "q_belmemex_agent_by_group")
        q_belmemex_agent_by_group = return_dataset.Tables("q_belmemex_agent_by_group").Rows.Count
    End Function

    ''' <summary>
    ''' Returns an empty agent_info table with all columns, for a caller that needs the layout.
    ''' sql_parameters and return_columns are not read. The count is 0 unless the DataSet already
    ''' held rows in q_belmemex_agent_info_tmp.
    ''' </summary>
    Public Function q_belmemex_agent_info_tmp(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer


        Dim l_where_clause As String
        Dim l_sqlCommand As New SqlCommand
        Dim l_sql_data_adaptor As New SqlDataAdapter
        ' 1 = 2 is never true, so the server returns no rows but still describes the columns. Fill
        ' uses that description to create the table's columns.
        l_where_clause = "Select * from agent_info where 1 = 2"
        l_sqlCommand.CommandText = l_where_clause
        l_sqlCommand.Connection = sql_connection
        l_sql_data_adaptor.SelectCommand = l_sqlCommand
        l_sql_data_adaptor.Fill(return_dataset, "q_belmemex_agent_info_tmp")
        q_belmemex_agent_info_tmp = return_dataset.Tables("q_belmemex_agent_info_tmp").Rows.Count
    End Function
    ''' <summary>
    ''' Reads agent_info rows with ANDed conditions. MAX_GMT_LAST_UPD sets an upper bound on
    ''' gmt_last_updated, AGENT_UUID_LIST builds an IN list, and any other key becomes an equality
    ''' on its agent_info column. No flag keys are recognised here, so COUNT_ONLY would become a
    ''' column filter.
    ''' </summary>
    Public Function q_belmemex_agent_info_list(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim l_where_clause As String
        Dim l_sqlCommand As New SqlCommand
        Dim l_sql_data_adaptor As New SqlDataAdapter
        Dim l_counter As Integer
        Dim l_condition As String = ""

        For l_counter = 0 To UBound(sql_parameters, 1)

            ' Blank values are skipped before the key is read, so a blank MAX_GMT_LAST_UPD or
            ' AGENT_UUID_LIST adds nothing.
            If sql_parameters(l_counter, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(l_counter, 0)))

                    Case "MAX_GMT_LAST_UPD"
                        ' The bound is inclusive and is sent as a quoted literal, so the server
                        ' converts it to the column's type.
                        l_condition = l_condition & "agent_info." & "gmt_last_updated <=" & SqlLiteral(sql_parameters(l_counter, 1)) & " and "

                    Case "AGENT_UUID_LIST"
                        l_condition = l_condition & "agent_info.agent_uuid in ("

                        ' The list is split on commas with no trimming. "a, b" yields a and " b",
                        ' and the second item keeps its leading space inside the quotes.
                        Dim agent_list() As String = sql_parameters(l_counter, 1).ToString().Split(",")

                        For i = 0 To agent_list.Length - 1
                            '//remove any quotes from site name
                            l_condition = l_condition & "'" & agent_list(i).Replace("'", "") & "'"
                            ' A comma and space follow every item except the last. An empty item
                            ' still gives '', so "a,,b" becomes ('a', '', 'b').
                            If i < (agent_list.Length() - 1) Then
                                l_condition = l_condition & ", "
                            End If
                        Next

                        ' The IN list ends in " and " like the other filters, so
                        ' removeLastAndORInString handles every condition the same way.
                        l_condition = l_condition & ") and "

                    Case Else
                        ' Any other key is taken as an agent_info column. For example, site_code
                        ' and '7' give agent_info.[site_code]='7' and .
                        l_condition = l_condition & "agent_info." & SqlColumn(sql_parameters(l_counter, 0)) & "=" & SqlLiteral(sql_parameters(l_counter, 1)) & " and "

                End Select
            End If
        Next
        l_where_clause = "Select " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " from agent_info "
        If l_condition <> "" Then
            l_where_clause = l_where_clause & " where " & ClsUtil.removeLastAndORInString(l_condition)
        End If
        l_sqlCommand.CommandText = l_where_clause
        l_sqlCommand.Connection = sql_connection
        l_sql_data_adaptor.SelectCommand = l_sqlCommand
        l_sql_data_adaptor.Fill(return_dataset, "q_belmemex_agent_info_list")
        q_belmemex_agent_info_list = return_dataset.Tables("q_belmemex_agent_info_list").Rows.Count
    End Function

    ''' <summary>
    ''' Lists agents joined to BelmeMex_agent and agent_type. Filters mostly go to belmemex_agent
    ''' columns, and the method has both a count path through GetCountOnly and an empty structure
    ''' path.
    ''' </summary>
    Public Function q_belmemex_agent_list(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer

        Dim l_structure_only As Boolean = False
        Dim l_get_count_only As Boolean = False

        Dim l_select_statement As String = ""

        Dim l_sqlCommand As New SqlCommand
        Dim l_sql_data_adaptor As New SqlDataAdapter

        Dim l_counter As Integer

        '-- Build the 'where clause.
        Dim l_sql_command As String

        l_get_count_only = False
        l_structure_only = False


        ' The join column starts as agent_uuid. It may change to agent_id after the loop,
        ' depending on return_columns.
        Dim join As String = "agent_uuid"
        For l_counter = 0 To UBound(sql_parameters, 1)

            If sql_parameters(l_counter, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(l_counter, 0)))

                    Case "COUNT_ONLY"
                        If sql_parameters(l_counter, 1) = 1 Then
                            l_get_count_only = True
                        End If

                    Case "STRUCTURE_ONLY"
                        If sql_parameters(l_counter, 1) = 1 Then
                            l_structure_only = True
                        End If
                    Case "RSTAT_TYPE_CODE"
                        ' The value is compared as a number, so an RSTAT_TYPE_CODE of 0 or "0"
                        ' adds no filter. A key rstat_type_code with the value 3 adds
                        ' belmemex_agent.[rstat_type_code] ='3' and , with the key spelled as
                        ' passed.
                        If sql_parameters(l_counter, 1) <> 0 Then
                            l_select_statement = l_select_statement & "belmemex_agent." & SqlColumn(sql_parameters(l_counter, 0)) & " =" & SqlLiteral(sql_parameters(l_counter, 1)) & " and "
                        End If
                    Case "ORG_AGENT_SITE"
                        ' ORG_AGENT_SITE is the one key read from agent. Other filters go to
                        ' belmemex_agent.
                        l_select_statement = l_select_statement & "agent." & SqlColumn(sql_parameters(l_counter, 0)) & " =" & SqlLiteral(sql_parameters(l_counter, 1)) & " and "
                    Case Else
                        l_select_statement = l_select_statement & "belmemex_agent." & SqlColumn(sql_parameters(l_counter, 0)) & " =" & SqlLiteral(sql_parameters(l_counter, 1)) & " and "

                End Select
            End If
        Next

        ' The count and list paths share the from and where text built below; only the select list
        ' differs.
        If l_get_count_only Then
            l_sql_command = "SELECT count(*) "
        Else
            Dim strColumns As String
            strColumns = _clsDBGlobs.BuildSelectColumns(return_columns, "")
            l_sql_command = "SELECT " & strColumns
        End If

        ' When the requested columns name agent_id, the join to BelmeMex_agent uses agent_id
        ' instead of agent_uuid.
        If _clsDBGlobs.DoesSelectColumnsContainName(return_columns, "agent_id") Then
            join = "agent_id"
        End If

        ' When join is agent_id, both sides of the BelmeMex_agent condition use it, as in
        ' agent.agent_id = BelmeMex_agent.agent_id. The agent_type join never changes.
        l_sql_command = l_sql_command & " FROM agent INNER JOIN BelmeMex_agent ON agent." & join & " = BelmeMex_agent." & join & " INNER JOIN agent_type ON agent.agent_db_site = agent_type.agent_db_site AND agent.agent_db_id = agent_type.agent_db_id AND    agent.agent_type_code = agent_type.agent_type_code "
        If l_structure_only Then
            l_sql_command = l_sql_command & " where 1 = 2"
        Else
            If l_select_statement <> "" Then
                ' STRUCTURE_ONLY drops any filters. With both flags set, GetCountOnly below
                ' receives the where 1 = 2 text.
                l_sql_command = l_sql_command & " where " & ClsUtil.removeLastAndORInString(l_select_statement)
            End If
        End If

        If l_get_count_only Then
            ' GetCountOnly receives the full statement, where clause included. return_dataset is
            ' not touched on this path.
            q_belmemex_agent_list = _clsDBGlobs.GetCountOnly(sql_connection, l_sql_command, False, 0) ' Return the count of records.
        Else
            l_sqlCommand.CommandText = l_sql_command
            l_sqlCommand.Connection = sql_connection
            l_sql_data_adaptor.SelectCommand = l_sqlCommand
            l_sql_data_adaptor.Fill(return_dataset, "q_belmemex_agent_list")
            q_belmemex_agent_list = return_dataset.Tables("q_belmemex_agent_list").Rows.Count
        End If
    End Function
    ''' <summary>
    ''' Lists agents with group details. Filters apply to ref_BelmeMex_agent_group_type columns.
    ''' </summary>
    Public Function q_belmemex_agent_list_by_group_type(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer

        Dim l_structure_only As Boolean = False

        Dim l_select_statement As String = ""

        Dim l_sqlCommand As New SqlCommand
        Dim l_sql_data_adaptor As New SqlDataAdapter

        Dim l_counter As Integer

        '-- Build the 'where clause.
        Dim l_sql_command As String

        l_structure_only = False

        For l_counter = 0 To UBound(sql_parameters, 1)

            If sql_parameters(l_counter, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(l_counter, 0)))

                    Case "COUNT_ONLY"

                    Case "STRUCTURE_ONLY"
                        If sql_parameters(l_counter, 1) = 1 Then
                            l_structure_only = True
                        End If

                    Case Else
                        ' Every key other than the two flags is treated as a
                        ' ref_BelmeMex_agent_group_type column. For example, name and 'x' give
                        ' ref_BelmeMex_agent_group_type.[name] ='x' and .
                        l_select_statement = l_select_statement & "ref_BelmeMex_agent_group_type." & SqlColumn(sql_parameters(l_counter, 0)) & " =" & SqlLiteral(sql_parameters(l_counter, 1)) & " and "

                End Select
            End If
        Next

        Dim strColumns As String
        strColumns = _clsDBGlobs.BuildSelectColumns(return_columns, "")

        ' These are the same joins as in q_belmemex_agent_by_group, so the row set is the same;
        ' only the table the filters apply to differs. An agent in two groups of the same type
        ' appears twice.
        l_sql_command = "SELECT " & strColumns & " FROM agent INNER JOIN agent_on_group ON agent.agent_uuid = agent_on_group.agent_uuid INNER JOIN BelmeMex_agent ON agent.agent_uuid =BelmeMex_agent.agent_uuid  INNER JOIN agent_group ON agent_on_group.agent_group_id = agent_group.agent_group_id INNER JOIN ref_BelmeMex_agent_group_type ON agent_group.belmemex_agent_group_type_id= ref_BelmeMex_agent_group_type.belmemex_agent_group_type_id  INNER JOIN agent_type ON agent.agent_db_site = agent_type.agent_db_site AND  agent.agent_db_id = agent_type.agent_db_id AND agent.agent_type_code = agent_type.agent_type_code "
        If l_structure_only Then
            l_sql_command = l_sql_command & " where 1=2"
        Else
            If l_select_statement <> "" Then
                l_sql_command = l_sql_command & " where " & ClsUtil.removeLastAndORInString(l_select_statement)
            End If
        End If

        l_sqlCommand.CommandText = l_sql_command
        l_sqlCommand.Connection = sql_connection
        l_sql_data_adaptor.SelectCommand = l_sqlCommand
        l_sql_data_adaptor.Fill(return_dataset, "q_belmemex_agent_list_by_group_type")
        q_belmemex_agent_list_by_group_type = return_dataset.Tables("q_belmemex_agent_list_by_group_type").Rows.Count
    End Function
    ''' <summary>
    ''' Lists role types from agent_role_type, with ANDed filters on its columns. COUNT_ONLY has no
    ''' effect, and DISTINCT removes duplicate rows except on the structure path.
    ''' </summary>
    Public Function q_belmemex_agent_role_type_list(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer

        Dim l_structure_only As Boolean
        Dim l_select_statement As String = ""

        Dim l_sqlCommand As New SqlCommand
        Dim l_sql_data_adaptor As New SqlDataAdapter

        Dim l_select_columns As String
        Dim l_counter As Integer

        '-- Build the 'where clause.
        Dim l_sql_command As String

        l_structure_only = False

        ' Rows with blank values are skipped first, so a blank STRUCTURE_ONLY leaves the flag off.
        For l_counter = 0 To UBound(sql_parameters, 1)
            If sql_parameters(l_counter, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(l_counter, 0)))

                    Case "COUNT_ONLY"

                    Case "STRUCTURE_ONLY"
                        If sql_parameters(l_counter, 1) = 1 Then
                            l_structure_only = True
                        End If

                    Case Else
                        l_select_statement = l_select_statement & "agent_role_type." & SqlColumn(sql_parameters(l_counter, 0)) & " =" & SqlLiteral(sql_parameters(l_counter, 1)) & " and "

                End Select
            End If
        Next
        l_select_columns = _clsDBGlobs.BuildSelectColumns(return_columns, "")

        If l_structure_only Then
            ' The structure path has no DISTINCT, which would make no difference to an empty
            ' result.
            l_sql_command = "SELECT " & l_select_columns & " FROM agent_role_type where 1 = 2"
        Else
            ' DISTINCT compares only the chosen columns, so asking for fewer columns can merge
            ' rows that differ in the columns left out.
            l_sql_command = "SELECT DISTINCT " & l_select_columns & " FROM agent_role_type "
            If l_select_statement <> "" Then
                l_sql_command = l_sql_command & " where " & ClsUtil.removeLastAndORInString(l_select_statement)
            End If
        End If

        l_sqlCommand.CommandText = l_sql_command
        l_sqlCommand.Connection = sql_connection
        l_sql_data_adaptor.SelectCommand = l_sqlCommand
        l_sql_data_adaptor.Fill(return_dataset, "q_belmemex_agent_role_type_list")

        q_belmemex_agent_role_type_list = return_dataset.Tables("q_belmemex_agent_role_type_list").Rows.Count

    End Function
    ''' <summary>
    ''' Reads agent_role the same way the role type list reads agent_role_type: ANDed filters,
    ''' DISTINCT rows, a structure path and no count path.
    ''' </summary>
    Public Function q_belmemex_agent_role_list(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer

        Dim l_structure_only As Boolean
        Dim l_select_statement As String = ""

        Dim l_sqlCommand As New SqlCommand
        Dim l_sql_data_adaptor As New SqlDataAdapter

        Dim l_select_columns As String
        Dim l_counter As Integer

        '-- Build the 'where clause.
        Dim l_sql_command As String

        l_structure_only = False

        For l_counter = 0 To UBound(sql_parameters, 1)
            If sql_parameters(l_counter, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(l_counter, 0)))

                    Case "COUNT_ONLY"

                    Case "STRUCTURE_ONLY"
                        If sql_parameters(l_counter, 1) = 1 Then
                            l_structure_only = True
                        End If

                    Case Else
                        ' For example, agent_uuid and 'u1' give agent_role.[agent_uuid] ='u1' and
                        ' .
                        l_select_statement = l_select_statement & "agent_role." & SqlColumn(sql_parameters(l_counter, 0)) & " =" & SqlLiteral(sql_parameters(l_counter, 1)) & " and "

                End Select
            End If
        Next
        l_select_columns = _clsDBGlobs.BuildSelectColumns(return_columns, "")

        If l_structure_only Then
            l_sql_command = "SELECT " & l_select_columns & " FROM agent_role where 1 = 2"
        Else
            l_sql_command = "SELECT DISTINCT " & l_select_columns & " FROM agent_role"
            If l_select_statement <> "" Then
                l_sql_command = l_sql_command & " where " & ClsUtil.removeLastAndORInString(l_select_statement)
            End If
        End If


        l_sqlCommand.CommandText = l_sql_command
        l_sqlCommand.Connection = sql_connection
        l_sql_data_adaptor.SelectCommand = l_sqlCommand
        l_sql_data_adaptor.Fill(return_dataset, "q_belmemex_agent_role_list")

        q_belmemex_agent_role_list = return_dataset.Tables("q_belmemex_agent_role_list").Rows.Count
    End Function
    ''' <summary>
    ''' Lists agent groups with filters on agent_group columns, and AGENT_GROUP_ID_LIST as an IN
    ''' list. COUNT_ONLY is parsed but sets nothing.
    ''' </summary>
    Public Function q_belmemex_agent_group_list(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim l_select_statement As String = ""

        Dim l_sqlCommand As New SqlCommand
        Dim l_sql_data_adaptor As New SqlDataAdapter

        Dim l_select_columns As String
        Dim l_counter As Integer

        '-- Build the 'where clause.
        Dim l_sql_command As String

        ' New Boolean gives False, the same as a Boolean left uninitialised.
        Dim l_structure_only As New Boolean

        Dim sites As String()
        Dim site_list As String

        For l_counter = 0 To UBound(sql_parameters, 1)
            If sql_parameters(l_counter, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(l_counter, 0)))

                    Case "COUNT_ONLY"
                        ' The value is still compared, but nothing is set, so this query never
                        ' counts.
                        If sql_parameters(l_counter, 1) = 1 Then
                        End If

                    Case "STRUCTURE_ONLY"
                        If sql_parameters(l_counter, 1) = 1 Then
                            l_structure_only = True
                        End If

                    Case "AGENT_GROUP_ID_LIST"
                        ' The list is split on commas without trimming, and each item goes through
                        ' SqlLiteral, so "3,4" gives agent_group.agent_group_id in ('3','4') and .
                        sites = sql_parameters(l_counter, 1).ToString().Split(",")


                        site_list = ""
                        For i = 0 To sites.Length - 1
                            site_list = site_list & SqlLiteral(sites(i))
                            If i < (sites.Length() - 1) Then
                                site_list = site_list & ","
                            End If
                        Next

                        l_select_statement = l_select_statement & "agent_group.agent_group_id in (" & site_list & ") and "

                    Case Else
                        ' Any other key is an agent_group column. For example, name and 'x' give
                        ' agent_group.[name]='x' and .
                        l_select_statement = l_select_statement & "agent_group." & SqlColumn(sql_parameters(l_counter, 0)) & "=" & SqlLiteral(sql_parameters(l_counter, 1)) & " and "

                End Select
            End If
        Next
        l_select_columns = _clsDBGlobs.BuildSelectColumns(return_columns, "")

        If l_structure_only = True Then
            ' The structure path uses the same column list but ignores every filter.
            l_sql_command = "SELECT " & l_select_columns & " FROM agent_group where 1 = 2"
        Else
            l_sql_command = "SELECT  " & l_select_columns & " FROM agent_group "
            If l_select_statement <> "" Then
                l_sql_command = l_sql_command & " where " & ClsUtil.removeLastAndORInString(l_select_statement)
            End If
        End If


        l_sqlCommand.CommandText = l_sql_command
        l_sqlCommand.Connection = sql_connection
        l_sql_data_adaptor.SelectCommand = l_sqlCommand
        l_sql_data_adaptor.Fill(return_dataset, "q_belmemex_agent_group_list")

        q_belmemex_agent_group_list = return_dataset.Tables("q_belmemex_agent_group_list").Rows.Count
    End Function
    ''' <summary>
    ''' Lists groups joined to agent_on_group, one row per membership, with filters on
    ''' agent_on_group columns. For example, agent_uuid and 'u1' give that agent's groups.
    ''' </summary>
    Public Function q_belmemex_agent_group_list_by_agent(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer

        Dim l_structure_only As Boolean = False

        Dim l_select_statement As String = ""

        Dim l_sqlCommand As New SqlCommand
        Dim l_sql_data_adaptor As New SqlDataAdapter

        Dim l_counter As Integer

        '-- Build the 'where clause.
        Dim l_sql_command As String

        l_structure_only = False

        For l_counter = 0 To UBound(sql_parameters, 1)

            If sql_parameters(l_counter, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(l_counter, 0)))

                    Case "COUNT_ONLY"

                    Case "STRUCTURE_ONLY"
                        If sql_parameters(l_counter, 1) = 1 Then
                            l_structure_only = True
                        End If

                    Case Else
                        l_select_statement = l_select_statement & "agent_on_group." & SqlColumn(sql_parameters(l_counter, 0)) & " =" & SqlLiteral(sql_parameters(l_counter, 1)) & " and "

                End Select
            End If
        Next

        ' Each membership is one row, so a group with five members appears five times unless the
        ' filters narrow it.
        l_sql_command = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM agent_group INNER JOIN agent_on_group ON agent_group.agent_group_id = agent_on_group.agent_group_id "

        If l_structure_only Then
            l_sql_command = l_sql_command & " where 1 = 2"
        Else
            If l_select_statement <> "" Then
                l_sql_command = l_sql_command & " where " & ClsUtil.removeLastAndORInString(l_select_statement)
            End If
        End If

        l_sqlCommand.CommandText = l_sql_command
        l_sqlCommand.Connection = sql_connection
        l_sql_data_adaptor.SelectCommand = l_sqlCommand
        l_sql_data_adaptor.Fill(return_dataset, "q_belmemex_agent_group_list_by_agent")
        q_belmemex_agent_group_list_by_agent = return_dataset.Tables("q_belmemex_agent_group_list_by_agent").Rows.Count
    End Function
    ''' <summary>
    ''' Reads ref_BelmeMex_agent_group_type as a whole. Only COUNT_ONLY and STRUCTURE_ONLY are read,
    ''' and no key becomes a filter.
    ''' </summary>
    Public Function q_belmemex_agent_group_type_list(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer

        Dim l_get_count_only As Boolean = False
        Dim l_structure_only As Boolean = False
        Dim l_sql_command As String

        Dim l_sqlCommand As New SqlCommand
        Dim l_sql_data_adaptor As New SqlDataAdapter

        Dim l_select_columns As String
        Dim l_counter As Integer

        '-- Build the 'where clause.
        For l_counter = 0 To UBound(sql_parameters, 1)
            ' Unlike most queries here, rows are not skipped when their value is blank, so the
            ' flag tests run on every row.
            Select Case UCase(RTrim(sql_parameters(l_counter, 0)))
                Case "COUNT_ONLY"
                    If sql_parameters(l_counter, 1) = 1 Then
                        l_get_count_only = True
                    End If
                Case "STRUCTURE_ONLY"
                    If sql_parameters(l_counter, 1) = 1 Then
                        l_structure_only = True
                    End If
            End Select
        Next
        ' The column list is built even when only the count is wanted; only the structure and list
        ' texts use it.
        l_select_columns = _clsDBGlobs.BuildSelectColumns(return_columns, "")

        ' With both flags set, this structure text is what GetCountOnly receives below, because
        ' the count is chosen again separately.
        If l_structure_only Then
            l_sql_command = "SELECT " & l_select_columns & " FROM ref_BelmeMex_agent_group_type where 1 = 2"
        Else

            If l_get_count_only Then
                ' There are no filters, so the count is the size of the whole table.
                l_sql_command = "SELECT count(*) FROM ref_BelmeMex_agent_group_type "
            Else
                l_sql_command = "SELECT  " & l_select_columns & " FROM ref_BelmeMex_agent_group_type "
            End If
        End If

        If l_get_count_only Then
            q_belmemex_agent_group_type_list = _clsDBGlobs.GetCountOnly(sql_connection, l_sql_command, False, 0) ' Return the count of records.
        Else
            l_sqlCommand.CommandText = l_sql_command
            l_sqlCommand.Connection = sql_connection
            l_sql_data_adaptor.SelectCommand = l_sqlCommand
            l_sql_data_adaptor.Fill(return_dataset, "q_belmemex_agent_group_type_list")
            q_belmemex_agent_group_type_list = return_dataset.Tables("q_belmemex_agent_group_type_list").Rows.Count
        End If
    End Function

    ''' <summary>
    ''' Lists agents on groups, with the group type and BelmeMex_agent. SITE_CODE filters
    ''' agent_group_on_site, and other non-blank keys filter agent_on_group.
    ''' </summary>
    Public Function q_belmemex_agent_on_group(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer

        Dim l_get_count_only As Boolean = False
        Dim l_structure_only As Boolean = False
        Dim l_sql_command As String
        Dim l_select_statement As String = ""

        Dim l_sqlCommand As New SqlCommand
        Dim l_sql_data_adaptor As New SqlDataAdapter

        Dim l_counter As Integer

        '-- Build the 'where clause.
        For l_counter = 0 To UBound(sql_parameters, 1)
            ' The flags are tested before any blank check; only the filter cases below check for a
            ' blank value.
            Select Case UCase(RTrim(sql_parameters(l_counter, 0)))
                Case "COUNT_ONLY"
                    If sql_parameters(l_counter, 1) = 1 Then
                        l_get_count_only = True
                    End If

                Case "STRUCTURE_ONLY"
                    If sql_parameters(l_counter, 1) = 1 Then
                        l_structure_only = True
                    End If
                Case "SITE_CODE"
                    If sql_parameters(l_counter, 1) <> "" Then
                        ' agent_group_on_site is left joined, so a SITE_CODE filter drops the
                        ' groups that have no site row.
                        l_select_statement = l_select_statement & "agent_group_on_site." & SqlColumn(sql_parameters(l_counter, 0)) & " =" & SqlLiteral(sql_parameters(l_counter, 1)) & " and "
                    End If


                Case Else
                    If sql_parameters(l_counter, 1) <> "" Then
                        l_select_statement = l_select_statement & "agent_on_group." & SqlColumn(sql_parameters(l_counter, 0)) & " =" & SqlLiteral(sql_parameters(l_counter, 1)) & " and "
                    End If
            End Select
        Next

        If l_get_count_only Then
            l_sql_command = "SELECT count(*) "
        Else
            l_sql_command = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns, "")
        End If
        ' This is a nested join. The first ON binds agent_on_group to BelmeMex_agent, and the
        ' second ON joins that pair to agent_group. Groups without an agent_group_on_site row are
        ' kept with NULL site columns.
        l_sql_command = l_sql_command & " FROM ref_BelmeMex_agent_group_type INNER JOIN agent_group ON ref_BelmeMex_agent_group_type.belmemex_agent_group_type_id = agent_group.belmemex_agent_group_type_id INNER JOIN BelmeMex_agent  INNER JOIN agent_on_group ON BelmeMex_agent.agent_uuid = agent_on_group.agent_uuid ON agent_group.agent_group_id = agent_on_group.agent_group_id left join agent_group_on_site on agent_on_group.agent_group_id=agent_group_on_site.agent_group_id "

        If l_structure_only Then
            ' The from text ends with a space, so this where needs no leading space of its own.
            l_sql_command = l_sql_command & "where 1 = 2"
        Else
            If l_select_statement <> "" Then
                l_sql_command = l_sql_command & " where " & ClsUtil.removeLastAndORInString(l_select_statement)
            End If
        End If

        If l_get_count_only Then
            q_belmemex_agent_on_group = _clsDBGlobs.GetCountOnly(sql_connection, l_sql_command, False, 0) ' Return the count of records.
        Else
            l_sqlCommand.CommandText = l_sql_command
            l_sqlCommand.Connection = sql_connection
            l_sql_data_adaptor.SelectCommand = l_sqlCommand
            l_sql_data_adaptor.Fill(return_dataset, "q_belmemex_agent_on_group")
            q_belmemex_agent_on_group = return_dataset.Tables("q_belmemex_agent_on_group").Rows.Count
        End If
    End Function
    ''' <summary>
    ''' Lists agent_on_site rows with BelmeMex_agent, agent and site. Non-blank keys other than the
    ''' flags filter agent_on_site columns.
    ''' </summary>
    Public Function q_belmemex_agent_on_site_list(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer

        Dim l_get_count_only As Boolean = False
        Dim l_structure_only As Boolean = False
        Dim l_sql_command As String
        Dim l_select_statement As String = ""

        Dim l_sqlCommand As New SqlCommand
        Dim l_sql_data_adaptor As New SqlDataAdapter

        Dim l_counter As Integer

        Dim join As String = "agent_uuid"
        '-- Build the 'where clause.
        For l_counter = 0 To UBound(sql_parameters, 1)
            ' Only the filter case checks for a blank value; the two flags are compared even when
            ' their value is blank.
            Select Case UCase(RTrim(sql_parameters(l_counter, 0)))
                Case "COUNT_ONLY"
                    If sql_parameters(l_counter, 1) = 1 Then
                        l_get_count_only = True
                    End If

                Case "STRUCTURE_ONLY"
                    If sql_parameters(l_counter, 1) = 1 Then
                        l_structure_only = True
                    End If


                Case Else
                    If sql_parameters(l_counter, 1) <> "" Then
                        ' For example, site_code and '4' give agent_on_site.[site_code] ='4' and .
                        l_select_statement = l_select_statement & "agent_on_site." & SqlColumn(sql_parameters(l_counter, 0)) & " =" & SqlLiteral(sql_parameters(l_counter, 1)) & " and "
                    End If
            End Select
        Next

        If l_get_count_only Then
            l_sql_command = "SELECT count(*) "
        Else
            l_sql_command = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns, "")
        End If

        ' This is the rule from q_belmemex_agent_list. An agent_id column in return_columns
        ' switches both the BelmeMex_agent condition and the agent condition from agent_uuid to
        ' agent_id.
        If _clsDBGlobs.DoesSelectColumnsContainName(return_columns, "agent_id") Then
            join = "agent_id"
        End If

        ' agent is left joined, so a site link survives without an agent row. BelmeMex_agent and
        ' site are inner joins and must match.
        l_sql_command = l_sql_command & " FROM agent_on_site INNER JOIN BelmeMex_agent ON agent_on_site." & join & "  = BelmeMex_agent." & join & "  LEFT JOIN agent ON agent_on_site." & join & " = agent." & join & " INNER JOIN site ON agent_on_site.site_code = site.site_code "

        If l_structure_only Then
            l_sql_command = l_sql_command & "where 1 = 2"
        Else
            If l_select_statement <> "" Then
                l_sql_command = l_sql_command & " where " & ClsUtil.removeLastAndORInString(l_select_statement)
            End If
        End If

        If l_get_count_only Then
            q_belmemex_agent_on_site_list = _clsDBGlobs.GetCountOnly(sql_connection, l_sql_command, False, 0) ' Return the count of records.
        Else
            l_sqlCommand.CommandText = l_sql_command
            l_sqlCommand.Connection = sql_connection
            l_sql_data_adaptor.SelectCommand = l_sqlCommand
            l_sql_data_adaptor.Fill(return_dataset, "q_belmemex_agent_on_site_list")
            q_belmemex_agent_on_site_list = return_dataset.Tables("q_belmemex_agent_on_site_list").Rows.Count
        End If
    End Function
    ''' <summary>
    ''' Lists group-to-site links with the site, the group and the group type. Filters go to
    ''' agent_group_on_site columns.
    ''' </summary>
    Public Function q_belmemex_agent_group_on_site(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer

        Dim l_get_count_only As Boolean = False
        Dim l_structure_only As Boolean = False
        Dim l_sql_command As String
        Dim l_select_statement As String = ""

        Dim l_sqlCommand As New SqlCommand
        Dim l_sql_data_adaptor As New SqlDataAdapter

        Dim l_counter As Integer

        '-- Build the 'where clause.
        For l_counter = 0 To UBound(sql_parameters, 1)
            Select Case UCase(RTrim(sql_parameters(l_counter, 0)))
                Case "COUNT_ONLY"
                    If sql_parameters(l_counter, 1) = 1 Then
                        l_get_count_only = True
                    End If

                Case "STRUCTURE_ONLY"
                    If sql_parameters(l_counter, 1) = 1 Then
                        l_structure_only = True
                    End If


                Case Else
                    If sql_parameters(l_counter, 1) <> "" Then
                        ' For example, site_code and '2' give agent_group_on_site.[site_code] ='2'
                        ' and .
                        l_select_statement = l_select_statement & "agent_group_on_site." & SqlColumn(sql_parameters(l_counter, 0)) & " =" & SqlLiteral(sql_parameters(l_counter, 1)) & " and "
                    End If
            End Select
        Next

        If l_get_count_only Then
            l_sql_command = "SELECT count(*) "
        Else
            l_sql_command = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns, "")
        End If
        ' Every join is inner, so a link row is returned only if its site, its group and the
        ' group's type all exist.
        l_sql_command = l_sql_command & " FROM agent_group_on_site INNER JOIN site ON agent_group_on_site.site_code = site.site_code INNER JOIN agent_group ON agent_group_on_site.agent_group_id = agent_group.agent_group_id INNER JOIN ref_BelmeMex_agent_group_type ON agent_group.belmemex_agent_group_type_id = ref_BelmeMex_agent_group_type.belmemex_agent_group_type_id "


        If l_structure_only Then
            l_sql_command = l_sql_command & " where 1 = 2"
        Else
            If l_select_statement <> "" Then
                l_sql_command = l_sql_command & " where " & ClsUtil.removeLastAndORInString(l_select_statement)
            End If
        End If

        If l_get_count_only Then
            q_belmemex_agent_group_on_site = _clsDBGlobs.GetCountOnly(sql_connection, l_sql_command, False, 0) ' Return the count of records.
        Else
            l_sqlCommand.CommandText = l_sql_command
            l_sqlCommand.Connection = sql_connection
            l_sql_data_adaptor.SelectCommand = l_sqlCommand
            l_sql_data_adaptor.Fill(return_dataset, "q_belmemex_agent_group_on_site")
            q_belmemex_agent_group_on_site = return_dataset.Tables("q_belmemex_agent_group_on_site").Rows.Count
        End If
    End Function

    ''' <summary>
    ''' Reads sys_recon_rights_def with filters on its columns, a count path and a structure path.
    ''' </summary>
    Public Function q_belmemex_group_rights_def(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer

        Dim l_get_count_only As Boolean = False
        Dim l_structure_only As Boolean = False
        Dim l_sql_command As String
        Dim l_select_statement As String = ""

        Dim l_sqlCommand As New SqlCommand
        Dim l_sql_data_adaptor As New SqlDataAdapter

        Dim l_counter As Integer

        '-- Build the 'where clause.
        For l_counter = 0 To UBound(sql_parameters, 1)
            Select Case UCase(RTrim(sql_parameters(l_counter, 0)))
                Case "COUNT_ONLY"
                    If sql_parameters(l_counter, 1) = 1 Then
                        l_get_count_only = True
                    End If

                Case "STRUCTURE_ONLY"
                    If sql_parameters(l_counter, 1) = 1 Then
                        l_structure_only = True
                    End If


                Case Else
                    If sql_parameters(l_counter, 1) <> "" Then
                        l_select_statement = l_select_statement & "sys_recon_rights_def." & SqlColumn(sql_parameters(l_counter, 0)) & " =" & SqlLiteral(sql_parameters(l_counter, 1)) & " and "
                    End If
            End Select
        Next

        If l_get_count_only Then
            ' The count text carries its own from, and the where clause is appended after it. With
            ' both flags set, GetCountOnly receives count(*) over where 1 = 2.
            l_sql_command = "SELECT count(*) FROM sys_recon_rights_def "
        Else
            l_sql_command = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM sys_recon_rights_def "
        End If

        If l_structure_only Then
            l_sql_command = l_sql_command & " where 1 = 2"
        Else
            If l_select_statement <> "" Then
                l_sql_command = l_sql_command & " where " & ClsUtil.removeLastAndORInString(l_select_statement)
            End If
        End If

        If l_get_count_only Then
            q_belmemex_group_rights_def = _clsDBGlobs.GetCountOnly(sql_connection, l_sql_command, False, 0) ' Return the count of records.
        Else
            l_sqlCommand.CommandText = l_sql_command
            l_sqlCommand.Connection = sql_connection
            l_sql_data_adaptor.SelectCommand = l_sqlCommand
            l_sql_data_adaptor.Fill(return_dataset, "q_belmemex_group_rights_def")
            q_belmemex_group_rights_def = return_dataset.Tables("q_belmemex_group_rights_def").Rows.Count
        End If
    End Function

    ''' <summary>
    ''' Reads enterprise_info the same way: filters on its columns, a count path that keeps any
    ''' filters, and where 1 = 2 for STRUCTURE_ONLY.
    ''' </summary>
    Public Function q_belmemex_enterprise_info(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer

        Dim l_structure_only As Boolean = False
        Dim l_get_count_only As Boolean = False
        Dim l_sql_command As String
        Dim l_select_statement As String = ""

        Dim l_sqlCommand As New SqlCommand
        Dim l_sql_data_adaptor As New SqlDataAdapter

        Dim l_counter As Integer

        '-- Build the 'where clause.
        For l_counter = 0 To UBound(sql_parameters, 1)
            Select Case UCase(RTrim(sql_parameters(l_counter, 0)))
                Case "COUNT_ONLY"
                    If sql_parameters(l_counter, 1) = 1 Then
                        l_get_count_only = True
                    End If
                Case "STRUCTURE_ONLY"
                    If sql_parameters(l_counter, 1) = 1 Then
                        l_structure_only = True
                    End If

                Case Else
                    If sql_parameters(l_counter, 1) <> "" Then
                        l_select_statement = l_select_statement & "enterprise_info." & SqlColumn(sql_parameters(l_counter, 0)) & " =" & SqlLiteral(sql_parameters(l_counter, 1)) & " and "
                    End If
            End Select
        Next

        If l_get_count_only Then
            ' The count and the list share the where clause appended below, so both see the same
            ' filters.
            l_sql_command = "SELECT count(*) FROM enterprise_info "
        Else
            l_sql_command = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM enterprise_info "
        End If

        If l_structure_only Then
            l_sql_command = l_sql_command & " where 1 = 2"
        Else
            If l_select_statement <> "" Then
                l_sql_command = l_sql_command & " where " & ClsUtil.removeLastAndORInString(l_select_statement)
            End If
        End If

        If l_get_count_only Then
            q_belmemex_enterprise_info = _clsDBGlobs.GetCountOnly(sql_connection, l_sql_command, False, 0) ' Return the count of records.
        Else
            l_sqlCommand.CommandText = l_sql_command
            l_sqlCommand.Connection = sql_connection
            l_sql_data_adaptor.SelectCommand = l_sqlCommand
            l_sql_data_adaptor.Fill(return_dataset, "q_belmemex_enterprise_info")
            q_belmemex_enterprise_info = return_dataset.Tables("q_belmemex_enterprise_info").Rows.Count
        End If
    End Function
    ''' <summary>
    ''' Lists agents that are not in a group. An AGENT_GROUP_ID with a value leaves out that group's
    ''' members, and a blank AGENT_GROUP_ID leaves out agents in any group.
    ''' </summary>
    Public Function q_belmemex_agent_not_in_group(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim l_sql_command As String
        Dim l_select_statement As String = ""
        Dim l_select_columns As String

        Dim l_sqlCommand As New SqlCommand
        Dim l_sql_data_adaptor As New SqlDataAdapter

        Dim l_get_count_only As Boolean = False
        Dim l_structure_only As Boolean = False

        Dim l_counter As Integer

        '-- Build the 'where clause.
        For l_counter = 0 To UBound(sql_parameters, 1)
            ' No blank check wraps these cases, which lets a blank AGENT_GROUP_ID reach its own
            ' branch.
            Select Case UCase(RTrim(sql_parameters(l_counter, 0)))
                Case "COUNT_ONLY"
                    If sql_parameters(l_counter, 1) = 1 Then
                        l_get_count_only = True
                    End If

                Case "STRUCTURE_ONLY"
                    If sql_parameters(l_counter, 1) = 1 Then
                        l_structure_only = True
                    End If

                Case "AGENT_GROUP_ID"
                    If sql_parameters(l_counter, 1) <> "" Then
                        ' Each AGENT_GROUP_ID row replaces the text instead of adding to it, so
                        ' the last one wins. The text already starts with WHERE, so it is appended
                        ' as it is, without removeLastAndORInString. Without any AGENT_GROUP_ID
                        ' row the text stays empty and every agent is listed.
                        l_select_statement = " WHERE (belmemex_agent.agent_uuid NOT IN " & "(SELECT agent_uuid FROM agent_on_group WHERE agent_on_group.agent_group_id = " & SqlLiteral(sql_parameters(l_counter, 1)) & "))"
                    Else
                        l_select_statement = " WHERE (belmemex_agent.agent_uuid NOT IN " & "(SELECT agent_uuid FROM agent_on_group))"
                    End If

            End Select
        Next
        l_select_columns = _clsDBGlobs.BuildSelectColumns(return_columns, "")

        If l_structure_only = True Then
            ' The structure path reads only agent_on_group, whatever tables the requested columns
            ' come from.
            l_sql_command = "SELECT " & l_select_columns & " FROM agent_on_group where 1 = 2"
        Else
            ' The count is taken over the same DISTINCT rows as the listing.
            l_sql_command = "SELECT DISTINCT " & l_select_columns
            ' agent_on_group is the outer side of a right join, so an agent with no membership
            ' still appears once, with NULL agent_on_group columns. Each membership adds a row,
            ' and DISTINCT folds these back together when the chosen columns are equal.
            l_sql_command = l_sql_command & " FROM agent_on_group RIGHT OUTER JOIN agent ON agent_on_group.agent_uuid =agent.agent_uuid  INNER JOIN BelmeMex_agent ON agent.agent_uuid = BelmeMex_agent.agent_uuid " & l_select_statement
        End If

        If l_get_count_only Then
            q_belmemex_agent_not_in_group = _clsDBGlobs.GetCountOnly(sql_connection, l_sql_command, False, 0)
        Else
            l_sqlCommand.CommandText = l_sql_command
            l_sqlCommand.Connection = sql_connection
            l_sql_data_adaptor.SelectCommand = l_sqlCommand
            l_sql_data_adaptor.Fill(return_dataset, "q_belmemex_agent_not_in_group")
            q_belmemex_agent_not_in_group = return_dataset.Tables("q_belmemex_agent_not_in_group").Rows.Count
        End If
    End Function

    ''' <summary>
    ''' Lists belmemex_agent rows with agent and role data. Uuid and id lists are ORed together, and
    ''' all other filters are ANDed.
    ''' </summary>
    Public Function q_belmemex_belmemex_agent(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer

        Dim l_structure_only As Boolean = False
        Dim l_get_count_only As Boolean = False

        Dim l_select_statement As String = ""

        Dim l_sqlCommand As New SqlCommand
        Dim l_sql_data_adaptor As New SqlDataAdapter

        Dim l_counter As Integer

        '-- Build the 'where clause.
        Dim l_sql_command As String

        l_get_count_only = False
        l_structure_only = False

        ' The uuid and id lists are gathered separately during the loop and combined into the OR
        ' group only after it.
        Dim aguid_list As String = ""
        Dim agent_id_list As String = ""

        For l_counter = 0 To UBound(sql_parameters, 1)

            ' Blank values are skipped, so an empty AGENT_UUID_LIST or AGENT_ID_LIST never reaches
            ' its branch and its list stays empty.
            If sql_parameters(l_counter, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(l_counter, 0)))

                    Case "COUNT_ONLY"
                        If sql_parameters(l_counter, 1) = 1 Then
                            l_get_count_only = True
                        End If

                    Case "STRUCTURE_ONLY"
                        If sql_parameters(l_counter, 1) = 1 Then
                            l_structure_only = True
                        End If


                    Case "RSTAT_TYPE_CODE"
                        ' As in q_belmemex_agent_list, a numeric 0 adds no filter.
                        If sql_parameters(l_counter, 1) <> 0 Then
                            l_select_statement = l_select_statement & "belmemex_agent." & SqlColumn(sql_parameters(l_counter, 0)) & " =" & SqlLiteral(sql_parameters(l_counter, 1)) & " and "
                        End If

                    Case "AG_ROLE_TYPE_CODE"
                        ' agent_role is left joined, so this filter keeps only agents that have a
                        ' role of that type.
                        l_select_statement = l_select_statement & "agent_role.ag_role_type_code =" & SqlLiteral(sql_parameters(l_counter, 1)) & " and "

                    Case "AGENT_UUID_LIST"
                        ' Items are not trimmed. Empty items are skipped, and quotes are removed
                        ' instead of doubled.
                        Dim parts() As String = sql_parameters(l_counter, 1).ToString().Split(",")


                        For i = 0 To parts.Length - 1
                            If Not String.IsNullOrEmpty(parts(i)) Then
                                aguid_list = aguid_list & "'" & parts(i).Replace("'", "") & "'"
                                ' For example, "a,,b," splits into a, empty, b, empty. The empty
                                ' items are skipped, but b is not the last item, so it still gets
                                ' a comma: 'a','b', and the trailing comma is cut below.
                                If i < (parts.Length() - 1) Then
                                    aguid_list = aguid_list & ","
                                End If
                            End If
                        Next

                        If aguid_list.EndsWith(",") Then
                            aguid_list = aguid_list.Substring(0, aguid_list.Length - 1)
                        End If

                    Case "AGENT_ID_LIST"
                        Dim parts() As String = sql_parameters(l_counter, 1).ToString().Split(",")
                        For i = 0 To parts.Length - 1
                            If Not String.IsNullOrEmpty(parts(i)) Then
                                ' Unlike uuids, ids go through SqlLiteral, so quotes inside an id
                                ' are doubled rather than removed.
                                agent_id_list = agent_id_list & SqlLiteral(parts(i))
                                If i < (parts.Length() - 1) Then
                                    agent_id_list = agent_id_list & ","
                                End If
                            End If
                        Next

                        If agent_id_list.EndsWith(",") Then
                            agent_id_list = agent_id_list.Substring(0, agent_id_list.Length - 1)
                        End If
                    Case Else
                        ' Other keys name belmemex_agent columns.
                        l_select_statement = l_select_statement & "belmemex_agent." & SqlColumn(sql_parameters(l_counter, 0)) & " =" & SqlLiteral(sql_parameters(l_counter, 1)) & " and "

                End Select
            End If
        Next

        ' The uuid and id lists form one parenthesised OR group. For example, "a,b" and "5" give
        ' (belmemex_agent.agent_uuid in ('a','b')  or agent.agent_id in ('5') ). When both lists
        ' are empty the group is just "()" and is left out.
        Dim l_id_list As String = "("

        If aguid_list <> "" Then
            l_id_list = l_id_list & "belmemex_agent.agent_uuid in (" & aguid_list & ") "
            If agent_id_list <> "" Then
                l_id_list = l_id_list & " or "
            End If
        End If

        If agent_id_list <> "" Then

            l_id_list = l_id_list & "agent.agent_id in (" & agent_id_list & ") "
        End If

        l_id_list = l_id_list & ")"
        If l_id_list <> "()" Then
            ' The OR group is appended after every ANDed filter and has no trailing " and ".
            ' Filters before it still end in " and ", so they join the group with and.
            l_select_statement = l_select_statement & l_id_list
        End If

        If l_get_count_only Then
            l_sql_command = "SELECT count(*) "
        Else
            l_sql_command = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns, "")
        End If

        ' belmemex_agent is the base table and every other table is left joined. Agents without an
        ' agent row or a role still appear unless a filter touches those tables, and an agent
        ' gives one row per role.
        l_sql_command = l_sql_command & " FROM belmemex_agent left join agent on belmemex_agent.agent_uuid=agent.agent_uuid left join agent_role on BelmeMex_agent.agent_uuid=agent_role.agent_uuid left join agent_role_type on agent_role.ag_role_db_site=agent_role_type.ag_role_db_site and agent_role.ag_role_db_id=agent_role_type.ag_role_db_id and agent_role.ag_role_type_code=agent_role_type.ag_role_type_code "

        If l_structure_only Then
            l_sql_command = l_sql_command & " where 1 = 2"
        Else
            If l_select_statement <> "" Then
                l_sql_command = l_sql_command & " where " & ClsUtil.removeLastAndORInString(l_select_statement)
            End If
        End If

        If l_get_count_only Then
            q_belmemex_belmemex_agent = _clsDBGlobs.GetCountOnly(sql_connection, l_sql_command, False, 0) ' Return the count of records.
        Else
            l_sqlCommand.CommandText = l_sql_command
            l_sqlCommand.Connection = sql_connection
            l_sql_data_adaptor.SelectCommand = l_sqlCommand
            l_sql_data_adaptor.Fill(return_dataset, "q_belmemex_belmemex_agent")
            q_belmemex_belmemex_agent = return_dataset.Tables("q_belmemex_belmemex_agent").Rows.Count
        End If
    End Function
    ''' <summary>
    ''' Reads ref_belmemex_rights_group. Filters apply to its columns.
    ''' </summary>
    Public Function q_belmemex_rights_group(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer

        Dim l_structure_only As Boolean
        Dim l_select_statement As String = ""

        Dim l_sqlCommand As New SqlCommand
        Dim l_sql_data_adaptor As New SqlDataAdapter

        Dim l_select_columns As String
        Dim l_counter As Integer

        '-- Build the 'where clause.
        Dim l_sql_command As String

        l_structure_only = False

        For l_counter = 0 To UBound(sql_parameters, 1)

            If sql_parameters(l_counter, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(l_counter, 0)))

                    ' COUNT_ONLY is dropped, because this query has no count path.
                    Case "COUNT_ONLY"

                    Case "STRUCTURE_ONLY"
                        If sql_parameters(l_counter, 1) = 1 Then
                            l_structure_only = True
                        End If

                    Case Else
                        l_select_statement = l_select_statement & "ref_belmemex_rights_group." & SqlColumn(sql_parameters(l_counter, 0)) & " =" & SqlLiteral(sql_parameters(l_counter, 1)) & " and "

                End Select
            End If
        Next
        l_select_columns = _clsDBGlobs.BuildSelectColumns(return_columns, "")

        ' The structure path keeps the same from and only appends where 1 = 2.
        l_sql_command = "SELECT " & l_select_columns & " FROM ref_belmemex_rights_group "
        If l_structure_only Then
            l_sql_command = l_sql_command & " where 1 = 2"
        Else
            If l_select_statement <> "" Then
                l_sql_command = l_sql_command & " where " & ClsUtil.removeLastAndORInString(l_select_statement)
            End If
        End If

        l_sqlCommand.CommandText = l_sql_command
        l_sqlCommand.Connection = sql_connection
        l_sql_data_adaptor.SelectCommand = l_sqlCommand
        l_sql_data_adaptor.Fill(return_dataset, "q_belmemex_rights_group")
        q_belmemex_rights_group = return_dataset.Tables("q_belmemex_rights_group").Rows.Count
    End Function
    ''' <summary>
    ''' Reads ref_belmemex_rights_id. Filters apply to its columns.
    ''' </summary>
    Public Function q_belmemex_rights_id(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer

        Dim l_structure_only As Boolean
        Dim l_select_statement As String = ""

        Dim l_sqlCommand As New SqlCommand
        Dim l_sql_data_adaptor As New SqlDataAdapter

        Dim l_select_columns As String
        Dim l_counter As Integer

        '-- Build the 'where clause.
        Dim l_sql_command As String

        l_structure_only = False

        For l_counter = 0 To UBound(sql_parameters, 1)
            If sql_parameters(l_counter, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(l_counter, 0)))

                    ' As in the rights group query, COUNT_ONLY is dropped, because there is no
                    ' count path.
                    Case "COUNT_ONLY"

                    Case "STRUCTURE_ONLY"
                        If sql_parameters(l_counter, 1) = 1 Then
                            l_structure_only = True
                        End If

                    Case Else
                        l_select_statement = l_select_statement & "ref_belmemex_rights_id." & SqlColumn(sql_parameters(l_counter, 0)) & " =" & SqlLiteral(sql_parameters(l_counter, 1)) & " and "

                End Select
            End If
        Next
        l_select_columns = _clsDBGlobs.BuildSelectColumns(return_columns, "")

        l_sql_command = "SELECT " & l_select_columns & " FROM ref_belmemex_rights_id "
        If l_structure_only Then
            l_sql_command = l_sql_command & " where 1 = 2"
        Else
            If l_select_statement <> "" Then
                l_sql_command = l_sql_command & " where " & ClsUtil.removeLastAndORInString(l_select_statement)
            End If
        End If

        l_sqlCommand.CommandText = l_sql_command
        l_sqlCommand.Connection = sql_connection
        l_sql_data_adaptor.SelectCommand = l_sqlCommand
        l_sql_data_adaptor.Fill(return_dataset, "q_belmemex_rights_id")
        q_belmemex_rights_id = return_dataset.Tables("q_belmemex_rights_id").Rows.Count
    End Function
    ''' <summary>
    ''' Reads agent_profile rows with filters on agent_profile columns. It has a structure path and
    ''' no count path.
    ''' </summary>
    Public Function q_belmemex_agent_profile_by_id(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer

        Dim l_structure_only As Boolean = False
        Dim l_sql_command As String
        Dim l_select_statement As String = ""

        Dim l_sqlCommand As New SqlCommand
        Dim l_sql_data_adaptor As New SqlDataAdapter

        Dim l_select_columns As String
        Dim l_counter As Integer

        '-- Build the 'where clause.
        For l_counter = 0 To UBound(sql_parameters, 1)
            If sql_parameters(l_counter, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(l_counter, 0)))

                    Case "COUNT_ONLY"

                    Case "STRUCTURE_ONLY"
                        If sql_parameters(l_counter, 1) = 1 Then
                            l_structure_only = True
                        End If


                    Case Else
                        ' For example, agent_uuid and 'u1' give agent_profile.[agent_uuid] ='u1'
                        ' and .
                        l_select_statement = l_select_statement & "agent_profile." & SqlColumn(sql_parameters(l_counter, 0)) & " =" & SqlLiteral(sql_parameters(l_counter, 1)) & " and "

                End Select
            End If
        Next

        l_select_columns = _clsDBGlobs.BuildSelectColumns(return_columns, "")


        l_sql_command = "SELECT " & l_select_columns & " FROM agent_profile "
        If l_structure_only Then
            l_sql_command = l_sql_command & "where 1 = 2"
        Else
            If l_select_statement <> "" Then
                l_sql_command = l_sql_command & " where " & ClsUtil.removeLastAndORInString(l_select_statement)
            End If
        End If

        l_sqlCommand.CommandText = l_sql_command
        l_sqlCommand.Connection = sql_connection
        l_sql_data_adaptor.SelectCommand = l_sqlCommand
        l_sql_data_adaptor.Fill(return_dataset, "q_belmemex_agent_profile_by_id")
        q_belmemex_agent_profile_by_id = return_dataset.Tables("q_belmemex_agent_profile_by_id").Rows.Count
    End Function
    ''' <summary>
    ''' Lists an agent's groups together with each group's sites. Keys other than the flags and
    ''' RSTAT_TYPE_CODE go into the where clause with no table prefix.
    ''' </summary>
    Public Function q_belmemex_agent_assigned_sites_and_groups(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer

        Dim l_where_clause As String = ""

        Dim l_sqlCommand As New SqlCommand
        Dim l_sql_data_adaptor As New SqlDataAdapter

        Dim l_counter As Integer
        Dim l_get_count_only As Boolean = False
        Dim l_structure_only As Boolean = False

        '-- Build the 'where clause.
        Dim l_sql_command As String = ""

        For l_counter = 0 To UBound(sql_parameters, 1)

            If sql_parameters(l_counter, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(l_counter, 0)))
                    Case "RSTAT_TYPE_CODE"
                        ' site is left joined, so an RSTAT_TYPE_CODE filter keeps only rows that
                        ' found a site. Unlike the agent lists, a value of 0 still adds a filter
                        ' here.
                        l_where_clause = l_where_clause & "site.rstat_type_code =" & SqlLiteral(sql_parameters(l_counter, 1)) & " and "

                    Case "COUNT_ONLY"
                        If sql_parameters(l_counter, 1) = 1 Then
                            l_get_count_only = True
                        End If

                    Case "STRUCTURE_ONLY"
                        If sql_parameters(l_counter, 1) = 1 Then
                            l_structure_only = True
                            ' Exit For stops the scan, so keys after STRUCTURE_ONLY, COUNT_ONLY
                            ' included, are never read. Filters gathered before it are not used
                            ' either.
                            Exit For
                        End If

                    Case Else
                        ' Names get no table prefix, so a key may carry its own. For example,
                        ' agent_on_group.agent_uuid and 'u1' give [agent_on_group].[agent_uuid]
                        ' ='u1' and .
                        l_where_clause = l_where_clause & SqlColumn(sql_parameters(l_counter, 0)) & " =" & SqlLiteral(sql_parameters(l_counter, 1)) & " and "

                End Select
            End If
        Next

        If l_get_count_only Then
            l_sql_command = "SELECT COUNT(*) "
        Else
            l_sql_command = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns, "")
        End If

        ' agent_on_group is the base table. A group with no site gives one row with NULL site
        ' columns, and a group with several sites gives one row per site.
        l_sql_command = l_sql_command & " FROM agent_on_group left join agent_group_on_site on agent_on_group.agent_group_id=agent_group_on_site.agent_group_id left join agent_group on  agent_on_group.agent_group_id=agent_group.agent_group_id left join site on agent_group_on_site.site_code = site.site_code "


        If l_structure_only Then
            l_sql_command = l_sql_command & " where 1 = 2"
        Else
            If l_where_clause <> "" Then
                l_sql_command = l_sql_command & " where " & ClsUtil.removeLastAndORInString(l_where_clause)
            End If
        End If

        If l_get_count_only Then
            q_belmemex_agent_assigned_sites_and_groups = _clsDBGlobs.GetCountOnly(sql_connection, l_sql_command, False, 0) ' Return the count of records.
        Else
            l_sqlCommand.CommandText = l_sql_command
            l_sqlCommand.Connection = sql_connection
            l_sql_data_adaptor.SelectCommand = l_sqlCommand
            l_sql_data_adaptor.Fill(return_dataset, "q_belmemex_agent_assigned_sites_and_groups")
            q_belmemex_agent_assigned_sites_and_groups = return_dataset.Tables("q_belmemex_agent_assigned_sites_and_groups").Rows.Count
        End If

    End Function
    ''' <summary>
    ''' Returns every agent uuid with a display alias, taken from two tables and combined with
    ''' UNION, which also removes duplicate rows. There are no filters and no column choice.
    ''' </summary>
    Public Function q_belmemex_db_agent_list(ByVal sql_connection As SqlConnection, Optional ByVal return_dataset As DataSet = Nothing) As Integer


        Dim l_sqlCommand As New SqlCommand
        Dim l_sql_data_adaptor As New SqlDataAdapter

        '-- Build the 'where clause.
        Dim l_sql_command As String = ""

        ' Both branches convert the uuid to varchar(70), so the two columns have one type. The
        ' alias is last_name, a comma and a space, then first_name, so A and B give "A, B".
        l_sql_command = "select convert(varchar(70),agent_uuid) as agent_uuid, last_name + ', ' + first_name as alias from belmemex_agent UNION select convert(varchar(70),agent_UUID) as agent_uuid,user_tag_ident as alias from eac_agent "
        l_sqlCommand.CommandText = l_sql_command
        l_sqlCommand.Connection = sql_connection
        l_sql_data_adaptor.SelectCommand = l_sqlCommand
        l_sql_data_adaptor.Fill(return_dataset, "q_belmemex_db_agent_list")
        q_belmemex_db_agent_list = return_dataset.Tables("q_belmemex_db_agent_list").Rows.Count

    End Function

    ''' <summary>
    ''' Returns the distinct site and uuid pairs in BelmeMex_test_event whose agent_uuid has no
    ''' agent row. There are no parameters.
    ''' </summary>
    Public Function q_belmemex_missing_test_event_agents(ByVal sql_connection As SqlConnection, Optional ByVal return_dataset As DataSet = Nothing) As Integer

        Dim l_sqlCommand As New SqlCommand
        Dim l_sql_data_adaptor As New SqlDataAdapter

        Dim l_sql_command_text As String

        l_sql_command_text = "select distinct org_agent_site, agent_uuid from BelmeMex_test_event where agent_uuid not in (select agent_uuid from agent )"
        l_sqlCommand.CommandText = l_sql_command_text
        l_sqlCommand.Connection = sql_connection
        l_sql_data_adaptor.SelectCommand = l_sqlCommand
        l_sql_data_adaptor.Fill(return_dataset, "q_belmemex_missing_test_event_agents")
        q_belmemex_missing_test_event_agents = return_dataset.Tables("q_belmemex_missing_test_event_agents").Rows.Count

    End Function
    ''' <summary>
    ''' Lists role types with a seat count each, followed by one extra row for agents found in
    ''' eac_agent. Filter keys apply to agent_role_type columns, and control keys are not
    ''' recognised.
    ''' </summary>
    Public Function q_belmemex_agent_types_logged_on(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer

        Dim l_select_statement As String = ""
        Dim l_counter As Integer

        Dim l_sqlCommand As New SqlCommand
        Dim l_sql_data_adaptor As New SqlDataAdapter

        Dim l_sql_command As String

        For l_counter = 0 To UBound(sql_parameters, 1)

            If sql_parameters(l_counter, 1) <> "" Then

                ' There is no Select Case, so every non-blank pair becomes an agent_role_type
                ' filter.
                l_select_statement = l_select_statement & "agent_role_type." & SqlColumn(sql_parameters(l_counter, 0)) & "=" & SqlLiteral(sql_parameters(l_counter, 1)) & " and "
            End If

        Next
        ' Builds the select list for the UNION's second branch: one constant per return_columns
        ' row, aliased with that row's second column, then count(*) as seat_count.
        Dim logon_count As String = ""
        For l_counter = 0 To return_columns.GetUpperBound(0)
            ' return_columns(row, 1) holds the column's name. Three names get fixed values, and
            ' any other name gets an empty string.
            Select Case return_columns(l_counter, 1).ToString().Trim().ToLower()
                Case "ag_role_db_site"
                    logon_count = logon_count & " '000003F0066FD34F' "
                Case "ag_role_type_code"
                    logon_count = logon_count & " 99  "
                Case "name"
                    logon_count = logon_count & " 'EAC Agent' "
                Case Else
                    logon_count = logon_count & " ''  "
            End Select
            logon_count = logon_count & " AS " & return_columns(l_counter, 1) & ","
        Next
        ' count(*) closes the list, so every constant before it ends with a comma.
        logon_count = logon_count & "count(*) as seat_count "


        Dim strColumns As String
        strColumns = _clsDBGlobs.BuildSelectColumns(return_columns, "")
        ' The derived table t counts agent_info rows per role type through agent_role. Agents with
        ' no role fall into a group with NULL keys, which the outer join never matches. ISNULL
        ' turns a role type with no logged-on agents into 0.
        l_sql_command = "SELECT " & strColumns & ", ISNULL(t.seat_count, 0 ) as seat_count from agent_role_type left join ( select agent_role_type.ag_role_db_site,agent_role_type.ag_role_db_id,agent_role_type.ag_role_type_code,agent_role_type.name as agent_type, count(agent_role_type.ag_role_type_code) as seat_count from agent_info left join agent_role on agent_role.agent_uuid=agent_info.agent_uuid left join agent_role_type on agent_role.ag_role_db_site= agent_role_type.ag_role_db_site and agent_role.ag_role_db_id=agent_role_type.ag_role_db_id and agent_role.ag_role_type_code=agent_role_type.ag_role_type_code group by agent_role_type.ag_role_type_code, agent_role_type.name, agent_role_type.ag_role_db_id,agent_role_type.ag_role_db_site ) t on  t.ag_role_db_site= agent_role_type.ag_role_db_site and t.ag_role_db_id=agent_role_type.ag_role_db_id and t.ag_role_type_code=agent_role_type.ag_role_type_code "

        ' The where clause sits before UNION, so it narrows only the role-type branch and never
        ' the extra row.
        If l_select_statement <> "" Then
            l_sql_command = l_sql_command & " where " & ClsUtil.removeLastAndORInString(l_select_statement)
        End If
        ' UNION needs the same number of columns in both branches; the second branch has one value
        ' per return_columns row plus seat_count. The order by sorts the combined rows, and UNION
        ' drops duplicate rows.
        l_sql_command = l_sql_command & "UNION select " & logon_count & "from agent_info inner join eac_agent on agent_info.agent_uuid=eac_agent.eac_uuid order by ag_role_type_code asc "
        l_sqlCommand.CommandText = l_sql_command
        l_sqlCommand.Connection = sql_connection
        l_sql_data_adaptor.SelectCommand = l_sqlCommand
        ' maxRecords 0 again means every row.
        l_sql_data_adaptor.Fill(return_dataset, 0, 0, "q_belmemex_agent_types_logged_on")


        q_belmemex_agent_types_logged_on = return_dataset.Tables("q_belmemex_agent_types_logged_on").Rows.Count

    End Function
    ''' <summary>
    ''' Lists roles with their agent, creation type and role type. AGENT_CREATION_ORIG_LIST becomes
    ''' an IN list on belmemex_agent, and other keys filter agent_role columns. COUNT_ONLY counts,
    ''' and there is no structure path.
    ''' </summary>
    Public Function q_belmemex_agent_account_settings_list(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer


        Dim l_get_count_only As Boolean = False
        Dim l_sql_command As String
        Dim l_select_statement As String = ""

        Dim l_sqlCommand As New SqlCommand
        Dim l_sql_data_adaptor As New SqlDataAdapter

        Dim l_counter As Integer

        For l_counter = 0 To UBound(sql_parameters, 1)
            If sql_parameters(l_counter, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(l_counter, 0)))

                    Case "COUNT_ONLY"
                        If sql_parameters(l_counter, 1) = 1 Then
                            l_get_count_only = True
                        End If

                    Case "AGENT_CREATION_ORIG_LIST"
                        Dim orig_list() As String = sql_parameters(l_counter, 1).ToString().Split(",")
                        For i As Integer = 0 To orig_list.Length - 1
                            ' Items are trimmed, stripped of quotes, then quoted, so " 1, 2" gives
                            ' in ('1','2').
                            orig_list(i) = SqlLiteral(orig_list(i).Trim().Replace("'", ""))
                        Next
                        l_select_statement = l_select_statement & "belmemex_agent.agent_creation_orig in (" & String.Join(",", orig_list) & ") and "

                    Case Else
                        ' For example, agent_uuid and 'u1' give agent_role.[agent_uuid] ='u1' and
                        ' .
                        l_select_statement = l_select_statement & "agent_role." & SqlColumn(sql_parameters(l_counter, 0)) & " =" & SqlLiteral(sql_parameters(l_counter, 1)) & " and "

                End Select
            End If
        Next
        If l_get_count_only Then
            l_sql_command = "SELECT COUNT(*) "
        Else
            l_sql_command = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns, "")
        End If

        ' belmemex_agent is left joined, so a creation-origin filter drops roles that have no
        ' belmemex_agent row.
        l_sql_command = l_sql_command & " FROM agent_role left join belmemex_agent on agent_role.agent_uuid=belmemex_agent.agent_uuid left join agent on agent.agent_uuid=belmemex_agent.agent_uuid left join ref_belmemex_agent_creation_type on belmemex_agent.agent_creation_orig=ref_belmemex_agent_creation_type.agent_creation_orig left join agent_role_type on agent_role.ag_role_db_site=agent_role_type.ag_role_db_site and agent_role.ag_role_db_id=agent_role_type.ag_role_db_id and agent_role.ag_role_type_code=agent_role_type.ag_role_type_code "

        If l_select_statement <> "" Then
            l_sql_command = l_sql_command & " where " & ClsUtil.removeLastAndORInString(l_select_statement)
        End If


        If l_get_count_only Then
            q_belmemex_agent_account_settings_list = _clsDBGlobs.GetCountOnly(sql_connection, l_sql_command, False, 0) ' Return the count of records.
        Else
            l_sqlCommand.CommandText = l_sql_command
            l_sqlCommand.Connection = sql_connection
            l_sql_data_adaptor.SelectCommand = l_sqlCommand
            l_sql_data_adaptor.Fill(return_dataset, "q_belmemex_agent_account_settings_list")
            q_belmemex_agent_account_settings_list = return_dataset.Tables("q_belmemex_agent_account_settings_list").Rows.Count
        End If
    End Function

    ''' <summary>
    ''' The agents' time-zone settings (getTZInfo): every tz_info row, filled as "tz_info", the table
    ''' editTZInfo writes back (update_tz_info). COUNT_ONLY as in the other queries.
    ''' </summary>
    Public Function q_belmemex_tz_info(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim l_count_only As Boolean = False
        For l_counter As Integer = 0 To UBound(sql_parameters, 1)
            ' Only COUNT_ONLY is read, and here its value is compared with the string "1". Other
            ' keys, filters included, are ignored.
            If UCase(RTrim(sql_parameters(l_counter, 0))) = "COUNT_ONLY" AndAlso sql_parameters(l_counter, 1) = "1" Then l_count_only = True
        Next
        Dim l_sqlCommand As New SqlCommand
        l_sqlCommand.Connection = sql_connection
        If l_count_only Then
            l_sqlCommand.CommandText = "Select count(*) from tz_info"
            ' ExecuteScalar does not open the connection, so this path needs sql_connection
            ' already open. The Fill path below opens a closed connection and closes it again
            ' itself.
            Return CInt(l_sqlCommand.ExecuteScalar())
        End If
        l_sqlCommand.CommandText = "Select " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " from tz_info"
        Dim l_sql_data_adaptor As New SqlDataAdapter(l_sqlCommand)
        ' The table is named tz_info, not after the function as in the other queries.
        l_sql_data_adaptor.Fill(return_dataset, "tz_info")
        Return return_dataset.Tables("tz_info").Rows.Count
    End Function

    ''' <summary>
    ''' The roles of the agents in one group (getAgentGroupRoleList): agent_role rows of the agents that
    ''' agent_on_group puts in GROUP_ID, with the group's key. COUNT_ONLY as in the other queries.
    ''' </summary>
    Public Function q_belmemex_agent_group_role_list(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim l_count_only As Boolean = False
        Dim l_sqlCommand As New SqlCommand
        Dim l_where As String = ""
        For l_counter As Integer = 0 To UBound(sql_parameters, 1)
            ' Blank values are skipped before the keys are read.
            If sql_parameters(l_counter, 1) = "" Then Continue For
            Select Case UCase(RTrim(sql_parameters(l_counter, 0)))
                Case "COUNT_ONLY"
                    If sql_parameters(l_counter, 1) = "1" Then l_count_only = True
                Case "GROUP_ID"
                    ' The group id is sent as a parameter, not spliced into the text. Without
                    ' GROUP_ID there is no where clause, and every role of every agent in any
                    ' group is returned, once per membership.
                    l_where = " where agent_on_group.agent_group_id = @group_id"
                    l_sqlCommand.Parameters.AddWithValue("@group_id", CStr(sql_parameters(l_counter, 1)))
            End Select
        Next
        ' The inner join keeps only the roles of agents that belong to some group.
        Dim l_from As String = " from agent_role inner join agent_on_group on agent_on_group.agent_uuid = agent_role.agent_uuid" & l_where
        l_sqlCommand.Connection = sql_connection
        If l_count_only Then
            l_sqlCommand.CommandText = "Select count(*)" & l_from
            ' This path has the same open-connection need as the tz_info count.
            Return CInt(l_sqlCommand.ExecuteScalar())
        End If
        ' The list path reuses the same command, so the @group_id parameter added in the loop is
        ' still attached.
        l_sqlCommand.CommandText = "Select " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & l_from
        Dim l_sql_data_adaptor As New SqlDataAdapter(l_sqlCommand)
        l_sql_data_adaptor.Fill(return_dataset, "q_belmemex_agent_group_role_list")
        Return return_dataset.Tables("q_belmemex_agent_group_role_list").Rows.Count
    End Function

    ''' <summary>
    ''' An empty agent group row set (getGroupTemplate), filled as the group list's table
    ''' q_belmemex_agent_group_list in data set getAgentGroupList, as createAgentGroup's insert
    ''' definition names them. The parameters are not read.
    ''' </summary>
    Public Function q_belmemex_agent_group_tmp(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        ' The table name matches the one q_belmemex_agent_group_list fills, so both fill one
        ' DataTable when they share a DataSet, and the count then includes any group rows already
        ' there.
        Dim l_sqlCommand As New SqlCommand("Select " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " from agent_group where 1 = 2", sql_connection)
        Dim l_sql_data_adaptor As New SqlDataAdapter(l_sqlCommand)
        l_sql_data_adaptor.Fill(return_dataset, "q_belmemex_agent_group_list")
        Return return_dataset.Tables("q_belmemex_agent_group_list").Rows.Count
    End Function

    ''' <summary>
    ''' The number of seats taken (getLicensedSeatCount): the agent_info rows of the network (site_code
    ''' '0') whose logon mode takes a seat (not 8, 6 or 3), counted as the main program's seat check
    ''' counts them. Only a count: the licensed number itself comes from the licence.
    ''' </summary>
    Public Function q_belmemex_licensed_seat_count(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        ' ExecuteScalar needs sql_connection already open. sql_parameters, return_columns and
        ' return_dataset are not read, and the count is returned through CInt.
        Dim l_sqlCommand As New SqlCommand("Select count(*) from agent_info where site_code = @site_code and logon_mode not in (8, 6, 3)", sql_connection)
        l_sqlCommand.Parameters.AddWithValue("@site_code", "0")
        Return CInt(l_sqlCommand.ExecuteScalar())
    End Function

End Class
End Namespace

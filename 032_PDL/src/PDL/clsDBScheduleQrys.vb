' Builds and runs SELECT statements over schedule, schedule-configuration, audit, site and
' engineering-unit tables, and one DELETE. Every method is driven by a two-column array of
' name/value pairs. Most query methods follow one pattern. They loop over the pairs, turn control
' names such as COUNT_ONLY and STRUCTURE_ONLY into flags, turn every other non-empty pair into a
' clause, and then choose a structure-only, count or column-list statement. The older methods
' splice values in through SqlLiteral and names through SqlName, while FillTableQuery, the segment
' and engineering-unit queries and delete_as_schedule send values as command parameters. Count
' requests return a number from clsDBGlobals.GetCountOnly or ExecuteScalar; other requests fill a
' named table in the caller's DataSet and return that table's row count.
Imports System.Data.SqlClient
Imports BelmeMex_csSql
Namespace PDL
Public Class clsDBScheduleQrys
    ''' <summary>
    ''' Created once per clsDBScheduleQrys instance. Every query method uses it for
    ''' BuildSelectColumns on the caller's return_columns, and most count paths also use it for
    ''' GetCountOnly.
    ''' </summary>
    Dim _clsDBGlobs As New clsDBGlobals

    ''' <summary>
    ''' Turns a value into a T-SQL string literal: CStr converts the value, every single quote is
    ''' doubled and the result is wrapped in quotes, so it's becomes 'it''s'. Numbers come out
    ''' quoted too, and SQL Server converts the literal to the compared column's type. CStr formats
    ''' a Date with the current culture, so the date text SQL Server receives depends on that
    ''' culture.
    ''' </summary>
    Private Shared Function SqlLiteral(ByVal value As Object) As String
        Return "'" & CStr(value).Replace("'", "''") & "'"
    End Function

    ''' <summary>
    ''' Makes a bracket-quoted identifier: the name is trimmed on both sides, each ] is doubled and
    ''' the whole is wrapped in [ ], so ' gmt]x ' becomes [gmt]]x]. Callers put a table prefix in
    ''' front of it, giving as_schedule.[status] for a pair named status.
    ''' </summary>
    Private Shared Function SqlName(ByVal name As Object) As String
        Return "[" & Trim(CStr(name)).Replace("]", "]]") & "]"
    End Function
    ''' <summary>
    ''' Lists as_schedule rows joined to their asset, to the agent in by_agent_uuid (agent) and to
    ''' the agent in assigned_agent_uuid (agent_1), with DISTINCT over the chosen columns.
    ''' GMT_SCHED_MIN/MAX bound gmt_scheduled and GMT_CREATED_MIN/MAX bound gmt_created, both
    ''' inclusive; every other non-empty name becomes an equality on an as_schedule column. Returns
    ''' the count in count mode, and otherwise the number of rows in table
    ''' q_belmemex_as_sched_by_asset.
    ''' </summary>
    Public Function q_belmemex_as_sched_by_asset(ByVal sql_connection As SqlConnection,
                                                    ByVal sql_parameters(,) As Object,
                                                    ByVal return_columns(,) As Object,
                                                    Optional ByVal return_dataset As DataSet = Nothing) As Integer

        Dim sSelect As String
        ' Collects the clauses, each ending in ' and '. It stays empty when no pair has a value,
        ' and then no WHERE is added at all.
        Dim sWhere As String = ""
        Dim lIndex As Integer
        Dim cmd As New SqlCommand
        Dim sqlDataAdapter As New SqlDataAdapter
        Dim count_only_request As Boolean
        Dim structure_only_request As Boolean
        Dim structure_only_value As Boolean = False
        'structure_only code
        Dim lReturn_Value As Integer

        ' The array is read as rows of (name, value). UBound gives the last index of the first
        ' dimension, so a 3-by-2 array visits rows 0, 1 and 2. A row with an empty value is
        ' skipped whatever its name, so COUNT_ONLY with '' is the same as leaving it out.
        For lIndex = 0 To UBound(sql_parameters)
            ' Only add selection criteria if we have a value
            If sql_parameters(lIndex, 1) <> "" Then

                ' Names match without regard to case and ignore trailing blanks, so 'gmt_sched_min
                ' ' selects GMT_SCHED_MIN. A leading blank stops a control name from matching, and
                ' that pair falls to Case Else, where SqlName trims it.
                Select Case UCase(RTrim(sql_parameters(lIndex, 0)))
                    ' COUNT_ONLY takes effect only when its value compares equal to 1. Any other
                    ' non-empty value leaves list mode on, and the pair adds no clause either way.
                    Case "COUNT_ONLY"
                        'count only code
                        If sql_parameters(lIndex, 1) = 1 Then count_only_request = True
                    ' STRUCTURE_ONLY with value 1 selects the empty-table statement below; all
                    ' clauses gathered in sWhere are then left unused.
                    Case "STRUCTURE_ONLY"
                        'structure_only code
                        If sql_parameters(lIndex, 1) = 1 Then structure_only_value = True
                    Case "GMT_SCHED_MIN"
                        ' Inclusive bounds: with GMT_SCHED_MIN 10 and GMT_SCHED_MAX 20, schedules
                        ' at exactly 10 or 20 are kept, because >= and <= are used.
                        sWhere &= "as_schedule.gmt_scheduled >= " & SqlLiteral(sql_parameters(lIndex, 1)) & " and "
                    Case "GMT_SCHED_MAX"
                        sWhere &= "as_schedule.gmt_scheduled <= " & SqlLiteral(sql_parameters(lIndex, 1)) & " and "
                    Case "GMT_CREATED_MIN"
                        sWhere &= "as_schedule.gmt_created >= " & SqlLiteral(sql_parameters(lIndex, 1)) & " and "
                    Case "GMT_CREATED_MAX"
                        sWhere &= "as_schedule.gmt_created <= " & SqlLiteral(sql_parameters(lIndex, 1)) & " and "

                    Case Else
                        ' Any other name becomes an equality on the as_schedule column of that
                        ' name, so a row ('asset_UUID', x) adds as_schedule.[asset_UUID] ='x' and.
                        ' A name that is no column of as_schedule reaches SQL Server as one and is
                        ' rejected there when the statement runs.
                        sWhere &= "as_schedule." & SqlName(sql_parameters(lIndex, 0)) & " =" & SqlLiteral(sql_parameters(lIndex, 1)) & " and "
                End Select
            End If
        Next lIndex
        '
        '  Define the User Select Statement based on the query type, basic or distinct
        '
        '  First do familieis, then status, then triage and then calibration.
        '
        '   by asset is based upon the as_schedule filed, not the current one at the asset

        If structure_only_value = True Then
            ' The condition 1 = 2 is never true, so no rows come back, while Fill still builds the
            ' as_schedule columns in the target table. The joined asset and agent columns are not
            ' part of this shape.
            sSelect = "Select * FROM as_schedule where 1 = 2"
        Else
            If count_only_request = True Then
                ' The count reads as_schedule alone, without the joins or DISTINCT of the list
                ' statement. It counts the schedule rows that pass the filters, even where the
                ' list would drop or merge some of them.
                sSelect = "Select count(*) from as_schedule"
            Else
                ' DISTINCT applies to the whole chosen column list. All three joins are inner, so
                ' a schedule without a matching asset, creating agent or assigned agent is not
                ' listed. agent and agent_1 are two aliases of the same table, one for each role.
                sSelect = "Select DISTINCT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") _
                & " FROM as_schedule INNER JOIN  asset ON as_schedule.asset_UUID =asset.UUID  INNER JOIN agent ON as_schedule.by_agent_uuid = agent.agent_uuid INNER JOIN agent AS agent_1 ON as_schedule.assigned_agent_uuid= agent_1.agent_uuid"

            End If
            ' The filter is added only when at least one clause was built. The joined string,
            ' which carries one trailing ' and ', goes through ClsUtil.removeLastAndORInString
            ' before it follows where.
            If sWhere <> "" Then
                sSelect = sSelect & " where " & ClsUtil.removeLastAndORInString(sWhere)

            End If
        End If
        ' The count flag picks the execution path even when structure mode is also set;
        ' GetCountOnly then receives the 1 = 2 statement.
        If count_only_request = True Then
            ' The value from GetCountOnly is returned as it is, and return_dataset is not touched
            ' on this path.
            lReturn_Value = _clsDBGlobs.GetCountOnly(sql_connection, sSelect, False, 0L)
            q_belmemex_as_sched_by_asset = lReturn_Value

        Else
            '
            cmd.CommandText = sSelect
            cmd.Connection = sql_connection
            sqlDataAdapter.SelectCommand = cmd
            ' Outside count mode return_dataset must be a DataSet, since Fill and the Tables
            ' lookup both use it. Fill adds the rows to a table named after the method and creates
            ' that table if it is absent. If the table already holds rows from an earlier call,
            ' the new rows are added after them and the returned count includes both.
            sqlDataAdapter.Fill(return_dataset, "q_belmemex_as_sched_by_asset")
            '
            '  Problem as u go thru the code in this routine,
            '
            q_belmemex_as_sched_by_asset = return_dataset.Tables("q_belmemex_as_sched_by_asset").Rows.Count

        End If
        ' any belmemex asset query will call with just the return value
        '
    End Function
    ''' <summary>
    ''' Uses the same statement shapes as q_belmemex_as_sched_by_asset, but without DISTINCT, and
    ''' the created-date keys are GMT_SCHED_CREATED_MIN/MAX. A GMT_CREATED_MIN pair has no special
    ''' meaning here: it falls to Case Else and becomes a test on a column named GMT_CREATED_MIN.
    ''' Rows fill table q_belmemex_as_schedule.
    ''' </summary>
    Public Function q_belmemex_as_schedule(ByVal sql_connection As SqlConnection,
                                             ByVal sql_parameters(,) As Object,
                                             ByVal return_columns(,) As Object,
                                             Optional ByVal return_dataset As DataSet = Nothing) As Integer

        Dim sSelect As String
        Dim sWhere As String = ""
        Dim lIndex As Integer
        Dim cmd As New SqlCommand
        Dim sqlDataAdapter As New SqlDataAdapter
        Dim count_only_request As Boolean
        Dim structure_only_request As Boolean
        Dim structure_only_value As Boolean = False
        'structure_only code
        Dim lReturn_Value As Integer

        ' Each array row is a (name, value) pair; an empty value skips the row, control names
        ' included.
        For lIndex = 0 To UBound(sql_parameters)
            ' Only add selection criteria if we have a value
            If sql_parameters(lIndex, 1) <> "" Then

                Select Case UCase(RTrim(sql_parameters(lIndex, 0)))
                    Case "COUNT_ONLY"
                        'count only code
                        If sql_parameters(lIndex, 1) = 1 Then count_only_request = True
                    Case "STRUCTURE_ONLY"
                        'structure_only code
                        If sql_parameters(lIndex, 1) = 1 Then structure_only_value = True
                    Case "GMT_SCHED_MIN"
                        sWhere &= "as_schedule.gmt_scheduled >= " & SqlLiteral(sql_parameters(lIndex, 1)) & " and "
                    Case "GMT_SCHED_MAX"
                        sWhere &= "as_schedule.gmt_scheduled <= " & SqlLiteral(sql_parameters(lIndex, 1)) & " and "
                    ' This is the created-date range on as_schedule.gmt_created, and it is
                    ' inclusive at both ends like the scheduled range above.
                    Case "GMT_SCHED_CREATED_MIN"
                        sWhere &= "as_schedule.gmt_created >= " & SqlLiteral(sql_parameters(lIndex, 1)) & " and "
                    Case "GMT_SCHED_CREATED_MAX"
                        sWhere &= "as_schedule.gmt_created <= " & SqlLiteral(sql_parameters(lIndex, 1)) & " and "

                    Case Else
                        sWhere &= "as_schedule." & SqlName(sql_parameters(lIndex, 0)) & " =" & SqlLiteral(sql_parameters(lIndex, 1)) & " and "
                End Select
            End If
        Next lIndex
        '
        '  Define the User Select Statement based on the query type, basic or distinct
        '
        '  First do familieis, then status, then triage and then calibration.

        If structure_only_value = True Then
            ' Structure mode returns the as_schedule column set with no rows; the joined asset and
            ' agent columns of the list statement are not part of it.
            sSelect = "Select * FROM as_schedule where 1 = 2"
        Else
            If count_only_request = True Then
                ' Counts plain as_schedule rows; the three inner joins of the list statement are
                ' not applied to the count.
                sSelect = "Select count(*) FROM as_schedule "
            Else
                ' There is no DISTINCT here, so two schedules with identical values in every
                ' chosen column give two rows.
                sSelect = "Select " & _clsDBGlobs.BuildSelectColumns(return_columns, "") _
                & " FROM as_schedule INNER JOIN  asset ON as_schedule.asset_UUID= asset.UUID  INNER JOIN agent ON as_schedule.by_agent_uuid = agent.agent_uuid INNER JOIN agent AS agent_1 ON as_schedule.assigned_agent_uuid = agent_1.agent_uuid"
            End If
            If sWhere <> "" Then
                sSelect = sSelect & " where " & ClsUtil.removeLastAndORInString(sWhere)
            End If
        End If
        ' Count mode returns the GetCountOnly value unchanged and leaves return_dataset untouched.
        If count_only_request = True Then
            lReturn_Value = _clsDBGlobs.GetCountOnly(sql_connection, sSelect, False, 0L)
            q_belmemex_as_schedule = lReturn_Value

        Else
            '
            cmd.CommandText = sSelect
            cmd.Connection = sql_connection
            sqlDataAdapter.SelectCommand = cmd
            ' Rows go to table q_belmemex_as_schedule. Earlier rows already in that table stay and
            ' are counted too.
            sqlDataAdapter.Fill(return_dataset, "q_belmemex_as_schedule")
            '
            '  Problem as u go thru the code in this routine,
            '
            q_belmemex_as_schedule = return_dataset.Tables("q_belmemex_as_schedule").Rows.Count
        End If

    End Function
    ''' <summary>
    ''' Lists as_schedule rows with the same three inner joins as the other schedule lists.
    ''' COUNT_ONLY and STRUCTURE_ONLY are the only control names, and there are no range keys. Every
    ''' other non-empty pair, agent columns included, is an exact equality on as_schedule. Rows fill
    ''' q_belmemex_as_sched_by_agent.
    ''' </summary>
    Public Function q_belmemex_as_sched_by_agent(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim sSelect As String
        Dim sWhere As String = ""
        Dim lIndex As Integer
        Dim cmd As New SqlCommand

        Dim sqlDataAdapter As New SqlDataAdapter
        Dim count_only_request As Boolean
        Dim structure_only_value As Boolean = False
        'structure_only code
        Dim lReturn_Value As Integer


        ' Array order sets only the order of the clauses; they are all joined with AND, so the
        ' order does not change the result.
        For lIndex = 0 To UBound(sql_parameters)
            ' Only add selection criteria if we have a value
            If sql_parameters(lIndex, 1) <> "" Then

                Select Case UCase(RTrim(sql_parameters(lIndex, 0)))
                    Case "COUNT_ONLY"
                        'count only code
                        If sql_parameters(lIndex, 1) = 1 Then count_only_request = True
                    Case "STRUCTURE_ONLY"
                        'structure_only CODE
                        If sql_parameters(lIndex, 1) = 1 Then structure_only_value = True
                    Case Else
                        ' A row ('by_agent_uuid', u) gives as_schedule.[by_agent_uuid] ='u' and,
                        ' which is the only way to narrow this list to one agent.
                        sWhere &= "as_schedule." & SqlName(sql_parameters(lIndex, 0)) & " =" & SqlLiteral(sql_parameters(lIndex, 1)) & " and "
                End Select
            End If
        Next lIndex
        '
        '  Define the User Select Statement based on the query type, basic or distinct
        '
        '  First do familieis, then status, then triage and then calibration.
        '
        If structure_only_value = True Then
            sSelect = "Select * FROM as_schedule where 1 = 2"
        Else
            If count_only_request = True Then
                ' The count reads as_schedule without the joins, so it can be higher than the
                ' number of listed rows when an asset or agent row is missing.
                sSelect = "Select count(*) from as_schedule"
            Else
                ' The join text spans continuation lines, and each piece starts or ends with a
                ' space so that words from adjacent pieces do not run together.
                sSelect = "Select " & _clsDBGlobs.BuildSelectColumns(return_columns, "") _
                & " FROM as_schedule " _
                & " INNER JOIN asset ON as_schedule.asset_UUID= asset.UUID " _
                & " INNER JOIN agent ON as_schedule.by_agent_uuid = agent.agent_uuid  " _
                & " INNER JOIN agent AS agent_1 ON as_schedule.assigned_agent_uuid = agent_1.agent_uuid"

            End If
            If sWhere <> "" Then
                sSelect = sSelect & " where " & ClsUtil.removeLastAndORInString(sWhere)
            End If
        End If

        If count_only_request = True Then
            ' In count mode the GetCountOnly value is the return value, and no DataSet is needed.
            lReturn_Value = _clsDBGlobs.GetCountOnly(sql_connection, sSelect, False, 0L)
            q_belmemex_as_sched_by_agent = lReturn_Value

        Else
            '
            cmd.CommandText = sSelect
            cmd.Connection = sql_connection
            sqlDataAdapter.SelectCommand = cmd
            ' The fill table is named after the method, and its row count, including any rows from
            ' earlier fills, is returned.
            sqlDataAdapter.Fill(return_dataset, "q_belmemex_as_sched_by_agent")
            '
            '  Problem as u go thru the code in this routine,
            '
            q_belmemex_as_sched_by_agent = return_dataset.Tables("q_belmemex_as_sched_by_agent").Rows.Count
        End If
    End Function
    ''' <summary>
    ''' Uses the same statements, filters and return rules as q_belmemex_as_sched_by_agent. Only the
    ''' fill table name differs, so the results of both methods can sit side by side in one DataSet.
    ''' </summary>
    Public Function q_belmemex_as_sched_by_assigned_agent(ByVal sql_connection As SqlConnection,
                                                            ByVal sql_parameters(,) As Object,
                                                            ByVal return_columns(,) As Object,
                                                            Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim sSelect As String
        Dim sWhere As String = ""
        Dim lIndex As Integer
        Dim cmd As New SqlCommand

        Dim sqlDataAdapter As New SqlDataAdapter
        Dim count_only_request As Boolean
        Dim structure_only_value As Boolean = False
        'structure_only code
        Dim lReturn_Value As Integer


        ' Rows with an empty value are skipped; the rest are either the two control names or
        ' column equalities.
        For lIndex = 0 To UBound(sql_parameters)
            ' Only add selection criteria if we have a value
            If sql_parameters(lIndex, 1) <> "" Then

                Select Case UCase(RTrim(sql_parameters(lIndex, 0)))
                    Case "COUNT_ONLY"
                        'count only code
                        If sql_parameters(lIndex, 1) = 1 Then count_only_request = True
                    Case "STRUCTURE_ONLY"
                        'structure_only CODE
                        If sql_parameters(lIndex, 1) = 1 Then structure_only_value = True
                    Case Else
                        ' A restriction on assigned_agent_uuid comes only from a pair with that
                        ' name, which becomes as_schedule.[assigned_agent_uuid] ='value'.
                        sWhere &= "as_schedule." & SqlName(sql_parameters(lIndex, 0)) & " =" & SqlLiteral(sql_parameters(lIndex, 1)) & " and "
                End Select
            End If
        Next lIndex
        '
        '  Define the User Select Statement based on the query type, basic or distinct
        '
        '  First do familieis, then status, then triage and then calibration.
        '
        If structure_only_value = True Then
            sSelect = "Select * FROM as_schedule where 1 = 2"
        Else
            If count_only_request = True Then
                ' The count ignores the asset and agent joins, so schedules missing those rows are
                ' counted but not listed.
                sSelect = "Select count(*) from as_schedule"
            Else
                ' There is no DISTINCT here, so identical column combinations from different
                ' schedules each give a row.
                sSelect = "Select " & _clsDBGlobs.BuildSelectColumns(return_columns, "") _
                & " FROM as_schedule " _
                & " INNER JOIN asset ON as_schedule.asset_UUID= asset.UUID  " _
                & " INNER JOIN agent ON as_schedule.by_agent_uuid = agent.agent_uuid " _
                & " INNER JOIN agent AS agent_1 ON as_schedule.assigned_agent_uuid = agent_1.agent_uuid"
            End If
            If sWhere <> "" Then
                sSelect = sSelect & " where " & ClsUtil.removeLastAndORInString(sWhere)
            End If
        End If

        If count_only_request = True Then
            lReturn_Value = _clsDBGlobs.GetCountOnly(sql_connection, sSelect, False, 0L)
            q_belmemex_as_sched_by_assigned_agent = lReturn_Value

        Else
            '
            cmd.CommandText = sSelect
            cmd.Connection = sql_connection
            sqlDataAdapter.SelectCommand = cmd
            ' Rows go to table q_belmemex_as_sched_by_assigned_agent, and the table's total row
            ' count is returned.
            sqlDataAdapter.Fill(return_dataset, "q_belmemex_as_sched_by_assigned_agent")
            '
            '  Problem as u go thru the code in this routine,
            '
            q_belmemex_as_sched_by_assigned_agent = return_dataset.Tables("q_belmemex_as_sched_by_assigned_agent").Rows.Count
        End If
    End Function
    ''' <summary>
    ''' Lists as_schedule_config rows joined to the agent in by_agent_uuid. GMT_CREATED_MIN/MAX
    ''' bound gmt_created, ACTIVE_ONLY with value 1 adds rstat_type_code = 1, and other pairs are
    ''' equalities on as_schedule_config columns. ACTIVE_ONLY is added after the count or list head
    ''' is chosen, so it narrows the count as well.
    ''' </summary>
    Public Function q_belmemex_as_sched_config_list(ByVal sql_connection As SqlConnection,
                                                      ByVal sql_parameters(,) As Object,
                                                      ByVal return_columns(,) As Object,
                                                      Optional ByVal return_dataset As DataSet = Nothing) As Integer

        Dim sSelect As String
        Dim sWhere As String = ""
        Dim lIndex As Integer
        Dim cmd As New SqlCommand
        Dim sqlDataAdapter As New SqlDataAdapter
        Dim count_only_request As Boolean
        Dim structure_only_request As Boolean
        Dim active_only_request As Boolean
        Dim structure_only_value As Boolean = False

        Dim lReturn_Value As Integer

        For lIndex = 0 To UBound(sql_parameters)
            ' Only add selection criteria if we have a value
            If sql_parameters(lIndex, 1) <> "" Then

                Select Case UCase(RTrim(sql_parameters(lIndex, 0)))
                    Case "COUNT_ONLY"
                        'count only code
                        If sql_parameters(lIndex, 1) = 1 Then count_only_request = True
                    Case "STRUCTURE_ONLY"
                        'structure_only code
                        If sql_parameters(lIndex, 1) = 1 Then structure_only_value = True
                    ' ACTIVE_ONLY adds no clause in the loop. It only sets the flag, which is read
                    ' once the WHERE text is built.
                    Case "ACTIVE_ONLY"
                        'active_only code
                        If sql_parameters(lIndex, 1) = 1 Then active_only_request = True
                    Case "GMT_CREATED_MIN"
                        sWhere &= "as_schedule_config.gmt_created >= " & SqlLiteral(sql_parameters(lIndex, 1)) & " and "

                    Case "GMT_CREATED_MAX"
                        sWhere &= "as_schedule_config.gmt_created <= " & SqlLiteral(sql_parameters(lIndex, 1)) & " and "
                    Case Else
                        sWhere &= "as_schedule_config." & SqlName(sql_parameters(lIndex, 0)) & " =" & SqlLiteral(sql_parameters(lIndex, 1)) & " and "
                End Select
            End If
        Next lIndex
        '
        '  Define the User Select Statement based on the query type, basic or distinct
        '
        '  First do familieis, then status, then triage and then calibration.
        '
        If structure_only_value = True Then
            ' Structure mode returns the as_schedule_config columns with no rows, and both the
            ' filters and ACTIVE_ONLY are left out.
            sSelect = "Select * FROM as_schedule_config where 1 = 2"
        Else
            If count_only_request = True Then
                ' The count reads as_schedule_config alone, so the agent join of the list does not
                ' apply to it.
                sSelect = "Select count(*) FROM as_schedule_config "
            Else
                ' The inner join to agent drops configurations whose by_agent_uuid has no agent
                ' row.
                sSelect = "Select " & _clsDBGlobs.BuildSelectColumns(return_columns, "") _
            & " FROM as_schedule_config  INNER JOIN agent ON as_schedule_config.by_agent_uuid = agent.agent_uuid "


            End If
            ' ACTIVE_ONLY joins an existing filter with AND, or starts a WHERE when there is none.
            ' With ('name','x') and ACTIVE_ONLY 1 the tail is where <name filter> AND
            ' as_schedule_config.rstat_type_code = 1. With ACTIVE_ONLY alone the tail is where
            ' as_schedule_config.rstat_type_code = 1.
            If sWhere <> "" Then
                sSelect = sSelect & " where " & ClsUtil.removeLastAndORInString(sWhere)
                If active_only_request = True Then sSelect &= " AND as_schedule_config.rstat_type_code = 1 "
            Else
                If active_only_request = True Then sSelect &= " where as_schedule_config.rstat_type_code = 1 "
            End If
        End If

        If count_only_request = True Then
            ' Count mode hands the full statement, ACTIVE_ONLY included, to GetCountOnly and
            ' returns its value.
            lReturn_Value = _clsDBGlobs.GetCountOnly(sql_connection, sSelect, False, 0L)
            q_belmemex_as_sched_config_list = lReturn_Value

        Else
            '
            cmd.CommandText = sSelect
            cmd.Connection = sql_connection
            sqlDataAdapter.SelectCommand = cmd
            ' Rows fill q_belmemex_as_sched_config_list, and that table's row count is returned.
            sqlDataAdapter.Fill(return_dataset, "q_belmemex_as_sched_config_list")
            '
            '  Problem as u go thru the code in this routine,
            '
            q_belmemex_as_sched_config_list = return_dataset.Tables("q_belmemex_as_sched_config_list").Rows.Count
        End If
    End Function

    ''' <summary>
    ''' Lists as_schedule_config_items rows joined to their creating agent and to the
    ''' engineering-unit type named by the item's first_eu_db_site, first_eu_db_id and
    ''' first_eu_type_code. Count and list share the same FROM and joins, so here the count matches
    ''' the rows a list call would return. GMT_CREATED_MIN/MAX bound gmt_created; other pairs filter
    ''' item columns.
    ''' </summary>
    Public Function q_belmemex_as_sched_config_item_list(ByVal sql_connection As SqlConnection,
                                                     ByVal sql_parameters(,) As Object,
                                                     ByVal return_columns(,) As Object,
                                                     Optional ByVal return_dataset As DataSet = Nothing) As Integer

        Dim sSelect As String
        Dim sWhere As String = ""
        Dim lIndex As Integer
        Dim cmd As New SqlCommand
        Dim sqlDataAdapter As New SqlDataAdapter
        Dim count_only_request As Boolean
        Dim structure_only_request As Boolean
        Dim structure_only_value As Boolean = False

        Dim lReturn_Value As Integer

        For lIndex = 0 To UBound(sql_parameters)
            ' Only add selection criteria if we have a value
            If sql_parameters(lIndex, 1) <> "" Then

                Select Case UCase(RTrim(sql_parameters(lIndex, 0)))
                    Case "COUNT_ONLY"
                        'count only code
                        If sql_parameters(lIndex, 1) = 1 Then count_only_request = True
                    Case "STRUCTURE_ONLY"
                        'structure_only code
                        If sql_parameters(lIndex, 1) = 1 Then structure_only_value = True

                    Case "GMT_CREATED_MIN"
                        sWhere &= "as_schedule_config_items.gmt_created >= " & SqlLiteral(sql_parameters(lIndex, 1)) & " and "

                    Case "GMT_CREATED_MAX"
                        sWhere &= "as_schedule_config_items.gmt_created <= " & SqlLiteral(sql_parameters(lIndex, 1)) & " and "
                    Case Else
                        sWhere &= "as_schedule_config_items." & SqlName(sql_parameters(lIndex, 0)) & " =" & SqlLiteral(sql_parameters(lIndex, 1)) & " and "
                End Select
            End If
        Next lIndex
        '
        '  Define the User Select Statement based on the query type, basic or distinct
        '
        '  First do familieis, then status, then triage and then calibration.
        '
        If structure_only_value = True Then
            ' Structure mode returns the item table's columns with no rows; the agent and
            ' unit-type columns are not included.
            sSelect = "Select * FROM as_schedule_config_items where 1 = 2"
        Else
            If count_only_request = True Then
                ' Only the head differs between count and list; the FROM and joins appended next
                ' are shared by both.
                sSelect = "Select count(*) "
            Else
                sSelect = "Select " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " "
            End If
            ' The unit-type join requires all three key columns to match. An item whose first unit
            ' type is missing from eng_unit_type is left out of both the count and the list.
            sSelect &= " FROM as_schedule_config_items INNER JOIN agent ON as_schedule_config_items.by_agent_uuid =agent.agent_uuid " _
              & " INNER JOIN eng_unit_type ON as_schedule_config_items.first_eu_db_site = eng_unit_type.eu_db_site AND as_schedule_config_items.first_eu_db_id = eng_unit_type.eu_db_id AND  as_schedule_config_items.first_eu_type_code = eng_unit_type.eu_type_code"

            If sWhere <> "" Then
                sSelect = sSelect & " where " & ClsUtil.removeLastAndORInString(sWhere)
            End If
        End If

        If count_only_request = True Then
            ' Count mode returns the GetCountOnly value for the joined, filtered statement.
            lReturn_Value = _clsDBGlobs.GetCountOnly(sql_connection, sSelect, False, 0L)
            q_belmemex_as_sched_config_item_list = lReturn_Value

        Else
            '
            cmd.CommandText = sSelect
            cmd.Connection = sql_connection
            sqlDataAdapter.SelectCommand = cmd
            ' Rows fill q_belmemex_as_sched_config_item_list, and the table's row count is
            ' returned.
            sqlDataAdapter.Fill(return_dataset, "q_belmemex_as_sched_config_item_list")
            '
            '  Problem as u go thru the code in this routine,
            '
            q_belmemex_as_sched_config_item_list = return_dataset.Tables("q_belmemex_as_sched_config_item_list").Rows.Count
        End If
    End Function


    ''' <summary>
    ''' Lists as_on_as_schedule_config rows with their asset and creating agent, with DISTINCT over
    ''' the chosen columns. GMT_ASSIGNED_MIN/MAX bound gmt_assigned. GMT_ACTIVE keeps rows whose
    ''' start-to-end window contains the given value, and GMT_INACTIVE keeps rows whose window lies
    ''' wholly before or after it. Rows fill q_belmemex_active_as_on_as_sched_config.
    ''' </summary>
    Public Function q_belmemex_active_as_on_as_sched_config(ByVal sql_connection As SqlConnection,
                                                         ByVal sql_parameters(,) As Object,
                                                         ByVal return_columns(,) As Object,
                                                         Optional ByVal return_dataset As DataSet = Nothing) As Integer

        Dim sSelect As String
        Dim sWhere As String = ""
        Dim lIndex As Integer
        Dim cmd As New SqlCommand
        Dim sqlDataAdapter As New SqlDataAdapter
        Dim count_only_request As Boolean
        Dim structure_only_request As Boolean
        Dim structure_only_value As Boolean = False

        Dim lReturn_Value As Integer

        For lIndex = 0 To UBound(sql_parameters)
            ' Only add selection criteria if we have a value
            If sql_parameters(lIndex, 1) <> "" Then

                Select Case UCase(RTrim(sql_parameters(lIndex, 0)))
                    Case "COUNT_ONLY"
                        'count only code
                        If sql_parameters(lIndex, 1) = 1 Then count_only_request = True
                    Case "STRUCTURE_ONLY"
                        'structure_only code
                        If sql_parameters(lIndex, 1) = 1 Then structure_only_value = True
                    Case "GMT_ASSIGNED_MIN"
                        sWhere &= "as_on_as_schedule_config.gmt_assigned >= " & SqlLiteral(sql_parameters(lIndex, 1)) & " and "

                    Case "GMT_ASSIGNED_MAX"
                        sWhere &= "as_on_as_schedule_config.gmt_assigned <= " & SqlLiteral(sql_parameters(lIndex, 1)) & " and "
                    ' Both bounds are inclusive, and the same value is quoted twice, once for each
                    ' column. A window whose start equals its end matches only that exact value.
                    Case "GMT_ACTIVE"
                        sWhere &= "as_on_as_schedule_config.gmt_start <= " & SqlLiteral(sql_parameters(lIndex, 1)) & " and " & "as_on_as_schedule_config.gmt_end >= " & SqlLiteral(sql_parameters(lIndex, 1)) & " and "
                    Case "GMT_INACTIVE"
                        ' The OR is wrapped in parentheses so it does not bind across the other
                        ' ANDed filters. Boundaries are exclusive here, so with start 10
                        ' and end 20, a value of 10 or 20 matches only GMT_ACTIVE.
                        sWhere &= "(as_on_as_schedule_config.gmt_start > " & SqlLiteral(sql_parameters(lIndex, 1)) & " or " & "as_on_as_schedule_config.gmt_end < " & SqlLiteral(sql_parameters(lIndex, 1)) & ") and "

                    ' Other names become equalities on the assignment row, not on the joined asset
                    ' or agent.
                    Case Else
                        sWhere &= "as_on_as_schedule_config." & SqlName(sql_parameters(lIndex, 0)) & " =" & SqlLiteral(sql_parameters(lIndex, 1)) & " and "
                End Select
            End If
        Next lIndex
        '
        '  Define the User Select Statement based on the query type, basic or distinct
        '
        '  First do familieis, then status, then triage And then calibration.
        '
        If structure_only_value = True Then
            ' Structure mode returns the assignment table's columns with no rows.
            sSelect = "Select * FROM as_on_as_schedule_config where 1 = 2"
        Else
            If count_only_request = True Then
                ' The count reads as_on_as_schedule_config without the asset and agent joins or
                ' DISTINCT.
                sSelect = "Select count(*) from as_on_as_schedule_config"
            Else
                ' The asset is joined by UUID and the agent by by_agent_uuid. A missing row on
                ' either side drops the assignment from the list.
                sSelect = "Select distinct " & _clsDBGlobs.BuildSelectColumns(return_columns, "") _
                        & " FROM as_on_as_schedule_config " _
                         & " INNER JOIN asset ON as_on_as_schedule_config.asset_UUID = dbo.asset.UUID " _
                         & " INNER JOIN agent ON as_on_as_schedule_config.by_agent_uuid = agent.agent_uuid "

            End If
            If sWhere <> "" Then
                sSelect = sSelect & " where " & ClsUtil.removeLastAndORInString(sWhere)
            End If
        End If

        If count_only_request = True Then
            ' Count mode returns the GetCountOnly value without filling the DataSet.
            lReturn_Value = _clsDBGlobs.GetCountOnly(sql_connection, sSelect, False, 0L)
            q_belmemex_active_as_on_as_sched_config = lReturn_Value

        Else
            '
            cmd.CommandText = sSelect
            cmd.Connection = sql_connection
            sqlDataAdapter.SelectCommand = cmd
            ' Rows fill q_belmemex_active_as_on_as_sched_config, and the table's row count is
            ' returned.
            sqlDataAdapter.Fill(return_dataset, "q_belmemex_active_as_on_as_sched_config")
            '
            '  Problem as u go thru the code in this routine,
            '
            q_belmemex_active_as_on_as_sched_config = return_dataset.Tables("q_belmemex_active_as_on_as_sched_config").Rows.Count
        End If
    End Function
    ''' <summary>
    ''' Works like the active query above, but with asset keys. ASSET_ORG_SITE, ASSET_ID and
    ''' ASSET_UUID filter the joined asset table rather than the assignment row. Count and list
    ''' share the joins, so asset filters also work in count mode. GMT_ACTIVE and GMT_INACTIVE have
    ''' no case here and would become column equalities.
    ''' </summary>
    Public Function q_belmemex_as_on_as_sched_config(ByVal sql_connection As SqlConnection,
                                             ByVal sql_parameters(,) As Object,
                                             ByVal return_columns(,) As Object,
                                             Optional ByVal return_dataset As DataSet = Nothing) As Integer

        Dim sSelect As String
        Dim sWhere As String = ""
        Dim lIndex As Integer
        Dim cmd As New SqlCommand
        Dim sqlDataAdapter As New SqlDataAdapter
        Dim count_only_request As Boolean
        Dim structure_only_request As Boolean
        Dim structure_only_value As Boolean = False

        Dim lReturn_Value As Integer

        For lIndex = 0 To UBound(sql_parameters)
            ' Only add selection criteria if we have a value
            If sql_parameters(lIndex, 1) <> "" Then

                Select Case UCase(RTrim(sql_parameters(lIndex, 0)))
                    Case "COUNT_ONLY"
                        'count only code
                        If sql_parameters(lIndex, 1) = 1 Then count_only_request = True
                    Case "STRUCTURE_ONLY"
                        'structure_only code
                        If sql_parameters(lIndex, 1) = 1 Then structure_only_value = True
                    Case "GMT_ASSIGNED_MIN"
                        sWhere &= "as_on_as_schedule_config.gmt_assigned >= " & SqlLiteral(sql_parameters(lIndex, 1)) & " and "
                    Case "GMT_ASSIGNED_MAX"
                        sWhere &= "as_on_as_schedule_config.gmt_assigned <= " & SqlLiteral(sql_parameters(lIndex, 1)) & " and "

                    ' These three test columns of the joined asset row, so the asset join must
                    ' stay in the FROM that both statement heads share.
                    Case "ASSET_ORG_SITE"
                        sWhere &= "asset.asset_org_site = " & SqlLiteral(sql_parameters(lIndex, 1)) & " and "
                    Case "ASSET_ID"
                        sWhere &= "asset.asset_id = " & SqlLiteral(sql_parameters(lIndex, 1)) & " and "
                    Case "ASSET_UUID"
                        sWhere &= "asset.UUID = " & SqlLiteral(sql_parameters(lIndex, 1)) & " and "
                    Case Else
                        sWhere &= "as_on_as_schedule_config." & SqlName(sql_parameters(lIndex, 0)) & " =" & SqlLiteral(sql_parameters(lIndex, 1)) & " and "
                End Select
            End If
        Next lIndex
        '
        '  Define the User Select Statement based on the query type, basic or distinct
        '
        '  First do familieis, then status, then triage and then calibration.
        '
        If structure_only_value = True Then
            sSelect = "Select * FROM as_on_as_schedule_config where 1 = 2"
        Else
            If count_only_request = True Then
                ' The count head has no DISTINCT, so it counts joined rows before any rows are
                ' merged.
                sSelect = "Select count(*) "
            Else
                ' DISTINCT applies only in list mode and merges rows that are equal in every
                ' chosen column.
                sSelect = "Select distinct " & _clsDBGlobs.BuildSelectColumns(return_columns, "")
            End If
            ' This FROM with both inner joins is appended after either head, so the count and the
            ' list see the same rows.
            sSelect &= " FROM as_on_as_schedule_config INNER JOIN  asset ON as_on_as_schedule_config.asset_UUID = dbo.asset.UUID INNER JOIN  agent ON as_on_as_schedule_config.by_agent_uuid = agent.agent_uuid "

            If sWhere <> "" Then
                sSelect = sSelect & " where " & ClsUtil.removeLastAndORInString(sWhere)
            End If
        End If

        If count_only_request = True Then
            ' Count mode returns the GetCountOnly value and leaves the DataSet untouched.
            lReturn_Value = _clsDBGlobs.GetCountOnly(sql_connection, sSelect, False, 0L)
            q_belmemex_as_on_as_sched_config = lReturn_Value

        Else
            '
            cmd.CommandText = sSelect
            cmd.Connection = sql_connection
            sqlDataAdapter.SelectCommand = cmd
            ' Rows fill q_belmemex_as_on_as_sched_config, and that table's row count is returned.
            sqlDataAdapter.Fill(return_dataset, "q_belmemex_as_on_as_sched_config")
            '
            '  Problem as u go thru the code in this routine,
            '
            q_belmemex_as_on_as_sched_config = return_dataset.Tables("q_belmemex_as_on_as_sched_config").Rows.Count
        End If
    End Function
    ''' <summary>
    ''' Lists rows of as_sched_config_items_on_as_sched_config with no joins and with DISTINCT over
    ''' the chosen columns. Apart from the two control names, every non-empty pair is a column
    ''' equality on that table.
    ''' </summary>
    Public Function q_belmemex_as_sched_config_items_on_as_sched_config_list(ByVal sql_connection As SqlConnection,
                                                 ByVal sql_parameters(,) As Object,
                                                 ByVal return_columns(,) As Object,
                                                 Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim sSelect As String
        Dim sWhere As String = ""
        Dim lIndex As Integer
        Dim cmd As New SqlCommand
        Dim sqlDataAdapter As New SqlDataAdapter
        Dim count_only_request As Boolean
        Dim structure_only_request As Boolean
        Dim structure_only_value As Boolean = False
        Dim lReturn_Value As Integer

        For lIndex = 0 To UBound(sql_parameters)
            ' Only add selection criteria if we have a value
            If sql_parameters(lIndex, 1) <> "" Then

                Select Case UCase(RTrim(sql_parameters(lIndex, 0)))
                    Case "COUNT_ONLY"
                        'count only code
                        If sql_parameters(lIndex, 1) = 1 Then count_only_request = True
                    Case "STRUCTURE_ONLY"
                        'structure_only code
                        If sql_parameters(lIndex, 1) = 1 Then structure_only_value = True

                    Case Else
                        ' Each pair gives as_sched_config_items_on_as_sched_config.[name] ='value'
                        ' and.
                        sWhere &= "as_sched_config_items_on_as_sched_config." & SqlName(sql_parameters(lIndex, 0)) & " =" & SqlLiteral(sql_parameters(lIndex, 1)) & " and "
                End Select
            End If
        Next lIndex
        '
        '  Define the User Select Statement based on the query type, basic or distinct
        '
        '  First do familieis, then status, then triage and then calibration.
        '
        If structure_only_value = True Then
            sSelect = "Select * FROM as_sched_config_items_on_as_sched_config where 1 = 2"
        Else
            If count_only_request = True Then
                ' The count has no DISTINCT, so duplicate column combinations are counted
                ' separately even though the list merges them.
                sSelect = "Select count(*) FROM as_sched_config_items_on_as_sched_config "
            Else
                sSelect = "Select distinct " & _clsDBGlobs.BuildSelectColumns(return_columns, "") _
                    & " FROM as_sched_config_items_on_as_sched_config"
            End If
            If sWhere <> "" Then
                sSelect = sSelect & " where " & ClsUtil.removeLastAndORInString(sWhere)
            End If
        End If

        If count_only_request = True Then
            lReturn_Value = _clsDBGlobs.GetCountOnly(sql_connection, sSelect, False, 0L)
            ' Count mode returns the GetCountOnly value.
            q_belmemex_as_sched_config_items_on_as_sched_config_list = lReturn_Value

        Else
            '
            cmd.CommandText = sSelect
            cmd.Connection = sql_connection
            sqlDataAdapter.SelectCommand = cmd
            ' Rows fill the table named after the method, and its row count is returned.
            sqlDataAdapter.Fill(return_dataset, "q_belmemex_as_sched_config_items_on_as_sched_config_list")
            '
            '  Problem as u go thru the code in this routine,
            '
            q_belmemex_as_sched_config_items_on_as_sched_config_list = return_dataset.Tables("q_belmemex_as_sched_config_items_on_as_sched_config_list").Rows.Count
        End If
    End Function
    ''' <summary>
    ''' Reads the same table with the same statements as the list above, but GMT_NEXT_SCHEDULED is
    ''' the only filter: it keeps rows whose gmt_next_scheduled is at or after the given value.
    ''' Other names are ignored, so an id pair does not narrow the result.
    ''' </summary>
    Public Function q_belmemex_as_sched_config_items_on_as_sched_config_list_by_next_scheduled(ByVal sql_connection As SqlConnection,
                                                                                           ByVal sql_parameters(,) As Object,
                                                                                           ByVal return_columns(,) As Object,
                                                                                           Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim sSelect As String
        Dim sWhere As String = ""
        Dim lIndex As Integer
        Dim cmd As New SqlCommand
        Dim sqlDataAdapter As New SqlDataAdapter
        Dim count_only_request As Boolean
        Dim structure_only_request As Boolean
        Dim structure_only_value As Boolean = False
        Dim lReturn_Value As Integer

        For lIndex = 0 To UBound(sql_parameters)
            ' Only add selection criteria if we have a value
            If sql_parameters(lIndex, 1) <> "" Then

                Select Case UCase(RTrim(sql_parameters(lIndex, 0)))
                    Case "COUNT_ONLY"
                        'count only code
                        If sql_parameters(lIndex, 1) = 1 Then count_only_request = True
                    Case "STRUCTURE_ONLY"
                        'structure_only code
                        If sql_parameters(lIndex, 1) = 1 Then structure_only_value = True
                    Case "GMT_NEXT_SCHEDULED"
                        sWhere &= "as_sched_config_items_on_as_sched_config.gmt_next_scheduled >= " & SqlLiteral(sql_parameters(lIndex, 1)) & " and "
                    ' Unlike the other methods, an unknown name adds nothing to sWhere, so a call
                    ' with only unknown pairs runs unfiltered.
                    Case Else
                        'nothing

                End Select
            End If
        Next lIndex
        '
        '  Define the User Select Statement based on the query type, basic or distinct
        '
        '  First do familieis, then status, then triage and then calibration.
        '

        If structure_only_value = True Then
            ' Structure mode returns the table's columns with no rows.
            sSelect = "Select * FROM as_sched_config_items_on_as_sched_config where 1 = 2"
        Else
            If count_only_request = True Then
                ' The count has no DISTINCT and uses only the GMT_NEXT_SCHEDULED bound.
                sSelect = "Select count(*) FROM as_sched_config_items_on_as_sched_config "
            Else
                ' DISTINCT merges rows that are equal in every chosen column.
                sSelect = "Select distinct " & _clsDBGlobs.BuildSelectColumns(return_columns, "") _
                    & " FROM as_sched_config_items_on_as_sched_config"
            End If
            If sWhere <> "" Then
                sSelect = sSelect & " where " & ClsUtil.removeLastAndORInString(sWhere)
            End If
        End If
        If count_only_request = True Then
            ' Count mode returns the GetCountOnly value.
            lReturn_Value = _clsDBGlobs.GetCountOnly(sql_connection, sSelect, False, 0L)
            q_belmemex_as_sched_config_items_on_as_sched_config_list_by_next_scheduled = lReturn_Value

        Else
            '
            cmd.CommandText = sSelect
            cmd.Connection = sql_connection
            sqlDataAdapter.SelectCommand = cmd
            ' Rows fill the table named after the method, and the row count of that table is
            ' returned.
            sqlDataAdapter.Fill(return_dataset, "q_belmemex_as_sched_config_items_on_as_sched_config_list_by_next_scheduled")
            '
            '  Problem as u go thru the code in this routine,
            '
            q_belmemex_as_sched_config_items_on_as_sched_config_list_by_next_scheduled = return_dataset.Tables("q_belmemex_as_sched_config_items_on_as_sched_config_list_by_next_scheduled").Rows.Count
        End If
    End Function
    ''' <summary>
    ''' Lists as_schedule_audit rows with their audit type, with DISTINCT over the chosen columns.
    ''' The type is found in ref_BelmeMex_schedule_audit_type by three columns taken together: db
    ''' site, db id and type code. GMT_AUDIT_MIN/MAX bound gmt_audit inclusively, and other pairs
    ''' filter audit columns.
    ''' </summary>
    Public Function q_belmemex_as_sched_audit(ByVal sql_connection As SqlConnection,
                                   ByVal sql_parameters(,) As Object,
                                   ByVal return_columns(,) As Object,
                                   Optional ByVal return_dataset As DataSet = Nothing) As Integer

        Dim sSelect As String
        Dim sWhere As String = ""
        Dim lIndex As Integer
        Dim cmd As New SqlCommand
        Dim sqlDataAdapter As New SqlDataAdapter
        Dim count_only_request As Boolean
        Dim structure_only_request As Boolean
        Dim structure_only_value As Boolean = False
        Dim lReturn_Value As Integer


        For lIndex = 0 To UBound(sql_parameters)
            ' Only add selection criteria if we have a value
            If sql_parameters(lIndex, 1) <> "" Then

                Select Case UCase(RTrim(sql_parameters(lIndex, 0)))
                    Case "COUNT_ONLY"
                        'count only code
                        If sql_parameters(lIndex, 1) = 1 Then count_only_request = True
                    Case "STRUCTURE_ONLY"
                        'structure_only code
                        If sql_parameters(lIndex, 1) = 1 Then structure_only_value = True
                    Case "GMT_AUDIT_MIN"
                        sWhere &= "as_schedule_audit.gmt_audit >= " & SqlLiteral(sql_parameters(lIndex, 1)) & " and "
                    Case "GMT_AUDIT_MAX"
                        sWhere &= "as_schedule_audit.gmt_audit <= " & SqlLiteral(sql_parameters(lIndex, 1)) & " and "
                    Case Else
                        sWhere &= "as_schedule_audit." & SqlName(sql_parameters(lIndex, 0)) & " =" & SqlLiteral(sql_parameters(lIndex, 1)) & " and "
                End Select
            End If
        Next lIndex
        '
        '  Define the User Select Statement based on the query type, basic or distinct
        '
        '  First do familieis, then status, then triage and then calibration.
        '
        If structure_only_value = True Then
            ' Structure mode returns the audit table's columns with no rows; the type columns are
            ' not included.
            sSelect = "Select * FROM as_schedule_audit where 1 = 2"
        Else
            If count_only_request = True Then
                ' The count skips the type join, so audits with no matching type are counted but
                ' not listed.
                sSelect = "Select count(*) FROM as_schedule_audit "
            Else
                ' The three-column join keeps only audits whose db site, db id and type code all
                ' match one type row. Each text piece relies on a space at its own start or at the
                ' end of the piece before it.
                sSelect = "Select DISTINCT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") _
                           & " from as_schedule_audit" _
                           & " INNER JOIN  ref_BelmeMex_schedule_audit_type ON as_schedule_audit.as_sched_audit_db_site = ref_BelmeMex_schedule_audit_type.sched_audit_db_site " _
                           & "AND  as_schedule_audit.as_sched_audit_db_id = ref_BelmeMex_schedule_audit_type.sched_audit_db_id" _
                           & " AND  as_schedule_audit.as_sched_audit_type_code = ref_BelmeMex_schedule_audit_type.sched_audit_type_code "
            End If
            If sWhere <> "" Then
                sSelect = sSelect & " where " & ClsUtil.removeLastAndORInString(sWhere)
            End If
        End If
        If count_only_request = True Then
            ' Count mode returns the GetCountOnly value.
            lReturn_Value = _clsDBGlobs.GetCountOnly(sql_connection, sSelect, False, 0L)
            q_belmemex_as_sched_audit = lReturn_Value

        Else
            '
            cmd.CommandText = sSelect
            cmd.Connection = sql_connection
            sqlDataAdapter.SelectCommand = cmd
            ' Rows fill q_belmemex_as_sched_audit, and the table's row count is returned.
            sqlDataAdapter.Fill(return_dataset, "q_belmemex_as_sched_audit")
            '
            '  Problem as u go thru the code in this routine,
            '
            q_belmemex_as_sched_audit = return_dataset.Tables("q_belmemex_as_sched_audit").Rows.Count
        End If
    End Function
    ''' <summary>
    ''' A plain query on site_schedule, with no joins, no ranges and no DISTINCT. Every pair except
    ''' the two control names is an equality on a site_schedule column, and rows fill
    ''' q_belmemex_site_schedule.
    ''' </summary>
    Public Function q_belmemex_site_schedule(ByVal sql_connection As SqlConnection,
                               ByVal sql_parameters(,) As Object,
                               ByVal return_columns(,) As Object,
                               Optional ByVal return_dataset As DataSet = Nothing) As Integer

        Dim sSelect As String
        Dim sWhere As String = ""
        Dim lIndex As Integer
        Dim cmd As New SqlCommand
        Dim sqlDataAdapter As New SqlDataAdapter
        Dim count_only_request As Boolean
        Dim structure_only_request As Boolean
        Dim structure_only_value As Boolean = False
        Dim lReturn_Value As Integer

        For lIndex = 0 To UBound(sql_parameters)
            ' Only add selection criteria if we have a value
            If sql_parameters(lIndex, 1) <> "" Then

                Select Case UCase(RTrim(sql_parameters(lIndex, 0)))
                    Case "COUNT_ONLY"
                        'count only code
                        If sql_parameters(lIndex, 1) = 1 Then count_only_request = True
                    Case "STRUCTURE_ONLY"
                        'structure_only code
                        If sql_parameters(lIndex, 1) = 1 Then structure_only_value = True
                    Case Else
                        ' Each pair gives site_schedule.[name] ='value' and.
                        sWhere &= "site_schedule." & SqlName(sql_parameters(lIndex, 0)) & " =" & SqlLiteral(sql_parameters(lIndex, 1)) & " and "
                End Select
            End If
        Next lIndex
        '
        '  Define the User Select Statement based on the query type, basic or distinct
        '
        '  First do familieis, then status, then triage and then calibration.
        '
        If structure_only_value = True Then
            ' Structure mode returns the site_schedule columns with no rows.
            sSelect = "Select * FROM site_schedule where 1 = 2"
        Else
            If count_only_request = True Then
                ' The count uses the same table and filter as the list, so the two agree.
                sSelect = "Select count(*) from site_schedule"
            Else
                ' The chosen columns come from BuildSelectColumns, and duplicates are kept because
                ' there is no DISTINCT.
                sSelect = "Select " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM site_schedule"
            End If
            If sWhere <> "" Then
                sSelect = sSelect & " where " & ClsUtil.removeLastAndORInString(sWhere)
            End If
        End If
        If count_only_request = True Then
            ' Count mode returns the GetCountOnly value.
            lReturn_Value = _clsDBGlobs.GetCountOnly(sql_connection, sSelect, False, 0L)
            q_belmemex_site_schedule = lReturn_Value

        Else
            '
            cmd.CommandText = sSelect
            cmd.Connection = sql_connection
            sqlDataAdapter.SelectCommand = cmd
            ' Rows fill q_belmemex_site_schedule, and that table's row count is returned.
            sqlDataAdapter.Fill(return_dataset, "q_belmemex_site_schedule")
            '
            '  Problem as u go thru the code in this routine,
            '
            q_belmemex_site_schedule = return_dataset.Tables("q_belmemex_site_schedule").Rows.Count
        End If
    End Function
    ''' <summary>
    ''' Lists schedule-configuration items with their asset assignment and that asset's segments and
    ''' sites, with DISTINCT over the chosen columns. GMT_NEXT_SCHEDULED_MIN/MAX bound
    ''' gmt_next_scheduled, SITE_CODE matches segment_on_site.site_code, and other pairs filter item
    ''' columns. There is no separate count head: count mode wraps the list statement.
    ''' </summary>
    Public Function q_belmemex_as_next_sched_by_site(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer

        Dim sSelect As String
        Dim sWhere As String = ""
        Dim lIndex As Integer
        Dim cmd As New SqlCommand
        Dim sqlDataAdapter As New SqlDataAdapter

        Dim count_only_request As Boolean
        Dim structure_only_value As Boolean = False
        'structure_only code

        Dim lReturn_Value As Integer

        For lIndex = 0 To UBound(sql_parameters)
            ' Only add selection criteria if we have a value
            If sql_parameters(lIndex, 1) <> "" Then

                Select Case UCase(RTrim(sql_parameters(lIndex, 0)))
                    Case "COUNT_ONLY"
                        'count only code
                        If sql_parameters(lIndex, 1) = 1 Then count_only_request = True
                    Case "STRUCTURE_ONLY"
                        'structure_only CODE
                        If sql_parameters(lIndex, 1) = 1 Then structure_only_value = True
                    Case "GMT_NEXT_SCHEDULED_MIN"
                        '20191018 - changed from as_schedule
                        sWhere &= "as_sched_config_items_on_as_sched_config.gmt_next_scheduled >= " & SqlLiteral(sql_parameters(lIndex, 1)) & " and "
                    Case "GMT_NEXT_SCHEDULED_MAX"
                        '20191018 - changed from as_schedule
                        sWhere &= "as_sched_config_items_on_as_sched_config.gmt_next_scheduled <= " & SqlLiteral(sql_parameters(lIndex, 1)) & " and "
                    ' SITE_CODE tests the left-joined segment_on_site. Once it is given, rows with
                    ' a null site_code no longer match, so the left join then acts like an inner
                    ' one.
                    Case "SITE_CODE"
                        '20191018 - changed from as_schedule
                        sWhere &= "segment_on_site.site_code = " & SqlLiteral(sql_parameters(lIndex, 1)) & " and "
                    Case Else
                        ' Other names become equalities on the item table, not on the assignment,
                        ' segment or site tables.
                        sWhere &= "as_sched_config_items_on_as_sched_config." & SqlName(sql_parameters(lIndex, 0)) & "= " & SqlLiteral(sql_parameters(lIndex, 1)) & " and "
                End Select
            End If
        Next lIndex
        '
        '  Define the User Select Statement based on the query type, basic or distinct
        '
        '  First do as_schedule_config, then as_on_as_schedule_config then as_schedule

        If structure_only_value = True Then
            ' Structure mode returns only the item table's columns with no rows, and the joins are
            ' not applied.
            sSelect = "Select * FROM as_sched_config_items_on_as_sched_config where 1 = 2"
        Else

            ' asset_on_segment is an inner join, so assets on no segment
            ' drop out. segment_on_site is a left join, so assets on a segment with no site stay,
            ' with a null site_code. An asset on several sites gives one row per site.
            ' Count mode counts the rows of this same list.
            'were taking the chain from as_schedule_config down to as_schedule

            sSelect = "Select distinct " & _clsDBGlobs.BuildSelectColumns(return_columns, "") _
                & " FROM as_sched_config_items_on_as_sched_config " _
                & " INNER JOIN as_on_as_schedule_config ON as_sched_config_items_on_as_sched_config.as_sched_config_id = as_on_as_schedule_config.as_sched_config_id " _
                & " INNER JOIN  asset_on_segment on as_on_as_schedule_config.asset_UUID = asset_on_segment.asset_UUID " _
                & " left join segment_on_site on asset_on_segment.segment_UUID= segment_on_site.segment_UUID "

            ' WHERE is added only when there are clauses. The same list statement serves both
            ' count and list mode.
            If sWhere <> "" Then
                sSelect = sSelect & " WHERE " & ClsUtil.removeLastAndORInString(sWhere)
            End If
        End If
        If count_only_request = True Then
            ' count(*) cannot be put directly in front of a DISTINCT column list, so the list
            ' becomes a derived table named next_sched and its rows are counted. In structure mode
            ' the wrapped 1 = 2 query counts 0 rows.
            lReturn_Value = _clsDBGlobs.GetCountOnly(sql_connection, "Select count(*) FROM (" & sSelect & ") AS next_sched", False, 0L)
            q_belmemex_as_next_sched_by_site = lReturn_Value
        Else
            '
            cmd.CommandText = sSelect
            cmd.Connection = sql_connection
            sqlDataAdapter.SelectCommand = cmd
            ' Rows fill q_belmemex_as_next_sched_by_site, and that table's row count is returned.
            sqlDataAdapter.Fill(return_dataset, "q_belmemex_as_next_sched_by_site")
            '
            '  Problem as u go thru the code in this routine,
            '
            q_belmemex_as_next_sched_by_site = return_dataset.Tables("q_belmemex_as_next_sched_by_site").Rows.Count
        End If
    End Function
    ''' <summary>
    ''' Lists schedule configurations with their asset assignments, joining as_schedule_config to
    ''' as_on_as_schedule_config on as_sched_config_id. IS_TEMPLATE filters the configuration row,
    ''' and every other non-control name filters the assignment row. A configuration assigned to two
    ''' assets therefore gives two rows. Here the control flags are compared with True rather than
    ''' 1.
    ''' </summary>
    Public Function q_belmemex_as_sched_config_by_asset(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim sSelect As String
        Dim sWhere As String = ""
        Dim lIndex As Integer
        Dim cmd As New SqlCommand

        Dim sqlDataAdapter As New SqlDataAdapter
        Dim count_only_request As Boolean
        Dim structure_only_request As Boolean
        Dim structure_only_value As Boolean = False
        Dim lReturn_Value As Integer


        For lIndex = 0 To UBound(sql_parameters)
            ' Only add selection criteria if we have a value
            If sql_parameters(lIndex, 1) <> "" Then

                Select Case UCase(RTrim(sql_parameters(lIndex, 0)))
                    Case "COUNT_ONLY"
                        'count only code
                        If sql_parameters(lIndex, 1) = True Then count_only_request = True
                    Case "STRUCTURE_ONLY"
                        'structure_only code
                        If sql_parameters(lIndex, 1) = True Then structure_only_value = True
                    ' The column name is taken from the pair's own name as given and placed on
                    ' as_schedule_config, so the clause reads as_schedule_config.[IS_TEMPLATE]
                    ' ='value'.
                    Case "IS_TEMPLATE"
                        '20191218 - added option for template flag
                        sWhere &= "as_schedule_config." & SqlName(sql_parameters(lIndex, 0)) & " =" & SqlLiteral(sql_parameters(lIndex, 1)) & " and "
                    Case Else
                        ' All other names filter the assignment table, asset columns among them.
                        sWhere &= "as_on_as_schedule_config." & SqlName(sql_parameters(lIndex, 0)) & " =" & SqlLiteral(sql_parameters(lIndex, 1)) & " and "
                End Select
            End If
        Next lIndex
        '
        '  Define the User Select Statement based on the query type, basic or distinct
        '
        '  First do familieis, then status, then triage and then calibration.
        '
        If structure_only_value = True Then
            ' Structure mode returns only the as_schedule_config columns, not the assignment
            ' columns of the list.
            sSelect = "Select * FROM as_schedule_config where 1 = 2"
        Else
            If count_only_request = True Then
                ' The count shares the inner join with the list, so configurations with no
                ' assignment are counted just as they are listed: not at all.
                sSelect = "Select count(*) FROM as_schedule_config INNER JOIN as_on_as_schedule_config ON as_schedule_config.as_sched_config_id = as_on_as_schedule_config.as_sched_config_id "
            Else
                sSelect = "Select " & _clsDBGlobs.BuildSelectColumns(return_columns, "") _
                & " FROM as_schedule_config INNER JOIN as_on_as_schedule_config ON as_schedule_config.as_sched_config_id = as_on_as_schedule_config.as_sched_config_id "

            End If
            If sWhere <> "" Then
                sSelect = sSelect & " where " & ClsUtil.removeLastAndORInString(sWhere)
            End If
        End If
        If count_only_request = True Then
            ' Count mode returns the GetCountOnly value.
            lReturn_Value = _clsDBGlobs.GetCountOnly(sql_connection, sSelect, False, 0L)
            q_belmemex_as_sched_config_by_asset = lReturn_Value

        Else
            '
            cmd.CommandText = sSelect
            cmd.Connection = sql_connection
            sqlDataAdapter.SelectCommand = cmd
            ' Rows fill q_belmemex_as_sched_config_by_asset, and the table's row count is
            ' returned.
            sqlDataAdapter.Fill(return_dataset, "q_belmemex_as_sched_config_by_asset")
            '
            '  Problem as u go thru the code in this routine,
            '
            q_belmemex_as_sched_config_by_asset = return_dataset.Tables("q_belmemex_as_sched_config_by_asset").Rows.Count
        End If
    End Function
    ''' <summary>
    ''' Finds, for each schedule, asset and site, the latest audit time. It builds two statement
    ''' texts and passes them to the stored procedure sp_last_as_sched_audits, and the procedure's
    ''' rows fill the DataSet. The first text groups audits and takes max(gmt_audit). The second
    ''' reads that result from #LastGMTAudit and joins it back to as_schedule_audit and as_schedule.
    ''' This method has no count or structure mode.
    ''' </summary>
    Public Function q_belmemex_last_as_sched_audit_list(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        'returns last audit for each as_schedule

        Dim lReturn_Value As Integer
        Dim sSelect As String = ""
        Dim sWhere As String = ""
        Dim lIndex As Integer
        Dim sqlDataAdapter As New SqlDataAdapter
        Dim asset_where As String = ""
        Dim audit_where As String = ""
        Dim audit_result_where As String = ""
        Dim min_gmt_created_present As Boolean = False
        Dim audit_fields_present As Boolean = False
        Dim sError As String
        Dim as_latest_sched_audit_select_statement As String = ""
        Dim as_latest_sched_audit_result_select_statement As String = ""
        '
        ' All these field names are generated in the FOR:NEXT loop below.
        '
        Dim as_latest_sched_audit_result As String = ""
        Dim as_latest_sched_audit As String

        ' Each non-empty pair goes either to the pre-grouping filter or to the post-grouping
        ' filter.
        For lIndex = 0 To UBound(sql_parameters)
            ' Only add selection criteria if we have a value
            If sql_parameters(lIndex, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(lIndex, 0)))
                    ' MIN_GMT_CREATED and MAX_GMT_CREATED bound gmt_audit and go into a WHERE
                    ' applied before grouping, so max(gmt_audit) is taken only over audits in
                    ' range. With audits at 1, 5 and 9 and MAX_GMT_CREATED 6, the latest audit
                    ' found is 5.
                    Case "MIN_GMT_CREATED"
                        audit_where &= "gmt_audit >= " & SqlLiteral(sql_parameters(lIndex, 1)) & " and "
                        min_gmt_created_present = True
                    Case "MAX_GMT_CREATED"
                        audit_where &= "gmt_audit <= " & SqlLiteral(sql_parameters(lIndex, 1)) & " and "
                        min_gmt_created_present = True
                    ' SITE_CODE and all other names go into the HAVING part, which is checked
                    ' after grouping.
                    Case "SITE_CODE"
                        audit_result_where &= "segment_on_site.site_code = " & SqlLiteral(sql_parameters(lIndex, 1)) & " and "
                    Case Else
                        If UCase(RTrim(sql_parameters(lIndex, 0))) Like "(%AS_SCHED_AUDIT_%)" Then
                            audit_result_where &= "as_schedule_audit." & SqlName(sql_parameters(lIndex, 0)) & " =" & SqlLiteral(sql_parameters(lIndex, 1)) & " and "
                            audit_fields_present = True
                        Else
                            audit_result_where &= "as_schedule_audit." & SqlName(sql_parameters(lIndex, 0)) & " =" & SqlLiteral(sql_parameters(lIndex, 1)) & " and "
                        End If
                End Select
            End If
        Next lIndex
        '
        '  Since we have to use a Group by to query on the where parameters we have to check
        '  the parameters after the group by with a having vice a where
        '
        '  Building the having statement for the group by query
        If audit_result_where <> "" Then
            ' The post-grouping filters are wrapped in parentheses, and the HAVING( ) added below
            ' wraps them once more.
            audit_result_where = " (" & ClsUtil.removeLastAndORInString(audit_result_where) & ")"
        End If
        If audit_where <> "" Then
            ' The range filter becomes a ready WHERE clause, placed before GROUP BY in the
            ' statement below.
            audit_where = " where " & ClsUtil.removeLastAndORInString(audit_where)
        End If
        ' Produces one row for each schedule id, asset org site, asset UUID and site code,
        ' carrying the latest kept gmt_audit. asset_on_segment is inner joined, so audits of
        ' assets on no segment are left out. segment_on_site is left joined, so an asset on a
        ' segment with no site gives a row with a null site_code, and an asset whose segments
        ' reach two sites gives two rows.
        as_latest_sched_audit = "SELECT as_schedule_audit.as_schedule_id, as_schedule_audit.asset_org_site, as_schedule_audit.asset_UUID, " _
                                    & "max(gmt_audit) as 'max_gmt_audit', segment_on_site.site_code " _
                                    & "FROM as_schedule_audit " _
                                    & "INNER JOIN asset_on_segment ON as_schedule_audit.asset_UUID = asset_on_segment.asset_UUID " _
                                     & "left join segment_on_site on asset_on_segment.segment_UUID= segment_on_site.segment_UUID " _
                                    & audit_where _
                                    & " GROUP BY as_schedule_audit.as_schedule_id, as_schedule_audit.asset_org_site," _
                                    & "as_schedule_audit.asset_UUID, segment_on_site.site_code "

        ' HAVING runs on grouped rows, so the filters placed here must name grouped columns:
        ' as_schedule_id, asset_org_site, asset_UUID or site_code.
        If audit_result_where <> "" Then
            as_latest_sched_audit &= " HAVING(" & audit_result_where & ")"
        End If

        ' Grouped rows come ordered by asset, then by schedule.
        as_latest_sched_audit &= " ORDER BY as_schedule_audit.asset_UUID, as_schedule_audit.as_schedule_id"

        as_latest_sched_audit_result = "SELECT as_schedule_audit.as_schedule_id, as_schedule_audit.as_sched_audit_db_site, " _
                                             & "as_schedule_audit.as_sched_audit_db_id, " _
                                             & "as_schedule_audit.as_sched_audit_type_code, " _
                                             & "ref_BelmeMex_schedule_audit_type.name, " _
                                             & "as_schedule_audit.gmt_audit " _
                                     & "FROM ref_BelmeMex_schedule_audit_type " _
                                     & "INNER JOIN as_schedule_audit ON " _
                                     & "ref_BelmeMex_schedule_audit_type.sched_audit_db_site COLLATE Latin1_General_CI_AS = as_schedule_audit.as_sched_audit_db_site AND " _
                                     & "ref_BelmeMex_schedule_audit_type.sched_audit_db_id =          as_schedule_audit.as_sched_audit_db_id AND " _
                                     & "ref_BelmeMex_schedule_audit_type.sched_audit_type_code = as_schedule_audit.as_sched_audit_type_code " _
                                     & "GROUP BY as_schedule_audit.as_schedule_id, as_schedule_audit.as_sched_audit_db_site, " _
                                     & "as_schedule_audit.as_sched_audit_db_id, as_schedule_audit.as_sched_audit_type_code, " _
                                     & "ref_BelmeMex_schedule_audit_type.user_tag_ident, as_schedule_audit.gmt_audit, " _
                                     & "as_schedule_audit.asset_UUID, as_schedule_audit.asset_org_site "
        '
        '  Add in the having portion if there are audit fields to be checked.  Remember that audit fields
        '  are for audit result parameters.
        '
        If audit_result_where <> "" Then
            as_latest_sched_audit_result &= " HAVING(" & audit_result_where & ")"

        End If
        '
        '
        as_latest_sched_audit_result_select_statement = "SELECT as_schedule_audit.as_schedule_id, " _
                                                        & "as_schedule_audit.as_sched_audit_db_site, " _
                                                         & "as_schedule_audit.asset_org_site, " _
                                                          & "as_schedule_audit.asset_UUID, " _
                                                        & "as_schedule_audit.as_sched_audit_db_id, " _
                                                        & "as_schedule_audit.as_sched_audit_type_code, " _
                                                         & "as_schedule.user_tag_ident, " _
                                                        & "#LastGMTAudit.max_gmt_audit, #LastGMTAudit.site_code " _
                                                        & "FROM #LastGMTAudit " _
                                                        & "INNER JOIN as_schedule_audit ON #LastGMTAudit.as_schedule_id = as_schedule_audit.as_schedule_id AND #LastGMTAudit.max_gmt_audit COLLATE Latin1_General_CI_AS=as_schedule_audit.gmt_audit " _
                                                        & " INNER JOIN as_schedule ON as_schedule_audit.as_schedule_id = as_schedule.as_schedule_id AND as_schedule_audit.asset_org_site COLLATE Latin1_General_CI_AS = as_schedule.asset_org_site And " _
                                        & "         as_schedule_audit.asset_UUID = dbo.as_schedule.asset_UUID" _
                                                         & " GROUP BY as_schedule_audit.as_schedule_id, as_schedule_audit.as_sched_audit_db_site," _
                                                         & " as_schedule_audit.as_sched_audit_db_id," _
                                                        & " as_schedule_audit.as_sched_audit_type_code,as_schedule.user_tag_ident, " _
                                                        & "#LastGMTAudit.max_gmt_audit,as_schedule_audit.asset_UUID, as_schedule_audit.asset_org_site, " _
                                                        & " #LastGMTAudit.site_code "

        ' Instead of ALL this code instead run the sp_last_as_sched_audits sp
        Dim cmd1 As New SqlCommand
        ' The command runs the stored procedure by name, and the two statement texts go in as its
        ' parameters rather than being run here.
        cmd1.CommandType = CommandType.StoredProcedure

        cmd1.Connection = sql_connection
        cmd1.CommandText = "sp_last_as_sched_audits"

        ' Each text is sent as a VarChar parameter of size 8000, which caps the length of text the
        ' procedure receives.
        cmd1.Parameters.Add("@as_latest_sched_audit", SqlDbType.VarChar, 8000)
        cmd1.Parameters("@as_latest_sched_audit").Value = as_latest_sched_audit
        cmd1.Parameters.Add("@as_latest_sched_audit_result", SqlDbType.VarChar, 8000)
        ' The second text joins #LastGMTAudit back to as_schedule_audit on schedule id and on
        ' gmt_audit equal to max_gmt_audit, so only audits at each schedule's latest time come
        ' out. #LastGMTAudit is a temp table, so it must exist in the session where this text
        ' runs. COLLATE Latin1_General_CI_AS gives both sides of those comparisons one collation.
        cmd1.Parameters("@as_latest_sched_audit_result").Value = as_latest_sched_audit_result_select_statement

        sqlDataAdapter.SelectCommand = cmd1
        ' Clear removes the rows of every table already in the DataSet while keeping the tables
        ' themselves, so the count below starts from the procedure's rows. It requires
        ' return_dataset to be a DataSet.
        return_dataset.Clear()
        ' On any exception the message is kept in sError and the exception is passed on to the
        ' caller.
        Try
            ' Always Use SqlDataAdapter to get the information frm the Query into a DataSet
            sqlDataAdapter.Fill(return_dataset, "sp_last_as_sched_audits")
            ' The count is taken from the DataSet's first table by position, not by the fill name.
            q_belmemex_last_as_sched_audit_list = return_dataset.Tables(0).Rows.Count
        Catch ex As Exception
            sError = ex.Message
            ' Throw without an argument keeps the original stack trace.
            Throw
        End Try

    End Function
    ''' <summary>
    ''' Lists schedules with asset, both agents and their BelmeMex_agent rows, and each asset's
    ''' segment and site. MIN_GMT_SCHEDULED and MAX_GMT_SCHEDULED filter as_schedule.scheduled_date.
    ''' </summary>
    Public Function q_belmemex_as_schedule_summary_list(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim lReturn_Value As Integer

        '   Definition is a view it is self joining
        ' on asset through the BelmeMex_agent table
        Dim sSelect As String
        Dim sWhere As String = ""
        Dim lIndex As Integer
        Dim cmd As New SqlCommand
        Dim sqlDataAdapter As New SqlDataAdapter
        Dim count_only_request As Boolean
        Dim structure_only_value As Boolean = False
        Dim sError As String

        For lIndex = 0 To UBound(sql_parameters)
            ' Only add selection criteria if we have a value
            If sql_parameters(lIndex, 1) <> "" Then

                Select Case UCase(RTrim(sql_parameters(lIndex, 0)))
                    Case "COUNT_ONLY"
                        'count only code
                        If sql_parameters(lIndex, 1) = True Then count_only_request = True
                    Case "STRUCTURE_ONLY"
                        'structure_only CODE
                        If sql_parameters(lIndex, 1) = True Then structure_only_value = True
                    Case "MIN_GMT_SCHEDULED"
                        sWhere &= "as_schedule.scheduled_date >= " & SqlLiteral(sql_parameters(lIndex, 1)) & " and "
                    Case "MAX_GMT_SCHEDULED"
                        sWhere &= "as_schedule.scheduled_date <= " & SqlLiteral(sql_parameters(lIndex, 1)) & " and "
                    ' SITE_CODE filters the left-joined segment_on_site, which then keeps only
                    ' rows with that site code.
                    Case "SITE_CODE"
                        sWhere &= "segment_on_site.site_code = " & SqlLiteral(sql_parameters(lIndex, 1)) & " and "
                    Case Else
                        sWhere &= "as_schedule." & SqlName(sql_parameters(lIndex, 0)) & " =" & SqlLiteral(sql_parameters(lIndex, 1)) & " and "
                End Select
            End If
        Next lIndex
        ' The as_schedule group (asset, assigned agent and its BelmeMex_agent row) is joined as
        ' one unit to the creating agent through the ON that follows it. agent_1 is the agent in
        ' by_agent_uuid, and BelmeMex_agent_1 is its BelmeMex_agent row. All of these are inner
        ' joins, so a schedule is listed only when its asset, both agents and both BelmeMex_agent
        ' rows exist.
        sSelect = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") _
                   & " FROM BelmeMex_agent AS BelmeMex_agent_1 INNER JOIN agent AS agent_1 ON BelmeMex_agent_1.agent_uuid = agent_1.agent_uuid" _
                   & " INNER JOIN as_schedule" _
                   & "      INNER JOIN asset ON as_schedule.asset_UUID = asset.UUID" _
                   & "      INNER JOIN agent ON as_schedule.assigned_agent_uuid = agent.agent_uuid" _
                   & "      INNER JOIN BelmeMex_agent ON agent.agent_uuid = BelmeMex_agent.agent_uuid" _
                   & "  ON agent_1.agent_uuid = as_schedule.by_agent_uuid" _
                   & " INNER JOIN asset_on_segment ON " _
                   & " asset.UUID = asset_on_segment.asset_UUID" _
                   & " left join segment_on_site on asset_on_segment.segment_UUID= segment_on_site.segment_UUID "
        ' A trailing space is kept after the filter so that the ORDER BY appended next stays
        ' separate.
        If sWhere <> "" Then
            sSelect = sSelect & " where " & ClsUtil.removeLastAndORInString(sWhere) & " "
        End If

        ' The ordering is appended in every case, with or without a filter, so rows come grouped
        ' by asset.
        sSelect &= " order by as_schedule.asset_UUID, as_schedule.as_schedule_id "

        '
        '  Define the User Select Statement based on the query type, basic or distinct
        '
        '  First do familieis, then status, then triage and then calibration.
        '
        cmd.CommandText = sSelect
        cmd.Connection = sql_connection
        sqlDataAdapter.SelectCommand = cmd
        '
        Try
            ' Fill adds to any existing q_belmemex_as_schedule_summary_list table, and the count
            ' covers all of that table's rows.
            sqlDataAdapter.Fill(return_dataset, "q_belmemex_as_schedule_summary_list")
            q_belmemex_as_schedule_summary_list = return_dataset.Tables("q_belmemex_as_schedule_summary_list").Rows.Count
        Catch ex As Exception
            ' The message is kept in sError and the exception is rethrown unchanged, so callers
            ' see the original error.
            sError = ex.Message
            Throw
        End Try

    End Function
    ''' <summary>
    ''' Schedule name list with configuration and site. Errors are passed on to the caller.
    ''' </summary>
    Public Function q_belmemex_as_schedule_name_list(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim lReturn_Value As Integer
        '   Definition is a view it is self joining
        ' on asset through the BelmeMex_agent table
        Dim sSelect As String
        Dim sWhere As String = ""
        Dim lIndex As Integer
        Dim cmd As New SqlCommand
        Dim sqlDataAdapter As New SqlDataAdapter
        Dim count_only_request As Boolean
        Dim sError As String
        Dim all_request As Boolean = False
        Dim structure_only_request As Boolean = False

        For lIndex = 0 To UBound(sql_parameters)
            ' Only add selection criteria if we have a value
            If sql_parameters(lIndex, 1) <> "" Then

                Select Case UCase(RTrim(sql_parameters(lIndex, 0)))
                    Case "COUNT_ONLY"
                        'count only code
                        If sql_parameters(lIndex, 1) = True Then count_only_request = True
                    Case "STRUCTURE_ONLY"
                        'structure_only CODE
                        If sql_parameters(lIndex, 1) = True Then structure_only_request = True
                    ' ALL with value True matters only when no filter was given; it lifts the
                    ' restriction to configuration id 0 that is added below.
                    Case "ALL"
                        'all code
                        If sql_parameters(lIndex, 1) = True Then all_request = True
                    Case "GMT_SCHED_CREATED_MIN"
                        sWhere &= "as_schedule.gmt_created >= " & SqlLiteral(sql_parameters(lIndex, 1)) & " and "
                    Case "GMT_SCHED_CREATED_MAX"
                        sWhere &= "as_schedule.gmt_created <= " & SqlLiteral(sql_parameters(lIndex, 1)) & " and "
                    Case "SITE_CODE"
                        sWhere &= "segment_on_site.site_code = " & SqlLiteral(sql_parameters(lIndex, 1)) & " and "
                    Case Else
                        sWhere &= "as_schedule." & SqlName(sql_parameters(lIndex, 0)) & " =" & SqlLiteral(sql_parameters(lIndex, 1)) & " and "
                End Select
            End If
        Next lIndex
        ' Here the creating-agent group is joined on as_schedule.agent_uuid, where the summary
        ' list uses by_agent_uuid. as_schedule_config is left outer joined, so schedules whose
        ' as_sched_config_id has no configuration row stay, with null configuration columns.
        sSelect = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") _
                   & " FROM BelmeMex_agent AS BelmeMex_agent_1 INNER JOIN agent AS agent_1 ON BelmeMex_agent_1.agent_uuid = agent_1.agent_uuid" _
                   & "      INNER JOIN as_schedule" _
                   & "      INNER JOIN asset ON as_schedule.asset_UUID = asset.UUID" _
                   & "      INNER JOIN agent ON as_schedule.assigned_agent_uuid = agent.agent_uuid" _
                   & "      INNER JOIN BelmeMex_agent ON agent.agent_uuid = BelmeMex_agent.agent_uuid" _
                   & " ON agent_1.agent_uuid = as_schedule.agent_uuid" _
                   & " INNER JOIN asset_on_segment ON asset.UUID = asset_on_segment.asset_UUID" _
                   & " LEFT OUTER JOIN as_schedule_config ON as_schedule.as_sched_config_id = as_schedule_config.as_sched_config_id" _
                   & " left join segment_on_site on asset_on_segment.segment_UUID= segment_on_site.segment_UUID "
        ' There are three outcomes. With any filter, only the filter applies and ALL is not looked
        ' at. With no filter and ALL not True, only schedules with as_sched_config_id = 0 are
        ' listed. With no filter and ALL True, every joined row is listed.
        If sWhere <> "" Then
            sSelect = sSelect & " WHERE " & ClsUtil.removeLastAndORInString(sWhere)
        Else
            If all_request <> True Then
                sSelect &= " WHERE as_schedule.as_sched_config_id = 0"
            End If
        End If
        ' The ordering by asset and then schedule is appended whichever branch ran above.
        sSelect &= " order by as_schedule.asset_UUID, as_schedule.as_schedule_id"
        '
        '  Define the User Select Statement based on the query type, basic or distinct
        '
        '  First do familieis, then status, then triage and then calibration.
        '
        cmd.CommandText = sSelect
        cmd.Connection = sql_connection
        sqlDataAdapter.SelectCommand = cmd
        '
        Try
            ' Rows fill q_belmemex_as_schedule_name_list, and that table's total row count is
            ' returned.
            sqlDataAdapter.Fill(return_dataset, "q_belmemex_as_schedule_name_list")
            q_belmemex_as_schedule_name_list = return_dataset.Tables("q_belmemex_as_schedule_name_list").Rows.Count
        Catch ex As Exception
            sError = ex.Message
            Throw

        End Try

    End Function
    ''' <summary>
    ''' Lists as_schedule columns with no joins. MIN_GMT_CREATED/MAX_GMT_CREATED bound gmt_created.
    ''' INCLUDE_IMAGE and COUNT_ONLY are accepted names that add no clause, and everything else is
    ''' an equality. There is no count path, so the list is filled on every call.
    ''' </summary>
    Public Function q_belmemex_as_sched_msg_list(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer

        Dim sSelect As String
        Dim sWhere As String = ""
        Dim lIndex As Integer
        Dim cmd As New SqlCommand
        Dim sqlDataAdapter As New SqlDataAdapter

        For lIndex = 0 To UBound(sql_parameters)
            ' Only add selection criteria if we have a value
            If sql_parameters(lIndex, 1) <> "" Then

                Select Case UCase(RTrim(sql_parameters(lIndex, 0)))
                    Case "MIN_GMT_CREATED"
                        sWhere &= "as_schedule.gmt_created >= " & SqlLiteral(sql_parameters(lIndex, 1)) & " and "
                    Case "MAX_GMT_CREATED"
                        sWhere &= "as_schedule.gmt_created <= " & SqlLiteral(sql_parameters(lIndex, 1)) & " and "
                    ' Listing these names stops Case Else from turning them into
                    ' as_schedule.[INCLUDE_IMAGE] or as_schedule.[COUNT_ONLY] tests.
                    Case "INCLUDE_IMAGE"
                        'do nothing
                    Case "COUNT_ONLY"
                        'count only code
                    Case Else
                        ' Other pairs give as_schedule.[name] ='value' and.
                        sWhere &= "as_schedule." & SqlName(sql_parameters(lIndex, 0)) & " =" & SqlLiteral(sql_parameters(lIndex, 1)) & " and "
                End Select
            End If
        Next lIndex
        '
        '  Define the User Select Statement based on the query type, basic or distinct
        '
        '  First do familieis, then status, then triage and then calibration.
        '
        sSelect = "Select " & _clsDBGlobs.BuildSelectColumns(return_columns, "") _
                  & " FROM as_schedule "
        ' Without any clause the whole as_schedule table is listed.
        If sWhere <> "" Then
            sSelect = sSelect & " where " & ClsUtil.removeLastAndORInString(sWhere)

        End If
        cmd.CommandText = sSelect
        cmd.Connection = sql_connection
        sqlDataAdapter.SelectCommand = cmd
        ' return_dataset must be a DataSet here. Rows fill q_belmemex_as_sched_msg_list, and the
        ' table's row count is returned.
        sqlDataAdapter.Fill(return_dataset, "q_belmemex_as_sched_msg_list")
        q_belmemex_as_sched_msg_list = return_dataset.Tables("q_belmemex_as_sched_msg_list").Rows.Count


    End Function
    ''' <summary>
    ''' Follows the same pattern on as_schedule_audit. MIN_GMT_CREATED/MAX_GMT_CREATED bound
    ''' gmt_audit, INCLUDE_IMAGE and COUNT_ONLY are skipped names, and other pairs are equalities.
    ''' Rows fill q_belmemex_as_sched_audit_msg_list.
    ''' </summary>
    Public Function q_belmemex_as_sched_audit_msg_list(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer

        Dim sSelect As String
        Dim sWhere As String = ""
        Dim lIndex As Integer
        Dim cmd As New SqlCommand
        Dim sqlDataAdapter As New SqlDataAdapter

        For lIndex = 0 To UBound(sql_parameters)
            ' Only add selection criteria if we have a value
            If sql_parameters(lIndex, 1) <> "" Then

                Select Case UCase(RTrim(sql_parameters(lIndex, 0)))
                    Case "MIN_GMT_CREATED"
                        ' There are no spaces around >= here; SQL Server reads gmt_audit>='x' the
                        ' same way.
                        sWhere &= "as_schedule_audit.gmt_audit>=" & SqlLiteral(sql_parameters(lIndex, 1)) & " and "
                    Case "MAX_GMT_CREATED"
                        sWhere &= "as_schedule_audit.gmt_audit<=" & SqlLiteral(sql_parameters(lIndex, 1)) & " and "
                    Case "INCLUDE_IMAGE"
                        'do nothing
                    Case "COUNT_ONLY"
                        'count only code
                    Case Else
                        sWhere &= "as_schedule_audit." & SqlName(sql_parameters(lIndex, 0)) & " =" & SqlLiteral(sql_parameters(lIndex, 1)) & " and "
                End Select
            End If
        Next lIndex
        '
        '  Define the User Select Statement based on the query type, basic or distinct
        '
        '  First do familieis, then status, then triage and then calibration.
        '
        sSelect = "Select " & _clsDBGlobs.BuildSelectColumns(return_columns, "") _
                  & " FROM as_schedule_audit "
        If sWhere <> "" Then
            sSelect = sSelect & " where " & ClsUtil.removeLastAndORInString(sWhere)

        End If
        cmd.CommandText = sSelect
        cmd.Connection = sql_connection
        sqlDataAdapter.SelectCommand = cmd
        ' Fill adds to any existing table of this name, and the count covers all of its rows.
        sqlDataAdapter.Fill(return_dataset, "q_belmemex_as_sched_audit_msg_list")
        q_belmemex_as_sched_audit_msg_list = return_dataset.Tables("q_belmemex_as_sched_audit_msg_list").Rows.Count


    End Function
    ''' <summary>
    ''' Lists as_schedule rows that match any one of the given pairs rather than all of them.
    ''' </summary>
    Public Function q_belmemex_datasync_as_schedule_msg_list(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer

        Dim sSelect As String
        Dim sWhere As String = ""
        Dim lIndex As Integer
        Dim cmd As New SqlCommand
        Dim sqlDataAdapter As New SqlDataAdapter

        ' There are no control names here, so COUNT_ONLY or INCLUDE_IMAGE with a value becomes a
        ' column test like any other pair.
        For lIndex = 0 To UBound(sql_parameters)
            ' Only add selection criteria if we have a value
            If sql_parameters(lIndex, 1) <> "" Then
                ' Ofr the datasync select statements, use the OR logic between statements
                ' to get all desired parameters.
                sWhere = sWhere & " as_schedule." & SqlName(sql_parameters(lIndex, 0)) & " = " & SqlLiteral(sql_parameters(lIndex, 1)) & " or "
            End If
        Next lIndex
        '
        '  Define the User Select Statement based on the query type, basic or distinct
        '
        '  First do familieis, then status, then triage and then calibration.
        '
        sSelect = "Select " & _clsDBGlobs.BuildSelectColumns(return_columns, "") _
                  & " FROM as_schedule "
        ' With pairs ('as_schedule_id', 5) and ('asset_UUID', u), the filter reads
        ' as_schedule.[as_schedule_id] = '5' or as_schedule.[asset_UUID] = 'u' once the trailing '
        ' or ' has gone through removeLastAndORInString. With no pairs, every row is listed.
        If sWhere <> "" Then
            sSelect = sSelect & " where " & ClsUtil.removeLastAndORInString(sWhere)

        End If
        cmd.CommandText = sSelect
        cmd.Connection = sql_connection
        sqlDataAdapter.SelectCommand = cmd
        ' Rows fill q_belmemex_datasync_as_schedule_msg_list, and that table's row count is
        ' returned.
        sqlDataAdapter.Fill(return_dataset, "q_belmemex_datasync_as_schedule_msg_list")
        q_belmemex_datasync_as_schedule_msg_list = return_dataset.Tables("q_belmemex_datasync_as_schedule_msg_list").Rows.Count


    End Function
    ''' <summary>
    ''' Deletes asset_schedule rows that match every non-empty pair, inside its own transaction, and
    ''' sends each value as a command parameter. sql_connection must already be open, because
    ''' BeginTransaction is called on it directly.
    ''' </summary>
    Public Function delete_as_schedule(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        'delete the asset_schedule rows that match the specified parameters
        Dim lReturn_Value As Integer
        '
        Dim sWhere As String = ""
        Dim lIndex As Integer
        Dim delete_parameters As New List(Of SqlParameter)
        '
        For lIndex = 0 To UBound(sql_parameters)
            ' Only add selection criteria if we have a value
            If sql_parameters(lIndex, 1) <> "" Then
                ' Parameters are named after the array row, so rows 0 and 2 with values and an
                ' empty row 1 give @p0 and @p2. Names stay unique because each row index is used
                ' only once.
                sWhere &= "asset_schedule." & SqlName(sql_parameters(lIndex, 0)) & " = @p" & lIndex & " and "
                ' The value is passed as given, and SqlParameter infers its SQL type from the
                ' value's .NET type.
                delete_parameters.Add(New SqlParameter("@p" & lIndex, sql_parameters(lIndex, 1)))
                '
                '
            End If
        Next lIndex
        Dim sSql As String = "delete from asset_schedule where " & ClsUtil.removeLastAndORInString(sWhere)

        ' The transaction is set on the command below, because a connection with a pending local
        ' transaction rejects commands that do not carry it.
        Dim transaction As SqlTransaction = sql_connection.BeginTransaction()
        Try
            Dim cmd As SqlCommand = New SqlCommand(sSql, sql_connection)
            cmd.CommandText = sSql
            cmd.Parameters.AddRange(delete_parameters.ToArray())
            cmd.Transaction = transaction
            cmd.ExecuteNonQuery()
            transaction.Commit()
        Catch
            ' On any failure the delete is undone before the exception goes on to the caller, and
            ' the Finally block disposes the transaction on both paths.
            transaction.Rollback()
            Throw
        Finally
            transaction.Dispose()
        End Try


    End Function


    ''' <summary>
    ''' One segment's schedules (getSegmentScheduleList). Its rows fill the table
    ''' "q_belmemex_as_schedule", the table the Message Center reads a schedule message's detail from
    ''' for asset and segment schedules alike. COUNT_ONLY and STRUCTURE_ONLY as in the other queries;
    ''' every other name filters an sg_schedule column.
    ''' </summary>
    Public Function q_belmemex_sg_schedule(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        ' Delegates to FillTableQuery with sg_schedule as the filtered table. Because the fill
        ' name is shared, a later fill into the same DataSet adds to rows of an asset schedule
        ' query already there.
        Return FillTableQuery(sql_connection, sql_parameters, return_columns, return_dataset, "sg_schedule", "q_belmemex_as_schedule")
    End Function

    ''' <summary>
    ''' The rows of one table filtered on its columns, filled as fill_name: COUNT_ONLY answers the
    ''' count, STRUCTURE_ONLY the empty table, every other name filters a column of the table.
    ''' </summary>
    Private Function FillTableQuery(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, ByVal return_dataset As DataSet, ByVal table As String, ByVal fill_name As String) As Integer
        Dim sWhere As String = ""
        Dim cmd As New SqlCommand
        Dim sqlDataAdapter As New SqlDataAdapter
        Dim count_only_request As Boolean = False
        Dim structure_only_request As Boolean = False

        ' Each non-control pair becomes table.[name] = @pN, where N is the array row, and the
        ' value, converted with CStr, goes into a parameter of that name. Row 3 gives @p3 whatever
        ' the earlier rows held.
        For lIndex As Integer = 0 To UBound(sql_parameters)
            If sql_parameters(lIndex, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(lIndex, 0)))
                    Case "COUNT_ONLY"
                        If sql_parameters(lIndex, 1) = 1 Then count_only_request = True
                    Case "STRUCTURE_ONLY"
                        If sql_parameters(lIndex, 1) = 1 Then structure_only_request = True
                    Case Else
                        ' The table name comes from the caller as plain text; only the column name
                        ' passes through SqlName.
                        sWhere &= table & "." & SqlName(sql_parameters(lIndex, 0)) & " = @p" & lIndex & " and "
                        cmd.Parameters.AddWithValue("@p" & lIndex, CStr(sql_parameters(lIndex, 1)))
                End Select
            End If
        Next lIndex

        Dim sSelect As String
        ' Count and list change only the head; both use the same table and filter.
        If count_only_request Then
            sSelect = "Select count(*) FROM " & table
        Else
            sSelect = "Select " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM " & table
        End If
        ' STRUCTURE_ONLY replaces the filter with 1 = 2 in count mode as well. With both flags
        ' set, count(*) ... where 1 = 2 runs and returns 0.
        If structure_only_request Then
            sSelect &= " where 1 = 2"
        ElseIf sWhere <> "" Then
            sSelect &= " where " & ClsUtil.removeLastAndORInString(sWhere)
        End If

        cmd.CommandText = sSelect
        cmd.Connection = sql_connection
        ' ExecuteScalar needs sql_connection to be open, whereas Fill below opens and closes a
        ' closed connection on its own.
        If count_only_request Then
            Return CInt(cmd.ExecuteScalar())
        End If
        sqlDataAdapter.SelectCommand = cmd
        sqlDataAdapter.Fill(return_dataset, fill_name)
        ' The count covers every row in the fill table, including rows left from earlier fills.
        Return return_dataset.Tables(fill_name).Rows.Count
    End Function

    ''' <summary>
    ''' The engineering unit types (getEUTypeList), of one reference unit type when RU_TYPE_CODE is
    ''' given. COUNT_ONLY as in the other queries.
    ''' </summary>
    Public Function q_belmemex_eu_type_list(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim cmd As New SqlCommand
        Dim count_only_request As Boolean = False
        Dim sWhere As String = ""

        For lIndex As Integer = 0 To UBound(sql_parameters)
            If sql_parameters(lIndex, 1) <> "" Then
                ' Only COUNT_ONLY and RU_TYPE_CODE are read, and all other names are ignored.
                Select Case UCase(RTrim(sql_parameters(lIndex, 0)))
                    Case "COUNT_ONLY"
                        If sql_parameters(lIndex, 1) = 1 Then count_only_request = True
                    Case "RU_TYPE_CODE"
                        ' The value is converted with CInt, so it must be a number or numeric
                        ' text. '7' filters ru_type_code = 7, while text that is not a number
                        ' raises an InvalidCastException before the query runs.
                        sWhere = " where eng_unit_type.ru_type_code = @ru_type_code"
                        cmd.Parameters.AddWithValue("@ru_type_code", CInt(sql_parameters(lIndex, 1)))
                End Select
            End If
        Next lIndex

        cmd.Connection = sql_connection
        If count_only_request Then
            ' The count uses the same WHERE and parameter as the list, so the two agree.
            cmd.CommandText = "Select count(*) FROM eng_unit_type" & sWhere
            Return CInt(cmd.ExecuteScalar())
        End If
        cmd.CommandText = "Select " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM eng_unit_type" & sWhere
        ' The adapter built on cmd uses it as its SelectCommand.
        Dim sqlDataAdapter As New SqlDataAdapter(cmd)
        sqlDataAdapter.Fill(return_dataset, "q_belmemex_eu_type_list")
        Return return_dataset.Tables("q_belmemex_eu_type_list").Rows.Count
    End Function

    ''' <summary>
    ''' The audit rows of segment schedules (getSegmentScheduleAuditList), filled as
    ''' "q_belmemex_sg_sched_audit". COUNT_ONLY and STRUCTURE_ONLY as in the other queries; every
    ''' other name filters an sg_schedule_audit column.
    ''' </summary>
    Public Function q_belmemex_sg_sched_audit(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Return FillTableQuery(sql_connection, sql_parameters, return_columns, return_dataset, "sg_schedule_audit", "q_belmemex_sg_sched_audit")
    End Function

    ''' <summary>
    ''' The segment schedules of a site (getSgNextSchedBySiteList): sg_schedule rows of the segments
    ''' on the site (segment_on_site), next scheduled between GMT_NEXT_SCHEDULED_MIN and
    ''' GMT_NEXT_SCHEDULED_MAX when given. COUNT_ONLY and STRUCTURE_ONLY as in the other queries.
    ''' </summary>
    Public Function q_belmemex_sg_next_sched_by_site(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim sWhere As String = ""
        Dim cmd As New SqlCommand
        Dim count_only_request As Boolean = False
        Dim structure_only_request As Boolean = False

        For lIndex As Integer = 0 To UBound(sql_parameters)
            If sql_parameters(lIndex, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(lIndex, 0)))
                    Case "COUNT_ONLY"
                        If sql_parameters(lIndex, 1) = 1 Then count_only_request = True
                    Case "STRUCTURE_ONLY"
                        If sql_parameters(lIndex, 1) = 1 Then structure_only_request = True
                    ' Range and site values are sent as parameters after CStr, and SQL Server
                    ' converts them to the column types.
                    Case "GMT_NEXT_SCHEDULED_MIN"
                        sWhere &= "sg_schedule.gmt_next_scheduled >= @p" & lIndex & " and "
                        cmd.Parameters.AddWithValue("@p" & lIndex, CStr(sql_parameters(lIndex, 1)))
                    Case "GMT_NEXT_SCHEDULED_MAX"
                        sWhere &= "sg_schedule.gmt_next_scheduled <= @p" & lIndex & " and "
                        cmd.Parameters.AddWithValue("@p" & lIndex, CStr(sql_parameters(lIndex, 1)))
                    ' SITE_CODE is matched on segment_on_site, the inner-joined link from segment
                    ' to site.
                    Case "SITE_CODE"
                        sWhere &= "segment_on_site.site_code = @p" & lIndex & " and "
                        cmd.Parameters.AddWithValue("@p" & lIndex, CStr(sql_parameters(lIndex, 1)))
                    Case Else
                        sWhere &= "sg_schedule." & SqlName(sql_parameters(lIndex, 0)) & " = @p" & lIndex & " and "
                        cmd.Parameters.AddWithValue("@p" & lIndex, CStr(sql_parameters(lIndex, 1)))
                End Select
            End If
        Next lIndex

        Dim sSelect As String
        If structure_only_request Then
            ' Structure mode returns the sg_schedule columns with no rows; the site columns are
            ' not included.
            sSelect = "Select * FROM sg_schedule where 1 = 2"
        Else
            If count_only_request Then
                ' The count has no DISTINCT, so it counts joined rows, one per segment-and-site
                ' pair, while the list merges rows that are equal in all chosen columns.
                sSelect = "Select count(*)"
            Else
                sSelect = "Select distinct " & _clsDBGlobs.BuildSelectColumns(return_columns, "")
            End If
            ' Because this is an inner join, segments on no site are left out, and a segment on
            ' two sites gives one row per site.
            sSelect &= " FROM sg_schedule INNER JOIN segment_on_site ON sg_schedule.segment_UUID = segment_on_site.segment_UUID"
            If sWhere <> "" Then
                sSelect &= " where " & ClsUtil.removeLastAndORInString(sWhere)
            End If
        End If

        cmd.CommandText = sSelect
        cmd.Connection = sql_connection
        ' When both flags are set, structure mode wins, and the empty table is filled instead of a
        ' count being taken.
        If count_only_request AndAlso Not structure_only_request Then
            Return CInt(cmd.ExecuteScalar())
        End If
        Dim sqlDataAdapter As New SqlDataAdapter(cmd)
        ' Rows fill q_belmemex_sg_next_sched_by_site, and that table's row count is returned.
        sqlDataAdapter.Fill(return_dataset, "q_belmemex_sg_next_sched_by_site")
        Return return_dataset.Tables("q_belmemex_sg_next_sched_by_site").Rows.Count
    End Function

End Class
End Namespace

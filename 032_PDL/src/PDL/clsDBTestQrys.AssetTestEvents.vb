' Builds and runs parameterized SELECT queries on BelmeMex_test_event, filling a DataSet the
' caller supplies and returning the number of rows in the result table. Every method walks a
' two-column key/value array. Recognised keys set flags or special filters. Every other key
' becomes an equality filter: its column name goes through QuoteColumnName and its value is bound
' on the method's one SqlCommand by AddSqlValueParameter. Clauses are built with a trailing "and "
' that removeLastAndORInString receives before the WHERE is written. Two methods first run a
' max(gmt_event) baseline query on that same command, then keep only events at or after its
' result; LAST_N_DATA caps how many rows Fill reads.
Imports System.Data.SqlClient

Namespace PDL
Partial Public Class clsDBTestQrys





    ''' <summary>
    ''' sql_parameters is a two-column array: column 0 holds a key and column 1 its value.
    ''' Recognised keys set flags or fixed filters. Any other key becomes an equality filter on that
    ''' BelmeMex_test_event column. The return value is the number of rows filled. In count mode that
    ''' is the one count row, so the count itself is in the first cell.
    ''' </summary>
    Public Function q_belmemex_test_event_by_asset(ByVal sql_connection As SqlConnection, ByVal sql_parameters As Object(,), ByVal return_columns As Object(,), ByVal database_type As BELMEMEX_DatabaseType, Optional ByVal return_dataset As DataSet = Nothing) As Integer

        Dim sql_str As String
        Dim parameter_str As String = ""
        Dim counter As Integer
        ' This one command gathers every value parameter while the clauses are built, so the
        ' command that finally runs must be this one or the placeholders in parameter_str would be
        ' unbound.
        Dim sql_command As New SqlClient.SqlCommand
        Dim sql_adapter As New SqlClient.SqlDataAdapter
        Dim count_only As Boolean
        Dim last_n_data As Boolean
        Dim last_n_data_count As Integer
        ' Character offset in parameter_str where the first MIN_GMT_EVENT or MAX_GMT_EVENT clause
        ' begins, or -1 while none has been seen; ADDITIONAL_GMT_EVENT_LIST opens its parenthesis
        ' there.
        Dim gmt_range_at As Integer = -1

        Dim upperCase As String

        ' A row whose value is empty is skipped whole, flags included. Keys are matched after
        ' trailing spaces are trimmed and case is raised, so "count_only " still matches
        ' COUNT_ONLY.
        For counter = 0 To UBound(sql_parameters, 1)
            If sql_parameters(counter, 1) <> "" Then
                upperCase = UCase(RTrim(sql_parameters(counter, 0)))
                Select Case upperCase
                    Case "COUNT_ONLY"
                        ' The late-bound comparison converts the value, so both the number 1 and
                        ' the string "1" turn the flag on; a value that cannot convert to a number
                        ' raises a cast error.
                        If sql_parameters(counter, 1) = 1 Then
                            count_only = True
                        End If
                    Case "LC_ISPENDING"
                        If sql_parameters(counter, 1) = 1 Then
                            ' Any value other than 1 adds no pending filter at all.
                            parameter_str = parameter_str & "BelmeMex_test_event.lc_ispending IN (1,2,3) and "
                        End If

                    Case "MIN_GMT_EVENT"
                        ' Only the first range clause records its offset. With entries A then MIN,
                        ' gmt_range_at is the length of A's clause plus its " and ", so the range
                        ' group starts right after A.
                        If gmt_range_at < 0 Then gmt_range_at = parameter_str.Length
                        parameter_str = parameter_str & "BelmeMex_test_event.gmt_event >= " & AddSqlValueParameter(sql_command, sql_parameters(counter, 1)) & " and "
                    Case "MAX_GMT_EVENT"
                        If gmt_range_at < 0 Then gmt_range_at = parameter_str.Length
                        parameter_str = parameter_str & "BelmeMex_test_event.gmt_event <= " & AddSqlValueParameter(sql_command, sql_parameters(counter, 1)) & " and "
                    Case "NON_EAC_TESTS"
                        ' Every nonempty value other than 1, such as 0 or 2, keeps only source 3.
                        If sql_parameters(counter, 1) = 1 Then
                            parameter_str = parameter_str & "BelmeMex_test_event.measurement_source != 3 and "
                        Else
                            parameter_str = parameter_str & "BelmeMex_test_event.measurement_source = 3 and "
                        End If

                    Case "SOURCE_FILTER"
                        ' Values other than "1" and "2" add nothing. "1" gives the same clause as
                        ' NON_EAC_TESTS with a non-1 value, and "2" gives the same clause as
                        ' NON_EAC_TESTS=1.
                        Select Case sql_parameters(counter, 1)
                            Case "0"
                                'do nothing, truly display all

                            Case "1"
                                parameter_str = parameter_str & "BelmeMex_test_event.measurement_source = 3 and "
                            Case "2"
                                parameter_str = parameter_str & "BelmeMex_test_event.measurement_source != 3 and "
                        End Select

                    ' The list is ORed with the date range collected before it, so with the
                    ' entries a, min, list, b the result is a and (min or gmt_event in (...)) and
                    ' b. With no range before it, only the listed events pass.
                    Case "ADDITIONAL_GMT_EVENT_LIST"

                        ' Split returns at least one element, so a value with no comma becomes a
                        ' one-item list; the pieces are not trimmed, so "e1, e2" binds " e2" with
                        ' its leading space.
                        Dim eventStrArray As String() = sql_parameters(counter, 1).ToString.Split(","c)

                        If eventStrArray.Length > 0 Then
                            'first check and see if we need to add an OR
                            ' The list widens only the date range; the other filters hold for it too.
                            parameter_str = parameter_str.Insert(If(gmt_range_at < 0, parameter_str.Length, gmt_range_at), "(")
                            ' Trace for A, MIN, list "e1,e2": the insert gives "A and (MIN and ".
                            ' That ends with "and ", so it goes through removeLastAndORInString
                            ' and " or " is appended, giving "A and (MIN or ".
                            If parameter_str.EndsWith("and ") Then
                                ' With no range before the list, the "(" is added at the very end,
                                ' so this branch is skipped and the group holds only the IN list.
                                parameter_str = ClsUtil.removeLastAndORInString(parameter_str)
                                parameter_str = parameter_str + " or "
                            End If

                            parameter_str = parameter_str + "BelmeMex_test_event.gmt_event in ("
                            'add each gmt_event to the query
                            For i = 0 To eventStrArray.Length - 1
                                ' Each event is bound as its own parameter, so a list of n events
                                ' adds n parameters to the command.
                                parameter_str = parameter_str + AddSqlValueParameter(sql_command, eventStrArray(i))
                                If i < eventStrArray.Length - 1 Then
                                    parameter_str = parameter_str + ","
                                End If
                            Next
                            ' The first ")" closes the IN list and the second closes the group
                            ' opened above. The trailing "and" lets later entries follow and is
                            ' trimmed before the WHERE is built.
                            parameter_str += ")) and  "
                        End If

                    Case "LAST_N_DATA"
                        last_n_data = True
                        ' CInt raises an error for a value that is not numeric. The count later
                        ' becomes the maxRecords argument of Fill.
                        last_n_data_count = CInt(sql_parameters(counter, 1))
                    Case Else
                        ' Any unrecognised key is taken as a BelmeMex_test_event column, so a
                        ' misspelt flag silently turns into a column filter.
                        parameter_str = parameter_str & "BelmeMex_test_event." & QuoteColumnName(sql_parameters(counter, 0)) & " = " & AddSqlValueParameter(sql_command, sql_parameters(counter, 1)) & " and "
                End Select
            End If
        Next
        ' The select joins the tech class with an inner join and the agent, test location, test
        ' type and eac_agent tables with left joins. An event with no tech class row is therefore
        ' dropped, while missing rows in the other tables only leave their columns empty.
        sql_str = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM " _
& "BelmeMex_test_event INNER JOIN ref_belmemex_tech_class ON BelmeMex_test_event.belmemex_tech_class_id = ref_belmemex_tech_class.belmemex_tech_class_id" _
& " LEFT JOIN BelmeMex_agent ON BelmeMex_test_event.agent_uuid = BelmeMex_agent.agent_uuid " _
& "LEFT OUTER JOIN BelmeMex_test_loc_items ON BelmeMex_test_event.test_loc_item_id = BelmeMex_test_loc_items.Test_Loc_Item_ID " _
& " LEFT OUTER JOIN ref_BelmeMex_test_loc_type ON BelmeMex_test_loc_items.Test_Loc_Type_ID = ref_BelmeMex_test_loc_type.test_loc_type_id " _
& " LEFT JOIN ref_BelmeMex_test_type on ref_BelmeMex_test_type.test_type_id=BelmeMex_test_event.test_type_id " _
& " LEFT JOIN eac_agent on BelmeMex_test_event.eac_agent_uuid=eac_agent.agent_uuid "

        ' With no filter at all there is no WHERE and no ORDER BY, and COUNT_ONLY has no effect,
        ' so the full unfiltered join is selected.
        If parameter_str <> "" Then
            parameter_str = ClsUtil.removeLastAndORInString(parameter_str)
            ' Not binds before Or, so LAST_N_DATA overrides COUNT_ONLY. COUNT_ONLY=1 with
            ' LAST_N_DATA=5 fills up to five ordered event rows, not a count.
            If Not count_only Or last_n_data Then
                sql_str = sql_str & " where " & parameter_str & " ORDER BY BelmeMex_test_event.belmemex_tech_class_id," & _
                " BelmeMex_test_event.belmemex_as_sect_id, BelmeMex_test_event.test_type_id, BelmeMex_test_event.gmt_event DESC"
            Else
                ' The count query has none of the joins, so filters must name only
                ' BelmeMex_test_event columns.
                sql_str = "Select count(*) from BelmeMex_test_event where " & parameter_str
            End If

        End If
        sql_command.CommandText = sql_str
        sql_command.Connection = sql_connection
        sql_adapter.SelectCommand = sql_command
        Dim ds_table_name As String : ds_table_name = "q_belmemex_test_event_by_asset"

        ' A maxRecords of 0 means no limit, so without LAST_N_DATA every row is read; with it,
        ' Fill takes the first N rows in ORDER BY order. The DataSet must be supplied, because
        ' Fill cannot fill Nothing, and rows are added to any existing table of this name.
        sql_adapter.Fill(return_dataset, 0, last_n_data_count, ds_table_name)

        Return return_dataset.Tables(ds_table_name).Rows.Count
    End Function
    ''' <summary>
    ''' By default only events at or after the most recent baseline event that matches the same
    ''' filters are listed. IS_BASELINE=0 turns that off, and IS_SESSION=1 ties the events to the
    ''' asset's active session.
    ''' </summary>
    Public Function q_belmemex_asset_test_event(ByVal sql_connection As SqlConnection, ByVal sql_parameters As Object(,), ByVal return_columns As Object(,), ByVal database_type As BELMEMEX_DatabaseType, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim sql_str As String
        Dim parameter_str As String = ""
        Dim counter As Integer
        Dim sql_command As New SqlClient.SqlCommand
        Dim sql_adapter As New SqlClient.SqlDataAdapter
        Dim count_only As Boolean

        Dim last_n_data As Boolean
        Dim last_n_data_count As Integer

        Dim isBaseLine As Boolean
        Dim isSession As Boolean
        Dim latestBaselineGMT As String = ""
        Dim itemNull As Boolean

        ' Baseline mode is on unless an IS_BASELINE entry with the value 0 is given; an empty
        ' IS_BASELINE value is skipped and leaves it on.
        isBaseLine = True
        isSession = False


        Dim upperCase As String

        For counter = 0 To UBound(sql_parameters, 1)
            If sql_parameters(counter, 1) <> "" Then
                upperCase = UCase(RTrim(sql_parameters(counter, 0)))
                Select Case upperCase
                    Case "COUNT_ONLY"
                        If sql_parameters(counter, 1) = 1 Then
                            count_only = True
                        End If
                    Case "LAST_N_DATA"
                        last_n_data = True
                        last_n_data_count = CInt(sql_parameters(counter, 1))
                    Case "IS_BASELINE"
                        If sql_parameters(counter, 1) = 0 Then
                            isBaseLine = False
                        Else
                            isBaseLine = True
                        End If
                    Case "IS_SESSION"
                        If sql_parameters(counter, 1) = 1 Then
                            isSession = True

                        End If

                    Case Else
                        ' Filters are qualified with the event table, so the same string fits both
                        ' the baseline query and the joined main query.
                        parameter_str = parameter_str & "BelmeMex_test_event." & QuoteColumnName(sql_parameters(counter, 0)) & " = " & AddSqlValueParameter(sql_command, sql_parameters(counter, 1)) & " and "
                End Select
            End If
        Next

        ' parameter_str still ends in "and " here, and " baseline = 1" completes it. With no
        ' filters the WHERE holds only baseline = 1, so the latest baseline over all events is
        ' used.
        If isBaseLine Then
            If (isSession) Then
                ' The session form counts only baseline events of the asset's active session that
                ' also have an asset_on_segment row for that session.
                latestBaselineGMT = "Select max(gmt_event) FROM BelmeMex_test_event INNER JOIN asset ON BelmeMex_test_event.asset_UUID = asset.UUID" _
                   & " AND BelmeMex_test_event.session_id =asset.lc_active_session_id" _
                   & " INNER JOIN asset_on_segment ON asset.UUID = asset_on_segment.asset_UUID" _
                   & " AND asset.lc_active_session_id = asset_on_segment.lc_session_id" _
                   & " AND asset.lc_active_session_id = asset_on_segment.lc_session_id where " + parameter_str + " baseline = 1"

            Else
                latestBaselineGMT = "Select max(gmt_event) from belmemex_test_event where  " + parameter_str + " baseline = 1"
            End If

            ' The command already holds the filter parameters, and the baseline query uses the
            ' same placeholders. The main query later replaces CommandText but keeps these
            ' parameters and adds more.
            sql_command.CommandText = latestBaselineGMT
            sql_command.Connection = sql_connection
            sql_adapter.SelectCommand = sql_command
            sql_adapter.Fill(return_dataset, 0, last_n_data_count, "q_belmemex_asset_test_event_baseline")

            ' max over no rows yields NULL, which arrives as DBNull. itemNull then suppresses the
            ' lower time bound, and all matching events are listed.
            If (Not return_dataset.Tables("q_belmemex_asset_test_event_baseline").Rows(0)(0).GetType().ToString().Equals("System.DBNull")) Then
                ' The timestamp is kept as a string and later bound as a parameter value.
                latestBaselineGMT = return_dataset.Tables("q_belmemex_asset_test_event_baseline").Rows(0)(0)
                itemNull = False
            Else
                itemNull = True
            End If
            ' The temporary table is dropped so return_dataset ends up holding only the main
            ' result, and the name is free for the next call.
            return_dataset.Tables.Remove("q_belmemex_asset_test_event_baseline")
        End If

        ' The count has the joins of the full select, so it counts the rows it lists.
        If count_only Then
            ' The count has no DISTINCT, so it counts joined rows, not distinct selected rows.
            sql_str = "Select count(*) FROM "
        Else
            sql_str = "SELECT distinct " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM "
        End If
        sql_str = sql_str _
        & "BelmeMex_test_event INNER Join ref_BelmeMex_tech_class ON BelmeMex_test_event.belmemex_tech_class_id =ref_BelmeMex_tech_class.belmemex_tech_class_id" _
        & " INNER JOIN asset_on_segment ON BelmeMex_test_event.asset_UUID = asset_on_segment.asset_UUID" _
        & " And belmemex_test_event.session_id = asset_on_segment.lc_session_id" _
        & " INNER Join segment ON asset_on_segment.segment_uuid = segment.segment_uuid" _
        & " LEFT Join segment_on_site ON asset_on_segment.segment_uuid = segment_on_site.segment_uuid" _
        & " INNER Join asset ON BelmeMex_test_event.asset_UUID = asset.UUID AND asset_on_segment.asset_UUID = asset.UUID "
        If isSession Then
            ' This condition is added whether or not baseline mode is on.
            sql_str = sql_str + " AND BelmeMex_test_event.session_id = asset.lc_active_session_id "
        End If


        ' The baseline bound and the repeated session condition are added only inside this block,
        ' so with no equality filter there is no WHERE and neither restriction applies.
        If parameter_str <> "" Then
            parameter_str = ClsUtil.removeLastAndORInString(parameter_str)

            If isBaseLine Then
                If Not itemNull Then
                    ' Example: with ASSET_UUID=X and a latest baseline at time T, the WHERE
                    ' becomes "asset filter and gmt_event >= T", which lists events from that
                    ' baseline onward.
                    parameter_str = parameter_str & " and gmt_event >= " & AddSqlValueParameter(sql_command, latestBaselineGMT)
                End If
                If (isSession) Then
                    parameter_str = parameter_str & " and BelmeMex_test_event.session_id = asset.lc_active_session_id"
                End If

            End If
            sql_str = sql_str & " where " & parameter_str
            ' The ORDER BY is left off the count because its columns are neither aggregated nor
            ' grouped.
            If Not count_only Then
                sql_str = sql_str & " ORDER BY BelmeMex_test_event.belmemex_tech_class_id," & _
                " BelmeMex_test_event.belmemex_as_sect_id, BelmeMex_test_event.test_type_id, BelmeMex_test_event.gmt_event DESC"
            End If
        End If
        sql_command.CommandText = sql_str
        sql_command.Connection = sql_connection
        sql_adapter.SelectCommand = sql_command
        ' The same Fill rules hold: 0 reads all rows, and a positive LAST_N_DATA keeps the first N
        ' in ORDER BY order.
        sql_adapter.Fill(return_dataset, 0, last_n_data_count, "q_belmemex_asset_test_event")

        Return return_dataset.Tables("q_belmemex_asset_test_event").Rows.Count
    End Function
    ''' <summary>
    ''' Like q_belmemex_asset_test_event, but MIN_GMT_EVENT and MAX_GMT_EVENT switch baseline mode
    ''' off. ALL_SEGMENTS=1 drops the asset join and the active-session restriction.
    ''' </summary>
    Public Function q_belmemex_asset_test_event_by_all_segments(ByVal sql_connection As SqlConnection, ByVal sql_parameters As Object(,), ByVal return_columns As Object(,), ByVal database_type As BELMEMEX_DatabaseType, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim sql_str As String
        Dim parameter_str As String = ""
        Dim counter As Integer
        Dim sql_command As New SqlClient.SqlCommand
        Dim sql_adapter As New SqlClient.SqlDataAdapter
        Dim count_only As Boolean

        Dim last_n_data As Boolean
        Dim last_n_data_count As Integer


        Dim isBaseLine As Boolean
        Dim isMinGmt As Boolean
        Dim latestBaselineGMT As String = ""


        ' typeStr and assetStr hold the ASSET_ORG_SITE and ASSET_UUID values for the baseline
        ' query; a key left out stays "".
        Dim typeStr As String
        Dim assetStr As String
        Dim minGmt As String
        Dim maxGmt As String
        Dim allSegments As Boolean

        typeStr = ""
        assetStr = ""
        minGmt = ""
        maxGmt = ""
        isMinGmt = False
        isBaseLine = True
        allSegments = False


        Dim upperCase As String

        For counter = 0 To UBound(sql_parameters, 1)
            If sql_parameters(counter, 1) <> "" Then
                upperCase = UCase(RTrim(sql_parameters(counter, 0)))
                Select Case upperCase
                    Case "COUNT_ONLY"
                        If sql_parameters(counter, 1) = 1 Then
                            count_only = True
                        End If

                    ' Giving either bound turns baseline mode off. A later IS_LAST_BASELINE=1
                    ' turns it back on, so the baseline query runs, but the WHERE still uses the
                    ' range because isMinGmt is checked first.
                    Case "MIN_GMT_EVENT"
                        minGmt = sql_parameters(counter, 1)
                        isMinGmt = True
                        isBaseLine = False

                    Case "MAX_GMT_EVENT"
                        maxGmt = sql_parameters(counter, 1)
                        isMinGmt = True
                        isBaseLine = False

                    Case "LAST_N_DATA"
                        last_n_data = True
                        last_n_data_count = CInt(sql_parameters(counter, 1))
                    Case "IS_LAST_BASELINE"
                        If sql_parameters(counter, 1) = 0 Then
                            isBaseLine = False
                        Else
                            isBaseLine = True
                        End If

                    Case "ALL_SEGMENTS"
                        If sql_parameters(counter, 1) = 1 Then
                            allSegments = True
                        End If

                    Case Else
                        parameter_str = parameter_str & "BelmeMex_test_event." & QuoteColumnName(sql_parameters(counter, 0)) & " = " & AddSqlValueParameter(sql_command, sql_parameters(counter, 1)) & " and "
                        ' These two keys are still added as equality filters; they are also
                        ' remembered for the baseline query.
                        If upperCase = "ASSET_ORG_SITE" Then
                            typeStr = sql_parameters(counter, 1)
                        ElseIf upperCase = "ASSET_UUID" Then
                            assetStr = sql_parameters(counter, 1)
                        End If
                End Select
            End If
        Next

        If (isBaseLine) Then
            ' Unlike q_belmemex_asset_test_event, this baseline looks only at site and asset and
            ' ignores the other filters; a missing key binds an empty string.
            latestBaselineGMT = "Select max(gmt_event) from belmemex_test_event where baseline = 1 and asset_org_site = " + AddSqlValueParameter(sql_command, typeStr) + " and asset_UUID = " + AddSqlValueParameter(sql_command, assetStr) + " "
            sql_command.CommandText = latestBaselineGMT
            sql_command.Connection = sql_connection
            sql_adapter.SelectCommand = sql_command
            ' The baseline table is not removed, so it stays in return_dataset next to the result
            ' table.
            sql_adapter.Fill(return_dataset, 0, last_n_data_count, "q_belmemex_test_event_by_asset_segment")
            latestBaselineGMT = return_dataset.Tables(0).Rows(0)(0)
        End If




        ' The count has none of the joins, so ALL_SEGMENTS and the active-session restriction
        ' change nothing in count mode, and filters must name event columns.
        If count_only Then
            sql_str = "Select count(*) from BelmeMex_test_event "
        Else
            sql_str = "SELECT distinct " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM " _
            & "BelmeMex_test_event INNER Join ref_BelmeMex_tech_class ON BelmeMex_test_event.belmemex_tech_class_id = ref_BelmeMex_tech_class.belmemex_tech_class_id" _
            & " INNER JOIN asset_on_segment ON BelmeMex_test_event.asset_UUID =asset_on_segment.asset_UUID" _
            & " And belmemex_test_event.session_id = asset_on_segment.lc_session_id" _
            & " INNER Join segment ON asset_on_segment.segment_UUID = segment.segment_UUID" _
            & " left join segment_on_site on segment.segment_UUID= segment_on_site.segment_UUID "

            ' Without ALL_SEGMENTS, only events recorded in the asset's active session are listed.
            If Not allSegments Then
                sql_str = sql_str & " INNER Join asset ON BelmeMex_test_event.asset_UUID = asset.UUID AND asset_on_segment.asset_UUID =asset.UUID AND " & _
                " BelmeMex_test_event.session_id = asset.lc_active_session_id"
            End If

        End If


        ' The range or baseline bound is added only when at least one equality filter exists; a
        ' range given alone produces no WHERE.
        If parameter_str <> "" Then
            parameter_str = ClsUtil.removeLastAndORInString(parameter_str)
            ' Example: MIN=a, MAX=b and ASSET_UUID=X give "asset filter and gmt_event >= a and
            ' gmt_event <= b", and no baseline query runs.
            If isMinGmt Then
                If minGmt <> "" Then
                    parameter_str = parameter_str & " and BelmeMex_test_event.gmt_event >= " & AddSqlValueParameter(sql_command, minGmt)
                End If
                If maxGmt <> "" Then
                    parameter_str = parameter_str & " and BelmeMex_test_event.gmt_event <= " & AddSqlValueParameter(sql_command, maxGmt)
                End If


            ElseIf isBaseLine Then
                ' This line is reached only when no range key was given and baseline mode is on.
                parameter_str = parameter_str & " and gmt_event >= " & AddSqlValueParameter(sql_command, latestBaselineGMT)

            End If

            sql_str = sql_str & " where " & parameter_str
            If Not count_only Then
                sql_str = sql_str & " ORDER BY BelmeMex_test_event.belmemex_tech_class_id," & _
                " BelmeMex_test_event.belmemex_as_sect_id, BelmeMex_test_event.test_type_id, BelmeMex_test_event.gmt_event DESC"
            End If
        End If
        sql_command.CommandText = sql_str
        sql_command.Connection = sql_connection
        sql_adapter.SelectCommand = sql_command
        ' The same Fill rules hold: 0 reads all rows, and a positive LAST_N_DATA keeps the first N
        ' rows.
        sql_adapter.Fill(return_dataset, 0, last_n_data_count, "q_belmemex_asset_test_event_by_all_segments")

        Return return_dataset.Tables("q_belmemex_asset_test_event_by_all_segments").Rows.Count
    End Function
    ''' <summary>
    ''' Like q_belmemex_asset_test_event_by_all_segments but with no baseline and no asset join:
    ''' only the equality filters and the optional MIN/MAX range apply.
    ''' </summary>
    Public Function q_belmemex_asset_test_event_by_date_range(ByVal sql_connection As SqlConnection, ByVal sql_parameters As Object(,), ByVal return_columns As Object(,), ByVal database_type As BELMEMEX_DatabaseType, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim sql_str As String
        Dim parameter_str As String = ""
        Dim counter As Integer
        Dim sql_command As New SqlClient.SqlCommand
        Dim sql_adapter As New SqlClient.SqlDataAdapter
        Dim count_only As Boolean

        Dim last_n_data As Boolean
        Dim last_n_data_count As Integer


        Dim isBaseLine As Boolean
        Dim isMinGmt As Boolean


        Dim minGmt As String
        Dim maxGmt As String
        Dim allSegments As Boolean

        minGmt = ""
        maxGmt = ""
        isMinGmt = False
        isBaseLine = True
        allSegments = False


        Dim upperCase As String

        For counter = 0 To UBound(sql_parameters, 1)
            If sql_parameters(counter, 1) <> "" Then
                upperCase = UCase(RTrim(sql_parameters(counter, 0)))
                Select Case upperCase
                    Case "COUNT_ONLY"
                        If sql_parameters(counter, 1) = 1 Then
                            count_only = True
                        End If

                    ' Each bound is stored and applied on its own, so one open end is allowed.
                    Case "MIN_GMT_EVENT"
                        minGmt = sql_parameters(counter, 1)
                        isMinGmt = True
                        isBaseLine = False

                    Case "MAX_GMT_EVENT"
                        maxGmt = sql_parameters(counter, 1)
                        isMinGmt = True
                        isBaseLine = False

                    Case "LAST_N_DATA"
                        last_n_data = True
                        last_n_data_count = CInt(sql_parameters(counter, 1))

                    Case Else
                        ' Every key other than COUNT_ONLY, the two bounds and LAST_N_DATA becomes
                        ' an event-column equality filter.
                        parameter_str = parameter_str & "BelmeMex_test_event." & QuoteColumnName(sql_parameters(counter, 0)) & " = " & AddSqlValueParameter(sql_command, sql_parameters(counter, 1)) & " and "
                End Select
            End If
        Next



        If count_only Then
            ' The count has no joins, so it can include events with no asset_on_segment row, which
            ' the select leaves out.
            sql_str = "Select count(*) from BelmeMex_test_event "
        Else
            ' There is no asset join, so events from every session that has a matching
            ' asset_on_segment row are listed, not just the active one.
            sql_str = "SELECT distinct " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM " _
            & "BelmeMex_test_event INNER Join ref_BelmeMex_tech_class ON BelmeMex_test_event.belmemex_tech_class_id = ref_BelmeMex_tech_class.belmemex_tech_class_id" _
            & " INNER JOIN asset_on_segment ON BelmeMex_test_event.asset_UUID = asset_on_segment.asset_UUID" _
            & " And belmemex_test_event.session_id = asset_on_segment.lc_session_id" _
            & " INNER Join segment ON asset_on_segment.segment_UUID = segment.segment_UUID" _
            & " left join segment_on_site on asset_on_segment.segment_UUID= segment_on_site.segment_UUID "
        End If

        ' The range is added only when an equality filter exists; MIN or MAX alone leaves the
        ' query with no WHERE.
        If parameter_str <> "" Then
            parameter_str = ClsUtil.removeLastAndORInString(parameter_str)
            If isMinGmt Then
                If minGmt <> "" Then
                    parameter_str = parameter_str & " and BelmeMex_test_event.gmt_event >= " & AddSqlValueParameter(sql_command, minGmt)
                End If
                If maxGmt <> "" Then
                    parameter_str = parameter_str & " and BelmeMex_test_event.gmt_event <= " & AddSqlValueParameter(sql_command, maxGmt)
                End If

            End If
            sql_str = sql_str & " where " & parameter_str
            If Not count_only Then
                sql_str = sql_str & " ORDER BY BelmeMex_test_event.belmemex_tech_class_id," & _
                " BelmeMex_test_event.belmemex_as_sect_id, BelmeMex_test_event.test_type_id, BelmeMex_test_event.gmt_event DESC"
            End If
        End If
        sql_command.CommandText = sql_str
        sql_command.Connection = sql_connection
        sql_adapter.SelectCommand = sql_command
        ' A LAST_N_DATA value limits Fill to the first N rows in ORDER BY order; without it every
        ' row is read.
        sql_adapter.Fill(return_dataset, 0, last_n_data_count, "q_belmemex_asset_test_event_by_date_range")

        Return return_dataset.Tables("q_belmemex_asset_test_event_by_date_range").Rows.Count
    End Function

End Class
End Namespace

' Builds and runs SQL Server SELECT queries that return alarm registers, spectral peaks,
' test-location items and the test locations of an asset, each as a function of clsDBTestQrys.
' Each function walks a two-column parameter array in order, turning recognised names into mode
' flags or WHERE fragments that each end in "and ". It then adds a fixed join, trims the trailing
' connective with ClsUtil.removeLastAndORInString and fills a DataSet table named after the
' function. Column lists come from _clsDBGlobs.BuildSelectColumns, and unrecognised parameter
' names pass through QuoteColumnName. Option Strict Off lets the Object cells be compared directly
' with strings and numbers.
Option Strict Off
Imports System.Data.SqlClient
Namespace PDL
Partial Public Class clsDBTestQrys




    ''' <summary>
    ''' Fills return_dataset with alarm registers. Each row of sql_parameters holds a name in column
    ''' 0 and a value in column 1. Known names set flags or fixed filters, and any other name
    ''' becomes an equality filter on a ref_BelmeMex_test_mloc column. Returns the row count, or the
    ''' count from GetCountOnly in count mode.
    ''' </summary>
    Function q_belmemex_spa_alarm_reg(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim sql As String
        Dim sql_where As String = ""
        Dim parameter_row As Integer
        Dim sql_command As New SqlCommand
        Dim sql_data_adapter As New SqlDataAdapter
        Dim return_rows As Integer
        Dim count_only As Boolean
        Dim structure_only As Boolean
        Dim show_all As Boolean

        Dim top As Integer

        ' Names are right-trimmed and upper-cased before matching, so "count_only " still matches.
        ' A row whose value is "" is skipped entirely, so a flag or filter given an empty value
        ' has no effect.
        For parameter_row = 0 To UBound(sql_parameters, 1)
            If sql_parameters(parameter_row, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(parameter_row, 0)))
                    Case "COUNT_ONLY"
                        ' The value is compared with the number 1, so both 1 and "1" set the flag.
                        ' Nothing resets a flag, so once one row sets it, it stays set.
                        If sql_parameters(parameter_row, 1) = 1 Then
                            count_only = True
                        End If
                    Case "STRUCTURE_ONLY"
                        If sql_parameters(parameter_row, 1) = 1 Then
                            structure_only = True
                        End If
                    ' A value of 1 excludes measurement source 3, and any other non-empty value
                    ' keeps only source 3. If SOURCE_FILTER is also given, both fragments are
                    ' ANDed.
                    Case "NON_EAC_TESTS"
                        If sql_parameters(parameter_row, 1) = 1 Then
                            sql_where = sql_where + "BelmeMex_test_event.measurement_source != 3 and "
                        Else
                            sql_where = sql_where + "BelmeMex_test_event.measurement_source = 3 and "
                        End If

                    Case "SOURCE_FILTER"
                        ' "0" adds no filter, "1" keeps source 3 and "2" excludes it. Any other
                        ' value adds nothing.
                        Select Case sql_parameters(parameter_row, 1)
                            Case "0"

                            Case "1"
                                sql_where = sql_where + "BelmeMex_test_event.measurement_source = 3 and "

                            Case "2"
                                sql_where = sql_where + "BelmeMex_test_event.measurement_source != 3 and "
                        End Select

                    Case "LC_TEST_STATUS"
                        ' Doubling single quotes keeps the value inside its SQL literal, so O'Neil
                        ' becomes 'O''Neil'.
                        sql_where = sql_where & "BelmeMex_test_event.lc_test_status = '" & Replace(CStr(sql_parameters(parameter_row, 1)), "'", "''") & "' and "
                    Case "ASSET_ORG_SITE", "ASSET_ID", "ASSET_UUID"
                        ' These three names filter on meas_location rather than on the default
                        ' table. The column text is the caller's own spelling, not the upper-cased
                        ' form used for matching.
                        sql_where = sql_where & "meas_location." & sql_parameters(parameter_row, 0) & " = '" & Replace(CStr(sql_parameters(parameter_row, 1)), "'", "''") & "' and "

                    Case "BELMEMEX_AS_SECT_ID", "TEST_TYPE_ID"

                        ' These two names are inserted as written, while the Case Else branch
                        ' passes other names through QuoteColumnName.
                        sql_where = sql_where & "ref_BelmeMex_test_mloc." & sql_parameters(parameter_row, 0) & " = '" & Replace(CStr(sql_parameters(parameter_row, 1)), "'", "''") & "' and "
                    Case Else
                        sql_where = sql_where & "ref_BelmeMex_test_mloc." & QuoteColumnName(sql_parameters(parameter_row, 0)) & " = '" & Replace(CStr(sql_parameters(parameter_row, 1)), "'", "''") & "' and "
                End Select
            End If
        Next parameter_row

        ' "where 1 = 2" returns no rows, but Fill still creates the table's columns, giving the
        ' caller an empty table shaped like spa_alarm_reg. All filters are ignored in this mode.
        If structure_only = True Then
            sql = "Select * FROM spa_alarm_reg where 1 = 2"
        Else
            ' The left join to BelmeMex_test_event matches on asset only, so a register repeats
            ' once for each test event of its asset. DISTINCT collapses rows that are identical in
            ' the selected columns. The last nested join attaches the alert type and its severity
            ' as one unit, so a register without an alert keeps NULLs there instead of being
            ' dropped.
            sql = "SELECT distinct " + _clsDBGlobs.BuildSelectColumns(return_columns, "") + " FROM spa_alarm_reg INNER JOIN meas_location " _
                + "ON spa_alarm_reg.meas_loc_site = meas_location.meas_loc_site AND " _
                + "spa_alarm_reg.meas_loc_UUID = meas_location.UUID INNER JOIN " _
                 + "eng_unit_type ON spa_alarm_reg.eu_db_site = eng_unit_type.eu_db_site AND " _
                  + "spa_alarm_reg.eu_db_id = eng_unit_type.eu_db_id AND spa_alarm_reg.eu_type_code =eng_unit_type.eu_type_code  " _
                  + "INNER JOIN alarm_type ON spa_alarm_reg.al_db_site = alarm_type.al_db_site AND " _
                  + "spa_alarm_reg.al_db_id = alarm_type.al_db_id AND spa_alarm_reg.al_type_code = alarm_type.al_type_code " _
                 + "INNER JOIN severity_type ON alarm_type.al_severity_rank = severity_type.severity_rank " _
                 + "INNER JOIN ref_BelmeMex_test_mloc ON meas_location.lc_belmemex_mloc_id = ref_BelmeMex_test_mloc.belmemex_mloc_id AND " _
                  + "meas_location.lc_belmemex_as_sect_id = ref_BelmeMex_test_mloc.belmemex_as_sect_id " _
                  + "LEFT OUTER JOIN BelmeMex_test_event ON meas_location.asset_UUID = BelmeMex_test_event.asset_UUID " _
                  + "LEFT OUTER JOIN severity_type severity_type_1 " _
                  + "     INNER JOIN alarm_type alarm_type_1 ON severity_type_1.severity_rank= alarm_type_1.al_severity_rank " _
               + " ON spa_alarm_reg.lc_alert_db_site = alarm_type_1.al_db_site AND " _
               + "spa_alarm_reg.lc_alert_db_id = alarm_type_1.al_db_id AND " _
               + "spa_alarm_reg.lc_alert_db_type_code = alarm_type_1.al_type_code"
        End If


        If structure_only = False Then
            ' WHERE is added only when some filter exists. The helper removes the connective left
            ' by the last fragment.
            If sql_where <> "" Then sql = sql + " where " + ClsUtil.removeLastAndORInString(sql_where)
            ' In count mode the whole distinct query is wrapped as a derived table, so the count
            ' matches the distinct rows. ORDER BY is left out there because SQL Server rejects it
            ' inside a derived table without TOP.
            If (count_only = False) Then sql = sql + " order by spa_alarm_reg.lc_display_ordering_seq " Else sql = "Select count(*) FROM (" + sql + ") counted_alarm_regs"
        End If

        If count_only = True Then
            ' The count comes straight from GetCountOnly, and return_dataset is not touched in
            ' this mode.
            Return _clsDBGlobs.GetCountOnly(sql_connection, sql, False, 0)
        Else


            sql_command.CommandText = sql
            sql_command.Connection = sql_connection
            sql_data_adapter.SelectCommand = sql_command

            ' If the dataset already holds a table with this name, Fill adds to it, and the
            ' returned count covers all of that table's rows.
            sql_data_adapter.Fill(return_dataset, "q_belmemex_spa_alarm_reg")
            Return return_dataset.Tables("q_belmemex_spa_alarm_reg").Rows.Count
        End If

    End Function
    ''' <summary>
    ''' Fills return_dataset with spectral peaks joined to their alarm register, location, test
    ''' event and engineering unit. Unknown parameter names become equality filters on a
    ''' BelmeMex_test_event column. In count mode the result is a single row, so the return value is
    ''' 1 and the count sits in that row's first column.
    ''' </summary>
    Function q_belmemex_spa_peak(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim sql As String
        Dim sql_where As String = ""
        Dim parameter_row As Integer
        Dim sql_command As New SqlCommand
        Dim sql_data_adapter As New SqlDataAdapter
        Dim return_rows As Integer
        Dim count_only As Boolean
        Dim structure_only As Boolean
        Dim show_all As Boolean
        ' Marks where the first MIN_GMT_EVENT or MAX_GMT_EVENT fragment starts inside sql_where,
        ' or -1 while none has been added. ADDITIONAL_GMT_EVENT_LIST opens its parenthesis at this
        ' point.
        Dim gmt_range_at As Integer = -1



        For parameter_row = 0 To UBound(sql_parameters, 1)
            If sql_parameters(parameter_row, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(parameter_row, 0)))
                    Case "COUNT_ONLY"
                        If sql_parameters(parameter_row, 1) = 1 Then
                            count_only = True
                        End If

                    Case "STRUCTURE_ONLY"
                        If sql_parameters(parameter_row, 1) = 1 Then
                            structure_only = True
                        End If
                    Case "NON_EAC_TESTS"

                        If sql_parameters(parameter_row, 1) = 1 Then
                            sql_where = sql_where + "BelmeMex_test_event.measurement_source != 3 and "
                        Else
                            sql_where = sql_where + "BelmeMex_test_event.measurement_source = 3 and "
                        End If

                    Case "SOURCE_FILTER"
                        Select Case sql_parameters(parameter_row, 1)
                            Case "0"

                            Case "1"
                                sql_where = sql_where + "BelmeMex_test_event.measurement_source = 3 and "

                            Case "2"
                                sql_where = sql_where + "BelmeMex_test_event.measurement_source != 3 and "
                        End Select

                    Case "MIN_GMT_EVENT"
                        ' Only the first date bound records its position, so when both bounds are
                        ' given the group opens before both. For example, if sql_where is "x = '1'
                        ' and " (12 characters), gmt_range_at becomes 12.
                        If gmt_range_at < 0 Then gmt_range_at = sql_where.Length
                        sql_where = sql_where & "BelmeMex_test_event.gmt_event >= '" & Replace(CStr(sql_parameters(parameter_row, 1)), "'", "''") & "' and "
                    Case "MAX_GMT_EVENT"
                        If gmt_range_at < 0 Then gmt_range_at = sql_where.Length
                        sql_where = sql_where & "BelmeMex_test_event.gmt_event <= '" & Replace(CStr(sql_parameters(parameter_row, 1)), "'", "''") & "' and "
                    Case "ADDITIONAL_GMT_EVENT_LIST"
                        ' The list is split on commas without trimming, so a space after a comma
                        ' becomes part of the next value.
                        Dim gmt_event() As String = sql_parameters(parameter_row, 1).ToString().Split(",")
                        If (gmt_event.Length > 0) Then
                            ' The preceding trailing "and" is turned into "or" inside a group
                            ' that starts at the date range. For example, MIN_GMT_EVENT "m" then
                            ' list "x,y" gives "(gmt_event >= 'm' or gmt_event in ('x','y')) and
                            ' ...", and the other filters hold for the listed events too.
                            sql_where = sql_where.Insert(If(gmt_range_at < 0, sql_where.Length, gmt_range_at), "(")
                            ' When no date bound came first, the "(" lands at the end, after the
                            ' last "and ", so this test fails and the list is simply ANDed. With
                            ' only MEAS_LOC_UUID 'u' before it, list "x" gives "...meas_loc_UUID =
                            ' 'u' and (BelmeMex_test_event.gmt_event in ('x')) and  ".
                            If (sql_where.EndsWith("and ")) Then
                                sql_where = ClsUtil.removeLastAndORInString(sql_where)
                                sql_where = sql_where + " or "
                            End If
                            sql_where = sql_where + "BelmeMex_test_event.gmt_event in ("
                            For i As Integer = 0 To gmt_event.Length - 1 Step 1
                                sql_where = sql_where & "'" & Replace(gmt_event(i), "'", "''") & "'"
                                If (i < gmt_event.Length - 1) Then sql_where = sql_where + ","
                            Next
                            ' Closes both the IN list and the group opened by the Insert above.
                            sql_where = sql_where + ")) and  "
                        End If

                    Case "SHOW_ALL"
                        If sql_parameters(parameter_row, 1) = 1 Then
                            show_all = True
                        Else
                            show_all = False
                        End If
                    Case "MEAS_LOC_UUID"
                        sql_where = sql_where & "BelmeMex_spa_peak.meas_loc_UUID = '" & Replace(CStr(sql_parameters(parameter_row, 1)), "'", "''") & "' and "
                    Case "ORDERING_SEQ"
                        sql_where = sql_where & "BelmeMex_spa_peak.ordering_seq = '" & Replace(CStr(sql_parameters(parameter_row, 1)), "'", "''") & "' and "
                    Case Else
                        ' Unrecognised names filter on a BelmeMex_test_event column here, unlike
                        ' the alarm register query, which filters on ref_BelmeMex_test_mloc.
                        sql_where = sql_where & "BelmeMex_test_event." & QuoteColumnName(sql_parameters(parameter_row, 0)) & " = '" & Replace(CStr(sql_parameters(parameter_row, 1)), "'", "''") & "' and "
                End Select
            End If
        Next parameter_row

        sql = ""
        If structure_only = True Then
            ' The structure check comes first, so an empty table shaped like BelmeMex_spa_peak is
            ' returned even when count mode is also set.
            sql = "Select * FROM BelmeMex_spa_peak where 1 = 2"
        Else


            ' The count runs over the joined rows without DISTINCT. The single result row is
            ' filled into the dataset like a normal result.
            If count_only = True Then
                sql = "Select count(*) "
            Else
                sql = "Select " + _clsDBGlobs.BuildSelectColumns(return_columns, "")
            End If

            ' A peak is matched to its register on five key columns, and to the test event on both
            ' asset and gmt_event, so each peak pairs with the event at its own timestamp. These
            ' are all inner joins, so a peak without a match in any table is dropped.
            sql = sql + " FROM BelmeMex_spa_peak INNER JOIN " _
                   + "spa_alarm_reg ON BelmeMex_spa_peak.alarm_db_site = spa_alarm_reg.alarm_db_site AND " _
                   + "BelmeMex_spa_peak.alarm_db_id = spa_alarm_reg.alarm_db_id AND " _
                     + "     BelmeMex_spa_peak.meas_loc_site = spa_alarm_reg.meas_loc_site AND " _
                     + "BelmeMex_spa_peak.meas_loc_UUID = spa_alarm_reg.meas_loc_UUID AND BelmeMex_spa_peak.ordering_seq = spa_alarm_reg.ordering_seq " _
                   + "INNER JOIN meas_location ON spa_alarm_reg.meas_loc_site = meas_location.meas_loc_site AND " _
                   + "spa_alarm_reg.meas_loc_UUID = meas_location.UUID INNER JOIN " _
                   + "BelmeMex_test_event ON meas_location.asset_UUID = BelmeMex_test_event.asset_UUID AND BelmeMex_spa_peak.gmt_event = BelmeMex_test_event.gmt_event " _
                    + "INNER JOIN eng_unit_type ON BelmeMex_spa_peak.eu_db_site = eng_unit_type.eu_db_site AND " _
                    + "     BelmeMex_spa_peak.eu_db_id = eng_unit_type.eu_db_id And BelmeMex_spa_peak.eu_type_code = eng_unit_type.eu_type_code "

            If sql_where <> "" Then
                sql = sql + " where " + ClsUtil.removeLastAndORInString(sql_where)
            End If
            If count_only = False Then
                ' Newest events come first, and within one event rows follow the registers'
                ' display order.
                sql = sql + " ORDER BY BelmeMex_spa_peak.gmt_event DESC, " + "spa_alarm_reg.lc_display_ordering_seq"
            End If
        End If

        sql_command.CommandText = sql
        sql_command.Connection = sql_connection
        sql_data_adapter.SelectCommand = sql_command

        sql_data_adapter.Fill(return_dataset, "q_belmemex_spa_peak")
        Return return_dataset.Tables("q_belmemex_spa_peak").Rows.Count
    End Function
    ''' <summary>
    ''' Fills return_dataset with test-location items, optionally restricted to a list of location
    ''' IDs. Unknown parameter names filter on a BelmeMex_test_location column. In count mode the
    ''' single count row makes the return value 1.
    ''' </summary>
    Function q_belmemex_test_loc_items_by_location(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim sql As String
        Dim sql_where As String = ""
        Dim parameter_row As Integer
        Dim sql_command As New SqlCommand
        Dim sql_data_adapter As New SqlDataAdapter
        Dim return_rows As Integer
        Dim count_only As Boolean
        For parameter_row = 0 To UBound(sql_parameters, 1)
            If sql_parameters(parameter_row, 1) <> "" Then
                ' This query has no STRUCTURE_ONLY case, so that name falls to Case Else and
                ' becomes a filter on BelmeMex_test_location.
                Select Case UCase(RTrim(sql_parameters(parameter_row, 0)))
                    Case "COUNT_ONLY"
                        If sql_parameters(parameter_row, 1) = 1 Then
                            count_only = True
                        End If
                    Case "TEST_LOC_ID_LIST"
                        ' Each entry is trimmed, and an enclosing pair of single quotes is removed
                        ' with doubled quotes undone, so both a,b and 'a','b' are accepted. For
                        ' example, on row 2 the text "'A','B''s'" gives @test_loc_id_2_0 = A and
                        ' @test_loc_id_2_1 = B's.
                        Dim test_loc_ids() As String = CStr(sql_parameters(parameter_row, 1)).Split(","c)
                        Dim test_loc_id_names(test_loc_ids.Length - 1) As String
                        For i As Integer = 0 To test_loc_ids.Length - 1
                            Dim test_loc_id As String = test_loc_ids(i).Trim()
                            If test_loc_id.Length >= 2 AndAlso test_loc_id.StartsWith("'") AndAlso test_loc_id.EndsWith("'") Then
                                test_loc_id = test_loc_id.Substring(1, test_loc_id.Length - 2).Replace("''", "'")
                            End If
                            ' Including the row index keeps parameter names unique if the list
                            ' name appears on more than one row.
                            test_loc_id_names(i) = "@test_loc_id_" & parameter_row & "_" & i
                            ' These values travel as command parameters rather than as literals.
                            ' They stay attached to sql_command, which becomes the adapter's
                            ' SelectCommand below.
                            sql_command.Parameters.AddWithValue(test_loc_id_names(i), test_loc_id)
                        Next
                        sql_where = sql_where & "BelmeMex_test_loc_items.test_loc_id in (" & String.Join(",", test_loc_id_names) & ") and "
                    Case "TEST_LOC_TYPE_ID"
                        sql_where = sql_where & "ref_BelmeMex_test_loc_type.test_loc_type_id = '" & Replace(CStr(sql_parameters(parameter_row, 1)), "'", "''") & "' and "
                    Case Else
                        sql_where = sql_where & "BelmeMex_test_location." & QuoteColumnName(sql_parameters(parameter_row, 0)) & " = '" & Replace(CStr(sql_parameters(parameter_row, 1)), "'", "''") & "' and "
                End Select
            End If
        Next parameter_row
        If count_only = True Then
            sql = "Select count(*) "
        Else
            sql = "Select " + _clsDBGlobs.BuildSelectColumns(return_columns, "")

        End If
        ' Left joins keep items that have no matching location or type. A WHERE filter on a column
        ' of those tables still drops such rows, because a NULL never equals a value.
        sql = sql + " from BelmeMex_test_loc_items left join BelmeMex_test_location " _
        + "on BelmeMex_test_location.test_loc_id = BelmeMex_test_loc_items.Test_Loc_ID " _
         + "left join ref_BelmeMex_test_loc_type " _
        + "on ref_BelmeMex_test_loc_type.test_loc_type_id = BelmeMex_test_loc_items.test_loc_type_id "
        If sql_where <> "" Then
            sql = sql + " where " + ClsUtil.removeLastAndORInString(sql_where)
        End If
        If count_only = False Then
            ' Rows are ordered by ordering_seq and then display, both ascending.
            sql = sql + " ORDER BY ordering_seq,display asc"
        End If
        sql_command.CommandText = sql
        sql_command.Connection = sql_connection
        sql_data_adapter.SelectCommand = sql_command

        sql_data_adapter.Fill(return_dataset, "q_belmemex_test_loc_items_by_location")
        Return return_dataset.Tables("q_belmemex_test_loc_items_by_location").Rows.Count
    End Function
    ''' <summary>
    ''' Fills return_dataset with the test locations reachable from an asset through its BelmeMex
    ''' asset type. Unknown parameter names filter on an asset column.
    ''' </summary>
    Function q_belmemex_test_locations_by_asset_id(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim sql As String
        Dim sql_where As String = ""
        Dim parameter_row As Integer
        Dim sql_command As New SqlCommand
        Dim sql_data_adapter As New SqlDataAdapter
        Dim return_rows As Integer
        Dim count_only As Boolean
        Dim structure_only As Boolean = False
        For parameter_row = 0 To UBound(sql_parameters, 1)
            If sql_parameters(parameter_row, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(parameter_row, 0)))
                    Case "COUNT_ONLY"
                        If sql_parameters(parameter_row, 1) = 1 Then
                            count_only = True
                        End If
                    Case "STRUCTURE_ONLY"
                        If sql_parameters(parameter_row, 1) = 1 Then
                            structure_only = True
                        End If
                    Case "ASSET_UUID"
                        ' ASSET_UUID is mapped to the asset.UUID column. Through Case Else it
                        ' would have been written as asset.ASSET_UUID.
                        sql_where = sql_where & "asset.UUID = '" & Replace(CStr(sql_parameters(parameter_row, 1)), "'", "''") & "' and "
                    Case Else
                        sql_where = sql_where & "asset." & QuoteColumnName(sql_parameters(parameter_row, 0)) & " = '" & Replace(CStr(sql_parameters(parameter_row, 1)), "'", "''") & "' and "
                End Select
            End If
        Next parameter_row
        ' All filters are ignored when only the structure is wanted.
        If structure_only = True Then
            ' Returns only the BelmeMex_test_location columns, not the asset columns that the
            ' normal query can select.
            sql = "Select * FROM BelmeMex_test_location where 1 = 2 "
        Else
            If count_only = True Then
                ' The chain goes from asset to its BelmeMex asset type through a three-column key,
                ' then to test locations by belmemex_as_type_id. Left joins keep assets with no
                ' type or no locations, so those rows are counted too.
                sql = "Select count(*) " + " from asset left join ref_BelmeMex_asset_type  on asset.as_db_site=ref_BelmeMex_asset_type.as_db_site and asset.as_db_id=ref_BelmeMex_asset_type.as_db_id and asset.as_type_code=ref_BelmeMex_asset_type.as_type_code left join BelmeMex_test_location on BelmeMex_test_location.belmemex_as_type_id=ref_BelmeMex_asset_type.belmemex_as_type_id  "
            Else
                sql = "Select " + _clsDBGlobs.BuildSelectColumns(return_columns, "") + " from asset left join ref_BelmeMex_asset_type  on asset.as_db_site=ref_BelmeMex_asset_type.as_db_site and asset.as_db_id=ref_BelmeMex_asset_type.as_db_id and asset.as_type_code=ref_BelmeMex_asset_type.as_type_code left join BelmeMex_test_location on BelmeMex_test_location.belmemex_as_type_id=ref_BelmeMex_asset_type.belmemex_as_type_id  "
            End If
            If sql_where <> "" Then
                sql = sql + " where " + ClsUtil.removeLastAndORInString(sql_where)
            End If
        End If
        ' No ORDER BY is added in this function, so row order is whatever SQL Server returns.
        sql_command.CommandText = sql
        sql_command.Connection = sql_connection
        sql_data_adapter.SelectCommand = sql_command

        sql_data_adapter.Fill(return_dataset, "q_belmemex_test_locations_by_asset_id")
        Return return_dataset.Tables("q_belmemex_test_locations_by_asset_id").Rows.Count
    End Function

End Class
End Namespace

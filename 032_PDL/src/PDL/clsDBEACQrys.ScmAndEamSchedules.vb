' Builds and runs SQL SELECT queries over scm serials and their eam and eac links, channel and
' segment rows, asset-type reference data and eam schedules. Each query returns either a row count
' or rows loaded into a caller-supplied DataSet. Each public method walks a two-column parameter
' array: column 0 names a filter, column 1 holds its value, and rows with an empty value are
' skipped. Recognised names set the COUNT_ONLY or STRUCTURE_ONLY flags or add fixed conditions;
' any other name becomes an equality test on a column of the method's main table. Conditions are
' built as text, each ending in "and "; count-only queries go to _clsDBGlobs.GetCountOnly, and
' other queries are filled into a named table.
Imports System.Data.SqlClient

Namespace PDL
Partial Public Class clsDBEACQrys

    ''' <summary>
    ''' Bracket-quotes a caller-supplied column name for use as a SQL Server identifier: surrounding
    ''' spaces are trimmed and each "]" is doubled so it cannot close the bracket early. For
    ''' example, " serial]no " becomes "[serial]]no]".
    ''' </summary>
    Private Shared Function QuoteColumnIdentifier(ByVal column_name As Object) As String
        Return "[" & Trim(CStr(column_name)).Replace("]", "]]") & "]"
    End Function

    ''' <summary>
    ''' Returns scm rows left-joined to their eam links, those eams' eac links and a per-serial link
    ''' count. EAC_UUID and EAM_UUID filter on eam_on_eac, HANGING_SCM_ON_EAC keeps rows without an
    ''' eac link, and other names filter scm columns. The result is the GetCountOnly value in
    ''' count-only mode, otherwise the row count of the "q_belmemex_scm" table.
    ''' </summary>
    Public Function q_belmemex_scm_on_eac(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim sqlcmd As New SqlCommand
        Dim sqlda As New SqlDataAdapter

        Dim sql_select As String
        Dim where_clause As String = ""
        Dim idx_param As Integer
        Dim bCountOnly As Boolean = False
        Dim bStructureOnly As Boolean = False
        ' state_flag is not set before it is passed to GetCountOnly, so it goes in as 0.
        Dim state_flag As Integer
        ' --------------------------------------------
        ' So we can add and bury columns in the future.
        ' --------------------------------------------

        For idx_param = 0 To UBound(sql_parameters, 1)
            ' A row whose value is empty is ignored altogether, so an empty COUNT_ONLY, or a
            ' filter given "" as its value, adds nothing.
            If sql_parameters(idx_param, 1) <> "" Then
                ' Names match without regard to case or trailing spaces, so "eac_uuid  " selects
                ' the EAC_UUID case.
                Select Case UCase(RTrim(sql_parameters(idx_param, 0)))
                    Case "COUNT_ONLY"
                        ' The flag is set only when the value equals 1; any other non-empty value
                        ' leaves it off.
                        If sql_parameters(idx_param, 1) = 1 Then bCountOnly = True
                    Case "STRUCTURE_ONLY"
                        If sql_parameters(idx_param, 1) = 1 Then bStructureOnly = True
                    Case "EAC_UUID"
                        ' Doubling single quotes keeps the value inside its SQL string literal;
                        ' for example O'Neil becomes 'O''Neil'.
                        where_clause = where_clause + "eam_on_eac.eac_UUID = '" & Replace(CStr(sql_parameters(idx_param, 1)), "'", "''") & "' and "
                    Case "EAM_UUID"
                        where_clause = where_clause + "eam_on_eac.eam_UUID = '" & Replace(CStr(sql_parameters(idx_param, 1)), "'", "''") & "' and "
                    Case "HANGING_SCM_ON_EAC"
                        If sql_parameters(idx_param, 1) = 1 Then
                            ' Because eam_on_eac is left-joined, its eam_UUID is null both for
                            ' serials with no scm_on_eam row and for serials whose eams have no
                            ' eam_on_eac row. This condition keeps only those rows.
                            where_clause = where_clause & "eam_on_eac.eam_UUID is null and "
                        End If
                    Case Else
                        ' in the else case, we're going to treat this like a column in the
                        ' scm table.  Makes coding easier above.
                        where_clause = where_clause & "scm." & QuoteColumnIdentifier(sql_parameters(idx_param, 0)) & " = '" & Replace(CStr(sql_parameters(idx_param, 1)), "'", "''") & "' and "
                End Select
            End If
        Next

        ' distinct collapses the repeated rows that the join produces when a serial has
        ' several eam links. The count is taken over these same rows.
        sql_select = "SELECT distinct " & _clsDBGlobs.BuildSelectColumns(return_columns, "")

        ' tbl_occur counts the scm_on_eam rows of each serial. return_columns can name
        ' scm_on_eam_count to show how many eam links a serial has; serials without links get null
        ' there.
        sql_select = sql_select & " from scm left join scm_on_eam on scm.scm_serial_number=scm_on_eam.scm_serial_number left join eam_on_eac on scm_on_eam.eam_UUID=eam_on_eac.eam_UUID left join (select  scm_serial_number, count(*) as scm_on_eam_count from scm_on_eam group by scm_serial_number) as tbl_occur on scm_on_eam.scm_serial_number = tbl_occur.scm_serial_number "

        If bStructureOnly Then
            ' The 1=2 condition returns no rows but keeps the column layout, and it replaces any
            ' filters collected above.
            sql_select = sql_select & " where 1=2 "
        Else
            If where_clause <> "" Then
                sql_select = sql_select & " where " & ClsUtil.removeLastAndORInString(where_clause)
            End If
        End If

        If bCountOnly Then
            ' Count-only mode hands over the full distinct select, including structure-only's 1=2.
            ' It returns before the adapter is used, so return_dataset is left untouched.
            Return _clsDBGlobs.GetCountOnly(sql_connection, sql_select, True, state_flag)
        End If

        sqlcmd.CommandText = sql_select
        sqlcmd.Connection = sql_connection

        sqlda.SelectCommand = sqlcmd

        ' Fill adds rows to an existing table of this name, so rows from earlier calls on the same
        ' dataset are included in the returned count. q_belmemex_scm fills a table with the same name.
        ' return_dataset is optional in the signature, but Fill needs a DataSet.
        sqlda.Fill(return_dataset, "q_belmemex_scm")

        Return return_dataset.Tables("q_belmemex_scm").Rows.Count

    End Function

    ''' <summary>
    ''' Plain scm query with no joins. FLOATING_SCMS keeps only serials that appear in no scm_on_eam
    ''' row, and other names filter scm columns.
    ''' </summary>
    Public Function q_belmemex_scm(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim sqlcmd As New SqlCommand
        Dim sqlda As New SqlDataAdapter

        Dim sql_select As String
        Dim where_clause As String = ""
        Dim idx_param As Integer

        Dim bCountOnly As Boolean = False
        Dim bStructureOnly As Boolean = False

        Dim count As Integer

        Dim state_flag As Integer
        ' --------------------------------------------
        ' So we can add and bury columns in the future.
        ' --------------------------------------------

        For idx_param = 0 To UBound(sql_parameters, 1)
            If sql_parameters(idx_param, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(idx_param, 0)))
                    Case "COUNT_ONLY"
                        If sql_parameters(idx_param, 1) = 1 Then bCountOnly = True
                    Case "STRUCTURE_ONLY"
                        If sql_parameters(idx_param, 1) = 1 Then bStructureOnly = True
                    Case "FLOATING_SCMS"
                        ' The subquery reads every scm_on_eam serial, so a serial with even one
                        ' eam link is excluded.
                        If sql_parameters(idx_param, 1) = 1 Then where_clause = where_clause + "scm.scm_serial_number not in (select scm_serial_number from scm_on_eam) and "
                    Case Else
                        ' in the else case, we're going to treat this like a column in the
                        ' scm table.  Makes coding easier above.
                        where_clause = where_clause & "scm." & QuoteColumnIdentifier(sql_parameters(idx_param, 0)) & " = '" & Replace(CStr(sql_parameters(idx_param, 1)), "'", "''") & "' and "
                End Select
            End If
        Next

        If bCountOnly Then
            ' Count-only builds count(*) here instead of a column list, so return_columns is not
            ' used in that mode.
            sql_select = "SELECT count(*) "
        Else
            sql_select = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns, "")
        End If

        sql_select = sql_select & " from scm "
        If bStructureOnly Then
            ' Structure-only outranks every filter. With COUNT_ONLY also set, the count query
            ' still runs over where 1=2.
            sql_select = sql_select & " where 1=2 "
        Else
            If where_clause <> "" Then
                sql_select = sql_select & " where " & ClsUtil.removeLastAndORInString(where_clause)
            End If
        End If

        If bCountOnly Then
            count = _clsDBGlobs.GetCountOnly(sql_connection, sql_select, True, state_flag)
            Return count
        End If

        sqlcmd.CommandText = sql_select
        sqlcmd.Connection = sql_connection

        sqlda.SelectCommand = sqlcmd

        sqlda.Fill(return_dataset, "q_belmemex_scm")

        ' The result is the row count of the named table after Fill.
        Return return_dataset.Tables("q_belmemex_scm").Rows.Count

    End Function

    ''' <summary>
    ''' Lists channel_on_segment rows with their segment's eam, that eam's eac, and the site record
    ''' where both site and eac match. SEGMENT_UUID filters channel_on_segment, and other names
    ''' filter eac_on_site columns.
    ''' </summary>
    Public Function q_belmemex_channels_on_eac(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer

        Dim sql_select As String
        Dim where_clause As String = ""
        Dim idx_param As Integer
        ' bCountOnly has no initializer, so it starts as False like the explicitly initialised
        ' flags.
        Dim bCountOnly As Boolean
        Dim bStructureOnly As Boolean = False
        Dim sqlcmd As New SqlCommand
        Dim sqlda As New SqlDataAdapter

        ' --------------------------------------------
        For idx_param = 0 To UBound(sql_parameters, 1)
            If sql_parameters(idx_param, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(idx_param, 0)))
                    Case "COUNT_ONLY"
                        If sql_parameters(idx_param, 1) = 1 Then bCountOnly = True
                    Case "STRUCTURE_ONLY"
                        If sql_parameters(idx_param, 1) = 1 Then bStructureOnly = True
                    Case "SEGMENT_UUID"
                        where_clause = where_clause & "channel_on_segment.segment_uuid = '" & Replace(CStr(sql_parameters(idx_param, 1)), "'", "''") & "' and "
                    Case Else
                        'in the else case, we're going to treat this like a column in the eac_on_site table.  Makes coding easier above.
                        where_clause = where_clause & "eac_on_site." & QuoteColumnIdentifier(sql_parameters(idx_param, 0)) & " = '" & Replace(CStr(sql_parameters(idx_param, 1)), "'", "''") & "' and "
                End Select
            End If
        Next

        If bStructureOnly Then
            ' Structure-only reads all channel_on_segment columns and none of the joins, so
            ' return_columns has no effect on the layout in this mode.
            sql_select = "select *  from channel_on_segment where 1=2"
        Else
            If bCountOnly Then
                sql_select = "Select count(*) "
            Else
                sql_select = "Select " & _clsDBGlobs.BuildSelectColumns(return_columns, "")
            End If

            ' eac_on_site is joined on both site_code and eac_UUID, so a site row appears only
            ' when the channel's segment is on that site and its eam is linked to that eac.
            ' Otherwise the eac_on_site columns are null, and any eac_on_site filter drops the
            ' row.
            sql_select = sql_select & " from channel_on_segment left join eam_on_segment on channel_on_segment.segment_UUID= eam_on_segment.segment_UUID left join eam_on_eac on eam_on_eac.eam_UUID=eam_on_segment.eam_UUID left join segment_on_site on channel_on_segment.segment_UUID= segment_on_site.segment_UUID  left join eac_on_site on segment_on_site.site_code= eac_on_site.site_code and eam_on_eac.eac_UUID=eac_on_site.eac_UUID  "

            If where_clause <> "" Then
                sql_select = sql_select & " where " & ClsUtil.removeLastAndORInString(where_clause)
            End If
        End If
        If bCountOnly Then
            ' GetCountOnly is called with False and 0 here, while the scm and schedule queries
            ' pass True and state_flag.
            Return _clsDBGlobs.GetCountOnly(sql_connection, sql_select, False, 0)
        End If

        sqlcmd.CommandText = sql_select
        sqlcmd.Connection = sql_connection
        sqlda.SelectCommand = sqlcmd

        ' The target table takes the method's own name.
        sqlda.Fill(return_dataset, "q_belmemex_channels_on_eac")
        Return return_dataset.Tables("q_belmemex_channels_on_eac").Rows.Count
    End Function

    ''' <summary>
    ''' Returns asset types that have config-default rows, optionally narrowed through the channel
    ''' mapping. Parameters feed two separate clauses: ENABLED_ONLY and DRIVE_STATUS restrict the
    ''' inner subquery over defaults and mappings, while other names filter ref_BelmeMex_asset_type
    ''' columns.
    ''' </summary>
    Public Function q_belmemex_channel_config_asset_type(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object,
                                    Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim sql_select As String
        Dim where_clause As String = ""
        ' Conditions collected here belong inside the IN subquery, not on the outer asset-type
        ' table.
        Dim where_clause_ref_belmemex_channel_mapping As String = ""
        Dim idx_param As Integer
        Dim bCountOnly As Boolean
        Dim bStructureOnly As Boolean = False

        Dim sqlcmd As New SqlCommand
        Dim sqlda As New SqlDataAdapter

        ' --------------------------------------------
        For idx_param = 0 To UBound(sql_parameters, 1)
            If sql_parameters(idx_param, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(idx_param, 0)))
                    Case "COUNT_ONLY"
                        If sql_parameters(idx_param, 1) = 1 Then bCountOnly = True
                    Case "STRUCTURE_ONLY"
                        If sql_parameters(idx_param, 1) = 1 Then bStructureOnly = True
                    Case "ENABLED_ONLY"
                        ' Only a value of 1 adds the condition, and that same value is written
                        ' into it, which gives enable_mapping = '1'.
                        If sql_parameters(idx_param, 1) = 1 Then where_clause_ref_belmemex_channel_mapping &= "ref_belmemex_channel_mapping.enable_mapping = '" & sql_parameters(idx_param, 1) & "' and "
                    Case "DRIVE_STATUS"
                        ' has_drive is compared as text with the given value, and any non-empty
                        ' value adds the condition.
                        where_clause_ref_belmemex_channel_mapping = where_clause_ref_belmemex_channel_mapping & "ref_belmemex_scm_asset_config_defaults.has_drive = '" & Replace(CStr(sql_parameters(idx_param, 1)), "'", "''") & "' and "
                    Case Else
                        'in the else case, we're going to treat this like a column in the ref_BelmeMex_asset_type table.  Makes coding easier above.
                        where_clause = where_clause & "ref_BelmeMex_asset_type." & QuoteColumnIdentifier(sql_parameters(idx_param, 0)) & " = '" & Replace(CStr(sql_parameters(idx_param, 1)), "'", "''") & "' and "
                End Select
            End If
        Next

        If bStructureOnly Then
            ' Structure is taken from all ref_BelmeMex_asset_type columns, and return_columns is not
            ' used.
            sql_select = "select *  from ref_BelmeMex_asset_type where 1=2"
        Else
            If bCountOnly Then
                sql_select = "Select count(*) "
            Else
                sql_select = "Select " & _clsDBGlobs.BuildSelectColumns(return_columns, "")
            End If

            ' The defaults table is left-joined to the mappings, so without inner filters every
            ' type with a defaults row qualifies. A mapping condition such as enable_mapping = '1'
            ' drops types whose mappings fail it and types that have no mapping at all.
            sql_select &= " from ref_BelmeMex_asset_type where belmemex_as_type_id in  (select distinct ref_belmemex_scm_asset_config_defaults.belmemex_as_type_id from ref_belmemex_scm_asset_config_defaults  left join ref_belmemex_channel_mapping on ref_belmemex_scm_asset_config_defaults.belmemex_as_type_id=ref_belmemex_channel_mapping.belmemex_as_type_id "

            If where_clause_ref_belmemex_channel_mapping <> "" Then
                sql_select = sql_select & " where " & ClsUtil.removeLastAndORInString(where_clause_ref_belmemex_channel_mapping)
            End If

            ' Closes the IN subquery opened in the fixed text above.
            sql_select = sql_select & ") "

            If where_clause <> "" Then
                sql_select = sql_select & " where " & ClsUtil.removeLastAndORInString(where_clause)
            End If

        End If

        If bCountOnly Then
            ' The count uses the same subquery restriction as the row query, because count(*) only
            ' replaces the column list.
            Return _clsDBGlobs.GetCountOnly(sql_connection, sql_select, False, 0)
        End If

        sqlcmd.CommandText = sql_select
        sqlcmd.Connection = sql_connection
        sqlda.SelectCommand = sqlcmd

        sqlda.Fill(return_dataset, "q_belmemex_channel_config_asset_type")
        Return return_dataset.Tables("q_belmemex_channel_config_asset_type").Rows.Count


    End Function

    ''' <summary>
    ''' Returns eam_schedule rows for schedule configs attached to segments, with a per-config
    ''' segment count taken from a grouped subquery. Filters on segments, eams, eacs and config
    ''' lists go inside the subquery, while other names are matched against eam_schedule columns
    ''' outside it. GET_FLOATING instead returns schedules attached to no segment.
    ''' </summary>
    Public Function q_belmemex_eam_schedule(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim sqlcmd As New SqlCommand
        Dim sqlda As New SqlDataAdapter

        Dim sql_select As String
        Dim where_clause As String = ""
        ' Kept apart from where_clause because these conditions apply to the outer eam_schedule
        ' table after the join.
        Dim where_named_parameters As String = ""
        Dim idx_param As Integer

        Dim bCountOnly As Boolean = False
        Dim bStructureOnly As Boolean = False
        Dim Bget_floating As Boolean = False
        Dim bcontains_eac_uuid As Boolean = False

        Dim count As Integer

        Dim state_flag As Integer
        ' --------------------------------------------

        For idx_param = 0 To UBound(sql_parameters, 1)
            If sql_parameters(idx_param, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(idx_param, 0)))
                    Case "COUNT_ONLY"
                        If sql_parameters(idx_param, 1) = 1 Then bCountOnly = True
                    Case "STRUCTURE_ONLY"
                        If sql_parameters(idx_param, 1) = 1 Then bStructureOnly = True
                    Case "SCHED_CONFIG_UUID_LIST"
                        ' The split is on commas with no trimming, so "a,b" becomes 'a','b' while
                        ' "a, b" gives 'a' and ' b' with the space kept.
                        Dim sched_conf_ids_conditions As String() = sql_parameters(idx_param, 1).ToString().Split(",")
                        Dim sched_conf_ids_conditions_concat As String = ""
                        For j As Integer = 0 To sched_conf_ids_conditions.Length - 1
                            sched_conf_ids_conditions_concat = sched_conf_ids_conditions_concat + "'" + sched_conf_ids_conditions(j).Replace("'", "''") + "'"
                            If j < sched_conf_ids_conditions.Length - 1 Then
                                sched_conf_ids_conditions_concat = sched_conf_ids_conditions_concat + ","
                            End If
                        Next
                        where_clause = where_clause + "eam_schedule_on_segment.sched_config_uuid in (" + sched_conf_ids_conditions_concat + ") and "
                    Case "EAC_UUID"
                        ' Records that a condition refers to eam_on_eac, so that table is joined
                        ' into the subquery only when it is needed.
                        bcontains_eac_uuid = True
                        where_clause = where_clause & "eam_on_eac.eac_uuid = '" & Replace(CStr(sql_parameters(idx_param, 1)), "'", "''") & "' and "
                    Case "GET_FLOATING"
                        ' Any non-empty value turns floating mode on, including 0.
                        Bget_floating = True
                    Case "EAM_UUID"
                        'belmemex scripts needs this for back testing legacy equipment
                        where_clause = where_clause & "eam_on_segment.eam_uuid =  '" & Replace(CStr(sql_parameters(idx_param, 1)), "'", "''") & "' and "
                    Case "SEGMENT_UUID"
                        where_clause = where_clause & "eam_schedule_on_segment.segment_uuid =  '" & Replace(CStr(sql_parameters(idx_param, 1)), "'", "''") & "' and "
                    Case Else
                        ' in the else case, we're going to treat this like a column in the eam_schedule table.
                        where_named_parameters = where_named_parameters & "eam_schedule." & QuoteColumnIdentifier(sql_parameters(idx_param, 0)) & " = '" & Replace(CStr(sql_parameters(idx_param, 1)), "'", "''") & "' and "
                End Select
            End If
        Next

        If bCountOnly Then
            sql_select = "SELECT count(*) "
        Else
            sql_select = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns, "")
        End If

        If Bget_floating Then
            ' Floating mode takes precedence over structure-only and drops every filter collected
            ' above, including the named eam_schedule ones.
            sql_select = sql_select & " from eam_schedule " &
        "where sched_config_uuid not in (select sched_config_uuid from eam_schedule_on_segment) "

        ElseIf bStructureOnly Then
            sql_select = sql_select & " from eam_schedule where 1=2 "
        Else
            ' The subquery counts eam_schedule_on_segment rows per sched_config_uuid. The right
            ' join keeps each grouped config even when eam_schedule has no matching row, leaving
            ' its eam_schedule columns null.
            sql_select = sql_select & " from eam_schedule " &
                "right join (" &
                "    select eam_schedule_on_segment.sched_config_uuid, count(eam_schedule_on_segment.sched_config_uuid) as count " &
                "    from eam_on_segment " &
                "    right join eam_schedule_on_segment on eam_on_segment.segment_UUID=eam_schedule_on_segment.segment_UUID "

            If bcontains_eac_uuid Then
                sql_select = sql_select & "left join eam_on_eac on eam_on_segment.eam_uuid=eam_on_eac.eam_UUID "
            End If


            ' The WHERE keyword is always added because the not-null condition below always
            ' follows it.
            sql_select &= " where "
            If where_clause <> "" Then
                ' where_clause is not trimmed here, so its trailing "and " joins straight onto the
                ' fixed condition. For example, EAC_UUID x gives "where eam_on_eac.eac_uuid = 'x'
                ' and  eam_schedule_on_segment.sched_config_uuid is not null".
                sql_select = sql_select & where_clause
            End If

            sql_select = sql_select & " eam_schedule_on_segment.sched_config_uuid is not null  " &
                "group by eam_schedule_on_segment.sched_config_uuid " &
            ") eam_sched_seg on eam_sched_seg.sched_config_uuid=eam_schedule.sched_config_uuid  "

            If where_named_parameters <> "" Then
                ' Named parameters become the outer WHERE, which tests eam_schedule columns after
                ' the join with the grouped subquery.
                sql_select = sql_select & " where " & ClsUtil.removeLastAndORInString(where_named_parameters)
            End If

        End If

        If bCountOnly Then
            count = _clsDBGlobs.GetCountOnly(sql_connection, sql_select, True, state_flag)
            Return count
        End If

        sqlcmd.CommandText = sql_select
        sqlcmd.Connection = sql_connection

        sqlda.SelectCommand = sqlcmd

        sqlda.Fill(return_dataset, "q_belmemex_eam_schedule")

        Return return_dataset.Tables("q_belmemex_eam_schedule").Rows.Count

    End Function

    ''' <summary>
    ''' Returns eam_schedule_on_segment rows joined to the eam on each segment, and to that eam's
    ''' eac link when EAC_UUID is given. Unlike q_belmemex_eam_schedule it has no grouping and no
    ''' floating mode, and other names filter eam_schedule_on_segment columns.
    ''' </summary>
    Public Function q_belmemex_eam_schedule_on_eam(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim sqlcmd As New SqlCommand
        Dim sqlda As New SqlDataAdapter

        Dim sql_select As String
        Dim where_clause As String = ""
        Dim idx_param As Integer
        Dim bCountOnly As Boolean = False
        Dim bStructureOnly As Boolean = False
        Dim bcontains_eac_uuid As Boolean = False
        Dim count As Integer

        Dim state_flag As Integer
        ' --------------------------------------------

        For idx_param = 0 To UBound(sql_parameters, 1)
            If sql_parameters(idx_param, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(idx_param, 0)))
                    Case "COUNT_ONLY"
                        If sql_parameters(idx_param, 1) = 1 Then bCountOnly = True
                    Case "STRUCTURE_ONLY"
                        If sql_parameters(idx_param, 1) = 1 Then bStructureOnly = True
                    Case "EAC_UUID"
                        bcontains_eac_uuid = True
                        where_clause = where_clause & "eam_on_eac.eac_uuid = '" & Replace(CStr(sql_parameters(idx_param, 1)), "'", "''") & "' and "
                    Case "SCHED_CONFIG_UUID_LIST"
                        Dim sched_conf_ids_conditions As String() = sql_parameters(idx_param, 1).ToString().Split(",")
                        Dim sched_conf_ids_conditions_concat As String = ""
                        For j As Integer = 0 To sched_conf_ids_conditions.Length - 1
                            sched_conf_ids_conditions_concat = sched_conf_ids_conditions_concat + "'" + sched_conf_ids_conditions(j).Replace("'", "''") + "'"
                            If j < sched_conf_ids_conditions.Length - 1 Then
                                sched_conf_ids_conditions_concat = sched_conf_ids_conditions_concat + ","
                            End If
                        Next
                        ' The item list is built the same way as in q_belmemex_eam_schedule, with one
                        ' quoted item per comma-separated entry.
                        where_clause = where_clause + "eam_schedule_on_segment.sched_config_uuid in (" + sched_conf_ids_conditions_concat + ") and "

                    Case "EAM_UUID"
                        where_clause = where_clause & "eam_on_segment.eam_uuid = '" & Replace(CStr(sql_parameters(idx_param, 1)), "'", "''") & "' and "
                    Case Else
                        ' in the else case, we're going to treat this like a column in the eam_schedule_on_segment table.
                        where_clause = where_clause & "eam_schedule_on_segment." & QuoteColumnIdentifier(sql_parameters(idx_param, 0)) & " = '" & Replace(CStr(sql_parameters(idx_param, 1)), "'", "''") & "' and "
                End Select
            End If
        Next

        If bCountOnly Then
            sql_select = "SELECT count(*) "
        Else
            sql_select = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns, "")
        End If

        ' The left join keeps schedule links on segments that have no eam, with their eam columns
        ' null.
        sql_select &= " from eam_schedule_on_segment left join eam_on_segment on eam_schedule_on_segment.segment_UUID=eam_on_segment.segment_UUID "

        If bcontains_eac_uuid Then
            sql_select = sql_select & "left join eam_on_eac on eam_on_segment.eam_uuid=eam_on_eac.eam_UUID "
        End If

        If bStructureOnly Then
            ' The joins stay in place under 1=2, so the empty result still has the layout of
            ' whatever joined columns return_columns names.
            sql_select = sql_select & " where 1=2 "
        Else
            If where_clause <> "" Then
                sql_select = sql_select & " where " & ClsUtil.removeLastAndORInString(where_clause)
            End If
        End If

        If bCountOnly Then
            count = _clsDBGlobs.GetCountOnly(sql_connection, sql_select, True, state_flag)
            ' Count-only returns before any Fill, so the DataSet is not touched in that mode.
            Return count
        End If

        sqlcmd.CommandText = sql_select
        sqlcmd.Connection = sql_connection

        sqlda.SelectCommand = sqlcmd

        sqlda.Fill(return_dataset, "q_belmemex_eam_schedule_on_eam")

        Return return_dataset.Tables("q_belmemex_eam_schedule_on_eam").Rows.Count

    End Function

End Class
End Namespace

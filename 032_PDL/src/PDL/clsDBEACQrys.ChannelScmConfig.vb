' Builds and runs SQL Server select queries over the channel, segment, eam and scm tables, and
' every public method follows one pattern. A caller passes an open SqlConnection, a two-column
' array of name/value filter pairs, a column spec for _clsDBGlobs.BuildSelectColumns and a
' DataSet. Each method turns the pairs into equality tests joined with 'and', escaping values with
' EscapeSqlLiteral and bracketing column names with QuoteSqlIdentifier. A COUNT_ONLY pair equal to
' 1 switches the select list to count(*) and returns _clsDBGlobs.GetCountOnly's result before any
' ORDER BY or Fill. Otherwise the adapter fills a table named after the method, and the function
' returns that table's row count.
Imports System.Data
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic

Namespace PDL
Partial Public Class clsDBEACQrys

    ''' <summary>
    ''' Makes a value fit inside a single-quoted SQL literal by doubling each apostrophe, so it's
    ''' becomes it''s. Nothing and DBNull give an empty string, which the callers then wrap as ''.
    ''' </summary>
    Private Shared Function EscapeSqlLiteral(ByVal value As Object) As String
        If value Is Nothing OrElse IsDBNull(value) Then Return ""
        Return Replace(CStr(value), "'", "''")
    End Function

    ''' <summary>
    ''' Wraps a column name in square brackets after trimming trailing spaces, and doubles any
    ''' closing bracket inside it so the name cannot end the identifier early. For example, "a]b "
    ''' becomes [a]]b].
    ''' </summary>
    Private Shared Function QuoteSqlIdentifier(ByVal name As Object) As String
        Return "[" & Replace(RTrim(CStr(name)), "]", "]]") & "]"
    End Function

    ''' <summary>
    ''' Lists channel_on_segment rows joined to channel, eam_on_segment, eam, segment,
    ''' segment_on_site and the asset type table. Every join is a left join, so channel_on_segment
    ''' rows stay even when they have no matches. EAM_UUID filters on eam.uuid, and any other name
    ''' is treated as a channel_on_segment column.
    ''' </summary>
    Public Function q_belmemex_channel_info_on_segment(ByVal sql_connection As SqlConnection, _
                                                   ByVal sql_parameters(,) As Object, _
                                                   ByVal return_columns(,) As Object, _
                                                   Optional ByVal return_dataset As DataSet = Nothing) As Integer

        Dim sql_str As String = ""
        Dim where_str As String = ""
        Dim i As Integer
        Dim j As Integer
        Dim count_only_flag As Boolean

        Dim sql_cmd As New SqlCommand
        Dim sql_adapter As New SqlDataAdapter

        ' The parameter array is indexed (row, 0) for the name and (row, 1) for the value. UBound
        ' on dimension 1 gives the last row, so an array declared (2, 1) holds three pairs.
        j = UBound(sql_parameters, 1)

        For i = 0 To j
            ' Pairs whose value equals an empty string are skipped entirely, so an empty value
            ' never becomes a test for blank and never clears a flag set earlier.
            If sql_parameters(i, 1) <> "" Then
                ' Names are matched after trimming trailing spaces and upper-casing, so 'eam_uuid
                ' ' selects the EAM_UUID case.
                Select Case UCase(RTrim(sql_parameters(i, 0)))

                    Case "COUNT_ONLY"
                        ' Only a value equal to 1 sets the flag; any other non-empty value leaves
                        ' the select list unchanged.
                        If sql_parameters(i, 1) = 1 Then count_only_flag = True
                    Case "EAM_UUID"
                        where_str = where_str & "eam.uuid ='" & EscapeSqlLiteral(sql_parameters(i, 1)) & "' and "
                    Case Else
                        ' Each clause ends in ' and ', so clauses can be appended in any order.
                        ' With pairs (segment_uuid, S1) and (EAM_UUID, E1), where_str becomes
                        ' channel_on_segment.[segment_uuid] ='S1' and eam.uuid ='E1' and , and its
                        ' trailing connector is dealt with before the WHERE is attached.
                        where_str = where_str & "channel_on_segment." & QuoteSqlIdentifier(sql_parameters(i, 0)) & " ='" & EscapeSqlLiteral(sql_parameters(i, 1)) & "' and "
                End Select
            End If
        Next

        If count_only_flag Then
            sql_str = "Select count(*) "
        Else
            ' return_columns is read only on this branch, so a count-only call does not depend on
            ' it.
            sql_str = "Select " & _clsDBGlobs.BuildSelectColumns(return_columns, "")
        End If

        sql_str = sql_str & " from channel_on_segment " & _
        "left join channel on channel_on_segment.channel_UUID=channel.UUID " & _
        "left join eam_on_segment on eam_on_segment.segment_uuid=channel_on_segment.segment_uuid " & _
        "left join eam on eam.UUID=eam_on_segment.eam_UUID " & _
        "left join segment on eam_on_segment.segment_uuid=segment.segment_uuid " & _
        "left join segment_on_site on segment.segment_UUID= segment_on_site.segment_UUID" & _
        " left join ref_BelmeMex_asset_type on channel.belmemex_as_type_id= ref_BelmeMex_asset_type.belmemex_as_type_id "

        If where_str <> "" Then
            ' WHERE is added only when at least one filter was collected. The accumulated text
            ' first goes through clsUtil.removeLastAndORInString, because each clause left a
            ' trailing ' and '.
            sql_str = sql_str & " where " & clsUtil.removeLastAndORInString(where_str)
        End If

        ' Returning here, before ORDER BY is added, keeps the count query valid: SQL Server
        ' rejects ordering by a column that is neither aggregated nor grouped alongside count(*).
        ' return_dataset is not touched on this path.
        If count_only_flag Then
            Return _clsDBGlobs.GetCountOnly(sql_connection, sql_str, False, 0)
        End If

        sql_str = sql_str & " order by  eam_uuid  asc  "

        sql_cmd.CommandText = sql_str
        sql_cmd.Connection = sql_connection
        sql_adapter.SelectCommand = sql_cmd
        ' Fill adds rows to the table named after this method and creates that table if it is
        ' absent. return_dataset must be supplied for this path, because the optional default of
        ' Nothing leaves no DataSet to fill.
        sql_adapter.Fill(return_dataset, "q_belmemex_channel_info_on_segment")

        ' The result is the row count of that table after Fill, so it includes any rows already
        ' held there from an earlier call with the same DataSet.
        q_belmemex_channel_info_on_segment = return_dataset.Tables("q_belmemex_channel_info_on_segment").Rows.Count

    End Function
    ''' <summary>
    ''' Returns at most one channel_on_segment row, joined to its channel's columns. Every filter
    ''' name other than COUNT_ONLY is taken as a channel_on_segment column.
    ''' </summary>
    Public Function q_belmemex_asset_type_on_segment(ByVal sql_connection As SqlConnection, _
                                                                      ByVal sql_parameters(,) As Object, _
                                                                      ByVal return_columns(,) As Object, _
                                                                      Optional ByVal return_dataset As DataSet = Nothing) As Integer

        Dim sql_str As String = ""
        Dim where_str As String = ""
        Dim i As Integer
        Dim j As Integer
        Dim count_only_flag As Boolean

        Dim sql_cmd As New SqlCommand
        Dim sql_adapter As New SqlDataAdapter

        j = UBound(sql_parameters, 1)

        For i = 0 To j
            If sql_parameters(i, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(i, 0)))

                    Case "COUNT_ONLY"
                        If sql_parameters(i, 1) = 1 Then count_only_flag = True
                    Case Else
                        where_str = where_str & "channel_on_segment." & QuoteSqlIdentifier(sql_parameters(i, 0)) & " ='" & EscapeSqlLiteral(sql_parameters(i, 1)) & "' and "
                End Select
            End If
        Next

        If count_only_flag Then
            sql_str = "Select count(*) "
        Else
            ' top 1 has no ORDER BY, so the row returned is determined only when the filters match
            ' a single row.
            sql_str = "Select top 1 " & _clsDBGlobs.BuildSelectColumns(return_columns, "")
        End If

        sql_str = sql_str & " from channel_on_segment " & _
        "left join channel on channel_on_segment.channel_UUID=channel.UUID "
        If where_str <> "" Then
            sql_str = sql_str & " where " & clsUtil.removeLastAndORInString(where_str)
        End If

        If count_only_flag Then
            ' The count query has no top 1, so it reports every matching joined row rather than
            ' just 0 or 1.
            Return _clsDBGlobs.GetCountOnly(sql_connection, sql_str, False, 0)
        End If


        sql_cmd.CommandText = sql_str
        sql_cmd.Connection = sql_connection
        sql_adapter.SelectCommand = sql_cmd
        sql_adapter.Fill(return_dataset, "q_belmemex_asset_type_on_segment")

        q_belmemex_asset_type_on_segment = return_dataset.Tables("q_belmemex_asset_type_on_segment").Rows.Count

    End Function


    ''' <summary>
    ''' Gathers numeric configuration rows for a channel's scm units. It joins from channel through
    ''' its segment assignment, the scm default tables, the channel mapping, the scm linked to the
    ''' channel and the per-slot channel_items.
    ''' </summary>
    Public Function q_belmemex_scm_num_data_config_by_channel(ByVal sql_connection As SqlConnection, _
                                         ByVal sql_parameters(,) As Object, _
                                         ByVal return_columns(,) As Object, _
                                         Optional ByVal return_dataset As DataSet = Nothing) As Integer

        Dim sql_str As String = ""
        ' Seeding where_str with a clause means it is never empty, so a WHERE is always attached
        ' and scm rows without a model name are always excluded, even when the caller supplies no
        ' filters.
        Dim where_str As String = "scm.scm_model_name is not null and "
        Dim i As Integer
        Dim j As Integer
        Dim count_only_flag As Boolean

        Dim sql_cmd As New SqlCommand
        Dim sql_adapter As New SqlDataAdapter

        j = UBound(sql_parameters, 1)

        For i = 0 To j
            If sql_parameters(i, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(i, 0)))

                    Case "COUNT_ONLY"
                        If sql_parameters(i, 1) = 1 Then count_only_flag = True
                    Case "CHANNEL_UUID"
                        where_str = where_str & "channel.uuid ='" & EscapeSqlLiteral(sql_parameters(i, 1)) & "' and "
                    Case Else
                        ' Unrecognised names filter on channel columns here, unlike the other
                        ' methods, which use other tables or ignore such names.
                        where_str = where_str & "channel." & QuoteSqlIdentifier(sql_parameters(i, 0)) & " ='" & EscapeSqlLiteral(sql_parameters(i, 1)) & "' and "
                End Select
            End If
        Next

        If count_only_flag Then
            sql_str = "Select count(*) "
        Else
            ' physical_channel is computed as 3 * (slot - 1) plus the default
            ' physical_channel_index, so slot 2 with index 1 gives 3 + 1 = 4, and slot 1 with the
            ' same index gives 1. distinct folds together the duplicate rows the many joins can
            ' produce.
            sql_str = "Select distinct " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & ", (3 *(scm.slot-1) + ref_belmemex_scm_config_defaults.physical_channel_index) as physical_channel "
        End If

        ' The left joins keep the channel row, but the later inner joins on global num data, ts_nc
        ' type, application type and section need a non-null scm.slot, a channel_items row and a
        ' section match. A channel with no linked scm therefore returns no rows.
        sql_str = sql_str & " from channel " & _
        "left join channel_on_segment on channel.uuid=channel_on_segment.channel_uuid " & _
       "left join ref_belmemex_scm_asset_config_defaults on channel.belmemex_as_type_id=ref_belmemex_scm_asset_config_defaults.belmemex_as_type_id " & _
        "left join ref_belmemex_scm_config_defaults on channel.multi_mode = ref_belmemex_scm_config_defaults.multi_mode  and " & _
         "channel_on_segment.asset_assignment = ref_belmemex_scm_config_defaults.asset_assignment  " & _
          "   and ref_belmemex_scm_asset_config_defaults.application_type =ref_belmemex_scm_config_defaults.application_type" & _
         " left join ref_belmemex_channel_mapping on ref_belmemex_channel_mapping.belmemex_as_type_id=ref_belmemex_scm_asset_config_defaults.belmemex_as_type_id and ref_belmemex_channel_mapping.multi_mode = ref_belmemex_scm_config_defaults.multi_mode" & _
         " left join scm_on_channel on channel.UUID=scm_on_channel.channel_uuid" & _
         " left join scm on scm.scm_serial_number=scm_on_channel.scm_serial_number /*and scm.slot=ref_belmemex_channel_global_num_data.slot */" & _
         " left join channel_items on channel.UUID=channel_items.channel_UUID and channel_items.slot=scm.slot" & _
         " inner join ref_belmemex_channel_global_num_data on ref_belmemex_channel_global_num_data.belmemex_channel_mapping=ref_belmemex_channel_mapping.belmemex_channel_mapping and ref_belmemex_channel_global_num_data.slot=scm.slot" & _
         " inner join ref_BelmeMex_ts_nc_type on ref_belmemex_channel_global_num_data.ts_nc_id = ref_BelmeMex_ts_nc_type.ts_nc_id" & _
         " inner join ref_belmemex_channel_application_type on ref_belmemex_channel_application_type.application_type=channel_items.application_type" & _
         " left join ref_BelmeMex_as_sect_type on ref_BelmeMex_as_sect_type.belmemex_as_sect_id=channel_items.belmemex_as_sect_id" & _
         " inner join ref_BelmeMex_section on ref_BelmeMex_section.ref_belmemex_as_sect_id=ref_BelmeMex_as_sect_type.ref_belmemex_as_sect_id" & _
 " left join ref_scm_physical_type on scm.scm_physical_type=ref_scm_physical_type.scm_physical_type "
        If where_str <> "" Then
            sql_str = sql_str & " where " & clsUtil.removeLastAndORInString(where_str)
        End If

        If count_only_flag Then
            Return _clsDBGlobs.GetCountOnly(sql_connection, sql_str, False, 0)
        End If
        ' Rows are ordered by the slot column. This is added only after the count path has already
        ' returned.
        sql_str = sql_str & " order by  slot  asc  "

        sql_cmd.CommandText = sql_str
        sql_cmd.Connection = sql_connection
        sql_adapter.SelectCommand = sql_cmd
        sql_adapter.Fill(return_dataset, "q_belmemex_scm_num_data_config_by_channel")

        q_belmemex_scm_num_data_config_by_channel = return_dataset.Tables("q_belmemex_scm_num_data_config_by_channel").Rows.Count

    End Function

    ''' <summary>
    ''' Lists the distinct scm configuration options for the scm units linked to a channel, joining
    ''' scm_on_channel to scm and to the configuration and physical type reference tables. Every
    ''' filter name other than COUNT_ONLY is taken as a scm_on_channel column.
    ''' </summary>
    Public Function q_belmemex_scm_config_drop_list_by_channel(ByVal sql_connection As SqlConnection, _
                                                        ByVal sql_parameters(,) As Object, _
                                                        ByVal return_columns(,) As Object, _
                                                        Optional ByVal return_dataset As DataSet = Nothing) As Integer

        Dim sql_str As String = ""
        Dim where_str As String = ""
        Dim i As Integer
        Dim j As Integer
        Dim count_only_flag As Boolean

        Dim sql_cmd As New SqlCommand
        Dim sql_adapter As New SqlDataAdapter

        j = UBound(sql_parameters, 1)

        For i = 0 To j
            If sql_parameters(i, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(i, 0)))

                    Case "COUNT_ONLY"
                        If sql_parameters(i, 1) = 1 Then count_only_flag = True
                    Case Else
                        where_str = where_str & "scm_on_channel." & QuoteSqlIdentifier(sql_parameters(i, 0)) & " ='" & EscapeSqlLiteral(sql_parameters(i, 1)) & "' and "
                End Select
            End If
        Next

        If count_only_flag Then
            sql_str = "Select count(*) "
        Else
            sql_str = "Select distinct " & _clsDBGlobs.BuildSelectColumns(return_columns, "")
        End If

        ' The inner join to ref_scm_physical_type is keyed on the configuration type's column. scm
        ' units with no configuration row for their physical type therefore drop out, despite the
        ' left joins before it.
        sql_str = sql_str & " from scm_on_channel " & _
        "left join scm on scm_on_channel.scm_serial_number=scm.scm_serial_number " & _
          " left join ref_scm_configuration_type on ref_scm_configuration_type.scm_physical_type=scm.scm_physical_type " & _
        "inner join ref_scm_physical_type on ref_scm_configuration_type.scm_physical_type=ref_scm_physical_type.scm_physical_type "


        If where_str <> "" Then
            sql_str = sql_str & " where " & clsUtil.removeLastAndORInString(where_str)
        End If

        If count_only_flag Then
            Return _clsDBGlobs.GetCountOnly(sql_connection, sql_str, False, 0)
        End If


        sql_cmd.CommandText = sql_str
        sql_cmd.Connection = sql_connection
        sql_adapter.SelectCommand = sql_cmd
        sql_adapter.Fill(return_dataset, "q_belmemex_scm_config_drop_list_by_channel")

        q_belmemex_scm_config_drop_list_by_channel = return_dataset.Tables("q_belmemex_scm_config_drop_list_by_channel").Rows.Count

    End Function

    ''' <summary>
    ''' Lists the application types each scm on a channel supports. It joins scm_on_channel to scm
    ''' and the supported application table, and adds the application type and physical type
    ''' reference tables for their columns.
    ''' </summary>
    Public Function q_belmemex_connected_scm_application_types_by_channel(ByVal sql_connection As SqlConnection, _
                                                             ByVal sql_parameters(,) As Object, _
                                                             ByVal return_columns(,) As Object, _
                                                             Optional ByVal return_dataset As DataSet = Nothing) As Integer

        Dim sql_str As String = ""
        Dim where_str As String = ""
        Dim i As Integer
        Dim j As Integer
        Dim count_only_flag As Boolean

        Dim sql_cmd As New SqlCommand
        Dim sql_adapter As New SqlDataAdapter

        j = UBound(sql_parameters, 1)

        For i = 0 To j
            If sql_parameters(i, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(i, 0)))

                    Case "COUNT_ONLY"
                        If sql_parameters(i, 1) = 1 Then count_only_flag = True
                    Case "CHANNEL_UUID"
                        where_str = where_str & "scm_on_channel.channel_uuid='" & EscapeSqlLiteral(sql_parameters(i, 1)) & "' and "

                    ' Names other than COUNT_ONLY and CHANNEL_UUID are ignored without error, so
                    ' an unmatched filter name widens the result instead of narrowing it.
                    Case Else

                End Select
            End If
        Next

        If count_only_flag Then
            sql_str = "Select count(*) "
        Else
            sql_str = "Select " & _clsDBGlobs.BuildSelectColumns(return_columns, "")
        End If

        sql_str = sql_str & _
        " from scm_on_channel" & _
        " left join scm on scm_on_channel.scm_serial_number=scm.scm_serial_number" & _
        " left join ref_scm_supported_application on ref_scm_supported_application.scm_physical_type=scm.scm_physical_type" & _
        " left join ref_belmemex_channel_application_type on ref_belmemex_channel_application_type.application_type=ref_scm_supported_application.application_type left join ref_scm_physical_type on " & _
        "ref_scm_physical_type.scm_physical_type=scm.scm_physical_type "


        If where_str <> "" Then
            sql_str = sql_str & " where " & clsUtil.removeLastAndORInString(where_str)
        End If

        If count_only_flag Then
            Return _clsDBGlobs.GetCountOnly(sql_connection, sql_str, False, 0)
        End If

        ' Rows are sorted by scm slot and then by application type, so each slot's types come back
        ' together.
        sql_str = sql_str & " order by scm.slot, ref_scm_supported_application.application_type asc "

        sql_cmd.CommandText = sql_str
        sql_cmd.Connection = sql_connection
        sql_adapter.SelectCommand = sql_cmd
        sql_adapter.Fill(return_dataset, "q_belmemex_connected_scm_application_types_by_channel")

        q_belmemex_connected_scm_application_types_by_channel = return_dataset.Tables("q_belmemex_connected_scm_application_types_by_channel").Rows.Count

    End Function

    ''' <summary>
    ''' Starts from eam and follows left joins to the segments it sits on and the channels assigned
    ''' to those segments. Only CHANNEL_UUID and EAM_UUID are accepted as filters; other names are
    ''' ignored.
    ''' </summary>
    Public Function q_belmemex_eam_segment_channel_assignment(ByVal sql_connection As SqlConnection, _
                                          ByVal sql_parameters(,) As Object, _
                                          ByVal return_columns(,) As Object, _
                                          Optional ByVal return_dataset As DataSet = Nothing) As Integer

        Dim sql_str As String = ""
        Dim where_str As String = ""
        Dim i As Integer
        Dim j As Integer
        Dim count_only_flag As Boolean

        Dim sql_cmd As New SqlCommand
        Dim sql_adapter As New SqlDataAdapter

        j = UBound(sql_parameters, 1)

        For i = 0 To j
            If sql_parameters(i, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(i, 0)))

                    Case "COUNT_ONLY"
                        If sql_parameters(i, 1) = 1 Then count_only_flag = True
                    Case "CHANNEL_UUID"
                        where_str = where_str & "channel.UUID='" & EscapeSqlLiteral(sql_parameters(i, 1)) & "' and "
                    Case "EAM_UUID"
                        where_str = where_str & "eam.uuid='" & EscapeSqlLiteral(sql_parameters(i, 1)) & "' and "
                    Case Else

                End Select
            End If
        Next

        If count_only_flag Then
            sql_str = "Select count(*) "
        Else
            sql_str = "Select " & _clsDBGlobs.BuildSelectColumns(return_columns, "")
        End If

        ' When CHANNEL_UUID is set, the test on channel.UUID removes eam rows whose segments have
        ' no channel, so for that filter the left join to channel behaves like an inner join.
        sql_str = sql_str & _
        " from eam " & _
        "left join eam_on_segment on eam.UUID=eam_on_segment.eam_UUID " & _
        "left join channel_on_segment on channel_on_segment.segment_UUID=eam_on_segment.segment_UUID " & _
        "left join channel on channel_on_segment.channel_UUID=channel.UUID " & _
        "left join segment on channel_on_segment.segment_UUID=segment.segment_UUID "
        If where_str <> "" Then
            sql_str = sql_str & " where " & clsUtil.removeLastAndORInString(where_str)
        End If

        If count_only_flag Then
            Return _clsDBGlobs.GetCountOnly(sql_connection, sql_str, False, 0)
        End If

        ' Ordering by eam.UUID and then asset_assignment groups each eam's rows and lists its
        ' channel assignments in assignment order.
        sql_str = sql_str & " order by eam.UUID, channel_on_segment.asset_assignment asc "

        sql_cmd.CommandText = sql_str
        sql_cmd.Connection = sql_connection
        sql_adapter.SelectCommand = sql_cmd
        sql_adapter.Fill(return_dataset, "q_belmemex_eam_segment_channel_assignment")

        q_belmemex_eam_segment_channel_assignment = return_dataset.Tables("q_belmemex_eam_segment_channel_assignment").Rows.Count

    End Function


    ''' <summary>
    ''' Lists rows from ts_channel_test_location, joined to the channel's segment assignment and
    ''' that segment's site, so results can be filtered by channel, segment or site code.
    ''' </summary>
    Public Function q_belmemex_ts_channel_test_location_by_channel_id(ByVal sql_connection As SqlConnection, _
                                          ByVal sql_parameters(,) As Object, _
                                          ByVal return_columns(,) As Object, _
                                          Optional ByVal return_dataset As DataSet = Nothing) As Integer

        Dim sql_str As String = ""
        Dim where_str As String = ""
        Dim i As Integer
        Dim j As Integer
        Dim count_only_flag As Boolean
        Dim structure_only_flag As Boolean
        Dim sql_cmd As New SqlCommand
        Dim sql_adapter As New SqlDataAdapter

        j = UBound(sql_parameters, 1)

        For i = 0 To j
            If sql_parameters(i, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(i, 0)))

                    Case "COUNT_ONLY"
                        If sql_parameters(i, 1) = 1 Then count_only_flag = True
                    Case "STRUCTURE_ONLY"
                        ' STRUCTURE_ONLY equal to 1 later replaces every filter with where 1=2.
                        ' The query then matches no rows, while Fill still builds the table's
                        ' columns from the result schema.
                        If sql_parameters(i, 1) = 1 Then structure_only_flag = True

                    Case "CHANNEL_UUID"
                        where_str = where_str & " ts_channel_test_location.channel_UUID='" & EscapeSqlLiteral(sql_parameters(i, 1)) & "' and "
                    Case "SEGMENT_SITE"
                        where_str = where_str & "segment_on_site.site_code ='" & EscapeSqlLiteral(sql_parameters(i, 1)) & "' and "
                    Case "SEGMENT_UUID"
                        ' The bracketed column is the parameter name as the caller gave it, with
                        ' trailing spaces trimmed, so 'segment_uuid ' becomes
                        ' channel_on_segment.[segment_uuid].
                        where_str = where_str & "channel_on_segment." & QuoteSqlIdentifier(sql_parameters(i, 0)) & " ='" & EscapeSqlLiteral(sql_parameters(i, 1)) & "' and "

                    Case Else
                        where_str = where_str & "ts_channel_test_location." & QuoteSqlIdentifier(sql_parameters(i, 0)) & " ='" & EscapeSqlLiteral(sql_parameters(i, 1)) & "' and "
                End Select
            End If
        Next

        If count_only_flag Then
            sql_str = "Select count(*) "
        Else
            sql_str = "Select distinct " & _clsDBGlobs.BuildSelectColumns(return_columns, "")
        End If

        sql_str = sql_str & _
           " from ts_channel_test_location " & _
           "left join channel_on_segment on channel_on_segment.channel_UUID=ts_channel_test_location.channel_UUID " & _
           "left join segment_on_site on channel_on_segment.segment_UUID= segment_on_site.segment_UUID "

        ' The structure flag takes precedence over any collected filters. If COUNT_ONLY is also
        ' set, the counted query matches nothing.
        If structure_only_flag Then
            sql_str = sql_str & " where 1=2 "
        Else
            If where_str <> "" Then
                sql_str = sql_str & " where " & clsUtil.removeLastAndORInString(where_str)
            End If
        End If

        If count_only_flag Then
            Return _clsDBGlobs.GetCountOnly(sql_connection, sql_str, False, 0)
        End If



        sql_cmd.CommandText = sql_str
        sql_cmd.Connection = sql_connection
        sql_adapter.SelectCommand = sql_cmd
        sql_adapter.Fill(return_dataset, "q_belmemex_ts_channel_test_location_by_channel_id")

        ' With STRUCTURE_ONLY the result is 0 unless the table already held rows from an earlier
        ' fill.
        q_belmemex_ts_channel_test_location_by_channel_id = return_dataset.Tables("q_belmemex_ts_channel_test_location_by_channel_id").Rows.Count

    End Function

End Class
End Namespace

' Builds and runs SELECT queries over segment schedules, surveillance configuration, schedule
' templates and SCM correction tables, with one public method per query. Every method reads a
' two-column parameter array of key/value pairs. COUNT_ONLY and STRUCTURE_ONLY become flags, and
' every other nonblank pair becomes an equality filter joined by AND, with single quotes in values
' doubled. The select list is count(*) when counting, and otherwise comes from
' _clsDBGlobs.BuildSelectColumns over return_columns. Counting goes through
' _clsDBGlobs.GetCountOnly and returns its result. Otherwise a SqlDataAdapter fills a table named
' after the method in the caller's DataSet, and the method returns that table's row count.
Imports System.Data.SqlClient
Namespace PDL
Partial Public Class clsDBEACQrys
    ''' <summary>
    ''' Returns a count or a filled table of eam_schedule_on_segment rows left-joined to
    ''' eam_on_segment by segment_uuid. The loop reads column 0 of sql_parameters as the key and
    ''' column 1 as the value, so the array needs at least two columns. return_dataset must be
    ''' supplied unless COUNT_ONLY is 1, because the fill path writes into it and then reads the
    ''' table back.
    ''' </summary>
    Public Function q_belmemex_eam_schedule_on_segment(ByVal sql_connection As SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        '****************************************
        'DECLARE LOCAL VARIABLES
        '****************************************
        Dim sql_command As New SqlCommand
        Dim sql_adapter As New SqlDataAdapter
        Dim sql_string As String
        ' sql_col collects each filter as "expression and ", so terms can be appended in any order
        ' and only the final connector needs removing.
        Dim sql_col As String = ""
        ' count_param is never assigned in this method, so GetCountOnly receives 0 for it.
        Dim x, return_value, count_param As Integer
        ' used_in_query records whether a filter names an eam_on_eac column, so that table is
        ' joined only when a filter needs it.
        Dim count_only, structure_only, used_in_query As Boolean
        count_only = False
        structure_only = False
        used_in_query = False
        '*****************************************
        'SANITIZE INPUT
        '*****************************************
        For x = 0 To UBound(sql_parameters)
            ' Blank values are skipped, and Convert.ToString turns Nothing into "", so such
            ' an entry adds no filter and sets no flag. A filter for an empty string cannot be
            ' expressed.
            If Convert.ToString(sql_parameters(x, 1)) <> "" Then
                ' Keys are matched after trimming trailing spaces and upper-casing, so "eac_uuid "
                ' selects the EAC_UUID case. The Case Else branch still passes the untrimmed key
                ' to QuoteColumnName.
                Select Case UCase(RTrim(sql_parameters(x, 0)))
                    Case "COUNT_ONLY"
                        ' The value is compared with 1 through late binding, so only a value equal
                        ' to 1 sets the flag. Repeating the key is harmless, because the flags are
                        ' set here and never cleared.
                        If sql_parameters(x, 1) = 1 Then count_only = True
                    Case "STRUCTURE_ONLY"
                        If sql_parameters(x, 1) = 1 Then structure_only = True
                    Case "EAC_UUID"
                        used_in_query = True
                        ' Doubling single quotes keeps the value inside its literal, so it's
                        ' becomes 'it''s'. Because eam_on_eac is left-joined, rows with no match
                        ' there have a NULL eac_uuid, and this equality drops them.
                        sql_col = sql_col & "eam_on_eac.eac_uuid = '" & sql_parameters(x, 1).ToString.Replace("'", "''") & "' and "
                    Case "SCHED_CONFIG_UUID_LIST"
                        ' The list is split on commas without trimming. So "a, b" yields 'a' and '
                        ' b', and a trailing comma adds an empty '' item to the IN list.
                        Dim clean_sched_config_UUID_list As String() = sql_parameters(x, 1).ToString.Split(",")
                        Dim sql_stg As String = ""
                        ' For example, "a,b,c" gives sql_stg = 'a','b','c'. A comma follows every
                        ' item except the last, so no trailing separator is left. This key does
                        ' not set used_in_query, because it filters the base table.
                        For i = 0 To clean_sched_config_UUID_list.Length - 1
                            sql_stg = sql_stg & "'" & clean_sched_config_UUID_list(i).Replace("'", "''") & "'"
                            If i < clean_sched_config_UUID_list.Length - 1 Then sql_stg = sql_stg & ","
                        Next
                        sql_col = sql_col & "eam_schedule_on_segment.sched_config_uuid in (" & sql_stg & ") and "
                    Case "EAM_UUID"
                        ' eam_on_segment is always joined, so this filter needs no flag. It keeps
                        ' only schedule rows whose segment has an eam_on_segment row with that
                        ' eam_uuid.
                        sql_col = sql_col & "eam_on_segment.eam_uuid = '" & sql_parameters(x, 1).ToString.Replace("'", "''") & "' and "
                    Case Else
                        ' Any other key is taken as a column of eam_schedule_on_segment. A
                        ' repeated key adds another AND term, so two different values for one
                        ' column match no rows.
                        sql_col = sql_col & "eam_schedule_on_segment." & QuoteColumnName(sql_parameters(x, 0)) & " = '" & sql_parameters(x, 1).ToString.Replace("'", "''") & "' and "
                End Select
            End If
        Next

        '******************************************
        'BUILD SELECT
        '******************************************
        If count_only = True Then
            ' Counting replaces the select list entirely, so return_columns is ignored on this
            ' path.
            sql_string = "SELECT count(*) "
        Else
            sql_string = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns, "")
        End If
        ' Because of the left join, a schedule row appears once per matching eam_on_segment row.
        ' count(*) therefore counts joined rows, not distinct schedules; a schedule on a segment
        ' with two eam_on_segment rows counts as 2.
        sql_string = sql_string & " from eam_schedule_on_segment left join eam_on_segment on eam_schedule_on_segment.segment_uuid=eam_on_segment.segment_uuid "
        If used_in_query Then sql_string = sql_string & "left join eam_on_eac on eam_on_segment.eam_uuid=eam_on_eac.eam_UUID "
        ' STRUCTURE_ONLY discards every filter collected above and matches no rows. On the fill
        ' path the adapter still adds the selected columns to the table, so the caller gets an
        ' empty table with the query's shape. With COUNT_ONLY also set, the query counts 0 rows.
        If structure_only Then
            sql_string = sql_string & " where 1=2 "
        Else
            ' Every fragment ends in " and ", so the string is passed through
            ' ClsUtil.removeLastAndORInString before use. With no filters the WHERE clause is
            ' omitted and all joined rows are returned.
            If sql_col <> "" Then sql_string = sql_string & " where " & ClsUtil.removeLastAndORInString(sql_col)
        End If

        If count_only = True Then
            ' The count path does not use the command, the adapter or return_dataset, so
            ' return_dataset may be Nothing here.
            return_value = _clsDBGlobs.GetCountOnly(sql_connection, sql_string, True, count_param)
            Return return_value
        Else
            sql_command.CommandText = sql_string
            sql_command.Connection = sql_connection
            sql_adapter.SelectCommand = sql_command
            ' The rows go into a table named after this method. If return_dataset already holds a
            ' table of that name, Fill loads into it, so the returned count also covers rows that
            ' were already there.
            sql_adapter.Fill(return_dataset, "q_belmemex_eam_schedule_on_segment")
            ' The returned value is the row count of the table looked up by name, so this name
            ' must match the one passed to Fill.
            Return return_dataset.Tables("q_belmemex_eam_schedule_on_segment").Rows.Count
        End If
    End Function
    ''' <summary>
    ''' Same pattern as q_belmemex_eam_schedule_on_segment over a single table. Every non-flag key is
    ''' taken as a column of eam_surveillance_configuration.
    ''' </summary>
    Public Function q_belmemex_eam_surveillance_configuration(ByVal sql_connection As SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        '****************************************
        'DECLARE LOCAL VARIABLES
        '****************************************
        Dim sql_command As New SqlCommand
        Dim sql_adapter As New SqlDataAdapter
        Dim sql_string As String
        Dim sql_col As String = ""
        ' As in the previous method, count_param stays 0 when it is passed to GetCountOnly.
        Dim x, return_value, count_param As Integer
        Dim count_only, structure_only As Boolean
        count_only = False
        structure_only = False
        '*****************************************
        'SANITIZE INPUT
        '*****************************************
        For x = 0 To UBound(sql_parameters)
            ' A blank or Nothing value adds no filter here, so a caller cannot filter a column for
            ' an empty string.
            If Convert.ToString(sql_parameters(x, 1)) <> "" Then
                Select Case UCase(RTrim(sql_parameters(x, 0)))
                    Case "COUNT_ONLY"
                        If sql_parameters(x, 1) = 1 Then count_only = True
                    Case "STRUCTURE_ONLY"
                        If sql_parameters(x, 1) = 1 Then structure_only = True
                    Case Else
                        ' With no joins, every key other than the two flags must name an
                        ' eam_surveillance_configuration column. A pair such as (status, A)
                        ' becomes one equality against the literal 'A'.
                        sql_col = sql_col & "eam_surveillance_configuration." & QuoteColumnName(sql_parameters(x, 0)) & " = '" & sql_parameters(x, 1).ToString.Replace("'", "''") & "' and "
                End Select
            End If
        Next

        '******************************************
        'BUILD SELECT
        '******************************************
        If count_only = True Then
            sql_string = "SELECT count(*) "
        Else
            sql_string = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns, "")
        End If
        sql_string = sql_string & " from eam_surveillance_configuration "
        If structure_only Then
            ' The flag wins over any filters: with STRUCTURE_ONLY set, the filters collected above
            ' are dropped.
            sql_string = sql_string & " where 1=2 "
        Else
            If sql_col <> "" Then sql_string = sql_string & " where " & ClsUtil.removeLastAndORInString(sql_col)
        End If

        If count_only = True Then
            return_value = _clsDBGlobs.GetCountOnly(sql_connection, sql_string, True, count_param)
            Return return_value
        Else
            sql_command.CommandText = sql_string
            sql_command.Connection = sql_connection
            sql_adapter.SelectCommand = sql_command
            ' A table of the same name that is already in return_dataset is filled further rather
            ' than replaced.
            sql_adapter.Fill(return_dataset, "q_belmemex_eam_surveillance_configuration")
            Return return_dataset.Tables("q_belmemex_eam_surveillance_configuration").Rows.Count
        End If
    End Function
    ''' <summary>
    ''' Returns a count or a filled table of eam_schedule_template rows, with no joins. Every key
    ''' other than the two flags is taken as a column of that table.
    ''' </summary>
    Public Function q_belmemex_eam_schedule_template(ByVal sql_connection As SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        '****************************************
        'DECLARE LOCAL VARIABLES
        '****************************************
        Dim sql_command As New SqlCommand
        Dim sql_adapter As New SqlDataAdapter
        Dim sql_string As String
        Dim sql_col As String = ""
        Dim x, return_value, count_param As Integer
        Dim count_only, structure_only As Boolean
        count_only = False
        structure_only = False
        '*****************************************
        'SANITIZE INPUT
        '*****************************************
        For x = 0 To UBound(sql_parameters)
            If Convert.ToString(sql_parameters(x, 1)) <> "" Then
                Select Case UCase(RTrim(sql_parameters(x, 0)))
                    Case "COUNT_ONLY"
                        If sql_parameters(x, 1) = 1 Then count_only = True
                    Case "STRUCTURE_ONLY"
                        If sql_parameters(x, 1) = 1 Then structure_only = True
                    Case Else
                        ' Blank values were skipped above, so each filter here compares against a
                        ' nonempty string literal.
                        sql_col = sql_col & "eam_schedule_template." & QuoteColumnName(sql_parameters(x, 0)) & " = '" & sql_parameters(x, 1).ToString.Replace("'", "''") & "' and "
                End Select
            End If
        Next

        '******************************************
        'BUILD SELECT
        '******************************************
        If count_only = True Then
            sql_string = "SELECT count(*) "
        Else
            sql_string = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns, "")
        End If
        sql_string = sql_string & " from eam_schedule_template "
        If structure_only Then
            ' With STRUCTURE_ONLY the count path counts 0 rows, and the fill path yields an empty
            ' table that carries the selected columns.
            sql_string = sql_string & " where 1=2 "
        Else
            If sql_col <> "" Then sql_string = sql_string & " where " & ClsUtil.removeLastAndORInString(sql_col)
        End If

        If count_only = True Then
            return_value = _clsDBGlobs.GetCountOnly(sql_connection, sql_string, True, count_param)
            Return return_value
        Else
            sql_command.CommandText = sql_string
            sql_command.Connection = sql_connection
            sql_adapter.SelectCommand = sql_command
            sql_adapter.Fill(return_dataset, "q_belmemex_eam_schedule_template")
            ' The row count is read from the table named in the Fill call, so the two names must
            ' change together.
            Return return_dataset.Tables("q_belmemex_eam_schedule_template").Rows.Count
        End If
    End Function
    ''' <summary>
    ''' Returns a count or a filled table of scm_on_eam rows that have a matching scm row by serial
    ''' number and a matching eam row by UUID. Unlike the other methods here, it declares no
    ''' count_param and passes False and 0 to GetCountOnly instead of True and count_param.
    ''' </summary>
    Public Function q_belmemex_scm_info_on_eam(ByVal sql_connection As SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        '****************************************
        'DECLARE LOCAL VARIABLES
        '****************************************
        Dim sql_command As New SqlCommand
        Dim sql_adapter As New SqlDataAdapter
        Dim sql_string As String
        Dim sql_col As String = ""

        Dim x As Integer
        Dim count_only, structure_only As Boolean
        count_only = False
        structure_only = False
        '*****************************************
        'SANITIZE INPUT
        '*****************************************
        For x = 0 To UBound(sql_parameters)
            ' Blank values are skipped, exactly as in the other methods of this class.
            If Convert.ToString(sql_parameters(x, 1)) <> "" Then
                Select Case UCase(RTrim(sql_parameters(x, 0)))
                    Case "COUNT_ONLY"
                        If sql_parameters(x, 1) = 1 Then count_only = True
                    Case "STRUCTURE_ONLY"
                        If sql_parameters(x, 1) = 1 Then structure_only = True
                    Case Else
                        ' Filters reach scm_on_eam columns only. scm and eam columns can appear in
                        ' the select list, but they cannot be filtered through this method.
                        sql_col = sql_col & "scm_on_eam." & QuoteColumnName(sql_parameters(x, 0)) & " = '" & sql_parameters(x, 1).ToString.Replace("'", "''") & "' and "
                End Select
            End If
        Next

        '******************************************
        'BUILD SELECT
        '******************************************
        If structure_only Then
            ' Here STRUCTURE_ONLY replaces the whole statement with select * over scm_on_eam
            ' alone. return_columns and the joins are ignored, and the table gets only
            ' scm_on_eam's columns. If COUNT_ONLY is also 1, GetCountOnly receives this select *
            ' statement.
            sql_string = "select *  from scm_on_eam where 1=2"
        Else
            If count_only Then
                sql_string = "Select count(*) "
            Else
                sql_string = "Select " & _clsDBGlobs.BuildSelectColumns(return_columns, "")
            End If
            ' The inner joins drop scm_on_eam rows whose serial number has no scm row or whose
            ' eam_UUID has no eam row. Counts can therefore be lower than the raw scm_on_eam row
            ' count.
            sql_string = sql_string & " from scm_on_eam inner join scm on scm.scm_serial_number=scm_on_eam.scm_serial_number inner join eam on eam.UUID=scm_on_eam.eam_UUID "
            If sql_col <> "" Then sql_string = sql_string & " where " & ClsUtil.removeLastAndORInString(sql_col)
        End If

        If count_only Then
            Return _clsDBGlobs.GetCountOnly(sql_connection, sql_string, False, 0)
        Else
            sql_command.CommandText = sql_string
            sql_command.Connection = sql_connection
            sql_adapter.SelectCommand = sql_command
            sql_adapter.Fill(return_dataset, "q_belmemex_scm_info_on_eam")
            ' The count is taken from the dataset table named in the Fill call above.
            Return return_dataset.Tables("q_belmemex_scm_info_on_eam").Rows.Count
        End If
    End Function
    ''' <summary>
    ''' Returns a count or a filled table of scm_correction_info rows, linked through scm_on_eam and
    ''' eam to eam_on_eac by left joins. With no filters, corrections that lack any of those links
    ''' are still returned, with NULLs in the joined columns.
    ''' </summary>
    Public Function q_belmemex_scm_correction_info(ByVal sql_connection As SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        '****************************************
        'DECLARE LOCAL VARIABLES
        '****************************************
        Dim sql_command As New SqlCommand
        Dim sql_adapter As New SqlDataAdapter
        Dim sql_string As String
        Dim sql_col As String = ""
        Dim x, return_value, count_param As Integer
        Dim count_only, structure_only As Boolean
        count_only = False
        structure_only = False
        '*****************************************
        'SANITIZE INPUT
        '*****************************************
        For x = 0 To UBound(sql_parameters)
            If Convert.ToString(sql_parameters(x, 1)) <> "" Then
                Select Case UCase(RTrim(sql_parameters(x, 0)))
                    Case "COUNT_ONLY"
                        If sql_parameters(x, 1) = 1 Then count_only = True
                    Case "STRUCTURE_ONLY"
                        If sql_parameters(x, 1) = 1 Then structure_only = True
                    Case "EAM_UUID"
                        ' EAM_UUID and EAC_UUID filter the joined eam and eam_on_eac tables. Since
                        ' those tables are left-joined, such a filter keeps only corrections that
                        ' actually have that link.
                        sql_col = sql_col & "eam.uuid= '" & sql_parameters(x, 1).ToString.Replace("'", "''") & "' and "
                    Case "EAC_UUID"
                        sql_col = sql_col & "eam_on_eac.eac_uuid= '" & sql_parameters(x, 1).ToString.Replace("'", "''") & "' and "
                    Case Else
                        ' Any other key is taken as a scm_correction_info column, so filters on
                        ' scm_on_eam columns cannot be expressed here.
                        sql_col = sql_col & "scm_correction_info." & QuoteColumnName(sql_parameters(x, 0)) & " = '" & sql_parameters(x, 1).ToString.Replace("'", "''") & "' and "
                End Select
            End If
        Next

        '******************************************
        'BUILD SELECT
        '******************************************
        If count_only = True Then
            sql_string = "SELECT count(*) "
        Else
            sql_string = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns, "")
        End If
        ' Each left join can multiply rows. A correction whose serial number sits on two
        ' scm_on_eam rows, each with one eam_on_eac row, appears twice, and count(*) reports 2.
        sql_string = sql_string & " from scm_correction_info left join scm_on_eam on scm_correction_info.scm_serial_number=scm_on_eam.scm_serial_number left join eam on eam.UUID=scm_on_eam.eam_UUID left join eam_on_eac on eam.uuid=eam_on_eac.eam_uuid "
        If structure_only Then
            sql_string = sql_string & " where 1=2 "
        Else
            If sql_col <> "" Then sql_string = sql_string & " where " & ClsUtil.removeLastAndORInString(sql_col)
        End If

        If count_only = True Then
            return_value = _clsDBGlobs.GetCountOnly(sql_connection, sql_string, True, count_param)
            Return return_value
        Else
            sql_command.CommandText = sql_string
            sql_command.Connection = sql_connection
            sql_adapter.SelectCommand = sql_command
            sql_adapter.Fill(return_dataset, "q_belmemex_scm_correction_info")
            ' The table lookup uses the same name as the Fill call, so the two must stay in step.
            Return return_dataset.Tables("q_belmemex_scm_correction_info").Rows.Count
        End If
    End Function
    ''' <summary>
    ''' Same pattern over ref_belmemex_scm_global_correction_info alone.
    ''' </summary>
    Public Function q_belmemex_ref_belmemex_scm_global_correction_info(ByVal sql_connection As SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        '****************************************
        'DECLARE LOCAL VARIABLES
        '****************************************
        Dim sql_command As New SqlCommand
        Dim sql_adapter As New SqlDataAdapter
        Dim sql_string As String
        Dim sql_col As String = ""
        ' count_param is passed to GetCountOnly while still 0.
        Dim x, return_value, count_param As Integer
        Dim count_only, structure_only As Boolean
        count_only = False
        structure_only = False
        '*****************************************
        'SANITIZE INPUT
        '*****************************************
        For x = 0 To UBound(sql_parameters)
            If Convert.ToString(sql_parameters(x, 1)) <> "" Then
                Select Case UCase(RTrim(sql_parameters(x, 0)))
                    Case "COUNT_ONLY"
                        If sql_parameters(x, 1) = 1 Then count_only = True
                    Case "STRUCTURE_ONLY"
                        If sql_parameters(x, 1) = 1 Then structure_only = True
                    Case Else
                        ' Key names go through QuoteColumnName after the table prefix. Values are
                        ' only quote-escaped and are always compared as string literals.
                        sql_col = sql_col & "ref_belmemex_scm_global_correction_info." & QuoteColumnName(sql_parameters(x, 0)) & " = '" & sql_parameters(x, 1).ToString.Replace("'", "''") & "' and "
                End Select
            End If
        Next

        '******************************************
        'BUILD SELECT
        '******************************************
        If count_only = True Then
            sql_string = "SELECT count(*) "
        Else
            sql_string = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns, "")
        End If
        ' There is no join, so each returned row is exactly one reference row.
        sql_string = sql_string & " from ref_belmemex_scm_global_correction_info "
        If structure_only Then
            sql_string = sql_string & " where 1=2 "
        Else
            If sql_col <> "" Then sql_string = sql_string & " where " & ClsUtil.removeLastAndORInString(sql_col)
        End If

        If count_only = True Then
            return_value = _clsDBGlobs.GetCountOnly(sql_connection, sql_string, True, count_param)
            Return return_value
        Else
            sql_command.CommandText = sql_string
            sql_command.Connection = sql_connection
            sql_adapter.SelectCommand = sql_command
            sql_adapter.Fill(return_dataset, "q_belmemex_ref_belmemex_scm_global_correction_info")
            Return return_dataset.Tables("q_belmemex_ref_belmemex_scm_global_correction_info").Rows.Count
        End If
    End Function
    ''' <summary>
    ''' Returns a count or a filled table of ref_belmemex_scm_corrections_setup rows, left-joined to
    ''' ref_BelmeMex_ts_nc_type by ts_nc_id.
    ''' </summary>
    Public Function q_belmemex_scm_corrections_setup_config(ByVal sql_connection As SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        '****************************************
        'DECLARE LOCAL VARIABLES
        '****************************************
        Dim sql_command As New SqlCommand
        Dim sql_adapter As New SqlDataAdapter
        Dim sql_string As String
        Dim sql_col As String = ""
        Dim x, return_value, count_param As Integer
        Dim count_only, structure_only As Boolean
        count_only = False
        structure_only = False
        '*****************************************
        'SANITIZE INPUT
        '*****************************************
        For x = 0 To UBound(sql_parameters)
            If Convert.ToString(sql_parameters(x, 1)) <> "" Then
                Select Case UCase(RTrim(sql_parameters(x, 0)))
                    Case "COUNT_ONLY"
                        If sql_parameters(x, 1) = 1 Then count_only = True
                    Case "STRUCTURE_ONLY"
                        If sql_parameters(x, 1) = 1 Then structure_only = True
                    Case Else
                        ' Filters reach setup columns only. ts_nc_type columns can be selected but
                        ' not filtered through this method.
                        sql_col = sql_col & "ref_belmemex_scm_corrections_setup." & QuoteColumnName(sql_parameters(x, 0)) & " = '" & sql_parameters(x, 1).ToString.Replace("'", "''") & "' and "
                End Select
            End If
        Next

        '******************************************
        'BUILD SELECT
        '******************************************
        If count_only = True Then
            sql_string = "SELECT count(*) "
        Else
            sql_string = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns, "")
        End If
        ' A setup row repeats once per matching ref_BelmeMex_ts_nc_type row. When there is no match
        ' it appears once, with NULL in the joined columns.
        sql_string = sql_string & " from ref_belmemex_scm_corrections_setup left join ref_BelmeMex_ts_nc_type on ref_BelmeMex_ts_nc_type.ts_nc_id=ref_belmemex_scm_corrections_setup.ts_nc_id "
        If structure_only Then
            sql_string = sql_string & " where 1=2 "
        Else
            ' With no filters, every setup row, with its joined rows, is returned.
            If sql_col <> "" Then sql_string = sql_string & " where " & ClsUtil.removeLastAndORInString(sql_col)
        End If

        If count_only = True Then
            return_value = _clsDBGlobs.GetCountOnly(sql_connection, sql_string, True, count_param)
            Return return_value
        Else
            sql_command.CommandText = sql_string
            sql_command.Connection = sql_connection
            sql_adapter.SelectCommand = sql_command
            sql_adapter.Fill(return_dataset, "q_belmemex_scm_corrections_setup_config")
            Return return_dataset.Tables("q_belmemex_scm_corrections_setup_config").Rows.Count
        End If
    End Function
    ''' <summary>
    ''' Returns a count or a filled table of ref_belmemex_scm_corrections_setup rows, left-joined to
    ''' ref_BelmeMex_ts_list_values by ts_list_id.
    ''' </summary>
    Public Function q_belmemex_scm_corrections_setup_list_values(ByVal sql_connection As SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        '****************************************
        'DECLARE LOCAL VARIABLES
        '****************************************
        Dim sql_command As New SqlCommand
        Dim sql_adapter As New SqlDataAdapter
        Dim sql_string As String
        Dim sql_col As String = ""
        Dim x, return_value, count_param As Integer
        Dim count_only, structure_only As Boolean
        count_only = False
        structure_only = False
        '*****************************************
        'SANITIZE INPUT
        '*****************************************
        For x = 0 To UBound(sql_parameters)
            If Convert.ToString(sql_parameters(x, 1)) <> "" Then
                Select Case UCase(RTrim(sql_parameters(x, 0)))
                    Case "COUNT_ONLY"
                        If sql_parameters(x, 1) = 1 Then count_only = True
                    Case "STRUCTURE_ONLY"
                        If sql_parameters(x, 1) = 1 Then structure_only = True
                    Case Else
                        ' Filters apply to setup columns only, as in
                        ' q_belmemex_scm_corrections_setup_config. The two methods differ only in
                        ' their join and table name.
                        sql_col = sql_col & "ref_belmemex_scm_corrections_setup." & QuoteColumnName(sql_parameters(x, 0)) & " = '" & sql_parameters(x, 1).ToString.Replace("'", "''") & "' and "
                End Select
            End If
        Next

        '******************************************
        'BUILD SELECT
        '******************************************
        If count_only = True Then
            sql_string = "SELECT count(*) "
        Else
            sql_string = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns, "")
        End If
        ' A setup row repeats once per list value that shares its ts_list_id, so a setup with
        ' three list values adds 3 to the count. A setup with no list values appears once, with
        ' NULL list columns.
        sql_string = sql_string & " from ref_belmemex_scm_corrections_setup left join ref_BelmeMex_ts_list_values on ref_belmemex_scm_corrections_setup.ts_list_id=ref_BelmeMex_ts_list_values.ts_list_id "
        If structure_only Then
            sql_string = sql_string & " where 1=2 "
        Else
            If sql_col <> "" Then sql_string = sql_string & " where " & ClsUtil.removeLastAndORInString(sql_col)
        End If

        If count_only = True Then
            ' As elsewhere in this class, count_param is still 0 when it is passed.
            return_value = _clsDBGlobs.GetCountOnly(sql_connection, sql_string, True, count_param)
            Return return_value
        Else
            sql_command.CommandText = sql_string
            sql_command.Connection = sql_connection
            sql_adapter.SelectCommand = sql_command
            sql_adapter.Fill(return_dataset, "q_belmemex_scm_corrections_setup_list_values")
            ' The table name matches the one in the Fill call above. Changing one without the
            ' other breaks this lookup.
            Return return_dataset.Tables("q_belmemex_scm_corrections_setup_list_values").Rows.Count
        End If
    End Function
End Class
End Namespace

' Builds SELECT statements against the time-series and fault-zone alert tables, runs them to fill
' a caller's DataSet, and returns a row count. Each public query reads a two-column array of
' name/value pairs and skips any pair whose value is empty. Recognised names become control
' settings, and every other name becomes an equality filter ending in "and ". Values pass through
' SqlValue and column names or SQL keywords pass through SqlToken before they are spliced into the
' text. The bucketed-series and ticks queries can also put a BuildSelfAnchorPrefix declaration in
' front; that call must come before the where clause is finalised, because it appends a condition
' to it.
Imports System.Data.SqlClient

Namespace PDL
Public Class clsDBTimeSeriesQrys
    ''' <summary>
    ''' Helper instance that supplies the select-column list for the plain and alerts queries, and
    ''' the count-only path for the alerts query.
    ''' </summary>
    Private _clsDBGlobs As New clsDBGlobals

    Private Function BuildSelfAnchorPrefix(ByVal anchorFilter As String, _
                                           ByVal anchorUnit As String, _
                                           ByVal anchorValue As String, _
                                           ByRef strParams As String) As String

        ' If we have all three anchor arguments, build a prefix that declares the anchor
        ' as the most recent gmt_event based on the "anchor filter" (anchorFilter), and
        ' add an offset to the parameters so that only records at or before anchor date
        ' are included.

        ' No else clause. If the anchor filter args are not all present, strParams remains unchanged.

        Dim prefix As String = ""

        If anchorFilter <> "" And anchorUnit <> "" And anchorValue <> "" Then

            ' For example, unit "day", value "7" and filter "asset_uuid = 'A1' and " add
            ' "gmt_event >= DATEADD(day, -7, @anchor) and " to the where clause, so only that
            ' asset's last seven days up to its newest reading are kept.
            strParams = strParams & "gmt_event >= DATEADD(" & anchorUnit & ", -" & anchorValue & ", @anchor) and "

            ' The anchor filter holds only the uuid conditions, so @anchor is the newest event of
            ' the same series regardless of any date bounds. The "; " ending makes the declaration
            ' a separate statement ahead of the SELECT.
            prefix = "DECLARE @anchor datetime = (SELECT MAX(gmt_event) FROM Time_Series_Data WHERE " & ClsUtil.removeLastAndORInString(anchorFilter) & "); "

        End If

        Return prefix

    End Function

    ' Doubles single quotes so that a value stays inside its SQL string literal
    Private Function SqlValue(ByVal value As Object) As String
        ' Concatenating with "" turns Nothing into an empty string before the replace, so "it's"
        ' becomes "it''s".
        Return CStr("" & value).Replace("'", "''")
    End Function

    ' Keeps only letters, digits, underscores and dots of a value written into SQL without quotes
    Private Function SqlToken(ByVal value As String) As String
        Dim result As String = ""
        If value Is Nothing Then Return result
        For Each ch As Char In value
            ' Every other character is dropped, so "gmt event-1" becomes "gmtevent1" and spaces,
            ' quotes, semicolons and dashes never reach the SQL; Char.IsLetterOrDigit also accepts
            ' non-Latin letters.
            If Char.IsLetterOrDigit(ch) Or ch = "_"c Or ch = "."c Then
                result = result & ch
            End If
        Next
        Return result
    End Function

    ''' <summary>
    ''' Plain filtered select over time_series_data, with optional count-only or structure-only
    ''' modes.
    ''' </summary>
    Public Function q_belmemex_time_series_data(ByVal sql_connection As SqlConnection, _
                                            ByVal sql_parameters(,) As Object, _
                                            ByVal return_columns(,) As Object, _
                                            Optional ByVal return_dataset As DataSet = Nothing) As Integer

        Dim start_record As Integer
        Dim end_record As Integer

        Dim sql_text As String = ""
        Dim where_clause As String = ""
        Dim select_columns As String = ""
        Dim id_only_flag As Boolean = False
        Dim structure_only_flag = False
        Dim sql_command As New SqlCommand

        Dim di As Integer
        Dim data_adapater As New SqlDataAdapter

        'Check for 1st record indicator (get count only)
        For di = 0 To UBound(sql_parameters)
            ' A pair with an empty value is ignored completely, so it sets no flag and adds no
            ' filter.
            If sql_parameters(di, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(di, 0)))
                    Case "COUNT_ONLY"
                        ' The flag turns on only when the value compares equal to 1; any other
                        ' value leaves it off and adds no filter either.
                        If sql_parameters(di, 1) = 1 Then
                            id_only_flag = True
                        End If
                    Case "STRUCTURE_ONLY"
                        If sql_parameters(di, 1) = 1 Then
                            structure_only_flag = True
                        End If
                    Case Else
                        ' Columns are qualified with the table name, so key "asset_uuid" with
                        ' value "A1" adds "time_series_data.asset_uuid = 'A1' and ".
                        where_clause = where_clause & "time_series_data." & SqlToken(CStr(sql_parameters(di, 0))) & " = '" & SqlValue(sql_parameters(di, 1)) & "' and "
                End Select
            End If
        Next

        If id_only_flag = True Then
            select_columns = " count(*) "
        Else
            select_columns = _clsDBGlobs.BuildSelectColumns(return_columns, "")
        End If
        sql_text = "SELECT " & select_columns & " FROM time_series_data "
        If structure_only_flag = True Then
            ' 1 = 2 is never true, so no data rows come back but Fill still creates the table with
            ' its columns; in count mode this yields one row holding 0.
            sql_text = sql_text & " where 1 = 2 "
        Else
            If where_clause <> "" Then
                'Trim the trailing and from where_clause
                sql_text = sql_text + " where " + ClsUtil.removeLastAndORInString(where_clause)
            End If
        End If

        sql_command.CommandText = sql_text
        sql_command.Connection = sql_connection

        data_adapater.SelectCommand = sql_command
        ' end_record is never assigned, so maxRecords is 0, which makes Fill return all rows
        ' starting from record 0.
        data_adapater.Fill(return_dataset, _
                           0, _
                           end_record, _
                           "q_belmemex_time_series_data")
        ' In count mode this is 1, the single row holding the count, not the count itself. Fill
        ' adds to an existing table of the same name, so rows left from an earlier fill are
        ' counted too.
        Return return_dataset.Tables("q_belmemex_time_series_data").Rows.Count
    End Function
    ''' <summary>
    ''' Returns the newest gmt_event matching the filters, using TOP 1 with descending order; the
    ''' result is 0 when nothing matches, otherwise 1.
    ''' </summary>
    Public Function q_belmemex_time_series_last_gmt_event_data(ByVal sql_connection As SqlConnection, _
                                                           ByVal sql_parameters(,) As Object, _
                                                           ByVal return_columns(,) As Object, _
                                                           Optional ByVal return_dataset As DataSet = Nothing) As Integer

        Dim sql_text As String = ""
        Dim where_clause As String = ""
        Dim di As Integer
        Dim end_record As Integer

        Dim sql_command As New SqlCommand
        Dim data_adapater As New SqlDataAdapter

        For di = 0 To UBound(sql_parameters)
            If sql_parameters(di, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(di, 0)))
                    Case Else
                        ' No names are treated as controls here, so every non-empty pair becomes
                        ' an unqualified equality filter.
                        where_clause = where_clause & SqlToken(CStr(sql_parameters(di, 0))) & " = '" & SqlValue(sql_parameters(di, 1)) & "' and "
                End Select
            End If
        Next

        sql_text = "SELECT TOP 1 gmt_event FROM Time_Series_Data "
        If where_clause <> "" Then
            'Trim the trailing and from where_clause
            sql_text = sql_text + " where " + ClsUtil.removeLastAndORInString(where_clause)
        End If

        sql_text = sql_text & " ORDER BY gmt_event DESC"

        sql_command.CommandText = sql_text
        sql_command.Connection = sql_connection

        data_adapater.SelectCommand = sql_command
        data_adapater.Fill(return_dataset, _
                           0, _
                           end_record, _
                           "q_belmemex_time_series_last_gmt_event_data")
        Return return_dataset.Tables("q_belmemex_time_series_last_gmt_event_data").Rows.Count
    End Function
    ''' <summary>
    ''' Same as the last-event query, but ascending order makes TOP 1 the earliest matching
    ''' gmt_event.
    ''' </summary>
    Public Function q_belmemex_time_series_first_gmt_event_data(ByVal sql_connection As SqlConnection, _
                                                           ByVal sql_parameters(,) As Object, _
                                                           ByVal return_columns(,) As Object, _
                                                           Optional ByVal return_dataset As DataSet = Nothing) As Integer

        Dim sql_text As String = ""
        Dim where_clause As String = ""
        Dim di As Integer
        Dim end_record As Integer

        Dim sql_command As New SqlCommand
        Dim data_adapater As New SqlDataAdapter

        For di = 0 To UBound(sql_parameters)
            If sql_parameters(di, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(di, 0)))
                    Case Else
                        where_clause = where_clause & SqlToken(CStr(sql_parameters(di, 0))) & " = '" & SqlValue(sql_parameters(di, 1)) & "' and "
                End Select
            End If
        Next

        sql_text = "SELECT TOP 1 gmt_event FROM Time_Series_Data "
        If where_clause <> "" Then
            'Trim the trailing and from where_clause
            sql_text = sql_text + " where " + ClsUtil.removeLastAndORInString(where_clause)
        End If

        sql_text = sql_text & " ORDER BY gmt_event ASC"

        sql_command.CommandText = sql_text
        sql_command.Connection = sql_connection

        data_adapater.SelectCommand = sql_command
        data_adapater.Fill(return_dataset, _
                           0, _
                           end_record, _
                           "q_belmemex_time_series_first_gmt_event_data")
        Return return_dataset.Tables("q_belmemex_time_series_first_gmt_event_data").Rows.Count
    End Function
    ''' <summary>
    ''' Groups readings into fixed-width time buckets in local time and returns one aggregated value
    ''' per bucket, rounded to two decimals.
    ''' </summary>
    Public Function q_belmemex_time_series_data_series(ByVal sql_connection As SqlConnection, _
                                                   ByVal sql_parameters(,) As Object, _
                                                   ByVal return_columns(,) As Object, _
                                                   Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim end_record As Integer
        Dim sql_text As String = ""
        Dim where_clause As String = ""
        Dim di As Integer
        Dim id_only_flag As Boolean
        Dim sql_command As New SqlCommand
        Dim data_adapater As New SqlDataAdapter
        Dim time_unit As String = ""
        Dim time_value As String = ""
        Dim var_timezone_hour_offset As Double = 0
        Dim var_timezone_minute_offset = 0
        ' AGGREGATE_FUNCTION replaces the default avg with any token, and that token is spliced in
        ' as the function name.
        Dim aggregate_function As String = "avg"
        ' The date that bucket counts are added back onto; "0" is SQL Server's day zero,
        ' 1900-01-01.
        Dim interval_offset As String = "0"
        'Milliseconds, Second, Minute, Hour, Day, Week, Month, Quarter, Year

        Dim anchorFilter As String = ""

        Dim anchorUnit As String = ""
        Dim anchorValue As String = ""

        For di = 0 To UBound(sql_parameters)
            If sql_parameters(di, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(di, 0)))
                    Case "COUNT_ONLY"
                        If sql_parameters(di, 1) = 1 Then
                            id_only_flag = True
                        End If
                    Case "LAST_GMT_EVENT"
                        ' Here LAST_GMT_EVENT is an exclusive bound, while the ticks query treats
                        ' it as inclusive.
                        where_clause = where_clause & "gmt_event < '" & SqlValue(sql_parameters(di, 1)) & "' and "
                    Case "START_GMT_EVENT"
                        where_clause = where_clause & "gmt_event >= '" & SqlValue(sql_parameters(di, 1)) & "' and "
                    Case "INTERVAL_TYPE"
                        time_unit = SqlToken(CStr(sql_parameters(di, 1)))
                        ' Week in any letter case gets the -1
                        ' base. Day -1 is the Sunday before 1900-01-01, so week buckets start on
                        ' Sundays.
                        If LCase(time_unit) = "week" Then
                            interval_offset = "-1"
                        End If
                    Case "INTERVAL_VALUE"
                        time_value = SqlToken(CStr(sql_parameters(di, 1)))
                    Case "TIMEZONE_OFFSET_IN_HOURS"
                        ' Val reads the leading number, so "5.5" gives 5.5 and text that is not
                        ' numeric gives 0.
                        var_timezone_hour_offset = Val(sql_parameters(di, 1))
                    Case "TIMEZONE_OFFSET_IN_MINUTES"
                        ' Str puts a leading space before non-negative numbers, and Trim removes
                        ' it.
                        var_timezone_minute_offset = Trim(Str(Val(sql_parameters(di, 1))))
                    Case "AGGREGATE_FUNCTION"
                        aggregate_function = SqlToken(CStr(sql_parameters(di, 1)))
                    Case "ANCHOR_UNIT"
                        anchorUnit = SqlToken(CStr(sql_parameters(di, 1)))
                    Case "ANCHOR_VALUE"
                        anchorValue = SqlToken(CStr(sql_parameters(di, 1)))
                    Case "SEGMENT_UUID", "ASSET_UUID", "ASSET_MEAS_LOC_UUID"
                        ' These three keys go into both the where clause and the anchor filter, so
                        ' the anchor comes from the same series being queried.
                        Dim this_condition As String = SqlToken(CStr(sql_parameters(di, 0))) & " = '" & SqlValue(sql_parameters(di, 1)) & "' and "

                        where_clause = where_clause & this_condition
                        anchorFilter = anchorFilter & this_condition
                    Case Else
                        where_clause = where_clause & SqlToken(CStr(sql_parameters(di, 0))) & " = '" & SqlValue(sql_parameters(di, 1)) & "' and "
                End Select
            End If
        Next

        ' Two passes. First pass adds self-anchor declaration if necessary
        ' Second pass adds where clause and predicate standard SQL.

        Dim strAnchorPrefix As String = BuildSelfAnchorPrefix(anchorFilter, anchorUnit, anchorValue, where_clause)

        ' " where " is added only when some condition exists. This happens after the anchor step,
        ' so the anchor's window condition is included.
        If where_clause <> "" Then
            'Trim the trailing and from where_clause
            where_clause = " where " + ClsUtil.removeLastAndORInString(where_clause)
        End If

        'Set time interval
        Dim event_time As String = "dateadd(minute, " & Trim(Str(Val(var_timezone_minute_offset) + var_timezone_hour_offset * 60)) & ", gmt_event)"
        ' event_time shifts gmt_event by the total offset in minutes; hours 5.5 and minutes 0 give
        ' dateadd(minute, 330, gmt_event), so buckets follow local time.
        Dim interval_base As String = "0"
        Select Case LCase(time_unit)
            ' The offset is set to the same midnight, so bucket counts are added back onto that
            ' day's start instead of day zero.
            Case "second", "ss", "s", "millisecond", "ms"
                ' Counting from the start of the day keeps datediff within int
                interval_base = "dateadd(day, datediff(day, 0, " & event_time & "), 0)"
                interval_offset = interval_base
        End Select
        ' datediff counts whole units from the base, integer division by time_value then
        ' multiplication floors that count, and dateadd turns it back into a date. For unit
        ' "minute", value "15" and an event at 10:37, the count floors to a multiple of 15 and the
        ' bucket is 10:30. For unit "second", value "5" and an event at 10:00:07, 36007 becomes
        ' 36005, which gives 10:00:05.
        Dim time_interval As String = "dateadd(" & time_unit & ", datediff(" & time_unit & "," & interval_base & "," & event_time & ") / " & time_value & " * " & time_value & ", " & interval_offset & ") "

        ' The full interval expression is repeated in GROUP BY because SQL Server cannot group by
        ' a select alias. The trailing space in time_interval keeps it apart from ORDER BY.
        sql_text = strAnchorPrefix & "SELECT " & time_interval & " interval, ROUND(" & aggregate_function & "(data_value), 2) value FROM Time_Series_Data " & where_clause & "GROUP BY " & time_interval & "ORDER BY interval ASC"

        sql_command.CommandText = sql_text
        sql_command.Connection = sql_connection

        data_adapater.SelectCommand = sql_command
        data_adapater.Fill(return_dataset, _
                           0, _
                           end_record, _
                           "q_belmemex_time_series_data")
        ' The table name matches the plain query's, so the same fill-append counting applies.
        Return return_dataset.Tables("q_belmemex_time_series_data").Rows.Count
    End Function
    ''' <summary>
    ''' Returns raw readings with no grouping, each timestamp shifted into local time, filtered by
    ''' up to four date bounds and an optional anchor window.
    ''' </summary>
    Public Function q_belmemex_time_series_data_ticks(ByVal sql_connection As SqlConnection, _
                                                               ByVal sql_parameters(,) As Object, _
                                                               ByVal return_columns(,) As Object, _
                                                               Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim end_record As Integer
        Dim sql_text As String = ""
        Dim where_clause As String = ""
        Dim di As Integer
        Dim id_only_flag As Boolean
        Dim sql_command As New SqlCommand
        Dim data_adapater As New SqlDataAdapter
        Dim anchorFilter As String = ""

        Dim anchorUnit As String = ""
        Dim anchorValue As String = ""

        Dim timezone_minute_offset As String = "0"

        For di = 0 To UBound(sql_parameters)
            If sql_parameters(di, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(di, 0)))
                    Case "COUNT_ONLY"
                        If sql_parameters(di, 1) = 1 Then
                            id_only_flag = True
                        End If
                    Case "LESS_THAN_GMT_EVENT"
                        where_clause = where_clause & "gmt_event < '" & SqlValue(sql_parameters(di, 1)) & "' and "
                    Case "LAST_GMT_EVENT"
                        where_clause = where_clause & "gmt_event <= '" & SqlValue(sql_parameters(di, 1)) & "' and "
                    Case "START_GMT_EVENT"
                        where_clause = where_clause & "gmt_event >= '" & SqlValue(sql_parameters(di, 1)) & "' and "
                    Case "GREATER_THAN_GMT_EVENT"
                        where_clause = where_clause & "gmt_event > '" & SqlValue(sql_parameters(di, 1)) & "' and "
                    Case "TIMEZONE_OFFSET_IN_MINUTES"
                        ' The offset affects only the returned interval column; every date filter
                        ' still compares against the stored gmt_event.
                        timezone_minute_offset = Trim(Str(Val(sql_parameters(di, 1))))
                    Case "ANCHOR_UNIT"
                        anchorUnit = SqlToken(CStr(sql_parameters(di, 1)))
                    Case "ANCHOR_VALUE"
                        anchorValue = SqlToken(CStr(sql_parameters(di, 1)))
                    Case "SEGMENT_UUID", "ASSET_UUID", "ASSET_MEAS_LOC_UUID"
                        Dim this_condition As String = SqlToken(CStr(sql_parameters(di, 0))) & " = '" & SqlValue(sql_parameters(di, 1)) & "' and "

                        where_clause = where_clause & this_condition
                        anchorFilter = anchorFilter & this_condition

                    Case Else
                        where_clause = where_clause & SqlToken(CStr(sql_parameters(di, 0))) & " = '" & SqlValue(sql_parameters(di, 1)) & "' and "
                End Select

            End If
        Next

        ' Two passes. First pass adds self-anchor declaration if necessary
        ' Second pass adds where clause and predicate standard SQL.

        Dim strAnchorPrefix As String = BuildSelfAnchorPrefix(anchorFilter, anchorUnit, anchorValue, where_clause)

        If where_clause <> "" Then
            'Trim the trailing and from where_clause
            where_clause = " where " + ClsUtil.removeLastAndORInString(where_clause)
        End If

        ' ORDER BY may use the alias interval, unlike GROUP BY.
        sql_text = strAnchorPrefix & "SELECT dateadd(minute, " & timezone_minute_offset & ", gmt_event) as interval, data_value as Value FROM Time_Series_Data " & where_clause & " ORDER BY interval ASC"

        sql_command.CommandText = sql_text
        sql_command.Connection = sql_connection

        data_adapater.SelectCommand = sql_command
        data_adapater.Fill(return_dataset, _
                           0, _
                           end_record, _
                           "q_belmemex_time_series_data")
        Return return_dataset.Tables("q_belmemex_time_series_data").Rows.Count
    End Function


    ''' <summary>
    ''' Selects fault-zone alerts ordered by event time, with count-only, structure-only and
    ''' first-result modes.
    ''' </summary>
    Public Function q_faultzone_alerts(ByVal sql_connection As SqlConnection, _
                                      ByVal sql_parameters(,) As Object, _
                                      ByVal return_columns(,) As Object, _
                                      Optional ByVal return_dataset As DataSet = Nothing) As Integer

        Dim start_record As Integer
        Dim end_record As Integer
        Dim di As Integer
        Dim sql_command As New SqlCommand

        Dim sql_text As String = ""
        Dim where_clause As String = ""
        Dim select_columns As String = ""
        Dim id_only_flag As Boolean = False
        Dim structure_only_flag As Boolean = False


        Dim data_adapater As New SqlDataAdapter
        Dim toptext As String = ""
        'Check for 1st record indicator (get count only)
        For di = 0 To UBound(sql_parameters)
            If sql_parameters(di, 1) <> "" Then
                Select Case UCase(RTrim(sql_parameters(di, 0)))
                    Case "COUNT_ONLY"
                        If sql_parameters(di, 1) = 1 Then
                            id_only_flag = True
                        End If
                    Case "STRUCTURE_ONLY"
                        If sql_parameters(di, 1) = 1 Then
                            structure_only_flag = True
                        End If
                    ' Combined with the ascending order added later, top 1 returns the earliest
                    ' matching alert.
                    Case "GET_TOP_RESULT"
                        If sql_parameters(di, 1) = 1 Then
                            'Set the top clause to 1
                            toptext = " top 1 "
                        End If
                    Case "GMT_EVENT"
                        ' A Date value is used as it is; anything else is parsed from its text by
                        ' Convert.ToDateTime under the current culture.
                        Dim givendate As Date = If(TypeOf sql_parameters(di, 1) Is Date, CDate(sql_parameters(di, 1)), Convert.ToDateTime(sql_parameters(di, 1).ToString))
                        ' The invariant culture and fixed pattern produce year-month-day, a
                        ' literal T, then the time with three-digit milliseconds, so the literal
                        ' does not depend on either side's regional settings.
                        where_clause = where_clause & "faultzone_alerts.gmt_event = '" & givendate.ToString("yyyy-MM-dd'T'HH:mm:ss.fff", System.Globalization.CultureInfo.InvariantCulture) & "' and "

                    Case Else
                        where_clause = where_clause & "faultzone_alerts." & SqlToken(CStr(sql_parameters(di, 0))) & " = '" & SqlValue(sql_parameters(di, 1)) & "' and "
                End Select
            End If
        Next
        Dim sqlMainText As String = ""
        If id_only_flag = True Then
            sqlMainText = "Select count(*) "
        Else
            sqlMainText = "Select " + toptext + " " & _clsDBGlobs.BuildSelectColumns(return_columns, "")
        End If

        sql_text = sqlMainText + " from faultzone_alerts "
        'If this is a structure only request - just return the table and column names
        If structure_only_flag = True Then
            sql_text = sql_text & " where 1=2 "
        Else
            If where_clause <> "" Then
                'Trim the trailing and from where_clause
                sql_text = sql_text + " where " + ClsUtil.removeLastAndORInString(where_clause)
            End If
        End If
        'Add the order by clause
        If id_only_flag = False Then
            ' ORDER BY is left out of the count query, since SQL Server rejects ordering by a
            ' non-aggregated column alongside count(*).
            sql_text = sql_text & " ORDER BY gmt_event ASC"
        End If

        If id_only_flag = True Then

            ' Count mode skips the DataSet entirely and returns GetCountOnly's result directly.
            Return _clsDBGlobs.GetCountOnly(sql_connection, sql_text, False, 0L)
        Else
            sql_command.CommandText = sql_text

            sql_command.Connection = sql_connection

            data_adapater.SelectCommand = sql_command
            ' This overload has no record limit, so every matching row is loaded into the named
            ' table.
            data_adapater.Fill(return_dataset, "q_faultzone_alerts")
            Return return_dataset.Tables("q_faultzone_alerts").Rows.Count
        End If


    End Function

End Class
End Namespace

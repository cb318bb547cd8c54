' Turns loosely typed request parameters into the key arrays expected by the database query
' helpers and returns each helper's results as a DataSet. Each public or private entry point gets
' a connection from General.initializeConnection, loads a named query entry from the level 2 XML
' into sKeyValueArray where needed, and hands both to one or more helpers that fill a DataSet. The
' time series method does most of the work: it reads parameters by name, derives a start and end
' timestamp or a relative anchor, and then calls either a ticks query or an aggregated series
' query. The event summary merges three query results into one DataSet. Failures are rethrown with
' Source set, and the time series methods also wrap them.
Imports belmemex.common
Imports System.Data.SqlClient
Imports belmemex.util

Namespace PDL
Partial Public Class clsPDSProcess
#Region "Constants"
    Private Class TableStruct
        Public tablename As String
        Public numberOfKey As String = "0"
        Public dynamicKeyPosition As String = "-1"
        Public startPositionOfKey As String = "-1"
    End Class
#End Region

#Region "Time Series Data Requests"

    ''' <summary>
    ''' Returns time series data based on aggregations across date ranges on an aggregation basis.  Filters included.
    ''' </summary>
    ''' <param name="connection_string">db connectin string</param>
    ''' <param name="incoming_params">Params received (include record name not term)</param>
    ''' <param name="level_2_qry_xml">Level 2 query XML</param>
    ''' <param name="row_count">Row count - returned as param</param>
    ''' <returns>DataSet</returns>
    Public Function getTimeSeriesDataBySeries(ByVal connection_string As String, ByVal incoming_params As Object(,),
                                             ByVal level_2_qry_xml As Xml.XmlDocument,
                                             ByRef row_count As String) As DataSet

        'get time series values filtered by db 'qc'ed' flag, order by from low to high dates
        Dim dsReturn As New DataSet
        ' Filled from the "q_belmemex_time_series_data" entry of the level 2 XML and passed
        ' unchanged to whichever query helper runs.
        Dim sKeyValueArray As Object(,) = Nothing
        Dim cn As New SqlConnection
        ' End and start of the absolute window. When no rule below assigns them they keep the
        ' default Date value.
        Dim dtLastGMTTimestamp As Date
        Dim dtStartGMTTimestamp As Date
        Dim start_gmt_event As String = ""
        Dim last_gmt_event As String = ""
        Dim start_gmt_event_date As Date
        Dim time_period_unit As Integer
        Dim time_period_value As Integer
        Dim interval_value As Integer
        Dim interval_type As String = ""
        Dim timezone_offset_in_hours As Integer = 0
        Dim timezone_offset_in_minutes As Integer = 0
        ' These three flags default to true, false and true. The parameter loop can only flip each
        ' one away from its default.
        Dim use_last_gmt_event As Boolean = True
        Dim use_greater_than_gmt_event_condition As Boolean = False
        Dim use_less_than_gmt_event_condition As Boolean = True
        ' Sent only to the series query; the ticks query gets no aggregate row.
        Dim aggregate_function As String = "avg" 'default

        Dim asset_meas_loc_uuid As String = ""
        Dim segment_uuid As String = ""
        Dim asset_uuid As String = ""
        Dim belmemex_mloc_type_id As String = ""
        Dim belmemex_as_sect_id As String = ""
        Dim test_type_id As String = ""
        ' Each row holds a key name in column 0 and a value in column 1, with "200" in column 2 on
        ' every row. Because the array is String, Date and Integer values are converted to text
        ' when assigned.
        Dim special_keyValuePair(,) As String

        'single time filter params
        Dim use_single_time_frame As Boolean = False
        ' Used only when neither LAST_GMT_EVENT nor START_GMT_EVENT was supplied. They become the
        ' anchor_unit and anchor_value rows.
        Dim single_time_filter_unit As String = ""
        Dim single_time_filter_value As Integer = 0
        Dim parameter_name As String

        ' Any failure in this block, including bad casts or date parses, surfaces as the wrapped
        ' exception built in the Catch.
        Try
            cn = General.initializeConnection(connection_string)

            '------------------------------------------------------------------------------------
            ' Get level 3 query XML.
            '------------------------------------------------------------------------------------

            General.getQueryInfoFromXML("q_belmemex_time_series_data", level_2_qry_xml, sKeyValueArray)

            'loop through incoming params to query
            'placing values into param logic

            For iCount = 0 To UBound(incoming_params, 1)
                ' Entries with an empty value are skipped, so a blank parameter leaves its
                ' variable at the default set above.
                If incoming_params(iCount, 1) <> "" Then
                    ' Names are upper-cased and only right-trimmed, so "asset_uuid  " matches but
                    ' a leading space does not. Unknown names are ignored, and a repeated name
                    ' keeps the last value.
                    parameter_name = UCase(RTrim(incoming_params(iCount, 0)))

                    Select Case parameter_name
                        Case "ASSET_MEAS_LOC_UUID"
                            asset_meas_loc_uuid = incoming_params(iCount, 1)
                        Case "ASSET_UUID"
                            asset_uuid = incoming_params(iCount, 1)
                        Case "BELMEMEX_MLOC_TYPE_ID"
                            belmemex_mloc_type_id = incoming_params(iCount, 1)
                        Case "BELMEMEX_AS_SECT_ID"
                            belmemex_as_sect_id = incoming_params(iCount, 1)
                        Case "TEST_TYPE_ID"
                            test_type_id = incoming_params(iCount, 1)
                        Case "SEGMENT_UUID"
                            segment_uuid = incoming_params(iCount, 1)
                        Case "LAST_GMT_EVENT"
                            last_gmt_event = incoming_params(iCount, 1)
                        Case "START_GMT_EVENT"
                            start_gmt_event = incoming_params(iCount, 1)
                        Case "FUNCTION_INTERFACE"
                            ' The value is converted implicitly to Integer, so non-numeric text
                            ' throws. Judging by the Select cases below, the unit codes are 0 day,
                            ' 1 week, 2 hour, 3 and 4 minute.
                            time_period_unit = incoming_params(iCount, 1)
                        Case "FUNCTION_INTERFACE_VAL"
                            time_period_value = incoming_params(iCount, 1)
                        Case "INTERVAL_TYPE"
                            interval_type = incoming_params(iCount, 1)
                        Case "INTERVAL_VALUE"
                            interval_value = incoming_params(iCount, 1)
                        Case "TIMEZONE_OFFSET_IN_HOURS"
                            timezone_offset_in_hours = incoming_params(iCount, 1)
                        Case "TIMEZONE_OFFSET_IN_MINUTES"
                            timezone_offset_in_minutes = incoming_params(iCount, 1)
                        Case "USE_LAST_GMT_EVENT"
                            ' Only the exact string "0" turns this off; any other value leaves it
                            ' true.
                            If incoming_params(iCount, 1) = "0" Then use_last_gmt_event = False
                        Case "USE_GREATER_THAN_GMT_EVENT_CONDITION"
                            ' Only the exact string "1" turns this on.
                            If incoming_params(iCount, 1) = "1" Then use_greater_than_gmt_event_condition = True
                        Case "USE_LESS_THAN_GMT_EVENT_CONDITION"
                            If incoming_params(iCount, 1) = "0" Then use_less_than_gmt_event_condition = False
                        Case "AGGREGATE_FUNCTION"
                            ' Codes other than "0", "1" and "2" leave the aggregate at "avg".
                            Select Case incoming_params(iCount, 1)
                                Case "0"
                                    aggregate_function = "avg"
                                Case "1"
                                    aggregate_function = "min"
                                Case "2"
                                    aggregate_function = "max"
                            End Select
                    End Select
                End If
            Next

            '------------------------------------------------------------------------------------
            ' Set time from Params
            '------------------------------------------------------------------------------------
            If last_gmt_event <> "" Then
                ' Date.Parse follows the current culture, and an unparsable string throws.
                dtLastGMTTimestamp = Date.Parse(last_gmt_event)

                If start_gmt_event <> "" Then
                    dtStartGMTTimestamp = Date.Parse(start_gmt_event)
                Else
                    ' With an end but no start, the window is measured backward from the end. For
                    ' example, unit 1 with value 2 puts the start 14 days earlier. A unit outside
                    ' 0 to 4 leaves the start at its default.
                    Select Case time_period_unit
                        Case 2
                            dtStartGMTTimestamp = (dtLastGMTTimestamp).AddHours(time_period_value * -1)
                        Case 0
                            dtStartGMTTimestamp = (dtLastGMTTimestamp).AddDays(time_period_value * -1)
                        Case 1
                            dtStartGMTTimestamp = (dtLastGMTTimestamp).AddDays(time_period_value * 7 * -1)
                        Case 3 'year

                            dtStartGMTTimestamp = (dtLastGMTTimestamp).AddHours(time_period_value * -1)
                        Case 4 'minute

                            dtStartGMTTimestamp = (dtLastGMTTimestamp).AddMinutes(time_period_value * -1)
                    End Select
                End If
            Else
                'single_time_frame
                If start_gmt_event = "" Then
                    ' With neither timestamp given, no absolute window is built. The period is
                    ' instead sent as a relative anchor, and rows 1 and 2 are blanked later.
                    use_single_time_frame = True

                    'see how long ago we needed to start
                    Select Case time_period_unit
                        Case 0 'day
                            single_time_filter_unit = "day"
                            single_time_filter_value = time_period_value
                        Case 1 'week
                            single_time_filter_unit = "day"
                            ' Weeks become days. For example, unit 1 with value 2 gives anchor
                            ' "day" and 14.
                            single_time_filter_value = time_period_value * 7
                        Case 2 'hour
                            single_time_filter_unit = "hour"
                            single_time_filter_value = time_period_value
                        Case 3 'year
                            single_time_filter_unit = "hour"
                            single_time_filter_value = time_period_value
                        Case 4 'min
                            single_time_filter_unit = "minute"
                            single_time_filter_value = time_period_value
                    End Select

                Else
                    ' With a start but no end, the window runs forward from the given start.
                    start_gmt_event_date = Date.Parse(start_gmt_event)
                    Select Case time_period_unit
                        Case 2

                            ' For hours the given start is used unshifted. For example, value 6
                            ' makes the end six hours after the start.
                            dtStartGMTTimestamp = start_gmt_event_date
                            dtLastGMTTimestamp = dtStartGMTTimestamp.AddHours(time_period_value)
                        Case Else
                            ' Otherwise the start is first moved forward by interval_value units
                            ' of interval_type, matched case-insensitively. An unrecognised type
                            ' leaves the start at the default Date.
                            Select Case interval_type.ToLower
                                Case "week"
                                    ' A "week" interval moves the start by interval_value weeks.
                                    dtStartGMTTimestamp = start_gmt_event_date.AddDays(interval_value * 7)
                                Case "day"
                                    dtStartGMTTimestamp = start_gmt_event_date.AddDays(interval_value)
                                Case "hour"
                                    dtStartGMTTimestamp = start_gmt_event_date.AddHours(interval_value)
                                Case "minute"
                                    dtStartGMTTimestamp = start_gmt_event_date.AddMinutes(interval_value)
                            End Select

                            ' The end is then measured from the shifted start. For example,
                            ' interval "day" 3 with unit 0 and value 7 gives a start 3 days and an
                            ' end 10 days after START_GMT_EVENT.
                            Select Case time_period_unit
                                Case 0
                                    dtLastGMTTimestamp = dtStartGMTTimestamp.AddDays(time_period_value)
                                Case 1
                                    dtLastGMTTimestamp = dtStartGMTTimestamp.AddDays(time_period_value * 7)
                                Case 3
                                    dtLastGMTTimestamp = (dtStartGMTTimestamp).AddHours(time_period_value)

                                Case 4
                                    dtLastGMTTimestamp = (dtStartGMTTimestamp).AddMinutes(time_period_value)
                            End Select

                    End Select

                End If
            End If

            ' +++ Call a different query based on the time period unit.
            dsReturn = New DataSet
            ' Unit 2 uses the ticks query with nine rows and no interval or aggregate rows. Every
            ' other unit uses the series query with twelve rows. The helpers receive the rows in
            ' the order filled here.
            If time_period_unit = 2 Then

                ' return all query values
                ReDim special_keyValuePair(8, 2)

                special_keyValuePair(0, 0) = "asset_meas_loc_uuid"
                special_keyValuePair(0, 1) = asset_meas_loc_uuid

                ' Row 0 ends up keyed by asset_uuid when one was supplied, and by segment_uuid
                ' otherwise.
                If asset_uuid = "" Then
                    special_keyValuePair(0, 0) = "segment_uuid"
                    special_keyValuePair(0, 1) = segment_uuid
                Else
                    special_keyValuePair(0, 0) = "asset_uuid"
                    special_keyValuePair(0, 1) = asset_uuid
                End If
                special_keyValuePair(0, 2) = "200"

                ' Only the ticks query can rename the end row to less_than_gmt_event; the series
                ' query always uses last_gmt_event.
                If use_less_than_gmt_event_condition = True Then
                    special_keyValuePair(1, 0) = "less_than_gmt_event"
                Else
                    special_keyValuePair(1, 0) = "last_gmt_event"
                End If

                ' When the end timestamp is turned off, the key name is still sent, but with an
                ' empty value.
                If use_last_gmt_event = True Then
                    special_keyValuePair(1, 1) = dtLastGMTTimestamp
                Else
                    special_keyValuePair(1, 1) = ""
                End If
                special_keyValuePair(1, 2) = "200"

                ' The start row's key name selects between greater_than_gmt_event and
                ' start_gmt_event, while the value is the same timestamp either way.
                If use_greater_than_gmt_event_condition = True Then
                    special_keyValuePair(2, 0) = "greater_than_gmt_event"
                Else
                    special_keyValuePair(2, 0) = "start_gmt_event"
                End If
                special_keyValuePair(2, 1) = dtStartGMTTimestamp
                special_keyValuePair(2, 2) = "200"

                special_keyValuePair(3, 0) = "belmemex_mloc_type_id"
                special_keyValuePair(3, 1) = belmemex_mloc_type_id
                special_keyValuePair(3, 2) = "200"

                special_keyValuePair(4, 0) = "belmemex_as_sect_id"
                special_keyValuePair(4, 1) = belmemex_as_sect_id
                special_keyValuePair(4, 2) = "200"

                special_keyValuePair(5, 0) = "test_type_id"
                special_keyValuePair(5, 1) = test_type_id
                special_keyValuePair(5, 2) = "200"

                ' This must run after rows 1 and 2 are set. In single-frame mode it blanks their
                ' values so that only the anchor rows describe the time range.
                If use_single_time_frame Then
                    special_keyValuePair(1, 1) = ""
                    special_keyValuePair(2, 1) = ""
                End If

                special_keyValuePair(6, 0) = "anchor_unit"
                ' The anchor rows are always present but hold empty strings unless single-frame
                ' mode is active.
                special_keyValuePair(6, 1) = If(use_single_time_frame, single_time_filter_unit, "")
                special_keyValuePair(6, 2) = "200"

                special_keyValuePair(7, 0) = "anchor_value"
                special_keyValuePair(7, 1) = If(use_single_time_frame, single_time_filter_value.ToString, "")
                special_keyValuePair(7, 2) = "200"

                special_keyValuePair(8, 0) = "timezone_offset_in_minutes"
                ' Only the minutes offset is sent; the Integer becomes its string form.
                special_keyValuePair(8, 1) = timezone_offset_in_minutes
                special_keyValuePair(8, 2) = "200"

                ' The helper fills dsReturn using the connection, the rows built above and the XML
                ' query entry.
                _clsDBTimeSeriesQrys.q_belmemex_time_series_data_ticks(cn, special_keyValuePair, sKeyValueArray, dsReturn)

            Else


                ' return all query values
                ReDim special_keyValuePair(11, 2)

                special_keyValuePair(0, 0) = "asset_meas_loc_uuid"
                special_keyValuePair(0, 1) = asset_meas_loc_uuid

                If asset_uuid = "" Then
                    special_keyValuePair(0, 0) = "segment_uuid"
                    special_keyValuePair(0, 1) = segment_uuid
                Else
                    special_keyValuePair(0, 0) = "asset_uuid"
                    special_keyValuePair(0, 1) = asset_uuid
                End If
                special_keyValuePair(0, 2) = "200"

                ' Unlike the ticks branch, this key name is fixed regardless of
                ' use_less_than_gmt_event_condition.
                special_keyValuePair(1, 0) = "last_gmt_event"
                If use_last_gmt_event = True Then
                    special_keyValuePair(1, 1) = dtLastGMTTimestamp
                Else
                    special_keyValuePair(1, 1) = ""
                End If
                special_keyValuePair(1, 2) = "200"

                If use_greater_than_gmt_event_condition = True Then
                    special_keyValuePair(2, 0) = "greater_than_gmt_event"
                Else
                    special_keyValuePair(2, 0) = "start_gmt_event"
                End If
                special_keyValuePair(2, 1) = dtStartGMTTimestamp
                special_keyValuePair(2, 2) = "200"

                ' Interval type and value are sent as given, even when they were also used above
                ' to shift the start.
                special_keyValuePair(3, 0) = "interval_type"
                special_keyValuePair(3, 1) = interval_type
                special_keyValuePair(3, 2) = "200"

                special_keyValuePair(4, 0) = "interval_value"
                special_keyValuePair(4, 1) = interval_value
                special_keyValuePair(4, 2) = "200"

                special_keyValuePair(5, 0) = "timezone_offset_in_minutes"
                special_keyValuePair(5, 1) = timezone_offset_in_minutes
                special_keyValuePair(5, 2) = "200"

                special_keyValuePair(6, 0) = "aggregate_function"
                special_keyValuePair(6, 1) = aggregate_function
                special_keyValuePair(6, 2) = "200"

                special_keyValuePair(7, 0) = "belmemex_mloc_type_id"
                special_keyValuePair(7, 1) = belmemex_mloc_type_id
                special_keyValuePair(7, 2) = "200"

                special_keyValuePair(8, 0) = "belmemex_as_sect_id"
                special_keyValuePair(8, 1) = belmemex_as_sect_id
                special_keyValuePair(8, 2) = "200"

                special_keyValuePair(9, 0) = "test_type_id"
                special_keyValuePair(9, 1) = test_type_id
                special_keyValuePair(9, 2) = "200"

                ' Same rule as in the ticks branch: in single-frame mode rows 1 and 2 are blanked
                ' after being filled, leaving only the anchor rows.
                If use_single_time_frame Then
                    special_keyValuePair(1, 1) = ""
                    special_keyValuePair(2, 1) = ""
                End If

                special_keyValuePair(10, 0) = "anchor_unit"
                special_keyValuePair(10, 1) = If(use_single_time_frame, single_time_filter_unit, "")
                special_keyValuePair(10, 2) = "200"

                special_keyValuePair(11, 0) = "anchor_value"
                special_keyValuePair(11, 1) = If(use_single_time_frame, single_time_filter_value.ToString, "")
                special_keyValuePair(11, 2) = "200"

                ' The aggregated series helper receives the same connection and XML entry as the
                ' ticks helper, but a twelve-row array.
                _clsDBTimeSeriesQrys.q_belmemex_time_series_data_series(cn, special_keyValuePair, sKeyValueArray, dsReturn)
            End If
                    ' Returned as filled by whichever helper ran.
                    Return dsReturn

        Catch ex As Exception
            ' The original exception is kept as InnerException, and Source names this method for
            ' callers.
            Dim ex2 As New Exception("Error getting getTimeSeriesDataBySeries", ex)
            ex2.Source = "PDS::getTimeSeriesDataBySeries"
            Throw ex2

        End Try

    End Function

    ''' <summary>
    ''' Gets the last GMT Event
    ''' </summary>
    ''' <param name="connection_string"></param>
    ''' <param name="incoming_params"></param>
    ''' <param name="level_2_qry_xml"></param>
    ''' <param name="row_count"></param>
    ''' <returns></returns>
    Public Function getTimeSeriesLastGMTEvent(ByVal connection_string As String, ByVal incoming_params As Object(,),
                                             ByVal level_2_qry_xml As Xml.XmlDocument,
                                             ByRef row_count As String) As DataSet

        'get time series values filtered by db 'qc'ed' flag, order by from low to high dates
        Dim dsReturn As New DataSet
        ' Filled from the same XML entry used by the time series method before it is handed to the
        ' last-event helper.
        Dim sKeyValueArray As Object(,) = Nothing
        Dim cn As New SqlConnection

        Try
            '------------------------------------------------------------------------------------
            ' Get level 3 query XML.
            '------------------------------------------------------------------------------------
            cn = General.initializeConnection(connection_string)
            ' The first-event and last-event lookups both load the same
            ' "q_belmemex_time_series_data" entry. The incoming parameters are passed through
            ' unchanged.
            General.getQueryInfoFromXML("q_belmemex_time_series_data", level_2_qry_xml, sKeyValueArray)
            ' The result DataSet is whatever this helper puts into dsReturn; nothing here inspects
            ' it.
            _clsDBTimeSeriesQrys.q_belmemex_time_series_last_gmt_event_data(cn, incoming_params, sKeyValueArray, dsReturn)

            Return dsReturn
        Catch ex As Exception
            ' Wrapped in the same way as in getTimeSeriesDataBySeries, keeping the cause as
            ' InnerException.
            Dim ex2 As New Exception("Error getting getTimeSeriesLastGMTEvent", ex)
            ex2.Source = "PDS::getTimeSeriesLastGMTEvent"
            Throw ex2
        End Try
    End Function

    ''' <summary>
    ''' Gets the first GMT Event
    ''' </summary>
    ''' <param name="connection_string">db connectin string</param>
    ''' <param name="incoming_params">Params received (include record name not term)</param>
    ''' <param name="level_2_qry_xml">Level 2 query XML</param>
    ''' <param name="row_count">Row count - returned as param</param>
    ''' <returns>DataSet</returns>
    Public Function getTimeSeriesFirstGMTEvent(ByVal connection_string As String, ByVal incoming_params As Object(,),
                                             ByVal level_2_qry_xml As Xml.XmlDocument,
                                             ByRef row_count As String) As DataSet

        'get time series values filtered by db 'qc'ed' flag, order by from low to high dates
        Dim dsReturn As New DataSet
        ' Receives the query entry that is passed on unchanged to the first-event helper.
        Dim sKeyValueArray As Object(,) = Nothing
        Dim cn As New SqlConnection

        Try
            '------------------------------------------------------------------------------------
            ' Get level 3 query XML.
            '------------------------------------------------------------------------------------
            cn = General.initializeConnection(connection_string)
            ' The first-event and last-event lookups both load the same
            ' "q_belmemex_time_series_data" entry. The incoming parameters are passed through
            ' unchanged.
            General.getQueryInfoFromXML("q_belmemex_time_series_data", level_2_qry_xml, sKeyValueArray)
            ' Mirrors the last-event lookup except for the helper called.
            _clsDBTimeSeriesQrys.q_belmemex_time_series_first_gmt_event_data(cn, incoming_params, sKeyValueArray, dsReturn)

            Return dsReturn
        Catch ex As Exception
            ' Same wrapping pattern, with this method's name in the message and Source.
            Dim ex2 As New Exception("Error getting getTimeSeriesFirstGMTEvent", ex)
            ex2.Source = "PDS::getTimeSeriesFirstGMTEvent"
            Throw ex2
        End Try

    End Function

#End Region

#Region "Event Summary"

    'Gets event summary data by event only, no sublocation data.
    Private Function getTestEventsSummaryByTestEvent(ByVal connection_string As String,
                                               ByVal incoming_params As String(,),
                                                ByVal level_2_qry_xml As Xml.XmlDocument,
                                                ByRef row_count As String) As DataSet
        ' Collects the tables from three successive queries; dsNext is the scratch DataSet each
        ' query fills.
        Dim dsReturn As New DataSet
        Dim dsNext As New DataSet
        Dim cn As New SqlConnection
        ' Reloaded from a different named entry before each of the three helper calls, so each
        ' helper gets its own query entry.
        Dim sKeyValueArray As Object(,) = Nothing
        Try
            '****************************************************************************************************
            'GET TEST EVENT DATA
            cn = General.initializeConnection(connection_string)
            '------------------------------------------------------------------------------------
            ' Get level 3 query XML and call level 3 query for test event data.
            ' The level 3 queries are tied to the underlying db tables
            '------------------------------------------------------------------------------------
            General.getQueryInfoFromXML("q_belmemex_test_event_by_event_date", level_2_qry_xml, sKeyValueArray)
            ' Only this first helper is also given the database type.
            _clsDBTest.q_belmemex_test_event(cn, incoming_params, sKeyValueArray, BELMEMEX_DatabaseType.SQL_Server, dsNext)
            ' Merge copies dsNext's tables and rows into dsReturn, combining rows into any table
            ' of the same name.
            dsReturn.Merge(dsNext)
            ' Clear empties the rows but keeps the tables, so each later Merge brings over only
            ' the rows fetched by the following query.
            dsNext.Clear()

            '------------------------------------------------------------------------------------
            ' Get level 3 query XML and call level 3 query for test event location count.  
            ' The level 3 queries are tied to the underlying db tables
            '------------------------------------------------------------------------------------
            General.getQueryInfoFromXML("q_belmemex_meas_event_by_event_date", level_2_qry_xml, sKeyValueArray)
            ' The second query fills the same scratch DataSet, and its rows are merged in next.
            _clsDBTest.q_belmemex_meas_event_by_event_date(cn, incoming_params, sKeyValueArray, dsNext)
            dsReturn.Merge(dsNext)
            dsNext.Clear()

            '------------------------------------------------------------------------------------
            ' Get level 3 query XML and call level 3 query for test event peak spa count.  
            ' The level 3 queries are tied to the underlying db tables
            '------------------------------------------------------------------------------------
            General.getQueryInfoFromXML("q_belmemex_spa_peak_by_event_date", level_2_qry_xml, sKeyValueArray)
            ' The third query follows the same fill, merge and clear sequence.
            _clsDBTest.q_belmemex_spa_peak_by_event_date(cn, incoming_params, sKeyValueArray, dsNext)
            dsReturn.Merge(dsNext)
            dsNext.Clear()
        Catch ex As Exception
            ' Unlike the time series methods, the exception is rethrown itself, with only its
            ' Source changed.
            ex.Source = "getTestEventsSummaryByTestEvent"
            Throw ex
        Finally
            ' The connection is closed on both success and failure. cn starts as a new
            ' SqlConnection, so there is an object to close even when initializeConnection throws.
            cn.Close()
            cn = Nothing
            dsNext = Nothing
        End Try

        ' Reached only when no exception was thrown, and returns the merged tables.
        Return dsReturn
    End Function

#End Region


    ''' <summary>
    ''' Takes no query XML entry and reads no incoming parameters; only the connection string is
    ''' used.
    ''' </summary>
    Private Function getMissingTestEventAgents(ByVal connection_string As String,
                                               ByVal incoming_params As String(,),
                                               ByVal level_2_qry_xml As Xml.XmlDocument,
                                               ByRef row_count As String) As DataSet
        Dim dsReturn As New DataSet
        Dim cn As New SqlConnection
        Try
            ' Call the level 3 query that is tied to underling tables in the db
            cn = General.initializeConnection(connection_string)
            ' The helper fills dsReturn using only the connection.
            _clsDBAgent.q_belmemex_missing_test_event_agents(cn, dsReturn)
            ' Requires the helper to have added at least one table; otherwise Tables(0) throws.
            ' The count of the first table's rows is returned through row_count as a string.
            row_count = dsReturn.Tables(0).Rows.Count
        Catch ex As Exception
            ' Rethrown with Source set, as in the event summary.
            ex.Source = "getMissingTestEventAgents"
            Throw ex
        End Try
        Return dsReturn
    End Function
End Class
End Namespace

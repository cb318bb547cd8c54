' Builds and runs parameterized SQL Server queries that read BelmeMex test events for the assets
' on a segment, filling named tables in a caller-supplied DataSet and returning a row count. Each
' query method walks a two-column parameter array, with the key in column 0 and the value in
' column 1, and skips rows whose value is empty. Recognised keys become flags or bounds, and any
' other key becomes an equality filter on a bracket-quoted column whose value is bound as an @pN
' parameter. The all-assets method first lists the segment's assets and then runs one capped query
' per asset, appending every pass to one table; the other two methods build a single query, the
' session one after an optional lookup of the segment's latest baseline time. The all-assets and
' session methods read an earlier fill back through Tables(0), so they rely on return_dataset
' arriving with no tables.
Imports System.Data.SqlClient
Imports PDL.ClsUtil

Namespace PDL
Partial Public Class clsDBTestQrys

    ''' <summary>
    ''' Wraps a parameter key in square brackets so it can be spliced into SQL as a column name;
    ''' surrounding spaces are trimmed and each ] is doubled, so "a]b " becomes "[a]]b]".
    ''' </summary>
    Private Shared Function QuoteColumnIdentifier(ByVal column_name As Object) As String
        Return "[" & Trim(column_name.ToString()).Replace("]", "]]") & "]"
    End Function

    ''' <summary>
    ''' Returns test events for every asset on one segment and test type. It first fills Tables(0)
    ''' with the segment's distinct assets, then for each asset builds and runs the event query,
    ''' optionally starting at that asset's latest baseline, and appends up to return_recs rows per
    ''' asset into the table q_belmemex_segment_test_event_by_all_assets. The result is that table's
    ''' row count, or 0 when no asset was found and the table was never created.
    ''' </summary>
    Function q_belmemex_segment_test_event_by_all_assets(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, ByVal database_type As BELMEMEX_DatabaseType, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim query_str As String
        Dim where_sql As String = ""
        Dim success As Boolean
        Dim msg As Integer
        Dim i As Integer
        Dim no_recs As Boolean

        Dim sql_command As New SqlCommand
        Dim adapter As New SqlDataAdapter
        Dim segment_uuid As String = ""
        Dim baseline_gmt_event As String = ""
        Dim dv_for_baseline As DataView
        Dim search_for_baseline As Boolean
        Dim return_no_recs As Boolean
        Dim baseline_query_str As String
        Dim test_type_id As Integer

        Dim return_recs As Integer
        Dim return_first As Integer
        Dim ds_for_baseline As New DataSet
        Dim query_str_last_baseline As String
        Dim select_last_baseline_only As Boolean

        Dim itemp As Integer

        ' Keys are matched after upper-casing and right-trimming, so "segment_uuid " matches
        ' SEGMENT_UUID. Each filter binds its value as @p plus the row index, so parameter names
        ' never collide between rows.
        For i = 0 To UBound(sql_parameters)
            If sql_parameters(i, 1) <> "" Then
                'Processing Parameters : These fields will be added to a where sql statement
                Select Case UCase(RTrim(sql_parameters(i, 0)))
                    Case "COUNT_ONLY"
                        If sql_parameters(i, 1) = 1 Then
                            return_no_recs = True
                        End If
                    Case "LAST_N_DATA"
                        search_for_baseline = True
                        ' This also caps each per-asset Fill below. When LAST_N_DATA is absent the value
                        ' stays 0, and a maxRecords of 0 lets Fill return all rows.
                        return_recs = sql_parameters(i, 1)
                        'Search for baseline
                    Case "IS_LAST_BASELINE"
                        ' Any value other than 0 turns on the per-asset baseline lookup inside the
                        ' loop below.
                        If sql_parameters(i, 1) = 0 Then
                            select_last_baseline_only = False
                        Else
                            select_last_baseline_only = True
                        End If
                    Case "SEGMENT_SITE"
                        where_sql = where_sql & "segment_on_site.site_code = @p" & i & " and "
                        sql_command.Parameters.AddWithValue("@p" & i, sql_parameters(i, 1).ToString())
                    Case "SEGMENT_UUID"
                        'There is an extra step for segments with baselines. everything else is the same
                        segment_uuid = sql_parameters(i, 1)
                        where_sql = where_sql & "segment." & QuoteColumnIdentifier(sql_parameters(i, 0)) & " = @p" & i & " and "
                        sql_command.Parameters.AddWithValue("@p" & i, sql_parameters(i, 1).ToString())
                        'For faster query, need to bring the test type id out from asset_on_segment table
                    Case "TEST_TYPE_ID"
                        ' Kept as an integer and concatenated into the text of both lookup
                        ' queries; if the key is absent it stays 0, so those queries match
                        ' test_type_id = 0.
                        test_type_id = sql_parameters(i, 1)
                    Case Else
                        ' The key text itself becomes the column name on BelmeMex_test_event.
                        where_sql = where_sql & "BelmeMex_test_event." & QuoteColumnIdentifier(sql_parameters(i, 0)) & " = @p" & i & " and "
                        sql_command.Parameters.AddWithValue("@p" & i, sql_parameters(i, 1).ToString())
                End Select

            End If
        Next

        ' Lists the distinct assets, as site then UUID, that have events of this test type on the
        ' segment; column 1 of each row is the asset UUID read in the loop below.
        baseline_query_str = "SELECT DISTINCT BelmeMex_test_event.asset_org_site AS asset_org_site, BelmeMex_test_event.asset_UUID AS asset_UUID FROM BelmeMex_test_event INNER JOIN ref_BelmeMex_tech_class ON BelmeMex_test_event.belmemex_tech_class_id = ref_BelmeMex_tech_class.belmemex_tech_class_id INNER JOIN asset_on_segment ON BelmeMex_test_event.asset_UUID = asset_on_segment.asset_UUID INNER JOIN segment ON " &
            " asset_on_segment.segment_uuid = segment.segment_uuid INNER JOIN asset ON BelmeMex_test_event.asset_UUID = asset.UUID AND " &
            " asset_on_segment.asset_UUID = asset.UUID left join segment_on_site on segment.segment_UUID = segment_on_site.segment_UUID WHERE segment.segment_uuid = @segment_uuid AND BelmeMex_test_event.test_type_id = " & test_type_id

        ' The @p filters added above stay on this same command, so the per-asset query later
        ' reuses them without adding them again.
        sql_command.Parameters.AddWithValue("@segment_uuid", segment_uuid)
        sql_command.CommandText = baseline_query_str
        sql_command.Connection = sql_connection
        adapter.SelectCommand = sql_command
        ' maxRecords 0 fetches every asset. The result becomes Tables(0) only when return_dataset
        ' had no tables, which the loop below assumes.
        adapter.Fill(return_dataset, 0, 0, "q_belmemex_test_event_by_asset_segment")

        ' Every condition above ends in " and ", and the per-asset clause added later starts with
        ' its own "and", so the text must come back from this call without that trailing
        ' connective.
        where_sql = removeLastAndORInString(where_sql)

        ' Added once with placeholder values and only reassigned inside the loop, because adding
        ' them on every pass would put duplicate names on the one shared command.
        sql_command.Parameters.AddWithValue("@asset_uuid", "")
        sql_command.Parameters.AddWithValue("@baseline_gmt_event", "")

        ' Each pass reuses sql_command and adapter, changing only the asset and baseline values
        ' and the command text.
        For i = 0 To return_dataset.Tables(0).Rows.Count - 1

            sql_command.Parameters("@asset_uuid").Value = return_dataset.Tables(0).Rows(i).Item(1).ToString()

            'Add go back to last baseline is needed
            'There is an extra step here: grab the last baseline gmt_event and then query the test_event table
            If select_last_baseline_only Then

                ' MAX over an asset with no baseline still returns one row, holding NULL, which
                ' the DBNull test below turns into No_recs = True.
                baseline_query_str = "Select max(gmt_event) from belmemex_test_event where baseline = 1 and BelmeMex_test_event.asset_UUID = @asset_uuid AND BelmeMex_test_event.test_type_id = " & test_type_id
                sql_command.CommandText = baseline_query_str
                sql_command.Connection = sql_connection
                adapter.SelectCommand = sql_command
                ' maxRecords 1 keeps the single MAX row. Each pass appends it to the same table,
                ' so row i matches asset i, and the read below relies on the rows from earlier
                ' passes staying there.
                adapter.Fill(ds_for_baseline, 0, 1, "q_belmemex_test_event_by_asset_segment")


                If ds_for_baseline.Tables(0).Rows(i).Item(0).GetType().ToString <> "System.DBNull" Then
                    baseline_gmt_event = ds_for_baseline.Tables(0).Rows(i).Item(0)
                    ' No_recs is the same variable as no_recs declared at the top, since VB names
                    ' ignore case, and it starts False. When it is True the gmt_event bound is
                    ' left out and the asset's whole history is returned.
                    No_recs = False
                Else
                    No_recs = True
                End If

            End If

            ' updates to baseline_gmt_event is now put back in the main query
            query_str_last_baseline = "  and BelmeMex_test_event.asset_UUID = @asset_uuid "

            ' baseline_gmt_event is bound through the parameter created before the loop, so only
            ' its value changes from asset to asset.
            If Not (No_recs) Then
                query_str_last_baseline &= " and gmt_event >= @baseline_gmt_event"
                sql_command.Parameters("@baseline_gmt_event").Value = baseline_gmt_event
            Else
                ' Do Nothing
            End If

            'Generate the sql query for database search
            query_str = "SELECT distinct" & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM BelmeMex_test_event INNER Join " &
                        "ref_BelmeMex_tech_class ON " &
                        "BelmeMex_test_event.belmemex_tech_class_id = ref_BelmeMex_tech_class.belmemex_tech_class_id" &
                        " INNER JOIN asset_on_segment ON " &
                        " BelmeMex_test_event.asset_UUID = asset_on_segment.asset_UUID" &
                        " INNER Join segment ON asset_on_segment.segment_uuid = segment.segment_uuid " &
                        "left join segment_on_site on segment.segment_UUID = segment_on_site.segment_UUID " &
                  " where " & where_sql & query_str_last_baseline & " ORDER BY BelmeMex_test_event.belmemex_tech_class_id, BelmeMex_test_event.belmemex_as_sect_id, BelmeMex_test_event.test_type_id, BelmeMex_test_event.gmt_event" &
                  " DESC"


            ds_for_baseline.Dispose()

            'Add admin db command
            sql_command.CommandText = query_str
            ' The Fill that follows appends this asset's rows to the same named table, capped at
            ' return_recs; for example, LAST_N_DATA = 5 over 3 assets yields at most 15 rows, and
            ' 0 means no cap.
            sql_command.Connection = sql_connection

            'Add sql data adapter, dataset, then return the dataset
            adapter.SelectCommand = sql_command
            'now at the end of the query, if we are checking for lastest baseline, also check for that condition
            adapter.Fill(return_dataset, 0, return_recs, "q_belmemex_segment_test_event_by_all_assets")

        Next

        ' The table exists only if the loop ran at least once, so a segment with no matching
        ' assets returns 0.
        If return_dataset.Tables.Contains("q_belmemex_segment_test_event_by_all_assets") Then
            Return return_dataset.Tables("q_belmemex_segment_test_event_by_all_assets").Rows.Count
        End If
        Return 0


    End Function
    ''' <summary>
    ''' Returns test events on segments matching the given filters, optionally limited by
    ''' MIN_GMT_EVENT and MAX_GMT_EVENT, as one query filled into the table
    ''' q_belmemex_segment_test_event_by_date_range. With COUNT_ONLY = 1 the query is a count(*), so
    ''' that table holds one row with the count and the returned row count is 1. LAST_N_DATA caps
    ''' the rows Fill takes, and 0 or an absent key means all rows.
    ''' </summary>
    Public Function q_belmemex_segment_test_event_by_date_range(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object,
                                     ByVal return_columns(,) As Object, ByVal database_type As BELMEMEX_DatabaseType,
                                     Optional ByVal return_dataset As DataSet = Nothing) As Integer

        Dim query_str As String
        Dim where_sql As String = ""
        Dim return_first As Boolean
        Dim return_recs As Integer
        Dim success As Boolean
        Dim msg As Integer
        Dim return_no_recs As Boolean
        Dim i As Integer

        Dim sql_command As New SqlCommand
        Dim adapter As New SqlDataAdapter

        Dim select_gmt_range As Boolean = False
        Dim select_last_baseline_only As Boolean = True

        Dim select_gmt_event_min As Boolean
        Dim select_gmt_event_max As Boolean

        Dim gmt_event_min As String = ""
        Dim gmt_event_max As String = ""

        Dim all_assets As Boolean = False

        For i = 0 To UBound(sql_parameters)
            If sql_parameters(i, 1) <> "" Then
                'Processing Parameters : These fields will be added to a where sql statement
                Select Case UCase(RTrim(sql_parameters(i, 0)))
                    Case "COUNT_ONLY"
                        If sql_parameters(i, 1) = 1 Then
                            return_no_recs = True
                        End If
                    Case "MIN_GMT_EVENT"
                        ' The bounds are kept as text and bound as parameters later; either one
                        ' alone gives an open-ended range.
                        gmt_event_min = sql_parameters(i, 1)
                        select_gmt_range = True
                        select_last_baseline_only = False
                    Case "MAX_GMT_EVENT"
                        gmt_event_max = sql_parameters(i, 1)
                        select_gmt_range = True
                        select_last_baseline_only = False
                    Case "LAST_N_DATA"
                        return_first = True
                        return_recs = sql_parameters(i, 1)
                    Case "SEGMENT_SITE"
                        ' segment_on_site is left-joined, so this where-clause test drops any
                        ' segment that has no site row.
                        where_sql = where_sql & "segment_on_site.site_code = @p" & i & " and "
                        sql_command.Parameters.AddWithValue("@p" & i, sql_parameters(i, 1).ToString())
                    Case "SEGMENT_ID", "SEGMENT_UUID"
                        ' Both keys filter the segment table on the column named by the key
                        ' itself, for example segment.[SEGMENT_ID].
                        where_sql = where_sql & "segment." & QuoteColumnIdentifier(sql_parameters(i, 0)) & " = @p" & i & " and "
                        sql_command.Parameters.AddWithValue("@p" & i, sql_parameters(i, 1).ToString())
                    Case Else
                        where_sql = where_sql & "BelmeMex_test_event." & QuoteColumnIdentifier(sql_parameters(i, 0)) & " = @p" & i & " and "
                        sql_command.Parameters.AddWithValue("@p" & i, sql_parameters(i, 1).ToString())
                End Select

            End If
        Next

        ' The count variant has the same joins but no column list and no DISTINCT, so it counts
        ' duplicate joined rows that the select variant would merge.
        If return_no_recs Then
            'Generate the sql query for database search
            query_str = "Select count(*) from BelmeMex_test_event INNER Join ref_BelmeMex_tech_class ON " &
                        "BelmeMex_test_event.belmemex_tech_class_id = ref_BelmeMex_tech_class.belmemex_tech_class_id" &
                        " INNER JOIN asset_on_segment ON BelmeMex_test_event.asset_UUID = asset_on_segment.asset_UUID" &
                        " INNER Join segment ON asset_on_segment.segment_uuid = segment.segment_uuid " &
                        "left join segment_on_site on segment.segment_UUID = segment_on_site.segment_UUID "
        Else
            'Generate the sql query for database search
            query_str = "SELECT distinct " &
                        _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM BelmeMex_test_event INNER Join " &
                        "ref_BelmeMex_tech_class ON " &
                        "BelmeMex_test_event.belmemex_tech_class_id = ref_BelmeMex_tech_class.belmemex_tech_class_id" &
                        " INNER JOIN asset_on_segment ON " &
                        " BelmeMex_test_event.asset_UUID =asset_on_segment.asset_UUID" &
                        " INNER Join segment ON asset_on_segment.segment_uuid = segment.segment_uuid " &
                        "left join segment_on_site on segment.segment_UUID= segment_on_site.segment_UUID "
        End If

        ' Date bounds are added only inside this block, so with no other filter a neutral
        ' condition is put in first.
        If where_sql = "" And select_gmt_range Then
            where_sql = "1 = 1 and "
        End If
        ' With no filter and no date range no where clause is added at all, and every joined event
        ' row is returned.
        If where_sql <> "" Then
            ' Once the trailing connective is trimmed, each bound adds its own " and "; with only
            ' a minimum, "1 = 1 and " becomes "1 = 1 and BelmeMex_test_event.gmt_event >=
            ' @gmt_event_min".
            where_sql = removeLastAndORInString(where_sql)
            If select_gmt_range Then
                If gmt_event_min <> "" Then
                    where_sql = where_sql & " and BelmeMex_test_event.gmt_event >= @gmt_event_min"
                    sql_command.Parameters.AddWithValue("@gmt_event_min", gmt_event_min)
                End If
                If gmt_event_max <> "" Then
                    where_sql = where_sql & " and BelmeMex_test_event.gmt_event <= @gmt_event_max"
                    sql_command.Parameters.AddWithValue("@gmt_event_max", gmt_event_max)
                End If

            End If
            query_str = query_str & "  where " & where_sql

            ' only add the order by clause when the count_only parameters is not present
            ' when return_no_records is present there is no select clause only a count action
            If Not (return_no_recs) Then
                query_str &= " ORDER BY BelmeMex_test_event.belmemex_tech_class_id, BelmeMex_test_event.belmemex_as_sect_id, BelmeMex_test_event.test_type_id, BelmeMex_test_event.gmt_event" &
               " DESC"
            End If

        End If
        'Add admin db command

        sql_command.CommandText = query_str
        sql_command.Connection = sql_connection

        'Add sql data adapter, dataset, then return the dataset
        adapter.SelectCommand = sql_command

        adapter.Fill(return_dataset, 0, return_recs, "q_belmemex_segment_test_event_by_date_range")
        ' The table is read by name, and with COUNT_ONLY this returns 1 while the count itself
        ' sits in Rows(0).Item(0).
        Return return_dataset.Tables("q_belmemex_segment_test_event_by_date_range").Rows.Count
    End Function

    ''' <summary>
    ''' Returns test events recorded in the session that links each asset to the segment, by default
    ''' from the segment's latest baseline event onward. Baseline mode is on unless a date bound is
    ''' given, IS_LAST_BASELINE is 0 or ALL_ASSETS is 1. In that mode a first query finds the latest
    ''' baseline gmt_event, and its result table stays in return_dataset. Without ALL_ASSETS only
    ''' each asset's active session is kept. Results go to the table
    ''' q_belmemex_test_event_by_segment_session, whose row count is returned; it is 1 for
    ''' COUNT_ONLY.
    ''' </summary>
    Public Function q_belmemex_test_event_by_segment_session(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object,
                                     ByVal return_columns(,) As Object, ByVal database_type As BELMEMEX_DatabaseType,
                                     Optional ByVal return_dataset As DataSet = Nothing) As Integer

        Dim query_str As String
        Dim where_sql As String = ""
        Dim return_first As Boolean
        Dim return_recs As Integer
        Dim success As Boolean
        Dim msg As Integer
        Dim return_no_recs As Boolean
        Dim i As Integer

        Dim sql_command As New SqlCommand
        Dim adapter As New SqlDataAdapter

        Dim select_gmt_range As Boolean = False
        ' Starts True, so the baseline lookup runs unless one of the parameters below turns it
        ' off.
        Dim select_last_baseline_only As Boolean = True

        Dim select_gmt_event_min As Boolean
        Dim select_gmt_event_max As Boolean

        Dim gmt_event_min As String = ""
        Dim gmt_event_max As String = ""

        Dim segment_site As String = ""
        Dim segment_uuid_str As String = ""
        Dim baseline_gmt_event As String = ""

        Dim all_assets As Boolean = False

        For i = 0 To UBound(sql_parameters)
            If sql_parameters(i, 1) <> "" Then
                'Processing Parameters : These fields will be added to a where sql statement
                Select Case UCase(RTrim(sql_parameters(i, 0)))
                    Case "COUNT_ONLY"
                        If sql_parameters(i, 1) = 1 Then
                            return_no_recs = True
                        End If
                    Case "MIN_GMT_EVENT"
                        gmt_event_min = sql_parameters(i, 1)
                        select_gmt_range = True
                        select_last_baseline_only = False
                    Case "MAX_GMT_EVENT"
                        gmt_event_max = sql_parameters(i, 1)
                        select_gmt_range = True
                        select_last_baseline_only = False
                    Case "LAST_N_DATA"
                        return_first = True
                        return_recs = sql_parameters(i, 1)
                    Case "IS_LAST_BASELINE"
                        If sql_parameters(i, 1) = 0 Then
                            select_last_baseline_only = False
                        End If
                    Case "ALL_ASSETS"
                        ' ALL_ASSETS also drops the asset join below and overrides any
                        ' IS_LAST_BASELINE value.
                        If sql_parameters(i, 1) = 1 Then
                            all_assets = True
                        End If
                    Case "SEGMENT_SITE"
                        segment_site = sql_parameters(i, 1)
                        ' This query never joins segment_on_site, so the site filter is an EXISTS
                        ' test against the asset's segment, and a segment listed on several sites
                        ' still yields each event only once.
                        where_sql = where_sql & "exists (select 1 from segment_on_site where segment_on_site.segment_UUID = asset_on_segment.segment_uuid and segment_on_site.site_code = @p" & i & ") and "
                        sql_command.Parameters.AddWithValue("@p" & i, sql_parameters(i, 1).ToString())
                    Case "SEGMENT_ID", "SEGMENT_UUID"
                        segment_uuid_str = sql_parameters(i, 1)
                        ' The key text names a column of asset_on_segment, and the value is also
                        ' kept for the @segment_uuid of the baseline lookup.
                        where_sql = where_sql & "asset_on_segment." & QuoteColumnIdentifier(sql_parameters(i, 0)) & " = @p" & i & " and "
                        sql_command.Parameters.AddWithValue("@p" & i, sql_parameters(i, 1).ToString())
                    Case Else
                        where_sql = where_sql & "BelmeMex_test_event." & QuoteColumnIdentifier(sql_parameters(i, 0)) & " = @p" & i & " and "
                        sql_command.Parameters.AddWithValue("@p" & i, sql_parameters(i, 1).ToString())
                End Select

            End If
        Next
        If all_assets Then
            select_last_baseline_only = False
        End If
        If select_last_baseline_only Then
            ' Find the gmt_event of the last baseline
            Dim find_baseline_query As String
            ' Rows are grouped by site as well as segment, so a segment on several sites gives one
            ' row per site. Every such row carries the same MAX, because the site join does not
            ' narrow the events, so reading row 0 is enough. HAVING leaves no rows when the
            ' segment has no baseline event.
            find_baseline_query = "SELECT MAX(BelmeMex_test_event.gmt_event) AS gmt_event FROM BelmeMex_test_event INNER " &
                                  "JOIN asset_on_segment ON BelmeMex_test_event.asset_UUID = asset_on_segment.asset_UUID" &
                                  " LEFT JOIN segment_on_site on segment_on_site.segment_uuid = asset_on_segment.segment_uuid  " &
                                  " WHERE BelmeMex_test_event.baseline = 1 GROUP BY segment_on_site.site_code, " &
                                  "asset_on_segment.segment_uuid HAVING  asset_on_segment.segment_uuid = @segment_uuid "

            ' segment_uuid_str stays empty when neither SEGMENT_ID nor SEGMENT_UUID was given.
            sql_command.Parameters.AddWithValue("@segment_uuid", segment_uuid_str)
            sql_command.CommandText = find_baseline_query
            sql_command.Connection = sql_connection
            adapter.SelectCommand = sql_command
            ' This fills the first table of return_dataset, and that table stays there next to the
            ' results. If the segment has no baseline event, the query returns no rows and no
            ' baseline bound is applied.
            adapter.Fill(return_dataset, 0, return_recs, "q_belmemex_test_event_by_asset_session")

            ' Turning baseline mode off here leaves the where clause without a baseline bound and,
            ' with no other filter, without any where clause at all.
            If return_dataset.Tables(0).Rows.Count > 0 Then
                ' The gmt_event value is converted to String on assignment and is later bound as a
                ' text parameter.
                baseline_gmt_event = return_dataset.Tables(0).Rows(0).Item(0)
            Else
                select_last_baseline_only = False
            End If

        End If

        ' Both session joins are kept in the count variant, and If() adds the asset join only
        ' without ALL_ASSETS, matching the select branch.
        If return_no_recs Then
            'Generate the sql query for database search
            query_str = "Select count(*) from BelmeMex_test_event INNER Join ref_BelmeMex_tech_class ON " &
                        "BelmeMex_test_event.belmemex_tech_class_id = ref_BelmeMex_tech_class.belmemex_tech_class_id" &
                        " INNER JOIN asset_on_segment ON BelmeMex_test_event.asset_UUID = asset_on_segment.asset_UUID And " &
                        "belmemex_test_event.session_id = asset_on_segment.lc_session_id" &
                        " INNER Join segment ON asset_on_segment.segment_uuid = segment.segment_uuid " &
                        If(all_assets, "", " INNER Join asset ON BelmeMex_test_event.asset_UUID = asset.UUID AND " &
                        " asset_on_segment.asset_UUID = asset.UUID AND BelmeMex_test_event.session_id = asset.lc_active_session_id ")
        Else
            'Generate the sql query for database search
            query_str = "SELECT " &
                        _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM BelmeMex_test_event INNER Join " &
                        "ref_BelmeMex_tech_class ON " &
                        "BelmeMex_test_event.belmemex_tech_class_id = ref_BelmeMex_tech_class.belmemex_tech_class_id" &
                        " INNER JOIN asset_on_segment ON" &
                        " BelmeMex_test_event.asset_UUID =asset_on_segment.asset_UUID And " &
                        "belmemex_test_event.session_id = asset_on_segment.lc_session_id" &
                        " INNER Join segment ON  asset_on_segment.segment_uuid = segment.segment_uuid "


            If Not (all_assets) Then
                ' This join keeps only events whose session is the asset's active session, on top
                ' of matching the link's lc_session_id.
                query_str = query_str & " INNER Join asset ON " &
                                  "BelmeMex_test_event.asset_UUID = asset.UUID AND " &
                                  " asset_on_segment.asset_UUID = asset.UUID AND " &
                                  "BelmeMex_test_event.session_id = asset.lc_active_session_id"

            End If

        End If
        ' As in the date-range query, a neutral condition is put in first when no other filter is
        ' present.
        If where_sql = "" And (select_gmt_range Or select_last_baseline_only) Then
            ' For example, with no filters but a baseline found, "1 = 1 and " is trimmed and then
            ' " and gmt_event >= @baseline_gmt_event" is appended.
            where_sql = "1 = 1 and "
        End If
        If where_sql <> "" Then
            where_sql = removeLastAndORInString(where_sql)
            ' Any date bound has already turned baseline mode off, so the ElseIf branch runs only
            ' in baseline mode.
            If select_gmt_range Then

                If gmt_event_min <> "" Then
                    where_sql = where_sql & " and BelmeMex_test_event.gmt_event >= @gmt_event_min"
                    sql_command.Parameters.AddWithValue("@gmt_event_min", gmt_event_min)
                End If
                If gmt_event_max <> "" Then
                    where_sql = where_sql & " and BelmeMex_test_event.gmt_event <= @gmt_event_max"
                    sql_command.Parameters.AddWithValue("@gmt_event_max", gmt_event_max)
                End If

            ElseIf select_last_baseline_only Then

                where_sql = where_sql & " and gmt_event >= @baseline_gmt_event"
                sql_command.Parameters.AddWithValue("@baseline_gmt_event", baseline_gmt_event)

            End If

            query_str = query_str & " where " & where_sql

            ' only add the order by clause when the count_only parameters is not present
            ' when return_no_records is present there is no select clause only a count action
            If Not (return_no_recs) Then
                query_str &= " ORDER BY BelmeMex_test_event.belmemex_tech_class_id, BelmeMex_test_event.belmemex_as_sect_id, BelmeMex_test_event.test_type_id, BelmeMex_test_event.gmt_event" &
               " DESC"
            End If

        End If
        'Add admin db command

        sql_command.CommandText = query_str
        sql_command.Connection = sql_connection

        'Add sql data adapter, dataset, then return the dataset
        adapter.SelectCommand = sql_command

        ' In baseline mode Tables(0) is the lookup table, so callers must read these results by
        ' their table name.
        adapter.Fill(return_dataset, 0, return_recs, "q_belmemex_test_event_by_segment_session")
        Return return_dataset.Tables("q_belmemex_test_event_by_segment_session").Rows.Count
    End Function

End Class
End Namespace

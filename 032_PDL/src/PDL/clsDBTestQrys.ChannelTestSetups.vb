' Five query builders that read BelmeMex test setup, test location and numeric time-series data.
' Each one walks a two-column name/value array (name in column 0, value in column 1) and turns the
' filled rows into a parameterized WHERE clause over a fixed join. The SELECT list comes from
' _clsDBGlobs.BuildSelectColumns, and a SqlDataAdapter fills a named table in the caller's
' DataSet. The method returns that table's row count. Most methods also accept COUNT_ONLY and
' STRUCTURE_ONLY, which swap in a count(*) query or an empty schema-only query. Each call builds
' its own SqlCommand, and the caller's connection is used as given, so no state is shared between
' calls.
Imports System.Data.SqlClient

Namespace PDL
Partial Public Class clsDBTestQrys


#Region "Channel options"

#Region "Numeric Data TS Building"

#End Region

#Region "BelmeMex Specific Procedures"


    ''' <summary>
    ''' Function pulls TS data for each Channel UUID attached to a specific asset or channel uuid value is defined  in the sql_parameters
    ''' </summary>
    Public Function q_belmemex_ts_channel_num_data_by_channel(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim sql_string As String
        Dim sql_where_string As String = ""
        Dim ucase_parameter_name As String
        Dim count_only As Boolean
        Dim structure_only As Boolean
        Dim sql_command As New SqlCommand
        Dim data_adapter As New SqlDataAdapter
        ' rows_returned is never set, so it stays 0 and goes to Fill as maxRecords, where 0 means
        ' no limit on the rows read.
        Dim rows_returned As Integer
        Dim i As Integer

        ' Parameter names are built from the row index i, so row 3 always gets @p3 even when
        ' earlier rows were skipped, and names never clash within one command.
        For i = 0 To UBound(sql_parameters)
            If sql_parameters(i, 1) = "" Then
                'do not use empty ctrls
            Else
                'look for specially handled parameter names (UCASE)
                ucase_parameter_name = UCase(RTrim(sql_parameters(i, 0)))
                ' Matching uses the upper-cased, right-trimmed name, but the QuoteColumnName calls
                ' below receive the raw name from column 0, not this normalized copy.
                Select Case ucase_parameter_name
                    Case "COUNT_ONLY"
                        ' Only a value equal to 1 sets the flag; any other value still takes this
                        ' branch, so COUNT_ONLY=0 never turns into a column filter.
                        If sql_parameters(i, 1) = 1 Then
                            count_only = True
                        End If
                    Case "STRUCTURE_ONLY"
                        If sql_parameters(i, 1) = 1 Then
                            structure_only = True
                        End If
                    Case "CHANNEL_UUID"
                        ' Every filter ends in " and " so the filters can be chained in any order;
                        ' the trailing one is passed to clsUtil.removeLastAndORInString when the
                        ' WHERE is attached.
                        sql_where_string = sql_where_string & "channel.uuid=@p" & i & " and "
                        sql_command.Parameters.AddWithValue("@p" & i, sql_parameters(i, 1))
                    Case "ASSET_UUID"
                        ' asset_on_segment is left joined, so a WHERE test on it keeps only
                        ' channels whose segment has an asset with this UUID.
                        sql_where_string = sql_where_string & "asset_on_segment.asset_uuid=@p" & i & " and "
                        sql_command.Parameters.AddWithValue("@p" & i, sql_parameters(i, 1))
                    Case "SEGMENT_SITE"
                        ' segment_on_site is also left joined, so this filter drops channels whose
                        ' segment has no site row.
                        sql_where_string = sql_where_string & "segment_on_site.site_code = @p" & i & " and "
                        sql_command.Parameters.AddWithValue("@p" & i, sql_parameters(i, 1))
                    Case "SEGMENT_ID", "SEGMENT_UUID"
                        ' Either name is used as the channel_on_segment column, so the caller's
                        ' spelling of the name decides which column is compared.
                        sql_where_string = sql_where_string & "channel_on_segment." & QuoteColumnName(sql_parameters(i, 0)) & "=@p" & i & " and "
                        sql_command.Parameters.AddWithValue("@p" & i, sql_parameters(i, 1))
                    Case "BELMEMEX_TECH_CLASS_ID", "BELMEMEX_TECH_TYPE_ID"
                        sql_where_string = sql_where_string & "ref_BelmeMex_tech_class." & QuoteColumnName(sql_parameters(i, 0)) & "=@p" & i & " and "
                        sql_command.Parameters.AddWithValue("@p" & i, sql_parameters(i, 1))
                    Case "TS_NC_ID_LIST"
                        ' A list such as "3, 5,7" on row 2 splits into three ids, each trimmed and
                        ' sent as a string; an empty item, as in "3,,5", becomes an empty-string
                        ' parameter.
                        Dim ts_nc_ids() As String = Split(ClsUtil.removeLastComma(sql_parameters(i, 1)), ",")
                        Dim ts_nc_id_names(UBound(ts_nc_ids)) As String
                        For j As Integer = 0 To UBound(ts_nc_ids)
                            ' The _j suffix keeps these names apart from single-value names, e.g.
                            ' @p2_0 from row 2 versus @p20 from row 20.
                            ts_nc_id_names(j) = "@p" & i & "_" & j
                            sql_command.Parameters.AddWithValue(ts_nc_id_names(j), Trim(ts_nc_ids(j)))
                        Next j
                        ' With the example above this adds "ref_BelmeMex_channel_ts_setup.ts_nc_id
                        ' in (@p2_0,@p2_1,@p2_2) and ".
                        sql_where_string = sql_where_string & "ref_BelmeMex_channel_ts_setup.ts_nc_id in (" & String.Join(",", ts_nc_id_names) & ") and "
                    ' Any name not handled above is taken as a column of
                    ' ref_BelmeMex_channel_ts_setup, so it must exist there or the query fails when it
                    ' runs.
                    Case Else
                        sql_where_string = sql_where_string & "ref_BelmeMex_channel_ts_setup." & QuoteColumnName(sql_parameters(i, 0)) & "=@p" & i & " and "
                        sql_command.Parameters.AddWithValue("@p" & i, sql_parameters(i, 1))
                End Select
            End If
        Next i
        ' STRUCTURE_ONLY overrides every filter. "where 1 = 2" matches no row, so Fill only
        ' creates the ts_channel_num_data columns in the result table, and return_columns are not
        ' used.
        If structure_only Then
            sql_string = "Select * from ts_channel_num_data where 1 = 2"
        Else
            ' Every table up to channel_on_segment is inner joined, so a data row appears only
            ' when its setup, nc type, channel, test type, engineering unit, section, tech type
            ' and tech class rows all exist. DISTINCT folds rows that are identical in the
            ' selected columns, such as repeats from a segment linked to several assets.
            sql_string = "SELECT DISTINCT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM ts_channel_num_data " & _
                " INNER JOIN ref_BelmeMex_channel_ts_setup ON ts_channel_num_data.channel_ts_id = ref_BelmeMex_channel_ts_setup.channel_ts_id INNER JOIN ref_BelmeMex_ts_nc_type ON ref_BelmeMex_channel_ts_setup.ts_nc_id" & _
                " = ref_BelmeMex_ts_nc_type.ts_nc_id INNER JOIN channel ON ts_channel_num_data.channel_UUID = channel.uuid INNER JOIN ref_BelmeMex_test_type ON ref_BelmeMex_channel_ts_setup.test_type_id = ref_BelmeMex_test_type.test_type_id" & _
                " INNER JOIN eng_unit_type ON ref_BelmeMex_channel_ts_setup.eu_db_site = eng_unit_type.eu_db_site AND ref_BelmeMex_channel_ts_setup.eu_db_id = eng_unit_type.eu_db_id AND ref_BelmeMex_channel_ts_setup.eu_type_code = eng_unit_type.eu_type_code" & _
                " INNER JOIN ref_BelmeMex_as_sect_type ON channel.belmemex_as_type_id = ref_BelmeMex_as_sect_type.belmemex_as_type_id AND channel.belmemex_as_type_id = ref_BelmeMex_as_sect_type.belmemex_as_type_id INNER JOIN" & _
                " ref_BelmeMex_channel_sect_test_type ON ref_BelmeMex_test_type.test_type_id = ref_BelmeMex_channel_sect_test_type.test_type_id AND ref_BelmeMex_as_sect_type.belmemex_as_sect_id = ref_BelmeMex_channel_sect_test_type.belmemex_as_sect_id " & _
                " INNER JOIN ref_BelmeMex_tech_type ON ref_BelmeMex_channel_sect_test_type.belmemex_tech_class_id = ref_BelmeMex_tech_type.belmemex_tech_class_id INNER JOIN ref_BelmeMex_tech_class ON ref_BelmeMex_channel_sect_test_type.belmemex_tech_class_id = ref_BelmeMex_tech_class.belmemex_tech_class_id AND" & _
                " ref_BelmeMex_tech_type.belmemex_tech_class_id = ref_BelmeMex_tech_class.belmemex_tech_class_id" & _
                " INNER JOIN channel_on_segment on channel_on_segment.channel_uuid=channel.uuid" & _
                " left join segment_on_site on channel_on_segment.segment_UUID= segment_on_site.segment_UUID" & _
                " left join asset_on_segment on channel_on_segment.segment_UUID= asset_on_segment.segment_UUID "
            ' With no usable filters the join runs unfiltered and returns every matching data row.
            If sql_where_string <> "" Then
                sql_string &= " where " & clsUtil.removeLastAndORInString(sql_where_string)
            End If
        End If

        sql_command.CommandText = sql_string
        sql_command.Connection = sql_connection
        data_adapter.SelectCommand = sql_command
        ' Rows go into the table "q_belmemex_ts_channel_num_data_by_channel" of return_dataset, so
        ' the caller must pass a DataSet. Fill opens the connection if it is closed and closes it
        ' again afterwards.
        data_adapter.Fill(return_dataset, 0, rows_returned, "q_belmemex_ts_channel_num_data_by_channel")
        ' The count is for the whole table, so if the DataSet already held rows under this name
        ' from an earlier call, they are counted too.
        Return return_dataset.Tables("q_belmemex_ts_channel_num_data_by_channel").Rows.Count
    End Function

    ''' <summary>
    ''' Fills "q_belmemex_ts_test_locations_by_channel_id" from channel_ts_test_location. Named filters
    ''' are ANDed together, and the optional test_type_list_dataset adds an OR group of section and
    ''' test-type pairs.
    ''' </summary>
    Public Function q_belmemex_ts_test_locations_by_channel_id(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing, Optional ByVal test_type_list_dataset As DataSet = Nothing) As Integer

        Dim sql_string As String
        Dim sql_where_string As String = ""
        Dim ucase_parameter_name As String
        Dim count_only As Boolean
        Dim sql_command As New SqlCommand
        Dim data_adapter As New SqlDataAdapter
        Dim i As Integer
        Dim structure_only As Boolean = False

        ' Apart from the two flags, every name is taken as a channel_ts_test_location column and
        ' compared for equality.
        For i = 0 To UBound(sql_parameters)
            If sql_parameters(i, 1) = "" Then
                'do not use empty ctrls
            Else
                'look for specially handled parameter names (UCASE)
                ucase_parameter_name = UCase(RTrim(sql_parameters(i, 0)))
                Select Case ucase_parameter_name
                    Case "COUNT_ONLY"
                        If sql_parameters(i, 1) = 1 Then
                            count_only = True
                        End If
                    Case "STRUCTURE_ONLY"
                        If sql_parameters(i, 1) = 1 Then
                            structure_only = True
                        End If
                    Case Else
                        sql_where_string = sql_where_string & "channel_ts_test_location." & QuoteColumnName(sql_parameters(i, 0)) & " = @p" & i & " and "
                        sql_command.Parameters.AddWithValue("@p" & i, sql_parameters(i, 1))
                End Select
            End If
        Next i
        ' Reads the columns ref_belmemex_as_sect_id and test_type_id from the first table of the list,
        ' which must exist. The pairs are ORed inside one set of parentheses so they do not loosen
        ' the AND filters before them. Two rows give "( (belmemex_as_sect_id=@sect0 and test_type_id
        ' =@type0)  or  (belmemex_as_sect_id=@sect1 and test_type_id =@type1) ) ".
        If test_type_list_dataset IsNot Nothing Then
            ' An empty first table adds no group, which leaves only the named filters.
            If test_type_list_dataset.Tables(0).Rows.Count > 0 Then
                sql_where_string &= " ("
                For i = 0 To test_type_list_dataset.Tables(0).Rows.Count - 1
                    Dim test_type_list_datarow As DataRow
                    test_type_list_datarow = test_type_list_dataset.Tables(0).Rows(i)
                    ' The @sect and @type prefixes carry the row index, so these names never
                    ' collide with the @p names of the named filters.
                    sql_where_string &= " (belmemex_as_sect_id=@sect" & i & " and test_type_id =@type" & i & ") "
                    sql_command.Parameters.AddWithValue("@sect" & i, test_type_list_datarow("ref_belmemex_as_sect_id"))
                    sql_command.Parameters.AddWithValue("@type" & i, test_type_list_datarow("test_type_id"))
                    test_type_list_datarow = Nothing
                    ' " or " goes only between pairs, never after the last one.
                    If i < test_type_list_dataset.Tables(0).Rows.Count - 1 Then
                        sql_where_string &= " or "
                    End If
                Next
                ' The group ends with ") " rather than " and ", and it is appended after all named
                ' filters, so it is the last part of the WHERE text.
                sql_where_string &= ") "
            End If
        End If
        ' The schema-only query skips both the named filters and the test-type group.
        If structure_only Then
            sql_string = "Select * FROM channel_ts_test_location where 1 = 2 "
        Else
            If count_only Then
                ' A count query fills one row, so the method returns 1 and the count itself sits
                ' in the first column of that row.
                sql_string = "Select count(*) FROM channel_ts_test_location  "
            Else
                sql_string = "Select " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM channel_ts_test_location "
            End If
            If sql_where_string <> "" Then
                sql_string &= " where " & clsUtil.removeLastAndORInString(sql_where_string)
            End If
        End If

        sql_command.CommandText = sql_string
        sql_command.Connection = sql_connection
        data_adapter.SelectCommand = sql_command
        ' This Fill overload reads every row into "q_belmemex_ts_test_locations_by_channel_id",
        ' which the caller reads after the call.
        data_adapter.Fill(return_dataset, "q_belmemex_ts_test_locations_by_channel_id")
        Return return_dataset.Tables("q_belmemex_ts_test_locations_by_channel_id").Rows.Count

    End Function

    ''' <summary>
    ''' Fills "q_belmemex_channel_test_location" with test locations that match each channel's type,
    ''' tech class and section, along with their items. Channel and segment filters are named here,
    ''' and any other name is taken as a BelmeMex_test_location column.
    ''' </summary>
    Public Function q_belmemex_channel_test_location(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        'SITE_CODE
        '		SEGMENT_ID
        '		CHANNEL_UUID
        'test_type_id
        '		belmemex_tech_class_id
        '		belmemex_as_sect_id
        Dim sql_string As String
        Dim sql_where_string As String = ""
        Dim ucase_parameter_name As String
        Dim count_only As Boolean
        Dim sql_command As New SqlCommand
        Dim data_adapter As New SqlDataAdapter
        Dim i As Integer
        Dim structure_only As Boolean = False

        ' Names are normalized and skipped as in the other builders; only the channel and segment
        ' names are mapped to their own tables.
        For i = 0 To UBound(sql_parameters)
            If sql_parameters(i, 1) = "" Then
                'do not use empty ctrls
            Else
                'look for specially handled parameter names (UCASE)
                ucase_parameter_name = UCase(RTrim(sql_parameters(i, 0)))
                Select Case ucase_parameter_name
                    Case "COUNT_ONLY"
                        If sql_parameters(i, 1) = 1 Then
                            count_only = True
                        End If
                    Case "STRUCTURE_ONLY"
                        If sql_parameters(i, 1) = 1 Then
                            structure_only = True
                        End If
                    Case "CHANNEL_UUID"
                        ' The channel filter is applied to channel.UUID, which the join ties to
                        ' ts_channel_test_location.channel_UUID.
                        sql_where_string = sql_where_string & "channel.UUID = @p" & i & " and "
                        sql_command.Parameters.AddWithValue("@p" & i, sql_parameters(i, 1))
                    Case "SEGMENT_SITE"
                        ' segment_on_site is left joined, so filtering on a site drops channels
                        ' with no site link, while unfiltered calls keep them.
                        sql_where_string = sql_where_string & "segment_on_site.site_code = @p" & i & " and "
                        sql_command.Parameters.AddWithValue("@p" & i, sql_parameters(i, 1))
                    Case "SEGMENT_ID", "SEGMENT_UUID"
                        sql_where_string = sql_where_string & "channel_on_segment." & QuoteColumnName(sql_parameters(i, 0)) & " = @p" & i & " and "
                        sql_command.Parameters.AddWithValue("@p" & i, sql_parameters(i, 1))
                    Case Else
                        sql_where_string = sql_where_string & "BelmeMex_test_location." & QuoteColumnName(sql_parameters(i, 0)) & " = @p" & i & " and "
                        sql_command.Parameters.AddWithValue("@p" & i, sql_parameters(i, 1))
                End Select
            End If
        Next i
        If structure_only Then
            ' Although the normal query spans several tables, the schema-only query gives only the
            ' BelmeMex_test_location columns.
            sql_string = "Select * FROM BelmeMex_test_location where 1 = 2 "
        Else
            If count_only Then
                ' count(*) has no DISTINCT, so it counts joined rows, including duplicates that
                ' the column query would fold.
                sql_string = "Select count(*) "
            Else
                sql_string = "Select distinct " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " "
            End If
            ' A location matches a channel when its as type equals the channel's and its tech
            ' class and section equal those of the channel's ts_channel_test_location row. The
            ' inner join to items drops locations with no items and gives one row per item.
            sql_string &= " from ts_channel_test_location" & _
                    " inner join channel on channel.UUID=ts_channel_test_location.channel_UUID" & _
                    " inner join BelmeMex_test_location on  BelmeMex_test_location.belmemex_as_type_id=channel.belmemex_as_type_id and ts_channel_test_location.belmemex_tech_class_id=BelmeMex_test_location.belmemex_tech_class_id" & _
                    "     and ts_channel_test_location.belmemex_as_sect_id=BelmeMex_test_location.belmemex_as_sect_id" & _
                    " inner join BelmeMex_test_loc_items on BelmeMex_test_loc_items.Test_Loc_ID=BelmeMex_test_location.test_loc_id" & _
                    " left join channel_on_segment on channel.UUID=channel_on_segment.channel_uuid" & _
                    " left join segment_on_site on channel_on_segment.segment_UUID= segment_on_site.segment_UUID "

            If sql_where_string <> "" Then
                sql_string &= " where " & clsUtil.removeLastAndORInString(sql_where_string)
            End If
        End If

        sql_command.CommandText = sql_string
        sql_command.Connection = sql_connection
        data_adapter.SelectCommand = sql_command
        ' Rows go into "q_belmemex_channel_test_location" of the caller's DataSet, and the return
        ' counts every row in that table.
        data_adapter.Fill(return_dataset, "q_belmemex_channel_test_location")
        Return return_dataset.Tables("q_belmemex_channel_test_location").Rows.Count

    End Function

    ''' <summary>
    ''' Fills "q_belmemex_channel_ts_data_by_belmemex_global", a name that differs from this function's
    ''' name, so callers must read that table. Rows start from ts_belmemex_channel_global_num_data and
    ''' every join is a left join.
    ''' </summary>
    Public Function q_belmemex_channel_ts_num_data_by_belmemex_global(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer
        Dim sql_string As String
        Dim sql_where_string As String = ""
        Dim ucase_parameter_name As String
        Dim count_only As Boolean
        Dim sql_command As New SqlCommand
        Dim data_adapter As New SqlDataAdapter
        Dim rows_returned As Integer
        Dim i As Integer

        ' There is no schema-only flag here; besides COUNT_ONLY, every name becomes a filter on
        ' one of the joined tables.
        For i = 0 To UBound(sql_parameters)
            If sql_parameters(i, 1) = "" Then
                'do not use empty ctrls
            Else
                'look for specially handled parameter names (UCASE)
                ucase_parameter_name = UCase(RTrim(sql_parameters(i, 0)))
                Select Case ucase_parameter_name
                    Case "COUNT_ONLY"
                        If sql_parameters(i, 1) = 1 Then
                            count_only = True
                        End If
                    ' Both names are compared on ts_belmemex_global, which is left joined, so
                    ' these filters keep only data rows that have a matching global row.
                    Case "BELMEMEX_G_TS_ID", "BELMEMEX_AS_TYPE_ID"
                        sql_where_string = sql_where_string & "ts_belmemex_global." & QuoteColumnName(sql_parameters(i, 0)) & "=@p" & i & " and "
                        sql_command.Parameters.AddWithValue("@p" & i, sql_parameters(i, 1))
                    Case "BELMEMEX_CHANNEL_G_TS_ID"
                        ' This filter works on the data table itself, so it does not depend on any
                        ' join.
                        sql_where_string = sql_where_string & "ts_belmemex_channel_global_num_data.belmemex_channel_g_ts_id=@p" & i & " and "
                        sql_command.Parameters.AddWithValue("@p" & i, sql_parameters(i, 1))
                    Case Else
                        ' Filtering on a ref_BelmeMex_channel_ts_setup column drops data rows that
                        ' have no setup row, even though the join is a left join.
                        sql_where_string = sql_where_string & "ref_BelmeMex_channel_ts_setup." & QuoteColumnName(sql_parameters(i, 0)) & "=@p" & i & " and "
                        sql_command.Parameters.AddWithValue("@p" & i, sql_parameters(i, 1))
                End Select
            End If
        Next i
        If count_only Then
            sql_string = "Select count(*) "
        Else
            sql_string = "SELECT  " & _clsDBGlobs.BuildSelectColumns(return_columns, "")
        End If
        ' The global row is linked by its belmemex_g_ts_id matching the data row's
        ' belmemex_channel_g_ts_id. Because every join is a left join, unfiltered calls return
        ' every data row even when its setup, section, nc type or unit is missing.
        sql_string &= " from ts_belmemex_channel_global_num_data" & _
            " left join ref_BelmeMex_channel_ts_setup on ref_BelmeMex_channel_ts_setup.channel_ts_id = ts_belmemex_channel_global_num_data.channel_ts_id" & _
            " left join ref_BelmeMex_as_sect_type on ref_BelmeMex_as_sect_type.belmemex_as_sect_id=ref_BelmeMex_channel_ts_setup.belmemex_as_sect_id" & _
            " left JOIN ref_BelmeMex_ts_nc_type ON ref_BelmeMex_channel_ts_setup.ts_nc_id = ref_BelmeMex_ts_nc_type.ts_nc_id" & _
            " left join eng_unit_type on eng_unit_type.eu_db_site = ref_BelmeMex_channel_ts_setup.eu_db_site AND eng_unit_type.eu_db_id = ref_BelmeMex_channel_ts_setup.eu_db_id AND eng_unit_type.eu_type_code = ref_BelmeMex_channel_ts_setup.eu_type_code" & _
            " left join ts_belmemex_global on ts_belmemex_global.belmemex_g_ts_id = ts_belmemex_channel_global_num_data.belmemex_channel_g_ts_id "
        If sql_where_string <> "" Then
            sql_string &= " where " & clsUtil.removeLastAndORInString(sql_where_string)
        End If
        ' ORDER BY is added only for the column query, because SQL Server rejects ordering a bare
        ' count(*) by a column that is not grouped.
        If Not count_only Then
            sql_string &= " order by ref_BelmeMex_channel_ts_setup.ordering_seq"
        End If
        sql_command.CommandText = sql_string
        sql_command.Connection = sql_connection
        data_adapter.SelectCommand = sql_command
        ' As with the other builders, maxRecords 0 reads all rows, and the return counts every row
        ' already in that table.
        data_adapter.Fill(return_dataset, 0, rows_returned, "q_belmemex_channel_ts_data_by_belmemex_global")
        Return return_dataset.Tables("q_belmemex_channel_ts_data_by_belmemex_global").Rows.Count
    End Function


    ''' <summary>
    ''' Fills "q_belmemex_ts_channel_num_data" from ts_channel_num_data, with optional channel, segment
    ''' and site filters. Any other name is taken as a ts_channel_num_data column.
    ''' </summary>
    Public Function q_belmemex_ts_channel_num_data(ByVal sql_connection As SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer

        Dim sql_string As String
        Dim sql_where_string As String = ""
        Dim ucase_parameter_name As String
        Dim count_only As Boolean
        Dim structure_only As Boolean = False
        Dim sql_command As New SqlCommand
        Dim data_adapter As New SqlDataAdapter
        Dim rows_returned As Integer
        Dim i As Integer

        ' Channel, segment and site names map to the joined segment tables; any other name is
        ' compared on ts_channel_num_data.
        For i = 0 To UBound(sql_parameters)
            If sql_parameters(i, 1) = "" Then
                'do not use empty ctrls
            Else
                'look for specially handled parameter names (UCASE)
                ucase_parameter_name = UCase(RTrim(sql_parameters(i, 0)))
                Select Case ucase_parameter_name
                    Case "COUNT_ONLY"
                        If sql_parameters(i, 1) = 1 Then
                            count_only = True
                        End If
                    Case "STRUCTURE_ONLY"
                        If sql_parameters(i, 1) = 1 Then
                            structure_only = True
                        End If
                    Case "CHANNEL_UUID"
                        ' The channel filter is tested on channel_on_segment rather than on the
                        ' data table, so data rows whose channel has no segment link are excluded
                        ' when it is used.
                        sql_where_string = sql_where_string & "channel_on_segment.channel_uuid =@p" & i & " and "
                        sql_command.Parameters.AddWithValue("@p" & i, sql_parameters(i, 1))
                    Case "SEGMENT_SITE"
                        ' The site filter likewise removes data rows whose segment has no
                        ' segment_on_site row.
                        sql_where_string = sql_where_string & "segment_on_site.site_code = @p" & i & " and "
                        sql_command.Parameters.AddWithValue("@p" & i, sql_parameters(i, 1))
                    Case "SEGMENT_ID", "SEGMENT_UUID"
                        sql_where_string = sql_where_string & "channel_on_segment." & QuoteColumnName(sql_parameters(i, 0)) & " =@p" & i & " and "
                        sql_command.Parameters.AddWithValue("@p" & i, sql_parameters(i, 1))
                    Case Else
                        sql_where_string = sql_where_string & "ts_channel_num_data." & QuoteColumnName(sql_parameters(i, 0)) & " =@p" & i & " and "
                        sql_command.Parameters.AddWithValue("@p" & i, sql_parameters(i, 1))
                End Select
            End If
        Next i
        If structure_only Then
            ' The schema-only query creates the ts_channel_num_data columns and ignores every
            ' filter.
            sql_string = "SELECT  * from ts_channel_num_data where 1=2"
        Else
            If count_only Then
                sql_string = "Select count(*) "
            Else
                sql_string = "SELECT  " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " "
            End If
            ' Both joins are left joins without DISTINCT, so a channel linked to two segments
            ' returns each of its data rows twice, and unfiltered calls still include data for
            ' unlinked channels.
            sql_string &= " FROM ts_channel_num_data " & _
                 " left join channel_on_segment on channel_on_segment.channel_UUID=ts_channel_num_data.channel_UUID" & _
                 " left join segment_on_site on channel_on_segment.segment_UUID= segment_on_site.segment_UUID "
            If sql_where_string <> "" Then
                sql_string &= " where " & clsUtil.removeLastAndORInString(sql_where_string)
            End If
        End If
        sql_command.CommandText = sql_string
        sql_command.Connection = sql_connection
        data_adapter.SelectCommand = sql_command
        ' Rows go into "q_belmemex_ts_channel_num_data" with no row limit, because maxRecords
        ' stays 0.
        data_adapter.Fill(return_dataset, 0, rows_returned, "q_belmemex_ts_channel_num_data")
        ' With COUNT_ONLY the table holds one count row, so the return is 1 and the real count is
        ' read from that row.
        Return return_dataset.Tables("q_belmemex_ts_channel_num_data").Rows.Count

    End Function
#End Region
#End Region

End Class
End Namespace

Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports PDL
Imports System.String

Namespace PDL
Partial Public Class clsDBAssetQrys
	
#Region "PdM Analyzer Queries"
    ''' <summary>
    ''' BelmeMex: Returns the number of tested assets grouped by health level
    ''' </summary>
    Function q_belmemex_asset_tested_count_by_health_level(ByVal sql_connection As SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer

        Dim q_string As String
        Dim q_string_where_clause As String = ""
        Dim cmd As New SqlCommand
        Dim sqlAdapter As New SqlDataAdapter
        ' Count Parameters
        Dim count_param As Integer

        ' CONSTRUCT WHERE-CLAUSE -       
        For count_param = 0 To UBound(sql_parameters, 1) ' Loop through each param

            ' Under Option Strict Off this comparison is late bound. An entry left as Nothing
            ' compares equal to "", so unset rows are skipped like empty ones.
            If sql_parameters(count_param, 1) <> "" Then  ' Omit parameters that are unused, or empty 

                ' Keys are matched after trimming and upper-casing, but Case Else puts the key
                ' into the SQL exactly as given.
                Select Case RTrim(UCase(sql_parameters(count_param, 0)))  ' Select case based on param ID (i.e. 1st element in sql_parameters array

                    Case "COUNT_ONLY"
                        ' Do nothing with this value, as it is only used in the code to tell this method to send back only the count, not the dataset.
                        ' Then just do nothing and let the code loop program to the next array element.

                    Case "SEGMENT_SITE"
                        'UPGRADE_WARNING: Couldn't resolve default property of object sql_parameters(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                        q_string_where_clause = q_string_where_clause & "segment_on_site.site_code = @p" & count_param & " and "
                        ' Every value is bound as a string. The parameter name carries the row
                        ' index, so names never clash between rows, e.g. row 2 becomes @p2.
                        cmd.Parameters.AddWithValue("@p" & count_param, CStr(sql_parameters(count_param, 1)))

                    Case Else
                        'UPGRADE_WARNING: Couldn't resolve default property of object sql_parameters(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                        q_string_where_clause = q_string_where_clause & "asset." & sql_parameters(count_param, 0) & "= @p" & count_param & " and "
                        cmd.Parameters.AddWithValue("@p" & count_param, CStr(sql_parameters(count_param, 1)))

                End Select

            End If
        Next count_param

        ' END CONSTRUCT WHERE-CLAUSE


        ' FINAL QUERY AND EXECUTION

        q_string = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & ", COUNT(asset.UUID) AS [Count] " & " FROM asset INNER JOIN View_BelmeMex_tested_asset ON asset.UUID = View_BelmeMex_tested_asset.asset_UUID INNER JOIN health_level_type ON asset.lc_health_level_id=health_level_type.health_lev_type_code INNER JOIN ref_BelmeMex_asset_type ON asset.as_db_site = ref_BelmeMex_asset_type.as_db_site AND asset.as_db_id = ref_BelmeMex_asset_type.as_db_id AND asset.as_type_code = ref_BelmeMex_asset_type.as_type_code INNER JOIN asset_type ON asset.as_db_site = asset_type.as_db_site AND asset.as_db_id = asset_type.as_db_id AND asset.as_type_code = asset_type.as_type_code AND " & _
                           "                         ref_BelmeMex_asset_type.as_db_site = asset_type.as_db_site AND ref_BelmeMex_asset_type.as_db_id = asset_type.as_db_id And ref_BelmeMex_asset_type.as_type_code = asset_type.as_type_code INNER JOIN ref_BelmeMex_asset_class ON ref_BelmeMex_asset_type.belmemex_as_class_id = ref_BelmeMex_asset_class.belmemex_as_class_id INNER JOIN asset_on_segment ON asset.UUID = asset_on_segment.asset_UUID left join segment_on_site on asset_on_segment.segment_UUID= segment_on_site.segment_UUID "

        If q_string_where_clause <> "" Then 'Add where-clause
            ' Each filter fragment ends with " and ", so the last connector is removed before the
            ' clause is added.
            q_string = q_string & " where " & ClsUtil.removeLastAndORInString(q_string_where_clause)
        End If

        q_string = q_string & "GROUP BY asset.lc_health_level_id, health_level_type.belmemex_health_name, ref_BelmeMex_asset_type.belmemex_as_type_name, asset_type.as_db_site, asset_type.as_db_id, asset_type.as_type_code, ref_BelmeMex_asset_type.belmemex_as_type_id, ref_BelmeMex_asset_class.belmemex_as_class_name, ref_BelmeMex_asset_class.belmemex_as_class_id, health_level_type.lc_color_code, asset.lc_criticality, ref_BelmeMex_asset_class.gmt_last_updated, ref_BelmeMex_asset_class.last_upd_db_site, ref_BelmeMex_asset_class.last_upd_db_id ORDER BY asset.lc_health_level_id DESC, ref_belmemex_asset_type.belmemex_as_type_name"

        cmd.CommandText = q_string
        cmd.Connection = sql_connection
        sqlAdapter.SelectCommand = cmd

        ' return_dataset defaults to Nothing, but Fill and the Tables lookup need a real DataSet,
        ' so callers must pass one.
        sqlAdapter.Fill(return_dataset, "q_belmemex_asset_tested_count_by_health_level")

        ' The result is the number of grouped rows, not the number of assets; asset totals are in
        ' the Count column. For example, 2 health levels over 3 asset types give up to 6 rows. If
        ' the dataset already holds this table, Fill adds to its rows and the count includes them.
        q_belmemex_asset_tested_count_by_health_level = return_dataset.Tables("q_belmemex_asset_tested_count_by_health_level").Rows.Count

    End Function

    ''' <summary>
    ''' BelmeMex: Returns the number of assets with a specific health level
    ''' </summary>
    Public Function q_belmemex_asset_count_by_asset_health(ByVal sql_connection As SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer

        Dim q_string As String
        Dim q_string_where_clause As String = ""
        Dim cmd As New SqlCommand
        Dim sqlAdapter As New SqlDataAdapter
        ' Count Parameters
        Dim count_param As Integer

        Dim counthealthlevel0 As Boolean
        counthealthlevel0 = False
        Dim regroupby As String = ""

        ' CONSTRUCT WHERE-CLAUSE -       
        For count_param = 0 To UBound(sql_parameters, 1) ' Loop through each param

            If sql_parameters(count_param, 1) <> "" Then  ' Omit parameters that are unused, or empty 

                Select Case RTrim(UCase(sql_parameters(count_param, 0)))  ' Select case based on param ID (i.e. 1st element in sql_parameters array

                    Case "COUNT_ONLY"
                        ' Do nothing with this value, as it is only used in the code to tell this method to send back only the count, not the dataset.
                        ' Then just do nothing and let the code loop program to the next array element.

                    Case "SEGMENT_SITE"
                        ' The site filter only narrows which tested assets the subquery picks. The
                        ' outer joins still give one row per segment site of each picked asset,
                        ' and site_code is part of the grouping.
                        regroupby = "where segment_on_site.site_code = @p" & count_param & " "
                        cmd.Parameters.AddWithValue("@p" & count_param, CStr(sql_parameters(count_param, 1)))

                    Case "EAM_LINKED_ASSETS"

                        ' The value is compared to 1 at run time, so 1 or "1" turns the filter on;
                        ' any other non-empty value leaves it off.
                        If sql_parameters(count_param, 1) = 1 Then
                            q_string_where_clause = q_string_where_clause & "eam_on_segment.segment_UUID is not null and "
                        End If

                    Case "HEALTH_LEVEL_ID"

                        'UPGRADE_WARNING: Couldn't resolve default property of object sql_parameters(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                        q_string_where_clause = q_string_where_clause & "asset.lc_health_level_id=@p" & count_param & " and "
                        cmd.Parameters.AddWithValue("@p" & count_param, CStr(sql_parameters(count_param, 1)))
                        ' Only the exact string "0" sets this flag.
                        If sql_parameters(count_param, 1) = "0" Then
                            counthealthlevel0 = True
                        End If

                    Case Else
                        'UPGRADE_WARNING: Couldn't resolve default property of object sql_parameters(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                        q_string_where_clause = q_string_where_clause & "asset." & sql_parameters(count_param, 0) & "= @p" & count_param & " and "
                        cmd.Parameters.AddWithValue("@p" & count_param, CStr(sql_parameters(count_param, 1)))

                End Select


            End If
        Next count_param

        ' END CONSTRUCT WHERE-CLAUSE


        ' FINAL QUERY AND EXECUTION
        q_string = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & ", COUNT(asset.UUID) AS COUNT" & _
        " FROM ref_BelmeMex_asset_type INNER JOIN ref_BelmeMex_asset_class ON ref_BelmeMex_asset_type.belmemex_as_class_id = ref_BelmeMex_asset_class.belmemex_as_class_id INNER JOIN asset ON ref_BelmeMex_asset_type.as_db_site = asset.as_db_site AND ref_BelmeMex_asset_type.as_db_id = asset.as_db_id AND ref_BelmeMex_asset_type.as_type_code = asset.as_type_code INNER JOIN health_level_type ON asset.lc_health_level_id=health_level_type.health_lev_type_code " & _
        "INNER JOIN asset_on_segment ON asset.UUID = asset_on_segment.asset_UUID left join segment_on_site on asset_on_segment.segment_UUID= segment_on_site.segment_UUID left join eam_on_segment on  eam_on_segment.segment_UUID= segment_on_site.segment_UUID " & _
        " WHERE asset.uuid in (select distinct belmemex_test_event.asset_uuid from belmemex_test_event " & _
        "left join asset_on_segment on asset_on_segment.asset_UUID=belmemex_test_event.asset_UUID " & _
        "left join segment_on_site on asset_on_segment.segment_uuid=segment_on_site.segment_uuid " & regroupby & " ) " & _
        "GROUP BY ref_BelmeMex_asset_class.belmemex_as_class_id, ref_BelmeMex_asset_class.belmemex_as_class_name, ref_BelmeMex_asset_type.belmemex_as_type_id, " & _
        " ref_BelmeMex_asset_type.belmemex_as_type_name, asset.lc_health_level_id, health_level_type.belmemex_health_name, health_level_type.lc_color_code, segment_on_site.site_code, " & _
        " asset.lc_criticality, ref_BelmeMex_asset_class.gmt_last_updated, ref_BelmeMex_asset_class.last_upd_db_site, ref_BelmeMex_asset_class.last_upd_db_id, eam_on_segment.segment_UUID "


        If q_string_where_clause <> "" Then 'Add where-clause
            ' These conditions go into HAVING, not WHERE, so each filtered column must be in the
            ' GROUP BY list above. asset.lc_health_level_id and eam_on_segment.segment_UUID are; a
            ' Case Else column asset.X that is not grouped makes SQL Server reject the query.
            q_string = q_string & " HAVING " & ClsUtil.removeLastAndORInString(q_string_where_clause)
        End If

        cmd.CommandText = q_string
        cmd.Connection = sql_connection
        sqlAdapter.SelectCommand = cmd

        sqlAdapter.Fill(return_dataset, "q_belmemex_asset_count_by_asset_health")

        ' Returns the number of grouped rows; per-group asset totals are in the COUNT column.
        q_belmemex_asset_count_by_asset_health = return_dataset.Tables("q_belmemex_asset_count_by_asset_health").Rows.Count

    End Function

    ''' <summary>
    ''' BelmeMex: Returns the last test date, along with indicated return_columns, grouped by asset, ordered by asset_org_site and asset_id for assets with (future) updated health level and (future) added segment
    ''' </summary>
    Public Function q_belmemex_last_test_date_by_asset_health(ByVal sql_connection As SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal assets_list_dataset As DataSet = Nothing, Optional ByVal return_dataset As DataSet = Nothing) As Integer

        Dim q_string As String
        Dim q_string_where_clause As String = ""
        Dim segment_string As String = ""
        Dim count_param As Integer
        Dim cmd As New SqlCommand
        Dim sqlAdapter As New SqlDataAdapter
        ' Defaults to False, so without ISASSETLIST no asset list condition is added.
        Dim islist As Boolean
        Dim segregion_string As String = ""

        ' CONSTRUCT WHERE-CLAUSE -       
        For count_param = 0 To UBound(sql_parameters, 1) ' Loop through each param

            If sql_parameters(count_param, 1) <> "" Then  ' Omit parameters that are unused, or empty 

                Select Case RTrim(UCase(sql_parameters(count_param, 0)))  ' Select case based on param ID (i.e. 1st element in sql_parameters array

                    Case "COUNT_ONLY"
                        ' Do nothing with this value, as it is only used in the code to tell this method to send back only the count, not the dataset.
                        ' Then just do nothing and let the code loop program to the next array element.

                    Case "ISASSETLIST"

                        ' Only a value equal to 1 marks the call as an asset list; any other
                        ' non-empty value clears the flag.
                        If sql_parameters(count_param, 1) = 1 Then
                            islist = True
                        Else
                            islist = False
                        End If

                    Case "LC_TEST_STATUS"
                        q_string_where_clause = q_string_where_clause & "BelmeMex_test_event.lc_test_status=@p" & count_param & " and "
                        cmd.Parameters.AddWithValue("@p" & count_param, CStr(sql_parameters(count_param, 1)))

                    Case "EAM_LINKED_ASSETS"

                        ' A value of 1 keeps only rows whose segment has an EAM link; any other
                        ' value adds no filter.
                        If sql_parameters(count_param, 1) = 1 Then
                            q_string_where_clause = q_string_where_clause & "eam_on_segment.segment_UUID is not null and "
                        End If

                    Case "SEGMENT_SITE"
                        ' SEGMENT_SITE is skipped only if ISASSETLIST came earlier in
                        ' sql_parameters and set islist. If it comes later, the site filter is
                        ' still added to the subquery, so the order of the array rows matters.
                        If islist = False Then
                            segment_string = "where segment_on_site.site_code=@p" & count_param
                            cmd.Parameters.AddWithValue("@p" & count_param, CStr(sql_parameters(count_param, 1)))
                        End If

                    Case "HEALTH_LEVEL_ID"
                        q_string_where_clause = q_string_where_clause & "asset.lc_health_level_id=@p" & count_param & " and "
                        cmd.Parameters.AddWithValue("@p" & count_param, CStr(sql_parameters(count_param, 1)))

                    Case Else
                        q_string_where_clause = q_string_where_clause & "asset." & sql_parameters(count_param, 0) & "=@p" & count_param & " and "
                        cmd.Parameters.AddWithValue("@p" & count_param, CStr(sql_parameters(count_param, 1)))

                End Select

            End If
        Next count_param

        ' END CONSTRUCT WHERE-CLAUSE


        If islist = True Then
            segregion_string = "("

            ' With islist set, assets_list_dataset must hold a first table with an asset_UUID
            ' column and at least one row. An empty table leaves the condition as empty
            ' parentheses.
            For count_param = 0 To assets_list_dataset.Tables(0).Rows.Count - 1
                ' Single quotes in the UUID text are doubled so each value stays one SQL literal;
                ' for example O'x is written as 'O''x'.
                segregion_string = segregion_string & "(asset_on_segment.asset_UUID = '" & assets_list_dataset.Tables(0).Rows(count_param)("asset_UUID").ToString().Replace("'", "''") & "') or "
            Next

            ' Every pass of the loop leaves a trailing " or ", which has to be removed before the
            ' parenthesis is closed.
            segregion_string = ClsUtil.removeLastAndORInString(segregion_string) & ")"

        End If

        ' FINAL QUERY AND EXECUTION
        q_string = "SELECT CONVERT(varchar(30), MAX(BelmeMex_test_event.gmt_event), 121) AS 'Latest_Test_Date', " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM health_level_type " & _
        " INNER JOIN asset ON health_level_type.health_lev_type_code=asset.lc_health_level_id " & _
        " INNER JOIN BelmeMex_test_event ON asset.UUID = BelmeMex_test_event.asset_UUID " & _
        " INNER JOIN ref_BelmeMex_tech_class ON BelmeMex_test_event.belmemex_tech_class_id = ref_BelmeMex_tech_class.belmemex_tech_class_id " & _
        " INNER JOIN ref_BelmeMex_asset_type ON asset.as_db_site = ref_BelmeMex_asset_type.as_db_site AND asset.as_db_id = ref_BelmeMex_asset_type.as_db_id AND asset.as_type_code = ref_BelmeMex_asset_type.as_type_code " & _
        " INNER JOIN asset_on_segment ON asset.UUID = asset_on_segment.asset_UUID " & _
         " left join segment_on_site on asset_on_segment.segment_UUID= segment_on_site.segment_UUID " & _
        " left join eam_on_segment on  eam_on_segment.segment_UUID= segment_on_site.segment_UUID " & _
        " WHERE asset.uuid in (select distinct belmemex_test_event.asset_uuid from belmemex_test_event " & _
        "left join asset_on_segment on asset_on_segment.asset_UUID=belmemex_test_event.asset_UUID " & _
        "left join segment_on_site on asset_on_segment.segment_uuid=segment_on_site.segment_uuid " & segment_string & " ) " & _
        " GROUP BY asset.lc_health_level_id, health_level_type.name, asset.asset_id, asset.UUID, BelmeMex_test_event.asset_org_site, ref_BelmeMex_tech_class.belmemex_tech_class_id, ref_BelmeMex_tech_class.name,asset.asset_org_site, health_level_type.belmemex_health_name, ref_BelmeMex_asset_type.belmemex_as_type_id, " & _
        " ref_BelmeMex_asset_type.belmemex_as_type_name, segment_on_site.site_code,segment_on_site.site_code,asset_on_segment.segment_uuid,asset_on_segment.asset_UUID, ref_BelmeMex_asset_type.as_db_site, ref_BelmeMex_asset_type.as_db_id, ref_BelmeMex_asset_type.as_type_code, " & _
        " asset.lc_criticality, asset.gmt_last_updated, asset.last_upd_db_site, asset.last_upd_db_id,BelmeMex_test_event.measurement_source,BelmeMex_test_event.lc_test_status, eam_on_segment.segment_UUID  "
        'you can use HAving filter in groupby

        If q_string_where_clause <> "" Then 'Add where-clause

            If islist = True Then
                ' With a list, the clause keeps its trailing " and " so the asset list condition
                ' is joined on with AND. Without a list, the trailing connector is dropped
                ' instead.
                q_string_where_clause = q_string_where_clause & segregion_string
            Else
                q_string_where_clause = ClsUtil.removeLastAndORInString(q_string_where_clause)
            End If
            ' As in the count query, these filters sit in HAVING, so every filtered column has to
            ' appear in the GROUP BY list.
            q_string = q_string & " HAVING " & q_string_where_clause
        Else
            If islist = True Then
                q_string = q_string & " HAVING " & segregion_string
            Else

            End If
        End If
        ' Within each site, asset and tech class, the group with the most recent test comes first.
        q_string = q_string & " ORDER BY BelmeMex_test_event.asset_org_site, " & _
                                   "asset.UUID, " & _
                                   "ref_BelmeMex_tech_class.belmemex_tech_class_id, " & _
                                   "MAX(BelmeMex_test_event.gmt_event) DESC"


        cmd.CommandText = q_string
        cmd.Connection = sql_connection
        sqlAdapter.SelectCommand = cmd

        sqlAdapter.Fill(return_dataset, "q_belmemex_last_test_date_by_asset_health")

        ' Counts result rows, which can be several per asset because of the grouping.
        q_belmemex_last_test_date_by_asset_health = return_dataset.Tables("q_belmemex_last_test_date_by_asset_health").Rows.Count

    End Function


    Public Function q_belmemex_asset_not_tested_count(ByVal sql_connection As SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer

        Dim q_string As String
        Dim q_string_where_clause As String = ""
        Dim cmd As New SqlCommand
        Dim sqlAdapter As New SqlDataAdapter

        ' Count Parameters
        Dim count_param As Integer

        ' CONSTRUCT WHERE-CLAUSE -       
        For count_param = 0 To UBound(sql_parameters, 1) ' Loop through each param

            If sql_parameters(count_param, 1) <> "" Then  ' Omit parameters that are unused, or empty 

                Select Case RTrim(UCase(sql_parameters(count_param, 0)))  ' Select case based on param ID (i.e. 1st element in sql_parameters array

                    Case "COUNT_ONLY"
                        ' Do nothing with this value, as it is only used in the code to tell this method to send back only the count, not the dataset.
                        ' Then just do nothing and let the code loop program to the next array element.

                    Case "EAM_LINKED_ASSETS"

                        If sql_parameters(count_param, 1) = 1 Then
                            q_string_where_clause = q_string_where_clause & "eam_on_segment.segment_UUID is not null and "
                        End If

                    Case "SEGMENT_SITE"
                        ' A site filter removes untested assets with no segment, since their
                        ' site_code is NULL.
                        q_string_where_clause = q_string_where_clause & "segment_on_site.site_code=@p" & count_param & " and "
                        cmd.Parameters.AddWithValue("@p" & count_param, CStr(sql_parameters(count_param, 1)))
                    Case Else
                        ' Here the Case Else key names a column of asset_on_segment, not of asset
                        ' as in the other queries.
                        q_string_where_clause = q_string_where_clause & "asset_on_segment." & sql_parameters(count_param, 0) & "=@p" & count_param & " and "
                        cmd.Parameters.AddWithValue("@p" & count_param, CStr(sql_parameters(count_param, 1)))

                End Select

            End If
        Next count_param      ' END CONSTRUCT WHERE-CLAUSE

        q_string = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & ", COUNT(asset.UUID) AS COUNT" & _
        " from asset" & _
        " INNER JOIN health_level_type ON asset.lc_health_level_id=health_level_type.health_lev_type_code" & _
        " INNER JOIN ref_BelmeMex_asset_type ON asset.as_db_site = ref_BelmeMex_asset_type.as_db_site AND asset.as_db_id = ref_BelmeMex_asset_type.as_db_id AND asset.as_type_code = ref_BelmeMex_asset_type.as_type_code" & _
        " INNER JOIN ref_BelmeMex_asset_class ON ref_BelmeMex_asset_type.belmemex_as_class_id = ref_BelmeMex_asset_class.belmemex_as_class_id" & _
        " left join asset_on_segment on asset_on_segment.asset_UUID= asset.UUID" & _
        " left join segment_on_site  on asset_on_segment.segment_UUID= segment_on_site.segment_UUID" & _
        " left join eam_on_segment on  eam_on_segment.segment_UUID= segment_on_site.segment_UUID" & _
        " WHERE asset.UUID not in" & _
        " (SELECT distinct asset_UUID FROM belmemex_test_event) "
        If q_string_where_clause <> "" Then 'Add where-clause
            ' WHERE already holds the NOT IN test, so the filters are joined with " and " rather
            ' than starting a new clause.
            q_string = q_string & " and " & ClsUtil.removeLastAndORInString(q_string_where_clause)
        End If

        q_string = q_string & " GROUP BY asset.lc_health_level_id, health_level_type.belmemex_health_name, asset.lc_gmt_last_health_level_chg, ref_BelmeMex_asset_type.belmemex_as_type_name, ref_BelmeMex_asset_type.belmemex_as_type_id, ref_BelmeMex_asset_class.belmemex_as_class_name, ref_BelmeMex_asset_class.belmemex_as_class_id, ref_BelmeMex_asset_type.as_db_site, ref_BelmeMex_asset_type.as_db_id, ref_BelmeMex_asset_type.as_type_code,health_level_type.lc_color_code, asset.lc_criticality, ref_BelmeMex_asset_class.gmt_last_updated, ref_BelmeMex_asset_class.last_upd_db_site, ref_BelmeMex_asset_class.last_upd_db_id ORDER BY asset.lc_health_level_id DESC, ref_belmemex_asset_type.belmemex_as_type_name "

        cmd.CommandText = q_string
        cmd.Connection = sql_connection
        sqlAdapter.SelectCommand = cmd

        sqlAdapter.Fill(return_dataset, "q_belmemex_asset_not_tested_count")

        ' Counts grouped rows; untested asset totals are in the COUNT column.
        q_belmemex_asset_not_tested_count = return_dataset.Tables("q_belmemex_asset_not_tested_count").Rows.Count


    End Function

    Public Function q_belmemex_asset_not_tested(ByVal sql_connection As SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer

        Dim q_string As String
        Dim q_string_where_clause As String = ""
        Dim cmd As New SqlCommand
        Dim sqlAdapter As New SqlDataAdapter

        ' Count Parameters
        Dim count_param As Integer


        ' CONSTRUCT WHERE-CLAUSE -       
        For count_param = 0 To UBound(sql_parameters, 1) ' Loop through each param

            If sql_parameters(count_param, 1) <> "" Then  ' Omit parameters that are unused, or empty 

                Select Case RTrim(UCase(sql_parameters(count_param, 0)))  ' Select case based on param ID (i.e. 1st element in sql_parameters array

                    Case "COUNT_ONLY"
                        ' Do nothing with this value, as it is only used in the code to tell this method to send back only the count, not the dataset.
                        ' Then just do nothing and let the code loop program to the next array element.

                    Case "EAM_LINKED_ASSETS"

                        If sql_parameters(count_param, 1) = 1 Then
                            q_string_where_clause = q_string_where_clause & "eam_on_segment.segment_UUID is not null and "
                        End If

                    Case "SEGMENT_SITE"
                        q_string_where_clause = q_string_where_clause & "segment_on_site.site_code=@p" & count_param & " and "
                        cmd.Parameters.AddWithValue("@p" & count_param, CStr(sql_parameters(count_param, 1)))
                    Case Else
                        ' Case Else keys name asset_on_segment columns in this query.
                        q_string_where_clause = q_string_where_clause & "asset_on_segment." & sql_parameters(count_param, 0) & "=@p" & count_param & " and "
                        cmd.Parameters.AddWithValue("@p" & count_param, CStr(sql_parameters(count_param, 1)))
                End Select

            End If
        Next count_param      ' END CONSTRUCT WHERE-CLAUSE

        q_string = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " from asset" & _
        " INNER JOIN health_level_type ON asset.lc_health_level_id=health_level_type.health_lev_type_code" & _
        " INNER JOIN ref_BelmeMex_asset_type ON asset.as_db_site = ref_BelmeMex_asset_type.as_db_site AND asset.as_db_id = ref_BelmeMex_asset_type.as_db_id AND asset.as_type_code = ref_BelmeMex_asset_type.as_type_code" & _
        " INNER JOIN ref_BelmeMex_asset_class ON ref_BelmeMex_asset_type.belmemex_as_class_id = ref_BelmeMex_asset_class.belmemex_as_class_id " & _
        " left join asset_on_segment on asset_on_segment.asset_UUID= asset.UUID" & _
        " left join segment_on_site  on asset_on_segment.segment_UUID= segment_on_site.segment_UUID " & _
        " left join eam_on_segment on  eam_on_segment.segment_UUID= segment_on_site.segment_UUID " & _
        " WHERE asset.UUID not in" & _
        " (SELECT distinct asset_UUID FROM belmemex_test_event) "
        If q_string_where_clause <> "" Then 'Add where-clause
            q_string = q_string & " and " & ClsUtil.removeLastAndORInString(q_string_where_clause)
        End If

        q_string = q_string & " ORDER BY asset.lc_health_level_id DESC, asset.user_tag_ident"


        cmd.CommandText = q_string
        cmd.Connection = sql_connection
        sqlAdapter.SelectCommand = cmd

        sqlAdapter.Fill(return_dataset, "q_belmemex_asset_not_tested")

        ' Returns the number of untested asset rows; an asset with several segments appears once
        ' per segment.
        q_belmemex_asset_not_tested = return_dataset.Tables("q_belmemex_asset_not_tested").Rows.Count

    End Function


    ''' <summary>
    ''' Get severtiy type based on severity id in belmemex_severity the display of the final list. 
    ''' </summary>
    Function q_belmemex_ref_severity_rank(ByVal sql_connection As SqlClient.SqlConnection, ByVal sql_parameters(,) As Object, ByVal return_columns(,) As Object, Optional ByVal return_dataset As DataSet = Nothing) As Integer

        ' Define execution variables
        Dim q_string As String
        Dim cmd As New SqlCommand
        Dim sqlAdapter As New SqlDataAdapter
        Dim ii As Integer
        ' Starts as False, so without a TRUE value all severity types are returned.
        Dim bDoStatsQuery As Boolean


        ' CONSTRUCT SELECT-CLAUSE     

        For ii = 0 To UBound(sql_parameters, 1)

            ' Any row other than COUNT_ONLY whose value reads TRUE, in any case or with trailing
            ' spaces, turns on the color filter. The values never enter the SQL, so no parameters
            ' are bound.
            If UCase(RTrim(sql_parameters(ii, 0))) <> "COUNT_ONLY" Then
                If UCase(RTrim(sql_parameters(ii, 1))) = "TRUE" Then
                    bDoStatsQuery = True
                End If
            End If

        Next ii

        ' FINAL QUERY AND EXECUTION

        q_string = "SELECT " & _clsDBGlobs.BuildSelectColumns(return_columns, "") & " FROM severity_type"

        If bDoStatsQuery = True Then
            ' With the flag on, only severity types that have a color code are returned.
            q_string = q_string & " where lc_color_code is not null"
        End If


        cmd.CommandText = q_string
        cmd.Connection = sql_connection
        sqlAdapter.SelectCommand = cmd

        sqlAdapter.Fill(return_dataset, "q_belmemex_ref_severity_rank")

        ' Returns the row count of the table just filled.
        q_belmemex_ref_severity_rank = return_dataset.Tables("q_belmemex_ref_severity_rank").Rows.Count

    End Function

#End Region


End Class
End Namespace
